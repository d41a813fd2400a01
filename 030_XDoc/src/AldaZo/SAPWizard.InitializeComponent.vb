Namespace AldaZo
Partial Public Class SAPWizard            'open a "SAPWizard" class...
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SAPWizard))
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance46 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance47 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance48 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance49 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance50 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance51 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance53 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance54 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Wizard1 = New VIS.Gui.Wizard.Wizard
        Me.wpSAPTable = New VIS.Gui.Wizard.WizardPage
        Me.txtTablePackageSize = New System.Windows.Forms.TextBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.lblStatus4 = New System.Windows.Forms.Label
        Me.txtTableWHEREClause = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.btnRetrieveTableMetadata = New System.Windows.Forms.Button
        Me.Label26 = New System.Windows.Forms.Label
        Me.txtTableName = New System.Windows.Forms.TextBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.wpBWCubeConfig = New VIS.Gui.Wizard.WizardPage
        Me.lblStatus3 = New System.Windows.Forms.Label
        Me.btnGetCubeList = New System.Windows.Forms.Button
        Me.Label19 = New System.Windows.Forms.Label
        Me.ugBWCube = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Label20 = New System.Windows.Forms.Label
        Me.btnRetrieveBWCubeMetadata = New System.Windows.Forms.Button
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtCubeName = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.wpQueryConfig = New VIS.Gui.Wizard.WizardPage
        Me.lblStatus2 = New System.Windows.Forms.Label
        Me.txtQueryUserGroup = New System.Windows.Forms.TextBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.cboQueryWorkspace = New System.Windows.Forms.ComboBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.btnGetQueryList = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.ugQuery = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Label15 = New System.Windows.Forms.Label
        Me.btnRetrieveQueryMetadata = New System.Windows.Forms.Button
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtQueryName = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.wpBAPIConfig = New VIS.Gui.Wizard.WizardPage
        Me.btnGetFunctionList = New System.Windows.Forms.Button
        Me.lblStatus1 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.ugFunc = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.Label13 = New System.Windows.Forms.Label
        Me.btnGetFunctionParameters = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtFunctionName = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.wpSAPConnection = New VIS.Gui.Wizard.WizardPage
        Me.lblStatus = New System.Windows.Forms.Label
        Me.llTestConnection = New System.Windows.Forms.LinkLabel
        Me.Label16 = New System.Windows.Forms.Label
        Me.lblProxySetup = New System.Windows.Forms.Label
        Me.txtHTTPTimeout = New System.Windows.Forms.TextBox
        Me.txtProxyPassword = New System.Windows.Forms.TextBox
        Me.txtProxyUser = New System.Windows.Forms.TextBox
        Me.txtProxy = New System.Windows.Forms.TextBox
        Me.lblHTTPTimeout = New System.Windows.Forms.Label
        Me.lblProxyPassword = New System.Windows.Forms.Label
        Me.lblProxyUser = New System.Windows.Forms.Label
        Me.lblProxy = New System.Windows.Forms.Label
        Me.txtClientID = New System.Windows.Forms.TextBox
        Me.txtLanguage = New System.Windows.Forms.TextBox
        Me.txtSystemNumber = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.cboConnectionType = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblServer = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.wpFinish = New VIS.Gui.Wizard.WizardPage
        Me.Label23 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Wizard1.SuspendLayout()
        Me.wpSAPTable.SuspendLayout()
        Me.wpBWCubeConfig.SuspendLayout()
        CType(Me.ugBWCube, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpQueryConfig.SuspendLayout()
        CType(Me.ugQuery, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpBAPIConfig.SuspendLayout()
        CType(Me.ugFunc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wpSAPConnection.SuspendLayout()
        Me.wpFinish.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(682, 100)
        Me.Panel1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(225, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(417, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "This wizard will walk you through getting connected to SAP and configuring your ob" & _
            "ject"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(224, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(117, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Setup Wizard"
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(230, 100)
        Me.Label1.TabIndex = 0
        '
        'Wizard1
        '
        Me.Wizard1.Controls.Add(Me.wpBAPIConfig)
        Me.Wizard1.Controls.Add(Me.wpQueryConfig)
        Me.Wizard1.Controls.Add(Me.wpBWCubeConfig)
        Me.Wizard1.Controls.Add(Me.wpSAPTable)
        Me.Wizard1.Controls.Add(Me.wpSAPConnection)
        Me.Wizard1.Controls.Add(Me.wpFinish)
        Me.Wizard1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Wizard1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard1.Location = New System.Drawing.Point(0, 100)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Pages.AddRange(New VIS.Gui.Wizard.WizardPage() {Me.wpSAPConnection, Me.wpBAPIConfig, Me.wpQueryConfig, Me.wpBWCubeConfig, Me.wpSAPTable, Me.wpFinish})
        Me.Wizard1.Size = New System.Drawing.Size(682, 492)
        Me.Wizard1.TabIndex = 1
        '
        'wpSAPTable
        '
        Me.wpSAPTable.Controls.Add(Me.txtTablePackageSize)
        Me.wpSAPTable.Controls.Add(Me.Label30)
        Me.wpSAPTable.Controls.Add(Me.lblStatus4)
        Me.wpSAPTable.Controls.Add(Me.txtTableWHEREClause)
        Me.wpSAPTable.Controls.Add(Me.Label24)
        Me.wpSAPTable.Controls.Add(Me.Label25)
        Me.wpSAPTable.Controls.Add(Me.btnRetrieveTableMetadata)
        Me.wpSAPTable.Controls.Add(Me.Label26)
        Me.wpSAPTable.Controls.Add(Me.txtTableName)
        Me.wpSAPTable.Controls.Add(Me.Label27)
        Me.wpSAPTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wpSAPTable.IsFinishPage = False
        Me.wpSAPTable.Location = New System.Drawing.Point(0, 0)
        Me.wpSAPTable.Name = "wpSAPTable"
        Me.wpSAPTable.Size = New System.Drawing.Size(682, 444)
        Me.wpSAPTable.TabIndex = 7
        '
        'txtTablePackageSize
        '
        Me.txtTablePackageSize.Location = New System.Drawing.Point(109, 77)
        Me.txtTablePackageSize.Name = "txtTablePackageSize"
        Me.txtTablePackageSize.Size = New System.Drawing.Size(121, 21)
        Me.txtTablePackageSize.TabIndex = 58
        Me.txtTablePackageSize.Text = "10000"
        Me.txtTablePackageSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtTablePackageSize, "Number of records to download in each ""Package""")
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(23, 80)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(76, 13)
        Me.Label30.TabIndex = 57
        Me.Label30.Text = "Package Size:"
        '
        'lblStatus4
        '
        Me.lblStatus4.AutoSize = True
        Me.lblStatus4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus4.Location = New System.Drawing.Point(23, 183)
        Me.lblStatus4.Name = "lblStatus4"
        Me.lblStatus4.Size = New System.Drawing.Size(43, 13)
        Me.lblStatus4.TabIndex = 56
        Me.lblStatus4.Text = "{status}"
        '
        'txtTableWHEREClause
        '
        Me.txtTableWHEREClause.AcceptsReturn = True
        Me.txtTableWHEREClause.AcceptsTab = True
        Me.txtTableWHEREClause.Location = New System.Drawing.Point(24, 232)
        Me.txtTableWHEREClause.Multiline = True
        Me.txtTableWHEREClause.Name = "txtTableWHEREClause"
        Me.txtTableWHEREClause.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtTableWHEREClause.Size = New System.Drawing.Size(633, 198)
        Me.txtTableWHEREClause.TabIndex = 55
        Me.txtTableWHEREClause.WordWrap = False
        '
        'Label24
        '
        Me.Label24.ForeColor = System.Drawing.Color.Silver
        Me.Label24.Location = New System.Drawing.Point(216, 137)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(370, 33)
        Me.Label24.TabIndex = 54
        Me.Label24.Text = "Click this button to select the fields that you want to be read from the specifie" & _
            "d table."
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.Black
        Me.Label25.Location = New System.Drawing.Point(23, 213)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(105, 15)
        Me.Label25.TabIndex = 52
        Me.Label25.Text = "WHERE Clause"
        '
        'btnRetrieveTableMetadata
        '
        Me.btnRetrieveTableMetadata.Image = CType(resources.GetObject("btnRetrieveTableMetadata.Image"), System.Drawing.Image)
        Me.btnRetrieveTableMetadata.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRetrieveTableMetadata.Location = New System.Drawing.Point(24, 116)
        Me.btnRetrieveTableMetadata.Name = "btnRetrieveTableMetadata"
        Me.btnRetrieveTableMetadata.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.btnRetrieveTableMetadata.Size = New System.Drawing.Size(173, 55)
        Me.btnRetrieveTableMetadata.TabIndex = 51
        Me.btnRetrieveTableMetadata.Text = "Select Table Columns"
        Me.btnRetrieveTableMetadata.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRetrieveTableMetadata.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Black
        Me.Label26.Location = New System.Drawing.Point(21, 19)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(73, 15)
        Me.Label26.TabIndex = 50
        Me.Label26.Text = "SAP Table"
        '
        'txtTableName
        '
        Me.txtTableName.Location = New System.Drawing.Point(109, 47)
        Me.txtTableName.Name = "txtTableName"
        Me.txtTableName.Size = New System.Drawing.Size(434, 21)
        Me.txtTableName.TabIndex = 48
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(21, 50)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(71, 13)
        Me.Label27.TabIndex = 49
        Me.Label27.Text = "Table Name: "
        '
        'wpBWCubeConfig
        '
        Me.wpBWCubeConfig.Controls.Add(Me.lblStatus3)
        Me.wpBWCubeConfig.Controls.Add(Me.btnGetCubeList)
        Me.wpBWCubeConfig.Controls.Add(Me.Label19)
        Me.wpBWCubeConfig.Controls.Add(Me.ugBWCube)
        Me.wpBWCubeConfig.Controls.Add(Me.Label20)
        Me.wpBWCubeConfig.Controls.Add(Me.btnRetrieveBWCubeMetadata)
        Me.wpBWCubeConfig.Controls.Add(Me.Label21)
        Me.wpBWCubeConfig.Controls.Add(Me.txtCubeName)
        Me.wpBWCubeConfig.Controls.Add(Me.Label22)
        Me.wpBWCubeConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wpBWCubeConfig.IsFinishPage = False
        Me.wpBWCubeConfig.Location = New System.Drawing.Point(0, 0)
        Me.wpBWCubeConfig.Name = "wpBWCubeConfig"
        Me.wpBWCubeConfig.Size = New System.Drawing.Size(682, 444)
        Me.wpBWCubeConfig.TabIndex = 4
        '
        'lblStatus3
        '
        Me.lblStatus3.AutoSize = True
        Me.lblStatus3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus3.Location = New System.Drawing.Point(21, 160)
        Me.lblStatus3.Name = "lblStatus3"
        Me.lblStatus3.Size = New System.Drawing.Size(43, 13)
        Me.lblStatus3.TabIndex = 49
        Me.lblStatus3.Text = "{status}"
        '
        'btnGetCubeList
        '
        Me.btnGetCubeList.Location = New System.Drawing.Point(547, 49)
        Me.btnGetCubeList.Name = "btnGetCubeList"
        Me.btnGetCubeList.Size = New System.Drawing.Size(42, 23)
        Me.btnGetCubeList.TabIndex = 48
        Me.btnGetCubeList.Text = " ... "
        Me.btnGetCubeList.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.ForeColor = System.Drawing.Color.Silver
        Me.Label19.Location = New System.Drawing.Point(285, 106)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(357, 72)
        Me.Label19.TabIndex = 47
        Me.Label19.Text = resources.GetString("Label19.Text")
        '
        'ugBWCube
        '
        Appearance42.BackColor = System.Drawing.SystemColors.Window
        Appearance42.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.ugBWCube.DisplayLayout.Appearance = Appearance42
        Me.ugBWCube.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        Me.ugBWCube.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugBWCube.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance44.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance44.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance44.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance44.BorderColor = System.Drawing.SystemColors.Window
        Me.ugBWCube.DisplayLayout.GroupByBox.Appearance = Appearance44
        Appearance46.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugBWCube.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance46
        Me.ugBWCube.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugBWCube.DisplayLayout.GroupByBox.Hidden = True
        Appearance47.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance47.BackColor2 = System.Drawing.SystemColors.Control
        Appearance47.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance47.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugBWCube.DisplayLayout.GroupByBox.PromptAppearance = Appearance47
        Me.ugBWCube.DisplayLayout.MaxColScrollRegions = 1
        Me.ugBWCube.DisplayLayout.MaxRowScrollRegions = 1
        Appearance45.BackColor = System.Drawing.SystemColors.Window
        Appearance45.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ugBWCube.DisplayLayout.Override.ActiveCellAppearance = Appearance45
        Appearance48.BackColor = System.Drawing.SystemColors.Highlight
        Appearance48.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.ugBWCube.DisplayLayout.Override.ActiveRowAppearance = Appearance48
        Me.ugBWCube.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.ugBWCube.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.ugBWCube.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.ugBWCube.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance49.BackColor = System.Drawing.SystemColors.Window
        Me.ugBWCube.DisplayLayout.Override.CardAreaAppearance = Appearance49
        Appearance50.BorderColor = System.Drawing.Color.Silver
        Appearance50.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.ugBWCube.DisplayLayout.Override.CellAppearance = Appearance50
        Me.ugBWCube.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.ugBWCube.DisplayLayout.Override.CellPadding = 0
        Appearance51.BackColor = System.Drawing.SystemColors.Control
        Appearance51.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance51.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance51.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance51.BorderColor = System.Drawing.SystemColors.Window
        Me.ugBWCube.DisplayLayout.Override.GroupByRowAppearance = Appearance51
        Appearance52.TextHAlignAsString = "Left"
        Me.ugBWCube.DisplayLayout.Override.HeaderAppearance = Appearance52
        Me.ugBWCube.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Me.ugBWCube.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance53.BackColor = System.Drawing.SystemColors.Window
        Appearance53.BorderColor = System.Drawing.Color.Silver
        Me.ugBWCube.DisplayLayout.Override.RowAppearance = Appearance53
        Me.ugBWCube.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[True]
        Appearance54.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ugBWCube.DisplayLayout.Override.TemplateAddRowAppearance = Appearance54
        Me.ugBWCube.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.ugBWCube.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ugBWCube.Location = New System.Drawing.Point(24, 202)
        Me.ugBWCube.Name = "ugBWCube"
        Me.ugBWCube.Size = New System.Drawing.Size(638, 236)
        Me.ugBWCube.TabIndex = 46
        Me.ugBWCube.Text = "UltraGrid1"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Black
        Me.Label20.Location = New System.Drawing.Point(21, 181)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(89, 15)
        Me.Label20.TabIndex = 45
        Me.Label20.Text = "Parameters: "
        '
        'btnRetrieveBWCubeMetadata
        '
        Me.btnRetrieveBWCubeMetadata.Image = CType(resources.GetObject("btnRetrieveBWCubeMetadata.Image"), System.Drawing.Image)
        Me.btnRetrieveBWCubeMetadata.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRetrieveBWCubeMetadata.Location = New System.Drawing.Point(24, 95)
        Me.btnRetrieveBWCubeMetadata.Name = "btnRetrieveBWCubeMetadata"
        Me.btnRetrieveBWCubeMetadata.Size = New System.Drawing.Size(240, 57)
        Me.btnRetrieveBWCubeMetadata.TabIndex = 44
        Me.btnRetrieveBWCubeMetadata.Text = "Retrieve the BW Cube Metadata"
        Me.btnRetrieveBWCubeMetadata.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRetrieveBWCubeMetadata.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Black
        Me.Label21.Location = New System.Drawing.Point(21, 19)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(95, 15)
        Me.Label21.TabIndex = 43
        Me.Label21.Text = "SAP BW Cube"
        '
        'txtCubeName
        '
        Me.txtCubeName.Location = New System.Drawing.Point(109, 51)
        Me.txtCubeName.Name = "txtCubeName"
        Me.txtCubeName.Size = New System.Drawing.Size(434, 21)
        Me.txtCubeName.TabIndex = 41
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(21, 54)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(69, 13)
        Me.Label22.TabIndex = 42
        Me.Label22.Text = "Cube Name: "
        '
        'wpQueryConfig
        '
        Me.wpQueryConfig.Controls.Add(Me.lblStatus2)
        Me.wpQueryConfig.Controls.Add(Me.txtQueryUserGroup)
        Me.wpQueryConfig.Controls.Add(Me.Label29)
        Me.wpQueryConfig.Controls.Add(Me.cboQueryWorkspace)
        Me.wpQueryConfig.Controls.Add(Me.Label28)
        Me.wpQueryConfig.Controls.Add(Me.btnGetQueryList)
        Me.wpQueryConfig.Controls.Add(Me.Label5)
        Me.wpQueryConfig.Controls.Add(Me.ugQuery)
        Me.wpQueryConfig.Controls.Add(Me.Label15)
        Me.wpQueryConfig.Controls.Add(Me.btnRetrieveQueryMetadata)
        Me.wpQueryConfig.Controls.Add(Me.Label17)
        Me.wpQueryConfig.Controls.Add(Me.txtQueryName)
        Me.wpQueryConfig.Controls.Add(Me.Label18)
        Me.wpQueryConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wpQueryConfig.IsFinishPage = False
        Me.wpQueryConfig.Location = New System.Drawing.Point(0, 0)
        Me.wpQueryConfig.Name = "wpQueryConfig"
        Me.wpQueryConfig.Size = New System.Drawing.Size(682, 444)
        Me.wpQueryConfig.TabIndex = 3
        '
        'lblStatus2
        '
        Me.lblStatus2.AutoSize = True
        Me.lblStatus2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus2.Location = New System.Drawing.Point(21, 204)
        Me.lblStatus2.Name = "lblStatus2"
        Me.lblStatus2.Size = New System.Drawing.Size(43, 13)
        Me.lblStatus2.TabIndex = 46
        Me.lblStatus2.Text = "{status}"
        '
        'txtQueryUserGroup
        '
        Me.txtQueryUserGroup.Location = New System.Drawing.Point(109, 75)
        Me.txtQueryUserGroup.Name = "txtQueryUserGroup"
        Me.txtQueryUserGroup.Size = New System.Drawing.Size(434, 21)
        Me.txtQueryUserGroup.TabIndex = 44
        Me.txtQueryUserGroup.Text = "*"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(21, 78)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(67, 13)
        Me.Label29.TabIndex = 45
        Me.Label29.Text = "User Group: "
        '
        'cboQueryWorkspace
        '
        Me.cboQueryWorkspace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQueryWorkspace.FormattingEnabled = True
        Me.cboQueryWorkspace.Items.AddRange(New Object() {"Global", "Standard"})
        Me.cboQueryWorkspace.Location = New System.Drawing.Point(109, 48)
        Me.cboQueryWorkspace.Name = "cboQueryWorkspace"
        Me.cboQueryWorkspace.Size = New System.Drawing.Size(155, 21)
        Me.cboQueryWorkspace.TabIndex = 43
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(21, 51)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(68, 13)
        Me.Label28.TabIndex = 42
        Me.Label28.Text = "Workspace: "
        '
        'btnGetQueryList
        '
        Me.btnGetQueryList.Location = New System.Drawing.Point(548, 99)
        Me.btnGetQueryList.Name = "btnGetQueryList"
        Me.btnGetQueryList.Size = New System.Drawing.Size(42, 23)
        Me.btnGetQueryList.TabIndex = 41
        Me.btnGetQueryList.Text = " ... "
        Me.btnGetQueryList.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.Color.Silver
        Me.Label5.Location = New System.Drawing.Point(285, 150)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(357, 56)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'ugQuery
        '
        Appearance8.BackColor = System.Drawing.SystemColors.Window
        Appearance8.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.ugQuery.DisplayLayout.Appearance = Appearance8
        Me.ugQuery.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        Me.ugQuery.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugQuery.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance10.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance10.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance10.BorderColor = System.Drawing.SystemColors.Window
        Me.ugQuery.DisplayLayout.GroupByBox.Appearance = Appearance10
        Appearance12.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugQuery.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance12
        Me.ugQuery.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugQuery.DisplayLayout.GroupByBox.Hidden = True
        Appearance13.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance13.BackColor2 = System.Drawing.SystemColors.Control
        Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance13.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugQuery.DisplayLayout.GroupByBox.PromptAppearance = Appearance13
        Me.ugQuery.DisplayLayout.MaxColScrollRegions = 1
        Me.ugQuery.DisplayLayout.MaxRowScrollRegions = 1
        Appearance9.BackColor = System.Drawing.SystemColors.Window
        Appearance9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ugQuery.DisplayLayout.Override.ActiveCellAppearance = Appearance9
        Appearance11.BackColor = System.Drawing.SystemColors.Highlight
        Appearance11.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.ugQuery.DisplayLayout.Override.ActiveRowAppearance = Appearance11
        Me.ugQuery.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.ugQuery.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.ugQuery.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.ugQuery.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance14.BackColor = System.Drawing.SystemColors.Window
        Me.ugQuery.DisplayLayout.Override.CardAreaAppearance = Appearance14
        Appearance15.BorderColor = System.Drawing.Color.Silver
        Appearance15.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.ugQuery.DisplayLayout.Override.CellAppearance = Appearance15
        Me.ugQuery.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.ugQuery.DisplayLayout.Override.CellPadding = 0
        Appearance16.BackColor = System.Drawing.SystemColors.Control
        Appearance16.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance16.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance16.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance16.BorderColor = System.Drawing.SystemColors.Window
        Me.ugQuery.DisplayLayout.Override.GroupByRowAppearance = Appearance16
        Appearance17.TextHAlignAsString = "Left"
        Me.ugQuery.DisplayLayout.Override.HeaderAppearance = Appearance17
        Me.ugQuery.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Me.ugQuery.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance18.BackColor = System.Drawing.SystemColors.Window
        Appearance18.BorderColor = System.Drawing.Color.Silver
        Me.ugQuery.DisplayLayout.Override.RowAppearance = Appearance18
        Me.ugQuery.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[True]
        Appearance19.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ugQuery.DisplayLayout.Override.TemplateAddRowAppearance = Appearance19
        Me.ugQuery.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.ugQuery.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ugQuery.Location = New System.Drawing.Point(24, 244)
        Me.ugQuery.Name = "ugQuery"
        Me.ugQuery.Size = New System.Drawing.Size(638, 192)
        Me.ugQuery.TabIndex = 39
        Me.ugQuery.Text = "UltraGrid1"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(21, 222)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(89, 15)
        Me.Label15.TabIndex = 38
        Me.Label15.Text = "Parameters: "
        '
        'btnRetrieveQueryMetadata
        '
        Me.btnRetrieveQueryMetadata.Image = CType(resources.GetObject("btnRetrieveQueryMetadata.Image"), System.Drawing.Image)
        Me.btnRetrieveQueryMetadata.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRetrieveQueryMetadata.Location = New System.Drawing.Point(24, 139)
        Me.btnRetrieveQueryMetadata.Name = "btnRetrieveQueryMetadata"
        Me.btnRetrieveQueryMetadata.Size = New System.Drawing.Size(240, 57)
        Me.btnRetrieveQueryMetadata.TabIndex = 37
        Me.btnRetrieveQueryMetadata.Text = "Retrieve the Query Metadata"
        Me.btnRetrieveQueryMetadata.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRetrieveQueryMetadata.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(21, 19)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(74, 15)
        Me.Label17.TabIndex = 36
        Me.Label17.Text = "SAP Query"
        '
        'txtQueryName
        '
        Me.txtQueryName.Location = New System.Drawing.Point(109, 101)
        Me.txtQueryName.Name = "txtQueryName"
        Me.txtQueryName.Size = New System.Drawing.Size(434, 21)
        Me.txtQueryName.TabIndex = 34
        Me.txtQueryName.Text = "*"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(21, 104)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(72, 13)
        Me.Label18.TabIndex = 35
        Me.Label18.Text = "Query Name: "
        '
        'wpBAPIConfig
        '
        Me.wpBAPIConfig.Controls.Add(Me.btnGetFunctionList)
        Me.wpBAPIConfig.Controls.Add(Me.lblStatus1)
        Me.wpBAPIConfig.Controls.Add(Me.Label14)
        Me.wpBAPIConfig.Controls.Add(Me.ugFunc)
        Me.wpBAPIConfig.Controls.Add(Me.Label13)
        Me.wpBAPIConfig.Controls.Add(Me.btnGetFunctionParameters)
        Me.wpBAPIConfig.Controls.Add(Me.Label11)
        Me.wpBAPIConfig.Controls.Add(Me.txtFunctionName)
        Me.wpBAPIConfig.Controls.Add(Me.Label12)
        Me.wpBAPIConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wpBAPIConfig.IsFinishPage = False
        Me.wpBAPIConfig.Location = New System.Drawing.Point(0, 0)
        Me.wpBAPIConfig.Name = "wpBAPIConfig"
        Me.wpBAPIConfig.Size = New System.Drawing.Size(682, 444)
        Me.wpBAPIConfig.TabIndex = 2
        '
        'btnGetFunctionList
        '
        Me.btnGetFunctionList.Location = New System.Drawing.Point(546, 50)
        Me.btnGetFunctionList.Name = "btnGetFunctionList"
        Me.btnGetFunctionList.Size = New System.Drawing.Size(42, 23)
        Me.btnGetFunctionList.TabIndex = 35
        Me.btnGetFunctionList.Text = " ... "
        Me.btnGetFunctionList.UseVisualStyleBackColor = True
        '
        'lblStatus1
        '
        Me.lblStatus1.AutoSize = True
        Me.lblStatus1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus1.Location = New System.Drawing.Point(25, 159)
        Me.lblStatus1.Name = "lblStatus1"
        Me.lblStatus1.Size = New System.Drawing.Size(43, 13)
        Me.lblStatus1.TabIndex = 34
        Me.lblStatus1.Text = "{status}"
        '
        'Label14
        '
        Me.Label14.ForeColor = System.Drawing.Color.Silver
        Me.Label14.Location = New System.Drawing.Point(285, 107)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(357, 72)
        Me.Label14.TabIndex = 33
        Me.Label14.Text = "You must click this button so that ValtaTec Integration Studio can connect to, and" & _
            " retrieve the functions parameters, as well as the column layout of the table th" & _
            "at will be returned from the function."
        '
        'ugFunc
        '
        Appearance27.BackColor = System.Drawing.SystemColors.Window
        Appearance27.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.ugFunc.DisplayLayout.Appearance = Appearance27
        Me.ugFunc.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        Me.ugFunc.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugFunc.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance29.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance29.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance29.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance29.BorderColor = System.Drawing.SystemColors.Window
        Me.ugFunc.DisplayLayout.GroupByBox.Appearance = Appearance29
        Appearance31.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugFunc.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance31
        Me.ugFunc.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugFunc.DisplayLayout.GroupByBox.Hidden = True
        Appearance32.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance32.BackColor2 = System.Drawing.SystemColors.Control
        Appearance32.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance32.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugFunc.DisplayLayout.GroupByBox.PromptAppearance = Appearance32
        Me.ugFunc.DisplayLayout.MaxColScrollRegions = 1
        Me.ugFunc.DisplayLayout.MaxRowScrollRegions = 1
        Appearance28.BackColor = System.Drawing.SystemColors.Window
        Appearance28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ugFunc.DisplayLayout.Override.ActiveCellAppearance = Appearance28
        Appearance30.BackColor = System.Drawing.SystemColors.Highlight
        Appearance30.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.ugFunc.DisplayLayout.Override.ActiveRowAppearance = Appearance30
        Me.ugFunc.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.ugFunc.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.ugFunc.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.ugFunc.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance37.BackColor = System.Drawing.SystemColors.Window
        Me.ugFunc.DisplayLayout.Override.CardAreaAppearance = Appearance37
        Appearance35.BorderColor = System.Drawing.Color.Silver
        Appearance35.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.ugFunc.DisplayLayout.Override.CellAppearance = Appearance35
        Me.ugFunc.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.ugFunc.DisplayLayout.Override.CellPadding = 0
        Appearance36.BackColor = System.Drawing.SystemColors.Control
        Appearance36.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance36.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance36.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance36.BorderColor = System.Drawing.SystemColors.Window
        Me.ugFunc.DisplayLayout.Override.GroupByRowAppearance = Appearance36
        Appearance38.TextHAlignAsString = "Left"
        Me.ugFunc.DisplayLayout.Override.HeaderAppearance = Appearance38
        Me.ugFunc.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Me.ugFunc.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance39.BackColor = System.Drawing.SystemColors.Window
        Appearance39.BorderColor = System.Drawing.Color.Silver
        Me.ugFunc.DisplayLayout.Override.RowAppearance = Appearance39
        Me.ugFunc.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[True]
        Appearance41.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ugFunc.DisplayLayout.Override.TemplateAddRowAppearance = Appearance41
        Me.ugFunc.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.ugFunc.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ugFunc.Location = New System.Drawing.Point(24, 204)
        Me.ugFunc.Name = "ugFunc"
        Me.ugFunc.Size = New System.Drawing.Size(638, 230)
        Me.ugFunc.TabIndex = 32
        Me.ugFunc.Text = "UltraGrid1"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(21, 182)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(89, 15)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "Parameters: "
        '
        'btnGetFunctionParameters
        '
        Me.btnGetFunctionParameters.Image = CType(resources.GetObject("btnGetFunctionParameters.Image"), System.Drawing.Image)
        Me.btnGetFunctionParameters.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGetFunctionParameters.Location = New System.Drawing.Point(24, 96)
        Me.btnGetFunctionParameters.Name = "btnGetFunctionParameters"
        Me.btnGetFunctionParameters.Size = New System.Drawing.Size(240, 57)
        Me.btnGetFunctionParameters.TabIndex = 30
        Me.btnGetFunctionParameters.Text = "Retrieve the Function Metadata"
        Me.btnGetFunctionParameters.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnGetFunctionParameters.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(21, 20)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(104, 15)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "BAPI Function: "
        '
        'txtFunctionName
        '
        Me.txtFunctionName.Location = New System.Drawing.Point(109, 52)
        Me.txtFunctionName.Name = "txtFunctionName"
        Me.txtFunctionName.Size = New System.Drawing.Size(434, 21)
        Me.txtFunctionName.TabIndex = 27
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(21, 55)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(85, 13)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "Function Name: "
        '
        'wpSAPConnection
        '
        Me.wpSAPConnection.Controls.Add(Me.lblStatus)
        Me.wpSAPConnection.Controls.Add(Me.llTestConnection)
        Me.wpSAPConnection.Controls.Add(Me.Label16)
        Me.wpSAPConnection.Controls.Add(Me.lblProxySetup)
        Me.wpSAPConnection.Controls.Add(Me.txtHTTPTimeout)
        Me.wpSAPConnection.Controls.Add(Me.txtProxyPassword)
        Me.wpSAPConnection.Controls.Add(Me.txtProxyUser)
        Me.wpSAPConnection.Controls.Add(Me.txtProxy)
        Me.wpSAPConnection.Controls.Add(Me.lblHTTPTimeout)
        Me.wpSAPConnection.Controls.Add(Me.lblProxyPassword)
        Me.wpSAPConnection.Controls.Add(Me.lblProxyUser)
        Me.wpSAPConnection.Controls.Add(Me.lblProxy)
        Me.wpSAPConnection.Controls.Add(Me.txtClientID)
        Me.wpSAPConnection.Controls.Add(Me.txtLanguage)
        Me.wpSAPConnection.Controls.Add(Me.txtSystemNumber)
        Me.wpSAPConnection.Controls.Add(Me.txtPassword)
        Me.wpSAPConnection.Controls.Add(Me.txtUser)
        Me.wpSAPConnection.Controls.Add(Me.txtServer)
        Me.wpSAPConnection.Controls.Add(Me.cboConnectionType)
        Me.wpSAPConnection.Controls.Add(Me.Label10)
        Me.wpSAPConnection.Controls.Add(Me.Label9)
        Me.wpSAPConnection.Controls.Add(Me.Label8)
        Me.wpSAPConnection.Controls.Add(Me.Label7)
        Me.wpSAPConnection.Controls.Add(Me.Label6)
        Me.wpSAPConnection.Controls.Add(Me.lblServer)
        Me.wpSAPConnection.Controls.Add(Me.Label4)
        Me.wpSAPConnection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wpSAPConnection.IsFinishPage = False
        Me.wpSAPConnection.Location = New System.Drawing.Point(0, 0)
        Me.wpSAPConnection.Name = "wpSAPConnection"
        Me.wpSAPConnection.Size = New System.Drawing.Size(682, 444)
        Me.wpSAPConnection.TabIndex = 1
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(466, 232)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(43, 13)
        Me.lblStatus.TabIndex = 35
        Me.lblStatus.Text = "{status}"
        '
        'llTestConnection
        '
        Me.llTestConnection.AutoSize = True
        Me.llTestConnection.Location = New System.Drawing.Point(466, 211)
        Me.llTestConnection.Name = "llTestConnection"
        Me.llTestConnection.Size = New System.Drawing.Size(85, 13)
        Me.llTestConnection.TabIndex = 7
        Me.llTestConnection.TabStop = True
        Me.llTestConnection.Text = "Test Connection"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Black
        Me.Label16.Location = New System.Drawing.Point(16, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(164, 15)
        Me.Label16.TabIndex = 26
        Me.Label16.Text = "Connection Information: "
        '
        'lblProxySetup
        '
        Me.lblProxySetup.AutoSize = True
        Me.lblProxySetup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProxySetup.ForeColor = System.Drawing.Color.Black
        Me.lblProxySetup.Location = New System.Drawing.Point(16, 247)
        Me.lblProxySetup.Name = "lblProxySetup"
        Me.lblProxySetup.Size = New System.Drawing.Size(153, 15)
        Me.lblProxySetup.TabIndex = 25
        Me.lblProxySetup.Text = "Proxy Setup (optional):"
        '
        'txtHTTPTimeout
        '
        Me.txtHTTPTimeout.Location = New System.Drawing.Point(117, 351)
        Me.txtHTTPTimeout.Name = "txtHTTPTimeout"
        Me.txtHTTPTimeout.Size = New System.Drawing.Size(54, 21)
        Me.txtHTTPTimeout.TabIndex = 11
        '
        'txtProxyPassword
        '
        Me.txtProxyPassword.Location = New System.Drawing.Point(117, 325)
        Me.txtProxyPassword.Name = "txtProxyPassword"
        Me.txtProxyPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtProxyPassword.Size = New System.Drawing.Size(434, 21)
        Me.txtProxyPassword.TabIndex = 10
        '
        'txtProxyUser
        '
        Me.txtProxyUser.Location = New System.Drawing.Point(117, 299)
        Me.txtProxyUser.Name = "txtProxyUser"
        Me.txtProxyUser.Size = New System.Drawing.Size(434, 21)
        Me.txtProxyUser.TabIndex = 9
        '
        'txtProxy
        '
        Me.txtProxy.Location = New System.Drawing.Point(117, 273)
        Me.txtProxy.Name = "txtProxy"
        Me.txtProxy.Size = New System.Drawing.Size(434, 21)
        Me.txtProxy.TabIndex = 8
        '
        'lblHTTPTimeout
        '
        Me.lblHTTPTimeout.AutoSize = True
        Me.lblHTTPTimeout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHTTPTimeout.Location = New System.Drawing.Point(16, 354)
        Me.lblHTTPTimeout.Name = "lblHTTPTimeout"
        Me.lblHTTPTimeout.Size = New System.Drawing.Size(83, 13)
        Me.lblHTTPTimeout.TabIndex = 20
        Me.lblHTTPTimeout.Text = "HTTP Timeout: "
        '
        'lblProxyPassword
        '
        Me.lblProxyPassword.AutoSize = True
        Me.lblProxyPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProxyPassword.Location = New System.Drawing.Point(16, 328)
        Me.lblProxyPassword.Name = "lblProxyPassword"
        Me.lblProxyPassword.Size = New System.Drawing.Size(59, 13)
        Me.lblProxyPassword.TabIndex = 19
        Me.lblProxyPassword.Text = "Password: "
        '
        'lblProxyUser
        '
        Me.lblProxyUser.AutoSize = True
        Me.lblProxyUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProxyUser.Location = New System.Drawing.Point(16, 302)
        Me.lblProxyUser.Name = "lblProxyUser"
        Me.lblProxyUser.Size = New System.Drawing.Size(64, 13)
        Me.lblProxyUser.TabIndex = 18
        Me.lblProxyUser.Text = "User name: "
        '
        'lblProxy
        '
        Me.lblProxy.AutoSize = True
        Me.lblProxy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProxy.Location = New System.Drawing.Point(16, 276)
        Me.lblProxy.Name = "lblProxy"
        Me.lblProxy.Size = New System.Drawing.Size(39, 13)
        Me.lblProxy.TabIndex = 17
        Me.lblProxy.Text = "Proxy: "
        '
        'txtClientID
        '
        Me.txtClientID.Location = New System.Drawing.Point(117, 203)
        Me.txtClientID.Name = "txtClientID"
        Me.txtClientID.Size = New System.Drawing.Size(54, 21)
        Me.txtClientID.TabIndex = 6
        '
        'txtLanguage
        '
        Me.txtLanguage.Location = New System.Drawing.Point(117, 177)
        Me.txtLanguage.Name = "txtLanguage"
        Me.txtLanguage.Size = New System.Drawing.Size(54, 21)
        Me.txtLanguage.TabIndex = 5
        '
        'txtSystemNumber
        '
        Me.txtSystemNumber.Location = New System.Drawing.Point(117, 151)
        Me.txtSystemNumber.Name = "txtSystemNumber"
        Me.txtSystemNumber.Size = New System.Drawing.Size(54, 21)
        Me.txtSystemNumber.TabIndex = 4
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(117, 125)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(434, 21)
        Me.txtPassword.TabIndex = 3
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(117, 99)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(434, 21)
        Me.txtUser.TabIndex = 2
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(117, 73)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(434, 21)
        Me.txtServer.TabIndex = 1
        '
        'cboConnectionType
        '
        Me.cboConnectionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboConnectionType.FormattingEnabled = True
        Me.cboConnectionType.Items.AddRange(New Object() {"DIRECT", "HTTP"})
        Me.cboConnectionType.Location = New System.Drawing.Point(117, 45)
        Me.cboConnectionType.Name = "cboConnectionType"
        Me.cboConnectionType.Size = New System.Drawing.Size(155, 21)
        Me.cboConnectionType.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(16, 206)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(50, 13)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "Client ID:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(16, 180)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(61, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Language: "
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(16, 154)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "System Number:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 128)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(59, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Password: "
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 102)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "User name: "
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServer.Location = New System.Drawing.Point(16, 76)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(41, 13)
        Me.lblServer.TabIndex = 4
        Me.lblServer.Text = "Server:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(94, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Connection Type: "
        '
        'wpFinish
        '
        Me.wpFinish.Controls.Add(Me.Label23)
        Me.wpFinish.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wpFinish.IsFinishPage = True
        Me.wpFinish.Location = New System.Drawing.Point(0, 0)
        Me.wpFinish.Name = "wpFinish"
        Me.wpFinish.Size = New System.Drawing.Size(682, 444)
        Me.wpFinish.TabIndex = 6
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.Black
        Me.Label23.Location = New System.Drawing.Point(29, 32)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(66, 15)
        Me.Label23.TabIndex = 44
        Me.Label23.Text = "Finished!"
        '
        'SAPWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(682, 592)
        Me.Controls.Add(Me.Wizard1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SAPWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SAP Setup Wizard"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Wizard1.ResumeLayout(False)
        Me.wpSAPTable.ResumeLayout(False)
        Me.wpSAPTable.PerformLayout()
        Me.wpBWCubeConfig.ResumeLayout(False)
        Me.wpBWCubeConfig.PerformLayout()
        CType(Me.ugBWCube, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpQueryConfig.ResumeLayout(False)
        Me.wpQueryConfig.PerformLayout()
        CType(Me.ugQuery, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpBAPIConfig.ResumeLayout(False)
        Me.wpBAPIConfig.PerformLayout()
        CType(Me.ugFunc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wpSAPConnection.ResumeLayout(False)
        Me.wpSAPConnection.PerformLayout()
        Me.wpFinish.ResumeLayout(False)
        Me.wpFinish.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
