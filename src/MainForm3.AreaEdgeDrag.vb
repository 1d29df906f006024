' Resizes the selected area by the mouse movement and then redraws every area on the current page.
' The active cursor zone picks the edges to move: left, top, right, bottom, or one of four corners
' that move two edges at once. Each moved edge is clamped to the panel bounds and a minimum size
' of 8 units. The edited bounds live in four arrays indexed by panel, page and slot. After the
' edit, the method rebuilds the ten preview controls from slots 1 to 10, caches their sizes, and
' copies the selected slot's bounds into the spinners.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' x and y are pixel coordinates. They are turned into area units by integer division by
    ''' _scaleX2 and _scaleY2, then compared with _lastDragX and _lastDragY. No return value is
    ''' assigned, so callers get Nothing.
    ''' </summary>
    Public Function ApplyDragDelta(ByVal x As Short, ByVal y As Short) As Object
        Dim f_ind As Boolean = False
        ' Zones 10 to 17 are the edge and corner zones. Any other zone skips both the lock check
        ' and all edge edits, and only the redraw and sync below run.
        If (_cursorZone = 10) Or (_cursorZone = 14) Or (_cursorZone = 11) Or (_cursorZone = 17) Or (_cursorZone = 12) Or (_cursorZone = 15) Or (_cursorZone = 13) Or (_cursorZone = 16) Then
            If (_lockedFlags(panel, _currentPage2, _selectedSlot)) = True Then

                ' A locked slot of kind 1 cannot be resized. For any other locked kind, the edit
                ' goes ahead normally.
                If (_cellKinds(panel, _currentPage2, _selectedSlot) = 1) Then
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
                    MessageBox.Show("No Rotation For Triangle", "No Rotation", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    _isResizing = False
                    ' Setting f_ind skips every edge branch below, but the clamping and redraw
                    ' still run.
                    f_ind = True
                    _isDirty = False

                End If


            End If
        End If

        If f_ind = False Then
            ' Zone 10 is the left edge, 14 the top-left corner and 16 the bottom-left corner.
            If (_cursorZone = 10) Or (_cursorZone = 14) Or (_cursorZone = 16) Then

                _boolRowValuesG(_selectedSlot) = False

                ' Example: with x = 245, _scaleX2 = 3 and _lastDragX = 78, the delta is 81 - 78 =
                ' 3 units to the right.
                If (x \ _scaleX2) - _lastDragX > 0 Then
                    ' Moving the left edge right must leave the width above 8. Example: with right
                    ' = 50, left = 40 and delta 3, the width would be 7, so left snaps to 42.
                    If _rightEdge(panel, _currentPage2, _selectedSlot) - (_leftEdge(panel, _currentPage2, _selectedSlot) + ((x \ _scaleX2) - _lastDragX)) > 8 Then
                        _leftEdge(panel, _currentPage2, _selectedSlot) = _leftEdge(panel, _currentPage2, _selectedSlot) + ((x \ _scaleX2) - _lastDragX)
                    Else
                        _leftEdge(panel, _currentPage2, _selectedSlot) = _rightEdge(panel, _currentPage2, _selectedSlot) - 8
                    End If

                End If
                ' Moving left is clamped only at 0; the minimum width cannot be broken here.
                ' Neither the left nor the top branch updates _lastDragX or _lastDragY.
                If (x \ _scaleX2) - _lastDragX < 0 Then
                    If (_leftEdge(panel, _currentPage2, _selectedSlot) + ((x \ _scaleX2) - _lastDragX)) > 0 Then
                        _leftEdge(panel, _currentPage2, _selectedSlot) = _leftEdge(panel, _currentPage2, _selectedSlot) + ((x \ _scaleX2) - _lastDragX)
                    Else
                        _leftEdge(panel, _currentPage2, _selectedSlot) = 0
                    End If
                End If
            End If

            ' Zone 11 is the top edge, 14 the top-left corner and 17 the top-right corner.
            ' _originY is the top edge, and this block mirrors the left-edge logic on the y axis.
            If (_cursorZone = 11) Or (_cursorZone = 14) Or (_cursorZone = 17) Then

                _boolRowValuesG(_selectedSlot) = False
                If (y \ _scaleY2) - _lastDragY > 0 Then
                    ' The top edge must stay more than 8 units above _bottomEdge. Otherwise it
                    ' snaps to bottom - 8.
                    If _bottomEdge(panel, _currentPage2, _selectedSlot) - (_originY(panel, _currentPage2, _selectedSlot) + ((y \ _scaleY2) - _lastDragY)) > 8 Then
                        _originY(panel, _currentPage2, _selectedSlot) = _originY(panel, _currentPage2, _selectedSlot) + ((y \ _scaleY2) - _lastDragY)
                    Else
                        _originY(panel, _currentPage2, _selectedSlot) = _bottomEdge(panel, _currentPage2, _selectedSlot) - 8
                    End If

                End If
                If (y \ _scaleY2) - _lastDragY < 0 Then
                    If (_originY(panel, _currentPage2, _selectedSlot) + ((y \ _scaleY2) - _lastDragY)) > 0 Then
                        _originY(panel, _currentPage2, _selectedSlot) = _originY(panel, _currentPage2, _selectedSlot) + ((y \ _scaleY2) - _lastDragY)
                    Else
                        _originY(panel, _currentPage2, _selectedSlot) = 0
                    End If
                End If
            End If


            ' Zone 12 is the right edge, 15 the bottom-right corner and 17 the top-right corner.
            If (_cursorZone = 12) Or (_cursorZone = 15) Or (_cursorZone = 17) Then

                _boolRowValuesG(_selectedSlot) = False
                If (x \ _scaleX2) - _lastDragX > 0 Then
                    ' The limit is the panel width in units, _cellWidths2 * _scaleX. Example: with
                    ' a product of 200, right = 195 and delta 3, the result 198 is below 199, so
                    ' it is accepted.
                    If (_rightEdge(panel, _currentPage2, _selectedSlot) + ((x \ _scaleX2) - _lastDragX) < (_cellWidths2(panel) * _scaleX(panel)) - 1) Then
                        _rightEdge(panel, _currentPage2, _selectedSlot) = _rightEdge(panel, _currentPage2, _selectedSlot) + ((x \ _scaleX2) - _lastDragX)
                        ' _lastDragX advances only when the move is applied. After a clamp it
                        ' stays put, so the next call measures from the older position.
                        _lastDragX = (x \ _scaleX2)
                    Else
                        ' This snaps to the full product, one unit past the open limit tested
                        ' above.
                        _rightEdge(panel, _currentPage2, _selectedSlot) = _cellWidths2(panel) * _scaleX(panel)
                    End If

                End If
                If (x \ _scaleX2) - _lastDragX < 0 Then
                    ' This checks the current width before the move, not the width after it. A
                    ' delta larger than the width minus 8 can still shrink the area below 8 in one
                    ' step.
                    If _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot) > 8 Then
                        _rightEdge(panel, _currentPage2, _selectedSlot) = _rightEdge(panel, _currentPage2, _selectedSlot) + ((x \ _scaleX2) - _lastDragX)
                        _lastDragX = (x \ _scaleX2)
                    Else
                        ' This restores the minimum width of 8 measured from the left edge.
                        _rightEdge(panel, _currentPage2, _selectedSlot) = _leftEdge(panel, _currentPage2, _selectedSlot) + 8
                    End If
                End If
            End If

            ' Zone 13 is the bottom edge, 15 the bottom-right corner and 16 the bottom-left
            ' corner. This block mirrors the right-edge logic using _cellHeights2 * _scaleY and
            ' _originY.
            If (_cursorZone = 13) Or (_cursorZone = 15) Or (_cursorZone = 16) Then

                _boolRowValuesG(_selectedSlot) = False

                If (y \ _scaleY2) - _lastDragY > 0 Then
                    ' The limit is the panel height in units minus 1. On overflow, the bottom
                    ' snaps to the full height.
                    If (_bottomEdge(panel, _currentPage2, _selectedSlot) + ((y \ _scaleY2) - _lastDragY) < (_cellHeights2(panel) * _scaleY(panel)) - 1) Then
                        _bottomEdge(panel, _currentPage2, _selectedSlot) = _bottomEdge(panel, _currentPage2, _selectedSlot) + ((y \ _scaleY2) - _lastDragY)
                        _lastDragY = (y \ _scaleY2)
                    Else

                        _bottomEdge(panel, _currentPage2, _selectedSlot) = _cellHeights2(panel) * _scaleY(panel)

                    End If

                End If
                If (y \ _scaleY2) - _lastDragY < 0 Then
                    ' As with the right edge, the minimum height is checked before the move, and
                    ' _lastDragY advances only when the move is applied.
                    If _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot) > 8 Then
                        _bottomEdge(panel, _currentPage2, _selectedSlot) = _bottomEdge(panel, _currentPage2, _selectedSlot) + ((y \ _scaleY2) - _lastDragY)
                        _lastDragY = (y \ _scaleY2)
                    Else
                        _bottomEdge(panel, _currentPage2, _selectedSlot) = _originY(panel, _currentPage2, _selectedSlot) + 8
                    End If
                End If
            End If
        End If
        ' This final clamp covers any left or top value that is still negative, including one set
        ' elsewhere, because it runs even when the edit was skipped.
        If _leftEdge(panel, _currentPage2, _selectedSlot) < 0 Then
            _leftEdge(panel, _currentPage2, _selectedSlot) = 0
        End If
        If _originY(panel, _currentPage2, _selectedSlot) < 0 Then
            _originY(panel, _currentPage2, _selectedSlot) = 0
        End If
        ' Every slot is redrawn, not just the selected one. Slot 1 maps to MainPreview, slot 2 to
        ' PreviewLarge, and slots 3 to 10 to the thumbnails. Unit bounds are multiplied back by
        ' _scaleX2 and _scaleY2 to get pixels.
        MainPreview.Location = New System.Drawing.Point(_leftEdge(panel, _currentPage2, 1) * _scaleX2, _originY(panel, _currentPage2, 1) * _scaleY2)
        MainPreview.Width = (_rightEdge(panel, _currentPage2, 1) * _scaleX2) - (_leftEdge(panel, _currentPage2, 1) * _scaleX2)
        MainPreview.Height = (_bottomEdge(panel, _currentPage2, 1) * _scaleY2) - (_originY(panel, _currentPage2, 1) * _scaleY2)
        PreviewLarge.Location = New System.Drawing.Point(_leftEdge(panel, _currentPage2, 2) * _scaleX2, _originY(panel, _currentPage2, 2) * _scaleY2)
        PreviewLarge.Width = (_rightEdge(panel, _currentPage2, 2) * _scaleX2) - (_leftEdge(panel, _currentPage2, 2) * _scaleX2)
        PreviewLarge.Height = (_bottomEdge(panel, _currentPage2, 2) * _scaleY2) - (_originY(panel, _currentPage2, 2) * _scaleY2)
        ThumbnailThree.Location = New System.Drawing.Point(_leftEdge(panel, _currentPage2, 3) * _scaleX2, _originY(panel, _currentPage2, 3) * _scaleY2)
        ThumbnailThree.Width = (_rightEdge(panel, _currentPage2, 3) * _scaleX2) - (_leftEdge(panel, _currentPage2, 3) * _scaleX2)
        ThumbnailThree.Height = (_bottomEdge(panel, _currentPage2, 3) * _scaleY2) - (_originY(panel, _currentPage2, 3) * _scaleY2)
        ThumbnailTwo.Location = New System.Drawing.Point(_leftEdge(panel, _currentPage2, 4) * _scaleX2, _originY(panel, _currentPage2, 4) * _scaleY2)
        ThumbnailTwo.Width = (_rightEdge(panel, _currentPage2, 4) * _scaleX2) - (_leftEdge(panel, _currentPage2, 4) * _scaleX2)
        ThumbnailTwo.Height = (_bottomEdge(panel, _currentPage2, 4) * _scaleY2) - (_originY(panel, _currentPage2, 4) * _scaleY2)
        ThumbnailOne.Location = New System.Drawing.Point(_leftEdge(panel, _currentPage2, 5) * _scaleX2, _originY(panel, _currentPage2, 5) * _scaleY2)
        ThumbnailOne.Width = (_rightEdge(panel, _currentPage2, 5) * _scaleX2) - (_leftEdge(panel, _currentPage2, 5) * _scaleX2)
        ThumbnailOne.Height = (_bottomEdge(panel, _currentPage2, 5) * _scaleY2) - (_originY(panel, _currentPage2, 5) * _scaleY2)
        ThumbnailEight.Location = New System.Drawing.Point(_leftEdge(panel, _currentPage2, 6) * _scaleX2, _originY(panel, _currentPage2, 6) * _scaleY2)
        ThumbnailEight.Width = (_rightEdge(panel, _currentPage2, 6) * _scaleX2) - (_leftEdge(panel, _currentPage2, 6) * _scaleX2)
        ThumbnailEight.Height = (_bottomEdge(panel, _currentPage2, 6) * _scaleY2) - (_originY(panel, _currentPage2, 6) * _scaleY2)
        ThumbnailSeven.Location = New System.Drawing.Point(_leftEdge(panel, _currentPage2, 7) * _scaleX2, _originY(panel, _currentPage2, 7) * _scaleY2)
        ThumbnailSeven.Width = (_rightEdge(panel, _currentPage2, 7) * _scaleX2) - (_leftEdge(panel, _currentPage2, 7) * _scaleX2)
        ThumbnailSeven.Height = (_bottomEdge(panel, _currentPage2, 7) * _scaleY2) - (_originY(panel, _currentPage2, 7) * _scaleY2)
        ThumbnailSix.Location = New System.Drawing.Point(_leftEdge(panel, _currentPage2, 8) * _scaleX2, _originY(panel, _currentPage2, 8) * _scaleY2)
        ThumbnailSix.Width = (_rightEdge(panel, _currentPage2, 8) * _scaleX2) - (_leftEdge(panel, _currentPage2, 8) * _scaleX2)
        ThumbnailSix.Height = (_bottomEdge(panel, _currentPage2, 8) * _scaleY2) - (_originY(panel, _currentPage2, 8) * _scaleY2)
        ThumbnailFive.Location = New System.Drawing.Point(_leftEdge(panel, _currentPage2, 9) * _scaleX2, _originY(panel, _currentPage2, 9) * _scaleY2)
        ThumbnailFive.Width = (_rightEdge(panel, _currentPage2, 9) * _scaleX2) - (_leftEdge(panel, _currentPage2, 9) * _scaleX2)
        ThumbnailFive.Height = (_bottomEdge(panel, _currentPage2, 9) * _scaleY2) - (_originY(panel, _currentPage2, 9) * _scaleY2)
        ThumbnailFour.Location = New System.Drawing.Point(_leftEdge(panel, _currentPage2, 10) * _scaleX2, _originY(panel, _currentPage2, 10) * _scaleY2)
        ThumbnailFour.Width = (_rightEdge(panel, _currentPage2, 10) * _scaleX2) - (_leftEdge(panel, _currentPage2, 10) * _scaleX2)
        ThumbnailFour.Height = (_bottomEdge(panel, _currentPage2, 10) * _scaleY2) - (_originY(panel, _currentPage2, 10) * _scaleY2)
        ' _frameIndex is a shared field. It is left at 11 once the loop ends.
        _frameIndex = 1

        While _frameIndex <= 10
            ' The width and height cached here are in area units, not pixels.
            _tileWidths(_frameIndex) = _rightEdge(panel, _currentPage2, (_frameIndex)) - _leftEdge(panel, _currentPage2, (_frameIndex))
            _cellHeights3(_frameIndex) = _bottomEdge(panel, _currentPage2, (_frameIndex)) - _originY(panel, _currentPage2, (_frameIndex))
            _frameIndex = _frameIndex + 1
        End While

        ' Only kind 2 starts RefreshTimer2. The timer is not stopped here for other kinds.
        If (_cellKinds(panel, _currentPage2, _selectedSlot) = 2) Then
            RefreshTimer2.Enabled = True
        End If
        ' A locked slot disables only the width and height spinners of the second group. LimitSpin
        ' and CountSpin keep whatever state they had, and are enabled only on the unlocked branch.
        If (_lockedFlags(panel, _currentPage2, _selectedSlot)) = True Then
            TimeoutSpin.Enabled = False
            RetrySpin.Enabled = False
        Else
            LimitSpin.Enabled = True
            CountSpin.Enabled = True
            TimeoutSpin.Enabled = True
            RetrySpin.Enabled = True
        End If
        ' Both spinner groups get the same values, as left, top, width and height in area units.
        ' Kinds other than 1 and 2 leave the spinners unchanged.
        If (_cellKinds(panel, _currentPage2, _selectedSlot) = 2) Or (_cellKinds(panel, _currentPage2, _selectedSlot) = 1) Then
            ' _suppressUpdate is set only while these values are pushed in and cleared right
            ' after. Any code that reads it can therefore tell these assignments from user input.
            _suppressUpdate = True
            PathSpin.Value = _leftEdge(panel, _currentPage2, _selectedSlot)
            ThresholdSpin.Value = _originY(panel, _currentPage2, _selectedSlot)
            SuffixSpin.Value = _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot)
            PrefixSpin.Value = _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot)
            LimitSpin.Value = _leftEdge(panel, _currentPage2, _selectedSlot)
            CountSpin.Value = _originY(panel, _currentPage2, _selectedSlot)
            TimeoutSpin.Value = _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot)
            RetrySpin.Value = _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot)
            _suppressUpdate = False
        End If
    End Function

End Class
