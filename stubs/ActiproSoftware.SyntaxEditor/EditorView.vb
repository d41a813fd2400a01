' Stand-in (not the vendor's code): the view of the syntax editor stand-in, written from the calls
' the project makes. Its commands edit the editor's text: clipboard, casing, comments, indenting,
' tabs and spaces, line and word edits, bookmarks, keystroke macros and find / replace.
Imports System.Text

Namespace ActiproSoftware.SyntaxEditor

    Public Class EditorView
        Private ReadOnly m_Editor As SyntaxEditor
        Private ReadOnly m_Selection As Selection
        Private ReadOnly m_FindReplace As FindReplace
        Private Const TabSize As Integer = 4

        ' Keystroke macro: typed characters recorded between two toggles, played back by RunMacro.
        Private m_Recording As Boolean
        Private m_Paused As Boolean
        Private m_Macro As New StringBuilder()
        Private m_Recorded As String = ""

        Friend Sub New(ByVal editor As SyntaxEditor)
            m_Editor = editor
            m_Selection = New Selection(editor)
            m_FindReplace = New FindReplace(editor)
        End Sub

        Private ReadOnly Property Doc() As Document
            Get
                Return m_Editor.Document
            End Get
        End Property

        Public ReadOnly Property Selection() As Selection
            Get
                Return m_Selection
            End Get
        End Property

        ''' <summary>Find and replace over the editor's text.</summary>
        Public ReadOnly Property FindReplace() As FindReplace
            Get
                Return m_FindReplace
            End Get
        End Property

        Public ReadOnly Property CurrentDocumentLine() As DocumentLine
            Get
                Return New DocumentLine(Doc, Doc.GetLineIndex(m_Editor.SelectionStart))
            End Get
        End Property

        Public Function GetCurrentLanguageForContext() As SyntaxLanguage
            Return Doc.Language
        End Function

        Public Function GetTextStatisticsForSelectedText() As TextStatistics
            Return New TextStatistics(m_Editor.SelectedText)
        End Function

#Region " Clipboard "

        Public Sub CopyToClipboard()
            If m_Editor.SelectionLength > 0 Then Clipboard.SetText(m_Editor.SelectedText)
        End Sub

        Public Sub CutToClipboard()
            If m_Editor.SelectionLength = 0 Then Return
            Clipboard.SetText(m_Editor.SelectedText)
            ReplaceSelection("")
        End Sub

        Public Sub CopyAndAppendToClipboard()
            If m_Editor.SelectionLength > 0 Then Clipboard.SetText(ClipboardText() & m_Editor.SelectedText)
        End Sub

        Public Sub CutAndAppendToClipboard()
            If m_Editor.SelectionLength = 0 Then Return
            Clipboard.SetText(ClipboardText() & m_Editor.SelectedText)
            ReplaceSelection("")
        End Sub

        Public Sub PasteFromClipboard()
            If Clipboard.ContainsText() Then ReplaceSelection(Clipboard.GetText())
        End Sub

        Private Shared Function ClipboardText() As String
            If Clipboard.ContainsText() Then Return Clipboard.GetText()
            Return ""
        End Function

#End Region

#Region " Characters and words "

        ''' <summary>Deletes the selection, or the character (or line break) after the caret.</summary>
        Public Sub Delete()
            If m_Editor.SelectionLength > 0 Then
                ReplaceSelection("")
                Return
            End If
            Dim text As String = Doc.Text
            Dim pos As Integer = m_Editor.SelectionStart
            If pos >= text.Length Then Return
            Dim len As Integer = If(text(pos) = ControlChars.Cr AndAlso pos + 1 < text.Length AndAlso text(pos + 1) = ControlChars.Lf, 2, 1)
            Doc.ReplaceText(pos, len, "")
        End Sub

        ''' <summary>Upper, lower, or (Normal) capitalized words, on the selection or the word at the caret.</summary>
        Public Sub ChangeCharacterCasing(ByVal casing As CharacterCasing)
            Dim range As TextRange = SelectionOrWord()
            If range.Length = 0 Then Return
            Dim s As String = Doc.Text.Substring(range.StartOffset, range.Length)
            Select Case casing
                Case CharacterCasing.Upper
                    s = s.ToUpper()
                Case CharacterCasing.Lower
                    s = s.ToLower()
                Case Else
                    Dim sb As New StringBuilder(s.Length)
                    Dim startOfWord As Boolean = True
                    For Each ch As Char In s
                        sb.Append(If(startOfWord, Char.ToUpper(ch), Char.ToLower(ch)))
                        startOfWord = Not Char.IsLetterOrDigit(ch)
                    Next
                    s = sb.ToString()
            End Select
            ReplaceAndSelect(range.StartOffset, range.Length, s)
        End Sub

        Public Sub ToggleCharacterCasing()
            Dim range As TextRange = SelectionOrWord()
            If range.Length = 0 Then Return
            Dim sb As New StringBuilder()
            For Each ch As Char In Doc.Text.Substring(range.StartOffset, range.Length)
                sb.Append(If(Char.IsUpper(ch), Char.ToLower(ch), Char.ToUpper(ch)))
            Next
            ReplaceAndSelect(range.StartOffset, range.Length, sb.ToString())
        End Sub

        ''' <summary>Swaps the characters on both sides of the caret (the two before it at a line end).</summary>
        Public Sub TransposeCharacters()
            Dim text As String = Doc.Text
            Dim pos As Integer = m_Editor.SelectionStart
            If pos >= text.Length OrElse text(pos) = ControlChars.Cr OrElse text(pos) = ControlChars.Lf Then pos -= 1
            If pos < 1 OrElse text(pos - 1) = ControlChars.Lf OrElse text(pos - 1) = ControlChars.Cr Then Return
            Doc.ReplaceText(pos - 1, 2, text(pos) & text(pos - 1))
            m_Editor.Select(pos + 1, 0)
        End Sub

        ''' <summary>Swaps the word at (or before) the caret with the next word.</summary>
        Public Sub TransposeWords()
            Dim text As String = Doc.Text
            Dim first As TextRange = WordAt(m_Editor.SelectionStart)
            If first.Length = 0 Then Return
            Dim i As Integer = first.EndOffset
            Do While i < text.Length AndAlso Not IsWordChar(text(i))
                i += 1
            Loop
            If i >= text.Length Then Return
            Dim second As TextRange = WordAt(i)
            Dim between As String = text.Substring(first.EndOffset, second.StartOffset - first.EndOffset)
            Dim swapped As String = text.Substring(second.StartOffset, second.Length) & between & text.Substring(first.StartOffset, first.Length)
            Doc.ReplaceText(first.StartOffset, second.EndOffset - first.StartOffset, swapped)
            m_Editor.Select(second.EndOffset, 0)
        End Sub

        ''' <summary>Removes spaces and tabs in the selection, or around the caret.</summary>
        Public Sub DeleteHorizontalWhitespace()
            If m_Editor.SelectionLength > 0 Then
                ReplaceSelection(m_Editor.SelectedText.Replace(" ", "").Replace(vbTab, ""))
                Return
            End If
            Dim text As String = Doc.Text
            Dim s As Integer = m_Editor.SelectionStart
            Dim e As Integer = s
            Do While s > 0 AndAlso (text(s - 1) = " "c OrElse text(s - 1) = ControlChars.Tab)
                s -= 1
            Loop
            Do While e < text.Length AndAlso (text(e) = " "c OrElse text(e) = ControlChars.Tab)
                e += 1
            Loop
            If e > s Then Doc.ReplaceText(s, e - s, "")
        End Sub

#End Region

#Region " Lines "

        Public Sub CommentLines()
            Dim delim As String = Doc.Language.LineCommentDelimiter
            If delim = "" Then Return
            TransformLines(Function(l) If(l.Trim() = "", l, delim & l), False)
        End Sub

        Public Sub UncommentLines()
            Dim delim As String = Doc.Language.LineCommentDelimiter
            If delim = "" Then Return
            TransformLines(Function(l)
                               Dim at As Integer = l.IndexOf(delim)
                               If at < 0 OrElse l.Substring(0, at).Trim() <> "" Then Return l
                               Return l.Remove(at, delim.Length)
                           End Function, False)
        End Sub

        Public Sub Indent()
            TransformLines(Function(l) vbTab & l, False)
        End Sub

        Public Sub Outdent()
            TransformLines(Function(l)
                               If l.StartsWith(vbTab) Then Return l.Substring(1)
                               Dim n As Integer = 0
                               Do While n < TabSize AndAlso n < l.Length AndAlso l(n) = " "c
                                   n += 1
                               Loop
                               Return l.Substring(n)
                           End Function, False)
        End Sub

        Public Sub TabifySelectedLines()
            TransformLines(Function(l) Tabify(l, True), False)
        End Sub

        Public Sub UntabifySelectedLines()
            TransformLines(Function(l) Untabify(l, True), False)
        End Sub

        Public Sub ConvertSpacesToTabs()
            TransformLines(Function(l) Tabify(l, False), True)
        End Sub

        Public Sub ConvertTabsToSpaces()
            TransformLines(Function(l) Untabify(l, False), True)
        End Sub

        Public Sub TrimTrailingWhitespace()
            TransformLines(Function(l) l.TrimEnd(" "c, ControlChars.Tab), True)
        End Sub

        ''' <summary>Removes the blank lines of the selection, or of the whole document without one.</summary>
        Public Sub DeleteBlankLines()
            Dim first As Integer, last As Integer
            SelectedLines(first, last, True)
            Dim nl As String = Doc.NewLine
            Dim kept As New List(Of String)
            For i As Integer = first To last
                Dim l As String = Doc.GetLineText(i)
                If l.Trim() <> "" Then kept.Add(l)
            Next
            Dim s As Integer = Doc.GetLineStart(first)
            Dim e As Integer = Doc.GetLineEnd(last)
            If kept.Count = 0 AndAlso last < Doc.LineCount - 1 Then e = Doc.GetLineStart(last + 1)
            Doc.ReplaceText(s, e - s, String.Join(nl, kept))
        End Sub

        Public Sub DeleteLine()
            Dim first As Integer, last As Integer
            SelectedLines(first, last, False)
            Dim s As Integer = Doc.GetLineStart(first)
            Dim e As Integer
            If last < Doc.LineCount - 1 Then
                e = Doc.GetLineStart(last + 1)
            Else
                e = Doc.Text.Length
                ' The last line goes with the line break before it.
                If first > 0 Then s = Doc.GetLineEnd(first - 1)
            End If
            Doc.ReplaceText(s, e - s, "")
        End Sub

        Public Sub DuplicateLine()
            Dim first As Integer, last As Integer
            SelectedLines(first, last, False)
            Dim s As Integer = Doc.GetLineStart(first)
            Dim e As Integer = Doc.GetLineEnd(last)
            Dim block As String = Doc.Text.Substring(s, e - s)
            Dim caret As Integer = m_Editor.SelectionStart
            Doc.ReplaceText(e, 0, Doc.NewLine & block)
            m_Editor.Select(caret + block.Length + Doc.NewLine.Length, 0)
        End Sub

        ''' <summary>Swaps the caret's line with the next one; the caret moves with its line.</summary>
        Public Sub TransposeLines()
            Dim line As Integer = Doc.GetLineIndex(m_Editor.SelectionStart)
            If line >= Doc.LineCount - 1 Then Return
            Dim column As Integer = m_Editor.SelectionStart - Doc.GetLineStart(line)
            Dim a As String = Doc.GetLineText(line)
            Dim b As String = Doc.GetLineText(line + 1)
            Dim s As Integer = Doc.GetLineStart(line)
            Dim e As Integer = Doc.GetLineEnd(line + 1)
            Dim nl As String = Doc.Text.Substring(Doc.GetLineEnd(line), Doc.GetLineStart(line + 1) - Doc.GetLineEnd(line))
            Doc.ReplaceText(s, e - s, b & nl & a)
            m_Editor.Select(s + b.Length + nl.Length + Math.Min(column, a.Length), 0)
        End Sub

        Public Sub InsertFile(ByVal path As String)
            ReplaceSelection(IO.File.ReadAllText(path))
        End Sub

#End Region

#Region " Bookmarks, outlining, commands "

        Public Sub GotoNextLineIndicator(ByVal name As String)
            GotoLineIndicator(name, True)
        End Sub

        Public Sub GotoPreviousLineIndicator(ByVal name As String)
            GotoLineIndicator(name, False)
        End Sub

        Private Sub GotoLineIndicator(ByVal name As String, ByVal forward As Boolean)
            Dim current As Integer = Doc.GetLineIndex(m_Editor.SelectionStart)
            Dim lines As New List(Of Integer)
            For Each i As LineIndicator In Doc.Indicators
                Dim b As BookmarkLineIndicator = TryCast(i, BookmarkLineIndicator)
                If i.Name = name AndAlso (b Is Nothing OrElse b.CanNavigateTo) AndAlso i.Line < Doc.LineCount Then lines.Add(i.Line)
            Next
            If lines.Count = 0 Then Return
            lines.Sort()
            ' Wraps around at the end (or start) of the document.
            Dim target As Integer = If(forward, lines.Find(Function(l) l > current), lines.FindLast(Function(l) l < current))
            If forward AndAlso target <= current Then target = lines(0)
            If Not forward AndAlso (target >= current OrElse Not lines.Exists(Function(l) l < current)) Then target = lines(lines.Count - 1)
            m_Editor.Select(Doc.GetLineStart(target), 0)
            m_Editor.ScrollToCaret()
        End Sub

        ''' <summary>Adds an outlining node over the selection; Nothing without a selection.</summary>
        Public Function CreateOutliningNodeFromSelection(ByVal key As Object) As OutliningNode
            If m_Editor.SelectionLength = 0 Then Return Nothing
            Dim node As New OutliningNode(m_Editor.SelectionStart, m_Editor.SelectionStart + m_Editor.SelectionLength)
            Doc.Outlining.Add(node)
            Return node
        End Function

        Public Sub RaiseEditCommand(ByVal command As Commands.EditCommand)
            command.Execute(Me)
        End Sub

        Friend Sub ToggleMacroRecording()
            If m_Recording Then
                m_Recorded = m_Macro.ToString()
                m_Recording = False
            Else
                m_Macro.Clear()
                m_Recording = True
                m_Paused = False
            End If
        End Sub

        Friend Sub PauseResumeMacroRecording()
            If m_Recording Then m_Paused = Not m_Paused
        End Sub

        Friend Sub CancelMacroRecording()
            m_Recording = False
            m_Macro.Clear()
        End Sub

        ''' <summary>Types the recorded keystrokes again at the caret.</summary>
        Friend Sub RunMacro()
            If m_Recording Then Return
            For Each ch As Char In m_Recorded
                Select Case ch
                    Case ControlChars.Back
                        If m_Editor.SelectionLength = 0 AndAlso m_Editor.SelectionStart > 0 Then m_Editor.Select(m_Editor.SelectionStart - 1, 1)
                        ReplaceSelection("")
                    Case ControlChars.Cr
                        ReplaceSelection(vbCrLf)
                    Case Else
                        ReplaceSelection(ch)
                End Select
            Next
        End Sub

        Friend Sub KeyTyped(ByVal ch As Char)
            If m_Recording AndAlso Not m_Paused Then m_Macro.Append(ch)
        End Sub

#End Region

#Region " Helpers "

        Friend Sub ReplaceSelection(ByVal text As String)
            Dim s As Integer = m_Editor.SelectionStart
            Doc.ReplaceText(s, m_Editor.SelectionLength, text)
            m_Editor.Select(s + text.Length, 0)
        End Sub

        Private Sub ReplaceAndSelect(ByVal start As Integer, ByVal length As Integer, ByVal text As String)
            Doc.ReplaceText(start, length, text)
            m_Editor.Select(start, text.Length)
        End Sub

        ''' <summary>The lines the selection touches; with allWithoutSelection, every line when nothing is selected.</summary>
        Private Sub SelectedLines(ByRef first As Integer, ByRef last As Integer, ByVal allWithoutSelection As Boolean)
            If m_Editor.SelectionLength = 0 AndAlso allWithoutSelection Then
                first = 0
                last = Doc.LineCount - 1
                Return
            End If
            Dim s As Integer = m_Editor.SelectionStart
            Dim e As Integer = s + m_Editor.SelectionLength
            first = Doc.GetLineIndex(s)
            last = Doc.GetLineIndex(e)
            If last > first AndAlso Doc.GetLineStart(last) = e Then last -= 1
        End Sub

        Private Sub TransformLines(ByVal f As Func(Of String, String), ByVal allWithoutSelection As Boolean)
            Dim first As Integer, last As Integer
            SelectedLines(first, last, allWithoutSelection)
            Dim hadSelection As Boolean = m_Editor.SelectionLength > 0
            Dim caret As Integer = m_Editor.SelectionStart
            Dim oldLength As Integer = Doc.Text.Length
            Dim s As Integer = Doc.GetLineStart(first)
            Dim e As Integer = Doc.GetLineEnd(last)
            Dim sb As New StringBuilder()
            For i As Integer = first To last
                Dim lineEnd As String = If(i < last, Doc.Text.Substring(Doc.GetLineEnd(i), Doc.GetLineStart(i + 1) - Doc.GetLineEnd(i)), "")
                sb.Append(f(Doc.GetLineText(i))).Append(lineEnd)
            Next
            Dim block As String = sb.ToString()
            If block = Doc.Text.Substring(s, e - s) Then Return
            Doc.ReplaceText(s, e - s, block)
            If hadSelection Then
                m_Editor.Select(s, block.Length)
            Else
                m_Editor.Select(Math.Max(s, Math.Min(caret + Doc.Text.Length - oldLength, s + block.Length)), 0)
            End If
        End Sub

        Private Shared Function Untabify(ByVal line As String, ByVal leadingOnly As Boolean) As String
            Dim sb As New StringBuilder()
            Dim leading As Boolean = True
            For Each ch As Char In line
                If ch <> " "c AndAlso ch <> ControlChars.Tab Then leading = False
                If ch = ControlChars.Tab AndAlso (leading OrElse Not leadingOnly) Then
                    sb.Append(" "c, TabSize - sb.Length Mod TabSize)
                Else
                    sb.Append(ch)
                End If
            Next
            Return sb.ToString()
        End Function

        Private Shared Function Tabify(ByVal line As String, ByVal leadingOnly As Boolean) As String
            Dim expanded As String = Untabify(line, leadingOnly)
            Dim stopAt As Integer = expanded.Length
            If leadingOnly Then stopAt = expanded.Length - expanded.TrimStart(" "c).Length
            Dim sb As New StringBuilder()
            Dim spaces As Integer = 0
            For col As Integer = 0 To expanded.Length - 1
                Dim ch As Char = expanded(col)
                If ch = " "c AndAlso col < stopAt Then
                    spaces += 1
                    ' A run of spaces that reaches a tab stop becomes a tab.
                    If (col + 1) Mod TabSize = 0 Then
                        sb.Append(If(spaces > 1 OrElse leadingOnly, vbTab, " "))
                        spaces = 0
                    End If
                Else
                    sb.Append(" "c, spaces)
                    spaces = 0
                    sb.Append(ch)
                End If
            Next
            sb.Append(" "c, spaces)
            Return sb.ToString()
        End Function

        Private Shared Function IsWordChar(ByVal ch As Char) As Boolean
            Return Char.IsLetterOrDigit(ch) OrElse ch = "_"c
        End Function

        Friend Function WordAt(ByVal offset As Integer) As TextRange
            Dim text As String = Doc.Text
            Dim s As Integer = Math.Min(offset, text.Length)
            If (s >= text.Length OrElse Not IsWordChar(text(s))) AndAlso s > 0 AndAlso IsWordChar(text(s - 1)) Then s -= 1
            If s >= text.Length OrElse Not IsWordChar(text(s)) Then Return New TextRange(offset, offset)
            Dim e As Integer = s
            Do While s > 0 AndAlso IsWordChar(text(s - 1))
                s -= 1
            Loop
            Do While e < text.Length AndAlso IsWordChar(text(e))
                e += 1
            Loop
            Return New TextRange(s, e)
        End Function

        Private Function SelectionOrWord() As TextRange
            If m_Editor.SelectionLength > 0 Then Return New TextRange(m_Editor.SelectionStart, m_Editor.SelectionStart + m_Editor.SelectionLength)
            Return WordAt(m_Editor.SelectionStart)
        End Function

#End Region

    End Class

    ''' <summary>The selection of a view.</summary>
    Public Class Selection
        Private ReadOnly m_Editor As SyntaxEditor
        Friend Sub New(ByVal editor As SyntaxEditor)
            m_Editor = editor
        End Sub

        ''' <summary>Moving the start keeps the end, or collapses the selection at the new start past it.</summary>
        Public Property StartOffset() As Integer
            Get
                Return m_Editor.SelectionStart
            End Get
            Set(ByVal value As Integer)
                Dim e As Integer = m_Editor.SelectionStart + m_Editor.SelectionLength
                value = Math.Max(0, Math.Min(value, m_Editor.TextLength))
                m_Editor.Select(value, Math.Max(0, e - value))
            End Set
        End Property

        Public ReadOnly Property Length() As Integer
            Get
                Return m_Editor.SelectionLength
            End Get
        End Property

        Public ReadOnly Property TextRange() As TextRange
            Get
                Return New TextRange(m_Editor.SelectionStart, m_Editor.SelectionStart + m_Editor.SelectionLength)
            End Get
        End Property
    End Class

End Namespace
