' Samples two bytes of each 3-byte pixel from up to 64 rows of a pixel buffer into eight bands,
' maps every sample through _lookupTable, and packs the eight bands into bytes that are written to
' _outputStream. EncodeToStream does this in a fixed order: it gathers samples into four
' 1024-sample regions, maps them, packs them by bit, moves each region to the end of its slot
' range in _outputBuffer, then writes. With BackupCheck ticked it writes 11 bit planes of 4096
' bytes; otherwise it writes one 4096-byte plane built by thresholding. The loop counters
' ColumnOffset, _blockRow, _blockRow2, _blockColumn and _sampleIndex are class fields, so after
' the call they hold whatever the last loop left, and _isComplete is set at the very end.
Imports System.Drawing.Imaging
Imports System.IO

Partial Public Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The function has no Return statement, so it yields Nothing; the results are the bytes
    ''' written to _outputStream and the _isComplete flag.
    ''' </summary>
    Public Function EncodeToStream()
        ' Width and height are read from _outputBitmap throughout, so the size of _sourceBitmap
        ' must match the row layout of _primaryData and _secondaryData.
        _outputBitmap = _sourceBitmap
        Dim bitMask, bitIndex As Integer
        ' Each band holds one group of 8 rows. The loops fill at most 4096 samples (2 x 2 x 32 x 4
        ' x 4 x 2), so index 4096 is never written or mapped.
        Dim band0(4096) As Short
        Dim band1(4096) As Short
        Dim band2(4096) As Short
        Dim band3(4096) As Short
        Dim band4(4096) As Short
        Dim band5(4096) As Short
        Dim band6(4096) As Short
        Dim band7(4096) As Short
        ' These counters are class fields rather than locals, so they are reset here before the
        ' loops reuse them.
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0
        Dim pixelOffset As Integer
        ' _primaryData and _secondaryData are indexed as 3-byte pixels in rows of exactly Width*3
        ' bytes. The sampled blocks of 4 columns start below the image width and end by column
        ' 127.
        Dim rowStride = _outputBitmap.Size.Width * 3
        ' _blockRow picks the row parity within each band (0 gives row steps 0, 2, 4, 6 and 1
        ' gives 1, 3, 5, 7), and pass picks which pair of pixel bytes is taken; together they
        ' choose one of four sample regions.
        For _blockRow = 0 To 1
            For pass = 0 To 1
                ' Region starts: (_blockRow 0, pass 0) gives 0, (0, 1) gives 1024, (1, 0) gives
                ' 2048 and (1, 1) gives 3072. Each 4-column block adds 32 samples (4 rows x 4
                ' columns x 2 bytes), so a 128-wide image fills a region completely and a 64-wide
                ' image fills only its first 512 slots.
                _sampleIndex = (_blockRow * 2 + pass) * 1024
                ' Capping the width at 128 keeps each region within its 1024 slots.
                For _blockColumn = 0 To Math.Min(_outputBitmap.Size.Width, 128) - 1 Step 4
                    For _blockRow2 = 0 To 7 Step 2
                        ' Band k reads row 8k + 7 - (_blockRow + _blockRow2), so each band covers
                        ' rows 8k to 8k+7 starting from its highest row. For example, _blockRow 1
                        ' with _blockRow2 2 gives row 4 for band 0 and row 12 for band 1.
                        Dim rowOffset0 = (7 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset1 = (15 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset2 = (23 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset3 = (31 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset4 = (39 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset5 = (47 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset6 = (55 - (_blockRow + _blockRow2)) * rowStride
                        Dim rowOffset7 = (63 - (_blockRow + _blockRow2)) * rowStride
                        ColumnOffset = 0
                        Do While ColumnOffset <= 3
                            pixelOffset = ((_blockColumn + ColumnOffset) * 3)
                            ' Pass 0 stores byte 0 then byte 2 of each pixel, and pass 1 stores
                            ' byte 2 then byte 1. Byte 2 is therefore sampled in both passes, and
                            ' each pixel yields two consecutive samples per band.
                            If pass = 0 Then
                                band0(_sampleIndex) = _primaryData(pixelOffset + rowOffset0 + 0)

                                ' Band 0 is always read, but band k is read only when the height
                                ' exceeds 8k. Skipped bands keep their zero initial value, so for
                                ' a 20-row image with _useAlternateSource False, bands 3 to 7 stay
                                ' 0 before mapping.
                                If _outputBitmap.Size.Height > 8 Then band1(_sampleIndex) = _primaryData(pixelOffset + rowOffset1 + 0)
                                If _outputBitmap.Size.Height > 16 Then band2(_sampleIndex) = _primaryData(pixelOffset + rowOffset2 + 0)
                                If _outputBitmap.Size.Height > 24 Then band3(_sampleIndex) = _primaryData(pixelOffset + rowOffset3 + 0)
                                ' With _useAlternateSource set, bands 4 to 7 take rows 0 to 31 of
                                ' _secondaryData, using the same row offsets as bands 0 to 3,
                                ' instead of rows 32 to 63 of _primaryData. Their height checks
                                ' follow the offsets of bands 0 to 3.
                                If _useAlternateSource = False Then
                                    If _outputBitmap.Size.Height > 32 Then band4(_sampleIndex) = _primaryData(pixelOffset + rowOffset4 + 0)
                                    If _outputBitmap.Size.Height > 40 Then band5(_sampleIndex) = _primaryData(pixelOffset + rowOffset5 + 0)
                                    If _outputBitmap.Size.Height > 48 Then band6(_sampleIndex) = _primaryData(pixelOffset + rowOffset6 + 0)
                                    If _outputBitmap.Size.Height > 56 Then band7(_sampleIndex) = _primaryData(pixelOffset + rowOffset7 + 0)
                                Else
                                    band4(_sampleIndex) = _secondaryData(pixelOffset + rowOffset0 + 0)
                                    If _outputBitmap.Size.Height > 8 Then band5(_sampleIndex) = _secondaryData(pixelOffset + rowOffset1 + 0)
                                    If _outputBitmap.Size.Height > 16 Then band6(_sampleIndex) = _secondaryData(pixelOffset + rowOffset2 + 0)
                                    If _outputBitmap.Size.Height > 24 Then band7(_sampleIndex) = _secondaryData(pixelOffset + rowOffset3 + 0)
                                End If
                                ' The index advances between the two bytes, so each pixel's two
                                ' samples sit next to each other in every band.
                                _sampleIndex += 1

                                band0(_sampleIndex) = _primaryData(pixelOffset + rowOffset0 + 2)
                                If _outputBitmap.Size.Height > 8 Then band1(_sampleIndex) = _primaryData(pixelOffset + rowOffset1 + 2)
                                If _outputBitmap.Size.Height > 16 Then band2(_sampleIndex) = _primaryData(pixelOffset + rowOffset2 + 2)
                                If _outputBitmap.Size.Height > 24 Then band3(_sampleIndex) = _primaryData(pixelOffset + rowOffset3 + 2)
                                If _useAlternateSource = False Then
                                    If _outputBitmap.Size.Height > 32 Then band4(_sampleIndex) = _primaryData(pixelOffset + rowOffset4 + 2)
                                    If _outputBitmap.Size.Height > 40 Then band5(_sampleIndex) = _primaryData(pixelOffset + rowOffset5 + 2)
                                    If _outputBitmap.Size.Height > 48 Then band6(_sampleIndex) = _primaryData(pixelOffset + rowOffset6 + 2)
                                    If _outputBitmap.Size.Height > 56 Then band7(_sampleIndex) = _primaryData(pixelOffset + rowOffset7 + 2)
                                Else
                                    band4(_sampleIndex) = _secondaryData(pixelOffset + rowOffset0 + 2)
                                    If _outputBitmap.Size.Height > 8 Then band5(_sampleIndex) = _secondaryData(pixelOffset + rowOffset1 + 2)
                                    If _outputBitmap.Size.Height > 16 Then band6(_sampleIndex) = _secondaryData(pixelOffset + rowOffset2 + 2)
                                    If _outputBitmap.Size.Height > 24 Then band7(_sampleIndex) = _secondaryData(pixelOffset + rowOffset3 + 2)
                                End If
                                _sampleIndex += 1
                            Else
                                band0(_sampleIndex) = _primaryData(pixelOffset + rowOffset0 + 2)
                                If _outputBitmap.Size.Height > 8 Then band1(_sampleIndex) = _primaryData(pixelOffset + rowOffset1 + 2)
                                If _outputBitmap.Size.Height > 16 Then band2(_sampleIndex) = _primaryData(pixelOffset + rowOffset2 + 2)
                                If _outputBitmap.Size.Height > 24 Then band3(_sampleIndex) = _primaryData(pixelOffset + rowOffset3 + 2)
                                If _useAlternateSource = False Then
                                    If _outputBitmap.Size.Height > 32 Then band4(_sampleIndex) = _primaryData(pixelOffset + rowOffset4 + 2)
                                    If _outputBitmap.Size.Height > 40 Then band5(_sampleIndex) = _primaryData(pixelOffset + rowOffset5 + 2)
                                    If _outputBitmap.Size.Height > 48 Then band6(_sampleIndex) = _primaryData(pixelOffset + rowOffset6 + 2)
                                    If _outputBitmap.Size.Height > 56 Then band7(_sampleIndex) = _primaryData(pixelOffset + rowOffset7 + 2)
                                Else
                                    band4(_sampleIndex) = _secondaryData(pixelOffset + rowOffset0 + 2)
                                    If _outputBitmap.Size.Height > 8 Then band5(_sampleIndex) = _secondaryData(pixelOffset + rowOffset1 + 2)
                                    If _outputBitmap.Size.Height > 16 Then band6(_sampleIndex) = _secondaryData(pixelOffset + rowOffset2 + 2)
                                    If _outputBitmap.Size.Height > 24 Then band7(_sampleIndex) = _secondaryData(pixelOffset + rowOffset3 + 2)
                                End If
                                _sampleIndex += 1

                                ' Byte 1 of a pixel is sampled only in this pass.
                                band0(_sampleIndex) = _primaryData(pixelOffset + rowOffset0 + 1)
                                If _outputBitmap.Size.Height > 8 Then band1(_sampleIndex) = _primaryData(pixelOffset + rowOffset1 + 1)
                                If _outputBitmap.Size.Height > 16 Then band2(_sampleIndex) = _primaryData(pixelOffset + rowOffset2 + 1)
                                If _outputBitmap.Size.Height > 24 Then band3(_sampleIndex) = _primaryData(pixelOffset + rowOffset3 + 1)
                                If _useAlternateSource = False Then
                                    If _outputBitmap.Size.Height > 32 Then band4(_sampleIndex) = _primaryData(pixelOffset + rowOffset4 + 1)
                                    If _outputBitmap.Size.Height > 40 Then band5(_sampleIndex) = _primaryData(pixelOffset + rowOffset5 + 1)
                                    If _outputBitmap.Size.Height > 48 Then band6(_sampleIndex) = _primaryData(pixelOffset + rowOffset6 + 1)
                                    If _outputBitmap.Size.Height > 56 Then band7(_sampleIndex) = _primaryData(pixelOffset + rowOffset7 + 1)
                                Else
                                    band4(_sampleIndex) = _secondaryData(pixelOffset + rowOffset0 + 1)
                                    If _outputBitmap.Size.Height > 8 Then band5(_sampleIndex) = _secondaryData(pixelOffset + rowOffset1 + 1)
                                    If _outputBitmap.Size.Height > 16 Then band6(_sampleIndex) = _secondaryData(pixelOffset + rowOffset2 + 1)
                                    If _outputBitmap.Size.Height > 24 Then band7(_sampleIndex) = _secondaryData(pixelOffset + rowOffset3 + 1)
                                End If
                                _sampleIndex += 1
                            End If

                            ColumnOffset = ColumnOffset + 1
                        Loop
                    Next
                Next
            Next
        Next
        ' The mapping covers all 4096 slots, including slots that were never filled. Zeros left by
        ' a short or narrow image therefore become _lookupTable(0), and the table must accept
        ' every sample value as an index.
        _blockRow = 0
        Do While _blockRow <= 4095
            band0(_blockRow) = _lookupTable(band0(_blockRow))
            band1(_blockRow) = _lookupTable(band1(_blockRow))
            band2(_blockRow) = _lookupTable(band2(_blockRow))
            band3(_blockRow) = _lookupTable(band3(_blockRow))
            band4(_blockRow) = _lookupTable(band4(_blockRow))
            band5(_blockRow) = _lookupTable(band5(_blockRow))
            band6(_blockRow) = _lookupTable(band6(_blockRow))
            band7(_blockRow) = _lookupTable(band7(_blockRow))
            _blockRow = _blockRow + 1
        Loop
        ' The packing below adds into these cells, so clearing columns 0 to 11 for all 4096
        ' samples stops values from an earlier call from accumulating.
        ColumnOffset = 0
        Do While ColumnOffset <= 11
            _blockRow2 = 0
            Do While _blockRow2 <= 4095
                _bitPlanes(_blockRow2, ColumnOffset) = 0
                _blockRow2 = _blockRow2 + 1
            Loop
            ColumnOffset = ColumnOffset + 1
        Loop
        ' The copies below leave the leading slots of each region untouched. Clearing here makes
        ' those slots zero in the written output.
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
        bitMask = 0
        bitIndex = 0
        ' Ticked selects bit-plane output of 11 planes; unticked selects a single thresholded
        ' plane.
        If BackupCheck.Checked = True Then
            _blockRow2 = 0
            Do While _blockRow2 <= 4095
                bitIndex = 0
                ' For bits 0 to 10 of the mapped values, bitMask is 2 to the power bitIndex. Cell
                ' (sample, bitIndex) of _bitPlanes gets bit k set when band k has that bit set.
                ' Bits above 10 of the mapped values are never examined.
                Do While bitIndex <= 10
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
                    ' Example: if band0 is 5 and band2 is 1 at one sample, bitIndex 0 gives 1 + 4
                    ' = 5, bitIndex 1 gives 0 and bitIndex 2 gives 1. Band k only ever adds 2^k,
                    ' so each cell stays within 0 to 255.
                    If (band0(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, bitIndex) += 1
                    End If
                    If (band1(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, bitIndex) += 2
                    End If
                    If (band2(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, bitIndex) += 4
                    End If
                    If (band3(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, bitIndex) += 8
                    End If
                    If (band4(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, bitIndex) += 16
                    End If
                    If (band5(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, bitIndex) += 32
                    End If
                    If (band6(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, bitIndex) += 64
                    End If
                    If (band7(_blockRow2) And bitMask) <> 0 Then
                        _bitPlanes(_blockRow2, bitIndex) += 128
                    End If
                    bitIndex += 1
                Loop
                _blockRow2 = _blockRow2 + 1
            Loop
            ' Each region's 8 x Width filled samples are shifted to the end of its 1024-slot
            ' range. With Width 64, region 0's samples 0 to 511 land at 512 to 1023, and region
            ' 1's samples 1024 to 1535 land at 1536 to 2047.
            bitIndex = 0
            Do While bitIndex <= 10
                For _blockColumn = 0 To ((_outputBitmap.Size.Width * 4) * 2) - 1
                    _outputBuffer(_blockColumn + (1024 - ((_outputBitmap.Size.Width * 4) * 2)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
                For _blockColumn = 1024 To ((_outputBitmap.Size.Width * 4) * 2) + 1024 - 1
                    _outputBuffer(_blockColumn + (1024 - ((_outputBitmap.Size.Width * 4) * 2)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
                For _blockColumn = 2048 To ((_outputBitmap.Size.Width * 4) * 2) + 2048 - 1
                    _outputBuffer(_blockColumn + (1024 - ((_outputBitmap.Size.Width * 4) * 2)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
                For _blockColumn = 3072 To ((_outputBitmap.Size.Width * 4) * 2) + 3072 - 1
                    _outputBuffer(_blockColumn + (1024 - ((_outputBitmap.Size.Width * 4) * 2)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
                Next
                bitIndex += 1
            Loop

            ' Planes are written one after another in order of bitIndex 0 up to 10, each 4096
            ' bytes, for 45056 bytes in all.
            bitIndex = 0
            Do While bitIndex <= 10
                _blockRow = 0
                Do While _blockRow <= 4095
                    _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
                    _blockRow = _blockRow + 1
                Loop
                bitIndex += 1
            Loop
        Else
            ' This mode uses only column 0. Bit k of a sample's byte is set when band k's mapped
            ' value exceeds 50, so the eight bands become one 8-bit mask per sample.
            _blockRow2 = 0
            Do While _blockRow2 <= 4095
                If band0(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) += 1
                End If
                If band1(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) += 2
                End If
                If band2(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) += 4
                End If
                If band3(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) += 8
                End If
                If band4(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) += 16
                End If
                If band5(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) += 32
                End If
                If band6(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) += 64
                End If
                If band7(_blockRow2) > 50 Then
                    _bitPlanes(_blockRow2, 0) += 128
                End If
                _blockRow2 = _blockRow2 + 1
            Loop
            ' This applies the same shift to the end of each 1024-slot region as the bit-plane
            ' branch, for the single plane 0.
            bitIndex = 0
            For _blockColumn = 0 To ((_outputBitmap.Size.Width * 4) * 2) - 1
                _outputBuffer(_blockColumn + (1024 - ((_outputBitmap.Size.Width * 4) * 2)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 1024 To ((_outputBitmap.Size.Width * 4) * 2) + 1024 - 1
                _outputBuffer(_blockColumn + (1024 - ((_outputBitmap.Size.Width * 4) * 2)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 2048 To ((_outputBitmap.Size.Width * 4) * 2) + 2048 - 1
                _outputBuffer(_blockColumn + (1024 - ((_outputBitmap.Size.Width * 4) * 2)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 3072 To ((_outputBitmap.Size.Width * 4) * 2) + 3072 - 1
                _outputBuffer(_blockColumn + (1024 - ((_outputBitmap.Size.Width * 4) * 2)), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next

            ' Only plane 0 is written, 4096 bytes in total.
            bitIndex = 0
            _blockRow = 0
            Do While _blockRow <= 4095
                _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
                _blockRow = _blockRow + 1
            Loop
        End If
        ' This is set only after the last write. If any earlier step throws, the flag keeps its
        ' previous value.
        _isComplete = True
    End Function
End Class
