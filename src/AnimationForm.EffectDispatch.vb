' Builds per-row displacement tables and frame sequences for text animation effects, and routes
' numbered effect commands to their builders. HandleCommand measures the search box text and turns
' that size and the two value spinners into off-screen start and end extents. It then clears the
' shared row tables and, for most codes, disables the controls, sets _statusText, runs
' ApplyModeLayout and calls one builder. ApplyModeLayout reads _statusText to pick start and end
' coordinates from those extents, so it must follow the extent calculation. PrepareFrames, the
' right-button handler, fills the same tables from the spinners, renders, and copies the source
' frames into the rendered set.
Option Explicit On
Partial Public NotInheritable Class AnimationForm
    Inherits Form

    ''' <summary>
    ''' Runs on a right-button click. The auto-save timer is stopped and the controls are disabled
    ''' first, so no save or second command runs mid-build; both come back through EnableControls at
    ''' the end.
    ''' </summary>
    Private Sub PrepareFrames(sender As Object, e As EventArgs) Handles RightButton.Click
        AutoSaveTimer.Enabled = False
        DisableControls()
        Dim index As Short = 1, ratio, position, speedRatio As Single
        ratio = ValueSpinner02.Value / 160
        _columnIndex = 1
        Do
            position = _columnIndex
            If ValueSpinner02.Value * 2 < position Then Exit Do
            _columnIndex = _columnIndex + 1
        Loop Until _columnIndex > 3000
        _offsetBase = _columnIndex
        ratio = ValueSpinner02.Value / 180
        _columnIndex = 1
        Do
            If ValueSpinner02.Value * 1 < _columnIndex Then Exit Do
            _columnIndex = _columnIndex + 1
        Loop Until _columnIndex > 3000
        _columnPosition = _columnIndex
        speedRatio = ValueSpinner01.Value / ValueSpinner02.Value
        _columnPosition = 0
        index = 0
        _columnPosition = 0
        ' The outer loop runs four passes (_columnPosition 0 to 3), each writing 181 entries (90
        ' then 91), so index reaches 724. Every entry starts at the ValueSpinner02 height and the
        ' ValueSpinner01 scale.
        Do
            _columnIndex = 1
            Do
                _rowHeights(index) = ValueSpinner02.Value : _rowScales(index) = ValueSpinner01.Value
                ' For columns 81 to 90 the height ramps up in half steps: with a spinner value of
                ' 10, column 81 gives 15 and column 90 gives 60, six times the base.
                If _columnIndex > 80 Then _rowHeights(index) = ValueSpinner02.Value * (1 + (_columnIndex - 80) / 2)
                _indexValues(index) = index
                index = index + 1
                _columnIndex = _columnIndex + 1
            Loop Until _columnIndex > 90
            ' The second run starts at 90 again, so column 90 is written twice in a row, once at
            ' the peak of each ramp.
            _columnIndex = 90
            Do
                _rowHeights(index) = ValueSpinner02.Value : _rowScales(index) = ValueSpinner01.Value
                ' Columns 90 to 99 mirror the climb: column 90 gives 6 times the base and 99 gives
                ' 1.5 times, while columns 100 to 180 keep the plain base height.
                If _columnIndex < 100 Then _rowHeights(index) = ValueSpinner02.Value * (6 - (_columnIndex - 90) / 2)
                _indexValues(index) = index
                index = index + 1
                _columnIndex = _columnIndex + 1
            Loop Until _columnIndex > 180
            _columnPosition = _columnPosition + 1
        Loop Until _columnPosition > 3
        ratio = ValueSpinner02.Value / 160
        _columnIndex = 1
        ' Finds the first column greater than ValueSpinner02, which becomes _offsetBase: with a
        ' value of 10 the loop exits at 11. A value of 0 or less exits at 1, and a value of 3000
        ' or more stops at the cap of 3001.
        Do
            position = _columnIndex
            If ValueSpinner02.Value * 1 < position Then Exit Do
            _columnIndex = _columnIndex + 1
        Loop Until _columnIndex > 3000
        _offsetBase = _columnIndex
        ratio = ValueSpinner02.Value / 180
        _columnIndex = 1
        Do
            If ValueSpinner01.Value * 1 < _columnIndex Then Exit Do
            _columnIndex = _columnIndex + 1
        Loop Until _columnIndex > 3000
        _columnPosition = _columnIndex
        speedRatio = ValueSpinner01.Value / ValueSpinner02.Value
        ' Indexing restarts at 0, so this second table overwrites the heights and scales written
        ' above from the start, while _indexValues keeps the earlier values.
        index = 0
        ' Heights sweep from 1 up to _offsetBase and back in steps of 4, then do the same with
        ' negated heights, making one positive and one negative swing per pass. With _offsetBase
        ' 11 a pass writes 1, 5, 9, 11, 7, 3, -1, -5, -9, -11, -7, -3.
        Dim stepSize As Single = 4, counter As Single, offset As Single = -50, pass As Integer
        _columnPosition = 0
        counter = 0 : offset = -50
        pass = 0
        ' Five passes (pass 0 to 4) run, so with _offsetBase 11 this writes 60 entries.
        Do
            For _columnIndex = 1 To _offsetBase Step stepSize
                _rowHeights(index) = _columnIndex : _rowScales(index) = ValueSpinner01.Value
                _derivatives(index) = offset : _offsetY2(index) = -offset : index = index + 1
                ' offset climbs by 1 after every third entry and is never reset between passes:
                ' entries 0 to 2 get -50, entries 3 to 5 get -49, and so on, with _offsetY2
                ' holding the negation each time.
                If counter = 2 Then offset = offset + 1 : counter = 0 Else counter = counter + 1
            Next
            For _columnIndex = _offsetBase To 1 Step -stepSize
                _rowHeights(index) = _columnIndex : _rowScales(index) = ValueSpinner01.Value
                _derivatives(index) = offset : _offsetY2(index) = -offset : index = index + 1
                If counter = 2 Then offset = offset + 1 : counter = 0 Else counter = counter + 1
            Next
            For _columnIndex = 1 To _offsetBase Step stepSize
                _rowHeights(index) = -_columnIndex : _rowScales(index) = ValueSpinner01.Value
                _derivatives(index) = offset : _offsetY2(index) = -offset : index = index + 1
                If counter = 2 Then offset = offset + 1 : counter = 0 Else counter = counter + 1
            Next
            For _columnIndex = _offsetBase To 1 Step -stepSize
                _rowHeights(index) = -_columnIndex : _rowScales(index) = ValueSpinner01.Value
                _derivatives(index) = offset : _offsetY2(index) = -offset : index = index + 1
                If counter = 2 Then offset = offset + 1 : counter = 0 Else counter = counter + 1
            Next
            pass = pass + 1
        Loop Until pass > 4
        For _columnIndex = 1 To 50
        Next
        ' _amplitude and _decayRate both take the entry count of the second table, 60 in the
        ' example above.
        _amplitude = index : _decayRate = index
        _frameCount = _frameCount : _frameIndex = 0 : _statusText = Localizer.GetString("")
        ' RenderFrame runs before the copy below. The copy covers frames 0 to _frameCount - 1, so
        ' with _frameCount 0 or less its body never runs.
        RenderFrame()
        For _frameIndex = 0 To _frameCount - 1
            _renderedFrames(_frameIndex) = _sourceFrames(_frameIndex)
        Next
        ' Restores both the section group and the auto-save timer that were stopped at the start.
        EnableControls()
    End Sub
    ''' <summary>
    ''' Sets the animation's target point from _statusText. The extent fields it reads
    ''' (_bottomValue, _imageRightEdge, _bottomLimit, _lastPositionDownward) are filled by
    ''' HandleCommand, so a call from anywhere else uses whatever values that method last computed.
    ''' </summary>
    Public Sub ApplyModeLayout()
        ' The checks are separate Ifs rather than ElseIf, so each one is tested and, if more than
        ' one matches, the later branch's assignments win. Each branch pairs an end coordinate
        ' with _pixelX2 or _pixelY2 and may call sweep methods first.
        If _statusText = Localizer.GetString("") Then _offsetX2 = _baseX : _endPosition = _lastPositionDownward : _isCenteredY = True : _pixelY2 = _endPosition
        If _statusText = Localizer.GetString("") Then SweepBottomToTop() : SweepTopToBottom() : SweepLeftToRight() : _scaleY = 1 : _baseSpeed = 1 : _isMirrored = True : _isMirroredVertical = True : _frameDelay = ThresholdInput.Value * 20
        If _statusText = Localizer.GetString("") Then SweepBottomToTop() : SweepTopToBottom() : SweepLeftToRight() : _offsetX2 = _baseX : _endPosition = _baseY : _pixelX2 = _baseX : _pixelY2 = _baseY
        ' These branches start beyond one horizontal edge: _bottomValue lies left of zero and
        ' _imageRightEdge lies right of the bitmap width, while the vertical end stays at _baseY.
        If _statusText = Localizer.GetString("") Then SweepLeftToRight() : _endPosition = _baseY : _offsetX2 = _bottomValue : _hasStarted = True : _pixelX2 = _offsetX2
        If _statusText = Localizer.GetString("") Then SweepLeftToRight() : _endPosition = _baseY : _offsetX2 = _imageRightEdge : _hasStarted = True : _pixelX2 = _offsetX2
        ' The vertical branches use _lastPositionDownward below the base or the negative
        ' _bottomLimit above zero, keeping x at _baseX.
        If _statusText = Localizer.GetString("") Then SweepBottomToTop() : SweepTopToBottom() : _offsetX2 = _baseX : _endPosition = _lastPositionDownward : _isCenteredY = True : _pixelY2 = _endPosition
        If _statusText = Localizer.GetString("") Then SweepTopToBottom() : SweepBottomToTop() : _offsetX2 = _baseX : _endPosition = _bottomLimit : _isCenteredY = True : _pixelY2 = _endPosition
        If _statusText = Localizer.GetString("") Then SweepLeftToRight() : _offsetX2 = _bottomValue : _endPosition = _baseY : _pixelX2 = _offsetX2
        If _statusText = Localizer.GetString("") Then SweepLeftToRight() : _offsetX2 = _imageRightEdge : _endPosition = _baseY : _pixelX2 = _offsetX2
        If _statusText = Localizer.GetString("") Then SweepBottomToTop() : SweepTopToBottom() : _endPosition = _lastPositionDownward : _offsetX2 = _baseX : _pixelY2 = _endPosition
        If _statusText = Localizer.GetString("") Then SweepTopToBottom() : SweepBottomToTop() : _endPosition = _bottomLimit : _offsetX2 = _baseX : _pixelY2 = _endPosition
        If _statusText = Localizer.GetString("") Then SweepTopToBottom() : SweepBottomToTop() : _offsetX2 = _baseX : _endPosition = _baseY : _pixelY2 = _endPosition : _pixelX2 = _offsetX2
        If _statusText = Localizer.GetString("") Then SweepTopToBottom() : SweepBottomToTop() : _offsetX2 = _baseX : _endPosition = _baseY : _pixelY2 = _endPosition : _pixelX2 = _offsetX2
        If _statusText = Localizer.GetString("") Then SweepTopToBottom() : SweepBottomToTop() : _endPosition = _baseY : _offsetX2 = _baseX : _pixelY2 = _endPosition : _pixelX2 = _offsetX2
        If _statusText = Localizer.GetString("") Then SweepTopToBottom() : SweepBottomToTop() : _endPosition = _baseY : _offsetX2 = _baseX : _pixelY2 = _endPosition : _pixelX2 = _offsetX2
        ' Applied after the branches, so this delay replaces any branch's own; a threshold of 5
        ' gives 100. Playback is then marked running and restarts from frame 0.
        _frameDelay = ThresholdInput.Value * 20
        _isRunning = True
        _frameIndex = 0
    End Sub
    ''' <summary>
    ''' Entry point for the numbered effects: it recomputes the text-derived extents and clears
    ''' state before dispatching. Any exception from measuring, clearing or a builder is caught here
    ''' and shown in a message box.
    ''' </summary>
    Public Sub HandleCommand(ByVal command As Short)
        AutoSaveTimer.Enabled = False
        Try
            Dim text As String = SearchTextBox.Text, measureFont As Font = _textFont, textSize As Size
            textSize = TextRenderer.MeasureText(text, measureFont)
            ' Left start point, negative so the text begins off-screen: width 300 and
            ' ValueSpinner02 at 10 give -(100 * 1 * 1.3) = -130. Math.Abs makes negative spinner
            ' values act like positive ones.
            _bottomValue = -(textSize.Width / 3 * Math.Abs(ValueSpinner02.Value) / 10 * 1.3)
            ' Right start point past the bitmap's right edge: a 640-wide bitmap with the same text
            ' and spinner gives 640 + 100 = 740.
            _imageRightEdge = _sourceBitmap.Width + textSize.Width / 3 * (Math.Abs(ValueSpinner02.Value) / 10)
            ' Upper limit, negative so it lies above the top: text height 20 and an
            ' AnimationHeight setting of 50 give -100.
            _bottomLimit = -(textSize.Height / 10 * WindowsApplication1.Settings1.Default.AnimationHeight)
            ' Lower end point taken from ValueSpinner01: text height 20 and a value of 10 give 20
            ' * 2 + 10 = 50.
            _lastPositionDownward = textSize.Height * (Math.Abs(ValueSpinner01.Value) / 5) + Math.Abs(ValueSpinner01.Value)
            Dim animationHeight, animationWidth As Short
            animationHeight = WindowsApplication1.Settings1.Default.AnimationHeight
            animationWidth = WindowsApplication1.Settings1.Default.AnimationWidth
            _isRunning = True
            _frameIndex = 0
            _textWidth = textSize.Width
            _textHeight = textSize.Height
            _frameIndex = 0
            ' Any positive code replaces _currentPosition; code 0 and negative codes leave the
            ' previous value.
            If command > 0 Then _currentPosition = command
            Dim clearIndex As Integer
            ' Zeroes indices 0 through 10000 of all five row tables, so a builder does not see
            ' entries left by a previous effect. Arrays shorter than 10001 entries raise an
            ' exception that the Catch reports.
            For clearIndex = 0 To 10000
                _rowHeights(clearIndex) = 0
                _rowScales(clearIndex) = 0
                _indexValues(clearIndex) = 0
                _derivatives(clearIndex) = 0
                _offsetY2(clearIndex) = 0
            Next
            ' Start and end both reset to the base point, which ApplyModeLayout then moves for the
            ' chosen mode.
            _offsetX2 = _baseX : _endPosition = _baseY
            _pixelX2 = _baseX : _pixelY2 = _baseY
            ' Code 0 only copies frames, without disabling controls or applying a layout.
            If command = 0 Then CopyFrames()
            ' Most codes follow the same order: disable controls, set the status text that
            ' ApplyModeLayout tests, apply the layout, then build. Codes 21 to 34 call the same
            ' builders as 1 to 14 and differ only in the status text and _currentPosition.
            If command = 1 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildZoomFrames()
            If command = 2 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildRippleFrames()
            If command = 3 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildWaveFrames()
            If command = 4 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildDampedWaveFrames()
            If command = 5 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildOffsetWaveFrames()
            If command = 6 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildRippleAnimation()
            ' Codes 7 and 27, like 35 and 36, call their builder directly, so _statusText and the
            ' layout stay as they were.
            If command = 7 Then BuildCosineAnimation()
            If command = 8 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildSlideAnimation()
            If command = 9 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildTaperAnimation()
            If command = 10 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildShearAnimation()
            If command = 11 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RunWaveTransition()
            If command = 12 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RunSlideTransition()
            If command = 13 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RunZoomTransition()
            If command = 14 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RunParabolaTransition()
            If command = 21 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildZoomFrames()
            If command = 22 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildRippleFrames()
            If command = 23 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildWaveFrames()
            If command = 24 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildDampedWaveFrames()
            If command = 25 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildOffsetWaveFrames()
            If command = 26 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildRippleAnimation()
            If command = 27 Then BuildCosineAnimation()
            If command = 28 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildSlideAnimation()
            If command = 29 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildTaperAnimation()
            If command = 30 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildShearAnimation()
            If command = 31 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RunWaveTransition()
            If command = 32 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RunSlideTransition()
            If command = 33 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RunZoomTransition()
            If command = 34 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RunParabolaTransition()
            If command = 35 Then RunBarTransitionFirst()
            If command = 36 Then RunBarTransitionSecond()
            ' Codes 40 to 51 all copy frames to the buffer; only the status text, and so the
            ' layout chosen, differs.
            If command = 40 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            If command = 41 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            If command = 42 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            If command = 43 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            If command = 44 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            If command = 45 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            If command = 46 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            If command = 47 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            If command = 48 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            If command = 49 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            If command = 50 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            If command = 51 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : CopyFramesToBuffer()
            ' Codes 65 to 69 reuse the renderers of codes 60 to 64 under different status text.
            If command = 60 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RenderRippleWave()
            If command = 61 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RenderBendWave()
            If command = 62 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RenderSkewWave()
            If command = 63 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RenderWideWave()
            If command = 64 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RenderDecayingWave()
            If command = 65 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RenderRippleWave()
            If command = 66 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RenderBendWave()
            If command = 67 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RenderSkewWave()
            If command = 68 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RenderWideWave()
            If command = 69 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : RenderDecayingWave()
            If command = 200 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : GenerateSwayFrames()
            If command = 201 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : GenerateSwayFramesScaled()
            If command = 202 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : GenerateWaveFrames()
            If command = 203 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : GenerateVerticalWaveFrames()
            If command = 204 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : ApplySineWave()
            If command = 205 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : ApplyArcRotation()
            If command = 206 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : ApplyFadeArc()
            If command = 207 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : ApplyRippleWave()
            If command = 208 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : PlaySineScroll()
            If command = 209 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : PlaySineScrollReversed()
            If command = 220 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : ComputeParabolicSamples()
            If command = 221 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : ComputeMirroredParabolicSamples()
            If command = 222 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : PrepareWaveTables()
            ' The checks are separate Ifs in no numeric order (100, 103, 101). A code that is not
            ' listed matches none of them and returns after the clearing and reset above.
            If command = 100 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildScrollFrames()
            If command = 103 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildSlideFrames()
            ' A _frameDelay of 1 is set after ApplyModeLayout, so for this code alone it replaces
            ' the threshold-based delay.
            If command = 101 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : _frameDelay = 1 : RenderFrames()
            If command = 300 Then DisableControls() : _statusText = Localizer.GetString("") : ApplyModeLayout() : BuildFadeFrames()
        Catch ex As Exception
            ' Re-enables the section group and the timer stopped at the start before reporting.
            ' Within this method, this is the only path that restarts the timer.
            EnableControls()
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Disables only the section group; the callers stop the auto-save timer separately.
    ''' </summary>
    Private Sub DisableControls()
        SectionGroup01.Enabled = False
    End Sub
    ''' <summary>
    ''' Restores the section group and also restarts the auto-save timer, the only place in this
    ''' file that turns the timer back on.
    ''' </summary>
    Private Sub EnableControls()
        SectionGroup01.Enabled = True
        AutoSaveTimer.Enabled = True
    End Sub
End Class
