' Carries an SAP query's settings (connection, selection parameters, query name, user group,
' workspace and server wait time) through .NET custom serialization. GetObjectData writes six
' named values, and the deserialization constructor reads them back by the same names. Each read
' has its own Try, so a missing or unreadable value falls back to a default instead of failing the
' whole object.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo
<Serializable()> _
Public Class xmlSAPQUERYCRObjectIcon
    Implements ISerializable

#Region "Variables"
    Public m_ServerWaitTime As Integer
    Public m_SAPConn As SAPConnection
    Public m_SelectionParameters As SAPSelectionParameterCollection
    Public m_QueryName As String
    Public m_UserGroup As String
    Public m_Workspace As SAPUtilities.SAPWorkspaces
    ''' <summary>
    ''' GetObjectData does not write this field, so a deserialized object starts with it as Nothing.
    ''' </summary>
    Private m_buf As String

#End Region 'Variables

#Region "Run Query"

#End Region 'Run Query

    Public Sub New()
        'Serialization Required
    End Sub

    ''' <summary>
    ''' Each field is restored on its own; for example, a stream without "m_UserGroup" still
    ''' restores the other five values and sets the group to "".
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            Me.m_ServerWaitTime = CInt(info.GetValue("m_ServerWaitTime", GetType(Integer)))
        Catch ex As Exception
            Me.m_ServerWaitTime = 0
        End Try
        Try
            Me.m_SAPConn = New SAPConnection
            Me.m_SAPConn = CType(info.GetValue("m_SAPConn", GetType(SAPConnection)), SAPConnection)
        Catch ex As Exception
            Me.m_SAPConn = New SAPConnection
        End Try

        Try
            Me.m_SelectionParameters = New SAPSelectionParameterCollection
            Me.m_SelectionParameters = CType(info.GetValue("m_SelectionParameters", GetType(SAPSelectionParameterCollection)), SAPSelectionParameterCollection)
        Catch ex As Exception
            Me.m_SelectionParameters = New SAPSelectionParameterCollection
        End Try
        Try
            Me.m_QueryName = CStr(info.GetValue("m_QueryName", GetType(String)))
        Catch ex As Exception
            Me.m_QueryName = ""
        End Try
        Try
            Me.m_UserGroup = CStr(info.GetValue("m_UserGroup", GetType(String)))
        Catch ex As Exception
            Me.m_UserGroup = ""
        End Try
        Try
            ' The workspace is stored as an Integer, so it is read as one and cast back to the
            ' enum; any failure yields Global.
            Me.m_Workspace = CType(CInt(info.GetValue("m_Workspace", GetType(Integer))), SAPUtilities.SAPWorkspaces)
        Catch ex As Exception
            Me.m_Workspace = SAPUtilities.SAPWorkspaces.Global
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("m_ServerWaitTime", Me.m_ServerWaitTime)
        info.AddValue("m_SAPConn", Me.m_SAPConn)
        info.AddValue("m_SelectionParameters", Me.m_SelectionParameters)
        info.AddValue("m_QueryName", Me.m_QueryName)
        info.AddValue("m_UserGroup", Me.m_UserGroup)
        ' Written as an Integer to match the constructor, which reads it back with
        ' GetType(Integer).
        info.AddValue("m_Workspace", CInt(Me.m_Workspace))
    End Sub

End Class
End Namespace
