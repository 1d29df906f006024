' Converts pixel bytes from _primaryData into packed bytes and writes them to _outputStream. A
' gather pass fills eight sample arrays of 8192 entries, taking one byte per pixel from up to 64
' rows: columns 0-511 feed the first four arrays and columns 512-1023 feed the h arrays. Every
' sample then goes through _lookupTable. When BackupCheck is ticked, bits 0-10 of each sample are
' spread over 11 planes of 8192 bytes; otherwise each array sets one bit in a single plane when
' its value exceeds 50. The loop counters are class fields, and _finished is set only at the end.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    Function ExportDitheredImage()
        _outputBitmap = _sourceBitmap
        ' Each array holds one value per sample index 0-8191, and element 8192 is never written.
        Dim red(8192) As Int16, green(8192) As Int16, blue(8192) As Int16, de(8192) As Int16
        Dim rh(8192) As Int16, gh(8192) As Int16, bh(8192) As Int16, dh(8192) As Int16
        ' _sampleIndex is a field, so it must be zeroed before the gather loop, or a second call
        ' would index past the arrays.
        ColumnOffset = 0 : _blockRow = 0 : _sampleIndex = 0
        Dim x As Int32, y As Int32
        Dim stride As Integer = _outputBitmap.Size.Width * 3
        Dim aligned_result As Int16

        ' Sample index = _blockRow*2048 + (_blockColumn/8)*32 + (_blockRow2/4)*8 + ColumnOffset,
        ' so each _blockRow fills one 2048-sample quarter. Example: _blockRow 1, _blockColumn 16,
        ' _blockRow2 4 and ColumnOffset 3 give 2048+64+8+3 = 2123.
        For _blockRow = 0 To 3
            _blockColumn = 0
            Do While _blockColumn < 512
                _blockRow2 = 0
                Do While _blockRow2 < 16
                    ' _blockRow + _blockRow2 takes each value 0-15 once per block column, so red
                    ' reads rows 15 down to 0, green rows 31-16, blue 47-32 and de 63-48; the +2
                    ' picks the third byte of each pixel.
                    Dim xR As Int32 = ((15 - (_blockRow + _blockRow2)) * stride) + 2
                    Dim xG As Int32 = ((31 - (_blockRow + _blockRow2)) * stride) + 2
                    Dim xB As Int32 = ((47 - (_blockRow + _blockRow2)) * stride) + 2
                    Dim xD As Int32 = ((63 - (_blockRow + _blockRow2)) * stride) + 2
                    Dim lr As Int32 = ((79 - (_blockRow + _blockRow2)) * stride) + 2
                    Dim lg As Int32 = ((95 - (_blockRow + _blockRow2)) * stride) + 2
                    Dim lb As Int32 = ((111 - (_blockRow + _blockRow2)) * stride) + 2
                    Dim ld As Int32 = ((127 - (_blockRow + _blockRow2)) * stride) + 2
                    ColumnOffset = 0
                    Do While ColumnOffset <= 7
                        x = (_blockColumn + ColumnOffset) * 3
                        ' Columns at or beyond the bitmap width leave the sample at 0, and the
                        ' Height tests skip rows that do not exist, so a 16-row picture fills only
                        ' red.
                        If x < stride Then
                            red(_sampleIndex) = _primaryData(x + xR)
                            If _outputBitmap.Size.Height > 16 Then green(_sampleIndex) = _primaryData(x + xG)
                            If _outputBitmap.Size.Height > 32 Then blue(_sampleIndex) = _primaryData(x + xB)
                            If _outputBitmap.Size.Height > 48 Then de(_sampleIndex) = _primaryData(x + xD)
                        End If
                        ' The same sample index also takes the column 512 further right for the h
                        ' arrays, so for widths of 512 or less those arrays stay 0.
                        y = ((_blockColumn + 512 + ColumnOffset) * 3)
                        If y < (_outputBitmap.Size.Width * 3) Then
                            rh(_sampleIndex) = _primaryData(y + xR)
                            If _outputBitmap.Size.Height > 16 Then gh(_sampleIndex) = _primaryData(y + xG)
                            If _outputBitmap.Size.Height > 32 Then bh(_sampleIndex) = _primaryData(y + xB)
                            If _outputBitmap.Size.Height > 48 Then dh(_sampleIndex) = _primaryData(y + xD)
                        End If
                        _sampleIndex += 1 : ColumnOffset += 1
                    Loop
                    _blockRow2 = _blockRow2 + 4
                Loop
                _blockColumn = _blockColumn + 8
            Loop
        Next
        For _blockRow = 0 To 8191
            ' Sample values index _lookupTable directly, so the table must cover every value in
            ' _primaryData; unfilled samples become _lookupTable(0).
            red(_blockRow) = _lookupTable(red(_blockRow)) : green(_blockRow) = _lookupTable(green(_blockRow)) : blue(_blockRow) = _lookupTable(blue(_blockRow)) : de(_blockRow) = _lookupTable(de(_blockRow))
            rh(_blockRow) = _lookupTable(rh(_blockRow)) : gh(_blockRow) = _lookupTable(gh(_blockRow)) : bh(_blockRow) = _lookupTable(bh(_blockRow)) : dh(_blockRow) = _lookupTable(dh(_blockRow))
        Next
        ' _bitPlanes is built by adding bit values, so it is cleared first.
        For ColumnOffset = 0 To 11
            For _blockRow2 = 0 To 8191
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next
        Next
        Dim P15 As Int32 = 0, P17 As Int32 = 0
        If BackupCheck.Checked Then
            For _blockRow2 = 0 To 8191
                For P17 = 0 To 10
                    P15 = 0
                    ' P15 is 2^P17, the mask for bit P17 of each sample.
                    If P17 = 0 Then P15 = 1
                    If P17 = 1 Then P15 = 2
                    If P17 = 2 Then P15 = 4
                    If P17 = 3 Then P15 = 8
                    If P17 = 4 Then P15 = 16
                    If P17 = 5 Then P15 = 32
                    If P17 = 6 Then P15 = 64
                    If P17 = 7 Then P15 = 128
                    If P17 = 8 Then P15 = 256
                    If P17 = 9 Then P15 = 512
                    If P17 = 10 Then P15 = 1024
                    ' Bit P17 of each array lands at a fixed bit of the plane byte, from red at
                    ' bit 0 to dh at bit 7. Example: red = 5 with all others 0 gives plane bytes
                    ' 1, 0, 1 for planes 0-2.
                    If (red(_blockRow2) And P15) Then _bitPlanes(_blockRow2, P17) = _bitPlanes(_blockRow2, P17) + 1
                    If (green(_blockRow2) And P15) Then _bitPlanes(_blockRow2, P17) = _bitPlanes(_blockRow2, P17) + 2
                    If (blue(_blockRow2) And P15) Then _bitPlanes(_blockRow2, P17) = _bitPlanes(_blockRow2, P17) + 4
                    If (de(_blockRow2) And P15) Then _bitPlanes(_blockRow2, P17) = _bitPlanes(_blockRow2, P17) + 8
                    If (rh(_blockRow2) And P15) Then _bitPlanes(_blockRow2, P17) = _bitPlanes(_blockRow2, P17) + 16
                    If (gh(_blockRow2) And P15) Then _bitPlanes(_blockRow2, P17) = _bitPlanes(_blockRow2, P17) + 32
                    If (bh(_blockRow2) And P15) Then _bitPlanes(_blockRow2, P17) = _bitPlanes(_blockRow2, P17) + 64
                    If (dh(_blockRow2) And P15) Then _bitPlanes(_blockRow2, P17) = _bitPlanes(_blockRow2, P17) + 128
                Next
            Next
            ' With aligned_result at 2048 the shift 2048 - aligned_result is 0, so these loops
            ' copy every plane into _outputBuffer unchanged, one quarter at a time.
            aligned_result = 2048
            For P17 = 0 To 10
                For _blockColumn = 0 To aligned_result - 1
                    _outputBuffer(_blockColumn + (2048 - aligned_result), P17) = _bitPlanes(_blockColumn, P17)
                Next
                For _blockColumn = 2048 To aligned_result + 2048 - 1
                    _outputBuffer(_blockColumn + (2048 - aligned_result), P17) = _bitPlanes(_blockColumn, P17)
                Next
                For _blockColumn = 4096 To aligned_result + 4096 - 1
                    _outputBuffer(_blockColumn + (2048 - aligned_result), P17) = _bitPlanes(_blockColumn, P17)
                Next
                For _blockColumn = 6144 To aligned_result + 6144 - 1
                    _outputBuffer(_blockColumn + (2048 - aligned_result), P17) = _bitPlanes(_blockColumn, P17)
                Next
            Next
            For P17 = 0 To 10
                ' For widths above 512, this ORs bits 4-7 (the h arrays) of the first
                ' (Width-512)*4 bytes of each quarter into the end of that quarter. Example: Width
                ' 600 gives 352, so _bitPlanes 0-351 are merged onto 1696-2047. For Width 512 or
                ' less the upper bound is below 0 and the loop does not run.
                For _blockColumn = 0 To (_outputBitmap.Size.Width - 512) * 4 - 1
                    _outputBuffer(_blockColumn + (2048 - ((_outputBitmap.Size.Width - 512) * 4)), P17) = _outputBuffer(_blockColumn + (2048 - ((_outputBitmap.Size.Width - 512) * 4)), P17) Or (_bitPlanes(_blockColumn, P17) And &HF0)
                Next
                For _blockColumn = 2048 To ((_outputBitmap.Size.Width - 512) * 4) + 2048 - 1
                    _outputBuffer(_blockColumn + (2048 - ((_outputBitmap.Size.Width - 512) * 4)), P17) = _outputBuffer(_blockColumn + (2048 - ((_outputBitmap.Size.Width - 512) * 4)), P17) Or (_bitPlanes(_blockColumn, P17) And &HF0)
                Next
                For _blockColumn = 4096 To ((_outputBitmap.Size.Width - 512) * 4) + 4096 - 1
                    _outputBuffer(_blockColumn + (2048 - ((_outputBitmap.Size.Width - 512) * 4)), P17) = _outputBuffer(_blockColumn + (2048 - ((_outputBitmap.Size.Width - 512) * 4)), P17) Or (_bitPlanes(_blockColumn, P17) And &HF0)
                Next
                For _blockColumn = 6144 To ((_outputBitmap.Size.Width - 512) * 4) + 6144 - 1
                    _outputBuffer(_blockColumn + (2048 - ((_outputBitmap.Size.Width - 512) * 4)), P17) = _outputBuffer(_blockColumn + (2048 - ((_outputBitmap.Size.Width - 512) * 4)), P17) Or (_bitPlanes(_blockColumn, P17) And &HF0)
                Next
            Next
            ' Writes 11 × 8192 = 90112 bytes, one plane after another, each in sample order.
            For P17 = 0 To 10
                For _blockRow = 0 To 8191
                    _outputStream.WriteByte(_outputBuffer(_blockRow, P17))
                Next
            Next
        Else
            For _blockRow2 = 0 To 8191
                ' A looked-up value above 50 sets this array's bit in plane 0, and 50 or less
                ' leaves it clear.
                If red(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 1
                If green(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 2
                If blue(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 4
                If de(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 8
                If rh(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 16
                If gh(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 32
                If bh(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 64
                If dh(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 128
            Next
            P17 = 0
            ' Plane 0 is zeroed so that bytes skipped by the right-aligned copy are 0 rather than
            ' left over from an earlier call.
            For _blockRow = 0 To 8191
                _outputBuffer(_blockRow, P17) = 0
            Next
            ' Right-aligns the picture's columns in each quarter: for Width 400, bytes 448-2047
            ' are filled. Bytes 0-447 of each quarter are not written here, so they stay at the
            ' 0 set just above. Width above 512 makes the index negative.
            For _blockColumn = 0 To ((_outputBitmap.Size.Width * 4) - 1)
                _outputBuffer(_blockColumn + (2048 - (_outputBitmap.Size.Width * 4)), P17) = _bitPlanes(_blockColumn, P17)
            Next
            ' Each later quarter reads from the start of the matching 2048-sample quarter of
            ' _bitPlanes.
            For _blockColumn = 2048 To ((_outputBitmap.Size.Width * 4) + 2048 - 1)
                _outputBuffer(_blockColumn + (2048 - (_outputBitmap.Size.Width * 4)), P17) = _bitPlanes(_blockColumn, P17)
            Next
            For _blockColumn = 4096 To ((_outputBitmap.Size.Width * 4) + 4096 - 1)
                _outputBuffer(_blockColumn + (2048 - (_outputBitmap.Size.Width * 4)), P17) = _bitPlanes(_blockColumn, P17)
            Next
            For _blockColumn = 6144 To ((_outputBitmap.Size.Width * 4) + 6144 - 1)
                _outputBuffer(_blockColumn + (2048 - (_outputBitmap.Size.Width * 4)), P17) = _bitPlanes(_blockColumn, P17)
            Next
            P17 = 0
            ' Only plane 0 is written in this case, 8192 bytes.
            For _blockRow = 0 To 8191
                _outputStream.WriteByte(_outputBuffer(_blockRow, P17))
            Next
        End If
        ' _finished is raised only after every byte has gone to _outputStream; the function sets
        ' no return value.
        _finished = True
    End Function
End Class
