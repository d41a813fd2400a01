Namespace AldaZo
Partial Class EDIParser
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EDIParser))
        Me.tc = New System.Windows.Forms.TabControl()
        Me.tpXMLEDISchema = New System.Windows.Forms.TabPage()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.eListMappings = New System.Windows.Forms.ListBox()
        Me.cmnuElementList = New System.Windows.Forms.ContextMenu()
        Me.cmnuAddElement = New System.Windows.Forms.MenuItem()
        Me.cmnuEditElement = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.cmnuRemoveElement = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.cmnuCopyIncrementElement = New System.Windows.Forms.MenuItem()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.eList = New System.Windows.Forms.ListBox()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.sTree = New System.Windows.Forms.TreeView()
        Me.TreeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnHelp1 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.cboViewMappingsAs = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnApplySchemaChanges = New System.Windows.Forms.Button()
        Me.tpConvert = New System.Windows.Forms.TabPage()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblWriteLine = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.btnHelp2 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.txtSchemaFile = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnExecuteConversion = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtTextFile = New System.Windows.Forms.TextBox()
        Me.btnTextFileEllipse = New System.Windows.Forms.Button()
        Me.cboTextEOLMarker = New System.Windows.Forms.ComboBox()
        Me.cboTextDelimiter = New System.Windows.Forms.ComboBox()
        Me.txtTextDelimiterOther = New System.Windows.Forms.TextBox()
        Me.lblTextDelimiterChar = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtEDIFilePath = New System.Windows.Forms.TextBox()
        Me.btnEDIFileEllipse = New System.Windows.Forms.Button()
        Me.cboEOLMarker = New System.Windows.Forms.ComboBox()
        Me.txtEOLMarkerOther = New System.Windows.Forms.TextBox()
        Me.cboDelimiters = New System.Windows.Forms.ComboBox()
        Me.txtDelimiterOther = New System.Windows.Forms.TextBox()
        Me.lblEOLChar = New System.Windows.Forms.Label()
        Me.lblDelimiterChar = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tpShowEDI = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtEDIFile = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnHelp3 = New System.Windows.Forms.Label()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.chkViewUnreadables = New System.Windows.Forms.CheckBox()
        Me.chkEDIInsertCRLF = New System.Windows.Forms.CheckBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.btnLoadEDIFile = New System.Windows.Forms.Button()
        Me.lblEDIFilePath = New System.Windows.Forms.Label()
        Me.tpShowOutputFile = New System.Windows.Forms.TabPage()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpRawTextOutput = New System.Windows.Forms.TabPage()
        Me.txtOutputFile = New System.Windows.Forms.TextBox()
        Me.tpFormattedTextOutput = New System.Windows.Forms.TabPage()
        Me.grdTextOutput = New System.Windows.Forms.DataGrid()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.btnHelp4 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.lblTextFile = New System.Windows.Forms.Label()
        Me.btnShowOutputFile = New System.Windows.Forms.Button()
        Me.tpAscii = New System.Windows.Forms.TabPage()
        Me.txtAscii = New System.Windows.Forms.TextBox()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.btnHelp5 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.cmnuTree = New System.Windows.Forms.ContextMenu()
        Me.cmnuAddSegment = New System.Windows.Forms.MenuItem()
        Me.cmnuEditSegment = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.cmnuRemoveSegment = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.cmnuMoveUp = New System.Windows.Forms.MenuItem()
        Me.cmnuMoveDown = New System.Windows.Forms.MenuItem()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuSchemaDocument = New System.Windows.Forms.MenuItem()
        Me.mnuNew = New System.Windows.Forms.MenuItem()
        Me.mnuOpen = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.mnuSave = New System.Windows.Forms.MenuItem()
        Me.mnuSaveAs = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnReplicateToRepository = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.tc.SuspendLayout()
        Me.tpXMLEDISchema.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.tpConvert.SuspendLayout()
        Me.Panel9.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tpShowEDI.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpShowOutputFile.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpRawTextOutput.SuspendLayout()
        Me.tpFormattedTextOutput.SuspendLayout()
        CType(Me.grdTextOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpAscii.SuspendLayout()
        Me.Panel11.SuspendLayout()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel12.SuspendLayout()
        Me.SuspendLayout()
        '
        'tc
        '
        Me.tc.Controls.Add(Me.tpXMLEDISchema)
        Me.tc.Controls.Add(Me.tpConvert)
        Me.tc.Controls.Add(Me.tpShowEDI)
        Me.tc.Controls.Add(Me.tpShowOutputFile)
        Me.tc.Controls.Add(Me.tpAscii)
        Me.tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tc.Location = New System.Drawing.Point(0, 0)
        Me.tc.Name = "tc"
        Me.tc.SelectedIndex = 0
        Me.tc.Size = New System.Drawing.Size(784, 457)
        Me.tc.TabIndex = 0
        '
        'tpXMLEDISchema
        '
        Me.tpXMLEDISchema.Controls.Add(Me.Panel6)
        Me.tpXMLEDISchema.Controls.Add(Me.Splitter2)
        Me.tpXMLEDISchema.Controls.Add(Me.Panel5)
        Me.tpXMLEDISchema.Controls.Add(Me.Splitter1)
        Me.tpXMLEDISchema.Controls.Add(Me.Panel4)
        Me.tpXMLEDISchema.Controls.Add(Me.Panel3)
        Me.tpXMLEDISchema.Location = New System.Drawing.Point(4, 22)
        Me.tpXMLEDISchema.Name = "tpXMLEDISchema"
        Me.tpXMLEDISchema.Size = New System.Drawing.Size(776, 431)
        Me.tpXMLEDISchema.TabIndex = 2
        Me.tpXMLEDISchema.Text = " XML EDI Schema Definition "
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.eListMappings)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(505, 52)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(271, 379)
        Me.Panel6.TabIndex = 5
        '
        'eListMappings
        '
        Me.eListMappings.ContextMenu = Me.cmnuElementList
        Me.eListMappings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.eListMappings.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eListMappings.ItemHeight = 14
        Me.eListMappings.Location = New System.Drawing.Point(0, 0)
        Me.eListMappings.Name = "eListMappings"
        Me.eListMappings.Size = New System.Drawing.Size(271, 368)
        Me.eListMappings.TabIndex = 1
        '
        'cmnuElementList
        '
        Me.cmnuElementList.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuAddElement, Me.cmnuEditElement, Me.MenuItem5, Me.cmnuRemoveElement, Me.MenuItem1, Me.cmnuCopyIncrementElement})
        '
        'cmnuAddElement
        '
        Me.cmnuAddElement.Index = 0
        Me.cmnuAddElement.Text = "Add Element"
        '
        'cmnuEditElement
        '
        Me.cmnuEditElement.Index = 1
        Me.cmnuEditElement.Text = "Edit Element"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.Text = "-"
        '
        'cmnuRemoveElement
        '
        Me.cmnuRemoveElement.Index = 3
        Me.cmnuRemoveElement.Text = "Remove Element"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 4
        Me.MenuItem1.Text = "-"
        '
        'cmnuCopyIncrementElement
        '
        Me.cmnuCopyIncrementElement.Index = 5
        Me.cmnuCopyIncrementElement.Text = "Copy/Increment "
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(497, 52)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(8, 379)
        Me.Splitter2.TabIndex = 6
        Me.Splitter2.TabStop = False
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.eList)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(204, 52)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(293, 379)
        Me.Panel5.TabIndex = 3
        '
        'eList
        '
        Me.eList.ContextMenu = Me.cmnuElementList
        Me.eList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.eList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.eList.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eList.Location = New System.Drawing.Point(0, 0)
        Me.eList.Name = "eList"
        Me.eList.Size = New System.Drawing.Size(293, 368)
        Me.eList.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(196, 52)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(8, 379)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.sTree)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(0, 52)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(196, 379)
        Me.Panel4.TabIndex = 1
        '
        'sTree
        '
        Me.sTree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sTree.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sTree.ImageIndex = 0
        Me.sTree.ImageList = Me.TreeImages
        Me.sTree.Location = New System.Drawing.Point(0, 0)
        Me.sTree.Name = "sTree"
        Me.sTree.SelectedImageIndex = 0
        Me.sTree.Size = New System.Drawing.Size(196, 379)
        Me.sTree.TabIndex = 0
        '
        'TreeImages
        '
        Me.TreeImages.ImageStream = CType(resources.GetObject("TreeImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TreeImages.TransparentColor = System.Drawing.Color.Transparent
        Me.TreeImages.Images.SetKeyName(0, "")
        Me.TreeImages.Images.SetKeyName(1, "")
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.btnHelp1)
        Me.Panel3.Controls.Add(Me.Panel8)
        Me.Panel3.Controls.Add(Me.btnApplySchemaChanges)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(776, 52)
        Me.Panel3.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.Image = CType(resources.GetObject("Label4.Image"), System.Drawing.Image)
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 48)
        Me.Label4.TabIndex = 7
        '
        'btnHelp1
        '
        Me.btnHelp1.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp1.Image = CType(resources.GetObject("btnHelp1.Image"), System.Drawing.Image)
        Me.btnHelp1.Location = New System.Drawing.Point(461, 0)
        Me.btnHelp1.Name = "btnHelp1"
        Me.btnHelp1.Size = New System.Drawing.Size(35, 48)
        Me.btnHelp1.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.btnHelp1, "Click for help")
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.cboViewMappingsAs)
        Me.Panel8.Controls.Add(Me.Label5)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel8.Location = New System.Drawing.Point(496, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(276, 48)
        Me.Panel8.TabIndex = 1
        '
        'cboViewMappingsAs
        '
        Me.cboViewMappingsAs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboViewMappingsAs.Location = New System.Drawing.Point(116, 12)
        Me.cboViewMappingsAs.Name = "cboViewMappingsAs"
        Me.cboViewMappingsAs.Size = New System.Drawing.Size(148, 21)
        Me.cboViewMappingsAs.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "View mappings as:"
        '
        'btnApplySchemaChanges
        '
        Me.btnApplySchemaChanges.BackColor = System.Drawing.SystemColors.Control
        Me.btnApplySchemaChanges.Location = New System.Drawing.Point(92, 12)
        Me.btnApplySchemaChanges.Name = "btnApplySchemaChanges"
        Me.btnApplySchemaChanges.Size = New System.Drawing.Size(152, 23)
        Me.btnApplySchemaChanges.TabIndex = 5
        Me.btnApplySchemaChanges.Text = "Apply Schema Changes"
        Me.ToolTip1.SetToolTip(Me.btnApplySchemaChanges, "Applies changes to local working schema only, click OK to replicate changes to th" & _
                "e server")
        Me.btnApplySchemaChanges.UseVisualStyleBackColor = False
        '
        'tpConvert
        '
        Me.tpConvert.Controls.Add(Me.Label10)
        Me.tpConvert.Controls.Add(Me.lblWriteLine)
        Me.tpConvert.Controls.Add(Me.Panel9)
        Me.tpConvert.Controls.Add(Me.txtSchemaFile)
        Me.tpConvert.Controls.Add(Me.Label9)
        Me.tpConvert.Controls.Add(Me.btnExecuteConversion)
        Me.tpConvert.Controls.Add(Me.GroupBox2)
        Me.tpConvert.Controls.Add(Me.GroupBox1)
        Me.tpConvert.Location = New System.Drawing.Point(4, 22)
        Me.tpConvert.Name = "tpConvert"
        Me.tpConvert.Size = New System.Drawing.Size(776, 431)
        Me.tpConvert.TabIndex = 0
        Me.tpConvert.Text = " Local EDI Parsing Test "
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(240, 364)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 20)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Writing Line:"
        '
        'lblWriteLine
        '
        Me.lblWriteLine.Location = New System.Drawing.Point(316, 364)
        Me.lblWriteLine.Name = "lblWriteLine"
        Me.lblWriteLine.Size = New System.Drawing.Size(272, 20)
        Me.lblWriteLine.TabIndex = 17
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.White
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel9.Controls.Add(Me.btnHelp2)
        Me.Panel9.Controls.Add(Me.PictureBox2)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(776, 52)
        Me.Panel9.TabIndex = 16
        '
        'btnHelp2
        '
        Me.btnHelp2.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp2.Image = CType(resources.GetObject("btnHelp2.Image"), System.Drawing.Image)
        Me.btnHelp2.Location = New System.Drawing.Point(737, 0)
        Me.btnHelp2.Name = "btnHelp2"
        Me.btnHelp2.Size = New System.Drawing.Size(35, 48)
        Me.btnHelp2.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnHelp2, "Click for help")
        '
        'PictureBox2
        '
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(80, 48)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        '
        'txtSchemaFile
        '
        Me.txtSchemaFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSchemaFile.Location = New System.Drawing.Point(96, 68)
        Me.txtSchemaFile.Name = "txtSchemaFile"
        Me.txtSchemaFile.ReadOnly = True
        Me.txtSchemaFile.Size = New System.Drawing.Size(428, 20)
        Me.txtSchemaFile.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(28, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 16)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Schema File: "
        '
        'btnExecuteConversion
        '
        Me.btnExecuteConversion.Location = New System.Drawing.Point(20, 360)
        Me.btnExecuteConversion.Name = "btnExecuteConversion"
        Me.btnExecuteConversion.Size = New System.Drawing.Size(192, 23)
        Me.btnExecuteConversion.TabIndex = 13
        Me.btnExecuteConversion.Text = "Execute Local EDI Parsing "
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtTextFile)
        Me.GroupBox2.Controls.Add(Me.btnTextFileEllipse)
        Me.GroupBox2.Controls.Add(Me.cboTextEOLMarker)
        Me.GroupBox2.Controls.Add(Me.cboTextDelimiter)
        Me.GroupBox2.Controls.Add(Me.txtTextDelimiterOther)
        Me.GroupBox2.Controls.Add(Me.lblTextDelimiterChar)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(16, 228)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(568, 112)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Output "
        '
        'txtTextFile
        '
        Me.txtTextFile.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTextFile.Location = New System.Drawing.Point(88, 24)
        Me.txtTextFile.Name = "txtTextFile"
        Me.txtTextFile.Size = New System.Drawing.Size(420, 20)
        Me.txtTextFile.TabIndex = 1
        '
        'btnTextFileEllipse
        '
        Me.btnTextFileEllipse.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTextFileEllipse.Location = New System.Drawing.Point(512, 24)
        Me.btnTextFileEllipse.Name = "btnTextFileEllipse"
        Me.btnTextFileEllipse.Size = New System.Drawing.Size(24, 23)
        Me.btnTextFileEllipse.TabIndex = 2
        Me.btnTextFileEllipse.Text = "..."
        '
        'cboTextEOLMarker
        '
        Me.cboTextEOLMarker.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTextEOLMarker.Location = New System.Drawing.Point(88, 52)
        Me.cboTextEOLMarker.Name = "cboTextEOLMarker"
        Me.cboTextEOLMarker.Size = New System.Drawing.Size(180, 22)
        Me.cboTextEOLMarker.TabIndex = 3
        '
        'cboTextDelimiter
        '
        Me.cboTextDelimiter.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTextDelimiter.Location = New System.Drawing.Point(336, 52)
        Me.cboTextDelimiter.Name = "cboTextDelimiter"
        Me.cboTextDelimiter.Size = New System.Drawing.Size(128, 22)
        Me.cboTextDelimiter.TabIndex = 7
        '
        'txtTextDelimiterOther
        '
        Me.txtTextDelimiterOther.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTextDelimiterOther.Location = New System.Drawing.Point(468, 52)
        Me.txtTextDelimiterOther.Name = "txtTextDelimiterOther"
        Me.txtTextDelimiterOther.Size = New System.Drawing.Size(36, 20)
        Me.txtTextDelimiterOther.TabIndex = 8
        '
        'lblTextDelimiterChar
        '
        Me.lblTextDelimiterChar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTextDelimiterChar.ForeColor = System.Drawing.Color.Blue
        Me.lblTextDelimiterChar.Location = New System.Drawing.Point(508, 52)
        Me.lblTextDelimiterChar.Name = "lblTextDelimiterChar"
        Me.lblTextDelimiterChar.Size = New System.Drawing.Size(28, 20)
        Me.lblTextDelimiterChar.TabIndex = 10
        Me.lblTextDelimiterChar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 28)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Local Text File:"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 16)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "EOL Marker:"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(280, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(76, 16)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Delimiter:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtEDIFilePath)
        Me.GroupBox1.Controls.Add(Me.btnEDIFileEllipse)
        Me.GroupBox1.Controls.Add(Me.cboEOLMarker)
        Me.GroupBox1.Controls.Add(Me.txtEOLMarkerOther)
        Me.GroupBox1.Controls.Add(Me.cboDelimiters)
        Me.GroupBox1.Controls.Add(Me.txtDelimiterOther)
        Me.GroupBox1.Controls.Add(Me.lblEOLChar)
        Me.GroupBox1.Controls.Add(Me.lblDelimiterChar)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(16, 116)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(564, 96)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Input "
        '
        'txtEDIFilePath
        '
        Me.txtEDIFilePath.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEDIFilePath.Location = New System.Drawing.Point(88, 24)
        Me.txtEDIFilePath.Name = "txtEDIFilePath"
        Me.txtEDIFilePath.Size = New System.Drawing.Size(420, 20)
        Me.txtEDIFilePath.TabIndex = 1
        '
        'btnEDIFileEllipse
        '
        Me.btnEDIFileEllipse.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEDIFileEllipse.Location = New System.Drawing.Point(512, 24)
        Me.btnEDIFileEllipse.Name = "btnEDIFileEllipse"
        Me.btnEDIFileEllipse.Size = New System.Drawing.Size(24, 23)
        Me.btnEDIFileEllipse.TabIndex = 2
        Me.btnEDIFileEllipse.Text = "..."
        '
        'cboEOLMarker
        '
        Me.cboEOLMarker.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboEOLMarker.Location = New System.Drawing.Point(88, 52)
        Me.cboEOLMarker.Name = "cboEOLMarker"
        Me.cboEOLMarker.Size = New System.Drawing.Size(112, 22)
        Me.cboEOLMarker.TabIndex = 3
        '
        'txtEOLMarkerOther
        '
        Me.txtEOLMarkerOther.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEOLMarkerOther.Location = New System.Drawing.Point(208, 52)
        Me.txtEOLMarkerOther.Name = "txtEOLMarkerOther"
        Me.txtEOLMarkerOther.Size = New System.Drawing.Size(36, 20)
        Me.txtEOLMarkerOther.TabIndex = 5
        Me.txtEOLMarkerOther.Text = "126"
        '
        'cboDelimiters
        '
        Me.cboDelimiters.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDelimiters.Location = New System.Drawing.Point(336, 52)
        Me.cboDelimiters.Name = "cboDelimiters"
        Me.cboDelimiters.Size = New System.Drawing.Size(128, 22)
        Me.cboDelimiters.TabIndex = 7
        '
        'txtDelimiterOther
        '
        Me.txtDelimiterOther.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDelimiterOther.Location = New System.Drawing.Point(468, 52)
        Me.txtDelimiterOther.Name = "txtDelimiterOther"
        Me.txtDelimiterOther.Size = New System.Drawing.Size(36, 20)
        Me.txtDelimiterOther.TabIndex = 8
        Me.txtDelimiterOther.Text = "42"
        '
        'lblEOLChar
        '
        Me.lblEOLChar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEOLChar.ForeColor = System.Drawing.Color.Blue
        Me.lblEOLChar.Location = New System.Drawing.Point(248, 52)
        Me.lblEOLChar.Name = "lblEOLChar"
        Me.lblEOLChar.Size = New System.Drawing.Size(28, 20)
        Me.lblEOLChar.TabIndex = 9
        Me.lblEOLChar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDelimiterChar
        '
        Me.lblDelimiterChar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDelimiterChar.ForeColor = System.Drawing.Color.Blue
        Me.lblDelimiterChar.Location = New System.Drawing.Point(508, 52)
        Me.lblDelimiterChar.Name = "lblDelimiterChar"
        Me.lblDelimiterChar.Size = New System.Drawing.Size(28, 20)
        Me.lblDelimiterChar.TabIndex = 10
        Me.lblDelimiterChar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Local EDI File: "
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "EOL Marker:"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(280, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Delimiter:"
        '
        'tpShowEDI
        '
        Me.tpShowEDI.Controls.Add(Me.Panel1)
        Me.tpShowEDI.Controls.Add(Me.Panel2)
        Me.tpShowEDI.Location = New System.Drawing.Point(4, 22)
        Me.tpShowEDI.Name = "tpShowEDI"
        Me.tpShowEDI.Size = New System.Drawing.Size(776, 431)
        Me.tpShowEDI.TabIndex = 1
        Me.tpShowEDI.Text = " Show Local EDI File "
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtEDIFile)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 88)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(776, 343)
        Me.Panel1.TabIndex = 1
        '
        'txtEDIFile
        '
        Me.txtEDIFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtEDIFile.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEDIFile.Location = New System.Drawing.Point(0, 0)
        Me.txtEDIFile.MaxLength = 999999999
        Me.txtEDIFile.Multiline = True
        Me.txtEDIFile.Name = "txtEDIFile"
        Me.txtEDIFile.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtEDIFile.Size = New System.Drawing.Size(776, 343)
        Me.txtEDIFile.TabIndex = 0
        Me.txtEDIFile.TabStop = False
        Me.txtEDIFile.WordWrap = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.btnHelp3)
        Me.Panel2.Controls.Add(Me.Text1)
        Me.Panel2.Controls.Add(Me.chkViewUnreadables)
        Me.Panel2.Controls.Add(Me.chkEDIInsertCRLF)
        Me.Panel2.Controls.Add(Me.PictureBox3)
        Me.Panel2.Controls.Add(Me.btnLoadEDIFile)
        Me.Panel2.Controls.Add(Me.lblEDIFilePath)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(776, 88)
        Me.Panel2.TabIndex = 2
        '
        'btnHelp3
        '
        Me.btnHelp3.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp3.Image = CType(resources.GetObject("btnHelp3.Image"), System.Drawing.Image)
        Me.btnHelp3.Location = New System.Drawing.Point(737, 0)
        Me.btnHelp3.Name = "btnHelp3"
        Me.btnHelp3.Size = New System.Drawing.Size(35, 84)
        Me.btnHelp3.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.btnHelp3, "Click for help")
        '
        'Text1
        '
        Me.Text1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Text1.Location = New System.Drawing.Point(692, 64)
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(4, 13)
        Me.Text1.TabIndex = 6
        Me.Text1.Visible = False
        '
        'chkViewUnreadables
        '
        Me.chkViewUnreadables.Location = New System.Drawing.Point(96, 56)
        Me.chkViewUnreadables.Name = "chkViewUnreadables"
        Me.chkViewUnreadables.Size = New System.Drawing.Size(164, 24)
        Me.chkViewUnreadables.TabIndex = 5
        Me.chkViewUnreadables.Text = "Convert unreadable chars"
        Me.ToolTip1.SetToolTip(Me.chkViewUnreadables, "Converts unreadable chars to {ascii code}")
        '
        'chkEDIInsertCRLF
        '
        Me.chkEDIInsertCRLF.Location = New System.Drawing.Point(96, 36)
        Me.chkEDIInsertCRLF.Name = "chkEDIInsertCRLF"
        Me.chkEDIInsertCRLF.Size = New System.Drawing.Size(128, 24)
        Me.chkEDIInsertCRLF.TabIndex = 4
        Me.chkEDIInsertCRLF.Text = "Insert CR/LF"
        Me.ToolTip1.SetToolTip(Me.chkEDIInsertCRLF, "Inserts a CR/LF after the EOL marker for easier readability")
        '
        'PictureBox3
        '
        Me.PictureBox3.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(76, 84)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox3.TabIndex = 3
        Me.PictureBox3.TabStop = False
        '
        'btnLoadEDIFile
        '
        Me.btnLoadEDIFile.BackColor = System.Drawing.SystemColors.Control
        Me.btnLoadEDIFile.Location = New System.Drawing.Point(96, 12)
        Me.btnLoadEDIFile.Name = "btnLoadEDIFile"
        Me.btnLoadEDIFile.Size = New System.Drawing.Size(100, 23)
        Me.btnLoadEDIFile.TabIndex = 0
        Me.btnLoadEDIFile.Text = "View EDI File"
        Me.btnLoadEDIFile.UseVisualStyleBackColor = False
        '
        'lblEDIFilePath
        '
        Me.lblEDIFilePath.Location = New System.Drawing.Point(244, 16)
        Me.lblEDIFilePath.Name = "lblEDIFilePath"
        Me.lblEDIFilePath.Size = New System.Drawing.Size(492, 56)
        Me.lblEDIFilePath.TabIndex = 1
        '
        'tpShowOutputFile
        '
        Me.tpShowOutputFile.Controls.Add(Me.TabControl1)
        Me.tpShowOutputFile.Controls.Add(Me.Panel7)
        Me.tpShowOutputFile.Location = New System.Drawing.Point(4, 22)
        Me.tpShowOutputFile.Name = "tpShowOutputFile"
        Me.tpShowOutputFile.Size = New System.Drawing.Size(776, 431)
        Me.tpShowOutputFile.TabIndex = 5
        Me.tpShowOutputFile.Text = "Show Local Output File"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpRawTextOutput)
        Me.TabControl1.Controls.Add(Me.tpFormattedTextOutput)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 48)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(776, 383)
        Me.TabControl1.TabIndex = 2
        '
        'tpRawTextOutput
        '
        Me.tpRawTextOutput.Controls.Add(Me.txtOutputFile)
        Me.tpRawTextOutput.Location = New System.Drawing.Point(4, 22)
        Me.tpRawTextOutput.Name = "tpRawTextOutput"
        Me.tpRawTextOutput.Size = New System.Drawing.Size(768, 357)
        Me.tpRawTextOutput.TabIndex = 0
        Me.tpRawTextOutput.Text = "Raw"
        '
        'txtOutputFile
        '
        Me.txtOutputFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtOutputFile.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutputFile.Location = New System.Drawing.Point(0, 0)
        Me.txtOutputFile.MaxLength = 999999999
        Me.txtOutputFile.Multiline = True
        Me.txtOutputFile.Name = "txtOutputFile"
        Me.txtOutputFile.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtOutputFile.Size = New System.Drawing.Size(768, 357)
        Me.txtOutputFile.TabIndex = 1
        Me.txtOutputFile.TabStop = False
        Me.txtOutputFile.WordWrap = False
        '
        'tpFormattedTextOutput
        '
        Me.tpFormattedTextOutput.Controls.Add(Me.grdTextOutput)
        Me.tpFormattedTextOutput.Location = New System.Drawing.Point(4, 22)
        Me.tpFormattedTextOutput.Name = "tpFormattedTextOutput"
        Me.tpFormattedTextOutput.Size = New System.Drawing.Size(768, 357)
        Me.tpFormattedTextOutput.TabIndex = 1
        Me.tpFormattedTextOutput.Text = "Formatted"
        '
        'grdTextOutput
        '
        Me.grdTextOutput.CaptionBackColor = System.Drawing.Color.White
        Me.grdTextOutput.CaptionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdTextOutput.CaptionText = "EDI Text Output"
        Me.grdTextOutput.DataMember = ""
        Me.grdTextOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdTextOutput.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdTextOutput.Location = New System.Drawing.Point(0, 0)
        Me.grdTextOutput.Name = "grdTextOutput"
        Me.grdTextOutput.ReadOnly = True
        Me.grdTextOutput.Size = New System.Drawing.Size(768, 357)
        Me.grdTextOutput.TabIndex = 0
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.White
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel7.Controls.Add(Me.btnHelp4)
        Me.Panel7.Controls.Add(Me.PictureBox4)
        Me.Panel7.Controls.Add(Me.lblTextFile)
        Me.Panel7.Controls.Add(Me.btnShowOutputFile)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(776, 48)
        Me.Panel7.TabIndex = 0
        '
        'btnHelp4
        '
        Me.btnHelp4.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp4.Image = CType(resources.GetObject("btnHelp4.Image"), System.Drawing.Image)
        Me.btnHelp4.Location = New System.Drawing.Point(737, 0)
        Me.btnHelp4.Name = "btnHelp4"
        Me.btnHelp4.Size = New System.Drawing.Size(35, 44)
        Me.btnHelp4.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.btnHelp4, "Click for help")
        '
        'PictureBox4
        '
        Me.PictureBox4.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(76, 44)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox4.TabIndex = 4
        Me.PictureBox4.TabStop = False
        '
        'lblTextFile
        '
        Me.lblTextFile.Location = New System.Drawing.Point(204, 16)
        Me.lblTextFile.Name = "lblTextFile"
        Me.lblTextFile.Size = New System.Drawing.Size(528, 20)
        Me.lblTextFile.TabIndex = 3
        '
        'btnShowOutputFile
        '
        Me.btnShowOutputFile.BackColor = System.Drawing.SystemColors.Control
        Me.btnShowOutputFile.Location = New System.Drawing.Point(92, 12)
        Me.btnShowOutputFile.Name = "btnShowOutputFile"
        Me.btnShowOutputFile.Size = New System.Drawing.Size(100, 23)
        Me.btnShowOutputFile.TabIndex = 2
        Me.btnShowOutputFile.Text = "View Output File"
        Me.btnShowOutputFile.UseVisualStyleBackColor = False
        '
        'tpAscii
        '
        Me.tpAscii.Controls.Add(Me.txtAscii)
        Me.tpAscii.Controls.Add(Me.Panel11)
        Me.tpAscii.Location = New System.Drawing.Point(4, 22)
        Me.tpAscii.Name = "tpAscii"
        Me.tpAscii.Size = New System.Drawing.Size(776, 431)
        Me.tpAscii.TabIndex = 3
        Me.tpAscii.Text = " Ascii Chart Helper "
        '
        'txtAscii
        '
        Me.txtAscii.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAscii.Font = New System.Drawing.Font("Courier New", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAscii.Location = New System.Drawing.Point(0, 52)
        Me.txtAscii.MaxLength = 999999999
        Me.txtAscii.Multiline = True
        Me.txtAscii.Name = "txtAscii"
        Me.txtAscii.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtAscii.Size = New System.Drawing.Size(776, 379)
        Me.txtAscii.TabIndex = 1
        Me.txtAscii.TabStop = False
        Me.txtAscii.WordWrap = False
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.White
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel11.Controls.Add(Me.btnHelp5)
        Me.Panel11.Controls.Add(Me.PictureBox6)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 0)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(776, 52)
        Me.Panel11.TabIndex = 17
        '
        'btnHelp5
        '
        Me.btnHelp5.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnHelp5.Image = CType(resources.GetObject("btnHelp5.Image"), System.Drawing.Image)
        Me.btnHelp5.Location = New System.Drawing.Point(737, 0)
        Me.btnHelp5.Name = "btnHelp5"
        Me.btnHelp5.Size = New System.Drawing.Size(35, 48)
        Me.btnHelp5.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnHelp5, "Click for help")
        '
        'PictureBox6
        '
        Me.PictureBox6.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(76, 48)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox6.TabIndex = 2
        Me.PictureBox6.TabStop = False
        '
        'cmnuTree
        '
        Me.cmnuTree.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnuAddSegment, Me.cmnuEditSegment, Me.MenuItem3, Me.cmnuRemoveSegment, Me.MenuItem2, Me.cmnuMoveUp, Me.cmnuMoveDown})
        '
        'cmnuAddSegment
        '
        Me.cmnuAddSegment.Index = 0
        Me.cmnuAddSegment.Text = "Add Segment"
        '
        'cmnuEditSegment
        '
        Me.cmnuEditSegment.Index = 1
        Me.cmnuEditSegment.Text = "Edit Segment"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'cmnuRemoveSegment
        '
        Me.cmnuRemoveSegment.Index = 3
        Me.cmnuRemoveSegment.Text = "Remove Segment"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        Me.MenuItem2.Text = "-"
        '
        'cmnuMoveUp
        '
        Me.cmnuMoveUp.Index = 5
        Me.cmnuMoveUp.Text = "Move Up"
        '
        'cmnuMoveDown
        '
        Me.cmnuMoveDown.Index = 6
        Me.cmnuMoveDown.Text = "Move Down"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSchemaDocument})
        '
        'mnuSchemaDocument
        '
        Me.mnuSchemaDocument.Index = 0
        Me.mnuSchemaDocument.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNew, Me.mnuOpen, Me.MenuItem4, Me.mnuSave, Me.mnuSaveAs, Me.MenuItem7, Me.mnuExit})
        Me.mnuSchemaDocument.Text = "Schema Document"
        Me.mnuSchemaDocument.Visible = False
        '
        'mnuNew
        '
        Me.mnuNew.Index = 0
        Me.mnuNew.Text = "New"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 1
        Me.mnuOpen.Text = "Open"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "-"
        '
        'mnuSave
        '
        Me.mnuSave.Index = 3
        Me.mnuSave.Text = "Save"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Index = 4
        Me.mnuSaveAs.Text = "Save As..."
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 5
        Me.MenuItem7.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 6
        Me.mnuExit.Text = "Exit"
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnOK.Location = New System.Drawing.Point(592, 12)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.btnOK, "Saves changes and replicates schema back to the server")
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.btnCancel)
        Me.Panel12.Controls.Add(Me.btnOK)
        Me.Panel12.Controls.Add(Me.btnReplicateToRepository)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel12.Location = New System.Drawing.Point(0, 457)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(784, 48)
        Me.Panel12.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.Location = New System.Drawing.Point(692, 12)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.btnCancel, "Cancel all changes")
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnReplicateToRepository
        '
        Me.btnReplicateToRepository.Location = New System.Drawing.Point(16, 16)
        Me.btnReplicateToRepository.Name = "btnReplicateToRepository"
        Me.btnReplicateToRepository.Size = New System.Drawing.Size(288, 23)
        Me.btnReplicateToRepository.TabIndex = 6
        Me.btnReplicateToRepository.Text = "Replicate EDI Schema to the server repository"
        Me.ToolTip1.SetToolTip(Me.btnReplicateToRepository, "Saves and Replicates the current EDI schema to the server's EDI schema repository" & _
                "")
        '
        'EDIParser
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 505)
        Me.Controls.Add(Me.tc)
        Me.Controls.Add(Me.Panel12)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "EDIParser"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EDI Parser Engine"
        Me.tc.ResumeLayout(False)
        Me.tpXMLEDISchema.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.tpConvert.ResumeLayout(False)
        Me.tpConvert.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tpShowEDI.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpShowOutputFile.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tpRawTextOutput.ResumeLayout(False)
        Me.tpRawTextOutput.PerformLayout()
        Me.tpFormattedTextOutput.ResumeLayout(False)
        CType(Me.grdTextOutput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpAscii.ResumeLayout(False)
        Me.tpAscii.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel12.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
