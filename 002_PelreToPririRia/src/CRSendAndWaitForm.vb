'The hidden send-and-wait form under the name the designer and job windows use.
Public Class CRSendAndWaitForm
    Inherits CRServerInterface

    Public Sub New(ByRef ptrConn As SmartConnection, ByVal TimeoutInSeconds As Integer)
        MyBase.New(ptrConn, TimeoutInSeconds)
    End Sub

    Public Property HideWindow() As Boolean
        Get
            Return Me.Opacity = 0
        End Get
        Set(ByVal Value As Boolean)
            If Value Then Me.Opacity = 0 Else Me.Opacity = 1
        End Set
    End Property

    ''' <summary>The text the waiting window shows.</summary>
    Public Property Message() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property
End Class
