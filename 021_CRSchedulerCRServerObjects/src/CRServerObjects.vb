' Runs scheduled jobs from an XML schedule file and maintains that file. CRSchedulerProcess owns a
' thread-pool timer. Every tick it compares each schedule entry's NextRun with the clock to the
' minute and starts the matching job's program without waiting for it. Every seventh tick it
' reloads the file. CRSchedulerFunctions does all file access: it opens the file exclusively with
' a retry loop and serializes the whole CRSchedulerCollection. Add and remove operations therefore
' always reload, change and rewrite the complete file.
Imports System.IO
Imports System.Threading
Imports System.Xml.Serialization

Public Class CRSchedulerProcess
    ''' <summary>
    ''' Created fresh for each reload and dropped after its stream is closed, so no file handle
    ''' survives between ticks.
    ''' </summary>
    Private sf As CRSchedulerFunctions

    Private m_FileName As String
    ''' <summary>
    ''' Loop variable shared by LoadSchedule and CheckStatus because it is a field rather than a
    ''' local.
    ''' </summary>
    Private s As CRScheduler
    Private m_Schedule As CRSchedulerCollection

    Private m_Command As String = ""
    Private m_CommandLineArgs As String = ""

    Private m_LastError As String = ""

    ''' <summary>
    ''' Kept as text. Assigning a Boolean stores "True" or "False", and CType turns it back into a
    ''' Boolean on each read.
    ''' </summary>
    Private m_StopFlag As String = "False"

    Private m_State As New TimerState
    ''' <summary>
    ''' Holds milliseconds despite its name. 58000 ms keeps ticks shorter than a minute, so every
    ''' clock minute gets at least one check.
    ''' </summary>
    Private m_IntervalSeconds As Integer = 58000
    ''' <summary>
    ''' With the default 58 s interval, the file is reloaded about every 7 × 58 = 406 seconds.
    ''' </summary>
    Private m_FileReloadRotation As Integer = 7

    Private m_ServerWaitTime As Integer

    Sub New(ByVal filename As String, ByVal WaitTime As String)
        m_FileName = filename
        m_Schedule = Nothing
        ' CType throws when WaitTime is not numeric text.
        m_ServerWaitTime = CType(WaitTime, Integer)
    End Sub

    Public Property IntervalSeconds() As Integer
        Get
            ' VB "/" divides as floating point and then rounds to Integer, so 58000 gives 58.
            Return m_IntervalSeconds / 1000
        End Get
        Set(ByVal value As Integer)
            ' A value above 2147483 overflows Integer and throws. A running timer restarts one
            ' second later with the new period.
            m_IntervalSeconds = value * 1000
            If Not m_State Is Nothing Then
                If Not m_State.tmr Is Nothing Then
                    m_State.tmr.Change(1000, m_IntervalSeconds)
                End If
            End If
        End Set
    End Property
    Public Property StopTimer() As Boolean
        Get
            Return CType(m_StopFlag, Boolean)
        End Get
        Set(ByVal Value As Boolean)
            m_StopFlag = Value
            ' Setting False only clears the flag; ticking resumes only after a new StartTimer.
            If CType(m_StopFlag, Boolean) = True Then
                If Not m_State Is Nothing Then
                    If Not m_State.tmr Is Nothing Then
                        m_State.tmr.Dispose()
                    End If
                    m_State.tmr = Nothing
                    ' Resets the reload countdown so the next timer starts a full rotation before
                    ' reloading.
                    m_State.counter = 0
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property LastError As String
        Get
            Return m_LastError
        End Get
    End Property
    Public ReadOnly Property [Schedule]() As CRSchedulerCollection
        Get
            Return m_Schedule
        End Get
    End Property

    Private Sub LoadSchedule()
        If Not m_Schedule Is Nothing Then
            ' The old collection is emptied, so any reference previously taken from Schedule
            ' becomes empty too.
            m_Schedule.Clear()
            m_Schedule = Nothing
        End If

        sf = New CRSchedulerFunctions(m_FileName, m_ServerWaitTime)

        If Not sf Is Nothing Then
            sf.LoadSchedule()
            m_Schedule = sf.Schedule
            sf.Cleanup()
        End If

        sf = Nothing
        ' A failed load leaves m_Schedule Nothing, and ticks then run nothing until a later reload
        ' succeeds.
        If Not m_Schedule Is Nothing Then
            For Each s In m_Schedule
                ' Every entry gets its next run computed from the load time.
                s.CalculateNextRun(DateTime.Now)
            Next
        End If
    End Sub
    Public Sub StartTimer()
        ' Create the delegate that invokes methods for the timer.
        Dim tCB As New TimerCallback(AddressOf CheckStatus)
        ' Load Current Schedule
        LoadSchedule()

        ' The first tick comes one full interval after start. CheckStatus ignores the state
        ' argument and uses m_State directly.
        Dim tmr As New System.Threading.Timer(tCB, m_State, m_IntervalSeconds, m_IntervalSeconds)
        If m_State Is Nothing Then
            m_State = New TimerState()
        End If

        m_State.tmr = tmr
        m_State.counter = 0
    End Sub

    Private Sub CheckStatus(ByVal state As Object)
        ' Checked first, so a StopTimer = True that is never reset to False leaves a later
        ' StartTimer ticking without effect.
        If CType(m_StopFlag, Boolean) = True Then Exit Sub

        If Not m_State Is Nothing Then
            m_State.counter = m_State.counter + 1

            ' Example: the counter reaches 7 on the seventh tick, resets to 0 and triggers a
            ' reload before this tick's checks.
            If m_State.counter >= m_FileReloadRotation Then
                m_State.counter = 0
                LoadSchedule()
            End If
        End If

        Dim currentTime As DateTime = DateTime.Now

        If Not m_Schedule Is Nothing Then
            For Each s In m_Schedule
                ' Matches year, month, day, hour and minute but ignores seconds, so NextRun
                ' 10:15:40 fires on any tick between 10:15:00 and 10:15:59.
                If currentTime.Year = s.NextRun.Year Then
                    If currentTime.Month = s.NextRun.Month Then
                        If currentTime.Day = s.NextRun.Day Then
                            If currentTime.Hour = s.NextRun.Hour Then
                                If currentTime.Minute = s.NextRun.Minute Then
                                    m_Command = ""
                                    If Not s.JobPath Is Nothing Then
                                        m_Command = s.JobPath
                                        m_CommandLineArgs = ""
                                        ' A job that cannot start is kept in LastError; thrown
                                        ' from this timer thread it would end the whole service.
                                        Try
                                            RunNoWait()
                                        Catch ex As Exception
                                            m_LastError = ex.Message
                                        End Try
                                    End If
                                    ' Recorded even when JobPath is Nothing or the start failed.
                                    s.LastRan = Now()
                                    ' The base time is moved two minutes ahead, past the current
                                    ' minute, so a second tick within the same minute does not
                                    ' match the entry again.
                                    s.CalculateNextRun(Now.AddMinutes(2))
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Sub
    Public Function RunNoWait() As Boolean
        Dim status As Boolean = True
        Dim myProcess As Process

        Try
            myProcess = New Process()
            myProcess.StartInfo.FileName = NativePath(m_Command)
            myProcess.StartInfo.Arguments = m_CommandLineArgs
            myProcess.StartInfo.UseShellExecute = True
            ' UseShellExecute starts the program detached. The function returns True or throws, so
            ' callers learn of failure only through the exception.
            myProcess.Start()
        Catch ex As Exception
            ' Start failed, so set success to false 
            status = False
            ' The original error is kept as InnerException. CheckStatus stores only this outer
            ' message, which names the command and arguments.
            Throw New Exception("An error occurred running " & m_Command & " " & m_CommandLineArgs, ex)
        Finally
            myProcess = Nothing
        End Try
        Return status
    End Function

    ''' <summary>
    ''' A path as another program or a process start needs it: where paths use "/" (Mono), its "\"
    ''' become "/". Mono starts a job's .exe with its own runtime, but from a path with "\" the job
    ''' would run with the wrong base folder, away from its libraries and the log and statistics
    ''' files that Job Control reads there.
    ''' </summary>
    Public Shared Function NativePath(ByVal Command As String) As String
        ' Example on a "/" platform: "jobs\run.exe" becomes "jobs/run.exe". On Windows the path is
        ' returned unchanged. A Nothing command throws here only on "/" platforms.
        If Path.DirectorySeparatorChar = "/"c Then Return Command.Replace("\", "/")
        Return Command
    End Function
End Class
''' <summary>
''' Carries the tick count since the last reload and the timer itself, so StopTimer can dispose the
''' timer.
''' </summary>
Public Class TimerState
    Public counter As Integer = 0
    Public tmr As System.Threading.Timer
End Class

<Serializable()> Public Class CRSchedulerObject
    Public SchedulerPath As String = ""
    Public JobName As String = ""
    Public SchedulerObj As CRScheduler = Nothing
End Class

''' <summary>
''' Reads and writes the schedule file under an exclusive lock. Each public operation clears
''' LastError and records failure text there.
''' </summary>
Public Class CRSchedulerFunctions

    Private m_Filename As String
    Private m_Schedule As CRSchedulerCollection
    Private m_FileTimeout As Integer
    Private m_LastError As String
    Private infile_stream As FileStream

    Sub New(ByVal filename As String, ByVal FileTimeout As Integer)
        m_Filename = filename
        m_Schedule = Nothing
        ' Timeouts below 30 are raised to 30. The timeout counts one-second lock attempts in
        ' GetLockedFileHandle.
        If FileTimeout < 30 Then
            m_FileTimeout = 30
        Else
            m_FileTimeout = FileTimeout
        End If
    End Sub

    ''' <summary>
    ''' Leaves the filename Nothing and the timeout 0. File.Exists(Nothing) is False, so
    ''' LoadSchedule then returns False.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Closing releases the exclusive lock. Every path that opens infile_stream relies on this
    ''' afterwards.
    ''' </summary>
    Public Sub Cleanup()
        If Not infile_stream Is Nothing Then
            infile_stream.Close()
            infile_stream = Nothing
        End If
    End Sub
    Public ReadOnly Property LastError As String
        Get
            Return m_LastError
        End Get
    End Property

    ''' <summary>
    ''' Builds text as message, CRLF, " [inner message]", blank line, then the stack trace. Each
    ''' part appears only when present.
    ''' </summary>
    Private Function ParseException(ByVal Ex As System.Exception) As String
        Dim sep As String = Chr(13) & Chr(10)
        Dim errString As String = ""

        If Not Ex Is Nothing Then
            If Not Ex.Message Is Nothing Then
                errString = Ex.Message
            End If
            If Not Ex.InnerException Is Nothing Then
                errString &= sep & " [" & Ex.InnerException.Message & "]"
            End If
            If Not Ex.StackTrace Is Nothing Then
                errString &= sep & sep & Ex.StackTrace
            End If
        End If

        Return errString

    End Function

    ''' <summary>
    ''' FileMode.Create replaces any existing schedule with an empty collection. Returns "OK" or
    ''' error text rather than a Boolean.
    ''' </summary>
    Public Function CreateNew() As String
        Dim retval As String = "OK"
        Dim ex As System.Exception

        ' Create New Scehdule File
        m_LastError = ""

        Try
            m_Schedule = New CRSchedulerCollection
            WriteScheduleFile()
            Cleanup()
            If Not File.Exists(m_Filename) Then
                retval = "Error Creating file"
            End If
        Catch ex
            retval = ParseException(ex)
            m_LastError = retval
        Finally
            Cleanup()
        End Try

        Return retval
    End Function
    Public ReadOnly Property Filename() As String
        Get
            Return m_Filename
        End Get
    End Property
    Public ReadOnly Property FileTimeout() As Integer
        Get
            Return m_FileTimeout
        End Get
    End Property

    Public Property [Schedule]() As CRSchedulerCollection
        Get
            Return m_Schedule
        End Get
        Set(ByVal Value As CRSchedulerCollection)
            m_Schedule = Value
        End Set
    End Property

    ''' <summary>
    ''' Later branches overwrite earlier ones, so the last flag set wins. With no flag set, Nothing
    ''' is returned. Example: txtMinutes 15 with rdoBetween gives "Every 15 Minutes Between 8:00 AM
    ''' and 5:00 PM", with times formatted by the current culture.
    ''' </summary>
    Public Function BuildScheduleString(ByVal js As CRScheduler) As String
        Dim ss As String
        If js.rdoOn = True Then
            ss = "On " & js.cboOnDate.ToShortDateString() & " at " & js.txtRunAt.ToShortTimeString()
        End If
        If js.rdoLastDayOfEachMonth = True Then
            ss = "On the Last Day of Each Month at " & js.txtRunAt.ToShortTimeString()
        End If
        If js.rdoEvery = True Then
            ss = "On every " & js.lstDays & " at " & js.txtRunAt.ToShortTimeString()
        End If
        If js.rdoFrequency = True Then
            ss = "Every " & CStr(js.txtMinutes) & " Minutes"
            If js.rdoBetween = True Then
                ss = ss & " Between " & js.txtBetweenFrom.ToShortTimeString() & " and " & js.txtBetweenTo.ToShortTimeString()
            End If
        End If
        Return ss
    End Function


    Public Function AddScheduleRecord(ByVal js As CRScheduler) As Boolean
        Dim success As Boolean = True
        Dim ex As System.Exception

        m_LastError = ""

        Try
            ' Removes any record with the same JobName first, so adding acts as replace. Its False
            ' result for a missing file is ignored.
            RemoveScheduleRecord(js.JobName)
            If File.Exists(m_Filename) Then
                If LoadSchedule() = False Then
                    m_LastError = "Access Denied accessing " & m_Filename
                    Return False
                End If
            Else
                ' With no file yet, the write below creates it holding just this record.
                m_Schedule = New CRSchedulerCollection
            End If

            If Not m_Schedule Is Nothing Then
                m_Schedule.Add(js)
                success = WriteScheduleFile()
                ' Cleared after writing, so Schedule reads Nothing after an add or remove.
                m_Schedule = Nothing
            End If
        Catch ex
            success = False
            m_LastError = ParseException(ex)
        Finally
            Cleanup()
        End Try

        Return success
    End Function
    Public Function RemoveScheduleRecord(ByVal JobName As String) As Boolean
        Dim success As Boolean = True
        Dim ex As System.Exception

        m_LastError = ""

        Try
            If File.Exists(m_Filename) Then
                If LoadSchedule() = False Then
                    m_LastError = "Access Denied accessing " & m_Filename
                    Return False
                End If
            Else
                m_LastError = "File does not exist " & m_Filename
                Return False
            End If
            If Not m_Schedule Is Nothing Then
                m_Schedule.Remove(JobName)
                success = WriteScheduleFile()
                m_Schedule = Nothing
            End If
        Catch ex
            success = False
            m_LastError = ParseException(ex)
        Finally
            Cleanup()
        End Try

        Return success
    End Function


    ''' <summary>
    ''' On success the read stream stays open and locked until Cleanup or WriteScheduleFile closes
    ''' it. A load followed by a write therefore keeps other writers out in between.
    ''' </summary>
    Public Function LoadSchedule() As Boolean
        Dim success As Boolean = True
        Dim ex As System.Exception

        m_Schedule = Nothing
        m_LastError = ""

        Cleanup()

        If Not File.Exists(m_Filename) Then
            Return False
        End If

        Try
            ' A False result leaves m_Schedule Nothing, and the Finally block then returns False.
            If GetLockedFileHandle(FileMode.Open, FileAccess.Read) = True Then
                If Not infile_stream Is Nothing Then
                    Dim X As XmlSerializer = New XmlSerializer(GetType(CRSchedulerCollection))
                    m_Schedule = CType(X.Deserialize(infile_stream), CRSchedulerCollection)
                    success = True
                Else
                    success = False
                End If
            End If
        Catch ex
            m_LastError = ParseException(ex)
            success = False
            m_Schedule = Nothing
            Cleanup()
        Finally
            ' Decides the result: True only when deserialization produced a collection.
            If m_Schedule Is Nothing Then
                success = False
                Cleanup()
            Else
                success = True
            End If
        End Try

        Return success

    End Function
    Private Function WriteScheduleFile() As Boolean
        Dim success As Boolean = False
        Dim ex As System.Exception

        m_LastError = ""

        Try
            ' Releases a read lock left by LoadSchedule, since a second exclusive open of the same
            ' file would fail.
            Cleanup()

            ' FileMode.Create truncates, so the file holds only what is serialized next.
            If GetLockedFileHandle(FileMode.Create, FileAccess.Write) = True Then

                Dim SerializerObj As New XmlSerializer(GetType(CRSchedulerCollection))

                SerializerObj.Serialize(infile_stream, m_Schedule)

                success = True

            Else
                success = False
            End If
        Catch ex
            m_LastError = ParseException(ex)
            success = False
        Finally
            Cleanup()
        End Try

        Return success

    End Function

    ''' <summary>
    ''' Opens m_Filename with FileShare.None and treats any exception as a lock conflict, retrying
    ''' once per second. Example with timeout 30: retryCount reaches 31 after the 31st failure, so
    ''' it gives up after about 31 seconds of sleeping. On success, infile_stream holds the locked
    ''' stream.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
        Dim retry As Boolean = True
        Dim ex As System.Exception
        Dim lockSucceeded As Boolean = False

        Dim retryCount As Integer = 0

        Do While retry = True
            Try
                infile_stream = New FileStream(m_Filename, fm, fa, FileShare.None)
                lockSucceeded = True
                retry = False
            Catch ex
                infile_stream = Nothing
                retry = True
            Finally
                If lockSucceeded = False Then
                    retryCount += 1
                    Thread.Sleep(1000)
                    If retryCount > m_FileTimeout Then
                        retry = False
                    End If
                Else
                    retry = False
                End If
            End Try
        Loop

        If infile_stream Is Nothing Then
            lockSucceeded = False
        End If

        Return lockSucceeded

    End Function

End Class
