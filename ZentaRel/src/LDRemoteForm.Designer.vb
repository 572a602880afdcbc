Partial Class LDRemoteForm
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Designer variable used to keep track of non-visual components.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	
	''' <summary>
	''' Disposes resources used by the form.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	''' <summary>
	''' This method is required for Windows Forms designer support.
	''' Do not change the method contents inside the source code editor. The Form designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LDRemoteForm))
		Me.lbl_depokey = New System.Windows.Forms.Label()
		Me.txt_depokey = New System.Windows.Forms.TextBox()
		Me.btn_submit = New System.Windows.Forms.Button()
		Me.btn_cancel = New System.Windows.Forms.Button()
		Me.lbl_user = New System.Windows.Forms.Label()
		Me.txt_username = New System.Windows.Forms.TextBox()
		Me.SuspendLayout
		'
		'lbl_depokey
		'
		Me.lbl_depokey.Location = New System.Drawing.Point(12, 36)
		Me.lbl_depokey.Name = "lbl_depokey"
		Me.lbl_depokey.Size = New System.Drawing.Size(76, 23)
		Me.lbl_depokey.TabIndex = 1
		Me.lbl_depokey.Text = "Your Key:"
		'
		'txt_depokey
		'
		Me.txt_depokey.Location = New System.Drawing.Point(94, 36)
		Me.txt_depokey.Name = "txt_depokey"
		Me.txt_depokey.Size = New System.Drawing.Size(139, 20)
		Me.txt_depokey.TabIndex = 3
		'
		'btn_submit
		'
		Me.btn_submit.Location = New System.Drawing.Point(12, 62)
		Me.btn_submit.Name = "btn_submit"
		Me.btn_submit.Size = New System.Drawing.Size(75, 23)
		Me.btn_submit.TabIndex = 4
		Me.btn_submit.Text = "Connect"
		Me.btn_submit.UseVisualStyleBackColor = true
		AddHandler Me.btn_submit.Click, AddressOf Me.Btn_submitClick
		'
		'btn_cancel
		'
		Me.btn_cancel.Location = New System.Drawing.Point(158, 62)
		Me.btn_cancel.Name = "btn_cancel"
		Me.btn_cancel.Size = New System.Drawing.Size(75, 23)
		Me.btn_cancel.TabIndex = 5
		Me.btn_cancel.Text = "Cancel"
		Me.btn_cancel.UseVisualStyleBackColor = true
		AddHandler Me.btn_cancel.Click, AddressOf Me.Btn_cancelClick
		'
		'lbl_user
		'
		Me.lbl_user.Location = New System.Drawing.Point(12, 9)
		Me.lbl_user.Name = "lbl_user"
		Me.lbl_user.Size = New System.Drawing.Size(76, 23)
		Me.lbl_user.TabIndex = 6
		Me.lbl_user.Text = "Your Name:"
		'
		'txt_username
		'
		Me.txt_username.Location = New System.Drawing.Point(94, 9)
		Me.txt_username.Name = "txt_username"
		Me.txt_username.Size = New System.Drawing.Size(140, 20)
		Me.txt_username.TabIndex = 2
		'
		'LDRemoteForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = true
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.ClientSize = New System.Drawing.Size(284, 262)
		Me.Controls.Add(Me.txt_username)
		Me.Controls.Add(Me.lbl_user)
		Me.Controls.Add(Me.btn_cancel)
		Me.Controls.Add(Me.btn_submit)
		Me.Controls.Add(Me.txt_depokey)
		Me.Controls.Add(Me.lbl_depokey)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.Name = "LDRemoteForm"
		Me.Text = "Remote Connection"
		AddHandler Load, AddressOf Me.onFormLoad
		Me.ResumeLayout(false)
		Me.PerformLayout
	End Sub
	Private txt_username As System.Windows.Forms.TextBox
	Private lbl_user As System.Windows.Forms.Label
	Private btn_cancel As System.Windows.Forms.Button
	Private btn_submit As System.Windows.Forms.Button
	Private txt_depokey As System.Windows.Forms.TextBox
	Private lbl_depokey As System.Windows.Forms.Label
End Class
