Imports SoltaRix
Imports XDoc.AldaZo

''' <summary>
''' A job drawn in MainForm, built on the server on 127.0.0.1 (Build › Executable) and handled in
''' Job Control (View › Job Control).
''' </summary>
<Collection("Program")>
Public Class JobControlTests
    Private ReadOnly S As ProgramServer

    Public Sub New(ByVal fixture As ProgramServer)
        S = fixture
    End Sub

    ''' <summary>names.csv -> Join -> copy.csv drawn on a new canvas, saved, and built as an executable.</summary>
    Private Sub BuildCopyJob(ByVal main As MainForm, ByVal name As String)
        File.WriteAllText(Path.Combine(S.RootDir, "names.csv"), "Name" & vbLf & "Ann" & vbLf & "Bob" & vbLf)
        Dim doc As XFormDoc = NewDesign(main)
        Dim names As TextCRObjectIcon = Drop(doc, "Text")
        Dim join As CRObjectIcon = Drop(doc, "XFORM")
        Dim copy As TextCRObjectIcon = Drop(doc, "Text")
        names.Alias = "names"
        names.FirstRowColumnHeaders = True
        copy.Alias = "copy"
        For Each t As TextCRObjectIcon In {names, copy}
            t.PathAndFilename = Path.Combine(S.RootDir, t.Alias & ".csv")
            t.ColumnLayout = New CRFs.CRStructure.CRFileStructure
            t.ColumnLayout.Add("Name", "Name", False, "String", 20, 0, "")
        Next
        copy.ColumnLayout(0).Code = "Return names.Name"
        doc.xDoc.AddConnector(names, join)
        doc.xDoc.AddConnector(join, copy)
        SaveDesign(main, ServerFixture.Domain, name)

        WhenShown(Of CompilerValidation)(Sub(f) Find(Of Button)(f, "btnOK").PerformClick(), Function(f) Find(Of Button)(f, "btnOK").Enabled)
        ClickTool(main, "BuildExecutable")
    End Sub

    ''' <summary>Opens Job Control on the test domain and selects the job once it is listed.</summary>
    Private Function SelectJob(ByVal main As MainForm, ByVal name As String) As ListViewItem
        ClickTool(main, "ViewJobControl")
        Dim jc As JobControlForm = main.MdiChildren.OfType(Of JobControlForm).Single
        Dim domains = Find(Of ComboBox)(jc, "cboAppDomains")
        Dim jobs = Find(Of ListView)(jc, "JobsList")
        Assert.True(WaitUntil(Function() domains.Items.Contains(ServerFixture.Domain)), "no domains")
        domains.SelectedItem = ServerFixture.Domain
        Dim item As Func(Of ListViewItem) = Function() jobs.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.Text = name)
        Assert.True(WaitUntil(Function() item() IsNot Nothing), "the job is not listed")
        item().Selected = True
        Return item()
    End Function

    <Fact>
    Public Sub BuiltJob_IsListed_Runs_ShowsStatusAndLog()
        Dim logRows As Integer = -1
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox()
            BuildCopyJob(main, "CopyNames")
            Dim job As ListViewItem = SelectJob(main, "CopyNames")

            Dim jc As Form = job.ListView.FindForm
            Find(Of Button)(jc, "btnPlay").PerformClick()
            Assert.True(WaitUntil(Function() job.SubItems(1).Text = LanraTor.LanraTor.CRJobStatus.StatusTypes.Complete.ToString), "status " & job.SubItems(1).Text)
            WhenShown(Of GroupedLogViewer)(Sub(f)
                                               logRows = CType(Find(Of Control)(f, "LogList"), Object).Rows.Count
                                               f.Close()
                                           End Sub)
            Find(Of Button)(jc, "btnLogs").PerformClick()
            Assert.True(WaitUntil(Function() logRows >= 0), "no log shown")
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
        Assert.True(logRows > 0)
        Assert.Equal(New String() {"Ann", "Bob"}, File.ReadAllLines(Path.Combine(S.RootDir, "copy.csv")))
    End Sub

    <Fact>
    Public Sub Schedule_IsSavedAndReadBack()
        Dim schedule As String = ""
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox()
            BuildCopyJob(main, "Scheduled")
            Dim scheduler As Button = Find(Of Button)(SelectJob(main, "Scheduled").ListView.FindForm, "btnScheduler")
            Dim ready As Func(Of Scheduler, Boolean) = Function(f) f.Cursor Is Cursors.Default
            WhenShown(Of Scheduler)(Sub(f)
                                        Find(Of RadioButton)(f, "rdoFrequency").Checked = True
                                        Find(Of TextBox)(f, "txtMinutes").Text = "15"
                                        Find(Of Button)(f, "btnOK").PerformClick()
                                    End Sub, ready)
            scheduler.PerformClick()
            WhenShown(Of Scheduler)(Sub(f)
                                        schedule = Find(Of RadioButton)(f, "rdoFrequency").Checked & " " & Find(Of TextBox)(f, "txtMinutes").Text
                                        f.Close()
                                    End Sub, ready)
            scheduler.PerformClick()
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
        Assert.Equal("True 15", schedule)
    End Sub

    <Fact>
    Public Sub JobDocumentation_ShowsJoinCodeWithComparisons()
        Dim html As String
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim doc As XFormDoc = NewDesign(main)
            Dim join As JoinCRObjectIcon = Drop(doc, "XFORM")
            join.InternalPreJoinCode = "If a < b Then"
            html = BuildJobDocumentationHTML(doc.WorkArea.Handle, doc.xDoc)
        End Using
        Assert.Contains("If a &lt; b Then", html)
    End Sub

    <Fact>
    Public Sub LogViewer_ShowsAMessageWithBareLineFeedsOnOneLine()
        Dim shown As String = ""
        Using main As New MainForm
            LogOnAdmin(main, S.Port)
            Dim events As New LanraTor.LanraTor.CRLogEventCollection
            events.Add(New LanraTor.LanraTor.CRLogEvent With {.LogEventMessage = "first" & vbLf & "second"})
            WhenShown(Of LogViewer)(Sub(f)
                                        Dim row As ListViewItem = Find(Of ListView)(f, "LogList").Items(0)
                                        shown = row.SubItems(row.SubItems.Count - 1).Text
                                        f.Close()
                                    End Sub)
            Using lv As New LogViewer("CopyNames", "CopyNames.log", MyConnection, 30)
                lv.LogEvents = events
                lv.ShowDialog()
            End Using
        End Using
        Assert.Equal("", Stalled)
        Assert.Equal("first >> second", shown)
    End Sub
End Class
