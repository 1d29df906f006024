' Samples a 64-row, 256-column area of packed 3-byte pixels into eight Int16 arrays of 8192
' samples, one array per 8-row band, maps every sample through _lookupTable, then packs the eight
' bands into one byte per sample and writes them to _outputStream. Samples are gathered in four
' 2048-sample quarters, one per row parity and pass. BackupCheck chooses between eleven bit
' planes, where bit k of a byte holds a bit of band k, and one plane holding a 50 threshold of
' each band. Each quarter's first width*8 samples are right-aligned within that quarter before
' writing. Loop counters, buffers and the completion flag are class fields shared with the rest of
' the form.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    '-----------------------------------------


    Public Function ExportImage2() As Object

        ' Only the Size of this bitmap is used below: its width sets the row stride and the copy
        ' length, and its height decides which bands are read.
        _outputBitmap = _sourceBitmap

        Dim rr(8192) As Int16
        Dim ee(8192) As Int16
        Dim ww(8192) As Int16
        Dim rt(8192) As Int16
        Dim it(8192) As Int16
        Dim ot(8192) As Int16
        Dim pt(8192) As Int16
        Dim uu(8192) As Int16


        ' _sampleIndex must start at 0 because it is the running write position into all eight
        ' arrays; the other two fields are overwritten by their For loops anyway.
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0

        ' Byte length of one row, assuming 3 bytes per pixel and no row padding, so row r starts
        ' at r * rv; width 100 gives 300.
        Dim rv As Int32 = _outputBitmap.Size.Width * 3
        ' Quarter number is _blockRow * 2 + pass. The loops give 2 * 2 * 64 * 4 * 4 * 2 = 8192
        ' samples, filling indices 0 to 8191 and leaving index 8192 unused.
        For _blockRow = 0 To 1
            For pass = 0 To 1
                For _blockColumn = 0 To 255 Step 4
                    For _blockRow2 = 0 To 7 Step 2
                        ' Each offset is the same row inside one of the eight bands starting at
                        ' rows 0, 8, ..., 56, counted from the band's last row. _blockRow 0 visits
                        ' rows 7, 5, 3, 1 and _blockRow 1 visits 6, 4, 2, 0; for example _blockRow
                        ' 1 with _blockRow2 4 gives row 2, so ra = 2 * rv and ea = 10 * rv.
                        Dim ra As Int32 = (7 - (_blockRow + _blockRow2)) * rv
                        Dim ea As Int32 = (15 - (_blockRow + _blockRow2)) * rv
                        Dim wa As Int32 = (23 - (_blockRow + _blockRow2)) * rv
                        Dim ta As Int32 = (31 - (_blockRow + _blockRow2)) * rv
                        Dim qa As Int32 = (39 - (_blockRow + _blockRow2)) * rv
                        Dim uar As Int32 = (47 - (_blockRow + _blockRow2)) * rv
                        Dim uae As Int32 = (55 - (_blockRow + _blockRow2)) * rv
                        Dim uaw As Int32 = (63 - (_blockRow + _blockRow2)) * rv

                        For ColumnOffset = 0 To 3

                            ' Four neighbouring pixel columns per group, so one 2048-sample
                            ' quarter holds pixel columns in order, and width w fills its first 8w
                            ' samples.
                            Dim pixelOffset As Int32 = (_blockColumn + ColumnOffset) * 3

                            ' Each pixel adds two samples per pass: pass 0 takes bytes +2 then +0,
                            ' pass 1 takes +1 then +2, so byte +2 is sampled in both passes.
                            If pass = 0 Then


                                rr(_sampleIndex) = _primaryData(pixelOffset + ra + 2)
                                ' Band k is read only when the height exceeds 8k; otherwise that
                                ' slot keeps its initial 0. Height 20, for example, fills rr, ee
                                ' and ww and leaves rt empty.
                                If _outputBitmap.Size.Height > 8 Then ee(_sampleIndex) = _primaryData(pixelOffset + ea + 2)
                                If _outputBitmap.Size.Height > 16 Then ww(_sampleIndex) = _primaryData(pixelOffset + wa + 2)
                                If _outputBitmap.Size.Height > 24 Then rt(_sampleIndex) = _primaryData(pixelOffset + ta + 2)
                                ' With the alternate source, the upper four arrays take rows 0 to
                                ' 31 of _secondaryData instead of rows 32 to 63 of _primaryData.
                                ' The height tests move down by 32 to match, so it is always
                                ' filled.
                                If _useAlternateSource = False Then
                                    If _outputBitmap.Size.Height > 32 Then it(_sampleIndex) = _primaryData(pixelOffset + qa + 2)
                                    If _outputBitmap.Size.Height > 40 Then ot(_sampleIndex) = _primaryData(pixelOffset + uar + 2)
                                    If _outputBitmap.Size.Height > 48 Then pt(_sampleIndex) = _primaryData(pixelOffset + uae + 2)
                                    If _outputBitmap.Size.Height > 56 Then uu(_sampleIndex) = _primaryData(pixelOffset + uaw + 2)
                                Else
                                    it(_sampleIndex) = _secondaryData(pixelOffset + ra + 2)
                                    If _outputBitmap.Size.Height > 8 Then ot(_sampleIndex) = _secondaryData(pixelOffset + ea + 2)
                                    If _outputBitmap.Size.Height > 16 Then pt(_sampleIndex) = _secondaryData(pixelOffset + wa + 2)
                                    If _outputBitmap.Size.Height > 24 Then uu(_sampleIndex) = _secondaryData(pixelOffset + ta + 2)
                                End If
                                ' The index advances between the two samples of one pixel, so
                                ' every array stays aligned on the same slot.
                                _sampleIndex += 1
                                rr(_sampleIndex) = _primaryData(pixelOffset + ra + 0)
                                If _outputBitmap.Size.Height > 8 Then ee(_sampleIndex) = _primaryData(pixelOffset + ea + 0)
                                If _outputBitmap.Size.Height > 16 Then ww(_sampleIndex) = _primaryData(pixelOffset + wa + 0)
                                If _outputBitmap.Size.Height > 24 Then rt(_sampleIndex) = _primaryData(pixelOffset + ta + 0)
                                If _useAlternateSource = False Then
                                    If _outputBitmap.Size.Height > 32 Then it(_sampleIndex) = _primaryData(pixelOffset + qa + 0)
                                    If _outputBitmap.Size.Height > 40 Then ot(_sampleIndex) = _primaryData(pixelOffset + uar + 0)
                                    If _outputBitmap.Size.Height > 48 Then pt(_sampleIndex) = _primaryData(pixelOffset + uae + 0)
                                    If _outputBitmap.Size.Height > 56 Then uu(_sampleIndex) = _primaryData(pixelOffset + uaw + 0)
                                Else
                                    it(_sampleIndex) = _secondaryData(pixelOffset + ra + 0)
                                    If _outputBitmap.Size.Height > 8 Then ot(_sampleIndex) = _secondaryData(pixelOffset + ea + 0)
                                    If _outputBitmap.Size.Height > 16 Then pt(_sampleIndex) = _secondaryData(pixelOffset + wa + 0)
                                    If _outputBitmap.Size.Height > 24 Then uu(_sampleIndex) = _secondaryData(pixelOffset + ta + 0)

                                End If
                                _sampleIndex += 1
                            Else
                                rr(_sampleIndex) = _primaryData(pixelOffset + ra + 1)
                                If _outputBitmap.Size.Height > 8 Then ee(_sampleIndex) = _primaryData(pixelOffset + ea + 1)
                                If _outputBitmap.Size.Height > 16 Then ww(_sampleIndex) = _primaryData(pixelOffset + wa + 1)
                                If _outputBitmap.Size.Height > 24 Then rt(_sampleIndex) = _primaryData(pixelOffset + ta + 1)
                                If _useAlternateSource = False Then
                                    If _outputBitmap.Size.Height > 32 Then it(_sampleIndex) = _primaryData(pixelOffset + qa + 1)
                                    If _outputBitmap.Size.Height > 40 Then ot(_sampleIndex) = _primaryData(pixelOffset + uar + 1)
                                    If _outputBitmap.Size.Height > 48 Then pt(_sampleIndex) = _primaryData(pixelOffset + uae + 1)
                                    If _outputBitmap.Size.Height > 56 Then uu(_sampleIndex) = _primaryData(pixelOffset + uaw + 1)
                                Else
                                    it(_sampleIndex) = _secondaryData(pixelOffset + ra + 1)
                                    If _outputBitmap.Size.Height > 8 Then ot(_sampleIndex) = _secondaryData(pixelOffset + ea + 1)
                                    If _outputBitmap.Size.Height > 16 Then pt(_sampleIndex) = _secondaryData(pixelOffset + wa + 1)
                                    If _outputBitmap.Size.Height > 24 Then uu(_sampleIndex) = _secondaryData(pixelOffset + ta + 1)
                                End If
                                _sampleIndex += 1
                                rr(_sampleIndex) = _primaryData(pixelOffset + ra + 2)
                                If _outputBitmap.Size.Height > 8 Then ee(_sampleIndex) = _primaryData(pixelOffset + ea + 2)
                                If _outputBitmap.Size.Height > 16 Then ww(_sampleIndex) = _primaryData(pixelOffset + wa + 2)
                                If _outputBitmap.Size.Height > 24 Then rt(_sampleIndex) = _primaryData(pixelOffset + ta + 2)
                                If _useAlternateSource = False Then
                                    If _outputBitmap.Size.Height > 32 Then it(_sampleIndex) = _primaryData(pixelOffset + qa + 2)
                                    If _outputBitmap.Size.Height > 40 Then ot(_sampleIndex) = _primaryData(pixelOffset + uar + 2)
                                    If _outputBitmap.Size.Height > 48 Then pt(_sampleIndex) = _primaryData(pixelOffset + uae + 2)
                                    If _outputBitmap.Size.Height > 56 Then uu(_sampleIndex) = _primaryData(pixelOffset + uaw + 2)
                                Else
                                    it(_sampleIndex) = _secondaryData(pixelOffset + ra + 2)
                                    If _outputBitmap.Size.Height > 8 Then ot(_sampleIndex) = _secondaryData(pixelOffset + ea + 2)
                                    If _outputBitmap.Size.Height > 16 Then pt(_sampleIndex) = _secondaryData(pixelOffset + wa + 2)
                                    If _outputBitmap.Size.Height > 24 Then uu(_sampleIndex) = _secondaryData(pixelOffset + ta + 2)
                                End If
                                _sampleIndex += 1
                            End If
                        Next

                    Next
                Next
            Next
        Next

        '-----------------------------------------------------------

        For _blockRow = 0 To 8191
            ' The stored value itself is the index into _lookupTable. Slots left at 0 by the
            ' height checks become _lookupTable(0), not 0.
            rr(_blockRow) = _lookupTable(rr(_blockRow))
            ee(_blockRow) = _lookupTable(ee(_blockRow))
            ww(_blockRow) = _lookupTable(ww(_blockRow))
            rt(_blockRow) = _lookupTable(rt(_blockRow))
            it(_blockRow) = _lookupTable(it(_blockRow))
            ot(_blockRow) = _lookupTable(ot(_blockRow))
            pt(_blockRow) = _lookupTable(pt(_blockRow))
            uu(_blockRow) = _lookupTable(uu(_blockRow))
        Next
        ' Twelve plane columns are cleared, although at most columns 0 to 10 are filled below.
        For ColumnOffset = 0 To 11
            For _blockRow2 = 0 To 8191
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next
        Next
        Dim yy As Int32 = 0
        Dim yi As Int32 = 0
        ' Checked gives eleven bit planes (90,112 bytes written); unchecked gives one thresholded
        ' plane (8192 bytes written).
        If BackupCheck.Checked = True Then
            For _blockRow2 = 0 To 8191
                For yi = 0 To 10
                    ' yy becomes 2 ^ yi, the mask for bit yi; yi 3 gives 8.
                    yy = 0
                    If yi = 0 Then yy = 1
                    If yi = 1 Then yy = 2
                    If yi = 2 Then yy = 4
                    If yi = 3 Then yy = 8
                    If yi = 4 Then yy = 16
                    If yi = 5 Then yy = 32
                    If yi = 6 Then yy = 64
                    If yi = 7 Then yy = 128
                    If yi = 8 Then yy = 256
                    If yi = 9 Then yy = 512
                    If yi = 10 Then yy = 1024
                    ' Band k adds 2 ^ k, so byte bit k holds band k's bit yi. Example: rr 5 (101)
                    ' and ee 4 (100) give plane 0 = 1, plane 1 = 0, plane 2 = 3.
                    If (rr(_blockRow2) And yy) <> 0 Then _bitPlanes(_blockRow2, yi) += 1
                    If (ee(_blockRow2) And yy) <> 0 Then _bitPlanes(_blockRow2, yi) += 2
                    If (ww(_blockRow2) And yy) <> 0 Then _bitPlanes(_blockRow2, yi) += 4
                    If (rt(_blockRow2) And yy) <> 0 Then _bitPlanes(_blockRow2, yi) += 8
                    If (it(_blockRow2) And yy) <> 0 Then _bitPlanes(_blockRow2, yi) += 16
                    If (ot(_blockRow2) And yy) <> 0 Then _bitPlanes(_blockRow2, yi) += 32
                    If (pt(_blockRow2) And yy) <> 0 Then _bitPlanes(_blockRow2, yi) += 64
                    If (uu(_blockRow2) And yy) <> 0 Then _bitPlanes(_blockRow2, yi) += 128
                Next
            Next
            ' Each plane is cleared first, so slots before each quarter's shifted run stay 0.
            For yi = 0 To 10
                For _blockColumn = 0 To 8191
                    _outputBuffer(_blockColumn, yi) = 0
                Next
                For _blockColumn = 0 To _outputBitmap.Size.Width * 4 * 2 - 1
                    ' Copies the first width*8 samples of each 2048-sample quarter so they end
                    ' at that quarter's last slot. Example: width 100 gives 800 samples
                    ' shifted by 1248 into slots 1248 to 2047. Width must be at most 256 or
                    ' the shift goes negative. Slots before the shifted run are not written
                    ' here and stay 0 from the clearing loop above.
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), yi) = _bitPlanes(_blockColumn, yi)
                Next
                ' The same shift is applied to the second quarter. Width 100 moves samples 2048 to
                ' 2847 into slots 3296 to 4095, the end of that quarter.
                For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 * 2 + 2048 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), yi) = _bitPlanes(_blockColumn, yi)
                Next
                For _blockColumn = 4096 To _outputBitmap.Size.Width * 4 * 2 + 4096 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), yi) = _bitPlanes(_blockColumn, yi)
                Next
                For _blockColumn = 6144 To _outputBitmap.Size.Width * 4 * 2 + 6144 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), yi) = _bitPlanes(_blockColumn, yi)
                Next
            Next
            ' Planes are written in order 0 to 10, each as 8192 bytes in slot order.
            For yi = 0 To 10
                For _blockRow = 0 To 8191
                    _outputStream.WriteByte(_outputBuffer(_blockRow, yi))
                Next
            Next
        Else


            ' Bit k is set only when band k's looked-up value is strictly above 50; a value of
            ' exactly 50 leaves it clear.
            For _blockRow2 = 0 To 8191
                If rr(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 1
                If ee(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 2
                If ww(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 4
                If rt(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 8
                If it(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 16
                If ot(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 32
                If pt(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 64
                If uu(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) += 128
            Next
            ' Only plane column 0 is used on this path, so the clearing and copying below match
            ' one iteration of the multi-plane loop.
            yi = 0
            For _blockColumn = 0 To 8191
                _outputBuffer(_blockColumn, yi) = 0
            Next
            For _blockColumn = 0 To _outputBitmap.Size.Width * 4 * 2 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), yi) = _bitPlanes(_blockColumn, yi)
            Next
            ' The quarters are right-aligned exactly as in the bit-plane branch, so both outputs
            ' share one slot layout.
            For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 * 2 + 2048 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), yi) = _bitPlanes(_blockColumn, yi)
            Next
            For _blockColumn = 4096 To _outputBitmap.Size.Width * 4 * 2 + 4096 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), yi) = _bitPlanes(_blockColumn, yi)
            Next
            For _blockColumn = 6144 To _outputBitmap.Size.Width * 4 * 2 + 6144 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4 * 2), yi) = _bitPlanes(_blockColumn, yi)
            Next

            ' A single plane of 8192 bytes is written.
            yi = 0
            For _blockRow = 0 To 8191
                _outputStream.WriteByte(_outputBuffer(_blockRow, yi))
            Next

        End If
        ' No return value is assigned, so callers get Nothing. Completion shows only through this
        ' flag.
        _isComplete = True
    End Function

End Class
