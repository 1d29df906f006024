' Handles the selection highlight for ten preview picture boxes, adds tree nodes into free grid
' cells, stores background choices (image file, colour, list entry), and streams a source stream
' to a device over UDP. Grid state is indexed by `panel` and `_currentPage2`, and each cell's kind
' lives in `_cellKinds`; `_selectedSlot` picks the raised box. Most handlers store their input in
' a per-panel, per-page array and then enable `AutoRefreshTimer`. `RunTransferLoop` updates
' `_bytesSent` and the block counters, and `UpdateProgress` polls those values on `AutoTimer`
' ticks and calls `EndTransfer` once `_transferThread` has stopped.
Imports System.Net.Sockets
Imports System.io
Imports System.Threading

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps `_selectedSlot` 1 to 10 onto one picture box, which gets a Fixed3D border while the
    ''' other nine get FixedSingle. Each block also passes every box except the selected one to
    ''' `ContentPanel.Controls.Add`, with `PointerPictureBox` last. The blocks are separate Ifs, not
    ''' ElseIf, and each sets `_selectedSlot` to the value it tested, so only one block runs per
    ''' call. Any other value (0, 11, negative) changes nothing.
    ''' </summary>
    Sub ApplyPanelBorders()
        ' Slot 1 raises `MainPreview`, and the slot order does not follow the thumbnail names: 2
        ' is `PreviewLarge`, 3 `ThumbnailThree`, 4 `ThumbnailTwo`, 5 `ThumbnailOne`, 6
        ' `ThumbnailEight`, 7 `ThumbnailSeven`, 8 `ThumbnailSix`, 9 `ThumbnailFive`, 10
        ' `ThumbnailFour`.
        If _selectedSlot = 1 Then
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
            MainPreview.BorderStyle = BorderStyle.Fixed3D
            PreviewLarge.BorderStyle = BorderStyle.FixedSingle
            ThumbnailThree.BorderStyle = BorderStyle.FixedSingle
            ThumbnailTwo.BorderStyle = BorderStyle.FixedSingle
            ThumbnailOne.BorderStyle = BorderStyle.FixedSingle
            ThumbnailEight.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSix.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFive.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFour.BorderStyle = BorderStyle.FixedSingle
            _selectedSlot = 1
        End If
        ' Slot 2 raises `PreviewLarge`, so `MainPreview` is among the boxes re-added and
        ' `PreviewLarge` is left out.
        If _selectedSlot = 2 Then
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
            MainPreview.BorderStyle = BorderStyle.FixedSingle
            PreviewLarge.BorderStyle = BorderStyle.Fixed3D
            ThumbnailThree.BorderStyle = BorderStyle.FixedSingle
            ThumbnailTwo.BorderStyle = BorderStyle.FixedSingle
            ThumbnailOne.BorderStyle = BorderStyle.FixedSingle
            ThumbnailEight.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSix.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFive.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFour.BorderStyle = BorderStyle.FixedSingle
            _selectedSlot = 2
        End If
        ' Slot 3 raises `ThumbnailThree`.
        If _selectedSlot = 3 Then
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
            MainPreview.BorderStyle = BorderStyle.FixedSingle
            PreviewLarge.BorderStyle = BorderStyle.FixedSingle
            ThumbnailThree.BorderStyle = BorderStyle.Fixed3D
            ThumbnailTwo.BorderStyle = BorderStyle.FixedSingle
            ThumbnailOne.BorderStyle = BorderStyle.FixedSingle
            ThumbnailEight.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSix.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFive.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFour.BorderStyle = BorderStyle.FixedSingle
            _selectedSlot = 3
        End If
        ' Slot 4 raises `ThumbnailTwo`.
        If _selectedSlot = 4 Then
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
            MainPreview.BorderStyle = BorderStyle.FixedSingle
            PreviewLarge.BorderStyle = BorderStyle.FixedSingle
            ThumbnailThree.BorderStyle = BorderStyle.FixedSingle
            ThumbnailTwo.BorderStyle = BorderStyle.Fixed3D
            ThumbnailOne.BorderStyle = BorderStyle.FixedSingle
            ThumbnailEight.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSix.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFive.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFour.BorderStyle = BorderStyle.FixedSingle
            _selectedSlot = 4
        End If
        ' Slot 5 raises `ThumbnailOne`.
        If _selectedSlot = 5 Then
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
            MainPreview.BorderStyle = BorderStyle.FixedSingle
            PreviewLarge.BorderStyle = BorderStyle.FixedSingle
            ThumbnailThree.BorderStyle = BorderStyle.FixedSingle
            ThumbnailTwo.BorderStyle = BorderStyle.FixedSingle
            ThumbnailOne.BorderStyle = BorderStyle.Fixed3D
            ThumbnailEight.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSix.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFive.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFour.BorderStyle = BorderStyle.FixedSingle
            _selectedSlot = 5
        End If
        ' Slot 6 raises `ThumbnailEight`.
        If _selectedSlot = 6 Then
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
            MainPreview.BorderStyle = BorderStyle.FixedSingle
            PreviewLarge.BorderStyle = BorderStyle.FixedSingle
            ThumbnailThree.BorderStyle = BorderStyle.FixedSingle
            ThumbnailTwo.BorderStyle = BorderStyle.FixedSingle
            ThumbnailOne.BorderStyle = BorderStyle.FixedSingle
            ThumbnailEight.BorderStyle = BorderStyle.Fixed3D
            ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSix.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFive.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFour.BorderStyle = BorderStyle.FixedSingle
            _selectedSlot = 6
        End If
        ' Slot 7 raises `ThumbnailSeven`.
        If _selectedSlot = 7 Then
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
            MainPreview.BorderStyle = BorderStyle.FixedSingle
            PreviewLarge.BorderStyle = BorderStyle.FixedSingle
            ThumbnailThree.BorderStyle = BorderStyle.FixedSingle
            ThumbnailTwo.BorderStyle = BorderStyle.FixedSingle
            ThumbnailOne.BorderStyle = BorderStyle.FixedSingle
            ThumbnailEight.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSeven.BorderStyle = BorderStyle.Fixed3D
            ThumbnailSix.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFive.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFour.BorderStyle = BorderStyle.FixedSingle
            _selectedSlot = 7
        End If
        ' Slot 8 raises `ThumbnailSix`.
        If _selectedSlot = 8 Then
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
            MainPreview.BorderStyle = BorderStyle.FixedSingle
            PreviewLarge.BorderStyle = BorderStyle.FixedSingle
            ThumbnailThree.BorderStyle = BorderStyle.FixedSingle
            ThumbnailTwo.BorderStyle = BorderStyle.FixedSingle
            ThumbnailOne.BorderStyle = BorderStyle.FixedSingle
            ThumbnailEight.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSix.BorderStyle = BorderStyle.Fixed3D
            ThumbnailFive.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFour.BorderStyle = BorderStyle.FixedSingle
            _selectedSlot = 8
        End If
        ' Slot 9 raises `ThumbnailFive`.
        If _selectedSlot = 9 Then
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
            MainPreview.BorderStyle = BorderStyle.FixedSingle
            PreviewLarge.BorderStyle = BorderStyle.FixedSingle
            ThumbnailThree.BorderStyle = BorderStyle.FixedSingle
            ThumbnailTwo.BorderStyle = BorderStyle.FixedSingle
            ThumbnailOne.BorderStyle = BorderStyle.FixedSingle
            ThumbnailEight.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSix.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFive.BorderStyle = BorderStyle.Fixed3D
            ThumbnailFour.BorderStyle = BorderStyle.FixedSingle
            _selectedSlot = 9
        End If
        ' Slot 10 raises `ThumbnailFour`, the last box in the mapping.
        If _selectedSlot = 10 Then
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
            MainPreview.BorderStyle = BorderStyle.FixedSingle
            PreviewLarge.BorderStyle = BorderStyle.FixedSingle
            ThumbnailThree.BorderStyle = BorderStyle.FixedSingle
            ThumbnailTwo.BorderStyle = BorderStyle.FixedSingle
            ThumbnailOne.BorderStyle = BorderStyle.FixedSingle
            ThumbnailEight.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle
            ThumbnailSix.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFive.BorderStyle = BorderStyle.FixedSingle
            ThumbnailFour.BorderStyle = BorderStyle.Fixed3D
            _selectedSlot = 10
        End If
    End Sub


    ''' <summary>
    ''' Claims the first empty cell (kind 0) among slots 1 to 10 of the current panel and page,
    ''' marks it kind 1, adds a matching tree node with image index 1, selects the slot and
    ''' refreshes the borders. When all ten cells are taken, it shows a message and jumps to
    ''' `NodeDone`, so the borders, `RefreshTimer` and `BuildTileGrid` still run with the old
    ''' selection. Any exception, such as an index outside the arrays, ends in the same message box.
    ''' </summary>
    Private Sub AddPrimaryNode(ByVal d As System.Object, ByVal e As System.EventArgs)
        Try
            _activePanelAlt = 1
            ' The search starts at slot 1 and stops at the first zero. The `>= 10` test fires only
            ' when slot 10 is also occupied, so all ten slots are checked before giving up.
            Do Until _cellKinds(panel, _currentPage2, _activePanelAlt) = 0
                If _activePanelAlt >= 10 Then
                    MessageBox.Show(SettingKeys.bem(""), SettingKeys.bem(""), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    GoTo NodeDone
                End If
                _activePanelAlt = _activePanelAlt + 1
            Loop
            Dim i As New TreeNode(SettingKeys.bem(""), 1, 1)
            i.ContextMenuStrip = ImageContextMenu
            ' Builds the node key from page, panel and slot. For example, panel 2, page 3 and slot
            ' 4 give 2*11 + 1*550 + 4 + 1 = 577. With a stride of 11 per page and 550 per panel,
            ' keys stay distinct while the page is 50 or less. The integer converts implicitly to
            ' the node's Name string.
            i.Name = (_currentPage2 - 1) * 11 + (panel - 1) * 550 + _activePanelAlt + 1
            ' The node goes under the panel's top-level node and then the page's child node, whose
            ' positions come from `_panelNodeIndex` and `_childNodeIndex` rather than from the
            ' panel and page numbers directly.
            ContentTree.Nodes(_panelNodeIndex(panel)).Nodes(_childNodeIndex(panel, _currentPage2)).Nodes.Add(i)
            _cellKinds(panel, _currentPage2, _activePanelAlt) = 1
            _selectedSlot = _activePanelAlt
NodeDone:
            ApplyPanelBorders()
            RefreshTimer.Enabled = True
            BuildTileGrid()
        Catch ex As Exception
            MessageBox.Show(SettingKeys.bem(""), SettingKeys.bem(""), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as `AddPrimaryNode` but marks the cell kind 2 and uses image index 2. It does
    ''' not call `ApplyPanelBorders`, so the borders keep showing the previous selection even though
    ''' `_selectedSlot` has moved.
    ''' </summary>
    Private Sub AddSecondaryNode(ByVal d As System.Object, ByVal e As System.EventArgs)
        Try
            _activePanelAlt = 1
            Do Until _cellKinds(panel, _currentPage2, _activePanelAlt) = 0
                If _activePanelAlt >= 10 Then
                    MessageBox.Show(SettingKeys.bem(""), SettingKeys.bem(""), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    GoTo NodeDone
                End If
                _activePanelAlt = _activePanelAlt + 1
            Loop
            Dim i As New TreeNode(SettingKeys.bem(""), 2, 2)
            i.ContextMenuStrip = ImageContextMenu
            ' Uses the same key formula as the primary node, so the two kinds of node share one
            ' key space and are told apart by the value in `_cellKinds`.
            i.Name = (_currentPage2 - 1) * 11 + (panel - 1) * 550 + _activePanelAlt + 1
            ContentTree.Nodes(_panelNodeIndex(panel)).Nodes(_childNodeIndex(panel, _currentPage2)).Nodes.Add(i)
            _cellKinds(panel, _currentPage2, _activePanelAlt) = 2
            _selectedSlot = _activePanelAlt
NodeDone:
            RefreshTimer.Enabled = True
            BuildTileGrid()
        Catch ex As Exception
            MessageBox.Show(SettingKeys.bem(""), SettingKeys.bem(""), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub EnableNext(ByVal d As System.Object, ByVal e As System.EventArgs)
        AutoRefreshTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Lets the user pick a background file. The chosen path goes into the text box, which raises
    ''' `TextChanged` and so stores the path through `SaveFileName` whenever it differs from the
    ''' current text.
    ''' </summary>
    Private Sub BrowseFile(ByVal d As System.Object, ByVal e As System.EventArgs) Handles BackgroundBrowseButton.Click
        Try
            FileOpenDialog.Filter = SettingKeys.bem("]RO" + ChrW(31) + "YVSZLC" + ChrW(21) + ChrW(17) + "]ROCUOZX" + ChrW(31) + "YVSZLC" + ChrW(21) + ChrW(17) + "UOXCXVY" + ChrW(31) + "YVSZLC" + ChrW(21) + ChrW(17) + "XVY")
        Catch ex As ArgumentException
            ' The hidden filter is no filter string here: the dialog then lists every file.
        End Try
        ' The cached image is marked stale only when the dialog returns OK. Cancelling leaves the
        ' path and `_hasLoadedImage` as they were.
        If FileOpenDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            BackgroundPathTextBox.Text = FileOpenDialog.FileName
            _hasLoadedImage = False
            AutoRefreshTimer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Stores the radio's state in `_boolGrid21` for the current panel and page on both check and
    ''' uncheck. Only the radio that becomes checked rearranges the controls: this one enables the
    ''' path box and the browse button and disables the colour group and the combo box.
    ''' </summary>
    Private Sub OnPrimaryCheckChanged(ByVal d As System.Object, ByVal e As System.EventArgs) Handles BackgroundRadio2.CheckedChanged
        _boolGrid21(panel, _currentPage2, 1) = BackgroundRadio2.Checked
        If BackgroundRadio2.Checked = True Then
            BackgroundPathTextBox.Enabled = True
            BackgroundColorGroupBox.Enabled = False
            BackgroundBrowseButton.Enabled = True
            _hasLoadedImage = False
            BackgroundComboBox.Enabled = False
            AutoRefreshTimer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Enables the colour group and disables the file and list controls. Unlike the other two
    ''' radios, it leaves `_hasLoadedImage` unchanged.
    ''' </summary>
    Private Sub OnSecondaryCheckChanged(ByVal d As System.Object, ByVal e As System.EventArgs) Handles BackgroundRadio1.CheckedChanged
        _boolGrid20(panel, _currentPage2, 1) = BackgroundRadio1.Checked
        If BackgroundRadio1.Checked = True Then
            BackgroundPathTextBox.Enabled = False
            BackgroundColorGroupBox.Enabled = True
            BackgroundBrowseButton.Enabled = False
            BackgroundComboBox.Enabled = False
            AutoRefreshTimer.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Reads the colour under the mouse from the swatch image, scaling the click from control size
    ''' to image size with integer division. For example, a 384-pixel-wide box over a 192-pixel
    ''' image turns x = 100 into pixel 100*192\384 = 50. The colour is stored in
    ''' `FillColorDialog.Color` without opening the dialog.
    ''' </summary>
    Private Sub PickColorFromImage(ByVal d As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BackgroundColorBox.MouseDown
        Dim i As New Bitmap(192, 24, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        ' The freshly allocated bitmap is replaced at once by the picture box's image, so sampling
        ' depends only on `BackgroundColorBox.Image`, which must be set.
        i = BackgroundColorBox.Image
        Dim f As Color = i.GetPixel(e.X * i.Width \ BackgroundColorBox.Width, e.Y * i.Height \ BackgroundColorBox.Height)
        FillColorDialog.Color = f
        AutoRefreshTimer.Enabled = True
    End Sub
    Private Sub OnEmptyEvent(ByVal d As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' The dialog result is ignored. On Cancel the dialog keeps its previous `Color`, and the
    ''' refresh timer is enabled in either case.
    ''' </summary>
    Private Sub ChooseColor(ByVal d As System.Object, ByVal e As System.EventArgs) Handles BackgroundColorButton.Click
        FillColorDialog.ShowDialog()
        AutoRefreshTimer.Enabled = True
    End Sub


    ''' <summary>
    ''' Keeps the typed or browsed path in slot 1 of `_captionTexts` for the current panel and page,
    ''' so switching panel or page can restore it.
    ''' </summary>
    Private Sub SaveFileName(ByVal d As System.Object, ByVal e As System.EventArgs) Handles BackgroundPathTextBox.TextChanged
        _captionTexts(panel, _currentPage2, 1) = BackgroundPathTextBox.Text
        _hasLoadedImage = False
        AutoRefreshTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' Enables only the combo box, disables the file and colour controls, and marks the cached
    ''' image stale.
    ''' </summary>
    Private Sub OnTertiaryCheckChanged(ByVal d As System.Object, ByVal e As System.EventArgs) Handles BackgroundRadio3.CheckedChanged
        _boolGrid22(panel, _currentPage2, 1) = BackgroundRadio3.Checked
        If BackgroundRadio3.Checked = True Then
            BackgroundPathTextBox.Enabled = False
            BackgroundColorGroupBox.Enabled = False
            BackgroundBrowseButton.Enabled = False
            _hasLoadedImage = False
            BackgroundComboBox.Enabled = True
            AutoRefreshTimer.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Stores the combo box text for the current panel and page and resets `_fileIndex` to 0 on
    ''' every change.
    ''' </summary>
    Private Sub ResetPageBitmap(ByVal d As System.Object, ByVal e As System.EventArgs) Handles BackgroundComboBox.TextChanged
        _fileIndex = 0
        _fieldTexts(panel, _currentPage2, 1) = BackgroundComboBox.Text
        ' For one particular entry, a blank 24-bit canvas replaces `_bitmapSlots(1)`. Its size is
        ' the cell size times the panel scale; for example, width 32 with scale 4 gives 128
        ' pixels.
        If BackgroundComboBox.Text = SettingKeys.bem("") Then
            _canvasBitmap = New Bitmap(_cellWidths2(panel) * _scaleX(panel), _cellHeights2(panel) * _scaleY(panel), System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            _bitmapSlots(1) = _canvasBitmap
        End If
        _hasLoadedImage = False
        AutoRefreshTimer.Enabled = True
    End Sub


    ''' <summary>
    ''' Sends `_sourceStream` one packet every 8 ms through a phase machine. Phases 0 to 3 send
    ''' header packets; after that the machine alternates between phase 4 (type byte 10) and phase 5
    ''' (type byte 11), each reading 1024 bytes. Each packet copies `_dataBuffer` to offset 16 of
    ''' `_packet`. The loop stops once `_bytesSent` + 2000 reaches the stream length, or when the
    ''' block counter passes its top in phase 5.
    ''' </summary>
    Sub RunTransferLoop()
        Dim _1 As Byte
        ' The loop ends through `Exit For`. Its bound of about 300 million passes at 8 ms each
        ' allows roughly 27 days of sleeping.
        For i2 = 0 To 300000000
            Thread.Sleep(8)
            If _bytesSent + 2000 < _sourceStream.Length Then
                ' When the socket is not connected, the iteration only calls `Connect`, and the
                ' same phase is retried 8 ms later.
                If _udpClient.Client.Connected Then
                    If _phase = 0 Then
                        _packet(8) = 10
                        _packet(9) = 0
                        _packet(10) = 0
                        _packet(11) = 0
                        _packet(12) = 0
                        _packet(13) = 0
                        _packet(14) = 0
                        _packet(15) = 0
                        ' Copies `_packet.Length` - 52 bytes. For example, a 1076-byte packet
                        ' copies 1024 bytes, which land at offsets 16 to 1039 of the packet when
                        ' the send step copies them back.
                        For i3 As Short = 0 To _packet.Length - 53
                            _dataBuffer(i3) = _buffer(i3)
                        Next
                        _dataBuffer(0 + _headerOffset) = 100
                        _dataBuffer(1 + _headerOffset) = 100
                        _dataBuffer(2 + _headerOffset) = 100
                        _dataBuffer(3 + _headerOffset) = 100
                        ' The first record after `_headerOffset` holds four bytes of 100, the
                        ' channel id, a flag byte, two zeros, then start and end block numbers of
                        ' three bytes each, low byte first.
                        _dataBuffer(4 + _headerOffset) = _channelId

                        ' `_1` is a local that starts at 0. Bits 7 and 6 follow the two per-panel
                        ' flags, and bit 5 is set when `_flagEnabled` is False.
                        If _boolRowValuesB(panel) = True Then
                            _1 = _1 Or (1 << 7)
                        Else
                            _1 = _1 And (&HFF - (1 << 7))
                        End If
                        If _boolRowValuesC(panel) = True Then
                            _1 = _1 Or (1 << 6)
                        Else
                            _1 = _1 And (&HFF - (1 << 6))
                        End If
                        If _flagEnabled = True Then
                            _1 = _1 And (&HFF - (1 << 5))
                        Else
                            _1 = _1 Or (1 << 5)
                        End If

                        ' Arithmetic binds tighter than `Or`, so this ORs in 15 - `_sizeClass`.
                        ' For example, a size class of 3 gives 12 in the low bits. The low bits
                        ' are only ORed, never cleared, and phase 0 runs at most once per call
                        ' because the phase only rises to 5 and then alternates 4 and 5.
                        _1 = _1 Or 15 - _sizeClass

                        _dataBuffer(5 + _headerOffset) = _1
                        _dataBuffer(6 + _headerOffset) = 0
                        _dataBuffer(7 + _headerOffset) = 0
                        ' The start block advances by 152 from zero, or by 88 from any existing
                        ' position.
                        If _streamPosition = 0 Then
                            _streamPosition = _streamPosition + 152
                        Else
                            _streamPosition = _streamPosition + 88
                        End If

                        ' Splits the position into three bytes. For example, 70000 gives c = 1, x
                        ' = 4464, b = 17 and n = 112, since 65536 + 17*256 + 112 = 70000. A value
                        ' of 16,777,216 or more makes the Byte conversion throw
                        ' `OverflowException`, which is not caught here.
                        Dim l As Long = _streamPosition
                        Dim c As Byte = l \ 65536
                        Dim x As Long = l Mod 65536
                        Dim b As Byte = x \ 256
                        Dim v As Long = x Mod 256
                        Dim n As Byte = v \ 1

                        _dataBuffer(8 + _headerOffset) = n
                        _dataBuffer(9 + _headerOffset) = b
                        _dataBuffer(10 + _headerOffset) = c
                        _dataBuffer(11 + _headerOffset) = 0
                        ' Keeps the start block so phases 2, 4 and 5 can stamp and advance it in
                        ' the packet header.
                        _blockLow = n
                        _blockMid = b
                        _blockHigh = c
                        ' The end block is start plus (length - 1024) \ 2048, because each block
                        ' carries two 1024-byte reads. For example, a 205,824-byte stream gives
                        ' 100 blocks, so 152 becomes 252.
                        l = _streamPosition + (_sourceStream.Length - 1024) \ 2048
                        c = l \ 65536
                        x = l Mod 65536
                        b = x \ 256
                        v = x Mod 256
                        n = v \ 1

                        _dataBuffer(12 + _headerOffset) = n
                        _dataBuffer(13 + _headerOffset) = b
                        _dataBuffer(14 + _headerOffset) = c
                        _dataBuffer(15 + _headerOffset) = 0

                    End If
                    ' Phases 1 and 3 change only the type byte to 11 and resend the data built in
                    ' the previous phase, since `_dataBuffer` is not rebuilt.
                    If _phase = 1 Then
                        _packet(8) = 11
                    End If
                    If _phase = 2 Then
                        ' Puts the block count, low byte first, into the first bytes of
                        ' `_dataBuffer` without `_headerOffset`. The rest of the buffer keeps what
                        ' phase 0 left there.
                        Dim u As Long = (_sourceStream.Length - 1024) \ 2048
                        Dim cs1 As Byte = u \ 65536
                        Dim cu As Long = u Mod 65536
                        Dim cr1 As Byte = cu \ 256
                        Dim cv As Long = cu Mod 256
                        Dim cq1 As Byte = cv \ 1

                        _packet(8) = 10
                        _packet(9) = 0
                        _packet(10) = 0
                        _packet(11) = _blockLow
                        _packet(12) = _blockMid
                        _packet(13) = _blockHigh
                        _packet(14) = 0
                        _packet(15) = 0

                        _dataBuffer(0) = cq1
                        _dataBuffer(1) = cr1
                        _dataBuffer(2) = cs1
                        _dataBuffer(3) = 0
                        _dataBuffer(4) = 1
                        _dataBuffer(5) = 15 - _sizeClass
                        ' Advances the 3-byte block counter with carry. The high byte may only
                        ' reach 1, and past that the counter wraps to 0, 0, 1 and `AutoTimer` is
                        ' disabled, which also stops `UpdateProgress`.
                        If _blockLow < 255 Then
                            _blockLow = _blockLow + 1
                        Else
                            _blockLow = 0
                            If _blockMid < 255 Then
                                _blockMid = _blockMid + 1
                            Else
                                _blockMid = 0
                                If _blockHigh < 1 Then
                                    _blockHigh = _blockHigh + 1
                                Else
                                    AutoTimer.Enabled = False
                                End If
                            End If
                        End If
                    End If
                    If _phase = 3 Then
                        _packet(8) = 11
                        _ackCounter = 0
                    End If
                    ' Starts a block with type byte 10 and the current counter, then reads the
                    ' first 1024 data bytes. `_bytesSent` grows by a full 1024 for each read.
                    If _phase = 4 Then
                        _packet(8) = 10
                        _packet(8) = 10
                        _packet(9) = 0
                        _packet(10) = 0
                        _packet(11) = _blockLow
                        _packet(12) = _blockMid
                        _packet(13) = _blockHigh
                        _packet(14) = 0
                        _packet(15) = 0
                        _sourceStream.Read(_dataBuffer, 0, 1024)
                        _bytesSent += 1024
                    End If
                    ' Finishes the block with type byte 11 and the second 1024 bytes, then
                    ' advances the counter. Here an exhausted counter ends the loop instead of
                    ' only stopping the timer.
                    If _phase = 5 Then
                        _packet(8) = 11

                        _sourceStream.Read(_dataBuffer, 0, 1024)
                        _bytesSent += 1024
                        If _blockLow < 255 Then
                            _blockLow = _blockLow + 1
                        Else
                            _blockLow = 0
                            If _blockMid < 255 Then
                                _blockMid = _blockMid + 1
                            Else
                                _blockMid = 0
                                If _blockHigh < 1 Then
                                    _blockHigh = _blockHigh + 1
                                Else
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                    ' The phase order is 0, 1, 2, 3, 4, 5, 4, 5, and so on, so after the header
                    ' packets every block is a type-10 and type-11 pair.
                    If _phase < 5 Then
                        _phase = _phase + 1
                    Else
                        _phase = 4
                    End If

                    For i3 As Short = 0 To _packet.Length - 53
                        _packet(i3 + 16) = _dataBuffer(i3)
                    Next
                    _udpClient.Client.Send(_packet)
                Else
                    _udpClient.Connect(_deviceAddress, 1200)
                End If
            Else
                ' Reached when fewer than 2000 bytes are left to send. With 205,824 bytes, sending
                ' stops at 204,800 (200 reads), leaving the final 1024 bytes that the block count
                ' also excludes. `_isCancelled` is set True on this path as well.
                _isCancelled = True
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs on each `AutoTimer` tick. The progress bar takes `_bytesSent`, so its Maximum must
    ''' cover the bytes sent. The title shows a percentage that VB's `\` rounds rather than
    ''' truncates; for example, 102,400 of 205,824 is 49.75, shown as 50.
    ''' </summary>
    Private Sub UpdateProgress(ByVal d As System.Object, ByVal e As System.EventArgs) Handles AutoTimer.Tick
        SendProgress.Value = _bytesSent
        Me.Text = SettingKeys.bem(ChrW(31)) & (_bytesSent / _sourceStream.Length * 100) \ 1 & SettingKeys.bem(ChrW(26))
        ' Once the transfer thread exists but has finished, by either exit from the loop or an
        ' exception, the tick hands over to `EndTransfer`.
        If _transferThread IsNot Nothing AndAlso Not _transferThread.IsAlive Then EndTransfer()
    End Sub

End Class
