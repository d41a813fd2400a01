<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserRoles
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UserRoles))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnCreateUser = New System.Windows.Forms.Button
        Me.btnCreateLike = New System.Windows.Forms.Button
        Me.btnChangePassword = New System.Windows.Forms.Button
        Me.btnDeleteUser = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabUsers = New System.Windows.Forms.TabPage
        Me.grpAddUsers = New System.Windows.Forms.GroupBox
        Me.chkAdmin = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPwd_AddUser = New System.Windows.Forms.TextBox
        Me.txtUser_AddUser = New System.Windows.Forms.TextBox
        Me.lstUsers = New System.Windows.Forms.ListBox
        Me.tabRoles = New System.Windows.Forms.TabPage
        Me.cboAppDomains = New System.Windows.Forms.ComboBox
        Me.btnRevoke = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rdoUserRole = New System.Windows.Forms.RadioButton
        Me.rdoRoleUser = New System.Windows.Forms.RadioButton
        Me.lblDesc = New System.Windows.Forms.Label
        Me.lblTree = New System.Windows.Forms.Label
        Me.lblList = New System.Windows.Forms.Label
        Me.CRTree = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lstAvail = New System.Windows.Forms.ListBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabUsers.SuspendLayout()
        Me.grpAddUsers.SuspendLayout()
        Me.tabRoles.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCreateUser
        '
        Me.btnCreateUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCreateUser.Location = New System.Drawing.Point(12, 116)
        Me.btnCreateUser.Name = "btnCreateUser"
        Me.btnCreateUser.Size = New System.Drawing.Size(120, 20)
        Me.btnCreateUser.TabIndex = 4
        Me.btnCreateUser.Text = "Create User"
        Me.ToolTip1.SetToolTip(Me.btnCreateUser, "Creates a new user account")
        '
        'btnCreateLike
        '
        Me.btnCreateLike.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCreateLike.Location = New System.Drawing.Point(144, 116)
        Me.btnCreateLike.Name = "btnCreateLike"
        Me.btnCreateLike.Size = New System.Drawing.Size(120, 20)
        Me.btnCreateLike.TabIndex = 5
        Me.btnCreateLike.Text = "Create Like..."
        Me.ToolTip1.SetToolTip(Me.btnCreateLike, "Creates a new user account based on the currently selected user in the list")
        '
        'btnChangePassword
        '
        Me.btnChangePassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnChangePassword.Location = New System.Drawing.Point(12, 152)
        Me.btnChangePassword.Name = "btnChangePassword"
        Me.btnChangePassword.Size = New System.Drawing.Size(120, 20)
        Me.btnChangePassword.TabIndex = 6
        Me.btnChangePassword.Text = "Change Password"
        Me.ToolTip1.SetToolTip(Me.btnChangePassword, "Changes the users password")
        '
        'btnDeleteUser
        '
        Me.btnDeleteUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDeleteUser.Location = New System.Drawing.Point(144, 152)
        Me.btnDeleteUser.Name = "btnDeleteUser"
        Me.btnDeleteUser.Size = New System.Drawing.Size(120, 20)
        Me.btnDeleteUser.TabIndex = 7
        Me.btnDeleteUser.Text = "Delete User"
        Me.ToolTip1.SetToolTip(Me.btnDeleteUser, "Deletes the user account and removes the user from all associated roles")
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.btnHelp)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(518, 48)
        Me.Panel1.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(232, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(224, 32)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Add, modify and delete user accounts. Assign users to roles"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(80, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "User / Role Maintenance:"
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(479, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(35, 44)
        Me.btnHelp.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.Image = CType(resources.GetObject("Label5.Image"), System.Drawing.Image)
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 32)
        Me.Label5.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabUsers)
        Me.TabControl1.Controls.Add(Me.tabRoles)
        Me.TabControl1.Location = New System.Drawing.Point(12, 56)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(496, 304)
        Me.TabControl1.TabIndex = 11
        '
        'tabUsers
        '
        Me.tabUsers.Controls.Add(Me.grpAddUsers)
        Me.tabUsers.Controls.Add(Me.lstUsers)
        Me.tabUsers.Location = New System.Drawing.Point(4, 22)
        Me.tabUsers.Name = "tabUsers"
        Me.tabUsers.Size = New System.Drawing.Size(488, 278)
        Me.tabUsers.TabIndex = 0
        Me.tabUsers.Text = "Users"
        '
        'grpAddUsers
        '
        Me.grpAddUsers.Controls.Add(Me.chkAdmin)
        Me.grpAddUsers.Controls.Add(Me.btnDeleteUser)
        Me.grpAddUsers.Controls.Add(Me.btnChangePassword)
        Me.grpAddUsers.Controls.Add(Me.btnCreateLike)
        Me.grpAddUsers.Controls.Add(Me.btnCreateUser)
        Me.grpAddUsers.Controls.Add(Me.Label2)
        Me.grpAddUsers.Controls.Add(Me.Label1)
        Me.grpAddUsers.Controls.Add(Me.txtPwd_AddUser)
        Me.grpAddUsers.Controls.Add(Me.txtUser_AddUser)
        Me.grpAddUsers.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpAddUsers.Location = New System.Drawing.Point(188, 12)
        Me.grpAddUsers.Name = "grpAddUsers"
        Me.grpAddUsers.Size = New System.Drawing.Size(280, 240)
        Me.grpAddUsers.TabIndex = 1
        Me.grpAddUsers.TabStop = False
        Me.grpAddUsers.Text = " User Maintenance "
        '
        'chkAdmin
        '
        Me.chkAdmin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkAdmin.Location = New System.Drawing.Point(12, 72)
        Me.chkAdmin.Name = "chkAdmin"
        Me.chkAdmin.Size = New System.Drawing.Size(140, 24)
        Me.chkAdmin.TabIndex = 3
        Me.chkAdmin.Text = "System Administrator"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(144, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Password:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "User:"
        '
        'txtPwd_AddUser
        '
        Me.txtPwd_AddUser.Location = New System.Drawing.Point(144, 36)
        Me.txtPwd_AddUser.Name = "txtPwd_AddUser"
        Me.txtPwd_AddUser.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwd_AddUser.Size = New System.Drawing.Size(120, 20)
        Me.txtPwd_AddUser.TabIndex = 2
        Me.txtPwd_AddUser.Text = ""
        '
        'txtUser_AddUser
        '
        Me.txtUser_AddUser.Location = New System.Drawing.Point(12, 36)
        Me.txtUser_AddUser.Name = "txtUser_AddUser"
        Me.txtUser_AddUser.Size = New System.Drawing.Size(120, 20)
        Me.txtUser_AddUser.TabIndex = 1
        Me.txtUser_AddUser.Text = ""
        '
        'lstUsers
        '
        Me.lstUsers.Location = New System.Drawing.Point(8, 12)
        Me.lstUsers.Name = "lstUsers"
        Me.lstUsers.Size = New System.Drawing.Size(164, 238)
        Me.lstUsers.TabIndex = 0
        '
        'tabRoles
        '
        Me.tabRoles.Controls.Add(Me.cboAppDomains)
        Me.tabRoles.Controls.Add(Me.btnRevoke)
        Me.tabRoles.Controls.Add(Me.GroupBox2)
        Me.tabRoles.Controls.Add(Me.lblDesc)
        Me.tabRoles.Controls.Add(Me.lblTree)
        Me.tabRoles.Controls.Add(Me.lblList)
        Me.tabRoles.Controls.Add(Me.CRTree)
        Me.tabRoles.Controls.Add(Me.lstAvail)
        Me.tabRoles.Location = New System.Drawing.Point(4, 22)
        Me.tabRoles.Name = "tabRoles"
        Me.tabRoles.Size = New System.Drawing.Size(488, 278)
        Me.tabRoles.TabIndex = 1
        Me.tabRoles.Text = "Roles"
        '
        'cboAppDomains
        '
        Me.cboAppDomains.Location = New System.Drawing.Point(140, 12)
        Me.cboAppDomains.Name = "cboAppDomains"
        Me.cboAppDomains.Size = New System.Drawing.Size(336, 21)
        Me.cboAppDomains.TabIndex = 8
        '
        'btnRevoke
        '
        Me.btnRevoke.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRevoke.Image = CType(resources.GetObject("btnRevoke.Image"), System.Drawing.Image)
        Me.btnRevoke.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnRevoke.Location = New System.Drawing.Point(364, 236)
        Me.btnRevoke.Name = "btnRevoke"
        Me.btnRevoke.Size = New System.Drawing.Size(112, 28)
        Me.btnRevoke.TabIndex = 13
        Me.btnRevoke.Text = "Revoke"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdoUserRole)
        Me.GroupBox2.Controls.Add(Me.rdoRoleUser)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 224)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(340, 44)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Group by "
        '
        'rdoUserRole
        '
        Me.rdoUserRole.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoUserRole.Location = New System.Drawing.Point(184, 20)
        Me.rdoUserRole.Name = "rdoUserRole"
        Me.rdoUserRole.Size = New System.Drawing.Size(132, 16)
        Me.rdoUserRole.TabIndex = 12
        Me.rdoUserRole.Text = "Users / Roles"
        '
        'rdoRoleUser
        '
        Me.rdoRoleUser.Checked = True
        Me.rdoRoleUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdoRoleUser.Location = New System.Drawing.Point(16, 20)
        Me.rdoRoleUser.Name = "rdoRoleUser"
        Me.rdoRoleUser.Size = New System.Drawing.Size(144, 16)
        Me.rdoRoleUser.TabIndex = 11
        Me.rdoRoleUser.TabStop = True
        Me.rdoRoleUser.Text = "Roles / Users"
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(12, 12)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(128, 20)
        Me.lblDesc.TabIndex = 4
        Me.lblDesc.Text = "Application Domain:"
        '
        'lblTree
        '
        Me.lblTree.Location = New System.Drawing.Point(196, 40)
        Me.lblTree.Name = "lblTree"
        Me.lblTree.Size = New System.Drawing.Size(104, 16)
        Me.lblTree.TabIndex = 3
        Me.lblTree.Text = "Roles / Users:"
        '
        'lblList
        '
        Me.lblList.Location = New System.Drawing.Point(12, 40)
        Me.lblList.Name = "lblList"
        Me.lblList.Size = New System.Drawing.Size(104, 16)
        Me.lblList.TabIndex = 2
        Me.lblList.Text = "Users:"
        '
        'CRTree
        '
        Me.CRTree.AllowDrop = True
        Me.CRTree.ImageList = Me.ImageList1
        Me.CRTree.Location = New System.Drawing.Point(196, 56)
        Me.CRTree.Name = "CRTree"
        Me.CRTree.Size = New System.Drawing.Size(280, 160)
        Me.CRTree.TabIndex = 10
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(20, 15)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'lstAvail
        '
        Me.lstAvail.Location = New System.Drawing.Point(12, 56)
        Me.lstAvail.Name = "lstAvail"
        Me.lstAvail.Size = New System.Drawing.Size(172, 160)
        Me.lstAvail.TabIndex = 9
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(312, 372)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(92, 24)
        Me.btnOK.TabIndex = 14
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(416, 372)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 24)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Cancel"
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
        '
        'UserRoles
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(518, 415)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "User_Administration.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserRoles"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "User / Role Maintenance"
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tabUsers.ResumeLayout(False)
        Me.grpAddUsers.ResumeLayout(False)
        Me.tabRoles.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabUsers As System.Windows.Forms.TabPage
    Friend WithEvents tabRoles As System.Windows.Forms.TabPage
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lstUsers As System.Windows.Forms.ListBox
    Friend WithEvents grpAddUsers As System.Windows.Forms.GroupBox
    Friend WithEvents txtUser_AddUser As System.Windows.Forms.TextBox
    Friend WithEvents txtPwd_AddUser As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCreateUser As System.Windows.Forms.Button
    Friend WithEvents btnCreateLike As System.Windows.Forms.Button
    Friend WithEvents btnChangePassword As System.Windows.Forms.Button
    Friend WithEvents btnDeleteUser As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lstAvail As System.Windows.Forms.ListBox
    Friend WithEvents lblTree As System.Windows.Forms.Label
    Friend WithEvents lblList As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoRoleUser As System.Windows.Forms.RadioButton
    Friend WithEvents rdoUserRole As System.Windows.Forms.RadioButton
    Friend WithEvents CRTree As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents btnRevoke As System.Windows.Forms.Button
    Friend WithEvents cboAppDomains As System.Windows.Forms.ComboBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents chkAdmin As System.Windows.Forms.CheckBox
    Friend WithEvents btnHelp As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
