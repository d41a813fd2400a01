' Holds the settings of an Excel data object reached through OLE DB and saves and restores them
' with custom .NET serialization. GetObjectData writes each public field under a key spelled like
' the field name. The deserialization constructor reads each key back in its own Try block, so a
' stream lacking a key, or holding one that won't convert, still loads and gives that field a
' fixed fallback. The two methods must stay in step: a field written under a new key but not read
' back will always reload as its default. m_buf is scratch text used only while reading two of the
' keys.
Imports System.Runtime.Serialization


#Region "AldaZo"

Namespace AldaZo
    ''' <summary>
    ''' Serializable together with ISerializable makes a formatter call GetObjectData when saving
    ''' and the (info, context) constructor when loading, in place of its default field-by-field
    ''' copy.
    ''' </summary>
    <Serializable()> _
    Public Class xmlExcelCRObjectIcon
        Implements ISerializable


        ' serialized
        Public m_ServerWaitTime As Integer
        Public m_ReadAmount As Long
        Public m_OleDbEncoding As OLEDBCRObjectIcon.OleDbEncodingTypes
        Public m_DNSName As String
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String
        Public m_TableName As String
        Public m_Server As String
        Public m_Catalog As String
        Public m_Action As OLEDBCRObjectIcon.OleDbActions
        Public m_GenerateSQL As OLEDBCRObjectIcon.OleDbSQLGenerate
        Public m_SQL As String
        Public m_WHERE As String
        Public m_HAVING As String
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String
        Public m_PreDML As String
        Public m_PostDML As String
        Public m_OnPreDMLFailure As OLEDBCRObjectIcon.OleDbPrePostActions
        Public m_OnPostDMLFailure As OLEDBCRObjectIcon.OleDbPrePostActions
        Public m_DateTimeFormat As String
        Public m_SQLOutputFile As String
        ''' <summary>
        ''' Field initializers run in both constructors, so this 1800 is also set before
        ''' deserialization, which then overwrites it from the stream or with its own fallback of
        ''' 1800.
        ''' </summary>
        Public m_CommandTimeout As Integer = 1800
        Public m_RowsPerTransaction As Integer
        Public m_AppendSQLWith As String
        Public m_PreTransactionSQL As String
        Public m_PostTransactionSQL As String
        Public m_ExcelVersion As String
        Public m_ContainsColumnHeaders As ExcelCRObjectIcon.ExcelHeaderValues
        Public m_ReadIntermixedColsAsText As ExcelCRObjectIcon.ExcelIMEXValues
        Public m_CreateTableSQL As String
        Public m_DropTable As Boolean

        Public m_CacheObject As CacheObject

        ' not serialized
        Private m_buf As String

        ''' <summary>
        ''' Every field except m_CommandTimeout keeps its type default here. Some of these differ
        ''' from the deserialization fallbacks: m_ServerWaitTime is 0 here but 600 there,
        ''' m_RowsPerTransaction is 0 against 1, m_AppendSQLWith is Nothing against ";", and
        ''' m_CacheObject is Nothing against a new CacheObject.
        ''' </summary>
        Public Sub New()
            ' default command timeout of 1800 seconds
        End Sub


        ''' <summary>
        ''' Called by the formatter when loading. SerializationInfo.GetValue throws when a key is
        ''' absent, and each Catch turns that failure into the field's fallback, so one bad or
        ''' missing entry never stops the remaining fields from loading.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)


            Try
                m_ServerWaitTime = info.GetValue("m_ServerWaitTime", GetType(Integer))
            Catch e As Exception
                m_ServerWaitTime = 600
            End Try

            Try
                m_ReadAmount = info.GetValue("m_ReadAmount", GetType(Long))
            Catch e As Exception
                m_ReadAmount = 0
            End Try

            Try
                ' Enum fields are read as Integer and converted implicitly to the enum type. A
                ' stored number that matches no enum member is kept as it is, not rejected.
                m_OleDbEncoding = info.GetValue("m_OleDbEncoding", GetType(Integer))
            Catch e As Exception
                m_OleDbEncoding = OLEDBCRObjectIcon.OleDbEncodingTypes.Default
            End Try

            Try
                m_DNSName = info.GetValue("m_DNSName", GetType(String))
            Catch e As Exception
                ' This fallback is a provider description, not an empty value. Code that builds a
                ' connection from m_DNSName therefore gets a usable default when the key is
                ' absent.
                m_DNSName = "Microsoft Jet 4.0 OLE DB Provider" ' default to DNSless mdb file
            End Try

            Try
                m_UserName = info.GetValue("m_UserName", GetType(String))
            Catch e As Exception
                m_UserName = ""
            End Try

            Try
                m_Password = info.GetValue("m_Password", GetType(String))
            Catch e As Exception
                m_Password = ""
            End Try


            Try
                m_HiddenPassword = info.GetValue("m_HiddenPassword", GetType(String))
            Catch e As Exception
                m_HiddenPassword = ""
            End Try

            Try
                m_TableName = info.GetValue("m_TableName", GetType(String))
            Catch e As Exception
                m_TableName = ""
            End Try

            Try
                m_Server = info.GetValue("m_Server", GetType(String))
            Catch e As Exception
                m_Server = ""
            End Try

            Try
                m_Catalog = info.GetValue("m_Catalog", GetType(String))
            Catch e As Exception
                m_Catalog = ""
            End Try

            Try
                m_Action = info.GetValue("m_Action", GetType(Integer))
            Catch e As Exception
                m_Action = OLEDBCRObjectIcon.OleDbActions.None
            End Try

            Try
                m_GenerateSQL = info.GetValue("m_GenerateSQL", GetType(Integer))
            Catch e As Exception
                m_GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes
            End Try

            Try
                m_SQL = info.GetValue("m_SQL", GetType(String))
            Catch e As Exception
                ' m_SQL, m_WHERE and m_HAVING fall back to Nothing, while the other string fields
                ' fall back to "" or to a fixed text. Code that reads these three must allow for
                ' Nothing.
                m_SQL = Nothing
            End Try

            Try
                m_WHERE = info.GetValue("m_WHERE", GetType(String))
            Catch e As Exception
                m_WHERE = Nothing
            End Try

            Try
                m_HAVING = info.GetValue("m_HAVING", GetType(String))
            Catch e As Exception
                m_HAVING = Nothing
            End Try


            Try
                m_ConnectString = info.GetValue("m_ConnectString", GetType(String))
            Catch e As Exception
                m_ConnectString = ""
            End Try

            Try
                m_OtherConnectStringParams = info.GetValue("m_OtherConnectStringParams", GetType(String))
            Catch e As Exception
                m_OtherConnectStringParams = ""
            End Try

            Try
                m_PreDML = info.GetValue("m_PreDML", GetType(String))
            Catch e As Exception
                m_PreDML = ""
            End Try

            Try
                m_PostDML = info.GetValue("m_PostDML", GetType(String))
            Catch e As Exception
                m_PostDML = ""
            End Try


            Try
                m_OnPreDMLFailure = info.GetValue("m_OnPreDMLFailure", GetType(Integer))
            Catch e As Exception
                m_OnPreDMLFailure = OLEDBCRObjectIcon.OleDbPrePostActions.AbortJob
            End Try

            Try
                m_OnPostDMLFailure = info.GetValue("m_OnPostDMLFailure", GetType(Integer))
            Catch e As Exception
                m_OnPostDMLFailure = OLEDBCRObjectIcon.OleDbPrePostActions.AbortJob
            End Try


            Try
                m_DateTimeFormat = info.GetValue("m_DateTimeFormat", GetType(String))
            Catch e As Exception
                m_DateTimeFormat = ""
            End Try


            Try
                m_SQLOutputFile = info.GetValue("m_SQLOutputFile", GetType(String))
            Catch e As Exception
                m_SQLOutputFile = ""
            End Try

            Try
                ' The value is first read as text into m_buf. In Visual Basic, Nothing compares
                ' equal to "", so an empty or null entry also yields 1800. Any other text leads to
                ' a second read as Integer. For example, a stored 300 reads as "300" and becomes
                ' 300, while non-numeric text makes that second read throw and lands in the Catch,
                ' which also gives 1800.
                m_buf = info.GetValue("m_CommandTimeout", GetType(String))
                If m_buf = "" Then
                    m_CommandTimeout = 1800
                Else
                    m_CommandTimeout = info.GetValue("m_CommandTimeout", GetType(Integer))
                End If
            Catch e As Exception
                m_CommandTimeout = 1800
            End Try

            Try
                ' Same two-step read as the command timeout, with 1 as the fallback for an empty,
                ' null, missing or non-numeric entry. A stored 0 is kept as 0, because its text
                ' "0" is not empty.
                m_buf = info.GetValue("m_RowsPerTransaction", GetType(String))
                If m_buf = "" Then
                    m_RowsPerTransaction = 1
                Else
                    m_RowsPerTransaction = info.GetValue("m_RowsPerTransaction", GetType(Integer))
                End If
            Catch e As Exception
                m_RowsPerTransaction = 1
            End Try


            Try
                m_AppendSQLWith = info.GetValue("m_AppendSQLWith", GetType(String))
            Catch e As Exception
                ' Besides the provider name and the Excel version, this is the only string whose
                ' fallback is non-empty. It gives a semicolon separator when the key is absent.
                m_AppendSQLWith = ";"
            End Try

            Try
                m_PreTransactionSQL = info.GetValue("m_PreTransactionSQL", GetType(String))
            Catch e As Exception
                m_PreTransactionSQL = ""
            End Try


            Try
                m_PostTransactionSQL = info.GetValue("m_PostTransactionSQL", GetType(String))
            Catch e As Exception
                m_PostTransactionSQL = ""
            End Try

            Try
                m_ExcelVersion = info.GetValue("m_ExcelVersion", GetType(String))
            Catch e As Exception
                m_ExcelVersion = "8.0" ' default for backwards compability
            End Try

            Try
                ' ContainsColumnHeaders falls back to Yes and ReadIntermixedColsAsText to No.
                ' These are the two Excel-specific switches, read as Integer like the other enums.
                m_ContainsColumnHeaders = info.GetValue("m_ContainsColumnHeaders", GetType(Integer))
            Catch e As Exception
                m_ContainsColumnHeaders = ExcelCRObjectIcon.ExcelHeaderValues.Yes
            End Try

            Try
                m_ReadIntermixedColsAsText = info.GetValue("m_ReadIntermixedColsAsText", GetType(Integer))
            Catch e As Exception
                m_ReadIntermixedColsAsText = ExcelCRObjectIcon.ExcelIMEXValues.No
            End Try

            Try
                m_CreateTableSQL = info.GetValue("m_CreateTableSQL", GetType(String))
            Catch e As Exception
                m_CreateTableSQL = ""
            End Try

            Try
                m_DropTable = info.GetValue("m_DropTable", GetType(Boolean))
            Catch e As Exception
                m_DropTable = False
            End Try

            Try
                ' If the key is missing or unreadable, a fresh CacheObject is created, so a failed
                ' read of this entry leaves the field non-null.
                m_CacheObject = info.GetValue("m_CacheObject", GetType(CacheObject))
            Catch e As Exception
                m_CacheObject = New CacheObject
            End Try

        End Sub

        ''' <summary>
        ''' Writes every public field under its own name and leaves m_buf out. Each key added here
        ''' must be read back, with a fallback, in the constructor above.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData


            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)

            info.AddValue("m_ReadAmount", m_ReadAmount)

            ' Enums are stored as their enum values. On reload they are requested as Integer and
            ' converted back, so renumbering an enum's members changes what older saved streams
            ' load as.
            info.AddValue("m_OleDbEncoding", m_OleDbEncoding)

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

            ' Stored as Integer. On reload, the text read converts it to digits, for example 1800
            ' gives "1800", so the empty check passes and the Integer read that follows is used.
            info.AddValue("m_CommandTimeout", m_CommandTimeout)

            info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction)

            info.AddValue("m_AppendSQLWith", m_AppendSQLWith)

            info.AddValue("m_PreTransactionSQL", m_PreTransactionSQL)

            info.AddValue("m_PostTransactionSQL", m_PostTransactionSQL)

            info.AddValue("m_ExcelVersion", m_ExcelVersion)

            info.AddValue("m_ContainsColumnHeaders", m_ContainsColumnHeaders)

            info.AddValue("m_ReadIntermixedColsAsText", m_ReadIntermixedColsAsText)

            info.AddValue("m_CreateTableSQL", m_CreateTableSQL)

            info.AddValue("m_DropTable", m_DropTable)

            ' The cache is stored as a nested object, so whatever CacheObject holds is serialized
            ' along with these settings.
            info.AddValue("m_CacheObject", m_CacheObject)

            ' DON'T Serialize!!!

        End Sub

    End Class
End Namespace

#End Region
