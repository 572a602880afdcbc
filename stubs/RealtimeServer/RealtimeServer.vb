' Stand-in for the realtime server: see the summary on the module below.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Web.Script.Serialization
Imports System.Xml

''' <summary>
''' Stand-in for the realtime server's "norvonor" application (a server that can't be had),
''' speaking the FluorineFx stand-in's JSON lines on its realtimeHost and realtimePort. It accepts
''' a connect whose dsKey is a guest key of the open meeting named in the URL. Each line typed on
''' standard input goes to every client as receiveRawSteno and into the history that getRawB64
''' answers; "/b64 text" sends the text as receiveB64Steno, "/clear" clears the history and sends
''' clearAllSteno. Usage: RealtimeServer.exe [meetings.xml]
''' </summary>
Module RealtimeServer
	Private ReadOnly json As New JavaScriptSerializer()
	Private ReadOnly clients As New List(Of StreamWriter)
	Private ReadOnly history As New StringBuilder()
	Private root As XmlElement

	Sub Main(args As String())
		Dim data As New XmlDocument()
		data.Load(If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "meetings.xml")))
		root = data.DocumentElement
		Dim listener As New TcpListener(IPAddress.Parse(root.GetAttribute("realtimeHost")), Integer.Parse(root.GetAttribute("realtimePort")))
		listener.Start()
		Console.WriteLine("Realtime server listening on " & listener.LocalEndpoint.ToString())
		Dim acceptor As New Thread(Sub()
			While True
				Dim client As TcpClient = listener.AcceptTcpClient()
				Dim worker As New Thread(Sub() Serve(client))
				worker.IsBackground = True
				worker.Start()
			End While
		End Sub)
		acceptor.IsBackground = True
		acceptor.Start()

		Dim input As New StreamReader(Console.OpenStandardInput(), Encoding.UTF8)
		Dim line As String = input.ReadLine()
		While line IsNot Nothing
			SyncLock clients
				If line = "/clear" Then
					history.Clear()
					Broadcast("clearAllSteno")
				ElseIf line.StartsWith("/b64 ") Then
					Dim text As String = line.Substring(5) & vbCrLf
					history.Append(text)
					Broadcast("receiveB64Steno", Convert.ToBase64String(Encoding.UTF8.GetBytes(text)))
				Else
					history.Append(line & vbCrLf)
					Broadcast("receiveRawSteno", line & vbCrLf)
				End If
			End SyncLock
			line = input.ReadLine()
		End While
	End Sub

	Private Sub Broadcast(method As String, ParamArray arguments As Object())
		For Each client As StreamWriter In clients.ToArray()
			Send(client, New Dictionary(Of String, Object) From {{"kind", "call"}, {"method", method}, {"args", arguments}})
		Next
	End Sub

	Private Sub Send(client As StreamWriter, message As Dictionary(Of String, Object))
		Try
			SyncLock client
				client.WriteLine(json.Serialize(message))
				client.Flush()
			End SyncLock
		Catch ex As IOException
		End Try
	End Sub

	''' <summary>Why a connect is refused, or Nothing when it is accepted.</summary>
	Private Function Refusal(app As String, params As Object()) As String
		Dim parts As String() = app.Split("/"c)
		Dim meeting As XmlElement = root.GetElementsByTagName("meeting").OfType(Of XmlElement)().FirstOrDefault(Function(m) parts.Length = 2 AndAlso m.GetAttribute("id") = parts(1))
		If parts(0) <> "norvonor" OrElse meeting Is Nothing Then Return "No such deposition."
		Dim user As Dictionary(Of String, Object) = If(params.Length > 0, TryCast(params(0), Dictionary(Of String, Object)), Nothing)
		Dim key As Object = Nothing
		If user Is Nothing OrElse Not user.TryGetValue("dsKey", key) OrElse Not meeting.GetElementsByTagName("guest").OfType(Of XmlElement)().Any(Function(g) g.GetAttribute("key") = CStr(key)) Then
			Return "Invalid key."
		End If
		If meeting.GetAttribute("open") <> "1" Then Return "The deposition has not started."
		Return Nothing
	End Function

	Private Sub Serve(client As TcpClient)
		Dim stream As NetworkStream = client.GetStream()
		Dim reader As New StreamReader(stream, Encoding.UTF8)
		Dim writer As New StreamWriter(stream, New UTF8Encoding(False))
		Try
			Dim hello As Dictionary(Of String, Object) = DirectCast(json.DeserializeObject(reader.ReadLine()), Dictionary(Of String, Object))
			Dim refused As String = Refusal(CStr(hello("app")), DirectCast(hello("args"), Object()))
			Dim info As New Dictionary(Of String, Object) From {{"level", If(refused Is Nothing, "status", "error")}, {"code", If(refused Is Nothing, "NetConnection.Connect.Success", "NetConnection.Connect.Rejected")}}
			If refused IsNot Nothing Then info("application") = New Dictionary(Of String, Object) From {{"message", refused}}
			Console.WriteLine(hello("app").ToString() & ": " & info("code").ToString())
			SyncLock clients
				Send(writer, New Dictionary(Of String, Object) From {{"kind", "status"}, {"info", info}})
				If refused Is Nothing Then clients.Add(writer)
			End SyncLock
			If refused IsNot Nothing Then Return
			Dim line As String = reader.ReadLine()
			While line IsNot Nothing
				Dim request As Dictionary(Of String, Object) = DirectCast(json.DeserializeObject(line), Dictionary(Of String, Object))
				Dim answer As New Dictionary(Of String, Object) From {{"kind", "result"}, {"id", request("id")}, {"value", Nothing}}
				Select Case CStr(request("method"))
					Case "getRawB64"
						SyncLock clients
							answer("value") = Convert.ToBase64String(Encoding.UTF8.GetBytes(history.ToString()))
						End SyncLock
					Case "noStream", "stillHere"
					Case Else
						answer("kind") = "fault"
						answer("value") = "Unknown method " & CStr(request("method"))
				End Select
				Send(writer, answer)
				line = reader.ReadLine()
			End While
		Catch ex As Exception
			Console.WriteLine(ex.Message)
		Finally
			SyncLock clients
				clients.Remove(writer)
			End SyncLock
			client.Close()
		End Try
	End Sub
End Module
