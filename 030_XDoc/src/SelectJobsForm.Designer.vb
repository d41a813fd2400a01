Partial Class SelectJobsForm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lstSelectedJobs As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TreeListImages As System.Windows.Forms.ImageList
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents JobsTree As System.Windows.Forms.TreeView
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents btnRemoveJob As System.Windows.Forms.Button
    Friend WithEvents btnAddJob As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SelectJobsForm))
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblHeader = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.JobsTree = New System.Windows.Forms.TreeView
        Me.TreeListImages = New System.Windows.Forms.ImageList(Me.components)
        Me.lstSelectedJobs = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnRemoveJob = New System.Windows.Forms.Button
        Me.btnAddJob = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.lblHeader)
        Me.Panel3.Controls.Add(Me.btnHelp)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(632, 48)
        Me.Panel3.TabIndex = 17
        '
        'lblHeader
        '
        Me.lblHeader.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblHeader.Location = New System.Drawing.Point(68, 0)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(312, 44)
        Me.lblHeader.TabIndex = 14
        Me.lblHeader.Text = "Select jobs by highlighting them in the job tree and clicking the move button, or " & _
            "by double-clicking a job"
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(593, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(35, 44)
        Me.btnHelp.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 44)
        Me.Label3.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(452, 296)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(540, 296)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'JobsTree
        '
        Me.JobsTree.HideSelection = False
        Me.JobsTree.ImageList = Me.TreeListImages
        Me.JobsTree.Location = New System.Drawing.Point(16, 76)
        Me.JobsTree.Name = "JobsTree"
        Me.JobsTree.SelectedImageIndex = 1
        Me.JobsTree.Size = New System.Drawing.Size(296, 212)
        Me.JobsTree.TabIndex = 0
        '
        'TreeListImages
        '
        Me.TreeListImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.TreeListImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.TreeListImages.ImageStream = CType(resources.GetObject("TreeListImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeListImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'lstSelectedJobs
        '
        Me.lstSelectedJobs.AllowDrop = True
        Me.lstSelectedJobs.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstSelectedJobs.ItemHeight = 20
        Me.lstSelectedJobs.Location = New System.Drawing.Point(380, 76)
        Me.lstSelectedJobs.Name = "lstSelectedJobs"
        Me.lstSelectedJobs.Size = New System.Drawing.Size(236, 204)
        Me.lstSelectedJobs.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Jobs"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(380, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Selected Jobs"
        '
        'btnRemoveJob
        '
        Me.btnRemoveJob.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoveJob.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveJob.Location = New System.Drawing.Point(324, 132)
        Me.btnRemoveJob.Name = "btnRemoveJob"
        Me.btnRemoveJob.Size = New System.Drawing.Size(44, 23)
        Me.btnRemoveJob.TabIndex = 2
        Me.btnRemoveJob.Text = "<"
        '
        'btnAddJob
        '
        Me.btnAddJob.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddJob.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddJob.Location = New System.Drawing.Point(324, 100)
        Me.btnAddJob.Name = "btnAddJob"
        Me.btnAddJob.Size = New System.Drawing.Size(44, 23)
        Me.btnAddJob.TabIndex = 1
        Me.btnAddJob.Text = ">"
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'SelectJobsForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(632, 328)
        Me.Controls.Add(Me.btnAddJob)
        Me.Controls.Add(Me.btnRemoveJob)
        Me.Controls.Add(Me.lstSelectedJobs)
        Me.Controls.Add(Me.JobsTree)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectJobsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select jobs"
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
