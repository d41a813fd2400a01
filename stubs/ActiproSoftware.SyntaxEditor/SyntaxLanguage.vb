' Stand-in (not the vendor's code): the languages of the syntax editor stand-in, written from the
' calls the project makes. A language knows its line comment, used by comment / uncomment, and
' offers a word list (the words of the document with its header and footer text) for completion.
' It has no formatter, parameter info or quick info.
Imports System.Text.RegularExpressions

Namespace ActiproSoftware.ComponentModel

    Public Class DisposableObject
        Inherits System.ComponentModel.Component
    End Class

End Namespace

Namespace ActiproSoftware.SyntaxEditor

    Public Class SyntaxLanguage
        Inherits ActiproSoftware.ComponentModel.DisposableObject

        Private ReadOnly m_LineComment As String

        Protected Friend Sub New(ByVal lineComment As String)
            m_LineComment = lineComment
        End Sub

        Friend ReadOnly Property LineCommentDelimiter() As String
            Get
                Return m_LineComment
            End Get
        End Property

        Public Overridable ReadOnly Property FormattingSupported() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>No formatter: the text stays as it is.</summary>
        Public Overridable Sub FormatDocument(ByVal document As Document)
        End Sub

        Public Overridable ReadOnly Property IntelliPromptMemberListSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property IntelliPromptParameterInfoSupported() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property IntelliPromptQuickInfoSupported() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable Sub ShowIntelliPromptParameterInfo(ByVal editor As SyntaxEditor)
        End Sub

        Public Overridable Sub ShowIntelliPromptQuickInfo(ByVal editor As SyntaxEditor)
        End Sub

        ''' <summary>Completes the word at the caret when one word fits, else shows the list.</summary>
        Public Overridable Sub IntelliPromptCompleteWord(ByVal editor As SyntaxEditor)
            Dim prefix As TextRange = PrefixAtCaret(editor)
            Dim words As List(Of String) = Candidates(editor, prefix)
            If words.Count = 1 AndAlso prefix.Length > 0 Then
                Insert(editor, prefix, words(0))
            Else
                ShowIntelliPromptMemberList(editor)
            End If
        End Sub

        ''' <summary>Shows the words that start like the word at the caret; a click puts one in.</summary>
        Public Overridable Sub ShowIntelliPromptMemberList(ByVal editor As SyntaxEditor)
            Dim prefix As TextRange = PrefixAtCaret(editor)
            Dim menu As New ContextMenuStrip()
            For Each w As String In Candidates(editor, prefix)
                Dim word As String = w
                menu.Items.Add(word, Nothing, Sub(s, e) Insert(editor, prefix, word))
                If menu.Items.Count >= 50 Then Exit For
            Next
            If menu.Items.Count = 0 Then Return
            menu.Show(editor, editor.GetPositionFromCharIndex(Math.Max(0, Math.Min(editor.Caret.Offset, editor.TextLength - 1))) + New Drawing.Size(0, editor.Font.Height))
        End Sub

        Private Shared Function PrefixAtCaret(ByVal editor As SyntaxEditor) As TextRange
            Dim text As String = editor.Document.Text
            Dim e As Integer = Math.Min(editor.Caret.Offset, text.Length)
            Dim s As Integer = e
            Do While s > 0 AndAlso (Char.IsLetterOrDigit(text(s - 1)) OrElse text(s - 1) = "_"c)
                s -= 1
            Loop
            Return New TextRange(s, e)
        End Function

        Private Shared Function Candidates(ByVal editor As SyntaxEditor, ByVal prefix As TextRange) As List(Of String)
            Dim doc As Document = editor.Document
            Dim p As String = doc.Text.Substring(prefix.StartOffset, prefix.Length)
            Dim words As New SortedSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each m As Match In Regex.Matches(doc.HeaderText & vbLf & doc.Text & vbLf & doc.FooterText, "\b[A-Za-z_][A-Za-z0-9_]*\b")
                If m.Value.StartsWith(p, StringComparison.OrdinalIgnoreCase) AndAlso Not m.Value.Equals(p, StringComparison.OrdinalIgnoreCase) Then words.Add(m.Value)
            Next
            Return New List(Of String)(words)
        End Function

        Private Shared Sub Insert(ByVal editor As SyntaxEditor, ByVal prefix As TextRange, ByVal word As String)
            editor.Document.ReplaceText(prefix.StartOffset, prefix.Length, word)
            editor.Select(prefix.StartOffset + word.Length, 0)
        End Sub
    End Class

End Namespace

Namespace ActiproSoftware.SyntaxEditor.Addons.DotNet

    Public MustInherit Class DotNetSyntaxLanguage
        Inherits ActiproSoftware.SyntaxEditor.SyntaxLanguage
        Protected Sub New(ByVal lineComment As String)
            MyBase.New(lineComment)
        End Sub
        ''' <summary>Kept for the callers; the stand-in has no parser, so it shows no errors either way.</summary>
        Public Property ErrorDisplayEnabled As Boolean = True
    End Class

End Namespace

Namespace ActiproSoftware.SyntaxEditor.Addons.VB

    Public Class VBSyntaxLanguage
        Inherits ActiproSoftware.SyntaxEditor.Addons.DotNet.DotNetSyntaxLanguage
        Public Sub New()
            MyBase.New("'")
        End Sub
    End Class

End Namespace

Namespace ActiproSoftware.SyntaxEditor.Addons.CSharp

    Public Class CSharpSyntaxLanguage
        Inherits ActiproSoftware.SyntaxEditor.Addons.DotNet.DotNetSyntaxLanguage
        Public Sub New()
            MyBase.New("//")
        End Sub
        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            Me.New()
            container.Add(Me)
        End Sub
    End Class

End Namespace

Namespace ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom

    ''' <summary>
    ''' Holds the assembly references that code in an editor may use. The stand-in keeps the list
    ''' (mscorlib, assemblies by name, assembly files by path); it writes no cache files, so
    ''' pruning the cache has nothing to remove.
    ''' </summary>
    Public Class DotNetProjectResolver
        Inherits ActiproSoftware.ComponentModel.DisposableObject

        Private ReadOnly m_References As New List(Of String)

        Public Property CachePath As String = ""

        Public Sub AddExternalReferenceForMSCorLib()
            AddReference(GetType(Object).Assembly.FullName)
        End Sub

        Public Sub AddExternalReferenceForSystemAssembly(ByVal assemblyName As String)
            If String.IsNullOrWhiteSpace(assemblyName) Then Throw New ArgumentException("An assembly name is needed.", "assemblyName")
            AddReference(assemblyName.Trim())
        End Sub

        Public Sub AddExternalReference(ByVal assemblyPath As String)
            If Not IO.File.Exists(assemblyPath) Then Throw New IO.FileNotFoundException("Assembly not found.", assemblyPath)
            AddReference(IO.Path.GetFullPath(assemblyPath))
        End Sub

        Public Sub PruneCache()
        End Sub

        Private Sub AddReference(ByVal reference As String)
            If Not m_References.Contains(reference) Then m_References.Add(reference)
        End Sub
    End Class

End Namespace
