Imports System
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text
''' <summary>
''' A <see cref="LocalClient">LocalClient</see> is a convenient way
''' for one ZentaRel to talk to the depo-box created by
''' another instance of the software, when running on the same subnet.
''' The client re-transmits a password from the pre-connection
''' <see cref="LDLocalForm">dialog</see>
''' </summary>
Public Class LocalClient
	Dim clientSocket as TcpClient
	Dim nStream as NetworkStream
	Dim servHost as String=""
	Dim myPass as String
	Dim portno as Integer=0
	Dim running as Boolean=false
	Dim listenThread as Thread
	Public Event status(Byval info as String)
	Public Event gotData(Byval data() as Byte)

	''' <summary>
	''' Client IP address for connection
	''' </summary>
	''' <value>Client IP Address</value>
	''' <returns>Client IP Address</returns>
	Public Property host() as String
		Get
			Return servHost
		End Get
		Set(Byval value as String)
			servHost=value
		End Set
	End Property

	''' <summary>
	''' Port number of the server
	''' </summary>
	''' <value>port number</value>
	''' <returns>port number</returns>
	Public Property port() as Integer
		Get
			Return portno
		End Get
		Set(Byval value as Integer)
			portno=value
		End Set
	End Property

	''' <summary>
	''' Returns status on active connection
	''' </summary>
	''' <value>Connection is active</value>
	''' <returns>Connection is active</returns>
	Public ReadOnly Property active() as Boolean
		Get
			Return running
		End Get
	End Property

	''' <summary>
	''' Connects to the server and starts the listener thread
	''' </summary>
	''' <param name="authtxt">Authorization string. This string is sent to the sever upon
	''' connection. A server will automatically shut down the link if the value
	''' is not a string it recognizes</param>
	Public Sub startup(authtxt as String)
		myPass="pass_" + authtxt.Trim()
		Dim msg as String
		If(portno=0) Then
			RaiseEvent status("[ERROR] Invalid server settings.")
		Else
			Try
				clientSocket=New System.Net.Sockets.TcpClient(servHost, portno)
				listenThread = new Thread(AddressOf listenToPort)
				listenThread.Start()
			Catch e As Exception
				msg="[STOP] " + e.Message
				RaiseEvent status(msg)
			End Try
		End If
	End Sub

	''' <summary>
	''' Used to tell the client to shut down
	''' </summary>
	Public Sub stopit()
		running=False
		Try
			If nStream IsNot Nothing Then
				nStream.Close()
			End If

			If clientSocket IsNot Nothing Then
				clientSocket.close()
			End If
		Catch e As Exception
		End Try
		RaiseEvent status("[STOP] Stopping listener")
	End Sub

	Private Sub listenToPort()
		Dim msg as String
		Dim lctr as Integer = 0
		Dim incomingData() as Byte=New Byte(Me.clientSocket.ReceiveBufferSize) {}
		Dim index as Integer = -1
		Dim headerEnd as Byte=AscW(">")
		Dim myPassInBytes() as Byte = Encoding.UTF8.GetBytes(Me.myPass)
		Dim datasize As Integer
		nStream=clientSocket.GetStream()
		nStream.Write(myPassInBytes, 0, myPassInBytes.Length)
		running=True
		RaiseEvent status("[START] Starting listener")
		While running
			lctr=lctr+1
			If(lctr mod 10 = 0 And My.Computer.Network.IsAvailable=false) Then
				msg="[NET_ERR] Lost network connectivity."
				RaiseEvent status(msg)
				running=false
				stopit()
				Exit While
			End If
			If clientSocket Is Nothing Then
				running = false
				Exit While
			End If
			Try
				If(lctr=50) Then
					Dim pollReturn as Boolean = clientSocket.Client.Poll(1000, SelectMode.SelectRead)
					'Check to see if nothing is available on the connection
					Dim isNothingIn as Boolean = (clientSocket.Client.Available=0)

					lctr=0
					'If pollReturn is true and isNothingIn is also true, the connection is broken
					If (pollReturn And isNothingIn) Then
						msg="[ERROR] Server closed connection."
						running=false
						stopit()
						RaiseEvent status(msg)
						Exit While
					End If
				End If
				datasize=Me.clientSocket.Available

				If(datasize>0) Then
					Dim bytesRead as Integer = nStream.read(incomingData, 0, datasize)
					Dim adat() as Byte=New Byte(bytesRead-1) {}
					If (index < 0) Then
						index = Array.IndexOf(incomingData, headerEnd)
						index = index + 1
						Array.Copy(incomingData,index,adat,0,bytesRead-index)
						Array.Resize(adat,bytesRead-index)
					Else
						Array.Copy(incomingData,adat,bytesRead)
					End If
					RaiseEvent gotData(adat)
				End If
			Catch e As Exception
				msg="[ERROR] " + e.Message
				RaiseEvent status(msg)
				running=false
				stopit()
				Exit While
			End Try
			Thread.Sleep(100)
		End While
	End Sub
End Class
