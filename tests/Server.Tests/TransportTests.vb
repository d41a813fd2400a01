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
End Class
