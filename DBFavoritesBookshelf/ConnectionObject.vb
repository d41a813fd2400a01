Namespace DBFavoritesObjects

    ''' <summary>
    ''' A saved database connection: its name in the favourites list, the kind of database, and
    ''' the fields the connection screens have (driver or data source, server, catalog, user,
    ''' password, other parameters). BuildConnectString keeps the string made from them in
    ''' ConnectString.
    ''' </summary>
    <Serializable()> Public Class ConnectionObject

        Public Enum ConnectionTypes As Integer
            Text
            OracleOleDB
            ODBC
            OLEDB
            SqlServer
            MySQL
            SQLite
            Postgres
            Greenplum
            DB2
            Teradata
        End Enum

        Public ConnectionName As String = ""
        Public ConnectionType As ConnectionTypes = ConnectionTypes.Text
        Public Driver As String = ""
        Public Server As String = ""
        Public Catalog As String = ""
        Public UserName As String = ""
        Public Password As String = ""
        Public OtherParams As String = ""
        Public ConnectString As String = ""

        Public Function BuildConnectString() As String
            Dim parts As New List(Of String)
            Select Case ConnectionType
                Case ConnectionTypes.ODBC
                    AddPart(parts, "DSN", Driver)
                    AddPart(parts, "uid", UserName)
                    AddPart(parts, "pwd", Password)
                Case ConnectionTypes.OLEDB, ConnectionTypes.OracleOleDB
                    AddPart(parts, "Provider", Driver)
                    AddPart(parts, "Data Source", Server)
                    AddPart(parts, "User ID", UserName)
                    AddPart(parts, "Password", Password)
                    AddPart(parts, "Initial Catalog", Catalog)
                Case ConnectionTypes.Text, ConnectionTypes.SQLite
                    AddPart(parts, "Data Source", Server)
                Case ConnectionTypes.MySQL, ConnectionTypes.Postgres, ConnectionTypes.Greenplum
                    AddPart(parts, "Server", Server)
                    AddPart(parts, "Database", Catalog)
                    AddPart(parts, "User ID", UserName)
                    AddPart(parts, "Password", Password)
                Case Else
                    AddPart(parts, "Data Source", Server)
                    AddPart(parts, "Initial Catalog", Catalog)
                    AddPart(parts, "User ID", UserName)
                    AddPart(parts, "Password", Password)
            End Select
            If Not OtherParams Is Nothing AndAlso OtherParams.Trim <> "" Then
                parts.Add(OtherParams.Trim.TrimEnd(";"c))
            End If
            ConnectString = String.Join(";", parts.ToArray)
            Return ConnectString
        End Function

        Private Shared Sub AddPart(ByVal parts As List(Of String), ByVal key As String, ByVal value As String)
            If Not value Is Nothing AndAlso value.Trim <> "" Then parts.Add(key & "=" & value)
        End Sub

        Public Overrides Function ToString() As String
            Return ConnectionName
        End Function
    End Class

End Namespace
