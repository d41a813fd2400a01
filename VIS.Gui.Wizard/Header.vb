''' <summary>
''' The band across the top of a wizard form: Title in bold, Description below it and Image at the
''' right, with an etched line along the bottom edge.
''' </summary>
Public Class Header
    Inherits System.Windows.Forms.UserControl

    Private m_Title As String = ""
    Private m_Description As String = ""
    Private m_Image As Image

    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        Me.Height = 64
    End Sub

    Public Property Title() As String
        Get
            Return m_Title
        End Get
        Set(ByVal Value As String)
            m_Title = If(Value, "")
            Me.Invalidate()
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = If(Value, "")
            Me.Invalidate()
        End Set
    End Property

    Public Property Image() As Image
        Get
            Return m_Image
        End Get
        Set(ByVal Value As Image)
            m_Image = Value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        Dim textRight As Integer = Me.ClientSize.Width - 8
        If m_Image IsNot Nothing Then
            Dim x As Integer = Me.ClientSize.Width - m_Image.Width - 8
            g.DrawImage(m_Image, x, Math.Max(0, (Me.ClientSize.Height - m_Image.Height) \ 2), m_Image.Width, m_Image.Height)
            textRight = x - 8
        End If
        Using bold As New Font(Me.Font, FontStyle.Bold)
            Dim titleHeight As Integer = CInt(g.MeasureString(m_Title, bold).Height)
            Using b As New SolidBrush(Me.ForeColor)
                g.DrawString(m_Title, bold, b, New RectangleF(8, 8, Math.Max(0, textRight - 8), titleHeight))
                g.DrawString(m_Description, Me.Font, b, New RectangleF(24, 8 + titleHeight + 2, Math.Max(0, textRight - 24), Math.Max(0, Me.ClientSize.Height - titleHeight - 12)))
            End Using
        End Using
        ControlPaint.DrawBorder3D(g, 0, Me.ClientSize.Height - 2, Me.ClientSize.Width, 2, Border3DStyle.Etched, Border3DSide.Top)
    End Sub
End Class
