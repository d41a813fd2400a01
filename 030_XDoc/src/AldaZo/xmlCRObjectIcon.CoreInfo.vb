' Holds the option settings of a database switcher object as public fields and makes them
' persistable through custom serialization. GetObjectData writes each option under a key equal to
' its field name. The (info, context) constructor reads each key back in its own Try block, so a
' key that is absent or cannot be converted falls back to a default instead of failing the whole
' load. Both methods must use identical key strings. The parameterless constructor instead leaves
' the declaration defaults, which differ from several deserialization fallbacks.
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary

Namespace AldaZo
    ''' <summary>
    ''' Because the class is marked Serializable and implements ISerializable, the runtime
    ''' serializer calls GetObjectData when saving and the (info, context) constructor when loading,
    ''' rather than copying fields automatically.
    ''' </summary>
    <Serializable()> Public Class xmlDBSwitcherCRObjectIcon : Implements ISerializable
        'object option settings
        Public m_ServerWaitTime As Integer
        Public m_ReadAmount As Long
        Public m_DBSwitcherEncoding As DBSwitcherCRObjectIcon.DBSwitcherEncodingTypes
        Public m_DNSName As String
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String
        Public m_TableName As String
        Public m_Server As String
        Public m_Catalog As String
        Public m_Action As DBSwitcherCRObjectIcon.DBSwitcherActions
        Public m_GenerateSQL As DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate
        Public m_SQL As String
        Public m_WHERE As String
        Public m_HAVING As String
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String
        Public m_PreDML As String
        Public m_PostDML As String
        Public m_OnPreDMLFailure As DBSwitcherCRObjectIcon.DBSwitcherPrePostActions
        Public m_OnPostDMLFailure As DBSwitcherCRObjectIcon.DBSwitcherPrePostActions
        Public m_DateTimeFormat As String
        Public m_DateTimeFormatOracle As String
        Public m_SQLOutputFile As String
        ''' <summary>
        ''' This initializer only matters for objects built with New(). The deserializing
        ''' constructor assigns its own value, including 1800 when the stored value is missing or
        ''' empty.
        ''' </summary>
        Public m_CommandTimeout As Integer = 1800
        Public m_RowsPerTransaction As Integer
        Public m_AppendSQLWith As String
        Public m_PreTransactionSQL As String
        Public m_PostTransactionSQL As String
        Public m_CreateTableSQL As String
        Public m_DropTable As Boolean
        Public m_PreLoadKeys As Boolean
        Public m_DatabaseType As String

        ''' <summary>
        ''' Stored as a nested object by GetObjectData, so the CacheObject type must itself be
        ''' serializable for saving to succeed.
        ''' </summary>
        Public m_CacheObject As CacheObject '20080402
        Public m_UseStoredProcedures As Boolean
        Public m_StoredProcedureName As String

        'this is the buffer used to hold a value before it is assigned by the deserialization routine.  It's used to minimize typing.
        Dim m_buf As String

        ''' <summary>
        ''' Leaves every field at its declared default: 0, False or Nothing, with m_CommandTimeout
        ''' at 1800. For example, m_RowsPerTransaction is 0 here but 1 when a stored value is
        ''' missing on load.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' SerializationInfo is looked up by name, so the order of reads does not matter. Wrapping
        ''' each read separately means one missing key only affects its own field.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            'Deserialize object

            'object options
            Try : Me.m_ServerWaitTime = info.GetValue("m_ServerWaitTime", GetType(System.Int32)) : Catch ex As Exception : Me.m_ServerWaitTime = Nothing : End Try
            Try : Me.m_ReadAmount = info.GetValue("m_ReadAmount", GetType(System.Int64)) : Catch ex As Exception : Me.m_ReadAmount = Nothing : End Try
            ' Enum options are read as Integer and converted to the enum type. A missing key gives
            ' the Default encoding.
            Try : Me.m_DBSwitcherEncoding = info.GetValue("m_DBSwitcherEncoding", GetType(Integer)) : Catch ex As Exception : Me.m_DBSwitcherEncoding = DBSwitcherCRObjectIcon.DBSwitcherEncodingTypes.Default : End Try
            Try : Me.m_DNSName = info.GetValue("m_DNSName", GetType(System.String)) : Catch ex As Exception : Me.m_DNSName = Nothing : End Try
            Try : Me.m_UserName = info.GetValue("m_UserName", GetType(System.String)) : Catch ex As Exception : Me.m_UserName = Nothing : End Try
            Try : Me.m_Password = info.GetValue("m_Password", GetType(System.String)) : Catch ex As Exception : Me.m_Password = Nothing : End Try
            Try : Me.m_HiddenPassword = info.GetValue("m_HiddenPassword", GetType(System.String)) : Catch ex As Exception : Me.m_HiddenPassword = Nothing : End Try
            Try : Me.m_TableName = info.GetValue("m_TableName", GetType(System.String)) : Catch ex As Exception : Me.m_TableName = Nothing : End Try
            Try : Me.m_Server = info.GetValue("m_Server", GetType(System.String)) : Catch ex As Exception : Me.m_Server = Nothing : End Try
            Try : Me.m_Catalog = info.GetValue("m_Catalog", GetType(System.String)) : Catch ex As Exception : Me.m_Catalog = Nothing : End Try
            ' Missing action falls back to None, while a missing m_GenerateSQL on the next line
            ' falls back to Yes.
            Try : Me.m_Action = info.GetValue("m_Action", GetType(Integer)) : Catch ex As Exception : Me.m_Action = DBSwitcherCRObjectIcon.DBSwitcherActions.None : End Try
            Try : Me.m_GenerateSQL = info.GetValue("m_GenerateSQL", GetType(Integer)) : Catch ex As Exception : Me.m_GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.Yes : End Try
            Try : Me.m_SQL = info.GetValue("m_SQL", GetType(System.String)) : Catch ex As Exception : Me.m_SQL = Nothing : End Try
            Try : Me.m_WHERE = info.GetValue("m_WHERE", GetType(System.String)) : Catch ex As Exception : Me.m_WHERE = Nothing : End Try
            Try : Me.m_HAVING = info.GetValue("m_HAVING", GetType(System.String)) : Catch ex As Exception : Me.m_HAVING = Nothing : End Try
            Try : Me.m_ConnectString = info.GetValue("m_ConnectString", GetType(System.String)) : Catch ex As Exception : Me.m_ConnectString = Nothing : End Try
            ' From here on, several string options fall back to an empty string rather than
            ' Nothing.
            Try : Me.m_OtherConnectStringParams = info.GetValue("m_OtherConnectStringParams", GetType(System.String)) : Catch ex As Exception : Me.m_OtherConnectStringParams = "" : End Try
            Try : Me.m_PreDML = info.GetValue("m_PreDML", GetType(System.String)) : Catch ex As Exception : Me.m_PreDML = "" : End Try
            Try : Me.m_PostDML = info.GetValue("m_PostDML", GetType(System.String)) : Catch ex As Exception : Me.m_PostDML = "" : End Try
            Try : Me.m_OnPreDMLFailure = info.GetValue("m_OnPreDMLFailure", GetType(Integer)) : Catch ex As Exception : Me.m_OnPreDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.AbortJob : End Try
            Try : Me.m_OnPostDMLFailure = info.GetValue("m_OnPostDMLFailure", GetType(Integer)) : Catch ex As Exception : Me.m_OnPostDMLFailure = DBSwitcherCRObjectIcon.DBSwitcherPrePostActions.AbortJob : End Try
            Try : Me.m_DateTimeFormat = info.GetValue("m_DateTimeFormat", GetType(System.String)) : Catch ex As Exception : Me.m_DateTimeFormat = "" : End Try
            ' Unlike m_DateTimeFormat, the Oracle format has a non-empty fallback of
            ' "DD-MON-YYYY".
            Try : Me.m_DateTimeFormatOracle = info.GetValue("m_DateTimeFormatOracle", GetType(System.String)) : Catch ex As Exception : Me.m_DateTimeFormatOracle = "DD-MON-YYYY" : End Try
            Try : Me.m_SQLOutputFile = info.GetValue("m_SQLOutputFile", GetType(System.String)) : Catch ex As Exception : Me.m_SQLOutputFile = "" : End Try
            '--m_CommandTimeout--
            Try
                ' The value is first read as a String so an empty stored value can be detected. A
                ' stored 600 converts to "600", which is not empty, so the Int32 read gives 600. A
                ' missing key throws, and the Catch sets 1800. In VB a Nothing string also
                ' compares equal to "", so a stored null also gives 1800.
                m_buf = info.GetValue("m_CommandTimeout", GetType(System.String))
                If m_buf = "" Then Me.m_CommandTimeout = 1800 : GoTo Got_CommandTimeout
                Me.m_CommandTimeout = info.GetValue("m_CommandTimeout", GetType(System.Int32))
            Catch ex As Exception
                Me.m_CommandTimeout = 1800
            End Try
' Jump target that lets the empty-value case skip the Int32 read. Both the success and Catch paths
' also continue here.
Got_CommandTimeout:
            '--m_RowsPerTransaction--
            Try
                ' Same two-step read as m_CommandTimeout, but with a fallback of 1 row per
                ' transaction for missing, empty or unconvertible values.
                m_buf = info.GetValue("m_RowsPerTransaction", GetType(System.String))
                If m_buf = "" Then Me.m_RowsPerTransaction = 1 : GoTo Got_RowsPerTransaction
                Me.m_RowsPerTransaction = info.GetValue("m_RowsPerTransaction", GetType(System.Int32))
            Catch ex As Exception
                Me.m_RowsPerTransaction = 1
            End Try
Got_RowsPerTransaction:

            ' A missing statement terminator falls back to ";".
            Try : Me.m_AppendSQLWith = info.GetValue("m_AppendSQLWith", GetType(System.String)) : Catch ex As Exception : Me.m_AppendSQLWith = ";" : End Try
            Try : Me.m_PreTransactionSQL = info.GetValue("m_PreTransactionSQL", GetType(System.String)) : Catch ex As Exception : Me.m_PreTransactionSQL = "" : End Try
            Try : Me.m_PostTransactionSQL = info.GetValue("m_PostTransactionSQL", GetType(System.String)) : Catch ex As Exception : Me.m_PostTransactionSQL = "" : End Try
            Try : Me.m_CreateTableSQL = info.GetValue("m_CreateTableSQL", GetType(System.String)) : Catch ex As Exception : Me.m_CreateTableSQL = "" : End Try
            ' Missing Boolean options default to False.
            Try : Me.m_DropTable = info.GetValue("m_DropTable", GetType(System.Boolean)) : Catch ex As Exception : Me.m_DropTable = False : End Try
            Try : Me.m_PreLoadKeys = info.GetValue("m_PreLoadKeys", GetType(System.Boolean)) : Catch ex As Exception : Me.m_PreLoadKeys = False : End Try
            ' A missing database type falls back to "ODBC".
            Try : Me.m_DatabaseType = info.GetValue("m_DatabaseType", GetType(System.String)) : Catch ex As Exception : Me.m_DatabaseType = "ODBC" : End Try
            ' below new 20080402
            Try : Me.m_CacheObject = info.GetValue("m_CacheObject", GetType(CacheObject)) : Catch ex As Exception : Me.m_CacheObject = New CacheObject : End Try
            Try : Me.m_UseStoredProcedures = info.GetValue("m_UseStoredProcedures", GetType(Boolean)) : Catch ex As Exception : Me.m_UseStoredProcedures = False : End Try
            Try : Me.m_StoredProcedureName = info.GetValue("m_StoredProcedureName", GetType(String)) : Catch ex As Exception : Me.m_StoredProcedureName = Nothing : End Try
        End Sub

        ''' <summary>
        ''' Writes every option field under its own name; m_buf is not written. If a key string here
        ''' is changed without changing the constructor, loads silently take the fallback for that
        ''' field.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            'Serialization function.

            info.AddValue("m_ServerWaitTime", Me.m_ServerWaitTime)
            info.AddValue("m_ReadAmount", Me.m_ReadAmount)
            ' Enum fields are written as their enum values, and the constructor reads them back as
            ' Integer. The same applies to m_Action, m_GenerateSQL and the failure actions below.
            info.AddValue("m_DBSwitcherEncoding", Me.m_DBSwitcherEncoding)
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
            ' Written as an Int32. The constructor first reads it back as a String to check for an
            ' empty value, then reads it again as an Int32.
            info.AddValue("m_CommandTimeout", Me.m_CommandTimeout)
            info.AddValue("m_RowsPerTransaction", Me.m_RowsPerTransaction)
            info.AddValue("m_AppendSQLWith", Me.m_AppendSQLWith)
            info.AddValue("m_PreTransactionSQL", Me.m_PreTransactionSQL)
            info.AddValue("m_PostTransactionSQL", Me.m_PostTransactionSQL)
            info.AddValue("m_CreateTableSQL", Me.m_CreateTableSQL)
            info.AddValue("m_DropTable", Me.m_DropTable)
            info.AddValue("m_PreLoadKeys", Me.m_PreLoadKeys)
            info.AddValue("m_DatabaseType", Me.m_DatabaseType)

            info.AddValue("m_CacheObject", Me.m_CacheObject)
            info.AddValue("m_UseStoredProcedures", Me.m_UseStoredProcedures)
            info.AddValue("m_StoredProcedureName", Me.m_StoredProcedureName)
        End Sub

    End Class

End Namespace
