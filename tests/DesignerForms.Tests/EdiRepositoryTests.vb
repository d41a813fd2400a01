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

    ' The EDI delimiter set to Other with its code box cleared, then Execute Conversion: a warning, as
    ' for the output delimiter, and no conversion.
    <Fact>
    Public Sub ConversionWithBlankOtherDelimiterWarns()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "crtest_edi_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim schema As String = Path.Combine(dir, "orders.xml")
        Call New EvmeLio.PelroDor.EvmeLio.Message With {.name = "Order"}.Serialize(schema)
        File.WriteAllText(Path.Combine(dir, "orders.edi"), "BEG*00*SA*PO1~")
        Dim messages As New List(Of String)
        Using boxes As Timer = AnswerMessages(messages), form As New EDIParser(Nothing, EDIParser.RunAsTypes.AsLocal, Nothing, 30)
            form.SchemaPath = schema
            form.Show()
            form.LocalEDIFilePath = Path.Combine(dir, "orders.edi")
            form.LocalTextFilePath = Path.Combine(dir, "orders.txt")
            Find(Of ComboBox)(form, "cboDelimiters").Text = "Other"
            Find(Of TextBox)(form, "txtDelimiterOther").Text = ""
            Find(Of TabControl)(form, "tc").SelectedTab = Find(Of TabPage)(form, "tpConvert")
            Find(Of Button)(form, "btnExecuteConversion").PerformClick()
        End Using
        Directory.Delete(dir, True)
        Assert.Equal({"EDI Delimiter is Other but no valid Ascii value has been specified, please specify the ascii value of the character to use for the EDI delimiter"}, messages)
    End Sub

    ' A schema that maps one column from the same element of two segments, opened (Schema Document ›
    ' Open) and its mappings viewed as Column to Elements: each column once, with its elements.
    <Fact>
    Public Sub ColumnToElementsListsAColumnMappedFromTwoSegments()
        Dim schema As String = Path.Combine(Path.GetTempPath(), "crtest_edi_" & Guid.NewGuid.ToString("N") & ".xml")
        Dim msg As New EvmeLio.PelroDor.EvmeLio.Message With {.name = "Order"}
        Dim head As New EvmeLio.PelroDor.EvmeLio.Segment("Header", "BEG")
        head.Elements.Add(New EvmeLio.PelroDor.EvmeLio.Element("PO", "BEG03", 3, "PONumber", 0, "String", 10, False, False, ""))
        msg.Segments.Add(head)
        For Each party As String In New String() {"Ship", "Bill"}
            Dim n1 As New EvmeLio.PelroDor.EvmeLio.Segment(party & "To", "N1")
            n1.Elements.Add(New EvmeLio.PelroDor.EvmeLio.Element(party & "Name", "N102", 2, "Name", 0, "String", 60, False, False, ""))
            msg.Segments.Add(n1)
        Next
        msg.Serialize(schema)
        Using form As New EDIParser(Nothing, EDIParser.RunAsTypes.AsLocal, Nothing, 30)
            form.Show()
            ' The open dialog: the home folder chosen in its places, the path typed into its file name
            ' box, then Open. Mono's dialog starts in the folder it last used, or the desktop, tells
            ' with a box when that folder is gone, and there opens nothing.
            Using boxes As Timer = AnswerMessages(New List(Of String)), pick As Timer = WhenShown(Of Form)(Sub(d)
                                                         Dim home As Control = d.Controls.Cast(Of Control)().SelectMany(Function(p) p.Controls.Cast(Of Control)()).First(Function(c) c.Text = "Personal")
                                                         GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(home, {EventArgs.Empty})
                                                         d.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = schema
                                                         d.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                                                     End Sub, Function(d) d.Text = "Select EDI Schema File" AndAlso Not Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm"))
                form.Menu.MenuItems(0).MenuItems(1).PerformClick()
            End Using
            Find(Of ComboBox)(form, "cboViewMappingsAs").SelectedIndex = 1
            Assert.Equal({"Name", "   N102 - ShipName", "   N102 - BillName", "PONumber", "   BEG03 - PO"}, Find(Of ListBox)(form, "eListMappings").Items.Cast(Of String)().ToArray())
        End Using
        File.Delete(schema)
    End Sub
End Class
