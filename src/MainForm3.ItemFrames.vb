' Finds the saved items whose recorded size matches a frame on the current panel and page, and
' fills each frame's image or the preview from files under the work folder. Every path is built
' from work, the namfold setting, and the panel, page, frame and index numbers, with separator and
' suffix pieces taken from SettingKeys.bem. A numbered size file holds width, height and depth, a
' caption file uses a different separator, and image files add a second index. ProcessStrips and
' BuildPreview share the per-frame counters _attemptCounts and _matchCounts, so each call resumes
' where the last call for that frame stopped.
Imports System.Drawing.Imaging
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the item list for the selected frame by checking size files 1 to 100. A file counts
    ''' only when its first two lines equal the frame's width (right minus left) and height (bottom
    ''' minus originY). Matches are numbered from 1 in the order found and stored in the path arrays
    ''' under the selected slot. The function returns Nothing, so callers rely on the list, arrays
    ''' and flags it sets.
    ''' </summary>
    Public Function ScanSavedFiles() As Object
        _pageIndex = 1
        ' The flag is cleared first, so it ends True only when at least one file matched. The
        ' spin-control block at the end reads it.
        _lockedFlags(panel, _currentPage2, _selectedSlot) = False
        ItemsListBox.Items.Clear()
        ' The list has no selection now, so delete waits for an item to be chosen (SelectListItem).
        BrowseButton.Enabled = False
        ' found is the second index into the path arrays. Matches fill positions 1, 2, 3 and so
        ' on, even when file indexes between them are missing.
        Dim found As Short = 0
        Dim reader As StreamReader
        Dim number As Short
        Dim captionReader As StreamReader
        For _fileIndex2 = 1 To 100
            If File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _selectedSlot & SettingKeys.bem("c") & _fileIndex2 & SettingKeys.bem(ChrW(17) & "KGK")) Then
                reader = New StreamReader(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _selectedSlot & SettingKeys.bem("c") & _fileIndex2 & SettingKeys.bem(ChrW(17) & "KGK"), True)
                number = CShort(reader.ReadLine())
                ' Example: a frame with left 10 and right 110 matches only a file whose first line
                ' is 100. The second line is then checked against bottom minus originY in the same
                ' way.
                If number = _rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot) Then
                    number = CShort(reader.ReadLine())
                    If number = _bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot) Then
                        found += 1
                        ' Three paths are kept per match: the common prefix up to the slot, that
                        ' prefix plus the file index, and the full size-file path.
                        _basePaths(_selectedSlot, found) = work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _selectedSlot & SettingKeys.bem("c")
                        _folderPaths(_selectedSlot, found) = work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _selectedSlot & SettingKeys.bem("c") & _fileIndex2 & SettingKeys.bem("c")
                        _filePaths2(_selectedSlot, found) = work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _selectedSlot & SettingKeys.bem("c") & _fileIndex2 & SettingKeys.bem(ChrW(17) & "KGK")
                        _lockedFlags(panel, _currentPage2, _selectedSlot) = True
                        reader.Dispose()
                        ' The caption file differs only in the separator before the index. Only
                        ' when it exists does the item get a backup path and a list entry, whose
                        ' text is the caption file's first line.
                        If File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _selectedSlot & SettingKeys.bem("ck") & _fileIndex2 & SettingKeys.bem(ChrW(17) & "KGK")) Then
                            _backupPaths(_selectedSlot, found) = work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _selectedSlot & SettingKeys.bem("ck") & _fileIndex2 & SettingKeys.bem(ChrW(17) & "KGK")
                            captionReader = New StreamReader(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _selectedSlot & SettingKeys.bem("ck") & _fileIndex2 & SettingKeys.bem(ChrW(17) & "KGK"), True)
                            ItemsListBox.Items.Add(captionReader.ReadLine())
                            ItemsListBox.Visible = True
                            captionReader.Dispose()
                        End If
                    End If
                End If
                reader.Dispose()
            End If
        Next
        ' Runs only after the scan, when the lock flag for this frame already has its final value.
        LoadSlotImages()
        ' A frame with matching saved items keeps its timeout and retry spins disabled. A frame
        ' with none has all four spins enabled.
        If _lockedFlags(panel, _currentPage2, _selectedSlot) Then
            TimeoutSpin.Enabled = False
            RetrySpin.Enabled = False
        Else
            LimitSpin.Enabled = True
            CountSpin.Enabled = True
            TimeoutSpin.Enabled = True
            RetrySpin.Enabled = True
        End If
    End Function

    ''' <summary>
    ''' Picks the next saved image for frame _frameIndex3 and stores it as the first entry of that
    ''' frame's SlotNImages array. A frame whose kind is not 1 gets a blank bitmap of the frame's
    ''' size instead. _hasPage reports whether a matching image was found.
    ''' </summary>
    Public Function ProcessStrips() As Object
        Dim retried As Byte
        _hasPage = False
        Dim depth As Short
        Dim reader As StreamReader
        Dim alpha As Single
        Dim sourceImage As System.Drawing.Image
        Dim matrix As ColorMatrix
        Dim gr As Graphics
        Dim tileHeight As Integer
        Dim attributes As ImageAttributes
        Dim tileWidth As Integer
        Dim matrixRows As Single()()
        Dim level As Single
        Dim blankHeight, blankWidth As Short
        Do
            ' The match index advances before any test. For example, after a call that used image
            ' 2 of attempt 3, the next call for that frame tries image 3 of attempt 3 first.
            _matchCounts(_frameIndex3) += 1
            If _cellKinds(panel, _currentPage2, _frameIndex3) = 1 Then
                ' Both the size file and the caption file for the current attempt must exist. If
                ' either is absent, the attempt counts as a miss without reading anything.
                If File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _frameIndex3 & SettingKeys.bem("c") & _attemptCounts(_frameIndex3) & SettingKeys.bem(ChrW(17) & "KGK")) And File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _frameIndex3 & SettingKeys.bem("ck") & _attemptCounts(_frameIndex3) & SettingKeys.bem(ChrW(17) & "KGK")) Then
                    reader = New StreamReader(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _frameIndex3 & SettingKeys.bem("c") & _attemptCounts(_frameIndex3) & SettingKeys.bem(ChrW(17) & "KGK"), True)
                    _expectedWidth = CShort(reader.ReadLine())
                    _expectedHeight = CShort(reader.ReadLine())
                    depth = CShort(reader.ReadLine())
                    reader.Dispose()
                    ' Image file names carry both indexes, attempt and then match, and use a
                    ' different suffix from the size and caption files.
                    If File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _frameIndex3 & SettingKeys.bem("c") & _attemptCounts(_frameIndex3) & SettingKeys.bem("c") & _matchCounts(_frameIndex3) & SettingKeys.bem(ChrW(17) & "]RO")) Then
                        _loadedTile = LoadTileCopy(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _frameIndex3 & SettingKeys.bem("c") & _attemptCounts(_frameIndex3) & SettingKeys.bem("c") & _matchCounts(_frameIndex3) & SettingKeys.bem(ChrW(17) & "]RO"))
                        ' The loaded image is kept only when the size file's width and height
                        ' equal the frame rectangle. On a mismatch _hasPage stays False and the
                        ' loop moves on to the next attempt.
                        If _expectedWidth = _rightEdge(panel, _currentPage2, _frameIndex3) - _leftEdge(panel, _currentPage2, _frameIndex3) And _expectedHeight = _bottomEdge(panel, _currentPage2, _frameIndex3) - _originY(panel, _currentPage2, _frameIndex3) Then
                            _hasPage = True
                            ' When the frame's check flag is set, the tile is redrawn through a
                            ' color matrix. Its level is the frame's _omValues entry divided by
                            ' 10.
                            If _qwChecked(_currentPage2, _frameIndex3) Then
                                _composedTile = New Bitmap(_loadedTile.Width, _loadedTile.Height, PixelFormat.Format24bppRgb)
                                gr = Graphics.FromImage(_composedTile)
                                alpha = 1.0F
                                level = CSng(_omValues(_currentPage2, _frameIndex3) / 10)
                                ' Each of red, green and blue is multiplied by level, and each
                                ' also adds level times its value to the alpha output on top of
                                ' the source alpha; GDI+ clamps every result to 0..1. Example:
                                ' _omValues 5 gives level 0.5, so an opaque pixel (0.8, 0.4, 0.2)
                                ' becomes (0.4, 0.2, 0.1) and stays opaque. A value of 10 leaves
                                ' colors unchanged, and values above 10 brighten up to the clamp.
                                matrixRows = {New Single() {level, 0, 0, level, 0}, New Single() {0, level, 0, level, 0}, New Single() {0, 0, level, level, 0}, New Single() {0, 0, 0, alpha, 0}, New Single() {0, 0, 0, 0, 0}}
                                matrix = New ColorMatrix(matrixRows)
                                attributes = New ImageAttributes()
                                attributes.SetColorMatrix(matrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
                                sourceImage = _loadedTile
                                tileWidth = _loadedTile.Width
                                tileHeight = _loadedTile.Height
                                ' The plain tile is drawn first and the adjusted tile on top of
                                ' it. Wherever an adjusted pixel is not fully opaque, the
                                ' unadjusted colors show through.
                                gr.DrawImage(sourceImage, New Point(0, 0))
                                gr.DrawImage(_loadedTile, New Rectangle(0, 0, tileWidth, tileHeight), 0.0F, 0.0F, CSng(tileWidth), CSng(tileHeight), GraphicsUnit.Pixel, attributes)
                                gr.Dispose()
                                attributes.Dispose()
                                ' Frames 1 to 10 each have their own array, and any other frame
                                ' index stores nothing.
                                If _frameIndex3 = 1 Then Slot1Images(0) = _composedTile
                                If _frameIndex3 = 2 Then Slot2Images(0) = _composedTile
                                If _frameIndex3 = 3 Then Slot3Images(0) = _composedTile
                                If _frameIndex3 = 4 Then Slot4Images(0) = _composedTile
                                If _frameIndex3 = 5 Then Slot5Images(0) = _composedTile
                                If _frameIndex3 = 6 Then Slot6Images(0) = _composedTile
                                If _frameIndex3 = 7 Then Slot7Images(0) = _composedTile
                                If _frameIndex3 = 8 Then Slot8Images(0) = _composedTile
                                If _frameIndex3 = 9 Then Slot9Images(0) = _composedTile
                                If _frameIndex3 = 10 Then Slot10Images(0) = _composedTile
                            Else
                                If _frameIndex3 = 1 Then Slot1Images(0) = _loadedTile
                                If _frameIndex3 = 2 Then Slot2Images(0) = _loadedTile
                                If _frameIndex3 = 3 Then Slot3Images(0) = _loadedTile
                                If _frameIndex3 = 4 Then Slot4Images(0) = _loadedTile
                                If _frameIndex3 = 5 Then Slot5Images(0) = _loadedTile
                                If _frameIndex3 = 6 Then Slot6Images(0) = _loadedTile
                                If _frameIndex3 = 7 Then Slot7Images(0) = _loadedTile
                                If _frameIndex3 = 8 Then Slot8Images(0) = _loadedTile
                                If _frameIndex3 = 9 Then Slot9Images(0) = _loadedTile
                                If _frameIndex3 = 10 Then Slot10Images(0) = _loadedTile
                            End If
                        End If
                    End If
                End If
                ' On a miss, the next attempt starts with match 0, which the increment at the top
                ' of the loop turns into 1. After attempt 100 the search wraps to attempt 1 once.
                ' The second time attempt 100 fails, the loop ends with _hasPage False.
                If _hasPage Then Exit Do
                If _attemptCounts(_frameIndex3) < 100 Then
                    _attemptCounts(_frameIndex3) += 1
                    _matchCounts(_frameIndex3) = 0
                Else
                    _attemptCounts(_frameIndex3) = 1
                    If retried <> 0 Then Exit Do
                    _matchCounts(_frameIndex3) = 0
                    retried += 1
                End If
            Else
                ' Frames whose kind is not 1 get an empty 24-bit bitmap of the frame size, and the
                ' loop ends at once.
                blankWidth = _rightEdge(panel, _currentPage2, _frameIndex3) - _leftEdge(panel, _currentPage2, _frameIndex3)
                blankHeight = _bottomEdge(panel, _currentPage2, _frameIndex3) - _originY(panel, _currentPage2, _frameIndex3)
                _composedTile = New Bitmap(blankWidth, blankHeight, PixelFormat.Format24bppRgb)
                If _frameIndex3 = 1 Then Slot1Images(0) = _composedTile
                If _frameIndex3 = 2 Then Slot2Images(0) = _composedTile
                If _frameIndex3 = 3 Then Slot3Images(0) = _composedTile
                If _frameIndex3 = 4 Then Slot4Images(0) = _composedTile
                If _frameIndex3 = 5 Then Slot5Images(0) = _composedTile
                If _frameIndex3 = 6 Then Slot6Images(0) = _composedTile
                If _frameIndex3 = 7 Then Slot7Images(0) = _composedTile
                If _frameIndex3 = 8 Then Slot8Images(0) = _composedTile
                If _frameIndex3 = 9 Then Slot9Images(0) = _composedTile
                If _frameIndex3 = 10 Then Slot10Images(0) = _composedTile
                Exit Do
            End If
        Loop
    End Function

    ''' <summary>
    ''' Uses the same search, size check and color adjustment as ProcessStrips, but the chosen image
    ''' goes to _previewTile rather than a slot array. Kind-2 frames are handed to RenderFrame2, and
    ''' other kinds get a blank tile.
    ''' </summary>
    Public Function BuildPreview() As Object
        _hasPage = False
        Dim retried As Byte = 0
        Dim depth As Short
        Dim reader As StreamReader
        Dim alpha As Single
        Dim sourceImage As System.Drawing.Image
        Dim matrix As ColorMatrix
        Dim gr As Graphics
        Dim tileHeight As Integer
        Dim attributes As ImageAttributes
        Dim tileWidth As Integer
        Dim matrixRows As Single()()
        Dim level As Single
        Dim blankHeight, blankWidth As Short
        Do
            _matchCounts(_frameIndex3) += 1
            If _cellKinds(panel, _currentPage2, _frameIndex3) = 1 Then
                If File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _frameIndex3 & SettingKeys.bem("c") & _attemptCounts(_frameIndex3) & SettingKeys.bem(ChrW(17) & "KGK")) And File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _frameIndex3 & SettingKeys.bem("ck") & _attemptCounts(_frameIndex3) & SettingKeys.bem(ChrW(17) & "KGK")) Then
                    reader = New StreamReader(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _frameIndex3 & SettingKeys.bem("c") & _attemptCounts(_frameIndex3) & SettingKeys.bem(ChrW(17) & "KGK"), True)
                    _expectedWidth = CShort(reader.ReadLine())
                    _expectedHeight = CShort(reader.ReadLine())
                    depth = CShort(reader.ReadLine())
                    reader.Dispose()
                    If File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _frameIndex3 & SettingKeys.bem("c") & _attemptCounts(_frameIndex3) & SettingKeys.bem("c") & _matchCounts(_frameIndex3) & SettingKeys.bem(ChrW(17) & "]RO")) Then
                        _loadedTile = LoadTileCopy(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.bem("cO^QZS") & panel & SettingKeys.bem("c") & _currentPage2 & SettingKeys.bem("c") & _frameIndex3 & SettingKeys.bem("c") & _attemptCounts(_frameIndex3) & SettingKeys.bem("c") & _matchCounts(_frameIndex3) & SettingKeys.bem(ChrW(17) & "]RO"))
                        If _expectedWidth = _rightEdge(panel, _currentPage2, _frameIndex3) - _leftEdge(panel, _currentPage2, _frameIndex3) And _expectedHeight = _bottomEdge(panel, _currentPage2, _frameIndex3) - _originY(panel, _currentPage2, _frameIndex3) Then
                            _hasPage = True
                            If _qwChecked(_currentPage2, _frameIndex3) Then
                                _composedTile = New Bitmap(_loadedTile.Width, _loadedTile.Height, PixelFormat.Format24bppRgb)
                                gr = Graphics.FromImage(_composedTile)
                                alpha = 1.0F
                                level = CSng(_omValues(_currentPage2, _frameIndex3) / 10)
                                matrixRows = {New Single() {level, 0, 0, level, 0}, New Single() {0, level, 0, level, 0}, New Single() {0, 0, level, level, 0}, New Single() {0, 0, 0, alpha, 0}, New Single() {0, 0, 0, 0, 0}}
                                matrix = New ColorMatrix(matrixRows)
                                attributes = New ImageAttributes()
                                attributes.SetColorMatrix(matrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
                                sourceImage = _loadedTile
                                tileWidth = _loadedTile.Width
                                tileHeight = _loadedTile.Height
                                gr.DrawImage(sourceImage, New Point(0, 0))
                                gr.DrawImage(_loadedTile, New Rectangle(0, 0, tileWidth, tileHeight), 0.0F, 0.0F, CSng(tileWidth), CSng(tileHeight), GraphicsUnit.Pixel, attributes)
                                gr.Dispose()
                                attributes.Dispose()
                                _previewTile = _composedTile
                            Else
                                _previewTile = _loadedTile
                            End If
                        End If
                    End If
                End If
                If _hasPage Then Exit Do
                If _attemptCounts(_frameIndex3) < 100 Then
                    _attemptCounts(_frameIndex3) += 1
                    _matchCounts(_frameIndex3) = 0
                Else
                    _attemptCounts(_frameIndex3) = 1
                    If retried <> 0 Then Exit Do
                    _matchCounts(_frameIndex3) = 0
                    retried += 1
                End If
            Else
                If _cellKinds(panel, _currentPage2, _frameIndex3) = 2 Then
                    ' This changes the selected slot for any code that runs after the preview, not
                    ' only for RenderFrame2.
                    _selectedSlot = CByte(_frameIndex3)
                    RenderFrame2()
                Else
                    blankWidth = _rightEdge(panel, _currentPage2, _frameIndex3) - _leftEdge(panel, _currentPage2, _frameIndex3)
                    blankHeight = _bottomEdge(panel, _currentPage2, _frameIndex3) - _originY(panel, _currentPage2, _frameIndex3)
                    _previewTile = New Bitmap(blankWidth, blankHeight, PixelFormat.Format24bppRgb)
                End If
                Exit Do
            End If
        Loop
    End Function

    ''' <summary>
    ''' Image.FromFile keeps its file locked until the image is disposed. Copying into a new Bitmap
    ''' and disposing the original inside Using releases the file, while the copy stays usable after
    ''' the file is closed.
    ''' </summary>
    Private Shared Function LoadTileCopy(ByVal path As String) As Bitmap
        Using fileImage As System.Drawing.Image = System.Drawing.Image.FromFile(path)
            Return New Bitmap(fileImage)
        End Using
    End Function
End Class
