' Holds connection, SQL, transaction and output settings as public fields and persists them
' through custom .NET serialization. GetObjectData writes every field except the scratch buffer
' under a key equal to its field name, with the enum fields stored as Integer. The deserialization
' constructor reads those same keys back. Each key is read in its own Try block, so a stream that
' lacks a key, or holds a value that cannot be converted, still loads, and that field takes a
' fixed default instead. Key names must stay identical in both methods, so a new field needs an
' AddValue call and a matching guarded read.
Namespace AldaZo
''' <summary>
''' The Serializable attribute together with ISerializable makes the formatter call GetObjectData
''' when writing and the (info, context) constructor when reading, instead of copying fields
''' automatically.
''' </summary>
<System.Serializable()> _
Public Class xmlDB2CRObjectIcon
    Implements System.Runtime.Serialization.ISerializable

    Public m_ServerWaitTime As Integer
    Public m_ReadAmount As Long
    ''' <summary>
    ''' Travels through the stream as a plain Integer and is converted back to the enum when
    ''' assigned in the constructor.
    ''' </summary>
    Public m_DB2Encoding As DB2CRObjectIcon.DB2EncodingTypes


    Public m_DNSName, m_UserName, m_Password, m_HiddenPassword, m_TableName As String
    Public m_Server, m_Catalog As String

    Public m_Action As DB2CRObjectIcon.DB2Actions
    Public m_GenerateSQL As DB2CRObjectIcon.DB2SQLGenerate
    Public m_SQL, m_WHERE, m_HAVING As String
    Public m_ConnectString As String
    Public m_OtherConnectStringParams As String
    Public m_PreDML, m_PostDML As String
    Public m_OnPreDMLFailure, m_OnPostDMLFailure As DB2CRObjectIcon.DB2PrePostActions
    Public m_DateTimeFormat As String
    Public m_SQLOutputFile As String
    Public m_CommandTimeout As Integer
    Public m_RowsPerTransaction As Integer
    Public m_AppendSQLWith As String
    Public m_PreTransactionSQL, m_PostTransactionSQL As String

    Public m_CreateTableSQL As String
    Public m_DropTable As Boolean

    ''' <summary>
    ''' Written as a nested object, so CacheObject must itself be serializable by the formatter in
    ''' use.
    ''' </summary>
    Public m_CacheObject As CacheObject



    ''' <summary>
    ''' Scratch holder used only while reading CommandTimeout and RowsPerTransaction; GetObjectData
    ''' never writes it.
    ''' </summary>
    Private m_buf As String


    'Default constructor.
    Public Sub New()
        ' Only the timeout is set here. Other fields keep language defaults (0, Nothing, False),
        ' which can differ from the constructor's fallbacks: RowsPerTransaction is 0 here but 1
        ' after loading a stream that lacks the key.
        m_CommandTimeout = 1800
    End Sub


    'Recover your object members when deserialized.
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Set up front, although every path of the guarded read further down assigns it again.
        m_CommandTimeout = 1800

        Try
            ' GetValue returns Object and the assignment relies on implicit conversion. A missing
            ' key throws, and the Catch supplies the fallback.
            m_ServerWaitTime = info.GetValue("m_ServerWaitTime", GetType(Integer))
        Catch ex As Exception
            ' Assigning Nothing to an Integer stores 0.
            m_ServerWaitTime = Nothing
        End Try
        Try
            m_ReadAmount = info.GetValue("m_ReadAmount", GetType(Long))
        Catch ex As Exception
            m_ReadAmount = Nothing
        End Try
        Try
            ' Read as Integer to match the cast in GetObjectData, then converted to the enum; a
            ' missing or bad value gives Default.
            m_DB2Encoding = info.GetValue("m_DB2Encoding", GetType(Integer))
        Catch ex As Exception
            m_DB2Encoding = DB2CRObjectIcon.DB2EncodingTypes.Default
        End Try

        Try
            ' String fields from here through m_ConnectString fall back to Nothing, while those
            ' from m_OtherConnectStringParams onward fall back to "". Code that tests with Is
            ' Nothing sees the difference.
            m_DNSName = info.GetValue("m_DNSName", GetType(String))
        Catch ex As Exception
            m_DNSName = Nothing
        End Try
        Try
            m_UserName = info.GetValue("m_UserName", GetType(String))
        Catch ex As Exception
            m_UserName = Nothing
        End Try
        Try
            m_Password = info.GetValue("m_Password", GetType(String))
        Catch ex As Exception
            m_Password = Nothing
        End Try
        Try
            m_HiddenPassword = info.GetValue("m_HiddenPassword", GetType(String))
        Catch ex As Exception
            m_HiddenPassword = Nothing
        End Try
        Try
            m_TableName = info.GetValue("m_TableName", GetType(String))
        Catch ex As Exception
            m_TableName = Nothing
        End Try
        Try
            m_Server = info.GetValue("m_Server", GetType(String))
        Catch ex As Exception
            m_Server = Nothing
        End Try
        Try
            m_Catalog = info.GetValue("m_Catalog", GetType(String))
        Catch ex As Exception
            m_Catalog = Nothing
        End Try

        Try
            m_Action = info.GetValue("m_Action", GetType(Integer))
        Catch ex As Exception
            m_Action = DB2CRObjectIcon.DB2Actions.None
        End Try
        Try
            m_GenerateSQL = info.GetValue("m_GenerateSQL", GetType(Integer))
        Catch ex As Exception
            ' A missing value turns SQL generation on rather than off.
            m_GenerateSQL = DB2CRObjectIcon.DB2SQLGenerate.Yes
        End Try
        Try
            m_SQL = info.GetValue("m_SQL", GetType(String))
        Catch ex As Exception
            m_SQL = Nothing
        End Try
        Try
            m_WHERE = info.GetValue("m_WHERE", GetType(String))
        Catch ex As Exception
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
            m_ConnectString = Nothing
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
            ' If the key is absent, a failing pre-DML step defaults to aborting the job, and the
            ' post-DML setting below does the same.
            m_OnPreDMLFailure = DB2CRObjectIcon.DB2PrePostActions.AbortJob
        End Try
        Try
            m_OnPostDMLFailure = info.GetValue("m_OnPostDMLFailure", GetType(Integer))
        Catch ex As Exception
            m_OnPostDMLFailure = DB2CRObjectIcon.DB2PrePostActions.AbortJob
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
            ' Two-step read: the value is first fetched as text so that an empty entry can be
            ' detected. For example, a stored 60 becomes "60" and is then read as the Integer 60;
            ' a stored "" gives 1800; a missing key throws and also gives 1800.
            m_buf = info.GetValue("m_CommandTimeout", GetType(String))
            If m_buf = "" Then
                m_CommandTimeout = 1800
            Else
                m_CommandTimeout = info.GetValue("m_CommandTimeout", GetType(Integer))
            End If
        Catch ex As Exception
            m_CommandTimeout = 1800
        End Try

        Try
            ' Same pattern with a fallback of 1. A stored 500 reads as 500, while an empty string
            ' or an absent key gives 1.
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
            ' The fallback terminator is a semicolon, not an empty string.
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
            ' A missing or unreadable entry gives a fresh CacheObject rather than leaving the
            ' field Nothing.
            m_CacheObject = info.GetValue("m_CacheObject", GetType(CacheObject))
        Catch ex As Exception
            m_CacheObject = New CacheObject
        End Try


    End Sub

    'Under this method, all your object members will be serialized!
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Entries are looked up by name when read, so the order of these calls does not matter,
        ' but each key must match the constructor's string exactly.
        info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
        info.AddValue("m_ReadAmount", m_ReadAmount)
        ' Enums are cast to Integer so the stream holds plain numbers, which matches the
        ' GetType(Integer) reads.
        info.AddValue("m_DB2Encoding", CType(m_DB2Encoding, Integer))

        info.AddValue("m_DNSName", m_DNSName)
        info.AddValue("m_UserName", m_UserName)
        info.AddValue("m_Password", m_Password)
        info.AddValue("m_HiddenPassword", m_HiddenPassword)
        info.AddValue("m_TableName", m_TableName)
        info.AddValue("m_Server", m_Server)
        info.AddValue("m_Catalog", m_Catalog)
        info.AddValue("m_Action", CType(m_Action, Integer))
        info.AddValue("m_GenerateSQL", CType(m_GenerateSQL, Integer))
        info.AddValue("m_SQL", m_SQL)
        info.AddValue("m_WHERE", m_WHERE)
        info.AddValue("m_HAVING", m_HAVING)
        info.AddValue("m_ConnectString", m_ConnectString)
        info.AddValue("m_OtherConnectStringParams", m_OtherConnectStringParams)
        info.AddValue("m_PreDML", m_PreDML)
        info.AddValue("m_PostDML", m_PostDML)
        info.AddValue("m_OnPreDMLFailure", CType(m_OnPreDMLFailure, Integer))
        info.AddValue("m_OnPostDMLFailure", CType(m_OnPostDMLFailure, Integer))
        info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
        info.AddValue("m_SQLOutputFile", m_SQLOutputFile)
        ' Written as Integer; the constructor reads it as String first, which turns it into text
        ' before the empty check.
        info.AddValue("m_CommandTimeout", m_CommandTimeout)
        info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction)
        info.AddValue("m_AppendSQLWith", m_AppendSQLWith)
        info.AddValue("m_PreTransactionSQL", m_PreTransactionSQL)
        info.AddValue("m_PostTransactionSQL", m_PostTransactionSQL)
        info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
        info.AddValue("m_DropTable", m_DropTable)
        ' The whole CacheObject is written as a nested object in the same stream.
        info.AddValue("m_CacheObject", m_CacheObject)

    End Sub

End Class
End Namespace
