Namespace AldaZo
Partial Class CreateTableWizard
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateTableWizard))
		Me.Wizard1 = New VIS.Gui.Wizard.Wizard
		Me.DBInfo = New VIS.Gui.Wizard.WizardPage
		Me.ddFavs = New ScrewTurn.DropDownPanel
		Me.Dbf = New DBFavoritesBookshelf.DBFavorites
		Me.btnSelectFilename = New System.Windows.Forms.Button
		Me.lblPROVMessage = New System.Windows.Forms.Label
		Me.btnDSNList = New System.Windows.Forms.Button
		Me.cboDSNList = New System.Windows.Forms.TextBox
		Me.txtTableName = New System.Windows.Forms.TextBox
		Me.lblTableName = New System.Windows.Forms.Label
		Me.lblDBType = New System.Windows.Forms.Label
		Me.cboDBType = New System.Windows.Forms.ComboBox
		Me.btnExcel = New System.Windows.Forms.Button
		Me.Label7 = New System.Windows.Forms.Label
		Me.txtOtherConnectStringParams = New System.Windows.Forms.TextBox
		Me.lblOtherConnectStringParams = New System.Windows.Forms.Label
		Me.txtServer = New System.Windows.Forms.TextBox
		Me.txtCatalog = New System.Windows.Forms.TextBox
		Me.lblServer = New System.Windows.Forms.Label
		Me.lblCatalog = New System.Windows.Forms.Label
		Me.txtPassword = New System.Windows.Forms.TextBox
		Me.txtUserName = New System.Windows.Forms.TextBox
		Me.lblPassword = New System.Windows.Forms.Label
		Me.lblUserName = New System.Windows.Forms.Label
		Me.lblSelectDataSource = New System.Windows.Forms.Label
		Me.WhichOutput = New VIS.Gui.Wizard.WizardPage
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.lvSelectObject = New System.Windows.Forms.ListView
		Me.Label1 = New System.Windows.Forms.Label
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.Options = New VIS.Gui.Wizard.WizardPage
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.chkAutomap = New System.Windows.Forms.CheckBox
		Me.chkOverwrite = New System.Windows.Forms.CheckBox
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.chkDropTable = New System.Windows.Forms.CheckBox
		Me.chkRunEveryJobRun = New System.Windows.Forms.CheckBox
		Me.CreateTable = New VIS.Gui.Wizard.WizardPage
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.btnExecuteNow = New System.Windows.Forms.Button
		Me.btnGenerateStatement = New System.Windows.Forms.Button
		Me.txtSQL = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.FieldMapping = New VIS.Gui.Wizard.WizardPage
		Me.pnlColumnLayout = New System.Windows.Forms.Panel
		Me.pnlToolbar = New System.Windows.Forms.Panel
		Me.btnClearGrid = New System.Windows.Forms.Button
		Me.btnColumnOrdering = New System.Windows.Forms.Button
		Me.btnMoveAll = New System.Windows.Forms.Button
		Me.Splitter1 = New System.Windows.Forms.Splitter
		Me.TreeColumns = New System.Windows.Forms.TreeView
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.Header1 = New VIS.Gui.Wizard.Header
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Wizard1.SuspendLayout()
		Me.DBInfo.SuspendLayout()
		Me.ddFavs.SuspendLayout()
		Me.WhichOutput.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.Options.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.CreateTable.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.FieldMapping.SuspendLayout()
		Me.pnlColumnLayout.SuspendLayout()
		Me.pnlToolbar.SuspendLayout()
		Me.SuspendLayout()
		'
		'Wizard1
		'
		Me.Wizard1.Controls.Add(Me.WhichOutput)
		Me.Wizard1.Controls.Add(Me.DBInfo)
		Me.Wizard1.Controls.Add(Me.FieldMapping)
		Me.Wizard1.Controls.Add(Me.CreateTable)
		Me.Wizard1.Controls.Add(Me.Options)
		Me.Wizard1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Wizard1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Wizard1.Location = New System.Drawing.Point(0, 48)
		Me.Wizard1.Name = "Wizard1"
		Me.Wizard1.Pages.AddRange(New VIS.Gui.Wizard.WizardPage() {Me.WhichOutput, Me.DBInfo, Me.FieldMapping, Me.CreateTable, Me.Options})
		Me.Wizard1.Size = New System.Drawing.Size(794, 405)
		Me.Wizard1.TabIndex = 0
		'
		'DBInfo
		'
		Me.DBInfo.Controls.Add(Me.ddFavs)
		Me.DBInfo.Controls.Add(Me.btnSelectFilename)
		Me.DBInfo.Controls.Add(Me.lblPROVMessage)
		Me.DBInfo.Controls.Add(Me.btnDSNList)
		Me.DBInfo.Controls.Add(Me.cboDSNList)
		Me.DBInfo.Controls.Add(Me.txtTableName)
		Me.DBInfo.Controls.Add(Me.lblTableName)
		Me.DBInfo.Controls.Add(Me.lblDBType)
		Me.DBInfo.Controls.Add(Me.cboDBType)
		Me.DBInfo.Controls.Add(Me.btnExcel)
		Me.DBInfo.Controls.Add(Me.Label7)
		Me.DBInfo.Controls.Add(Me.txtOtherConnectStringParams)
		Me.DBInfo.Controls.Add(Me.lblOtherConnectStringParams)
		Me.DBInfo.Controls.Add(Me.txtServer)
		Me.DBInfo.Controls.Add(Me.txtCatalog)
		Me.DBInfo.Controls.Add(Me.lblServer)
		Me.DBInfo.Controls.Add(Me.lblCatalog)
		Me.DBInfo.Controls.Add(Me.txtPassword)
		Me.DBInfo.Controls.Add(Me.txtUserName)
		Me.DBInfo.Controls.Add(Me.lblPassword)
		Me.DBInfo.Controls.Add(Me.lblUserName)
		Me.DBInfo.Controls.Add(Me.lblSelectDataSource)
		Me.DBInfo.Dock = System.Windows.Forms.DockStyle.Fill
		Me.DBInfo.IsFinishPage = False
		Me.DBInfo.Location = New System.Drawing.Point(0, 0)
		Me.DBInfo.Name = "DBInfo"
		Me.DBInfo.Size = New System.Drawing.Size(794, 357)
		Me.DBInfo.TabIndex = 5
		'
		'ddFavs
		'
		Me.ddFavs.AutoCollapseDelay = -1
		Me.ddFavs.Controls.Add(Me.Dbf)
		Me.ddFavs.EnableHeaderMenu = True
		Me.ddFavs.ExpandAnimationSpeed = ScrewTurn.AnimationSpeed.Fast
		Me.ddFavs.Expanded = True
		Me.ddFavs.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ddFavs.HeaderHeight = 20
		Me.ddFavs.HeaderIconNormal = CType(resources.GetObject("ddFavs.HeaderIconNormal"), System.Drawing.Bitmap)
		Me.ddFavs.HeaderIconOver = CType(resources.GetObject("ddFavs.HeaderIconOver"), System.Drawing.Bitmap)
		Me.ddFavs.HeaderText = "Favorites"
		Me.ddFavs.HomeLocation = New System.Drawing.Point(565, 6)
		Me.ddFavs.HotTrackStyle = ScrewTurn.HotTrackStyle.Simple
		Me.ddFavs.Location = New System.Drawing.Point(565, 6)
		Me.ddFavs.ManageControls = False
		Me.ddFavs.Moveable = False
		Me.ddFavs.Name = "ddFavs"
		Me.ddFavs.RoundedCorners = True
		Me.ddFavs.Size = New System.Drawing.Size(104, 316)
		Me.ddFavs.TabIndex = 58
		'
		'Dbf
		'
		Me.Dbf.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Dbf.Location = New System.Drawing.Point(0, 0)
		Me.Dbf.Name = "Dbf"
		Me.Dbf.Size = New System.Drawing.Size(104, 316)
		Me.Dbf.TabIndex = 1
		'
		'btnSelectFilename
		'
		Me.btnSelectFilename.Location = New System.Drawing.Point(520, 104)
		Me.btnSelectFilename.Name = "btnSelectFilename"
		Me.btnSelectFilename.Size = New System.Drawing.Size(28, 20)
		Me.btnSelectFilename.TabIndex = 35
		Me.btnSelectFilename.Text = "..."
		Me.ToolTip1.SetToolTip(Me.btnSelectFilename, "Click here for a selection list of available data sources")
		'
		'lblPROVMessage
		'
		Me.lblPROVMessage.Location = New System.Drawing.Point(8, 336)
		Me.lblPROVMessage.Name = "lblPROVMessage"
		Me.lblPROVMessage.Size = New System.Drawing.Size(616, 16)
		Me.lblPROVMessage.TabIndex = 34
		Me.lblPROVMessage.Text = "*Note: The Generic Data Provider Object uses ODBC for the Create Table function d" & _
		"ue to strong naming conventions"
		'
		'btnDSNList
		'
		Me.btnDSNList.Location = New System.Drawing.Point(520, 68)
		Me.btnDSNList.Name = "btnDSNList"
		Me.btnDSNList.Size = New System.Drawing.Size(28, 20)
		Me.btnDSNList.TabIndex = 4
		Me.btnDSNList.Text = "..."
		Me.ToolTip1.SetToolTip(Me.btnDSNList, "Click here for a selection list of available data sources")
		'
		'cboDSNList
		'
		Me.cboDSNList.Location = New System.Drawing.Point(140, 68)
		Me.cboDSNList.Name = "cboDSNList"
		Me.cboDSNList.Size = New System.Drawing.Size(372, 21)
		Me.cboDSNList.TabIndex = 3
		'
		'txtTableName
		'
		Me.txtTableName.Location = New System.Drawing.Point(140, 40)
		Me.txtTableName.MaxLength = 255
		Me.txtTableName.Name = "txtTableName"
		Me.txtTableName.Size = New System.Drawing.Size(372, 21)
		Me.txtTableName.TabIndex = 2
		'
		'lblTableName
		'
		Me.lblTableName.BackColor = System.Drawing.Color.Transparent
		Me.lblTableName.Location = New System.Drawing.Point(20, 44)
		Me.lblTableName.Name = "lblTableName"
		Me.lblTableName.Size = New System.Drawing.Size(104, 16)
		Me.lblTableName.TabIndex = 33
		Me.lblTableName.Text = "Table name:"
		'
		'lblDBType
		'
		Me.lblDBType.BackColor = System.Drawing.Color.Transparent
		Me.lblDBType.Location = New System.Drawing.Point(16, 296)
		Me.lblDBType.Name = "lblDBType"
		Me.lblDBType.Size = New System.Drawing.Size(172, 16)
		Me.lblDBType.TabIndex = 32
		Me.lblDBType.Text = "What type of database is this? "
		'
		'cboDBType
		'
		Me.cboDBType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboDBType.Location = New System.Drawing.Point(188, 292)
		Me.cboDBType.Name = "cboDBType"
		Me.cboDBType.Size = New System.Drawing.Size(324, 21)
		Me.cboDBType.TabIndex = 11
		'
		'btnExcel
		'
		Me.btnExcel.Image = CType(resources.GetObject("btnExcel.Image"), System.Drawing.Image)
		Me.btnExcel.Location = New System.Drawing.Point(520, 216)
		Me.btnExcel.Name = "btnExcel"
		Me.btnExcel.Size = New System.Drawing.Size(28, 20)
		Me.btnExcel.TabIndex = 10
		Me.ToolTip1.SetToolTip(Me.btnExcel, "Auto-fill with Excel specific parameters")
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(20, 16)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(420, 20)
		Me.Label7.TabIndex = 29
		Me.Label7.Text = "Please enter or verify database information"
		'
		'txtOtherConnectStringParams
		'
		Me.txtOtherConnectStringParams.Location = New System.Drawing.Point(140, 216)
		Me.txtOtherConnectStringParams.MaxLength = 255
		Me.txtOtherConnectStringParams.Name = "txtOtherConnectStringParams"
		Me.txtOtherConnectStringParams.Size = New System.Drawing.Size(372, 21)
		Me.txtOtherConnectStringParams.TabIndex = 9
		'
		'lblOtherConnectStringParams
		'
		Me.lblOtherConnectStringParams.BackColor = System.Drawing.Color.Transparent
		Me.lblOtherConnectStringParams.Location = New System.Drawing.Point(20, 220)
		Me.lblOtherConnectStringParams.Name = "lblOtherConnectStringParams"
		Me.lblOtherConnectStringParams.Size = New System.Drawing.Size(80, 16)
		Me.lblOtherConnectStringParams.TabIndex = 28
		Me.lblOtherConnectStringParams.Text = "Other Params:"
		'
		'txtServer
		'
		Me.txtServer.Location = New System.Drawing.Point(140, 104)
		Me.txtServer.MaxLength = 255
		Me.txtServer.Name = "txtServer"
		Me.txtServer.Size = New System.Drawing.Size(372, 21)
		Me.txtServer.TabIndex = 5
		'
		'txtCatalog
		'
		Me.txtCatalog.Location = New System.Drawing.Point(140, 192)
		Me.txtCatalog.MaxLength = 255
		Me.txtCatalog.Name = "txtCatalog"
		Me.txtCatalog.Size = New System.Drawing.Size(372, 21)
		Me.txtCatalog.TabIndex = 8
		'
		'lblServer
		'
		Me.lblServer.BackColor = System.Drawing.Color.Transparent
		Me.lblServer.Location = New System.Drawing.Point(20, 108)
		Me.lblServer.Name = "lblServer"
		Me.lblServer.Size = New System.Drawing.Size(100, 16)
		Me.lblServer.TabIndex = 27
		Me.lblServer.Text = "Server:"
		'
		'lblCatalog
		'
		Me.lblCatalog.BackColor = System.Drawing.Color.Transparent
		Me.lblCatalog.Location = New System.Drawing.Point(20, 196)
		Me.lblCatalog.Name = "lblCatalog"
		Me.lblCatalog.Size = New System.Drawing.Size(80, 16)
		Me.lblCatalog.TabIndex = 26
		Me.lblCatalog.Text = "Catalog:"
		'
		'txtPassword
		'
		Me.txtPassword.Location = New System.Drawing.Point(140, 168)
		Me.txtPassword.MaxLength = 255
		Me.txtPassword.Name = "txtPassword"
		Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.txtPassword.Size = New System.Drawing.Size(372, 21)
		Me.txtPassword.TabIndex = 7
		'
		'txtUserName
		'
		Me.txtUserName.Location = New System.Drawing.Point(140, 144)
		Me.txtUserName.MaxLength = 255
		Me.txtUserName.Name = "txtUserName"
		Me.txtUserName.Size = New System.Drawing.Size(372, 21)
		Me.txtUserName.TabIndex = 6
		'
		'lblPassword
		'
		Me.lblPassword.BackColor = System.Drawing.Color.Transparent
		Me.lblPassword.Location = New System.Drawing.Point(20, 172)
		Me.lblPassword.Name = "lblPassword"
		Me.lblPassword.Size = New System.Drawing.Size(72, 16)
		Me.lblPassword.TabIndex = 24
		Me.lblPassword.Text = "Password:"
		'
		'lblUserName
		'
		Me.lblUserName.BackColor = System.Drawing.Color.Transparent
		Me.lblUserName.Location = New System.Drawing.Point(20, 148)
		Me.lblUserName.Name = "lblUserName"
		Me.lblUserName.Size = New System.Drawing.Size(72, 16)
		Me.lblUserName.TabIndex = 23
		Me.lblUserName.Text = "User:"
		'
		'lblSelectDataSource
		'
		Me.lblSelectDataSource.BackColor = System.Drawing.Color.Transparent
		Me.lblSelectDataSource.Location = New System.Drawing.Point(20, 72)
		Me.lblSelectDataSource.Name = "lblSelectDataSource"
		Me.lblSelectDataSource.Size = New System.Drawing.Size(252, 16)
		Me.lblSelectDataSource.TabIndex = 17
		Me.lblSelectDataSource.Text = "Select a data source:"
		'
		'WhichOutput
		'
		Me.WhichOutput.Controls.Add(Me.Panel2)
		Me.WhichOutput.Controls.Add(Me.Panel1)
		Me.WhichOutput.Dock = System.Windows.Forms.DockStyle.Fill
		Me.WhichOutput.IsFinishPage = False
		Me.WhichOutput.Location = New System.Drawing.Point(0, 0)
		Me.WhichOutput.Name = "WhichOutput"
		Me.WhichOutput.Size = New System.Drawing.Size(794, 357)
		Me.WhichOutput.TabIndex = 1
		'
		'Panel2
		'
		Me.Panel2.Controls.Add(Me.lvSelectObject)
		Me.Panel2.Controls.Add(Me.Label1)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel2.Location = New System.Drawing.Point(144, 0)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(650, 357)
		Me.Panel2.TabIndex = 1
		'
		'lvSelectObject
		'
		Me.lvSelectObject.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.lvSelectObject.HideSelection = False
		Me.lvSelectObject.Location = New System.Drawing.Point(13, 40)
		Me.lvSelectObject.Name = "lvSelectObject"
		Me.lvSelectObject.Size = New System.Drawing.Size(622, 296)
		Me.lvSelectObject.TabIndex = 1
		Me.lvSelectObject.UseCompatibleStateImageBehavior = False
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(13, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(360, 23)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Which output object would you like to create a table for?"
		'
		'Panel1
		'
		Me.Panel1.BackColor = System.Drawing.Color.White
		Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
		Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
		Me.Panel1.Location = New System.Drawing.Point(0, 0)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(144, 357)
		Me.Panel1.TabIndex = 0
		'
		'Options
		'
		Me.Options.Controls.Add(Me.GroupBox3)
		Me.Options.Controls.Add(Me.GroupBox2)
		Me.Options.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Options.IsFinishPage = True
		Me.Options.Location = New System.Drawing.Point(0, 0)
		Me.Options.Name = "Options"
		Me.Options.Size = New System.Drawing.Size(794, 357)
		Me.Options.TabIndex = 6
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.chkAutomap)
		Me.GroupBox3.Controls.Add(Me.chkOverwrite)
		Me.GroupBox3.Location = New System.Drawing.Point(16, 112)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(766, 80)
		Me.GroupBox3.TabIndex = 5
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "On Finish"
		'
		'chkAutomap
		'
		Me.chkAutomap.Checked = True
		Me.chkAutomap.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkAutomap.Location = New System.Drawing.Point(16, 48)
		Me.chkAutomap.Name = "chkAutomap"
		Me.chkAutomap.Size = New System.Drawing.Size(552, 24)
		Me.chkAutomap.TabIndex = 19
		Me.chkAutomap.Text = "Automatically map the input columns to the output columns as defined in this wizar" & _
		"d"
		'
		'chkOverwrite
		'
		Me.chkOverwrite.Checked = True
		Me.chkOverwrite.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkOverwrite.Location = New System.Drawing.Point(16, 24)
		Me.chkOverwrite.Name = "chkOverwrite"
		Me.chkOverwrite.Size = New System.Drawing.Size(552, 24)
		Me.chkOverwrite.TabIndex = 18
		Me.chkOverwrite.Text = "Overwrite the output objects ColumnLayout properties with this newly defined tabl" & _
		"e structure."
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.chkDropTable)
		Me.GroupBox2.Controls.Add(Me.chkRunEveryJobRun)
		Me.GroupBox2.Location = New System.Drawing.Point(16, 16)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(766, 80)
		Me.GroupBox2.TabIndex = 4
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Job Options"
		'
		'chkDropTable
		'
		Me.chkDropTable.Location = New System.Drawing.Point(16, 48)
		Me.chkDropTable.Name = "chkDropTable"
		Me.chkDropTable.Size = New System.Drawing.Size(448, 24)
		Me.chkDropTable.TabIndex = 17
		Me.chkDropTable.Text = "Attempt to DROP the table prior to running the CREATE TABLE statement"
		'
		'chkRunEveryJobRun
		'
		Me.chkRunEveryJobRun.Location = New System.Drawing.Point(16, 24)
		Me.chkRunEveryJobRun.Name = "chkRunEveryJobRun"
		Me.chkRunEveryJobRun.Size = New System.Drawing.Size(448, 24)
		Me.chkRunEveryJobRun.TabIndex = 16
		Me.chkRunEveryJobRun.Text = "Run this CREATE TABLE statement everytime the job runs"
		'
		'CreateTable
		'
		Me.CreateTable.Controls.Add(Me.GroupBox1)
		Me.CreateTable.Controls.Add(Me.btnExecuteNow)
		Me.CreateTable.Controls.Add(Me.btnGenerateStatement)
		Me.CreateTable.Controls.Add(Me.txtSQL)
		Me.CreateTable.Controls.Add(Me.Label4)
		Me.CreateTable.Dock = System.Windows.Forms.DockStyle.Fill
		Me.CreateTable.IsFinishPage = False
		Me.CreateTable.Location = New System.Drawing.Point(0, 0)
		Me.CreateTable.Name = "CreateTable"
		Me.CreateTable.Size = New System.Drawing.Size(794, 357)
		Me.CreateTable.TabIndex = 4
		'
		'GroupBox1
		'
		Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
		Me.GroupBox1.Controls.Add(Me.Label9)
		Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox1.Location = New System.Drawing.Point(622, 74)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(160, 128)
		Me.GroupBox1.TabIndex = 4
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Note:"
		'
		'Label9
		'
		Me.Label9.Location = New System.Drawing.Point(8, 24)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(144, 96)
		Me.Label9.TabIndex = 0
		Me.Label9.Text = "Once you generate the create table statement, you can modify it to fit your speci" & _
		"fic needs.  Then, to build the table now, click the Execute Now button!"
		'
		'btnExecuteNow
		'
		Me.btnExecuteNow.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnExecuteNow.Location = New System.Drawing.Point(622, 234)
		Me.btnExecuteNow.Name = "btnExecuteNow"
		Me.btnExecuteNow.Size = New System.Drawing.Size(160, 23)
		Me.btnExecuteNow.TabIndex = 15
		Me.btnExecuteNow.Text = "Execute Now"
		'
		'btnGenerateStatement
		'
		Me.btnGenerateStatement.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnGenerateStatement.Location = New System.Drawing.Point(622, 34)
		Me.btnGenerateStatement.Name = "btnGenerateStatement"
		Me.btnGenerateStatement.Size = New System.Drawing.Size(160, 23)
		Me.btnGenerateStatement.TabIndex = 14
		Me.btnGenerateStatement.Text = "Generate CREATE TABLE"
		'
		'txtSQL
		'
		Me.txtSQL.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSQL.Location = New System.Drawing.Point(16, 32)
		Me.txtSQL.MaxLength = 512000
		Me.txtSQL.Multiline = True
		Me.txtSQL.Name = "txtSQL"
		Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
		Me.txtSQL.Size = New System.Drawing.Size(600, 312)
		Me.txtSQL.TabIndex = 13
		Me.txtSQL.WordWrap = False
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(16, 16)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(400, 16)
		Me.Label4.TabIndex = 1
		Me.Label4.Text = "Create table statement:"
		'
		'FieldMapping
		'
		Me.FieldMapping.Controls.Add(Me.pnlColumnLayout)
		Me.FieldMapping.Controls.Add(Me.Splitter1)
		Me.FieldMapping.Controls.Add(Me.TreeColumns)
		Me.FieldMapping.Dock = System.Windows.Forms.DockStyle.Fill
		Me.FieldMapping.IsFinishPage = False
		Me.FieldMapping.Location = New System.Drawing.Point(0, 0)
		Me.FieldMapping.Name = "FieldMapping"
		Me.FieldMapping.Size = New System.Drawing.Size(794, 357)
		Me.FieldMapping.TabIndex = 3
		'
		'pnlColumnLayout
		'
		Me.pnlColumnLayout.Controls.Add(Me.pnlToolbar)
		Me.pnlColumnLayout.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlColumnLayout.Location = New System.Drawing.Point(168, 0)
		Me.pnlColumnLayout.Name = "pnlColumnLayout"
		Me.pnlColumnLayout.Size = New System.Drawing.Size(626, 357)
		Me.pnlColumnLayout.TabIndex = 2
		'
		'pnlToolbar
		'
		Me.pnlToolbar.Controls.Add(Me.btnClearGrid)
		Me.pnlToolbar.Controls.Add(Me.btnColumnOrdering)
		Me.pnlToolbar.Controls.Add(Me.btnMoveAll)
		Me.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Top
		Me.pnlToolbar.Location = New System.Drawing.Point(0, 0)
		Me.pnlToolbar.Name = "pnlToolbar"
		Me.pnlToolbar.Size = New System.Drawing.Size(626, 40)
		Me.pnlToolbar.TabIndex = 0
		'
		'btnClearGrid
		'
		Me.btnClearGrid.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnClearGrid.Location = New System.Drawing.Point(550, 8)
		Me.btnClearGrid.Name = "btnClearGrid"
		Me.btnClearGrid.Size = New System.Drawing.Size(64, 23)
		Me.btnClearGrid.TabIndex = 2
		Me.btnClearGrid.Text = "Clear"
		'
		'btnColumnOrdering
		'
		Me.btnColumnOrdering.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnColumnOrdering.Location = New System.Drawing.Point(112, 8)
		Me.btnColumnOrdering.Name = "btnColumnOrdering"
		Me.btnColumnOrdering.Size = New System.Drawing.Size(88, 23)
		Me.btnColumnOrdering.TabIndex = 1
		Me.btnColumnOrdering.Text = "Column Order"
		'
		'btnMoveAll
		'
		Me.btnMoveAll.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btnMoveAll.Location = New System.Drawing.Point(16, 8)
		Me.btnMoveAll.Name = "btnMoveAll"
		Me.btnMoveAll.Size = New System.Drawing.Size(75, 23)
		Me.btnMoveAll.TabIndex = 0
		Me.btnMoveAll.Text = "Move All >"
		'
		'Splitter1
		'
		Me.Splitter1.Location = New System.Drawing.Point(160, 0)
		Me.Splitter1.Name = "Splitter1"
		Me.Splitter1.Size = New System.Drawing.Size(8, 357)
		Me.Splitter1.TabIndex = 1
		Me.Splitter1.TabStop = False
		'
		'TreeColumns
		'
		Me.TreeColumns.Dock = System.Windows.Forms.DockStyle.Left
		Me.TreeColumns.ImageIndex = 0
		Me.TreeColumns.ImageList = Me.ImageList1
		Me.TreeColumns.Location = New System.Drawing.Point(0, 0)
		Me.TreeColumns.Name = "TreeColumns"
		Me.TreeColumns.SelectedImageIndex = 0
		Me.TreeColumns.Size = New System.Drawing.Size(160, 357)
		Me.TreeColumns.TabIndex = 12
		'
		'ImageList1
		'
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageList1.Images.SetKeyName(0, "")
		Me.ImageList1.Images.SetKeyName(1, "")
		Me.ImageList1.Images.SetKeyName(2, "")
		Me.ImageList1.Images.SetKeyName(3, "")
		Me.ImageList1.Images.SetKeyName(4, "")
		Me.ImageList1.Images.SetKeyName(5, "")
		Me.ImageList1.Images.SetKeyName(6, "")
		Me.ImageList1.Images.SetKeyName(7, "")
		Me.ImageList1.Images.SetKeyName(8, "")
		'
		'Header1
		'
		Me.Header1.BackColor = System.Drawing.SystemColors.Control
		Me.Header1.CausesValidation = False
		Me.Header1.Description = "The Create Table wizard will walk you through creating a new table in your databa" & _
		"se."
		Me.Header1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Header1.ForeColor = System.Drawing.Color.Black
		Me.Header1.Image = CType(resources.GetObject("Header1.Image"), System.Drawing.Image)
		Me.Header1.Location = New System.Drawing.Point(0, 0)
		Me.Header1.Name = "Header1"
		Me.Header1.Size = New System.Drawing.Size(794, 48)
		Me.Header1.TabIndex = 1
		Me.Header1.Title = "Create Table Wizard"
		'
		'CreateTableWizard
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(794, 453)
		Me.Controls.Add(Me.Wizard1)
		Me.Controls.Add(Me.Header1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "CreateTableWizard"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Create Table Wizard"
		Me.Wizard1.ResumeLayout(False)
		Me.DBInfo.ResumeLayout(False)
		Me.DBInfo.PerformLayout()
		Me.ddFavs.ResumeLayout(False)
		Me.WhichOutput.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		Me.Options.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.CreateTable.ResumeLayout(False)
		Me.CreateTable.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.FieldMapping.ResumeLayout(False)
		Me.pnlColumnLayout.ResumeLayout(False)
		Me.pnlToolbar.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
End Namespace
