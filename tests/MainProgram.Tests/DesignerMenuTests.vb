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
            ChooseFile(local)
            ClickTool(main, "FileExport")
            Assert.True(File.Exists(local), "nothing exported")

            ChooseFile(local)
            ClickTool(main, "FileImport")
            Dim opened As XFormDoc = main.MdiChildren.OfType(Of XFormDoc).Single(Function(d) d IsNot doc)
            Assert.Equal("Untitled", opened.xDoc.DesignName)
            Dim kinds As Func(Of XFormDoc, String()) = Function(d) d.xDoc.CRObjectArray.Cast(Of CRObjectIcon).Select(Function(i) i.GetType.Name & " " & i.Alias).ToArray
            Assert.Equal(kinds(doc), kinds(opened))
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
    End Sub

    ''' <summary>View › View Sample Data on the selected text source: the viewer's grid shows the file's rows.</summary>
    <Fact>
    Public Sub ViewSampleData_ShowsTheSourceRows()
        File.WriteAllText(Path.Combine(S.RootDir, "sample.csv"), "Ann,7" & vbCrLf & "Bob,9" & vbCrLf)
        Dim rows As String = "", count As String = ""
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox()
            Dim sample As TextCRObjectIcon = Drop(NewDesign(main), "Text")
            sample.PathAndFilename = Path.Combine(S.RootDir, "sample.csv")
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
    ''' View › EDI Schema Builder: a new schema shows its envelope in the tree, and the X12 sample
    ''' loads into the preview one segment a line.
    ''' </summary>
    <Fact>
    Public Sub EDISchemaBuilder_NewSchema_LoadsSample()
        Dim schema As String = Path.Combine(S.RootDir, "Schema.xml")
        Dim sample As String = Path.Combine(S.RootDir, "sample.x12")
        File.Delete(schema)
        File.WriteAllText(sample, "ST*850*0001~BEG*00*SA*PO1~SE*3*0001~")
        Dim tree As String = "", preview As String = ""
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox()
            WhenShown(Of EDIParser)(Sub(f)
                                        ChooseFile(schema)
                                        CType(Field(f, "mnuNew"), MenuItem).PerformClick()
                                        tree = String.Join(",", Find(Of TreeView)(f, "sTree").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                                        Find(Of TabControl)(f, "tc").SelectedTab = Find(Of TabPage)(f, "tpShowEDI")
                                        Find(Of TextBox)(f, "txtEDIFilePath").Text = sample
                                        Find(Of ComboBox)(f, "cboEOLMarker").Text = "Other"
                                        Find(Of TextBox)(f, "txtEOLMarkerOther").Text = "126"
                                        Find(Of CheckBox)(f, "chkEDIInsertCRLF").Checked = True
                                        Find(Of Button)(f, "btnLoadEDIFile").PerformClick()
                                        preview = Find(Of TextBox)(f, "txtEDIFile").Text
                                        f.Close()
                                    End Sub)
            ClickTool(main, "EDISchemaBuilder")
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
        Assert.True(File.Exists(schema), "no schema written")
        Assert.Equal("Message Envelope", tree)
        Assert.Equal("ST*850*0001~" & vbCrLf & "BEG*00*SA*PO1~" & vbCrLf & "SE*3*0001~" & vbCrLf, preview)
    End Sub
End Class
