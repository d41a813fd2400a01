Imports VIS.CodingWindow.Document

Namespace Actions

    ''' <summary>
    ''' One editing command that a key runs on a text area.
    ''' </summary>
    Public MustInherit Class AbstractEditAction
        Public MustOverride Sub Execute(ByVal textArea As TextArea)

        ''' <summary>
        ''' Moves the caret as a caret key does: the selection is dropped when the text area
        ''' clears it on caret moves.
        ''' </summary>
        Protected Shared Sub MoveCaret(ByVal textArea As TextArea, ByVal offset As Integer)
            If textArea.AutoClearSelection Then textArea.SelectionManager.ClearSelection()
            textArea.Caret.Offset = offset
        End Sub

        ''' <summary>
        ''' Moves the caret to a line, keeping the column it had before moving up or down.
        ''' </summary>
        Protected Shared Sub MoveToLine(ByVal textArea As TextArea, ByVal line As Integer)
            Dim col As Integer = textArea.Caret.DesiredColumn
            line = Math.Max(0, Math.Min(line, textArea.Document.TotalNumberOfLines - 1))
            MoveCaret(textArea, textArea.Document.PositionToOffset(New Point(col, line)))
            textArea.Caret.DesiredColumn = col
        End Sub
    End Class

    Public Class CaretLeft
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            Dim p As Point = textArea.Caret.Position
            If p.X > 0 Then
                MoveCaret(textArea, textArea.Caret.Offset - 1)
            ElseIf p.Y > 0 Then
                Dim seg As LineSegment = textArea.Document.GetLineSegment(p.Y - 1)
                MoveCaret(textArea, seg.Offset + seg.Length)
            Else
                MoveCaret(textArea, 0)
            End If
        End Sub
    End Class

    Public Class CaretRight
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            Dim p As Point = textArea.Caret.Position
            Dim seg As LineSegment = textArea.Document.GetLineSegment(p.Y)
            If p.X < seg.Length Then
                MoveCaret(textArea, textArea.Caret.Offset + 1)
            ElseIf p.Y < textArea.Document.TotalNumberOfLines - 1 Then
                MoveCaret(textArea, textArea.Document.GetLineSegment(p.Y + 1).Offset)
            Else
                MoveCaret(textArea, textArea.Caret.Offset)
            End If
        End Sub
    End Class

    Public Class CaretUp
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            MoveToLine(textArea, textArea.Caret.Line - 1)
        End Sub
    End Class

    Public Class CaretDown
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            MoveToLine(textArea, textArea.Caret.Line + 1)
        End Sub
    End Class

    Public Class MovePageUp
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            MoveToLine(textArea, textArea.Caret.Line - textArea.TextView.VisibleLineCount)
        End Sub
    End Class

    Public Class MovePageDown
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            MoveToLine(textArea, textArea.Caret.Line + textArea.TextView.VisibleLineCount)
        End Sub
    End Class

    ''' <summary>
    ''' Home goes to the first non-blank character of the line, or to column 0 when the caret is
    ''' already there.
    ''' </summary>
    Public Class Home
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            Dim seg As LineSegment = textArea.Document.GetLineSegment(textArea.Caret.Line)
            Dim s As String = textArea.Document.GetText(seg.Offset, seg.Length)
            Dim indent As Integer = s.Length - s.TrimStart(" "c, ControlChars.Tab).Length
            If textArea.Caret.Column = indent Then indent = 0
            MoveCaret(textArea, seg.Offset + indent)
        End Sub
    End Class

    Public Class [End]
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            Dim seg As LineSegment = textArea.Document.GetLineSegment(textArea.Caret.Line)
            MoveCaret(textArea, seg.Offset + seg.Length)
        End Sub
    End Class

    Public Class MoveToStart
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            MoveCaret(textArea, 0)
        End Sub
    End Class

    Public Class MoveToEnd
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            MoveCaret(textArea, textArea.Document.TextLength)
        End Sub
    End Class

    ''' <summary>
    ''' A caret move with Shift held: the selection runs from where it was anchored (or from the
    ''' caret, when nothing was selected) to the caret's new place.
    ''' </summary>
    Public Class ShiftSelection
        Inherits AbstractEditAction
        Private m_Move As AbstractEditAction

        Public Sub New(ByVal move As AbstractEditAction)
            m_Move = move
        End Sub

        Public Overrides Sub Execute(ByVal textArea As TextArea)
            Dim anchor As Integer = If(textArea.SelectionManager.HasSomethingSelected, textArea.SelectionAnchor, textArea.Caret.Offset)
            m_Move.Execute(textArea)
            textArea.SelectToCaret(anchor)
        End Sub
    End Class

    ''' <summary>
    ''' Deletes the selection, or the character (or line break) before the caret.
    ''' </summary>
    Public Class Backspace
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            Dim removedAt As Integer = textArea.SelectionManager.RemoveSelectedText()
            If removedAt >= 0 Then
                textArea.Caret.Offset = removedAt
                Exit Sub
            End If
            Dim offset As Integer = textArea.Caret.Offset
            If offset = 0 Then Exit Sub
            Dim p As Point = textArea.Caret.Position
            Dim length As Integer = 1
            If p.X = 0 Then length = textArea.Document.GetLineSegment(p.Y - 1).DelimiterLength
            textArea.Document.Remove(offset - length, length)
            textArea.Caret.Offset = offset - length
        End Sub
    End Class

    ''' <summary>
    ''' Deletes the selection, or the character (or line break) after the caret.
    ''' </summary>
    Public Class Delete
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            Dim removedAt As Integer = textArea.SelectionManager.RemoveSelectedText()
            If removedAt >= 0 Then
                textArea.Caret.Offset = removedAt
                Exit Sub
            End If
            Dim offset As Integer = textArea.Caret.Offset
            If offset >= textArea.Document.TextLength Then Exit Sub
            Dim p As Point = textArea.Caret.Position
            Dim seg As LineSegment = textArea.Document.GetLineSegment(p.Y)
            Dim length As Integer = If(p.X < seg.Length, 1, seg.DelimiterLength)
            textArea.Document.Remove(offset, length)
            textArea.Caret.Offset = offset
        End Sub
    End Class

    ''' <summary>
    ''' Types a tab, or spaces up to the next tab stop when tabs are converted to spaces.
    ''' </summary>
    Public Class Tab
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            If textArea.TextEditorProperties.ConvertTabsToSpaces Then
                Dim indent As Integer = Math.Max(1, textArea.TextEditorProperties.TabIndent)
                Dim v As Integer = textArea.TextView.GetVisualColumn(textArea.Caret.Line, textArea.Caret.Column)
                textArea.InsertString(New String(" "c, indent - v Mod indent))
            Else
                textArea.InsertChar(ControlChars.Tab)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Starts a new line with the same leading white space as the caret's line.
    ''' </summary>
    Public Class [Return]
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            Dim s As String = TextUtilities.GetLineAsString(textArea.Document, textArea.Caret.Line)
            Dim indent As String = s.Substring(0, Math.Min(textArea.Caret.Column, s.Length - s.TrimStart(" "c, ControlChars.Tab).Length))
            textArea.InsertString(ControlChars.CrLf & indent)
        End Sub
    End Class

    Public Class SelectWholeDocument
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            textArea.ClipboardHandler.SelectAll(textArea, EventArgs.Empty)
        End Sub
    End Class

    Public Class Copy
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            textArea.ClipboardHandler.Copy(textArea, EventArgs.Empty)
        End Sub
    End Class

    Public Class Cut
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            textArea.ClipboardHandler.Cut(textArea, EventArgs.Empty)
        End Sub
    End Class

    Public Class Paste
        Inherits AbstractEditAction
        Public Overrides Sub Execute(ByVal textArea As TextArea)
            textArea.ClipboardHandler.Paste(textArea, EventArgs.Empty)
        End Sub
    End Class

End Namespace
