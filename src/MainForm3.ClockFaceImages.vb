' Builds picture layers for the slots of the current page. For each slot of kind 2 it makes a
' bitmap the size of the slot and can scale an image file into it. It then pastes that bitmap's
' non-black pixels into a whole-frame byte array at the slot's position. _renderMode chooses the
' array: 0 writes _primaryData, 1 _secondaryData, 2 _bufferC, 3 _bufferD, and any other value
' writes nothing. Slot geometry comes from the edge tables indexed by panel, _currentPage2 and
' slot, and the arrays are read as rows of _sourceBitmap.Width times 3 bytes. Any exception ends
' the pass quietly, keeping the slots already pasted, and the Object result is never set, so
' callers get Nothing.
Partial Public NotInheritable Class MainForm3
    Inherits System.Windows.Forms.Form

#Region " Script Structure "

#End Region

    ''' <summary>
    ''' The four mode blocks below differ only in the array they write, so the steps are explained
    ''' once on the mode 0 block.
    ''' </summary>
    Public Function BuildOutputImages() As Object
        Try

            ' Both scratch bitmaps take the selected slot's extent: (right*s - left*s)\s equals
            ' right minus left for whole-number inputs, e.g. (140*2 - 40*2)\2 = 100. A scale of
            ' zero makes the integer division throw, and the Catch then ends the method before any
            ' slot is built.
            _scratchBitmap02 = New Bitmap((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2 - _leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) \ _scaleX2, (_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2 - _originY(panel, _currentPage2, _selectedSlot) * _scaleY2) \ _scaleY2, Imaging.PixelFormat.Format24bppRgb)
            _scratchBitmap03 = New Bitmap((_rightEdge(panel, _currentPage2, _selectedSlot) * _scaleX2 - _leftEdge(panel, _currentPage2, _selectedSlot) * _scaleX2) \ _scaleX2, (_bottomEdge(panel, _currentPage2, _selectedSlot) * _scaleY2 - _originY(panel, _currentPage2, _selectedSlot) * _scaleY2) \ _scaleY2, Imaging.PixelFormat.Format24bppRgb)

            ' Mode 0 pastes into _primaryData. Each mode test is a separate If, so exactly one
            ' block runs for 0 to 3.
            If _renderMode = 0 Then
                ' The loop counter is the field _frameIndex3, not a local, so other members see
                ' the slot being built while this runs, and the field holds 11 once the loop
                ' finishes.
                For _frameIndex3 = 1 To 10
                    ' Only slots of kind 2 get a layer. Slots of any other kind leave the
                    ' destination array untouched.
                    If _cellKinds(panel, _currentPage2, _frameIndex3) = 2 Then
                        ' Slot width and height in pixels, e.g. left 40 and right 140 give 100.
                        ' They are stored as Int16, so the difference must fit that range.
                        Dim target As Int16 = _rightEdge(panel, _currentPage2, _frameIndex3) - _leftEdge(panel, _currentPage2, _frameIndex3)
                        Dim target2 As Int16 = _bottomEdge(panel, _currentPage2, _frameIndex3) - _originY(panel, _currentPage2, _frameIndex3)
                        ' The cell bitmap uses the same 24bpp format that LockBits asks for below,
                        ' so its bytes are three per pixel in blue, green, red order.
                        Dim image As New Bitmap(target, target2, Imaging.PixelFormat.Format24bppRgb)
                        ' An image is drawn only when the slot's flag is True, its file name is
                        ' non-empty and the built path exists. Otherwise the cell bitmap is pasted
                        ' as created.
                        If _boolGrid02(panel, _currentPage2, _frameIndex3) = True Then
                            If Not _imageFileName(panel, _currentPage2, _frameIndex3) = "" Then
                                ' The full path is a SettingKeys.bem-decoded prefix, then the
                                ' slot's file name, then a decoded suffix. The identical
                                ' expression on the next line must stay in step with this test.
                                If IO.File.Exists(SettingKeys.bem("]PM[ZM\" & ChrW(16)) + _imageFileName(panel, _currentPage2, _frameIndex3) + SettingKeys.bem(ChrW(17) & "]RO")) Then
                                    ' The loaded file replaces whatever _scratchBitmap02 held. A
                                    ' Bitmap opened from a file keeps that file open until it is
                                    ' disposed below.
                                    _scratchBitmap02 = New Bitmap(SettingKeys.bem("]PM[ZM\" & ChrW(16)) + _imageFileName(panel, _currentPage2, _frameIndex3) + SettingKeys.bem(ChrW(17) & "]RO"))
                                    ' Images wider or taller than 1024 pixels are skipped, so the
                                    ' slot stays as created. The loaded bitmap is still disposed
                                    ' after the size checks.
                                    If _scratchBitmap02.Width <= 1024 Then
                                        If _scratchBitmap02.Height <= 1024 Then
                                            Dim g As Graphics = Graphics.FromImage(image)
                                            ' VB's / divides in floating point, so v and h are
                                            ' true ratios, e.g. a 100-pixel slot and a 50-pixel
                                            ' image give v = 2, stretching the image to fill the
                                            ' slot exactly.
                                            Dim v As Single = (image.Width / _scratchBitmap02.Width)
                                            Dim h As Single = (image.Height / _scratchBitmap02.Height)
                                            g.ResetTransform()
                                            g.ScaleTransform(v, h)
                                            Dim hspv6 As Single = (image.Width / _scratchBitmap02.Width * (image.Width / _scratchBitmap02.Width))
                                            Dim hspv7 As Single = (image.Height / _scratchBitmap02.Height * (image.Height / _scratchBitmap02.Height))
                                            ' Drawing at (v, h) in scaled space lands at (v*v,
                                            ' h*h) on the bitmap. Appending a translation of minus
                                            ' those squares moves it back to (0, 0), e.g. v = 2:
                                            ' draw at 2, scaled to 4, translated by -4.
                                            g.TranslateTransform(-hspv6, -hspv7, Drawing2D.MatrixOrder.Append)
                                            g.DrawImage(_scratchBitmap02, v, h)
                                            g.Dispose()
                                        End If
                                    End If
                                    ' Disposing here releases the file whether or not the size
                                    ' checks let it be drawn.
                                    _scratchBitmap02.Dispose()
                                Else

                                End If
                            End If
                        End If
                        Dim sc As Integer = 0
                        Dim sy As Integer = 0
                        Dim ps As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                        Dim rect As New Rectangle(0, 0, image.Width, image.Height)
                        ' The whole bitmap is locked in the same 24bpp format, so the bytes at
                        ' Scan0 follow GDI+'s row layout with each row padded to a multiple of 4
                        ' bytes.
                        Dim data As Imaging.BitmapData = image.LockBits(rect, Imaging.ImageLockMode.ReadWrite, ps)
                        Dim pointer As IntPtr = data.Scan0
                        ' A row of 3*W bytes needs W Mod 4 padding bytes to reach a multiple of 4,
                        ' so this is stride times height, e.g. W = 10, H = 5: 30 + 2 = 32 bytes
                        ' per row, 160 in all.
                        Dim use1 As Integer = (image.Width * image.Height * 3 + (image.Width Mod 4) * image.Height)
                        Dim bts1(use1 - 1) As Byte
                        ' Copies every locked byte, padding included, into bts1, which the paste
                        ' loop below reads.
                        System.Runtime.InteropServices.Marshal.Copy(pointer, bts1, 0, use1)
                        System.Runtime.InteropServices.Marshal.Copy(bts1, 0, pointer, use1)
                        image.UnlockBits(data)
                        Dim x2 As Integer = 0
                        Dim y2 As Integer = 0
                        ' Destination bounds in the full frame. Columns are byte offsets (pixel
                        ' times 3) ending at the last byte before the right edge, and rows end one
                        ' before the bottom edge.
                        Dim use As Integer = (_rightEdge(panel, _currentPage2, _frameIndex3) * 3) - 1
                        Dim use2 As Integer = _bottomEdge(panel, _currentPage2, _frameIndex3) - 1
                        ' Rows run from _originY to _bottomEdge - 1 and columns from _leftEdge to
                        ' _rightEdge - 1, the same count as the cell bitmap's height and width.
                        ' For example, left 5 and right 8 give i2 = 15, 18, 21.
                        For i = _originY(panel, _currentPage2, _frameIndex3) To use2
                            For i2 = (_leftEdge(panel, _currentPage2, _frameIndex3) * 3) To use Step 3
                                ' ga is the cell pixel's byte offset. x2 carries the column bytes
                                ' plus the padding from earlier rows, so ga equals y2 * stride +
                                ' column * 3.
                                Dim ga As Integer = x2 + (y2 * image.Width * 3)
                                ' A pixel whose three bytes are all zero counts as transparent:
                                ' the destination keeps its existing colour there, and any other
                                ' pixel overwrites it.
                                If bts1(ga + 0) > 0 Or bts1(ga + 1) > 0 Or bts1(ga + 2) > 0 Then
                                    ' The destination is addressed with an unpadded row of
                                    ' _sourceBitmap.Width * 3 bytes, so the array must have that
                                    ' layout and cover the slot's rectangle.
                                    Dim gat As Integer = i2 + (i * _sourceBitmap.Width * 3)
                                    ' The bytes are copied in the bitmap's own blue, green, red
                                    ' order, with no channel swap.
                                    _primaryData(gat + 0) = bts1(ga + 0)
                                    _primaryData(gat + 1) = bts1(ga + 1)
                                    _primaryData(gat + 2) = bts1(ga + 2)
                                End If
                                x2 += 3
                            Next
                            y2 += 1
                            ' Restarting x2 at (W Mod 4) * y2 adds one row's padding per row done,
                            ' e.g. W = 10 starts row 3 at 6, and with y2 * 30 that gives offset 96
                            ' = 3 * 32.
                            x2 = ((image.Width Mod 4) * y2)
                        Next
                        ' The cell bitmap is disposed each time, so only the destination array
                        ' keeps the slot's pixels.
                        image.Dispose()
                    End If
                Next
            End If
            ' Mode 1 runs the same steps as mode 0 and pastes into _secondaryData instead.
            If _renderMode = 1 Then
                For _frameIndex3 = 1 To 10
                    ' As in mode 0, only kind-2 slots of the current page are drawn, in slot order
                    ' 1 to 10, so a later slot overwrites an earlier one where their rectangles
                    ' overlap.
                    If _cellKinds(panel, _currentPage2, _frameIndex3) = 2 Then
                        Dim target As Int16 = _rightEdge(panel, _currentPage2, _frameIndex3) - _leftEdge(panel, _currentPage2, _frameIndex3)
                        Dim target2 As Int16 = _bottomEdge(panel, _currentPage2, _frameIndex3) - _originY(panel, _currentPage2, _frameIndex3)
                        Dim background As New Bitmap(target, target2, Imaging.PixelFormat.Format24bppRgb)
                        If _boolGrid02(panel, _currentPage2, _frameIndex3) = True Then
                            If Not _imageFileName(panel, _currentPage2, _frameIndex3) = "" Then
                                If IO.File.Exists(SettingKeys.bem("]PM[ZM\" & ChrW(16)) + _imageFileName(panel, _currentPage2, _frameIndex3) + SettingKeys.bem(ChrW(17) & "]RO")) Then
                                    _scratchBitmap02 = New Bitmap(SettingKeys.bem("]PM[ZM\" & ChrW(16)) + _imageFileName(panel, _currentPage2, _frameIndex3) + SettingKeys.bem(ChrW(17) & "]RO"))
                                    If _scratchBitmap02.Width <= 1024 Then
                                        If _scratchBitmap02.Height <= 1024 Then
                                            Dim g As Graphics = Graphics.FromImage(background)
                                            Dim v As Single = (background.Width / _scratchBitmap02.Width)
                                            Dim h As Single = (background.Height / _scratchBitmap02.Height)
                                            g.ResetTransform()
                                            g.ScaleTransform(v, h)
                                            Dim hspv6 As Single = (background.Width / _scratchBitmap02.Width * (background.Width / _scratchBitmap02.Width))
                                            Dim hspv7 As Single = (background.Height / _scratchBitmap02.Height * (background.Height / _scratchBitmap02.Height))
                                            g.TranslateTransform(-hspv6, -hspv7, Drawing2D.MatrixOrder.Append)
                                            g.DrawImage(_scratchBitmap02, v, h)
                                            g.Dispose()
                                        End If
                                    End If
                                    ' The loaded image is released before the pixel copy, whether
                                    ' or not it passed the 1024-pixel limits.
                                    _scratchBitmap02.Dispose()
                                Else

                                End If
                            End If
                        End If
                        Dim sc As Integer = 0
                        Dim sy As Integer = 0
                        Dim ps As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                        Dim rect As New Rectangle(0, 0, background.Width, background.Height)
                        Dim data As Imaging.BitmapData = background.LockBits(rect, Imaging.ImageLockMode.ReadWrite, ps)
                        Dim pointer As IntPtr = data.Scan0
                        ' The byte count again comes from the padded-stride rule, so ga and bts1
                        ' stay in range for any width.
                        Dim use1 As Integer = (background.Width * background.Height * 3 + (background.Width Mod 4) * background.Height)
                        Dim bts1(use1 - 1) As Byte
                        System.Runtime.InteropServices.Marshal.Copy(pointer, bts1, 0, use1)
                        System.Runtime.InteropServices.Marshal.Copy(bts1, 0, pointer, use1)
                        background.UnlockBits(data)
                        Dim x2 As Integer = 0
                        Dim y2 As Integer = 0
                        Dim use As Integer = (_rightEdge(panel, _currentPage2, _frameIndex3) * 3) - 1
                        Dim use2 As Integer = _bottomEdge(panel, _currentPage2, _frameIndex3) - 1
                        For i = _originY(panel, _currentPage2, _frameIndex3) To use2
                            For i2 = (_leftEdge(panel, _currentPage2, _frameIndex3) * 3) To use Step 3
                                Dim ga As Integer = x2 + (y2 * background.Width * 3)
                                ' Black pixels of the cell are skipped here too, so _secondaryData
                                ' keeps its existing bytes under them.
                                If bts1(ga + 0) > 0 Or bts1(ga + 1) > 0 Or bts1(ga + 2) > 0 Then
                                    Dim gat As Integer = i2 + (i * _sourceBitmap.Width * 3)
                                    _secondaryData(gat + 0) = bts1(ga + 0)
                                    _secondaryData(gat + 1) = bts1(ga + 1)
                                    _secondaryData(gat + 2) = bts1(ga + 2)
                                End If
                                x2 += 3
                            Next
                            y2 += 1
                            x2 = ((background.Width Mod 4) * y2)
                        Next
                        background.Dispose()
                    End If
                Next
            End If
            ' Mode 2 uses the same steps and writes into _bufferC.
            If _renderMode = 2 Then
                For _frameIndex3 = 1 To 10
                    If _cellKinds(panel, _currentPage2, _frameIndex3) = 2 Then
                        Dim target As Int16 = _rightEdge(panel, _currentPage2, _frameIndex3) - _leftEdge(panel, _currentPage2, _frameIndex3)
                        Dim target2 As Int16 = _bottomEdge(panel, _currentPage2, _frameIndex3) - _originY(panel, _currentPage2, _frameIndex3)
                        Dim image2 As New Bitmap(target, target2, Imaging.PixelFormat.Format24bppRgb)
                        If _boolGrid02(panel, _currentPage2, _frameIndex3) = True Then
                            If Not _imageFileName(panel, _currentPage2, _frameIndex3) = "" Then
                                If IO.File.Exists(SettingKeys.bem("]PM[ZM\" & ChrW(16)) + _imageFileName(panel, _currentPage2, _frameIndex3) + SettingKeys.bem(ChrW(17) & "]RO")) Then
                                    _scratchBitmap02 = New Bitmap(SettingKeys.bem("]PM[ZM\" & ChrW(16)) + _imageFileName(panel, _currentPage2, _frameIndex3) + SettingKeys.bem(ChrW(17) & "]RO"))
                                    If _scratchBitmap02.Width <= 1024 Then
                                        If _scratchBitmap02.Height <= 1024 Then
                                            Dim g As Graphics = Graphics.FromImage(image2)
                                            Dim v As Single = (image2.Width / _scratchBitmap02.Width)
                                            Dim h As Single = (image2.Height / _scratchBitmap02.Height)
                                            g.ResetTransform()
                                            g.ScaleTransform(v, h)
                                            Dim hspv6 As Single = (image2.Width / _scratchBitmap02.Width * (image2.Width / _scratchBitmap02.Width))
                                            Dim hspv7 As Single = (image2.Height / _scratchBitmap02.Height * (image2.Height / _scratchBitmap02.Height))
                                            g.TranslateTransform(-hspv6, -hspv7, Drawing2D.MatrixOrder.Append)
                                            g.DrawImage(_scratchBitmap02, v, h)
                                            g.Dispose()
                                        End If
                                    End If
                                    _scratchBitmap02.Dispose()
                                Else

                                End If
                            End If
                        End If
                        Dim sc As Integer = 0
                        Dim sy As Integer = 0
                        Dim ps As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                        Dim rect As New Rectangle(0, 0, image2.Width, image2.Height)
                        Dim data As Imaging.BitmapData = image2.LockBits(rect, Imaging.ImageLockMode.ReadWrite, ps)
                        Dim pointer As IntPtr = data.Scan0
                        ' The buffer is sized as stride times height, the same rule as in mode 0.
                        Dim use1 As Integer = (image2.Width * image2.Height * 3 + (image2.Width Mod 4) * image2.Height)
                        Dim bts1(use1 - 1) As Byte
                        System.Runtime.InteropServices.Marshal.Copy(pointer, bts1, 0, use1)
                        System.Runtime.InteropServices.Marshal.Copy(bts1, 0, pointer, use1)
                        image2.UnlockBits(data)
                        Dim x2 As Integer = 0
                        Dim y2 As Integer = 0
                        Dim use As Integer = (_rightEdge(panel, _currentPage2, _frameIndex3) * 3) - 1
                        Dim use2 As Integer = _bottomEdge(panel, _currentPage2, _frameIndex3) - 1
                        For i = _originY(panel, _currentPage2, _frameIndex3) To use2
                            For i2 = (_leftEdge(panel, _currentPage2, _frameIndex3) * 3) To use Step 3
                                Dim ga As Integer = x2 + (y2 * image2.Width * 3)
                                If bts1(ga + 0) > 0 Or bts1(ga + 1) > 0 Or bts1(ga + 2) > 0 Then
                                    ' _bufferC is addressed with the same unpadded _sourceBitmap
                                    ' row width as the other destinations.
                                    Dim gat As Integer = i2 + (i * _sourceBitmap.Width * 3)
                                    _bufferC(gat + 0) = bts1(ga + 0)
                                    _bufferC(gat + 1) = bts1(ga + 1)
                                    _bufferC(gat + 2) = bts1(ga + 2)
                                End If
                                x2 += 3
                            Next
                            y2 += 1
                            x2 = ((image2.Width Mod 4) * y2)
                        Next
                        image2.Dispose()
                    End If
                Next
            End If
            ' Mode 3 uses the same steps and writes into _bufferD, the last of the four
            ' destinations.
            If _renderMode = 3 Then
                For _frameIndex3 = 1 To 10
                    If _cellKinds(panel, _currentPage2, _frameIndex3) = 2 Then
                        Dim target As Int16 = _rightEdge(panel, _currentPage2, _frameIndex3) - _leftEdge(panel, _currentPage2, _frameIndex3)
                        Dim target2 As Int16 = _bottomEdge(panel, _currentPage2, _frameIndex3) - _originY(panel, _currentPage2, _frameIndex3)
                        Dim image2 As New Bitmap(target, target2, Imaging.PixelFormat.Format24bppRgb)
                        If _boolGrid02(panel, _currentPage2, _frameIndex3) = True Then
                            If Not _imageFileName(panel, _currentPage2, _frameIndex3) = "" Then
                                If IO.File.Exists(SettingKeys.bem("]PM[ZM\" & ChrW(16)) + _imageFileName(panel, _currentPage2, _frameIndex3) + SettingKeys.bem(ChrW(17) & "]RO")) Then
                                    _scratchBitmap02 = New Bitmap(SettingKeys.bem("]PM[ZM\" & ChrW(16)) + _imageFileName(panel, _currentPage2, _frameIndex3) + SettingKeys.bem(ChrW(17) & "]RO"))
                                    If _scratchBitmap02.Width <= 1024 Then
                                        If _scratchBitmap02.Height <= 1024 Then
                                            Dim g As Graphics = Graphics.FromImage(image2)
                                            Dim v As Single = (image2.Width / _scratchBitmap02.Width)
                                            Dim h As Single = (image2.Height / _scratchBitmap02.Height)
                                            g.ResetTransform()
                                            g.ScaleTransform(v, h)
                                            Dim hspv6 As Single = (image2.Width / _scratchBitmap02.Width * (image2.Width / _scratchBitmap02.Width))
                                            Dim hspv7 As Single = (image2.Height / _scratchBitmap02.Height * (image2.Height / _scratchBitmap02.Height))
                                            g.TranslateTransform(-hspv6, -hspv7, Drawing2D.MatrixOrder.Append)
                                            g.DrawImage(_scratchBitmap02, v, h)
                                            g.Dispose()
                                        End If
                                    End If
                                    _scratchBitmap02.Dispose()
                                Else

                                End If
                            End If
                        End If
                        Dim sc As Integer = 0
                        Dim sy As Integer = 0
                        Dim ps As Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb
                        Dim rect As New Rectangle(0, 0, image2.Width, image2.Height)
                        Dim data As Imaging.BitmapData = image2.LockBits(rect, Imaging.ImageLockMode.ReadWrite, ps)
                        Dim pointer As IntPtr = data.Scan0
                        ' The padded-stride size again, matching the LockBits layout of image2.
                        Dim use1 As Integer = (image2.Width * image2.Height * 3 + (image2.Width Mod 4) * image2.Height)
                        Dim bts1(use1 - 1) As Byte
                        System.Runtime.InteropServices.Marshal.Copy(pointer, bts1, 0, use1)
                        System.Runtime.InteropServices.Marshal.Copy(bts1, 0, pointer, use1)
                        image2.UnlockBits(data)
                        Dim x2 As Integer = 0
                        Dim y2 As Integer = 0
                        Dim use As Integer = (_rightEdge(panel, _currentPage2, _frameIndex3) * 3) - 1
                        Dim use2 As Integer = _bottomEdge(panel, _currentPage2, _frameIndex3) - 1
                        For i = _originY(panel, _currentPage2, _frameIndex3) To use2
                            For i2 = (_leftEdge(panel, _currentPage2, _frameIndex3) * 3) To use Step 3
                                Dim ga As Integer = x2 + (y2 * image2.Width * 3)
                                If bts1(ga + 0) > 0 Or bts1(ga + 1) > 0 Or bts1(ga + 2) > 0 Then
                                    ' Non-black cell pixels land in _bufferD at row i and byte
                                    ' column i2 of the frame.
                                    Dim gat As Integer = i2 + (i * _sourceBitmap.Width * 3)
                                    _bufferD(gat + 0) = bts1(ga + 0)
                                    _bufferD(gat + 1) = bts1(ga + 1)
                                    _bufferD(gat + 2) = bts1(ga + 2)
                                End If
                                x2 += 3
                            Next
                            y2 += 1
                            ' Resetting x2 with the padding of the rows already done keeps ga at
                            ' the start of the next locked row.
                            x2 = ((image2.Width Mod 4) * y2)
                        Next
                        ' Disposing the cell bitmap ends the slot. Once the last slot is done,
                        ' _bufferD holds every kind-2 slot pasted in order.
                        image2.Dispose()
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Function

End Class
