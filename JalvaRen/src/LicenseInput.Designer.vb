Partial Class LicenseInput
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
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	Private Sub InitializeComponent()
		Me.textBox1 = New System.Windows.Forms.TextBox
		Me.label2 = New System.Windows.Forms.Label
		Me.label3 = New System.Windows.Forms.Label
		Me.label4 = New System.Windows.Forms.Label
		Me.textBox2 = New System.Windows.Forms.TextBox
		Me.textBox3 = New System.Windows.Forms.TextBox
		Me.textBox4 = New System.Windows.Forms.TextBox
		Me.btn_Register = New System.Windows.Forms.Button
		Me.button2 = New System.Windows.Forms.Button
		Me.txt_Info = New System.Windows.Forms.TextBox
		Me.btn_manual = New System.Windows.Forms.Button
		Me.lbl_myLicense = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'textBox1
		'
		Me.textBox1.Font = New System.Drawing.Font("DejaVu Sans Mono", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.textBox1.Location = New System.Drawing.Point(13, 147)
		Me.textBox1.MaxLength = 4
		Me.textBox1.Name = "textBox1"
		Me.textBox1.Size = New System.Drawing.Size(45, 20)
		Me.textBox1.TabIndex = 0
		AddHandler Me.textBox1.KeyPress, AddressOf Me.enforceNumKeyPress
		AddHandler Me.textBox1.TextChanged, AddressOf Me.txtboxOnChange
		'
		'label2
		'
		Me.label2.Location = New System.Drawing.Point(64, 147)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(10, 19)
		Me.label2.TabIndex = 2
		Me.label2.Text = "-"
		'
		'label3
		'
		Me.label3.Location = New System.Drawing.Point(198, 147)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(10, 19)
		Me.label3.TabIndex = 3
		Me.label3.Text = "-"
		'
		'label4
		'
		Me.label4.Location = New System.Drawing.Point(131, 149)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(10, 19)
		Me.label4.TabIndex = 4
		Me.label4.Text = "-"
		'
		'textBox2
		'
		Me.textBox2.Font = New System.Drawing.Font("DejaVu Sans Mono", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.textBox2.Location = New System.Drawing.Point(80, 147)
		Me.textBox2.MaxLength = 4
		Me.textBox2.Name = "textBox2"
		Me.textBox2.Size = New System.Drawing.Size(45, 20)
		Me.textBox2.TabIndex = 1
		AddHandler Me.textBox2.KeyPress, AddressOf Me.enforceNumKeyPress
		AddHandler Me.textBox2.TextChanged, AddressOf Me.txtboxOnChange
		'
		'textBox3
		'
		Me.textBox3.Font = New System.Drawing.Font("DejaVu Sans Mono", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.textBox3.Location = New System.Drawing.Point(147, 147)
		Me.textBox3.MaxLength = 4
		Me.textBox3.Name = "textBox3"
		Me.textBox3.Size = New System.Drawing.Size(45, 20)
		Me.textBox3.TabIndex = 2
		AddHandler Me.textBox3.KeyPress, AddressOf Me.enforceNumKeyPress
		AddHandler Me.textBox3.TextChanged, AddressOf Me.txtboxOnChange
		'
		'textBox4
		'
		Me.textBox4.Font = New System.Drawing.Font("DejaVu Sans Mono", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.textBox4.Location = New System.Drawing.Point(214, 147)
		Me.textBox4.MaxLength = 4
		Me.textBox4.Name = "textBox4"
		Me.textBox4.Size = New System.Drawing.Size(45, 20)
		Me.textBox4.TabIndex = 3
		AddHandler Me.textBox4.KeyPress, AddressOf Me.enforceNumKeyPress
		AddHandler Me.textBox4.TextChanged, AddressOf Me.TextBox4TextChanged
		'
		'btn_Register
		'
		Me.btn_Register.Enabled = False
		Me.btn_Register.Location = New System.Drawing.Point(184, 171)
		Me.btn_Register.Name = "btn_Register"
		Me.btn_Register.Size = New System.Drawing.Size(75, 23)
		Me.btn_Register.TabIndex = 8
		Me.btn_Register.TabStop = False
		Me.btn_Register.Text = "Register"
		Me.btn_Register.UseVisualStyleBackColor = True
		AddHandler Me.btn_Register.Click, AddressOf Me.Btn_RegisterClick
		'
		'button2
		'
		Me.button2.Location = New System.Drawing.Point(13, 174)
		Me.button2.Name = "button2"
		Me.button2.Size = New System.Drawing.Size(75, 23)
		Me.button2.TabIndex = 9
		Me.button2.Text = "Cancel"
		Me.button2.UseVisualStyleBackColor = True
		AddHandler Me.button2.Click, AddressOf Me.Button2Click
		'
		'txt_Info
		'
		Me.txt_Info.Location = New System.Drawing.Point(13, 13)
		Me.txt_Info.Multiline = True
		Me.txt_Info.Name = "txt_Info"
		Me.txt_Info.ReadOnly = True
		Me.txt_Info.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.txt_Info.Size = New System.Drawing.Size(246, 128)
		Me.txt_Info.TabIndex = 10
		Me.txt_Info.TabStop = False
		'
		'btn_manual
		'
		Me.btn_manual.Location = New System.Drawing.Point(13, 204)
		Me.btn_manual.Name = "btn_manual"
		Me.btn_manual.Size = New System.Drawing.Size(75, 23)
		Me.btn_manual.TabIndex = 11
		Me.btn_manual.Text = "Validate"
		Me.btn_manual.UseVisualStyleBackColor = True
		Me.btn_manual.Visible = False
		AddHandler Me.btn_manual.Click, AddressOf Me.verifyExisting
		'
		'lbl_myLicense
		'
		Me.lbl_myLicense.Location = New System.Drawing.Point(96, 204)
		Me.lbl_myLicense.Name = "lbl_myLicense"
		Me.lbl_myLicense.Size = New System.Drawing.Size(163, 23)
		Me.lbl_myLicense.TabIndex = 12
		Me.lbl_myLicense.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.lbl_myLicense.Visible = False
		'
		'LicenseInput
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = True
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.ClientSize = New System.Drawing.Size(294, 272)
		Me.Controls.Add(Me.lbl_myLicense)
		Me.Controls.Add(Me.btn_manual)
		Me.Controls.Add(Me.txt_Info)
		Me.Controls.Add(Me.button2)
		Me.Controls.Add(Me.btn_Register)
		Me.Controls.Add(Me.textBox4)
		Me.Controls.Add(Me.textBox3)
		Me.Controls.Add(Me.textBox2)
		Me.Controls.Add(Me.label4)
		Me.Controls.Add(Me.label3)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.textBox1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "LicenseInput"
		Me.Text = "Enter License Key"
		AddHandler Load, AddressOf Me.LicenseInputLoad
		Me.ResumeLayout(False)
		Me.PerformLayout
	End Sub
	Private lbl_myLicense As System.Windows.Forms.Label
	Private btn_manual As System.Windows.Forms.Button
	Private txt_Info As System.Windows.Forms.TextBox
	Private button2 As System.Windows.Forms.Button
	Private btn_Register As System.Windows.Forms.Button
	
	Private textBox4 As System.Windows.Forms.TextBox
	Private textBox3 As System.Windows.Forms.TextBox
	Private textBox2 As System.Windows.Forms.TextBox
	Private label4 As System.Windows.Forms.Label	
    Private label3 As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private textBox1 As System.Windows.Forms.TextBox
End Class
