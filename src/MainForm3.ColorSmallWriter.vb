' Turns the loaded bitmap into a bit-plane byte stream in four stages run in a fixed order. First
' it samples pixels into eight band arrays, then remaps each band value through a piecewise-linear
' brightness curve. Next it packs the bands into the two-dimensional _bitPlanes array, and finally
' it copies the planes right-aligned into _outputBuffer before writing them to _outputStream. Each
' stage reads only what the stage before it left, so reordering them would pack raw bytes or write
' an empty buffer. The BackupCheck checkbox decides which packing runs, and _isComplete is set
' only once the whole stream has been written.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the sign data from _sourceBitmap. It samples 128 columns of 32 slots each into
    ''' eight bands of 8 rows, maps each sample onto an 11-bit brightness curve, and packs the
    ''' eight bands into bytes one bit plane at a time. It then writes either 11 planes (45056
    ''' bytes) or one on/off plane (4096 bytes) to _outputStream. Columns past 128 are not
    ''' read.
    ''' </summary>
    Public Function ExportTiles2()


        ' _outputBitmap becomes a second reference to the same Bitmap object, and every GetPixel
        ' and Size read below goes through it; pixels are only read, never changed.
        _outputBitmap = _sourceBitmap
        ' bitIndex picks one curve bit from 0 to 10 in the multi-plane branch and stays 0 in the
        ' single-plane branch; bitMask holds 2 to the power bitIndex.
        Dim bitMask As Integer, bitIndex As Integer
        ' VB array bounds are inclusive, so each band holds 4097 Int16 entries, of which 0 to 4095
        ' are used. New arrays start at zero, which is the value a slot keeps when its pixel is
        ' not read. Int16 is needed because the curve below stores values up to 2047, which do not
        ' fit in a byte.
        Dim band0(4096), band1(4096), band2(4096), band3(4096), band4(4096), band5(4096), band6(4096), band7(4096) As Int16
        ' ColumnOffset and _blockRow are both added to pixel coordinates during sampling, and both
        ' are reused as loop counters further down: the curve loop ends with _blockRow at 4096 and
        ' the clearing loop with ColumnOffset at 12. They are set to zero here rather than relying
        ' on earlier values, and _sampleIndex restarts at slot 0.
        ColumnOffset = 0 : _blockRow = 0 : _sampleIndex = 0
        Dim colorPass As Byte
        ' Each column fills 32 consecutive slots. Pass 0 stores R and G for rows 0 to 7 in slots 0
        ' to 15, and pass 1 stores B and R in slots 16 to 31. Column c therefore starts at slot
        ' c*32, and column 127 ends at slot 4095.
        For _blockColumn = 0 To 127
            For colorPass = 0 To 1
                ' With _blockRow at 0, band 0 reads y = 7 - _blockRow2. Row 0 of each band is
                ' therefore the lowest image line of its strip (y 7 for band 0), and row 7 is the
                ' highest (y 0).
                For _blockRow2 = 0 To 7
                    If colorPass = 0 Then
                        ' A column at or past the image width skips every read, so its slots stay
                        ' 0 in all eight bands. ColumnOffset is 0 throughout sampling, so x equals
                        ' _blockColumn.
                        If _blockColumn < _outputBitmap.Size.Width Then
                            ' Band 0 covers image rows 7 down to 0; the channel byte is stored as
                            ' an Int16 from 0 to 255.
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2)) : band0(_sampleIndex) = CurrentPixel.R
                            ' Band k reads y from 8k+7 down to 8k; a row past the bottom of
                            ' the image is not read and its sample stays 0.
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2)) : band1(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2)) : band2(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2)) : band3(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2)) : band4(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2)) : band5(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2)) : band6(_sampleIndex) = CurrentPixel.R
                            ' Band 7 covers rows 63 down to 56. For a 60-row image the test passes
                            ' only for _blockRow2 4 to 7, so y 59 to 56 are read and the other
                            ' four slots stay 0.
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2)) : band7(_sampleIndex) = CurrentPixel.R
                        End If
                        ' The index advances whether or not the column was read, which keeps every
                        ' slot tied to its column and row even past the image width.
                        _sampleIndex = _sampleIndex + 1
                        If _blockColumn < _outputBitmap.Size.Width Then
                            ' The second slot of the pass 0 pair takes green from the same pixel.
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2)) : band0(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2)) : band1(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2)) : band2(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2)) : band3(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2)) : band4(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2)) : band5(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2)) : band6(_sampleIndex) = CurrentPixel.G
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2)) : band7(_sampleIndex) = CurrentPixel.G
                        End If
                        _sampleIndex = _sampleIndex + 1
                    Else
                        If _blockColumn < _outputBitmap.Size.Width Then
                            ' Pass 1 starts at slot c*32 + 16 and stores blue first for each row.
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2)) : band0(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2)) : band1(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2)) : band2(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2)) : band3(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2)) : band4(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2)) : band5(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2)) : band6(_sampleIndex) = CurrentPixel.B
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2)) : band7(_sampleIndex) = CurrentPixel.B
                        End If
                        _sampleIndex = _sampleIndex + 1
                        If _blockColumn < _outputBitmap.Size.Width Then
                            ' Red is read again for the second slot of each pass 1 pair. Across a
                            ' column, red fills 16 of the 32 slots, and green and blue fill 8
                            ' each.
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 7 - (_blockRow + _blockRow2)) : band0(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 15 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2)) : band1(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 23 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 23 - (_blockRow + _blockRow2)) : band2(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2)) : band3(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 39 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 39 - (_blockRow + _blockRow2)) : band4(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2)) : band5(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 55 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 55 - (_blockRow + _blockRow2)) : band6(_sampleIndex) = CurrentPixel.R
                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2)) : band7(_sampleIndex) = CurrentPixel.R
                        End If
                        ' After both passes, _sampleIndex has advanced by exactly 32 for this
                        ' column.
                        _sampleIndex = _sampleIndex + 1
                    End If
                Next _blockRow2
            Next colorPass
        Next _blockColumn
        'radif giri
        For _blockRow = 0 To 4095
            'giri gheymat
            If band0(_blockRow) > 19 Then
                ' Shifting down by 19 and clamping at 0 gives v from 0 to 236; raw 20 gives 1, and
                ' raw 0 to 19 all give 0.
                band0(_blockRow) = band0(_blockRow) - 19
            Else
                band0(_blockRow) = 0
            End If
            ' Only raw 255 reaches 236, and it alone maps to 2047, the largest 11-bit value.
            If band0(_blockRow) = 236 Then
                band0(_blockRow) = 2047
            End If
            ' The checks run from the highest segment downward. Each mapped result is larger than
            ' its input and above every later range, so a value changed here is never caught again
            ' by a lower check. Testing low segments first would remap outputs a second time.
            ' Values 0 to 19 match no segment and pass through unchanged.
            If 236 > band0(_blockRow) And band0(_blockRow) > 217 Then
                ' v 218 to 235 uses slope 24 from base 1586: v 218 gives 1610 and v 235 gives
                ' 2018.
                band0(_blockRow) = ((band0(_blockRow) - 217) * 24) + 1586
            End If
            If 218 > band0(_blockRow) And band0(_blockRow) > 199 Then
                ' v 200 to 217 uses slope 18; its top, v 217, gives 18*18 + 1262 = 1586, the same
                ' base the segment above starts from.
                band0(_blockRow) = ((band0(_blockRow) - 199) * 18) + 1262
            End If
            If 200 > band0(_blockRow) And band0(_blockRow) > 181 Then
                ' Example: raw 210 gives v 191, so (191 - 181) * 14 + 1010 = 1150.
                band0(_blockRow) = ((band0(_blockRow) - 181) * 14) + 1010
            End If
            If 182 > band0(_blockRow) And band0(_blockRow) > 163 Then
                ' Example: raw 200 gives v 181, so (181 - 163) * 11 + 812 = 1010.
                band0(_blockRow) = ((band0(_blockRow) - 163) * 11) + 812
            End If
            If 164 > band0(_blockRow) And band0(_blockRow) > 145 Then
                band0(_blockRow) = ((band0(_blockRow) - 145) * 9) + 650
            End If
            If 146 > band0(_blockRow) And band0(_blockRow) > 127 Then
                ' Example: raw 150 gives v 131, so (131 - 127) * 8 + 506 = 538.
                band0(_blockRow) = ((band0(_blockRow) - 127) * 8) + 506
            End If
            If 128 > band0(_blockRow) And band0(_blockRow) > 109 Then
                ' Slopes grow from 2 in the lowest segment to 24 in the highest, so one step of v
                ' moves the output further the brighter the sample already is.
                band0(_blockRow) = ((band0(_blockRow) - 109) * 7) + 380
            End If
            If 110 > band0(_blockRow) And band0(_blockRow) > 91 Then
                ' Example: raw 128 gives v 109, which misses the 110 to 127 test above and lands
                ' here: (109 - 91) * 6 + 272 = 380.
                band0(_blockRow) = ((band0(_blockRow) - 91) * 6) + 272
            End If
            If 92 > band0(_blockRow) And band0(_blockRow) > 73 Then
                ' Example: raw 100 gives v 81, so (81 - 73) * 5 + 182 = 222.
                band0(_blockRow) = ((band0(_blockRow) - 73) * 5) + 182
            End If
            If 74 > band0(_blockRow) And band0(_blockRow) > 55 Then
                ' Example: raw 80 gives v 61, so (61 - 55) * 4 + 110 = 134.
                band0(_blockRow) = ((band0(_blockRow) - 55) * 4) + 110
            End If
            If 56 > band0(_blockRow) And band0(_blockRow) > 37 Then
                ' v 38 to 55 maps to 59 to 110; v 38 gives 59, three above the 56 that v 37
                ' reaches below.
                band0(_blockRow) = ((band0(_blockRow) - 37) * 3) + 56
            End If
            If 38 > band0(_blockRow) And band0(_blockRow) > 19 Then
                ' v 20 to 37 maps to 22 to 56. Because v 19 is left at 19, the output steps from
                ' 19 straight to 22 at the first segment.
                band0(_blockRow) = ((band0(_blockRow) - 19) * 2) + 20
            End If


            ' Bands 1 to 7 repeat the same shift and curve on their own entry, each independently
            ' of the others.
            If band1(_blockRow) > 19 Then
                band1(_blockRow) = band1(_blockRow) - 19
            Else
                band1(_blockRow) = 0
            End If
            If band1(_blockRow) = 236 Then
                band1(_blockRow) = 2047
            End If
            If 236 > band1(_blockRow) And band1(_blockRow) > 217 Then
                band1(_blockRow) = ((band1(_blockRow) - 217) * 24) + 1586
            End If
            If 218 > band1(_blockRow) And band1(_blockRow) > 199 Then
                band1(_blockRow) = ((band1(_blockRow) - 199) * 18) + 1262
            End If
            If 200 > band1(_blockRow) And band1(_blockRow) > 181 Then
                band1(_blockRow) = ((band1(_blockRow) - 181) * 14) + 1010
            End If
            If 182 > band1(_blockRow) And band1(_blockRow) > 163 Then
                band1(_blockRow) = ((band1(_blockRow) - 163) * 11) + 812
            End If
            If 164 > band1(_blockRow) And band1(_blockRow) > 145 Then
                band1(_blockRow) = ((band1(_blockRow) - 145) * 9) + 650
            End If
            If 146 > band1(_blockRow) And band1(_blockRow) > 127 Then
                band1(_blockRow) = ((band1(_blockRow) - 127) * 8) + 506
            End If
            If 128 > band1(_blockRow) And band1(_blockRow) > 109 Then
                band1(_blockRow) = ((band1(_blockRow) - 109) * 7) + 380
            End If
            If 110 > band1(_blockRow) And band1(_blockRow) > 91 Then
                band1(_blockRow) = ((band1(_blockRow) - 91) * 6) + 272
            End If
            If 92 > band1(_blockRow) And band1(_blockRow) > 73 Then
                band1(_blockRow) = ((band1(_blockRow) - 73) * 5) + 182
            End If
            If 74 > band1(_blockRow) And band1(_blockRow) > 55 Then
                band1(_blockRow) = ((band1(_blockRow) - 55) * 4) + 110
            End If
            If 56 > band1(_blockRow) And band1(_blockRow) > 37 Then
                band1(_blockRow) = ((band1(_blockRow) - 37) * 3) + 56
            End If
            If 38 > band1(_blockRow) And band1(_blockRow) > 19 Then
                band1(_blockRow) = ((band1(_blockRow) - 19) * 2) + 20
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
                band2(_blockRow) = ((band2(_blockRow) - 217) * 24) + 1586
            End If
            If 218 > band2(_blockRow) And band2(_blockRow) > 199 Then
                band2(_blockRow) = ((band2(_blockRow) - 199) * 18) + 1262
            End If
            If 200 > band2(_blockRow) And band2(_blockRow) > 181 Then
                band2(_blockRow) = ((band2(_blockRow) - 181) * 14) + 1010
            End If
            If 182 > band2(_blockRow) And band2(_blockRow) > 163 Then
                band2(_blockRow) = ((band2(_blockRow) - 163) * 11) + 812
            End If
            If 164 > band2(_blockRow) And band2(_blockRow) > 145 Then
                band2(_blockRow) = ((band2(_blockRow) - 145) * 9) + 650
            End If
            If 146 > band2(_blockRow) And band2(_blockRow) > 127 Then
                band2(_blockRow) = ((band2(_blockRow) - 127) * 8) + 506
            End If
            If 128 > band2(_blockRow) And band2(_blockRow) > 109 Then
                band2(_blockRow) = ((band2(_blockRow) - 109) * 7) + 380
            End If
            If 110 > band2(_blockRow) And band2(_blockRow) > 91 Then
                band2(_blockRow) = ((band2(_blockRow) - 91) * 6) + 272
            End If
            If 92 > band2(_blockRow) And band2(_blockRow) > 73 Then
                band2(_blockRow) = ((band2(_blockRow) - 73) * 5) + 182
            End If
            If 74 > band2(_blockRow) And band2(_blockRow) > 55 Then
                band2(_blockRow) = ((band2(_blockRow) - 55) * 4) + 110
            End If
            If 56 > band2(_blockRow) And band2(_blockRow) > 37 Then
                band2(_blockRow) = ((band2(_blockRow) - 37) * 3) + 56
            End If
            If 38 > band2(_blockRow) And band2(_blockRow) > 19 Then
                band2(_blockRow) = ((band2(_blockRow) - 19) * 2) + 20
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
                band3(_blockRow) = ((band3(_blockRow) - 217) * 24) + 1586
            End If
            If 218 > band3(_blockRow) And band3(_blockRow) > 199 Then
                band3(_blockRow) = ((band3(_blockRow) - 199) * 18) + 1262
            End If
            If 200 > band3(_blockRow) And band3(_blockRow) > 181 Then
                band3(_blockRow) = ((band3(_blockRow) - 181) * 14) + 1010
            End If
            If 182 > band3(_blockRow) And band3(_blockRow) > 163 Then
                band3(_blockRow) = ((band3(_blockRow) - 163) * 11) + 812
            End If
            If 164 > band3(_blockRow) And band3(_blockRow) > 145 Then
                band3(_blockRow) = ((band3(_blockRow) - 145) * 9) + 650
            End If
            If 146 > band3(_blockRow) And band3(_blockRow) > 127 Then
                band3(_blockRow) = ((band3(_blockRow) - 127) * 8) + 506
            End If
            If 128 > band3(_blockRow) And band3(_blockRow) > 109 Then
                band3(_blockRow) = ((band3(_blockRow) - 109) * 7) + 380
            End If
            If 110 > band3(_blockRow) And band3(_blockRow) > 91 Then
                band3(_blockRow) = ((band3(_blockRow) - 91) * 6) + 272
            End If
            If 92 > band3(_blockRow) And band3(_blockRow) > 73 Then
                band3(_blockRow) = ((band3(_blockRow) - 73) * 5) + 182
            End If
            If 74 > band3(_blockRow) And band3(_blockRow) > 55 Then
                band3(_blockRow) = ((band3(_blockRow) - 55) * 4) + 110
            End If
            If 56 > band3(_blockRow) And band3(_blockRow) > 37 Then
                band3(_blockRow) = ((band3(_blockRow) - 37) * 3) + 56
            End If
            If 38 > band3(_blockRow) And band3(_blockRow) > 19 Then
                band3(_blockRow) = ((band3(_blockRow) - 19) * 2) + 20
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
                band4(_blockRow) = ((band4(_blockRow) - 217) * 24) + 1586
            End If
            If 218 > band4(_blockRow) And band4(_blockRow) > 199 Then
                band4(_blockRow) = ((band4(_blockRow) - 199) * 18) + 1262
            End If
            If 200 > band4(_blockRow) And band4(_blockRow) > 181 Then
                band4(_blockRow) = ((band4(_blockRow) - 181) * 14) + 1010
            End If
            If 182 > band4(_blockRow) And band4(_blockRow) > 163 Then
                band4(_blockRow) = ((band4(_blockRow) - 163) * 11) + 812
            End If
            If 164 > band4(_blockRow) And band4(_blockRow) > 145 Then
                band4(_blockRow) = ((band4(_blockRow) - 145) * 9) + 650
            End If
            If 146 > band4(_blockRow) And band4(_blockRow) > 127 Then
                band4(_blockRow) = ((band4(_blockRow) - 127) * 8) + 506
            End If
            If 128 > band4(_blockRow) And band4(_blockRow) > 109 Then
                band4(_blockRow) = ((band4(_blockRow) - 109) * 7) + 380
            End If
            If 110 > band4(_blockRow) And band4(_blockRow) > 91 Then
                band4(_blockRow) = ((band4(_blockRow) - 91) * 6) + 272
            End If
            If 92 > band4(_blockRow) And band4(_blockRow) > 73 Then
                band4(_blockRow) = ((band4(_blockRow) - 73) * 5) + 182
            End If
            If 74 > band4(_blockRow) And band4(_blockRow) > 55 Then
                band4(_blockRow) = ((band4(_blockRow) - 55) * 4) + 110
            End If
            If 56 > band4(_blockRow) And band4(_blockRow) > 37 Then
                band4(_blockRow) = ((band4(_blockRow) - 37) * 3) + 56
            End If
            If 38 > band4(_blockRow) And band4(_blockRow) > 19 Then
                band4(_blockRow) = ((band4(_blockRow) - 19) * 2) + 20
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
                band5(_blockRow) = ((band5(_blockRow) - 217) * 24) + 1586
            End If
            If 218 > band5(_blockRow) And band5(_blockRow) > 199 Then
                band5(_blockRow) = ((band5(_blockRow) - 199) * 18) + 1262
            End If
            If 200 > band5(_blockRow) And band5(_blockRow) > 181 Then
                band5(_blockRow) = ((band5(_blockRow) - 181) * 14) + 1010
            End If
            If 182 > band5(_blockRow) And band5(_blockRow) > 163 Then
                band5(_blockRow) = ((band5(_blockRow) - 163) * 11) + 812
            End If
            If 164 > band5(_blockRow) And band5(_blockRow) > 145 Then
                band5(_blockRow) = ((band5(_blockRow) - 145) * 9) + 650
            End If
            If 146 > band5(_blockRow) And band5(_blockRow) > 127 Then
                band5(_blockRow) = ((band5(_blockRow) - 127) * 8) + 506
            End If
            If 128 > band5(_blockRow) And band5(_blockRow) > 109 Then
                band5(_blockRow) = ((band5(_blockRow) - 109) * 7) + 380
            End If
            If 110 > band5(_blockRow) And band5(_blockRow) > 91 Then
                band5(_blockRow) = ((band5(_blockRow) - 91) * 6) + 272
            End If
            If 92 > band5(_blockRow) And band5(_blockRow) > 73 Then
                band5(_blockRow) = ((band5(_blockRow) - 73) * 5) + 182
            End If
            If 74 > band5(_blockRow) And band5(_blockRow) > 55 Then
                band5(_blockRow) = ((band5(_blockRow) - 55) * 4) + 110
            End If
            If 56 > band5(_blockRow) And band5(_blockRow) > 37 Then
                band5(_blockRow) = ((band5(_blockRow) - 37) * 3) + 56
            End If
            If 38 > band5(_blockRow) And band5(_blockRow) > 19 Then
                band5(_blockRow) = ((band5(_blockRow) - 19) * 2) + 20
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
                band6(_blockRow) = ((band6(_blockRow) - 217) * 24) + 1586
            End If
            If 218 > band6(_blockRow) And band6(_blockRow) > 199 Then
                band6(_blockRow) = ((band6(_blockRow) - 199) * 18) + 1262
            End If
            If 200 > band6(_blockRow) And band6(_blockRow) > 181 Then
                band6(_blockRow) = ((band6(_blockRow) - 181) * 14) + 1010
            End If
            If 182 > band6(_blockRow) And band6(_blockRow) > 163 Then
                band6(_blockRow) = ((band6(_blockRow) - 163) * 11) + 812
            End If
            If 164 > band6(_blockRow) And band6(_blockRow) > 145 Then
                band6(_blockRow) = ((band6(_blockRow) - 145) * 9) + 650
            End If
            If 146 > band6(_blockRow) And band6(_blockRow) > 127 Then
                band6(_blockRow) = ((band6(_blockRow) - 127) * 8) + 506
            End If
            If 128 > band6(_blockRow) And band6(_blockRow) > 109 Then
                band6(_blockRow) = ((band6(_blockRow) - 109) * 7) + 380
            End If
            If 110 > band6(_blockRow) And band6(_blockRow) > 91 Then
                band6(_blockRow) = ((band6(_blockRow) - 91) * 6) + 272
            End If
            If 92 > band6(_blockRow) And band6(_blockRow) > 73 Then
                band6(_blockRow) = ((band6(_blockRow) - 73) * 5) + 182
            End If
            If 74 > band6(_blockRow) And band6(_blockRow) > 55 Then
                band6(_blockRow) = ((band6(_blockRow) - 55) * 4) + 110
            End If
            If 56 > band6(_blockRow) And band6(_blockRow) > 37 Then
                band6(_blockRow) = ((band6(_blockRow) - 37) * 3) + 56
            End If
            If 38 > band6(_blockRow) And band6(_blockRow) > 19 Then
                band6(_blockRow) = ((band6(_blockRow) - 19) * 2) + 20
            End If


            ' After band 7 is processed, every used entry of every band lies between 0 and 2047
            ' and so fits in 11 bits.
            If band7(_blockRow) > 19 Then
                band7(_blockRow) = band7(_blockRow) - 19
            Else
                band7(_blockRow) = 0
            End If
            If band7(_blockRow) = 236 Then
                band7(_blockRow) = 2047
            End If
            If 236 > band7(_blockRow) And band7(_blockRow) > 217 Then
                band7(_blockRow) = ((band7(_blockRow) - 217) * 24) + 1586
            End If
            If 218 > band7(_blockRow) And band7(_blockRow) > 199 Then
                band7(_blockRow) = ((band7(_blockRow) - 199) * 18) + 1262
            End If
            If 200 > band7(_blockRow) And band7(_blockRow) > 181 Then
                band7(_blockRow) = ((band7(_blockRow) - 181) * 14) + 1010
            End If
            If 182 > band7(_blockRow) And band7(_blockRow) > 163 Then
                band7(_blockRow) = ((band7(_blockRow) - 163) * 11) + 812
            End If
            If 164 > band7(_blockRow) And band7(_blockRow) > 145 Then
                band7(_blockRow) = ((band7(_blockRow) - 145) * 9) + 650
            End If
            If 146 > band7(_blockRow) And band7(_blockRow) > 127 Then
                band7(_blockRow) = ((band7(_blockRow) - 127) * 8) + 506
            End If
            If 128 > band7(_blockRow) And band7(_blockRow) > 109 Then
                band7(_blockRow) = ((band7(_blockRow) - 109) * 7) + 380
            End If
            If 110 > band7(_blockRow) And band7(_blockRow) > 91 Then
                band7(_blockRow) = ((band7(_blockRow) - 91) * 6) + 272
            End If
            If 92 > band7(_blockRow) And band7(_blockRow) > 73 Then
                band7(_blockRow) = ((band7(_blockRow) - 73) * 5) + 182
            End If
            If 74 > band7(_blockRow) And band7(_blockRow) > 55 Then
                band7(_blockRow) = ((band7(_blockRow) - 55) * 4) + 110
            End If
            If 56 > band7(_blockRow) And band7(_blockRow) > 37 Then
                band7(_blockRow) = ((band7(_blockRow) - 37) * 3) + 56
            End If
            If 38 > band7(_blockRow) And band7(_blockRow) > 19 Then
                band7(_blockRow) = ((band7(_blockRow) - 19) * 2) + 20
            End If

        Next _blockRow

        ' _bitPlanes is filled by adding bit weights, not by assignment, so it must be zeroed
        ' first; otherwise the bytes from a previous call would be added to.
        For ColumnOffset = 0 To 11
            For _blockRow2 = 0 To 4095
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next _blockRow2
        Next ColumnOffset

        bitMask = 0 : bitIndex = 0
        ' Clears every value left in the buffer from an earlier export, in all planes.
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
        ' When the checkbox is ticked, all 11 curve bits are written as separate planes; otherwise
        ' one plane is written, thresholded on the curve value.
        If BackupCheck.Checked = True Then
            ' The outer loop runs over slots and the inner loop over bits, so _bitPlanes(slot,
            ' bit) ends up holding the packed byte for that slot and bit.
            For _blockRow2 = 0 To 4095
                For bitIndex = 0 To 10
                    ' The If chain sets bitMask to 2 to the power bitIndex, from 1 for bit 0 up to
                    ' 1024 for bit 10. Bits 0 to 10 cover every value up to 2047, so the whole
                    ' curve range is represented.
                    bitMask = 0
                    If bitIndex = 0 Then
                        bitMask = 1
                    End If
                    If bitIndex = 1 Then
                        bitMask = 2
                    End If
                    If bitIndex = 2 Then
                        bitMask = 4
                    End If
                    If bitIndex = 3 Then
                        bitMask = 8
                    End If
                    If bitIndex = 4 Then
                        bitMask = 16
                    End If
                    If bitIndex = 5 Then
                        bitMask = 32
                    End If
                    If bitIndex = 6 Then
                        bitMask = 64
                    End If
                    If bitIndex = 7 Then
                        bitMask = 128
                    End If
                    If bitIndex = 8 Then
                        bitMask = 256
                    End If
                    If bitIndex = 9 Then
                        bitMask = 512
                    End If
                    If bitIndex = 10 Then
                        bitMask = 1024
                    End If


                    ' A nonzero And result counts as True. Band 0 adds weight 1, band 1 weight 2,
                    ' and so on up to 128 for band 7, so bit k of the byte comes from band k and
                    ' the byte stays within 0 to 255. Example: if only bands 0 and 3 have this bit
                    ' set, the byte is 1 + 8 = 9.
                    If (band0(_blockRow2) And bitMask) Then
                        _bitPlanes(_blockRow2, bitIndex) = _bitPlanes(_blockRow2, bitIndex) + 1
                    End If
                    If (band1(_blockRow2) And bitMask) Then
                        _bitPlanes(_blockRow2, bitIndex) = _bitPlanes(_blockRow2, bitIndex) + 2
                    End If
                    If (band2(_blockRow2) And bitMask) Then
                        _bitPlanes(_blockRow2, bitIndex) = _bitPlanes(_blockRow2, bitIndex) + 4
                    End If
                    If (band3(_blockRow2) And bitMask) Then
                        _bitPlanes(_blockRow2, bitIndex) = _bitPlanes(_blockRow2, bitIndex) + 8
                    End If
                    If (band4(_blockRow2) And bitMask) Then
                        _bitPlanes(_blockRow2, bitIndex) = _bitPlanes(_blockRow2, bitIndex) + 16
                    End If
                    If (band5(_blockRow2) And bitMask) Then
                        _bitPlanes(_blockRow2, bitIndex) = _bitPlanes(_blockRow2, bitIndex) + 32
                    End If
                    If (band6(_blockRow2) And bitMask) Then
                        _bitPlanes(_blockRow2, bitIndex) = _bitPlanes(_blockRow2, bitIndex) + 64
                    End If
                    If (band7(_blockRow2) And bitMask) Then
                        _bitPlanes(_blockRow2, bitIndex) = _bitPlanes(_blockRow2, bitIndex) + 128
                    End If
                Next bitIndex
            Next _blockRow2
            ' A slot of column c moves to (128 - W + c) * 32 plus its slot within the column,
            ' where W is the width capped at 128. At W 128 the offset is zero and the copy is one
            ' to one.
            For bitIndex = 0 To 10
                ' Only the first Width*32 samples are copied, and they go to the end of the
                ' 4096-entry buffer. Width 100 gives 3200 samples at indexes 896 to 4095.
                ' Entries before that stay zero, as _outputBuffer is cleared first. A width
                ' above 128 is treated as 128, matching the crop applied during sampling.
                For _blockColumn = 0 To Math.Min(_outputBitmap.Size.Width, 128) * 2 * 16 - 1
                    ' The slots dropped by the shift, W*32 to 4095, belong to columns past the
                    ' width. Their samples stay 0 through the curve and pack to 0, so no image
                    ' data is lost.
                    _outputBuffer(_blockColumn + (4096 - (Math.Min(_outputBitmap.Size.Width, 128) * 2 * 16)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next _blockColumn
            Next bitIndex
            ' Planes are written one after another, plane 0 first, so stream byte n*4096 + s holds
            ' curve bit n of slot s. For example, plane 3, slot 10 is byte 12298.
            For bitIndex = 0 To 10
                For _blockRow = 0 To 4095
                    _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
                Next _blockRow
            Next bitIndex
        Else
            ' Each band contributes one on/off bit here, set when its curve value exceeds 50, with
            ' the same band weights as the multi-plane branch. Raw 53 gives v 34 and curve 50, so
            ' it stays off; raw 54 gives v 35 and curve 52, the first value that turns a bit on.
            For _blockRow2 = 0 To 4095
                If band0(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 1
                End If
                If band1(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 2
                End If
                If band2(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 4
                End If
                If band3(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 8
                End If
                If band4(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 16
                End If
                If band5(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 32
                End If
                If band6(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 64
                End If
                If band7(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 128
                End If
            Next _blockRow2
            ' Only plane 0 of _bitPlanes and _outputBuffer is used in this branch. The copy
            ' follows the same right-aligned layout as the multi-plane branch.
            bitIndex = 0
            For _blockColumn = 0 To Math.Min(_outputBitmap.Size.Width, 128) * 2 * 16 - 1
                _outputBuffer(_blockColumn + (4096 - (Math.Min(_outputBitmap.Size.Width, 128) * 2 * 16)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next _blockColumn
            bitIndex = 0
            ' Exactly 4096 bytes go to _outputStream, one per slot, including the zero bytes
            ' placed ahead of a narrow image.
            For _blockRow = 0 To 4095
                _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
            Next _blockRow
        End If
        ' Reached only after every byte has been written. If GetPixel or WriteByte throws, control
        ' leaves before this line and this call does not change the flag.
        _isComplete = True


    End Function

End Class
