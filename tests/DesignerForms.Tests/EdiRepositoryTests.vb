Imports XDoc.AldaZo

' The EDI schema builder as the main program opens it (Tools › EDI Schema Builder), on a server.
Public Class EdiRepositoryTests

    <Fact>
    Public Sub ReplicatedSchemaLandsInServerEdiFolder()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "crtest_edi_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim schema As String = Path.Combine(dir, "crtest_orders.xml")
        Dim msg As New EvmeLio.PelroDor.EvmeLio.Message With {.name = "Order"}
        Dim head As New EvmeLio.PelroDor.EvmeLio.Segment("Header", "BEG")
        head.Elements.Add(New EvmeLio.PelroDor.EvmeLio.Element("PO", "BEG03", 3, "PONumber", 0, "String", 10, False, False, ""))
        msg.Segments.Add(head)
        msg.Serialize(schema)
        Dim onServer As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EDI", "crtest_orders.xml")
        Dim messages As New List(Of String)
        Using server As New LocalServer, boxes As Timer = AnswerMessages(messages), form As New EDIParser(Nothing, EDIParser.RunAsTypes.AsLocal, server.Connection, 30)
            form.SchemaPath = schema
            form.Show()
            Find(Of Button)(form, "btnReplicateToRepository").PerformClick()
        End Using
        Directory.Delete(dir, True)
        Assert.True(File.Exists(onServer), String.Join(" | ", messages))
        File.Delete(onServer)
        Assert.Equal("Schema has been saved to the server repository", messages.Last())
    End Sub
End Class
