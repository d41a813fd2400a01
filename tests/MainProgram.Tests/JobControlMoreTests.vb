Imports SoltaRix
Imports XDoc.AldaZo

''' <summary>
''' The rest of Job Control (View › Job Control) and the Server menu, against the server on
''' 127.0.0.1: each test builds the copy job of JobControlTests and acts on it as a user does.
''' </summary>
<Collection("Program")>
Public Class JobControlMoreTests
    Private ReadOnly S As ProgramServer
    Private ReadOnly Jobs As JobControlTests
    Private Told As List(Of String)   'texts of the message boxes shown

    Public Sub New(ByVal fixture As ProgramServer)
        S = fixture
        Jobs = New JobControlTests(fixture)
    End Sub

    ''' <summary>Runs steps in a main window whose message boxes are answered; no window may stall.</summary>
    Private Sub WithMain(ByVal steps As Action(Of MainForm))
        Using main As New MainForm
            Dim answers = WhenShownMessageBox()
            Told = MessageBoxTexts(answers)
            Try
                steps(main)
            Finally
                answers.Stop()
            End Try
        End Using
        Assert.Equal("", Stalled)
    End Sub

    ''' <summary>Logs on as the administrator and builds the job.</summary>
    Private Sub Build(ByVal main As MainForm, ByVal name As String)
        ShowMain(main)
        LogOnAdmin(main, S.Port)
        Jobs.BuildCopyJob(main, name)
    End Sub

    ''' <summary>Builds the job and selects it in Job Control.</summary>
    Private Function BuiltJob(ByVal main As MainForm, ByVal name As String) As ListViewItem
        Build(main, name)
        Return Jobs.SelectJob(main, name)
    End Function

    ''' <summary>Runs the selected job from Job Control and waits until it is complete.</summary>
    Private Sub RunToEnd(ByVal job As ListViewItem)
        Find(Of Button)(job.ListView.FindForm, "btnPlay").PerformClick()
        Assert.True(WaitUntil(Function() job.SubItems(1).Text = LanraTor.LanraTor.CRJobStatus.StatusTypes.Complete.ToString), "status " & job.SubItems(1).Text)
    End Sub

    ''' <summary>The text of a file the server may hold open for a moment; "" until it can be read.</summary>
    Private Function ReadShared(ByVal file As String) As String
        Try
            Return IO.File.ReadAllText(file)
        Catch ex As IOException
            Return ""
        End Try
    End Function

    <Fact>
    Public Sub StopJob_WritesTheStopFlagToTheControlFile()
        Dim ctrl As String = S.DomainFile("Jobs", "crj_Stopped", "StoppedCtrl.crf")
        WithMain(Sub(main)
                     Find(Of Button)(BuiltJob(main, "Stopped").ListView.FindForm, "btnStop").PerformClick()
                     Assert.True(WaitUntil(Function() ReadShared(ctrl).Trim = "0" AndAlso Told.Contains("Job stop message sent to server successfully")), "no stop flag in " & ctrl)
                 End Sub)
    End Sub

    <Fact>
    Public Sub ClearLog_EmptiesTheShownLog()
        Dim before, after As Integer
        Dim shown As Boolean
        WithMain(Sub(main)
                     Dim job As ListViewItem = BuiltJob(main, "Cleared")
                     RunToEnd(job)
                     WhenShown(Of GroupedLogViewer)(Sub(f)
                                                        Dim rows As Func(Of Integer) = Function() CType(Find(Of Control)(f, "LogList"), Object).Rows.Count
                                                        before = rows()
                                                        Find(Of Button)(f, "btnClearLog").PerformClick()
                                                        WaitUntil(Function() rows() = 0)
                                                        after = rows()
                                                        shown = True
                                                        f.Close()
                                                    End Sub)
                     Find(Of Button)(job.ListView.FindForm, "btnLogs").PerformClick()
                     Assert.True(WaitUntil(Function() shown), "no log shown")
                 End Sub)
        Assert.True(before > 0, "no log before the clear")
        Assert.Equal(0, after)
    End Sub

    <Fact>
    Public Sub Monitor_ShowsTheJobsObjectsWithTheirCounts()
        Dim rows As String() = {}
        WithMain(Sub(main)
                     Dim job As ListViewItem = BuiltJob(main, "Monitored")
                     RunToEnd(job)
                     Find(Of Button)(job.ListView.FindForm, "btnMonitor").PerformClick()
                     Dim monitor As JobMonitorForm = Application.OpenForms.OfType(Of JobMonitorForm).Single
                     Dim list As ListView = Find(Of ListView)(monitor, "JobsList")
                     WaitUntil(Function() list.Items.Count >= 2)
                     rows = list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(2).Text).ToArray
                     monitor.Close()
                 End Sub)
        Assert.Contains("copy 2", rows)
    End Sub

    <Fact>
    Public Sub OpenDesign_OpensTheJobsDesign()
        WithMain(Sub(main)
                     Dim job As ListViewItem = BuiltJob(main, "Reopened")
                     main.MdiChildren.OfType(Of XFormDoc).Single.Close()
                     CallPrivate(job.ListView.FindForm, "mnuOpenDesign_Click", Nothing, EventArgs.Empty)
                     Assert.True(WaitUntil(Function() main.MdiChildren.OfType(Of XFormDoc).Any), "no design window")
                     Dim opened As XFormDoc = main.MdiChildren.OfType(Of XFormDoc).Single
                     Assert.EndsWith("Reopened.xml", opened.xDoc.Filename)
                     Assert.Equal(3, opened.xDoc.CRObjectArray.Count)
                 End Sub)
    End Sub

    <Fact>
    Public Sub BackupReport_ListsTheServerPathAndDomainFolders()
        WithMain(Sub(main)
                     ShowMain(main)
                     LogOnAdmin(main, S.Port)
                     ClickTool(main, "ServerBackupReport")
                 End Sub)
        Dim report As String = File.ReadAllText(ClientTempDirectory & "BackupReport.html")
        Assert.NotEmpty(CurrentServerPath)
        Assert.Contains("<td>" & CurrentServerPath & "</td>", report)
        Assert.Contains("<td>" & S.Root & ServerFixture.Domain & "\</td>", report)
    End Sub

    ''' <summary>Server › Job Maintenance on the test domain: runs action once the job is listed, then closes.</summary>
    Private Sub InJobMaintenance(ByVal main As MainForm, ByVal job As String, ByVal action As Action(Of JobMaintenance))
        WhenShown(Of JobMaintenance)(
            Sub(f)
                action(f)
                f.Close()
            End Sub,
            Function(f)
                Dim domains = Find(Of ComboBox)(f, "cboAppDomain")
                If domains.Items.Count = 0 Then Return False
                If CStr(domains.SelectedItem) <> ServerFixture.Domain Then
                    domains.SelectedItem = ServerFixture.Domain
                    Return False
                End If
                Return Find(Of ListBox)(f, "JobsList").FindString(job & vbLf) >= 0
            End Function)
        ClickTool(main, "JobMaint")
    End Sub

    <Fact>
    Public Sub JobMaintenance_DeletesTheJobFromTheListAndTheServer()
        Dim left As Integer = -2
        WithMain(Sub(main)
                     Build(main, "Deleted")
                     InJobMaintenance(main, "Deleted", Sub(f)
                                                           Dim jobs = Find(Of ListBox)(f, "JobsList")
                                                           jobs.SelectedIndex = jobs.FindString("Deleted" & vbLf)
                                                           Find(Of Button)(f, "btnDeleteJob").PerformClick()
                                                           left = jobs.FindString("Deleted" & vbLf)
                                                       End Sub)
                 End Sub)
        Assert.Equal(ListBox.NoMatches, left)
        Assert.Contains("Job has been sucessfully deleted", Told)
        Assert.False(File.Exists(S.DomainFile("Jobs", "Deleted.xml")), "the design is left")
        Assert.False(Directory.Exists(S.DomainFile("Jobs", "crj_Deleted")), "the job's folder is left")
    End Sub

    <Fact>
    Public Sub JobMaintenance_MovesAJobIntoANewFolder()
        WithMain(Sub(main)
                     Build(main, "Moved")
                     InJobMaintenance(main, "Moved", Sub(f)
                                                         Dim jobs = Find(Of ListBox)(f, "JobsList")
                                                         Dim tree = Find(Of TreeView)(f, "DirTree")
                                                         WhenShown(Of FolderNameInfo)(Sub(n)
                                                                                          Find(Of TextBox)(n, "txtFolderName").Text = "Archive"
                                                                                          Find(Of Button)(n, "btnOK").PerformClick()
                                                                                      End Sub)
                                                         Find(Of Button)(f, "btnCreateFolder").PerformClick()
                                                         jobs.SelectedIndex = jobs.FindString("Moved" & vbLf)
                                                         Dim archive As TreeNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Archive")
                                                         DropOn(f, "DirTree_DragDrop", tree, archive, CStr(jobs.SelectedIndex))
                                                     End Sub)
                 End Sub)
        Assert.Contains("Job has been successfully moved", Told)
        Assert.True(File.Exists(S.DomainFile("Jobs", "Archive", "crj_Moved", "Moved.exe")), "the job is not in the new folder")
    End Sub
End Class
