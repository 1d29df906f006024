' Stand-in for the LED board, which is a device: a small program that listens on UDP
' (127.0.0.1, port 1200 unless its command line names another), receives the datagrams that
' MainForm3's transfer sends, writes the data blocks to a file in the order of their block
' addresses, and prints the count of datagrams and data bytes.
'   mono Board.exe OUTPUT-FILE [PORT] [SECONDS-OF-SILENCE-BEFORE-IT-STOPS]
' Datagram: byte 8 is the command (10 first half, 11 second half of a block), bytes 11-13 the
' block address (24-bit LE), bytes 16-1039 the payload. A payload that starts with 100,100,100,100
' is the transfer header: its bytes 8-10 give the start address, whose block is the descriptor;
' data blocks follow from the next address on.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Module Board
    Function Main(ByVal args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: Board OUTPUT-FILE [PORT] [SECONDS]")
            Return 2
        End If
        Dim port As Integer = If(args.Length > 1, CInt(args(1)), 1200)
        Dim seconds As Integer = If(args.Length > 2, CInt(args(2)), 5)
        Dim datagrams As Integer = 0
        Dim dataBytes As Long = 0
        Dim startAddress As Integer = -1
        Using receiver As New UdpClient(New IPEndPoint(IPAddress.Loopback, port)), output As New FileStream(args(0), FileMode.Create)
            receiver.Client.ReceiveTimeout = seconds * 1000
            Console.WriteLine("listening on 127.0.0.1:" & port)
            Dim sender As New IPEndPoint(IPAddress.Any, 0)
            Do
                Dim packet As Byte()
                Try
                    packet = receiver.Receive(sender)
                Catch ex As SocketException
                    Exit Do
                End Try
                datagrams += 1
                If packet.Length < 1040 Then Continue Do
                If packet(16) = 100 And packet(17) = 100 And packet(18) = 100 And packet(19) = 100 Then
                    startAddress = packet(24) Or (CInt(packet(25)) << 8) Or (CInt(packet(26)) << 16)
                    Continue Do
                End If
                Dim address As Integer = packet(11) Or (CInt(packet(12)) << 8) Or (CInt(packet(13)) << 16)
                If startAddress < 0 Or address <= startAddress Then Continue Do
                output.Position = CLng(address - startAddress - 1) * 2048 + If(packet(8) = 11, 1024, 0)
                output.Write(packet, 16, 1024)
                dataBytes += 1024
                Console.Out.Flush()
            Loop
            output.Flush()
        End Using
        Console.WriteLine("datagrams " & datagrams & ", data bytes " & dataBytes)
        Return 0
    End Function
End Module
