' Lets the user pick or type a date format string and preview it against a sample date before
' accepting it. The constructor stores the caller's current format. Load shows that format in the
' box, adds the preset patterns and resets Status to False. Choosing an item or pressing Test
' calls TestDate to refresh the preview. OK copies the box text into SelectedFormat, sets Status
' to True and closes; Cancel closes and leaves the stored format unchanged, so callers should
' check Status after the dialog closes.
Namespace AldaZo
Public Class DateFormatBuilder
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by every instance, so help opened from any of these dialogs reuses one owner form.
    ''' </summary>
    Private Shared helpOwnerFrm As Form
    Private m_SelectedFormat As String
    ''' <summary>
    ''' Becomes True only through OK. Load resets it to False, so a value set through Status before
    ''' the form loads is overwritten.
    ''' </summary>
    Private m_Status As Boolean
    Private HelpPath As String

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal CurrentFormat As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_SelectedFormat = CurrentFormat
    End Sub

#End Region
    Private Sub DateFormatBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
        ' Adds a trailing backslash when one is missing, so the file name joins as a path segment:
        ' C:\App becomes C:\App\ and then C:\App\VISHelp.chm.
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath += "\"
        End If
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"


        txtSelectedFormat.Text = m_SelectedFormat

        l.Items.Add("dd/MM/yy")
        l.Items.Add("dd/MM/yyyy")
        l.Items.Add("dd/MM/yyyy hh:mm:ss")
        l.Items.Add("dd/MM/yyyy HH:mm:ss")
        l.Items.Add("dd/MM/yyyy hh:mm:ss tt")

        l.Items.Add("MM/dd/yy")
        l.Items.Add("MM/dd/yyyy")
        l.Items.Add("MM/dd/yyyy hh:mm:ss")
        l.Items.Add("MM/dd/yyyy HH:mm:ss")
        l.Items.Add("MM/dd/yyyy hh:mm:ss tt")

        l.Items.Add("dd-MM-yy")
        l.Items.Add("dd-MM-yyyy")
        l.Items.Add("dd-MM-yyyy hh:mm:ss")
        l.Items.Add("dd-MM-yyyy HH:mm:ss")
        l.Items.Add("dd-MM-yyyy hh:mm:ss tt")

        l.Items.Add("MM-dd-yy")
        l.Items.Add("MM-dd-yyyy")
        l.Items.Add("MM-dd-yyyy hh:mm:ss")
        l.Items.Add("MM-dd-yyyy HH:mm:ss")
        l.Items.Add("MM-dd-yyyy hh:mm:ss tt")

        l.Items.Add("dd-MMM-yyyy")
        l.Items.Add("dd-MMM-yyyy hh:mm:ss")
        l.Items.Add("dd-MMM-yyyy HH:mm:ss")
        l.Items.Add("dd-MMM-yyyy hh:mm:ss tt")


        l.Items.Add("dd MMMM, yyyy")
        l.Items.Add("MMMM dd, yyyy")

        l.Items.Add("yyyy-MM-dd")
        l.Items.Add("yyyy-MM-dd hh:mm:ss")
        l.Items.Add("yyyy-MM-dd HH:mm:ss")
        l.Items.Add("yyyy-MM-dd hh:mm:ss tt")

        m_Status = False
    End Sub

    Public Property Status() As Boolean
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Boolean)
            m_Status = Value
        End Set
    End Property

    Public Property SelectedFormat() As String
        Get
            Return m_SelectedFormat
        End Get
        Set(ByVal Value As String)
            m_SelectedFormat = Value
            ' Keeps the box in step, so a format assigned after the form has loaded appears on
            ' screen.
            txtSelectedFormat.Text = m_SelectedFormat
        End Set
    End Property

    Private Sub l_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles l.SelectedIndexChanged
        txtSelectedFormat.Text = CStr(l.Items(l.SelectedIndex))
        TestDate()
    End Sub
    Private Sub TestDate()
        Dim NowDateString As String
        Dim NowDate As DateTime

        NowDateString = txtComingInAs.Text

        If txtComingInAs.Text <> "" Then
            Try
                ' CDate parses the sample using the current culture. Text it cannot parse goes to
                ' Catch and shows the placeholder.
                NowDate = CDate(NowDateString)
                ' In the pattern, hh is the 12-hour clock and HH the 24-hour clock. For example,
                ' 14:05 formatted with hh:mm tt gives 02:05 PM, and with HH:mm gives 14:05.
                txtWillBeFormattedAs.Text = Format(NowDate, txtSelectedFormat.Text)
            Catch
                txtWillBeFormattedAs.Text = "<empty string>"
            End Try
        Else
            txtWillBeFormattedAs.Text = "<empty string>"
        End If
    End Sub

    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTest.Click
        TestDate()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_Status = True
        ' Takes the box text rather than the last selected item, so the user's manual edits are
        ' kept.
        m_SelectedFormat = txtSelectedFormat.Text
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The owner form is recreated if it is missing or has been disposed.
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "index.htm")
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
