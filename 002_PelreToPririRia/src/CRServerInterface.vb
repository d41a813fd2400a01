Option Strict On
Option Explicit On 

Imports System.Threading	'Added for Sleep Command


Public Class CRServerInterface

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        'Set the default values
        m_Conn = Nothing
        ' This is a tick count, not seconds, and Reset replaces it with a value derived from
        ' seconds.
        m_Timeout = 600
        ClientInfoSent = False
        m_ConnObject = Nothing
        m_ValidConnection = False
        m_ConnectOnShow = True

    End Sub

    Public Sub New(ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal TimeoutInSeconds As Integer)
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Reset(ptrConn, TimeoutInSeconds)
        ClientInfoSent = False
        m_ConnObject = Nothing
        ' The connection was passed in, so Load must not reconnect; it can only send the stored
        ' object if SendOnShowDialog is set.
        m_ConnectOnShow = False
        m_ValidConnection = True

    End Sub

    '***************************************************************
    'Properties
    Private m_Conn As SmartConnection
    Private m_Timer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer
    Private m_RecFlag As Boolean
    Private m_Object As Object
    Private m_SendObject As Object
    Private m_Timeout As Integer
    Private m_TimeoutCounter As Integer
    Private m_TimeoutInSeconds As Integer
    Private m_ExpectedReturnCommand As String
    Private m_SendOnShowDialog As Boolean
    Private m_TimedOutFlag As Boolean
    Private m_WithMessage As Boolean

    ''' <summary>With a message shown, the reply is held a second longer so it can be read.</summary>
    Public Property WithMessage() As Boolean
        Get
            Return m_WithMessage
        End Get
        Set(ByVal Value As Boolean)
            m_WithMessage = Value
        End Set
    End Property
    Private m_Username As String
    Private m_Password As String
    Private m_Server As String
    Private m_Port As String    'IP port
    Private ClientInfoSent As Boolean
    Private m_ConnObject As Object
    Private m_LastError As String
    Private m_ConnectOnShow As Boolean
    Private m_KillFlag As Boolean
    Private m_ValidConnection As Boolean
    '***************************************************************

    Private Sub CRServerInterface_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Attempt to hide form on startup
        Me.Height = 0
        Me.Width = 0

        'Now attempt to connect to the server
        m_TimedOutFlag = False
        m_KillFlag = False
        If m_ConnectOnShow Then
            If Not (Connect()) Then
                'Connection bailed
                m_Conn.Disconnect()
                m_Conn = Nothing
                m_Timer.Enabled = False
                m_Timer.Dispose()
                m_Timer = Nothing
                m_KillFlag = True

                'Let the timer close the form shortly afterwards
                m_Timer = New System.Windows.Forms.Timer()
                m_Timer.Interval = 500
                AddHandler m_Timer.Tick, AddressOf CRSendAndWait_TimerTick
                m_Timer.Enabled = True
            Else
                ' Once connected, this is cleared so that showing the form again does not
                ' reconnect.
                m_ConnectOnShow = False
            End If
        ElseIf m_SendOnShowDialog Then
            Send()
        End If

    End Sub

    Public ReadOnly Property ConnectionInfo() As Object
        Get
            Return m_ConnObject
        End Get
    End Property

    Public Property Timeout() As Integer
        Get
            Return m_Timeout
        End Get
        Set(ByVal Value As Integer)
            m_Timeout = Value
        End Set
    End Property

    Public Property ConnectionObject() As SmartConnection
        Get
            Return m_Conn
        End Get
        Set(ByVal Value As SmartConnection)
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

    Public Property ExpectedReturnCommand() As String
        Get
            Return m_ExpectedReturnCommand
        End Get
        Set(ByVal Value As String)
            m_ExpectedReturnCommand = Value
        End Set
    End Property

    Public Property ReturnObject() As Object
        Get
            Return m_Object
        End Get
        Set(ByVal Value As Object)
            m_Object = Value
        End Set
    End Property

    Public Property SendObject() As Object
        Get
            Return m_SendObject
        End Get
        Set(ByVal Value As Object)
            m_SendObject = Value
        End Set
    End Property

    Public Property SendOnShowDialog() As Boolean
        Get
            Return m_SendOnShowDialog
        End Get
        Set(ByVal Value As Boolean)
            m_SendOnShowDialog = Value
        End Set
    End Property

    Public Property ConnectOnShow() As Boolean
        Get
            Return m_ConnectOnShow
        End Get
        Set(ByVal Value As Boolean)
            m_ConnectOnShow = Value
        End Set
    End Property

    Public ReadOnly Property TimedOutFlag() As Boolean
        Get
            Return m_TimedOutFlag
        End Get
    End Property

    Public Sub CloseConnection()

        'Calling this sub unhooks all events and disconnects the socket, then ensures it's no longer there

        If Not m_Conn Is Nothing Then
            'unhook events
            Try
                ' Each step has its own Try, so a failed unhook still lets the disconnect run, and
                ' m_Conn is always cleared.
                UnHookEvents()
            Catch
            End Try

            'disconnect
            Try
                m_Conn.Disconnect()
            Catch
            End Try

            'make sure it's nothing
            m_Conn = Nothing

        End If

    End Sub

    Private Function ProcessException(ByVal Ex As System.Exception, ByVal udf As String) As String

        'Process and return a string representation of the exception message
        Dim strMessage As String
        Dim cr As String = ControlChars.NewLine

        ' When Ex is Nothing the result is Nothing, not an empty string.
        If Not Ex Is Nothing Then
            strMessage = Ex.Message
            If Not Ex.InnerException Is Nothing Then
                ' The layout is the message, the inner message in brackets, the caller tag, a
                ' blank line, then the stack trace.
                strMessage &= cr & " [" & Ex.InnerException.Message & "]"
            End If
            If Not udf Is Nothing Then
                strMessage &= cr & udf
            End If
            If Not Ex.StackTrace Is Nothing Then
                strMessage &= cr & cr & Ex.StackTrace
            End If
        End If

        Return (strMessage)
    End Function
    '*************************************************************************************************************************

    Public Sub Reset(ByRef myConn As SmartConnection, ByVal iTimeout As Integer)
        Dim gf As CRGlobalFunctions = New CRGlobalFunctions

        'Unloads the thing without erasing stored values like Expected Return command
        'Resets values and then binds events to smart connection
        m_Timer.Enabled = False
        m_RecFlag = False
        m_TimeoutCounter = 0
        m_Object = Nothing
        m_Conn = myConn
        m_TimedOutFlag = False
        m_Timer.Interval = 333
        ' Reset runs the timer at 333 ms, about three ticks a second, so seconds become ticks as
        ' iTimeout * 3 + 1: 10 seconds gives 31 ticks, and the form closes on tick 32, about 10.6
        ' seconds in.
        m_Timeout = (iTimeout * 3) + 1
        m_TimeoutInSeconds = iTimeout

        If gf.ValidateConnection(m_Conn, True) Then
            Try
                ' Each handler is removed before it is added again, so calling Reset more than
                ' once never attaches a handler twice and never fires it twice per event.
                RemoveHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
                RemoveHandler m_Timer.Tick, AddressOf CRSendAndWait_TimerTick
                RemoveHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed

            Catch ex As Exception
                'Do nothing
            Finally
                ' The handlers are added in Finally, so they are attached even if one of the
                ' removals throws.
                AddHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
                AddHandler m_Timer.Tick, AddressOf CRSendAndWait_TimerTick
                AddHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed
            End Try
        End If

        gf = Nothing

    End Sub

    Public Sub UnHookEvents()
        Dim gf As CRGlobalFunctions = New CRGlobalFunctions

        'This sub should be used to unhook events from the events system
        'Unhooks events only
        If Not (m_Conn Is Nothing) Then
            If gf.ValidateConnection(m_Conn, False) Then
                Try
                    RemoveHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
                    RemoveHandler m_Timer.Tick, AddressOf CRSendAndWait_TimerTick
                    RemoveHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed

                Catch ex As Exception
                    'Do nothing
                End Try
            End If
        End If

        gf = Nothing
    End Sub

    'Send an object (overloaded based on expected return command)
    Public Sub Send(ByVal obj As Object)
        Dim gf As CRGlobalFunctions = New CRGlobalFunctions

        'Makes a neat, reusable SendAndWait function
        If gf.ValidateConnection(m_Conn, True) Then
            m_Conn.Send(obj)
            m_Timer.Enabled = True
        End If

        gf = Nothing
    End Sub

    Public Sub Send(ByVal obj As Object, ByVal ExpectedReturnCmd As String)
        m_ExpectedReturnCommand = ExpectedReturnCmd

        Dim gf As CRGlobalFunctions = New CRGlobalFunctions

        'Makes a neat, reusable SendAndWait function
        If gf.ValidateConnection(m_Conn, True) Then
            m_Conn.Send(obj)
            m_Timer.Enabled = True
        End If

        gf = Nothing
    End Sub

    ''' <summary>
    ''' Nothing is sent and the timer is not started when no send object is set.
    ''' </summary>
    Public Sub Send()
        Dim gf As CRGlobalFunctions = New CRGlobalFunctions

        'This sub will send the send object, if present
        If gf.ValidateConnection(m_Conn, True) Then
            If Not m_SendObject Is Nothing Then
                m_Conn.Send(m_SendObject)
                m_Timer.Enabled = True
            End If
        End If

        gf = Nothing
    End Sub

    Public Sub Send(ByVal ExpectedReturnCmd As String)
        m_ExpectedReturnCommand = ExpectedReturnCmd

        Dim gf As CRGlobalFunctions = New CRGlobalFunctions

        'This sub will send the send object, if present
        If gf.ValidateConnection(m_Conn, True) Then
            If Not m_SendObject Is Nothing Then
                m_Conn.Send(m_SendObject)
                m_Timer.Enabled = True
            End If
        End If

        gf = Nothing
    End Sub

    Public Sub CRSendAndWait_DataReceived(ByVal obj As Object)

        'If this event fires, then stored information needs to be checked

        'If no expected return command is specified, then we assume a value of CONNECT
        If m_ExpectedReturnCommand Is Nothing Then
            m_ExpectedReturnCommand = "CONNECT"
        End If

        ' A blank or whitespace-only command means any reply is accepted, including objects that
        ' are not a CRProcessCommand.
        If m_ExpectedReturnCommand.Trim <> "" Then
            'now, we need to check the command sent back from the server
            'The object sent back should be castable to a CRProcessCommand

            'if it is an expected return command, then we set the object to the payload
            If TypeOf obj Is CRProcessCommand Then
                ' The timer is not re-enabled here, so the tick that closes the form relies on the
                ' timer started by Send.
                If CType(obj, CRProcessCommand).Command = m_ExpectedReturnCommand Then
                    If m_WithMessage Then System.Threading.Thread.Sleep(1000)
                    m_Object = obj
                    m_RecFlag = True
                ElseIf CType(obj, CRProcessCommand).Command = "PROCESSSERVERERROR" Then
                    BuildServerErrorMessage(CType(obj, CRProcessCommand).ObjectToProcess)
                    m_Timer.Enabled = True
                    m_Object = Nothing
                    m_RecFlag = True
                ElseIf CType(obj, CRProcessCommand).Command = "SENDCLIENTINFO" Then
                    SendClientInfoToServer(CType(obj, CRProcessCommand).ObjectToProcess)
                    'Make sure that we set proper flags so that the object won't be returned
                    m_Object = Nothing
                    m_Timer.Enabled = False
                    m_TimeoutCounter = 0
                    m_RecFlag = False
                    Me.Close()
                End If
            End If
        Else
            'if no expected return command is sent (empty string), then we assume that ANY response is good
            m_Timer.Enabled = True
            m_Object = obj
            m_RecFlag = True
        End If

    End Sub

    'Subroutine to build server error messagebody
    Public Sub BuildServerErrorMessage(ByVal obj As Object)

        'This sub will show a server error object, which can be useful in debugging
        Dim cr As String = ControlChars.NewLine
        Dim sError As String = ""

        ' Objects that are not a CRServerError are ignored and no message is shown.
        If TypeOf obj Is CRServerError Then
            Dim er As CRServerError = CType(obj, CRServerError)

            ' Str puts a leading space before non-negative numbers.
            sError &= "Error Code: " & Str(er.ErrorCode) & cr
            sError &= "Error Message: " & er.ErrorMessage & cr
            sError &= "From Server Function: " & er.FromServerFunction & cr
            sError &= "Attempting: " & er.AttemptingWhat & cr
            sError &= "Other Info: " & er.OtherInfo & cr

            MsgBox(sError, MsgBoxStyle.Critical, "Error occurred")
        End If
    End Sub

    Public Sub CRSendAndWait_TimerTick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim gf As CRGlobalFunctions = New CRGlobalFunctions

        ''Check for Kill Flag and shut down form
        If m_KillFlag Then
            m_Timer.Enabled = False
            m_KillFlag = False
            Me.Close()
        End If

        If Not (gf.ValidateConnection(m_Conn, False)) Then
            m_Timer.Enabled = False
            Me.Close()
        End If

        'Close the form and return the goodies
        If m_RecFlag = False Then
            m_TimeoutCounter += 1
            ' The check is strictly greater than, so the timeout allows m_Timeout full ticks
            ' first.
            If m_TimeoutCounter > m_Timeout Then
                'if timeout has elapsed, then close the form and send back empty arguments
                m_Timer.Enabled = False

                ' Reset also clears the counter and m_Object and re-arms the handlers, so the
                ' instance is ready for another Send.
                Reset(m_Conn, m_TimeoutInSeconds)
                m_Object = Nothing

                MsgBox("Server response timed out.", MsgBoxStyle.Information, "Time out")

                ' This must come after Reset, because Reset clears m_TimedOutFlag.
                m_TimedOutFlag = True
                Me.Close()
                Exit Sub
            Else
                'Do nothing, repeat cycle again
            End If
        Else
            ' The counter and the flag are cleared so the same instance can be used for the next
            ' Send.
            m_Timer.Enabled = False
            m_TimeoutCounter = 0
            m_RecFlag = False
            Me.Close()
        End If

    End Sub

    Public Sub ServerConnectionClosed()
        Close()
    End Sub

    Private Sub CRServerInterface_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        'This call allows the user to hit the Escape key to specify whether or not to cancel the batch
        If e.KeyChar() = Chr(27) Then
            If MsgBox("Waiting for server response, Are you sure you want to cancel?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                Reset(m_Conn, m_TimeoutInSeconds)
                m_Object = Nothing
                Me.Close()
            End If
        End If
    End Sub

    Public Function Connect() As Boolean
        Dim gf As CRGlobalFunctions = New CRGlobalFunctions

        'This function is supposed to:
        '1.      Create the connection
        '2.      Establish the internal events
        '3.      Allow for client information exchange
        '4.      Do all processing in a hidden form

        'This routine sets up a new SmartConnection instance; the client information
        'is exchanged when the server asks for it, establishing the "valid" connection.

        'Processing goes thus:
        'If a valid connection exists, disconnect it
        'Reinstantiate the connection and hook the events
        'Connect to the server and port, then check that the connection is valid

        Dim bSuccess As Boolean
        Dim ex As System.Exception

        m_LastError = ""

        bSuccess = True
        ' The connection only becomes valid once the server asks for client info and
        ' SendClientInfoToServer runs.
        m_ValidConnection = False
        ClientInfoSent = False

        ' An existing live connection is dropped before a new SmartConnection replaces it.
        If gf.ValidateConnection(m_Conn, False) Then
            m_Conn.Disconnect()
            m_Conn = Nothing
        End If

        Try
            m_Conn = New SmartConnection

            AddHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
            AddHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed

            m_Conn.Synchronize(Nothing)

            ' A non-numeric port makes CInt throw, which lands in Catch and returns False with
            ' m_LastError set.
            m_Conn.ConnectTo(m_Server, CInt(m_Port))

            If Not (m_Conn Is Nothing) Then
                If Not (m_Conn.ConnectionValid) Then
                    bSuccess = False
                End If
            Else
                m_LastError = "Unable to obtain a connection"
                bSuccess = False
            End If

            If gf.ValidateConnection(m_Conn, False) Then
                ' The Tick handler is attached here so the timeout can close the form.
                RemoveHandler m_Timer.Tick, AddressOf CRSendAndWait_TimerTick
                AddHandler m_Timer.Tick, AddressOf CRSendAndWait_TimerTick
                m_Timer.Enabled = True
            Else
                m_Timer.Enabled = False
                bSuccess = False
            End If

        Catch ex
            bSuccess = False
            m_LastError = ProcessException(ex, "PelreTo.CRServerInterface.Connect")
        Finally

        End Try

        Return (bSuccess)

    End Function

    Public Sub SendClientInfoToServer(ByVal obj As Object)
        Dim ci As SoltaRixInfo = New SoltaRixInfo()
        Dim pc As CRProcessCommand = New CRProcessCommand("PROCESSCLIENTINFO", CRProcessCommand.CRCommandState.CRSend)

        'Send the client information to the server

        'Gather the client information
        ci.DNSName = UCase(System.Net.Dns.GetHostName)
        ci.IPAddress = System.Net.Dns.GetHostByName(System.Net.Dns.GetHostName()).AddressList(0).ToString

        'Process the CRProcessCommand
        pc.ObjectToProcess = ci

        Dim gf As CRGlobalFunctions = New CRGlobalFunctions

        If gf.ValidateConnection(m_Conn, True) Then
            m_Conn.Send(pc)
            ClientInfoSent = True
        End If

        gf = Nothing

        ' With 600 seconds Reset sets m_Timeout to 1801 ticks, about ten minutes, and re-attaches
        ' the Tick handler.
        Reset(m_Conn, 600)
        m_ValidConnection = True
        m_ConnObject = obj

    End Sub

End Class
