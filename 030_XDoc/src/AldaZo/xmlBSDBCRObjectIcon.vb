' Holds the database object's settings as public fields and converts them to and from a
' SerializationInfo under keys named after the fields. GetObjectData writes every field, storing
' enums as Integer. The deserializing constructor reads each key in its own Try block, so a
' missing or unreadable key only resets that one field to a fixed default. Older streams that lack
' later keys therefore still load. The order of reads does not matter, because each key is looked
' up by name.
Namespace AldaZo
''' <summary>
''' Plain data carrier for BSDBCRObjectIcon settings. Fields are public so XmlSerializer can also
''' write them.
''' </summary>
<Serializable()> Public Class xmlBSDBCRObjectIcon
    Implements System.Runtime.Serialization.ISerializable

    Public m_ServerWaitTime As Integer
    Public m_ReadAmount As Long
    Public m_BSDBEncoding As BSDBCRObjectIcon.BSDBEncodingTypes
    Public m_DNSName As String
    Public m_UserName As String
    Public m_Password As String
    Public m_HiddenPassword As String
    Public m_TableName As String
    Public m_Server As String
    Public m_Catalog As String
    Public m_Action As BSDBCRObjectIcon.BSDBActions
    Public m_GenerateSQL As BSDBCRObjectIcon.BSDBSQLGenerate
    Public m_SQL As String
    Public m_WHERE As String
    Public m_HAVING As String
    Public m_ConnectString As String
    Public m_OtherConnectStringParams As String
    Public m_PreDML As String
    Public m_PostDML As String
    Public m_OnPreDMLFailure As BSDBCRObjectIcon.BSDBPrePostActions
    Public m_OnPostDMLFailure As BSDBCRObjectIcon.BSDBPrePostActions
    Public m_DateTimeFormat As String
    Public m_SQLOutputFile As String
    ''' <summary>
    ''' The initializer applies to both constructors, so a fresh instance also starts at 1800.
    ''' </summary>
    Public m_CommandTimeout As Integer = 1800
    Public m_RowsPerTransaction As Integer
    Public m_AppendSQLWith As String
    Public m_PreTransactionSQL As String
    Public m_PostTransactionSQL As String
    Public m_CreateTableSQL As String
    Public m_DropTable As Boolean
    Public m_CacheObject As CacheObject
    Public m_RunningAs As BSDBCRObjectIcon.BSDBRunningAs
    ''' <summary>
    ''' Scratch text used only while reading the timeout and rows-per-transaction keys.
    ''' </summary>
    Private m_buf As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each field falls back on its own default. Several strings fall back to Nothing but later
    ''' ones to an empty string, so code reading these fields may see either for an absent value.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            m_ServerWaitTime = CType(info.GetValue("m_ServerWaitTime", GetType(Integer)), Integer)
        Catch ex As Exception
            m_ServerWaitTime = 0
        End Try
        Try
            m_ReadAmount = CType(info.GetValue("m_ReadAmount", GetType(Long)), Long)
        Catch ex As Exception
            m_ReadAmount = 0
        End Try
        Try
            ' Enums are stored as Integer by GetObjectData, so they are read as Integer and cast
            ' back. A missing key gives Default.
            m_BSDBEncoding = CType(info.GetValue("m_BSDBEncoding", GetType(Integer)), BSDBCRObjectIcon.BSDBEncodingTypes)
        Catch ex As Exception
            m_BSDBEncoding = BSDBCRObjectIcon.BSDBEncodingTypes.Default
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
            m_Action = CType(info.GetValue("m_Action", GetType(Integer)), BSDBCRObjectIcon.BSDBActions)
        Catch ex As Exception
            ' Fallback when the action key is missing is None, meaning no action is set.
            m_Action = BSDBCRObjectIcon.BSDBActions.None
        End Try
        Try
            m_GenerateSQL = CType(info.GetValue("m_GenerateSQL", GetType(Integer)), BSDBCRObjectIcon.BSDBSQLGenerate)
        Catch ex As Exception
            ' The fallback for SQL generation is Yes, not the first enum value.
            m_GenerateSQL = BSDBCRObjectIcon.BSDBSQLGenerate.Yes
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
            ' From here on, missing text settings become an empty string rather than Nothing.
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
            m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), BSDBCRObjectIcon.BSDBPrePostActions)
        Catch ex As Exception
            ' A missing failure-handling key falls back to AbortJob for both pre and post DML.
            m_OnPreDMLFailure = BSDBCRObjectIcon.BSDBPrePostActions.AbortJob
        End Try
        Try
            m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), BSDBCRObjectIcon.BSDBPrePostActions)
        Catch ex As Exception
            m_OnPostDMLFailure = BSDBCRObjectIcon.BSDBPrePostActions.AbortJob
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
            ' The value is first read as text to tell an empty entry from a number. A missing key
            ' throws and gives 1800, an empty text also gives 1800, and a stored 600 reads as
            ' "600" and is then re-read as Integer 600.
            m_buf = CType(info.GetValue("m_CommandTimeout", GetType(String)), String)
            If m_buf = "" Then
                m_CommandTimeout = 1800
            Else
                m_CommandTimeout = CType(info.GetValue("m_CommandTimeout", GetType(Integer)), Integer)
            End If
        Catch ex As Exception
            m_CommandTimeout = 1800
        End Try
        Try
            ' Same two-step read as the timeout, with 1 as the default for a missing or empty
            ' entry.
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
            ' A missing key gives ";" as the text appended to SQL, not an empty string.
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
            m_DropTable = False
        End Try
        Try
            m_CacheObject = CType(info.GetValue("m_CacheObject", GetType(CacheObject)), CacheObject)
        Catch ex As Exception
            ' A missing cache entry gets a new CacheObject, so this field is not left Nothing
            ' after deserialization.
            m_CacheObject = New CacheObject
        End Try
        Try
            m_RunningAs = CType(info.GetValue("m_RunningAs", GetType(Integer)), BSDBCRObjectIcon.BSDBRunningAs)
        Catch ex As Exception
            ' A missing running-as key falls back to ValtaTecDatabase.
            m_RunningAs = BSDBCRObjectIcon.BSDBRunningAs.ValtaTecDatabase
        End Try
    End Sub

    ''' <summary>
    ''' The key names here must match those read by the constructor exactly. Enums are written
    ''' through CInt to match the Integer reads, and m_buf is not written.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
        info.AddValue("m_ReadAmount", m_ReadAmount)
        info.AddValue("m_BSDBEncoding", CInt(m_BSDBEncoding))
        info.AddValue("m_DNSName", m_DNSName)
        info.AddValue("m_UserName", m_UserName)
        info.AddValue("m_Password", m_Password)
        info.AddValue("m_HiddenPassword", m_HiddenPassword)
        info.AddValue("m_TableName", m_TableName)
        info.AddValue("m_Server", m_Server)
        info.AddValue("m_Catalog", m_Catalog)
        info.AddValue("m_Action", CInt(m_Action))
        info.AddValue("m_GenerateSQL", CInt(m_GenerateSQL))
        info.AddValue("m_SQL", m_SQL)
        info.AddValue("m_WHERE", m_WHERE)
        info.AddValue("m_HAVING", m_HAVING)
        info.AddValue("m_ConnectString", m_ConnectString)
        info.AddValue("m_OtherConnectStringParams", m_OtherConnectStringParams)
        info.AddValue("m_PreDML", m_PreDML)
        info.AddValue("m_PostDML", m_PostDML)
        info.AddValue("m_OnPreDMLFailure", CInt(m_OnPreDMLFailure))
        info.AddValue("m_OnPostDMLFailure", CInt(m_OnPostDMLFailure))
        info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
        info.AddValue("m_SQLOutputFile", m_SQLOutputFile)
        info.AddValue("m_CommandTimeout", m_CommandTimeout)
        info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction)
        info.AddValue("m_AppendSQLWith", m_AppendSQLWith)
        info.AddValue("m_PreTransactionSQL", m_PreTransactionSQL)
        info.AddValue("m_PostTransactionSQL", m_PostTransactionSQL)
        info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
        info.AddValue("m_DropTable", m_DropTable)
        info.AddValue("m_CacheObject", m_CacheObject)
        info.AddValue("m_RunningAs", CInt(m_RunningAs))
    End Sub
End Class
End Namespace
