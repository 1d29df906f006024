Imports System.Drawing.Imaging

''' <summary>
''' Sets up what the panel settings dialog, the page and area commands and an item editor
''' leave behind: panel 1 (64 × 16 pixels) with page 1 holding a text area (slot 1, one item of
''' three frames) and a clock area (slot 2).
''' </summary>
Friend Module PageSetup
    Public Function NewWindowWithPage(ByVal colorTone As Short, ByVal card As String) As MainForm3
        Dim window As New MainForm3()
        window.Show()
        ' Let the start-up timers (StatusTimer, then PollTimer) run out first.
        WaitFor(Function() Not CType(Field(window, "StatusTimer"), Timer).Enabled AndAlso Not CType(Field(window, "PollTimer"), Timer).Enabled, 10)
        Dim folder As String = NewTempFolder()
        SetField(window, "work", folder)
        With WindowsApplication1.Settings1.Default
            .WorkFolder = folder
            .namfold = "p"
        End With
        ' What AddPanel_Click takes from the settings dialog.
        CType(Field(window, "_cellWidths2"), Short())(1) = 2
        CType(Field(window, "_cellHeights2"), Short())(1) = 1
        CType(Field(window, "_colorTones"), Short())(1) = colorTone
        CType(Field(window, "_cardNames"), String())(1) = card
        CType(Field(window, "_boolRowFlags"), Boolean())(1) = True
        Invoke(window, "BuildNodeIndexes")
        Invoke(window, "BuildTreeNodes")
        Dim tree As TreeView = CType(Field(window, "ContentTree"), TreeView)
        ' Add page (NewToolButton), then a text area and a clock area on it (the page's menu).
        tree.SelectedNode = tree.Nodes(0)
        Click(window, "AddPageNodes")
        SetField(window, "_currentPage2", 1)
        tree.SelectedNode = tree.Nodes(0).Nodes(0)
        Click(window, "AddLeafNode")
        tree.SelectedNode = tree.Nodes(0).Nodes(0)
        Click(window, "AddBranchNode")
        SetEdges(window, 1, 0, 40)
        SetEdges(window, 2, 40, 64)
        ' The item an item editor writes for slot 1: three frames of a moving text.
        With WindowsApplication1.Settings1.Default
            .panel = 1
            .ProgramType = 1
            .naheye = 1
            .AnimationWidth = 40
            .AnimationHeight = 16
        End With
        Dim frames As New List(Of Bitmap)
        For frame As Integer = 0 To 2
            Dim image As New Bitmap(40, 16, PixelFormat.Format24bppRgb)
            Using g As Graphics = Graphics.FromImage(image)
                g.FillRectangle(Brushes.Red, frame * 12, 2, 10, 12)
            End Using
            frames.Add(image)
        Next
        ItemFiles.SaveItemFrames(frames, "item")
        SetField(window, "_selectedSlot", 1)
        Invoke(window, "RefreshLayout")
        Invoke(window, "ScanSavedFiles")
        Return window
    End Function

    Private Sub SetEdges(ByVal window As MainForm3, ByVal slot As Integer, ByVal left As Short, ByVal right As Short)
        CType(Field(window, "_leftEdge"), Short(,,))(1, 1, slot) = left
        CType(Field(window, "_rightEdge"), Short(,,))(1, 1, slot) = right
        CType(Field(window, "_originY"), Short(,,))(1, 1, slot) = 0
        CType(Field(window, "_bottomEdge"), Short(,,))(1, 1, slot) = 16
    End Sub

    ''' <summary>Pumps messages until the condition holds or the seconds run out.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Integer) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Return condition()
    End Function
End Module

Public Class ExportTests
    Sub Dump(c As Control, ind As String)
        Console.WriteLine(ind & c.GetType().Name & " '" & c.Text & "' " & c.Name)
        For Each k As Control In c.Controls
            Dump(k, ind & "  ")
        Next
    End Sub
    <Fact>
    Public Sub Trial()
        Using window As MainForm3 = NewWindowWithPage(0, "l" & ChrW(12))
            Dim target As String = NewTempFolder() & "out.bin"
            Dim dialog As SaveFileDialog = CType(Field(window, "SaveDialog"), SaveFileDialog)
            Dim accept As New Timer With {.Interval = 50}
            AddHandler accept.Tick, Sub()
                                        For Each f As Form In Application.OpenForms
                                            If f IsNot window AndAlso f.Modal Then
                                                Console.WriteLine("modal: " & f.GetType().FullName & " " & f.Text)
                                                For Each c As Control In f.Controls
                                                    If TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then c.Text = target
                                                Next
                                                Console.WriteLine("accept: " & (f.AcceptButton IsNot Nothing))
                                                f.AcceptButton.PerformClick()
                                                Console.WriteLine("fn: " & dialog.FileName)
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            accept.Start()
            Console.WriteLine("counts=" & String.Join(",", CType(Field(window, "_countsPerSlot"), Integer()).Select(Function(x) x.ToString())))
            Click(window, "SaveButton_Click")
            Console.WriteLine("total=" & Field(window, "_frameTotal").ToString() & " mark=" & Field(window, "_currentMark").ToString() & " enabled=" & window.Enabled & " acc=" & accept.Enabled)
            Dim st As Stream = CType(Field(window, "_outputStream"), Stream)
            Console.WriteLine("after click pos=" & st.Position)
            Dim last As Long = -1
            Dim done As Boolean = WaitFor(Function()
                                              If st.CanSeek AndAlso st.Position <> last Then last = st.Position : Console.WriteLine("pos=" & last & " tick=" & Field(window, "_tickCounter").ToString() & " step=" & Field(window, "_currentStep").ToString())
                                              Return window.Enabled
                                          End Function, 120)
            Console.WriteLine("done=" & done & " len=" & New FileInfo(target).Length)
            Dim bytes As Byte() = File.ReadAllBytes(target)
            Console.WriteLine("blocks=" & (bytes(20) + bytes(21) * 256 + bytes(22) * 65536))
            File.Copy(target, "/tmp/ex_out.bin", True)
        End Using
    End Sub
End Class
