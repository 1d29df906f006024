' Builds one output frame from the raw pixel bytes in _primaryData, and optionally _secondaryData,
' and appends it to _outputStream. It gathers eight sample bands in a fixed order of 4096 samples,
' each band from its own 8-row strip of three-byte pixels, then remaps each sample through
' _lookupTable. It then merges the bands bit by bit, so each output byte carries one bit from each
' of the eight bands, with band 1 in the lowest bit. With BackupCheck ticked it writes 11 bit
' planes of 4096 bytes; otherwise it writes one thresholded plane. The loops count with class
' fields, so _blockRow, _blockColumn, _blockRow2, ColumnOffset and _sampleIndex keep their last
' values afterwards.
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The results go out through _outputStream, _outputBuffer, _bitPlanes and _isComplete; no
    ''' Return statement runs, so the function's own value is Nothing. It expects _primaryData,
    ''' _lookupTable, _bitPlanes (at least 4096 by 12), _outputBuffer (at least 4096 by 11) and an
    ''' open _outputStream to be set up beforehand.
    ''' </summary>
    Public Function DecodeFrame() As Object
        ' The bitmap is used only for its Width and Height, which set the row stride and decide
        ' which bands are filled.
        _outputBitmap = _sourceBitmap
        ' Each band has 4097 slots, but only indexes 0..4095 are filled and remapped. Band k holds
        ' strip rows 8(k-1) to 8k-1; slots whose rows lie beyond the bitmap Height stay 0 until
        ' the remap below.
        Dim band1(4096) As Short
        Dim band2(4096) As Short
        Dim band3(4096) As Short
        Dim band4(4096) As Short
        Dim band5(4096) As Short
        Dim band6(4096) As Short
        Dim band7(4096) As Short
        Dim band8(4096) As Short

        ' _sampleIndex is the write position shared by all eight bands. It only rises, reaching
        ' 4096 after the loops: 2 block rows × 2 passes × 32 column groups × 4 row pairs × 4
        ' columns × 2 samples.
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0
        Dim bm As Integer
        ' Bytes per pixel row, at three bytes per pixel with no row padding; a Width of 64 gives
        ' 192.
        Dim cnt As Integer = _outputBitmap.Size.Width * 3
        Dim row1, row2, row3, row4, row5, row6, row7, row8 As Integer
        ' The passes run in the order (blockRow 0, j 0), (0, 1), (1, 0), (1, 1), and each fills
        ' 1024 consecutive samples, which is the quarter layout the repositioning loops below
        ' depend on.
        For _blockRow = 0 To 1
            For j As Integer = 0 To 1
                For _blockColumn = 0 To 127 Step 4
                    For _blockRow2 = 0 To 7 Step 2
                        ' Rows are counted down from the last row of each strip: blockRow 0 visits
                        ' strip rows 7, 5, 3, 1 and blockRow 1 visits 6, 4, 2, 0. For band 2,
                        ' blockRow 1 with blockRow2 4 gives row 15 - 5 = 10, that is byte offset
                        ' 10 * cnt.
                        row1 = (7 - (_blockRow + _blockRow2)) * cnt
                        row2 = (15 - (_blockRow + _blockRow2)) * cnt
                        row3 = (23 - (_blockRow + _blockRow2)) * cnt
                        row4 = (31 - (_blockRow + _blockRow2)) * cnt
                        row5 = (39 - (_blockRow + _blockRow2)) * cnt
                        row6 = (47 - (_blockRow + _blockRow2)) * cnt
                        row7 = (55 - (_blockRow + _blockRow2)) * cnt
                        row8 = (63 - (_blockRow + _blockRow2)) * cnt
                        For ColumnOffset = 0 To 3
                            ' Byte offset of the pixel within its row; the column runs 0..127
                            ' whatever the bitmap Width is.
                            bm = (_blockColumn + ColumnOffset) * 3
                            ' Pass j = 0 takes byte 2 then byte 0 of each pixel, and pass j = 1
                            ' takes byte 1 then byte 2, so each pass stores two samples per pixel
                            ' and row.
                            If (j = 0) Then
                                band1(_sampleIndex) = _primaryData(bm + row1 + 2)
                                If (_outputBitmap.Size.Height > 8) Then band2(_sampleIndex) = _primaryData(bm + row2 + 2)
                                If (_outputBitmap.Size.Height > 16) Then band3(_sampleIndex) = _primaryData(bm + row3 + 2)
                                If (_outputBitmap.Size.Height > 24) Then band4(_sampleIndex) = _primaryData(bm + row4 + 2)

                                ' With _useAlternateSource set, bands 5 to 8 come from rows 0..31
                                ' of _secondaryData instead of rows 32..63 of _primaryData, under
                                ' the same height limits as bands 1 to 4; band 5 is then read
                                ' without a height check.
                                If (Not _useAlternateSource) Then
                                    If (_outputBitmap.Size.Height > 32) Then band5(_sampleIndex) = _primaryData(bm + row5 + 2)
                                    If (_outputBitmap.Size.Height > 40) Then band6(_sampleIndex) = _primaryData(bm + row6 + 2)
                                    If (_outputBitmap.Size.Height > 48) Then band7(_sampleIndex) = _primaryData(bm + row7 + 2)
                                    If (_outputBitmap.Size.Height > 56) Then band8(_sampleIndex) = _primaryData(bm + row8 + 2)
                                Else
                                    band5(_sampleIndex) = _secondaryData(bm + row1 + 2)
                                    If (_outputBitmap.Size.Height > 8) Then band6(_sampleIndex) = _secondaryData(bm + row2 + 2)
                                    If (_outputBitmap.Size.Height > 16) Then band7(_sampleIndex) = _secondaryData(bm + row3 + 2)
                                    If (_outputBitmap.Size.Height > 24) Then band8(_sampleIndex) = _secondaryData(bm + row4 + 2)
                                End If
                                ' This advances once per sample, after all eight bands are written
                                ' at the same index, so sample n of every band comes from the same
                                ' byte position within its strip.
                                _sampleIndex += 1

                                band1(_sampleIndex) = _primaryData(bm + row1 + 0)
                                If (_outputBitmap.Size.Height > 8) Then band2(_sampleIndex) = _primaryData(bm + row2 + 0)
                                If (_outputBitmap.Size.Height > 16) Then band3(_sampleIndex) = _primaryData(bm + row3 + 0)
                                If (_outputBitmap.Size.Height > 24) Then band4(_sampleIndex) = _primaryData(bm + row4 + 0)

                                If (Not _useAlternateSource) Then
                                    If (_outputBitmap.Size.Height > 32) Then band5(_sampleIndex) = _primaryData(bm + row5 + 0)
                                    If (_outputBitmap.Size.Height > 40) Then band6(_sampleIndex) = _primaryData(bm + row6 + 0)
                                    If (_outputBitmap.Size.Height > 48) Then band7(_sampleIndex) = _primaryData(bm + row7 + 0)
                                    If (_outputBitmap.Size.Height > 56) Then band8(_sampleIndex) = _primaryData(bm + row8 + 0)
                                Else
                                    band5(_sampleIndex) = _secondaryData(bm + row1 + 0)
                                    If (_outputBitmap.Size.Height > 8) Then band6(_sampleIndex) = _secondaryData(bm + row2 + 0)
                                    If (_outputBitmap.Size.Height > 16) Then band7(_sampleIndex) = _secondaryData(bm + row3 + 0)
                                    If (_outputBitmap.Size.Height > 24) Then band8(_sampleIndex) = _secondaryData(bm + row4 + 0)
                                End If
                                _sampleIndex += 1
                            Else
                                ' Same pattern as the j = 0 branch, with byte 1 first and byte 2
                                ' second.
                                band1(_sampleIndex) = _primaryData(bm + row1 + 1)
                                If (_outputBitmap.Size.Height > 8) Then band2(_sampleIndex) = _primaryData(bm + row2 + 1)
                                If (_outputBitmap.Size.Height > 16) Then band3(_sampleIndex) = _primaryData(bm + row3 + 1)
                                If (_outputBitmap.Size.Height > 24) Then band4(_sampleIndex) = _primaryData(bm + row4 + 1)

                                If (Not _useAlternateSource) Then
                                    If (_outputBitmap.Size.Height > 32) Then band5(_sampleIndex) = _primaryData(bm + row5 + 1)
                                    If (_outputBitmap.Size.Height > 40) Then band6(_sampleIndex) = _primaryData(bm + row6 + 1)
                                    If (_outputBitmap.Size.Height > 48) Then band7(_sampleIndex) = _primaryData(bm + row7 + 1)
                                    If (_outputBitmap.Size.Height > 56) Then band8(_sampleIndex) = _primaryData(bm + row8 + 1)
                                Else
                                    band5(_sampleIndex) = _secondaryData(bm + row1 + 1)
                                    If (_outputBitmap.Size.Height > 8) Then band6(_sampleIndex) = _secondaryData(bm + row2 + 1)
                                    If (_outputBitmap.Size.Height > 16) Then band7(_sampleIndex) = _secondaryData(bm + row3 + 1)
                                    If (_outputBitmap.Size.Height > 24) Then band8(_sampleIndex) = _secondaryData(bm + row4 + 1)
                                End If
                                _sampleIndex += 1

                                band1(_sampleIndex) = _primaryData(bm + row1 + 2)
                                If (_outputBitmap.Size.Height > 8) Then band2(_sampleIndex) = _primaryData(bm + row2 + 2)
                                If (_outputBitmap.Size.Height > 16) Then band3(_sampleIndex) = _primaryData(bm + row3 + 2)
                                If (_outputBitmap.Size.Height > 24) Then band4(_sampleIndex) = _primaryData(bm + row4 + 2)

                                If (Not _useAlternateSource) Then
                                    If (_outputBitmap.Size.Height > 32) Then band5(_sampleIndex) = _primaryData(bm + row5 + 2)
                                    If (_outputBitmap.Size.Height > 40) Then band6(_sampleIndex) = _primaryData(bm + row6 + 2)
                                    If (_outputBitmap.Size.Height > 48) Then band7(_sampleIndex) = _primaryData(bm + row7 + 2)
                                    If (_outputBitmap.Size.Height > 56) Then band8(_sampleIndex) = _primaryData(bm + row8 + 2)
                                Else
                                    band5(_sampleIndex) = _secondaryData(bm + row1 + 2)
                                    If (_outputBitmap.Size.Height > 8) Then band6(_sampleIndex) = _secondaryData(bm + row2 + 2)
                                    If (_outputBitmap.Size.Height > 16) Then band7(_sampleIndex) = _secondaryData(bm + row3 + 2)
                                    If (_outputBitmap.Size.Height > 24) Then band8(_sampleIndex) = _secondaryData(bm + row4 + 2)
                                End If
                                _sampleIndex += 1
                            End If
                        Next
                    Next
                Next
            Next
        Next
        ' Each sample is replaced by the table entry at its own value, so the table must cover
        ' every value the sources can hold. Slot 4096 is left untouched.
        For _blockRow = 0 To 4095
            band1(_blockRow) = _lookupTable(band1(_blockRow))
            band2(_blockRow) = _lookupTable(band2(_blockRow))
            band3(_blockRow) = _lookupTable(band3(_blockRow))
            band4(_blockRow) = _lookupTable(band4(_blockRow))
            band5(_blockRow) = _lookupTable(band5(_blockRow))
            band6(_blockRow) = _lookupTable(band6(_blockRow))
            band7(_blockRow) = _lookupTable(band7(_blockRow))
            band8(_blockRow) = _lookupTable(band8(_blockRow))
        Next
        ' _bitPlanes accumulates with +=, so it must be zeroed for every frame; columns 0..11 are
        ' cleared, though only 0..10 are filled below.
        For ColumnOffset = 0 To 11
            For _blockRow2 = 0 To 4095
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next
        Next
        ' Clearing _outputBuffer is what leaves the unused head of each quarter at zero when it is
        ' written.
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
        Dim val As Integer = 0, y1 As Integer = 0

        ' Checked gives the full 11-plane output; unchecked gives a single plane from a fixed
        ' threshold.
        If (BackupCheck.Checked) Then
            For _blockRow2 = 0 To 4095
                ' val is 2^y1, so plane y1 tests bit y1 of the remapped sample; bits 11 and above
                ' never reach the output.
                For y1 = 0 To 10
                    val = 0
                    If (y1 = 0) Then val = 1
                    If (y1 = 1) Then val = 2
                    If (y1 = 2) Then val = 4
                    If (y1 = 3) Then val = 8
                    If (y1 = 4) Then val = 16
                    If (y1 = 5) Then val = 32
                    If (y1 = 6) Then val = 64
                    If (y1 = 7) Then val = 128
                    If (y1 = 8) Then val = 256
                    If (y1 = 9) Then val = 512
                    If (y1 = 10) Then val = 1024
                    ' Band k sets bit k-1 of the plane byte, so the sum stays within 0..255.
                    ' Example: at one index, band 1 = 5 and band 3 = 4 give plane 0 = 1, plane 1 =
                    ' 0 and plane 2 = 1 + 4 = 5.
                    If (band1(_blockRow2) And val) Then _bitPlanes(_blockRow2, y1) += 1
                    If (band2(_blockRow2) And val) Then _bitPlanes(_blockRow2, y1) += 2
                    If (band3(_blockRow2) And val) Then _bitPlanes(_blockRow2, y1) += 4
                    If (band4(_blockRow2) And val) Then _bitPlanes(_blockRow2, y1) += 8
                    If (band5(_blockRow2) And val) Then _bitPlanes(_blockRow2, y1) += 16
                    If (band6(_blockRow2) And val) Then _bitPlanes(_blockRow2, y1) += 32
                    If (band7(_blockRow2) And val) Then _bitPlanes(_blockRow2, y1) += 64
                    If (band8(_blockRow2) And val) Then _bitPlanes(_blockRow2, y1) += 128
                Next
            Next
            ' Each 1024-byte quarter holds one (block row, j) pass. Its first W*8 bytes are the
            ' samples of image columns 0..W-1, where W is the bitmap width, at 8 bytes per column.
            ' Those bytes move to the end of the quarter. For W = 64, bitPlanes 0..511 land at
            ' 512..1023 and 1024..1535 land at 1536..2047. W must be at most 128 or the target
            ' index goes negative. The leading 1024 - W*8 bytes of each quarter stay zero, as
            ' the buffer is cleared first.
            For y1 = 0 To 10
                For _blockColumn = 0 To _outputBitmap.Size.Width * 4 * 2 - 1
                    _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4 * 2), y1) = _bitPlanes(_blockColumn, y1)
                Next
                ' The second quarter, samples 1024..2047, holds the (blockRow 0, j 1) pass.
                For _blockColumn = 1024 To _outputBitmap.Size.Width * 4 * 2 + 1024 - 1
                    _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4 * 2), y1) = _bitPlanes(_blockColumn, y1)
                Next
                ' The third quarter holds the (blockRow 1, j 0) pass.
                For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 * 2 + 2048 - 1
                    _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4 * 2), y1) = _bitPlanes(_blockColumn, y1)
                Next
                ' The fourth quarter holds the (blockRow 1, j 1) pass.
                For _blockColumn = 3072 To _outputBitmap.Size.Width * 4 * 2 + 3072 - 1
                    _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4 * 2), y1) = _bitPlanes(_blockColumn, y1)
                Next
            Next
            ' The planes are written one after another, plane 0 first, each as 4096 bytes in
            ' buffer order, so a frame adds 11 × 4096 = 45056 bytes to the stream.
            For y1 = 0 To 10
                For _blockRow = 0 To 4095
                    _outputStream.WriteByte(_outputBuffer(_blockRow, y1))
                Next
            Next
        Else
            ' A band's bit is set when its remapped sample is above 50; for example, bands 1 and 2
            ' above 50 with the rest at or below give 3.
            For _blockRow2 = 0 To 4095
                If (band1(_blockRow2) > 50) Then _bitPlanes(_blockRow2, 0) += 1
                If (band2(_blockRow2) > 50) Then _bitPlanes(_blockRow2, 0) += 2
                If (band3(_blockRow2) > 50) Then _bitPlanes(_blockRow2, 0) += 4
                If (band4(_blockRow2) > 50) Then _bitPlanes(_blockRow2, 0) += 8
                If (band5(_blockRow2) > 50) Then _bitPlanes(_blockRow2, 0) += 16
                If (band6(_blockRow2) > 50) Then _bitPlanes(_blockRow2, 0) += 32
                If (band7(_blockRow2) > 50) Then _bitPlanes(_blockRow2, 0) += 64
                If (band8(_blockRow2) > 50) Then _bitPlanes(_blockRow2, 0) += 128
            Next
            y1 = 0
            ' This is the same quarter repositioning as above, applied to plane 0 only.
            For _blockColumn = 0 To _outputBitmap.Size.Width * 4 * 2 - 1
                _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4 * 2), y1) = _bitPlanes(_blockColumn, y1)
            Next
            For _blockColumn = 1024 To _outputBitmap.Size.Width * 4 * 2 + 1024 - 1
                _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4 * 2), y1) = _bitPlanes(_blockColumn, y1)
            Next
            For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 * 2 + 2048 - 1
                _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4 * 2), y1) = _bitPlanes(_blockColumn, y1)
            Next
            For _blockColumn = 3072 To _outputBitmap.Size.Width * 4 * 2 + 3072 - 1
                _outputBuffer(_blockColumn + (1024 - _outputBitmap.Size.Width * 4 * 2), y1) = _bitPlanes(_blockColumn, y1)
            Next
            y1 = 0
            ' Only plane 0 is written, so this mode adds 4096 bytes per frame.
            For _blockRow = 0 To 4095
                _outputStream.WriteByte(_outputBuffer(_blockRow, y1))
            Next
        End If
        ' This is set only after all bytes are written; if any earlier step throws, it keeps its
        ' previous value.
        _isComplete = True
    End Function
End Class
