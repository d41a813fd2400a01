' Custom-paints parts of FileStructureForm. Three panels get the same light-to-mid grey vertical
' gradient, and the tab strip of TabControl1 is owner-drawn with gradient backgrounds and centred
' captions. Each paint handler builds its GDI+ objects on every call and disposes them before it
' returns. The partial class also opens a context help topic through a shared owner form, and it
' refreshes the Properties control whenever the second tab is chosen.
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Imports XDoc.Base
Imports XDoc.CREncryption
Imports System.xml
Imports System.io

Namespace AldaZo
Partial Public Class FileStructureForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills all of Panel3 top to bottom, from RGB 239 grey to RGB 214 grey. Panel4 and ToolsPanel
    ''' use the identical fill, so a colour change must be made in all three handlers to keep the
    ''' panels matching.
    ''' </summary>
    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint

        Dim g As Graphics = e.Graphics
        ' Paint coordinates are client-relative, so the rectangle starts at the panel origin.
        ' Sizing the gradient to the full panel makes the blend span its whole height.
        Dim Rec As Rectangle = New Rectangle(0, 0, Panel3.Width, Panel3.Height)
        Dim drawBrush As Brush = New SolidBrush(Color.Black)
        Dim brush As System.Drawing.Drawing2D.LinearGradientBrush
        brush = New System.Drawing.Drawing2D.LinearGradientBrush(Rec, Color.FromArgb(239, 239, 239), Color.FromArgb(214, 214, 214), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(brush, Rec)
        brush.Dispose()
        drawBrush.Dispose()
    End Sub

    Private Sub Panel4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel4.Paint
        Dim g As Graphics = e.Graphics
        Dim Rec As Rectangle = New Rectangle(0, 0, Panel4.Width, Panel4.Height)
        Dim drawBrush As Brush = New SolidBrush(Color.Black)
        Dim brush As System.Drawing.Drawing2D.LinearGradientBrush
        brush = New System.Drawing.Drawing2D.LinearGradientBrush(Rec, Color.FromArgb(239, 239, 239), Color.FromArgb(214, 214, 214), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(brush, Rec)
        brush.Dispose()
        drawBrush.Dispose()
    End Sub

    Private Sub ToolsPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ToolsPanel.Paint
        Dim g As Graphics = e.Graphics
        Dim Rec As Rectangle = New Rectangle(0, 0, ToolsPanel.Width, ToolsPanel.Height)
        Dim drawBrush As Brush = New SolidBrush(Color.Black)
        Dim brush As System.Drawing.Drawing2D.LinearGradientBrush
        brush = New System.Drawing.Drawing2D.LinearGradientBrush(Rec, Color.FromArgb(239, 239, 239), Color.FromArgb(214, 214, 214), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(brush, Rec)
        brush.Dispose()
        drawBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Runs once per tab, and e.Index selects the tab whose rectangle and caption are painted. The
    ''' selected tab gets a darker gradient (239 to 150) and black text; every other tab gets a
    ''' lighter one (255 to 200) and grey 100 text.
    ''' </summary>
    Private Sub TabControl1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControl1.DrawItem

        Const PADDING As Integer = 6
        Dim sf As StringFormat
        Dim tabRect As Rectangle
        Dim tabRectF As RectangleF
        Dim font As Font
        Dim brush As System.Drawing.Drawing2D.LinearGradientBrush
        Dim brush1 As System.Drawing.Drawing2D.LinearGradientBrush

        ' get rectangle for current tab
        tabRect = TabControl1.GetTabRect(e.Index)
        brush1 = New Drawing2D.LinearGradientBrush(tabRect, Color.FromArgb(239, 239, 239), Color.FromArgb(150, 150, 150), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        brush = New Drawing2D.LinearGradientBrush(tabRect, Color.FromArgb(255, 255, 255), Color.FromArgb(200, 200, 200), System.Drawing.Drawing2D.LinearGradientMode.Vertical)

        Dim BrushText As Brush
        ' set proper background color (with highlighting for active tab)
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            e.Graphics.FillRectangle(brush1, tabRect)
            e.DrawFocusRectangle()
            BrushText = Brushes.Black
        Else
            e.Graphics.FillRectangle(brush, tabRect)
            BrushText = New SolidBrush(Color.FromArgb(100, 100, 100))
        End If

        ' calculate text rectangle
        tabRectF = New RectangleF(tabRect.Left + PADDING, tabRect.Y + PADDING, tabRect.Width - (2 * PADDING), tabRect.Height - (2 * PADDING))

        sf = New StringFormat()
        font = New Font(TabControl1.Font, FontStyle.Regular)

        ' set format to center and middle horizontally/vertically
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' draw text
        e.Graphics.DrawString(TabControl1.TabPages(e.Index).Text, font, BrushText, tabRectF, sf)
        sf.Dispose()
        font.Dispose()
        brush.Dispose()
        brush1.Dispose()
        ' Brushes.Black is a shared system brush, so only the SolidBrush created for an unselected
        ' tab is disposed.
        If BrushText IsNot Brushes.Black Then BrushText.Dispose()
    End Sub

    Private Shared helpOwnerFrm As Form

    ''' <summary>
    ''' Opens the Column_Layout_Options topic in VISHelp.chm. One shared form with a created control
    ''' handle is passed as the help parent. Any error is swallowed, so the click then does nothing.
    ''' </summary>
    Private Sub lblHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHelp.Click
        Try
            ' The owner form is kept in a shared field and is recreated only when it is missing or
            ' disposed, so repeated clicks reuse one instance.
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", System.Windows.Forms.HelpNavigator.Topic, _
            "Column_Layout_Options.htm")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Index 1 is the second tab page. Entering it refreshes Properties so that the control
    ''' repaints with current state.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            If TabControl1.SelectedIndex = 1 Then
                Me.Properties.Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
