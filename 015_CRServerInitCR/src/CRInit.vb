' Holds the server's settings and supplies its own ISerializable round trip. The settings are a
' port as text, a timeout in seconds, a cache directory, an auto-start flag, two tool file paths
' and a listen address. GetObjectData writes each field under a fixed key, and the matching
' constructor reads each key back separately. A missing key falls back to the same default the
' parameterless constructor uses, so the result is still a complete object.
Imports System.Runtime.Serialization

<Serializable()> Public Class CRInit
    Implements ISerializable

#Region "Private Members "

    Public DefaultPort As String
    Public ServerTimeout As Integer
    Public CacheDirectory As String
    Public AutoStart As Boolean
    Public DBBuilderLocation As String
    Public DBWatermarkLocation As String
    ''' <summary>
    ''' The address the server listens on; blank means the host's first address.
    ''' </summary>
    Public ListenAddress As String


#End Region

#Region "Constructors"
    ''' <summary>
    ''' Fills every field except AutoStart, which keeps the Boolean default False. XmlSerializer
    ''' needs this public parameterless constructor and overwrites only the fields found in the XML,
    ''' so absent elements keep these values.
    ''' </summary>
    Public Sub New()
        DefaultPort = "7570"
        ServerTimeout = 600 'seconds
        CacheDirectory = GetDefaultCacheDirectory()
        DBBuilderLocation = "C:\Program Files\Databeacon\Databeacon-Smart_1_1\bin\dbaccess5.exe"
        DBWatermarkLocation = "C:\Program Files\Databeacon\Databeacon-Smart_1_1\bin\watermark.txt"
        ListenAddress = "127.0.0.1"
    End Sub

    ''' <summary>
    ''' Each key sits in its own Try because GetValue throws when a name is missing or cannot be
    ''' converted. One bad entry then resets only that field instead of failing the whole object.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            DefaultPort = CStr(info.GetValue("DefaultPort", GetType(System.String)))
        Catch ex As Exception
            DefaultPort = "7570"
        End Try
        Try
            ServerTimeout = CInt(info.GetValue("ServerTimeout", GetType(Integer)))
        Catch ex As Exception
            ServerTimeout = 600
        End Try
        Try
            CacheDirectory = CStr(info.GetValue("CacheDirectory", GetType(System.String)))
        Catch ex As Exception
            CacheDirectory = GetDefaultCacheDirectory()
        End Try
        Try
            AutoStart = CBool(info.GetValue("AutoStart", GetType(System.Boolean)))
        Catch ex As Exception
            AutoStart = False
        End Try
        Try
            DBBuilderLocation = CStr(info.GetValue("DBBuilderLocation", GetType(System.String)))
        Catch ex As Exception
            DBBuilderLocation = "C:\Program Files\Databeacon\Databeacon-Smart_1_1\bin\dbaccess5.exe"
        End Try
        Try
            DBWatermarkLocation = CStr(info.GetValue("DBWatermarkLocation", GetType(System.String)))
        Catch ex As Exception
            DBWatermarkLocation = "C:\Program Files\Databeacon\Databeacon-Smart_1_1\bin\watermark.txt"
        End Try
        Try
            ListenAddress = CStr(info.GetValue("ListenAddress", GetType(System.String)))
        Catch ex As Exception
            ListenAddress = "127.0.0.1"
        End Try

    End Sub

    ''' <summary>
    ''' Key names here must match the ones the constructor reads exactly, or that value silently
    ''' reverts to its default on load.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("DefaultPort", DefaultPort)
        info.AddValue("ServerTimeout", ServerTimeout)
        info.AddValue("CacheDirectory", CacheDirectory)
        info.AddValue("AutoStart", AutoStart)
        info.AddValue("DBBuilderLocation", DBBuilderLocation)
        info.AddValue("DBWatermarkLocation", DBWatermarkLocation)
        info.AddValue("ListenAddress", ListenAddress)
    End Sub
#End Region

    ''' <summary>
    ''' Adds a backslash only when the base directory lacks one, so "C:\App" and "C:\App\" both give
    ''' "C:\App\Cache\".
    ''' </summary>
    Public Function GetDefaultCacheDirectory() As String
        Dim retval As String
        Dim strTarget As String
        strTarget = System.AppDomain.CurrentDomain.BaseDirectory
        If strTarget.Chars(strTarget.Length - 1) <> "\" Then strTarget = strTarget & "\"
        retval = strTarget & "Cache\"
        Return retval
    End Function
End Class
