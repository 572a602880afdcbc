Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>What LocalServer sends its clients.</summary>
Public Class LocalServerTests
	Private Shared Function Receive(client As TcpClient, count As Integer) As String
		Dim got As New List(Of Byte)
		Dim buffer(1023) As Byte
		client.ReceiveTimeout = 10000
		While got.Count < count
			Dim n As Integer = 0
			Try
				n = client.GetStream().Read(buffer, 0, Math.Min(buffer.Length, count - got.Count))
			Catch ex As IOException
			End Try
			If n = 0 Then Exit While
			got.AddRange(buffer.Take(n))
		End While
		Return Encoding.GetEncoding(28591).GetString(got.ToArray())
	End Function

	Private Shared Function Connect(server As LocalServer, port As Integer, request As String) As TcpClient
		Dim client As New TcpClient(server.serverIP, port)
		Dim bytes As Byte() = Encoding.ASCII.GetBytes(request)
		client.GetStream().Write(bytes, 0, bytes.Length)
		Return client
	End Function

	Private Shared Function StartServer(port As Integer, statuses As List(Of String)) As LocalServer
		Dim server As New LocalServer(port)
		server.password = "pw"
		server.stenoProtocol = "Caseview"
		AddHandler server.localServStatus, Sub(info)
			SyncLock statuses
				statuses.Add(info)
			End SyncLock
		End Sub
		server.servStart()
		Return server
	End Function

	<Fact>
	Public Sub SessionHeaderHistoryLiveTextAndReset()
		Dim statuses As New List(Of String)
		Dim server As LocalServer = StartServer(8281, statuses)
		Try
			' above 127 a byte travels as two: 0xE9 as 0xC3 0xA9
			server.distrib(New Byte() {72, &HE9})
			Using client As TcpClient = Connect(server, 8281, "pass_pw<MARKUP_1>")
				Dim session As String = server.stenoSessionID
				Assert.Equal(session & "<Caseview>H" & ChrW(&HC3) & ChrW(&HA9) & " " & vbBack, Receive(client, session.Length + 15))
				Assert.True(WaitFor(Function() statuses.Contains("Current Count:1")), String.Join("|", statuses))
				server.distrib(Encoding.ASCII.GetBytes("live"))
				Assert.Equal("live", Receive(client, 4))

				server.clearText()
				Assert.NotEqual(session, server.stenoSessionID)
				Assert.Equal("[ReSeT]" & server.stenoSessionID & "<Caseview>", Receive(client, 7 + server.stenoSessionID.Length + 10))

				server.servStop()
				Assert.Equal("", Receive(client, 1))
			End Using
		Finally
			server.servStop()
		End Try
	End Sub

	<Fact>
	Public Sub ClientLeavingWhileLiveTextWaitsIsDropped()
		Dim server As LocalServer = StartServer(8283, New List(Of String))
		Try
			server.distrib(Encoding.ASCII.GetBytes("hist"))
			Using client As TcpClient = Connect(server, 8283, "pass_pw<MARKUP_1>")
				client.LingerState = New LingerOption(True, 0)
				Assert.EndsWith("<Caseview>hist", Receive(client, server.stenoSessionID.Length + 14))
				Assert.Equal(1, server.connections)
				' sent while the history is still going out, so it waits for the end mark
				server.distrib(Encoding.ASCII.GetBytes(New String("x"c, 8192)))
			End Using
			Assert.True(WaitFor(Function() server.connections = 0))
		Finally
			server.servStop()
		End Try
	End Sub

	<Fact>
	Public Sub PlainClientGetsFixedHeaderWrongPasswordAndPolicyRequestAreAnsweredAndDropped()
		Dim server As LocalServer = StartServer(8282, New List(Of String))
		Try
			Using client As TcpClient = Connect(server, 8282, "pass_pw")
				Assert.Equal("abcd1234<Caseview>", Receive(client, 18))
			End Using
			Using client As TcpClient = Connect(server, 8282, "pass_nope")
				Assert.EndsWith(" - Invalid password sent.", Receive(client, 200))
			End Using
			Using client As TcpClient = Connect(server, 8282, "<policy-file-request/>" & vbNullChar)
				Assert.Equal(File.ReadAllText("socketpolicy.xml"), Receive(client, 1000))
				Assert.Contains("to-ports=""8181""", server.policy)
			End Using
		Finally
			server.servStop()
		End Try
	End Sub
End Class
