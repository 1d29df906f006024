' Handles page renumbering, preview playback, new-project setup, sheet saving and sheet deletion
' for the editor form. Playback is split in two: TogglePlayback picks a tick interval and a frame
' total and locks the UI, then RenderPreview draws one step per DelayTimer tick until _currentStep
' reaches _frameTotal and restores the UI. RenumberPages starts PollTimer2 so that
' EnableEditButtons later re-enables the buttons it disabled. The handlers share the index fields
' panel, _currentPage2, _selectedSlot, _frameIndex and _activePanelAlt, and several of these also
' serve as loop counters, so they change as a side effect.
Imports System.Drawing.Imaging

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Swaps the current page with the next page number above it, up to 100, whose file in
    ''' _filePaths2 exists. Exit For means only the first such page is used. Example: with
    ''' _pageIndex 3, no file for page 4 and a file for page 5, pages 3 and 5 trade folders and
    ''' files, _pageIndex becomes 5 and list index 4 is selected. Any exception is shown in a
    ''' message box.
    ''' </summary>
    Private Sub RenumberPages(ByVal d As Object, ByVal e As System.EventArgs) Handles BrowseButton2.Click
        Try
            If _pageIndex < 101 Then
                Dim yx As Int16
                For yx = _pageIndex + 1 To 100
                    If System.IO.File.Exists(_filePaths2(_selectedSlot, yx)) = True Then
                        ' The buttons stay disabled until the next PollTimer2 tick. This also
                        ' holds when a later step throws, because the timer is already running.
                        BrowseButton2.Enabled = False
                        ResetButton.Enabled = False
                        PollTimer2.Enabled = True
                        ' The folder and file swaps run only when page yx's folder exists;
                        ' otherwise only the rescan and selection change below take place.
                        If ItemFolderExists((_basePaths(_selectedSlot, _pageIndex)) & yx) = True Then

                            ' An existing temporary folder is deleted first so that renaming the
                            ' current page's folder to that name does not collide with it.
                            If ItemFolderExists((_basePaths(_selectedSlot, _pageIndex)) & Chr(77)) = True Then
                                DeleteItemFolder((_basePaths(_selectedSlot, _pageIndex)) & Chr(77))
                                RenameItemFolder((_basePaths(_selectedSlot, _pageIndex)) & _pageIndex, Chr(77))
                            Else
                                RenameItemFolder((_basePaths(_selectedSlot, _pageIndex)) & _pageIndex, Chr(77))
                            End If
                            ' Together these renames swap the folders: current page to temporary,
                            ' yx to current page, temporary to yx.
                            RenameItemFolder((_basePaths(_selectedSlot, _pageIndex)) & yx, _pageIndex)
                            RenameItemFolder((_basePaths(_selectedSlot, _pageIndex)) & Chr(77), yx)

                            ' File.Replace moves the current page's file contents into yx's file,
                            ' deletes the current page's file and keeps yx's former contents at
                            ' the temporary backup path.
                            System.IO.File.Replace(_filePaths2(_selectedSlot, _pageIndex), _filePaths2(_selectedSlot, yx), (_basePaths(_selectedSlot, _pageIndex)) & Chr(78))

                            ' File.Replace needs an existing destination, so a file is recreated
                            ' at the current page's path. The next Replace overwrites it with yx's
                            ' former contents and removes the temporary file.
                            Dim sw2 As New System.IO.StreamWriter(System.IO.File.Open(_filePaths2(_selectedSlot, _pageIndex), System.IO.FileMode.Create))

                            sw2.WriteLine(_animWidths(panel))
                            sw2.WriteLine(_animHeights(panel))

                            sw2.Flush()
                            sw2.Close()

                            System.IO.File.Replace((_basePaths(_selectedSlot, _pageIndex)) & Chr(78), _filePaths2(_selectedSlot, _pageIndex), Nothing)

                            ' The same three steps swap the backup copies in _backupPaths, reusing
                            ' the temporary path that the previous Replace has removed.
                            System.IO.File.Replace(_backupPaths(_selectedSlot, _pageIndex), _backupPaths(_selectedSlot, yx), (_basePaths(_selectedSlot, _pageIndex)) & Chr(78))

                            Dim sw3 As New System.IO.StreamWriter(System.IO.File.Open(_backupPaths(_selectedSlot, _pageIndex), System.IO.FileMode.Create))

                            sw3.WriteLine(_animWidths(panel))
                            sw3.WriteLine(_animHeights(panel))

                            sw3.Flush()
                            sw3.Close()

                            System.IO.File.Replace((_basePaths(_selectedSlot, _pageIndex)) & Chr(78), _backupPaths(_selectedSlot, _pageIndex), Nothing)
                        End If

                        ' ItemsListBox is zero-based while page numbers start at 1, hence the
                        ' minus one.
                        ScanSavedFiles()
                        _pageIndex = yx
                        ItemsListBox.SelectedIndex = _pageIndex - 1
                        Exit For
                    End If
                Next

            End If
        Catch z As Exception
            MessageBox.Show(z.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the checkbox state for the current panel, page and selected slot.
    ''' </summary>
    Private Sub UpdateCellFlag(ByVal d As Object, ByVal e As System.EventArgs) Handles VerboseCheck.CheckedChanged
        If VerboseCheck.Checked = True Then
            _boolGrid01(panel, _currentPage2, _selectedSlot) = True
        Else
            _boolGrid01(panel, _currentPage2, _selectedSlot) = False
        End If
    End Sub

    ''' <summary>
    ''' The timer disables itself on its first tick, so it fires once per RenumberPages run.
    ''' </summary>
    Private Sub EnableEditButtons(ByVal d As Object, ByVal e As System.EventArgs) Handles PollTimer2.Tick
        ResetButton.Enabled = True
        BrowseButton2.Enabled = True
        PollTimer2.Enabled = False
    End Sub

    ''' <summary>
    ''' Each mouse move over the preview picture box clears all ten flags, so whatever they hold
    ''' lasts only until the pointer moves there again.
    ''' </summary>
    Private Sub ResetFlags(ByVal d As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PointerPictureBox.MouseMove
        _cursorReset = False
        _dragLockedA = False
        _columnLocked = False
        _isPanning = False
        _canUndo = False
        _canRedo = False
        _borderLocked = False
        _cellLocked = False
        _gridLocked = False
        _boardLocked = False
    End Sub

    ''' <summary>
    ''' Has no Handles clause here; it selects slot 1 and takes the window title from
    ''' _matchCounts(2).
    ''' </summary>
    Private Sub ShowDefaultTitle(ByVal d As Object, ByVal e As System.EventArgs)
        _selectedSlot = 1
        Text = _matchCounts(2)
    End Sub

    ''' <summary>
    ''' A new 24-bit bitmap, sized as cell size times scale, is created on every tick. While
    ''' _currentStep is below _frameTotal, the step advances, the three render passes run, and
    ''' _primaryData is copied into the bitmap. Otherwise playback ends. With _frameTotal 20, steps
    ''' 2 to 20 are drawn on 19 ticks and the twentieth tick stops the timer.
    ''' </summary>
    Private Sub RenderPreview(ByVal d As Object, ByVal e As System.EventArgs) Handles DelayTimer.Tick
        _sourceBitmap = New Bitmap(_cellWidths2(panel) * _scaleX(panel), _cellHeights2(panel) * _scaleY(panel), PixelFormat.Format24bppRgb) : _useAlternateSource = False : _renderMode = 0
        If _currentStep < _frameTotal Then
            _currentStep = _currentStep + 1 : PrepareBuffers() : BuildOutputImages() : RenderOverlayLayers() : Dim ty As PixelFormat = PixelFormat.Format24bppRgb
            Dim tQ As New Rectangle(0, 0, _sourceBitmap.Width, _sourceBitmap.Height) : Dim bitmapData As System.Drawing.Imaging.BitmapData = _sourceBitmap.LockBits(tQ, Imaging.ImageLockMode.ReadWrite, ty)
            Dim ptr As IntPtr = bitmapData.Scan0 : Dim bytes As Integer = bitmapData.Stride * _sourceBitmap.Height
            Dim rgbValues(bytes - 1) As Byte
            System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues, 0, bytes)
            ' _primaryData is read as packed rows of Width * 3 bytes, while bitmap rows are Stride
            ' bytes long with padding, so target adds the padding of all earlier rows. Example:
            ' width 10 gives 30 data bytes and a stride of 32, so index 30, the first pixel of row
            ' 1, lands at 30 + 1 * 2 = 32. Bytes are not reordered, so _primaryData must already
            ' be in the bitmap's blue-green-red memory order.
            For index As Integer = 0 To _sourceBitmap.Width * _sourceBitmap.Height * 3 - 1 Step 3
                Dim target As Integer = index + (index \ (_sourceBitmap.Width * 3)) * (bitmapData.Stride - _sourceBitmap.Width * 3)
                rgbValues(target) = _primaryData(index) : rgbValues(target + 1) = _primaryData(index + 1) : rgbValues(target + 2) = _primaryData(index + 2)
            Next
            System.Runtime.InteropServices.Marshal.Copy(rgbValues, 0, ptr, bytes) : _sourceBitmap.UnlockBits(bitmapData) : PointerPictureBox.Image = _sourceBitmap
        Else
            ' Stops the timer, re-enables the controls TogglePlayback disabled, sets all ten
            ' _flagTable entries to 1, resets _currentStep to 1 and reloads the slot images and
            ' panel.
            DelayTimer.Enabled = False : TopMenuStrip.Enabled = True : OpenToolButton.Enabled = True : SaveToolButton.Enabled = True : NewToolButton.Enabled = True : DeleteToolButton.Enabled = True : ToolbarButton.Enabled = True : SendToolButton.Enabled = True : FooterPanel.Enabled = True : MainSplitter.Enabled = True : SideSplitter.Enabled = True : _pageState = 0 : For index As Integer = 1 To 10 : _flagTable(index) = 1 : Next : ShowVisiblePieces() : FooterPanel.Enabled = True : TreeGroupBox.Enabled = True : TopMenuStrip.Enabled = True : _currentStep = 1 : WaitLabel.Text = Chr(31) : LoadSlotImages() : RefreshPanel()
        End If
    End Sub

    ''' <summary>
    ''' Starts playback when DelayTimer is off and stops it when it is on. The current page's first
    ''' cell label sets the interval: "9" gives 16 ms, and each lower value down to "-1" is slower,
    ''' up to 180 ms. Any other label keeps the previous interval.
    ''' </summary>
    Private Sub TogglePlayback(ByVal d As Object, ByVal e As System.EventArgs) Handles PlayToolButton.Click
        If _cellLabels(panel, _currentPage2, 1) = "9" Then
            DelayTimer.Interval = 16
        End If

        If _cellLabels(panel, _currentPage2, 1) = "8" Then
            DelayTimer.Interval = 33
        End If


        If _cellLabels(panel, _currentPage2, 1) = "7" Then
            DelayTimer.Interval = 50
        End If

        If _cellLabels(panel, _currentPage2, 1) = "6" Then
            DelayTimer.Interval = 66
        End If

        If _cellLabels(panel, _currentPage2, 1) = "5" Then
            DelayTimer.Interval = 80
        End If


        If _cellLabels(panel, _currentPage2, 1) = "4" Then
            DelayTimer.Interval = 100
        End If

        If _cellLabels(panel, _currentPage2, 1) = "3" Then
            DelayTimer.Interval = 110
        End If


        If _cellLabels(panel, _currentPage2, 1) = "2" Then
            DelayTimer.Interval = 130
        End If

        If _cellLabels(panel, _currentPage2, 1) = "1" Then
            DelayTimer.Interval = 150
        End If

        If _cellLabels(panel, _currentPage2, 1) = "0" Then
            DelayTimer.Interval = 160
        End If

        If _cellLabels(panel, _currentPage2, 1) = "-1" Then
            DelayTimer.Interval = 180
        End If

        If DelayTimer.Enabled = False Then
            Dim ng As Boolean
            Dim sw As Boolean
            _panelIndex = panel

            TopMenuStrip.Enabled = False
            OpenToolButton.Enabled = False
            SaveToolButton.Enabled = False
            NewToolButton.Enabled = False
            DeleteToolButton.Enabled = False
            ToolbarButton.Enabled = False
            SendToolButton.Enabled = False
            FooterPanel.Enabled = False
            MainSplitter.Enabled = False
            SideSplitter.Enabled = False

            ' _frameTotal is zeroed before ComputeMatchCounts. When sw ends up True below, the
            ' value left after that call is used unchanged.
            _frameTotal = 0

            ComputeMatchCounts()
            TreeGroupBox.Enabled = False

            _currentMark = 1
            _currentMark = _frameTotal
            _frameIndex2 = 1
            _currentStep = 1

            MainPreview.Visible = False
            PreviewLarge.Visible = False
            ThumbnailThree.Visible = False
            ThumbnailTwo.Visible = False
            ThumbnailOne.Visible = False
            ThumbnailEight.Visible = False
            ThumbnailSeven.Visible = False
            ThumbnailSix.Visible = False
            ThumbnailFive.Visible = False
            ThumbnailFour.Visible = False


            ContentPanel.Controls.Add(PointerPictureBox)
            ContentPanel.Controls.Add(ThumbnailFour)
            ContentPanel.Controls.Add(ThumbnailFive)
            ContentPanel.Controls.Add(ThumbnailSix)
            ContentPanel.Controls.Add(ThumbnailSeven)
            ContentPanel.Controls.Add(ThumbnailEight)
            ContentPanel.Controls.Add(ThumbnailOne)
            ContentPanel.Controls.Add(ThumbnailTwo)
            ContentPanel.Controls.Add(ThumbnailThree)
            ContentPanel.Controls.Add(MainPreview)

            ' sw becomes True when any of the ten slots has a count above 2. ng becomes True when
            ' any of the current page's ten cells has kind 1. The _frameIndex field is left at 11.
            For slot As Integer = 1 To 10
                If _countsPerSlot(slot) - 1 > 1 Then
                    sw = True
                End If
            Next
            For _frameIndex = 1 To 10
                If _cellKinds(panel, _currentPage2, _frameIndex) = 1 Then ng = True
            Next
            _autoFill = False
            ' When sw is False, the total is WidthSpin times _intervalLevel times 2 if a kind-1
            ' cell exists or _frameCount exceeds 1. Otherwise it is WidthSpin times 4, with
            ' _autoFill set. Either result is raised to at least 20. Example: WidthSpin 3, no
            ' kind-1 cell and _frameCount 1 give 12, which is raised to 20.
            If sw = False Then
                If ng = True Then
                    _frameTotal = WidthSpin.Value * _intervalLevel * 2
                Else
                    If _frameCount > 1 Then
                        _frameTotal = WidthSpin.Value * _intervalLevel * 2
                    Else
                        _autoFill = True
                        _frameTotal = WidthSpin.Value * 4
                    End If
                End If
                If _frameTotal < 20 Then _frameTotal = 20
            End If
            _currentMark = _frameTotal
            DelayTimer.Enabled = True
        Else
            TopMenuStrip.Enabled = True
            OpenToolButton.Enabled = True
            SaveToolButton.Enabled = True
            NewToolButton.Enabled = True
            DeleteToolButton.Enabled = True
            ToolbarButton.Enabled = True
            SendToolButton.Enabled = True
            FooterPanel.Enabled = True
            MainSplitter.Enabled = True
            SideSplitter.Enabled = True
            DelayTimer.Enabled = False
            _pageState = 0
            For index As Integer = 1 To 10 : _flagTable(index) = 1 : Next
            ShowVisiblePieces()
            FooterPanel.Enabled = True
            TreeGroupBox.Enabled = True
            DelayTimer.Enabled = False
            TopMenuStrip.Enabled = True
            Enabled = True
            WaitLabel.Text = Chr(31)
            LoadSlotImages()
            RefreshPanel()
        End If
    End Sub


    ''' <summary>
    ''' Visits a node and then its children, depth first, writing each node's text to debug output
    ''' and showing it in a message box, one box per node.
    ''' </summary>
    Private Sub WalkNodes(ByVal d As TreeNode)
        Debug.WriteLine(d.Text)
        MessageBox.Show(d.Text)
        Dim e As TreeNode
        For Each e In d.Nodes
            WalkNodes(e)
        Next
    End Sub
    Private Sub WalkTree(ByVal d As TreeView)
        Dim e As TreeNode
        For Each e In d.Nodes
            WalkNodes(e)
        Next
    End Sub
    ''' <summary>
    ''' After SaveState, the user picks a path, slot 1's values are saved to the application
    ''' settings, and SettingsDialog is shown. If AllowWrite is still True when the dialog closes,
    ''' all tables are cleared and slot 1 is reloaded from the settings as they then stand.
    ''' </summary>
    Private Sub LoadProjectFile(ByVal d As Object, ByVal e As System.EventArgs) Handles NewMenuItem.Click
        Dim loaded As Boolean
        Dim skn As String
        Dim skne As String
        Dim sknf As String
        SaveState()
        If loaded = False Then
            ExportDialog.Filter = SettingKeys.Decode("")
            ExportDialog.FileName = SettingKeys.Decode("")

            If ExportDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                TreeGroupBox.Enabled = False


                Dim path = ExportDialog.FileName

                ' Scans back from the last character to the last "c", stopping at index 1 if none
                ' is found. Example: with that "c" at index 9 of a 20-character path, skn holds
                ' characters 0 to 9, skne 10 to 19, and sknf 10 to 14. A one-character path leaves
                ' loaded False. The loops use the _frameIndex field as a counter.
                Dim ai As Int16 = path.Length - 1
                If ai > 0 Then

                    Do While ai > 1 And path(ai) <> ("c")
                        ai = ai - 1
                    Loop

                    For _frameIndex = 0 To ai
                        skn = skn + path(_frameIndex)
                    Next

                    For _frameIndex = ai + 1 To path.Length - 1
                        skne = skne + path(_frameIndex)
                    Next


                    For _frameIndex = ai + 1 To path.Length - 6
                        sknf = sknf + path(_frameIndex)
                    Next

                    loaded = True
                Else
                    loaded = False
                End If
            End If
        End If

        ' Each setting written here is read back into the same slot-1 array below, so adding a
        ' setting needs a line in both lists. AllowWrite is then set to True before saving.
        If loaded = True Then
            WindowsApplication1.Settings1.Default.Width = _cellWidths2(1)
            WindowsApplication1.Settings1.Default.Height = _cellHeights2(1)
            WindowsApplication1.Settings1.Default.colort = _colorTones(1)
            WindowsApplication1.Settings1.Default.FileName = _filePaths(1)
            WindowsApplication1.Settings1.Default.speed = _animSpeed(1)
            WindowsApplication1.Settings1.Default.CodeCount = _codeValues(1)
            WindowsApplication1.Settings1.Default.ShowHints = _boolRowValuesA(1)
            WindowsApplication1.Settings1.Default.OpenEnded = _boolRowValuesB(1)
            WindowsApplication1.Settings1.Default.datap = _boolRowValuesC(1)
            WindowsApplication1.Settings1.Default.BorderX = _borderX(1)
            WindowsApplication1.Settings1.Default.BorderY = _borderY(1)
            WindowsApplication1.Settings1.Default.backx = _backgroundX(1)
            WindowsApplication1.Settings1.Default.backy = _backgroundY(1)
            WindowsApplication1.Settings1.Default.AnimationWidth = _animWidths(1)
            WindowsApplication1.Settings1.Default.AnimationHeight = _animHeights(1)
            WindowsApplication1.Settings1.Default.naheye = _lastSlot(1)
            WindowsApplication1.Settings1.Default.InfoText = _iconNames(1)
            WindowsApplication1.Settings1.Default.ProgramType = _lastGroup(1)
            WindowsApplication1.Settings1.Default.cheed = _checkValues(1)
            WindowsApplication1.Settings1.Default.HubModel = _hubNames(1)
            WindowsApplication1.Settings1.Default.CARD = _cardNames(1)
            WindowsApplication1.Settings1.Default.Tolerance = _floatRowValues(1)
            WindowsApplication1.Settings1.Default.AllowWrite = _allowFlags(1)
            WindowsApplication1.Settings1.Default.majaz = _majazFlags(1)
            WindowsApplication1.Settings1.Default.majox = _scaleX(1)
            WindowsApplication1.Settings1.Default.majoy = _scaleY(1)
            WindowsApplication1.Settings1.Default.UseSrgb = PanelIsColor(1)
            WindowsApplication1.Settings1.Default.AllowWrite = True
            WindowsApplication1.Settings1.Default.Save()
            Dim settingsForm As New SettingsDialog
            settingsForm.ShowDialog()
            TreeGroupBox.Enabled = True
            Dim slot As Int16 = 1

            ' When AllowWrite is False, the tables and slot values are left untouched, although
            ' the settings saved above remain.
            If WindowsApplication1.Settings1.Default.AllowWrite = True Then
                WindowsApplication1.Settings1.Default.WorkFolder = skn
                work = skn
                WindowsApplication1.Settings1.Default.nameled = skne
                WindowsApplication1.Settings1.Default.namfold = sknf
                WindowsApplication1.Settings1.Default.Save()

                MainPreview.Visible = False
                PreviewLarge.Visible = False
                ThumbnailThree.Visible = False
                ThumbnailTwo.Visible = False
                ThumbnailOne.Visible = False
                ThumbnailEight.Visible = False
                ThumbnailSeven.Visible = False
                ThumbnailSix.Visible = False
                ThumbnailFive.Visible = False
                ThumbnailFour.Visible = False

                InitializeDefaults()
                ' Removes the first node until RemoveAt throws on the empty collection; the empty
                ' Catch ends the loop.
                Try
                    Do While True
                        ContentTree.Nodes.RemoveAt(0)
                    Loop
                Catch tg As Exception
                End Try
                ' These loops use the panel, _currentPage2 and _frameIndex fields as counters and
                ' leave them at 51, 51 and 11, which is why they are set back to 1 below.
                For panel = 1 To 50
                    _boolRowFlags(panel) = False
                    For _currentPage2 = 1 To 50
                        _cellUsed(panel, _currentPage2) = False
                    Next
                Next
                For panel = 1 To 50
                    For row As Integer = 1 To 50
                        For _frameIndex = 1 To 10
                            _cellKinds(panel, row, _frameIndex) = 0
                            _lockedFlags(panel, row, _frameIndex) = False
                        Next
                    Next
                Next

                _cellWidths2(slot) = WindowsApplication1.Settings1.Default.Width
                _cellHeights2(slot) = WindowsApplication1.Settings1.Default.Height
                _colorTones(slot) = WindowsApplication1.Settings1.Default.colort
                _filePaths(slot) = WindowsApplication1.Settings1.Default.FileName
                _animSpeed(slot) = WindowsApplication1.Settings1.Default.speed
                _codeValues(slot) = WindowsApplication1.Settings1.Default.CodeCount
                _boolRowValuesA(slot) = WindowsApplication1.Settings1.Default.ShowHints
                _boolRowValuesB(slot) = WindowsApplication1.Settings1.Default.OpenEnded
                _boolRowValuesC(slot) = WindowsApplication1.Settings1.Default.datap

                _borderX(slot) = WindowsApplication1.Settings1.Default.BorderX
                _borderY(slot) = WindowsApplication1.Settings1.Default.BorderY
                _backgroundX(slot) = WindowsApplication1.Settings1.Default.backx
                _backgroundY(slot) = WindowsApplication1.Settings1.Default.backy
                _animWidths(slot) = WindowsApplication1.Settings1.Default.AnimationWidth
                _animHeights(slot) = WindowsApplication1.Settings1.Default.AnimationHeight
                _lastSlot(slot) = WindowsApplication1.Settings1.Default.naheye
                _iconNames(slot) = WindowsApplication1.Settings1.Default.InfoText
                _lastGroup(slot) = WindowsApplication1.Settings1.Default.ProgramType
                _checkValues(slot) = WindowsApplication1.Settings1.Default.cheed
                _hubNames(slot) = WindowsApplication1.Settings1.Default.HubModel
                _cardNames(slot) = WindowsApplication1.Settings1.Default.CARD
                _floatRowValues(slot) = WindowsApplication1.Settings1.Default.Tolerance
                _allowFlags(slot) = WindowsApplication1.Settings1.Default.AllowWrite
                _majazFlags(slot) = WindowsApplication1.Settings1.Default.majaz
                _scaleX(slot) = WindowsApplication1.Settings1.Default.majox
                _scaleY(slot) = WindowsApplication1.Settings1.Default.majoy
                PanelIsColor(slot) = WindowsApplication1.Settings1.Default.UseSrgb

                _boolRowFlags(slot) = True

                EffectGroupBox.Visible = True
                PreviewGroupBox.Visible = False
                TransferGroupBox.Visible = False
                ListPageGroupBox.Visible = False
                ProjectMenuItem.Enabled = True
                _selectedSlot = 1
                _activePanelAlt = 1
                _currentPage2 = 1
                panel = 1
                ' The indices are set to 1 both before and after PrepareCellTable, so SaveState
                ' sees slot, panel and page 1 whatever that call leaves in them.
                PrepareCellTable()
                _selectedSlot = 1
                _activePanelAlt = 1
                _currentPage2 = 1
                panel = 1
                SaveState()
                StatusTimer.Enabled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Page numbers above 50, or equal to 0, become 1 before the edge tables are read. The refresh
    ''' calls after saving the settings run in a fixed order.
    ''' </summary>
    Public Sub SaveCurrentSheet()
        If _currentPage2 > 50 Or _currentPage2 = 0 Then _currentPage2 = 1
        ' Each tile's width is right edge minus left edge and its height is bottom edge minus
        ' origin Y. Example: edges 40 and 10 give a width of 30.
        For _frameIndex = 1 To 10
            _tileWidths(_frameIndex) = _rightEdge(panel, _currentPage2, _frameIndex) - _leftEdge(panel, _currentPage2, _frameIndex)
            _cellHeights3(_frameIndex) = _bottomEdge(panel, _currentPage2, _frameIndex) - _originY(panel, _currentPage2, _frameIndex)
        Next
        RefreshLayout()
        EffectGroupBox.Visible = True
        PreviewGroupBox.Visible = False
        TransferGroupBox.Visible = False
        ListPageGroupBox.Visible = False
        ProjectMenuItem.Enabled = True
        WindowsApplication1.Settings1.Default.colort = _colorTones(panel)
        WindowsApplication1.Settings1.Default.majox = _scaleX(panel)
        WindowsApplication1.Settings1.Default.majoy = _scaleY(panel)
        WindowsApplication1.Settings1.Default.Width = _cellWidths2(panel)
        WindowsApplication1.Settings1.Default.Height = _cellHeights2(panel)
        WindowsApplication1.Settings1.Default.Save()
        LoadTileState()
        RenderPalette(Me, EventArgs.Empty)
        ResetPageBitmap(Me, EventArgs.Empty)
        OnSecondaryCheckChanged(Me, EventArgs.Empty)
        _lastGroup2 = _currentPage2
    End Sub

    ''' <summary>
    ''' Does nothing without a selected node. If any cell on the current page has a kind above 0, OK
    ''' must confirm; Cancel changes nothing, but BuildNodeIndexes still runs. Clearing covers all
    ''' 50 pages and ten cells of the current panel. The page number moves back one but never below
    ''' 1.
    ''' </summary>
    Private Sub DeleteSheet(ByVal d As Object, ByVal e As System.EventArgs) Handles HelpMenuItem2.Click
        Dim ng As Boolean
        If ContentTree.SelectedNode Is Nothing Then Exit Sub
        For _frameIndex = 1 To 10
            If _cellKinds(panel, _currentPage2, _frameIndex) > 0 Then
                ng = True
            End If
        Next
        If ng = True Then
            If MessageBox.Show(Chr(161), Chr(162), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then

                ' With _currentPage2 at 0, the tables are kept but the node is still removed. The
                ' _activePanelAlt field serves as the counter, so it is reset to 1 afterwards.
                If _currentPage2 > 0 Then
                    For _activePanelAlt = 1 To 10
                        For page As Short = 1 To 50
                            _cellKinds(panel, page, _activePanelAlt) = 0
                            _lockedFlags(panel, page, _activePanelAlt) = False
                            _cellUsed(panel, page) = False
                        Next
                    Next
                    _boolRowFlags(panel) = False
                    If _currentPage2 > 1 Then _currentPage2 = _currentPage2 - 1
                End If
                ContentTree.SelectedNode.Remove()
                MainPreview.Visible = False
                PreviewLarge.Visible = False
                ThumbnailThree.Visible = False
                ThumbnailTwo.Visible = False
                ThumbnailOne.Visible = False
                ThumbnailEight.Visible = False
                ThumbnailSeven.Visible = False
                ThumbnailSix.Visible = False
                ThumbnailFive.Visible = False
                ThumbnailFour.Visible = False
                _activePanelAlt = 1
            End If
        Else
            ' Clears and removes the same way without a prompt, since no cell on the page has a
            ' kind above 0.
            If _currentPage2 > 0 Then
                For _activePanelAlt = 1 To 10
                    For page As Short = 1 To 50
                        _cellKinds(panel, page, _activePanelAlt) = 0
                        _lockedFlags(panel, page, _activePanelAlt) = False
                        _cellUsed(panel, page) = False
                    Next
                Next
                _boolRowFlags(panel) = False
                If _currentPage2 > 1 Then _currentPage2 = _currentPage2 - 1
            End If
            ContentTree.SelectedNode.Remove()
            MainPreview.Visible = False
            PreviewLarge.Visible = False
            ThumbnailThree.Visible = False
            ThumbnailTwo.Visible = False
            ThumbnailOne.Visible = False
            ThumbnailEight.Visible = False
            ThumbnailSeven.Visible = False
            ThumbnailSix.Visible = False
            ThumbnailFive.Visible = False
            ThumbnailFour.Visible = False
            _activePanelAlt = 1
        End If
        BuildNodeIndexes()
    End Sub

    ''' <summary>
    ''' Saves state before the form closes.
    ''' </summary>
    Private Sub ExitButtonClick(ByVal d As Object, ByVal e As System.EventArgs) Handles EditMenuItem.Click
        SaveState()
        Close()
    End Sub
End Class
