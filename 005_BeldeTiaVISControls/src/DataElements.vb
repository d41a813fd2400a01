Option Strict On
Option Explicit On

Imports System
Imports System.Collections
Imports System.Timers

' <summary>
' Custom exception class for the different BeldeTia VIS classes
' </summary>
Public Class VISException
    Inherits Exception

    ' <summary>
    ' Default constructor
    ' </summary>
    Public Sub New()
        MyBase.New()  ' Call the base class constructor.
    End Sub

    ' <summary>
    ' 1 parameter constructor
    ' </summary>
    ' <param name="message">Message for the exception</param>
    Public Sub New(ByVal message As String)
        MyBase.New(message) ' Call the base class constructor.
    End Sub

    ' <summary>
    ' 2 parameter new functions
    ' </summary>
    ' <param name="message">Message for the exception</param>
    ' <param name="inner">Inner exception</param>
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner) 'Call the base class constructor.
    End Sub
End Class

' <summary>
' Class that contains the Job information for directories.
' </summary>
Public Class VISDirectoryInfo
    ' <summary>
    ' Node for the tree view
    ' </summary>
    Public Node As String = ""
    ' <summary>
    ' Tag information for the tree view node
    ' </summary>
    Public Tag As String = ""
    ' <summary>
    ' Collection of Nodes for the innertree
    ' </summary>
    Public Nodes As New ArrayList
End Class

' <summary>
' Stores the information on a particular job
' </summary>
Public Class JobStatus
    ' <summary>
    ' Status of the job request from the server
    ' </summary>
    Enum JobStatusRequestStatusTypes
        Success
        [Error]
    End Enum

    ' <summary>
    ' Status for the Job
    ' </summary>
    Enum JobStatusTypes
        ''' <summary>
        ''' Members are numbered 0 upward in declared order, so inserting or reordering members
        ''' changes the numeric value of every later status.
        ''' </summary>
        Aborted
        Finished
        NotCompiled
        Ready
        Running
        Stopped
    End Enum

    ' <summary>
    ' Types of Jobs
    ' </summary>
    Enum JobTypes
        Job
        Batch
    End Enum

    ' <summary>
    ' The status of the request from the server
    ' </summary>
    Public RequestStatus As JobStatusRequestStatusTypes
    ' <summary>
    ' The message returned from the server
    ' </summary>
    Public RequestMessage As String

    ' <summary>
    ' The name of the job
    ' </summary>
    Public JobName As String = ""
    ' <summary>
    ' The status of the job.
    ' </summary>
    Public JobStatus As JobStatusTypes = JobStatusTypes.NotCompiled
    ' <summary>
    ' There are two types of actions, Jobs and Batch
    ' </summary>
    ' <value></value>
    ' <remarks></remarks>
    Public JobType As JobTypes = JobTypes.Job
    ' <summary>
    ' The location where this job is stored
    ' jPack\Jobs
    ' </summary>
    Public JobPath As String = ""

    ' <summary>
    ' The ProcessID that this Job is running under
    ' </summary>
    Public ProcessID As String = "0"

    ' <summary>
    ' The time that this job was run
    ' </summary>
    ' <value></value>
    ' <remarks></remarks>
    Public RunFromDateTime As DateTime = CType(Nothing, DateTime)
    ' <summary>
    ' The time that this job last ran until
    ' </summary>
    ' <value></value>
    ' <remarks></remarks>
    Public RunToDateTime As DateTime = CType(Nothing, DateTime)

    ''' <summary>
    ''' RunFromDateTime and RunToDateTime start as DateTime.MinValue, the value Nothing converts to.
    ''' ProcessID starts as the string "0".
    ''' </summary>
    Public Sub New()
        RequestStatus = JobStatusRequestStatusTypes.Success
        RequestMessage = ""
    End Sub
End Class


' <summary>
' Collection of JobStatus(s)
' </summary>
Public Class JobStatusCollection
    Inherits System.Collections.CollectionBase

    ' <summary>
    ' Adds a new JobStatus to the collection
    ' </summary>
    ' <param name="Value">JobStatus</param>
    Public Sub Add(ByVal Value As Object)
        ' Only values of type JobStatus are allowed.
        InnerList.Add(CType(Value, JobStatus))
    End Sub

    ' <summary>
    ' Adds a new JobStatus to the collection
    ' </summary>
    ' <param name="Value">JobStatus</param>
    Public Function Add(ByVal Value As JobStatus) As JobStatus
        ' Both Add overloads write straight to InnerList, so the CollectionBase OnValidate and
        ' OnInsert hooks never run. Nothing and duplicates are accepted. In the Object overload, a
        ' value of another type throws InvalidCastException from CType, while Nothing passes
        ' through.
        InnerList.Add(Value)
        Return Value
    End Function

    ''' <summary>
    ''' Same as Count; entries that are Nothing are counted too.
    ''' </summary>
    Public Function JobStatusCount() As Integer
        Return (List.Count)
    End Function

    ' <summary>
    ' Default property. When passed with an integer value the collection returns the corresponding JobStatus.
    ' </summary>
    ' <value></value>
    ' <remarks></remarks>
    Default Public Property Item(ByVal idx As Integer) As JobStatus
        Get
            Return CType(List.Item(idx), JobStatus)
        End Get
        Set(ByVal Value As JobStatus)
            ' The setter writes InnerList directly, skipping OnSet and OnValidate. An index
            ' outside 0 to Count - 1 throws ArgumentOutOfRangeException.
            InnerList.Item(idx) = Value
        End Set
    End Property

    ' <summary>
    ' Retrieves information based on the passed JobStatus object.
    ' </summary>
    ' <param name="js">JobStatus object</param>
    ' <returns>JobStatus</returns>
    Public Function ItemData(ByVal js As JobStatus) As JobStatus
        Dim idx As Integer

        ' js must already be in the collection. Otherwise IndexOf returns -1 and the lookup below
        ' throws ArgumentOutOfRangeException. Since JobStatus keeps reference equality, the result
        ' is the same object that was passed in.
        idx = Me.IndexOf(js)
        Return CType(InnerList.Item(idx), JobStatus)
    End Function

    ' <summary>
    ' Returns the JobStatus with the given job name, or a new JobStatus for that name
    ' </summary>
    ' <param name="JobName"></param>
    ' <returns>JobStatus</returns>
    Public Function ItemData(ByVal JobName As String) As JobStatus
        Dim idx As Integer
        Dim js As JobStatus

        ' A name that is not found yields a fresh JobStatus with default values that is not added
        ' to the collection. To keep it, it has to be added with Add.
        idx = Me.IndexOf(JobName)
        If idx >= 0 Then
            Return CType(InnerList.Item(idx), JobStatus)
        Else
            js = New JobStatus
            js.JobName = JobName
            Return js
        End If
    End Function

    ' <summary>
    ' Returns the index of the JobStatus as listed in the InnerList collection
    ' </summary>
    ' <param name="js"></param>
    ' <returns>JobStatus corresponding InnerList index</returns>
    Public Function IndexOf(ByVal js As JobStatus) As Integer
        Dim idx As Integer

        idx = Me.InnerList.IndexOf(js)
        Return idx
    End Function

    ' <summary>
    ' Returns the index of the JobStatus as listed in the InnerList collection
    ' </summary>
    ' <param name="Index">Job name</param>
    ' <returns>JobStatus corresponding InnerList index</returns>
    Public Function IndexOf(ByVal Index As String) As Integer
        Dim js As JobStatus
        Dim idx As Integer = -1

        ' The loop does not stop at the first match, so with duplicate names the last entry's
        ' index is returned, or -1 when none match. An entry that is Nothing throws
        ' NullReferenceException here.
        For Each js In InnerList
            If js.JobName = Index Then
                ' InnerList.IndexOf gives the first position of this object, which differs from
                ' the loop position only when the same object was added twice.
                idx = Me.InnerList.IndexOf(js)
            End If
        Next

        Return (idx)

    End Function

    ' <summary>
    ' Removes the specific item from the collection.
    ' </summary>
    ' <param name="js">JobStatus object</param>
    Public Sub Remove(ByVal js As JobStatus)
        ' Remove a specific JobStatus from the collection
        InnerList.Remove(js)
    End Sub

    ' <summary>
    ' Removes the specific item from the collection.
    ' </summary>
    ' <param name="Index">Index in collection of item to be removed.</param>
    Public Sub Remove(ByVal Index As Integer)
        Dim js As JobStatus
        ' Remove a specific JobStatus from the collection at the provided index.
        js = CType(List.Item(Index), JobStatus)

        ' InnerList.Remove deletes the first occurrence of this object, which is an earlier
        ' position than Index when the same object was added more than once. An index outside 0 to
        ' Count - 1 throws ArgumentOutOfRangeException in the lookup above.
        If (js Is Nothing = False) Then
            InnerList.Remove(js)
        End If
    End Sub
End Class


' <summary>
' Class that contains Job Statistic information to be passed into the VIS interface.
' </summary>
Public Class JobStatistics
    ' <summary>
    ' Status of the job request from the server
    ' </summary>
    Enum JobStatisticsRequestStatusTypes
        Success
        [Error]
    End Enum

    ' <summary>
    ' The status of the request from the server
    ' </summary>
    Public RequestStatus As JobStatisticsRequestStatusTypes
    ' <summary>
    ' The message returned from the server
    ' </summary>
    Public RequestMessage As String

    ' <summary>
    ' Specifies the name of the job
    ' </summary>
    Public JobName As String = ""
    ' <summary>
    ' Specified that object type that the statistics are for.
    ' </summary>
    Public ObjectName As String = ""
    ' <summary>
    ' Type of Object that the Statistics are for.
    ' (Job, InCon, ODrop, OServ)
    ' </summary>
    Public ObjectType As String = ""
    ' <summary>
    ' Number of Records Processed by the Object
    ' </summary>
    Public RecordCount As Long = 0
    ' <summary>
    ' Number of records per second being processed by the object
    ' </summary>
    Public RecordsPerSecond As Long = 0
    Public SecondsDiff As Long
    ' <summary>
    ' Current Status of the Job
    ' </summary>
    Public ObjectStatus As JobStatus.JobStatusTypes = JobStatus.JobStatusTypes.Ready
    ''' <summary>
    ''' Nothing converted to DateTime is DateTime.MinValue, so StartTime holds that value until it
    ''' is assigned.
    ''' </summary>
    Public StartTime As DateTime = CType(Nothing, DateTime)

    ''' <summary>
    ''' ObjectStatus starts as Ready, unlike JobStatus, which starts as NotCompiled.
    ''' </summary>
    Public Sub New()
        RequestStatus = JobStatisticsRequestStatusTypes.Success
        RequestMessage = ""
        SecondsDiff = 0
    End Sub
End Class

' <summary>
' Collection of JobStatistics
' </summary>
Public Class JobStatisticsCollection
    Inherits System.Collections.CollectionBase

    ' <summary>
    ' Adds a new JobStatistics to the collection
    ' </summary>
    ' <param name="Value">JobStatistics</param>
    Public Sub Add(ByVal Value As Object)
        ' Only values of type JobStatistics are allowed.
        InnerList.Add(CType(Value, JobStatistics))
    End Sub

    ' <summary>
    ' Adds a new JobStatistics to the collection
    ' </summary>
    ' <param name="Value">JobStatistics</param>
    ' <returns></returns>
    Public Function Add(ByVal Value As JobStatistics) As JobStatistics
        ' Only values of type JobStatistics are allowed.
        InnerList.Add(Value)
        Return Value
    End Function

    Public Function StatisticsCount() As Integer
        Return (List.Count)
    End Function

    ' <summary>
    ' Default property. When passed with an integer value the collection returns the corresponding JobStatistics.
    ' </summary>
    ' <value></value>
    ' <remarks></remarks>
    Default Public Property Item(ByVal idx As Integer) As JobStatistics
        Get
            Return CType(List.Item(idx), JobStatistics)
        End Get
        Set(ByVal Value As JobStatistics)
            ' As in JobStatusCollection, writes through InnerList skip the CollectionBase hooks.
            InnerList.Item(idx) = Value
        End Set
    End Property

    ' <summary>
    ' Retrieves information based on the passed JobStatistics object.
    ' </summary>
    ' <param name="js">JobStatistics object</param>
    ' <returns>JobStatistics</returns>
    Public Function ItemData(ByVal js As JobStatistics) As JobStatistics
        Dim idx As Integer

        idx = Me.IndexOf(js)
        ' idx is -1 when js is absent, and this line then throws ArgumentOutOfRangeException.
        Return CType(InnerList.Item(idx), JobStatistics)
    End Function

    ' <summary>
    ' Returns the index of the JobStatistics as listed in the InnerList collection
    ' </summary>
    ' <param name="js"></param>
    ' <returns>Index in InnerList</returns>
    Public Function IndexOf(ByVal js As JobStatistics) As Integer
        Dim idx As Integer

        idx = Me.InnerList.IndexOf(js)
        Return idx
    End Function

    ' <summary>
    ' Removes the specific item from the collection.
    ' </summary>
    ' <param name="js">JobStatistics object</param>
    Public Sub Remove(ByVal js As JobStatistics)
        ' Remove a specific JobStatistics from the collection
        InnerList.Remove(js)
    End Sub

    ' <summary>
    ' Removes the specific item from the collection.
    ' </summary>
    ' <param name="Index">Index in collection of item to be removed.</param>
    Public Sub Remove(ByVal Index As Integer)
        Dim js As JobStatistics
        ' Remove a specific JobStatistics from the collection at the provided index.
        js = CType(List.Item(Index), JobStatistics)

        ' Removes the first occurrence of the object, which may sit before Index if it was added
        ' twice.
        If (js Is Nothing = False) Then
            InnerList.Remove(js)
        End If
    End Sub
End Class

' <summary>
' Class that contains Log Events information to be passed into the VIS interface.
' </summary>
Public Class LogEvent
    ' <summary>
    ' Status of the job request from the server
    ' </summary>
    Enum LogEventRequestStatusTypes
        Success
        [Error]
    End Enum

    ' <summary>
    ' The status of the request from the server
    ' </summary>
    Public RequestStatus As LogEventRequestStatusTypes
    ' <summary>
    ' The message returned from the server
    ' </summary>
    Public RequestMessage As String

    ' <summary>
    ' Enum that specifies the type of log event in the log file
    ' </summary>
    Enum LogEventTypes
        ''' <summary>
        ''' Values run 0 to 3 in rising severity, Informational to Fatal.
        ''' </summary>
        Informational
        Warning
        [Error]
        Fatal
    End Enum
    ' <summary>
    ' The id of the process triggering the log event
    ' </summary>
    Public LogEventPID As Long = 0
    ' <summary>
    ' The id of the log event
    ' </summary>
    ' <value></value>
    ' <remarks></remarks>
    Public LogEventID As Long = 0
    ' <summary>
    ' The name of the job that triggered this log event
    ' </summary>
    Public LogEventJobName As String = ""
    ''' <summary>
    ''' New DateTime is DateTime.MinValue; the constructor replaces it.
    ''' </summary>
    Public LogEventDateTime As New System.DateTime
    ' <summary>
    ' The type of the Log event
    ' </summary>
    Public LogEventType As LogEventTypes = LogEventTypes.Informational
    ' <summary>
    '  The message of the log event
    ' </summary>
    Public LogEventMessage As String = ""

    Public Sub New()
        ' Stamped with the local client time at construction. It stays so unless a caller assigns
        ' the event's own time.
        LogEventDateTime = DateTime.Now
        RequestStatus = LogEventRequestStatusTypes.Success
        RequestMessage = ""
    End Sub
End Class

' <summary>
' Collection of Log events
' </summary>
Public Class LogEventCollection
    Inherits System.Collections.CollectionBase

    ' <summary>
    ' Local private counter for the number of Log events that have been added to the collection
    ' </summary>
    Private m_LogEventCounter As Long = 0

    ' <summary>
    ' Adds a new Logevent to the collection
    ' </summary>
    ' <param name="Value">Logevent</param>
    Public Sub Add(ByVal Value As Object)
        InnerList.Add(CType(Value, LogEvent))
        ' The counter only grows on Add. Remove does not lower it, so it counts additions rather
        ' than current entries.
        m_LogEventCounter = m_LogEventCounter + 1
    End Sub

    ' <summary>
    ' Adds a new Logevent to the collection
    ' </summary>
    ' <param name="Value">Logevent</param>
    ' <returns></returns>
    Public Function Add(ByVal Value As LogEvent) As LogEvent
        InnerList.Add(Value)
        m_LogEventCounter = m_LogEventCounter + 1
        Return Value
    End Function

    ' <summary>
    ' Private Counter that keeps track of the number of requested logevents from this collection
    ' </summary>
    ' <value></value>
    ' <remarks></remarks>
    Public Property LogEventCounterID() As Long
        Get
            Return m_LogEventCounter
        End Get
        Set(ByVal Value As Long)
            ' Setting the counter rebases later additions. If it is set to 100, two Adds give 102,
            ' while LogEventCount may be 2.
            m_LogEventCounter = Value
        End Set
    End Property


    Public Function LogEventCount() As Integer
        Return (List.Count)
    End Function

    ' <summary>
    ' Default property. When passed with a integer value the collection returns the corresponding Logevent.
    ' </summary>
    ' <value></value>
    ' <remarks></remarks>
    Default Public Property Item(ByVal idx As Integer) As LogEvent
        Get
            Return CType(List.Item(idx), LogEvent)
        End Get
        Set(ByVal Value As LogEvent)
            InnerList.Item(idx) = Value
        End Set
    End Property

    ' <summary>
    ' Retrieves information based on the passed LogEvent object.
    ' </summary>
    ' <param name="le">LogEvent object</param>
    ' <returns></returns>
    Public Function ItemData(ByVal le As LogEvent) As LogEvent
        Dim idx As Integer

        idx = Me.IndexOf(le)
        ' le must be in the collection, or idx is -1 and this throws ArgumentOutOfRangeException.
        Return CType(InnerList.Item(idx), LogEvent)
    End Function

    ' <summary>
    ' Returns the index of the specific Log Event
    ' </summary>
    ' <param name="le">LogEvent</param>
    ' <returns>Integer</returns>
    Public Function IndexOf(ByVal le As LogEvent) As Integer
        Dim idx As Integer

        idx = Me.InnerList.IndexOf(le)
        Return idx
    End Function

    ' <summary>
    ' Removes the specific item from the collection.
    ' </summary>
    ' <param name="le">LogEvent object</param>
    Public Sub Remove(ByVal le As LogEvent)
        ' Remove a specific LogEvent from the collection
        InnerList.Remove(le)
    End Sub

    ' <summary>
    ' Removes the specific item from the collection.
    ' </summary>
    ' <param name="Index">Index in collection of item to be removed.</param>
    Public Sub Remove(ByVal Index As Integer)
        Dim le As LogEvent
        ' Remove a specific LogEvent from the collection at a specific index.
        le = CType(List.Item(Index), LogEvent)

        ' Removes the first occurrence of the object, which may sit before Index if it was added
        ' twice.
        If (le Is Nothing = False) Then
            InnerList.Remove(le)
        End If
    End Sub
End Class

' <summary>
' Class to keep track of the Appplication Domains currently accessible on the log file.
' </summary>
Public Class ApplicationDomain
    ' <summary>
    ' Status of the job request from the server
    ' </summary>
    Enum ApplicationDomainRequestStatusTypes
        Success
        [Error]
    End Enum

    ' <summary>
    ' The status of the request from the server
    ' </summary>
    Public RequestStatus As ApplicationDomainRequestStatusTypes
    ' <summary>
    ' The message returned from the server
    ' </summary>
    Public RequestMessage As String

    ' <summary>
    ' The file path to the appdomain
    ' </summary>
    Public FilePath As String = ""
    Public ApplicationDomainName As String = ""
    Public Version As String = ""
    Public CreatedOn As String = ""
    Public UserWhoCreated As String = ""

    Public Sub New()
        RequestStatus = ApplicationDomainRequestStatusTypes.Success
        RequestMessage = ""
    End Sub
End Class

' <summary>
' Collection of ApplicationDomain
' </summary>
Public Class ApplicationDomainCollection
    Inherits System.Collections.CollectionBase

    ' <summary>
    ' Local copy of the number of ApplicationDomains added to the collection
    ' </summary>
    Private m_AppDomainCounter As Long = 0

    ' <summary>
    ' Adds a new ApplicationDomain to the collection
    ' </summary>
    ' <param name="Value">ApplicationDomain</param>
    Public Sub Add(ByVal Value As Object)
        ' Only values of type ApplicationDomain are allowed.
        InnerList.Add(CType(Value, ApplicationDomain))
        ' Counts additions; removals do not decrease it.
        m_AppDomainCounter += 1
    End Sub

    ' <summary>
    ' Adds a new ApplicationDomain to the collection
    ' </summary>
    ' <param name="Value">ApplicationDomain</param>
    ' <returns></returns>
    Public Function Add(ByVal Value As ApplicationDomain) As ApplicationDomain
        ' Only values of type ApplicationDomain are allowed.
        InnerList.Add(Value)
        m_AppDomainCounter += 1
        Return Value
    End Function

    Public Function AppDomainCount() As Integer
        Return List.Count
    End Function

    ' <summary>
    ' Default property. When passed with an integer value the collection returns the corresponding ApplicationDomain.
    ' </summary>
    Default Public Property Item(ByVal idx As Integer) As ApplicationDomain
        Get
            Return CType(List.Item(idx), ApplicationDomain)
        End Get
        Set(ByVal Value As ApplicationDomain)
            InnerList.Item(idx) = Value
        End Set
    End Property

    ' <summary>
    ' Retrieves information based on the passed ApplicationDomain object.
    ' </summary>
    ' <param name="ad">ApplicationDomain object</param>
    ' <returns>ApplicationDomain</returns>
    Public Function ItemData(ByVal ad As ApplicationDomain) As ApplicationDomain
        Dim idx As Integer

        idx = Me.IndexOf(ad)
        ' ad must be in the collection, or idx is -1 and this throws ArgumentOutOfRangeException.
        Return CType(InnerList.Item(idx), ApplicationDomain)
    End Function

    ' <summary>
    ' Returns the index of the specific ApplicationDomain
    ' </summary>
    ' <param name="ad">ApplicationDomain</param>
    ' <returns>Index</returns>
    Public Function IndexOf(ByVal ad As ApplicationDomain) As Integer
        Dim idx As Integer

        idx = Me.InnerList.IndexOf(ad)
        Return idx
    End Function

    ' <summary>
    ' Removes the specific item from the collection.
    ' </summary>
    ' <param name="ad">ApplicationDomain object</param>
    Public Sub Remove(ByVal ad As ApplicationDomain)
        ' Remove a specific ApplicationDomain from the collection
        InnerList.Remove(ad)
    End Sub

    ' <summary>
    ' Removes the specific item from the collection.
    ' </summary>
    ' <param name="Index">Index in collection of item to be removed.</param>
    Public Sub Remove(ByVal Index As Integer)
        Dim ad As ApplicationDomain
        ' Remove a specific ApplicationDomain from the collection at a specific index.
        ad = CType(List.Item(Index), ApplicationDomain)

        If (ad Is Nothing = False) Then
            InnerList.Remove(ad)
        End If
    End Sub
End Class

' <summary>
' Class to keep track of the parameters.
' </summary>
Public Class Parameter
    ' <summary>
    ' Status of the job request from the server
    ' </summary>
    Enum ParameterRequestStatusTypes
        Success
        [Error]
    End Enum

    ' <summary>
    ' The status of the request from the server
    ' </summary>
    Public RequestStatus As ParameterRequestStatusTypes
    ' <summary>
    ' The message returned from the server
    ' </summary>
    Public RequestMessage As String

    ' <summary>
    ' Parameter name
    ' </summary>
    Public pName As String = ""
    ' <summary>
    ' Parameter value
    ' </summary>
    Public pValue As String = ""

    Public Sub New()
        RequestStatus = ParameterRequestStatusTypes.Success
        RequestMessage = ""
    End Sub
End Class

' <summary>
' Collection of Parameters
' </summary>
Public Class ParameterCollection
    Inherits System.Collections.CollectionBase

    ' <summary>
    ' Adds a new Parameter to the collection
    ' </summary>
    ' <param name="Value">Parameter</param>
    Public Sub Add(ByVal Value As Object)
        ' Only values of type Parameter are allowed.
        InnerList.Add(CType(Value, Parameter))
    End Sub

    ' <summary>
    ' Adds a new Parameter to the collection
    ' </summary>
    ' <param name="Value">Parameter</param>
    ' <returns>Paramter</returns>
    Public Function Add(ByVal Value As Parameter) As Parameter
        ' Only values of type Parameter are allowed.
        InnerList.Add(Value)
        Return Value
    End Function

    Public Function ParameterCount() As Integer
        Return (List.Count)
    End Function

    ' <summary>
    ' Default property. When passed with an integer value the collection returns the corresponding Parameter.
    ' </summary>
    ' <value></value>
    ' <remarks></remarks>
    Default Public Property Item(ByVal idx As Integer) As Parameter
        Get
            Return CType(List.Item(idx), Parameter)
        End Get
        Set(ByVal Value As Parameter)
            InnerList.Item(idx) = Value
        End Set
    End Property

    ' <summary>
    ' Retrieves information based on the passed Parameter object.
    ' </summary>
    ' <param name="param">Parameter object</param>
    ' <returns>Paramter</returns>
    Public Function ItemData(ByVal param As Parameter) As Parameter
        Dim idx As Integer

        idx = Me.IndexOf(param)
        ' param must be in the collection, or idx is -1 and this throws
        ' ArgumentOutOfRangeException.
        Return CType(InnerList.Item(idx), Parameter)
    End Function

    ' <summary>
    ' Returns the index of the Parameter as listed in the InnerList collection
    ' </summary>
    ' <param name="param">Parameter</param>
    ' <returns>Index in InnerList</returns>
    Public Function IndexOf(ByVal param As Parameter) As Integer
        Dim idx As Integer

        idx = Me.InnerList.IndexOf(param)
        Return idx
    End Function

    ' <summary>
    ' Returns the index of the Parameter as listed in the InnerList collection
    ' </summary>
    ' <param name="pName">Parameter name</param>
    ' <returns>Index in InnerList</returns>
    Public Function IndexOf(ByVal pName As String) As Integer
        Dim idx As Integer = -1
        Dim param As Parameter

        ' There is no early exit, so with duplicate names the last match's index wins, or -1 when
        ' none match.
        For Each param In InnerList
            ' The match ignores case and surrounding spaces, so " timeout " finds "TIMEOUT".
            ' ToUpper follows the current culture. A Nothing name, whether passed in or stored,
            ' throws NullReferenceException.
            If param.pName.ToUpper.Trim = pName.ToUpper.Trim Then
                idx = Me.InnerList.IndexOf(param)
            End If
        Next

        Return (idx)

    End Function

    ' <summary>
    ' Removes the specific item from the collection.
    ' </summary>
    ' <param name="param">Parameter object</param>
    Public Sub Remove(ByVal param As Parameter)
        ' Remove a specific Parameter from the collection
        InnerList.Remove(param)
    End Sub

    ' <summary>
    ' Removes the specific item from the collection.
    ' </summary>
    ' <param name="Index">Index in collection of item to be removed.</param>
    Public Sub Remove(ByVal Index As Integer)
        Dim param As Parameter
        ' Remove a specific Parameter from the collection at the provided index.
        param = CType(List.Item(Index), Parameter)

        ' Removes the first occurrence of the object, which may sit before Index if it was added
        ' twice.
        If (param Is Nothing = False) Then
            InnerList.Remove(param)
        End If
    End Sub
End Class

' <summary>
' VIS interface class for the BeldeTia Admin console
' </summary>
Public Class VISServerStatus
    Enum VISRequestStatusTypes
        Success
        [Error]
    End Enum

    Public RequestStatus As VISRequestStatusTypes
    Public RequestMessage As String

    Public Sub New()
        RequestStatus = VISRequestStatusTypes.Success
        RequestMessage = ""
    End Sub
End Class
