' Builds four animations that displace columns vertically. Each method first fills an offset table
' (_offsetY) and a vertical scale table (_scaleFactors). It then walks the frames in
' _sourceFrames, cuts each one into one-pixel-wide columns, and redraws every column into a new
' W×H bitmap, moved by its table entry. The table lookup moves by _cycleCounter on each frame, so
' the pattern slides across the image, and the results are stored in _renderedFrames. Sizes come
' from the AnimationWidth and AnimationHeight settings, and both tables must hold the highest
' index each method reads.
Partial Public NotInheritable Class AnimationForm
    Inherits Form

    ''' <summary>
    ''' Slides a fixed sine wave one table column per frame and wraps after _frameCount frames.
    ''' </summary>
    Public Sub ApplySineWave()
        ' The frame delay is twenty times the ThresholdInput value, and CShort raises
        ' OverflowException if the product falls outside the Int16 range.
        _frameDelay = CShort((ThresholdInput.Value + 0) * 20)

        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False
        _decayRate = 0.015
        _amplitude = 1 / 5
        _offsetBase = 10
        _baseScale2 = 1
        Dim bmpta As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        ' m works out to H/2 + 32, so H = 200 gives m = 132 and a wave amplitude of m/60 = 2.2
        ' pixels.
        Dim m As Single = bmpta.Height * (1 / 2 + 32 / bmpta.Height)

        ' sin(π·x/_baseScale) repeats every 2·_baseScale = 0.08·W pixels, so W = 500 gives
        ' _baseScale = 20 and a 40-pixel wavelength.
        _baseScale = WindowsApplication1.Settings1.Default.AnimationWidth * 0.04

        ' The table gets W + _frameCount entries, so a column index plus the largest _cycleCounter
        ' (_frameCount − 1) stays inside it.
        For _columnIndex = 0 To bmpta.Width - 1 + _frameCount
            _offsetY(_columnIndex) = Math.Sin(Math.PI * (_columnIndex / _baseScale)) * (m / 60)
            ' A factor of 1 keeps every column at its full height, so only the vertical shift
            ' varies.
            _scaleFactors(_columnIndex) = 1
        Next

        _cycleCounter = 0
        For _frameIndex = 0 To _frameCount - 1

            ' Each frame gets a new one-pixel-wide, full-height strip, and the previous strip is
            ' disposed first.
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            bmpta = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

            ' The counter moves before anything is drawn, so with 4 frames the shifts used are 1,
            ' 2, 3, 0.
            If _cycleCounter < _frameCount - 1 Then
                _cycleCounter += 1
            Else
                _cycleCounter = 0
            End If

            Dim g As Graphics = Graphics.FromImage(_currentFrame)

            Dim pf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim zc1 As New Rectangle(0, 0, bmpta.Width, bmpta.Height)
            ' Locking as Format24bppRgb gives 3 bytes per pixel whatever the bitmap's stored
            ' format is, and the bytes are then copied into scoot1 for indexed reads.
            Dim data1 As System.Drawing.Imaging.BitmapData = bmpta.LockBits(zc1, Imaging.ImageLockMode.ReadWrite, pf)
            Dim Scan01 As IntPtr = data1.Scan0
            ' The buffer is H rows of the padded row length W·3 + (W mod 4), which is always a
            ' multiple of four; for example, W = 5 gives 15 + 1 = 16 bytes per row.
            Dim iii1 As Integer = (bmpta.Width * bmpta.Height * 3) + (bmpta.Width Mod 4) * bmpta.Height
            Dim scoot1() As Byte = New Byte(iii1 - 1) {}
            Runtime.InteropServices.Marshal.Copy(Scan01, scoot1, 0, iii1)
            Runtime.InteropServices.Marshal.Copy(scoot1, 0, Scan01, iii1)
            bmpta.UnlockBits(data1)

            Dim p As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim rect As New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            ' For the one-pixel strip each row is 3 + 1 = 4 bytes, 4·H in all, which matches the
            ' rowIndex·4 step below.
            Dim i1 As Integer = (_stripBitmap.Width * _stripBitmap.Height * 3) + (_stripBitmap.Width Mod 4) * _stripBitmap.Height
            Dim scoot() As Byte = New Byte(i1 - 1) {}

            For _columnIndex = 0 To bmpta.Width - 1

                ' The strip is locked, refilled and unlocked once per column, so DrawImage sees
                ' only this column's pixels.
                Dim bDta As System.Drawing.Imaging.BitmapData = _stripBitmap.LockBits(rect, Imaging.ImageLockMode.ReadWrite, p)
                Dim ptr As IntPtr = bDta.Scan0
                Runtime.InteropServices.Marshal.Copy(ptr, scoot, 0, i1)

                ' These are the byte offsets of the column's three channel bytes within one source
                ' row.
                Dim poffsetx2 As Integer = (_columnIndex * 3) + 2
                Dim poffsetx1 As Integer = (_columnIndex * 3) + 1
                Dim poffsetx0 As Integer = (_columnIndex * 3) + 0
                ' This is the same padded row length used for the buffer size, and it steps from
                ' one source row to the next.
                Dim poffsetx As Integer = ((bmpta.Width * 3) + bmpta.Width Mod 4)

                For _rowIndex = 0 To bmpta.Height - 1
                    Dim pposition As Integer = (_rowIndex * 4)
                    Dim cposition As Integer = (_rowIndex * poffsetx)
                    ' Copies pixel (column, row) into row `row` of the strip and keeps the channel
                    ' order.
                    scoot(pposition + 2) = scoot1(cposition + poffsetx2)
                    scoot(pposition + 1) = scoot1(cposition + poffsetx1)
                    scoot(pposition + 0) = scoot1(cposition + poffsetx0)
                Next

                ' The buffer must be written back before UnlockBits, or the strip keeps the
                ' previous column's pixels.
                Runtime.InteropServices.Marshal.Copy(scoot, 0, ptr, i1)
                _stripBitmap.UnlockBits(bDta)

                ' The transform is reset before each column so one column's scale does not build
                ' on the last.
                g.ResetTransform()
                g.ScaleTransform(1, _scaleFactors(_columnIndex))
                g.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)

                ' The column is drawn at x = column and y = the table entry shifted by
                ' _cycleCounter; the scale transform multiplies this y as well.
                g.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex + _cycleCounter))
            Next

            g.Dispose()
            ' The frame bitmap is kept in _renderedFrames and is not disposed here.
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        _frameIndex = 0
        EnableControls()

        _isBusy = False
    End Sub

    ''' <summary>
    ''' Fills a two-dimensional table with one W-wide block per position of a cosine hump, then
    ''' reads the blocks in steps of the SelectionComboBox value, so the hump walks leftward across
    ''' the image.
    ''' </summary>
    Public Sub ApplyArcRotation()
        _frameDelay = CShort(WindowsApplication1.Settings1.Default.AnimationWidth)

        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False

        Dim bmpta As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

        Dim w As Single
        w = bmpta.Width + 18
        _offsetBase = _frameCount

        ' The hump's half-width is H/3 and its depth is H/4. _decayRate turns column distance into
        ' degrees, so at the window edge the angle is (H/3)(256/H) ≈ 85.3° and the cosine falls to
        ' about 0.08, letting the hump meet the flat part almost smoothly.
        _baseScale2 = WindowsApplication1.Settings1.Default.AnimationHeight / 3
        _amplitude = WindowsApplication1.Settings1.Default.AnimationHeight / 4
        _decayRate = 256 / WindowsApplication1.Settings1.Default.AnimationHeight

        _cycleCounter = 0
        _frameIndex = 0

        _columnPosition = 3.84 / (bmpta.Height)

        ' Rows run from 0 to _frameCount + 1, with W + 1 columns each, so the tables need at least
        ' (_frameCount + 2)·W + 1 entries.
        For _rowIndex = 0 To _offsetBase + 1


            For _columnIndex = 0 To bmpta.Width

                ' For H = 300 the window is |c − r| < 100 and the depth is 75; at c − r = 50 the
                ' angle is 42.7° and the offset is −75·0.735 ≈ −55, which raises the column 55
                ' pixels.
                If _columnIndex - _rowIndex < _baseScale2 And _columnIndex - _rowIndex > -_baseScale2 Then
                    ' The index W − c + r·W mirrors the column inside block r, so when read back
                    ' as x + r·W the hump centred at c = r sits at x = W − r.
                    _offsetY(bmpta.Width - _columnIndex + _rowIndex * bmpta.Width) = -Math.Cos(Math.PI * ((_columnIndex - _rowIndex) * _decayRate / 180)) * _amplitude
                Else
                    _offsetY(bmpta.Width - _columnIndex + _rowIndex * bmpta.Width) = 0
                End If
                ' Every factor is 1, so this effect only shifts columns.
                _scaleFactors(bmpta.Width - _columnIndex + _rowIndex * bmpta.Width) = 1


            Next

        Next

        For _frameIndex = 0 To _frameCount - 1
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)

            bmpta = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

            ' The counter steps by the combo value while the sum stays below _frameCount and
            ' otherwise returns to 0; with 10 frames and a step of 3 the blocks read are 3, 6, 9,
            ' 0, 3 and so on. CDbl throws InvalidCastException for non-numeric text.
            If _cycleCounter + CDbl(SelectionComboBox.Text) < _frameCount Then
                If _cycleCounter + CDbl(SelectionComboBox.Text) < _frameCount Then _cycleCounter += CDbl(SelectionComboBox.Text)
            Else
                _cycleCounter = 0
            End If

            Dim g As Graphics = Graphics.FromImage(_currentFrame)

            Dim pf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim zc1 As New Rectangle(0, 0, bmpta.Width, bmpta.Height)
            Dim data1 As System.Drawing.Imaging.BitmapData = bmpta.LockBits(zc1, Imaging.ImageLockMode.ReadWrite, pf)
            Dim Scan01 As IntPtr = data1.Scan0
            Dim iii1 As Integer = (bmpta.Width * bmpta.Height * 3) + (bmpta.Width Mod 4) * bmpta.Height
            Dim scoot1() As Byte = New Byte(iii1 - 1) {}
            Runtime.InteropServices.Marshal.Copy(Scan01, scoot1, 0, iii1)
            Runtime.InteropServices.Marshal.Copy(scoot1, 0, Scan01, iii1)
            bmpta.UnlockBits(data1)

            Dim p As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim rect As New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            Dim i1 As Integer = (_stripBitmap.Width * _stripBitmap.Height * 3) + (_stripBitmap.Width Mod 4) * _stripBitmap.Height
            Dim scoot() As Byte = New Byte(i1 - 1) {}

            For _columnIndex = 0 To bmpta.Width - 1

                Dim bDta As System.Drawing.Imaging.BitmapData = _stripBitmap.LockBits(rect, Imaging.ImageLockMode.ReadWrite, p)
                Dim ptr As IntPtr = bDta.Scan0
                Runtime.InteropServices.Marshal.Copy(ptr, scoot, 0, i1)

                Dim poffsetx2 As Integer = (_columnIndex * 3) + 2
                Dim poffsetx1 As Integer = (_columnIndex * 3) + 1
                Dim poffsetx0 As Integer = (_columnIndex * 3) + 0
                Dim poffsetx As Integer = ((bmpta.Width * 3) + bmpta.Width Mod 4)

                For _rowIndex = 0 To bmpta.Height - 1
                    Dim pposition As Integer = (_rowIndex * 4)
                    Dim cposition As Integer = (_rowIndex * poffsetx)
                    scoot(pposition + 2) = scoot1(cposition + poffsetx2)
                    scoot(pposition + 1) = scoot1(cposition + poffsetx1)
                    scoot(pposition + 0) = scoot1(cposition + poffsetx0)
                Next

                Runtime.InteropServices.Marshal.Copy(scoot, 0, ptr, i1)
                _stripBitmap.UnlockBits(bDta)

                ' A factor that is not positive is replaced by 0.001, so the column is squashed to
                ' almost nothing instead of drawn with a zero or negative scale.
                If _scaleFactors(_columnIndex + _cycleCounter * bmpta.Width) > 0 Then
                    g.ScaleTransform(1, _scaleFactors(_columnIndex + _cycleCounter * bmpta.Width))

                Else
                    g.ScaleTransform(1, 0.001)
                End If
                g.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)

                ' Column x reads block _cycleCounter, so each frame shows the hump at x = W −
                ' _cycleCounter.
                g.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex + _cycleCounter * bmpta.Width))
            Next

            g.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        ' The division runs only after all _frameCount frames are rendered; for example, 10 frames
        ' with a step of 3 gives 3.33 before it is stored in _frameCount.
        _frameCount = _frameCount / CDbl(SelectionComboBox.Text)

        _frameIndex = 0
        EnableControls()

        _isBusy = False
    End Sub

    ''' <summary>
    ''' Uses the same cosine hump as ApplyArcRotation, but each raised column is also stretched
    ''' vertically in proportion to how far it is lifted.
    ''' </summary>
    Public Sub ApplyFadeArc()
        _frameDelay = CShort(WindowsApplication1.Settings1.Default.AnimationWidth)

        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False

        Dim bmpta As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

        Dim w As Single
        w = bmpta.Width + 18
        _offsetBase = _frameCount

        _baseScale2 = WindowsApplication1.Settings1.Default.AnimationHeight / 3
        _amplitude = WindowsApplication1.Settings1.Default.AnimationHeight / 4
        _decayRate = 256 / WindowsApplication1.Settings1.Default.AnimationHeight

        _cycleCounter = 0
        _frameIndex = 0

        ' _columnPosition turns a pixel offset into extra scale; 3.84/H means the full depth H/4
        ' adds 0.96.
        _columnPosition = 3.84 / (bmpta.Height)

        For _rowIndex = 0 To _offsetBase + 1
            For _columnIndex = 0 To bmpta.Width

                If _columnIndex - _rowIndex < _baseScale2 And _columnIndex - _rowIndex > -_baseScale2 Then
                    _offsetY(bmpta.Width - _columnIndex + _rowIndex * bmpta.Width) = -Math.Cos(Math.PI * ((_columnIndex - _rowIndex) * _decayRate / 180)) * _amplitude
                Else
                    _offsetY(bmpta.Width - _columnIndex + _rowIndex * bmpta.Width) = 0
                End If
                ' Offsets run from −H/4 to 0, so factors run from 1 up to 1.96 at the hump's
                ' centre; with H = 300 an offset of −55 gives 1 + 55·0.0128 ≈ 1.70.
                _scaleFactors(bmpta.Width - _columnIndex + _rowIndex * bmpta.Width) = 1 - _offsetY(bmpta.Width - _columnIndex + _rowIndex * bmpta.Width) * _columnPosition


            Next

        Next
        For _frameIndex = 0 To _frameCount - 1
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)

            bmpta = _sourceFrames(_frameIndex)
            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

            If _cycleCounter + CDbl(SelectionComboBox.Text) < _frameCount Then
                If _cycleCounter + CDbl(SelectionComboBox.Text) < _frameCount Then _cycleCounter += CDbl(SelectionComboBox.Text)
            Else
                _cycleCounter = 0
            End If

            Dim g As Graphics = Graphics.FromImage(_currentFrame)

            Dim pf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim zc1 As New Rectangle(0, 0, bmpta.Width, bmpta.Height)
            Dim data1 As System.Drawing.Imaging.BitmapData = bmpta.LockBits(zc1, Imaging.ImageLockMode.ReadWrite, pf)
            Dim Scan01 As IntPtr = data1.Scan0
            Dim iii1 As Integer = (bmpta.Width * bmpta.Height * 3) + (bmpta.Width Mod 4) * bmpta.Height
            Dim scoot1() As Byte = New Byte(iii1 - 1) {}
            Runtime.InteropServices.Marshal.Copy(Scan01, scoot1, 0, iii1)
            Runtime.InteropServices.Marshal.Copy(scoot1, 0, Scan01, iii1)
            bmpta.UnlockBits(data1)

            Dim p As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim rect As New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            Dim i1 As Integer = (_stripBitmap.Width * _stripBitmap.Height * 3) + (_stripBitmap.Width Mod 4) * _stripBitmap.Height
            Dim scoot() As Byte = New Byte(i1 - 1) {}

            For _columnIndex = 0 To bmpta.Width - 1

                Dim bDta As System.Drawing.Imaging.BitmapData = _stripBitmap.LockBits(rect, Imaging.ImageLockMode.ReadWrite, p)
                Dim ptr As IntPtr = bDta.Scan0
                Runtime.InteropServices.Marshal.Copy(ptr, scoot, 0, i1)

                Dim poffsetx2 As Integer = (_columnIndex * 3) + 2
                Dim poffsetx1 As Integer = (_columnIndex * 3) + 1
                Dim poffsetx0 As Integer = (_columnIndex * 3) + 0
                Dim poffsetx As Integer = ((bmpta.Width * 3) + bmpta.Width Mod 4)

                For _rowIndex = 0 To bmpta.Height - 1
                    Dim pposition As Integer = (_rowIndex * 4)
                    Dim cposition As Integer = (_rowIndex * poffsetx)
                    scoot(pposition + 2) = scoot1(cposition + poffsetx2)
                    scoot(pposition + 1) = scoot1(cposition + poffsetx1)
                    scoot(pposition + 0) = scoot1(cposition + poffsetx0)
                Next

                Runtime.InteropServices.Marshal.Copy(scoot, 0, ptr, i1)
                _stripBitmap.UnlockBits(bDta)

                ' The reset comes before ScaleTransform, so each column's factor applies alone.
                g.ResetTransform()
                ' Because the factor also multiplies the y position, a column at offset −55 with
                ' factor 1.70 starts about 94 pixels up.
                If _scaleFactors(_columnIndex + _cycleCounter * bmpta.Width) > 0 Then
                    g.ScaleTransform(1, _scaleFactors(_columnIndex + _cycleCounter * bmpta.Width))

                Else
                    g.ScaleTransform(1, 0.001)
                End If
                g.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)

                ' Reads the same block/column index as the scale lookup above, so offset and
                ' stretch always come from one table slot.
                g.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex + _cycleCounter * bmpta.Width))
            Next
            g.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        ' This shrinks _frameCount by the step in the same way as ApplyArcRotation.
        _frameCount = _frameCount / CDbl(SelectionComboBox.Text)

        _frameIndex = 0
        EnableControls()

        _isBusy = False
    End Sub

    ''' <summary>
    ''' Works like ApplySineWave but with a longer, taller wave, and it moves by the
    ''' SelectionComboBox step instead of by one column per frame.
    ''' </summary>
    Public Sub ApplyRippleWave()
        _frameDelay = CShort(WindowsApplication1.Settings1.Default.AnimationWidth)

        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False
        _decayRate = 0.015
        _amplitude = 1 / 5
        _offsetBase = 10
        _baseScale2 = 1
        Dim bmpta As New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)
        ' Here m is just H, so the amplitude below is H/15.
        Dim m As Single = bmpta.Height

        ' sin(π·x/(W/4)) has a period of W/2, so W = 400 gives a 200-pixel wavelength and H = 300
        ' gives a 20-pixel amplitude.
        _baseScale = WindowsApplication1.Settings1.Default.AnimationWidth / 2

        ' The table holds W + _frameCount entries; the counter stays below _frameCount, so column
        ' + counter fits.
        For _columnIndex = 0 To bmpta.Width - 1 + _frameCount
            _offsetY(_columnIndex) = Math.Sin(Math.PI * (_columnIndex / (_baseScale / 2))) * (m / 15)
            _scaleFactors(_columnIndex) = 1
        Next

        For _frameIndex = 0 To _frameCount - 1

            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(1, WindowsApplication1.Settings1.Default.AnimationHeight)
            bmpta = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(WindowsApplication1.Settings1.Default.AnimationWidth, WindowsApplication1.Settings1.Default.AnimationHeight)

            ' The counter steps by the combo value and wraps to 0 once the sum would reach
            ' _frameCount, so the wave moves that many pixels per frame.
            If _cycleCounter + CDbl(SelectionComboBox.Text) < _frameCount Then
                If _cycleCounter + CDbl(SelectionComboBox.Text) < _frameCount Then _cycleCounter += CDbl(SelectionComboBox.Text)
            Else
                _cycleCounter = 0
            End If

            Dim g As Graphics = Graphics.FromImage(_currentFrame)

            Dim pf As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim zc1 As New Rectangle(0, 0, bmpta.Width, bmpta.Height)
            Dim data1 As System.Drawing.Imaging.BitmapData = bmpta.LockBits(zc1, Imaging.ImageLockMode.ReadWrite, pf)
            Dim Scan01 As IntPtr = data1.Scan0
            Dim iii1 As Integer = (bmpta.Width * bmpta.Height * 3) + (bmpta.Width Mod 4) * bmpta.Height
            Dim scoot1() As Byte = New Byte(iii1 - 1) {}
            Runtime.InteropServices.Marshal.Copy(Scan01, scoot1, 0, iii1)
            Runtime.InteropServices.Marshal.Copy(scoot1, 0, Scan01, iii1)
            bmpta.UnlockBits(data1)

            Dim p As Imaging.PixelFormat = Imaging.PixelFormat.Format24bppRgb
            Dim rect As New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            Dim i1 As Integer = (_stripBitmap.Width * _stripBitmap.Height * 3) + (_stripBitmap.Width Mod 4) * _stripBitmap.Height
            Dim scoot() As Byte = New Byte(i1 - 1) {}

            For _columnIndex = 0 To bmpta.Width - 1

                Dim bDta As System.Drawing.Imaging.BitmapData = _stripBitmap.LockBits(rect, Imaging.ImageLockMode.ReadWrite, p)
                Dim ptr As IntPtr = bDta.Scan0
                Runtime.InteropServices.Marshal.Copy(ptr, scoot, 0, i1)

                Dim poffsetx2 As Integer = (_columnIndex * 3) + 2
                Dim poffsetx1 As Integer = (_columnIndex * 3) + 1
                Dim poffsetx0 As Integer = (_columnIndex * 3) + 0
                Dim poffsetx As Integer = ((bmpta.Width * 3) + bmpta.Width Mod 4)

                For _rowIndex = 0 To bmpta.Height - 1
                    Dim pposition As Integer = (_rowIndex * 4)
                    Dim cposition As Integer = (_rowIndex * poffsetx)
                    scoot(pposition + 2) = scoot1(cposition + poffsetx2)
                    scoot(pposition + 1) = scoot1(cposition + poffsetx1)
                    scoot(pposition + 0) = scoot1(cposition + poffsetx0)
                Next

                Runtime.InteropServices.Marshal.Copy(scoot, 0, ptr, i1)
                _stripBitmap.UnlockBits(bDta)

                g.ResetTransform()
                ' All factors are 1 here, so the transform only resets the scale for this column.
                g.ScaleTransform(1, _scaleFactors(_columnIndex))
                g.TranslateTransform(0, 0, Drawing2D.MatrixOrder.Append)

                ' The offset is read at column + counter, so a larger step shifts the wave further
                ' between frames.
                g.DrawImage(_stripBitmap, _columnIndex, _offsetY(_columnIndex + _cycleCounter))
            Next

            g.Dispose()
            _renderedFrames(_frameIndex) = _currentFrame
        Next

        ' After rendering, _frameCount is divided by the step, as in ApplyArcRotation.
        _frameCount = _frameCount / CDbl(SelectionComboBox.Text)

        _frameIndex = 0
        EnableControls()

        _isBusy = False
    End Sub
End Class
