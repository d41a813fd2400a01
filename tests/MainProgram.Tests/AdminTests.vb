Imports SoltaRix

''' <summary>The administrator's forms opened from MainForm's menus, against the server on 127.0.0.1.</summary>
<Collection("Program")>
Public Class AdminTests
    Private ReadOnly S As ProgramServer

    Public Sub New(ByVal fixture As ProgramServer)
        S = fixture
    End Sub

    <Fact>
    Public Sub ServerStatistics_ListsTheServersProcesses()
        Using main As New MainForm
            LogOnAdmin(main, S.Port)
            Dim count As Integer = -1
            WhenShown(Of ServerStatistics)(Sub(f)
                                               count = Find(Of ListView)(f, "lvProcesses").Items.Count
                                               f.Close()
                                           End Sub, Function(f) Find(Of ListView)(f, "lvProcesses").Items.Count > 0)
            ClickTool(main, "ServerServerStatistics")
            Assert.True(count > 0)
        End Using
    End Sub

    <Fact>
    Public Sub ServerStatistics_WithNoActiveProcess_StillShowsTheServer()
        ' A peer on 127.0.0.1 answering as the server does when no process used CPU: the chart's
        ' table holds the label column only.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim conn As New PelreTo.PririRia.SmartConnection
        conn.ConnectTo("127.0.0.1", CType(probe.LocalEndpoint, Net.IPEndPoint).Port)
        Dim peer As New PelreTo.PririRia.SmartConnection
        peer.ConnectTo(probe.AcceptTcpClient())
        AddHandler peer.DataReceived, Sub(d)
                                          Dim info As New ValviNor.ValviNorTools.CRSystemInfoObject
                                          info.SystemInformation = "idle server"
                                          info.ProcessInformation = New ValviNor.ValviNorTools.CRProcessInfoCollection
                                          info.ActiveProcessDataTable = New DataTable("Processes")
                                          info.ActiveProcessDataTable.Columns.Add("Processes", GetType(String))
                                          info.ActiveProcessDataTable.Rows.Add("Server Processes")
                                          Dim reply As New PelreTo.PririRia.CRProcessCommand("PROCESSGETSERVERINFO", PelreTo.PririRia.CRProcessCommand.CRCommandState.CRReturn)
                                          reply.ObjectToProcess = info
                                          peer.Send(reply)
                                      End Sub
        Dim shown As String = ""
        WhenShown(Of ServerStatistics)(Sub(f)
                                           shown = Find(Of TextBox)(f, "txtServerInfo").Text
                                           f.Close()
                                       End Sub, Function(f) Find(Of TextBox)(f, "txtClientInfo").Text <> "")
        Call New ServerStatistics(conn, 30).ShowDialog()
        conn.Disconnect()
        probe.Stop()
        Assert.Equal("", Stalled)
        Assert.Equal("idle server", shown)
    End Sub

    ''' <summary>Logs on as the administrator and opens View › Administrator.</summary>
    Private Function OpenAdministrator(ByVal main As MainForm) As Form
        LogOnAdmin(main, S.Port)
        ClickTool(main, "ViewAdministrator")
        Return main.MdiChildren.Single(Function(f) f.Name = "Admin")
    End Function

    <Fact>
    Public Sub AppDomain_AddThenDelete_ThroughTheAdministratorWindow()
        Dim root As String = Path.Combine(Path.GetTempPath(), "maintest" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(root)
        Dim added, deleted As Boolean
        Using main As New MainForm
            Dim admin As Form = OpenAdministrator(main)
            Dim answers = WhenShownMessageBox()
            WhenShown(Of CreateAppDom)(
                Sub(f)
                    Find(Of Button)(f, "cmdAdd").PerformClick()
                    Find(Of TextBox)(f, "txtApplicationDomainName").Text = "AddDom"
                    Find(Of TextBox)(f, "txtServerPath").Text = root & "\"
                    Find(Of Button)(f, "cmdApply").PerformClick()
                    WhenShown(Of CreateAppDom)(
                        Sub(f2)
                            added = True
                            Dim lst = Find(Of ListBox)(f2, "lstAppDomains")
                            lst.SelectedIndex = lst.FindStringExact("AddDom")
                            Find(Of Button)(f2, "cmdDelete").PerformClick()
                            WhenShown(Of CreateAppDom)(
                                Sub(f3)
                                    deleted = True
                                    f3.Close()
                                End Sub, Function(f3) Find(Of ListBox)(f3, "lstAppDomains").FindStringExact("AddDom") < 0)
                        End Sub, Function(f2) Find(Of ListBox)(f2, "lstAppDomains").FindStringExact("AddDom") >= 0)
                End Sub, Function(f) f.Cursor Is Cursors.Default AndAlso Find(Of ListBox)(f, "lstAppDomains").Items.Count > 0)
            CallPrivate(admin, "ShowAppDomains")
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
        Assert.True(added, "the new domain is not listed")
        Assert.True(deleted, "the deleted domain is still listed")
        Assert.True(File.Exists(Path.Combine(root, "AddDom", "CRJobStatus.xml")))
        Assert.DoesNotContain("AddDom", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppDomains.xml")))
        Directory.Delete(root, True)
    End Sub

    <Fact>
    Public Sub UserAndRole_NewUserDroppedOnRole_ThroughUserManagement()
        Dim listed, inRole As Boolean
        Using main As New MainForm
            Dim admin As Form = OpenAdministrator(main)
            Dim answers = WhenShownMessageBox()
            WhenShown(Of UserRoles)(
                Sub(f)
                    Find(Of ComboBox)(f, "cboAppDomains").SelectedItem = "SharedDomain"
                    Find(Of TextBox)(f, "txtUser_AddUser").Text = "newuser"
                    Find(Of TextBox)(f, "txtPwd_AddUser").Text = "pw12345"
                    Find(Of Button)(f, "btnCreateUser").PerformClick()
                    listed = Find(Of ListBox)(f, "lstAvail").Items.Contains("newuser")
                    Dim tree = Find(Of TreeView)(f, "CRTree")
                    Dim role As Func(Of TreeNode) = Function() tree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Administer")
                    DropOn(f, "CRTree_DragDrop", tree, role(), "newuser")
                    inRole = role().Nodes.Cast(Of TreeNode).Any(Function(n) n.Text = "newuser")
                    Find(Of Button)(f, "btnOK").PerformClick()
                End Sub, Function(f) Not CType(Field(f, "Timer1"), Timer).Enabled AndAlso Find(Of ListBox)(f, "lstUsers").Items.Count > 0)
            CallPrivate(admin, "ShowUserRoles")
            answers.Stop()
        End Using
        Assert.Equal("", Stalled)
        Assert.True(listed, "the new user is not listed")
        Assert.True(inRole, "the user is not shown in the role")
        Assert.Contains(MyUserRoles.UserRoles.Cast(Of DralaVio.LanraTor.DranoZo), Function(r) r.Username = "newuser" AndAlso r.Rolename = "Administer")
    End Sub

    <Fact>
    Public Sub DesignAccess_BeforeTheDomainsAreListed_CountsTheAdministrator()
        Using main As New MainForm
            LogOnAdmin(main, S.Port)
            Dim listed = AppDomains
            AppDomains = Nothing
            Try
                Using admin As New Admin
                    Assert.Equal(1L, admin.NumAppDomainsWithDesignAccess())
                End Using
            Finally
                AppDomains = listed
            End Try
        End Using
    End Sub
End Class
