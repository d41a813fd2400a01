Imports EvmeLio.PelroDor.EvmeLio

Public Class EdiTests
    <Fact>
    Public Sub EdiMessageIsTransformedToATextFile()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "edi" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim msg As New Message With {.name = "Order"}
        Dim head As New Segment("Header", "BEG")
        head.Elements.Add(New Element("PO", "BEG03", 3, "PONumber", 0, "String", 10, False, False, ""))
        Dim line As New Segment("Line", "PO1")
        line.Elements.Add(New Element("Qty", "PO102", 2, "Qty", 0, "String", 5, False, False, ""))
        line.Elements.Add(New Element("Item", "PO107", 4, "Item", 0, "String", 10, True, False, ""))
        msg.Segments.Add(head)
        msg.Segments.Add(line)
        msg.Serialize(IO.Path.Combine(dir, "schema.xml"))
        File.WriteAllText(IO.Path.Combine(dir, "in.edi"), "BEG*00*SA*PO77~PO1*1*4*EA*W1~PO1*2*9*EA*W2~")

        Dim t As New MessageTransformer(IO.Path.Combine(dir, "schema.xml"), IO.Path.Combine(dir, "in.edi"), IO.Path.Combine(dir, "out.txt"))
        t.EDIDelimiter = EDITextParser.DelimiterTypes.Star
        t.EDIEOLMarker = EDITextParser.EOLMarkers.Other
        t.EDIEOLMarkerOther = AscW("~"c)
        t.TextDelimiter = CRText.CRTextFiles.CRTextClass.DelimiterTypes.Comma
        Assert.True(t.RunConversion(), t.LastError)
        Dim lines As String() = File.ReadAllLines(IO.Path.Combine(dir, "out.txt"))
        Directory.Delete(dir, True)
        Assert.Equal(2, lines.Length)
        Assert.Contains("PO77", lines(0))
        Assert.Contains("W1", lines(0))
        Assert.Contains("9", lines(1))
        Assert.Contains("W2", lines(1))
    End Sub

    <Fact>
    Public Sub MissingEdiFileIsReported()
        Dim t As New MessageTransformer(IO.Path.GetTempFileName(), "/nonexistent/in.edi", IO.Path.GetTempFileName())
        Assert.False(t.RunConversion())
        Assert.True(t.IsError)
        Assert.Equal("Specified EDI file does not exist", t.LastError)
    End Sub
End Class
