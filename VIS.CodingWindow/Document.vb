Imports System.Text

Namespace Document

    ''' <summary>
    ''' The text held by an editor, with conversions between offsets and (column, line)
    ''' positions. Positions are Points: X is the column, Y the line, both from 0.
    ''' </summary>
    Public Interface IDocument
        Property TextContent() As String
        ReadOnly Property TextLength() As Integer
        ReadOnly Property TotalNumberOfLines() As Integer
        Function GetLineSegment(ByVal lineNumber As Integer) As LineSegment
        Function GetLineNumberForOffset(ByVal offset As Integer) As Integer
        Function OffsetToPosition(ByVal offset As Integer) As Point
        Function PositionToOffset(ByVal p As Point) As Integer
        Function GetVisibleLine(ByVal lineNumber As Integer) As Integer
        Function GetText(ByVal offset As Integer, ByVal length As Integer) As String
        Function GetCharAt(ByVal offset As Integer) As Char
        Sub Insert(ByVal offset As Integer, ByVal text As String)
        Sub Remove(ByVal offset As Integer, ByVal length As Integer)
        Sub Replace(ByVal offset As Integer, ByVal length As Integer, ByVal text As String)
        Event DocumentChanged As EventHandler
    End Interface

    ''' <summary>
    ''' One line of a document: where it starts, its length without the line break, and the
    ''' length of the break that ends it.
    ''' </summary>
    Public Class LineSegment
        Public ReadOnly Offset As Integer
        Public ReadOnly Length As Integer
        Public ReadOnly DelimiterLength As Integer

        Public Sub New(ByVal offset As Integer, ByVal length As Integer, ByVal delimiterLength As Integer)
            Me.Offset = offset
            Me.Length = length
            Me.DelimiterLength = delimiterLength
        End Sub
    End Class

    Public Class DefaultDocument
        Implements IDocument

        Private m_Text As New StringBuilder
        Private m_Lines As New List(Of LineSegment)

        Public Event DocumentChanged As EventHandler Implements IDocument.DocumentChanged

        Public Sub New()
            SplitLines()
        End Sub

        Public Property TextContent() As String Implements IDocument.TextContent
            Get
                Return m_Text.ToString
            End Get
            Set(ByVal value As String)
                m_Text = New StringBuilder(If(value, ""))
                Changed()
            End Set
        End Property

        Public ReadOnly Property TextLength() As Integer Implements IDocument.TextLength
            Get
                Return m_Text.Length
            End Get
        End Property

        Public ReadOnly Property TotalNumberOfLines() As Integer Implements IDocument.TotalNumberOfLines
            Get
                Return m_Lines.Count
            End Get
        End Property

        Public Function GetLineSegment(ByVal lineNumber As Integer) As LineSegment Implements IDocument.GetLineSegment
            Return m_Lines(Math.Max(0, Math.Min(lineNumber, m_Lines.Count - 1)))
        End Function

        Public Function GetLineNumberForOffset(ByVal offset As Integer) As Integer Implements IDocument.GetLineNumberForOffset
            Dim lo As Integer = 0
            Dim hi As Integer = m_Lines.Count - 1
            While lo < hi
                Dim mid As Integer = (lo + hi + 1) \ 2
                If m_Lines(mid).Offset <= offset Then
                    lo = mid
                Else
                    hi = mid - 1
                End If
            End While
            Return lo
        End Function

        Public Function OffsetToPosition(ByVal offset As Integer) As Point Implements IDocument.OffsetToPosition
            offset = Math.Max(0, Math.Min(offset, m_Text.Length))
            Dim line As Integer = GetLineNumberForOffset(offset)
            Dim seg As LineSegment = m_Lines(line)
            Return New Point(Math.Min(offset - seg.Offset, seg.Length), line)
        End Function

        Public Function PositionToOffset(ByVal p As Point) As Integer Implements IDocument.PositionToOffset
            Dim seg As LineSegment = GetLineSegment(p.Y)
            Return seg.Offset + Math.Max(0, Math.Min(p.X, seg.Length))
        End Function

        ''' <summary>
        ''' Folding is not kept, so every line is visible and its visible index is its number.
        ''' </summary>
        Public Function GetVisibleLine(ByVal lineNumber As Integer) As Integer Implements IDocument.GetVisibleLine
            Return lineNumber
        End Function

        Public Function GetText(ByVal offset As Integer, ByVal length As Integer) As String Implements IDocument.GetText
            Return m_Text.ToString(offset, length)
        End Function

        Public Function GetCharAt(ByVal offset As Integer) As Char Implements IDocument.GetCharAt
            Return m_Text(offset)
        End Function

        Public Sub Insert(ByVal offset As Integer, ByVal text As String) Implements IDocument.Insert
            If String.IsNullOrEmpty(text) Then Exit Sub
            m_Text.Insert(offset, text)
            Changed()
        End Sub

        Public Sub Remove(ByVal offset As Integer, ByVal length As Integer) Implements IDocument.Remove
            If length <= 0 Then Exit Sub
            m_Text.Remove(offset, length)
            Changed()
        End Sub

        Public Sub Replace(ByVal offset As Integer, ByVal length As Integer, ByVal text As String) Implements IDocument.Replace
            m_Text.Remove(offset, length)
            m_Text.Insert(offset, If(text, ""))
            Changed()
        End Sub

        Private Sub Changed()
            SplitLines()
            RaiseEvent DocumentChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' A line ends at CR LF, at a lone LF or at a lone CR.
        ''' </summary>
        Private Sub SplitLines()
            m_Lines.Clear()
            Dim start As Integer = 0
            Dim i As Integer = 0
            While i < m_Text.Length
                Dim c As Char = m_Text(i)
                If c = ControlChars.Cr OrElse c = ControlChars.Lf Then
                    Dim delim As Integer = 1
                    If c = ControlChars.Cr AndAlso i + 1 < m_Text.Length AndAlso m_Text(i + 1) = ControlChars.Lf Then delim = 2
                    m_Lines.Add(New LineSegment(start, i - start, delim))
                    i += delim
                    start = i
                Else
                    i += 1
                End If
            End While
            m_Lines.Add(New LineSegment(start, m_Text.Length - start, 0))
        End Sub

    End Class

    Public Class TextUtilities

        ''' <summary>
        ''' The text of a line without its line break.
        ''' </summary>
        Public Shared Function GetLineAsString(ByVal document As IDocument, ByVal lineNumber As Integer) As String
            Dim seg As LineSegment = document.GetLineSegment(lineNumber)
            Return document.GetText(seg.Offset, seg.Length)
        End Function

    End Class

End Namespace
