Namespace AldaZo
Partial Class FSMetaData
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

    Friend WithEvents TreeMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents TreeImages As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TreeViewMgr As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ListViewMgr As System.Windows.Forms.ListView
    Friend WithEvents ViewLargeImageList As System.Windows.Forms.ImageList
    Friend WithEvents ViewSmallImageList As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ListViewType As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolbarImages As System.Windows.Forms.ImageList
    Friend WithEvents mnuListViewType As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuImportMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolbarTooltips As System.Windows.Forms.ToolTip
    Friend WithEvents mnuImportODBC As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImportOLEDB As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImportText As System.Windows.Forms.MenuItem
    Friend WithEvents tbAddFolder As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbDeleteFolder As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbMetaDataObjectAdd As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbMetaDataObjectDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbMetaDataObjectDuplicate As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuImportMSSQL As System.Windows.Forms.MenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents btnHelp As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents lblListCount As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ImportFromDB As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImportFromText As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FSMetaData))
        Me.TreeMenu = New System.Windows.Forms.ContextMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.TreeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.tbMetaDataObjectAdd = New System.Windows.Forms.ToolBarButton()
        Me.tbMetaDataObjectDelete = New System.Windows.Forms.ToolBarButton()
        Me.tbMetaDataObjectDuplicate = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.ImportFromDB = New System.Windows.Forms.ToolBarButton()
        Me.ImportFromText = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton()
        Me.tbAddFolder = New System.Windows.Forms.ToolBarButton()
        Me.tbDeleteFolder = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton10 = New System.Windows.Forms.ToolBarButton()
        Me.ListViewType = New System.Windows.Forms.ToolBarButton()
        Me.mnuListViewType = New System.Windows.Forms.ContextMenu()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.ToolbarImages = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuImportMenu = New System.Windows.Forms.ContextMenu()
        Me.mnuImportMSSQL = New System.Windows.Forms.MenuItem()
        Me.mnuImportODBC = New System.Windows.Forms.MenuItem()
        Me.mnuImportOLEDB = New System.Windows.Forms.MenuItem()
        Me.mnuImportText = New System.Windows.Forms.MenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnHelp = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TreeViewMgr = New System.Windows.Forms.TreeView()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.ListViewMgr = New System.Windows.Forms.ListView()
        Me.ViewLargeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ViewSmallImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolbarTooltips = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.lblListCount = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeMenu
        '
        Me.TreeMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2, Me.MenuItem3})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "New"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "Open"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "Duplicate"
        '
        'TreeImages
        '
        Me.TreeImages.ImageSize = New System.Drawing.Size(20, 17)
        Me.TreeImages.ImageStream = CType(resources.GetObject("TreeImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton1, Me.ToolBarButton3, Me.tbMetaDataObjectAdd, Me.tbMetaDataObjectDelete, Me.tbMetaDataObjectDuplicate, Me.ToolBarButton2, Me.ImportFromDB, Me.ImportFromText, Me.ToolBarButton6, Me.tbAddFolder, Me.tbDeleteFolder, Me.ToolBarButton10, Me.ListViewType})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ToolbarImages
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(672, 46)
        Me.ToolBar1.TabIndex = 5
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbMetaDataObjectAdd
        '
        Me.tbMetaDataObjectAdd.ImageIndex = 4
        Me.tbMetaDataObjectAdd.Text = "New "
        Me.tbMetaDataObjectAdd.ToolTipText = "Create New MetaData Object"
        '
        'tbMetaDataObjectDelete
        '
        Me.tbMetaDataObjectDelete.ImageIndex = 5
        Me.tbMetaDataObjectDelete.Text = "Delete"
        Me.tbMetaDataObjectDelete.ToolTipText = "Delete MetaData Object"
        '
        'tbMetaDataObjectDuplicate
        '
        Me.tbMetaDataObjectDuplicate.ImageIndex = 6
        Me.tbMetaDataObjectDuplicate.Text = "Duplicate"
        Me.tbMetaDataObjectDuplicate.ToolTipText = "Duplicate MetaData Object"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ImportFromDB
        '
        Me.ImportFromDB.ImageIndex = 1
        Me.ImportFromDB.Text = "Import From Database"
        '
        'ImportFromText
        '
        Me.ImportFromText.ImageIndex = 7
        Me.ImportFromText.Text = "Import From Text"
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbAddFolder
        '
        Me.tbAddFolder.ImageIndex = 2
        Me.tbAddFolder.Text = "Add Folder"
        Me.tbAddFolder.ToolTipText = "Add Folder"
        '
        'tbDeleteFolder
        '
        Me.tbDeleteFolder.ImageIndex = 3
        Me.tbDeleteFolder.Text = "Delete Folder"
        Me.tbDeleteFolder.ToolTipText = "Delete Folder"
        '
        'ToolBarButton10
        '
        Me.ToolBarButton10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ListViewType
        '
        Me.ListViewType.DropDownMenu = Me.mnuListViewType
        Me.ListViewType.ImageIndex = 0
        Me.ListViewType.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.ListViewType.Text = "List Type"
        Me.ListViewType.ToolTipText = "Change the metadata list view type"
        '
        'mnuListViewType
        '
        Me.mnuListViewType.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem4, Me.MenuItem5, Me.MenuItem6})
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 0
        Me.MenuItem4.Text = "Large Icons"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "Small Icons"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 2
        Me.MenuItem6.Text = "List"
        '
        'ToolbarImages
        '
        Me.ToolbarImages.ImageSize = New System.Drawing.Size(20, 20)
        Me.ToolbarImages.ImageStream = CType(resources.GetObject("ToolbarImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolbarImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'mnuImportMenu
        '
        Me.mnuImportMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuImportMSSQL, Me.mnuImportODBC, Me.mnuImportOLEDB, Me.mnuImportText})
        '
        'mnuImportMSSQL
        '
        Me.mnuImportMSSQL.Index = 0
        Me.mnuImportMSSQL.Text = "MS SQL"
        '
        'mnuImportODBC
        '
        Me.mnuImportODBC.Index = 1
        Me.mnuImportODBC.Text = "ODBC"
        '
        'mnuImportOLEDB
        '
        Me.mnuImportOLEDB.Index = 2
        Me.mnuImportOLEDB.Text = "OLEDB"
        '
        'mnuImportText
        '
        Me.mnuImportText.Index = 3
        Me.mnuImportText.Text = "Text"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.btnHelp)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 46)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(672, 48)
        Me.Panel1.TabIndex = 2
        '
        'btnHelp
        '
        Me.btnHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(633, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(35, 44)
        Me.btnHelp.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.Image = CType(resources.GetObject("Label8.Image"), System.Drawing.Image)
        Me.Label8.Location = New System.Drawing.Point(64, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(320, 48)
        Me.Label8.TabIndex = 1
        '
        'TreeViewMgr
        '
        Me.TreeViewMgr.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeViewMgr.ImageList = Me.TreeImages
        Me.TreeViewMgr.Location = New System.Drawing.Point(0, 94)
        Me.TreeViewMgr.Name = "TreeViewMgr"
        Me.TreeViewMgr.Size = New System.Drawing.Size(176, 319)
        Me.TreeViewMgr.TabIndex = 1
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(176, 94)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(8, 319)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'ListViewMgr
        '
        Me.ListViewMgr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewMgr.LargeImageList = Me.ViewLargeImageList
        Me.ListViewMgr.Location = New System.Drawing.Point(184, 94)
        Me.ListViewMgr.MultiSelect = False
        Me.ListViewMgr.Name = "ListViewMgr"
        Me.ListViewMgr.Size = New System.Drawing.Size(488, 319)
        Me.ListViewMgr.SmallImageList = Me.ViewSmallImageList
        Me.ListViewMgr.StateImageList = Me.ViewSmallImageList
        Me.ListViewMgr.TabIndex = 2
        Me.ListViewMgr.View = System.Windows.Forms.View.List
        '
        'ViewLargeImageList
        '
        Me.ViewLargeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ViewLargeImageList.ImageSize = New System.Drawing.Size(45, 45)
        Me.ViewLargeImageList.ImageStream = CType(resources.GetObject("ViewLargeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ViewLargeImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ViewSmallImageList
        '
        Me.ViewSmallImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ViewSmallImageList.ImageSize = New System.Drawing.Size(20, 20)
        Me.ViewSmallImageList.ImageStream = CType(resources.GetObject("ViewSmallImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ViewSmallImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.lblListCount)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 413)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(672, 40)
        Me.Panel2.TabIndex = 6
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnClose)
        Me.Panel3.Controls.Add(Me.btnSelect)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Location = New System.Drawing.Point(464, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(208, 40)
        Me.Panel3.TabIndex = 6
        '
        'btnClose
        '
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(112, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 24)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        '
        'btnSelect
        '
        Me.btnSelect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelect.Location = New System.Drawing.Point(16, 8)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(80, 24)
        Me.btnSelect.TabIndex = 3
        Me.btnSelect.Text = "Select"
        '
        'lblListCount
        '
        Me.lblListCount.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblListCount.Location = New System.Drawing.Point(0, 0)
        Me.lblListCount.Name = "lblListCount"
        Me.lblListCount.Size = New System.Drawing.Size(248, 40)
        Me.lblListCount.TabIndex = 5
        Me.lblListCount.Text = "Label2"
        Me.lblListCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 44)
        Me.Label3.TabIndex = 5
        '
        'FSMetaData
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(672, 453)
        Me.Controls.Add(Me.ListViewMgr)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeViewMgr)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolBar1)
        Me.HelpProvider1.SetHelpKeyword(Me, "Metadata_Manager.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FSMetaData"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Metadata Manager"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
