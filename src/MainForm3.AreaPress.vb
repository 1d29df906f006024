' Handles presses on the ten picture pieces in ContentPanel and rebuilds the piece layout and
' option controls for the current page. Each MouseDown handler restacks the other pieces, gives
' the pressed piece a 3D border, records its slot number, sets _dragging and one other flag, and
' turns the press point into grid cells for the drag start and that slot's anchor before calling
' LoadCellState. LoadTileState reads tables indexed by panel, page and slot 1 to 10. It resets the
' slot image arrays, restores the option controls and timer speed, and places each piece at its
' grid edges times _scaleX2 and _scaleY2. It uses the fields _frameIndex and _selectedSlot as loop
' counters, so other code sees whatever they hold afterwards, and it puts _selectedSlot back to 1
' before RefreshEditorView.
Imports System.Drawing.Imaging

Partial Public NotInheritable Class MainForm3
    Inherits Form

    ''' <summary>
    ''' LoadTileState places ThumbnailOne at the edges of slot 5, which is why pressing it selects
    ''' slot 5.
    ''' </summary>
    Private Sub OnTileSlotFiveMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailOne.MouseDown
        ' Every piece except the pressed one is added here in a fixed order. Each Add leaves that
        ' control behind the ones added before it, and the pressed piece is not in the list, so it
        ' ends up in front of all of them.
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
        ' Only the pressed piece gets Fixed3D and the other nine get FixedSingle, so the raised
        ' border marks the current selection.
        ThumbnailOne.BorderStyle = BorderStyle.Fixed3D
        ThumbnailEight.BorderStyle = BorderStyle.FixedSingle
        ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle
        ThumbnailSix.BorderStyle = BorderStyle.FixedSingle
        ThumbnailFive.BorderStyle = BorderStyle.FixedSingle
        ThumbnailFour.BorderStyle = BorderStyle.FixedSingle
        ' This has to be set before the anchor lines below, because they use _selectedSlot as the
        ' array index.
        _selectedSlot = 5
        _canUndo = True
        _dragging = True

        ' e.X and e.Y are relative to the pressed piece, and integer division turns them into
        ' whole grid cells. For example, e.X = 47 with _scaleX2 = 10 gives cell 4.
        _dragStartGridX = e.X \ _scaleX2
        _dragStartGridY = e.Y \ _scaleY2
        ' The last drag position starts at the same cell as the drag start.
        _lastDragX = e.X \ _scaleX2
        _lastDragY = e.Y \ _scaleY2


        ' The anchor is stored for this slot only, in grid cells relative to the piece.
        _anchorX(_selectedSlot) = (e.X \ _scaleX2)
        _anchorY(_selectedSlot) = (e.Y \ _scaleY2)

        ' LoadCellState gets the raw pixel coordinates, not the grid cells computed above.
        LoadCellState(e.X, e.Y)

    End Sub

    Private Sub OnTileSlotFiveClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThumbnailEight.Click
    End Sub

    ''' <summary>
    ''' ThumbnailEight sits at the edges of slot 6 in LoadTileState, so pressing it selects slot 6.
    ''' The steps match the slot 5 handler except for the flag set to True.
    ''' </summary>
    Private Sub OnTileSlotSixMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailEight.MouseDown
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
        ' This is set before the anchor lines below, which index by _selectedSlot.
        _selectedSlot = 6
        _canRedo = True
        _dragging = True

        _dragStartGridX = e.X \ _scaleX2
        _dragStartGridY = e.Y \ _scaleY2
        _lastDragX = e.X \ _scaleX2
        _lastDragY = e.Y \ _scaleY2

        _anchorX(_selectedSlot) = (e.X \ _scaleX2)
        _anchorY(_selectedSlot) = (e.Y \ _scaleY2)

        LoadCellState(e.X, e.Y)

    End Sub

    Private Sub OnTileSlotSixClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThumbnailSeven.Click
    End Sub

    ''' <summary>
    ''' ThumbnailSeven sits at the edges of slot 7 in LoadTileState. It is restacked the same way,
    ''' and its extra flag is _borderLocked.
    ''' </summary>
    Private Sub OnTileSlotSevenMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailSeven.MouseDown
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
        ' This is set before the anchor lines below, which index by _selectedSlot.
        _selectedSlot = 7
        _borderLocked = True
        _dragging = True

        _dragStartGridX = e.X \ _scaleX2
        _dragStartGridY = e.Y \ _scaleY2
        _lastDragX = e.X \ _scaleX2
        _lastDragY = e.Y \ _scaleY2

        _anchorX(_selectedSlot) = (e.X \ _scaleX2)
        _anchorY(_selectedSlot) = (e.Y \ _scaleY2)

        LoadCellState(e.X, e.Y)

    End Sub

    Private Sub OnTileSlotSevenClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThumbnailSix.Click
    End Sub

    Private Sub OnTileSlotEightClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThumbnailFive.Click
    End Sub

    ''' <summary>
    ''' ThumbnailFive sits at the edges of slot 9 in LoadTileState. It is restacked the same way,
    ''' and its extra flag is _gridLocked.
    ''' </summary>
    Private Sub OnTileSlotNineMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailFive.MouseDown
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
        ' This is set before the anchor lines below, which index by _selectedSlot.
        _selectedSlot = 9
        _gridLocked = True
        _dragging = True

        _dragStartGridX = e.X \ _scaleX2
        _dragStartGridY = e.Y \ _scaleY2
        _lastDragX = e.X \ _scaleX2
        _lastDragY = e.Y \ _scaleY2
        _anchorX(_selectedSlot) = (e.X \ _scaleX2)
        _anchorY(_selectedSlot) = (e.Y \ _scaleY2)


        LoadCellState(e.X, e.Y)

    End Sub

    Private Sub OnTileSlotNineClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThumbnailFour.Click
    End Sub

    ''' <summary>
    ''' Rebuilds the editor for _currentPage2 of panel. It works out each slot's size in grid cells
    ''' and puts fresh 10x10 bitmaps in frames 1 and 2 of every slot image array. It copies the
    ''' saved option values into the controls, picks the animation interval, places all ten pieces,
    ''' shows the group box that fits each slot's kind, and then starts AnimationTimer. The function
    ''' sets no return value.
    ''' </summary>
    Public Function LoadTileState() As Object
        ' A page of 0 is treated as page 1, so every table lookup below uses an index of at least
        ' 1.
        If _currentPage2 = 0 Then _currentPage2 = 1

        ' Width and height are kept in grid cells, not pixels. For example, left edge 2 and right
        ' edge 7 give a width of 5. When the loop ends, the shared field _frameIndex holds 11.
        For _frameIndex = 1 To 10
            _tileWidths(_frameIndex) = (_rightEdge(panel, _currentPage2, _frameIndex) - _leftEdge(panel, _currentPage2, _frameIndex))
            _cellHeights3(_frameIndex) = ((_bottomEdge(panel, _currentPage2, _frameIndex) - _originY(panel, _currentPage2, _frameIndex)))

        Next
        ' Frames 1 and 2 of each of the ten slot arrays get their own new 10x10 24-bit bitmap, and
        ' every slot's lock flag for this page is cleared. Both passes write the same flags.
        For _frameIndex = 1 To 2

            _outputBitmap = New Bitmap(10, 10, PixelFormat.Format24bppRgb)
            Slot1Images(_frameIndex) = _outputBitmap
            _gridShortsA(_frameIndex) = 1
            _lockedFlags(panel, _currentPage2, 1) = False

            _outputBitmap = New Bitmap(10, 10, PixelFormat.Format24bppRgb)
            Slot2Images(_frameIndex) = _outputBitmap
            _gridShortsA(_frameIndex) = 1
            _lockedFlags(panel, _currentPage2, 2) = False

            _outputBitmap = New Bitmap(10, 10, PixelFormat.Format24bppRgb)
            Slot3Images(_frameIndex) = _outputBitmap
            _gridShortsA(_frameIndex) = 1
            _lockedFlags(panel, _currentPage2, 3) = False

            _outputBitmap = New Bitmap(10, 10, PixelFormat.Format24bppRgb)
            Slot4Images(_frameIndex) = _outputBitmap
            _gridShortsA(_frameIndex) = 1
            _lockedFlags(panel, _currentPage2, 4) = False

            _outputBitmap = New Bitmap(10, 10, PixelFormat.Format24bppRgb)
            Slot5Images(_frameIndex) = _outputBitmap
            _gridShortsA(_frameIndex) = 1
            _lockedFlags(panel, _currentPage2, 5) = False

            _outputBitmap = New Bitmap(10, 10, PixelFormat.Format24bppRgb)
            Slot6Images(_frameIndex) = _outputBitmap
            _gridShortsA(_frameIndex) = 1
            _lockedFlags(panel, _currentPage2, 6) = False

            _outputBitmap = New Bitmap(10, 10, PixelFormat.Format24bppRgb)
            Slot7Images(_frameIndex) = _outputBitmap
            _gridShortsA(_frameIndex) = 1
            _lockedFlags(panel, _currentPage2, 7) = False

            _outputBitmap = New Bitmap(10, 10, PixelFormat.Format24bppRgb)
            Slot8Images(_frameIndex) = _outputBitmap
            _gridShortsA(_frameIndex) = 1
            _lockedFlags(panel, _currentPage2, 8) = False

            _outputBitmap = New Bitmap(10, 10, PixelFormat.Format24bppRgb)
            Slot9Images(_frameIndex) = _outputBitmap
            _gridShortsA(_frameIndex) = 1
            _lockedFlags(panel, _currentPage2, 9) = False

            _outputBitmap = New Bitmap(10, 10, PixelFormat.Format24bppRgb)
            Slot10Images(_frameIndex) = _outputBitmap
            _gridShortsA(_frameIndex) = 1
            _lockedFlags(panel, _currentPage2, 10) = False
        Next _frameIndex

        ' The option controls are restored from slot 1's entries for this panel and page.
        BackgroundPathTextBox.Text = _captionTexts(panel, _currentPage2, 1)
        _hasLoadedImage = False

        AutoRefreshTimer.Enabled = True
        BackgroundRadio1.Checked = _boolGrid20(panel, _currentPage2, 1)
        BackgroundRadio2.Checked = _boolGrid21(panel, _currentPage2, 1)
        BackgroundRadio3.Checked = _boolGrid22(panel, _currentPage2, 1)
        BackgroundComboBox.Text = _fieldTexts(panel, _currentPage2, 1)
        ThemeComboBox.Text = _npTexts(panel, _currentPage2, 1)
        SizeComboBox.Text = _cellLabels(panel, _currentPage2, 1)
        AutoSaveCheck.Checked = _qwChecked(_currentPage2, 1)
        ' Assigning a value outside ZoomTrack's Minimum to Maximum range throws
        ' ArgumentOutOfRangeException, so the stored value must already be in range.
        ZoomTrack.Value = _omValues(_currentPage2, 1)
        VerboseCheck.Checked = _boolGrid01(panel, _currentPage2, 1)

        ' Each line compares SizeComboBox.Text with one decoded setting string and, on a match,
        ' sets the timer interval in milliseconds and a level number. For example, a match on the
        ' third line gives 50 ms and level 12. The checks are independent, so if nothing matches,
        ' the interval and _intervalLevel keep their earlier values.
        If SizeComboBox.Text = SettingKeys.DecodeString(ChrW(&H201C) & "ÚÒýÀðÈãÓÙ") Then AnimationTimer.Interval = 16 : _intervalLevel = 14
        If SizeComboBox.Text = SettingKeys.DecodeString("¼µËÛÑÔ÷Åã") Then AnimationTimer.Interval = 33 : _intervalLevel = 13
        If SizeComboBox.Text = SettingKeys.DecodeString("¼õÎãÈÒÇâ") Then AnimationTimer.Interval = 50 : _intervalLevel = 12
        If SizeComboBox.Text = SettingKeys.DecodeString("¸ÅÒçÈÐÎâ") Then AnimationTimer.Interval = 66 : _intervalLevel = 11
        If SizeComboBox.Text = SettingKeys.DecodeString("¾çÈÐÎâ") Then AnimationTimer.Interval = 80 : _intervalLevel = 10
        If SizeComboBox.Text = SettingKeys.DecodeString("»ÎÒàÏéÖöÆÚÙÏÖ²É") Then AnimationTimer.Interval = 100 : _intervalLevel = 9
        If SizeComboBox.Text = SettingKeys.DecodeString("º¯Î¨ÔæÓã»") Then AnimationTimer.Interval = 110 : _intervalLevel = 8
        If SizeComboBox.Text = SettingKeys.DecodeString("½ðÒãôôÕÌÆ× ¾ÑÑöÒ") Then AnimationTimer.Interval = 130 : _intervalLevel = 7
        If SizeComboBox.Text = SettingKeys.DecodeString("ÀÏÑÅÔæÒï") Then AnimationTimer.Interval = 150 : _intervalLevel = 6
        If SizeComboBox.Text = SettingKeys.DecodeString("¾çÈÐÀ§ÆÅ") Then AnimationTimer.Interval = 160 : _intervalLevel = 5
        If SizeComboBox.Text = SettingKeys.DecodeString("¸ðÓÐÖµËÏÆÆ") Then AnimationTimer.Interval = 180 : _intervalLevel = 1
        ' The label shows the level from the table above, or the earlier level if no entry
        ' matched.
        IndexLabel.Text = CStr(_intervalLevel)


        ' All ten pieces are hidden before they are moved and resized, and ShowVisiblePieces runs
        ' after the layout is done.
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
        ' A slot's grid edges are multiplied by the scale to get pixels. For example, left 3,
        ' right 8 and _scaleX2 = 12 give X = 36 and Width = 60. Slots 1 to 10 go to MainPreview,
        ' PreviewLarge, ThumbnailThree, ThumbnailTwo, ThumbnailOne, ThumbnailEight,
        ' ThumbnailSeven, ThumbnailSix, ThumbnailFive and ThumbnailFour, in that order.
        MainPreview.Location = New Point((_leftEdge(panel, _currentPage2, 1) * _scaleX2), (_originY(panel, _currentPage2, 1) * _scaleY2))
        MainPreview.Width = ((_rightEdge(panel, _currentPage2, 1) * _scaleX2) - (_leftEdge(panel, _currentPage2, 1) * _scaleX2))
        MainPreview.Height = ((_bottomEdge(panel, _currentPage2, 1) * _scaleY2) - (_originY(panel, _currentPage2, 1) * _scaleY2))

        PreviewLarge.Location = New Point((_leftEdge(panel, _currentPage2, 2) * _scaleX2), (_originY(panel, _currentPage2, 2) * _scaleY2))
        PreviewLarge.Width = ((_rightEdge(panel, _currentPage2, 2) * _scaleX2) - (_leftEdge(panel, _currentPage2, 2) * _scaleX2))
        PreviewLarge.Height = ((_bottomEdge(panel, _currentPage2, 2) * _scaleY2) - (_originY(panel, _currentPage2, 2) * _scaleY2))

        ThumbnailThree.Location = New Point((_leftEdge(panel, _currentPage2, 3) * _scaleX2), (_originY(panel, _currentPage2, 3) * _scaleY2))
        ThumbnailThree.Width = ((_rightEdge(panel, _currentPage2, 3) * _scaleX2) - (_leftEdge(panel, _currentPage2, 3) * _scaleX2))
        ThumbnailThree.Height = ((_bottomEdge(panel, _currentPage2, 3) * _scaleY2) - (_originY(panel, _currentPage2, 3) * _scaleY2))

        ThumbnailTwo.Location = New Point((_leftEdge(panel, _currentPage2, 4) * _scaleX2), (_originY(panel, _currentPage2, 4) * _scaleY2))
        ThumbnailTwo.Width = ((_rightEdge(panel, _currentPage2, 4) * _scaleX2) - (_leftEdge(panel, _currentPage2, 4) * _scaleX2))
        ThumbnailTwo.Height = ((_bottomEdge(panel, _currentPage2, 4) * _scaleY2) - (_originY(panel, _currentPage2, 4) * _scaleY2))

        ' Slot 5 goes to ThumbnailOne, which matches the slot its MouseDown handler selects.
        ThumbnailOne.Location = New Point((_leftEdge(panel, _currentPage2, 5) * _scaleX2), (_originY(panel, _currentPage2, 5) * _scaleY2))
        ThumbnailOne.Width = ((_rightEdge(panel, _currentPage2, 5) * _scaleX2) - (_leftEdge(panel, _currentPage2, 5) * _scaleX2))
        ThumbnailOne.Height = ((_bottomEdge(panel, _currentPage2, 5) * _scaleY2) - (_originY(panel, _currentPage2, 5) * _scaleY2))


        ThumbnailEight.Location = New Point((_leftEdge(panel, _currentPage2, 6) * _scaleX2), (_originY(panel, _currentPage2, 6) * _scaleY2))
        ThumbnailEight.Width = ((_rightEdge(panel, _currentPage2, 6) * _scaleX2) - (_leftEdge(panel, _currentPage2, 6) * _scaleX2))
        ThumbnailEight.Height = ((_bottomEdge(panel, _currentPage2, 6) * _scaleY2) - (_originY(panel, _currentPage2, 6) * _scaleY2))

        ThumbnailSeven.Location = New Point((_leftEdge(panel, _currentPage2, 7) * _scaleX2), (_originY(panel, _currentPage2, 7) * _scaleY2))
        ThumbnailSeven.Width = ((_rightEdge(panel, _currentPage2, 7) * _scaleX2) - (_leftEdge(panel, _currentPage2, 7) * _scaleX2))
        ThumbnailSeven.Height = ((_bottomEdge(panel, _currentPage2, 7) * _scaleY2) - (_originY(panel, _currentPage2, 7) * _scaleY2))

        ThumbnailSix.Location = New Point((_leftEdge(panel, _currentPage2, 8) * _scaleX2), (_originY(panel, _currentPage2, 8) * _scaleY2))
        ThumbnailSix.Width = ((_rightEdge(panel, _currentPage2, 8) * _scaleX2) - (_leftEdge(panel, _currentPage2, 8) * _scaleX2))
        ThumbnailSix.Height = ((_bottomEdge(panel, _currentPage2, 8) * _scaleY2) - (_originY(panel, _currentPage2, 8) * _scaleY2))

        ThumbnailFive.Location = New Point((_leftEdge(panel, _currentPage2, 9) * _scaleX2), (_originY(panel, _currentPage2, 9) * _scaleY2))
        ThumbnailFive.Width = ((_rightEdge(panel, _currentPage2, 9) * _scaleX2) - (_leftEdge(panel, _currentPage2, 9) * _scaleX2))
        ThumbnailFive.Height = ((_bottomEdge(panel, _currentPage2, 9) * _scaleY2) - (_originY(panel, _currentPage2, 9) * _scaleY2))

        ThumbnailFour.Location = New Point((_leftEdge(panel, _currentPage2, 10) * _scaleX2), (_originY(panel, _currentPage2, 10) * _scaleY2))
        ThumbnailFour.Width = ((_rightEdge(panel, _currentPage2, 10) * _scaleX2) - (_leftEdge(panel, _currentPage2, 10) * _scaleX2))
        ThumbnailFour.Height = ((_bottomEdge(panel, _currentPage2, 10) * _scaleY2) - (_originY(panel, _currentPage2, 10) * _scaleY2))


        ' Each slot's entries in _flagTable and _gridShortsA are set to 1 before the pieces are
        ' shown.
        For _frameIndex = 1 To 10
            _flagTable(_frameIndex) = 1
            _gridShortsA(_frameIndex) = 1
        Next

        ShowVisiblePieces()
        ' The shared field _selectedSlot is the loop counter here, so ScanSavedFiles and
        ' RefreshPanel run while it holds the slot being checked. Later slots overwrite what
        ' earlier ones set. For example, if slot 3 has kind 2 and slot 7 has kind 1,
        ' PreviewGroupBox ends up hidden, and VerboseCheck shows the value of the last kind-1
        ' slot.
        For _selectedSlot = 1 To 10
            If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
                LoopCheckBox.Checked = _activeFlags(panel, _currentPage2, _selectedSlot)
                VerboseCheck.Checked = _boolGrid01(panel, _currentPage2, _selectedSlot)
                ListPageGroupBox.Visible = True
                TransferGroupBox.Visible = False
                PreviewGroupBox.Visible = False
                EffectGroupBox.Visible = False
                ScanSavedFiles()
            End If
            ' A kind-2 slot only shows PreviewGroupBox and leaves the other group boxes as they
            ' are.
            If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
                PreviewGroupBox.Visible = True
                RefreshPanel()
            End If


        Next _selectedSlot

        ' The loop leaves _selectedSlot at 11, so it is set back to slot 1 before
        ' RefreshEditorView reads it.
        _selectedSlot = 1
        RefreshEditorView()
        ' AnimationTimer is started only after the interval has been chosen and the layout has
        ' been rebuilt.
        AnimationTimer.Enabled = True


    End Function


End Class
