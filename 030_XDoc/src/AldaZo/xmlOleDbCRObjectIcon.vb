' Holds the settings for an OLE DB connection and its SQL work as public fields: connection
' details, generated or custom SQL with WHERE and HAVING parts, pre and post DML with failure
' actions, transaction batching, timeouts and a cached object. It saves and loads these fields
' through custom serialization. GetObjectData writes each field under a key equal to its field
' name. The serialization constructor reads each key back in its own Try block, so a missing or
' unconvertible entry gives that field a fixed default without stopping the rest of the load. Data
' saved with fewer keys therefore still loads. The key strings in both methods must stay
' identical.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinTree
Imports CRWizard.CRWizardMain
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports DralaVio.DralaVioMain
Imports System.Runtime.Serialization
Imports XDoc.AldaZo



Namespace AldaZo
    ''' <summary>
    ''' Implementing ISerializable sends both directions through GetObjectData and the
    ''' SerializationInfo constructor, instead of the formatter's automatic field copy, so the key
    ''' names there define the stored format.
    ''' </summary>
    <Serializable()> _
    Public Class xmlOleDbCRObjectIcon
        Implements ISerializable
        ''' <summary>
        ''' Plain construction applies only the declared initializers. m_CommandTimeout is 1800,
        ''' strings and m_CacheObject are Nothing, numbers are 0, m_DropTable is False and enums
        ''' hold their zero value. Several of these differ from the fallbacks the deserialization
        ''' constructor assigns.
        ''' </summary>
        Sub New()

        End Sub
        ''' <summary>
        ''' The formatter calls this when deserializing. GetValue throws when a key is absent, and
        ''' the cast fails when a stored value cannot be converted. Either way only that field's
        ''' Catch runs and sets its default. A stored Nothing causes no exception and is kept for
        ''' string fields.
        ''' </summary>
        Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            Try
                m_ServerWaitTime = CType(info.GetValue("m_ServerWaitTime", GetType(Integer)), Integer)
            Catch ex As Exception
                ' Fallback wait time is 600, unlike m_CommandTimeout, whose fallback is 1800.
                m_ServerWaitTime = 600
            End Try
            Try
                m_ReadAmount = CType(info.GetValue("m_ReadAmount", GetType(Long)), Long)
            Catch ex As Exception
                m_ReadAmount = 0
            End Try
            Try
                m_OleDbEncoding = CType(info.GetValue("m_OleDbEncoding", GetType(Integer)), OLEDBCRObjectIcon.OleDbEncodingTypes)
            Catch ex As Exception
                m_OleDbEncoding = OLEDBCRObjectIcon.OleDbEncodingTypes.Default
            End Try
            Try
                m_DNSName = CType(info.GetValue("m_DNSName", GetType(String)), String)
            Catch ex As Exception
                m_DNSName = ""
            End Try
            Try
                m_UserName = CType(info.GetValue("m_UserName", GetType(String)), String)
            Catch ex As Exception
                m_UserName = ""
            End Try
            Try
                m_Password = CType(info.GetValue("m_Password", GetType(String)), String)
            Catch ex As Exception
                m_Password = ""
            End Try
            Try
                m_HiddenPassword = CType(info.GetValue("m_HiddenPassword", GetType(String)), String)
            Catch ex As Exception
                m_HiddenPassword = ""
            End Try
            Try
                m_TableName = CType(info.GetValue("m_TableName", GetType(String)), String)
            Catch ex As Exception
                m_TableName = ""
            End Try
            Try
                m_Server = CType(info.GetValue("m_Server", GetType(String)), String)
            Catch ex As Exception
                m_Server = ""
            End Try
            Try
                m_Catalog = CType(info.GetValue("m_Catalog", GetType(String)), String)
            Catch ex As Exception
                m_Catalog = ""
            End Try
            Try
                m_Action = CType(info.GetValue("m_Action", GetType(Integer)), OLEDBCRObjectIcon.OleDbActions)
            Catch ex As Exception
                m_Action = OLEDBCRObjectIcon.OleDbActions.None
            End Try
            Try
                m_GenerateSQL = CType(info.GetValue("m_GenerateSQL", GetType(Integer)), OLEDBCRObjectIcon.OleDbSQLGenerate)
            Catch ex As Exception
                m_GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes
            End Try
            Try
                m_SQL = CType(info.GetValue("m_SQL", GetType(String)), String)
            Catch ex As Exception
                ' m_SQL, m_WHERE and m_HAVING fall back to Nothing rather than "", so after a load
                ' without these keys they are Nothing while most other strings are empty.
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
                m_ConnectString = ""
            End Try
            Try
                m_OtherConnectStringParams = CType(info.GetValue("m_OtherConnectStringParams", GetType(String)), String)
            Catch ex As Exception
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
                m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), OLEDBCRObjectIcon.OleDbPrePostActions)
            Catch ex As Exception
                m_OnPreDMLFailure = OLEDBCRObjectIcon.OleDbPrePostActions.AbortJob
            End Try
            Try
                m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), OLEDBCRObjectIcon.OleDbPrePostActions)
            Catch ex As Exception
                m_OnPostDMLFailure = OLEDBCRObjectIcon.OleDbPrePostActions.AbortJob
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
                ' Reads the value as a String first. A stored Integer such as 1800 converts to
                ' "1800" and passes on to the Integer read in the Else branch. A stored empty
                ' string gives 1800 directly. A missing key, or a non-numeric text such as "abc"
                ' that fails the Integer read, also ends at 1800 through the Catch.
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
                ' Same two-step read as the timeout above. An empty, missing or non-numeric entry
                ' gives one row per transaction.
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
                ' This is the only string field whose fallback is non-empty. A load without the
                ' key sets ";" as the appended text.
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
                ' Missing or unreadable values leave the flag False.
                m_DropTable = CType(info.GetValue("m_DropTable", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_DropTable = False
            End Try
            Try
                ' The cached object is read back as a whole object graph. An absent or unreadable
                ' key yields a new CacheObject instead of Nothing.
                m_CacheObject = CType(info.GetValue("m_CacheObject", GetType(CacheObject)), CacheObject)
            Catch ex As Exception
                m_CacheObject = New CacheObject
            End Try


        End Sub

        ''' <summary>
        ''' Scratch string used only by the two-step reads of the timeout and row count during
        ''' deserialization. GetObjectData never writes it.
        ''' </summary>
        Private m_buf As String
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
        ''' This initializer takes effect on New(); the deserialization constructor assigns the same
        ''' 1800 itself when it falls back.
        ''' </summary>
        Public m_CommandTimeout As Integer = 1800
        ''' <summary>
        ''' Has no initializer, so New() leaves it at 0, while a load that lacks the key sets it to
        ''' 1.
        ''' </summary>
        Public m_RowsPerTransaction As Integer
        Public m_AppendSQLWith As String
        Public m_PreTransactionSQL As String
        Public m_PostTransactionSQL As String
        Public m_CreateTableSQL As String
        Public m_DropTable As Boolean
        Public m_CacheObject As CacheObject

        ''' <summary>
        ''' The formatter calls this when saving. Reads in the constructor are by key, so the order
        ''' of these calls is free, but a key renamed here and not in the matching GetValue makes
        ''' that field load its default without any error. Fields that are Nothing are stored as
        ''' Nothing.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
            info.AddValue("m_ReadAmount", m_ReadAmount)
            ' Enum fields are stored as their Integer values and read back as Integer, then cast to
            ' the enum type, in the constructor.
            info.AddValue("m_OleDbEncoding", CInt(m_OleDbEncoding))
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
            ' Written as an Integer. On load it is read first as a String only to test for empty
            ' text, then read again as Integer.
            info.AddValue("m_CommandTimeout", m_CommandTimeout)
            ' Stored as an Integer and read back by the same two-step String then Integer sequence
            ' as the timeout.
            info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction)
            info.AddValue("m_AppendSQLWith", m_AppendSQLWith)
            info.AddValue("m_PreTransactionSQL", m_PreTransactionSQL)
            info.AddValue("m_PostTransactionSQL", m_PostTransactionSQL)
            info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
            info.AddValue("m_DropTable", m_DropTable)
            ' The formatter serializes the CacheObject together with this instance, and the
            ' constructor restores it by the same key.
            info.AddValue("m_CacheObject", m_CacheObject)
        End Sub

    End Class


End Namespace
