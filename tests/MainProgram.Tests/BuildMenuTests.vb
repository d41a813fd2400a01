Imports SoltaRix
Imports XDoc.AldaZo

''' <summary>
''' The Build menu of MainForm on the job of JobControlTests (drawn, saved and built on the server
''' on 127.0.0.1): packages, components, source code, execution path and documentation.
''' </summary>
<Collection("Program")>
Public Class BuildMenuTests
    Private ReadOnly S As ProgramServer

    Public Sub New(ByVal fixture As ProgramServer)
        S = fixture
    End Sub

    ''' <summary>Logs on, builds the copy job and runs the Build menu steps; returns the message box texts.</summary>
    Private Function OnBuiltJob(ByVal name As String, ByVal steps As Action(Of MainForm)) As List(Of String)
        Dim texts As List(Of String)
        Using main As New MainForm
            ShowMain(main)
            LogOnAdmin(main, S.Port)
            Dim answers = WhenShownMessageBox()
            texts = MessageBoxTexts(answers)
            Call New JobControlTests(S).BuildCopyJob(main, name)
            steps(main)
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
        Return texts
    End Function

    Private Sub WhenValidating()
        WhenShown(Of CompilerValidation)(Sub(f) Find(Of Button)(f, "btnOK").PerformClick(), Function(f) Find(Of Button)(f, "btnOK").Enabled)
    End Sub

    <Fact>
    Public Sub PackageJob_ThenLoadJobPackage_RestoresTheJobInAnotherDomain()
        Const other As String = "PkgDom"
        Using c As New TestClient(S.Port)
            Dim ad As New LanraTor.LanraTor.CRApplicationDomain
            ad.m_ApplicationDomainName = other
            ad.m_FilePath = S.Root
            ad.m_UserWhoCreated = "administrator"
            c.Request("ADMIN_ADDAPPDOMAIN", ad, "ADMIN_PROCESSAPPDOMAINLIST")
        End Using
        Dim pkg As String = Path.Combine(S.RootDir, "Packed.pkg")
        Dim texts = OnBuiltJob("Packed", Sub(main)
                                             ' The server packages a job only once it has run (Ready or Finished).
                                             Dim job As ListViewItem = New JobControlTests(S).SelectJob(main, "Packed")
                                             Find(Of Button)(job.ListView.FindForm, "btnPlay").PerformClick()
                                             Assert.True(WaitUntil(Function() job.SubItems(1).Text = "Complete"), "status " & job.SubItems(1).Text)
                                             ChooseOnServer(ServerFixture.Domain, "Packed")
                                             WhenShownCommonDialog(pkg)
                                             ClickTool(main, "PackageJob")
                                             WhenShownCommonDialog(pkg)
                                             ChooseOnServer(other, "Packed")
                                             ClickTool(main, "LoadJobPackage")
                                         End Sub)
        Assert.True(File.Exists(pkg), "no package written")
        Assert.Contains("Job has been sucessfully unpacked", texts)
        Assert.True(File.Exists(Path.Combine(S.RootDir, other, "Jobs", "Packed.xml")), "no design in " & other)
    End Sub

    <Fact>
    Public Sub BuildComponent_WritesTheComponentToTheChosenFolder()
        Dim folder As String = Directory.CreateDirectory(Path.Combine(S.RootDir, "component")).FullName
        OnBuiltJob("Component", Sub(main)
                                    WhenValidating()
                                    WhenShownCommonDialog(folder)
                                    ClickTool(main, "BuildComponent")
                                End Sub)
        Assert.NotEmpty(Directory.GetFiles(folder, "*.dll"))
    End Sub

    <Fact>
    Public Sub BuildSourceCode_WritesTheJobsCode()
        Dim source As String = Path.Combine(S.RootDir, "Source.vb")
        Dim texts = OnBuiltJob("Source", Sub(main)
                                             WhenShownCommonDialog(source)
                                             WhenValidating()
                                             ClickTool(main, "BuildSourceCode")
                                         End Sub)
        Assert.Contains("Generation complete", texts)
        Assert.Contains("names", File.ReadAllText(source))
    End Sub

    <Fact>
    Public Sub BuildExecutionPath_ShowsTheJoinsInRunOrder()
        Dim texts = OnBuiltJob("PathShown", Sub(main) ClickTool(main, "BuildExecutionPath"))
        Assert.Equal("Execution Path will be: " & vbCrLf & "XFORM (XFORM2)" & vbCrLf, texts.Last)
    End Sub

    <Fact>
    Public Sub JobDoc_WritesTheJobsDocumentation()
        Dim doc As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Temp", "JobDoc.html")
        OnBuiltJob("Documented", Sub(main) ClickTool(main, "JobDoc"))
        Assert.Contains("names", File.ReadAllText(doc))
    End Sub
End Class
