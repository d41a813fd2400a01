''' <summary>
''' Asks the user (trial copies, at most once a day) whether the program may check the Internet
''' connection now. Answer stays IDNO unless Yes is clicked.
''' </summary>
Public Class CheckForInternet

    Public Enum StatusTypes
        IDNO
        IDYES
    End Enum

    Private m_Answer As StatusTypes = StatusTypes.IDNO

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public ReadOnly Property Answer() As StatusTypes
        Get
            Return m_Answer
        End Get
    End Property

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        m_Answer = StatusTypes.IDYES
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        m_Answer = StatusTypes.IDNO
        Me.Close()
    End Sub

End Class
