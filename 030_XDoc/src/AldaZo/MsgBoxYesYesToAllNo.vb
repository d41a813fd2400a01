Namespace AldaZo
    ''' <summary>
    ''' A question with Yes, Yes To All, No and Cancel; Answer tells which was pressed (Cancel
    ''' when the window is closed).
    ''' </summary>
    Public Class MsgBoxYesYesToAllNo

        Public Enum Answers As Integer
            Yes
            YesToAll
            No
            Cancel
        End Enum

        Private m_Answer As Answers = Answers.Cancel

        Public Sub New(ByVal Text As String, ByVal Caption As String)
            MyBase.New()
            InitializeComponent()
            lblMessage.Text = Text
            Me.Text = Caption
        End Sub

        Public ReadOnly Property Answer() As Answers
            Get
                Return m_Answer
            End Get
        End Property

        Private Sub Reply(ByVal a As Answers)
            m_Answer = a
            Me.Close()
        End Sub

        Private Sub btnYes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYes.Click
            Reply(Answers.Yes)
        End Sub

        Private Sub btnYesToAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnYesToAll.Click
            Reply(Answers.YesToAll)
        End Sub

        Private Sub btnNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNo.Click
            Reply(Answers.No)
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            Reply(Answers.Cancel)
        End Sub

    End Class
End Namespace
