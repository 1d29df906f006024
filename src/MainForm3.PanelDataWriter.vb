' Converts the form's source bitmap into a packed byte stream in which bit k of each byte comes
' from one pixel in the k-th 16-row band of the image. ExportPanelData samples up to 128 rows into
' eight 4096-entry arrays and maps every value through _lookupTable. When BackupCheck is checked
' it packs them into 11 bit planes; otherwise it packs them into a single plane by threshold. Each
' plane is four 1024-byte quarters and is written to _outputStream. _sourceBitmap, _lookupTable,
' _bitPlanes, _outputBuffer and _outputStream are shared form fields that must be ready before the
' call, and _isComplete is set once writing ends.
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared without a return type, so it returns Object. It always returns Nothing, and its
    ''' real output is the bytes written to _outputStream.
    ''' </summary>
    Public Function ExportPanelData()

        ' Reads go through _outputBitmap, which here refers to the same bitmap as _sourceBitmap.
        _outputBitmap = _sourceBitmap

        ' One array per 16-row band, holding 4096 samples each. Arrays declared as (4096) have
        ' 4097 slots, and only 0 to 4095 are used. Entries whose pixel is outside the image stay
        ' 0.
        Dim shadow1(4096), shadow2(4096), shadowh3(4096), shadowh4(4096), shadowl3(4096), shadowl4(4096), shadowl1(4096), shadowh5(4096) As Short

        ' The For loops below set ColumnOffset and _blockRow themselves, so only the _sampleIndex
        ' reset affects the result.
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0
        _sampleIndex = 0

        ' The four nested loops run 4 × 32 × 4 × 8 = 4096 times. The sample index works out to
        ' _blockRow*1024 + (_blockColumn/8)*32 + (_blockRow2/4)*8 + ColumnOffset. For pixel x=10,
        ' y=5 in the first band: 15-5=10 gives _blockRow2=8 and _blockRow=2, so the index is
        ' 2048+32+16+2=2098.
        For _blockRow = 0 To 3
            For _blockColumn = 0 To 255 Step 8
                For _blockRow2 = 0 To 15 Step 4
                    For ColumnOffset = 0 To 7
                        ' Columns past the image width are skipped, but _sampleIndex still
                        ' advances, so the index layout does not depend on the width.
                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            ' The row is counted upward from the band's last row:
                            ' _blockRow+_blockRow2 runs 0..15, so y runs 15..0. The first band is
                            ' read without a height check, so the image must be at least 16 rows
                            ' tall.
                            CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 15 - (_blockRow + _blockRow2))


                            shadow1(_sampleIndex) = CurrentPixel.R


                            ' Each lower band is read only if its row exists. A 40-row image fills
                            ' the first two bands fully, and the third band only for rows 32..39.
                            If _outputBitmap.Size.Height > 31 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 31 - (_blockRow + _blockRow2))


                                shadow2(_sampleIndex) = CurrentPixel.R


                            End If
                            If _outputBitmap.Size.Height > 47 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 47 - (_blockRow + _blockRow2))

                                ' In color mode the third to eighth bands store R+G+B, up to 765,
                                ' and the first two bands always store only R. The arrays start at
                                ' zero, so the += steps build the sum in one pass.
                                If PanelIsColor(panel) Then

                                    shadowh3(_sampleIndex) = shadowh3(_sampleIndex) + CurrentPixel.R
                                    shadowh3(_sampleIndex) = shadowh3(_sampleIndex) + CurrentPixel.G
                                    shadowh3(_sampleIndex) = shadowh3(_sampleIndex) + CurrentPixel.B

                                Else
                                    shadowh3(_sampleIndex) = CurrentPixel.R
                                End If

                            End If


                            If _outputBitmap.Size.Height > 63 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 63 - (_blockRow + _blockRow2))


                                If PanelIsColor(panel) Then

                                    shadowh4(_sampleIndex) = shadowh4(_sampleIndex) + CurrentPixel.R
                                    shadowh4(_sampleIndex) = shadowh4(_sampleIndex) + CurrentPixel.G
                                    shadowh4(_sampleIndex) = shadowh4(_sampleIndex) + CurrentPixel.B

                                Else
                                    shadowh4(_sampleIndex) = CurrentPixel.R
                                End If
                            End If

                            If _outputBitmap.Size.Height > 79 - (_blockRow + _blockRow2) Then

                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 79 - (_blockRow + _blockRow2))

                                If PanelIsColor(panel) Then

                                    shadowl3(_sampleIndex) = shadowl3(_sampleIndex) + CurrentPixel.R
                                    shadowl3(_sampleIndex) = shadowl3(_sampleIndex) + CurrentPixel.G
                                    shadowl3(_sampleIndex) = shadowl3(_sampleIndex) + CurrentPixel.B

                                Else
                                    shadowl3(_sampleIndex) = CurrentPixel.R
                                End If
                            End If
                            If _outputBitmap.Size.Height > 95 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 95 - (_blockRow + _blockRow2))
                                If PanelIsColor(panel) Then

                                    shadowl4(_sampleIndex) = shadowl4(_sampleIndex) + CurrentPixel.R
                                    shadowl4(_sampleIndex) = shadowl4(_sampleIndex) + CurrentPixel.G
                                    shadowl4(_sampleIndex) = shadowl4(_sampleIndex) + CurrentPixel.B

                                Else
                                    shadowl4(_sampleIndex) = CurrentPixel.R
                                End If
                            End If

                            If _outputBitmap.Size.Height > 111 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 111 - (_blockRow + _blockRow2))
                                If PanelIsColor(panel) Then

                                    shadowh5(_sampleIndex) = shadowh5(_sampleIndex) + CurrentPixel.R
                                    shadowh5(_sampleIndex) = shadowh5(_sampleIndex) + CurrentPixel.G
                                    shadowh5(_sampleIndex) = shadowh5(_sampleIndex) + CurrentPixel.B

                                Else
                                    shadowh5(_sampleIndex) = CurrentPixel.R
                                End If
                            End If


                            If _outputBitmap.Size.Height > 127 - (_blockRow + _blockRow2) Then
                                CurrentPixel = _outputBitmap.GetPixel(_blockColumn + ColumnOffset, 127 - (_blockRow + _blockRow2))

                                If PanelIsColor(panel) Then

                                    shadowl1(_sampleIndex) = shadowl1(_sampleIndex) + CurrentPixel.R
                                    shadowl1(_sampleIndex) = shadowl1(_sampleIndex) + CurrentPixel.G
                                    shadowl1(_sampleIndex) = shadowl1(_sampleIndex) + CurrentPixel.B

                                Else
                                    shadowl1(_sampleIndex) = CurrentPixel.R
                                End If
                            End If

                        End If
                        ' The index is stepped outside the width test, so a skipped pixel still
                        ' takes its slot.
                        _sampleIndex = _sampleIndex + 1
                    Next
                Next
            Next
        Next

        ' Every sample, including the zero left for a missing pixel, is replaced by _lookupTable
        ' at that value. Values must therefore be valid indexes of the table.
        For _blockRow = 0 To 4095

            shadow1(_blockRow) = _lookupTable(shadow1(_blockRow))
            shadow2(_blockRow) = _lookupTable(shadow2(_blockRow))
            shadowh3(_blockRow) = _lookupTable(shadowh3(_blockRow))
            shadowh4(_blockRow) = _lookupTable(shadowh4(_blockRow))
            shadowl3(_blockRow) = _lookupTable(shadowl3(_blockRow))
            shadowl4(_blockRow) = _lookupTable(shadowl4(_blockRow))
            shadowh5(_blockRow) = _lookupTable(shadowh5(_blockRow))
            shadowl1(_blockRow) = _lookupTable(shadowl1(_blockRow))
        Next

        ' Clears all 12 plane columns. This matters because the packing below adds into _bitPlanes
        ' with +=.
        For ColumnOffset = 0 To 11
            For _blockRow2 = 0 To 4095
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next
        Next

        Dim bitMask As Integer = 0
        Dim bitIndex As Integer = 0
        ' Caps the copied width at 256, the most one 1024-byte quarter can hold at 4 bytes per
        ' column.
        Dim copyWidth As Integer = Math.Min(_outputBitmap.Size.Width, 256)
        ' Zeroing the buffer leaves the unfilled front of each quarter as zero bytes.
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)
        ' Checked gives 11 bit planes of 4096 bytes each (45056 bytes in all). Unchecked gives one
        ' thresholded plane of 4096 bytes.
        If BackupCheck.Checked Then


            For _blockRow2 = 0 To 4095
                For bitIndex = 0 To 10
                    ' The mask is 2 to the power bitIndex, so bitIndex 3 gives 8.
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
                    ' Bit k of plane byte bitIndex is set when band k (rows 16k..16k+15) has that
                    ' bit. For example, with bitIndex 3, shadow1=9 and shadowh3=8 both have bit 8,
                    ' so the byte gets 1+4=5.
                    If (shadow1(_blockRow2)) And bitMask Then _bitPlanes(_blockRow2, bitIndex) += 1
                    If (shadow2(_blockRow2)) And bitMask Then _bitPlanes(_blockRow2, bitIndex) += 2
                    If (shadowh3(_blockRow2)) And bitMask Then _bitPlanes(_blockRow2, bitIndex) += 4
                    If (shadowh4(_blockRow2)) And bitMask Then _bitPlanes(_blockRow2, bitIndex) += 8
                    If (shadowl3(_blockRow2)) And bitMask Then _bitPlanes(_blockRow2, bitIndex) += 16
                    If (shadowl4(_blockRow2)) And bitMask Then _bitPlanes(_blockRow2, bitIndex) += 32
                    If (shadowh5(_blockRow2)) And bitMask Then _bitPlanes(_blockRow2, bitIndex) += 64
                    If (shadowl1(_blockRow2)) And bitMask Then _bitPlanes(_blockRow2, bitIndex) += 128

                Next
            Next

            ' Each plane's four quarters are copied with the same right alignment, so every
            ' quarter ends at its last byte.
            For bitIndex = 0 To 10
                For _blockColumn = 0 To copyWidth * 4 - 1
                    ' Each 1024-byte quarter holds one _blockRow pass. A W-pixel-wide image
                    ' fills only W*4 bytes of it (W/8 blocks of 32 bytes), so the data is
                    ' shifted to end at the quarter's last byte. With W = 64 the offset is
                    ' 768, and bytes 0..255 land at 768..1023. A width above 256 is taken as
                    ' 256.
                    _outputBuffer(_blockColumn + (1024 - copyWidth * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)



                Next
                ' This is the same shift for the second quarter. With W=64, source 1024..1279
                ' lands at 1792..2047.
                For _blockColumn = 1024 To copyWidth * 4 + 1024 - 1
                    _outputBuffer(_blockColumn + (1024 - copyWidth * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)

                Next
                For _blockColumn = 2048 To copyWidth * 4 + 2048 - 1
                    _outputBuffer(_blockColumn + (1024 - copyWidth * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)

                Next
                For _blockColumn = 3072 To copyWidth * 4 + 3072 - 1
                    _outputBuffer(_blockColumn + (1024 - copyWidth * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)

                Next
            Next
            ' The output is plane-major: all 4096 bytes of bit 0, then bit 1, and so on to bit 10.
            For bitIndex = 0 To 10
                For _blockRow = 0 To 4095
                    _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))

                Next
            Next
        Else

            ' Here each band adds its bit only when its mapped sample is above 50, so a sample of
            ' exactly 50 counts as off. Only plane column 0 is used.
            For _blockRow2 = 0 To 4095


                If (shadow1(_blockRow2)) > 50 Then _bitPlanes(_blockRow2, 0) += 1
                If (shadow2(_blockRow2)) > 50 Then _bitPlanes(_blockRow2, 0) += 2
                If (shadowh3(_blockRow2)) > 50 Then _bitPlanes(_blockRow2, 0) += 4
                If (shadowh4(_blockRow2)) > 50 Then _bitPlanes(_blockRow2, 0) += 8
                If (shadowl3(_blockRow2)) > 50 Then _bitPlanes(_blockRow2, 0) += 16
                If (shadowl4(_blockRow2)) > 50 Then _bitPlanes(_blockRow2, 0) += 32
                If (shadowh5(_blockRow2)) > 50 Then _bitPlanes(_blockRow2, 0) += 64
                If (shadowl1(_blockRow2)) > 50 Then _bitPlanes(_blockRow2, 0) += 128
            Next

            bitIndex = 0
            ' These four copies use the same quarter alignment as the bit-plane case.
            For _blockColumn = 0 To copyWidth * 4 - 1
                _outputBuffer(_blockColumn + (1024 - copyWidth * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 1024 To copyWidth * 4 + 1024 - 1
                _outputBuffer(_blockColumn + (1024 - copyWidth * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 2048 To copyWidth * 4 + 2048 - 1
                _outputBuffer(_blockColumn + (1024 - copyWidth * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next
            For _blockColumn = 3072 To copyWidth * 4 + 3072 - 1
                _outputBuffer(_blockColumn + (1024 - copyWidth * 4), bitIndex) = _bitPlanes(_blockColumn, bitIndex)
            Next

            bitIndex = 0
            ' Only the single 4096-byte plane is written in this mode.
            For _blockRow = 0 To 4095
                _outputStream.WriteByte(_outputBuffer(_blockRow, bitIndex))
            Next

        End If
        ' Set only after every byte has been written, so any code that reads _isComplete sees the
        ' export as finished.
        _isComplete = True
        Return Nothing
    End Function
End Class
