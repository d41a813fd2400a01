Namespace AldaZo
Partial Class ServerFileOpenSave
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
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents cboAppDomain As System.Windows.Forms.ComboBox
    Friend WithEvents lblAppDomain As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtDesignName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TreeListImages As System.Windows.Forms.ImageList
    Friend WithEvents btnNewFolder As System.Windows.Forms.Button
    Friend WithEvents ButtonImages As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFolderPath As System.Windows.Forms.TextBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label3 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ServerFileOpenSave))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.TreeListImages = New System.Windows.Forms.ImageList(Me.components)
        Me.cboAppDomain = New System.Windows.Forms.ComboBox
        Me.lblAppDomain = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtDesignName = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnNewFolder = New System.Windows.Forms.Button
        Me.ButtonImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtFolderPath = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.lblName = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(268, 413)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(360, 414)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'TreeView1
        '
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.TreeListImages
        Me.TreeView1.Location = New System.Drawing.Point(12, 139)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 1
        Me.TreeView1.Size = New System.Drawing.Size(424, 265)
        Me.TreeView1.TabIndex = 2
        '
        'TreeListImages
        '
        Me.TreeListImages.ImageStream = CType(resources.GetObject("TreeListImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeListImages.TransparentColor = System.Drawing.Color.Transparent
        Me.TreeListImages.Images.SetKeyName(0, "")
        Me.TreeListImages.Images.SetKeyName(1, "")
        Me.TreeListImages.Images.SetKeyName(2, "")
        '
        'cboAppDomain
        '
        Me.cboAppDomain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAppDomain.Location = New System.Drawing.Point(93, 56)
        Me.cboAppDomain.Name = "cboAppDomain"
        Me.cboAppDomain.Size = New System.Drawing.Size(342, 21)
        Me.cboAppDomain.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.cboAppDomain, "Select an Application Domain to work with")
        '
        'lblAppDomain
        '
        Me.lblAppDomain.BackColor = System.Drawing.Color.Transparent
        Me.lblAppDomain.Location = New System.Drawing.Point(12, 59)
        Me.lblAppDomain.Name = "lblAppDomain"
        Me.lblAppDomain.Size = New System.Drawing.Size(85, 21)
        Me.lblAppDomain.TabIndex = 5
        Me.lblAppDomain.Text = "App Domain:"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.lblName)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(449, 48)
        Me.Panel1.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 44)
        Me.Label3.TabIndex = 2
        '
        'txtDesignName
        '
        Me.txtDesignName.Location = New System.Drawing.Point(93, 83)
        Me.txtDesignName.MaxLength = 50
        Me.txtDesignName.Name = "txtDesignName"
        Me.txtDesignName.Size = New System.Drawing.Size(343, 20)
        Me.txtDesignName.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.txtDesignName, "Enter a unique Design name")
        Me.txtDesignName.WordWrap = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(12, 86)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 17)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Design Name:"
        '
        'btnNewFolder
        '
        Me.btnNewFolder.ImageIndex = 0
        Me.btnNewFolder.ImageList = Me.ButtonImages
        Me.btnNewFolder.Location = New System.Drawing.Point(408, 109)
        Me.btnNewFolder.Name = "btnNewFolder"
        Me.btnNewFolder.Size = New System.Drawing.Size(28, 24)
        Me.btnNewFolder.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.btnNewFolder, "Create a new sub-folder under the currently selected folder")
        '
        'ButtonImages
        '
        Me.ButtonImages.ImageStream = CType(resources.GetObject("ButtonImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImages.TransparentColor = System.Drawing.Color.Transparent
        Me.ButtonImages.Images.SetKeyName(0, "")
        '
        'txtFolderPath
        '
        Me.txtFolderPath.Location = New System.Drawing.Point(93, 111)
        Me.txtFolderPath.MaxLength = 1024
        Me.txtFolderPath.Name = "txtFolderPath"
        Me.txtFolderPath.Size = New System.Drawing.Size(309, 20)
        Me.txtFolderPath.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtFolderPath, "Enter a folder location, or click a folder location below...")
        Me.txtFolderPath.WordWrap = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(12, 115)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 21)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Folder:"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.Color.Black
        Me.lblName.Location = New System.Drawing.Point(65, 7)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(350, 32)
        Me.lblName.TabIndex = 5
        Me.lblName.Text = "Save job design"
        '
        'ServerFileOpenSave
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(449, 448)
        Me.Controls.Add(Me.txtFolderPath)
        Me.Controls.Add(Me.btnNewFolder)
        Me.Controls.Add(Me.txtDesignName)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cboAppDomain)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblAppDomain)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ServerFileOpenSave"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Server Designs"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
