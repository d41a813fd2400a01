' Holds the settings for one SQL step (connection details, SQL text, pre and post DML statements
' with their failure actions, timeouts, execution timing and order, parameter values and procedure
' name) and saves and loads them through custom ISerializable serialization. GetObjectData writes
' each persisted field under a key equal to its field name, and the deserialization constructor
' reads them back by those same keys. Each key is read in its own Try block, so a stream that
' lacks some keys still loads, with zero, Nothing, a new parameter collection or a fixed enum
' member used in their place.
Imports CoreLab.ERPConnect20
Imports XDoc.PDFReporter.PDFReportTemplateFile.IPDFReportFile
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Runtime.Serialization
Imports XDoc.Configuration

Namespace AldaZo
    ''' <summary>
    ''' With both Serializable and ISerializable present, the formatter calls the special
    ''' constructor below rather than copying fields itself, so only the keys written in
    ''' GetObjectData are persisted; m_buf is not among them.
    ''' </summary>
    <Serializable()> Public Class xmlTDSPCRObjectIcon
        Implements ISerializable
        'SPBasic Parameters
        Public m_ServerWaitTime As Integer
        Public m_ReadAmount As Long

        Public m_DNSName As String
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String
        Public m_Catalog As String
        Public m_Server As String
        Public m_SQL As String
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String
        Public m_PreDML As String
        Public m_PostDML As String
        Public m_OnPreDMLFailure As TDSPCRObjectIcon.TDSPPrePostActions
        Public m_OnPostDMLFailure As TDSPCRObjectIcon.TDSPPrePostActions
        Public m_CommandTimeout As Integer
        Public m_Execute As TDSPCRObjectIcon.TDSPExecute
        Public m_ExecutionOrder As Integer

        Public m_ParameterValues As SPParameterCollection

        Public m_ProcedureName As String
        Public m_ProcedureBuilder As String

        Private m_buf As String

        ''' <summary>
        ''' Leaves every field at its type default: numbers zero, strings and m_ParameterValues
        ''' Nothing, enum fields at their zero value.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' SerializationInfo.GetValue throws when a key is absent, and also when a stored value
        ''' cannot be converted to the requested type; each Catch turns either case into that
        ''' field's fallback, so one unreadable key never stops the others from loading.
        ''' </summary>
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            'Because older documents do not have these save fields, we must
            'wrap each of these calls in a try/catch.
            Try
                ' After loading, zero can mean either a stored zero or a document that never had
                ' this key; the same holds for the other numeric fields.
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
                ' String fields fall back to Nothing, not an empty string, so code that reads
                ' older documents must handle Nothing.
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
                m_Catalog = CType(info.GetValue("m_Catalog", GetType(String)), String)
            Catch ex As Exception
                m_Catalog = Nothing
            End Try
            Try
                m_Server = CType(info.GetValue("m_Server", GetType(String)), String)
            Catch ex As Exception
                m_Server = Nothing
            End Try
            Try
                m_SQL = CType(info.GetValue("m_SQL", GetType(String)), String)
            Catch ex As Exception
                m_SQL = Nothing
            End Try
            Try
                m_ConnectString = CType(info.GetValue("m_ConnectString", GetType(String)), String)
            Catch ex As Exception
                m_ConnectString = Nothing
            End Try
            Try
                m_OtherConnectStringParams = CType(info.GetValue("m_OtherConnectStringParams", GetType(String)), String)
            Catch ex As Exception
                m_OtherConnectStringParams = Nothing
            End Try

            Try
                m_PreDML = CType(info.GetValue("m_PreDML", GetType(String)), String)
            Catch ex As Exception
                m_PreDML = Nothing
            End Try
            Try
                m_PostDML = CType(info.GetValue("m_PostDML", GetType(String)), String)
            Catch ex As Exception
                m_PostDML = Nothing
            End Try
            Try
                ' The enum is requested as Integer and then cast. A missing or unconvertible value
                ' becomes AbortJob rather than the enum's zero value.
                m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), TDSPCRObjectIcon.TDSPPrePostActions)
            Catch ex As Exception
                m_OnPreDMLFailure = TDSPCRObjectIcon.TDSPPrePostActions.AbortJob
            End Try
            Try
                m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), TDSPCRObjectIcon.TDSPPrePostActions)
            Catch ex As Exception
                m_OnPostDMLFailure = TDSPCRObjectIcon.TDSPPrePostActions.AbortJob
            End Try

            Try
                m_CommandTimeout = info.GetValue("m_CommandTimeout", GetType(Integer))
            Catch ex As Exception
                m_CommandTimeout = 0
            End Try
            Try
                m_Execute = CType(info.GetValue("m_Execute", GetType(Integer)), TDSPCRObjectIcon.TDSPExecute)
            Catch ex As Exception
                ' A missing m_Execute becomes BeforeJob.
                m_Execute = TDSPCRObjectIcon.TDSPExecute.BeforeJob
            End Try
            Try
                m_ExecutionOrder = info.GetValue("m_ExecutionOrder", GetType(Integer))
            Catch ex As Exception
                m_ExecutionOrder = 0
            End Try
            Try
                ' If a stream has no m_ParameterValues, this field gets a new
                ' SPParameterCollection, unlike the parameterless constructor, which leaves it
                ' Nothing.
                m_ParameterValues = DirectCast(info.GetValue("m_ParameterValues", GetType(SPParameterCollection)), SPParameterCollection)
            Catch ex As Exception
                m_ParameterValues = New SPParameterCollection
            End Try

            Try
                m_ProcedureName = CType(info.GetValue("m_ProcedureName", GetType(String)), String)
            Catch ex As Exception
                m_ProcedureName = Nothing
            End Try
            Try
                m_ProcedureBuilder = CType(info.GetValue("m_ProcedureBuilder", GetType(String)), String)
            Catch ex As Exception
                m_ProcedureBuilder = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Lookups are by name, so the order of these calls does not matter, but each key string
        ''' must stay identical to the one in the constructor; changing a key makes every previously
        ''' saved document fall back to that field's default.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
            info.AddValue("m_ReadAmount", m_ReadAmount)
            info.AddValue("m_DNSName", m_DNSName)
            info.AddValue("m_UserName", m_UserName)
            info.AddValue("m_Password", m_Password)
            info.AddValue("m_HiddenPassword", m_HiddenPassword)
            info.AddValue("m_Catalog", m_Catalog)
            info.AddValue("m_Server", m_Server)
            info.AddValue("m_SQL", m_SQL)
            info.AddValue("m_ConnectString", m_ConnectString)
            info.AddValue("m_OtherConnectStringParams", m_OtherConnectStringParams)
            info.AddValue("m_PreDML", m_PreDML)
            info.AddValue("m_PostDML", m_PostDML)
            ' The enum value is added as its enum type, and the constructor reads it back as
            ' Integer before casting.
            info.AddValue("m_OnPreDMLFailure", m_OnPreDMLFailure)
            info.AddValue("m_OnPostDMLFailure", m_OnPostDMLFailure)
            info.AddValue("m_CommandTimeout", m_CommandTimeout)
            info.AddValue("m_Execute", m_Execute)
            info.AddValue("m_ExecutionOrder", m_ExecutionOrder)
            ' The collection is stored as a nested object, so the formatter must be able to
            ' serialize SPParameterCollection and its items as well.
            info.AddValue("m_ParameterValues", m_ParameterValues)
            info.AddValue("m_ProcedureName", m_ProcedureName)
            info.AddValue("m_ProcedureBuilder", m_ProcedureBuilder)
        End Sub

    End Class

End Namespace
