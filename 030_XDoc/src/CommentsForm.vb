' Shows comment text in a rich text box for viewing or editing. Status reports True only when the
' user closes with OK. Callers set Comments and, optionally, EditorEnabled, then read Status and
' Comments after the form closes.
Option Strict Off

Public Class CommentsForm
    Inherits System.Windows.Forms.Form

    Private m_Status As Boolean

    Private Sub CommentsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dispWidth, dispHeight As Short

        dispWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        dispHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        ' Sizes the form to 60% of the primary screen, centred across and in the upper part: a
        ' 1920x1080 screen gives 1152x648 at left 384, top 108.
        Me.Width = dispWidth * 0.6
        Me.Height = dispHeight * 0.6
        Me.Left = (dispWidth - Me.Width) / 2
        Me.Top = (dispHeight - Me.Height) / 4
        ' Reset on every load, so any close other than OK reports False.
        m_Status = False
    End Sub

    Public Property Comments() As String
        Get
            Return rtfComments.Text
        End Get
        Set(ByVal Value As String)
            Try
                rtfComments.Text = Value
            Catch ex As Exception
                MsgBox(ex.Message, , "Error reading data")
            Finally

            End Try
        End Set
    End Property

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    WriteOnly Property EditorEnabled() As Boolean
        Set(ByVal Value As Boolean)
            rtfComments.Enabled = Value
        End Set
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
