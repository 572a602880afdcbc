Imports System.Configuration
Imports System.Text

''' <summary>
''' The Local button connects LocalClient to a JalvaRen LocalServer, whose text
''' reaches the port decoded.
''' </summary>
<Collection("ZentaRel")>
Public Class LocalTests
	Private Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

	Private Sub ConnectLocal(form As MainForm, host As String, password As String)
		Later(Sub() form.Btn_localClick(Nothing, EventArgs.Empty))
		Answer(WaitForm(Function(f) TypeOf f Is LDLocalForm), "btn_connect", "txt_localaddr", host, "txt_localpass", password)
	End Sub

	<Fact>
	Public Sub HistoryThenLiveTextReachThePortAndResetZeroesTheCount()
		Dim server As New JalvaRen.LocalServer(8181)
		server.password = "secret"
		server.stenoProtocol = "Caseview"
		server.servStart()
		Dim form As MainForm = StartMainForm()
		Try
			server.distrib(Latin1.GetBytes("café "))
			WaitFor(Function() form.comm.IsOpen)
			TakePeer("COM5", {}, 200)
			ConnectLocal(form, server.serverIP, "secret")
			Assert.True(WaitFor(Function() TextOf(form, "lbl_depocnxn") = "Connected to local deposition."))
			' the history, then the server's end-of-history mark (space, backspace)
			Assert.Equal(Latin1.GetBytes("café  " & vbBack), TakePeer("COM5", New Byte(6) {}))
			server.distrib(Latin1.GetBytes("olé"))
			Assert.Equal(Latin1.GetBytes("olé"), TakePeer("COM5", New Byte(2) {}))
			Assert.True(WaitFor(Function() TextOf(form, "lbl_bytecount") = "10"))
			Assert.Equal(server.serverIP, ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings("lastIP").Value)

			server.clearText()
			Assert.True(WaitFor(Function() TextOf(form, "lbl_bytecount") = "0"))

			Later(Sub() form.Btn_disconnectClick(Nothing, EventArgs.Empty))
			Assert.True(WaitFor(Function() TextOf(form, "lbl_depocnxn") = "Not connected"))
			Assert.True(OnUi(Function() Find(Of Button)(form, "btn_local").Enabled))
		Finally
			server.servStop()
			StopMainForm(form)
		End Try
	End Sub

	<Fact>
	Public Sub WrongPasswordIsReported()
		Dim server As New JalvaRen.LocalServer(8181)
		server.password = "secret"
		Dim form As MainForm = StartMainForm()
		Try
			server.servStart()
			ConnectLocal(form, server.serverIP, "wrong")
			Assert.Equal("ZentaRel: Server closed connection.", TakeMessage())
			Assert.True(WaitFor(Function() TextOf(form, "lbl_depocnxn") = "Not connected"))
		Finally
			server.servStop()
			StopMainForm(form)
		End Try
	End Sub
End Class
