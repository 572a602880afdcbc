Imports System
Imports System.Windows.Forms
Imports System.Security.Permissions

''' <summary>
''' Allows user to enter their password when connecting to a realtime
''' session from the same subnet ("LocalSocket")
''' </summary>
Public Partial Class LDLocalForm
	Private localIP As String
	Private localPass As String
	'Create a new local connection window
	''' <summary>
	''' Creates a new dialog box to connect to a local server
	''' </summary>
	Public Sub New
		InitializeComponent()
		localIP=""
		localPass=""
		Try
			Me.ShowDialog()
		Catch e As Exception
		End Try
		Me.Close
	End Sub

	''' <summary>
	''' Creates a new dialog box to connect to a local server with the specified address
	''' </summary>
	''' <param name="ipaddr">The IP Address. DO NOT include any port numbers here</param>
	Public Sub New(ipaddr As String)
		InitializeComponent()
		localIP = ipaddr
		localPass = ""
		Try
			Me.ShowDialog()
		Catch e As Exception
		End Try
		Me.Close
	End Sub

	Public Sub Btn_cancelClick(sender As Object, e As EventArgs)
		localIP=""
		localPass=""
		Me.Close()
	End Sub

	Public Sub Btn_connectClick(sender As Object, e As EventArgs)
		localIP=txt_localaddr.Text
		localPass=txt_localpass.Text
		Me.Close
	End Sub

	Public Sub LocalFormLoad(sender As Object, e As EventArgs)
		txt_localaddr.Text=localIP
		txt_localpass.Text=localPass
		' Only Connect gives an address: closing the dialog otherwise gives none.
		localIP=""
	End Sub

	''' <summary>
	''' Gets the IP address entered when the dialog was confirmed
	''' </summary>
	''' <returns>The entered IP address, or an empty string if cancelled</returns>
	Public Function getLocalIP() As String
		Return localIP
	End Function

	''' <summary>
	'''	Gets the password entered when the dialog was confirmed
	''' </summary>
	''' <returns>The entered password, or an empty string if cancelled</returns>
	Public Function getLocalPass() As String
		Return localPass
	End Function

	Public Sub LinkLabel1LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
		If txt_localpass.PasswordChar=Chr(0) Then
			txt_localpass.PasswordChar="*"c
		Else
			txt_localpass.PasswordChar=Chr(0)
		End If
	End Sub
End Class
