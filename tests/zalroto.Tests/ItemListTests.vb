Imports System.Drawing.Imaging

''' <summary>
''' The text area's item list (ListPageGroupBox): new items from the two editors and the import,
''' move up and down, delete, the item properties and the area box playing the items. The list's
''' buttons are pressed as a user presses them; the files checked are those ScanSavedFiles reads.
''' </summary>
Public Class ItemListTests
    Private Shared Function ListButton(ByVal window As MainForm3, ByVal name As String) As Button
        Return CType(Field(window, name), Button)
    End Function

    ''' <summary>A one-colour picture file named after its colour, in a folder of its own.</summary>
    Private Shared Function Picture(ByVal colour As Color) As String
        Dim file As String = NewTempFolder() & colour.Name & ".png"
        Using image As New Bitmap(40, 20, PixelFormat.Format24bppRgb)
            Using g As Graphics = Graphics.FromImage(image)
                g.Clear(colour)
            End Using
            image.Save(file, ImageFormat.Png)
        End Using
        Return file
    End Function

    ''' <summary>Import: the area's third button asks for the file, then PreviewForm shows it and OK saves it.</summary>
    Private Shared Sub Import(ByVal window As MainForm3, ByVal colour As Color)
        CType(Field(window, "FontFileDialog"), OpenFileDialog).FileName = Picture(colour)
        Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK, 2)
        ListButton(window, "ApplyButton2").PerformClick()
        Assert.Equal(2, answered.Count)
    End Sub

    Private Shared Sub SelectItem(ByVal window As MainForm3, ByVal index As Integer)
        ItemList(window).SelectedIndex = index
        Invoke(window, "SelectListItem", ItemList(window), New MouseEventArgs(MouseButtons.Left, 1, 5, 5 + 13 * index, 0))
    End Sub

    ''' <summary>Presses a move button once it is usable again (PollTimer2 gives it back a second after a move).</summary>
    Private Shared Sub Press(ByVal window As MainForm3, ByVal name As String)
        Assert.True(RunUntil(Function() ListButton(window, name).Enabled))
        ListButton(window, name).PerformClick()
    End Sub

    Private Shared Function FirstFrameColour(ByVal window As MainForm3, ByVal n As Integer) As Integer
        Using frame As New Bitmap(ItemFrame(window, n, 1))
            Return frame.GetPixel(2, 2).ToArgb()
        End Using
    End Function

    <Fact>
    Public Sub TextAnimationAndImportedItemsAreListedInOrder()
        Using window As MainForm3 = NewTextAreaWindow()
            MakeTextItem(window, "HELLO", 3)
            Assert.Equal({"HELLO"}, ListedItems(window))
            MakeAnimationItem(window, "WAVE", 205)
            Assert.Equal({"HELLO", "WAVE"}, ListedItems(window))
            Import(window, Color.Red)
            Assert.Equal({"HELLO", "WAVE", "Red"}, ListedItems(window))
            For n As Integer = 1 To 3
                Assert.True(File.Exists(ItemFrame(window, n, 1)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub MovingItemsUpAndDownChangesTheOrderShownAndOnDisk()
        Using window As MainForm3 = NewTextAreaWindow()
            Import(window, Color.Red)
            Import(window, Color.Lime)
            Import(window, Color.Blue)
            Assert.Equal({"Red", "Lime", "Blue"}, ListedItems(window))
            ' The last one up: it stays selected in its new place.
            SelectItem(window, 2)
            Press(window, "ResetButton")
            Assert.Equal({"Red", "Blue", "Lime"}, ListedItems(window))
            Assert.Equal(1, ItemList(window).SelectedIndex)
            Assert.Equal(Color.Blue.ToArgb(), FirstFrameColour(window, 2))
            Assert.Equal(Color.Lime.ToArgb(), FirstFrameColour(window, 3))
            ' The first one down.
            SelectItem(window, 0)
            Press(window, "BrowseButton2")
            Assert.Equal({"Blue", "Red", "Lime"}, ListedItems(window))
            Assert.Equal(1, ItemList(window).SelectedIndex)
            Assert.Equal(Color.Blue.ToArgb(), FirstFrameColour(window, 1))
            Assert.Equal(Color.Red.ToArgb(), FirstFrameColour(window, 2))
            Assert.Equal("Blue", File.ReadAllLines(ItemCaption(window, 1))(0))
            ' Each header keeps its three lines (width, height, frame count).
            For n As Integer = 1 To 3
                Assert.Equal(3, File.ReadAllLines(ItemHeader(window, n)).Length)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub DeletingAnItemRemovesItFromTheListAndTheDisk()
        Using window As MainForm3 = NewTextAreaWindow()
            Import(window, Color.Red)
            Import(window, Color.Lime)
            Import(window, Color.Blue)
            SelectItem(window, 1)
            Assert.True(ListButton(window, "BrowseButton").Enabled)
            Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK)
            ListButton(window, "BrowseButton").PerformClick()
            Assert.Equal(1, answered.Count)
            Assert.Equal({"Red", "Blue"}, ListedItems(window))
            Assert.False(File.Exists(ItemHeader(window, 2)))
            Assert.False(File.Exists(ItemFrame(window, 2, 1)))
            Assert.True(File.Exists(ItemFrame(window, 1, 1)) And File.Exists(ItemFrame(window, 3, 1)))
            ' The item now second (file 3) moved down: its place is no longer its number, so the move is refused whole and reported.
            SelectItem(window, 1)
            answered = AnswerDialogs(DialogResult.OK)
            Press(window, "BrowseButton2")
            Assert.Equal(1, answered.Count)
            Assert.Equal({"Red", "Blue"}, ListedItems(window))
            Assert.False(File.Exists(ItemFrame(window, 2, 1)))
            Assert.Equal(Color.Blue.ToArgb(), FirstFrameColour(window, 3))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteWithNothingSelectedDoesNothing()
        Using window As MainForm3 = NewTextAreaWindow()
            Assert.False(ListButton(window, "BrowseButton").Enabled)
            Import(window, Color.Red)
            SelectItem(window, 0)
            ' A new item rescans the list: nothing is selected any more.
            Import(window, Color.Blue)
            Assert.Equal(-1, ItemList(window).SelectedIndex)
            Assert.False(ListButton(window, "BrowseButton").Enabled)
            ListButton(window, "BrowseButton").PerformClick()
            Application.DoEvents()
            Assert.Equal({"Red", "Blue"}, ListedItems(window))
            Assert.True(File.Exists(ItemHeader(window, 1)) And File.Exists(ItemHeader(window, 2)))
        End Using
    End Sub

    <Fact>
    Public Sub ChangingTheSpeedChangesTheAreasFrameInterval()
        Using window As MainForm3 = NewTextAreaWindow()
            Dim speed As ComboBox = CType(Field(window, "SizeComboBox"), ComboBox)
            Dim timer As Timer = CType(Field(window, "AnimationTimer"), Timer)
            Assert.Equal(11, speed.Items.Count)
            speed.SelectedIndex = 0
            Assert.Equal(16, timer.Interval)
            speed.SelectedIndex = 5
            Assert.Equal(100, timer.Interval)
            speed.SelectedIndex = 10
            Assert.Equal(180, timer.Interval)
            Assert.Equal("1", CType(Field(window, "IndexLabel"), Label).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ItemPropertiesAreStoredAndComeBackWithTheArea()
        Using window As MainForm3 = NewTextAreaWindow()
            CType(Field(window, "LoopCheckBox"), CheckBox).Checked = True
            CType(Field(window, "VerboseCheck"), CheckBox).Checked = True
            CType(Field(window, "AutoSaveCheck"), CheckBox).Checked = True
            CType(Field(window, "ZoomTrack"), TrackBar).Value = 22
            Assert.True(CType(Field(window, "_activeFlags"), Boolean(,,))(1, 1, 1))
            Assert.True(CType(Field(window, "_boolGrid01"), Boolean(,,))(1, 1, 1))
            Assert.True(CType(Field(window, "_qwChecked"), Boolean(,))(1, 1))
            Assert.Equal(22S, CType(Field(window, "_omValues"), Short(,))(1, 1))
            ' Other values in the boxes, then the area chosen again in the tree.
            CType(Field(window, "AutoSaveCheck"), CheckBox).Checked = False
            CType(Field(window, "ZoomTrack"), TrackBar).Value = 5
            CType(Field(window, "_qwChecked"), Boolean(,))(1, 1) = True
            CType(Field(window, "_omValues"), Short(,))(1, 1) = 22
            Dim tree As TreeView = CType(Field(window, "ContentTree"), TreeView)
            Invoke(window, "OnTreeNodeMouseClick", tree, New TreeNodeMouseClickEventArgs(tree.Nodes(0).Nodes(0).Nodes(0), MouseButtons.Left, 1, 0, 0))
            Assert.True(CType(Field(window, "AutoSaveCheck"), CheckBox).Checked)
            Assert.Equal(22, CType(Field(window, "ZoomTrack"), TrackBar).Value)
        End Using
    End Sub

    <Fact>
    Public Sub TheAreaBoxPlaysItsItems()
        Using window As MainForm3 = NewTextAreaWindow()
            Import(window, Color.Red)
            Import(window, Color.Blue)
            Dim box As PictureBox = CType(Field(window, "MainPreview"), PictureBox)
            Dim shows As Func(Of Color, Boolean) = Function(c) box.Image IsNot Nothing AndAlso CType(box.Image, Bitmap).GetPixel(2, 2).ToArgb() = c.ToArgb()
            Assert.True(CType(Field(window, "AnimationTimer"), Timer).Enabled)
            Assert.True(RunUntil(Function() shows(Color.Red)))
            Assert.True(RunUntil(Function() shows(Color.Blue)))
            Assert.True(RunUntil(Function() shows(Color.Red)))
        End Using
    End Sub
End Class
