Imports LanraTor.LanraTor

Public Class JobNameTests
    ''' <summary>
    ''' A job file's name runs from the last separator of either kind to the first dot after it, as
    ''' the job world takes it from a design file's path.
    ''' </summary>
    <Fact>
    Public Sub JobNameIsTheFileNameAfterTheLastSeparator()
        Assert.Equal("Pay", New CRJobWorld("C:\CR\Dom\Jobs\Sub\Pay.xml", "Dom", "C:\CR").JobName)
        Assert.Equal("Pay", New CRJobWorld("/srv/cr.v2/Dom\Jobs\Pay.xml", "Dom", "/srv/cr.v2").JobName)
        Assert.Equal("Pay", New CRJobWorld("/srv/cr/Dom/Jobs/Pay.xml", "Dom", "/srv/cr").JobName)
    End Sub

    <Fact>
    Public Sub JobFileOutsideAJobsFolderSitsStraightUnderJobs()
        Dim jw As New CRJobWorld("C:\CR\Dom\Pay.xml", "Dom", "C:\CR")
        Assert.Equal("\", jw.RelativePath)
        Assert.Equal("C:\CR\Dom\Jobs\crj_Pay\Pay.exe", jw.JobPath)
    End Sub
End Class
