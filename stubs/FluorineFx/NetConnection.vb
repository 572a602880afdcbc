' Stand-in for FluorineFx's NetConnection. Its wire format is simpler than RTMP: one JSON object
' a line over TCP, spoken by the realtime server stand-in (stubs/RealtimeServer).
Imports System.IO
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Web.Script.Serialization

Namespace FluorineFx.Net
	Public Class NetConnection
		Private Shared ReadOnly json As New JavaScriptSerializer()
		Private ReadOnly gate As New Object()
		Private link As TcpClient
		Private writer As StreamWriter
		Private connected As Boolean
		Private lastId As Integer
		Private ReadOnly pending As New Dictionary(Of Integer, IAnswer)

		''' <summary>The object whose methods the server calls by name.</summary>
		Public Property Client As Object
		Public Property ObjectEncoding As ObjectEncoding

		Public Event OnConnect As EventHandler
		Public Event NetStatus As NetStatusHandler
		Public Event OnDisconnect As EventHandler

		''' <summary>
		''' Opens host and port of rtmp://host:port/application/instance and hands over the
		''' params. Throws when the host can't be reached; the answer comes as NetStatus.
		''' </summary>
		Public Sub Connect(command As String, ParamArray arguments As Object())
			Dim target As New Uri(command)
			Dim tcp As New TcpClient(target.Host, target.Port)
			Dim stream As NetworkStream = tcp.GetStream()
			SyncLock gate
				link = tcp
				connected = False
				writer = New StreamWriter(stream, New UTF8Encoding(False))
			End SyncLock
			Send(New Dictionary(Of String, Object) From {{"kind", "connect"}, {"app", target.AbsolutePath.Trim("/"c)}, {"args", arguments}})
			Dim reader As New StreamReader(stream, Encoding.UTF8)
			Dim listener As New Thread(Sub() Listen(tcp, reader))
			listener.IsBackground = True
			listener.Start()
		End Sub

		''' <summary>Calls a server method; its result or error goes to the responder.</summary>
		Public Sub [Call](method As String, responder As Object, ParamArray arguments As Object())
			Dim id As Integer
			SyncLock gate
				lastId += 1
				id = lastId
				If TypeOf responder Is IAnswer Then pending(id) = DirectCast(responder, IAnswer)
			End SyncLock
			Send(New Dictionary(Of String, Object) From {{"kind", "call"}, {"id", id}, {"method", method}, {"args", arguments}})
		End Sub

		Public Sub Close()
			Dim tcp As TcpClient = link
			If tcp IsNot Nothing Then tcp.Close()
		End Sub

		Private Sub Send(message As Dictionary(Of String, Object))
			SyncLock gate
				If writer Is Nothing Then Throw New IOException("Not connected.")
				writer.WriteLine(json.Serialize(message))
				writer.Flush()
			End SyncLock
		End Sub

		Private Sub Listen(tcp As TcpClient, reader As StreamReader)
			Try
				Dim line As String = reader.ReadLine()
				While line IsNot Nothing
					Dispatch(DirectCast(json.DeserializeObject(line), Dictionary(Of String, Object)))
					line = reader.ReadLine()
				End While
			Catch ex As Exception
			End Try
			tcp.Close()
			Dim wasConnected As Boolean
			SyncLock gate
				If link IsNot tcp Then Return
				wasConnected = connected
				connected = False
				link = Nothing
				writer = Nothing
				pending.Clear()
			End SyncLock
			If wasConnected Then
				RaiseStatus("status", "NetConnection.Connect.Closed")
				RaiseEvent OnDisconnect(Me, EventArgs.Empty)
			End If
		End Sub

		Private Sub Dispatch(message As Dictionary(Of String, Object))
			Select Case CStr(message("kind"))
				Case "status"
					Dim info As ASObject = DirectCast(Fit(message("info"), GetType(ASObject)), ASObject)
					If CStr(info("code")) = "NetConnection.Connect.Success" Then connected = True
					RaiseEvent NetStatus(Me, New NetStatusEventArgs(info))
					If connected Then RaiseEvent OnConnect(Me, EventArgs.Empty)
				Case "result", "fault"
					Dim answer As IAnswer = Nothing
					SyncLock gate
						Dim id As Integer = CInt(message("id"))
						If pending.TryGetValue(id, answer) Then pending.Remove(id)
					End SyncLock
					If answer IsNot Nothing Then answer.Answer(message("value"), CStr(message("kind")) = "fault")
				Case "call"
					Dim target As MethodInfo = If(Client Is Nothing, Nothing, Client.GetType().GetMethod(CStr(message("method"))))
					If target Is Nothing Then Return
					Dim given As IList = DirectCast(message("args"), IList)
					Dim params As ParameterInfo() = target.GetParameters()
					Dim values(params.Length - 1) As Object
					For i As Integer = 0 To params.Length - 1
						If i < given.Count Then
							values(i) = Fit(given(i), params(i).ParameterType)
						ElseIf params(i).IsOptional Then
							values(i) = params(i).DefaultValue
						End If
					Next
					target.Invoke(Client, values)
			End Select
		End Sub

		Private Sub RaiseStatus(level As String, code As String)
			Dim info As New ASObject From {{"level", level}, {"code", code}}
			RaiseEvent NetStatus(Me, New NetStatusEventArgs(info))
		End Sub

		''' <summary>
		''' Fits a value read off the wire to a parameter's type: objects become ASObjects,
		''' lists become arrays of the element type, plain values are converted.
		''' </summary>
		Friend Shared Function Fit(value As Object, type As Type) As Object
			If type.IsByRef Then type = type.GetElementType()
			If value Is Nothing Then Return Nothing
			If TypeOf value Is IDictionary(Of String, Object) Then
				Dim obj As New ASObject()
				For Each pair As KeyValuePair(Of String, Object) In DirectCast(value, IDictionary(Of String, Object))
					obj(pair.Key) = Fit(pair.Value, GetType(Object))
				Next
				Return obj
			End If
			If TypeOf value Is IList AndAlso Not TypeOf value Is String Then
				Dim elementType As Type = If(type.IsArray, type.GetElementType(), GetType(Object))
				Dim items As IList = DirectCast(value, IList)
				Dim result As Array = Array.CreateInstance(elementType, items.Count)
				For i As Integer = 0 To items.Count - 1
					result.SetValue(Fit(items(i), elementType), i)
				Next
				Return result
			End If
			If TypeOf value Is IConvertible AndAlso type IsNot GetType(Object) AndAlso Not type.IsInstanceOfType(value) Then
				Return Convert.ChangeType(value, type)
			End If
			Return value
		End Function
	End Class
End Namespace
