''' <summary>
''' The COM port that MainForm opens at start and moves on Preferences, and what
''' it writes there.
''' </summary>
<Collection("ZentaRel")>
Public Class ComPortTests
	<Fact>
	Public Sub DeclaredPortOpensAtStart()
		Dim form As MainForm = StartMainForm()
		Try
			Assert.True(WaitFor(Function() TextOf(form, "lbl_portstatus") = "Connected - COM5"))
			Assert.True(form.comm.IsOpen)
		Finally
			StopMainForm(form)
		End Try
	End Sub

	<Fact>
	Public Sub StenoReachesThePortDecodedAndIsCounted()
		Dim form As MainForm = StartMainForm()
		Try
			WaitFor(Function() form.comm.IsOpen)
			TakePeer("COM5", {}, 200)
			' "é" (0xE9) travels as the pair 0xC3 0xA9
			form.ldStenoHandler(New Byte() {65, &HC3, &HA9, 66})
			Assert.Equal(New Byte() {65, &HE9, 66}, TakePeer("COM5", New Byte(2) {}))
			Assert.True(WaitFor(Function() TextOf(form, "lbl_bytecount") = "3"))
		Finally
			StopMainForm(form)
		End Try
	End Sub

	<Fact>
	Public Sub PreferencesMovesThePortAndCancelChangesNothing()
		Dim form As MainForm = StartMainForm()
		Try
			WaitFor(Function() form.comm.IsOpen)
			ChoosePort(form, "COM6")
			Assert.True(WaitFor(Function() TextOf(form, "lbl_portstatus") = "Connected - COM6"))
			Assert.Equal("COM6", form.comm.PortName)

			Later(Sub() form.PreferencesToolStripMenuItemClick(Nothing, EventArgs.Empty))
			Dim dialog As Form = WaitForm(Function(f) TypeOf f Is ComPortForm)
			Assert.Equal("COM6", TextOf(dialog, "cmb_port"))
			Answer(dialog, "btn_cancel")
			Threading.Thread.Sleep(1500)
			Assert.Equal("Connected - COM6", TextOf(form, "lbl_portstatus"))

			' "Virtual" asks the driver, whose licence check refuses
			ChoosePort(form, "Virtual")
			Assert.Equal("VPLIC: No COM port available.", TakeMessage())
			Assert.False(form.comm.IsOpen)
			Assert.Equal("COM Port Closed", TextOf(form, "lbl_portstatus"))

			ChoosePort(form, "COM9")
			Assert.StartsWith("ZentaRel: Error connecting to COM9", TakeMessage())
			Assert.False(form.comm.IsOpen)
		Finally
			StopMainForm(form)
		End Try
	End Sub

	Private Sub ChoosePort(form As MainForm, port As String)
		Later(Sub() form.PreferencesToolStripMenuItemClick(Nothing, EventArgs.Empty))
		Answer(WaitForm(Function(f) TypeOf f Is ComPortForm), "btn_ok", "cmb_port", port)
	End Sub

	<Fact>
	Public Sub AboutShowsTheVersionAndExitCloses()
		Dim form As MainForm = StartMainForm()
		Later(Sub() form.AboutToolStripMenuItemClick(Nothing, EventArgs.Empty))
		Assert.Matches("^ZentaRel: .+ \d+\.\d+\.\d+", TakeMessage())
		Assert.True(IO.File.Exists(IO.Path.Combine(Application.StartupPath, "docs", "index.html")))
		Later(Sub() form.ExitToolStripMenuItemClick(Nothing, EventArgs.Empty))
		Assert.True(WaitFor(Function() form.IsDisposed))
		form.comm.Close()
	End Sub

	<Fact>
	Public Sub StatusLogToggles()
		Dim form As MainForm = StartMainForm()
		Try
			Dim shown As Func(Of Boolean) = Function() OnUi(Function() Find(Of TextBox)(form, "txt_status").Visible)
			Assert.False(shown())
			Later(Sub() form.Label1Click(Nothing, EventArgs.Empty))
			Assert.True(WaitFor(shown))
			Later(Sub() form.Label1Click(Nothing, EventArgs.Empty))
			Assert.True(WaitFor(Function() Not shown()))
		Finally
			StopMainForm(form)
		End Try
	End Sub
End Class
