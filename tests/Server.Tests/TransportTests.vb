Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Serialization
Imports PelreTo.PririRia

''' <summary>Messages as SmartConnection frames and reads them: a size, then the object.</summary>
Public Class TransportTests

    <Serializable>
    Public Class NotAMessage
        Public Shared Built As Boolean
        <OnDeserialized>
        Private Sub OnBuilt(ByVal context As StreamingContext)
            Built = True
        End Sub
    End Class

    Private Shared Function Frame(ByVal obj As Object) As MemoryStream
        Dim ms As New MemoryStream
        StreamHelper.WriteObject(obj, ms)
        ms.Position = 0
        Return ms
    End Function

    <Fact>
    Public Sub ReadObject_RefusesATypeNoMessageCarries_WithoutBuildingIt()
        Dim cmd As New CRProcessCommand("SERVER_DOESFILEEXIST")
        cmd.ObjectToProcess = New NotAMessage
        Assert.Null(StreamHelper.ReadObject(Frame(cmd)))
        Assert.False(NotAMessage.Built)

        cmd.ObjectToProcess = New CRSimpleMessage("OK")
        Assert.Equal("OK", CType(CType(StreamHelper.ReadObject(Frame(cmd)), CRProcessCommand).ObjectToProcess, CRSimpleMessage).Message)
    End Sub

    <Fact>
    Public Sub ReadObject_RefusesASizeNoStreamHolds()
        Dim ms As New MemoryStream
        StreamHelper.WriteLong(Long.MaxValue, ms)
        ms.Write(New Byte(15) {}, 0, 16)
        ms.Position = 0
        Assert.Null(StreamHelper.ReadObject(ms))
    End Sub

    <Fact>
    Public Sub SmartConnection_DropsASizeNoMessageHas_AndReadsTheMessagesAfterIt()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim got As New BlockingCollection(Of Object)
        Dim conn As New SmartConnection
        AddHandler conn.DataReceived, Sub(d) got.Add(d)
        conn.RunInBackground = True
        conn.ConnectTo("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port)
        Using peer As TcpClient = listener.AcceptTcpClient()
            Dim frames As New MemoryStream
            StreamHelper.WriteLong(Integer.MaxValue, frames)
            Frame(New CRSimpleMessage("first")).WriteTo(frames)
            Frame(New CRSimpleMessage("second")).WriteTo(frames)
            frames.WriteTo(peer.GetStream())
            Dim item As Object = Nothing
            For Each expected As String In New String() {"first", "second"}
                Assert.True(got.TryTake(item, 10000), "no " & expected)
                Assert.Equal(expected, CType(item, CRSimpleMessage).Message)
            Next
        End Using
        conn.Disconnect()
        listener.Stop()
    End Sub
End Class
