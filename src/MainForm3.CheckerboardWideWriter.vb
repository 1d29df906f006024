' Samples the frame's byte data in eight bands of 16 rows, taking one byte per pixel in a
' checkerboard pattern, and writes the result to _outputStream. Each band fills its own array of
' 8192 samples; every sample is then remapped through _lookupTable, and the eight bands are packed
' bit-wise into bytes. With BackupCheck on, 11 bit planes of 8192 bytes are written; otherwise one
' thresholded plane is written. The form fields _blockRow, _blockColumn, _blockRow2, ColumnOffset
' and _sampleIndex act as the loop counters, so nothing else may use them during the call.
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    Public Function RenderFrame() As Object
        ' The bitmap's width and height decide which columns and bands are read and how the output
        ' is shifted.
        Me._outputBitmap = Me._sourceBitmap
        Dim maxbyte() As Short
        Dim maxbit() As Short

        Dim est() As Short
        Dim estw() As Short
        Dim estp() As Short
        Dim estw1() As Short
        Dim est1() As Short
        Dim est2() As Short

        ' ReDim 8192 gives indices 0 to 8192; only 0 to 8191 are filled. Fresh arrays start at
        ' zero, so skipped samples stay zero.
        ReDim maxbyte(8192)
        ReDim maxbit(8192)
        ReDim est(8192)
        ReDim estw(8192)
        ReDim estp(8192)
        ReDim estw1(8192)
        ReDim est1(8192)
        ReDim est2(8192)


        ' _sampleIndex must start at zero because the capture loop indexes every band array with
        ' it.
        Me.ColumnOffset = 0
        Me._blockRow = 0
        Me._sampleIndex = 0


        ' Bytes per row, taken as three per pixel with no row padding.
        Dim tWith As Int32 = Me._outputBitmap.Size.Width * 3

        Me._blockRow = 0

        ' 4 block rows x 64 column blocks x 4 row steps x 8 columns gives exactly 8192 samples.
        For _blockRow = 0 To 3

            For _blockColumn = 0 To 511 Step 8

                For _blockRow2 = 0 To 15 Step 4
                    ' Band k reads row 16k+15 minus (block row + row step), so each band covers 16
                    ' rows counted upward from its bottom row. The +2 selects the third byte of
                    ' the pixel before tPos adjusts it. For example, block row 1 and row step 4
                    ' read row 10 in the first band and row 26 in the second.
                    Dim p2 As Int32 = (15 - (Me._blockRow + Me._blockRow2)) * tWith + 2
                    Dim p6 As Int32 = (31 - (Me._blockRow + Me._blockRow2)) * tWith + 2
                    Dim pe As Int32 = (47 - (Me._blockRow + Me._blockRow2)) * tWith + 2
                    Dim pa As Int32 = (63 - (Me._blockRow + Me._blockRow2)) * tWith + 2
                    Dim p16 As Int32 = (79 - (Me._blockRow + Me._blockRow2)) * tWith + 2
                    Dim p1a As Int32 = (95 - (Me._blockRow + Me._blockRow2)) * tWith + 2
                    Dim p1e As Int32 = (111 - (Me._blockRow + Me._blockRow2)) * tWith + 2
                    Dim p22 As Int32 = (127 - (Me._blockRow + Me._blockRow2)) * tWith + 2


                    For ColumnOffset = 0 To 7

                        ' Columns beyond the bitmap width are skipped, but _sampleIndex still
                        ' advances, so each column keeps a fixed slot.
                        If Me._blockColumn + Me.ColumnOffset < Me._outputBitmap.Size.Width Then
                            Dim tPos As Int32

                            ' tPos moves back 0, 1 or 2 bytes from the third byte, depending on
                            ' the parities of the block row and the column and on
                            ' _checkValues(panel). For example, with a check value of 0, block row
                            ' 1 and column 2 give tPos = 6 - 1 = 5, which reads byte 7, the middle
                            ' byte of pixel 2.
                            If Me._checkValues(Me.panel) = 0 Then
                                If Me._blockRow Mod 2 = 0 Then
                                    If Me.ColumnOffset Mod 2 = 0 Then
                                        tPos = (Me._blockColumn + Me.ColumnOffset) * 3
                                    Else
                                        tPos = (Me._blockColumn + Me.ColumnOffset) * 3
                                        tPos -= 2
                                    End If
                                Else
                                    If Me.ColumnOffset Mod 2 = 0 Then
                                        tPos = (Me._blockColumn + Me.ColumnOffset) * 3
                                        tPos -= 1
                                    Else
                                        tPos = (Me._blockColumn + Me.ColumnOffset) * 3
                                    End If
                                End If
                            Else
                                If Me._blockRow Mod 2 = 0 Then
                                    If Me.ColumnOffset Mod 2 = 0 Then
                                        tPos = (Me._blockColumn + Me.ColumnOffset) * 3
                                        tPos -= 2
                                    Else
                                        tPos = (Me._blockColumn + Me.ColumnOffset) * 3
                                    End If
                                Else
                                    If Me.ColumnOffset Mod 2 = 0 Then
                                        tPos = (Me._blockColumn + Me.ColumnOffset) * 3
                                    Else
                                        tPos = (Me._blockColumn + Me.ColumnOffset) * 3
                                        tPos -= 1
                                    End If
                                End If
                            End If

                            ' A band is read only when the bitmap is taller than the band's first
                            ' row, so short bitmaps leave the higher bands at zero.
                            maxbyte(Me._sampleIndex) = Me._primaryData(tPos + p2)
                            If Me._outputBitmap.Size.Height > 16 Then maxbit(Me._sampleIndex) = Me._primaryData(tPos + p6)
                            If Me._outputBitmap.Size.Height > 32 Then est(Me._sampleIndex) = Me._primaryData(tPos + pe)
                            If Me._outputBitmap.Size.Height > 48 Then estw(Me._sampleIndex) = Me._primaryData(tPos + pa)
                            ' In alternate mode, the upper four bands come from the first four
                            ' bands of _secondaryData, not from rows 64 to 127 of _primaryData.
                            If Not Me._useAlternateSource Then
                                If Me._outputBitmap.Size.Height > 64 Then estp(Me._sampleIndex) = Me._primaryData(tPos + p16)
                                If Me._outputBitmap.Size.Height > 80 Then estw1(Me._sampleIndex) = Me._primaryData(tPos + p1a)
                                If Me._outputBitmap.Size.Height > 96 Then est1(Me._sampleIndex) = Me._primaryData(tPos + p1e)
                                If Me._outputBitmap.Size.Height > 112 Then est2(Me._sampleIndex) = Me._primaryData(tPos + p22)
                            Else
                                ' estp is read without a height check, as is maxbyte.
                                estp(Me._sampleIndex) = Me._secondaryData(tPos + p2)
                                If Me._outputBitmap.Size.Height > 16 Then estw1(Me._sampleIndex) = Me._secondaryData(tPos + p6)
                                If Me._outputBitmap.Size.Height > 32 Then est1(Me._sampleIndex) = Me._secondaryData(tPos + pe)
                                If Me._outputBitmap.Size.Height > 48 Then est2(Me._sampleIndex) = Me._secondaryData(tPos + pa)
                            End If

                        End If

                        ' The index advances even for skipped columns, which keeps it equal to
                        ' ((block row*64 + column block)*4 + row step)*8 + column.
                        Me._sampleIndex += 1
                    Next

                Next

            Next

        Next


        ' Remaps every sample, including zero samples from skipped columns and bands, which become
        ' _lookupTable(0).
        For _blockRow = 0 To 8191
            maxbyte(Me._blockRow) = Me._lookupTable(maxbyte(Me._blockRow))
            maxbit(Me._blockRow) = Me._lookupTable(maxbit(Me._blockRow))
            est(Me._blockRow) = Me._lookupTable(est(Me._blockRow))
            estw(Me._blockRow) = Me._lookupTable(estw(Me._blockRow))
            estp(Me._blockRow) = Me._lookupTable(estp(Me._blockRow))
            estw1(Me._blockRow) = Me._lookupTable(estw1(Me._blockRow))
            est1(Me._blockRow) = Me._lookupTable(est1(Me._blockRow))
            est2(Me._blockRow) = Me._lookupTable(est2(Me._blockRow))
        Next


        ' Both buffers are cleared because later steps add into _bitPlanes and copy only part of
        ' the range into _outputBuffer.
        For ColumnOffset = 0 To 11

            For _blockRow2 = 0 To 8191
                Me._bitPlanes(Me._blockRow2, Me.ColumnOffset) = 0
            Next

        Next
        Array.Clear(Me._outputBuffer, 0, Me._outputBuffer.Length)


        Dim r As Integer = 0
        Dim g As Integer = 0

        ' Bit-plane mode: byte (i, g) holds bit g of each band's sample i, with band k placed at
        ' bit k.
        If Me.BackupCheck.Checked Then

            For _blockRow2 = 0 To 8191

                For g = 0 To 10

                    r = 0

                    ' r is 2 to the power g. For example, if maxbyte is 5 and est is 4, plane 0
                    ' gets 1 and plane 2 gets 1 + 4 = 5.
                    If g = 0 Then r = 1
                    If g = 1 Then r = 2
                    If g = 2 Then r = 4
                    If g = 3 Then r = 8
                    If g = 4 Then r = 16
                    If g = 5 Then r = 32
                    If g = 6 Then r = 64
                    If g = 7 Then r = 128
                    If g = 8 Then r = 256
                    If g = 9 Then r = 512
                    If g = 10 Then r = 1024

                    If (maxbyte(Me._blockRow2) And r) <> 0 Then Me._bitPlanes(Me._blockRow2, g) += 1
                    If (maxbit(Me._blockRow2) And r) <> 0 Then Me._bitPlanes(Me._blockRow2, g) += 2
                    If (est(Me._blockRow2) And r) <> 0 Then Me._bitPlanes(Me._blockRow2, g) += 4
                    If (estw(Me._blockRow2) And r) <> 0 Then Me._bitPlanes(Me._blockRow2, g) += 8
                    If (estp(Me._blockRow2) And r) <> 0 Then Me._bitPlanes(Me._blockRow2, g) += 16
                    If (estw1(Me._blockRow2) And r) <> 0 Then Me._bitPlanes(Me._blockRow2, g) += 32
                    If (est1(Me._blockRow2) And r) <> 0 Then Me._bitPlanes(Me._blockRow2, g) += 64
                    If (est2(Me._blockRow2) And r) <> 0 Then Me._bitPlanes(Me._blockRow2, g) += 128

                Next

            Next


            ' Each block uses width*4 slots, which are shifted right by 2048 - width*4. For
            ' example, width 128 moves slots 0..511 to 1536..2047. The width must stay at or
            ' below 512. The leading bytes stay zero, as _outputBuffer is cleared
            ' first.
            For g = 0 To 10
                ' One block row holds 2048 samples (64 column blocks x 32). Only the first width/8
                ' column blocks, or width*4 samples, are inside the image, so each loop copies
                ' that many. This count is exact when the width is a multiple of 8.
                For _blockColumn = 0 To Me._outputBitmap.Size.Width * 4 - 1
                    Me._outputBuffer(Me._blockColumn + (2048 - (Me._outputBitmap.Size.Width * 4)), g) = Me._bitPlanes(Me._blockColumn, g)
                Next

                For _blockColumn = 2048 To (Me._outputBitmap.Size.Width * 4) + 2048 - 1
                    Me._outputBuffer(Me._blockColumn + (2048 - (Me._outputBitmap.Size.Width * 4)), g) = Me._bitPlanes(Me._blockColumn, g)
                Next

                For _blockColumn = 4096 To (Me._outputBitmap.Size.Width * 4) + 4096 - 1
                    Me._outputBuffer(Me._blockColumn + (2048 - (Me._outputBitmap.Size.Width * 4)), g) = Me._bitPlanes(Me._blockColumn, g)
                Next

                For _blockColumn = 6144 To (Me._outputBitmap.Size.Width * 4) + 6144 - 1
                    Me._outputBuffer(Me._blockColumn + (2048 - (Me._outputBitmap.Size.Width * 4)), g) = Me._bitPlanes(Me._blockColumn, g)
                Next

            Next


            ' Writes 11 x 8192 bytes, plane 0 first, each plane in sample order.
            For g = 0 To 10

                For _blockRow = 0 To 8191
                    Me._outputStream.WriteByte(Me._outputBuffer(Me._blockRow, g))
                Next

            Next

        Else
            ' Single-plane mode: a band sets its bit when its remapped value is above 50. For
            ' example, values of 60 in maxbyte and est2 give 1 + 128 = 129.
            For _blockRow2 = 0 To 8191
                If maxbyte(Me._blockRow2) > 50 Then Me._bitPlanes(Me._blockRow2, 0) += 1
                If maxbit(Me._blockRow2) > 50 Then Me._bitPlanes(Me._blockRow2, 0) += 2
                If est(Me._blockRow2) > 50 Then Me._bitPlanes(Me._blockRow2, 0) += 4
                If estw(Me._blockRow2) > 50 Then Me._bitPlanes(Me._blockRow2, 0) += 8
                If estp(Me._blockRow2) > 50 Then Me._bitPlanes(Me._blockRow2, 0) += 16
                If estw1(Me._blockRow2) > 50 Then Me._bitPlanes(Me._blockRow2, 0) += 32
                If est1(Me._blockRow2) > 50 Then Me._bitPlanes(Me._blockRow2, 0) += 64
                If est2(Me._blockRow2) > 50 Then Me._bitPlanes(Me._blockRow2, 0) += 128
            Next

            ' The same per-block-row shift as in bit-plane mode, applied only to plane 0.
            g = 0
            For _blockColumn = 0 To Me._outputBitmap.Size.Width * 4 - 1
                Me._outputBuffer(Me._blockColumn + (2048 - (Me._outputBitmap.Size.Width * 4)), g) = Me._bitPlanes(Me._blockColumn, g)
            Next

            For _blockColumn = 2048 To (Me._outputBitmap.Size.Width * 4) + 2048 - 1
                Me._outputBuffer(Me._blockColumn + (2048 - (Me._outputBitmap.Size.Width * 4)), g) = Me._bitPlanes(Me._blockColumn, g)
            Next

            For _blockColumn = 4096 To (Me._outputBitmap.Size.Width * 4) + 4096 - 1
                Me._outputBuffer(Me._blockColumn + (2048 - (Me._outputBitmap.Size.Width * 4)), g) = Me._bitPlanes(Me._blockColumn, g)
            Next

            For _blockColumn = 6144 To (Me._outputBitmap.Size.Width * 4) + 6144 - 1
                Me._outputBuffer(Me._blockColumn + (2048 - (Me._outputBitmap.Size.Width * 4)), g) = Me._bitPlanes(Me._blockColumn, g)
            Next


            ' Only plane 0 is written here, which is 8192 bytes.
            g = 0
            For _blockRow = 0 To 8191
                Me._outputStream.WriteByte(Me._outputBuffer(Me._blockRow, g))
            Next
        End If

        ' The function returns no value; this flag marks the frame as written.
        Me._finished = True
    End Function

End Class
