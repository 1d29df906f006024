' Encodes a run of page bitmaps into _outputStream, handling one page per call of
' ExportBitmapToFile and ending the stream with a trailer once the pages run out. For each page,
' the red and green channels of up to 256 columns are sampled in eight 8-row bands of 8192 samples
' each. Every sample goes through a piecewise-linear curve onto 0 to 2047. The eleven bits of the
' eight bands are then regrouped into eleven planes of 8192 bytes, which are written plane after
' plane. Progress is kept in _writeOffset and _lastPageIndex: each page call advances
' _writeOffset, and the call that finds it past _lastPageIndex writes _sampleBufferB, closes the
' stream, resets the slot's counters and re-enables the form and its menus.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has the (Object, EventArgs) shape of an event handler, and neither parameter is read. Each
    ''' call does one unit of work. While _writeOffset is at most _lastPageIndex, it encodes page
    ''' _writeOffset and writes 11 * 8192 = 90112 bytes. Otherwise it writes the trailer and ends
    ''' the export. Example: with _writeOffset at 0 and _lastPageIndex at 2, the first three calls
    ''' write pages 0, 1 and 2, and the fourth call finishes the stream.
    ''' </summary>
    Private Sub ExportBitmapToFile(ByVal d As Object, ByVal e As EventArgs)
        Dim bitMask As Integer
        Dim plane As Integer
        ' The test is inclusive, so _lastPageIndex is the index of the last page to write, not a
        ' page count.
        If _writeOffset <= _lastPageIndex Then
            ' This bitmap takes the slot's tile width and cell height, but the lines below replace
            ' both the preview image and _outputBitmap with _pageBitmaps(_writeOffset). Every
            ' pixel read below therefore comes from the stored page bitmap, bounded by that
            ' bitmap's own size.
            _outputBitmap = New Bitmap(_tileWidths(_selectedSlot), _cellHeights3(_selectedSlot),
                                       Imaging.PixelFormat.Format24bppRgb)
            MainPreview.Image = _outputBitmap
            MainPreview.Image = _pageBitmaps(_writeOffset)
            ' Disposal comes only after the preview has been pointed at the page bitmap, so the
            ' control is never left holding the disposed one.
            _outputBitmap.Dispose()
            ' From here on, _outputBitmap is the page itself. Its Size, not the slot's tile width
            ' and cell height, bounds the sampling and the right-alignment further down.
            _outputBitmap = _pageBitmaps(_writeOffset)
            MainPreview.Image = _pageBitmaps(_writeOffset)
            ' Advanced before the page is encoded, so the next call takes the following page. Once
            ' it passes _lastPageIndex, the next call goes to the closing branch instead.
            _writeOffset += 1
            ' One array per 8-row strip of the page. Each is declared with upper bound 8192, so it
            ' holds 8193 entries, and only indexes 0 to 8191 are filled and read. Short is needed
            ' because the curve below maps samples up to 2047, which is past the byte range.
            Dim band0(8192) As Short
            Dim band1(8192) As Short
            Dim band2(8192) As Short
            Dim band3(8192) As Short
            Dim band4(8192) As Short
            Dim band5(8192) As Short
            Dim band6(8192) As Short
            Dim band7(8192) As Short
            Dim stepCount As Integer
            Dim passIndex As Byte

            ' _sampleIndex is the write position shared by all eight bands. Each innermost step
            ' stores two samples, so the 2 * 2 * 64 * 4 * 4 = 4096 steps of the nest fill exactly
            ' 8192 entries.
            _sampleIndex = 0
            ' Selects the row parity. With _blockRow 0 the row offsets are 0, 2, 4 and 6; with 1
            ' they are 1, 3, 5 and 7. Together with passIndex, this splits every band into four
            ' quarters of 2048 samples, numbered _blockRow * 2 + passIndex: even rows red-first,
            ' even rows green-first, odd rows red-first, odd rows green-first.
            For _blockRow = 0 To 1
                ' passIndex only changes the channel order inside each stored pair: pass 0 puts
                ' red first, pass 1 puts green first. Both passes read the same pixels, and blue
                ' is never read.
                For passIndex = 0 To 1
                    ' Steps through column groups of four, 64 groups covering columns 0 to 255.
                    ' Each group yields 4 row offsets * 4 columns * 2 channels = 32 samples, so
                    ' group g starts 32 * g entries into its quarter, and a width of w fills the
                    ' first 8 * w entries.
                    For _blockColumn = 0 To 255 Step 4
                        ' Adds the even part of the row offset. The full offset r = _blockRow +
                        ' _blockRow2 therefore covers 0 to 7 across the two outer passes.
                        For _blockRow2 = 0 To 7 Step 2
                            ' Worked position: _blockRow 1, passIndex 0, _blockColumn 8,
                            ' _blockRow2 2 and ColumnOffset 3 give quarter 2 (base 4096) + group 2
                            ' (64) + row step 1 (8) + column 3 (6). That is index 4174 for red and
                            ' 4175 for green, read from column 11 and, for band0, row 7 - 3 = 4.
                            For ColumnOffset = 0 To 3
                                stepCount += 1
                                ' The two branches are mirror images and differ only in which
                                ' channel lands on the even index.
                                If passIndex = 0 Then
                                    ' Columns at or past the width leave zeros, because the
                                    ' band arrays are new on every call.
                                    ' Only columns 0 to 255 are ever sampled.
                                    If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                                        ' Band k reads row 8k + 7 - r, so within each strip the
                                        ' offset r counts upward from the strip's bottom row. For
                                        ' band0, r 0 reads row 7 and r 7 reads row 0.
                                        CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 7 - (_blockRow + _blockRow2))
                                        band0(_sampleIndex) = CurrentPixel.R
                                        ' Band k is read only when the height exceeds 8k, and it
                                        ' then reads rows 8k to 8k + 7, so each band read needs
                                        ' all eight rows of its strip. Example: height 24 fills
                                        ' band0 to band2, while band3 to band7 keep their zeros.
                                        If _outputBitmap.Size.Height > 8 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 15 - (_blockRow + _blockRow2))
                                            band1(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 16 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 23 - (_blockRow + _blockRow2))
                                            band2(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 24 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 31 - (_blockRow + _blockRow2))
                                            band3(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 32 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 39 - (_blockRow + _blockRow2))
                                            band4(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 40 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 47 - (_blockRow + _blockRow2))
                                            band5(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 48 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 55 - (_blockRow + _blockRow2))
                                            band6(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 56 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 63 - (_blockRow + _blockRow2))
                                            band7(_sampleIndex) = CurrentPixel.R
                                        End If
                                    End If
                                    ' Advances even when the column is past the width. This keeps
                                    ' the index layout the same whatever the page width.
                                    _sampleIndex += 1
                                    ' Reads the same pixel positions as the block above, this time
                                    ' storing green into the odd index of the pair.
                                    If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                                        CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 7 - (_blockRow + _blockRow2))
                                        band0(_sampleIndex) = CurrentPixel.G
                                        If _outputBitmap.Size.Height > 8 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 15 - (_blockRow + _blockRow2))
                                            band1(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 16 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 23 - (_blockRow + _blockRow2))
                                            band2(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 24 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 31 - (_blockRow + _blockRow2))
                                            band3(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 32 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 39 - (_blockRow + _blockRow2))
                                            band4(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 40 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 47 - (_blockRow + _blockRow2))
                                            band5(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 48 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 55 - (_blockRow + _blockRow2))
                                            band6(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 56 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 63 - (_blockRow + _blockRow2))
                                            band7(_sampleIndex) = CurrentPixel.G
                                        End If
                                    End If
                                    ' After the pair, _sampleIndex has moved on by two, ready for
                                    ' the next column of the group.
                                    _sampleIndex += 1
                                Else
                                    ' Pass 1: green goes to the even index, from the same
                                    ' positions that pass 0 reads.
                                    If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                                        CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 7 - (_blockRow + _blockRow2))
                                        band0(_sampleIndex) = CurrentPixel.G
                                        If _outputBitmap.Size.Height > 8 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 15 - (_blockRow + _blockRow2))
                                            band1(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 16 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 23 - (_blockRow + _blockRow2))
                                            band2(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 24 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 31 - (_blockRow + _blockRow2))
                                            band3(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 32 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 39 - (_blockRow + _blockRow2))
                                            band4(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 40 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 47 - (_blockRow + _blockRow2))
                                            band5(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 48 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 55 - (_blockRow + _blockRow2))
                                            band6(_sampleIndex) = CurrentPixel.G
                                        End If
                                        If _outputBitmap.Size.Height > 56 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 63 - (_blockRow + _blockRow2))
                                            band7(_sampleIndex) = CurrentPixel.G
                                        End If
                                    End If
                                    _sampleIndex += 1
                                    ' Red goes to the odd index here, the reverse of pass 0. A
                                    ' consumer of the planes sees the channel order swap between
                                    ' the first and second quarter of each row parity.
                                    If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                                        CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 7 - (_blockRow + _blockRow2))
                                        band0(_sampleIndex) = CurrentPixel.R
                                        If _outputBitmap.Size.Height > 8 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 15 - (_blockRow + _blockRow2))
                                            band1(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 16 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 23 - (_blockRow + _blockRow2))
                                            band2(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 24 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 31 - (_blockRow + _blockRow2))
                                            band3(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 32 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 39 - (_blockRow + _blockRow2))
                                            band4(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 40 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 47 - (_blockRow + _blockRow2))
                                            band5(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 48 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 55 - (_blockRow + _blockRow2))
                                            band6(_sampleIndex) = CurrentPixel.R
                                        End If
                                        If _outputBitmap.Size.Height > 56 Then
                                            CurrentPixel = _outputBitmap.GetPixel((_blockColumn + ColumnOffset), 63 - (_blockRow + _blockRow2))
                                            band7(_sampleIndex) = CurrentPixel.R
                                        End If
                                    End If
                                    ' Same stride of two as pass 0, so each pass fills exactly
                                    ' 2048 entries of its row parity.
                                    _sampleIndex += 1
                                End If

                            Next
                        Next
                    Next
                Next
            Next

            ' Applies one fixed curve to every sample of every band, turning 0 to 255 into 0 to
            ' 2047 so each value fits the 11 bit planes below. The value is first lowered by 19,
            ' giving 0 to 236. Each 18-value range above 19 is then stretched with a rising slope.
            ' The If blocks are separate rather than ElseIf; this works because each mapped result
            ' lands above every range checked after it. _blockRow serves here only as a plain
            ' index.
            For _blockRow = 0 To 8191
                ' Example: a channel value of 150 becomes 131 here, falls in the 128 to 145 range,
                ' and ends as (131 - 127) * 8 + 506 = 538. A channel value of 20 becomes 1 and
                ' stays 1, since no range covers 1 to 19. Values at or below 19 all become 0.
                If band0(_blockRow) > 19 Then
                    band0(_blockRow) = band0(_blockRow) - 19
                Else
                    band0(_blockRow) = 0
                End If
                ' Only a channel value of 255 reaches 236, and it maps to 2047, the largest 11-bit
                ' value. This check runs first, so 2047 matches none of the ranges tested after
                ' it.
                If band0(_blockRow) = 236 Then
                    band0(_blockRow) = 2047
                End If
                ' Slope 24: 218 gives 1610 and 235 gives 2018. Each following block covers the
                ' next 18 values down with a smaller slope, and the top of each lower range lands
                ' on the base of the range above.
                If 236 > band0(_blockRow) And band0(_blockRow) > 217 Then
                    band0(_blockRow) = (band0(_blockRow) - 217) * 24 + 1586
                End If
                ' Slope 18: 200 gives 1280 and 217 gives (217 - 199) * 18 + 1262 = 1586, the base
                ' used by the range above.
                If 218 > band0(_blockRow) And band0(_blockRow) > 199 Then
                    band0(_blockRow) = (band0(_blockRow) - 199) * 18 + 1262
                End If
                ' Slope 14: 182 gives 1024 and 199 gives 1262.
                If 200 > band0(_blockRow) And band0(_blockRow) > 181 Then
                    band0(_blockRow) = (band0(_blockRow) - 181) * 14 + 1010
                End If
                ' Slope 11: 164 gives 823 and 181 gives 1010.
                If 182 > band0(_blockRow) And band0(_blockRow) > 163 Then
                    band0(_blockRow) = (band0(_blockRow) - 163) * 11 + 812
                End If
                ' Slope 9: 146 gives 659 and 163 gives 812.
                If 164 > band0(_blockRow) And band0(_blockRow) > 145 Then
                    band0(_blockRow) = (band0(_blockRow) - 145) * 9 + 650
                End If
                ' From here the slope drops by one per range: 8, 7, 6, 5, 4, 3 and 2. Here 128
                ' gives 514 and 145 gives 650.
                If 146 > band0(_blockRow) And band0(_blockRow) > 127 Then
                    band0(_blockRow) = (band0(_blockRow) - 127) * 8 + 506
                End If
                If 128 > band0(_blockRow) And band0(_blockRow) > 109 Then
                    band0(_blockRow) = (band0(_blockRow) - 109) * 7 + 380
                End If
                ' Slope 6: 92 gives 278 and 109 gives 380.
                If 110 > band0(_blockRow) And band0(_blockRow) > 91 Then
                    band0(_blockRow) = (band0(_blockRow) - 91) * 6 + 272
                End If
                If 92 > band0(_blockRow) And band0(_blockRow) > 73 Then
                    band0(_blockRow) = (band0(_blockRow) - 73) * 5 + 182
                End If
                If 74 > band0(_blockRow) And band0(_blockRow) > 55 Then
                    band0(_blockRow) = (band0(_blockRow) - 55) * 4 + 110
                End If
                ' Slope 3: 38 gives 59 and 55 gives 110.
                If 56 > band0(_blockRow) And band0(_blockRow) > 37 Then
                    band0(_blockRow) = (band0(_blockRow) - 37) * 3 + 56
                End If
                ' The lowest stretched range, slope 2: 20 gives 22 and 37 gives 56. Small values
                ' grow least and the top of the scale is stretched most.
                If 38 > band0(_blockRow) And band0(_blockRow) > 19 Then
                    band0(_blockRow) = (band0(_blockRow) - 19) * 2 + 20
                End If

                ' band1 to band7 below go through the same curve, step for step. A change to the
                ' curve has to be made in all eight copies, or the bands will disagree.
                If band1(_blockRow) > 19 Then
                    band1(_blockRow) = band1(_blockRow) - 19
                Else
                    band1(_blockRow) = 0
                End If
                If band1(_blockRow) = 236 Then
                    band1(_blockRow) = 2047
                End If
                If 236 > band1(_blockRow) And band1(_blockRow) > 217 Then
                    band1(_blockRow) = (band1(_blockRow) - 217) * 24 + 1586
                End If
                If 218 > band1(_blockRow) And band1(_blockRow) > 199 Then
                    band1(_blockRow) = (band1(_blockRow) - 199) * 18 + 1262
                End If
                If 200 > band1(_blockRow) And band1(_blockRow) > 181 Then
                    band1(_blockRow) = (band1(_blockRow) - 181) * 14 + 1010
                End If
                If 182 > band1(_blockRow) And band1(_blockRow) > 163 Then
                    band1(_blockRow) = (band1(_blockRow) - 163) * 11 + 812
                End If
                If 164 > band1(_blockRow) And band1(_blockRow) > 145 Then
                    band1(_blockRow) = (band1(_blockRow) - 145) * 9 + 650
                End If
                If 146 > band1(_blockRow) And band1(_blockRow) > 127 Then
                    band1(_blockRow) = (band1(_blockRow) - 127) * 8 + 506
                End If
                If 128 > band1(_blockRow) And band1(_blockRow) > 109 Then
                    band1(_blockRow) = (band1(_blockRow) - 109) * 7 + 380
                End If
                If 110 > band1(_blockRow) And band1(_blockRow) > 91 Then
                    band1(_blockRow) = (band1(_blockRow) - 91) * 6 + 272
                End If
                If 92 > band1(_blockRow) And band1(_blockRow) > 73 Then
                    band1(_blockRow) = (band1(_blockRow) - 73) * 5 + 182
                End If
                If 74 > band1(_blockRow) And band1(_blockRow) > 55 Then
                    band1(_blockRow) = (band1(_blockRow) - 55) * 4 + 110
                End If
                If 56 > band1(_blockRow) And band1(_blockRow) > 37 Then
                    band1(_blockRow) = (band1(_blockRow) - 37) * 3 + 56
                End If
                If 38 > band1(_blockRow) And band1(_blockRow) > 19 Then
                    band1(_blockRow) = (band1(_blockRow) - 19) * 2 + 20
                End If

                If band2(_blockRow) > 19 Then
                    band2(_blockRow) = band2(_blockRow) - 19
                Else
                    band2(_blockRow) = 0
                End If
                If band2(_blockRow) = 236 Then
                    band2(_blockRow) = 2047
                End If
                If 236 > band2(_blockRow) And band2(_blockRow) > 217 Then
                    band2(_blockRow) = (band2(_blockRow) - 217) * 24 + 1586
                End If
                If 218 > band2(_blockRow) And band2(_blockRow) > 199 Then
                    band2(_blockRow) = (band2(_blockRow) - 199) * 18 + 1262
                End If
                If 200 > band2(_blockRow) And band2(_blockRow) > 181 Then
                    band2(_blockRow) = (band2(_blockRow) - 181) * 14 + 1010
                End If
                If 182 > band2(_blockRow) And band2(_blockRow) > 163 Then
                    band2(_blockRow) = (band2(_blockRow) - 163) * 11 + 812
                End If
                If 164 > band2(_blockRow) And band2(_blockRow) > 145 Then
                    band2(_blockRow) = (band2(_blockRow) - 145) * 9 + 650
                End If
                If 146 > band2(_blockRow) And band2(_blockRow) > 127 Then
                    band2(_blockRow) = (band2(_blockRow) - 127) * 8 + 506
                End If
                If 128 > band2(_blockRow) And band2(_blockRow) > 109 Then
                    band2(_blockRow) = (band2(_blockRow) - 109) * 7 + 380
                End If
                If 110 > band2(_blockRow) And band2(_blockRow) > 91 Then
                    band2(_blockRow) = (band2(_blockRow) - 91) * 6 + 272
                End If
                If 92 > band2(_blockRow) And band2(_blockRow) > 73 Then
                    band2(_blockRow) = (band2(_blockRow) - 73) * 5 + 182
                End If
                If 74 > band2(_blockRow) And band2(_blockRow) > 55 Then
                    band2(_blockRow) = (band2(_blockRow) - 55) * 4 + 110
                End If
                If 56 > band2(_blockRow) And band2(_blockRow) > 37 Then
                    band2(_blockRow) = (band2(_blockRow) - 37) * 3 + 56
                End If
                If 38 > band2(_blockRow) And band2(_blockRow) > 19 Then
                    band2(_blockRow) = (band2(_blockRow) - 19) * 2 + 20
                End If

                If band3(_blockRow) > 19 Then
                    band3(_blockRow) = band3(_blockRow) - 19
                Else
                    band3(_blockRow) = 0
                End If
                If band3(_blockRow) = 236 Then
                    band3(_blockRow) = 2047
                End If
                If 236 > band3(_blockRow) And band3(_blockRow) > 217 Then
                    band3(_blockRow) = (band3(_blockRow) - 217) * 24 + 1586
                End If
                If 218 > band3(_blockRow) And band3(_blockRow) > 199 Then
                    band3(_blockRow) = (band3(_blockRow) - 199) * 18 + 1262
                End If
                If 200 > band3(_blockRow) And band3(_blockRow) > 181 Then
                    band3(_blockRow) = (band3(_blockRow) - 181) * 14 + 1010
                End If
                If 182 > band3(_blockRow) And band3(_blockRow) > 163 Then
                    band3(_blockRow) = (band3(_blockRow) - 163) * 11 + 812
                End If
                If 164 > band3(_blockRow) And band3(_blockRow) > 145 Then
                    band3(_blockRow) = (band3(_blockRow) - 145) * 9 + 650
                End If
                If 146 > band3(_blockRow) And band3(_blockRow) > 127 Then
                    band3(_blockRow) = (band3(_blockRow) - 127) * 8 + 506
                End If
                If 128 > band3(_blockRow) And band3(_blockRow) > 109 Then
                    band3(_blockRow) = (band3(_blockRow) - 109) * 7 + 380
                End If
                If 110 > band3(_blockRow) And band3(_blockRow) > 91 Then
                    band3(_blockRow) = (band3(_blockRow) - 91) * 6 + 272
                End If
                If 92 > band3(_blockRow) And band3(_blockRow) > 73 Then
                    band3(_blockRow) = (band3(_blockRow) - 73) * 5 + 182
                End If
                If 74 > band3(_blockRow) And band3(_blockRow) > 55 Then
                    band3(_blockRow) = (band3(_blockRow) - 55) * 4 + 110
                End If
                If 56 > band3(_blockRow) And band3(_blockRow) > 37 Then
                    band3(_blockRow) = (band3(_blockRow) - 37) * 3 + 56
                End If
                If 38 > band3(_blockRow) And band3(_blockRow) > 19 Then
                    band3(_blockRow) = (band3(_blockRow) - 19) * 2 + 20
                End If

                If band4(_blockRow) > 19 Then
                    band4(_blockRow) = band4(_blockRow) - 19
                Else
                    band4(_blockRow) = 0
                End If
                If band4(_blockRow) = 236 Then
                    band4(_blockRow) = 2047
                End If
                If 236 > band4(_blockRow) And band4(_blockRow) > 217 Then
                    band4(_blockRow) = (band4(_blockRow) - 217) * 24 + 1586
                End If
                If 218 > band4(_blockRow) And band4(_blockRow) > 199 Then
                    band4(_blockRow) = (band4(_blockRow) - 199) * 18 + 1262
                End If
                If 200 > band4(_blockRow) And band4(_blockRow) > 181 Then
                    band4(_blockRow) = (band4(_blockRow) - 181) * 14 + 1010
                End If
                If 182 > band4(_blockRow) And band4(_blockRow) > 163 Then
                    band4(_blockRow) = (band4(_blockRow) - 163) * 11 + 812
                End If
                If 164 > band4(_blockRow) And band4(_blockRow) > 145 Then
                    band4(_blockRow) = (band4(_blockRow) - 145) * 9 + 650
                End If
                If 146 > band4(_blockRow) And band4(_blockRow) > 127 Then
                    band4(_blockRow) = (band4(_blockRow) - 127) * 8 + 506
                End If
                If 128 > band4(_blockRow) And band4(_blockRow) > 109 Then
                    band4(_blockRow) = (band4(_blockRow) - 109) * 7 + 380
                End If
                If 110 > band4(_blockRow) And band4(_blockRow) > 91 Then
                    band4(_blockRow) = (band4(_blockRow) - 91) * 6 + 272
                End If
                If 92 > band4(_blockRow) And band4(_blockRow) > 73 Then
                    band4(_blockRow) = (band4(_blockRow) - 73) * 5 + 182
                End If
                If 74 > band4(_blockRow) And band4(_blockRow) > 55 Then
                    band4(_blockRow) = (band4(_blockRow) - 55) * 4 + 110
                End If
                If 56 > band4(_blockRow) And band4(_blockRow) > 37 Then
                    band4(_blockRow) = (band4(_blockRow) - 37) * 3 + 56
                End If
                If 38 > band4(_blockRow) And band4(_blockRow) > 19 Then
                    band4(_blockRow) = (band4(_blockRow) - 19) * 2 + 20
                End If

                If band5(_blockRow) > 19 Then
                    band5(_blockRow) = band5(_blockRow) - 19
                Else
                    band5(_blockRow) = 0
                End If
                If band5(_blockRow) = 236 Then
                    band5(_blockRow) = 2047
                End If
                If 236 > band5(_blockRow) And band5(_blockRow) > 217 Then
                    band5(_blockRow) = (band5(_blockRow) - 217) * 24 + 1586
                End If
                If 218 > band5(_blockRow) And band5(_blockRow) > 199 Then
                    band5(_blockRow) = (band5(_blockRow) - 199) * 18 + 1262
                End If
                If 200 > band5(_blockRow) And band5(_blockRow) > 181 Then
                    band5(_blockRow) = (band5(_blockRow) - 181) * 14 + 1010
                End If
                If 182 > band5(_blockRow) And band5(_blockRow) > 163 Then
                    band5(_blockRow) = (band5(_blockRow) - 163) * 11 + 812
                End If
                If 164 > band5(_blockRow) And band5(_blockRow) > 145 Then
                    band5(_blockRow) = (band5(_blockRow) - 145) * 9 + 650
                End If
                If 146 > band5(_blockRow) And band5(_blockRow) > 127 Then
                    band5(_blockRow) = (band5(_blockRow) - 127) * 8 + 506
                End If
                If 128 > band5(_blockRow) And band5(_blockRow) > 109 Then
                    band5(_blockRow) = (band5(_blockRow) - 109) * 7 + 380
                End If
                If 110 > band5(_blockRow) And band5(_blockRow) > 91 Then
                    band5(_blockRow) = (band5(_blockRow) - 91) * 6 + 272
                End If
                If 92 > band5(_blockRow) And band5(_blockRow) > 73 Then
                    band5(_blockRow) = (band5(_blockRow) - 73) * 5 + 182
                End If
                If 74 > band5(_blockRow) And band5(_blockRow) > 55 Then
                    band5(_blockRow) = (band5(_blockRow) - 55) * 4 + 110
                End If
                If 56 > band5(_blockRow) And band5(_blockRow) > 37 Then
                    band5(_blockRow) = (band5(_blockRow) - 37) * 3 + 56
                End If
                If 38 > band5(_blockRow) And band5(_blockRow) > 19 Then
                    band5(_blockRow) = (band5(_blockRow) - 19) * 2 + 20
                End If

                If band6(_blockRow) > 19 Then
                    band6(_blockRow) = band6(_blockRow) - 19
                Else
                    band6(_blockRow) = 0
                End If
                If band6(_blockRow) = 236 Then
                    band6(_blockRow) = 2047
                End If
                If 236 > band6(_blockRow) And band6(_blockRow) > 217 Then
                    band6(_blockRow) = (band6(_blockRow) - 217) * 24 + 1586
                End If
                If 218 > band6(_blockRow) And band6(_blockRow) > 199 Then
                    band6(_blockRow) = (band6(_blockRow) - 199) * 18 + 1262
                End If
                If 200 > band6(_blockRow) And band6(_blockRow) > 181 Then
                    band6(_blockRow) = (band6(_blockRow) - 181) * 14 + 1010
                End If
                If 182 > band6(_blockRow) And band6(_blockRow) > 163 Then
                    band6(_blockRow) = (band6(_blockRow) - 163) * 11 + 812
                End If
                If 164 > band6(_blockRow) And band6(_blockRow) > 145 Then
                    band6(_blockRow) = (band6(_blockRow) - 145) * 9 + 650
                End If
                If 146 > band6(_blockRow) And band6(_blockRow) > 127 Then
                    band6(_blockRow) = (band6(_blockRow) - 127) * 8 + 506
                End If
                If 128 > band6(_blockRow) And band6(_blockRow) > 109 Then
                    band6(_blockRow) = (band6(_blockRow) - 109) * 7 + 380
                End If
                If 110 > band6(_blockRow) And band6(_blockRow) > 91 Then
                    band6(_blockRow) = (band6(_blockRow) - 91) * 6 + 272
                End If
                If 92 > band6(_blockRow) And band6(_blockRow) > 73 Then
                    band6(_blockRow) = (band6(_blockRow) - 73) * 5 + 182
                End If
                If 74 > band6(_blockRow) And band6(_blockRow) > 55 Then
                    band6(_blockRow) = (band6(_blockRow) - 55) * 4 + 110
                End If
                If 56 > band6(_blockRow) And band6(_blockRow) > 37 Then
                    band6(_blockRow) = (band6(_blockRow) - 37) * 3 + 56
                End If
                If 38 > band6(_blockRow) And band6(_blockRow) > 19 Then
                    band6(_blockRow) = (band6(_blockRow) - 19) * 2 + 20
                End If

                If band7(_blockRow) > 19 Then
                    band7(_blockRow) = band7(_blockRow) - 19
                Else
                    band7(_blockRow) = 0
                End If
                If band7(_blockRow) = 236 Then
                    band7(_blockRow) = 2047
                End If
                If 236 > band7(_blockRow) And band7(_blockRow) > 217 Then
                    band7(_blockRow) = (band7(_blockRow) - 217) * 24 + 1586
                End If
                If 218 > band7(_blockRow) And band7(_blockRow) > 199 Then
                    band7(_blockRow) = (band7(_blockRow) - 199) * 18 + 1262
                End If
                If 200 > band7(_blockRow) And band7(_blockRow) > 181 Then
                    band7(_blockRow) = (band7(_blockRow) - 181) * 14 + 1010
                End If
                If 182 > band7(_blockRow) And band7(_blockRow) > 163 Then
                    band7(_blockRow) = (band7(_blockRow) - 163) * 11 + 812
                End If
                If 164 > band7(_blockRow) And band7(_blockRow) > 145 Then
                    band7(_blockRow) = (band7(_blockRow) - 145) * 9 + 650
                End If
                If 146 > band7(_blockRow) And band7(_blockRow) > 127 Then
                    band7(_blockRow) = (band7(_blockRow) - 127) * 8 + 506
                End If
                If 128 > band7(_blockRow) And band7(_blockRow) > 109 Then
                    band7(_blockRow) = (band7(_blockRow) - 109) * 7 + 380
                End If
                If 110 > band7(_blockRow) And band7(_blockRow) > 91 Then
                    band7(_blockRow) = (band7(_blockRow) - 91) * 6 + 272
                End If
                If 92 > band7(_blockRow) And band7(_blockRow) > 73 Then
                    band7(_blockRow) = (band7(_blockRow) - 73) * 5 + 182
                End If
                If 74 > band7(_blockRow) And band7(_blockRow) > 55 Then
                    band7(_blockRow) = (band7(_blockRow) - 55) * 4 + 110
                End If
                If 56 > band7(_blockRow) And band7(_blockRow) > 37 Then
                    band7(_blockRow) = (band7(_blockRow) - 37) * 3 + 56
                End If
                If 38 > band7(_blockRow) And band7(_blockRow) > 19 Then
                    band7(_blockRow) = (band7(_blockRow) - 19) * 2 + 20
                End If
            Next


            ' Every _bitPlanes entry is built by adding bit weights, so all entries must start at
            ' zero on each page. Columns 0 to 11 are cleared, although only planes 0 to 10 are
            ' filled.
            For ColumnOffset = 0 To 11
                For _blockRow2 = 0 To 8191
                    _bitPlanes(_blockRow2, ColumnOffset) = 0
                Next
            Next
            ' Cleared so that entries of _outputBuffer outside the right-aligned copy are zero and
            ' nothing from the previous page remains.
            Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
            bitMask = 0
            plane = 0
            ' Transposes the data. For sample i and plane p, bit k of _bitPlanes(i, p) is bit p of
            ' band k. Eight bands fill eight bits, so every entry lies between 0 and 255, and the
            ' eleven planes hold the 11 bits of the curve's output.
            For _blockRow2 = 0 To 8191

                ' bitMask becomes 2 ^ plane, from 1 for plane 0 up to 1024 for plane 10. It picks
                ' that one bit out of each band value.
                For plane = 0 To 10
                    bitMask = 0
                    If plane = 0 Then bitMask = 1
                    If plane = 1 Then bitMask = 2
                    If plane = 2 Then bitMask = 4
                    If plane = 3 Then bitMask = 8
                    If plane = 4 Then bitMask = 16
                    If plane = 5 Then bitMask = 32
                    If plane = 6 Then bitMask = 64
                    If plane = 7 Then bitMask = 128
                    If plane = 8 Then bitMask = 256
                    If plane = 9 Then bitMask = 512
                    If plane = 10 Then bitMask = 1024

                    ' The masked Short is used directly as the condition here; nonzero counts as
                    ' True, the same test the other bands write as <> 0. Example: 538 has bits 1,
                    ' 3, 4 and 9 set, so band0 adds 1 to planes 1, 3, 4 and 9 of this sample and
                    ' nothing to the others.
                    If (band0(_blockRow2) And bitMask) Then
                        _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 1
                    End If
                    ' Band k adds 2 ^ k, so band1's bit becomes bit 1 of the byte and band7's bit
                    ' becomes bit 7. A sample with 2047 in every band gives 255 in every plane.
                    If (band1(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 2
                    End If
                    If (band2(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 4
                    End If
                    If (band3(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 8
                    End If
                    If (band4(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 16
                    End If
                    If (band5(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 32
                    End If
                    If (band6(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 64
                    End If
                    If (band7(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, plane) = _bitPlanes(_blockRow2, plane) + 128
                    End If
                Next
            Next
            ' Each 2048-entry quarter is right-aligned in _outputBuffer: its first width * 8
            ' entries are copied to offset 2048 - width * 8. Example: with width 128, entries
            ' 0..1023 go to 1024..2047, and entries 2048..3071 go to 3072..4095. Widths past
            ' 256 are taken as 256, since only columns 0 to 255 are sampled. Entries below the
            ' offset in each quarter stay zero, as the buffer is cleared first.
            Dim quarterLength As Integer = Math.Min(_outputBitmap.Size.Width * 8, 2048)
            ' Copies each of the four 2048-entry quarters into its own quarter of _outputBuffer,
            ' shifted right by 2048 - quarterLength. At width 256, quarterLength is 2048 and the
            ' copy is one to one.
            For plane = 0 To 10
                For _blockColumn = 0 To quarterLength - 1
                    ' Quarter 0: even row offsets with red first.
                    _outputBuffer(_blockColumn + (2048 - quarterLength), plane) = _bitPlanes(_blockColumn, plane)
                Next
                ' Quarter 1: even row offsets with green first.
                For _blockColumn = 2048 To quarterLength + 2048 - 1
                    _outputBuffer(_blockColumn + (2048 - quarterLength), plane) = _bitPlanes(_blockColumn, plane)
                Next
                ' Quarter 2: odd row offsets with red first.
                For _blockColumn = 4096 To quarterLength + 4096 - 1
                    _outputBuffer(_blockColumn + (2048 - quarterLength), plane) = _bitPlanes(_blockColumn, plane)
                Next
                ' Quarter 3: odd row offsets with green first.
                For _blockColumn = 6144 To quarterLength + 6144 - 1
                    _outputBuffer(_blockColumn + (2048 - quarterLength), plane) = _bitPlanes(_blockColumn, plane)
                Next
            Next

            ' Written plane by plane: all 8192 bytes of plane 0, then plane 1, up to plane 10.
            ' Each page therefore adds 90112 bytes in this order. WriteByte takes a Byte, and the
            ' sums above keep every entry at 255 or below.
            For plane = 0 To 10
                For _blockRow = 0 To 8191
                    _outputStream.WriteByte(_outputBuffer(_blockRow, plane))
                Next
            Next

        Else
            ' Reached on the first call after the last page. Appends entries 0 to 1023 of
            ' _sampleBufferB after all the page data.
            For _blockRow = 0 To 1023
                _outputStream.WriteByte(_sampleBufferB(_blockRow))
            Next
            ' Flushing before Close ensures the buffered page bytes and the trailer reach the
            ' stream before the form is unlocked.
            _outputStream.Flush()
            _outputStream.Close()
            ' Clears the selected slot's page count, id and _gridShortsM entry.
            _pageCounts(_selectedSlot) = 0
            MyBase.Enabled = True
            _pageIds(_selectedSlot) = 0
            ' _writeOffset keeps its value past the old last index. Both it and _lastPageIndex
            ' must be set again before pages can be written, or the next call comes straight back
            ' to this branch.
            _lastPageIndex = 0
            _gridShortsM(_selectedSlot) = 0
            ' Turns WaitTimer off after the stream is closed, alongside re-enabling the form,
            ' footer, tool strip and menu strip.
            WaitTimer.Enabled = False
            FooterPanel.Enabled = True
            MainToolStrip.Enabled = True
            TopMenuStrip.Enabled = True
            ' With _closeAfterExport set, the form is centred and then closed after a pause.
            If _closeAfterExport = True Then
                CenterToScreen()
                ' Blocks the calling thread for 500 milliseconds between centring and Close.
                System.Threading.Thread.Sleep(500)
                Close()

            End If
        End If
    End Sub


End Class
