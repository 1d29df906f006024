' Handles mouse input and frame composition for the thumbnail panes of MainForm3. ThumbnailEight,
' ThumbnailSeven, ThumbnailSix, ThumbnailFive and ThumbnailFour are tied to slots 6 through 10.
' Each pane has its own pressed flag. MouseDown sets that flag, MouseMove either picks a hover
' cursor or, while the flag is set, turns the motion into UpdateSpinValues or ApplyDragDelta
' calls, and MouseUp clears the flag. RenderSpriteFrame stamps each kind-2 slot's fill and
' two-digit frame text onto one bitmap. LoadPixelsFromBitmap copies the non-black pixels of a
' bitmap into the selected slot's rectangle in _primaryData and _sourceBitmap.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every mouse move over ThumbnailEight (slot 6, pressed flag _canRedo). While the
    ''' button is up it sets the hover cursor and _cursorZone. While it is held, the cursor stays as
    ''' it was when the press began and decides whether the motion moves the slot or resizes it.
    ''' </summary>
    Private Sub OnPane6MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailEight.MouseMove
        ' Clears the pressed flag of every other pane but leaves _canRedo alone, so only the pane
        ' under the mouse can still be dragging.
        _cursorReset = False
        _dragLockedA = False
        _columnLocked = False
        _isPanning = False
        _canUndo = False
        _borderLocked = False
        _cellLocked = False
        _gridLocked = False
        _boardLocked = False
        ' The cursor is recomputed only while this pane is not pressed; during a drag it keeps the
        ' shape chosen before the press.
        If Not _canRedo Then
            ThumbnailEight.Cursor = Cursors.Default
            ' Only the selected slot shows move or resize cursors. Kind 2 gets Hand and kind 1
            ' gets SizeAll, and any other kind keeps Default.
            If _selectedSlot = 6 Then
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
                    'movd
                    ThumbnailEight.Cursor = Cursors.Hand
                End If
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
                    'scroll
                    ThumbnailEight.Cursor = Cursors.SizeAll
                End If

                ' The edge checks run in sequence and each one overwrites the previous cursor.
                ' Zones are 10 for the left edge, 11 for the top, 12 for the right and 13 for the
                ' bottom. _cursorZone is not reset when the mouse is away from every edge, so it
                ' keeps its last value.
                If e.X < _edgeThreshold Then
                    ThumbnailEight.Cursor = Cursors.VSplit
                    _cursorZone = 10
                End If
                If e.Y < _edgeThreshold Then
                    _cursorZone = 11
                    ThumbnailEight.Cursor = Cursors.HSplit
                End If
                ' The right and bottom edges use _handleMargin, while the left and top use
                ' _edgeThreshold. With Width 100 and _handleMargin 5, only X of 96 or more counts
                ' as the right edge.
                If e.X > ThumbnailEight.Width - _handleMargin Then
                    _cursorZone = 12
                    ThumbnailEight.Cursor = Cursors.VSplit
                End If
                If e.Y > ThumbnailEight.Height - _handleMargin Then
                    _cursorZone = 13
                    ThumbnailEight.Cursor = Cursors.HSplit
                End If


                ' The corner checks come after the edge checks so a corner wins over both of its
                ' edges: 14 is top-left, 15 bottom-right, 16 bottom-left and 17 top-right. For
                ' example, X 2 and Y 2 with a threshold of 4 first sets zone 10, then 11, then 14.
                If e.X < _edgeThreshold Then
                    If e.Y < _edgeThreshold Then
                        ThumbnailEight.Cursor = Cursors.SizeNWSE
                        _cursorZone = 14
                    End If
                End If
                If e.X > ThumbnailEight.Width - _handleMargin Then
                    If e.Y > ThumbnailEight.Height - _handleMargin Then
                        _cursorZone = 15
                        ThumbnailEight.Cursor = Cursors.SizeNWSE
                    End If
                End If
                If e.X < _edgeThreshold Then
                    If e.Y > ThumbnailEight.Height - _handleMargin Then
                        ThumbnailEight.Cursor = Cursors.SizeNESW
                        _cursorZone = 16
                    End If
                End If
                If e.Y < _edgeThreshold Then
                    If e.X > ThumbnailEight.Width - _handleMargin Then
                        _cursorZone = 17
                        ThumbnailEight.Cursor = Cursors.SizeNESW
                    End If
                End If
            End If
        End If

        ' While pressed, a kind-2 slot with the Hand cursor is moved through UpdateSpinValues.
        ' Default or SizeAll does nothing, and any edge or corner cursor resizes the slot through
        ' ApplyDragDelta.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            If _canRedo Then
                If ThumbnailEight.Cursor = Cursors.Hand Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf ThumbnailEight.Cursor = Cursors.Default Or ThumbnailEight.Cursor = Cursors.SizeAll Then

                Else
                    ApplyDragDelta(e.X, e.Y)
                End If
            End If
        End If
        ' While pressed, a kind-1 slot with the SizeAll cursor goes to UpdateSpinValues, Default
        ' does nothing, and edge or corner cursors go to ApplyDragDelta.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            If _canRedo Then
                If ThumbnailEight.Cursor = Cursors.SizeAll Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf ThumbnailEight.Cursor = Cursors.SizeAll Or ThumbnailEight.Cursor = Cursors.Default Then

                Else
                    ApplyDragDelta(e.X, e.Y)
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Runs on MouseUp over ThumbnailEight. Clearing _canRedo ends the drag, so the next move goes
    ''' back to hover cursor selection.
    ''' </summary>
    Private Sub OnPane6MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailEight.MouseUp

        _canRedo = False

    End Sub
    ''' <summary>
    ''' Follows the same steps as the ThumbnailEight handler, for ThumbnailSeven, slot 7 and the
    ''' pressed flag _borderLocked.
    ''' </summary>
    Private Sub OnPane7MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailSeven.MouseMove
        _cursorReset = False
        _dragLockedA = False
        _columnLocked = False
        _isPanning = False
        _canUndo = False
        _canRedo = False
        _cellLocked = False
        _gridLocked = False
        _boardLocked = False
        ' Hover cursor and _cursorZone are recomputed only while ThumbnailSeven is not pressed.
        If Not _borderLocked Then
            ThumbnailSeven.Cursor = Cursors.Default
            If _selectedSlot = 7 Then
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
                    'movd
                    ThumbnailSeven.Cursor = Cursors.Hand
                End If
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
                    'scroll
                    ThumbnailSeven.Cursor = Cursors.SizeAll
                End If

                If e.X < _edgeThreshold Then
                    ThumbnailSeven.Cursor = Cursors.VSplit
                    _cursorZone = 10
                End If
                If e.Y < _edgeThreshold Then
                    _cursorZone = 11
                    ThumbnailSeven.Cursor = Cursors.HSplit
                End If
                If e.X > ThumbnailSeven.Width - _handleMargin Then
                    _cursorZone = 12
                    ThumbnailSeven.Cursor = Cursors.VSplit
                End If
                If e.Y > ThumbnailSeven.Height - _handleMargin Then
                    _cursorZone = 13
                    ThumbnailSeven.Cursor = Cursors.HSplit
                End If


                If e.X < _edgeThreshold Then
                    If e.Y < _edgeThreshold Then
                        ThumbnailSeven.Cursor = Cursors.SizeNWSE
                        _cursorZone = 14
                    End If
                End If
                If e.X > ThumbnailSeven.Width - _handleMargin Then
                    If e.Y > ThumbnailSeven.Height - _handleMargin Then
                        _cursorZone = 15
                        ThumbnailSeven.Cursor = Cursors.SizeNWSE
                    End If
                End If
                If e.X < _edgeThreshold Then
                    If e.Y > ThumbnailSeven.Height - _handleMargin Then
                        ThumbnailSeven.Cursor = Cursors.SizeNESW
                        _cursorZone = 16
                    End If
                End If
                If e.Y < _edgeThreshold Then
                    If e.X > ThumbnailSeven.Width - _handleMargin Then
                        _cursorZone = 17
                        ThumbnailSeven.Cursor = Cursors.SizeNESW
                    End If
                End If
            End If
        End If

        ' While _borderLocked is set, the cursor frozen at the press decides between moving with
        ' UpdateSpinValues and resizing with ApplyDragDelta.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            If _borderLocked Then
                If ThumbnailSeven.Cursor = Cursors.Hand Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf ThumbnailSeven.Cursor = Cursors.Default Or ThumbnailSeven.Cursor = Cursors.SizeAll Then

                Else
                    ApplyDragDelta(e.X, e.Y)
                End If
            End If
        End If
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            If _borderLocked Then
                If ThumbnailSeven.Cursor = Cursors.SizeAll Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf ThumbnailSeven.Cursor = Cursors.SizeAll Or ThumbnailSeven.Cursor = Cursors.Default Then

                Else
                    ApplyDragDelta(e.X, e.Y)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on MouseUp over ThumbnailSeven and ends its drag by clearing _borderLocked.
    ''' </summary>
    Private Sub OnPane7MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailSeven.MouseUp

        _borderLocked = False

    End Sub
    ''' <summary>
    ''' Follows the same steps as the ThumbnailEight handler, for ThumbnailSix, slot 8 and the
    ''' pressed flag _cellLocked.
    ''' </summary>
    Private Sub OnPane8MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailSix.MouseMove
        _cursorReset = False
        _dragLockedA = False
        _columnLocked = False
        _isPanning = False
        _canUndo = False
        _canRedo = False
        _borderLocked = False
        _gridLocked = False
        _boardLocked = False
        ' Hover cursor and _cursorZone are recomputed only while ThumbnailSix is not pressed.
        If Not _cellLocked Then
            ThumbnailSix.Cursor = Cursors.Default
            If _selectedSlot = 8 Then
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
                    'movd
                    ThumbnailSix.Cursor = Cursors.Hand
                End If
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
                    'scroll
                    ThumbnailSix.Cursor = Cursors.SizeAll
                End If

                If e.X < _edgeThreshold Then
                    ThumbnailSix.Cursor = Cursors.VSplit
                    _cursorZone = 10
                End If
                If e.Y < _edgeThreshold Then
                    _cursorZone = 11
                    ThumbnailSix.Cursor = Cursors.HSplit
                End If
                If e.X > ThumbnailSix.Width - _handleMargin Then
                    _cursorZone = 12
                    ThumbnailSix.Cursor = Cursors.VSplit
                End If
                If e.Y > ThumbnailSix.Height - _handleMargin Then
                    _cursorZone = 13
                    ThumbnailSix.Cursor = Cursors.HSplit
                End If


                If e.X < _edgeThreshold Then
                    If e.Y < _edgeThreshold Then
                        ThumbnailSix.Cursor = Cursors.SizeNWSE
                        _cursorZone = 14
                    End If
                End If
                If e.X > ThumbnailSix.Width - _handleMargin Then
                    If e.Y > ThumbnailSix.Height - _handleMargin Then
                        _cursorZone = 15
                        ThumbnailSix.Cursor = Cursors.SizeNWSE
                    End If
                End If
                If e.X < _edgeThreshold Then
                    If e.Y > ThumbnailSix.Height - _handleMargin Then
                        ThumbnailSix.Cursor = Cursors.SizeNESW
                        _cursorZone = 16
                    End If
                End If
                If e.Y < _edgeThreshold Then
                    If e.X > ThumbnailSix.Width - _handleMargin Then
                        _cursorZone = 17
                        ThumbnailSix.Cursor = Cursors.SizeNESW
                    End If
                End If
            End If
        End If

        ' While _cellLocked is set, the frozen cursor decides between UpdateSpinValues and
        ' ApplyDragDelta.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            If _cellLocked Then
                If ThumbnailSix.Cursor = Cursors.Hand Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf ThumbnailSix.Cursor = Cursors.Default Or ThumbnailSix.Cursor = Cursors.SizeAll Then

                Else
                    ApplyDragDelta(e.X, e.Y)
                End If
            End If
        End If
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            If _cellLocked Then
                If ThumbnailSix.Cursor = Cursors.SizeAll Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf ThumbnailSix.Cursor = Cursors.SizeAll Or ThumbnailSix.Cursor = Cursors.Default Then

                Else
                    ApplyDragDelta(e.X, e.Y)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on MouseUp over ThumbnailSix and ends its drag by clearing _cellLocked.
    ''' </summary>
    Private Sub OnPane8MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailSix.MouseUp

        _cellLocked = False

    End Sub
    ''' <summary>
    ''' Follows the same steps as the ThumbnailEight handler, for ThumbnailFive, slot 9 and the
    ''' pressed flag _gridLocked.
    ''' </summary>
    Private Sub OnPane9MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailFive.MouseMove
        _cursorReset = False
        _dragLockedA = False
        _columnLocked = False
        _isPanning = False
        _canUndo = False
        _canRedo = False
        _borderLocked = False
        _cellLocked = False
        _boardLocked = False
        ' Hover cursor and _cursorZone are recomputed only while ThumbnailFive is not pressed.
        If Not _gridLocked Then
            ThumbnailFive.Cursor = Cursors.Default
            If _selectedSlot = 9 Then
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
                    'movd
                    ThumbnailFive.Cursor = Cursors.Hand
                End If
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
                    'scroll
                    ThumbnailFive.Cursor = Cursors.SizeAll
                End If

                If e.X < _edgeThreshold Then
                    ThumbnailFive.Cursor = Cursors.VSplit
                    _cursorZone = 10
                End If
                If e.Y < _edgeThreshold Then
                    _cursorZone = 11
                    ThumbnailFive.Cursor = Cursors.HSplit
                End If
                If e.X > ThumbnailFive.Width - _handleMargin Then
                    _cursorZone = 12
                    ThumbnailFive.Cursor = Cursors.VSplit
                End If
                If e.Y > ThumbnailFive.Height - _handleMargin Then
                    _cursorZone = 13
                    ThumbnailFive.Cursor = Cursors.HSplit
                End If


                If e.X < _edgeThreshold Then
                    If e.Y < _edgeThreshold Then
                        ThumbnailFive.Cursor = Cursors.SizeNWSE
                        _cursorZone = 14
                    End If
                End If
                If e.X > ThumbnailFive.Width - _handleMargin Then
                    If e.Y > ThumbnailFive.Height - _handleMargin Then
                        _cursorZone = 15
                        ThumbnailFive.Cursor = Cursors.SizeNWSE
                    End If
                End If
                If e.X < _edgeThreshold Then
                    If e.Y > ThumbnailFive.Height - _handleMargin Then
                        ThumbnailFive.Cursor = Cursors.SizeNESW
                        _cursorZone = 16
                    End If
                End If
                If e.Y < _edgeThreshold Then
                    If e.X > ThumbnailFive.Width - _handleMargin Then
                        _cursorZone = 17
                        ThumbnailFive.Cursor = Cursors.SizeNESW
                    End If
                End If
            End If
        End If

        ' While _gridLocked is set, the frozen cursor decides between UpdateSpinValues and
        ' ApplyDragDelta.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            If _gridLocked Then
                If ThumbnailFive.Cursor = Cursors.Hand Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf ThumbnailFive.Cursor = Cursors.Default Or ThumbnailFive.Cursor = Cursors.SizeAll Then

                Else
                    ApplyDragDelta(e.X, e.Y)
                End If
            End If
        End If
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            If _gridLocked Then
                If ThumbnailFive.Cursor = Cursors.SizeAll Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf ThumbnailFive.Cursor = Cursors.SizeAll Or ThumbnailFive.Cursor = Cursors.Default Then

                Else
                    ApplyDragDelta(e.X, e.Y)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on MouseUp over ThumbnailFive and ends its drag by clearing _gridLocked.
    ''' </summary>
    Private Sub OnPane9MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailFive.MouseUp

        _gridLocked = False

    End Sub
    ''' <summary>
    ''' Starts a press on ThumbnailFour. It selects slot 10, sets the pane's pressed flag and
    ''' records the start point that the following MouseMove calls work from.
    ''' </summary>
    Private Sub OnPane10MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailFour.MouseDown
        ' Adds the other panes and previews to ContentPanel again before the borders are restyled.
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

        ' Every other pane gets a flat single border and ThumbnailFour gets Fixed3D, which marks
        ' it as the selected pane.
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

        ' _boardLocked must be set here so that ThumbnailFour's MouseMove skips hover handling and
        ' performs drag actions until MouseUp clears it.
        _selectedSlot = 10
        _boardLocked = True
        _dragging = True
        ' The start, last and anchor positions are all stored in grid units by integer division.
        ' With e.X 37 and _scaleX2 4, each becomes 9.
        _dragStartGridX = e.X \ _scaleX2
        _dragStartGridY = e.Y \ _scaleY2
        _lastDragX = e.X \ _scaleX2
        _lastDragY = e.Y \ _scaleY2
        _anchorX(_selectedSlot) = e.X \ _scaleX2
        _anchorY(_selectedSlot) = e.Y \ _scaleY2
        ' LoadCellState receives the raw pixel coordinates, not the grid-unit values computed
        ' above.
        LoadCellState(e.X, e.Y)

    End Sub
    ''' <summary>
    ''' Follows the same steps as the ThumbnailEight handler, for ThumbnailFour, slot 10 and the
    ''' pressed flag _boardLocked. _boardLocked is set by the MouseDown handler above.
    ''' </summary>
    Private Sub OnPane10MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailFour.MouseMove
        _cursorReset = False
        _dragLockedA = False
        _columnLocked = False
        _isPanning = False
        _canUndo = False
        _canRedo = False
        _borderLocked = False
        _cellLocked = False
        _gridLocked = False
        ' Hover cursor and _cursorZone are recomputed only while ThumbnailFour is not pressed.
        If Not _boardLocked Then
            ThumbnailFour.Cursor = Cursors.Default
            If _selectedSlot = 10 Then
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
                    'movd
                    ThumbnailFour.Cursor = Cursors.Hand
                End If
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
                    'scroll
                    ThumbnailFour.Cursor = Cursors.SizeAll
                End If

                If e.X < _edgeThreshold Then
                    ThumbnailFour.Cursor = Cursors.VSplit
                    _cursorZone = 10
                End If
                If e.Y < _edgeThreshold Then
                    _cursorZone = 11
                    ThumbnailFour.Cursor = Cursors.HSplit
                End If
                If e.X > ThumbnailFour.Width - _handleMargin Then
                    _cursorZone = 12
                    ThumbnailFour.Cursor = Cursors.VSplit
                End If
                If e.Y > ThumbnailFour.Height - _handleMargin Then
                    _cursorZone = 13
                    ThumbnailFour.Cursor = Cursors.HSplit
                End If


                If e.X < _edgeThreshold Then
                    If e.Y < _edgeThreshold Then
                        ThumbnailFour.Cursor = Cursors.SizeNWSE
                        _cursorZone = 14
                    End If
                End If
                If e.X > ThumbnailFour.Width - _handleMargin Then
                    If e.Y > ThumbnailFour.Height - _handleMargin Then
                        _cursorZone = 15
                        ThumbnailFour.Cursor = Cursors.SizeNWSE
                    End If
                End If
                If e.X < _edgeThreshold Then
                    If e.Y > ThumbnailFour.Height - _handleMargin Then
                        ThumbnailFour.Cursor = Cursors.SizeNESW
                        _cursorZone = 16
                    End If
                End If
                If e.Y < _edgeThreshold Then
                    If e.X > ThumbnailFour.Width - _handleMargin Then
                        _cursorZone = 17
                        ThumbnailFour.Cursor = Cursors.SizeNESW
                    End If
                End If
            End If
        End If

        ' While _boardLocked is set, the cursor frozen at the press decides between
        ' UpdateSpinValues and ApplyDragDelta.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            If _boardLocked Then
                If ThumbnailFour.Cursor = Cursors.Hand Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf ThumbnailFour.Cursor = Cursors.Default Or ThumbnailFour.Cursor = Cursors.SizeAll Then

                Else
                    ApplyDragDelta(e.X, e.Y)
                End If
            End If
        End If
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            If _boardLocked Then
                If ThumbnailFour.Cursor = Cursors.SizeAll Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf ThumbnailFour.Cursor = Cursors.SizeAll Or ThumbnailFour.Cursor = Cursors.Default Then

                Else
                    ApplyDragDelta(e.X, e.Y)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on MouseUp over ThumbnailFour and ends its drag by clearing _boardLocked.
    ''' </summary>
    Private Sub OnPane10MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailFour.MouseUp

        _boardLocked = False

    End Sub
    Private Sub OnAnimationTimerTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThumbnailSeven.Move
    End Sub

    Private Sub OnPreviewBoxMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub OnPreviewBoxMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub OnPreviewBoxPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Private Sub OnFormShown2(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnFormClosed(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Builds one 24-bit frame for the current panel and page. It overlays the fill mask and
    ''' two-digit number of every kind-2 slot, and pixels not covered by any slot stay as the new
    ''' bitmap left them. frameNumber is only read here.
    ''' </summary>
    Function RenderSpriteFrame(ByRef frameNumber As Byte) As Bitmap
        ' The frame size is the panel's cell size multiplied by the panel's per-axis scale.
        Dim result As Bitmap = New Bitmap(_cellWidths2(panel) * _scaleX(panel), _cellHeights2(panel) * _scaleY(panel), PixelFormat.Format24bppRgb)
        Dim slot As Byte
        ' Slots are drawn in order 1 to 10, so a later slot overwrites an earlier one where they
        ' overlap. _selectedSlot is set to each drawn slot while it is rendered.
        For slot = 1 To 10
            If _cellKinds(panel, _currentPage2, slot) = 2 Then
                _selectedSlot = slot
                ' The fill layer is drawn only when _boolGrid02 is set for the slot.
                If _boolGrid02(panel, _currentPage2, slot) = True Then
                    Dim fillWidth, fillHeight As Short
                    ' The layer bitmap spans the slot's rectangle from _leftEdge to _rightEdge and
                    ' from _originY to _bottomEdge.
                    fillWidth = _rightEdge(panel, _currentPage2, slot) - _leftEdge(panel, _currentPage2, slot)
                    fillHeight = _bottomEdge(panel, _currentPage2, slot) - _originY(panel, _currentPage2, slot)
                    Dim fillBitmap As Bitmap = New Bitmap(fillWidth, fillHeight, PixelFormat.Format24bppRgb)
                    If _captionC(panel, _currentPage2, slot) = "" Then
                        ' When _captionC is empty, the blank layer is replaced by DrawHourHand's
                        ' output. The size passed is the rectangle size minus one, for example
                        ' left 10 and right 30 with scale 4 gives (120 - 40) \ 4 - 1 = 19.
                        fillBitmap = DrawHourHand((_rightEdge(panel, _currentPage2, slot) * _scaleX2 - _leftEdge(panel, _currentPage2, slot) * _scaleX2) \ _scaleX2 - 1, (_bottomEdge(panel, _currentPage2, slot) * _scaleY2 - _originY(panel, _currentPage2, slot) * _scaleY2) \ _scaleY2 - 1, 0, 0, 0, _fillColors(panel, _currentPage2, slot), frameNumber)
                    End If
                    Dim fillPixel As Color
                    ' Walks the slot's rectangle in frame coordinates and reads the layer at the
                    ' same offset from the rectangle's top-left corner.
                    For fillX As Integer = _leftEdge(panel, _currentPage2, slot) To _rightEdge(panel, _currentPage2, slot) - 1
                        For fillY As Integer = _originY(panel, _currentPage2, slot) To _bottomEdge(panel, _currentPage2, slot) - 1
                            fillPixel = fillBitmap.GetPixel((fillX - _leftEdge(panel, _currentPage2, slot)), (fillY - _originY(panel, _currentPage2, slot)))
                            ' Any non-black layer pixel acts as a mask and is painted in the
                            ' slot's fill colour, not in its own colour; black pixels leave the
                            ' frame untouched.
                            If (fillPixel.R > 0) Or (fillPixel.G > 0) Or (fillPixel.B > 0) Then
                                result.SetPixel(fillX, fillY, _fillColors(panel, _currentPage2, slot))
                            End If
                        Next
                    Next
                End If
                ' Splits the frame number into tens and units, which are joined as text below.
                ' Frame 7 gives "07" and frame 42 gives "42", while frame 123 gives tens 12 and so
                ' the text "123".
                Dim tens, units As Byte
                units = frameNumber Mod 10
                tens = frameNumber \ 10
                ' The number layer is drawn only when _boolGrid07 is set, using a layer bitmap the
                ' same size as the slot rectangle.
                If _boolGrid07(panel, _currentPage2, slot) = True Then
                    Dim textWidth As Short
                    Dim textHeight As Short
                    textWidth = _rightEdge(panel, _currentPage2, slot) - _leftEdge(panel, _currentPage2, slot)
                    textHeight = _bottomEdge(panel, _currentPage2, slot) - _originY(panel, _currentPage2, slot)
                    Dim textBitmap As Bitmap = New Bitmap(textWidth, textHeight, PixelFormat.Format24bppRgb)
                    If _captionB(panel, _currentPage2, slot) = "" Then
                        ' Text position comes from _altBaseY plus twice _advanceX plus
                        ' _labelShift, and from _anchorX2 plus _frameOffsets. Both width and
                        ' height are _handLength.
                        textBitmap = Me.RenderTextBitmapBySlot(_altBaseY(_currentPage2, slot) + (_advanceX(panel, _currentPage2, slot) * 2) + _labelShift(panel, _currentPage2, slot), _anchorX2(panel, _currentPage2, slot) + _frameOffsets(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), _handLength(panel, _currentPage2, slot), tens & units, _outlineColors(panel, _currentPage2, slot), _boolGrid03(panel, _currentPage2, slot))
                    End If
                    Dim textPixel As Color
                    For textX As Integer = _leftEdge(panel, _currentPage2, slot) To _rightEdge(panel, _currentPage2, slot) - 1
                        For textY As Integer = _originY(panel, _currentPage2, slot) To _bottomEdge(panel, _currentPage2, slot) - 1
                            textPixel = textBitmap.GetPixel((textX - _leftEdge(panel, _currentPage2, slot)), (textY - _originY(panel, _currentPage2, slot)))
                            ' Non-black text pixels are stamped in the slot's outline colour over
                            ' whatever the fill layer drew.
                            If (textPixel.R > 0) Or (textPixel.G > 0) Or (textPixel.B > 0) Then
                                result.SetPixel(textX, textY, _outlineColors(panel, _currentPage2, slot))
                            End If
                        Next
                    Next
                End If
            End If
        Next
        ' _selectedSlot is left at 1 after rendering, not at the value it had before the call.
        _selectedSlot = 1
        Return result
    End Function
    ''' <summary>
    ''' Copies the non-black pixels of source into the selected slot's rectangle, in both
    ''' _primaryData and _sourceBitmap. source is read from its top-left, one source pixel per
    ''' rectangle pixel, so it is expected to be at least as large as the rectangle.
    ''' </summary>
    Function LoadPixelsFromBitmap(ByRef source As Bitmap) As Boolean
        Dim dstIndex, srcIndex As Integer
        Dim bmpData As BitmapData
        Dim format As PixelFormat = PixelFormat.Format24bppRgb
        Dim rect As Rectangle = New Rectangle(0, 0, source.Width, source.Height)
        bmpData = source.LockBits(rect, ImageLockMode.ReadWrite, format)
        Dim scan As IntPtr = bmpData.Scan0
        ' A 24-bit row holds 3 bytes per pixel padded to a multiple of 4, and that padding equals
        ' Width Mod 4. With Width 5 a row is 15 bytes plus 1 padding byte, so 16 bytes per row.
        Dim byteCount As Integer = source.Width * source.Height * 3 + (source.Width Mod 4) * source.Height
        Dim buffer(byteCount - 1) As Byte
        ' Takes a raw copy of the locked pixels so they can be read by index after UnlockBits.
        Marshal.Copy(scan, buffer, 0, byteCount)
        Marshal.Copy(buffer, 0, scan, byteCount)
        source.UnlockBits(bmpData)
        Dim srcX As Integer = 0
        Dim srcRow As Integer = 0
        ' x runs over byte offsets in steps of 3, so x \ 3 is the pixel column. lastX is the last
        ' byte offset of the rectangle's right edge.
        Dim lastX As Integer = _rightEdge(panel, _currentPage2, _selectedSlot) * 3 - 1
        Dim lastY, y As Integer
        lastY = _bottomEdge(panel, _currentPage2, _selectedSlot) - 1
        For y = _originY(panel, _currentPage2, _selectedSlot) To lastY 'y
            For x As Integer = _leftEdge(panel, _currentPage2, _selectedSlot) * 3 To lastX Step 3 'x
                ' srcX already includes the padding of the rows above, so srcIndex is row times
                ' stride plus column times 3. With Width 5 at row 2, column 0, srcIndex is 2 + 2 *
                ' 15 = 32 = 2 * 16.
                srcIndex = srcX + srcRow * source.Width * 3
                ' Pixels whose three bytes are all zero are skipped, so black acts as transparent
                ' and the destination keeps its old pixel.
                If (buffer(srcIndex + 0) > 0) Or (buffer(srcIndex + 1) > 0) Or (buffer(srcIndex + 2) > 0) Then
                    ' The destination index uses _sourceBitmap.Width * 3 with no row padding, so
                    ' _primaryData is treated as an unpadded buffer.
                    dstIndex = x + y * _sourceBitmap.Width * 3
                    _primaryData(dstIndex + 0) = buffer(srcIndex + 0)
                    _primaryData(dstIndex + 1) = buffer(srcIndex + 1)
                    _primaryData(dstIndex + 2) = buffer(srcIndex + 2)
                    ' Bytes are stored blue, green, red, so they are swapped into red, green, blue
                    ' order for Color.FromArgb.
                    _sourceBitmap.SetPixel(x \ 3, y, Color.FromArgb(buffer(srcIndex + 2), buffer(srcIndex + 1), buffer(srcIndex + 0)))
                End If
                srcX = srcX + 3
            Next
            srcRow = srcRow + 1
            ' Each new source row starts after the padding of all rows read so far, which is Width
            ' Mod 4 bytes per row.
            srcX = (source.Width Mod 4) * srcRow
        Next
    End Function
End Class
