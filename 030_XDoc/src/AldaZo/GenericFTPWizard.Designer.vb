Namespace AldaZo
Partial Class GenericFTPWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkDoFTP As System.Windows.Forms.CheckBox
    Friend WithEvents btnShowFTPScript As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtFTPPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtFTPUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtFTPServerPath As System.Windows.Forms.TextBox
    Friend WithEvents txtFTPServer As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Label
    Friend WithEvents txtFileToFTP As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GenericFTPWizard))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtFileToFTP = New System.Windows.Forms.TextBox
        Me.txtFTPPassword = New System.Windows.Forms.TextBox
        Me.txtFTPUsername = New System.Windows.Forms.TextBox
        Me.txtFTPServerPath = New System.Windows.Forms.TextBox
        Me.txtFTPServer = New System.Windows.Forms.TextBox
        Me.chkDoFTP = New System.Windows.Forms.CheckBox
        Me.btnShowFTPScript = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtFileToFTP
        '
        Me.txtFileToFTP.Location = New System.Drawing.Point(116, 148)
        Me.txtFileToFTP.Name = "txtFileToFTP"
        Me.txtFileToFTP.ReadOnly = True
        Me.txtFileToFTP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFileToFTP.Size = New System.Drawing.Size(324, 20)
        Me.txtFileToFTP.TabIndex = 9
        Me.txtFileToFTP.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtFileToFTP, "DataBeacon Cube file that will be transferred")
        '
        'txtFTPPassword
        '
        Me.txtFTPPassword.Location = New System.Drawing.Point(116, 108)
        Me.txtFTPPassword.Name = "txtFTPPassword"
        Me.txtFTPPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtFTPPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFTPPassword.Size = New System.Drawing.Size(324, 20)
        Me.txtFTPPassword.TabIndex = 4
        Me.txtFTPPassword.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtFTPPassword, "Server sign-on password")
        '
        'txtFTPUsername
        '
        Me.txtFTPUsername.Location = New System.Drawing.Point(116, 84)
        Me.txtFTPUsername.Name = "txtFTPUsername"
        Me.txtFTPUsername.Size = New System.Drawing.Size(324, 20)
        Me.txtFTPUsername.TabIndex = 3
        Me.txtFTPUsername.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtFTPUsername, "Server sign-on user name")
        '
        'txtFTPServerPath
        '
        Me.txtFTPServerPath.Location = New System.Drawing.Point(116, 52)
        Me.txtFTPServerPath.Name = "txtFTPServerPath"
        Me.txtFTPServerPath.Size = New System.Drawing.Size(324, 20)
        Me.txtFTPServerPath.TabIndex = 2
        Me.txtFTPServerPath.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtFTPServerPath, "Directory path on the server where you want to place the cube file")
        '
        'txtFTPServer
        '
        Me.txtFTPServer.Location = New System.Drawing.Point(116, 28)
        Me.txtFTPServer.Name = "txtFTPServer"
        Me.txtFTPServer.Size = New System.Drawing.Size(324, 20)
        Me.txtFTPServer.TabIndex = 1
        Me.txtFTPServer.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtFTPServer, "Server DNS name or TCP/IP address")
        '
        'chkDoFTP
        '
        Me.chkDoFTP.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkDoFTP.Location = New System.Drawing.Point(16, 64)
        Me.chkDoFTP.Name = "chkDoFTP"
        Me.chkDoFTP.Size = New System.Drawing.Size(428, 24)
        Me.chkDoFTP.TabIndex = 20
        Me.chkDoFTP.Text = "Yes, I want to FTP this file"
        '
        'btnShowFTPScript
        '
        Me.btnShowFTPScript.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnShowFTPScript.Location = New System.Drawing.Point(16, 304)
        Me.btnShowFTPScript.Name = "btnShowFTPScript"
        Me.btnShowFTPScript.Size = New System.Drawing.Size(116, 23)
        Me.btnShowFTPScript.TabIndex = 21
        Me.btnShowFTPScript.Text = "Show FTP Script"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(384, 308)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(88, 23)
        Me.btnCancel.TabIndex = 23
        Me.btnCancel.Text = "Cancel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtFileToFTP)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtFTPPassword)
        Me.GroupBox1.Controls.Add(Me.txtFTPUsername)
        Me.GroupBox1.Controls.Add(Me.txtFTPServerPath)
        Me.GroupBox1.Controls.Add(Me.txtFTPServer)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 100)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 192)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Server Information "
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 148)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 20)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "File:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 108)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 20)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Password:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 84)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 20)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "User name:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Server directory:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Server address:"
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(280, 308)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(88, 23)
        Me.btnOK.TabIndex = 22
        Me.btnOK.Text = "OK"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.btnHelp)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(486, 56)
        Me.Panel3.TabIndex = 24
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(136, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(304, 32)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "This information is used to FTP a file to another computer after the process has " & _
            "been completed"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(55, 14)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "FTP Wizard:"
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(447, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(35, 52)
        Me.btnHelp.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 52)
        Me.Label3.TabIndex = 6
        '
        'GenericFTPWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(486, 344)
        Me.Controls.Add(Me.btnShowFTPScript)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.chkDoFTP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GenericFTPWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FTP Wizard"
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
