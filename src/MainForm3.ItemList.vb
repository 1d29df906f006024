' Scans a folder tree under the work path for saved item files, keyed by panel, page, slot (1 to
' 10) and file number (1 to 100), and drives the slot images, counters and timers of the form from
' what it finds. Each item file holds a width line, a height line and a frame count, and it only
' counts when the width and height equal the slot's current edge differences. ComputeMatchCounts
' and LoadSlotImages share the fields panel, _currentPage2 and _selectedSlot as the cell being
' worked on, and LoadSlotImages records each item's paths so that DeleteSlot can remove the item
' selected in ItemsListBox. The click handlers change or delete the selected item, or save
' settings and open a dialog, then rescan and reload. The PollTimer handler picks the first
' populated panel and page at startup and builds every slot on it, while the AnimationTimer
' handler steps the strips of the current page.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

#Region "Fields"

#End Region

    ''' <summary>
    ''' For each slot of the current panel and page, counts the companion frame files of every
    ''' size-matching item file and keeps the largest slot total in _frameTotal. Example: slot 3 has
    ''' matching files 2 and 5 with frame counts 4 and 2; if frames 1, 2 and 4 of file 2 and frames
    ''' 1 and 2 of file 5 exist, _countsPerSlot(3) becomes 5. No return value is set.
    ''' </summary>
    Public Function ComputeMatchCounts() As Object

        Dim icou As Integer

        ' Only indexes 1 to 10 are cleared, matching the slot range scanned below; index 0 is left
        ' as it was.
        For _frameIndex = 1 To 10

            _countsPerSlot(_frameIndex) = 0

        Next

        Dim imin As Byte
        Dim StreamSR2 As System.IO.StreamReader
        Dim flnm As Short
        Dim endvp As Short

        For imin = 1 To 10

            ' The shared field _attemptCounts(imin) serves as the loop counter, so it holds 101
            ' when the loop ends; it is put back to 1 for every slot after the scan.
            For _attemptCounts(imin) = 1 To 100

                ' The path is work plus the namfold setting plus decoded separator segments around
                ' panel, page, slot and file number, the same layout that LoadSlotImages and
                ' DeleteSlot use.
                If System.IO.File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.Decode("cO^QZS") & panel & SettingKeys.Decode("c") & _currentPage2 & SettingKeys.Decode("c") & imin & SettingKeys.Decode("c") & _attemptCounts(imin) & SettingKeys.Decode(ChrW(17) & "KGK")) = True Then
                    StreamSR2 = New System.IO.StreamReader(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.Decode("cO^QZS") & panel & SettingKeys.Decode("c") & _currentPage2 & SettingKeys.Decode("c") & imin & SettingKeys.Decode("c") & _attemptCounts(imin) & SettingKeys.Decode(ChrW(17) & "KGK"), True)

                    ' The line is converted implicitly to Short, so the file's first line must
                    ' hold a whole number.
                    flnm = StreamSR2.ReadLine

                    ' A file saved for a different width or height is skipped without counting its
                    ' frames, so resizing a slot hides its older items.
                    If (flnm = (_rightEdge(panel, _currentPage2, imin) - _leftEdge(panel, _currentPage2, imin))) Then
                        flnm = StreamSR2.ReadLine()
                        If (flnm = (_bottomEdge(panel, _currentPage2, imin) - _originY(panel, _currentPage2, imin))) Then

                            endvp = StreamSR2.ReadLine

                            ' _matchCounts(imin) is also used as the loop counter and is reset to
                            ' 0 for all slots after the scan; a frame count of 0 or less makes the
                            ' loop run zero times.
                            For _matchCounts(imin) = 1 To endvp

                                ' Frame files reuse the item's path with the frame number appended
                                ' before a different decoded suffix; any missing number is
                                ' skipped, not treated as the end.
                                If System.IO.File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.Decode("cO^QZS") & panel & SettingKeys.Decode("c") & _currentPage2 & SettingKeys.Decode("c") & imin & SettingKeys.Decode("c") & _attemptCounts(imin) & SettingKeys.Decode("c") & _matchCounts(imin) & SettingKeys.Decode(ChrW(17) & "]RO")) = True Then
                                    _countsPerSlot(imin) = (_countsPerSlot(imin) + 1)
                                End If

                            Next

                        End If

                    End If

                    ' The reader is closed whether or not the size lines matched, so the file is
                    ' not left open between iterations.
                    StreamSR2.Dispose()

                End If

            Next

        Next

        ' icou starts at 0, so when no slot has any frame files _frameTotal becomes 0. Example:
        ' counts 0, 5, 3 and the rest 0 give 5.
        For _frameIndex = 1 To 10
            If _countsPerSlot(_frameIndex) > icou Then
                icou = _countsPerSlot(_frameIndex)
            End If
        Next

        _frameTotal = icou

        ' Restores the counters that the scan loops used as indexes, so later code finds them at 1
        ' and 0 rather than at their final loop values.
        _attemptCounts(1) = 1

        _attemptCounts(2) = 1

        _attemptCounts(3) = 1

        _attemptCounts(4) = 1

        _attemptCounts(5) = 1

        _attemptCounts(6) = 1

        _attemptCounts(7) = 1

        _attemptCounts(8) = 1

        _attemptCounts(9) = 1

        _attemptCounts(10) = 1

        _matchCounts(1) = 0

        _matchCounts(2) = 0

        _matchCounts(3) = 0

        _matchCounts(4) = 0

        _matchCounts(5) = 0

        _matchCounts(6) = 0

        _matchCounts(7) = 0

        _matchCounts(8) = 0

        _matchCounts(9) = 0

        _matchCounts(10) = 0

    End Function

    ''' <summary>
    ''' Rebuilds the image of the selected slot and its item list data. The slot first gets a blank
    ''' placeholder; for a cell of kind 1 it then walks file numbers 1 to 100, records the paths of
    ''' each size-matching item, sums the frame counts of items whose first frame exists, and shows
    ''' the first frame of the item chosen by _pageIndex, colour-scaled when AutoSaveCheck is
    ''' checked. CountLabel and _gridShortsA receive the total.
    ''' </summary>
    Public Function LoadSlotImages() As Object

        ' The 10 by 10 placeholder keeps the slot showing something when no item loads, and
        ' _loadedTile points at the same bitmap until a real frame replaces it.
        _composedTile = New Drawing.Bitmap(10, 10, Drawing.Imaging.PixelFormat.Format24bppRgb)
        _loadedTile = _composedTile

        Dim ctr As Short
        Dim Yar As Short

        ' One If per slot picks the image array by slot number; a slot outside 1 to 10 changes
        ' none of them.
        If (_selectedSlot = 1) Then

            Slot1Images(0) = _composedTile

        End If

        If (_selectedSlot = 2) Then

            Slot2Images(0) = _composedTile

        End If

        If (_selectedSlot = 3) Then

            Slot3Images(0) = _composedTile

        End If

        If (_selectedSlot = 4) Then

            Slot4Images(0) = _composedTile

        End If

        If (_selectedSlot = 5) Then

            Slot5Images(0) = _composedTile

        End If

        If (_selectedSlot = 6) Then

            Slot6Images(0) = _composedTile

        End If

        If (_selectedSlot = 7) Then

            Slot7Images(0) = _composedTile

        End If

        If (_selectedSlot = 8) Then

            Slot8Images(0) = _composedTile

        End If

        If (_selectedSlot = 9) Then
            Slot9Images(0) = _composedTile
        End If


        If (_selectedSlot = 10) Then

            Slot10Images(0) = _composedTile

        End If

        ctr = 0
        ' Cells of any other kind skip the scan, so ctr stays 0 and the label and grid value are
        ' set to 0 below.
        If _cellKinds(panel, _currentPage2, _selectedSlot) = 1 Then


            ' Any exception, such as a non-numeric line or an index past an array's bounds, ends
            ' the scan silently; ctr keeps the sum so far and the footer and label are still
            ' updated afterwards.
            Try
                CountLabel.Text = 0

                ' The flag is cleared first and set again only when at least one file of the slot
                ' matches its size.
                Me._lockedFlags(panel, _currentPage2, _selectedSlot) = False

                Yar = 0

                _fileIndex2 = 1

                Dim StreamSR2 As System.IO.StreamReader
                Dim flnm As Short
                Dim endvp As Short

                Do While (_fileIndex2 <= 100)

                    If System.IO.File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.Decode("cO^QZS") & panel & SettingKeys.Decode("c") & _currentPage2 & SettingKeys.Decode("c") & _selectedSlot & SettingKeys.Decode("c") & _fileIndex2 & SettingKeys.Decode(ChrW(17) & "KGK")) = True Then

                        StreamSR2 = New System.IO.StreamReader(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.Decode("cO^QZS") & panel & SettingKeys.Decode("c") & _currentPage2 & SettingKeys.Decode("c") & _selectedSlot & SettingKeys.Decode("c") & _fileIndex2 & SettingKeys.Decode(ChrW(17) & "KGK"), True)

                        flnm = StreamSR2.ReadLine

                        If (flnm = (_rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot))) Then
                            flnm = StreamSR2.ReadLine()


                            If (flnm = (_bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot))) Then

                                ' Yar numbers the matching files from 1 in file-number order, and
                                ' list positions follow it. Example: if files 2 and 5 match, Yar 1
                                ' is file 2 and Yar 2 is file 5, so _pageIndex 2 selects file 5.
                                Yar = (Yar + 1)

                                ' File numbers run from 1 to 100, so CByte never overflows here.
                                _panelByteIndexes(Yar) = CByte(_fileIndex2)

                                ' Three paths are stored per match: the slot folder, the item's
                                ' folder ending in a decoded separator, and the item file itself;
                                ' DeleteSlot later removes the last two for the selected position.
                                Me._basePaths(_selectedSlot, Yar) = work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.Decode("cO^QZS") & panel & SettingKeys.Decode("c") & _currentPage2 & SettingKeys.Decode("c") & _selectedSlot & SettingKeys.Decode("c")

                                Me._folderPaths(_selectedSlot, Yar) = work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.Decode("cO^QZS") & panel & SettingKeys.Decode("c") & _currentPage2 & SettingKeys.Decode("c") & _selectedSlot & SettingKeys.Decode("c") & _fileIndex2 & SettingKeys.Decode("c")

                                Me._filePaths2(_selectedSlot, Yar) = work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.Decode("cO^QZS") & panel & SettingKeys.Decode("c") & _currentPage2 & SettingKeys.Decode("c") & _selectedSlot & SettingKeys.Decode("c") & _fileIndex2 & SettingKeys.Decode(ChrW(17) & "KGK")

                                Me._lockedFlags(panel, _currentPage2, _selectedSlot) = True

                                ' The third line is the item's frame count, and it is added to ctr
                                ' only when the item's first frame file exists.
                                endvp = StreamSR2.ReadLine

                                Dim ss8 As String = CStr(_fileIndex2)

                                If System.IO.File.Exists(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.Decode("cO^QZS") & panel & SettingKeys.Decode("c") & _currentPage2 & SettingKeys.Decode("c") & _selectedSlot & SettingKeys.Decode("c") & ss8 & SettingKeys.Decode("c") & 1 & SettingKeys.Decode(ChrW(17) & "]RO")) = True Then

                                    ctr = (ctr + endvp)

                                    ' Only the item whose stored folder path, at the selected list
                                    ' position, equals this file's folder has its first frame
                                    ' loaded into _loadedTile.
                                    If (_folderPaths(_selectedSlot, _pageIndex) = (work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.Decode("cO^QZS") & panel & SettingKeys.Decode("c") & _currentPage2 & SettingKeys.Decode("c") & _selectedSlot & SettingKeys.Decode("c") & ss8 & SettingKeys.Decode("c"))) Then

                                        Me._loadedTile = LoadTileCopy(work & WindowsApplication1.Settings1.Default.namfold & SettingKeys.Decode("cO^QZS") & panel & SettingKeys.Decode("c") & _currentPage2 & SettingKeys.Decode("c") & _selectedSlot & SettingKeys.Decode("c") & ss8 & SettingKeys.Decode("c") & 1 & SettingKeys.Decode(ChrW(17) & "]RO"))

                                    End If

                                    ' This branch runs for each item that has a first frame,
                                    ' rebuilding from whatever _loadedTile holds at that moment,
                                    ' so the last such item sets the slot image.
                                    If AutoSaveCheck.Checked = True Then


                                        Dim wid As Short

                                        wid = Me._loadedTile.Width
                                        Dim hj As Short
                                        hj = Me._loadedTile.Height

                                        _composedTile = New Drawing.Bitmap(wid, hj, Drawing.Imaging.PixelFormat.Format24bppRgb)


                                        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(Me._composedTile)

                                        ' بالا پایین کردن رنگها
                                        Dim ras As Single = 1.0F

                                        ' The ZoomTrack value divided by 10 gives one factor for
                                        ' red, green and blue: a value of 15 gives 1.5, so a red
                                        ' level of 0.4 becomes 0.6, and results above 1 are
                                        ' clamped; a value of 0 turns the copy black.
                                        Dim rss As Single = CSng((ZoomTrack.Value / 10))
                                        Dim gss As Single = CSng((Me.ZoomTrack.Value / 10))
                                        Dim bes As Single = CSng((ZoomTrack.Value / 10))


                                        ' The diagonal scales each colour, and the fourth column
                                        ' adds the scaled colours to alpha, so alpha never falls
                                        ' below the source alpha and the adjusted draw fully
                                        ' covers the first, unadjusted one.
                                        Dim colorMatrixElements8 As Single()() = {New Single() {rss, 0, 0, rss, 0}, New Single() {0, gss, 0, gss, 0}, New Single() {0, 0, bes, bes, 0}, New Single() {0, 0, 0, ras, 0}, New Single() {0, 0, 0, 0, 0}}


                                        Dim ColorMatrix1 As New Drawing.Imaging.ColorMatrix(colorMatrixElements8)

                                        Dim attributes4 As New Drawing.Imaging.ImageAttributes()
                                        attributes4.SetColorMatrix(ColorMatrix1, Drawing.Imaging.ColorMatrixFlag.[Default], Drawing.Imaging.ColorAdjustType.Bitmap)

                                        ' رسم تصوير بعد از بزرگ و کوچک کردن روي تصويری که قبلا در اشکال وجود دارد
                                        Dim width2 As Integer = _loadedTile.Width
                                        Dim height2 As Integer = _loadedTile.Height

                                        ' The plain draw comes first and the colour-matrix draw
                                        ' then paints over it at the same size, pixel for pixel.
                                        g.DrawImage(Me._loadedTile, New Drawing.Point(0, 0))

                                        g.DrawImage(_loadedTile, New Drawing.Rectangle(0, 0, width2, height2), 0.0F, 0.0F, CSng(width2), CSng(height2), Drawing.GraphicsUnit.Pixel, attributes4)
                                        ' The Graphics and the ImageAttributes are disposed here,
                                        ' while the new bitmap stays in use as the slot image.
                                        g.Dispose()
                                        attributes4.Dispose()


                                        If _selectedSlot = 1 Then
                                            Slot1Images(0) = _composedTile
                                        End If

                                        If _selectedSlot = 2 Then
                                            Slot2Images(0) = _composedTile
                                        End If

                                        If _selectedSlot = 3 Then
                                            Slot3Images(0) = _composedTile
                                        End If

                                        If _selectedSlot = 4 Then
                                            Slot4Images(0) = _composedTile
                                        End If

                                        If _selectedSlot = 5 Then
                                            Slot5Images(0) = _composedTile
                                        End If

                                        If _selectedSlot = 6 Then
                                            Slot6Images(0) = _composedTile
                                        End If

                                        If _selectedSlot = 7 Then
                                            Slot7Images(0) = _composedTile
                                        End If

                                        If _selectedSlot = 8 Then
                                            Slot8Images(0) = _composedTile
                                        End If

                                        If _selectedSlot = 9 Then
                                            Slot9Images(0) = _composedTile
                                        End If

                                        If _selectedSlot = 10 Then

                                            Slot10Images(0) = _composedTile
                                        End If


                                    Else

                                        ' Without AutoSaveCheck the slot shows _loadedTile
                                        ' unscaled, which is still the placeholder if the selected
                                        ' item's frame was not loaded.
                                        If _selectedSlot = 1 Then
                                            Slot1Images(0) = _loadedTile
                                        End If

                                        If _selectedSlot = 2 Then
                                            Slot2Images(0) = _loadedTile
                                        End If
                                        If _selectedSlot = 3 Then
                                            Slot3Images(0) = _loadedTile
                                        End If
                                        If _selectedSlot = 4 Then
                                            Slot4Images(0) = _loadedTile
                                        End If
                                        If _selectedSlot = 5 Then
                                            Slot5Images(0) = _loadedTile
                                        End If
                                        If _selectedSlot = 6 Then
                                            Slot6Images(0) = _loadedTile
                                        End If

                                        If _selectedSlot = 7 Then
                                            Slot7Images(0) = _loadedTile
                                        End If

                                        If _selectedSlot = 8 Then
                                            Slot8Images(0) = _loadedTile
                                        End If
                                        If _selectedSlot = 9 Then
                                            Slot9Images(0) = _loadedTile
                                        End If

                                        If _selectedSlot = 10 Then

                                            Slot10Images(0) = _loadedTile
                                        End If


                                    End If


                                End If

                            End If

                        End If

                        StreamSR2.Dispose()

                    End If

                    _fileIndex2 = CShort((_fileIndex2 + 1))


                Loop

            Catch exception1 As System.Exception

            End Try

        End If

        ' The footer is shown even when the cell kind skipped the scan or the scan ended in an
        ' exception.
        FooterPanel.Visible = True
        _gridShortsA(_selectedSlot) = ctr
        CountLabel.Text = ctr

    End Function

    ''' <summary>
    ''' Runs on a CancelButton click, and only for a cell of kind 1. It copies the slot's width,
    ''' height and slot number into the per-panel arrays and the application settings, together with
    ''' the panel's group and majaz values and the panel number. It saves the settings, then opens
    ''' MainForm modally with AnimationTimer stopped. Once the dialog closes it rescans the saved
    ''' files and restarts the animation.
    ''' </summary>
    Private Sub SaveSelectedSlot(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click

        If (_cellKinds(panel, _currentPage2, _selectedSlot) = 1) Then

            RefreshTimer.Enabled = True

            ' The width is the right edge minus the left edge, for example 40 minus 10 gives 30;
            ' the height is the bottom edge minus originY.
            _animWidths(panel) = (_rightEdge(panel, _currentPage2, _selectedSlot) - _leftEdge(panel, _currentPage2, _selectedSlot))

            _animHeights(panel) = (_bottomEdge(panel, _currentPage2, _selectedSlot) - _originY(panel, _currentPage2, _selectedSlot))

            Me._lastSlot(panel) = _selectedSlot

            WindowsApplication1.Settings1.Default.AnimationWidth = Me._animWidths(panel)

            WindowsApplication1.Settings1.Default.AnimationHeight = Me._animHeights(panel)

            WindowsApplication1.Settings1.Default.naheye = CByte(Me._lastSlot(panel))

            WindowsApplication1.Settings1.Default.ProgramType = CByte(Me._lastGroup(panel))

            WindowsApplication1.Settings1.Default.majaz = Me._majazFlags(panel)

            WindowsApplication1.Settings1.Default.panel = CStr(panel)

            ' The settings are saved before the modal dialog opens, so they are already written to
            ' storage while it is shown.
            WindowsApplication1.Settings1.Default.Save()
            ' The animation stops while the modal dialog is open, and ScanSavedFiles runs after it
            ' closes, so files written during the dialog are picked up before the animation
            ' resumes.
            AnimationTimer.Enabled = False
            Dim bl As New MainForm()

            bl.ShowDialog()

            Me.ScanSavedFiles()

            AnimationTimer.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Runs on a BrowseButton click and deletes the item at the selected list position. The button
    ''' stays disabled until the outcome is known, so repeated clicks are blocked. After
    ''' confirmation it removes the item's file and then its folder, each in its own Try, so a
    ''' failure in one does not stop the other. It then resets the slot image to a blank bitmap,
    ''' rescans, moves the selection back one and reloads the slot.
    ''' </summary>
    Private Sub DeleteSlot(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click

        BrowseButton.Enabled = False

        ' Choosing Cancel only enables the button again, with nothing deleted.
        If Windows.Forms.MessageBox.Show(SettingKeys.Decode(""), SettingKeys.Decode(""), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.OK Then

            Try

                If System.IO.File.Exists(_filePaths2(Me._selectedSlot, Me._pageIndex)) = True Then
                    System.IO.File.Delete(_filePaths2(Me._selectedSlot, Me._pageIndex))
                End If

            Catch ex1 As System.Exception
            End Try


            Try

                If ItemFolderExists(_folderPaths(Me._selectedSlot, Me._pageIndex)) = True Then
                    DeleteItemFolder(_folderPaths(Me._selectedSlot, Me._pageIndex))
                End If


            Catch ex2 As System.Exception

            End Try

            If _selectedSlot = 1 Then

                ' The blank bitmap takes the slot's tile width and cell height, and both must be
                ' positive for the Bitmap constructor to succeed.
                _outputBitmap = New Drawing.Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), Drawing.Imaging.PixelFormat.Format24bppRgb)

                Slot1Images(0) = _outputBitmap

            End If

            If _selectedSlot = 2 Then

                _outputBitmap = New Drawing.Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), Drawing.Imaging.PixelFormat.Format24bppRgb)

                Slot2Images(0) = _outputBitmap

            End If

            If _selectedSlot = 3 Then

                _outputBitmap = New Drawing.Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), Drawing.Imaging.PixelFormat.Format24bppRgb)

                Slot3Images(0) = _outputBitmap

            End If

            If _selectedSlot = 4 Then

                _outputBitmap = New Drawing.Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), Drawing.Imaging.PixelFormat.Format24bppRgb)

                Slot4Images(0) = _outputBitmap

            End If

            If _selectedSlot = 5 Then

                _outputBitmap = New Drawing.Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), Drawing.Imaging.PixelFormat.Format24bppRgb)

                Slot5Images(0) = _outputBitmap

            End If

            If _selectedSlot = 6 Then

                _outputBitmap = New Drawing.Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), Drawing.Imaging.PixelFormat.Format24bppRgb)

                Slot6Images(0) = _outputBitmap

            End If

            If _selectedSlot = 7 Then

                _outputBitmap = New Drawing.Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), Drawing.Imaging.PixelFormat.Format24bppRgb)

                Slot7Images(0) = _outputBitmap

            End If


            If _selectedSlot = 8 Then

                _outputBitmap = New Drawing.Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), Drawing.Imaging.PixelFormat.Format24bppRgb)

                Slot8Images(0) = _outputBitmap

            End If

            If _selectedSlot = 9 Then

                _outputBitmap = New Drawing.Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), Drawing.Imaging.PixelFormat.Format24bppRgb)

                Slot9Images(0) = _outputBitmap

            End If

            If _selectedSlot = 10 Then

                _outputBitmap = New Drawing.Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot), Drawing.Imaging.PixelFormat.Format24bppRgb)

                Slot10Images(0) = _outputBitmap

            End If
            Me.ScanSavedFiles()


            ' Stepping back keeps the selection inside the shortened list: deleting item 3 of 3
            ' selects item 2, which is list index 1, while at position 1 it stays at index 0.
            If _pageIndex > 1 Then
                _pageIndex = (_pageIndex - 1)
            End If

            ' When the list is empty after the rescan, no index is set and the button stays
            ' disabled.
            If ItemsListBox.Items.Count > 0 Then
                ItemsListBox.SelectedIndex = (_pageIndex - 1)

                BrowseButton.Enabled = True

            End If

            Me.LoadSlotImages()

        Else

            BrowseButton.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Runs on a click in ItemsListBox. It turns the 0-based list index into the 1-based _pageIndex
    ''' that matches Yar in LoadSlotImages. A click on no item leaves _pageIndex unchanged and the
    ''' button disabled, but the slot is still reloaded.
    ''' </summary>
    Private Sub SelectListItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ItemsListBox.MouseClick


        BrowseButton.Enabled = False

        If Not (ItemsListBox.SelectedIndex < 0) Then
            BrowseButton.Enabled = True
            _pageIndex = CByte(ItemsListBox.SelectedIndex)
            _pageIndex = (_pageIndex + 1)
        End If

        Me.LoadSlotImages()


    End Sub

    Private Sub DisableNavigation(ByVal sender As Object, ByVal e As System.EventArgs) Handles AnimationTimer.Tick

        ' Plays the text areas at the speed's interval: each tick shows the next saved frame of
        ' each text area's items (ProcessStrips). The page preview (DelayTimer) steps the same
        ' counters, so this timer stops while it runs, as ResumeHover keeps it.
        If DelayTimer.Enabled Then
            AnimationTimer.Enabled = False
            Exit Sub
        End If
        ' A dialog opened from a loop over the panels or pages leaves the index past its end until it closes.
        If panel > 50 Or _currentPage2 > 50 Then Exit Sub
        ' _frameIndex3 is a field, so during each ProcessStrips call it holds the number of the
        ' slot being visited.
        For _frameIndex3 = 1 To 10
            If _cellKinds(panel, _currentPage2, _frameIndex3) = 1 Then ProcessStrips()
        Next
        ' The previews are refreshed once per tick, after the strips of every kind-1 slot have
        ' been stepped.
        RefreshPreviewImages(sender, e)

    End Sub

    ''' <summary>
    ''' Runs on a PollTimer tick, and only once, because the handler disables its own timer. It
    ''' finds the first panel, page and slot with a cell kind above 0, scanning slots inside pages
    ''' inside panels. It lays out that page and then builds every kind-1 and kind-2 slot on it.
    ''' Afterwards _selectedSlot is set back to the slot that was found, or to 0 when no cell was
    ''' found, since i keeps its default value.
    ''' </summary>
    Private Sub OnStartup(ByVal sender As Object, ByVal e As System.EventArgs) Handles PollTimer.Tick
        Dim i As Byte

        Me.Enabled = True

        PollTimer.Enabled = False

        panel = 1
        Do While panel <= 50
            _currentPage2 = 1
            Do While _currentPage2 <= 50
                _selectedSlot = 1
                Do While _selectedSlot <= 10

                    If (Me._cellKinds(panel, _currentPage2, _selectedSlot) > 0) Then
                        Me.LayoutPartBoxes()
                        Me.ShowVisiblePieces()
                        i = _selectedSlot

                        ' The jump leaves all three loops with panel, _currentPage2 and
                        ' _selectedSlot still pointing at the found cell.
                        GoTo x1

                    End If
                    _selectedSlot = (_selectedSlot + 1)

                Loop
                _currentPage2 = (_currentPage2 + 1)
            Loop
            panel = (panel + 1)
        Loop
x1:
        ' When the loops end without a match, panel is 51, and all three indexes and
        ' _activePanelAlt fall back to 1.
        If panel > 50 Then
            panel = 1
            _selectedSlot = 1
            _currentPage2 = 1

            _activePanelAlt = 1
        End If

        If _currentPage2 > 50 Then
            panel = 1
            _selectedSlot = 1
            _currentPage2 = 1

            _activePanelAlt = 1
        End If

        If _selectedSlot > 10 Then
            panel = 1
            _selectedSlot = 1
            _currentPage2 = 1

            _activePanelAlt = 1
        End If

        _selectedSlot = 1

        Do While _selectedSlot <= 10

            ' A kind-1 slot gets its tiles and saved item images, and a kind-2 slot gets its tiles
            ' and a panel refresh; cells of any other kind are left alone.
            If (Me._cellKinds(panel, _currentPage2, _selectedSlot) = 1) Then

                _activePanelAlt = _selectedSlot

                Me.BuildTileGrid()

                Me.LoadSlotImages()

            End If

            If (Me._cellKinds(panel, _currentPage2, _selectedSlot) = 2) Then

                _activePanelAlt = _selectedSlot

                Me.BuildTileGrid()

                Me.RefreshPanel()

            End If

            _selectedSlot = (_selectedSlot + 1)

        Loop

        _selectedSlot = i

        ' A row value above 60 for the panel selects ApplyHighTolerance, and 60 or less selects
        ' ApplyLowTolerance.
        If Me._floatRowValues(Me.panel) > 60 Then
            Me.ApplyHighTolerance()
        Else
            Me.ApplyLowTolerance()
        End If

    End Sub

End Class
