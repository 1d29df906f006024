' Lays out and stacks the board view of the form at the zoom level kept for each panel in
' _panelStates, which the two toolbar buttons step between 1 and 10 before calling RefreshLayout.
' RefreshLayout centres ContentPanel in FooterPanel and places the ten piece controls from the
' _leftEdge, _rightEdge, _originY and _bottomEdge tables of the current page. It also records each
' frame's unscaled size in _tileWidths and _cellHeights3 and frames the board with four border
' panels. ShowVisiblePieces shows the control of every frame whose _cellKinds entry is nonzero,
' reorders ContentPanel's children so those pieces sit above the board image, and then starts
' AutoRefreshTimer. Both methods read the shared panel index and _currentPage2 and tie frame 1 to
' MainPreview, 2 to PreviewLarge, 3 to ThumbnailThree and so on down to 10 to ThumbnailFour.
Partial Public Class MainForm3
    Inherits System.Windows.Forms.Form


    Public Function RefreshLayout() As Object
        Dim borderSize As Byte
        ' A page of 0 or above 50 is reset to page 1; a negative page is left as is and goes
        ' straight into the edge tables below.
        If _currentPage2 > 50 Or _currentPage2 = 0 Then _currentPage2 = 1
        ' The four border panels are hidden while they are resized and moved, and shown again at
        ' the end, so they appear only once all four are at their new place.
        BottomPanel.Visible = False
        TopPanel.Visible = False
        LeftPanel.Visible = False
        RightPanel.Visible = False

        ' Both zoom factors equal the panel's level, which is 1 to 10 when changed through the two
        ' buttons, so at level 3 every edge below is tripled.
        _scaleY2 = _panelStates(panel)
        _scaleX2 = _panelStates(panel)

        ' The board size is the cell size times the per-panel scale times the level; for a cell
        ' height of 40, a scale of 2 and level 3 that gives 240 pixels, and PointerPictureBox is
        ' given the same size.
        ContentPanel.Height = _cellHeights2(panel) * _scaleY(panel) * _scaleY2
        PointerPictureBox.Height = _cellHeights2(panel) * _scaleY(panel) * _scaleY2

        ' _counter is the board's top: half the footer height plus 2, less half the board height,
        ' which centres it vertically with a 2 pixel shift down; with a footer 400 high and the
        ' 240 board this is 200 + 2 - 120 = 82.
        _counter = FooterPanel.Height / 2 + 2 - _cellHeights2(panel) * _scaleY(panel) / 2 * _scaleY2
        ContentPanel.Width = _cellWidths2(panel) * _scaleX(panel) * _scaleX2
        PointerPictureBox.Width = _cellWidths2(panel) * _scaleX(panel) * _scaleX2
        ' _cursorX is the matching left edge, centring the board horizontally with no offset; both
        ' values are reused below to place the border panels.
        _cursorX = FooterPanel.Width / 2 - _cellWidths2(panel) * _scaleX(panel) / 2 * _scaleX2

        ContentPanel.Location = New Point(_cursorX, _counter)
        ' Each piece control takes frame n's left and top edges, and its width and height come
        ' from right minus left and bottom minus top; all of these are multiplied by the level
        ' alone, and the per-panel _scaleX and _scaleY are not applied to them.
        MainPreview.Location = New Point(_leftEdge(panel, _currentPage2, 1) * _scaleX2, _originY(panel, _currentPage2, 1) * _scaleY2)
        MainPreview.Width = _rightEdge(panel, _currentPage2, 1) * _scaleX2 - _leftEdge(panel, _currentPage2, 1) * _scaleX2
        MainPreview.Height = _bottomEdge(panel, _currentPage2, 1) * _scaleY2 - _originY(panel, _currentPage2, 1) * _scaleY2
        PreviewLarge.Location = New Point(_leftEdge(panel, _currentPage2, 2) * _scaleX2, _originY(panel, _currentPage2, 2) * _scaleY2)
        PreviewLarge.Width = _rightEdge(panel, _currentPage2, 2) * _scaleX2 - _leftEdge(panel, _currentPage2, 2) * _scaleX2
        PreviewLarge.Height = _bottomEdge(panel, _currentPage2, 2) * _scaleY2 - _originY(panel, _currentPage2, 2) * _scaleY2
        ThumbnailThree.Location = New Point(_leftEdge(panel, _currentPage2, 3) * _scaleX2, _originY(panel, _currentPage2, 3) * _scaleY2)
        ThumbnailThree.Width = _rightEdge(panel, _currentPage2, 3) * _scaleX2 - _leftEdge(panel, _currentPage2, 3) * _scaleX2
        ThumbnailThree.Height = _bottomEdge(panel, _currentPage2, 3) * _scaleY2 - _originY(panel, _currentPage2, 3) * _scaleY2
        ThumbnailTwo.Location = New Point(_leftEdge(panel, _currentPage2, 4) * _scaleX2, _originY(panel, _currentPage2, 4) * _scaleY2)
        ThumbnailTwo.Width = _rightEdge(panel, _currentPage2, 4) * _scaleX2 - _leftEdge(panel, _currentPage2, 4) * _scaleX2
        ThumbnailTwo.Height = _bottomEdge(panel, _currentPage2, 4) * _scaleY2 - _originY(panel, _currentPage2, 4) * _scaleY2
        ThumbnailOne.Location = New Point(_leftEdge(panel, _currentPage2, 5) * _scaleX2, _originY(panel, _currentPage2, 5) * _scaleY2)
        ThumbnailOne.Width = _rightEdge(panel, _currentPage2, 5) * _scaleX2 - _leftEdge(panel, _currentPage2, 5) * _scaleX2
        ThumbnailOne.Height = _bottomEdge(panel, _currentPage2, 5) * _scaleY2 - _originY(panel, _currentPage2, 5) * _scaleY2
        ThumbnailEight.Location = New Point(_leftEdge(panel, _currentPage2, 6) * _scaleX2, _originY(panel, _currentPage2, 6) * _scaleY2)
        ThumbnailEight.Width = _rightEdge(panel, _currentPage2, 6) * _scaleX2 - _leftEdge(panel, _currentPage2, 6) * _scaleX2
        ThumbnailEight.Height = _bottomEdge(panel, _currentPage2, 6) * _scaleY2 - _originY(panel, _currentPage2, 6) * _scaleY2
        ThumbnailSeven.Location = New Point(_leftEdge(panel, _currentPage2, 7) * _scaleX2, _originY(panel, _currentPage2, 7) * _scaleY2)
        ThumbnailSeven.Width = _rightEdge(panel, _currentPage2, 7) * _scaleX2 - _leftEdge(panel, _currentPage2, 7) * _scaleX2
        ThumbnailSeven.Height = _bottomEdge(panel, _currentPage2, 7) * _scaleY2 - _originY(panel, _currentPage2, 7) * _scaleY2
        ThumbnailSix.Location = New Point(_leftEdge(panel, _currentPage2, 8) * _scaleX2, _originY(panel, _currentPage2, 8) * _scaleY2)
        ThumbnailSix.Width = _rightEdge(panel, _currentPage2, 8) * _scaleX2 - _leftEdge(panel, _currentPage2, 8) * _scaleX2
        ThumbnailSix.Height = _bottomEdge(panel, _currentPage2, 8) * _scaleY2 - _originY(panel, _currentPage2, 8) * _scaleY2
        ThumbnailFive.Location = New Point(_leftEdge(panel, _currentPage2, 9) * _scaleX2, _originY(panel, _currentPage2, 9) * _scaleY2)
        ThumbnailFive.Width = _rightEdge(panel, _currentPage2, 9) * _scaleX2 - _leftEdge(panel, _currentPage2, 9) * _scaleX2
        ThumbnailFive.Height = _bottomEdge(panel, _currentPage2, 9) * _scaleY2 - _originY(panel, _currentPage2, 9) * _scaleY2
        ThumbnailFour.Location = New Point(_leftEdge(panel, _currentPage2, 10) * _scaleX2, _originY(panel, _currentPage2, 10) * _scaleY2)
        ThumbnailFour.Width = _rightEdge(panel, _currentPage2, 10) * _scaleX2 - _leftEdge(panel, _currentPage2, 10) * _scaleX2
        ThumbnailFour.Height = _bottomEdge(panel, _currentPage2, 10) * _scaleY2 - _originY(panel, _currentPage2, 10) * _scaleY2
        ' _tileWidths and _cellHeights3 hold each frame's unscaled width and height, indexed 1 to
        ' 10; _frameIndex is a field, so it is left at 11 after the loop.
        For _frameIndex = 1 To 10
            _tileWidths(_frameIndex) = _rightEdge(panel, _currentPage2, _frameIndex) - _leftEdge(panel, _currentPage2, _frameIndex)
            _cellHeights3(_frameIndex) = _bottomEdge(panel, _currentPage2, _frameIndex) - _originY(panel, _currentPage2, _frameIndex)
        Next
        ' The border thickness is half the level, converted to Byte with VB's round-half-to-even,
        ' so level 1 gives 0, level 2 gives 1, level 3 gives 2, level 5 gives 2 and level 10 gives
        ' 5.
        borderSize = _panelStates(panel) / 2
        If borderSize = 0 Then borderSize = 1
        ' Multiplying by the vertical per-panel scale makes the thickness follow the board; a
        ' product above 255 does not fit the Byte and raises an OverflowException under VB's
        ' default overflow checking.
        borderSize = borderSize * _scaleY(panel)
        BottomPanel.Height = borderSize
        TopPanel.Height = borderSize
        ' The horizontal strips are wider than the board by one thickness on each side, so they
        ' also fill the corners.
        BottomPanel.Width = _cellWidths2(panel) * _scaleX(panel) * _scaleX2 + borderSize * 2
        TopPanel.Width = _cellWidths2(panel) * _scaleX(panel) * _scaleX2 + borderSize * 2
        ' BottomPanel sits on the strip just above the board's top edge, and TopPanel starts at
        ' _counter plus the board height, just below its bottom edge.
        BottomPanel.Location = New Point(_cursorX - borderSize, _counter - borderSize)
        TopPanel.Location = New Point(_cursorX - borderSize, _counter + ContentPanel.Height)
        LeftPanel.Width = borderSize
        RightPanel.Width = borderSize
        LeftPanel.Height = _cellHeights2(panel) * _scaleY(panel) * _scaleY2 + borderSize * 2
        RightPanel.Height = _cellHeights2(panel) * _scaleY(panel) * _scaleY2 + borderSize * 2
        ' LeftPanel and RightPanel run from one thickness above the board to one thickness below
        ' it, along its left and right sides.
        LeftPanel.Location = New Point(_cursorX - borderSize, _counter - borderSize)
        RightPanel.Location = New Point(_cursorX + ContentPanel.Width, _counter - borderSize)
        BottomPanel.Visible = True
        TopPanel.Visible = True
        LeftPanel.Visible = True
        RightPanel.Visible = True


        ' Refresh repaints FooterPanel at once, so the new layout shows without waiting for the
        ' message loop.
        FooterPanel.Refresh()
    End Function
    ''' <summary>
    ''' Raises the current panel's level by one, up to 10, and lays the board out again; at 10 a
    ''' click changes nothing.
    ''' </summary>
    Private Sub IncrementLevel(ByVal sender As Object, ByVal e As System.EventArgs) Handles StopToolButton.Click
        If _panelStates(panel) < 10 Then
            _panelStates(panel) += 1
            RefreshLayout()
        End If

    End Sub

    ''' <summary>
    ''' Lowers the level by one, down to 1, and lays the board out again; at 1 a click changes
    ''' nothing, which keeps the border thickness from starting at 0.
    ''' </summary>
    Private Sub DecrementLevel(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshToolButton.Click
        If _panelStates(panel) > 1 Then
            _panelStates(panel) -= 1
            RefreshLayout()
        End If
    End Sub
    ''' <summary>
    ''' Makes visible the control of each frame on the current page whose _cellKinds entry is
    ''' nonzero; frames of kind 0 are not hidden here and keep whatever Visible state they had.
    ''' </summary>
    Public Function ShowVisiblePieces() As Object
        LoadProgress.Visible = False
        _activePanelAlt = 1
        ' Each pass re-adds every piece but its own, so only the last nonzero frame's pass decides
        ' the final stack; with frames 2, 5 and 7 nonzero, pass 7 leaves ThumbnailSeven in front,
        ' and from the back the order is PointerPictureBox, MainPreview, PreviewLarge,
        ' ThumbnailThree, Two, One, Eight, Six, Five, Four, so higher frames draw over lower ones.
        Do Until _activePanelAlt > 10
            If _cellKinds(panel, _currentPage2, _activePanelAlt) <> 0 Then
                ' For a nonzero frame, the other nine piece controls and then PointerPictureBox
                ' are added again, each going behind the ones before it; the frame's own control
                ' is not moved, so it stays in front of them all.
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
                End If
            End If
            _activePanelAlt += 1
        Loop
        ' Controls.Add of a control already in ContentPanel sends it to the back under .NET and
        ' leaves it where it is under Mono: the board image goes to the back here as the Adds mean.
        PointerPictureBox.SendToBack()
        ' The timer is enabled after the loop whether or not any frame on the page was nonzero.
        AutoRefreshTimer.Enabled = True
    End Function
End Class
