' Stand-in for the depo key service: see the summary on the module below.
Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Text
Imports System.Xml

''' <summary>
''' Stand-in for the depo key service (a server that can't be had). It answers the SOAP RPC calls
''' of ZentaRel's depoGuestService and JalvaRen's depoServiceAPI proxies from the meetings file,
''' on 127.0.0.1 at its keyServicePort. Usage: KeyService.exe [meetings.xml]
''' </summary>
Module KeyService
	Private root As XmlElement

	Sub Main(args As String())
		Dim data As New XmlDocument()
		data.Load(If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "meetings.xml")))
		root = data.DocumentElement
		Dim listener As New HttpListener()
		listener.Prefixes.Add("http://127.0.0.1:" & root.GetAttribute("keyServicePort") & "/")
		listener.Start()
		Console.WriteLine("Key service listening on " & listener.Prefixes.First())
		While True
			Dim context As HttpListenerContext = listener.GetContext()
			Try
				Answer(context)
			Catch ex As Exception
				Console.WriteLine(ex.Message)
				context.Response.StatusCode = 500
				context.Response.Close()
			End Try
		End While
	End Sub

	Private Sub Answer(context As HttpListenerContext)
		Dim request As New XmlDocument()
		request.Load(context.Request.InputStream)
		Dim body As XmlNode = request.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")(0)
		Dim method As XmlElement = body.ChildNodes.OfType(Of XmlElement)().First()
		Dim arg As Func(Of String, String) = Function(name) method.ChildNodes.OfType(Of XmlElement)().First(Function(e) e.LocalName = name).InnerText
		Console.WriteLine(method.LocalName)
		Dim result As String
		Select Case method.LocalName
			Case "greet"
				result = Field("return", "xsd:string", "Hello, " & arg("user"))
			Case "getGuestConnectInfo"
				result = ConnectInfo("guestConnectInfo", arg("key"), Nothing)
			Case "getConnectInfo"
				result = ConnectInfo("connectInfo", arg("key"), Nothing)
			Case "smgrConnectInfo"
				result = ConnectInfo("smConnectInfo", Nothing, arg("sid"))
			Case "getAttendees"
				Dim meeting As XmlElement = Meetings().FirstOrDefault(Function(m) m.GetAttribute("id") = arg("meeting"))
				Dim attendees As XmlElement() = If(meeting Is Nothing, {}, meeting.GetElementsByTagName("attendee").OfType(Of XmlElement)().ToArray())
				result = "<return xsi:type=""SOAP-ENC:Array"" SOAP-ENC:arrayType=""ns1:propValPair[" & attendees.Length & "]"">" &
					String.Concat(attendees.Select(Function(a) "<item xsi:type=""ns1:propValPair"">" & Field("property", "xsd:string", a.GetAttribute("name")) & Field("value", "xsd:string", a.GetAttribute("role")) & "</item>")) &
					"</return>"
			Case Else
				Throw New InvalidOperationException("Unknown method " & method.LocalName)
		End Select
		Dim envelope As String = "<?xml version=""1.0"" encoding=""UTF-8""?>" &
			"<SOAP-ENV:Envelope xmlns:SOAP-ENV=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:ns1=""" & method.NamespaceURI & """ xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:SOAP-ENC=""http://schemas.xmlsoap.org/soap/encoding/"" SOAP-ENV:encodingStyle=""http://schemas.xmlsoap.org/soap/encoding/"">" &
			"<SOAP-ENV:Body><ns1:" & method.LocalName & "Response>" & result & "</ns1:" & method.LocalName & "Response></SOAP-ENV:Body></SOAP-ENV:Envelope>"
		Dim bytes As Byte() = Encoding.UTF8.GetBytes(envelope)
		context.Response.ContentType = "text/xml; charset=utf-8"
		context.Response.ContentLength64 = bytes.Length
		context.Response.KeepAlive = False
		context.Response.OutputStream.Write(bytes, 0, bytes.Length)
		context.Response.Close()
	End Sub

	Private Function Meetings() As IEnumerable(Of XmlElement)
		Return root.GetElementsByTagName("meeting").OfType(Of XmlElement)()
	End Function

	''' <summary>
	''' The meeting of a guest key or of a session, as a struct of the type named; an empty struct
	''' when none fits.
	''' </summary>
	Private Function ConnectInfo(type As String, key As String, session As String) As String
		Dim guest As XmlElement = Nothing
		Dim meeting As XmlElement
		If key IsNot Nothing Then
			guest = root.GetElementsByTagName("guest").OfType(Of XmlElement)().FirstOrDefault(Function(g) g.GetAttribute("key") = key)
			meeting = If(guest Is Nothing, Nothing, DirectCast(guest.ParentNode, XmlElement))
		Else
			meeting = Meetings().FirstOrDefault(Function(m) m.GetAttribute("session") = session)
		End If
		Dim fields As New StringBuilder()
		If meeting IsNot Nothing Then
			If type = "smConnectInfo" Then fields.Append(Field("dsKey", "xsd:string", meeting.GetAttribute("hostKey")))
			If type = "guestConnectInfo" Then fields.Append(Field("DCG_ID", "xsd:int", meeting.GetAttribute("chatGroup")))
			fields.Append(Field("Meet_ID", "xsd:int", meeting.GetAttribute("id")))
			fields.Append(Field("Meet_Name", "xsd:string", meeting.GetAttribute("name")))
			fields.Append(Field("Meet_MSDefaultProtocol", "xsd:string", "rtmp"))
			fields.Append(Field("Meet_MSDomain", "xsd:string", root.GetAttribute("realtimeHost")))
			fields.Append(Field("Meet_MSDefaultPort", "xsd:int", root.GetAttribute("realtimePort")))
			fields.Append(Field("Meet_MSApplication", "xsd:string", "norvonor"))
			If guest IsNot Nothing AndAlso type = "guestConnectInfo" Then
				fields.Append(Field("Invite_Name", "xsd:string", guest.GetAttribute("invite")))
				fields.Append(Field("ReceiveRaw", "xsd:int", guest.GetAttribute("receiveRaw")))
			End If
		End If
		Return "<return xsi:type=""ns1:" & type & """>" & fields.ToString() & "</return>"
	End Function

	Private Function Field(name As String, type As String, value As String) As String
		Return "<" & name & " xsi:type=""" & type & """>" & SecurityElement.Escape(value) & "</" & name & ">"
	End Function
End Module
