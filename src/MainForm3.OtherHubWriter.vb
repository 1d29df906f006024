' Takes the source image's bytes as eight horizontal bands, maps them through _lookupTable and
' packs them into bytes on _outputStream. Each band and block row is read into one of eight Short
' arrays, three bytes per pixel. The arrays then either become 11 bit planes or, when BackupCheck
' is off, one plane of 50-thresholds. Bit j of a packed byte comes from array j+1. The method uses
' class fields as its loop counters, so their values after a call are leftovers. _markerPosition
' carries over from one call to the next.
Imports System.Drawing.Imaging
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call samples 7680 values per array, converts and packs them, writes the result to
    ''' _outputStream, and ends by setting _finished.
    ''' </summary>
    Function ProcessImage()


        ' Only the bitmap's Size is read below; the pixel bytes themselves come from _primaryData
        ' and _secondaryData.
        _outputBitmap = _sourceBitmap


        ' The index math treats _primaryData as tightly packed rows of width*3 bytes, so a pixel
        ' at row r, column x starts at r*st + x*3.
        Dim st As Integer = _outputBitmap.Size.Width * 3
        Dim v1(), v2(), v3(), v4(), v5(), v6(), v7(), v8() As Short

        ' Upper bound 16384 gives 16385 zeroed elements per array on every call; sampling fills
        ' only indexes 0..7679, and the rest stay zero unless the marker lands there.
        ReDim v1(1024 * 16), v2(1024 * 16), v3(1024 * 16), v4(1024 * 16), v5(1024 * 16), v6(1024 * 16), v7(1024 * 16), v8(1024 * 16)
        ColumnOffset = 0 : _blockRow = 0 : _sampleIndex = 0
        ' Block rows run from 3 down to 0, so samples from block row 3 come first. Together with
        ' _blockRow2 (0 or 4), block row 3 reads image rows 3 and 7 for the a band and rows 44 and
        ' 40 for the c band.
        _blockRow = 3
        While _blockRow >= 0
            _blockColumn = 0
            ' 40 block columns of 8 pixels cover columns 0..319. Each block column yields 2 passes
            ' x 8 columns x 3 bytes = 48 samples, so one block row yields 1920 samples.
            While _blockColumn <= 319
                For _blockRow2 = 0 To 7 Step 4


                    ' Byte 2 of each pixel. The a and b bands count up from rows 0 and 8, while c
                    ' through h count down from rows 47, 63, 79, 95, 111 and 127.
                    Dim a1 As Integer = ((0 + _blockRow + _blockRow2) * st) + 2
                    Dim b1 As Integer = ((8 + _blockRow + _blockRow2) * st) + 2
                    Dim c1 As Integer = ((47 - _blockRow - _blockRow2) * st) + 2
                    Dim d1 As Integer = ((63 - _blockRow - _blockRow2) * st) + 2
                    Dim e1 As Integer = ((79 - _blockRow - _blockRow2) * st) + 2
                    Dim f1 As Integer = ((95 - _blockRow - _blockRow2) * st) + 2
                    Dim g1 As Integer = ((111 - _blockRow - _blockRow2) * st) + 2
                    Dim h1 As Integer = ((127 - _blockRow - _blockRow2) * st) + 2


                    ' Same band rows as above, at byte 1 of each pixel.
                    Dim a1b As Integer = ((0 + _blockRow + _blockRow2) * st) + 1
                    Dim b1b As Integer = ((8 + _blockRow + _blockRow2) * st) + 1
                    Dim c1b As Integer = ((47 - _blockRow - _blockRow2) * st) + 1
                    Dim d1b As Integer = ((63 - _blockRow - _blockRow2) * st) + 1
                    Dim e1b As Integer = ((79 - _blockRow - _blockRow2) * st) + 1
                    Dim f1b As Integer = ((95 - _blockRow - _blockRow2) * st) + 1
                    Dim g1b As Integer = ((111 - _blockRow - _blockRow2) * st) + 1
                    Dim h1b As Integer = ((127 - _blockRow - _blockRow2) * st) + 1


                    ' Same band rows, at byte 0; each pixel is sampled in the order byte 0, byte
                    ' 1, byte 2.
                    Dim a2 As Integer = ((0 + _blockRow + _blockRow2) * st)
                    Dim b2 As Integer = ((8 + _blockRow + _blockRow2) * st)
                    Dim c2 As Integer = ((47 - _blockRow - _blockRow2) * st)
                    Dim d2 As Integer = ((63 - _blockRow - _blockRow2) * st)
                    Dim e2 As Integer = ((79 - _blockRow - _blockRow2) * st)
                    Dim f2 As Integer = ((95 - _blockRow - _blockRow2) * st)
                    Dim g2 As Integer = ((111 - _blockRow - _blockRow2) * st)
                    Dim h2 As Integer = ((127 - _blockRow - _blockRow2) * st)


                    ColumnOffset = 0
                    While ColumnOffset < 8
                        ' _sampleIndex still advances for a column past the width, so every
                        ' sample keeps a fixed position.
                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then

                            Dim k2 As Integer = ((_blockColumn + ColumnOffset) * 3)

                            v1(_sampleIndex) = _primaryData(k2 + a2)
                            ' A band is read only when the image height passes its gate; otherwise
                            ' that array element keeps its zero.
                            If _outputBitmap.Size.Height > 16 Then v2(_sampleIndex) = _primaryData(k2 + b2)
                            If _outputBitmap.Size.Height > 32 Then v3(_sampleIndex) = _primaryData(k2 + c2)
                            If _outputBitmap.Size.Height > 48 Then v4(_sampleIndex) = _primaryData(k2 + d2)

                            ' With the alternate source, v5..v8 take the a–d band rows from
                            ' _secondaryData instead of rows further down _primaryData. v5 is read
                            ' with no height gate.
                            If _useAlternateSource = False Then
                                If _outputBitmap.Size.Height > 64 Then v5(_sampleIndex) = _primaryData(k2 + e2)
                                If _outputBitmap.Size.Height > 80 Then v6(_sampleIndex) = _primaryData(k2 + f2)
                                If _outputBitmap.Size.Height > 96 Then v7(_sampleIndex) = _primaryData(k2 + g2)
                                If _outputBitmap.Size.Height > 112 Then v8(_sampleIndex) = _primaryData(k2 + h2)
                            Else
                                v5(_sampleIndex) = _secondaryData(k2 + a2)
                                If _outputBitmap.Size.Height > 16 Then v6(_sampleIndex) = _secondaryData(k2 + b2)
                                If _outputBitmap.Size.Height > 32 Then v7(_sampleIndex) = _secondaryData(k2 + c2)
                                If _outputBitmap.Size.Height > 48 Then v8(_sampleIndex) = _secondaryData(k2 + d2)
                            End If

                        End If


                        ' Moves to the slot for byte 1 of the same pixel.
                        _sampleIndex += 1

                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            Dim k2 As Integer = ((_blockColumn + ColumnOffset) * 3)
                            v1(_sampleIndex) = _primaryData(k2 + a1b)
                            If _outputBitmap.Size.Height > 16 Then v2(_sampleIndex) = _primaryData(k2 + b1b)
                            If _outputBitmap.Size.Height > 32 Then v3(_sampleIndex) = _primaryData(k2 + c1b)
                            If _outputBitmap.Size.Height > 48 Then v4(_sampleIndex) = _primaryData(k2 + d1b)


                            If _useAlternateSource = False Then
                                If _outputBitmap.Size.Height > 64 Then v5(_sampleIndex) = _primaryData(k2 + e1b)
                                If _outputBitmap.Size.Height > 80 Then v6(_sampleIndex) = _primaryData(k2 + f1b)
                                If _outputBitmap.Size.Height > 96 Then v7(_sampleIndex) = _primaryData(k2 + g1b)
                                If _outputBitmap.Size.Height > 112 Then v8(_sampleIndex) = _primaryData(k2 + h1b)
                            Else
                                v5(_sampleIndex) = _secondaryData(k2 + a1b)
                                If _outputBitmap.Size.Height > 16 Then v6(_sampleIndex) = _secondaryData(k2 + b1b)
                                If _outputBitmap.Size.Height > 32 Then v7(_sampleIndex) = _secondaryData(k2 + c1b)
                                If _outputBitmap.Size.Height > 48 Then v8(_sampleIndex) = _secondaryData(k2 + d1b)
                            End If
                        End If

                        _sampleIndex += 1

                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            Dim k2 As Integer = ((_blockColumn + ColumnOffset) * 3)


                            v1(_sampleIndex) = _primaryData(k2 + a1)
                            If _outputBitmap.Size.Height > 16 Then v2(_sampleIndex) = _primaryData(k2 + b1)
                            If _outputBitmap.Size.Height > 32 Then v3(_sampleIndex) = _primaryData(k2 + c1)
                            If _outputBitmap.Size.Height > 48 Then v4(_sampleIndex) = _primaryData(k2 + d1)

                            If _useAlternateSource = False Then
                                If _outputBitmap.Size.Height > 64 Then v5(_sampleIndex) = _primaryData(k2 + e1)
                                If _outputBitmap.Size.Height > 80 Then v6(_sampleIndex) = _primaryData(k2 + f1)
                                If _outputBitmap.Size.Height > 96 Then v7(_sampleIndex) = _primaryData(k2 + g1)
                                If _outputBitmap.Size.Height > 112 Then v8(_sampleIndex) = _primaryData(k2 + h1)
                            Else
                                v5(_sampleIndex) = _secondaryData(k2 + a1)
                                If _outputBitmap.Size.Height > 16 Then v6(_sampleIndex) = _secondaryData(k2 + b1)
                                If _outputBitmap.Size.Height > 32 Then v7(_sampleIndex) = _secondaryData(k2 + c1)
                                If _outputBitmap.Size.Height > 48 Then v8(_sampleIndex) = _secondaryData(k2 + d1)
                            End If
                        End If

                        _sampleIndex += 1
                        ColumnOffset += 1
                    End While
                Next
                _blockColumn += 8
            End While
            _blockRow -= 1
        End While

        ' After a full pass this is 4 x 40 x 2 x 8 x 3 = 7680, whatever the image width.
        Me.Text = CStr(_sampleIndex)
        ' Overwrites one v1 sample with 255 before the lookup below, so the marker goes through
        ' _lookupTable like any other sample.
        v1(_markerPosition) = 255
        ' The marker moves 30 samples per call; once it reaches 16000 or more it stays put and
        ' later calls mark the same sample.
        If _markerPosition < 16000 Then _markerPosition += 30
        _blockRow = 0
        ' Only indexes 0..8191 are mapped. Entries from 8192 up keep their raw values, which the
        ' threshold path still reads. Each sample value is used directly as an index into
        ' _lookupTable.
        While _blockRow <= (1024 * 8) - 1
            v1(_blockRow) = _lookupTable(v1(_blockRow))
            v2(_blockRow) = _lookupTable(v2(_blockRow))
            v3(_blockRow) = _lookupTable(v3(_blockRow))
            v4(_blockRow) = _lookupTable(v4(_blockRow))
            v5(_blockRow) = _lookupTable(v5(_blockRow))
            v6(_blockRow) = _lookupTable(v6(_blockRow))
            v7(_blockRow) = _lookupTable(v7(_blockRow))
            v8(_blockRow) = _lookupTable(v8(_blockRow))
            _blockRow += 1
        End While

        ' Clears planes 0..11 for samples 0..8191 before they are accumulated with +=.
        For ColumnOffset = 0 To 11
            For _blockRow2 = 0 To (1024 * 8) - 1
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next
        Next

        Dim c As Integer = 0
        Dim rc As Integer = 0


        ' Bit-plane path: plane rc of a sample holds bit rc of all eight arrays, with v1 in bit 0
        ' and v8 in bit 7.
        If BackupCheck.Checked Then
            _blockRow2 = 0
            ' The bound is inclusive, so samples 0..7680 are packed; sample 7680 is past the
            ' sampled range and holds the lookup of zero unless the marker landed there.
            While _blockRow2 <= 7680
                rc = 0
                While rc < 11
                    c = 0
                    ' c is 2 to the power rc, from 1 for rc=0 up to 1024 for rc=10.
                    If rc = 0 Then c = 1
                    If rc = 1 Then c = 2
                    If rc = 2 Then c = 4
                    If rc = 3 Then c = 8
                    If rc = 4 Then c = 16
                    If rc = 5 Then c = 32
                    If rc = 6 Then c = 64
                    If rc = 7 Then c = 128
                    If rc = 8 Then c = 256
                    If rc = 9 Then c = 512
                    If rc = 10 Then c = 1024

                    ' A nonzero And result counts as True. For example, with v1=3 and v3=1, plane
                    ' 0 gets 1+4=5 and plane 1 gets 1.
                    If v1(_blockRow2) And c Then _bitPlanes(_blockRow2, rc) += 1
                    If v2(_blockRow2) And c Then _bitPlanes(_blockRow2, rc) += 2
                    If v3(_blockRow2) And c Then _bitPlanes(_blockRow2, rc) += 4
                    If v4(_blockRow2) And c Then _bitPlanes(_blockRow2, rc) += 8
                    If v5(_blockRow2) And c Then _bitPlanes(_blockRow2, rc) += 16
                    If v6(_blockRow2) And c Then _bitPlanes(_blockRow2, rc) += 32
                    If v7(_blockRow2) And c Then _bitPlanes(_blockRow2, rc) += 64
                    If v8(_blockRow2) And c Then _bitPlanes(_blockRow2, rc) += 128
                    rc += 1
                End While
                _blockRow2 += 1
            End While
        Else

            ' Threshold path: only plane 0 is built, with bit j set when array j+1 exceeds 50,
            ' across all 16384 indexes.
            _blockRow2 = 0
            While _blockRow2 <= (1024 * 16) - 1
                ' For example, v1=60, v2=40 and v8=51 give 1+128=129.
                If v1(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 1
                If v2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 2
                If v3(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 4
                If v4(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 8
                If v5(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 16
                If v6(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 32
                If v7(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 64
                If v8(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 128
                _blockRow2 += 1
            End While

            Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
            rc = 0
            ' Each block row holds 1920 samples, six a column (2 rows x 3 bytes) for columns
            ' 0..319. The image's columns are copied right-aligned into the block row's
            ' 2048-byte segment; at width 320 the samples land at 128..2047.
            Dim copyLength As Integer = Math.Min(_outputBitmap.Size.Width, 320) * 2 * 3
            For _blockColumn = 0 To copyLength - 1
                _outputBuffer(_blockColumn + ((1024 * 2) - copyLength), rc) = _bitPlanes(_blockColumn, rc)
            Next

            ' For segment k the source starts at sample 1920k; here blockColumn 2048 reads sample
            ' 2048-128=1920, the start of the second block row's samples.
            For _blockColumn = (1024 * 2) To copyLength + (1024 * 2) - 1
                _outputBuffer(_blockColumn + ((1024 * 2) - copyLength), rc) = _bitPlanes(_blockColumn - ((1024 * 2) - 1920), rc)
            Next


            For _blockColumn = (1024 * 4) To copyLength + (1024 * 4) - 1
                _outputBuffer(_blockColumn + ((1024 * 2) - copyLength), rc) = _bitPlanes(_blockColumn - 2 * ((1024 * 2) - 1920), rc)
            Next

            For _blockColumn = (1024 * 6) To copyLength + (1024 * 6) - 1
                _outputBuffer(_blockColumn + ((1024 * 2) - copyLength), rc) = _bitPlanes(_blockColumn - 3 * ((1024 * 2) - 1920), rc)
            Next

            rc = 0
            _blockRow = 0
            While _blockRow <= (1024 * 16) - 1
                ' Writes all 16384 bytes of buffer column 0, that is, the four right-aligned
                ' segments of plane 0.
                _outputStream.WriteByte(_outputBuffer(_blockRow, rc))
                _blockRow += 1
            End While
        End If

        Dim z As Integer
        z = 0


        ' Both paths then write 11 planes of 4 x 2048 bytes each. In the threshold path, planes
        ' 1–10 are still all zero, so those bytes are zeros.
        For rc = 0 To 10
            _sampleIndex = 0
            _blockRow = 0
            While _blockRow <= 1024 * 2 - 1
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, rc))
                ' The index stops rising at 1920. This run writes samples 0..1920 and then repeats
                ' sample 1920 for the last 127 bytes, giving 2048 bytes.
                If _sampleIndex < 1920 Then _sampleIndex += 1
                z += 1
                _blockRow += 1
            End While
            _sampleIndex = 1920
            _blockRow = 0
            While _blockRow <= 1024 * 2 - 1
                ' Each later run starts at the next block row's first sample, 1920 higher, and
                ' pads the same way with the sample that begins the following block row.
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, rc))
                If _sampleIndex < 3840 Then _sampleIndex += 1
                z += 1
                _blockRow += 1
            End While
            _sampleIndex = 3840
            _blockRow = 0
            While _blockRow <= 1024 * 2 - 1
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, rc))
                If _sampleIndex < 5760 Then _sampleIndex += 1
                z += 1
                _blockRow += 1
            End While
            _sampleIndex = 5760
            _blockRow = 0
            While _blockRow <= 1024 * 2 - 1
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, rc))
                If _sampleIndex < 7680 Then _sampleIndex += 1
                z += 1
                _blockRow += 1
            End While

        Next

        ' Set only after every byte of both paths has been written to _outputStream.
        _finished = True
    End Function


End Class
