Namespace AldaZo
    ''' <summary>
    ''' Asks the name a connection is kept under in the favourites; FavoriteDbName comes in as the
    ''' suggested name and goes out as the one entered. Status is True on OK with a name.
    ''' </summary>
    Public Class GetFavoriteDBName

        Private m_Status As Boolean = False

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public Property FavoriteDbName() As String
            Get
                Return txtName.Text.Trim
            End Get
            Set(ByVal Value As String)
                txtName.Text = Value
            End Set
        End Property

        Public ReadOnly Property Status() As Boolean
            Get
                Return m_Status
            End Get
        End Property

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If FavoriteDbName = "" Then
                MsgBox("Please enter a name", MsgBoxStyle.Information, "Add to Favorites")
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
