' Two serializable settings holders share one pattern: one stores a function name with selection
' and import parameter collections, and the other stores a cube name with selection parameters.
' GetObjectData writes each public field under a string key. The deserialization constructor reads
' each key back inside its own Try, so a missing or mistyped entry gets a default instead of
' failing the whole object. Keys must stay identical in both methods.
Imports System
Imports System.Runtime.Serialization

Namespace AldaZo

    <Serializable()> Public Class xmlSAPBAPICRObjectIcon
        Implements ISerializable

        Public m_ServerWaitTime As Integer
        Public m_SAPConn As SAPConnection
        Public m_SelectionParameters As SAPSelectionParameterCollection
        Public m_Imports As SAPSelectionParameterCollection
        Public m_FunctionName As String
        Private m_buf As String

        ''' <summary>
        ''' Leaves every field at its type default (Nothing or 0), so callers must assign the
        ''' connection and collections before use.
        ''' </summary>
        Sub New()
        End Sub

        ''' <summary>
        ''' Called by the formatter when deserializing. Each field is restored on its own, so data
        ''' that lacks a key, such as one saved before that field existed, still loads.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                Me.m_ServerWaitTime = CInt(info.GetValue("m_ServerWaitTime", GetType(System.Int32)))
            Catch ex As Exception
                Me.m_ServerWaitTime = 0
            End Try

            Try
                ' A successful read replaces this instance. If the stored value was Nothing,
                ' DirectCast passes it through and the field ends up Nothing.
                Me.m_SAPConn = New SAPConnection
                Me.m_SAPConn = DirectCast(info.GetValue("m_SAPConn", GetType(SAPConnection)), SAPConnection)
            Catch ex As Exception
                Me.m_SAPConn = New SAPConnection
            End Try

            Try
                ' Same fallback: the Catch supplies an empty collection when the entry cannot be
                ' read.
                Me.m_SelectionParameters = New SAPSelectionParameterCollection
                Me.m_SelectionParameters = DirectCast(info.GetValue("m_SelectionParameters", GetType(SAPSelectionParameterCollection)), SAPSelectionParameterCollection)
            Catch ex As Exception
                Me.m_SelectionParameters = New SAPSelectionParameterCollection
            End Try

            Try
                Me.m_Imports = New SAPSelectionParameterCollection
                Me.m_Imports = DirectCast(info.GetValue("m_Imports", GetType(SAPSelectionParameterCollection)), SAPSelectionParameterCollection)
            Catch ex As Exception
                Me.m_Imports = New SAPSelectionParameterCollection
            End Try

            Try
                Me.m_FunctionName = CStr(info.GetValue("m_FunctionName", GetType(System.String)))
            Catch ex As Exception
                Me.m_FunctionName = ""
            End Try

        End Sub

        ''' <summary>
        ''' The key strings here must match the ones read in the constructor above, or that field
        ''' silently falls back to its default on load.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_ServerWaitTime", Me.m_ServerWaitTime)
            info.AddValue("m_SAPConn", Me.m_SAPConn)
            info.AddValue("m_SelectionParameters", Me.m_SelectionParameters)
            info.AddValue("m_Imports", Me.m_Imports)
            info.AddValue("m_FunctionName", Me.m_FunctionName)
        End Sub

    End Class

    ''' <summary>
    ''' Same scheme for the cube variant: a cube name replaces the function name, and there is no
    ''' import collection.
    ''' </summary>
    <Serializable()> Public Class xmlSAPBWCRObjectIcon
        Implements ISerializable

        Public m_ServerWaitTime As Integer
        Public m_SAPConn As SAPConnection
        Public m_SelectionParameters As SAPSelectionParameterCollection
        Public m_CubeName As String

        Private m_buf As String

        Sub New()
        End Sub

        ''' <summary>
        ''' Mirrors the constructor above, with the same per-field fallbacks.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                Me.m_ServerWaitTime = CInt(info.GetValue("m_ServerWaitTime", GetType(System.Int32)))
            Catch ex As Exception
                Me.m_ServerWaitTime = 0
            End Try

            Try
                Me.m_SAPConn = New SAPConnection
                Me.m_SAPConn = DirectCast(info.GetValue("m_SAPConn", GetType(SAPConnection)), SAPConnection)
            Catch ex As Exception
                Me.m_SAPConn = New SAPConnection
            End Try

            Try
                Me.m_SelectionParameters = New SAPSelectionParameterCollection
                Me.m_SelectionParameters = DirectCast(info.GetValue("m_SelectionParameters", GetType(SAPSelectionParameterCollection)), SAPSelectionParameterCollection)
            Catch ex As Exception
                Me.m_SelectionParameters = New SAPSelectionParameterCollection
            End Try

            Try
                ' An unreadable or missing cube name becomes an empty string rather than Nothing.
                Me.m_CubeName = CStr(info.GetValue("m_CubeName", GetType(System.String)))
            Catch ex As Exception
                Me.m_CubeName = ""
            End Try

        End Sub

        ''' <summary>
        ''' Writes four keys, which match the four read back by the constructor.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_ServerWaitTime", Me.m_ServerWaitTime)
            info.AddValue("m_SAPConn", Me.m_SAPConn)
            info.AddValue("m_SelectionParameters", Me.m_SelectionParameters)
            info.AddValue("m_CubeName", Me.m_CubeName)
        End Sub

    End Class

End Namespace
