' Packs up to 64 rows by 256 columns of 3-byte pixel samples into bytes on _outputStream, and
' manages the page nodes of ContentTree. BuildDitheredOutput works in stages: it gathers samples
' into eight 8-row band arrays, maps them through _lookupTable, and packs them into bytes. It
' packs either eleven bit planes or one thresholded plane, right-aligns each 2048-entry quarter by
' image width in _outputBuffer, then writes the result out. AddPageNodes picks the first free
' frame of the current panel, adds a node for it and sets _frameIndex. RefreshTreeSelection then
' rebuilds the tree and reselects the node for that frame, so the two share _frameIndex, panel and
' _cellUsed.
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reads from _primaryData (and optionally _secondaryData), then writes 8192 bytes, or 11 times
    ''' 8192 bytes, to _outputStream and sets _isComplete afterwards.
    ''' </summary>
    Public Function BuildDitheredOutput()
        ' Only the reference is taken, and its Size drives every width and height check below.
        _outputBitmap = _sourceBitmap
        ' Each lineN holds band N, which is image rows 8N to 8N+7. The loops fill indices 0 to
        ' 8191, so index 8192 stays 0.
        Dim line0(8192) As Int16
        Dim line1(8192) As Int16
        Dim line2(8192) As Int16
        Dim line3(8192) As Int16
        Dim line4(8192) As Int16
        Dim line5(8192) As Int16
        Dim line6(8192) As Int16
        Dim line7(8192) As Int16
        ' Assumes 3 bytes per pixel and no row padding, so row r starts at byte r * rowStride.
        Dim rowStride As Integer = _outputBitmap.Size.Width * 3
        ' _sampleIndex is the running write position shared by every nested loop, so it must start
        ' at 0 here.
        ColumnOffset = 0 : _blockRow = 0 : _sampleIndex = 0 : Dim sampleOffset As Integer
        ' The sample count is 2 (_blockRow) × 2 (pass) × 64 column groups × 4 rows × 4 columns × 2
        ' samples = 8192, exactly filling 0 to 8191. _blockRow 0 covers the even rows in each band
        ' and 1 covers the odd rows.
        For _blockRow = 0 To 1
            For pass As Integer = 0 To 1
                For _blockColumn = 0 To 255 Step 4
                    For _blockRow2 = 0 To 7 Step 2
                        ' Row r = _blockRow + _blockRow2 (0 to 7) is read as row 7 - r of each
                        ' band. For example, _blockRow = 1 and _blockRow2 = 4 give r = 5, so
                        ' rowOffset0 = 2 * rowStride and rowOffset3 = 26 * rowStride.
                        Dim rowOffset0 As Integer = (7 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset1 As Integer = (15 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset2 As Integer = (23 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset3 As Integer = (31 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset4 As Integer = (39 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset5 As Integer = (47 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset6 As Integer = (55 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset7 As Integer = (63 - (_blockRow + _blockRow2)) * rowStride
                        For ColumnOffset = 0 To 3
                            ' Byte offset of the pixel within its row. For example, _blockColumn =
                            ' 8 and ColumnOffset = 3 give (11) * 3 = 33.
                            sampleOffset = (_blockColumn + ColumnOffset) * 3
                            ' Pass 0 stores byte 0 and then byte 2 of each pixel. Bands below the
                            ' image height are skipped and keep 0; with height 20, only line0 to
                            ' line2 get primary data.
                            If pass = 0 Then : line0(_sampleIndex) = _primaryData(sampleOffset + rowOffset0 + 0) : If _outputBitmap.Size.Height > 8 Then : line1(_sampleIndex) = _primaryData(sampleOffset + rowOffset1 + 0)
                                End If : If _outputBitmap.Size.Height > 16 Then : line2(_sampleIndex) = _primaryData(sampleOffset + rowOffset2 + 0)
                                End If : If _outputBitmap.Size.Height > 24 Then : line3(_sampleIndex) = _primaryData(sampleOffset + rowOffset3 + 0)
                                End If
                                If _useAlternateSource = False Then : If _outputBitmap.Size.Height > 32 Then : line4(_sampleIndex) = _primaryData(sampleOffset + rowOffset4 + 0)
                                    End If
                                    If _outputBitmap.Size.Height > 40 Then : line5(_sampleIndex) = _primaryData(sampleOffset + rowOffset5 + 0)
                                    End If
                                    If _outputBitmap.Size.Height > 48 Then : line6(_sampleIndex) = _primaryData(sampleOffset + rowOffset6 + 0)
                                    End If
                                    If _outputBitmap.Size.Height > 56 Then : line7(_sampleIndex) = _primaryData(sampleOffset + rowOffset7 + 0)
                                    End If
                                Else
                                    line4(_sampleIndex) = _secondaryData(sampleOffset + rowOffset0 + 0)
                                    If _outputBitmap.Size.Height > 8 Then : line5(_sampleIndex) = _secondaryData(sampleOffset + rowOffset1 + 0)
                                    End If
                                    If _outputBitmap.Size.Height > 16 Then : line6(_sampleIndex) = _secondaryData(sampleOffset + rowOffset2 + 0)
                                    End If
                                    If _outputBitmap.Size.Height > 24 Then : line7(_sampleIndex) = _secondaryData(sampleOffset + rowOffset3 + 0)
                                    End If
                                End If
                                ' Each pixel takes two consecutive entries per pass, so every
                                ' lineN array advances together.
                                _sampleIndex = _sampleIndex + 1
                                line0(_sampleIndex) = _primaryData(sampleOffset + rowOffset0 + 2)
                                If _outputBitmap.Size.Height > 8 Then : line1(_sampleIndex) = _primaryData(sampleOffset + rowOffset1 + 2)
                                End If
                                If _outputBitmap.Size.Height > 16 Then : line2(_sampleIndex) = _primaryData(sampleOffset + rowOffset2 + 2)
                                End If
                                If _outputBitmap.Size.Height > 24 Then : line3(_sampleIndex) = _primaryData(sampleOffset + rowOffset3 + 2)
                                End If
                                If _useAlternateSource = False Then : If _outputBitmap.Size.Height > 32 Then : line4(_sampleIndex) = _primaryData(sampleOffset + rowOffset4 + 2)
                                    End If
                                    If _outputBitmap.Size.Height > 40 Then : line5(_sampleIndex) = _primaryData(sampleOffset + rowOffset5 + 2)
                                    End If
                                    If _outputBitmap.Size.Height > 48 Then : line6(_sampleIndex) = _primaryData(sampleOffset + rowOffset6 + 2)
                                    End If
                                    If _outputBitmap.Size.Height > 56 Then : line7(_sampleIndex) = _primaryData(sampleOffset + rowOffset7 + 2)
                                    End If
                                Else
                                    line4(_sampleIndex) = _secondaryData(sampleOffset + rowOffset0 + 2)
                                    If _outputBitmap.Size.Height > 8 Then : line5(_sampleIndex) = _secondaryData(sampleOffset + rowOffset1 + 2)
                                    End If
                                    If _outputBitmap.Size.Height > 16 Then : line6(_sampleIndex) = _secondaryData(sampleOffset + rowOffset2 + 2)
                                    End If
                                    If _outputBitmap.Size.Height > 24 Then : line7(_sampleIndex) = _secondaryData(sampleOffset + rowOffset3 + 2)
                                    End If
                                End If
                                _sampleIndex = _sampleIndex + 1
                            Else
                                ' Pass 1 stores byte 2 and then byte 1 of each pixel, in the same
                                ' entry layout as pass 0.
                                line0(_sampleIndex) = _primaryData(sampleOffset + rowOffset0 + 2)
                                If _outputBitmap.Size.Height > 8 Then : line1(_sampleIndex) = _primaryData(sampleOffset + rowOffset1 + 2)
                                End If
                                If _outputBitmap.Size.Height > 16 Then : line2(_sampleIndex) = _primaryData(sampleOffset + rowOffset2 + 2)
                                End If
                                If _outputBitmap.Size.Height > 24 Then : line3(_sampleIndex) = _primaryData(sampleOffset + rowOffset3 + 2)
                                End If
                                If _useAlternateSource = False Then : If _outputBitmap.Size.Height > 32 Then : line4(_sampleIndex) = _primaryData(sampleOffset + rowOffset4 + 2)
                                    End If
                                    If _outputBitmap.Size.Height > 40 Then : line5(_sampleIndex) = _primaryData(sampleOffset + rowOffset5 + 2)
                                    End If
                                    If _outputBitmap.Size.Height > 48 Then : line6(_sampleIndex) = _primaryData(sampleOffset + rowOffset6 + 2)
                                    End If
                                    If _outputBitmap.Size.Height > 56 Then : line7(_sampleIndex) = _primaryData(sampleOffset + rowOffset7 + 2)
                                    End If
                                Else
                                    line4(_sampleIndex) = _secondaryData(sampleOffset + rowOffset0 + 2)
                                    If _outputBitmap.Size.Height > 8 Then : line5(_sampleIndex) = _secondaryData(sampleOffset + rowOffset1 + 2)
                                    End If
                                    If _outputBitmap.Size.Height > 16 Then : line6(_sampleIndex) = _secondaryData(sampleOffset + rowOffset2 + 2)
                                    End If
                                    If _outputBitmap.Size.Height > 24 Then : line7(_sampleIndex) = _secondaryData(sampleOffset + rowOffset3 + 2)
                                    End If
                                End If
                                _sampleIndex = _sampleIndex + 1
                                line0(_sampleIndex) = _primaryData(sampleOffset + rowOffset0 + 1)
                                If _outputBitmap.Size.Height > 8 Then : line1(_sampleIndex) = _primaryData(sampleOffset + rowOffset1 + 1)
                                End If
                                If _outputBitmap.Size.Height > 16 Then : line2(_sampleIndex) = _primaryData(sampleOffset + rowOffset2 + 1)
                                End If
                                If _outputBitmap.Size.Height > 24 Then : line3(_sampleIndex) = _primaryData(sampleOffset + rowOffset3 + 1)
                                End If
                                If _useAlternateSource = False Then : If _outputBitmap.Size.Height > 32 Then : line4(_sampleIndex) = _primaryData(sampleOffset + rowOffset4 + 1)
                                    End If
                                    If _outputBitmap.Size.Height > 40 Then : line5(_sampleIndex) = _primaryData(sampleOffset + rowOffset5 + 1)
                                    End If
                                    If _outputBitmap.Size.Height > 48 Then : line6(_sampleIndex) = _primaryData(sampleOffset + rowOffset6 + 1)
                                    End If
                                    If _outputBitmap.Size.Height > 56 Then : line7(_sampleIndex) = _primaryData(sampleOffset + rowOffset7 + 1)
                                    End If
                                Else
                                    line4(_sampleIndex) = _secondaryData(sampleOffset + rowOffset0 + 1)
                                    If _outputBitmap.Size.Height > 8 Then : line5(_sampleIndex) = _secondaryData(sampleOffset + rowOffset1 + 1)
                                    End If
                                    If _outputBitmap.Size.Height > 16 Then : line6(_sampleIndex) = _secondaryData(sampleOffset + rowOffset2 + 1)
                                    End If
                                    If _outputBitmap.Size.Height > 24 Then : line7(_sampleIndex) = _secondaryData(sampleOffset + rowOffset3 + 1)
                                    End If
                                End If
                                _sampleIndex = _sampleIndex + 1
                            End If
                        Next ColumnOffset
                    Next _blockRow2
                Next _blockColumn
            Next pass
        Next _blockRow
        ' _blockRow is reused here as a plain counter over all 8192 entries.
        _blockRow = 0
        Dim bitMask As Int32
        Do While _blockRow < 8192
            ' Each Int16 sample is used as an index into _lookupTable and replaced by the value
            ' found there.
            line0(_blockRow) = _lookupTable(line0(_blockRow))
            line1(_blockRow) = _lookupTable(line1(_blockRow))
            line2(_blockRow) = _lookupTable(line2(_blockRow))
            line3(_blockRow) = _lookupTable(line3(_blockRow))
            line4(_blockRow) = _lookupTable(line4(_blockRow))
            line5(_blockRow) = _lookupTable(line5(_blockRow))
            line6(_blockRow) = _lookupTable(line6(_blockRow))
            line7(_blockRow) = _lookupTable(line7(_blockRow))
            _blockRow = _blockRow + 1
        Loop
        ' Columns 0 to 11 of _bitPlanes are cleared because the packing below only adds to them.
        ' Without this, values from an earlier call would accumulate.
        ColumnOffset = 0
        Do While ColumnOffset < 12
            _blockRow2 = 0
            Do While _blockRow2 < 8192
                _bitPlanes(_blockRow2, ColumnOffset) = 0
                _blockRow2 = _blockRow2 + 1
            Loop
            ColumnOffset = ColumnOffset + 1
        Loop
        bitMask = 0 : Dim planeIndex As Int32 = 0
        ' Checked means eleven bit planes are written; unchecked means one plane of thresholded
        ' samples.
        If Me.BackupCheck.Checked = True Then
            _blockRow2 = 0
            Do While _blockRow2 < 8192
                planeIndex = 0
                ' Planes 0 to 10 are built for each entry, so only bits 0 to 10 of the looked-up
                ' values reach the output.
                Do While planeIndex < 11
                    ' The If chain sets bitMask to 2 to the power planeIndex, for example plane 3
                    ' gives 8.
                    bitMask = 0
                    If planeIndex = 0 Then
                        bitMask = 1
                    End If
                    If planeIndex = 1 Then
                        bitMask = 2
                    End If
                    If planeIndex = 2 Then
                        bitMask = 4
                    End If
                    If planeIndex = 3 Then
                        bitMask = 8
                    End If
                    If planeIndex = 4 Then
                        bitMask = 16
                    End If
                    If planeIndex = 5 Then
                        bitMask = 32
                    End If
                    If planeIndex = 6 Then
                        bitMask = 64
                    End If
                    If planeIndex = 7 Then
                        bitMask = 128
                    End If
                    If planeIndex = 8 Then
                        bitMask = 256
                    End If
                    If planeIndex = 9 Then
                        bitMask = 512
                    End If
                    If planeIndex = 10 Then
                        bitMask = 1024
                    End If
                    ' Bit k of the plane byte copies the plane's bit from lineK. For example,
                    ' line0 = 5 and line3 = 4 give plane 0 = 1 and plane 2 = 1 + 8 = 9.
                    If (line0(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, planeIndex) = _bitPlanes(_blockRow2, planeIndex) + 1
                    End If
                    If (line1(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, planeIndex) = _bitPlanes(_blockRow2, planeIndex) + 2
                    End If
                    If (line2(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, planeIndex) = _bitPlanes(_blockRow2, planeIndex) + 4
                    End If
                    If (line3(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, planeIndex) = _bitPlanes(_blockRow2, planeIndex) + 8
                    End If
                    If (line4(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, planeIndex) = _bitPlanes(_blockRow2, planeIndex) + 16
                    End If
                    If (line5(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, planeIndex) = _bitPlanes(_blockRow2, planeIndex) + 32
                    End If
                    If (line6(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, planeIndex) = _bitPlanes(_blockRow2, planeIndex) + 64
                    End If
                    If (line7(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, planeIndex) = _bitPlanes(_blockRow2, planeIndex) + 128
                    End If
                    planeIndex = planeIndex + 1
                Loop
                _blockRow2 = _blockRow2 + 1
            Loop
            planeIndex = 0
            Do While planeIndex < 11
                ' Each 2048-entry quarter is one (_blockRow, pass) combination, and its first
                ' Width * 8 entries belong to columns 0 to Width - 1. Those entries are moved to
                ' the end of the quarter. With Width 200, entries 0 to 1599 go to 448 to 2047; a
                ' width above 256 would give a negative shift.
                For _blockColumn = 0 To _outputBitmap.Size.Width * 4 * 2 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), planeIndex) = _bitPlanes(_blockColumn, planeIndex)
                Next _blockColumn
                ' The second quarter is shifted the same way, so 2048 to 3647 go to 2496 to 4095
                ' with Width 200. Output entries outside the copied range keep their earlier
                ' contents.
                For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 * 2 + 2048 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), planeIndex) = _bitPlanes(_blockColumn, planeIndex)
                Next _blockColumn
                For _blockColumn = 4096 To _outputBitmap.Size.Width * 4 * 2 + 4096 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), planeIndex) = _bitPlanes(_blockColumn, planeIndex)
                Next _blockColumn
                For _blockColumn = 6144 To _outputBitmap.Size.Width * 4 * 2 + 6144 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), planeIndex) = _bitPlanes(_blockColumn, planeIndex)
                Next _blockColumn
                planeIndex = planeIndex + 1
            Loop
            planeIndex = 0
            ' Output is written plane by plane: 11 planes of 8192 bytes, 90112 bytes in all.
            Do While planeIndex < 11
                _blockRow = 0
                Do While _blockRow < 8192
                    _outputStream.WriteByte(_outputBuffer(_blockRow, planeIndex))
                    _blockRow = _blockRow + 1
                Loop
                planeIndex = planeIndex + 1
            Loop
        Else
            ' Only plane 0 is used here; each bit is set when its band's looked-up value exceeds
            ' 50.
            _blockRow2 = 0
            Do While _blockRow2 < 8192
                ' For example, if only line0 and line2 exceed 50, the byte is 1 + 4 = 5.
                If line0(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 1
                End If
                If line1(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 2
                End If
                If line2(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 4
                End If
                If line3(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 8
                End If
                If line4(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 16
                End If
                If line5(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 32
                End If
                If line6(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 64
                End If
                If line7(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 128
                End If
                _blockRow2 = _blockRow2 + 1
            Loop
            planeIndex = 0
            ' This applies the same right-alignment per 2048-entry quarter as the eleven-plane
            ' branch, but for plane 0 only.
            For _blockColumn = 0 To _outputBitmap.Size.Width * 4 * 2 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), planeIndex) = _bitPlanes(_blockColumn, planeIndex)
            Next _blockColumn
            For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 * 2 + 2048 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), planeIndex) = _bitPlanes(_blockColumn, planeIndex)
            Next _blockColumn
            For _blockColumn = 4096 To _outputBitmap.Size.Width * 4 * 2 + 4096 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), planeIndex) = _bitPlanes(_blockColumn, planeIndex)
            Next _blockColumn
            For _blockColumn = 6144 To _outputBitmap.Size.Width * 4 * 2 + 6144 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), planeIndex) = _bitPlanes(_blockColumn, planeIndex)
            Next _blockColumn
            planeIndex = 0
            _blockRow = 0
            ' Writes 8192 bytes, the single plane in _outputBuffer order.
            Do While _blockRow < 8192
                _outputStream.WriteByte(_outputBuffer(_blockRow, planeIndex))
                _blockRow = _blockRow + 1
            Loop
        End If
        ' Set only once the writes finish; an exception earlier in the method leaves it unchanged.
        _isComplete = True
    End Function
    ''' <summary>
    ''' Shows only the transfer group, hides the effect, preview and list-page groups, then
    ''' refreshes the editor view.
    ''' </summary>
    Private Sub ShowSelectionPanel(ByVal d As Object, ByVal e As System.EventArgs) Handles SendToolButton.Click
        TransferGroupBox.Visible = True : EffectGroupBox.Visible = False : PreviewGroupBox.Visible = False : ListPageGroupBox.Visible = False
        RefreshEditorView()
    End Sub
    Private Sub OnToolStripItemClicked(ByVal d As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
    End Sub
    ''' <summary>
    ''' Rebuilds the tree and selects the node for _frameIndex in the current panel, so callers set
    ''' _frameIndex first.
    ''' </summary>
    Public Sub RefreshTreeSelection()
        Try
            ' Removes root nodes until RemoveAt(0) throws on the empty collection; the empty Catch
            ' ends the loop.
            Do While True
                ContentTree.Nodes.RemoveAt(0)
            Loop
        Catch ex As Exception
        End Try
        ' _currentPage2 takes the frame chosen by the caller, for example by AddPageNodes.
        _currentPage2 = _frameIndex
        ' The save, load and rebuild calls come before the selection, which reads _panelNodeIndex
        ' and _childNodeIndex afterwards.
        SaveCurrentSheet() : LoadTileState() : BuildNodeIndexes() : BuildTreeNodes()
        Try
            ' Any missing panel or child index throws here and is ignored, leaving the tree
            ' without a selection.
            ContentTree.SelectedNode = ContentTree.Nodes(_panelNodeIndex(panel)).Nodes(_childNodeIndex(panel, _currentPage2))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds a node for the first unused frame (1 to 50) of the current panel, only when the
    ''' selected node's Name is a multiple of 550.
    ''' </summary>
    Private Sub AddPageNodes(ByVal d As Object, ByVal e As System.EventArgs) Handles NewToolButton.Click
        Dim node As System.Windows.Forms.TreeNode
        Try
            _frameIndex = 1
            ' Used frames are skipped. If all 50 are used, the loop ends with _frameIndex at 51
            ' and nothing is added.
            Do While _frameIndex <= 50
                If _cellUsed(panel, _frameIndex) = True Then
                    _frameIndex = _frameIndex + 1
                Else
                    If _frameIndex <= 50 Then
                        ' Name is a string converted to a number for Mod. A missing selection or a
                        ' non-numeric Name throws and reaches the Catch below.
                        If ContentTree.SelectedNode.Name Mod 550 = 0 Then
                            node = New TreeNode(_frameIndex & " مساحت دنده ", 0, 0)
                            node.ContextMenuStrip = TreeContextMenu
                            ' Each panel spans 550 names and each frame 11. For example, panel 2
                            ' and frame 3 give 550 + 22 + 1 = 573.
                            node.Name = ((panel - 1) * 550) + (_frameIndex - 1) * 11 + 1
                            ContentTree.Nodes(_panelNodeIndex(panel)).Nodes.Add(node)
                            _cellUsed(panel, _frameIndex) = True
                            ' Marking the cell used before the refresh lets the rebuilt tree
                            ' include it, and _frameIndex makes the new node the selection.
                            RefreshTreeSelection()
                        Else
                            MessageBox.Show("دنده ها به صورت مدور در گسسته های 11 تانی تعریف می گردند", "",
                                                MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                                MessageBoxDefaultButton.Button1)
                        End If
                        ' Only one free frame is tried per click, whether or not a node was added.
                        Exit Do
                    Else
                        MessageBox.Show("بیش از 50 دنده غیر مجاز می باشد", "",
                                            MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                            MessageBoxDefaultButton.Button1)
                        Exit Do
                    End If
                End If
            Loop
        Catch ex As Exception
            ' Every exception in this handler shows this single informational message, with no
            ' detail from ex.
            MessageBox.Show("عدم دسترسی به پايگاه داده با پیغام ذیل مواجه شد : ", "",
                                MessageBoxButtons.OK, MessageBoxIcon.Information, _
                                MessageBoxDefaultButton.Button1)
        End Try
    End Sub
End Class
