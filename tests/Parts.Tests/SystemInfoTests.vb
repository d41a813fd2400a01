Imports ValviNor.ValviNorTools

Public Class SystemInfoTests
    <Fact>
    Public Sub SystemInfoObjectHoldsThisMachinesProcesses()
        Dim info As CRSystemInfoObject = New ValviNorFunctions().BuildSystemInfoObject()
        Dim own As CRProcessInfo = info.ProcessInformation.ItemData(Process.GetCurrentProcess().Id.ToString())
        Assert.NotNull(own)
        Assert.True(own.processBytes > 0)
        Assert.Contains("Computer Name: " & Environment.MachineName, info.SystemInformation)
        Assert.Equal("Server Processes", info.ActiveProcessDataTable.Rows(0)("Processes"))
    End Sub

    <Fact>
    Public Sub ProcessListHandedOutKeepsItsDataAfterCleanup()
        Dim f As New ValviNorFunctions()
        Dim procs As CRProcessInfoCollection = f.ProcessCollection
        f.Cleanup()
        Assert.NotNull(procs.ItemData(Process.GetCurrentProcess().Id.ToString()))
    End Sub
End Class
