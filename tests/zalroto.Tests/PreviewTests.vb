''' <summary>
''' Preview (PlayToolButton → TogglePlayback, frames on DelayTimer → RenderPreview) and zoom
''' (IncrementLevel / DecrementLevel, on the two toolbar buttons after Play).
''' </summary>
Public Class PreviewTests
    Private Shared Function BoardImage(ByVal window As MainForm3) As Bitmap
        Return CType(CType(Field(window, "PointerPictureBox"), PictureBox).Image, Bitmap)
    End Function

    Private Shared Function Same(ByVal a As Bitmap, ByVal b As Bitmap) As Boolean
        For x As Integer = 0 To a.Width - 1
            For y As Integer = 0 To a.Height - 1
                If a.GetPixel(x, y) <> b.GetPixel(x, y) Then Return False
            Next
        Next
        Return True
    End Function

    Private Shared Function LitIn(ByVal image As Bitmap, ByVal left As Integer, ByVal right As Integer) As Boolean
        For x As Integer = left To right - 1
            For y As Integer = 0 To image.Height - 1
                If image.GetPixel(x, y).ToArgb() <> Color.Black.ToArgb() Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Public Sub PlayAnimatesThePageOnTheBoardAndASecondClickStopsIt()
        ' A text item of 20 frames: the preview runs 20 steps of DelayTimer.
        Using window As MainForm3 = NewWindowWithTextAndClock(2, "l" & ChrW(12), 0, 20)
            ' The clock area (analogue) at 40 to 52 and a digital one at 52 to 64; the analogue one is selected.
            Dim page As TreeNode = Tree(window).Nodes(0).Nodes(0)
            Tree(window).SelectedNode = page
            Click(window, "AddBranchNode")
            SetEdges(window, 2, 40, 52)
            SetEdges(window, 3, 52, 64)
            Invoke(window, "RefreshLayout")
            ClickNode(window, page.Nodes(2))
            CType(Field(window, "EnableCheckBox"), CheckBox).Checked = False
            CType(Field(window, "LoggingCheckBox"), CheckBox).Checked = True
            ClickNode(window, page.Nodes(1))
            Dim delay As Timer = CType(Field(window, "DelayTimer"), Timer)
            Dim editButtons As ToolStripItem() = {"OpenToolButton", "SaveToolButton", "NewToolButton", "DeleteToolButton", "ToolbarButton", "SendToolButton"}.Select(Function(name) CType(Field(window, name), ToolStripItem)).ToArray()
            CType(Field(window, "PlayToolButton"), ToolStripItem).PerformClick()
            Assert.True(delay.Enabled)
            Assert.All(editButtons, Sub(button) Assert.False(button.Enabled))
            Assert.True(PumpUntil(Function() BoardImage(window) IsNot Nothing AndAlso CInt(Field(window, "_currentStep")) >= 3))
            Dim first As Bitmap = CType(BoardImage(window).Clone(), Bitmap)
            Dim firstStep As Integer = CInt(Field(window, "_currentStep"))
            Assert.True(PumpUntil(Function() CInt(Field(window, "_currentStep")) >= firstStep + 3))
            Assert.Equal(64, first.Width)
            Assert.False(Same(first, BoardImage(window)))
            Assert.True(LitIn(first, 0, 40))
            Assert.True(LitIn(first, 40, 52))
            Assert.True(LitIn(first, 52, 64))
            Assert.False(Same(first.Clone(New Rectangle(40, 0, 12, 16), first.PixelFormat), first.Clone(New Rectangle(52, 0, 12, 16), first.PixelFormat)))

            Click(window, "TogglePlayback")
            Assert.False(delay.Enabled)
            Assert.All(editButtons, Sub(button) Assert.True(button.Enabled))
            Assert.True(CType(Field(window, "TopMenuStrip"), Control).Enabled)
            Assert.True(CType(Field(window, "FooterPanel"), Control).Enabled)
            ' The editors show the selected (analogue) area again.
            Assert.Equal(2, CInt(Field(window, "_selectedSlot")))
            Assert.True(CType(Field(window, "EnableCheckBox"), CheckBox).Checked)
            Assert.False(CType(Field(window, "LoggingCheckBox"), CheckBox).Checked)
        End Using
    End Sub

    <Fact>
    Public Sub PlayShowsABoardWhoseRowsArePadded()
        ' Two modules of 25 pixels: rows of 150 bytes in a bitmap whose rows are 152 bytes apart.
        Using window As MainForm3 = NewWindowWithTextAndClock(2, "l" & ChrW(12), 0, 20)
            CType(Field(window, "_scaleX"), Short())(1) = 25
            SetEdges(window, 2, 40, 50)
            Invoke(window, "RefreshLayout")
            CType(Field(window, "PlayToolButton"), ToolStripItem).PerformClick()
            Assert.True(PumpUntil(Function() BoardImage(window) IsNot Nothing AndAlso BoardImage(window).Width = 50 AndAlso CInt(Field(window, "_currentStep")) >= 3))
            Dim board As Bitmap = CType(BoardImage(window).Clone(), Bitmap)
            Click(window, "TogglePlayback")
            ' The text area shows only the item's lime block on the page's red.
            For x As Integer = 0 To 39
                For y As Integer = 0 To board.Height - 1
                    Assert.Contains(board.GetPixel(x, y).ToArgb(), {Color.Red.ToArgb(), Color.Lime.ToArgb()})
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ZoomStepsTheBoardScaleAndStopsAtItsBounds()
        Using window As MainForm3 = NewWindowWithTextAndClock(2, "l" & ChrW(12))
            Dim board As Control = CType(Field(window, "ContentPanel"), Control)
            Dim level As Func(Of Integer) = Function() CType(Field(window, "_panelStates"), Byte())(1)
            Assert.Equal(2, level())
            Assert.Equal(128, board.Width)
            CType(Field(window, "StopToolButton"), ToolStripItem).PerformClick()
            Assert.Equal(3, level())
            Assert.Equal(192, board.Width)
            Assert.Equal(48, board.Height)
            For i As Integer = 1 To 10
                Click(window, "IncrementLevel")
            Next
            Assert.Equal(10, level())
            Assert.Equal(640, board.Width)
            CType(Field(window, "RefreshToolButton"), ToolStripItem).PerformClick()
            Assert.Equal(9, level())
            For i As Integer = 1 To 10
                Click(window, "DecrementLevel")
            Next
            Assert.Equal(1, level())
            Assert.Equal(64, board.Width)
            Assert.Equal(16, board.Height)
        End Using
    End Sub
End Class
