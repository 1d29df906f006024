' Builds animation frame sequences in _renderedFrames from the images in _sourceFrames.
' PrepareWaveTables fills the _rowHeights and _rowScales motion tables. BuildScrollFrames and
' BuildSlideFrames make vertical strips of source frame 1 drop into place, one strip after
' another, and then add still frames of the finished image. BuildFadeFrames redraws each source
' frame row by row with a per-row horizontal scale and shift. The builders share _frameIndex,
' _frameCount, _offsetX, _offsetY3 and _currentFrame. Each one turns off AutoSaveTimer, rewinds to
' frame 0 and ends with EnableControls. Pixel work uses 24bpp LockBits copies with a row stride of
' width*3 + width Mod 4.
Imports System.Runtime.InteropServices
Imports AxWMPLib
Imports System.Drawing.Imaging
Imports WindowsApplication1

Partial Public NotInheritable Class AnimationForm
    Inherits System.Windows.Forms.Form

#Region "قرتیبات2"


#End Region
#Region "چرخوندن ناغافل تصویر"
    ''' <summary>
    ''' Fills _rowHeights and _rowScales from slot 1 upward with a motion profile taken from
    ''' ValueSpinner02 and the ratio ValueSpinner01/ValueSpinner02, then copies the source frames
    ''' into _renderedFrames. With ValueSpinner02 = 100 it gets _offsetBase 201 and _columnPosition
    ''' 101. That gives 41 negative entries, 21 rising entries, ThresholdInput.Value*20 held entries
    ''' and 31 entries from 101 to 1001.
    ''' </summary>
    Public Sub PrepareWaveTables()
        ' Auto-save is stopped, and the controls stay disabled until EnableControls runs at the
        ' end.
        AutoSaveTimer.Enabled = False

        DisableControls()

        Dim stepScale As Single
        Dim slot As Int16 = 1
        stepScale = Convert.ToSingle(ValueSpinner02.Value / 160)
        ' Looks for the first integer above twice ValueSpinner02, and after Exit For _columnIndex
        ' holds it: 100 gives 201. If nothing up to 3000 qualifies, the For leaves _columnIndex at
        ' 3001.
        For _columnIndex = 1 To 3000
            If Convert.ToSingle(ValueSpinner02.Value * 2) < _columnIndex Then Exit For
        Next
        _offsetBase = _columnIndex
        stepScale = Convert.ToSingle(ValueSpinner02.Value / 180)
        ' Same search against ValueSpinner02 itself, so _columnPosition becomes its integer part
        ' plus one, for example 101.
        For _columnIndex = 1 To 3000
            If ValueSpinner02.Value * 1 < _columnIndex Then Exit For
        Next
        _columnPosition = _columnIndex
        Dim ratio As Single = Convert.ToSingle(ValueSpinner01.Value / ValueSpinner02.Value)
        stepScale = Convert.ToSingle(ValueSpinner02.Value / 200)
        ' Descending run of negated values, every fifth one from _offsetBase down to 1. Each scale
        ' entry is its height entry times ratio. slot keeps rising across all four runs, so both
        ' arrays must be large enough for every entry written.
        For _columnIndex = _offsetBase To 1 Step -5
            _rowHeights(slot) = -_columnIndex
            _rowScales(slot) = -_columnIndex * ratio
            slot = slot + 1
        Next
        Dim baseHeight As Single = 220
        Dim startRow As Int16 = 1
        ' Rising run 1, 6, 11 and so on, up to _columnPosition.
        For _columnIndex = 1 To _columnPosition Step 5
            _rowHeights(slot) = _columnIndex
            _rowScales(slot) = _columnIndex * ratio
            slot = slot + 1
        Next
        ' Plateau of ThresholdInput.Value * 20 slots holding _columnPosition. ThresholdInput 2
        ' gives 40 slots.
        For _columnIndex = 1 To ThresholdInput.Value * 20
            _rowHeights(slot) = _columnPosition
            _rowScales(slot) = _columnPosition * ratio
            slot = slot + 1
        Next

        ' Last run, in steps of 30, from _columnPosition up to five times _offsetBase.
        For _columnIndex = _columnPosition To _offsetBase * 5 Step 30
            _rowHeights(slot) = _columnIndex
            _rowScales(slot) = _columnIndex * ratio
            slot = slot + 1
        Next
        ' Both fields get the slot after the last one written. Filling started at slot 1, so this
        ' is the entry count plus one.
        _amplitude = slot
        _decayRate = slot

        ''تنظیمات اولیه
        _frameCount = _frameCount
        _frameIndex = 0
        _statusText = Localizer.bem("")
        RenderFrame()

        For _frameIndex = 0 To _frameCount - 1
            _renderedFrames(_frameIndex) = _sourceFrames(_frameIndex)
        Next
        EnableControls()
    End Sub
#End Region
#Region "خوابیدن تصویر"
    ''' <summary>
    ''' Builds a transition from _sourceFrames(1) in which vertical strips fall from above, starting
    ''' at the right edge and moving left, followed by still frames of the whole image. Frames are
    ''' stored in _renderedFrames from index 0, and _frameCount ends as the last index written.
    ''' </summary>
    Public Sub BuildScrollFrames()
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _frameIndex = 0

        _sourceImage = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
        ' The new Bitmap is replaced straight away, so the image used is source frame 1.
        _sourceImage = _sourceFrames(1)

        Dim sourceData, copySourceData As BitmapData
        Dim sourceLength, copySourceLength As Integer
        Dim sourcePtr, copySourcePtr As IntPtr
        Dim sourceFormat As PixelFormat = PixelFormat.Format24bppRgb
        Dim copySourceFormat As PixelFormat
        Dim sourceRect As Rectangle = New Rectangle(0, 0, _sourceImage.Width, _sourceImage.Height)
        sourceData = _sourceImage.LockBits(sourceRect, ImageLockMode.ReadWrite, sourceFormat)
        sourcePtr = sourceData.Scan0
        ' A 24bpp row holds width*3 bytes padded up to a multiple of 4, and that padding equals
        ' width Mod 4. Width 5 gives 15 + 1 = 16 bytes and width 6 gives 18 + 2 = 20. The stride
        ' below uses the same rule.
        sourceLength = _sourceImage.Width * _sourceImage.Height * 3 + (_sourceImage.Width Mod 4) * _sourceImage.Height
        Dim copySourceRect As Rectangle
        Dim sourceBytes(sourceLength - 1) As Byte
        Marshal.Copy(sourcePtr, sourceBytes, 0, sourceLength)
        ' Writes the same bytes back before unlocking. sourceBytes then serves as the pixel source
        ' for every frame in the loop.
        Marshal.Copy(sourceBytes, 0, sourcePtr, sourceLength)
        _sourceImage.UnlockBits(sourceData)
        Dim copySourceBytes() As Byte

        Dim stride As Integer = _sourceImage.Width * 3 + _sourceImage.Width Mod 4
        ' _offsetY3 is how far the falling strip is shifted down, and it starts one full image
        ' height above the frame. _offsetX is the left edge of the settled region and starts at
        ' the right border, so no column has landed yet.
        _offsetY3 = -_sourceImage.Height
        _offsetX = _sourceImage.Width

        Dim sourceOffset, columnOffset, rowOffset, targetRowOffset, sourceColumnOffset As Integer
        Dim copyData As BitmapData
        Dim rowStride, lastRow, column, row, rowStart, index As Integer
        Dim copyLength As Integer
        Dim copyPtr As IntPtr
        Dim copyFormat As PixelFormat
        Dim copyRect As Rectangle
        Dim copyBytes() As Byte

        ' Each pass fills a new blank bitmap with the settled columns plus the falling strip, then
        ' stores it.
        While True
            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            Dim frameData As BitmapData
            Dim frameLength As Integer
            Dim framePtr As IntPtr
            Dim frameFormat As PixelFormat = PixelFormat.Format24bppRgb
            Dim frameRect As Rectangle = New Rectangle(0, 0, _currentFrame.Width, _currentFrame.Height)
            frameData = _currentFrame.LockBits(frameRect, ImageLockMode.ReadWrite, frameFormat)
            framePtr = frameData.Scan0
            frameLength = _currentFrame.Width * _currentFrame.Height * 3 + (_currentFrame.Width Mod 4) * _currentFrame.Height
            Dim frameBytes(frameLength - 1) As Byte
            Marshal.Copy(framePtr, frameBytes, 0, frameLength)

            For _pixelY = 0 To _sourceImage.Height - 1
                ' Columns from _offsetX to the right edge have already landed and are copied in
                ' place.
                For _pixelX = _sourceImage.Width - 1 To _offsetX Step -1
                    If _pixelY < _canvasBitmap.Height And _pixelY >= 0 Then
                        _rowIndex = _pixelY
                        _columnIndex = _pixelX
                        sourceOffset = _rowIndex * stride
                        columnOffset = _columnIndex * 3
                        frameBytes(sourceOffset + columnOffset + 2) = sourceBytes(sourceOffset + columnOffset + 2)
                        frameBytes(sourceOffset + columnOffset + 1) = sourceBytes(sourceOffset + columnOffset + 1)
                        frameBytes(sourceOffset + columnOffset) = sourceBytes(sourceOffset + columnOffset)
                    End If
                Next
                ' The strip is the columns just left of _offsetX. With AnimationWidth 640 that is
                ' _offsetX-1 down to _offsetX-36, so 36 columns. Each source row is written
                ' _offsetY3 rows lower, and target rows outside the canvas height are skipped,
                ' which clips the strip while it is still partly above the frame.
                For _pixelX = _offsetX - 1 To _offsetX - Settings1.Default.AnimationWidth / 16 + 4 Step -1
                    If _pixelY + _offsetY3 < _canvasBitmap.Height And _pixelY + _offsetY3 >= 0 Then
                        _rowIndex = _pixelY
                        _columnIndex = _pixelX
                        rowOffset = _rowIndex * stride
                        sourceColumnOffset = _columnIndex * 3
                        _rowIndex = _pixelY + _offsetY3
                        targetRowOffset = _rowIndex * stride
                        frameBytes(targetRowOffset + sourceColumnOffset + 2) = sourceBytes(rowOffset + sourceColumnOffset + 2)
                        frameBytes(targetRowOffset + sourceColumnOffset + 1) = sourceBytes(rowOffset + sourceColumnOffset + 1)
                        frameBytes(targetRowOffset + sourceColumnOffset + 0) = sourceBytes(rowOffset + sourceColumnOffset + 0)
                    End If
                Next
            Next

            ' This frame was drawn with the current offset, and the update below takes effect on
            ' the next pass. When the strip reaches row 0 it is clamped there, and the next strip
            ' starts a full height up, AnimationWidth/16 columns further left.
            If _offsetY3 >= 0 Then
                _offsetY3 = 0
                ' With AnimationWidth 640 the settled edge goes 640, 600, and so on down to 40. At
                ' 40 the test 40 - 40 >= 8 fails and the loop ends.
                If _offsetX - Settings1.Default.AnimationWidth / 16 >= 8 Then
                    _offsetY3 = -_sourceImage.Height
                    _offsetX = _offsetX - Settings1.Default.AnimationWidth / 16
                Else
                    ' Leaving here skips the store below, so the frame built in this pass is not
                    ' added to _renderedFrames.
                    Exit While
                End If
            Else
                ' The strip moves down speed × AnimationHeight/11 rows per frame, so at speed 1 it
                ' needs about eleven frames to fall one image height.
                _offsetY3 = _offsetY3 + speed * (Settings1.Default.AnimationHeight / 11)
            End If

            Marshal.Copy(frameBytes, 0, framePtr, frameLength)
            _currentFrame.UnlockBits(frameData)
            _renderedFrames(_frameIndex) = _currentFrame
            _frameIndex = _frameIndex + 1
        End While

        _sourceImage = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
        _sourceImage = _sourceFrames(1)

        ' Reloads source frame 1 into a new byte copy for the still frames.
        copySourceFormat = PixelFormat.Format24bppRgb
        copySourceRect = New Rectangle(0, 0, _sourceImage.Width, _sourceImage.Height)
        copySourceData = _sourceImage.LockBits(copySourceRect, ImageLockMode.ReadWrite, copySourceFormat)
        copySourcePtr = copySourceData.Scan0
        copySourceLength = _sourceImage.Width * _sourceImage.Height * 3 + (_sourceImage.Width Mod 4) * _sourceImage.Height
        copySourceBytes = New Byte(copySourceLength - 1) {}
        Marshal.Copy(copySourcePtr, copySourceBytes, 0, copySourceLength)
        Marshal.Copy(copySourceBytes, 0, copySourcePtr, copySourceLength)
        _sourceImage.UnlockBits(copySourceData)

        ' The upper bound is inclusive, so ThresholdInput.Value * 20 + 1 still frames are added.
        ' ThresholdInput 2 gives 41.
        For stepIndex As Decimal = 0 To ThresholdInput.Value * 20
            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            copyFormat = PixelFormat.Format24bppRgb
            copyRect = New Rectangle(0, 0, _currentFrame.Width, _currentFrame.Height)
            copyData = _currentFrame.LockBits(copyRect, ImageLockMode.ReadWrite, copyFormat)
            copyPtr = copyData.Scan0
            copyLength = _currentFrame.Width * _currentFrame.Height * 3 + (_currentFrame.Width Mod 4) * _currentFrame.Height
            copyBytes = New Byte(copyLength - 1) {}
            Marshal.Copy(copyPtr, copyBytes, 0, copyLength)
            rowStride = _currentFrame.Width Mod 4 + _currentFrame.Width * 3
            lastRow = _currentFrame.Height - 1

            For row = 0 To lastRow - 1
                rowStart = rowStride * row
                ' Copies three bytes per pixel (blue, green, red in 24bpp order) at the same
                ' offsets. Source and frame have the same size and stride, so no index translation
                ' is needed.
                For column = 0 To rowStride - 6 Step 3
                    index = column + rowStart
                    copyBytes(index + 2) = copySourceBytes(index + 2)
                    copyBytes(index + 1) = copySourceBytes(index + 1)
                    copyBytes(index + 0) = copySourceBytes(index + 0)
                Next
            Next
            Marshal.Copy(copyBytes, 0, copyPtr, copyLength)
            _currentFrame.UnlockBits(copyData)
            _renderedFrames(_frameIndex) = _currentFrame
            _frameIndex = _frameIndex + 1
        Next

        ' _frameCount is set to the last index written, which is one less than the number of
        ' frames stored.
        _frameCount = _frameIndex - 1
        _frameIndex = 0


        EnableControls()

    End Sub
#End Region
#Region "افقی"
    ''' <summary>
    ''' Mirror of BuildScrollFrames: strips of source frame 1 fall from above starting at the left
    ''' edge and moving right, followed by the same still frames.
    ''' </summary>
    Public Sub BuildSlideFrames()
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _frameIndex = 0


        _sourceImage = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
        _sourceImage = _sourceFrames(1)


        Dim sourceData, copySourceData As BitmapData
        Dim sourceLength, copySourceLength As Integer
        Dim sourcePtr, copySourcePtr As IntPtr
        Dim sourceFormat As PixelFormat = PixelFormat.Format24bppRgb
        Dim copySourceFormat As PixelFormat
        Dim sourceRect As Rectangle = New Rectangle(0, 0, _sourceImage.Width, _sourceImage.Height)
        sourceData = _sourceImage.LockBits(sourceRect, ImageLockMode.ReadWrite, sourceFormat)
        sourcePtr = sourceData.Scan0
        sourceLength = _sourceImage.Width * _sourceImage.Height * 3 + (_sourceImage.Width Mod 4) * _sourceImage.Height
        Dim copySourceRect As Rectangle
        Dim sourceBytes(sourceLength - 1) As Byte
        Marshal.Copy(sourcePtr, sourceBytes, 0, sourceLength)
        Marshal.Copy(sourceBytes, 0, sourcePtr, sourceLength)
        _sourceImage.UnlockBits(sourceData)
        Dim copySourceBytes() As Byte

        Dim stride As Integer = _sourceImage.Width * 3 + _sourceImage.Width Mod 4
        _offsetY3 = -_sourceImage.Height
        _offsetX = _sourceImage.Width

        ' Replaces the values just set, so the settled region starts empty at the left edge.
        _offsetY3 = -_sourceImage.Height
        _offsetX = 0

        Dim sourceOffset, columnOffset, rowOffset, targetRowOffset, sourceColumnOffset As Integer
        Dim copyData As BitmapData
        Dim rowStride, lastRow, column, row, rowStart, index As Integer
        Dim copyLength As Integer
        Dim copyPtr As IntPtr
        Dim copyFormat As PixelFormat
        Dim copyRect As Rectangle
        Dim copyBytes() As Byte

        While True
            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            Dim frameData As BitmapData
            Dim frameLength As Integer
            Dim framePtr As IntPtr
            Dim frameFormat As PixelFormat = PixelFormat.Format24bppRgb
            Dim frameRect As Rectangle = New Rectangle(0, 0, _currentFrame.Width, _currentFrame.Height)
            frameData = _currentFrame.LockBits(frameRect, ImageLockMode.ReadWrite, frameFormat)
            framePtr = frameData.Scan0
            frameLength = _currentFrame.Width * _currentFrame.Height * 3 + (_currentFrame.Width Mod 4) * _currentFrame.Height
            Dim frameBytes(frameLength - 1) As Byte
            Marshal.Copy(framePtr, frameBytes, 0, frameLength)

            For _pixelY = 0 To _sourceImage.Height - 1

                ' Columns left of _offsetX have landed and are copied unchanged.
                For _pixelX = 0 To _offsetX - 1
                    If _pixelY < _canvasBitmap.Height And _pixelY >= 0 Then
                        _rowIndex = _pixelY
                        _columnIndex = _pixelX
                        sourceOffset = _rowIndex * stride
                        columnOffset = _columnIndex * 3
                        frameBytes(sourceOffset + columnOffset + 2) = sourceBytes(sourceOffset + columnOffset + 2)
                        frameBytes(sourceOffset + columnOffset + 1) = sourceBytes(sourceOffset + columnOffset + 1)
                        frameBytes(sourceOffset + columnOffset) = sourceBytes(sourceOffset + columnOffset)
                    End If
                Next

                ' The falling strip is AnimationWidth/16 columns starting at _offsetX. It is
                ' shifted down by _offsetY3 rows and clipped to the canvas height.
                For _pixelX = _offsetX To _offsetX + Settings1.Default.AnimationWidth / 16 - 1

                    If _pixelY + _offsetY3 < _canvasBitmap.Height And _pixelY + _offsetY3 >= 0 Then
                        _rowIndex = _pixelY
                        _columnIndex = _pixelX
                        rowOffset = _rowIndex * stride
                        sourceColumnOffset = _columnIndex * 3
                        _rowIndex = _pixelY + _offsetY3
                        targetRowOffset = _rowIndex * stride
                        ' The target and source byte indexes are both checked against frameLength
                        ' before any write.
                        If targetRowOffset + sourceColumnOffset + 2 < frameLength Then
                            If rowOffset + sourceColumnOffset + 2 < frameLength Then
                                frameBytes(targetRowOffset + sourceColumnOffset + 2) = sourceBytes(rowOffset + sourceColumnOffset + 2)
                                frameBytes(targetRowOffset + sourceColumnOffset + 1) = sourceBytes(rowOffset + sourceColumnOffset + 1)
                                frameBytes(targetRowOffset + sourceColumnOffset + 0) = sourceBytes(rowOffset + sourceColumnOffset + 0)
                            End If
                        End If
                    End If
                Next
            Next

            If _offsetY3 >= 0 Then
                _offsetY3 = 0
                ' With width 640, strips start at 0, 40, and so on up to 600. 600 + 40 is not
                ' below 640, so the loop ends after sixteen strips.
                If _offsetX + Settings1.Default.AnimationWidth / 16 < _sourceImage.Width Then
                    _offsetY3 = -_sourceImage.Height
                    _offsetX = _offsetX + Settings1.Default.AnimationWidth / 16
                Else
                    Exit While
                End If
            Else
                ' Same fall step as the right-to-left builder.
                _offsetY3 = _offsetY3 + speed * (Settings1.Default.AnimationHeight / 11)
            End If

            Marshal.Copy(frameBytes, 0, framePtr, frameLength)
            _currentFrame.UnlockBits(frameData)
            _renderedFrames(_frameIndex) = _currentFrame
            _frameIndex = _frameIndex + 1
        End While


        _sourceImage = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
        _sourceImage = _sourceFrames(1)

        copySourceFormat = PixelFormat.Format24bppRgb
        copySourceRect = New Rectangle(0, 0, _sourceImage.Width, _sourceImage.Height)
        copySourceData = _sourceImage.LockBits(copySourceRect, ImageLockMode.ReadWrite, copySourceFormat)
        copySourcePtr = copySourceData.Scan0
        copySourceLength = _sourceImage.Width * _sourceImage.Height * 3 + (_sourceImage.Width Mod 4) * _sourceImage.Height
        copySourceBytes = New Byte(copySourceLength - 1) {}
        Marshal.Copy(copySourcePtr, copySourceBytes, 0, copySourceLength)
        Marshal.Copy(copySourceBytes, 0, copySourcePtr, copySourceLength)
        _sourceImage.UnlockBits(copySourceData)

        ' Still-frame phase, the same as in BuildScrollFrames, with ThresholdInput.Value * 20 + 1
        ' frames.
        For stepIndex As Decimal = 0 To ThresholdInput.Value * 20
            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            copyFormat = PixelFormat.Format24bppRgb
            copyRect = New Rectangle(0, 0, _currentFrame.Width, _currentFrame.Height)
            copyData = _currentFrame.LockBits(copyRect, ImageLockMode.ReadWrite, copyFormat)
            copyPtr = copyData.Scan0
            copyLength = _currentFrame.Width * _currentFrame.Height * 3 + (_currentFrame.Width Mod 4) * _currentFrame.Height
            copyBytes = New Byte(copyLength - 1) {}
            Marshal.Copy(copyPtr, copyBytes, 0, copyLength)
            rowStride = _currentFrame.Width Mod 4 + _currentFrame.Width * 3
            lastRow = _currentFrame.Height - 1

            For row = 0 To lastRow - 1
                rowStart = rowStride * row
                For column = 0 To rowStride - 6 Step 3
                    index = column + rowStart
                    copyBytes(index + 2) = copySourceBytes(index + 2)
                    copyBytes(index + 1) = copySourceBytes(index + 1)
                    copyBytes(index + 0) = copySourceBytes(index + 0)
                Next
            Next
            Marshal.Copy(copyBytes, 0, copyPtr, copyLength)
            _currentFrame.UnlockBits(copyData)
            _renderedFrames(_frameIndex) = _currentFrame
            _frameIndex = _frameIndex + 1
        Next

        ' Same convention as before: _frameCount is the last index written.
        _frameCount = _frameIndex - 1
        _frameIndex = 0


        EnableControls()

    End Sub
#End Region
    ''' <summary>
    ''' Redraws source frames 0 to _frameCount-1 row by row, each row shrunk horizontally by its own
    ''' factor and shifted right, using tables built at the start. It writes into _renderedFrames at
    ''' the same indexes and leaves _frameCount unchanged.
    ''' </summary>
    Public Sub BuildFadeFrames()
        ' Convert.ToInt16 rounds ThresholdInput*20 and throws OverflowException for results above
        ' 32767.
        _frameDelay = Convert.ToInt16(ThresholdInput.Value * 20)
        _isRunning = True
        _frameIndex = 0
        RenderFrame()
        AutoSaveTimer.Enabled = False
        _isBusy = False
        _decayRate = 0.015
        _amplitude = 0.2
        _offsetBase = 0
        _baseScale2 = 1.0

        Dim frameHeight As Single
        Dim frameImage As Bitmap = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
        frameHeight = frameImage.Height
        Dim wave As Single

        _baseScale = _baseScale2

        ' The loop runs from 0 to the height inclusive, so _offsetY and _scaleFactors need
        ' Height+1 entries. For height 480 and row 239, the scale is 240/480 = 0.5 and the offset
        ' is 0.5*5 + 239 = 241.5.
        For _columnIndex = 0 To frameImage.Height
            _offsetY(_columnIndex) = ((_columnIndex + 1) * 1 / frameImage.Height * 5) + _columnIndex
            wave = Math.Cos(Math.PI * (_columnIndex / (frameHeight / _baseScale / 2))) * 30 * _amplitude
            _scaleFactors(_columnIndex) = ((_columnIndex + 1) * 1 / frameImage.Height)
        Next

        Dim sourceData, stripData As BitmapData
        Dim canvas As Graphics
        Dim sourceLength, stripLength As Integer
        Dim sourcePtr, stripPtr As IntPtr
        Dim sourceFormat, stripFormat As PixelFormat
        Dim sourceRect, stripRect As Rectangle
        Dim sourceBytes(), stripBytes() As Byte
        Dim sourceStride, rowOffset, targetOffset, sourceOffset As Integer

        ' _frameCount must not exceed the number of entries in _sourceFrames or _renderedFrames.
        For _frameIndex = 0 To _frameCount - 1
            frameImage = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            ' The previous one-row strip bitmap is disposed before the field gets a new one.
            If _stripBitmap IsNot Nothing Then _stripBitmap.Dispose()
            _stripBitmap = New Bitmap(Settings1.Default.AnimationWidth, 1)

            frameImage = _sourceFrames(_frameIndex)

            _currentFrame = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            ' _cycleCounter goes up once per frame, from 0 to 900, then wraps back to 0.
            If _cycleCounter = 900 Then
                _cycleCounter = 0
            Else
                _cycleCounter = _cycleCounter + 1
            End If
            canvas = Graphics.FromImage(_currentFrame)

            sourceFormat = PixelFormat.Format24bppRgb
            sourceRect = New Rectangle(0, 0, frameImage.Width, frameImage.Height)
            sourceData = frameImage.LockBits(sourceRect, ImageLockMode.ReadWrite, sourceFormat)
            sourcePtr = sourceData.Scan0
            sourceLength = frameImage.Width * frameImage.Height * 3 + (frameImage.Width Mod 4) * frameImage.Height
            ReDim sourceBytes(sourceLength - 1)
            Marshal.Copy(sourcePtr, sourceBytes, 0, sourceLength)
            Marshal.Copy(sourceBytes, 0, sourcePtr, sourceLength)
            frameImage.UnlockBits(sourceData)

            stripFormat = PixelFormat.Format24bppRgb
            stripRect = New Rectangle(0, 0, _stripBitmap.Width, _stripBitmap.Height)
            stripLength = _stripBitmap.Width * _stripBitmap.Height * 3 + (_stripBitmap.Width Mod 4) * _stripBitmap.Height
            ReDim stripBytes(stripLength - 1)
            sourceStride = frameImage.Width * 3 + frameImage.Width Mod 4

            For _rowIndex = 0 To frameImage.Height - 1
                ' The strip is locked, filled and unlocked for every row, because GDI+ cannot draw
                ' a bitmap while its bits are locked.
                stripData = _stripBitmap.LockBits(stripRect, ImageLockMode.ReadWrite, stripFormat)
                stripPtr = stripData.Scan0
                Marshal.Copy(stripPtr, stripBytes, 0, stripLength)
                StatusLabel02.Text = stripLength
                ' Start of this row in the source byte copy, using the padded 24bpp stride.
                rowOffset = _rowIndex * sourceStride
                For _columnIndex = 0 To frameImage.Width - 1
                    sourceOffset = _columnIndex * 3
                    targetOffset = _columnIndex * 3
                    stripBytes(targetOffset + 2) = sourceBytes(rowOffset + sourceOffset + 2)
                    stripBytes(targetOffset + 1) = sourceBytes(rowOffset + sourceOffset + 1)
                    stripBytes(targetOffset + 0) = sourceBytes(rowOffset + sourceOffset + 0)
                Next
                Marshal.Copy(stripBytes, 0, stripPtr, stripLength)
                _stripBitmap.UnlockBits(stripData)
                canvas.ResetTransform()
                ' The scale also multiplies the draw position. With AnimationWidth 640 and height
                ' 480, row 239 lands at about x 120.75 and its 640-pixel strip is drawn 320 wide.
                canvas.ScaleTransform(_scaleFactors(_rowIndex + _offsetBase), 1)

                canvas.DrawImage(_stripBitmap, _offsetY(_rowIndex + _offsetBase), _rowIndex)
            Next
            canvas.Dispose()
            ' Stores the composed frame at the same index its source came from.
            _renderedFrames(_frameIndex) = _currentFrame
        Next
        _frameIndex = 0
        EnableControls()
        _isBusy = False

    End Sub

    ''' <summary>
    ''' A StopButton click runs SweepBottomToTop directly.
    ''' </summary>
    Private Sub OnStopRequested(sender As Object, e As EventArgs) Handles StopButton.Click
        SweepBottomToTop()
    End Sub

    ''' <summary>
    ''' A StartButton click passes command code 101 to HandleCommand.
    ''' </summary>
    Private Sub OnPrimaryAction(sender As Object, e As EventArgs) Handles StartButton.Click
        HandleCommand(101)
    End Sub

    End Class
