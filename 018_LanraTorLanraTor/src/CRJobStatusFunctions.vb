' Keeps job status records in one XML file and lets callers read, add, update and delete them.
' Each change loads the whole collection with LoadJobStatusList(True), which holds the file open
' for read-write in the shared infile_stream field. It then changes the record in memory and has
' WriteJobStatusFile rewrite the file through that same stream before closing it. So m_JobStatus
' and infile_stream are state shared by every method, and each public call resets them before use.
' GetLockedFileHandle retries a failed open once a second until the timeout count is passed, and
' Cleanup closes whatever stream is still held.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO

Public Class CRJobStatusFunctions
  Private m_Filename As String
  Private m_JobStatus As CRJobStatusCollection
  ''' <summary>
  ''' The number of one-second retries GetLockedFileHandle makes before giving up; the constructor
  ''' keeps it at 30 or more.
  ''' </summary>
  Private m_FileTimeout As Integer
  ''' <summary>
  ''' The single stream shared by loading, writing and locking; it is Nothing whenever no file is
  ''' held.
  ''' </summary>
  Private infile_stream As FileStream

  ''' <summary>
  ''' Chooses which date and time pair the second AddOrUpdateStatus overload writes. From and
  ''' OnlyUpdateTo carry the values 0 and 1, so they take the same Select Case branches as
  ''' UpdateFrom and UpdateTo.
  ''' </summary>
  Public Enum UpdateFromToFlag
    UpdateFrom = 0
    UpdateTo = 1
    UpdateBoth = 2
    From = UpdateFrom
    OnlyUpdateTo = UpdateTo
  End Enum

  Public Sub New(ByVal filename As String, ByVal FileTimeout As Integer)

    m_Filename = filename
    m_JobStatus = Nothing

    ' Any timeout below 30 is raised to 30. For example, 5 becomes 30 retries, while 45 stays 45.
    If FileTimeout < 30 Then
      m_FileTimeout = 30
    Else
      m_FileTimeout = FileTimeout
    End If

  End Sub
  ''' <summary>
  ''' Calling this twice does no harm, because the second call finds the field already set to
  ''' Nothing.
  ''' </summary>
  Public Sub Cleanup()
    If Not infile_stream Is Nothing Then
      infile_stream.Close()
      infile_stream = Nothing
    End If
  End Sub
  ''' <summary>
  ''' Returns "OK" on success and otherwise an error text. The file is written with an empty
  ''' collection, so any records it held before are gone.
  ''' </summary>
  Public Function CreateNew() As String

    CreateNew = "OK"

    Try

      ' Create the job status collection and write it to an XML file
      '-------------------------------------------------------------
      m_JobStatus = New CRJobStatusCollection
      WriteJobStatusFile()
      Cleanup()

      ' The Boolean result of the write is not looked at here; only an exception or a missing file
      ' turns the result into an error.
      If File.Exists(m_Filename) = False Then
        CreateNew = "Error Creating file"
      End If

    Catch ex As Exception
      CreateNew = ex.Message
    Finally
      Cleanup()
    End Try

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
  ''' <summary>
  ''' Holds whatever the last load left behind. The write paths set it to Nothing after writing, so
  ''' it is empty after a successful add, update or delete.
  ''' </summary>
  Public Property JobStatusCollection() As CRJobStatusCollection
    Get
      Return m_JobStatus
    End Get
    Set(ByVal Value As CRJobStatusCollection)
      m_JobStatus = Value
    End Set
  End Property
  ''' <summary>
  ''' Loads the file read-only on every call and returns Nothing when the load fails. The lookup by
  ''' name is left to the collection's ItemData.
  ''' </summary>
  Public Function GetJobStatus(ByVal JobName As String) As CRJobStatus
    GetJobStatus = Nothing
    If LoadJobStatusList() Then
      GetJobStatus = m_JobStatus.ItemData(JobName)
    End If
  End Function
  ''' <summary>
  ''' This overload overwrites every field of an existing record with the arguments. It returns
  ''' False only when the load or the write fails.
  ''' </summary>
  Public Function AddOrUpdateStatus(ByVal JobName As String, _
                                    ByVal JobPath As String, _
                                    ByVal JobType As CRJobStatus.JobTypes, _
                                    ByVal JobStatus As CRJobStatus.StatusTypes, _
                                    ByVal RunFromDate As String, _
                                    ByVal RunFromTime As String, _
                                    ByVal RunToDate As String, _
                                    ByVal RunToTime As String) As Boolean

    ' Load the job status collection
    '-------------------------------
    If File.Exists(m_Filename) Then
      ' The load for update leaves the stream open for read-write, so the rewrite below goes
      ' through the same handle.
      If LoadJobStatusList(True) = False Then
        Return False  ' Failed to load the Job Status...signal an error
      End If
    Else
      ' When there is no file, the method starts from an empty collection; WriteJobStatusFile then
      ' creates the file, because no stream is held.
      m_JobStatus = New CRJobStatusCollection
    End If

    ' Update existing status information if file exists
    '--------------------------------------------------
    Dim idx As Integer
    idx = -1

    If Not m_JobStatus Is Nothing Then

      idx = m_JobStatus.IndexOf(JobName)

      If idx >= 0 Then
        m_JobStatus(idx).JobName = JobName
        m_JobStatus(idx).JobPath = JobPath
        m_JobStatus(idx).JobType = JobType
        m_JobStatus(idx).JobStatus = JobStatus
        m_JobStatus(idx).RunFromDate = RunFromDate
        m_JobStatus(idx).RunFromTime = RunFromTime
        m_JobStatus(idx).RunToDate = RunToDate
        m_JobStatus(idx).RunToTime = RunToTime
        ' On a failed write the in-memory copy is dropped; WriteJobStatusFile has already closed
        ' the stream in its Finally block.
        If Not WriteJobStatusFile() Then
          m_JobStatus = Nothing
          Return False
        End If
        m_JobStatus = Nothing
      Else

        ' Add the record if the File is new or record is not found
        '---------------------------------------------------------
        Dim jsTest As CRJobStatus
        jsTest = New CRJobStatus
        jsTest.JobName = JobName
        jsTest.JobPath = JobPath
        jsTest.JobType = JobType
        ' A new record always starts as NotCompiled, so the JobStatus argument only takes effect
        ' on records that already exist.
        jsTest.JobStatus = CRJobStatus.StatusTypes.NotCompiled
        jsTest.RunFromDate = RunFromDate
        jsTest.RunFromTime = RunFromTime
        jsTest.RunToDate = RunToDate
        jsTest.RunToTime = RunToTime
        m_JobStatus.Add(jsTest)
        If Not WriteJobStatusFile() Then
          m_JobStatus = Nothing
          Return False
        End If
        m_JobStatus = Nothing
      End If
    End If

    Cleanup()
    Return True

  End Function
  ''' <summary>
  ''' This overload sets the status, process ID, type and path, plus just one date and time pair.
  ''' For example, UpdateTo writes TheDate and TheTime into RunToDate and RunToTime and leaves the
  ''' stored RunFrom pair as it was. UpdateBoth writes the same date and time into both pairs.
  ''' </summary>
  Public Function AddOrUpdateStatus(ByVal JobName As String, _
                                    ByVal JobStatus As CRJobStatus.StatusTypes, _
                                    ByVal JobType As CRJobStatus.JobTypes, _
                                    ByVal UpdateType As UpdateFromToFlag, _
                                    ByVal TheDate As String, _
                                    ByVal TheTime As String, _
                                    ByVal sProcessID As String, _
                                    ByVal RelativePath As String) As Boolean

    ' Load the job status collection
    '-------------------------------
    If File.Exists(m_Filename) Then
      If LoadJobStatusList(True) = False Then
        Return False  ' Failed to load the Job Status...signal an error
      End If
    Else
      m_JobStatus = New CRJobStatusCollection
    End If

    ' Update existing status information if file exists
    '--------------------------------------------------
    Dim idx As Integer
    idx = -1

    If Not m_JobStatus Is Nothing Then

      idx = m_JobStatus.IndexOf(JobName)

      If idx >= 0 Then
        m_JobStatus(idx).JobName = JobName
        m_JobStatus(idx).JobStatus = JobStatus
        m_JobStatus(idx).JobPath = RelativePath
        m_JobStatus(idx).ProcessID = sProcessID
        m_JobStatus(idx).JobType = JobType
        ' A value outside 0 to 2 matches no case, so no date or time field changes.
        Select Case UpdateType
          Case UpdateFromToFlag.UpdateFrom
            m_JobStatus(idx).RunFromDate = TheDate
            m_JobStatus(idx).RunFromTime = TheTime
          Case UpdateFromToFlag.UpdateTo
            m_JobStatus(idx).RunToDate = TheDate
            m_JobStatus(idx).RunToTime = TheTime
          Case UpdateFromToFlag.UpdateBoth
            m_JobStatus(idx).RunFromDate = TheDate
            m_JobStatus(idx).RunFromTime = TheTime
            m_JobStatus(idx).RunToDate = TheDate
            m_JobStatus(idx).RunToTime = TheTime
        End Select
        If Not WriteJobStatusFile() Then
          m_JobStatus = Nothing
          Return False
        End If
        m_JobStatus = Nothing
      Else

        ' Add the record if the File is new or record is not found
        '---------------------------------------------------------
        Dim jsTest As CRJobStatus
        jsTest = New CRJobStatus
        jsTest.JobName = JobName

        jsTest.JobPath = RelativePath
        ' As in the other overload, a new record starts as NotCompiled whatever JobStatus was
        ' passed.
        jsTest.JobStatus = CRJobStatus.StatusTypes.NotCompiled
        jsTest.ProcessID = sProcessID
        jsTest.JobType = JobType
        Select Case UpdateType
          Case UpdateFromToFlag.UpdateFrom
            jsTest.RunFromDate = TheDate
            jsTest.RunFromTime = TheTime
          Case UpdateFromToFlag.UpdateTo
            jsTest.RunToDate = TheDate
            jsTest.RunToTime = TheTime
          Case UpdateFromToFlag.UpdateBoth
            jsTest.RunFromDate = TheDate
            jsTest.RunFromTime = TheTime
            jsTest.RunToDate = TheDate
            jsTest.RunToTime = TheTime
        End Select

        m_JobStatus.Add(jsTest)
        If Not WriteJobStatusFile() Then
          m_JobStatus = Nothing
          Return False
        End If
        m_JobStatus = Nothing
      End If
    End If

    Cleanup()
    Return True
  End Function
  ''' <summary>
  ''' RelativePath is not used. The method returns True when the file is missing or the job is not
  ''' listed, and False only when the load or the write fails.
  ''' </summary>
  Public Function DeleteJob(ByVal JobName As String, ByVal RelativePath As String) As Boolean
    ' Load the job status collection
    '-------------------------------
    If File.Exists(m_Filename) Then
      If LoadJobStatusList(True) = False Then
        Return False  ' Failed to load the Job Status...signal an error
      End If
    Else
      Return True  ' Nothing to delete if there is no Job Status File!
    End If

    ' Update existing status information if file exists
    '--------------------------------------------------
    Dim idx As Integer
    idx = -1

    If Not m_JobStatus Is Nothing Then

      idx = m_JobStatus.IndexOf(JobName)

      If idx >= 0 Then
        ' Removes by position, using the index found by name just above.
        m_JobStatus.Remove(idx)
        If Not WriteJobStatusFile() Then
          m_JobStatus = Nothing
          Return False
        End If
        m_JobStatus = Nothing
      End If
    End If

    Cleanup()

    Return True
  End Function
  ''' <summary>
  ''' The file is opened for reading with FileShare.ReadWrite, so other processes may still open it
  ''' for writing. ForUpdate opens it for writing too and lets others only read, and the write that
  ''' follows goes through the same stream, so no other update comes between the read and the write.
  ''' The Finally block bases the result only on whether a list was deserialized.
  ''' </summary>
  Public Function LoadJobStatusList(Optional ByVal ForUpdate As Boolean = False) As Boolean
    ' Every load first drops the old list and closes any held stream, so a handle left open by an
    ' earlier read is released before the file is opened again.
    LoadJobStatusList = True
    m_JobStatus = Nothing
    Cleanup()

    Try

      ' If no handle can be had, neither branch sets the result; the Finally block then returns
      ' False, because m_JobStatus is still Nothing.
      If GetLockedFileHandle(FileMode.Open, If(ForUpdate, FileAccess.ReadWrite, FileAccess.Read), If(ForUpdate, FileShare.Read, FileShare.ReadWrite)) Then
        If Not infile_stream Is Nothing Then
          Dim serializer As XmlSerializer
          serializer = New XmlSerializer(GetType(CRJobStatusCollection))
          Dim settings As New XmlReaderSettings
          ' With DTDs prohibited and no resolver, the reader fetches no external entities while it
          ' parses the file.
          settings.DtdProcessing = DtdProcessing.Prohibit
          settings.XmlResolver = Nothing
          ' After a successful load the stream stays open. A read-only load keeps it until Cleanup
          ' or the next load, and an update load keeps it for the write that follows.
          m_JobStatus = serializer.Deserialize(XmlReader.Create(infile_stream, settings))
          LoadJobStatusList = True
        Else
          LoadJobStatusList = False 'Could not get locked file handle?!
        End If
      End If

    Catch ex As Exception
      LoadJobStatusList = False
      m_JobStatus = Nothing
      Cleanup()
    Finally
      If m_JobStatus Is Nothing Then
        LoadJobStatusList = False
        Cleanup()
      Else
        LoadJobStatusList = True      ' only called after status update occurs
      End If
    End Try
  End Function
  ''' <summary>
  ''' Serializes m_JobStatus to the file and returns True on success. The Finally block always
  ''' closes the stream, so the lock taken by an update load is released after each write.
  ''' </summary>
  Private Function WriteJobStatusFile() As Boolean

    WriteJobStatusFile = False

    Try
      ' A stream held from LoadJobStatusList(True) is emptied and written. Otherwise FileMode.Create
      ' replaces the whole file. FileShare.Read still lets readers open it during the write.
      If Not infile_stream Is Nothing AndAlso infile_stream.CanWrite Then infile_stream.SetLength(0) Else Cleanup()
      ' OrElse skips the open whenever a writable stream is already held from the load.
      If Not infile_stream Is Nothing OrElse GetLockedFileHandle(FileMode.Create, FileAccess.Write, FileShare.Read) Then
        Dim serializer As XmlSerializer
        serializer = New XmlSerializer(GetType(CRJobStatusCollection))
        serializer.Serialize(infile_stream, m_JobStatus)
        WriteJobStatusFile = True
      Else
        WriteJobStatusFile = False
      End If
    Catch ex As Exception
      WriteJobStatusFile = False
    Finally
      Cleanup()
    End Try

  End Function
  ''' <summary>
  ''' Opens m_Filename into infile_stream with the given mode, access and sharing. If every attempt
  ''' fails with m_FileTimeout at 30, there are 31 attempts and 31 one-second sleeps, about 31
  ''' seconds, before False comes back.
  ''' </summary>
  Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess, ByVal fs As FileShare) As Boolean
    Dim KeepTrying As Boolean = True
    Dim TryCount As Integer
    Dim FileOpenSuccessful As Boolean

    FileOpenSuccessful = False
    TryCount = 0

    While KeepTrying = True
      Try
        '--------------------------------------
        'Open in try/catch to avoid Win exception
        'to user
        infile_stream = New FileStream(m_Filename, _
                                       fm, _
                                       fa, _
                                       fs)
        '-------------------------------------------
        'Need to do this after exception catch block
        '-------------------------------------------
        FileOpenSuccessful = True
        KeepTrying = False

      Catch ex As Exception
        ' Every exception leads to a retry, including a missing file under FileMode.Open, so such
        ' a call waits out the full timeout before failing.
        infile_stream = Nothing
        KeepTrying = True
      Finally
        ' This Finally block also runs after a successful open, where it only ends the loop
        ' without sleeping.
        If Not FileOpenSuccessful Then
          TryCount = TryCount + 1

          System.Threading.Thread.Sleep(1000)

          If TryCount > m_FileTimeout Then
            KeepTrying = False 'signals no more tries
          End If

        Else
          KeepTrying = False 'signals no more tries
        End If
      End Try

    End While

    If infile_stream Is Nothing Then
      FileOpenSuccessful = False
    End If

    Return FileOpenSuccessful

  End Function
  ''' <summary>
  ''' Always returns a table named JobStatus. When loading fails or there is no list, the table has
  ''' no columns; otherwise it has one row per record with the enums given by name. JobPath and
  ''' ProcessID are not included.
  ''' </summary>
  Public Function GetDataTable() As DataTable

    If LoadJobStatusList() = False Then
      Dim dt As New DataTable("JobStatus")
      Return dt
    End If

    If Not m_JobStatus Is Nothing Then
      Dim dt As New DataTable("JobStatus")
      Dim dr As DataRow
      dt.Columns.Add(New DataColumn("JobName"))
      dt.Columns.Add(New DataColumn("JobType"))
      dt.Columns.Add(New DataColumn("JobStatus"))
      dt.Columns.Add(New DataColumn("JobRunFromDate"))
      dt.Columns.Add(New DataColumn("JobRunFromTime"))
      dt.Columns.Add(New DataColumn("JobRunToDate"))
      dt.Columns.Add(New DataColumn("JobRunToTime"))

      Dim de As System.Collections.IEnumerator
      Dim jsTest As CRJobStatus
      de = m_JobStatus.GetEnumerator()
      ' Rows follow the order of the records in the collection.
      While de.MoveNext()
        jsTest = de.Current
        dr = dt.NewRow()
        dr("JobName") = jsTest.JobName
        dr("JobType") = jsTest.JobType.ToString()
        dr("JobStatus") = jsTest.JobStatus.ToString()
        dr("JobRunFromDate") = jsTest.RunFromDate
        dr("JobRunFromTime") = jsTest.RunFromTime
        dr("JobRunToDate") = jsTest.RunToDate
        dr("JobRunToTime") = jsTest.RunToTime
        dt.Rows.Add(dr)
      End While

      Return dt
    Else
      Dim dt As New DataTable("JobStatus")
      Return dt
    End If
  End Function
End Class
