' Routes clicks and menu commands on the content tree of a form whose data lives in arrays indexed
' by panel, frame and slot. Each tree node's Name holds a number that packs all three as (panel -
' 1) * 550 + (frame - 1) * 11 + offset, where offset 1 marks a frame node and offsets 2 to 11 mark
' slots 1 to 10. The click handler decodes that number, switches panel and frame when they change,
' and highlights the chosen slot's picture box. It then shows the group box for the slot's kind
' and loads the slot's stored rectangle into the spin controls. The copy command adds the next
' free frame node under the selected node, and the exit command clears the selected slot's data
' and bitmaps and removes its node.
Imports System.Drawing.Imaging

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in a fixed order: panel switch, frame switch, slot highlight, group box choice,
    ''' remembered position, spin values. Each later step reads panel, _currentPage2 and
    ''' _selectedSlot as the earlier steps left them, so reordering the blocks changes which cell is
    ''' shown and edited.
    ''' </summary>
    Private Sub OnTreeNodeMouseClick(ByVal d As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles ContentTree.NodeMouseClick
        ' Called before the clicked node becomes the selection and before any index below is
        ' derived from a node Name.
        BuildNodeIndexes()
        '*****process that choose node
        ContentTree.SelectedNode = e.Node

        'select panel button
        _currentPage = ContentTree.SelectedNode.Name \ (50 * 11) + 1

        ' On a panel change, panel is updated before SaveCurrentSheet runs, and then the first
        ' slot from 1 to 10 whose kind is 1 or 2 becomes the active slot. The search still uses
        ' _currentPage2 from before the click, because the frame is only recomputed below.
        If _currentPage <> panel Then
            panel = _currentPage
            SaveCurrentSheet()
            _selectedSlot = 1
            Do
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
                    _activePanelAlt = _selectedSlot

                    Exit Do
                End If
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
                    _activePanelAlt = _selectedSlot

                    Exit Do
                End If
                _selectedSlot = _selectedSlot + 1
                ' A frame has ten slots, so the search stops once the index passes 10 and stays
                ' inside the slot dimension.
                If _selectedSlot > 10 Then
                    Exit Do
                End If
            Loop

            ' When no slot of kind 1 or 2 exists, the loop leaves the index at 11, and it falls
            ' back to slot 1.
            If _selectedSlot > 10 Or _selectedSlot = 0 Then
                _selectedSlot = 1
            End If
        End If

        Dim pag7 As Int16
        Dim pag6 As Int16

        ' pag6 is the first name of the current panel and pag7 the one-based frame within it: for
        ' name 573 on panel 2, pag6 = 550 and pag7 = (573 - 550 - 1) \ 11 + 1 = 3. Names of 1 or
        ' less take frame 1 directly. pag6 is Int16, so the product fits only while panel is at
        ' most 60.
        pag6 = (panel - 1) * (50 * 11)
        If ContentTree.SelectedNode.Name > 1 Then
            pag7 = (ContentTree.SelectedNode.Name - pag6 - 1) \ (11) + 1
        Else
            pag7 = 1
        End If

        ' A frame change resets both slot indexes to 1 and stores the new frame before
        ' LoadTileState and BuildTileGrid run, so both calls see the new frame.
        If _currentPage2 <> pag7 Then
            _activePanelAlt = 1
            _selectedSlot = 1
            _currentPage2 = pag7
            LoadTileState()
            BuildTileGrid()
            If _activePanelAlt <> _lastGroup2 Then
                _lastGroup2 = _currentPage2
            End If
        End If

        ' Remainders 2 to 10 of Name modulo 11 select slots 1 to 9, and remainder 0 selects slot
        ' 10. A frame node (remainder 1) matches no block and keeps _selectedSlot. Each block adds
        ' every picture box except the chosen slot's to ContentPanel, gives the chosen one a
        ' Fixed3D border and the rest FixedSingle, and sets _selectedSlot. Slot 1 maps to
        ' MainPreview and 2 to PreviewLarge, then slots 3 to 10 map to ThumbnailThree, Two, One,
        ' Eight, Seven, Six, Five and Four.
        If ContentTree.SelectedNode.Name Mod (11) = 2 Then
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

        ' Slot 2: PreviewLarge is the box left out of the adds and the one raised with Fixed3D.
        If ContentTree.SelectedNode.Name Mod (11) = 3 Then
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
        ' Slot 3: ThumbnailThree is left out and raised; the blocks that follow shift the same
        ' pattern one box along the mapping.
        If ContentTree.SelectedNode.Name Mod (11) = 4 Then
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
        If ContentTree.SelectedNode.Name Mod (11) = 5 Then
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
        If ContentTree.SelectedNode.Name Mod (11) = 6 Then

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
        If ContentTree.SelectedNode.Name Mod (11) = 7 Then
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
        If ContentTree.SelectedNode.Name Mod (11) = 8 Then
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
        If ContentTree.SelectedNode.Name Mod (11) = 9 Then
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
        If ContentTree.SelectedNode.Name Mod (11) = 10 Then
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

        ' A multiple of 550 also leaves remainder 0 modulo 11 but is excluded here, so only names
        ' such as 11 or 583 select slot 10.
        If ContentTree.SelectedNode.Name Mod (50 * 11) <> 0 Then
            If ContentTree.SelectedNode.Name Mod (11) = 0 Then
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
        End If

        ' Only a slot 1 node switches the tree's menu to ListContextMenu and shows EffectGroupBox
        ' alone; the text checks below can still replace that group box choice.
        If ContentTree.SelectedNode.Name Mod 11 = 2 Then

            ContentTree.ContextMenuStrip = ListContextMenu

            EffectGroupBox.Visible = True

            PreviewGroupBox.Visible = False
            ListPageGroupBox.Visible = False
            TransferGroupBox.Visible = False

            RefreshEditorView()

        End If
        ' Compares the node text with the current frame number followed by a fixed string, and
        ' only a match runs InitializeLayout again.
        If ContentTree.SelectedNode.Text = _currentPage2 & SettingKeys.GetText("B84B934A824B986B914B966B938B97") Then
            InitializeLayout()
        End If
        ' For a node with this fixed label, a kind 1 cell loads its stored label, flags and zoom
        ' into the editor controls and shows ListPageGroupBox, with RefreshTimer running and
        ' RefreshTimer2 stopped. _qwChecked and _omValues are indexed by frame and slot only, so
        ' panels share them. ZoomTrack.Value throws if the stored value lies outside the track
        ' bar's range.
        If ContentTree.SelectedNode.Text = SettingKeys.GetText("B373835D375729242A073E1C842A1F8B0A31") Then

            If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then

                SizeComboBox.Text = _cellLabels(panel, _currentPage2, 1)
                AutoSaveCheck.Checked = _qwChecked(_currentPage2, _selectedSlot)
                ZoomTrack.Value = _omValues(_currentPage2, _selectedSlot)
                LoopCheckBox.Checked = _activeFlags(panel, _currentPage2, _selectedSlot)
                VerboseCheck.Checked = _boolGrid01(panel, _currentPage2, _selectedSlot)
                RefreshTimer.Enabled = True

                ListPageGroupBox.Visible = True
                EffectGroupBox.Visible = False
                PreviewGroupBox.Visible = False
                TransferGroupBox.Visible = False
                RefreshEditorView()
                RefreshTimer2.Enabled = False
                DeleteToolButton.Enabled = True

                ScanSavedFiles()


            End If
        End If

        ' For the second fixed label, a kind 2 cell shows PreviewGroupBox alone and starts
        ' RefreshTimer2; a cell of any other kind leaves the group boxes as they were.
        If ContentTree.SelectedNode.Text = SettingKeys.GetText("B373835D3757292C8728858931847C") Then

            If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
                TransferGroupBox.Visible = False
                PreviewGroupBox.Visible = True
                ListPageGroupBox.Visible = False
                EffectGroupBox.Visible = False
                RefreshEditorView()
                RefreshTimer2.Enabled = True
                DeleteToolButton.Enabled = True


            End If

        End If
        ' Stores the slot and frame just resolved into per-panel arrays. This runs on every click,
        ' frame nodes included.
        _activePanelAlt = _selectedSlot
        _lastSlot(panel) = _activePanelAlt

        _lastGroup(panel) = _currentPage2
        ' A locked cell disables TimeoutSpin and RetrySpin, and an unlocked one enables all four
        ' of LimitSpin, CountSpin, TimeoutSpin and RetrySpin.
        If _lockedFlags(panel, _currentPage2, _selectedSlot) = True Then

            TimeoutSpin.Enabled = False
            RetrySpin.Enabled = False
        Else
            LimitSpin.Enabled = True
            CountSpin.Enabled = True
            TimeoutSpin.Enabled = True
            RetrySpin.Enabled = True
        End If
        ' Only a cell of kind 1 or more copies its rectangle into both sets of spins: left and top
        ' as stored, width as right minus left and height as bottom minus top, so left 20 and
        ' right 120 give a width of 100. _suppressUpdate is True only during these writes.
        ' NumericUpDown.Value throws when a value lies outside its Minimum and Maximum, and the
        ' flag then stays True.
        If _cellKinds(panel, _currentPage2, _selectedSlot) > 0 Then
            _suppressUpdate = True


            LimitSpin.Value = _leftEdge(panel, _currentPage2, _selectedSlot)
            CountSpin.Value = _originY(panel, _currentPage2, _selectedSlot)
            TimeoutSpin.Value = _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot)
            RetrySpin.Value = _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot)

            PathSpin.Value = _leftEdge(panel, _currentPage2, _selectedSlot)
            ThresholdSpin.Value = _originY(panel, _currentPage2, _selectedSlot)
            SuffixSpin.Value = _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot)
            PrefixSpin.Value = _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot)
            _suppressUpdate = False
        End If


    End Sub

    ''' <summary>
    ''' The handler body is empty, so hovering over a node changes nothing.
    ''' </summary>
    Private Sub OnTreeNodeMouseHover(ByVal d As Object, ByVal e As System.Windows.Forms.TreeNodeMouseHoverEventArgs) Handles ContentTree.NodeMouseHover

    End Sub

    ''' <summary>
    ''' Scans frame indexes 1 to 50 of the current panel for the first unused one. An index below 50
    ''' gets a new frame node under the selected node, which must not be Nothing. If the first free
    ''' index is 50, a message box appears and no node is added, and if all 50 are used nothing
    ''' happens. In every case _currentPage2 is reset to 1 on exit, with no tile reload.
    ''' </summary>
    Private Sub AddPageNodes2(ByVal d As Object, ByVal e As System.EventArgs) Handles CopyMenuItem.Click
        _frameIndex = 1
        Do
            If _cellUsed(panel, _frameIndex) = False Then
                If _frameIndex < 50 Then
                    '**tree node
                    Dim Ab As New TreeNode(_frameIndex & SettingKeys.GetText("961790"), 0, 0)
                    Ab.ContextMenuStrip = TreeContextMenu
                    ' Frame node names use offset 1 to match the click decoder: panel 1, frame 1
                    ' gives 1, and panel 2, frame 3 gives 550 + 22 + 1 = 573.
                    Ab.Name = (panel - 1) * (50 * 11) + (_frameIndex - 1) * 11 + 1
                    ContentTree.SelectedNode.Nodes.Add(Ab)
                    ' The frame is marked used right after its node is added, so the next command
                    ' picks the following index.
                    _cellUsed(panel, _frameIndex) = True
                    RefreshTreeSelection()
                    ' Exit Do stops after one node, so each command adds at most one frame.
                    Exit Do
                Else
                    MessageBox.Show(SettingKeys.GetText("B7818464A0A6A4A2A1D2A0B8A07AA6A0CFB84093CFB770FACFB987D0B8FBCFBCE2C5B19A4DD0B87AD09FCFC5AFCAD79AD79AC7ADCCB2B269"), SettingKeys.GetText("B7818464A0A6A4A2A1B160CBA0ACA1B7648399FAB0008DD1CFAEFB90CECCB660D4BD09CBE9B675C7D16EC6DBB577B001CDAA7B976C69"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Exit Do
                End If
            End If
            _frameIndex = _frameIndex + 1
        Loop While _frameIndex <= 50
        _currentPage2 = 1
    End Sub

    ''' <summary>
    ''' Clears one slot of the current frame and removes its tree node. The slot number comes from
    ''' the selected node's Name. The bitmap size and the first reset of _gridShortsA use
    ''' _selectedSlot from the last click instead.
    ''' </summary>
    Private Sub ClearSlotAndRemoveNode(ByVal d As Object, ByVal e As System.EventArgs) Handles ExitMenuItem.Click
        ' Zeroed before the loops below write 1 into _gridShortsA(1) and (2), so when
        ' _selectedSlot is 1 or 2 this zero is overwritten.
        _gridShortsA(_selectedSlot) = 0
        Dim ii As Byte
        ' Remainders 2 to 10 give slots 1 to 9, so name 574 gives 1, and remainders 0 and 1 both
        ' give 10. The result is at most 10 and fits a Byte.
        If ContentTree.SelectedNode.Name Mod 11 >= 2 Then
            ii = ContentTree.SelectedNode.Name Mod 11 - 1
        Else
            ii = 10
        End If
        ' ItemsListBox is cleared only when the cell was kind 1, and this check runs before the
        ' kind is reset to 0.
        If _cellKinds(panel, _currentPage2, ii) = 1 Then

            ItemsListBox.Items.Clear()
        End If
        _cellKinds(panel, _currentPage2, ii) = 0

        _lockedFlags(panel, _currentPage2, ii) = False
        ' Each slot block hides that slot's picture box, using the click handler's slot-to-control
        ' mapping, and replaces frames 1 and 2 of that slot's image array with new 24 bpp bitmaps
        ' sized from _tileWidths and _cellHeights3 at _selectedSlot. The Bitmap constructor throws
        ' ArgumentException when either size is zero or negative.
        If ii = 1 Then
            MainPreview.Visible = False
            _frameIndex = 1
            Do
                ' A new bitmap is created on each pass, so entries 1 and 2 hold separate objects.
                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot1Images(_frameIndex) = _outputBitmap
                _gridShortsA(_frameIndex) = 1
                _lockedFlags(panel, _currentPage2, 1) = False

                _frameIndex = _frameIndex + 1
            Loop While _frameIndex <= 2
        End If
        If ii = 2 Then
            PreviewLarge.Visible = False
            _frameIndex = 1
            Do
                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot2Images(_frameIndex) = _outputBitmap
                _gridShortsA(_frameIndex) = 1
                _lockedFlags(panel, _currentPage2, 2) = False

                _frameIndex = _frameIndex + 1
            Loop While _frameIndex <= 2
        End If
        If ii = 3 Then
            ThumbnailThree.Visible = False
            _frameIndex = 1
            Do
                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot3Images(_frameIndex) = _outputBitmap
                _gridShortsA(_frameIndex) = 1
                _lockedFlags(panel, _currentPage2, 3) = False

                _frameIndex = _frameIndex + 1
            Loop While _frameIndex <= 2
        End If

        If ii = 4 Then
            ThumbnailTwo.Visible = False
            _frameIndex = 1
            Do
                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot4Images(_frameIndex) = _outputBitmap
                _gridShortsA(_frameIndex) = 1
                _lockedFlags(panel, _currentPage2, 4) = False

                _frameIndex = _frameIndex + 1
            Loop While _frameIndex <= 2
        End If
        If ii = 5 Then
            ThumbnailOne.Visible = False
            _frameIndex = 1
            Do
                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot5Images(_frameIndex) = _outputBitmap
                _gridShortsA(_frameIndex) = 1
                _lockedFlags(panel, _currentPage2, 5) = False

                _frameIndex = _frameIndex + 1
            Loop While _frameIndex <= 2
        End If
        If ii = 6 Then
            ThumbnailEight.Visible = False
            _frameIndex = 1
            Do
                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot6Images(_frameIndex) = _outputBitmap
                _gridShortsA(_frameIndex) = 1
                _lockedFlags(panel, _currentPage2, 6) = False

                _frameIndex = _frameIndex + 1
            Loop While _frameIndex <= 2
        End If
        If ii = 7 Then
            ThumbnailSeven.Visible = False
            _frameIndex = 1
            Do
                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot7Images(_frameIndex) = _outputBitmap
                _gridShortsA(_frameIndex) = 1
                _lockedFlags(panel, _currentPage2, 7) = False

                _frameIndex = _frameIndex + 1
            Loop While _frameIndex <= 2
        End If
        If ii = 8 Then
            ThumbnailSix.Visible = False
            _frameIndex = 1
            Do
                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot8Images(_frameIndex) = _outputBitmap
                _gridShortsA(_frameIndex) = 1
                _lockedFlags(panel, _currentPage2, 8) = False

                _frameIndex = _frameIndex + 1
            Loop While _frameIndex <= 2
        End If
        If ii = 9 Then
            ThumbnailFive.Visible = False
            _frameIndex = 1
            Do
                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot9Images(_frameIndex) = _outputBitmap
                _gridShortsA(_frameIndex) = 1
                _lockedFlags(panel, _currentPage2, 9) = False

                _frameIndex = _frameIndex + 1
            Loop While _frameIndex <= 2
        End If

        If ii = 10 Then
            ThumbnailFour.Visible = False
            _frameIndex = 1
            Do
                _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), PixelFormat.Format24bppRgb)
                Slot10Images(_frameIndex) = _outputBitmap
                _gridShortsA(_frameIndex) = 1
                _lockedFlags(panel, _currentPage2, 10) = False

                _frameIndex = _frameIndex + 1
            Loop While _frameIndex <= 2
        End If

        ' The node is removed only after every array entry for the slot has been reset, and
        ' LoadTileState runs last.
        ContentTree.SelectedNode.Remove()

        LoadTileState()
    End Sub
End Class
