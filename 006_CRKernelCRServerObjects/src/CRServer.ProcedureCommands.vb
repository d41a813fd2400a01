Imports System.Data.OleDb
Imports PelreTo.PririRia

''' <summary>
''' The stored procedure requests of the designer's procedure steps: the procedures of a database,
''' a procedure's parameters and code, and the creation of a procedure. The family (DB2, TERADATA,
''' OLEDB, and NETEZZA for the Netezza step's code) names the database and the reply command; each
''' database is reached through the provider its step's connect string is made for.
''' </summary>
Partial Public Class CRServer

    ''' <summary>
    ''' An open connection for a procedure family: DB2 and Teradata through their .NET providers,
    ''' found by name as the generated jobs find them; OLEDB and NETEZZA (the Netezza step's OLE DB
    ''' connect string) through OLE DB. Mono has no OLE DB: there the request fails before an
    ''' OleDbConnection is made, since the finalizer of one would end the server.
    ''' </summary>
    Private Shared Function OpenProcedureConnection(ByVal Family As String, ByVal ConnectString As String) As IDbConnection
        Dim vProvider As String
        Dim vType As Type
        Dim vConnection As IDbConnection

        Select Case Family
            Case "DB2"
                vProvider = "IBM.Data.DB2.DB2Connection, IBM.Data.DB2"
            Case "TERADATA"
                vProvider = "Teradata.Client.Provider.TdConnection, Teradata.Client.Provider"
            Case Else
                Return OpenDesignerConnection("OLEDB", ConnectString)
        End Select

        vType = Type.GetType(vProvider, False)
        If vType Is Nothing Then Throw New NotSupportedException("No ADO.NET provider for " & Family & " (" & vProvider & ")")
        vConnection = CType(Activator.CreateInstance(vType), IDbConnection)
        Try
            vConnection.ConnectionString = ConnectString
            vConnection.Open()
        Catch
            vConnection.Dispose()
            Throw
        End Try
        Return vConnection
    End Function

    ''' <summary>
    ''' The rows of a query whose ? markers take the values in order.
    ''' </summary>
    Private Shared Function ProcedureCatalogQuery(ByVal Connection As IDbConnection, ByVal SQL As String, ByVal ParamArray Values() As String) As DataTable
        Dim vTable As New DataTable
        Dim vParameter As IDbDataParameter

        Using vCommand As IDbCommand = Connection.CreateCommand()
            vCommand.CommandText = SQL
            For Each vValue As String In Values
                vParameter = vCommand.CreateParameter()
                vParameter.Value = vValue
                vCommand.Parameters.Add(vParameter)
            Next
            Using vReader As IDataReader = vCommand.ExecuteReader()
                vTable.Load(vReader)
            End Using
        End Using
        Return vTable
    End Function

    ''' <summary>
    ''' A blank schema or "*" (the designer's mark for a name without one) names no schema.
    ''' </summary>
    Private Shared Function ProcedureSchema(ByVal Schema As String) As String
        If Schema Is Nothing OrElse Schema.Trim = "" OrElse Schema.Trim = "*" Then Return Nothing
        Return Schema.Trim
    End Function

    ''' <summary>
    ''' A catalog query that ends in a procedure name condition (WHERE ... = ?), narrowed to the
    ''' schema when one is named.
    ''' </summary>
    Private Shared Function ProcedureQuery(ByVal Connection As IDbConnection, ByVal SQL As String, ByVal SchemaColumn As String, ByVal Schema As String, ByVal Name As String, ByVal OrderBy As String) As DataTable
        If ProcedureSchema(Schema) Is Nothing Then Return ProcedureCatalogQuery(Connection, SQL & OrderBy, Name)
        Return ProcedureCatalogQuery(Connection, SQL & " AND " & SchemaColumn & " = ?" & OrderBy, Name, ProcedureSchema(Schema))
    End Function

    ''' <summary>
    ''' The procedures of the database, one row each with PROCEDURE_SCHEMA and PROCEDURE_NAME.
    ''' </summary>
    Private Shared Function ProcedureList(ByVal Family As String, ByVal Connection As IDbConnection) As DataTable
        Select Case Family
            Case "DB2"
                Return ProcedureCatalogQuery(Connection, "SELECT ROUTINESCHEMA AS PROCEDURE_SCHEMA, ROUTINENAME AS PROCEDURE_NAME FROM SYSCAT.ROUTINES WHERE ROUTINETYPE = 'P' ORDER BY 1, 2")
            Case "TERADATA"
                Return ProcedureCatalogQuery(Connection, "SELECT DatabaseName AS PROCEDURE_SCHEMA, TableName AS PROCEDURE_NAME FROM DBC.TablesV WHERE TableKind IN ('P', 'E') ORDER BY 1, 2")
            Case Else
                Return CType(Connection, OleDbConnection).GetOleDbSchemaTable(OleDbSchemaGuid.Procedures, New Object() {Nothing, Nothing, Nothing, Nothing})
        End Select
    End Function

    ''' <summary>
    ''' The parameters of a procedure in the columns the designer's parameter grid reads for the
    ''' family: DB2 COLUMN_NAME, COLUMN_TYPE_NAME (SQL_PARAM_INPUT, SQL_PARAM_OUTPUT, ...),
    ''' FRAMEWORK_TYPE, COLUMN_SIZE, DECIMAL_DIGITS, NUM_PREC_RADIX; Teradata PARAMETER_NAME,
    ''' PARAMETER_MODE (I, O, B), DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION,
    ''' NUMERIC_SCALE; OLE DB the provider's procedure parameters rowset.
    ''' </summary>
    Private Shared Function ProcedureParameters(ByVal Family As String, ByVal Connection As IDbConnection, ByVal Schema As String, ByVal Name As String) As DataTable
        Select Case Family
            Case "DB2"
                Return ProcedureQuery(Connection, "SELECT PARMNAME AS COLUMN_NAME, CASE ROWTYPE WHEN 'O' THEN 'SQL_PARAM_OUTPUT' WHEN 'B' THEN 'SQL_PARAM_INPUT_OUTPUT' ELSE 'SQL_PARAM_INPUT' END AS COLUMN_TYPE_NAME, " & _
                    "TYPENAME AS FRAMEWORK_TYPE, LENGTH AS COLUMN_SIZE, SCALE AS DECIMAL_DIGITS, CAST(NULL AS INTEGER) AS NUM_PREC_RADIX " & _
                    "FROM SYSCAT.ROUTINEPARMS WHERE ROWTYPE IN ('P', 'O', 'B') AND ROUTINENAME = ?", "ROUTINESCHEMA", Schema, Name, " ORDER BY ORDINAL")
            Case "TERADATA"
                Return ProcedureQuery(Connection, "SELECT ColumnName AS PARAMETER_NAME, SPParameterType AS PARAMETER_MODE, ColumnType AS DATA_TYPE, ColumnLength AS CHARACTER_MAXIMUM_LENGTH, " & _
                    "DecimalTotalDigits AS NUMERIC_PRECISION, DecimalFractionalDigits AS NUMERIC_SCALE FROM DBC.ColumnsV WHERE TableName = ?", "DatabaseName", Schema, Name, " ORDER BY ColumnId")
            Case Else
                Return CType(Connection, OleDbConnection).GetOleDbSchemaTable(OleDbSchemaGuid.Procedure_Parameters, New Object() {Nothing, ProcedureSchema(Schema), Name, Nothing})
        End Select
    End Function

    ''' <summary>
    ''' The code of a procedure as the database keeps it: DB2's routine text, Teradata's SHOW
    ''' PROCEDURE, Netezza's procedure source.
    ''' </summary>
    Private Shared Function ProcedureCode(ByVal Family As String, ByVal Connection As IDbConnection, ByVal Schema As String, ByVal Name As String) As String
        Dim vTable As DataTable
        Dim vName As String
        Dim vCode As String = ""

        Select Case Family
            Case "DB2"
                vTable = ProcedureQuery(Connection, "SELECT TEXT FROM SYSCAT.ROUTINES WHERE ROUTINETYPE = 'P' AND ROUTINENAME = ?", "ROUTINESCHEMA", Schema, Name, "")
            Case "TERADATA"
                ' SHOW takes the name as an identifier, not a value: each part is quoted.
                vName = """" & Name.Replace("""", """""") & """"
                If ProcedureSchema(Schema) IsNot Nothing Then vName = """" & ProcedureSchema(Schema).Replace("""", """""") & """." & vName
                vTable = ProcedureCatalogQuery(Connection, "SHOW PROCEDURE " & vName)
            Case Else
                vTable = ProcedureQuery(Connection, "SELECT PROCEDURESOURCE FROM _V_PROCEDURE WHERE PROCEDURE = ?", "SCHEMA", Schema, Name, "")
        End Select

        If vTable.Rows.Count = 0 Then Throw New ApplicationException("No stored procedure " & Name & " found")
        For Each vRow As DataRow In vTable.Rows
            If Not IsDBNull(vRow(0)) Then vCode &= CStr(vRow(0))
        Next
        Return vCode
    End Function

    ''' <summary>
    ''' Message is the connect string, UDF1 the schema, UDF2 the procedure, UDF3 its code (run as
    ''' given), UDF4 "DROP" to drop UDF5 (the full name) first. The answer is the new procedure's
    ''' parameters (no rows when it has none or they can't be read).
    ''' </summary>
    Private Shared Function CreateProcedure(ByVal Family As String, ByVal Connection As IDbConnection, ByVal Message As CRSimpleMessage) As DataTable
        Using vCommand As IDbCommand = Connection.CreateCommand()
            If Message.UDF4 = "DROP" Then
                vCommand.CommandText = "DROP PROCEDURE " & Message.UDF5
                Try
                    vCommand.ExecuteNonQuery()
                Catch obException As System.Exception
                    ' There is no such procedure yet.
                End Try
            End If
            vCommand.CommandText = Message.UDF3
            vCommand.ExecuteNonQuery()
        End Using

        Try
            Return ProcedureParameters(Family, Connection, Message.UDF1, Message.UDF2)
        Catch obException As System.Exception
            Return New DataTable
        End Try
    End Function

    ''' <summary>
    ''' Runs one procedure request: Message is the connect string of the family's database, Work
    ''' makes the answer, sent as Reply's ObjectToProcess; the client gets the error otherwise.
    ''' </summary>
    Private Sub AnswerProcedureRequest(ByVal Family As String, ByVal obj As Object, ByVal Handler As String, ByVal Reply As String, ByVal Work As Func(Of IDbConnection, CRSimpleMessage, Object))
        Dim vSimpleMessage As CRSimpleMessage
        Dim vConnection As IDbConnection = Nothing

        If ExpectSimpleMessage(obj, Handler) = False Then Exit Sub

        Try
            vSimpleMessage = CType(obj, CRSimpleMessage)
            vConnection = OpenProcedureConnection(Family, vSimpleMessage.Message)
            SendDesignerAnswer(Reply, Work(vConnection, vSimpleMessage))
        Catch obException As System.Exception
            CRServer_SendError(FormatEx(obException), 0, Handler, "b. Attempting the " & Family & " stored procedure request", Reply)
        Finally
            If (vConnection IsNot Nothing) Then vConnection.Dispose()
        End Try
    End Sub

    Private Sub ProcessRequestProcedures(ByVal Family As String, ByVal obj As Object)
        AnswerProcedureRequest(Family, obj, "ProcessRequestProcedures", "PROCESSREQUEST" & Family & "PROCEDURES", Function(c, m) ProcedureList(Family, c))
    End Sub

    ''' <summary>UDF1 is the schema, UDF2 the procedure.</summary>
    Private Sub ProcessRequestProcedureParams(ByVal Family As String, ByVal obj As Object)
        AnswerProcedureRequest(Family, obj, "ProcessRequestProcedureParams", "PROCESSREQUEST" & Family & "PROCEDUREPARAMS", Function(c, m) ProcedureParameters(Family, c, m.UDF1, m.UDF2))
    End Sub

    ''' <summary>UDF1 is the schema ("*" for none), UDF2 the procedure; the answer is a String.</summary>
    Private Sub ProcessRequestProcedureCode(ByVal Family As String, ByVal obj As Object)
        AnswerProcedureRequest(Family, obj, "ProcessRequestProcedureCode", "PROCESSGET" & Family & "PROCEDURECODE", Function(c, m) ProcedureCode(Family, c, m.UDF1, m.UDF2))
    End Sub

    Private Sub ProcessCreateProcedure(ByVal Family As String, ByVal obj As Object)
        AnswerProcedureRequest(Family, obj, "ProcessCreateProcedure", "PROCESSCREATE" & Family & "PROCEDURE", Function(c, m) CreateProcedure(Family, c, m))
    End Sub

End Class
