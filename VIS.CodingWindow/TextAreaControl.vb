''' <summary>
''' A text area with its scroll bars.
''' </summary>
Public Class TextAreaControl
    Inherits Panel

    Private m_TextArea As TextArea
    Private WithEvents vScrollBar As New VScrollBar
    Private WithEvents hScrollBar As New HScrollBar
    Private m_Adjusting As Boolean

    Public Sub New(ByVal motherTextEditorControl As TextEditorControl)
        m_TextArea = New TextArea(motherTextEditorControl)
        m_TextArea.Dock = DockStyle.Fill
        vScrollBar.Dock = DockStyle.Right
        hScrollBar.Dock = DockStyle.Bottom
        Controls.Add(m_TextArea)
        Controls.Add(vScrollBar)
        Controls.Add(hScrollBar)
        AddHandler m_TextArea.VirtualTopChanged, AddressOf AdjustScrollBars
        AddHandler m_TextArea.Resize, AddressOf AdjustScrollBars
    End Sub

    Public ReadOnly Property TextArea() As TextArea
        Get
            Return m_TextArea
        End Get
    End Property

    Private Sub AdjustScrollBars(ByVal sender As Object, ByVal e As EventArgs)
        If m_Adjusting Then Exit Sub
        m_Adjusting = True
        Try
            Dim tv As TextView = m_TextArea.TextView
            Dim fh As Integer = tv.FontHeight
            Dim doc As Document.IDocument = m_TextArea.Document
            vScrollBar.Minimum = 0
            vScrollBar.Maximum = Math.Max(0, doc.TotalNumberOfLines * fh)
            vScrollBar.SmallChange = fh
            vScrollBar.LargeChange = Math.Max(1, tv.DrawingPosition.Height)
            vScrollBar.Value = Math.Min(m_TextArea.VirtualTop.Y, vScrollBar.Maximum)
            Dim widest As Integer = 0
            For i As Integer = 0 To doc.TotalNumberOfLines - 1
                widest = Math.Max(widest, tv.GetVisualColumn(i, doc.GetLineSegment(i).Length))
            Next
            hScrollBar.Minimum = 0
            hScrollBar.Maximum = Math.Max(0, (widest + 1) * tv.CharWidth)
            hScrollBar.SmallChange = tv.CharWidth
            hScrollBar.LargeChange = Math.Max(1, tv.DrawingPosition.Width)
            hScrollBar.Value = Math.Min(m_TextArea.VirtualTop.X, hScrollBar.Maximum)
        Finally
            m_Adjusting = False
        End Try
    End Sub

    Private Sub ScrollBarScrolled(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles vScrollBar.Scroll, hScrollBar.Scroll
        If m_Adjusting Then Exit Sub
        m_Adjusting = True
        Try
            m_TextArea.VirtualTop = New Point(hScrollBar.Value, vScrollBar.Value)
        Finally
            m_Adjusting = False
        End Try
    End Sub

End Class
