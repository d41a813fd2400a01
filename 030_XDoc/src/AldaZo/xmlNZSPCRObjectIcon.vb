' Holds the settings of a stored-procedure or DML step: connection details, SQL text, pre and post
' statements with their failure actions, when and in what order it runs, and its parameter values.
' It can be persisted in two ways: the parameterless constructor and public fields serve
' XmlSerializer, and the ISerializable pair serves runtime formatters. GetObjectData writes every
' public field under a key equal to the field's name, and the special constructor reads the same
' keys back. Each key has its own default, so a stream missing some entries still loads.
Option Explicit On 
Option Strict On

Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' Because the class implements ISerializable, formatters call GetObjectData to write and the
    ''' (SerializationInfo, StreamingContext) constructor to read, instead of copying fields
    ''' automatically.
    ''' </summary>
    <Serializable()> _
    Public Class xmlNZSPCRObjectIcon
        Implements ISerializable

        ''' <summary>
        ''' When their key cannot be read, numeric fields fall back to 0 and string fields fall back
        ''' to Nothing.
        ''' </summary>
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

        ''' <summary>
        ''' Both failure actions default to AbortJob when their stored value cannot be read.
        ''' </summary>
        Public m_OnPreDMLFailure As NZSPCRObjectIcon.NZSPPrePostActions
        Public m_OnPostDMLFailure As NZSPCRObjectIcon.NZSPPrePostActions

        Public m_CommandTimeout As Integer
        ''' <summary>
        ''' When unreadable, m_Execute falls back to BeforeJob and m_ExecutionOrder falls back to 0.
        ''' </summary>
        Public m_Execute As NZSPCRObjectIcon.NZSPExecute
        Public m_ExecutionOrder As Integer
        Public m_ParameterValues As SPParameterCollection
        Public m_ProcedureName As String
        Public m_ProcedureBuilder As String

        ''' <summary>
        ''' Neither GetObjectData nor the constructor handles m_buf, and XmlSerializer skips private
        ''' fields, so its value survives no round trip.
        ''' </summary>
        Private m_buf As String

        ''' <summary>
        ''' Fields keep language defaults here, so m_ParameterValues is Nothing and each enum field
        ''' holds its zero member, which need not be the AbortJob or BeforeJob fallback used when
        ''' deserializing.
        ''' </summary>
        Public Sub New()
            ' Needed for the XMLSerializer
        End Sub

        ''' <summary>
        ''' Each field is read in its own Try, so one bad key resets only that field. For example,
        ''' in a stream lacking m_ProcedureBuilder, GetValue throws for that key alone: that field
        ''' becomes Nothing and all the others still load.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                m_ServerWaitTime = CInt(info.GetValue("m_ServerWaitTime", GetType(Integer)))
            Catch ex As Exception
                m_ServerWaitTime = 0
            End Try

            Try
                ' GetValue converts the stored value to Long through the formatter's converter; a
                ' value that cannot be converted throws and lands in the Catch as 0.
                m_ReadAmount = CLng(info.GetValue("m_ReadAmount", GetType(Long)))
            Catch ex As Exception
                m_ReadAmount = 0
            End Try

            Try
                m_DNSName = CStr(info.GetValue("m_DNSName", GetType(String)))
            Catch ex As Exception
                m_DNSName = Nothing
            End Try

            Try
                m_UserName = CStr(info.GetValue("m_UserName", GetType(String)))
            Catch ex As Exception
                m_UserName = Nothing
            End Try

            Try
                m_Password = CStr(info.GetValue("m_Password", GetType(String)))
            Catch ex As Exception
                m_Password = Nothing
            End Try

            Try
                m_HiddenPassword = CStr(info.GetValue("m_HiddenPassword", GetType(String)))
            Catch ex As Exception
                m_HiddenPassword = Nothing
            End Try

            Try
                m_Catalog = CStr(info.GetValue("m_Catalog", GetType(String)))
            Catch ex As Exception
                m_Catalog = Nothing
            End Try

            Try
                m_Server = CStr(info.GetValue("m_Server", GetType(String)))
            Catch ex As Exception
                m_Server = Nothing
            End Try

            Try
                m_SQL = CStr(info.GetValue("m_SQL", GetType(String)))
            Catch ex As Exception
                m_SQL = Nothing
            End Try

            Try
                m_ConnectString = CStr(info.GetValue("m_ConnectString", GetType(String)))
            Catch ex As Exception
                m_ConnectString = Nothing
            End Try

            Try
                m_OtherConnectStringParams = CStr(info.GetValue("m_OtherConnectStringParams", GetType(String)))
            Catch ex As Exception
                m_OtherConnectStringParams = Nothing
            End Try

            Try
                m_PreDML = CStr(info.GetValue("m_PreDML", GetType(String)))
            Catch ex As Exception
                m_PreDML = Nothing
            End Try

            Try
                m_PostDML = CStr(info.GetValue("m_PostDML", GetType(String)))
            Catch ex As Exception
                m_PostDML = Nothing
            End Try

            Try
                ' The value is read as Integer and passed through CInt before being cast
                ' back. When the key is absent, the failure action falls back to AbortJob.
                m_OnPreDMLFailure = CType(CInt(info.GetValue("m_OnPreDMLFailure", GetType(Integer))), NZSPCRObjectIcon.NZSPPrePostActions)
            Catch ex As Exception
                m_OnPreDMLFailure = NZSPCRObjectIcon.NZSPPrePostActions.AbortJob
            End Try

            Try
                m_OnPostDMLFailure = CType(CInt(info.GetValue("m_OnPostDMLFailure", GetType(Integer))), NZSPCRObjectIcon.NZSPPrePostActions)
            Catch ex As Exception
                m_OnPostDMLFailure = NZSPCRObjectIcon.NZSPPrePostActions.AbortJob
            End Try

            Try
                m_CommandTimeout = CInt(info.GetValue("m_CommandTimeout", GetType(Integer)))
            Catch ex As Exception
                m_CommandTimeout = 0
            End Try
            Try
                ' CType does not check that the integer matches a defined NZSPExecute member, so
                ' an out-of-range stored number is kept as is rather than replaced by BeforeJob.
                m_Execute = CType(CInt(info.GetValue("m_Execute", GetType(Integer))), NZSPCRObjectIcon.NZSPExecute)
            Catch ex As Exception
                m_Execute = NZSPCRObjectIcon.NZSPExecute.BeforeJob
            End Try

            Try
                m_ExecutionOrder = CInt(info.GetValue("m_ExecutionOrder", GetType(Integer)))
            Catch ex As Exception
                m_ExecutionOrder = 0
            End Try

            Try
                ' A stored Nothing comes back as Nothing without throwing. Only an absent or
                ' unconvertible entry yields the new empty collection.
                m_ParameterValues = CType(info.GetValue("m_ParameterValues", GetType(SPParameterCollection)), SPParameterCollection)
            Catch ex As Exception
                m_ParameterValues = New SPParameterCollection
            End Try

            Try
                m_ProcedureName = CStr(info.GetValue("m_ProcedureName", GetType(String)))
            Catch ex As Exception
                m_ProcedureName = Nothing
            End Try

            Try
                m_ProcedureBuilder = CStr(info.GetValue("m_ProcedureBuilder", GetType(String)))
            Catch ex As Exception
                m_ProcedureBuilder = Nothing
            End Try


        End Sub

        ''' <summary>
        ''' Every key here must match the name the constructor reads. Renaming either side makes
        ''' that field silently load its default. A new field needs both an AddValue here and a Try
        ''' block there.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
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

            ' Enum values are stored boxed as their enum type, and the constructor asks for
            ' Integer, relying on the converter to turn the enum into its underlying number.
            info.AddValue("m_OnPreDMLFailure", m_OnPreDMLFailure)
            info.AddValue("m_OnPostDMLFailure", m_OnPostDMLFailure)

            info.AddValue("m_CommandTimeout", m_CommandTimeout)
            info.AddValue("m_Execute", m_Execute)
            info.AddValue("m_ExecutionOrder", m_ExecutionOrder)
            ' The collection is added as an object, so the formatter serializes its whole graph.
            ' This fails unless SPParameterCollection and its contents are themselves
            ' serializable.
            info.AddValue("m_ParameterValues", m_ParameterValues)
            info.AddValue("m_ProcedureName", m_ProcedureName)
            info.AddValue("m_ProcedureBuilder", m_ProcedureBuilder)

        End Sub

    End Class
End Namespace
