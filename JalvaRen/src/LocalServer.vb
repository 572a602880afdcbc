Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text
Imports System.Security.Cryptography
Imports System.Reflection

Public Class LocalServer
    Public Event localServStatus(info As String)
    Public Event localServConnected(isConnected As Boolean)

    ''' <summary>
    ''' Shared stop flag for the accept loop in startup and the loop in monitor; servStop clears it
    ''' to end both loops.
    ''' </summary>
    Private running As Boolean = False
    ''' <summary>
    ''' Default port, kept whenever the constructor is given a port of 1024 or less.
    ''' </summary>
    Private portNo As Integer = 8888
    Private serverSocket As TcpListener
    Private clientSocket As TcpClient

    ''' <summary>
    ''' Increased once per pass of the accept loop before the accept call, so the first accepted
    ''' client is started with the ID "1".
    ''' </summary>
    Private clientCount As Integer
    Private clientList As List(Of JalvaRen.ClientHandle)
    ''' <summary>
    ''' Holds every encoded byte sent by distrib since the last clearText, for replay to clients
    ''' that are behind. It is also the lock that keeps history replay and live sends apart.
    ''' </summary>
    Private hstBuf As List(Of Byte)

    Private myIP As String
    Private myIPAddress As IPAddress
    ''' <summary>
    ''' Set on the client status event's thread and read and cleared by the monitor loop, which then
    ''' reports the count.
    ''' </summary>
    Private sendCounts As Boolean = False

    ''' <summary>
    ''' Read once from socketpolicy.xml next to the executable. servStart loads it only while it is
    ''' still Nothing.
    ''' </summary>
    Private policyxml As String

    Private lcNetPass As String
    Private lcNetExport As String
    Private stenoType As String
    Private stenoID As String

    ''' <summary>
    ''' The password and export code are only read by initStenoID, so a change shows in the session
    ''' ID only after the next servStart or clearText.
    ''' </summary>
    Public Property password() As String
        Get
            Return lcNetPass
        End Get
        Set(value As String)
            lcNetPass = value
        End Set
    End Property

    Public Property exportCode() As String
        Get
            Return lcNetExport
        End Get
        Set(value As String)
            lcNetExport = value
        End Set
    End Property

    Public Property stenoProtocol() As String
        Get
            Return stenoType
        End Get
        Set(value As String)
            stenoType = value
        End Set
    End Property

    Public ReadOnly Property active As Boolean
        Get
            Return running
        End Get
    End Property

    Public ReadOnly Property serverIP As String
        Get
            Return myIP
        End Get
    End Property

    Public ReadOnly Property connections As Integer
        Get
            Return clientList.Count
        End Get
    End Property

    Public ReadOnly Property policy As String
        Get
            Return policyxml
        End Get
    End Property

    Public ReadOnly Property stenoSessionID As String
        Get
            Return stenoID
        End Get
    End Property

    Public Sub New(port As Integer)
        ' For example, New(80) keeps port 8888, while New(9000) uses 9000.
        If port > 1024 Then
            portNo = port
        End If

        myIPAddress = getLocalIP()
        myIP = myIPAddress.ToString
        ' The listener is bound to the one address chosen by getLocalIP, not to all interfaces.
        serverSocket = New TcpListener(myIPAddress, portNo)
        clientCount = 0
        clientList = New List(Of JalvaRen.ClientHandle)
        hstBuf = New List(Of Byte)
        lcNetPass = ""
        lcNetExport = ""
    End Sub

    Public Sub servStart()
        If policyxml Is Nothing Then
            loadPolicy()
        End If

        ' getLocalIP returning the loopback address is taken to mean there is no network, so
        ' nothing is started and the event reports running, still False.
        If myIP = "127.0.0.1" Then
            MsgBox("Failed to start. Please check network connection.")
            RaiseEvent localServConnected(running)
        Else
            initStenoID()
            Try
                Dim monitorTH As Thread
                Dim startTH As Thread
                serverSocket.Start()
                RaiseEvent localServStatus("Starting server - " & myIP)

                ' Set before the threads start, so startup raises localServConnected(True) and
                ' both loops enter their Do While.
                running = True
                startTH = New Thread(AddressOf startup)
                startTH.Start()
                monitorTH = New Thread(AddressOf monitor)
                monitorTH.Start()
            Catch ex As Exception
                Dim errMsg As String = "Failed to start. Please make sure no other services are using port " & portNo & "."
                MsgBox(errMsg)
                RaiseEvent localServConnected(running)
            End Try
        End If
    End Sub

    Private Sub startup()
        Dim tmpClient As JalvaRen.ClientHandle
        ' Tells listeners the server is up. Then each pass blocks in AcceptTcpClient until a
        ' client connects.
        RaiseEvent localServConnected(running)
        Do While running
            clientCount += 1
            Try
                clientSocket = serverSocket.AcceptTcpClient()
                tmpClient = New ClientHandle(clientSocket, Me)
                ' The handler is attached before startClient, so status raised while the client
                ' starts is already routed to clientStatusHandler.
                AddHandler tmpClient.clientStatus, AddressOf Me.clientStatusHandler

                tmpClient.startClient(clientCount.ToString)

                SyncLock clientList
                    clientList.Add(tmpClient)
                End SyncLock
            Catch ex As Exception
                ' servStop stops the listener, which makes a blocked AcceptTcpClient throw. This
                ' catch then runs, and clearing running ends the loop after the event is raised.
                servStop()
                RaiseEvent localServConnected(False)
            End Try
        Loop
    End Sub

    Public Sub servStop()
        running = False
        Try
            If Not serverSocket Is Nothing Then
                If clientList.Count > 0 Then
                    ' Goes through a snapshot of the clients, so the accept thread can still add
                    ' to the list while they are stopped. Any exception during shutdown is
                    ' swallowed.
                    For Each c As JalvaRen.ClientHandle In clientsNow()
                        c.stopClient()
                    Next
                End If
                serverSocket.Stop()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub monitor()
        Dim ticker As Integer = 0
        Dim rmvList As List(Of JalvaRen.ClientHandle)
        Dim statusMsg As String
        Do While running
            ' Dead clients are gathered from a snapshot first and removed in one short locked
            ' step. This way the list is never changed while it is being enumerated.
            rmvList = New List(Of JalvaRen.ClientHandle)
            If clientList.Count > 0 Then
                For Each c As JalvaRen.ClientHandle In clientsNow()
                    Try
                        If c.connected = False Then
                            rmvList.Add(c)
                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If

            SyncLock clientList
                For Each r As JalvaRen.ClientHandle In rmvList
                    clientList.Remove(r)
                Next
            End SyncLock

            If sendCounts = True Then
                sendCounts = False
                ' The count is taken after this cycle's removals, so a client that already dropped
                ' is not counted.
                statusMsg = "Current Count:" & clientList.Count.ToString
                RaiseEvent localServStatus(statusMsg)
            End If

            ticker += 1
            ' With the 100 ms sleep, history is offered to lagging clients about every fifteenth
            ' cycle, roughly every 1.5 seconds plus loop time.
            If ticker Mod 15 = 0 Then
                histLoader()
                ticker = 0
            End If

            Thread.Sleep(100)
        Loop
    End Sub

    Private Sub histLoader()
        SyncLock hstBuf
            For Each c As JalvaRen.ClientHandle In clientsNow()
                Try
                    If c.connected And c.hasLatest = False Then
                        ' Each connected client without the latest data gets the whole history.
                        ' Holding the hstBuf lock keeps distrib from appending while the array is
                        ' taken.
                        c.loadHistory(hstBuf.ToArray())
                    End If
                Catch ex As Exception

                End Try
            Next
        End SyncLock
    End Sub

    Public Sub distrib(stuff() As Byte)
        ' Encoded before the lock and before storage, so the history holds the same bytes that
        ' connected clients receive live.
        Dim enc() As Byte = bitFiddler_enc(stuff)

        'Locked from the clients' check to the history's growth: a client that loads the history meanwhile gets each byte once.
        SyncLock hstBuf
            For Each c As JalvaRen.ClientHandle In clientsNow()
                Try
                    If c.connected And c.hasLatest Then
                        c.receiveData(enc)
                    End If
                Catch ex As Exception

                End Try
            Next

            hstBuf.AddRange(enc)
        End SyncLock
    End Sub

    Public Sub clearText()
        SyncLock hstBuf
            hstBuf.Clear()
        End SyncLock
        initStenoID()
        ' A plain ASCII marker sent as is. It contains no byte above 127, so bitFiddler_enc would
        ' leave it unchanged anyway.
        Dim rst As String = "[ReSeT]"
        Dim enc() As Byte = System.Text.Encoding.ASCII.GetBytes(rst)

        For Each c As JalvaRen.ClientHandle In clientsNow()
            If c.connected Then
                c.receiveData(enc)
                c.resetSteno()
            End If
        Next
    End Sub

    Private Sub clientStatusHandler(sts As String)
        RaiseEvent localServStatus("Client - " & sts)

        'Flag the clientCount for pushing in the next monitor  cycle.
        'The clientCount cannot be transferred through the event handler online (directly LocalServStatus event)
        'Becasue the clientCount is still not updated at the time CLIENT_STATUS event is triggered.
        If sts.IndexOf("ient accept") > -1 Then
            sendCounts = True
        End If
    End Sub

    Private Sub loadPolicy()
        Dim polFile As String = My.Application.Info.DirectoryPath & "\socketpolicy.xml"
        Dim policyRead As IO.StreamReader = New IO.StreamReader(polFile)
        policyxml = policyRead.ReadToEnd()
        policyRead.Close()
    End Sub

    ''' <summary>The clients as they are now: the accepting thread adds to the list while others go through it.</summary>
    Private Function clientsNow() As JalvaRen.ClientHandle()
        SyncLock clientList
            Return clientList.ToArray()
        End SyncLock
    End Function

    Private Function getLocalIP() As IPAddress
        Dim strHostName As String
        Dim entryHost As IPHostEntry
        Dim hostIPArry As IPAddress()
        strHostName = System.Net.Dns.GetHostName()
        entryHost = System.Net.Dns.GetHostEntry(strHostName)
        hostIPArry = entryHost.AddressList
        Dim existing10 As Integer = 0
        Dim p As String
        Dim sel As IPAddress = hostIPArry(0)
        For i As Integer = 0 To hostIPArry.GetUpperBound(0)
            p = hostIPArry(i).ToString
            If hostIPArry(i).AddressFamily = Sockets.AddressFamily.InterNetwork Then
                If existing10 < 1 Then
                    sel = hostIPArry(i)
                End If

                ' The length check keeps Substring from failing on a short string.
                If p.Length > 6 Then
                    If p.Substring(0, 3) = "10." Then
                        existing10 = 1
                    End If
                End If
            End If
        Next
        Return sel
    End Function

    Private Function bitFiddler_enc(ByVal data() As Byte) As Byte()
        Dim fByte As Byte
        Dim [sByte] As Byte
        Dim enc As List(Of Byte) = New List(Of Byte)
        For x As Integer = 0 To data.Length - 1
            ' A byte above 127 becomes its two-byte UTF-8 form. For example, 233 gives 192 Or 3 =
            ' 195 and 128 Or 41 = 169. Bytes 0 to 127 pass through as one byte.
            If data(x) > 127 Then
                '1100 0000 | ( c >> 6 )
                fByte = 192 Or (data(x) >> 6)
                enc.Add(fByte)
                '1000 0000 | (c & 0011 1111)
                [sByte] = 128 Or (data(x) And 63)
                enc.Add([sByte])
            Else
                enc.Add(data(x))
            End If
        Next
        Return enc.ToArray()
    End Function

    Private Sub initStenoID()
        ' The ID has the form "lc_<hex hash of the current time text>:<32 hex digits of MD5 of
        ' password:export>:<assembly version>". A negative hash code is shown as its eight-digit
        ' two's-complement hex.
        Dim stid As String = "lc_" & Date.Now.ToString.GetHashCode().ToString("x")
        Dim loginString As String = lcNetPass & ":" & lcNetExport
        stenoID = stid & ":" & md5hash(loginString) & ":" & Assembly.GetExecutingAssembly().GetName().Version.ToString
    End Sub

    Private Function md5hash(ByVal encodeThis As String) As String
        'The steno ID carries a hash of the password and export code, not the values themselves.

        Dim encMe As Byte() = System.Text.Encoding.ASCII.GetBytes(encodeThis)

        Dim hash() As Byte
        Dim md5 As New MD5CryptoServiceProvider()

        ' Characters outside ASCII become "?" before hashing, so different non-ASCII passwords of
        ' the same length can give the same digest.
        hash = md5.ComputeHash(encMe)

        Dim sb As New StringBuilder()
        For Each byt As Byte In hash
            ' The 16 digest bytes become 32 lowercase hex characters, two for each byte.
            sb.Append(byt.ToString("x2"))
        Next

        Return sb.ToString()
    End Function
End Class
