' Distorts each source frame by cutting it into one-pixel strips (columns, or rows in the vertical
' wave) and redrawing every strip with its own offset and stretch. Each builder first fills the
' shared _offsetY and _scaleFactors tables, one table row per phase. It then walks the frames:
' _cycleCounter picks the phase row, the frame's bytes are read through LockBits, and each strip
' is copied into _stripBitmap and drawn into a new bitmap kept in _renderedFrames. The tables must
' be filled before the frame loop reads them. Source frames must match the AnimationWidth ×
' AnimationHeight settings, since table indexes use that size.
Imports System.Runtime.InteropServices

Partial Public NotInheritable Class AnimationForm
    Inherits System.Windows.Forms.Form
#Region "main"
#End Region

    ''' <summary>
    ''' Moves a cosine hump across the image by shifting each pixel column vertically. Table row r
    ''' centres the hump on column r, and every scale factor is 1, so columns are moved but never
    ''' stretched.
    ''' </summary>
    Public Sub GenerateSwayFrames()
        _frameDelay = WindowsApplication1.Settings1.Default.AnimationWidth
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False
        ' btmstart is only read for its width and height, which set the length of each table row.
        Dim btmstart As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        Dim zoom As Single
        zoom = btmstart.Width + 18
        ' One table row per frame, plus two more. The inner loop runs to column = width inclusive,
        ' so _offsetY and _scaleFactors need at least (_frameCount + 2) × width + 1 entries.
        _offsetBase = _frameCount
        ' Hump shape: half-width H/3 columns, depth H/4 pixels, and 256/H degrees of cosine per
        ' column. For H = 300 that is 100 columns, 75 px and about 0.853° per column, so the edge
        ' sits near 85°, where the cosine is close to 0 and the hump fades out.
        _baseScale2 = WindowsApplication1.Settings1.Default.AnimationHeight / 3
        _amplitude = WindowsApplication1.Settings1.Default.AnimationHeight / 4
        _decayRate = 256 / WindowsApplication1.Settings1.Default.AnimationHeight
        _cycleCounter = 0 : _frameIndex = 0
        _columnPosition = 3.84 / btmstart.Height
        For _rowIndex = 0 To _offsetBase + 1
            For _columnIndex = 0 To btmstart.Width
                ' Only columns closer than _baseScale2 to column _rowIndex get an offset. Example
                ' with H = 300 and row 0: column 0 gives −cos(0) × 75 = −75, so it is drawn 75 px
                ' higher. Column 99 gives about −cos(84.5°) × 75 ≈ −7, and column 100 and beyond
                ' give 0.
                If _columnIndex - _rowIndex < _baseScale2 And _columnIndex - _rowIndex > -_baseScale2 Then
                    _offsetY(_columnIndex + _rowIndex * btmstart.Width) = -Math.Cos(Math.PI * ((_columnIndex - _rowIndex) * _decayRate / 180)) * _amplitude
                Else
                    _offsetY(_columnIndex + _rowIndex * btmstart.Width) = 0
                End If
                ' Every factor is 1, so the ScaleTransform calls in the drawing loop, which are
                ' not reset per column, leave the matrix at identity.
                _scaleFactors(_columnIndex + _rowIndex * btmstart.Width) = 1
            Next
        Next
        For _frameIndex = 0 To _frameCount - 1
            Dim start As Bitmap
            ' The strip field is reused across frames and across builders, so the previous strip
            ' is disposed before a fresh 1 × height strip replaces it.
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            start = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            ' _cycleCounter selects the table row (phase) for this frame. It advances by the combo
            ' box value, taken as a number, and wraps to 0 when the next step would reach
            ' _frameCount. Example with 30 frames and step 2: rows 2, 4, … 28, then 0. The first
            ' frame therefore already uses row 2.
            If _cycleCounter + SelectionComboBox.Text < _frameCount Then
                If _cycleCounter + SelectionComboBox.Text < _frameCount Then
                    _cycleCounter = _cycleCounter + SelectionComboBox.Text
                End If
            Else
                _cycleCounter = 0
            End If
            Dim g As Graphics = Graphics.FromImage(_currentFrame)
            Dim pxf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim bits As New Rectangle(0, 0, start.Width, start.Height)
            ' LockBits with Format24bppRgb returns 3 bytes per pixel in blue, green, red order,
            ' converted from the bitmap's own format when that differs.
            Dim bmpData As System.Drawing.Imaging.BitmapData = start.LockBits(bits, Imaging.ImageLockMode.ReadWrite, pxf)
            Dim ptr As IntPtr = bmpData.Scan0
            ' The 24bpp stride is width × 3 rounded up to a multiple of 4. That padding always
            ' equals width Mod 4 (3w ≡ −w mod 4), so this is exactly stride × height. Example:
            ' width 101 gives 303 + 1 = 304 bytes per row.
            Dim bmpBytes As Integer = start.Width * start.Height * 3 + (start.Width Mod 4) * start.Height
            Dim BMPBUFF1(bmpBytes - 1) As Byte
            ' BMPBUFF1 holds the whole source frame from here on, so the frame can be unlocked
            ' before the per-column work.
            System.Runtime.InteropServices.Marshal.Copy(ptr, BMPBUFF1, 0, bmpBytes)
            Marshal.Copy(BMPBUFF1, 0, ptr, bmpBytes)
            start.UnlockBits(bmpData)
            Dim pxfin As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim binm As New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            ' For the 1 × H strip the stride is 3 + 1 = 4 bytes, so binb is 4 × height and strip
            ' row n starts at byte n × 4.
            Dim binb As Integer = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height
            Dim BUFFIN1(binb - 1) As Byte
            ' Each pass copies one source column into the strip and then draws it at x = column,
            ' using that column's entry in the current phase row.
            For _columnIndex = 0 To start.Width - 1
                ' The strip must be unlocked before DrawImage can use it, so it is locked, filled
                ' and unlocked once per column.
                Dim bmpDatatemp As System.Drawing.Imaging.BitmapData = _stripBitmap.LockBits(binm, Imaging.ImageLockMode.ReadWrite, pxfin)
                Dim tmp As IntPtr = bmpDatatemp.Scan0
                Marshal.Copy(tmp, BUFFIN1, 0, binb)
                ' These are the byte offsets 0, 1 and 2 of pixel column _columnIndex within a
                ' source row. The three bytes keep their order when copied.
                Dim bingid As Integer = _columnIndex * 3 + 2
                Dim bing As Integer = _columnIndex * 3 + 1
                Dim binr As Integer = _columnIndex * 3 + 0
                Dim bwid As Integer = start.Width * 3 + start.Width Mod 4
                For _rowIndex = 0 To start.Height - 1
                    Dim id As Integer = _rowIndex * 4
                    Dim posid As Integer = _rowIndex * bwid
                    ' Example with a 101-wide source, column 5, row 2: bytes 608 + 15 to 608 + 17
                    ' go into strip bytes 8 to 10.
                    BUFFIN1(id + 2) = BMPBUFF1(posid + bingid)
                    BUFFIN1(id + 1) = BMPBUFF1(posid + bing)
                    BUFFIN1(id + 0) = BMPBUFF1(posid + binr)
                Next
                Marshal.Copy(BUFFIN1, 0, tmp, binb)
                _stripBitmap.UnlockBits(bmpDatatemp)
                ' Factors at or below 0 are replaced by 0.001, which keeps the matrix invertible
                ' and unflipped; such a column collapses to almost nothing. The index is column +
                ' phase row × width, matching how the table was filled.
                If _scaleFactors(_columnIndex + _cycleCounter * start.Width) > 0 Then g.ScaleTransform(1, _scaleFactors(_columnIndex + _cycleCounter * start.Width)) Else g.ScaleTransform(1, 0.001)

                g.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)
                ' The strip's top is placed at y = offset. A negative offset lifts the column, and
                ' the uncovered bottom of the new bitmap is left transparent.
                g.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex + _cycleCounter * start.Width))

            Next
            g.Dispose()
            ' The new bitmap is stored, not disposed; _renderedFrames keeps it from here on.
            _renderedFrames(_frameIndex) = _currentFrame
        Next
        ' The count is divided by the step only after rendering. 30 frames with step 2 leave
        ' _frameCount at 15, although all 30 slots of _renderedFrames were filled.
        _frameCount = _frameCount / SelectionComboBox.Text
        _frameIndex = 0


        EnableControls()
        _isBusy = False
    End Sub

    ''' <summary>
    ''' Same hump as GenerateSwayFrames, but each column is also stretched vertically in proportion
    ''' to how far it is lifted.
    ''' </summary>
    Public Sub GenerateSwayFramesScaled()
        _frameDelay = WindowsApplication1.Settings1.Default.AnimationWidth
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False
        Dim btmstart As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        Dim zoom As Single
        zoom = btmstart.Width + 18
        _offsetBase = _frameCount
        _baseScale2 = WindowsApplication1.Settings1.Default.AnimationHeight / 3
        _amplitude = WindowsApplication1.Settings1.Default.AnimationHeight / 4
        _decayRate = 256 / WindowsApplication1.Settings1.Default.AnimationHeight
        _cycleCounter = 0 : _frameIndex = 0
        _columnPosition = 3.84 / btmstart.Height
        For _rowIndex = 0 To _offsetBase + 1
            For _columnIndex = 0 To btmstart.Width
                If _columnIndex - _rowIndex < _baseScale2 And _columnIndex - _rowIndex > -_baseScale2 Then
                    _offsetY(_columnIndex + _rowIndex * btmstart.Width) = -Math.Cos(Math.PI * ((_columnIndex - _rowIndex) * _decayRate / 180)) * _amplitude
                Else
                    _offsetY(_columnIndex + _rowIndex * btmstart.Width) = 0
                End If
                ' Scale = 1 − offset × 3.84/H. The offset lies between −H/4 and 0, so the factor
                ' runs from 1 up to 1 + 0.96 = 1.96. Example with H = 300: offset −75 gives 1 + 75
                ' × 0.0128 = 1.96, and offset −7.2 gives about 1.09.
                _scaleFactors(_columnIndex + _rowIndex * btmstart.Width) = 1 - _offsetY(_columnIndex + _rowIndex * btmstart.Width) * _columnPosition
            Next
        Next
        For _frameIndex = 0 To _frameCount - 1
            Dim start As Bitmap
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            start = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _cycleCounter + SelectionComboBox.Text < _frameCount Then
                If _cycleCounter + SelectionComboBox.Text < _frameCount Then
                    _cycleCounter = _cycleCounter + SelectionComboBox.Text
                End If
            Else
                _cycleCounter = 0
            End If
            Dim g As Graphics = Graphics.FromImage(_currentFrame)
            Dim pxf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim bits As New Rectangle(0, 0, start.Width, start.Height)
            Dim bmpData As System.Drawing.Imaging.BitmapData = start.LockBits(bits, Imaging.ImageLockMode.ReadWrite, pxf)
            Dim ptr As IntPtr = bmpData.Scan0
            Dim bmpBytes As Integer = start.Width * start.Height * 3 + (start.Width Mod 4) * start.Height
            Dim BMPBUFF1(bmpBytes - 1) As Byte
            System.Runtime.InteropServices.Marshal.Copy(ptr, BMPBUFF1, 0, bmpBytes)
            Marshal.Copy(BMPBUFF1, 0, ptr, bmpBytes)
            start.UnlockBits(bmpData)
            Dim pxfin As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim binm As New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            Dim binb As Integer = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height
            Dim BUFFIN1(binb - 1) As Byte
            For _columnIndex = 0 To start.Width - 1
                Dim bmpDatatemp As System.Drawing.Imaging.BitmapData = _stripBitmap.LockBits(binm, Imaging.ImageLockMode.ReadWrite, pxfin)
                Dim tmp As IntPtr = bmpDatatemp.Scan0
                Marshal.Copy(tmp, BUFFIN1, 0, binb)
                Dim bingid As Integer = _columnIndex * 3 + 2
                Dim bing As Integer = _columnIndex * 3 + 1
                Dim binr As Integer = _columnIndex * 3 + 0
                Dim bwid As Integer = start.Width * 3 + start.Width Mod 4
                For _rowIndex = 0 To start.Height - 1
                    Dim id As Integer = _rowIndex * 4
                    Dim posid As Integer = _rowIndex * bwid
                    BUFFIN1(id + 2) = BMPBUFF1(posid + bingid)
                    BUFFIN1(id + 1) = BMPBUFF1(posid + bing)
                    BUFFIN1(id + 0) = BMPBUFF1(posid + binr)
                Next
                Marshal.Copy(BUFFIN1, 0, tmp, binb)
                _stripBitmap.UnlockBits(bmpDatatemp)
                ' The matrix is reset per column so each column gets only its own factor;
                ' otherwise the factors would multiply across all the columns drawn so far.
                g.ResetTransform()
                If _scaleFactors(_columnIndex + _cycleCounter * start.Width) > 0 Then g.ScaleTransform(1, _scaleFactors(_columnIndex + _cycleCounter * start.Width)) Else g.ScaleTransform(1, 0.001)

                g.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)
                ' The draw position is scaled along with the strip, so its top lands at offset ×
                ' factor. For offset −75 and factor 1.96 that is about −147, and the 300-px strip
                ' then spans 588 px, clipped by the bitmap.
                g.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex + _cycleCounter * start.Width))

            Next
            g.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next
        _frameCount = _frameCount / SelectionComboBox.Text
        _frameIndex = 0


        EnableControls()
        _isBusy = False
    End Sub

    ''' <summary>
    ''' Builds a standing horizontal wave: one cosine period across the width, whose depth grows and
    ''' shrinks over a 40-row cycle. Columns are both shifted and stretched vertically.
    ''' </summary>
    Public Sub GenerateWaveFrames()
        _frameDelay = 40
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False
        _decayRate = 0.015
        ' Amplitude grows with height: H = 420 gives 0.02 + 0.2 = 0.22.
        _amplitude = 0.02 + WindowsApplication1.Settings1.Default.AnimationHeight / 2100
        _offsetBase = 40
        ' Since zoom is 64, zoom / _baseScale equals the width, so the cosine argument π × c /
        ' (W/2) makes one full period across the image. For W = 320, column 80 sits at π/2 (cos 0)
        ' and column 160 at π (cos −1).
        _baseScale2 = 64 / WindowsApplication1.Settings1.Default.AnimationWidth
        Dim btmstart As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        Dim zoom As Single
        zoom = 64
        _baseScale = _baseScale2


        Dim i As Single
        Dim q As Single
        ' Rows 0 to 21 ramp the wave up linearly with _rowIndex. Rows 20 and 21 are then
        ' overwritten by the next loop, so the envelope is a triangle that peaks at row 20. The
        ' tables need at least 42 × width + 1 entries, since row 41 and column = width are
        ' written.
        For _rowIndex = 0 To _offsetBase / 2 + 1
            For _columnIndex = 0 To btmstart.Width
                _offsetY(_columnIndex + _rowIndex * btmstart.Width) = Math.Cos(Math.PI * (_columnIndex / (zoom / _baseScale / 2))) * 15 * _amplitude * _rowIndex
                i = Math.Cos(Math.PI * (_columnIndex / (zoom / _baseScale / 2))) * (5120 / WindowsApplication1.Settings1.Default.AnimationWidth * _amplitude) * _rowIndex
                ' Example with H = 420, W = 320, column 0, row 10: offset = 15 × 0.22 × 10 = 33
                ' px, and i = 16 × 0.22 × 10 = 35.2, giving scale 1 − 0.015 × 35.2 ≈ 0.47. At row
                ' 20, i reaches 70.4 and the scale ≈ −0.06.
                _scaleFactors(_columnIndex + _rowIndex * btmstart.Width) = 1 - _decayRate * i
            Next
        Next
        ' These rows use (40 − row), which is 0 at row 40 and −1 at row 41. The phase counter
        ' below stays under 40, so neither row is drawn.
        For _rowIndex = _offsetBase / 2 To _offsetBase + 1
            For _columnIndex = 0 To btmstart.Width
                _offsetY(_columnIndex + _rowIndex * btmstart.Width) = Math.Cos(Math.PI * (_columnIndex / (zoom / _baseScale / 2))) * 15 * _amplitude * (_offsetBase - _rowIndex)
                i = Math.Cos(Math.PI * (_columnIndex / (zoom / _baseScale / 2))) * (5120 / WindowsApplication1.Settings1.Default.AnimationWidth * _amplitude) * (_offsetBase - _rowIndex)
                _scaleFactors(_columnIndex + _rowIndex * btmstart.Width) = 1 - _decayRate * i
            Next
        Next
        _cycleCounter = 0 : _frameIndex = 0
        For _frameIndex = 0 To _frameCount - 1
            Dim start As Bitmap
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            start = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            ' The phase wraps at _offsetBase (40) rather than _frameCount, so the wave repeats
            ' about every 40 / step frames whatever the frame count. Step 1 gives rows 1 to 39,
            ' then 0.
            If _cycleCounter + SelectionComboBox.Text < _offsetBase Then
                If _cycleCounter + SelectionComboBox.Text < _offsetBase Then
                    _cycleCounter = _cycleCounter + SelectionComboBox.Text
                End If
            Else
                _cycleCounter = 0
            End If
            Dim g As Graphics = Graphics.FromImage(_currentFrame)
            Dim pxf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim bits As New Rectangle(0, 0, start.Width, start.Height)
            Dim bmpData As System.Drawing.Imaging.BitmapData = start.LockBits(bits, Imaging.ImageLockMode.ReadWrite, pxf)
            Dim ptr As IntPtr = bmpData.Scan0
            Dim bmpBytes As Integer = start.Width * start.Height * 3 + (start.Width Mod 4) * start.Height
            Dim BMPBUFF1(bmpBytes - 1) As Byte
            System.Runtime.InteropServices.Marshal.Copy(ptr, BMPBUFF1, 0, bmpBytes)
            Marshal.Copy(BMPBUFF1, 0, ptr, bmpBytes)
            start.UnlockBits(bmpData)
            Dim pxfin As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim binm As New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            Dim binb As Integer = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height
            Dim BUFFIN1(binb - 1) As Byte
            For _columnIndex = 0 To start.Width - 1
                Dim bmpDatatemp As System.Drawing.Imaging.BitmapData = _stripBitmap.LockBits(binm, Imaging.ImageLockMode.ReadWrite, pxfin)
                Dim tmp As IntPtr = bmpDatatemp.Scan0
                Marshal.Copy(tmp, BUFFIN1, 0, binb)
                Dim bingid As Integer = _columnIndex * 3 + 2
                Dim bing As Integer = _columnIndex * 3 + 1
                Dim binr As Integer = _columnIndex * 3 + 0
                Dim bwid As Integer = start.Width * 3 + start.Width Mod 4
                For _rowIndex = 0 To start.Height - 1
                    Dim id As Integer = _rowIndex * 4
                    Dim posid As Integer = _rowIndex * bwid
                    BUFFIN1(id + 2) = BMPBUFF1(posid + bingid)
                    BUFFIN1(id + 1) = BMPBUFF1(posid + bing)
                    BUFFIN1(id + 0) = BMPBUFF1(posid + binr)
                Next
                Marshal.Copy(BUFFIN1, 0, tmp, binb)
                _stripBitmap.UnlockBits(bmpDatatemp)
                g.ResetTransform()
                ' Large phases push the factor below zero, as in the row-20 example, so this
                ' effect does reach the 0.001 clamp.
                If _scaleFactors(_columnIndex + _cycleCounter * start.Width) > 0 Then g.ScaleTransform(1, _scaleFactors(_columnIndex + _cycleCounter * start.Width)) Else g.ScaleTransform(1, 0.001)

                g.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)
                ' Where the cosine is positive the offset is positive and the column moves down.
                ' The offset is scaled by the factor too, so at factor 0.001 the column and its
                ' offset both shrink toward y = 0.
                g.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex + _cycleCounter * start.Width))

            Next
            g.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next
        _frameCount = _frameCount / SelectionComboBox.Text
        _frameIndex = 0

        EnableControls()
        _isBusy = False
    End Sub

    ''' <summary>
    ''' The same wave turned through 90°: one cosine period down the height, with each pixel row
    ''' shifted and stretched horizontally over a 20-step cycle. Tables are indexed by image row +
    ''' phase × height.
    ''' </summary>
    Public Sub GenerateVerticalWaveFrames()
        ' CShort throws an overflow exception when threshold × 20 falls outside the Short range.
        _frameDelay = CShort(ThresholdInput.Value * 20)
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False

        _decayRate = 0.015
        ' Amplitude grows with width: W = 340 gives 0.05 + 0.2 = 0.25.
        _amplitude = 0.05 + WindowsApplication1.Settings1.Default.AnimationWidth / 1700
        _offsetBase = 20
        _baseScale2 = 1
        Dim btmstart As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        Dim zoom As Single
        ' zoom is the height and _baseScale is 1, so the argument is π × c / (H/2): one full
        ' period over the image height.
        zoom = btmstart.Height
        _baseScale = _baseScale2

        Dim i As Single
        Dim q As Single
        ' Here _columnIndex runs over image rows, from 0 to height. Phases 0 to 11 ramp up, and
        ' phases 10 to 20 ramp down with (20 − phase), overwriting 10 and 11, so the peak is phase
        ' 10 and phase 20 is flat. The tables need at least 21 × height + 1 entries.
        For _rowIndex = 0 To _offsetBase / 2 + 1
            For _columnIndex = 0 To btmstart.Height
                _offsetY(_columnIndex + _rowIndex * btmstart.Height) = Math.Cos(Math.PI * (_columnIndex / (zoom / _baseScale / 2))) * 15 * _amplitude * _rowIndex
                i = Math.Cos(Math.PI * (_columnIndex / (zoom / _baseScale / 2))) * (2560 / WindowsApplication1.Settings1.Default.AnimationWidth * _amplitude) * _rowIndex
                ' Example with W = 340, image row 0, phase 10: offset = 15 × 0.25 × 10 = 37.5 px,
                ' and i ≈ 7.53 × 0.25 × 10 ≈ 18.8, giving scale ≈ 1 − 0.28 = 0.72.
                _scaleFactors(_columnIndex + _rowIndex * btmstart.Height) = 1 - _decayRate * i
            Next
        Next
        For _rowIndex = _offsetBase / 2 To _offsetBase
            For _columnIndex = 0 To btmstart.Height
                _offsetY(_columnIndex + _rowIndex * btmstart.Height) = Math.Cos(Math.PI * (_columnIndex / (zoom / _baseScale / 2))) * 15 * _amplitude * (_offsetBase - _rowIndex)
                i = Math.Cos(Math.PI * (_columnIndex / (zoom / _baseScale / 2))) * (2560 / WindowsApplication1.Settings1.Default.AnimationWidth * _amplitude) * (_offsetBase - _rowIndex)
                _scaleFactors(_columnIndex + _rowIndex * btmstart.Height) = 1 - _decayRate * i
            Next
        Next

        _cycleCounter = 0 : _frameIndex = 0
        For _frameIndex = 0 To _frameCount - 1
            Dim start As Bitmap
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            ' The strip is now one full image row, width × 1.
            _stripBitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, 1)

            start = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            ' The phase steps by 1 whatever the combo box holds and resets after 20. The sequence
            ' is 1, 2, … 20, then 0, so 21 phases repeat.
            If _cycleCounter < _offsetBase Then
                _cycleCounter = _cycleCounter + 1
            Else
                _cycleCounter = 0
            End If

            Dim g As Graphics = Graphics.FromImage(_currentFrame)
            Dim pxf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim bits As New Rectangle(0, 0, start.Width, start.Height)
            Dim bmpData As System.Drawing.Imaging.BitmapData = start.LockBits(bits, Imaging.ImageLockMode.ReadWrite, pxf)
            Dim ptr As IntPtr = bmpData.Scan0
            Dim bmpBytes As Integer = start.Width * start.Height * 3 + (start.Width Mod 4) * start.Height
            Dim BMPBUFF1(bmpBytes - 1) As Byte
            System.Runtime.InteropServices.Marshal.Copy(ptr, BMPBUFF1, 0, bmpBytes)
            Marshal.Copy(BMPBUFF1, 0, ptr, bmpBytes)
            start.UnlockBits(bmpData)
            Dim pxfin As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim binm As New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            ' With height 1, binb is 3W + W Mod 4, exactly one source stride, so a whole source
            ' row fits.
            Dim binb As Integer = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height
            Dim BUFFIN1(binb - 1) As Byte
            Dim binwid As Integer = start.Width * 3 + start.Width Mod 4
            For _rowIndex = 0 To start.Height - 1
                Dim bmpDatatemp As System.Drawing.Imaging.BitmapData = _stripBitmap.LockBits(binm, Imaging.ImageLockMode.ReadWrite, pxfin)
                Dim tmp As IntPtr = bmpDatatemp.Scan0
                Marshal.Copy(tmp, BUFFIN1, 0, binb)
                StatusLabel02.Text = binb
                ' Source row _rowIndex starts at _rowIndex × binwid. Its 3 × W pixel bytes copy
                ' straight across in order, and the strip's padding bytes are not touched.
                Dim bmpstarty As Integer = _rowIndex * binwid
                For _columnIndex = 0 To start.Width - 1
                    Dim bmptempx As Integer = _columnIndex * 3
                    Dim bintempx As Integer = _columnIndex * 3
                    BUFFIN1(bintempx + 2) = BMPBUFF1(bmpstarty + bmptempx + 2)
                    BUFFIN1(bintempx + 1) = BMPBUFF1(bmpstarty + bmptempx + 1)
                    BUFFIN1(bintempx + 0) = BMPBUFF1(bmpstarty + bmptempx + 0)
                Next
                Marshal.Copy(BUFFIN1, 0, tmp, binb)
                _stripBitmap.UnlockBits(bmpDatatemp)
                g.ResetTransform()
                ' Here the factor scales x, so rows are widened or narrowed. The x offset passed
                ' to DrawImage is scaled by the same factor: 37.5 × 0.72 ≈ 27 px.
                g.ScaleTransform(_scaleFactors(_rowIndex + _cycleCounter * start.Height), 1)
                g.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)
                ' Each row is drawn at y = its own index, so the vertical layout is kept and only
                ' horizontal position and width change.
                g.DrawImage(_stripBitmap, _offsetY(_rowIndex + _cycleCounter * start.Height), _rowIndex)
            Next
            g.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next
        ' Unlike the other three builders, this one leaves _frameCount undivided.
        _frameIndex = 0


        EnableControls()
        _isBusy = False

    End Sub
End Class
