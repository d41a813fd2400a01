' Reads a job's record cache file in numbered blocks, and reports on or stops the job behind it
' through status, statistics and control files handled by the LanraTor job classes. A caller must
' set the public path fields before calling any method. Each method clears LastError on entry, and
' most failures end up as a message there rather than being thrown. Record positions come from the
' first line's length plus a two-byte terminator, so GetRecordLength feeds both ReadBlock and
' GetTotalNumRecords. All cache file opens go through GetFileHandle.
Imports System
Imports System.Threading
Imports System.IO

Public Class CRCacheWorker

    ''' <summary>
    ''' Path of the record cache file; GetFileHandle opens this path for every cache read.
    ''' </summary>
    Public JobCacheFile As String
    Public JobStatusFile As String
    Public JobStatisticsFile As String
    Public JobControlFile As String
    ''' <summary>
    ''' Holds a message instead of an exception when a step fails; because every method and helper
    ''' clears it on entry, read it right after the call of interest.
    ''' </summary>
    Public LastError As String = ""
    Public CacheJobName As String
    Public RecordBlockSize As Integer = 500
    ''' <summary>
    ''' Written only by GetTotalNumRecords, which zeroes it before counting.
    ''' </summary>
    Public CurrentNumRecords As Long

    ''' <summary>
    ''' Returns a copy of the last entry in the job status file, or Nothing when the file is
    ''' missing, cannot be loaded or lists no jobs.
    ''' </summary>
    Public Function GetCacheJobStatus() As LanraTor.LanraTor.CRJobStatus

        Dim Timeout As Integer
        Dim jsf As LanraTor.LanraTor.CRJobStatusFunctions
        Dim jscoll As LanraTor.LanraTor.CRJobStatusCollection
        Dim js As LanraTor.LanraTor.CRJobStatus
        Dim retjs As LanraTor.LanraTor.CRJobStatus
        Dim cfg As New BradaVex.CR.CRConfigFile

        ' MARCH 16, 2005 - Timeout minimum is 30 seconds instead
        ' of 10 seconds to account for high file read volumes
        ' due to side effects of file packaging.
        Timeout = cfg.ConfigSettings.ServerTimeout
        cfg.Cleanup()
        cfg = Nothing
        ' Configured values below 30 are raised, so a setting of 10 becomes 30 seconds.
        If Timeout < 30 Then Timeout = 30

        Try
            ' Get the correct job status from the job status file.
            Dim b As Boolean = True
            retjs = Nothing
            LastError = ""
            jsf = New LanraTor.LanraTor.CRJobStatusFunctions(JobStatusFile, Timeout)
            ' The load runs before the existence check, so a missing file is reported by the Else
            ' branch below and the load result only decides the locked case.
            b = jsf.LoadJobStatusList()            ' Load the current job status list
            If File.Exists(JobStatusFile) Then
                If b Then
                    jscoll = jsf.JobStatusCollection
                Else
                    LastError = "Job Status File does not exist or is currently locked by another process"
                    jscoll = Nothing
                End If
                If Not jscoll Is Nothing Then
                    ' Each pass replaces retjs, so after the loop it is a field-by-field copy of
                    ' the final entry, a new object rather than the collection's own.
                    For Each js In jscoll
                        retjs = New LanraTor.LanraTor.CRJobStatus
                        retjs.JobName = js.JobName
                        retjs.JobPath = js.JobPath
                        retjs.JobStatus = js.JobStatus
                        retjs.JobType = js.JobType
                        retjs.ProcessID = js.ProcessID
                        retjs.RunFromDate = js.RunFromDate
                        retjs.RunFromTime = js.RunFromTime
                        retjs.RunToDate = js.RunToDate
                        retjs.RunToTime = js.RunToTime
                    Next
                End If
            Else
                LastError = "Job Status File does not exist"
            End If
            jsf.Cleanup()
            jsf = Nothing
        Catch ex As Exception
            LastError = ex.Message
        End Try

        ' After an exception, retjs keeps whatever was copied before it and LastError holds the
        ' message.
        Return retjs
    End Function

    ''' <summary>
    ''' Follows the same pattern as GetCacheJobStatus over the statistics file, but returns a copy
    ''' of the last entry whose JobObj contains "Temporary Cache File", or Nothing if none does.
    ''' </summary>
    Public Function GetCacheJobStatistics() As LanraTor.LanraTor.CRJobStatistics

        Dim Timeout As Integer
        Dim jsf As LanraTor.LanraTor.CRJobStatisticsFunctions
        Dim jscoll As LanraTor.LanraTor.CRJobStatisticsCollection
        Dim js As LanraTor.LanraTor.CRJobStatistics
        Dim retjs As LanraTor.LanraTor.CRJobStatistics
        Dim cfg As New BradaVex.CR.CRConfigFile

        ' MARCH 16, 2005 - Timeout minimum is 30 seconds instead
        ' of 10 seconds to account for high file read volumes
        ' due to side effects of file packaging.
        Timeout = cfg.ConfigSettings.ServerTimeout
        cfg.Cleanup()
        cfg = Nothing
        If Timeout < 30 Then Timeout = 30

        Try
            ' Get the correct job statistics from the job statistics file.
            Dim b As Boolean = True
            retjs = Nothing
            LastError = ""
            jsf = New LanraTor.LanraTor.CRJobStatisticsFunctions(JobStatisticsFile, Timeout)
            b = jsf.LoadJobStatisticsList()       ' Load the current job statistics list
            If File.Exists(JobStatisticsFile) Then
                If b Then
                    jscoll = jsf.JobStatisticsCollection
                Else
                    LastError = "Job Statistics File does not exist or is currently locked by another process"
                    jscoll = Nothing
                End If
                If Not jscoll Is Nothing Then
                    For Each js In jscoll
                        ' InStr is 1-based and gives 0 when the text is absent, so > 0 means the
                        ' marker appears anywhere in JobObj.
                        If InStr(js.JobObj, "Temporary Cache File") > 0 Then
                            retjs = New LanraTor.LanraTor.CRJobStatistics
                            retjs.JobName = js.JobName
                            retjs.JobObj = js.JobObj
                            retjs.JobObjCurTime = js.JobObjCurTime
                            retjs.JobObjRecordCount = js.JobObjRecordCount
                            retjs.JobObjRecsPerSecond = js.JobObjRecsPerSecond
                            retjs.JobObjSecondsDiff = js.JobObjSecondsDiff
                            retjs.JobObjStartTime = js.JobObjStartTime
                            retjs.JobObjStatus = js.JobObjStatus
                            retjs.JobObjType = js.JobObjType
                        End If
                    Next
                End If
            Else
                LastError = "Job Statistics File does not exist"
            End If
            jsf.Cleanup()
            jsf = Nothing
        Catch ex As Exception
            LastError = ex.Message
        End Try

        Return retjs
    End Function

    ''' <summary>
    ''' Requests a stop through the control file, then polls the status. Returns True at once if the
    ''' job was not Active. Returns False if either file is missing, the status entry vanishes, or
    ''' the job stays Active through the wait.
    ''' </summary>
    Public Function StopCacheJob(ByVal Timeout As Integer) As Boolean

        Dim t As Integer
        Dim jc As LanraTor.LanraTor.CRJobControl
        Dim js As LanraTor.LanraTor.CRJobStatus
        Dim retcode As Boolean = False

        t = Timeout
        LastError = ""

        If File.Exists(JobControlFile) = False Then
            Return False
        End If

        If File.Exists(JobStatusFile) = False Then
            Return False
        End If

        Try

            ' A Nothing status makes the JobStatus access raise; the Catch records it and the
            ' method returns False.
            js = GetCacheJobStatus()
            If js.JobStatus <> LanraTor.LanraTor.CRJobStatus.StatusTypes.Active Then
                Return True
            End If

            ' Set the job control flag to stop
            jc = New LanraTor.LanraTor.CRJobControl(JobControlFile, t)
            If Not jc Is Nothing Then
                ' Writing flag 0 to the control file is the stop request this method sends.
                jc.SetFlag(0)
                jc.CleanUp()
            End If
            jc = Nothing

            ' Wait for max Timeout seconds and validate the job has stopped
            For i As Integer = 0 To t
                js = Nothing
                js = GetCacheJobStatus()
                ' A missing status entry ends the wait with retcode still False.
                If js Is Nothing Then Exit For
                If js.JobStatus <> LanraTor.LanraTor.CRJobStatus.StatusTypes.Active Then
                    retcode = True
                    Exit For
                End If
                Thread.Sleep(1000)
            Next

        Catch ex As Exception
            LastError = ex.Message
        Finally
            ' jc is already Nothing on the normal path; this releases the control file only if an
            ' exception struck before the earlier CleanUp.
            If Not jc Is Nothing Then
                jc.CleanUp()
                jc = Nothing
            End If
            If Not js Is Nothing Then js = Nothing
        End Try

        Return retcode
    End Function

    ''' <summary>
    ''' Returns the character count of the cache file's first line, without its terminator, or 0
    ''' when the file is empty or cannot be opened; every record is taken to have this length.
    ''' </summary>
    Private Function GetRecordLength() As Long

        Dim s As String
        Dim fs As FileStream
        Dim sr As StreamReader
        Dim l As Long = 0

        s = ""
        LastError = ""
        Try
            fs = GetFileHandle(FileMode.Open, FileAccess.ReadWrite)
            If Not fs Is Nothing Then
                sr = New StreamReader(fs)
                If Not sr Is Nothing Then
                    ' Peek returns -1 at end of stream, so an empty file leaves l at 0.
                    If sr.Peek > -1 Then
                        s = sr.ReadLine()
                        l = s.Length
                    End If
                End If
            End If
        Catch ex As Exception
            LastError = ex.Message
        Finally
            ' Closing the reader also closes fs beneath it; the second Close on fs is harmless.
            If Not sr Is Nothing Then
                sr.Close()
                sr = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

        Return l

    End Function

    ''' <summary>
    ''' Returns records lFrom through lTo, 1-based and inclusive, as raw bytes in a MemoryStream,
    ''' and also copies them to CACHEDUMP.TXT in the application's base folder.
    ''' </summary>
    Public Function ReadBlock(ByVal lFrom As Long, ByVal lTo As Long) As MemoryStream

        Dim fs As FileStream
        Dim ms As MemoryStream
        Dim s As String = ""
        Dim reclen As Long = 0
        Dim offset As Long
        Dim readsizebytes As Long
        Dim readbuf() As Byte

        LastError = ""
        Try
            If lFrom <= 0 Then lFrom = 1
            reclen = GetRecordLength()
            ' The two added bytes account for the CR LF pair that ends each line.
            reclen = reclen + 2
            offset = (lFrom - 1) * reclen
            ' Example: a 98-character first line gives reclen 100; lFrom 3 and lTo 5 then give
            ' offset 200 and readsizebytes 500 - 2 - 200 = 298, three records without the
            ' terminator after the last.
            readsizebytes = ((lTo * reclen) - 2) - offset
            fs = GetFileHandle(FileMode.Open, FileAccess.ReadWrite)
            If Not fs Is Nothing Then
                Dim fslen As Long
                fslen = fs.Length
                ' Limits the read to the bytes left after offset: a 450-byte file with offset 200
                ' reads 250 instead of 298; an offset past the end goes negative and is zeroed
                ' next.
                If (fslen - offset) < readsizebytes Then readsizebytes = (fslen - offset)
                If readsizebytes < 0 Then readsizebytes = 0
                fs.Position = offset
                ' With readsizebytes 0 the upper bound is -1, which VB.NET accepts as an empty
                ' array.
                ReDim readbuf(readsizebytes - 1)
                fs.Read(readbuf, 0, readsizebytes)
                ms = New MemoryStream(readsizebytes)
                ' After Write the stream's Position sits at its end, so a caller must rewind it
                ' before reading.
                ms.Write(readbuf, 0, readbuf.Length)
            Else
                ms = Nothing
            End If
        Catch ex As Exception
            LastError = ex.Message
        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

        Dim logpath As String = AppDomain.CurrentDomain.BaseDirectory
        ' The dump goes to CACHEDUMP.TXT in the application's base directory, adding a trailing
        ' backslash if the path lacks one.
        If logpath.Chars(logpath.Length - 1) <> "\" Then logpath = logpath + "\"
        If Not (ms Is Nothing) Then
            Dim fs1 As FileStream
            ' Errors while dumping are caught with no handling, so they change neither the
            ' returned stream nor LastError.
            Try
                ' Any old dump is deleted first because FileMode.CreateNew fails when the file
                ' already exists.
                If File.Exists(logpath + "CACHEDUMP.TXT") Then File.Delete(logpath + "CACHEDUMP.TXT")
                fs1 = New FileStream(logpath + "CACHEDUMP.TXT", FileMode.CreateNew)
                If Not fs1 Is Nothing Then
                    ' WriteTo copies the whole buffer whatever the Position is, so the dump
                    ' matches the returned bytes.
                    ms.WriteTo(fs1)
                    fs1.Flush()
                    fs1.Close()
                    fs1 = Nothing
                End If
            Catch
            Finally
                If Not fs1 Is Nothing Then
                    fs1.Close()
                    fs1 = Nothing
                End If
            End Try
        Else
            'ms Is Nothing So Write stmt to File
            Dim fs2 As FileStream
            Dim sw As StreamWriter
            Try
                If File.Exists(logpath + "CACHEDUMP.TXT") Then File.Delete(logpath + "CACHEDUMP.TXT")
                fs2 = New FileStream(logpath + "CACHEDUMP.TXT", FileMode.CreateNew)
                If Not fs2 Is Nothing Then
                    sw = New StreamWriter(fs2)
                    ' When ms is Nothing, for example because the cache file could not be opened,
                    ' the dump holds only this marker line.
                    sw.WriteLine("MemoryStream Is Nothing")
                    sw.Flush()
                    sw.Close()
                    fs2.Flush()
                    fs2.Close()
                End If
                fs2 = Nothing
            Catch
            Finally
                If Not fs2 Is Nothing Then
                    fs2.Close()
                    fs2 = Nothing
                End If
                If Not sw Is Nothing Then
                    sw.Close()
                    sw = Nothing
                End If
            End Try
        End If

        Return ms

    End Function

    ''' <summary>
    ''' Counts records as file length over record length, both returning the count and storing it in
    ''' CurrentNumRecords.
    ''' </summary>
    Public Function GetTotalNumRecords() As Long

        Dim fs As FileStream
        Dim retnumrecs As Long = 0
        Dim reclen As Long = 0

        ' Zeroed first so that a failure or an empty file leaves 0 rather than an earlier count.
        CurrentNumRecords = retnumrecs
        LastError = ""
        Try
            reclen = GetRecordLength()
            reclen = reclen + 2
            fs = GetFileHandle(FileMode.Open, FileAccess.ReadWrite)
            If Not fs Is Nothing Then
                If fs.Length > 0 And reclen > 0 Then
                    ' Adding 2 supplies the terminator the last line may lack: three 98-character
                    ' lines make 298 bytes, and (298 + 2) / 100 = 3; with a trailing terminator
                    ' 302 / 100 = 3.02, which CLng rounds to 3.
                    retnumrecs = CLng((fs.Length + 2) / reclen)
                    CurrentNumRecords = retnumrecs
                End If
            End If
        Catch ex As Exception
            LastError = ex.Message
        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

        Return retnumrecs
    End Function

    ''' <summary>
    ''' Opens the cache file with FileShare.ReadWrite so the open still succeeds while another
    ''' process holds the file for reading or writing; returns Nothing and sets LastError on
    ''' failure.
    ''' </summary>
    Private Function GetFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As FileStream

        Dim fs As FileStream

        LastError = ""
        Try
            fs = New FileStream(JobCacheFile, fm, fa, FileShare.ReadWrite)
        Catch ex As Exception
            LastError = ex.Message
            fs = Nothing
        Finally
        End Try

        Return fs

    End Function

End Class
