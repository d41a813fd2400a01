Imports System.Runtime.Serialization.Formatters.Binary
Imports BradaVex.CR

Public Class ConfigTests
    <Fact>
    Public Sub NewFieldsSurviveFileAndFormatter()
        Dim cfg As New CRConfigFile
        Dim path As String = Nothing
        Try
            cfg.ConfigSettings.ObjectDblClickOpensColumnLayout = True
            cfg.ConfigSettings.LastPromoServer = "127.0.0.1"
            cfg.ConfigSettings.LastPromoUser = "promo"
            cfg.ConfigSettings.LastPromoPort = "7571"
            cfg.ConfigSettings.FavoriteAppDomain = "Sales"
            Assert.True(cfg.WriteConfigFile())

            Dim back As New CRConfigFile
            Dim c As CRConfig = back.ConfigSettings
            back.Cleanup()
            Assert.True(c.ObjectDblClickOpensColumnLayout)
            Assert.Equal("127.0.0.1", c.LastPromoServer)
            Assert.Equal("promo", c.LastPromoUser)
            Assert.Equal("7571", c.LastPromoPort)
            Assert.Equal("Sales", c.FavoriteAppDomain)

            Dim ms As New MemoryStream
            Dim bf As New BinaryFormatter
            bf.Serialize(ms, c)
            ms.Position = 0
            Dim c2 As CRConfig = CType(bf.Deserialize(ms), CRConfig)
            Assert.Equal("Sales", c2.FavoriteAppDomain)
            Assert.Equal("7571", c2.LastPromoPort)
            Assert.True(c2.ObjectDblClickOpensColumnLayout)
        Finally
            cfg.Cleanup()
            For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*CRConfig.xml")
                File.Delete(f)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub MalformedFileIsReportedAsUnread()
        Dim cfg As New CRConfigFile
        Try
            Assert.True(cfg.WriteConfigFile())
            For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*CRConfig.xml")
                File.WriteAllText(f, "<CRConfig><ServerTimeout>")
            Next
            Assert.False(cfg.ReadConfigfile())
            Assert.NotNull(cfg.ConfigSettings)
        Finally
            cfg.Cleanup()
            For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*CRConfig.xml")
                File.Delete(f)
            Next
        End Try
    End Sub
End Class
