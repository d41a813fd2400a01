Namespace DatabaseClasses

    ''' <summary>
    ''' The kinds of database a dataset query reads from.
    ''' </summary>
    Public Enum ConnectionTypes As Integer
        MSSQL
        MySQL
        ODBC
        DB2
        Oracle
    End Enum

    ''' <summary>
    ''' Where and how a query connects: database kind, driver (ODBC data source or OLE DB
    ''' provider), server, catalog, user, password and any further connection string parameters.
    ''' </summary>
    <Serializable()> Public Class ConnectionObject
        Public ConnectionType As ConnectionTypes = ConnectionTypes.MSSQL
        Public Driver As String = ""
        Public Server As String = ""
        Public Catalog As String = ""
        Public UserName As String = ""
        Public Password As String = ""
        Public OtherParams As String = ""

        ''' <summary>
        ''' The connection string for the kind of database. ODBC names its data source (Driver);
        ''' Oracle and DB2 give the OLE DB keys without the provider, which the caller puts in
        ''' front. Empty parts are left out; OtherParams goes last as it stands.
        ''' </summary>
        Public Function BuildConnectString() As String
            Dim parts As New List(Of String)
            Select Case ConnectionType
                Case ConnectionTypes.ODBC
                    AddPart(parts, "DSN", Driver)
                    AddPart(parts, "UID", UserName)
                    AddPart(parts, "PWD", Password)
                Case ConnectionTypes.MySQL
                    AddPart(parts, "Server", Server)
                    AddPart(parts, "Database", Catalog)
                    AddPart(parts, "Uid", UserName)
                    AddPart(parts, "Pwd", Password)
                Case Else
                    AddPart(parts, "Data Source", Server)
                    AddPart(parts, "Initial Catalog", Catalog)
                    AddPart(parts, "User ID", UserName)
                    AddPart(parts, "Password", Password)
            End Select
            If Not OtherParams Is Nothing AndAlso OtherParams.Trim <> "" Then
                parts.Add(OtherParams.Trim.TrimEnd(";"c))
            End If
            Return String.Join(";", parts.ToArray)
        End Function

        Private Shared Sub AddPart(ByVal parts As List(Of String), ByVal key As String, ByVal value As String)
            If Not value Is Nothing AndAlso value.Trim <> "" Then parts.Add(key & "=" & value)
        End Sub
    End Class

End Namespace
