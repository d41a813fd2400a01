Imports System.Net
Imports System.Net.Sockets
Imports PelreTo.PririRia

''' <summary>
''' An enterprise server in the test process on a free port of 127.0.0.1, as the server programs
''' start it (a SmartListener with a CRServer), and a designer's connection to it, signed on as the
''' main program's is: the server's SENDCLIENTINFO answered before the designer sends anything.
''' </summary>
Friend Class LocalServer
    Implements IDisposable

    Private ReadOnly m_Listener As SmartListener
    Public ReadOnly Connection As New SmartConnection With {.RunInBackground = True}

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        m_Listener = New SmartListener(New CRKernel.CRServerObjects.CRServer(), "ENTERPRISE")
        m_Listener.ListenOn(port)
        Dim signedOn As New Threading.ManualResetEvent(False)
        Dim answer As SmartConnection.DataReceivedEventHandler =
            Sub(obj)
                Dim cmd As CRProcessCommand = TryCast(obj, CRProcessCommand)
                If cmd Is Nothing OrElse cmd.Command <> "SENDCLIENTINFO" Then Return
                Dim reply As New CRProcessCommand("PROCESSCLIENTINFO", CRProcessCommand.CRCommandState.CRSend)
                reply.ObjectToProcess = New SoltaRixInfo With {.DNSName = "TESTCLIENT", .IPAddress = "127.0.0.1"}
                Connection.Send(reply)
                signedOn.Set()
            End Sub
        AddHandler Connection.DataReceived, answer
        ' The listener starts on its own thread: try until it answers.
        For i As Integer = 1 To 50
            Threading.Thread.Sleep(100)
            Connection.ConnectTo("127.0.0.1", port)
            If Connection.ConnectionValid Then Exit For
        Next
        Assert.True(Connection.ConnectionValid, "no server on 127.0.0.1:" & port)
        Assert.True(signedOn.WaitOne(30000), "no SENDCLIENTINFO")
        RemoveHandler Connection.DataReceived, answer
    End Sub

    ''' <summary>
    ''' The test's PostgreSQL (CR_TEST_PGSQL), and an ODBC data source named dsn for it that
    ''' unixODBC (and the server's data source list) read from the ini file odbcIni, which the
    ''' caller deletes.
    ''' </summary>
    Public Shared Function PostgresDataSource(ByVal dsn As String, ByRef odbcIni As String) As Npgsql.NpgsqlConnectionStringBuilder
        Dim pg As New Npgsql.NpgsqlConnectionStringBuilder(Environment.GetEnvironmentVariable("CR_TEST_PGSQL"))
        odbcIni = Path.Combine(Path.GetTempPath(), "crtest_odbc_" & Guid.NewGuid.ToString("N") & ".ini")
        File.WriteAllText(odbcIni, "[" & dsn & "]" & vbLf & "Driver=PostgreSQL Unicode" & vbLf & "Servername=" & pg.Host & vbLf & "Port=" & pg.Port & vbLf & "Database=" & pg.Database & vbLf)
        Environment.SetEnvironmentVariable("ODBCINI", odbcIni)
        Return pg
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Close()
    End Sub
End Class
