' Builds per-frame profile tables and draws image borders for an animation form.
' RenderTransformedImage either paints a one-pixel solid frame onto _canvasBitmap, or loads a
' strip image and tiles it around all four canvas edges, scrolled by a moving offset. The Build*
' click handlers fill the shared arrays _rowHeights and _rowScales (plus _indexValues or
' _derivatives) from the two value spinners and store the entry count in _amplitude. Three of them
' then call RenderFrame and copy _sourceFrames into _renderedFrames. The value-changed handlers
' re-enable RefreshTimer3, and some also reset _fileCounter and _statusText.
Imports System.Math
Partial Public NotInheritable Class AnimationForm
    Inherits System.Windows.Forms.Form

#Region "Functions"
    ''' <summary>
    ''' Draws straight into _canvasBitmap, chosen by SortComboBox.Text. One choice is a solid frame.
    ''' Any other non-matching choice names an image file that is tiled along the edges. Each call
    ''' while not dragging also advances the scroll state held in _offsetX3 and _offsetY4, so
    ''' repeated calls animate the border.
    ''' </summary>
    Public Function RenderTransformedImage() As Object
        Dim col As Integer
        Dim row As Integer
        ' The first matching selections fall through this empty branch, so the canvas is left
        ' untouched for them.
        If SortComboBox.Text = Localizer.GetString("") Or SortComboBox.Text = Localizer.GetString("") Then
        ElseIf SortComboBox.Text = Localizer.GetString("") Then
            ' Solid frame: the top row, bottom row, left column and right column are each set to
            ' the third colour picker's colour.
            _fillColor = ColorPicker3.Color
            row = 1
            ' The loops count from 1, and each pixel index subtracts 1, so pixels 0 to
            ' AnimationWidth-1 (or AnimationHeight-1) are covered.
            For col = 1 To WindowsApplication1.Settings1.Default.AnimationWidth
                _canvasBitmap.SetPixel(col - 1, row - 1, _fillColor)
            Next
            row = WindowsApplication1.Settings1.Default.AnimationHeight
            For col = 1 To WindowsApplication1.Settings1.Default.AnimationWidth
                _canvasBitmap.SetPixel(col - 1, row - 1, _fillColor)
            Next
            col = 1
            For row = 1 To WindowsApplication1.Settings1.Default.AnimationHeight
                _canvasBitmap.SetPixel(col - 1, row - 1, _fillColor)
            Next
            col = WindowsApplication1.Settings1.Default.AnimationWidth
            For row = 1 To WindowsApplication1.Settings1.Default.AnimationHeight
                _canvasBitmap.SetPixel(col - 1, row - 1, _fillColor)
            Next
        ElseIf Not SortComboBox.Text = Localizer.GetString("") Then
            If Not SortComboBox.Text = Localizer.GetString("") Then
                If Not SortComboBox.Text = Localizer.GetString("") Then
                    ' The path joins the startup folder, a localized folder part, the selected
                    ' name and a localized suffix. Nothing is drawn when that file does not exist.
                    If System.IO.File.Exists(Application.StartupPath & Localizer.GetString(ChrW(16) & "]PM[ZM" & ChrW(16)) & SortComboBox.Text & Localizer.GetString(ChrW(17) & "]RO")) Then
                        ' The previous strip bitmap is disposed before the new one replaces it.
                        ' This requires _sourceImage3 to already hold an object, because calling
                        ' Dispose on Nothing throws.
                        Me._sourceImage3.Dispose()
                        Me._sourceImage3 = New Drawing.Bitmap(Application.StartupPath & Localizer.GetString(ChrW(16) & "]PM[ZM" & ChrW(16)) & SortComboBox.Text & Localizer.GetString(ChrW(17) & "]RO"))
                        ' The strip size drives every tiling loop below. Its width is also the
                        ' wrap length of the scroll offset.
                        _imageWidth = Me._sourceImage3.Width
                        _imageHeight = Me._sourceImage3.Height
                        ' While dragging, the scroll offset is frozen, and the strip is redrawn at
                        ' its current position.
                        If Not Me._dragging Then
                            ' CategoryComboBox picks the scroll direction. One value moves
                            ' _offsetX3 forward, and any other value moves it backward.
                            If CategoryComboBox.Text = Localizer.GetString("") Then
                                If Me._offsetX3 < _imageWidth Then
                                    ' _offsetY4 counts calls up to the numeric value of
                                    ' ThemeComboBox.Text, so the strip moves one column every that
                                    ' many calls. The text is converted implicitly, which fails at
                                    ' run time if it is not numeric.
                                    If Me._offsetY4 < ThemeComboBox.Text Then
                                        Me._offsetY4 += 1
                                    Else
                                        Me._offsetY4 = 1
                                        Me._offsetX3 += 1
                                    End If
                                Else
                                    ' The forward wrap lands on 1 instead of 0. When _offsetX3
                                    ' equals _imageWidth, the wrap test below maps source column
                                    ' width+0 back to 0.
                                    Me._offsetX3 = 1
                                End If
                            Else
                                If Me._offsetX3 > 0 Then
                                    If Me._offsetY4 < ThemeComboBox.Text Then
                                        Me._offsetY4 += 1
                                    Else
                                        Me._offsetY4 = 1
                                        Me._offsetX3 -= 1
                                    End If
                                Else
                                    ' The backward wrap restarts at the last valid column,
                                    ' _imageWidth-1.
                                    Me._offsetX3 = _imageWidth - 1
                                End If
                            End If
                        End If
                        ' Top edge: the strip is tiled left to right in steps of _imageWidth, with
                        ' source columns shifted by _offsetX3. Pixels past the canvas width or
                        ' height are skipped.
                        For row = 0 To _imageHeight - 1

                            For col = 0 To WindowsApplication1.Settings1.Default.AnimationWidth Step _imageWidth
                                For offset As Integer = 0 To _imageWidth - 1
                                    Dim pixel As Color
                                    ' The source column is taken modulo the strip width by one
                                    ' subtraction. For example, with width 8, _offsetX3 3 and
                                    ' offset 6, the sum 9 reads source column 1. This holds
                                    ' because _offsetX3 never exceeds _imageWidth.
                                    If Me._offsetX3 + offset < _imageWidth Then

                                        pixel = Me._sourceImage3.GetPixel(Me._offsetX3 + offset, row)
                                    Else
                                        pixel = Me._sourceImage3.GetPixel((Me._offsetX3 + offset) - _imageWidth, row)
                                    End If
                                    If col + offset < WindowsApplication1.Settings1.Default.AnimationWidth Then
                                        If row < WindowsApplication1.Settings1.Default.AnimationHeight Then
                                            _canvasBitmap.SetPixel(col + offset, row, pixel)
                                        End If
                                    End If
                                Next
                            Next

                        Next
                        ' Bottom edge: the same tiles are rotated 180 degrees. Strip row 0 lands
                        ' on the last canvas row, and tiles run from right to left.
                        For row = 0 To _imageHeight - 1

                            For col = 0 To WindowsApplication1.Settings1.Default.AnimationWidth Step _imageWidth
                                For offset As Integer = 0 To _imageWidth - 1
                                    Dim pixel As Color
                                    If Me._offsetX3 + offset < _imageWidth Then

                                        pixel = Me._sourceImage3.GetPixel(Me._offsetX3 + offset, row)
                                    Else
                                        pixel = Me._sourceImage3.GetPixel((Me._offsetX3 + offset) - _imageWidth, row)
                                    End If
                                    If col + offset < WindowsApplication1.Settings1.Default.AnimationWidth Then
                                        If WindowsApplication1.Settings1.Default.AnimationHeight - row > 0 Then
                                            ' For example, with width 100, col 0 and offset 0, x
                                            ' is 99; with row 0, y is AnimationHeight-1.
                                            _canvasBitmap.SetPixel((WindowsApplication1.Settings1.Default.AnimationWidth - ((1 + col) + offset)), (WindowsApplication1.Settings1.Default.AnimationHeight - 1) - row, pixel)
                                        End If
                                    End If
                                Next

                            Next

                        Next
                        ' Right edge: the strip is turned so that its rows run inward from the
                        ' last column, x = width-1-row. Tile positions run down the canvas as y.
                        For row = 0 To _imageHeight - 1

                            For col = 0 To WindowsApplication1.Settings1.Default.AnimationWidth Step _imageWidth
                                For offset As Integer = 0 To _imageWidth - 1
                                    Dim pixel As Color
                                    If Me._offsetX3 + offset < _imageWidth Then

                                        pixel = Me._sourceImage3.GetPixel(Me._offsetX3 + offset, row)
                                    Else
                                        pixel = Me._sourceImage3.GetPixel((Me._offsetX3 + offset) - _imageWidth, row)
                                    End If
                                    ' Here col+offset is a y coordinate, so it is bounded by
                                    ' AnimationHeight, not the width. The tile loop itself still
                                    ' runs up to AnimationWidth.
                                    If col + offset < WindowsApplication1.Settings1.Default.AnimationHeight Then
                                        _canvasBitmap.SetPixel((WindowsApplication1.Settings1.Default.AnimationWidth - 1) - row, col + offset, pixel)
                                    End If
                                Next

                            Next

                        Next
                        ' Left edge: strip row becomes x, and tiles run upward from the bottom, y
                        ' = height-(1+col+offset).
                        For row = 0 To _imageHeight - 1

                            For col = 0 To WindowsApplication1.Settings1.Default.AnimationWidth Step _imageWidth
                                For offset As Integer = 0 To _imageWidth - 1
                                    Dim pixel As Color
                                    If Me._offsetX3 + offset < _imageWidth Then

                                        pixel = Me._sourceImage3.GetPixel(Me._offsetX3 + offset, row)
                                    Else
                                        pixel = Me._sourceImage3.GetPixel((Me._offsetX3 + offset) - _imageWidth, row)
                                    End If
                                    If col + offset < WindowsApplication1.Settings1.Default.AnimationHeight Then
                                        _canvasBitmap.SetPixel(row, (WindowsApplication1.Settings1.Default.AnimationHeight - ((1 + col) + offset)), pixel)
                                    End If
                                Next

                            Next

                        Next
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Resets the file counter and status text and restarts RefreshTimer3. It has the same body as
    ''' the two handlers below, but no Handles clause of its own.
    ''' </summary>
    Private Sub ClearStateAndEnable(ByVal sender As Object, ByVal e As EventArgs)
        Me._fileCounter = 0
        Me._statusText = Localizer.GetString("")
        RefreshTimer3.Enabled = True
    End Sub
    ''' <summary>
    ''' Bound to OptionsGroup.Enter with an empty body, so entering the group has no effect.
    ''' </summary>
    Private Sub HandleNoOp(ByVal sender As Object, ByVal e As EventArgs) Handles OptionsGroup.Enter

    End Sub

#End Region
#Region "Private Variables"
#End Region
#Region "Private Event Handlers"
    ''' <summary>
    ''' A change to the second spinner alters every table the builders make. So the counter and
    ''' status are reset before the refresh timer runs again.
    ''' </summary>
    Private Sub ClearStateAndEnableView(ByVal sender As Object, ByVal e As EventArgs) Handles ValueSpinner02.ValueChanged
        Me._fileCounter = 0
        Me._statusText = Localizer.GetString("")
        RefreshTimer3.Enabled = True
    End Sub

    ''' <summary>
    ''' Changing the category flips the border scroll direction in RenderTransformedImage. The
    ''' counter and status are reset as for the spinner.
    ''' </summary>
    Private Sub ClearStateAndEnableMode(ByVal sender As Object, ByVal e As EventArgs) Handles CategoryComboBox.SelectedIndexChanged
        Me._fileCounter = 0
        Me._statusText = Localizer.GetString("")
        RefreshTimer3.Enabled = True
    End Sub

    ''' <summary>
    ''' Only restarts RefreshTimer3; no state is reset.
    ''' </summary>
    Private Sub EnableDisplayOnChange(ByVal sender As Object, ByVal e As EventArgs) Handles ValueSpinner01.ValueChanged
        RefreshTimer3.Enabled = True
    End Sub

    ''' <summary>
    ''' The title shows sin(pi*value), a localized separator, and the value. For example, 0.5 shows
    ''' 1, while whole numbers show a value at or near 0 because of floating-point rounding.
    ''' </summary>
    Private Sub ShowSineLabel(ByVal sender As Object, ByVal e As EventArgs) Handles LimitInput.ValueChanged
        Me.Text = Sin(3.1415926535897931 * (System.Convert.ToDouble(LimitInput.Value))) & Localizer.GetString(ChrW(31) & ChrW(31)).ToString & LimitInput.Value.ToString
    End Sub

    Private Sub EnableDisplayOnScroll(ByVal sender As Object, ByVal e As EventArgs) Handles WidthInput.ValueChanged
        RefreshTimer3.Enabled = True
    End Sub

    Private Sub EnableDisplayOnClick(ByVal sender As Object, ByVal e As EventArgs) Handles OffsetInput.ValueChanged
        RefreshTimer3.Enabled = True
    End Sub

    ''' <summary>
    ''' Forwards the fixed code 220 to HandleCommand; the next two buttons forward 221 and 222.
    ''' </summary>
    Private Sub ApplyPreset220(ByVal sender As Object, ByVal e As EventArgs) Handles FirstButton.Click
        HandleCommand(220)
    End Sub

    Private Sub EnableDisplayOnLoad(ByVal sender As Object, ByVal e As EventArgs) Handles ThresholdInput.ValueChanged
        RefreshTimer3.Enabled = True
    End Sub

    ''' <summary>
    ''' Builds a falling curve with gravity 0.2. First it finds how many steps a drop from
    ''' _lastPositionDownward takes to pass below -_baseY. Then it fills 300 height entries with
    ''' -0.1*t squared. Unlike the other builders, it does not call RenderFrame.
    ''' </summary>
    Private Sub BuildParabolicCurve(ByVal sender As Object, ByVal e As EventArgs) Handles StartButton2.Click
        AutoSaveTimer.Enabled = False
        DisableControls()
        Dim index As Int16 = 1
        Dim gravity As Single
        gravity = 200 / 1000
        _columnIndex = 1
        Dim elapsed As Single
        Dim startTime As Single
        Dim counter As Int16
        Dim maxCount As Int16
        Do
            elapsed = _columnIndex
            ' The loop exits at the first t where _lastPositionDownward - 0.1*t^2 < -_baseY. For
            ' example, with start 10 and _baseY 0, t=10 gives 0, which does not pass, and t=11
            ' gives -2.1, so _offsetBase becomes 11. If the test never passes, the loop stops with
            ' _columnIndex at 3001.
            If -_baseY > _lastPositionDownward - (1 / 2) * (gravity * elapsed ^ 2) Then
                Exit Do
            End If
            _columnIndex += 1
            counter = _columnIndex
            maxCount = 3000
        Loop While counter <= maxCount

        _offsetBase = _columnIndex
        gravity = 200 / 1000
        _columnIndex = 1
        Do
            elapsed = _columnIndex
            startTime = 0
            ' startTime is always 0, so the first term vanishes. For example, t=10 stores -10.
            _rowHeights(index) = -((1 / 2) * (gravity * startTime ^ 2) + (1 / 2) * (gravity * elapsed ^ 2))
            _rowScales(index) = System.Convert.ToSingle(ValueSpinner01.Value)
            index += 1
            _columnIndex += 1
            counter = _columnIndex
            maxCount = 300
        Loop While counter <= maxCount
        ' Entries fill indexes 1 to 300, so index, and therefore _amplitude, ends at 301.
        _amplitude = (index)
        _frameIndex = 0
        Me._statusText = Localizer.GetString("")
        EnableControls()
    End Sub

    Private Sub ApplyPreset221(ByVal sender As Object, ByVal e As EventArgs) Handles LastButton.Click
        HandleCommand(221)
    End Sub

    Private Sub ApplyPreset222(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllButton.Click
        HandleCommand(222)
    End Sub

    ''' <summary>
    ''' Builds four identical ramps on _rowHeights followed by a flat tail. Every entry scales with
    ''' the first spinner, and heights are multiples of the second spinner's value, V.
    ''' </summary>
    Private Sub BuildSegmentedProfile(ByVal sender As Object, ByVal e As EventArgs) Handles StopButton2.Click
        AutoSaveTimer.Enabled = False
        DisableControls()
        Dim index As Int16 = 1
        Dim limit As Single
        ' The first loop finds the smallest whole step above 2V. For example, V=5 gives limit 10,
        ' and _offsetBase becomes 11.
        limit = ValueSpinner02.Value * 2
        _columnIndex = 1
        Dim current As Single
        Dim ratio As Single
        Dim counter As Int16
        Dim maxCount As Int16
        Do
            current = _columnIndex
            If limit < current Then
                Exit Do
            End If
            _columnIndex += 1
            counter = _columnIndex
            maxCount = 3000
        Loop While counter <= maxCount

        _offsetBase = _columnIndex
        _columnIndex = 1
        Do
            If ValueSpinner02.Value * 1 < _columnIndex Then
                Exit Do
            End If
            _columnIndex += 1
            counter = _columnIndex
            maxCount = 3000
        Loop While counter <= maxCount
        ' This step count is overwritten with 0 two lines later, where _columnPosition becomes the
        ' pass counter.
        _columnPosition = _columnIndex
        ratio = ValueSpinner01.Value / ValueSpinner02.Value
        _columnPosition = 0
        index = 0
        _columnPosition = 0
        Dim pass As Single
        Dim passLimit As Single
        Do

            _columnIndex = 1

            ' Steps 1 to 90 hold height V until step 80, then rise by V/2 per step. Step 81 is
            ' 1.5V and step 90 is 6V.
            Do
                _rowHeights(index) = ValueSpinner02.Value
                _rowScales(index) = ValueSpinner01.Value
                If _columnIndex > 80 Then _rowHeights(index) = ValueSpinner02.Value * (1 + ((-80 + _columnIndex) / 2))
                _indexValues(index) = index
                index += 1
                _columnIndex += 1
                counter = _columnIndex
                maxCount = 90
            Loop While counter <= maxCount
            _columnIndex = 90
            ' Restarting at step 90 repeats the 6V peak. The height then falls by V/2 per step to
            ' 1.5V at step 99, and is V from 100 to 180. That makes 91 entries, or 181 per pass.
            Do
                _rowHeights(index) = ValueSpinner02.Value
                _rowScales(index) = ValueSpinner01.Value
                If _columnIndex < 100 Then _rowHeights(index) = ValueSpinner02.Value * (6 - ((-90 + _columnIndex) / 2))
                _indexValues(index) = index
                index += 1
                _columnIndex += 1
                counter = _columnIndex
                maxCount = 180
            Loop While counter <= maxCount
            _columnPosition += 1
            pass = _columnPosition
            ' _columnPosition is tested after each increment against 3, so passes 0 to 3 run four
            ' times. That is 724 ramp entries at indexes 0 to 723.
            passLimit = 3
        Loop While pass <= passLimit
        _columnIndex = 1
        Do
            _rowHeights(index) = ValueSpinner02.Value
            _rowScales(index) = ValueSpinner01.Value
            index += 1
            _columnIndex += 1
            counter = _columnIndex
            maxCount = 50
        Loop While counter <= maxCount
        ' Fifty flat entries follow the ramps, so _amplitude and _decayRate are 774.
        _amplitude = index
        _decayRate = (index * 1)
        _frameIndex = 0
        Me._statusText = Localizer.GetString("")
        ' RenderFrame runs before the copy, so _renderedFrames receives the frames it produced.
        ' The copy loop leaves _frameIndex equal to _frameCount.
        RenderFrame()
        For _frameIndex = 0 To _frameCount - 1
            _renderedFrames(_frameIndex) = _sourceFrames(_frameIndex)
        Next
        EnableControls()
    End Sub


    ''' <summary>
    ''' Builds a triangle sweep of heights at fixed scale, then a triangle sweep of scales at fixed
    ''' height, each stepping by 4, and ends with a flat tail of 50 entries.
    ''' </summary>
    Private Sub BuildFramedProfile(ByVal sender As Object, ByVal e As EventArgs) Handles PauseButton.Click
        AutoSaveTimer.Enabled = False
        DisableControls()
        Dim index As Int16 = 1
        Dim limit As Single
        limit = ValueSpinner02.Value * 1
        _columnIndex = 1
        Dim current As Single
        Dim ratio As Single
        Dim counter As Int16
        Dim maxCount As Int16
        Do
            current = _columnIndex
            If limit < current Then
                Exit Do
            End If
            _columnIndex += 1
            counter = _columnIndex
            maxCount = 3000
        Loop While counter <= maxCount

        ' _offsetBase is the smallest whole step above the second spinner's value V2.
        ' _columnPosition, set below, is the same for the first spinner's value V1.
        _offsetBase = _columnIndex
        _columnIndex = 1
        Do
            If ValueSpinner01.Value * 1 < _columnIndex Then
                Exit Do
            End If
            _columnIndex += 1
            counter = _columnIndex
            maxCount = 3000
        Loop While counter <= maxCount
        _columnPosition = _columnIndex
        ratio = ValueSpinner01.Value / ValueSpinner02.Value
        index = 0
        Dim stepSize As Single
        stepSize = 4

        For _columnIndex = 1 To CType(_offsetBase, Int16) Step CType(stepSize, Int16)
        Next

        ' Heights descend, then go negative rising, negative falling, and positive rising. For
        ' example, with V2=10 and _offsetBase 11, this gives 11,7,3 then -1,-5,-9 then -11,-7,-3
        ' then 1,5,9. Down and up runs hit different values because they start at opposite ends.
        For _columnIndex = CType(_offsetBase, Int16) To 1 Step CType(-stepSize, Int16)
            _rowHeights(index) = _columnIndex
            _rowScales(index) = ValueSpinner01.Value
            index += 1
        Next

        For _columnIndex = 1 To CType(_offsetBase, Int16) Step CType(stepSize, Int16)
            _rowHeights(index) = -_columnIndex
            _rowScales(index) = ValueSpinner01.Value
            index += 1
        Next

        For _columnIndex = CType(_offsetBase, Int16) To 1 Step CType(-stepSize, Int16)
            _rowHeights(index) = -_columnIndex
            _rowScales(index) = ValueSpinner01.Value
            index += 1
        Next

        For _columnIndex = 1 To CType(_offsetBase, Int16) Step CType(stepSize, Int16)
            _rowHeights(index) = _columnIndex
            _rowScales(index) = ValueSpinner01.Value
            index += 1
        Next

        ' The same four-part sweep is applied to _rowScales with _columnPosition as the peak,
        ' while heights stay at V2.
        For _columnIndex = CType(_columnPosition, Int16) To 1 Step CType(-stepSize, Int16)
            _rowHeights(index) = ValueSpinner02.Value
            _rowScales(index) = _columnIndex
            index += 1
        Next

        For _columnIndex = 1 To CType(_columnPosition, Int16) Step CType(stepSize, Int16)
            _rowHeights(index) = ValueSpinner02.Value
            _rowScales(index) = -_columnIndex
            index += 1
        Next

        For _columnIndex = CType(_columnPosition, Int16) To 1 Step CType(-stepSize, Int16)
            _rowHeights(index) = ValueSpinner02.Value
            _rowScales(index) = -_columnIndex
            index += 1
        Next

        For _columnIndex = 1 To CType(_columnPosition, Int16) Step CType(stepSize, Int16)
            _rowHeights(index) = ValueSpinner02.Value
            _rowScales(index) = _columnIndex
            index += 1
        Next

        _columnIndex = 1
        Do
            _rowHeights(index) = ValueSpinner02.Value
            _rowScales(index) = ValueSpinner01.Value
            index += 1
            _columnIndex += 1
            counter = _columnIndex
            maxCount = 50
        Loop While counter <= maxCount
        ' The count includes the 50 tail entries, and both _amplitude and _decayRate take it.
        _amplitude = index
        _decayRate = (index * 1)
        _frameIndex = 0
        Me._statusText = Localizer.GetString("")
        RenderFrame()
        For _frameIndex = 0 To _frameCount - 1
            _renderedFrames(_frameIndex) = _sourceFrames(_frameIndex)
        Next
        EnableControls()

    End Sub

    ''' <summary>
    ''' Builds six segments that step by 5, filling heights, scales and _derivatives together.
    ''' Scales are multiples of ratio = V1/V2. No tail entries are stored, so _amplitude counts only
    ''' the segments.
    ''' </summary>
    Private Sub BuildDiagonalProfile(ByVal sender As Object, ByVal e As EventArgs) Handles LeftButton.Click
        AutoSaveTimer.Enabled = False
        DisableControls()
        Dim index As Int16 = 1
        Dim limit As Single
        limit = ValueSpinner02.Value * 1
        _columnIndex = 1
        Dim current As Single
        Dim ratio As Single
        Dim counter As Int16
        Dim maxCount As Int16
        Do
            current = _columnIndex
            If limit < current Then
                Exit Do
            End If
            _columnIndex += 1
            counter = _columnIndex
            maxCount = 3000
        Loop While counter <= maxCount

        _offsetBase = _columnIndex
        _columnIndex = 1
        Do
            If ValueSpinner01.Value * 1 < _columnIndex Then
                Exit Do
            End If
            _columnIndex += 1
            counter = _columnIndex
            maxCount = 3000
        Loop While counter <= maxCount
        _columnPosition = _columnIndex
        ratio = ValueSpinner01.Value / ValueSpinner02.Value
        index = 0
        Dim stepSize As Single
        stepSize = 5

        ' Heights rise from 1 toward _offsetBase, and the derivative is the remaining distance.
        ' For example, with V2=10 and _offsetBase 11, heights are 1,6,11 and derivatives are
        ' 10,5,0.
        For _columnIndex = 1 To CType(_offsetBase, Int16) Step CType(stepSize, Int16)
            _rowHeights(index) = _columnIndex
            _rowScales(index) = ValueSpinner01.Value
            _derivatives(index) = _offsetBase - _columnIndex
            index += 1
        Next

        ' Scales fall from _offsetBase*ratio toward ratio, and the derivative is the negative
        ' distance. With ratio 0.5, this gives 5.5,3,0.5 and derivatives 0,-5,-10.
        For _columnIndex = CType(_offsetBase, Int16) To 1 Step CType(-stepSize, Int16)
            _rowHeights(index) = ValueSpinner02.Value
            _rowScales(index) = _columnIndex * ratio
            _derivatives(index) = _columnIndex - _offsetBase
            index += 1
        Next

        ' The half-length bound rounds half to even when converted. 11/2=5.5 becomes 6, while
        ' 13/2=6.5 also becomes 6.
        For _columnIndex = 1 To CType(_offsetBase / 2, Int16) Step CType(stepSize, Int16)
            _rowHeights(index) = ValueSpinner02.Value
            _rowScales(index) = -_columnIndex * ratio
            _derivatives(index) = _offsetBase - _columnIndex
            index += 1
        Next

        ' The scale holds at -_offsetBase/2*ratio. The derivative is _offsetBase/2 minus the step,
        ' for example 4.5,-0.5,-5.5 when _offsetBase is 11.
        For _columnIndex = 1 To CType(_offsetBase, Int16) Step CType(stepSize, Int16)
            _rowHeights(index) = _offsetBase
            _rowScales(index) = (-_offsetBase / 2.0F) * ratio
            _derivatives(index) = _offsetBase - _offsetBase / 2.0F - _columnIndex
            index += 1
        Next

        ' Scales climb back from -_offsetBase/2*ratio, for example -2.25 then 0.25. The derivative
        ' reduces to -_offsetBase/2 minus the step.
        For _columnIndex = 1 To CType(_offsetBase / 2, Int16) Step CType(stepSize, Int16)
            _rowHeights(index) = _offsetBase
            _rowScales(index) = (-(_offsetBase / 2.0F) + _columnIndex) * ratio
            _derivatives(index) = _offsetBase - _offsetBase / 2.0F - _offsetBase - _columnIndex
            index += 1
        Next

        ' The final segment ramps scales up again with a zero derivative. With the example
        ' numbers, the six segments total 16 entries.
        For _columnIndex = 1 To CType(_offsetBase, Int16) Step CType(stepSize, Int16)
            _rowHeights(index) = _offsetBase
            _rowScales(index) = _columnIndex * ratio
            _derivatives(index) = (CType(0, Single) / 1.0)
            index += 1
        Next

        _columnIndex = 1

        ' This loop only advances _columnIndex to 51 and stores nothing.
        Do
            _columnIndex += 1
            counter = _columnIndex
            maxCount = 50
        Loop While counter <= maxCount

        _amplitude = index
        _decayRate = (index * 1)
        _frameIndex = 0
        Me._statusText = Localizer.GetString("")

        ' As in the other builders, RenderFrame output is copied into _renderedFrames before the
        ' controls are re-enabled.
        RenderFrame()
        For _frameIndex = 0 To _frameCount - 1
            _renderedFrames(_frameIndex) = _sourceFrames(_frameIndex)
        Next
        EnableControls()

    End Sub
#End Region
End Class
