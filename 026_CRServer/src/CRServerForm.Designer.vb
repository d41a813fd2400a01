Partial Class CRServerForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpDashboard As System.Windows.Forms.TabPage
    Friend WithEvents tpConfiguration As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtCachePath As System.Windows.Forms.TextBox
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtServerTimeout As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnDir As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblRun As System.Windows.Forms.Label
    Friend WithEvents il As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents btnClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStartStop As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProperties As System.Windows.Forms.MenuItem
    Friend WithEvents chkAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents tmrAutoStart As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents lblStop As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CRServerForm))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpDashboard = New System.Windows.Forms.TabPage
        Me.lblStop = New System.Windows.Forms.Label
        Me.il = New System.Windows.Forms.ImageList(Me.components)
        Me.lblRun = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.tpConfiguration = New System.Windows.Forms.TabPage
        Me.chkAutoStart = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnDir = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtServerTimeout = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.txtCachePath = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.mnuStartStop = New System.Windows.Forms.MenuItem
        Me.mnuProperties = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.btnClose = New System.Windows.Forms.MenuItem
        Me.tmrAutoStart = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.tpDashboard.SuspendLayout()
        Me.tpConfiguration.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpDashboard)
        Me.TabControl1.Controls.Add(Me.tpConfiguration)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(508, 245)
        Me.TabControl1.TabIndex = 0
        '
        'tpDashboard
        '
        Me.tpDashboard.BackColor = System.Drawing.Color.White
        Me.tpDashboard.Controls.Add(Me.lblStop)
        Me.tpDashboard.Controls.Add(Me.lblRun)
        Me.tpDashboard.Controls.Add(Me.PictureBox1)
        Me.tpDashboard.Location = New System.Drawing.Point(4, 22)
        Me.tpDashboard.Name = "tpDashboard"
        Me.tpDashboard.Size = New System.Drawing.Size(500, 219)
        Me.tpDashboard.TabIndex = 0
        Me.tpDashboard.Text = "Dashboard"
        '
        'lblStop
        '
        Me.lblStop.ImageIndex = 5
        Me.lblStop.ImageList = Me.il
        Me.lblStop.Location = New System.Drawing.Point(360, 56)
        Me.lblStop.Name = "lblStop"
        Me.lblStop.Size = New System.Drawing.Size(128, 25)
        Me.lblStop.TabIndex = 25
        '
        'il
        '
        Me.il.ImageSize = New System.Drawing.Size(128, 25)
        Me.il.ImageStream = CType(resources.GetObject("il.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.il.TransparentColor = System.Drawing.Color.Transparent
        '
        'lblRun
        '
        Me.lblRun.ImageIndex = 0
        Me.lblRun.ImageList = Me.il
        Me.lblRun.Location = New System.Drawing.Point(360, 12)
        Me.lblRun.Name = "lblRun"
        Me.lblRun.Size = New System.Drawing.Size(128, 25)
        Me.lblRun.TabIndex = 24
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(500, 219)
        Me.PictureBox1.TabIndex = 26
        Me.PictureBox1.TabStop = False
        '
        'tpConfiguration
        '
        Me.tpConfiguration.BackColor = System.Drawing.Color.White
        Me.tpConfiguration.Controls.Add(Me.chkAutoStart)
        Me.tpConfiguration.Controls.Add(Me.Label7)
        Me.tpConfiguration.Controls.Add(Me.Label1)
        Me.tpConfiguration.Controls.Add(Me.Label2)
        Me.tpConfiguration.Controls.Add(Me.btnDir)
        Me.tpConfiguration.Controls.Add(Me.Label4)
        Me.tpConfiguration.Controls.Add(Me.txtServerTimeout)
        Me.tpConfiguration.Controls.Add(Me.Label3)
        Me.tpConfiguration.Controls.Add(Me.txtPort)
        Me.tpConfiguration.Controls.Add(Me.txtCachePath)
        Me.tpConfiguration.Controls.Add(Me.Label5)
        Me.tpConfiguration.Controls.Add(Me.Label6)
        Me.tpConfiguration.Controls.Add(Me.btnSave)
        Me.tpConfiguration.Location = New System.Drawing.Point(4, 22)
        Me.tpConfiguration.Name = "tpConfiguration"
        Me.tpConfiguration.Size = New System.Drawing.Size(500, 219)
        Me.tpConfiguration.TabIndex = 1
        Me.tpConfiguration.Text = "Configuration"
        '
        'chkAutoStart
        '
        Me.chkAutoStart.Location = New System.Drawing.Point(16, 96)
        Me.chkAutoStart.Name = "chkAutoStart"
        Me.chkAutoStart.Size = New System.Drawing.Size(352, 20)
        Me.chkAutoStart.TabIndex = 32
        Me.chkAutoStart.Text = "Auto-start server when program starts"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 144)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(488, 20)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Version 4.1"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 188)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(488, 20)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Copyright (c) 2003 - 2007  Example Data Works Ltd.  -  All rights reserved."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
        Me.Label2.Location = New System.Drawing.Point(8, 164)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(488, 23)
        Me.Label2.TabIndex = 29
        '
        'btnDir
        '
        Me.btnDir.BackColor = System.Drawing.SystemColors.Control
        Me.btnDir.Location = New System.Drawing.Point(456, 20)
        Me.btnDir.Name = "btnDir"
        Me.btnDir.Size = New System.Drawing.Size(28, 20)
        Me.btnDir.TabIndex = 21
        Me.btnDir.Text = "..."
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(160, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "seconds"
        '
        'txtServerTimeout
        '
        Me.txtServerTimeout.Location = New System.Drawing.Point(100, 68)
        Me.txtServerTimeout.Name = "txtServerTimeout"
        Me.txtServerTimeout.Size = New System.Drawing.Size(60, 20)
        Me.txtServerTimeout.TabIndex = 18
        Me.txtServerTimeout.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(116, 16)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Server Timeout:"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(100, 44)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(60, 20)
        Me.txtPort.TabIndex = 15
        Me.txtPort.Text = ""
        '
        'txtCachePath
        '
        Me.txtCachePath.Location = New System.Drawing.Point(100, 20)
        Me.txtCachePath.Name = "txtCachePath"
        Me.txtCachePath.Size = New System.Drawing.Size(348, 20)
        Me.txtCachePath.TabIndex = 14
        Me.txtCachePath.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 16)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Port:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 16)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Cache Path:"
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.SystemColors.Control
        Me.btnSave.Location = New System.Drawing.Point(392, 60)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(92, 28)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "Save"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuStartStop, Me.mnuProperties, Me.MenuItem1, Me.btnClose})
        '
        'mnuStartStop
        '
        Me.mnuStartStop.Index = 0
        Me.mnuStartStop.Text = "Start Personal Server"
        '
        'mnuProperties
        '
        Me.mnuProperties.Index = 1
        Me.mnuProperties.Text = "Properties"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "-"
        '
        'btnClose
        '
        Me.btnClose.Index = 3
        Me.btnClose.Text = "Close"
        '
        'tmrAutoStart
        '
        Me.tmrAutoStart.Interval = 500
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenu = Me.ContextMenu1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "ValtaTec Integration Studio - Personal Server"
        Me.NotifyIcon1.Visible = True
        '
        'CRServerForm
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(508, 245)
        Me.Controls.Add(Me.TabControl1)
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "CRServerForm"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ValtaTec Integration Studio - Personal Server"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.TabControl1.ResumeLayout(False)
        Me.tpDashboard.ResumeLayout(False)
        Me.tpConfiguration.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
