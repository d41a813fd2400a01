Imports CalnoRix.CRSmartyPants
Imports VIS.Gui.Wizard
Imports VISSysComp.VISSys

' The start-up licence check as MainForm.ReConnect runs it: New VISCtrl, ValidateSystem(False),
' then End when KillApp is set.
Public Class LicenceCheckTests

    <Fact>
    Public Sub ValidateSystem_WithoutLicenceFile_ShowsWizard_AndKillsTheApp()
        If File.Exists(LicenceFile()) Then File.Delete(LicenceFile())
        Dim pages As New List(Of String)
        Dim shownPage As String = Nothing
        Using tm = WhenShown(Of LicenseWizard)(Sub(f)
                                                   Dim wiz = Find(Of Wizard)(f, "Wiz")
                                                   For Each p As WizardPage In wiz.Pages
                                                       pages.Add(p.Name)
                                                       If p.Visible Then shownPage = p.Name
                                                   Next
                                                   Find(Of Button)(wiz, "btnCancel").PerformClick()
                                               End Sub)
            Dim ctl As New VISCtrl
            ctl.ValidateSystem(False)
            Assert.True(ctl.KillApp)
        End Using
        Assert.Equal({"Welcome", "UserInfo", "InternetConnected", "WebService", "ViaEmail", "FinishedSuccess"}, pages)
        Assert.Equal("Welcome", shownPage)
        Assert.False(File.Exists(LicenceFile()))
    End Sub

    <Theory>
    <InlineData("1234-5678-9012")>
    <InlineData("1111-2222-3333-4444-5555")>
    Public Sub KeyValidation_RefusesSerialOfWrongPattern(ByVal serial As String)
        Assert.Equal("INVALID", New CRxj91001001().XALATER("", serial))
    End Sub
End Class
