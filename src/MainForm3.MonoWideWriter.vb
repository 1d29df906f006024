' Turns a picture up to 128 rows tall into column-ordered bit-plane bytes and writes them to
' _outputStream. BuildFromBitmap reads pixels from _sourceBitmap, while BuildFromRawBytes reads
' the third byte of each three-byte pixel in _primaryData, sized by the same bitmap. Both cut the
' image into eight 16-row bands and take one sample per pixel, indexed column*16 plus the row
' counted up from the band's bottom. Every sample then passes through _lookupTable, and the eight
' bands are packed bit by bit into bytes: eleven planes when BackupCheck is ticked, otherwise one
' thresholded plane. Both methods use the form's counter fields as loop variables and set
' _isComplete only after the last byte is written.
Imports System.Drawing.Imaging
Imports System.Threading

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles up to 256 columns, giving sample indices 0 to 4095. The right-aligned copy into
    ''' _outputBuffer needs width*16 no larger than 4096, so width must be at most 256.
    ''' </summary>
    Public Function BuildFromBitmap()
        ' All sizes and pixel reads below use the source bitmap.
        _outputBitmap = _sourceBitmap
        PointerPictureBox.Image = _outputBitmap

        ' One array per 16-row band: r1 holds rows 0-15, r2 rows 16-31, and so on up to r8 for
        ' rows 112-127. Only indices 0 to 4095 are used. They start at 0, so the += in colour mode
        ' yields the plain channel sum.
        Dim r1(4096) As Int16
        Dim r2(4096) As Int16
        Dim r3(4096) As Int16
        Dim r4(4096) As Int16
        Dim r5(4096) As Int16
        Dim r6(4096) As Int16
        Dim r7(4096) As Int16
        Dim r8(4096) As Int16

        ' ColumnOffset and _blockRow stay 0 through the sampling loops, so x is just _blockColumn
        ' and each y depends only on _blockRow2.
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0
        _blockColumn = 0
        ' The outer loop walks 256 columns and the inner loop 16 rows, so _sampleIndex = column*16
        ' + _blockRow2. It still advances past the image's right edge, where samples remain 0.
        ' Example: column 2 with _blockRow2 3 gives index 35, reading y 12 for r1 and y 28 for r2.
        Do
            _blockRow2 = 0
            Do
                If _blockColumn < _outputBitmap.Size.Width Then
                    ' Rows are taken bottom-up within a band: _blockRow2 0 reads y 15 and
                    ' _blockRow2 15 reads y 0. This first band has no height check, so the bitmap
                    ' needs at least 16 rows or GetPixel throws.
                    CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2))
                    ' For a colour panel the sample is R+G+B, from 0 to 765 (white gives 255*3 =
                    ' 765). Otherwise only the red channel, 0 to 255, is taken.
                    If PanelIsColor(panel) Then
                        r1(_sampleIndex) += CurrentPixel.R
                        r1(_sampleIndex) += CurrentPixel.G
                        r1(_sampleIndex) += CurrentPixel.B
                    Else
                        r1(_sampleIndex) = CurrentPixel.R
                    End If
                    ' A pixel is read only when the image is tall enough to contain its row. Otherwise
                    ' its sample stays 0 and later becomes _lookupTable(0).
                    If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then
                        CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2))
                        If PanelIsColor(panel) Then
                            r2(_sampleIndex) += CurrentPixel.R
                            r2(_sampleIndex) += CurrentPixel.G
                            r2(_sampleIndex) += CurrentPixel.B
                        Else
                            r2(_sampleIndex) = CurrentPixel.R
                        End If
                    End If
                    If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then
                        CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2))
                        If PanelIsColor(panel) Then
                            r3(_sampleIndex) += CurrentPixel.R
                            r3(_sampleIndex) += CurrentPixel.G
                            r3(_sampleIndex) += CurrentPixel.B
                        Else
                            r3(_sampleIndex) = CurrentPixel.R
                        End If
                    End If
                    If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then
                        CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2))
                        If PanelIsColor(panel) Then
                            r4(_sampleIndex) += CurrentPixel.R
                            r4(_sampleIndex) += CurrentPixel.G
                            r4(_sampleIndex) += CurrentPixel.B
                        Else
                            r4(_sampleIndex) = CurrentPixel.R
                        End If
                    End If
                    If _outputBitmap.Size.Height > 79 - (_blockRow + _blockRow2) Then
                        CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 79 - (_blockRow + _blockRow2))
                        If PanelIsColor(panel) Then
                            r5(_sampleIndex) += CurrentPixel.R
                            r5(_sampleIndex) += CurrentPixel.G
                            r5(_sampleIndex) += CurrentPixel.B
                        Else
                            r5(_sampleIndex) = CurrentPixel.R
                        End If
                    End If
                    If _outputBitmap.Size.Height > 95 - (_blockRow + _blockRow2) Then
                        CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 95 - (_blockRow + _blockRow2))
                        If PanelIsColor(panel) Then
                            r6(_sampleIndex) += CurrentPixel.R
                            r6(_sampleIndex) += CurrentPixel.G
                            r6(_sampleIndex) += CurrentPixel.B
                        Else
                            r6(_sampleIndex) = CurrentPixel.R
                        End If
                    End If
                    If _outputBitmap.Size.Height > 111 - (_blockRow + _blockRow2) Then
                        CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 111 - (_blockRow + _blockRow2))
                        If PanelIsColor(panel) Then
                            r7(_sampleIndex) += CurrentPixel.R
                            r7(_sampleIndex) += CurrentPixel.G
                            r7(_sampleIndex) += CurrentPixel.B
                        Else
                            r7(_sampleIndex) = CurrentPixel.R
                        End If
                    End If
                    If _outputBitmap.Size.Height > 127 - (_blockRow + _blockRow2) Then
                        CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 127 - (_blockRow + _blockRow2))
                        If PanelIsColor(panel) Then
                            r8(_sampleIndex) += CurrentPixel.R
                            r8(_sampleIndex) += CurrentPixel.G
                            r8(_sampleIndex) += CurrentPixel.B
                        Else
                            r8(_sampleIndex) = CurrentPixel.R
                        End If
                    End If
                End If
                _sampleIndex += 1
                _blockRow2 += 1
            Loop Until _blockRow2 > 15
            _blockColumn += 1
        Loop Until _blockColumn > 255

        ' Replaces each raw sample in place with its _lookupTable entry. In colour mode this
        ' indexes the table up to 765.
        _blockRow = 0
        Do
            r1(_blockRow) = _lookupTable(r1(_blockRow))
            r2(_blockRow) = _lookupTable(r2(_blockRow))
            r3(_blockRow) = _lookupTable(r3(_blockRow))
            r4(_blockRow) = _lookupTable(r4(_blockRow))
            r5(_blockRow) = _lookupTable(r5(_blockRow))
            r6(_blockRow) = _lookupTable(r6(_blockRow))
            r7(_blockRow) = _lookupTable(r7(_blockRow))
            r8(_blockRow) = _lookupTable(r8(_blockRow))
            _blockRow += 1
        Loop Until _blockRow > 4095

        'clear
        ColumnOffset = 0
        ' Zeroes columns 0 to 11 of the first 4096 rows of _bitPlanes, because the packing below
        ' only adds to existing values.
        Do
            _blockRow2 = 0
            Do
                _bitPlanes(_blockRow2, ColumnOffset) = 0
                _blockRow2 += 1
            Loop Until _blockRow2 > 4095
            ColumnOffset += 1
        Loop Until ColumnOffset > 11

        Dim odx As Int32
        Dim ody As Int32
        odx = 0
        ody = 0
        ' Backup mode builds eleven planes, one per bit 0-10 of each mapped sample. Each plane
        ' byte gathers that bit from all eight bands, with r1 in bit 0 through r8 in bit 7.
        ' Example: r1 = 5 and r3 = 4 at one index give plane 0 the value 1 and plane 2 the value
        ' 1+4 = 5.
        If BackupCheck.Checked Then
            _blockRow2 = 0
            Do
                ody = 0
                Do
                    odx = 0
                    ' odx becomes 2^ody, the mask for bit ody; ody runs 0 to 10.
                    If ody = 0 Then odx = 1
                    If ody = 1 Then odx = 2
                    If ody = 2 Then odx = 4
                    If ody = 3 Then odx = 8
                    If ody = 4 Then odx = 16
                    If ody = 5 Then odx = 32
                    If ody = 6 Then odx = 64
                    If ody = 7 Then odx = 128
                    If ody = 8 Then odx = 256
                    If ody = 9 Then odx = 512
                    If ody = 10 Then odx = 1024
                    If (r1(_blockRow2) And odx) <> 0 Then _bitPlanes(_blockRow2, ody) += 1
                    If (r2(_blockRow2) And odx) <> 0 Then _bitPlanes(_blockRow2, ody) += 2
                    If (r3(_blockRow2) And odx) <> 0 Then _bitPlanes(_blockRow2, ody) += 4
                    If (r4(_blockRow2) And odx) <> 0 Then _bitPlanes(_blockRow2, ody) += 8
                    If (r5(_blockRow2) And odx) <> 0 Then _bitPlanes(_blockRow2, ody) += 16
                    If (r6(_blockRow2) And odx) <> 0 Then _bitPlanes(_blockRow2, ody) += 32
                    If (r7(_blockRow2) And odx) <> 0 Then _bitPlanes(_blockRow2, ody) += 64
                    If (r8(_blockRow2) And odx) <> 0 Then _bitPlanes(_blockRow2, ody) += 128
                    ody += 1
                Loop Until ody > 10
                _blockRow2 += 1
            Loop Until _blockRow2 > 4095

            ' Clearing first leaves zeros in the leading entries that the copy below skips.
            Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
            ody = 0
            Do
                _blockColumn = 0
                ' Copies the width*16 used samples so that they end at index 4095. Example: a
                ' 100-pixel-wide image gives offset 4096-1600 = 2496, filling 2496 to 4095 and
                ' leaving 0 to 2495 zero.
                Do While _blockColumn <= (_outputBitmap.Size.Width * 16 - 1)
                    _outputBuffer((4096 - (_outputBitmap.Size.Width * 16)) + _blockColumn, ody) = _bitPlanes(_blockColumn, ody)
                    _blockColumn += 1
                Loop
                ody += 1
            Loop Until ody > 10

            ' Writes plane by plane, 4096 bytes each and 45056 bytes in all, so the whole of plane
            ' 0 comes before plane 1.
            ody = 0
            Do
                _blockRow = 0
                Do
                    _outputStream.WriteByte(_outputBuffer(_blockRow, ody))
                    _blockRow += 1
                Loop Until _blockRow > 4095
                ody += 1
            Loop Until ody > 10
        Else
            ' Single-plane mode sets a band's bit when its mapped sample exceeds 50, giving one
            ' byte per sample index.
            _blockRow2 = 0
            Do
                If r1(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 1
                If r2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 2
                If r3(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 4
                If r4(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 8
                If r5(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 16
                If r6(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 32
                If r7(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 64
                If r8(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 128
                _blockRow2 += 1
            Loop Until _blockRow2 > 4095
            Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
            ody = 0
            _blockColumn = 0
            Do While _blockColumn <= (_outputBitmap.Size.Width * 16 - 1)
                _outputBuffer((4096 - (_outputBitmap.Size.Width * 16)) + _blockColumn, 0) = _bitPlanes(_blockColumn, 0)
                _blockColumn += 1
            Loop
            ' Only plane 0 is written, 4096 bytes.
            ody = 0
            _blockRow = 0
            Do
                _outputStream.WriteByte(_outputBuffer(_blockRow, ody))
                _blockRow += 1
            Loop Until _blockRow > 4095
        End If
        ' Reached only after the whole write, so an exception earlier leaves _isComplete as it
        ' was.
        _isComplete = True
    End Function

    ''' <summary>
    ''' Same layout as BuildFromBitmap but twice as wide: 512 columns and 8192 samples per plane.
    ''' _primaryData is read as rows of width*3 bytes with no padding, and width and height come
    ''' from _sourceBitmap. Each sample is a single byte, 0 to 255, with no channel summing.
    ''' </summary>
    Public Function BuildFromRawBytes()

        _outputBitmap = _sourceBitmap

        Dim r1(8192) As Int16
        Dim r2(8192) As Int16
        Dim r3(8192) As Int16
        Dim r4(8192) As Int16
        Dim r5(8192) As Int16
        Dim r6(8192) As Int16
        Dim r7(8192) As Int16
        Dim r8(8192) As Int16
        ' The local planes and buffer take the place of _bitPlanes and _outputBuffer, so this
        ' method leaves those fields unchanged.
        Dim planes(8192, 12) As Byte
        Dim buffer(8192, 12) As Byte
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0
        ' During sampling, _blockRow holds the row stride in bytes rather than a row number. It is
        ' reset to 0 before the lookup pass.
        _blockRow = _outputBitmap.Width * 3
        _blockColumn = 0
        Do
            _blockRow2 = 0
            Do
                If _blockColumn < _outputBitmap.Size.Width Then
                    ColumnOffset = _blockColumn * 3
                    ' Byte index = column*3 + y*stride + 2, the third byte of the pixel at
                    ' (column, y). Example: width 10 gives stride 30, so column 4 with _blockRow2
                    ' 0 reads y 15 at 12 + 450 + 2 = 464. The first band again has no height
                    ' check.
                    r1(_sampleIndex) = _primaryData(ColumnOffset + ((15 - _blockRow2) * _blockRow) + 2)
                    If _outputBitmap.Size.Height > 31 - _blockRow2 Then r2(_sampleIndex) = _primaryData(ColumnOffset + ((31 - _blockRow2) * _blockRow) + 2)
                    If _outputBitmap.Size.Height > 47 - _blockRow2 Then r3(_sampleIndex) = _primaryData(ColumnOffset + ((47 - _blockRow2) * _blockRow) + 2)
                    If _outputBitmap.Size.Height > 63 - _blockRow2 Then r4(_sampleIndex) = _primaryData(ColumnOffset + ((63 - _blockRow2) * _blockRow) + 2)
                    If _outputBitmap.Size.Height > 79 - _blockRow2 Then r5(_sampleIndex) = _primaryData(ColumnOffset + ((79 - _blockRow2) * _blockRow) + 2)
                    If _outputBitmap.Size.Height > 95 - _blockRow2 Then r6(_sampleIndex) = _primaryData(ColumnOffset + ((95 - _blockRow2) * _blockRow) + 2)
                    If _outputBitmap.Size.Height > 111 - _blockRow2 Then r7(_sampleIndex) = _primaryData(ColumnOffset + ((111 - _blockRow2) * _blockRow) + 2)
                    If _outputBitmap.Size.Height > 127 - _blockRow2 Then r8(_sampleIndex) = _primaryData(ColumnOffset + ((127 - _blockRow2) * _blockRow) + 2)
                End If
                _sampleIndex += 1
                _blockRow2 += 1
            Loop Until _blockRow2 > 15
            _blockColumn += 1
        Loop Until _blockColumn > 511

        ' Maps samples 0 to 8191 through _lookupTable; raw bytes index it only up to 255.
        _blockRow = 0
        Do
            r1(_blockRow) = _lookupTable(r1(_blockRow))
            r2(_blockRow) = _lookupTable(r2(_blockRow))
            r3(_blockRow) = _lookupTable(r3(_blockRow))
            r4(_blockRow) = _lookupTable(r4(_blockRow))
            r5(_blockRow) = _lookupTable(r5(_blockRow))
            r6(_blockRow) = _lookupTable(r6(_blockRow))
            r7(_blockRow) = _lookupTable(r7(_blockRow))
            r8(_blockRow) = _lookupTable(r8(_blockRow))
            _blockRow += 1
        Loop Until _blockRow > 8191

        'clear
        ColumnOffset = 0
        Do
            _blockRow2 = 0
            Do
                planes(_blockRow2, ColumnOffset) = 0
                _blockRow2 += 1
            Loop Until _blockRow2 > 8191
            ColumnOffset += 1
        Loop Until ColumnOffset > 11

        ' ps(pf) is the mask 2^pf for bits 0 to 10.
        Dim ps(10) As Int32
        Dim pf As Int32
        ps(0) = &H1
        ps(1) = &H2
        ps(2) = &H4
        ps(3) = &H8
        ps(4) = &H10
        ps(5) = &H20
        ps(6) = &H40
        ps(7) = &H80
        ps(8) = &H100
        ps(9) = &H200
        ps(10) = &H400
        pf = 0

        ' Packs bits 0-10 of the eight bands' mapped samples into eleven plane bytes per index,
        ' with r1 in bit 0 through r8 in bit 7.
        If BackupCheck.Checked Then
            _blockRow2 = 0
            Do
                pf = 0
                Do
                    If (r1(_blockRow2) And ps(pf)) <> 0 Then planes(_blockRow2, pf) += 1
                    If (r2(_blockRow2) And ps(pf)) <> 0 Then planes(_blockRow2, pf) += 2
                    If (r3(_blockRow2) And ps(pf)) <> 0 Then planes(_blockRow2, pf) += 4
                    If (r4(_blockRow2) And ps(pf)) <> 0 Then planes(_blockRow2, pf) += 8
                    If (r5(_blockRow2) And ps(pf)) <> 0 Then planes(_blockRow2, pf) += 16
                    If (r6(_blockRow2) And ps(pf)) <> 0 Then planes(_blockRow2, pf) += 32
                    If (r7(_blockRow2) And ps(pf)) <> 0 Then planes(_blockRow2, pf) += 64
                    If (r8(_blockRow2) And ps(pf)) <> 0 Then planes(_blockRow2, pf) += 128
                    pf += 1
                Loop Until pf > 10
                _blockRow2 += 1
            Loop Until _blockRow2 > 8192

            pf = 0
            Do
                _blockColumn = 0
                ' Right-aligns against 8192, so width*16 must not exceed 8192 and width is at most
                ' 512. Because buffer is a fresh local, its unfilled leading entries are already
                ' zero.
                Do While _blockColumn <= (_outputBitmap.Size.Width * 16 - 1)
                    buffer((8192 - (_outputBitmap.Size.Width * 16)) + _blockColumn, pf) = planes(_blockColumn, pf)
                    _blockColumn += 1
                Loop
                pf += 1
            Loop Until pf > 10

            ' Writes eleven planes of 8192 bytes each, 90112 bytes in all, plane 0 first.
            pf = 0
            Do
                _blockRow = 0
                Do
                    _outputStream.WriteByte(buffer(_blockRow, pf))
                    _blockRow += 1
                Loop Until _blockRow > 8191

                pf += 1
            Loop Until pf > 10

        Else

            ' Threshold mode sets a band's bit when its mapped sample is above 50, filling plane 0
            ' only.
            _blockRow2 = 0
            Do
                If r1(_blockRow2) > 50 Then planes(_blockRow2, 0) += 1
                If r2(_blockRow2) > 50 Then planes(_blockRow2, 0) += 2
                If r3(_blockRow2) > 50 Then planes(_blockRow2, 0) += 4
                If r4(_blockRow2) > 50 Then planes(_blockRow2, 0) += 8
                If r5(_blockRow2) > 50 Then planes(_blockRow2, 0) += 16
                If r6(_blockRow2) > 50 Then planes(_blockRow2, 0) += 32
                If r7(_blockRow2) > 50 Then planes(_blockRow2, 0) += 64
                If r8(_blockRow2) > 50 Then planes(_blockRow2, 0) += 128
                _blockRow2 += 1
            Loop Until _blockRow2 > 8191

            pf = 0
            _blockColumn = 0
            Do While _blockColumn <= (_outputBitmap.Size.Width * 16 - 1)
                buffer((8192 - (_outputBitmap.Size.Width * 16)) + _blockColumn, pf) = planes(_blockColumn, pf)
                _blockColumn += 1
            Loop

            ' Writes the single plane, 8192 bytes.
            pf = 0
            _blockRow = 0
            Do
                _outputStream.WriteByte(buffer(_blockRow, pf))
                _blockRow += 1
            Loop Until _blockRow > 8191

        End If
        _isComplete = True
    End Function


End Class
