Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports PelreTo.PririRia

''' <summary>
''' The personal server (026) started as its Run button starts it, answering a client on
''' 127.0.0.1 (the ListenAddress of CRServerInit.xml).
''' </summary>
Public Class PersonalServerTests

    <Fact>
    Public Sub ServerStatisticsListThisMachinesProcesses()
        ' The server waits for its imports file when there is none yet; make it as the server would.
        Dim importFile As New LanraTor.LanraTor.CRImportFunctions(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CRImports.xml"), 3)
        If Not File.Exists(importFile.Filename) Then importFile.CreateNew()

        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()

        Using form As New CRServer.CRServerForm
            Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
            CType(GetType(CRServer.CRServerForm).GetProperty("txtPort", flags).GetValue(form), System.Windows.Forms.TextBox).Text = port.ToString()
            GetType(CRServer.CRServerForm).GetMethod("StartService", flags).Invoke(form, Nothing)
            Try
                Dim received As New BlockingCollection(Of CRProcessCommand)
                Dim conn As New SmartConnection
                AddHandler conn.DataReceived, Sub(d) received.Add(TryCast(d, CRProcessCommand))
                conn.RunInBackground = True
                For i As Integer = 1 To 50 ' the listener starts on a thread of its own
                    conn.ConnectTo("127.0.0.1", port)
                    If conn.ConnectionValid Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                Assert.True(conn.ConnectionValid)
                conn.Send(New CRProcessCommand("ADMIN_GETSERVERINFO", CRProcessCommand.CRCommandState.Request))
                Dim reply As CRProcessCommand = Nothing
                Do
                    Assert.True(received.TryTake(reply, 30000), "no reply")
                Loop Until reply IsNot Nothing AndAlso (reply.Command = "PROCESSGETSERVERINFO" OrElse reply.Command = "PROCESSSERVERERROR")
                conn.Disconnect()
                Assert.Equal("PROCESSGETSERVERINFO", reply.Command)
                Dim info = CType(reply.ObjectToProcess, ValviNor.ValviNorTools.CRSystemInfoObject)
                Assert.NotNull(info.ProcessInformation.ItemData(Process.GetCurrentProcess().Id.ToString()))
            Finally
                GetType(CRServer.CRServerForm).GetMethod("StopService", flags).Invoke(form, Nothing)
            End Try
        End Using
    End Sub
End Class
