Public Class WelroVelTests

    <Fact>
    Public Sub PeriodAfterTypeListsItsMembersFromTheEditorsMetadata()
        WithMetadata(
            Sub(corlib)
                Using f As New Form, ed As New CyleVik.ValteTia.WelroVel
                    f.Controls.Add(ed)
                    f.Show()
                    ed.SetCorlib(corlib)
                    ed.Text = "x = Widget."
                    ed.SelectionStart = ed.Text.Length
                    Press(ed, Keys.OemPeriod)

                    Assert.Equal(New String() {"Paint", "Price"}, Shown(ed.SyntaxPopupList.ListBox))
                    ed.SyntaxPopupList.HideList()
                End Using
            End Sub)
    End Sub

End Class
