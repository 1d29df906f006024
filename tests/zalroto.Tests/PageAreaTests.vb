Imports System.Drawing.Imaging

''' <summary>
''' A window with panel 1 set up the way AddPanel_Click leaves it after the panel settings dialog
''' (8 × 8 modules of 32 × 16, so a board of 256 × 128 pixels shown at zoom 2), and the tree
''' clicks and waits the tests below share.
''' </summary>
Friend Module PanelSetup
    Public Function NewWindowWithPanel(ByVal colorTone As Short) As MainForm3
        Dim window As New MainForm3()
        ' The form leaves its timers running when it is disposed; a test's window must not tick on.
        AddHandler window.Disposed, Sub() CType(Field(window, "_components"), IDisposable).Dispose()
        window.Show()
        ' Start-up ends when StatusTimer and PollTimer have run and switched themselves off.
        PumpUntil(Function() Not CType(Field(window, "StatusTimer"), Timer).Enabled AndAlso Not CType(Field(window, "PollTimer"), Timer).Enabled)
        CType(Field(window, "_cellWidths2"), Short())(1) = 8
        CType(Field(window, "_cellHeights2"), Short())(1) = 8
        CType(Field(window, "_scaleX"), Short())(1) = 32
        CType(Field(window, "_scaleY"), Short())(1) = 16
        CType(Field(window, "_colorTones"), Short())(1) = colorTone
        CType(Field(window, "_boolRowFlags"), Boolean())(1) = True
        Tree(window).Nodes.Clear()
        Invoke(window, "BuildNodeIndexes")
        Invoke(window, "BuildTreeNodes")
        Invoke(window, "SaveCurrentSheet")
        Invoke(window, "LoadTileState")
        Invoke(window, "RefreshLayout")
        Return window
    End Function

    ''' <summary>Panel 1 with page 1 added from the toolbar, the page selected.</summary>
    Public Function NewWindowWithEmptyPage(ByVal colorTone As Short) As MainForm3
        Dim window As MainForm3 = NewWindowWithPanel(colorTone)
        Tree(window).SelectedNode = Tree(window).Nodes(0)
        Click(window, "AddPageNodes")
        ClickNode(window, Tree(window).Nodes(0).Nodes(0))
        Return window
    End Function

    Public Function Tree(ByVal window As MainForm3) As TreeView
        Return CType(Field(window, "ContentTree"), TreeView)
    End Function

    Public Sub ClickNode(ByVal window As MainForm3, ByVal node As TreeNode)
        Invoke(window, "OnTreeNodeMouseClick", Tree(window), New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
    End Sub

    Public Function Box(ByVal window As MainForm3, ByVal name As String) As Control
        Return CType(Field(window, name), Control)
    End Function

    Public Function Spin(ByVal window As MainForm3, ByVal name As String) As NumericUpDown
        Return CType(Field(window, name), NumericUpDown)
    End Function

    Public Function Edge(ByVal window As MainForm3, ByVal name As String, ByVal slot As Integer) As Short
        Return CType(Field(window, name), Short(,,))(1, 1, slot)
    End Function

    ''' <summary>A pixel of the board image the canvas shows (the whole board, 256 × 128), or -1 before there is one.</summary>
    Public Function CanvasPixel(ByVal window As MainForm3, ByVal x As Integer, ByVal y As Integer) As Integer
        Dim image As Bitmap = CType(CType(Field(window, "PointerPictureBox"), PictureBox).Image, Bitmap)
        If image Is Nothing OrElse image.Width <> 256 Then Return -1
        Return image.GetPixel(x, y).ToArgb()
    End Function

    Public Sub Press(ByVal window As MainForm3, ByVal handler As String, ByVal sender As Control, ByVal x As Integer, ByVal y As Integer)
        Invoke(window, handler, sender, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    ''' <summary>Lets the timers run until the condition holds or the seconds run out.</summary>
    Public Function PumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 5) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return condition()
    End Function
End Module

Public Class PageAreaTests
    <Fact>
    Public Sub TwoPagesAreAddedAndOneDeleted()
        Using window As MainForm3 = NewWindowWithPanel(0)
            Dim used As Boolean(,) = CType(Field(window, "_cellUsed"), Boolean(,))
            ' The toolbar's new page, then the panel node's menu.
            Tree(window).SelectedNode = Tree(window).Nodes(0)
            Click(window, "AddPageNodes")
            Assert.Equal(1, CInt(Field(window, "_currentPage2")))
            Assert.Same(Tree(window).Nodes(0).Nodes(0), Tree(window).SelectedNode)
            Tree(window).SelectedNode = Tree(window).Nodes(0)
            Click(window, "AddPageNodes2")
            Assert.Equal(2, Tree(window).Nodes(0).Nodes.Count)
            Assert.True(used(1, 1) And used(1, 2))
            ' Delete page 2 from its menu, answering the confirmation.
            ClickNode(window, Tree(window).Nodes(0).Nodes(1))
            Assert.Equal(2, CInt(Field(window, "_currentPage2")))
            Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK)
            Click(window, "DeleteSelectedPage")
            Assert.Equal(1, answered.Count)
            Assert.Equal(1, Tree(window).Nodes.Count)
            Assert.Equal(1, Tree(window).Nodes(0).Nodes.Count)
            Assert.True(used(1, 1))
            Assert.False(used(1, 2))
        End Using
    End Sub

    <Fact>
    Public Sub PageBackgroundColourThenImageShowsOnTheCanvas()
        Using window As MainForm3 = NewWindowWithEmptyPage(0)
            ' Colour: the colour radio is on; a click on its palette strip picks the colour. The box
            ' shown is larger than its 192 × 24 image: its bottom middle, then its right end.
            Dim strip As PictureBox = CType(Field(window, "BackgroundColorBox"), PictureBox)
            Assert.True(Box(window, "BackgroundColorGroupBox").Enabled)
            Press(window, "PickColorFromImage", strip, strip.Width \ 2, strip.Height - 1)
            Dim picked As Color = CType(strip.Image, Bitmap).GetPixel(96, 23)
            Assert.True(PumpUntil(Function() CanvasPixel(window, 128, 64) = picked.ToArgb()))
            Press(window, "PickColorFromImage", strip, strip.Width - 1, strip.Height - 1)
            picked = CType(strip.Image, Bitmap).GetPixel(191, 23)
            Assert.True(PumpUntil(Function() CanvasPixel(window, 128, 64) = picked.ToArgb()))
            ' Image file: the image radio, then the file chosen with its browse button.
            Dim file As String = NewTempFolder() & "back.png"
            Using image As New Bitmap(64, 32, PixelFormat.Format24bppRgb)
                Using g As Graphics = Graphics.FromImage(image)
                    g.Clear(Color.Blue)
                End Using
                image.Save(file, ImageFormat.Png)
            End Using
            CType(Field(window, "BackgroundRadio2"), RadioButton).Checked = True
            Assert.True(Box(window, "BackgroundPathTextBox").Enabled)
            Assert.False(Box(window, "BackgroundColorGroupBox").Enabled)
            AnswerDialogs(DialogResult.OK, 1, Sub(form) TypeFileName(CType(Field(window, "FileOpenDialog"), FileDialog), file))
            Click(window, "BrowseFile")
            Assert.Equal(file, Box(window, "BackgroundPathTextBox").Text)
            Assert.True(PumpUntil(Function() CanvasPixel(window, 128, 64) = Color.Blue.ToArgb()))
            Assert.Equal(file, CType(Field(window, "_captionTexts"), String(,,))(1, 1, 1))
            Assert.True(CType(Field(window, "_boolGrid21"), Boolean(,,))(1, 1, 1))
            Assert.False(CType(Field(window, "_boolGrid20"), Boolean(,,))(1, 1, 1))
        End Using
    End Sub

    <Fact>
    Public Sub PageBorderColourShowsOnTheCanvas()
        Using window As MainForm3 = NewWindowWithEmptyPage(0)
            ' No pattern chosen: the border colour group is usable and its strip picks the colour.
            Assert.True(PumpUntil(Function() Box(window, "BackColorGroupBox").Enabled))
            Dim strip As PictureBox = CType(Field(window, "BackColorBox"), PictureBox)
            Press(window, "PickColorFromPreview", strip, strip.Width \ 2, strip.Height - 1)
            Dim picked As Integer = CType(strip.Image, Bitmap).GetPixel(96, 23).ToArgb()
            Assert.True(PumpUntil(Function() CanvasPixel(window, 0, 0) = picked AndAlso CanvasPixel(window, 255, 127) = picked))
            Assert.Equal(picked, CanvasPixel(window, 0, 64))
            Assert.NotEqual(picked, CanvasPixel(window, 128, 64))
        End Using
    End Sub

    <Fact>
    Public Sub PageAnimatedBackgroundPlaysOverAndOver()
        Using window As MainForm3 = NewWindowWithEmptyPage(0)
            ' A set of three frames where the program looks for them, named as RenderPreviewImages names them.
            Dim name As String = Guid.NewGuid().ToString("N")
            Dim colours As Color() = {Color.Red, Color.Lime, Color.Blue}
            Dim frames As New List(Of String)
            Try
                For n As Integer = 1 To 3
                    frames.Add(Application.StartupPath & ChrW(16) & "^QVR^KVPQ" & ChrW(16) & name & ChrW(16) & n & ChrW(17) & "]RO")
                    Using image As New Bitmap(64, 32, PixelFormat.Format24bppRgb)
                        Using g As Graphics = Graphics.FromImage(image)
                            g.Clear(colours(n - 1))
                        End Using
                        image.Save(frames(n - 1), ImageFormat.Png)
                    End Using
                Next
                CType(Field(window, "BackgroundRadio3"), RadioButton).Checked = True
                Box(window, "BackgroundComboBox").Text = name
                ' After the last frame the first one shows again, and so on.
                For Each colour As Color In {Color.Red, Color.Lime, Color.Blue, Color.Red, Color.Lime, Color.Blue}
                    Assert.True(PumpUntil(Function() CanvasPixel(window, 128, 64) = colour.ToArgb()))
                Next
            Finally
                frames.ForEach(Sub(frame) File.Delete(frame))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ScheduleAndSpeedControlsBecomeUsable()
        Using window As MainForm3 = NewWindowWithEmptyPage(0)
            For n As Integer = 1 To 3
                Dim check As CheckBox = CType(Field(window, "PeriodCheck" & n), CheckBox)
                Assert.False(Box(window, "PeriodStart" & n).Enabled)
                check.Checked = True
                Assert.True(Box(window, "PeriodStart" & n).Enabled And Box(window, "PeriodEnd" & n).Enabled)
                check.Checked = False
                Assert.False(Box(window, "PeriodEnd" & n).Enabled)
            Next
            Assert.False(Box(window, "SpeedScheduleGroupBox").Enabled)
            CType(Field(window, "VariableSpeedRadio"), RadioButton).Checked = True
            Assert.True(Box(window, "SpeedScheduleGroupBox").Enabled)
            CType(Field(window, "FixedSpeedRadio"), RadioButton).Checked = True
            Assert.False(Box(window, "SpeedScheduleGroupBox").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AreasAreAddedSelectedMovedSizedAndDeleted()
        Using window As MainForm3 = NewWindowWithEmptyPage(0)
            Dim page As TreeNode = Tree(window).Nodes(0).Nodes(0)
            Dim kinds As Byte(,,) = CType(Field(window, "_cellKinds"), Byte(,,))
            ' Add a text area and a clock area from the page node's menu.
            Tree(window).SelectedNode = page
            Click(window, "AddLeafNode")
            Tree(window).SelectedNode = page
            Click(window, "AddBranchNode")
            Assert.Equal(1, kinds(1, 1, 1))
            Assert.Equal(2, kinds(1, 1, 2))
            Assert.Equal(2, page.Nodes.Count)
            Dim text As Control = Box(window, "MainPreview")
            Dim clock As Control = Box(window, "PreviewLarge")
            Assert.True(text.Visible And clock.Visible)

            ' Select each in the tree: the matching editor shows and the spins hold its edges.
            ClickNode(window, page.Nodes(0))
            Assert.True(Box(window, "ListPageGroupBox").Visible)
            Assert.False(Box(window, "PreviewGroupBox").Visible)
            Assert.Equal(CDec(Edge(window, "_rightEdge", 1) - Edge(window, "_leftEdge", 1)), Spin(window, "TimeoutSpin").Value)
            ClickNode(window, page.Nodes(1))
            Assert.True(Box(window, "PreviewGroupBox").Visible)
            Assert.False(Box(window, "ListPageGroupBox").Visible)
            Assert.Equal(CDec(Edge(window, "_leftEdge", 2)), Spin(window, "PathSpin").Value)

            ' Move the text area with the mouse: a click selects it, then press inside it and drag right.
            Dim left As Short = Edge(window, "_leftEdge", 1)
            Dim x As Integer = text.Width \ 2, y As Integer = text.Height \ 2
            Press(window, "MainPreview_MouseDown", text, x, y)
            Press(window, "MainPreview_MouseUp", text, x, y)
            Assert.True(Box(window, "ListPageGroupBox").Visible)
            Press(window, "OnEditorMouseMove", text, x, y)
            Press(window, "MainPreview_MouseDown", text, x, y)
            For i As Integer = 1 To 5
                Press(window, "OnEditorMouseMove", text, x + 20, y)
            Next
            Press(window, "MainPreview_MouseUp", text, x + 20, y)
            Assert.Equal(left + 5, Edge(window, "_leftEdge", 1))
            Assert.Equal((left + 5) * 2, text.Left)

            ' Size the text area with its width spin: the box follows.
            Spin(window, "TimeoutSpin").Value = 30
            Assert.Equal(left + 5 + 30, Edge(window, "_rightEdge", 1))
            Assert.Equal(60, text.Width)

            ' Move and size the clock area with its spins.
            ClickNode(window, page.Nodes(1))
            Dim clockWidth As Integer = Edge(window, "_rightEdge", 2) - Edge(window, "_leftEdge", 2)
            Spin(window, "PathSpin").Value = 120
            Spin(window, "PrefixSpin").Value = 40
            Assert.Equal(120, Edge(window, "_leftEdge", 2))
            Assert.Equal(120 + clockWidth, Edge(window, "_rightEdge", 2))
            Assert.Equal(40, Edge(window, "_bottomEdge", 2) - Edge(window, "_originY", 2))
            Assert.Equal(240, clock.Left)
            Assert.Equal(80, clock.Height)

            ' Delete the clock area from its menu.
            Tree(window).SelectedNode = page.Nodes(1)
            Click(window, "ClearSlotAndRemoveNode")
            Assert.Equal(0, kinds(1, 1, 2))
            Assert.Equal(1, page.Nodes.Count)
            Assert.False(clock.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AFullPageRefusesAnotherAreaAndKeepsItsTenth()
        Using window As MainForm3 = NewWindowWithEmptyPage(0)
            Dim page As TreeNode = Tree(window).Nodes(0).Nodes(0)
            For i As Integer = 1 To 10
                Tree(window).SelectedNode = page
                Click(window, "AddLeafNode")
            Next
            Dim tenth As Bitmap() = CType(Field(window, "Slot10Images"), Bitmap())
            Dim images As Bitmap() = {tenth(1), tenth(2)}
            Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK)
            Tree(window).SelectedNode = page
            Click(window, "AddBranchNode")
            Assert.Equal(1, answered.Count)
            Assert.Equal(10, page.Nodes.Count)
            Assert.Same(images(0), tenth(1))
            Assert.Same(images(1), tenth(2))
        End Using
    End Sub

    <Fact>
    Public Sub SpinValuesOffTheBoardAreRefused()
        Using window As MainForm3 = NewWindowWithEmptyPage(0)
            Dim page As TreeNode = Tree(window).Nodes(0).Nodes(0)
            Tree(window).SelectedNode = page
            Click(window, "AddLeafNode")
            ClickNode(window, page.Nodes(0))
            Dim text As Control = Box(window, "MainPreview")
            Dim width As Integer = Edge(window, "_rightEdge", 1) - Edge(window, "_leftEdge", 1)
            ' A width that runs off the 256-pixel board goes back to the area's width.
            Spin(window, "TimeoutSpin").Value = 1000
            Assert.Equal(CDec(width), Spin(window, "TimeoutSpin").Value)
            Assert.Equal(width, Edge(window, "_rightEdge", 1) - Edge(window, "_leftEdge", 1))
            Assert.Equal(width * 2, text.Width)
            ' An X past the board is pulled back to the last X where the area still fits.
            Spin(window, "LimitSpin").Value = 250
            Assert.Equal(CDec(256 - width), Spin(window, "LimitSpin").Value)
            Assert.Equal(256 - width, Edge(window, "_leftEdge", 1))
            Assert.Equal(256, Edge(window, "_rightEdge", 1))
            Assert.Equal((256 - width) * 2, text.Left)
            ' A width under the smallest (9) comes back as 8 and leaves the area as it was.
            Spin(window, "TimeoutSpin").Value = 3
            Assert.Equal(8D, Spin(window, "TimeoutSpin").Value)
            Assert.Equal(width, Edge(window, "_rightEdge", 1) - Edge(window, "_leftEdge", 1))
            ' A value outside the spin's own range is refused by the control.
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() Spin(window, "CountSpin").Value = -1)
            Assert.Equal(0, Edge(window, "_originY", 1))
        End Using
    End Sub

    <Fact>
    Public Sub DraggedEdgesStopAtTheBoardsEdges()
        Using window As MainForm3 = NewWindowWithEmptyPage(0)
            ' A board of 4 × 2 modules of 32 × 16: 128 × 32 pixels.
            CType(Field(window, "_cellWidths2"), Short())(1) = 4
            CType(Field(window, "_cellHeights2"), Short())(1) = 2
            Invoke(window, "RefreshLayout")
            Dim page As TreeNode = Tree(window).Nodes(0).Nodes(0)
            Tree(window).SelectedNode = page
            Click(window, "AddLeafNode")
            ClickNode(window, page.Nodes(0))
            Dim text As Control = Box(window, "MainPreview")
            ' Press on an edge and drag it far out: right, then down.
            Dim drag = Sub(x As Integer, y As Integer, toX As Integer, toY As Integer)
                           Press(window, "OnEditorMouseMove", text, x, y)
                           Press(window, "MainPreview_MouseDown", text, x, y)
                           Press(window, "OnEditorMouseMove", text, toX, toY)
                           Press(window, "MainPreview_MouseUp", text, toX, toY)
                       End Sub
            drag(text.Width - 1, text.Height \ 2, 2000, text.Height \ 2)
            Assert.Equal(128, Edge(window, "_rightEdge", 1))
            drag(text.Width \ 2, text.Height - 1, text.Width \ 2, 2000)
            Assert.Equal(32, Edge(window, "_bottomEdge", 1))
            ' A spin change afterwards is taken.
            Spin(window, "TimeoutSpin").Value = 30
            Assert.Equal(Edge(window, "_leftEdge", 1) + 30, Edge(window, "_rightEdge", 1))
            ' The left and top edges follow a drag of several units in one move, in the text area and in a clock area.
            Dim scale As Integer = CInt(Field(window, "_scaleX2"))
            drag(0, text.Height \ 2, 10 * scale, text.Height \ 2)
            Assert.Equal(10, Edge(window, "_leftEdge", 1))
            drag(text.Width \ 2, 0, text.Width \ 2, 5 * scale)
            Assert.Equal(5, Edge(window, "_originY", 1))
            Tree(window).SelectedNode = page
            Click(window, "AddBranchNode")
            SetEdges(window, 2, 40, 100)
            Invoke(window, "RefreshLayout")
            ClickNode(window, page.Nodes(1))
            Dim clock As Control = Box(window, "PreviewLarge")
            Press(window, "OnHandleAMouseMove", clock, 0, clock.Height \ 2)
            Press(window, "OnPart2MouseDown", clock, 0, clock.Height \ 2)
            Press(window, "OnHandleAMouseMove", clock, -12 * scale, clock.Height \ 2)
            Press(window, "OnHandleAMouseUp", clock, -12 * scale, clock.Height \ 2)
            Assert.Equal(28, Edge(window, "_leftEdge", 2))
        End Using
    End Sub
End Class
