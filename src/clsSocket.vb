Imports System
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Management
''' <summary>
''' Serves a licence check over TCP: it listens on ServerPort, takes one client at a time, reads a
''' single text request and replies by opening a separate outgoing connection back to that client's
''' address on ClientPort.
''' </summary>
Public Class clsSocket

    Private server As TcpListener
    Private sc As SynchronizationContext
    ''' <summary>
    ''' Every exception caught in this class is passed to errLog on this instance, and the method
    ''' then carries on from its catch block.
    ''' </summary>
    Private clsEL As New DLL_Error_Log.clsErrorLog
    Private iServerPort As Int32
    Private iClientPort As Int32
    ''' <summary>
    ''' Becomes True only once the listener has started and the first accept is queued. DoAccept
    ''' checks it first, so clearing it stops any further request handling.
    ''' </summary>
    Private isConnected As Boolean = False
    ''' <summary>
    ''' 初始化clsSocket的新實體
    ''' </summary>
    ''' <param name="piServerPort">本機端端口</param>
    ''' <param name="piClientPort">客戶端端口</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal piServerPort As Int32, ByVal piClientPort As Int32)
        Me.iServerPort = piServerPort
        Me.iClientPort = piClientPort
    End Sub
    ''' <summary>
    ''' 傳回或設定使用端端口
    ''' </summary>
    ''' <value>需要使用的端口</value>
    ''' <returns>傳回使用端口</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ClientPort() As Int32
        Get
            Return Me.iClientPort
        End Get
    End Property
    ''' <summary>
    ''' 傳回或設定本機端的偵聽埠
    ''' </summary>
    ''' <value>本機端的偵聽埠</value>
    ''' <returns>傳回本機端的偵聽埠</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ServerPort() As Int32
        Get
            Return Me.iServerPort
        End Get
    End Property
    ''' <summary>
    ''' 傳回或設定連線狀態
    ''' </summary>
    ''' <value>連線狀態</value>
    ''' <returns>傳回連線狀態</returns>
    ''' <remarks>
    ''' -1 - 已連線
    ''' 0 - 未連線
    ''' </remarks>
    Public ReadOnly Property ConnState() As Int32
        Get
            ' VB converts True to -1 and False to 0, which gives the two values listed in the
            ' remarks.
            Return CInt(Me.isConnected)
        End Get
    End Property
    ''' <summary>
    ''' 創建連線
    ''' </summary>
    ''' <param name="hostAdress">偵聽位址</param>
    ''' <returns>是否成功</returns>
    ''' <remarks></remarks>
    Public Function connect(ByVal hostAdress As String) As Boolean
        sc = SynchronizationContext.Current
        Try
            ' IPAddress.Parse throws on a malformed address; the failure is logged and False is
            ' returned before anything starts listening.
            server = New TcpListener(IPAddress.Parse(hostAdress), Me.ServerPort)
        Catch ex As Exception
            clsEL.errLog(ex, "")
            Return False
        End Try
        Try

            With server
                .Start()
                ' The listener is passed as the async state so DoAccept can call
                ' EndAcceptTcpClient on it. Only one accept is pending at a time; DoAccept queues
                ' the next one.
                .BeginAcceptTcpClient(New AsyncCallback(AddressOf DoAccept), Me.server)
                Me.isConnected = True
            End With
            Return True
        Catch ex As Exception
            clsEL.errLog(ex, "")
            Me.isConnected = False
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 中斷連線
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub disconnect()
        Try
            ' The flag is cleared before Stop, so the accept callback that fires when the listener
            ' stops returns at once. If Stop throws, the flag is set back to True.
            Me.isConnected = False
            Me.server.Stop()
        Catch ex As Exception
            clsEL.errLog(ex, "")
            Me.isConnected = True
        End Try
    End Sub
    ''' <summary>
    ''' 非同步連線處理
    ''' </summary>
    ''' <param name="ar">非同步操作狀態</param>
    ''' <remarks></remarks>
    Private Sub DoAccept(ByVal ar As IAsyncResult)
        Dim iAvailableByte As Int32
        Dim bReceiveByte() As Byte
        Dim sClientData As String
        '檢查是否已連線
        If Me.isConnected = False Then Return
        ' Get the listener that handles the client request.
        Dim listener As TcpListener
        Dim client As TcpClient
        Try
            listener = CType(ar.AsyncState, TcpListener)
            ' If the listener was stopped, this throws ObjectDisposedException; it is logged and
            ' the callback ends without queuing another accept.
            client = listener.EndAcceptTcpClient(ar)
            client.ReceiveTimeout = 5000     '設定逾時為五秒
        Catch ex As ObjectDisposedException
            ' End this thread because something went wrong
            clsEL.errLog(ex, "")
            Exit Sub
        End Try
        Try
            With client
                '提取資料
                iAvailableByte = 0                          '有效資料數目
                ' Spins until at least one byte has arrived, so the buffer below is never sized to
                ' zero.
                While iAvailableByte = 0                    '當未有資料
                    iAvailableByte = .Available
                End While
                ' The upper bound is Available minus one: with 16 bytes waiting the array holds
                ' indices 0 to 15.
                ReDim bReceiveByte(iAvailableByte - 1)      '產生空間來貯存數據
                .GetStream.Read(bReceiveByte, 0, bReceiveByte.Length)   '讀取數據
                ' Only the bytes available at that moment are decoded, and the whole text must
                ' equal the request string exactly, with matching case, to match.
                sClientData = System.Text.Encoding.ASCII.GetString(bReceiveByte, 0, bReceiveByte.Length)
                '解讀資料
                Select Case sClientData
                    Case "REQUESTSERVERMAC"
                        If getMACAddressFromDB() Then
                            SendData("TRUE", client.Client.RemoteEndPoint.ToString.Split(":")(0))
                        Else
                            SendData("FALSE", client.Client.RemoteEndPoint.ToString.Split(":")(0))
                        End If
                    Case Else
                        SendData("FALSE", client.Client.RemoteEndPoint.ToString.Split(":")(0))
                End Select
            End With
            client.Close()
            client = Nothing
            ' Queues the next accept so the listener goes on serving one client after another.
            Me.server.BeginAcceptTcpClient(New AsyncCallback(AddressOf DoAccept), Me.server)
        Catch exTO As TimeoutException
            clsEL.errLog(exTO, "")
            client.Close()
        Catch ex As Exception
            clsEL.errLog(ex, "")
            client.Close()
        End Try
    End Sub
    ''' <summary>
    ''' 發送資料給指定用戶端
    ''' </summary>
    ''' <param name="txt">發送字元數組</param>
    ''' <param name="remoteAddress">遠程地址</param>
    ''' <returns>是否成功</returns>
    ''' <remarks></remarks>
    Public Function SendData(ByVal txt As String, ByVal remoteAddress As String) As Boolean
        ' Makes a new connection to the given address on ClientPort, writes the text as ASCII and
        ' closes. On a SocketException it logs the error code and falls through to End Function,
        ' which returns False.
        Dim client As TcpClient = New TcpClient()
        Dim remoteIP As IPAddress = IPAddress.Any
        ' TryParse chooses the overload: a literal IP connects directly, and anything else is
        ' resolved as a host name.
        Dim isIP As Boolean = IPAddress.TryParse(remoteAddress, remoteIP)
        Dim msg() As Byte
        With client
            Try
                If isIP Then
                    .Connect(IPAddress.Parse(remoteAddress), Me.ClientPort)           '連線
                Else
                    .Connect(remoteAddress, Me.ClientPort)           '連線
                End If
                msg = System.Text.Encoding.ASCII.GetBytes(txt)          '將數據轉換成byte
                ' Turning off Nagle's algorithm sends the short reply at once instead of holding
                ' it to combine with later data.
                .NoDelay = True                                         '即時傳輸資料
                .GetStream.Write(msg, 0, msg.Length)                    '送數據
                .GetStream.Close()
                .Close()
                Return True
            Catch ex As SocketException
                clsEL.errLog(ex, ex.ErrorCode)
            Catch ex As Exception
                clsEL.errLog(ex, "")
                Return False
            End Try
        End With
    End Function
    ''' <summary>
    ''' 取得本機所有的MAC Address
    ''' </summary>
    ''' <returns>MAC Address數組logmacaddress()[0] - Type; logmacaddress()[1] - Description; logmacaddress()[2] - guid; logmacaddress()[3] - MACAddresss; logmacaddress()[4] - PNPID</returns>
    ''' <remarks></remarks>
    Private Function getMacAddress() As ArrayList
        ' Queries WMI for network adapters, leaving out those whose manufacturer is Microsoft and
        ' those whose PnP id starts with ROOT\. Each list item is a five-element array whose index
        ' 3 is the MAC address compared in getMACAddressFromDB. If nothing matches, the list is
        ' empty.
        Dim mgrobjSearcher As ManagementObjectSearcher     '資料列
        Dim mgrobj As ManagementObjectCollection    '字段
        Dim comp As System.Management.ManagementObject     '迴圈記數
        Dim aloMacAddress As New ArrayList
        mgrobjSearcher = New ManagementObjectSearcher("SELECT * FROM Win32_NetworkAdapter WHERE  Manufacturer != 'Microsoft' AND NOT PNPDeviceID LIKE 'ROOT\\%'")
        mgrobj = mgrobjSearcher.Get
        If mgrobj.Count > 0 Then        '如有值
            For Each comp In mgrobj
                aloMacAddress.Add(New Object() {comp("AdapterType"), comp("Description"), comp("GUID"), comp("MACAddress"), comp("PNPDeviceID")})
            Next
        End If
        mgrobjSearcher.Dispose()
        mgrobjSearcher = Nothing
        Return aloMacAddress
    End Function
    ''' <summary>
    ''' 從資料庫提取MAC Address
    ''' </summary>
    ''' <returns>是否相同</returns>
    ''' <remarks></remarks>
    Private Function getMACAddressFromDB() As Boolean
        ' Reads the rows with status 1 in the highest auth_batch_id. With no such rows the result
        ' is False. Otherwise it is True only when every local adapter's MAC appears among them.
        ' For example, rows A and B with local adapters A, B and C give False, while local A alone
        ' gives True.
        Dim dtbMACAddress As DataTable = New DLL_Connection.clsDB("SELECT a.auth_batch_id,auth_adapterType,auth_description,auth_guid,auth_macaddress,auth_pnpdeviceid " & _
                                                                   " FROM authorization a ,(SELECT max(b.auth_batch_id) as auth_batch_id FROM authorization b) b WHERE auth_status = 1 AND a.auth_batch_id = b.auth_batch_id ").DataTable
        Dim aloDBMACAddress As ArrayList
        If dtbMACAddress.Rows.Count > 0 Then
            aloDBMACAddress = Me.getMacAddress
            For Each obj As Object In aloDBMACAddress
                If dtbMACAddress.Select("auth_macaddress = '" & obj(3).ToString & "'").Length = 0 Then
                    '如不一樣回應false
                    Return False
                End If
            Next
            Return True
        End If
        Return False
    End Function

End Class
