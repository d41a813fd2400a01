Namespace AldaZo
Partial Class SelectODBCInfo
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cboDSNList As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lstTables As System.Windows.Forms.ListBox
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblCatalog As System.Windows.Forms.Label
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents txtCatalog As System.Windows.Forms.TextBox
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents btnShowConnectString As System.Windows.Forms.Button
    Friend WithEvents lblSelectDataSource As System.Windows.Forms.Label
    Friend WithEvents lblOther As System.Windows.Forms.Label
    Friend WithEvents txtOtherConnectStringParams As System.Windows.Forms.TextBox
    Friend WithEvents btnExcel As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents btnHelp As System.Windows.Forms.Label
    Friend WithEvents chkUseFullyDefinedNaming As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SelectODBCInfo))
        Me.cboDSNList = New System.Windows.Forms.ComboBox
        Me.lblSelectDataSource = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnHelp = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lstTables = New System.Windows.Forms.ListBox
        Me.lblLoading = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtFilter = New System.Windows.Forms.TextBox
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtCatalog = New System.Windows.Forms.TextBox
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.btnShowConnectString = New System.Windows.Forms.Button
        Me.txtOtherConnectStringParams = New System.Windows.Forms.TextBox
        Me.btnExcel = New System.Windows.Forms.Button
        Me.chkUseFullyDefinedNaming = New System.Windows.Forms.CheckBox
        Me.lblCatalog = New System.Windows.Forms.Label
        Me.lblServer = New System.Windows.Forms.Label
        Me.lblOther = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboDSNList
        '
        Me.cboDSNList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDSNList.Location = New System.Drawing.Point(12, 252)
        Me.cboDSNList.Name = "cboDSNList"
        Me.cboDSNList.Size = New System.Drawing.Size(376, 21)
        Me.cboDSNList.TabIndex = 8
        '
        'lblSelectDataSource
        '
        Me.lblSelectDataSource.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectDataSource.Location = New System.Drawing.Point(12, 236)
        Me.lblSelectDataSource.Name = "lblSelectDataSource"
        Me.lblSelectDataSource.Size = New System.Drawing.Size(252, 16)
        Me.lblSelectDataSource.TabIndex = 1
        Me.lblSelectDataSource.Text = "Select a data source:"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(12, 280)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(140, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Select available table(s):"
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(324, 60)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 24)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(324, 96)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 24)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Cancel"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(12, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "User:"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(12, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Password:"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(88, 60)
        Me.txtUserName.MaxLength = 255
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(220, 20)
        Me.txtUserName.TabIndex = 1
        Me.txtUserName.Text = ""
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(88, 84)
        Me.txtPassword.MaxLength = 255
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(220, 20)
        Me.txtPassword.TabIndex = 2
        Me.txtPassword.Text = ""
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.btnHelp)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(438, 48)
        Me.Panel1.TabIndex = 9
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(399, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(35, 44)
        Me.btnHelp.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.Image = CType(resources.GetObject("Label8.Image"), System.Drawing.Image)
        Me.Label8.Location = New System.Drawing.Point(80, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(296, 48)
        Me.Label8.TabIndex = 1
        '
        'lstTables
        '
        Me.lstTables.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lstTables.HorizontalScrollbar = True
        Me.lstTables.Location = New System.Drawing.Point(12, 300)
        Me.lstTables.Name = "lstTables"
        Me.lstTables.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstTables.Size = New System.Drawing.Size(412, 160)
        Me.lstTables.Sorted = True
        Me.lstTables.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.lstTables, "Select tables to import.  You may multi-select entries by holding down the Ctrl k" & _
        "ey")
        '
        'lblLoading
        '
        Me.lblLoading.BackColor = System.Drawing.Color.Transparent
        Me.lblLoading.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLoading.Location = New System.Drawing.Point(152, 280)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(272, 16)
        Me.lblLoading.TabIndex = 11
        Me.lblLoading.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(12, 188)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Filter:"
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(88, 184)
        Me.txtFilter.MaxLength = 255
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(220, 20)
        Me.txtFilter.TabIndex = 6
        Me.txtFilter.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtFilter, "Enter a list filter.  You may use the '*' character for wildcard filters")
        '
        'btnRefresh
        '
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.Location = New System.Drawing.Point(396, 252)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(28, 20)
        Me.btnRefresh.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.btnRefresh, "Refresh List")
        '
        'txtCatalog
        '
        Me.txtCatalog.Location = New System.Drawing.Point(88, 108)
        Me.txtCatalog.MaxLength = 255
        Me.txtCatalog.Name = "txtCatalog"
        Me.txtCatalog.Size = New System.Drawing.Size(220, 20)
        Me.txtCatalog.TabIndex = 3
        Me.txtCatalog.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtCatalog, "Optional Catalog if required by the Data Source")
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(88, 156)
        Me.txtServer.MaxLength = 255
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(220, 20)
        Me.txtServer.TabIndex = 5
        Me.txtServer.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtServer, "Location of the Data Source")
        '
        'btnShowConnectString
        '
        Me.btnShowConnectString.Image = CType(resources.GetObject("btnShowConnectString.Image"), System.Drawing.Image)
        Me.btnShowConnectString.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnShowConnectString.Location = New System.Drawing.Point(396, 132)
        Me.btnShowConnectString.Name = "btnShowConnectString"
        Me.btnShowConnectString.Size = New System.Drawing.Size(28, 20)
        Me.btnShowConnectString.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.btnShowConnectString, "Show Connection String")
        '
        'txtOtherConnectStringParams
        '
        Me.txtOtherConnectStringParams.Location = New System.Drawing.Point(88, 132)
        Me.txtOtherConnectStringParams.MaxLength = 255
        Me.txtOtherConnectStringParams.Name = "txtOtherConnectStringParams"
        Me.txtOtherConnectStringParams.Size = New System.Drawing.Size(220, 20)
        Me.txtOtherConnectStringParams.TabIndex = 4
        Me.txtOtherConnectStringParams.Text = ""
        Me.ToolTip1.SetToolTip(Me.txtOtherConnectStringParams, "Other Connection String Parameters (i.e. Extended Properties...)")
        '
        'btnExcel
        '
        Me.btnExcel.Image = CType(resources.GetObject("btnExcel.Image"), System.Drawing.Image)
        Me.btnExcel.Location = New System.Drawing.Point(312, 132)
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(28, 20)
        Me.btnExcel.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.btnExcel, "Insert Excel Parameters")
        '
        'chkUseFullyDefinedNaming
        '
        Me.chkUseFullyDefinedNaming.Checked = True
        Me.chkUseFullyDefinedNaming.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseFullyDefinedNaming.Location = New System.Drawing.Point(88, 212)
        Me.chkUseFullyDefinedNaming.Name = "chkUseFullyDefinedNaming"
        Me.chkUseFullyDefinedNaming.Size = New System.Drawing.Size(224, 16)
        Me.chkUseFullyDefinedNaming.TabIndex = 7
        Me.chkUseFullyDefinedNaming.Text = "Use fully defined naming"
        Me.ToolTip1.SetToolTip(Me.chkUseFullyDefinedNaming, "Imports column names as <catalog>.<table>.<column> or just <column>")
        '
        'lblCatalog
        '
        Me.lblCatalog.BackColor = System.Drawing.Color.Transparent
        Me.lblCatalog.Location = New System.Drawing.Point(12, 112)
        Me.lblCatalog.Name = "lblCatalog"
        Me.lblCatalog.Size = New System.Drawing.Size(80, 16)
        Me.lblCatalog.TabIndex = 13
        Me.lblCatalog.Text = "Catalog:"
        '
        'lblServer
        '
        Me.lblServer.BackColor = System.Drawing.Color.Transparent
        Me.lblServer.Location = New System.Drawing.Point(12, 160)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(80, 16)
        Me.lblServer.TabIndex = 14
        Me.lblServer.Text = "Server:"
        '
        'lblOther
        '
        Me.lblOther.BackColor = System.Drawing.Color.Transparent
        Me.lblOther.Location = New System.Drawing.Point(12, 136)
        Me.lblOther.Name = "lblOther"
        Me.lblOther.Size = New System.Drawing.Size(80, 16)
        Me.lblOther.TabIndex = 16
        Me.lblOther.Text = "Other Params:"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 44)
        Me.Label1.TabIndex = 5
        '
        'SelectODBCInfo
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(438, 471)
        Me.Controls.Add(Me.chkUseFullyDefinedNaming)
        Me.Controls.Add(Me.btnExcel)
        Me.Controls.Add(Me.txtOtherConnectStringParams)
        Me.Controls.Add(Me.lblOther)
        Me.Controls.Add(Me.btnShowConnectString)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Me.txtCatalog)
        Me.Controls.Add(Me.lblServer)
        Me.Controls.Add(Me.lblCatalog)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblLoading)
        Me.Controls.Add(Me.lstTables)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboDSNList)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblSelectDataSource)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "Metadata_Manager.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectODBCInfo"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ODBC"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
