Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports DLL_Login

''' <summary>
''' Tests clsSocket over loopback, with the test acting both as the client and as the receiver of
''' answers on clientPort. xUnit builds a new instance for each test, so each test gets fresh ports
''' and its own clsSocket; Dispose stops that socket and empties the authorization table.
''' </summary>
Public Class SocketTests
    Implements IDisposable

    Private ReadOnly serverPort As Integer = FreePort()
    Private ReadOnly clientPort As Integer = FreePort()
    Private ReadOnly socket As New clsSocket(serverPort, clientPort)

    Private Shared Function FreePort() As Integer
        ' Port 0 makes the operating system pick a free port; the port is released at once, so
        ' something else could take it before the test binds it.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    ' This machine's adapters as WMI lists them.
    Private Shared Function Macs() As String()
        ' MAC addresses of this machine's adapters, so that batches can be built to hold all of
        ' them or to leave one out.
        Return New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapter").Get().Select(Function(o) o("MACAddress").ToString()).ToArray()
    End Function

    ' Batch 1, 2, ... each holds the MAC addresses given, all with auth_status 1.
    Private Shared Sub SetBatches(ParamArray batches()() As String)
        ' Called with no batches, SetBatches only empties the table, which is how Dispose clears
        ' it.
        Dim db As New DLL_Connection.clsDB("DELETE FROM authorization")
        For i As Integer = 0 To batches.Length - 1
            For Each mac As String In batches(i)
                ' Batch ids follow argument order from 1, so the last argument always gets the
                ' highest id.
                db = New DLL_Connection.clsDB("INSERT INTO authorization (auth_batch_id, auth_macaddress, auth_status) VALUES (@p0, @p1, 1)", i + 1, mac)
            Next
        Next
    End Sub

    Private Shared Function Receive(ByVal listener As TcpListener) As String
        Dim accept = listener.AcceptTcpClientAsync()
        ' Waits up to ten seconds for the server to connect back and returns Nothing instead of
        ' hanging when no answer comes.
        If Not accept.Wait(10000) Then Return Nothing
        Using conn As TcpClient = accept.Result, reader As New IO.StreamReader(conn.GetStream())
            ' ReadToEnd returns only after the sender closes its side, so the whole answer is
            ' read.
            Return reader.ReadToEnd()
        End Using
    End Function

    ' Sends the message to the server as a client does and returns what comes back on clientPort.
    Private Function Ask(ByVal message As String) As String
        ' The answer listener is started before the message is sent, so the server's reply
        ' connection has a port to reach.
        Dim answers As New TcpListener(IPAddress.Loopback, clientPort)
        answers.Start()
        Try
            Using client As New TcpClient("127.0.0.1", serverPort)
                Dim bytes() As Byte = Encoding.ASCII.GetBytes(message)
                client.GetStream().Write(bytes, 0, bytes.Length)
                Return Receive(answers)
            End Using
        Finally
            ' Stopped in Finally, so clientPort is free for the next Ask even when sending or
            ' receiving throws.
            answers.Stop()
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        socket.disconnect()
        SetBatches()
    End Sub

    <Fact>
    Public Sub ConnectListensAndDisconnectStops()
        Assert.True(socket.connect("127.0.0.1"))
        ' ConnState reads -1 while listening and 0 after disconnect.
        Assert.Equal(-1, socket.ConnState)
        socket.disconnect()
        Assert.Equal(0, socket.ConnState)
        Assert.False(New clsSocket(serverPort, clientPort).connect("localhost"))
    End Sub

    <Fact>
    Public Sub RequestIsTrueWhenTheNewestBatchHoldsEveryAdapter_OtherTextsFalse_NextClientAnswered()
        ' Batch 1 holds only a placeholder address and batch 2 holds every adapter, so the highest
        ' batch matches and TRUE is expected.
        SetBatches({"00:00:00:00:00:00"}, Macs())
        socket.connect("127.0.0.1")
        ' Any text other than REQUESTSERVERMAC gets FALSE; the following Ask shows the server
        ' still answers a second client afterwards.
        Assert.Equal("FALSE", Ask("HELLO"))
        Assert.Equal("TRUE", Ask("REQUESTSERVERMAC"))
    End Sub

    <Fact>
    Public Sub RequestIsFalseWhenAnAdapterIsMissingOrOnlyAnOlderBatchHoldsThem()
        socket.connect("127.0.0.1")
        ' Leaving out the first adapter means the batch no longer holds every address.
        SetBatches(Macs().Skip(1).ToArray())
        Assert.Equal("FALSE", Ask("REQUESTSERVERMAC"))
        ' Every adapter is now in batch 1 only, while the higher batch 2 holds just the
        ' placeholder.
        SetBatches(Macs(), {"00:00:00:00:00:00"})
        Assert.Equal("FALSE", Ask("REQUESTSERVERMAC"))
    End Sub

    <Fact>
    Public Sub SendDataReachesAListenerOnClientPortOrReturnsFalse()
        Dim listener As New TcpListener(IPAddress.Loopback, clientPort)
        listener.Start()
        Assert.True(socket.SendData("HELLO", "localhost"))
        Assert.Equal("HELLO", Receive(listener))
        listener.Stop()
        ' The listener was stopped above, so nothing accepts on clientPort and the send reports
        ' False.
        Assert.False(socket.SendData("HELLO", "127.0.0.1"))
    End Sub

End Class
