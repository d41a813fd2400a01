' Holds the settings for one memory-table data source (server wait time, read amount, hash case
' type, date format, connection details, filter and SQL text) and moves them through .NET custom
' serialization. GetObjectData writes every field under a key equal to the field's own name, and
' the special constructor reads those same keys back. Both methods must use identical key strings,
' or a value written by one will not be found by the other. No other state or call order is
' involved.
Imports System.Runtime.Serialization
Imports ICSharpCode.SharpZipLib.Zip.Compression
Imports CRFs.CRFields
Imports CRFs.CRFields.CRField
Imports BradaVex
Imports BradaVex.BradaVex.SpecialFolder

Namespace AldaZo

    ''' <summary>
    ''' Serializable alone is not enough for ISerializable types: the formatter also calls the
    ''' (SerializationInfo, StreamingContext) constructor to rebuild the object, so that constructor
    ''' must stay.
    ''' </summary>
    <Serializable()> _
    Public Class xmlMemoryTableCRObject
        Implements ISerializable

        ''' <summary>
        ''' These four fields control how data is read and compared. A missing value comes back as
        ''' 0, or as the HashTypes member with value 0.
        ''' </summary>
        Public m_ServerWaitTime As Integer
        Public m_ReadAmount As Long
        Public m_CaseType As CRHash.CRHashTables.CRHashTable.HashTypes
        Public m_DateTimeFormat As String

        ''' <summary>
        ''' Connection and query text fields. All are serialized as plain strings, and each becomes
        ''' "" when its key is absent or unreadable.
        ''' </summary>
        Public m_ConnectString As String
        Public m_ConnectionType As String
        Public m_SourceType As String
        Public m_DSN As String
        Public m_Server As String
        Public m_User As String
        Public m_Pwd As String
        Public m_Catalog As String
        Public m_OtherParams As String
        Public m_Filter As String
        Public m_SQLStatement As String
        Public m_SelectedTable As String
        Public m_QueryForCompiler As String

        ''' <summary>
        ''' Leaves every string field Nothing and every number 0. Deserialization gives "" for the
        ''' same missing strings, so callers may see either Nothing or "" for an unset field.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Each field is read in its own Try block. A missing or badly typed key only resets that
        ''' one field to its default, and the rest still load. For example, a stream without "m_DSN"
        ''' yields m_DSN = "" while m_Server still gets its stored value. Any exception is caught,
        ''' not only a missing key.
        ''' </summary>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            Try
                m_ConnectString = info.GetValue("m_ConnectString", GetType(String))
            Catch ex As Exception
                m_ConnectString = ""
            End Try

            Try
                m_ServerWaitTime = info.GetValue("m_ServerWaitTime", GetType(Integer))
            Catch ex As Exception
                m_ServerWaitTime = 0
            End Try

            Try
                m_ReadAmount = info.GetValue("m_ReadAmount", GetType(Long))
            Catch ex As Exception
                m_ReadAmount = 0
            End Try

            ' Read as an Integer and converted to the HashTypes enum by implicit conversion. If
            ' that fails, the enum member with value 0 is used instead.
            Try
                m_CaseType = info.GetValue("m_CaseType", GetType(Integer))
            Catch ex As Exception
                m_CaseType = CType(0, CRHash.CRHashTables.CRHashTable.HashTypes)
            End Try

            Try
                m_DateTimeFormat = info.GetValue("m_DateTimeFormat", GetType(String))
            Catch ex As Exception
                m_DateTimeFormat = ""
            End Try

            Try
                m_ConnectionType = info.GetValue("m_ConnectionType", GetType(String))
            Catch ex As Exception
                m_ConnectionType = ""
            End Try

            Try
                m_SourceType = info.GetValue("m_SourceType", GetType(String))
            Catch ex As Exception
                m_SourceType = ""
            End Try

            Try
                m_DSN = info.GetValue("m_DSN", GetType(String))
            Catch ex As Exception
                m_DSN = ""
            End Try

            Try
                m_Server = info.GetValue("m_Server", GetType(String))
            Catch ex As Exception
                m_Server = ""
            End Try

            Try
                m_User = info.GetValue("m_User", GetType(String))
            Catch ex As Exception
                m_User = ""
            End Try

            Try
                m_Pwd = info.GetValue("m_Pwd", GetType(String))
            Catch ex As Exception
                m_Pwd = ""
            End Try

            Try
                m_Catalog = info.GetValue("m_Catalog", GetType(String))
            Catch ex As Exception
                m_Catalog = ""
            End Try

            Try
                m_OtherParams = info.GetValue("m_OtherParams", GetType(String))
            Catch ex As Exception
                m_OtherParams = ""
            End Try

            Try
                m_Filter = info.GetValue("m_Filter", GetType(String))
            Catch ex As Exception
                m_Filter = ""
            End Try

            Try
                m_SQLStatement = info.GetValue("m_SQLStatement", GetType(String))
            Catch ex As Exception
                m_SQLStatement = ""
            End Try

            Try
                m_SelectedTable = info.GetValue("m_SelectedTable", GetType(String))
            Catch ex As Exception
                m_SelectedTable = ""
            End Try

            Try
                m_QueryForCompiler = info.GetValue("m_QueryForCompiler", GetType(String))
            Catch ex As Exception
                m_QueryForCompiler = ""
            End Try
        End Sub

        ''' <summary>
        ''' Adds one entry per public field, 17 in all, under the same key names the deserializing
        ''' constructor looks up. A field added to the class must be added here and in that
        ''' constructor, or it will not survive a round trip.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("m_ConnectString", m_ConnectString)
            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
            info.AddValue("m_ReadAmount", m_ReadAmount)
            info.AddValue("m_CaseType", m_CaseType)
            info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
            info.AddValue("m_ConnectionType", m_ConnectionType)
            info.AddValue("m_SourceType", m_SourceType)
            info.AddValue("m_DSN", m_DSN)
            info.AddValue("m_Server", m_Server)
            info.AddValue("m_User", m_User)
            info.AddValue("m_Pwd", m_Pwd)
            info.AddValue("m_Catalog", m_Catalog)
            info.AddValue("m_OtherParams", m_OtherParams)
            info.AddValue("m_Filter", m_Filter)
            info.AddValue("m_SQLStatement", m_SQLStatement)
            info.AddValue("m_SelectedTable", m_SelectedTable)
            info.AddValue("m_QueryForCompiler", m_QueryForCompiler)
        End Sub

    End Class

End Namespace
