' Turns a picture of up to 256 columns into 8192 byte-wide samples per bit plane and writes them
' to _outputStream. ExportBitmap reads up to eight 8-row bands of each column, taking blue, red,
' red and green values in a fixed order. It then passes every value through a piecewise curve that
' widens 0-255 into 0-2047. Bit b of band k's value becomes bit k of byte b, and the checkbox
' picks either eleven such planes or one plane lit wherever a value exceeds 50. The fields
' _blockRow, _blockRow2, _blockColumn, _sampleIndex and ColumnOffset serve as loop counters, so
' their values after a call are leftovers of the loops.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs its phases in a set order: sampling into eight band arrays, the curve, clearing and
    ''' filling _bitPlanes, then copying into _outputBuffer and writing. The stream receives 11 ×
    ''' 8192 = 90112 bytes when BackupCheck is ticked and 8192 bytes otherwise. The Function
    ''' declares no return type, so it returns Object, and the only value it returns is Nothing.
    ''' Callers learn the work is done from _isComplete instead.
    ''' </summary>
    Function ExportBitmap()
        ' Only the reference is assigned here, and every later read goes through _outputBitmap, so
        ' _sourceBitmap must be set before the call.
        _outputBitmap = _sourceBitmap
        Dim bitIndex, bitMask As Integer
        ' One array per 8-row band: shbit holds rows 0-7, shbit1 rows 8-15, and so on up to shbit7
        ' for rows 56-63. Each has 8193 slots, but only indices 0-8191 are filled and used, 32 per
        ' column for 256 columns.
        Dim shbit(8192) As Short
        Dim shbit1(8192) As Short
        Dim shbit2(8192) As Short
        Dim shbit3(8192) As Short
        Dim shbit4(8192) As Short
        Dim shbit5(8192) As Short
        Dim shbit6(8192) As Short
        Dim shbit7(8192) As Short
        ' ColumnOffset and _blockRow stay 0 for the whole sampling pass, so the x read is just
        ' _blockColumn and the y read depends only on _blockRow2 and the band.
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0
        _blockColumn = 0
        Dim charvatre As Byte

        ' One pass per column 0-255 whatever the picture width, so _sampleIndex ends at 8192 and
        ' each column owns the 32 indices from column*32 upward.
        Do
            charvatre = 0
            ' Two passes over the same eight rows: pass 0 stores blue then red, and pass 1 stores
            ' red then green, so each row yields four samples. For column c and row r they land at
            ' c*32+2r, c*32+2r+1, c*32+16+2r and c*32+17+2r. Column 3, row 2 gives 100, 101, 116
            ' and 117.
            Do

                _blockRow2 = 0
                Do
                    If charvatre = 0 Then
                        ' Columns at or past the width are not read, yet _sampleIndex still
                        ' advances below, so their slots keep 0 and the layout does not shift. The
                        ' first band is read without a height check, so the picture needs at least
                        ' eight rows.
                        If _blockColumn < _outputBitmap.Size.Width Then
                            ' With _blockRow2 running 0-7, band k reads rows 8k+7 down to 8k, so
                            ' each band is stored from its last row upward.
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2))
                            shbit(_sampleIndex) = CurrentPixel.B
                            ' A band row is read only when the height passes that row.
                            ' Otherwise its array keeps the default 0 for this sample, and
                            ' that maps to an unlit bit later.
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2)) : shbit1(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2)) : shbit2(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2)) : shbit3(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2)) : shbit4(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2)) : shbit5(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2)) : shbit6(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2)) : shbit7(_sampleIndex) = CurrentPixel.B
                        End If
                        ' The increment sits outside the If, so the 32-per-column spacing also
                        ' holds for skipped columns.
                        _sampleIndex += 1
                        If _blockColumn < _outputBitmap.Size.Width Then
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2))
                            shbit(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2)) : shbit1(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2)) : shbit2(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2)) : shbit3(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2)) : shbit4(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2)) : shbit5(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2)) : shbit6(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2)) : shbit7(_sampleIndex) = CurrentPixel.R
                        End If
                        _sampleIndex += 1
                    Else

                        ' Pass 1 repeats the same row reads but stores red then green, at indices
                        ' 16 above pass 0's for the same row.
                        If _blockColumn < _outputBitmap.Size.Width Then
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2))
                            shbit(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2)) : shbit1(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2)) : shbit2(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2)) : shbit3(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2)) : shbit4(_sampleIndex) = CurrentPixel.R

                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2)) : shbit5(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2)) : shbit6(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2)) : shbit7(_sampleIndex) = CurrentPixel.R
                        End If
                        _sampleIndex += 1
                        If _blockColumn < _outputBitmap.Size.Width Then
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2))
                            shbit(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2)) : shbit1(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2)) : shbit2(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2)) : shbit3(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2)) : shbit4(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2)) : shbit5(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2)) : shbit6(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2)) : shbit7(_sampleIndex) = CurrentPixel.G
                        End If
                        _sampleIndex += 1

                    End If
                    _blockRow2 += 1
                Loop While _blockRow2 <= 7
                ' After eight rows the next pass starts; after pass 1 the outer loop moves on to
                ' the next column.
                charvatre += 1
            Loop While charvatre <= 1
            _blockColumn += 1
        Loop While _blockColumn <= 255
        ' Maps every stored value through the same curve in each of the eight arrays. First 19 is
        ' subtracted with a floor of 0, so raw 0-255 becomes 0-236 and raw 0-19 all become 0.
        _blockRow = 0
        Do
            If shbit(_blockRow) > 19 Then
                shbit(_blockRow) = shbit(_blockRow) - 19
            Else
                shbit(_blockRow) = 0
            End If
            ' The top value 236, from raw 255, jumps to 2047, the largest 11-bit number, which
            ' planes 0-10 below can hold.
            If shbit(_blockRow) = 236 Then shbit(_blockRow) = 2047
            ' The ranges are tested from the top down on purpose: every mapped result is larger
            ' than the upper bound of each later test, so a value is changed at most once. Testing
            ' the low ranges first would re-map results: 20-37 gives 22-56, which the 38-55 test
            ' would then catch again. Example: raw 150 becomes 131, falls in 128-145, and maps to
            ' (131-127)*8+506 = 538.
            If shbit(_blockRow) < 236 And shbit(_blockRow) > 217 Then shbit(_blockRow) = (shbit(_blockRow) - 217) * 24 + 1586
            If shbit(_blockRow) < 218 And shbit(_blockRow) > 199 Then shbit(_blockRow) = (shbit(_blockRow) - 199) * 18 + 1262
            If shbit(_blockRow) < 200 And shbit(_blockRow) > 181 Then shbit(_blockRow) = (shbit(_blockRow) - 181) * 14 + 1010
            If shbit(_blockRow) < 182 And shbit(_blockRow) > 163 Then shbit(_blockRow) = (shbit(_blockRow) - 163) * 11 + 812
            If shbit(_blockRow) < 164 And shbit(_blockRow) > 145 Then shbit(_blockRow) = (shbit(_blockRow) - 145) * 9 + 650
            If shbit(_blockRow) < 146 And shbit(_blockRow) > 127 Then shbit(_blockRow) = (shbit(_blockRow) - 127) * 8 + 506
            If shbit(_blockRow) < 128 And shbit(_blockRow) > 109 Then shbit(_blockRow) = (shbit(_blockRow) - 109) * 7 + 380
            If shbit(_blockRow) < 110 And shbit(_blockRow) > 91 Then shbit(_blockRow) = (shbit(_blockRow) - 91) * 6 + 272
            If shbit(_blockRow) < 92 And shbit(_blockRow) > 73 Then shbit(_blockRow) = (shbit(_blockRow) - 73) * 5 + 182
            If shbit(_blockRow) < 74 And shbit(_blockRow) > 55 Then shbit(_blockRow) = (shbit(_blockRow) - 55) * 4 + 110
            If shbit(_blockRow) < 56 And shbit(_blockRow) > 37 Then shbit(_blockRow) = (shbit(_blockRow) - 37) * 3 + 56
            ' Values 1-19 match no range and pass unchanged. Each segment starts just above the
            ' previous one's end, so the curve rises steadily, with wider steps near the top: 37
            ' maps to 56 and 38 to 59, while 217 maps to 1586 and 218 to 1610.
            If shbit(_blockRow) < 38 And shbit(_blockRow) > 19 Then shbit(_blockRow) = (shbit(_blockRow) - 19) * 2 + 20
            ' The other seven bands use the identical subtraction and segment table, so a change
            ' to the curve has to be made in all eight blocks alike.
            If shbit1(_blockRow) > 19 Then
                shbit1(_blockRow) = shbit1(_blockRow) - 19
            Else
                shbit1(_blockRow) = 0
            End If
            If shbit1(_blockRow) = 236 Then shbit1(_blockRow) = 2047
            If shbit1(_blockRow) < 236 And shbit1(_blockRow) > 217 Then shbit1(_blockRow) = (shbit1(_blockRow) - 217) * 24 + 1586
            If shbit1(_blockRow) < 218 And shbit1(_blockRow) > 199 Then shbit1(_blockRow) = (shbit1(_blockRow) - 199) * 18 + 1262
            If shbit1(_blockRow) < 200 And shbit1(_blockRow) > 181 Then shbit1(_blockRow) = (shbit1(_blockRow) - 181) * 14 + 1010
            If shbit1(_blockRow) < 182 And shbit1(_blockRow) > 163 Then shbit1(_blockRow) = (shbit1(_blockRow) - 163) * 11 + 812
            If shbit1(_blockRow) < 164 And shbit1(_blockRow) > 145 Then shbit1(_blockRow) = (shbit1(_blockRow) - 145) * 9 + 650
            If shbit1(_blockRow) < 146 And shbit1(_blockRow) > 127 Then shbit1(_blockRow) = (shbit1(_blockRow) - 127) * 8 + 506
            If shbit1(_blockRow) < 128 And shbit1(_blockRow) > 109 Then shbit1(_blockRow) = (shbit1(_blockRow) - 109) * 7 + 380
            If shbit1(_blockRow) < 110 And shbit1(_blockRow) > 91 Then shbit1(_blockRow) = (shbit1(_blockRow) - 91) * 6 + 272
            If shbit1(_blockRow) < 92 And shbit1(_blockRow) > 73 Then shbit1(_blockRow) = (shbit1(_blockRow) - 73) * 5 + 182
            If shbit1(_blockRow) < 74 And shbit1(_blockRow) > 55 Then shbit1(_blockRow) = (shbit1(_blockRow) - 55) * 4 + 110
            If shbit1(_blockRow) < 56 And shbit1(_blockRow) > 37 Then shbit1(_blockRow) = (shbit1(_blockRow) - 37) * 3 + 56
            If shbit1(_blockRow) < 38 And shbit1(_blockRow) > 19 Then shbit1(_blockRow) = (shbit1(_blockRow) - 19) * 2 + 20
            If shbit2(_blockRow) > 19 Then
                shbit2(_blockRow) = shbit2(_blockRow) - 19
            Else
                shbit2(_blockRow) = 0
            End If
            If shbit2(_blockRow) = 236 Then shbit2(_blockRow) = 2047
            If shbit2(_blockRow) < 236 And shbit2(_blockRow) > 217 Then shbit2(_blockRow) = (shbit2(_blockRow) - 217) * 24 + 1586
            If shbit2(_blockRow) < 218 And shbit2(_blockRow) > 199 Then shbit2(_blockRow) = (shbit2(_blockRow) - 199) * 18 + 1262
            If shbit2(_blockRow) < 200 And shbit2(_blockRow) > 181 Then shbit2(_blockRow) = (shbit2(_blockRow) - 181) * 14 + 1010
            If shbit2(_blockRow) < 182 And shbit2(_blockRow) > 163 Then shbit2(_blockRow) = (shbit2(_blockRow) - 163) * 11 + 812
            If shbit2(_blockRow) < 164 And shbit2(_blockRow) > 145 Then shbit2(_blockRow) = (shbit2(_blockRow) - 145) * 9 + 650
            If shbit2(_blockRow) < 146 And shbit2(_blockRow) > 127 Then shbit2(_blockRow) = (shbit2(_blockRow) - 127) * 8 + 506
            If shbit2(_blockRow) < 128 And shbit2(_blockRow) > 109 Then shbit2(_blockRow) = (shbit2(_blockRow) - 109) * 7 + 380
            If shbit2(_blockRow) < 110 And shbit2(_blockRow) > 91 Then shbit2(_blockRow) = (shbit2(_blockRow) - 91) * 6 + 272
            If shbit2(_blockRow) < 92 And shbit2(_blockRow) > 73 Then shbit2(_blockRow) = (shbit2(_blockRow) - 73) * 5 + 182
            If shbit2(_blockRow) < 74 And shbit2(_blockRow) > 55 Then shbit2(_blockRow) = (shbit2(_blockRow) - 55) * 4 + 110
            If shbit2(_blockRow) < 56 And shbit2(_blockRow) > 37 Then shbit2(_blockRow) = (shbit2(_blockRow) - 37) * 3 + 56
            If shbit2(_blockRow) < 38 And shbit2(_blockRow) > 19 Then shbit2(_blockRow) = (shbit2(_blockRow) - 19) * 2 + 20
            If shbit3(_blockRow) > 19 Then
                shbit3(_blockRow) = shbit3(_blockRow) - 19
            Else
                shbit3(_blockRow) = 0
            End If
            If shbit3(_blockRow) = 236 Then shbit3(_blockRow) = 2047
            If shbit3(_blockRow) < 236 And shbit3(_blockRow) > 217 Then shbit3(_blockRow) = (shbit3(_blockRow) - 217) * 24 + 1586
            If shbit3(_blockRow) < 218 And shbit3(_blockRow) > 199 Then shbit3(_blockRow) = (shbit3(_blockRow) - 199) * 18 + 1262
            If shbit3(_blockRow) < 200 And shbit3(_blockRow) > 181 Then shbit3(_blockRow) = (shbit3(_blockRow) - 181) * 14 + 1010
            If shbit3(_blockRow) < 182 And shbit3(_blockRow) > 163 Then shbit3(_blockRow) = (shbit3(_blockRow) - 163) * 11 + 812
            If shbit3(_blockRow) < 164 And shbit3(_blockRow) > 145 Then shbit3(_blockRow) = (shbit3(_blockRow) - 145) * 9 + 650
            If shbit3(_blockRow) < 146 And shbit3(_blockRow) > 127 Then shbit3(_blockRow) = (shbit3(_blockRow) - 127) * 8 + 506
            If shbit3(_blockRow) < 128 And shbit3(_blockRow) > 109 Then shbit3(_blockRow) = (shbit3(_blockRow) - 109) * 7 + 380
            If shbit3(_blockRow) < 110 And shbit3(_blockRow) > 91 Then shbit3(_blockRow) = (shbit3(_blockRow) - 91) * 6 + 272
            If shbit3(_blockRow) < 92 And shbit3(_blockRow) > 73 Then shbit3(_blockRow) = (shbit3(_blockRow) - 73) * 5 + 182
            If shbit3(_blockRow) < 74 And shbit3(_blockRow) > 55 Then shbit3(_blockRow) = (shbit3(_blockRow) - 55) * 4 + 110
            If shbit3(_blockRow) < 56 And shbit3(_blockRow) > 37 Then shbit3(_blockRow) = (shbit3(_blockRow) - 37) * 3 + 56
            If shbit3(_blockRow) < 38 And shbit3(_blockRow) > 19 Then shbit3(_blockRow) = (shbit3(_blockRow) - 19) * 2 + 20
            If shbit4(_blockRow) > 19 Then
                shbit4(_blockRow) = shbit4(_blockRow) - 19
            Else
                shbit4(_blockRow) = 0
            End If
            If shbit4(_blockRow) = 236 Then shbit4(_blockRow) = 2047
            If shbit4(_blockRow) < 236 And shbit4(_blockRow) > 217 Then shbit4(_blockRow) = (shbit4(_blockRow) - 217) * 24 + 1586
            If shbit4(_blockRow) < 218 And shbit4(_blockRow) > 199 Then shbit4(_blockRow) = (shbit4(_blockRow) - 199) * 18 + 1262
            If shbit4(_blockRow) < 200 And shbit4(_blockRow) > 181 Then shbit4(_blockRow) = (shbit4(_blockRow) - 181) * 14 + 1010
            If shbit4(_blockRow) < 182 And shbit4(_blockRow) > 163 Then shbit4(_blockRow) = (shbit4(_blockRow) - 163) * 11 + 812
            If shbit4(_blockRow) < 164 And shbit4(_blockRow) > 145 Then shbit4(_blockRow) = (shbit4(_blockRow) - 145) * 9 + 650
            If shbit4(_blockRow) < 146 And shbit4(_blockRow) > 127 Then shbit4(_blockRow) = (shbit4(_blockRow) - 127) * 8 + 506
            If shbit4(_blockRow) < 128 And shbit4(_blockRow) > 109 Then shbit4(_blockRow) = (shbit4(_blockRow) - 109) * 7 + 380
            If shbit4(_blockRow) < 110 And shbit4(_blockRow) > 91 Then shbit4(_blockRow) = (shbit4(_blockRow) - 91) * 6 + 272
            If shbit4(_blockRow) < 92 And shbit4(_blockRow) > 73 Then shbit4(_blockRow) = (shbit4(_blockRow) - 73) * 5 + 182
            If shbit4(_blockRow) < 74 And shbit4(_blockRow) > 55 Then shbit4(_blockRow) = (shbit4(_blockRow) - 55) * 4 + 110
            If shbit4(_blockRow) < 56 And shbit4(_blockRow) > 37 Then shbit4(_blockRow) = (shbit4(_blockRow) - 37) * 3 + 56
            If shbit4(_blockRow) < 38 And shbit4(_blockRow) > 19 Then shbit4(_blockRow) = (shbit4(_blockRow) - 19) * 2 + 20
            If shbit5(_blockRow) > 19 Then
                shbit5(_blockRow) = shbit5(_blockRow) - 19
            Else
                shbit5(_blockRow) = 0
            End If
            If shbit5(_blockRow) = 236 Then shbit5(_blockRow) = 2047
            If shbit5(_blockRow) < 236 And shbit5(_blockRow) > 217 Then shbit5(_blockRow) = (shbit5(_blockRow) - 217) * 24 + 1586
            If shbit5(_blockRow) < 218 And shbit5(_blockRow) > 199 Then shbit5(_blockRow) = (shbit5(_blockRow) - 199) * 18 + 1262
            If shbit5(_blockRow) < 200 And shbit5(_blockRow) > 181 Then shbit5(_blockRow) = (shbit5(_blockRow) - 181) * 14 + 1010
            If shbit5(_blockRow) < 182 And shbit5(_blockRow) > 163 Then shbit5(_blockRow) = (shbit5(_blockRow) - 163) * 11 + 812
            If shbit5(_blockRow) < 164 And shbit5(_blockRow) > 145 Then shbit5(_blockRow) = (shbit5(_blockRow) - 145) * 9 + 650
            If shbit5(_blockRow) < 146 And shbit5(_blockRow) > 127 Then shbit5(_blockRow) = (shbit5(_blockRow) - 127) * 8 + 506
            If shbit5(_blockRow) < 128 And shbit5(_blockRow) > 109 Then shbit5(_blockRow) = (shbit5(_blockRow) - 109) * 7 + 380
            If shbit5(_blockRow) < 110 And shbit5(_blockRow) > 91 Then shbit5(_blockRow) = (shbit5(_blockRow) - 91) * 6 + 272
            If shbit5(_blockRow) < 92 And shbit5(_blockRow) > 73 Then shbit5(_blockRow) = (shbit5(_blockRow) - 73) * 5 + 182
            If shbit5(_blockRow) < 74 And shbit5(_blockRow) > 55 Then shbit5(_blockRow) = (shbit5(_blockRow) - 55) * 4 + 110
            If shbit5(_blockRow) < 56 And shbit5(_blockRow) > 37 Then shbit5(_blockRow) = (shbit5(_blockRow) - 37) * 3 + 56
            If shbit5(_blockRow) < 38 And shbit5(_blockRow) > 19 Then shbit5(_blockRow) = (shbit5(_blockRow) - 19) * 2 + 20
            If shbit6(_blockRow) > 19 Then
                shbit6(_blockRow) = shbit6(_blockRow) - 19
            Else
                shbit6(_blockRow) = 0
            End If
            If shbit6(_blockRow) = 236 Then shbit6(_blockRow) = 2047
            If shbit6(_blockRow) < 236 And shbit6(_blockRow) > 217 Then shbit6(_blockRow) = (shbit6(_blockRow) - 217) * 24 + 1586
            If shbit6(_blockRow) < 218 And shbit6(_blockRow) > 199 Then shbit6(_blockRow) = (shbit6(_blockRow) - 199) * 18 + 1262
            If shbit6(_blockRow) < 200 And shbit6(_blockRow) > 181 Then shbit6(_blockRow) = (shbit6(_blockRow) - 181) * 14 + 1010
            If shbit6(_blockRow) < 182 And shbit6(_blockRow) > 163 Then shbit6(_blockRow) = (shbit6(_blockRow) - 163) * 11 + 812
            If shbit6(_blockRow) < 164 And shbit6(_blockRow) > 145 Then shbit6(_blockRow) = (shbit6(_blockRow) - 145) * 9 + 650
            If shbit6(_blockRow) < 146 And shbit6(_blockRow) > 127 Then shbit6(_blockRow) = (shbit6(_blockRow) - 127) * 8 + 506
            If shbit6(_blockRow) < 128 And shbit6(_blockRow) > 109 Then shbit6(_blockRow) = (shbit6(_blockRow) - 109) * 7 + 380
            If shbit6(_blockRow) < 110 And shbit6(_blockRow) > 91 Then shbit6(_blockRow) = (shbit6(_blockRow) - 91) * 6 + 272
            If shbit6(_blockRow) < 92 And shbit6(_blockRow) > 73 Then shbit6(_blockRow) = (shbit6(_blockRow) - 73) * 5 + 182
            If shbit6(_blockRow) < 74 And shbit6(_blockRow) > 55 Then shbit6(_blockRow) = (shbit6(_blockRow) - 55) * 4 + 110
            If shbit6(_blockRow) < 56 And shbit6(_blockRow) > 37 Then shbit6(_blockRow) = (shbit6(_blockRow) - 37) * 3 + 56
            If shbit6(_blockRow) < 38 And shbit6(_blockRow) > 19 Then shbit6(_blockRow) = (shbit6(_blockRow) - 19) * 2 + 20
            If shbit7(_blockRow) > 19 Then
                shbit7(_blockRow) = shbit7(_blockRow) - 19
            Else
                shbit7(_blockRow) = 0
            End If
            If shbit7(_blockRow) = 236 Then shbit7(_blockRow) = 2047
            If shbit7(_blockRow) < 236 And shbit7(_blockRow) > 217 Then shbit7(_blockRow) = (shbit7(_blockRow) - 217) * 24 + 1586
            If shbit7(_blockRow) < 218 And shbit7(_blockRow) > 199 Then shbit7(_blockRow) = (shbit7(_blockRow) - 199) * 18 + 1262
            If shbit7(_blockRow) < 200 And shbit7(_blockRow) > 181 Then shbit7(_blockRow) = (shbit7(_blockRow) - 181) * 14 + 1010
            If shbit7(_blockRow) < 182 And shbit7(_blockRow) > 163 Then shbit7(_blockRow) = (shbit7(_blockRow) - 163) * 11 + 812
            If shbit7(_blockRow) < 164 And shbit7(_blockRow) > 145 Then shbit7(_blockRow) = (shbit7(_blockRow) - 145) * 9 + 650
            If shbit7(_blockRow) < 146 And shbit7(_blockRow) > 127 Then shbit7(_blockRow) = (shbit7(_blockRow) - 127) * 8 + 506
            If shbit7(_blockRow) < 128 And shbit7(_blockRow) > 109 Then shbit7(_blockRow) = (shbit7(_blockRow) - 109) * 7 + 380
            If shbit7(_blockRow) < 110 And shbit7(_blockRow) > 91 Then shbit7(_blockRow) = (shbit7(_blockRow) - 91) * 6 + 272
            If shbit7(_blockRow) < 92 And shbit7(_blockRow) > 73 Then shbit7(_blockRow) = (shbit7(_blockRow) - 73) * 5 + 182
            If shbit7(_blockRow) < 74 And shbit7(_blockRow) > 55 Then shbit7(_blockRow) = (shbit7(_blockRow) - 55) * 4 + 110
            If shbit7(_blockRow) < 56 And shbit7(_blockRow) > 37 Then shbit7(_blockRow) = (shbit7(_blockRow) - 37) * 3 + 56
            If shbit7(_blockRow) < 38 And shbit7(_blockRow) > 19 Then shbit7(_blockRow) = (shbit7(_blockRow) - 19) * 2 + 20
            ' Only indices 0-8191 are mapped; slot 8192 of each array is never filled or read.
            _blockRow += 1
        Loop While _blockRow <= 8191

        ' ColumnOffset is reused here as the plane index, clearing planes 0-11 for all 8192
        ' samples. The planes are built by adding, so without this they would keep bits from an
        ' earlier call. ColumnOffset ends at 12 after this loop.
        ColumnOffset = 0
        Do
            _blockRow2 = 0
            Do
                _bitPlanes(_blockRow2, ColumnOffset) = 0
                _blockRow2 += 1
            Loop While _blockRow2 <= 8191

            ColumnOffset += 1
        Loop While ColumnOffset <= 11
        bitMask = 0
        bitIndex = 0
        ' Bytes before the right-aligned copy start must read as zero in every plane.
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)

        ' The checkbox chooses the format. Ticked writes eleven planes carrying the full curved
        ' values; unticked writes one plane with a bit set wherever a band value is above 50.
        If BackupCheck.Checked = True Then
            _blockRow2 = 0
            ' For each sample and each bit b from 0 to 10, builds one byte in _bitPlanes(sample,
            ' b) whose bit k is bit b of band k's value, so the eight bands share each byte.
            Do
                bitIndex = 0
                Do
                    bitMask = 0
                    ' bitMask is 2^bitIndex, the mask for bit bitIndex of the 11-bit value.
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

                    ' Example: if shbit holds 538, which is 512+16+8+2, band 0 adds 1 to planes 1,
                    ' 3, 4 and 9 of that sample and nothing to the rest. The sums never pass 255,
                    ' since each band adds a different power of two once.
                    If (shbit(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 1
                    If (shbit1(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 2
                    If (shbit2(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 4
                    If (shbit3(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 8
                    If (shbit4(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 16
                    If (shbit5(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 32
                    If (shbit6(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 64
                    If (shbit7(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 128
                    bitIndex += 1
                Loop While bitIndex <= 10
                _blockRow2 += 1
            Loop While _blockRow2 <= 8191

            ' A picture W columns wide fills W*32 samples. They are copied right-aligned so
            ' the last sample lands at 8191. Example: W = 100 gives 3200 bytes at 4992-8191. A W
            ' above 256 counts as 256. Entries before the start stay zero, as _outputBuffer is
            ' cleared first.
            bitIndex = 0
            ' Repeats the right-aligned copy for each of planes 0-10; plane 11 was cleared but is
            ' never copied or written.
            Do
                ' A width of 0 gives an upper bound of -1, so nothing is copied and the plane
                ' stays all zero.
                For _blockColumn = 0 To Math.Min(_outputBitmap.Size.Width, 256) * 2 * 16 - 1
                    _outputBuffer(_blockColumn + (8192 - Math.Min(_outputBitmap.Size.Width, 256) * 2 * 16), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next

                bitIndex += 1
            Loop While bitIndex <= 10
            bitIndex = 0
            ' Writes plane by plane: all 8192 bytes of plane 0, then plane 1, up to plane 10,
            ' 90112 bytes in all. Within a plane the bytes follow sample order, so byte 8191 is
            ' the last sample of the rightmost copied column.
            Do
                _blockRow = 0
                Do
                    _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
                    _blockRow += 1
                Loop While _blockRow <= 8191
                bitIndex += 1
            Loop While bitIndex <= 10
        Else
            ' In the single-plane path the threshold applies to the curved value, not the raw
            ' byte. Example: raw 54 becomes 35, then (35-19)*2+20 = 52, which is above 50 and lit;
            ' raw 53 gives 50, which is not. Band k sets bit k, the same layout as plane 0 of the
            ' other path.
            _blockRow2 = 0
            Do
                If shbit(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 1
                If shbit1(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 2
                If shbit2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 4
                If shbit3(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 8
                If shbit4(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 16
                If shbit5(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 32
                If shbit6(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 64
                If shbit7(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 128
                _blockRow2 += 1
            Loop While _blockRow2 <= 8191
            bitIndex = 0
            ' Only plane 0 is aligned into _outputBuffer, with the same right alignment as the
            ' eleven-plane path.
            For _blockColumn = 0 To Math.Min(_outputBitmap.Size.Width, 256) * 2 * 16 - 1
                _outputBuffer(_blockColumn + (8192 - Math.Min(_outputBitmap.Size.Width, 256) * 2 * 16), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next

            bitIndex = 0
            _blockRow = 0
            ' Writes just plane 0, 8192 bytes, so this output is one eleventh the size of the
            ' other path's.
            Do
                _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
                _blockRow += 1
            Loop While _blockRow <= 8191
        End If

        ' Set only after the last WriteByte has returned, so _isComplete turns true only once the
        ' stream has received every byte.
        _isComplete = True
        Return Nothing
    End Function
End Class
