' Holds the settings of one database switch step (connection details, SQL text and clauses,
' pre/post DML with failure actions, date formats, timeout and transaction batching) so they can
' be saved and restored through .NET serialization. GetObjectData writes each public field under a
' key equal to its field name. The deserialization constructor reads each key back inside its own
' Try block, so a missing or unconvertible key resets only that field to a fallback instead of
' failing the whole load. Enum fields are read back as Integer and then cast to their enum type.
Imports System.Runtime.Serialization

Namespace AldaZo
<Serializable()>Public Class xmlDBSwitchCRObjectIcon
	Implements ISerializable

    Public m_ServerWaitTime As Int32
    Public m_ReadAmount As Int64
    Public m_DBSwitchEncoding As DBSwitchCRObjectIcon.DBSwitchEncodingTypes
    Public m_DNSName As String
    Public m_UserName As String
    Public m_Password As String
    Public m_HiddenPassword As String
    Public m_TableName As String
    Public m_Server As String
    Public m_Catalog As String
    Public m_Action As DBSwitchCRObjectIcon.DBSwitchActions
    Public m_GenerateSQL As DBSwitchCRObjectIcon.DBSwitchSQLGenerate
    Public m_SQL As String
    Public m_WHERE As String
    Public m_HAVING As String
    Public m_ConnectString As String
    Public m_OtherConnectStringParams As String
    Public m_PreDML As String
    Public m_PostDML As String
    Public m_OnPreDMLFailure As DBSwitchCRObjectIcon.DBSwitchPrePostActions
    Public m_OnPostDMLFailure As DBSwitchCRObjectIcon.DBSwitchPrePostActions
    Public m_DateTimeFormat As String
    Public m_DateTimeFormatOracle As String
    Public m_SQLOutputFile As String
    ''' <summary>
    ''' The initializer runs in both constructors, so 1800 is already set before the deserializing
    ''' constructor reads its value.
    ''' </summary>
    Public m_CommandTimeout As Int32 = 1800
    Public m_RowsPerTransaction As Int32
    Public m_AppendSQLWith As String
    Public m_PreTransactionSQL As String
    Public m_PostTransactionSQL As String
    Public m_CreateTableSQL As String
    Public m_DropTable As Boolean
    Public m_PreLoadKeys As Boolean
    Public m_DatabaseType As String

    ''' <summary>
    ''' Scratch value used only to test two numeric keys for an empty string before reading them as
    ''' numbers. It is never written out.
    ''' </summary>
    Private m_buf As String

	''' <summary>
	''' Leaves every field at its type default except m_CommandTimeout, which is 1800. The fallbacks
	''' of the deserializing path (";", "ODBC", "DD-MON-YYYY", 1 row per transaction) do not apply
	''' here, so m_RowsPerTransaction starts at 0 and those strings start as Nothing.
	''' </summary>
	Public Sub New()

	End Sub
 
    ''' <summary>
    ''' GetValue throws when a key is absent, and each read has its own Catch. Data written before a
    ''' field existed therefore still loads, and the missing field takes the value set in its Catch.
    ''' The order of the blocks does not matter, because no field depends on another.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        Try
            Me.m_ServerWaitTime = CType(info.GetValue("m_ServerWaitTime", GetType(Int32)), Int32)
        Catch ex As Exception
            ' Assigning Nothing to an Int32 yields 0, as it does for m_ReadAmount.
            m_ServerWaitTime = Nothing
        End Try

        Try
            Me.m_ReadAmount = CType(info.GetValue("m_ReadAmount", GetType(Int64)), Int64)
        Catch ex As Exception
            m_ReadAmount = Nothing
        End Try

        Try
            ' The value was stored as the boxed enum and is requested here as Integer, so the
            ' formatter's converter does the conversion before the cast. Any failure selects
            ' Default.
            Me.m_DBSwitchEncoding = CType(info.GetValue("m_DBSwitchEncoding", GetType(Integer)), DBSwitchCRObjectIcon.DBSwitchEncodingTypes)
        Catch ex As Exception
            m_DBSwitchEncoding = DBSwitchCRObjectIcon.DBSwitchEncodingTypes.Default
        End Try


        Try
            Me.m_DNSName = CType(info.GetValue("m_DNSName", GetType(String)), String)
        Catch ex As Exception
            m_DNSName = Nothing
        End Try
        Try
            Me.m_UserName = CType(info.GetValue("m_UserName", GetType(String)), String)
        Catch ex As Exception
            m_UserName = Nothing
        End Try


        Try
            Me.m_Password = CType(info.GetValue("m_Password", GetType(String)), String)
        Catch ex As Exception
            m_Password = Nothing
        End Try


        Try
            Me.m_HiddenPassword = CType(info.GetValue("m_HiddenPassword", GetType(String)), String)
        Catch ex As Exception
            m_HiddenPassword = Nothing
        End Try

        Try
            Me.m_TableName = CType(info.GetValue("m_TableName", GetType(String)), String)
        Catch ex As Exception
            m_TableName = Nothing
        End Try
        Try
            Me.m_Server = CType(info.GetValue("m_Server", GetType(String)), String)
        Catch ex As Exception
            m_Server = Nothing
        End Try
        Try
            Me.m_Catalog = CType(info.GetValue("m_Catalog", GetType(String)), String)
        Catch ex As Exception
            m_Catalog = Nothing
        End Try


        Try
            Me.m_Action = CType(info.GetValue("m_Action", GetType(Integer)), DBSwitchCRObjectIcon.DBSwitchActions)
        Catch ex As Exception
            ' The enum fallbacks differ per field: None here, Yes for m_GenerateSQL and AbortJob
            ' for both DML failure actions.
            m_Action = DBSwitchCRObjectIcon.DBSwitchActions.None
        End Try


        Try
            Me.m_GenerateSQL = CType(info.GetValue("m_GenerateSQL", GetType(Integer)), DBSwitchCRObjectIcon.DBSwitchSQLGenerate)
        Catch ex As Exception
            m_GenerateSQL = DBSwitchCRObjectIcon.DBSwitchSQLGenerate.Yes
        End Try

        Try
            Me.m_SQL = CType(info.GetValue("m_SQL", GetType(String)), String)
        Catch ex As Exception
            m_SQL = Nothing
        End Try
        Try
            Me.m_WHERE = CType(info.GetValue("m_WHERE", GetType(String)), String)
        Catch ex As Exception
            m_WHERE = Nothing
        End Try
        Try
            Me.m_HAVING = CType(info.GetValue("m_HAVING", GetType(String)), String)
        Catch ex As Exception
            m_HAVING = Nothing
        End Try
        Try
            Me.m_ConnectString = CType(info.GetValue("m_ConnectString", GetType(String)), String)
        Catch ex As Exception
            m_ConnectString = Nothing
        End Try
        Try
            Me.m_OtherConnectStringParams = CType(info.GetValue("m_OtherConnectStringParams", GetType(String)), String)
        Catch ex As Exception
            ' From this field on, missing strings fall back to "" or a fixed text rather than
            ' Nothing, so later code sees non-null values for these settings after a load.
            m_OtherConnectStringParams = ""
        End Try

        Try
            Me.m_PreDML = CType(info.GetValue("m_PreDML", GetType(String)), String)
        Catch ex As Exception
            m_PreDML = ""
        End Try
        Try
            Me.m_PostDML = CType(info.GetValue("m_PostDML", GetType(String)), String)
        Catch ex As Exception
            m_PostDML = ""
        End Try
        Try
            Me.m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), DBSwitchCRObjectIcon.DBSwitchPrePostActions)
        Catch ex As Exception
            m_OnPreDMLFailure = DBSwitchCRObjectIcon.DBSwitchPrePostActions.AbortJob
        End Try
        Try
            Me.m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), DBSwitchCRObjectIcon.DBSwitchPrePostActions)
        Catch ex As Exception
            m_OnPostDMLFailure = DBSwitchCRObjectIcon.DBSwitchPrePostActions.AbortJob
        End Try

        Try
            Me.m_DateTimeFormat = CType(info.GetValue("m_DateTimeFormat", GetType(String)), String)
        Catch ex As Exception
            m_DateTimeFormat = ""
        End Try
        Try
            Me.m_DateTimeFormatOracle = CType(info.GetValue("m_DateTimeFormatOracle", GetType(String)), String)
        Catch ex As Exception
            ' The fallback is an Oracle-style format mask, kept separate from m_DateTimeFormat,
            ' whose fallback is "".
            m_DateTimeFormatOracle = "DD-MON-YYYY"
        End Try
        Try
            Me.m_SQLOutputFile = CType(info.GetValue("m_SQLOutputFile", GetType(String)), String)
        Catch ex As Exception
            m_SQLOutputFile = ""
        End Try
        Try
            ' The key is first read as a String, which the converter can produce from a stored
            ' Int32. For example, a stored 600 gives "600", which is not empty, so the second read
            ' returns 600. A stored "" gives 1800, and a missing key throws and also lands on
            ' 1800.
            m_buf = CType(info.GetValue("m_CommandTimeout", GetType(String)), String)
            If m_buf = "" Then
                m_CommandTimeout = 1800
            Else
                ' This reads the same key a second time, now as Int32. A non-numeric string such
                ' as "abc" throws here and falls to the Catch.
                Me.m_CommandTimeout = CType(info.GetValue("m_CommandTimeout", GetType(Int32)), Int32)
            End If
        Catch ex As Exception
            m_CommandTimeout = 1800
        End Try

        Try
            ' This uses the same empty-string test as m_CommandTimeout, with 1 as the fallback. A
            ' blob without this key therefore loads 1 row per transaction, while a new object
            ' built with the parameterless constructor holds 0.
            m_buf = CType(info.GetValue("m_RowsPerTransaction", GetType(String)), String)
            If m_buf = "" Then
                m_RowsPerTransaction = 1
            Else
                Me.m_RowsPerTransaction = CType(info.GetValue("m_RowsPerTransaction", GetType(Int32)), Int32)
            End If
        Catch ex As Exception
            m_RowsPerTransaction = 1
        End Try
        Try
            Me.m_AppendSQLWith = CType(info.GetValue("m_AppendSQLWith", GetType(String)), String)
        Catch ex As Exception
            ' When the key is missing, each statement is terminated with ";" by default.
            m_AppendSQLWith = ";"
        End Try

        Try
            Me.m_PreTransactionSQL = CType(info.GetValue("m_PreTransactionSQL", GetType(String)), String)
        Catch ex As Exception
            m_PreTransactionSQL = ""
        End Try

        Try
            Me.m_PostTransactionSQL = CType(info.GetValue("m_PostTransactionSQL", GetType(String)), String)
        Catch ex As Exception
            m_PostTransactionSQL = ""
        End Try

        Try
            Me.m_CreateTableSQL = CType(info.GetValue("m_CreateTableSQL", GetType(String)), String)
        Catch ex As Exception
            m_CreateTableSQL = ""
        End Try

        Try
            Me.m_DropTable = CType(info.GetValue("m_DropTable", GetType(Boolean)), Boolean)
        Catch ex As Exception
            m_DropTable = False
        End Try

        Try
            Me.m_PreLoadKeys = CType(info.GetValue("m_PreLoadKeys", GetType(Boolean)), Boolean)
        Catch ex As Exception
            m_PreLoadKeys = False
        End Try
        Try
            Me.m_DatabaseType = CType(info.GetValue("m_DatabaseType", GetType(String)), String)
        Catch ex As Exception
            ' When the key is missing, the database type falls back to the text "ODBC".
            m_DatabaseType = "ODBC"
        End Try
	End Sub

	''' <summary>
	''' Writes every public field (33 in all) under the exact key that the deserializing constructor
	''' reads. Renaming a key on only one side raises no error: the load silently takes that field's
	''' fallback. m_buf is not written.
	''' </summary>
	Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        info.AddValue("m_ServerWaitTime", Me.m_ServerWaitTime)
        info.AddValue("m_ReadAmount", Me.m_ReadAmount)
        ' The enum is added as its boxed enum value, and the constructor reads it back as Integer.
        info.AddValue("m_DBSwitchEncoding", Me.m_DBSwitchEncoding)
        info.AddValue("m_DNSName", Me.m_DNSName)
        info.AddValue("m_UserName", Me.m_UserName)
        info.AddValue("m_Password", Me.m_Password)
        info.AddValue("m_HiddenPassword", Me.m_HiddenPassword)
        info.AddValue("m_TableName", Me.m_TableName)
        info.AddValue("m_Server", Me.m_Server)
        info.AddValue("m_Catalog", Me.m_Catalog)
        info.AddValue("m_Action", Me.m_Action)
        info.AddValue("m_GenerateSQL", Me.m_GenerateSQL)
        info.AddValue("m_SQL", Me.m_SQL)
        info.AddValue("m_WHERE", Me.m_WHERE)
        info.AddValue("m_HAVING", Me.m_HAVING)
        info.AddValue("m_ConnectString", Me.m_ConnectString)
        info.AddValue("m_OtherConnectStringParams", Me.m_OtherConnectStringParams)
        info.AddValue("m_PreDML", Me.m_PreDML)
        info.AddValue("m_PostDML", Me.m_PostDML)
        info.AddValue("m_OnPreDMLFailure", Me.m_OnPreDMLFailure)
        info.AddValue("m_OnPostDMLFailure", Me.m_OnPostDMLFailure)
        info.AddValue("m_DateTimeFormat", Me.m_DateTimeFormat)
        info.AddValue("m_DateTimeFormatOracle", Me.m_DateTimeFormatOracle)
        info.AddValue("m_SQLOutputFile", Me.m_SQLOutputFile)
        ' This is written as an Int32, while the constructor first reads it as a String. The
        ' converter makes that work, as long as the value stays numeric.
        info.AddValue("m_CommandTimeout", Me.m_CommandTimeout)
        info.AddValue("m_RowsPerTransaction", Me.m_RowsPerTransaction)
        info.AddValue("m_AppendSQLWith", Me.m_AppendSQLWith)
        info.AddValue("m_PreTransactionSQL", Me.m_PreTransactionSQL)
        info.AddValue("m_PostTransactionSQL", Me.m_PostTransactionSQL)
        info.AddValue("m_CreateTableSQL", Me.m_CreateTableSQL)
        info.AddValue("m_DropTable", Me.m_DropTable)
        info.AddValue("m_PreLoadKeys", Me.m_PreLoadKeys)
        ' Every value is written even when it is Nothing, so on load the key is present and the
        ' field comes back as Nothing rather than taking its Catch fallback.
        info.AddValue("m_DatabaseType", Me.m_DatabaseType)

	End Sub
End Class
End Namespace
