''' <summary>
''' The logon dialog: server, port, user name, password and server timeout (seconds). ReturnValue
''' is True only after OK; Cancel or closing the window leaves it False, and the caller then ends
''' the program.
''' </summary>
Public Class Logon

    Private Const DefaultPort As Integer = 7570

    Private m_ReturnValue As Boolean = False

    Public Sub New(ByVal Server As String, ByVal User As String, ByVal Port As String, ByVal WaitTime As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        txtServer.Text = Server
        txtUsername.Text = User

        ' A port or timeout outside the fields' range is replaced by the default and the nearest
        ' limit, so the dialog always opens with values it can return.
        Dim nPort As Integer
        If Integer.TryParse(Port, nPort) AndAlso nPort >= nudPort.Minimum AndAlso nPort <= nudPort.Maximum Then
            nudPort.Value = nPort
        Else
            nudPort.Value = DefaultPort
        End If
        nudTimeout.Value = Math.Min(Math.Max(WaitTime, CInt(nudTimeout.Minimum)), CInt(nudTimeout.Maximum))
    End Sub

    Public ReadOnly Property ReturnValue() As Boolean
        Get
            Return m_ReturnValue
        End Get
    End Property

    ''' <summary>The promotion manager's name for ReturnValue.</summary>
    Public ReadOnly Property Status() As Boolean
        Get
            Return m_ReturnValue
        End Get
    End Property

    Public ReadOnly Property ServerAddress() As String
        Get
            Return txtServer.Text.Trim
        End Get
    End Property

    Public ReadOnly Property Port() As String
        Get
            Return CStr(CInt(nudPort.Value))
        End Get
    End Property

    Public ReadOnly Property Username() As String
        Get
            Return txtUsername.Text.Trim
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return txtPassword.Text
        End Get
    End Property

    Public ReadOnly Property ServerTimeout() As Integer
        Get
            Return CInt(nudTimeout.Value)
        End Get
    End Property

    Private Sub Logon_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' With the server and user known from the last logon, only the password is left to type.
        If txtServer.Text.Trim = "" Then
            txtServer.Focus()
        ElseIf txtUsername.Text.Trim = "" Then
            txtUsername.Focus()
        Else
            txtPassword.Focus()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If txtServer.Text.Trim = "" Then
            MsgBox("Please enter the server to connect to.", MsgBoxStyle.Exclamation, "Logon")
            txtServer.Focus()
            Exit Sub
        End If
        If txtUsername.Text.Trim = "" Then
            MsgBox("Please enter your user name.", MsgBoxStyle.Exclamation, "Logon")
            txtUsername.Focus()
            Exit Sub
        End If
        m_ReturnValue = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_ReturnValue = False
        Me.Close()
    End Sub

End Class
