Imports VIS.CodingWindow.Document

''' <summary>
''' Lays out and paints the text of a text area: a gutter with line numbers on the left, then
''' the lines in a fixed-pitch font, scrolled by the area's VirtualTop.
''' </summary>
Public Class TextView

    Private m_TextArea As TextArea
    Private m_CharWidth As Integer
    Private m_MeasuredFont As Font

    Private Shared ReadOnly VBKeywords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "AddHandler", "AndAlso", "And", "As", "Boolean", "ByRef", "Byte", "ByVal", "Call", "Case", "Catch", "CBool",
        "CDate", "CDbl", "CInt", "Class", "CLng", "Const", "CStr", "CType", "Date", "Decimal", "Declare", "Dim",
        "DirectCast", "Do", "Double", "Each", "Else", "ElseIf", "End", "Enum", "Event", "Exit", "False", "Finally",
        "For", "Friend", "Function", "Get", "GoTo", "Handles", "If", "Imports", "In", "Inherits", "Integer", "Is",
        "IsNot", "Long", "Loop", "Me", "Mod", "Module", "MyBase", "New", "Next", "Not", "Nothing", "Object", "Of",
        "On", "Or", "OrElse", "Overloads", "Overrides", "Private", "Property", "Protected", "Public", "RaiseEvent",
        "ReadOnly", "ReDim", "Return", "Select", "Set", "Shared", "Short", "Single", "Step", "String", "Structure",
        "Sub", "Then", "Throw", "To", "True", "Try", "TypeOf", "Until", "While", "With", "WithEvents", "Xor"}

    Public Sub New(ByVal textArea As TextArea)
        m_TextArea = textArea
    End Sub

    Public ReadOnly Property TextArea() As TextArea
        Get
            Return m_TextArea
        End Get
    End Property

    Private ReadOnly Property Font() As Font
        Get
            Return m_TextArea.TextEditorProperties.Font
        End Get
    End Property

    Public ReadOnly Property FontHeight() As Integer
        Get
            Return Font.Height
        End Get
    End Property

    Public ReadOnly Property CharWidth() As Integer
        Get
            If Not Font Is m_MeasuredFont Then
                m_MeasuredFont = Font
                Dim sz As Size = TextRenderer.MeasureText("WWWWWWWWWW", Font, New Size(Integer.MaxValue, Integer.MaxValue), TextFormatFlags.NoPadding)
                m_CharWidth = Math.Max(1, CInt(Math.Round(sz.Width / 10.0)))
            End If
            Return m_CharWidth
        End Get
    End Property

    Public ReadOnly Property GutterWidth() As Integer
        Get
            If Not m_TextArea.TextEditorProperties.ShowLineNumbers Then Return 2
            Dim digits As Integer = Math.Max(3, m_TextArea.Document.TotalNumberOfLines.ToString.Length)
            Return (digits + 1) * CharWidth + 4
        End Get
    End Property

    ''' <summary>
    ''' The part of the text area the text is drawn in. Below the horizontal ruler, when shown.
    ''' </summary>
    Public ReadOnly Property DrawingPosition() As Rectangle
        Get
            Dim top As Integer = If(m_TextArea.TextEditorProperties.ShowHorizontalRuler, FontHeight, 0)
            Return New Rectangle(GutterWidth, top, Math.Max(0, m_TextArea.Width - GutterWidth), Math.Max(0, m_TextArea.Height - top))
        End Get
    End Property

    Public ReadOnly Property VisibleLineCount() As Integer
        Get
            Return Math.Max(1, DrawingPosition.Height \ FontHeight)
        End Get
    End Property

    ''' <summary>
    ''' The screen column of a column of a line, with tabs expanded to the tab width.
    ''' </summary>
    Public Function GetVisualColumn(ByVal lineNumber As Integer, ByVal column As Integer) As Integer
        Dim s As String = TextUtilities.GetLineAsString(m_TextArea.Document, lineNumber)
        Dim tabIndent As Integer = Math.Max(1, m_TextArea.TextEditorProperties.TabIndent)
        Dim v As Integer = 0
        For i As Integer = 0 To Math.Min(column, s.Length) - 1
            If s(i) = ControlChars.Tab Then
                v = (v \ tabIndent + 1) * tabIndent
            Else
                v += 1
            End If
        Next
        Return v
    End Function

    ''' <summary>
    ''' The X of a column of a line, measured from the left of the drawing area.
    ''' </summary>
    Public Function GetDrawingXPos(ByVal lineNumber As Integer, ByVal column As Integer) As Integer
        Return GetVisualColumn(lineNumber, column) * CharWidth - m_TextArea.VirtualTop.X
    End Function

    ''' <summary>
    ''' The document position nearest to a point of the text area.
    ''' </summary>
    Public Function GetLogicalPosition(ByVal x As Integer, ByVal y As Integer) As Point
        Dim doc As IDocument = m_TextArea.Document
        Dim line As Integer = (y - DrawingPosition.Y + m_TextArea.VirtualTop.Y) \ FontHeight
        line = Math.Max(0, Math.Min(line, doc.TotalNumberOfLines - 1))
        Dim px As Integer = x - DrawingPosition.X + m_TextArea.VirtualTop.X
        Dim s As String = TextUtilities.GetLineAsString(doc, line)
        Dim col As Integer = 0
        While col < s.Length
            Dim mid As Integer = (GetVisualColumn(line, col) + GetVisualColumn(line, col + 1)) * CharWidth \ 2
            If px < mid Then Exit While
            col += 1
        End While
        Return New Point(col, line)
    End Function

    Public Sub Paint(ByVal g As Graphics)
        Dim doc As IDocument = m_TextArea.Document
        Dim props As ITextEditorProperties = m_TextArea.TextEditorProperties
        Dim area As Rectangle = DrawingPosition
        Dim fh As Integer = FontHeight
        Dim cw As Integer = CharWidth
        Dim enabled As Boolean = m_TextArea.Enabled

        g.Clear(If(enabled, SystemColors.Window, SystemColors.Control))
        Dim gutter As New Rectangle(0, area.Y, area.X, area.Height)
        Using b As New SolidBrush(SystemColors.Control)
            g.FillRectangle(b, gutter)
        End Using

        Dim selStart As Integer = -1, selEnd As Integer = -1
        If m_TextArea.SelectionManager.HasSomethingSelected Then
            Dim sel As ISelection = m_TextArea.SelectionManager.SelectionCollection(0)
            selStart = sel.Offset
            selEnd = sel.Offset + sel.Length
        End If

        Dim first As Integer = m_TextArea.VirtualTop.Y \ fh
        Dim last As Integer = Math.Min(doc.TotalNumberOfLines - 1, first + VisibleLineCount + 1)
        Dim clip As Region = g.Clip
        For line As Integer = first To last
            Dim y As Integer = area.Y + line * fh - m_TextArea.VirtualTop.Y
            If props.ShowLineNumbers Then
                g.SetClip(gutter)
                TextRenderer.DrawText(g, (line + 1).ToString, Font, New Rectangle(0, y, area.X - 4, fh), SystemColors.GrayText, TextFormatFlags.Right Or TextFormatFlags.NoPadding)
            End If
            g.SetClip(area)
            Dim seg As LineSegment = doc.GetLineSegment(line)
            Dim s As String = doc.GetText(seg.Offset, seg.Length)
            ' selection background
            If selStart >= 0 AndAlso selStart <= seg.Offset + seg.Length AndAlso selEnd > seg.Offset Then
                Dim c0 As Integer = Math.Max(selStart, seg.Offset) - seg.Offset
                Dim c1 As Integer = Math.Min(selEnd, seg.Offset + seg.Length) - seg.Offset
                Dim x0 As Integer = area.X + GetDrawingXPos(line, c0)
                Dim x1 As Integer = area.X + GetDrawingXPos(line, c1)
                If selEnd > seg.Offset + seg.Length Then x1 += cw
                g.FillRectangle(SystemBrushes.Highlight, x0, y, Math.Max(1, x1 - x0), fh)
            End If
            For Each tok As Token In Tokenize(s)
                Dim fore As Color = tok.Color
                If Not enabled Then fore = SystemColors.GrayText
                Dim tokStart As Integer = seg.Offset + tok.Start
                If selStart >= 0 AndAlso tokStart >= selStart AndAlso tokStart < selEnd Then fore = SystemColors.HighlightText
                Dim x As Integer = area.X + GetDrawingXPos(line, tok.Start)
                TextRenderer.DrawText(g, s.Substring(tok.Start, tok.Length), Font, New Point(x, y), fore, TextFormatFlags.NoPadding Or TextFormatFlags.NoPrefix)
            Next
        Next
        g.Clip = clip

        If m_TextArea.Focused AndAlso enabled Then
            Dim p As Point = m_TextArea.Caret.Position
            Dim cx As Integer = area.X + GetDrawingXPos(p.Y, p.X)
            Dim cy As Integer = area.Y + p.Y * fh - m_TextArea.VirtualTop.Y
            If cx >= area.X Then g.FillRectangle(SystemBrushes.WindowText, cx, cy, 2, fh)
        End If
    End Sub

    Private Structure Token
        Public Start As Integer
        Public Length As Integer
        Public Color As Color
        Public Sub New(ByVal start As Integer, ByVal length As Integer, ByVal color As Color)
            Me.Start = start
            Me.Length = length
            Me.Color = color
        End Sub
    End Structure

    ''' <summary>
    ''' Splits a line into runs of one colour. With VB highlighting, keywords are blue, string
    ''' literals dark red and comments green; otherwise the whole line is one run. Tabs are
    ''' left out of the runs, since their width is given by the layout.
    ''' </summary>
    Private Function Tokenize(ByVal s As String) As List(Of Token)
        Dim l As New List(Of Token)
        Dim plain As Color = SystemColors.WindowText
        Dim vb As Boolean = String.Equals(m_TextArea.MotherTextEditorControl.HighlightingName, "VBNET", StringComparison.OrdinalIgnoreCase)
        Dim i As Integer = 0
        While i < s.Length
            Dim c As Char = s(i)
            Dim j As Integer = i + 1
            If c = ControlChars.Tab OrElse c = " "c Then
                i = j
                Continue While
            End If
            If vb AndAlso (c = "'"c OrElse (i + 3 <= s.Length AndAlso String.Equals(s.Substring(i, 3), "REM", StringComparison.OrdinalIgnoreCase) AndAlso (i + 3 = s.Length OrElse s(i + 3) = " "c))) Then
                l.Add(New Token(i, s.Length - i, Color.Green))
                Exit While
            ElseIf vb AndAlso c = """"c Then
                While j < s.Length AndAlso s(j) <> """"c
                    j += 1
                End While
                j = Math.Min(s.Length, j + 1)
                l.Add(New Token(i, j - i, Color.DarkRed))
            ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c Then
                While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c)
                    j += 1
                End While
                Dim word As String = s.Substring(i, j - i)
                l.Add(New Token(i, j - i, If(vb AndAlso VBKeywords.Contains(word), Color.Blue, plain)))
            Else
                l.Add(New Token(i, 1, plain))
            End If
            i = j
        End While
        Return l
    End Function

End Class
