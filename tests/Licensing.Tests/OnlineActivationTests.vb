Imports CalnoRix.CRSmartyPants
Imports VISSysComp.VISSys
Imports VISSysComp.WebReference

' Online activation as LicenseWizard.btnActivateNow_Click runs it once a serial is accepted: the
' web check, the computer signature, then TestConnectivity and RegisterOnline(geteline) on the
' licence web service, here the stand-in that always refuses.
Public Class OnlineActivationTests

    <Fact>
    Public Sub ActivateOnline_AgainstStandIn_IsRefused_AndWritesNoActivatedLicence()
        EnsureStandInServer()
        If File.Exists(LicenceFile()) Then File.Delete(LicenceFile())
        Dim picked As String = Nothing
        Dim ui As New RSIUserInfo With {.FirstName = "Ada", .LastName = "Tester", .Email = "ada@example.org",
                                        .SerialNumber = "1111-2222-3333-4444-5555"}
        Using wiz As New LicenseWizard
            Assert.True(wiz.IsWebConnection())
            ui.MACInfo = wiz.ListMACAddresses(picked)
        End Using
        Assert.DoesNotContain("ERROR", ui.MACInfo)
        Assert.NotEqual("", picked)
        ui.PickedMAC = picked

        Dim ws As New VISLicenseWS
        Assert.StartsWith("http://127.0.0.1:", ws.Url)
        Assert.Equal("OK", ws.TestConnectivity().Trim)
        Dim reply As String = ws.RegisterOnline(ui.geteline)

        Assert.Contains("ERROR", reply)
        Assert.False(File.Exists(LicenceFile()))
    End Sub
End Class
