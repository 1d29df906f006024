Imports System.Drawing.Imaging

''' <summary>
''' Panel 1 as the panel settings dialog leaves it, but small: 2 × 1 modules of 32 × 16, so a
''' board of 64 × 16 pixels. Its page 1 holds a text area (slot 1, x 0..40, one item of
''' itemFrames frames as an item editor writes it) and a clock area (slot 2, x 40..64).
''' </summary>
Friend Module BoardOutputSetup
    Public Function NewWindowWithTextAndClock(ByVal colorTone As Short, ByVal card As String, Optional ByVal cheed As Short = 0, Optional ByVal itemFrames As Integer = 3) As MainForm3
        Dim window As New MainForm3()
        AddHandler window.Disposed, Sub() CType(Field(window, "_components"), IDisposable).Dispose()
        window.Show()
        PumpUntil(Function() Not CType(Field(window, "StatusTimer"), Timer).Enabled AndAlso Not CType(Field(window, "PollTimer"), Timer).Enabled)
        Dim folder As String = NewTempFolder()
        SetField(window, "work", folder)
        WindowsApplication1.Settings1.Default.WorkFolder = folder
        WindowsApplication1.Settings1.Default.namfold = "p"
        CType(Field(window, "_cellWidths2"), Short())(1) = 2
        CType(Field(window, "_cellHeights2"), Short())(1) = 1
        CType(Field(window, "_colorTones"), Short())(1) = colorTone
        CType(Field(window, "_cardNames"), String())(1) = card
        CType(Field(window, "_checkValues"), Short())(1) = cheed
        CType(Field(window, "_boolRowFlags"), Boolean())(1) = True
        Tree(window).Nodes.Clear()
        Invoke(window, "BuildNodeIndexes")
        Invoke(window, "BuildTreeNodes")
        Invoke(window, "RefreshLayout")
        Tree(window).SelectedNode = Tree(window).Nodes(0)
        Click(window, "AddPageNodes")
        Dim page As TreeNode = Tree(window).Nodes(0).Nodes(0)
        ClickNode(window, page)
        Tree(window).SelectedNode = page
        Click(window, "AddLeafNode")
        Tree(window).SelectedNode = page
        Click(window, "AddBranchNode")
        SetEdges(window, 1, 0, 40)
        SetEdges(window, 2, 40, 64)
        ' The item: a 10 × 12 green block moving right by 12 pixels a frame.
        With WindowsApplication1.Settings1.Default
            .panel = 1
            .ProgramType = 1
            .naheye = 1
            .AnimationWidth = 40
            .AnimationHeight = 16
        End With
        Dim frames As New List(Of Bitmap)
        For frame As Integer = 0 To itemFrames - 1
            Dim image As New Bitmap(40, 16, PixelFormat.Format24bppRgb)
            Using g As Graphics = Graphics.FromImage(image)
                g.FillRectangle(Brushes.Lime, (frame * 12) Mod 40, 2, 10, 12)
            End Using
            frames.Add(image)
        Next
        ItemFiles.SaveItemFrames(frames, "item")
        SetField(window, "_selectedSlot", 1)
        Invoke(window, "RefreshLayout")
        Invoke(window, "ScanSavedFiles")
        Return window
    End Function

    Public Sub SetEdges(ByVal window As MainForm3, ByVal slot As Integer, ByVal left As Short, ByVal right As Short)
        CType(Field(window, "_leftEdge"), Short(,,))(1, 1, slot) = left
        CType(Field(window, "_rightEdge"), Short(,,))(1, 1, slot) = right
        CType(Field(window, "_originY"), Short(,,))(1, 1, slot) = 0
        CType(Field(window, "_bottomEdge"), Short(,,))(1, 1, slot) = 16
    End Sub

    ''' <summary>Presses the export button, names the file in the save dialog and waits for the export to end.</summary>
    Public Function Export(ByVal window As MainForm3, ByVal target As String) As Byte()
        Dim dialog As FileDialog = CType(Field(window, "SaveDialog"), FileDialog)
        AnswerDialogs(DialogResult.OK, 1, Sub(form) TypeFileName(dialog, target))
        Click(window, "SaveButton_Click")
        Assert.True(PumpUntil(Function() window.Enabled AndAlso Not CType(Field(window, "WaitTimer"), Timer).Enabled, 120))
        Return File.ReadAllBytes(target)
    End Function
End Module

''' <summary>
''' Export (the toolbar's large button): the header SaveFile writes, the clock frames WriteClockFrames writes
''' on EffectTimer1, the page frames AdvanceFrame writes on WaitTimer through the writer that
''' DispatchPanelAction picks.
''' </summary>
Public Class ExportTests
    ' 233 bytes of settings, the 807 bytes of _inputBuffer (nothing fills it: zeros) and &H37.
    Private Const HeaderLength As Integer = 1041
    ' WriteClockFrames: 633 clock frames and 27 frames of padding, 4096 bytes each on a panel of 8 modules or less.
    Private Const ClockLength As Integer = 660 * 4096
    ' A page frame while BackupCheck is checked (as the designer sets it): 11 planes of 4096 bytes.
    Private Const FrameLength As Integer = 11 * 4096

    ''' <summary>Card "l" &amp; ChrW(12): a one-colour panel goes to ExportBitplanes, a full-colour one to ExportTiles2.</summary>
    <Theory>
    <InlineData(0)>
    <InlineData(2)>
    Public Sub ExportWritesHeaderClockAndPageFramesAndGivesTheWindowBack(ByVal colorTone As Short)
        Using window As MainForm3 = NewWindowWithTextAndClock(colorTone, "l" & ChrW(12))
            CType(Field(window, "DayCheck6"), CheckBox).Checked = False
            CType(Field(window, "PeriodCheck1"), CheckBox).Checked = True
            CType(Field(window, "PeriodStart1"), DateTimePicker).Value = New DateTime(2020, 1, 1, 8, 30, 0)
            CType(Field(window, "PeriodEnd1"), DateTimePicker).Value = New DateTime(2020, 1, 1, 17, 45, 0)
            Dim bytes As Byte() = Export(window, NewTempFolder() & "page.bin")

            ' The item has three frames, so the page runs three steps; AdvanceFrame writes steps 2 and 3.
            Dim mark As Integer = CInt(Field(window, "_currentMark"))
            Assert.Equal(3, mark)
            Assert.Equal({120, 120, 120, 120, 16, 0}, bytes.Take(6).Select(Function(b) CInt(b)).ToArray())
            Assert.Equal(20, CInt(bytes(12)))
            ' The size the header declares, in blocks of 2048: mark + 1 page frames and the clock frames.
            Assert.Equal(((mark + 1) * FrameLength + ClockLength) \ 2048, bytes(20) + bytes(21) * 256 + bytes(22) * 65536)
            Assert.Equal(1, bytes(25) And 1)
            ' Days: all but the sixth. The first period runs 08:30 to 17:45, the other two are off.
            Assert.Equal(127 - 32, CInt(bytes(39)))
            Assert.Equal({1, 0, 0}, bytes.Skip(36).Take(3).Select(Function(b) CInt(b)).ToArray())
            Assert.Equal({8, 30, 17, 45, 255, 255, 255, 255}, bytes.Skip(40).Take(8).Select(Function(b) CInt(b)).ToArray())
            ' Both bytes of the area's width (bytes 32 and 33) are in pixels, scaled by the module width.
            Dim scale As Integer = CType(Field(window, "_scaleX"), Short())(1)
            Assert.True(scale > 1)
            Assert.Equal(0, (bytes(32) + bytes(33) * 256) Mod scale)
            Assert.Equal(&H37, CInt(bytes(HeaderLength - 1)))
            Assert.Equal(HeaderLength + ClockLength + (mark - 1) * FrameLength, bytes.Length)
            ' The first clock frame carries the clock area's hour hand, on either kind of panel.
            Assert.Contains(bytes.Skip(HeaderLength).Take(4096), Function(b) b <> 0)
            ' The page frames carry the lit item, through the brightness curve for a one-colour panel.
            Assert.Contains(bytes.Skip(HeaderLength + ClockLength), Function(b) b <> 0)

            Dim bar As ProgressBar = CType(Field(window, "LoadProgress"), ProgressBar)
            Assert.Equal(bar.Maximum, bar.Value)
            Assert.False(bar.Visible)
            Assert.True(window.Enabled)
            For Each name As String In {"MainToolStrip", "TopMenuStrip", "FooterPanel"}
                Assert.True(CType(Field(window, name), Control).Enabled, name)
            Next
            Assert.False(CType(Field(window, "EffectTimer1"), Timer).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ExportToAFolderIsReportedAndGivesTheWindowBack()
        Using window As MainForm3 = NewWindowWithTextAndClock(0, "l" & ChrW(12))
            Dim dialog As FileDialog = CType(Field(window, "SaveDialog"), FileDialog)
            Dim folder As String = NewTempFolder().TrimEnd("/"c)
            Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK, 2, Sub(form) TypeFileName(dialog, folder))
            Click(window, "SaveButton_Click")
            Assert.True(PumpUntil(Function() answered.Count = 2))
            Assert.True(Directory.Exists(folder))
            Assert.True(window.Enabled)
            Assert.True(CType(Field(window, "MainToolStrip"), Control).Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' A known page as AdvanceFrame hands it to the writer: a 64 × 16 board, black but for a red
    ''' pixel at (5, 3) and a green one at (20, 12). With BackupCheck off the frame is one plane of
    ''' 4096 bytes: the 64 columns right-aligned (from 2048), 32 bytes a column (2 passes × 8 rows ×
    ''' 2 samples), rows bottom-up, bit k of a byte for the rows 8k to 8k+7. With an earlier page
    ''' (a white one wider than 128 columns) the writer crops it and leaves nothing of it behind, and
    ''' rows below 16 that are black add nothing.
    ''' </summary>
    <Theory>
    <InlineData(0, "ExportTiles2", 2048 + 5 * 32 + 4 * 2, 2048 + 5 * 32 + 16 + 4 * 2 + 1, 2048 + 20 * 32 + 3 * 2 + 1)>
    <InlineData(1, "ExportDitheredBitmap2", 2048 + 5 * 32 + 4 * 2 + 1, 2048 + 5 * 32 + 16 + 4 * 2, 2048 + 20 * 32 + 16 + 3 * 2 + 1)>
    <InlineData(0, "ExportTiles2", 2048 + 5 * 32 + 4 * 2, 2048 + 5 * 32 + 16 + 4 * 2 + 1, 2048 + 20 * 32 + 3 * 2 + 1, 20, 160)>
    <InlineData(1, "ExportDitheredBitmap2", 2048 + 5 * 32 + 4 * 2 + 1, 2048 + 5 * 32 + 16 + 4 * 2, 2048 + 20 * 32 + 16 + 3 * 2 + 1, 20, 160)>
    Public Sub WriterPutsAKnownPageIntoTheFrameBytes(ByVal cheed As Short, ByVal writer As String, ByVal red1 As Integer, ByVal red2 As Integer, ByVal green As Integer, Optional ByVal height As Integer = 16, Optional ByVal earlierWidth As Integer = 0)
        Using window As MainForm3 = NewWindowWithTextAndClock(2, "l" & ChrW(12), cheed)
            CType(Field(window, "BackupCheck"), CheckBox).Checked = False
            If earlierWidth > 0 Then
                Dim earlier As New Bitmap(earlierWidth, 16, PixelFormat.Format24bppRgb)
                Using g As Graphics = Graphics.FromImage(earlier)
                    g.Clear(Color.White)
                End Using
                SetField(window, "_sourceBitmap", earlier)
                SetField(window, "_outputStream", New FileStream(NewTempFolder() & "earlier", FileMode.Create))
                Invoke(window, "DispatchPanelAction")
                CType(Field(window, "_outputStream"), FileStream).Close()
            End If
            Dim page As New Bitmap(64, height, PixelFormat.Format24bppRgb)
            page.SetPixel(5, 3, Color.FromArgb(255, 0, 0))
            page.SetPixel(20, 12, Color.FromArgb(0, 255, 0))
            SetField(window, "_sourceBitmap", page)
            Dim target As String = NewTempFolder() & writer
            SetField(window, "_outputStream", New FileStream(target, FileMode.Create))
            Invoke(window, "DispatchPanelAction")
            CType(Field(window, "_outputStream"), FileStream).Close()

            Dim expected(4095) As Byte
            expected(red1) = 1
            expected(red2) = 1
            expected(green) = 2
            Assert.Equal(expected, File.ReadAllBytes(target))
        End Using
    End Sub
End Class
