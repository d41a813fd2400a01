Imports System.Net
Imports System.Net.Sockets
Imports PelreTo.PririRia

''' <summary>
''' An enterprise server in the test process on a free port of 127.0.0.1, as the server programs
''' start it (a SmartListener with a CRServer), and a designer's connection to it.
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
        ' The listener starts on its own thread: try until it answers.
        For i As Integer = 1 To 50
            Threading.Thread.Sleep(100)
            Connection.ConnectTo("127.0.0.1", port)
            If Connection.ConnectionValid Then Exit For
        Next
        Assert.True(Connection.ConnectionValid, "no server on 127.0.0.1:" & port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Close()
    End Sub
End Class
