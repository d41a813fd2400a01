' A Windows Forms wizard gathers a product key typed into k1 through k5, plus registration
' details, and classifies the joined key through sp.XALATER. It records license data through
' RSIUserInfo's ReadFile and WriteFile. On load it shows the key type, fills the state and country
' lists and reloads any saved record; the Welcome page's Next handler then writes a 30-day trial
' record for trial keys and sends other accepted keys to UserInfo, whose Next requires a name and
' e-mail. From InternetConnected the user can write a 15-day temporary record and either prepare
' an e-mail request or skip activation, while btnActivateNow runs online activation against a web
' service and saves its reply. The caller sets CurrentState before showing the form, and that
' value decides whether the trial and temporary records may be written.
Imports VIS
Imports System.IO
Imports System.Net
Imports System.IO.Stream
Imports System.Diagnostics
Imports VISSysComp.WebReference
Imports System.Management

Namespace VISSys
Public Class LicenseWizard
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Used only through XALATER here; Load creates it, and each method that calls XALATER creates
    ''' it again if it is still Nothing, so those calls also work before Load has run.
    ''' </summary>
    Private sp As CalnoRix.CRSmartyPants.CRxj91001001
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Starts in the NoFile state with a day count of 0; a caller wanting another state must assign
    ''' CurrentState after construction and before the wizard pages reach CreateTrialLicense or
    ''' CreateTemporaryLicense.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_IncomingState = VISCtrl.States.NoFile
        m_DaysLeft = 0
    End Sub

#End Region

    ''' <summary>
    ''' Order matters here. ValidateKey runs while k1 to k5 still hold their designer text, so the
    ''' key label starts out matching that text. FillLists must come before FillFromLicenseFile
    ''' because the latter picks the saved state and country by searching the combo box items, which
    ''' stay empty until FillLists adds them.
    ''' </summary>
    Private Sub LicenseWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sp = New CalnoRix.CRSmartyPants.CRxj91001001
        Dim sTypeRetval As String
        Dim bRetVal As Boolean
        ' Only the label and CheckPic side effects are wanted; the Boolean and the returned key
        ' type are ignored.
        bRetVal = Me.ValidateKey(sTypeRetval)
        FillLists()
        FillFromLicenseFile()
        k1.Focus()
    End Sub

    Private m_IncomingState As VISCtrl.States
    ''' <summary>
    ''' Read by CreateTrialLicense, CreateTemporaryLicense and btnActivateNow_Click.
    ''' FileTrialExpired stops the trial record and FileActivateExpired stops the temporary record.
    ''' ForcedActivation skips the trial record and stops the fallback temporary record after a
    ''' failed connection check. When a saved record reads and one of the two radios is checked, it
    ''' also lets the temporary record be written only if the stored serial classifies as T.
    ''' </summary>
    Public Property CurrentState() As VISCtrl.States
        Get
            Return m_IncomingState
        End Get
        Set(ByVal Value As VISCtrl.States)
            m_IncomingState = Value
        End Set
    End Property
    Private m_DaysLeft As Integer
    ''' <summary>
    ''' Shown on the finish page by FinishedSuccess_ShowFromNext. CreateTrialLicense sets it to 30
    ''' and CreateTemporaryLicense sets it to 15, each after a successful WriteFile, so a value set
    ''' by the caller is what appears when neither has written a record.
    ''' </summary>
    Public Property DaysLeft() As Integer
        Get
            Return m_DaysLeft
        End Get
        Set(ByVal Value As Integer)
            m_DaysLeft = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the saved record into the form. If ReadFile succeeds, the serial is spread over k1 to
    ''' k5 and the text fields and newsletter box are set. The state and country are matched against
    ''' the list items, and the status label reports the Activated flag. Any exception ends the fill
    ''' at that point without a message, leaving the fields set so far.
    ''' </summary>
    Private Sub FillFromLicenseFile()
        Try
            ' Cleared first so that a record whose Activated value is Nothing leaves the status
            ' blank rather than keeping older text.
            Me.lblCurrentStatus.Text = ""
            Dim sAns As String
            Dim iIndex As Integer
            Dim iFinal As Integer
            Dim uiInfo As New CalnoRix.CRSmartyPants.RSIUserInfo
            If uiInfo.ReadFile = True Then
                'Check for a serial number
                If uiInfo.SerialNumber Is Nothing = True Then uiInfo.SerialNumber = ""
                Dim sValues() As String = uiInfo.SerialNumber.Split("-"c)
                ' Only a serial of exactly five hyphen-separated parts fills the boxes.
                ' "11111-22222-33333-44444-55555" gives upper bound 4; "111-222" gives 1 and is
                ' skipped, keeping whatever k1 to k5 already show.
                If sValues Is Nothing = False _
                   AndAlso sValues.GetUpperBound(0) = 4 Then
                    k1.Text = sValues(0)
                    k2.Text = sValues(1)
                    k3.Text = sValues(2)
                    k4.Text = sValues(3)
                    k5.Text = sValues(4)

                    Dim sKeyType As String
                    Dim bKeyValid As Boolean
                    ' Setting Text in code raises no KeyUp, so ValidateKey is called again here to
                    ' bring the key label and CheckPic in line with the loaded serial.
                    bKeyValid = Me.ValidateKey(sKeyType)
                End If
                Me.txtFirstName.Text = uiInfo.FirstName
                Me.txtLastName.Text = uiInfo.LastName
                Me.txtEmailAddress.Text = uiInfo.Email
                Me.txtCompany.Text = uiInfo.Company
                Me.txtAddress1.Text = uiInfo.Address1
                Me.txtAddress2.Text = uiInfo.Address2
                Me.txtCity.Text = uiInfo.City
                ' Linear search for the saved state. iIndex starts at -1 so the first item counts
                ' as 0, and iFinal takes the index of the first equal item. iFinal starts at 0, so
                ' when this first search finds no match the >= 0 test still passes and index 0 is
                ' selected, which is the blank entry FillLists adds first.
                iIndex = -1
                For Each sAns In Me.cboStates.Items
                    iIndex += 1
                    If sAns = uiInfo.State Then
                        iFinal = iIndex
                        Exit For
                    End If
                Next
                If iFinal >= 0 Then Me.cboStates.SelectedIndex = iFinal
                Me.txtZipCode.Text = uiInfo.Zip
                ' Same search for the country, walking the cboCountries items in the order
                ' FillLists added them.
                iIndex = -1
                For Each sAns In Me.cboCountries.Items
                    iIndex += 1
                    If sAns = uiInfo.Country Then
                        iFinal = iIndex
                        Exit For
                    End If
                Next
                If iFinal >= 0 Then Me.cboCountries.SelectedIndex = iFinal
                ' The record keeps the newsletter flag as text, written from Boolean.ToString as
                ' "True" or "False". Any other stored value, including Nothing, unchecks the box.
                If uiInfo.Newsletter = "True" Then
                    Me.chkGetNewsletter.Checked = True
                Else
                    Me.chkGetNewsletter.Checked = False
                End If
                Me.txtProvinceRegion.Text = uiInfo.ProvinceRegion
                Me.txtPostalCode.Text = uiInfo.PostalCodeOther
                ' A record with no Activated value leaves the status label empty, as cleared at
                ' the top.
                If uiInfo.Activated Is Nothing = False Then
                    If uiInfo.Activated = "True" Then
                        Me.lblCurrentStatus.Text = "Status: This software has been activated"
                    Else
                        Me.lblCurrentStatus.Text = "Status: This software has NOT been activated"
                    End If
                End If
            Else
                ' A record that cannot be read is reported as not activated; the key boxes and
                ' fields keep their current contents.
                Me.lblCurrentStatus.Text = "Status: This software has NOT been activated"
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Joins the trimmed text of k1 to k5 with hyphens, classifies it with sp.XALATER and shows the
    ''' result. The raw code goes back through Keytype, lblKeyType gets a matching sentence, and
    ''' CheckPic is shown for the five known valid codes. The Boolean result is not assigned in the
    ''' body, so it is the default False; callers read Keytype and the label instead.
    ''' </summary>
    Private Function ValidateKey(ByRef Keytype As String) As Boolean
        If sp Is Nothing Then sp = New CalnoRix.CRSmartyPants.CRxj91001001
        ' Example: boxes holding " 123", "456 ", "789", "012" and "345" give
        ' "123-456-789-012-345". Empty boxes still contribute their hyphens.
        Dim sArray As String() = _
          New String() {Me.k1.Text.Trim, "-", Me.k2.Text.Trim, "-", Me.k3.Text.Trim, "-", Me.k4.Text.Trim, "-", Me.k5.Text.Trim}
        Dim sAns As String
        sAns = String.Concat(sArray)
        Dim sValueReturned As String
        sValueReturned = sp.XALATER("", sAns)
        ' Shown before the Select so each recognised code keeps it visible; only INVALID and
        ' unrecognised codes hide it again.
        Me.CheckPic.Visible = True
        Keytype = sValueReturned
        ' The codes and the labels they get: T is trial, EXP expired trial, E Enterprise, PRO
        ' Developer and PERS Standard. Case Else shows the same text as INVALID, so an unlisted
        ' code looks invalid on screen while still being passed back through Keytype.
        Select Case sValueReturned
            Case "T"
                Me.lblKeyType.Text = "You have entered a Trial Key"
            Case "EXP"
                Me.lblKeyType.Text = "You have entered an *expired* Trial key"
            Case "E"
                Me.lblKeyType.Text = "You have entered an Enterprise Key!"
            Case "PRO"
                Me.lblKeyType.Text = "You have entered a Developer Key!"
            Case "PERS"
                Me.lblKeyType.Text = "You have entered a Standard Key!"
            Case "INVALID"
                Me.lblKeyType.Text = "Incomplete or invalid key..."
                Me.CheckPic.Visible = False
            Case Else
                Me.lblKeyType.Text = "Incomplete or invalid key..."
                Me.CheckPic.Visible = False
        End Select
    End Function
    ''' <summary>
    ''' Chooses the page after Welcome from the key type by setting e.Page. A trial key writes the
    ''' trial record, fills the finish text and jumps straight to FinishedSuccess, skipping
    ''' UserInfo. Expired and invalid keys show a message and keep the wizard on Welcome. Every
    ''' other result, including E, PRO, PERS and any unrecognised code, goes to UserInfo, as does
    ''' any exception.
    ''' </summary>
    Private Sub Welcome_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles Welcome.CloseFromNext
        Try
            If sp Is Nothing Then sp = New CalnoRix.CRSmartyPants.CRxj91001001
            Dim sArray As String() = _
              New String() {Me.k1.Text.Trim, "-", Me.k2.Text.Trim, "-", Me.k3.Text.Trim, "-", Me.k4.Text.Trim, "-", Me.k5.Text.Trim}
            Dim sAns As String
            sAns = String.Concat(sArray)
            Dim sValueReturned As String
            sValueReturned = sp.XALATER("", sAns)
            Select Case sValueReturned
                Case "T"
                    ' CreateTrialLicense must run first because UpdateFinishedDetail reads the
                    ' record back to print its kill date. When the incoming state makes
                    ' CreateTrialLicense return early, the finish text shows whatever kill date
                    ' the existing record holds.
                    CreateTrialLicense()
                    UpdateFinishedDetail("")
                    e.Page = Me.FinishedSuccess
                    Exit Sub
                Case "EXP"
                    MsgBox("Your trial period has expired, please contact PeldeVik to purchase a valid key at vis@peldevik.example", MsgBoxStyle.Exclamation, "Expired Key")
                    ' Setting e.Page to the page being closed keeps the user on Welcome to
                    ' re-enter the key.
                    e.Page = Me.Welcome
                Case "INVALID"
                    MsgBox("You have entered an invalid key, either re-enter a valid key or contact PeldeVik at vis@peldevik.example if you have any issues.", MsgBoxStyle.Exclamation, "Expired Key")
                    e.Page = Me.Welcome
                    Exit Sub
                Case Else
                    e.Page = Me.UserInfo
            End Select
        Catch ex As Exception
            e.Page = Me.UserInfo
        End Try
    End Sub
#Region "Wizard Page Events"
    ''' <summary>
    ''' Blocks leaving UserInfo until a first name, a last name and a plausible e-mail address are
    ''' present; on success e.Page is left as received.
    ''' </summary>
    Private Sub UserInfo_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles UserInfo.CloseFromNext
        If Me.ValidateUserInfo = False Then
            e.Page = Me.UserInfo
        End If
    End Sub
    ''' <summary>
    ''' Handles the two offline choices on InternetConnected. For e-mail activation it writes the
    ''' 15-day temporary record, builds the request text into txtEmail and moves to ViaEmail. For no
    ''' activation it writes the same record and goes to FinishedSuccess. Errors in either path are
    ''' swallowed and the page change still happens; if neither radio is checked, e.Page is left as
    ''' received.
    ''' </summary>
    Private Sub InternetConnected_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles InternetConnected.CloseFromNext
        If Me.rdoActivateEmail.Checked = True Then
            Try
                ' The wait cursor is restored in Finally, so it does not stay on if a step inside
                ' the Try throws.
                Me.Cursor = Cursors.WaitCursor
                CreateTemporaryLicense()
                ' GetRSIEmail builds its text from the form fields again rather than from the
                ' record just written, so both see the same field values only while the form is
                ' unchanged.
                Me.txtEmail.Text = Me.GetRSIEmail
            Catch ex As Exception

            Finally
                Me.Cursor = Cursors.Default
            End Try
            e.Page = Me.ViaEmail
            'Create temp license and fill the email control with the e-text 
        End If
        If Me.rdoNoActivate.Checked = True Then
            Try
                Me.Cursor = Cursors.WaitCursor
                CreateTemporaryLicense()
            Catch ex As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try
            e.Page = Me.FinishedSuccess
        End If

    End Sub
    ''' <summary>
    ''' Back from ViaEmail is sent explicitly to InternetConnected so the user can pick another
    ''' activation option.
    ''' </summary>
    Private Sub ViaEmail_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles ViaEmail.CloseFromBack
        e.Page = Me.InternetConnected
    End Sub
    Private Sub ViaEmail_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles ViaEmail.CloseFromNext
        e.Page = Me.FinishedSuccess
    End Sub
    Private Sub WebService_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles WebService.CloseFromNext
        e.Page = Me.FinishedSuccess
    End Sub
    ''' <summary>
    ''' Writes the finish text for the two InternetConnected paths, using m_DaysLeft as the day
    ''' count. When neither radio is checked, the text already placed by UpdateFinishedDetail is
    ''' kept. After CreateTemporaryLicense has written its record, sDays is "15"; if that method
    ''' returned early, the count is whatever m_DaysLeft held before, such as 0 from the
    ''' constructor.
    ''' </summary>
    Private Sub FinishedSuccess_ShowFromNext(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinishedSuccess.ShowFromNext
        Dim sMsg As String
        Dim sLineFeed As String = Microsoft.VisualBasic.vbNewLine
        ' The Integer is converted to String implicitly, so 15 becomes "15".
        Dim sDays As String = m_DaysLeft
        If Me.rdoNoActivate.Checked Then
            sMsg = "No activation took place at this time." + sLineFeed + sLineFeed
            sMsg = sMsg + "You still have " + sDays + " days to activate," + sLineFeed
            sMsg = sMsg + "but don't forget or the software will stop working!" + sLineFeed + sLineFeed
            sMsg = sMsg + "If you have any questions or comments, please " + sLineFeed
            sMsg = sMsg + "contact vis@peldevik.example.  Thank you!"
            Me.lblFinishedHeader.Text = "No activation"
            Me.txtFinishedDetail.Text = sMsg
        End If
        If Me.rdoActivateEmail.Checked Then
            sMsg = "Thank you!" + sLineFeed + sLineFeed
            sMsg = sMsg + "Once you send us the e-mail, we will process your request" + sLineFeed
            sMsg = sMsg + "immediately and send you back the activated license file." + sLineFeed + sLineFeed
            sMsg = sMsg + "If you have any questions or comments, please " + sLineFeed
            sMsg = sMsg + "contact vis@peldevik.example." + sLineFeed + sLineFeed
            sMsg = sMsg + "You have " + sDays + " days to activate"
            Me.lblFinishedHeader.Text = "E-mail Activation"
            Me.txtFinishedDetail.Text = sMsg
        End If
    End Sub
    ''' <summary>
    ''' Back from FinishedSuccess mirrors the forward routing. Trial, expired and invalid keys
    ''' return to Welcome, matching the trial path that skipped UserInfo. All other codes, or an
    ''' exception, return to UserInfo.
    ''' </summary>
    Private Sub FinishedSuccess_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles FinishedSuccess.CloseFromBack
        Try
            If sp Is Nothing Then sp = New CalnoRix.CRSmartyPants.CRxj91001001
            Dim sArray As String() = _
              New String() {Me.k1.Text.Trim, "-", Me.k2.Text.Trim, "-", Me.k3.Text.Trim, "-", Me.k4.Text.Trim, "-", Me.k5.Text.Trim}
            Dim sAns As String
            sAns = String.Concat(sArray)
            Dim sValueReturned As String
            sValueReturned = sp.XALATER("", sAns)
            Select Case sValueReturned
                Case "T"
                    e.Page = Me.Welcome
                    Exit Sub
                Case "EXP"
                    e.Page = Me.Welcome
                Case "INVALID"
                    e.Page = Me.Welcome
                Case Else
                    e.Page = Me.UserInfo
            End Select
        Catch ex As Exception
            e.Page = Me.UserInfo
        End Try
    End Sub
#End Region

#Region "Internet Connect & Web Activate"
    ''' <summary>
    ''' Returns True only when a GET to the check page (appSettings key
    ''' VISSysComp.VISSys.LicenseWizard.WebCheck, else a fixed address) gives a response stream.
    ''' Any exception means False, including a timeout or a WebException for an HTTP error status.
    ''' </summary>
    Public Function IsWebConnection() As Boolean
        IsWebConnection = False
        Dim request As System.Net.HttpWebRequest
        Dim response As System.Net.HttpWebResponse = Nothing

        Dim usingfile As System.IO.Stream

        Try

            ' A configured address replaces the built-in one; only a missing key falls back to the
            ' fixed address.
            Dim sCheckUrl As String = System.Configuration.ConfigurationSettings.AppSettings("VISSysComp.VISSys.LicenseWizard.WebCheck")
            If sCheckUrl Is Nothing Then sCheckUrl = "http://203.0.113.10/sitename.html"
            Dim Uri As Uri = New Uri(sCheckUrl)

            ' ***** Create the request object *****
            request = HttpWebRequest.Create(Uri)
            ' Up to 10 redirects are followed, so a moved check page still counts as connected
            ' once its final response arrives.
            request.AllowAutoRedirect = True
            request.MaximumAutomaticRedirections = 10
            request.Method = WebRequestMethods.Http.Get
            request.ProtocolVersion = HttpVersion.Version10
            ' New TimeSpan(0, 0, 30) is 30 seconds, so TotalMilliseconds gives 30000, converted to
            ' Integer for Timeout. GetResponse is synchronous, so the UI thread can wait up to
            ' that long.
            request.Timeout = New TimeSpan(0, 0, 30).TotalMilliseconds
            request.UserAgent = "Mozilla/3.0 (compatible; My Browser/1.0)"

            ' ***** Submit the request and get the reply *****
            response = request.GetResponse()
            Uri = response.ResponseUri

            ' The stream is not read; having one is enough to count as connected. Closing the
            ' response in Finally also releases it.
            usingfile = response.GetResponseStream
            If usingfile Is Nothing = False Then
                IsWebConnection = True
            End If

        Catch ex As Exception
            IsWebConnection = False
        Finally
            ' Closed on every path that obtained a response, including failures after GetResponse
            ' returned.
            If response Is Nothing = False Then
                response.Close()
            End If
            response = Nothing
            request = Nothing
        End Try
    End Function
#End Region

#Region "KeyPress and KeyUp events for the Product Key Textboxes"
    ''' <summary>
    ''' Lets backspace (Chr 8) and tab (Chr 9) through and blocks characters IsNumeric rejects, such
    ''' as letters; e.Handled = True keeps the character out of the box. Text placed without a key
    ''' press, such as the serial loaded by FillFromLicenseFile, is not filtered.
    ''' </summary>
    Private Sub k1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles k1.KeyPress
        If e.KeyChar = Chr(8) Or e.KeyChar = Chr(9) Then
            Exit Sub
        Else
            If Not IsNumeric(e.KeyChar) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same filter as k1_KeyPress; the five handlers should stay alike because every key check
    ''' joins all five boxes.
    ''' </summary>
    Private Sub k2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles k2.KeyPress
        If e.KeyChar = Chr(8) Or e.KeyChar = Chr(9) Then
            Exit Sub
        Else
            If Not IsNumeric(e.KeyChar) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub k3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles k3.KeyPress
        If e.KeyChar = Chr(8) Or e.KeyChar = Chr(9) Then
            Exit Sub
        Else
            If Not IsNumeric(e.KeyChar) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub k4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles k4.KeyPress
        If e.KeyChar = Chr(8) Or e.KeyChar = Chr(9) Then
            Exit Sub
        Else
            If Not IsNumeric(e.KeyChar) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub k5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles k5.KeyPress
        If e.KeyChar = Chr(8) Or e.KeyChar = Chr(9) Then
            Exit Sub
        Else
            If Not IsNumeric(e.KeyChar) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-runs ValidateKey on every key release, including keys the KeyPress filter blocked and
    ''' navigation keys, so lblKeyType and CheckPic track the contents as the user types. The
    ''' results are discarded.
    ''' </summary>
    Private Sub k1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles k1.KeyUp
        Dim sTypeRetval As String
        Dim bRetVal As Boolean
        bRetVal = Me.ValidateKey(sTypeRetval)
    End Sub

    Private Sub k2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles k2.KeyUp
        Dim sTypeRetval As String
        Dim bRetVal As Boolean
        bRetVal = Me.ValidateKey(sTypeRetval)
    End Sub

    Private Sub k3_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles k3.KeyUp
        Dim sTypeRetval As String
        Dim bRetVal As Boolean
        bRetVal = Me.ValidateKey(sTypeRetval)
    End Sub

    Private Sub k4_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles k4.KeyUp
        Dim sTypeRetval As String
        Dim bRetVal As Boolean
        bRetVal = Me.ValidateKey(sTypeRetval)
    End Sub

    Private Sub k5_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles k5.KeyUp
        Dim sTypeRetval As String
        Dim bRetVal As Boolean
        bRetVal = Me.ValidateKey(sTypeRetval)
    End Sub

#End Region

#Region "Miscellanous Events"
    ''' <summary>
    ''' Discarding every KeyPress keeps typed characters out of the finish text.
    ''' </summary>
    Private Sub txtFinishedDetail_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFinishedDetail.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Places the request text from txtEmail on the clipboard, passing True so the data stays
    ''' available after the application exits, then tells the user where to send it. Any failure,
    ''' such as a busy clipboard, is swallowed and no message appears.
    ''' </summary>
    Private Sub btnCopyEmailText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyEmailText.Click
        Dim sMsg As String
        Dim sLineFeed As String = Microsoft.VisualBasic.vbNewLine
        Try
            Clipboard.SetDataObject(New _
               DataObject(DataFormats.Text, Me.txtEmail.Text), True)
            sMsg = "Message has been copied to the clipboard" + sLineFeed + sLineFeed
            sMsg = sMsg + "Please paste this information into a new email" + sLineFeed
            sMsg = sMsg + "message and sent it to vis@peldevik.example" + sLineFeed + sLineFeed
            sMsg = sMsg + "Thank you!"
            MsgBox(sMsg, MsgBoxStyle.Information, "Information")
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Automatic Completion Events"
    ''' <summary>
    ''' Type-ahead for the country list. Editing and navigation keys return early so backspace,
    ''' delete and cursor moves are not undone by a new match. Otherwise FindString returns the
    ''' index of the first item beginning with the search text, ignoring case, or -1. On a match
    ''' that item is selected and the part after the search text is highlighted so further typing
    ''' replaces it.
    ''' </summary>
    Private Sub cboCountries_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboCountries.KeyUp
        If e.KeyCode = Keys.Back Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Left Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Right Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Up Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Down Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Delete Then
            Exit Sub
        End If
        If e.KeyCode = Keys.PageDown Then
            Exit Sub
        End If
        If e.KeyCode = Keys.PageUp Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Home Then
            Exit Sub
        End If
        If e.KeyCode = Keys.ShiftKey Then
            Exit Sub
        End If
        If e.KeyCode = Keys.End Then
            Exit Sub
        End If

        ' The search text is Me.Text, the form's Text property.
        Dim typedstring As String = Me.Text
        Dim baseString As String
        Dim index As Integer = Me.cboCountries.FindString(typedstring)

        If index > -1 Then
            baseString = Me.cboCountries.Items(index).ToString()
            Me.cboCountries.SelectedIndex = index
            ' Example: a search text of length 3 matching "Canada" gives SelectionStart 3 and
            ' SelectionLength 6, a span that reaches the end of the item text.
            Me.cboCountries.SelectionStart = typedstring.Length
            Me.cboCountries.SelectionLength = baseString.Length

        End If
    End Sub

    'Select the text in the country combobox
    Private Sub cboCountries_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCountries.Enter
        With Me.cboCountries
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same type-ahead as cboCountries_KeyUp, with the same list of keys that return early; the
    ''' search runs over the state codes added by FillLists.
    ''' </summary>
    Private Sub cboStates_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cboStates.KeyUp
        If e.KeyCode = Keys.Back Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Left Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Right Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Up Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Down Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Delete Then
            Exit Sub
        End If
        If e.KeyCode = Keys.PageDown Then
            Exit Sub
        End If
        If e.KeyCode = Keys.PageUp Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Home Then
            Exit Sub
        End If
        If e.KeyCode = Keys.ShiftKey Then
            Exit Sub
        End If
        If e.KeyCode = Keys.End Then
            Exit Sub
        End If

        Dim typedstring As String = Me.Text
        Dim baseString As String
        Dim index As Integer = Me.cboStates.FindString(typedstring)

        If index > -1 Then
            baseString = Me.cboStates.Items(index).ToString()
            Me.cboStates.SelectedIndex = index
            Me.cboStates.SelectionStart = typedstring.Length
            Me.cboStates.SelectionLength = baseString.Length

        End If

    End Sub

    Private Sub cboStates_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStates.Enter
        With Me.cboStates
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    ''' <summary>
    ''' Selects the whole key part on entry so typing over a loaded value replaces it; the other key
    ''' boxes and the registration text boxes below do the same.
    ''' </summary>
    Private Sub k1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles k1.Enter
        With Me.k1
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub k2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles k2.Enter
        With Me.k2
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub k3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles k3.Enter
        With Me.k3
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub k4_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles k4.Enter
        With Me.k4
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub k5_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles k5.Enter
        With Me.k5
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub txtFirstName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFirstName.Enter
        With Me.txtFirstName
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub txtLastName_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLastName.Enter
        With Me.txtLastName
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub txtCompany_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCompany.Enter
        With Me.txtCompany
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub txtAddress1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAddress1.Enter
        With Me.txtAddress1
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub txtAddress2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAddress2.Enter
        With Me.txtAddress2
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub txtCity_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCity.Enter
        With Me.txtCity
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub txtZipCode_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtZipCode.Enter
        With Me.txtZipCode
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub txtProvinceRegion_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProvinceRegion.Enter
        With Me.txtProvinceRegion
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub txtPostalCode_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPostalCode.Enter
        With Me.txtPostalCode
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub

    Private Sub txtEmailAddress_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEmailAddress.Enter
        With Me.txtEmailAddress
            If .Text.Length > 0 Then
                .SelectionStart = 0
                .SelectionLength = .Text.Length
            End If
        End With
    End Sub
#End Region

#Region "Create Trial License and Temporary License"
    ''' <summary>
    ''' Writes a 30-day trial record holding only the joined serial and a kill date, then sets
    ''' m_DaysLeft to 30. It writes nothing when the incoming state is FileTrialExpired, which shows
    ''' a message, or ForcedActivation, which returns silently. Write errors are reported in a
    ''' message box and leave m_DaysLeft unchanged.
    ''' </summary>
    Private Sub CreateTrialLicense()
        If Me.m_IncomingState = VISCtrl.States.FileTrialExpired Then
            Dim sMsg As String
            sMsg = ""
            sMsg = sMsg + "Thank you for trying ValtaTec Integration Studio!" + vbCrLf + vbCrLf
            sMsg = sMsg + "Your trial period has already expired." + vbCrLf
            sMsg = sMsg + "Please contact us at vis@peldevik.example" + vbCrLf
            sMsg = sMsg + "to obtain a licensed serial number.  Thank you!"
            MsgBox(sMsg, MsgBoxStyle.Information, "Warning")
            Exit Sub
        End If
        If Me.m_IncomingState = VISCtrl.States.ForcedActivation Then
            Exit Sub
        End If
        ' Joined the same way as in ValidateKey, so the stored serial is the exact string that
        ' Welcome_CloseFromNext classified.
        Dim sSerialNum As String = Me.k1.Text.Trim + "-" + Me.k2.Text.Trim + "-" + Me.k3.Text.Trim + "-" + Me.k4.Text.Trim + "-" + Me.k5.Text.Trim
        Try
            Dim ui As New CalnoRix.CRSmartyPants.RSIUserInfo
            Dim dttimestamp As DateTime = Date.Now
            Dim datpromise As DateTime = dttimestamp.AddDays(30)
            Dim sDate As String
            ' The kill date is month/day/year with no zero padding: month 3, day 7 and a
            ' four-digit year Y give "3/7/Y". It is built by hand, so it does not follow the
            ' current culture's date format.
            sDate = datpromise.Month.ToString.Trim + "/" + datpromise.Day.ToString.Trim + "/" + datpromise.Year.ToString.Trim
            ui.KillDate = sDate
            ui.SerialNumber = sSerialNum
            ui.WriteFile()
            ' Set only after WriteFile returns, so a failed write keeps the previous count.
            m_DaysLeft = 30

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Unexpected Error")

        End Try
    End Sub
    ''' <summary>
    ''' Writes a 15-day temporary record with all registration fields, the adapter list, the chosen
    ''' adapter address and the serial, marked not activated, then sets m_DaysLeft to 15. Both
    ''' InternetConnected paths call it, and so does btnActivateNow_Click when the connection check
    ''' fails. The state guards run only when one of the two radios is checked; errors are shown in
    ''' a message box.
    ''' </summary>
    Private Sub CreateTemporaryLicense()
        Dim sSerialNum As String = Me.k1.Text.Trim + "-" + Me.k2.Text.Trim + "-" + Me.k3.Text.Trim + "-" + Me.k4.Text.Trim + "-" + Me.k5.Text.Trim
        Dim sLineFeed As String = Microsoft.VisualBasic.vbNewLine
        Try
            If Me.rdoActivateEmail.Checked = True Or Me.rdoNoActivate.Checked = True Then
                ' An expired activation period stops here with a message, so no new 15-day period
                ' is written.
                If Me.m_IncomingState = VISCtrl.States.FileActivateExpired Then
                    Dim sMsg As String
                    sMsg = ""
                    sMsg = sMsg + "Your activation period has already expired." + sLineFeed
                    sMsg = sMsg + "You will need to contact us at vis@peldevik.example" + sLineFeed
                    sMsg = sMsg + "to obtain a valid activation license.  Thank you!"
                    MsgBox(sMsg, MsgBoxStyle.Information, "Warning")
                    Exit Sub
                End If
                ' Under forced activation, a readable existing record is replaced only when its
                ' stored serial classifies as T; any other code returns without writing. If the
                ' record cannot be read, the write goes ahead.
                If Me.m_IncomingState = VISCtrl.States.ForcedActivation Then
                    Dim ui As New CalnoRix.CRSmartyPants.RSIUserInfo
                    If ui.ReadFile = True Then
                        If sp Is Nothing Then sp = New CalnoRix.CRSmartyPants.CRxj91001001
                        Dim sText As String
                        sText = sp.XALATER("", ui.SerialNumber)
                        If sText <> "T" Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
            Dim uiInfo As New CalnoRix.CRSmartyPants.RSIUserInfo
            uiInfo.FirstName = Me.txtFirstName.Text
            uiInfo.LastName = Me.txtLastName.Text
            uiInfo.Email = Me.txtEmailAddress.Text
            uiInfo.Company = Me.txtCompany.Text
            uiInfo.Address1 = Me.txtAddress1.Text
            uiInfo.Address2 = Me.txtAddress2.Text
            uiInfo.City = Me.txtCity.Text
            uiInfo.State = Me.cboStates.Text
            uiInfo.Zip = Me.txtZipCode.Text
            ' Blank or whitespace-only country text is stored as an empty string; text longer than
            ' 50 characters is cut to 50.
            If Me.cboCountries.Text.Trim <> "" Then
                If Me.cboCountries.Text.Length > 50 Then
                    uiInfo.Country = Me.cboCountries.Text.Substring(1, 50)
                Else
                    uiInfo.Country = Me.cboCountries.Text
                End If
            Else
                uiInfo.Country = ""
            End If
            uiInfo.Newsletter = Me.chkGetNewsletter.Checked.ToString
            uiInfo.ProvinceRegion = Me.txtProvinceRegion.Text
            uiInfo.PostalCodeOther = Me.txtPostalCode.Text
            Dim sMacs As String
            Dim sPickedMac As String
            sMacs = ListMACAddresses(sPickedMac)
            ' vbNewLine is CR LF, the same ending ListMACAddresses puts after each adapter line,
            ' so the list becomes one line: two adapters give "nameA...**macA+nameB...**macB+".
            ' The result is then kept to 512 characters.
            sMacs = sMacs.Replace(sLineFeed, "+")
            If sMacs Is Nothing = False Then
                If sMacs.Length > 512 Then
                    sMacs = sMacs.Substring(1, 512)
                End If
            Else
                sMacs = ""
            End If
            uiInfo.MACInfo = sMacs
            ' Guarded against Nothing before its length is read; longer values are cut to 50
            ' characters.
            If sPickedMac Is Nothing Then sPickedMac = ""
            If sPickedMac.Length > 50 Then
                sPickedMac = sPickedMac.Substring(1, 50)
            End If
            uiInfo.PickedMAC = sPickedMac
            uiInfo.SerialNumber = sSerialNum
            ' The record written here is marked not activated with no activation date, whatever
            ' the previous record said.
            uiInfo.Activated = "False"
            uiInfo.ActivatedDate = ""
            Dim dttimestamp As DateTime = Date.Now
            ' Same hand-built month/day/year form as the trial date, 15 days ahead to match the
            ' notice set in rdoNoActivate_CheckedChanged.
            Dim datpromise As DateTime = dttimestamp.AddDays(15)
            Dim sDate As String
            sDate = datpromise.Month.ToString.Trim + "/" + datpromise.Day.ToString.Trim + "/" + datpromise.Year.ToString.Trim
            uiInfo.KillDate = sDate
            uiInfo.WriteFile()
            m_DaysLeft = 15
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Unexpected Error")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Updates the web-status label and pumps the message queue with Application.DoEvents so the
    ''' text repaints while btnActivateNow_Click is still running on the UI thread. DoEvents also
    ''' lets other queued input be handled in the meantime.
    ''' </summary>
    Private Sub UpdateWSStatus(ByVal msg As String)
        Try
            Me.lblWSStatus.Text = msg
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same as UpdateWSStatus for the general status label, which btnActivateNow_Click fills with a
    ''' growing log of steps.
    ''' </summary>
    Private Sub UpdateGeneralStatus(ByVal msg As String)
        Try
            Me.lblStatus.Text = msg
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The 15 days in this notice match the AddDays(15) kill date that CreateTemporaryLicense
    ''' writes; change both together.
    ''' </summary>
    Private Sub rdoNoActivate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoNoActivate.CheckedChanged
        If Me.rdoNoActivate.Checked = True Then
            Me.lblNoActivateMsg.Text = "You will still be able to use the software, but you MUST activate within 15 days or the software will stop working.  You should activate as soon as possible via the internet or through e-mail.  Thank you!"
        Else
            Me.lblNoActivateMsg.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Fills the finish-page text. A non-blank OverrideMessage, such as a web service error reply,
    ''' is shown as it stands. Otherwise the key is classified again and the saved record is read to
    ''' describe it. Trial keys show their kill date; Enterprise, Developer and Standard keys show
    ''' either the activation date or the date by which activation is due. For any other code
    ''' sMessage stays Nothing and the text box ends up empty.
    ''' </summary>
    Private Sub UpdateFinishedDetail(ByVal OverrideMessage As String)
        Dim sTypeRetVal As String
        Dim bAns As Boolean
        Dim sMessage As String
        Dim sLineFeed As String = Microsoft.VisualBasic.vbNewLine
        If Not (OverrideMessage Is Nothing) AndAlso OverrideMessage.Trim <> "" Then
            Me.txtFinishedDetail.Text = OverrideMessage
            Application.DoEvents()
            Exit Sub
        End If
        bAns = Me.ValidateKey(sTypeRetVal)
        Dim ui As New CalnoRix.CRSmartyPants.RSIUserInfo
        ' The ReadFile result is not checked; the Nothing tests below decide which lines are added
        ' when the record's fields are absent.
        ui.ReadFile()

        Select Case sTypeRetVal
            Case "T"
                sMessage = "You have entered a Trial license key.  " + sLineFeed
                sMessage = sMessage + "Thank you for trying ValtaTec Integration Studio!" + sLineFeed + sLineFeed
                sMessage = sMessage + "Please feel free to contact support anytime at vis@peldevik.example" + sLineFeed + sLineFeed
                If Not (ui Is Nothing) AndAlso _
                   (ui.KillDate Is Nothing = False) Then
                    sMessage = sMessage + _
                      "Your trial license is valid through: " + ui.KillDate
                End If
            Case "E"
                sMessage = "You have entered an Enterprise license key" + sLineFeed
                sMessage = sMessage + "Thank you for purchasing ValtaTec Integration Studio!" + sLineFeed + sLineFeed
                If Not (ui Is Nothing) Then
                    ' When Activated is Nothing, only the two greeting lines appear, with no
                    ' activation status.
                    If Not (ui.Activated Is Nothing) Then
                        If ui.Activated = "True" Then
                            sMessage = sMessage + "The software has been Activated, Thank you!" + sLineFeed
                            If ui.ActivatedDate Is Nothing = False Then
                                If Not (ui.ActivatedDate.Trim = "") Then
                                    sMessage = sMessage + "Activation date: " + ui.ActivatedDate + sLineFeed
                                End If
                            End If
                        Else
                            sMessage = sMessage + "The software has NOT been activated yet." + sLineFeed
                            If Not (ui.KillDate Is Nothing) Then
                                sMessage = sMessage + "You have until " + ui.KillDate + " to activate this license"
                            End If
                        End If
                    End If
                End If
            ' The E, PRO and PERS branches differ only in their first line, so a change to one
            ' usually belongs in all three.
            Case "PRO"
                sMessage = "You have entered an Developer license key" + sLineFeed
                sMessage = sMessage + "Thank you for purchasing ValtaTec Integration Studio!" + sLineFeed + sLineFeed
                If Not (ui Is Nothing) Then
                    If Not (ui.Activated Is Nothing) Then
                        If ui.Activated = "True" Then
                            sMessage = sMessage + "The software has been Activated, Thank you!" + sLineFeed
                            If ui.ActivatedDate Is Nothing = False Then
                                If Not (ui.ActivatedDate.Trim = "") Then
                                    sMessage = sMessage + "Activation date: " + ui.ActivatedDate + sLineFeed
                                End If
                            End If
                        Else
                            sMessage = sMessage + "The software has NOT been activated yet." + sLineFeed
                            If Not (ui.KillDate Is Nothing) Then
                                sMessage = sMessage + "You have until " + ui.KillDate + " to activate this license"
                            End If
                        End If
                    End If
                End If
            Case "PERS"
                sMessage = "You have entered a Standard license key" + sLineFeed
                sMessage = sMessage + "Thank you for purchasing ValtaTec Integration Studio!" + sLineFeed + sLineFeed
                If Not (ui Is Nothing) Then
                    If Not (ui.Activated Is Nothing) Then
                        If ui.Activated = "True" Then
                            sMessage = sMessage + "The software has been Activated, Thank you!" + sLineFeed
                            If ui.ActivatedDate Is Nothing = False Then
                                If Not (ui.ActivatedDate.Trim = "") Then
                                    sMessage = sMessage + "Activation date: " + ui.ActivatedDate + sLineFeed
                                End If
                            End If
                        Else
                            sMessage = sMessage + "The software has NOT been activated yet." + sLineFeed
                            If Not (ui.KillDate Is Nothing) Then
                                sMessage = sMessage + "You have until " + ui.KillDate + " to activate this license"
                            End If
                        End If
                    End If
                End If
        End Select
        Me.txtFinishedDetail.Text = sMessage
    End Sub

#Region "Activate via the internet"

    ''' <summary>
    ''' Online activation, reporting each step in lblStatus and WSProgress. Trial, expired and
    ''' invalid keys are rejected before any network use. Then come the connection check, saving a
    ''' local 15-day record, checking that an adapter address was found, building the payload with
    ''' geteline, creating the service proxy, TestConnectivity and RegisterOnline. Last, the reply
    ''' is stored and VIS.LIC is backed up. Connection, proxy and service failures carry bracketed
    ''' numbers 100 to 103.
    ''' </summary>
    Private Sub btnActivateNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivateNow.Click
        Try
            If sp Is Nothing Then sp = New CalnoRix.CRSmartyPants.CRxj91001001
            Dim sLineFeed As String = Microsoft.VisualBasic.vbNewLine
            Dim sData As String = ""
            Dim sSerialNum As String = Me.k1.Text.Trim + "-" + Me.k2.Text.Trim + "-" + Me.k3.Text.Trim + "-" + Me.k4.Text.Trim + "-" + Me.k5.Text.Trim
            Dim sStatusMsg As String
            ' Same joining of k1 to k5 as ValidateKey; the serial saved and sent below is this
            ' exact string.
            Dim sAns As String = sp.XALATER("", sSerialNum)
            Dim sMACIDS As String
            Dim sPickedMAC As String
            Select Case sAns
                Case "T"
                    Me.UpdateWSStatus("")
                    sStatusMsg = "Invalid serial number - you cannot activate with a Trial serial number."
                    Me.UpdateGeneralStatus(sStatusMsg)
                    Me.WSProgress.Value = 0
                    Exit Sub
                Case "EXP"
                    Me.UpdateWSStatus("")
                    sStatusMsg = "Invalid serial number - this is an expired serial number"
                    Me.UpdateGeneralStatus(sStatusMsg)
                    Me.WSProgress.Value = 0
                    Exit Sub
                Case "INVALID"
                    Me.UpdateWSStatus("")
                    sStatusMsg = "Invalid serial number"
                    Me.UpdateGeneralStatus(sStatusMsg)
                    Me.WSProgress.Value = 0
                    Exit Sub
                ' An empty Case Else lets E, PRO, PERS and any unrecognised code continue to the
                ' activation steps.
                Case Else

            End Select
            ' Shared tail appended to each failure message below.
            Dim sWSDownMsg As String = sLineFeed + sLineFeed
            sWSDownMsg = sWSDownMsg + "Please try again later, or use the activate via e-mail option " + sLineFeed
            sWSDownMsg = sWSDownMsg + "or feel free to contact PeldeVik anytime at:" + sLineFeed
            sWSDownMsg = sWSDownMsg + "vis@peldevik.example" + sLineFeed + sLineFeed
            sWSDownMsg = sWSDownMsg + "We apologize for the inconvenience"
            'Verify the web server is up and active
            Me.UpdateWSStatus("Activation is in progress, please do not close this window")
            sStatusMsg = "Checking for valid internet connection..."
            Me.UpdateGeneralStatus(sStatusMsg)
            Me.WSProgress.Value = 10
            ' When the check fails, a temporary record is written as a fallback unless the state
            ' is ForcedActivation, and the handler stops.
            If IsWebConnection() = True Then
                sStatusMsg = "Checking for valid internet connection.....Complete!" + sLineFeed
                Me.UpdateGeneralStatus(sStatusMsg)
                Me.WSProgress.Value = 15
            Else
                Me.UpdateWSStatus("Activation has completed - error occurred")
                sStatusMsg = sStatusMsg + sLineFeed + "Unable to connect to the Activation website [100]"
                sStatusMsg = sStatusMsg + sWSDownMsg
                Me.UpdateGeneralStatus(sStatusMsg)
                Me.WSProgress.Value = 0
                If Me.m_IncomingState <> VISCtrl.States.ForcedActivation Then
                    Me.CreateTemporaryLicense()
                End If
                Exit Sub
            End If
            sStatusMsg = sStatusMsg + "Gathering Information..." + sLineFeed
            Me.UpdateGeneralStatus(sStatusMsg)
            Me.WSProgress.Value = 20
            'Gather and store the license data
            Dim uiInfo As New CalnoRix.CRSmartyPants.RSIUserInfo
            ' The local record is written before any contact with the service, with a 15-day kill
            ' date and Activated "False", so a later failure leaves this record in place.
            uiInfo.FirstName = Me.txtFirstName.Text
            uiInfo.LastName = Me.txtLastName.Text
            uiInfo.Email = Me.txtEmailAddress.Text
            uiInfo.Company = Me.txtCompany.Text
            uiInfo.Address1 = Me.txtAddress1.Text
            uiInfo.Address2 = Me.txtAddress2.Text
            uiInfo.City = Me.txtCity.Text
            uiInfo.State = Me.cboStates.Text
            uiInfo.Zip = Me.txtZipCode.Text
            If Me.cboCountries.Text.Trim <> "" Then
                If Me.cboCountries.Text.Length > 50 Then
                    uiInfo.Country = Me.cboCountries.Text.Substring(1, 50)
                Else
                    uiInfo.Country = Me.cboCountries.Text
                End If
            Else
                uiInfo.Country = ""
            End If
            uiInfo.Newsletter = Me.chkGetNewsletter.Checked.ToString
            uiInfo.ProvinceRegion = Me.txtProvinceRegion.Text
            uiInfo.PostalCodeOther = Me.txtPostalCode.Text
            sMACIDS = ListMACAddresses(sPickedMAC)
            sMACIDS = sMACIDS.Replace(sLineFeed, "+")
            If sMACIDS Is Nothing = False Then
                If sMACIDS.Length > 512 Then
                    sMACIDS = sMACIDS.Substring(1, 512)
                End If
            Else
                sMACIDS = ""
            End If
            uiInfo.MACInfo = sMACIDS
            If sPickedMAC Is Nothing Then sPickedMAC = ""
            If sPickedMAC.Length > 50 Then
                sPickedMAC = sPickedMAC.Substring(1, 50)
            End If
            uiInfo.PickedMAC = sPickedMAC
            uiInfo.SerialNumber = sSerialNum
            uiInfo.Activated = "False"
            uiInfo.ActivatedDate = ""

            Dim dttimestamp As DateTime = Date.Now
            Dim datpromise As DateTime = dttimestamp.AddDays(15)
            Dim sDate As String
            sDate = datpromise.Month.ToString.Trim + "/" + datpromise.Day.ToString.Trim + "/" + datpromise.Year.ToString.Trim
            uiInfo.KillDate = sDate

            uiInfo.WriteFile()

            'At this point, the local info should get saved...
            If sPickedMAC = "" Then
                ' Without an adapter address the request is not sent and the user is told to use
                ' e-mail; the record written just above stays on disk.
                MsgBox("Unable to derive the necessary information from your computer" + vbCrLf + _
                  "Please use the email option to process your activation.  Thank you!", MsgBoxStyle.Exclamation, "Error")
                Me.UpdateWSStatus("Activation has completed - error occurred")
                sStatusMsg = sStatusMsg + sLineFeed + "Unable to obtain a unique computer signature"
                sStatusMsg = sStatusMsg + sWSDownMsg
                Me.UpdateGeneralStatus(sStatusMsg)
                Me.WSProgress.Value = 0
                Exit Sub
            End If
            ' sData is the record serialised by geteline; it is the only data passed to
            ' RegisterOnline.
            sData = uiInfo.geteline
            sStatusMsg = sStatusMsg + "Gathering Information....Complete!" + sLineFeed
            Me.UpdateGeneralStatus(sStatusMsg)
            Me.WSProgress.Value = 30

            'Now, contact the webserver with the ID first...and then pass this registration info
            'information to the server....keep in mind that the email information below is what
            'is passed to the WebService
            Dim wsdService As VISSysComp.WebReference.VISLicenseWS
            Try
                ' Proxy creation has its own Try so that a failure is reported as [101] instead of
                ' reaching the outer Catch.
                wsdService = New VISSysComp.WebReference.VISLicenseWS
            Catch excpt As System.Exception
                wsdService = Nothing
            End Try
            If wsdService Is Nothing Then
                Me.UpdateWSStatus("Activation has completed - error occurred")
                sStatusMsg = sStatusMsg + sLineFeed + "Unable to connect to the Activation website [101]"
                sStatusMsg = sStatusMsg + sWSDownMsg
                Me.UpdateGeneralStatus(sStatusMsg)
                Me.WSProgress.Value = 0
                Exit Sub
            End If
            Dim sWSConfirm As String
            Dim sErrNum As String
            Try
                sWSConfirm = ""
                ' The service must answer exactly "OK" after trimming; Nothing, an exception or
                ' any other reply leads to [102].
                sWSConfirm = wsdService.TestConnectivity
                If sWSConfirm Is Nothing = True Then sWSConfirm = ""
            Catch ex As System.Exception
                sWSConfirm = ""
            End Try
            If sWSConfirm.Trim <> "OK" Then
                Me.UpdateWSStatus("Activation has completed - error occurred")
                sStatusMsg = sStatusMsg + sLineFeed + "Unable to connect to the Activation website [102]"
                sStatusMsg = sStatusMsg + sWSDownMsg
                Me.UpdateGeneralStatus(sStatusMsg)
                Me.WSProgress.Value = 0
                Exit Sub
            End If
            sStatusMsg = sStatusMsg + "Connecting to PeldeVik' Website....Complete!" + sLineFeed
            Me.UpdateGeneralStatus(sStatusMsg)
            Me.WSProgress.Value = 60
            sStatusMsg = sStatusMsg + "Sending information..." + sLineFeed
            Me.UpdateGeneralStatus(sStatusMsg)
            Me.WSProgress.Value = 60
            sWSConfirm = ""
            Try
                ' A thrown exception becomes an "ERROR" reply so the branch below handles it like
                ' an error returned by the service.
                sWSConfirm = wsdService.RegisterOnline(sData)
            Catch ex As System.Exception
                sWSConfirm = "ERROR: Calling activation service [103]"
            End Try
            sErrNum = ""
            ' InStr is 1-based and returns 0 when the text is absent, so any reply containing
            ' "ERROR" counts as a failure.
            If InStr(sWSConfirm, "ERROR") > 0 Then

                Me.UpdateWSStatus("Activation has completed - error occurred")
                ' A reply with a hyphen is split and only its first two parts are used: "ERROR:
                ' unknown key-205" shows "ERROR: unknown key" and puts "205" in sErrNum.
                If InStr(sWSConfirm, "-") > 0 Then
                    Dim words As String() = sWSConfirm.Split("-"c)
                    If words.GetUpperBound(0) > 0 Then
                        sStatusMsg = words(0)
                        sErrNum = words(1)
                    Else
                        sStatusMsg = sWSConfirm
                    End If
                Else
                    sStatusMsg = sWSConfirm
                End If
                sStatusMsg = sStatusMsg + sWSDownMsg
                Me.UpdateGeneralStatus(sStatusMsg)
                Me.WSProgress.Value = 0
                ' The raw reply goes to the finish page through the override path of
                ' UpdateFinishedDetail.
                Me.UpdateFinishedDetail(sWSConfirm)
                Try
                    ' ToUpper makes this test ignore case: a reply holding both "already" and
                    ' "activated", in any case, rewrites the saved record with PickedMAC set to
                    ' ALREADYACTIVE. Failures of that rewrite are ignored.
                    If InStr(sWSConfirm.ToUpper, "ALREADY") > 0 And InStr(sWSConfirm.ToUpper, "ACTIVATED") > 0 Then
                        uiInfo.PickedMAC = "ALREADYACTIVE"
                        uiInfo.WriteFile()
                    End If
                Catch ex As Exception

                End Try
                Exit Sub
            End If


            sStatusMsg = sStatusMsg + "Sending information....Complete!" + sLineFeed
            Me.UpdateGeneralStatus(sStatusMsg)
            Me.WSProgress.Value = 75
            ' A reply without "ERROR" is handed to uiInfo through seteline before WriteFile, so
            ' the service reply is stored in the record.
            uiInfo.seteline(sWSConfirm)
            uiInfo.WriteFile()

            Dim sFileBase As String = System.AppDomain.CurrentDomain.BaseDirectory
            ' Adds a trailing backslash when missing, so "C:\App" becomes "C:\App\" before the
            ' file names are appended.
            If sFileBase(sFileBase.Length - 1) <> "\" Then
                sFileBase = sFileBase + "\"
            End If
            ' If VIS.LIC exists in the application directory, it is copied to ORIG.VIS there,
            ' replacing any earlier copy; a failed copy is ignored.
            If System.IO.File.Exists(sFileBase + "VIS.LIC") Then
                Try
                    System.IO.File.Copy(sFileBase + "VIS.LIC", sFileBase + "ORIG.VIS", True)
                Catch ex As System.Exception
                End Try
            End If

            Me.WSProgress.Value = 100
            ' Activated was set to "False" above, so it reads "True" here only if seteline changed
            ' it from the reply. Otherwise the user is told the software is not activated and the
            ' status label is left alone.
            If uiInfo.Activated.Trim = "True" Then
                sStatusMsg = sStatusMsg + "Software activation complete!" + sLineFeed
                Me.UpdateGeneralStatus(sStatusMsg)
                Me.UpdateWSStatus("Activation has completed")
                Me.lblCurrentStatus.Text = "Status: This software has been activated"
            Else
                sStatusMsg = sStatusMsg + "Software has NOT been activated" + sLineFeed
                Me.UpdateGeneralStatus(sStatusMsg)
                Me.UpdateWSStatus("Activation has completed")
            End If

            ' The finish text is rebuilt from the saved record, so it reflects the reply just
            ' stored.
            Me.UpdateFinishedDetail("")
        Catch ex As Exception
            ' Any other exception ends the handler with a message box, leaving progress and status
            ' as last set.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub
    ''' <summary>
    ''' Returns False with a message box on the first failed check. First name, last name and e-mail
    ''' must be non-blank after trimming, and the e-mail must contain "@" and "." somewhere. Their
    ''' order is not checked, so "a.b@c" passes.
    ''' </summary>
    Private Function ValidateUserInfo() As Boolean
        Dim sMsg As String
        sMsg = "First name, Last name and e-mail address" + vbCrLf + "are required fields. Thank you!"
        If Me.txtFirstName.Text.Trim = "" Then
            MsgBox(sMsg, MsgBoxStyle.Information, "Validation")
            Return False
        End If
        If Me.txtLastName.Text.Trim = "" Then
            MsgBox(sMsg, MsgBoxStyle.Information, "Validation")
            Return False
        End If
        If Me.txtEmailAddress.Text.Trim = "" Then
            MsgBox(sMsg, MsgBoxStyle.Information, "Validation")
            Return False
        End If
        If InStr(Me.txtEmailAddress.Text.Trim, "@") = 0 Then
            MsgBox("Please enter a valid email address", MsgBoxStyle.Information, "Validation")
            Return False
        End If
        If InStr(Me.txtEmailAddress.Text.Trim, ".") = 0 Then
            MsgBox("Please enter a valid email address", MsgBoxStyle.Information, "Validation")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Queries WMI's win32_networkadapter class and returns one line for each adapter with a name
    ''' and a non-blank MAC address. Each name is padded to the longest adapter name plus 5 and
    ''' joined to its MAC by "**", and each line ends in CR LF. PickedMAC receives one address
    ''' chosen in three passes. Each call to searcher.Get runs the query again, so every pass
    ''' enumerates fresh results.
    ''' </summary>
    Public Function ListMACAddresses(ByRef PickedMAC As String) As String
        Dim objMO As System.Management.ManagementObject
        Dim searcher As System.Management.ManagementObjectSearcher
        Dim sbNameAndMAC As System.Text.StringBuilder
        Try
            searcher = New System.Management.ManagementObjectSearcher("SELECT * FROM win32_networkadapter")
            If searcher Is Nothing Then
                PickedMAC = ""
                Return ""
            End If
            sbNameAndMAC = New System.Text.StringBuilder
            Dim PadCounter As Integer = 0
            Dim sName As String
            Dim sMac As String
            ' The first pass only measures names: with adapter names "Eth" and "Wireless",
            ' PadCounter ends at 8 and every name is later padded to 13 characters.
            For Each objMO In searcher.Get()
                sName = CType(objMO("Name"), String)
                sMac = CType(objMO("MACAddress"), String)
                If sName Is Nothing = False Then
                    If PadCounter < sName.Length Then
                        PadCounter = sName.Length
                    End If
                End If
            Next
            PickedMAC = ""
            For Each objMO In searcher.Get()
                sMac = CType(objMO("MACAddress"), String)
                If sMac Is Nothing = True Then
                    sMac = ""
                End If
                ' These two passes test the MACAddress value itself for the words "Ethernet" and
                ' then "NIC", not the adapter name.
                If InStr(sMac, "Ethernet") > 0 Then
                    PickedMAC = sMac
                    Exit For
                End If
            Next
            'Try for NIC
            If PickedMAC.Trim = "" Then
                For Each objMO In searcher.Get()
                    sMac = CType(objMO("MACAddress"), String)
                    If sMac Is Nothing = True Then
                        sMac = ""
                    End If
                    If InStr(sMac, "NIC") > 0 Then
                        PickedMAC = sMac
                        Exit For
                    End If
                Next
            End If
            'Now Try for anything non-blank
            If PickedMAC.Trim = "" Then
                For Each objMO In searcher.Get()
                    sMac = CType(objMO("MACAddress"), String)
                    If sMac Is Nothing = True Then
                        sMac = ""
                    End If
                    ' Last resort: the first non-blank address in enumeration order.
                    If sMac.Trim <> "" Then
                        PickedMAC = sMac
                        Exit For
                    End If
                Next
            End If
            For Each objMO In searcher.Get()
                sName = CType(objMO("Name"), String)
                sMac = CType(objMO("MACAddress"), String)
                ' Adapters with no name, no address or an address of only spaces are left out of
                ' the list.
                If sName Is Nothing = False AndAlso _
                   sMac Is Nothing = False Then
                    If sMac.TrimStart(" "c) <> "" Then
                        sbNameAndMAC.Append((sName).PadRight(PadCounter + 5) + "**" + sMac + Chr(13) + Chr(10))
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any failure clears PickedMAC and replaces the whole list with "ERROR: " followed by
            ' the exception message. Callers store that text as MACInfo, and btnActivateNow_Click
            ' then stops on the empty PickedMAC.
            PickedMAC = ""
            sbNameAndMAC = Nothing
            sbNameAndMAC = New System.Text.StringBuilder
            sbNameAndMAC.Append("ERROR: " + ex.Message)
        End Try
        Return sbNameAndMAC.ToString
    End Function

    ''' <summary>
    ''' Builds the e-mail activation request shown in txtEmail from the same registration fields,
    ''' adapter list and serial as CreateTemporaryLicense. The data is serialised with geteline and
    ''' placed between &lt;INFO&gt; and &lt;/INFO&gt; under a fixed header. Unlike
    ''' CreateTemporaryLicense, it writes no file, sets no kill date and does not shorten the
    ''' country or adapter values or join the adapter lines with "+". If building the text throws
    ''' after the StringBuilder exists, the part built so far is returned.
    ''' </summary>
    Public Function GetRSIEmail() As String
        Dim sLineFeed As String = Microsoft.VisualBasic.vbNewLine
        Dim sSerialNum As String = Me.k1.Text.Trim + "-" + Me.k2.Text.Trim + "-" + Me.k3.Text.Trim + "-" + Me.k4.Text.Trim + "-" + Me.k5.Text.Trim
        Dim uiInfo As New CalnoRix.CRSmartyPants.RSIUserInfo
        uiInfo.FirstName = Me.txtFirstName.Text
        uiInfo.LastName = Me.txtLastName.Text
        uiInfo.Email = Me.txtEmailAddress.Text
        uiInfo.Company = Me.txtCompany.Text
        uiInfo.Address1 = Me.txtAddress1.Text
        uiInfo.Address2 = Me.txtAddress2.Text
        uiInfo.City = Me.txtCity.Text
        uiInfo.State = Me.cboStates.Text
        uiInfo.Zip = Me.txtZipCode.Text
        uiInfo.Country = Me.cboCountries.Text
        uiInfo.Newsletter = Me.chkGetNewsletter.Checked.ToString
        uiInfo.ProvinceRegion = Me.txtProvinceRegion.Text
        uiInfo.PostalCodeOther = Me.txtPostalCode.Text
        Dim PickedMAC As String
        ' The adapter list is stored here with its CR LF line ends.
        uiInfo.MACInfo = ListMACAddresses(PickedMAC)
        uiInfo.PickedMAC = PickedMAC
        uiInfo.SerialNumber = sSerialNum
        uiInfo.Activated = "False"
        uiInfo.ActivatedDate = ""
        Dim sInfo As String = uiInfo.geteline
        Dim sb As System.Text.StringBuilder = Nothing
        Dim sTab As String = vbTab
        Try
            sb = New System.Text.StringBuilder
            sb.Append("Send email to: vis@peldevik.example" + sLineFeed + sLineFeed)
            sb.Append("** PeldeVik License Request **" + sLineFeed)
            sb.Append(sLineFeed)
            sb.Append("Software: " + sTab + "ValtaTec Integration Studio" + sLineFeed + sLineFeed)
            sb.Append("<INFO>" + sLineFeed)
            sb.Append(sInfo)
            sb.Append(sLineFeed)
            sb.Append("</INFO>")
        Catch ex As Exception
        End Try
        If sb Is Nothing = False Then
            Return sb.ToString
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Fills the state and country lists. Each starts with a blank entry, which
    ''' FillFromLicenseFile's search falls back to as index 0. Items.Add appends, so calling this
    ''' twice would list every entry twice; Load calls it once, before FillFromLicenseFile.
    ''' </summary>
    Public Sub FillLists()
        Me.cboStates.Items.Add("")
        Me.cboStates.Items.Add("AL")
        Me.cboStates.Items.Add("AK")
        Me.cboStates.Items.Add("AZ")
        Me.cboStates.Items.Add("AR")
        Me.cboStates.Items.Add("CA")
        Me.cboStates.Items.Add("CO")
        Me.cboStates.Items.Add("CT")
        Me.cboStates.Items.Add("DE")
        Me.cboStates.Items.Add("DC")
        Me.cboStates.Items.Add("FL")
        Me.cboStates.Items.Add("GA")
        Me.cboStates.Items.Add("GU")
        Me.cboStates.Items.Add("HI")
        Me.cboStates.Items.Add("ID")
        Me.cboStates.Items.Add("IL")
        Me.cboStates.Items.Add("IN")
        Me.cboStates.Items.Add("IA")
        Me.cboStates.Items.Add("KS")
        Me.cboStates.Items.Add("KY")
        Me.cboStates.Items.Add("LA")
        Me.cboStates.Items.Add("ME")
        Me.cboStates.Items.Add("MD")
        Me.cboStates.Items.Add("MA")
        Me.cboStates.Items.Add("MI")
        Me.cboStates.Items.Add("MN")
        Me.cboStates.Items.Add("MS")
        Me.cboStates.Items.Add("MO")
        Me.cboStates.Items.Add("MT")
        Me.cboStates.Items.Add("NE")
        Me.cboStates.Items.Add("NV")
        Me.cboStates.Items.Add("NH")
        Me.cboStates.Items.Add("NJ")
        Me.cboStates.Items.Add("NM")
        Me.cboStates.Items.Add("NY")
        Me.cboStates.Items.Add("NC")
        Me.cboStates.Items.Add("ND")
        Me.cboStates.Items.Add("OH")
        Me.cboStates.Items.Add("OK")
        Me.cboStates.Items.Add("OR")
        Me.cboStates.Items.Add("PA")
        Me.cboStates.Items.Add("PR")
        Me.cboStates.Items.Add("RI")
        Me.cboStates.Items.Add("SC")
        Me.cboStates.Items.Add("SD")
        Me.cboStates.Items.Add("TN")
        Me.cboStates.Items.Add("TX")
        Me.cboStates.Items.Add("UT")
        Me.cboStates.Items.Add("VT")
        Me.cboStates.Items.Add("VA")
        Me.cboStates.Items.Add("VI")
        Me.cboStates.Items.Add("WA")
        Me.cboStates.Items.Add("WV")
        Me.cboStates.Items.Add("WI")
        Me.cboStates.Items.Add("WY")


        ' The country stored in the record is matched by equality against these entries, so a
        ' saved name spelled differently is not selected.
        Me.cboCountries.Items.Add("")
        Me.cboCountries.Items.Add("Andorra")
        Me.cboCountries.Items.Add("United Arab Emirates")
        Me.cboCountries.Items.Add("Afghanistan")
        Me.cboCountries.Items.Add("Antigua and Barbuda")
        Me.cboCountries.Items.Add("Anguilla")
        Me.cboCountries.Items.Add("Albania")
        Me.cboCountries.Items.Add("Armenia")
        Me.cboCountries.Items.Add("Netherland Antilles")
        Me.cboCountries.Items.Add("Angola")
        Me.cboCountries.Items.Add("Antarctica")
        Me.cboCountries.Items.Add("Argentina")
        Me.cboCountries.Items.Add("American Samoa")
        Me.cboCountries.Items.Add("Austria")
        Me.cboCountries.Items.Add("Australia")
        Me.cboCountries.Items.Add("Aruba")
        Me.cboCountries.Items.Add("Azerbaidjan")
        Me.cboCountries.Items.Add("Bosnia-Herzegovina")
        Me.cboCountries.Items.Add("Barbados")
        Me.cboCountries.Items.Add("Banglades")
        Me.cboCountries.Items.Add("Belgium")
        Me.cboCountries.Items.Add("Burkina Faso")
        Me.cboCountries.Items.Add("Bulgaria")
        Me.cboCountries.Items.Add("Bahrain")
        Me.cboCountries.Items.Add("Burundi")
        Me.cboCountries.Items.Add("Benin")
        Me.cboCountries.Items.Add("Bermuda")
        Me.cboCountries.Items.Add("Brunei Darussalam")
        Me.cboCountries.Items.Add("Bolivia")
        Me.cboCountries.Items.Add("Brazil")
        Me.cboCountries.Items.Add("Bahamas")
        Me.cboCountries.Items.Add("Buthan")
        Me.cboCountries.Items.Add("Bouvet Island")
        Me.cboCountries.Items.Add("Botswana")
        Me.cboCountries.Items.Add("Belarus")
        Me.cboCountries.Items.Add("Belize")
        Me.cboCountries.Items.Add("Canada")
        Me.cboCountries.Items.Add("Cocos (Keeling) Islands")
        Me.cboCountries.Items.Add("Central African Republic")
        Me.cboCountries.Items.Add("Congo")
        Me.cboCountries.Items.Add("Switzerland")
        Me.cboCountries.Items.Add("Ivory Coast")
        Me.cboCountries.Items.Add("Cook Islands")
        Me.cboCountries.Items.Add("Chile")
        Me.cboCountries.Items.Add("Cameroon")
        Me.cboCountries.Items.Add("China")
        Me.cboCountries.Items.Add("Colombia")
        Me.cboCountries.Items.Add("Costa Rica")
        Me.cboCountries.Items.Add("Czechoslovakia")
        Me.cboCountries.Items.Add("Cuba")
        Me.cboCountries.Items.Add("Cape Verde")
        Me.cboCountries.Items.Add("Christmas Island")
        Me.cboCountries.Items.Add("Cyprus")
        Me.cboCountries.Items.Add("Czech Republic")
        Me.cboCountries.Items.Add("Germany")
        Me.cboCountries.Items.Add("Djibouti")
        Me.cboCountries.Items.Add("Denmark")
        Me.cboCountries.Items.Add("Dominica")
        Me.cboCountries.Items.Add("Dominican Republic")
        Me.cboCountries.Items.Add("Algeria")
        Me.cboCountries.Items.Add("Ecuador")
        Me.cboCountries.Items.Add("Estonia")
        Me.cboCountries.Items.Add("Egypt")
        Me.cboCountries.Items.Add("Western Sahara")
        Me.cboCountries.Items.Add("Spain")
        Me.cboCountries.Items.Add("Ethiopia")
        Me.cboCountries.Items.Add("Finland")
        Me.cboCountries.Items.Add("Fiji")
        Me.cboCountries.Items.Add("Falkland Islands (Malvinas)")
        Me.cboCountries.Items.Add("Micronesia")
        Me.cboCountries.Items.Add("Faroe Islands")
        Me.cboCountries.Items.Add("France")
        Me.cboCountries.Items.Add("France (European Territory)")
        Me.cboCountries.Items.Add("Gabon")
        Me.cboCountries.Items.Add("Great Britain (UK)")
        Me.cboCountries.Items.Add("Grenada")
        Me.cboCountries.Items.Add("Georgia")
        Me.cboCountries.Items.Add("Ghana")
        Me.cboCountries.Items.Add("Gibraltar")
        Me.cboCountries.Items.Add("Greenland")
        Me.cboCountries.Items.Add("Guadeloupe (French)")
        Me.cboCountries.Items.Add("Equatorial Guinea")
        Me.cboCountries.Items.Add("Guyana (French)")
        Me.cboCountries.Items.Add("Gambia")
        Me.cboCountries.Items.Add("Guinea")
        Me.cboCountries.Items.Add("Greece")
        Me.cboCountries.Items.Add("Guatemala")
        Me.cboCountries.Items.Add("Guam (US)")
        Me.cboCountries.Items.Add("Guinea Bissau")
        Me.cboCountries.Items.Add("Guyana")
        Me.cboCountries.Items.Add("Hong Kong")
        Me.cboCountries.Items.Add("Heard and McDonald Islands")
        Me.cboCountries.Items.Add("Honduras")
        Me.cboCountries.Items.Add("Croatia")
        Me.cboCountries.Items.Add("Haiti")
        Me.cboCountries.Items.Add("Hungary")
        Me.cboCountries.Items.Add("Indonesia")
        Me.cboCountries.Items.Add("Ireland")
        Me.cboCountries.Items.Add("Israel")
        Me.cboCountries.Items.Add("India")
        Me.cboCountries.Items.Add("British Indian Ocean Territory")
        Me.cboCountries.Items.Add("Iraq")
        Me.cboCountries.Items.Add("Iran")
        Me.cboCountries.Items.Add("Iceland")
        Me.cboCountries.Items.Add("Italy")
        Me.cboCountries.Items.Add("Jamaica")
        Me.cboCountries.Items.Add("Jordan")
        Me.cboCountries.Items.Add("Japan")
        Me.cboCountries.Items.Add("Kenya")
        Me.cboCountries.Items.Add("Kirgistan")
        Me.cboCountries.Items.Add("Cambodia")
        Me.cboCountries.Items.Add("Kiribati")
        Me.cboCountries.Items.Add("Comoros")
        Me.cboCountries.Items.Add("Saint Kitts Nevis Anguilla")
        Me.cboCountries.Items.Add("North Korea")
        Me.cboCountries.Items.Add("South Korea")
        Me.cboCountries.Items.Add("Kuwait")
        Me.cboCountries.Items.Add("Cayman Islands")
        Me.cboCountries.Items.Add("Kazachstan")
        Me.cboCountries.Items.Add("Laos")
        Me.cboCountries.Items.Add("Lebanon")
        Me.cboCountries.Items.Add("Saint Lucia")
        Me.cboCountries.Items.Add("Liechtenstein")
        Me.cboCountries.Items.Add("Sri Lanka")
        Me.cboCountries.Items.Add("Liberia")
        Me.cboCountries.Items.Add("Lesotho")
        Me.cboCountries.Items.Add("Lithuania")
        Me.cboCountries.Items.Add("Luxembourg")
        Me.cboCountries.Items.Add("Latvia")
        Me.cboCountries.Items.Add("Libya")
        Me.cboCountries.Items.Add("Morocco")
        Me.cboCountries.Items.Add("Monaco")
        Me.cboCountries.Items.Add("Moldavia")
        Me.cboCountries.Items.Add("Madagascar")
        Me.cboCountries.Items.Add("Marshall Islands")
        Me.cboCountries.Items.Add("Mali")
        Me.cboCountries.Items.Add("Myanmar")
        Me.cboCountries.Items.Add("Mongolia")
        Me.cboCountries.Items.Add("Macau")
        Me.cboCountries.Items.Add("Northern Mariana Islands")
        Me.cboCountries.Items.Add("Martinique (French)")
        Me.cboCountries.Items.Add("Mauritania")
        Me.cboCountries.Items.Add("Montserrat")
        Me.cboCountries.Items.Add("Malta")
        Me.cboCountries.Items.Add("Mauritius")
        Me.cboCountries.Items.Add("Maldives")
        Me.cboCountries.Items.Add("Malawi")
        Me.cboCountries.Items.Add("Mexico")
        Me.cboCountries.Items.Add("Malaysia")
        Me.cboCountries.Items.Add("Mozambique")
        Me.cboCountries.Items.Add("Namibia")
        Me.cboCountries.Items.Add("New Caledonia (French)")
        Me.cboCountries.Items.Add("Niger")
        Me.cboCountries.Items.Add("Norfolk Island")
        Me.cboCountries.Items.Add("Nigeria")
        Me.cboCountries.Items.Add("Nicaragua")
        Me.cboCountries.Items.Add("Netherlands")
        Me.cboCountries.Items.Add("Norway")
        Me.cboCountries.Items.Add("Nepal")
        Me.cboCountries.Items.Add("Nauru")
        Me.cboCountries.Items.Add("Neutral Zone")
        Me.cboCountries.Items.Add("Niue")
        Me.cboCountries.Items.Add("New Zealand")
        Me.cboCountries.Items.Add("Oman")
        Me.cboCountries.Items.Add("Panama")
        Me.cboCountries.Items.Add("Peru")
        Me.cboCountries.Items.Add("Polynesia (French)")
        Me.cboCountries.Items.Add("Papua New")
        Me.cboCountries.Items.Add("Philippines")
        Me.cboCountries.Items.Add("Pakistan")
        Me.cboCountries.Items.Add("Poland")
        Me.cboCountries.Items.Add("Saint Pierre and Miquelon")
        Me.cboCountries.Items.Add("Pitcairn")
        Me.cboCountries.Items.Add("Portugal")
        Me.cboCountries.Items.Add("Puerto Rico (US)")
        Me.cboCountries.Items.Add("Palau")
        Me.cboCountries.Items.Add("Paraguay")
        Me.cboCountries.Items.Add("Qatar")
        Me.cboCountries.Items.Add("Reunion (French)")
        Me.cboCountries.Items.Add("Romania")
        Me.cboCountries.Items.Add("Russian Federation")
        Me.cboCountries.Items.Add("Rwanda")
        Me.cboCountries.Items.Add("Saudi Arabia")
        Me.cboCountries.Items.Add("Solomon Islands")
        Me.cboCountries.Items.Add("Seychelles")
        Me.cboCountries.Items.Add("Sudan")
        Me.cboCountries.Items.Add("Sweden")
        Me.cboCountries.Items.Add("Singapore")
        Me.cboCountries.Items.Add("Saint Helena")
        Me.cboCountries.Items.Add("Slovenia")
        Me.cboCountries.Items.Add("Svalbard and Jan Mayen Islands")
        Me.cboCountries.Items.Add("Slovak Republic")
        Me.cboCountries.Items.Add("Sierra Leone")
        Me.cboCountries.Items.Add("San Marino")
        Me.cboCountries.Items.Add("Senegal")
        Me.cboCountries.Items.Add("Somalia")
        Me.cboCountries.Items.Add("Suriname")
        Me.cboCountries.Items.Add("Saint Tome and Principe")
        Me.cboCountries.Items.Add("Soviet Union")
        Me.cboCountries.Items.Add("El Salvador")
        Me.cboCountries.Items.Add("Syria")
        Me.cboCountries.Items.Add("Swaziland")
        Me.cboCountries.Items.Add("Turks and Caicos Islands")
        Me.cboCountries.Items.Add("Chad")
        Me.cboCountries.Items.Add("French Southern Territory")
        Me.cboCountries.Items.Add("Togo")
        Me.cboCountries.Items.Add("Thailand")
        Me.cboCountries.Items.Add("Tadjikistan")
        Me.cboCountries.Items.Add("Tokelau")
        Me.cboCountries.Items.Add("Turkmenistan")
        Me.cboCountries.Items.Add("Tunisia")
        Me.cboCountries.Items.Add("Tonga")
        Me.cboCountries.Items.Add("East Timor")
        Me.cboCountries.Items.Add("Turkey")
        Me.cboCountries.Items.Add("Trinidad and Tobago")
        Me.cboCountries.Items.Add("Tuvalu")
        Me.cboCountries.Items.Add("Taiwan")
        Me.cboCountries.Items.Add("Tanzania")
        Me.cboCountries.Items.Add("Ukraine")
        Me.cboCountries.Items.Add("Uganda")
        Me.cboCountries.Items.Add("United Kingdom")
        Me.cboCountries.Items.Add("US Minor Outlying Islands")
        Me.cboCountries.Items.Add("United States")
        Me.cboCountries.Items.Add("Uruguay")
        Me.cboCountries.Items.Add("Uzbekistan")
        Me.cboCountries.Items.Add("Vatican City State")
        Me.cboCountries.Items.Add("Saint Vincent and Grenadines")
        Me.cboCountries.Items.Add("Venezuela")
        Me.cboCountries.Items.Add("Virgin Islands (British)")
        Me.cboCountries.Items.Add("Virgin Islands (US)")
        Me.cboCountries.Items.Add("Vietnam")
        Me.cboCountries.Items.Add("Vanuatu")
        Me.cboCountries.Items.Add("Wallis and Futuna Islands")
        Me.cboCountries.Items.Add("Samoa")
        Me.cboCountries.Items.Add("Yemen")
        Me.cboCountries.Items.Add("Yugoslavia")
        Me.cboCountries.Items.Add("South Africa")
        Me.cboCountries.Items.Add("Zambia")
        Me.cboCountries.Items.Add("Zaire")
        Me.cboCountries.Items.Add("Zimbabwe")
    End Sub

#End Region
End Class
End Namespace
