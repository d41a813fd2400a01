' Wraps a server connection in a blocking send-and-wait helper. A caller sends an object, starts a
' 500 ms timer and then sleeps in a polling loop until m_completed is set. Three things can set
' it: the DataReceived handler when the expected command arrives, the ConnectionClosed handler, or
' a timer tick that finds a deferred reply or passes the tick limit. Those handlers share
' m_completed, m_RecFlag, m_Object and m_TimeoutCounter with the caller, and they change them
' under m_Lock. Reset binds a connection, clears the per-request state and re-attaches each
' handler once, so call it (or Connect) before any Send.
Option Explicit On 
Option Strict On

Imports PelreTo
Imports System.Threading
Imports System.Timers

Public Class VISServerInterface

    ' Timer control
    Private WithEvents m_Timer As New System.Timers.Timer
    Private m_Conn As PririRia.SmartConnection
    ''' <summary>
    ''' Set when a reply is accepted but completion is left to the next timer tick. This happens for
    ''' a server error, or when no command is expected.
    ''' </summary>
    Private m_RecFlag As Boolean
    Private m_Object As Object
    Private m_SendObject As Object
    ''' <summary>
    ''' Counted in timer ticks, not seconds. Reset stores seconds times two, so 30 seconds becomes
    ''' 60 ticks of 500 ms.
    ''' </summary>
    Private m_Timeout As Integer    ' Timeout in .5 seconds
    ''' <summary>
    ''' Ticks since the last reset on which no reply was flagged. It is compared against m_Timeout.
    ''' </summary>
    Private m_TimeoutCounter As Integer
    Private m_TimeoutInSeconds As Integer
    ''' <summary>
    ''' Command name that ends a wait. If it is Nothing, the data handler turns it into "CONNECT".
    ''' If it is blank, any received object is kept and the wait ends on the next tick.
    ''' </summary>
    Private m_ExpectedReturnCommand As String
    Private m_SendOnShowDialog As Boolean
    Private m_TimedOutFlag As Boolean
    Private m_Username As String
    Private m_Password As String
    Private m_Server As String
    Private m_Port As String
    ''' <summary>
    ''' Becomes True once PROCESSCLIENTINFO has been sent. Connect also waits when it is set, even
    ''' if the timer is off.
    ''' </summary>
    Private ClientInfoSent As Boolean
    Private m_ConnObject As Object
    Private m_LastError As String
    ''' <summary>
    ''' When True, the next tick stops the timer, completes the wait and clears the flag again.
    ''' </summary>
    Private m_KillFlag As Boolean
    ''' <summary>
    ''' The single flag polled by every waiting loop. It is cleared before each send and set by
    ''' whichever handler ends the wait.
    ''' </summary>
    Private m_completed As Boolean
    Private m_ValidConnection As Boolean
    ' The timer thread, the receiving thread and the caller change the wait flags under this lock,
    ' so a late tick of one request cannot end the wait of the next.
    Private m_Lock As New Object


    ''' <summary>
    ''' No connection exists until Connect runs. The 600 here counts raw ticks, which at 500 ms is
    ''' 300 seconds.
    ''' </summary>
    Public Sub New()
        m_Timer.Enabled = False
        m_Timer.Interval = 500
        m_Conn = Nothing
        m_Timeout = 600
        ClientInfoSent = False
        m_ConnObject = Nothing
        m_ValidConnection = False
        m_TimedOutFlag = False
        m_KillFlag = False
    End Sub

    ''' <summary>
    ''' Reset sets a property on ptrConn before any check, so ptrConn must not be Nothing. The
    ''' connection is marked valid and client info as sent without contacting the server.
    ''' </summary>
    Public Sub New(ByRef ptrConn As PririRia.SmartConnection, ByVal TimeoutInSeconds As Integer)
        m_Timer.Enabled = False
        m_Timer.Interval = 500
        Me.Reset(ptrConn, TimeoutInSeconds)
        ClientInfoSent = True
        m_ConnObject = Nothing
        m_ValidConnection = True
        m_TimedOutFlag = False
        m_KillFlag = False
    End Sub

    Public ReadOnly Property ConnectionInfo() As Object
        Get
            Return m_ConnObject
        End Get
    End Property

    ''' <summary>
    ''' Holds ticks, not seconds. Every Reset overwrites it with twice its seconds argument.
    ''' </summary>
    Public Property Timeout() As Integer
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public Property ConnectionObject() As PririRia.SmartConnection
        Get
            Return m_Conn
        End Get
        Set(ByVal Value As PririRia.SmartConnection)
            m_Conn = Value
        End Set
    End Property

    Public ReadOnly Property ConnectionValid() As Boolean
        Get
            Return m_ValidConnection
        End Get
    End Property

    Public Property UserName() As String
        Get
            Return m_Username
        End Get
        Set(ByVal Value As String)
            m_Username = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
        End Set
    End Property

    Public Property ServerName() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
        End Set
    End Property

    Public Property Port() As String
        Get
            Return m_Port
        End Get
        Set(ByVal Value As String)
            m_Port = Value
        End Set
    End Property

    Public Property [ExpectedReturnCommand]() As String
        Get
            Return m_ExpectedReturnCommand
        End Get
        Set(ByVal Value As String)
            m_ExpectedReturnCommand = Value
        End Set
    End Property

    ''' <summary>
    ''' After a Send, this holds the matched reply command. It is Nothing after a time-out, a server
    ''' error or a SENDCLIENTINFO exchange.
    ''' </summary>
    Public Property [ReturnObject]() As Object
        Get
            Return m_Object
        End Get
        Set(ByVal Value As Object)
            m_Object = Value
        End Set
    End Property

    Public Property [SendObject]() As Object
        Get
            Return m_SendObject
        End Get
        Set(ByVal Value As Object)
            m_SendObject = Value
        End Set
    End Property

    ''' <summary>
    ''' True only when the tick limit was passed. The next Reset clears it.
    ''' </summary>
    Public ReadOnly Property [TimedOutFlag]() As Boolean
        Get
            Return m_TimedOutFlag
        End Get
    End Property

    ''' <summary>
    ''' Each step has its own Try, so a failure while unhooking still lets Disconnect run. Clearing
    ''' m_Conn makes later Send calls skip sending.
    ''' </summary>
    Public Sub CloseConnection()
        If m_Conn Is Nothing = False Then

            Try
                UnHookEvents()
            Catch
            End Try
            Try
                m_Conn.Disconnect()
            Catch
            End Try
            m_Conn = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Builds the text from the message, the inner message in brackets, the udf label and, after a
    ''' blank line, the stack trace. When Ex is Nothing, Msg is never assigned and Nothing is
    ''' returned.
    ''' </summary>
    Private Function ProcessException(ByVal Ex As Exception, ByVal udf As String) As String
        Dim Msg As String
        Dim EOL As String = vbNewLine

        If Ex Is Nothing = False Then
            Msg = Ex.Message
            If Ex.InnerException Is Nothing = False Then
                Msg = Msg & EOL & " [" & Ex.InnerException.Message & "]"
            End If

            If udf Is Nothing = False Then
                Msg = Msg & EOL & udf
            End If

            If Ex.StackTrace Is Nothing = False Then
                Msg = Msg & EOL & EOL & Ex.StackTrace
            End If

        End If
        Return Msg
    End Function

    ''' <summary>
    ''' Returns False only when no valid connection is obtained or an exception is caught. A server
    ''' time-out still returns True, as the wait comment below notes.
    ''' </summary>
    Public Function Connect() As Boolean
        Dim gFuncs As New PelreTo.PririRia.CRGlobalFunctions

        m_LastError = ""
        Connect = True
        m_ValidConnection = False
        ClientInfoSent = False
        m_completed = False

        ' Close any existing connection
        If gFuncs.ValidateConnection(m_Conn, False) = True Then
            m_Conn.Disconnect()
            m_Conn = Nothing
        End If

        Try
            ' Create a new connection
            m_Conn = New PelreTo.PririRia.SmartConnection
            m_Conn.RunInBackground = True

            ' Set the DataReceived event so we can process the message once we get it
            AddHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
            AddHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed
            ' Removing before adding keeps one timer subscription across repeated Connect calls.
            ' Two subscriptions would count each tick twice and halve the time-out.
            RemoveHandler m_Timer.Elapsed, AddressOf CRSendAndWait_TimerTick
            AddHandler m_Timer.Elapsed, AddressOf CRSendAndWait_TimerTick
            ' Connect to the server
            m_Conn.Synchronize(Nothing)
            m_Conn.ConnectTo(m_Server, CInt(m_Port))


            If m_Conn Is Nothing = False Then
                If m_Conn.ConnectionValid = False Then
                    Connect = False
                    m_LastError = "Unable to obtain a connection, Connection Object returned was Null"
                End If
            Else
                m_LastError = "Unable to obtain a connection, Connection Object returned was Null"
                Connect = False

            End If

            If Connect = True Then
                ' Wait here until the connect command comes back or the timer times out
                If gFuncs.ValidateConnection(m_Conn, False) = True Then
                    ' The timer drives the time-out count while the loop below waits for the
                    ' CONNECT reply.
                    m_Timer.Enabled = True
                Else
                    m_Timer.Enabled = False
                    Connect = False
                End If

                ' This blocks the calling thread. The loop ends only when m_completed is set,
                ' either by CRSendAndWait_DataReceived, ServerConnectionClosed or
                ' CRSendAndWait_TimerTick. Connect stays True after the wait, so a
                ' time-out shows only in TimedOutFlag and m_LastError. The reply to the server's
                ' SENDCLIENTINFO stops the timer (Reset) before it completes, so it is waited for too.
                If m_Timer.Enabled = True OrElse ClientInfoSent Then
                    While True
                        If m_completed = True Then
                            m_Timer.Enabled = False
                            Exit While
                        End If
                        System.Threading.Thread.Sleep(500)
                    End While
                End If
            End If


        Catch ex As Exception
            Connect = False
            m_LastError = ProcessException(ex, "CRServerInterface.Connect")
        Finally

        End Try
    End Function

    Public Sub ServerConnectionClosed()
        ' Stops the timer and marks the wait complete so a waiting loop ends.
        m_Timer.Enabled = False
        m_completed = True
    End Sub

    ''' <summary>
    ''' Called from the data handler when the server sends SENDCLIENTINFO, so it runs while that
    ''' handler holds m_Lock. Reset re-enters the same lock on the same thread, which SyncLock
    ''' allows. The reply carries the upper-cased host name and the first address the host resolves
    ''' to.
    ''' </summary>
    Public Sub SendClientInfoToServer(ByVal obj As Object)
        Dim clientInfo As New PelreTo.PririRia.SoltaRixInfo
        Dim command As New PelreTo.PririRia.CRProcessCommand("PROCESSCLIENTINFO", PelreTo.PririRia.CRProcessCommand.CRCommandState.DoThisCommand)

        clientInfo.DNSName = UCase(System.Net.Dns.GetHostName())
        clientInfo.IPAddress = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName).AddressList(0).ToString

        command.ObjectToProcess = clientInfo

        Dim gfuncs As New PelreTo.PririRia.CRGlobalFunctions

        If gfuncs.ValidateConnection(m_Conn, True) = True Then
            m_Conn.Send(command)
            ClientInfoSent = True
        End If
        gfuncs = Nothing

        ' Reset the Timer
        Reset(m_Conn, 600)

        m_ValidConnection = True
        ' The object that came with SENDCLIENTINFO is kept and exposed through ConnectionInfo.
        m_ConnObject = obj
    End Sub

    ''' <summary>
    ''' Stops the timer and clears the wait state under m_Lock, so a tick already running cannot see
    ''' a half-reset state. The seconds argument becomes ticks, for example 30 to 60. The handlers
    ''' are attached only when the connection passes validation.
    ''' </summary>
    Public Sub Reset(ByRef myConn As PririRia.SmartConnection, ByVal iTimeout As Integer)
        Dim gfuncs As New PelreTo.PririRia.CRGlobalFunctions
        SyncLock m_Lock

        m_Timer.Enabled = False

        m_RecFlag = False
        m_TimeoutCounter = 0
        m_Object = Nothing
        m_Conn = myConn
        ' Dereferences myConn before validation, so a Nothing argument throws here.
        m_Conn.RunInBackground = True
        m_TimedOutFlag = False
        m_Timer.Interval = 500
        m_Timeout = iTimeout * 2
        m_TimeoutInSeconds = iTimeout

        If gfuncs.ValidateConnection(m_Conn, True) Then
            Try
                ' RemoveHandler on a delegate that is not attached has no effect, so this sequence
                ' always leaves exactly one subscription per event. The Finally re-attaches even
                ' if a removal throws.
                RemoveHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
                RemoveHandler m_Timer.Elapsed, AddressOf CRSendAndWait_TimerTick
                RemoveHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed
            Catch ex As Exception

            Finally
                AddHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
                AddHandler m_Timer.Elapsed, AddressOf CRSendAndWait_TimerTick
                AddHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed
            End Try

        End If

        End SyncLock
        gfuncs = Nothing

    End Sub


    ''' <summary>
    ''' Detaches only when the connection still validates; otherwise the handlers stay attached.
    ''' </summary>
    Public Sub UnHookEvents()
        Dim gfuncs As New PelreTo.PririRia.CRGlobalFunctions

        If m_Conn Is Nothing = False Then
            If gfuncs.ValidateConnection(m_Conn, False) = True Then
                Try
                    ' Unhook from the events
                    RemoveHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
                    m_Timer.Enabled = False
                    RemoveHandler m_Timer.Elapsed, AddressOf CRSendAndWait_TimerTick
                    RemoveHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed
                Catch ex As Exception

                End Try
            End If
        End If
        gfuncs = Nothing
    End Sub

    ''' <summary>
    ''' Has no limit of its own and relies on a handler to set m_completed. A caller can therefore
    ''' block for up to m_Timeout ticks plus one 500 ms poll, or longer if the timer never runs.
    ''' </summary>
    Private Sub _WaitForProcessingToComplete()
        While True
            ' Sleep and check if we should be done
            If m_completed = True Then
                m_Timer.Enabled = False
                Exit While
            End If
            System.Threading.Thread.Sleep(500)
        End While
    End Sub

    ''' <summary>
    ''' The order is clear the flag, send, start the timer, then wait. Clearing first stops a True
    ''' left by the previous request from ending this wait at once. If validation fails, it returns
    ''' immediately and ReturnObject is unchanged.
    ''' </summary>
    Public Sub Send(ByVal obj As Object)
        'Guard Against connection not being there yet
        Dim gfuncs As New PelreTo.PririRia.CRGlobalFunctions

        If gfuncs.ValidateConnection(m_Conn, True) = True Then
            m_completed = False
            m_Conn.Send(obj)
            ' Wait here until the connect command comes back or the timer times out
            m_Timer.Enabled = True

            _WaitForProcessingToComplete()

        End If
        gfuncs = Nothing
    End Sub

    Public Sub Send(ByVal obj As Object, ByVal ExpectedReturnCmd As String)
        ' Stored before validation, so the expected command changes even when nothing is sent.
        m_ExpectedReturnCommand = ExpectedReturnCmd
        Dim gfuncs As New PelreTo.PririRia.CRGlobalFunctions

        If gfuncs.ValidateConnection(m_Conn, True) = True Then
            m_completed = False
            m_Conn.Send(obj)
            ' Wait here until the connect command comes back or the timer times out
            m_Timer.Enabled = True

            _WaitForProcessingToComplete()
        End If
        gfuncs = Nothing
    End Sub

    ''' <summary>
    ''' Sends SendObject. When SendObject is Nothing, the call returns without sending or waiting.
    ''' </summary>
    Public Sub Send()
        Dim gfuncs As New PelreTo.PririRia.CRGlobalFunctions

        If gfuncs.ValidateConnection(m_Conn, True) = True Then
            If m_SendObject Is Nothing = False Then
                m_completed = False
                m_Conn.Send(m_SendObject)
                ' Wait here until the connect command comes back or the timer times out
                m_Timer.Enabled = True

                _WaitForProcessingToComplete()
            End If
        End If
        gfuncs = Nothing
    End Sub

    Public Sub Send(ByVal ExpectedReturnCmd As String)
        m_ExpectedReturnCommand = ExpectedReturnCmd
        Dim gfuncs As New PelreTo.PririRia.CRGlobalFunctions

        If gfuncs.ValidateConnection(m_Conn, True) = True Then
            If m_SendObject Is Nothing = False Then
                m_completed = False
                m_Conn.Send(m_SendObject)
                ' Wait here until the connect command comes back or the timer times out
                m_Timer.Enabled = True

                _WaitForProcessingToComplete()
            End If
        End If
        gfuncs = Nothing
    End Sub


    ''' <summary>
    ''' Ends the wait in three ways. A reply matching the expected command, for example "GETJOBS"
    ''' against "GETJOBS", is stored and completes at once. PROCESSSERVERERROR puts the error text
    ''' in m_LastError, clears the result and completes. SENDCLIENTINFO sends client info first and
    ''' then completes. Any other command or non-command object is ignored while a command is
    ''' expected.
    ''' </summary>
    Public Sub CRSendAndWait_DataReceived(ByVal obj As Object)
        SyncLock m_Lock
        'Guard against no ExpectedReturnCommand Specified:
        If m_ExpectedReturnCommand Is Nothing = True Then
            ' Nothing defaults to the CONNECT reply that Connect waits for.
            m_ExpectedReturnCommand = "CONNECT"
        End If

        If m_ExpectedReturnCommand.Trim <> "" Then

            ' Only care abot Command Objects
            If TypeOf (obj) Is PelreTo.PririRia.CRProcessCommand Then
                If CType(obj, PelreTo.PririRia.CRProcessCommand).Command = m_ExpectedReturnCommand Then
                    m_RecFlag = False
                    m_TimeoutCounter = 0
                    m_Object = obj
                    m_completed = True
                Else
                    Select Case CType(obj, PelreTo.PririRia.CRProcessCommand).Command
                        Case "PROCESSSERVERERROR"
                            ' Store the Object for later processing
                            BuildServerErrorMessage(CType(obj, PelreTo.PririRia.CRProcessCommand).ObjectToProcess)
                            ' m_RecFlag is also set, so if the loop has not yet noticed
                            ' m_completed, the next tick completes again and stops the timer.
                            m_Timer.Enabled = True
                            m_RecFlag = True
                            m_Object = Nothing
                            m_completed = True
                        Case "SENDCLIENTINFO"
                            SendClientInfoToServer(CType(obj, PelreTo.PririRia.CRProcessCommand).ObjectToProcess)
                            m_Object = Nothing
                            ' Reset inside SendClientInfoToServer has already stopped the timer
                            ' and zeroed the counter. These lines keep that state after the call.
                            m_Timer.Enabled = False
                            m_TimeoutCounter = 0
                            m_RecFlag = False
                            m_completed = True

                    End Select
                End If
            End If
        Else
            ' Reset the timer
            m_Timer.Enabled = True
            m_RecFlag = True
            m_Object = obj
        End If
        End SyncLock

    End Sub


    ''' <summary>
    ''' Runs every 500 ms on a timer thread. With m_Timeout at 60, ticks 1 to 60 only count, and
    ''' tick 61 (about 30.5 seconds) times out.
    ''' </summary>
    Public Sub CRSendAndWait_TimerTick(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        Dim gfuncs As New PelreTo.PririRia.CRGlobalFunctions
        SyncLock m_Lock

        ' The kill and validity checks do not return early, so the counting below still runs on
        ' the same tick.
        If m_KillFlag = True Then
            ' We wanted the connection to die.
            m_Timer.Enabled = False
            m_KillFlag = False
            m_completed = True
        End If

        If gfuncs.ValidateConnection(m_Conn, False) = False Then
            ' Connection is no longer valid
            m_Timer.Enabled = False
            m_completed = True
        End If

        If m_RecFlag = False Then
            m_TimeoutCounter = m_TimeoutCounter + 1

            If m_TimeoutCounter > m_Timeout Then
                m_Timer.Enabled = False
                ' Reset restores the tick limit and clears m_TimedOutFlag, so the flag must be set
                ' after this call.
                Reset(m_Conn, m_TimeoutInSeconds)     ' Reset the timer
                m_Object = Nothing
                m_LastError = "Server response timed out."
                m_TimedOutFlag = True
                m_completed = True
            End If

        Else

            ' A reply was recorded by the data handler, so this tick finishes the wait and starts
            ' the next count from zero.
            m_Timer.Enabled = False
            m_TimeoutCounter = 0
            m_RecFlag = False
            m_completed = True
        End If
        End SyncLock
    End Sub


    ''' <summary>
    ''' Writes five labelled lines into m_LastError. Str puts a leading space before a non-negative
    ''' code, so 5 gives "Error Code:  5". Objects that are not CRServerError leave m_LastError
    ''' unchanged.
    ''' </summary>
    Public Sub BuildServerErrorMessage(ByVal obj As Object)
        Dim EOL As String = vbNewLine
        Dim strReturn As String = ""


        If TypeOf (obj) Is PelreTo.PririRia.CRServerError Then

            Dim err As PelreTo.PririRia.CRServerError = CType(obj, PelreTo.PririRia.CRServerError)
            strReturn = strReturn & "Error Code: " & Str(err.ErrorCode) & EOL
            strReturn = strReturn & "Error Message: " & err.ErrorMessage & EOL
            strReturn = strReturn & "From Server Function: " & err.FromServerFunction & EOL
            strReturn = strReturn & "Attempting: " & err.AttemptingWhat & EOL
            strReturn = strReturn & "Other Info: " & err.OtherInfo & EOL

            m_LastError = strReturn
        End If
    End Sub

End Class
