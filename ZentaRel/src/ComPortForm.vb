Imports System.Configuration

''' <summary>
''' Lets the user choose the COM port ("Virtual" or a COMn name) and whether the remote user's
''' name is remembered. The choice is saved under the keys that MainForm reads.
''' </summary>
Public Class ComPortForm
	Inherits System.Windows.Forms.Form
	Private comData As String
	Private memRemote As Boolean
	Private cmb_port As ComboBox
	Private chk_remember As CheckBox
	Private btn_ok As Button
	Private btn_cancel As Button

	''' <summary>
	''' Creates the dialog with the current settings and shows it until it is closed
	''' </summary>
	Public Sub New()
		InitializeComponent()
		comData = ""
		' read from the file: under Mono, AppSettings keeps the values it first read
		Dim settings As KeyValueConfigurationCollection = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings
		memRemote = Convert.ToBoolean(Convert.ToInt32(settings("rememberRemoteUser").Value))
		Dim current As String = settings("comport").Value
		cmb_port.Items.Add("Virtual")
		For n As Integer = 1 To 16
			cmb_port.Items.Add("COM" & n.ToString)
		Next
		If Not cmb_port.Items.Contains(current) Then cmb_port.Items.Add(current)
		cmb_port.SelectedItem = current
		chk_remember.Checked = memRemote
		Try
			Me.ShowDialog()
		Catch e As Exception
		End Try
		Me.Close
	End Sub

	''' <summary>
	''' Gets the port chosen when the dialog was confirmed
	''' </summary>
	''' <returns>"Virtual" or a COMn name, or an empty string if cancelled</returns>
	Public Function getComData() As String
		Return comData
	End Function

	''' <summary>
	''' Gets whether the remote user's name is remembered
	''' </summary>
	Public Function memorizeRemote() As Boolean
		Return memRemote
	End Function

	Public Sub Btn_okClick(sender As Object, e As EventArgs)
		comData = cmb_port.Text
		memRemote = chk_remember.Checked
		Dim configFile As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
		configFile.AppSettings.Settings("comport").Value = comData
		configFile.AppSettings.Settings("rememberRemoteUser").Value = Convert.ToInt32(memRemote).ToString
		Try
			configFile.Save(ConfigurationSaveMode.Minimal)
		Catch ex As Exception
		End Try
		Me.Close
	End Sub

	Public Sub Btn_cancelClick(sender As Object, e As EventArgs)
		comData = ""
		Me.Close
	End Sub

	Private Sub InitializeComponent()
		Me.cmb_port = New ComboBox()
		Me.chk_remember = New CheckBox()
		Me.btn_ok = New Button()
		Me.btn_cancel = New Button()
		Me.cmb_port.DropDownStyle = ComboBoxStyle.DropDownList
		Me.cmb_port.Location = New System.Drawing.Point(12, 12)
		Me.cmb_port.Name = "cmb_port"
		Me.cmb_port.Size = New System.Drawing.Size(180, 21)
		Me.chk_remember.Location = New System.Drawing.Point(12, 39)
		Me.chk_remember.Name = "chk_remember"
		Me.chk_remember.Size = New System.Drawing.Size(180, 24)
		Me.chk_remember.Text = "Remember remote user"
		Me.btn_ok.Location = New System.Drawing.Point(12, 69)
		Me.btn_ok.Name = "btn_ok"
		Me.btn_ok.Text = "OK"
		AddHandler Me.btn_ok.Click, AddressOf Me.Btn_okClick
		Me.btn_cancel.Location = New System.Drawing.Point(117, 69)
		Me.btn_cancel.Name = "btn_cancel"
		Me.btn_cancel.Text = "Cancel"
		AddHandler Me.btn_cancel.Click, AddressOf Me.Btn_cancelClick
		Me.ClientSize = New System.Drawing.Size(204, 104)
		Me.Controls.AddRange(New Control() {Me.cmb_port, Me.chk_remember, Me.btn_ok, Me.btn_cancel})
		Me.FormBorderStyle = FormBorderStyle.FixedSingle
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.Name = "ComPortForm"
		Me.Text = "Preferences"
	End Sub
End Class
