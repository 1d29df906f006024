' Loads an image and shows a color-inverted copy of it in PointerPictureBox. It also converts
' _sourceBitmap into bit-plane bytes that it writes to _outputStream. The export samples up to
' 512×128 pixels into eight 16-row bands through _lookupTable. It packs one bit from each band
' into one byte per sample and right-aligns each 2048-sample segment by the bitmap width.
' BackupCheck chooses between eleven planes, each taken from one bit of the looked-up value, and a
' single plane taken by testing that value against 50.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

    Private Sub LoadAndInvertImage()
        ' The file path is what SettingKeys.bem returns for the given string, and the file must be
        ' an image that Bitmap can open.
        Dim board As New Bitmap(SettingKeys.bem("kZLK" & ChrW(17) & "]RO"))
        Dim BoardData As System.Drawing.Imaging.BitmapData
        Dim BoardPxFormat As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
        Dim rect As Rectangle = New Rectangle(0, 0, board.Width, board.Height)
        ' Locking as Format24bppRgb gives 3 bytes per pixel whatever the file's own format, and
        ' the step-3 loop below relies on that; Stride can exceed Width*3 because rows are padded.
        BoardData = board.LockBits(rect, Imaging.ImageLockMode.ReadWrite, BoardPxFormat)
        Dim BoardPtr As IntPtr = BoardData.Scan0
        Dim ByteCount As Integer = BoardData.Stride * board.Height
        Dim intbuffer(0 To ByteCount - 1) As Byte
        System.Runtime.InteropServices.Marshal.Copy(BoardPtr, intbuffer, 0, ByteCount)

        '' invert colors
        For y As Integer = 0 To board.Height - 1
            ' Walks only the pixel bytes of row y and skips the row's padding: with Width 10 and
            ' Stride 32, row 0 covers bytes 0 to 29 and leaves 30 and 31 unchanged.
            For i As Integer = y * BoardData.Stride To y * BoardData.Stride + board.Width * 3 - 1 Step 3
                ' XOR with 255 turns each channel value v into 255 - v, so 200 becomes 55.
                intbuffer(i + 0) = intbuffer(i + 0) Xor Convert.ToByte(255)
                intbuffer(i + 1) = intbuffer(i + 1) Xor Convert.ToByte(255)
                intbuffer(i + 2) = intbuffer(i + 2) Xor Convert.ToByte(255)
            Next
        Next

        ' The inverted bytes reach the bitmap only through this copy-back, which must happen
        ' before UnlockBits makes the pointer invalid.
        System.Runtime.InteropServices.Marshal.Copy(intbuffer, 0, BoardPtr, ByteCount)
        board.UnlockBits(BoardData)
        ' The PictureBox gets its own copy, so board can be disposed two lines below while the
        ' control keeps a usable image.
        PointerPictureBox.Image = New Bitmap(board)
        PointerPictureBox.Refresh()
        board.Dispose()
    End Sub


    Public Function ExportDitheredBitmap()


        ' Bitmap is a class, so both fields now name the same object, and the lock below applies
        ' to _sourceBitmap.
        _outputBitmap = _sourceBitmap

        Dim pictureData As System.Drawing.Imaging.BitmapData
        Dim PictureBoxPxFormat As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
        Dim rect As Rectangle = New Rectangle(0, 0, _outputBitmap.Width, _outputBitmap.Height)
        ' Only the first byte of each 3-byte pixel, the blue channel in this layout, is sampled
        ' below.
        pictureData = _outputBitmap.LockBits(rect, Imaging.ImageLockMode.ReadWrite, PictureBoxPxFormat)
        Dim PicturePtr As IntPtr = pictureData.Scan0
        Dim count As Integer = pictureData.Stride * _outputBitmap.Height
        Dim intbuffer(0 To count - 1) As Byte
        System.Runtime.InteropServices.Marshal.Copy(PicturePtr, intbuffer, 0, count)

        ColumnOffset = 0
        _blockRow = 0
        _sampleIndex = 0
        ' ARRAYk holds band k, which is image rows 16k to 16k+15, so the eight bands cover rows 0
        ' to 127; an entry whose pixel lies outside the bitmap stays 0.
        Dim ARRAY0(8192), ARRAY1(8192), ARRAY2(8192), ARRAY3(8192) As Short
        Dim ARRAY4(8192), ARRAY5(8192), ARRAY6(8192), ARRAY7(8192) As Short


        ' Row length in bytes. Being a Short, it overflows once the stride passes 32767.
        Dim rowStride As Short = pictureData.Stride
        ' The loops visit 4×64×4×8 = 8192 positions, and _sampleIndex = _blockRow*2048 +
        ' (_blockColumn/8)*32 + (_blockRow2/4)*8 + ColumnOffset; for example, 1, 8, 4 and 2 give
        ' 2090. Columns from 512 and rows from 128 are never read.
        For _blockRow = 0 To 3
            For _blockColumn = 0 To 511 Step 8
                For _blockRow2 = 0 To 15 Step 4
                    For ColumnOffset = 0 To 7

                        Dim disx, disy As Short
                        ' disx is the byte offset of column x in a row, and disy runs from 0 to
                        ' 15. Each band reads row (band start + 15 - disy), so disy 0 takes the
                        ' band's bottom row.
                        disx = (_blockColumn + ColumnOffset) * 3
                        disy = _blockRow + _blockRow2

                        If _blockColumn + ColumnOffset < _outputBitmap.Size.Width Then
                            If _outputBitmap.Size.Height > 15 - disy Then
                                ' Example: with disx 30 (column 10) and disy 5, ARRAY0 reads row
                                ' 10 and ARRAY1 reads row 26.
                                ARRAY0(_sampleIndex) = _lookupTable(intbuffer(disx + (15 - disy) * rowStride))
                            End If

                            If _outputBitmap.Size.Height > 31 - disy Then
                                ARRAY1(_sampleIndex) = _lookupTable(intbuffer(disx + (31 - disy) * rowStride))
                            End If

                            If _outputBitmap.Size.Height > 47 - disy Then
                                ARRAY2(_sampleIndex) = _lookupTable(intbuffer(disx + (47 - disy) * rowStride))
                            End If

                            If _outputBitmap.Size.Height > 63 - disy Then
                                ARRAY3(_sampleIndex) = _lookupTable(intbuffer(disx + (63 - disy) * rowStride))
                            End If

                            If _outputBitmap.Size.Height > 79 - disy Then
                                ARRAY4(_sampleIndex) = _lookupTable(intbuffer(disx + (79 - disy) * rowStride))
                            End If
                            If _outputBitmap.Size.Height > 95 - disy Then
                                ARRAY5(_sampleIndex) = _lookupTable(intbuffer(disx + (95 - disy) * rowStride))
                            End If
                            If _outputBitmap.Size.Height > 111 - disy Then
                                ARRAY6(_sampleIndex) = _lookupTable(intbuffer(disx + (111 - disy) * rowStride))
                            End If

                            If _outputBitmap.Size.Height > 127 - disy Then
                                ARRAY7(_sampleIndex) = _lookupTable(intbuffer(disx + (127 - disy) * rowStride))
                            End If
                        End If


                        ' The index advances even for skipped pixels, so each entry keeps its
                        ' fixed position. When the width is a multiple of 8, only the first
                        ' Width*4 entries of each 2048-entry segment are filled.
                        _sampleIndex += 1
                    Next
                Next

            Next
        Next
        ' Nothing is copied back before unlocking, so the bitmap's pixels stay unchanged.
        _outputBitmap.UnlockBits(pictureData)

        ' The planes below are built by adding to these entries, so they must start at 0.
        For ColumnOffset = 0 To 11
            For _blockRow2 = 0 To 8191
                _bitPlanes(_blockRow2, ColumnOffset) = 0
            Next
        Next

        Dim bit As Integer = 0
        Dim row As Integer = 0


        If (BackupCheck.Checked = True) Then

            For _blockRow2 = 0 To 8191
                For row = 0 To 10
                    bit = 0

                    ' Planes 0 to 10 use the masks 1, 2, 1024, 4, 8, 512, 16, 256, 32, 128 and 64,
                    ' so plane order does not follow bit order.
                    If row = 0 Then bit = 1
                    If row = 1 Then bit = 2
                    If row = 2 Then bit = 1024
                    If row = 3 Then bit = 4
                    If row = 4 Then bit = 8
                    If row = 5 Then bit = 512
                    If row = 6 Then bit = 16
                    If row = 7 Then bit = 256
                    If row = 8 Then bit = 32
                    If row = 9 Then bit = 128
                    If row = 10 Then bit = 64

                    ' Band k adds 2^k when the plane's bit is set, so each entry stays within 0 to
                    ' 255. For example, if ARRAY0 and ARRAY3 have bit 1024 set, plane 2 gets 1 + 8
                    ' = 9.
                    If (ARRAY0(_blockRow2) And bit) Then _bitPlanes(_blockRow2, row) += 1
                    If (ARRAY1(_blockRow2) And bit) Then _bitPlanes(_blockRow2, row) += 2
                    If (ARRAY2(_blockRow2) And bit) Then _bitPlanes(_blockRow2, row) += 4
                    If (ARRAY3(_blockRow2) And bit) Then _bitPlanes(_blockRow2, row) += 8
                    If (ARRAY4(_blockRow2) And bit) Then _bitPlanes(_blockRow2, row) += 16

                    If (ARRAY5(_blockRow2) And bit) Then _bitPlanes(_blockRow2, row) += 32
                    If (ARRAY6(_blockRow2) And bit) Then _bitPlanes(_blockRow2, row) += 64
                    If (ARRAY7(_blockRow2) And bit) Then _bitPlanes(_blockRow2, row) += 128
                Next

            Next

            For row = 0 To 10
                For _blockColumn = 0 To 8191
                    _outputBuffer(_blockColumn, row) = 0
                Next

                For _blockColumn = 0 To _outputBitmap.Size.Width * 4 - 1
                    ' Each 2048-sample segment is right-aligned: with width 128, 512 entries
                    ' are copied from 0..511 to 1536..2047. Width must not exceed 512, or the
                    ' shift goes negative. Entries left of the shift are not written here and
                    ' were cleared to 0 above.
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), row) = _bitPlanes(_blockColumn, row)
                Next

                ' The same shift applies to the later segments: with width 128, entries 2048 to
                ' 2559 land at 3584 to 4095.
                For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 + 2048 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), row) = _bitPlanes(_blockColumn, row)
                Next

                For _blockColumn = 4096 To _outputBitmap.Size.Width * 4 + 4096 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), row) = _bitPlanes(_blockColumn, row)
                Next

                For _blockColumn = 6144 To _outputBitmap.Size.Width * 4 + 6144 - 1
                    _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), row) = _bitPlanes(_blockColumn, row)
                Next

            Next

            ' Writes 11×8192 bytes, plane by plane, starting with plane 0.
            For row = 0 To 10
                For _blockRow = 0 To 8191
                    _outputStream.WriteByte(_outputBuffer(_blockRow, row))
                Next
            Next

        Else

            ' Band k sets bit k of the plane-0 byte when its looked-up value exceeds 50;
            ' out-of-image entries are 0 and so set no bit.
            For _blockRow2 = 0 To 8191
                If (ARRAY0(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 1
                End If
                If (ARRAY1(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 2
                End If
                If (ARRAY2(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 4
                End If
                If (ARRAY3(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 8
                End If
                If (ARRAY4(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 16
                End If
                If (ARRAY5(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 32
                End If
                If (ARRAY6(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 64
                End If
                If (ARRAY7(_blockRow2) > 50) Then
                    _bitPlanes(_blockRow2, 0) += 128
                End If
            Next
            row = 0
            For _blockColumn = 0 To 8191
                _outputBuffer(_blockColumn, row) = 0
            Next

            For _blockColumn = 0 To _outputBitmap.Size.Width * 4 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), row) = _bitPlanes(_blockColumn, row)
            Next

            For _blockColumn = 2048 To _outputBitmap.Size.Width * 4 + 2048 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), row) = _bitPlanes(_blockColumn, row)
            Next

            For _blockColumn = 4096 To _outputBitmap.Size.Width * 4 + 4096 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), row) = _bitPlanes(_blockColumn, row)
            Next

            For _blockColumn = 6144 To _outputBitmap.Size.Width * 4 + 6144 - 1
                _outputBuffer(_blockColumn + (2048 - _outputBitmap.Size.Width * 4), row) = _bitPlanes(_blockColumn, row)
            Next


            row = 0
            _blockRow = 0
            ' Only plane 0 is written, as 8192 bytes.
            For _blockRow = 0 To 8191
                _outputStream.WriteByte(_outputBuffer(_blockRow, row))
            Next

        End If
        ' Set after every byte of the chosen branch has been written.
        _finished = True
    End Function


End Class
