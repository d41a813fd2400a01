Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports PelreTo.PririRia

''' <summary>
''' One server for all the tests, started the way the server programs start it: a SmartListener
''' with a CRServer as factory. It listens on the address named in CRServerInit.xml (127.0.0.1).
''' Application domains live under a fresh folder in the temp directory.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly Listener As SmartListener
    Public ReadOnly Root As String          'as the client sends it: ends in "\"
    Public ReadOnly RootDir As String
    Public Const Domain As String = "SrvTest"
    Public Const User As String = "tester"
    Public Const Password As String = "secret1"

    Public Sub New()
        Dim Probe As New TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        Port = CType(Probe.LocalEndpoint, IPEndPoint).Port
        Probe.Stop()

        'A server as freshly installed: no users, roles or application domains from an earlier run
        Dim baseDir As String = AppDomain.CurrentDomain.BaseDirectory
        If Directory.Exists(Path.Combine(baseDir, "conf")) Then Directory.Delete(Path.Combine(baseDir, "conf"), True)
        File.Delete(Path.Combine(baseDir, "AppDomains.xml"))

        RootDir = Path.Combine(Path.GetTempPath(), "srvtest" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(RootDir)
        Root = RootDir & "\"

        Listener = New SmartListener(New CRKernel.CRServerObjects.CRServer(), "ENTERPRISE")
        Listener.ListenOn(Port)

        Using c As New TestClient(Port)
            Dim ad As New LanraTor.LanraTor.CRApplicationDomain
            ad.m_ApplicationDomainName = Domain
            ad.m_FilePath = Root
            ad.m_UserWhoCreated = "administrator"
            c.Request("ADMIN_ADDAPPDOMAIN", ad, "ADMIN_PROCESSAPPDOMAINLIST")
            Dim msg As New CRSimpleMessage(User)
            msg.UDF1 = Password
            msg.UDF2 = "False"
            c.Request("ADMIN_ADDUSERS", msg, "PROCESSADDUSERS")
        End Using
    End Sub

    Public Function DomainFile(ByVal ParamArray parts() As String) As String
        Return Path.Combine(RootDir, Path.Combine(Domain, Path.Combine(parts)))
    End Function

    ''' <summary>
    ''' A further server in this process, on a free port of the given address: the address goes through
    ''' the settings file (ListenAddress of CRServerInit.xml) as the server reads it, and back after.
    ''' </summary>
    Public Shared Function StartServer(ByVal address As String, ByRef port As Integer) As SmartListener
        Dim probe As New TcpListener(IPAddress.Parse(address), 0)
        probe.Start()
        port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim init As New CRServerInit.CR.CRServerInitFile
        Dim setting As String = init.ConfigSettings.ListenAddress
        init.ConfigSettings.ListenAddress = address
        init.WriteConfigFile()
        Dim server As New SmartListener(New CRKernel.CRServerObjects.CRServer(), "ENTERPRISE")
        server.ListenOn(port)
        init.ConfigSettings.ListenAddress = setting
        init.WriteConfigFile()
        Return server
    End Function

    ''' <summary>
    ''' Closes a server; the close is tried again where a server's own connection thread closes it at
    ''' the same moment (SmartListener.Close and SmartConnection.Disconnect of part 002 race there).
    ''' </summary>
    Public Shared Sub CloseServer(ByVal server As SmartListener)
        For i As Integer = 1 To 3
            Try
                server.Close()
                Exit For
            Catch ex As NullReferenceException
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseServer(Listener)
        Try
            Directory.Delete(RootDir, True)
        Catch
        End Try
    End Sub
End Class

<CollectionDefinition("Server")>
Public Class ServerCollection
    Implements ICollectionFixture(Of ServerFixture)
End Class

''' <summary>
''' A client connection as the programs make one: SmartConnection to 127.0.0.1, then the reply to
''' the server's SENDCLIENTINFO. Replies are queued as they come.
''' </summary>
Public Class TestClient
    Implements IDisposable

    Public ReadOnly Conn As New SmartConnection
    Public ReadOnly ConnInfo As LanraTor.LanraTor.CRConnObject
    Private ReadOnly Received As New BlockingCollection(Of Object)

    Public Sub New(ByVal port As Integer)
        AddHandler Conn.DataReceived, Sub(d) Received.Add(d)
        Conn.RunInBackground = True
        For i As Integer = 1 To 50
            Conn.ConnectTo("127.0.0.1", port)
            If Conn.ConnectionValid Then Exit For
            Thread.Sleep(100)
        Next
        Assert.True(Conn.ConnectionValid, "no server on 127.0.0.1:" & port)
        ConnInfo = CType(WaitFor("SENDCLIENTINFO").ObjectToProcess, LanraTor.LanraTor.CRConnObject)
        Dim info As New SoltaRixInfo
        info.DNSName = "TESTCLIENT"
        info.IPAddress = "127.0.0.1"
        Dim cmd As New CRProcessCommand("PROCESSCLIENTINFO", CRProcessCommand.CRCommandState.CRSend)
        cmd.ObjectToProcess = info
        Conn.Send(cmd)
    End Sub

    ''' <summary>The next command named so, or the server's error, whichever comes first.</summary>
    Public Function WaitFor(ByVal command As String) As CRProcessCommand
        Dim item As Object = Nothing
        While Received.TryTake(item, 30000)
            Dim cmd As CRProcessCommand = TryCast(item, CRProcessCommand)
            If cmd IsNot Nothing AndAlso (cmd.Command = command OrElse cmd.Command = "PROCESSSERVERERROR") Then Return cmd
        End While
        Throw New TimeoutException("no " & command)
    End Function

    ''' <summary>Sends a request and returns its reply; fails the test on a server error.</summary>
    Public Function Request(ByVal command As String, ByVal obj As Object, ByVal reply As String) As CRProcessCommand
        Dim cmd As New CRProcessCommand(command, CRProcessCommand.CRCommandState.Request)
        cmd.ObjectToProcess = obj
        Conn.Send(cmd)
        Dim got As CRProcessCommand = WaitFor(reply)
        If got.Command = "PROCESSSERVERERROR" Then
            Dim er As CRServerError = CType(got.ObjectToProcess, CRServerError)
            Assert.True(False, command & ": " & er.ErrorMessage & " / " & er.OtherInfo)
        End If
        Return got
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Conn.Disconnect()
    End Sub
End Class
