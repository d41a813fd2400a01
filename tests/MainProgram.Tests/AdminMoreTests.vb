Imports SoltaRix

''' <summary>
''' The administrator's user jobs, code store and metadata, and Build › References / Imports,
''' driven through MainForm against the server on 127.0.0.1.
''' </summary>
<Collection("Program")>
Public Class AdminMoreTests
    Private ReadOnly S As ProgramServer

    Public Sub New(ByVal fixture As ProgramServer)
        S = fixture
    End Sub

    Private Shared Function HasRole(ByVal user As String, ByVal role As String) As Boolean
        Return MyUserRoles.UserRoles.Cast(Of DralaVio.LanraTor.DranoZo).Any(Function(r) r.Username = user AndAlso r.Rolename = role AndAlso r.AppDomainName = "SharedDomain")
    End Function

    <Fact>
    Public Sub ChangePassword_TheUserLogsOnWithTheNewOne()
        OnUserRoles(S.Port, Sub(f)
                                CreateUser(f, "pwuser", "first1")
                                Find(Of ListBox)(f, "lstUsers").SelectedItem = "pwuser"
                                Find(Of TextBox)(f, "txtPwd_AddUser").Text = "second2"
                                Find(Of Button)(f, "btnChangePassword").PerformClick()
                            End Sub)
        Using main As New MainForm
            LogOn(main, S.Port, "pwuser", "second2")
            Assert.Equal(MainForm.SignonStates.OK, SignOnState(main))
        End Using
    End Sub

    <Fact>
    Public Sub AdminBit_SetThenCleared_ThroughTheCheckBox()
        Dim toggle As Action(Of UserRoles) = Sub(f)
                                                 Find(Of ListBox)(f, "lstUsers").SelectedItem = "bituser"
                                                 CallPrivate(Find(Of CheckBox)(f, "chkAdmin"), "OnClick", EventArgs.Empty)
                                             End Sub
        OnUserRoles(S.Port, Sub(f)
                                CreateUser(f, "bituser", "pw1")
                                toggle(f)
                            End Sub)
        Assert.True(MyUserRoles.Users.Item("bituser").IsAdmin, "the bit is not set")
        OnUserRoles(S.Port, toggle)
        Assert.False(MyUserRoles.Users.Item("bituser").IsAdmin, "the bit is not cleared")
    End Sub

    <Fact>
    Public Sub DeleteUser_IsGoneFromTheListAndTheServer()
        Dim listed As Boolean = True
        OnUserRoles(S.Port, Sub(f)
                                CreateUser(f, "deluser", "pw1", "Design")
                                Find(Of ListBox)(f, "lstUsers").SelectedItem = "deluser"
                                Find(Of Button)(f, "btnDeleteUser").PerformClick()
                                listed = Find(Of ListBox)(f, "lstUsers").Items.Contains("deluser")
                            End Sub)
        Assert.False(listed, "the deleted user is still listed")
        Assert.Null(MyUserRoles.Users.Item("deluser"))
        Assert.False(HasRole("deluser", "Design"))
    End Sub

    <Fact>
    Public Sub CreateLike_CopiesTheOtherUsersRoles()
        OnUserRoles(S.Port, Sub(f)
                                CreateUser(f, "likesrc", "pw1", "JobControl")
                                Find(Of ListBox)(f, "lstUsers").SelectedItem = "likesrc"
                                Find(Of TextBox)(f, "txtUser_AddUser").Text = "likecopy"
                                Find(Of TextBox)(f, "txtPwd_AddUser").Text = "pw2"
                                Find(Of Button)(f, "btnCreateLike").PerformClick()
                            End Sub)
        Assert.NotNull(MyUserRoles.Users.Item("likecopy"))
        Assert.True(HasRole("likecopy", "JobControl"), "the role is not copied")
    End Sub

    <Fact>
    Public Sub Revoke_RemovesTheUserFromTheRole()
        Dim shown As Boolean = True
        OnUserRoles(S.Port, Sub(f)
                                CreateUser(f, "revuser", "pw1", "Design")
                                Find(Of TabControl)(f, "TabControl1").SelectedIndex = 1
                                Find(Of TreeView)(f, "CRTree").SelectedNode = RoleNode(f, "Design").Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "revuser")
                                Find(Of Button)(f, "btnRevoke").PerformClick()
                                shown = RoleNode(f, "Design").Nodes.Cast(Of TreeNode).Any(Function(n) n.Text = "revuser")
                            End Sub)
        Assert.False(shown, "the user is still shown in the role")
        Assert.False(HasRole("revuser", "Design"))
    End Sub

    ''' <summary>Runs a job that changes one of the program's settings files, then puts the file back (or deletes it).</summary>
    Private Sub Restoring(ByVal file As String, ByVal job As Action)
        Dim before As Byte() = If(IO.File.Exists(AppPath() & file), IO.File.ReadAllBytes(AppPath() & file), Nothing)
        Try
            job()
        Finally
            If before Is Nothing Then IO.File.Delete(AppPath() & file) Else IO.File.WriteAllBytes(AppPath() & file, before)
        End Try
    End Sub

    <Fact>
    Public Sub Imports_Added_AreOnTheServerAndComeBackOnReopen()
        Dim saved As String = Nothing
        Dim reopened As String = Nothing
        Restoring("CRImports.xml",
                  Sub()
                      Using main As New MainForm
                          LogOnAdmin(main, S.Port)
                          Dim answers = WhenShownMessageBox()
                          WhenShown(Of XDoc.AldaZo.AdditionalImports)(Sub(f)
                                                                          Dim editor = Find(Of TextBox)(f, "editor")
                                                                          editor.Text &= vbCrLf & "Imports System.Net.Sockets"
                                                                          Find(Of Button)(f, "btnOK").PerformClick()
                                                                      End Sub)
                          ClickTool(main, "Imports")
                          saved = File.ReadAllText(AppPath() & "CRImports.xml")
                          WhenShown(Of XDoc.AldaZo.AdditionalImports)(Sub(f)
                                                                          reopened = Find(Of TextBox)(f, "editor").Text
                                                                          f.Close()
                                                                      End Sub)
                          ClickTool(main, "Imports")
                          answers.Stop()
                      End Using
                  End Sub)
        Assert.Equal("", Stalled)
        Assert.Contains("Imports System.Net.Sockets", saved)
        Assert.Contains("Imports System.Net.Sockets", reopened)
    End Sub

    <Fact>
    Public Sub References_AssemblyBrowsedOnTheServer_IsInCRAssemblies()
        ' A folder of its own on the server, outside /tmp (whose thousands of entries the dialog lists).
        Dim dir As String = "/var/tmp/refs" & Guid.NewGuid.ToString("N")
        Directory.CreateDirectory(dir)
        Dim dll As String = dir & "/Some.Lib.dll"
        File.Copy(AppPath() & "xunit.assert.dll", dll)
        Dim saved As String = Nothing
        ' OK also writes the local code-completion list; both files are put back.
        Restoring("CRAssemblies.xml", Sub() Restoring("tIntellisenseLoads.txt",
            Sub()
                Using main As New MainForm
                    LogOnAdmin(main, S.Port)
                    Dim answers = WhenShownMessageBox()
                    WhenShown(Of XDoc.AldaZo.AddReference)(Sub(f)
                                                               PickOnServer(dll)
                                                               Find(Of Button)(f, "btnAddComponent").PerformClick()
                                                               Find(Of Button)(f, "btnOK").PerformClick()
                                                           End Sub, Function(f) Find(Of ListView)(f, "SelectedItemsListView").Items.Count > 0)
                    ClickTool(main, "References")
                    answers.Stop()
                    saved = File.ReadAllText(AppPath() & "CRAssemblies.xml")
                End Using
            End Sub))
        Directory.Delete(dir, True)
        Assert.Equal("", Stalled)
        Assert.Contains("<AssemblyName>Some.Lib</AssemblyName>", saved)
        Assert.Contains("<AssemblyFullName>" & dll & "</AssemblyFullName>", saved)
    End Sub
    <Fact>
    Public Sub CodeStore_NewFunction_IsSavedAndListedOnReopen()
        Dim listed As Boolean
        Dim saved As String = Nothing
        Dim loaded As Func(Of XDoc.AldaZo.CodeStoreAdmin, Boolean) = Function(f) f.Cursor Is Cursors.Default AndAlso Find(Of TreeView)(f, "CsTree").Nodes.Count > 0
        Dim functions As Func(Of XDoc.AldaZo.CodeStoreAdmin, IEnumerable(Of String)) = Function(f) Find(Of TreeView)(f, "CsTree").Nodes(0).Nodes.Cast(Of TreeNode).SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)).Select(Function(n) n.Text)
        Restoring("CRCs.xml",
                  Sub()
                      Using main As New MainForm
                          LogOnAdmin(main, S.Port)
                          ClickTool(main, "ViewAdministrator")
                          Dim admin As Form = main.MdiChildren.Single(Function(f) f.Name = "Admin")
                          Dim answers = WhenShownMessageBox()
                          WhenShown(Of XDoc.AldaZo.CodeStoreAdmin)(
                              Sub(f)
                                  WhenShown(Of XDoc.AldaZo.CodeStoreItem)(Sub(item)
                                                                              Find(Of TextBox)(item, "txtFunctionName").Text = "TwiceOf"
                                                                              Find(Of TextBox)(item, "editor").Text = "Return 2"
                                                                              Find(Of Button)(item, "btnOK").PerformClick()
                                                                          End Sub)
                                  Find(Of Button)(f, "btnAdd").PerformClick()
                                  WaitUntil(Function() loaded(f) AndAlso functions(f).Contains("TwiceOf"))
                                  Find(Of Button)(f, "btnClose").PerformClick()
                              End Sub, loaded)
                          CallPrivate(admin, "ShowCodeStore")
                          saved = File.ReadAllText(AppPath() & "CRCs.xml")
                          WhenShown(Of XDoc.AldaZo.CodeStoreAdmin)(Sub(f)
                                                                       listed = functions(f).Contains("TwiceOf")
                                                                       Find(Of Button)(f, "btnClose").PerformClick()
                                                                   End Sub, loaded)
                          CallPrivate(admin, "ShowCodeStore")
                          answers.Stop()
                      End Using
                  End Sub)
        Assert.Equal("", Stalled)
        Assert.Contains("TwiceOf", saved)
        Assert.True(listed, "the new function is not listed on reopen")
    End Sub
    ''' <summary>Runs SQL on the test's PostgreSQL through the server's ODBC (CR_TEST_PGSQL).</summary>
    Private Sub RunOnPostgres(ByVal sql As String)
        Dim pg As New System.Data.Common.DbConnectionStringBuilder()
        pg.ConnectionString = Environment.GetEnvironmentVariable("CR_TEST_PGSQL")
        Dim msg As New PelreTo.PririRia.CRSimpleMessage("Driver={PostgreSQL Unicode};Server=" & pg("Server") & ";Port=" & pg("Port") & ";Database=" & pg("Database") & ";Uid=" & pg("User ID") & ";Pwd=" & pg("Password"))
        msg.UDF1 = "ODBC"
        msg.UDF2 = sql
        Using c As New TestClient(S.Port)
            Assert.Equal("OK", CType(c.Request("ADMIN_RUNNONQUERYSQLSTATEMENT", msg, "PROCESSRUNNONQUERYSQLSTATEMENT").ObjectToProcess, PelreTo.PririRia.CRSimpleMessage).Message)
        End Using
    End Sub

    <Fact>
    Public Sub Metadata_TableImportedThroughOdbc_IsListedOnReopen()
        Dim table As String = "crmeta_" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim pg As New System.Data.Common.DbConnectionStringBuilder()
        pg.ConnectionString = Environment.GetEnvironmentVariable("CR_TEST_PGSQL")
        Dim odbcIni As String = Path.Combine(Path.GetTempPath(), table & ".ini")
        File.WriteAllText(odbcIni, "[crmeta]" & vbLf & "Driver=PostgreSQL Unicode" & vbLf & "Servername=" & CStr(pg("Server")) & vbLf & "Port=" & CStr(pg("Port")) & vbLf & "Database=" & CStr(pg("Database")) & vbLf)
        Dim before As String = Environment.GetEnvironmentVariable("ODBCINI")
        Environment.SetEnvironmentVariable("ODBCINI", odbcIni)
        RunOnPostgres("CREATE TABLE " & table & " (id integer, name varchar(20))")
        Dim name As String = CStr(pg("Database")) & ".public." & table
        Dim listed, imported As Boolean
        Try
            Using main As New MainForm
                LogOnAdmin(main, S.Port)
                ClickTool(main, "ViewAdministrator")
                Dim admin As Form = main.MdiChildren.Single(Function(f) f.Name = "Admin")
                Dim answers = WhenShownMessageBox()
                Dim domain As Func(Of XDoc.AldaZo.FSMetaData, TreeNode) = Function(f) Find(Of TreeView)(f, "TreeViewMgr").Nodes(0).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "SharedDomain")
                ' The ODBC folder of the domain, opened as the user does (the objects list shows a folder's files).
                Dim openFolder As Func(Of XDoc.AldaZo.FSMetaData, Boolean) =
                    Function(f)
                        domain(f).Expand()
                        Dim folder As Func(Of TreeNode) = Function() domain(f).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = "ODBC")
                        If Not WaitUntil(Function() folder() IsNot Nothing) Then Return False
                        Find(Of TreeView)(f, "TreeViewMgr").SelectedNode = folder()
                        Return True
                    End Function
                Dim objects As Func(Of XDoc.AldaZo.FSMetaData, Boolean) = Function(f) Find(Of ListView)(f, "ListViewMgr").Items.Cast(Of ListViewItem).Any(Function(i) i.Text = name)
                WhenShown(Of XDoc.AldaZo.FSMetaData)(
                    Sub(f)
                        openFolder(f)
                        WhenShown(Of XDoc.AldaZo.ImportSchemaWizard)(
                            Sub(w)
                                Find(Of ComboBox)(w, "cboDSNList").SelectedItem = "crmeta"
                                Find(Of TextBox)(w, "txtUserName").Text = CStr(pg("User ID"))
                                Find(Of TextBox)(w, "txtPassword").Text = CStr(pg("Password"))
                                Find(Of Button)(w, "btnRefresh").PerformClick()
                                Dim tables = Find(Of ListBox)(w, "lstTables")
                                WaitUntil(Function() tables.FindStringExact(name) >= 0)
                                tables.ClearSelected()
                                tables.SetSelected(tables.FindStringExact(name), True)
                                Find(Of Button)(w, "btnOK").PerformClick()
                            End Sub, Function(w) w.Cursor Is Cursors.Default AndAlso Find(Of ComboBox)(w, "cboDSNList").Items.Contains("crmeta"))
                        Dim bar = Find(Of ToolBar)(f, "ToolBar1")
                        CallPrivate(f, "ToolBar1_ButtonClick", bar, New ToolBarButtonClickEventArgs(bar.Buttons(6)))
                        imported = WaitUntil(Function() objects(f))
                        f.Close()
                    End Sub, Function(f) domain(f) IsNot Nothing)
                CallPrivate(admin, "ShowFileStructureMetaData")
                WhenShown(Of XDoc.AldaZo.FSMetaData)(
                    Sub(f)
                        listed = openFolder(f) AndAlso WaitUntil(Function() objects(f))
                        f.Close()
                    End Sub, Function(f) domain(f) IsNot Nothing)
                CallPrivate(admin, "ShowFileStructureMetaData")
                answers.Stop()
            End Using
        Finally
            Environment.SetEnvironmentVariable("ODBCINI", before)
            File.Delete(odbcIni)
            RunOnPostgres("DROP TABLE " & table)
            For Each saved As String In Directory.GetFiles(AppPath(), "*" & table & ".xml", SearchOption.AllDirectories)
                File.Delete(saved)
            Next
        End Try
        Assert.Equal("", Stalled)
        Assert.True(imported, "the imported table is not listed")
        Assert.True(listed, "the imported table is not listed on reopen")
    End Sub
End Class
