Partial Class LDLocalForm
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LDLocalForm))
		Me.lbl_ipaddr = New System.Windows.Forms.Label()
		Me.txt_localaddr = New System.Windows.Forms.TextBox()
		Me.txt_localpass = New System.Windows.Forms.TextBox()
		Me.label1 = New System.Windows.Forms.Label()
		Me.btn_connect = New System.Windows.Forms.Button()
		Me.btn_cancel = New System.Windows.Forms.Button()
		Me.linkLabel1 = New System.Windows.Forms.LinkLabel()
		Me.SuspendLayout
		'
		'lbl_ipaddr
		'
		Me.lbl_ipaddr.Location = New System.Drawing.Point(13, 13)
		Me.lbl_ipaddr.Name = "lbl_ipaddr"
		Me.lbl_ipaddr.Size = New System.Drawing.Size(75, 19)
		Me.lbl_ipaddr.TabIndex = 0
		Me.lbl_ipaddr.Text = "Realtime IP:"
		Me.lbl_ipaddr.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'txt_localaddr
		'
		Me.txt_localaddr.Location = New System.Drawing.Point(94, 12)
		Me.txt_localaddr.Name = "txt_localaddr"
		Me.txt_localaddr.Size = New System.Drawing.Size(123, 20)
		Me.txt_localaddr.TabIndex = 1
		'
		'txt_localpass
		'
		Me.txt_localpass.Location = New System.Drawing.Point(94, 39)
		Me.txt_localpass.Name = "txt_localpass"
		Me.txt_localpass.Size = New System.Drawing.Size(123, 20)
		Me.txt_localpass.TabIndex = 2
		'
		'label1
		'
		Me.label1.Location = New System.Drawing.Point(13, 39)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(75, 20)
		Me.label1.TabIndex = 3
		Me.label1.Text = "Password:"
		Me.label1.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'btn_connect
		'
		Me.btn_connect.Location = New System.Drawing.Point(13, 63)
		Me.btn_connect.Name = "btn_connect"
		Me.btn_connect.Size = New System.Drawing.Size(75, 23)
		Me.btn_connect.TabIndex = 4
		Me.btn_connect.Text = "Connect"
		Me.btn_connect.UseVisualStyleBackColor = true
		AddHandler Me.btn_connect.Click, AddressOf Me.Btn_connectClick
		'
		'btn_cancel
		'
		Me.btn_cancel.Location = New System.Drawing.Point(178, 63)
		Me.btn_cancel.Name = "btn_cancel"
		Me.btn_cancel.Size = New System.Drawing.Size(75, 23)
		Me.btn_cancel.TabIndex = 5
		Me.btn_cancel.Text = "Cancel"
		Me.btn_cancel.UseVisualStyleBackColor = true
		AddHandler Me.btn_cancel.Click, AddressOf Me.Btn_cancelClick
		'
		'linkLabel1
		'
		Me.linkLabel1.Location = New System.Drawing.Point(223, 42)
		Me.linkLabel1.Name = "linkLabel1"
		Me.linkLabel1.Size = New System.Drawing.Size(45, 17)
		Me.linkLabel1.TabIndex = 6
		Me.linkLabel1.TabStop = true
		Me.linkLabel1.Text = "Mask"
		AddHandler Me.linkLabel1.LinkClicked, AddressOf Me.LinkLabel1LinkClicked
		'
		'LDLocalForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = true
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.ClientSize = New System.Drawing.Size(288, 262)
		Me.Controls.Add(Me.linkLabel1)
		Me.Controls.Add(Me.btn_cancel)
		Me.Controls.Add(Me.btn_connect)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.txt_localpass)
		Me.Controls.Add(Me.txt_localaddr)
		Me.Controls.Add(Me.lbl_ipaddr)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.Name = "LDLocalForm"
		Me.Text = "Local Realtime Connection"
		AddHandler Load, AddressOf Me.LocalFormLoad
		Me.ResumeLayout(false)
		Me.PerformLayout
	End Sub
	Private linkLabel1 As System.Windows.Forms.LinkLabel
	Private btn_cancel As System.Windows.Forms.Button
	Private btn_connect As System.Windows.Forms.Button
	Private label1 As System.Windows.Forms.Label
	Private txt_localpass As System.Windows.Forms.TextBox
	Private txt_localaddr As System.Windows.Forms.TextBox
	Private lbl_ipaddr As System.Windows.Forms.Label
	
End Class
