Partial Class MainForm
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
	Private btn_disconnect As System.Windows.Forms.Button
	Private btn_local As System.Windows.Forms.Button
	Private txt_status As System.Windows.Forms.TextBox
	Private label1 As System.Windows.Forms.Label
	Private lbl_bytecount As System.Windows.Forms.Label
	Private btn_remote As System.Windows.Forms.Button
	Private lbl_depocnxn As System.Windows.Forms.Label
	Private groupBoxConnection As System.Windows.Forms.GroupBox
	Private lbl_portstatus As System.Windows.Forms.Label
	Private groupBoxCom As System.Windows.Forms.GroupBox
	Private aboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Private documentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Private helpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Private exitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Private preferencesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Private fileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Private menuStrip1 As System.Windows.Forms.MenuStrip
	''' <summary>
	''' This method is required for Windows Forms designer support.
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
		Me.menuStrip1 = New System.Windows.Forms.MenuStrip
		Me.fileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.preferencesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.exitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.helpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.documentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.aboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
		Me.groupBoxCom = New System.Windows.Forms.GroupBox
		Me.lbl_portstatus = New System.Windows.Forms.Label
		Me.groupBoxConnection = New System.Windows.Forms.GroupBox
		Me.btn_disconnect = New System.Windows.Forms.Button
		Me.btn_local = New System.Windows.Forms.Button
		Me.lbl_depocnxn = New System.Windows.Forms.Label
		Me.btn_remote = New System.Windows.Forms.Button
		Me.lbl_bytecount = New System.Windows.Forms.Label
		Me.label1 = New System.Windows.Forms.Label
		Me.txt_status = New System.Windows.Forms.TextBox
		Me.menuStrip1.SuspendLayout()
		Me.groupBoxCom.SuspendLayout()
		Me.groupBoxConnection.SuspendLayout()
		Me.SuspendLayout()
		'
		'menuStrip1
		'
		Me.menuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileToolStripMenuItem, Me.helpToolStripMenuItem})
		Me.menuStrip1.Location = New System.Drawing.Point(0, 0)
		Me.menuStrip1.Name = "menuStrip1"
		Me.menuStrip1.Size = New System.Drawing.Size(354, 24)
		Me.menuStrip1.TabIndex = 0
		Me.menuStrip1.Text = "menuStrip1"
		'
		'fileToolStripMenuItem
		'
		Me.fileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.preferencesToolStripMenuItem, Me.exitToolStripMenuItem})
		Me.fileToolStripMenuItem.Name = "fileToolStripMenuItem"
		Me.fileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
		Me.fileToolStripMenuItem.Text = "File"
		'
		'preferencesToolStripMenuItem
		'
		Me.preferencesToolStripMenuItem.Name = "preferencesToolStripMenuItem"
		Me.preferencesToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
		Me.preferencesToolStripMenuItem.Text = "Preferences"
		AddHandler Me.preferencesToolStripMenuItem.Click, AddressOf Me.PreferencesToolStripMenuItemClick
		'
		'exitToolStripMenuItem
		'
		Me.exitToolStripMenuItem.Name = "exitToolStripMenuItem"
		Me.exitToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
		Me.exitToolStripMenuItem.Text = "Exit"
		AddHandler Me.exitToolStripMenuItem.Click, AddressOf Me.ExitToolStripMenuItemClick
		'
		'helpToolStripMenuItem
		'
		Me.helpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.documentationToolStripMenuItem, Me.aboutToolStripMenuItem})
		Me.helpToolStripMenuItem.Name = "helpToolStripMenuItem"
		Me.helpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
		Me.helpToolStripMenuItem.Text = "Help"
		'
		'documentationToolStripMenuItem
		'
		Me.documentationToolStripMenuItem.Name = "documentationToolStripMenuItem"
		Me.documentationToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
		Me.documentationToolStripMenuItem.Text = "Documentation"
		AddHandler Me.documentationToolStripMenuItem.Click, AddressOf Me.DocumentationToolStripMenuItemClick
		'
		'aboutToolStripMenuItem
		'
		Me.aboutToolStripMenuItem.Name = "aboutToolStripMenuItem"
		Me.aboutToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
		Me.aboutToolStripMenuItem.Text = "About"
		AddHandler Me.aboutToolStripMenuItem.Click, AddressOf Me.AboutToolStripMenuItemClick
		'
		'groupBoxCom
		'
		Me.groupBoxCom.Controls.Add(Me.lbl_portstatus)
		Me.groupBoxCom.Location = New System.Drawing.Point(12, 27)
		Me.groupBoxCom.Name = "groupBoxCom"
		Me.groupBoxCom.Size = New System.Drawing.Size(330, 49)
		Me.groupBoxCom.TabIndex = 1
		Me.groupBoxCom.TabStop = false
		Me.groupBoxCom.Text = "COM Port"
		'
		'lbl_portstatus
		'
		Me.lbl_portstatus.Location = New System.Drawing.Point(6, 20)
		Me.lbl_portstatus.Name = "lbl_portstatus"
		Me.lbl_portstatus.Size = New System.Drawing.Size(317, 23)
		Me.lbl_portstatus.TabIndex = 1
		Me.lbl_portstatus.Text = "COM Port Closed"
		Me.lbl_portstatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'groupBoxConnection
		'
		Me.groupBoxConnection.Controls.Add(Me.btn_disconnect)
		Me.groupBoxConnection.Controls.Add(Me.btn_local)
		Me.groupBoxConnection.Controls.Add(Me.lbl_depocnxn)
		Me.groupBoxConnection.Controls.Add(Me.btn_remote)
		Me.groupBoxConnection.Location = New System.Drawing.Point(12, 82)
		Me.groupBoxConnection.Name = "groupBoxConnection"
		Me.groupBoxConnection.Size = New System.Drawing.Size(330, 75)
		Me.groupBoxConnection.TabIndex = 2
		Me.groupBoxConnection.TabStop = false
		Me.groupBoxConnection.Text = "Realtime Connection"
		'
		'btn_disconnect
		'
		Me.btn_disconnect.Enabled = false
		Me.btn_disconnect.Location = New System.Drawing.Point(249, 42)
		Me.btn_disconnect.Name = "btn_disconnect"
		Me.btn_disconnect.Size = New System.Drawing.Size(75, 23)
		Me.btn_disconnect.TabIndex = 6
		Me.btn_disconnect.Text = "Disconnect"
		Me.btn_disconnect.UseVisualStyleBackColor = true
		AddHandler Me.btn_disconnect.Click, AddressOf Me.Btn_disconnectClick
		'
		'btn_local
		'
		Me.btn_local.Location = New System.Drawing.Point(6, 42)
		Me.btn_local.Name = "btn_local"
		Me.btn_local.Size = New System.Drawing.Size(75, 23)
		Me.btn_local.TabIndex = 5
		Me.btn_local.Text = "Local"
		Me.btn_local.UseVisualStyleBackColor = true
		AddHandler Me.btn_local.Click, AddressOf Me.Btn_localClick
		'
		'lbl_depocnxn
		'
		Me.lbl_depocnxn.Location = New System.Drawing.Point(6, 16)
		Me.lbl_depocnxn.Name = "lbl_depocnxn"
		Me.lbl_depocnxn.Size = New System.Drawing.Size(315, 23)
		Me.lbl_depocnxn.TabIndex = 4
		Me.lbl_depocnxn.Text = "Not Connected"
		Me.lbl_depocnxn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'btn_remote
		'
		Me.btn_remote.Location = New System.Drawing.Point(87, 42)
		Me.btn_remote.Name = "btn_remote"
		Me.btn_remote.Size = New System.Drawing.Size(75, 23)
		Me.btn_remote.TabIndex = 3
		Me.btn_remote.Text = "Remote"
		Me.btn_remote.UseVisualStyleBackColor = true
		AddHandler Me.btn_remote.Click, AddressOf Me.Btn_remoteClick
		'
		'lbl_bytecount
		'
		Me.lbl_bytecount.Location = New System.Drawing.Point(285, 160)
		Me.lbl_bytecount.Name = "lbl_bytecount"
		Me.lbl_bytecount.Size = New System.Drawing.Size(57, 23)
		Me.lbl_bytecount.TabIndex = 2
		Me.lbl_bytecount.Text = "0"
		Me.lbl_bytecount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'label1
		'
		Me.label1.Location = New System.Drawing.Point(242, 160)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(37, 23)
		Me.label1.TabIndex = 1
		Me.label1.Text = "I/O:"
		Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		AddHandler Me.label1.Click, AddressOf Me.Label1Click
		'
		'txt_status
		'
		Me.txt_status.Location = New System.Drawing.Point(12, 186)
		Me.txt_status.Multiline = true
		Me.txt_status.Name = "txt_status"
		Me.txt_status.ReadOnly = true
		Me.txt_status.Size = New System.Drawing.Size(330, 91)
		Me.txt_status.TabIndex = 3
		Me.txt_status.Visible = false
		'
		'MainForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoSize = true
		Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.ClientSize = New System.Drawing.Size(354, 303)
		Me.Controls.Add(Me.txt_status)
		Me.Controls.Add(Me.groupBoxConnection)
		Me.Controls.Add(Me.groupBoxCom)
		Me.Controls.Add(Me.lbl_bytecount)
		Me.Controls.Add(Me.menuStrip1)
		Me.Controls.Add(Me.label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.MainMenuStrip = Me.menuStrip1
		Me.MaximizeBox = false
		Me.Name = "MainForm"
		Me.Text = "MeldeFen Realtime Relay"
		AddHandler Me.Load, AddressOf Me.MainFormLoad
		Me.menuStrip1.ResumeLayout(false)
		Me.menuStrip1.PerformLayout
		Me.groupBoxCom.ResumeLayout(false)
		Me.groupBoxConnection.ResumeLayout(false)
		Me.ResumeLayout(false)
		Me.PerformLayout
	End Sub
End Class
