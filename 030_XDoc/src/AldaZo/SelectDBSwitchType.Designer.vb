Namespace AldaZo
Partial Class SelectDBSwitchType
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

    Friend WithEvents lvSelectObject As System.Windows.Forms.ListView
    Friend WithEvents tbSmallIcons As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("ODBC", 0)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("OLEDB", 2)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("MS Sql Server", 1)
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Oracle ODP.NET", 3)
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SelectDBSwitchType))
        Me.lvSelectObject = New System.Windows.Forms.ListView
        Me.tbSmallIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvSelectObject
        '
        Me.lvSelectObject.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvSelectObject.HideSelection = False
        ListViewItem1.StateImageIndex = 0
        ListViewItem1.Tag = "ODBC"
        ListViewItem2.Checked = True
        ListViewItem2.StateImageIndex = 2
        ListViewItem2.Tag = "OLEDB"
        ListViewItem3.Checked = True
        ListViewItem3.StateImageIndex = 1
        ListViewItem3.Tag = "MSSQL"
        ListViewItem4.Checked = True
        ListViewItem4.StateImageIndex = 3
        ListViewItem4.Tag = "ODPNET"
        Me.lvSelectObject.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4})
        Me.lvSelectObject.LargeImageList = Me.tbSmallIcons
        Me.lvSelectObject.Location = New System.Drawing.Point(12, 32)
        Me.lvSelectObject.Name = "lvSelectObject"
        Me.lvSelectObject.Size = New System.Drawing.Size(388, 76)
        Me.lvSelectObject.SmallImageList = Me.tbSmallIcons
        Me.lvSelectObject.TabIndex = 2
        '
        'tbSmallIcons
        '
        Me.tbSmallIcons.ImageSize = New System.Drawing.Size(48, 48)
        Me.tbSmallIcons.ImageStream = CType(resources.GetObject("tbSmallIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tbSmallIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(344, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Select database type"
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(232, 128)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(324, 128)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'SelectDBSwitchType
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(410, 168)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lvSelectObject)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectDBSwitchType"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DBSwitch Database Type"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
