' Holds the settings of a MySQL object icon as public fields and moves them through .NET custom
' serialization by implementing ISerializable. GetObjectData writes every field except the scratch
' m_buf, each under a key spelled exactly like the field name. The special constructor reads each
' of those keys back. Every read sits in its own Try block, so a missing or unconvertible key
' resets only that field to a fallback while the rest still load. A key renamed on one side but
' not the other therefore makes that value fall back to its default without any error.
Option Strict Off
Option Explicit On 
Imports System.Data.OleDb
Imports System.Runtime.Serialization

Namespace AldaZo
<Serializable()> Public Class xmlMySQLCRObjectIcon
    Implements ISerializable

    Public m_ServerWaitTime As Integer
    Public m_ReadAmount As Long
    Public m_MySQLEncoding As MySQLCRObjectIcon.MySQLEncodingTypes
    Public m_DNSName As String
    Public m_UserName As String
    Public m_Password As String
    Public m_HiddenPassword As String
    Public m_TableName As String
    Public m_Server As String
    Public m_Catalog As String
    Public m_Action As MySQLCRObjectIcon.MySQLActions
    Public m_GenerateSQL As MySQLCRObjectIcon.MySQLSQLGenerate
    Public m_SQL As String
    Public m_WHERE As String
    Public m_HAVING As String
    Public m_ConnectString As String
    Public m_OtherConnectStringParams As String
    Public m_PreDML As String
    Public m_PostDML As String
    Public m_OnPreDMLFailure As MySQLCRObjectIcon.MySQLPrePostActions
    Public m_OnPostDMLFailure As MySQLCRObjectIcon.MySQLPrePostActions
    Public m_DateTimeFormat As String
    Public m_SQLOutputFile As String
    ''' <summary>
    ''' Scratch string shared by the CommandTimeout and RowsPerTransaction reads below. It is never
    ''' written by GetObjectData, so it carries no state between serializations.
    ''' </summary>
    Dim m_buf As String
    ''' <summary>
    ''' Field initializers run in both constructors, so every instance starts at 1800. The
    ''' deserialization constructor then overwrites this value.
    ''' </summary>
    Public m_CommandTimeout As Integer = 1800
    Public m_RowsPerTransaction As Integer
    Public m_AppendSQLWith As String
    Public m_PreTransactionSQL As String
    Public m_PostTransactionSQL As String
    Public m_CreateTableSQL As String
    Public m_DropTable As Boolean
    Public m_CacheObject As CacheObject

    ''' <summary>
    ''' Objects built here keep the plain field defaults, apart from the initialized timeout.
    ''' RowsPerTransaction stays 0, and AppendSQLWith and CacheObject stay Nothing, unlike the
    ''' fallbacks the deserialization constructor assigns.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Called by the formatter when the object is deserialized. SerializationInfo.GetValue throws
    ''' when a key is absent, and each Catch turns that into a per-field fallback.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        ' Assigning Nothing to an Integer yields 0, so a missing m_ServerWaitTime becomes 0. The
        ' same holds for m_ReadAmount as a Long.
        Try : m_ServerWaitTime = CType(info.GetValue("m_ServerWaitTime", GetType(Integer)), Integer) : Catch ex As Exception : m_ServerWaitTime = Nothing : End Try
        Try : m_ReadAmount = CType(info.GetValue("m_ReadAmount", GetType(Long)), Long) : Catch ex As Exception : m_ReadAmount = Nothing : End Try
        ' Enum fields are fetched as Integer through the SerializationInfo converter and then cast
        ' back to their enum type. Each enum falls back to its own default: Default here, None for
        ' Action, Yes for GenerateSQL, and AbortJob for both failure actions.
        Try : m_MySQLEncoding = CType(info.GetValue("m_MySQLEncoding", GetType(Integer)), MySQLCRObjectIcon.MySQLEncodingTypes) : Catch ex As Exception : m_MySQLEncoding = MySQLCRObjectIcon.MySQLEncodingTypes.Default : End Try
        Try : m_DNSName = CStr(info.GetValue("m_DNSName", GetType(String))) : Catch ex As Exception : m_DNSName = Nothing : End Try
        Try : m_UserName = CStr(info.GetValue("m_UserName", GetType(String))) : Catch ex As Exception : m_UserName = Nothing : End Try
        Try : m_Password = CStr(info.GetValue("m_Password", GetType(String))) : Catch ex As Exception : m_Password = Nothing : End Try
        Try : m_HiddenPassword = CStr(info.GetValue("m_HiddenPassword", GetType(String))) : Catch ex As Exception : m_HiddenPassword = Nothing : End Try
        Try : m_TableName = CStr(info.GetValue("m_TableName", GetType(String))) : Catch ex As Exception : m_TableName = Nothing : End Try
        Try : m_Server = CStr(info.GetValue("m_Server", GetType(String))) : Catch ex As Exception : m_Server = Nothing : End Try
        Try : m_Catalog = CStr(info.GetValue("m_Catalog", GetType(String))) : Catch ex As Exception : m_Catalog = Nothing : End Try
        Try : m_Action = CType(info.GetValue("m_Action", GetType(Integer)), MySQLCRObjectIcon.MySQLActions) : Catch ex As Exception : m_Action = MySQLCRObjectIcon.MySQLActions.None : End Try
        Try : m_GenerateSQL = CType(info.GetValue("m_GenerateSQL", GetType(Integer)), MySQLCRObjectIcon.MySQLSQLGenerate) : Catch ex As Exception : m_GenerateSQL = MySQLCRObjectIcon.MySQLSQLGenerate.Yes : End Try
        Try : m_SQL = CStr(info.GetValue("m_SQL", GetType(String))) : Catch ex As Exception : m_SQL = Nothing : End Try
        Try : m_WHERE = CStr(info.GetValue("m_WHERE", GetType(String))) : Catch ex As Exception : m_WHERE = Nothing : End Try
        Try : m_HAVING = CStr(info.GetValue("m_HAVING", GetType(String))) : Catch ex As Exception : m_HAVING = Nothing : End Try
        Try : m_ConnectString = CStr(info.GetValue("m_ConnectString", GetType(String))) : Catch ex As Exception : m_ConnectString = Nothing : End Try
        ' From this field on, string fallbacks are "" instead of Nothing. Code reading these
        ' fields can meet either value depending on which key was missing.
        Try : m_OtherConnectStringParams = CStr(info.GetValue("m_OtherConnectStringParams", GetType(String))) : Catch ex As Exception : m_OtherConnectStringParams = "" : End Try
        Try : m_PreDML = CStr(info.GetValue("m_PreDML", GetType(String))) : Catch ex As Exception : m_PreDML = "" : End Try
        Try : m_PostDML = CStr(info.GetValue("m_PostDML", GetType(String))) : Catch ex As Exception : m_PostDML = "" : End Try
        Try : m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), MySQLCRObjectIcon.MySQLPrePostActions) : Catch ex As Exception : m_OnPreDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.AbortJob : End Try
        Try : m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), MySQLCRObjectIcon.MySQLPrePostActions) : Catch ex As Exception : m_OnPostDMLFailure = MySQLCRObjectIcon.MySQLPrePostActions.AbortJob : End Try
        Try : m_DateTimeFormat = CStr(info.GetValue("m_DateTimeFormat", GetType(String))) : Catch ex As Exception : m_DateTimeFormat = "" : End Try
        Try : m_SQLOutputFile = CStr(info.GetValue("m_SQLOutputFile", GetType(String))) : Catch ex As Exception : m_SQLOutputFile = "" : End Try

        ' The value is probed first as a String, and only a non-empty result is read again as an
        ' Integer. For example, a stored 60 converts to "60" and then reads back as 60. A missing
        ' key or a failed conversion lands in the Catch and gives 1800.
        Try
            m_buf = CStr(info.GetValue("m_CommandTimeout", GetType(String)))
            ' In VB, comparing Nothing with "" is True, so a null stored value also takes the 1800
            ' default.
            If m_buf = "" Then
                m_CommandTimeout = 1800
            Else
                m_CommandTimeout = CType(info.GetValue("m_CommandTimeout", GetType(Integer)), Integer)
            End If
        Catch e As Exception
            m_CommandTimeout = 1800
        End Try
        ' Same probe-then-read pattern as the timeout, with a fallback of 1 row. Both an empty
        ' stored value and a missing key give 1.
        Try
            m_buf = CStr(info.GetValue("m_RowsPerTransaction", GetType(String)))
            If m_buf = "" Then
                m_RowsPerTransaction = 1
            Else
                m_RowsPerTransaction = CType(info.GetValue("m_RowsPerTransaction", GetType(Integer)), Integer)
            End If
        Catch e As Exception
            m_RowsPerTransaction = 1
        End Try
        ' A missing key makes statements end with ";" by default rather than with an empty suffix.
        Try : m_AppendSQLWith = CStr(info.GetValue("m_AppendSQLWith", GetType(String))) : Catch ex As Exception : m_AppendSQLWith = ";" : End Try


        Try : m_PreTransactionSQL = CStr(info.GetValue("m_PreTransactionSQL", GetType(String))) : Catch ex As Exception : m_PreTransactionSQL = "" : End Try
        Try : m_PostTransactionSQL = CStr(info.GetValue("m_PostTransactionSQL", GetType(String))) : Catch ex As Exception : m_PostTransactionSQL = "" : End Try
        Try : m_CreateTableSQL = CStr(info.GetValue("m_CreateTableSQL", GetType(String))) : Catch ex As Exception : m_CreateTableSQL = "" : End Try
        Try : m_DropTable = CBool(info.GetValue("m_DropTable", GetType(Boolean))) : Catch ex As Exception : m_DropTable = False : End Try

        ' A fresh CacheObject replaces a missing or unreadable one, so deserialized instances
        ' never hold Nothing here.
        Try : m_CacheObject = CType(info.GetValue("m_CacheObject", GetType(CacheObject)), CacheObject) : Catch ex As Exception : m_CacheObject = New CacheObject() : End Try
    End Sub

    ''' <summary>
    ''' Writes each value under the key that the deserialization constructor looks up. Adding a
    ''' field means adding a matching AddValue here and a Try read there, or the field will not
    ''' survive a round trip.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
        info.AddValue("m_ReadAmount", m_ReadAmount)
        ' Enums are stored as enum values. The constructor reads them back through an Integer
        ' conversion rather than as the enum type.
        info.AddValue("m_MySQLEncoding", m_MySQLEncoding)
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
        info.AddValue("m_CommandTimeout", m_CommandTimeout)
        info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction)
        info.AddValue("m_AppendSQLWith", m_AppendSQLWith)
        info.AddValue("m_PreTransactionSQL", m_PreTransactionSQL)
        info.AddValue("m_PostTransactionSQL", m_PostTransactionSQL)
        info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
        info.AddValue("m_DropTable", m_DropTable)
        ' CacheObject must itself be serializable by the formatter in use, since it is written as
        ' a nested object.
        info.AddValue("m_CacheObject", m_CacheObject)

    End Sub

End Class
End Namespace
