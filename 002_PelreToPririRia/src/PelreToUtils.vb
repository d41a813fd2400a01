Option Strict On

Imports System.Threading
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Collections
Imports System.Timers
Imports System.ComponentModel

''' <summary>
''' StreamHelper holds stream copying and the framing used on the wire. WriteObject writes an 8-byte
''' little-endian length and then the BinaryFormatter payload. ReadObject reads that frame back, and
''' SmartConnection uses both for every message.
''' </summary>
Public Module StreamHelper
    ''' <summary>
    ''' Reads in 4096-byte chunks until Read returns 0, so the source is consumed from its current
    ''' Position to its end. The target is neither rewound nor flushed here.
    ''' </summary>
    Public Sub Copy(ByVal source As Stream, ByVal target As Stream)
        Dim Buffer(4095) As Byte
        Dim BytesRead As Integer

        BytesRead = source.Read(Buffer, 0, Buffer.Length)
        While BytesRead > 0
            target.Write(Buffer, 0, BytesRead)
            BytesRead = source.Read(Buffer, 0, Buffer.Length)
        End While
    End Sub

    ''' <summary>
    ''' File.Create truncates an existing file. The Finally block closes the file even when Copy
    ''' throws.
    ''' </summary>
    Public Sub SaveToFile(ByVal source As Stream, ByVal fileName As String)
        Dim TargetFile As FileStream

        TargetFile = File.Create(fileName)
        Try
            Copy(source, TargetFile)
        Finally
            TargetFile.Close()
        End Try
    End Sub

    ''' <summary>
    ''' FileMode.Append creates the file if it is missing and positions writes at its end.
    ''' </summary>
    Public Sub AppendToFile(ByVal source As Stream, ByVal fileName As String)
        Dim TargetFile As FileStream

        TargetFile = File.Open(fileName, FileMode.Append)
        Try
            Copy(source, TargetFile)
        Finally
            TargetFile.Close()
        End Try
    End Sub

    Public Function ConvertToString(ByVal source As Stream) As String
        ' The buffer is sized from the whole Length, not from the remaining bytes; a Length of 10
        ' gives indices 0 to 9. A zero-length stream gives CInt(-1), which is an empty array and
        ' so an empty string.
        Dim Buffer(CInt(source.Length - 1)) As Byte

        source.Read(Buffer, 0, Buffer.Length)
        ' ASCII decoding turns any byte above 127 into '?'.
        Return System.Text.Encoding.ASCII.GetString(Buffer)
    End Function

    ''' <summary>
    ''' Image.FromStream needs its stream to stay open while the image lives. The new Bitmap copies
    ''' the pixels, so the loaded image and the memory copy can be released before returning.
    ''' </summary>
    Public Function ConvertToImage(ByVal source As Stream) As Image
        Dim Image As Image, TempFile As MemoryStream

        TempFile = New MemoryStream()
        Copy(source, TempFile)
        TempFile.Position = 0
        Dim Loaded As Image = Image.FromStream(TempFile)
        Image = New Bitmap(Loaded)
        Loaded.Dispose()
        TempFile.Close()
        Return Image
    End Function

    ''' <summary>
    ''' Writes the value as 8 bytes, least significant first. Each byte is masked and then divided
    ''' by its place value. For example, 300 (&amp;H12C) gives Buffer(0)=&amp;H2C (44), Buffer(1)=1,
    ''' and zeros after that.
    ''' </summary>
    Public Sub WriteLong(ByVal data As Long, ByVal target As Stream)
        Dim Buffer(7) As Byte

        Buffer(0) = CByte((data And &HFFL) / &H1L)
        Buffer(1) = CByte((data And &HFF00L) / &H100L)
        Buffer(2) = CByte((data And &HFF0000L) / &H10000L)
        Buffer(3) = CByte((data And &HFF000000L) / &H1000000L)
        Buffer(4) = CByte((data And &HFF00000000L) / &H100000000L)
        Buffer(5) = CByte((data And &HFF0000000000L) / &H10000000000L)
        Buffer(6) = CByte((data And &HFF000000000000L) / &H1000000000000L)
        Buffer(7) = CByte((data And &HFF00000000000000L) / &H100000000000000L)
        target.Write(Buffer, 0, 8)
    End Sub

    Public Function ReadLong(ByVal source As Stream) As Long
        Dim Buffer(7) As Byte
        Dim Result As Long

        ' A single Read call is made. If fewer than 8 bytes are available, the rest of the buffer
        ' stays 0.
        source.Read(Buffer, 0, 8)
        'No stream holds 2^56 bytes, and the sum below overflows near 2^63: such a size reads as -1, which the callers refuse
        If Buffer(7) <> 0 Then Return -1
        Result = 0
        ' Rebuilds the value by adding each byte times its place value. The bytes 2C 01 00 … give
        ' 44 + 1*256 = 300.
        Result = CLng(Result + CDbl(Buffer(0)) * &H1L)
        Result = CLng(Result + CDbl(Buffer(1)) * &H100L)
        Result = CLng(Result + CDbl(Buffer(2)) * &H10000L)
        Result = CLng(Result + CDbl(Buffer(3)) * &H1000000L)
        Result = CLng(Result + CDbl(Buffer(4)) * &H100000000L)
        Result = CLng(Result + CDbl(Buffer(5)) * &H10000000000L)
        Result = CLng(Result + CDbl(Buffer(6)) * &H1000000000000L)
        Result = CLng(Result + CDbl(Buffer(7)) * &H100000000000000L)
        Return Result
    End Function

    ''' <summary>
    ''' Serializing into memory first means the length is known before any byte reaches the target.
    ''' A 100-byte payload becomes a 108-byte frame.
    ''' </summary>
    Public Sub WriteObject(ByVal obj As Object, ByVal target As Stream)
        Dim TempStream As New MemoryStream, Size As Long
        Dim Formatter As New BinaryFormatter()

        Formatter.Serialize(TempStream, obj)
        TempStream.Position = 0
        Size = TempStream.Length
        WriteLong(Size, target)
        ' WriteTo copies the whole memory buffer whatever its Position, so the rewind above does
        ' not change what is written.
        TempStream.WriteTo(target)
        TempStream.Close()
    End Sub

    ''' <summary>
    ''' Expects the source to be positioned at the start of a frame. It reads the length, then
    ''' exactly that many bytes, and deserializes them. Every failure comes back as Nothing, so
    ''' callers treat Nothing as "no message".
    ''' </summary>
    Public Function ReadObject(ByVal source As Stream) As Object
        Dim Obj As Object = Nothing, Buffer() As Byte, LSize As Long
        Dim Formatter As New BinaryFormatter()

        ' The binder must be set before Deserialize so that every type named in the payload passes
        ' through MessageBinder.BindToType.
        Formatter.Binder = New MessageBinder()
        LSize = ReadLong(source)
        'A size that is not a whole message in the stream is refused, as a message that does not read is
        If LSize < 1 OrElse LSize > source.Length - source.Position Then Return Nothing
        ' LSize is at least 1 here and no more than the bytes left, so the buffer holds exactly
        ' one payload.
        ReDim Buffer(CInt(LSize - 1))
        source.Read(Buffer, 0, CInt(LSize))
        Dim TempStream As New MemoryStream(Buffer)
        Try
            Obj = Formatter.Deserialize(TempStream)
        Catch ex As Exception
        Finally
            ' Any exception, including the binder's refusal, is swallowed and leaves Obj as
            ' Nothing.
            TempStream.Close()
        End Try
        Return Obj
    End Function

    ''' <summary>
    ''' Builds the message, then the inner exception's message in brackets on the next line, then a
    ''' blank line and the stack trace. For example, "Timeout" with inner "Refused" gives "Timeout"
    ''' + CrLf + " [Refused]". Nothing gives "".
    ''' </summary>
    Public Function ParseException(ByVal Ex As Exception) As String
        Dim CrLf As String = vbCrLf
        Dim Text As String = ""
        If Not Ex Is Nothing Then
            If Not Ex.Message Is Nothing Then
                Text = Ex.Message
            End If
            If Not Ex.InnerException Is Nothing Then
                Text &= CrLf & " [" & Ex.InnerException.Message & "]"
            End If
            If Not Ex.StackTrace Is Nothing Then
                Text &= CrLf & CrLf & Ex.StackTrace
            End If
        End If
        Return Text
    End Function
End Module

''' <summary>
''' Lets ReadObject build only the types that messages carry: those of the project's libraries that
''' hold the message classes, and the system types these hold (lists, streams, file and folder
''' information, tables, tree nodes, text encodings). Any other type is refused, and ReadObject
''' returns Nothing for that message as for any payload that does not read.
''' </summary>
Friend Class MessageBinder
    Inherits SerializationBinder

    ''' <summary>
    ''' Matched against Found.Assembly.GetName().Name, which is the simple assembly name without
    ''' version or key.
    ''' </summary>
    Private Shared ReadOnly MessageLibraries() As String = {"PelreToPririRia", "LanraTorLanraTor", "DralaVioLanraTor", "CRSchedulerCRServerObjects", "ValviNorValviNorTools", "CRTextCRTextFiles", "CRHashCRHashTables", "CRFilePackagerMIVEZOPackages", "CREvaluatorCREvaluationCode", "CRFsCRStructure"}
    ''' <summary>
    ''' Array.IndexOf compares Type objects for equality, so only these exact types pass, not
    ''' classes derived from them. GetType(Object) lets plain Object instances through, such as the
    ''' default ObjectToProcess of CRProcessCommand.
    ''' </summary>
    Private Shared ReadOnly SystemTypes() As Type = {GetType(Object), GetType(ArrayList), GetType(MemoryStream), GetType(DirectoryInfo), GetType(FileInfo), GetType(Version), GetType(DataTable), GetType(TreeNode)}

    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        ' With throwOnError False, an unknown type gives Nothing, which falls through to the throw
        ' below.
        Dim Found As Type = Type.GetType(typeName & ", " & assemblyName, False)
        ' The Encoding and fallback checks use IsAssignableFrom, so any class derived from them
        ' passes, for example UTF8Encoding.
        If Found IsNot Nothing AndAlso (Array.IndexOf(MessageLibraries, Found.Assembly.GetName().Name) >= 0 OrElse Array.IndexOf(SystemTypes, Found) >= 0 _
            OrElse GetType(Encoding).IsAssignableFrom(Found) OrElse GetType(EncoderFallback).IsAssignableFrom(Found) OrElse GetType(DecoderFallback).IsAssignableFrom(Found)) Then
            Return Found
        End If
        ' The exception aborts Deserialize, and ReadObject catches it.
        Throw New SerializationException("Messages do not carry " & typeName)
    End Function
End Class

''' <summary>
''' Wraps one TcpClient. It receives asynchronously, rebuilds frames in HandleData, and raises
''' DataReceived once per object read. Synchronize can move those events onto another thread through
''' two one-shot timers.
''' </summary>
Public Class SmartConnection
    'Public Events
    Public Event DataReceived(ByVal Data As Object)
    ''' <summary>
    ''' Raised when a read returns 0 bytes or EndRead throws.
    ''' </summary>
    Public Event ConnectionClosed()

    'Private Events
    Private WithEvents ReceivedTimer As System.Timers.Timer
    ''' <summary>
    ''' Both timers exist only to hop onto the SynchronizingObject's thread. Each firing is armed by
    ''' setting Enabled to True.
    ''' </summary>
    Private WithEvents ClosedTimer As System.Timers.Timer

    'Private Variables
    Private _Client As TcpClient
    Private _ClientStream As NetworkStream
    ''' <summary>
    ''' Holds the raw bytes of each socket read. HandleData also reuses it to carry leftover bytes
    ''' of the next frame back into itself.
    ''' </summary>
    Private _ClientBuffer As Byte()
    ''' <summary>
    ''' Accumulates the bytes of the frame being received.
    ''' </summary>
    Private _BufferStream As MemoryStream
    ''' <summary>
    ''' Total bytes of the current frame, counting its 8-byte length header.
    ''' </summary>
    Private _DataLength As Long
    ''' <summary>
    ''' 0 means no frame is started, 1 means waiting for the 8 header bytes, and 2 means waiting for
    ''' the rest of the frame.
    ''' </summary>
    Private _State As Integer
    Private _Sync As Boolean
    Private _ConnectionValid As Boolean
    Private m_LastError As String
    Private m_RunInBackground As Boolean
    Private m_HostName As String = ""

    ''' <summary>The server name or address this connection was made to.</summary>
    Public ReadOnly Property HostName() As String
        Get
            Return m_HostName
        End Get
    End Property

    ''' <summary>
    ''' Synchronized because OnReceive enqueues on an I/O thread while ReceivedTimer drains on the
    ''' synchronizing thread.
    ''' </summary>
    Private _Queue As Queue = Queue.Synchronized(New Queue)

    Public ReadOnly Property ConnectionValid() As Boolean
        Get
            Return _ConnectionValid
        End Get
    End Property

    Public Sub New()
        ReceivedTimer = New System.Timers.Timer()
        ' AutoReset False makes each Enabled=True produce exactly one Elapsed.
        ReceivedTimer.AutoReset = False
        ReceivedTimer.Interval = 1
        ClosedTimer = New System.Timers.Timer()
        ClosedTimer.AutoReset = False
        ClosedTimer.Interval = 1
        m_LastError = ""
        m_RunInBackground = False
    End Sub

    Public Property RunInBackground() As Boolean
        Get
            Return m_RunInBackground
        End Get
        Set(ByVal value As Boolean)
            m_RunInBackground = value
        End Set
    End Property

    Public Sub ConnectTo(ByVal hostName As String, ByVal port As Integer)
        Dim s As String = Nothing, CR As String = Nothing
        Try
            CR = vbCrLf
            ' The error text is built before connecting so the Catch block can use it.
            s = "Unable to connect to Peer Server at: " & hostName _
                & ", Port: " & port _
                & CR & CR
            s &= "Did you: " & CR
            s &= "1. Start the Personal or Enterprise Server?" & CR
            s &= "2. Enter the server name or IP address correctly?"
            ' The TcpClient constructor resolves and connects synchronously and throws on failure.
            ' HostName and ConnectionValid are set only after it succeeds.
            ConnectTo(New TcpClient(hostName, port))
            m_HostName = hostName
            _ConnectionValid = True
        Catch ex As Exception
            If m_RunInBackground = False Then
                ' The message box appears only for interactive use. In both cases the text and the
                ' exception message stay in m_LastError.
                MsgBox(s, vbOKOnly Or vbExclamation, "Server Connection Error")
            End If
            m_LastError = s & CR & CR & "[" & ex.Message & "]"
            _ConnectionValid = False
        End Try
    End Sub

    ''' <summary>
    ''' Used directly for sockets the listener accepts. This path sets neither HostName nor
    ''' ConnectionValid. BeginRead starts the receive loop that OnReceive keeps going.
    ''' </summary>
    Public Sub ConnectTo(ByVal client As TcpClient)
        _Client = client
        _ClientStream = _Client.GetStream()
        ReDim _ClientBuffer(_Client.ReceiveBufferSize - 1)
        _ClientStream.BeginRead(_ClientBuffer, 0, _Client.ReceiveBufferSize - 1, AddressOf Me.OnReceive, Nothing)
    End Sub

    Private Sub OnReceive(ByVal ar As IAsyncResult)
        Dim BytesReceived As Integer

        Try
            ' Runs on an I/O thread. An EndRead failure is handled like a zero-byte read, meaning
            ' the connection is closed.
            BytesReceived = _ClientStream.EndRead(ar)
        Catch
            BytesReceived = 0
        End Try
        If BytesReceived > 0 Then
            Try
                HandleData(BytesReceived)
            Finally
                Try
                    ' The next read is posted in Finally, so a throw from HandleData or from a
                    ' DataReceived handler still re-arms receiving. If posting fails, reading
                    ' stops without raising anything.
                    _ClientStream.BeginRead(_ClientBuffer, 0, _ClientBuffer.Length, AddressOf Me.OnReceive, Nothing)
                Catch ex As Exception
                    'Do Nothing
                End Try
            End Try
        Else
            ' No further read is posted, so the loop ends here.
            OnConnectionClosed()
        End If
    End Sub

    ''' <summary>
    ''' Reassembles frames from reads of any size. Suppose a 100-byte payload (a 108-byte frame)
    ''' arrives as 5 bytes and then 110 bytes. The first call stays in state 1. The second has 115
    ''' bytes, reads 100, sets _DataLength to 108 and moves to state 2. It then delivers the object
    ''' and recurses with the 7 leftover bytes as the start of a new frame.
    ''' </summary>
    Private Sub HandleData(ByVal count As Integer)
        Dim Data As Object

        If _State = 0 Then
            _BufferStream = New MemoryStream()
            _State = 1
        End If
        If _State = 1 Then
            _BufferStream.Write(_ClientBuffer, 0, count)
            If _BufferStream.Length >= 8 Then
                _BufferStream.Position = 0
                _DataLength = ReadLong(_BufferStream)
                'A size no message has (below 1, or past what the buffer stream holds) is refused by ReadObject, which drops only its 8 bytes
                If _DataLength < 1 OrElse _DataLength > Integer.MaxValue - 8 Then _DataLength = 0
                _DataLength += 8 'Add 1 long to the count for the dataLength
                ' ReadLong left the Position at 8; seeking to the end makes later Writes append.
                _BufferStream.Seek(0, SeekOrigin.End)
                _State = 2
            End If
        ElseIf _State = 2 Then
            _BufferStream.Write(_ClientBuffer, 0, count)
        End If
        ' Also reached in the same call that just moved to state 2, so a frame that arrives whole
        ' is delivered at once.
        If _State = 2 AndAlso _BufferStream.Length >= _DataLength Then
            ' ReadObject reads the length header again itself, so it starts from 0.
            _BufferStream.Position = 0
            Data = ReadObject(_BufferStream)
            If Data IsNot Nothing Then
                OnMessageReceived(Data)
            End If
            _State = 0
            ' After ReadObject the Position sits at the frame's end, both when the payload was
            ' read and when only the 8 header bytes were. What remains belongs to the next frame.
            If _BufferStream.Length > _DataLength Then
                _BufferStream.Read(_ClientBuffer, 0, CInt(_BufferStream.Length - _DataLength))
                ' Each extra frame in one read adds one level of recursion.
                HandleData(CInt(_BufferStream.Length - _DataLength))
            End If
        End If
    End Sub

    Private Sub ClosedTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles ClosedTimer.Elapsed
        RaiseEvent ConnectionClosed()
    End Sub

    Public Sub Synchronize(ByVal synchronizingObject As Object)
        ' CType throws if the object does not implement ISynchronizeInvoke. Passing Nothing clears
        ' both timers and makes events fire directly on the I/O thread.
        ReceivedTimer.SynchronizingObject = CType(synchronizingObject, ISynchronizeInvoke)
        ClosedTimer.SynchronizingObject = CType(synchronizingObject, ISynchronizeInvoke)
        If synchronizingObject Is Nothing Then
            _Sync = False
        Else
            _Sync = True
        End If
    End Sub

    Public ReadOnly Property IsSynchronized() As Boolean
        Get
            Return _Sync
        End Get
    End Property

    ''' <summary>
    ''' Overridable, so a subclass can intercept or replace the closed notification.
    ''' </summary>
    Protected Overridable Sub OnConnectionClosed()
        If _Sync = True Then
            ClosedTimer.Enabled = True
        Else
            RaiseEvent ConnectionClosed()
        End If
    End Sub

    Protected Overridable Sub OnMessageReceived(ByVal data As Object)
        If _Sync = True Then
            ' Messages that arrive before the timer fires are all delivered, in arrival order, by
            ' one Elapsed call.
            _Queue.Enqueue(data)
            ReceivedTimer.Enabled = True
        Else
            RaiseEvent DataReceived(data)
        End If
    End Sub

    Private Sub ReceivedTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles ReceivedTimer.Elapsed
        ' The lock keeps Count and Dequeue consistent while the loop runs. Handlers run while the
        ' lock is held, so new messages wait to be enqueued until they return.
        SyncLock _Queue.SyncRoot
            While _Queue.Count > 0
                Dim Data As Object
                Data = _Queue.Dequeue()
                RaiseEvent DataReceived(Data)
            End While
        End SyncLock
    End Sub

    Private Sub DoSend(ByVal state As Object)
        Dim Tmp As New MemoryStream
        ' The frame is built in memory first, so it is written to the socket in one piece.
        WriteObject(state, Tmp)
        If _ClientStream Is Nothing Then
            Exit Sub
        End If
        ' The lock stops concurrent sends from pool threads from interleaving the bytes of two
        ' frames. Write errors are dropped and the caller is not told.
        SyncLock _ClientStream
            Try
                Tmp.WriteTo(_ClientStream)
            Catch
                'Non Fatal.
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sends asynchronously by default. Pool work items may run concurrently, so the order of two
    ''' asynchronous sends is not fixed.
    ''' </summary>
    Public Overloads Sub Send(ByVal data As Object)
        Send(data, False)
    End Sub

    Public Overloads Sub Send(ByVal data As Object, ByVal sync As Boolean)
        If sync = True Then
            ' Writes on the caller's thread before returning.
            DoSend(data)
        Else
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf Me.DoSend, data)
        End If
    End Sub

    ''' <summary>
    ''' A second call does nothing, because _Client is Nothing after the first.
    ''' </summary>
    Public Sub Disconnect()
        If _Client IsNot Nothing Then
            If _ClientStream IsNot Nothing Then
                _ClientStream.Close()
            End If
            If _Client IsNot Nothing Then
                _Client.Close()
            End If
            _Client = Nothing
        End If
    End Sub
End Class

''' <summary>
''' Accepts TCP clients on its own thread and asks the factory for an IServer for each one. It hands
''' that server the socket and records it in a shared list that Close and Remove work on.
''' </summary>
Public Class SmartListener
    Private _Factory As IServerFactory
    Private _Port As Integer
    Private _Listener As TcpListener
    Private _ListenThread As Thread
    Private _ServerType As String
    ''' <summary>
    ''' Shared by every listener in the process, so Close on any listener closes servers accepted by
    ''' all of them.
    ''' </summary>
    Private Shared _Servers As New ArrayList

    Public Sub New(ByVal serverFactory As IServerFactory, ByVal ServerType As String)
        If _Servers Is Nothing Then
            _Servers = New ArrayList
        End If
        _Factory = serverFactory
        _ServerType = ServerType
    End Sub

    Public Sub ListenOn(ByVal port As Integer)
        ' Listening again first closes the previous listener and its servers.
        If Not _ListenThread Is Nothing Then
            Close()
        End If
        _Port = port
        _Listener = New System.Net.Sockets.TcpListener(GetListenAddress(), port)
        ' The port is bound here, so a port that is taken throws to the caller.
        _Listener.Start()
        ' A new Thread is a foreground thread by default, so it keeps the process alive until
        ' Close aborts it.
        _ListenThread = New Thread(AddressOf Me.DoListen)
        _ListenThread.Start()
    End Sub

    'The address named by ListenAddress in the server's settings file (CRServerInit.xml);
    'the host's first address where the setting is blank.
    Private Function GetListenAddress() As IPAddress
        Dim Init As New CRServerInit.CR.CRServerInitFile
        Dim Address As String = Init.ConfigSettings.ListenAddress
        ' Cleanup is called as soon as the one setting has been read.
        Init.Cleanup()
        If Address Is Nothing OrElse Address.Trim = "" Then
            ' Only the host's first address is listened on when the host has several.
            Return Dns.GetHostByName(Dns.GetHostName()).AddressList(0)
        End If
        Return IPAddress.Parse(Address.Trim)
    End Function

    Public Sub Close()
        ' The loop always reads item 0. It ends only once each server's Close takes that server
        ' out of _Servers.
        While _Servers.Count > 0
            Dim Obj As IServer = CType(_Servers(0), IServer)
            Obj.Close()
        End While
        If Not _ListenThread Is Nothing Then
            ' Abort interrupts the accept loop, and Stop releases the port.
            _ListenThread.Abort()
            _Listener.Stop()
        End If
    End Sub

    Private Sub DoListen()
        Dim Client As TcpClient, Server As IServer
        Thread.CurrentThread.Name = "SmartListener:" & _Port
        If _Servers Is Nothing Then
            _Servers = New ArrayList
        End If
        While True
            ' Blocks until a client connects. The loop has no exit of its own; Close ends it.
            Client = _Listener.AcceptTcpClient()
            Server = _Factory.GetServer()
            If Not Server Is Nothing Then
                ' The server type is set before ConnectTo starts receiving, so it is known before
                ' any data arrives.
                Server.SetServerType(_ServerType)
                Server.ConnectTo(Client)
                If Not _Servers Is Nothing Then
                    _Servers.Add(Server)
                Else
                    _Servers = New ArrayList
                    _Servers.Add(Server)
                End If
            Else
                ' A socket for which the factory returns no server is closed at once.
                Client.Close()
            End If
        End While
    End Sub

    ''' <summary>
    ''' Lets a server drop itself from the shared list. ArrayList.Remove does nothing if the server
    ''' is absent.
    ''' </summary>
    Public Shared Sub Remove(ByVal svr As IServer)
        _Servers.Remove(svr)
    End Sub
End Class

''' <summary>
''' A request and reply helper. Send posts an object and starts a 333 ms WinForms timer.
''' DataReceived stores whatever comes back, and the next tick raises ServerResponse and the
''' callback, or ServerTimeout when too many ticks pass. Ticks need a running message loop.
''' </summary>
<Serializable()> Public Class CRSendAndWait
    Private m_Conn As SmartConnection               'The connection to the Server
    Private m_Timer As System.Windows.Forms.Timer   'Timer used to test response
    ''' <summary>
    ''' Set by the DataReceived handler and read on the next tick. Any message on the connection
    ''' counts as the reply.
    ''' </summary>
    Private m_RecFlag As Boolean                    'Flag to indicated rec response from server
    Private m_Object As Object                      'Used to store response object temporarly
    ''' <summary>
    ''' Measured in timer ticks, not seconds; see Reset.
    ''' </summary>
    Private m_Timeout As Integer                    'Used to determine when Time should call TimeOut
    Private m_TimeoutCounter As Integer             'Holds the number of ticks
    Private m_TimeoutInSeconds As Integer           'What was original timeout set to (in seconds)

    'CallBack Delegates
    Public Delegate Sub ServerClosedDelegate()
    Public Delegate Sub ServerTimeoutDelegate()
    Public Delegate Sub ServerResponseDelegate(ByVal obj As Object)

    'Events
    Public Event ServerClosed()
    Public Event ServerTimeout()
    Public Event ServerResponse(ByVal obj As Object)

    'CallBack Methods
    Private m_ResponseCallBack As ServerResponseDelegate
    Public Property ResponseCallbackMethod() As ServerResponseDelegate
        Get
            Return m_ResponseCallBack
        End Get
        Set(ByVal Value As CRSendAndWait.ServerResponseDelegate)
            m_ResponseCallBack = Value
        End Set
    End Property


    Private m_TimeoutCallBack As ServerTimeoutDelegate
    Public Property TimeoutCallbackMethod() As ServerTimeoutDelegate
        Get
            Return m_TimeoutCallBack
        End Get
        Set(ByVal Value As CRSendAndWait.ServerTimeoutDelegate)
            m_TimeoutCallBack = Value
        End Set
    End Property

    Private m_ClosedCallBack As ServerClosedDelegate
    Public Property ClosedCallbackMethod() As ServerClosedDelegate
        Get
            Return m_ClosedCallBack
        End Get
        Set(ByVal Value As CRSendAndWait.ServerClosedDelegate)
            m_ClosedCallBack = Value
        End Set
    End Property

    'Improved constructors for ease of use.
    Public Sub New(ByRef ptrConn As SmartConnection, ByVal TimeoutInSeconds As Integer)
        ' The timer must exist before Reset sets its interval and hooks its Tick.
        m_Timer = New System.Windows.Forms.Timer
        Reset(ptrConn, TimeoutInSeconds)
        ResponseCallbackMethod = Nothing
        TimeoutCallbackMethod = Nothing
        ClosedCallbackMethod = Nothing
    End Sub

    Public Sub New(ByRef ptrConn As SmartConnection, ByVal TimeoutInSeconds As Integer, ByVal RespCb As ServerResponseDelegate, ByVal TimeoutCb As ServerTimeoutDelegate)
        m_Timer = New System.Windows.Forms.Timer
        Reset(ptrConn, TimeoutInSeconds)
        ResponseCallbackMethod = RespCb
        TimeoutCallbackMethod = TimeoutCb
        ClosedCallbackMethod = Nothing
    End Sub

    Public Sub New(ByRef ptrConn As SmartConnection, ByVal TimeoutInSeconds As Integer, ByVal RespCb As ServerResponseDelegate, ByVal TimeoutCb As ServerTimeoutDelegate, ByVal ClosedCb As ServerClosedDelegate)
        m_Timer = New System.Windows.Forms.Timer
        Reset(ptrConn, TimeoutInSeconds)
        ResponseCallbackMethod = RespCb
        TimeoutCallbackMethod = TimeoutCb
        ClosedCallbackMethod = ClosedCb
    End Sub

    ''' <summary>
    ''' Clears any pending reply and re-hooks the handlers. Removing before adding keeps one
    ''' subscription of each, however often Reset runs, including from the timeout path.
    ''' RemoveHandler for a handler that was never added does nothing.
    ''' </summary>
    Public Sub Reset(ByRef myConn As SmartConnection, ByVal iTimeout As Integer)
        Dim Cr As New CRGlobalFunctions()

        m_Timer.Enabled = False
        m_RecFlag = False
        m_TimeoutCounter = 0
        m_Object = Nothing
        m_Conn = myConn
        m_Timer.Interval = CInt(333)
        ' Three 333 ms ticks per second plus one. A 10-second timeout gives 31, so the timeout
        ' fires on the 32nd tick without a reply, about 10.7 seconds.
        m_Timeout = (iTimeout * 3) + 1
        m_TimeoutInSeconds = iTimeout

        ' Passing True shows the not-connected message box when the connection is Nothing.
        If Cr.ValidateConnection(m_Conn, True) = True Then
            Try
                RemoveHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
                RemoveHandler m_Timer.Tick, AddressOf CRSendAndWait_TimerTick
                RemoveHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed
            Catch ex As Exception
            Finally
                AddHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
                AddHandler m_Timer.Tick, AddressOf CRSendAndWait_TimerTick
                AddHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed
            End Try
        End If

        Cr = Nothing
    End Sub

    Public Sub UnHookEvents()
        Dim Cr As New CRGlobalFunctions()

        ' Passing False makes a missing connection fail silently.
        If Cr.ValidateConnection(m_Conn, False) = True Then
            Try
                RemoveHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
                RemoveHandler m_Timer.Tick, AddressOf CRSendAndWait_TimerTick
                RemoveHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed
            Catch ex As Exception
            End Try
        End If
        Cr = Nothing
    End Sub

    ''' <summary>
    ''' Does the same as UnHookEvents without the Try; the class does not implement IDisposable.
    ''' </summary>
    Public Sub Dispose()
        Dim Cr As New CRGlobalFunctions()

        If Cr.ValidateConnection(m_Conn, False) = True Then
            RemoveHandler m_Conn.DataReceived, AddressOf CRSendAndWait_DataReceived
            RemoveHandler m_Timer.Tick, AddressOf CRSendAndWait_TimerTick
            RemoveHandler m_Conn.ConnectionClosed, AddressOf ServerConnectionClosed
        End If
        Cr = Nothing
    End Sub

    Public Sub Send(ByVal obj As Object)
        Dim Cr As New CRGlobalFunctions()

        If Cr.ValidateConnection(m_Conn, True) = True Then
            ' A reply that lands before the timer starts is not lost, because the first tick
            ' checks the flag.
            m_Conn.Send(obj)
            m_Timer.Enabled = True
        End If
        Cr = Nothing
    End Sub

    Public Sub CRSendAndWait_DataReceived(ByVal obj As Object)
        ' If several messages arrive between ticks, only the last is kept.
        m_Object = obj
        m_RecFlag = True
    End Sub

    Public Sub CRSendAndWait_TimerTick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Cr As New CRGlobalFunctions()

        ' The connection is checked only for Nothing; a dropped socket keeps ticking until the
        ' timeout.
        If Cr.ValidateConnection(m_Conn, False) = False Then
            m_Timer.Enabled = False
            Exit Sub
        End If

        If m_RecFlag = False Then
            m_TimeoutCounter += 1
            If m_TimeoutCounter > m_Timeout Then
                m_Timer.Enabled = False
                ' Reset clears the state and re-hooks the handlers before listeners hear of the
                ' timeout, so they can call Send again straight away.
                Me.Reset(m_Conn, m_TimeoutInSeconds)
                RaiseEvent ServerTimeout()
                If Not m_TimeoutCallBack Is Nothing Then
                    m_TimeoutCallBack()
                End If
            End If
        Else
            m_Timer.Enabled = False
            m_TimeoutCounter = 0
            m_RecFlag = False
            ' The event is raised first, then the callback, both with the same object.
            RaiseEvent ServerResponse(m_Object)
            If Not m_ResponseCallBack Is Nothing Then
                m_ResponseCallBack(m_Object)
            End If

        End If
    End Sub

    Public Sub ServerConnectionClosed()
        ' Here the callback runs before the event, the reverse of the tick paths.
        If Not m_ClosedCallBack Is Nothing Then
            m_ClosedCallBack()
        End If
        RaiseEvent ServerClosed()
    End Sub

End Class

Public Class CRGlobalFunctions
    ''' <summary>
    ''' Only checks for Nothing, not ConnectionValid or the socket's state. The result is returned
    ''' by assigning to the function name.
    ''' </summary>
    Public Function ValidateConnection(ByVal Conn As SmartConnection, ByVal ShowMsg As Boolean) As Boolean
        Dim CR As String = Chr(13) & Chr(10)
        Dim s As String

        If Conn Is Nothing Then
            ValidateConnection = False
            If ShowMsg = True Then
                s = "Not connected to ValtaTec Integration Studio Server" & CR & CR
                s &= "This can be caused by either not logging on, or" & CR
                s &= "network connectivity was lost.  Please verify" & CR
                s &= "connectivity, then log on again"
                MsgBox(s, MsgBoxStyle.OkOnly Or vbInformation, "ValtaTec Integration Studio")
            End If
        Else
            ValidateConnection = True
        End If
    End Function
End Class

''' <summary>
''' A serializable command envelope. ObjectToProcess defaults to a plain Object, which MessageBinder
''' accepts.
''' </summary>
<Serializable()> Public Class CRProcessCommand
    Private m_Command As String
    Private m_State As CRCommandState
    Private m_ObjectToProcess As Object

    Public Sub New(ByVal cmd As String)
        Me.New(cmd, CRCommandState.NONE)
    End Sub

    Public Sub New(ByVal cmd As String, ByVal state As CRCommandState)
        m_Command = cmd
        m_State = state
        m_ObjectToProcess = New Object
    End Sub

    ''' <summary>
    ''' Members take implicit values from 0 in declaration order, and serialization stores those
    ''' numbers. Reordering or inserting members changes which name an existing number maps to on
    ''' the receiving side.
    ''' </summary>
    Public Enum CRCommandState
        CRSend
        CRReturn
        CMD_RETURN
        CmdRequest
        CommandRequest
        Complete
        Completed
        DO_COMMAND
        DoThisCommand
        Download
        EnumeratingFileNames
        HasParameters
        INITIATE
        InputData
        InvokeMethod
        NONE
        NoAnswerRequested
        NoError
        NoState
        Normal
        NotStarted
        OK
        PROCEED
        Pending
        PostNoResponseExpected
        ProcessSuccess
        Processed
        REQUEST
        Response
        Send
        Sending
        SentFromClientAdmin
        SoltaRix2ServerRequest
        Start
        Status
        Successful
        Unknown
        wait
        xEqualTo
        [Nothing]
    End Enum

    Public Property Command() As String
        Get
            Return Me.m_Command
        End Get
        Set(ByVal Value As String)
            Me.m_Command = Value
        End Set
    End Property

    Public Property CommandState() As CRCommandState
        Get
            Return Me.m_State
        End Get
        Set(ByVal Value As CRCommandState)
            Me.m_State = Value
        End Set
    End Property

    Public Property ObjectToProcess() As Object
        Get
            Return Me.m_ObjectToProcess
        End Get
        Set(ByVal Value As Object)
            Me.m_ObjectToProcess = Value
        End Set
    End Property
End Class

''' <summary>
''' A serializable record of a client's name, dotted address and version, all strings.
''' </summary>
<Serializable()> Public Class SoltaRixInfo
    Private m_DNSName As String     'The DNS Name of the Client
    Private m_IPAddress As String   'The IP Address of the Client in dotted form
    Private m_Version As String

    Public Sub New()
    End Sub

    Public Property DNSName() As String
        Get
            Return Me.m_DNSName
        End Get
        Set(ByVal Value As String)
            Me.m_DNSName = Value
        End Set
    End Property

    Public Property IPAddress() As String
        Get
            Return Me.m_IPAddress
        End Get
        Set(ByVal Value As String)
            Me.m_IPAddress = Value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return Me.m_Version
        End Get
        Set(ByVal Value As String)
            Me.m_Version = Value
        End Set
    End Property

End Class

<Serializable()> Public Class CRSimpleMessage

    Private m_Msg As String
    Public UDF1 As String
    Public UDF2 As String
    Public UDF3 As String
    Public UDF4 As String
    Public UDF5 As String
    Public UDF6 As String
    Public UDF7 As String
    Public UDF8 As String
    Public UDF9 As String
    Public UDF10 As String
    Public Obj As Object

    ''' <summary>
    ''' The ten user fields and Obj start as empty strings, so receivers see "" rather than Nothing
    ''' unless a sender clears them.
    ''' </summary>
    Public Sub New(ByVal msg As String)
        m_Msg = msg
        UDF1 = ""
        UDF2 = ""
        UDF3 = ""
        UDF4 = ""
        UDF5 = ""
        UDF6 = ""
        UDF7 = ""
        UDF8 = ""
        UDF9 = ""
        UDF10 = ""
        Obj = ""
    End Sub

    Public Property Message() As String
        Get
            Return Me.m_Msg
        End Get
        Set(ByVal Value As String)
            Me.m_Msg = Value
        End Set
    End Property

End Class
