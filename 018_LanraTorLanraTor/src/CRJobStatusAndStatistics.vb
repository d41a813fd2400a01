' Tracks job status records and per-job-object run statistics, and keeps the statistics in an XML
' file shared between processes. CRJobStatisticsFunctions reads that file under an exclusive lock
' into m_JobStatistics and merges new figures into it, working out elapsed seconds and records per
' second. It then writes the whole collection back, holding the handle in infile_stream from read
' to write, and Cleanup closes that handle. The XmlAttribute fields drive the XmlSerializer file
' format. The ISerializable members form a separate path in which each field has its own fallback
' value.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.IO
<Serializable()> _
Public Class CRJobStatus
    Implements ISerializable

    ''' <summary>
    ''' Sequence, Normal and Schedule are equal to Batch or Job, so comparisons cannot tell them
    ''' apart; only 0, 1 and 2 are distinct values.
    ''' </summary>
    Enum JobTypes
        Job = 0
        Batch = 1
        ' Names other parts use: a sequence is a batch; normal and scheduled runs are jobs.
        Sequence = Batch
        Normal = Job
        Schedule = Job
        TriggerJob = 2
    End Enum

    ''' <summary>
    ''' Only 0 to 7 are distinct values. Stalled (6) and Initializing (7) are outside the six that
    ''' the deserializing constructor keeps, so they read back as Ready.
    ''' </summary>
    Enum StatusTypes
        Finished = 0
        Running = 1
        Aborted = 2
        Stopped = 3
        Ready = 4
        NotCompiled = 5
        ' Names other parts use for the same states. ToString gives one of the names of a value;
        ' in this order it gives "Running" for Running (job validation compares that text).
        Canceled = Stopped
        Active = Running
        Failed = Aborted
        Complete = Finished
        Never_Started = NotCompiled
        NotRun = NotCompiled
        Initializing = 7
        JOB_RUNNING = Running
        Idle = Ready
        Processing = Running
        Queued = Ready
        Stalled = 6
        [Error] = Aborted
    End Enum

    ''' <summary>
    ''' XmlSerializer writes these public fields as attributes. Dates and times are plain strings
    ''' and are never parsed or checked here.
    ''' </summary>
    <XmlAttribute("JobName")> Public JobName As String
    <XmlAttribute("JobType")> Public JobType As JobTypes
    <XmlAttribute("JobStatus")> Public JobStatus As StatusTypes
    <XmlAttribute("RunFromDate")> Public RunFromDate As String
    <XmlAttribute("RunFromTime")> Public RunFromTime As String
    <XmlAttribute("RunToDate")> Public RunToDate As String
    <XmlAttribute("RunToTime")> Public RunToTime As String
    <XmlAttribute("JobPath")> Public JobPath As String
    <XmlAttribute("ProcessID")> Public ProcessID As String

    ''' <summary>
    ''' A new record gets empty strings, NotCompiled and ProcessID "0". A deserialized record whose
    ''' entries are missing gets Nothing strings instead, so the two are not interchangeable when
    ''' compared with "".
    ''' </summary>
    Public Sub New()
        ' This must be here so this class is recreated correctly
        JobName = ""
        JobType = JobTypes.Job
        JobStatus = StatusTypes.NotCompiled
        RunFromDate = ""
        RunToDate = ""
        RunFromTime = ""
        RunToTime = ""
        JobPath = ""
        ProcessID = "0"
    End Sub

    'This is needed for the ISerializable interface, and serializing to a SPContext
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            JobName = info.GetValue("JobName", GetType(String))
        Catch ex As Exception
            JobName = Nothing
        End Try

        Try
            ' Stored values 0, 1 and 2 are kept and any other integer becomes Job; for example a
            ' stored 5 reads back as Job, as does a missing entry.
            Select Case CInt(info.GetValue("JobType", GetType(Integer)))
                Case JobTypes.Job
                    JobType = JobTypes.Job
                Case JobTypes.Batch
                    JobType = JobTypes.Batch
                Case JobTypes.TriggerJob
                    JobType = JobTypes.TriggerJob
                Case Else
                    JobType = JobTypes.Job
            End Select
        Catch ex As Exception
            JobType = JobTypes.Job
        End Try

        Try
            ' Numbers 0 to 5 are kept and any other, such as 6 or 7, becomes Ready. A missing or
            ' unreadable entry becomes Finished instead, so the two fallbacks differ.
            Select Case CInt(info.GetValue("JobStatus", GetType(Integer)))
                Case StatusTypes.Finished
                    JobStatus = StatusTypes.Finished
                Case StatusTypes.Running
                    JobStatus = StatusTypes.Running
                Case StatusTypes.Aborted
                    JobStatus = StatusTypes.Aborted
                Case StatusTypes.Stopped
                    JobStatus = StatusTypes.Stopped
                Case StatusTypes.Ready
                    JobStatus = StatusTypes.Ready
                Case StatusTypes.NotCompiled
                    JobStatus = StatusTypes.NotCompiled
                Case Else
                    JobStatus = StatusTypes.Ready
            End Select
        Catch ex As Exception
            JobStatus = StatusTypes.Finished
        End Try

        Try
            RunFromDate = info.GetValue("RunFromDate", GetType(String))
        Catch ex As Exception
            RunFromDate = Nothing
        End Try

        Try
            RunFromTime = info.GetValue("RunFromTime", GetType(String))
        Catch ex As Exception
            RunFromTime = Nothing
        End Try

        Try
            RunToDate = info.GetValue("RunToDate", GetType(String))
        Catch ex As Exception
            RunToDate = Nothing
        End Try

        Try
            RunToTime = info.GetValue("RunToTime", GetType(String))
        Catch ex As Exception
            RunToTime = Nothing
        End Try

        Try
            JobPath = info.GetValue("JobPath", GetType(String))
        Catch ex As Exception
            JobPath = Nothing
        End Try

        Try
            ProcessID = info.GetValue("ProcessID", GetType(String))
        Catch ex As Exception
            ProcessID = Nothing
        End Try
    End Sub

    'This is needed for the ISerializable interface
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' The enums are written as Integer so that the CInt reads in the constructor above match.
        ' The key names must stay identical on both sides.
        info.AddValue("JobName", JobName)
        info.AddValue("JobType", CInt(JobType))
        info.AddValue("JobStatus", CInt(JobStatus))
        info.AddValue("RunFromDate", RunFromDate)
        info.AddValue("RunFromTime", RunFromTime)
        info.AddValue("RunToDate", RunToDate)
        info.AddValue("RunToTime", RunToTime)
        info.AddValue("JobPath", JobPath)
        info.AddValue("ProcessID", ProcessID)
    End Sub

End Class

''' <summary>
''' This is a typed wrapper over InnerList with no duplicate check, so two entries may share a
''' JobName.
''' </summary>
<Serializable(), XmlInclude(GetType(CRJobStatus))> _
Public Class CRJobStatusCollection
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' CType throws InvalidCastException for anything that is not a CRJobStatus, before the list
    ''' changes. Unlike the typed overload, it returns nothing.
    ''' </summary>
    Public Sub Add(ByVal Value As Object)
        InnerList.Add(CType(Value, CRJobStatus))
    End Sub

    Public Function Add(ByVal Value As CRJobStatus) As CRJobStatus
        InnerList.Add(Value)
        Return Value
    End Function

    ''' <summary>
    ''' This gives the same number as the Count that CollectionBase exposes.
    ''' </summary>
    Public Function LogEventCount() As Integer
        Return InnerList.Count
    End Function

    Default Public Property Item(ByVal idx As Integer) As CRJobStatus
        Get
            Return CType(InnerList.Item(idx), CRJobStatus)
        End Get
        Set(ByVal Value As CRJobStatus)
            InnerList.Item(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' ArrayList.IndexOf uses Equals, which CRJobStatus does not override, so this matches the same
    ''' object only. For an object not in the list pos is -1 and InnerList.Item(-1) throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function ItemData(ByVal le As CRJobStatus) As CRJobStatus
        Dim pos As Integer = InnerList.IndexOf(le)
        Return CType(InnerList.Item(pos), CRJobStatus)
    End Function

    ''' <summary>
    ''' With no match, the returned record carries only the name and defaults and is not added to
    ''' the list, so changes to it are lost unless the caller adds it.
    ''' </summary>
    Public Function ItemData(ByVal JobName As String) As CRJobStatus
        Dim js As CRJobStatus
        Dim pos As Integer = Me.IndexOf(JobName)
        If pos >= 0 Then Return CType(InnerList.Item(pos), CRJobStatus)

        js = New CRJobStatus
        js.JobName = JobName
        Return js
    End Function

    Public Function IndexOf(ByVal le As CRJobStatus) As Integer
        Return InnerList.IndexOf(le)
    End Function

    ''' <summary>
    ''' The loop never exits early, so with duplicate names the index of the last match is returned.
    ''' VB string = treats Nothing and "" as equal, so searching "" finds a record whose JobName is
    ''' Nothing.
    ''' </summary>
    Public Function IndexOf(ByVal Index As String) As Integer
        Dim le As CRJobStatus
        Dim i As Integer = -1

        For Each le In InnerList
            If le.JobName = Index Then
                i = InnerList.IndexOf(le)
            End If
        Next
        Return i
    End Function

    ''' <summary>
    ''' ArrayList.Remove drops the first element equal to le and leaves the list unchanged when
    ''' there is none.
    ''' </summary>
    Public Sub Remove(ByVal le As CRJobStatus)
        InnerList.Remove(le)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        ' Remove the entry at the requested index if there is one.
        Dim jc As CRJobStatus
        ' InnerList(Index) throws ArgumentOutOfRangeException for an index outside 0 to Count-1.
        ' The Nothing check only skips a slot that holds Nothing.
        jc = CType(InnerList(Index), CRJobStatus)
        If Not jc Is Nothing Then
            ' Removal is by reference, not RemoveAt, so if the same object sits in the list twice
            ' the first occurrence goes, which may be at an earlier index than Index.
            InnerList.Remove(jc)
        End If
    End Sub

End Class

''' <summary>
''' Each public update loads, merges, writes and then sets m_JobStatistics back to Nothing. Only
''' LoadJobStatisticsList, called directly, leaves a collection and possibly an open handle behind.
''' </summary>
Public Class CRJobStatisticsFunctions

    Private m_Filename As String
    Private m_JobStatistics As CRJobStatisticsCollection
    Private m_FileTimeout As Integer
    Private m_UpdateStartTime As Boolean
    ''' <summary>
    ''' This is the one handle to the file. GetLockedFileHandle opens it with FileShare.None and
    ''' only Cleanup closes it. After a successful LoadJobStatisticsList it stays open, so other
    ''' openers wait until Cleanup runs.
    ''' </summary>
    Private infile_stream As FileStream

    Sub New(ByVal filename As String, ByVal FileTimeout As Integer)
        m_Filename = filename
        m_JobStatistics = Nothing
        m_UpdateStartTime = True

        'Make sure that we have a directory to add messages to.
        'Do all of this in a try block by itself so any exceptions are trapped not to
        'affect the compile
        Try
            Dim sLogPath As String
            ' For a bare name such as "stats.xml" the path is empty and CreateDirectory throws.
            ' The empty Catch absorbs this and the file is then opened relative to the current
            ' directory.
            sLogPath = ExtractLogPath(filename)
            If Not System.IO.Directory.Exists(sLogPath) Then
                System.IO.Directory.CreateDirectory(sLogPath)
            End If
        Catch
        End Try

        ' The value is the number of one-second retries in GetLockedFileHandle. It is clamped to
        ' at least 30: 10 becomes 30, while 45 stays 45.
        If FileTimeout < 30 Then m_FileTimeout = 30 Else m_FileTimeout = FileTimeout
    End Sub

    Sub Cleanup()
        If Not infile_stream Is Nothing Then
            infile_stream.Close()
            infile_stream = Nothing
        End If
    End Sub

    ReadOnly Property Filename() As String
        Get
            Return m_Filename
        End Get
    End Property

    ReadOnly Property FileTimeout() As Integer
        Get
            Return m_FileTimeout
        End Get
    End Property

    ''' <summary>
    ''' When True, which is the default, an existing entry's start time is overwritten on every
    ''' update, so elapsed seconds count from the latest start rather than the first.
    ''' </summary>
    Property UpdateStartTime() As Boolean
        Get
            Return m_UpdateStartTime
        End Get
        Set(ByVal Value As Boolean)
            m_UpdateStartTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Load, clear and both updates replace or clear m_JobStatistics, so a collection set here is
    ''' lost at the next such call.
    ''' </summary>
    Property JobStatisticsCollection() As CRJobStatisticsCollection
        Get
            Return m_JobStatistics
        End Get
        Set(ByVal Value As CRJobStatisticsCollection)
            m_JobStatistics = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the text before the last backslash or slash, e.g. "C:\Logs\stats.xml" gives
    ''' "C:\Logs"; with neither, iPos stays 0 and the result is empty. An
    ''' exception, such as on a Nothing name, also yields an empty string.
    ''' </summary>
    Private Function ExtractLogPath(ByVal FullFileName As String) As String
        Dim sPath As String
        Dim iPos As Integer

        Try
            sPath = FullFileName
            For i As Integer = sPath.Length - 1 To 0 Step -1
                If sPath.Chars(i) = "\" Or sPath.Chars(i) = "/" Then
                    iPos = i
                    Exit For
                End If
            Next
            sPath = FullFileName.Substring(0, iPos)
        Catch ex As Exception
            sPath = ""
        Finally
        End Try
        Return sPath
    End Function

    ''' <summary>
    ''' The file is replaced with a collection holding one default CRJobStatistics, not an empty
    ''' one. Nothing is loaded first, so WriteJobStatisticsFile opens with FileMode.Create and
    ''' truncates. The result is that of the write, or False on an exception.
    ''' </summary>
    Public Function ClearStatistics() As Boolean
        ClearStatistics = True
        Try
            m_JobStatistics = New CRJobStatisticsCollection
            Dim js As New CRJobStatistics
            m_JobStatistics.Add(js)

            'Write out this statistics files
            ClearStatistics = WriteJobStatisticsFile()
            m_JobStatistics = Nothing

        Catch ex As Exception
            ClearStatistics = False
        Finally
            Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' A Nothing argument returns True without touching the file. Entries are matched to stored
    ''' ones by the JobName and JobObj pair. False means the lock could not be had within the
    ''' timeout, the file could not be read, or the write failed.
    ''' </summary>
    Public Function AddOrUpdateStatistics(ByVal jc As CRJobStatisticsCollection) As Boolean
        Dim ts As TimeSpan
        Dim iSecondsDiff As Long
        Dim iRecsPerSecond As Long

        If jc Is Nothing Then Return True

        'Get the current contents of the latest execution statistics
        If File.Exists(m_Filename) Then
            ' A file that exists but is locked past the timeout, empty or malformed makes the load
            ' fail, and the method returns before anything is written.
            If Not LoadJobStatisticsList() Then Return False
        Else
            m_JobStatistics = New CRJobStatisticsCollection
        End If

        Dim iPos As Integer = -1
        If Not m_JobStatistics Is Nothing Then
            Dim js As CRJobStatistics
            For Each js In jc
                iPos = m_JobStatistics.IndexOf(js.JobName, js.JobObj)
                If iPos >= 0 Then
                    m_JobStatistics(iPos).JobName = js.JobName
                    m_JobStatistics(iPos).JobObj = js.JobObj
                    m_JobStatistics(iPos).JobObjType = js.JobObjType
                    m_JobStatistics(iPos).JobObjStatus = js.JobObjStatus
                    m_JobStatistics(iPos).JobObjRecordCount = js.JobObjRecordCount
                    m_JobStatistics(iPos).JobObjCurTime = js.JobObjCurTime
                    ' With UpdateStartTime False, the stored start time is kept and elapsed time
                    ' runs from it.
                    If m_UpdateStartTime Then
                        m_JobStatistics(iPos).JobObjStartTime = js.JobObjStartTime
                    End If
                    iRecsPerSecond = js.JobObjRecordCount
                    ' For example, start 10:00:00, current 10:00:30 and 1000 records give 30
                    ' seconds and CLng(33.3) = 33 records per second. VB "/" is floating division
                    ' and CLng rounds half to even, so 1000 records over 400 seconds give 2.
                    ts = js.JobObjCurTime.Subtract(m_JobStatistics(iPos).JobObjStartTime)
                    iSecondsDiff = CLng(ts.TotalSeconds)
                    If iSecondsDiff > 0 Then
                        iRecsPerSecond = CLng(js.JobObjRecordCount / iSecondsDiff)
                    Else
                        ' Zero or negative seconds, such as a current time before the start or
                        ' under half a second elapsed, store the raw count as the rate.
                        iRecsPerSecond = js.JobObjRecordCount
                    End If
                    m_JobStatistics(iPos).JobObjSecondsDiff = iSecondsDiff
                    m_JobStatistics(iPos).JobObjRecsPerSecond = iRecsPerSecond
                Else
                    iRecsPerSecond = js.JobObjRecordCount
                    ts = js.JobObjCurTime.Subtract(js.JobObjStartTime)
                    iSecondsDiff = CLng(ts.TotalSeconds)
                    If iSecondsDiff > 0 Then
                        iRecsPerSecond = CLng(js.JobObjRecordCount / iSecondsDiff)
                    Else
                        iRecsPerSecond = js.JobObjRecordCount
                    End If
                    ' For a new entry the figures are set on the caller's own js object before it
                    ' is added.
                    js.JobObjSecondsDiff = iSecondsDiff
                    js.JobObjRecsPerSecond = iRecsPerSecond
                    m_JobStatistics.Add(js)
                End If
            Next
            'Write out this statistics files
            Dim bWritten As Boolean = WriteJobStatisticsFile()
            ' The collection is cleared whether or not the write worked. WriteJobStatisticsFile
            ' has already closed the stream, so the early False return leaves no handle open.
            m_JobStatistics = Nothing
            If Not bWritten Then Return False
        End If

        Cleanup()
        Return True
    End Function

    ''' <summary>
    ''' This does the same merge for a single entry built from the arguments, except that the start
    ''' time always comes from Now rather than from the caller.
    ''' </summary>
    Public Function AddOrUpdateStatistics(ByVal JobName As String, ByVal JobObj As String, ByVal JobObjType As String, ByVal JobObjStatus As CRJobStatistics.StatusTypes, ByVal JobObjRecordCount As Long, ByVal JobObjCurTime As DateTime) As Boolean
        Dim iSecondsDiff As Long
        Dim iRecsPerSecond As Long

        'Get the current contents of the latest execution statistics
        If File.Exists(m_Filename) Then
            If Not LoadJobStatisticsList() Then Return False
        Else
            m_JobStatistics = New CRJobStatisticsCollection
        End If

        Dim iPos As Integer = -1
        Dim js As CRJobStatistics
        If Not m_JobStatistics Is Nothing Then
            iPos = m_JobStatistics.IndexOf(JobName, JobObj)
            If iPos >= 0 Then
                m_JobStatistics(iPos).JobName = JobName
                m_JobStatistics(iPos).JobObj = JobObj
                m_JobStatistics(iPos).JobObjType = JobObjType
                m_JobStatistics(iPos).JobObjStatus = JobObjStatus
                m_JobStatistics(iPos).JobObjRecordCount = JobObjRecordCount
                m_JobStatistics(iPos).JobObjCurTime = JobObjCurTime
                If m_UpdateStartTime Then
                    ' If the caller also passes Now as JobObjCurTime, the difference is under a
                    ' second, CLng gives 0, and the stored rate equals the record count.
                    m_JobStatistics(iPos).JobObjStartTime = Now
                End If
                iRecsPerSecond = JobObjRecordCount
                ' With UpdateStartTime False, a first call at 09:00:00 and a later call with a
                ' current time of 09:10:00 and 6000 records give 600 seconds and 10 records per
                ' second.
                iSecondsDiff = CLng(JobObjCurTime.Subtract(m_JobStatistics(iPos).JobObjStartTime).TotalSeconds)
                If iSecondsDiff > 0 Then
                    iRecsPerSecond = CLng(JobObjRecordCount / iSecondsDiff)
                Else
                    iRecsPerSecond = JobObjRecordCount
                End If
                m_JobStatistics(iPos).JobObjSecondsDiff = iSecondsDiff
                m_JobStatistics(iPos).JobObjRecsPerSecond = iRecsPerSecond
            Else
                js = New CRJobStatistics
                js.JobName = JobName
                js.JobObj = JobObj
                js.JobObjType = JobObjType
                ' The start time comes from Now, so the elapsed seconds run from this call to
                ' the caller's current time.
                js.JobObjCurTime = JobObjCurTime
                js.JobObjRecordCount = JobObjRecordCount
                js.JobObjStartTime = Now
                js.JobObjStatus = JobObjStatus
                iRecsPerSecond = js.JobObjRecordCount
                iSecondsDiff = CLng(js.JobObjCurTime.Subtract(js.JobObjStartTime).TotalSeconds)
                If iSecondsDiff > 0 Then
                    iRecsPerSecond = CLng(js.JobObjRecordCount / iSecondsDiff)
                Else
                    iRecsPerSecond = js.JobObjRecordCount
                End If
                js.JobObjSecondsDiff = iSecondsDiff
                js.JobObjRecsPerSecond = iRecsPerSecond
                m_JobStatistics.Add(js)
            End If
            'Write out this statistics files
            Dim bWritten As Boolean = WriteJobStatisticsFile()
            m_JobStatistics = Nothing
            If Not bWritten Then Return False
        End If

        Cleanup()
        Return True
    End Function

    ''' <summary>
    ''' The whole file is deserialized through an exclusive ReadWrite handle, which stays open on
    ''' success so a following WriteJobStatisticsFile writes under the same lock. The result is True
    ''' exactly when m_JobStatistics ends up set.
    ''' </summary>
    Public Function LoadJobStatisticsList() As Boolean
        Dim bResult As Boolean = True
        ' Clearing first means a failed load never leaves an earlier collection behind for a later
        ' write to save.
        m_JobStatistics = Nothing

        Cleanup()
        Try
            'Attempt to get a file handle - it won't happen if another is being processed
            If GetLockedFileHandle(FileMode.Open, FileAccess.ReadWrite) Then
                If Not infile_stream Is Nothing Then
                    Dim ser As New XmlSerializer(GetType(CRJobStatisticsCollection))
                    ' An empty file makes Deserialize throw InvalidOperationException, which is
                    ' handled by the Catch below.
                    m_JobStatistics = CType(ser.Deserialize(infile_stream), CRJobStatisticsCollection)
                    bResult = True
                Else
                    bResult = False
                End If
            End If
        Catch ex As Exception
            bResult = False
            m_JobStatistics = Nothing
            Cleanup()
        Finally
            ' The result is decided here from m_JobStatistics alone, and the handle is closed
            ' whenever nothing was loaded.
            If m_JobStatistics Is Nothing Then
                bResult = False
                Cleanup()
            Else
                bResult = True
            End If
        End Try
        Return bResult
    End Function

    Private Function WriteJobStatisticsFile() As Boolean
        Dim bResult As Boolean = False

        Try
            ' A handle left open by LoadJobStatisticsList is kept and emptied, so the lock held
            ' since the read is not released before the write. Otherwise FileMode.Create
            ' truncates an existing file. Either way the whole collection in m_JobStatistics
            ' replaces the previous contents.
            Dim bOpen As Boolean = Not infile_stream Is Nothing AndAlso infile_stream.CanWrite
            If bOpen Then
                infile_stream.SetLength(0)
                infile_stream.Position = 0
            Else
                Cleanup()
                ' FileMode.Create makes the file when it is absent, but its directory must exist,
                ' which the constructor tries to ensure.
                bOpen = GetLockedFileHandle(FileMode.Create, FileAccess.Write)
            End If
            If bOpen Then
                Dim ser As New XmlSerializer(GetType(CRJobStatisticsCollection))
                ser.Serialize(infile_stream, m_JobStatistics)
                bResult = True
            Else
                bResult = False
            End If
        Catch ex As Exception
            bResult = False
        Finally
            ' The stream is closed after every write, successful or not, so no lock remains once
            ' this returns.
            Cleanup()
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Any exception, whether a held lock, a missing file with FileMode.Open or denied access,
    ''' costs a one-second sleep. Attempts rises after each failure and the loop ends once it
    ''' exceeds m_FileTimeout. With a timeout of 30 that gives 31 tries and about 31 seconds before
    ''' False.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
        Dim Keep As Boolean = True
        Dim Attempts As Integer
        Dim FileHandleOK As Boolean

        FileHandleOK = False

        Attempts = 0
        While Keep
            Try
                ' FileShare.None keeps every other stream, in this process or another, off the
                ' file while this handle exists; that is the lock the retries wait for. The
                ' assignment replaces infile_stream, so callers call Cleanup first.
                infile_stream = New FileStream(m_Filename, fm, fa, FileShare.None)
                FileHandleOK = True
                Keep = False
            Catch ex As Exception
                infile_stream = Nothing
                Keep = True
            Finally
                If Not FileHandleOK Then
                    Attempts += 1
                    System.Threading.Thread.Sleep(1000)
                    If Attempts > m_FileTimeout Then Keep = False
                Else
                    Keep = False
                End If
            End Try
        End While
        If infile_stream Is Nothing Then FileHandleOK = False

        Return FileHandleOK
    End Function

    ''' <summary>
    ''' DataColumn defaults to String, so every value is stored as text, and the times use the
    ''' current culture's format. A failed load returns the columns with no rows.
    ''' </summary>
    Function GetDataTable() As DataTable
        Dim dr As DataRow
        Dim dt As DataTable

        'First, construct a DataTable to hold the job statistics
        dt = New DataTable("JobStatistics")
        dt.Columns.Add(New DataColumn("JobName"))
        dt.Columns.Add(New DataColumn("JobObj"))
        dt.Columns.Add(New DataColumn("JobObjType"))
        dt.Columns.Add(New DataColumn("JobObjStatus"))
        dt.Columns.Add(New DataColumn("JobObjRecordCount"))
        dt.Columns.Add(New DataColumn("JobObjStartTime"))
        dt.Columns.Add(New DataColumn("JobObjCurTime"))
        dt.Columns.Add(New DataColumn("JobObjSecondsDiff"))
        dt.Columns.Add(New DataColumn("JobObjRecsPerSecond"))

        If Not LoadJobStatisticsList() Then
            Return dt
        End If
        ' The lock is released right after loading, before the rows are built, because the rows
        ' only read m_JobStatistics.
        Cleanup()

        If Not m_JobStatistics Is Nothing Then
            For Each js As CRJobStatistics In m_JobStatistics
                dr = dt.NewRow
                dr("JobName") = js.JobName
                dr("JobObj") = js.JobObj
                dr("JobObjType") = js.JobObjType.ToString
                dr("JobObjStatus") = js.JobObjStatus
                dr("JobObjRecordCount") = js.JobObjRecordCount
                dr("JobObjStartTime") = js.JobObjStartTime.ToString
                dr("JobObjCurTime") = js.JobObjCurTime.ToString
                dr("JobObjSecondsDiff") = js.JobObjSecondsDiff
                dr("JobObjRecsPerSecond") = js.JobObjRecsPerSecond
                dt.Rows.Add(dr)
            Next
        End If

        Return dt
    End Function
End Class

''' <summary>
''' Each entry holds figures for one job object, looked up by the JobName and JobObj pair.
''' </summary>
<Serializable()> _
Public Class CRJobStatistics
    Implements ISerializable

    ''' <summary>
    ''' Only 0 to 5 are distinct values; notstarted, errored, completed and partial share the
    ''' numbers of Ready, Aborted, Finished and Stopped.
    ''' </summary>
    Enum StatusTypes
        Finished = 0
        Running = 1
        Aborted = 2
        Stopped = 3
        Ready = 4
        NotCompiled = 5
        ' Names the job monitor uses.
        notstarted = Ready
        errored = Aborted
        completed = Finished
        [partial] = Stopped
    End Enum

    <XmlAttribute("JobName")> Public JobName As String
    <XmlAttribute("JobObj")> Public JobObj As String
    <XmlAttribute("JobObjType")> Public JobObjType As String
    <XmlAttribute("JobObjStatus")> Public JobObjStatus As StatusTypes
    <XmlAttribute("JobObjRecordCount")> Public JobObjRecordCount As Long
    <XmlAttribute("JobObjStartTime")> Public JobObjStartTime As DateTime
    <XmlAttribute("JobObjCurTime")> Public JobObjCurTime As DateTime
    <XmlAttribute("JobObjSecondsDiff")> Public JobObjSecondsDiff As Long
    <XmlAttribute("JobObjRecsPerSecond")> Public JobObjRecsPerSecond As Long

    ''' <summary>
    ''' Strings stay Nothing, times DateTime.MinValue and numbers 0. This is the entry that
    ''' ClearStatistics writes.
    ''' </summary>
    Public Sub New()
        ' This must be here so this class is recreated correctly
    End Sub

    'This is needed for the ISerializable interface, and serializing to a SPContext
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Missing strings fall back to "" here, unlike CRJobStatus, which uses Nothing. An unknown
        ' or missing status gives Ready, missing numbers give 0, and missing times give
        ' DateTime.MinValue, since Nothing is the default of a DateTime.
        Try
            JobName = info.GetValue("JobName", GetType(String))
        Catch ex As Exception
            JobName = ""
        End Try

        Try
            JobObj = info.GetValue("JobObj", GetType(String))
        Catch ex As Exception
            JobObj = ""
        End Try

        Try
            JobObjType = info.GetValue("JobObjType", GetType(String))
        Catch ex As Exception
            JobObjType = ""
        End Try

        Try
            Select Case CInt(info.GetValue("JobObjStatus", GetType(Integer)))
                Case StatusTypes.Finished
                    JobObjStatus = StatusTypes.Finished
                Case StatusTypes.Running
                    JobObjStatus = StatusTypes.Running
                Case StatusTypes.Aborted
                    JobObjStatus = StatusTypes.Aborted
                Case StatusTypes.Stopped
                    JobObjStatus = StatusTypes.Stopped
                Case StatusTypes.Ready
                    JobObjStatus = StatusTypes.Ready
                Case StatusTypes.NotCompiled
                    JobObjStatus = StatusTypes.NotCompiled
                Case Else
                    JobObjStatus = StatusTypes.Ready
            End Select
        Catch ex As Exception
            JobObjStatus = StatusTypes.Ready
        End Try

        Try
            JobObjRecordCount = info.GetValue("JobObjRecordCount", GetType(Long))
        Catch ex As Exception
            JobObjRecordCount = 0
        End Try

        Try
            JobObjStartTime = Nothing
            JobObjStartTime = info.GetValue("JobObjStartTime", GetType(DateTime))
        Catch ex As Exception
            JobObjStartTime = Nothing
        End Try

        Try
            JobObjCurTime = Nothing
            JobObjCurTime = info.GetValue("JobObjCurTime", GetType(DateTime))
        Catch ex As Exception
            JobObjCurTime = Nothing
        End Try

        Try
            JobObjSecondsDiff = info.GetValue("JobObjSecondsDiff", GetType(Long))
        Catch ex As Exception
            JobObjSecondsDiff = 0
        End Try

        Try
            JobObjRecsPerSecond = info.GetValue("JobObjRecsPerSecond", GetType(Long))
        Catch ex As Exception
            JobObjRecsPerSecond = 0
        End Try
    End Sub

    'This is needed for the ISerializable interface
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' The keys match the reads in the constructor above. Times are stored as DateTime values
        ' and the status as Integer.
        info.AddValue("JobName", JobName)
        info.AddValue("JobObj", JobObj)
        info.AddValue("JobObjType", JobObjType)
        info.AddValue("JobObjStatus", CInt(JobObjStatus))
        info.AddValue("JobObjRecordCount", JobObjRecordCount)
        info.AddValue("JobObjStartTime", JobObjStartTime)
        info.AddValue("JobObjCurTime", JobObjCurTime)
        info.AddValue("JobObjSecondsDiff", JobObjSecondsDiff)
        info.AddValue("JobObjRecsPerSecond", JobObjRecsPerSecond)
    End Sub

End Class
