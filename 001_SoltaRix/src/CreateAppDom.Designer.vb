Option Strict Off
Option Explicit On 
Partial Class CreateAppDom
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents lstAppDomains As System.Windows.Forms.ListBox
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents cmdAdd As System.Windows.Forms.Button
        Friend WithEvents cmdApply As System.Windows.Forms.Button
        Friend WithEvents cmdDelete As System.Windows.Forms.Button
        Friend WithEvents cmdExit As System.Windows.Forms.Button
        Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
        Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
        Friend WithEvents txtApplicationDomainName As System.Windows.Forms.TextBox
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents txtServerPath As System.Windows.Forms.TextBox
        Friend WithEvents cmdGetPath As System.Windows.Forms.Button
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents txtVersion As System.Windows.Forms.TextBox
        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents txtCreatedBy As System.Windows.Forms.TextBox
        Friend WithEvents txtCreatedOn As System.Windows.Forms.TextBox
        Friend WithEvents Label8 As System.Windows.Forms.Label
        Friend WithEvents btnHelp As System.Windows.Forms.Label
        Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CreateAppDom))
            Me.Panel1 = New System.Windows.Forms.Panel
            Me.btnHelp = New System.Windows.Forms.Label
            Me.Label8 = New System.Windows.Forms.Label
            Me.Label1 = New System.Windows.Forms.Label
            Me.lstAppDomains = New System.Windows.Forms.ListBox
            Me.Label3 = New System.Windows.Forms.Label
            Me.cmdAdd = New System.Windows.Forms.Button
            Me.cmdApply = New System.Windows.Forms.Button
            Me.cmdDelete = New System.Windows.Forms.Button
            Me.cmdExit = New System.Windows.Forms.Button
            Me.TabControl1 = New System.Windows.Forms.TabControl
            Me.TabPage1 = New System.Windows.Forms.TabPage
            Me.txtCreatedOn = New System.Windows.Forms.TextBox
            Me.Label7 = New System.Windows.Forms.Label
            Me.txtCreatedBy = New System.Windows.Forms.TextBox
            Me.Label6 = New System.Windows.Forms.Label
            Me.txtVersion = New System.Windows.Forms.TextBox
            Me.Label5 = New System.Windows.Forms.Label
            Me.cmdGetPath = New System.Windows.Forms.Button
            Me.txtServerPath = New System.Windows.Forms.TextBox
            Me.Label4 = New System.Windows.Forms.Label
            Me.Label2 = New System.Windows.Forms.Label
            Me.txtApplicationDomainName = New System.Windows.Forms.TextBox
            Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
            Me.Panel1.SuspendLayout()
            Me.TabControl1.SuspendLayout()
            Me.TabPage1.SuspendLayout()
            Me.SuspendLayout()
            '
            'Panel1
            '
            Me.Panel1.BackColor = System.Drawing.Color.White
            Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.Panel1.Controls.Add(Me.btnHelp)
            Me.Panel1.Controls.Add(Me.Label8)
            Me.Panel1.Controls.Add(Me.Label1)
            Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
            Me.Panel1.Location = New System.Drawing.Point(0, 0)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(562, 48)
            Me.Panel1.TabIndex = 0
            '
            'btnHelp
            '
            Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
            Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
            Me.btnHelp.Location = New System.Drawing.Point(523, 0)
            Me.btnHelp.Name = "btnHelp"
            Me.btnHelp.Size = New System.Drawing.Size(35, 44)
            Me.btnHelp.TabIndex = 4
            '
            'Label8
            '
            Me.Label8.Image = CType(resources.GetObject("Label8.Image"), System.Drawing.Image)
            Me.Label8.Location = New System.Drawing.Point(88, 0)
            Me.Label8.Name = "Label8"
            Me.Label8.Size = New System.Drawing.Size(320, 42)
            Me.Label8.TabIndex = 1
            '
            'Label1
            '
            Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
            Me.Label1.Location = New System.Drawing.Point(16, 8)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(56, 32)
            Me.Label1.TabIndex = 0
            '
            'lstAppDomains
            '
            Me.lstAppDomains.Location = New System.Drawing.Point(8, 88)
            Me.lstAppDomains.Name = "lstAppDomains"
            Me.lstAppDomains.Size = New System.Drawing.Size(152, 160)
            Me.lstAppDomains.TabIndex = 1
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(8, 64)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(160, 16)
            Me.Label3.TabIndex = 2
            Me.Label3.Text = "Current Application Domains"
            '
            'cmdAdd
            '
            Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.cmdAdd.Location = New System.Drawing.Point(16, 264)
            Me.cmdAdd.Name = "cmdAdd"
            Me.cmdAdd.Size = New System.Drawing.Size(48, 24)
            Me.cmdAdd.TabIndex = 3
            Me.cmdAdd.Text = "Add"
            '
            'cmdApply
            '
            Me.cmdApply.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.cmdApply.Location = New System.Drawing.Point(352, 264)
            Me.cmdApply.Name = "cmdApply"
            Me.cmdApply.Size = New System.Drawing.Size(96, 24)
            Me.cmdApply.TabIndex = 4
            Me.cmdApply.Text = "Apply"
            '
            'cmdDelete
            '
            Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.cmdDelete.Location = New System.Drawing.Point(96, 264)
            Me.cmdDelete.Name = "cmdDelete"
            Me.cmdDelete.Size = New System.Drawing.Size(56, 24)
            Me.cmdDelete.TabIndex = 5
            Me.cmdDelete.Text = "Delete"
            '
            'cmdExit
            '
            Me.cmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.cmdExit.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.cmdExit.Location = New System.Drawing.Point(456, 264)
            Me.cmdExit.Name = "cmdExit"
            Me.cmdExit.Size = New System.Drawing.Size(96, 24)
            Me.cmdExit.TabIndex = 6
            Me.cmdExit.Text = "Exit"
            '
            'TabControl1
            '
            Me.TabControl1.Controls.Add(Me.TabPage1)
            Me.TabControl1.Location = New System.Drawing.Point(176, 64)
            Me.TabControl1.Name = "TabControl1"
            Me.TabControl1.SelectedIndex = 0
            Me.TabControl1.Size = New System.Drawing.Size(376, 184)
            Me.TabControl1.TabIndex = 7
            '
            'TabPage1
            '
            Me.TabPage1.Controls.Add(Me.txtCreatedOn)
            Me.TabPage1.Controls.Add(Me.Label7)
            Me.TabPage1.Controls.Add(Me.txtCreatedBy)
            Me.TabPage1.Controls.Add(Me.Label6)
            Me.TabPage1.Controls.Add(Me.txtVersion)
            Me.TabPage1.Controls.Add(Me.Label5)
            Me.TabPage1.Controls.Add(Me.cmdGetPath)
            Me.TabPage1.Controls.Add(Me.txtServerPath)
            Me.TabPage1.Controls.Add(Me.Label4)
            Me.TabPage1.Controls.Add(Me.Label2)
            Me.TabPage1.Controls.Add(Me.txtApplicationDomainName)
            Me.TabPage1.Location = New System.Drawing.Point(4, 22)
            Me.TabPage1.Name = "TabPage1"
            Me.TabPage1.Size = New System.Drawing.Size(368, 158)
            Me.TabPage1.TabIndex = 0
            Me.TabPage1.Text = "Configuration"
            '
            'txtCreatedOn
            '
            Me.txtCreatedOn.Location = New System.Drawing.Point(56, 112)
            Me.txtCreatedOn.Name = "txtCreatedOn"
            Me.txtCreatedOn.ReadOnly = True
            Me.txtCreatedOn.Size = New System.Drawing.Size(264, 20)
            Me.txtCreatedOn.TabIndex = 10
            Me.txtCreatedOn.Text = ""
            '
            'Label7
            '
            Me.Label7.Location = New System.Drawing.Point(8, 116)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(48, 16)
            Me.Label7.TabIndex = 9
            Me.Label7.Text = "Created:"
            '
            'txtCreatedBy
            '
            Me.txtCreatedBy.Location = New System.Drawing.Point(212, 80)
            Me.txtCreatedBy.Name = "txtCreatedBy"
            Me.txtCreatedBy.ReadOnly = True
            Me.txtCreatedBy.Size = New System.Drawing.Size(108, 20)
            Me.txtCreatedBy.TabIndex = 8
            Me.txtCreatedBy.Text = ""
            '
            'Label6
            '
            Me.Label6.Location = New System.Drawing.Point(144, 84)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(64, 16)
            Me.Label6.TabIndex = 7
            Me.Label6.Text = "Created by:"
            '
            'txtVersion
            '
            Me.txtVersion.Location = New System.Drawing.Point(56, 80)
            Me.txtVersion.Name = "txtVersion"
            Me.txtVersion.ReadOnly = True
            Me.txtVersion.Size = New System.Drawing.Size(76, 20)
            Me.txtVersion.TabIndex = 6
            Me.txtVersion.Text = ""
            '
            'Label5
            '
            Me.Label5.Location = New System.Drawing.Point(8, 84)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(48, 16)
            Me.Label5.TabIndex = 5
            Me.Label5.Text = "Version:"
            '
            'cmdGetPath
            '
            Me.cmdGetPath.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.cmdGetPath.Location = New System.Drawing.Point(328, 48)
            Me.cmdGetPath.Name = "cmdGetPath"
            Me.cmdGetPath.Size = New System.Drawing.Size(24, 20)
            Me.cmdGetPath.TabIndex = 4
            Me.cmdGetPath.Text = "..."
            '
            'txtServerPath
            '
            Me.txtServerPath.Location = New System.Drawing.Point(56, 48)
            Me.txtServerPath.Name = "txtServerPath"
            Me.txtServerPath.Size = New System.Drawing.Size(264, 20)
            Me.txtServerPath.TabIndex = 3
            Me.txtServerPath.Text = ""
            '
            'Label4
            '
            Me.Label4.Location = New System.Drawing.Point(8, 48)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(48, 16)
            Me.Label4.TabIndex = 2
            Me.Label4.Text = "Path:"
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(8, 16)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(48, 16)
            Me.Label2.TabIndex = 1
            Me.Label2.Text = "Name:"
            '
            'txtApplicationDomainName
            '
            Me.txtApplicationDomainName.Location = New System.Drawing.Point(56, 16)
            Me.txtApplicationDomainName.MaxLength = 30
            Me.txtApplicationDomainName.Name = "txtApplicationDomainName"
            Me.txtApplicationDomainName.ReadOnly = True
            Me.txtApplicationDomainName.Size = New System.Drawing.Size(264, 20)
            Me.txtApplicationDomainName.TabIndex = 0
            Me.txtApplicationDomainName.Text = ""
            '
            'HelpProvider1
            '
            Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
            '
            'CreateAppDom
            '
            Me.AutoScale = False
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(562, 303)
            Me.Controls.Add(Me.TabControl1)
            Me.Controls.Add(Me.cmdExit)
            Me.Controls.Add(Me.cmdDelete)
            Me.Controls.Add(Me.cmdApply)
            Me.Controls.Add(Me.cmdAdd)
            Me.Controls.Add(Me.Label3)
            Me.Controls.Add(Me.lstAppDomains)
            Me.Controls.Add(Me.Panel1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.HelpProvider1.SetHelpKeyword(Me, "Application_Domains.htm")
            Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "CreateAppDom"
            Me.HelpProvider1.SetShowHelp(Me, True)
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Application Domains"
            Me.Panel1.ResumeLayout(False)
            Me.TabControl1.ResumeLayout(False)
            Me.TabPage1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
#End Region
End Class
