' Relays a steno data stream from either a remote media-server session or a local server into a
' COM port, which may be a virtual port created through VSPELib. Remote data comes through
' FluorineFx NetConnection calls and the NorvoNorClient events, and local data through LocalClient
' events. Both paths decode two-byte sequences with bitFiddle_decode, write the result to comm and
' add it to thruCount. The remote side is driven by thread-pool timers: ncTimer retries the
' connection, clientHB sends heartbeats, and a non-empty depoUser means a session is still wanted.
' Timer and network callbacks post to the UI thread with BeginInvoke instead of touching controls
' directly.
Imports System.IO.Ports
Imports System.Configuration
Imports System.Text
Imports System.Text.RegularExpressions
Imports FluorineFx
Imports FluorineFx.Net
Imports FluorineFx.Messaging.Rtmp.SO
Imports VSPELib

Public Partial Class MainForm
	' FMS client
	Private nc As NetConnection
	''' <summary>
	''' Set by connectHandler and cleared by disconnectHandler; it gates the heartbeat, the retry
	''' ticks and the label text in setConnectionStatus.
	''' </summary>
	Private bConnected As Boolean = false
	Private bActivation As Boolean = false
	''' <summary>
	''' True while a Connect call is in flight, so overlapping retry ticks don't start a second
	''' attempt; statusHandler clears it on any status event.
	''' </summary>
	Private bConnProc As Boolean = false
	Private clientHB As Threading.Timer
	Private ncTimer As Threading.Timer
	Private portTimer As Threading.Timer
	''' <summary>
	''' Retry attempts since the last reset; once it passes 32 the retry loop stops, and
	''' destroyNetConn sets it to 64 to block further ticks.
	''' </summary>
	Private ncCount As Integer = 0
	Private ncUrl As String
	Private ncUrlB As String = ""
	' connection vars
	Private ldClient As NorvoNorClient
	''' <summary>
	''' Starts true so that live steno arriving before the history reply is buffered instead of
	''' written ahead of the history.
	''' </summary>
	Private ldLoading As Boolean = true
	''' <summary>
	''' Holds live bytes received while ldLoading is set; ldRawHistory flushes it after the history.
	''' </summary>
	Private ldHistBuf As List(Of Byte)
	Private dontCare As Responder(Of Object)
	Private myPerms As PermissionsObj
	Private myInfo As UserInfo
	''' <summary>
	''' Non-empty while a remote session is wanted; disconnectHandler reconnects only when it still
	''' holds a name.
	''' </summary>
	Private depoUser As String
	Private lastUser As String
	Private memLastUser As Boolean
	' conn info
	Private sessionKey As String
	Private memLastLocal As Boolean
	Private lastLocal As String
	' connection guest vars
	Private smgr As depoGuestService.DepoGuestAPIService
	Private connInfo As depoGuestService.guestConnectInfo
	' COM port service
	Private vspe As VSPEApiClass
	''' <summary>
	''' Index of the COM port to open; vportStart may raise it past ports that already exist, or
	''' overwrite it from the chosen port name.
	''' </summary>
	Private vportPref As Integer = 9
	Private myComPort As String
	Private myProtocol As String
	Private myBaudRate As Integer
	Private autoComPort As Integer
	Private thruCount As Long
	Private dmsg As String
	' local client service
	Private localRTClient As LocalClient
	Private lcHost As String
	Private lcPort As Integer = 8181
	' serial port
	Public comm As SerialPort

	' create object
	Public Sub New()
		' The Me.InitializeComponent call is required for Windows Forms designer support.
		Me.InitializeComponent()
		' guest svc
		smgr = New depoGuestService.DepoGuestAPIService()
		smgr.Url = ConfigurationManager.AppSettings("depoGuestUrl")
		' create history buffer
		ldHistBuf = New List(Of Byte)()
		' dummy handler
		dontCare = New Responder(Of Object)(AddressOf nonResultHandler,AddressOf nonResultHandler)
		' empty user
		depoUser = ""
		' client to process data
		ldClient = New NorvoNorClient()
		' add event handler for steno data
		AddHandler ldClient.stenoData, AddressOf ldRawSteno
		AddHandler ldClient.b64Data, AddressOf ldB64Steno
		AddHandler ldClient.LDCInfo, AddressOf ldStringHandler
		AddHandler ldClient.addedUsers, AddressOf ldUserHandler
		' create local server client
		localRTClient = New LocalClient()
		AddHandler localRTClient.status,AddressOf localStatusHandler
		AddHandler localRTClient.gotData, AddressOf stenoTextHandler
		' get comm config or use defaults
		Me.myComPort = ConfigurationManager.AppSettings("comport")
		' Convert.ToInt32 turns a missing setting into 0, and the same holds for the later integer
		' settings.
		Me.autoComPort = Convert.ToInt32(ConfigurationManager.AppSettings("comAutoStart"))
		' store preferred port
		Dim testInt As Int32
		testInt = Convert.ToInt32(ConfigurationManager.AppSettings("vportPref"))
		If Me.vportPref <> testInt Then Me.vportPref = testInt
		' create serial port
		comm = New SerialPort()
		' remember last user
		testInt = Convert.ToInt32(ConfigurationManager.AppSettings("rememberRemoteUser"))
		lastUser = ConfigurationManager.AppSettings("lastRemoteUser")
		' Any non-zero integer in the setting turns remembering on.
		memLastUser = Convert.ToBoolean(testInt)
		' l-t-l
		testInt = Convert.ToInt32(ConfigurationManager.AppSettings("rememberLastIP"))
		lastLocal = ConfigurationManager.AppSettings("lastIP")
		memLastLocal = Convert.ToBoolean(testInt)
		' counter
		thruCount = 0
	End Sub
	
	' handle automatic/fallback virtual port start
	Public Sub startComPort()
		' vportStart returns either a port name such as "COM9" or a short status code, which is
		' why only a "COM" prefix leads to opening the port.
		Dim cport As String = vportStart()
		' if we have an actual com port...
		If cport.Substring(0,3) = "COM" Then
			' set up object
			myBaudRate = 38400
			' The baud rate is fixed here whatever the chosen port.
			comm.BaudRate = myBaudRate
			comm.Encoding = System.Text.Encoding.UTF8
			comm.PortName = cport
			' wait for losers
			comm.ReadTimeout = 500
			' open
			Try
				comm.Open()
			Catch ex as Exception
				Dim msg As String = "Error connecting to " & cport & vbCrLf & "Please make sure the port exists and is accessible."
				MsgBox(msg)
				' A failed open leaves the status label as it was and does not retry.
				Exit Sub
			End Try
			' see if we're open and available
			If comm.IsOpen Then
				' update the interface
				Me.BeginInvoke(New activateCom(AddressOf updatePortStatus), New Object() {cport})
			End If
		Else
			' The status code from vportStart becomes the message box title.
			MsgBox("No COM port available.",,cport)
		End If
	End Sub

	Public Sub stopComPort()
		comm.Close()
		' update the interface
		BeginInvoke(New activateCom(AddressOf updatePortStatus), New Object() {""})
	End Sub
	
	''' <summary>
	''' One-shot callback of portTimer; it disposes its own timer after opening the new port.
	''' </summary>
	Private Sub delayedConnect(ByVal state as Object)
		startComPort()
		portTimer.Dispose()
	End Sub
	
	' in case you wanna change the com port
	Public Function vportStart() As String
		Dim result As String
		Dim st As Integer = (-1)
		Dim actyp As Integer
		' set COM port
		If Me.myComPort = "Virtual" Then
			
		    ' initialize VSPE
			Dim actproc As String = "VPAPI"
		    ' Activation and initialization run once per form; a failed activation returns "VPLIC"
		    ' and leaves bActivation false, so the next call tries again.
		    If bActivation = False Then
		    	Me.vspe = New VSPEApiClass()
		    	st = Me.vspe.vspe_activate("VSPE_ACTIVATION_KEY")
		    	If st = 0 Then
		    		result = "VPLIC"
		    		Return result
		    	End If
		  		bActivation = True
		       Me.vspe.vspe_initialize()
		    End If
			' find a free port, starting at the preferred one
			Dim dvc As Integer = Me.vspe.vspe_getDeviceIdByComPortIndex(Me.vportPref)
			' A negative id means no emulated device sits on the preferred port, so a new one is
			' built.
			If dvc < 0 Then
				Dim foundPort As boolean = false
	       		' Rescans the system port list after each bump, so vportPref ends on the first
	       		' index with no existing port; e.g. with COM9 and COM10 present, 9 becomes 11.
	       		Do Until foundPort = true
		       		foundPort = true
		       		For Each sPortName As String In SerialPort.GetPortNames()
		    			If sPortName = "COM" & Me.vportPref.ToString Then
		    				Me.vportPref += 1
		    				foundPort = false
		    				Exit For
		    			End If
		    		Next
		    	Loop
	            dvc = 0
	            Me.vspe.vspe_stopEmulation()
	            ' All existing emulated devices are removed before one connector is created on the
	            ' chosen index.
	            Me.vspe.vspe_destroyAllDevices()
	            st = Me.vspe.vspe_createDevice("Connector", Me.vportPref.ToString & ";0")
	            dvc = Me.vspe.vspe_startEmulation()
			End If
			
			' check for device
			If (Me.vspe.vspe_getDevicesCount() > 0) Then
				Dim hname As String = ""
				Dim info As String = ""
				Dim i As Integer = 0
				Dim dev_id As Integer
				Dim inst As Integer = 0
				actyp = 0
				While i < Me.vspe.vspe_getDevicesCount()
					dev_id = Me.vspe.vspe_getDeviceIdByIdx(i)
					Me.vspe.vspe_getDeviceInfo(dev_id, hname, info, actyp, inst)
					
					' check for 'smart'-defined virtual ports
					If hname = "Connector" And info.Contains(";") And Me.myComPort = "Virtual" Then
						Me.vportPref = Convert.ToInt32(info.Substring(0,info.IndexOf(";")))
						Exit While
					End If
					i += 1
				End While
				' build string
				actproc = "COM" & Me.vportPref.ToString
			Else
				' nope
				actproc = "VPCRE"
			End If
							
			result = actproc
		Else
			' use a declared port
			Me.vportPref = Convert.ToInt32(Me.myComPort.Substring(3))
			result = Me.myComPort
		End If
		Return result
	End Function
	
	' update COM status in UI
	Public Sub updatePortStatus(ByVal cport As String)
		' An empty name means the port was closed.
		If cport.Length > 0 Then
			Me.lbl_portstatus.Text = "Connected - " & cport
			Me.lbl_portstatus.ForeColor = System.Drawing.Color.FromArgb(255,0,160,0)
		Else
			Me.lbl_portstatus.Text = "COM Port Closed"
			Me.lbl_portstatus.ForeColor = System.Drawing.Color.FromArgb(255,192,0,0)
		End If
	End Sub

	Public Delegate Sub activateCom(ByVal port As String)
	Public Delegate Sub gotRejected(ByVal info As String)
	
	' virtual port information declaration
	Public Delegate Sub displayUpdate(ByVal info As String)
	Private Sub updateInfoDisplay(ByVal msg As String)
		Me.txt_status.AppendText(msg)
		Me.txt_status.AppendText(vbCrLf)
	End Sub

	Public Delegate Sub refreshBytecount(ByVal count As Long)
	Private Sub updateIO(ByVal ct As Long)
		Me.lbl_bytecount.Text = ct.ToString
	End Sub
	
	' handler for local data
	Private Sub stenoTextHandler(ByVal steno As Byte())
		' convert to string for processing
		Me.dmsg = System.Text.Encoding.UTF8.GetString(steno)
		' make sure we're still online
		If Not (Me.comm.IsOpen) Then Exit Sub
		' decode byte array
		Dim dsteno As Byte() = bitFiddle_decode(steno)
		' check for reset message
		If Me.dmsg = "[ReSeT]" Then
			' The reset marker clears the byte counter and is not written to the port.
			Me.thruCount = 0
		Else
			' send the data to COM port
			Me.comm.Write(dsteno,0,dsteno.Length)
			' log it
			Me.thruCount = Me.thruCount + dsteno.Length
		End If
		' report for duty
		Me.BeginInvoke(New refreshBytecount(AddressOf updateIO),New Object() {Me.thruCount})
	End Sub
	
	' process status changes
	Private Sub localStatusHandler(ByVal msg As String)
		' Status text can arrive from the client's own thread, so processing moves to the UI
		' thread.
		Me.BeginInvoke(New localStatusUpdate(AddressOf processLocalStatus), New Object() {msg})
	End Sub
	
	Public Delegate Sub localStatusUpdate(ByVal data As String)
	Private Sub processLocalStatus(ByVal info As String)
		' get status from [...][...][MSG]
		Dim eventMatch As Match = Regex.Match(info, "\[(\w+)\]")
		Dim eventAction As String = "unk"
		If eventMatch.Success = true Then
			eventAction = eventMatch.Groups.Item(1).Value
		End If
		' Refreshed for every status so the buttons follow the local client's active flag.
		setConnectionStatus()
		' process by action
		Select Case eventAction
			Case "START"
				' save last IP used for the config if we want
				If Me.memLastLocal = True And Not(Me.lcHost = Me.lastLocal) Then
					' The host is written to the config only when remembering is on and it differs
					' from the stored one.
					saveConfig("lastIP",Me.lcHost)
				End If
			Case "STOP"
				' nothing yet...
			Case "NET_ERR"
				' pop dialog
				MsgBox("Network Error.")
			Case "ERROR"
				' pop dialog
				Dim ispc As Integer = info.IndexOf(" ") + 1
				Dim msg As String = info.Substring(ispc)
				MsgBox(msg)
		End Select
	End Sub
	
	' bogus handler
	Private Sub nonResultHandler(ByVal obj As Object)
	End Sub
	
	Private Sub ldStringHandler(ByVal info As String)
		' The server's clear notice resets only the byte counter; nothing is sent to the port.
		If info = "clearAllSteno" Then
			Me.thruCount = 0
		End If
	End Sub
	
	Private Sub ldUserHandler(users As String())
	End Sub

	''' <summary>
	''' Failure callback of the history request; it stops the retry loop and closes the connection.
	''' </summary>
	Private Sub ldRawError(ByVal err As Fault)
		Dim errmsg As String = "This version of ZentaRel (" & Application.ProductVersion & ") is not compatible with the remote deposition server."
		MsgBox(errmsg,,"Error")
		destroyNetConn(Nothing)
	End Sub

	Private Sub ldRawHistory(ByVal history As String)
		' History arrives as base64 and is written before any buffered live data, which keeps the
		' port's output in order.
		Dim ss As Byte() = Convert.FromBase64String(history)
		' send to COM port
		ldStenoHandler(ss)
		If ldHistBuf.Count > 0 Then
			ldStenoHandler(ldHistBuf.ToArray())
			' The buffer is emptied after the flush so it is not sent again on a later history
			' reply.
			ldHistBuf.RemoveRange(0, ldHistBuf.Count)
		End If
		' turn off buffering
		ldLoading = false
	End Sub
	
	' handle raw string data
	Private Sub ldRawSteno(ByVal steno As String)
		Dim cdata As Byte() = System.Text.Encoding.UTF8.GetBytes(steno)
		' During history loading the bytes are held back, as in ldB64Steno.
		If ldLoading = true Then
			ldHistBuf.AddRange(cdata)
		Else
			ldStenoHandler(cdata)
		End If
	End Sub

	' handle base64 data
	Private Sub ldB64Steno(ByVal steno As String)
		Dim cdata As Byte() = Convert.FromBase64String(steno)
		If ldLoading = True Then
			ldHistBuf.AddRange(cdata)
		Else
			ldStenoHandler(cdata)
		End If
	End Sub

	' handle steno
	Public Sub ldStenoHandler(ByVal stenodata As Byte())
		' make sure we're still online
		If Not (Me.comm.IsOpen) Then Exit Sub
		' SEND TO PORT!! WITH FREAKY 0x7F scrambling
		Dim dsteno As Byte() = bitFiddle_decode(stenodata)
		Me.comm.Write(dsteno, 0, dsteno.Length)
		' log it
		Me.thruCount = Me.thruCount + dsteno.Length
		' refresh?
		Me.BeginInvoke(New refreshBytecount(AddressOf updateIO),New Object() {Me.thruCount})
	End Sub

	' reverses the 0x7F double-byte encoding
	Public Function bitFiddle_decode(ByVal data As Byte()) As Byte()
		' stack the double-byte sequences
		Dim output(data.length - 1) As Byte
		Dim x As Integer = 0
		Dim y As Integer = 0
		While x < data.Length
			' Bytes above 191 start a two-byte sequence. The Byte shift keeps only the lead's low
			' two bits at the top, e.g. 0xC3 and 0xA9 give 0xC0 Or 0x29 = 0xE9.
			If data(x) > 191 Then
				' incomplete sequence at the end of the data
				If x + 1 >= data.Length Then Exit While
				' this is the multibyte thing
				Dim fullby As Byte = data(x) << 6
				x += 1
				Dim nextby As Byte = data(x) And 63
				output(y) = fullby Or nextby
			Else
				' handle single-byte ascii
				output(y) = data(x)
			End If
			' increment
			y += 1
			x += 1
		End While
		' y counts the bytes written, so the array is cut to that length.
		Array.Resize(output,y)
		Return output
	End Function

	' handle heartbeat
	Private Sub tickHeartbeat(ByVal state As Object)
		' Ticks arriving while disconnected do nothing; disconnectHandler also halts this timer.
		If bConnected = False Then Exit Sub
		nc.Call("stillHere",dontCare)
	End Sub

	' ping connect process - increments max 32!
	Private Sub ncTickHandler(ByVal state As Object)
		Dim msg As String
		' No attempt is made while connected, after the limit, or while one is already in flight.
		If bConnected Or (ncCount > 32) Or bConnProc Then Exit Sub
		' disconnectHandler can set nc to Nothing, so the connection object is rebuilt here before
		' retrying.
		If nc Is Nothing Then initNetConn()
		Try
			msg = "Connecting to: " & ncUrl
			bConnProc = true
			nc.Connect(ncUrl, myInfo)
		Catch ex As Exception
			msg = "Net connection failed. " & ex.Message
			bConnProc = false
			' A failed call clears the in-flight flag so the next tick can retry.
			nc.Close()
		End Try
		BeginInvoke(New displayUpdate(AddressOf updateInfoDisplay),New Object() {msg})
		ncCount += 1
		' Once the counter reaches 33 the session is dropped, so a later disconnect does not
		' restart retries.
		If ncCount > 32 Then
			depoUser = ""
			sessionKey = ""
			If Not (nc Is Nothing) Then Me.nc.Close()
			' kill the interval
			ncTimer.Dispose()
		End If
	End Sub

	' connect handler
	Private Sub connectHandler(sender As [Object], evt As EventArgs)
		Me.bConnected = true
		Me.bConnProc = false
		' Due time 0 with an infinite period gives one immediate tick, which returns at once
		' because bConnected is set, and then no more ticks.
		Me.ncTimer.Change(0,-1)
		If Me.memLastUser Then
			If Not(Me.depoUser = Me.lastUser) Then
				saveConfig("lastRemoteUser",Me.depoUser)
			End If
			Me.lastUser = Me.depoUser
		End If
		If clientHB Is Nothing Then
			' The first heartbeat comes after 1 second, then every 13 seconds; an existing timer
			' is only restarted.
			clientHB = New Threading.Timer(New Threading.TimerCallback(AddressOf tickHeartbeat),Nothing,1000,13000)
		Else
			clientHB.Change(1000,13000)
		End If
		Me.nc.Call("noStream", dontCare)
           BeginInvoke(New EventHandler(AddressOf setConnectionStatus))
		' history
		Dim ldRawResponse As New Responder(Of String)(AddressOf ldRawHistory, AddressOf ldRawError)
		' Buffering turns on again before the history request, so live data that arrives before
		' the reply is queued behind the history.
		Me.ldLoading = true
		Me.nc.Call("getRawB64", ldRawResponse)
		Return
	End Sub
	
	' setup raw
	Private Sub setupRaw()
		Dim ldRawResponse As New Responder(Of String)(AddressOf ldRawHistory, AddressOf ldRawError)
		Me.nc.Call("getRawB64", ldRawResponse)
	End Sub
	
	' disconnect handler
	Private Sub disconnectHandler(sender As [Object], evt As EventArgs)
		Me.bConnected = false
		If clientHB IsNot Nothing Then clientHB.Change(0,-1)
		' A remaining user name means the drop was not asked for, so retries restart every 5
		' seconds with a fresh counter.
		If Not (Me.depoUser.Length = 0) Then
			Me.ncCount = 0
			Me.ncTimer.Change(0,5000)
		Else
			If ncTimer IsNot Nothing Then Me.ncTimer.Dispose()
			' Clearing nc makes the next remote connect build a new connection with fresh
			' handlers.
			Me.nc = Nothing
			BeginInvoke(New EventHandler(AddressOf setConnectionStatus))
		End If
	End Sub

	' status handler
	Private Sub statusHandler(sender As [Object], evt As NetStatusEventArgs)
		Dim info As Dictionary(Of String, Object) = evt.Info
		Dim level As String = info("level").ToString()
		Dim code As String = info("code").ToString()
		' reset connection processing
		If bConnProc = true Then
			bConnProc = false
		End If
		' update display
		Dim args(0) As Object
		If code = "NetConnection.Connect.Rejected" Then
			Dim appInfo As String = "Unable to connect. "
			If info.ContainsKey("application") Then
				' The rejection detail comes from the server's application object.
				appInfo = appInfo & info("application").Item("message")
			End If
			' end process
			Me.BeginInvoke(New gotRejected(AddressOf destroyNetConn), New Object() {appInfo})
		End If
		Dim dispmsg As String = level & " - " & code
		args(0) = dispmsg
		Me.BeginInvoke(New displayUpdate(AddressOf updateInfoDisplay), args)
	End Sub
	
	Private Sub initNetConn()
		' The existing object is kept, so its handlers are never added twice.
		If Not (Me.nc Is Nothing) Then
			Exit Sub
		Else
			Me.nc = New NetConnection()
			Me.nc.Client = ldClient
			' AMF0 encoding is set before any connect.
			Me.nc.ObjectEncoding = ObjectEncoding.AMF0
			' add FMS subscriptions
			AddHandler Me.nc.OnConnect, AddressOf connectHandler
			AddHandler Me.nc.NetStatus, AddressOf statusHandler
			AddHandler Me.nc.OnDisconnect, AddressOf disconnectHandler
		End If
	End Sub
	
	' dactivate connect process
	Private Sub destroyNetConn(ByVal msg As String)
		' 64 lies above the retry limit, so any tick still queued exits.
		Me.ncCount = 64
		Me.ncTimer.Dispose()
		' Clearing the user before closing makes disconnectHandler tear down instead of
		' reconnecting.
		Me.depoUser = ""
		Me.sessionKey = ""
		If Not (msg Is Nothing) Then MsgBox(msg)
		If Not (Me.nc Is Nothing) Then Me.nc.Close()
	End Sub
	
	' connect to FMS
	Public Sub connect2fms()
		Me.myPerms = New PermissionsObj()
		' Needs connInfo from Btn_remoteClick, which already checked ReceiveRaw is positive.
		Me.myPerms.ReceiveRaw = Convert.ToBoolean(Me.connInfo.ReceiveRaw)
		Me.myInfo = New UserInfo(Me.depoUser)
		Me.myInfo.chatGroupID = Me.connInfo.DCG_ID
		Me.myInfo.Permissions = Me.myPerms
		Me.myInfo.dsKey = Me.sessionKey
		Me.myInfo.phpsession = Me.mySessionID()
		Me.myInfo.MeetID = connInfo.Meet_ID
		' make url
		Me.ncUrl = "rtmp://" & Me.connInfo.Meet_MSDomain & ":" & Me.connInfo.Meet_MSDefaultPort.ToString & "/norvonor/" & Me.connInfo.Meet_ID.ToString
		' reset conn counter
		Me.ncCount = 0
		' The first attempt comes after 100 ms, then one every 10 seconds until connected or out
		' of tries.
		Me.ncTimer = New Threading.Timer(New Threading.TimerCallback(AddressOf ncTickHandler),Me.myInfo,100,10000)
	End Sub
	
	' create session ID
    Private Function mySessionID() As String
    	Dim rgen As System.Random = new System.Random()
    	' Random.Next excludes the upper bound, so the number runs from 101010 to 999998.
    	Return "directSession_" & rgen.Next(101010,999999).ToString
    End Function

	' clear debug box
	Private Sub clearDebug(ByVal sender As Object, ByVal evt As EventArgs)
	End Sub
	
	' save config to XML file
	Private Sub saveConfig(ByVal prop As String, ByVal nuvalue As String)
		Dim configFile As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
		' The key must already exist in appSettings for its value to be set.
		configFile.AppSettings.Settings(prop).Value = nuvalue
		Try
			configFile.Save(ConfigurationSaveMode.Minimal)
			' Refreshing lets later AppSettings reads see the saved value; a failed save is
			' ignored and the old value stays.
			ConfigurationManager.RefreshSection(configFile.AppSettings.SectionInformation.Name)
		Catch ex As Exception
			' Nothing
		End Try
	End Sub
	
	' set interactivity as appropriate
	Private Sub setConnectionStatus()
		' The remote connection takes precedence over the local client when choosing the label and
		' buttons.
		If bConnected = true Then
			lbl_depocnxn.Text = "Connected to remote deposition."
			btn_disconnect.Enabled = true
			btn_local.Enabled = false
			btn_remote.Enabled = false
		ElseIf localRTClient.active = true Then
			lbl_depocnxn.Text = "Connected to local deposition."
			btn_disconnect.Enabled = true
			btn_local.Enabled = false
			btn_remote.Enabled = false
		Else
			lbl_depocnxn.Text = "Not connected"
			btn_disconnect.Enabled = false
			btn_local.Enabled = true
			btn_remote.Enabled = true
		End If
	End Sub

	Public Sub MainFormLoad(ByVal sender As Object, ByVal e As EventArgs)
		startComPort()
	End Sub
	
	Public Sub Label1Click(ByVal sender As Object, ByVal e As EventArgs)
		If Me.txt_status.Visible Then
			Me.txt_status.Visible = False
		Else
			Me.txt_status.Visible = True
		End If
	End Sub
	
	Public Sub PreferencesToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
		Dim comForm As New ComPortForm()
		Dim tstr As String = comForm.getComData
		Me.memLastUser = comForm.memorizeRemote
		' An empty choice or the same port leaves the open port alone.
		If tstr.Length > 0 And Not(tstr = Me.myComPort) Then
			stopComPort()
			Me.myComPort = tstr
			' The chosen port opens on a pool thread 1 s after the old one is closed. It
			' restarts only when a non-empty choice differs from myComPort.
			Me.portTimer = New Threading.Timer(AddressOf delayedConnect, Nothing,1000,-1)
		End If
	End Sub
	
	Public Sub ExitToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
		Me.Close()
	End Sub
	
	Public Sub AboutToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
		' prepare info
		Dim msg As String = Application.ProductName & " " & Application.ProductVersion
		MsgBox(msg)
	End Sub
	
	Public Sub Btn_remoteClick(ByVal sender As Object, ByVal e As EventArgs)
		' pop UI
		Dim remoteForm As LDRemoteForm
		Dim ldClientKey As String
		If Me.memLastUser Then
			' A remembered user name is passed to the form as a default.
			remoteForm = New LDRemoteForm(Me.lastUser)
		Else
			remoteForm = New LDRemoteForm()
		End If
		ldClientKey = remoteForm.getClientKey.Trim
		' An empty key means the form was left without input, so nothing happens.
		If ldClientKey.Length < 1 Then Exit Sub
		' get name
		Me.depoUser = remoteForm.getUserName.Trim
		' confirm the key
		Try
			Me.connInfo = Me.smgr.getGuestConnectInfo(ldClientKey)
			' A missing meeting name marks an unknown key; Exit Try still reaches the check below,
			' which must then fail for no connection to start.
			If Me.connInfo.Meet_Name Is Nothing Then
				Dim msgstr As String = "'" & ldClientKey & "' is not a valid key."
				MsgBox(msgstr)
				Me.depoUser = ""
				Me.sessionKey = ""
				Exit Try
			End If
			If Me.connInfo.ReceiveRaw < 1 Then
				MsgBox("Steno stream access is denied.")
				Me.depoUser = ""
				Me.sessionKey = ""
			End If
		Catch ex as Exception
			Dim msgstr As String = "Unable to validate key. Please check your network connection."
			MsgBox(msgstr)
			Me.depoUser = ""
			' On a service failure connInfo may be unset, so the method returns before reading it.
			Exit Sub
		End Try
		' confirm connection
		If Me.connInfo.Meet_ID > 0 And Me.connInfo.ReceiveRaw > 0 Then
			Me.sessionKey = ldClientKey
			' Without a typed name the invite name from the service is used.
			If Me.depoUser.Length < 1 Then Me.depoUser = Me.connInfo.Invite_Name
			' init net connection to FMS
			If Me.nc Is Nothing Then initNetConn()
			' Posting connect2fms lets this click handler return before the retry timer starts.
			BeginInvoke(New EventHandler(AddressOf connect2fms))
		End If
	End Sub
	
	Public Sub Btn_localClick(ByVal sender As Object, ByVal e As EventArgs)
		' pop UI
		Dim localForm As LDLocalForm
		Dim localIP As String
		' A remembered host must be at least two characters long to be offered as a default.
		If Me.memLastLocal And Me.lastLocal.Length > 1 Then
			localForm = New LDLocalForm(Me.lastLocal)
		Else
			localForm = New LDLocalForm()
		End If
		localIP = localForm.getLocalIP
		If localIP.Length < 1 Then Exit Sub
		' declare IP
		Me.lcHost = localForm.getLocalIP()
		' disable buttons
		Me.btn_local.Enabled = false
		' Buttons stay disabled until a status from the local client makes setConnectionStatus set
		' them again.
		Me.btn_remote.Enabled = false
		' set client params
		Me.localRTClient.port = Me.lcPort
		Me.localRTClient.host = Me.lcHost
		Me.localRTClient.startup(localForm.getLocalPass())
	End Sub
	
	Public Sub Btn_disconnectClick(ByVal sender As Object, ByVal e As EventArgs)
		' kill local connection
		If localRTClient.active = true Then
			localRTClient.stopit()
		Else
			' kill remote connection
			Me.depoUser = ""
			' depoUser is cleared before the teardown so the resulting disconnect does not retry.
			destroyNetConn(Nothing)
		End If
	End Sub
	
	' open the docs!
	Public Sub DocumentationToolStripMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
		' The help page is opened from the docs folder beside the executable.
		Dim docString As String = "file:\\" & Application.StartupPath & "\docs\index.html"
		System.Diagnostics.Process.Start(docString)
	End Sub
End Class
