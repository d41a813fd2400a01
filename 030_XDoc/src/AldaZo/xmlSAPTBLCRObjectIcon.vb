' Holds the settings for one table read: a wait time, a connection object, selection parameters, a
' table name, a WHERE clause and a package size. It serializes these through ISerializable under
' fixed key names. The deserialization constructor reads each key in its own Try block, so a
' missing or unreadable entry falls back to a default without failing the whole object.
' GetObjectData writes the same six keys, so any rename must be made in both places.
Namespace AldaZo
<System.Serializable()> _
Public Class xmlSAPTBLCRObjectIcon
    Implements System.Runtime.Serialization.ISerializable

    Public m_ServerWaitTime As Integer
    Public m_SAPConn As SAPConnection
    Public m_SelectionParameters As SAPSelectionParameterCollection
    Public m_TableName, m_WHEREClause As String
    Public m_PackageSize As Integer
    Private m_buf As String


    ''' <summary>
    ''' Leaves the integers at 0 and the references at Nothing, unlike the deserialization
    ''' fallbacks.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            Me.m_ServerWaitTime = info.GetValue("m_ServerWaitTime", GetType(Integer))
        Catch ex As Exception
            Me.m_ServerWaitTime = 0
        End Try
        Try
            Me.m_SAPConn = New SAPConnection
            Me.m_SAPConn = info.GetValue("m_SAPConn", GetType(SAPConnection))
        Catch ex As Exception
            Me.m_SAPConn = New SAPConnection
        End Try
        Try
            Me.m_SelectionParameters = New SAPSelectionParameterCollection
            Me.m_SelectionParameters = info.GetValue("m_SelectionParameters", GetType(SAPSelectionParameterCollection))
        Catch ex As Exception
            Me.m_SelectionParameters = New SAPSelectionParameterCollection
        End Try
        Try
            Me.m_TableName = info.GetValue("m_TableName", GetType(String))
        Catch ex As Exception
            Me.m_TableName = ""
        End Try
        Try
            Me.m_WHEREClause = info.GetValue("m_WHEREClause", GetType(String))
        Catch ex As Exception
            Me.m_WHEREClause = ""
        End Try
        ' A stream lacking this key yields 10000 here, while the parameterless constructor gives
        ' 0.
        Try
            Me.m_PackageSize = info.GetValue("m_PackageSize", GetType(Integer))
        Catch ex As Exception
            Me.m_PackageSize = 10000
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("m_ServerWaitTime", Me.m_ServerWaitTime)
        ' Stored as object graphs, so the connection and collection types must themselves be
        ' serializable.
        info.AddValue("m_SAPConn", Me.m_SAPConn)
        info.AddValue("m_SelectionParameters", Me.m_SelectionParameters)
        info.AddValue("m_TableName", Me.m_TableName)
        info.AddValue("m_WHEREClause", Me.m_WHEREClause)
        info.AddValue("m_PackageSize", Me.m_PackageSize)
    End Sub

End Class
End Namespace
