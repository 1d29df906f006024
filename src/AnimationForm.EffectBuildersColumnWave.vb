' Builds the animation's output frames from its source frames by redrawing each frame one pixel
' column at a time. Each column is moved vertically by a per-column offset and stretched by a
' per-column scale. Every builder runs the same start-up steps, fills the shared _offsetY and
' _scaleFactors tables from a parabola or a cosine, and then runs one common per-frame pipeline.
' That pipeline reads the source pixels through LockBits, copies each column into the
' one-pixel-wide _stripBitmap, and draws it onto a fresh bitmap stored in _renderedFrames. The
' loop counters _frameIndex, _columnIndex and _rowIndex are form fields rather than locals, so
' other members can see their values, and _frameIndex is set back to 0 on exit. CopyFrames skips
' the tables and pixel work and fills _renderedFrames directly from _sourceFrames.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Public Class AnimationForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills each _renderedFrames slot from the matching _sourceFrames slot with no pixel work, so
    ''' output frame i is source frame i as it stands.
    ''' </summary>
    Sub CopyFrames()
        ' The delay is 20 times the ThresholdInput value, so a value of 5 gives 100; every builder
        ' below sets it the same way.
        _frameDelay = 20 * ThresholdInput.Value
        _isRunning = True
        _frameIndex = 0
        ' RenderFrame is called while _frameIndex is 0, before any rendered frame of this run has
        ' been written.
        RenderFrame()
        ' The loop counter is the _frameIndex field itself, so the loop leaves it at _frameCount
        ' and it has to be reset below.
        For _frameIndex = 0 To _frameCount - 1
            _renderedFrames(_frameIndex) = _sourceFrames(_frameIndex)
        Next
        _frameIndex = 0
        EnableControls()
    End Sub

    ''' <summary>
    ''' Builds frames in which each column is pushed down along a parabola that is zero near the
    ''' middle and largest at the edges, with no vertical scaling.
    ''' </summary>
    Sub BuildZoomFrames()
        _frameDelay = 20 * ThresholdInput.Value
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        ' The auto-save timer is switched off for the build, and this method does not switch it
        ' back on.
        AutoSaveTimer.Enabled = False
        _isBusy = False
        Dim sourceBitmap As Bitmap
        ' This bitmap only supplies the configured width and height for the table formulas below;
        ' it is replaced by the first source frame inside the frame loop.
        sourceBitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        _decayRate = 1 / (sourceBitmap.Width / 4)
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 1

        Dim span As Single
        span = sourceBitmap.Width
        _baseScale = _baseScale2
        ' Left half of the table. The parabola's vertex sits at column W/2 + 1, and the divisor
        ' 1000*(W/256)*(128/H) rescales it for other frame sizes. For W=256 and H=128 the divisor
        ' is 1000, so column 0 gets (128+1)^2/1000 = 16.641 and column 129 gets 0.
        For _columnIndex = 0 To sourceBitmap.Width \ 2
            Dim curve As Single
            curve = (((sourceBitmap.Width / 2) - _columnIndex + 1) ^ 2 / (1000 * (sourceBitmap.Width / 256) * (128 / sourceBitmap.Height)))
            _offsetY(_columnIndex) = curve
            _scaleFactors(_columnIndex) = 1
        Next
        ' The right half uses integer division for the midpoint, which matches the left loop for
        ' an even width, so the middle column is written twice with the same value. For W=256 and
        ' H=128, column 256 gets 127^2/1000 = 16.129. Index W lies one past the last drawn column,
        ' so both tables must hold at least W+1 entries.
        For _columnIndex = sourceBitmap.Width \ 2 To sourceBitmap.Width
            Dim curve As Single
            curve = (((sourceBitmap.Width \ 2) - _columnIndex + 1) ^ 2 / (1000 * (sourceBitmap.Width / 256) * (128 / sourceBitmap.Height)))
            _offsetY(_columnIndex) = curve
            _scaleFactors(_columnIndex) = 1
        Next
        ' Per-frame pipeline, identical in every builder: copy the source pixels into a byte
        ' array, then for each column load that column into the strip and draw it onto a new
        ' bitmap using the column's offset and scale.
        For _frameIndex = 0 To _frameCount - 1

            ' The strip left over from the previous frame or call is disposed, then recreated one
            ' pixel wide and the configured height tall.
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            sourceBitmap = _sourceFrames(_frameIndex)
            ' A fresh output bitmap is made for every frame; pixels that no strip covers keep the
            ' new bitmap's initial contents.
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

            ' _cycleCounter steps through 0 to 900 and then wraps to 0, so it takes 901 values; it
            ' is not reset when the method starts, so it carries on across frames and calls.
            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter += 1
            End If
            Dim gr As System.Drawing.Graphics
            gr = System.Drawing.Graphics.FromImage(_currentFrame)

            Dim pformat1 As System.Drawing.Imaging.PixelFormat
            pformat1 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect1 As Rectangle
            rect1 = New Rectangle(0, 0, sourceBitmap.Width, sourceBitmap.Height)

            Dim bmd1 As System.Drawing.Imaging.BitmapData
            ' Locking as Format24bppRgb gives 3 bytes per pixel in blue, green, red order,
            ' whatever the source's own pixel format.
            bmd1 = sourceBitmap.LockBits(rect1, System.Drawing.Imaging.ImageLockMode.ReadWrite, pformat1)

            Dim scan0 As IntPtr
            scan0 = bmd1.Scan0

            Dim len As Integer
            ' Each 24bpp row is padded to a multiple of 4 bytes, and with 3 bytes per pixel that
            ' padding equals Width Mod 4. For W=10 a row is 30+2 = 32 bytes, so len covers every
            ' row including its padding.
            len = sourceBitmap.Width * sourceBitmap.Height * 3 + (sourceBitmap.Width Mod 4) * sourceBitmap.Height

            Dim bmp1Bytes(len - 1) As Byte
            Marshal.Copy(scan0, bmp1Bytes, 0, len)
            Marshal.Copy(bmp1Bytes, 0, scan0, len)

            sourceBitmap.UnlockBits(bmd1)

            Dim pformat2 As System.Drawing.Imaging.PixelFormat
            pformat2 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect2 As Rectangle
            rect2 = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)

            Dim len2 As Integer
            ' A strip one pixel wide has 3 colour bytes plus 1 padding byte per row, so len2 is 4
            ' bytes per row, for example 512 for a height of 128.
            len2 = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height

            Dim bmp2Bytes(len2 - 1) As Byte
            ' Columns and rows follow the source frame's size while the strip and tables follow
            ' the configured size, so source frames are expected to match the configured width and
            ' height.
            For _columnIndex = 0 To sourceBitmap.Width - 1

                Dim bmd2 As BitmapData
                ' The strip is locked and unlocked around every column because the DrawImage call
                ' below needs the bitmap unlocked.
                bmd2 = _stripBitmap.LockBits(rect2, System.Drawing.Imaging.ImageLockMode.ReadWrite, pformat2)

                Dim scan02 As IntPtr
                scan02 = bmd2.Scan0


                ' Reading the strip's current bytes first keeps each row's padding byte as the
                ' bitmap holds it; only the three colour bytes are then overwritten.
                Marshal.Copy(scan02, bmp2Bytes, 0, len2)

                Dim r_offset As Integer
                Dim g_offset As Integer
                Dim b_offset As Integer

                ' These are the column's byte positions within a source row: blue at column*3,
                ' green at +1 and red at +2, so column 5 gives 15, 16 and 17.
                r_offset = _columnIndex * 3 + 2
                g_offset = _columnIndex * 3 + 1
                b_offset = _columnIndex * 3 + 0

                Dim len3 As Integer
                ' len3 is the source row stride, the same width*3 plus Width Mod 4 that len is
                ' built from.
                len3 = sourceBitmap.Width * 3 + (sourceBitmap.Width Mod 4)

                For _rowIndex = 0 To sourceBitmap.Height - 1

                    Dim y_offset2 As Integer
                    Dim x_offset2 As Integer
                    ' Strip row r starts at byte 4r and source row r at r*len3, so each pass
                    ' copies pixel (column, r) into strip pixel (0, r) one channel at a time.
                    y_offset2 = _rowIndex * 4
                    x_offset2 = _rowIndex * len3
                    bmp2Bytes(y_offset2 + 2) = bmp1Bytes(x_offset2 + r_offset)
                    bmp2Bytes(y_offset2 + 1) = bmp1Bytes(x_offset2 + g_offset)
                    bmp2Bytes(y_offset2 + 0) = bmp1Bytes(x_offset2 + b_offset)

                Next

                Marshal.Copy(bmp2Bytes, 0, scan02, len2)
                _stripBitmap.UnlockBits(bmd2)

                ' The transform is reset for each column so that scales do not compound.
                ' ScaleTransform scales the y position as well as the height, so a column lands at
                ' y = offset*scale with height H*scale.
                gr.ResetTransform()
                gr.ScaleTransform(1, _scaleFactors(_columnIndex))
                gr.DrawImage(_stripBitmap, (_columnIndex), _offsetY(_columnIndex))

            Next

            gr.Dispose()
            ' Only gr is disposed; the output bitmap is kept in _renderedFrames.
            _renderedFrames(_frameIndex) = _currentFrame
        Next
        ' The loop left the _frameIndex field at _frameCount, so it is returned to the first
        ' frame.
        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub
    ''' <summary>
    ''' Builds frames with a parabola centred exactly on W/2 that both moves columns down and
    ''' shrinks them toward the edges.
    ''' </summary>
    Sub BuildRippleFrames()
        _frameDelay = 20 * ThresholdInput.Value
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False
        Dim sourceBitmap As Bitmap
        sourceBitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        _decayRate = 1 / (sourceBitmap.Width / 4)
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 1

        Dim span As Single
        span = sourceBitmap.Width
        _baseScale = _baseScale2
        ' Offset is the parabola value, and scale is 1 minus that offset divided by 60*(H/128).
        ' For W=256 and H=128, column 0 gets offset 16.384 and scale 1 - 16.384/60 ≈ 0.727, while
        ' column 128 gets 0 and 1.
        For _columnIndex = 0 To sourceBitmap.Width \ 2

            Dim curve As Single
            curve = (((sourceBitmap.Width / 2) - _columnIndex) ^ 2 / (1000 * (sourceBitmap.Width / 256) * (128 / sourceBitmap.Height)))
            _offsetY(_columnIndex) = curve
            _scaleFactors(_columnIndex) = 1 - (curve / (60 * (sourceBitmap.Height / 128)))
        Next
        ' The right half mirrors the left and also writes index W. Only in this loop is a scale of
        ' exactly 0 replaced by 0.1; values that are merely close to 0 pass through unchanged.
        For _columnIndex = sourceBitmap.Width \ 2 To sourceBitmap.Width

            Dim curve As Single
            curve = (((sourceBitmap.Width / 2) - _columnIndex) ^ 2 / (1000 * (sourceBitmap.Width / 256) * (128 / sourceBitmap.Height)))
            _offsetY(_columnIndex) = curve
            _scaleFactors(_columnIndex) = 1 - (curve / (60 * (sourceBitmap.Height / 128)))
            If _scaleFactors(_columnIndex) = 0 Then
                _scaleFactors(_columnIndex) = 0.1
            End If
        Next
        For _frameIndex = 0 To _frameCount - 1

            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            sourceBitmap = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter += 1
            End If
            Dim gr As System.Drawing.Graphics
            gr = System.Drawing.Graphics.FromImage(_currentFrame)

            Dim pformat1 As System.Drawing.Imaging.PixelFormat
            pformat1 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect1 As Rectangle
            rect1 = New Rectangle(0, 0, sourceBitmap.Width, sourceBitmap.Height)

            Dim bmd1 As System.Drawing.Imaging.BitmapData
            bmd1 = sourceBitmap.LockBits(rect1, System.Drawing.Imaging.ImageLockMode.ReadWrite, pformat1)

            Dim scan0 As IntPtr
            scan0 = bmd1.Scan0

            Dim len As Integer
            len = sourceBitmap.Width * sourceBitmap.Height * 3 + (sourceBitmap.Width Mod 4) * sourceBitmap.Height

            Dim bmp1Bytes(len - 1) As Byte
            Marshal.Copy(scan0, bmp1Bytes, 0, len)
            Marshal.Copy(bmp1Bytes, 0, scan0, len)

            sourceBitmap.UnlockBits(bmd1)

            Dim pformat2 As System.Drawing.Imaging.PixelFormat
            pformat2 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect2 As Rectangle
            rect2 = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)

            Dim len2 As Integer
            len2 = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height

            Dim bmp2Bytes(len2 - 1) As Byte
            For _columnIndex = 0 To sourceBitmap.Width - 1

                Dim bmd2 As BitmapData
                bmd2 = _stripBitmap.LockBits(rect2, System.Drawing.Imaging.ImageLockMode.ReadWrite, pformat2)

                Dim scan02 As IntPtr
                scan02 = bmd2.Scan0


                Marshal.Copy(scan02, bmp2Bytes, 0, len2)

                Dim r_offset As Integer
                Dim g_offset As Integer
                Dim b_offset As Integer

                r_offset = _columnIndex * 3 + 2
                g_offset = _columnIndex * 3 + 1
                b_offset = _columnIndex * 3 + 0

                Dim len3 As Integer
                len3 = sourceBitmap.Width * 3 + (sourceBitmap.Width Mod 4)

                For _rowIndex = 0 To sourceBitmap.Height - 1

                    Dim y_offset2 As Integer
                    Dim x_offset2 As Integer
                    y_offset2 = _rowIndex * 4
                    x_offset2 = _rowIndex * len3
                    bmp2Bytes(y_offset2 + 2) = bmp1Bytes(x_offset2 + r_offset)
                    bmp2Bytes(y_offset2 + 1) = bmp1Bytes(x_offset2 + g_offset)
                    bmp2Bytes(y_offset2 + 0) = bmp1Bytes(x_offset2 + b_offset)

                Next

                Marshal.Copy(bmp2Bytes, 0, scan02, len2)
                _stripBitmap.UnlockBits(bmd2)

                ' With W=256 and H=128, column 0 (scale ≈ 0.727, offset 16.384) lands at y ≈ 11.9
                ' and is about 93 pixels tall, since the transform scales the position too.
                gr.ResetTransform()
                gr.ScaleTransform(1, _scaleFactors(_columnIndex))
                gr.DrawImage(_stripBitmap, (_columnIndex), _offsetY(_columnIndex))

            Next

            gr.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next
        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub
    ''' <summary>
    ''' Builds frames whose column offsets follow a cosine, moving columns up and down in a wave
    ''' without scaling them.
    ''' </summary>
    Sub BuildWaveFrames()

        _frameDelay = 20 * ThresholdInput.Value
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _decayRate = 0.015
        ' The amplitude grows with the configured height: 30 * 0.06 * H/20 gives 0.09*H pixels,
        ' which is 11.52 for H=128.
        _amplitude = 0.06 * (WindowsApplication1.Settings1.Default.AnimationHeight / 20)
        _offsetBase = 0
        _baseScale2 = 0.4

        Dim span As Single
        Dim sourceBitmap As Bitmap
        sourceBitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

        ' span and _baseScale together set the wave length. cos(pi*c/P), with P =
        ' span/_baseScale/2 = W/3.6, repeats every W/1.8 columns, which is about 1.8 waves across
        ' the frame.
        span = sourceBitmap.Width / 4.5

        _baseScale = _baseScale2

        ' For W=256 and H=128, P ≈ 71.1, so column 0 gets +11.52, column 71 about -11.52 and
        ' column 142 about +11.52 again; a negative offset moves a column upward. With _offsetBase
        ' at 0 the loop writes W+1 entries.
        For _columnIndex = 0 To sourceBitmap.Width + _offsetBase
            _offsetY(_columnIndex) = Math.Cos(Math.PI * (_columnIndex / (span / _baseScale / 2))) * 30 * _amplitude

            Dim curve As Single
            curve = Math.Cos(Math.PI * (_columnIndex / (span / _baseScale / 2))) * 30
            _scaleFactors(_columnIndex) = 1
        Next
        For _frameIndex = 0 To _frameCount - 1

            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            sourceBitmap = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter += 1
            End If
            Dim gr As System.Drawing.Graphics
            gr = System.Drawing.Graphics.FromImage(_currentFrame)

            Dim pformat1 As System.Drawing.Imaging.PixelFormat
            pformat1 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect1 As Rectangle
            rect1 = New Rectangle(0, 0, sourceBitmap.Width, sourceBitmap.Height)

            Dim bmd1 As System.Drawing.Imaging.BitmapData
            bmd1 = sourceBitmap.LockBits(rect1, System.Drawing.Imaging.ImageLockMode.ReadWrite, pformat1)

            Dim scan0 As IntPtr
            scan0 = bmd1.Scan0

            Dim len As Integer
            len = sourceBitmap.Width * sourceBitmap.Height * 3 + (sourceBitmap.Width Mod 4) * sourceBitmap.Height

            Dim bmp1Bytes(len - 1) As Byte
            Marshal.Copy(scan0, bmp1Bytes, 0, len)
            Marshal.Copy(bmp1Bytes, 0, scan0, len)

            sourceBitmap.UnlockBits(bmd1)

            Dim pformat2 As System.Drawing.Imaging.PixelFormat
            pformat2 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect2 As Rectangle
            rect2 = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)

            Dim len2 As Integer
            len2 = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height

            Dim bmp2Bytes(len2 - 1) As Byte
            For _columnIndex = 0 To sourceBitmap.Width - 1

                Dim bmd2 As BitmapData
                bmd2 = _stripBitmap.LockBits(rect2, System.Drawing.Imaging.ImageLockMode.ReadWrite, pformat2)

                Dim scan02 As IntPtr
                scan02 = bmd2.Scan0


                Marshal.Copy(scan02, bmp2Bytes, 0, len2)

                Dim r_offset As Integer
                Dim g_offset As Integer
                Dim b_offset As Integer

                r_offset = _columnIndex * 3 + 2
                g_offset = _columnIndex * 3 + 1
                b_offset = _columnIndex * 3 + 0

                Dim len3 As Integer
                len3 = sourceBitmap.Width * 3 + (sourceBitmap.Width Mod 4)

                For _rowIndex = 0 To sourceBitmap.Height - 1

                    Dim y_offset2 As Integer
                    Dim x_offset2 As Integer
                    y_offset2 = _rowIndex * 4
                    x_offset2 = _rowIndex * len3
                    bmp2Bytes(y_offset2 + 2) = bmp1Bytes(x_offset2 + r_offset)
                    bmp2Bytes(y_offset2 + 1) = bmp1Bytes(x_offset2 + g_offset)
                    bmp2Bytes(y_offset2 + 0) = bmp1Bytes(x_offset2 + b_offset)

                Next

                Marshal.Copy(bmp2Bytes, 0, scan02, len2)
                _stripBitmap.UnlockBits(bmd2)

                gr.ResetTransform()
                gr.ScaleTransform(1, _scaleFactors(_columnIndex))
                ' Every scale here is 1, so each column is drawn full height at exactly its cosine
                ' offset.
                gr.DrawImage(_stripBitmap, (_columnIndex), _offsetY(_columnIndex))

            Next

            gr.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next
        _frameIndex = 0
        EnableControls()

        _isBusy = False
    End Sub
    ''' <summary>
    ''' Uses the same cosine form as BuildWaveFrames, but with _baseScale 0.1 and with the scale
    ''' also taken from the cosine, so column heights change along with the offsets.
    ''' </summary>
    Sub BuildDampedWaveFrames()
        _frameDelay = 20 * ThresholdInput.Value
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False
        _decayRate = 0.022
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 0.1

        Dim span As Single
        Dim sourceBitmap As Bitmap
        sourceBitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

        ' With _baseScale at 0.1, P = (W/4.5)/0.1/2 = W/0.9, so across columns 0 to W the cosine
        ' argument only runs from 0 to 0.9*pi, which is less than half a wave.
        span = sourceBitmap.Width / 4.5

        _baseScale = _baseScale2

        ' Offset is 6*cos and scale is 1 - 0.66*cos. For W=256, column 0 gets offset 6 and scale
        ' 0.34, column 128 about 0.94 and 0.90, and column 256 about -5.71 and 1.63.
        For _columnIndex = 0 To sourceBitmap.Width + _offsetBase
            _offsetY(_columnIndex) = Math.Cos(Math.PI * (_columnIndex / (span / _baseScale / 2))) * 30 * _amplitude

            Dim curve As Single
            curve = Math.Cos(Math.PI * (_columnIndex / (span / _baseScale / 2))) * 30
            _scaleFactors(_columnIndex) = 1 - (_decayRate * curve)
        Next
        For _frameIndex = 0 To _frameCount - 1

            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            sourceBitmap = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter += 1
            End If
            Dim gr As System.Drawing.Graphics
            gr = System.Drawing.Graphics.FromImage(_currentFrame)

            Dim pformat1 As System.Drawing.Imaging.PixelFormat
            pformat1 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect1 As Rectangle
            rect1 = New Rectangle(0, 0, sourceBitmap.Width, sourceBitmap.Height)

            Dim bmd1 As System.Drawing.Imaging.BitmapData
            bmd1 = sourceBitmap.LockBits(rect1, System.Drawing.Imaging.ImageLockMode.ReadWrite, pformat1)

            Dim scan0 As IntPtr
            scan0 = bmd1.Scan0

            Dim len As Integer
            len = sourceBitmap.Width * sourceBitmap.Height * 3 + (sourceBitmap.Width Mod 4) * sourceBitmap.Height

            Dim bmp1Bytes(len - 1) As Byte
            Marshal.Copy(scan0, bmp1Bytes, 0, len)
            Marshal.Copy(bmp1Bytes, 0, scan0, len)

            sourceBitmap.UnlockBits(bmd1)

            Dim pformat2 As System.Drawing.Imaging.PixelFormat
            pformat2 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect2 As Rectangle
            rect2 = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)

            Dim len2 As Integer
            len2 = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height

            Dim bmp2Bytes(len2 - 1) As Byte
            For _columnIndex = 0 To sourceBitmap.Width - 1

                Dim bmd2 As BitmapData
                bmd2 = _stripBitmap.LockBits(rect2, System.Drawing.Imaging.ImageLockMode.ReadWrite, pformat2)

                Dim scan02 As IntPtr
                scan02 = bmd2.Scan0


                Marshal.Copy(scan02, bmp2Bytes, 0, len2)

                Dim r_offset As Integer
                Dim g_offset As Integer
                Dim b_offset As Integer

                r_offset = _columnIndex * 3 + 2
                g_offset = _columnIndex * 3 + 1
                b_offset = _columnIndex * 3 + 0

                Dim len3 As Integer
                len3 = sourceBitmap.Width * 3 + (sourceBitmap.Width Mod 4)

                For _rowIndex = 0 To sourceBitmap.Height - 1

                    Dim y_offset2 As Integer
                    Dim x_offset2 As Integer
                    y_offset2 = _rowIndex * 4
                    x_offset2 = _rowIndex * len3
                    bmp2Bytes(y_offset2 + 2) = bmp1Bytes(x_offset2 + r_offset)
                    bmp2Bytes(y_offset2 + 1) = bmp1Bytes(x_offset2 + g_offset)
                    bmp2Bytes(y_offset2 + 0) = bmp1Bytes(x_offset2 + b_offset)

                Next

                Marshal.Copy(bmp2Bytes, 0, scan02, len2)
                _stripBitmap.UnlockBits(bmd2)

                gr.ResetTransform()
                ' At column 0 the strip lands at y = 6*0.34 ≈ 2 with height 0.34*H; toward the
                ' right the columns rise and grow taller than the frame.
                gr.ScaleTransform(1, _scaleFactors(_columnIndex))
                gr.DrawImage(_stripBitmap, (_columnIndex), _offsetY(_columnIndex))

            Next

            gr.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next
        _frameIndex = 0
        EnableControls()

        _isBusy = False
    End Sub
    ''' <summary>
    ''' Computes the same offsets and scales as BuildDampedWaveFrames but stores them in reverse
    ''' column order, mirroring the effect from left to right.
    ''' </summary>
    Sub BuildOffsetWaveFrames()
        _frameDelay = 20 * ThresholdInput.Value
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False
        _decayRate = 0.022
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 0.1

        Dim span As Single
        Dim sourceBitmap As Bitmap
        sourceBitmap = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

        span = sourceBitmap.Width / 4.5

        _baseScale = _baseScale2
        ' _columnPosition starts at the last table index and counts down while _columnIndex counts
        ' up, so the values computed for c are stored at index W - c.
        _columnPosition = sourceBitmap.Width + _offsetBase

        For _columnIndex = 0 To sourceBitmap.Width + _offsetBase
            ' For W=256, the values for c=0 (offset 6, scale 0.34) go to index 256, and those for
            ' c=256 (about -5.71 and 1.63) go to index 0.
            _offsetY(CInt(_columnPosition)) = Math.Cos(Math.PI * (_columnIndex / (span / _baseScale / 2))) * 30 * _amplitude

            Dim curve As Single
            curve = Math.Cos(Math.PI * (_columnIndex / (span / _baseScale / 2))) * 30
            _scaleFactors(CInt(_columnPosition)) = 1 - (_decayRate * curve)
            _columnPosition -= 1
        Next
        For _frameIndex = 0 To _frameCount - 1

            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            sourceBitmap = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter += 1
            End If
            Dim gr As System.Drawing.Graphics
            gr = System.Drawing.Graphics.FromImage(_currentFrame)

            Dim pformat1 As System.Drawing.Imaging.PixelFormat
            pformat1 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect1 As Rectangle
            rect1 = New Rectangle(0, 0, sourceBitmap.Width, sourceBitmap.Height)

            Dim bmd1 As System.Drawing.Imaging.BitmapData
            bmd1 = sourceBitmap.LockBits(rect1, System.Drawing.Imaging.ImageLockMode.ReadWrite, pformat1)

            Dim scan0 As IntPtr
            scan0 = bmd1.Scan0

            Dim len As Integer
            len = sourceBitmap.Width * sourceBitmap.Height * 3 + (sourceBitmap.Width Mod 4) * sourceBitmap.Height

            Dim bmp1Bytes(len - 1) As Byte
            Marshal.Copy(scan0, bmp1Bytes, 0, len)
            Marshal.Copy(bmp1Bytes, 0, scan0, len)

            sourceBitmap.UnlockBits(bmd1)

            Dim pformat2 As System.Drawing.Imaging.PixelFormat
            pformat2 = System.Drawing.Imaging.PixelFormat.Format24bppRgb

            Dim rect2 As Rectangle
            rect2 = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)

            Dim len2 As Integer
            len2 = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height

            Dim bmp2Bytes(len2 - 1) As Byte
            For _columnIndex = 0 To sourceBitmap.Width - 1

                Dim bmd2 As BitmapData
                bmd2 = _stripBitmap.LockBits(rect2, System.Drawing.Imaging.ImageLockMode.ReadWrite, pformat2)

                Dim scan02 As IntPtr
                scan02 = bmd2.Scan0


                Marshal.Copy(scan02, bmp2Bytes, 0, len2)

                Dim r_offset As Integer
                Dim g_offset As Integer
                Dim b_offset As Integer

                r_offset = _columnIndex * 3 + 2
                g_offset = _columnIndex * 3 + 1
                b_offset = _columnIndex * 3 + 0

                Dim len3 As Integer
                len3 = sourceBitmap.Width * 3 + (sourceBitmap.Width Mod 4)

                For _rowIndex = 0 To sourceBitmap.Height - 1

                    Dim y_offset2 As Integer
                    Dim x_offset2 As Integer
                    y_offset2 = _rowIndex * 4
                    x_offset2 = _rowIndex * len3
                    bmp2Bytes(y_offset2 + 2) = bmp1Bytes(x_offset2 + r_offset)
                    bmp2Bytes(y_offset2 + 1) = bmp1Bytes(x_offset2 + g_offset)
                    bmp2Bytes(y_offset2 + 0) = bmp1Bytes(x_offset2 + b_offset)

                Next

                Marshal.Copy(bmp2Bytes, 0, scan02, len2)
                _stripBitmap.UnlockBits(bmd2)

                gr.ResetTransform()
                gr.ScaleTransform(1, _scaleFactors(_columnIndex))
                ' The draw step reads the tables by _columnIndex, so it picks up the reversed
                ' values: tall, raised columns on the left and short ones on the right.
                gr.DrawImage(_stripBitmap, (_columnIndex), _offsetY(_columnIndex))

            Next

            gr.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next
        ' The frame loop left the _frameIndex field at _frameCount, so it is reset to the first
        ' frame before controls are re-enabled.
        _frameIndex = 0
        EnableControls()
        _isBusy = False
    End Sub

End Class
