' Holds the settings of one database source or target step (connection, SQL text, pre/post
' statements, transaction sizing and a cache object) in public fields, and makes them survive
' binary serialization through a custom ISerializable pair. GetObjectData writes each field under
' a key equal to its field name, and the deserialization constructor reads each key back inside
' its own Try block, so a stream lacking an entry still loads and that field takes a fixed
' fallback. Option Strict Off is what allows the Object returned by GetValue to be assigned
' straight into Integer, Long, Boolean and enum fields without explicit casts.
Option Strict Off

Namespace AldaZo

    ''' <summary>
    ''' Because the class implements ISerializable, the formatter calls GetObjectData and the
    ''' (SerializationInfo, StreamingContext) constructor instead of copying fields on its own, so a
    ''' new field is only persisted once it is added to both.
    ''' </summary>
    <Serializable()> _
    Public Class xmlTDDNCRObjectIcon
        Implements Runtime.Serialization.ISerializable


        Public m_ServerWaitTime As Integer
        Public m_ReadAmount As Long

#Region " DB Source tab settings "

        ''' <summary>
        ''' Enum fields are stored in the stream as Integer and read back as Integer, relying on
        ''' implicit conversion to get the enum value again.
        ''' </summary>
        Public m_TDDNEncoding As TDDNCRObjectIcon.TDDNEncodingTypes
        Public m_DNSName As String
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String
        Public m_TableName As String
        Public m_Server As String
        Public m_Catalog As String

#End Region

#Region " SQL tab settings "

        Public m_Action As TDDNCRObjectIcon.TDDNActions
        Public m_GenerateSQL As TDDNCRObjectIcon.TDDNSQLGenerate
        Public m_SQL As String
        Public m_WHERE As String
        Public m_HAVING As String

#End Region

#Region " Advanced tab settings "
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String
        Public m_PreDML As String
        Public m_PostDML As String
        Public m_OnPreDMLFailure As TDDNCRObjectIcon.TDDNPrePostActions
        Public m_OnPostDMLFailure As TDDNCRObjectIcon.TDDNPrePostActions
        Public m_DateTimeFormat As String
        Public m_SQLOutputFile As String
        ''' <summary>
        ''' The 1800 initializer gives fresh instances this timeout and is also the value the
        ''' deserialization constructor falls back to.
        ''' </summary>
        Public m_CommandTimeout As Integer = 1800
        ''' <summary>
        ''' A fresh instance starts at 0, while deserialization falls back to 1 when the entry is
        ''' absent or empty.
        ''' </summary>
        Public m_RowsPerTransaction As Integer
        Public m_AppendSQLWith As String
        Public m_PreTransactionSQL As String
        Public m_PostTransactionSQL As String
        Public m_CreateTableSQL As String
        Public m_DropTable As Boolean
        ''' <summary>
        ''' A fresh instance holds Nothing here; deserialization substitutes a new CacheObject when
        ''' the entry cannot be read.
        ''' </summary>
        Public m_CacheObject As CacheObject

#End Region

#Region " .NET Framework serialization-enabled "

        ''' <summary>
        ''' Needed explicitly because declaring the serialization constructor removes the implicit
        ''' parameterless one that other code uses to create fresh instances.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Scratch holder for the two-step reads of m_CommandTimeout and m_RowsPerTransaction; it
        ''' is not written by GetObjectData.
        ''' </summary>
        Private m_buf As String
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                        ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Each field follows the same pattern: GetValue throws when the key is missing or its
            ' value cannot be converted, and the Catch assigns a fallback so one bad entry does
            ' not stop the rest from loading.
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

            Try
                ' The stored Integer is converted implicitly to the enum; an unreadable entry
                ' becomes the Default member.
                m_TDDNEncoding = info.GetValue("m_TDDNEncoding", GetType(Integer))
            Catch ex As Exception
                m_TDDNEncoding = TDDNCRObjectIcon.TDDNEncodingTypes.Default
            End Try

            Try
                m_DNSName = info.GetValue("m_DNSName", GetType(String))
            Catch ex As Exception
                ' The connection and SQL string fields up to m_ConnectString fall back to Nothing,
                ' so callers must handle a null string for them.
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
                ' A missing action falls back to None, while a missing SQL-generation setting
                ' falls back to Yes.
                m_Action = TDDNCRObjectIcon.TDDNActions.None
            End Try

            Try
                m_GenerateSQL = info.GetValue("m_GenerateSQL", GetType(Integer))
            Catch ex As Exception
                m_GenerateSQL = TDDNCRObjectIcon.TDDNSQLGenerate.Yes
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
                ' From here on, most string settings fall back to an empty string rather than
                ' Nothing.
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
                ' Both pre- and post-DML failure handlers fall back to AbortJob when unreadable.
                m_OnPreDMLFailure = TDDNCRObjectIcon.TDDNPrePostActions.AbortJob
            End Try

            Try
                m_OnPostDMLFailure = info.GetValue("m_OnPostDMLFailure", GetType(Integer))
            Catch ex As Exception
                m_OnPostDMLFailure = TDDNCRObjectIcon.TDDNPrePostActions.AbortJob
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
                ' The value is read as a string first so that an empty stored value can be told
                ' apart from a number. For example, a stored Integer 600 converts to "600", which
                ' is not empty, so it is read again as Integer 600. A stored empty string, or a
                ' stored null (which VB compares equal to ""), gives 1800, and a missing key
                ' throws and also gives 1800.
                m_buf = info.GetValue("m_CommandTimeout", GetType(String))
                If m_buf = "" Then
                    m_CommandTimeout = 1800
                Else
                    m_CommandTimeout = info.GetValue("m_CommandTimeout", GetType(Integer))
                End If

            Catch ex As Exception
                m_CommandTimeout = 1800 'default since it may be missing
            End Try

            Try
                ' Same two-step read as the timeout: a stored 50 yields 50, an empty or null value
                ' yields 1, and a missing key falls to the Catch, which also yields 1.
                m_buf = info.GetValue("m_RowsPerTransaction", GetType(String))
                If m_buf = "" Then
                    m_RowsPerTransaction = 1
                Else
                    m_RowsPerTransaction = info.GetValue("m_RowsPerTransaction", GetType(Integer))
                End If

            Catch ex As Exception
                m_RowsPerTransaction = 1 'default since it may be missing
            End Try

            Try
                m_AppendSQLWith = info.GetValue("m_AppendSQLWith", GetType(String))
            Catch ex As Exception
                ' When absent, the append suffix falls back to a semicolon, not to an empty
                ' string.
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
                ' Reads the nested object that GetObjectData wrote with AddValue; any failure
                ' leaves a new empty CacheObject instead of Nothing.
                m_CacheObject = info.GetValue("m_CacheObject", GetType(CacheObject))
            Catch ex As Exception
                m_CacheObject = New CacheObject
            End Try
        End Sub

        ''' <summary>
        ''' Every key written here must match, character for character, the key the constructor
        ''' reads, or that field silently takes its fallback on load. The CType calls on String
        ''' fields change nothing; the ones on enums store their Integer value, which matches the
        ''' Integer reads in the constructor.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                    ByVal context As System.Runtime.Serialization.StreamingContext) _
                    Implements System.Runtime.Serialization.ISerializable.GetObjectData

            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
            info.AddValue("m_ReadAmount", m_ReadAmount)
            info.AddValue("m_TDDNEncoding", CType(m_TDDNEncoding, Integer))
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
            ' Written as Integer even though the constructor first reads it as a string; the
            ' formatter converter turns the number into its text form for that check.
            info.AddValue("m_CommandTimeout", CType(m_CommandTimeout, Integer))
            info.AddValue("m_RowsPerTransaction", CType(m_RowsPerTransaction, Integer))
            info.AddValue("m_AppendSQLWith", CType(m_AppendSQLWith, String))

            info.AddValue("m_PreTransactionSQL", CType(m_PreTransactionSQL, String))
            info.AddValue("m_PostTransactionSQL", CType(m_PostTransactionSQL, String))
            info.AddValue("m_CreateTableSQL", CType(m_CreateTableSQL, String))
            info.AddValue("m_DropTable", CType(m_DropTable, Boolean))

            ' Added as an object, so the formatter serializes the CacheObject as part of the same
            ' graph.
            info.AddValue("m_CacheObject", m_CacheObject)

        End Sub

#End Region

    End Class

End Namespace
