' Form that displays text in its Code control. CodeText reads and replaces that text directly, and
' the load handler does nothing.
Option Strict On
Option Explicit On 

Namespace AldaZo
Public Class ForTestingOutput
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Property CodeText() As String
        Get
            Return Code.Text
        End Get
        Set(ByVal Value As String)
            Code.Text = Value
        End Set
    End Property

    Private Sub ForTestingOutput_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

End Class
End Namespace
