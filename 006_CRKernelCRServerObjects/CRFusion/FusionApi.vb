Imports System.IO
Imports System.Reflection

''' <summary>
''' One assembly of the global assembly cache, as the server sends it to the client.
''' </summary>
<Serializable()> Public Class GACItem
    Public ShortName As String = ""
    Public Version As String = ""
    Public FullName As String = ""
End Class

''' <summary>
''' Lists the assemblies of the global assembly cache by walking its folders
''' (GAC root\name\version_culture_token\name.dll), on Windows and under Mono alike.
''' </summary>
Public Class FusionApi

    Public Function GetAssembliesArray() As ArrayList
        Dim Items As New ArrayList
        Dim Seen As New Hashtable

        For Each Root As String In GetCacheFolders()
            If Directory.Exists(Root) Then
                For Each NameDir As String In Directory.GetDirectories(Root)
                    For Each VersionDir As String In Directory.GetDirectories(NameDir)
                        For Each DllFile As String In Directory.GetFiles(VersionDir, "*.dll")
                            Try
                                Dim Name As AssemblyName = AssemblyName.GetAssemblyName(DllFile)
                                If Not Seen.ContainsKey(Name.FullName) Then
                                    Dim Item As New GACItem
                                    Item.ShortName = Name.Name
                                    Item.Version = Name.Version.ToString
                                    Item.FullName = Name.FullName
                                    Seen(Name.FullName) = True
                                    Items.Add(Item)
                                End If
                            Catch
                                'Not an assembly: skip it
                            End Try
                        Next
                    Next
                Next
            End If
        Next
        Return Items
    End Function

    Private Function GetCacheFolders() As String()
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Dim Win As String = Environment.GetEnvironmentVariable("WINDIR")
            Return New String() {Path.Combine(Win, "Microsoft.NET\assembly\GAC_MSIL"), Path.Combine(Win, "Microsoft.NET\assembly\GAC_32"), _
                Path.Combine(Win, "Microsoft.NET\assembly\GAC_64"), Path.Combine(Win, "assembly\GAC_MSIL"), Path.Combine(Win, "assembly\GAC")}
        End If
        'Mono: <prefix>/lib/mono/4.5/mscorlib.dll -> <prefix>/lib/mono/gac
        Dim CoreDir As String = Path.GetDirectoryName(GetType(Object).Assembly.Location)
        Return New String() {Path.Combine(Path.GetDirectoryName(CoreDir), "gac")}
    End Function

End Class
