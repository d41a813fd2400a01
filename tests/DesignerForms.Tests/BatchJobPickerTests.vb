Imports XDoc.AldaZo

' The Run Job icon's picker: a job saved on the server is chosen in the server's job folders.
Public Class BatchJobPickerTests

    <Fact>
    Public Sub BatchJobPickerSetsSavedJob()
        Dim domainPath As String = AppDomain.CurrentDomain.BaseDirectory
        Dim messages As New List(Of String)
        Dim icon As BATCHJobCRObjectIcon
        Using server As New LocalServer, boxes As Timer = AnswerMessages(messages)
            ' The picker's OK takes letters and digits only, so the job has no "_" in its name.
            SaveJob(server.Connection, "crtestbatch", domainPath)
            Dim doc As XDocument = NewDocument(server.Connection)
            doc.CurrentRoles = New ArrayList From {New DralaVio.LanraTor.DranoZo("crtest", "Design", "SharedDomain")}
            doc.CurrentAppDomains = {New LanraTor.LanraTor.CRApplicationDomain With {.m_ApplicationDomainName = "SharedDomain", .m_FilePath = domainPath}}
            icon = AddIcon(doc, "BATCHJOB", 20)
            Dim job As Func(Of ServerFileOpenSave, TreeNode) = Function(f) Find(Of TreeView)(f, "TreeView1").Nodes.Cast(Of TreeNode).SelectMany(Function(r) r.Nodes.Cast(Of TreeNode)).FirstOrDefault(Function(n) n.Text = "crtestbatch")
            EditOnForm(Of ServerFileOpenSave)(icon, "SelectJob", Sub(f) Find(Of TreeView)(f, "TreeView1").SelectedNode = job(f), Function(f) job(f) IsNot Nothing)
        End Using
        DeleteJob("crtestbatch", domainPath)
        Assert.Empty(messages)
        Assert.Equal("crtestbatch", icon.JobName)
        Assert.Equal("SharedDomain", icon.ApplicationDomain)
    End Sub
End Class
