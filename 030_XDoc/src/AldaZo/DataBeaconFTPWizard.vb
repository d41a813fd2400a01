' A modal dialog that gathers FTP settings for uploading a cube file and hands them back to the
' caller. The caller sets the public properties before showing the form, and Load copies them into
' the controls and into a fresh SimpleFTPInfo. On OK the control values are written back to the
' fields and the info object, and BuildFTPScript produces the script text and the batch code.
' Status tells the caller whether the dialog was accepted.
Namespace AldaZo
Partial Public Class DataBeaconFTPWizard
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private m_DoFTP As Boolean = False
    Private m_FTPServer As String = ""
    Private m_FTPServerPath As String = ""
    Private m_FTPUsername As String = ""
    Private m_FTPPassword As String = ""
    Private m_FTPScript As String = ""
    Private m_FTPBatchFileCode As String
    Private m_CubeFile As String = ""
    Private m_Alias As String = ""
    Private m_Status As Boolean = False
    ''' <summary>
    ''' Created only in Load, so FTPInfoObject returns Nothing until the form has been shown.
    ''' </summary>
    Private m_SimpleFTPInfo As SimpleFTPInfo

    ''' <summary>
    ''' Status is reset here so that closing the window without pressing OK reads as a cancel.
    ''' Property values assigned after this point do not reach the text boxes.
    ''' </summary>
    Private Sub DataBeaconFTPWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Status = False
        txtFTPServer.Text = m_FTPServer
        txtFTPServerPath.Text = m_FTPServerPath
        txtFTPUsername.Text = m_FTPUsername
        txtFTPPassword.Text = m_FTPPassword
        chkDoFTP.Checked = m_DoFTP
        FTPCubeFile.Text = m_CubeFile

        ' A new object is built on every load, so any reference the caller kept from an earlier
        ' showing is not updated by this one.
        m_SimpleFTPInfo = New SimpleFTPInfo

        m_SimpleFTPInfo.DoFTP = m_DoFTP
        m_SimpleFTPInfo.FTPServer = m_FTPServer
        m_SimpleFTPInfo.FTPServerPath = m_FTPServerPath
        m_SimpleFTPInfo.FTPUsername = m_FTPUsername
        m_SimpleFTPInfo.FTPPassword = m_FTPPassword
        m_SimpleFTPInfo.FTPScript = m_FTPScript

    End Sub
    Public Property [Alias]() As String
        Get
            Return m_Alias
        End Get
        Set(ByVal Value As String)
            m_Alias = Value
        End Set

    End Property

    Public Property FTPServer() As String
        Get
            Return m_FTPServer
        End Get
        Set(ByVal Value As String)
            m_FTPServer = Value
        End Set
    End Property

    Public Property FTPServerPath() As String
        Get
            Return m_FTPServerPath
        End Get
        Set(ByVal Value As String)
            m_FTPServerPath = Value
        End Set
    End Property

    Public Property FTPUsername() As String
        Get
            Return m_FTPUsername
        End Get
        Set(ByVal Value As String)
            m_FTPUsername = Value
        End Set
    End Property

    Public Property FTPPassword() As String
        Get
            Return m_FTPPassword
        End Get
        Set(ByVal Value As String)
            m_FTPPassword = Value
        End Set
    End Property
    Public Property FTPScript() As String
        Get
            Return m_FTPScript
        End Get
        Set(ByVal Value As String)
            m_FTPScript = Value
        End Set
    End Property

    Public Property FTPBatchFileCode() As String
        Get
            Return m_FTPBatchFileCode
        End Get
        Set(ByVal Value As String)
            m_FTPBatchFileCode = Value
        End Set
    End Property
    Public Property CubeFile() As String
        Get
            Return m_CubeFile
        End Get
        Set(ByVal Value As String)
            m_CubeFile = Value
        End Set
    End Property

    Public Property DoFTP() As Boolean
        Get
            Return m_DoFTP
        End Get
        Set(ByVal Value As Boolean)
            m_DoFTP = Value
        End Set
    End Property

    Public ReadOnly Property FTPInfoObject() As SimpleFTPInfo
        Get
            Return m_SimpleFTPInfo
        End Get
    End Property

    Public Property Status() As Boolean
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Boolean)
            m_Status = Value
        End Set

    End Property

    ''' <summary>
    ''' The info object is updated before validation runs. If FTP is enabled and the server is
    ''' blank, the dialog stays open with Status still False, but FTPInfoObject already holds the
    ''' edited values.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        m_FTPServer = txtFTPServer.Text
        m_FTPServerPath = txtFTPServerPath.Text
        m_FTPUsername = txtFTPUsername.Text
        m_FTPPassword = txtFTPPassword.Text
        m_DoFTP = chkDoFTP.Checked

        m_SimpleFTPInfo.DoFTP = m_DoFTP
        m_SimpleFTPInfo.FTPServer = m_FTPServer
        m_SimpleFTPInfo.FTPServerPath = m_FTPServerPath
        m_SimpleFTPInfo.FTPUsername = m_FTPUsername
        m_SimpleFTPInfo.FTPPassword = m_FTPPassword

        If m_DoFTP = True Then

            If m_FTPServer.Trim = "" Then
                MsgBox("Server address must not be blank", MsgBoxStyle.Exclamation, "Validation")
                Exit Sub
            End If
        End If

        ' This must come before the next line, because BuildFTPScript sets m_FTPBatchFileCode as a
        ' side effect. Passing True puts the real password into the stored script.
        m_SimpleFTPInfo.FTPScript = BuildFTPScript(True)
        m_SimpleFTPInfo.FTPBatchFileCode = m_FTPBatchFileCode

        m_Status = True

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Passing False masks the password, so the preview box never shows it.
    ''' </summary>
    Private Sub btnShowFTPScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowFTPScript.Click
        Dim Script As String
        Script = BuildFTPScript(False)
        MsgBox(Script, , "Script")

    End Sub

    ''' <summary>
    ''' Re-reads every control first, so the script matches what is on screen even before OK is
    ''' pressed. If anything throws, the exception is swallowed and the function returns Nothing,
    ''' since its result is assigned only at the end.
    ''' </summary>
    Private Function BuildFTPScript(ByVal ShowPwd As Boolean) As String
        Dim objICon As FTPCRObjectIcon

        Try
            'get the latest form data
            m_FTPServer = txtFTPServer.Text
            m_FTPServerPath = txtFTPServerPath.Text
            m_FTPUsername = txtFTPUsername.Text
            m_FTPPassword = txtFTPPassword.Text
            m_DoFTP = chkDoFTP.Checked

            'FTP the cube file
            objICon = New FTPCRObjectIcon

            objICon.Alias = m_Alias
            objICon.Generate = FTPCRObjectIcon.FTPGenerate.Yes
            ' A null cube file becomes an empty string so that the comparison below can run.
            If Not m_CubeFile Is Nothing Then
                objICon.Files = m_CubeFile
            Else
                objICon.Files = ""
            End If

            ' The full path is split into a folder and a file name. For example,
            ' "C:\data\cube.mdc" gives LocalPath "C:\data" and Files "cube.mdc".
            If objICon.Files <> "" Then
                objICon.LocalPath = ExtractPath(objICon.Files)
                objICon.Files = ExtractFileName(objICon.Files)
            End If

            ' The transfer is always an upload in binary mode, whatever the settings are.
            objICon.Direction = FTPCRObjectIcon.FTPDirections.put

            objICon.Server = m_FTPServer
            objICon.ServerPath = m_FTPServerPath
            objICon.UserName = m_FTPUsername
            If ShowPwd = True Then
                objICon.Password = m_FTPPassword
            Else
                objICon.Password = "<password>"

            End If
            objICon.TransferType = FTPCRObjectIcon.FTPTypes.binary
            BuildFTPScript = objICon.FTPScript
            m_FTPBatchFileCode = objICon.BatchFileScript

        Catch ex As Exception

        Finally
            objICon = Nothing
        End Try
    End Function

    Private Function ExtractPath(ByVal FullPathAndName As String) As String
        Dim Cnt As Integer
        Dim Pos As Integer

        If FullPathAndName Is Nothing Then Return ""
        If FullPathAndName Is "" Then Return ""

        Try
            Dim s As String = FullPathAndName
            ' Scans from the end, so Pos ends up at the last backslash. If there is none, Pos
            ' stays 0 and the result is an empty string.
            For Cnt = s.Length - 1 To 0 Step -1 'Extract backwards to first back-slash
                If s(Cnt) = "\" Then
                    Pos = Cnt
                    Exit For
                End If
            Next

            ' The result excludes the backslash itself, so "C:\data\cube.mdc" yields "C:\data"
            ' with no trailing separator.
            s = FullPathAndName.Substring(0, Pos)
            Return s

        Catch ex As Exception
            Return ""

        Finally
        End Try
    End Function

    Function ExtractFileName(ByVal FullPathAndName As String) As String
        Dim Cnt As Integer
        Dim DotPos As String
        Dim ExtPos As Integer = -1

        If FullPathAndName Is Nothing Then Return ""
        If FullPathAndName Is "" Then Return ""

        Try
            DotPos = InStr(FullPathAndName, ".")
            Dim s As String = FullPathAndName
            ' Finds the last backslash in the same way as ExtractPath, so the two results are
            ' complementary for paths whose last backslash is not the first character.
            For Cnt = s.Length - 1 To 0 Step -1 'Extract backwards to first back-slash
                If s(Cnt) = "\" Then
                    ExtPos = Cnt
                    Exit For
                End If
            Next

            ' A backslash at index 0 is treated as if there were none. For example, "\cube.mdc" is
            ' returned unchanged, backslash included, and a name with no backslash at all is also
            ' returned as given.
            If ExtPos > 0 Then
                s = FullPathAndName.Substring(ExtPos + 1)
                Return s
            Else
                Return FullPathAndName
            End If
        Catch ex As Exception
            Return ""
        Finally
        End Try

    End Function

End Class
End Namespace
