Imports System.Diagnostics

Public Class TransferTests
    ''' <summary>A name the transfer accepts: the hidden extension tokens, with channel digits before them.</summary>
    Private Shared Function AcceptedName(ByVal folder As String) As String
        Return folder & "page" & ChrW(13) & ChrW(14) & ChrW(17) & "sz{"
    End Function

    ''' <summary>Starts the stand-in board on port 1200; it writes what it receives to folder &amp; "received".</summary>
    Private Shared Function StartBoard(ByVal folder As String) As Process
        Dim board As New Process()
        board.StartInfo = New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Board.exe") & """ """ & folder & "received"" 1200 3") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        board.Start()
        Assert.StartsWith("listening", board.StandardOutput.ReadLine())
        Return board
    End Function

    Private Shared Sub Choose(ByVal window As MainForm3, ByVal file As String)
        CType(Field(window, "ScanDialog"), OpenFileDialog).FileName = file
        AnswerDialogs(DialogResult.OK)
        Click(window, "OnBrowseClick")
    End Sub

    <Fact>
    Public Sub SendsTheChosenFileToTheBoard()
        Dim folder As String = NewTempFolder()
        Dim data(9999) As Byte
        For i As Integer = 0 To data.Length - 1
            data(i) = CByte((i * 7) Mod 251)
        Next
        File.WriteAllBytes(AcceptedName(folder), data)
        Dim board As Process = StartBoard(folder)
        Using window As New MainForm3()
            window.Show()
            CType(Field(window, "SendToolButton"), ToolStripItem).PerformClick()
            Assert.True(CType(Field(window, "TransferGroupBox"), Control).Visible)
            Choose(window, AcceptedName(folder))
            Assert.Equal(21, CInt(Field(window, "_channelId")))
            Assert.True(CType(Field(window, "SendGroupBox"), Control).Enabled)
            Dim addresses As ListBox = CType(Field(window, "PortListBox"), ListBox)
            addresses.Items.Add("127.0.0.1")
            addresses.SelectedIndex = 0
            Click(window, "OnSendClick")
            Dim progress As ProgressBar = CType(Field(window, "SendProgress"), ProgressBar)
            Dim waited As Integer = 0
            Do While CType(Field(window, "StopButton"), Button).Enabled And waited < 200
                Application.DoEvents()
                Threading.Thread.Sleep(50)
                waited += 1
            Loop
            Assert.Equal(progress.Maximum, progress.Value)
        End Using
        board.WaitForExit(10000)
        Dim received As Byte() = File.ReadAllBytes(folder & "received")
        ' The loop stops while fewer than 2000 bytes are left: the blocks it sent follow the 1024-byte header.
        Assert.True(received.Length >= data.Length - 1024 - 2000)
        Assert.Equal(data.Skip(1024).Take(received.Length).ToArray(), received)
    End Sub

    <Fact>
    Public Sub RefusesAFileWithoutTheBoardsNameAndSendsNothing()
        Dim folder As String = NewTempFolder()
        File.WriteAllBytes(folder & "page.bin", New Byte(4095) {})
        Using window As New MainForm3()
            window.Show()
            Dim answered As List(Of String) = AnswerDialogs(DialogResult.OK, 2)
            CType(Field(window, "ScanDialog"), OpenFileDialog).FileName = folder & "page.bin"
            Click(window, "OnBrowseClick")
            Application.DoEvents()
            Assert.Equal(2, answered.Count)
            Assert.False(CType(Field(window, "SendGroupBox"), Control).Enabled)
            Assert.Null(Field(window, "_sourceStream"))
        End Using
    End Sub

    <Fact>
    Public Sub ASendWithNoBoardListeningEndsTheTransferAsStopDoes()
        Dim folder As String = NewTempFolder()
        File.WriteAllBytes(AcceptedName(folder), New Byte(400000) {})
        Using window As New MainForm3()
            window.Show()
            Choose(window, AcceptedName(folder))
            Dim addresses As ListBox = CType(Field(window, "PortListBox"), ListBox)
            addresses.Items.Add("127.0.0.1")
            addresses.SelectedIndex = 0
            Click(window, "OnSendClick")
            Settle(1000)
            Assert.False(CType(Field(window, "StopButton"), Button).Enabled)
            Assert.True(CType(Field(window, "SendButton"), Button).Enabled)
            Assert.True(CType(Field(window, "SendProgress"), ProgressBar).Value < 400000 - 2000)
            ' The test host outlives an error a thread leaves uncaught (the program does not): run the thread's work once more here.
            Invoke(window, "RunTransfer")
        End Using
    End Sub

    <Fact>
    Public Sub StopEndsATransfer()
        Dim folder As String = NewTempFolder()
        File.WriteAllBytes(AcceptedName(folder), New Byte(400000) {})
        Dim board As Process = StartBoard(folder)
        Using window As New MainForm3()
            window.Show()
            Choose(window, AcceptedName(folder))
            Dim addresses As ListBox = CType(Field(window, "PortListBox"), ListBox)
            addresses.Items.Add("127.0.0.1")
            addresses.SelectedIndex = 0
            Click(window, "OnSendClick")
            Settle(500)
            Click(window, "OnStopClick")
            Dim sent As Integer = CInt(Field(window, "_bytesSent"))
            Settle(300)
            Assert.Equal(sent, CInt(Field(window, "_bytesSent")))
            Assert.True(sent < 400000 - 2000)
            Assert.False(CType(Field(window, "StopButton"), Button).Enabled)
            Assert.True(CType(Field(window, "SendButton"), Button).Enabled)
        End Using
        board.WaitForExit(10000)
    End Sub
End Class
