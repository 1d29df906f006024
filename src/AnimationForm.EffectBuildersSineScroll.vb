' Builds animation frames in two ways: a sine-wave scroll that shifts the pixels of each bitmap in
' _sourceFrames and stores the results in _renderedFrames, and parabolic sample tables in
' _rowHeights and _rowScales computed from the two value spinners. The scroll methods fill the
' shared _offsetY and _scaleFactors tables before their frame loop and advance _cycleCounter once
' per frame, so each frame reads the wave at a new shift. Pixels are read by locking bitmaps as
' 24-bit RGB and copying bytes through arrays into one-pixel strips, which are then drawn at
' shifted positions. The table methods leave the frames unchanged and copy _sourceFrames into
' _renderedFrames, and every method finishes by calling EnableControls.
Imports WMPLib
Imports AxWMPLib
Imports System.IO.File
Imports Persia
Imports System.Security.Cryptography

Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging


Partial Public NotInheritable Class AnimationForm
    Inherits Form



    Public Sub PlaySineScroll()
        ' The frame delay is the threshold value times 20; a threshold of 3 gives 60.
        _frameDelay = ThresholdInput.Value * 20
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False
        _decayRate = 0.015
        _amplitude = 0.2
        _offsetBase = 10
        _baseScale2 = 1
        Dim Ys As Bitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        Dim B As Single
        ' B works out to half the height plus 32, so for a height of 200 it is 132 and the wave
        ' amplitude B / 60 is 2.2 pixels.
        B = Ys.Height * (0.5 + 32 / Ys.Height)
        ' _baseScale is 4% of the width; with a width of 500 it is 20, so Sin(PI * c / 20) repeats
        ' every 40 columns.
        _baseScale = WindowsApplication1.Settings1.Default.AnimationWidth * 0.04
        ' Entries run to Width - 1 + _frameCount because the column pass reads _offsetY at column
        ' + _cycleCounter, and _cycleCounter never exceeds _frameCount - 1. Every scale factor is
        ' 1, so the scale transforms below leave sizes unchanged.
        For _columnIndex = 0 To Ys.Width - 1 + _frameCount
            _offsetY(_columnIndex) = Math.Sin(Math.PI * (_columnIndex / _baseScale)) * (B / 60)
            _scaleFactors(_columnIndex) = 1
        Next
        _cycleCounter = 0
        _frameIndex = 0
        For _frameIndex = 0 To _frameCount - 1
            Ys = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            Ys = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            ' _cycleCounter is advanced before use, so with three frames they read offsets shifted
            ' by 1, 2 and then 0; this shift per frame is what makes the wave scroll.
            If _cycleCounter < _frameCount - 1 Then
                _cycleCounter = _cycleCounter + 1
            Else
                _cycleCounter = 0
            End If
            If _cycleCounter + Val(SelectionComboBox.Text) < _frameCount Then
            Else
            End If

            Dim g As Graphics = Graphics.FromImage(_currentFrame)
            Dim bmdT As BitmapData
            Dim F1 As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim rect As System.Drawing.Rectangle = New Rectangle(0, 0, Ys.Width, Ys.Height)
            ' Locking as Format24bppRgb gives 3 bytes per pixel in blue, green, red order whatever
            ' the bitmap's own format, which the index math below relies on.
            bmdT = Ys.LockBits(rect, Imaging.ImageLockMode.ReadWrite, F1)
            Dim Ptr3 As IntPtr = bmdT.Scan0
            ' Each row is taken as Width * 3 + (Width Mod 4) bytes, which equals the 4-byte
            ' aligned stride of a 24-bit row; for a width of 5 that is 15 + 1 = 16 bytes.
            Dim bytes3 As Int32 = Ys.Width * Ys.Height * 3 + (Ys.Width Mod 4) * Ys.Height
            Dim pixels3(0 To bytes3 - 1) As Byte
            Marshal.Copy(Ptr3, pixels3, 0, bytes3)
            Marshal.Copy(pixels3, 0, Ptr3, bytes3)
            Ys.UnlockBits(bmdT)
            Dim bmdT1 As BitmapData
            Dim F11 As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim rect1 As System.Drawing.Rectangle = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            ' For the one-pixel-wide strip the stride is 3 bytes padded to 4, so bytes33 is 4 *
            ' Height and row r of the strip starts at r * 4.
            Dim bytes33 As Int32 = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height
            Dim pixels32(0 To bytes33 - 1) As Byte

            For _columnIndex = 0 To Ys.Width - 1
                ' The strip is locked and unlocked per column because its pixels are written
                ' through the locked buffer, and it must be unlocked again before DrawImage reads
                ' it.
                bmdT1 = _stripBitmap.LockBits(rect1, Imaging.ImageLockMode.ReadWrite, F11)
                Dim Ptr31 As IntPtr = bmdT1.Scan0
                Marshal.Copy(Ptr31, pixels32, 0, bytes33)
                ' RiP1 to RiP3 are the blue, green and red byte offsets of this column within any
                ' source row.
                Dim RiP3 As Int32 = _columnIndex * 3 + 2
                Dim RiP2 As Int32 = _columnIndex * 3 + 1
                Dim RiP1 As Int32 = _columnIndex * 3
                Dim GriP3 As Int32 = Ys.Width * 3 + (Ys.Width Mod 4)
                For _rowIndex = 0 To Ys.Height - 1
                    Dim IL1 As Integer = _rowIndex * 4
                    Dim IL As Integer = _rowIndex * GriP3

                    pixels32(IL1 + 2) = pixels3(IL + RiP3) 'R
                    pixels32(IL1 + 1) = pixels3(IL + RiP2) 'G
                    pixels32(IL1 + 0) = pixels3(IL + RiP1) 'B
                Next
                Marshal.Copy(pixels32, 0, Ptr31, bytes33)
                _stripBitmap.UnlockBits(bmdT1)


                g.ResetTransform()
                g.ScaleTransform(1, _scaleFactors(_columnIndex))
                g.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)
                ' Each column is drawn at its own x and moved down by the sine offset for column +
                ' _cycleCounter, which bends the frame vertically.
                g.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex + _cycleCounter))
            Next

            g.Dispose()
            ' The vertically bent frame becomes the input of the second pass, which shifts rows
            ' sideways onto a fresh _currentFrame.
            Ys = _currentFrame
            If _rowBitmap IsNot Nothing Then _rowBitmap.Dispose()
            _rowBitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, 1)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            Dim h As Graphics = Graphics.FromImage(_currentFrame)

            Dim bmdT2 As BitmapData
            Dim F12 As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim rect2 As System.Drawing.Rectangle = New Rectangle(0, 0, Ys.Width, Ys.Height)
            bmdT2 = Ys.LockBits(rect2, Imaging.ImageLockMode.ReadWrite, F12)
            Dim Ptr32 As IntPtr = bmdT2.Scan0
            Dim bytes32 As Int32 = Ys.Width * Ys.Height * 3 + (Ys.Width Mod 4) * Ys.Height
            Dim pixels31(0 To bytes3 - 1) As Byte
            Marshal.Copy(Ptr32, pixels31, 0, bytes32)
            Marshal.Copy(pixels31, 0, Ptr32, bytes32)
            Ys.UnlockBits(bmdT2)
            Dim bmdT3 As BitmapData
            Dim F13 As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim rect3 As System.Drawing.Rectangle = New Rectangle(0, 0, _rowBitmap.Width, _rowBitmap.Height)
            ' For the one-pixel-high row bitmap the byte count is one padded stride, Width * 3 +
            ' (Width Mod 4).
            Dim bytes34 As Int32 = _rowBitmap.Width * _rowBitmap.Height * 3 + (_rowBitmap.Width Mod 4) * _rowBitmap.Height
            Dim pixels33(0 To bytes34 - 1) As Byte

            ' Row r is copied into _rowBitmap and redrawn at x = _offsetY(r + _cycleCounter), so
            ' this pass reads the same table indexed by row rather than by column.
            For _rowIndex = 0 To Ys.Height - 1
                bmdT3 = _rowBitmap.LockBits(rect3, Imaging.ImageLockMode.ReadWrite, F13)
                Dim Ptr33 As IntPtr = bmdT3.Scan0
                Marshal.Copy(Ptr33, pixels33, 0, bytes34)
                Dim GriP3 As Int32 = Ys.Width * 3 + (Ys.Width Mod 4)
                Dim IL1 As Integer = _rowIndex * GriP3
                For _columnIndex = 0 To Ys.Width - 1
                    Dim RiP3 As Int32 = _columnIndex * 3
                    Dim RiP1 As Int32 = _columnIndex * 3
                    pixels33(RiP1 + 2) = pixels31(IL1 + RiP3 + 2) 'R
                    pixels33(RiP1 + 1) = pixels31(IL1 + RiP3 + 1) 'G
                    pixels33(RiP1 + 0) = pixels31(IL1 + RiP3 + 0) 'B
                Next
                Marshal.Copy(pixels33, 0, Ptr33, bytes34)
                _rowBitmap.UnlockBits(bmdT3)
                h.ResetTransform()
                h.ScaleTransform(_scaleFactors(_rowIndex), 1)
                h.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)
                h.DrawImage(_rowBitmap, _offsetY(_rowIndex + _cycleCounter), _rowIndex)
            Next
            h.Dispose()

            ' The finished frame is stored by reference, which is why _currentFrame gets a new
            ' bitmap on the next iteration instead of being disposed.
            _renderedFrames(_frameIndex) = _currentFrame

        Next
        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub

    ''' <summary>
    ''' Builds frames like PlaySineScroll but with only the horizontal pass: each row of the source
    ''' frame is copied into a one-pixel-high strip and drawn shifted sideways by the sine offset
    ''' for row + _cycleCounter.
    ''' </summary>
    Public Sub PlaySineScrollReversed()
        _frameDelay = ThresholdInput.Value * 20
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False
        _decayRate = 0.015
        _amplitude = 0.2
        _offsetBase = 10
        _baseScale2 = 1
        Dim Ys As Bitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        Dim B As Single
        B = Ys.Height * (0.5 + 32 / Ys.Height)
        _baseScale = WindowsApplication1.Settings1.Default.AnimationWidth * 0.04
        For _columnIndex = 0 To Ys.Width - 1 + _frameCount
            _offsetY(_columnIndex) = Math.Sin(Math.PI * (_columnIndex / _baseScale)) * (B / 60)
            _scaleFactors(_columnIndex) = 1
        Next
        _cycleCounter = 0
        _frameIndex = 0
        For _frameIndex = 0 To _frameCount - 1
            Ys = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            ' Here the strip is a full-width row one pixel high, unlike the column strip of
            ' PlaySineScroll.
            _stripBitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, 1)
            Ys = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
            If _cycleCounter < _frameCount - 1 Then
                _cycleCounter = _cycleCounter + 1
            Else
                _cycleCounter = 0
            End If

            Dim g As Graphics = Graphics.FromImage(_currentFrame)
            Dim bmdT As BitmapData
            Dim F1 As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim rect As System.Drawing.Rectangle = New Rectangle(0, 0, Ys.Width, Ys.Height)
            bmdT = Ys.LockBits(rect, Imaging.ImageLockMode.ReadWrite, F1)
            Dim Ptr3 As IntPtr = bmdT.Scan0
            Dim bytes3 As Int32 = Ys.Width * Ys.Height * 3 + (Ys.Width Mod 4) * Ys.Height
            Dim pixels3(0 To bytes3 - 1) As Byte
            Marshal.Copy(Ptr3, pixels3, 0, bytes3)
            Marshal.Copy(pixels3, 0, Ptr3, bytes3)
            Ys.UnlockBits(bmdT)
            Dim bmdT1 As BitmapData
            Dim F11 As System.Drawing.Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim rect1 As System.Drawing.Rectangle = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            ' With a height of 1 this is one padded row stride, so pixels32 holds exactly one row.
            Dim bytes33 As Int32 = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height
            Dim pixels32(0 To bytes33 - 1) As Byte

            Dim GriP3 As Int32 = Ys.Width * 3 + (Ys.Width Mod 4)
            For _rowIndex = 0 To Ys.Height - 1
                bmdT1 = _stripBitmap.LockBits(rect1, Imaging.ImageLockMode.ReadWrite, F11)
                Dim Ptr31 As IntPtr = bmdT1.Scan0
                Marshal.Copy(Ptr31, pixels32, 0, bytes33)
                StatusLabel02.Text = bytes33
                ' IL is the start of row _rowIndex in pixels3, using the padded stride GriP3.
                Dim IL As Integer = _rowIndex * GriP3
                For _columnIndex = 0 To Ys.Width - 1
                    Dim RiP3 As Int32 = _columnIndex * 3
                    Dim RiP1 As Int32 = _columnIndex * 3
                    pixels32(RiP1 + 2) = pixels3(IL + RiP3 + 2) 'R
                    pixels32(RiP1 + 1) = pixels3(IL + RiP3 + 1) 'G
                    pixels32(RiP1 + 0) = pixels3(IL + RiP3 + 0) 'B
                Next
                Marshal.Copy(pixels32, 0, Ptr31, bytes33)
                _stripBitmap.UnlockBits(bmdT1)

                g.ResetTransform()
                g.ScaleTransform(_scaleFactors(_rowIndex), 1)
                g.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)
                g.DrawImage(_stripBitmap, _offsetY(_rowIndex + _cycleCounter), _rowIndex)
            Next
            g.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next
        _frameCount = _frameCount
        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub


    ''' <summary>
    ''' Fills _rowHeights and _rowScales from index 1 with a chain of parabolic segments driven by
    ''' ValueSpinner02 (v below), then copies the source frames unchanged into _renderedFrames.
    ''' </summary>
    Public Sub ComputeParabolicSamples()
        AutoSaveTimer.Enabled = False
        DisableControls()
        Dim i, B3 As Single
        Dim D, j, F As Single
        Dim Bj As Short = 1
        Dim Bv As Short
        Dim BJ2 As Single
        Dim BL As Boolean
        i = ValueSpinner02.Value / 160
        _columnIndex = 1
        Do
            ' The search stops after 3000 steps; when v is 0 the test below never passes and
            ' _offsetBase ends as 3001.
            If _columnIndex > 3000 Then
                Exit Do
            End If
            F = _columnIndex
            ' With i = v / 160 the test 0.5 * i * c^2 > 3v reduces to c^2 > 960 for any positive
            ' v, so the loop stops at c = 31.
            BL = ValueSpinner02.Value * 3 < 0.5 * (i * (F ^ 2))
            If BL = True Then
                Exit Do
            End If
            _columnIndex = _columnIndex + 1
        Loop
        _offsetBase = _columnIndex
        i = ValueSpinner02.Value / 180
        For _columnIndex = _offsetBase To 1 Step -1
            F = _offsetBase + 1 - _columnIndex
            ' With i = v / 180 this is F^2 > 720, first true at F = 27, which is column 32 - 27 =
            ' 5, so _columnPosition becomes 5 for positive v.
            BL = ValueSpinner02.Value * 1 > (ValueSpinner02.Value * 3) - (0.5 * (i * (F ^ 2)))
            If BL = True Then
                Exit For
            End If
        Next
        _columnPosition = _columnIndex
        ' B3 turns each height into a scale by the ratio of the two spinners.
        B3 = (ValueSpinner01.Value / ValueSpinner02.Value)
        i = ValueSpinner02.Value / 200
        ' Segment one rises as 0.5 * i * c^2 for c = 1 to 31; with v = 200, i is 1 and the values
        ' run 0.5, 2, up to 480.5.
        For _columnIndex = 1 To _offsetBase
            F = _columnIndex
            D = 0
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) + 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) + 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        BJ2 = 220
        Bv = 1
        ' Segment two starts at the peak 0.5 * i * 31^2 and falls by 0.5 * i * F^2 as F goes from
        ' 0 to 26, giving 27 entries.
        For _columnIndex = _offsetBase To _columnPosition Step -1
            F = _offsetBase - _columnIndex
            D = _offsetBase
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) - 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) - 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        i = ValueSpinner02.Value / 280
        ' The later segments use a smaller i and narrower ranges (_offsetBase 29 then 25,
        ' _columnPosition 5 then 9), and each rise starts above zero at 0.5 * i * (D^2 - j^2), so
        ' every rise and fall is shorter than the one before.
        _offsetBase = _offsetBase - 2
        For _columnIndex = _columnPosition To _offsetBase
            F = _columnIndex - _columnPosition
            D = _offsetBase
            j = _offsetBase - _columnPosition
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        ' _columnPosition moves up by 4 to 9, so the next fall runs from 29 down to 9, giving 21
        ' entries.
        _columnPosition = _columnPosition + 4
        For _columnIndex = _offsetBase To _columnPosition Step -1
            F = _offsetBase - _columnIndex
            D = _offsetBase
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) - 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) - 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        i = ValueSpinner02.Value / 300
        _offsetBase = _offsetBase - 4
        For _columnIndex = _columnPosition To _offsetBase
            F = _columnIndex - _columnPosition
            D = _offsetBase
            j = _offsetBase - _columnPosition
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        ' The tail holds ThresholdInput.Value * 20 copies of the last peak, 0.5 * i * 25^2.
        For _columnIndex = 1 To ThresholdInput.Value * 20
            F = 0
            D = _offsetBase
            j = 0
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        BJ2 = BJ2 + 30
        ' Bv is 1 here, so _columnPosition ends at 10 for positive v.
        _columnPosition = _columnPosition + Bv
        Bv = Bv + 2
        ' Bj is one past the last index written; with a threshold of 1 the table holds 31 + 27 +
        ' 25 + 21 + 17 + 20 = 141 entries and Bj is 142.
        _amplitude = Bj
        _decayRate = Bj
        _statusText = Localizer.GetString("")
        RenderFrame()
        ' The frames themselves are not altered: _renderedFrames receives the same Bitmap objects
        ' as _sourceFrames.
        For _frameIndex = 0 To _frameCount - 1
            _renderedFrames(_frameIndex) = _sourceFrames(_frameIndex)
        Next
        EnableControls()
    End Sub

    ''' <summary>
    ''' Uses the same search and segments as ComputeParabolicSamples, but first adds a mirrored fall
    ''' from c = 31 down to 1, so the table descends before it rises again.
    ''' </summary>
    Public Sub ComputeMirroredParabolicSamples()
        AutoSaveTimer.Enabled = False
        DisableControls()
        Dim i, B3 As Single
        Dim D, j, F As Single
        Dim Bj As Short = 1
        Dim Bv As Short
        Dim BJ2 As Single
        Dim BL As Boolean
        i = ValueSpinner02.Value / 160
        _columnIndex = 1
        Do
            If _columnIndex > 3000 Then
                Exit Do
            End If
            F = _columnIndex
            BL = ValueSpinner02.Value * 3 < 0.5 * (i * (F ^ 2))
            If BL = True Then
                Exit Do
            End If
            _columnIndex = _columnIndex + 1
        Loop
        _offsetBase = _columnIndex
        i = ValueSpinner02.Value / 180
        For _columnIndex = _offsetBase To 1 Step -1
            F = _offsetBase + 1 - _columnIndex
            BL = ValueSpinner02.Value * 1 > (ValueSpinner02.Value * 3) - (0.5 * (i * (F ^ 2)))
            If BL = True Then
                Exit For
            End If
        Next
        _columnPosition = _columnIndex
        B3 = (ValueSpinner01.Value / ValueSpinner02.Value)
        i = ValueSpinner02.Value / 200
        For _columnIndex = _offsetBase To 1 Step -1
            F = _columnIndex
            D = 0
            ' D is 0 here, so the negated D term adds nothing and the value is 0.5 * i * c^2; with
            ' v = 200 it starts at 480.5 and ends at 0.5.
            _rowHeights(Bj) = -(0.5 * (i * (D ^ 2))) + 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (-(0.5 * (i * (D ^ 2))) + 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        ' The rise repeats c = 1 to 31, so the value 0.5 * i appears twice where the two halves
        ' meet.
        For _columnIndex = 1 To _offsetBase
            F = _columnIndex
            D = 0
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) + 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) + 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        BJ2 = 220
        Bv = 1
        For _columnIndex = _offsetBase To _columnPosition Step -1
            F = _offsetBase - _columnIndex
            D = _offsetBase
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) - 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) - 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        i = ValueSpinner02.Value / 280
        _offsetBase = _offsetBase - 2
        For _columnIndex = _columnPosition To _offsetBase
            F = _columnIndex - _columnPosition
            D = _offsetBase
            j = _offsetBase - _columnPosition
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        _columnPosition = _columnPosition + 4
        For _columnIndex = _offsetBase To _columnPosition Step -1
            F = _offsetBase - _columnIndex
            D = _offsetBase
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) - 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) - 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        i = ValueSpinner02.Value / 300
        _offsetBase = _offsetBase - 4
        For _columnIndex = _columnPosition To _offsetBase
            F = _columnIndex - _columnPosition
            D = _offsetBase
            j = _offsetBase - _columnPosition
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        ' This tail runs from 0, giving ThresholdInput.Value * 20 + 1 entries; F equals j, so
        ' their terms cancel and each entry is 0.5 * i * 25^2 for positive v.
        For _columnIndex = 0 To ThresholdInput.Value * 20
            F = _offsetBase - _columnPosition
            D = _offsetBase
            j = _offsetBase - _columnPosition
            _rowHeights(Bj) = 0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))
            _rowScales(Bj) = (0.5 * (i * (D ^ 2)) - 0.5 * (i * (j ^ 2)) + 0.5 * (i * (F ^ 2))) * B3
            Bj = Bj + 1
        Next
        BJ2 = BJ2 + 30
        _columnPosition = _columnPosition + Bv
        Bv = Bv + 2
        ' With a threshold of 1 the table holds 31 + 31 + 27 + 25 + 21 + 17 + 21 = 173 entries, so
        ' Bj is 174.
        _amplitude = Bj
        _decayRate = Bj
        _frameCount = _frameCount
        ' Unlike ComputeParabolicSamples, _frameIndex is reset here before RenderFrame runs.
        _frameIndex = 0
        _statusText = Localizer.GetString("")
        RenderFrame()
        For _frameIndex = 0 To _frameCount - 1
            _renderedFrames(_frameIndex) = _sourceFrames(_frameIndex)
        Next
        EnableControls()
    End Sub

End Class
