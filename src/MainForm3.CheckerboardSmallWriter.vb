' Reads an image of up to 256 by 128 pixels from raw 24-bit pixel data into eight band buffers,
' one per 16-row band, with 4096 samples each, taking one byte per pixel from a checkerboard of
' channels. Each sample goes through _lookupTable. The samples are then transposed so that each
' output byte gathers the same bit from all eight bands, with band one in bit 0. With BackupCheck
' ticked, eleven bit planes of 4096 bytes each are written to _outputStream. Otherwise a single
' plane, built by thresholding each sample at 50, is written. The shared fields _blockRow,
' _blockRow2, _blockColumn, ColumnOffset and _sampleIndex are the loop counters and are reset
' before each stage that uses them.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    Public Function ExportTiles3()
        ' The bitmap is used here only for its size: the width sets lineBytes and the column
        ' limit, and the height decides how many bands are read.
        _outputBitmap = New Bitmap(_cellWidths2(panel) * _scaleX(panel), _cellHeights2(panel) * _scaleY(panel), Imaging.PixelFormat.Format24bppRgb)

        Dim d, e As Integer
        ' Each buffer holds one 16-row band. Only indices 0 to 4095 are filled and used, and
        ' entries never assigned stay zero.
        Dim buf1(8192) As Int16
        Dim buf2(8192) As Int16
        Dim buf3(8192) As Int16
        Dim buf4(8192) As Int16

        ' buf5 to buf8 hold rows 64 to 127 of the primary data or, with _useAlternateSource, rows
        ' 0 to 63 of the secondary data.
        Dim buf5(8192) As Int16
        Dim buf6(8192) As Int16
        Dim buf7(8192) As Int16
        Dim buf8(8192) As Int16

        ' _sampleIndex is not reset inside the loops, so it runs straight from 0 to 4095 as
        ' blockRow*1024 + (blockColumn/8)*32 + (blockRow2/4)*8 + ColumnOffset.
        ColumnOffset = 0 : _blockRow = 0 : _sampleIndex = 0

        Dim ImShift As Int32
        ' The row stride is the width times three, with no row padding added.
        Dim lineBytes As Int32 = _outputBitmap.Size.Width * 3
        _blockRow = 0

        Dim c1, c2, c3, c4, c5, c6, c7, c8 As Int32

        ' _blockRow (0 to 3) plus _blockRow2 (steps of 4) covers band rows 0 to 15. _blockColumn
        ' steps by 8 over 256 columns and ColumnOffset walks the 8 pixels of each step, giving
        ' 4*32*4*8 = 4096 samples.
        Do
            _blockColumn = 0
            Do
                _blockRow2 = 0
                Do

                    ' Band rows are read bottom-up: r = _blockRow + _blockRow2 = 0 reads row 15,
                    ' and r = 15 reads row 0. Each cN adds 16 rows for the next band, and the +2
                    ' points at the third byte of the pixel.
                    c1 = ((15 - (_blockRow + _blockRow2)) * lineBytes) + 2
                    c2 = ((31 - (_blockRow + _blockRow2)) * lineBytes) + 2
                    c3 = ((47 - (_blockRow + _blockRow2)) * lineBytes) + 2
                    c4 = ((63 - (_blockRow + _blockRow2)) * lineBytes) + 2

                    c5 = ((79 - (_blockRow + _blockRow2)) * lineBytes) + 2
                    c6 = ((95 - (_blockRow + _blockRow2)) * lineBytes) + 2
                    c7 = ((111 - (_blockRow + _blockRow2)) * lineBytes) + 2
                    c8 = ((127 - (_blockRow + _blockRow2)) * lineBytes) + 2

                    ColumnOffset = 0
                    Do
                        ' Columns at or past the width are skipped but still advance _sampleIndex,
                        ' which leaves zeros in their slots.
                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            ' The byte taken alternates in a checkerboard by the parity of
                            ' _blockRow and ColumnOffset. With the +2 in cN, ImShift - 2 gives
                            ' byte 0, ImShift - 1 gives byte 1, and no shift gives byte 2. When
                            ' _checkValues(panel) is 0, even/even takes byte 2, even row with odd
                            ' column byte 0, odd row with even column byte 1, and odd/odd byte 2.
                            ' Any other value gives bytes 0, 2, 2 and 1 for the same four cases.
                            If _checkValues(panel) = 0 Then
                                If _blockRow Mod 2 = 0 Then
                                    If ColumnOffset Mod 2 = 0 Then
                                        ImShift = ((_blockColumn + ColumnOffset) * 3)
                                    Else
                                        ImShift = ((_blockColumn + ColumnOffset) * 3)
                                        ImShift = ImShift - 2
                                    End If
                                Else
                                    If ColumnOffset Mod 2 = 0 Then
                                        ImShift = ((_blockColumn + ColumnOffset) * 3)
                                        ImShift = ImShift - 1
                                    Else
                                        ImShift = ((_blockColumn + ColumnOffset) * 3)
                                    End If
                                End If
                            Else

                                If _blockRow Mod 2 = 0 Then
                                    If ColumnOffset Mod 2 = 0 Then
                                        ImShift = ((_blockColumn + ColumnOffset) * 3)
                                        ImShift = ImShift - 2
                                    Else
                                        ImShift = ((_blockColumn + ColumnOffset) * 3)
                                    End If
                                Else
                                    If ColumnOffset Mod 2 = 0 Then
                                        ImShift = ((_blockColumn + ColumnOffset) * 3)
                                    Else
                                        ImShift = ((_blockColumn + ColumnOffset) * 3)
                                        ImShift = ImShift - 1
                                    End If
                                End If
                            End If

                            buf1(_sampleIndex) = _primaryData(ImShift + c1)
                            ' Bands below the image height are not read, so their buffers stay
                            ' zero. A height of 40, for example, fills only buf1 to buf3.
                            If _outputBitmap.Size.Height > 16 Then buf2(_sampleIndex) = _primaryData(ImShift + c2)
                            If _outputBitmap.Size.Height > 32 Then buf3(_sampleIndex) = _primaryData(ImShift + c3)
                            If _outputBitmap.Size.Height > 48 Then buf4(_sampleIndex) = _primaryData(ImShift + c4)

                            ' With the secondary source, bands five to eight come from the first
                            ' four bands of _secondaryData at the same offsets. Their height
                            ' checks mirror those of buf1 to buf4, so buf5 is read
                            ' unconditionally.
                            If _useAlternateSource = False Then
                                If _outputBitmap.Size.Height > 64 Then buf5(_sampleIndex) = _primaryData(ImShift + c5)
                                If _outputBitmap.Size.Height > 80 Then buf6(_sampleIndex) = _primaryData(ImShift + c6)
                                If _outputBitmap.Size.Height > 96 Then buf7(_sampleIndex) = _primaryData(ImShift + c7)
                                If _outputBitmap.Size.Height > 112 Then buf8(_sampleIndex) = _primaryData(ImShift + c8)
                            Else
                                buf5(_sampleIndex) = _secondaryData(ImShift + c1)
                                If _outputBitmap.Size.Height > 16 Then buf6(_sampleIndex) = _secondaryData(ImShift + c2)
                                If _outputBitmap.Size.Height > 32 Then buf7(_sampleIndex) = _secondaryData(ImShift + c3)
                                If _outputBitmap.Size.Height > 48 Then buf8(_sampleIndex) = _secondaryData(ImShift + c4)
                            End If

                        End If

                        ' This increment sits outside the width test so that every sample keeps
                        ' its fixed slot.
                        _sampleIndex += 1
                        ColumnOffset += 1

                    Loop Until ColumnOffset > 7

                    _blockRow2 += 4
                Loop Until _blockRow2 > 15
                _blockColumn += 8
            Loop Until _blockColumn > 255
            _blockRow += 1
        Loop Until _blockRow > 3


        ' Every one of the 4096 samples in all eight buffers goes through _lookupTable. This
        ' includes the zero entries left by skipped columns or bands, which become
        ' _lookupTable(0).
        _blockRow = 0
        Do

            buf1(_blockRow) = _lookupTable(buf1(_blockRow))
            buf2(_blockRow) = _lookupTable(buf2(_blockRow))
            buf3(_blockRow) = _lookupTable(buf3(_blockRow))
            buf4(_blockRow) = _lookupTable(buf4(_blockRow))

            buf5(_blockRow) = _lookupTable(buf5(_blockRow))
            buf6(_blockRow) = _lookupTable(buf6(_blockRow))
            buf7(_blockRow) = _lookupTable(buf7(_blockRow))
            buf8(_blockRow) = _lookupTable(buf8(_blockRow))

            _blockRow += 1

        Loop Until _blockRow > 4095


        ' Clears 12 plane columns of 4096 entries, since the bits below are summed in with +=. The
        ' loops below use only planes 0 to 10.
        ColumnOffset = 0
        Do

            _blockRow2 = 0
            Do
                _bitPlanes(_blockRow2, ColumnOffset) = 0

                _blockRow2 += 1

            Loop Until _blockRow2 > 4095

            ColumnOffset += 1

        Loop Until ColumnOffset > 11
        ' Cleared so that slots to the left of the right-aligned data stay zero.
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)


        d = 0 : e = 0

        ' The checked path writes eleven planes, one per bit 0 to 10 of each mapped sample. Bits
        ' above 10 are dropped.
        If BackupCheck.Checked = True Then

            _blockRow2 = 0

            Do
                e = 0

                Do
                    d = 0

                    ' d = 2^e selects bit e of each sample, and buffer k then sets bit k-1 of
                    ' _bitPlanes(sample, e). If buf1 = 5 and buf3 = 1 at a sample, plane 0 becomes
                    ' 1 + 4 = 5 and plane 2 becomes 1.
                    If e = 0 Then d = 1
                    If e = 1 Then d = 2
                    If e = 2 Then d = 4
                    If e = 3 Then d = 8


                    If e = 4 Then d = 16
                    If e = 5 Then d = 32
                    If e = 6 Then d = 64
                    If e = 7 Then d = 128

                    If e = 8 Then d = 256
                    If e = 9 Then d = 512
                    If e = 10 Then d = 1024


                    'buf1
                    If buf1(_blockRow2) And d Then _bitPlanes(_blockRow2, e) += 1
                    'buf2
                    If buf2(_blockRow2) And d Then _bitPlanes(_blockRow2, e) += 2
                    'buf3
                    If buf3(_blockRow2) And d Then _bitPlanes(_blockRow2, e) += 4
                    'buf4
                    If buf4(_blockRow2) And d Then _bitPlanes(_blockRow2, e) += 8
                    'buf5
                    If buf5(_blockRow2) And d Then _bitPlanes(_blockRow2, e) += 16
                    'buf6
                    If buf6(_blockRow2) And d Then _bitPlanes(_blockRow2, e) += 32
                    'buf7
                    If buf7(_blockRow2) And d Then _bitPlanes(_blockRow2, e) += 64
                    'buf8
                    If buf8(_blockRow2) And d Then _bitPlanes(_blockRow2, e) += 128
                    e += 1


                Loop Until e > 10


                _blockRow2 += 1

            Loop Until _blockRow2 > 4095



            e = 0
            Do

                ' Right-aligns the image in each 1024-byte chunk by moving the chunk's first
                ' width*4 samples to its end. Width 128 gives 512, so samples 0..511 land at
                ' 512..1023. Entries below the offset stay zero, as the buffer is cleared
                ' first. Width must not exceed 256, or the offset turns negative.
                For _blockColumn = 0 To (_outputBitmap.Size.Width * 4 - 1)
                    _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4), e) = _bitPlanes(_blockColumn, e)
                Next


                ' The same shift applies to the chunks starting at 1024, 2048 and 3072, one per
                ' _blockRow pass. For width 128, entries 1024..1535 move to 1536..2047.
                For _blockColumn = 1024 To (_outputBitmap.Size.Width * 4 + 1024 - 1)
                    _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4), e) = _bitPlanes(_blockColumn, e)
                Next


                For _blockColumn = 2048 To (_outputBitmap.Size.Width * 4 + 2048 - 1)
                    _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4), e) = _bitPlanes(_blockColumn, e)
                Next


                For _blockColumn = 3072 To (_outputBitmap.Size.Width * 4 + 3072 - 1)
                    _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4), e) = _bitPlanes(_blockColumn, e)
                Next


                e += 1
            Loop Until e > 10



            ' Planes go to the stream in order 0 through 10, each as 4096 bytes in sample order,
            ' for 45056 bytes in all.
            e = 0
            Do


                _blockRow = 0
                Do
                    _outputStream.WriteByte(_outputBuffer(_blockRow, e))
                    _blockRow += 1
                Loop Until _blockRow > 4095

                e += 1

            Loop Until e > 10




        Else

            ' The unchecked path builds only plane 0. Bit k-1 is set when buffer k's mapped sample
            ' exceeds 50, so a sample of 51 counts and 50 does not.
            _blockRow2 = 0
            Do
                If buf1(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 1
                If buf2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 2
                If buf3(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 4
                If buf4(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 8

                If buf5(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 16
                If buf6(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 32
                If buf7(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 64
                If buf8(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 128

                _blockRow2 += 1
            Loop Until _blockRow2 > 4095

            ' Plane 0 is right-aligned chunk by chunk exactly as in the checked path.
            e = 0

            For _blockColumn = 0 To (_outputBitmap.Size.Width * 4 - 1)
                _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4), e) = _bitPlanes(_blockColumn, e)
            Next


            For _blockColumn = 1024 To (_outputBitmap.Size.Width * 4 + 1024 - 1)
                _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4), e) = _bitPlanes(_blockColumn, e)
            Next


            For _blockColumn = 2048 To (_outputBitmap.Size.Width * 4 + 2048 - 1)
                _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4), e) = _bitPlanes(_blockColumn, e)
            Next


            For _blockColumn = 3072 To (_outputBitmap.Size.Width * 4 + 3072 - 1)
                _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4), e) = _bitPlanes(_blockColumn, e)
            Next


            ' Only the 4096 bytes of plane 0 are written.
            e = 0
            _blockRow = 0

            Do

                _outputStream.WriteByte(_outputBuffer(_blockRow, e))
                _blockRow += 1

            Loop Until _blockRow > 4095

        End If

        ' This flag is set only after the last byte has been written to _outputStream.
        _isComplete = True

    End Function


End Class
