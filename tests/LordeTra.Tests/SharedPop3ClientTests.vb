Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports LordeTra

''' <summary>
''' Pop3Client (E2, testing a mail account) against a small POP3 peer on the loopback address:
''' the peer sends its greeting, then answers each command the client sends with the next reply
''' of its script.
''' </summary>
Public Class SharedPop3ClientTests

    Private Shared Function StartPeer(ByVal replies As String(), ByRef port As Integer) As Thread
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        port = CType(listener.LocalEndpoint, IPEndPoint).Port
        ' The client ends each command with the program's own line terminator.
        Dim terminator As String = StringTable.GetString(-1894301680)
        Dim peer As New Thread(Sub()
                                   Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                                       Dim buffer(1023) As Byte
                                       Dim send = Sub(line As String)
                                                      Dim bytes As Byte() = Encoding.ASCII.GetBytes(line & vbCrLf)
                                                      stream.Write(bytes, 0, bytes.Length)
                                                  End Sub
                                       send(replies(0))
                                       For i As Integer = 1 To replies.Length - 1
                                           Dim received As New StringBuilder()
                                           Do
                                               Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                                               If count = 0 Then Return
                                               received.Append(Encoding.ASCII.GetString(buffer, 0, count))
                                           Loop Until received.ToString().EndsWith(terminator)
                                           send(replies(i))
                                       Next
                                   End Using
                                   listener.Stop()
                               End Sub)
        peer.IsBackground = True
        peer.Start()
        Return peer
    End Function

    ''' <summary>Starts the peer with its script and connects a client to it.</summary>
    Private Shared Function ConnectTo(ByVal replies As String(), ByRef peer As Thread) As Pop3Client
        Dim port As Integer
        peer = StartPeer(replies, port)
        Dim client As New Pop3Client("127.0.0.1", port, False, "user", "secret")
        client.Timeout = 5000
        client.Connect()
        Return client
    End Function

    <Fact>
    Public Sub ConnectsAndReadsMailboxStatusAndMessageSize()
        Dim peer As Thread = Nothing
        Dim client = ConnectTo({"+OK ready", "+OK user", "+OK logged in", "+OK 2 320", "+OK 1 120", "+OK bye"}, peer)
        Assert.Equal(ConnectionState2.Connected, client.State)
        Assert.False(client.HasError, client.LastError)

        Dim count, size As Integer
        Assert.True(client.GetMailboxStatus(count, size))
        Assert.Equal(2, count)
        Assert.Equal(320, size)
        Assert.Equal(120, client.GetMessageSize(1))

        client.Disconnect()
        Assert.Equal(ConnectionState2.Closed, client.State)
        peer.Join(5000)
    End Sub

    <Fact>
    Public Sub RefusedCommandsAndShortRepliesAreReportedNotThrown()
        Dim peer As Thread = Nothing
        Dim client = ConnectTo({"+OK ready", "+OK user", "+OK logged in", "-ERR mailbox locked", "+OK 1", "-ERR no such message"}, peer)
        Dim reports As New List(Of String)
        client.AddReportHandler(Sub(header, message, details) reports.Add(message))

        Dim count, size As Integer
        Assert.False(client.GetMailboxStatus(count, size))
        ' A size reply without its size field is reported, and the size is 0.
        Assert.Equal(0, client.GetMessageSize(New MessageEntry(1, "a")))
        Assert.Equal({"+OK 1"}, reports.ToArray())
        Assert.False(client.DeleteMessage(1))
        Assert.Equal(2, reports.Count)
        peer.Join(5000)

        ' A refused login leaves the client unconnected, with the refusal as its error.
        client = ConnectTo({"+OK ready", "+OK user", "-ERR bad login"}, peer)
        Assert.NotEqual(ConnectionState2.Connected, client.State)
        Assert.True(client.HasError)
        client.Disconnect()
        peer.Join(5000)
    End Sub

End Class
