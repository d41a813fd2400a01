Imports LanraTor.LanraTor

Public Class DomainTests
    ' The register and the server's default files lie beside the library; the code joins paths
    ' with "\", which Mono without MONO_IOMAP turns into names in the parent folder.
    Private Shared Sub RemoveServerFiles()
        Dim serverDir As String = Path.GetDirectoryName(GetType(Server_ApplicationDomainFunctions).Assembly.Location)
        For Each name As String In {"AppDomains.xml", "conf", "SharedDomain"}
            For Each entry As String In {Path.Combine(serverDir, name), serverDir & "\" & name}
                If Directory.Exists(entry) Then
                    Directory.Delete(entry, True)
                ElseIf File.Exists(entry) Then
                    File.Delete(entry)
                End If
            Next
        Next
    End Sub

    <Fact>
    Public Sub ApplicationDomainListIsSavedAndRead()
        Dim dataDir As String = Path.Combine(Path.GetTempPath(), "crdomains_" & Guid.NewGuid.ToString("N")) & "/"
        RemoveServerFiles()
        Try
            Dim fns As New Server_ApplicationDomainFunctions
            Assert.True(fns.CreateNew("Sales", "tester", dataDir))
            Assert.False(fns.CreateNew("Sales", "tester", dataDir))
            Assert.True(Directory.Exists(dataDir & "Sales"))

            Dim reader As New Server_ApplicationDomainFunctions
            reader.ReadAppDomainFile()
            Assert.Equal({"SharedDomain", "Sales"}, reader.AppDomains.Select(Function(d) d.m_ApplicationDomainName).ToArray())
            Assert.Equal("tester", reader.GetAppDomain("Sales").m_UserWhoCreated)

            Assert.True(CBool(fns.DeleteApplicationDomain("Sales")))
            reader.ReadAppDomainFile()
            Assert.Equal({"SharedDomain"}, reader.AppDomains.Select(Function(d) d.m_ApplicationDomainName).ToArray())
        Finally
            RemoveServerFiles()
            If Directory.Exists(dataDir) Then Directory.Delete(dataDir, True)
        End Try
    End Sub
End Class
