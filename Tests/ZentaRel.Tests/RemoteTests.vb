Imports System.Configuration
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' The Remote button checks the key with the key service and
''' connects through FluorineFx to the realtime server, both stand-ins run here.
''' </summary>
<Collection("ZentaRel")>
Public Class RemoteTests
	Implements IDisposable
	Private ReadOnly keyService As Process = StartStandIn("KeyService")
	Private ReadOnly realtime As Process = StartStandIn("RealtimeServer")
	Private ReadOnly form As MainForm = StartMainForm()

	Private Shared Function StartStandIn(name As String) As Process
		Dim standIn As Process = Process.Start(New ProcessStartInfo("mono", name & ".exe") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
		standIn.StandardOutput.ReadLine()
		Return standIn
	End Function

	''' <summary>Types a line at the realtime server.</summary>
	Private Sub Type(line As String)
		Dim bytes As Byte() = Encoding.UTF8.GetBytes(line & vbLf)
		realtime.StandardInput.BaseStream.Write(bytes, 0, bytes.Length)
		realtime.StandardInput.BaseStream.Flush()
	End Sub

	Private ReadOnly clickDone As New Threading.ManualResetEvent(True)

	''' <summary>Clicks Remote once the last click has returned, as a user does, and answers.</summary>
	Private Sub ConnectRemote(name As String, key As String)
		Assert.True(clickDone.WaitOne(10000))
		clickDone.Reset()
		Later(Sub()
			form.Btn_remoteClick(Nothing, EventArgs.Empty)
			clickDone.Set()
		End Sub)
		Answer(WaitForm(Function(f) TypeOf f Is LDRemoteForm), "btn_submit", "txt_username", name, "txt_depokey", key)
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		StopMainForm(form)
		For Each standIn As Process In {keyService, realtime}
			If Not standIn.HasExited Then standIn.Kill()
			standIn.WaitForExit()
		Next
	End Sub

	<Fact>
	Public Sub ValidKeyGetsHistoryThenLiveSteno()
		WaitFor(Function() form.comm.IsOpen)
		TakePeer("COM5", {}, 200)
		Type("history")
		ConnectRemote("Pat", "KEY42")
		Assert.True(WaitFor(Function() TextOf(form, "lbl_depocnxn") = "Connected to remote deposition."))
		Assert.Equal(Encoding.ASCII.GetBytes("history" & vbCrLf), TakePeer("COM5", New Byte(8) {}))
		Type("olé")
		Assert.Equal(New Byte() {111, 108, &HE9, 13, 10}, TakePeer("COM5", New Byte(4) {}))
		Type("/b64 ok")
		Assert.Equal(Encoding.ASCII.GetBytes("ok" & vbCrLf), TakePeer("COM5", New Byte(3) {}))
		Assert.True(WaitFor(Function() TextOf(form, "lbl_bytecount") = "18"))
		Assert.Equal("Pat", ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings("lastRemoteUser").Value)
		Type("/clear")
		Type("x")
		Assert.True(WaitFor(Function() TextOf(form, "lbl_bytecount") = "3"))

		Later(Sub() form.Btn_disconnectClick(Nothing, EventArgs.Empty))
		Assert.True(WaitFor(Function() TextOf(form, "lbl_depocnxn") = "Not connected"))
		Assert.True(OnUi(Function() Find(Of Button)(form, "btn_remote").Enabled))
	End Sub

	''' <summary>
	''' Answers two connects in place of the realtime server, each time sending live text just
	''' before the answer to getRawB64 ("history" and a line end, base64).
	''' </summary>
	Private Sub ServeLiveBeforeHistory(listener As Net.Sockets.TcpListener)
		For connects As Integer = 1 To 2
			Using client As Net.Sockets.TcpClient = listener.AcceptTcpClient()
				Dim reader As New IO.StreamReader(client.GetStream())
				Dim writer As New IO.StreamWriter(client.GetStream()) With {.AutoFlush = True}
				reader.ReadLine()
				writer.WriteLine("{""kind"":""status"",""info"":{""level"":""status"",""code"":""NetConnection.Connect.Success""}}")
				Dim line As String = reader.ReadLine()
				While line IsNot Nothing
					Dim request As Match = Regex.Match(line, """id"":(\d+),""method"":""(\w+)""")
					Dim value As String = "null"
					If request.Groups(2).Value = "getRawB64" Then
						writer.WriteLine("{""kind"":""call"",""method"":""receiveRawSteno"",""args"":[""live\r\n""]}")
						value = """aGlzdG9yeQ0K"""
					End If
					writer.WriteLine("{""kind"":""result"",""id"":" & request.Groups(1).Value & ",""value"":" & value & "}")
					line = reader.ReadLine()
				End While
			End Using
		Next
	End Sub

	<Fact>
	Public Sub ConnectingAgainGetsTheHistoryBeforeLiveText()
		realtime.Kill()
		realtime.WaitForExit()
		Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 19350)
		listener.Start()
		Dim server As New Threading.Thread(Sub() ServeLiveBeforeHistory(listener))
		server.IsBackground = True
		server.Start()
		WaitFor(Function() form.comm.IsOpen)
		TakePeer("COM5", {}, 200)
		Try
			For connects As Integer = 1 To 2
				ConnectRemote("Pat", "KEY42")
				Assert.True(WaitFor(Function() TextOf(form, "lbl_depocnxn") = "Connected to remote deposition."))
				Assert.Equal(Encoding.ASCII.GetBytes("history" & vbCrLf & "live" & vbCrLf), TakePeer("COM5", New Byte(14) {}))
				Later(Sub() form.Btn_disconnectClick(Nothing, EventArgs.Empty))
				Assert.True(WaitFor(Function() TextOf(form, "lbl_depocnxn") = "Not connected"))
			Next
		Finally
			listener.Stop()
		End Try
	End Sub

	<Fact>
	Public Sub RefusedKeysAndConnectsAreReported()
		ConnectRemote("", "NOPE")
		Assert.Equal("ZentaRel: 'NOPE' is not a valid key.", TakeMessage())
		ConnectRemote("", "NORAW42")
		Assert.Equal("ZentaRel: Steno stream access is denied.", TakeMessage())
		ConnectRemote("", "KEY43")
		Assert.Equal("ZentaRel: Unable to connect. The deposition has not started.", TakeMessage())
		keyService.Kill()
		keyService.WaitForExit()
		ConnectRemote("", "KEY42")
		Assert.Equal("ZentaRel: Unable to validate key. Please check your network connection.", TakeMessage())
	End Sub

	<Fact>
	Public Sub DepoServiceAnswersForKeySessionAndMeeting()
		Dim api As New JalvaRen.depoServiceAPI.APIServiceDepo() With {.Url = "http://127.0.0.1:8787/api/deposvc.php"}
		Assert.Equal("Smith v. Jones", api.getConnectInfo("KEY42").Meet_Name)
		Assert.Equal("HOST43", api.smgrConnectInfo("sess-43").dsKey)
		Assert.Equal({"Ann Smith", "Court Reporter"}, api.getAttendees(42).Select(Function(p) p.property))
		Assert.Equal("Hello, Pat", api.greet("Pat", ""))
	End Sub
End Class
