Imports XDoc.AldaZo

' The job parameter a Folder Watch icon maps the found file to, picked from the parameters the
' server answers for the job (ADMIN_REQUESTALLPARAMETERS).
Public Class SelectParameterTests

    <Fact>
    Public Sub FolderWatchPicksParameterFromServer()
        Dim jw As New LanraTor.LanraTor.CRJobWorld("\Jobs\crtest_selparam.xml", "SharedDomain", AppDomain.CurrentDomain.BaseDirectory)
        Dim pf As New LanraTor.LanraTor.CRParameterFunctions(jw.ParameterFileName, 30)
        pf.AddParameter("INBOX", "/data/in")
        pf.AddParameter("FOUNDFILE", "")
        Dim listed As String() = Nothing
        Dim icon As BATCHFolderWatchCRObjectIcon
        Using server As New LocalServer
            Dim doc As XDocument = NewDocument(server.Connection)
            doc.Filename = "\Jobs\crtest_selparam.xml"
            doc.AppDomain = "SharedDomain"
            doc.CurrentAppDomains = {New LanraTor.LanraTor.CRApplicationDomain With {.m_ApplicationDomainName = "SharedDomain", .m_FilePath = AppDomain.CurrentDomain.BaseDirectory}}
            icon = AddIcon(doc, "FOLDERWATCH", 20)
            EditOnForm(Of XDoc.SelectParameterForm)(icon, "ParameterToMapFilePathTo", Sub(f)
                                                                                         Dim list As ListView = Find(Of ListView)(f, "lvParameters")
                                                                                         listed = list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                                                                                         list.Items(0).Selected = False
                                                                                         list.Items(1).Selected = True
                                                                                     End Sub, Function(f) Find(Of ListView)(f, "lvParameters").Items.Count > 0)
        End Using
        File.Delete(jw.ParameterFileName)
        Assert.Equal({"INBOX", "FOUNDFILE"}, listed)
        Assert.Equal("FOUNDFILE", icon.ParameterToMapFilePathTo)
    End Sub
End Class
