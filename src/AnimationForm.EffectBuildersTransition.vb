' Builds the frame lists for the form's animation transitions. The wave, slide, zoom and parabola
' builds first fill the shared _offsetY and _scaleFactors tables with one vertical offset and one
' vertical scale per column. Then, for every source frame, they copy each pixel column into a
' one-pixel-wide strip bitmap and draw it into a fresh bitmap under that column's scale and
' offset, storing the result in _renderedFrames. The two bar builds instead fill _rowHeights,
' _rowScales and _indexValues from the two value spinners and run SweepLeftToRight; like
' CopyFramesToBuffer, they then pass the source frames through unchanged. Every method sets the
' frame delay, sets _isRunning and calls RenderFrame with _frameIndex at 0, and the loop counters
' are form fields whose values change under any code that reads them during a build.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Public Class AnimationForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the wave frames: each half of the frame gets a straight ramp of offsets with scale 1,
    ''' so columns are only shifted vertically. RenderFrame is called once with _frameIndex at 0,
    ''' before any frame in _renderedFrames has been built.
    ''' </summary>
    Public Sub RunWaveTransition()
        ' The delay is twenty times the threshold spinner value, e.g. a value of 5 gives 100.
        _frameDelay = ThresholdInput.Value * 20
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False

        Dim frame As Bitmap
        Dim halfWidth As Short
        Dim frameGraphics As Graphics
        Dim sourceData As BitmapData
        Dim sourcePtr As IntPtr
        Dim sourceFormat As PixelFormat
        Dim sourceRect As Rectangle
        Dim sourceSize As Integer
        Dim sourceBytes As Byte()
        Dim stripFormat As PixelFormat
        Dim stripRect As Rectangle
        Dim stripSize As Integer
        Dim stripBytes As Byte()
        Dim stripData As BitmapData
        Dim stripPtr As IntPtr
        Dim redIndex As Integer
        Dim greenIndex As Integer
        Dim blueIndex As Integer
        Dim stride As Integer
        Dim stripOffset As Integer
        Dim sourceOffset As Integer

        If WindowsApplication1.Settings1.Default.AnimationHeight <= 32 Then
            _decayRate = 0.1
        Else
            _decayRate = 0.08
        End If
        ' The ramp slope is height/256 per column; for a height of 128 that is 0.5.
        _amplitude = WindowsApplication1.Settings1.Default.AnimationHeight / 256
        _offsetBase = 0
        _baseScale2 = 0

        frame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        ' Width / 2 is floating division stored into a Short, so an odd width rounds to even, e.g.
        ' 255 / 2 = 127.5 becomes 128.
        halfWidth = frame.Width / 2
        _baseScale = 1

        'Vlerat për _offsetY() dhe _scaleFactors()
        For _columnIndex = 0 To halfWidth
            ' The left half is filled from the centre outward: step c writes index halfWidth - c.
            ' With width 256 and height 128 (slope 0.5), index 128 gets -32 and index 0 gets -32 +
            ' 128 * 0.5 = 32, so offsets fall by 0.5 per column moving right.
            _offsetY(halfWidth - _columnIndex) = (0 - WindowsApplication1.Settings1.Default.AnimationHeight) / 4 + _columnIndex * _amplitude
            _scaleFactors(_columnIndex) = 1
        Next

        For _columnIndex = halfWidth To frame.Width + 1
            ' The right half starts again at halfWidth and overwrites the centre entry. With the
            ' same numbers, index 128 becomes 32 and index 256 ends at -32, giving two matching
            ' downward ramps. The loop runs to Width + 1, so both tables need at least Width + 2
            ' slots.
            _offsetY(_columnIndex) = (0 - WindowsApplication1.Settings1.Default.AnimationHeight) / 4 + (frame.Width - _columnIndex) * _amplitude
            _scaleFactors(_columnIndex) = 1
        Next

        'Vendosja e pozicionit...
        For _frameIndex = 0 To _frameCount - 1
            frame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            ' The previous strip is disposed before a new one is made; the strip is one column of
            ' the frame's height and is recreated for every frame.
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            ' From here frame is the source frame. Drawing goes into the new _currentFrame, which
            ' ends up owned by _renderedFrames.
            frame = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            ' _cycleCounter steps once per frame built and wraps from 900 back to 0, so it ranges
            ' over 0 to 900.
            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter = _cycleCounter + 1
            End If

            frameGraphics = Graphics.FromImage(_currentFrame)
            sourceFormat = PixelFormat.Format24bppRgb
            sourceRect = New Rectangle(0, 0, frame.Width, frame.Height)
            ' Locking as Format24bppRgb gives three bytes per pixel in blue, green, red order,
            ' whatever the bitmap's own format is.
            sourceData = frame.LockBits(sourceRect, ImageLockMode.ReadWrite, sourceFormat)
            sourcePtr = sourceData.Scan0
            ' The size is the padded 24bpp row length times the height. Width * 3 + (Width Mod 4)
            ' is always a multiple of four: width 5 gives 15 + 1 = 16, and width 256 gives 768.
            sourceSize = frame.Width * frame.Height * 3 + ((frame.Width) Mod 4) * frame.Height
            ReDim sourceBytes(0 To sourceSize - 1)

            ' Copying out and straight back leaves the pixels as they were; after the unlock only
            ' sourceBytes is read.
            Marshal.Copy(sourcePtr, sourceBytes, 0, sourceSize)
            Marshal.Copy(sourceBytes, 0, sourcePtr, sourceSize)
            frame.UnlockBits(sourceData)

            stripFormat = PixelFormat.Format24bppRgb
            stripRect = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            ' For a one-pixel-wide strip the row length is 3 + 1 = 4 bytes, so stripSize is 4 *
            ' height and strip row r starts at r * 4.
            stripSize = _stripBitmap.Width * _stripBitmap.Height * 3 + ((_stripBitmap.Width) Mod 4) * _stripBitmap.Height
            ReDim stripBytes(0 To stripSize - 1)

            For _columnIndex = 0 To frame.Width - 1
                ' The strip is locked and unlocked around each column's copy so its bits are
                ' written before DrawImage reads the bitmap.
                stripData = _stripBitmap.LockBits(stripRect, ImageLockMode.ReadWrite, stripFormat)
                stripPtr = stripData.Scan0
                Marshal.Copy(stripPtr, stripBytes, 0, stripSize)

                ' These are the byte positions of this column's pixel within a source row: blue at
                ' +0, green at +1, red at +2.
                redIndex = _columnIndex * 3 + 2
                greenIndex = _columnIndex * 3 + 1
                blueIndex = _columnIndex * 3 + 0
                stride = frame.Width * 3 + ((frame.Width) Mod 4)

                For _rowIndex = 0 To frame.Height - 1
                    stripOffset = _rowIndex * 4
                    ' Each source row starts one stride further on; at width 256, row 3 column 10
                    ' reads from 3 * 768 + 30.
                    sourceOffset = _rowIndex * stride
                    stripBytes(stripOffset + 2) = sourceBytes(sourceOffset + redIndex)
                    stripBytes(stripOffset + 1) = sourceBytes(sourceOffset + greenIndex)
                    stripBytes(stripOffset + 0) = sourceBytes(sourceOffset + blueIndex)
                Next

                Marshal.Copy(stripBytes, 0, stripPtr, stripSize)
                _stripBitmap.UnlockBits(stripData)

                ' The transform is reset for each column so that scales do not accumulate.
                ' ScaleTransform also scales the drawing position, so a strip lands at y = offset
                ' * scale with a height of frame height * scale. Here the scale is 1, so y is the
                ' offset.
                frameGraphics.ResetTransform()
                frameGraphics.ScaleTransform(1, _scaleFactors(_columnIndex))

                frameGraphics.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex))
            Next

            frameGraphics.Dispose()
            ' The array keeps this bitmap; _currentFrame is replaced on the next pass.
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        ' _frameIndex served as the loop counter, so it is returned to 0 before the controls are
        ' enabled.
        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub

    ''' <summary>
    ''' Builds the slide frames: every column is drawn at offset 1 and scaled by a factor that rises
    ''' linearly toward the centre, so the middle of the frame is stretched vertically more than the
    ''' edges.
    ''' </summary>
    Public Sub RunSlideTransition()
        _frameDelay = ThresholdInput.Value * 20
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False

        ' 0.007 is the per-column slope used for _scaleFactors below.
        _decayRate = 0.007
        _amplitude = 0.001
        _offsetBase = 0
        _baseScale2 = 0

        Dim frame As Bitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        _baseScale = LimitInput.Value

        Dim leftWeight As Single
        Dim rightWeight As Single
        Dim frameGraphics As Graphics
        Dim sourceData As BitmapData
        Dim sourcePtr As IntPtr
        Dim sourceFormat As PixelFormat
        Dim sourceRect As Rectangle
        Dim sourceSize As Integer
        Dim sourceBytes As Byte()
        Dim stripFormat As PixelFormat
        Dim stripRect As Rectangle
        Dim stripSize As Integer
        Dim stripBytes As Byte()
        Dim stripData As BitmapData
        Dim stripPtr As IntPtr
        Dim redIndex As Integer
        Dim greenIndex As Integer
        Dim blueIndex As Integer
        Dim stride As Integer
        Dim stripOffset As Integer
        Dim sourceOffset As Integer

        'Vlerat për _offsetY() dhe _scaleFactors()
        For _columnIndex = 0 To frame.Width / 2
            _offsetY(_columnIndex) = 1

            ' The weight is column + 81, so at width 256 column 0 scales by 0.007 * 81 = 0.567 and
            ' column 128 by 0.007 * 209 = 1.463.
            leftWeight = _columnIndex + 80 + 1
            _scaleFactors(_columnIndex) = _decayRate * leftWeight
        Next

        For _columnIndex = frame.Width / 2 To frame.Width + 1
            _offsetY(_columnIndex) = 1

            ' This mirrors the left half with weight Width - column + 81, so column 256 again
            ' gives 0.567. For even widths the centre entry is rewritten with the same value the
            ' left loop gave.
            rightWeight = frame.Width - _columnIndex + 80 + 1
            _scaleFactors(_columnIndex) = _decayRate * rightWeight
        Next

        'Vendosja e pozicionit...
        For _frameIndex = 0 To _frameCount - 1
            frame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            frame = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter = _cycleCounter + 1
            End If
            frameGraphics = Graphics.FromImage(_currentFrame)

            sourceFormat = PixelFormat.Format24bppRgb
            sourceRect = New Rectangle(0, 0, frame.Width, frame.Height)
            sourceData = frame.LockBits(sourceRect, ImageLockMode.ReadWrite, sourceFormat)
            sourcePtr = sourceData.Scan0
            sourceSize = frame.Width * frame.Height * 3 + ((frame.Width) Mod 4) * frame.Height
            ReDim sourceBytes(0 To sourceSize - 1)

            Marshal.Copy(sourcePtr, sourceBytes, 0, sourceSize)
            Marshal.Copy(sourceBytes, 0, sourcePtr, sourceSize)
            frame.UnlockBits(sourceData)

            stripFormat = PixelFormat.Format24bppRgb
            stripRect = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            stripSize = _stripBitmap.Width * _stripBitmap.Height * 3 + ((_stripBitmap.Width) Mod 4) * _stripBitmap.Height
            ReDim stripBytes(0 To stripSize - 1)

            For _columnIndex = 0 To frame.Width - 1
                stripData = _stripBitmap.LockBits(stripRect, ImageLockMode.ReadWrite, stripFormat)
                stripPtr = stripData.Scan0
                Marshal.Copy(stripPtr, stripBytes, 0, stripSize)

                redIndex = _columnIndex * 3 + 2
                greenIndex = _columnIndex * 3 + 1
                blueIndex = _columnIndex * 3 + 0
                stride = frame.Width * 3 + ((frame.Width) Mod 4)

                For _rowIndex = 0 To frame.Height - 1
                    stripOffset = _rowIndex * 4
                    sourceOffset = _rowIndex * stride
                    stripBytes(stripOffset + 2) = sourceBytes(sourceOffset + redIndex)
                    stripBytes(stripOffset + 1) = sourceBytes(sourceOffset + greenIndex)
                    stripBytes(stripOffset + 0) = sourceBytes(sourceOffset + blueIndex)
                Next

                Marshal.Copy(stripBytes, 0, stripPtr, stripSize)
                _stripBitmap.UnlockBits(stripData)
                frameGraphics.ResetTransform()
                frameGraphics.ScaleTransform(1, _scaleFactors(_columnIndex))

                ' The drawn y is 1 * scale, so at width 256 strips start between about 0.6 and 1.5
                ' pixels down, with heights scaled by the same factor.
                frameGraphics.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex))
            Next
            frameGraphics.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub

    ''' <summary>
    ''' Builds the zoom frames: the offset grows and the scale shrinks linearly from the right edge
    ''' toward the left, so columns flatten toward the left side.
    ''' </summary>
    Public Sub RunZoomTransition()
        _frameDelay = ThresholdInput.Value * 20
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False

        _decayRate = 0.015
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 1

        Dim frame As Bitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        Dim frameHeight As Single
        frameHeight = frame.Height
        _baseScale = LimitInput.Value

        Dim shift As Single
        Dim frameGraphics As Graphics
        Dim sourceData As BitmapData
        Dim sourcePtr As IntPtr
        Dim sourceFormat As PixelFormat
        Dim sourceRect As Rectangle
        Dim sourceSize As Integer
        Dim sourceBytes As Byte()
        Dim stripFormat As PixelFormat
        Dim stripRect As Rectangle
        Dim stripSize As Integer
        Dim stripBytes As Byte()
        Dim stripData As BitmapData
        Dim stripPtr As IntPtr
        Dim redIndex As Integer
        Dim greenIndex As Integer
        Dim blueIndex As Integer
        Dim stride As Integer
        Dim stripOffset As Integer
        Dim sourceOffset As Integer

        For _columnIndex = 0 To frame.Width
            ' Index Width - c is filled as c rises, so the right edge (c = 0) gets offset 0 and
            ' scale 1. At width 256 and height 128 the left edge (c = 256) gets offset 64 and
            ' scale 1 - 0.015 * 64 = 0.04, which draws it at y of about 2.6 with a height of about
            ' 5.
            _offsetY(frame.Width - _columnIndex) = (frameHeight / frame.Width) * _columnIndex / 2

            shift = ((frameHeight / frame.Width) * _columnIndex) / 2

            ' The factor reaches zero when shift is about 66.7. At the left edge, shift is height
            ' / 2, so heights of 134 and above give negative factors there.
            _scaleFactors(frame.Width - _columnIndex) = 1 - _decayRate * shift
        Next

        For _frameIndex = 0 To _frameCount - 1
            frame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            frame = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter = _cycleCounter + 1
            End If

            frameGraphics = Graphics.FromImage(_currentFrame)

            sourceFormat = PixelFormat.Format24bppRgb
            sourceRect = New Rectangle(0, 0, frame.Width, frame.Height)
            sourceData = frame.LockBits(sourceRect, ImageLockMode.ReadWrite, sourceFormat)
            sourcePtr = sourceData.Scan0
            sourceSize = frame.Width * frame.Height * 3 + ((frame.Width) Mod 4) * frame.Height
            ReDim sourceBytes(0 To sourceSize - 1)

            Marshal.Copy(sourcePtr, sourceBytes, 0, sourceSize)
            Marshal.Copy(sourceBytes, 0, sourcePtr, sourceSize)
            frame.UnlockBits(sourceData)

            stripFormat = PixelFormat.Format24bppRgb
            stripRect = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            stripSize = _stripBitmap.Width * _stripBitmap.Height * 3 + ((_stripBitmap.Width) Mod 4) * _stripBitmap.Height
            ReDim stripBytes(0 To stripSize - 1)

            ' Only indices 0 to Width - 1 are drawn; the entry at Width computed above is not read
            ' in this loop.
            For _columnIndex = 0 To frame.Width - 1
                stripData = _stripBitmap.LockBits(stripRect, ImageLockMode.ReadWrite, stripFormat)
                stripPtr = stripData.Scan0
                Marshal.Copy(stripPtr, stripBytes, 0, stripSize)

                redIndex = _columnIndex * 3 + 2
                greenIndex = _columnIndex * 3 + 1
                blueIndex = _columnIndex * 3 + 0
                stride = frame.Width * 3 + ((frame.Width) Mod 4)

                For _rowIndex = 0 To frame.Height - 1
                    stripOffset = _rowIndex * 4
                    sourceOffset = _rowIndex * stride
                    stripBytes(stripOffset + 2) = sourceBytes(sourceOffset + redIndex)
                    stripBytes(stripOffset + 1) = sourceBytes(sourceOffset + greenIndex)
                    stripBytes(stripOffset + 0) = sourceBytes(sourceOffset + blueIndex)
                Next

                Marshal.Copy(stripBytes, 0, stripPtr, stripSize)
                _stripBitmap.UnlockBits(stripData)

                frameGraphics.ResetTransform()
                frameGraphics.ScaleTransform(1, _scaleFactors(_columnIndex))
                frameGraphics.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex))
            Next

            frameGraphics.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub

    ''' <summary>
    ''' Builds the parabola frames: offsets follow an upside-down parabola centred on the frame, and
    ''' scales grow with the size of the offset. Edge columns are therefore lifted and stretched
    ''' while the centre stays almost unchanged. Unlike the three builds above, this one does not
    ''' reset _isBusy before starting.
    ''' </summary>
    Public Sub RunParabolaTransition()
        _frameDelay = ThresholdInput.Value * 20
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False

        _decayRate = 0.007
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 1

        Dim frame As Bitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        _baseScale = _baseScale2

        Dim leftOffset As Single
        Dim rightOffset As Single
        Dim frameGraphics As Graphics
        Dim sourceData As BitmapData
        Dim sourcePtr As IntPtr
        Dim sourceFormat As PixelFormat
        Dim sourceRect As Rectangle
        Dim sourceSize As Integer
        Dim sourceBytes As Byte()
        Dim stripFormat As PixelFormat
        Dim stripRect As Rectangle
        Dim stripSize As Integer
        Dim stripBytes As Byte()
        Dim stripData As BitmapData
        Dim stripPtr As IntPtr
        Dim redIndex As Integer
        Dim greenIndex As Integer
        Dim blueIndex As Integer
        Dim stride As Integer
        Dim stripOffset As Integer
        Dim sourceOffset As Integer

        For _columnIndex = 0 To frame.Width \ 2
            ' The divisor 1000 * (Width / 256) * (128 / Height) equals 1000 at 256×128 and fits
            ' the curve to other sizes. At that size column 0 gets -(128 + 1)^2 / 1000 ≈ -16.64
            ' and scale 1 + 16.64 / 50 ≈ 1.333, while column 128 gets -0.001 and a scale of about
            ' 1.
            leftOffset = -(frame.Width / 2 - _columnIndex + 1) ^ 2 / (1000 * (frame.Width / 256) * (128 / frame.Height))
            _offsetY(_columnIndex) = leftOffset
            _scaleFactors(_columnIndex) = 1 - (leftOffset / (50 * (frame.Height / 128)))
        Next

        ' This half uses integer Width \ 2 while the left loop uses Width / 2, so for odd widths
        ' the two halves centre half a column apart. Column 256 gets -(128 - 256 + 1)^2 / 1000 ≈
        ' -16.13 and a scale of about 1.323.
        For _columnIndex = (frame.Width \ 2) To frame.Width
            rightOffset = -((frame.Width \ 2 - _columnIndex + 1) ^ 2 / (1000 * (frame.Width / 256) * (128 / frame.Height)))
            _offsetY(_columnIndex) = rightOffset
            _scaleFactors(_columnIndex) = 1 - (rightOffset / (50 * (frame.Height / 128)))
        Next

        For _frameIndex = 0 To _frameCount - 1
            frame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            frame = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter = _cycleCounter + 1
            End If

            frameGraphics = Graphics.FromImage(_currentFrame)
            sourceFormat = PixelFormat.Format24bppRgb
            sourceRect = New Rectangle(0, 0, frame.Width, frame.Height)
            sourceData = frame.LockBits(sourceRect, ImageLockMode.ReadWrite, sourceFormat)
            sourcePtr = sourceData.Scan0
            sourceSize = frame.Width * frame.Height * 3 + ((frame.Width) Mod 4) * frame.Height
            ReDim sourceBytes(0 To sourceSize - 1)

            Marshal.Copy(sourcePtr, sourceBytes, 0, sourceSize)
            Marshal.Copy(sourceBytes, 0, sourcePtr, sourceSize)

            frame.UnlockBits(sourceData)

            stripFormat = PixelFormat.Format24bppRgb
            stripRect = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            stripSize = _stripBitmap.Width * _stripBitmap.Height * 3 + ((_stripBitmap.Width) Mod 4) * _stripBitmap.Height
            ReDim stripBytes(0 To stripSize - 1)

            For _columnIndex = 0 To frame.Width - 1
                stripData = _stripBitmap.LockBits(stripRect, ImageLockMode.ReadWrite, stripFormat)
                stripPtr = stripData.Scan0
                Marshal.Copy(stripPtr, stripBytes, 0, stripSize)

                redIndex = _columnIndex * 3 + 2
                greenIndex = _columnIndex * 3 + 1
                blueIndex = _columnIndex * 3 + 0
                stride = frame.Width * 3 + ((frame.Width) Mod 4)

                For _rowIndex = 0 To frame.Height - 1
                    stripOffset = _rowIndex * 4
                    sourceOffset = _rowIndex * stride
                    stripBytes(stripOffset + 2) = sourceBytes(sourceOffset + redIndex)
                    stripBytes(stripOffset + 1) = sourceBytes(sourceOffset + greenIndex)
                    stripBytes(stripOffset + 0) = sourceBytes(sourceOffset + blueIndex)
                Next

                Marshal.Copy(stripBytes, 0, stripPtr, stripSize)
                _stripBitmap.UnlockBits(stripData)

                frameGraphics.ResetTransform()
                frameGraphics.ScaleTransform(1, _scaleFactors(_columnIndex))

                ' A negative offset times a scale above 1 puts edge strips above the top. At
                ' column 0, y ≈ -16.64 * 1.333 ≈ -22.2 with a height of about 170.6, so the strip
                ' overruns both the top and the bottom of a 128-pixel frame.
                frameGraphics.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex))
            Next

            frameGraphics.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub

    ''' <summary>
    ''' Fills _rowHeights and _rowScales with values that rise and then fall between peak / 1.1 and
    ''' peak, repeated once per pass. It then runs SweepLeftToRight, with _offsetX2 starting at
    ''' _bottomValue, and passes the source frames through unchanged.
    ''' </summary>
    Public Sub RunBarTransitionFirst()
        AutoSaveTimer.Enabled = False
        DisableControls()

        Dim barValue As Single
        Dim barIndex As Short
        Dim peak As Single
        barIndex = 1

        ' The ratio of the two spinners is applied to every height to give its scale; for example,
        ' 110 and 55 give 2.
        Dim ratio As Single = ValueSpinner01.Value / ValueSpinner02.Value

        Dim passCount As Short
        ' The pass count is half the span from _bottomValue to _imageRightEdge, truncated by
        ' integer division. A span of 1 or less gives no passes and leaves barIndex at 1.
        passCount = (_imageRightEdge - _bottomValue)
        passCount = passCount \ 2

        ' peak is the larger spinner value; when the two are equal, the second is taken.
        If ValueSpinner01.Value > ValueSpinner02.Value Then
            peak = ValueSpinner01.Value
        Else
            peak = ValueSpinner02.Value
        End If

        For _passIndex = 1 To passCount
            ' Each pass rises in steps of 1 from peak / 1.1 to peak, then falls in steps of 2. A
            ' peak of 110 gives about eleven rising entries and six falling ones.
            For _columnIndex = peak / 1.1 To peak
                barValue = _columnIndex
                _rowHeights(barIndex) = barValue
                _rowScales(barIndex) = barValue * ratio
                ' barIndex is advanced before _indexValues is cleared, so the clearing covers
                ' index 2 through the final barIndex, and this method never touches index 1.
                barIndex = barIndex + 1
                _indexValues(barIndex) = 0
            Next
            For _columnIndex = peak To peak / 1.1 Step -2
                barValue = _columnIndex
                _rowHeights(barIndex) = barValue
                _rowScales(barIndex) = barValue * ratio
                barIndex = barIndex + 1
                _indexValues(barIndex) = 0
            Next
        Next

        ' Both fields receive one past the last filled index, which is also the last index cleared
        ' in _indexValues.
        _amplitude = barIndex
        _decayRate = barIndex

        _statusText = Localizer.GetString("SJ[")

        ' The sweep runs on the tables just filled; _endPosition, _offsetX2 and _pixelX2 are set
        ' only after it returns.
        SweepLeftToRight()

        _endPosition = _baseY
        ' Apart from the status key, this start position is the only difference from
        ' RunBarTransitionSecond, which uses _imageRightEdge.
        _offsetX2 = _bottomValue

        _hasStarted = True
        _pixelX2 = _offsetX2
        _frameDelay = ThresholdInput.Value * 20
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        For _frameIndex = 0 To _frameCount - 1
            ' Frames are shared by reference, not copied, so _renderedFrames and _sourceFrames
            ' point to the same bitmaps.
            _renderedFrames(_frameIndex) = _sourceFrames(_frameIndex)
        Next
        ' _isBusy is left as it was; only the strip builds and CopyFramesToBuffer clear it.
        EnableControls()
    End Sub

    ''' <summary>
    ''' Runs the same table build as RunBarTransitionFirst, with its own status key and with
    ''' _offsetX2 starting at _imageRightEdge.
    ''' </summary>
    Public Sub RunBarTransitionSecond()
        AutoSaveTimer.Enabled = False
        DisableControls()

        Dim barValue As Single
        Dim barIndex As Short
        Dim peak As Single
        barIndex = 1

        Dim ratio As Single = ValueSpinner01.Value / ValueSpinner02.Value
        Dim passCount As Short
        passCount = (_imageRightEdge - _bottomValue)
        passCount = passCount \ 2

        If ValueSpinner01.Value > ValueSpinner02.Value Then peak = ValueSpinner01.Value Else peak = ValueSpinner02.Value
        For _passIndex = 1 To passCount
            For _columnIndex = peak / 1.1 To peak
                barValue = _columnIndex
                _rowHeights(barIndex) = barValue
                _rowScales(barIndex) = barValue * ratio
                barIndex = barIndex + 1
                _indexValues(barIndex) = 0
            Next
            For _columnIndex = peak To peak / 1.1 Step -2
                barValue = _columnIndex
                _rowHeights(barIndex) = barValue
                _rowScales(barIndex) = barValue * ratio
                barIndex = barIndex + 1
                _indexValues(barIndex) = 0
            Next
        Next

        _amplitude = barIndex
        _decayRate = barIndex

        _statusText = Localizer.GetString("MJ[")

        SweepLeftToRight()

        _endPosition = _baseY
        _offsetX2 = _imageRightEdge

        _hasStarted = True
        _pixelX2 = _offsetX2
        _frameDelay = ThresholdInput.Value * 20
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        For _frameIndex = 0 To _frameCount - 1
            _renderedFrames(_frameIndex) = _sourceFrames(_frameIndex)
        Next
        EnableControls()
    End Sub

    ''' <summary>
    ''' Passes every source frame through as a rendered frame with no effect applied, using the same
    ''' opening and closing steps as the strip builds.
    ''' </summary>
    Public Sub CopyFramesToBuffer()
        _frameDelay = ThresholdInput.Value * 20
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False

        For _frameIndex = 0 To _frameCount - 1
            _renderedFrames(_frameIndex) = _sourceFrames(_frameIndex)
        Next
        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub

End Class
