' Turns the pixel bytes of the current image into packed bit-plane bytes and writes them to
' _outputStream. DitherImage gathers bytes from eight 8-row bands of _primaryData into eight
' 8192-sample arrays, and maps each sample through _lookupTable. When _useAlternateSource is set,
' four bands come from _primaryData and four from _secondaryData. It then packs the eight arrays
' into one byte per sample index, one array per bit: eleven planes of value bits when BackupCheck
' is ticked, or one thresholded plane otherwise. Each 2048-byte quarter of a plane is
' right-aligned in _outputBuffer before writing, and _finished is set last.
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    Function DitherImage()

        ' Both fields refer to the same Bitmap object, and its Size drives every width and height
        ' check below.
        _outputBitmap = _sourceBitmap


        ' Eight sample arrays, one per 8-row band; index 8192 is never filled, and samples whose
        ' column lies past the image width stay zero.
        Dim red1(8192), green1(8192), blue1(8192), red2(8192), green2(8192), blue2(8192), red3(8192), green3(8192) As Short

        ColumnOffset = 0

        _blockRow = 0
        _sampleIndex = 0
        Dim q As Integer, erh As Integer, t As Integer, w As Integer, _
                    y As Integer, i As Integer, uu As Integer, r As Integer, yt As Integer, _
                    col As Integer, n As Integer

        ' Row length in bytes, taking three bytes per pixel with no padding between rows.
        yt = _outputBitmap.Size.Width * 3


        _blockRow = 0
        ' Four passes, each filling one 2048-sample quarter of every array: pass k reads rows k
        ' and k+4 of each band.
        Do While _blockRow <= 3

            _blockColumn = 0
            ' Runs over 42 block columns of 8 pixels (0 to 328), so at most 336 pixels of width
            ' are read, and each block column yields 48 samples per pass.
            Do While _blockColumn <= 335

                _blockRow2 = 0
                ' Takes only the values 0 and 4, the two rows handled in this pass.
                Do While _blockRow2 <= 7

                    ' Byte offset of the current row in each band: band b starts at row 8*b, so uu
                    ' is band 0, r band 1, and so on up to erh for band 7.
                    uu = (0 + _blockRow + _blockRow2) * yt
                    r = (8 + _blockRow + _blockRow2) * yt
                    t = (16 + _blockRow + _blockRow2) * yt
                    w = (24 + _blockRow + _blockRow2) * yt
                    y = (32 + _blockRow + _blockRow2) * yt
                    i = (40 + _blockRow + _blockRow2) * yt
                    q = (48 + _blockRow + _blockRow2) * yt
                    erh = (56 + _blockRow + _blockRow2) * yt


                    ColumnOffset = 0
                    Do While ColumnOffset <= 7
                        ' col is the pixel's byte offset, and n then walks its three bytes, so
                        ' each pixel fills three consecutive samples.
                        col = (_blockColumn + ColumnOffset) * 3
                        n = 0
                        Do While n <= 2
                            ' _sampleIndex still advances when the column lies past the image
                            ' width, so every sample keeps a fixed position and the skipped
                            ' ones stay zero.
                            If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                                red1(_sampleIndex) = _primaryData(col + uu + n)
                                ' A further band is read only when the image is taller than that
                                ' band's first row, so a short image leaves the later arrays zero.
                                If _outputBitmap.Size.Height > 8 Then green1(_sampleIndex) = _primaryData(col + r + n)
                                If _outputBitmap.Size.Height > 16 Then blue1(_sampleIndex) = _primaryData(col + t + n)
                                If _outputBitmap.Size.Height > 24 Then red2(_sampleIndex) = _primaryData(col + w + n)

                                If _useAlternateSource = False Then
                                    If _outputBitmap.Size.Height > 32 Then green2(_sampleIndex) = _primaryData(col + y + n)
                                    If _outputBitmap.Size.Height > 40 Then blue2(_sampleIndex) = _primaryData(col + i + n)
                                    If _outputBitmap.Size.Height > 48 Then red3(_sampleIndex) = _primaryData(col + q + n)
                                    If _outputBitmap.Size.Height > 56 Then green3(_sampleIndex) = _primaryData(col + erh + n)
                                Else
                                    ' With the alternate source, the last four arrays take rows 0
                                    ' to 31 of _secondaryData instead of rows 32 to 63 of
                                    ' _primaryData; green2 is read without a height check.
                                    green2(_sampleIndex) = _secondaryData(col + uu + n)
                                    If _outputBitmap.Size.Height > 8 Then blue2(_sampleIndex) = _secondaryData(col + r + n)
                                    If _outputBitmap.Size.Height > 16 Then red3(_sampleIndex) = _secondaryData(col + t + n)
                                    If _outputBitmap.Size.Height > 24 Then green3(_sampleIndex) = _secondaryData(col + w + n)
                                End If
                            End If
                            _sampleIndex += 1
                            n += 1
                        Loop

                        ColumnOffset += 1
                    Loop

                    _blockRow2 += 4
                Loop

                _blockColumn += 8
            Loop
            ' 42 block columns × 2 rows × 8 pixels × 3 bytes gives 2016 samples, and this
            ' 32-sample gap makes each pass exactly 2048, so the four passes cover indices 0 to
            ' 8191.
            _sampleIndex += 32
            _blockRow += 1
        Loop
        _blockRow = 0

        ' Every sample goes through _lookupTable, including the zero padding, so table entry 0
        ' decides what the padding becomes.
        For _blockRow = 0 To 8191
            red1(_blockRow) = _lookupTable(red1(_blockRow))
            green1(_blockRow) = _lookupTable(green1(_blockRow))
            blue1(_blockRow) = _lookupTable(blue1(_blockRow))
            red2(_blockRow) = _lookupTable(red2(_blockRow))
            green2(_blockRow) = _lookupTable(green2(_blockRow))
            blue2(_blockRow) = _lookupTable(blue2(_blockRow))
            red3(_blockRow) = _lookupTable(red3(_blockRow))
            green3(_blockRow) = _lookupTable(green3(_blockRow))

        Next


        ' _bitPlanes must be cleared because the packing below adds bit weights into it rather
        ' than assigning.
        For ColumnOffset = 0 To 11
            For _blockRow2 = 0 To 8191
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next
        Next


        Dim a As Integer, d As Integer
        d = 0
        a = 0
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)

        If BackupCheck.Checked = True Then

            For _blockRow2 = 0 To 8191
                For a = 0 To 10
                    d = 0
                    ' d is the single-bit mask 2^a, so plane a tests bit a of each mapped sample.
                    If a = 0 Then d = 1
                    If a = 1 Then d = 2
                    If a = 2 Then d = 4
                    If a = 3 Then d = 8
                    If a = 4 Then d = 16
                    If a = 5 Then d = 32
                    If a = 6 Then d = 64
                    If a = 7 Then d = 128
                    If a = 8 Then d = 256
                    If a = 9 Then d = 512
                    If a = 10 Then d = 1024

                    ' Each array owns one bit of the packed byte, from red1 as bit 0 to green3 as
                    ' bit 7. Example: with red1 = 3 and blue1 = 1 at an index, plane 0 gets 1 + 4
                    ' = 5 and plane 1 gets 1.
                    If (red1(_blockRow2) And d) Then _bitPlanes(_blockRow2, a) += 1
                    If (green1(_blockRow2) And d) Then _bitPlanes(_blockRow2, a) += 2
                    If (blue1(_blockRow2) And d) Then _bitPlanes(_blockRow2, a) += 4
                    If (red2(_blockRow2) And d) Then _bitPlanes(_blockRow2, a) += 8
                    If (green2(_blockRow2) And d) Then _bitPlanes(_blockRow2, a) += 16
                    If (blue2(_blockRow2) And d) Then _bitPlanes(_blockRow2, a) += 32
                    If (red3(_blockRow2) And d) Then _bitPlanes(_blockRow2, a) += 64
                    If (green3(_blockRow2) And d) Then _bitPlanes(_blockRow2, a) += 128

                Next

            Next


            For a = 0 To 10
                ' Only the first Width*6 bytes of each 2048-byte quarter hold image samples (48
                ' per 8-pixel block column when the width is a multiple of 8). Each quarter is
                ' shifted to end at its 2048 boundary. Example: width 200 gives 1200 bytes moved
                ' from 0–1199 to 848–2047, with zeros before them.
                For _blockColumn = 0 To _outputBitmap.Size.Width * 2 * 3 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 2 * 3), a) = _bitPlanes(_blockColumn, a)
                Next

                For _blockColumn = 2048 To _outputBitmap.Size.Width * 2 * 3 + 2048 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 2 * 3), a) = _bitPlanes(_blockColumn, a)
                Next
                For _blockColumn = 4096 To _outputBitmap.Size.Width * 2 * 3 + 4096 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 2 * 3), a) = _bitPlanes(_blockColumn, a)
                Next
                For _blockColumn = 6144 To _outputBitmap.Size.Width * 2 * 3 + 6144 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 2 * 3), a) = _bitPlanes(_blockColumn, a)
                Next
            Next

            ' Planes are written one after another, plane 0 first, 8192 bytes each, 90112 bytes in
            ' all.
            For a = 0 To 10
                For _blockRow = 0 To 8191
                    _outputStream.WriteByte(_outputBuffer(_blockRow, a))
                Next
            Next


        Else

            ' Without BackupCheck only plane 0 is built, and a bit is set when its mapped sample
            ' exceeds 50.
            For _blockRow2 = 0 To 8191
                If red1(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 1
                If green1(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 2
                If blue1(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 4
                If red2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 8
                If green2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 16
                If blue2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 32
                If red3(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 64
                If green3(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 128
            Next


            a = 0

            ' Same right-alignment of the four quarters as above, for plane 0 only.
            For _blockColumn = 0 To _outputBitmap.Size.Width * 2 * 3 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 2 * 3), a) = _bitPlanes(_blockColumn, a)
            Next

            For _blockColumn = 2048 To _outputBitmap.Size.Width * 2 * 3 + 2048 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 2 * 3), a) = _bitPlanes(_blockColumn, a)
            Next
            For _blockColumn = 4096 To _outputBitmap.Size.Width * 2 * 3 + 4096 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 2 * 3), a) = _bitPlanes(_blockColumn, a)
            Next
            For _blockColumn = 6144 To _outputBitmap.Size.Width * 2 * 3 + 6144 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 2 * 3), a) = _bitPlanes(_blockColumn, a)
            Next


            a = 0
            ' Writes the single 8192-byte plane.
            For _blockRow = 0 To 8191
                _outputStream.WriteByte(_outputBuffer(_blockRow, a))
            Next

        End If

        ' Set only after every byte of this image has gone to the stream.
        _finished = True

        ' The function has no declared return type, so it returns Object, and Nothing is its only
        ' result.
        Return Nothing
    End Function
End Class
