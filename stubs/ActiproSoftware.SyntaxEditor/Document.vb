' Stand-in (not the vendor's code): the text document of the syntax editor stand-in, written from
' the calls the project makes. It holds the text, its lines, undo / redo, bookmarks (line
' indicators), outlining nodes, and loads and saves files.
Imports System.IO
Imports System.Text

Namespace ActiproSoftware.SyntaxEditor

    Public Enum DocumentModificationType
        ClipboardCutText
        ClipboardPasteText
    End Enum

    Public Enum LineTerminator
        CarriageReturnNewline
    End Enum

    Public Enum HtmlExportType
        InlineCss
    End Enum

    ''' <summary>A range of offsets in a document, end excluded.</summary>
    Public Structure TextRange
        Private ReadOnly m_Start As Integer
        Private ReadOnly m_End As Integer
        Public Sub New(ByVal startOffset As Integer, ByVal endOffset As Integer)
            m_Start = Math.Min(startOffset, endOffset)
            m_End = Math.Max(startOffset, endOffset)
        End Sub
        Public ReadOnly Property StartOffset() As Integer
            Get
                Return m_Start
            End Get
        End Property
        Public ReadOnly Property EndOffset() As Integer
            Get
                Return m_End
            End Get
        End Property
        Friend ReadOnly Property Length() As Integer
            Get
                Return m_End - m_Start
            End Get
        End Property
    End Structure

    Public Class Document
        Private m_Text As String = ""
        Private m_Editor As SyntaxEditor
        Private m_Language As SyntaxLanguage = New SyntaxLanguage("")
        Private ReadOnly m_UndoRedo As UndoRedoManager
        Private ReadOnly m_Indicators As New List(Of LineIndicator)
        Private ReadOnly m_Outlining As New OutliningManager()
        Private m_ReadOnly As Boolean

        Public Sub New()
            m_UndoRedo = New UndoRedoManager(Me)
        End Sub

        ''' <summary>The whole text. Setting it starts a new undo history.</summary>
        Public Property Text() As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                m_Text = value
                m_UndoRedo.Reset()
                If m_Editor IsNot Nothing Then m_Editor.ShowDocumentText(value)
            End Set
        End Property

        Public Property Filename As String = ""
        Public Property HeaderText As String = ""
        Public Property FooterText As String = ""
        Public Property LanguageData As Object
        Public Property Modified As Boolean

        Public Property Language() As SyntaxLanguage
            Get
                Return m_Language
            End Get
            Set(ByVal value As SyntaxLanguage)
                m_Language = If(value, New SyntaxLanguage(""))
            End Set
        End Property

        Public Property [ReadOnly]() As Boolean
            Get
                Return m_ReadOnly
            End Get
            Set(ByVal value As Boolean)
                m_ReadOnly = value
                If m_Editor IsNot Nothing Then m_Editor.ReadOnly = value
            End Set
        End Property

        Public ReadOnly Property UndoRedo() As UndoRedoManager
            Get
                Return m_UndoRedo
            End Get
        End Property

        Public ReadOnly Property LineIndicators() As LineIndicatorCollection
            Get
                Return New LineIndicatorCollection(m_Indicators, -1)
            End Get
        End Property

        Public ReadOnly Property Outlining() As OutliningManager
            Get
                Return m_Outlining
            End Get
        End Property

        ''' <summary>
        ''' Loads a language definition file. The stand-in has no highlighter: it checks that the
        ''' file is well-formed XML. Languages loaded this way
        ''' are the SQL definitions of the callers, so their line comment is "--".
        ''' </summary>
        Public Sub LoadLanguageFromXml(ByVal path As String, ByVal encryptionKey As Integer)
            Dim xml As New Xml.XmlDocument()
            xml.Load(path)
            Me.Language = New SyntaxLanguage("--")
        End Sub

        ''' <summary>The stand-in has no parser: IntelliPrompt reads the words of the text when it is shown, so there is nothing to redo.</summary>
        Public Sub Reparse()
        End Sub

        Public Sub LoadFile(ByVal path As String)
            Me.Text = File.ReadAllText(path)
            Modified = False
        End Sub

        Public Sub SaveFile(ByVal path As String, ByVal terminator As LineTerminator)
            File.WriteAllText(path, WithTerminator(m_Text, terminator))
        End Sub

        Public Sub SaveFileAsHtml(ByVal path As String, ByVal exportType As HtmlExportType, ByVal terminator As LineTerminator)
            Dim font As Drawing.Font = If(m_Editor IsNot Nothing, m_Editor.Font, Control.DefaultFont)
            Dim sb As New StringBuilder()
            sb.Append("<html>" & vbCrLf & "<body>" & vbCrLf)
            sb.Append("<pre style=""font-family: '" & font.Name & "'; font-size: " & font.SizeInPoints.ToString(Globalization.CultureInfo.InvariantCulture) & "pt;"">")
            sb.Append(Net.WebUtility.HtmlEncode(m_Text))
            sb.Append("</pre>" & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            File.WriteAllText(path, WithTerminator(sb.ToString(), terminator))
        End Sub

        Public Sub SaveFileAsRtf(ByVal path As String, ByVal font As Drawing.Font, ByVal terminator As LineTerminator)
            Dim sb As New StringBuilder()
            sb.Append("{\rtf1\ansi\deff0{\fonttbl{\f0 " & font.Name & ";}}\f0\fs" & CInt(font.SizeInPoints * 2).ToString() & " ")
            For Each ch As Char In m_Text.Replace(vbCrLf, vbLf)
                Select Case ch
                    Case "\"c, "{"c, "}"c
                        sb.Append("\"c).Append(ch)
                    Case ControlChars.Lf
                        sb.Append("\par" & vbCrLf)
                    Case ControlChars.Tab
                        sb.Append("\tab ")
                    Case Else
                        If AscW(ch) > 127 Then
                            sb.Append("\u" & AscW(ch).ToString() & "?")
                        Else
                            sb.Append(ch)
                        End If
                End Select
            Next
            sb.Append("}")
            File.WriteAllText(path, WithTerminator(sb.ToString(), terminator))
        End Sub

        Public Sub DeleteText(ByVal type As DocumentModificationType, ByVal range As TextRange)
            ReplaceText(range.StartOffset, range.Length, "")
        End Sub

        Public Sub InsertText(ByVal type As DocumentModificationType, ByVal offset As Integer, ByVal text As String)
            ReplaceText(offset, 0, text)
        End Sub

        Public Function GetTextStatistics() As TextStatistics
            Return New TextStatistics(m_Text)
        End Function

#Region " Used by the editor and the view "

        Friend Property Editor() As SyntaxEditor
            Get
                Return m_Editor
            End Get
            Set(ByVal value As SyntaxEditor)
                m_Editor = value
            End Set
        End Property

        ''' <summary>Records an edit made in the editor, or by the document itself, for undo.</summary>
        Friend Sub TextEdited(ByVal newText As String)
            If newText = m_Text Then Return
            m_UndoRedo.Record(m_Text)
            m_Text = newText
            Modified = True
        End Sub

        ''' <summary>Puts back text from the undo history.</summary>
        Friend Sub RestoreText(ByVal value As String)
            m_Text = value
            Modified = True
            If m_Editor IsNot Nothing Then m_Editor.ShowDocumentText(value)
        End Sub

        ''' <summary>Replaces a range; in an editor this goes through its selection, so the caret follows.</summary>
        Friend Sub ReplaceText(ByVal offset As Integer, ByVal length As Integer, ByVal text As String)
            offset = Math.Max(0, Math.Min(offset, m_Text.Length))
            length = Math.Max(0, Math.Min(length, m_Text.Length - offset))
            If m_Editor IsNot Nothing Then
                m_Editor.ReplaceRange(offset, length, text)
            Else
                TextEdited(m_Text.Substring(0, offset) & text & m_Text.Substring(offset + length))
            End If
        End Sub

        Friend ReadOnly Property NewLine() As String
            Get
                Return If(m_Text.Contains(vbCrLf) OrElse Not m_Text.Contains(vbLf), vbCrLf, vbLf)
            End Get
        End Property

        Friend ReadOnly Property LineCount() As Integer
            Get
                Return LineStarts().Count
            End Get
        End Property

        Friend Function LineStarts() As List(Of Integer)
            Dim starts As New List(Of Integer)
            starts.Add(0)
            For i As Integer = 0 To m_Text.Length - 1
                If m_Text(i) = ControlChars.Lf Then starts.Add(i + 1)
            Next
            Return starts
        End Function

        Friend Function GetLineIndex(ByVal offset As Integer) As Integer
            Dim starts As List(Of Integer) = LineStarts()
            Dim line As Integer = 0
            For i As Integer = 0 To starts.Count - 1
                If starts(i) <= offset Then line = i Else Exit For
            Next
            Return line
        End Function

        Friend Function GetLineStart(ByVal line As Integer) As Integer
            Dim starts As List(Of Integer) = LineStarts()
            Return starts(Math.Max(0, Math.Min(line, starts.Count - 1)))
        End Function

        ''' <summary>Offset of the end of a line, before its line break.</summary>
        Friend Function GetLineEnd(ByVal line As Integer) As Integer
            Dim starts As List(Of Integer) = LineStarts()
            line = Math.Max(0, Math.Min(line, starts.Count - 1))
            If line = starts.Count - 1 Then Return m_Text.Length
            Dim e As Integer = starts(line + 1) - 1
            If e > starts(line) AndAlso m_Text(e - 1) = ControlChars.Cr Then e -= 1
            Return e
        End Function

        Friend Function GetLineText(ByVal line As Integer) As String
            Dim s As Integer = GetLineStart(line)
            Return m_Text.Substring(s, GetLineEnd(line) - s)
        End Function

        Friend ReadOnly Property Indicators() As List(Of LineIndicator)
            Get
                Return m_Indicators
            End Get
        End Property

        Private Shared Function WithTerminator(ByVal text As String, ByVal terminator As LineTerminator) As String
            Return text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        End Function

#End Region

    End Class

    ''' <summary>Undo and redo over whole-text snapshots of the document.</summary>
    Public Class UndoRedoManager
        Private ReadOnly m_Document As Document
        Private ReadOnly m_Undo As New List(Of String)
        Private ReadOnly m_Redo As New List(Of String)
        Private Const MaxSteps As Integer = 500

        Friend Sub New(ByVal document As Document)
            m_Document = document
        End Sub

        Public Sub Undo()
            If m_Undo.Count = 0 Then Return
            Dim previous As String = m_Undo(m_Undo.Count - 1)
            m_Undo.RemoveAt(m_Undo.Count - 1)
            m_Redo.Add(m_Document.Text)
            m_Document.RestoreText(previous)
        End Sub

        Public Sub Redo()
            If m_Redo.Count = 0 Then Return
            Dim nextText As String = m_Redo(m_Redo.Count - 1)
            m_Redo.RemoveAt(m_Redo.Count - 1)
            m_Undo.Add(m_Document.Text)
            m_Document.RestoreText(nextText)
        End Sub

        Friend Sub Record(ByVal previousText As String)
            m_Undo.Add(previousText)
            If m_Undo.Count > MaxSteps Then m_Undo.RemoveAt(0)
            m_Redo.Clear()
        End Sub

        Friend Sub Reset()
            m_Undo.Clear()
            m_Redo.Clear()
        End Sub
    End Class

    ''' <summary>Counts of lines, words and characters of a text, shown in a message box.</summary>
    Public Class TextStatistics
        Private ReadOnly m_Text As String

        Friend Sub New(ByVal text As String)
            m_Text = If(text, "")
        End Sub

        Public Sub Show(ByVal owner As IWin32Window, ByVal title As String)
            Dim lines As Integer = m_Text.Split(ControlChars.Lf).Length
            Dim words As Integer = m_Text.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).Length
            Dim white As Integer = 0
            For Each ch As Char In m_Text
                If Char.IsWhiteSpace(ch) Then white += 1
            Next
            Dim msg As String = "Lines: " & lines & vbCrLf & "Words: " & words & vbCrLf &
                "Characters: " & m_Text.Length & vbCrLf & "Whitespace characters: " & white & vbCrLf &
                "Non-whitespace characters: " & (m_Text.Length - white)
            MessageBox.Show(owner, msg, title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
    End Class

    ''' <summary>A line of a document, as seen from the editor view.</summary>
    Public Class DocumentLine
        Private ReadOnly m_Document As Document
        Private ReadOnly m_Index As Integer

        Friend Sub New(ByVal document As Document, ByVal index As Integer)
            m_Document = document
            m_Index = index
        End Sub

        Public ReadOnly Property LineIndicators() As LineIndicatorCollection
            Get
                Return New LineIndicatorCollection(m_Document.Indicators, m_Index)
            End Get
        End Property
    End Class

    ''' <summary>A mark on a line, found by its name.</summary>
    Public MustInherit Class LineIndicator
        Private ReadOnly m_Name As String
        Protected Sub New(ByVal name As String)
            m_Name = name
        End Sub
        Friend ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property
        Friend Property Line As Integer
    End Class

    Public Class BookmarkLineIndicator
        Inherits LineIndicator
        Public Const DefaultName As String = "Bookmark"
        Public Sub New()
            MyBase.New(DefaultName)
        End Sub
        Public Property CanNavigateTo As Boolean = True
    End Class

    ''' <summary>The indicators of a whole document (line -1) or of one line.</summary>
    Public Class LineIndicatorCollection
        Private ReadOnly m_All As List(Of LineIndicator)
        Private ReadOnly m_Line As Integer

        Friend Sub New(ByVal all As List(Of LineIndicator), ByVal line As Integer)
            m_All = all
            m_Line = line
        End Sub

        Private Function Items() As List(Of LineIndicator)
            Return m_All.FindAll(Function(i) m_Line < 0 OrElse i.Line = m_Line)
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As LineIndicator
            Get
                Return Items()(index)
            End Get
        End Property

        Friend ReadOnly Property Count() As Integer
            Get
                Return Items().Count
            End Get
        End Property

        Public Sub Add(ByVal indicator As LineIndicator, ByVal line As Integer)
            indicator.Line = If(m_Line < 0, line, m_Line)
            m_All.Add(indicator)
        End Sub

        Public Sub Clear(ByVal name As String)
            For Each i As LineIndicator In Items()
                If i.Name = name Then m_All.Remove(i)
            Next
        End Sub

        Public Function Contains(ByVal name As String) As Boolean
            Return IndexOf(name) >= 0
        End Function

        Public Function IndexOf(ByVal name As String) As Integer
            Return Items().FindIndex(Function(i) i.Name = name)
        End Function
    End Class

    Public Enum OutliningMode
        Manual
        Automatic
    End Enum

    Public Class OutliningManager
        Private ReadOnly m_Root As New OutliningNode(0, Integer.MaxValue)

        Public Property Mode As OutliningMode = OutliningMode.Manual

        Public ReadOnly Property RootNode() As OutliningNode
            Get
                Return m_Root
            End Get
        End Property

        Public Sub Clear()
            m_Root.Children.Clear()
        End Sub

        ''' <summary>Removes a node; its children move up to its parent unless they go with it.</summary>
        Public Sub Remove(ByVal node As OutliningNode, ByVal removeChildren As Boolean)
            Dim parent As OutliningNode = node.Parent
            If parent Is Nothing Then Return
            Dim index As Integer = parent.Children.IndexOf(node)
            parent.Children.RemoveAt(index)
            If Not removeChildren Then
                For Each child As OutliningNode In node.Children
                    child.Parent = parent
                Next
                parent.Children.InsertRange(index, node.Children)
            End If
            node.Parent = Nothing
        End Sub

        Friend Sub Add(ByVal node As OutliningNode)
            Dim parent As OutliningNode = m_Root
            Do
                Dim inner As OutliningNode = parent.Children.Find(Function(c) c.StartOffset <= node.StartOffset AndAlso c.EndOffset >= node.EndOffset)
                If inner Is Nothing Then Exit Do
                parent = inner
            Loop
            For Each c As OutliningNode In parent.Children.FindAll(Function(x) x.StartOffset >= node.StartOffset AndAlso x.EndOffset <= node.EndOffset)
                parent.Children.Remove(c)
                c.Parent = node
                node.Children.Add(c)
            Next
            node.Parent = parent
            Dim at As Integer = parent.Children.FindIndex(Function(c) c.StartOffset > node.StartOffset)
            If at < 0 Then parent.Children.Add(node) Else parent.Children.Insert(at, node)
        End Sub
    End Class

    ''' <summary>A region of text that can be collapsed (the stand-in keeps the state; it hides no text).</summary>
    Public Class OutliningNode
        Private ReadOnly m_Start As Integer
        Private ReadOnly m_End As Integer
        Friend ReadOnly Children As New List(Of OutliningNode)
        Friend Parent As OutliningNode

        Friend Sub New(ByVal startOffset As Integer, ByVal endOffset As Integer)
            m_Start = startOffset
            m_End = endOffset
        End Sub

        Public ReadOnly Property StartOffset() As Integer
            Get
                Return m_Start
            End Get
        End Property

        Public ReadOnly Property EndOffset() As Integer
            Get
                Return m_End
            End Get
        End Property

        Public Property Expanded As Boolean = True

        Public ReadOnly Property Count() As Integer
            Get
                Return Children.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As OutliningNode
            Get
                Return Children(index)
            End Get
        End Property

        ''' <summary>The innermost node below this one that contains the offset, or Nothing.</summary>
        Public Function FindNodeRecursive(ByVal offset As Integer) As OutliningNode
            For Each c As OutliningNode In Children
                If c.StartOffset <= offset AndAlso offset < c.EndOffset Then
                    Dim inner As OutliningNode = c.FindNodeRecursive(offset)
                    Return If(inner, c)
                End If
            Next
            Return Nothing
        End Function

        Public Sub ToggleExpansion()
            Expanded = Not Expanded
        End Sub

        Public Sub CollapseDescendants()
            For Each c As OutliningNode In Children
                c.Expanded = False
                c.CollapseDescendants()
            Next
        End Sub

        Public Sub ExpandDescendants()
            For Each c As OutliningNode In Children
                c.Expanded = True
                c.ExpandDescendants()
            Next
        End Sub
    End Class

End Namespace
