' Reads OLE DB metadata and data: it lists the OLE DB providers registered on the machine by
' scanning the class keys under HKEY_CLASSES_ROOT\CLSID, lists a database's tables, reads a
' table's column schema, runs commands that return no rows, and fills a table from a stored SQL
' statement. The constructor must run InitializeTables first, because ProviderTable clears and
' refills the three-column provider table it creates. To fill that table, BuildDSNDataTable calls
' SearchKeys once per class key, and each call yields at most one row. The connect string, the SQL
' statement and the last schema or table list live in fields shared across calls. Caught failures
' are recorded in ErrorMessage and ErrorCode rather than thrown.
Option Strict Off

Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Win32

Public Class CROLEDBHelper

    ''' <summary>
    ''' Created once by InitializeTables with the OLEDB_PROVIDER, PROGID and
    ''' VERSION_INDEPENDENT_PROGID columns that SearchKeys fills; its rows are rebuilt on every
    ''' ProviderTable read.
    ''' </summary>
    Private m_ProvidersDataTable As DataTable
    Private m_TablesDataTable As DataTable
    Private m_TableSchemaDataTable As DataTable
    Private m_ConnectString As String
    Private m_SqlStatement As String
    Private m_NumRows As Long
    '
    ' Variables to report errors
    '
    Private m_NativeError As Integer = 0
    Private m_ErrorMessage As String

    Public Sub New()
        
        MyBase.New()

        Try

            '
            ' Initialize the necessary data tables
            '
            InitializeTables()

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1

        End Try

    End Sub 'New

    ''' <summary>
    ''' InitializeTables runs before the fields are set; SqlStatement is what GetDataTable later
    ''' runs.
    ''' </summary>
    Public Sub New(ByVal ConnString As String, ByVal SqlStatement As String, ByVal NumRows As Long)
        
        MyBase.New()

        Try

            '
            ' Initialize the necessary data tables
            '
            InitializeTables()

            '
            ' Set the member variables
            '
            m_ConnectString = ConnString
            m_SqlStatement = SqlStatement
            m_NumRows = NumRows

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1

        End Try

    End Sub 'New

    '
    ' Read-only property containing the last encountered error message
    '
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = m_ErrorMessage
        End Get
    End Property

    '
    ' Read-only property containing the last encountered native error code
    '
    Public ReadOnly Property ErrorCode() As Integer
        Get
            ErrorCode = m_NativeError
        End Get
    End Property

    Public Property ConnectString() As String
        Get
            ConnectString = m_ConnectString
        End Get
        Set(ByVal Value As String)
            m_ConnectString = Value
        End Set
    End Property

    ''' <summary>
    ''' Each read resets ErrorCode, empties the rows and rescans the registry, so repeated reads
    ''' each cost a full scan. BuildDSNDataTable's False result is not checked: it catches its own
    ''' errors, so the table comes back holding whatever rows were added before the failure. Only an
    ''' exception escaping here sets the table to Nothing; after that, Clear fails on every later
    ''' read and the property keeps returning Nothing.
    ''' </summary>
    Public ReadOnly Property ProviderTable() As DataTable
        Get
           
            m_NativeError = 0

            Try

                m_ProvidersDataTable.Clear()
                BuildDSNDataTable()

            Catch ex As Exception

                m_ErrorMessage = ex.Message
                m_NativeError = -1
                m_ProvidersDataTable = Nothing

            End Try

            ProviderTable = m_ProvidersDataTable

        End Get

    End Property

    Public ReadOnly Property TablesDataTable() As DataTable
        Get
           
            TablesDataTable = m_TablesDataTable

        End Get
    End Property

    Public ReadOnly Property TableSchema() As DataTable
        Get
            
            TableSchema = m_TableSchemaDataTable

        End Get
    End Property

    '
    ' This method is used to initialize and setup the data table
    ' used in reading the registry.
    '
    Private Sub InitializeTables()

        m_NativeError = 0

        Try

            '
            ' Initialize the Provider data table
            '
            m_ProvidersDataTable = New DataTable("ProvidersList")
            m_ProvidersDataTable.Columns.Add(New DataColumn("OLEDB_PROVIDER"))
            m_ProvidersDataTable.Columns.Add(New DataColumn("PROGID"))
            m_ProvidersDataTable.Columns.Add(New DataColumn("VERSION_INDEPENDENT_PROGID"))

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1

        End Try

    End Sub 'InitializeTables

    ''' <summary>
    ''' Walks the subkeys of HKEY_CLASSES_ROOT\CLSID, opened read-only, passing each to SearchKeys
    ''' and adding the rows it returns; ProvCount starts at -1, so after three added rows it is 2.
    ''' </summary>
    Public Function BuildDSNDataTable() As Boolean

        Dim i As Integer
        Dim CLSIDKey As RegistryKey
        Dim CLSIDKeys() As String
        Dim KeyName As Object
        Dim okRet As Boolean = True
        Dim dr As DataRow
        Dim ProvCount As Short = -1

        m_NativeError = 0

        Try

            CLSIDKey = Registry.ClassesRoot.OpenSubKey("CLSID", False)

            CLSIDKeys = CLSIDKey.GetSubKeyNames()

            For i = 0 To CLSIDKeys.Length - 1

                ' KeyName is typed Object, so with Option Strict Off the SearchKeys argument
                ' conversion and the Close call are resolved at run time; OpenSubKey gives Nothing
                ' for a key it cannot open.
                KeyName = CLSIDKey.OpenSubKey(CLSIDKeys(i), False)

                dr = SearchKeys(KeyName)

                If (Not KeyName Is Nothing) Then
                    KeyName.Close()
                End If

                If (Not dr Is Nothing) Then

                    ProvCount = ProvCount + 1
                    m_ProvidersDataTable.Rows.Add(dr)

                End If

            Next

        Catch ex As Exception

            ' Any exception that reaches here, such as one from a registry key that cannot be
            ' read, ends the whole scan; rows already added stay in the table.
            m_ErrorMessage = ex.Message
            m_NativeError = -1
            okRet = False

        Finally

            If (Not CLSIDKey Is Nothing) Then
                CLSIDKey.Close()
            End If

        End Try

        BuildDSNDataTable = okRet

    End Function 'BuildDSNDataTable

    ''' <summary>
    ''' Returns a new row of the provider table, not yet added to it, when the class key has an OLE
    ''' DB Provider subkey, and Nothing otherwise; the caller adds it. The name of the first value
    ''' under OLE DB Provider is used as the value name read from the ProgID,
    ''' VersionIndependentProgID and OLE DB Provider subkeys alike.
    ''' </summary>
    Public Function SearchKeys(ByVal key As RegistryKey) As DataRow

        ' Every call resets the code, so during a scan a failure recorded for one key is cleared
        ' by the next key's call.
        m_NativeError = 0

        Dim l_drProvider As DataRow
        Dim l_strProvider As String
        Dim DSNKey As RegistryKey
        Dim l_strProgID As String
        Dim l_strIndepProgID As String

        Try

            Dim keyNames As String()

            DSNKey = key.OpenSubKey("OLE DB Provider")

            If Not DSNKey Is Nothing Then

                l_drProvider = m_ProvidersDataTable.NewRow()

                keyNames = DSNKey.GetValueNames()

                ' Each read is in its own Try, so a missing subkey or value leaves only that
                ' string unset; if OLE DB Provider has no values, keyNames(0) throws in all three,
                ' and the row is still returned with all three strings Nothing.
                Try

                    Using progKey As RegistryKey = key.OpenSubKey("ProgID", False)
                        l_strProgID = CStr(progKey.GetValue(keyNames(0)))
                    End Using

                Catch exFirst As Exception
                End Try

                Try

                    Using indepKey As RegistryKey = key.OpenSubKey("VersionIndependentProgID", False)
                        l_strIndepProgID = CStr(indepKey.GetValue(keyNames(0)))
                    End Using

                Catch exFirst As Exception
                End Try

                Try

                    Using provKey As RegistryKey = key.OpenSubKey("OLE DB Provider", False)
                        l_strProvider = CStr(provKey.GetValue(keyNames(0)))
                    End Using

                Catch exFist As Exception
                End Try

                l_drProvider("PROGID") = l_strProgID
                l_drProvider("VERSION_INDEPENDENT_PROGID") = l_strIndepProgID
                l_drProvider("OLEDB_PROVIDER") = l_strProvider

            End If

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1
            l_drProvider = Nothing

        Finally

            ' Only DSNKey needs closing here, because the three Using blocks close the keys they
            ' open.
            If (Not DSNKey Is Nothing) Then
                DSNKey.Close()
            End If

        End Try

        Return l_drProvider

    End Function 'SearchKeys

    Public Function BuildTablesDataTable(ByVal ConnectStr As String) As Boolean

        m_ConnectString = ConnectStr

        BuildTablesDataTable = BuildTablesDataTable()

    End Function

    ''' <summary>
    ''' Opens a connection and reads the Tables schema rowset; the four Nothing restrictions
    ''' (catalog, schema, table name, table type) filter nothing, so every table the provider
    ''' reports is returned.
    ''' </summary>
    Public Function BuildTablesDataTable() As Boolean

        Dim l_Connection As OleDbConnection

        BuildTablesDataTable = True

        Try

            l_Connection = New OleDbConnection

            l_Connection.ConnectionString = m_ConnectString

            l_Connection.Open()

            '
            ' Get the Tables from OLEDB
            '
            m_TablesDataTable = l_Connection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, Nothing})

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1
            BuildTablesDataTable = False

        Finally

            ' Runs on success too, so the connection is closed after the schema is read; a failed
            ' read leaves m_TablesDataTable as it was.
            l_Connection.Close()

        End Try

    End Function 'BuildTablesDataTable

    ''' <summary>
    ''' Returns the schema of the named table, or Nothing when this build fails; the reason is in
    ''' ErrorMessage.
    ''' </summary>
    Public Function BuildTableSchema(ByVal ConnString As String, ByVal TableName As String) As DataTable

        m_ConnectString = ConnString

        If BuildTableSchema(TableName) Then
            BuildTableSchema = m_TableSchemaDataTable
        Else
            BuildTableSchema = Nothing
        End If

    End Function 'BuildTableSchema

    ''' <summary>
    ''' Same steps as the schema read in CRDataProviderHelper: the table name is appended verbatim
    ''' to SELECT * FROM, SchemaOnly fetches no rows, and GetSchemaTable yields one row per column.
    ''' </summary>
    Public Function BuildTableSchema(ByVal sTableName As String) As Boolean

        Dim objConnection As OleDbConnection
        Dim objCommand As OleDbCommand
        Dim objReader As OleDbDataReader
        Dim sSQL As String

        BuildTableSchema = True

        Try

            sSQL = "SELECT * FROM "
            sSQL &= sTableName
            objConnection = New OleDbConnection(m_ConnectString)
            objConnection.Open()

            objCommand = New OleDbCommand
            objCommand.Connection = objConnection
            objCommand.CommandText = sSQL

            objReader = objCommand.ExecuteReader(CommandBehavior.SchemaOnly)

            m_TableSchemaDataTable = objReader.GetSchemaTable()

            objReader.Close()
            objConnection.Close()

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1
            BuildTableSchema = False

        Finally

            ' Closing again covers the failure path; the inner Try blocks keep an error from an
            ' object never created, because Open or ExecuteReader threw, from replacing the
            ' result.
            Try
                objReader.Close()
            Catch ex As Exception
                '
                ' Do nothing
                '
            End Try

            Try
                objConnection.Close()
            Catch ex As Exception
                '
                ' Do Nothing
                '
            End Try

        End Try

    End Function 'BuildTableSchema

    ''' <summary>
    ''' Uses its own connect string, not the stored one, and returns only success or failure. ErrMsg
    ''' gets the full detail while ErrorMessage gets only ex.Message: for message X with inner
    ''' message Y, ErrMsg becomes X, CR LF, " [Y]", two CR LF pairs and then the stack trace.
    ''' </summary>
    Public Function RunDDL(ByVal ConnectString As String, ByVal Query As String, ByRef ErrMsg As String) As Boolean

        Dim l_objConnection As OleDbConnection
        Dim l_objCommand As OleDbCommand
        Dim l_intNumRowsAffected As Integer
        Dim l_ReturnValue As Boolean

        ' A local CR LF string that shadows the Visual Basic vbCrLf constant with the same value.
        Dim vbCrLf As String = ChrW(13) & ChrW(10)

        ErrMsg = ""
        l_ReturnValue = True

        Try

            l_objConnection = New OleDbConnection(ConnectString)
            l_objConnection.Open()

            l_objCommand = New OleDbCommand(Query, l_objConnection)
            l_intNumRowsAffected = l_objCommand.ExecuteNonQuery()

        Catch ex As Exception

            l_ReturnValue = False

            If (Not ex Is Nothing) Then

                If (Not ex.Message Is Nothing) Then
                    ErrMsg = ex.Message
                End If

                If (Not ex.InnerException Is Nothing) Then
                    ErrMsg = ErrMsg & vbCrLf & " [" & ex.InnerException.Message & "]"
                End If

                If (Not ex.StackTrace Is Nothing) Then
                    ErrMsg = ErrMsg & vbCrLf & vbCrLf & ex.StackTrace
                End If

            End If

            m_ErrorMessage = ex.Message
            m_NativeError = -1

        Finally

            ' Setting the command to Nothing only drops the reference; the connection close below
            ' is guarded so that a close failure is ignored and the result stands.
            If (Not l_objCommand Is Nothing) Then
                l_objCommand = Nothing
            End If

            Try

                If (Not l_objConnection Is Nothing) Then
                    l_objConnection.Close()
                End If

            Catch ex As Exception
                '
                ' Do Nothing
                '
            Finally
                l_objConnection = Nothing
            End Try

        End Try

        Return l_ReturnValue

    End Function 'RunDDL

    ''' <summary>
    ''' Same pattern as the SqlClient version in CRDataProviderHelper, but through an
    ''' OleDbDataAdapter, which opens and closes its own connection during Fill; the result is
    ''' Nothing on failure.
    ''' </summary>
    Public Function GetDataTable() As DataTable

        Dim l_strConnectString As String
        Dim l_strSqlStatement As String
        Dim l_objDataAdapter As OleDbDataAdapter
        Dim l_objDataTable As DataTable = Nothing

        Try

            '
            ' Store the connect string and sql statement locally for performance
            '
            l_strConnectString = m_ConnectString
            l_strSqlStatement = m_SqlStatement
            l_objDataAdapter = New OleDbDataAdapter(l_strSqlStatement, l_strConnectString)

            ' Rows stay in the Added state rather than Unchanged after the fill.
            l_objDataAdapter.AcceptChangesDuringFill = False

            l_objDataTable = New DataTable
            l_objDataAdapter.Fill(l_objDataTable)

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1
            l_objDataTable = Nothing

        Finally

            Try

                l_objDataAdapter = Nothing

            Catch ex As Exception

            End Try

        End Try

        GetDataTable = l_objDataTable

    End Function 'GetDataTable

End Class 'CROLEDBHelper
