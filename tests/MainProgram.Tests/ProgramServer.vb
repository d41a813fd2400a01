''' <summary>
''' The server of tests/Server.Tests for the main program's tests. Its close is tried again where a
''' server's own connection thread closes it at the same moment (SmartListener.Close and
''' SmartConnection.Disconnect of part 002 race there): the program leaves its connections open.
''' </summary>
Public Class ProgramServer
    Inherits ServerFixture
    Implements IDisposable

    Private Sub Close() Implements IDisposable.Dispose
        For i As Integer = 1 To 3
            Try
                MyBase.Dispose()
                Return
            Catch ex As NullReferenceException
            End Try
        Next
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramServer)
End Class
