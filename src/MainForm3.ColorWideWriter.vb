' Samples the bitmap's top 64 rows and first 256 columns into eight strips of 8 rows each, with
' one Short array per strip holding 32 colour samples per column. Each sample goes through a
' piecewise-linear curve that maps pixel bytes into 0 to 2047. The results are then bit-sliced so
' that each output entry carries the same bit from all eight strips, strip k in bit k. When
' BackupCheck is checked, 11 planes of 8192 bytes (one per curve bit) go to _outputStream;
' otherwise one threshold plane does. In both modes each plane is right-aligned through
' _outputBuffer, and _isComplete is set last.
Partial Public NotInheritable Class MainForm3
    Inherits Form

    ''' <summary>
    ''' The function assigns no return value, so callers get Nothing; its results are the bytes
    ''' written to _outputStream and the _isComplete flag. The loops index _bitPlanes up to (8191,
    ''' 11) and _outputBuffer up to (8191, 10), so both must be at least that large.
    ''' </summary>
    Public Function ExportDitheredBitmap3()

        ' Both fields now refer to the same Bitmap object; this method only reads it through
        ' GetPixel and never changes its pixels.
        _outputBitmap = _sourceBitmap

        ' Each array has 8193 elements, since 8192 is the upper bound, and all start at zero; only
        ' indices 0 to 8191 are filled and processed. Band k collects rows 8k to 8k+7, and Short
        ' is wide enough for curve results up to 2047.
        Dim band0(8192), band1(8192), band2(8192), band3(8192), band4(8192), band5(8192), band6(8192), band7(8192) As Short
        '-----------------------reset------------------
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0

        ' Each column owns 32 consecutive samples at index column * 32 + phase * 16 + _blockRow2 *
        ' 2 + slot. For example, column 3, phase 1, _blockRow2 2, second slot gives 96 + 16 + 4 +
        ' 1 = 117, which holds the red of pixel (3, 5) in band0 and of pixel (3, 13) in band1.
        For _blockColumn = 0 To 255
            ' Phase 0 stores red then green for each row, and phase 1 stores blue then red. So
            ' every pixel contributes red twice, green once and blue once among its column's 32
            ' samples, and each phase walks band-relative rows from 7 up to 0.
            For phase As Byte = 0 To 1
                For _blockRow2 = 0 To 7
                    If phase = 0 Then
                        ' For a column at or past the width, its 32 samples keep their initial
                        ' zero, but _sampleIndex still advances, so later columns keep their fixed
                        ' offsets. Band 0 has no height test, so the bitmap must have at least 8
                        ' rows; GetPixel throws ArgumentOutOfRangeException for a row outside the
                        ' bitmap.
                        If _blockColumn < _outputBitmap.Size.Width Then
                            ' With _blockRow at 0, the row is 7 - _blockRow2, going 7 down to 0;
                            ' band k uses 8k + 7 - _blockRow2 in the same way.
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2))
                            band0(_sampleIndex) = CurrentPixel.R
                            ' A row of a band is read only when it lies inside the bitmap, so rows
                            ' past the bottom contribute 0, and at most 64 rows are used.
                            If 15 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2))
                                band1(_sampleIndex) = CurrentPixel.R

                            End If
                            If 23 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2))
                                band2(_sampleIndex) = CurrentPixel.R

                            End If
                            If 31 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2))
                                band3(_sampleIndex) = CurrentPixel.R

                            End If
                            If 39 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2))
                                band4(_sampleIndex) = CurrentPixel.R

                            End If
                            If 47 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2))
                                band5(_sampleIndex) = CurrentPixel.R

                            End If
                            If 55 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2))
                                band6(_sampleIndex) = CurrentPixel.R

                            End If
                            If 63 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2))
                                band7(_sampleIndex) = CurrentPixel.R

                            End If
                        End If

                        ' This increment sits outside the width test, so the green sample always
                        ' lands in the odd slot of the row's pair, whether or not the column
                        ' exists.
                        _sampleIndex += 1
                        If _blockColumn < _outputBitmap.Size.Width Then
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2))
                            band0(_sampleIndex) = CurrentPixel.G
                            If 15 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2))
                                band1(_sampleIndex) = CurrentPixel.G

                            End If
                            If 23 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2))
                                band2(_sampleIndex) = CurrentPixel.G

                            End If
                            If 31 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2))
                                band3(_sampleIndex) = CurrentPixel.G

                            End If
                            If 39 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2))
                                band4(_sampleIndex) = CurrentPixel.G

                            End If
                            If 47 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2))
                                band5(_sampleIndex) = CurrentPixel.G

                            End If
                            If 55 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2))
                                band6(_sampleIndex) = CurrentPixel.G

                            End If
                            If 63 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2))
                                band7(_sampleIndex) = CurrentPixel.G

                            End If
                        End If
                        ' After this increment each row has used two slots, so the 8 rows of phase
                        ' 0 fill 16 slots before phase 1 starts.
                        _sampleIndex += 1
                    Else
                        ' Phase 1 puts blue in the even slot of each pair, at column * 32 + 16 + 2
                        ' * _blockRow2, under the same width and height tests as phase 0.
                        If _blockColumn < _outputBitmap.Size.Width Then
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2))
                            band0(_sampleIndex) = CurrentPixel.B
                            If 15 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2))
                                band1(_sampleIndex) = CurrentPixel.B

                            End If
                            If 23 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2))
                                band2(_sampleIndex) = CurrentPixel.B

                            End If
                            If 31 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2))
                                band3(_sampleIndex) = CurrentPixel.B

                            End If
                            If 39 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2))
                                band4(_sampleIndex) = CurrentPixel.B

                            End If
                            If 47 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2))
                                band5(_sampleIndex) = CurrentPixel.B

                            End If
                            If 55 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2))
                                band6(_sampleIndex) = CurrentPixel.B

                            End If
                            If 63 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2))
                                band7(_sampleIndex) = CurrentPixel.B

                            End If
                        End If
                        _sampleIndex += 1
                        ' Red is sampled a second time here, in the odd slot of the phase 1 pair,
                        ' so a column's red values appear in both halves of its 32 samples.
                        If _blockColumn < _outputBitmap.Size.Width Then
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2))
                            band0(_sampleIndex) = CurrentPixel.R
                            If 15 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2))
                                band1(_sampleIndex) = CurrentPixel.R

                            End If
                            If 23 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2))
                                band2(_sampleIndex) = CurrentPixel.R

                            End If
                            If 31 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2))
                                band3(_sampleIndex) = CurrentPixel.R

                            End If
                            If 39 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2))
                                band4(_sampleIndex) = CurrentPixel.R

                            End If
                            If 47 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2))
                                band5(_sampleIndex) = CurrentPixel.R

                            End If
                            If 55 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2))
                                band6(_sampleIndex) = CurrentPixel.R

                            End If
                            If 63 - (_blockRow + _blockRow2) < _outputBitmap.Size.Height Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2))
                                band7(_sampleIndex) = CurrentPixel.R

                            End If
                        End If
                        ' When both phases of a column finish, _sampleIndex equals (column + 1) *
                        ' 32; after column 255 it reaches 8192, so the last sample written is at
                        ' index 8191, which matches the bound of the curve loop.
                        _sampleIndex += 1
                    End If
                Next
            Next
        Next

        ' _blockRow is reused as the sample index for the curve pass, covering entries 0 to 8191;
        ' entry 8192 of each band is never touched.
        _blockRow = 0
        While (_blockRow < 8192)
            ' Subtracting 19 and flooring at 0 turns bytes 0 to 19 into 0 and byte 255 into 236,
            ' so every value entering the tests below lies in 0 to 236.
            If band0(_blockRow) > 19 Then
                band0(_blockRow) = band0(_blockRow) - 19
            Else
                band0(_blockRow) = 0
            End If
            ' The top value 236, from byte 255, becomes 2047, the largest 11-bit value. Every test
            ' below requires a value under 236, so 2047 matches none of them.
            If band0(_blockRow) = 236 Then band0(_blockRow) = 2047
            ' The tests run in sequence on the updated value, but each result lies above the upper
            ' bound of every later test, so a value is remapped at most once. Each test covers 18
            ' inputs, and each segment starts where the previous one ends. For example, byte 250
            ' becomes 231, then (231 - 217) * 24 + 1586 = 1922.
            If (236 > band0(_blockRow) And band0(_blockRow) > 217) Then band0(_blockRow) = (band0(_blockRow) - 217) * 24 + 1586
            ' For example, byte 220 becomes 201, then (201 - 199) * 18 + 1262 = 1298; a value of
            ' 217 gives 1586, exactly where the next segment up begins.
            If (218 > band0(_blockRow) And band0(_blockRow) > 199) Then band0(_blockRow) = (band0(_blockRow) - 199) * 18 + 1262
            If (200 > band0(_blockRow) And band0(_blockRow) > 181) Then band0(_blockRow) = (band0(_blockRow) - 181) * 14 + 1010
            If (182 > band0(_blockRow) And band0(_blockRow) > 163) Then band0(_blockRow) = (band0(_blockRow) - 163) * 11 + 812
            If (164 > band0(_blockRow) And band0(_blockRow) > 145) Then band0(_blockRow) = (band0(_blockRow) - 145) * 9 + 650
            ' For example, byte 150 becomes 131, then (131 - 127) * 8 + 506 = 538.
            If (146 > band0(_blockRow) And band0(_blockRow) > 127) Then band0(_blockRow) = (band0(_blockRow) - 127) * 8 + 506
            If (128 > band0(_blockRow) And band0(_blockRow) > 109) Then band0(_blockRow) = (band0(_blockRow) - 109) * 7 + 380
            If (110 > band0(_blockRow) And band0(_blockRow) > 91) Then band0(_blockRow) = (band0(_blockRow) - 91) * 6 + 272
            If (92 > band0(_blockRow) And band0(_blockRow) > 73) Then band0(_blockRow) = (band0(_blockRow) - 73) * 5 + 182
            If (74 > band0(_blockRow) And band0(_blockRow) > 55) Then band0(_blockRow) = (band0(_blockRow) - 55) * 4 + 110
            If (56 > band0(_blockRow) And band0(_blockRow) > 37) Then band0(_blockRow) = (band0(_blockRow) - 37) * 3 + 56
            ' Values 0 to 19 match no test and stay unchanged, so 19 stays 19 and 20 becomes 22.
            ' The slopes rise from 2 to 24, and 235 gives 2018 before 236 jumps to 2047. For
            ' example, byte 45 becomes 26, then (26 - 19) * 2 + 20 = 34.
            If (38 > band0(_blockRow) And band0(_blockRow) > 19) Then band0(_blockRow) = (band0(_blockRow) - 19) * 2 + 20

            ' Band 1 gets the same curve. For example, byte 100 becomes 81, then (81 - 73) * 5 +
            ' 182 = 222.
            If band1(_blockRow) > 19 Then
                band1(_blockRow) = band1(_blockRow) - 19
            Else
                band1(_blockRow) = 0
            End If
            If band1(_blockRow) = 236 Then band1(_blockRow) = 2047
            If (236 > band1(_blockRow) And band1(_blockRow) > 217) Then band1(_blockRow) = (band1(_blockRow) - 217) * 24 + 1586
            If (218 > band1(_blockRow) And band1(_blockRow) > 199) Then band1(_blockRow) = (band1(_blockRow) - 199) * 18 + 1262
            If (200 > band1(_blockRow) And band1(_blockRow) > 181) Then band1(_blockRow) = (band1(_blockRow) - 181) * 14 + 1010
            If (182 > band1(_blockRow) And band1(_blockRow) > 163) Then band1(_blockRow) = (band1(_blockRow) - 163) * 11 + 812
            If (164 > band1(_blockRow) And band1(_blockRow) > 145) Then band1(_blockRow) = (band1(_blockRow) - 145) * 9 + 650
            If (146 > band1(_blockRow) And band1(_blockRow) > 127) Then band1(_blockRow) = (band1(_blockRow) - 127) * 8 + 506
            If (128 > band1(_blockRow) And band1(_blockRow) > 109) Then band1(_blockRow) = (band1(_blockRow) - 109) * 7 + 380
            If (110 > band1(_blockRow) And band1(_blockRow) > 91) Then band1(_blockRow) = (band1(_blockRow) - 91) * 6 + 272
            If (92 > band1(_blockRow) And band1(_blockRow) > 73) Then band1(_blockRow) = (band1(_blockRow) - 73) * 5 + 182
            If (74 > band1(_blockRow) And band1(_blockRow) > 55) Then band1(_blockRow) = (band1(_blockRow) - 55) * 4 + 110
            If (56 > band1(_blockRow) And band1(_blockRow) > 37) Then band1(_blockRow) = (band1(_blockRow) - 37) * 3 + 56
            If (38 > band1(_blockRow) And band1(_blockRow) > 19) Then band1(_blockRow) = (band1(_blockRow) - 19) * 2 + 20

            ' Same curve for band 2. For example, byte 60 becomes 41, then (41 - 37) * 3 + 56 =
            ' 68.
            If band2(_blockRow) > 19 Then
                band2(_blockRow) = band2(_blockRow) - 19
            Else
                band2(_blockRow) = 0
            End If
            If band2(_blockRow) = 236 Then band2(_blockRow) = 2047
            If (236 > band2(_blockRow) And band2(_blockRow) > 217) Then band2(_blockRow) = (band2(_blockRow) - 217) * 24 + 1586
            If (218 > band2(_blockRow) And band2(_blockRow) > 199) Then band2(_blockRow) = (band2(_blockRow) - 199) * 18 + 1262
            If (200 > band2(_blockRow) And band2(_blockRow) > 181) Then band2(_blockRow) = (band2(_blockRow) - 181) * 14 + 1010
            If (182 > band2(_blockRow) And band2(_blockRow) > 163) Then band2(_blockRow) = (band2(_blockRow) - 163) * 11 + 812
            If (164 > band2(_blockRow) And band2(_blockRow) > 145) Then band2(_blockRow) = (band2(_blockRow) - 145) * 9 + 650
            If (146 > band2(_blockRow) And band2(_blockRow) > 127) Then band2(_blockRow) = (band2(_blockRow) - 127) * 8 + 506
            If (128 > band2(_blockRow) And band2(_blockRow) > 109) Then band2(_blockRow) = (band2(_blockRow) - 109) * 7 + 380
            If (110 > band2(_blockRow) And band2(_blockRow) > 91) Then band2(_blockRow) = (band2(_blockRow) - 91) * 6 + 272
            If (92 > band2(_blockRow) And band2(_blockRow) > 73) Then band2(_blockRow) = (band2(_blockRow) - 73) * 5 + 182
            If (74 > band2(_blockRow) And band2(_blockRow) > 55) Then band2(_blockRow) = (band2(_blockRow) - 55) * 4 + 110
            If (56 > band2(_blockRow) And band2(_blockRow) > 37) Then band2(_blockRow) = (band2(_blockRow) - 37) * 3 + 56
            If (38 > band2(_blockRow) And band2(_blockRow) > 19) Then band2(_blockRow) = (band2(_blockRow) - 19) * 2 + 20

            ' Same curve for band 3. For example, byte 200 becomes 181, then (181 - 163) * 11 +
            ' 812 = 1010.
            If band3(_blockRow) > 19 Then
                band3(_blockRow) = band3(_blockRow) - 19
            Else
                band3(_blockRow) = 0
            End If
            If band3(_blockRow) = 236 Then band3(_blockRow) = 2047
            If (236 > band3(_blockRow) And band3(_blockRow) > 217) Then band3(_blockRow) = (band3(_blockRow) - 217) * 24 + 1586
            If (218 > band3(_blockRow) And band3(_blockRow) > 199) Then band3(_blockRow) = (band3(_blockRow) - 199) * 18 + 1262
            If (200 > band3(_blockRow) And band3(_blockRow) > 181) Then band3(_blockRow) = (band3(_blockRow) - 181) * 14 + 1010
            If (182 > band3(_blockRow) And band3(_blockRow) > 163) Then band3(_blockRow) = (band3(_blockRow) - 163) * 11 + 812
            If (164 > band3(_blockRow) And band3(_blockRow) > 145) Then band3(_blockRow) = (band3(_blockRow) - 145) * 9 + 650
            If (146 > band3(_blockRow) And band3(_blockRow) > 127) Then band3(_blockRow) = (band3(_blockRow) - 127) * 8 + 506
            If (128 > band3(_blockRow) And band3(_blockRow) > 109) Then band3(_blockRow) = (band3(_blockRow) - 109) * 7 + 380
            If (110 > band3(_blockRow) And band3(_blockRow) > 91) Then band3(_blockRow) = (band3(_blockRow) - 91) * 6 + 272
            If (92 > band3(_blockRow) And band3(_blockRow) > 73) Then band3(_blockRow) = (band3(_blockRow) - 73) * 5 + 182
            If (74 > band3(_blockRow) And band3(_blockRow) > 55) Then band3(_blockRow) = (band3(_blockRow) - 55) * 4 + 110
            If (56 > band3(_blockRow) And band3(_blockRow) > 37) Then band3(_blockRow) = (band3(_blockRow) - 37) * 3 + 56
            If (38 > band3(_blockRow) And band3(_blockRow) > 19) Then band3(_blockRow) = (band3(_blockRow) - 19) * 2 + 20

            ' Same curve for band 4. Byte 19 takes the Else branch, becomes 0 and stays 0; byte 20
            ' becomes 1, which no test matches.
            If band4(_blockRow) > 19 Then
                band4(_blockRow) = band4(_blockRow) - 19
            Else
                band4(_blockRow) = 0
            End If
            If band4(_blockRow) = 236 Then band4(_blockRow) = 2047
            If (236 > band4(_blockRow) And band4(_blockRow) > 217) Then band4(_blockRow) = (band4(_blockRow) - 217) * 24 + 1586
            If (218 > band4(_blockRow) And band4(_blockRow) > 199) Then band4(_blockRow) = (band4(_blockRow) - 199) * 18 + 1262
            If (200 > band4(_blockRow) And band4(_blockRow) > 181) Then band4(_blockRow) = (band4(_blockRow) - 181) * 14 + 1010
            If (182 > band4(_blockRow) And band4(_blockRow) > 163) Then band4(_blockRow) = (band4(_blockRow) - 163) * 11 + 812
            If (164 > band4(_blockRow) And band4(_blockRow) > 145) Then band4(_blockRow) = (band4(_blockRow) - 145) * 9 + 650
            If (146 > band4(_blockRow) And band4(_blockRow) > 127) Then band4(_blockRow) = (band4(_blockRow) - 127) * 8 + 506
            If (128 > band4(_blockRow) And band4(_blockRow) > 109) Then band4(_blockRow) = (band4(_blockRow) - 109) * 7 + 380
            If (110 > band4(_blockRow) And band4(_blockRow) > 91) Then band4(_blockRow) = (band4(_blockRow) - 91) * 6 + 272
            If (92 > band4(_blockRow) And band4(_blockRow) > 73) Then band4(_blockRow) = (band4(_blockRow) - 73) * 5 + 182
            If (74 > band4(_blockRow) And band4(_blockRow) > 55) Then band4(_blockRow) = (band4(_blockRow) - 55) * 4 + 110
            If (56 > band4(_blockRow) And band4(_blockRow) > 37) Then band4(_blockRow) = (band4(_blockRow) - 37) * 3 + 56
            If (38 > band4(_blockRow) And band4(_blockRow) > 19) Then band4(_blockRow) = (band4(_blockRow) - 19) * 2 + 20

            ' Same curve for band 5. For example, byte 130 becomes 111, then (111 - 109) * 7 + 380
            ' = 394.
            If band5(_blockRow) > 19 Then
                band5(_blockRow) = band5(_blockRow) - 19
            Else
                band5(_blockRow) = 0
            End If
            If band5(_blockRow) = 236 Then band5(_blockRow) = 2047
            If (236 > band5(_blockRow) And band5(_blockRow) > 217) Then band5(_blockRow) = (band5(_blockRow) - 217) * 24 + 1586
            If (218 > band5(_blockRow) And band5(_blockRow) > 199) Then band5(_blockRow) = (band5(_blockRow) - 199) * 18 + 1262
            If (200 > band5(_blockRow) And band5(_blockRow) > 181) Then band5(_blockRow) = (band5(_blockRow) - 181) * 14 + 1010
            If (182 > band5(_blockRow) And band5(_blockRow) > 163) Then band5(_blockRow) = (band5(_blockRow) - 163) * 11 + 812
            If (164 > band5(_blockRow) And band5(_blockRow) > 145) Then band5(_blockRow) = (band5(_blockRow) - 145) * 9 + 650
            If (146 > band5(_blockRow) And band5(_blockRow) > 127) Then band5(_blockRow) = (band5(_blockRow) - 127) * 8 + 506
            If (128 > band5(_blockRow) And band5(_blockRow) > 109) Then band5(_blockRow) = (band5(_blockRow) - 109) * 7 + 380
            If (110 > band5(_blockRow) And band5(_blockRow) > 91) Then band5(_blockRow) = (band5(_blockRow) - 91) * 6 + 272
            If (92 > band5(_blockRow) And band5(_blockRow) > 73) Then band5(_blockRow) = (band5(_blockRow) - 73) * 5 + 182
            If (74 > band5(_blockRow) And band5(_blockRow) > 55) Then band5(_blockRow) = (band5(_blockRow) - 55) * 4 + 110
            If (56 > band5(_blockRow) And band5(_blockRow) > 37) Then band5(_blockRow) = (band5(_blockRow) - 37) * 3 + 56
            If (38 > band5(_blockRow) And band5(_blockRow) > 19) Then band5(_blockRow) = (band5(_blockRow) - 19) * 2 + 20

            ' Same curve for band 6. For example, byte 180 becomes 161, then (161 - 145) * 9 + 650
            ' = 794.
            If band6(_blockRow) > 19 Then
                band6(_blockRow) = band6(_blockRow) - 19
            Else
                band6(_blockRow) = 0
            End If
            If band6(_blockRow) = 236 Then band6(_blockRow) = 2047
            If (236 > band6(_blockRow) And band6(_blockRow) > 217) Then band6(_blockRow) = (band6(_blockRow) - 217) * 24 + 1586
            If (218 > band6(_blockRow) And band6(_blockRow) > 199) Then band6(_blockRow) = (band6(_blockRow) - 199) * 18 + 1262
            If (200 > band6(_blockRow) And band6(_blockRow) > 181) Then band6(_blockRow) = (band6(_blockRow) - 181) * 14 + 1010
            If (182 > band6(_blockRow) And band6(_blockRow) > 163) Then band6(_blockRow) = (band6(_blockRow) - 163) * 11 + 812
            If (164 > band6(_blockRow) And band6(_blockRow) > 145) Then band6(_blockRow) = (band6(_blockRow) - 145) * 9 + 650
            If (146 > band6(_blockRow) And band6(_blockRow) > 127) Then band6(_blockRow) = (band6(_blockRow) - 127) * 8 + 506
            If (128 > band6(_blockRow) And band6(_blockRow) > 109) Then band6(_blockRow) = (band6(_blockRow) - 109) * 7 + 380
            If (110 > band6(_blockRow) And band6(_blockRow) > 91) Then band6(_blockRow) = (band6(_blockRow) - 91) * 6 + 272
            If (92 > band6(_blockRow) And band6(_blockRow) > 73) Then band6(_blockRow) = (band6(_blockRow) - 73) * 5 + 182
            If (74 > band6(_blockRow) And band6(_blockRow) > 55) Then band6(_blockRow) = (band6(_blockRow) - 55) * 4 + 110
            If (56 > band6(_blockRow) And band6(_blockRow) > 37) Then band6(_blockRow) = (band6(_blockRow) - 37) * 3 + 56
            If (38 > band6(_blockRow) And band6(_blockRow) > 19) Then band6(_blockRow) = (band6(_blockRow) - 19) * 2 + 20


            ' Same curve for band 7. Rows past the bottom of the bitmap stayed 0 and so remain 0
            ' here.
            If band7(_blockRow) > 19 Then
                band7(_blockRow) = band7(_blockRow) - 19
            Else
                band7(_blockRow) = 0
            End If
            If band7(_blockRow) = 236 Then band7(_blockRow) = 2047
            If (236 > band7(_blockRow) And band7(_blockRow) > 217) Then band7(_blockRow) = (band7(_blockRow) - 217) * 24 + 1586
            If (218 > band7(_blockRow) And band7(_blockRow) > 199) Then band7(_blockRow) = (band7(_blockRow) - 199) * 18 + 1262
            If (200 > band7(_blockRow) And band7(_blockRow) > 181) Then band7(_blockRow) = (band7(_blockRow) - 181) * 14 + 1010
            If (182 > band7(_blockRow) And band7(_blockRow) > 163) Then band7(_blockRow) = (band7(_blockRow) - 163) * 11 + 812
            If (164 > band7(_blockRow) And band7(_blockRow) > 145) Then band7(_blockRow) = (band7(_blockRow) - 145) * 9 + 650
            If (146 > band7(_blockRow) And band7(_blockRow) > 127) Then band7(_blockRow) = (band7(_blockRow) - 127) * 8 + 506
            If (128 > band7(_blockRow) And band7(_blockRow) > 109) Then band7(_blockRow) = (band7(_blockRow) - 109) * 7 + 380
            If (110 > band7(_blockRow) And band7(_blockRow) > 91) Then band7(_blockRow) = (band7(_blockRow) - 91) * 6 + 272
            If (92 > band7(_blockRow) And band7(_blockRow) > 73) Then band7(_blockRow) = (band7(_blockRow) - 73) * 5 + 182
            If (74 > band7(_blockRow) And band7(_blockRow) > 55) Then band7(_blockRow) = (band7(_blockRow) - 55) * 4 + 110
            If (56 > band7(_blockRow) And band7(_blockRow) > 37) Then band7(_blockRow) = (band7(_blockRow) - 37) * 3 + 56
            If (38 > band7(_blockRow) And band7(_blockRow) > 19) Then band7(_blockRow) = (band7(_blockRow) - 19) * 2 + 20

            _blockRow += 1
        End While

        '----------------------------------------------------------------------------

        For ColumnOffset = 0 To 11
            ' The planes are built with +=, so they must be zeroed first; otherwise bits from an
            ' earlier call would add into this one. Columns 0 to 11 are cleared, and ColumnOffset
            ' is left at 12 after this loop.
            For _blockRow2 = 0 To 8191
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next
        Next
        ' bitMask selects bit y of a curve value, and y also names the plane that the bit goes to.
        Dim bitMask As Integer = 0
        Dim y As Integer = 0
        ' Zeroing the whole buffer makes every entry before the right-aligned copy go out as 0.
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
        ' When checked, all 11 bits of each curve value are written as 11 planes; otherwise only
        ' one plane is written, set by a threshold on the curve value.
        If BackupCheck.Checked = True Then

            ' For each sample and each bit y, the plane entry gathers bit y of band k into bit k,
            ' so each entry ranges from 0 to 255. For example, a band0 value of 538 (binary
            ' 1000011010) adds 1 to planes 1, 3, 4 and 9 at that index.
            For _blockRow2 = 0 To 8191
                For y = 0 To 10
                    ' bitMask ends up as 2 to the power y, from 1 to 1024, which covers the 11
                    ' bits of values 0 to 2047.
                    bitMask = 0
                    If (y = 0) Then
                        bitMask = 1
                    End If
                    If (y = 1) Then
                        bitMask = 2
                    End If
                    If (y = 2) Then
                        bitMask = 4
                    End If
                    If (y = 3) Then
                        bitMask = 8
                    End If
                    If (y = 4) Then
                        bitMask = 16
                    End If
                    If (y = 5) Then
                        bitMask = 32
                    End If
                    If (y = 6) Then
                        bitMask = 64
                    End If
                    If (y = 7) Then
                        bitMask = 128
                    End If
                    If (y = 8) Then
                        bitMask = 256
                    End If
                    If (y = 9) Then
                        bitMask = 512
                    End If
                    If (y = 10) Then
                        bitMask = 1024
                    End If
                    ' Band k contributes 2 to the power k, so band 0 is the lowest bit and band 7
                    ' the highest.
                    If ((band0(_blockRow2) And bitMask) <> 0) Then
                        _bitPlanes(_blockRow2, y) += 1
                    End If
                    If ((band1(_blockRow2) And bitMask) <> 0) Then
                        _bitPlanes(_blockRow2, y) += 2
                    End If
                    If ((band2(_blockRow2) And bitMask) <> 0) Then
                        _bitPlanes(_blockRow2, y) += 4
                    End If
                    If ((band3(_blockRow2) And bitMask) <> 0) Then
                        _bitPlanes(_blockRow2, y) += 8
                    End If
                    If ((band4(_blockRow2) And bitMask) <> 0) Then
                        _bitPlanes(_blockRow2, y) += 16
                    End If
                    If ((band5(_blockRow2) And bitMask) <> 0) Then
                        _bitPlanes(_blockRow2, y) += 32
                    End If
                    If ((band6(_blockRow2) And bitMask) <> 0) Then
                        _bitPlanes(_blockRow2, y) += 64
                    End If
                    If ((band7(_blockRow2) And bitMask) <> 0) Then
                        _bitPlanes(_blockRow2, y) += 128
                    End If
                Next

            Next
            For y = 0 To 10
                ' Only the first width * 32 samples belong to real columns, and they are copied to
                ' the end of the 8192-entry plane. With a width of 64, samples 0 to 2047 go to
                ' 6144 to 8191. A width over 256 counts as 256, as only 256 columns are sampled.
                ' Entries before the start index are not written here.
                For _blockColumn = 0 To (Math.Min(_outputBitmap.Size.Width, 256) * 2 * 16 - 1)
                    _outputBuffer(_blockColumn + (8192 - (Math.Min(_outputBitmap.Size.Width, 256) * 2 * 16)), y) = _bitPlanes(_blockColumn, y)
                Next
            Next y
            ' The planes go out one after another, from y 0 to 10, each as 8192 bytes, for 90112
            ' bytes in all.
            For y = 0 To 10
                For _blockRow = 0 To 8191

                    _outputStream.WriteByte(_outputBuffer(_blockRow, y))
                Next
            Next
        Else
            ' A strip's bit is set in plane 0 when its curve value exceeds 50. Byte 53 becomes 34,
            ' then 50, and stays unset; byte 54 becomes 35, then 52, and sets it. Skipped columns
            ' and rows past the bottom stay 0 and never set a bit.
            For _blockRow2 = 0 To 8191

                If (band0(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 1
                End If
                If (band1(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 2
                End If
                If (band2(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 4
                End If
                If (band3(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 8
                End If
                If (band4(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 16
                End If
                If (band5(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 32
                End If
                If (band6(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 64
                End If
                If (band7(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 128
                End If
            Next _blockRow2
            ' As in the other mode, the first width * 32 entries are right-aligned: a width of 10
            ' gives 320 entries, copied to indices 7872 to 8191.
            y = 0
            For _blockColumn = 0 To (Math.Min(_outputBitmap.Size.Width, 256) * 2 * 16 - 1)
                _outputBuffer(_blockColumn + (8192 - (Math.Min(_outputBitmap.Size.Width, 256) * 2 * 16)), y) = _bitPlanes(_blockColumn, y)
            Next
            y = 0
            ' Only plane 0 is written in this mode, so the stream receives exactly 8192 bytes.
            For _blockRow = 0 To 8191

                _outputStream.WriteByte(_outputBuffer(_blockRow, y))
            Next
        End If


        ' This is set only after all writes finish; if GetPixel or WriteByte throws, the method
        ' exits before reaching it.
        _isComplete = True
    End Function

End Class
