' Converts the image bytes in _primaryData, and optionally _secondaryData, into packed bytes
' written to _outputStream, using one of two sampling layouts. Each method fills eight sample
' arrays, one for each horizontal band of rows, in four quarters of 1024 samples. It maps every
' sample through _lookupTable, then packs the eight arrays into bytes in which bit k comes from
' array k+1. With BackupCheck checked, each of the 11 low sample bits gets its own packed plane
' and 11 blocks of 4096 bytes are written; otherwise a threshold of 50 gives a single 4096-byte
' block. Both methods reuse the shared loop fields, _bitPlanes and _outputBuffer, and set
' _isComplete last.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Samples one byte per pixel, the third byte of each 3-byte pixel, from up to 128 rows in
    ''' eight 16-row bands read bottom-up, over at most 256 columns. There is no Return statement,
    ''' so the call yields Nothing; the result shows only through _outputStream and _isComplete.
    ''' </summary>
    Public Function RenderPanelHighDensity() As Object
        ' _outputBitmap only supplies the width and height used for the stride, the column limit
        ' and the band checks; the pixel bytes are read from _primaryData and _secondaryData.
        _outputBitmap = _sourceBitmap
        Dim bitMask As Integer, bitIndex As Integer
        ' Bounds are inclusive in VB, so each array has 8193 elements, but only indices 0 to 4095
        ' are filled and used. New arrays start at zero, so a band skipped by the height checks
        ' stays zero until the lookup.
        Dim line1(8192), line2(8192), line3(8192), line4(8192), line5(8192), line6(8192), line7(8192), line8(8192) As Short
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0
        Dim pixelOffset As Integer
        ' Row offsets assume rows of exactly width * 3 bytes with no padding, so row r starts at
        ' byte r * stride.
        Dim stride As Integer = _outputBitmap.Size.Width * 3
        ' Sample order is quarter, then 8-column block, then row step, then column, so
        ' _sampleIndex = _blockRow*1024 + (_blockColumn/8)*32 + (_blockRow2/4)*8 + ColumnOffset.
        ' The sum _blockRow + _blockRow2 picks one of 16 rows in each band.
        For _blockRow = 0 To 3
            For _blockColumn = 0 To 255 Step 8
                For _blockRow2 = 0 To 15 Step 4
                    ' Bands are counted bottom-up, so offset 0 is row 15 of the band, and the +2
                    ' picks the third byte of the pixel. With _blockRow 1 and _blockRow2 4, line1
                    ' reads row 10 and line8 reads row 122.
                    Dim rowOffset1 As Integer = (15 - (_blockRow + _blockRow2)) * stride + 2
                    Dim rowOffset2 As Integer = (31 - (_blockRow + _blockRow2)) * stride + 2
                    Dim rowOffset3 As Integer = (47 - (_blockRow + _blockRow2)) * stride + 2
                    Dim rowOffset4 As Integer = (63 - (_blockRow + _blockRow2)) * stride + 2
                    Dim rowOffset5 As Integer = (79 - (_blockRow + _blockRow2)) * stride + 2
                    Dim rowOffset6 As Integer = (95 - (_blockRow + _blockRow2)) * stride + 2
                    Dim rowOffset7 As Integer = (111 - (_blockRow + _blockRow2)) * stride + 2
                    Dim rowOffset8 As Integer = (127 - (_blockRow + _blockRow2)) * stride + 2
                    For ColumnOffset = 0 To 7
                        ' Columns at or past the width keep the zero the new arrays start
                        ' with.
                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            pixelOffset = (_blockColumn + ColumnOffset) * 3
                            ' Band 1 is always read. Each later band is read only when the height
                            ' reaches into it, so an image 40 rows high fills line1 to line3.
                            line1(_sampleIndex) = _primaryData((pixelOffset) + rowOffset1)
                            If _outputBitmap.Size.Height > 16 Then line2(_sampleIndex) = _primaryData((pixelOffset) + rowOffset2)
                            If _outputBitmap.Size.Height > 32 Then line3(_sampleIndex) = _primaryData((pixelOffset) + rowOffset3)
                            If _outputBitmap.Size.Height > 48 Then line4(_sampleIndex) = _primaryData((pixelOffset) + rowOffset4)
                            ' With the alternate source, line5 to line8 take the top four bands
                            ' (rows 0 to 63) of _secondaryData instead of bands 5 to 8 of
                            ' _primaryData. The line5 read has no height check, matching line1.
                            If Not _useAlternateSource Then
                                If _outputBitmap.Size.Height > 64 Then line5(_sampleIndex) = _primaryData((pixelOffset) + rowOffset5)
                                If _outputBitmap.Size.Height > 80 Then line6(_sampleIndex) = _primaryData((pixelOffset) + rowOffset6)
                                If _outputBitmap.Size.Height > 96 Then line7(_sampleIndex) = _primaryData((pixelOffset) + rowOffset7)
                                If _outputBitmap.Size.Height > 112 Then line8(_sampleIndex) = _primaryData((pixelOffset) + rowOffset8)
                            Else
                                line5(_sampleIndex) = _secondaryData((pixelOffset) + rowOffset1)
                                If _outputBitmap.Size.Height > 16 Then line6(_sampleIndex) = _secondaryData((pixelOffset) + rowOffset2)
                                If _outputBitmap.Size.Height > 32 Then line7(_sampleIndex) = _secondaryData((pixelOffset) + rowOffset3)
                                If _outputBitmap.Size.Height > 48 Then line8(_sampleIndex) = _secondaryData((pixelOffset) + rowOffset4)
                            End If
                        End If
                        ' This advances even for skipped columns, so every sample keeps its fixed
                        ' position in the layout.
                        _sampleIndex = _sampleIndex + 1
                    Next
                Next
            Next
        Next
        ' The zeros left for unread columns and bands are mapped too and become _lookupTable(0).
        ' Samples are used directly as indices, so the table must cover every sample value in the
        ' data.
        For _blockRow = 0 To 4096 - 1
            line1(_blockRow) = _lookupTable(line1(_blockRow))
            line2(_blockRow) = _lookupTable(line2(_blockRow))
            line3(_blockRow) = _lookupTable(line3(_blockRow))
            line4(_blockRow) = _lookupTable(line4(_blockRow))
            line5(_blockRow) = _lookupTable(line5(_blockRow))
            line6(_blockRow) = _lookupTable(line6(_blockRow))
            line7(_blockRow) = _lookupTable(line7(_blockRow))
            line8(_blockRow) = _lookupTable(line8(_blockRow))
        Next
        ' _bitPlanes and _outputBuffer are shared and built up with +=, so both are cleared before
        ' packing. Planes 0 to 11 are zeroed here.
        For ColumnOffset = 0 To 12 - 1
            For _blockRow2 = 0 To 4096 - 1
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next
        Next
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
        bitMask = 0
        bitIndex = 0
        ' When checked, each of bits 0 to 10 of the looked-up sample gets its own plane. When
        ' unchecked, a single plane comes from comparing each sample with 50.
        If BackupCheck.Checked Then
            For _blockRow2 = 0 To 4096 - 1
                For bitIndex = 0 To 11 - 1
                    ' bitMask is 2 to the power bitIndex, from 1 up to 1024; sample bits 11 and
                    ' above are not packed.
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
                    ' Transposes the eight samples at one position into one byte per plane: bit k
                    ' of the byte is that plane's bit from line k+1. If line1 is 3 and line3 is 1,
                    ' plane 0 gets 1 + 4 = 5 and plane 1 gets 1.
                    If (line1(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 1
                    If (line2(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 2
                    If (line3(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 4
                    If (line4(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 8
                    If (line5(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 16
                    If (line6(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 32
                    If (line7(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 64
                    If (line8(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 128
                Next
            Next
            ' Each of the 11 planes gets the same four quarter moves, keeping quarters in order
            ' within _outputBuffer.
            For bitIndex = 0 To 11 - 1
                For _blockColumn = 0 To _outputBitmap.Size.Width * 4 - 1
                    ' Each 1024-sample quarter holds width*4 real samples (32 per 8-column
                    ' block: 4 row steps times 8 columns). These four copies move them to the
                    ' end of their quarter. With width 160, samples 0 to 639 land at 384 to
                    ' 1023. Positions before that in each quarter stay zero, as _outputBuffer is
                    ' cleared first. A width above 256 makes the target index negative.
                    _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
                For _blockColumn = 1024 To _outputBitmap.Size.Width * 4 + 1024 - 1
                    _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
                For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 + 2048 - 1
                    _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
                For _blockColumn = 3072 To _outputBitmap.Size.Width * 4 + 3072 - 1
                    _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
            Next
            ' The stream receives plane after plane, each as 4096 bytes in sample order: 11 * 4096
            ' = 45056 bytes in all, with the bit 0 plane first.
            For bitIndex = 0 To 11 - 1
                For _blockRow = 0 To 4096 - 1
                    _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
                Next
            Next
        Else
            For _blockRow2 = 0 To 4096 - 1
                ' A sample above 50 sets its line's bit, so line1 at 51 and line2 at 50 give a
                ' byte of 1 at that position.
                If line1(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 1
                If line2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 2
                If line3(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 4
                If line4(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 8
                If line5(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 16
                If line6(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 32
                If line7(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 64
                If line8(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 128
            Next
            bitIndex = 0
            ' Plane 0 gets the same right-alignment within each 1024-sample quarter as in the
            ' checked branch.
            For _blockColumn = 0 To _outputBitmap.Size.Width * 4 - 1
                _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 1024 To _outputBitmap.Size.Width * 4 + 1024 - 1
                _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 + 2048 - 1
                _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 3072 To _outputBitmap.Size.Width * 4 + 3072 - 1
                _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            bitIndex = 0
            ' Only plane 0 is written here: 4096 bytes.
            For _blockRow = 0 To 4096 - 1
                _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
            Next
        End If
        ' This is reached only after every byte has been written; an exception earlier leaves
        ' _isComplete as it was.
        _isComplete = True
    End Function

    ''' <summary>
    ''' Samples all three bytes of each pixel as separate values, over columns 0 to 159 and up to 64
    ''' rows in eight 8-row bands read top-down. That gives 6 samples per column instead of 4.
    ''' </summary>
    Public Function RenderPanelLowDensity() As Object
        _outputBitmap = _sourceBitmap
        Dim bitMask As Integer, bitIndex As Integer
        ' Each array has 4097 elements; only indices 0 to 4095 are filled and used.
        Dim line1(4096), line2(4096), line3(4096), line4(4096), line5(4096), line6(4096), line7(4096), line8(4096) As Short
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0
        Dim pixelOffset As Integer
        Dim stride As Integer = _outputBitmap.Size.Width * 3
        ' Each quarter holds 20 blocks * 2 row steps * 8 columns * 3 bytes = 960 samples, so the
        ' index is _blockRow*1024 + (_blockColumn/8)*48 + (_blockRow2/4)*24 + ColumnOffset*3 +
        ' channel.
        For _blockRow = 0 To 3
            For _blockColumn = 0 To 159 Step 8
                For _blockRow2 = 0 To 7 Step 4
                    ' Rows here are counted top-down from each band start. All three bytes of
                    ' each pixel are sampled as separate values. With _blockRow 2 and
                    ' _blockRow2 4, line1 reads row 6 and line2 reads row 14.
                    Dim rowOffset1 As Integer = (0 + (_blockRow + _blockRow2)) * stride
                    Dim rowOffset2 As Integer = (8 + (_blockRow + _blockRow2)) * stride
                    Dim rowOffset3 As Integer = (16 + (_blockRow + _blockRow2)) * stride
                    Dim rowOffset4 As Integer = (24 + (_blockRow + _blockRow2)) * stride
                    Dim rowOffset5 As Integer = (32 + (_blockRow + _blockRow2)) * stride
                    Dim rowOffset6 As Integer = (40 + (_blockRow + _blockRow2)) * stride
                    Dim rowOffset7 As Integer = (48 + (_blockRow + _blockRow2)) * stride
                    Dim rowOffset8 As Integer = (56 + (_blockRow + _blockRow2)) * stride
                    For ColumnOffset = 0 To 7
                        ' Columns 0 to 159 are all read whatever the width, as there is no width
                        ' check like the one in RenderPanelHighDensity.
                        pixelOffset = (_blockColumn + ColumnOffset) * 3
                        For channel As Integer = 0 To 2
                            line1(_sampleIndex) = _primaryData((pixelOffset) + rowOffset1 + channel)
                            ' Band k is read only when the height exceeds 8*(k-1), so an image 20
                            ' rows high fills line1 to line3.
                            If _outputBitmap.Size.Height > 8 Then line2(_sampleIndex) = _primaryData((pixelOffset) + rowOffset2 + channel)
                            If _outputBitmap.Size.Height > 16 Then line3(_sampleIndex) = _primaryData((pixelOffset) + rowOffset3 + channel)
                            If _outputBitmap.Size.Height > 24 Then line4(_sampleIndex) = _primaryData((pixelOffset) + rowOffset4 + channel)
                            ' With the alternate source, line5 to line8 take the top four bands
                            ' (rows 0 to 31) of _secondaryData instead of bands 5 to 8 of
                            ' _primaryData.
                            If Not _useAlternateSource Then
                                If _outputBitmap.Size.Height > 32 Then line5(_sampleIndex) = _primaryData((pixelOffset) + rowOffset5 + channel)
                                If _outputBitmap.Size.Height > 40 Then line6(_sampleIndex) = _primaryData((pixelOffset) + rowOffset6 + channel)
                                If _outputBitmap.Size.Height > 48 Then line7(_sampleIndex) = _primaryData((pixelOffset) + rowOffset7 + channel)
                                If _outputBitmap.Size.Height > 56 Then line8(_sampleIndex) = _primaryData((pixelOffset) + rowOffset8 + channel)
                            Else
                                line5(_sampleIndex) = _secondaryData((pixelOffset) + rowOffset1 + channel)
                                If _outputBitmap.Size.Height > 8 Then line6(_sampleIndex) = _secondaryData((pixelOffset) + rowOffset2 + channel)
                                If _outputBitmap.Size.Height > 16 Then line7(_sampleIndex) = _secondaryData((pixelOffset) + rowOffset3 + channel)
                                If _outputBitmap.Size.Height > 24 Then line8(_sampleIndex) = _secondaryData((pixelOffset) + rowOffset4 + channel)
                            End If
                            _sampleIndex = _sampleIndex + 1
                        Next
                    Next
                Next
            Next
            ' Skips 64 positions after each quarter's 960 samples, so quarters start at 0, 1024,
            ' 2048 and 3072. The skipped entries stay zero until the lookup.
            _sampleIndex = _sampleIndex + 64
        Next
        ' The 64 padding entries of each quarter pass through the lookup as well and become
        ' _lookupTable(0).
        For _blockRow = 0 To 4096 - 1
            line1(_blockRow) = _lookupTable(line1(_blockRow))
            line2(_blockRow) = _lookupTable(line2(_blockRow))
            line3(_blockRow) = _lookupTable(line3(_blockRow))
            line4(_blockRow) = _lookupTable(line4(_blockRow))
            line5(_blockRow) = _lookupTable(line5(_blockRow))
            line6(_blockRow) = _lookupTable(line6(_blockRow))
            line7(_blockRow) = _lookupTable(line7(_blockRow))
            line8(_blockRow) = _lookupTable(line8(_blockRow))
        Next
        For ColumnOffset = 0 To 12 - 1
            For _blockRow2 = 0 To 4096 - 1
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next
        Next
        ' Both shared buffers must be empty here, because the packing below adds into _bitPlanes
        ' and the copies fill only the tail of each quarter.
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
        bitMask = 0
        bitIndex = 0
        ' Packing is the same as in RenderPanelHighDensity: eleven bit planes when checked, one
        ' thresholded plane otherwise.
        If BackupCheck.Checked Then
            For _blockRow2 = 0 To 4096 - 1
                For bitIndex = 0 To 11 - 1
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
                    ' Bit k of each plane byte comes from line k+1. If line2 is 6, planes 1 and 2
                    ' each get 2 at that position.
                    If (line1(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 1
                    If (line2(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 2
                    If (line3(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 4
                    If (line4(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 8
                    If (line5(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 16
                    If (line6(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 32
                    If (line7(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 64
                    If (line8(_blockRow2) And bitMask) <> 0 Then _bitPlanes(_blockRow2, bitIndex) += 128
                Next
            Next
            For bitIndex = 0 To 11 - 1
                ' Moves width*6 samples to the end of each quarter. With width 160, samples 0 to
                ' 959 land at 64 to 1023, positions 0 to 63 stay zero from the clear, and the 64
                ' padding entries are not copied.
                For _blockColumn = 0 To _outputBitmap.Size.Width * 2 * 3 - 1
                    _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 2 * 3), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
                For _blockColumn = 1024 To _outputBitmap.Size.Width * 2 * 3 + 1024 - 1
                    _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 2 * 3), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
                For _blockColumn = 2048 To _outputBitmap.Size.Width * 2 * 3 + 2048 - 1
                    _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 2 * 3), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
                For _blockColumn = 3072 To _outputBitmap.Size.Width * 2 * 3 + 3072 - 1
                    _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 2 * 3), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
            Next
            ' As in the high-density method, 11 planes of 4096 bytes are written, with the bit 0
            ' plane first.
            For bitIndex = 0 To 11 - 1
                For _blockRow = 0 To 4096 - 1
                    _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
                Next
            Next
        Else
            For _blockRow2 = 0 To 4096 - 1
                ' A looked-up sample above 50 sets its line's bit in plane 0; a sample of exactly
                ' 50 does not.
                If line1(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 1
                If line2(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 2
                If line3(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 4
                If line4(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 8
                If line5(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 16
                If line6(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 32
                If line7(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 64
                If line8(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 128
            Next
            bitIndex = 0
            ' Plane 0 is right-aligned within each quarter just as in the checked branch, shifted
            ' by 1024 - width*6.
            For _blockColumn = 0 To _outputBitmap.Size.Width * 2 * 3 - 1
                _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 2 * 3), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 1024 To _outputBitmap.Size.Width * 2 * 3 + 1024 - 1
                _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 2 * 3), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 2048 To _outputBitmap.Size.Width * 2 * 3 + 2048 - 1
                _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 2 * 3), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 3072 To _outputBitmap.Size.Width * 2 * 3 + 3072 - 1
                _outputBuffer(_blockColumn + 1024 - (_outputBitmap.Size.Width * 2 * 3), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            bitIndex = 0
            ' Only plane 0 is written here: 4096 bytes.
            For _blockRow = 0 To 4096 - 1
                _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
            Next
        End If
        ' This is set only after the whole output has gone to _outputStream; an exception earlier
        ' leaves _isComplete as it was.
        _isComplete = True
    End Function
End Class
