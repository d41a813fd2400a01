Namespace AldaZo
Partial Class DatabaseConnectionForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblDataProvider As System.Windows.Forms.Label
    Friend WithEvents txtDataProvider As System.Windows.Forms.TextBox
    Friend WithEvents btnDataProvider As System.Windows.Forms.Button
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents lblCatalog As System.Windows.Forms.Label
    Friend WithEvents txtCatalog As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblOtherParams As System.Windows.Forms.Label
    Friend WithEvents txtOtherParams As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDataProvider = New System.Windows.Forms.Label
        Me.txtDataProvider = New System.Windows.Forms.TextBox
        Me.btnDataProvider = New System.Windows.Forms.Button
        Me.lblServer = New System.Windows.Forms.Label
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.lblCatalog = New System.Windows.Forms.Label
        Me.txtCatalog = New System.Windows.Forms.TextBox
        Me.lblUserName = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblOtherParams = New System.Windows.Forms.Label
        Me.txtOtherParams = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblDataProvider
        '
        Me.lblDataProvider.Location = New System.Drawing.Point(8, 12)
        Me.lblDataProvider.Name = "lblDataProvider"
        Me.lblDataProvider.Size = New System.Drawing.Size(128, 20)
        Me.lblDataProvider.Text = "Data source / provider"
        Me.lblDataProvider.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDataProvider
        '
        Me.txtDataProvider.Location = New System.Drawing.Point(144, 12)
        Me.txtDataProvider.Name = "txtDataProvider"
        Me.txtDataProvider.Size = New System.Drawing.Size(232, 20)
        Me.txtDataProvider.TabIndex = 0
        '
        'btnDataProvider
        '
        Me.btnDataProvider.Location = New System.Drawing.Point(380, 11)
        Me.btnDataProvider.Name = "btnDataProvider"
        Me.btnDataProvider.Size = New System.Drawing.Size(28, 22)
        Me.btnDataProvider.TabIndex = 1
        Me.btnDataProvider.Text = "..."
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(8, 40)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(128, 20)
        Me.lblServer.Text = "Server"
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(144, 40)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(264, 20)
        Me.txtServer.TabIndex = 2
        '
        'lblCatalog
        '
        Me.lblCatalog.Location = New System.Drawing.Point(8, 68)
        Me.lblCatalog.Name = "lblCatalog"
        Me.lblCatalog.Size = New System.Drawing.Size(128, 20)
        Me.lblCatalog.Text = "Catalog"
        Me.lblCatalog.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCatalog
        '
        Me.txtCatalog.Location = New System.Drawing.Point(144, 68)
        Me.txtCatalog.Name = "txtCatalog"
        Me.txtCatalog.Size = New System.Drawing.Size(264, 20)
        Me.txtCatalog.TabIndex = 3
        '
        'lblUserName
        '
        Me.lblUserName.Location = New System.Drawing.Point(8, 96)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(128, 20)
        Me.lblUserName.Text = "User name"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(144, 96)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(264, 20)
        Me.txtUserName.TabIndex = 4
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(8, 124)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(128, 20)
        Me.lblPassword.Text = "Password"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(144, 124)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(264, 20)
        Me.txtPassword.TabIndex = 5
        '
        'lblOtherParams
        '
        Me.lblOtherParams.Location = New System.Drawing.Point(8, 152)
        Me.lblOtherParams.Name = "lblOtherParams"
        Me.lblOtherParams.Size = New System.Drawing.Size(128, 20)
        Me.lblOtherParams.Text = "Other parameters"
        Me.lblOtherParams.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOtherParams
        '
        Me.txtOtherParams.Location = New System.Drawing.Point(144, 152)
        Me.txtOtherParams.Name = "txtOtherParams"
        Me.txtOtherParams.Size = New System.Drawing.Size(264, 20)
        Me.txtOtherParams.TabIndex = 6
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(248, 184)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(333, 184)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        '
        'DatabaseConnectionForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(418, 220)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblOtherParams)
        Me.Controls.Add(Me.txtOtherParams)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.lblCatalog)
        Me.Controls.Add(Me.txtCatalog)
        Me.Controls.Add(Me.lblServer)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Me.btnDataProvider)
        Me.Controls.Add(Me.lblDataProvider)
        Me.Controls.Add(Me.txtDataProvider)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DatabaseConnectionForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Connection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
