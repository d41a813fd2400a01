Namespace AldaZo
Partial Class MemoryTableWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblConnectionType As System.Windows.Forms.Label
    Friend WithEvents cboConnectionType As System.Windows.Forms.ComboBox
    Friend WithEvents lblDSN As System.Windows.Forms.Label
    Friend WithEvents txtDSN As System.Windows.Forms.TextBox
    Friend WithEvents btnDSN As System.Windows.Forms.Button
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
    Friend WithEvents optTable As System.Windows.Forms.RadioButton
    Friend WithEvents txtTableName As System.Windows.Forms.TextBox
    Friend WithEvents optCustomSQL As System.Windows.Forms.RadioButton
    Friend WithEvents txtCustomSQL As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cboConnectionType = New System.Windows.Forms.ComboBox
        Me.lblConnectionType = New System.Windows.Forms.Label
        Me.txtDSN = New System.Windows.Forms.TextBox
        Me.lblDSN = New System.Windows.Forms.Label
        Me.btnDSN = New System.Windows.Forms.Button
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.lblServer = New System.Windows.Forms.Label
        Me.txtCatalog = New System.Windows.Forms.TextBox
        Me.lblCatalog = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.lblUserName = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtOtherParams = New System.Windows.Forms.TextBox
        Me.lblOtherParams = New System.Windows.Forms.Label
        Me.optTable = New System.Windows.Forms.RadioButton
        Me.txtTableName = New System.Windows.Forms.TextBox
        Me.optCustomSQL = New System.Windows.Forms.RadioButton
        Me.txtCustomSQL = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblConnectionType
        '
        Me.lblConnectionType.Location = New System.Drawing.Point(8, 12)
        Me.lblConnectionType.Name = "lblConnectionType"
        Me.lblConnectionType.Size = New System.Drawing.Size(128, 20)
        Me.lblConnectionType.Text = "Connection type"
        Me.lblConnectionType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboConnectionType
        '
        Me.cboConnectionType.Items.AddRange(New Object() {"ODBC", "OLEDB", "MYSQL", "EXCEL", "ACCESS", "MSSQLBulk", "ODPNET"})
        Me.cboConnectionType.Location = New System.Drawing.Point(144, 12)
        Me.cboConnectionType.Name = "cboConnectionType"
        Me.cboConnectionType.Size = New System.Drawing.Size(264, 20)
        Me.cboConnectionType.TabIndex = 0
        '
        'lblDSN
        '
        Me.lblDSN.Location = New System.Drawing.Point(8, 40)
        Me.lblDSN.Name = "lblDSN"
        Me.lblDSN.Size = New System.Drawing.Size(128, 20)
        Me.lblDSN.Text = "Data source / provider"
        Me.lblDSN.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDSN
        '
        Me.txtDSN.Location = New System.Drawing.Point(144, 40)
        Me.txtDSN.Name = "txtDSN"
        Me.txtDSN.Size = New System.Drawing.Size(232, 20)
        Me.txtDSN.TabIndex = 1
        '
        'btnDSN
        '
        Me.btnDSN.Location = New System.Drawing.Point(380, 39)
        Me.btnDSN.Name = "btnDSN"
        Me.btnDSN.Size = New System.Drawing.Size(28, 22)
        Me.btnDSN.TabIndex = 2
        Me.btnDSN.Text = "..."
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(8, 68)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(128, 20)
        Me.lblServer.Text = "Server"
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(144, 68)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(264, 20)
        Me.txtServer.TabIndex = 3
        '
        'lblCatalog
        '
        Me.lblCatalog.Location = New System.Drawing.Point(8, 96)
        Me.lblCatalog.Name = "lblCatalog"
        Me.lblCatalog.Size = New System.Drawing.Size(128, 20)
        Me.lblCatalog.Text = "Catalog"
        Me.lblCatalog.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCatalog
        '
        Me.txtCatalog.Location = New System.Drawing.Point(144, 96)
        Me.txtCatalog.Name = "txtCatalog"
        Me.txtCatalog.Size = New System.Drawing.Size(264, 20)
        Me.txtCatalog.TabIndex = 4
        '
        'lblUserName
        '
        Me.lblUserName.Location = New System.Drawing.Point(8, 124)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(128, 20)
        Me.lblUserName.Text = "User name"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(144, 124)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(264, 20)
        Me.txtUserName.TabIndex = 5
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(8, 152)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(128, 20)
        Me.lblPassword.Text = "Password"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPassword
        '
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Location = New System.Drawing.Point(144, 152)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(264, 20)
        Me.txtPassword.TabIndex = 6
        '
        'lblOtherParams
        '
        Me.lblOtherParams.Location = New System.Drawing.Point(8, 180)
        Me.lblOtherParams.Name = "lblOtherParams"
        Me.lblOtherParams.Size = New System.Drawing.Size(128, 20)
        Me.lblOtherParams.Text = "Other parameters"
        Me.lblOtherParams.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOtherParams
        '
        Me.txtOtherParams.Location = New System.Drawing.Point(144, 180)
        Me.txtOtherParams.Name = "txtOtherParams"
        Me.txtOtherParams.Size = New System.Drawing.Size(264, 20)
        Me.txtOtherParams.TabIndex = 7
        '
        'optTable
        '
        Me.optTable.Location = New System.Drawing.Point(8, 208)
        Me.optTable.Name = "optTable"
        Me.optTable.Size = New System.Drawing.Size(128, 20)
        Me.optTable.TabIndex = 8
        Me.optTable.Text = "Table"
        '
        'txtTableName
        '
        Me.txtTableName.Location = New System.Drawing.Point(144, 208)
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.Size = New System.Drawing.Size(264, 20)
        Me.txtTableName.TabIndex = 9
        '
        'optCustomSQL
        '
        Me.optCustomSQL.Location = New System.Drawing.Point(8, 236)
        Me.optCustomSQL.Name = "optCustomSQL"
        Me.optCustomSQL.Size = New System.Drawing.Size(128, 20)
        Me.optCustomSQL.TabIndex = 10
        Me.optCustomSQL.Text = "Custom SQL"
        '
        'txtCustomSQL
        '
        Me.txtCustomSQL.AcceptsReturn = True
        Me.txtCustomSQL.Location = New System.Drawing.Point(8, 260)
        Me.txtCustomSQL.Multiline = True
        Me.txtCustomSQL.Name = "txtCustomSQL"
        Me.txtCustomSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtCustomSQL.Size = New System.Drawing.Size(400, 96)
        Me.txtCustomSQL.TabIndex = 11
        Me.txtCustomSQL.WordWrap = False
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(248, 368)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(333, 368)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "Cancel"
        '
        'MemoryTableWizard
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(418, 404)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtCustomSQL)
        Me.Controls.Add(Me.optCustomSQL)
        Me.Controls.Add(Me.txtTableName)
        Me.Controls.Add(Me.optTable)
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
        Me.Controls.Add(Me.btnDSN)
        Me.Controls.Add(Me.lblDSN)
        Me.Controls.Add(Me.txtDSN)
        Me.Controls.Add(Me.lblConnectionType)
        Me.Controls.Add(Me.cboConnectionType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MemoryTableWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data Source Wizard"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
