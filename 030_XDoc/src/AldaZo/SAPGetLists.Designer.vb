Namespace AldaZo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SAPGetLists
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SAPGetLists))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnFunctionSearch = New System.Windows.Forms.Button
        Me.txtFunctionLanguage = New System.Windows.Forms.TextBox
        Me.txtFunctionGroupName = New System.Windows.Forms.TextBox
        Me.txtFunctionFunctionName = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.chkQueryIncludeSystemObjects = New System.Windows.Forms.CheckBox
        Me.cboQueryWorkspace = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.btnQuerySearch = New System.Windows.Forms.Button
        Me.txtQueryFuncArea = New System.Windows.Forms.TextBox
        Me.txtQueryUserGroup = New System.Windows.Forms.TextBox
        Me.txtQueryName = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.btnCubeSearch = New System.Windows.Forms.Button
        Me.txtCubeCubeType = New System.Windows.Forms.TextBox
        Me.txtCubeCubeName = New System.Windows.Forms.TextBox
        Me.txtCubeCategoryName = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblCubeCubeName = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblStatus = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblHeader = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Tabs = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.ug = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.Tabs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tabs.SuspendLayout()
        Me.Panel7.SuspendLayout()
        CType(Me.ug, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.btnFunctionSearch)
        Me.UltraTabPageControl1.Controls.Add(Me.txtFunctionLanguage)
        Me.UltraTabPageControl1.Controls.Add(Me.txtFunctionGroupName)
        Me.UltraTabPageControl1.Controls.Add(Me.txtFunctionFunctionName)
        Me.UltraTabPageControl1.Controls.Add(Me.Label5)
        Me.UltraTabPageControl1.Controls.Add(Me.Label4)
        Me.UltraTabPageControl1.Controls.Add(Me.Label2)
        Me.UltraTabPageControl1.Controls.Add(Me.Label1)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(1, 23)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(684, 141)
        '
        'btnFunctionSearch
        '
        Me.btnFunctionSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFunctionSearch.Location = New System.Drawing.Point(391, 105)
        Me.btnFunctionSearch.Name = "btnFunctionSearch"
        Me.btnFunctionSearch.Size = New System.Drawing.Size(75, 23)
        Me.btnFunctionSearch.TabIndex = 19
        Me.btnFunctionSearch.Text = "Search"
        '
        'txtFunctionLanguage
        '
        Me.txtFunctionLanguage.Location = New System.Drawing.Point(101, 91)
        Me.txtFunctionLanguage.Name = "txtFunctionLanguage"
        Me.txtFunctionLanguage.Size = New System.Drawing.Size(41, 20)
        Me.txtFunctionLanguage.TabIndex = 14
        Me.txtFunctionLanguage.Text = "EN"
        '
        'txtFunctionGroupName
        '
        Me.txtFunctionGroupName.Location = New System.Drawing.Point(101, 65)
        Me.txtFunctionGroupName.Name = "txtFunctionGroupName"
        Me.txtFunctionGroupName.Size = New System.Drawing.Size(365, 20)
        Me.txtFunctionGroupName.TabIndex = 13
        Me.txtFunctionGroupName.Text = "*"
        '
        'txtFunctionFunctionName
        '
        Me.txtFunctionFunctionName.Location = New System.Drawing.Point(101, 39)
        Me.txtFunctionFunctionName.Name = "txtFunctionFunctionName"
        Me.txtFunctionFunctionName.Size = New System.Drawing.Size(365, 20)
        Me.txtFunctionFunctionName.TabIndex = 12
        Me.txtFunctionFunctionName.Text = "*"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(10, 94)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Language: "
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(10, 68)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Group Name: "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(10, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Function Name: "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Search Parameters"
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.chkQueryIncludeSystemObjects)
        Me.UltraTabPageControl2.Controls.Add(Me.cboQueryWorkspace)
        Me.UltraTabPageControl2.Controls.Add(Me.Label10)
        Me.UltraTabPageControl2.Controls.Add(Me.btnQuerySearch)
        Me.UltraTabPageControl2.Controls.Add(Me.txtQueryFuncArea)
        Me.UltraTabPageControl2.Controls.Add(Me.txtQueryUserGroup)
        Me.UltraTabPageControl2.Controls.Add(Me.txtQueryName)
        Me.UltraTabPageControl2.Controls.Add(Me.Label6)
        Me.UltraTabPageControl2.Controls.Add(Me.Label7)
        Me.UltraTabPageControl2.Controls.Add(Me.Label8)
        Me.UltraTabPageControl2.Controls.Add(Me.Label9)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(684, 141)
        '
        'chkQueryIncludeSystemObjects
        '
        Me.chkQueryIncludeSystemObjects.AutoSize = True
        Me.chkQueryIncludeSystemObjects.BackColor = System.Drawing.Color.Transparent
        Me.chkQueryIncludeSystemObjects.Location = New System.Drawing.Point(255, 34)
        Me.chkQueryIncludeSystemObjects.Name = "chkQueryIncludeSystemObjects"
        Me.chkQueryIncludeSystemObjects.Size = New System.Drawing.Size(137, 17)
        Me.chkQueryIncludeSystemObjects.TabIndex = 30
        Me.chkQueryIncludeSystemObjects.Text = "Include System Objects"
        Me.chkQueryIncludeSystemObjects.UseVisualStyleBackColor = False
        '
        'cboQueryWorkspace
        '
        Me.cboQueryWorkspace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboQueryWorkspace.FormattingEnabled = True
        Me.cboQueryWorkspace.Items.AddRange(New Object() {"Global", "Standard"})
        Me.cboQueryWorkspace.Location = New System.Drawing.Point(100, 32)
        Me.cboQueryWorkspace.Name = "cboQueryWorkspace"
        Me.cboQueryWorkspace.Size = New System.Drawing.Size(126, 21)
        Me.cboQueryWorkspace.TabIndex = 29
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(9, 37)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(68, 13)
        Me.Label10.TabIndex = 28
        Me.Label10.Text = "Workspace: "
        '
        'btnQuerySearch
        '
        Me.btnQuerySearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnQuerySearch.Location = New System.Drawing.Point(493, 109)
        Me.btnQuerySearch.Name = "btnQuerySearch"
        Me.btnQuerySearch.Size = New System.Drawing.Size(75, 23)
        Me.btnQuerySearch.TabIndex = 27
        Me.btnQuerySearch.Text = "Search"
        '
        'txtQueryFuncArea
        '
        Me.txtQueryFuncArea.Location = New System.Drawing.Point(100, 110)
        Me.txtQueryFuncArea.Name = "txtQueryFuncArea"
        Me.txtQueryFuncArea.Size = New System.Drawing.Size(365, 20)
        Me.txtQueryFuncArea.TabIndex = 26
        Me.txtQueryFuncArea.Text = "*"
        '
        'txtQueryUserGroup
        '
        Me.txtQueryUserGroup.Location = New System.Drawing.Point(100, 84)
        Me.txtQueryUserGroup.Name = "txtQueryUserGroup"
        Me.txtQueryUserGroup.Size = New System.Drawing.Size(365, 20)
        Me.txtQueryUserGroup.TabIndex = 25
        Me.txtQueryUserGroup.Text = "*"
        '
        'txtQueryName
        '
        Me.txtQueryName.Location = New System.Drawing.Point(100, 58)
        Me.txtQueryName.Name = "txtQueryName"
        Me.txtQueryName.Size = New System.Drawing.Size(365, 20)
        Me.txtQueryName.TabIndex = 24
        Me.txtQueryName.Text = "*"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(9, 113)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(59, 13)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "Func Area:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(9, 87)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(70, 13)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "User Group:  "
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(9, 61)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 13)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Query Name: "
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(9, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(114, 13)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Search Parameters"
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.btnCubeSearch)
        Me.UltraTabPageControl3.Controls.Add(Me.txtCubeCubeType)
        Me.UltraTabPageControl3.Controls.Add(Me.txtCubeCubeName)
        Me.UltraTabPageControl3.Controls.Add(Me.txtCubeCategoryName)
        Me.UltraTabPageControl3.Controls.Add(Me.Label11)
        Me.UltraTabPageControl3.Controls.Add(Me.lblCubeCubeName)
        Me.UltraTabPageControl3.Controls.Add(Me.Label13)
        Me.UltraTabPageControl3.Controls.Add(Me.Label14)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(684, 141)
        '
        'btnCubeSearch
        '
        Me.btnCubeSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCubeSearch.Location = New System.Drawing.Point(482, 93)
        Me.btnCubeSearch.Name = "btnCubeSearch"
        Me.btnCubeSearch.Size = New System.Drawing.Size(75, 23)
        Me.btnCubeSearch.TabIndex = 27
        Me.btnCubeSearch.Text = "Search"
        '
        'txtCubeCubeType
        '
        Me.txtCubeCubeType.Location = New System.Drawing.Point(100, 93)
        Me.txtCubeCubeType.Name = "txtCubeCubeType"
        Me.txtCubeCubeType.Size = New System.Drawing.Size(365, 20)
        Me.txtCubeCubeType.TabIndex = 26
        '
        'txtCubeCubeName
        '
        Me.txtCubeCubeName.Location = New System.Drawing.Point(100, 67)
        Me.txtCubeCubeName.Name = "txtCubeCubeName"
        Me.txtCubeCubeName.Size = New System.Drawing.Size(365, 20)
        Me.txtCubeCubeName.TabIndex = 25
        '
        'txtCubeCategoryName
        '
        Me.txtCubeCategoryName.Location = New System.Drawing.Point(100, 41)
        Me.txtCubeCategoryName.Name = "txtCubeCategoryName"
        Me.txtCubeCategoryName.Size = New System.Drawing.Size(365, 20)
        Me.txtCubeCategoryName.TabIndex = 24
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(9, 96)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(65, 13)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "Cube Type: "
        '
        'lblCubeCubeName
        '
        Me.lblCubeCubeName.AutoSize = True
        Me.lblCubeCubeName.BackColor = System.Drawing.Color.Transparent
        Me.lblCubeCubeName.Location = New System.Drawing.Point(9, 70)
        Me.lblCubeCubeName.Name = "lblCubeCubeName"
        Me.lblCubeCubeName.Size = New System.Drawing.Size(69, 13)
        Me.lblCubeCubeName.TabIndex = 22
        Me.lblCubeCubeName.Text = "Cube Name: "
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(9, 44)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(55, 13)
        Me.Label13.TabIndex = 21
        Me.Label13.Text = "Category: "
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(9, 15)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(114, 13)
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "Search Parameters"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblStatus)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 510)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(700, 44)
        Me.Panel1.TabIndex = 23
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(13, 16)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(55, 13)
        Me.lblStatus.TabIndex = 7
        Me.lblStatus.Text = "{lblStatus}"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnCancel)
        Me.Panel2.Controls.Add(Me.btnOK)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(500, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(200, 44)
        Me.Panel2.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(113, 11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 19
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(22, 11)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 18
        Me.btnOK.Text = "OK"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.lblDescription)
        Me.Panel3.Controls.Add(Me.lblHeader)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(700, 48)
        Me.Panel3.TabIndex = 22
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(75, 25)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(320, 13)
        Me.lblDescription.TabIndex = 6
        Me.lblDescription.Text = "This search utility will help you to select a Function from the system"
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(75, 7)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(143, 13)
        Me.lblHeader.TabIndex = 5
        Me.lblHeader.Text = "Functions Selection List"
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 44)
        Me.Label3.TabIndex = 4
        '
        'Tabs
        '
        Me.Tabs.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.Tabs.Controls.Add(Me.UltraTabPageControl1)
        Me.Tabs.Controls.Add(Me.UltraTabPageControl2)
        Me.Tabs.Controls.Add(Me.UltraTabPageControl3)
        Me.Tabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tabs.Location = New System.Drawing.Point(0, 0)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.Tabs.Size = New System.Drawing.Size(688, 167)
        Me.Tabs.TabIndex = 24
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "Functions"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "Queries"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Text = "Cubes"
        Me.Tabs.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(684, 141)
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(0, 48)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(6, 462)
        Me.Panel4.TabIndex = 25
        '
        'Panel5
        '
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(694, 48)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(6, 462)
        Me.Panel5.TabIndex = 26
        '
        'Panel6
        '
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(6, 48)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(688, 6)
        Me.Panel6.TabIndex = 27
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Tabs)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(6, 54)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(688, 167)
        Me.Panel7.TabIndex = 28
        '
        'ug
        '
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.ug.DisplayLayout.Appearance = Appearance1
        Me.ug.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        Me.ug.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ug.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.ug.DisplayLayout.GroupByBox.Appearance = Appearance2
        Appearance8.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ug.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance8
        Me.ug.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ug.DisplayLayout.GroupByBox.Hidden = True
        Appearance9.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance9.BackColor2 = System.Drawing.SystemColors.Control
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance9.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ug.DisplayLayout.GroupByBox.PromptAppearance = Appearance9
        Me.ug.DisplayLayout.MaxColScrollRegions = 1
        Me.ug.DisplayLayout.MaxRowScrollRegions = 1
        Appearance3.BackColor = System.Drawing.SystemColors.Highlight
        Appearance3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ug.DisplayLayout.Override.ActiveCellAppearance = Appearance3
        Appearance13.BackColor = System.Drawing.SystemColors.Highlight
        Appearance13.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.ug.DisplayLayout.Override.ActiveRowAppearance = Appearance13
        Me.ug.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.ug.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.ug.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.ug.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.ug.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[True]
        Me.ug.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.[False]
        Me.ug.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Me.ug.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.ug.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Me.ug.DisplayLayout.Override.CardAreaAppearance = Appearance11
        Appearance10.BorderColor = System.Drawing.Color.Silver
        Appearance10.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.ug.DisplayLayout.Override.CellAppearance = Appearance10
        Me.ug.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.ug.DisplayLayout.Override.CellPadding = 0
        Appearance12.BackColor = System.Drawing.SystemColors.Control
        Appearance12.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance12.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance12.BorderColor = System.Drawing.SystemColors.Window
        Me.ug.DisplayLayout.Override.GroupByRowAppearance = Appearance12
        Appearance4.TextHAlignAsString = "Left"
        Me.ug.DisplayLayout.Override.HeaderAppearance = Appearance4
        Me.ug.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Me.ug.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Appearance5.BorderColor = System.Drawing.Color.Silver
        Me.ug.DisplayLayout.Override.RowAppearance = Appearance5
        Me.ug.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Me.ug.DisplayLayout.Override.SelectedCellAppearance = Appearance6
        Appearance7.BackColor = System.Drawing.SystemColors.Highlight
        Me.ug.DisplayLayout.Override.SelectedRowAppearance = Appearance7
        Me.ug.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ug.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ug.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.[Single]
        Appearance14.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ug.DisplayLayout.Override.TemplateAddRowAppearance = Appearance14
        Me.ug.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.ug.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ug.Location = New System.Drawing.Point(6, 221)
        Me.ug.Name = "ug"
        Me.ug.Size = New System.Drawing.Size(688, 289)
        Me.ug.TabIndex = 29
        Me.ug.Text = "UltraGrid1"
        '
        'SAPGetLists
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 554)
        Me.Controls.Add(Me.ug)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SAPGetLists"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SAP Get List"
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.Tabs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tabs.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        CType(Me.ug, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents Tabs As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents ug As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnFunctionSearch As System.Windows.Forms.Button
    Friend WithEvents txtFunctionLanguage As System.Windows.Forms.TextBox
    Friend WithEvents txtFunctionGroupName As System.Windows.Forms.TextBox
    Friend WithEvents txtFunctionFunctionName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboQueryWorkspace As ComboBox
    Friend WithEvents Label10 As Label
    Friend WithEvents btnQuerySearch As Button
    Friend WithEvents txtQueryFuncArea As TextBox
    Friend WithEvents txtQueryUserGroup As TextBox
    Friend WithEvents txtQueryName As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents chkQueryIncludeSystemObjects As CheckBox
    Friend WithEvents btnCubeSearch As Button
    Friend WithEvents txtCubeCubeType As TextBox
    Friend WithEvents txtCubeCubeName As TextBox
    Friend WithEvents txtCubeCategoryName As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents lblCubeCubeName As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
End Class
End Namespace
