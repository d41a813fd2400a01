''' <summary>The server of tests/Server.Tests for the main program's tests.</summary>
Public Class ProgramServer
    Inherits ServerFixture
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramServer)
End Class
