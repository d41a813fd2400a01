Imports ActiproSoftware.SyntaxEditor

Namespace Global.CRJoin
    ''' <summary>
    ''' The find and replace window of a SQL or code editor. It works through the editor's
    ''' SelectedView.FindReplace with the options it is given (kept between uses) and passes on its
    ''' StatusChanged events. Closing it only hides it, so the owner can show it again.
    ''' </summary>
    Public Class FindReplaceForm

        Public Event StatusChanged(ByVal sender As Object, ByVal e As FindReplaceStatusChangeEventArgs)

        Private m_Editor As SyntaxEditor
        Private m_Options As FindReplaceOptions

        Public Sub New(ByVal editor As SyntaxEditor, ByVal options As FindReplaceOptions)
            MyBase.New()
            InitializeComponent()
            m_Editor = editor
            m_Options = options
            If m_Options Is Nothing Then m_Options = New FindReplaceOptions
            txtFind.Text = m_Options.FindText
            txtReplace.Text = m_Options.ReplaceText
            chkMatchCase.Checked = m_Options.MatchCase
            chkWholeWord.Checked = m_Options.MatchWholeWord
            chkSearchUp.Checked = m_Options.SearchUp
            AddHandler m_Editor.SelectedView.FindReplace.StatusChanged, AddressOf Editor_StatusChanged
        End Sub

        Private Sub Editor_StatusChanged(ByVal sender As Object, ByVal e As FindReplaceStatusChangeEventArgs)
            RaiseEvent StatusChanged(Me, e)
        End Sub

        Private Sub ReadOptions()
            m_Options.FindText = txtFind.Text
            m_Options.ReplaceText = txtReplace.Text
            m_Options.MatchCase = chkMatchCase.Checked
            m_Options.MatchWholeWord = chkWholeWord.Checked
            m_Options.SearchUp = chkSearchUp.Checked
        End Sub

        Private Sub btnFindNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFindNext.Click
            ReadOptions()
            If m_Options.FindText = "" Then Exit Sub
            If Not m_Editor.SelectedView.FindReplace.FindNext(m_Options) Then
                MsgBox("The text was not found.", MsgBoxStyle.Information, "Find")
            End If
        End Sub

        Private Sub btnReplace_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReplace.Click
            ReadOptions()
            If m_Options.FindText = "" Then Exit Sub
            m_Editor.SelectedView.FindReplace.Replace(m_Options)
        End Sub

        Private Sub btnReplaceAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReplaceAll.Click
            ReadOptions()
            If m_Options.FindText = "" Then Exit Sub
            Dim count As Integer = m_Editor.SelectedView.FindReplace.ReplaceAll(m_Options)
            MsgBox(count & " occurrence(s) replaced.", MsgBoxStyle.Information, "Replace All")
        End Sub

        Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
            Me.Hide()
        End Sub

        Private Sub FindReplaceForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Me.Hide()
            Else
                RemoveHandler m_Editor.SelectedView.FindReplace.StatusChanged, AddressOf Editor_StatusChanged
            End If
        End Sub

    End Class
End Namespace
