Namespace AldaZo
Partial Class FileStructureForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
    Dim Group1 As Infragistics.Win.UltraWinListBar.Group = New Infragistics.Win.UltraWinListBar.Group(True)
    Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
    Dim Item1 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item2 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item3 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item4 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Group2 As Infragistics.Win.UltraWinListBar.Group = New Infragistics.Win.UltraWinListBar.Group()
    Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
    Dim Item5 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item6 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item7 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Group3 As Infragistics.Win.UltraWinListBar.Group = New Infragistics.Win.UltraWinListBar.Group()
    Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
    Dim Item8 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item9 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item10 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item11 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Group4 As Infragistics.Win.UltraWinListBar.Group = New Infragistics.Win.UltraWinListBar.Group()
    Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
    Dim Item12 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item13 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item14 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item15 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Item16 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
    Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileStructureForm))
    Me.btnOK = New System.Windows.Forms.Button()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.ListBar = New Infragistics.Win.UltraWinListBar.UltraListBar()
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.Panel6 = New System.Windows.Forms.Panel()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.lblHelp = New System.Windows.Forms.Label()
    Me.Panel5 = New System.Windows.Forms.Panel()
    Me.lblObjectName = New System.Windows.Forms.Label()
    Me.lblNonEditableNote = New System.Windows.Forms.Label()
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
    Me.ToolsPanel = New System.Windows.Forms.Panel()
    Me.Panel3 = New System.Windows.Forms.Panel()
    Me.Panel4 = New System.Windows.Forms.Panel()
    Me.TabControl1 = New System.Windows.Forms.TabControl()
    Me.tpColumnLayout = New System.Windows.Forms.TabPage()
    Me.MainPanel = New System.Windows.Forms.Panel()
    Me.Splitter1 = New System.Windows.Forms.Splitter()
    Me.tpExtendedProperties = New System.Windows.Forms.TabPage()
    Me.Properties = New DevExpress.XtraVerticalGrid.PropertyGridControl()
    Me.UltraGridExcelExporter1 = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter(Me.components)
    Me.PropertyDescriptionControl1 = New DevExpress.XtraVerticalGrid.PropertyDescriptionControl()
    Me.SplitterControl1 = New DevExpress.XtraEditors.SplitterControl()
    Me.Panel2.SuspendLayout()
    Me.Panel6.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.Panel5.SuspendLayout()
    Me.Panel3.SuspendLayout()
    Me.Panel4.SuspendLayout()
    Me.TabControl1.SuspendLayout()
    Me.tpColumnLayout.SuspendLayout()
    Me.tpExtendedProperties.SuspendLayout()
    CType(Me.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'btnOK
    '
    Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnOK.Location = New System.Drawing.Point(18, 7)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(84, 24)
    Me.btnOK.TabIndex = 8
    Me.btnOK.Text = "OK"
    '
    'btnCancel
    '
    Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnCancel.Location = New System.Drawing.Point(108, 7)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(84, 24)
    Me.btnCancel.TabIndex = 9
    Me.btnCancel.Text = "Cancel"
    '
    'ListBar
    '
    Appearance1.BackColor = System.Drawing.Color.White
    Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
    Appearance1.BackGradientStyle = CType(4, Infragistics.Win.GradientStyle)
    Me.ListBar.Appearance = Appearance1
    Me.ListBar.Dock = System.Windows.Forms.DockStyle.Left
    Appearance2.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
    Appearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer))
    Appearance2.BackGradientStyle = CType(24, Infragistics.Win.GradientStyle)
    Group1.HeaderAppearance = Appearance2
    Item1.Key = "DBWizard"
    Item1.LargeImageIndex = 0
    Item1.SmallImageIndex = 0
    Item1.Tag = "DBWizard"
    Item1.Text = "Database Import Wizard"
    Item2.Key = "TextWizard"
    Item2.LargeImageIndex = 1
    Item2.SmallImageIndex = 1
    Item2.Tag = "TextWizard"
    Item2.Text = "Text File Wizard"
    Item3.Key = "LoadFromObject"
    Item3.LargeImageIndex = 3
    Item3.SmallImageIndex = 3
    Item3.Tag = "LoadFromObject"
    Item3.Text = "Load from existing object on the screen"
    Item4.Key = "ReSyncFromDatabase"
    Item4.LargeImageIndex = 12
    Item4.SmallImageIndex = 12
    Item4.Tag = "ReSyncFromDatabase"
    Item4.Text = "Re-sync from Database"
    Group1.Items.Add(Item1)
    Group1.Items.Add(Item2)
    Group1.Items.Add(Item3)
    Group1.Items.Add(Item4)
    Group1.Key = "ImportWizards"
    Group1.Text = "Import Wizards"
    Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
    Appearance3.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer))
    Appearance3.BackGradientStyle = CType(24, Infragistics.Win.GradientStyle)
    Group2.HeaderAppearance = Appearance3
    Item5.Key = "LoadFromRepository"
    Item5.LargeImageIndex = 2
    Item5.SmallImageIndex = 2
    Item5.Tag = "LoadFromRepository"
    Item5.Text = "Load From Repository"
    Item6.Key = "Save"
    Item6.LargeImageIndex = 4
    Item6.SmallImageIndex = 4
    Item6.Tag = "Save"
    Item6.Text = "Save to Repository"
    Item7.Key = "LoadFromObject"
    Item7.LargeImageIndex = 3
    Item7.SmallImageIndex = 3
    Item7.Tag = "LoadFromObject"
    Item7.Text = "Load from existing object on the screen"
    Group2.Items.Add(Item5)
    Group2.Items.Add(Item6)
    Group2.Items.Add(Item7)
    Group2.Key = "Repository"
    Group2.Text = "Repository"
    Appearance4.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
    Appearance4.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer))
    Appearance4.BackGradientStyle = CType(24, Infragistics.Win.GradientStyle)
    Group3.HeaderAppearance = Appearance4
    Item8.Key = "ReOrder"
    Item8.LargeImageIndex = 5
    Item8.SmallImageIndex = 5
    Item8.Tag = "ReOrder"
    Item8.Text = "Re-order Columns"
    Item9.Key = "Print"
    Item9.LargeImageIndex = 7
    Item9.SmallImageIndex = 7
    Item9.Tag = "Print"
    Item9.Text = "Print"
    Item10.Key = "ExportToExcel"
    Item10.LargeImageIndex = 13
    Item10.SmallImageIndex = 13
    Item10.Tag = "ExportToExcel"
    Item10.Text = "Export to Excel"
    Item11.Key = "ClearAllTrashCan"
    Item11.LargeImageIndex = 6
    Item11.SmallImageIndex = 6
    Item11.Tag = "ClearAllTrashCan"
    Item11.Text = "Clear All"
    Group3.Items.Add(Item8)
    Group3.Items.Add(Item9)
    Group3.Items.Add(Item10)
    Group3.Items.Add(Item11)
    Group3.Key = "GridFunctions"
    Group3.Text = "Grid Functions"
    Appearance5.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
    Appearance5.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer))
    Appearance5.BackGradientStyle = CType(24, Infragistics.Win.GradientStyle)
    Group4.HeaderAppearance = Appearance5
    Item12.Key = "ColumnWrapper"
    Item12.LargeImageIndex = 8
    Item12.SmallImageIndex = 8
    Item12.Tag = "ColumnWrapper"
    Item12.Text = "Column Wrapper"
    Item13.Key = "ToUpper"
    Item13.LargeImageIndex = 9
    Item13.SmallImageIndex = 9
    Item13.Tag = "ToUpper"
    Item13.Text = "Uppercase All"
    Item14.Key = "ToLower"
    Item14.LargeImageIndex = 10
    Item14.SmallImageIndex = 10
    Item14.Tag = "ToLower"
    Item14.Text = "Lowercase All"
    Item15.Key = "RefactorAll"
    Item15.LargeImageIndex = 11
    Item15.SmallImageIndex = 11
    Item15.Tag = "RefactorAll"
    Item15.Text = "Refactor all Strings"
    Item16.Key = "ReSyncFromDatabase"
    Item16.LargeImageIndex = 12
    Item16.SmallImageIndex = 12
    Item16.Tag = "ReSyncFromDatabase"
    Item16.Text = "Re-sync from Database"
    Group4.Items.Add(Item12)
    Group4.Items.Add(Item13)
    Group4.Items.Add(Item14)
    Group4.Items.Add(Item15)
    Group4.Items.Add(Item16)
    Group4.Key = "Utility"
    Group4.Text = "Utility"
    Me.ListBar.Groups.Add(Group1)
    Me.ListBar.Groups.Add(Group2)
    Me.ListBar.Groups.Add(Group3)
    Me.ListBar.Groups.Add(Group4)
    Appearance6.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
    Appearance6.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(214, Byte), Integer))
    Appearance6.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
    Me.ListBar.HeaderAppearance = Appearance6
    Me.ListBar.LargeImageList = Me.ImageList1
    Me.ListBar.Location = New System.Drawing.Point(3, 3)
    Me.ListBar.Name = "ListBar"
    Me.ListBar.ShowContextMenus = False
    Me.ListBar.Size = New System.Drawing.Size(84, 389)
    Me.ToolTip1.SetToolTip(Me.ListBar, "Click the icon to execute...")
    Me.ListBar.UseOsThemes = Infragistics.Win.DefaultableBoolean.[True]
    '
    'ImageList1
    '
    Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
    Me.ImageList1.Images.SetKeyName(0, "DatabaseWizard.gif")
    Me.ImageList1.Images.SetKeyName(1, "TextWizard.gif")
    Me.ImageList1.Images.SetKeyName(2, "LoadFromRepository.gif")
    Me.ImageList1.Images.SetKeyName(3, "LoadFromObject.gif")
    Me.ImageList1.Images.SetKeyName(4, "Save.gif")
    Me.ImageList1.Images.SetKeyName(5, "ReOrder.gif")
    Me.ImageList1.Images.SetKeyName(6, "ClearAllTrashCan.gif")
    Me.ImageList1.Images.SetKeyName(7, "Print.gif")
    Me.ImageList1.Images.SetKeyName(8, "ColumnWrapper.gif")
    Me.ImageList1.Images.SetKeyName(9, "ToUpper.gif")
    Me.ImageList1.Images.SetKeyName(10, "ToLower.gif")
    Me.ImageList1.Images.SetKeyName(11, "RefactorAll.gif")
    Me.ImageList1.Images.SetKeyName(12, "ReSyncFromDatabase.gif")
    Me.ImageList1.Images.SetKeyName(13, "ExcelIcon.gif")
    '
    'Panel2
    '
    Me.Panel2.BackColor = System.Drawing.Color.White
    Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.Panel2.Controls.Add(Me.Panel6)
    Me.Panel2.Controls.Add(Me.Panel5)
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel2.Location = New System.Drawing.Point(0, 0)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(786, 73)
    Me.Panel2.TabIndex = 11
    '
    'Panel6
    '
    Me.Panel6.BackgroundImage = CType(resources.GetObject("Panel6.BackgroundImage"), System.Drawing.Image)
    Me.Panel6.Controls.Add(Me.Panel1)
    Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel6.Location = New System.Drawing.Point(560, 0)
    Me.Panel6.Name = "Panel6"
    Me.Panel6.Size = New System.Drawing.Size(222, 69)
    Me.Panel6.TabIndex = 1
    '
    'Panel1
    '
    Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
    Me.Panel1.Controls.Add(Me.lblHelp)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
    Me.Panel1.Location = New System.Drawing.Point(180, 0)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(42, 69)
    Me.Panel1.TabIndex = 0
    '
    'lblHelp
    '
    Me.lblHelp.BackColor = System.Drawing.Color.Transparent
    Me.lblHelp.Font = New System.Drawing.Font("Arial Rounded MT Bold", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblHelp.ForeColor = System.Drawing.Color.White
    Me.lblHelp.Location = New System.Drawing.Point(7, 5)
    Me.lblHelp.Name = "lblHelp"
    Me.lblHelp.Size = New System.Drawing.Size(33, 36)
    Me.lblHelp.TabIndex = 0
    Me.lblHelp.Text = "?"
    '
    'Panel5
    '
    Me.Panel5.BackgroundImage = CType(resources.GetObject("Panel5.BackgroundImage"), System.Drawing.Image)
    Me.Panel5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
    Me.Panel5.Controls.Add(Me.lblObjectName)
    Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
    Me.Panel5.Location = New System.Drawing.Point(0, 0)
    Me.Panel5.Name = "Panel5"
    Me.Panel5.Size = New System.Drawing.Size(560, 69)
    Me.Panel5.TabIndex = 0
    '
    'lblObjectName
    '
    Me.lblObjectName.AutoSize = True
    Me.lblObjectName.BackColor = System.Drawing.Color.Transparent
    Me.lblObjectName.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblObjectName.ForeColor = System.Drawing.Color.White
    Me.lblObjectName.Location = New System.Drawing.Point(212, 11)
    Me.lblObjectName.Name = "lblObjectName"
    Me.lblObjectName.Size = New System.Drawing.Size(71, 19)
    Me.lblObjectName.TabIndex = 1
    Me.lblObjectName.Text = ": ODBC1"
    '
    'lblNonEditableNote
    '
    Me.lblNonEditableNote.AutoSize = True
    Me.lblNonEditableNote.BackColor = System.Drawing.Color.Transparent
    Me.lblNonEditableNote.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblNonEditableNote.ForeColor = System.Drawing.Color.Red
    Me.lblNonEditableNote.Location = New System.Drawing.Point(12, 13)
    Me.lblNonEditableNote.Name = "lblNonEditableNote"
    Me.lblNonEditableNote.Size = New System.Drawing.Size(440, 13)
    Me.lblNonEditableNote.TabIndex = 4
    Me.lblNonEditableNote.Text = "**NOTE:  The Column Layout is not editable for EDI Objects.   Use the EDIWizard i" & _
        "nstead."
    Me.lblNonEditableNote.Visible = False
    '
    'HelpProvider1
    '
    Me.HelpProvider1.HelpNamespace = "VISHelp.chm"
    '
    'ToolsPanel
    '
    Me.ToolsPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me.ToolsPanel.Location = New System.Drawing.Point(0, 73)
    Me.ToolsPanel.Name = "ToolsPanel"
    Me.ToolsPanel.Size = New System.Drawing.Size(786, 3)
    Me.ToolsPanel.TabIndex = 12
    '
    'Panel3
    '
    Me.Panel3.Controls.Add(Me.Panel4)
    Me.Panel3.Controls.Add(Me.lblNonEditableNote)
    Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel3.Location = New System.Drawing.Point(0, 504)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(786, 37)
    Me.Panel3.TabIndex = 17
    '
    'Panel4
    '
    Me.Panel4.Controls.Add(Me.btnCancel)
    Me.Panel4.Controls.Add(Me.btnOK)
    Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
    Me.Panel4.Location = New System.Drawing.Point(582, 0)
    Me.Panel4.Name = "Panel4"
    Me.Panel4.Size = New System.Drawing.Size(204, 37)
    Me.Panel4.TabIndex = 17
    '
    'TabControl1
    '
    Me.TabControl1.Controls.Add(Me.tpColumnLayout)
    Me.TabControl1.Controls.Add(Me.tpExtendedProperties)
    Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TabControl1.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
    Me.TabControl1.ItemSize = New System.Drawing.Size(125, 25)
    Me.TabControl1.Location = New System.Drawing.Point(0, 76)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.Padding = New System.Drawing.Point(10, 6)
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(786, 428)
    Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
    Me.TabControl1.TabIndex = 18
    '
    'tpColumnLayout
    '
    Me.tpColumnLayout.Controls.Add(Me.MainPanel)
    Me.tpColumnLayout.Controls.Add(Me.Splitter1)
    Me.tpColumnLayout.Controls.Add(Me.ListBar)
    Me.tpColumnLayout.Location = New System.Drawing.Point(4, 29)
    Me.tpColumnLayout.Name = "tpColumnLayout"
    Me.tpColumnLayout.Padding = New System.Windows.Forms.Padding(3)
    Me.tpColumnLayout.Size = New System.Drawing.Size(778, 395)
    Me.tpColumnLayout.TabIndex = 0
    Me.tpColumnLayout.Text = "Column Layout"
    Me.tpColumnLayout.UseVisualStyleBackColor = True
    '
    'MainPanel
    '
    Me.MainPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
    Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
    Me.MainPanel.Location = New System.Drawing.Point(92, 3)
    Me.MainPanel.Name = "MainPanel"
    Me.MainPanel.Size = New System.Drawing.Size(683, 389)
    Me.MainPanel.TabIndex = 22
    '
    'Splitter1
    '
    Me.Splitter1.Location = New System.Drawing.Point(87, 3)
    Me.Splitter1.Name = "Splitter1"
    Me.Splitter1.Size = New System.Drawing.Size(5, 389)
    Me.Splitter1.TabIndex = 23
    Me.Splitter1.TabStop = False
    '
    'tpExtendedProperties
    '
    Me.tpExtendedProperties.Controls.Add(Me.Properties)
    Me.tpExtendedProperties.Controls.Add(Me.SplitterControl1)
    Me.tpExtendedProperties.Controls.Add(Me.PropertyDescriptionControl1)
    Me.tpExtendedProperties.Location = New System.Drawing.Point(4, 29)
    Me.tpExtendedProperties.Name = "tpExtendedProperties"
    Me.tpExtendedProperties.Padding = New System.Windows.Forms.Padding(3)
    Me.tpExtendedProperties.Size = New System.Drawing.Size(778, 395)
    Me.tpExtendedProperties.TabIndex = 1
    Me.tpExtendedProperties.Text = "Extended Properties"
    Me.tpExtendedProperties.UseVisualStyleBackColor = True
    '
    'Properties
    '
    Me.Properties.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Properties.Location = New System.Drawing.Point(3, 3)
    Me.Properties.Name = "Properties"
    Me.Properties.Size = New System.Drawing.Size(772, 318)
    Me.Properties.TabIndex = 0
    '
    'PropertyDescriptionControl1
    '
    Me.PropertyDescriptionControl1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.PropertyDescriptionControl1.Location = New System.Drawing.Point(3, 327)
    Me.PropertyDescriptionControl1.Name = "PropertyDescriptionControl1"
    Me.PropertyDescriptionControl1.PropertyGrid = Me.Properties
    Me.PropertyDescriptionControl1.Size = New System.Drawing.Size(772, 65)
    Me.PropertyDescriptionControl1.TabIndex = 1
    Me.PropertyDescriptionControl1.TabStop = False
    '
    'SplitterControl1
    '
    Me.SplitterControl1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.SplitterControl1.Location = New System.Drawing.Point(3, 321)
    Me.SplitterControl1.Name = "SplitterControl1"
    Me.SplitterControl1.Size = New System.Drawing.Size(772, 6)
    Me.SplitterControl1.TabIndex = 2
    Me.SplitterControl1.TabStop = False
    '
    'FileStructureForm
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(786, 541)
    Me.Controls.Add(Me.TabControl1)
    Me.Controls.Add(Me.Panel3)
    Me.Controls.Add(Me.ToolsPanel)
    Me.Controls.Add(Me.Panel2)
    Me.HelpProvider1.SetHelpKeyword(Me, "Column_Layout_Options.htm")
    Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FileStructureForm"
    Me.HelpProvider1.SetShowHelp(Me, True)
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Column Layout"
    Me.Panel2.ResumeLayout(False)
    Me.Panel6.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.Panel5.ResumeLayout(False)
    Me.Panel5.PerformLayout()
    Me.Panel3.ResumeLayout(False)
    Me.Panel3.PerformLayout()
    Me.Panel4.ResumeLayout(False)
    Me.TabControl1.ResumeLayout(False)
    Me.tpColumnLayout.ResumeLayout(False)
    Me.tpExtendedProperties.ResumeLayout(False)
    CType(Me.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
End Class
End Namespace
