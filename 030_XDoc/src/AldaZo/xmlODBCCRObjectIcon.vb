' Holds the settings of an ODBC object icon as a serializable record. The streaming constructor
' reads each setting by a key that matches its field name, and it wraps every read in its own Try.
' A missing or unconvertible entry therefore takes a fixed default without stopping the rest of
' the load. GetObjectData writes every field except m_buf under those same keys, so a key renamed
' in one method must be renamed in the other. Otherwise the value falls back to its default on the
' next load.
Imports PelreTo
Imports CREncryption
Imports CRText
Imports LanraTor
Imports RSIDataControls
Imports System
Imports Microsoft.VisualBasic
Imports System.Object
Imports System.Data
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports BradaVex
Imports CRHash
Imports ERPConnect
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports CRWizard
Imports System.XML
Imports Microsoft.Win32
Imports DralaVio
Imports System.Runtime.Serialization

Namespace AldaZo

    <Serializable()> Public Class xmlODBCCRObjectIcon
        Implements ISerializable

        ''' <summary>
        ''' Leaves every field at its type default except m_CommandTimeout, which its initializer
        ''' sets to 1800. These differ from the fallbacks used on load: ServerWaitTime is 0 here but
        ''' 600 there, m_RowsPerTransaction is 0 rather than 1, and m_AppendSQLWith is Nothing
        ''' rather than ";".
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The formatter calls this constructor for ISerializable types. Reads are keyed, so their
        ''' order does not matter. Each Catch swallows its exception, so a stream lacking any entry
        ''' still yields a complete object.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                ServerWaitTime = info.GetValue("ServerWaitTime", GetType(Integer))
            Catch ex As Exception
                ' Fallback applied only when the entry is absent or cannot be converted, so
                ' ServerWaitTime is 600 after a failed read.
                ServerWaitTime = 600
            End Try
            Try
                m_ReadAmount = info.GetValue("m_ReadAmount", GetType(Int64))
            Catch ex As Exception
                m_ReadAmount = 0
            End Try
            Try
                ' The enum was written as an enum value and is read back as Integer, which the
                ' assignment then converts to ODBCEncodingTypes.
                m_ODBCEncoding = info.GetValue("m_ODBCEncoding", GetType(Integer))
            Catch ex As Exception
                m_ODBCEncoding = ODBCCRObjectIcon.ODBCEncodingTypes.Default
            End Try
            Try
                m_DNSName = info.GetValue("m_DNSName", GetType(String))
            Catch ex As Exception
                m_DNSName = ""
            End Try
            Try
                m_UserName = info.GetValue("m_UserName", GetType(String))
            Catch ex As Exception
                m_UserName = ""
            End Try
            Try
                m_Password = info.GetValue("m_Password", GetType(String))
            Catch ex As Exception
                m_Password = ""
            End Try
            Try
                m_HiddenPassword = info.GetValue("m_HiddenPassword", GetType(String))
            Catch ex As Exception
                m_HiddenPassword = ""
            End Try
            Try
                m_TableName = info.GetValue("m_TableName", GetType(String))
            Catch ex As Exception
                m_TableName = ""
            End Try
            Try
                m_Action = info.GetValue("m_Action", GetType(Integer))
            Catch ex As Exception
                m_Action = ODBCCRObjectIcon.ODBCActions.None
            End Try
            Try
                m_GenerateSQL = info.GetValue("m_GenerateSQL", GetType(Integer))
            Catch ex As Exception
                m_GenerateSQL = ODBCCRObjectIcon.ODBCSQLGenerate.Yes
            End Try
            Try
                m_SQL = info.GetValue("m_SQL", GetType(String))
            Catch ex As Exception
                m_SQL = ""
            End Try
            Try
                m_WHERE = info.GetValue("m_WHERE", GetType(String))
            Catch ex As Exception
                ' m_WHERE and m_HAVING are the only string fields that fall back to Nothing
                ' instead of an empty string, so code reading them after a failed load must allow
                ' for Nothing.
                m_WHERE = Nothing
            End Try
            Try
                m_HAVING = info.GetValue("m_HAVING", GetType(String))
            Catch ex As Exception
                m_HAVING = Nothing
            End Try
            Try
                m_ConnectString = info.GetValue("m_ConnectString", GetType(String))
            Catch ex As Exception
                m_ConnectString = ""
            End Try
            Try
                m_OtherConnectStringParams = info.GetValue("m_OtherConnectStringParams", GetType(String))
            Catch ex As Exception
                m_OtherConnectStringParams = ""
            End Try
            Try
                m_PreDML = info.GetValue("m_PreDML", GetType(String))
            Catch ex As Exception
                m_PreDML = ""
            End Try
            Try
                m_PostDML = info.GetValue("m_PostDML", GetType(String))
            Catch ex As Exception
                m_PostDML = ""
            End Try
            Try
                m_OnPreDMLFailure = info.GetValue("m_OnPreDMLFailure", GetType(Integer))
            Catch ex As Exception
                ' Both failure policies default to AbortJob independently. A stream that holds one
                ' entry but not the other gets AbortJob only for the missing one.
                m_OnPreDMLFailure = ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
            End Try

            Try
                m_OnPostDMLFailure = info.GetValue("m_OnPostDMLFailure", GetType(Integer))
            Catch ex As Exception
                m_OnPostDMLFailure = ODBCCRObjectIcon.OdbcPrePostActions.AbortJob
            End Try


            Try
                m_DateTimeFormat = info.GetValue("m_DateTimeFormat", GetType(String))
            Catch ex As Exception
                m_DateTimeFormat = ""
            End Try
            Try
                m_SQLOutputFile = info.GetValue("m_SQLOutputFile", GetType(String))
            Catch ex As Exception
                m_SQLOutputFile = ""
            End Try
            Try
                ' The entry is first read as text to catch an empty value. A stored 0 becomes "0",
                ' which is not empty, so 0 is kept; an empty string falls back to 1800.
                m_buf = info.GetValue("m_CommandTimeout", GetType(String))
                If m_buf = "" Then
                    m_CommandTimeout = 1800
                Else
                    ' Reads the same entry a second time, converted to Integer. A non-numeric
                    ' string throws here and lands in the Catch below, which also gives 1800.
                    m_CommandTimeout = info.GetValue("m_CommandTimeout", GetType(Integer))
                End If
            Catch ex As Exception
                m_CommandTimeout = 1800
            End Try
            Try
                ' Follows the same two-step read as the command timeout, with 1 as the fallback
                ' for both an empty and an unreadable value.
                m_buf = info.GetValue("m_RowsPerTransaction", GetType(String))
                If m_buf = "" Then
                    m_RowsPerTransaction = 1
                Else
                    m_RowsPerTransaction = info.GetValue("m_RowsPerTransaction", GetType(Integer))
                End If
            Catch ex As Exception
                m_RowsPerTransaction = 1
            End Try
            Try
                m_AppendSQLWith = info.GetValue("m_AppendSQLWith", GetType(String))
            Catch ex As Exception
                ' This is the only string fallback that is not empty, so a failed read still
                ' leaves ";" as the text appended to SQL.
                m_AppendSQLWith = ";"
            End Try
            Try
                m_PreTransactionSQL = info.GetValue("m_PreTransactionSQL", GetType(String))
            Catch ex As Exception
                m_PreTransactionSQL = ""
            End Try
            Try
                m_PostTransactionSQL = info.GetValue("m_PostTransactionSQL", GetType(String))
            Catch ex As Exception
                m_PostTransactionSQL = ""
            End Try
            Try
                m_CreateTableSQL = info.GetValue("m_CreateTableSQL", GetType(String))
            Catch ex As Exception
                m_CreateTableSQL = ""
            End Try
            Try
                m_DropTable = info.GetValue("m_DropTable", GetType(Boolean))
            Catch ex As Exception
                m_DropTable = False
            End Try
            Try
                ' The cached object is restored through its own serialization. If the entry is
                ' missing or fails, a fresh CacheObject is created so the field is not left as
                ' Nothing.
                m_CacheObject = info.GetValue("m_CacheObject", GetType(CacheObject))
            Catch ex As Exception
                m_CacheObject = New CacheObject
            End Try
        End Sub
        Public ServerWaitTime As Integer
        Public m_ReadAmount As Int64
        Public m_ODBCEncoding As ODBCCRObjectIcon.ODBCEncodingTypes
        Public m_DNSName As String
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String
        Public m_TableName As String
        Public m_Action As ODBCCRObjectIcon.ODBCActions
        Public m_GenerateSQL As ODBCCRObjectIcon.ODBCSQLGenerate
        Public m_SQL As String
        Public m_WHERE As String
        Public m_HAVING As String
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String
        Public m_PreDML As String
        Public m_PostDML As String
        Public m_OnPreDMLFailure As ODBCCRObjectIcon.OdbcPrePostActions
        Public m_OnPostDMLFailure As ODBCCRObjectIcon.OdbcPrePostActions
        Public m_DateTimeFormat As String
        Public m_SQLOutputFile As String
        ''' <summary>
        ''' The initializer runs before the body of both constructors. The streaming constructor
        ''' then overwrites this value on every path.
        ''' </summary>
        Public m_CommandTimeout As Integer = 1800
        ''' <summary>
        ''' Scratch text used only while loading the timeout and rows-per-transaction entries. It is
        ''' the one field GetObjectData does not write.
        ''' </summary>
        Dim m_buf As String
        ''' <summary>
        ''' After a load this is 1 unless the stream held a non-empty value that converts to an
        ''' integer.
        ''' </summary>
        Public m_RowsPerTransaction As Integer
        Public m_AppendSQLWith As String
        Public m_PreTransactionSQL As String
        Public m_PostTransactionSQL As String
        Public m_CreateTableSQL As String
        Public m_DropTable As Boolean
        Public m_CacheObject As CacheObject
        ''' <summary>
        ''' Writes each field under the key its loader expects. Enum fields go in as enum values and
        ''' come back through Integer conversions. Strings that are Nothing are written as Nothing,
        ''' and they load back as Nothing rather than taking the fallback.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("ServerWaitTime", ServerWaitTime)
            info.AddValue("m_ReadAmount", m_ReadAmount)
            info.AddValue("m_ODBCEncoding", m_ODBCEncoding)
            info.AddValue("m_DNSName", m_DNSName)
            info.AddValue("m_UserName", m_UserName)
            info.AddValue("m_Password", m_Password)
            info.AddValue("m_HiddenPassword", m_HiddenPassword)
            info.AddValue("m_TableName", m_TableName)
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
            ' The timeout is written as an Integer. The loader's text read then sees its digits,
            ' so any stored number, including 0, round-trips unchanged.
            info.AddValue("m_CommandTimeout", m_CommandTimeout)
            info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction)
            info.AddValue("m_AppendSQLWith", m_AppendSQLWith)
            info.AddValue("m_PreTransactionSQL", m_PreTransactionSQL)
            info.AddValue("m_PostTransactionSQL", m_PostTransactionSQL)
            info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
            info.AddValue("m_DropTable", m_DropTable)
            ' The cache object must itself be serializable by the formatter in use; otherwise this
            ' call fails and the whole write stops.
            info.AddValue("m_CacheObject", m_CacheObject)
        End Sub
    End Class


End Namespace
