Partial Class HelperWindow
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    Friend WithEvents llNewJob As System.Windows.Forms.LinkLabel
    Friend WithEvents llOpen As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents llManageMetaData As System.Windows.Forms.LinkLabel
    Friend WithEvents llJobControl As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents chkShowWindow As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents HelperTree As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(HelperWindow))
        Me.llNewJob = New System.Windows.Forms.LinkLabel
        Me.llOpen = New System.Windows.Forms.LinkLabel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.llManageMetaData = New System.Windows.Forms.LinkLabel
        Me.llJobControl = New System.Windows.Forms.LinkLabel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.chkShowWindow = New System.Windows.Forms.CheckBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.HelperTree = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'llNewJob
        '
        Me.llNewJob.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llNewJob.BackColor = System.Drawing.Color.White
        Me.llNewJob.Location = New System.Drawing.Point(80, 164)
        Me.llNewJob.Name = "llNewJob"
        Me.llNewJob.Size = New System.Drawing.Size(108, 16)
        Me.llNewJob.TabIndex = 0
        Me.llNewJob.TabStop = True
        Me.llNewJob.Text = "Create a new job..."
        Me.ToolTip1.SetToolTip(Me.llNewJob, "Open a new design window and start building a job!")
        '
        'llOpen
        '
        Me.llOpen.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llOpen.BackColor = System.Drawing.Color.White
        Me.llOpen.Location = New System.Drawing.Point(80, 184)
        Me.llOpen.Name = "llOpen"
        Me.llOpen.Size = New System.Drawing.Size(156, 16)
        Me.llOpen.TabIndex = 1
        Me.llOpen.TabStop = True
        Me.llOpen.Text = "Open an existing job..."
        Me.ToolTip1.SetToolTip(Me.llOpen, "Open a previously saved job design")
        Me.ToolTip1.AutomaticDelay = 750
        '
        'llManageMetaData
        '
        Me.llManageMetaData.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llManageMetaData.BackColor = System.Drawing.Color.White
        Me.llManageMetaData.Location = New System.Drawing.Point(80, 204)
        Me.llManageMetaData.Name = "llManageMetaData"
        Me.llManageMetaData.Size = New System.Drawing.Size(156, 16)
        Me.llManageMetaData.TabIndex = 4
        Me.llManageMetaData.TabStop = True
        Me.llManageMetaData.Text = "Manage the metadata..."
        Me.ToolTip1.SetToolTip(Me.llManageMetaData, "Import table schema's directly from your database and work with existing metadata" & _
                " objects")
        '
        'llJobControl
        '
        Me.llJobControl.ActiveLinkColor = System.Drawing.Color.Blue
        Me.llJobControl.BackColor = System.Drawing.Color.White
        Me.llJobControl.Location = New System.Drawing.Point(80, 240)
        Me.llJobControl.Name = "llJobControl"
        Me.llJobControl.Size = New System.Drawing.Size(136, 16)
        Me.llJobControl.TabIndex = 5
        Me.llJobControl.TabStop = True
        Me.llJobControl.Text = "Job control window..."
        Me.ToolTip1.SetToolTip(Me.llJobControl, "Run and monitor jobs through the job control window")
        '
        'LinkLabel1
        '
        Me.LinkLabel1.ActiveLinkColor = System.Drawing.Color.Blue
        Me.LinkLabel1.BackColor = System.Drawing.Color.White
        Me.LinkLabel1.Location = New System.Drawing.Point(80, 260)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(136, 16)
        Me.LinkLabel1.TabIndex = 6
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "System administration..."
        Me.ToolTip1.SetToolTip(Me.LinkLabel1, "Create application domains, users, and manage your metadata")
        '
        'LinkLabel2
        '
        Me.LinkLabel2.ActiveLinkColor = System.Drawing.Color.Blue
        Me.LinkLabel2.BackColor = System.Drawing.Color.White
        Me.LinkLabel2.Location = New System.Drawing.Point(80, 296)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(136, 16)
        Me.LinkLabel2.TabIndex = 7
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Sample jobs..."
        Me.ToolTip1.SetToolTip(Me.LinkLabel2, "Import a sample job to see how it's done!")
        '
        'chkShowWindow
        '
        Me.chkShowWindow.BackColor = System.Drawing.Color.Transparent
        Me.chkShowWindow.Location = New System.Drawing.Point(56, 392)
        Me.chkShowWindow.Name = "chkShowWindow"
        Me.chkShowWindow.Size = New System.Drawing.Size(200, 16)
        Me.chkShowWindow.TabIndex = 3
        Me.chkShowWindow.Text = "Don't show this window on startup"
        '
        'Label4
        '
        Me.Label4.Image = CType(resources.GetObject("Label4.Image"), System.Drawing.Image)
        Me.Label4.Location = New System.Drawing.Point(60, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 20)
        Me.Label4.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.Image = CType(resources.GetObject("Label5.Image"), System.Drawing.Image)
        Me.Label5.Location = New System.Drawing.Point(60, 180)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(16, 20)
        Me.Label5.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.Image = CType(resources.GetObject("Label6.Image"), System.Drawing.Image)
        Me.Label6.Location = New System.Drawing.Point(60, 200)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(16, 20)
        Me.Label6.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.Image = CType(resources.GetObject("Label7.Image"), System.Drawing.Image)
        Me.Label7.Location = New System.Drawing.Point(60, 236)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(16, 20)
        Me.Label7.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.Image = CType(resources.GetObject("Label8.Image"), System.Drawing.Image)
        Me.Label8.Location = New System.Drawing.Point(60, 256)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(16, 20)
        Me.Label8.TabIndex = 16
        '
        'Label9
        '
        Me.Label9.Image = CType(resources.GetObject("Label9.Image"), System.Drawing.Image)
        Me.Label9.Location = New System.Drawing.Point(60, 292)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(16, 20)
        Me.Label9.TabIndex = 17
        '
        'HelperTree
        '
        Me.HelperTree.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.HelperTree.ImageList = Me.ImageList1
        Me.HelperTree.Location = New System.Drawing.Point(316, 160)
        Me.HelperTree.Name = "HelperTree"
        Me.HelperTree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Last 5 job designs", 4, 4, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Job1", 3, 3), New System.Windows.Forms.TreeNode("Job2", 3, 3), New System.Windows.Forms.TreeNode("Job3", 3, 3), New System.Windows.Forms.TreeNode("Job4", 3, 3), New System.Windows.Forms.TreeNode("Job5", 3, 3)}), New System.Windows.Forms.TreeNode("Information Sources", 1, 1, New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Vendor Website", 2, 2), New System.Windows.Forms.TreeNode("Help System", 2, 2)})})
        Me.HelperTree.Scrollable = False
        Me.HelperTree.Size = New System.Drawing.Size(200, 172)
        Me.HelperTree.TabIndex = 18
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(576, 470)
        Me.Label1.TabIndex = 8
        '
        'HelperWindow
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(576, 470)
        Me.Controls.Add(Me.chkShowWindow)
        Me.Controls.Add(Me.HelperTree)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.llJobControl)
        Me.Controls.Add(Me.llManageMetaData)
        Me.Controls.Add(Me.llOpen)
        Me.Controls.Add(Me.llNewJob)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "HelperWindow"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Start Page"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
