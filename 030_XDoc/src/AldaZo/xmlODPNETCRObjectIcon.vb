' Holds the settings of an ODPNET object in public fields and saves and restores them through
' custom ISerializable serialization. GetObjectData writes each field under a key spelled exactly
' like the field name, except the private scratch field m_buf. The special constructor reads every
' key back inside its own Try block. A key that is missing or fails to convert therefore gets a
' fixed default for that one field, and the rest of the object still loads. The two methods share
' only these key names, so any rename or new field must be made in both.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Web
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.Xml.XPath


#End Region

Namespace AldaZo

#Region "ODPNET Object"
    ''' <summary>
    ''' Serializable marks the class for the formatter, and implementing ISerializable makes the
    ''' formatter call GetObjectData when saving and the (info, context) constructor when loading,
    ''' instead of copying fields automatically.
    ''' </summary>
    <Serializable()> _
    Public Class xmlODPNETCRObjectIcon
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Callers read and set these fields directly, as there are no properties or checks. Each
        ''' field that gets serialized has a same-named key in both GetObjectData and the
        ''' deserialization constructor.
        ''' </summary>
        Public m_ServerWaitTime As Integer
        Public m_ReadAmount As Long
        ''' <summary>
        ''' Enum-typed fields are added to SerializationInfo as their enum value. On load they are
        ''' requested as Integer and then cast back to the enum type.
        ''' </summary>
        Public m_ODPNETEncoding As ODPNETCRObjectIcon.ODPNETEncodingTypes
        Public m_DNSName As String
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String
        Public m_TableName As String
        Public m_Server As String
        Public m_Catalog As String
        Public m_Action As ODPNETCRObjectIcon.ODPNETActions
        Public m_GenerateSQL As ODPNETCRObjectIcon.ODPNETSQLGenerate
        Public m_SQL As String
        Public m_WHERE As String
        Public m_HAVING As String
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String
        Public m_PreDML As String
        Public m_PostDML As String
        Public m_OnPreDMLFailure As ODPNETCRObjectIcon.ODPNETPrePostActions
        Public m_OnPostDMLFailure As ODPNETCRObjectIcon.ODPNETPrePostActions
        Public m_DateTimeFormat As String
        Public m_DateTimeFormatNLS As String
        Public m_SQLOutputFile As String
        ''' <summary>
        ''' The initializer runs in both constructors, so New() starts at 1800. The deserialization
        ''' constructor later assigns the field again, from the stream or from its own 1800
        ''' fallback.
        ''' </summary>
        Public m_CommandTimeout As Integer = 1800
        ''' <summary>
        ''' With New() this stays 0. Deserialization instead falls back to 1 when the key is missing
        ''' or empty, so the two construction paths differ here.
        ''' </summary>
        Public m_RowsPerTransaction As Integer
        Public m_AppendSQLWith As String
        Public m_PreTransactionSQL As String
        Public m_PostTransactionSQL As String
        Public m_CreateTableSQL As String
        Public m_DropTable As Boolean
        Public m_PreLoadKeys As Boolean
        ''' <summary>
        ''' Stays Nothing after New(). Only a failed read during deserialization replaces it with a
        ''' fresh CacheObject.
        ''' </summary>
        Public m_CacheObject As CacheObject
        Public m_UseStoredProcedures As Boolean
        Public m_StoredProcedureName As String
        ''' <summary>
        ''' Private scratch text for the two-step reads of m_CommandTimeout and
        ''' m_RowsPerTransaction. It is never written by GetObjectData.
        ''' </summary>
        Dim m_buf As String

        ''' <summary>
        ''' Leaves every field at its type default (0, False, Nothing) except m_CommandTimeout,
        ''' which gets its initializer.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Called by the formatter during deserialization. Each field is read separately by name,
        ''' so the order of reads does not matter and one bad entry cannot stop the others from
        ''' loading.
        ''' </summary>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            'Added Logic to avoid XSL Error in de-serialization
            Try
                m_ServerWaitTime = CType(info.GetValue("m_ServerWaitTime", GetType(Integer)), Integer)
            Catch ex As Exception
                ' The Catch swallows any exception from GetValue or the cast, including a missing
                ' key, and substitutes the field's default without reporting it.
                m_ServerWaitTime = 0
            End Try

            Try
                m_ReadAmount = CType(info.GetValue("m_ReadAmount", GetType(Long)), Long)
            Catch ex As Exception
                m_ReadAmount = 0
            End Try

            Try
                ' If the stored value cannot be converted to Integer, the encoding falls back to
                ' Default.
                m_ODPNETEncoding = CType(info.GetValue("m_ODPNETEncoding", GetType(Integer)), ODPNETCRObjectIcon.ODPNETEncodingTypes)
            Catch ex As Exception
                m_ODPNETEncoding = ODPNETCRObjectIcon.ODPNETEncodingTypes.Default
            End Try

            Try
                m_DNSName = CType(info.GetValue("m_DNSName", GetType(String)), String)
            Catch ex As Exception
                m_DNSName = Nothing
            End Try

            Try
                m_UserName = CType(info.GetValue("m_UserName", GetType(String)), String)
            Catch ex As Exception
                m_UserName = Nothing
            End Try

            Try
                m_Password = CType(info.GetValue("m_Password", GetType(String)), String)
            Catch ex As Exception
                m_Password = Nothing
            End Try

            Try
                m_HiddenPassword = CType(info.GetValue("m_HiddenPassword", GetType(String)), String)
            Catch ex As Exception
                m_HiddenPassword = Nothing
            End Try

            Try
                m_TableName = CType(info.GetValue("m_TableName", GetType(String)), String)
            Catch ex As Exception
                m_TableName = Nothing
            End Try

            Try
                m_Server = CType(info.GetValue("m_Server", GetType(String)), String)
            Catch ex As Exception
                m_Server = Nothing
            End Try

            Try
                m_Catalog = CType(info.GetValue("m_Catalog", GetType(String)), String)
            Catch ex As Exception
                m_Catalog = Nothing
            End Try

            Try
                m_Action = CType(info.GetValue("m_Action", GetType(Integer)), ODPNETCRObjectIcon.ODPNETActions)
            Catch ex As Exception
                m_Action = ODPNETCRObjectIcon.ODPNETActions.None
            End Try

            Try
                m_GenerateSQL = CType(info.GetValue("m_GenerateSQL", GetType(Integer)), ODPNETCRObjectIcon.ODPNETSQLGenerate)
            Catch ex As Exception
                ' Fallbacks are chosen per field rather than left at type defaults: a missing
                ' m_Action becomes None, while m_GenerateSQL becomes Yes.
                m_GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.Yes
            End Try

            Try
                m_SQL = CType(info.GetValue("m_SQL", GetType(String)), String)
            Catch ex As Exception
                m_SQL = Nothing
            End Try

            Try
                m_WHERE = CType(info.GetValue("m_WHERE", GetType(String)), String)
            Catch ex As Exception
                m_WHERE = Nothing
            End Try

            Try
                m_HAVING = CType(info.GetValue("m_HAVING", GetType(String)), String)
            Catch ex As Exception
                m_HAVING = Nothing
            End Try

            Try
                m_ConnectString = CType(info.GetValue("m_ConnectString", GetType(String)), String)
            Catch ex As Exception
                m_ConnectString = Nothing
            End Try

            Try
                m_OtherConnectStringParams = CType(info.GetValue("m_OtherConnectStringParams", GetType(String)), String)
            Catch ex As Exception
                ' String fallbacks are not uniform. m_DNSName through m_ConnectString and
                ' m_DateTimeFormatNLS fall back to Nothing, while this and most later strings fall
                ' back to "". Code using these fields must accept both.
                m_OtherConnectStringParams = ""
            End Try

            Try
                m_PreDML = CType(info.GetValue("m_PreDML", GetType(String)), String)
            Catch ex As Exception
                m_PreDML = ""
            End Try

            Try
                m_PostDML = CType(info.GetValue("m_PostDML", GetType(String)), String)
            Catch ex As Exception
                m_PostDML = ""
            End Try

            Try
                m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), ODPNETCRObjectIcon.ODPNETPrePostActions)
            Catch ex As Exception
                ' Both pre- and post-DML failure actions fall back to AbortJob when their keys
                ' cannot be read.
                m_OnPreDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
            End Try

            Try
                m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), ODPNETCRObjectIcon.ODPNETPrePostActions)
            Catch ex As Exception
                m_OnPostDMLFailure = ODPNETCRObjectIcon.ODPNETPrePostActions.AbortJob
            End Try

            Try
                m_DateTimeFormat = CType(info.GetValue("m_DateTimeFormat", GetType(String)), String)
            Catch ex As Exception
                m_DateTimeFormat = ""
            End Try

            Try
                m_SQLOutputFile = CType(info.GetValue("m_SQLOutputFile", GetType(String)), String)
            Catch ex As Exception
                m_SQLOutputFile = ""
            End Try

            Try
                ' The value is first fetched as text to test for emptiness, then fetched again as
                ' Integer. A stored 600 gives m_buf "600", which is not empty, so the second read
                ' yields 600.
                m_buf = CType(info.GetValue("m_CommandTimeout", GetType(String)), String)
                ' Visual Basic's = treats Nothing as equal to "", so a stored Nothing also lands
                ' here and gives 1800. Non-numeric text such as "abc" fails the Integer read and
                ' reaches the Catch, also giving 1800.
                If m_buf = "" Then
                    m_CommandTimeout = 1800
                Else
                    m_CommandTimeout = CType(info.GetValue("m_CommandTimeout", GetType(Integer)), Integer)
                End If
            Catch ex As Exception
                m_CommandTimeout = 1800
            End Try

            Try
                ' Same two-step pattern as the timeout, reusing m_buf. A stored 500 gives 500,
                ' while an empty, Nothing or unreadable value gives 1 row per transaction.
                m_buf = CType(info.GetValue("m_RowsPerTransaction", GetType(String)), String)
                If m_buf = "" Then
                    m_RowsPerTransaction = 1
                Else
                    m_RowsPerTransaction = CType(info.GetValue("m_RowsPerTransaction", GetType(Integer)), Integer)
                End If
            Catch ex As Exception
                m_RowsPerTransaction = 1
            End Try

            Try
                m_AppendSQLWith = CType(info.GetValue("m_AppendSQLWith", GetType(String)), String)
            Catch ex As Exception
                ' A missing key falls back to a semicolon rather than an empty string.
                m_AppendSQLWith = ";"
            End Try

            Try
                m_PreTransactionSQL = CType(info.GetValue("m_PreTransactionSQL", GetType(String)), String)
            Catch ex As Exception
                m_PreTransactionSQL = ""
            End Try

            Try
                m_PostTransactionSQL = CType(info.GetValue("m_PostTransactionSQL", GetType(String)), String)
            Catch ex As Exception
                m_PostTransactionSQL = ""
            End Try

            Try
                m_CreateTableSQL = CType(info.GetValue("m_CreateTableSQL", GetType(String)), String)
            Catch ex As Exception
                m_CreateTableSQL = ""
            End Try

            Try
                m_DropTable = CType(info.GetValue("m_DropTable", GetType(Boolean)), Boolean)
            Catch ex As Exception
                ' Boolean flags fall back to False, the same value New() leaves them at.
                m_DropTable = False
            End Try

            Try
                m_PreLoadKeys = CType(info.GetValue("m_PreLoadKeys", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_PreLoadKeys = False
            End Try

            Try
                ' If the stored entry is present but holds Nothing, GetValue returns Nothing
                ' without throwing. In that case the field stays Nothing rather than getting a new
                ' CacheObject.
                m_CacheObject = CType(info.GetValue("m_CacheObject", GetType(CacheObject)), CacheObject)
            Catch ex As Exception
                m_CacheObject = New CacheObject
            End Try

            Try
                m_UseStoredProcedures = CType(info.GetValue("m_UseStoredProcedures", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_UseStoredProcedures = False
            End Try

            Try
                m_StoredProcedureName = CType(info.GetValue("m_StoredProcedureName", GetType(String)), String)
            Catch ex As Exception
                m_StoredProcedureName = ""
            End Try

            Try
                ' Read last, but lookup is by name, so its position has no effect on which values
                ' load.
                m_DateTimeFormatNLS = CType(info.GetValue("m_DateTimeFormatNLS", GetType(String)), String)
            Catch ex As Exception
                m_DateTimeFormatNLS = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Called by the formatter when saving. The order of AddValue calls does not matter,
        ''' because the constructor looks each key up by name.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
            info.AddValue("m_ReadAmount", m_ReadAmount)
            ' Boxed as the enum type. The constructor asks for Integer, so its read depends on the
            ' formatter converting the enum to Int32.
            info.AddValue("m_ODPNETEncoding", m_ODPNETEncoding)
            info.AddValue("m_DNSName", m_DNSName)
            info.AddValue("m_UserName", m_UserName)
            ' Both password fields are written to the stream exactly as held in memory, with no
            ' transformation here.
            info.AddValue("m_Password", m_Password)
            info.AddValue("m_HiddenPassword", m_HiddenPassword)
            info.AddValue("m_TableName", m_TableName)
            info.AddValue("m_Server", m_Server)
            info.AddValue("m_Catalog", m_Catalog)
            info.AddValue("m_Action", m_Action)
            info.AddValue("m_GenerateSQL", m_GenerateSQL)
            info.AddValue("m_SQL", m_SQL)
            info.AddValue("m_WHERE", m_WHERE)
            info.AddValue("m_HAVING", m_HAVING)
            info.AddValue("m_ConnectString", m_ConnectString)
            info.AddValue("m_OtherConnectStringParams", m_OtherConnectStringParams)
            info.AddValue("m_PreDML", m_PreDML)
            info.AddValue("m_PostDML", m_PostDML)
            info.AddValue("m_OnPreDMLFailure", m_OnPreDMLFailure)
            info.AddValue("m_OnPostDMLFailure", m_OnPostDMLFailure)
            info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
            info.AddValue("m_SQLOutputFile", m_SQLOutputFile)
            ' Written as Integer. On load the first String read converts it to non-empty text such
            ' as "1800", so the Integer read that follows returns the stored number.
            info.AddValue("m_CommandTimeout", m_CommandTimeout)
            info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction)
            info.AddValue("m_AppendSQLWith", m_AppendSQLWith)
            info.AddValue("m_PreTransactionSQL", m_PreTransactionSQL)
            info.AddValue("m_PostTransactionSQL", m_PostTransactionSQL)
            info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
            info.AddValue("m_DropTable", m_DropTable)
            info.AddValue("m_PreLoadKeys", m_PreLoadKeys)
            ' The CacheObject is added as an object graph, so its own serialization rules decide
            ' what is stored for it.
            info.AddValue("m_CacheObject", m_CacheObject)
            info.AddValue("m_UseStoredProcedures", m_UseStoredProcedures)
            info.AddValue("m_StoredProcedureName", m_StoredProcedureName)
            ' Any field added to the class needs a matching key here and a Try block in the
            ' constructor, or it silently keeps its fallback after every load.
            info.AddValue("m_DateTimeFormatNLS", m_DateTimeFormatNLS)
        End Sub


    End Class

#End Region

End Namespace
