' Manages the editor's ten slots per page on MainForm3: tree menu actions claim a free slot,
' BuildTileGrid rebuilds that slot's picture boxes and frame bitmaps, combo-box handlers store
' theme and background choices, and InitializeLayout sets the starting screen. Form fields indexed
' by panel, page (_currentPage2) and slot hold the shared state. _cellKinds records each slot as
' free (0) or as kind 1, 2 or 3. The add handlers write that kind before calling BuildTileGrid,
' which reads it to choose which group box and timers to turn on. _frameIndex is a form field, so
' HandleSaveClick and BuildTileGrid both overwrite it when they loop.
Imports System.Drawing.Imaging

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks whether page 1 of the current panel has any used slot. If it does, _allowFlags(panel)
    ''' becomes False and the reset block at the end is skipped. Settings are saved and the settings
    ''' dialog is shown modally, so the tolerance choice runs only after that dialog closes.
    ''' </summary>
    Private Sub HandleSaveClick(ByVal sender As Object, ByVal e As System.EventArgs)


        Dim found As Boolean
        ' The counter is the shared form field, not a local, so it is left at 11 after this loop.
        ' Slot 0 is checked here as well as slots 1 to 10.
        For _frameIndex = 0 To 10

            If _cellKinds(panel, 1, _frameIndex) > 0 Then found = True

        Next
        If found = True Then
            _allowFlags(panel) = False
        Else
            _allowFlags(panel) = True
        End If
        WindowsApplication1.Settings1.Default.Save()
        Dim dialog As New SettingsDialog
        dialog.ShowDialog()
        ' A value strictly above 60 takes the high branch; exactly 60 falls through to
        ' ApplyLowTolerance.
        If _floatRowValues(panel) > 60 Then
            ApplyHighTolerance()
        Else
            ApplyLowTolerance()
        End If
        ' Runs only when page 1 was empty. It rebuilds the cell table, clears both combo boxes,
        ' sets the panel state to 1 and shows only the effect group, the same visibility
        ' InitializeLayout sets.
        If _allowFlags(panel) = True Then
            PrepareCellTable()
            ThemeComboBox.Text = ""
            BackgroundComboBox.Text = ""
            _panelStates(panel) = 1
            RefreshLayout()
            EffectGroupBox.Visible = True
            PreviewGroupBox.Visible = False
            ListPageGroupBox.Visible = False
            TransferGroupBox.Visible = False
            NewToolButton.Enabled = True
        End If


    End Sub
    ''' <summary>
    ''' Skips everything until _boolRowFlags(panel) is set. Otherwise it stores both combo texts for
    ''' the current page, resets the selection the same way ResetSelection does, and starts the
    ''' auto-refresh timer.
    ''' </summary>
    Private Sub LoadPageImages(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThemeComboBox.SelectedIndexChanged
        ' The designer sets the pattern before any panel exists: there is no page to give it to.
        If Not _boolRowFlags(panel) Then Exit Sub

        _npTexts(panel, _currentPage2, 1) = ThemeComboBox.Text

        _anchorRow = 1
        _anchorCol = 1
        _cursorRow = 0
        _cursorCol = 0
        _clickedCol = 0
        _clickedRow = 0

        ' The background text is stored before the empty check below, so an empty background is
        ' recorded as well as triggering the blank bitmap.
        _fieldTexts(panel, _currentPage2, 1) = BackgroundComboBox.Text
        ' With no background chosen, a blank 24-bit canvas of the full scaled size fills bitmap
        ' slot 1. For example, cell width 32 with scale 4 and cell height 16 with scale 4 gives a
        ' 128 by 64 bitmap.
        If BackgroundComboBox.Text = "" Then
            _canvasBitmap = New Bitmap(_cellWidths2(panel) * _scaleX(panel), _cellHeights2(panel) * _scaleY(panel), PixelFormat.Format24bppRgb)
            _bitmapSlots(1) = _canvasBitmap
        End If

        ' With no theme chosen, the picker dialog runs modally. The item list is then rebuilt:
        ' three empty entries first, then each number from 1 to 1000 whose image file exists and
        ' passes the size filter.
        If ThemeComboBox.Text = "" Then
            DialogHost.Main.ImagePickerDialog.ShowDialog()
            ThemeComboBox.Items.Clear()
            ThemeComboBox.Items.Add("")
            ThemeComboBox.Items.Add("")
            ThemeComboBox.Items.Add("")
            Dim index As Int16
            For index = 1 To 1000

                ' The path is the startup folder plus decoded pieces around the number. Only files
                ' that exist are opened, so missing numbers are skipped without error.
                If System.IO.File.Exists(Application.StartupPath & SettingKeys.Decode(ChrW(16) & "]PM[ZM" & ChrW(16)) & index & SettingKeys.Decode(ChrW(17) & "]RO")) = True Then

                    ' _canvasImage must already hold an image before the first match, because it
                    ' is disposed before being replaced. After the loop it keeps the last image
                    ' that was opened.
                    _canvasImage.Dispose()
                    _canvasImage = New Bitmap(Application.StartupPath & SettingKeys.Decode(ChrW(16) & "]PM[ZM" & ChrW(16)) & index & SettingKeys.Decode(ChrW(17) & "]RO"))
                    ' Only images at most 64 wide and 32 high are listed. A 64 by 32 file is
                    ' added; a 65 by 20 file is not.
                    If _canvasImage.Width <= 64 Then
                        If _canvasImage.Height <= 32 Then

                            ThemeComboBox.Items.Add(index)

                        End If
                    End If
                End If


            Next
        End If
        AutoRefreshTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' Resets the anchor to 1,1 and the cursor and click positions to 0 whenever the second mode
    ''' combo changes, then lets the timer redraw.
    ''' </summary>
    Private Sub ResetSelection(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModeComboBox2.SelectedIndexChanged
        _anchorRow = 1
        _anchorCol = 1
        _cursorRow = 0
        _cursorCol = 0
        _clickedCol = 0
        _clickedRow = 0

        AutoRefreshTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' Resets the pending range to start at 1,1 with an end of 0,0. It has no Handles clause, so it
    ''' runs only where it is wired up or called.
    ''' </summary>
    Private Sub ResetPending(ByVal sender As Object, ByVal e As System.EventArgs)
        _pendingRow = 1
        _pendingCol = 1
        _pendingEndRow = 0
        _pendingEndCol = 0


    End Sub

    ''' <summary>
    ''' Lays out the picture boxes for _activePanelAlt and allocates its two frame bitmaps, sized by
    ''' _selectedSlot. It then routes the UI by the selected slot's kind. AddLeafNode and
    ''' AddBranchNode set both fields to the same slot before calling. Nothing is assigned to the
    ''' return value, so it returns Nothing.
    ''' </summary>
    Public Function BuildTileGrid() As Object

        ' A Bitmap with zero width or height throws ArgumentException, so the cell table is
        ' prepared first when either size of the selected slot is still 0.
        If _tileWidths(_selectedSlot) = 0 Or _cellHeights3(_selectedSlot) = 0 Then
            PrepareCellTable()
        End If

        ' Each slot from 1 to 10 shows one fixed control and re-adds the other nine plus the
        ' pointer to ContentPanel. The order is slot 1 MainPreview, 2 PreviewLarge, then 3 to 5
        ' ThumbnailThree down to ThumbnailOne, and 6 to 10 ThumbnailEight down to ThumbnailFour.
        If _activePanelAlt = 1 Then
            MainPreview.Visible = True
            ContentPanel.Controls.Add(ThumbnailFour)
            ContentPanel.Controls.Add(ThumbnailFive)
            ContentPanel.Controls.Add(ThumbnailSix)
            ContentPanel.Controls.Add(ThumbnailSeven)
            ContentPanel.Controls.Add(ThumbnailEight)
            ContentPanel.Controls.Add(ThumbnailOne)
            ContentPanel.Controls.Add(ThumbnailTwo)
            ContentPanel.Controls.Add(ThumbnailThree)
            ContentPanel.Controls.Add(PreviewLarge)
            ContentPanel.Controls.Add(PointerPictureBox)
            ' Fills frames 1 and 2 of this slot's image array with new blank bitmaps, replacing
            ' whatever was there. Index 0 is never set here.
            For _frameIndex = 1 To 2

                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot1Images(_frameIndex) = _outputBitmap

            Next
        End If

        If _activePanelAlt = 2 Then
            PreviewLarge.Visible = True
            ContentPanel.Controls.Add(ThumbnailFour)
            ContentPanel.Controls.Add(ThumbnailFive)
            ContentPanel.Controls.Add(ThumbnailSix)
            ContentPanel.Controls.Add(ThumbnailSeven)
            ContentPanel.Controls.Add(ThumbnailEight)
            ContentPanel.Controls.Add(ThumbnailOne)
            ContentPanel.Controls.Add(ThumbnailTwo)
            ContentPanel.Controls.Add(ThumbnailThree)
            ContentPanel.Controls.Add(MainPreview)
            ContentPanel.Controls.Add(PointerPictureBox)
            For _frameIndex = 1 To 2

                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot2Images(_frameIndex) = _outputBitmap

            Next
        End If

        If _activePanelAlt = 3 Then
            ThumbnailThree.Visible = True
            ContentPanel.Controls.Add(ThumbnailFour)
            ContentPanel.Controls.Add(ThumbnailFive)
            ContentPanel.Controls.Add(ThumbnailSix)
            ContentPanel.Controls.Add(ThumbnailSeven)
            ContentPanel.Controls.Add(ThumbnailEight)
            ContentPanel.Controls.Add(ThumbnailOne)
            ContentPanel.Controls.Add(ThumbnailTwo)
            ContentPanel.Controls.Add(PreviewLarge)
            ContentPanel.Controls.Add(MainPreview)
            ContentPanel.Controls.Add(PointerPictureBox)
            For _frameIndex = 1 To 2

                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot3Images(_frameIndex) = _outputBitmap

            Next
        End If

        If _activePanelAlt = 4 Then
            ThumbnailTwo.Visible = True
            ContentPanel.Controls.Add(ThumbnailFour)
            ContentPanel.Controls.Add(ThumbnailFive)
            ContentPanel.Controls.Add(ThumbnailSix)
            ContentPanel.Controls.Add(ThumbnailSeven)
            ContentPanel.Controls.Add(ThumbnailEight)
            ContentPanel.Controls.Add(ThumbnailOne)
            ContentPanel.Controls.Add(ThumbnailThree)
            ContentPanel.Controls.Add(PreviewLarge)
            ContentPanel.Controls.Add(MainPreview)
            ContentPanel.Controls.Add(PointerPictureBox)
            For _frameIndex = 1 To 2

                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot4Images(_frameIndex) = _outputBitmap

            Next

        End If

        If _activePanelAlt = 5 Then
            ThumbnailOne.Visible = True
            ContentPanel.Controls.Add(ThumbnailFour)
            ContentPanel.Controls.Add(ThumbnailFive)
            ContentPanel.Controls.Add(ThumbnailSix)
            ContentPanel.Controls.Add(ThumbnailSeven)
            ContentPanel.Controls.Add(ThumbnailEight)
            ContentPanel.Controls.Add(ThumbnailTwo)
            ContentPanel.Controls.Add(ThumbnailThree)
            ContentPanel.Controls.Add(PreviewLarge)
            ContentPanel.Controls.Add(MainPreview)
            ContentPanel.Controls.Add(PointerPictureBox)
            For _frameIndex = 1 To 2

                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot5Images(_frameIndex) = _outputBitmap

            Next
        End If

        If _activePanelAlt = 6 Then
            ThumbnailEight.Visible = True
            ContentPanel.Controls.Add(ThumbnailFour)
            ContentPanel.Controls.Add(ThumbnailFive)
            ContentPanel.Controls.Add(ThumbnailSix)
            ContentPanel.Controls.Add(ThumbnailSeven)
            ContentPanel.Controls.Add(ThumbnailOne)
            ContentPanel.Controls.Add(ThumbnailTwo)
            ContentPanel.Controls.Add(ThumbnailThree)
            ContentPanel.Controls.Add(PreviewLarge)
            ContentPanel.Controls.Add(MainPreview)
            ContentPanel.Controls.Add(PointerPictureBox)
            For _frameIndex = 1 To 2

                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot6Images(_frameIndex) = _outputBitmap

            Next
        End If

        If _activePanelAlt = 7 Then
            ThumbnailSeven.Visible = True
            ContentPanel.Controls.Add(ThumbnailFour)
            ContentPanel.Controls.Add(ThumbnailFive)
            ContentPanel.Controls.Add(ThumbnailSix)
            ContentPanel.Controls.Add(ThumbnailEight)
            ContentPanel.Controls.Add(ThumbnailOne)
            ContentPanel.Controls.Add(ThumbnailTwo)
            ContentPanel.Controls.Add(ThumbnailThree)
            ContentPanel.Controls.Add(PreviewLarge)
            ContentPanel.Controls.Add(MainPreview)
            ContentPanel.Controls.Add(PointerPictureBox)
            For _frameIndex = 1 To 2

                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot7Images(_frameIndex) = _outputBitmap

            Next
        End If

        If _activePanelAlt = 8 Then
            ThumbnailSix.Visible = True
            ContentPanel.Controls.Add(ThumbnailFour)
            ContentPanel.Controls.Add(ThumbnailFive)
            ContentPanel.Controls.Add(ThumbnailSeven)
            ContentPanel.Controls.Add(ThumbnailEight)
            ContentPanel.Controls.Add(ThumbnailOne)
            ContentPanel.Controls.Add(ThumbnailTwo)
            ContentPanel.Controls.Add(ThumbnailThree)
            ContentPanel.Controls.Add(PreviewLarge)
            ContentPanel.Controls.Add(MainPreview)
            ContentPanel.Controls.Add(PointerPictureBox)
            For _frameIndex = 1 To 2

                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot8Images(_frameIndex) = _outputBitmap

            Next
        End If

        If _activePanelAlt = 9 Then
            ThumbnailFive.Visible = True
            ContentPanel.Controls.Add(ThumbnailFour)
            ContentPanel.Controls.Add(ThumbnailSix)
            ContentPanel.Controls.Add(ThumbnailSeven)
            ContentPanel.Controls.Add(ThumbnailEight)
            ContentPanel.Controls.Add(ThumbnailOne)
            ContentPanel.Controls.Add(ThumbnailTwo)
            ContentPanel.Controls.Add(ThumbnailThree)
            ContentPanel.Controls.Add(PreviewLarge)
            ContentPanel.Controls.Add(MainPreview)
            ContentPanel.Controls.Add(PointerPictureBox)
            For _frameIndex = 1 To 2

                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot9Images(_frameIndex) = _outputBitmap

            Next
        End If

        If _activePanelAlt = 10 Then
            ThumbnailFour.Visible = True
            ContentPanel.Controls.Add(ThumbnailFive)
            ContentPanel.Controls.Add(ThumbnailSix)
            ContentPanel.Controls.Add(ThumbnailSeven)
            ContentPanel.Controls.Add(ThumbnailEight)
            ContentPanel.Controls.Add(ThumbnailOne)
            ContentPanel.Controls.Add(ThumbnailTwo)
            ContentPanel.Controls.Add(ThumbnailThree)
            ContentPanel.Controls.Add(PreviewLarge)
            ContentPanel.Controls.Add(MainPreview)
            ContentPanel.Controls.Add(PointerPictureBox)
            For _frameIndex = 1 To 2

                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot10Images(_frameIndex) = _outputBitmap

            Next
        End If

        ' Kind 1 shows the list page and rescans saved files. Kind 2 starts both refresh timers
        ' and shows the preview group. Any other kind, including 3 from AddTextNode, changes no
        ' group box here.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            ListPageGroupBox.Visible = True
            PreviewGroupBox.Visible = False
            TransferGroupBox.Visible = False
            RefreshEditorView()
            ScanSavedFiles()
        End If
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            RefreshTimer.Enabled = True
            RefreshTimer2.Enabled = True
            ListPageGroupBox.Visible = False
            TransferGroupBox.Visible = False
            PreviewGroupBox.Visible = True
            RefreshEditorView()
        End If

    End Function

    ''' <summary>
    ''' Claims the first free slot on the current page as kind 1 and adds a tree node with image 1
    ''' under the selected node. It then applies panel borders and rebuilds the grid for that slot.
    ''' </summary>
    Private Sub AddLeafNode(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteMenuItem.Click
        _activePanelAlt = 1
        Do
            ' Searches from slot 1 and stops at the first free one: with slots 1 to 3 used, slot 4
            ' is taken. If slot 10 is also used, a message is shown and nothing is added.
            If _cellKinds(panel, _currentPage2, _activePanelAlt) = 0 Then Exit Do
            If _activePanelAlt = 10 Then
                MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            _activePanelAlt += 1
        Loop

        Dim node As New TreeNode(SettingKeys.GetText("B373835D375729242A073E1C842A1F8B0A31"), 1, 1)
        node.ContextMenuStrip = ImageContextMenu
        ' Encodes panel, page and slot into one number: page 2, panel 1, slot 3 gives 11 + 0 + 3 +
        ' 1 = 15. Panel 2, page 1, slot 1 gives 552.
        node.Name = (_currentPage2 - 1) * 11 + (panel - 1) * 550 + _activePanelAlt + 1
        ' A node must be selected in ContentTree, since the new node is added as its child.
        ContentTree.SelectedNode.Nodes.Add(node)

        _cellKinds(panel, _currentPage2, _activePanelAlt) = 1
        _selectedSlot = _activePanelAlt
        ApplyPanelBorders()
        RefreshTimer.Enabled = True
        BuildTileGrid()
    End Sub
    ''' <summary>
    ''' Same slot search and naming as AddLeafNode, but it records kind 2 and uses image 2. It does
    ''' not call ApplyPanelBorders, and it also starts RefreshTimer when every slot is full.
    ''' </summary>
    Private Sub AddBranchNode(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddMenuItem.Click
        _activePanelAlt = 1
        Do
            If _cellKinds(panel, _currentPage2, _activePanelAlt) = 0 Then Exit Do
            If _activePanelAlt = 10 Then
                MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                RefreshTimer.Enabled = True
                Exit Sub
            End If
            _activePanelAlt += 1
        Loop
        Dim node As New TreeNode(SettingKeys.GetText("B373835D3757292C8728858931847C"), 2, 2)
        node.ContextMenuStrip = ImageContextMenu
        node.Name = (_currentPage2 - 1) * 11 + (panel - 1) * 550 + _activePanelAlt + 1
        ContentTree.SelectedNode.Nodes.Add(node)

        _cellKinds(panel, _currentPage2, _activePanelAlt) = 2
        _selectedSlot = _activePanelAlt

        RefreshTimer.Enabled = True
        BuildTileGrid()
    End Sub
    ''' <summary>
    ''' Claims the first free slot as kind 3. Both the node name and _cellCodes get the page and
    ''' slot joined as text, so page 2, slot 3 gives "23". It does not set _selectedSlot, so
    ''' BuildTileGrid sizes and routes by whichever slot was selected before.
    ''' </summary>
    Private Sub AddTextNode(ByVal sender As Object, ByVal e As System.EventArgs)
        _activePanelAlt = 1
        Do
            If _cellKinds(panel, _currentPage2, _activePanelAlt) = 0 Then Exit Do
            If _activePanelAlt = 10 Then
                MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                RefreshTimer.Enabled = True
                Exit Sub
            End If
            _activePanelAlt += 1
        Loop

        ContentTree.SelectedNode.Nodes.Add(CStr(_activePanelAlt), "").Name = _currentPage2 & _activePanelAlt
        _cellCodes(panel, _currentPage2, _activePanelAlt) = _currentPage2 & _activePanelAlt
        _cellKinds(panel, _currentPage2, _activePanelAlt) = 3

        RefreshTimer.Enabled = True
        BuildTileGrid()
    End Sub
    ''' <summary>
    ''' The tree's Move event is handled with an empty body, so moving the tree does nothing.
    ''' </summary>
    Private Sub OnEmptyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentTree.Move

    End Sub

    ''' <summary>
    ''' Puts the pointer and all ten preview boxes into ContentPanel, gives the ten boxes a single
    ''' border, attaches the tree's context menu, and starts with only the effect group visible.
    ''' </summary>
    Public Sub InitializeLayout()

        ' The pointer box is added first, before the ten preview boxes.
        ContentPanel.Controls.Add(PointerPictureBox)

        ContentPanel.Controls.Add(ThumbnailFour)

        ContentPanel.Controls.Add(ThumbnailFive)

        ContentPanel.Controls.Add(ThumbnailSix)

        ContentPanel.Controls.Add(ThumbnailSeven)

        ContentPanel.Controls.Add(ThumbnailEight)

        ContentPanel.Controls.Add(ThumbnailOne)

        ContentPanel.Controls.Add(ThumbnailTwo)

        ContentPanel.Controls.Add(ThumbnailThree)

        ContentPanel.Controls.Add(PreviewLarge)

        ContentPanel.Controls.Add(MainPreview)

        MainPreview.BorderStyle = BorderStyle.FixedSingle
        PreviewLarge.BorderStyle = BorderStyle.FixedSingle

        ThumbnailThree.BorderStyle = BorderStyle.FixedSingle

        ThumbnailTwo.BorderStyle = BorderStyle.FixedSingle

        ThumbnailOne.BorderStyle = BorderStyle.FixedSingle

        ThumbnailEight.BorderStyle = BorderStyle.FixedSingle

        ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle

        ThumbnailSix.BorderStyle = BorderStyle.FixedSingle

        ThumbnailFive.BorderStyle = BorderStyle.FixedSingle

        ThumbnailFour.BorderStyle = BorderStyle.FixedSingle
        ' Right-clicking the tree itself uses TreeContextMenu, while nodes added by the add
        ' handlers carry ImageContextMenu.
        ContentTree.ContextMenuStrip = TreeContextMenu

        EffectGroupBox.Visible = True
        PreviewGroupBox.Visible = False
        ListPageGroupBox.Visible = False
        TransferGroupBox.Visible = False


    End Sub


End Class
