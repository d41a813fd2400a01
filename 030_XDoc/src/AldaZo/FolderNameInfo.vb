' Dialog that asks for a folder name, prefilled from the constructor. It accepts the name only if
' the trimmed text is non-empty and consists of letters and digits alone. OK sets m_Status and
' closes; Cancel clears it and closes. After the dialog closes, Status therefore tells whether
' FolderName, or ReturnText, which reads the same box, holds a validated name. On load the form
' points its help provider at VISHelp.chm in the application directory.
Namespace AldaZo
Public Class FolderNameInfo
    Inherits System.Windows.Forms.Form

    Dim m_Status As Boolean = False
    Dim HelpPath As String

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal InitFolder As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        txtFolderName.Text = InitFolder

    End Sub

#End Region

    Private Sub FolderNameInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpPath = AppDomain.CurrentDomain.BaseDirectory
        ' Appends a backslash when the base directory lacks one, so the help file name is joined
        ' as its own path segment. For example, a base ending in bin becomes bin\ before
        ' VISHelp.chm is added.
        If HelpPath(HelpPath.Length - 1) <> "\" Then
            HelpPath += "\"
        End If
        Me.HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

    End Sub

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Public Property FolderName() As String
        Get
            Return txtFolderName.Text.Trim
        End Get
        Set(ByVal Value As String)
            txtFolderName.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Same text box as FolderName, and the value is returned trimmed, as validated.
    ''' </summary>
    Public Property ReturnText() As String
        Get
            Return txtFolderName.Text.Trim
        End Get
        Set(ByVal Value As String)
            txtFolderName.Text = Value
        End Set
    End Property

    Public Property HeaderText() As String
        Get
            Return lblHeader.Text
        End Get
        Set(ByVal Value As String)
            lblHeader.Text = Value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim i As Short
        Dim bIsValid As Boolean = True

        'Do some input validation
        If txtFolderName.Text.Trim = "" Then
            MsgBox("Please enter a folder name", MsgBoxStyle.Information Or MsgBoxStyle.OKOnly, "Warning")
            Exit Sub
        End If

        ' Each character of the trimmed text must pass Char.IsLetterOrDigit. "Docs1" passes, while
        ' "My Docs" and "Docs_1" fail on the space or the underscore. Leading and trailing blanks
        ' never cause a failure because the text is trimmed first.
        For i = 0 To txtFolderName.Text.Trim.Length - 1
            If Not System.Char.IsLetterOrDigit(txtFolderName.Text.Trim.Chars(i)) Then
                bIsValid = False
                Exit For
            End If
        Next

        If Not bIsValid Then
            MsgBox("Please enter a valid folder name that consists of letters and digits only", MsgBoxStyle.Information Or MsgBoxStyle.OKOnly, "Warning")
            Exit Sub
        End If

        m_Status = True
        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

End Class
End Namespace
