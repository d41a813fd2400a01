Imports SoltaRix
Imports XDoc.AldaZo

''' <summary>Designer jobs of MainForm's File, View and Build menus, against the server on 127.0.0.1.</summary>
<Collection("Program")>
Public Class DesignerMenuTests
    Private ReadOnly S As ProgramServer

    Public Sub New(ByVal fixture As ProgramServer)
        S = fixture
    End Sub

    <Fact>
    Public Sub FileExport_ThenImport_OpensUntitledWithTheSameIcons()
        Dim local As String = Path.Combine(S.RootDir, "Exported.xml")
        File.Delete(local)
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox()
            Dim doc As XFormDoc = NewDesign(main)
            Drop(doc, "Text")
            Drop(doc, "XFORM")
            WhenShownCommonDialog(local)
            ClickTool(main, "FileExport")
            Assert.True(File.Exists(local), "nothing exported")

            WhenShownCommonDialog(local)
            ClickTool(main, "FileImport")
            Dim opened As XFormDoc = main.MdiChildren.OfType(Of XFormDoc).Single(Function(d) d IsNot doc)
            Assert.Equal("Untitled", opened.xDoc.DesignName)
            Dim kinds As Func(Of XFormDoc, String()) = Function(d) d.xDoc.CRObjectArray.Cast(Of CRObjectIcon).Select(Function(i) i.GetType.Name & " " & i.Alias).ToArray
            Assert.Equal(kinds(doc), kinds(opened))
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
    End Sub

    ''' <summary>
    ''' View › View Sample Data on the selected text source (a headed file, fields split by ";"):
    ''' the viewer's grid shows the file's rows.
    ''' </summary>
    <Fact>
    Public Sub ViewSampleData_ShowsTheSourceRows()
        File.WriteAllText(Path.Combine(S.RootDir, "sample.csv"), "Name;Qty" & vbCrLf & "Ann;7" & vbCrLf & "Bob;9" & vbCrLf)
        Dim rows As String = "", count As String = ""
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox()
            Dim sample As TextCRObjectIcon = Drop(NewDesign(main), "Text")
            sample.PathAndFilename = Path.Combine(S.RootDir, "sample.csv")
            sample.FirstRowColumnHeaders = True
            sample.DelimiterType = TextCRObjectIcon.DelimiterTypes.Other
            sample.DelimiterTypeOther = AscW(";"c)
            sample.ColumnLayout = New CRFs.CRStructure.CRFileStructure
            sample.ColumnLayout.Add("Name", "Name", False, "String", 20, 0, "")
            sample.ColumnLayout.Add("Qty", "Qty", False, "Int32", 4, 0, "")
            WhenShown(Of DataViewer)(Sub(f)
                                         Dim grid As Infragistics.Win.UltraWinGrid.UltraGrid = Find(Of Infragistics.Win.UltraWinGrid.UltraGrid)(f, "ug")
                                         rows = String.Join(";", grid.Rows.Cast(Of Object).Select(Function(r) r.Cells(0).Value & "," & r.Cells(1).Value))
                                         count = Find(Of Label)(f, "lblRecordCount").Text
                                         Find(Of Button)(f, "btnClose").PerformClick()
                                     End Sub, Function(f) Find(Of Label)(f, "lblRecordCount").Text <> "0")
            ClickTool(main, "ViewSampleData")
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
        Assert.Equal("Ann,7;Bob,9", rows)
        Assert.Equal("2", count)
    End Sub

    ''' <summary>Build › Pre-compile on a text source without file or columns, then with both.</summary>
    <Fact>
    Public Sub PreCompile_ReportsFaults_ThenPasses()
        Dim shown As New List(Of String)
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox()
            Dim doc As XFormDoc = NewDesign(main)
            Dim names As TextCRObjectIcon = Drop(doc, "Text")
            SaveDesign(main, ServerFixture.Domain, "PreCompiled")
            Dim check As Action = Sub()
                                      WhenShown(Of CompilerValidation)(Sub(f)
                                                                           Dim faults = If(f.FinalValidationResults, New ArrayList).Cast(Of ValidationWarningClass)
                                                                           shown.Add(Find(Of Label)(f, "lblStatus").Text & "|" & String.Join(";", faults.Select(Function(w) w.Comment)))
                                                                           Find(Of Button)(f, "btnOK").PerformClick()
                                                                       End Sub, Function(f) Find(Of Button)(f, "btnOK").Enabled)
                                      ClickTool(main, "BuildPreCompile")
                                  End Sub
            check()
            names.PathAndFilename = Path.Combine(S.RootDir, "names.csv")
            names.ColumnLayout = New CRFs.CRStructure.CRFileStructure
            names.ColumnLayout.Add("Name", "Name", False, "String", 20, 0, "")
            check()
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
        Assert.Equal(2, shown.Count)
        Assert.Equal("Job validation complete.   2: Errors / Warnings" & vbCrLf & "** JOB VALIDATION FOUND ERRORS or WARNINGS!! **|" &
                     "No columns are defined for this object in the ColumnLayout property;No file name has been defined", shown(0))
        Assert.Equal("Job validation complete.  No Errors or Warnings found.|", shown(1))
    End Sub

    ''' <summary>
    ''' View › EDI Schema Builder: a schema that maps BEG's fourth field opens as a tree, and the
    ''' conversion of an X12 sample writes that field to the text file.
    ''' </summary>
    <Fact>
    Public Sub EDISchemaBuilder_OpensSchema_ConvertsSample()
        Dim schema As String = Path.Combine(S.RootDir, "Schema.xml")
        Dim sample As String = Path.Combine(S.RootDir, "sample.x12")
        Dim output As String = Path.Combine(S.RootDir, "orders.txt")
        File.Delete(output)
        File.WriteAllText(sample, "ST*850*0001~BEG*00*SA*PO1~SE*3*0001~")
        Dim message As New EvmeLio.PelroDor.EvmeLio.Message
        Dim beg As New EvmeLio.PelroDor.EvmeLio.Segment("Order", "BEG")
        beg.Elements.Add(New EvmeLio.PelroDor.EvmeLio.Element("PO", "BEG03", 3, "PO", 0, "String", 10, True, False, ""))
        message.Segments.Add(beg)
        message.Serialize(schema)
        Dim tree As String = ""
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox()
            WhenShown(Of EDIParser)(Sub(f)
                                        WhenShownCommonDialog(schema)
                                        CType(Field(f, "mnuOpen"), MenuItem).PerformClick()
                                        Dim root As TreeNode = Find(Of TreeView)(f, "sTree").Nodes(0)
                                        tree = root.Text & ">" & String.Join(",", root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                                        Find(Of TextBox)(f, "txtEDIFilePath").Text = sample
                                        Find(Of TextBox)(f, "txtEOLMarkerOther").Text = "126"
                                        Find(Of ComboBox)(f, "cboDelimiters").Text = "Star"
                                        Find(Of TextBox)(f, "txtTextFile").Text = output
                                        Find(Of TabControl)(f, "tc").SelectedTab = Find(Of TabPage)(f, "tpConvert")
                                        Find(Of Button)(f, "btnExecuteConversion").PerformClick()
                                        f.Close()
                                    End Sub)
            ClickTool(main, "EDISchemaBuilder")
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
        Assert.Equal("Message Envelope>Order", tree)
        Assert.Equal(New String() {"PO1"}, File.ReadAllLines(output))
    End Sub
End Class
