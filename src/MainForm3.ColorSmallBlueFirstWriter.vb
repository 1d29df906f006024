' Turns the top-left area of the form's source picture, up to 128 columns by 64 rows, into packed
' bit-plane bytes and writes them to _outputStream. Each pixel's blue, red and green channels are
' read into eight arrays, one per 8-row band. Every sample is then pushed through a
' piecewise-linear curve into the range 0 to 2047. Next, either all eleven bits of each sample are
' split into planes, or the samples are thresholded into a single plane. In each plane byte, bit k
' comes from band k+1. The method works through form-level fields (_sourceBitmap, _bitPlanes,
' _outputBuffer, _outputStream, several loop counters), which must be set up before it is called,
' and it sets _isComplete at the end.
Option Strict Off
Option Explicit On
Partial Public Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in three stages: sample the picture into local band arrays, remap each sample through
    ''' the curve, then pack the bands into bytes and stream them. The fields _blockColumn,
    ''' _blockRow, _blockRow2 and ColumnOffset are reused as loop counters in several stages, so
    ''' they hold end-of-loop values after the call. The function has no Return statement, so it
    ''' yields Nothing; callers can tell it finished only through _isComplete.
    ''' </summary>
    Public Function ExportDitheredBitmap2()
        ' From here on every read and size check uses _sourceBitmap, because _outputBitmap
        ' refers to it.
        _outputBitmap = _sourceBitmap


        Dim bitMask, bitIndex As Integer
        ' i1 holds rows 0 to 7, i2 rows 8 to 15, and so on up to i8 for rows 56 to 63. Because the
        ' arrays are new locals on every call, any slot that is never sampled stays 0. Only
        ' indices 0 to 4095 are filled and read. Int16 is needed because the curve produces values
        ' up to 2047, which would not fit in a byte.
        Dim i1(4096), i2(4096), i3(4096), i4(4096), i5(4096), i6(4096), i7(4096), i8(4096) As Int16
        ' Picks the channel pair for each half of a column: pass 0 stores blue then red, and pass
        ' 1 stores red then green.
        Dim colorPass As Byte
        ' This must be reset here because the clearing loop further down uses ColumnOffset as its
        ' counter and leaves it at 12. A stale value would shift every GetPixel column.
        ColumnOffset = 0
        ' Stays 0 for the whole sampling stage, so each band starts at its own fixed base row.
        ' Later it is reused as a slot counter.
        _blockRow = 0
        ' The running slot position shared by all eight arrays. It advances once per stored
        ' channel and ends at 4096.
        _sampleIndex = 0
        ' Each column fills 32 consecutive slots, with 16 from pass 0 and 16 from pass 1, so
        ' column c owns slots 32c to 32c+31. For example, column 3 owns slots 96 to 127. The copy
        ' stage depends on this layout when it keeps only the first width*32 slots.
        For _blockColumn = 0 To 127
            For colorPass = 0 To 1
                ' For in-band step r, band k reads row 8k+7-r. Step r=0 is therefore the bottom
                ' row of each band and r=7 the top row, so rows are stored bottom-up.
                For _blockRow2 = 0 To 7

                    If colorPass = 0 Then
                        ' A column beyond the picture width skips all reads and leaves zeros in
                        ' every band. The slot index still advances, so each column keeps exactly
                        ' 32 slots.
                        If _blockColumn < _outputBitmap.Size.Width Then
                            ' The first band is read without a height check, so the code relies on
                            ' the picture having at least 8 rows.
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (7 - (_blockRow + _blockRow2)))
                            i1(_sampleIndex) = CurrentPixel.B
                            ' A row of a band is sampled only when it lies inside the picture;
                            ' otherwise its sample stays 0. Rows past 63 are never read.
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (15 - (_blockRow + _blockRow2)))
                                i2(_sampleIndex) = CurrentPixel.B
                            End If
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (23 - (_blockRow + _blockRow2)))
                                i3(_sampleIndex) = CurrentPixel.B
                            End If
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (31 - (_blockRow + _blockRow2)))
                                i4(_sampleIndex) = CurrentPixel.B
                            End If
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (39 - (_blockRow + _blockRow2)))
                                i5(_sampleIndex) = CurrentPixel.B
                            End If
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (47 - (_blockRow + _blockRow2)))
                                i6(_sampleIndex) = CurrentPixel.B
                            End If
                            ' Worked example for a picture 50 rows high: this band passes the
                            ' check only when r is 6 or 7, reading rows 49 and 48. The next band
                            ' never passes, because 63-r is always at least 56.
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (55 - (_blockRow + _blockRow2)))
                                i7(_sampleIndex) = CurrentPixel.B
                            End If
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (63 - (_blockRow + _blockRow2)))
                                i8(_sampleIndex) = CurrentPixel.B
                            End If
                        End If
                        ' Moves to the neighbouring slot so the same pixel's red channel lands
                        ' next to its blue.
                        _sampleIndex = _sampleIndex + 1
                        If _blockColumn < _outputBitmap.Size.Width Then
                            ' The same pixel is fetched again with a separate GetPixel call for
                            ' each channel stored.
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (7 - (_blockRow + _blockRow2)))
                            i1(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (15 - (_blockRow + _blockRow2)))
                                i2(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (23 - (_blockRow + _blockRow2)))
                                i3(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (31 - (_blockRow + _blockRow2)))
                                i4(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (39 - (_blockRow + _blockRow2)))
                                i5(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (47 - (_blockRow + _blockRow2)))
                                i6(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (55 - (_blockRow + _blockRow2)))
                                i7(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (63 - (_blockRow + _blockRow2)))
                                i8(_sampleIndex) = CurrentPixel.R
                            End If
                        End If
                        ' After the blue/red pair, the index moves on to the next in-band row's
                        ' pair.
                        _sampleIndex = _sampleIndex + 1
                    Else
                        ' In pass 1, red is stored again, this time paired with green. Red
                        ' therefore appears twice per pixel, once in each 16-slot half of the
                        ' column.
                        If _blockColumn < _outputBitmap.Size.Width Then
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (7 - (_blockRow + _blockRow2)))
                            i1(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (15 - (_blockRow + _blockRow2)))
                                i2(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (23 - (_blockRow + _blockRow2)))
                                i3(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (31 - (_blockRow + _blockRow2)))
                                i4(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (39 - (_blockRow + _blockRow2)))
                                i5(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (47 - (_blockRow + _blockRow2)))
                                i6(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (55 - (_blockRow + _blockRow2)))
                                i7(_sampleIndex) = CurrentPixel.R
                            End If
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (63 - (_blockRow + _blockRow2)))
                                i8(_sampleIndex) = CurrentPixel.R
                            End If
                        End If
                        _sampleIndex = _sampleIndex + 1
                        ' The green read follows the same width and height checks as red, so the
                        ' slot pairs stay aligned across all eight bands.
                        If _blockColumn < _outputBitmap.Size.Width Then
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (7 - (_blockRow + _blockRow2)))
                            i1(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (15 - (_blockRow + _blockRow2)))
                                i2(_sampleIndex) = CurrentPixel.G
                            End If
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (23 - (_blockRow + _blockRow2)))
                                i3(_sampleIndex) = CurrentPixel.G
                            End If
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (31 - (_blockRow + _blockRow2)))
                                i4(_sampleIndex) = CurrentPixel.G
                            End If
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (39 - (_blockRow + _blockRow2)))
                                i5(_sampleIndex) = CurrentPixel.G
                            End If
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (47 - (_blockRow + _blockRow2)))
                                i6(_sampleIndex) = CurrentPixel.G
                            End If
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (55 - (_blockRow + _blockRow2)))
                                i7(_sampleIndex) = CurrentPixel.G
                            End If
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, (63 - (_blockRow + _blockRow2)))
                                i8(_sampleIndex) = CurrentPixel.G
                            End If
                        End If
                        ' When both passes finish for a column, the index sits at 32(c+1), the
                        ' first slot of the next column.
                        _sampleIndex = _sampleIndex + 1
                    End If
                Next _blockRow2
            Next colorPass
        Next _blockColumn
        ' Here _blockRow serves as the slot index 0 to 4095. The curve first subtracts 19 and
        ' clamps at 0, giving 0 to 236. Values 0 to 19 then pass through unchanged. Values 20 to
        ' 235 fall into twelve 18-wide segments with slopes rising from 2 to 24, and 236 becomes
        ' 2047. The result always fits in eleven bits.
        For _blockRow = 0 To 4095
            ' Worked example: a raw 150 becomes 131 and lands in the 128-to-145 segment, giving
            ' (131-127)*8+506 = 538.
            If i1(_blockRow) > 19 Then i1(_blockRow) = i1(_blockRow) - 19 Else i1(_blockRow) = 0
            ' The checks run from the highest segment down. Each segment's output lies above every
            ' input range tested after it, so a value is converted at most once. For example, the
            ' 38-to-55 segment yields 59 to 110, beyond the 20-to-37 range checked last. Testing
            ' the segments in ascending order would remap values repeatedly.
            If i1(_blockRow) = 236 Then i1(_blockRow) = 2047
            ' The segments join end to end: 217 maps to 1586 via the segment below, 218 maps to
            ' 1610 here, and 235 maps to 2018 just under the 2047 top.
            If 236 > i1(_blockRow) And i1(_blockRow) > 217 Then i1(_blockRow) = ((i1(_blockRow) - 217) * 24) + 1586
            If 218 > i1(_blockRow) And i1(_blockRow) > 199 Then i1(_blockRow) = ((i1(_blockRow) - 199) * 18) + 1262
            If 200 > i1(_blockRow) And i1(_blockRow) > 181 Then i1(_blockRow) = ((i1(_blockRow) - 181) * 14) + 1010
            If 182 > i1(_blockRow) And i1(_blockRow) > 163 Then i1(_blockRow) = ((i1(_blockRow) - 163) * 11) + 812
            If 164 > i1(_blockRow) And i1(_blockRow) > 145 Then i1(_blockRow) = ((i1(_blockRow) - 145) * 9) + 650
            If 146 > i1(_blockRow) And i1(_blockRow) > 127 Then i1(_blockRow) = ((i1(_blockRow) - 127) * 8) + 506
            If 128 > i1(_blockRow) And i1(_blockRow) > 109 Then i1(_blockRow) = ((i1(_blockRow) - 109) * 7) + 380
            If 110 > i1(_blockRow) And i1(_blockRow) > 91 Then i1(_blockRow) = ((i1(_blockRow) - 91) * 6) + 272
            If 92 > i1(_blockRow) And i1(_blockRow) > 73 Then i1(_blockRow) = ((i1(_blockRow) - 73) * 5) + 182
            If 74 > i1(_blockRow) And i1(_blockRow) > 55 Then i1(_blockRow) = ((i1(_blockRow) - 55) * 4) + 110
            If 56 > i1(_blockRow) And i1(_blockRow) > 37 Then i1(_blockRow) = ((i1(_blockRow) - 37) * 3) + 56
            ' The lowest segment maps 20 to 37 onto 22 to 56. For example, 21 becomes (21-19)*2+20
            ' = 24.
            If 38 > i1(_blockRow) And i1(_blockRow) > 19 Then i1(_blockRow) = ((i1(_blockRow) - 19) * 2) + 20

            ' Each band array goes through the identical curve, so equal channel values produce
            ' equal codes in every band.
            If i2(_blockRow) > 19 Then i2(_blockRow) = i2(_blockRow) - 19 Else i2(_blockRow) = 0
            If i2(_blockRow) = 236 Then i2(_blockRow) = 2047
            If 236 > i2(_blockRow) And i2(_blockRow) > 217 Then i2(_blockRow) = ((i2(_blockRow) - 217) * 24) + 1586
            If 218 > i2(_blockRow) And i2(_blockRow) > 199 Then i2(_blockRow) = ((i2(_blockRow) - 199) * 18) + 1262
            If 200 > i2(_blockRow) And i2(_blockRow) > 181 Then i2(_blockRow) = ((i2(_blockRow) - 181) * 14) + 1010
            If 182 > i2(_blockRow) And i2(_blockRow) > 163 Then i2(_blockRow) = ((i2(_blockRow) - 163) * 11) + 812
            If 164 > i2(_blockRow) And i2(_blockRow) > 145 Then i2(_blockRow) = ((i2(_blockRow) - 145) * 9) + 650
            If 146 > i2(_blockRow) And i2(_blockRow) > 127 Then i2(_blockRow) = ((i2(_blockRow) - 127) * 8) + 506
            If 128 > i2(_blockRow) And i2(_blockRow) > 109 Then i2(_blockRow) = ((i2(_blockRow) - 109) * 7) + 380
            If 110 > i2(_blockRow) And i2(_blockRow) > 91 Then i2(_blockRow) = ((i2(_blockRow) - 91) * 6) + 272
            If 92 > i2(_blockRow) And i2(_blockRow) > 73 Then i2(_blockRow) = ((i2(_blockRow) - 73) * 5) + 182
            If 74 > i2(_blockRow) And i2(_blockRow) > 55 Then i2(_blockRow) = ((i2(_blockRow) - 55) * 4) + 110
            If 56 > i2(_blockRow) And i2(_blockRow) > 37 Then i2(_blockRow) = ((i2(_blockRow) - 37) * 3) + 56
            If 38 > i2(_blockRow) And i2(_blockRow) > 19 Then i2(_blockRow) = ((i2(_blockRow) - 19) * 2) + 20

            If i3(_blockRow) > 19 Then i3(_blockRow) = i3(_blockRow) - 19 Else i3(_blockRow) = 0
            If i3(_blockRow) = 236 Then i3(_blockRow) = 2047
            If 236 > i3(_blockRow) And i3(_blockRow) > 217 Then i3(_blockRow) = ((i3(_blockRow) - 217) * 24) + 1586
            If 218 > i3(_blockRow) And i3(_blockRow) > 199 Then i3(_blockRow) = ((i3(_blockRow) - 199) * 18) + 1262
            If 200 > i3(_blockRow) And i3(_blockRow) > 181 Then i3(_blockRow) = ((i3(_blockRow) - 181) * 14) + 1010
            If 182 > i3(_blockRow) And i3(_blockRow) > 163 Then i3(_blockRow) = ((i3(_blockRow) - 163) * 11) + 812
            If 164 > i3(_blockRow) And i3(_blockRow) > 145 Then i3(_blockRow) = ((i3(_blockRow) - 145) * 9) + 650
            If 146 > i3(_blockRow) And i3(_blockRow) > 127 Then i3(_blockRow) = ((i3(_blockRow) - 127) * 8) + 506
            If 128 > i3(_blockRow) And i3(_blockRow) > 109 Then i3(_blockRow) = ((i3(_blockRow) - 109) * 7) + 380
            If 110 > i3(_blockRow) And i3(_blockRow) > 91 Then i3(_blockRow) = ((i3(_blockRow) - 91) * 6) + 272
            If 92 > i3(_blockRow) And i3(_blockRow) > 73 Then i3(_blockRow) = ((i3(_blockRow) - 73) * 5) + 182
            If 74 > i3(_blockRow) And i3(_blockRow) > 55 Then i3(_blockRow) = ((i3(_blockRow) - 55) * 4) + 110
            If 56 > i3(_blockRow) And i3(_blockRow) > 37 Then i3(_blockRow) = ((i3(_blockRow) - 37) * 3) + 56
            If 38 > i3(_blockRow) And i3(_blockRow) > 19 Then i3(_blockRow) = ((i3(_blockRow) - 19) * 2) + 20

            If i4(_blockRow) > 19 Then i4(_blockRow) = i4(_blockRow) - 19 Else i4(_blockRow) = 0
            If i4(_blockRow) = 236 Then i4(_blockRow) = 2047
            If 236 > i4(_blockRow) And i4(_blockRow) > 217 Then i4(_blockRow) = ((i4(_blockRow) - 217) * 24) + 1586
            If 218 > i4(_blockRow) And i4(_blockRow) > 199 Then i4(_blockRow) = ((i4(_blockRow) - 199) * 18) + 1262
            If 200 > i4(_blockRow) And i4(_blockRow) > 181 Then i4(_blockRow) = ((i4(_blockRow) - 181) * 14) + 1010
            If 182 > i4(_blockRow) And i4(_blockRow) > 163 Then i4(_blockRow) = ((i4(_blockRow) - 163) * 11) + 812
            If 164 > i4(_blockRow) And i4(_blockRow) > 145 Then i4(_blockRow) = ((i4(_blockRow) - 145) * 9) + 650
            If 146 > i4(_blockRow) And i4(_blockRow) > 127 Then i4(_blockRow) = ((i4(_blockRow) - 127) * 8) + 506
            If 128 > i4(_blockRow) And i4(_blockRow) > 109 Then i4(_blockRow) = ((i4(_blockRow) - 109) * 7) + 380
            If 110 > i4(_blockRow) And i4(_blockRow) > 91 Then i4(_blockRow) = ((i4(_blockRow) - 91) * 6) + 272
            If 92 > i4(_blockRow) And i4(_blockRow) > 73 Then i4(_blockRow) = ((i4(_blockRow) - 73) * 5) + 182
            If 74 > i4(_blockRow) And i4(_blockRow) > 55 Then i4(_blockRow) = ((i4(_blockRow) - 55) * 4) + 110
            If 56 > i4(_blockRow) And i4(_blockRow) > 37 Then i4(_blockRow) = ((i4(_blockRow) - 37) * 3) + 56
            If 38 > i4(_blockRow) And i4(_blockRow) > 19 Then i4(_blockRow) = ((i4(_blockRow) - 19) * 2) + 20

            If i5(_blockRow) > 19 Then i5(_blockRow) = i5(_blockRow) - 19 Else i5(_blockRow) = 0
            If i5(_blockRow) = 236 Then i5(_blockRow) = 2047
            If 236 > i5(_blockRow) And i5(_blockRow) > 217 Then i5(_blockRow) = ((i5(_blockRow) - 217) * 24) + 1586
            If 218 > i5(_blockRow) And i5(_blockRow) > 199 Then i5(_blockRow) = ((i5(_blockRow) - 199) * 18) + 1262
            If 200 > i5(_blockRow) And i5(_blockRow) > 181 Then i5(_blockRow) = ((i5(_blockRow) - 181) * 14) + 1010
            If 182 > i5(_blockRow) And i5(_blockRow) > 163 Then i5(_blockRow) = ((i5(_blockRow) - 163) * 11) + 812
            If 164 > i5(_blockRow) And i5(_blockRow) > 145 Then i5(_blockRow) = ((i5(_blockRow) - 145) * 9) + 650
            If 146 > i5(_blockRow) And i5(_blockRow) > 127 Then i5(_blockRow) = ((i5(_blockRow) - 127) * 8) + 506
            If 128 > i5(_blockRow) And i5(_blockRow) > 109 Then i5(_blockRow) = ((i5(_blockRow) - 109) * 7) + 380
            If 110 > i5(_blockRow) And i5(_blockRow) > 91 Then i5(_blockRow) = ((i5(_blockRow) - 91) * 6) + 272
            If 92 > i5(_blockRow) And i5(_blockRow) > 73 Then i5(_blockRow) = ((i5(_blockRow) - 73) * 5) + 182
            If 74 > i5(_blockRow) And i5(_blockRow) > 55 Then i5(_blockRow) = ((i5(_blockRow) - 55) * 4) + 110
            If 56 > i5(_blockRow) And i5(_blockRow) > 37 Then i5(_blockRow) = ((i5(_blockRow) - 37) * 3) + 56
            If 38 > i5(_blockRow) And i5(_blockRow) > 19 Then i5(_blockRow) = ((i5(_blockRow) - 19) * 2) + 20

            If i6(_blockRow) > 19 Then i6(_blockRow) = i6(_blockRow) - 19 Else i6(_blockRow) = 0
            If i6(_blockRow) = 236 Then i6(_blockRow) = 2047
            If 236 > i6(_blockRow) And i6(_blockRow) > 217 Then i6(_blockRow) = ((i6(_blockRow) - 217) * 24) + 1586
            If 218 > i6(_blockRow) And i6(_blockRow) > 199 Then i6(_blockRow) = ((i6(_blockRow) - 199) * 18) + 1262
            If 200 > i6(_blockRow) And i6(_blockRow) > 181 Then i6(_blockRow) = ((i6(_blockRow) - 181) * 14) + 1010
            If 182 > i6(_blockRow) And i6(_blockRow) > 163 Then i6(_blockRow) = ((i6(_blockRow) - 163) * 11) + 812
            If 164 > i6(_blockRow) And i6(_blockRow) > 145 Then i6(_blockRow) = ((i6(_blockRow) - 145) * 9) + 650
            If 146 > i6(_blockRow) And i6(_blockRow) > 127 Then i6(_blockRow) = ((i6(_blockRow) - 127) * 8) + 506
            If 128 > i6(_blockRow) And i6(_blockRow) > 109 Then i6(_blockRow) = ((i6(_blockRow) - 109) * 7) + 380
            If 110 > i6(_blockRow) And i6(_blockRow) > 91 Then i6(_blockRow) = ((i6(_blockRow) - 91) * 6) + 272
            If 92 > i6(_blockRow) And i6(_blockRow) > 73 Then i6(_blockRow) = ((i6(_blockRow) - 73) * 5) + 182
            If 74 > i6(_blockRow) And i6(_blockRow) > 55 Then i6(_blockRow) = ((i6(_blockRow) - 55) * 4) + 110
            If 56 > i6(_blockRow) And i6(_blockRow) > 37 Then i6(_blockRow) = ((i6(_blockRow) - 37) * 3) + 56
            If 38 > i6(_blockRow) And i6(_blockRow) > 19 Then i6(_blockRow) = ((i6(_blockRow) - 19) * 2) + 20

            If i7(_blockRow) > 19 Then i7(_blockRow) = i7(_blockRow) - 19 Else i7(_blockRow) = 0
            If i7(_blockRow) = 236 Then i7(_blockRow) = 2047
            If 236 > i7(_blockRow) And i7(_blockRow) > 217 Then i7(_blockRow) = ((i7(_blockRow) - 217) * 24) + 1586
            If 218 > i7(_blockRow) And i7(_blockRow) > 199 Then i7(_blockRow) = ((i7(_blockRow) - 199) * 18) + 1262
            If 200 > i7(_blockRow) And i7(_blockRow) > 181 Then i7(_blockRow) = ((i7(_blockRow) - 181) * 14) + 1010
            If 182 > i7(_blockRow) And i7(_blockRow) > 163 Then i7(_blockRow) = ((i7(_blockRow) - 163) * 11) + 812
            If 164 > i7(_blockRow) And i7(_blockRow) > 145 Then i7(_blockRow) = ((i7(_blockRow) - 145) * 9) + 650
            If 146 > i7(_blockRow) And i7(_blockRow) > 127 Then i7(_blockRow) = ((i7(_blockRow) - 127) * 8) + 506
            If 128 > i7(_blockRow) And i7(_blockRow) > 109 Then i7(_blockRow) = ((i7(_blockRow) - 109) * 7) + 380
            If 110 > i7(_blockRow) And i7(_blockRow) > 91 Then i7(_blockRow) = ((i7(_blockRow) - 91) * 6) + 272
            If 92 > i7(_blockRow) And i7(_blockRow) > 73 Then i7(_blockRow) = ((i7(_blockRow) - 73) * 5) + 182
            If 74 > i7(_blockRow) And i7(_blockRow) > 55 Then i7(_blockRow) = ((i7(_blockRow) - 55) * 4) + 110
            If 56 > i7(_blockRow) And i7(_blockRow) > 37 Then i7(_blockRow) = ((i7(_blockRow) - 37) * 3) + 56
            If 38 > i7(_blockRow) And i7(_blockRow) > 19 Then i7(_blockRow) = ((i7(_blockRow) - 19) * 2) + 20

            If i8(_blockRow) > 19 Then i8(_blockRow) = i8(_blockRow) - 19 Else i8(_blockRow) = 0
            If i8(_blockRow) = 236 Then i8(_blockRow) = 2047
            If 236 > i8(_blockRow) And i8(_blockRow) > 217 Then i8(_blockRow) = ((i8(_blockRow) - 217) * 24) + 1586
            If 218 > i8(_blockRow) And i8(_blockRow) > 199 Then i8(_blockRow) = ((i8(_blockRow) - 199) * 18) + 1262
            If 200 > i8(_blockRow) And i8(_blockRow) > 181 Then i8(_blockRow) = ((i8(_blockRow) - 181) * 14) + 1010
            If 182 > i8(_blockRow) And i8(_blockRow) > 163 Then i8(_blockRow) = ((i8(_blockRow) - 163) * 11) + 812
            If 164 > i8(_blockRow) And i8(_blockRow) > 145 Then i8(_blockRow) = ((i8(_blockRow) - 145) * 9) + 650
            If 146 > i8(_blockRow) And i8(_blockRow) > 127 Then i8(_blockRow) = ((i8(_blockRow) - 127) * 8) + 506
            If 128 > i8(_blockRow) And i8(_blockRow) > 109 Then i8(_blockRow) = ((i8(_blockRow) - 109) * 7) + 380
            If 110 > i8(_blockRow) And i8(_blockRow) > 91 Then i8(_blockRow) = ((i8(_blockRow) - 91) * 6) + 272
            If 92 > i8(_blockRow) And i8(_blockRow) > 73 Then i8(_blockRow) = ((i8(_blockRow) - 73) * 5) + 182
            If 74 > i8(_blockRow) And i8(_blockRow) > 55 Then i8(_blockRow) = ((i8(_blockRow) - 55) * 4) + 110
            If 56 > i8(_blockRow) And i8(_blockRow) > 37 Then i8(_blockRow) = ((i8(_blockRow) - 37) * 3) + 56
            If 38 > i8(_blockRow) And i8(_blockRow) > 19 Then i8(_blockRow) = ((i8(_blockRow) - 19) * 2) + 20
        Next _blockRow

        ' Both output branches build bytes with +=, so every slot of the 12 plane columns must
        ' start at zero rather than keep a previous call's sums.
        For ColumnOffset = 0 To 11
            For _blockRow2 = 0 To 4095
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next _blockRow2
        Next ColumnOffset
        bitMask = 0
        bitIndex = 0
        ' Zeroing the whole buffer means the leading slots, ahead of the right-aligned data, go to
        ' the stream as zero bytes instead of data from an earlier export.
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
        ' When checked, the method writes all eleven curve bits as eleven 4096-byte planes, 45056
        ' bytes in total. Otherwise it writes one thresholded 4096-byte plane.
        If BackupCheck.Checked = True Then
            For _blockRow2 = 0 To 4095
                ' Eleven planes cover bits 0 to 10, which is exactly the range needed for the
                ' curve maximum of 2047.
                For bitIndex = 0 To 10

                    ' bitMask is 2 ^ bitIndex, the mask for bit bitIndex of the curve value.
                    bitMask = 0
                    If bitIndex = 0 Then bitMask = 1
                    If bitIndex = 1 Then bitMask = 2
                    If bitIndex = 2 Then bitMask = 4
                    If bitIndex = 3 Then bitMask = 8
                    If bitIndex = 4 Then bitMask = 16
                    If bitIndex = 5 Then bitMask = 32
                    If bitIndex = 6 Then bitMask = 64
                    If bitIndex = 7 Then bitMask = 128
                    If bitIndex = 8 Then bitMask = 256
                    If bitIndex = 9 Then bitMask = 512
                    If bitIndex = 10 Then bitMask = 1024

                    ' With Option Strict Off, the Integer result of And is tested as a Boolean, so
                    ' any nonzero masked bit counts as set. Band k feeds bit k-1 of the byte,
                    ' keeping each byte within 0 to 255. Worked example: if i1 is 538 (binary
                    ' 1000011010) and the other bands are 0, planes 1, 3, 4 and 9 get 1 and the
                    ' rest get 0.
                    If (i1(_blockRow2) And (bitMask)) Then _bitPlanes(_blockRow2, bitIndex) += 1
                    If (i2(_blockRow2) And (bitMask)) Then _bitPlanes(_blockRow2, bitIndex) += 2
                    If (i3(_blockRow2) And (bitMask)) Then _bitPlanes(_blockRow2, bitIndex) += 4
                    If (i4(_blockRow2) And (bitMask)) Then _bitPlanes(_blockRow2, bitIndex) += 8
                    If (i5(_blockRow2) And (bitMask)) Then _bitPlanes(_blockRow2, bitIndex) += 16
                    If (i6(_blockRow2) And (bitMask)) Then _bitPlanes(_blockRow2, bitIndex) += 32
                    If (i7(_blockRow2) And (bitMask)) Then _bitPlanes(_blockRow2, bitIndex) += 64
                    ' The last band supplies the top bit, so it adds 128.
                    If (i8(_blockRow2) And (bitMask)) Then _bitPlanes(_blockRow2, bitIndex) += 128
                Next bitIndex
            Next _blockRow2
            ' The used samples, width * 32 of them, are right-aligned at the end of each 4096-byte
            ' plane. For a width of 100 that is 3200 samples, written to slots 896 to 4095. Slots
            ' before the offset are not written by this method. A width above 128 is treated as
            ' 128, matching the crop applied during sampling.
            For bitIndex = 0 To 10
                ' The first width*32 slots hold columns 0 to width-1 because of the sampling
                ' layout. Slots after them belong to columns outside the picture and are all zero,
                ' so they are left out.
                For _blockColumn = 0 To Math.Min(_outputBitmap.Size.Width, 128) * 2 * 16 - 1
                    _outputBuffer(_blockColumn + (4096 - (Math.Min(_outputBitmap.Size.Width, 128) * 2 * 16)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next _blockColumn
            Next bitIndex

            ' Planes are written in order with plane 0, the lowest curve bit, first. Each plane's
            ' 4096 bytes go out in slot order, leading zero slots included.
            For bitIndex = 0 To 10
                For _blockRow = 0 To 4095
                    _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
                Next _blockRow
            Next bitIndex
        Else
            For _blockRow2 = 0 To 4095
                ' A band's bit is set when its curve value exceeds 50. Worked example: a raw 54
                ' becomes 35, then (35-19)*2+20 = 52, which passes. A raw 53 becomes 34, giving
                ' 50, which does not.
                If i1(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 1
                If i2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 2
                If i3(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 4
                If i4(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 8
                If i5(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 16
                If i6(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 32
                If i7(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 64
                If i8(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 128
            Next _blockRow2
            ' Only plane 0 is built in this branch, so the copy and write both use column 0 of the
            ' buffers.
            bitIndex = 0
            For _blockColumn = 0 To Math.Min(_outputBitmap.Size.Width, 128) * 2 * 16 - 1
                _outputBuffer(_blockColumn + (4096 - (Math.Min(_outputBitmap.Size.Width, 128) * 2 * 16)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next _blockColumn
            bitIndex = 0
            ' This branch writes exactly 4096 bytes, one per slot, leading zero slots included.
            For _blockRow = 0 To 4095
                _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
            Next _blockRow
        End If
        ' This flag is set only after every byte has been written. If GetPixel or WriteByte throws
        ' first, the flag keeps its earlier value.
        _isComplete = True
    End Function


End Class
