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
    Public Sub ConditionalElementIsMappedOnlyWhenItsTokenMatches()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "edi" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim msg As New Message With {.name = "Order"}
        Dim party As New Segment("Party", "N1")
        Dim shipTo As New Element("Name", "N102", 2, "ShipTo", 0, "String", 10, True, False, "")
        shipTo.OutputIfFlag = True
        shipTo.IfPosition = 1
        shipTo.IfEquals = "ST"
        party.Elements.Add(shipTo)
        msg.Segments.Add(party)
        msg.Serialize(IO.Path.Combine(dir, "schema.xml"))
        File.WriteAllText(IO.Path.Combine(dir, "in.edi"), "N1*ST*Acme~N1*BT*Bills~")

        Dim t As New MessageTransformer(IO.Path.Combine(dir, "schema.xml"), IO.Path.Combine(dir, "in.edi"), IO.Path.Combine(dir, "out.txt"))
        t.EDIDelimiter = EDITextParser.DelimiterTypes.Star
        t.EDIEOLMarker = EDITextParser.EOLMarkers.Other
        t.EDIEOLMarkerOther = AscW("~"c)
        Assert.True(t.RunConversion(), t.LastError)
        Dim lines As String() = File.ReadAllLines(IO.Path.Combine(dir, "out.txt"))
        Directory.Delete(dir, True)
        Assert.Equal(2, lines.Length)
        Assert.Contains("Acme", lines(1))
        Assert.DoesNotContain("Bills", lines(1))
    End Sub

    <Fact>
    Public Sub SegmentsMoveWithinTheirListButNotPastItsEnds()
        Dim segs As New Segments
        Dim a As New Segment("A", "AA"), b As New Segment("B", "BB")
        segs.Add(a)
        segs.Add(b)
        Assert.False(segs.MoveUp(a))
        Assert.False(segs.MoveDown(b))
        Assert.True(segs.MoveUp(b))
        Assert.Same(b, segs(0))
        Assert.True(segs.MoveDown(b))
        Assert.Same(a, segs(0))
    End Sub

    <Fact>
    Public Sub MissingEdiFileIsReported()
        Dim t As New MessageTransformer(IO.Path.GetTempFileName(), "/nonexistent/in.edi", IO.Path.GetTempFileName())
        Assert.False(t.RunConversion())
        Assert.True(t.IsError)
        Assert.Equal("Specified EDI file does not exist", t.LastError)
    End Sub

    <Fact>
    Public Sub ElementErrorEndsTheRunWithFalseAndAnError()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "edi" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim msg As New Message With {.name = "Order"}
        Dim line As New Segment("Line", "PO1")
        line.Elements.Add(New Element("Qty", "PO102", 2, "Qty", 1, "String", 5, False, False, ""))
        line.Elements.Add(New Element("QtyCopy", "PO102", 2, "QtyCopy", 2, "String", 5, True, False, ""))
        msg.Segments.Add(line)
        msg.Serialize(IO.Path.Combine(dir, "schema.xml"))
        File.WriteAllText(IO.Path.Combine(dir, "in.edi"), "PO1*1*4*EA*W1~")
        Dim t As New MessageTransformer(IO.Path.Combine(dir, "schema.xml"), IO.Path.Combine(dir, "in.edi"), IO.Path.Combine(dir, "out.txt"))
        t.EDIDelimiter = EDITextParser.DelimiterTypes.Star
        t.EDIEOLMarker = EDITextParser.EOLMarkers.Other
        t.EDIEOLMarkerOther = AscW("~"c)
        Dim ok As Boolean = t.RunConversion()
        Directory.Delete(dir, True)
        Assert.False(ok)
        Assert.True(t.IsError)
        Assert.Contains("RunConversion->_RunConversion", t.LastError)
    End Sub
End Class
