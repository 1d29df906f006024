' Turns pixel bytes (three per pixel) into bit-plane bytes and writes them to _outputStream, which
' must already be open. Up to 64 rows by 320 columns are gathered as eight 8-row bands into
' parallel sample arrays, each column giving six samples. The samples are stamped with a 255
' marker and mapped through _lookupTable, then packed so one output byte holds one bit from every
' band. With BackupCheck on, bits 0 to 10 become eleven planes; otherwise one thresholded plane is
' first written in four right-aligned 2048-byte segments. Both paths then write eleven planes as
' four 4096-byte runs each, using class fields as loop counters, and _markerPosition carries over
' between calls.
Imports System.IO

Partial Public NotInheritable Class MainForm3
    Inherits Form

    Public Sub ExportTiles()

        ' _outputBitmap becomes the same object as _sourceBitmap, and only its Size is used below;
        ' the pixel bytes themselves come from _primaryData and _secondaryData.
        _outputBitmap = _sourceBitmap

        Dim s As Integer
        Dim b As Integer
        ' sa to sh each hold one band starting at rows 0, 8, … 56 (with _useAlternateSource, se to
        ' sh hold _secondaryData bands instead); the same index is the same pixel position in
        ' every array.
        Dim sa(16384) As Short
        Dim sb(16384) As Short
        Dim sc(16384) As Short
        Dim sd(16384) As Short
        Dim se(16384) As Short
        Dim sf(16384) As Short
        Dim sg(16384) As Short
        Dim sh(16384) As Short
        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0

        Dim color As Integer
        Dim width As Integer

        ' Row stride in bytes, taken as three bytes per pixel with no row padding; a 320-pixel
        ' bitmap gives 960.
        width = _outputBitmap.Size.Width * 3


        ' _blockRow runs 3, 2, 1, 0 and pairs with _blockRow2 0 and 4, so band rows are visited as
        ' 3 and 7, then 2 and 6, 1 and 5, 0 and 4. Each pass gives 40 block columns × 2 rows × 8
        ' columns × 6 samples = 3840 samples, so the four passes fill indexes 0 to 15359 in the
        ' 3840-sized segments the writer at endit uses.
        _blockRow = 3
        Do
            ' _blockColumn steps by 8 up to 312, so the scan reaches at most column 319.
            _blockColumn = 0
            Do
                _blockRow2 = 0
                Do
                    ' Row offsets for the second triple: band base rows 0, 8, 16 … 56 plus
                    ' _blockRow and _blockRow2 (0 or 4).
                    Dim t1 As Integer = ((0) + (_blockRow + _blockRow2)) * width
                    Dim t2 As Integer = ((8) + (_blockRow + _blockRow2)) * width
                    Dim t3 As Integer = ((16) + (_blockRow + _blockRow2)) * width
                    Dim t4 As Integer = ((24) + (_blockRow + _blockRow2)) * width
                    Dim t5 As Integer = ((32) + (_blockRow + _blockRow2)) * width
                    Dim t6 As Integer = ((40) + (_blockRow + _blockRow2)) * width
                    Dim t7 As Integer = ((48) + (_blockRow + _blockRow2)) * width
                    Dim t8 As Integer = ((56) + (_blockRow + _blockRow2)) * width

                    ' Row offsets for the first triple, using the same band base rows as t1 to t8.
                    Dim off As Integer = ((0) + (_blockRow + _blockRow2)) * width
                    Dim off2 As Integer = ((8) + (_blockRow + _blockRow2)) * width
                    Dim off3 As Integer = ((16) + (_blockRow + _blockRow2)) * width
                    Dim off4 As Integer = ((24) + (_blockRow + _blockRow2)) * width
                    Dim off5 As Integer = ((32) + (_blockRow + _blockRow2)) * width
                    Dim off6 As Integer = ((40) + (_blockRow + _blockRow2)) * width
                    Dim off7 As Integer = ((48) + (_blockRow + _blockRow2)) * width
                    Dim off8 As Integer = ((56) + (_blockRow + _blockRow2)) * width

                    ColumnOffset = 0
                    Do
                        ' Byte offset of the pixel column; e.g. _blockColumn 8 and ColumnOffset 2
                        ' give column 10 and offset 30, and with _blockRow 3 and _blockRow2 4 the
                        ' sa read is _primaryData(30 + 7 * width + b).
                        color = (_blockColumn + ColumnOffset) * 3

                        For b = 0 To 2
                            ' Each column of the block is tested against the width.
                            ' _sampleIndex still advances when a read is skipped, so sample
                            ' positions stay fixed.
                            If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                                sa(_sampleIndex) = _primaryData(color + off + b)
                                ' A band is read only when the height passes that band's start
                                ' row.
                                If _outputBitmap.Size.Height > 8 Then sb(_sampleIndex) = _primaryData(color + off2 + b)
                                If _outputBitmap.Size.Height > 16 Then sc(_sampleIndex) = _primaryData(color + off3 + b)
                                If _outputBitmap.Size.Height > 24 Then sd(_sampleIndex) = _primaryData(color + off4 + b)
                                ' Without _useAlternateSource, se to sh take bands four to seven
                                ' of _primaryData; with it, they take the first four bands of
                                ' _secondaryData.
                                If _useAlternateSource = False Then
                                    If _outputBitmap.Size.Height > 32 Then se(_sampleIndex) = _primaryData(color + off5 + b)
                                    If _outputBitmap.Size.Height > 40 Then sf(_sampleIndex) = _primaryData(color + off6 + b)
                                    If _outputBitmap.Size.Height > 48 Then sg(_sampleIndex) = _primaryData(color + off7 + b)
                                    If _outputBitmap.Size.Height > 56 Then sh(_sampleIndex) = _primaryData(color + off8 + b)
                                Else
                                    se(_sampleIndex) = _secondaryData(color + off + b)
                                    If _outputBitmap.Size.Height > 8 Then sf(_sampleIndex) = _secondaryData(color + off2 + b)
                                    If _outputBitmap.Size.Height > 16 Then sg(_sampleIndex) = _secondaryData(color + off3 + b)
                                    If _outputBitmap.Size.Height > 24 Then sh(_sampleIndex) = _secondaryData(color + off4 + b)
                                End If
                            End If
                            _sampleIndex += 1
                        Next b

                        ' t1 to t8 equal off to off8, so these reads repeat the first triple's
                        ' bytes into the next three sample slots.
                        For b = 0 To 2
                            If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                                sa(_sampleIndex) = _primaryData(color + t1 + b)
                                If _outputBitmap.Size.Height > 8 Then sb(_sampleIndex) = _primaryData(color + t2 + b)
                                If _outputBitmap.Size.Height > 16 Then sc(_sampleIndex) = _primaryData(color + t3 + b)
                                If _outputBitmap.Size.Height > 24 Then sd(_sampleIndex) = _primaryData(color + t4 + b)
                                If _useAlternateSource = False Then
                                    If _outputBitmap.Size.Height > 32 Then se(_sampleIndex) = _primaryData(color + t5 + b)
                                    If _outputBitmap.Size.Height > 40 Then sf(_sampleIndex) = _primaryData(color + t6 + b)
                                    If _outputBitmap.Size.Height > 48 Then sg(_sampleIndex) = _primaryData(color + t7 + b)
                                    If _outputBitmap.Size.Height > 56 Then sh(_sampleIndex) = _primaryData(color + t8 + b)
                                Else
                                    se(_sampleIndex) = _secondaryData(color + t1 + b)
                                    If _outputBitmap.Size.Height > 8 Then sf(_sampleIndex) = _secondaryData(color + t2 + b)
                                    If _outputBitmap.Size.Height > 16 Then sg(_sampleIndex) = _secondaryData(color + t3 + b)
                                    If _outputBitmap.Size.Height > 24 Then sh(_sampleIndex) = _secondaryData(color + t4 + b)
                                End If
                            End If
                            _sampleIndex += 1
                        Next b

                        ColumnOffset += 1
                    Loop While ColumnOffset <= 7
                    _blockRow2 += 4
                Loop While _blockRow2 <= 7
                _blockColumn += 8
            Loop While _blockColumn <= 319
            ' Counting down puts the _blockRow 3 rows in the first 3840 samples and the _blockRow
            ' 0 rows in the last 3840.
            _blockRow -= 1
        Loop While _blockRow >= 0

        ' The 255 is stamped before the lookup, so it is mapped too; _markerPosition moves one
        ' slot per call until it reaches 16000.
        sa(_markerPosition) = 255
        If _markerPosition < 16000 Then _markerPosition += 1
        ' Every slot is replaced by _lookupTable at its current value, including skipped columns
        ' and slots past 15359, which are still 0 since the arrays are new each call.
        For _blockRow = 0 To 16384
            sa(_blockRow) = _lookupTable(sa(_blockRow))
            sb(_blockRow) = _lookupTable(sb(_blockRow))
            sc(_blockRow) = _lookupTable(sc(_blockRow))
            sd(_blockRow) = _lookupTable(sd(_blockRow))
            se(_blockRow) = _lookupTable(se(_blockRow))
            sf(_blockRow) = _lookupTable(sf(_blockRow))
            sg(_blockRow) = _lookupTable(sg(_blockRow))
            sh(_blockRow) = _lookupTable(sh(_blockRow))
        Next _blockRow

        ' Planes 0 to 11 are zeroed for every slot, because both packing paths build bytes by
        ' adding.
        ColumnOffset = 0
        Do
            _blockRow2 = 0
            Do
                _bitPlanes(_blockRow2, ColumnOffset) = 0
                _blockRow2 += 1
            Loop While _blockRow2 <= 16384
            ColumnOffset += 1
        Loop While ColumnOffset <= 11

        s = 0
        b = 0

        ' Without BackupCheck only plane 0 is filled by thresholding, and planes 1 to 10 stay
        ' zero.
        If BackupCheck.Checked = True Then

            _blockRow2 = 0
            Do
                b = 0
                Do
                    s = 0
                    ' s is 2 to the power b, selecting bit b of each band's value.
                    If b = 0 Then s = 1
                    If b = 1 Then s = 2
                    If b = 2 Then s = 4
                    If b = 3 Then s = 8
                    If b = 4 Then s = 16
                    If b = 5 Then s = 32
                    If b = 6 Then s = 64
                    If b = 7 Then s = 128
                    If b = 8 Then s = 256
                    If b = 9 Then s = 512
                    If b = 10 Then s = 1024

                    ' Band k adds 2^k, so plane b of a sample is a byte whose bit k is bit b of
                    ' band k; e.g. sa = 5 and sc = 1 give plane 0 = 1 + 4 = 5 and plane 2 = 1.
                    If sa(_blockRow2) And s Then _bitPlanes(_blockRow2, b) = _bitPlanes(_blockRow2, b) + 1
                    If sb(_blockRow2) And s Then _bitPlanes(_blockRow2, b) = _bitPlanes(_blockRow2, b) + 2
                    If sc(_blockRow2) And s Then _bitPlanes(_blockRow2, b) = _bitPlanes(_blockRow2, b) + 4
                    If sd(_blockRow2) And s Then _bitPlanes(_blockRow2, b) = _bitPlanes(_blockRow2, b) + 8

                    If se(_blockRow2) And s Then _bitPlanes(_blockRow2, b) = _bitPlanes(_blockRow2, b) + 16
                    If sf(_blockRow2) And s Then _bitPlanes(_blockRow2, b) = _bitPlanes(_blockRow2, b) + 32
                    If sg(_blockRow2) And s Then _bitPlanes(_blockRow2, b) = _bitPlanes(_blockRow2, b) + 64
                    If sh(_blockRow2) And s Then _bitPlanes(_blockRow2, b) = _bitPlanes(_blockRow2, b) + 128
                    b += 1
                Loop While b <= 10
                _blockRow2 += 1
            Loop While _blockRow2 <= 15360

            ' Skips the thresholded write and goes straight to the eleven-plane writer.
            GoTo endit
        End If

        _blockRow2 = 0
        Do
            ' A band sets its bit only when its looked-up value is over 50, giving one mask byte
            ' per sample with band k at bit k.
            If sa(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 1
            If sb(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 2
            If sc(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 4
            If sd(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 8
            If se(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 16
            If sf(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 32
            If sg(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 64
            If sh(_blockRow2) > 50 Then _bitPlanes(_blockRow2, 0) = _bitPlanes(_blockRow2, 0) + 128
            _blockRow2 += 1
        Loop While _blockRow2 <= 16383
        ' Zeroing keeps the space to the left of each copied run at 0.
        Array.Clear(_outputBuffer, 0, _outputBuffer.Length)

        b = 0
        ' Four runs of width × 4 samples, starting at 0, 2048, 4096 and 6144, are shifted by 2048
        ' − width × 4 so each ends at its segment's last byte; width 320 gives a shift of 768, so
        ' samples 0 to 1279 land at 768 to 2047.
        For _blockColumn = 0 To _outputBitmap.Size.Width * 4 - 1
            _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), b) = _bitPlanes(_blockColumn, b)
        Next _blockColumn
        For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 + 2048 - 1
            _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), b) = _bitPlanes(_blockColumn, b)
        Next _blockColumn
        For _blockColumn = 4096 To _outputBitmap.Size.Width * 4 + 4096 - 1
            _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), b) = _bitPlanes(_blockColumn, b)
        Next _blockColumn
        For _blockColumn = 6144 To _outputBitmap.Size.Width * 4 + 6144 - 1
            _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), b) = _bitPlanes(_blockColumn, b)
        Next _blockColumn
        b = 0
        _blockRow = 0

        Do
            ' After these 16384 bytes the code falls through to endit, so this path also writes
            ' the eleven planes, ten of them zero.
            _outputStream.WriteByte(_outputBuffer(_blockRow, b))
            _blockRow += 1
        Loop While _blockRow <= 16383

endit:
        Dim fff As Integer = 0

        ' Eleven planes × four runs × 4096 bytes = 180224 bytes.
        For b = 0 To 10
            _sampleIndex = 0
            _blockRow = 0
            Do
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, b))
                ' The index stops at 3840, so this run writes samples 0 to 3839 and then sample
                ' 3840 another 256 times; the later runs do the same for 3840 to 7679, 7680 to
                ' 11519 and 11520 to 15359, padding with the sample at 7680, 11520 or 15360.
                If _sampleIndex < 3840 Then _sampleIndex += 1
                fff += 1
                _blockRow += 1
            Loop While _blockRow <= 4095
            _sampleIndex = 3840
            _blockRow = 0
            Do
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, b))
                If _sampleIndex < 7680 Then _sampleIndex += 1
                fff += 1
                _blockRow += 1
            Loop While _blockRow <= 4095
            _sampleIndex = 7680
            _blockRow = 0
            Do
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, b))
                If _sampleIndex < 11520 Then _sampleIndex += 1
                fff += 1
                _blockRow += 1
            Loop While _blockRow <= 4095
            _sampleIndex = 11520
            _blockRow = 0
            Do
                _outputStream.WriteByte(_bitPlanes(_sampleIndex, b))
                If _sampleIndex < 15360 Then _sampleIndex += 1
                fff += 1
                _blockRow += 1
            Loop While _blockRow <= 4095
        Next b
        ' The title shows only the plane bytes counted by fff, implicitly converted to text; the
        ' 16384 thresholded bytes are not included.
        Me.Text = fff

        ' An exception from a stream write leaves _finished unchanged.
        _finished = True
    End Sub
End Class
