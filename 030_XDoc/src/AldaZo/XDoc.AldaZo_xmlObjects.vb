' Holds the saved settings of a stored-procedure icon and controls how they are serialized by hand
' through ISerializable. GetObjectData writes each public field under a key equal to the field's
' name. The matching constructor reads each key back inside its own Try block. A key that is
' missing or unreadable therefore falls back to a default instead of aborting the whole load. Enum
' fields travel as Integer in both directions, so the writer and the reader must stay in step when
' fields are added or renamed.
Imports System
Imports System.Xml.Serialization
Imports XDoc.LanraTor.xmlUtils

Namespace AldaZo

<Serializable()> Public Class xmlDB2SPCRObjectIcon
    Implements System.Runtime.Serialization.ISerializable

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

    ''' <summary>
    ''' The Pre and Post statements pair with the two failure actions on the next line, and both
    ''' failure actions load as AbortJob when absent.
    ''' </summary>
    Public m_PreDML, m_PostDML As String
    Public m_OnPreDMLFailure, m_OnPostDMLFailure As DB2SPCRObjectIcon.DB2SPPrePostActions
    Public m_CommandTimeout As Integer
    Public m_Execute As DB2SPCRObjectIcon.DB2SPExecute
    Public m_ExecutionOrder As Integer

    Public m_ParameterValues As SPParameterCollection
    Public m_ProcedureName As String
    Public m_ProcedureBuilder As String

    ''' <summary>
    ''' Neither GetObjectData nor the deserialization constructor touches this field, so it never
    ''' survives a serialize and deserialize round trip.
    ''' </summary>
    Private m_buf As String

    ''' <summary>
    ''' Leaves every field at its language default, so m_ParameterValues is Nothing here, whereas
    ''' the deserialization constructor always supplies a collection.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Called by the formatter instead of New() when the object is rebuilt from a stream. Keys are
    ''' looked up by name, so the order of the blocks below does not matter.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        Try
            ' GetValue returns a boxed Object, and CType unboxes it. Any exception, such as a key
            ' absent from the stream, leaves the value at 0.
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
            m_Catalog = info.GetValue("m_Catalog", GetType(String))
        Catch ex As Exception
            m_Catalog = Nothing
        End Try
        Try
            m_Server = info.GetValue("m_Server", GetType(String))
        Catch ex As Exception
            m_Server = Nothing
        End Try
        Try
            m_SQL = info.GetValue("m_SQL", GetType(String))
        Catch ex As Exception
            m_SQL = Nothing
        End Try
        Try
            m_ConnectString = info.GetValue("m_ConnectString", GetType(String))
        Catch ex As Exception
            m_ConnectString = Nothing
        End Try
        Try
            m_OtherConnectStringParams = info.GetValue("m_OtherConnectStringParams", GetType(String))
        Catch ex As Exception
            m_OtherConnectStringParams = Nothing
        End Try
        Try
            m_PreDML = info.GetValue("m_PreDML", GetType(String))
        Catch ex As Exception
            m_PreDML = Nothing
        End Try
        Try
            m_PostDML = info.GetValue("m_PostDML", GetType(String))
        Catch ex As Exception
            m_PostDML = Nothing
        End Try
        Try
            ' The value was written as Integer, so it is read as Integer and then cast to the
            ' enum. A stored 1 becomes whichever member has value 1, and the cast does not reject
            ' numbers with no matching member.
            m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), DB2SPCRObjectIcon.DB2SPPrePostActions)
        Catch ex As Exception
            m_OnPreDMLFailure = DB2SPCRObjectIcon.DB2SPPrePostActions.AbortJob
        End Try
        Try
            m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), DB2SPCRObjectIcon.DB2SPPrePostActions)
        Catch ex As Exception
            m_OnPostDMLFailure = DB2SPCRObjectIcon.DB2SPPrePostActions.AbortJob
        End Try
        Try
            m_CommandTimeout = info.GetValue("m_CommandTimeout", GetType(Integer))
        Catch ex As Exception
            m_CommandTimeout = 0
        End Try
        Try
            ' A failed read makes the icon run BeforeJob, as with any other default used by this
            ' constructor.
            m_Execute = CType(info.GetValue("m_Execute", GetType(Integer)), DB2SPCRObjectIcon.DB2SPExecute)
        Catch ex As Exception
            m_Execute = DB2SPCRObjectIcon.DB2SPExecute.BeforeJob
        End Try
        Try
            m_ExecutionOrder = info.GetValue("m_ExecutionOrder", GetType(Integer))
        Catch ex As Exception
            m_ExecutionOrder = 0
        End Try


        ' load parm values object
        Try
            ' Falls back to an empty collection rather than Nothing, so code that iterates the
            ' parameters after a load need not check for null.
            m_ParameterValues = info.GetValue("m_ParameterValues", GetType(SPParameterCollection))
        Catch ex As Exception
            m_ParameterValues = New SPParameterCollection()
        End Try


        Try
            m_ProcedureName = info.GetValue("m_ProcedureName", GetType(String))
        Catch ex As Exception
            m_ProcedureName = Nothing
        End Try

        Try
            m_ProcedureBuilder = info.GetValue("m_ProcedureBuilder", GetType(String))
        Catch ex As Exception
            m_ProcedureBuilder = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' Each key must match the name used in the deserialization constructor exactly. A renamed key
    ''' silently loads as its default rather than failing.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("m_ServerWaitTime", CType(m_ServerWaitTime, Integer))
        info.AddValue("m_ReadAmount", CType(m_ReadAmount, Long))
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
        ' Enums are stored as Integer so that the constructor's GetType(Integer) read finds a
        ' value of matching type.
        info.AddValue("m_OnPreDMLFailure", CType(m_OnPreDMLFailure, Integer))
        info.AddValue("m_OnPostDMLFailure", CType(m_OnPostDMLFailure, Integer))
        info.AddValue("m_CommandTimeout", m_CommandTimeout)
        info.AddValue("m_Execute", CType(m_Execute, Integer))
        info.AddValue("m_ExecutionOrder", CType(m_ExecutionOrder, Integer))
        ' The collection is added as an object, so the formatter serializes it as part of the same
        ' graph. Its type must itself be serializable by that formatter.
        info.AddValue("m_ParameterValues", m_ParameterValues)
        info.AddValue("m_ProcedureName", m_ProcedureName)
        info.AddValue("m_ProcedureBuilder", m_ProcedureBuilder)

    End Sub

End Class
End Namespace
