' Stand-in (not the vendor's code): the property grid and its description pane, written from the
' calls the project makes. The grid is a Windows Forms PropertyGrid with its own help pane hidden;
' the description control shows the name and description of the grid's selected property.
Namespace DevExpress.XtraVerticalGrid

    Public Class PropertyGridControl
        Inherits PropertyGrid
        Implements System.ComponentModel.ISupportInitialize

        Public Sub New()
            MyBase.New()
            HelpVisible = False
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class PropertyDescriptionControl
        Inherits Control

        Private m_Grid As PropertyGridControl

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        Public Property PropertyGrid() As PropertyGridControl
            Get
                Return m_Grid
            End Get
            Set(ByVal value As PropertyGridControl)
                If m_Grid IsNot Nothing Then RemoveHandler m_Grid.SelectedGridItemChanged, AddressOf GridItemChanged
                m_Grid = value
                If m_Grid IsNot Nothing Then AddHandler m_Grid.SelectedGridItemChanged, AddressOf GridItemChanged
                Invalidate()
            End Set
        End Property

        Private Sub GridItemChanged(ByVal sender As Object, ByVal e As SelectedGridItemChangedEventArgs)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim item As GridItem = If(m_Grid Is Nothing, Nothing, m_Grid.SelectedGridItem)
            If item Is Nothing Then Return
            Dim description As String = If(item.PropertyDescriptor Is Nothing, "", item.PropertyDescriptor.Description)
            Using bold As New Drawing.Font(Font, Drawing.FontStyle.Bold)
                TextRenderer.DrawText(e.Graphics, item.Label, bold, New Drawing.Point(3, 3), ForeColor)
                Dim top As Integer = 3 + bold.Height
                TextRenderer.DrawText(e.Graphics, description, Font, New Drawing.Rectangle(3, top, Width - 6, Height - top), ForeColor, TextFormatFlags.WordBreak)
            End Using
        End Sub
    End Class

End Namespace
