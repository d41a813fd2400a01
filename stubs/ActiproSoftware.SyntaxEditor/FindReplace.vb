' Stand-in (not the vendor's code): find and replace for the syntax editor stand-in, written from
' the calls the project makes. A find / replace form drives it with FindReplaceOptions and passes
' on its StatusChanged events.
Imports System.Text.RegularExpressions

Namespace ActiproSoftware.SyntaxEditor

    Public Enum FindReplaceStatusChangeType
        Ready
        Find
        Replace
        PastEndOfContent
    End Enum

    Public Class FindReplaceOptions
        Public Property FindText As String = ""
        Public Property ReplaceText As String = ""
        Public Property MatchCase As Boolean
        Public Property MatchWholeWord As Boolean
        Public Property SearchUp As Boolean
    End Class

    Public Class FindReplaceStatusChangeEventArgs
        Inherits EventArgs
        Private ReadOnly m_Type As FindReplaceStatusChangeType
        Private ReadOnly m_Options As FindReplaceOptions
        Public Sub New(ByVal changeType As FindReplaceStatusChangeType, ByVal options As FindReplaceOptions)
            m_Type = changeType
            m_Options = options
        End Sub
        Public ReadOnly Property ChangeType() As FindReplaceStatusChangeType
            Get
                Return m_Type
            End Get
        End Property
        Public ReadOnly Property Options() As FindReplaceOptions
            Get
                Return m_Options
            End Get
        End Property
    End Class

    Public Delegate Sub FindReplaceStatusChangeEventHandler(ByVal sender As Object, ByVal e As FindReplaceStatusChangeEventArgs)

    ''' <summary>Finds text from the caret on, selects it, and replaces it.</summary>
    Public Class FindReplace
        Private ReadOnly m_Editor As SyntaxEditor

        Public Event StatusChanged As FindReplaceStatusChangeEventHandler

        Friend Sub New(ByVal editor As SyntaxEditor)
            m_Editor = editor
        End Sub

        ''' <summary>Selects the next match (wrapping once past the end); False when there is none.</summary>
        Public Function FindNext(ByVal options As FindReplaceOptions) As Boolean
            RaiseEvent StatusChanged(Me, New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.Find, options))
            Dim matches As MatchCollection = Find(options)
            If matches Is Nothing OrElse matches.Count = 0 Then
                RaiseEvent StatusChanged(Me, New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.Ready, options))
                Return False
            End If
            Dim found As Match = Nothing
            If options.SearchUp Then
                For i As Integer = matches.Count - 1 To 0 Step -1
                    If matches(i).Index < m_Editor.SelectionStart Then found = matches(i) : Exit For
                Next
            Else
                Dim from As Integer = m_Editor.SelectionStart + m_Editor.SelectionLength
                For Each m As Match In matches
                    If m.Index >= from Then found = m : Exit For
                Next
            End If
            If found Is Nothing Then
                RaiseEvent StatusChanged(Me, New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.PastEndOfContent, options))
                found = If(options.SearchUp, matches(matches.Count - 1), matches(0))
            End If
            m_Editor.Select(found.Index, found.Length)
            m_Editor.ScrollToCaret()
            RaiseEvent StatusChanged(Me, New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.Ready, options))
            Return True
        End Function

        ''' <summary>Replaces the selection when it is a match, then finds the next one.</summary>
        Public Function Replace(ByVal options As FindReplaceOptions) As Boolean
            RaiseEvent StatusChanged(Me, New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.Replace, options))
            Dim rx As Regex = Pattern(options)
            If rx IsNot Nothing AndAlso m_Editor.SelectionLength > 0 Then
                Dim m As Match = rx.Match(m_Editor.SelectedText)
                If m.Success AndAlso m.Length = m_Editor.SelectionLength Then m_Editor.SelectedView.ReplaceSelection(If(options.ReplaceText, ""))
            End If
            Return FindNext(options)
        End Function

        ''' <summary>Replaces every match in the document; returns how many.</summary>
        Public Function ReplaceAll(ByVal options As FindReplaceOptions) As Integer
            RaiseEvent StatusChanged(Me, New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.Replace, options))
            Dim matches As MatchCollection = Find(options)
            Dim count As Integer = If(matches Is Nothing, 0, matches.Count)
            If count > 0 Then
                Dim replacement As String = If(options.ReplaceText, "")
                Dim text As String = Pattern(options).Replace(m_Editor.Document.Text, Function(m) replacement)
                m_Editor.Document.ReplaceText(0, m_Editor.Document.Text.Length, text)
            End If
            RaiseEvent StatusChanged(Me, New FindReplaceStatusChangeEventArgs(FindReplaceStatusChangeType.Ready, options))
            Return count
        End Function

        Private Function Find(ByVal options As FindReplaceOptions) As MatchCollection
            Dim rx As Regex = Pattern(options)
            If rx Is Nothing Then Return Nothing
            Return rx.Matches(m_Editor.Document.Text)
        End Function

        Private Shared Function Pattern(ByVal options As FindReplaceOptions) As Regex
            If options Is Nothing OrElse String.IsNullOrEmpty(options.FindText) Then Return Nothing
            Dim p As String = Regex.Escape(options.FindText)
            If options.MatchWholeWord Then p = "\b" & p & "\b"
            Return New Regex(p, If(options.MatchCase, RegexOptions.None, RegexOptions.IgnoreCase))
        End Function
    End Class

End Namespace
