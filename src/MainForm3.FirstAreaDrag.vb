' Lets the user resize the rectangle of the selected slot by dragging the edges of MainPreview,
' then lays out ten picture controls from the stored edge arrays. OnEditorMouseMove first
' normalises the panel, page and slot indices. While _cursorReset is False it picks a cursor and
' records a zone code from where the pointer sits; once _cursorReset is True, it routes each move
' to UpdateSpinValues or ApplyDragDelta according to the current cursor. ApplyResize reads
' _cursorZone to decide which of _leftEdge, _originY, _rightEdge and _bottomEdge change, in stored
' units, measured from _lastDragX and _lastDragY. The new and open handlers refuse to proceed
' while any slot on page 1 of the current panel has a nonzero kind; otherwise they rebuild the
' cell table and switch the visible group boxes.
Partial Public NotInheritable Class MainForm3
    Inherits Form

    ''' <summary>
    ''' Moves the edges of slot _selectedSlot on page _currentPage2 of panel by the pointer delta,
    ''' keeping the rectangle at least 8 units wide and tall. It then repositions all ten controls
    ''' and refreshes the width and height caches. d and e are pointer coordinates that are
    ''' integer-divided by _scaleX2 and _scaleY2, so the horizontal delta is d \ _scaleX2 -
    ''' _lastDragX.
    ''' </summary>
    Function ApplyResize(ByVal d As Int16, ByVal e As Int16)
        Dim g As Boolean = False

        ' Zones 10 to 17 are the edge and corner codes set by OnEditorMouseMove; any other zone
        ' skips the locked check.
        If _cursorZone = 10 Or _cursorZone = 14 Or _cursorZone = 11 Or _cursorZone = 17 Or _cursorZone = 12 Or _cursorZone = 15 Or _cursorZone = 13 Or _
        _cursorZone = 16 Then 'resizing


            ' A locked slot of kind 1 cancels the resize. All lock and pan flags and _cursorReset
            ' are cleared, a message is shown, _isResizing and _isDirty are dropped, and g is set
            ' so the edge updates below are skipped. The final clamping and layout still run.
            If _lockedFlags(panel, _currentPage2, _selectedSlot) = True Then
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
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
                    MessageBox.Show(ChrW(Keys.S) & ChrW(Keys.S) & ChrW(Keys.S) & ChrW(Keys.S), "", _
                                MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)
                    _isResizing = False
                    g = True
                    _isDirty = False
                End If
            End If
        End If


        If g = False Then
            ' Zones 10, 14 and 16 are left, top-left and bottom-left, so all three move the left
            ' edge. Example: d = 250, _scaleX2 = 2 and _lastDragX = 100 give a delta of 125 - 100
            ' = 25. With left 40 and right 200 the gap is 200 - 65 = 135, which is above 8, so
            ' left becomes 65. With right 70 the gap would be 5, so left is pinned at 62.
            If _cursorZone = 10 Or _cursorZone = 14 Or _cursorZone = 16 Then 'side changed
                _boolRowValuesG(_selectedSlot) = False
                If d \ _scaleX2 - _lastDragX > 0 Then
                    If _rightEdge(panel, _currentPage2, _selectedSlot) - (_leftEdge(panel, _currentPage2, _selectedSlot) + (d \ _scaleX2 - _lastDragX)) > 8 Then
                        _leftEdge(panel, _currentPage2, _selectedSlot) += d \ _scaleX2 - _lastDragX
                    Else
                        _leftEdge(panel, _currentPage2, _selectedSlot) = _rightEdge(panel, _currentPage2, _selectedSlot) - 8

                    End If
                End If
                ' Moving left is bounded only by zero: a move that would take the left edge to
                ' zero or below sets it to exactly 0.
                If d \ _scaleX2 - _lastDragX < 0 Then

                    If _leftEdge(panel, _currentPage2, _selectedSlot) + (d \ _scaleX2 - _lastDragX) > 0 Then
                        _leftEdge(panel, _currentPage2, _selectedSlot) += d \ _scaleX2 - _lastDragX
                    Else
                        _leftEdge(panel, _currentPage2, _selectedSlot) = 0
                    End If
                End If
            End If
            ' Zones 11, 14 and 17 are top, top-left and top-right. The top edge keeps the same
            ' 8-unit minimum against _bottomEdge and the same floor of 0 as the left edge.
            If _cursorZone = 11 Or _cursorZone = 14 Or _cursorZone = 17 Then 'side changed
                _boolRowValuesG(_selectedSlot) = False
                If e \ _scaleY2 - _lastDragY > 0 Then
                    If _bottomEdge(panel, _currentPage2, _selectedSlot) - (_originY(panel, _currentPage2, _selectedSlot) + (e \ _scaleY2 - _lastDragY)) > 8 Then
                        _originY(panel, _currentPage2, _selectedSlot) += e \ _scaleY2 - _lastDragY
                    Else
                        _originY(panel, _currentPage2, _selectedSlot) = _bottomEdge(panel, _currentPage2, _selectedSlot) - 8

                    End If
                End If
                If e \ _scaleY2 - _lastDragY < 0 Then

                    If _originY(panel, _currentPage2, _selectedSlot) + (e \ _scaleY2 - _lastDragY) > 0 Then
                        _originY(panel, _currentPage2, _selectedSlot) += e \ _scaleY2 - _lastDragY
                    Else
                        _originY(panel, _currentPage2, _selectedSlot) = 0
                    End If
                End If
            End If

            ' Zones 12, 15 and 17 are right, bottom-right and top-right. The right edge may grow
            ' up to one less than _cellWidths2(panel) * _scaleX(panel); at or past that it snaps
            ' to the full product. For example, 320 * 1 gives a limit of 319 and a snapped value
            ' of 320.
            If _cursorZone = 12 Or _cursorZone = 15 Or _cursorZone = 17 Then ' side changed
                _boolRowValuesG(_selectedSlot) = False

                If d \ _scaleX2 - _lastDragX > 0 Then
                    If _rightEdge(panel, _currentPage2, _selectedSlot) + (d \ _scaleX2 - _lastDragX) < ((_cellWidths2(panel) * _scaleX(panel) - 1)) Then
                        _rightEdge(panel, _currentPage2, _selectedSlot) = _rightEdge(panel, _currentPage2, _selectedSlot) + (d \ _scaleX2 - _lastDragX)
                        ' Advancing _lastDragX here makes the next call measure its delta from the
                        ' pointer position just applied.
                        _lastDragX = d \ _scaleX2
                    Else
                        _rightEdge(panel, _currentPage2, _selectedSlot) = ((_cellWidths2(panel) * _scaleX(panel)))
                    End If
                End If

                If d \ _scaleX2 - _lastDragX < 0 Then

                    ' When the width is already 8 or less, the right edge is pinned to left + 8
                    ' instead of moving.
                    If _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot) > 8 Then
                        _rightEdge(panel, _currentPage2, _selectedSlot) = _rightEdge(panel, _currentPage2, _selectedSlot) + (d \ _scaleX2 - _lastDragX)
                        _lastDragX = d \ _scaleX2
                    Else
                        _rightEdge(panel, _currentPage2, _selectedSlot) = _leftEdge(panel, _currentPage2, _selectedSlot) + 8
                    End If
                End If
            End If

            ' Zones 13, 15 and 16 are bottom, bottom-right and bottom-left. The bottom edge
            ' mirrors the right edge, using _cellHeights2(panel) * _scaleY(panel) as its limit and
            ' _originY + 8 as its minimum.
            If _cursorZone = 13 Or _cursorZone = 15 Or _cursorZone = 16 Then 'side changed
                _boolRowValuesG(_selectedSlot) = False
                If e \ _scaleY2 - _lastDragY > 0 Then
                    If _bottomEdge(panel, _currentPage2, _selectedSlot) + (e \ _scaleY2 - _lastDragY) < ((_cellHeights2(panel) * _scaleY(panel) - 1)) Then
                        _bottomEdge(panel, _currentPage2, _selectedSlot) = _bottomEdge(panel, _currentPage2, _selectedSlot) + (e \ _scaleY2 - _lastDragY)
                        _lastDragY = e \ _scaleY2
                    Else
                        _bottomEdge(panel, _currentPage2, _selectedSlot) = ((_cellHeights2(panel) * _scaleY(panel)))
                    End If
                End If

                If e \ _scaleY2 - _lastDragY < 0 Then

                    If _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot) > 8 Then
                        _bottomEdge(panel, _currentPage2, _selectedSlot) = _bottomEdge(panel, _currentPage2, _selectedSlot) + (e \ _scaleY2 - _lastDragY)
                        _lastDragY = e \ _scaleY2
                    Else
                        _bottomEdge(panel, _currentPage2, _selectedSlot) = _originY(panel, _currentPage2, _selectedSlot) + 8
                    End If
                End If
            End If
        End If



        ' This final floor on the left and top edges applies even when the locked check skipped
        ' the updates.
        If _leftEdge(panel, _currentPage2, _selectedSlot) < 0 Then
            _leftEdge(panel, _currentPage2, _selectedSlot) = 0
        End If


        If _originY(panel, _currentPage2, _selectedSlot) < 0 Then
            _originY(panel, _currentPage2, _selectedSlot) = 0
        End If


        ' Each slot from 1 to 10 maps to a fixed control, slot 1 to MainPreview and slot 10 to
        ' ThumbnailFour, placed at its stored edges times _scaleX2 and _scaleY2. Example: left 65
        ' and right 200 with scale 2 give X 130 and width 270. Every slot is laid out, not only
        ' the selected one.
        MainPreview.Location = New Point((_leftEdge(panel, _currentPage2, 1) * _scaleX2), (_originY(panel, _currentPage2, 1) * _scaleY2))
        MainPreview.Width = (_rightEdge(panel, _currentPage2, 1) * _scaleX2) - (_leftEdge(panel, _currentPage2, 1) * _scaleX2)
        MainPreview.Height = (_bottomEdge(panel, _currentPage2, 1) * _scaleY2) - (_originY(panel, _currentPage2, 1) * _scaleY2)
        PreviewLarge.Location = New Point((_leftEdge(panel, _currentPage2, 2) * _scaleX2), (_originY(panel, _currentPage2, 2) * _scaleY2))
        PreviewLarge.Width = (_rightEdge(panel, _currentPage2, 2) * _scaleX2) - (_leftEdge(panel, _currentPage2, 2) * _scaleX2)
        PreviewLarge.Height = (_bottomEdge(panel, _currentPage2, 2) * _scaleY2) - (_originY(panel, _currentPage2, 2) * _scaleY2)
        ThumbnailThree.Location = New Point((_leftEdge(panel, _currentPage2, 3) * _scaleX2), (_originY(panel, _currentPage2, 3) * _scaleY2))
        ThumbnailThree.Width = (_rightEdge(panel, _currentPage2, 3) * _scaleX2) - (_leftEdge(panel, _currentPage2, 3) * _scaleX2)
        ThumbnailThree.Height = (_bottomEdge(panel, _currentPage2, 3) * _scaleY2) - (_originY(panel, _currentPage2, 3) * _scaleY2)
        ThumbnailTwo.Location = New Point((_leftEdge(panel, _currentPage2, 4) * _scaleX2), (_originY(panel, _currentPage2, 4) * _scaleY2))
        ThumbnailTwo.Width = (_rightEdge(panel, _currentPage2, 4) * _scaleX2) - (_leftEdge(panel, _currentPage2, 4) * _scaleX2)
        ThumbnailTwo.Height = (_bottomEdge(panel, _currentPage2, 4) * _scaleY2) - (_originY(panel, _currentPage2, 4) * _scaleY2)
        ThumbnailOne.Location = New Point((_leftEdge(panel, _currentPage2, 5) * _scaleX2), (_originY(panel, _currentPage2, 5) * _scaleY2))
        ThumbnailOne.Width = (_rightEdge(panel, _currentPage2, 5) * _scaleX2) - (_leftEdge(panel, _currentPage2, 5) * _scaleX2)
        ThumbnailOne.Height = (_bottomEdge(panel, _currentPage2, 5) * _scaleY2) - (_originY(panel, _currentPage2, 5) * _scaleY2)
        ThumbnailEight.Location = New Point((_leftEdge(panel, _currentPage2, 6) * _scaleX2), (_originY(panel, _currentPage2, 6) * _scaleY2))
        ThumbnailEight.Width = (_rightEdge(panel, _currentPage2, 6) * _scaleX2) - (_leftEdge(panel, _currentPage2, 6) * _scaleX2)
        ThumbnailEight.Height = (_bottomEdge(panel, _currentPage2, 6) * _scaleY2) - (_originY(panel, _currentPage2, 6) * _scaleY2)
        ThumbnailSeven.Location = New Point((_leftEdge(panel, _currentPage2, 7) * _scaleX2), (_originY(panel, _currentPage2, 7) * _scaleY2))
        ThumbnailSeven.Width = (_rightEdge(panel, _currentPage2, 7) * _scaleX2) - (_leftEdge(panel, _currentPage2, 7) * _scaleX2)
        ThumbnailSeven.Height = (_bottomEdge(panel, _currentPage2, 7) * _scaleY2) - (_originY(panel, _currentPage2, 7) * _scaleY2)
        ThumbnailSix.Location = New Point((_leftEdge(panel, _currentPage2, 8) * _scaleX2), (_originY(panel, _currentPage2, 8) * _scaleY2))
        ThumbnailSix.Width = (_rightEdge(panel, _currentPage2, 8) * _scaleX2) - (_leftEdge(panel, _currentPage2, 8) * _scaleX2)
        ThumbnailSix.Height = (_bottomEdge(panel, _currentPage2, 8) * _scaleY2) - (_originY(panel, _currentPage2, 8) * _scaleY2)
        ThumbnailFive.Location = New Point((_leftEdge(panel, _currentPage2, 9) * _scaleX2), (_originY(panel, _currentPage2, 9) * _scaleY2))
        ThumbnailFive.Width = (_rightEdge(panel, _currentPage2, 9) * _scaleX2) - (_leftEdge(panel, _currentPage2, 9) * _scaleX2)
        ThumbnailFive.Height = (_bottomEdge(panel, _currentPage2, 9) * _scaleY2) - (_originY(panel, _currentPage2, 9) * _scaleY2)
        ThumbnailFour.Location = New Point((_leftEdge(panel, _currentPage2, 10) * _scaleX2), (_originY(panel, _currentPage2, 10) * _scaleY2))
        ThumbnailFour.Width = (_rightEdge(panel, _currentPage2, 10) * _scaleX2) - (_leftEdge(panel, _currentPage2, 10) * _scaleX2)
        ThumbnailFour.Height = (_bottomEdge(panel, _currentPage2, 10) * _scaleY2) - (_originY(panel, _currentPage2, 10) * _scaleY2)
        ' The loop caches each slot's unscaled width in _tileWidths and its height in
        ' _cellHeights3 for slots 1 to 10. For a kind 2 slot the resize also enables RefreshTimer2
        ' afterwards.
        _frameIndex = 1


        Do
            _tileWidths(_frameIndex) = _rightEdge(panel, _currentPage2, _frameIndex) - _leftEdge(panel, _currentPage2, _frameIndex)
            _cellHeights3(_frameIndex) = _bottomEdge(panel, _currentPage2, _frameIndex) - _originY(panel, _currentPage2, _frameIndex)
            _frameIndex += 1
        Loop Until _frameIndex > 10


        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            RefreshTimer2.Enabled = True
        End If

    End Function
    ''' <summary>
    ''' Runs on every pointer move over MainPreview. On hover it picks a cursor and a zone; during
    ''' an active drag it dispatches by the cursor chosen earlier.
    ''' </summary>
    Private Sub OnEditorMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainPreview.MouseMove

        ' A slot above 10, a page or panel above 50, or any of them at 0 is reset to 1 before the
        ' arrays are indexed.
        If _selectedSlot > 10 Or _selectedSlot = 0 Then
            _selectedSlot = 1
        End If
        If _currentPage2 > 50 Or _currentPage2 = 0 Then
            _currentPage2 = 1
        End If
        If panel > 50 Or panel = 0 Then
            panel = 1
        End If
        ' All lock and pan flags are cleared on every move, before the cursor logic runs.
        _dragLockedA = False
        _columnLocked = False
        _isPanning = False
        _canUndo = False
        _canRedo = False
        _borderLocked = False
        _cellLocked = False
        _gridLocked = False
        _boardLocked = False

        ' While _cursorReset is False the cursor is recomputed on each move, but only for slot 1.
        ' The base cursor is Hand for kind 2 and SizeAll for kind 1.
        If _cursorReset = False Then ' default cursor when disabled
            MainPreview.Cursor = Cursors.Default
            If _selectedSlot = 1 Then

                If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then

                    MainPreview.Cursor = Cursors.Hand

                End If
                If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
                    MainPreview.Cursor = Cursors.SizeAll
                End If

                ' Zones are 10 left, 11 top, 12 right and 13 bottom, then 14 top-left, 15
                ' bottom-right, 16 bottom-left and 17 top-right. Left and top are measured with
                ' _edgeThreshold from the origin; right and bottom with _handleMargin from the far
                ' side, so a width of 300 and a margin of 6 make any X above 294 zone 12. The
                ' corner tests come later and override the edge just set. In the interior,
                ' _cursorZone keeps its previous value.
                If e.X < _edgeThreshold Then
                    MainPreview.Cursor = (Cursors.VSplit)
                    _cursorZone = 10
                End If
                If e.Y < _edgeThreshold Then
                    _cursorZone = 11
                    MainPreview.Cursor = Cursors.HSplit
                End If
                If e.X > MainPreview.Width - _handleMargin Then
                    _cursorZone = 12
                    MainPreview.Cursor = (Cursors.VSplit)
                End If
                If e.Y > MainPreview.Height - _handleMargin Then
                    _cursorZone = 13

                    MainPreview.Cursor = Cursors.HSplit
                End If


                If e.X < _edgeThreshold Then
                    If e.Y < _edgeThreshold Then

                        MainPreview.Cursor = Cursors.SizeNWSE
                        _cursorZone = 14
                    End If

                End If
                If e.X > MainPreview.Width - _handleMargin Then
                    If e.Y > MainPreview.Height - _handleMargin Then
                        _cursorZone = 15
                        MainPreview.Cursor = Cursors.SizeNWSE
                    End If

                End If

                If e.X < _edgeThreshold Then
                    If e.Y > MainPreview.Height - _handleMargin Then
                        MainPreview.Cursor = Cursors.SizeNESW
                        _cursorZone = 16
                    End If

                End If
                If e.Y < _edgeThreshold Then
                    If e.X > MainPreview.Width - _handleMargin Then
                        _cursorZone = 17
                        MainPreview.Cursor = Cursors.SizeNESW
                    End If

                End If


            End If

        End If

        ' During a drag the cursor chosen on hover selects the action. The base cursor calls
        ' UpdateSpinValues, Default or SizeAll does nothing, and any split or size cursor calls
        ' ApplyDragDelta.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then ' Hand cursor
            If _cursorReset = True Then

                If MainPreview.Cursor = Cursors.Hand Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf MainPreview.Cursor = Cursors.Default Or MainPreview.Cursor = Cursors.SizeAll Then
                Else
                    ApplyDragDelta(e.X, e.Y)
                End If

            End If
        End If

        ' This is the same dispatch for kind 1, where SizeAll is the base cursor that calls
        ' UpdateSpinValues.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then ' SIZEALL cursor
            If _cursorReset = True Then
                If MainPreview.Cursor = Cursors.SizeAll Then
                    UpdateSpinValues(e.X, e.Y)
                ElseIf MainPreview.Cursor = Cursors.SizeAll Or MainPreview.Cursor = Cursors.Default Then
                Else
                    ApplyDragDelta(e.X, e.Y)
                End If
            End If

        End If

    End Sub


    Private Sub OnEmptyEvent1(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnEmptyEvent2(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnEmptyEvent3(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnEmptyEvent4(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnEmptyEvent5(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Starts a new project only when page 1 of the current panel has no slot, from 0 to 10, with a
    ''' kind above zero. Otherwise a message is shown and nothing else changes.
    ''' </summary>
    Private Sub OnNewProjectClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim g As Boolean = False
        _frameIndex = 0
        Do
            If _cellKinds(panel, 1, _frameIndex) > 0 Then
                g = True
            End If
            _frameIndex += 1
        Loop Until _frameIndex > 10
        If g = True Then
            MessageBox.Show(ChrW(Keys.S) & ChrW(Keys.S) & ChrW(Keys.S) & ChrW(Keys.S), SettingKeys.bem("ZMM" & ChrW(14)), _
                                MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)
        Else

            ' After PrepareCellTable, the theme text and panel state are set before RefreshLayout.
            ' The effect group box then replaces the preview, transfer and list-page boxes.
            PrepareCellTable()

            ThemeComboBox.Text = ChrW(Keys.S) & ChrW(Keys.S) & ChrW(Keys.S) & ChrW(Keys.S)
            If _colorTones(panel) = 0 Then
                _panelStates(panel) = 2
            End If
            If _colorTones(panel) = 2 Then
                _panelStates(panel) = 4
            End If

            _panelStates(panel) = 1

            RefreshLayout()

            EffectGroupBox.Visible = True
            PreviewGroupBox.Visible = False
            TransferGroupBox.Visible = False
            ListPageGroupBox.Visible = False



        End If
    End Sub
    Private Sub OnToolStripItemClicked2(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

    End Sub
    ''' <summary>
    ''' Uses the same guard as OnNewProjectClick. On success it also enables EffectTimer3 before
    ''' preparing the cell table, and it sets the panel state to 1 without the colour-tone checks.
    ''' </summary>
    Private Sub OnOpenProjectClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim g As Boolean = False
        _frameIndex = 0
        Do
            If _cellKinds(panel, 1, _frameIndex) > 0 Then
                g = True
            End If

            _frameIndex += 1
        Loop Until _frameIndex > 10
        If g = True Then

            MessageBox.Show(ChrW(Keys.S) & ChrW(Keys.S) & ChrW(Keys.S) & ChrW(Keys.S), SettingKeys.bem("ZMM" & ChrW(14)), _
                                MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)
        Else

            EffectTimer3.Enabled = True
            PrepareCellTable()

            ThemeComboBox.Text = ChrW(Keys.S) & ChrW(Keys.S) & ChrW(Keys.S) & ChrW(Keys.S)
            _panelStates(panel) = 1

            RefreshLayout()

            EffectGroupBox.Visible = True
            PreviewGroupBox.Visible = False
            TransferGroupBox.Visible = False
            ListPageGroupBox.Visible = False
        End If


    End Sub


End Class
