Partial Class Admin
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents llFileStructureMetaData As System.Windows.Forms.LinkLabel
    Friend WithEvents llAppDomains As System.Windows.Forms.LinkLabel
    Friend WithEvents lblAppDomains As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblUserAdmin As System.Windows.Forms.Label
    Friend WithEvents llCodeStore As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCodeStore As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Admin))
        Me.Label1 = New System.Windows.Forms.Label
        Me.llFileStructureMetaData = New System.Windows.Forms.LinkLabel
        Me.llAppDomains = New System.Windows.Forms.LinkLabel
        Me.lblAppDomains = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.lblUserAdmin = New System.Windows.Forms.Label
        Me.llCodeStore = New System.Windows.Forms.LinkLabel
        Me.lblCodeStore = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.Location = New System.Drawing.Point(204, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 80)
        Me.Label1.TabIndex = 0
        '
        'llFileStructureMetaData
        '
        Me.llFileStructureMetaData.BackColor = System.Drawing.Color.Transparent
        Me.llFileStructureMetaData.Location = New System.Drawing.Point(200, 128)
        Me.llFileStructureMetaData.Name = "llFileStructureMetaData"
        Me.llFileStructureMetaData.Size = New System.Drawing.Size(120, 16)
        Me.llFileStructureMetaData.TabIndex = 1
        Me.llFileStructureMetaData.TabStop = True
        Me.llFileStructureMetaData.Text = "Metadata Manager"
        Me.llFileStructureMetaData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'llAppDomains
        '
        Me.llAppDomains.BackColor = System.Drawing.Color.Transparent
        Me.llAppDomains.Location = New System.Drawing.Point(36, 128)
        Me.llAppDomains.Name = "llAppDomains"
        Me.llAppDomains.Size = New System.Drawing.Size(120, 16)
        Me.llAppDomains.TabIndex = 3
        Me.llAppDomains.TabStop = True
        Me.llAppDomains.Text = "Application Domains"
        Me.llAppDomains.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAppDomains
        '
        Me.lblAppDomains.BackColor = System.Drawing.Color.Transparent
        Me.lblAppDomains.Image = CType(resources.GetObject("lblAppDomains.Image"), System.Drawing.Image)
        Me.lblAppDomains.Location = New System.Drawing.Point(44, 40)
        Me.lblAppDomains.Name = "lblAppDomains"
        Me.lblAppDomains.Size = New System.Drawing.Size(112, 80)
        Me.lblAppDomains.TabIndex = 4
        '
        'LinkLabel1
        '
        Me.LinkLabel1.BackColor = System.Drawing.Color.Transparent
        Me.LinkLabel1.Location = New System.Drawing.Point(360, 128)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(120, 16)
        Me.LinkLabel1.TabIndex = 7
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "User / Roles"
        Me.LinkLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUserAdmin
        '
        Me.lblUserAdmin.BackColor = System.Drawing.Color.Transparent
        Me.lblUserAdmin.Image = CType(resources.GetObject("lblUserAdmin.Image"), System.Drawing.Image)
        Me.lblUserAdmin.Location = New System.Drawing.Point(364, 44)
        Me.lblUserAdmin.Name = "lblUserAdmin"
        Me.lblUserAdmin.Size = New System.Drawing.Size(112, 80)
        Me.lblUserAdmin.TabIndex = 6
        '
        'llCodeStore
        '
        Me.llCodeStore.BackColor = System.Drawing.Color.Transparent
        Me.llCodeStore.Location = New System.Drawing.Point(524, 128)
        Me.llCodeStore.Name = "llCodeStore"
        Me.llCodeStore.Size = New System.Drawing.Size(120, 16)
        Me.llCodeStore.TabIndex = 9
        Me.llCodeStore.TabStop = True
        Me.llCodeStore.Text = "Code Store"
        Me.llCodeStore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCodeStore
        '
        Me.lblCodeStore.BackColor = System.Drawing.Color.Transparent
        Me.lblCodeStore.Image = CType(resources.GetObject("lblCodeStore.Image"), System.Drawing.Image)
        Me.lblCodeStore.Location = New System.Drawing.Point(524, 40)
        Me.lblCodeStore.Name = "lblCodeStore"
        Me.lblCodeStore.Size = New System.Drawing.Size(120, 88)
        Me.lblCodeStore.TabIndex = 8
        '
        'Admin
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(792, 389)
        Me.Controls.Add(Me.llCodeStore)
        Me.Controls.Add(Me.lblCodeStore)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.lblUserAdmin)
        Me.Controls.Add(Me.lblAppDomains)
        Me.Controls.Add(Me.llAppDomains)
        Me.Controls.Add(Me.llFileStructureMetaData)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Admin"
        Me.ShowInTaskbar = False
        Me.Text = "Administrator"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
