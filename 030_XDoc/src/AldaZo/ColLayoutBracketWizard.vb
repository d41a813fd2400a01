Namespace AldaZo
    ''' <summary>
    ''' Asks for the brackets InsertColumnLayoutBrackets puts around each column name of a layout:
    ''' FrontStr before and BackStr after each name part ("[" and "]" to start with). Status is
    ''' True on OK with at least one of them given.
    ''' </summary>
    Public Class ColLayoutBracketWizard

        Private m_Status As Boolean = False

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public ReadOnly Property Status() As Boolean
            Get
                Return m_Status
            End Get
        End Property

        Public ReadOnly Property FrontStr() As String
            Get
                Return txtFront.Text.Trim
            End Get
        End Property

        Public ReadOnly Property BackStr() As String
            Get
                Return txtBack.Text.Trim
            End Get
        End Property

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If FrontStr = "" And BackStr = "" Then
                MsgBox("Please enter an opening or a closing bracket", MsgBoxStyle.Information, "Column Name Brackets")
                Exit Sub
            End If
            m_Status = True
            Me.Close()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            m_Status = False
            Me.Close()
        End Sub

    End Class
End Namespace
