' Lets the user place and size ten picture-box areas on the content panel, storing each area's
' edges in grid units in arrays indexed by panel, current page and slot. RefreshLayout2 checks the
' selected slot's edges against four spin boxes and the panel span, then positions all ten
' controls by scaling those edges with _scaleX2 and _scaleY2. Each mouse-move handler clears every
' other control's drag flag. While its own flag is False it sets a cursor and _cursorZone from how
' close the pointer is to the edges; while its flag is True it passes the pointer to
' UpdateSpinValues or ApplyDragDelta, depending on that cursor. Each mouse-up handler clears its
' control's flag. A press on ThumbnailSix selects slot 8, stores the start point in grid units and
' calls LoadCellState.
Partial Public NotInheritable Class MainForm3
    Inherits Form

#Region " Windows Form Designer generated code "
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
#End Region

#Region " Code "

    Public Sub RefreshLayout2()
        ' Before any arithmetic, the selected slot's left and top edges are raised to at least 0,
        ' and a right or bottom edge of 0 or less is reset to 8, so the widths computed below
        ' start from positive edges.
        If _leftEdge(panel, _currentPage2, _selectedSlot) < 0 Then _leftEdge(panel, _currentPage2, _selectedSlot) = 0
        If _originY(panel, _currentPage2, _selectedSlot) < 0 Then _originY(panel, _currentPage2, _selectedSlot) = 0
        If _rightEdge(panel, _currentPage2, _selectedSlot) <= 0 Then _rightEdge(panel, _currentPage2, _selectedSlot) = 8
        If _bottomEdge(panel, _currentPage2, _selectedSlot) <= 0 Then _bottomEdge(panel, _currentPage2, _selectedSlot) = 8

        ' LimitSpin holds the proposed left edge. It is accepted only if the current width still
        ' fits in the total span _cellWidths2(panel) * _scaleX(panel). Example: span 100, left 10,
        ' right 40, so width 30 and the largest allowed left is 70. A spin value of 50 sets left
        ' to 50. The right edge is not moved here; the TimeoutSpin step below rebuilds it from the
        ' new left.
        If LimitSpin.Value <= _cellWidths2(panel) * _scaleX(panel) - (_rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot)) Then
            ' A width under 9 takes the other branch, which puts left at right - 8 and copies that
            ' into the spin box. Example: right 12, left 5 gives width 7, so left becomes 4 and
            ' LimitSpin shows 4.
            If _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot) >= 9 Then
                _leftEdge(panel, _currentPage2, _selectedSlot) = CShort(LimitSpin.Value)
            Else
                _leftEdge(panel, _currentPage2, _selectedSlot) = _rightEdge(panel, _currentPage2, _selectedSlot) - 8
                LimitSpin.Value = _rightEdge(panel, _currentPage2, _selectedSlot) - 8
            End If
        Else
            ' A spin value past the allowed maximum is pulled back to that maximum, and the stored
            ' edge is left unchanged.
            LimitSpin.Value = _cellWidths2(panel) * _scaleX(panel) - (_rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot))
        End If

        ' Same rule on the vertical axis: CountSpin proposes the top edge, checked against
        ' _cellHeights2(panel) * _scaleY(panel) minus the current height, with the same 9 / 8
        ' thresholds.
        If CountSpin.Value <= _cellHeights2(panel) * _scaleY(panel) - (_bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot)) Then
            If _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot) >= 9 Then
                _originY(panel, _currentPage2, _selectedSlot) = CShort(CountSpin.Value)
            Else
                _originY(panel, _currentPage2, _selectedSlot) = _bottomEdge(panel, _currentPage2, _selectedSlot) - 8
                CountSpin.Value = _bottomEdge(panel, _currentPage2, _selectedSlot) - 8
            End If
        Else
            CountSpin.Value = _cellHeights2(panel) * _scaleY(panel) - (_bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot))
        End If

        ' TimeoutSpin holds the width. A value above 8 sets right = left + width when that stays
        ' inside the span; otherwise the spin box goes back to the current width. Example: left
        ' 50, span 100: 30 gives right 80, while 60 would reach 110, so the spin box shows the old
        ' width. Any value of 8 or less is forced to 8 without touching the edge.
        If TimeoutSpin.Value > 8 Then
            If _leftEdge(panel, _currentPage2, _selectedSlot) + TimeoutSpin.Value <= _cellWidths2(panel) * _scaleX(panel) Then
                _rightEdge(panel, _currentPage2, _selectedSlot) = CShort(_leftEdge(panel, _currentPage2, _selectedSlot) + TimeoutSpin.Value)
            Else
                TimeoutSpin.Value = _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot)
            End If
        Else
            TimeoutSpin.Value = 8
        End If

        ' RetrySpin does the same for the height, setting the bottom edge from the top edge.
        If RetrySpin.Value > 8 Then
            If _originY(panel, _currentPage2, _selectedSlot) + RetrySpin.Value <= _cellHeights2(panel) * _scaleY(panel) Then
                _bottomEdge(panel, _currentPage2, _selectedSlot) = CShort(_originY(panel, _currentPage2, _selectedSlot) + RetrySpin.Value)
            Else
                RetrySpin.Value = _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot)
            End If
        Else
            RetrySpin.Value = 8
        End If

        ' The clamps run again because the steps above can push an edge out of range. Example:
        ' right 5, left 0 gives width 5, so left was set to 5 - 8 = -3; this line puts it back to
        ' 0.
        If _leftEdge(panel, _currentPage2, _selectedSlot) < 0 Then _leftEdge(panel, _currentPage2, _selectedSlot) = 0
        If _originY(panel, _currentPage2, _selectedSlot) < 0 Then _originY(panel, _currentPage2, _selectedSlot) = 0
        If _rightEdge(panel, _currentPage2, _selectedSlot) <= 0 Then _rightEdge(panel, _currentPage2, _selectedSlot) = 8
        If _bottomEdge(panel, _currentPage2, _selectedSlot) <= 0 Then _bottomEdge(panel, _currentPage2, _selectedSlot) = 8

        ' Each control draws one slot of the current page: 1 MainPreview, 2 PreviewLarge, 3
        ' ThumbnailThree, 4 ThumbnailTwo, 5 ThumbnailOne, 6 ThumbnailEight, 7 ThumbnailSeven, 8
        ' ThumbnailSix, 9 ThumbnailFive, 10 ThumbnailFour. The mouse handlers use the same
        ' numbers. Grid units are multiplied by _scaleX2/_scaleY2 to give pixels. Example: left
        ' 10, right 40, scale 3 gives X 30 and width 90. Only the selected slot was checked above;
        ' the other slots are drawn as stored.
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

        ' Stores each slot's width and height in grid units, using the edges as they are after the
        ' checks above. _frameIndex is not declared in this method, so after the loop it holds 11
        ' for any other code that reads it.
        For _frameIndex = 1 To 10
            _tileWidths(_frameIndex) = _rightEdge(panel, _currentPage2, _frameIndex) - _leftEdge(panel, _currentPage2, _frameIndex)
            _cellHeights3(_frameIndex) = _bottomEdge(panel, _currentPage2, _frameIndex) - _originY(panel, _currentPage2, _frameIndex)
        Next

        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
        End If
    End Sub

    ''' <summary>
    ''' Hover and drag logic for PreviewLarge (slot 2), with _dragLockedA as its drag flag. All the
    ''' other controls' flags are cleared first, so entering this control ends any drag on the
    ''' others.
    ''' </summary>
    Private Sub OnHandleAMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PreviewLarge.MouseMove
        _cursorReset = False
        _columnLocked = False
        _isPanning = False
        _canUndo = False
        _canRedo = False
        _borderLocked = False
        _cellLocked = False
        _gridLocked = False
        _boardLocked = False
        ' The cursor is only recomputed while this control is not dragging, so during a drag it
        ' keeps the cursor the drag began with. Outside slot 2 it stays Default, which means an
        ' unselected area cannot be dragged.
        If Not _dragLockedA Then
            PreviewLarge.Cursor = Cursors.Default
            If _selectedSlot = 2 Then
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then PreviewLarge.Cursor = Cursors.Hand
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then PreviewLarge.Cursor = Cursors.SizeAll
                ' The edge tests run in order, and a later match overwrites an earlier one, so the
                ' corner tests win. Zones: 10 left, 11 top, 12 right, 13 bottom, 14 top-left, 15
                ' bottom-right, 16 bottom-left, 17 top-right. Example: with _edgeThreshold 5, a
                ' point at (2,2) is first given zone 10, then 11, then 14 with SizeNWSE.
                If e.X < _edgeThreshold Then
                    PreviewLarge.Cursor = Cursors.VSplit
                    _cursorZone = 10
                End If
                If e.Y < _edgeThreshold Then
                    _cursorZone = 11
                    PreviewLarge.Cursor = Cursors.HSplit
                End If
                If e.X > PreviewLarge.Width - _handleMargin Then
                    _cursorZone = 12
                    PreviewLarge.Cursor = Cursors.VSplit
                End If
                If e.Y > PreviewLarge.Height - _handleMargin Then
                    _cursorZone = 13
                    PreviewLarge.Cursor = Cursors.HSplit
                End If
                If e.X < _edgeThreshold Then
                    If e.Y < _edgeThreshold Then
                        PreviewLarge.Cursor = Cursors.SizeNWSE
                        _cursorZone = 14
                    End If
                End If
                If e.X > PreviewLarge.Width - _handleMargin Then
                    If e.Y > PreviewLarge.Height - _handleMargin Then
                        _cursorZone = 15
                        PreviewLarge.Cursor = Cursors.SizeNWSE
                    End If
                End If
                If e.X < _edgeThreshold Then
                    If e.Y > PreviewLarge.Height - _handleMargin Then
                        PreviewLarge.Cursor = Cursors.SizeNESW
                        _cursorZone = 16
                    End If
                End If
                If e.Y < _edgeThreshold Then
                    If e.X > PreviewLarge.Width - _handleMargin Then
                        _cursorZone = 17
                        PreviewLarge.Cursor = Cursors.SizeNESW
                    End If
                End If
            End If
        End If
        ' During a drag the cursor picks the action. For kind 2 cells, Hand moves the area through
        ' UpdateSpinValues, Default or SizeAll does nothing, and any edge cursor resizes through
        ' ApplyDragDelta. _cursorZone keeps the value from the last move made before the drag.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            If _dragLockedA Then
                If PreviewLarge.Cursor = Cursors.Hand Then
                    UpdateSpinValues(CShort(e.X), CShort(e.Y))
                ElseIf PreviewLarge.Cursor = Cursors.Default Or PreviewLarge.Cursor = Cursors.SizeAll Then
                Else
                    ApplyDragDelta(CShort(e.X), CShort(e.Y))
                End If
            End If
        End If
        ' Kind 1 cells use SizeAll as the move cursor in place of Hand; the resize and no-op cases
        ' are the same as for kind 2.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            If _dragLockedA Then
                If PreviewLarge.Cursor = Cursors.SizeAll Then
                    UpdateSpinValues(CShort(e.X), CShort(e.Y))
                ElseIf PreviewLarge.Cursor = Cursors.SizeAll Or PreviewLarge.Cursor = Cursors.Default Then
                Else
                    ApplyDragDelta(CShort(e.X), CShort(e.Y))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends drag tracking by clearing the dirty and dragging flags. For kind 1 cells it also stops
    ''' RefreshTimer2. No value is assigned, so the function returns Nothing.
    ''' </summary>
    Private Function ResetDragState() As Object
        _isDirty = False
        _dragging = False
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then RefreshTimer2.Enabled = False
    End Function

    ''' <summary>
    ''' Clearing the flag ends the drag, and the next move over PreviewLarge recomputes its cursor.
    ''' </summary>
    Private Sub OnHandleAMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PreviewLarge.MouseUp
        _dragLockedA = False
    End Sub

    ''' <summary>
    ''' Selects ThumbnailSix (slot 8) on press. The Add calls run in a fixed order, and each later
    ''' control sits further back than the ones added before it.
    ''' </summary>
    Private Sub OnEditorMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ThumbnailSix.MouseDown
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
        ' Only the selected control gets the Fixed3D border; the rest are reset to FixedSingle,
        ' and that border shows which area is selected.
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
        ' Slot 8 is the index RefreshLayout2 uses to position ThumbnailSix.
        _selectedSlot = 8
        _cellLocked = True
        _dragging = True
        ' Integer division turns pixels into grid units. Example: e.X 47 with _scaleX2 3 gives 15.
        ' The start point, the last point and the anchor for slot 8 all begin at this same cell.
        _dragStartGridX = e.X \ _scaleX2
        _dragStartGridY = e.Y \ _scaleY2
        _lastDragX = e.X \ _scaleX2
        _lastDragY = e.Y \ _scaleY2
        _anchorX(_selectedSlot) = e.X \ _scaleX2
        _anchorY(_selectedSlot) = e.Y \ _scaleY2
        ' LoadCellState receives the raw pixel position, not the grid values stored above.
        LoadCellState(CShort(e.X), CShort(e.Y))
    End Sub

    ''' <summary>
    ''' Same hover and drag logic for ThumbnailThree (slot 3). Its drag flag is _columnLocked, which
    ''' every other move handler clears.
    ''' </summary>
    Private Sub OnHandleBMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ThumbnailThree.MouseMove
        _cursorReset = False
        _dragLockedA = False
        _isPanning = False
        _canUndo = False
        _canRedo = False
        _borderLocked = False
        _cellLocked = False
        _gridLocked = False
        _boardLocked = False
        ' Cursor and _cursorZone are updated only while not dragging and only when slot 3 is
        ' selected; the zone numbers match the PreviewLarge handler.
        If Not _columnLocked Then
            ThumbnailThree.Cursor = Cursors.Default
            If _selectedSlot = 3 Then
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then ThumbnailThree.Cursor = Cursors.Hand
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then ThumbnailThree.Cursor = Cursors.SizeAll
                If e.X < _edgeThreshold Then
                    ThumbnailThree.Cursor = Cursors.VSplit
                    _cursorZone = 10
                End If
                If e.Y < _edgeThreshold Then
                    _cursorZone = 11
                    ThumbnailThree.Cursor = Cursors.HSplit
                End If
                If e.X > ThumbnailThree.Width - _handleMargin Then
                    _cursorZone = 12
                    ThumbnailThree.Cursor = Cursors.VSplit
                End If
                If e.Y > ThumbnailThree.Height - _handleMargin Then
                    _cursorZone = 13
                    ThumbnailThree.Cursor = Cursors.HSplit
                End If
                If e.X < _edgeThreshold Then
                    If e.Y < _edgeThreshold Then
                        ThumbnailThree.Cursor = Cursors.SizeNWSE
                        _cursorZone = 14
                    End If
                End If
                If e.X > ThumbnailThree.Width - _handleMargin Then
                    If e.Y > ThumbnailThree.Height - _handleMargin Then
                        _cursorZone = 15
                        ThumbnailThree.Cursor = Cursors.SizeNWSE
                    End If
                End If
                If e.X < _edgeThreshold Then
                    If e.Y > ThumbnailThree.Height - _handleMargin Then
                        ThumbnailThree.Cursor = Cursors.SizeNESW
                        _cursorZone = 16
                    End If
                End If
                If e.Y < _edgeThreshold Then
                    If e.X > ThumbnailThree.Width - _handleMargin Then
                        _cursorZone = 17
                        ThumbnailThree.Cursor = Cursors.SizeNESW
                    End If
                End If
            End If
        End If
        ' The kind 2 and kind 1 branches choose between moving and resizing from the frozen
        ' cursor, in the same way as for PreviewLarge.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            If _columnLocked Then
                If ThumbnailThree.Cursor = Cursors.Hand Then
                    UpdateSpinValues(CShort(e.X), CShort(e.Y))
                ElseIf ThumbnailThree.Cursor = Cursors.Default Or ThumbnailThree.Cursor = Cursors.SizeAll Then
                Else
                    ApplyDragDelta(CShort(e.X), CShort(e.Y))
                End If
            End If
        End If
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            If _columnLocked Then
                If ThumbnailThree.Cursor = Cursors.SizeAll Then
                    UpdateSpinValues(CShort(e.X), CShort(e.Y))
                ElseIf ThumbnailThree.Cursor = Cursors.SizeAll Or ThumbnailThree.Cursor = Cursors.Default Then
                Else
                    ApplyDragDelta(CShort(e.X), CShort(e.Y))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends the ThumbnailThree drag.
    ''' </summary>
    Private Sub OnHandleBMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ThumbnailThree.MouseUp
        _columnLocked = False
    End Sub

    ''' <summary>
    ''' Same logic for ThumbnailTwo (slot 4), with _isPanning as its drag flag. It clears the flags
    ''' of the other controls but not its own.
    ''' </summary>
    Private Sub OnHandleCMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ThumbnailTwo.MouseMove
        _cursorReset = False
        _dragLockedA = False
        _columnLocked = False
        _canUndo = False
        _canRedo = False
        _borderLocked = False
        _cellLocked = False
        _gridLocked = False
        _boardLocked = False
        ' Cursor and zone are recomputed only while not dragging and only when slot 4 is selected.
        If Not _isPanning Then
            ThumbnailTwo.Cursor = Cursors.Default
            If _selectedSlot = 4 Then
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then ThumbnailTwo.Cursor = Cursors.Hand
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then ThumbnailTwo.Cursor = Cursors.SizeAll
                If e.X < _edgeThreshold Then
                    ThumbnailTwo.Cursor = Cursors.VSplit
                    _cursorZone = 10
                End If
                If e.Y < _edgeThreshold Then
                    _cursorZone = 11
                    ThumbnailTwo.Cursor = Cursors.HSplit
                End If
                If e.X > ThumbnailTwo.Width - _handleMargin Then
                    _cursorZone = 12
                    ThumbnailTwo.Cursor = Cursors.VSplit
                End If
                If e.Y > ThumbnailTwo.Height - _handleMargin Then
                    _cursorZone = 13
                    ThumbnailTwo.Cursor = Cursors.HSplit
                End If
                If e.X < _edgeThreshold Then
                    If e.Y < _edgeThreshold Then
                        ThumbnailTwo.Cursor = Cursors.SizeNWSE
                        _cursorZone = 14
                    End If
                End If
                If e.X > ThumbnailTwo.Width - _handleMargin Then
                    If e.Y > ThumbnailTwo.Height - _handleMargin Then
                        _cursorZone = 15
                        ThumbnailTwo.Cursor = Cursors.SizeNWSE
                    End If
                End If
                If e.X < _edgeThreshold Then
                    If e.Y > ThumbnailTwo.Height - _handleMargin Then
                        ThumbnailTwo.Cursor = Cursors.SizeNESW
                        _cursorZone = 16
                    End If
                End If
                If e.Y < _edgeThreshold Then
                    If e.X > ThumbnailTwo.Width - _handleMargin Then
                        _cursorZone = 17
                        ThumbnailTwo.Cursor = Cursors.SizeNESW
                    End If
                End If
            End If
        End If
        ' While _isPanning is set, Hand (kind 2) or SizeAll (kind 1) moves the area, Default does
        ' nothing, and edge cursors resize it.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            If _isPanning Then
                If ThumbnailTwo.Cursor = Cursors.Hand Then
                    UpdateSpinValues(CShort(e.X), CShort(e.Y))
                ElseIf ThumbnailTwo.Cursor = Cursors.Default Or ThumbnailTwo.Cursor = Cursors.SizeAll Then
                Else
                    ApplyDragDelta(CShort(e.X), CShort(e.Y))
                End If
            End If
        End If
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            If _isPanning Then
                If ThumbnailTwo.Cursor = Cursors.SizeAll Then
                    UpdateSpinValues(CShort(e.X), CShort(e.Y))
                ElseIf ThumbnailTwo.Cursor = Cursors.SizeAll Or ThumbnailTwo.Cursor = Cursors.Default Then
                Else
                    ApplyDragDelta(CShort(e.X), CShort(e.Y))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends the ThumbnailTwo drag.
    ''' </summary>
    Private Sub OnHandleCMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ThumbnailTwo.MouseUp
        _isPanning = False
    End Sub

    ''' <summary>
    ''' Same logic for ThumbnailOne (slot 5), with _canUndo as its drag flag. That is why _canUndo
    ''' is the one flag this handler does not clear.
    ''' </summary>
    Private Sub OnHandleDMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ThumbnailOne.MouseMove
        _cursorReset = False
        _dragLockedA = False
        _columnLocked = False
        _isPanning = False
        _canRedo = False
        _borderLocked = False
        _cellLocked = False
        _gridLocked = False
        _boardLocked = False
        ' Cursor and zone are recomputed only while not dragging and only when slot 5 is selected.
        If Not _canUndo Then
            ThumbnailOne.Cursor = Cursors.Default
            If _selectedSlot = 5 Then
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then ThumbnailOne.Cursor = Cursors.Hand
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then ThumbnailOne.Cursor = Cursors.SizeAll
                If e.X < _edgeThreshold Then
                    ThumbnailOne.Cursor = Cursors.VSplit
                    _cursorZone = 10
                End If
                If e.Y < _edgeThreshold Then
                    _cursorZone = 11
                    ThumbnailOne.Cursor = Cursors.HSplit
                End If
                If e.X > ThumbnailOne.Width - _handleMargin Then
                    _cursorZone = 12
                    ThumbnailOne.Cursor = Cursors.VSplit
                End If
                If e.Y > ThumbnailOne.Height - _handleMargin Then
                    _cursorZone = 13
                    ThumbnailOne.Cursor = Cursors.HSplit
                End If
                If e.X < _edgeThreshold Then
                    If e.Y < _edgeThreshold Then
                        ThumbnailOne.Cursor = Cursors.SizeNWSE
                        _cursorZone = 14
                    End If
                End If
                If e.X > ThumbnailOne.Width - _handleMargin Then
                    If e.Y > ThumbnailOne.Height - _handleMargin Then
                        _cursorZone = 15
                        ThumbnailOne.Cursor = Cursors.SizeNWSE
                    End If
                End If
                If e.X < _edgeThreshold Then
                    If e.Y > ThumbnailOne.Height - _handleMargin Then
                        ThumbnailOne.Cursor = Cursors.SizeNESW
                        _cursorZone = 16
                    End If
                End If
                If e.Y < _edgeThreshold Then
                    If e.X > ThumbnailOne.Width - _handleMargin Then
                        _cursorZone = 17
                        ThumbnailOne.Cursor = Cursors.SizeNESW
                    End If
                End If
            End If
        End If
        ' While _canUndo is set, the cursor chosen before the drag decides between
        ' UpdateSpinValues and ApplyDragDelta.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            If _canUndo Then
                If ThumbnailOne.Cursor = Cursors.Hand Then
                    UpdateSpinValues(CShort(e.X), CShort(e.Y))
                ElseIf ThumbnailOne.Cursor = Cursors.Default Or ThumbnailOne.Cursor = Cursors.SizeAll Then
                Else
                    ApplyDragDelta(CShort(e.X), CShort(e.Y))
                End If
            End If
        End If
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            If _canUndo Then
                If ThumbnailOne.Cursor = Cursors.SizeAll Then
                    UpdateSpinValues(CShort(e.X), CShort(e.Y))
                ElseIf ThumbnailOne.Cursor = Cursors.SizeAll Or ThumbnailOne.Cursor = Cursors.Default Then
                Else
                    ApplyDragDelta(CShort(e.X), CShort(e.Y))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ends the ThumbnailOne drag.
    ''' </summary>
    Private Sub OnHandleDMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ThumbnailOne.MouseUp
        _canUndo = False
    End Sub

#End Region
End Class
