Imports System.Windows.Forms

''' <summary>
''' Form allowing the user to pre-enter thier username
''' and the key of the depo/meeting they are connecting to
''' </summary>
Public Class LDRemoteForm
	Private ldkey As String 'NorvoNor Key
	Private uname As String 'User Name
	Public Sub New()
		InitializeComponent()
		ldkey=""
		uname=""
		Me.Capture=True
		Try
			Me.ShowDialog()
		Catch e As Exception
		End Try
		Me.Close
	End Sub

	Public Sub New(user As String)
		InitializeComponent()
		ldkey=""
		uname=user
		Me.Capture=True
		Try
			Me.ShowDialog()
		Catch e As Exception
		End Try
		Me.Close
	End Sub

	Public Function getClientKey() As String
		Return ldkey
	End Function

	Public Function getUserName() As String
		Return uname
	End Function

	Public Sub Btn_cancelClick(sender As Object, e As EventArgs)
		ldkey=""
		uname=""
		Me.Close
	End Sub

	Public Sub Btn_submitClick(sender As Object, e As EventArgs)
		ldkey=txt_depokey.Text
		uname=txt_username.Text
		Me.Close
	End Sub

	Public Sub onFormLoad(sender As Object, e As EventArgs)
		txt_username.Text=uname
		txt_depokey.Text=ldkey
		' Only Submit gives a name: closing the dialog otherwise gives none.
		uname=""
	End Sub
End Class
