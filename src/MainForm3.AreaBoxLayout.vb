' Lays out ten picture boxes over ContentPanel from edge arrays, lets a mouse press on a box
' select that box's slot, and loads the slot's stored state into group boxes and spin controls. It
' also clears a page's slot data after the user confirms, and turns the size combo box text into
' an animation timer interval. Every array is indexed by panel and _currentPage2, and then by slot
' 1 to 10, so these two fields choose the data that all methods here read and write. The ten boxes
' map in a fixed order to slots: MainPreview 1, PreviewLarge 2, ThumbnailThree 3, ThumbnailTwo 4,
' ThumbnailOne 5, ThumbnailEight 6, ThumbnailSeven 7, ThumbnailSix 8, ThumbnailFive 9 and
' ThumbnailFour 10. The mouse-down handlers set _selectedSlot and the drag fields first and then
' call LoadCellState, which reads _selectedSlot, so that order must hold. Grid values become
' pixels by multiplying by _scaleX2 and _scaleY2, and pixels become grid values through integer
' division by the same factors.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    Private Sub DeleteSelectedPage(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteMenuItem.Click, DeleteToolButton.Click
        Dim hasObjects As Boolean
        ' Walks slots 1 to 10 of the current page, and sets hasObjects when any slot has a kind
        ' greater than zero.
        _frameIndex = 1
        While _frameIndex <= 10
            If _cellKinds(panel, _currentPage2, CInt(_frameIndex)) > 0 Then
                hasObjects = True
            End If
            _frameIndex += 1
        End While
        ' Nothing changes unless the user answers OK; Cancel leaves the page data, the tree and
        ' the boxes as they were.
        If MessageBox.Show(SettingKeys.GetText(""), SettingKeys.GetText(""), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
            ' A page index of 0 skips the array reset, but the selected tree node is still removed
            ' and the boxes are still hidden.
            If _currentPage2 > 0 Then
                _activePanelAlt = 1
                ' Resets all ten slots of the page: kind 0 marks a slot as empty, and every lock
                ' flag is cleared so the size spins are enabled again on the next load.
                While _activePanelAlt <= 10
                    _cellKinds(panel, _currentPage2, _activePanelAlt) = 0
                    _lockedFlags(panel, _currentPage2, _activePanelAlt) = False
                    _activePanelAlt += 1
                End While
                ' Marks the page as unused for this panel, so its whole row is free again.
                _cellUsed(panel, _currentPage2) = False
                ' Steps back to the previous page, but never below page 1; for example, deleting
                ' page 3 leaves _currentPage2 at 2, while deleting page 1 keeps it at 1.
                If _currentPage2 > 1 Then
                    _currentPage2 -= 1
                End If
            End If

            ' Takes the page out of ContentTree; this needs a selected node, because Remove is
            ' called on SelectedNode directly.
            ContentTree.SelectedNode.Remove()
            ' Hides all ten slot boxes, since their positions and sizes still describe the page
            ' that was just cleared.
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
            _activePanelAlt = 1
            _activePanelAlt = 1
            ' Rebuilds the node indexes after the tree has lost a node, so that later lookups into
            ' the tree, such as the one in LoadCellState, line up with the new shape.
            BuildNodeIndexes()
        End If
    End Sub

    Private Sub ApplySpeedFromText(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SizeComboBox.SelectedIndexChanged
        ' Stores the chosen text in slot 1 of the current page; LoadCellState puts it back into
        ' SizeComboBox when a kind 1 slot is loaded.
        _cellLabels(panel, _currentPage2, 1) = SizeComboBox.Text
        ' Each entry in the combo box maps to a timer interval in milliseconds and to a level
        ' number. The checks run one after another, and text that matches none of them leaves both
        ' values as they were.
        If SizeComboBox.Text = SettingKeys.DecodeString(ChrW(&H201C) & "ÚÒýÀðÈãÓÙ") Then
            ' This match gives the shortest interval, 16 ms, with the highest level, 14. The later
            ' matches lengthen the interval step by step up to 180 ms.
            AnimationTimer.Interval = 16
            _intervalLevel = 14
        End If
        If SizeComboBox.Text = SettingKeys.DecodeString("¼µËÛÑÔ÷Åã") Then
            AnimationTimer.Interval = 33
            _intervalLevel = 13
        End If
        If SizeComboBox.Text = SettingKeys.DecodeString("¼õÎãÈÒÇâ") Then
            AnimationTimer.Interval = 50
            _intervalLevel = 12
        End If
        If SizeComboBox.Text = SettingKeys.DecodeString("¸ÅÒçÈÐÎâ") Then
            AnimationTimer.Interval = 66
            _intervalLevel = 11
        End If
        If SizeComboBox.Text = SettingKeys.DecodeString("¾çÈÐÎâ") Then
            AnimationTimer.Interval = 80
            _intervalLevel = 10
        End If
        If SizeComboBox.Text = SettingKeys.DecodeString("»ÎÒàÏéÖöÆÚÙÏÖ²É") Then
            AnimationTimer.Interval = 100
            _intervalLevel = 9
        End If
        If SizeComboBox.Text = SettingKeys.DecodeString("º¯Î¨ÔæÓã»") Then
            AnimationTimer.Interval = 110
            _intervalLevel = 8
        End If
        If SizeComboBox.Text = SettingKeys.DecodeString("½ðÒãôôÕÌÆ× ¾ÑÑöÒ") Then
            AnimationTimer.Interval = 130
            _intervalLevel = 7
        End If
        If SizeComboBox.Text = SettingKeys.DecodeString("ÀÏÑÅÔæÒï") Then
            AnimationTimer.Interval = 150
            _intervalLevel = 6
        End If
        If SizeComboBox.Text = SettingKeys.DecodeString("¾çÈÐÀ§ÆÅ") Then
            AnimationTimer.Interval = 160
            _intervalLevel = 5
        End If
        If SizeComboBox.Text = SettingKeys.DecodeString("¸ðÓÐÖµËÏÆÆ") Then
            ' The longest interval, 180 ms, takes level 1 instead of continuing the step down from
            ' 5.
            AnimationTimer.Interval = 180
            _intervalLevel = 1
        End If
        ' Shows the level, whether it was just set or kept from before; the number is converted to
        ' text for the label.
        IndexLabel.Text = _intervalLevel
    End Sub
    ''' <summary>
    ''' LoadCellState changes SelectedNode, which raises this handler, but the handler does nothing
    ''' with the new selection.
    ''' </summary>
    Private Sub OnPageSelected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ContentTree.AfterSelect
    End Sub
    Private Sub OnEditorIdle(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub OnCanvasMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub
    ''' <summary>
    ''' Places each box from its slot's edges. Left and origin give the corner, right minus left
    ''' gives the width, and bottom minus origin gives the height, each scaled to pixels. For
    ''' example, with left 4, right 12 and _scaleX2 8, the box sits at x 32 and is 64 pixels wide.
    ''' </summary>
    Public Sub LayoutPartBoxes()
        ' Each box reads its own slot number in the fixed order, so reordering these lines would
        ' place boxes from the wrong slot.
        MainPreview.Location = New Point(_leftEdge(panel, _currentPage2, 1) * _scaleX2, _originY(panel, _currentPage2, 1) * _scaleY2)
        ' Both edges are scaled before they are subtracted. With whole-number scales this matches
        ' (right - left) * scale, and if right is less than left the width goes negative.
        MainPreview.Width = (_rightEdge(panel, _currentPage2, 1) * _scaleX2) - (_leftEdge(panel, _currentPage2, 1) * _scaleX2)
        MainPreview.Height = (_bottomEdge(panel, _currentPage2, 1) * _scaleY2) - (_originY(panel, _currentPage2, 1) * _scaleY2)
        PreviewLarge.Location = New Point(_leftEdge(panel, _currentPage2, 2) * _scaleX2, _originY(panel, _currentPage2, 2) * _scaleY2)
        PreviewLarge.Width = (_rightEdge(panel, _currentPage2, 2) * _scaleX2) - (_leftEdge(panel, _currentPage2, 2) * _scaleX2)
        PreviewLarge.Height = (_bottomEdge(panel, _currentPage2, 2) * _scaleY2) - (_originY(panel, _currentPage2, 2) * _scaleY2)
        ThumbnailThree.Location = New Point(_leftEdge(panel, _currentPage2, 3) * _scaleX2, _originY(panel, _currentPage2, 3) * _scaleY2)
        ThumbnailThree.Width = (_rightEdge(panel, _currentPage2, 3) * _scaleX2) - (_leftEdge(panel, _currentPage2, 3) * _scaleX2)
        ThumbnailThree.Height = (_bottomEdge(panel, _currentPage2, 3) * _scaleY2) - (_originY(panel, _currentPage2, 3) * _scaleY2)
        ThumbnailTwo.Location = New Point(_leftEdge(panel, _currentPage2, 4) * _scaleX2, _originY(panel, _currentPage2, 4) * _scaleY2)
        ThumbnailTwo.Width = (_rightEdge(panel, _currentPage2, 4) * _scaleX2) - (_leftEdge(panel, _currentPage2, 4) * _scaleX2)
        ThumbnailTwo.Height = (_bottomEdge(panel, _currentPage2, 4) * _scaleY2) - (_originY(panel, _currentPage2, 4) * _scaleY2)
        ThumbnailOne.Location = New Point(_leftEdge(panel, _currentPage2, 5) * _scaleX2, _originY(panel, _currentPage2, 5) * _scaleY2)
        ThumbnailOne.Width = (_rightEdge(panel, _currentPage2, 5) * _scaleX2) - (_leftEdge(panel, _currentPage2, 5) * _scaleX2)
        ThumbnailOne.Height = (_bottomEdge(panel, _currentPage2, 5) * _scaleY2) - (_originY(panel, _currentPage2, 5) * _scaleY2)
        ThumbnailEight.Location = New Point(_leftEdge(panel, _currentPage2, 6) * _scaleX2, _originY(panel, _currentPage2, 6) * _scaleY2)
        ThumbnailEight.Width = (_rightEdge(panel, _currentPage2, 6) * _scaleX2) - (_leftEdge(panel, _currentPage2, 6) * _scaleX2)
        ThumbnailEight.Height = (_bottomEdge(panel, _currentPage2, 6) * _scaleY2) - (_originY(panel, _currentPage2, 6) * _scaleY2)
        ThumbnailSeven.Location = New Point(_leftEdge(panel, _currentPage2, 7) * _scaleX2, _originY(panel, _currentPage2, 7) * _scaleY2)
        ThumbnailSeven.Width = (_rightEdge(panel, _currentPage2, 7) * _scaleX2) - (_leftEdge(panel, _currentPage2, 7) * _scaleX2)
        ThumbnailSeven.Height = (_bottomEdge(panel, _currentPage2, 7) * _scaleY2) - (_originY(panel, _currentPage2, 7) * _scaleY2)
        ThumbnailSix.Location = New Point(_leftEdge(panel, _currentPage2, 8) * _scaleX2, _originY(panel, _currentPage2, 8) * _scaleY2)
        ThumbnailSix.Width = (_rightEdge(panel, _currentPage2, 8) * _scaleX2) - (_leftEdge(panel, _currentPage2, 8) * _scaleX2)
        ThumbnailSix.Height = (_bottomEdge(panel, _currentPage2, 8) * _scaleY2) - (_originY(panel, _currentPage2, 8) * _scaleY2)
        ThumbnailFive.Location = New Point(_leftEdge(panel, _currentPage2, 9) * _scaleX2, _originY(panel, _currentPage2, 9) * _scaleY2)
        ThumbnailFive.Width = (_rightEdge(panel, _currentPage2, 9) * _scaleX2) - (_leftEdge(panel, _currentPage2, 9) * _scaleX2)
        ThumbnailFive.Height = (_bottomEdge(panel, _currentPage2, 9) * _scaleY2) - (_originY(panel, _currentPage2, 9) * _scaleY2)
        ThumbnailFour.Location = New Point(_leftEdge(panel, _currentPage2, 10) * _scaleX2, _originY(panel, _currentPage2, 10) * _scaleY2)
        ThumbnailFour.Width = (_rightEdge(panel, _currentPage2, 10) * _scaleX2) - (_leftEdge(panel, _currentPage2, 10) * _scaleX2)
        ThumbnailFour.Height = (_bottomEdge(panel, _currentPage2, 10) * _scaleY2) - (_originY(panel, _currentPage2, 10) * _scaleY2)

    End Sub
    ''' <summary>
    ''' Runs the same layout as LayoutPartBoxes, but from RefreshTimer, so the positions are applied
    ''' once after code elsewhere enables the timer.
    ''' </summary>
    Private Sub LayoutPartBoxesAndLock(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshTimer.Tick
        ' Stops the timer first, so the layout runs once for each time the timer is enabled and
        ' does not repeat every tick.
        RefreshTimer.Enabled = False
        MainPreview.Location = New Point(_leftEdge(panel, _currentPage2, 1) * _scaleX2, _originY(panel, _currentPage2, 1) * _scaleY2)
        MainPreview.Width = (_rightEdge(panel, _currentPage2, 1) * _scaleX2) - (_leftEdge(panel, _currentPage2, 1) * _scaleX2)
        MainPreview.Height = (_bottomEdge(panel, _currentPage2, 1) * _scaleY2) - (_originY(panel, _currentPage2, 1) * _scaleY2)
        PreviewLarge.Location = New Point(_leftEdge(panel, _currentPage2, 2) * _scaleX2, _originY(panel, _currentPage2, 2) * _scaleY2)
        PreviewLarge.Width = (_rightEdge(panel, _currentPage2, 2) * _scaleX2) - (_leftEdge(panel, _currentPage2, 2) * _scaleX2)
        PreviewLarge.Height = (_bottomEdge(panel, _currentPage2, 2) * _scaleY2) - (_originY(panel, _currentPage2, 2) * _scaleY2)
        ThumbnailThree.Location = New Point(_leftEdge(panel, _currentPage2, 3) * _scaleX2, _originY(panel, _currentPage2, 3) * _scaleY2)
        ThumbnailThree.Width = (_rightEdge(panel, _currentPage2, 3) * _scaleX2) - (_leftEdge(panel, _currentPage2, 3) * _scaleX2)
        ThumbnailThree.Height = (_bottomEdge(panel, _currentPage2, 3) * _scaleY2) - (_originY(panel, _currentPage2, 3) * _scaleY2)
        ThumbnailTwo.Location = New Point(_leftEdge(panel, _currentPage2, 4) * _scaleX2, _originY(panel, _currentPage2, 4) * _scaleY2)
        ThumbnailTwo.Width = (_rightEdge(panel, _currentPage2, 4) * _scaleX2) - (_leftEdge(panel, _currentPage2, 4) * _scaleX2)
        ThumbnailTwo.Height = (_bottomEdge(panel, _currentPage2, 4) * _scaleY2) - (_originY(panel, _currentPage2, 4) * _scaleY2)
        ThumbnailOne.Location = New Point(_leftEdge(panel, _currentPage2, 5) * _scaleX2, _originY(panel, _currentPage2, 5) * _scaleY2)
        ThumbnailOne.Width = (_rightEdge(panel, _currentPage2, 5) * _scaleX2) - (_leftEdge(panel, _currentPage2, 5) * _scaleX2)
        ThumbnailOne.Height = (_bottomEdge(panel, _currentPage2, 5) * _scaleY2) - (_originY(panel, _currentPage2, 5) * _scaleY2)
        ThumbnailEight.Location = New Point(_leftEdge(panel, _currentPage2, 6) * _scaleX2, _originY(panel, _currentPage2, 6) * _scaleY2)
        ThumbnailEight.Width = (_rightEdge(panel, _currentPage2, 6) * _scaleX2) - (_leftEdge(panel, _currentPage2, 6) * _scaleX2)
        ThumbnailEight.Height = (_bottomEdge(panel, _currentPage2, 6) * _scaleY2) - (_originY(panel, _currentPage2, 6) * _scaleY2)
        ThumbnailSeven.Location = New Point(_leftEdge(panel, _currentPage2, 7) * _scaleX2, _originY(panel, _currentPage2, 7) * _scaleY2)
        ThumbnailSeven.Width = (_rightEdge(panel, _currentPage2, 7) * _scaleX2) - (_leftEdge(panel, _currentPage2, 7) * _scaleX2)
        ThumbnailSeven.Height = (_bottomEdge(panel, _currentPage2, 7) * _scaleY2) - (_originY(panel, _currentPage2, 7) * _scaleY2)
        ThumbnailSix.Location = New Point(_leftEdge(panel, _currentPage2, 8) * _scaleX2, _originY(panel, _currentPage2, 8) * _scaleY2)
        ThumbnailSix.Width = (_rightEdge(panel, _currentPage2, 8) * _scaleX2) - (_leftEdge(panel, _currentPage2, 8) * _scaleX2)
        ThumbnailSix.Height = (_bottomEdge(panel, _currentPage2, 8) * _scaleY2) - (_originY(panel, _currentPage2, 8) * _scaleY2)
        ThumbnailFive.Location = New Point(_leftEdge(panel, _currentPage2, 9) * _scaleX2, _originY(panel, _currentPage2, 9) * _scaleY2)
        ThumbnailFive.Width = (_rightEdge(panel, _currentPage2, 9) * _scaleX2) - (_leftEdge(panel, _currentPage2, 9) * _scaleX2)
        ThumbnailFive.Height = (_bottomEdge(panel, _currentPage2, 9) * _scaleY2) - (_originY(panel, _currentPage2, 9) * _scaleY2)
        ThumbnailFour.Location = New Point(_leftEdge(panel, _currentPage2, 10) * _scaleX2, _originY(panel, _currentPage2, 10) * _scaleY2)
        ThumbnailFour.Width = (_rightEdge(panel, _currentPage2, 10) * _scaleX2) - (_leftEdge(panel, _currentPage2, 10) * _scaleX2)
        ThumbnailFour.Height = (_bottomEdge(panel, _currentPage2, 10) * _scaleY2) - (_originY(panel, _currentPage2, 10) * _scaleY2)

    End Sub
    Private Sub OnCanvasMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    ''' <summary>
    ''' Hands each top-level node of ContentTree to ProcessNode. Child nodes are not visited here,
    ''' and an empty tree does nothing.
    ''' </summary>
    Public Sub ProcessAllNodes(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim nodeIndex As Integer = 0
        If ContentTree.Nodes.Count > 0 Then
            While nodeIndex < ContentTree.Nodes.Count

                ' The index is read again against Nodes.Count on every pass, so the loop follows
                ' the collection's current size.
                ProcessNode(ContentTree.Nodes.Item(nodeIndex))

                nodeIndex += 1
            End While
        Else

        End If
    End Sub

    ''' <summary>
    ''' Receives one top-level node at a time from ProcessAllNodes.
    ''' </summary>
    Public Sub ProcessNode(ByVal node As TreeNode)
    End Sub
    Private Sub DisableAddButton(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AddButton.Enabled = False
    End Sub

    Private Sub OnEditorTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainPreview.Click

    End Sub
    ''' <summary>
    ''' Loads the state of _selectedSlot on the current page into the editor. pointX and pointY are
    ''' raw pixel positions inside the pressed box. The function sets no return value, so callers
    ''' get Nothing.
    ''' </summary>
    Public Function LoadCellState(ByVal pointX As Short, ByVal pointY As Short)

        ' Selecting the matching tree node can fail when the stored indexes point past the tree's
        ' nodes. The exception is swallowed, so the rest of the load still runs.
        Try
            ContentTree.Select()
            ' Follows the path panel node, then page node, then slot node. Slots count from 1
            ' while tree nodes count from 0, so slot 3 is child index 2.
            ContentTree.SelectedNode = (ContentTree.Nodes(_panelNodeIndex(panel)).Nodes(_childNodeIndex(panel, _currentPage2)).Nodes((_selectedSlot - 1)))
        Catch ex As Exception

        End Try

        ' The first call sets the flag, and later calls leave it True.
        If _initialized = False Then
            _initialized = True
        End If
        ' Kind 1 shows the list group box and fills its controls from the slot's stored values,
        ' then refreshes the view and starts AnimationTimer.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then
            ListPageGroupBox.Visible = True
            ListPageGroupBox.Visible = True
            PreviewGroupBox.Visible = False
            TransferGroupBox.Visible = False
            EffectGroupBox.Visible = False
            ' This is always slot 1's label, the value ApplySpeedFromText saves, whichever slot is
            ' selected.
            SizeComboBox.Text = _cellLabels(panel, _currentPage2, 1)
            ' These two arrays have no panel index, so their values are shared by all panels for
            ' the same page and slot.
            AutoSaveCheck.Checked = _qwChecked(_currentPage2, _selectedSlot)
            ZoomTrack.Value = _omValues(_currentPage2, _selectedSlot)

            LoopCheckBox.Checked = _activeFlags(panel, _currentPage2, _selectedSlot)
            VerboseCheck.Checked = _boolGrid01(panel, _currentPage2, _selectedSlot)
            RefreshEditorView()
            ScanSavedFiles()
            AnimationTimer.Enabled = True
        End If

        ' Kind 2 shows the preview group box instead and records where inside the box it was
        ' grabbed. Any other kind leaves the group boxes' visibility as it was.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 2 Then
            PreviewGroupBox.Visible = True
            ListPageGroupBox.Visible = False
            TransferGroupBox.Visible = False
            EffectGroupBox.Visible = False
            RefreshEditorView()

            RefreshTimer2.Enabled = True
            ' The grab offset is in grid units; for example, pointX 37 with _scaleX2 8 gives 37 \
            ' 8 = 4, and the remainder is dropped.
            _grabOffsetX = pointX \ _scaleX2
            _grabOffsetY = pointY \ _scaleY2
            AnimationTimer.Enabled = True
        End If

        ' A locked slot keeps its width and height spins disabled. An unlocked slot enables all
        ' four position and size spins.
        If _lockedFlags(panel, _currentPage2, _selectedSlot) = True Then
            TimeoutSpin.Enabled = False
            RetrySpin.Enabled = False
        Else
            LimitSpin.Enabled = True
            CountSpin.Enabled = True
            TimeoutSpin.Enabled = True
            RetrySpin.Enabled = True

        End If
        'keeping the left and top edges at or above 0 so that it doesn't get messed up with negative numbers
        If _leftEdge(panel, _currentPage2, _selectedSlot) < 0 Then
            _leftEdge(panel, _currentPage2, _selectedSlot) = 0
        End If
        ' Clamping happens before the spins are filled; for example, a stored left edge of -3
        ' becomes 0, so the width spin shows right - 0.
        If _originY(panel, _currentPage2, _selectedSlot) < 0 Then
            _originY(panel, _currentPage2, _selectedSlot) = 0
        End If

        'setting Right or bottom to 8 so that when it hasn't been placed yet it is still drawn a little
        If _rightEdge(panel, _currentPage2, _selectedSlot) <= 0 Then
            _rightEdge(panel, _currentPage2, _selectedSlot) = 8
        End If
        If _bottomEdge(panel, _currentPage2, _selectedSlot) <= 0 Then
            _bottomEdge(panel, _currentPage2, _selectedSlot) = 8
        End If

        ' The flag stays True while the eight spin values are loaded from the stored edges and
        ' goes back to False after them.
        _suppressUpdate = True
        PathSpin.Value = _leftEdge(panel, _currentPage2, _selectedSlot)
        ThresholdSpin.Value = _originY(panel, _currentPage2, _selectedSlot)
        ' Width and height are shown as differences of edges; for example, left 4 and right 12
        ' give 8. Each value must fall inside the spin's Minimum and Maximum, or setting Value
        ' throws.
        SuffixSpin.Value = _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot)
        PrefixSpin.Value = (_bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot))

        ' The second set of spins gets the same left, top, width and height values as the first
        ' set.
        LimitSpin.Value = _leftEdge(panel, _currentPage2, _selectedSlot)
        CountSpin.Value = _originY(panel, _currentPage2, _selectedSlot)
        TimeoutSpin.Value = _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot)
        RetrySpin.Value = _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot)
        _suppressUpdate = False
    End Function

    Private Sub OnCanvasIdle(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreviewLarge.Click

    End Sub
    Private Sub OnCanvasMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PreviewLarge.MouseDoubleClick

    End Sub
    ''' <summary>
    ''' Handles a press on slot 2's box. It re-adds every other box and the pointer box to
    ''' ContentPanel, gives the pressed box a 3D border as the selection mark, and starts a drag.
    ''' </summary>
    Private Sub OnPart2MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PreviewLarge.MouseDown

        ' The pressed box itself is left out of this list; only the nine other boxes and
        ' PointerPictureBox are re-added to the panel's child controls.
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
        ' All other boxes go back to a single-line border, so only one box shows the 3D border at
        ' a time.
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
        ' The slot must be set before LoadCellState runs, because that function reads
        ' _selectedSlot for every lookup.
        _selectedSlot = 2
        _dragLockedA = True
        _dragging = True

        ' Mouse coordinates are relative to the pressed box, not to the panel. Integer division
        ' turns them into grid units; for example, e.X 50 with _scaleX2 8 gives 6.
        _dragStartGridX = e.X \ _scaleX2
        _dragStartGridY = e.Y \ _scaleY2
        _lastDragX = e.X \ _scaleX2
        _lastDragY = e.Y \ _scaleY2
        ' The anchor is kept per slot, so each box remembers its own grab point.
        _anchorX(_selectedSlot) = e.X \ _scaleX2
        _anchorY(_selectedSlot) = e.Y \ _scaleY2

        ' Passes raw pixels rather than grid values, because LoadCellState divides by the scale
        ' itself.
        LoadCellState(e.X, e.Y)
    End Sub
    Private Sub OnPartIdle(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThumbnailThree.Click

    End Sub
    ''' <summary>
    ''' Follows the same steps as the slot 2 handler, but for slot 3: the pressed box is left out of
    ''' the re-add list, gets the 3D border, and sets _columnLocked instead of _dragLockedA.
    ''' </summary>
    Private Sub OnPart3MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailThree.MouseDown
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
        ' Slot 3 matches ThumbnailThree's position in the fixed order that LayoutPartBoxes uses.
        _selectedSlot = 3
        _columnLocked = True
        _dragging = True

        _dragStartGridX = e.X \ _scaleX2
        _dragStartGridY = e.Y \ _scaleY2
        _lastDragX = e.X \ _scaleX2
        _lastDragY = e.Y \ _scaleY2
        _anchorX(_selectedSlot) = e.X \ _scaleX2
        _anchorY(_selectedSlot) = e.Y \ _scaleY2

        LoadCellState(e.X, e.Y)
    End Sub

    Private Sub OnPartIdleTwo(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThumbnailTwo.Click

    End Sub

    ''' <summary>
    ''' Follows the same steps for slot 4 with ThumbnailTwo, setting _isPanning as its mode flag.
    ''' </summary>
    Private Sub OnPart4MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ThumbnailTwo.MouseDown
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
        _isPanning = True
        _dragging = True

        _dragStartGridX = e.X \ _scaleX2
        _dragStartGridY = e.Y \ _scaleY2
        _lastDragX = e.X \ _scaleX2
        _lastDragY = e.Y \ _scaleY2
        _anchorX(_selectedSlot) = e.X \ _scaleX2
        _anchorY(_selectedSlot) = e.Y \ _scaleY2

        ' The selection border, the slot, the drag start and the anchor are all set by this point,
        ' so LoadCellState sees a complete selection.
        LoadCellState(e.X, e.Y)
    End Sub
    Private Sub OnPartIdleThree(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThumbnailOne.Click

    End Sub
End Class
