Imports XDoc.AldaZo

' The property editors that browse the server: its folders and files, and its saved jobs.
Public Class ServerPickerTests

    <Fact>
    Public Sub FileDialogReturnsFilePickedInServerFolder()
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "crtest_pick_" & Guid.NewGuid.ToString("N"))
        Dim picked As String = Path.Combine(dir, "orders.csv")
        Directory.CreateDirectory(dir)
        File.WriteAllText(picked, "id")
        Dim messages As New List(Of String)
        Dim icon As AccessCRObjectIcon
        Using server As New LocalServer, boxes As Timer = AnswerMessages(messages)
            icon = AddIcon(NewDocument(server.Connection), "ACCESS", 20)
            EditOnForm(Of ServerFileDialog)(icon, "DatabaseFileName", Sub(f)
                                                                          Dim tree As TreeView = Find(Of TreeView)(f, "TreeView1")
                                                                          Dim node As TreeNode = tree.Nodes(0)
                                                                          For Each part As String In picked.Split("/"c).Skip(1)
                                                                              node.Expand()
                                                                              Dim folder As TreeNode = node
                                                                              Assert.True(WaitUntil(Function() folder.Nodes.Count > 0 AndAlso folder.Nodes(0).Text <> ""), "nothing under " & folder.FullPath & ": " & String.Join(" | ", messages))
                                                                              node = folder.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = part)
                                                                          Next
                                                                          tree.SelectedNode = node
                                                                      End Sub, Function(f) Find(Of TreeView)(f, "TreeView1").Nodes(0).Text = "/")
        End Using
        Directory.Delete(dir, True)
        Assert.Empty(messages)
        Assert.Equal(picked, icon.DatabaseFileName)
    End Sub

    ' A folder that can't be listed when it is expanded asks the server again on its next expand.
    <Theory>
    <InlineData(GetType(ServerFileDialog))>
    <InlineData(GetType(ServerFileSelect))>
    Public Sub FileDialogFolderAsksAgainAfterFailedListing(ByVal dialog As Type)
        Dim subDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "crtest_again_" & Guid.NewGuid.ToString("N"), "sub")
        Directory.CreateDirectory(subDir)
        Dim messages As New List(Of String)
        Using server As New LocalServer, boxes As Timer = AnswerMessages(messages), f As Form = Activator.CreateInstance(dialog, server.Connection)
            f.Show()
            Try
                Dim tree As TreeView = Find(Of TreeView)(f, "TreeView1")
                Assert.True(WaitUntil(Function() tree.Nodes(0).Text = "/"))
                Dim node As TreeNode = OpenFolder(tree, subDir)
                Directory.Delete(subDir)
                node.Expand()
                Assert.True(WaitUntil(Function() messages.Contains("Drive is not ready")))
                Directory.CreateDirectory(subDir)
                File.WriteAllText(Path.Combine(subDir, "a.txt"), "")
                node.Collapse()
                node.Expand()
                Assert.True(WaitUntil(Function() node.Nodes.Count > 0 AndAlso node.Nodes(0).Text = "a.txt"))
            Finally
                f.Close()
            End Try
        End Using
        Directory.Delete(Path.GetDirectoryName(subDir), True)
    End Sub

    ' A folder expanded while another folder's listing is on its way waits, and each gets its own files.
    <Theory>
    <InlineData(GetType(ServerFileDialog))>
    <InlineData(GetType(ServerFileSelect))>
    Public Sub FileDialogFoldersExpandedTogetherGetTheirOwnFiles(ByVal dialog As Type)
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "crtest_two_" & Guid.NewGuid.ToString("N"))
        For Each name As String In {"a", "b"}
            Directory.CreateDirectory(Path.Combine(dir, name))
            File.WriteAllText(Path.Combine(dir, name, name & ".txt"), "")
        Next
        Using server As New LocalServer, boxes As Timer = AnswerMessages(New List(Of String)), f As Form = Activator.CreateInstance(dialog, server.Connection)
            f.Show()
            Try
                Dim tree As TreeView = Find(Of TreeView)(f, "TreeView1")
                Assert.True(WaitUntil(Function() tree.Nodes(0).Text = "/"))
                Dim a As TreeNode = OpenFolder(tree, Path.Combine(dir, "a")), b As TreeNode = a.NextNode
                a.Expand()
                b.Expand()
                Assert.True(WaitUntil(Function() a.Nodes.Count > 0 AndAlso a.Nodes(0).Text = "a.txt"))
                b.Expand()
                Assert.True(WaitUntil(Function() b.Nodes.Count > 0 AndAlso b.Nodes(0).Text = "b.txt"))
            Finally
                f.Close()
            End Try
        End Using
        Directory.Delete(dir, True)
    End Sub

    ' A folder made in the design dialog under a folder not opened yet shows beside that folder's own subfolders.
    <Fact>
    Public Sub DesignDialogNewFolderInUnopenedFolderShowsItsOtherFolders()
        Dim name As String = "crtestnf" & Guid.NewGuid.ToString("N")
        Dim dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SharedDomain", "Jobs", name)
        Directory.CreateDirectory(Path.Combine(dir, "old"))
        Dim roles As New ArrayList From {New DralaVio.LanraTor.DranoZo("crtest", "Design", "SharedDomain")}
        Using server As New LocalServer, boxes As Timer = AnswerMessages(New List(Of String)), f As New ServerFileOpenSave(server.Connection, roles),
              naming As Timer = WhenShown(Of FolderNameInfo)(Sub(d)
                                                               Find(Of TextBox)(d, "txtFolderName").Text = "fresh"
                                                               Find(Of Button)(d, "btnOK").PerformClick()
                                                           End Sub)
            f.Show()
            Try
                Dim tree As TreeView = Find(Of TreeView)(f, "TreeView1")
                Assert.True(WaitUntil(Function() tree.Nodes.Count > 0 AndAlso tree.Nodes(0).Nodes.Cast(Of TreeNode).Any(Function(n) n.Text = name)))
                Dim folder As TreeNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = name)
                tree.SelectedNode = folder
                Find(Of Button)(f, "btnNewFolder").PerformClick()
                Assert.True(WaitUntil(Function() folder.Nodes.Count = 2))
                Assert.Equal({"fresh", "old"}, folder.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Finally
                f.Close()
            End Try
        End Using
        Directory.Delete(dir, True)
    End Sub

    ' Expands the folders of folderPath from the tree's root "/", each once its listing has come.
    Private Shared Function OpenFolder(ByVal tree As TreeView, ByVal folderPath As String) As TreeNode
        Dim node As TreeNode = tree.Nodes(0)
        For Each part As String In folderPath.Split("/"c).Skip(1)
            node.Expand()
            Dim folder As TreeNode = node
            Assert.True(WaitUntil(Function() folder.Nodes.Count > 0 AndAlso folder.Nodes(0).Text <> ""))
            node = folder.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = part)
        Next
        Return node
    End Function

    <Fact>
    Public Sub JobPickerReturnsSavedJob()
        Dim domainPath As String = AppDomain.CurrentDomain.BaseDirectory
        Dim messages As New List(Of String)
        Dim icon As BATCHWaitForJobsCRObjectIcon
        Using server As New LocalServer, boxes As Timer = AnswerMessages(messages)
            SaveJob(server.Connection, "crtest_pick", domainPath)
            Dim doc As XDocument = NewDocument(server.Connection)
            doc.AppDomain = "SharedDomain"
            doc.CurrentAppDomains = {New LanraTor.LanraTor.CRApplicationDomain With {.m_ApplicationDomainName = "SharedDomain", .m_FilePath = domainPath}}
            icon = AddIcon(doc, "WAITFORJOBS", 20)
            EditOnForm(Of XDoc.SelectJobsForm)(icon, "SelectedJobs", Sub(f)
                                                                    Dim tree As TreeView = Find(Of TreeView)(f, "JobsTree")
                                                                    tree.SelectedNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "crtest_pick")
                                                                    Find(Of Button)(f, "btnAddJob").PerformClick()
                                                                End Sub, Function(f) Find(Of TreeView)(f, "JobsTree").Nodes.Count > 0)
        End Using
        DeleteJob("crtest_pick", domainPath)
        Assert.Empty(messages)
        Assert.Equal({"crtest_pick"}, icon.InternalSelectedJobs.Cast(Of String).ToArray())
    End Sub
End Class
