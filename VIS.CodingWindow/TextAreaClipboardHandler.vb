Imports VIS.CodingWindow.Document

''' <summary>
''' The clipboard commands of a text area. The (sender, e) arguments let the methods serve
''' as menu handlers; they are not read.
''' </summary>
Public Class TextAreaClipboardHandler

    Private m_TextArea As TextArea

    Public Sub New(ByVal textArea As TextArea)
        m_TextArea = textArea
    End Sub

    Public Sub Copy(ByVal sender As Object, ByVal e As EventArgs)
        If Not m_TextArea.SelectionManager.HasSomethingSelected Then Exit Sub
        Clipboard.SetText(m_TextArea.SelectionManager.SelectedText)
    End Sub

    Public Sub Cut(ByVal sender As Object, ByVal e As EventArgs)
        If Not m_TextArea.SelectionManager.HasSomethingSelected Then Exit Sub
        Copy(sender, e)
        Delete(sender, e)
    End Sub

    Public Sub Paste(ByVal sender As Object, ByVal e As EventArgs)
        If Not Clipboard.ContainsText Then Exit Sub
        m_TextArea.InsertString(Clipboard.GetText)
    End Sub

    ''' <summary>
    ''' Deletes the selection, or the character after the caret when nothing is selected.
    ''' </summary>
    Public Sub Delete(ByVal sender As Object, ByVal e As EventArgs)
        m_TextArea.BeginUpdate()
        Try
            Dim action As New Actions.Delete
            action.Execute(m_TextArea)
        Finally
            m_TextArea.EndUpdate()
        End Try
    End Sub

    Public Sub SelectAll(ByVal sender As Object, ByVal e As EventArgs)
        Dim doc As IDocument = m_TextArea.Document
        m_TextArea.Caret.Offset = doc.TextLength
        m_TextArea.SelectToCaret(0)
    End Sub

End Class
