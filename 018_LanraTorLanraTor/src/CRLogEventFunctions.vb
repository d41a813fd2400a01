' Keeps a job event log in a fixed-layout text file through CRTextClass, and trims, rebuilds or
' copies that log by reading every row back into a CRLogEventCollection. Writes go through
' AddLogEvent, which turns line breaks and commas into tokens that LoadLogEventList turns back.
' LoadLogEventList re-opens the shared txt object in ReadOnly mode and hands it back in Append
' mode afterwards, and every method that loads and then writes depends on that switch. The
' trimming methods share one order: load all rows, pick the ones to keep, delete the file through
' ClearLogEvents, then re-insert the kept rows with their original PID and instance numbers.
' Failures are caught inside the methods and, in most of them, reported through LogErrorIssue and
' m_LastError instead of being thrown.
Imports CRText.CRTextFiles
Imports CRText.CRTextFiles.CRTextClass

Public Class CRLogEventFunctions
    'Error processing event
    Public Event LogErrorIssue As LogErrorIssueEventHandler
    Public Delegate Sub LogErrorIssueEventHandler(ByVal sender As Object, ByVal msg As String)

    Private m_Filename As String
    ''' <summary>
    ''' Cache of parsed events, filled by LoadLogEventList and set back to Nothing after the trim
    ''' and copy methods have rewritten the file, so it reflects disk only right after a load.
    ''' </summary>
    Private m_LogEvent As CRLogEventCollection
    Private m_FileTimeout As Integer
    ''' <summary>
    ''' Counts inserts since the last explicit flush; AddLogEvent flushes and resets it once it
    ''' passes 20.
    ''' </summary>
    Private m_WriteCounter As Long
    ''' <summary>
    ''' Six-column schema shared by the text class and by every CRTextRow built here; the column
    ''' names in it must match the names used by AddLogEvent and LoadLogEventList.
    ''' </summary>
    Private txtFs As CRTextFileStructure
    ''' <summary>
    ''' Single reader/writer for m_Filename; InitTextClass replaces it each time the mode switches
    ''' between ReadOnly and Append.
    ''' </summary>
    Private txt As CRTextClass
    Private m_LastError As String
    ''' <summary>
    ''' Next instance number stamped by the three-argument AddLogEvent; ClearLogEvents resets it to
    ''' 1 so numbering restarts with a fresh file.
    ''' </summary>
    Private m_InstanceCounter As Long

    Public Sub New(ByVal filename As String, ByVal inFileTimeout As Integer)
        'The insert requires an existing datatable
        Try
            'zero out any previous error
            m_LastError = ""
            'hold onto filename
            m_Filename = filename
            'There won't be any data created yet
            m_LogEvent = Nothing
            'Each log instance will start from 1 and gets incremented
            m_InstanceCounter = 1

            ' With no slash in the name, ExtractLogPath returns an empty string;
            ' Directory.Exists("") is False and CreateDirectory("") throws, and this inner Try
            ' swallows that so construction continues.
            Try
                Dim LogPath As String = ExtractLogPath(filename)
                If Not System.IO.Directory.Exists(LogPath) Then
                    System.IO.Directory.CreateDirectory(LogPath)
                End If
            Catch ex As Exception
            End Try

            ' Makes sure an empty file exists before the text class opens it for appending; a
            ' create failure is ignored, and the handle is closed right away so this constructor
            ' does not keep the file open.
            If Not System.IO.File.Exists(filename) Then
                Dim nFs As System.IO.FileStream
                Try
                    nFs = System.IO.File.Create(filename)
                Catch ex As Exception

                Finally
                    If nFs IsNot Nothing Then
                        nFs.Close()
                        nFs = Nothing
                    End If
                End Try
            End If

            ' Timeouts below 30 are raised to 30, so WriteLastLog passing 2 still ends up with 30.
            If inFileTimeout < 30 Then
                m_FileTimeout = 30
            Else
                m_FileTimeout = inFileTimeout
            End If
            'Initialize the text file structure
            InitTextFileStructure()
            'Initialize the Text Class
            InitTextClass(CRTextClass.InitTypes.Append)
            m_WriteCounter = 0
        Catch ex As Exception
            ' An event raised inside New has no subscribers yet, since handlers can only be
            ' attached after construction returns, so in practice only m_LastError keeps this
            ' message.
            RaiseEvent LogErrorIssue(Me, "CRLogEventFunctions New(): " & ex.Message)
            m_LastError = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text before the last backslash or slash, so "C:\Logs\job.log" gives "C:\Logs".
    ''' With neither, slashLoc stays 0 and the result is an empty string.
    ''' </summary>
    Private Function ExtractLogPath(ByVal FullFileName As String) As String
        Try
            Dim strChar As String
            Dim slashLoc As Integer
            Dim strLen As Integer
            strChar = FullFileName
            strLen = strChar.Length - 1
            For i As Integer = strLen To 0 Step -1
                If strChar(i) = "\" Or strChar(i) = "/" Then
                    slashLoc = i
                    Exit For
                End If
            Next
            strChar = FullFileName.Substring(0, slashLoc)
            Return strChar
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' With AsReadOnly True, the file is opened only for reading and no directory or file is
    ''' created; unlike the other constructor, nothing here checks that the path exists.
    ''' </summary>
    Public Sub New(ByVal filename As String, ByVal AsReadOnly As Boolean)
        'see if we are opening it for the last log file function only
        Try
            If AsReadOnly Then
                m_Filename = filename
                'There won't be any data created yet
                m_LogEvent = Nothing
                'Each log instance will start from 1 and gets incremented
                m_InstanceCounter = 1
                m_FileTimeout = 30
                'Initialize the text file structure
                InitTextFileStructure()
                'Initialize the Text Class
                InitTextClass(CRTextClass.InitTypes.ReadOnly)
                m_WriteCounter = 0
            Else
                'The insert requires an existing datatable
                m_Filename = filename
                'there wont be any data created yet
                m_LogEvent = Nothing
                ' At this point m_FileTimeout is still 0, so FileTimeout reads 0 and this branch
                ' always sets the timeout to 30.
                If Me.FileTimeout < 30 Then
                    m_FileTimeout = 30
                Else
                    m_FileTimeout = Me.FileTimeout
                End If
                'initialize the text file structure
                InitTextFileStructure()
                'Initialize the Text Class
                InitTextClass(CRTextClass.InitTypes.Append)
                m_WriteCounter = 0
            End If
        Catch ex As Exception
            RaiseEvent LogErrorIssue(Me, "CRLogEventFunctions New(): " & ex.Message)
            m_LastError = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Builds the fixed column layout: two numeric key columns (process ID and instance number),
    ''' job name, a 19-character date, a 20-character type name and a message column sized 2048000.
    ''' </summary>
    Private Sub InitTextFileStructure()
        m_LastError = ""
        Try
            'initialize new textFileStructure
            txtFs = New CRTextFileStructure
            Dim tfsFound As New TextFileStructure  'declare the fs row
            'Populate the struct
            tfsFound.ActualColumnName = "LogEventPID"
            tfsFound.AliasColumnName = "LogEventPID"
            tfsFound.Datatype = "Long"
            ' Both PID and instance ID are flagged as keys, so a row is identified by the pair,
            ' not by either value alone.
            tfsFound.IsKey = True
            tfsFound.ColumnSize = 16
            tfsFound.ColumnDecs = 0
            txtFs.Add(tfsFound)

            tfsFound = New TextFileStructure  'declare the fs row
            'Populate the struct
            tfsFound.ActualColumnName = "LogEventID"
            tfsFound.AliasColumnName = "LogEventID"
            tfsFound.Datatype = "Long"
            tfsFound.IsKey = True
            tfsFound.ColumnSize = 16
            tfsFound.ColumnDecs = 0
            txtFs.Add(tfsFound)

            tfsFound = New TextFileStructure  'declare the fs row
            'Populate the struct
            tfsFound.ActualColumnName = "LogEventJobName"
            tfsFound.AliasColumnName = "LogEventJobName"
            tfsFound.Datatype = "String"
            tfsFound.IsKey = False
            tfsFound.ColumnSize = 255
            tfsFound.ColumnDecs = 0
            txtFs.Add(tfsFound)

            tfsFound = New TextFileStructure  'declare the fs row
            'Populate the struct
            tfsFound.ActualColumnName = "LogEventDateTime"
            tfsFound.AliasColumnName = "LogEventDateTime"
            tfsFound.Datatype = "DateTime"
            tfsFound.IsKey = False
            tfsFound.ColumnSize = 19
            tfsFound.ColumnDecs = 0
            txtFs.Add(tfsFound)

            tfsFound = New TextFileStructure  'declare the fs row
            'Populate the struct
            tfsFound.ActualColumnName = "LogEventType"
            tfsFound.AliasColumnName = "LogEventType"
            tfsFound.Datatype = "String"
            tfsFound.IsKey = False
            tfsFound.ColumnSize = 20
            tfsFound.ColumnDecs = 0
            txtFs.Add(tfsFound)

            tfsFound = New TextFileStructure  'declare the fs row
            'Populate the struct
            tfsFound.ActualColumnName = "LogEventMessage"
            tfsFound.AliasColumnName = "LogEventMessage"
            tfsFound.Datatype = "String"
            tfsFound.IsKey = False
            ' Messages are stored on one row, which is why AddLogEvent folds newlines into tokens
            ' before insert.
            tfsFound.ColumnSize = 2048000
            tfsFound.ColumnDecs = 0
            txtFs.Add(tfsFound)

        Catch ex As Exception
            RaiseEvent LogErrorIssue(Me, "CRLogEventFunctions InitTextFileStructure: " & ex.Message)
            m_LastError = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Disposes any previous text object before building a new one, so the file is never held by
    ''' two instances of this class's reader at once.
    ''' </summary>
    Private Sub InitTextClass(ByVal tType As CRTextClass.InitTypes)
        m_LastError = ""
        Try
            If txt IsNot Nothing Then
                txt.Cleanup()
                txt = Nothing
            End If
            txt = New CRTextClass(m_Filename, txtFs)

            txt.FileTimeout = m_FileTimeout
            ' Plain layout: no delimiter, no heading row, no EOF marker and no quote wrapping; 34
            ' is the character code for a double quote.
            txt.EOFMarker = CRTextClass.EOFMarkers.None
            txt.FirstRecordIsHeadings = False
            txt.TextDelimiter = CRTextClass.DelimiterTypes.None
            ' Code page 1252 is Windows-1252, so characters outside it do not round-trip through
            ' the log.
            txt.TextEncoding = System.Text.Encoding.GetEncoding(1252)
            txt.TextLayout = CRTextClass.LayoutTypes.Normal
            txt.StringsWrappedIn = False
            txt.StringsWrappedInChar = 34

            ' A failed Initialize is reported through the event only; m_LastError is not set here
            ' and txt is left assigned.
            If Not txt.Initialize(tType) Then
                RaiseEvent LogErrorIssue(Me, "Unable to Initialize Log File" & vbCrLf & txt.LastError)
            End If
        Catch ex As Exception
            RaiseEvent LogErrorIssue(Me, "CRLogEventFunctions InitTextClass: " & ex.Message)
            m_LastError = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Only flushes pending writes; it does not clear or recreate the file.
    ''' </summary>
    Public Sub CreateNew()
        Try
            ManualFlush()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Errors are swallowed, including the case where txt is Nothing.
    ''' </summary>
    Public Sub Cleanup()
        Try
            txt.Cleanup()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ManualFlush()
        Try
            If txt IsNot Nothing Then
                txt.ManualFlush()
            End If
        Catch ex As Exception
        End Try
    End Sub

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

    ''' <summary>
    ''' Every read reloads the whole file, so a collection assigned through Set is replaced on the
    ''' next Get.
    ''' </summary>
    Public Property LogEvents() As CRLogEventCollection
        Get
            Try
                LoadLogEventList()
            Catch ex As Exception
            End Try
            Return m_LogEvent
        End Get
        Set(ByVal Value As CRLogEventCollection)
            m_LogEvent = Value
        End Set
    End Property

    ''' <summary>
    ''' Always returns True; callers detect failure only through LogErrorIssue or m_LastError.
    ''' </summary>
    Public Function AddLogEvent(ByVal JobName As String, ByVal LogEventType As CRLogEvent.LogEventTypes, ByVal TheDate As DateTime, ByVal Message As String, ByVal PID As Long, ByVal InstCount As Long) As Boolean
        Dim tRow As CRTextRow
        m_LastError = ""
        Try
            If txt IsNot Nothing Then
                tRow = txt.GetNewRow()
                If tRow IsNot Nothing Then
                    tRow.SetValue("LogEventPID", PID)
                    tRow.SetValue("LogEventID", InstCount)
                    tRow.SetValue("LogEventJobName", JobName)
                    ' The type is stored by enum name, which is what the Select Case mapping in
                    ' LoadLogEventList expects.
                    tRow.SetValue("LogEventType", LogEventType.ToString)
                    ' The date is written with ToString in the current culture and read back by
                    ' implicit conversion, so reading must happen under a culture that parses that
                    ' format.
                    tRow.SetValue("LogEventDateTime", TheDate.ToString)
                    ' vbNewLine is replaced before Chr(10) so "a" CR LF "b" becomes one token,
                    ' "a<CRNL>b", and a lone LF also becomes a token; a lone CR is left as is.
                    ' Chr(44) is the comma.
                    Message = Message.Replace(vbNewLine, "<CRNL>")
                    Message = Message.Replace(Chr(10), "<CRNL>")
                    Message = Message.Replace(Chr(44), "<CRCOMMA>")
                    tRow.SetValue("LogEventMessage", Message)
                    txt.Insert(tRow)
                End If
                'Flush the buffer to disk
                m_WriteCounter += 1
                ' The counter goes up even when no row could be created; on the 21st call it
                ' reaches 21, passes 20, flushes and starts again at 0.
                If m_WriteCounter > 20 Then
                    m_WriteCounter = 0
                    txt.ManualFlush()
                End If
            End If
        Catch ex As Exception
            RaiseEvent LogErrorIssue(Me, "CRLogEventFunctions AddLogEvent: " & ex.Message)
            m_LastError = ex.Message
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Stamps the event with the current time, this process's ID and the running instance counter,
    ''' then advances the counter by one.
    ''' </summary>
    Public Function AddLogEvent(ByVal JobName As String, ByVal LogEventType As CRLogEvent.LogEventTypes, ByVal Message As String) As Boolean

        AddLogEvent(JobName, LogEventType, Now, Message, Process.GetCurrentProcess.Id, m_InstanceCounter)

        m_InstanceCounter += 1
    End Function

    ''' <summary>
    ''' Same as the full overload with the current time filled in; the caller supplies PID and
    ''' instance number.
    ''' </summary>
    Public Function AddLogEvent(ByVal JobName As String, ByVal LogEventType As CRLogEvent.LogEventTypes, ByVal Message As String, ByVal PID As Long, ByVal InstCount As Long) As Boolean
        AddLogEvent(JobName, LogEventType, Now, Message, PID, InstCount)
    End Function

    ''' <summary>
    ''' JobName is not used: the whole file is deleted, not only that job's events.
    ''' </summary>
    Public Function ClearLogEvents(ByVal JobName As String) As Boolean
        'Clears all log events by deleting the text file
        m_LastError = ""
        Try
            ' The text object is released first so the file handle does not block the delete.
            Cleanup()
            ' Returning early still runs Finally, so the text class is re-opened for appending
            ' even when the delete gave up.
            If Not DeletePossibleLockedFile() Then Return False
            m_InstanceCounter = 1
        Catch ex As Exception
            RaiseEvent LogErrorIssue(Me, "CRLogEventFunctions ClearLogEvents: " & ex.Message)
            m_LastError = ex.Message
        Finally
            'Now, clean it up incase we do an insert after this
            InitTextClass(CRTextClass.InitTypes.Append)
        End Try
        ' Returns True after a caught exception as well; only a failed delete returns False.
        Return True
    End Function

    ''' <summary>
    ''' Tries up to 11 times, sleeping one second after each failure: after the 11th failure Counter
    ''' is 11, passes 10 and stops, so a locked file can block for about 11 seconds. A file that
    ''' does not exist counts as deleted.
    ''' </summary>
    Private Function DeletePossibleLockedFile() As Boolean
        'This function will attempt to delete the file up to 11 times
        Dim MoreAttempts As Boolean = True
        Dim Counter As Integer
        Dim tDone As Boolean = False
        Counter = 0
        Do While MoreAttempts = True
            Try
                If System.IO.File.Exists(m_Filename) Then System.IO.File.Delete(m_Filename)
                tDone = True
            Catch ex As Exception
                MoreAttempts = True
            Finally
                If tDone = False Then
                    Counter += 1
                    Threading.Thread.Sleep(1000)
                    If Counter > 10 Then
                        MoreAttempts = False
                    End If
                Else
                    MoreAttempts = False
                End If
            End Try
        Loop
        Return tDone
    End Function

    Public Function ClearLogEvents() As Boolean
        Return ClearLogEvents("FULLLOG")
    End Function

    Public Function ClearLogEventsOlderThanDays(ByVal lDays As Long) As Boolean
        'Clears all Events Older than lDays
        Dim stylDays As Long = lDays
        m_LastError = ""
        Dim bDone As Boolean
        Try
            'clear out the text events
            If System.IO.File.Exists(m_Filename) Then
                If LoadLogEventList() = False Then
                    Return False
                End If
            Else
                m_LogEvent = New CRLogEventCollection
            End If
            bDone = True
            If m_LogEvent IsNot Nothing Then
                'Okay, dump the old event logs and rewrite the new ones
                Dim tVal As Date = Nothing
                Dim tValDate As Date = tVal
                'Get the minimum date by subtracting the days
                tValDate = Now
                ' Cutoff is now minus lDays; for lDays 7 it is seven days ago at the current time
                ' of day.
                tValDate = tValDate.AddDays(stylDays * -1)
                Dim tmpList As CRLogEventCollection
                Dim tmpEvent As CRLogEvent
                Dim tSpan As TimeSpan
                tmpList = New CRLogEventCollection
                For Each tmpEvent In m_LogEvent
                    tSpan = tValDate.Subtract(tmpEvent.LogEventDateTime)
                    ' Days truncates, so an event up to one full day older than the cutoff is
                    ' still kept: with lDays 7, an event 7.5 days old gives a span of 0.5 days and
                    ' is kept, and one 8.2 days old gives 1 day and is dropped.
                    If tSpan.Days <= 0 Then
                        tmpList.Add(tmpEvent)
                    End If
                Next
                ' Deleting happens only after the kept events are copied to tmpList, since
                ' ClearLogEvents removes the file they were read from.
                If Not ClearLogEvents() Then Return False
                For Each tmpEvent In tmpList
                    ' Rows are re-added with their original date, PID and instance ID, so
                    ' m_InstanceCounter is not advanced by the rewrite.
                    AddLogEvent(tmpEvent.LogEventJobName, tmpEvent.LogEventType, tmpEvent.LogEventDateTime, tmpEvent.LogEventMessage, tmpEvent.LogEventPID, tmpEvent.LogEventID)
                Next
                m_LogEvent = Nothing
            Else
                ClearLogEvents()
            End If
        Catch ex As Exception
            bDone = False
            RaiseEvent LogErrorIssue(Me, "CRLogEventFunctions ClearLogEventsOlderThan: " & ex.Message)
            m_LastError = ex.Message
        End Try
        Return bDone
    End Function

    Public Function ClearLogEventsKeepLastXLines(ByVal numLines As Long) As Boolean
        m_LastError = ""
        Dim bDone As Boolean
        Dim tRow As DataRow
        Dim leType As CRLogEvent.LogEventTypes
        Dim tStr As String
        Dim jPID As Long
        Dim instCount As Long
        Dim msgStr As String
        Dim dtDateTime As DateTime
        Dim dtTable As DataTable
        Try
            bDone = True
            ' GetDataTable returns the last numLines rows, or all rows when numLines is 0,
            ' negative or larger than the log.
            dtTable = GetDataTable(numLines)
            ' A failed load yields a table with no columns, and GetDataTable records caught errors
            ' in m_LastError; either case stops here before the file is deleted.
            If dtTable Is Nothing OrElse dtTable.Columns.Count = 0 OrElse m_LastError <> "" Then Return False
            'empty out old records
            If Not ClearLogEvents() Then Return False
            If dtTable IsNot Nothing AndAlso dtTable.Rows IsNot Nothing AndAlso dtTable.Rows.Count > 0 Then
                For Each tRow In dtTable.Rows
                    jPID = tRow("LogEventPID")
                    instCount = tRow("LogEventID")
                    tStr = tRow("LogEventJobName")
                    ' The DataTable columns were created without a type and hold strings, so these
                    ' assignments convert back by implicit conversion.
                    dtDateTime = tRow("LogEventDateTime")
                    msgStr = tRow("LogEventMessage")
                    If tRow("LogEventType") IsNot Nothing Then
                        ' Accepts the enum names written by GetDataTable plus the alternative
                        ' spellings also accepted by LoadLogEventList; an unlisted name leaves
                        ' leType as it was on the previous row.
                        Select Case tRow("LogEventType")
                            Case "Error", "Exception", "Error_Renamed"
                                leType = CRLogEvent.LogEventTypes.Error
                            Case "Fatal", "FatalError"
                                leType = CRLogEvent.LogEventTypes.Fatal
                            Case "Informational", "Information"
                                leType = CRLogEvent.LogEventTypes.Informational
                            Case "Warning"
                                leType = CRLogEvent.LogEventTypes.Warning
                        End Select
                    Else
                        leType = CRLogEvent.LogEventTypes.Informational
                    End If
                    AddLogEvent(tStr, leType, dtDateTime, msgStr, jPID, instCount)
                Next
            End If
        Catch ex As Exception
            bDone = False
            RaiseEvent LogErrorIssue(Me, "CRLogEventFunctions ClearLogEventsOlderThan: " & ex.Message)
            m_LastError = ex.Message
        End Try
        Return bDone
    End Function
    ''' <summary>
    ''' Copies this process's events from its most recent logged day into LastLog.crf in the
    ''' application's base directory, replacing any earlier copy.
    ''' </summary>
    Public Function WriteLastLog() As Boolean
        m_LastError = ""
        'Returns true if successfull
        Dim bDone As Boolean
        Dim tmpList As CRLogEventCollection
        Dim mostRecentDate As DateTime
        Dim tmpEvent As CRLogEvent
        bDone = True
        Dim tLog As CRLogEventFunctions
        Dim fPath As String
        Try
            'Let's try and clear (delete) the LastLog
            fPath = System.AppDomain.CurrentDomain.BaseDirectory
            ' Ensures a trailing backslash so the file name can be appended directly.
            If fPath(fPath.Length - 1) <> "\" Then fPath += "\"

            'Now, make sure the text logs are not locked by us
            If System.IO.File.Exists(m_Filename) Then
                ' If reading fails, an empty collection is used so LastLog.crf is still recreated,
                ' just with no events.
                If LoadLogEventList() = False Then
                    m_LogEvent = New CRLogEventCollection
                End If
            Else
                m_LogEvent = New CRLogEventCollection
            End If
            'clear out the text events
            bDone = True
            If m_LogEvent IsNot Nothing Then
                ' use a temp collection to store the events for this date
                tmpList = New CRLogEventCollection

                Dim tVal As Date = Nothing
                ' Nothing for a Date is 1/1/0001, so any real event date of this process is later;
                ' if this process has no events, no date matches and the last log is left empty.
                mostRecentDate = tVal
                For Each tmpEvent In m_LogEvent
                    If tmpEvent.LogEventPID = Process.GetCurrentProcess.Id AndAlso tmpEvent.LogEventDateTime > mostRecentDate Then
                        mostRecentDate = tmpEvent.LogEventDateTime
                    End If
                Next
                For Each tmpEvent In m_LogEvent
                    'last log only contains the last processes log events
                    If tmpEvent.LogEventPID = Process.GetCurrentProcess.Id Then
                        ' Compares calendar dates only, so all of this process's events from that
                        ' day are copied, not only those at the latest time.
                        If mostRecentDate.Date = tmpEvent.LogEventDateTime.Date Then
                            tmpList.Add(tmpEvent)
                        End If
                    End If
                Next
                Try
                    If System.IO.File.Exists(fPath + "LastLog.crf") Then
                        System.IO.File.Delete(fPath & "LastLog.crf")
                    End If
                Catch ex As Exception
                Finally
                    ' Runs whether or not the delete succeeded, so m_LastError holds this status
                    ' text, not an error, after every pass through here.
                    m_LastError = "LastLog object - Current Process ID: " & Process.GetCurrentProcess.Id.ToString
                End Try

                ' The timeout of 2 is raised to 30 by the constructor; that constructor also
                ' creates the file, which is why an empty last log still appears.
                tLog = New CRLogEventFunctions(fPath & "LastLog.crf", 2)

                tmpEvent = Nothing
                For Each tmpEvent In tmpList
                    tLog.AddLogEvent(tmpEvent.LogEventJobName, tmpEvent.LogEventType, tmpEvent.LogEventDateTime, tmpEvent.LogEventMessage, tmpEvent.LogEventPID, tmpEvent.LogEventID)
                Next
                m_LogEvent = Nothing
            Else
                ClearLogEvents()
            End If
        Catch ex As Exception
            bDone = False
        Finally
            ' Releases the last log's file handle even when copying failed partway.
            If tLog IsNot Nothing Then tLog.Cleanup()
            tLog = Nothing
            tmpEvent = Nothing
            tmpList = Nothing
            mostRecentDate = Nothing
        End Try
        Return bDone
    End Function

    Public Function LoadLogEventList() As Boolean
        Dim tmpCRLogEvent As CRLogEvent
        ' Starts as a new row only so the loop condition is true on the first pass; GetNext then
        ' supplies each row until it returns Nothing.
        Dim tRow As New CRTextRow(txtFs)
        Dim tmp As String
        m_LastError = ""
        'Returns the collection of log events
        Dim bDone As Boolean = True
        Try
            Try
                If m_LogEvent IsNot Nothing Then
                    m_LogEvent.Clear()
                    m_LogEvent = Nothing
                End If
                m_LogEvent = New CRLogEventCollection
                'Load up the text file
                InitTextClass(CRTextClass.InitTypes.ReadOnly)

                Do While tRow IsNot Nothing
                    tRow = txt.GetNext()
                    If tRow IsNot Nothing Then
                        tmpCRLogEvent = New CRLogEvent()
                        'Get the values from the row
                        tmpCRLogEvent.LogEventPID = tRow.Column("LogEventPID")
                        tmpCRLogEvent.LogEventID = tRow.Column("LogEventID")
                        tmpCRLogEvent.LogEventJobName = tRow.Column("LogEventJobName")
                        tmpCRLogEvent.LogEventDateTime = tRow.Column("LogEventDateTime")
                        If tRow.Column("LogEventType") IsNot Nothing Then
                            ' Several spellings map to the same type; an unlisted name leaves
                            ' whatever LogEventType a new CRLogEvent starts with.
                            Select Case tRow.Column("LogEventType")
                                Case "Error", "Exception", "Error_Renamed"
                                    tmpCRLogEvent.LogEventType = CRLogEvent.LogEventTypes.Error
                                Case "Fatal", "FatalError"
                                    tmpCRLogEvent.LogEventType = CRLogEvent.LogEventTypes.Fatal
                                Case "Informational", "Information"
                                    tmpCRLogEvent.LogEventType = CRLogEvent.LogEventTypes.Informational
                                Case "Warning"
                                    tmpCRLogEvent.LogEventType = CRLogEvent.LogEventTypes.Warning
                            End Select
                        Else
                            tmpCRLogEvent.LogEventType = CRLogEvent.LogEventTypes.Informational
                        End If
                        tmp = tRow.Column("LogEventMessage")
                        ' Reverses the tokens from AddLogEvent; because both CR LF and lone LF
                        ' were stored as <CRNL>, a lone LF comes back as CR LF.
                        tmp = tmp.Replace("<CRNL>", vbNewLine)
                        tmp = tmp.Replace("<CRCOMMA>", Chr(44))
                        tmpCRLogEvent.LogEventMessage = tmp
                        m_LogEvent.Add(tmpCRLogEvent)
                    End If
                Loop
            Catch ex As Exception
                RaiseEvent LogErrorIssue(Me, "CRLogEventFunctions ClearLogEvents: " & ex.Message)
                m_LastError = ex.Message
                ' Rows read before the failure stay in m_LogEvent, so callers checking only the
                ' collection can see a partial log.
                bDone = False
            End Try
        Finally
            'Now, clean it up incase we do an insert after this
            InitTextClass(CRTextClass.InitTypes.Append)
        End Try
        Return bDone
    End Function
    Public Function GetDataTable(ByVal LastNumEvents As Long) As DataTable
        'Returns the collection of log events as a datatable
        Dim groupDt As DataTable
        Dim Counter, lastEvent As Long
        Dim tmpCRLogEvent As CRLogEvent
        Dim NewRow As DataRow
        lastEvent = 0
        m_LastError = ""
        Try
            ' Returns a table with no columns on a failed load, which ClearLogEventsKeepLastXLines
            ' uses to avoid wiping the file.
            If LoadLogEventList() = False Then
                Return New DataTable("LogEvent")
            End If
            ' Now determine what lastIndex is
            lastEvent = m_LogEvent.LogEventCount
            ' Counter is the index of the first event to include: with 50 events and LastNumEvents
            ' 10 it is 40, giving indices 40 to 49, ten rows; with 5 events and 10 requested it is
            ' 0 and all 5 are returned.
            If LastNumEvents > 0 Then
                If lastEvent < LastNumEvents Then
                    LastNumEvents = 0
                    Counter = 0
                Else
                    Counter = lastEvent - LastNumEvents
                End If
            Else
                Counter = 0
            End If
            ' lastEvent is reused from here on as the running index over the collection.
            lastEvent = 0

            If m_LogEvent IsNot Nothing Then
                groupDt = New DataTable("LogEvent")
                ' Columns are added without a type, so every value, including dates and numbers,
                ' is stored as a string.
                groupDt.Columns.Add(New DataColumn("LogEventPID"))
                groupDt.Columns.Add(New DataColumn("LogEventID"))
                groupDt.Columns.Add(New DataColumn("LogEventJobName"))
                groupDt.Columns.Add(New DataColumn("LogEventDateTime"))
                groupDt.Columns.Add(New DataColumn("LogEventType"))
                groupDt.Columns.Add(New DataColumn("LogEventMessage"))

                For Each tmpCRLogEvent In m_LogEvent
                    If lastEvent >= Counter Then
                        NewRow = groupDt.NewRow()
                        NewRow("LogEventPID") = tmpCRLogEvent.LogEventPID
                        NewRow("LogEventID") = tmpCRLogEvent.LogEventID
                        NewRow("LogEventJobName") = tmpCRLogEvent.LogEventJobName
                        NewRow("LogEventDateTime") = tmpCRLogEvent.LogEventDateTime
                        NewRow("LogEventType") = tmpCRLogEvent.LogEventType.ToString
                        NewRow("LogEventMessage") = tmpCRLogEvent.LogEventMessage
                        groupDt.Rows.Add(NewRow)
                    End If
                    lastEvent += 1
                Next
            Else
                groupDt = New DataTable("LogEvent")
            End If
        Catch ex As Exception
            RaiseEvent LogErrorIssue(Me, "CRLogEventFunctions GetDataTable: " & ex.Message)
            m_LastError = ex.Message
        Finally
            ' Guarantees a non-null result; on a caught exception the table may be empty or partly
            ' filled.
            If groupDt Is Nothing Then
                groupDt = New DataTable
            End If
        End Try
        Return groupDt
    End Function
End Class
