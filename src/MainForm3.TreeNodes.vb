' Computes cell rectangles for up to 50 panels, each holding 50 pages of 10 cells, and turns the
' panel, page and cell flags into a three-level ContentTree. PrepareCellTable splits a panel's
' scaled area into a 5-by-2 grid that every page of that panel shares, and ComputeBounds derives a
' per-slot limit from the selected cell's rectangle. BuildNodeIndexes must run before
' BuildTreeNodes, because the tree builder finds each parent node through the position tables it
' fills. The fields panel, _currentPage2, _activePanelAlt and _frameIndex are also used as loop
' counters, so the two tree methods save and restore the first three around their loops.
' UpdateSpinValues turns pointer movement into single-step changes to the selected cell's offsets
' or to the LimitSpin and CountSpin values.
Option Strict Off
Option Explicit On
Partial Public Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the rectangle tables for the current panel and returns Nothing, so callers rely only
    ''' on its side effects. On exit _frameIndex is 11, left there by the final For loop.
    ''' </summary>
    Function PrepareCellTable() As Object
        Dim s As Integer
        Dim g As Integer
        ' In each of the four branches both _scaleX2 and _scaleY2 take _panelStates(panel).
        ' UpdateSpinValues divides by these values, so they must be nonzero before it runs.
        If _colorTones(panel) = 0 Then
            If _cellWidths2(panel) > 8 Then
                _scaleX2 = _panelStates(panel)
                _scaleY2 = _panelStates(panel)
            Else
                _scaleX2 = _panelStates(panel)
                _scaleY2 = _panelStates(panel)
            End If
        Else
            If _cellWidths2(panel) > 8 Then
                _scaleX2 = _panelStates(panel)
                _scaleY2 = _panelStates(panel)
            Else
                _scaleX2 = _panelStates(panel)
                _scaleY2 = _panelStates(panel)
            End If
        End If
        Call RefreshLayout()
        ' Every page gets the same 5-column, 2-row grid: with W = width times _scaleX and H =
        ' height times _scaleY, column k (0-based) spans k*W/5+1 to (k+1)*W/5-1, except that
        ' column 0 starts at 0. For example, W=100 gives 0..19, 21..39, 41..59, 61..79 and 81..99,
        ' with 1-pixel gaps between cells.
        For s = 1 To 50
            _frameIndex = 1
            _leftEdge(panel, s, _frameIndex) = 0
            _originY(panel, s, _frameIndex) = 0
            _rightEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 - 1)
            _bottomEdge(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel) / 2 - 1)

            _frameIndex = 2
            _leftEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 1)
            _originY(panel, s, _frameIndex) = 0
            _rightEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + _cellWidths2(panel) * _scaleX(panel) / 5 - 1)
            _bottomEdge(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel) / 2 - 1)

            _frameIndex = 3
            _leftEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + _cellWidths2(panel) * _scaleX(panel) / 5 + 1)
            _originY(panel, s, _frameIndex) = 0
            _rightEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 2 * _cellWidths2(panel) * _scaleX(panel) / 5 - 1)
            _bottomEdge(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel) / 2 - 1)

            _frameIndex = 4
            _leftEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 2 * _cellWidths2(panel) * _scaleX(panel) / 5 + 1)
            _originY(panel, s, _frameIndex) = 0
            _rightEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 3 * _cellWidths2(panel) * _scaleX(panel) / 5 - 1)
            _bottomEdge(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel) / 2 - 1)

            _frameIndex = 5
            _leftEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 3 * _cellWidths2(panel) * _scaleX(panel) / 5 + 1)
            _originY(panel, s, _frameIndex) = 0
            _rightEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 4 * _cellWidths2(panel) * _scaleX(panel) / 5 - 1)
            _bottomEdge(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel) / 2 - 1)

            ' Frames 6 to 10 form the lower row, from H/2+1 down to H itself. For H=60 the upper
            ' row is 0..29 and the lower row is 31..60, so both rows are 29 high.
            _frameIndex = 6
            _leftEdge(panel, s, _frameIndex) = 0
            _originY(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel) / 2 + 1)
            _rightEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 - 1)
            _bottomEdge(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel))

            _frameIndex = 7
            _leftEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 1)
            _originY(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel) / 2 + 1)
            _rightEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + _cellWidths2(panel) * _scaleX(panel) / 5 - 1)
            _bottomEdge(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel))

            _frameIndex = 8
            _leftEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + _cellWidths2(panel) * _scaleX(panel) / 5 + 1)
            _originY(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel) / 2 + 1)
            _rightEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 2 * _cellWidths2(panel) * _scaleX(panel) / 5 - 1)
            _bottomEdge(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel))

            _frameIndex = 9
            _leftEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 2 * _cellWidths2(panel) * _scaleX(panel) / 5 + 1)
            _originY(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel) / 2 + 1)
            _rightEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 3 * _cellWidths2(panel) * _scaleX(panel) / 5 - 1)
            _bottomEdge(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel))

            _frameIndex = 10
            _leftEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 3 * _cellWidths2(panel) * _scaleX(panel) / 5 + 1)
            _originY(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel) / 2 + 1)
            _rightEdge(panel, s, _frameIndex) = (_cellWidths2(panel) * _scaleX(panel) / 5 + 4 * _cellWidths2(panel) * _scaleX(panel) / 5 - 1)
            _bottomEdge(panel, s, _frameIndex) = (_cellHeights2(panel) * _scaleY(panel))

        Next s

        ' _tileWidths and _cellHeights3 are indexed only by frame, so each page pass overwrites
        ' the previous one and the values of page 50 remain. With the example above, frame 1 is 19
        ' wide and frame 2 is 18 wide.
        For g = 1 To 50
            For _frameIndex = 1 To 10
                _tileWidths(_frameIndex) = (_rightEdge(panel, g, _frameIndex) - _leftEdge(panel, g, _frameIndex))
                _cellHeights3(_frameIndex) = (_bottomEdge(panel, g, _frameIndex) - _originY(panel, g, _frameIndex))
            Next
        Next
    End Function
    ''' <summary>
    ''' Records where each node will sit among its siblings, so that BuildTreeNodes can reach it by
    ''' index. Each entry is the count of present items that come before it.
    ''' </summary>
    Sub BuildNodeIndexes()
        Dim counter As Short
        Dim savedPage As Short
        Dim savedAlt As Short
        Dim savedPanel As Short
        Dim page As Integer

        savedPage = _currentPage2
        savedAlt = _activePanelAlt
        savedPanel = panel
        counter = 0
        ' For example, if only panels 2 and 5 are flagged, _panelNodeIndex(2)=0 and
        ' _panelNodeIndex(5)=1. An unflagged panel such as 3 receives the index of the next
        ' flagged one, here 1. This assumes ContentTree.Nodes holds only the board nodes, added in
        ' this order.
        For panel = 1 To 50
            _panelNodeIndex(panel) = counter

            If _boolRowFlags(panel) = True Then
                counter += 1
            End If

        Next
        counter = 0
        ' The count restarts at 0 for each panel, because page nodes are numbered within their own
        ' board node.
        For panel = 1 To 50
            For _currentPage2 = 1 To 50
                _childNodeIndex(panel, _currentPage2) = counter

                If _cellUsed(panel, _currentPage2) = True Then
                    counter += 1
                End If

            Next
            counter = 0
        Next

        ' The counter starts at 0 here because the previous loop reset it at the end of each
        ' panel. It restarts for every page, and any cell kind above 0 takes a position.
        For panel = 1 To 50
            For page = 1 To 50
                For _frameIndex = 1 To 10
                    _leafNodeIndex(panel, page, _frameIndex) = counter

                    If _cellKinds(panel, page, _frameIndex) > 0 Then
                        counter += 1
                    End If
                Next
                counter = 0
            Next
        Next

        ' Restores the counters that the loops reused, so the caller's current panel and page are
        ' unchanged. _frameIndex is not restored and ends at 11.
        _currentPage2 = savedPage
        _activePanelAlt = savedAlt
        panel = savedPanel

    End Sub
    ''' <summary>
    ''' Adds board nodes for flagged panels, then page nodes for used pages, then kind 1 and kind 2
    ''' leaves. The order matters, because each level looks up its parent through the tables from
    ''' BuildNodeIndexes.
    ''' </summary>
    Sub BuildTreeNodes()
        Dim savedPage As Short
        Dim savedAlt As Short
        Dim savedPanel As Short
        Dim boardNode As System.Windows.Forms.TreeNode
        Dim pageNode As System.Windows.Forms.TreeNode
        Dim imageNode As System.Windows.Forms.TreeNode
        Dim videoNode As System.Windows.Forms.TreeNode

        savedPage = _currentPage2
        savedAlt = _activePanelAlt
        savedPanel = panel

        For panel = 1 To 50
            If _boolRowFlags(panel) Then
                boardNode = New System.Windows.Forms.TreeNode(CStr(panel) & SettingKeys.bem(""), 3, 3)
                boardNode.ContextMenuStrip = ListContextMenu
                ' Node names carry numeric positions: a panel's base is (panel-1)*550, a page
                ' occupies 11 numbers from (page-1)*11, and the page node takes offset 1.
                boardNode.Name = CStr((panel - 1) * 550)
                ContentTree.Nodes.Add(boardNode)
            End If
        Next

        ' This loop does not test _boolRowFlags. It places each used page under the board found
        ' through _panelNodeIndex(panel).
        For panel = 1 To 50
            For _currentPage2 = 1 To 50
                If _cellUsed(panel, _currentPage2) Then
                    pageNode = New System.Windows.Forms.TreeNode(CStr(_currentPage2) & SettingKeys.GetText("B84B934A824B986B914B966B938B97"), 0, 0)
                    pageNode.ContextMenuStrip = TreeContextMenu
                    pageNode.Name = CStr((_currentPage2 - 1) * 11 + (panel - 1) * 550 + 1)
                    ContentTree.Nodes(_panelNodeIndex(panel)).Nodes.Add(pageNode)
                End If
            Next
        Next

        ' _activePanelAlt serves as the slot counter here, which is why it is saved and restored.
        ' Only kinds 1 and 2 produce a leaf, and both use ImageContextMenu.
        For panel = 1 To 50
            For _currentPage2 = 1 To 50
                For _activePanelAlt = 1 To 10
                    If _boolRowFlags(panel) Then
                        If _cellUsed(panel, _currentPage2) Then
                            If _cellKinds(panel, _currentPage2, _activePanelAlt) = 1 Then
                                imageNode = New System.Windows.Forms.TreeNode(SettingKeys.GetText("B373835D375729242A073E1C842A1F8B0A31"), 1, 1)
                                imageNode.ContextMenuStrip = ImageContextMenu
                                ' A leaf's name is slot+1 past the page base. For example, panel
                                ' 2, page 3, slot 4 gives 4+1+22+550=577, and that page's own node
                                ' is 573.
                                imageNode.Name = CStr(_activePanelAlt + 1 + (_currentPage2 - 1) * 11 + (panel - 1) * 550)
                                ContentTree.Nodes(_panelNodeIndex(panel)).Nodes(_childNodeIndex(panel, _currentPage2)).Nodes.Add(imageNode)
                            End If
                            If _cellKinds(panel, _currentPage2, _activePanelAlt) = 2 Then
                                videoNode = New System.Windows.Forms.TreeNode(SettingKeys.GetText("B373835D3757292C8728858931847C"), 2, 2)
                                videoNode.ContextMenuStrip = ImageContextMenu
                                videoNode.Name = CStr(_activePanelAlt + 1 + (_currentPage2 - 1) * 11 + (panel - 1) * 550)
                                ContentTree.Nodes(_panelNodeIndex(panel)).Nodes(_childNodeIndex(panel, _currentPage2)).Nodes.Add(videoNode)
                            End If
                        End If
                    End If
                Next
            Next
        Next

        _currentPage2 = savedPage
        _activePanelAlt = savedAlt
        panel = savedPanel

    End Sub
    ''' <summary>
    ''' Disabling the timer first makes each Enable produce a single Reposition call rather than a
    ''' repeating one.
    ''' </summary>
    Private Sub OnQuClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles StatusTimer.Tick
        StatusTimer.Enabled = False
        Reposition()

    End Sub
    ''' <summary>
    ''' Sets four fixed values for _selectedSlot and then derives _lowerLimit from the selected
    ''' cell's rectangle on the current panel and page. It returns Nothing.
    ''' </summary>
    Function ComputeBounds() As Object
        _cellScaleFactors(_selectedSlot) = -3
        _cellRotationAngles(_selectedSlot) = 0
        _cellOpacityLevels(_selectedSlot) = 10
        _cellSpacingValues(_selectedSlot) = 6
        Dim heightSteps As Integer
        Dim heightSpan As Short
        Dim rowLimit As Integer
        Dim columnLimit As Integer
        Dim widthSteps As Integer
        Dim widthSpan As Short
        ' The spans are Short, so under Option Strict Off the difference is converted implicitly,
        ' and a value outside the Short range raises OverflowException.
        widthSpan = _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot)
        heightSpan = _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot)
        heightSteps = CInt(heightSpan / _scaleY(panel))
        widthSteps = CInt(widthSpan / _scaleX(panel))
        ' Each limit is left at 0 unless its sum of integer quotients exceeds 1. The row sum adds
        ' a third term, heightSpan\5.
        If (widthSpan \ 8 + widthSpan \ 9) > 1 Then
            columnLimit = widthSpan \ 8 + widthSpan \ 9
        End If
        If (heightSpan \ 8 + heightSpan \ 9 + heightSpan \ 5) > 1 Then
            rowLimit = heightSpan \ 8 + heightSpan \ 9 + heightSpan \ 5
        End If
        ' Only when both limits were set does the smaller one go into _lowerLimit and
        ' _lowerLimitCopy; otherwise the old values stay. For example, widthSpan 19 gives 2+2=4
        ' and heightSpan 29 gives 3+3+5=11, so the result is 4.
        If rowLimit >= 1 Then
            If columnLimit >= 1 Then
                If rowLimit > columnLimit Then
                    _lowerLimit(_selectedSlot) = columnLimit
                    _lowerLimitCopy(_selectedSlot) = columnLimit
                Else
                    _lowerLimit(_selectedSlot) = rowLimit
                    _lowerLimitCopy(_selectedSlot) = rowLimit
                End If
            End If
        End If

    End Function

    Private Sub OnFormShown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Acts only on a selected cell of kind 2 or 1, and only while at least one of the ten mode
    ''' flags is set. Pointer coordinates are turned into grid units with integer division by
    ''' _scaleX2 and _scaleY2.
    ''' </summary>
    Function UpdateSpinValues(ByVal pointX As Short, ByVal pointY As Short) As Object
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            If _cursorReset Or _dragLockedA Or _columnLocked Or _isPanning Or _canUndo Or _canRedo Or _borderLocked Or _cellLocked Or _gridLocked Or _boardLocked Then

                ' When any of the four grid flags is set on the cell, the cell is moved. Otherwise
                ' a kind 2 cell is handled the same way as a kind 1 cell.
                If _boolGrid07(panel, _currentPage2, _selectedSlot) Or _boolGrid08(panel, _currentPage2, _selectedSlot) Or _boolGrid09(panel, _currentPage2, _selectedSlot) Or _boolGrid10(panel, _currentPage2, _selectedSlot) Then

                    ' At most one step is taken per axis per call, and the grab point is moved to
                    ' the current grid unit. For example, with _scaleX2=4 and a grab of 10, pointX
                    ' 47 gives 11, so the step count rises by 1 and the grab becomes 11.
                    If (pointX \ _scaleX2) - _grabOffsetX > 0 Then
                        _stepsX(panel, _currentPage2, _selectedSlot) = _stepsX(panel, _currentPage2, _selectedSlot) + 1
                        _baseX(_currentPage2, _selectedSlot) = _stepsX(panel, _currentPage2, _selectedSlot)
                        _grabOffsetX = pointX \ _scaleX2
                    End If

                    If (pointX \ _scaleX2) - _grabOffsetX < 0 Then
                        _stepsX(panel, _currentPage2, _selectedSlot) = _stepsX(panel, _currentPage2, _selectedSlot) - 1
                        _baseX(_currentPage2, _selectedSlot) = _stepsX(panel, _currentPage2, _selectedSlot)
                        _grabOffsetX = pointX \ _scaleX2
                    End If
                    ' The vertical direction is inverted: moving up to a smaller Y raises
                    ' _frameOffsets, and moving down lowers it.
                    If (pointY \ _scaleY2) - _grabOffsetY < 0 Then
                        _frameOffsets(panel, _currentPage2, _selectedSlot) = _frameOffsets(panel, _currentPage2, _selectedSlot) + 1
                        _grabOffsetY = pointY \ _scaleY2
                    End If
                    If (pointY \ _scaleY2) - _grabOffsetY > 0 Then
                        _frameOffsets(panel, _currentPage2, _selectedSlot) = _frameOffsets(panel, _currentPage2, _selectedSlot) - 1
                        _grabOffsetY = pointY \ _scaleY2
                    End If
                    ' Enabling RefreshTimer2 defers the redraw instead of performing it on every
                    ' move.
                    RefreshTimer2.Enabled = True

                Else
                    ' The pointer must be at least 2 grid units past the anchor before the value
                    ' changes. The anchor is not updated here, so every further call steps again
                    ' while the pointer stays beyond it; with anchor 10, a unit of 12 counts and
                    ' 11 does not.
                    If (pointX \ _scaleX2) - _anchorX(_selectedSlot) > 1 And LimitSpin.Value < LimitSpin.Maximum Then
                        LimitSpin.Value += 1
                        RefreshLayout2()
                    End If

                    ' Decreases stop at 0, which is checked against 0 itself rather than against a
                    ' minimum property.
                    If _anchorX(_selectedSlot) - (pointX \ _scaleX2) > 1 Then
                        If LimitSpin.Value > 0 Then
                            LimitSpin.Value -= 1
                            RefreshLayout2()
                        End If
                    End If

                    If (pointY \ _scaleY2) - _anchorY(_selectedSlot) > 1 And CountSpin.Value < CountSpin.Maximum Then
                        CountSpin.Value += 1
                        RefreshLayout2()
                    End If

                    If _anchorY(_selectedSlot) - (pointY \ _scaleY2) > 1 Then
                        If CountSpin.Value > 0 Then
                            CountSpin.Value -= 1
                            RefreshLayout2()
                        End If
                    End If
                End If

            End If
        End If
        ' _cellKinds is read again here, and neither block changes it, so at most one of the two
        ' blocks runs. Kind 1 cells have only the spin adjustment, with no move mode.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            If _cursorReset Or _dragLockedA Or _columnLocked Or _isPanning Or _canUndo Or _canRedo Or _borderLocked Or _cellLocked Or _gridLocked Or _boardLocked Then

                If (pointX \ _scaleX2) - _anchorX(_selectedSlot) > 1 And LimitSpin.Value < LimitSpin.Maximum Then
                    LimitSpin.Value += 1
                    RefreshLayout2()
                End If

                If _anchorX(_selectedSlot) - (pointX \ _scaleX2) > 1 Then
                    If LimitSpin.Value > 0 Then
                        LimitSpin.Value -= 1
                        RefreshLayout2()
                    End If
                End If

                If (pointY \ _scaleY2) - _anchorY(_selectedSlot) > 1 And CountSpin.Value < CountSpin.Maximum Then
                    CountSpin.Value += 1
                    RefreshLayout2()
                End If

                If _anchorY(_selectedSlot) - (pointY \ _scaleY2) > 1 Then
                    If CountSpin.Value > 0 Then
                        CountSpin.Value -= 1
                        RefreshLayout2()
                    End If
                End If
            End If

        End If

    End Function
End Class
