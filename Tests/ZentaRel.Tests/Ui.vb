Imports System.IO
Imports System.Threading

''' <summary>
''' Runs the forms on one UI thread with a message loop, as the program does, answers its
''' dialogs and message boxes, and reads what reaches the peer end of a serial port.
''' </summary>
Public Module Ui
	Private uiControl As Control
	Private ReadOnly peers As New Dictionary(Of String, List(Of Byte))

	Public Function OnUi(Of T)(work As Func(Of T)) As T
		SyncLock peers
			If uiControl Is Nothing Then
				' Under Mono a message box shown on a pool thread (startComPort on its timer) leaves a
				' forms context there, and the web service calls that later run on that thread hang.
				WindowsFormsSynchronizationContext.AutoInstall = False
				Dim ready As New ManualResetEvent(False)
				Dim loopThread As New Thread(Sub()
					uiControl = New Control()
					uiControl.CreateControl()
					Dim unused As IntPtr = uiControl.Handle
					ready.Set()
					Application.Run()
				End Sub)
				loopThread.IsBackground = True
				loopThread.Start()
				ready.WaitOne()
			End If
		End SyncLock
		Return DirectCast(uiControl.Invoke(work), T)
	End Function

	''' <summary>Runs the work on the UI thread without waiting, as a click does.</summary>
	Public Sub Later(work As Action)
		OnUi(Function() uiControl).BeginInvoke(work)
	End Sub

	Public Function Find(Of T As Control)(form As Control, name As String) As T
		Return DirectCast(form.Controls.Find(name, True)(0), T)
	End Function

	Public Function TextOf(form As Control, name As String) As String
		Return OnUi(Function() Find(Of Control)(form, name).Text)
	End Function

	Public Function WaitFor(condition As Func(Of Boolean), Optional timeoutMs As Integer = 10000) As Boolean
		Dim until As Date = Date.Now.AddMilliseconds(timeoutMs)
		While Not condition()
			If Date.Now > until Then Return False
			Thread.Sleep(50)
		End While
		Return True
	End Function

	''' <summary>Waits for a shown form that fits, or Nothing.</summary>
	Public Function WaitForm(fits As Func(Of Form, Boolean), Optional timeoutMs As Integer = 10000) As Form
		Dim found As Form = Nothing
		WaitFor(Function()
			found = OnUi(Function() Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso fits(f)))
			Return found IsNot Nothing
		End Function, timeoutMs)
		Return found
	End Function

	''' <summary>Waits for a message box, closes it and gives "title: text", or Nothing.</summary>
	Public Function TakeMessage(Optional timeoutMs As Integer = 10000) As String
		Dim box As Form = WaitForm(Function(f) f.GetType().Name = "MessageBoxForm", timeoutMs)
		If box Is Nothing Then Return Nothing
		Dim text As Object = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
		Dim title As String = OnUi(Function() box.Text)
		Later(Sub() box.Close())
		WaitFor(Function() OnUi(Function() Not box.Visible))
		Return title & ": " & CStr(text)
	End Function

	''' <summary>Fills the text boxes of a dialog, then clicks its button, if one is named.</summary>
	Public Sub Answer(dialog As Form, button As String, ParamArray fields As String())
		OnUi(Function()
			For i As Integer = 0 To fields.Length - 2 Step 2
				Find(Of Control)(dialog, fields(i)).Text = fields(i + 1)
			Next
			Return True
		End Function)
		If button IsNot Nothing Then Later(Sub() Find(Of Button)(dialog, button).PerformClick())
	End Sub

	''' <summary>Everything read so far at the peer end of the port, which stays open.</summary>
	Public Function Peer(port As String) As List(Of Byte)
		SyncLock peers
			If Not peers.ContainsKey(port) Then
				Dim got As New List(Of Byte)
				peers(port) = got
				Dim reader As New Thread(Sub()
					Dim stream As New FileStream(port & ".peer", FileMode.Open, FileAccess.Read)
					Dim buffer(1023) As Byte
					Dim n As Integer = stream.Read(buffer, 0, buffer.Length)
					While n > 0
						SyncLock got
							got.AddRange(buffer.Take(n))
						End SyncLock
						n = stream.Read(buffer, 0, buffer.Length)
					End While
				End Sub)
				reader.IsBackground = True
				reader.Start()
			End If
			Return peers(port)
		End SyncLock
	End Function

	''' <summary>Waits until the peer has read the bytes, and takes all it read.</summary>
	Public Function TakePeer(port As String, expected As Byte(), Optional timeoutMs As Integer = 10000) As Byte()
		Dim got As List(Of Byte) = Peer(port)
		If expected.Length = 0 Then Thread.Sleep(timeoutMs)
		WaitFor(Function()
			SyncLock got
				Return got.Count >= expected.Length
			End SyncLock
		End Function, timeoutMs)
		SyncLock got
			Dim all As Byte() = got.ToArray()
			got.Clear()
			Return all
		End SyncLock
	End Function
End Module
