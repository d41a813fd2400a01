''' <summary>The server of tests/Server.Tests for the main program's tests.</summary>
Public Class ProgramServer
    Inherits ServerFixture

    ''' <summary>Mono's file dialog no longer confirms a typed name once it remembers ten earlier ones (in ~/.mono/mwf_config).</summary>
    Public Sub New()
        File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".mono", "mwf_config"))
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramServer)
End Class
