' Holds a flat set of public settings for a SQL Server step: connection details, table and SQL
' text, pre/post statements with failure actions, timeouts, batching and a nested CacheObject. It
' saves and restores them through custom ISerializable code keyed by field name. GetObjectData
' writes every field under its own name. The deserialization constructor reads each key back in
' its own Try block, so a missing or unconvertible entry falls back to a default for that one
' field instead of failing the whole load. The two methods must use the same key strings.
Imports System.Runtime.Serialization

Namespace AldaZo

#Region "XMLSQL_CRObject"

    ''' <summary>
    ''' Serializable with ISerializable, so a formatter calls GetObjectData to save and the (info,
    ''' context) constructor to load, not its default field-by-field handling.
    ''' </summary>
    <Serializable()> _
    Public Class xmlMSSQLCRObjectIcon
        Implements ISerializable

        ''' <summary>
        ''' Leaves every field at its declared initializer: m_CommandTimeout is 1800, and everything
        ''' else is zero, False or Nothing. These differ from the load fallbacks below; for example
        ''' m_RowsPerTransaction is 0 here but 1 on load, and m_CacheObject is Nothing here but a
        ''' new CacheObject on load.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Deserialization constructor. Field initializers such as m_CommandTimeout = 1800 run
        ''' before this body. Every field is then set explicitly, either from info or from its Catch
        ''' default.
        ''' </summary>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' GetValue throws when a key is absent, so data saved before a field existed still
            ' loads, and that field takes the Catch value.
            Try
                m_ServerWaitTime = CInt(info.GetValue("m_ServerWaitTime", GetType(Integer)))
            Catch ex As Exception
                m_ServerWaitTime = 0
            End Try
            Try
                m_ReadAmount = CLng(info.GetValue("m_ReadAmount", GetType(Long)))
            Catch ex As Exception
                m_ReadAmount = 0
            End Try
            Try
                ' Enum fields are read as Integer and cast back to the enum type. A value outside
                ' the enum's defined members still casts without error.
                m_MSSQLEncoding = CType(info.GetValue("m_MSSQLEncoding", GetType(Integer)), MSSQLCRObjectIcon.MSSQLEncodingTypes)
            Catch ex As Exception
                m_MSSQLEncoding = MSSQLCRObjectIcon.MSSQLEncodingTypes.Default
            End Try
            Try
                m_DNSName = CStr(info.GetValue("m_DNSName", GetType(String)))
            Catch ex As Exception
                ' Most string fields fall back to Nothing. The connect-string extras, DML and
                ' transaction SQL, format and output-file fields fall back to "" instead, so later
                ' code may see either.
                m_DNSName = Nothing
            End Try
            Try
                m_UserName = CStr(info.GetValue("m_UserName", GetType(String)))
            Catch ex As Exception
                m_UserName = Nothing
            End Try
            Try
                m_Password = CStr(info.GetValue("m_Password", GetType(String)))
            Catch ex As Exception
                m_Password = Nothing
            End Try
            Try
                m_HiddenPassword = CStr(info.GetValue("m_HiddenPassword", GetType(String)))
            Catch ex As Exception
                m_HiddenPassword = Nothing
            End Try
            Try
                m_TableName = CStr(info.GetValue("m_TableName", GetType(String)))
            Catch ex As Exception
                m_TableName = Nothing
            End Try
            Try
                m_Server = CStr(info.GetValue("m_Server", GetType(String)))
            Catch ex As Exception
                m_Server = Nothing
            End Try
            Try
                m_Catalog = CStr(info.GetValue("m_Catalog", GetType(String)))
            Catch ex As Exception
                m_Catalog = Nothing
            End Try
            Try
                m_Action = CType(info.GetValue("m_Action", GetType(Integer)), MSSQLCRObjectIcon.MSSQLActions)
            Catch ex As Exception
                m_Action = MSSQLCRObjectIcon.MSSQLActions.None
            End Try
            Try
                m_GenerateSQL = CType(info.GetValue("m_GenerateSQL", GetType(Integer)), MSSQLCRObjectIcon.MSSQLSQLGenerate)
            Catch ex As Exception
                m_GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.Yes
            End Try
            Try
                m_SQL = CStr(info.GetValue("m_SQL", GetType(String)))
            Catch ex As Exception
                m_SQL = Nothing
            End Try
            Try
                m_WHERE = CStr(info.GetValue("m_WHERE", GetType(String)))
            Catch ex As Exception
                m_WHERE = Nothing
            End Try
            Try
                m_HAVING = CStr(info.GetValue("m_HAVING", GetType(String)))
            Catch ex As Exception
                m_HAVING = Nothing
            End Try
            Try
                m_ConnectString = CStr(info.GetValue("m_ConnectString", GetType(String)))
            Catch ex As Exception
                m_ConnectString = Nothing
            End Try
            Try
                m_OtherConnectStringParams = CStr(info.GetValue("m_OtherConnectStringParams", GetType(String)))
            Catch ex As Exception
                m_OtherConnectStringParams = ""
            End Try
            Try
                m_PreDML = CStr(info.GetValue("m_PreDML", GetType(String)))
            Catch ex As Exception
                m_PreDML = ""
            End Try
            Try
                m_PostDML = CStr(info.GetValue("m_PostDML", GetType(String)))
            Catch ex As Exception
                m_PostDML = ""
            End Try
            Try
                m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), MSSQLCRObjectIcon.MSSQLPrePostActions)
            Catch ex As Exception
                m_OnPreDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
            End Try
            Try
                m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), MSSQLCRObjectIcon.MSSQLPrePostActions)
            Catch ex As Exception
                m_OnPostDMLFailure = MSSQLCRObjectIcon.MSSQLPrePostActions.AbortJob
            End Try
            Try
                m_DateTimeFormat = CStr(info.GetValue("m_DateTimeFormat", GetType(String)))
            Catch ex As Exception
                m_DateTimeFormat = ""
            End Try
            Try
                m_SQLOutputFile = CStr(info.GetValue("m_SQLOutputFile", GetType(String)))
            Catch ex As Exception
                m_SQLOutputFile = ""
            End Try
            Try
                ' Reads the timeout first as a String to detect an empty stored value. For
                ' example, a stored "" gives 1800. A stored 600 converts to "600", which is not
                ' empty, so the value is read again as Integer and gives 600. A missing key or a
                ' failed conversion also gives 1800.
                m_buf = CStr(info.GetValue("m_CommandTimeout", GetType(String)))
                If m_buf = "" Then
                    m_CommandTimeout = 1800
                Else
                    ' The second read converts the same entry to Integer. A non-numeric string
                    ' such as "abc" throws here and lands in the Catch, which sets 1800.
                    m_CommandTimeout = CInt(info.GetValue("m_CommandTimeout", GetType(Integer)))
                End If
            Catch ex As Exception
                m_CommandTimeout = 1800
            End Try
            Try
                ' Same two-step read as the timeout, with 1 as the fallback. An empty, missing or
                ' non-numeric value yields 1 row per transaction.
                m_buf = CStr(info.GetValue("m_RowsPerTransaction", GetType(String)))
                If m_buf = "" Then
                    m_RowsPerTransaction = 1
                Else
                    m_RowsPerTransaction = CInt(info.GetValue("m_RowsPerTransaction", GetType(Integer)))
                End If
            Catch ex As Exception
                m_RowsPerTransaction = 1
            End Try
            Try
                ' Unlike the other string fields, the fallback here is ";" rather than empty, so
                ' loaded objects end generated statements with a semicolon unless the data says
                ' otherwise.
                m_AppendSQLWith = CStr(info.GetValue("m_AppendSQLWith", GetType(String)))
            Catch ex As Exception
                m_AppendSQLWith = ";"
            End Try
            Try
                m_PreTransactionSQL = CStr(info.GetValue("m_PreTransactionSQL", GetType(String)))
            Catch ex As Exception
                m_PreTransactionSQL = ""
            End Try
            Try
                m_PostTransactionSQL = CStr(info.GetValue("m_PostTransactionSQL", GetType(String)))
            Catch ex As Exception
                m_PostTransactionSQL = ""
            End Try
            Try
                m_CreateTableSQL = CStr(info.GetValue("m_CreateTableSQL", GetType(String)))
            Catch ex As Exception
                m_CreateTableSQL = ""
            End Try
            Try
                m_DropTable = CBool(info.GetValue("m_DropTable", GetType(Boolean)))
            Catch ex As Exception
                m_DropTable = False
            End Try
            Try
                ' The nested CacheObject is restored as a whole object graph. If that fails, a
                ' fresh CacheObject replaces it, so after loading this field is never Nothing.
                m_CacheObject = CType(info.GetValue("m_CacheObject", GetType(CacheObject)), CacheObject)
            Catch ex As Exception
                m_CacheObject = New CacheObject
            End Try
        End Sub

        ''' <summary>
        ''' Writes every public field under a key equal to its name. m_buf is not written. Adding a
        ''' field needs a matching AddValue here and a Try/GetValue in the constructor, or the field
        ''' will not survive a round trip.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
            info.AddValue("m_ReadAmount", m_ReadAmount)
            ' The enum fields are stored as enums. The constructor reads them back through an
            ' Integer conversion.
            info.AddValue("m_MSSQLEncoding", m_MSSQLEncoding)
            info.AddValue("m_DNSName", m_DNSName)
            info.AddValue("m_UserName", m_UserName)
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
            ' Stored as Integer. The constructor's String probe converts it to digits, so a saved
            ' timeout always takes the Integer branch on reload.
            info.AddValue("m_CommandTimeout", m_CommandTimeout)
            info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction)
            info.AddValue("m_AppendSQLWith", m_AppendSQLWith)
            info.AddValue("m_PreTransactionSQL", m_PreTransactionSQL)
            info.AddValue("m_PostTransactionSQL", m_PostTransactionSQL)
            info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
            info.AddValue("m_DropTable", m_DropTable)
            ' The nested object is added as-is, so its own type must also be serializable by the
            ' formatter in use.
            info.AddValue("m_CacheObject", m_CacheObject)
        End Sub

        ''' <summary>
        ''' All settings are public fields with no validation, and callers read and write them
        ''' directly.
        ''' </summary>
        Public m_ServerWaitTime As Integer
        Public m_ReadAmount As Long
        Public m_MSSQLEncoding As MSSQLCRObjectIcon.MSSQLEncodingTypes
        Public m_DNSName As String
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String
        Public m_TableName As String
        Public m_Server As String
        Public m_Catalog As String
        Public m_Action As MSSQLCRObjectIcon.MSSQLActions
        Public m_GenerateSQL As MSSQLCRObjectIcon.MSSQLSQLGenerate
        Public m_SQL As String
        Public m_WHERE As String
        Public m_HAVING As String
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String
        Public m_PreDML As String
        Public m_PostDML As String
        Public m_OnPreDMLFailure As MSSQLCRObjectIcon.MSSQLPrePostActions
        Public m_OnPostDMLFailure As MSSQLCRObjectIcon.MSSQLPrePostActions
        Public m_DateTimeFormat As String
        Public m_SQLOutputFile As String
        ''' <summary>
        ''' This initializer also runs before the deserialization constructor body. The body then
        ''' overwrites it, either with the stored value or with the same 1800 fallback.
        ''' </summary>
        Public m_CommandTimeout As Integer = 1800
        ''' <summary>
        ''' No initializer, so a default-constructed instance has 0 here, while a loaded one
        ''' defaults to 1.
        ''' </summary>
        Public m_RowsPerTransaction As Integer
        Public m_AppendSQLWith As String
        Public m_PreTransactionSQL As String
        Public m_PostTransactionSQL As String
        Public m_CreateTableSQL As String
        Public m_DropTable As Boolean
        Public m_CacheObject As CacheObject
        ''' <summary>
        ''' Scratch string used only by the deserialization constructor to test whether the timeout
        ''' and row count entries are empty. It is private and never saved.
        ''' </summary>
        Private m_buf As String

    End Class

#End Region

End Namespace
