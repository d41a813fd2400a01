Imports Infragistics.Win.UltraWinEditors

Namespace AldaZo
Partial Public Class FastCopyWizard
  Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FastCopyWizard))
    Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem5 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem6 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem7 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem8 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem9 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem10 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem11 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem12 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem13 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Dim ValueListItem14 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
    Me.Header1 = New VIS.Gui.Wizard.Header()
    Me.Wizard1 = New VIS.Gui.Wizard.Wizard()
    Me.wpSelectFromTo = New VIS.Gui.Wizard.WizardPage()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    Me.wpConfigSourceDb = New VIS.Gui.Wizard.WizardPage()
    Me.txtDataProviderPrefix = New System.Windows.Forms.TextBox()
    Me.lblDataProviderPrefix = New System.Windows.Forms.Label()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.btnTableSearch = New System.Windows.Forms.Button()
    Me.btnDSNList = New System.Windows.Forms.Button()
    Me.cboDSNList = New System.Windows.Forms.TextBox()
    Me.txtTableName = New System.Windows.Forms.TextBox()
    Me.lblTableName = New System.Windows.Forms.Label()
    Me.btnExcel = New System.Windows.Forms.Button()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.txtOtherConnectStringParams = New System.Windows.Forms.TextBox()
    Me.lblOtherConnectStringParams = New System.Windows.Forms.Label()
    Me.txtServer = New System.Windows.Forms.TextBox()
    Me.txtCatalog = New System.Windows.Forms.TextBox()
    Me.lblServer = New System.Windows.Forms.Label()
    Me.lblCatalog = New System.Windows.Forms.Label()
    Me.txtPassword = New System.Windows.Forms.TextBox()
    Me.txtUserName = New System.Windows.Forms.TextBox()
    Me.lblPassword = New System.Windows.Forms.Label()
    Me.lblUserName = New System.Windows.Forms.Label()
    Me.lblSelectDataSource = New System.Windows.Forms.Label()
    Me.wpConfigSourceText = New VIS.Gui.Wizard.WizardPage()
    Me.DefineGrid = New System.Windows.Forms.DataGrid()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.btnTextSearch = New System.Windows.Forms.Button()
    Me.txtTextFilePath = New System.Windows.Forms.TextBox()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.txtGuessOnLines = New System.Windows.Forms.TextBox()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.GroupBox5 = New System.Windows.Forms.GroupBox()
    Me.cboEncoding = New System.Windows.Forms.ComboBox()
    Me.btnDefineSample = New System.Windows.Forms.Button()
    Me.txtStringWrapper = New System.Windows.Forms.TextBox()
    Me.chkStringWrappers = New System.Windows.Forms.CheckBox()
    Me.GroupBox4 = New System.Windows.Forms.GroupBox()
    Me.rdoEOLUNIX = New System.Windows.Forms.RadioButton()
    Me.rdoEOLDOS = New System.Windows.Forms.RadioButton()
    Me.GroupBox3 = New System.Windows.Forms.GroupBox()
    Me.txtOtherDelimiter = New System.Windows.Forms.TextBox()
    Me.rdoOther = New System.Windows.Forms.RadioButton()
    Me.rdoSpace = New System.Windows.Forms.RadioButton()
    Me.rdoComma = New System.Windows.Forms.RadioButton()
    Me.rdoTab = New System.Windows.Forms.RadioButton()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.rdoFixedWidth = New System.Windows.Forms.RadioButton()
    Me.rdoDelimited = New System.Windows.Forms.RadioButton()
    Me.chkFirstRowColHeaders = New System.Windows.Forms.CheckBox()
    Me.wpColumnLayout = New VIS.Gui.Wizard.WizardPage()
    Me.btnColumnWrapper = New System.Windows.Forms.Button()
    Me.ColumnLayoutContainer = New System.Windows.Forms.Panel()
    Me.Panel3 = New System.Windows.Forms.Panel()
    Me.btnLoadFromDB = New System.Windows.Forms.Button()
    Me.btnFieldOrder = New System.Windows.Forms.Button()
    Me.btnPrint = New System.Windows.Forms.Button()
    Me.btnClear = New System.Windows.Forms.Button()
    Me.btnSaveToRepository = New System.Windows.Forms.Button()
    Me.btnLoadFromRepository = New System.Windows.Forms.Button()
    Me.wpSourceDBQuery = New VIS.Gui.Wizard.WizardPage()
    Me.btnSELECTValidate = New System.Windows.Forms.Button()
    Me.TextBox1 = New System.Windows.Forms.TextBox()
    Me.Label26 = New System.Windows.Forms.Label()
    Me.Label27 = New System.Windows.Forms.Label()
    Me.Label28 = New System.Windows.Forms.Label()
    Me.wpSourcePreSQL = New VIS.Gui.Wizard.WizardPage()
    Me.btnPreRunSQLValidate = New System.Windows.Forms.Button()
    Me.txtPreSourceSQL = New System.Windows.Forms.TextBox()
    Me.Label10 = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.wpConfigDestDb = New VIS.Gui.Wizard.WizardPage()
    Me.txtdDataProviderPrefix = New System.Windows.Forms.TextBox()
    Me.lbldDataProviderPrefix = New System.Windows.Forms.Label()
    Me.Label11 = New System.Windows.Forms.Label()
    Me.btnDestTableSearch = New System.Windows.Forms.Button()
    Me.btnDestSearchDSN = New System.Windows.Forms.Button()
    Me.cbodDSNList = New System.Windows.Forms.TextBox()
    Me.txtdTableName = New System.Windows.Forms.TextBox()
    Me.lbldTableName = New System.Windows.Forms.Label()
    Me.lbldTypeOfDatabase = New System.Windows.Forms.Label()
    Me.cbodTypeOfDatabase = New System.Windows.Forms.ComboBox()
    Me.btnDestExcelOption = New System.Windows.Forms.Button()
    Me.Label14 = New System.Windows.Forms.Label()
    Me.txtdOtherConnectStringParams = New System.Windows.Forms.TextBox()
    Me.lbldOtherConnectStringParams = New System.Windows.Forms.Label()
    Me.txtdServer = New System.Windows.Forms.TextBox()
    Me.txtdCatalog = New System.Windows.Forms.TextBox()
    Me.lbldServer = New System.Windows.Forms.Label()
    Me.lbldCatalog = New System.Windows.Forms.Label()
    Me.txtdPassword = New System.Windows.Forms.TextBox()
    Me.txtdUserName = New System.Windows.Forms.TextBox()
    Me.lbldPassword = New System.Windows.Forms.Label()
    Me.lbldUserName = New System.Windows.Forms.Label()
    Me.lbldSelectDataSource = New System.Windows.Forms.Label()
    Me.wpConfigDestText = New VIS.Gui.Wizard.WizardPage()
    Me.GroupBox6 = New System.Windows.Forms.GroupBox()
    Me.btnDestTextFileSearch = New System.Windows.Forms.Button()
    Me.txtdTextFilePath = New System.Windows.Forms.TextBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.GroupBox7 = New System.Windows.Forms.GroupBox()
    Me.cbodEncoding = New System.Windows.Forms.ComboBox()
    Me.txtdStringWrapper = New System.Windows.Forms.TextBox()
    Me.chkdStringWrappers = New System.Windows.Forms.CheckBox()
    Me.GroupBox8 = New System.Windows.Forms.GroupBox()
    Me.rdodEOLUNIX = New System.Windows.Forms.RadioButton()
    Me.rdodEOLDOS = New System.Windows.Forms.RadioButton()
    Me.GroupBox9 = New System.Windows.Forms.GroupBox()
    Me.txtdOtherDelimiter = New System.Windows.Forms.TextBox()
    Me.rdodOther = New System.Windows.Forms.RadioButton()
    Me.rdodSpace = New System.Windows.Forms.RadioButton()
    Me.rdodComma = New System.Windows.Forms.RadioButton()
    Me.rdodTab = New System.Windows.Forms.RadioButton()
    Me.GroupBox10 = New System.Windows.Forms.GroupBox()
    Me.rdodFixedWidth = New System.Windows.Forms.RadioButton()
    Me.rdodDelimited = New System.Windows.Forms.RadioButton()
    Me.chkdFirstRowColHeaders = New System.Windows.Forms.CheckBox()
    Me.wpDestColumnLayout = New VIS.Gui.Wizard.WizardPage()
    Me.btnDestValidateMapping = New System.Windows.Forms.Button()
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.btndImportFromDB = New System.Windows.Forms.Button()
    Me.btndColumnOrder = New System.Windows.Forms.Button()
    Me.btndPrintGrid = New System.Windows.Forms.Button()
    Me.btndClearFields = New System.Windows.Forms.Button()
    Me.btndSaveToRepository = New System.Windows.Forms.Button()
    Me.btndLoadFromRepository = New System.Windows.Forms.Button()
    Me.Label29 = New System.Windows.Forms.Label()
    Me.btnDestColumnWrapper = New System.Windows.Forms.Button()
    Me.DestColumnLayoutContainer = New System.Windows.Forms.Panel()
    Me.Label30 = New System.Windows.Forms.Label()
    Me.wpCreateTable = New VIS.Gui.Wizard.WizardPage()
    Me.Label23 = New System.Windows.Forms.Label()
    Me.GroupBox11 = New System.Windows.Forms.GroupBox()
    Me.Label21 = New System.Windows.Forms.Label()
    Me.btnExecuteNow = New System.Windows.Forms.Button()
    Me.btnGenerateStatement = New System.Windows.Forms.Button()
    Me.txtSQL = New System.Windows.Forms.TextBox()
    Me.Label22 = New System.Windows.Forms.Label()
    Me.wpDestPostSQL = New VIS.Gui.Wizard.WizardPage()
    Me.btnPostRunSQLValidate = New System.Windows.Forms.Button()
    Me.txtDestDbPostRunSQL = New System.Windows.Forms.TextBox()
    Me.Label25 = New System.Windows.Forms.Label()
    Me.Label24 = New System.Windows.Forms.Label()
    Me.wpFinalOptions = New VIS.Gui.Wizard.WizardPage()
    Me.GroupBox12 = New System.Windows.Forms.GroupBox()
    Me.chkTrimSpaces = New System.Windows.Forms.CheckBox()
    Me.chkAbortJobOnFailure = New System.Windows.Forms.CheckBox()
    Me.chkDropFinalOutputEachTime = New System.Windows.Forms.CheckBox()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.lvSourceObjectsCombo = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.lvDestinationObjectsCombo = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
    Me.Label12 = New System.Windows.Forms.Label()
    Me.tbSmallIcons = New System.Windows.Forms.ImageList(Me.components)
    Me.pbSourceDb = New System.Windows.Forms.PictureBox()
    Me.pbSourceText = New System.Windows.Forms.PictureBox()
    Me.pbDestinationDb = New System.Windows.Forms.PictureBox()
    Me.pbDestinationText = New System.Windows.Forms.PictureBox()
    Me.Wizard1.SuspendLayout()
    Me.wpSelectFromTo.SuspendLayout()
    Me.wpConfigSourceDb.SuspendLayout()
    Me.wpConfigSourceText.SuspendLayout()
    CType(Me.DefineGrid, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox5.SuspendLayout()
    Me.GroupBox4.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.wpColumnLayout.SuspendLayout()
    Me.Panel3.SuspendLayout()
    Me.wpSourceDBQuery.SuspendLayout()
    Me.wpSourcePreSQL.SuspendLayout()
    Me.wpConfigDestDb.SuspendLayout()
    Me.wpConfigDestText.SuspendLayout()
    Me.GroupBox6.SuspendLayout()
    Me.GroupBox7.SuspendLayout()
    Me.GroupBox8.SuspendLayout()
    Me.GroupBox9.SuspendLayout()
    Me.GroupBox10.SuspendLayout()
    Me.wpDestColumnLayout.SuspendLayout()
    Me.Panel2.SuspendLayout()
    Me.wpCreateTable.SuspendLayout()
    Me.GroupBox11.SuspendLayout()
    Me.wpDestPostSQL.SuspendLayout()
    Me.wpFinalOptions.SuspendLayout()
    Me.GroupBox12.SuspendLayout()
    Me.SuspendLayout()
    '
    'Header1
    '
    Me.Header1.BackColor = System.Drawing.SystemColors.Control
    Me.Header1.CausesValidation = False
    Me.Header1.Description = "The quick copy wizard will walk you through creating a fast copy process.  The fast copy process simply moves data from one location to another with direct column mapping and no transformation capabilities.  This allows the process to move much faster than a typical transformation/move process."
    Me.Header1.Dock = System.Windows.Forms.DockStyle.Top
    Me.Header1.ForeColor = System.Drawing.Color.Blue
    Me.Header1.Image = CType(resources.GetObject("Header1.Image"), System.Drawing.Image)
    Me.Header1.Location = New System.Drawing.Point(0, 0)
    Me.Header1.Name = "Header1"
    Me.Header1.Size = New System.Drawing.Size(632, 72)
    Me.Header1.TabIndex = 0
    Me.Header1.Title = "Quick Copy"
    '
    'Wizard1
    '
    Me.Wizard1.Controls.Add(Me.wpSelectFromTo)
    Me.Wizard1.Controls.Add(Me.wpConfigSourceDb)
    Me.Wizard1.Controls.Add(Me.wpConfigSourceText)
    Me.Wizard1.Controls.Add(Me.wpColumnLayout)
    Me.Wizard1.Controls.Add(Me.wpSourceDBQuery)
    Me.Wizard1.Controls.Add(Me.wpSourcePreSQL)
    Me.Wizard1.Controls.Add(Me.wpConfigDestDb)
    Me.Wizard1.Controls.Add(Me.wpConfigDestText)
    Me.Wizard1.Controls.Add(Me.wpDestColumnLayout)
    Me.Wizard1.Controls.Add(Me.wpCreateTable)
    Me.Wizard1.Controls.Add(Me.wpDestPostSQL)
    Me.Wizard1.Controls.Add(Me.wpFinalOptions)
    Me.Wizard1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Wizard1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Wizard1.Location = New System.Drawing.Point(0, 72)
    Me.Wizard1.Name = "Wizard1"
    Me.Wizard1.Pages.AddRange(New VIS.Gui.Wizard.WizardPage() {Me.wpSelectFromTo, Me.wpConfigSourceDb, Me.wpConfigSourceText, Me.wpColumnLayout, Me.wpSourceDBQuery, Me.wpSourcePreSQL, Me.wpConfigDestDb, Me.wpConfigDestText, Me.wpDestColumnLayout, Me.wpCreateTable, Me.wpDestPostSQL, Me.wpFinalOptions})
    Me.Wizard1.Size = New System.Drawing.Size(632, 404)
    Me.Wizard1.TabIndex = 1
    '
    'wpSelectFromTo
    '
    Me.wpSelectFromTo.Controls.Add(Me.Label12)
    Me.wpSelectFromTo.Controls.Add(Me.lvDestinationObjectsCombo)
    Me.wpSelectFromTo.Controls.Add(Me.lvSourceObjectsCombo)
    Me.wpSelectFromTo.Controls.Add(Me.Label2)
    Me.wpSelectFromTo.Controls.Add(Me.Label1)
    Me.wpSelectFromTo.Controls.Add(Me.PictureBox1)
    Me.wpSelectFromTo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpSelectFromTo.IsFinishPage = False
    Me.wpSelectFromTo.Location = New System.Drawing.Point(0, 0)
    Me.wpSelectFromTo.Name = "wpSelectFromTo"
    Me.wpSelectFromTo.Size = New System.Drawing.Size(632, 356)
    Me.wpSelectFromTo.TabIndex = 1
    '
    'Label2
    '
    Me.Label2.Location = New System.Drawing.Point(396, 124)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(168, 20)
    Me.Label2.TabIndex = 4
    Me.Label2.Text = "Destination"
    '
    'Label1
    '
    Me.Label1.Location = New System.Drawing.Point(160, 124)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(164, 20)
    Me.Label1.TabIndex = 3
    Me.Label1.Text = "Source"
    '
    'PictureBox1
    '
    Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Left
    Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
    Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(144, 356)
    Me.PictureBox1.TabIndex = 0
    Me.PictureBox1.TabStop = False
    '
    'wpConfigSourceDb
    '
    Me.wpConfigSourceDb.Controls.Add(Me.pbSourceDb)
    Me.wpConfigSourceDb.Controls.Add(Me.txtDataProviderPrefix)
    Me.wpConfigSourceDb.Controls.Add(Me.lblDataProviderPrefix)
    Me.wpConfigSourceDb.Controls.Add(Me.Label8)
    Me.wpConfigSourceDb.Controls.Add(Me.btnTableSearch)
    Me.wpConfigSourceDb.Controls.Add(Me.btnDSNList)
    Me.wpConfigSourceDb.Controls.Add(Me.cboDSNList)
    Me.wpConfigSourceDb.Controls.Add(Me.txtTableName)
    Me.wpConfigSourceDb.Controls.Add(Me.lblTableName)
    Me.wpConfigSourceDb.Controls.Add(Me.btnExcel)
    Me.wpConfigSourceDb.Controls.Add(Me.Label7)
    Me.wpConfigSourceDb.Controls.Add(Me.txtOtherConnectStringParams)
    Me.wpConfigSourceDb.Controls.Add(Me.lblOtherConnectStringParams)
    Me.wpConfigSourceDb.Controls.Add(Me.txtServer)
    Me.wpConfigSourceDb.Controls.Add(Me.txtCatalog)
    Me.wpConfigSourceDb.Controls.Add(Me.lblServer)
    Me.wpConfigSourceDb.Controls.Add(Me.lblCatalog)
    Me.wpConfigSourceDb.Controls.Add(Me.txtPassword)
    Me.wpConfigSourceDb.Controls.Add(Me.txtUserName)
    Me.wpConfigSourceDb.Controls.Add(Me.lblPassword)
    Me.wpConfigSourceDb.Controls.Add(Me.lblUserName)
    Me.wpConfigSourceDb.Controls.Add(Me.lblSelectDataSource)
    Me.wpConfigSourceDb.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpConfigSourceDb.IsFinishPage = False
    Me.wpConfigSourceDb.Location = New System.Drawing.Point(0, 0)
    Me.wpConfigSourceDb.Name = "wpConfigSourceDb"
    Me.wpConfigSourceDb.Size = New System.Drawing.Size(632, 356)
    Me.wpConfigSourceDb.TabIndex = 2
    '
    'txtDataProviderPrefix
    '
    Me.txtDataProviderPrefix.Location = New System.Drawing.Point(136, 292)
    Me.txtDataProviderPrefix.MaxLength = 255
    Me.txtDataProviderPrefix.Name = "txtDataProviderPrefix"
    Me.txtDataProviderPrefix.Size = New System.Drawing.Size(372, 21)
    Me.txtDataProviderPrefix.TabIndex = 59
    Me.txtDataProviderPrefix.Text = ""
    '
    'lblDataProviderPrefix
    '
    Me.lblDataProviderPrefix.BackColor = System.Drawing.Color.Transparent
    Me.lblDataProviderPrefix.Location = New System.Drawing.Point(16, 292)
    Me.lblDataProviderPrefix.Name = "lblDataProviderPrefix"
    Me.lblDataProviderPrefix.Size = New System.Drawing.Size(136, 28)
    Me.lblDataProviderPrefix.TabIndex = 58
    Me.lblDataProviderPrefix.Text = "Data Provider Prefix:"
    '
    'Label8
    '
    Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label8.ForeColor = System.Drawing.Color.Black
    Me.Label8.Location = New System.Drawing.Point(16, 8)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(420, 20)
    Me.Label8.TabIndex = 57
    Me.Label8.Text = "Source database configuration"
    '
    'btnTableSearch
    '
    Me.btnTableSearch.Location = New System.Drawing.Point(516, 56)
    Me.btnTableSearch.Name = "btnTableSearch"
    Me.btnTableSearch.Size = New System.Drawing.Size(28, 20)
    Me.btnTableSearch.TabIndex = 56
    Me.btnTableSearch.Text = "..."
    '
    'btnDSNList
    '
    Me.btnDSNList.Location = New System.Drawing.Point(516, 84)
    Me.btnDSNList.Name = "btnDSNList"
    Me.btnDSNList.Size = New System.Drawing.Size(28, 20)
    Me.btnDSNList.TabIndex = 38
    Me.btnDSNList.Text = "..."
    '
    'cboDSNList
    '
    Me.cboDSNList.Location = New System.Drawing.Point(136, 84)
    Me.cboDSNList.Name = "cboDSNList"
    Me.cboDSNList.Size = New System.Drawing.Size(372, 21)
    Me.cboDSNList.TabIndex = 37
    Me.cboDSNList.Text = ""
    '
    'txtTableName
    '
    Me.txtTableName.Location = New System.Drawing.Point(136, 56)
    Me.txtTableName.MaxLength = 255
    Me.txtTableName.Name = "txtTableName"
    Me.txtTableName.Size = New System.Drawing.Size(372, 21)
    Me.txtTableName.TabIndex = 36
    Me.txtTableName.Text = ""
    '
    'lblTableName
    '
    Me.lblTableName.BackColor = System.Drawing.Color.Transparent
    Me.lblTableName.Location = New System.Drawing.Point(16, 60)
    Me.lblTableName.Name = "lblTableName"
    Me.lblTableName.Size = New System.Drawing.Size(104, 16)
    Me.lblTableName.TabIndex = 54
    Me.lblTableName.Text = "Table name:"
    '
    'btnExcel
    '
    Me.btnExcel.Image = CType(resources.GetObject("btnExcel.Image"), System.Drawing.Image)
    Me.btnExcel.Location = New System.Drawing.Point(516, 232)
    Me.btnExcel.Name = "btnExcel"
    Me.btnExcel.Size = New System.Drawing.Size(28, 20)
    Me.btnExcel.TabIndex = 44
    '
    'Label7
    '
    Me.Label7.Location = New System.Drawing.Point(16, 36)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(420, 20)
    Me.Label7.TabIndex = 52
    Me.Label7.Text = "Please enter or verify database information"
    '
    'txtOtherConnectStringParams
    '
    Me.txtOtherConnectStringParams.Location = New System.Drawing.Point(136, 232)
    Me.txtOtherConnectStringParams.MaxLength = 255
    Me.txtOtherConnectStringParams.Name = "txtOtherConnectStringParams"
    Me.txtOtherConnectStringParams.Size = New System.Drawing.Size(372, 21)
    Me.txtOtherConnectStringParams.TabIndex = 43
    Me.txtOtherConnectStringParams.Text = ""
    '
    'lblOtherConnectStringParams
    '
    Me.lblOtherConnectStringParams.BackColor = System.Drawing.Color.Transparent
    Me.lblOtherConnectStringParams.Location = New System.Drawing.Point(16, 236)
    Me.lblOtherConnectStringParams.Name = "lblOtherConnectStringParams"
    Me.lblOtherConnectStringParams.Size = New System.Drawing.Size(80, 16)
    Me.lblOtherConnectStringParams.TabIndex = 51
    Me.lblOtherConnectStringParams.Text = "Other Params:"
    '
    'txtServer
    '
    Me.txtServer.Location = New System.Drawing.Point(136, 120)
    Me.txtServer.MaxLength = 255
    Me.txtServer.Name = "txtServer"
    Me.txtServer.Size = New System.Drawing.Size(372, 21)
    Me.txtServer.TabIndex = 39
    Me.txtServer.Text = ""
    '
    'txtCatalog
    '
    Me.txtCatalog.Location = New System.Drawing.Point(136, 208)
    Me.txtCatalog.MaxLength = 255
    Me.txtCatalog.Name = "txtCatalog"
    Me.txtCatalog.Size = New System.Drawing.Size(372, 21)
    Me.txtCatalog.TabIndex = 42
    Me.txtCatalog.Text = ""
    '
    'lblServer
    '
    Me.lblServer.BackColor = System.Drawing.Color.Transparent
    Me.lblServer.Location = New System.Drawing.Point(16, 124)
    Me.lblServer.Name = "lblServer"
    Me.lblServer.Size = New System.Drawing.Size(100, 16)
    Me.lblServer.TabIndex = 50
    Me.lblServer.Text = "Server:"
    '
    'lblCatalog
    '
    Me.lblCatalog.BackColor = System.Drawing.Color.Transparent
    Me.lblCatalog.Location = New System.Drawing.Point(16, 212)
    Me.lblCatalog.Name = "lblCatalog"
    Me.lblCatalog.Size = New System.Drawing.Size(80, 16)
    Me.lblCatalog.TabIndex = 49
    Me.lblCatalog.Text = "Catalog:"
    '
    'txtPassword
    '
    Me.txtPassword.Location = New System.Drawing.Point(136, 184)
    Me.txtPassword.MaxLength = 255
    Me.txtPassword.Name = "txtPassword"
    Me.txtPassword.PasswordChar = "*"c
    Me.txtPassword.Size = New System.Drawing.Size(372, 21)
    Me.txtPassword.TabIndex = 41
    Me.txtPassword.Text = ""
    '
    'txtUserName
    '
    Me.txtUserName.Location = New System.Drawing.Point(136, 160)
    Me.txtUserName.MaxLength = 255
    Me.txtUserName.Name = "txtUserName"
    Me.txtUserName.Size = New System.Drawing.Size(372, 21)
    Me.txtUserName.TabIndex = 40
    Me.txtUserName.Text = ""
    '
    'lblPassword
    '
    Me.lblPassword.BackColor = System.Drawing.Color.Transparent
    Me.lblPassword.Location = New System.Drawing.Point(16, 188)
    Me.lblPassword.Name = "lblPassword"
    Me.lblPassword.Size = New System.Drawing.Size(72, 16)
    Me.lblPassword.TabIndex = 48
    Me.lblPassword.Text = "Password:"
    '
    'lblUserName
    '
    Me.lblUserName.BackColor = System.Drawing.Color.Transparent
    Me.lblUserName.Location = New System.Drawing.Point(16, 164)
    Me.lblUserName.Name = "lblUserName"
    Me.lblUserName.Size = New System.Drawing.Size(72, 16)
    Me.lblUserName.TabIndex = 47
    Me.lblUserName.Text = "User:"
    '
    'lblSelectDataSource
    '
    Me.lblSelectDataSource.BackColor = System.Drawing.Color.Transparent
    Me.lblSelectDataSource.Location = New System.Drawing.Point(16, 88)
    Me.lblSelectDataSource.Name = "lblSelectDataSource"
    Me.lblSelectDataSource.Size = New System.Drawing.Size(252, 16)
    Me.lblSelectDataSource.TabIndex = 46
    Me.lblSelectDataSource.Text = "Select a data source:"
    '
    'wpConfigSourceText
    '
    Me.wpConfigSourceText.Controls.Add(Me.DefineGrid)
    Me.wpConfigSourceText.Controls.Add(Me.GroupBox1)
    Me.wpConfigSourceText.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpConfigSourceText.IsFinishPage = False
    Me.wpConfigSourceText.Location = New System.Drawing.Point(0, 0)
    Me.wpConfigSourceText.Name = "wpConfigSourceText"
    Me.wpConfigSourceText.Size = New System.Drawing.Size(632, 356)
    Me.wpConfigSourceText.TabIndex = 9
    '
    'DefineGrid
    '
    Me.DefineGrid.AlternatingBackColor = System.Drawing.Color.FromArgb(224, 224, 224)
    Me.DefineGrid.CaptionVisible = False
    Me.DefineGrid.DataMember = ""
    Me.DefineGrid.FlatMode = True
    Me.DefineGrid.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.DefineGrid.HeaderForeColor = System.Drawing.SystemColors.ControlText
    Me.DefineGrid.Location = New System.Drawing.Point(12, 248)
    Me.DefineGrid.Name = "DefineGrid"
    Me.DefineGrid.ReadOnly = True
    Me.DefineGrid.RowHeadersVisible = False
    Me.DefineGrid.Size = New System.Drawing.Size(608, 100)
    Me.DefineGrid.TabIndex = 19
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.pbSourceText)
    Me.GroupBox1.Controls.Add(Me.btnTextSearch)
    Me.GroupBox1.Controls.Add(Me.txtTextFilePath)
    Me.GroupBox1.Controls.Add(Me.Label6)
    Me.GroupBox1.Controls.Add(Me.txtGuessOnLines)
    Me.GroupBox1.Controls.Add(Me.Label4)
    Me.GroupBox1.Controls.Add(Me.Label5)
    Me.GroupBox1.Controls.Add(Me.GroupBox5)
    Me.GroupBox1.Controls.Add(Me.btnDefineSample)
    Me.GroupBox1.Controls.Add(Me.txtStringWrapper)
    Me.GroupBox1.Controls.Add(Me.chkStringWrappers)
    Me.GroupBox1.Controls.Add(Me.GroupBox4)
    Me.GroupBox1.Controls.Add(Me.GroupBox3)
    Me.GroupBox1.Controls.Add(Me.GroupBox2)
    Me.GroupBox1.Controls.Add(Me.chkFirstRowColHeaders)
    Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox1.Location = New System.Drawing.Point(12, 4)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(608, 232)
    Me.GroupBox1.TabIndex = 18
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = " Source Text File Definition "
    '
    'btnTextSearch
    '
    Me.btnTextSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnTextSearch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnTextSearch.Location = New System.Drawing.Point(488, 32)
    Me.btnTextSearch.Name = "btnTextSearch"
    Me.btnTextSearch.Size = New System.Drawing.Size(32, 23)
    Me.btnTextSearch.TabIndex = 17
    Me.btnTextSearch.Text = "..."
    '
    'txtTextFilePath
    '
    Me.txtTextFilePath.Location = New System.Drawing.Point(48, 32)
    Me.txtTextFilePath.Name = "txtTextFilePath"
    Me.txtTextFilePath.Size = New System.Drawing.Size(432, 21)
    Me.txtTextFilePath.TabIndex = 16
    Me.txtTextFilePath.Text = ""
    '
    'Label6
    '
    Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label6.Location = New System.Drawing.Point(12, 32)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(56, 16)
    Me.Label6.TabIndex = 15
    Me.Label6.Text = "File:"
    '
    'txtGuessOnLines
    '
    Me.txtGuessOnLines.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtGuessOnLines.Location = New System.Drawing.Point(80, 200)
    Me.txtGuessOnLines.Name = "txtGuessOnLines"
    Me.txtGuessOnLines.Size = New System.Drawing.Size(56, 21)
    Me.txtGuessOnLines.TabIndex = 13
    Me.txtGuessOnLines.Text = "500"
    '
    'Label4
    '
    Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.Location = New System.Drawing.Point(144, 200)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(56, 16)
    Me.Label4.TabIndex = 9
    Me.Label4.Text = "lines"
    '
    'Label5
    '
    Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label5.Location = New System.Drawing.Point(16, 200)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(64, 16)
    Me.Label5.TabIndex = 8
    Me.Label5.Text = "Show first"
    '
    'GroupBox5
    '
    Me.GroupBox5.Controls.Add(Me.cboEncoding)
    Me.GroupBox5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox5.Location = New System.Drawing.Point(124, 112)
    Me.GroupBox5.Name = "GroupBox5"
    Me.GroupBox5.Size = New System.Drawing.Size(128, 72)
    Me.GroupBox5.TabIndex = 7
    Me.GroupBox5.TabStop = False
    Me.GroupBox5.Text = "Text Encoding"
    '
    'cboEncoding
    '
    Me.cboEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboEncoding.Items.AddRange(New Object() {"Default", "ASCII", "UTF7", "UTF8", "Unicode", "BigEndianUnicode", "CodePage1252"})
    Me.cboEncoding.Location = New System.Drawing.Point(8, 28)
    Me.cboEncoding.Name = "cboEncoding"
    Me.cboEncoding.Size = New System.Drawing.Size(112, 21)
    Me.cboEncoding.TabIndex = 5
    '
    'btnDefineSample
    '
    Me.btnDefineSample.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnDefineSample.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnDefineSample.Location = New System.Drawing.Point(264, 200)
    Me.btnDefineSample.Name = "btnDefineSample"
    Me.btnDefineSample.Size = New System.Drawing.Size(216, 20)
    Me.btnDefineSample.TabIndex = 14
    Me.btnDefineSample.Text = "Sample"
    '
    'txtStringWrapper
    '
    Me.txtStringWrapper.Location = New System.Drawing.Point(136, 80)
    Me.txtStringWrapper.Name = "txtStringWrapper"
    Me.txtStringWrapper.Size = New System.Drawing.Size(36, 21)
    Me.txtStringWrapper.TabIndex = 2
    Me.txtStringWrapper.Text = ""
    '
    'chkStringWrappers
    '
    Me.chkStringWrappers.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.chkStringWrappers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkStringWrappers.Location = New System.Drawing.Point(12, 80)
    Me.chkStringWrappers.Name = "chkStringWrappers"
    Me.chkStringWrappers.Size = New System.Drawing.Size(120, 16)
    Me.chkStringWrappers.TabIndex = 1
    Me.chkStringWrappers.Text = "Strings wrapped in: "
    '
    'GroupBox4
    '
    Me.GroupBox4.Controls.Add(Me.rdoEOLUNIX)
    Me.GroupBox4.Controls.Add(Me.rdoEOLDOS)
    Me.GroupBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox4.Location = New System.Drawing.Point(12, 112)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Size = New System.Drawing.Size(104, 72)
    Me.GroupBox4.TabIndex = 3
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "EOL Markers"
    '
    'rdoEOLUNIX
    '
    Me.rdoEOLUNIX.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdoEOLUNIX.Location = New System.Drawing.Point(12, 40)
    Me.rdoEOLUNIX.Name = "rdoEOLUNIX"
    Me.rdoEOLUNIX.Size = New System.Drawing.Size(80, 20)
    Me.rdoEOLUNIX.TabIndex = 4
    Me.rdoEOLUNIX.Text = "UNIX"
    '
    'rdoEOLDOS
    '
    Me.rdoEOLDOS.Checked = True
    Me.rdoEOLDOS.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdoEOLDOS.Location = New System.Drawing.Point(12, 20)
    Me.rdoEOLDOS.Name = "rdoEOLDOS"
    Me.rdoEOLDOS.Size = New System.Drawing.Size(80, 20)
    Me.rdoEOLDOS.TabIndex = 3
    Me.rdoEOLDOS.TabStop = True
    Me.rdoEOLDOS.Text = "DOS"
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.txtOtherDelimiter)
    Me.GroupBox3.Controls.Add(Me.rdoOther)
    Me.GroupBox3.Controls.Add(Me.rdoSpace)
    Me.GroupBox3.Controls.Add(Me.rdoComma)
    Me.GroupBox3.Controls.Add(Me.rdoTab)
    Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox3.Location = New System.Drawing.Point(260, 112)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(220, 72)
    Me.GroupBox3.TabIndex = 2
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "Delimited By..."
    '
    'txtOtherDelimiter
    '
    Me.txtOtherDelimiter.Location = New System.Drawing.Point(160, 40)
    Me.txtOtherDelimiter.Name = "txtOtherDelimiter"
    Me.txtOtherDelimiter.Size = New System.Drawing.Size(44, 21)
    Me.txtOtherDelimiter.TabIndex = 12
    Me.txtOtherDelimiter.Text = ""
    '
    'rdoOther
    '
    Me.rdoOther.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdoOther.Location = New System.Drawing.Point(92, 44)
    Me.rdoOther.Name = "rdoOther"
    Me.rdoOther.Size = New System.Drawing.Size(64, 16)
    Me.rdoOther.TabIndex = 11
    Me.rdoOther.Text = "Other..."
    '
    'rdoSpace
    '
    Me.rdoSpace.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdoSpace.Location = New System.Drawing.Point(12, 44)
    Me.rdoSpace.Name = "rdoSpace"
    Me.rdoSpace.Size = New System.Drawing.Size(76, 16)
    Me.rdoSpace.TabIndex = 10
    Me.rdoSpace.Text = "Space"
    '
    'rdoComma
    '
    Me.rdoComma.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdoComma.Location = New System.Drawing.Point(92, 24)
    Me.rdoComma.Name = "rdoComma"
    Me.rdoComma.Size = New System.Drawing.Size(68, 16)
    Me.rdoComma.TabIndex = 9
    Me.rdoComma.Text = "Comma"
    '
    'rdoTab
    '
    Me.rdoTab.Checked = True
    Me.rdoTab.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdoTab.Location = New System.Drawing.Point(12, 24)
    Me.rdoTab.Name = "rdoTab"
    Me.rdoTab.Size = New System.Drawing.Size(76, 16)
    Me.rdoTab.TabIndex = 8
    Me.rdoTab.TabStop = True
    Me.rdoTab.Text = "Tab"
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.rdoFixedWidth)
    Me.GroupBox2.Controls.Add(Me.rdoDelimited)
    Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox2.Location = New System.Drawing.Point(260, 56)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(220, 48)
    Me.GroupBox2.TabIndex = 1
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Layout Type"
    '
    'rdoFixedWidth
    '
    Me.rdoFixedWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdoFixedWidth.Location = New System.Drawing.Point(92, 28)
    Me.rdoFixedWidth.Name = "rdoFixedWidth"
    Me.rdoFixedWidth.Size = New System.Drawing.Size(88, 16)
    Me.rdoFixedWidth.TabIndex = 7
    Me.rdoFixedWidth.Text = "Fixed Width"
    '
    'rdoDelimited
    '
    Me.rdoDelimited.Checked = True
    Me.rdoDelimited.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdoDelimited.Location = New System.Drawing.Point(12, 28)
    Me.rdoDelimited.Name = "rdoDelimited"
    Me.rdoDelimited.Size = New System.Drawing.Size(76, 16)
    Me.rdoDelimited.TabIndex = 6
    Me.rdoDelimited.TabStop = True
    Me.rdoDelimited.Text = "Delimited"
    '
    'chkFirstRowColHeaders
    '
    Me.chkFirstRowColHeaders.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.chkFirstRowColHeaders.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkFirstRowColHeaders.Location = New System.Drawing.Point(12, 64)
    Me.chkFirstRowColHeaders.Name = "chkFirstRowColHeaders"
    Me.chkFirstRowColHeaders.Size = New System.Drawing.Size(176, 16)
    Me.chkFirstRowColHeaders.TabIndex = 0
    Me.chkFirstRowColHeaders.Text = "First row column headers"
    '
    'wpColumnLayout
    '
    Me.wpColumnLayout.Controls.Add(Me.btnColumnWrapper)
    Me.wpColumnLayout.Controls.Add(Me.ColumnLayoutContainer)
    Me.wpColumnLayout.Controls.Add(Me.Panel3)
    Me.wpColumnLayout.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpColumnLayout.IsFinishPage = False
    Me.wpColumnLayout.Location = New System.Drawing.Point(0, 0)
    Me.wpColumnLayout.Name = "wpColumnLayout"
    Me.wpColumnLayout.Size = New System.Drawing.Size(632, 356)
    Me.wpColumnLayout.TabIndex = 3
    '
    'btnColumnWrapper
    '
    Me.btnColumnWrapper.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnColumnWrapper.Location = New System.Drawing.Point(16, 324)
    Me.btnColumnWrapper.Name = "btnColumnWrapper"
    Me.btnColumnWrapper.Size = New System.Drawing.Size(144, 24)
    Me.btnColumnWrapper.TabIndex = 15
    Me.btnColumnWrapper.Text = "Column Wrapper Utility"
    '
    'ColumnLayoutContainer
    '
    Me.ColumnLayoutContainer.Location = New System.Drawing.Point(12, 48)
    Me.ColumnLayoutContainer.Name = "ColumnLayoutContainer"
    Me.ColumnLayoutContainer.Size = New System.Drawing.Size(608, 268)
    Me.ColumnLayoutContainer.TabIndex = 14
    '
    'Panel3
    '
    Me.Panel3.Controls.Add(Me.btnLoadFromDB)
    Me.Panel3.Controls.Add(Me.btnFieldOrder)
    Me.Panel3.Controls.Add(Me.btnPrint)
    Me.Panel3.Controls.Add(Me.btnClear)
    Me.Panel3.Controls.Add(Me.btnSaveToRepository)
    Me.Panel3.Controls.Add(Me.btnLoadFromRepository)
    Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel3.Location = New System.Drawing.Point(0, 0)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(632, 38)
    Me.Panel3.TabIndex = 13
    '
    'btnLoadFromDB
    '
    Me.btnLoadFromDB.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnLoadFromDB.Location = New System.Drawing.Point(264, 8)
    Me.btnLoadFromDB.Name = "btnLoadFromDB"
    Me.btnLoadFromDB.Size = New System.Drawing.Size(92, 23)
    Me.btnLoadFromDB.TabIndex = 2
    Me.btnLoadFromDB.Text = "Import Wizard"
    '
    'btnFieldOrder
    '
    Me.btnFieldOrder.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnFieldOrder.Location = New System.Drawing.Point(460, 8)
    Me.btnFieldOrder.Name = "btnFieldOrder"
    Me.btnFieldOrder.Size = New System.Drawing.Size(48, 23)
    Me.btnFieldOrder.TabIndex = 4
    Me.btnFieldOrder.Text = "Order"
    '
    'btnPrint
    '
    Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnPrint.Location = New System.Drawing.Point(572, 8)
    Me.btnPrint.Name = "btnPrint"
    Me.btnPrint.Size = New System.Drawing.Size(48, 23)
    Me.btnPrint.TabIndex = 6
    Me.btnPrint.Text = "Print"
    '
    'btnClear
    '
    Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnClear.Location = New System.Drawing.Point(516, 8)
    Me.btnClear.Name = "btnClear"
    Me.btnClear.Size = New System.Drawing.Size(48, 23)
    Me.btnClear.TabIndex = 5
    Me.btnClear.Text = "Clear"
    '
    'btnSaveToRepository
    '
    Me.btnSaveToRepository.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnSaveToRepository.Location = New System.Drawing.Point(132, 8)
    Me.btnSaveToRepository.Name = "btnSaveToRepository"
    Me.btnSaveToRepository.Size = New System.Drawing.Size(108, 23)
    Me.btnSaveToRepository.TabIndex = 1
    Me.btnSaveToRepository.Text = "Save to repository"
    '
    'btnLoadFromRepository
    '
    Me.btnLoadFromRepository.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnLoadFromRepository.Location = New System.Drawing.Point(12, 8)
    Me.btnLoadFromRepository.Name = "btnLoadFromRepository"
    Me.btnLoadFromRepository.Size = New System.Drawing.Size(112, 23)
    Me.btnLoadFromRepository.TabIndex = 0
    Me.btnLoadFromRepository.Text = "Load from repository"
    '
    'wpSourceDBQuery
    '
    Me.wpSourceDBQuery.Controls.Add(Me.btnSELECTValidate)
    Me.wpSourceDBQuery.Controls.Add(Me.TextBox1)
    Me.wpSourceDBQuery.Controls.Add(Me.Label26)
    Me.wpSourceDBQuery.Controls.Add(Me.Label27)
    Me.wpSourceDBQuery.Controls.Add(Me.Label28)
    Me.wpSourceDBQuery.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpSourceDBQuery.IsFinishPage = False
    Me.wpSourceDBQuery.Location = New System.Drawing.Point(0, 0)
    Me.wpSourceDBQuery.Name = "wpSourceDBQuery"
    Me.wpSourceDBQuery.Size = New System.Drawing.Size(632, 356)
    Me.wpSourceDBQuery.TabIndex = 11
    '
    'btnSELECTValidate
    '
    Me.btnSELECTValidate.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnSELECTValidate.Location = New System.Drawing.Point(552, 80)
    Me.btnSELECTValidate.Name = "btnSELECTValidate"
    Me.btnSELECTValidate.Size = New System.Drawing.Size(60, 23)
    Me.btnSELECTValidate.TabIndex = 7
    Me.btnSELECTValidate.Text = "Validate"
    '
    'TextBox1
    '
    Me.TextBox1.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TextBox1.Location = New System.Drawing.Point(16, 104)
    Me.TextBox1.Multiline = True
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.TextBox1.Size = New System.Drawing.Size(600, 240)
    Me.TextBox1.TabIndex = 5
    Me.TextBox1.Text = ""
    Me.TextBox1.WordWrap = False
    '
    'Label26
    '
    Me.Label26.Location = New System.Drawing.Point(16, 34)
    Me.Label26.Name = "Label26"
    Me.Label26.Size = New System.Drawing.Size(568, 38)
    Me.Label26.TabIndex = 4
    Me.Label26.Text = "Here you can modify the SELECT statement that will be sent to the Source database to retrieve the recordset.  For example, you may wish to add a WHERE clause or an ORDER BY clause.  "
    '
    'Label27
    '
    Me.Label27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label27.Location = New System.Drawing.Point(16, 10)
    Me.Label27.Name = "Label27"
    Me.Label27.Size = New System.Drawing.Size(528, 24)
    Me.Label27.TabIndex = 3
    Me.Label27.Text = "Source Database - SELECT SQL Statement"
    '
    'Label28
    '
    Me.Label28.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label28.ForeColor = System.Drawing.Color.Red
    Me.Label28.Location = New System.Drawing.Point(16, 72)
    Me.Label28.Name = "Label28"
    Me.Label28.Size = New System.Drawing.Size(600, 23)
    Me.Label28.TabIndex = 6
    Me.Label28.Text = "Please Note: Your final SQL statement MUST match the column layout from the previous screen!"
    '
    'wpSourcePreSQL
    '
    Me.wpSourcePreSQL.Controls.Add(Me.btnPreRunSQLValidate)
    Me.wpSourcePreSQL.Controls.Add(Me.txtPreSourceSQL)
    Me.wpSourcePreSQL.Controls.Add(Me.Label10)
    Me.wpSourcePreSQL.Controls.Add(Me.Label9)
    Me.wpSourcePreSQL.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpSourcePreSQL.IsFinishPage = False
    Me.wpSourcePreSQL.Location = New System.Drawing.Point(0, 0)
    Me.wpSourcePreSQL.Name = "wpSourcePreSQL"
    Me.wpSourcePreSQL.Size = New System.Drawing.Size(632, 356)
    Me.wpSourcePreSQL.TabIndex = 10
    '
    'btnPreRunSQLValidate
    '
    Me.btnPreRunSQLValidate.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnPreRunSQLValidate.Location = New System.Drawing.Point(552, 64)
    Me.btnPreRunSQLValidate.Name = "btnPreRunSQLValidate"
    Me.btnPreRunSQLValidate.Size = New System.Drawing.Size(60, 23)
    Me.btnPreRunSQLValidate.TabIndex = 7
    Me.btnPreRunSQLValidate.Text = "Validate"
    '
    'txtPreSourceSQL
    '
    Me.txtPreSourceSQL.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtPreSourceSQL.Location = New System.Drawing.Point(16, 88)
    Me.txtPreSourceSQL.Multiline = True
    Me.txtPreSourceSQL.Name = "txtPreSourceSQL"
    Me.txtPreSourceSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.txtPreSourceSQL.Size = New System.Drawing.Size(600, 256)
    Me.txtPreSourceSQL.TabIndex = 2
    Me.txtPreSourceSQL.Text = ""
    Me.txtPreSourceSQL.WordWrap = False
    '
    'Label10
    '
    Me.Label10.Location = New System.Drawing.Point(16, 32)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(528, 56)
    Me.Label10.TabIndex = 1
    Me.Label10.Text = "This option allows you to run a SQL query or script on the Source database prior to running the copy process.  For example; to call a stored procedure, or some SQL to prepare your data for transfer.  To run this SQL, simply enter it or paste it in the window below."
    '
    'Label9
    '
    Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label9.Location = New System.Drawing.Point(16, 8)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(528, 24)
    Me.Label9.TabIndex = 0
    Me.Label9.Text = "Source Database - Pre-run SQL"
    '
    'wpConfigDestDb
    '
    Me.wpConfigDestDb.Controls.Add(Me.pbDestinationDb)
    Me.wpConfigDestDb.Controls.Add(Me.txtdDataProviderPrefix)
    Me.wpConfigDestDb.Controls.Add(Me.lbldDataProviderPrefix)
    Me.wpConfigDestDb.Controls.Add(Me.Label11)
    Me.wpConfigDestDb.Controls.Add(Me.btnDestTableSearch)
    Me.wpConfigDestDb.Controls.Add(Me.btnDestSearchDSN)
    Me.wpConfigDestDb.Controls.Add(Me.cbodDSNList)
    Me.wpConfigDestDb.Controls.Add(Me.txtdTableName)
    Me.wpConfigDestDb.Controls.Add(Me.lbldTableName)
    Me.wpConfigDestDb.Controls.Add(Me.lbldTypeOfDatabase)
    Me.wpConfigDestDb.Controls.Add(Me.cbodTypeOfDatabase)
    Me.wpConfigDestDb.Controls.Add(Me.btnDestExcelOption)
    Me.wpConfigDestDb.Controls.Add(Me.Label14)
    Me.wpConfigDestDb.Controls.Add(Me.txtdOtherConnectStringParams)
    Me.wpConfigDestDb.Controls.Add(Me.lbldOtherConnectStringParams)
    Me.wpConfigDestDb.Controls.Add(Me.txtdServer)
    Me.wpConfigDestDb.Controls.Add(Me.txtdCatalog)
    Me.wpConfigDestDb.Controls.Add(Me.lbldServer)
    Me.wpConfigDestDb.Controls.Add(Me.lbldCatalog)
    Me.wpConfigDestDb.Controls.Add(Me.txtdPassword)
    Me.wpConfigDestDb.Controls.Add(Me.txtdUserName)
    Me.wpConfigDestDb.Controls.Add(Me.lbldPassword)
    Me.wpConfigDestDb.Controls.Add(Me.lbldUserName)
    Me.wpConfigDestDb.Controls.Add(Me.lbldSelectDataSource)
    Me.wpConfigDestDb.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpConfigDestDb.IsFinishPage = False
    Me.wpConfigDestDb.Location = New System.Drawing.Point(0, 0)
    Me.wpConfigDestDb.Name = "wpConfigDestDb"
    Me.wpConfigDestDb.Size = New System.Drawing.Size(632, 356)
    Me.wpConfigDestDb.TabIndex = 4
    '
    'txtdDataProviderPrefix
    '
    Me.txtdDataProviderPrefix.Location = New System.Drawing.Point(136, 272)
    Me.txtdDataProviderPrefix.MaxLength = 255
    Me.txtdDataProviderPrefix.Name = "txtdDataProviderPrefix"
    Me.txtdDataProviderPrefix.Size = New System.Drawing.Size(372, 21)
    Me.txtdDataProviderPrefix.TabIndex = 81
    Me.txtdDataProviderPrefix.Text = ""
    '
    'lbldDataProviderPrefix
    '
    Me.lbldDataProviderPrefix.BackColor = System.Drawing.Color.Transparent
    Me.lbldDataProviderPrefix.Location = New System.Drawing.Point(16, 272)
    Me.lbldDataProviderPrefix.Name = "lbldDataProviderPrefix"
    Me.lbldDataProviderPrefix.Size = New System.Drawing.Size(136, 28)
    Me.lbldDataProviderPrefix.TabIndex = 80
    Me.lbldDataProviderPrefix.Text = "Data Provider Prefix:"
    '
    'Label11
    '
    Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label11.ForeColor = System.Drawing.Color.Black
    Me.Label11.Location = New System.Drawing.Point(16, 12)
    Me.Label11.Name = "Label11"
    Me.Label11.Size = New System.Drawing.Size(420, 20)
    Me.Label11.TabIndex = 79
    Me.Label11.Text = "Destination database configuration"
    '
    'btnDestTableSearch
    '
    Me.btnDestTableSearch.Location = New System.Drawing.Point(516, 60)
    Me.btnDestTableSearch.Name = "btnDestTableSearch"
    Me.btnDestTableSearch.Size = New System.Drawing.Size(28, 20)
    Me.btnDestTableSearch.TabIndex = 78
    Me.btnDestTableSearch.Text = "..."
    '
    'btnDestSearchDSN
    '
    Me.btnDestSearchDSN.Location = New System.Drawing.Point(516, 88)
    Me.btnDestSearchDSN.Name = "btnDestSearchDSN"
    Me.btnDestSearchDSN.Size = New System.Drawing.Size(28, 20)
    Me.btnDestSearchDSN.TabIndex = 60
    Me.btnDestSearchDSN.Text = "..."
    '
    'cbodDSNList
    '
    Me.cbodDSNList.Location = New System.Drawing.Point(136, 88)
    Me.cbodDSNList.Name = "cbodDSNList"
    Me.cbodDSNList.Size = New System.Drawing.Size(372, 21)
    Me.cbodDSNList.TabIndex = 59
    Me.cbodDSNList.Text = ""
    '
    'txtdTableName
    '
    Me.txtdTableName.Location = New System.Drawing.Point(136, 60)
    Me.txtdTableName.MaxLength = 255
    Me.txtdTableName.Name = "txtdTableName"
    Me.txtdTableName.Size = New System.Drawing.Size(372, 21)
    Me.txtdTableName.TabIndex = 58
    Me.txtdTableName.Text = ""
    '
    'lbldTableName
    '
    Me.lbldTableName.BackColor = System.Drawing.Color.Transparent
    Me.lbldTableName.Location = New System.Drawing.Point(16, 64)
    Me.lbldTableName.Name = "lbldTableName"
    Me.lbldTableName.Size = New System.Drawing.Size(104, 16)
    Me.lbldTableName.TabIndex = 76
    Me.lbldTableName.Text = "Table name:"
    '
    'lbldTypeOfDatabase
    '
    Me.lbldTypeOfDatabase.BackColor = System.Drawing.Color.Transparent
    Me.lbldTypeOfDatabase.Location = New System.Drawing.Point(12, 316)
    Me.lbldTypeOfDatabase.Name = "lbldTypeOfDatabase"
    Me.lbldTypeOfDatabase.Size = New System.Drawing.Size(172, 16)
    Me.lbldTypeOfDatabase.TabIndex = 75
    Me.lbldTypeOfDatabase.Text = "What type of database is this? "
    '
    'cbodTypeOfDatabase
    '
    Me.cbodTypeOfDatabase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbodTypeOfDatabase.Location = New System.Drawing.Point(184, 312)
    Me.cbodTypeOfDatabase.Name = "cbodTypeOfDatabase"
    Me.cbodTypeOfDatabase.Size = New System.Drawing.Size(324, 21)
    Me.cbodTypeOfDatabase.TabIndex = 67
    '
    'btnDestExcelOption
    '
    Me.btnDestExcelOption.Image = CType(resources.GetObject("btnDestExcelOption.Image"), System.Drawing.Image)
    Me.btnDestExcelOption.Location = New System.Drawing.Point(516, 236)
    Me.btnDestExcelOption.Name = "btnDestExcelOption"
    Me.btnDestExcelOption.Size = New System.Drawing.Size(28, 20)
    Me.btnDestExcelOption.TabIndex = 66
    '
    'Label14
    '
    Me.Label14.Location = New System.Drawing.Point(16, 40)
    Me.Label14.Name = "Label14"
    Me.Label14.Size = New System.Drawing.Size(420, 20)
    Me.Label14.TabIndex = 74
    Me.Label14.Text = "Please enter or verify database information"
    '
    'txtdOtherConnectStringParams
    '
    Me.txtdOtherConnectStringParams.Location = New System.Drawing.Point(136, 236)
    Me.txtdOtherConnectStringParams.MaxLength = 255
    Me.txtdOtherConnectStringParams.Name = "txtdOtherConnectStringParams"
    Me.txtdOtherConnectStringParams.Size = New System.Drawing.Size(372, 21)
    Me.txtdOtherConnectStringParams.TabIndex = 65
    Me.txtdOtherConnectStringParams.Text = ""
    '
    'lbldOtherConnectStringParams
    '
    Me.lbldOtherConnectStringParams.BackColor = System.Drawing.Color.Transparent
    Me.lbldOtherConnectStringParams.Location = New System.Drawing.Point(16, 240)
    Me.lbldOtherConnectStringParams.Name = "lbldOtherConnectStringParams"
    Me.lbldOtherConnectStringParams.Size = New System.Drawing.Size(80, 16)
    Me.lbldOtherConnectStringParams.TabIndex = 73
    Me.lbldOtherConnectStringParams.Text = "Other Params:"
    '
    'txtdServer
    '
    Me.txtdServer.Location = New System.Drawing.Point(136, 124)
    Me.txtdServer.MaxLength = 255
    Me.txtdServer.Name = "txtdServer"
    Me.txtdServer.Size = New System.Drawing.Size(372, 21)
    Me.txtdServer.TabIndex = 61
    Me.txtdServer.Text = ""
    '
    'txtdCatalog
    '
    Me.txtdCatalog.Location = New System.Drawing.Point(136, 212)
    Me.txtdCatalog.MaxLength = 255
    Me.txtdCatalog.Name = "txtdCatalog"
    Me.txtdCatalog.Size = New System.Drawing.Size(372, 21)
    Me.txtdCatalog.TabIndex = 64
    Me.txtdCatalog.Text = ""
    '
    'lbldServer
    '
    Me.lbldServer.BackColor = System.Drawing.Color.Transparent
    Me.lbldServer.Location = New System.Drawing.Point(16, 128)
    Me.lbldServer.Name = "lbldServer"
    Me.lbldServer.Size = New System.Drawing.Size(100, 16)
    Me.lbldServer.TabIndex = 72
    Me.lbldServer.Text = "Server:"
    '
    'lbldCatalog
    '
    Me.lbldCatalog.BackColor = System.Drawing.Color.Transparent
    Me.lbldCatalog.Location = New System.Drawing.Point(16, 216)
    Me.lbldCatalog.Name = "lbldCatalog"
    Me.lbldCatalog.Size = New System.Drawing.Size(80, 16)
    Me.lbldCatalog.TabIndex = 71
    Me.lbldCatalog.Text = "Catalog:"
    '
    'txtdPassword
    '
    Me.txtdPassword.Location = New System.Drawing.Point(136, 188)
    Me.txtdPassword.MaxLength = 255
    Me.txtdPassword.Name = "txtdPassword"
    Me.txtdPassword.PasswordChar = "*"c
    Me.txtdPassword.Size = New System.Drawing.Size(372, 21)
    Me.txtdPassword.TabIndex = 63
    Me.txtdPassword.Text = ""
    '
    'txtdUserName
    '
    Me.txtdUserName.Location = New System.Drawing.Point(136, 164)
    Me.txtdUserName.MaxLength = 255
    Me.txtdUserName.Name = "txtdUserName"
    Me.txtdUserName.Size = New System.Drawing.Size(372, 21)
    Me.txtdUserName.TabIndex = 62
    Me.txtdUserName.Text = ""
    '
    'lbldPassword
    '
    Me.lbldPassword.BackColor = System.Drawing.Color.Transparent
    Me.lbldPassword.Location = New System.Drawing.Point(16, 192)
    Me.lbldPassword.Name = "lbldPassword"
    Me.lbldPassword.Size = New System.Drawing.Size(72, 16)
    Me.lbldPassword.TabIndex = 70
    Me.lbldPassword.Text = "Password:"
    '
    'lbldUserName
    '
    Me.lbldUserName.BackColor = System.Drawing.Color.Transparent
    Me.lbldUserName.Location = New System.Drawing.Point(16, 168)
    Me.lbldUserName.Name = "lbldUserName"
    Me.lbldUserName.Size = New System.Drawing.Size(72, 16)
    Me.lbldUserName.TabIndex = 69
    Me.lbldUserName.Text = "User:"
    '
    'lbldSelectDataSource
    '
    Me.lbldSelectDataSource.BackColor = System.Drawing.Color.Transparent
    Me.lbldSelectDataSource.Location = New System.Drawing.Point(16, 92)
    Me.lbldSelectDataSource.Name = "lbldSelectDataSource"
    Me.lbldSelectDataSource.Size = New System.Drawing.Size(252, 16)
    Me.lbldSelectDataSource.TabIndex = 68
    Me.lbldSelectDataSource.Text = "Select a data source:"
    '
    'wpConfigDestText
    '
    Me.wpConfigDestText.Controls.Add(Me.GroupBox6)
    Me.wpConfigDestText.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpConfigDestText.IsFinishPage = False
    Me.wpConfigDestText.Location = New System.Drawing.Point(0, 0)
    Me.wpConfigDestText.Name = "wpConfigDestText"
    Me.wpConfigDestText.Size = New System.Drawing.Size(632, 356)
    Me.wpConfigDestText.TabIndex = 5
    '
    'GroupBox6
    '
    Me.GroupBox6.Controls.Add(Me.pbDestinationText)
    Me.GroupBox6.Controls.Add(Me.btnDestTextFileSearch)
    Me.GroupBox6.Controls.Add(Me.txtdTextFilePath)
    Me.GroupBox6.Controls.Add(Me.Label3)
    Me.GroupBox6.Controls.Add(Me.GroupBox7)
    Me.GroupBox6.Controls.Add(Me.txtdStringWrapper)
    Me.GroupBox6.Controls.Add(Me.chkdStringWrappers)
    Me.GroupBox6.Controls.Add(Me.GroupBox8)
    Me.GroupBox6.Controls.Add(Me.GroupBox9)
    Me.GroupBox6.Controls.Add(Me.GroupBox10)
    Me.GroupBox6.Controls.Add(Me.chkdFirstRowColHeaders)
    Me.GroupBox6.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox6.Location = New System.Drawing.Point(12, 8)
    Me.GroupBox6.Name = "GroupBox6"
    Me.GroupBox6.Size = New System.Drawing.Size(608, 205)
    Me.GroupBox6.TabIndex = 20
    Me.GroupBox6.TabStop = False
    Me.GroupBox6.Text = " Destination Text File Definition "
    '
    'btnDestTextFileSearch
    '
    Me.btnDestTextFileSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnDestTextFileSearch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnDestTextFileSearch.Location = New System.Drawing.Point(488, 32)
    Me.btnDestTextFileSearch.Name = "btnDestTextFileSearch"
    Me.btnDestTextFileSearch.Size = New System.Drawing.Size(32, 23)
    Me.btnDestTextFileSearch.TabIndex = 17
    Me.btnDestTextFileSearch.Text = "..."
    '
    'txtdTextFilePath
    '
    Me.txtdTextFilePath.Location = New System.Drawing.Point(48, 32)
    Me.txtdTextFilePath.Name = "txtdTextFilePath"
    Me.txtdTextFilePath.Size = New System.Drawing.Size(432, 21)
    Me.txtdTextFilePath.TabIndex = 16
    Me.txtdTextFilePath.Text = ""
    '
    'Label3
    '
    Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.Location = New System.Drawing.Point(16, 32)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(56, 16)
    Me.Label3.TabIndex = 15
    Me.Label3.Text = "File:"
    '
    'GroupBox7
    '
    Me.GroupBox7.Controls.Add(Me.cbodEncoding)
    Me.GroupBox7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox7.Location = New System.Drawing.Point(124, 112)
    Me.GroupBox7.Name = "GroupBox7"
    Me.GroupBox7.Size = New System.Drawing.Size(128, 72)
    Me.GroupBox7.TabIndex = 7
    Me.GroupBox7.TabStop = False
    Me.GroupBox7.Text = "Text Encoding"
    '
    'cbodEncoding
    '
    Me.cbodEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbodEncoding.Items.AddRange(New Object() {"Default", "ASCII", "UTF7", "UTF8", "Unicode", "BigEndianUnicode", "CodePage1252"})
    Me.cbodEncoding.Location = New System.Drawing.Point(8, 28)
    Me.cbodEncoding.Name = "cbodEncoding"
    Me.cbodEncoding.Size = New System.Drawing.Size(112, 21)
    Me.cbodEncoding.TabIndex = 5
    '
    'txtdStringWrapper
    '
    Me.txtdStringWrapper.Location = New System.Drawing.Point(136, 80)
    Me.txtdStringWrapper.Name = "txtdStringWrapper"
    Me.txtdStringWrapper.Size = New System.Drawing.Size(36, 21)
    Me.txtdStringWrapper.TabIndex = 2
    Me.txtdStringWrapper.Text = ""
    '
    'chkdStringWrappers
    '
    Me.chkdStringWrappers.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.chkdStringWrappers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkdStringWrappers.Location = New System.Drawing.Point(12, 80)
    Me.chkdStringWrappers.Name = "chkdStringWrappers"
    Me.chkdStringWrappers.Size = New System.Drawing.Size(120, 16)
    Me.chkdStringWrappers.TabIndex = 1
    Me.chkdStringWrappers.Text = "Strings wrapped in: "
    '
    'GroupBox8
    '
    Me.GroupBox8.Controls.Add(Me.rdodEOLUNIX)
    Me.GroupBox8.Controls.Add(Me.rdodEOLDOS)
    Me.GroupBox8.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox8.Location = New System.Drawing.Point(12, 112)
    Me.GroupBox8.Name = "GroupBox8"
    Me.GroupBox8.Size = New System.Drawing.Size(104, 72)
    Me.GroupBox8.TabIndex = 3
    Me.GroupBox8.TabStop = False
    Me.GroupBox8.Text = "EOL Markers"
    '
    'rdodEOLUNIX
    '
    Me.rdodEOLUNIX.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdodEOLUNIX.Location = New System.Drawing.Point(12, 40)
    Me.rdodEOLUNIX.Name = "rdodEOLUNIX"
    Me.rdodEOLUNIX.Size = New System.Drawing.Size(80, 20)
    Me.rdodEOLUNIX.TabIndex = 4
    Me.rdodEOLUNIX.Text = "UNIX"
    '
    'rdodEOLDOS
    '
    Me.rdodEOLDOS.Checked = True
    Me.rdodEOLDOS.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdodEOLDOS.Location = New System.Drawing.Point(12, 20)
    Me.rdodEOLDOS.Name = "rdodEOLDOS"
    Me.rdodEOLDOS.Size = New System.Drawing.Size(80, 20)
    Me.rdodEOLDOS.TabIndex = 3
    Me.rdodEOLDOS.TabStop = True
    Me.rdodEOLDOS.Text = "DOS"
    '
    'GroupBox9
    '
    Me.GroupBox9.Controls.Add(Me.txtdOtherDelimiter)
    Me.GroupBox9.Controls.Add(Me.rdodOther)
    Me.GroupBox9.Controls.Add(Me.rdodSpace)
    Me.GroupBox9.Controls.Add(Me.rdodComma)
    Me.GroupBox9.Controls.Add(Me.rdodTab)
    Me.GroupBox9.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox9.Location = New System.Drawing.Point(260, 112)
    Me.GroupBox9.Name = "GroupBox9"
    Me.GroupBox9.Size = New System.Drawing.Size(220, 72)
    Me.GroupBox9.TabIndex = 2
    Me.GroupBox9.TabStop = False
    Me.GroupBox9.Text = "Delimited By..."
    '
    'txtdOtherDelimiter
    '
    Me.txtdOtherDelimiter.Location = New System.Drawing.Point(160, 40)
    Me.txtdOtherDelimiter.Name = "txtdOtherDelimiter"
    Me.txtdOtherDelimiter.Size = New System.Drawing.Size(44, 21)
    Me.txtdOtherDelimiter.TabIndex = 12
    Me.txtdOtherDelimiter.Text = ""
    '
    'rdodOther
    '
    Me.rdodOther.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdodOther.Location = New System.Drawing.Point(92, 44)
    Me.rdodOther.Name = "rdodOther"
    Me.rdodOther.Size = New System.Drawing.Size(64, 16)
    Me.rdodOther.TabIndex = 11
    Me.rdodOther.Text = "Other..."
    '
    'rdodSpace
    '
    Me.rdodSpace.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdodSpace.Location = New System.Drawing.Point(12, 44)
    Me.rdodSpace.Name = "rdodSpace"
    Me.rdodSpace.Size = New System.Drawing.Size(76, 16)
    Me.rdodSpace.TabIndex = 10
    Me.rdodSpace.Text = "Space"
    '
    'rdodComma
    '
    Me.rdodComma.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdodComma.Location = New System.Drawing.Point(92, 24)
    Me.rdodComma.Name = "rdodComma"
    Me.rdodComma.Size = New System.Drawing.Size(68, 16)
    Me.rdodComma.TabIndex = 9
    Me.rdodComma.Text = "Comma"
    '
    'rdodTab
    '
    Me.rdodTab.Checked = True
    Me.rdodTab.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdodTab.Location = New System.Drawing.Point(12, 24)
    Me.rdodTab.Name = "rdodTab"
    Me.rdodTab.Size = New System.Drawing.Size(76, 16)
    Me.rdodTab.TabIndex = 8
    Me.rdodTab.TabStop = True
    Me.rdodTab.Text = "Tab"
    '
    'GroupBox10
    '
    Me.GroupBox10.Controls.Add(Me.rdodFixedWidth)
    Me.GroupBox10.Controls.Add(Me.rdodDelimited)
    Me.GroupBox10.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox10.Location = New System.Drawing.Point(260, 56)
    Me.GroupBox10.Name = "GroupBox10"
    Me.GroupBox10.Size = New System.Drawing.Size(220, 48)
    Me.GroupBox10.TabIndex = 1
    Me.GroupBox10.TabStop = False
    Me.GroupBox10.Text = "Layout Type"
    '
    'rdodFixedWidth
    '
    Me.rdodFixedWidth.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdodFixedWidth.Location = New System.Drawing.Point(92, 28)
    Me.rdodFixedWidth.Name = "rdodFixedWidth"
    Me.rdodFixedWidth.Size = New System.Drawing.Size(88, 16)
    Me.rdodFixedWidth.TabIndex = 7
    Me.rdodFixedWidth.Text = "Fixed Width"
    '
    'rdodDelimited
    '
    Me.rdodDelimited.Checked = True
    Me.rdodDelimited.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.rdodDelimited.Location = New System.Drawing.Point(12, 28)
    Me.rdodDelimited.Name = "rdodDelimited"
    Me.rdodDelimited.Size = New System.Drawing.Size(76, 16)
    Me.rdodDelimited.TabIndex = 6
    Me.rdodDelimited.TabStop = True
    Me.rdodDelimited.Text = "Delimited"
    '
    'chkdFirstRowColHeaders
    '
    Me.chkdFirstRowColHeaders.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.chkdFirstRowColHeaders.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkdFirstRowColHeaders.Location = New System.Drawing.Point(12, 64)
    Me.chkdFirstRowColHeaders.Name = "chkdFirstRowColHeaders"
    Me.chkdFirstRowColHeaders.Size = New System.Drawing.Size(176, 16)
    Me.chkdFirstRowColHeaders.TabIndex = 0
    Me.chkdFirstRowColHeaders.Text = "First row column headers"
    '
    'wpDestColumnLayout
    '
    Me.wpDestColumnLayout.Controls.Add(Me.btnDestValidateMapping)
    Me.wpDestColumnLayout.Controls.Add(Me.Panel2)
    Me.wpDestColumnLayout.Controls.Add(Me.Label29)
    Me.wpDestColumnLayout.Controls.Add(Me.btnDestColumnWrapper)
    Me.wpDestColumnLayout.Controls.Add(Me.DestColumnLayoutContainer)
    Me.wpDestColumnLayout.Controls.Add(Me.Label30)
    Me.wpDestColumnLayout.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpDestColumnLayout.IsFinishPage = False
    Me.wpDestColumnLayout.Location = New System.Drawing.Point(0, 0)
    Me.wpDestColumnLayout.Name = "wpDestColumnLayout"
    Me.wpDestColumnLayout.Size = New System.Drawing.Size(632, 356)
    Me.wpDestColumnLayout.TabIndex = 12
    '
    'btnDestValidateMapping
    '
    Me.btnDestValidateMapping.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnDestValidateMapping.Location = New System.Drawing.Point(508, 60)
    Me.btnDestValidateMapping.Name = "btnDestValidateMapping"
    Me.btnDestValidateMapping.Size = New System.Drawing.Size(112, 24)
    Me.btnDestValidateMapping.TabIndex = 21
    Me.btnDestValidateMapping.Text = "Validate mapping"
    '
    'Panel2
    '
    Me.Panel2.Controls.Add(Me.btndImportFromDB)
    Me.Panel2.Controls.Add(Me.btndColumnOrder)
    Me.Panel2.Controls.Add(Me.btndPrintGrid)
    Me.Panel2.Controls.Add(Me.btndClearFields)
    Me.Panel2.Controls.Add(Me.btndSaveToRepository)
    Me.Panel2.Controls.Add(Me.btndLoadFromRepository)
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel2.Location = New System.Drawing.Point(0, 0)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(632, 38)
    Me.Panel2.TabIndex = 20
    '
    'btndImportFromDB
    '
    Me.btndImportFromDB.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btndImportFromDB.Location = New System.Drawing.Point(264, 8)
    Me.btndImportFromDB.Name = "btndImportFromDB"
    Me.btndImportFromDB.Size = New System.Drawing.Size(92, 23)
    Me.btndImportFromDB.TabIndex = 2
    Me.btndImportFromDB.Text = "Import Wizard"
    '
    'btndColumnOrder
    '
    Me.btndColumnOrder.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btndColumnOrder.Location = New System.Drawing.Point(460, 8)
    Me.btndColumnOrder.Name = "btndColumnOrder"
    Me.btndColumnOrder.Size = New System.Drawing.Size(48, 23)
    Me.btndColumnOrder.TabIndex = 4
    Me.btndColumnOrder.Text = "Order"
    '
    'btndPrintGrid
    '
    Me.btndPrintGrid.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btndPrintGrid.Location = New System.Drawing.Point(572, 8)
    Me.btndPrintGrid.Name = "btndPrintGrid"
    Me.btndPrintGrid.Size = New System.Drawing.Size(48, 23)
    Me.btndPrintGrid.TabIndex = 6
    Me.btndPrintGrid.Text = "Print"
    '
    'btndClearFields
    '
    Me.btndClearFields.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btndClearFields.Location = New System.Drawing.Point(516, 8)
    Me.btndClearFields.Name = "btndClearFields"
    Me.btndClearFields.Size = New System.Drawing.Size(48, 23)
    Me.btndClearFields.TabIndex = 5
    Me.btndClearFields.Text = "Clear"
    '
    'btndSaveToRepository
    '
    Me.btndSaveToRepository.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btndSaveToRepository.Location = New System.Drawing.Point(132, 8)
    Me.btndSaveToRepository.Name = "btndSaveToRepository"
    Me.btndSaveToRepository.Size = New System.Drawing.Size(108, 23)
    Me.btndSaveToRepository.TabIndex = 1
    Me.btndSaveToRepository.Text = "Save to repository"
    '
    'btndLoadFromRepository
    '
    Me.btndLoadFromRepository.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btndLoadFromRepository.Location = New System.Drawing.Point(12, 8)
    Me.btndLoadFromRepository.Name = "btndLoadFromRepository"
    Me.btndLoadFromRepository.Size = New System.Drawing.Size(112, 23)
    Me.btndLoadFromRepository.TabIndex = 0
    Me.btndLoadFromRepository.Text = "Load from repository"
    '
    'Label29
    '
    Me.Label29.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label29.Location = New System.Drawing.Point(12, 40)
    Me.Label29.Name = "Label29"
    Me.Label29.Size = New System.Drawing.Size(612, 16)
    Me.Label29.TabIndex = 18
    Me.Label29.Text = "Destination Column Layout"
    '
    'btnDestColumnWrapper
    '
    Me.btnDestColumnWrapper.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnDestColumnWrapper.Location = New System.Drawing.Point(16, 328)
    Me.btnDestColumnWrapper.Name = "btnDestColumnWrapper"
    Me.btnDestColumnWrapper.Size = New System.Drawing.Size(144, 24)
    Me.btnDestColumnWrapper.TabIndex = 17
    Me.btnDestColumnWrapper.Text = "Column Wrapper Utility"
    '
    'DestColumnLayoutContainer
    '
    Me.DestColumnLayoutContainer.Location = New System.Drawing.Point(12, 100)
    Me.DestColumnLayoutContainer.Name = "DestColumnLayoutContainer"
    Me.DestColumnLayoutContainer.Size = New System.Drawing.Size(608, 220)
    Me.DestColumnLayoutContainer.TabIndex = 16
    '
    'Label30
    '
    Me.Label30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label30.Location = New System.Drawing.Point(12, 56)
    Me.Label30.Name = "Label30"
    Me.Label30.Size = New System.Drawing.Size(492, 44)
    Me.Label30.TabIndex = 19
    Me.Label30.Text = "The Quick copy wizard copies the data by position, so you must ensure that the column layout between source and destination are the same in both type and position, however the column names can be different."
    '
    'wpCreateTable
    '
    Me.wpCreateTable.Controls.Add(Me.Label23)
    Me.wpCreateTable.Controls.Add(Me.GroupBox11)
    Me.wpCreateTable.Controls.Add(Me.btnExecuteNow)
    Me.wpCreateTable.Controls.Add(Me.btnGenerateStatement)
    Me.wpCreateTable.Controls.Add(Me.txtSQL)
    Me.wpCreateTable.Controls.Add(Me.Label22)
    Me.wpCreateTable.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpCreateTable.IsFinishPage = False
    Me.wpCreateTable.Location = New System.Drawing.Point(0, 0)
    Me.wpCreateTable.Name = "wpCreateTable"
    Me.wpCreateTable.Size = New System.Drawing.Size(632, 356)
    Me.wpCreateTable.TabIndex = 6
    '
    'Label23
    '
    Me.Label23.Location = New System.Drawing.Point(16, 4)
    Me.Label23.Name = "Label23"
    Me.Label23.Size = New System.Drawing.Size(600, 32)
    Me.Label23.TabIndex = 21
    Me.Label23.Text = "If your destination database table does not currently exist, please use the Generate CREATE TABLE button below to build the statement that will create the destination database table.  "
    '
    'GroupBox11
    '
    Me.GroupBox11.BackColor = System.Drawing.SystemColors.Control
    Me.GroupBox11.Controls.Add(Me.Label21)
    Me.GroupBox11.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.GroupBox11.Location = New System.Drawing.Point(456, 100)
    Me.GroupBox11.Name = "GroupBox11"
    Me.GroupBox11.Size = New System.Drawing.Size(160, 128)
    Me.GroupBox11.TabIndex = 17
    Me.GroupBox11.TabStop = False
    Me.GroupBox11.Text = "Note:"
    '
    'Label21
    '
    Me.Label21.Location = New System.Drawing.Point(8, 24)
    Me.Label21.Name = "Label21"
    Me.Label21.Size = New System.Drawing.Size(144, 96)
    Me.Label21.TabIndex = 0
    Me.Label21.Text = "Once you generate the create table statement, you can modify it to fit your specific needs.  Then, to build the table now, click the Execute Now button!"
    '
    'btnExecuteNow
    '
    Me.btnExecuteNow.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnExecuteNow.Location = New System.Drawing.Point(456, 240)
    Me.btnExecuteNow.Name = "btnExecuteNow"
    Me.btnExecuteNow.Size = New System.Drawing.Size(160, 23)
    Me.btnExecuteNow.TabIndex = 20
    Me.btnExecuteNow.Text = "Execute Now"
    '
    'btnGenerateStatement
    '
    Me.btnGenerateStatement.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnGenerateStatement.Location = New System.Drawing.Point(456, 60)
    Me.btnGenerateStatement.Name = "btnGenerateStatement"
    Me.btnGenerateStatement.Size = New System.Drawing.Size(160, 23)
    Me.btnGenerateStatement.TabIndex = 19
    Me.btnGenerateStatement.Text = "Generate CREATE TABLE"
    '
    'txtSQL
    '
    Me.txtSQL.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtSQL.Location = New System.Drawing.Point(16, 60)
    Me.txtSQL.MaxLength = 512000
    Me.txtSQL.Multiline = True
    Me.txtSQL.Name = "txtSQL"
    Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.txtSQL.Size = New System.Drawing.Size(424, 280)
    Me.txtSQL.TabIndex = 18
    Me.txtSQL.Text = ""
    Me.txtSQL.WordWrap = False
    '
    'Label22
    '
    Me.Label22.Location = New System.Drawing.Point(16, 44)
    Me.Label22.Name = "Label22"
    Me.Label22.Size = New System.Drawing.Size(400, 16)
    Me.Label22.TabIndex = 16
    Me.Label22.Text = "Create destination create table statement:"
    '
    'wpDestPostSQL
    '
    Me.wpDestPostSQL.Controls.Add(Me.btnPostRunSQLValidate)
    Me.wpDestPostSQL.Controls.Add(Me.txtDestDbPostRunSQL)
    Me.wpDestPostSQL.Controls.Add(Me.Label25)
    Me.wpDestPostSQL.Controls.Add(Me.Label24)
    Me.wpDestPostSQL.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpDestPostSQL.IsFinishPage = False
    Me.wpDestPostSQL.Location = New System.Drawing.Point(0, 0)
    Me.wpDestPostSQL.Name = "wpDestPostSQL"
    Me.wpDestPostSQL.Size = New System.Drawing.Size(632, 356)
    Me.wpDestPostSQL.TabIndex = 7
    '
    'btnPostRunSQLValidate
    '
    Me.btnPostRunSQLValidate.FlatStyle = System.Windows.Forms.FlatStyle.System
    Me.btnPostRunSQLValidate.Location = New System.Drawing.Point(556, 60)
    Me.btnPostRunSQLValidate.Name = "btnPostRunSQLValidate"
    Me.btnPostRunSQLValidate.Size = New System.Drawing.Size(60, 23)
    Me.btnPostRunSQLValidate.TabIndex = 6
    Me.btnPostRunSQLValidate.Text = "Validate"
    '
    'txtDestDbPostRunSQL
    '
    Me.txtDestDbPostRunSQL.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtDestDbPostRunSQL.Location = New System.Drawing.Point(16, 84)
    Me.txtDestDbPostRunSQL.Multiline = True
    Me.txtDestDbPostRunSQL.Name = "txtDestDbPostRunSQL"
    Me.txtDestDbPostRunSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.txtDestDbPostRunSQL.Size = New System.Drawing.Size(600, 260)
    Me.txtDestDbPostRunSQL.TabIndex = 5
    Me.txtDestDbPostRunSQL.Text = ""
    Me.txtDestDbPostRunSQL.WordWrap = False
    '
    'Label25
    '
    Me.Label25.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label25.Location = New System.Drawing.Point(16, 10)
    Me.Label25.Name = "Label25"
    Me.Label25.Size = New System.Drawing.Size(528, 24)
    Me.Label25.TabIndex = 3
    Me.Label25.Text = "Destination Database - Post-run SQL"
    '
    'Label24
    '
    Me.Label24.Location = New System.Drawing.Point(16, 34)
    Me.Label24.Name = "Label24"
    Me.Label24.Size = New System.Drawing.Size(528, 56)
    Me.Label24.TabIndex = 4
    Me.Label24.Text = "This option allows you to run a SQL query or script on the Destination database after running the copy process.  For example; to call a stored procedure, or some SQL to create indexes, etc..  To run this SQL, simply enter it or paste it in the window below."
    '
    'wpFinalOptions
    '
    Me.wpFinalOptions.Controls.Add(Me.GroupBox12)
    Me.wpFinalOptions.Dock = System.Windows.Forms.DockStyle.Fill
    Me.wpFinalOptions.IsFinishPage = True
    Me.wpFinalOptions.Location = New System.Drawing.Point(0, 0)
    Me.wpFinalOptions.Name = "wpFinalOptions"
    Me.wpFinalOptions.Size = New System.Drawing.Size(632, 356)
    Me.wpFinalOptions.TabIndex = 8
    '
    'GroupBox12
    '
    Me.GroupBox12.Controls.Add(Me.chkTrimSpaces)
    Me.GroupBox12.Controls.Add(Me.chkAbortJobOnFailure)
    Me.GroupBox12.Controls.Add(Me.chkDropFinalOutputEachTime)
    Me.GroupBox12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox12.Location = New System.Drawing.Point(16, 12)
    Me.GroupBox12.Name = "GroupBox12"
    Me.GroupBox12.Size = New System.Drawing.Size(600, 124)
    Me.GroupBox12.TabIndex = 0
    Me.GroupBox12.TabStop = False
    Me.GroupBox12.Text = " Options "
    '
    'chkTrimSpaces
    '
    Me.chkTrimSpaces.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkTrimSpaces.Location = New System.Drawing.Point(20, 80)
    Me.chkTrimSpaces.Name = "chkTrimSpaces"
    Me.chkTrimSpaces.Size = New System.Drawing.Size(512, 24)
    Me.chkTrimSpaces.TabIndex = 2
    Me.chkTrimSpaces.Text = "Automatically trim spaces from source column data (slower)"
    '
    'chkAbortJobOnFailure
    '
    Me.chkAbortJobOnFailure.Checked = True
    Me.chkAbortJobOnFailure.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkAbortJobOnFailure.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkAbortJobOnFailure.Location = New System.Drawing.Point(20, 56)
    Me.chkAbortJobOnFailure.Name = "chkAbortJobOnFailure"
    Me.chkAbortJobOnFailure.Size = New System.Drawing.Size(512, 24)
    Me.chkAbortJobOnFailure.TabIndex = 1
    Me.chkAbortJobOnFailure.Text = "Abort job on failure"
    '
    'chkDropFinalOutputEachTime
    '
    Me.chkDropFinalOutputEachTime.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkDropFinalOutputEachTime.Location = New System.Drawing.Point(20, 32)
    Me.chkDropFinalOutputEachTime.Name = "chkDropFinalOutputEachTime"
    Me.chkDropFinalOutputEachTime.Size = New System.Drawing.Size(512, 24)
    Me.chkDropFinalOutputEachTime.TabIndex = 0
    Me.chkDropFinalOutputEachTime.Text = "Run DROP TABLE and CREATE TABLE statements each time this job runs"
    '
    'lvSourceObjectsCombo
    '
    Me.lvSourceObjectsCombo.ImageList = Me.ImageList1
    ValueListItem1.DataValue = ".NET Data Provider"
    ValueListItem1.DisplayText = ".NET Data Provider"
    ValueListItem1.Tag = "PROV"
    ValueListItem2.DataValue = "MS SQL Server"
    ValueListItem2.DisplayText = "MS SQL Server"
    ValueListItem2.Tag = "MSSQLBulk"
    ValueListItem3.DataValue = "OLEDB"
    ValueListItem3.DisplayText = "OLEDB"
    ValueListItem3.Tag = "OLEDB"
    ValueListItem4.DataValue = "ODBC"
    ValueListItem4.DisplayText = "ODBC"
    ValueListItem4.Tag = "ODBC"
    ValueListItem5.DataValue = "Text File"
    ValueListItem5.DisplayText = "Text File"
    ValueListItem5.Tag = "Text"
    ValueListItem6.DataValue = "Excel"
    ValueListItem6.DisplayText = "Excel"
    ValueListItem6.Tag = "EXCEL"
    ValueListItem7.DataValue = "MS Access"
    ValueListItem7.DisplayText = "MS Access"
    ValueListItem7.Tag = "ACCESS"
    Me.lvSourceObjectsCombo.Items.Add(ValueListItem1)
    Me.lvSourceObjectsCombo.Items.Add(ValueListItem2)
    Me.lvSourceObjectsCombo.Items.Add(ValueListItem3)
    Me.lvSourceObjectsCombo.Items.Add(ValueListItem4)
    Me.lvSourceObjectsCombo.Items.Add(ValueListItem5)
    Me.lvSourceObjectsCombo.Items.Add(ValueListItem6)
    Me.lvSourceObjectsCombo.Items.Add(ValueListItem7)
    Me.lvSourceObjectsCombo.Location = New System.Drawing.Point(160, 140)
    Me.lvSourceObjectsCombo.Name = "lvSourceObjectsCombo"
    Me.lvSourceObjectsCombo.Size = New System.Drawing.Size(180, 22)
    Me.lvSourceObjectsCombo.TabIndex = 6
    '
    'ImageList1
    '
    Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
    Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
    '
    'lvDestinationObjectsCombo
    '
    Me.lvDestinationObjectsCombo.ImageList = Me.ImageList1
    ValueListItem8.DataValue = ".NET Data Provider"
    ValueListItem8.DisplayText = ".NET Data Provider"
    ValueListItem8.Tag = "PROV"
    ValueListItem9.DataValue = "MS SQL Server"
    ValueListItem9.DisplayText = "MS SQL Server"
    ValueListItem9.Tag = "MSSQLBulk"
    ValueListItem10.DataValue = "OLEDB"
    ValueListItem10.DisplayText = "OLEDB"
    ValueListItem10.Tag = "OLEDB"
    ValueListItem11.DataValue = "ODBC"
    ValueListItem11.DisplayText = "ODBC"
    ValueListItem11.Tag = "ODBC"
    ValueListItem12.DataValue = "Text File"
    ValueListItem12.DisplayText = "Text File"
    ValueListItem12.Tag = "Text"
    ValueListItem13.DataValue = "Excel"
    ValueListItem13.DisplayText = "Excel"
    ValueListItem13.Tag = "EXCEL"
    ValueListItem14.DataValue = "MS Access"
    ValueListItem14.DisplayText = "MS Access"
    ValueListItem14.Tag = "ACCESS"
    Me.lvDestinationObjectsCombo.Items.Add(ValueListItem8)
    Me.lvDestinationObjectsCombo.Items.Add(ValueListItem9)
    Me.lvDestinationObjectsCombo.Items.Add(ValueListItem10)
    Me.lvDestinationObjectsCombo.Items.Add(ValueListItem11)
    Me.lvDestinationObjectsCombo.Items.Add(ValueListItem12)
    Me.lvDestinationObjectsCombo.Items.Add(ValueListItem13)
    Me.lvDestinationObjectsCombo.Items.Add(ValueListItem14)
    Me.lvDestinationObjectsCombo.Location = New System.Drawing.Point(396, 140)
    Me.lvDestinationObjectsCombo.Name = "lvDestinationObjectsCombo"
    Me.lvDestinationObjectsCombo.Size = New System.Drawing.Size(180, 22)
    Me.lvDestinationObjectsCombo.TabIndex = 7
    Me.lvDestinationObjectsCombo.Text = Nothing
    '
    'Label12
    '
    Me.Label12.Location = New System.Drawing.Point(152, 76)
    Me.Label12.Name = "Label12"
    Me.Label12.Size = New System.Drawing.Size(468, 32)
    Me.Label12.TabIndex = 8
    Me.Label12.Text = "Select the source and destination data objects you would like to use to access your data."
    '
    'tbSmallIcons
    '
    Me.tbSmallIcons.ImageSize = New System.Drawing.Size(48, 48)
    Me.tbSmallIcons.ImageStream = CType(resources.GetObject("tbSmallIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.tbSmallIcons.TransparentColor = System.Drawing.Color.Transparent
    '
    'pbSourceDb
    '
    Me.pbSourceDb.Location = New System.Drawing.Point(564, 8)
    Me.pbSourceDb.Name = "pbSourceDb"
    Me.pbSourceDb.Size = New System.Drawing.Size(48, 48)
    Me.pbSourceDb.TabIndex = 60
    Me.pbSourceDb.TabStop = False
    '
    'pbSourceText
    '
    Me.pbSourceText.Location = New System.Drawing.Point(540, 32)
    Me.pbSourceText.Name = "pbSourceText"
    Me.pbSourceText.Size = New System.Drawing.Size(48, 48)
    Me.pbSourceText.TabIndex = 61
    Me.pbSourceText.TabStop = False
    '
    'pbDestinationDb
    '
    Me.pbDestinationDb.Location = New System.Drawing.Point(564, 12)
    Me.pbDestinationDb.Name = "pbDestinationDb"
    Me.pbDestinationDb.Size = New System.Drawing.Size(48, 48)
    Me.pbDestinationDb.TabIndex = 82
    Me.pbDestinationDb.TabStop = False
    '
    'pbDestinationText
    '
    Me.pbDestinationText.Location = New System.Drawing.Point(544, 28)
    Me.pbDestinationText.Name = "pbDestinationText"
    Me.pbDestinationText.Size = New System.Drawing.Size(48, 48)
    Me.pbDestinationText.TabIndex = 61
    Me.pbDestinationText.TabStop = False
    '
    'FastCopyWizard
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(632, 476)
    Me.Controls.Add(Me.Wizard1)
    Me.Controls.Add(Me.Header1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FastCopyWizard"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Quick Copy Wizard"
    Me.Wizard1.ResumeLayout(False)
    Me.wpSelectFromTo.ResumeLayout(False)
    Me.wpConfigSourceDb.ResumeLayout(False)
    Me.wpConfigSourceText.ResumeLayout(False)
    CType(Me.DefineGrid, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox5.ResumeLayout(False)
    Me.GroupBox4.ResumeLayout(False)
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBox2.ResumeLayout(False)
    Me.wpColumnLayout.ResumeLayout(False)
    Me.Panel3.ResumeLayout(False)
    Me.wpSourceDBQuery.ResumeLayout(False)
    Me.wpSourcePreSQL.ResumeLayout(False)
    Me.wpConfigDestDb.ResumeLayout(False)
    Me.wpConfigDestText.ResumeLayout(False)
    Me.GroupBox6.ResumeLayout(False)
    Me.GroupBox7.ResumeLayout(False)
    Me.GroupBox8.ResumeLayout(False)
    Me.GroupBox9.ResumeLayout(False)
    Me.GroupBox10.ResumeLayout(False)
    Me.wpDestColumnLayout.ResumeLayout(False)
    Me.Panel2.ResumeLayout(False)
    Me.wpCreateTable.ResumeLayout(False)
    Me.GroupBox11.ResumeLayout(False)
    Me.wpDestPostSQL.ResumeLayout(False)
    Me.wpFinalOptions.ResumeLayout(False)
    Me.GroupBox12.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
End Namespace
