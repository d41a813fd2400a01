' Holds the settings of an icon as public fields and carries them through .NET custom
' serialization. GetObjectData writes each field under a key equal to its own name, and the
' serialization constructor reads each key back. Every read sits in its own Try block, so a
' missing or unconvertible key falls back to a default and does not abort the whole load. Option
' Strict Off lets the Object returned by GetValue be assigned straight to typed fields and enum
' fields through implicit conversion. The key strings in the two methods must stay identical, or a
' value is silently replaced by its default on reload.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization

Namespace AldaZo


    ''' <summary>
    ''' Serializable marks the type for the formatter, and implementing ISerializable makes the
    ''' formatter call GetObjectData when saving and the (info, context) constructor when loading,
    ''' instead of copying fields automatically.
    ''' </summary>
    <System.Serializable()> Public Class xmlPROVCRObjectIcon
        Implements ISerializable

        Public m_ServerWaitTime As Integer
        Public m_ReadAmount As Long
        Public m_PROVEncoding As PROVCRObjectIcon.PROVEncodingTypes
        Public m_DNSName As String
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String 'ecr4399
        Public m_TableName As String
        Public m_Server As String
        Public m_Catalog As String
        Public m_Action As PROVCRObjectIcon.PROVActions
        Public m_GenerateSQL As PROVCRObjectIcon.PROVSQLGenerate
        Public m_SQL As String
        Public m_WHERE As String
        Public m_HAVING As String
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String 'AWT
        Public m_PreDML As String
        Public m_PostDML As String
        Public m_DataProviderPrefix As String
        Public m_OnPreDMLFailure As PROVCRObjectIcon.PROVPrePostActions
        Public m_OnPostDMLFailure As PROVCRObjectIcon.PROVPrePostActions
        Public m_DateTimeFormat As String 'CRDE6563 Load Date Formatting
        Public m_SQLOutputFile As String
        ''' <summary>
        ''' Field initializers run in both constructors, so this 1800 is set first on
        ''' deserialization as well, then replaced by the stored value or set to 1800 again.
        ''' </summary>
        Public m_CommandTimeout As Integer = 1800 'TFS 279508

        'CRDE6529 START
        'bug 6529
        Public m_RowsPerTransaction As Integer
        Public m_AppendSQLWith As String
        Public m_PreTransactionSQL As String
        Public m_PostTransactionSQL As String 'CRDE6529 END
        'Start TFS268943 - Added variables for the Create Table option
        Public m_CreateTableSQL As String
        Public m_DropTable As Boolean
        'End TFS268943

        Private m_buf As String


        ''' <summary>
        ''' Leaves every field at its type default (Nothing, 0, False), except m_CommandTimeout at
        ''' 1800. These defaults differ from the fallbacks the deserialization constructor uses:
        ''' m_RowsPerTransaction is 0 here but 1 there, m_AppendSQLWith is Nothing here but ";"
        ''' there, and m_GenerateSQL is the zero enum value here but Yes there.
        ''' </summary>
        Public Sub New()
            'do nothing
        End Sub 'New

        ''' <summary>
        ''' Rebuilds the object from the stored key/value pairs. A key absent from the stream makes
        ''' GetValue throw, and the matching Catch assigns that field's default. Because lookup is
        ''' by name, the order of the blocks does not have to match the order in GetObjectData.
        ''' </summary>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            'DOCS-97 Helper Class to save transform icon state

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
                ' The enum written by GetObjectData is requested as Integer, and the late-bound
                ' assignment narrows that Integer back to the enum type.
                m_PROVEncoding = info.GetValue("m_PROVEncoding", GetType(Integer))
            Catch ex As Exception
                m_PROVEncoding = PROVCRObjectIcon.PROVEncodingTypes.Default
            End Try

            Try
                m_DNSName = info.GetValue("m_DNSName", GetType(String))
            Catch ex As Exception
                m_DNSName = Nothing
            End Try

            Try
                ' Unlike most other string fields, which fall back to Nothing, a missing prefix
                ' becomes the empty string, so callers may see either value depending on the
                ' field.
                m_DataProviderPrefix = info.GetValue("m_DataProviderPrefix", GetType(String))
            Catch ex As Exception
                'The PROV's DataProviderPrefix will be empty then
                m_DataProviderPrefix = ""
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

            'ecr4399 start
            Try
                m_HiddenPassword = info.GetValue("m_HiddenPassword", GetType(String))
            Catch ex As Exception
                m_HiddenPassword = Nothing
            End Try
            'ecr4399 end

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
                ' A missing action becomes None rather than relying on the enum's zero value.
                m_Action = info.GetValue("m_Action", GetType(Integer))
            Catch ex As Exception
                m_Action = PROVCRObjectIcon.PROVActions.None
            End Try

            Try
                'ECR 8662 Replaced Load SQL with QDS when available
                m_GenerateSQL = info.GetValue("m_GenerateSQL", GetType(Integer))
            Catch ex As Exception
                ' A missing setting defaults to Yes, not to the zero value the parameterless
                ' constructor would give.
                m_GenerateSQL = PROVCRObjectIcon.PROVSQLGenerate.Yes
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
                'AWT
                m_OtherConnectStringParams = info.GetValue("m_OtherConnectStringParams", GetType(String))
            Catch ex As Exception
                ' Falls back to "" rather than Nothing, like the DML, format and output-file
                ' strings below.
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
                ' Both failure handlers default to AbortJob when the stream lacks them.
                m_OnPreDMLFailure = PROVCRObjectIcon.PROVPrePostActions.AbortJob
            End Try

            Try
                m_OnPostDMLFailure = info.GetValue("m_OnPostDMLFailure", GetType(Integer))
            Catch ex As Exception
                m_OnPostDMLFailure = PROVCRObjectIcon.PROVPrePostActions.AbortJob
            End Try

            'start CRDE6563 Load Date Formatting
            Try
                m_DateTimeFormat = info.GetValue("m_DateTimeFormat", GetType(String))
            Catch ex As Exception
                m_DateTimeFormat = ""
            End Try
            'end

            Try
                m_SQLOutputFile = info.GetValue("m_SQLOutputFile", GetType(String))
            Catch ex As Exception
                m_SQLOutputFile = ""
            End Try

            'CRDE 6529 START
            Try
                'bug 6529
                m_buf = info.GetValue("m_CommandTimeout", GetType(String))
                ' The stored value is first read as String into the scratch field m_buf. A stored
                ' Integer converts to its text, for example 600 becomes "600", which is non-empty,
                ' so the value is read again as Integer and gives 600. A stored Nothing also
                ' compares equal to "" in VB, so both empty and null give 1800. A missing key
                ' throws and lands in the Catch, which also gives 1800.
                If m_buf = "" Then
                    m_CommandTimeout = 1800
                Else
                    m_CommandTimeout = info.GetValue("m_CommandTimeout", GetType(Integer))
                End If
            Catch ex As Exception
                m_CommandTimeout = 1800
            End Try

            Try
                'bug 6529
                m_buf = info.GetValue("m_RowsPerTransaction", GetType(String))
                ' Same two-step read as the timeout: a stored 50 reads as "50" and then as 50,
                ' while an empty or null value, or a missing key, gives 1 row per transaction.
                If m_buf = "" Then
                    m_RowsPerTransaction = 1
                Else
                    m_RowsPerTransaction = info.GetValue("m_RowsPerTransaction", GetType(Integer))
                End If
            Catch ex As Exception
                m_RowsPerTransaction = 1
            End Try

            Try
                'bug 6529
                m_AppendSQLWith = info.GetValue("m_AppendSQLWith", GetType(String))
            Catch ex As Exception
                ' A missing key defaults to ";", whereas a stored empty string is kept as it is.
                m_AppendSQLWith = ";"
            End Try

            Try
                'bug 6529
                m_PreTransactionSQL = info.GetValue("m_PreTransactionSQL", GetType(String))
            Catch ex As Exception
                m_PreTransactionSQL = ""
            End Try

            Try
                'bug 6529
                m_PostTransactionSQL = info.GetValue("m_PostTransactionSQL", GetType(String))
            Catch ex As Exception
                m_PostTransactionSQL = ""
            End Try

            Try
                'bug 7025
                m_CreateTableSQL = info.GetValue("m_CreateTableSQL", GetType(String))
            Catch ex As Exception
                m_CreateTableSQL = ""
            End Try

            Try
                ' A missing flag means the table is not dropped.
                m_DropTable = info.GetValue("m_DropTable", GetType(System.Boolean))
            Catch ex As Exception
                m_DropTable = False
            End Try
            'bug 7025 - end

            'CRDE 6529 END
        End Sub 'New

        ''' <summary>
        ''' Writes every public field under its own name. The scratch field m_buf is not written, so
        ''' it never persists between loads. Enum fields are stored as enum values, and the
        ''' constructor reads them back as Integer.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            'DOCS-97 Helper Class to save transform icon state
            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
            info.AddValue("m_ReadAmount", m_ReadAmount)
            info.AddValue("m_PROVEncoding", m_PROVEncoding)
            info.AddValue("m_DNSName", m_DNSName)
            info.AddValue("m_UserName", m_UserName)
            info.AddValue("m_Password", m_Password)
            info.AddValue("m_HiddenPassword", m_HiddenPassword) 'ecr4399
            info.AddValue("m_TableName", m_TableName)
            info.AddValue("m_Server", m_Server)
            info.AddValue("m_Catalog", m_Catalog)
            info.AddValue("m_Action", m_Action)
            info.AddValue("m_GenerateSQL", m_GenerateSQL)
            info.AddValue("m_SQL", m_SQL)
            info.AddValue("m_WHERE", m_WHERE) 'ecr5479
            info.AddValue("m_HAVING", m_HAVING)
            info.AddValue("m_ConnectString", m_ConnectString)
            info.AddValue("m_OtherConnectStringParams", m_OtherConnectStringParams) 'AWT
            info.AddValue("m_PreDML", m_PreDML)
            info.AddValue("m_PostDML", m_PostDML)
            info.AddValue("m_DataProviderPrefix", m_DataProviderPrefix)
            info.AddValue("m_OnPreDMLFailure", m_OnPreDMLFailure)
            info.AddValue("m_OnPostDMLFailure", m_OnPostDMLFailure)
            info.AddValue("m_DateTimeFormat", m_DateTimeFormat) 'CRDE6563 Load Date Formatting
            info.AddValue("m_SQLOutputFile", m_SQLOutputFile)
            ' Written as an Integer, although the constructor first reads it as a String to detect
            ' an empty value.
            info.AddValue("m_CommandTimeout", m_CommandTimeout) 'CRDE 6529
            info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction) 'CRDE 6529
            info.AddValue("m_AppendSQLWith", m_AppendSQLWith) 'CRDE 6529
            info.AddValue("m_PreTransactionSQL", m_PreTransactionSQL) 'CRDE 6529
            info.AddValue("m_PostTransactionSQL", m_PostTransactionSQL) 'CRDE 6529
            'Start TFS268943 - Added variables for the Create Table option
            info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
            ' Any new field needs a key written here and a matching guarded read with a default in
            ' the deserialization constructor, or it is lost or resets on reload.
            info.AddValue("m_DropTable", m_DropTable)
            'End TFS268943
        End Sub

    End Class 'xmlPROVCRObjectIcon
End Namespace
