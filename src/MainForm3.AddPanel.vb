' Handles the editor form's save, info, add-panel and preview mouse events, all working on shared
' per-panel arrays indexed by the current panel or by a slot number from 1 to 50. The save action
' picks a tolerance mode and works out a frame total, then hides and re-parents the preview boxes
' before calling SaveFile. The add-panel action asks for a work file the first time, when no slot
' is used yet. It then copies the current panel's values into Settings1, shows SettingsDialog,
' copies the edited values into the first free slot and rebuilds the tree. Settings1 carries the
' values between the form and the dialog, so the copy must happen before ShowDialog and the
' read-back after it.
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown

    ''' <summary>
    ''' The frame total is worked out in steps. It first comes from ComputeMatchCounts and is raised
    ''' to at least _frameCount. If no slot count from 1 to 10 exceeds 2, it is replaced by a
    ''' width-based value with a floor of 20. For example, WidthSpin 10 with _intervalLevel 3 and a
    ''' kind-1 cell on the page gives 10*3*2 = 60. With no kind-1 cell and _frameCount 1, auto-fill
    ''' is chosen and WidthSpin 3 gives 12, which is raised to 20.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles ToolbarButton.Click
        Dim g, i As Boolean
        Dim l As Integer
        Dim z As Boolean
        ' A tolerance above 60 on the current panel selects the high mode; exactly 60 still takes
        ' the low mode.
        If _floatRowValues(panel) > 60 Then
            ApplyHighTolerance()
        Else
            ApplyLowTolerance()
        End If
        ' _frameIndex is a field, so these loops leave it at 11 for any later reader. The counters
        ' are reset and _frameTotal is zeroed before ComputeMatchCounts, so its value after that
        ' call depends on that call alone.
        For _frameIndex = 1 To 10
            _matchCounts(_frameIndex) = 0
            _attemptCounts(_frameIndex) = 1
        Next
        _frameTotal = 0
        ComputeMatchCounts()
        AnimationTimer.Enabled = False
        _currentMark = _frameTotal
        _frameIndex2 = 1
        _currentStep = 1
        If _frameCount > _frameTotal Then
            _frameTotal = _frameCount
        End If
        For l = 1 To 10
            ' This is true when any slot holds more than 2, for example a count of 3 gives 3 - 1 =
            ' 2 > 1. When it is true, the width-based total below is skipped.
            If _countsPerSlot(l) - 1 > 1 Then
                i = True
            End If
        Next
        For _frameIndex = 1 To 10
            ' This looks for a kind-1 cell among the ten cells of the current panel and page.
            If _cellKinds(panel, _currentPage2, _frameIndex) = 1 Then
                g = True
            End If
        Next
        _autoFill = False
        If Not i Then
            If g Then
                _frameTotal = WidthSpin.Value * _intervalLevel * 2
            ElseIf _frameCount > 1 Then
                _frameTotal = WidthSpin.Value * _intervalLevel * 2
            Else
                _autoFill = True
                _frameTotal = WidthSpin.Value * 4
            End If
            ' The floor of 20 applies only on the width-based path, not to the total from
            ' ComputeMatchCounts.
            If _frameTotal < 20 Then
                _frameTotal = 20
            End If
        End If
        _currentMark = _frameTotal
        ' With more than one frame the ten preview boxes are hidden and re-added to ContentPanel
        ' in a fixed order, then SaveFile runs with the progress bar set to 0 out of _frameTotal.
        If _frameTotal > 1 Then
            Me.MainPreview.Visible = False
            Me.PreviewLarge.Visible = False
            Me.ThumbnailThree.Visible = False
            Me.ThumbnailTwo.Visible = False
            Me.ThumbnailOne.Visible = False
            Me.ThumbnailEight.Visible = False
            Me.ThumbnailSeven.Visible = False
            Me.ThumbnailSix.Visible = False
            Me.ThumbnailFive.Visible = False
            Me.ThumbnailFour.Visible = False
            Me.ContentPanel.Controls.Add(Me.PointerPictureBox)
            Me.ContentPanel.Controls.Add(Me.ThumbnailFour)
            Me.ContentPanel.Controls.Add(Me.ThumbnailFive)
            Me.ContentPanel.Controls.Add(Me.ThumbnailSix)
            Me.ContentPanel.Controls.Add(Me.ThumbnailSeven)
            Me.ContentPanel.Controls.Add(Me.ThumbnailEight)
            Me.ContentPanel.Controls.Add(Me.ThumbnailOne)
            Me.ContentPanel.Controls.Add(Me.ThumbnailTwo)
            Me.ContentPanel.Controls.Add(Me.ThumbnailThree)
            Me.ContentPanel.Controls.Add(Me.MainPreview)
            _currentStep = 1
            LoadProgress.Maximum = _frameTotal
            LoadProgress.Visible = True
            LoadProgress.Value = 0
            SaveFile()
        Else
            ' With one frame or fewer, saving happens only if the page has a kind-2 cell. The hide
            ' and re-add block runs once for each such cell, but SaveFile runs once at most.
            For _frameIndex = 1 To 10
                If _cellKinds(panel, _currentPage2, _frameIndex) = 2 Then
                    z = True
                    Me.MainPreview.Visible = False
                    Me.PreviewLarge.Visible = False
                    Me.ThumbnailThree.Visible = False
                    Me.ThumbnailTwo.Visible = False
                    Me.ThumbnailOne.Visible = False
                    Me.ThumbnailEight.Visible = False
                    Me.ThumbnailSeven.Visible = False
                    Me.ThumbnailSix.Visible = False
                    Me.ThumbnailFive.Visible = False
                    Me.ThumbnailFour.Visible = False
                    Me.ContentPanel.Controls.Add(Me.PointerPictureBox)
                    Me.ContentPanel.Controls.Add(Me.ThumbnailFour)
                    Me.ContentPanel.Controls.Add(Me.ThumbnailFive)
                    Me.ContentPanel.Controls.Add(Me.ThumbnailSix)
                    Me.ContentPanel.Controls.Add(Me.ThumbnailSeven)
                    Me.ContentPanel.Controls.Add(Me.ThumbnailEight)
                    Me.ContentPanel.Controls.Add(Me.ThumbnailOne)
                    Me.ContentPanel.Controls.Add(Me.ThumbnailTwo)
                    Me.ContentPanel.Controls.Add(Me.ThumbnailThree)
                    Me.ContentPanel.Controls.Add(Me.MainPreview)
                End If
            Next
            If z Then
                SaveFile()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The info form is shown modally, so this handler does not return until it closes.
    ''' </summary>
    Private Sub InfoButton_Click(ByVal s As System.Object, ByVal e As System.EventArgs) Handles InfoMenuItem.Click
        DialogHost.Forms.InfoForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' No slot in 1 to 50 being in use means this is the first panel, so a work file is asked for
    ''' first. A cancelled dialog, or a one-character name, leaves x False and nothing is added.
    ''' When any slot is already used, the file step is skipped.
    ''' </summary>
    Private Sub AddPanel_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles ActionMenuItem.Click
        Dim x As Boolean
        Dim work1, work2, work3 As String
        Dim used As Byte = 1
        Do While used < 51
            If _boolRowFlags(used) = True Then
                x = True
            End If
            used += 1
        Loop
        If x = False Then

            ExportDialog.Filter = SettingKeys.Decode("")
            ExportDialog.FileName = SettingKeys.Decode("OMX" & ChrW(&H11) & "SZ[L")
            If ExportDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                AnimationTimer.Enabled = False
                Dim i1 As String
                Dim trr As Int16
                i1 = ExportDialog.FileName
                ' The scan moves back from the last character to the separator returned by Decode
                ' and stops at index 1 at the latest. The name is then split into a folder part
                ' that includes the separator, the rest, and the rest without its last five
                ' characters. For example, a 20-character name with the separator at 9 gives work1
                ' = 0..9, work2 = 10..19 and work3 = 10..14.
                trr = i1.Length - 1
                If trr > 0 Then
                    Do While trr > 1 And i1(trr) <> SettingKeys.Decode("c")
                        trr = trr - 1
                    Loop
                    ' The form is reset to panel 1 before the tree is cleared, so the later steps
                    ' work on panel 1's arrays.
                    panel = 1
                    RefreshLayout()
                    Try
                        ' Root nodes are removed until RemoveAt(0) throws on the empty collection;
                        ' that exception is the loop's only exit and is swallowed.
                        Do While True
                            ContentTree.Nodes.RemoveAt(0)
                        Loop
                    Catch ex As Exception

                    End Try

                    For _frameIndex = 0 To trr
                        work1 = work1 + i1(_frameIndex)
                    Next
                    For _frameIndex = trr + 1 To (i1.Length - 1)
                        work2 = work2 + i1(_frameIndex)
                    Next
                    For _frameIndex = trr + 1 To (i1.Length - 6)
                        work3 = work3 + i1(_frameIndex)
                    Next

                    ' The folder, full name and trimmed name are kept in settings and saved at
                    ' once, so they persist even if no slot gets added.
                    WindowsApplication1.Settings1.Default.WorkFolder = work1
                    work = work1
                    WindowsApplication1.Settings1.Default.nameled = work2
                    WindowsApplication1.Settings1.Default.namfold = work3
                    WindowsApplication1.Settings1.Default.Save()

                    x = True
                Else
                    x = False
                End If
            End If
        End If

        If x = True Then
            Dim z As Byte = 1
            ' Only the first unused slot is handled, because both branches leave the loop. If all
            ' 50 slots are used, the loop ends without doing anything.
            While z < 51

                If _boolRowFlags(z) = False Then

                    If z <= 50 Then
                        ' The current panel's values, not those of slot z, are written into
                        ' Settings1 as the dialog's starting values. AllowWrite is copied from
                        ' _allowFlags and then forced to True before saving.
                        WindowsApplication1.Settings1.Default.Width = _cellWidths2(panel)
                        WindowsApplication1.Settings1.Default.Height = _cellHeights2(panel)
                        WindowsApplication1.Settings1.Default.colort = _colorTones(panel)

                        WindowsApplication1.Settings1.Default.FileName = _filePaths(panel)
                        WindowsApplication1.Settings1.Default.speed = _animSpeed(panel)
                        WindowsApplication1.Settings1.Default.CodeCount = _codeValues(panel)
                        WindowsApplication1.Settings1.Default.ShowHints = _boolRowValuesA(panel)
                        WindowsApplication1.Settings1.Default.OpenEnded = _boolRowValuesB(panel)
                        WindowsApplication1.Settings1.Default.datap = _boolRowValuesC(panel)

                        WindowsApplication1.Settings1.Default.BorderX = _borderX(panel)
                        WindowsApplication1.Settings1.Default.BorderY = _borderY(panel)
                        WindowsApplication1.Settings1.Default.backx = _backgroundX(panel)
                        WindowsApplication1.Settings1.Default.backy = _backgroundY(panel)
                        WindowsApplication1.Settings1.Default.AnimationWidth = _animWidths(panel)
                        WindowsApplication1.Settings1.Default.AnimationHeight = _animHeights(panel)
                        WindowsApplication1.Settings1.Default.naheye = _lastSlot(panel)
                        WindowsApplication1.Settings1.Default.InfoText = _iconNames(panel)
                        WindowsApplication1.Settings1.Default.ProgramType = _lastGroup(panel)
                        WindowsApplication1.Settings1.Default.cheed = _checkValues(panel)
                        WindowsApplication1.Settings1.Default.HubModel = _hubNames(panel)
                        WindowsApplication1.Settings1.Default.CARD = _cardNames(panel)
                        WindowsApplication1.Settings1.Default.Tolerance = _floatRowValues(panel)
                        WindowsApplication1.Settings1.Default.AllowWrite = _allowFlags(panel)
                        WindowsApplication1.Settings1.Default.majaz = _majazFlags(panel)
                        WindowsApplication1.Settings1.Default.majox = _scaleX(panel)
                        WindowsApplication1.Settings1.Default.majoy = _scaleY(panel)
                        WindowsApplication1.Settings1.Default.UseSrgb = PanelIsColor(panel)
                        WindowsApplication1.Settings1.Default.AllowWrite = True
                        WindowsApplication1.Settings1.Default.Save()

                        Dim fr As New SettingsDialog()
                        fr.ShowDialog()
                        ' The edited values are kept only if AllowWrite is still True after the
                        ' dialog closes; otherwise slot z stays unused and the tree is left as it
                        ' was.
                        If WindowsApplication1.Settings1.Default.AllowWrite = True Then
                            _cellWidths2(z) = WindowsApplication1.Settings1.Default.Width
                            _cellHeights2(z) = WindowsApplication1.Settings1.Default.Height
                            _colorTones(z) = WindowsApplication1.Settings1.Default.colort
                            _filePaths(z) = WindowsApplication1.Settings1.Default.FileName
                            _animSpeed(z) = WindowsApplication1.Settings1.Default.speed
                            _codeValues(z) = WindowsApplication1.Settings1.Default.CodeCount
                            _boolRowValuesA(z) = WindowsApplication1.Settings1.Default.ShowHints
                            _boolRowValuesB(z) = WindowsApplication1.Settings1.Default.OpenEnded
                            _boolRowValuesC(z) = WindowsApplication1.Settings1.Default.datap
                            _borderX(z) = WindowsApplication1.Settings1.Default.BorderX
                            _borderY(z) = WindowsApplication1.Settings1.Default.BorderY
                            _backgroundX(z) = WindowsApplication1.Settings1.Default.backx
                            _backgroundY(z) = WindowsApplication1.Settings1.Default.backy
                            _animWidths(z) = WindowsApplication1.Settings1.Default.AnimationWidth
                            _animHeights(z) = WindowsApplication1.Settings1.Default.AnimationHeight
                            _lastSlot(z) = WindowsApplication1.Settings1.Default.naheye
                            _iconNames(z) = WindowsApplication1.Settings1.Default.InfoText
                            _lastGroup(z) = WindowsApplication1.Settings1.Default.ProgramType
                            _checkValues(z) = WindowsApplication1.Settings1.Default.cheed
                            _hubNames(z) = WindowsApplication1.Settings1.Default.HubModel
                            _cardNames(z) = WindowsApplication1.Settings1.Default.CARD
                            _floatRowValues(z) = WindowsApplication1.Settings1.Default.Tolerance
                            _allowFlags(z) = WindowsApplication1.Settings1.Default.AllowWrite
                            _majazFlags(z) = WindowsApplication1.Settings1.Default.majaz
                            _scaleX(z) = WindowsApplication1.Settings1.Default.majox
                            _scaleY(z) = WindowsApplication1.Settings1.Default.majoy
                            PanelIsColor(z) = WindowsApplication1.Settings1.Default.UseSrgb
                            ' The node name is the slot's offset in steps of 550; for example z =
                            ' 3 gives "1100". Image index 3 is used for both the normal and the
                            ' selected state.
                            Dim node As New TreeNode(z & SettingKeys.Decode(""), 3, 3)
                            node.ContextMenuStrip = ListContextMenu
                            node.Name = (z - 1) * 550
                            ContentTree.Nodes.Add(node)

                            ' The slot is marked as used here, so the next click's scan for a free
                            ' slot moves past it.
                            _boolRowFlags(z) = True
                            EffectGroupBox.Visible = True
                            PreviewGroupBox.Visible = False
                            BottomPanel.Visible = False
                            TransferGroupBox.Visible = False
                            InfoMenuItem.Enabled = True

                            ' The mode is chosen from the current panel's tolerance, not from that
                            ' of the new slot z.
                            If _floatRowValues(panel) > 60 Then
                                ApplyHighTolerance()
                            Else
                                ApplyLowTolerance()

                            End If
                            ' The tree is emptied again and then rebuilt by BuildNodeIndexes and
                            ' BuildTreeNodes, in that order, so the node added above is not kept
                            ' as it is.
                            Try
                                Do While True
                                    ContentTree.Nodes.RemoveAt(0)
                                Loop
                            Catch ex As Exception

                            End Try

                            BuildNodeIndexes()
                            BuildTreeNodes()

                            SaveCurrentSheet()
                            LoadTileState()
                            RefreshLayout()
                            Try
                                ContentTree.Select()
                                ' The path panel, page, slot is 1-based while Nodes is 0-based,
                                ' hence the "- 1" at each level. Any missing level throws, and the
                                ' selection is then simply skipped.
                                ContentTree.SelectedNode = ContentTree.Nodes(panel - 1).Nodes(_currentPage2 - 1).Nodes(_selectedSlot - 1)
                            Catch ex As Exception

                            End Try
                        End If
                        Exit While

                    Else
                        MessageBox.Show(SettingKeys.Decode(""), SettingKeys.Decode(""), MessageBoxButtons.OK,
                        MessageBoxIcon.Information, _
                        MessageBoxDefaultButton.Button1)

                    End If
                    Exit While

                End If
                z = z + 1
            End While

        End If

    End Sub

    ''' <summary>
    ''' The chosen file is stored only for the current panel; cancelling leaves its path as it was.
    ''' </summary>
    Private Sub BrowseMedia_Click(ByVal s As System.Object, ByVal e As System.EventArgs)
        Try
            FontFileDialog.Filter = SettingKeys.Decode("LHY" & ChrW(&H1F) & "YVSZLC" & ChrW(&H15) & ChrW(&H11) & "LHY")
        Catch ex As ArgumentException
            ' The hidden filter is no filter string here: the dialog then lists every file.
        End Try
        If FontFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            _filePaths(panel) = FontFileDialog.FileName
        End If
    End Sub

    Private Sub ResumeHover(ByVal s As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Animation resumes on hover only while DelayTimer is off, so a pending delay is never cut
        ' short.
        If DelayTimer.Enabled = False Then
            AnimationTimer.Enabled = True

        End If
    End Sub

    Private Sub BottomPanel_MouseMove(ByVal s As System.Object, ByVal u As System.Windows.Forms.MouseEventArgs)
        BottomPanel.Cursor = Cursors.Default
        ' A negative Y means the pointer is above the panel's top edge, and only then is the split
        ' cursor shown.
        If u.Y < 0 Then
            BottomPanel.Cursor = Cursors.HSplit
        End If
    End Sub

    Private Sub ResetCoordinates(ByVal s As System.Object, ByVal e As System.EventArgs)
        ' The status text goes back to the bare "x=" prefix with no value.
        StatusTextLabel.Text = "x="
    End Sub

    Private Sub MainPreview_MouseDoubleClick(ByVal s As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainPreview.MouseDoubleClick

    End Sub

    Private Sub MainPreview_MouseUp(ByVal s As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainPreview.MouseUp
        ' The flag raised on MouseDown is cleared here.
        _cursorReset = False
    End Sub

    Private Sub MainPreview_MouseDown(ByVal sender As Object, ByVal u As System.Windows.Forms.MouseEventArgs) Handles MainPreview.MouseDown
        ' Animation is stopped first so the drag state set below is not changed by a tick.
        ' MainPreview alone gets the 3D border to mark it as the pressed box.
        AnimationTimer.Enabled = False
        Me.ContentPanel.Controls.Add(Me.ThumbnailFour)
        Me.ContentPanel.Controls.Add(Me.ThumbnailFive)
        Me.ContentPanel.Controls.Add(Me.ThumbnailSix)
        Me.ContentPanel.Controls.Add(Me.ThumbnailSeven)
        Me.ContentPanel.Controls.Add(Me.ThumbnailEight)
        Me.ContentPanel.Controls.Add(Me.ThumbnailOne)
        Me.ContentPanel.Controls.Add(Me.ThumbnailTwo)
        Me.ContentPanel.Controls.Add(Me.ThumbnailThree)
        Me.ContentPanel.Controls.Add(Me.PreviewLarge)
        Me.ContentPanel.Controls.Add(Me.PointerPictureBox)

        Me.MainPreview.BorderStyle = BorderStyle.Fixed3D
        Me.PreviewLarge.BorderStyle = BorderStyle.FixedSingle
        Me.ThumbnailThree.BorderStyle = BorderStyle.FixedSingle
        Me.ThumbnailTwo.BorderStyle = BorderStyle.FixedSingle
        Me.ThumbnailOne.BorderStyle = BorderStyle.FixedSingle
        Me.ThumbnailEight.BorderStyle = BorderStyle.FixedSingle
        Me.ThumbnailSeven.BorderStyle = BorderStyle.FixedSingle
        Me.ThumbnailSix.BorderStyle = BorderStyle.FixedSingle
        Me.ThumbnailFive.BorderStyle = BorderStyle.FixedSingle
        Me.ThumbnailFour.BorderStyle = BorderStyle.FixedSingle

        ' Pixel positions become grid cells by integer division; for example u.X = 37 with
        ' _scaleX2 = 8 gives cell 4. A scale of 0 makes "\" throw DivideByZeroException. Slot 1 is
        ' selected, and its anchor and the drag start and last points all begin at the same cell.
        _selectedSlot = 1
        _cursorReset = True
        _dragging = True
        _dragStartGridX = u.X \ _scaleX2
        _dragStartGridY = u.Y \ _scaleY2
        _lastDragX = u.X \ _scaleX2
        _lastDragY = u.Y \ _scaleY2
        _anchorX(_selectedSlot) = u.X \ _scaleX2
        _anchorY(_selectedSlot) = u.Y \ _scaleY2

        ' LoadCellState receives the raw pixel coordinates, not the grid cells worked out above.
        Call LoadCellState(u.X, u.Y)
    End Sub

End Class
