' Converts a 3-byte-per-pixel buffer into bytes in which each bit carries one of eight vertically
' stacked 16-row bands. ExportImage samples one byte per pixel from _primaryData, and optionally
' from _secondaryData, and passes every sample through _lookupTable. It then packs the eight bands
' bit by bit into _bitPlanes, right-aligns them in _outputBuffer and writes them to _outputStream.
' The shared fields _blockRow, _blockRow2, _blockColumn and ColumnOffset serve as loop counters in
' several stages, so each stage resets them before use. _finished is set only after all bytes are
' written.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    Function ExportImage()

        ' All width and height bounds below come from this bitmap, and the data buffers are
        ' indexed assuming rows of exactly Width*3 bytes with no padding.
        _outputBitmap = _sourceBitmap

        ' Each array holds one 16-row band. g1–g4 hold bands 0–3, and g11–g44 hold bands 4–7 or,
        ' with _useAlternateSource, bands 0–3 of _secondaryData. Slots that are never written stay
        ' 0.
        Dim g1(8192), g2(8192), g3(8192), g4(8192), g11(8192), g22(8192), g33(8192), g44(8192) As Short
        Dim uii, uui, zxw As Integer
        Dim rowBytes As Integer

        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0

        rowBytes = _outputBitmap.Size.Width * 3
        _blockRow = 0

        ' The nested loops run 4 × 64 × 4 × 8 = 8192 times, so slot = _blockRow*2048 +
        ' (_blockColumn/8)*32 + (_blockRow2/4)*8 + ColumnOffset. For example, column 9 of band row
        ' 5 (_blockRow 1, _blockRow2 4) lands at 2048 + 32 + 8 + 1 = 2089.
        Do
            _blockColumn = 0
            Do
                _blockRow2 = 0
                Do
                    Dim nox1, nox2, nox3, nox4, nox11, nox22, nox33, nox44 As Integer

                    ' With r = _blockRow + _blockRow2 in 0..15, each offset points to row 16k + 15
                    ' − r of band k, plus 2 for the third byte of the pixel. So r = 0 reads the
                    ' last row of each band, for example row 31 for band 1.
                    nox1 = (15 - (_blockRow + _blockRow2)) * rowBytes + 2
                    nox2 = (31 - (_blockRow + _blockRow2)) * rowBytes + 2
                    nox3 = (47 - (_blockRow + _blockRow2)) * rowBytes + 2
                    nox4 = (63 - (_blockRow + _blockRow2)) * rowBytes + 2

                    nox11 = (79 - (_blockRow + _blockRow2)) * rowBytes + 2
                    nox22 = (95 - (_blockRow + _blockRow2)) * rowBytes + 2
                    nox33 = (111 - (_blockRow + _blockRow2)) * rowBytes + 2
                    nox44 = (127 - (_blockRow + _blockRow2)) * rowBytes + 2

                    ColumnOffset = 0

                    Do
                        ' Columns past the width are skipped but _sampleIndex still advances. The
                        ' slot layout therefore stays fixed, and a 100-pixel-wide image leaves the
                        ' slots of columns 100..511 at 0.
                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            uii = (_blockColumn + ColumnOffset) * 3
                            g1(_sampleIndex) = _primaryData(uii + nox1)

                            ' A band is read only when the height exceeds its start. A height of
                            ' 40 fills g1 to g3 and leaves g4 at 0.
                            If _outputBitmap.Size.Height > 16 Then g2(_sampleIndex) = _primaryData(uii + nox2)
                            If _outputBitmap.Size.Height > 32 Then g3(_sampleIndex) = _primaryData(uii + nox3)
                            If _outputBitmap.Size.Height > 48 Then g4(_sampleIndex) = _primaryData(uii + nox4)

                            ' With _useAlternateSource, the upper four bits come from the same
                            ' four bands of _secondaryData instead of bands 4–7 of _primaryData,
                            ' so each byte merges two images.
                            If _useAlternateSource = False Then
                                If _outputBitmap.Size.Height > 64 Then g11(_sampleIndex) = _primaryData(uii + nox11)
                                If _outputBitmap.Size.Height > 80 Then g22(_sampleIndex) = _primaryData(uii + nox22)
                                If _outputBitmap.Size.Height > 96 Then g33(_sampleIndex) = _primaryData(uii + nox33)
                                If _outputBitmap.Size.Height > 112 Then g44(_sampleIndex) = _primaryData(uii + nox44)
                            Else
                                g11(_sampleIndex) = _secondaryData(uii + nox1)
                                If _outputBitmap.Size.Height > 16 Then g22(_sampleIndex) = _secondaryData(uii + nox2)
                                If _outputBitmap.Size.Height > 32 Then g33(_sampleIndex) = _secondaryData(uii + nox3)
                                If _outputBitmap.Size.Height > 48 Then g44(_sampleIndex) = _secondaryData(uii + nox4)
                            End If
                        End If

                        _sampleIndex = _sampleIndex + 1
                        ColumnOffset = ColumnOffset + 1
                    Loop While ColumnOffset <= 7
                    _blockRow2 = _blockRow2 + 4
                Loop While _blockRow2 <= 15
                _blockColumn = _blockColumn + 8
            Loop While _blockColumn <= 511
            _blockRow = _blockRow + 1
        Loop While _blockRow <= 3
        ' Every slot of every band is replaced by the table entry at its value, so _lookupTable
        ' needs an entry for every sample value read above.
        _blockRow = 0
        Do
            g1(_blockRow) = (_lookupTable(g1(_blockRow)))
            g2(_blockRow) = (_lookupTable(g2(_blockRow)))
            g3(_blockRow) = (_lookupTable(g3(_blockRow)))
            g4(_blockRow) = (_lookupTable(g4(_blockRow)))
            g11(_blockRow) = (_lookupTable(g11(_blockRow)))
            g22(_blockRow) = (_lookupTable(g22(_blockRow)))
            g33(_blockRow) = (_lookupTable(g33(_blockRow)))
            g44(_blockRow) = (_lookupTable(g44(_blockRow)))

            _blockRow = _blockRow + 1
        Loop While _blockRow <= 8191

        ' Planes 0..11 are zeroed for all 8192 slots because the packing below adds into them with
        ' +=.
        ColumnOffset = 0
        Do
            _blockRow2 = 0
            Do
                _bitPlanes(_blockRow2, ColumnOffset) = 0
                _blockRow2 = _blockRow2 + 1
            Loop While _blockRow2 <= 8191
            ColumnOffset = ColumnOffset + 1
        Loop While ColumnOffset <= 11

        ' Zeroed so positions not reached by the alignment copies are written as 0.
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)

        uui = 0
        zxw = 0
        ' BackupCheck chooses between eleven bit planes, built from bits 0–10 of each looked-up
        ' value, and a single thresholded plane.
        If BackupCheck.Checked = True Then
            _blockRow2 = 0
            Do
                zxw = 0
                Do
                    uui = 0
                    ' uui is 2^zxw, the mask for bit zxw.
                    If zxw = 0 Then uui = 1
                    If zxw = 1 Then uui = 2
                    If zxw = 2 Then uui = 4
                    If zxw = 3 Then uui = 8
                    If zxw = 4 Then uui = 16
                    If zxw = 5 Then uui = 32
                    If zxw = 6 Then uui = 64
                    If zxw = 7 Then uui = 128
                    If zxw = 8 Then uui = 256
                    If zxw = 9 Then uui = 512
                    If zxw = 10 Then uui = 1024

                    ' Plane zxw gets one byte per slot whose bit k is bit zxw of band k. If g1 is
                    ' 5 and g3 is 4 at a slot, plane 0 gets 1 and plane 2 gets 1 + 4 = 5.
                    If (g1(_blockRow2) And uui) Then _bitPlanes(_blockRow2, zxw) += 1
                    If (g2(_blockRow2) And uui) Then _bitPlanes(_blockRow2, zxw) += 2
                    If (g3(_blockRow2) And uui) Then _bitPlanes(_blockRow2, zxw) += 4
                    If (g4(_blockRow2) And uui) Then _bitPlanes(_blockRow2, zxw) += 8
                    If (g11(_blockRow2) And uui) Then _bitPlanes(_blockRow2, zxw) += 16
                    If (g22(_blockRow2) And uui) Then _bitPlanes(_blockRow2, zxw) += 32
                    If (g33(_blockRow2) And uui) Then _bitPlanes(_blockRow2, zxw) += 64
                    If (g44(_blockRow2) And uui) Then _bitPlanes(_blockRow2, zxw) += 128
                    zxw += 1
                Loop While zxw <= 10
                _blockRow2 = _blockRow2 + 1
            Loop While _blockRow2 <= 8191
            ' Within each 2048-slot group, 8 columns take 32 slots, so the first Width*4 entries
            ' cover the image. Adding 2048 − Width*4 moves them to the end of the group. For width
            ' 300 the shift is 848: entries 0..1199 go to 848..2047, and entries 2048..3247 go to
            ' 2896..4095.
            zxw = 0
            Do
                For _blockColumn = 0 To _outputBitmap.Size.Width * 4 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), zxw) = _bitPlanes(_blockColumn, zxw)
                Next

                For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 + 2048 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), zxw) = _bitPlanes(_blockColumn, zxw)
                Next

                For _blockColumn = 4096 To _outputBitmap.Size.Width * 4 + 4096 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), zxw) = _bitPlanes(_blockColumn, zxw)
                Next

                For _blockColumn = 6144 To _outputBitmap.Size.Width * 4 + 6144 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), zxw) = _bitPlanes(_blockColumn, zxw)
                Next

                zxw += 1
            Loop While zxw <= 10
            ' Planes are written one after another, plane 0 first, at 8192 bytes each, giving 11 ×
            ' 8192 = 90112 bytes.
            zxw = 0
            Do
                _blockRow = 0
                Do
                    _outputStream.WriteByte(_outputBuffer(_blockRow, zxw))
                    _blockRow = _blockRow + 1
                Loop While _blockRow <= 8191
                zxw += 1
            Loop While zxw <= 10
        Else
            ' In this branch each band contributes one bit per slot, set when its looked-up value
            ' is above 50, so only plane 0 is filled.
            _blockRow2 = 0
            Do
                If g1(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 1
                If g2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 2
                If g3(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 4
                If g4(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 8
                If g11(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 16
                If g22(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 32
                If g33(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 64
                If g44(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 128
                _blockRow2 = _blockRow2 + 1
            Loop While _blockRow2 <= 8191

            ' This is the same right-alignment as in the other branch, applied to plane 0 alone.
            zxw = 0

            For _blockColumn = 0 To _outputBitmap.Size.Width * 4 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), zxw) = _bitPlanes(_blockColumn, zxw)
            Next

            For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 + 2048 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), zxw) = _bitPlanes(_blockColumn, zxw)
            Next

            For _blockColumn = 4096 To _outputBitmap.Size.Width * 4 + 4096 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), zxw) = _bitPlanes(_blockColumn, zxw)
            Next

            For _blockColumn = 6144 To _outputBitmap.Size.Width * 4 + 6144 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), zxw) = _bitPlanes(_blockColumn, zxw)
            Next

            ' Only the 8192 bytes of plane 0 are written here.
            zxw = 0
            _blockRow = 0
            Do
                _outputStream.WriteByte(_outputBuffer(_blockRow, zxw))

                _blockRow = _blockRow + 1
            Loop While _blockRow <= 8191

        End If

        ' This flag is reached only after either branch has finished writing to _outputStream.
        _finished = True
    End Function
End Class
