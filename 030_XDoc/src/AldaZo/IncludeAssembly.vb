' Serializable record naming an assembly, its version and full name, with a GAC flag.
Namespace AldaZo
<Serializable()> Public Class IncludeAssembly

    Public AssemblyName As String
    Public AssemblyVersion As String
    Public AssemblyFullName As String
    Public FromGAC As Boolean

    Public Sub New()
    End Sub

End Class
End Namespace
