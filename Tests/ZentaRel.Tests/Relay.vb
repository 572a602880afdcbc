''' <summary>Starts and stops MainForm on the UI thread, as the program does.</summary>
Public Module Relay
	''' <summary>Creates MainForm and shows it, which loads it and opens its port.</summary>
	Public Function StartMainForm() As MainForm
		Dim form As MainForm = OnUi(Function() New MainForm())
		Later(Sub() form.Show())
		Return form
	End Function

	Public Sub StopMainForm(form As MainForm)
		OnUi(Function()
			form.comm.Close()
			form.Close()
			Return True
		End Function)
	End Sub
End Module
