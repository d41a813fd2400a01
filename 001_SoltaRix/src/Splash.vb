''' <summary>
''' The start-up splash window (IsStartup True: no border, closed by Timer1 after a few seconds) and
''' the Help › About window (IsStartup False: closed with OK). Both show the program title from the
''' config key MainForm.Text, the version and the licence type.
''' </summary>
Public Class Splash

    Public Sub New(ByVal IsStartup As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Try
            lblTitle.Text = CType(New System.Configuration.AppSettingsReader().GetValue("MainForm.Text", GetType(String)), String)
        Catch ex As Exception
            lblTitle.Text = ""
        End Try
        lblVersion.Text = "Version " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
        lblLicense.Text = "License: " & GetClientCapabilityString(ClientCapability)
        If ClientCapability = TRIAL_VERSION Then
            lblLicense.Text &= " (" & ClientTrialDaysLeft & " days left)"
        End If

        If IsStartup Then
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            btnOK.Visible = False
            Timer1.Enabled = True
        Else
            Me.Text = "About"
            Timer1.Enabled = False
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        ' Dispose, where a modeless form's Close ends: Mono ignores Close while another form (a message box) is modal.
        Me.Dispose()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
