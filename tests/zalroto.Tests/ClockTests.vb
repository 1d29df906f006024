''' <summary>
''' A clock/date area (slot 1, the box MainPreview) on page 1 of a full-colour panel, edited in
''' PreviewGroupBox; each test reads the picture the area box shows after the redraw.
''' </summary>
Public Class ClockTests
    Private Shared Function NewWindowWithClock() As MainForm3
        Dim window As MainForm3 = NewWindowWithEmptyPage(2)
        Dim page As TreeNode = Tree(window).Nodes(0).Nodes(0)
        Tree(window).SelectedNode = page
        Click(window, "AddBranchNode")
        ClickNode(window, page.Nodes(0))
        Assert.True(Box(window, "PreviewGroupBox").Visible)
        Return window
    End Function

    ''' <summary>Lets RefreshTimer2 redraw the area and AutoRefreshTimer put it in the box; returns the box's picture.</summary>
    Private Shared Function Redrawn(ByVal window As MainForm3) As Bitmap
        Assert.True(PumpUntil(Function() Not CType(Field(window, "RefreshTimer2"), Timer).Enabled))
        Dim drawn As Bitmap = CType(Field(window, "Slot1Images"), Bitmap())(0)
        Assert.True(PumpUntil(Function() CType(Field(window, "MainPreview"), PictureBox).Image Is drawn))
        Return drawn
    End Function

    Private Shared Function Check(ByVal window As MainForm3, ByVal name As String) As CheckBox
        Return CType(Field(window, name), CheckBox)
    End Function

    Private Shared Function SwatchBox(ByVal window As MainForm3, ByVal name As String) As PictureBox
        Return CType(Field(window, name), PictureBox)
    End Function

    Private Shared Function Count(ByVal image As Bitmap, ByVal colour As Color) As Integer
        Dim n As Integer
        For x As Integer = 0 To image.Width - 1
            For y As Integer = 0 To image.Height - 1
                If image.GetPixel(x, y).ToArgb() = colour.ToArgb() Then n += 1
            Next
        Next
        Return n
    End Function

    Private Shared Function Lit(ByVal image As Bitmap) As Integer
        Return image.Width * image.Height - Count(image, Color.Black)
    End Function

    Private Shared Function LitHeight(ByVal image As Bitmap) As Integer
        Dim rows As IEnumerable(Of Integer) = Enumerable.Range(0, image.Height).Where(Function(y) Enumerable.Range(0, image.Width).Any(Function(x) image.GetPixel(x, y).ToArgb() <> Color.Black.ToArgb()))
        Return If(rows.Any(), rows.Max() - rows.Min() + 1, 0)
    End Function

    Private Shared Function Same(ByVal a As Bitmap, ByVal b As Bitmap) As Boolean
        If a.Width <> b.Width Or a.Height <> b.Height Then Return False
        For x As Integer = 0 To a.Width - 1
            For y As Integer = 0 To a.Height - 1
                If a.GetPixel(x, y) <> b.GetPixel(x, y) Then Return False
            Next
        Next
        Return True
    End Function

    <Fact>
    Public Sub SwitchingBetweenAnalogueAndDigitalRedrawsTheArea()
        Using window As MainForm3 = NewWindowWithClock()
            Dim analogue As Bitmap = Redrawn(window)
            Assert.True(Lit(analogue) > 0)
            ' Analogue off, digital on: the digital group becomes usable and the box is redrawn.
            Check(window, "EnableCheckBox").Checked = False
            Check(window, "LoggingCheckBox").Checked = True
            Assert.True(Box(window, "AdvancedGroupBox").Enabled)
            Assert.True(CType(Field(window, "_boolGrid07"), Boolean(,,))(1, 1, 1))
            Dim digital As Bitmap = Redrawn(window)
            Assert.NotSame(analogue, digital)
            Assert.True(Lit(digital) > 0)
            Assert.False(Same(analogue, digital))
            ' Both off: nothing is left to draw.
            Check(window, "LoggingCheckBox").Checked = False
            Assert.False(Box(window, "AdvancedGroupBox").Enabled)
            Assert.Equal(0, Lit(Redrawn(window)))
        End Using
    End Sub

    <Fact>
    Public Sub ColourFromSwatchAndFromDialogRedrawsTheArea()
        Using window As MainForm3 = NewWindowWithClock()
            ' Digital only; the digits' colour from its swatch (filled by RenderPalette).
            Check(window, "EnableCheckBox").Checked = False
            Check(window, "LoggingCheckBox").Checked = True
            Dim swatch As PictureBox = SwatchBox(window, "ColorPictureBox")
            Dim picked As Color = CType(swatch.Image, Bitmap).GetPixel(40, 5)
            Assert.NotEqual(Color.Black.ToArgb(), picked.ToArgb())
            Assert.Equal(0, Count(Redrawn(window), picked))
            Press(window, "PickSampleColorTwo", swatch, 40, 5)
            Assert.True(Count(Redrawn(window), picked) > 0)
            ' Analogue only; the marks' colour from the colour dialog, answered with OK.
            Check(window, "LoggingCheckBox").Checked = False
            Check(window, "EnableCheckBox").Checked = True
            Assert.Equal(0, Count(Redrawn(window), Color.Lime))
            CType(Field(window, "ForegroundColorDialog"), ColorDialog).Color = Color.Lime
            Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK)
            Click(window, "ChooseColorOne")
            Assert.Equal(1, answered.Count)
            Assert.True(Count(Redrawn(window), Color.Lime) > 0)
            ' Cancel keeps the marks' colour, whatever colour the dialog last held.
            CType(Field(window, "ForegroundColorDialog"), ColorDialog).Color = Color.Blue
            answered = AnswerDialogs(DialogResult.Cancel)
            Click(window, "ChooseColorOne")
            Assert.Equal(1, answered.Count)
            Assert.Equal(Color.Lime.ToArgb(), CType(Field(window, "_accentColors"), Color(,,))(1, 1, 1).ToArgb())
        End Using
    End Sub

    ''' <summary>
    ''' The text clock as the export draws it: the last label goes past the area's right edge, so
    ''' only an earlier label can light the frame (forward: the first, reversed: the first of two).
    ''' </summary>
    <Fact>
    Public Sub TextClockLoadsEveryLabelIntoTheFrame()
        Using window As MainForm3 = NewWindowWithClock()
            SetEdges(window, 1, 0, 100)
            CType(Field(window, "_boolGrid09"), Boolean(,,))(1, 1, 1) = True
            CType(Field(window, "_handLength"), Short(,,))(1, 1, 1) = 10
            CType(Field(window, "_colorGrid01"), Color(,,))(1, 1, 1) = Color.White
            CType(Field(window, "_fontNames"), String(,,))(1, 1, 1) = FontFamily.GenericSansSerif.Name
            Dim baseX As Short(,) = CType(Field(window, "_baseX"), Short(,))
            Dim baseY As Short(,) = CType(Field(window, "_baseY"), Short(,))
            For Each reverse As Boolean In {False, True}
                baseX(1, 1) = If(reverse, 1000S, 0S)
                baseY(1, 1) = If(reverse, 0S, 1000S)
                Invoke(window, "RenderTextClock", CByte(12), reverse)
                Assert.Contains(CType(Field(window, "_primaryData"), Byte()), Function(b) b <> 0)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SizeChangeRedrawsTheArea()
        Using window As MainForm3 = NewWindowWithClock()
            Check(window, "EnableCheckBox").Checked = False
            Check(window, "LoggingCheckBox").Checked = True
            ' The digits' size: from the designer's 10 to 20 the digits grow taller (the time itself changes between the two).
            Dim small As Integer = LitHeight(Redrawn(window))
            CType(Field(window, "WidthNumeric2"), NumericUpDown).Value = 20
            Dim large As Integer = LitHeight(Redrawn(window))
            Assert.True(large > small, small & " -> " & large)
            ' The area's size: the redrawn picture takes the new width.
            Spin(window, "SuffixSpin").Value = 30
            Assert.Equal(30, Redrawn(window).Width)
            Assert.Equal(60, Box(window, "MainPreview").Width)
        End Using
    End Sub

    <Fact>
    Public Sub DatePartShowsAndItsRenderersDrawTheArea()
        Using window As MainForm3 = NewWindowWithClock()
            ' The date part only, in the colour its swatch gives.
            Check(window, "EnableCheckBox").Checked = False
            Check(window, "ShowGridCheckBox").Checked = True
            Assert.True(Box(window, "SettingsGroupBox").Enabled)
            Dim swatch As PictureBox = SwatchBox(window, "ThumbnailPictureBox")
            Dim picked As Color = CType(swatch.Image, Bitmap).GetPixel(40, 5)
            Press(window, "PickSampleColorOne", swatch, 40, 5)
            Dim shown As Bitmap = Redrawn(window)
            Assert.True(Count(shown, picked) > 0)
            ' The export's month and year renderers draw today's values (the solar year the
            ' export's frames count, 1378 to 1477) into the area on the board.
            Dim calendar As New Globalization.PersianCalendar()
            Dim month As Byte = CByte(calendar.GetMonth(DateTime.Now))
            Dim other As Byte = CByte(If(month = 1, 2, 1))
            Dim monthPixels As Byte() = BoardPixels(window, Sub() Invoke(window, "RenderTwoDigitBitmap", month, True))
            Dim otherPixels As Byte() = BoardPixels(window, Sub() Invoke(window, "RenderTwoDigitBitmap", other, True))
            Assert.False(monthPixels.SequenceEqual(otherPixels))
            Dim year As Short = CShort(calendar.GetYear(DateTime.Now))
            Dim yearPixels As Byte() = BoardPixels(window, Sub() Invoke(window, "RenderYearBitmap", year, False))
            For Each pixels As Byte() In {monthPixels, yearPixels}
                Dim inside As Integer = 0, outside As Integer = 0
                For i As Integer = 0 To 256 * 128 - 1
                    If pixels(i * 3) > 0 Or pixels(i * 3 + 1) > 0 Or pixels(i * 3 + 2) > 0 Then
                        Dim x As Integer = i Mod 256, y As Integer = i \ 256
                        If x >= Edge(window, "_leftEdge", 1) And x < Edge(window, "_rightEdge", 1) And y >= Edge(window, "_originY", 1) And y < Edge(window, "_bottomEdge", 1) Then inside += 1 Else outside += 1
                    End If
                Next
                Assert.True(inside > 0)
                Assert.Equal(0, outside)
            Next
        End Using
    End Sub

    ''' <summary>The board pixels (256 × 128, 3 bytes each) that an export renderer leaves in _primaryData.</summary>
    Private Shared Function BoardPixels(ByVal window As MainForm3, ByVal render As Action) As Byte()
        render()
        Dim data As Byte() = CType(Field(window, "_primaryData"), Byte())
        Return data.Take(256 * 128 * 3).ToArray()
    End Function

    <Fact>
    Public Sub SettingsWithoutHandlersAreStoredAndSurviveARedraw()
        Using window As MainForm3 = NewWindowWithClock()
            Click(window, "SetBoldOn")
            CType(Field(window, "WidthSpin"), NumericUpDown).Value = 12
            Check(window, "MarksCheckBox").Checked = False
            Check(window, "InvertCheckBox").Checked = True
            Check(window, "EnableCheck").Checked = True
            CType(Field(window, "FontComboBox"), ComboBox).Text = "face"
            Dim fonts As ComboBox = CType(Field(window, "ProfileCombo"), ComboBox)
            fonts.SelectedIndex = fonts.Items.Count - 1
            Redrawn(window)
            Assert.Equal(FontStyle.Bold, CType(Field(window, "_fontStyleGrid"), FontStyle(,,))(1, 1, 1))
            Assert.Equal(Color.CornflowerBlue, CType(Field(window, "ApplyButton3"), Button).BackColor)
            Assert.Equal(12D, CType(Field(window, "WidthSpin"), NumericUpDown).Value)
            Assert.Equal(12S, CType(Field(window, "_shortGrid16"), Short(,,))(1, 1, 1))
            Assert.False(Check(window, "MarksCheckBox").Checked)
            Assert.True(Check(window, "InvertCheckBox").Checked)
            Assert.True(Check(window, "EnableCheck").Checked)
            Assert.Equal("face", CType(Field(window, "_imageFileName"), String(,,))(1, 1, 1))
            Assert.Equal(fonts.Items(fonts.Items.Count - 1).ToString(), CType(Field(window, "_fontNames"), String(,,))(1, 1, 1))
        End Using
    End Sub
End Class
