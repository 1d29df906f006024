Public Class ProjectTests
    ''' <summary>Answers the settings dialog with a panel size, as a user typing it and pressing OK.</summary>
    Private Shared Function PanelSize(ByVal width As Integer, ByVal height As Integer) As Action(Of Form)
        Return Sub(dialog As Form)
                   If TypeOf dialog Is SettingsDialog Then
                       CType(Field(dialog, "WidthNumeric"), NumericUpDown).Value = width
                       CType(Field(dialog, "HeightNumeric"), NumericUpDown).Value = height
                   End If
               End Sub
    End Function

    ''' <summary>New project at a typed path: the path's last separator token splits work folder and name.</summary>
    Private Shared Function NewProject(ByVal window As MainForm3, ByVal folder As String, ByVal width As Integer, ByVal height As Integer) As String
        Dim projectPath As String = folder & "workc" & "demo1.zal"
        Dim dialog As SaveFileDialog = CType(Field(window, "ExportDialog"), SaveFileDialog)
        Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK, 2, Sub(open As Form)
                                                                                 If TypeOf open Is SettingsDialog Then PanelSize(width, height)(open) Else TypeFileName(dialog, projectPath)
                                                                             End Sub)
        Click(window, "LoadProjectFile")
        Settle()
        Assert.Equal(2, answered.Count)
        Return projectPath
    End Function

    Private Shared Sub AddPanel(ByVal window As MainForm3, ByVal width As Integer, ByVal height As Integer)
        AnswerDialogs(DialogResult.OK, 1, PanelSize(width, height))
        Click(window, "AddPanel_Click")
        Settle()
    End Sub

    Private Shared Function PanelNodes(ByVal window As MainForm3) As List(Of String)
        Return CType(Field(window, "ContentTree"), TreeView).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name).ToList()
    End Function

    Private Shared Function Widths(ByVal window As MainForm3) As Short()
        Return CType(Field(window, "_cellWidths2"), Short())
    End Function

    <Fact>
    Public Sub NewProjectAddPanelSaveAndOpenAgain()
        Dim folder As String = NewTempFolder()
        Dim projectPath As String
        Dim textBounds, clockBounds As Rectangle
        Using window As New MainForm3()
            window.Show()
            projectPath = NewProject(window, folder, 4, 2)
            Assert.Equal(folder & "workc", Settings1.Default.WorkFolder)
            Assert.Equal("demo1.zal", Settings1.Default.nameled)
            Assert.True(CType(Field(window, "TreeGroupBox"), GroupBox).Enabled)
            ' Two pages from panel 1's menu; on page 1 a text area with two items and a clock area, moved and set to digital.
            Tree(window).SelectedNode = Tree(window).Nodes(0)
            Click(window, "AddPageNodes2")
            Tree(window).SelectedNode = Tree(window).Nodes(0)
            Click(window, "AddPageNodes2")
            Dim page As TreeNode = Tree(window).Nodes(0).Nodes(0)
            ClickNode(window, page)
            Tree(window).SelectedNode = page
            Click(window, "AddLeafNode")
            Tree(window).SelectedNode = page
            Click(window, "AddBranchNode")
            ClickNode(window, page.Nodes(0))
            MakeTextItem(window, "ONE", 3)
            MakeTextItem(window, "TWO", 3)
            Assert.Equal({"ONE", "TWO"}, ListedItems(window))
            ClickNode(window, page.Nodes(1))
            Spin(window, "PathSpin").Value = 40
            CType(Field(window, "EnableCheckBox"), CheckBox).Checked = False
            CType(Field(window, "LoggingCheckBox"), CheckBox).Checked = True
            ClickNode(window, page)
            textBounds = Box(window, "MainPreview").Bounds
            clockBounds = Box(window, "PreviewLarge").Bounds
            AddPanel(window, 128, 32)
            Assert.Equal({"0", "550"}, PanelNodes(window))
            Click(window, "OnSaveProjectClick")
            Assert.True(File.Exists(projectPath))
        End Using
        Using window As New MainForm3()
            window.Show()
            CType(Field(window, "ImportDialog"), OpenFileDialog).FileName = projectPath
            AnswerDialogs(DialogResult.OK)
            Click(window, "LoadSettingsFromFile")
            Settle()
            Assert.Equal({"0", "550"}, PanelNodes(window))
            Assert.Equal(4, Widths(window)(1))
            Assert.Equal(128, Widths(window)(2))
            Assert.Equal(32, CType(Field(window, "_cellHeights2"), Short())(2))
            Dim page As TreeNode = Tree(window).Nodes(0).Nodes(0)
            Assert.Equal({"1", "12"}, Tree(window).Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name).ToArray())
            Assert.Equal({"2", "3"}, page.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name).ToArray())
            Assert.Equal(textBounds, Box(window, "MainPreview").Bounds)
            Assert.Equal(clockBounds, Box(window, "PreviewLarge").Bounds)
            Assert.True(Box(window, "MainPreview").Visible And Box(window, "PreviewLarge").Visible)
            ClickNode(window, page.Nodes(1))
            Assert.Equal(40D, Spin(window, "PathSpin").Value)
            Assert.True(CType(Field(window, "LoggingCheckBox"), CheckBox).Checked)
            Assert.False(CType(Field(window, "EnableCheckBox"), CheckBox).Checked)
            ClickNode(window, page.Nodes(0))
            Assert.Equal({"ONE", "TWO"}, ListedItems(window))
        End Using
    End Sub

    <Fact>
    Public Sub AddPanelWithNoProjectAsksForThePathFirst()
        Dim folder As String = NewTempFolder()
        Using window As New MainForm3()
            window.Show()
            PumpUntil(Function() Not CType(Field(window, "StatusTimer"), Timer).Enabled AndAlso Not CType(Field(window, "PollTimer"), Timer).Enabled)
            Dim dialog As SaveFileDialog = CType(Field(window, "ExportDialog"), SaveFileDialog)
            AnswerDialogs(DialogResult.OK, 2, Sub(open As Form)
                                                  If TypeOf open Is SettingsDialog Then PanelSize(4, 2)(open) Else TypeFileName(dialog, folder & "workcdemo2.zal")
                                              End Sub)
            Click(window, "AddPanel_Click")
            Settle()
            Assert.Equal({"0"}, PanelNodes(window))
            Assert.Equal(folder & "workc", Settings1.Default.WorkFolder)
        End Using
    End Sub

    <Fact>
    Public Sub CancelledSettingsChangeNothing()
        Dim folder As String = NewTempFolder()
        Using window As New MainForm3()
            window.Show()
            NewProject(window, folder, 96, 16)
            AnswerDialogs(DialogResult.Cancel, 1, PanelSize(200, 50))
            Click(window, "AddPanel_Click")
            Settle()
            Assert.Equal({"0"}, PanelNodes(window))
            AnswerDialogs(DialogResult.Cancel, 1, PanelSize(200, 50))
            Click(window, "OnConfigureClick")
            Settle()
            Assert.Equal(96, Widths(window)(1))
            ' With a second panel current, a cancelled add leaves it current.
            AddPanel(window, 128, 32)
            ClickNode(window, Tree(window).Nodes(1))
            Assert.Equal(2, CInt(Field(window, "panel")))
            AnswerDialogs(DialogResult.Cancel, 1, PanelSize(200, 50))
            Click(window, "AddPanel_Click")
            Settle()
            Assert.Equal({"0", "550"}, PanelNodes(window))
            Assert.Equal(2, CInt(Field(window, "panel")))
        End Using
    End Sub

    <Fact>
    Public Sub PanelSettingsChangeTheSize()
        Dim folder As String = NewTempFolder()
        Using window As New MainForm3()
            window.Show()
            NewProject(window, folder, 96, 16)
            AnswerDialogs(DialogResult.OK, 1, PanelSize(64, 32))
            Click(window, "OnConfigureClick")
            Settle()
            Assert.Equal(64, Widths(window)(1))
        End Using
    End Sub

    <Fact>
    Public Sub DeletePanelRemovesIt()
        Dim folder As String = NewTempFolder()
        Using window As New MainForm3()
            window.Show()
            NewProject(window, folder, 96, 16)
            AddPanel(window, 128, 32)
            Dim tree As TreeView = CType(Field(window, "ContentTree"), TreeView)
            SetField(window, "panel", 2)
            ' With no node selected nothing is deleted.
            tree.SelectedNode = Nothing
            Click(window, "DeleteSheet")
            Assert.Equal({"0", "550"}, PanelNodes(window))
            Assert.True(CType(Field(window, "_boolRowFlags"), Boolean())(2))
            ' The current page steps back by one.
            tree.SelectedNode = tree.Nodes(1)
            SetField(window, "_currentPage2", 3)
            Click(window, "DeleteSheet")
            Assert.Equal({"0"}, PanelNodes(window))
            Assert.False(CType(Field(window, "_boolRowFlags"), Boolean())(2))
            Assert.Equal(2, CInt(Field(window, "_currentPage2")))
        End Using
    End Sub

    <Fact>
    Public Sub ExitSavesTheProjectAndCloses()
        Dim folder As String = NewTempFolder()
        Using window As New MainForm3()
            window.Show()
            Dim projectPath As String = NewProject(window, folder, 96, 16)
            File.Delete(projectPath)
            Click(window, "ExitButtonClick")
            Assert.True(File.Exists(projectPath))
            Assert.True(window.IsDisposed Or Not window.Visible)
        End Using
    End Sub
End Class
