Imports VIS.CodingWindow

Public Class CodingWindowTests

    <Fact>
    Public Sub TypedTextMovesCaretAndSelects()
        Using f As New Form, ed As New TextEditorControl
            ed.Dock = DockStyle.Fill
            f.Controls.Add(ed)
            f.Show()
            Dim ta As TextArea = ed.ActiveTextAreaControl.TextArea

            Type(ta, "abc")
            Press(ta, Keys.Enter, ControlChars.Cr)
            Type(ta, "de")
            Assert.Equal("abc" & vbCrLf & "de", ed.Text)
            Assert.Equal(New Point(2, 1), ta.Caret.Position)

            Press(ta, Keys.Left)
            Press(ta, Keys.Shift Or Keys.Up)
            Assert.Equal("bc" & vbCrLf & "d", ta.SelectionManager.SelectedText)

            ' Typing replaces the selection.
            Type(ta, "X")
            Assert.Equal("aXe", ed.Text)
            Assert.Equal(New Point(2, 0), ta.Caret.Position)

            ' Backspace at the start of a line takes the whole CR LF.
            Press(ta, Keys.Enter, ControlChars.Cr)
            Press(ta, Keys.Back, ControlChars.Back)
            Assert.Equal("aXe", ed.Text)
            Assert.Equal(New Point(2, 0), ta.Caret.Position)
        End Using
    End Sub

End Class
