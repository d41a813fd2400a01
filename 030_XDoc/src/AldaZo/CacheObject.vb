' Holds a cache definition: the wizard type that built the selection, a WHERE clause string, a
' code string checked against runtime values, and an on/off flag. It takes part in .NET binary
' serialization through ISerializable, writing the four values under fixed keys and reading them
' back in the special constructor, where a missing or unreadable key falls back to that field's
' default. Clone returns a separate instance carrying the same four values.
Imports System
Imports System.Xml.Serialization

Namespace AldaZo
<Serializable()> _
Public Class CacheObject
    Implements System.Runtime.Serialization.ISerializable

    Public CacheWizardType As CacheWizardTypes = CacheWizardTypes.Express    'Wizard used to define the selection criteria
    Public WHEREClause As String = ""
    Public UseCacheCode As String = ""    'Code to be used to validate if the cache should be used based on the runtime values
    Public Enabled As Boolean = False

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each key is read in its own Try, so an absent or mistyped entry resets only that field and
    ''' the other fields still load.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        Try
            CacheWizardType = CType(info.GetValue("CacheWizardType", GetType(Integer)), CacheWizardTypes)
        Catch ex As Exception
            CacheWizardType = CacheWizardTypes.Express
        End Try

        Try
            WHEREClause = info.GetValue("WHEREClause", GetType(String))
        Catch ex As Exception
            WHEREClause = ""
        End Try

        Try
            UseCacheCode = info.GetValue("UseCacheCode", GetType(String))
        Catch ex As Exception
            UseCacheCode = ""
        End Try

        Try
            Enabled = info.GetValue("Enabled", GetType(Boolean))
        Catch ex As Exception
            Enabled = False
        End Try

    End Sub

    ''' <summary>
    ''' These key names must match the ones read in the deserializing constructor; the enum is read
    ''' back there as an Integer and cast.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        info.AddValue("CacheWizardType", CacheWizardType)
        info.AddValue("WHEREClause", WHEREClause)
        info.AddValue("UseCacheCode", UseCacheCode)
        info.AddValue("Enabled", Enabled)

    End Sub

    Public Function Clone() As CacheObject

        Dim wCacheObject As New CacheObject

        wCacheObject.CacheWizardType = Me.CacheWizardType
        wCacheObject.WHEREClause = Me.WHEREClause
        wCacheObject.UseCacheCode = Me.UseCacheCode
        wCacheObject.Enabled = Me.Enabled

        Return wCacheObject

    End Function

End Class    'CacheObject

End Namespace
