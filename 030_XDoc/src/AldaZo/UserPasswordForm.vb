Namespace AldaZo
''' <summary>
''' Asks for a user name and its password together, for the sign-on properties of the data icons
''' and the user of the FTP icon.
''' </summary>
Public Class UserPasswordForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only by OK. Cancel, or closing the window any other way, leaves it False.
    ''' </summary>
    Dim m_Status As Boolean = False

    Public Sub New(ByVal InitUserName As String, ByVal InitPassword As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        txtUserName.Text = InitUserName
        txtPassword.Text = InitPassword

    End Sub

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return txtUserName.Text
        End Get
    End Property

    Public ReadOnly Property Password() As String
        Get
            Return txtPassword.Text
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_Status = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

End Class
End Namespace
