Namespace AldaZo
    ''' <summary>
    ''' The name and start tag of an EDI schema segment; ShowDialog returns OK when both are given.
    ''' </summary>
    Public Class SegmentForm

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public Property SegmentName() As String
            Get
                Return txtSegmentName.Text.Trim
            End Get
            Set(ByVal Value As String)
                txtSegmentName.Text = Value
            End Set
        End Property

        Public Property StartTag() As String
            Get
                Return txtStartTag.Text.Trim
            End Get
            Set(ByVal Value As String)
                txtStartTag.Text = Value
            End Set
        End Property

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If SegmentName = "" Or StartTag = "" Then
                MsgBox("Please enter the segment name and its start tag", MsgBoxStyle.Information, "Segment")
                Exit Sub
            End If
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

    End Class
End Namespace
