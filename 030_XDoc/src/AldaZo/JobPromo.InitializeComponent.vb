Namespace AldaZo
Partial Public Class JobPromo
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JobPromo))
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnHelp = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.btnClose = New System.Windows.Forms.Button
        Me.Progress = New System.Windows.Forms.ProgressBar
        Me.lblStatus = New System.Windows.Forms.Label
        Me.pnlLeftTree = New System.Windows.Forms.Panel
        Me.LeftTree = New LanraTor.CRMultiSelectTreeView(Me.components)
        Me.ContextMenuLeft = New System.Windows.Forms.ContextMenu
        Me.mnuNewFolderLeft = New System.Windows.Forms.MenuItem
        Me.newRefreshLeft = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuMoveRight = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuConnectLeft = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuDeleteFolderOrJobLeft = New System.Windows.Forms.MenuItem
        Me.TreeListImages = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlLeftTop = New System.Windows.Forms.Panel
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.Panel13 = New System.Windows.Forms.Panel
        Me.cboAppDomainsLeft = New System.Windows.Forms.ComboBox
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.btnRefreshLeft = New System.Windows.Forms.Label
        Me.ImageListButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.lblServerLeft = New System.Windows.Forms.Label
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.btnLeftConnect = New System.Windows.Forms.Label
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlRightTree = New System.Windows.Forms.Panel
        Me.RightTree = New LanraTor.CRMultiSelectTreeView(Me.components)
        Me.ContextMenuRight = New System.Windows.Forms.ContextMenu
        Me.mnuNewFolderRight = New System.Windows.Forms.MenuItem
        Me.mnuRefreshRight = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuMoveToLeft = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuConnectRight = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.mnuDeleteFolderOrJobRight = New System.Windows.Forms.MenuItem
        Me.pnlRightTop = New System.Windows.Forms.Panel
        Me.Panel15 = New System.Windows.Forms.Panel
        Me.Panel19 = New System.Windows.Forms.Panel
        Me.cboAppDomainsRight = New System.Windows.Forms.ComboBox
        Me.Panel20 = New System.Windows.Forms.Panel
        Me.btnRefreshRight = New System.Windows.Forms.Label
        Me.Panel21 = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Panel14 = New System.Windows.Forms.Panel
        Me.Panel18 = New System.Windows.Forms.Panel
        Me.lblServerRight = New System.Windows.Forms.Label
        Me.Panel17 = New System.Windows.Forms.Panel
        Me.btnRightConnect = New System.Windows.Forms.Label
        Me.Panel16 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.pnlMiddle = New System.Windows.Forms.Panel
        Me.btnViewDifferences = New System.Windows.Forms.Label
        Me.btnMoveRight = New System.Windows.Forms.Label
        Me.btnMoveLeft = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lsTimer1 = New System.Windows.Forms.Timer(Me.components)
        Me.rsTimer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.pnlLeftTree.SuspendLayout()
        Me.pnlLeftTop.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.pnlRightTree.SuspendLayout()
        Me.pnlRightTop.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel21.SuspendLayout()
        Me.Panel14.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.pnlMiddle.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.btnHelp)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(632, 48)
        Me.Panel3.TabIndex = 12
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
        Me.Label3.Size = New System.Drawing.Size(56, 44)
        Me.Label3.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(64, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(404, 32)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Promote jobs between ValtaTec Integration Studio servers. "
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Progress)
        Me.Panel1.Controls.Add(Me.lblStatus)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 406)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(632, 40)
        Me.Panel1.TabIndex = 13
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.btnClose)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(528, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(104, 40)
        Me.Panel5.TabIndex = 2
        '
        'btnClose
        '
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(16, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        '
        'Progress
        '
        Me.Progress.Location = New System.Drawing.Point(12, 8)
        Me.Progress.Name = "Progress"
        Me.Progress.Size = New System.Drawing.Size(152, 20)
        Me.Progress.TabIndex = 0
        Me.Progress.Value = 10
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(172, 12)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(340, 16)
        Me.lblStatus.TabIndex = 3
        Me.lblStatus.Text = "Status: "
        '
        'pnlLeftTree
        '
        Me.pnlLeftTree.Controls.Add(Me.LeftTree)
        Me.pnlLeftTree.Controls.Add(Me.pnlLeftTop)
        Me.pnlLeftTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftTree.Location = New System.Drawing.Point(0, 48)
        Me.pnlLeftTree.Name = "pnlLeftTree"
        Me.pnlLeftTree.Size = New System.Drawing.Size(304, 358)
        Me.pnlLeftTree.TabIndex = 14
        '
        'LeftTree
        '
        Me.LeftTree.AllowDrop = True
        Me.LeftTree.ContextMenu = Me.ContextMenuLeft
        Me.LeftTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LeftTree.HideSelection = False
        Me.LeftTree.ImageIndex = 0
        Me.LeftTree.ImageList = Me.TreeListImages
        Me.LeftTree.Location = New System.Drawing.Point(0, 64)
        Me.LeftTree.Name = "LeftTree"
        Me.LeftTree.SelectAllChildNodesOnSelection = False
        Me.LeftTree.SelectedImageIndex = 0
        Me.LeftTree.SelectedNodes = CType(resources.GetObject("LeftTree.SelectedNodes"), System.Collections.ArrayList)
        Me.LeftTree.Size = New System.Drawing.Size(304, 294)
        Me.LeftTree.TabIndex = 3
        '
        'ContextMenuLeft
        '
        Me.ContextMenuLeft.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNewFolderLeft, Me.newRefreshLeft, Me.MenuItem3, Me.mnuMoveRight, Me.MenuItem5, Me.mnuConnectLeft, Me.MenuItem1, Me.mnuDeleteFolderOrJobLeft})
        '
        'mnuNewFolderLeft
        '
        Me.mnuNewFolderLeft.Index = 0
        Me.mnuNewFolderLeft.Text = "New Folder"
        '
        'newRefreshLeft
        '
        Me.newRefreshLeft.Index = 1
        Me.newRefreshLeft.Text = "Refresh"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'mnuMoveRight
        '
        Me.mnuMoveRight.Index = 3
        Me.mnuMoveRight.Text = "Move"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 4
        Me.MenuItem5.Text = "-"
        '
        'mnuConnectLeft
        '
        Me.mnuConnectLeft.Index = 5
        Me.mnuConnectLeft.Text = "Connect"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 6
        Me.MenuItem1.Text = "-"
        '
        'mnuDeleteFolderOrJobLeft
        '
        Me.mnuDeleteFolderOrJobLeft.Index = 7
        Me.mnuDeleteFolderOrJobLeft.Text = "Delete"
        '
        'TreeListImages
        '
        Me.TreeListImages.ImageStream = CType(resources.GetObject("TreeListImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeListImages.TransparentColor = System.Drawing.Color.Transparent
        Me.TreeListImages.Images.SetKeyName(0, "")
        Me.TreeListImages.Images.SetKeyName(1, "")
        Me.TreeListImages.Images.SetKeyName(2, "")
        Me.TreeListImages.Images.SetKeyName(3, "")
        '
        'pnlLeftTop
        '
        Me.pnlLeftTop.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLeftTop.Controls.Add(Me.Panel10)
        Me.pnlLeftTop.Controls.Add(Me.Panel6)
        Me.pnlLeftTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLeftTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftTop.Name = "pnlLeftTop"
        Me.pnlLeftTop.Size = New System.Drawing.Size(304, 64)
        Me.pnlLeftTop.TabIndex = 0
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.Panel13)
        Me.Panel10.Controls.Add(Me.Panel12)
        Me.Panel10.Controls.Add(Me.Panel11)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 30)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(304, 30)
        Me.Panel10.TabIndex = 6
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.SystemColors.Control
        Me.Panel13.Controls.Add(Me.cboAppDomainsLeft)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel13.Location = New System.Drawing.Point(60, 0)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(209, 30)
        Me.Panel13.TabIndex = 2
        '
        'cboAppDomainsLeft
        '
        Me.cboAppDomainsLeft.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cboAppDomainsLeft.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAppDomainsLeft.Location = New System.Drawing.Point(0, 9)
        Me.cboAppDomainsLeft.Name = "cboAppDomainsLeft"
        Me.cboAppDomainsLeft.Size = New System.Drawing.Size(209, 21)
        Me.cboAppDomainsLeft.TabIndex = 3
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.btnRefreshLeft)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel12.Location = New System.Drawing.Point(269, 0)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(35, 30)
        Me.Panel12.TabIndex = 1
        '
        'btnRefreshLeft
        '
        Me.btnRefreshLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnRefreshLeft.ImageIndex = 6
        Me.btnRefreshLeft.ImageList = Me.ImageListButtons
        Me.btnRefreshLeft.Location = New System.Drawing.Point(0, 0)
        Me.btnRefreshLeft.Name = "btnRefreshLeft"
        Me.btnRefreshLeft.Size = New System.Drawing.Size(35, 30)
        Me.btnRefreshLeft.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.btnRefreshLeft, "Refresh")
        '
        'ImageListButtons
        '
        Me.ImageListButtons.ImageStream = CType(resources.GetObject("ImageListButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListButtons.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListButtons.Images.SetKeyName(0, "")
        Me.ImageListButtons.Images.SetKeyName(1, "")
        Me.ImageListButtons.Images.SetKeyName(2, "")
        Me.ImageListButtons.Images.SetKeyName(3, "")
        Me.ImageListButtons.Images.SetKeyName(4, "")
        Me.ImageListButtons.Images.SetKeyName(5, "")
        Me.ImageListButtons.Images.SetKeyName(6, "")
        Me.ImageListButtons.Images.SetKeyName(7, "")
        Me.ImageListButtons.Images.SetKeyName(8, "")
        Me.ImageListButtons.Images.SetKeyName(9, "")
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.SystemColors.Control
        Me.Panel11.Controls.Add(Me.Label6)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel11.Location = New System.Drawing.Point(0, 0)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(60, 30)
        Me.Panel11.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label6.Location = New System.Drawing.Point(0, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 16)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = " Domain:"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Panel9)
        Me.Panel6.Controls.Add(Me.Panel8)
        Me.Panel6.Controls.Add(Me.Panel7)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(304, 30)
        Me.Panel6.TabIndex = 5
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.SystemColors.Control
        Me.Panel9.Controls.Add(Me.lblServerLeft)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(60, 0)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(209, 30)
        Me.Panel9.TabIndex = 2
        '
        'lblServerLeft
        '
        Me.lblServerLeft.BackColor = System.Drawing.Color.White
        Me.lblServerLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblServerLeft.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblServerLeft.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblServerLeft.Location = New System.Drawing.Point(0, 10)
        Me.lblServerLeft.Name = "lblServerLeft"
        Me.lblServerLeft.Size = New System.Drawing.Size(209, 20)
        Me.lblServerLeft.TabIndex = 1
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.btnLeftConnect)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel8.Location = New System.Drawing.Point(269, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(35, 30)
        Me.Panel8.TabIndex = 1
        '
        'btnLeftConnect
        '
        Me.btnLeftConnect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnLeftConnect.ImageIndex = 4
        Me.btnLeftConnect.ImageList = Me.ImageListButtons
        Me.btnLeftConnect.Location = New System.Drawing.Point(0, 0)
        Me.btnLeftConnect.Name = "btnLeftConnect"
        Me.btnLeftConnect.Size = New System.Drawing.Size(35, 30)
        Me.btnLeftConnect.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.btnLeftConnect, "Connect to server")
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.SystemColors.Control
        Me.Panel7.Controls.Add(Me.Label2)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(60, 30)
        Me.Panel7.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label2.Location = New System.Drawing.Point(0, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 18)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = " Server:"
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(304, 48)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(6, 358)
        Me.Splitter1.TabIndex = 15
        Me.Splitter1.TabStop = False
        '
        'pnlRightTree
        '
        Me.pnlRightTree.Controls.Add(Me.RightTree)
        Me.pnlRightTree.Controls.Add(Me.pnlRightTop)
        Me.pnlRightTree.Controls.Add(Me.pnlMiddle)
        Me.pnlRightTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRightTree.Location = New System.Drawing.Point(310, 48)
        Me.pnlRightTree.Name = "pnlRightTree"
        Me.pnlRightTree.Size = New System.Drawing.Size(322, 358)
        Me.pnlRightTree.TabIndex = 16
        '
        'RightTree
        '
        Me.RightTree.AllowDrop = True
        Me.RightTree.ContextMenu = Me.ContextMenuRight
        Me.RightTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RightTree.HideSelection = False
        Me.RightTree.ImageIndex = 0
        Me.RightTree.ImageList = Me.TreeListImages
        Me.RightTree.Location = New System.Drawing.Point(40, 64)
        Me.RightTree.Name = "RightTree"
        Me.RightTree.SelectAllChildNodesOnSelection = False
        Me.RightTree.SelectedImageIndex = 0
        Me.RightTree.SelectedNodes = CType(resources.GetObject("RightTree.SelectedNodes"), System.Collections.ArrayList)
        Me.RightTree.Size = New System.Drawing.Size(282, 294)
        Me.RightTree.TabIndex = 3
        '
        'ContextMenuRight
        '
        Me.ContextMenuRight.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNewFolderRight, Me.mnuRefreshRight, Me.MenuItem6, Me.mnuMoveToLeft, Me.MenuItem8, Me.mnuConnectRight, Me.MenuItem10, Me.mnuDeleteFolderOrJobRight})
        '
        'mnuNewFolderRight
        '
        Me.mnuNewFolderRight.Index = 0
        Me.mnuNewFolderRight.Text = "New Folder"
        '
        'mnuRefreshRight
        '
        Me.mnuRefreshRight.Index = 1
        Me.mnuRefreshRight.Text = "Refresh"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 2
        Me.MenuItem6.Text = "-"
        '
        'mnuMoveToLeft
        '
        Me.mnuMoveToLeft.Index = 3
        Me.mnuMoveToLeft.Text = "Move"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 4
        Me.MenuItem8.Text = "-"
        '
        'mnuConnectRight
        '
        Me.mnuConnectRight.Index = 5
        Me.mnuConnectRight.Text = "Connect"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 6
        Me.MenuItem10.Text = "-"
        '
        'mnuDeleteFolderOrJobRight
        '
        Me.mnuDeleteFolderOrJobRight.Index = 7
        Me.mnuDeleteFolderOrJobRight.Text = "Delete"
        '
        'pnlRightTop
        '
        Me.pnlRightTop.BackColor = System.Drawing.SystemColors.Control
        Me.pnlRightTop.Controls.Add(Me.Panel15)
        Me.pnlRightTop.Controls.Add(Me.Panel14)
        Me.pnlRightTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRightTop.Location = New System.Drawing.Point(40, 0)
        Me.pnlRightTop.Name = "pnlRightTop"
        Me.pnlRightTop.Size = New System.Drawing.Size(282, 64)
        Me.pnlRightTop.TabIndex = 1
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.Panel19)
        Me.Panel15.Controls.Add(Me.Panel20)
        Me.Panel15.Controls.Add(Me.Panel21)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel15.Location = New System.Drawing.Point(0, 30)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(282, 30)
        Me.Panel15.TabIndex = 7
        '
        'Panel19
        '
        Me.Panel19.BackColor = System.Drawing.SystemColors.Control
        Me.Panel19.Controls.Add(Me.cboAppDomainsRight)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel19.Location = New System.Drawing.Point(52, 0)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(195, 30)
        Me.Panel19.TabIndex = 5
        '
        'cboAppDomainsRight
        '
        Me.cboAppDomainsRight.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cboAppDomainsRight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAppDomainsRight.Location = New System.Drawing.Point(0, 9)
        Me.cboAppDomainsRight.Name = "cboAppDomainsRight"
        Me.cboAppDomainsRight.Size = New System.Drawing.Size(195, 21)
        Me.cboAppDomainsRight.TabIndex = 4
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.btnRefreshRight)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel20.Location = New System.Drawing.Point(247, 0)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(35, 30)
        Me.Panel20.TabIndex = 4
        '
        'btnRefreshRight
        '
        Me.btnRefreshRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnRefreshRight.ImageIndex = 6
        Me.btnRefreshRight.ImageList = Me.ImageListButtons
        Me.btnRefreshRight.Location = New System.Drawing.Point(0, 0)
        Me.btnRefreshRight.Name = "btnRefreshRight"
        Me.btnRefreshRight.Size = New System.Drawing.Size(35, 30)
        Me.btnRefreshRight.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnRefreshRight, "Refresh")
        '
        'Panel21
        '
        Me.Panel21.BackColor = System.Drawing.SystemColors.Control
        Me.Panel21.Controls.Add(Me.Label7)
        Me.Panel21.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel21.Location = New System.Drawing.Point(0, 0)
        Me.Panel21.Name = "Panel21"
        Me.Panel21.Size = New System.Drawing.Size(52, 30)
        Me.Panel21.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label7.Location = New System.Drawing.Point(0, 14)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 16)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = " Domain:"
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.Panel18)
        Me.Panel14.Controls.Add(Me.Panel17)
        Me.Panel14.Controls.Add(Me.Panel16)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(0, 0)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(282, 30)
        Me.Panel14.TabIndex = 6
        '
        'Panel18
        '
        Me.Panel18.BackColor = System.Drawing.SystemColors.Control
        Me.Panel18.Controls.Add(Me.lblServerRight)
        Me.Panel18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel18.Location = New System.Drawing.Point(52, 0)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(195, 30)
        Me.Panel18.TabIndex = 2
        '
        'lblServerRight
        '
        Me.lblServerRight.BackColor = System.Drawing.Color.White
        Me.lblServerRight.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblServerRight.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblServerRight.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblServerRight.Location = New System.Drawing.Point(0, 10)
        Me.lblServerRight.Name = "lblServerRight"
        Me.lblServerRight.Size = New System.Drawing.Size(195, 20)
        Me.lblServerRight.TabIndex = 2
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.btnRightConnect)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel17.Location = New System.Drawing.Point(247, 0)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(35, 30)
        Me.Panel17.TabIndex = 1
        '
        'btnRightConnect
        '
        Me.btnRightConnect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnRightConnect.ImageIndex = 4
        Me.btnRightConnect.ImageList = Me.ImageListButtons
        Me.btnRightConnect.Location = New System.Drawing.Point(0, 0)
        Me.btnRightConnect.Name = "btnRightConnect"
        Me.btnRightConnect.Size = New System.Drawing.Size(35, 30)
        Me.btnRightConnect.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.btnRightConnect, "Connect to server")
        '
        'Panel16
        '
        Me.Panel16.BackColor = System.Drawing.SystemColors.Control
        Me.Panel16.Controls.Add(Me.Label4)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel16.Location = New System.Drawing.Point(0, 0)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(52, 30)
        Me.Panel16.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(0, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 18)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = " Server:"
        '
        'pnlMiddle
        '
        Me.pnlMiddle.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMiddle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMiddle.Controls.Add(Me.btnViewDifferences)
        Me.pnlMiddle.Controls.Add(Me.btnMoveRight)
        Me.pnlMiddle.Controls.Add(Me.btnMoveLeft)
        Me.pnlMiddle.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlMiddle.Location = New System.Drawing.Point(0, 0)
        Me.pnlMiddle.Name = "pnlMiddle"
        Me.pnlMiddle.Size = New System.Drawing.Size(40, 358)
        Me.pnlMiddle.TabIndex = 0
        '
        'btnViewDifferences
        '
        Me.btnViewDifferences.ImageIndex = 8
        Me.btnViewDifferences.ImageList = Me.ImageListButtons
        Me.btnViewDifferences.Location = New System.Drawing.Point(3, 228)
        Me.btnViewDifferences.Name = "btnViewDifferences"
        Me.btnViewDifferences.Size = New System.Drawing.Size(30, 30)
        Me.btnViewDifferences.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.btnViewDifferences, "View Job Differences (last save, last compile, etc...)")
        '
        'btnMoveRight
        '
        Me.btnMoveRight.ImageIndex = 2
        Me.btnMoveRight.ImageList = Me.ImageListButtons
        Me.btnMoveRight.Location = New System.Drawing.Point(4, 104)
        Me.btnMoveRight.Name = "btnMoveRight"
        Me.btnMoveRight.Size = New System.Drawing.Size(30, 30)
        Me.btnMoveRight.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.btnMoveRight, "Upload Job")
        '
        'btnMoveLeft
        '
        Me.btnMoveLeft.ImageIndex = 0
        Me.btnMoveLeft.ImageList = Me.ImageListButtons
        Me.btnMoveLeft.Location = New System.Drawing.Point(4, 152)
        Me.btnMoveLeft.Name = "btnMoveLeft"
        Me.btnMoveLeft.Size = New System.Drawing.Size(30, 30)
        Me.btnMoveLeft.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btnMoveLeft, "Download Job")
        '
        'lsTimer1
        '
        Me.lsTimer1.Interval = 1000
        '
        'rsTimer1
        '
        Me.rsTimer1.Interval = 1000
        '
        'JobPromo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(632, 446)
        Me.Controls.Add(Me.pnlRightTree)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlLeftTree)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "JobPromo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Promotion Manager"
        Me.Panel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.pnlLeftTree.ResumeLayout(False)
        Me.pnlLeftTop.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.pnlRightTree.ResumeLayout(False)
        Me.pnlRightTop.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel19.ResumeLayout(False)
        Me.Panel20.ResumeLayout(False)
        Me.Panel21.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        Me.Panel18.ResumeLayout(False)
        Me.Panel17.ResumeLayout(False)
        Me.Panel16.ResumeLayout(False)
        Me.pnlMiddle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
