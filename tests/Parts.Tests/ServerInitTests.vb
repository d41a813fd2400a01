Imports CRServerInit.CR

Public Class ServerInitTests
    <Fact>
    Public Sub SettingsFileIsWrittenAndReadBack()
        Dim f As New CRServerInitFile()
        f.ConfigSettings.DefaultPort = "7599"
        f.ConfigSettings.AutoStart = True
        Assert.True(f.WriteConfigFile())
        Dim again As New CRServerInitFile()
        Assert.Equal("7599", again.ConfigSettings.DefaultPort)
        Assert.True(again.ConfigSettings.AutoStart)
    End Sub
End Class
