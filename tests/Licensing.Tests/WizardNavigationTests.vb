Imports VIS.Gui.Wizard

' The wizard control's page moves as the licence and 030 wizards use them: Next and Back in page
' order, and handlers that reroute or hold a move through e.Page.
Public Class WizardNavigationTests

    <Fact>
    Public Sub NextBack_FollowPageOrder_AndHandlersRerouteThroughPage()
        Dim p1 As New WizardPage With {.Name = "p1", .Dock = DockStyle.Fill}
        Dim p2 As New WizardPage With {.Name = "p2", .Dock = DockStyle.Fill}
        Dim p3 As New WizardPage With {.Name = "p3", .Dock = DockStyle.Fill, .IsFinishPage = True}
        Dim shown As New List(Of String)
        AddHandler p2.ShowFromNext, Sub(s, e) shown.Add("p2")
        AddHandler p3.ShowFromNext, Sub(s, e) shown.Add("p3")
        Dim target As WizardPage = Nothing
        AddHandler p1.CloseFromNext, Sub(s, e) If target IsNot Nothing Then e.Page = target
        Dim wiz As New Wizard With {.Dock = DockStyle.Fill}
        wiz.Controls.AddRange(New Control() {p1, p2, p3})
        wiz.Pages.AddRange(New WizardPage() {p1, p2, p3})
        Using f As New Form
            f.Controls.Add(wiz)
            f.Show()
            Dim btnNext = Find(Of Button)(wiz, "btnNext")
            Dim btnBack = Find(Of Button)(wiz, "btnBack")
            Assert.True(p1.Visible)
            Assert.False(btnBack.Enabled)

            btnNext.PerformClick()
            Assert.True(p2.Visible And Not p1.Visible)
            btnBack.PerformClick()
            Assert.True(p1.Visible And Not p2.Visible)

            target = p1
            btnNext.PerformClick()
            Assert.True(p1.Visible)

            target = p3
            btnNext.PerformClick()
            Assert.True(p3.Visible And Not p2.Visible)
            Assert.Equal("&Finish", btnNext.Text)
            Assert.Equal({"p2", "p3"}, shown)

            btnNext.PerformClick()
            Assert.Equal(DialogResult.OK, f.DialogResult)
        End Using
    End Sub
End Class
