Imports XDoc.AldaZo
Imports LanraTor.LanraTor

' The Word documentation of a domain's jobs (the README's example) names a built job's icons and columns.
Public Class DocumentationBuilderTests

    <Fact>
    Public Sub DomainDocumentNamesAJobsIconsAndColumns()
        Dim root As String = Path.Combine(Path.GetTempPath(), "crdoc" & Guid.NewGuid.ToString("N")) & "\"
        Dim domain As New CRApplicationDomain With {.m_ApplicationDomainName = "DocDom", .m_FilePath = root}
        Dim jw As New CRJobWorld("DocJob", "\", "DocDom", root)
        Directory.CreateDirectory(jw.ExePathOnly)
        Dim doc As XDocument = NewDocument(Nothing)
        Dim icon As CRObjectIcon = AddIcon(doc, "TEXT", 20)
        icon.Alias = "CustomerFile"
        Dim cols As New CRFs.CRStructure.CRFileStructure
        cols.Add("CustName", "CustName", False, "String", 20, 0, "")
        icon.ColumnLayout = cols
        doc.SyncronizeSerializedMembers()
        File.WriteAllBytes(jw.JobDesignFile, New JobPromo().SerializeToMemoryStream(doc).ToArray())
        ' as the server enters a compiled job
        Call New CRJobStatusFunctions(jw.JobStatusFileName, 30).AddOrUpdateStatus("DocJob", CRJobStatus.StatusTypes.Stopped, CRJobStatus.JobTypes.Job, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", "\")
        Dim errors As String = ""
        Dim docx As MemoryStream = New XDoc.DocumentationBuilder().DoAllJobsDocumentation("DocDom", {domain}, "tester", Path.GetTempPath(), "", errors)
        Directory.Delete(root, True)
        Assert.Equal("", errors)
        Dim text As String
        Using w = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(docx, False)
            text = w.MainDocumentPart.Document.Body.InnerText
        End Using
        Assert.Contains("CustomerFile", text)
        Assert.Contains("CustName", text)
    End Sub

    ' A job with a screenshot listed before a job without one: only the first job's section
    ' shows a picture.
    <Fact>
    Public Sub JobWithoutScreenshotShowsNoPicture()
        Dim root As String = Path.Combine(Path.GetTempPath(), "crdoc" & Guid.NewGuid.ToString("N")) & "\"
        Dim domain As New CRApplicationDomain With {.m_ApplicationDomainName = "DocDom", .m_FilePath = root}
        For Each name As String In {"ShotJob", "PlainJob"}
            Dim jw As New CRJobWorld(name, "\", "DocDom", root)
            Directory.CreateDirectory(jw.ExePathOnly)
            Dim doc As XDocument = NewDocument(Nothing)
            AddIcon(doc, "TEXT", 20)
            doc.SyncronizeSerializedMembers()
            File.WriteAllBytes(jw.JobDesignFile, New JobPromo().SerializeToMemoryStream(doc).ToArray())
            If name = "ShotJob" Then
                Using bmp As New System.Drawing.Bitmap(8, 8), jpg As New MemoryStream
                    bmp.Save(jpg, System.Drawing.Imaging.ImageFormat.Jpeg)
                    File.WriteAllBytes(jw.ExePathOnly & "JobImage.jpg", jpg.ToArray())
                End Using
            End If
            Call New CRJobStatusFunctions(jw.JobStatusFileName, 30).AddOrUpdateStatus(name, CRJobStatus.StatusTypes.Stopped, CRJobStatus.JobTypes.Job, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", "\")
        Next
        Dim errors As String = ""
        Dim docx As MemoryStream = New XDoc.DocumentationBuilder().DoAllJobsDocumentation("DocDom", {domain}, "tester", Path.GetTempPath(), "", errors)
        Directory.Delete(root, True)
        Assert.Equal("", errors)
        Using w = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(docx, False)
            Assert.Single(w.MainDocumentPart.Document.Body.Descendants(Of DocumentFormat.OpenXml.Wordprocessing.Drawing)())
        End Using
    End Sub
End Class
