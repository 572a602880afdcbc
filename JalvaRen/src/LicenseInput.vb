' A modal dialog collects a license key. The constructor stores the request ID and any current
' license, creates a helper, then shows itself, so creating it blocks until the dialog closes.
' Four digit boxes move focus forward when full, and the register button is enabled once the
' joined key reaches 19 characters. Afterwards, callers read getLicense: it returns the last key
' entered, an empty string after Button2, or "check-in" from verifyExisting.
Imports System.Windows.Forms

Public Class LicenseInput
	Private licData As String
	  
	''' <summary>
	''' This counts the registration attempts left. A successful verification sets it to zero, so
	''' the dialog closes.
	''' </summary>
	Private regChances As Integer = 3
	
	Private tmpTest As licensingHelper
	
	Private rqid As String
	
	Private hasLicense As Integer
	
	Private licTmp As String
	
	Public Sub New(uid As String, Optional currentLc As String = "")
		' The Me.InitializeComponent call is required for Windows Forms designer support.
		Me.InitializeComponent()
		
		 licData = ""
		 
		 rqid = uid
		  
		 If currentLc.Length > 0 Then
		 	hasLicense = 1
		 	licTmp = currentLc
		 Else
		 	hasLicense = 0
		 	licTmp = ""
		 End If
		 
		 tmpTest = new licensingHelper(1)
		 
		 Me.Capture = True
		 
		 ' ShowDialog blocks here, so New returns only after the user finishes and getLicense
		 ' already holds the outcome.
		 Me.ShowDialog()
		 Me.Close()
	End Sub
	
	Public Function getLicense() As String
		Return licData
	End Function
	
	Sub Button2Click(sender As Object, e As EventArgs)
		If licData.Length > 0
			licData = ""
		End If
		Me.Close()
	End Sub
	
	Sub enforceNumKeyPress(sender As Object, e As KeyPressEventArgs)
		Dim acceptedChars As String = "0123456789"
		Dim lkey As Int32 = convert.ToInt32(e.KeyChar)
		' Backspace (code 8) is let through so digits can be deleted. Every other non-digit key is
		' swallowed.
		If acceptedChars.IndexOf(e.KeyChar) < 0 And (lkey <> 8) Then
			e.Handled = True
		End If
		
	End Sub
	
	Public Sub txtboxOnChange (src As Object, e As EventArgs)
		Dim tmpBox As System.Windows.Forms.TextBox = src
		If (tmpBox.Text.Length = tmpBox.MaxLength) Then
			nextBox(tmpBox.TabIndex)
		End If
	End Sub
	
	Private Sub nextBox(myIndex As Integer)
		Dim boxes() As String = { "textBox2", "textBox3", "textBox4" }
		If (myIndex > 2 ) Or (myIndex < 0) Then
			Return
		End If
		
		' The full box's TabIndex picks the next box. For example, TabIndex 0 focuses textBox2.
		' Indexes outside 0 to 2 return earlier.
		Dim nextTextBox As System.Windows.Forms.Textbox = me.Controls(boxes(myIndex))
		If nextTextBox Is Nothing Then
			Return
		End If
		
		nextTextBox.Focus()
		Return
		
	End Sub
	
	Sub TextBox4TextChanged(sender As Object, e As EventArgs)
		Dim pKey As String = textBox1.Text & "-" _
			& textBox2.Text & "-" _
			& textBox3.Text & "-" _
			& textBox4.Text
			
		' Four 4-digit groups plus three hyphens give 16 + 3 = 19.
		If pKey.Length = 19 Then
			btn_Register.Enabled = True
			btn_Register.Focus()
		Else
			If btn_Register.Enabled
				btn_Register.Enabled = False
			End If
		End If
	End Sub
	
	
	Sub Btn_RegisterClick(sender As Object, e As EventArgs)
		licData = textbox1.Text & "-" _
			& textbox2.Text & "-" _
			& textbox3.Text & "-" _
			& textbox4.Text
		Dim tryZ As Integer
		
		tryZ = tmpTest.verifyKey( licData )
		
		regChances -= 1
		
		' A positive verifyKey result counts as success and forces the dialog to close.
		If tryZ > 0 Then
			regChances = 0
		End If
		
		' After three failures the dialog also closes, and licData still holds the last rejected
		' key.
		If regChances < 1
			Me.Close()
		Else 
			Msgbox(tmpTest.status)
		End If
		
	End Sub
	
	Sub verifyExisting(sender As Object, e As EventArgs)
		licData = "check-in"
		Me.Close()
	End Sub
	
	Sub LicenseInputLoad(sender As Object, e As EventArgs)
		txt_Info.Text = "To process your licensing request, please provide the following request ID to your representative:" & ControlChars.CrLf & ControlChars.CrLf & _
			rqid & ControlChars.CrLf & ControlChars.CrLf & _
			"Enter the key below."
		If hasLicense > 0 Then
			btn_manual.visible = true
			
			lbl_myLicense.visible = true
			lbl_myLicense.Text = licTmp 
		End If
			
	End Sub
End Class
