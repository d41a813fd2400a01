Partial Class NetezzaBulkWizard
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NetezzaBulkWizard))
        Dim Document1 As ActiproSoftware.SyntaxEditor.Document = New ActiproSoftware.SyntaxEditor.Document
        Dim Document2 As ActiproSoftware.SyntaxEditor.Document = New ActiproSoftware.SyntaxEditor.Document
        Me.Header1 = New VIS.Gui.Wizard.Header()
        Me.Wizard1 = New VIS.Gui.Wizard.Wizard()
        Me.WizardPage1 = New VIS.Gui.Wizard.WizardPage()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtCommandTimeout = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.btnDSNList = New System.Windows.Forms.Button()
        Me.cboDSNList = New System.Windows.Forms.TextBox()
        Me.lblConnectionInfo = New System.Windows.Forms.Label()
        Me.txtOtherConnectStringParams = New System.Windows.Forms.TextBox()
        Me.lblOther = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.txtCatalog = New System.Windows.Forms.TextBox()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.lblCatalog = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.lblSelectDataSource = New System.Windows.Forms.Label()
        Me.WizardPage2 = New VIS.Gui.Wizard.WizardPage()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.txtTableName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboLoadType = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.btnGetControlFile = New System.Windows.Forms.Button()
        Me.txtControlFileName = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnGetNZLoadPath = New System.Windows.Forms.Button()
        Me.txtNZLoadPath = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.WizardPage3 = New VIS.Gui.Wizard.WizardPage()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.txtMaxErrors = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtBadFile = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtLogFile = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnGetLoggingFolder = New System.Windows.Forms.Button()
        Me.txtOutputDirectory = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.WizardPage4 = New VIS.Gui.Wizard.WizardPage()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.chkRequireQuotes = New System.Windows.Forms.CheckBox()
        Me.cboQuotedValue = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtTimeDelimiter = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cboTimeStyles = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtDateTimeFormat = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.cboDateStyle = New System.Windows.Forms.ComboBox()
        Me.txtDateDelimiter = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtDecimalDelimiter = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtFieldDelimiter = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnGetLoadFilePath = New System.Windows.Forms.Button()
        Me.txtLoadFileName = New System.Windows.Forms.TextBox()
        Me.lblLoadFilePath = New System.Windows.Forms.Label()
        Me.WizardPage5 = New VIS.Gui.Wizard.WizardPage()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.txtY2Base = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtSocketBufferSize = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtSkipRows = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtNullValue = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtMaxRows = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.chkFillRecord = New System.Windows.Forms.CheckBox()
        Me.chkUseEscapeChar = New System.Windows.Forms.CheckBox()
        Me.chkTruncString = New System.Windows.Forms.CheckBox()
        Me.chkIgnoreZeroByte = New System.Windows.Forms.CheckBox()
        Me.chkCtrlCharacters = New System.Windows.Forms.CheckBox()
        Me.chkCRInString = New System.Windows.Forms.CheckBox()
        Me.cboEncoding = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cboBoolStyle = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.WizardPage6 = New VIS.Gui.Wizard.WizardPage()
        Me.txtSQLPre = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.llExpandPreSQL = New System.Windows.Forms.LinkLabel()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.wpFinishPage = New VIS.Gui.Wizard.WizardPage()
        Me.txtSQLPost = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.llExpandPostSQL = New System.Windows.Forms.LinkLabel()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New LanraTor.ToolTip()
        Me.Wizard1.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        Me.WizardPage2.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        Me.WizardPage4.SuspendLayout()
        Me.WizardPage5.SuspendLayout()
        Me.WizardPage6.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.wpFinishPage.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Header1
        '
        Me.Header1.BackColor = System.Drawing.SystemColors.Control
        Me.Header1.CausesValidation = False
        Me.Header1.Description = "This wizard will walk you through setting up your Netezza™ bulk load object"
        Me.Header1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Header1.Image = CType(resources.GetObject("Header1.Image"), System.Drawing.Image)
        Me.Header1.Location = New System.Drawing.Point(0, 0)
        Me.Header1.Name = "Header1"
        Me.Header1.Size = New System.Drawing.Size(679, 62)
        Me.Header1.TabIndex = 0
        Me.Header1.Title = "Netezza™ Bulk Loader Wizard"
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.WizardPage1)
        Me.Wizard1.Controls.Add(Me.WizardPage2)
        Me.Wizard1.Controls.Add(Me.WizardPage3)
        Me.Wizard1.Controls.Add(Me.WizardPage4)
        Me.Wizard1.Controls.Add(Me.WizardPage5)
        Me.Wizard1.Controls.Add(Me.WizardPage6)
        Me.Wizard1.Controls.Add(Me.wpFinishPage)
        Me.Wizard1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Wizard1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard1.Location = New System.Drawing.Point(165, 62)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Pages.AddRange(New VIS.Gui.Wizard.WizardPage() {Me.WizardPage1, Me.WizardPage2, Me.WizardPage3, Me.WizardPage4, Me.WizardPage5, Me.WizardPage6, Me.wpFinishPage})
        Me.Wizard1.Size = New System.Drawing.Size(514, 400)
        Me.Wizard1.TabIndex = 1
        '
        'WizardPage1
        '
        Me.WizardPage1.Controls.Add(Me.Label35)
        Me.WizardPage1.Controls.Add(Me.Label7)
        Me.WizardPage1.Controls.Add(Me.txtCommandTimeout)
        Me.WizardPage1.Controls.Add(Me.Label6)
        Me.WizardPage1.Controls.Add(Me.txtPort)
        Me.WizardPage1.Controls.Add(Me.lblFilter)
        Me.WizardPage1.Controls.Add(Me.btnDSNList)
        Me.WizardPage1.Controls.Add(Me.cboDSNList)
        Me.WizardPage1.Controls.Add(Me.lblConnectionInfo)
        Me.WizardPage1.Controls.Add(Me.txtOtherConnectStringParams)
        Me.WizardPage1.Controls.Add(Me.lblOther)
        Me.WizardPage1.Controls.Add(Me.txtServer)
        Me.WizardPage1.Controls.Add(Me.txtCatalog)
        Me.WizardPage1.Controls.Add(Me.lblServer)
        Me.WizardPage1.Controls.Add(Me.lblCatalog)
        Me.WizardPage1.Controls.Add(Me.txtPassword)
        Me.WizardPage1.Controls.Add(Me.txtUserName)
        Me.WizardPage1.Controls.Add(Me.lblPassword)
        Me.WizardPage1.Controls.Add(Me.lblUserName)
        Me.WizardPage1.Controls.Add(Me.lblSelectDataSource)
        Me.WizardPage1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPage1.IsFinishPage = False
        Me.WizardPage1.Location = New System.Drawing.Point(0, 0)
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.Size = New System.Drawing.Size(514, 352)
        Me.WizardPage1.TabIndex = 1
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.ForeColor = System.Drawing.Color.Silver
        Me.Label35.Location = New System.Drawing.Point(491, 54)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(12, 13)
        Me.Label35.TabIndex = 79
        Me.Label35.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label35, "The Netezza bulk load object has the capability to run" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Pre and Post SQL s" & _
                "tatements, which are executed using" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the OleDb driver")
        Me.ToolTip1.SetToolTipTitle(Me.Label35, "Why do I need the OleDb driver for Bulk Loading?")
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.ForeColor = System.Drawing.Color.Silver
        Me.Label7.Location = New System.Drawing.Point(169, 198)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 13)
        Me.Label7.TabIndex = 78
        Me.Label7.Text = "seconds"
        '
        'txtCommandTimeout
        '
        Me.txtCommandTimeout.Location = New System.Drawing.Point(122, 194)
        Me.txtCommandTimeout.MaxLength = 255
        Me.txtCommandTimeout.Name = "txtCommandTimeout"
        Me.txtCommandTimeout.Size = New System.Drawing.Size(43, 21)
        Me.txtCommandTimeout.TabIndex = 6
        Me.txtCommandTimeout.Text = "1800"
        Me.txtCommandTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(17, 198)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(102, 13)
        Me.Label6.TabIndex = 77
        Me.Label6.Text = "Command Timeout: "
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(122, 114)
        Me.txtPort.MaxLength = 255
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(364, 21)
        Me.txtPort.TabIndex = 3
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.BackColor = System.Drawing.Color.Transparent
        Me.lblFilter.Location = New System.Drawing.Point(17, 118)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(31, 13)
        Me.lblFilter.TabIndex = 72
        Me.lblFilter.Text = "Port:"
        '
        'btnDSNList
        '
        Me.btnDSNList.Location = New System.Drawing.Point(458, 49)
        Me.btnDSNList.Name = "btnDSNList"
        Me.btnDSNList.Size = New System.Drawing.Size(28, 21)
        Me.btnDSNList.TabIndex = 1
        Me.btnDSNList.Text = "..."
        '
        'cboDSNList
        '
        Me.cboDSNList.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDSNList.Location = New System.Drawing.Point(122, 50)
        Me.cboDSNList.Name = "cboDSNList"
        Me.cboDSNList.Size = New System.Drawing.Size(330, 21)
        Me.cboDSNList.TabIndex = 0
        Me.cboDSNList.Text = "NZLOAD"
        Me.cboDSNList.WordWrap = False
        '
        'lblConnectionInfo
        '
        Me.lblConnectionInfo.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConnectionInfo.Location = New System.Drawing.Point(17, 17)
        Me.lblConnectionInfo.Name = "lblConnectionInfo"
        Me.lblConnectionInfo.Size = New System.Drawing.Size(260, 20)
        Me.lblConnectionInfo.TabIndex = 71
        Me.lblConnectionInfo.Text = "Connection Information: "
        '
        'txtOtherConnectStringParams
        '
        Me.txtOtherConnectStringParams.Location = New System.Drawing.Point(122, 167)
        Me.txtOtherConnectStringParams.MaxLength = 255
        Me.txtOtherConnectStringParams.Name = "txtOtherConnectStringParams"
        Me.txtOtherConnectStringParams.Size = New System.Drawing.Size(364, 21)
        Me.txtOtherConnectStringParams.TabIndex = 5
        '
        'lblOther
        '
        Me.lblOther.AutoSize = True
        Me.lblOther.BackColor = System.Drawing.Color.Transparent
        Me.lblOther.Location = New System.Drawing.Point(17, 171)
        Me.lblOther.Name = "lblOther"
        Me.lblOther.Size = New System.Drawing.Size(77, 13)
        Me.lblOther.TabIndex = 70
        Me.lblOther.Text = "Other Params:"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(122, 88)
        Me.txtServer.MaxLength = 255
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(364, 21)
        Me.txtServer.TabIndex = 2
        '
        'txtCatalog
        '
        Me.txtCatalog.Location = New System.Drawing.Point(122, 140)
        Me.txtCatalog.MaxLength = 255
        Me.txtCatalog.Name = "txtCatalog"
        Me.txtCatalog.Size = New System.Drawing.Size(364, 21)
        Me.txtCatalog.TabIndex = 4
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.BackColor = System.Drawing.Color.Transparent
        Me.lblServer.Location = New System.Drawing.Point(17, 92)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(43, 13)
        Me.lblServer.TabIndex = 69
        Me.lblServer.Text = "Server:"
        '
        'lblCatalog
        '
        Me.lblCatalog.AutoSize = True
        Me.lblCatalog.BackColor = System.Drawing.Color.Transparent
        Me.lblCatalog.Location = New System.Drawing.Point(17, 144)
        Me.lblCatalog.Name = "lblCatalog"
        Me.lblCatalog.Size = New System.Drawing.Size(60, 13)
        Me.lblCatalog.TabIndex = 68
        Me.lblCatalog.Text = "Database: "
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(122, 264)
        Me.txtPassword.MaxLength = 255
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(364, 21)
        Me.txtPassword.TabIndex = 8
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(122, 238)
        Me.txtUserName.MaxLength = 255
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(364, 21)
        Me.txtUserName.TabIndex = 7
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.BackColor = System.Drawing.Color.Transparent
        Me.lblPassword.Location = New System.Drawing.Point(17, 268)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(57, 13)
        Me.lblPassword.TabIndex = 67
        Me.lblPassword.Text = "Password:"
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.BackColor = System.Drawing.Color.Transparent
        Me.lblUserName.Location = New System.Drawing.Point(17, 242)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(33, 13)
        Me.lblUserName.TabIndex = 66
        Me.lblUserName.Text = "User:"
        '
        'lblSelectDataSource
        '
        Me.lblSelectDataSource.AutoSize = True
        Me.lblSelectDataSource.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectDataSource.Location = New System.Drawing.Point(17, 54)
        Me.lblSelectDataSource.Name = "lblSelectDataSource"
        Me.lblSelectDataSource.Size = New System.Drawing.Size(72, 13)
        Me.lblSelectDataSource.TabIndex = 65
        Me.lblSelectDataSource.Text = "OleDb Driver:"
        '
        'WizardPage2
        '
        Me.WizardPage2.Controls.Add(Me.Label54)
        Me.WizardPage2.Controls.Add(Me.Label53)
        Me.WizardPage2.Controls.Add(Me.Label41)
        Me.WizardPage2.Controls.Add(Me.Label40)
        Me.WizardPage2.Controls.Add(Me.txtTableName)
        Me.WizardPage2.Controls.Add(Me.Label2)
        Me.WizardPage2.Controls.Add(Me.cboLoadType)
        Me.WizardPage2.Controls.Add(Me.Label24)
        Me.WizardPage2.Controls.Add(Me.btnGetControlFile)
        Me.WizardPage2.Controls.Add(Me.txtControlFileName)
        Me.WizardPage2.Controls.Add(Me.Label8)
        Me.WizardPage2.Controls.Add(Me.btnGetNZLoadPath)
        Me.WizardPage2.Controls.Add(Me.txtNZLoadPath)
        Me.WizardPage2.Controls.Add(Me.Label9)
        Me.WizardPage2.Controls.Add(Me.Label10)
        Me.WizardPage2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPage2.IsFinishPage = False
        Me.WizardPage2.Location = New System.Drawing.Point(0, 0)
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.Size = New System.Drawing.Size(514, 352)
        Me.WizardPage2.TabIndex = 2
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.BackColor = System.Drawing.Color.Transparent
        Me.Label54.ForeColor = System.Drawing.Color.Silver
        Me.Label54.Location = New System.Drawing.Point(17, 207)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(198, 13)
        Me.Label54.TabIndex = 125
        Me.Label54.Text = "(example:  C:\myDataLoads\Sample.ctl)"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.BackColor = System.Drawing.Color.Transparent
        Me.Label53.ForeColor = System.Drawing.Color.Silver
        Me.Label53.Location = New System.Drawing.Point(17, 132)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(290, 13)
        Me.Label53.TabIndex = 124
        Me.Label53.Text = "(example:  C:\Program Files\Netezza Tools\bin\nzload.exe)"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.BackColor = System.Drawing.Color.Transparent
        Me.Label41.ForeColor = System.Drawing.Color.Silver
        Me.Label41.Location = New System.Drawing.Point(489, 230)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(12, 13)
        Me.Label41.TabIndex = 123
        Me.Label41.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label41, "This file will automatically be created for you during" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "runtime to include al" & _
                "l of the commands necessary" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to run the bulk loader.")
        Me.ToolTip1.SetToolTipTitle(Me.Label41, "Control File")
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.BackColor = System.Drawing.Color.Transparent
        Me.Label40.ForeColor = System.Drawing.Color.Silver
        Me.Label40.Location = New System.Drawing.Point(489, 157)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(12, 13)
        Me.Label40.TabIndex = 122
        Me.Label40.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label40, "Typically this file is located in your Program Files\Netezza Tools\Bin folder")
        Me.ToolTip1.SetToolTipTitle(Me.Label40, "nzload.exe")
        '
        'txtTableName
        '
        Me.txtTableName.Location = New System.Drawing.Point(17, 76)
        Me.txtTableName.MaxLength = 255
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.Size = New System.Drawing.Size(433, 21)
        Me.txtTableName.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(17, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(207, 13)
        Me.Label2.TabIndex = 121
        Me.Label2.Text = "What table do you want to bulk load into?"
        '
        'cboLoadType
        '
        Me.cboLoadType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLoadType.FormattingEnabled = True
        Me.cboLoadType.Items.AddRange(New Object() {"INSERT", "TRUNCATE"})
        Me.cboLoadType.Location = New System.Drawing.Point(17, 283)
        Me.cboLoadType.Name = "cboLoadType"
        Me.cboLoadType.Size = New System.Drawing.Size(135, 21)
        Me.cboLoadType.TabIndex = 5
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Location = New System.Drawing.Point(17, 261)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(64, 13)
        Me.Label24.TabIndex = 117
        Me.Label24.Text = "Load Type: "
        '
        'btnGetControlFile
        '
        Me.btnGetControlFile.Location = New System.Drawing.Point(456, 226)
        Me.btnGetControlFile.Name = "btnGetControlFile"
        Me.btnGetControlFile.Size = New System.Drawing.Size(28, 21)
        Me.btnGetControlFile.TabIndex = 4
        Me.btnGetControlFile.Text = "..."
        '
        'txtControlFileName
        '
        Me.txtControlFileName.Location = New System.Drawing.Point(17, 226)
        Me.txtControlFileName.MaxLength = 255
        Me.txtControlFileName.Name = "txtControlFileName"
        Me.txtControlFileName.Size = New System.Drawing.Size(433, 21)
        Me.txtControlFileName.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(17, 188)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(327, 13)
        Me.Label8.TabIndex = 95
        Me.Label8.Text = "Where do you want the system to create the bulk load control file?"
        '
        'btnGetNZLoadPath
        '
        Me.btnGetNZLoadPath.Location = New System.Drawing.Point(456, 152)
        Me.btnGetNZLoadPath.Name = "btnGetNZLoadPath"
        Me.btnGetNZLoadPath.Size = New System.Drawing.Size(28, 21)
        Me.btnGetNZLoadPath.TabIndex = 2
        Me.btnGetNZLoadPath.Text = "..."
        '
        'txtNZLoadPath
        '
        Me.txtNZLoadPath.Location = New System.Drawing.Point(17, 152)
        Me.txtNZLoadPath.MaxLength = 255
        Me.txtNZLoadPath.Name = "txtNZLoadPath"
        Me.txtNZLoadPath.Size = New System.Drawing.Size(433, 21)
        Me.txtNZLoadPath.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(17, 114)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(155, 13)
        Me.Label9.TabIndex = 92
        Me.Label9.Text = "Where is your nzload.exe file? "
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(17, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(260, 20)
        Me.Label10.TabIndex = 91
        Me.Label10.Text = "Bulk Load Setup"
        '
        'WizardPage3
        '
        Me.WizardPage3.Controls.Add(Me.Label57)
        Me.WizardPage3.Controls.Add(Me.Label56)
        Me.WizardPage3.Controls.Add(Me.Label55)
        Me.WizardPage3.Controls.Add(Me.Label45)
        Me.WizardPage3.Controls.Add(Me.Label44)
        Me.WizardPage3.Controls.Add(Me.Label43)
        Me.WizardPage3.Controls.Add(Me.Label42)
        Me.WizardPage3.Controls.Add(Me.txtMaxErrors)
        Me.WizardPage3.Controls.Add(Me.Label12)
        Me.WizardPage3.Controls.Add(Me.txtBadFile)
        Me.WizardPage3.Controls.Add(Me.Label5)
        Me.WizardPage3.Controls.Add(Me.txtLogFile)
        Me.WizardPage3.Controls.Add(Me.Label4)
        Me.WizardPage3.Controls.Add(Me.btnGetLoggingFolder)
        Me.WizardPage3.Controls.Add(Me.txtOutputDirectory)
        Me.WizardPage3.Controls.Add(Me.Label3)
        Me.WizardPage3.Controls.Add(Me.Label1)
        Me.WizardPage3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPage3.IsFinishPage = False
        Me.WizardPage3.Location = New System.Drawing.Point(0, 0)
        Me.WizardPage3.Name = "WizardPage3"
        Me.WizardPage3.Size = New System.Drawing.Size(514, 352)
        Me.WizardPage3.TabIndex = 0
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.BackColor = System.Drawing.Color.Transparent
        Me.Label57.ForeColor = System.Drawing.Color.Silver
        Me.Label57.Location = New System.Drawing.Point(15, 219)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(127, 13)
        Me.Label57.TabIndex = 129
        Me.Label57.Text = "(File name only, no path)"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.BackColor = System.Drawing.Color.Transparent
        Me.Label56.ForeColor = System.Drawing.Color.Silver
        Me.Label56.Location = New System.Drawing.Point(15, 141)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(127, 13)
        Me.Label56.TabIndex = 128
        Me.Label56.Text = "(File name only, no path)"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.BackColor = System.Drawing.Color.Transparent
        Me.Label55.ForeColor = System.Drawing.Color.Silver
        Me.Label55.Location = New System.Drawing.Point(15, 69)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(149, 13)
        Me.Label55.TabIndex = 127
        Me.Label55.Text = "(example:  C:\myDataLoads\)"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.BackColor = System.Drawing.Color.Transparent
        Me.Label45.ForeColor = System.Drawing.Color.Silver
        Me.Label45.Location = New System.Drawing.Point(78, 299)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(12, 13)
        Me.Label45.TabIndex = 126
        Me.Label45.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label45, "This is the maximum number of errors that can" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "occur before the bulk l" & _
                "oader aborts the process")
        Me.ToolTip1.SetToolTipTitle(Me.Label45, "Max Errors")
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.BackColor = System.Drawing.Color.Transparent
        Me.Label44.ForeColor = System.Drawing.Color.Silver
        Me.Label44.Location = New System.Drawing.Point(454, 241)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(12, 13)
        Me.Label44.TabIndex = 125
        Me.Label44.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label44, "File name only.  This is the name of the bad file that " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "will get created by" & _
                " the bulk loader during runtime. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The file will contain the ""ba" & _
                "d"" records that did not" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "get loaded due to errors.")
        Me.ToolTip1.SetToolTipTitle(Me.Label44, "Bad File")
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.BackColor = System.Drawing.Color.Transparent
        Me.Label43.ForeColor = System.Drawing.Color.Silver
        Me.Label43.Location = New System.Drawing.Point(455, 163)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(12, 13)
        Me.Label43.TabIndex = 124
        Me.Label43.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label43, "File name only.  This is the name of the log file that " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "will get created by" & _
                " the bulk loader during runtime")
        Me.ToolTip1.SetToolTipTitle(Me.Label43, "Log File")
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.BackColor = System.Drawing.Color.Transparent
        Me.Label42.ForeColor = System.Drawing.Color.Silver
        Me.Label42.Location = New System.Drawing.Point(486, 92)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(12, 13)
        Me.Label42.TabIndex = 123
        Me.Label42.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label42, "This should be set to an exist folder.  When the bulk" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "loader runs, it will wr" & _
                "ite the log file and bad file to " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "this location")
        Me.ToolTip1.SetToolTipTitle(Me.Label42, "OutputDirectory")
        '
        'txtMaxErrors
        '
        Me.txtMaxErrors.Location = New System.Drawing.Point(18, 295)
        Me.txtMaxErrors.MaxLength = 255
        Me.txtMaxErrors.Name = "txtMaxErrors"
        Me.txtMaxErrors.Size = New System.Drawing.Size(54, 21)
        Me.txtMaxErrors.TabIndex = 4
        Me.txtMaxErrors.Text = "1"
        Me.txtMaxErrors.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(15, 275)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(260, 13)
        Me.Label12.TabIndex = 90
        Me.Label12.Text = "Maximum number of errors to allow before aborting: "
        '
        'txtBadFile
        '
        Me.txtBadFile.Location = New System.Drawing.Point(18, 238)
        Me.txtBadFile.MaxLength = 255
        Me.txtBadFile.Name = "txtBadFile"
        Me.txtBadFile.Size = New System.Drawing.Size(429, 21)
        Me.txtBadFile.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(15, 199)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(166, 13)
        Me.Label5.TabIndex = 88
        Me.Label5.Text = "File name to write ""bad"" data to: "
        '
        'txtLogFile
        '
        Me.txtLogFile.Location = New System.Drawing.Point(18, 160)
        Me.txtLogFile.MaxLength = 255
        Me.txtLogFile.Name = "txtLogFile"
        Me.txtLogFile.Size = New System.Drawing.Size(429, 21)
        Me.txtLogFile.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(15, 121)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(154, 13)
        Me.Label4.TabIndex = 87
        Me.Label4.Text = "File name to write log data to: "
        '
        'btnGetLoggingFolder
        '
        Me.btnGetLoggingFolder.Location = New System.Drawing.Point(453, 88)
        Me.btnGetLoggingFolder.Name = "btnGetLoggingFolder"
        Me.btnGetLoggingFolder.Size = New System.Drawing.Size(28, 21)
        Me.btnGetLoggingFolder.TabIndex = 1
        Me.btnGetLoggingFolder.Text = "..."
        '
        'txtOutputDirectory
        '
        Me.txtOutputDirectory.Location = New System.Drawing.Point(18, 88)
        Me.txtOutputDirectory.MaxLength = 255
        Me.txtOutputDirectory.Name = "txtOutputDirectory"
        Me.txtOutputDirectory.Size = New System.Drawing.Size(429, 21)
        Me.txtOutputDirectory.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(15, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(249, 13)
        Me.Label3.TabIndex = 86
        Me.Label3.Text = "What folder do you want to write your log files to?"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(260, 20)
        Me.Label1.TabIndex = 85
        Me.Label1.Text = "Logging and Error Handling:"
        '
        'WizardPage4
        '
        Me.WizardPage4.Controls.Add(Me.Label58)
        Me.WizardPage4.Controls.Add(Me.Label48)
        Me.WizardPage4.Controls.Add(Me.Label47)
        Me.WizardPage4.Controls.Add(Me.Label46)
        Me.WizardPage4.Controls.Add(Me.chkRequireQuotes)
        Me.WizardPage4.Controls.Add(Me.cboQuotedValue)
        Me.WizardPage4.Controls.Add(Me.Label23)
        Me.WizardPage4.Controls.Add(Me.Label22)
        Me.WizardPage4.Controls.Add(Me.txtTimeDelimiter)
        Me.WizardPage4.Controls.Add(Me.Label21)
        Me.WizardPage4.Controls.Add(Me.cboTimeStyles)
        Me.WizardPage4.Controls.Add(Me.Label20)
        Me.WizardPage4.Controls.Add(Me.txtDateTimeFormat)
        Me.WizardPage4.Controls.Add(Me.Label19)
        Me.WizardPage4.Controls.Add(Me.cboDateStyle)
        Me.WizardPage4.Controls.Add(Me.txtDateDelimiter)
        Me.WizardPage4.Controls.Add(Me.Label18)
        Me.WizardPage4.Controls.Add(Me.Label17)
        Me.WizardPage4.Controls.Add(Me.Label16)
        Me.WizardPage4.Controls.Add(Me.Label15)
        Me.WizardPage4.Controls.Add(Me.txtDecimalDelimiter)
        Me.WizardPage4.Controls.Add(Me.Label14)
        Me.WizardPage4.Controls.Add(Me.txtFieldDelimiter)
        Me.WizardPage4.Controls.Add(Me.Label11)
        Me.WizardPage4.Controls.Add(Me.Label13)
        Me.WizardPage4.Controls.Add(Me.btnGetLoadFilePath)
        Me.WizardPage4.Controls.Add(Me.txtLoadFileName)
        Me.WizardPage4.Controls.Add(Me.lblLoadFilePath)
        Me.WizardPage4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPage4.IsFinishPage = False
        Me.WizardPage4.Location = New System.Drawing.Point(0, 0)
        Me.WizardPage4.Name = "WizardPage4"
        Me.WizardPage4.Size = New System.Drawing.Size(514, 352)
        Me.WizardPage4.TabIndex = 4
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.BackColor = System.Drawing.Color.Transparent
        Me.Label58.ForeColor = System.Drawing.Color.Silver
        Me.Label58.Location = New System.Drawing.Point(17, 64)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(220, 13)
        Me.Label58.TabIndex = 130
        Me.Label58.Text = "(example:  C:\myDataLoads\myLoadFile.txt)"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.BackColor = System.Drawing.Color.Transparent
        Me.Label48.ForeColor = System.Drawing.Color.Silver
        Me.Label48.Location = New System.Drawing.Point(336, 324)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(12, 13)
        Me.Label48.TabIndex = 129
        Me.Label48.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label48, "These properties specify whether or not the string" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "based fields in the load fi" & _
                "le have quotes around them. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This tells the bulk loader what to l" & _
                "ook for, and to ignore" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "them. ")
        Me.ToolTip1.SetToolTipTitle(Me.Label48, "Quotes")
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.BackColor = System.Drawing.Color.Transparent
        Me.Label47.ForeColor = System.Drawing.Color.Silver
        Me.Label47.Location = New System.Drawing.Point(346, 227)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(12, 13)
        Me.Label47.TabIndex = 128
        Me.Label47.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label47, resources.GetString("Label47.ToolTip"))
        Me.ToolTip1.SetToolTipTitle(Me.Label47, "Format Mask (DateTimeFormat property)")
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.BackColor = System.Drawing.Color.Transparent
        Me.Label46.ForeColor = System.Drawing.Color.Silver
        Me.Label46.Location = New System.Drawing.Point(485, 86)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(12, 13)
        Me.Label46.TabIndex = 127
        Me.Label46.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label46, resources.GetString("Label46.ToolTip"))
        Me.ToolTip1.SetToolTipTitle(Me.Label46, "Load File")
        '
        'chkRequireQuotes
        '
        Me.chkRequireQuotes.AutoSize = True
        Me.chkRequireQuotes.Location = New System.Drawing.Point(226, 323)
        Me.chkRequireQuotes.Name = "chkRequireQuotes"
        Me.chkRequireQuotes.Size = New System.Drawing.Size(101, 17)
        Me.chkRequireQuotes.TabIndex = 10
        Me.chkRequireQuotes.Text = "Require Quotes"
        Me.chkRequireQuotes.UseVisualStyleBackColor = True
        '
        'cboQuotedValue
        '
        Me.cboQuotedValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQuotedValue.FormattingEnabled = True
        Me.cboQuotedValue.Items.AddRange(New Object() {"False", "DOUBLE", "SINGLE"})
        Me.cboQuotedValue.Location = New System.Drawing.Point(101, 321)
        Me.cboQuotedValue.Name = "cboQuotedValue"
        Me.cboQuotedValue.Size = New System.Drawing.Size(100, 21)
        Me.cboQuotedValue.TabIndex = 9
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Location = New System.Drawing.Point(16, 324)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(79, 13)
        Me.Label23.TabIndex = 120
        Me.Label23.Text = "Quoted Value: "
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(17, 297)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(47, 13)
        Me.Label22.TabIndex = 119
        Me.Label22.Text = "Quotes"
        '
        'txtTimeDelimiter
        '
        Me.txtTimeDelimiter.Location = New System.Drawing.Point(307, 258)
        Me.txtTimeDelimiter.MaxLength = 255
        Me.txtTimeDelimiter.Name = "txtTimeDelimiter"
        Me.txtTimeDelimiter.Size = New System.Drawing.Size(34, 21)
        Me.txtTimeDelimiter.TabIndex = 8
        Me.txtTimeDelimiter.Text = ":"
        Me.txtTimeDelimiter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Location = New System.Drawing.Point(223, 261)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(77, 13)
        Me.Label21.TabIndex = 118
        Me.Label21.Text = "Time Delimiter:"
        '
        'cboTimeStyles
        '
        Me.cboTimeStyles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeStyles.FormattingEnabled = True
        Me.cboTimeStyles.Items.AddRange(New Object() {"As12HOUR", "As24HOUR"})
        Me.cboTimeStyles.Location = New System.Drawing.Point(99, 258)
        Me.cboTimeStyles.Name = "cboTimeStyles"
        Me.cboTimeStyles.Size = New System.Drawing.Size(100, 21)
        Me.cboTimeStyles.TabIndex = 7
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(16, 261)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(63, 13)
        Me.Label20.TabIndex = 115
        Me.Label20.Text = "Time Style: "
        '
        'txtDateTimeFormat
        '
        Me.txtDateTimeFormat.Location = New System.Drawing.Point(99, 224)
        Me.txtDateTimeFormat.MaxLength = 255
        Me.txtDateTimeFormat.Name = "txtDateTimeFormat"
        Me.txtDateTimeFormat.Size = New System.Drawing.Size(242, 21)
        Me.txtDateTimeFormat.TabIndex = 6
        Me.txtDateTimeFormat.Text = "yyyy-MM-dd"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Location = New System.Drawing.Point(17, 227)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(72, 13)
        Me.Label19.TabIndex = 113
        Me.Label19.Text = "Format Mask:"
        '
        'cboDateStyle
        '
        Me.cboDateStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDateStyle.FormattingEnabled = True
        Me.cboDateStyle.Items.AddRange(New Object() {"YMD", "MDY", "DMY", "DMONY", "MONDY", "Y2MD", "MDY2", "DMY2", "DMONY2", "MONDY2"})
        Me.cboDateStyle.Location = New System.Drawing.Point(99, 193)
        Me.cboDateStyle.Name = "cboDateStyle"
        Me.cboDateStyle.Size = New System.Drawing.Size(100, 21)
        Me.cboDateStyle.TabIndex = 4
        '
        'txtDateDelimiter
        '
        Me.txtDateDelimiter.Location = New System.Drawing.Point(307, 194)
        Me.txtDateDelimiter.MaxLength = 255
        Me.txtDateDelimiter.Name = "txtDateDelimiter"
        Me.txtDateDelimiter.Size = New System.Drawing.Size(34, 21)
        Me.txtDateDelimiter.TabIndex = 5
        Me.txtDateDelimiter.Text = "-"
        Me.txtDateDelimiter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Location = New System.Drawing.Point(223, 197)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(78, 13)
        Me.Label18.TabIndex = 111
        Me.Label18.Text = "Date Delimiter:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(16, 196)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(64, 13)
        Me.Label17.TabIndex = 109
        Me.Label17.Text = "Date Style: "
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(16, 169)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(141, 13)
        Me.Label16.TabIndex = 108
        Me.Label16.Text = "Date and Time Handling"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(16, 112)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(65, 13)
        Me.Label15.TabIndex = 107
        Me.Label15.Text = "Delimiters"
        '
        'txtDecimalDelimiter
        '
        Me.txtDecimalDelimiter.Location = New System.Drawing.Point(266, 131)
        Me.txtDecimalDelimiter.MaxLength = 255
        Me.txtDecimalDelimiter.Name = "txtDecimalDelimiter"
        Me.txtDecimalDelimiter.Size = New System.Drawing.Size(34, 21)
        Me.txtDecimalDelimiter.TabIndex = 3
        Me.txtDecimalDelimiter.Text = "."
        Me.txtDecimalDelimiter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(166, 134)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(94, 13)
        Me.Label14.TabIndex = 106
        Me.Label14.Text = "Decimal Delimiter: "
        '
        'txtFieldDelimiter
        '
        Me.txtFieldDelimiter.Location = New System.Drawing.Point(99, 131)
        Me.txtFieldDelimiter.MaxLength = 255
        Me.txtFieldDelimiter.Name = "txtFieldDelimiter"
        Me.txtFieldDelimiter.Size = New System.Drawing.Size(34, 21)
        Me.txtFieldDelimiter.TabIndex = 2
        Me.txtFieldDelimiter.Text = ","
        Me.txtFieldDelimiter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(16, 134)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 13)
        Me.Label11.TabIndex = 104
        Me.Label11.Text = "Field Delimiter: "
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(16, 13)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(149, 14)
        Me.Label13.TabIndex = 102
        Me.Label13.Text = "Load File Configuration"
        '
        'btnGetLoadFilePath
        '
        Me.btnGetLoadFilePath.Location = New System.Drawing.Point(451, 82)
        Me.btnGetLoadFilePath.Name = "btnGetLoadFilePath"
        Me.btnGetLoadFilePath.Size = New System.Drawing.Size(28, 21)
        Me.btnGetLoadFilePath.TabIndex = 1
        Me.btnGetLoadFilePath.Text = "..."
        '
        'txtLoadFileName
        '
        Me.txtLoadFileName.Location = New System.Drawing.Point(19, 83)
        Me.txtLoadFileName.MaxLength = 255
        Me.txtLoadFileName.Name = "txtLoadFileName"
        Me.txtLoadFileName.Size = New System.Drawing.Size(426, 21)
        Me.txtLoadFileName.TabIndex = 0
        '
        'lblLoadFilePath
        '
        Me.lblLoadFilePath.AutoSize = True
        Me.lblLoadFilePath.BackColor = System.Drawing.Color.Transparent
        Me.lblLoadFilePath.Location = New System.Drawing.Point(16, 44)
        Me.lblLoadFilePath.Name = "lblLoadFilePath"
        Me.lblLoadFilePath.Size = New System.Drawing.Size(309, 13)
        Me.lblLoadFilePath.TabIndex = 101
        Me.lblLoadFilePath.Text = "Where do you want the system to write the bulk load data file?"
        '
        'WizardPage5
        '
        Me.WizardPage5.Controls.Add(Me.Label59)
        Me.WizardPage5.Controls.Add(Me.Label52)
        Me.WizardPage5.Controls.Add(Me.Label51)
        Me.WizardPage5.Controls.Add(Me.Label50)
        Me.WizardPage5.Controls.Add(Me.Label49)
        Me.WizardPage5.Controls.Add(Me.txtY2Base)
        Me.WizardPage5.Controls.Add(Me.Label34)
        Me.WizardPage5.Controls.Add(Me.Label33)
        Me.WizardPage5.Controls.Add(Me.txtSocketBufferSize)
        Me.WizardPage5.Controls.Add(Me.Label32)
        Me.WizardPage5.Controls.Add(Me.txtSkipRows)
        Me.WizardPage5.Controls.Add(Me.Label31)
        Me.WizardPage5.Controls.Add(Me.txtNullValue)
        Me.WizardPage5.Controls.Add(Me.Label30)
        Me.WizardPage5.Controls.Add(Me.Label29)
        Me.WizardPage5.Controls.Add(Me.txtMaxRows)
        Me.WizardPage5.Controls.Add(Me.Label28)
        Me.WizardPage5.Controls.Add(Me.chkFillRecord)
        Me.WizardPage5.Controls.Add(Me.chkUseEscapeChar)
        Me.WizardPage5.Controls.Add(Me.chkTruncString)
        Me.WizardPage5.Controls.Add(Me.chkIgnoreZeroByte)
        Me.WizardPage5.Controls.Add(Me.chkCtrlCharacters)
        Me.WizardPage5.Controls.Add(Me.chkCRInString)
        Me.WizardPage5.Controls.Add(Me.cboEncoding)
        Me.WizardPage5.Controls.Add(Me.Label27)
        Me.WizardPage5.Controls.Add(Me.cboBoolStyle)
        Me.WizardPage5.Controls.Add(Me.Label26)
        Me.WizardPage5.Controls.Add(Me.Label25)
        Me.WizardPage5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPage5.IsFinishPage = False
        Me.WizardPage5.Location = New System.Drawing.Point(0, 0)
        Me.WizardPage5.Name = "WizardPage5"
        Me.WizardPage5.Size = New System.Drawing.Size(514, 352)
        Me.WizardPage5.TabIndex = 5
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.BackColor = System.Drawing.Color.Transparent
        Me.Label59.ForeColor = System.Drawing.Color.Silver
        Me.Label59.Location = New System.Drawing.Point(17, 36)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(342, 13)
        Me.Label59.TabIndex = 138
        Me.Label59.Text = "(Most common settings, typically you shouldn't need to change these)"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.BackColor = System.Drawing.Color.Transparent
        Me.Label52.ForeColor = System.Drawing.Color.Silver
        Me.Label52.Location = New System.Drawing.Point(321, 309)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(12, 13)
        Me.Label52.TabIndex = 137
        Me.Label52.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label52, "Number of bytes to use as a buffer while reading" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in the data load file.")
        Me.ToolTip1.SetToolTipTitle(Me.Label52, "Socket buffer size")
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.BackColor = System.Drawing.Color.Transparent
        Me.Label51.ForeColor = System.Drawing.Color.Silver
        Me.Label51.Location = New System.Drawing.Point(279, 265)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(12, 13)
        Me.Label51.TabIndex = 136
        Me.Label51.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label51, "Starting year for 2 digit years.  For instance; assume " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Y2Base is 1976.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "A yea" & _
                "r of '75 would become 1975" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "A year of '77 would become 2077")
        Me.ToolTip1.SetToolTipTitle(Me.Label51, "Y2 Base")
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.BackColor = System.Drawing.Color.Transparent
        Me.Label50.ForeColor = System.Drawing.Color.Silver
        Me.Label50.Location = New System.Drawing.Point(279, 237)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(12, 13)
        Me.Label50.TabIndex = 135
        Me.Label50.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label50, "If a field is NULL, you can insert a custom " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "NULL value (up to 4 characters)")
        Me.ToolTip1.SetToolTipTitle(Me.Label50, "NULL Value")
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.BackColor = System.Drawing.Color.Transparent
        Me.Label49.ForeColor = System.Drawing.Color.Silver
        Me.Label49.Location = New System.Drawing.Point(279, 209)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(12, 13)
        Me.Label49.TabIndex = 134
        Me.Label49.Text = "?"
        Me.ToolTip1.SetToolTip(Me.Label49, "Specifies the number of initial rows to skip before " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "loading the data. Not" & _
                "e: This cannot be used for 'header' " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "rows as data still must ma" & _
                "tch column data types.")
        Me.ToolTip1.SetToolTipTitle(Me.Label49, "Skip Rows")
        '
        'txtY2Base
        '
        Me.txtY2Base.Location = New System.Drawing.Point(146, 262)
        Me.txtY2Base.MaxLength = 255
        Me.txtY2Base.Name = "txtY2Base"
        Me.txtY2Base.Size = New System.Drawing.Size(127, 21)
        Me.txtY2Base.TabIndex = 11
        Me.txtY2Base.Text = "1976"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.BackColor = System.Drawing.Color.Transparent
        Me.Label34.Location = New System.Drawing.Point(16, 265)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(52, 13)
        Me.Label34.TabIndex = 133
        Me.Label34.Text = "Y2 Base: "
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.ForeColor = System.Drawing.Color.Gray
        Me.Label33.Location = New System.Drawing.Point(281, 308)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(34, 13)
        Me.Label33.TabIndex = 132
        Me.Label33.Text = "bytes"
        '
        'txtSocketBufferSize
        '
        Me.txtSocketBufferSize.Location = New System.Drawing.Point(146, 305)
        Me.txtSocketBufferSize.MaxLength = 255
        Me.txtSocketBufferSize.Name = "txtSocketBufferSize"
        Me.txtSocketBufferSize.Size = New System.Drawing.Size(127, 21)
        Me.txtSocketBufferSize.TabIndex = 12
        Me.txtSocketBufferSize.Text = "8192000"
        Me.txtSocketBufferSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.Location = New System.Drawing.Point(16, 308)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(100, 13)
        Me.Label32.TabIndex = 130
        Me.Label32.Text = "Socket buffer size: "
        '
        'txtSkipRows
        '
        Me.txtSkipRows.Location = New System.Drawing.Point(146, 205)
        Me.txtSkipRows.MaxLength = 255
        Me.txtSkipRows.Name = "txtSkipRows"
        Me.txtSkipRows.Size = New System.Drawing.Size(127, 21)
        Me.txtSkipRows.TabIndex = 9
        Me.txtSkipRows.Text = "0"
        Me.txtSkipRows.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.Location = New System.Drawing.Point(16, 208)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(121, 13)
        Me.Label31.TabIndex = 128
        Me.Label31.Text = "Number of rows to skip:"
        '
        'txtNullValue
        '
        Me.txtNullValue.Location = New System.Drawing.Point(146, 233)
        Me.txtNullValue.MaxLength = 4
        Me.txtNullValue.Name = "txtNullValue"
        Me.txtNullValue.Size = New System.Drawing.Size(127, 21)
        Me.txtNullValue.TabIndex = 10
        Me.txtNullValue.Text = "NULL"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Location = New System.Drawing.Point(16, 236)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(64, 13)
        Me.Label30.TabIndex = 126
        Me.Label30.Text = "NULL Value:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.ForeColor = System.Drawing.Color.Gray
        Me.Label29.Location = New System.Drawing.Point(283, 178)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(123, 13)
        Me.Label29.TabIndex = 125
        Me.Label29.Text = "(zero for ""load all rows"")"
        '
        'txtMaxRows
        '
        Me.txtMaxRows.Location = New System.Drawing.Point(146, 175)
        Me.txtMaxRows.MaxLength = 255
        Me.txtMaxRows.Name = "txtMaxRows"
        Me.txtMaxRows.Size = New System.Drawing.Size(127, 21)
        Me.txtMaxRows.TabIndex = 8
        Me.txtMaxRows.Text = "0"
        Me.txtMaxRows.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Location = New System.Drawing.Point(16, 178)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(120, 13)
        Me.Label28.TabIndex = 123
        Me.Label28.Text = "Maximum rows to load: "
        '
        'chkFillRecord
        '
        Me.chkFillRecord.AutoSize = True
        Me.chkFillRecord.Location = New System.Drawing.Point(298, 131)
        Me.chkFillRecord.Name = "chkFillRecord"
        Me.chkFillRecord.Size = New System.Drawing.Size(75, 17)
        Me.chkFillRecord.TabIndex = 7
        Me.chkFillRecord.Text = "Fill Record"
        Me.ToolTip1.SetToolTip(Me.chkFillRecord, "Should the bulk loader automatically fill the remaining " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "fields if the load fi" & _
                "le doesn't contain all of the fields " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(right filled only)")
        Me.ToolTip1.SetToolTipTitle(Me.chkFillRecord, "Fill Record")
        Me.chkFillRecord.UseVisualStyleBackColor = True
        '
        'chkUseEscapeChar
        '
        Me.chkUseEscapeChar.AutoSize = True
        Me.chkUseEscapeChar.Location = New System.Drawing.Point(146, 131)
        Me.chkUseEscapeChar.Name = "chkUseEscapeChar"
        Me.chkUseEscapeChar.Size = New System.Drawing.Size(132, 17)
        Me.chkUseEscapeChar.TabIndex = 6
        Me.chkUseEscapeChar.Text = "Use Escape Character"
        Me.ToolTip1.SetToolTip(Me.chkUseEscapeChar, "Should the bulk loader look for escape " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "characters in the data? The escap" & _
                "e character is \")
        Me.ToolTip1.SetToolTipTitle(Me.chkUseEscapeChar, "Use Escape Character")
        Me.chkUseEscapeChar.UseVisualStyleBackColor = True
        '
        'chkTruncString
        '
        Me.chkTruncString.AutoSize = True
        Me.chkTruncString.Location = New System.Drawing.Point(19, 131)
        Me.chkTruncString.Name = "chkTruncString"
        Me.chkTruncString.Size = New System.Drawing.Size(105, 17)
        Me.chkTruncString.TabIndex = 5
        Me.chkTruncString.Text = "Truncate Strings"
        Me.ToolTip1.SetToolTip(Me.chkTruncString, "If a string is too big for a given field, should the bulk" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "loader automatical" & _
                "ly truncate it?")
        Me.ToolTip1.SetToolTipTitle(Me.chkTruncString, "Truncate Strings")
        Me.chkTruncString.UseVisualStyleBackColor = True
        '
        'chkIgnoreZeroByte
        '
        Me.chkIgnoreZeroByte.AutoSize = True
        Me.chkIgnoreZeroByte.Location = New System.Drawing.Point(298, 96)
        Me.chkIgnoreZeroByte.Name = "chkIgnoreZeroByte"
        Me.chkIgnoreZeroByte.Size = New System.Drawing.Size(108, 17)
        Me.chkIgnoreZeroByte.TabIndex = 4
        Me.chkIgnoreZeroByte.Text = "Ignore Zero Byte"
        Me.ToolTip1.SetToolTip(Me.chkIgnoreZeroByte, "Specifies to discard byte zero characters from string " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "based fields.")
        Me.ToolTip1.SetToolTipTitle(Me.chkIgnoreZeroByte, "Ignore Zero Byte")
        Me.chkIgnoreZeroByte.UseVisualStyleBackColor = True
        '
        'chkCtrlCharacters
        '
        Me.chkCtrlCharacters.AutoSize = True
        Me.chkCtrlCharacters.Location = New System.Drawing.Point(146, 96)
        Me.chkCtrlCharacters.Name = "chkCtrlCharacters"
        Me.chkCtrlCharacters.Size = New System.Drawing.Size(127, 17)
        Me.chkCtrlCharacters.TabIndex = 3
        Me.chkCtrlCharacters.Text = "Allow Ctrl Characters"
        Me.ToolTip1.SetToolTip(Me.chkCtrlCharacters, "Specifies whether to allow an ASCII value 1-31 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "in string based fields. You" & _
                " must escape NULL, " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CR, and LF characters.")
        Me.ToolTip1.SetToolTipTitle(Me.chkCtrlCharacters, "Allow Ctrl Characters")
        Me.chkCtrlCharacters.UseVisualStyleBackColor = True
        '
        'chkCRInString
        '
        Me.chkCRInString.AutoSize = True
        Me.chkCRInString.Location = New System.Drawing.Point(19, 96)
        Me.chkCRInString.Name = "chkCRInString"
        Me.chkCRInString.Size = New System.Drawing.Size(108, 17)
        Me.chkCRInString.TabIndex = 2
        Me.chkCRInString.Text = "Has CR in Strings"
        Me.ToolTip1.SetToolTip(Me.chkCRInString, "Do the string based fields in your load file contain " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "carriage returns?")
        Me.ToolTip1.SetToolTipTitle(Me.chkCRInString, "CR In Strings")
        Me.chkCRInString.UseVisualStyleBackColor = True
        '
        'cboEncoding
        '
        Me.cboEncoding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEncoding.FormattingEnabled = True
        Me.cboEncoding.Items.AddRange(New Object() {"internal", "utf8", "latin9"})
        Me.cboEncoding.Location = New System.Drawing.Point(84, 60)
        Me.cboEncoding.Name = "cboEncoding"
        Me.cboEncoding.Size = New System.Drawing.Size(122, 21)
        Me.cboEncoding.TabIndex = 0
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Location = New System.Drawing.Point(17, 63)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(54, 13)
        Me.Label27.TabIndex = 115
        Me.Label27.Text = "Encoding:"
        '
        'cboBoolStyle
        '
        Me.cboBoolStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBoolStyle.FormattingEnabled = True
        Me.cboBoolStyle.Items.AddRange(New Object() {"Style_1_0", "Style_T_F", "Style_Y_N", "Style_YES_NO", "Style_TRUE_FALSE"})
        Me.cboBoolStyle.Location = New System.Drawing.Point(298, 60)
        Me.cboBoolStyle.Name = "cboBoolStyle"
        Me.cboBoolStyle.Size = New System.Drawing.Size(194, 21)
        Me.cboBoolStyle.TabIndex = 1
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Location = New System.Drawing.Point(231, 63)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(61, 13)
        Me.Label26.TabIndex = 113
        Me.Label26.Text = "Bool Style: "
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(16, 15)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(123, 14)
        Me.Label25.TabIndex = 103
        Me.Label25.Text = "Advanced Settings"
        '
        'WizardPage6
        '
        Me.WizardPage6.Controls.Add(Me.txtSQLPre)
        Me.WizardPage6.Controls.Add(Me.Panel2)
        Me.WizardPage6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPage6.IsFinishPage = False
        Me.WizardPage6.Location = New System.Drawing.Point(0, 0)
        Me.WizardPage6.Name = "WizardPage6"
        Me.WizardPage6.Size = New System.Drawing.Size(514, 352)
        Me.WizardPage6.TabIndex = 6
        '
        'txtSQLPre
        '
        Me.txtSQLPre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSQLPre.Document = Document1
        Me.txtSQLPre.Location = New System.Drawing.Point(0, 47)
        Me.txtSQLPre.Name = "txtSQLPre"
        Me.txtSQLPre.Size = New System.Drawing.Size(514, 305)
        Me.txtSQLPre.TabIndex = 126
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.llExpandPreSQL)
        Me.Panel2.Controls.Add(Me.Label36)
        Me.Panel2.Controls.Add(Me.Label37)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(514, 47)
        Me.Panel2.TabIndex = 125
        '
        'llExpandPreSQL
        '
        Me.llExpandPreSQL.AutoSize = True
        Me.llExpandPreSQL.Location = New System.Drawing.Point(417, 28)
        Me.llExpandPreSQL.Name = "llExpandPreSQL"
        Me.llExpandPreSQL.Size = New System.Drawing.Size(43, 13)
        Me.llExpandPreSQL.TabIndex = 125
        Me.llExpandPreSQL.TabStop = True
        Me.llExpandPreSQL.Text = "Expand"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(9, 7)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(87, 14)
        Me.Label36.TabIndex = 104
        Me.Label36.Text = "Pre-DML SQL"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.BackColor = System.Drawing.Color.Transparent
        Me.Label37.Location = New System.Drawing.Point(11, 28)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(288, 13)
        Me.Label37.TabIndex = 124
        Me.Label37.Text = "This SQL will be executed prior to the bulk loader being run"
        '
        'wpFinishPage
        '
        Me.wpFinishPage.Controls.Add(Me.txtSQLPost)
        Me.wpFinishPage.Controls.Add(Me.Panel3)
        Me.wpFinishPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wpFinishPage.IsFinishPage = True
        Me.wpFinishPage.Location = New System.Drawing.Point(0, 0)
        Me.wpFinishPage.Name = "wpFinishPage"
        Me.wpFinishPage.Size = New System.Drawing.Size(514, 352)
        Me.wpFinishPage.TabIndex = 7
        '
        'txtSQLPost
        '
        Me.txtSQLPost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSQLPost.Document = Document2
        Me.txtSQLPost.Location = New System.Drawing.Point(0, 47)
        Me.txtSQLPost.Name = "txtSQLPost"
        Me.txtSQLPost.Size = New System.Drawing.Size(514, 305)
        Me.txtSQLPost.TabIndex = 128
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.llExpandPostSQL)
        Me.Panel3.Controls.Add(Me.Label38)
        Me.Panel3.Controls.Add(Me.Label39)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(514, 47)
        Me.Panel3.TabIndex = 127
        '
        'llExpandPostSQL
        '
        Me.llExpandPostSQL.AutoSize = True
        Me.llExpandPostSQL.Location = New System.Drawing.Point(417, 28)
        Me.llExpandPostSQL.Name = "llExpandPostSQL"
        Me.llExpandPostSQL.Size = New System.Drawing.Size(43, 13)
        Me.llExpandPostSQL.TabIndex = 126
        Me.llExpandPostSQL.TabStop = True
        Me.llExpandPostSQL.Text = "Expand"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(9, 7)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(95, 14)
        Me.Label38.TabIndex = 104
        Me.Label38.Text = "Post-DML SQL"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.BackColor = System.Drawing.Color.Transparent
        Me.Label39.Location = New System.Drawing.Point(11, 28)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(314, 13)
        Me.Label39.TabIndex = 124
        Me.Label39.Text = "This SQL will be executed After the bulk loader runs successfully"
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 62)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(165, 400)
        Me.Panel1.TabIndex = 79
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoClose = 5000
        '
        'NetezzaBulkWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(679, 462)
        Me.Controls.Add(Me.Wizard1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Header1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NetezzaBulkWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Wizard"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        Me.WizardPage1.PerformLayout()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage2.PerformLayout()
        Me.WizardPage3.ResumeLayout(False)
        Me.WizardPage3.PerformLayout()
        Me.WizardPage4.ResumeLayout(False)
        Me.WizardPage4.PerformLayout()
        Me.WizardPage5.ResumeLayout(False)
        Me.WizardPage5.PerformLayout()
        Me.WizardPage6.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.wpFinishPage.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
