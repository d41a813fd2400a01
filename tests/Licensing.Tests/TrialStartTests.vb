Imports VIS.Gui.Wizard
Imports VISSysComp.VISSys

' The start-up licence check once the trial is activated as the product does it: the wizard's
' prefilled trial key, Next and Finish; ValidateSystem then loads the scheme file beside it.
Public Class TrialStartTests

    <Fact>
    Public Sub ValidateSystem_AfterTrialActivation_ReturnsDaysLeft()
        If File.Exists(LicenceFile()) Then File.Delete(LicenceFile())
        Using tm = WhenShown(Of LicenseWizard)(Sub(f)
                                                   Dim btnNext = Find(Of Button)(Find(Of Wizard)(f, "Wiz"), "btnNext")
                                                   btnNext.PerformClick()
                                                   btnNext.PerformClick()
                                               End Sub)
            Dim ctl As New VISCtrl
            ctl.ValidateSystem(False)
            Assert.False(ctl.KillApp)
            Assert.InRange(ctl.DaysLeft, 29, 30)
            Assert.NotNull(ctl.Schemes)
        End Using
        File.Delete(LicenceFile())
    End Sub
End Class
