' Builds and plays a text animation. The text from SearchTextBox is drawn into a small bitmap with
' a translate, scale and rotate transform, then warped through a per-frame parallelogram into a
' frame array. The Load handler and ApplyLayout set up the fonts, style buttons, preview size and
' travel bounds. ApplySettings can supply these instead, if it is called before Load. RenderFrame
' then fills frames in a loop that only ProcessFramesForward ends. Dragging on the preview nudges
' the text's rest position and re-renders a preview frame, releasing arms RefreshTimer3 to
' regenerate the sequence once, and AutoSaveTimer cycles the rendered frames into the picture box.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Math
Imports Persia
Imports WindowsApplication1

Partial Public NotInheritable Class AnimationForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents StartButton2 As System.Windows.Forms.Button
    Friend WithEvents StopButton2 As System.Windows.Forms.Button
    Friend WithEvents PauseButton As System.Windows.Forms.Button
    Friend WithEvents LeftButton As System.Windows.Forms.Button
    Friend WithEvents RightButton As System.Windows.Forms.Button
    Friend WithEvents FontComboBox As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Loads a saved state: sx and dx are the right and left X bounds, sy and dy the upper and
    ''' lower Y bounds, d and v the rest position, s the font family name and t the FontStyle bits.
    ''' dw sets both _ignoreLimits and _isLoading. When dw is True, the Load handler keeps this font
    ''' and style, ApplyLayout leaves these bounds and the rest position alone, and the replay tick
    ''' skips recomputing and rendering. It only has that effect if called before the form's Load
    ''' event.
    ''' </summary>
    Public Sub ApplySettings(ByVal sx As Int16, ByVal dx As Int16, ByVal sy As Int16, _
           ByVal dy As Int16, ByVal d As Int16, ByVal v As Int16, ByVal fa As Byte, _
           ByVal s As String, ByVal t As Int16, ByVal ag As Int16, ByVal dw As Boolean)
        _imageRightEdge = sx : _bottomValue = dx : _lastPositionDownward = sy : _bottomLimit = dy : _baseX = d : _pixelX2 = d : _baseY = v : _pixelY2 = v
        _colorMode = fa : _ignoreLimits = dw : _fontStyle = CType(t, FontStyle)
        Dim df As New Font(s, 10, _fontStyle)
        LanguageComboBox.Text = s
        _currentPosition = 0
        _isLoading = dw
        BrowseButton.Enabled = False
    End Sub
    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
    End Sub
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CenterToScreen() : panel = Settings1.Default.panel
        ' LanguageComboBox is filled with each installed font family name; RenderFrame builds its
        ' drawing font from whatever text the box holds.
        LanguageComboBox.Items.Clear() : For _fontIndex = 0 To FontFamily.Families.Length - 1 : LanguageComboBox.Items.Add(FontFamily.Families(_fontIndex).Name) : LanguageComboBox.Items.IndexOf(_fontIndex) : Next
        ' On a fresh start the font comes from settings, the style is forced to bold, and
        ' SelectionComboBox gets a size step from the animation width: over 96 gives 2, over 192
        ' gives 3, over 256 gives 4, else 1. A width of 200 passes the first two tests and ends at
        ' 3.
        If _isLoading = False Then : LanguageComboBox.Text = Settings1.Default.fontef : _fontStyle = FontStyle.Bold : SelectionComboBox.Text = 1 : If Settings1.Default.AnimationWidth > 96 Then : SelectionComboBox.Text = 2 : End If : If Settings1.Default.AnimationWidth > 192 Then : SelectionComboBox.Text = 3 : End If : If Settings1.Default.AnimationWidth > 256 Then : SelectionComboBox.Text = 4 : End If : End If
        ' Each of these four buttons shows one FontStyle bit, in the order bold, italic,
        ' underline, strikeout: CornflowerBlue when the bit is set, Azure when it is clear.
        If (_fontStyle And FontStyle.Bold) Then ZoomOutButton.BackColor = Color.CornflowerBlue Else ZoomOutButton.BackColor = Color.Azure
        If (_fontStyle And FontStyle.Italic) Then ZoomInButton.BackColor = Color.CornflowerBlue Else ZoomInButton.BackColor = Color.Azure
        If (_fontStyle And FontStyle.Underline) Then PrintButton.BackColor = Color.CornflowerBlue Else PrintButton.BackColor = Color.Azure
        If (_fontStyle And FontStyle.Strikeout) Then PreviousButton.BackColor = Color.CornflowerBlue Else PreviousButton.BackColor = Color.Azure
        BuildPalette() : ApplyLayout()
        RefreshTimer.Enabled = True
    End Sub
    ''' <summary>
    ''' Sizes the preview to the animation size times an integer zoom and centres it. Unless
    ''' loading, it also picks default scale spinners, computes the travel bounds from the measured
    ''' text and puts the rest position at the frame centre.
    ''' </summary>
    Public Sub ApplyLayout()
        If Settings1.Default.colort = 0 Then OptionCheckBox.Visible = True : OptionCheckBox.Checked = Settings1.Default.UseSrgb Else OptionCheckBox.Visible = False
        If SelectionComboBox.Text = 0 Then SelectionComboBox.Text = 1
        ' wh and bh are the on-screen zoom; both start at 2, and only colour mode 0 or 2 combined
        ' with a large enough width changes them.
        Dim wh As Int16 = 2
        Dim bh As Int16 = 2
        If Settings1.Default.colort = 0 Then If Settings1.Default.AnimationWidth > 256 Then wh = 2 : bh = 2
        If Settings1.Default.colort = 0 Then If Settings1.Default.AnimationWidth > 512 Then wh = 1 : bh = 1
        If Settings1.Default.colort = 2 Then
            If Settings1.Default.majaz = True Then
                If Settings1.Default.AnimationWidth > 256 Then wh = 2 : bh = 2
                If Settings1.Default.AnimationWidth > 512 Then wh = 1 : bh = 1
            End If
            If Settings1.Default.majaz = False Then
                ' Without majaz, mode 2 zooms small frames more: a width of 200 gives 4, 300
                ' passes both tests and ends at 2, and 128 or less keeps the default 2.
                If Settings1.Default.AnimationWidth > 128 Then wh = 4 : bh = 4
                If Settings1.Default.AnimationWidth > 256 Then wh = 2 : bh = 2
            End If
        End If
        _isCenteredY = True
        _hasStarted = True
        _frameTop = 131 - Settings1.Default.AnimationHeight / bh
        PreviewPicture.Height = Settings1.Default.AnimationHeight * bh
        ' Centres the picture on (518, 141): a 200x64 frame at zoom 4 becomes 800x256 and is
        ' placed at (118, 13).
        _pointY = 141 - Settings1.Default.AnimationHeight / 2 * bh
        PreviewPicture.Location = New Point(_pointX, _pointY)
        _frameLeft = 730 - Settings1.Default.AnimationWidth / wh
        PreviewPicture.Width = Settings1.Default.AnimationWidth * wh
        _pointX = 518 - Settings1.Default.AnimationWidth / 2 * wh
        PreviewPicture.Location = New Point(_pointX, _pointY)
        If _isLoading = False Then
            Dim mort As Int16
            ' The default scale comes from the smaller side, but a width no larger than the height
            ' is halved first. A 128x32 frame gives mort 32 and both spinners about 22.9.
            If Settings1.Default.AnimationWidth > Settings1.Default.AnimationHeight Then mort = Settings1.Default.AnimationHeight Else mort = Settings1.Default.AnimationWidth \ 2
            ValueSpinner02.Value = mort / 1.4 : ValueSpinner01.Value = mort / 1.4
            Dim text As String = SearchTextBox.Text
            Dim textFont As Font = _textFont
            Dim textSize As Size = TextRenderer.MeasureText(text, textFont)
            If _ignoreLimits = False Then
                ' The X bounds grow with the measured text width and the X scale. Text 60 wide
                ' with ValueSpinner02 at 20 gives a left bound of -52 and a right bound 40 past
                ' the bitmap width. _sourceBitmap must already exist here.
                _bottomValue = -(textSize.Width / 3 * ValueSpinner02.Value / 10 * 1.3) : _imageRightEdge = _sourceBitmap.Width + textSize.Width / 3 * (ValueSpinner02.Value / 10)
                ' The lower Y bound scales the text height by the animation height; the upper one
                ' uses ValueSpinner01. Height 15 with spinner 10 gives -(1.5 × AnimationHeight)
                ' and 15 × 2 + 10 = 40.
                _bottomLimit = -(textSize.Height / 10 * Settings1.Default.AnimationHeight) : _lastPositionDownward = textSize.Height * (ValueSpinner01.Value / 5) + ValueSpinner01.Value
                Dim ssg As Int16 = Settings1.Default.AnimationHeight : Dim ssg1 As Int16 = Settings1.Default.AnimationWidth
                _isRunning = True
                _frameIndex = 0
                _textWidth = textSize.Width : _textHeight = textSize.Height
            End If
            ' The text size is stored in both branches because RenderFrame's shift and rotation
            ' pivot are computed from it.
            _textWidth = textSize.Width : _textHeight = textSize.Height
            Dim maxw As Single = _textWidth / 2.8 * (_baseSpeed / 10) : Dim maxs As Single = _textHeight / 2.6 * (_scaleY / 10)
            ' For a 128x32 frame the rest position is _baseX 63 and _baseY -15, which RenderFrame
            ' negates and draws at (63 - shiftX, 15 - shiftY).
            _offsetX2 = Settings1.Default.AnimationWidth / 2 - 1 : _baseX = _offsetX2 : _endPosition = -(Settings1.Default.AnimationHeight / 2) + 1 : _baseY = _endPosition
        End If
        PreviewPicture.Visible = True
    End Sub
    Private Sub OnShown(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviewPicture.Click
    End Sub
    ''' <summary>
    ''' Starts a drag from the current rest position and clears _statusText, so the re-render during
    ''' the drag uses the plain mode. Mouse coordinates are halved, so a move only counts once it
    ''' crosses a 2-pixel step.
    ''' </summary>
    Private Sub OnPictureMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PreviewPicture.MouseDown
        _offsetX2 = _baseX : _endPosition = _baseY : _pixelX2 = _baseX : _pixelY2 = _baseY : _dragging = True : _mouseDown = True : _statusText = "" : _mouseStartX = e.X \ 2 : _mouseStartY = e.Y \ 2 : _lastMouseX = _mouseStartX : _lastMouseY = _mouseStartY
    End Sub
    Private Sub OnPictureMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PreviewPicture.MouseMove
        If _dragging = True Then
            AutoSaveTimer.Interval = 1
            ' Each move event nudges the rest position by exactly one unit per axis, whatever the
            ' distance moved. Y is inverted: dragging up raises _baseY, which RenderFrame draws
            ' higher because it negates _endPosition.
            If e.X \ 2 - _lastMouseX > 0 Then : _pixelX2 = _pixelX2 + 1 : _lastMouseX = e.X \ 2 : _offsetX2 = _pixelX2 : _baseX = _pixelX2 : End If
            If e.X \ 2 - _lastMouseX < 0 Then : _pixelX2 = _pixelX2 - 1 : _lastMouseX = e.X \ 2 : _offsetX2 = _pixelX2 : _baseX = _pixelX2 : End If
            If e.Y \ 2 - _lastMouseY < 0 Then : _pixelY2 = _pixelY2 + 1 : _lastMouseY = e.Y \ 2 : _endPosition = _pixelY2 : _baseY = _pixelY2 : End If
            If e.Y \ 2 - _lastMouseY > 0 Then : _pixelY2 = _pixelY2 - 1 : _lastMouseY = e.Y \ 2 : _endPosition = _pixelY2 : _baseY = _pixelY2 : End If
        End If
        If _dragging = True Then
            Dim text As String = SearchTextBox.Text
            Dim textFont As Font = _textFont
            Dim textSize As Size = TextRenderer.MeasureText(text, textFont)

            AutoSaveTimer.Enabled = False
            ' Same bound formulas as ApplyLayout; the replay tick differs in taking Abs of the
            ' spinner values.
            _bottomValue = -(textSize.Width / 3 * ValueSpinner02.Value / 10 * 1.3) : _imageRightEdge = _sourceBitmap.Width + textSize.Width / 3 * (ValueSpinner02.Value / 10)
            _bottomLimit = -(textSize.Height / 10 * Settings1.Default.AnimationHeight) : _lastPositionDownward = textSize.Height * (ValueSpinner01.Value / 5) + ValueSpinner01.Value
            Dim ssg As Int16 = Settings1.Default.AnimationHeight : Dim ssg1 As Int16 = Settings1.Default.AnimationWidth
            ' A _frameDelay of 1 in plain mode lets RenderFrame draw frame 1 and at most frame 2
            ' before stopping. Frame 1 is then copied into the playback array and shown, so the
            ' picture follows the drag.
            _textCenterX = textSize.Width / 2 : _textCenterY = textSize.Height : _frameDelay = 1 : _isRunning = True : _frameIndex = 1
            RenderFrame() : _renderedFrames(1) = _sourceFrames(1) : PreviewPicture.Image = _sourceFrames(1)
        Else
            AutoSaveTimer.Interval = 30
        End If
    End Sub
    Private Sub OnPictureMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PreviewPicture.MouseUp
        ' On release, the hold is set to ThresholdInput × 20 loop passes and RefreshTimer3 is
        ' armed, so its next tick regenerates the sequence.
        _dragging = False : _mouseDown = False : _frameDelay = ThresholdInput.Value * 20 : RefreshTimer3.Enabled = True : HandleCommand(0)
    End Sub
    Public Sub Reset()
    End Sub
    ''' <summary>
    ''' Runs as a one-shot on RefreshTimer3: it recomputes the bounds from the absolute spinner
    ''' values, renders from frame 0, then disables the timer. When _ignoreLimits is set, the bounds
    ''' from ApplySettings are kept and only the stored text size is refreshed.
    ''' </summary>
    Private Sub OnPlayClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefreshTimer3.Tick
        AutoSaveTimer.Enabled = False
        Dim text As String = SearchTextBox.Text
        Dim textFont As Font = _textFont
        Dim textSize As Size = TextRenderer.MeasureText(text, textFont)
        If _ignoreLimits = False Then
            AutoSaveTimer.Enabled = False
            _bottomValue = -(textSize.Width / 3 * Abs(ValueSpinner02.Value) / 10 * 1.3) : _imageRightEdge = _sourceBitmap.Width + textSize.Width / 3 * (Abs(ValueSpinner02.Value) / 10)
            _bottomLimit = -(textSize.Height / 10 * Settings1.Default.AnimationHeight) : _lastPositionDownward = textSize.Height * (Abs(ValueSpinner01.Value) / 5) + Abs(ValueSpinner01.Value)
            Dim ssg As Int16 = Settings1.Default.AnimationHeight : Dim ssg1 As Int16 = Settings1.Default.AnimationWidth
            _isRunning = True : _frameIndex = 0
            _textWidth = textSize.Width : _textHeight = textSize.Height
            RenderFrame()
        End If
        _textWidth = textSize.Width : _textHeight = textSize.Height
        HandleCommand(0)
        RefreshTimer3.Enabled = False
    End Sub
    ''' <summary>
    ''' Fills _sourceFrames from _frameIndex onward, one frame per loop pass, moving or scaling the
    ''' text according to _statusText. Only ProcessFramesForward clears _isRunning, so each array
    ''' indexed by _frameIndex must hold every index reached. Spinner values are scale factors in
    ''' tenths, so 10 means 100%.
    ''' </summary>
    Public Function RenderFrame() As Object
        _scaleY = ValueSpinner01.Value : _baseSpeed = ValueSpinner02.Value
        AutoSaveTimer.Enabled = False
        Do While _isRunning
            ' Plain mode with _frameDelay D and no bound reached draws frames 0 to D and sets
            ' _frameCount to D + 1; ThresholdInput 2 gives D = 40 and 41 frames. With a fixed
            ' speed, the forward and backward steps below cancel while the offsets stay inside
            ' their bounds.
            If _statusText = "" Then If _frameDelay = 0 Then ProcessFramesForward() Else _frameDelay -= 1
            If _statusText = "" Then
                If _offsetX2 < _imageRightEdge Then
                    _offsetX2 += speed : _hasStarted = True : _pixelX2 = _offsetX2
                Else
                    ProcessFramesForward() : _offsetX2 = _bottomValue
                End If
            End If
            If _statusText = "" Then
                If _offsetX2 > _bottomValue Then
                    _offsetX2 -= speed : _hasStarted = True : _pixelX2 = _offsetX2
                Else
                    _offsetX2 = _imageRightEdge : ProcessFramesForward()
                End If
            End If
            If _statusText = "" Then
                If _endPosition > _bottomLimit Then
                    _endPosition -= speed : _isCenteredY = True : _pixelY2 = _endPosition
                Else
                    _endPosition = _lastPositionDownward : ProcessFramesForward()
                End If
            End If
            If _statusText = "" Then
                If _endPosition < _lastPositionDownward Then
                    _endPosition += speed : _isCenteredY = True : _pixelY2 = _endPosition
                Else
                    _endPosition = _bottomLimit : ProcessFramesForward()
                End If
            End If

            ' Eases the text back to its rest position, clamping each step so it lands exactly:
            ' offset 10, rest 12 and speed 3 give 12, not 13. Moving resets the hold. Once at
            ' rest, each of the four branches finding its axis there takes one off the hold, so a
            ' settled frame counts down by up to 4. Reaching zero ends the run and moves the
            ' offset to a bound.
            If _statusText = "M3" Then
                If _offsetX2 < _baseX Then
                    If _offsetX2 + speed < _baseX Then
                        _offsetX2 += speed
                    Else
                        _offsetX2 = _baseX
                    End If
                    _hasStarted = True
                    _pixelX2 = _offsetX2 : _frameDelay = ThresholdInput.Value * 20
                Else
                    If _frameDelay = 0 Then ProcessFramesForward() : _offsetX2 = _bottomValue Else _frameDelay -= 1
                End If
            End If
            If _statusText = "M3" Then
                If _offsetX2 > _baseX Then
                    If _offsetX2 - speed > _baseX Then
                        _offsetX2 -= speed
                    Else
                        _offsetX2 = _baseX
                    End If
                    _hasStarted = True
                    _pixelX2 = _offsetX2 : _frameDelay = ThresholdInput.Value * 20
                Else
                    If _frameDelay = 0 Then _offsetX2 = _imageRightEdge : ProcessFramesForward() Else _frameDelay -= 1
                End If
            End If
            If _statusText = "M3" Then
                If _endPosition > _baseY Then
                    If _endPosition - speed > _baseY Then
                        _endPosition -= speed
                    Else
                        _endPosition = _baseY
                    End If
                    _isCenteredY = True : _pixelY2 = _endPosition
                    _frameDelay = ThresholdInput.Value * 20
                Else
                    If _frameDelay = 0 Then _endPosition = _lastPositionDownward : ProcessFramesForward() Else _frameDelay -= 1
                End If
            End If
            If _statusText = "M3" Then
                If _endPosition < _baseY Then
                    If _endPosition + speed < _baseY Then
                        _endPosition += speed
                    Else
                        _endPosition = _baseY
                    End If
                    _isCenteredY = True : _pixelY2 = _endPosition
                    _frameDelay = ThresholdInput.Value * 20
                Else
                    If _frameDelay = 0 Then _endPosition = _bottomLimit : ProcessFramesForward() Else _frameDelay -= 1
                End If
            End If
            ' Waits out _frameDelay, which each branch decrements, then moves; with a fixed speed,
            ' the paired steps cancel inside the bounds. Reaching any bound resets the hold, ends
            ' the run and returns that axis to its rest value.
            If _statusText = "M2" Then
                If _offsetX2 < _imageRightEdge Then
                    If _frameDelay = 0 Then
                        _offsetX2 += speed
                        _hasStarted = True
                        _pixelX2 = _offsetX2
                    Else
                        _frameDelay -= 1
                    End If
                Else
                    _frameDelay = ThresholdInput.Value * 20
                    ProcessFramesForward() : _offsetX2 = _baseX
                End If
            End If
            If _statusText = "M2" Then
                If _offsetX2 > _bottomValue Then
                    If _frameDelay = 0 Then
                        _offsetX2 -= speed
                        _hasStarted = True
                        _pixelX2 = _offsetX2
                    Else
                        _frameDelay -= 1
                    End If
                Else
                    _frameDelay = ThresholdInput.Value * 20
                    _offsetX2 = _baseX : ProcessFramesForward()
                End If
            End If
            If _statusText = "M2" Then
                If _endPosition > _bottomLimit Then
                    If _frameDelay = 0 Then
                        _endPosition -= speed
                        _isCenteredY = True
                        _pixelY2 = _endPosition
                    Else
                        _frameDelay -= 1
                    End If
                Else
                    _frameDelay = ThresholdInput.Value * 20
                    _endPosition = _baseY : ProcessFramesForward()
                End If
            End If
            If _statusText = "M2" Then
                If _endPosition < _lastPositionDownward Then
                    If _frameDelay = 0 Then
                        _endPosition += speed
                        _isCenteredY = True
                        _pixelY2 = _endPosition
                    Else
                        _frameDelay -= 1
                    End If
                Else
                    _frameDelay = ThresholdInput.Value * 20
                    _endPosition = _baseY : ProcessFramesForward()
                End If
            End If
            ' Takes per-frame scales from tables: _rowHeights drives the X scale for the first
            ' _amplitude frames and _rowScales the Y scale for the first _decayRate frames. A
            ' table value of 0 becomes 1, so the scale is never zero. The run ends once
            ' _frameIndex reaches both counts; 12 and 8 give frames 0 to 12.
            If _statusText = "X" Then
                If _frameIndex < _amplitude Then _baseSpeed = _rowHeights(_frameIndex) : If _baseSpeed = 0 Then _baseSpeed = 1
                If _frameIndex < _decayRate Then _scaleY = _rowScales(_frameIndex) : If _scaleY = 0 Then _scaleY = 1
                If _frameIndex < _decayRate Or _frameIndex < _amplitude Then Else ProcessFramesForward()
            End If
            If _statusText = "X2" Then
                ' Takes the Y position from _rowHeights for the first _amplitude frames, then sets
                ' it to the upper bound and ends the run. In this mode the Y scale comes from
                ' _rowScales on every frame.
                If _frameIndex < _amplitude Then _endPosition = _rowHeights(_frameIndex) Else _endPosition = _lastPositionDownward : ProcessFramesForward()
                _scaleY = _rowScales(_frameIndex) : If _scaleY = 0 Then _scaleY = 1
            End If
            ' XN scrolls right and XP scrolls left, one speed step per frame. Reaching the far
            ' bound ends the run and wraps to the opposite bound, while both scales follow the
            ' tables every frame.
            If _statusText = "XN" Then
                If _offsetX2 < _imageRightEdge Then
                    _offsetX2 += speed : _hasStarted = True : _pixelX2 = _offsetX2
                Else
                    ProcessFramesForward() : _offsetX2 = _bottomValue
                End If
                _baseSpeed = _rowHeights(_frameIndex) : If _baseSpeed = 0 Then _baseSpeed = 1
                _scaleY = _rowScales(_frameIndex) : If _scaleY = 0 Then _scaleY = 1
            End If
            If _statusText = "XP" Then
                If _offsetX2 > _bottomValue Then
                    _offsetX2 -= speed : _hasStarted = True : _pixelX2 = _offsetX2
                Else
                    _offsetX2 = _imageRightEdge : ProcessFramesForward()
                End If
                _baseSpeed = _rowHeights(_frameIndex) : If _baseSpeed = 0 Then _baseSpeed = 1
                _scaleY = _rowScales(_frameIndex) : If _scaleY = 0 Then _scaleY = 1
            End If

            ' Each pass draws into a new text bitmap at the animation size. Scale and RotateAt
            ' prepend to the matrix, so points are rotated first, then scaled, then translated.
            _sourceBitmap = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
            Dim textGraphics As Graphics = Graphics.FromImage(_sourceBitmap)
            Dim transform As New Matrix()
            Dim shiftX As Single = _textWidth / 2.8 * (_baseSpeed / 10)
            Dim shiftY As Single = _textHeight / 2.6 * (_scaleY / 10)
            transform.Translate(_offsetX2 - shiftX, -_endPosition + -shiftY, MatrixOrder.Append)
            transform.Scale(_baseSpeed / 10, _scaleY / 10)
            ' The pivot X depends only on the bitmap width and the text size. Width 128 with text
            ' 60x15 gives 128 + 176 + 57.2 - 301 = 60.2, then about 3.25 after dividing by 18.5.
            ' The angle, in degrees, comes from _indexValues for this frame.
            _textCenterX = _sourceBitmap.Width + _textWidth / 3 * 8.8 - -(_textHeight / 3 * 88 / 10 * 1.3)
            _textCenterX -= 301
            _textCenterX = _textCenterX / 18.5
            _textCenterY = shiftY
            transform.RotateAt(_indexValues(_frameIndex), New PointF(_textCenterX, 6.5F))
            textGraphics.Transform = transform
            Dim displayText As String
            If EnableCheckBox.Checked Then displayText = Number.ConvertToPersian(SearchTextBox.Text) Else displayText = SearchTextBox.Text
            Dim textBrush As New SolidBrush(ColorPicker.Color)
            textGraphics.Clear(_backColor)
            Try
                ' Draws in a 10-pixel font of the family named in LanguageComboBox. Any error here
                ' is swallowed, which leaves this frame as plain background.
                textGraphics.DrawString(displayText, New Font(LanguageComboBox.Text, 10, _fontStyle, GraphicsUnit.Pixel), textBrush, 0, 0)
            Catch ex As Exception
            End Try
            _canvasBitmap = New Bitmap(Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight, PixelFormat.Format24bppRgb)
            Dim frameGraphics As Graphics = Graphics.FromImage(_canvasBitmap)
            frameGraphics.SmoothingMode = SmoothingMode.HighQuality
            Dim origin As New Point(0, 0)
            ' Copies the text bitmap into the frame through a parallelogram given by its
            ' upper-left, upper-right and lower-left corners. Per frame, _derivatives shifts X and
            ' _offsetY2 shifts Y, while WidthInput and OffsetInput add a skew. With all of them 0
            ' the corners are (0,0), (W,0) and (0,H), a plain copy.
            Dim topLeft As New Point(_derivatives(_frameIndex), _offsetY2(_frameIndex))
            Dim topRight As New Point(Settings1.Default.AnimationWidth + _derivatives(_frameIndex), WidthInput.Value - _offsetY2(_frameIndex))
            Dim bottomLeft As New Point(OffsetInput.Value - _derivatives(_frameIndex), Settings1.Default.AnimationHeight + _offsetY2(_frameIndex))
            Dim points As Point() = {topLeft, topRight, bottomLeft}
            Dim sourceRect As New Rectangle(0, 0, Settings1.Default.AnimationWidth, Settings1.Default.AnimationHeight)
            Dim unit As GraphicsUnit = GraphicsUnit.Pixel
            frameGraphics.DrawImage(_sourceBitmap, points, sourceRect, unit)
            _sourceFrames(_frameIndex) = _canvasBitmap
            _frameIndex += 1
        Loop
        ' Steps back once so _frameIndex names the last frame drawn, because the loop increments
        ' once more after the pass that stops it.
        _frameIndex -= 1
    End Function
    ''' <summary>
    ''' Stops the RenderFrame loop only after the current pass. The frame in progress is still
    ''' drawn, so it is counted: index 5 gives 6 frames.
    ''' </summary>
    Private Sub ProcessFramesForward()
        _isRunning = False
        _frameCount = _frameIndex + 1
    End Sub
    ''' <summary>
    ''' Cycles _renderedFrames from 0 to _frameCount - 1 and wraps, so a count of 3 shows 0, 1, 2,
    ''' 0. The pace is the AutoSaveTimer interval: 1 ms while dragging, 30 ms otherwise.
    ''' </summary>
    Private Sub ShowNextFrame(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoSaveTimer.Tick
        If _frameIndex < _frameCount - 1 Then _frameIndex += 1 Else _frameIndex = 0
        PreviewPicture.Image = _renderedFrames(_frameIndex)
    End Sub
End Class
