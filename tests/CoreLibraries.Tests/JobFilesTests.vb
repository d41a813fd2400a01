Imports LanraTor.LanraTor

Public Class JobFilesTests
    <Fact>
    Public Sub JobStatusIsWrittenAndReadBack()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "CRJobStatus_" & Guid.NewGuid.ToString("N") & ".xml")
        Try
            Dim fns As New CRJobStatusFunctions(path, 30)
            Assert.Equal("OK", fns.CreateNew())
            ' As the server does: the first call makes the record, the next ones set its state.
            Assert.True(fns.AddOrUpdateStatus("Load", CRJobStatus.StatusTypes.Running, CRJobStatus.JobTypes.Job, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", "Sales"))
            Assert.True(fns.AddOrUpdateStatus("Load", CRJobStatus.StatusTypes.Complete, CRJobStatus.JobTypes.Job, CRJobStatusFunctions.UpdateFromToFlag.OnlyUpdateTo, "2026-01-02", "10:30", "4711", "Sales"))

            Dim js As CRJobStatus = New CRJobStatusFunctions(path, 30).GetJobStatus("Load")
            Assert.Equal(CRJobStatus.StatusTypes.Finished, js.JobStatus)
            Assert.Equal("2026-01-02", js.RunToDate)
            Assert.Equal("4711", js.ProcessID)
            ' Files keep the state names the readers of older files know.
            Assert.Contains("""Finished""", File.ReadAllText(path))
            ' The server sends the state as text and job validation looks for "RUNNING".
            Assert.Equal("Running", CRJobStatus.StatusTypes.Running.ToString())
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub StatusUpdatesFromTwoWritersAreAllKept()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "CRJobStatus_" & Guid.NewGuid.ToString("N") & ".xml")
        Try
            Assert.Equal("OK", New CRJobStatusFunctions(path, 30).CreateNew())
            ' Two writers at once, each adding its own 20 jobs to the one file.
            Dim add = Function(prefix As String) Task.Run(Function() Enumerable.Range(0, 20).All(Function(i) New CRJobStatusFunctions(path, 30).AddOrUpdateStatus(prefix & i, CRJobStatus.StatusTypes.Running, CRJobStatus.JobTypes.Job, CRJobStatusFunctions.UpdateFromToFlag.UpdateBoth, "", "", "0", "")))
            Dim a As Task(Of Boolean) = add("A"), b As Task(Of Boolean) = add("B")
            Assert.True(a.Result AndAlso b.Result)
            Assert.Equal(40, New CRJobStatusFunctions(path, 30).GetDataTable().Rows.Count)
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub RunWithTimeoutReturnsOutputLargerThanThePipe()
        Dim run As New CRProcess("/bin/sh", "-c ""head -c 200000 /dev/zero | tr '\0' x""")
        run.Timeout = 5
        Assert.Equal(200000, run.RunAndWait().Length)
    End Sub

    <Fact>
    Public Sub LogEventsAreWrittenAndReadBack()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "Log_" & Guid.NewGuid.ToString("N") & ".crf")
        Try
            Dim log As New CRLogEventFunctions(path, 30)
            log.AddLogEvent("Load", CRLogEvent.LogEventTypes.Information, "started")
            log.AddLogEvent("Load", CRLogEvent.LogEventTypes.Error_Renamed, "bad value, row 7" & vbNewLine & "stopped")
            log.Cleanup()

            Dim reader As New CRLogEventFunctions(path, True)
            Assert.True(reader.LoadLogEventList())
            Dim events As CRLogEventCollection = reader.LogEvents
            reader.Cleanup()
            Assert.Equal(2, events.LogEventCount())
            Assert.Equal(CRLogEvent.LogEventTypes.Informational, events(0).LogEventType)
            Assert.Equal(CRLogEvent.LogEventTypes.Error, events(1).LogEventType)
            Assert.Equal("bad value, row 7" & vbNewLine & "stopped", events(1).LogEventMessage)
            Assert.Equal("Load", events(1).LogEventJobName)
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub LastLogHoldsThisProcessEvents()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "Log_" & Guid.NewGuid.ToString("N") & ".crf")
        Dim lastLog As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c) & "\LastLog.crf"
        Try
            Dim log As New CRLogEventFunctions(path, 30)
            log.AddLogEvent("Load", CRLogEvent.LogEventTypes.Information, "started")
            log.AddLogEvent("Load", CRLogEvent.LogEventTypes.Information, "finished")
            Assert.True(log.WriteLastLog())
            log.Cleanup()

            Dim reader As New CRLogEventFunctions(lastLog, True)
            Assert.True(reader.LoadLogEventList())
            Dim events As CRLogEventCollection = reader.LogEvents
            reader.Cleanup()
            Assert.Equal(2, events.LogEventCount())
            Assert.Equal("finished", events(1).LogEventMessage)
        Finally
            File.Delete(path)
            File.Delete(lastLog)
        End Try
    End Sub

    <Fact>
    Public Sub NewStatisticsEntryKeepsItsType()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "CRJobStatistics_" & Guid.NewGuid.ToString("N") & ".xml")
        Try
            Dim fns As New CRJobStatisticsFunctions(path, 30)
            Assert.True(fns.AddOrUpdateStatistics("Load", "Orders", "Table", CRJobStatistics.StatusTypes.Running, 500, Now))
            Dim dt As DataTable = New CRJobStatisticsFunctions(path, 30).GetDataTable()
            Assert.Equal(1, dt.Rows.Count)
            Assert.Equal("Table", dt.Rows(0)("JobObjType"))
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub PagingStaysWithinTheRows()
        Dim pm As New CRPagingMath(1000, 100)
        pm.PageForward()
        Assert.Equal(101L, pm.Start)
        Assert.Equal(200L, pm.End)
        pm.PageBack()
        pm.PageBack()
        Assert.Equal(1L, pm.Start)
        Assert.Equal(100L, pm.End)
        pm.PageEnd()
        Assert.Equal(1000L, pm.End)
        Assert.Equal(901L, pm.Start)

        ' A total that is at most one and a half pages is shown whole.
        Dim small As New CRPagingMath(140, 100)
        small.PageForward()
        Assert.Equal(1L, small.Start)
        Assert.Equal(140L, small.End)
    End Sub
End Class
