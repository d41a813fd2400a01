' Holds a set of connection, SQL and transaction settings as public fields and persists them
' through custom ISerializable serialization. GetObjectData writes each field under a key equal to
' its field name, with enum values stored as Integer. The deserialization constructor reads the
' fields back one at a time, each inside its own Try, so a missing or unconvertible entry only
' falls back to that field's default instead of failing the whole object. Any new field needs both
' an AddValue and a guarded read using the same key string.
Imports System.Runtime.Serialization


Namespace AldaZo
    ''' <summary>
    ''' Because the class has Serializable and implements ISerializable, a formatter calls
    ''' GetObjectData to write it and the (SerializationInfo, StreamingContext) constructor to
    ''' rebuild it, rather than copying fields automatically.
    ''' </summary>
    <Serializable()> Public Class xmlPGDBCRObjectIcon
        Implements ISerializable

        Public m_ServerWaitTime As Integer
        Public m_ReadAmount As Long
        Public m_PGDBEncoding As PGDBCRObjectIcon.PGDBEncodingTypes
        Public m_DNSName As String
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String
        Public m_TableName As String
        Public m_Server As String
        Public m_Catalog As String
        Public m_Action As PGDBCRObjectIcon.PGDBActions
        Public m_GenerateSQL As PGDBCRObjectIcon.PGDBSQLGenerate
        Public m_SQL As String
        Public m_WHERE As String
        Public m_HAVING As String
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String
        Public m_PreDML As String
        Public m_PostDML As String
        Public m_OnPreDMLFailure As PGDBCRObjectIcon.PGDBPrePostActions
        Public m_OnPostDMLFailure As PGDBCRObjectIcon.PGDBPrePostActions
        Public m_DateTimeFormat As String
        Public m_SQLOutputFile As String
        ''' <summary>
        ''' This initializer applies only to the parameterless constructor; the deserialization
        ''' constructor assigns m_CommandTimeout itself, using the same 1800 (30 * 60) as its
        ''' fallback.
        ''' </summary>
        Public m_CommandTimeout As Integer = 1800
        Public m_RowsPerTransaction As Integer
        Public m_AppendSQLWith As String
        Public m_PreTransactionSQL As String
        Public m_PostTransactionSQL As String
        Public m_CreateTableSQL As String
        Public m_DropTable As Boolean
        Public m_CacheObject As CacheObject
        Public m_RunningAs As PGDBCRObjectIcon.PGDBRunningAs
        ''' <summary>
        ''' Scratch value for the deserialization checks on m_CommandTimeout and
        ''' m_RowsPerTransaction; it is private and GetObjectData never writes it.
        ''' </summary>
        Private m_buf As String

        ''' <summary>
        ''' A new instance keeps language defaults for every field except m_CommandTimeout, so the
        ''' fallbacks set in deserialization (for example 1 for m_RowsPerTransaction or ";" for
        ''' m_AppendSQLWith) do not apply here.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' SerializationInfo.GetValue throws when a key is absent or its value cannot be converted
        ''' to the requested type, and each catch below turns that failure into a per-field
        ''' fallback.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                m_ServerWaitTime = CType(info.GetValue("m_ServerWaitTime", GetType(Integer)), Integer)
            Catch ex As Exception
                ' Assigning Nothing to a numeric field gives its zero value, so a missing entry
                ' leaves 0.
                m_ServerWaitTime = Nothing
            End Try
            Try
                m_ReadAmount = CType(info.GetValue("m_ReadAmount", GetType(Long)), Long)
            Catch ex As Exception
                m_ReadAmount = Nothing
            End Try
            Try
                ' The enum was written as an Integer, so it is read as Integer and then cast to
                ' the enum type.
                m_PGDBEncoding = CType(info.GetValue("m_PGDBEncoding", GetType(Integer)), PGDBCRObjectIcon.PGDBEncodingTypes)
            Catch ex As Exception
                m_PGDBEncoding = PGDBCRObjectIcon.PGDBEncodingTypes.Default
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
                m_Action = CType(info.GetValue("m_Action", GetType(Integer)), PGDBCRObjectIcon.PGDBActions)
            Catch ex As Exception
                m_Action = PGDBCRObjectIcon.PGDBActions.None
            End Try
            Try
                m_GenerateSQL = CType(info.GetValue("m_GenerateSQL", GetType(Integer)), PGDBCRObjectIcon.PGDBSQLGenerate)
            Catch ex As Exception
                ' The fallback here is Yes, not the enum's zero value that a bare Nothing would
                ' give.
                m_GenerateSQL = PGDBCRObjectIcon.PGDBSQLGenerate.Yes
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
                ' From this field on, missing strings fall back to "" rather than Nothing, so code
                ' reading these fields sees an empty string.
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
                m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), PGDBCRObjectIcon.PGDBPrePostActions)
            Catch ex As Exception
                m_OnPreDMLFailure = PGDBCRObjectIcon.PGDBPrePostActions.AbortJob
            End Try
            Try
                m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), PGDBCRObjectIcon.PGDBPrePostActions)
            Catch ex As Exception
                m_OnPostDMLFailure = PGDBCRObjectIcon.PGDBPrePostActions.AbortJob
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
                ' The value is first read as String, which converts a stored integer to its text,
                ' such as 1800 becoming "1800". A stored "" or Nothing compares equal to "" in
                ' Visual Basic, so either one gives 1800 and Exit Try skips the Integer read,
                ' which would otherwise throw on an empty string.
                m_buf = CType(info.GetValue("m_CommandTimeout", GetType(String)), String)
                If m_buf = "" Then
                    m_CommandTimeout = 30 * 60
                    Exit Try
                End If
                ' This is reached only when the text was non-empty, and a value that does not
                ' parse as an integer still ends in the catch with 1800.
                m_CommandTimeout = CType(info.GetValue("m_CommandTimeout", GetType(Integer)), Integer)
            Catch ex As Exception
                m_CommandTimeout = 30 * 60
            End Try
            Try
                ' Same two-step read as the timeout: an empty or Nothing value, or one that fails
                ' the Integer read, gives 1 row per transaction.
                m_buf = CType(info.GetValue("m_RowsPerTransaction", GetType(String)), String)
                If m_buf = "" Then
                    m_RowsPerTransaction = 1
                    Exit Try
                End If
                m_RowsPerTransaction = CType(info.GetValue("m_RowsPerTransaction", GetType(Integer)), Integer)
            Catch ex As Exception
                m_RowsPerTransaction = 1
            End Try
            Try
                m_AppendSQLWith = CType(info.GetValue("m_AppendSQLWith", GetType(String)), String)
            Catch ex As Exception
                ' A missing entry makes ";" the text appended to SQL, while a stored empty string
                ' is kept as it is.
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
                ' Nothing assigned to a Boolean is False, so a missing entry leaves the table-drop
                ' flag off.
                m_DropTable = Nothing
            End Try
            Try
                ' The cache object is stored as a nested serialized object; on failure a fresh
                ' CacheObject is created so the field is not left as Nothing after
                ' deserialization.
                m_CacheObject = CType(info.GetValue("m_CacheObject", GetType(CacheObject)), CacheObject)
            Catch ex As Exception
                m_CacheObject = New CacheObject
            End Try
            Try
                m_RunningAs = CType(info.GetValue("m_RunningAs", GetType(Integer)), PGDBCRObjectIcon.PGDBRunningAs)
            Catch ex As Exception
                ' The fallback is the PostgreSQL member, not the enum's zero value.
                m_RunningAs = PGDBCRObjectIcon.PGDBRunningAs.PostgreSQL
            End Try
        End Sub

        ''' <summary>
        ''' Writes every public field, and only those, under keys that must match the constructor's
        ''' GetValue strings exactly; a renamed key would silently load as the fallback.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
            info.AddValue("m_ReadAmount", m_ReadAmount)
            ' Enums are stored as plain Integer values so the constructor's GetType(Integer) reads
            ' match the stored type.
            info.AddValue("m_PGDBEncoding", CType(m_PGDBEncoding, Integer))
            info.AddValue("m_DNSName", CType(m_DNSName, String))
            info.AddValue("m_UserName", CType(m_UserName, String))
            info.AddValue("m_Password", CType(m_Password, String))
            info.AddValue("m_HiddenPassword", CType(m_HiddenPassword, String))
            info.AddValue("m_TableName", CType(m_TableName, String))
            info.AddValue("m_Server", CType(m_Server, String))
            info.AddValue("m_Catalog", CType(m_Catalog, String))
            info.AddValue("m_Action", CType(m_Action, Integer))
            info.AddValue("m_GenerateSQL", CType(m_GenerateSQL, Integer))
            info.AddValue("m_SQL", CType(m_SQL, String))
            info.AddValue("m_WHERE", CType(m_WHERE, String))
            info.AddValue("m_HAVING", CType(m_HAVING, String))
            info.AddValue("m_ConnectString", CType(m_ConnectString, String))
            info.AddValue("m_OtherConnectStringParams", CType(m_OtherConnectStringParams, String))
            info.AddValue("m_PreDML", CType(m_PreDML, String))
            info.AddValue("m_PostDML", CType(m_PostDML, String))
            info.AddValue("m_OnPreDMLFailure", CType(m_OnPreDMLFailure, Integer))
            info.AddValue("m_OnPostDMLFailure", CType(m_OnPostDMLFailure, Integer))
            info.AddValue("m_DateTimeFormat", CType(m_DateTimeFormat, String))
            info.AddValue("m_SQLOutputFile", CType(m_SQLOutputFile, String))
            ' Written as an Integer; the constructor's first String read turns it into text only
            ' to test for empty before reading it again as Integer.
            info.AddValue("m_CommandTimeout", m_CommandTimeout)
            info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction)
            info.AddValue("m_AppendSQLWith", CType(m_AppendSQLWith, String))
            info.AddValue("m_PreTransactionSQL", CType(m_PreTransactionSQL, String))
            info.AddValue("m_PostTransactionSQL", CType(m_PostTransactionSQL, String))
            info.AddValue("m_CreateTableSQL", CType(m_CreateTableSQL, String))
            info.AddValue("m_DropTable", CType(m_DropTable, Boolean))
            ' The formatter can only write this entry if CacheObject is itself serializable, and a
            ' Nothing value is stored as null, which the constructor then keeps as Nothing.
            info.AddValue("m_CacheObject", CType(m_CacheObject, CacheObject))
            info.AddValue("m_RunningAs", CType(m_RunningAs, Integer))
        End Sub

    End Class
End Namespace
