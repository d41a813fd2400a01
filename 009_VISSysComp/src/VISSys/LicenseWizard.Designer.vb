Option Strict Off
Option Explicit On
Namespace VISSys
Partial Class LicenseWizard
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Header1 As VIS.Gui.Wizard.Header

    Friend WithEvents Wiz As VIS.Gui.Wizard.Wizard
    Friend WithEvents Welcome As VIS.Gui.Wizard.WizardPage

    Friend WithEvents InternetConnected As VIS.Gui.Wizard.WizardPage
    Friend WithEvents WebService As VIS.Gui.Wizard.WizardPage
    Friend WithEvents ViaEmail As VIS.Gui.Wizard.WizardPage
    Friend WithEvents FinishedSuccess As VIS.Gui.Wizard.WizardPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblKeyType As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents k1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoActivateNow As System.Windows.Forms.RadioButton
    Friend WithEvents rdoActivateEmail As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNoActivate As System.Windows.Forms.RadioButton
    Friend WithEvents lblNoActivateMsg As System.Windows.Forms.Label
    Friend WithEvents lblWSStatus As System.Windows.Forms.Label
    Friend WithEvents WSProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblFinishedHeader As System.Windows.Forms.Label
    Friend WithEvents txtFinishedDetail As System.Windows.Forms.TextBox
    Friend WithEvents k5 As System.Windows.Forms.TextBox
    Friend WithEvents k4 As System.Windows.Forms.TextBox
    Friend WithEvents k3 As System.Windows.Forms.TextBox
    Friend WithEvents k2 As System.Windows.Forms.TextBox
    Friend WithEvents CheckPic As System.Windows.Forms.PictureBox
    Friend WithEvents UserInfo As VIS.Gui.Wizard.WizardPage
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cboStates As System.Windows.Forms.ComboBox
    Friend WithEvents cboCountries As System.Windows.Forms.ComboBox
    Friend WithEvents txtPostalCode As System.Windows.Forms.TextBox
    Friend WithEvents txtProvinceRegion As System.Windows.Forms.TextBox
    Friend WithEvents txtZipCode As System.Windows.Forms.TextBox
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtCity As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress2 As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress1 As System.Windows.Forms.TextBox
    Friend WithEvents txtEmailAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents btnActivateNow As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkGetNewsletter As System.Windows.Forms.CheckBox
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents btnCopyEmailText As System.Windows.Forms.Button
    Friend WithEvents lblCurrentStatus As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LicenseWizard))
        Me.Header1 = New VIS.Gui.Wizard.Header
        Me.Wiz = New VIS.Gui.Wizard.Wizard
        Me.Welcome = New VIS.Gui.Wizard.WizardPage
        Me.lblCurrentStatus = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.CheckPic = New System.Windows.Forms.PictureBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblKeyType = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.k5 = New System.Windows.Forms.TextBox
        Me.k4 = New System.Windows.Forms.TextBox
        Me.k3 = New System.Windows.Forms.TextBox
        Me.k2 = New System.Windows.Forms.TextBox
        Me.k1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.FinishedSuccess = New VIS.Gui.Wizard.WizardPage
        Me.txtFinishedDetail = New System.Windows.Forms.TextBox
        Me.lblFinishedHeader = New System.Windows.Forms.Label
        Me.PictureBox6 = New System.Windows.Forms.PictureBox
        Me.ViaEmail = New VIS.Gui.Wizard.WizardPage
        Me.btnCopyEmailText = New System.Windows.Forms.Button
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.WebService = New VIS.Gui.Wizard.WizardPage
        Me.btnActivateNow = New System.Windows.Forms.Button
        Me.Label22 = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.WSProgress = New System.Windows.Forms.ProgressBar
        Me.lblWSStatus = New System.Windows.Forms.Label
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.InternetConnected = New VIS.Gui.Wizard.WizardPage
        Me.lblNoActivateMsg = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdoNoActivate = New System.Windows.Forms.RadioButton
        Me.rdoActivateEmail = New System.Windows.Forms.RadioButton
        Me.rdoActivateNow = New System.Windows.Forms.RadioButton
        Me.Label7 = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.UserInfo = New VIS.Gui.Wizard.WizardPage
        Me.chkGetNewsletter = New System.Windows.Forms.CheckBox
        Me.txtEmailAddress = New System.Windows.Forms.TextBox
        Me.lblEmail = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtPostalCode = New System.Windows.Forms.TextBox
        Me.txtProvinceRegion = New System.Windows.Forms.TextBox
        Me.cboCountries = New System.Windows.Forms.ComboBox
        Me.txtZipCode = New System.Windows.Forms.TextBox
        Me.cboStates = New System.Windows.Forms.ComboBox
        Me.txtLastName = New System.Windows.Forms.TextBox
        Me.txtCity = New System.Windows.Forms.TextBox
        Me.txtAddress2 = New System.Windows.Forms.TextBox
        Me.txtAddress1 = New System.Windows.Forms.TextBox
        Me.txtCompany = New System.Windows.Forms.TextBox
        Me.txtFirstName = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Wiz.SuspendLayout()
        Me.Welcome.SuspendLayout()
        Me.FinishedSuccess.SuspendLayout()
        Me.ViaEmail.SuspendLayout()
        Me.WebService.SuspendLayout()
        Me.InternetConnected.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.UserInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Header1
        '
        Me.Header1.BackColor = System.Drawing.SystemColors.Control
        Me.Header1.CausesValidation = False
        Me.Header1.Description = "Welcome and thank you for purchasing this PeldeVik software product. " & _
            " This wizard will guide you through activating your new software!"
        Me.Header1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Header1.Image = CType(resources.GetObject("Header1.Image"), System.Drawing.Image)
        Me.Header1.Location = New System.Drawing.Point(0, 0)
        Me.Header1.Name = "Header1"
        Me.Header1.Size = New System.Drawing.Size(634, 64)
        Me.Header1.TabIndex = 0
        Me.Header1.Title = "PeldeVik Licence Manager"
        '
        'Wiz
        '
        Me.Wiz.Controls.Add(Me.Welcome)
        Me.Wiz.Controls.Add(Me.FinishedSuccess)
        Me.Wiz.Controls.Add(Me.ViaEmail)
        Me.Wiz.Controls.Add(Me.WebService)
        Me.Wiz.Controls.Add(Me.InternetConnected)
        Me.Wiz.Controls.Add(Me.UserInfo)
        Me.Wiz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Wiz.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wiz.Location = New System.Drawing.Point(0, 64)
        Me.Wiz.Name = "Wiz"
        Me.Wiz.Pages.AddRange(New VIS.Gui.Wizard.WizardPage() {Me.Welcome, Me.UserInfo, Me.InternetConnected, Me.WebService, Me.ViaEmail, Me.FinishedSuccess})
        Me.Wiz.Size = New System.Drawing.Size(634, 336)
        Me.Wiz.TabIndex = 0
        '
        'Welcome
        '
        Me.Welcome.Controls.Add(Me.lblCurrentStatus)
        Me.Welcome.Controls.Add(Me.lblCopyright)
        Me.Welcome.Controls.Add(Me.CheckPic)
        Me.Welcome.Controls.Add(Me.Label6)
        Me.Welcome.Controls.Add(Me.lblKeyType)
        Me.Welcome.Controls.Add(Me.Label5)
        Me.Welcome.Controls.Add(Me.k5)
        Me.Welcome.Controls.Add(Me.k4)
        Me.Welcome.Controls.Add(Me.k3)
        Me.Welcome.Controls.Add(Me.k2)
        Me.Welcome.Controls.Add(Me.k1)
        Me.Welcome.Controls.Add(Me.Label1)
        Me.Welcome.Controls.Add(Me.Label2)
        Me.Welcome.Controls.Add(Me.Label3)
        Me.Welcome.Controls.Add(Me.Label4)
        Me.Welcome.Controls.Add(Me.PictureBox1)
        Me.Welcome.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Welcome.IsFinishPage = False
        Me.Welcome.Location = New System.Drawing.Point(0, 0)
        Me.Welcome.Name = "Welcome"
        Me.Welcome.Size = New System.Drawing.Size(634, 288)
        Me.Welcome.TabIndex = 1
        '
        'lblCurrentStatus
        '
        Me.lblCurrentStatus.Location = New System.Drawing.Point(212, 160)
        Me.lblCurrentStatus.Name = "lblCurrentStatus"
        Me.lblCurrentStatus.Size = New System.Drawing.Size(336, 23)
        Me.lblCurrentStatus.TabIndex = 33
        '
        'lblCopyright
        '
        Me.lblCopyright.ForeColor = System.Drawing.Color.Silver
        Me.lblCopyright.Location = New System.Drawing.Point(208, 264)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(412, 20)
        Me.lblCopyright.TabIndex = 32
        Me.lblCopyright.Text = "Copyright (c) 2005 - PeldeVik, Inc"
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CheckPic
        '
        Me.CheckPic.Image = CType(resources.GetObject("CheckPic.Image"), System.Drawing.Image)
        Me.CheckPic.Location = New System.Drawing.Point(552, 132)
        Me.CheckPic.Name = "CheckPic"
        Me.CheckPic.Size = New System.Drawing.Size(16, 16)
        Me.CheckPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.CheckPic.TabIndex = 31
        Me.CheckPic.TabStop = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(212, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(352, 36)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Otherwise, if you would like to use the software in Trial mode, simply click Next" & _
            " using the default trial key."
        '
        'lblKeyType
        '
        Me.lblKeyType.Location = New System.Drawing.Point(212, 132)
        Me.lblKeyType.Name = "lblKeyType"
        Me.lblKeyType.Size = New System.Drawing.Size(336, 23)
        Me.lblKeyType.TabIndex = 29
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(212, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(352, 20)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "If you have a valid serial number, please enter it below. "
        '
        'k5
        '
        Me.k5.Location = New System.Drawing.Point(480, 88)
        Me.k5.MaxLength = 4
        Me.k5.Name = "k5"
        Me.k5.Size = New System.Drawing.Size(48, 21)
        Me.k5.TabIndex = 4
        Me.k5.Text = "7445"
        Me.k5.WordWrap = False
        '
        'k4
        '
        Me.k4.Location = New System.Drawing.Point(416, 88)
        Me.k4.MaxLength = 4
        Me.k4.Name = "k4"
        Me.k4.Size = New System.Drawing.Size(48, 21)
        Me.k4.TabIndex = 3
        Me.k4.Text = "4788"
        Me.k4.WordWrap = False
        '
        'k3
        '
        Me.k3.Location = New System.Drawing.Point(352, 88)
        Me.k3.MaxLength = 4
        Me.k3.Name = "k3"
        Me.k3.Size = New System.Drawing.Size(48, 21)
        Me.k3.TabIndex = 2
        Me.k3.Text = "9456"
        Me.k3.WordWrap = False
        '
        'k2
        '
        Me.k2.Location = New System.Drawing.Point(284, 88)
        Me.k2.MaxLength = 4
        Me.k2.Name = "k2"
        Me.k2.Size = New System.Drawing.Size(48, 21)
        Me.k2.TabIndex = 1
        Me.k2.Text = "0131"
        Me.k2.WordWrap = False
        '
        'k1
        '
        Me.k1.Location = New System.Drawing.Point(216, 88)
        Me.k1.MaxLength = 4
        Me.k1.Name = "k1"
        Me.k1.Size = New System.Drawing.Size(48, 21)
        Me.k1.TabIndex = 0
        Me.k1.Text = "5028"
        Me.k1.WordWrap = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(264, 92)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(20, 23)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = " - "
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(332, 92)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 23)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = " - "
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(396, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(20, 23)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = " - "
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(464, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(20, 23)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = " - "
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 288)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'FinishedSuccess
        '
        Me.FinishedSuccess.Controls.Add(Me.txtFinishedDetail)
        Me.FinishedSuccess.Controls.Add(Me.lblFinishedHeader)
        Me.FinishedSuccess.Controls.Add(Me.PictureBox6)
        Me.FinishedSuccess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FinishedSuccess.IsFinishPage = True
        Me.FinishedSuccess.Location = New System.Drawing.Point(0, 0)
        Me.FinishedSuccess.Name = "FinishedSuccess"
        Me.FinishedSuccess.Size = New System.Drawing.Size(634, 288)
        Me.FinishedSuccess.TabIndex = 7
        '
        'txtFinishedDetail
        '
        Me.txtFinishedDetail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFinishedDetail.Location = New System.Drawing.Point(212, 52)
        Me.txtFinishedDetail.Multiline = True
        Me.txtFinishedDetail.Name = "txtFinishedDetail"
        Me.txtFinishedDetail.Size = New System.Drawing.Size(392, 224)
        Me.txtFinishedDetail.TabIndex = 4
        Me.txtFinishedDetail.Text = ""
        '
        'lblFinishedHeader
        '
        Me.lblFinishedHeader.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFinishedHeader.Location = New System.Drawing.Point(216, 16)
        Me.lblFinishedHeader.Name = "lblFinishedHeader"
        Me.lblFinishedHeader.Size = New System.Drawing.Size(392, 32)
        Me.lblFinishedHeader.TabIndex = 2
        Me.lblFinishedHeader.Text = "You have successfully activated the software!"
        '
        'PictureBox6
        '
        Me.PictureBox6.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(200, 288)
        Me.PictureBox6.TabIndex = 1
        Me.PictureBox6.TabStop = False
        '
        'ViaEmail
        '
        Me.ViaEmail.Controls.Add(Me.btnCopyEmailText)
        Me.ViaEmail.Controls.Add(Me.txtEmail)
        Me.ViaEmail.Controls.Add(Me.Label8)
        Me.ViaEmail.Controls.Add(Me.PictureBox4)
        Me.ViaEmail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViaEmail.IsFinishPage = False
        Me.ViaEmail.Location = New System.Drawing.Point(0, 0)
        Me.ViaEmail.Name = "ViaEmail"
        Me.ViaEmail.Size = New System.Drawing.Size(634, 288)
        Me.ViaEmail.TabIndex = 5
        '
        'btnCopyEmailText
        '
        Me.btnCopyEmailText.Image = CType(resources.GetObject("btnCopyEmailText.Image"), System.Drawing.Image)
        Me.btnCopyEmailText.Location = New System.Drawing.Point(580, 64)
        Me.btnCopyEmailText.Name = "btnCopyEmailText"
        Me.btnCopyEmailText.Size = New System.Drawing.Size(40, 23)
        Me.btnCopyEmailText.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnCopyEmailText, "Copy the e-mail text to the clipboard")
        '
        'txtEmail
        '
        Me.txtEmail.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail.Location = New System.Drawing.Point(212, 88)
        Me.txtEmail.Multiline = True
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtEmail.Size = New System.Drawing.Size(412, 188)
        Me.txtEmail.TabIndex = 3
        Me.txtEmail.Text = ""
        Me.txtEmail.WordWrap = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(212, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(404, 72)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Activating through e-mail is very easy.  Simply copy the text from the window bel" & _
            "ow and paste it into a new e-mail message.  Send the e-mail to vis@relationalsol" & _
            "utions.example.   We will process your request quickly and send you back an activate" & _
            "d license file with full instructions.  Thank you!"
        '
        'PictureBox4
        '
        Me.PictureBox4.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(200, 288)
        Me.PictureBox4.TabIndex = 1
        Me.PictureBox4.TabStop = False
        '
        'WebService
        '
        Me.WebService.Controls.Add(Me.btnActivateNow)
        Me.WebService.Controls.Add(Me.Label22)
        Me.WebService.Controls.Add(Me.lblStatus)
        Me.WebService.Controls.Add(Me.WSProgress)
        Me.WebService.Controls.Add(Me.lblWSStatus)
        Me.WebService.Controls.Add(Me.PictureBox3)
        Me.WebService.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebService.IsFinishPage = False
        Me.WebService.Location = New System.Drawing.Point(0, 0)
        Me.WebService.Name = "WebService"
        Me.WebService.Size = New System.Drawing.Size(634, 288)
        Me.WebService.TabIndex = 4
        '
        'btnActivateNow
        '
        Me.btnActivateNow.Location = New System.Drawing.Point(216, 44)
        Me.btnActivateNow.Name = "btnActivateNow"
        Me.btnActivateNow.Size = New System.Drawing.Size(160, 23)
        Me.btnActivateNow.TabIndex = 6
        Me.btnActivateNow.Text = "Activate Now"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(216, 8)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(384, 23)
        Me.Label22.TabIndex = 5
        Me.Label22.Text = "Click the 'Activate Now' button below to start the process"""
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(216, 140)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(384, 136)
        Me.lblStatus.TabIndex = 4
        '
        'WSProgress
        '
        Me.WSProgress.Location = New System.Drawing.Point(216, 112)
        Me.WSProgress.Name = "WSProgress"
        Me.WSProgress.Size = New System.Drawing.Size(384, 23)
        Me.WSProgress.TabIndex = 3
        '
        'lblWSStatus
        '
        Me.lblWSStatus.Location = New System.Drawing.Point(216, 88)
        Me.lblWSStatus.Name = "lblWSStatus"
        Me.lblWSStatus.Size = New System.Drawing.Size(384, 23)
        Me.lblWSStatus.TabIndex = 2
        '
        'PictureBox3
        '
        Me.PictureBox3.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(200, 288)
        Me.PictureBox3.TabIndex = 1
        Me.PictureBox3.TabStop = False
        '
        'InternetConnected
        '
        Me.InternetConnected.Controls.Add(Me.lblNoActivateMsg)
        Me.InternetConnected.Controls.Add(Me.GroupBox1)
        Me.InternetConnected.Controls.Add(Me.Label7)
        Me.InternetConnected.Controls.Add(Me.PictureBox2)
        Me.InternetConnected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InternetConnected.IsFinishPage = False
        Me.InternetConnected.Location = New System.Drawing.Point(0, 0)
        Me.InternetConnected.Name = "InternetConnected"
        Me.InternetConnected.Size = New System.Drawing.Size(634, 288)
        Me.InternetConnected.TabIndex = 3
        '
        'lblNoActivateMsg
        '
        Me.lblNoActivateMsg.Location = New System.Drawing.Point(220, 168)
        Me.lblNoActivateMsg.Name = "lblNoActivateMsg"
        Me.lblNoActivateMsg.Size = New System.Drawing.Size(344, 76)
        Me.lblNoActivateMsg.TabIndex = 31
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdoNoActivate)
        Me.GroupBox1.Controls.Add(Me.rdoActivateEmail)
        Me.GroupBox1.Controls.Add(Me.rdoActivateNow)
        Me.GroupBox1.Location = New System.Drawing.Point(216, 52)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(348, 104)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        '
        'rdoNoActivate
        '
        Me.rdoNoActivate.Location = New System.Drawing.Point(12, 68)
        Me.rdoNoActivate.Name = "rdoNoActivate"
        Me.rdoNoActivate.Size = New System.Drawing.Size(320, 24)
        Me.rdoNoActivate.TabIndex = 2
        Me.rdoNoActivate.Text = "I do not want to activate at this time."
        '
        'rdoActivateEmail
        '
        Me.rdoActivateEmail.Location = New System.Drawing.Point(12, 44)
        Me.rdoActivateEmail.Name = "rdoActivateEmail"
        Me.rdoActivateEmail.Size = New System.Drawing.Size(320, 24)
        Me.rdoActivateEmail.TabIndex = 1
        Me.rdoActivateEmail.Text = "Yes, but I would like to activate through e-mail"
        '
        'rdoActivateNow
        '
        Me.rdoActivateNow.Checked = True
        Me.rdoActivateNow.Location = New System.Drawing.Point(12, 20)
        Me.rdoActivateNow.Name = "rdoActivateNow"
        Me.rdoActivateNow.Size = New System.Drawing.Size(320, 24)
        Me.rdoActivateNow.TabIndex = 0
        Me.rdoActivateNow.TabStop = True
        Me.rdoActivateNow.Text = "Yes, activate this software now through the internet"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(216, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(352, 40)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "This software requires activation via the Internet, or through e-mail.  Would you " & _
            "like to activate the software now?"
        '
        'PictureBox2
        '
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(200, 288)
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'UserInfo
        '
        Me.UserInfo.Controls.Add(Me.chkGetNewsletter)
        Me.UserInfo.Controls.Add(Me.txtEmailAddress)
        Me.UserInfo.Controls.Add(Me.lblEmail)
        Me.UserInfo.Controls.Add(Me.Label21)
        Me.UserInfo.Controls.Add(Me.txtPostalCode)
        Me.UserInfo.Controls.Add(Me.txtProvinceRegion)
        Me.UserInfo.Controls.Add(Me.cboCountries)
        Me.UserInfo.Controls.Add(Me.txtZipCode)
        Me.UserInfo.Controls.Add(Me.cboStates)
        Me.UserInfo.Controls.Add(Me.txtLastName)
        Me.UserInfo.Controls.Add(Me.txtCity)
        Me.UserInfo.Controls.Add(Me.txtAddress2)
        Me.UserInfo.Controls.Add(Me.txtAddress1)
        Me.UserInfo.Controls.Add(Me.txtCompany)
        Me.UserInfo.Controls.Add(Me.txtFirstName)
        Me.UserInfo.Controls.Add(Me.Label20)
        Me.UserInfo.Controls.Add(Me.Label19)
        Me.UserInfo.Controls.Add(Me.Label18)
        Me.UserInfo.Controls.Add(Me.Label17)
        Me.UserInfo.Controls.Add(Me.Label16)
        Me.UserInfo.Controls.Add(Me.Label15)
        Me.UserInfo.Controls.Add(Me.Label14)
        Me.UserInfo.Controls.Add(Me.Label13)
        Me.UserInfo.Controls.Add(Me.Label12)
        Me.UserInfo.Controls.Add(Me.Label11)
        Me.UserInfo.Controls.Add(Me.Label10)
        Me.UserInfo.Controls.Add(Me.Label9)
        Me.UserInfo.Controls.Add(Me.PictureBox5)
        Me.UserInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserInfo.IsFinishPage = False
        Me.UserInfo.Location = New System.Drawing.Point(0, 0)
        Me.UserInfo.Name = "UserInfo"
        Me.UserInfo.Size = New System.Drawing.Size(634, 288)
        Me.UserInfo.TabIndex = 8
        '
        'chkGetNewsletter
        '
        Me.chkGetNewsletter.Checked = True
        Me.chkGetNewsletter.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGetNewsletter.Location = New System.Drawing.Point(480, 4)
        Me.chkGetNewsletter.Name = "chkGetNewsletter"
        Me.chkGetNewsletter.Size = New System.Drawing.Size(152, 24)
        Me.chkGetNewsletter.TabIndex = 28
        Me.chkGetNewsletter.Text = "Receive VIS newsletter"
        Me.ToolTip1.SetToolTip(Me.chkGetNewsletter, "Would you like to receive the free ValtaTec Integration Studio newsletter?")
        '
        'txtEmailAddress
        '
        Me.txtEmailAddress.Location = New System.Drawing.Point(284, 52)
        Me.txtEmailAddress.MaxLength = 128
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.Size = New System.Drawing.Size(332, 21)
        Me.txtEmailAddress.TabIndex = 5
        Me.txtEmailAddress.Text = ""
        Me.txtEmailAddress.WordWrap = False
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(212, 56)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(72, 20)
        Me.lblEmail.TabIndex = 4
        Me.lblEmail.Text = "E-mail:"
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(212, 8)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(140, 20)
        Me.Label21.TabIndex = 27
        Me.Label21.Text = "User information"
        '
        'txtPostalCode
        '
        Me.txtPostalCode.Location = New System.Drawing.Point(316, 252)
        Me.txtPostalCode.MaxLength = 128
        Me.txtPostalCode.Name = "txtPostalCode"
        Me.txtPostalCode.Size = New System.Drawing.Size(300, 21)
        Me.txtPostalCode.TabIndex = 24
        Me.txtPostalCode.Text = ""
        Me.txtPostalCode.WordWrap = False
        '
        'txtProvinceRegion
        '
        Me.txtProvinceRegion.Location = New System.Drawing.Point(316, 228)
        Me.txtProvinceRegion.MaxLength = 128
        Me.txtProvinceRegion.Name = "txtProvinceRegion"
        Me.txtProvinceRegion.Size = New System.Drawing.Size(300, 21)
        Me.txtProvinceRegion.TabIndex = 22
        Me.txtProvinceRegion.Text = ""
        Me.txtProvinceRegion.WordWrap = False
        '
        'cboCountries
        '
        Me.cboCountries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCountries.Location = New System.Drawing.Point(284, 180)
        Me.cboCountries.Name = "cboCountries"
        Me.cboCountries.Size = New System.Drawing.Size(208, 21)
        Me.cboCountries.TabIndex = 19
        '
        'txtZipCode
        '
        Me.txtZipCode.Location = New System.Drawing.Point(524, 156)
        Me.txtZipCode.MaxLength = 20
        Me.txtZipCode.Name = "txtZipCode"
        Me.txtZipCode.Size = New System.Drawing.Size(92, 21)
        Me.txtZipCode.TabIndex = 17
        Me.txtZipCode.Text = ""
        Me.txtZipCode.WordWrap = False
        '
        'cboStates
        '
        Me.cboStates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStates.Location = New System.Drawing.Point(440, 156)
        Me.cboStates.Name = "cboStates"
        Me.cboStates.Size = New System.Drawing.Size(52, 21)
        Me.cboStates.TabIndex = 15
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(480, 28)
        Me.txtLastName.MaxLength = 50
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(136, 21)
        Me.txtLastName.TabIndex = 3
        Me.txtLastName.Text = ""
        Me.txtLastName.WordWrap = False
        '
        'txtCity
        '
        Me.txtCity.Location = New System.Drawing.Point(284, 152)
        Me.txtCity.MaxLength = 50
        Me.txtCity.Name = "txtCity"
        Me.txtCity.Size = New System.Drawing.Size(112, 21)
        Me.txtCity.TabIndex = 13
        Me.txtCity.Text = ""
        Me.txtCity.WordWrap = False
        '
        'txtAddress2
        '
        Me.txtAddress2.Location = New System.Drawing.Point(284, 128)
        Me.txtAddress2.MaxLength = 128
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.Size = New System.Drawing.Size(332, 21)
        Me.txtAddress2.TabIndex = 11
        Me.txtAddress2.Text = ""
        Me.txtAddress2.WordWrap = False
        '
        'txtAddress1
        '
        Me.txtAddress1.Location = New System.Drawing.Point(284, 104)
        Me.txtAddress1.MaxLength = 128
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.Size = New System.Drawing.Size(332, 21)
        Me.txtAddress1.TabIndex = 9
        Me.txtAddress1.Text = ""
        Me.txtAddress1.WordWrap = False
        '
        'txtCompany
        '
        Me.txtCompany.Location = New System.Drawing.Point(284, 76)
        Me.txtCompany.MaxLength = 50
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(332, 21)
        Me.txtCompany.TabIndex = 7
        Me.txtCompany.Text = ""
        Me.txtCompany.WordWrap = False
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(284, 28)
        Me.txtFirstName.MaxLength = 50
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(112, 21)
        Me.txtFirstName.TabIndex = 1
        Me.txtFirstName.Text = ""
        Me.txtFirstName.WordWrap = False
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(212, 184)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(100, 20)
        Me.Label20.TabIndex = 18
        Me.Label20.Text = "Country:"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(212, 256)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(100, 20)
        Me.Label19.TabIndex = 23
        Me.Label19.Text = "Postal Code:"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(212, 232)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(100, 20)
        Me.Label18.TabIndex = 21
        Me.Label18.Text = "Province/Region:"
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(212, 208)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(140, 20)
        Me.Label17.TabIndex = 20
        Me.Label17.Text = "Other countries"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(496, 156)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(60, 20)
        Me.Label16.TabIndex = 16
        Me.Label16.Text = "Zip:"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(400, 156)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(100, 20)
        Me.Label15.TabIndex = 14
        Me.Label15.Text = "State:"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(212, 152)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 20)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "City:"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(212, 128)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(100, 20)
        Me.Label13.TabIndex = 10
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(212, 108)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 20)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Address:"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(212, 80)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 20)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Company:"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(404, 32)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(76, 20)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Last name:"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(212, 32)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 20)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "First name:"
        '
        'PictureBox5
        '
        Me.PictureBox5.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(200, 288)
        Me.PictureBox5.TabIndex = 2
        Me.PictureBox5.TabStop = False
        '
        'LicenseWizard
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(634, 400)
        Me.Controls.Add(Me.Wiz)
        Me.Controls.Add(Me.Header1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LicenseWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PeldeVik License Manager"
        Me.Wiz.ResumeLayout(False)
        Me.Welcome.ResumeLayout(False)
        Me.FinishedSuccess.ResumeLayout(False)
        Me.ViaEmail.ResumeLayout(False)
        Me.WebService.ResumeLayout(False)
        Me.InternetConnected.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.UserInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
