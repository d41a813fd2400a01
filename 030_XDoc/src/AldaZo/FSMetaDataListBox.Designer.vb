Namespace AldaZo
Partial Class FSMetaDataListBox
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
	Friend WithEvents TreeMenu As System.Windows.Forms.ContextMenu
	Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
	Friend WithEvents TreeImages As System.Windows.Forms.ImageList
    Friend WithEvents TreeViewMgr As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ListViewMgr As System.Windows.Forms.ListView
    Friend WithEvents ViewLargeImageList As System.Windows.Forms.ImageList
    Friend WithEvents ViewSmallImageList As System.Windows.Forms.ImageList
    Friend WithEvents ToolbarImages As System.Windows.Forms.ImageList
    Friend WithEvents mnuListViewType As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImportMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolbarTooltips As System.Windows.Forms.ToolTip
    Friend WithEvents mnuImportXML As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImportODBC As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImportOLEDB As System.Windows.Forms.MenuItem
    Friend WithEvents mnuImportText As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FSMetaDataListBox))
        Me.TreeMenu = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.TreeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuImportMenu = New System.Windows.Forms.ContextMenu
        Me.mnuImportXML = New System.Windows.Forms.MenuItem
        Me.mnuImportODBC = New System.Windows.Forms.MenuItem
        Me.mnuImportOLEDB = New System.Windows.Forms.MenuItem
        Me.mnuImportText = New System.Windows.Forms.MenuItem
        Me.mnuListViewType = New System.Windows.Forms.ContextMenu
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.ToolbarImages = New System.Windows.Forms.ImageList(Me.components)
        Me.TreeViewMgr = New System.Windows.Forms.TreeView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.ListViewMgr = New System.Windows.Forms.ListView
        Me.ViewLargeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ViewSmallImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolbarTooltips = New System.Windows.Forms.ToolTip(Me.components)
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
        'mnuImportMenu
        '
        Me.mnuImportMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuImportXML, Me.mnuImportODBC, Me.mnuImportOLEDB, Me.mnuImportText})
        '
        'mnuImportXML
        '
        Me.mnuImportXML.Index = 0
        Me.mnuImportXML.Text = "XML"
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
        'TreeViewMgr
        '
        Me.TreeViewMgr.ContextMenu = Me.TreeMenu
        Me.TreeViewMgr.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeViewMgr.ImageList = Me.TreeImages
        Me.TreeViewMgr.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewMgr.Name = "TreeViewMgr"
        Me.TreeViewMgr.Size = New System.Drawing.Size(176, 397)
        Me.TreeViewMgr.TabIndex = 3
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(176, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(8, 397)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'ListViewMgr
        '
        Me.ListViewMgr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewMgr.LargeImageList = Me.ViewLargeImageList
        Me.ListViewMgr.Location = New System.Drawing.Point(184, 0)
        Me.ListViewMgr.MultiSelect = False
        Me.ListViewMgr.Name = "ListViewMgr"
        Me.ListViewMgr.Size = New System.Drawing.Size(430, 397)
        Me.ListViewMgr.SmallImageList = Me.ViewSmallImageList
        Me.ListViewMgr.StateImageList = Me.ViewSmallImageList
        Me.ListViewMgr.TabIndex = 5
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
        'FSMetaDataListBox
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(614, 397)
        Me.Controls.Add(Me.ListViewMgr)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeViewMgr)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FSMetaDataListBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Metadata"
        Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
