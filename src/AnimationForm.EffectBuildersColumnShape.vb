' Builds the animation's frames by shifting each pixel column of every source frame up or down,
' using one of five offset profiles: a linear slope with shrinking height, a cosine wave, a
' sawtooth ramp, a peaked tent and a V-shaped dip. Each Build method first resets shared playback
' state and fills the per-column tables _offsetY and _scaleFactors. It then takes each of
' _frameCount source frames and copies one column at a time into the one-pixel-wide _stripBitmap.
' Each strip is drawn into a fresh _currentFrame at that column's offset and scale, and the
' finished frame goes into _renderedFrames at the same index. The fill loops run past the last
' column, so both tables must accept indices up to the bitmap width plus one.
Partial Public NotInheritable Class AnimationForm
    Inherits Form

    Public Sub BuildRippleAnimation()
        ' ThresholdInput.Value times 20 becomes _frameDelay. CShort throws an OverflowException
        ' once the product leaves Short range, so a value above about 1638 fails here before
        ' anything is built.
        _frameDelay = CShort(ThresholdInput.Value * 20)

        _isRunning = True

        _frameIndex = 0
        RenderFrame()


        ' Disables AutoSaveTimer before the frame loops run, and nothing in this method turns it
        ' back on.
        AutoSaveTimer.Enabled = False

        _isBusy = False
        ' _decayRate feeds the scale formula below: each pixel of offset removes 1.5 percent of a
        ' column's height.
        _decayRate = 0.015
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 1
        ' Only this bitmap's Width and Height are read before bmp is replaced by a source frame.
        ' The tables are therefore sized from the settings, not from the source frames.
        Dim bmp As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        Dim r As Single
        ' For this effect r is the frame height, so the offset slope is height / width per column,
        ' halved.
        r = bmp.Height
        _baseScale = CSng(LimitInput.Value)




        ' Runs to bmp.Width inclusive, so both tables need Width + 1 slots. With Width 100 and
        ' Height 50, column 40 gets offset 0.5 * 40 / 2 = 10 and scale 1 - 0.015 * 10 = 0.85, so
        ' columns further right sit lower and shorter.
        For _columnIndex = 0 To bmp.Width
            _offsetY(_columnIndex) = (r / bmp.Width) * _columnIndex / 2.0F
            Dim dist As Single = (r / bmp.Width) * _columnIndex / 2.0F
            _scaleFactors(_columnIndex) = 1 - _decayRate * dist
        Next
        ' _sourceFrames and _renderedFrames must both hold at least _frameCount entries, and each
        ' pass creates one new output bitmap.
        For _frameIndex = 0 To _frameCount - 1
            ' The previous strip is disposed before a new one is made. The strip is
            ' AnimationHeight tall, so a source frame taller than that would index past rgb1 in
            ' the row loop.
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            bmp = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            ' _cycleCounter advances once per built frame and wraps from 900 back to 0, cycling
            ' through 901 values.
            If _cycleCounter = 900 Then _cycleCounter = 0 Else _cycleCounter += 1
            Dim gr As Graphics = Graphics.FromImage(_currentFrame)

            Dim pf As System.Drawing.Imaging.PixelFormat
            pf = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            Dim rect As System.Drawing.Rectangle
            rect = New Rectangle(0, 0, bmp.Width, bmp.Height)
            Dim pd As System.Drawing.Imaging.BitmapData
            ' Locking as Format24bppRgb presents the pixels as three bytes each, whatever the
            ' source's own format, so the byte offsets below can rely on that layout.
            pd = bmp.LockBits(rect, System.Drawing.Imaging.ImageLockMode.ReadWrite, pf)

            Dim pp As Integer
            Dim srcPtr As System.IntPtr
            srcPtr = pd.Scan0

            ' Buffer size is stride times height, and width * 3 + width Mod 4 equals width * 3
            ' rounded up to a multiple of 4. For example, width 5 gives 15 + 1 = 16 bytes per row,
            ' and width 4 gives 12.
            pp = (bmp.Width * bmp.Height * 3) + ((bmp.Width Mod 4) * bmp.Height)



            Dim rgb(0 To pp - 1) As Byte

            ' Copies the whole locked frame into rgb so the column loop can read it after the bits
            ' are unlocked.
            System.Runtime.InteropServices.Marshal.Copy(srcPtr, rgb, 0, pp)

            System.Runtime.InteropServices.Marshal.Copy(rgb, 0, srcPtr, pp)
            bmp.UnlockBits(pd)

            Dim pf1 As System.Drawing.Imaging.PixelFormat
            pf1 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect1 As System.Drawing.Rectangle
            rect1 = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)

            Dim pp1 As Integer
            ' For the one-pixel strip this is 3 + 1 = 4 bytes per row, which is why the row loop
            ' steps through rgb1 in fours.
            pp1 = (_stripBitmap.Width * _stripBitmap.Height * 3) + ((_stripBitmap.Width Mod 4) * _stripBitmap.Height)
            Dim rgb1(0 To pp1 - 1) As Byte
            ' Each column is extracted and drawn on its own, so the strip is locked, filled and
            ' unlocked once per column.
            For _columnIndex = 0 To bmp.Width - 1

                Dim pd1 As System.Drawing.Imaging.BitmapData
                pd1 = _stripBitmap.LockBits(rect1, System.Drawing.Imaging.ImageLockMode.ReadWrite, pf1)

                Dim stripPtr As System.IntPtr
                stripPtr = pd1.Scan0

                ' Reading the strip first leaves its padding byte, offset 3 of each row, as it
                ' was; only bytes 0 to 2 are overwritten below.
                System.Runtime.InteropServices.Marshal.Copy(stripPtr, rgb1, 0, pp1)

                ' o1 to o3 are this column's three channel bytes within a source row. They go to
                ' the same positions in the strip row, so channel order is kept.
                Dim o3 As Integer = _columnIndex * 3 + 2
                Dim o2 As Integer = _columnIndex * 3 + 1
                Dim o1 As Integer = _columnIndex * 3 + 0
                ' Same stride formula as pp, so t1 lands on the first byte of each source row.
                Dim stride As Integer = bmp.Width * 3 + (bmp.Width Mod 4)
                For _rowIndex = 0 To bmp.Height - 1
                    Dim t2 As Integer = _rowIndex * 4
                    Dim t1 As Integer = _rowIndex * stride
                    rgb1(t2 + 2) = rgb(t1 + o3)
                    rgb1(t2 + 1) = rgb(t1 + o2)
                    rgb1(t2 + 0) = rgb(t1 + o1)
                Next

                ' Writes the filled column back. The strip has to be unlocked before DrawImage can
                ' read it.
                System.Runtime.InteropServices.Marshal.Copy(rgb1, 0, stripPtr, pp1)

                _stripBitmap.UnlockBits(pd1)
                ' ScaleTransform multiplies onto the current matrix, so without this reset the
                ' scales of earlier columns would compound.
                gr.ResetTransform()
                ' The vertical scale also applies to the drawn y position. In the example above,
                ' offset 10 with scale 0.85 puts the strip at y 8.5, at 0.85 of its height.
                gr.ScaleTransform(1, _scaleFactors(_columnIndex))
                gr.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex))

            Next
            gr.Dispose()
            ' Stores the finished frame by index; only the Graphics was disposed, and the bitmap
            ' is kept.
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        ' The For loop left _frameIndex at _frameCount, so playback is pointed back at the first
        ' frame.
        _frameIndex = 0
        EnableControls()


        _isBusy = False


    End Sub
    ''' <summary>
    ''' Follows the same pipeline as BuildRippleAnimation, but uses a cosine offset table and leaves
    ''' every scale at 1.
    ''' </summary>
    Public Sub BuildCosineAnimation()
        _frameDelay = CShort(ThresholdInput.Value * 20)

        _isRunning = True

        _frameIndex = 0
        RenderFrame()

        AutoSaveTimer.Enabled = False

        _isBusy = False
        _decayRate = 0.015
        ' _amplitude grows with AnimationHeight. The wave below peaks at 30 * _amplitude = 0.09 *
        ' AnimationHeight pixels, which is 9 for a height of 100.
        _amplitude = 0.06 * (WindowsApplication1.Settings1.Default.AnimationHeight / 20)

        _offsetBase = 0
        _baseScale2 = 0.4
        Dim bmp As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        Dim r As Single
        ' With _baseScale at 0.4, the cosine argument divides the column by r * 1.25, giving a
        ' period of 2.5 * r columns. For example, Width 90 gives r = 20 and a 50-column period.
        r = bmp.Width / 4.5
        _baseScale = _baseScale2

        ' The upper bound adds _offsetBase, which was just set to 0, so the table again needs
        ' Width + 1 slots.
        For _columnIndex = 0 To bmp.Width + _offsetBase
            ' Column 0 starts at the crest, +0.09 * Height. The offset reaches the matching
            ' negative value every half period and returns to the crest every full period.
            _offsetY(_columnIndex) = Math.Cos(Math.PI * (_columnIndex / (r / _baseScale / 2.0F))) * 30 * _amplitude
            Dim wave As Single = Math.Cos(Math.PI * (_columnIndex / (r / _baseScale / 2.0F))) * 30
            _scaleFactors(_columnIndex) = 1
        Next
        ' Uses the same per-frame column copy as BuildRippleAnimation. Because every scale is 1,
        ' strips are drawn at their true height.
        For _frameIndex = 0 To _frameCount - 1
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            bmp = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _cycleCounter = 900 Then _cycleCounter = 0 Else _cycleCounter += 1
            Dim gr As Graphics = Graphics.FromImage(_currentFrame)

            Dim pf As System.Drawing.Imaging.PixelFormat
            pf = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            Dim rect As System.Drawing.Rectangle
            rect = New Rectangle(0, 0, bmp.Width, bmp.Height)
            Dim pd As System.Drawing.Imaging.BitmapData
            pd = bmp.LockBits(rect, System.Drawing.Imaging.ImageLockMode.ReadWrite, pf)

            Dim pp As Integer
            Dim srcPtr As System.IntPtr
            srcPtr = pd.Scan0

            pp = (bmp.Width * bmp.Height * 3) + ((bmp.Width Mod 4) * bmp.Height)



            Dim rgb(0 To pp - 1) As Byte

            System.Runtime.InteropServices.Marshal.Copy(srcPtr, rgb, 0, pp)

            System.Runtime.InteropServices.Marshal.Copy(rgb, 0, srcPtr, pp)
            bmp.UnlockBits(pd)

            Dim pf1 As System.Drawing.Imaging.PixelFormat
            pf1 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect1 As System.Drawing.Rectangle
            rect1 = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)

            Dim pp1 As Integer
            pp1 = (_stripBitmap.Width * _stripBitmap.Height * 3) + ((_stripBitmap.Width Mod 4) * _stripBitmap.Height)
            Dim rgb1(0 To pp1 - 1) As Byte
            ' Each column is drawn at its wave offset, so a row of the source becomes a cosine
            ' curve in the output.
            For _columnIndex = 0 To bmp.Width - 1

                Dim pd1 As System.Drawing.Imaging.BitmapData
                pd1 = _stripBitmap.LockBits(rect1, System.Drawing.Imaging.ImageLockMode.ReadWrite, pf1)

                Dim stripPtr As System.IntPtr
                stripPtr = pd1.Scan0

                System.Runtime.InteropServices.Marshal.Copy(stripPtr, rgb1, 0, pp1)

                Dim o3 As Integer = _columnIndex * 3 + 2
                Dim o2 As Integer = _columnIndex * 3 + 1
                Dim o1 As Integer = _columnIndex * 3 + 0
                Dim stride As Integer = bmp.Width * 3 + (bmp.Width Mod 4)
                For _rowIndex = 0 To bmp.Height - 1
                    Dim t2 As Integer = _rowIndex * 4
                    Dim t1 As Integer = _rowIndex * stride
                    rgb1(t2 + 2) = rgb(t1 + o3)
                    rgb1(t2 + 1) = rgb(t1 + o2)
                    rgb1(t2 + 0) = rgb(t1 + o1)
                Next

                System.Runtime.InteropServices.Marshal.Copy(rgb1, 0, stripPtr, pp1)

                _stripBitmap.UnlockBits(pd1)
                gr.ResetTransform()
                gr.ScaleTransform(1, _scaleFactors(_columnIndex))
                gr.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex))

            Next
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        ' Returns the playback index to the first frame after the loop left it at _frameCount.
        _frameIndex = 0
        EnableControls()


        _isBusy = False
    End Sub
    ''' <summary>
    ''' Follows the same pipeline as BuildRippleAnimation with a sawtooth offset table: offsets fall
    ''' across the left half, then jump back and stay flat.
    ''' </summary>
    Public Sub BuildSlideAnimation()
        _frameDelay = CShort(ThresholdInput.Value * 20)

        _isRunning = True

        _frameIndex = 0
        RenderFrame()

        AutoSaveTimer.Enabled = False

        _isBusy = False
        Dim r As Single
        Dim half As Short
        Dim bmp As Bitmap
        ' Frames 32 pixels tall or less get a _decayRate of 0.1, and taller ones get 0.08. Every
        ' _scaleFactors entry below is set to 1 either way.
        If WindowsApplication1.Settings1.Default.AnimationHeight <= 32 Then _decayRate = 0.1 Else _decayRate = 0.08
        ' For a height of 64 this is 64 / 256 + 0.01 = 0.26 pixels per column.
        _amplitude = (WindowsApplication1.Settings1.Default.AnimationHeight / 256) + 0.01

        _offsetBase = 0
        _baseScale2 = 0

        bmp = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        r = bmp.Width / 4.5
        ' Assigning the Double Width / 2 to a Short rounds halves to even, so width 5 gives 2 and
        ' width 7 gives 4.
        half = bmp.Width / 2

        _baseScale = CSng(LimitInput.Value)

        ' Fills the left half in mirror order: index half - c gets -Height/4 + c * _amplitude, so
        ' column 0 holds the largest value. With Width 100 and Height 64, column 0 gets -16 + 50 *
        ' 0.26 = -3, and column 49 gets -15.74.
        For _columnIndex = 0 To half
            _offsetY(half - _columnIndex) = (0 - WindowsApplication1.Settings1.Default.AnimationHeight / 4) + (_columnIndex * _amplitude)
            Dim dist As Single = _columnIndex * _amplitude
            ' Indexed by _columnIndex rather than half - _columnIndex, but every value is 1, so
            ' the order changes nothing.
            _scaleFactors(_columnIndex) = 1
        Next
        ' Overwrites column half and fills up to Width + 1 with the value column 0 got, -3 in the
        ' example. The offset therefore jumps back up at the middle and stays flat to the right
        ' edge.
        For _columnIndex = half To bmp.Width + 1
            _offsetY(_columnIndex) = (0 - WindowsApplication1.Settings1.Default.AnimationHeight / 4) + half * _amplitude
            _scaleFactors(_columnIndex) = 1
        Next

        ' Frame construction uses the same column copy as the other builders; only the offset
        ' table differs.
        For _frameIndex = 0 To _frameCount - 1
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            bmp = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _cycleCounter = 900 Then _cycleCounter = 0 Else _cycleCounter += 1
            Dim gr As Graphics = Graphics.FromImage(_currentFrame)

            Dim pf As System.Drawing.Imaging.PixelFormat
            pf = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            Dim rect As System.Drawing.Rectangle
            rect = New Rectangle(0, 0, bmp.Width, bmp.Height)
            Dim pd As System.Drawing.Imaging.BitmapData
            pd = bmp.LockBits(rect, System.Drawing.Imaging.ImageLockMode.ReadWrite, pf)

            Dim pp As Integer
            Dim srcPtr As System.IntPtr
            srcPtr = pd.Scan0

            pp = (bmp.Width * bmp.Height * 3) + ((bmp.Width Mod 4) * bmp.Height)



            Dim rgb(0 To pp - 1) As Byte

            System.Runtime.InteropServices.Marshal.Copy(srcPtr, rgb, 0, pp)

            System.Runtime.InteropServices.Marshal.Copy(rgb, 0, srcPtr, pp)
            bmp.UnlockBits(pd)

            Dim pf1 As System.Drawing.Imaging.PixelFormat
            pf1 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect1 As System.Drawing.Rectangle
            rect1 = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)

            Dim pp1 As Integer
            pp1 = (_stripBitmap.Width * _stripBitmap.Height * 3) + ((_stripBitmap.Width Mod 4) * _stripBitmap.Height)
            Dim rgb1(0 To pp1 - 1) As Byte
            For _columnIndex = 0 To bmp.Width - 1

                Dim pd1 As System.Drawing.Imaging.BitmapData
                pd1 = _stripBitmap.LockBits(rect1, System.Drawing.Imaging.ImageLockMode.ReadWrite, pf1)

                Dim stripPtr As System.IntPtr
                stripPtr = pd1.Scan0

                System.Runtime.InteropServices.Marshal.Copy(stripPtr, rgb1, 0, pp1)

                Dim o3 As Integer = _columnIndex * 3 + 2
                Dim o2 As Integer = _columnIndex * 3 + 1
                Dim o1 As Integer = _columnIndex * 3 + 0
                Dim stride As Integer = bmp.Width * 3 + (bmp.Width Mod 4)
                For _rowIndex = 0 To bmp.Height - 1
                    Dim t2 As Integer = _rowIndex * 4
                    Dim t1 As Integer = _rowIndex * stride
                    rgb1(t2 + 2) = rgb(t1 + o3)
                    rgb1(t2 + 1) = rgb(t1 + o2)
                    rgb1(t2 + 0) = rgb(t1 + o1)
                Next

                System.Runtime.InteropServices.Marshal.Copy(rgb1, 0, stripPtr, pp1)

                _stripBitmap.UnlockBits(pd1)
                gr.ResetTransform()
                gr.ScaleTransform(1, _scaleFactors(_columnIndex))
                ' Negative offsets place the strip's top above the frame, and that part is clipped
                ' by the bitmap's bounds.
                gr.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex))

            Next
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        ' Returns the playback index to the first frame after the loop left it at _frameCount.
        _frameIndex = 0
        EnableControls()


        _isBusy = False

    End Sub
    ''' <summary>
    ''' Follows the same pipeline with a tent-shaped offset table that peaks at the middle column.
    ''' </summary>
    Public Sub BuildTaperAnimation()
        _frameDelay = CShort(ThresholdInput.Value * 20)

        _isRunning = True

        _frameIndex = 0
        RenderFrame()

        AutoSaveTimer.Enabled = False

        _isBusy = False

        _decayRate = 0
        ' For Width 100 and Height 100 this is 20 / 100 * (100 / 150) * 8, about 1.067 pixels per
        ' column. Wider frames get a gentler slope.
        _amplitude = (20 / (WindowsApplication1.Settings1.Default.AnimationWidth) * (WindowsApplication1.Settings1.Default.AnimationHeight / (100 + WindowsApplication1.Settings1.Default.AnimationHeight / 2)) * 8)
        _offsetBase = 0
        _baseScale2 = 0
        Dim bmp As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        ' Width / 2 is rounded into a Short, halves to even, as in BuildSlideAnimation.
        Dim half As Short = bmp.Width / 2


        ' The left half rises from -Height/4 at column 0 by _amplitude per column. In the example
        ' it climbs from -25 to about 28.3 at column 50.
        For _columnIndex = 0 To half
            _offsetY(_columnIndex) = (0 - WindowsApplication1.Settings1.Default.AnimationHeight / 4) + (_columnIndex * _amplitude)
            Dim dist As Single = _columnIndex * _amplitude
            _scaleFactors(_columnIndex) = 1
        Next

        ' The right half mirrors it as -Height/4 + (Width - c) * _amplitude. For an even width it
        ' meets the left half at column half and falls back to -25 at column Width; column Width +
        ' 1 goes about 1.07 lower.
        For _columnIndex = half To bmp.Width + 1
            _offsetY(_columnIndex) = (0 - WindowsApplication1.Settings1.Default.AnimationHeight / 4) + (bmp.Width - _columnIndex) * _amplitude
            Dim dist As Single = 1 + (bmp.Width - _columnIndex) * _amplitude
            _scaleFactors(_columnIndex) = 1
        Next
        ' The per-frame column copy and draw are the same as in BuildRippleAnimation.
        For _frameIndex = 0 To _frameCount - 1
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            bmp = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _cycleCounter = 900 Then _cycleCounter = 0 Else _cycleCounter += 1
            Dim gr As Graphics = Graphics.FromImage(_currentFrame)

            Dim pf As System.Drawing.Imaging.PixelFormat
            pf = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            Dim rect As System.Drawing.Rectangle
            rect = New Rectangle(0, 0, bmp.Width, bmp.Height)
            Dim pd As System.Drawing.Imaging.BitmapData
            pd = bmp.LockBits(rect, System.Drawing.Imaging.ImageLockMode.ReadWrite, pf)

            Dim pp As Integer
            Dim srcPtr As System.IntPtr
            srcPtr = pd.Scan0

            pp = (bmp.Width * bmp.Height * 3) + ((bmp.Width Mod 4) * bmp.Height)



            Dim rgb(0 To pp - 1) As Byte

            System.Runtime.InteropServices.Marshal.Copy(srcPtr, rgb, 0, pp)

            System.Runtime.InteropServices.Marshal.Copy(rgb, 0, srcPtr, pp)
            bmp.UnlockBits(pd)

            Dim pf1 As System.Drawing.Imaging.PixelFormat
            pf1 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect1 As System.Drawing.Rectangle
            rect1 = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)

            Dim pp1 As Integer
            pp1 = (_stripBitmap.Width * _stripBitmap.Height * 3) + ((_stripBitmap.Width Mod 4) * _stripBitmap.Height)
            Dim rgb1(0 To pp1 - 1) As Byte
            For _columnIndex = 0 To bmp.Width - 1

                Dim pd1 As System.Drawing.Imaging.BitmapData
                pd1 = _stripBitmap.LockBits(rect1, System.Drawing.Imaging.ImageLockMode.ReadWrite, pf1)

                Dim stripPtr As System.IntPtr
                stripPtr = pd1.Scan0

                System.Runtime.InteropServices.Marshal.Copy(stripPtr, rgb1, 0, pp1)

                Dim o3 As Integer = _columnIndex * 3 + 2
                Dim o2 As Integer = _columnIndex * 3 + 1
                Dim o1 As Integer = _columnIndex * 3 + 0
                Dim stride As Integer = bmp.Width * 3 + (bmp.Width Mod 4)
                For _rowIndex = 0 To bmp.Height - 1
                    Dim t2 As Integer = _rowIndex * 4
                    Dim t1 As Integer = _rowIndex * stride
                    rgb1(t2 + 2) = rgb(t1 + o3)
                    rgb1(t2 + 1) = rgb(t1 + o2)
                    rgb1(t2 + 0) = rgb(t1 + o1)
                Next

                System.Runtime.InteropServices.Marshal.Copy(rgb1, 0, stripPtr, pp1)

                _stripBitmap.UnlockBits(pd1)
                gr.ResetTransform()
                gr.ScaleTransform(1, _scaleFactors(_columnIndex))
                gr.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex))

            Next
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        ' Returns the playback index to the first frame after the loop left it at _frameCount.
        _frameIndex = 0
        EnableControls()


        _isBusy = False
    End Sub
    ''' <summary>
    ''' Follows the same pipeline with a V-shaped offset table whose smallest offset is at the
    ''' middle column.
    ''' </summary>
    Public Sub BuildShearAnimation()
        _frameDelay = CShort(ThresholdInput.Value * 20)


        _isRunning = True

        _frameIndex = 0
        RenderFrame()

        AutoSaveTimer.Enabled = False

        _isBusy = False


        Dim r As Single
        Dim half As Short
        Dim bmp As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        If WindowsApplication1.Settings1.Default.AnimationHeight <= 32 Then _decayRate = 0.1 Else _decayRate = 0.08
        ' _amplitude is Height / 192, which is 0.5 for a height of 96.
        _amplitude = WindowsApplication1.Settings1.Default.AnimationHeight / 192
        ' _offsetBase and _baseScale2 take the HeightInput and LimitInput values here, where the
        ' other builders set fixed numbers.
        _offsetBase = CSng(HeightInput.Value)
        _baseScale2 = CSng(LimitInput.Value)

        r = bmp.Width / 4.5

        _baseScale = CSng(LimitInput.Value)

        half = bmp.Width / 2


        ' The left half starts at Height/2 and falls by _amplitude per column. With Width 100 and
        ' Height 96 that is 48 at column 0 and 23 at column 50.
        For _columnIndex = 0 To half
            _offsetY(_columnIndex) = (bmp.Height / 2) - _columnIndex * _amplitude
            Dim dist As Single = _columnIndex * _amplitude
            _scaleFactors(_columnIndex) = 1
        Next


        For _columnIndex = half To bmp.Width + 1

            ' Simplifies to Height/2 - (2 * half - c) * _amplitude. It continues from 23 at column
            ' 50 and climbs back to 48 at column 100, mirroring the left half.
            _offsetY(_columnIndex) = (bmp.Height / 2) - half * _amplitude - (half - _columnIndex) * _amplitude
            Dim dist As Single = 1 + (bmp.Width - _columnIndex) * _amplitude
            _scaleFactors(_columnIndex) = 1
        Next
        ' Builds each output frame with the same strip copy as the other builders, using the V
        ' offsets.
        For _frameIndex = 0 To _frameCount - 1
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            bmp = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _cycleCounter = 900 Then _cycleCounter = 0 Else _cycleCounter += 1

            Dim gr As Graphics = Graphics.FromImage(_currentFrame)

            Dim pf As System.Drawing.Imaging.PixelFormat
            pf = System.Drawing.Imaging.PixelFormat.Format24bppRgb
            Dim rect As System.Drawing.Rectangle
            rect = New Rectangle(0, 0, bmp.Width, bmp.Height)
            Dim pd As System.Drawing.Imaging.BitmapData
            pd = bmp.LockBits(rect, System.Drawing.Imaging.ImageLockMode.ReadWrite, pf)

            Dim pp As Integer
            Dim srcPtr As System.IntPtr
            srcPtr = pd.Scan0

            pp = (bmp.Width * bmp.Height * 3) + ((bmp.Width Mod 4) * bmp.Height)



            Dim rgb(0 To pp - 1) As Byte

            System.Runtime.InteropServices.Marshal.Copy(srcPtr, rgb, 0, pp)

            System.Runtime.InteropServices.Marshal.Copy(rgb, 0, srcPtr, pp)
            bmp.UnlockBits(pd)

            Dim pf1 As System.Drawing.Imaging.PixelFormat
            pf1 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect1 As System.Drawing.Rectangle
            rect1 = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)

            Dim pp1 As Integer
            pp1 = (_stripBitmap.Width * _stripBitmap.Height * 3) + ((_stripBitmap.Width Mod 4) * _stripBitmap.Height)
            Dim rgb1(0 To pp1 - 1) As Byte
            For _columnIndex = 0 To bmp.Width - 1

                Dim pd1 As System.Drawing.Imaging.BitmapData
                pd1 = _stripBitmap.LockBits(rect1, System.Drawing.Imaging.ImageLockMode.ReadWrite, pf1)

                Dim stripPtr As System.IntPtr
                stripPtr = pd1.Scan0

                System.Runtime.InteropServices.Marshal.Copy(stripPtr, rgb1, 0, pp1)

                Dim o3 As Integer = _columnIndex * 3 + 2
                Dim o2 As Integer = _columnIndex * 3 + 1
                Dim o1 As Integer = _columnIndex * 3 + 0
                Dim stride As Integer = bmp.Width * 3 + (bmp.Width Mod 4)
                For _rowIndex = 0 To bmp.Height - 1
                    Dim t2 As Integer = _rowIndex * 4
                    Dim t1 As Integer = _rowIndex * stride
                    rgb1(t2 + 2) = rgb(t1 + o3)
                    rgb1(t2 + 1) = rgb(t1 + o2)
                    rgb1(t2 + 0) = rgb(t1 + o1)
                Next

                System.Runtime.InteropServices.Marshal.Copy(rgb1, 0, stripPtr, pp1)

                _stripBitmap.UnlockBits(pd1)
                gr.ResetTransform()
                gr.ScaleTransform(1, _scaleFactors(_columnIndex))
                gr.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex))

            Next
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        ' Returns the playback index to the first frame after the loop left it at _frameCount,
        ' before the controls are re-enabled.
        _frameIndex = 0
        EnableControls()

        _isBusy = False

    End Sub

End Class
