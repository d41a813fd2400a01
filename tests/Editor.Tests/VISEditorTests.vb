Imports VISEditor
Imports VISEditor.PrideTec
Imports VISEditor.ValteTia

Public Class VISEditorTests

    <Fact>
    Public Sub PeriodAfterTypeListsItsMembersFromMetadata()
        WithMetadata(
            Sub(corlib)
                Using f As New Form, ed As New VISEditorControl
                    f.Controls.Add(ed)
                    f.Show()
                    ed.SetCorlib(corlib)
                    Dim ta As VIS.CodingWindow.TextArea = ed.ActiveTextAreaControl.TextArea

                    Type(ta, "x = Widget.")

                    ' The constructor entry is left out of the list.
                    Assert.Equal(New String() {"Paint", "Price"}, Shown(ed.SyntaxPopupList.ListBox))
                    Assert.Equal("x = Widget.", ed.Text)
                    ed.SyntaxPopupList.HideList()
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ReadOnlyEditorIgnoresTyping()
        Using f As New Form, ed As New VISEditorControl
            f.Controls.Add(ed)
            f.Show()
            ed.Text = "Dim a"
            ed.Editable = False
            Dim ta As VIS.CodingWindow.TextArea = ed.ActiveTextAreaControl.TextArea
            Type(ta, "b")
            Press(ta, Keys.Back, ControlChars.Back)
            Assert.Equal("Dim a", ed.Text)
        End Using
    End Sub

End Class
