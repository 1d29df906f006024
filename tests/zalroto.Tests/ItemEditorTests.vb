''' <summary>
''' Panel 1, page 1 and a text area (area 1, selected), as the panel settings dialog and the
''' tree's menus leave them, with the project (Settings1.WorkFolder, namfold and the window's
''' work field) in a new temp folder; and the two item editors driven as their openers show them.
''' </summary>
Friend Module TextAreaSetup
    Public Function NewTextAreaWindow() As MainForm3
        Dim folder As String = NewTempFolder()
        Settings1.Default.WorkFolder = folder
        Settings1.Default.namfold = "show"
        Dim window As New MainForm3()
        window.Show()
        Application.DoEvents()
        SetField(window, "work", folder)
        ' Panel 1 as AddPanel_Click leaves it after its dialog: 8 x 8 modules of 32 x 16.
        CType(Field(window, "_cellWidths2"), Short())(1) = 8
        CType(Field(window, "_cellHeights2"), Short())(1) = 8
        CType(Field(window, "_scaleX"), Short())(1) = 32
        CType(Field(window, "_scaleY"), Short())(1) = 16
        CType(Field(window, "_boolRowFlags"), Boolean())(1) = True
        Dim tree As TreeView = CType(Field(window, "ContentTree"), TreeView)
        tree.Nodes.Clear()
        Invoke(window, "BuildNodeIndexes")
        Invoke(window, "BuildTreeNodes")
        Invoke(window, "SaveCurrentSheet")
        Invoke(window, "LoadTileState")
        Invoke(window, "RefreshLayout")
        ' Page 1 from the toolbar, then a text area from the page's menu, selected in the tree.
        tree.SelectedNode = tree.Nodes(0)
        Click(window, "AddPageNodes")
        Dim page As TreeNode = tree.Nodes(0).Nodes(0)
        Invoke(window, "OnTreeNodeMouseClick", tree, New TreeNodeMouseClickEventArgs(page, MouseButtons.Left, 1, 0, 0))
        tree.SelectedNode = page
        Click(window, "AddLeafNode")
        Invoke(window, "OnTreeNodeMouseClick", tree, New TreeNodeMouseClickEventArgs(page.Nodes(0), MouseButtons.Left, 1, 0, 0))
        Return window
    End Function

    ''' <summary>Lets the program's timers run until the condition holds or the seconds run out.</summary>
    Public Function RunUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return condition()
    End Function

    Public Function ItemList(ByVal window As MainForm3) As ListBox
        Return CType(Field(window, "ItemsListBox"), ListBox)
    End Function

    Public Function ListedItems(ByVal window As MainForm3) As String()
        Return ItemList(window).Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
    End Function

    ''' <summary>The header of item number n of area 1 on panel 1, page 1, as ScanSavedFiles looks for it (hidden tokens as they are).</summary>
    Public Function ItemHeader(ByVal window As MainForm3, ByVal n As Integer) As String
        Return CStr(Field(window, "work")) & "show" & "cO^QZS1c1c1c" & n & ChrW(17) & "KGK"
    End Function

    Public Function ItemCaption(ByVal window As MainForm3, ByVal n As Integer) As String
        Return CStr(Field(window, "work")) & "show" & "cO^QZS1c1c1ck" & n & ChrW(17) & "KGK"
    End Function

    Public Function ItemFrame(ByVal window As MainForm3, ByVal n As Integer, ByVal frame As Integer) As String
        Return CStr(Field(window, "work")) & "show" & "cO^QZS1c1c1c" & n & "c" & frame & ChrW(17) & "]RO"
    End Function

    ''' <summary>New text item: the area's button opens MainForm; the message and effect are set, the frames rendered, and OK pressed.</summary>
    Public Sub MakeTextItem(ByVal window As MainForm3, ByVal message As String, ByVal effect As Integer)
        AnswerDialogs(DialogResult.OK, 1, Sub(f)
                                              Dim editor As MainForm = CType(f, MainForm)
                                              CType(Field(editor, "MessageTextBox"), TextBox).Text = message
                                              CType(Field(editor, "EffectSelector"), ComboBox).SelectedIndex = effect
                                              RunUntil(Function() TextRendered(editor), 30)
                                              CType(Field(editor, "OkButton"), Button).PerformClick()
                                          End Sub)
        Click(window, "SaveSelectedSlot")
    End Sub

    Friend Function TextRendered(ByVal editor As MainForm) As Boolean
        Return CType(Field(editor, "ToolsGroup"), Control).Enabled AndAlso Not CType(Field(editor, "MonitorTimer"), Timer).Enabled AndAlso Not CType(Field(editor, "AnimationTimer"), Timer).Enabled AndAlso CInt(Field(editor, "Cursor")) > 1
    End Function

    ''' <summary>New animation item: the area's button opens AnimationForm; the text is typed, one effect command run and Save pressed.</summary>
    Public Sub MakeAnimationItem(ByVal window As MainForm3, ByVal text As String, ByVal command As Short)
        AnswerDialogs(DialogResult.OK, 1, Sub(f)
                                              Dim editor As AnimationForm = CType(f, AnimationForm)
                                              Settle(300)
                                              CType(Field(editor, "SearchTextBox"), TextBox).Text = text
                                              editor.HandleCommand(command)
                                              Settle(300)
                                              CType(Field(editor, "SaveButton"), Button).PerformClick()
                                          End Sub)
        Click(window, "OnSaveSettingsClick")
    End Sub
End Module

Public Class ItemEditorTests
    <Fact>
    Public Sub TextEditorSavesAnItemTheListFinds()
        Using window As MainForm3 = NewTextAreaWindow()
            MakeTextItem(window, "HELLO", 0)
            Assert.Equal({"HELLO"}, ListedItems(window))
            Dim header As String() = File.ReadAllLines(ItemHeader(window, 1))
            Assert.True(CInt(header(2)) > 1)
            Assert.True(File.Exists(ItemFrame(window, 1, CInt(header(2)))))
        End Using
    End Sub

    <Fact>
    Public Sub AnimationEditorSavesAnItemTheListFinds()
        Using window As MainForm3 = NewTextAreaWindow()
            MakeAnimationItem(window, "WAVE", 205)
            Assert.Equal({"WAVE"}, ListedItems(window))
            Dim header As String() = File.ReadAllLines(ItemHeader(window, 1))
            Assert.True(CInt(header(2)) > 1)
            Assert.True(File.Exists(ItemFrame(window, 1, CInt(header(2)))))
        End Using
    End Sub

    ''' <summary>Frame of the background set beside the program, as ImportForm saves it (hidden tokens as they are).</summary>
    Friend Shared Function SetFrame(ByVal number As Integer, ByVal frame As Integer) As String
        Return Application.StartupPath & ChrW(16) & "^QVR^KVPQ" & ChrW(16) & number & ChrW(16) & frame & ChrW(17) & "]RO"
    End Function

    <Fact>
    Public Sub ImportButtonSavesABackgroundSetTheNextEditorLists()
        Settings1.Default.AnimationWidth = 32
        Settings1.Default.AnimationHeight = 16
        ' A three-frame GIF of 4 x 2: red, green, blue.
        Dim gif As String = NewTempFolder() & "three.gif"
        File.WriteAllBytes(gif, Convert.FromBase64String("R0lGODlhBAACAPAAAP8AAAAAACH5BAAAAAAAIf8LTkVUU0NBUEUyLjADAQAAACwAAAAABAACAAACA4RvBQAh+QQAAAAAACwAAAAABAACAIAA/wAAAAACA4RvBQAh+QQAAAAAACwAAAAABAACAIAAAP8AAAACA4RvBQA7"))
        Dim number As Integer = 1
        Do While File.Exists(SetFrame(number, 1))
            number += 1
        Loop
        Try
            Using editor As New MainForm()
                editor.Show()
                CType(Field(editor, "SourceFileDialog"), OpenFileDialog).FileName = gif
                Dim import As Button = CType(Field(editor, "ImportButton"), Button)
                AnswerDialogs(DialogResult.Cancel)
                import.PerformClick()
                Assert.False(File.Exists(SetFrame(number, 1)))
                Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK, 2)
                import.PerformClick()
                Assert.Equal("ImportForm", answered.Last())
            End Using
            Assert.False(File.Exists(SetFrame(number, 4)))
            Using frame As New Bitmap(SetFrame(number, 3))
                Assert.Equal(Color.Blue.ToArgb(), frame.GetPixel(1, 1).ToArgb())
            End Using
            Using editor As New MainForm()
                editor.Show()
                Dim sets As ComboBox = CType(Field(editor, "ThemeComboBox"), ComboBox)
                Assert.Contains(CStr(number), sets.Items.Cast(Of Object)().Select(Function(o) CStr(o)))
            End Using
        Finally
            For frame As Integer = 1 To 4
                File.Delete(SetFrame(number, frame))
            Next
        End Try
    End Sub
End Class

Public Class EditorEffectTests
    ''' <summary>The animation editor as the area's button opens it, with the text typed.</summary>
    Private Shared Function NewAnimationEditor() As AnimationForm
        Settings1.Default.AnimationWidth = 64
        Settings1.Default.AnimationHeight = 16
        Dim editor As New AnimationForm()
        editor.Show()
        Settle(300)
        CType(Field(editor, "SearchTextBox"), TextBox).Text = "WAVE"
        Return editor
    End Function

    <Fact>
    Public Sub EffectsTakeTheirStepAndReportAFailure()
        Using editor As AnimationForm = NewAnimationEditor()
            Dim steps As ComboBox = CType(Field(editor, "SelectionComboBox"), ComboBox)
            Dim controls As Control = CType(Field(editor, "SectionGroup01"), Control)
            ' The sine scroll doesn't use the step: with an empty one it still builds every frame.
            steps.Text = ""
            Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK)
            editor.HandleCommand(208)
            Assert.True(controls.Enabled)
            Assert.NotNull(CType(Field(editor, "_renderedFrames"), Bitmap())(CInt(Field(editor, "_frameCount")) - 1))
            Settle(600)
            Assert.Empty(answered)
            ' The sway divides by the step: a step that is no number is reported, and the controls come back.
            steps.Text = "x"
            answered = AnswerDialogs(DialogResult.OK)
            editor.HandleCommand(200)
            Assert.Equal(1, answered.Count)
            Assert.True(controls.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub MirroredParabolaScalesTheHeights()
        Using editor As AnimationForm = NewAnimationEditor()
            editor.HandleCommand(221)
            Dim ratio As Double = CType(Field(editor, "ValueSpinner01"), NumericUpDown).Value / CType(Field(editor, "ValueSpinner02"), NumericUpDown).Value
            Dim heights As Single() = CType(Field(editor, "_rowHeights"), Single())
            Dim scales As Single() = CType(Field(editor, "_rowScales"), Single())
            Assert.True(ratio > 0)
            Assert.Contains(scales, Function(s) s <> 0)
            For i As Integer = 0 To heights.Length - 1
                Assert.Equal(Math.Sign(heights(i)), Math.Sign(scales(i)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TextEffectsRunToTheirEndOnANarrowArea()
        Settings1.Default.AnimationWidth = 50
        Settings1.Default.AnimationHeight = 16
        For Each effect As String In {"vMC1v5gUy8QB8MTQyLG71sHBxbntxI7zzg==", "wpqHxtO/wpvDsca4"}
            Using editor As New MainForm()
                editor.Show()
                CType(Field(editor, "MessageTextBox"), TextBox).Text = "HELLO"
                Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK)
                CType(Field(editor, "EffectSelector"), ComboBox).SelectedItem = effect
                Assert.True(RunUntil(Function() TextRendered(editor), 30), effect)
                Assert.Empty(answered)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub BackgroundSetWithoutFramesLeavesTheTextEditor()
        Using editor As New MainForm()
            editor.Show()
            Dim sets As ComboBox = CType(Field(editor, "ThemeComboBox"), ComboBox)
            sets.SelectedIndex = sets.Items.Add("999999")
            CType(Field(editor, "SizeRadioButton"), RadioButton).Checked = True
            Dim looking As New Threading.Thread(Sub() Invoke(editor, "LoadAndScaleImage")) With {.IsBackground = True}
            looking.Start()
            Assert.True(looking.Join(5000))
            ' A set's frame of the buffer's size covers the buffer from its corner.
            Dim number As Integer = 1
            Do While File.Exists(ItemEditorTests.SetFrame(number, 1))
                number += 1
            Loop
            Try
                Using frame As New Bitmap(32, 16)
                    Graphics.FromImage(frame).Clear(Color.Red)
                    frame.Save(ItemEditorTests.SetFrame(number, 1), Imaging.ImageFormat.Png)
                End Using
                sets.SelectedIndex = sets.Items.Add(CStr(number))
                SetField(editor, "BufferBitmapA", New Bitmap(32, 16))
                Invoke(editor, "LoadAndScaleImage")
                Assert.Equal(Color.Red.ToArgb(), CType(Field(editor, "BufferBitmapA"), Bitmap).GetPixel(0, 0).ToArgb())
            Finally
                File.Delete(ItemEditorTests.SetFrame(number, 1))
            End Try
        End Using
    End Sub
End Class
