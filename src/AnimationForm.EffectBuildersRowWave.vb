' Builds five horizontal distortion animations by redrawing every source frame one pixel row at a
' time. Each method first fills two per-row tables: _offsetY holds the horizontal shift and
' _scaleFactors holds the horizontal stretch. Then, for each index below _frameCount, it copies
' one row of _sourceFrames into the shared one-pixel-tall _stripBitmap and draws it into a fresh
' _currentFrame using that row's scale and shift. Finished frames go into _renderedFrames at the
' same index, so _sourceFrames must already hold _frameCount bitmaps. The methods differ only in
' how the two tables are filled; each calls RenderFrame before building and EnableControls after.
Imports System.Runtime.InteropServices
Imports WindowsApplication1

Partial Public NotInheritable Class AnimationForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shears each frame into a trapezoid. The shift falls linearly from H/2 on the top row to
    ''' about -H/2 on the bottom row, while the stretch rises from 0.5 to nearly 1.
    ''' </summary>
    Sub RenderRippleWave()
        ' The delay is 20 per input step, so a ThresholdInput value of 5 gives 100.
        _frameDelay = (ThresholdInput.Value * 20)
        _isRunning = True
        _frameIndex = 0

        ' RenderFrame runs before any table or frame is built. AutoSaveTimer is switched off here,
        ' and this method does not turn it back on.
        RenderFrame()
        Me.AutoSaveTimer.Enabled = False

        _isBusy = False
        _decayRate = 0.015
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 1

        ' This bitmap is only used for its dimensions while the tables are built; inside the frame
        ' loop, img is pointed at a source frame instead.
        Dim img As New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)

        Dim off As Single = img.Height
        _baseScale = _baseScale2
        ' The table loop runs 0 To Height inclusive, so it fills H+1 entries, one more than the
        ' row loop reads. For H = 200, row 0 gets shift 100 and scale 0.5, row 100 gets 0 and 1.0,
        ' and row 199 gets -99 and 0.995. The Int16 cast throws OverflowException for heights
        ' above 32767.
        For _columnIndex = 0 To CType(img.Height, Int16) Step 1
            _offsetY(_columnIndex) = (img.Height / 2) - _columnIndex
            Dim rc As Single = Math.Cos(Math.PI * (_columnIndex / (off / _baseScale / 2.0F))) * 30 * _amplitude
            _scaleFactors(_columnIndex) = 1.0F - (((img.Height / 2) - _columnIndex) / (img.Height))
        Next

        For _frameIndex = 0 To _frameCount - 1

            ' The previous frame's strip is disposed before a new one replaces it. The last strip
            ' stays in _stripBitmap after the method returns.
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(Settings1.Default.AnimationWidth, 1)
            ' img now refers to the source frame object itself, not a copy, and it is locked
            ' read/write just below.
            img = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            ' _cycleCounter counts 0 through 900 and then wraps to 0 on the next frame, giving 901
            ' states. These methods only advance it.
            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter += 1
            End If
            Dim g As Graphics = Graphics.FromImage(_currentFrame)


            Dim pf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb


            Dim rct As Rectangle = New Rectangle(0, 0, img.Width, img.Height)
            ' Locking as Format24bppRgb yields three bytes per pixel in blue, green, red order,
            ' whatever the bitmap's own format. Each row is padded to a multiple of four bytes.
            Dim bmpdatax As Imaging.BitmapData = img.LockBits(rct, Imaging.ImageLockMode.ReadWrite, pf)
            Dim ptrx As IntPtr = bmpdatax.Scan0
            ' For 24-bit rows, Width Mod 4 equals the padding. Width 5 gives 15 pixel bytes plus 1
            ' padding byte, a 16-byte stride; width 6 gives 18 plus 2, a 20-byte stride. The total
            ' is that stride times the height.
            Dim bytX As Integer = img.Width * img.Height * 3 + ((img.Width Mod 4) * img.Height)
            Dim parrayx As Byte() = New Byte(bytX - 1) {}
            System.Runtime.InteropServices.Marshal.Copy(ptrx, parrayx, 0, bytX)
            System.Runtime.InteropServices.Marshal.Copy(parrayx, 0, ptrx, bytX)
            ' The whole frame now sits in parrayx, so the source is unlocked before any drawing
            ' starts.
            img.UnlockBits(bmpdatax)


            Dim pf2 As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb


            Dim rect0 As Rectangle = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            ' The one-row strip follows the same stride rule, so width 5 gives 16 bytes.
            Dim valuebst As Integer = _stripBitmap.Width * _stripBitmap.Height * 3 + ((_stripBitmap.Width Mod 4) * _stripBitmap.Height)

            Dim parray0 As Byte() = New Byte(valuebst - 1) {}
            Dim pixelColor As Color

            ' fg is the source stride, so row r starts at r * fg in parrayx.
            Dim fg As Integer = (img.Width * 3 + (img.Width Mod 4))

            For _rowIndex = 0 To CType(img.Height - 1, Int16) Step 1
                ' The strip is locked and read back on every row so its padding bytes stay intact;
                ' only the first Width*3 bytes are overwritten.
                Dim bmpdata As Imaging.BitmapData = _stripBitmap.LockBits(rect0, Imaging.ImageLockMode.ReadWrite, pf2)
                Dim ptr As IntPtr = bmpdata.Scan0
                System.Runtime.InteropServices.Marshal.Copy(ptr, parray0, 0, valuebst)
                ' StatusLabel02 shows the strip buffer size. It is reassigned on every row even
                ' though it is constant within a frame.
                StatusLabel02.Text = valuebst

                Dim ia As Int32 = (_rowIndex * fg)


                ' The row is copied three bytes per pixel in the same order, so the blue, green,
                ' red layout passes through unchanged. A source frame wider than AnimationWidth
                ' would index past the end of parray0.
                For _columnIndex = 0 To CType(img.Width - 1, Int16) Step 1
                    Dim ca As Int32 = _columnIndex * 3

                    Dim ia2 As Int32 = (_columnIndex * 3)
                    parray0(ia2 + 2) = parrayx(ia + ca + 2)
                    parray0(ia2 + 1) = parrayx(ia + ca + 1)
                    parray0(ia2) = parrayx(ia + ca)

                Next



                ' Writing back and unlocking must come before DrawImage, because a read/write lock
                ' only commits the buffer to the strip on UnlockBits.
                System.Runtime.InteropServices.Marshal.Copy(parray0, 0, ptr, valuebst)
                _stripBitmap.UnlockBits(bmpdata)

                ' ResetTransform is needed because ScaleTransform multiplies onto the current
                ' matrix. Without it, each row's scale would compound on all earlier rows.
                g.ResetTransform()
                g.ScaleTransform(_scaleFactors(_rowIndex + _offsetBase), 1)
                ' The shift is applied before scaling, so in device pixels the strip starts at
                ' shift times scale and is scale times AnimationWidth wide; for H = 200, row 0
                ' starts at 100 * 0.5 = 50. Each row keeps its own y, so the vertical layout is
                ' unchanged.
                g.DrawImage(_stripBitmap, _offsetY(_rowIndex + _offsetBase), _rowIndex)
            Next

            g.Dispose()
            ' The bitmap is stored by reference. The next iteration assigns a new bitmap to
            ' _currentFrame, so each slot keeps its own frame.
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        ' _frameIndex returns to 0, and only then are controls re-enabled and _isBusy cleared. An
        ' exception anywhere in the loops skips all three.
        _frameIndex = 0
        EnableControls()
        _isBusy = False

    End Sub

    ''' <summary>
    ''' Bends the rows into a V shape with every scale at 1. The shift is -r/2 down to the middle
    ''' row and -(H - r)/2 after it; for H = 200, rows 50, 100 and 150 shift by -25, -50 and -25.
    ''' </summary>
    Sub RenderBendWave()
        _frameDelay = (ThresholdInput.Value * 20)
        _isRunning = True
        _frameIndex = 0

        RenderFrame()
        Me.AutoSaveTimer.Enabled = False

        _isBusy = False
        _decayRate = 0.015
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 1

        Dim img As New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)

        Dim off As Single = img.Height
        _baseScale = _baseScale2
        ' The half-height bound goes through CType, which rounds half to even for odd heights: 201
        ' / 2 = 100.5 becomes 100.
        For _columnIndex = 0 To CType(img.Height / 2, Int16) Step 1
            _offsetY(_columnIndex) = (-_columnIndex) / 2
            Dim rc As Single = Math.Cos(Math.PI * (_columnIndex / (off / _baseScale / 2.0F))) * 30 * _amplitude

            _scaleFactors(_columnIndex) = 1
        Next
        ' Both loops write the middle index, and the second loop's value is the one kept. For H =
        ' 200, both give -50.
        For _columnIndex = CType((img.Height / 2), Int16) To img.Height Step 1
            _offsetY(_columnIndex) = (-(img.Height - _columnIndex)) / 2
            Dim rc As Single = Math.Cos(Math.PI * (_columnIndex / (off / _baseScale / 2.0F))) * 30 * _amplitude
            _scaleFactors(_columnIndex) = 1.0F
        Next

        For _frameIndex = 0 To _frameCount - 1

            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(Settings1.Default.AnimationWidth, 1)
            ' Per-frame row copying works exactly as in RenderRippleWave; only the tables differ.
            img = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter += 1
            End If
            Dim g As Graphics = Graphics.FromImage(_currentFrame)


            Dim pf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb


            Dim rct As Rectangle = New Rectangle(0, 0, img.Width, img.Height)
            Dim bmpdatax As Imaging.BitmapData = img.LockBits(rct, Imaging.ImageLockMode.ReadWrite, pf)
            Dim ptrx As IntPtr = bmpdatax.Scan0
            ' The buffer size relies on the source frame's dimensions, not on AnimationHeight, so
            ' a shorter source frame simply yields fewer rows.
            Dim bytX As Integer = img.Width * img.Height * 3 + ((img.Width Mod 4) * img.Height)
            Dim parrayx As Byte() = New Byte(bytX - 1) {}
            System.Runtime.InteropServices.Marshal.Copy(ptrx, parrayx, 0, bytX)
            System.Runtime.InteropServices.Marshal.Copy(parrayx, 0, ptrx, bytX)
            img.UnlockBits(bmpdatax)


            Dim pf2 As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb


            Dim rect0 As Rectangle = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            Dim valuebst As Integer = _stripBitmap.Width * _stripBitmap.Height * 3 + ((_stripBitmap.Width Mod 4) * _stripBitmap.Height)

            Dim parray0 As Byte() = New Byte(valuebst - 1) {}
            Dim pixelColor As Color

            Dim fg As Integer = (img.Width * 3 + (img.Width Mod 4))

            For _rowIndex = 0 To CType(img.Height - 1, Int16) Step 1
                Dim bmpdata As Imaging.BitmapData = _stripBitmap.LockBits(rect0, Imaging.ImageLockMode.ReadWrite, pf2)
                Dim ptr As IntPtr = bmpdata.Scan0
                System.Runtime.InteropServices.Marshal.Copy(ptr, parray0, 0, valuebst)
                StatusLabel02.Text = valuebst

                Dim ia As Int32 = (_rowIndex * fg)


                For _columnIndex = 0 To CType(img.Width - 1, Int16) Step 1
                    Dim ca As Int32 = _columnIndex * 3

                    Dim ia2 As Int32 = (_columnIndex * 3)
                    parray0(ia2 + 2) = parrayx(ia + ca + 2)
                    parray0(ia2 + 1) = parrayx(ia + ca + 1)
                    parray0(ia2) = parrayx(ia + ca)

                Next


                System.Runtime.InteropServices.Marshal.Copy(parray0, 0, ptr, valuebst)
                _stripBitmap.UnlockBits(bmpdata)

                g.ResetTransform()
                g.ScaleTransform(_scaleFactors(_rowIndex + _offsetBase), 1)
                ' With scale 1 the shift is used as is. At H = 200, row 100 is drawn 50 pixels to
                ' the left, so its leftmost 50 pixels are clipped and the frame's last 50 columns
                ' get nothing from that row.
                g.DrawImage(_stripBitmap, _offsetY(_rowIndex + _offsetBase), _rowIndex)
            Next

            g.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub

    ''' <summary>
    ''' Mirrors RenderBendWave with positive shifts: r/2 down to the middle row and (H - r)/2 after
    ''' it. The middle rows move right the most; for H = 200, row 100 moves 50 pixels.
    ''' </summary>
    Sub RenderSkewWave()
        _frameDelay = (ThresholdInput.Value * 20)
        _isRunning = True
        _frameIndex = 0

        RenderFrame()
        Me.AutoSaveTimer.Enabled = False

        _isBusy = False
        _decayRate = 0.015
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 1

        Dim img As New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)

        Dim off As Single = img.Height
        _baseScale = _baseScale2
        For _columnIndex = 0 To CType(img.Height / 2, Int16) Step 1
            _offsetY(_columnIndex) = _columnIndex / 2
            Dim rc As Single = Math.Cos(Math.PI * (_columnIndex / (off / _baseScale / 2.0F))) * 30 * _amplitude

            _scaleFactors(_columnIndex) = 1
        Next
        ' The middle index is written by both loops, and the second value wins. Both give the same
        ' number, for example 50 at H = 200.
        For _columnIndex = CType((img.Height / 2), Int16) To CType(img.Height, Int16) Step 1
            _offsetY(_columnIndex) = (img.Height - _columnIndex) / 2
            Dim rc As Single = Math.Cos(Math.PI * (_columnIndex / (off / _baseScale / 2.0F))) * 30 * _amplitude
            _scaleFactors(_columnIndex) = 1.0F
        Next

        For _frameIndex = 0 To _frameCount - 1

            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(Settings1.Default.AnimationWidth, 1)
            img = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            ' The counter advances once per frame, as in the other builders.
            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter += 1
            End If
            Dim g As Graphics = Graphics.FromImage(_currentFrame)


            Dim pf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb


            Dim rct As Rectangle = New Rectangle(0, 0, img.Width, img.Height)
            Dim bmpdatax As Imaging.BitmapData = img.LockBits(rct, Imaging.ImageLockMode.ReadWrite, pf)
            Dim ptrx As IntPtr = bmpdatax.Scan0
            Dim bytX As Integer = img.Width * img.Height * 3 + ((img.Width Mod 4) * img.Height)
            Dim parrayx As Byte() = New Byte(bytX - 1) {}
            System.Runtime.InteropServices.Marshal.Copy(ptrx, parrayx, 0, bytX)
            System.Runtime.InteropServices.Marshal.Copy(parrayx, 0, ptrx, bytX)
            img.UnlockBits(bmpdatax)


            Dim pf2 As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb


            Dim rect0 As Rectangle = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            Dim valuebst As Integer = _stripBitmap.Width * _stripBitmap.Height * 3 + ((_stripBitmap.Width Mod 4) * _stripBitmap.Height)

            Dim parray0 As Byte() = New Byte(valuebst - 1) {}
            Dim pixelColor As Color

            Dim fg As Integer = (img.Width * 3 + (img.Width Mod 4))

            For _rowIndex = 0 To CType(img.Height - 1, Int16) Step 1
                Dim bmpdata As Imaging.BitmapData = _stripBitmap.LockBits(rect0, Imaging.ImageLockMode.ReadWrite, pf2)
                Dim ptr As IntPtr = bmpdata.Scan0
                System.Runtime.InteropServices.Marshal.Copy(ptr, parray0, 0, valuebst)
                StatusLabel02.Text = valuebst

                Dim ia As Int32 = (_rowIndex * fg)


                For _columnIndex = 0 To CType(img.Width - 1, Int16) Step 1
                    Dim ca As Int32 = _columnIndex * 3

                    Dim ia2 As Int32 = (_columnIndex * 3)
                    parray0(ia2 + 2) = parrayx(ia + ca + 2)
                    parray0(ia2 + 1) = parrayx(ia + ca + 1)
                    parray0(ia2) = parrayx(ia + ca)

                Next


                System.Runtime.InteropServices.Marshal.Copy(parray0, 0, ptr, valuebst)
                _stripBitmap.UnlockBits(bmpdata)

                g.ResetTransform()
                g.ScaleTransform(_scaleFactors(_rowIndex + _offsetBase), 1)
                ' Row 0 and the last rows shift close to 0, while rows near the middle shift right
                ' by up to H/4.
                g.DrawImage(_stripBitmap, _offsetY(_rowIndex + _offsetBase), _rowIndex)
            Next

            g.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub

    ''' <summary>
    ''' Sways the rows through one full cosine cycle down the height, with every scale at 1. The
    ''' shift is 10 * cos(2 * pi * r / H), because 50 * 0.2 = 10 and the divisor off / 1 / 2 equals
    ''' H / 2. For H = 200, rows 0, 50, 100, 150 and 200 shift by 10, 0, -10, 0 and 10.
    ''' </summary>
    Sub RenderWideWave()
        _frameDelay = (ThresholdInput.Value * 20)
        _isRunning = True
        _frameIndex = 0

        RenderFrame()
        Me.AutoSaveTimer.Enabled = False

        _isBusy = False
        _decayRate = 0.015
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 1

        Dim img As New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)

        Dim off As Single = img.Height
        _baseScale = _baseScale2
        ' The table runs 0 To H + _offsetBase, so the row loop's largest lookup, H - 1 +
        ' _offsetBase, stays inside the filled range.
        For _columnIndex = 0 To CType(img.Height + _offsetBase, Int16) Step 1
            _offsetY(_columnIndex) = Math.Cos(Math.PI * (_columnIndex / (off / _baseScale / 2.0F))) * 50 * _amplitude
            Dim rc As Single = Math.Cos(Math.PI * (_columnIndex / (off / _baseScale / 2.0F))) * 30 * _amplitude
            _scaleFactors(_columnIndex) = 1.0F
        Next

        For _frameIndex = 0 To _frameCount - 1

            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(Settings1.Default.AnimationWidth, 1)
            ' Only the frame's bytes are copied; the source bitmap itself is left as it was.
            img = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter += 1
            End If
            Dim g As Graphics = Graphics.FromImage(_currentFrame)


            Dim pf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb


            Dim rct As Rectangle = New Rectangle(0, 0, img.Width, img.Height)
            Dim bmpdatax As Imaging.BitmapData = img.LockBits(rct, Imaging.ImageLockMode.ReadWrite, pf)
            Dim ptrx As IntPtr = bmpdatax.Scan0
            Dim bytX As Integer = img.Width * img.Height * 3 + ((img.Width Mod 4) * img.Height)
            Dim parrayx As Byte() = New Byte(bytX - 1) {}
            System.Runtime.InteropServices.Marshal.Copy(ptrx, parrayx, 0, bytX)
            System.Runtime.InteropServices.Marshal.Copy(parrayx, 0, ptrx, bytX)
            img.UnlockBits(bmpdatax)


            Dim pf2 As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb


            Dim rect0 As Rectangle = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            Dim valuebst As Integer = _stripBitmap.Width * _stripBitmap.Height * 3 + ((_stripBitmap.Width Mod 4) * _stripBitmap.Height)

            Dim parray0 As Byte() = New Byte(valuebst - 1) {}
            Dim pixelColor As Color

            Dim fg As Integer = (img.Width * 3 + (img.Width Mod 4))

            For _rowIndex = 0 To CType(img.Height - 1, Int16) Step 1
                Dim bmpdata As Imaging.BitmapData = _stripBitmap.LockBits(rect0, Imaging.ImageLockMode.ReadWrite, pf2)
                Dim ptr As IntPtr = bmpdata.Scan0
                System.Runtime.InteropServices.Marshal.Copy(ptr, parray0, 0, valuebst)
                StatusLabel02.Text = valuebst

                Dim ia As Int32 = (_rowIndex * fg)


                For _columnIndex = 0 To CType(img.Width - 1, Int16) Step 1
                    Dim ca As Int32 = _columnIndex * 3

                    Dim ia2 As Int32 = (_columnIndex * 3)
                    parray0(ia2 + 2) = parrayx(ia + ca + 2)
                    parray0(ia2 + 1) = parrayx(ia + ca + 1)
                    parray0(ia2) = parrayx(ia + ca)

                Next


                System.Runtime.InteropServices.Marshal.Copy(parray0, 0, ptr, valuebst)
                _stripBitmap.UnlockBits(bmpdata)

                g.ResetTransform()
                ' _offsetBase selects which table entry a row reads; at 0, row r reads entry r.
                g.ScaleTransform(_scaleFactors(_rowIndex + _offsetBase), 1)
                g.DrawImage(_stripBitmap, _offsetY(_rowIndex + _offsetBase), _rowIndex)
            Next

            g.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        _frameIndex = 0
        EnableControls()
        _isBusy = False

    End Sub

    ''' <summary>
    ''' Uses the same cosine shift as RenderWideWave plus a stretch that follows the same curve. rc
    ''' = 6 * cos(2 * pi * r / H) and scale = 1 - 0.015 * rc, so scales range from 0.91 to 1.09. For
    ''' H = 200, row 0 gets shift 10 and scale 0.91, and row 100 gets shift -10 and scale 1.09.
    ''' </summary>
    Sub RenderDecayingWave()
        _frameDelay = (ThresholdInput.Value * 20)
        _isRunning = True
        _frameIndex = 0

        RenderFrame()
        Me.AutoSaveTimer.Enabled = False

        _isBusy = False
        _decayRate = 0.015
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 1

        Dim img As New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)

        Dim off As Single = img.Height
        _baseScale = _baseScale2
        For _columnIndex = 0 To CType(img.Height + _offsetBase, Int16) Step 1
            _offsetY(_columnIndex) = Math.Cos(Math.PI * (_columnIndex / (off / _baseScale / 2.0F))) * 50 * _amplitude
            Dim rc As Single = Math.Cos(Math.PI * (_columnIndex / (off / _baseScale / 2.0F))) * 30 * _amplitude
            ' rc peaks at 6 because 30 * 0.2 = 6. The stretch is largest where the shift is most
            ' negative, so rows pushed left also widen.
            _scaleFactors(_columnIndex) = 1.0F - _decayRate * rc
        Next

        For _frameIndex = 0 To _frameCount - 1

            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(Settings1.Default.AnimationWidth, 1)
            img = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter += 1
            End If
            Dim g As Graphics = Graphics.FromImage(_currentFrame)


            Dim pf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb


            Dim rct As Rectangle = New Rectangle(0, 0, img.Width, img.Height)
            Dim bmpdatax As Imaging.BitmapData = img.LockBits(rct, Imaging.ImageLockMode.ReadWrite, pf)
            Dim ptrx As IntPtr = bmpdatax.Scan0
            Dim bytX As Integer = img.Width * img.Height * 3 + ((img.Width Mod 4) * img.Height)
            Dim parrayx As Byte() = New Byte(bytX - 1) {}
            System.Runtime.InteropServices.Marshal.Copy(ptrx, parrayx, 0, bytX)
            System.Runtime.InteropServices.Marshal.Copy(parrayx, 0, ptrx, bytX)
            img.UnlockBits(bmpdatax)


            Dim pf2 As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb


            Dim rect0 As Rectangle = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            Dim valuebst As Integer = _stripBitmap.Width * _stripBitmap.Height * 3 + ((_stripBitmap.Width Mod 4) * _stripBitmap.Height)

            Dim parray0 As Byte() = New Byte(valuebst - 1) {}
            Dim pixelColor As Color

            Dim fg As Integer = (img.Width * 3 + (img.Width Mod 4))

            For _rowIndex = 0 To CType(img.Height - 1, Int16) Step 1
                Dim bmpdata As Imaging.BitmapData = _stripBitmap.LockBits(rect0, Imaging.ImageLockMode.ReadWrite, pf2)
                Dim ptr As IntPtr = bmpdata.Scan0
                System.Runtime.InteropServices.Marshal.Copy(ptr, parray0, 0, valuebst)
                StatusLabel02.Text = valuebst

                Dim ia As Int32 = (_rowIndex * fg)


                For _columnIndex = 0 To CType(img.Width - 1, Int16) Step 1
                    Dim ca As Int32 = _columnIndex * 3

                    Dim ia2 As Int32 = (_columnIndex * 3)
                    parray0(ia2 + 2) = parrayx(ia + ca + 2)
                    parray0(ia2 + 1) = parrayx(ia + ca + 1)
                    parray0(ia2) = parrayx(ia + ca)

                Next


                System.Runtime.InteropServices.Marshal.Copy(parray0, 0, ptr, valuebst)
                _stripBitmap.UnlockBits(bmpdata)

                g.ResetTransform()
                g.ScaleTransform(_scaleFactors(_rowIndex + _offsetBase), 1)
                ' The drawn x is shift times scale: row 0 lands at 10 * 0.91 = 9.1 and row 100 at
                ' -10 * 1.09 = -10.9, and each strip is scale times the width.
                g.DrawImage(_stripBitmap, _offsetY(_rowIndex + _offsetBase), _rowIndex)
            Next

            g.Dispose()
            ' Each slot of _renderedFrames is overwritten with a new bitmap, and whatever the slot
            ' held before is not disposed here.
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        _frameIndex = 0
        EnableControls()
        _isBusy = False

    End Sub

End Class
