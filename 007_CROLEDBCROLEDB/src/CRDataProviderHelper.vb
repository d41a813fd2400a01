' Wraps simple database calls behind one object that holds a connect string, a SQL statement and a
' provider type, set through the constructors, the properties or the overloads that take them as
' arguments. BuildTablesDataTable only test-opens a SqlClient connection, BuildTableSchema reads
' column metadata through OLE DB, and GetDataTable fills a table through SqlClient. The one stored
' connect string must therefore suit whichever of those libraries the called method uses. Caught
' failures are reported by returning False or Nothing and by recording ErrorMessage, with
' ErrorCode set to -1.
Option Strict Off

Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Class CRDataProviderHelper

    Private m_TablesDataTable As DataTable
    Private m_TableSchemaDataTable As DataTable
    Private m_ConnectString As String
    ''' <summary>
    ''' Defaults to MSSQL, the enum's zero value, until ProviderType is set or
    ''' BuildTablesDataTable(ConnectStr, ProvType) stores a value.
    ''' </summary>
    Private m_ProviderType As SupportedProviderTypes
    '
    ' Variables to report errors
    '
    Private m_NativeError As Integer

    Private m_ErrorMessage As String

    '
    ' Variables used locally
    '
    Private m_SqlStatement As String

    '
    ' Supported provider types
    '
    Enum SupportedProviderTypes
        MSSQL = 0
        ORCL = 1
    End Enum

    Public Sub New(ByVal ConnString As String)
        
        MyBase.New()

        m_ConnectString = ConnString

        m_NativeError = 0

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
    ''' Only this constructor sets the SQL statement; with the other constructors, SQLStatement must
    ''' be assigned before GetDataTable is called.
    ''' </summary>
    Public Sub New(ByVal ConnString As String, ByVal SQLStatement As String)

        MyBase.New()

        m_ConnectString = ConnString

        m_SqlStatement = SQLStatement

        m_NativeError = 0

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
    ''' Leaves the connect string and SQL statement Nothing, so ConnectString and SQLStatement, or
    ''' the overloads taking a connect string, must supply them before any database call.
    ''' </summary>
    Public Sub New()
        
        MyBase.New()

        m_NativeError = 0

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
            ' Only InitializeTables, run from the constructors, resets this to 0; a later
            ' successful call leaves a -1 from an earlier failure in place, so check the Boolean
            ' or Nothing result of each call instead.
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

    Public Property SQLStatement() As String
        Get
            SQLStatement = m_SqlStatement
        End Get
        Set(ByVal Value As String)
            m_SqlStatement = Value
        End Set
    End Property

    Public Property ProviderType() As SupportedProviderTypes
        Get
            ProviderType = m_ProviderType
        End Get
        Set(ByVal Value As SupportedProviderTypes)
            m_ProviderType = Value
        End Set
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
    ' This method resets the error code.
    '
    Private Sub InitializeTables()

        m_NativeError = 0

    End Sub 'InitializeTables

    ''' <summary>
    ''' Both arguments are written to the fields, so they stay in effect for later calls to the
    ''' parameterless overloads.
    ''' </summary>
    Public Function BuildTablesDataTable(ByVal ConnectStr As String, ByVal ProvType As SupportedProviderTypes) As Boolean

        m_ConnectString = ConnectStr
        m_ProviderType = ProvType

        BuildTablesDataTable = BuildTablesDataTable()

    End Function

    ''' <summary>
    ''' For MSSQL this opens and immediately closes a connection to prove the connect string works,
    ''' and it does not fill m_TablesDataTable; for ORCL no work is done and the result is True.
    ''' </summary>
    Public Function BuildTablesDataTable() As Boolean

        Dim l_SqlConn As SqlConnection

        BuildTablesDataTable = True

        Try

            If (m_ProviderType = SupportedProviderTypes.MSSQL) Then

                l_SqlConn = New SqlConnection

                l_SqlConn.ConnectionString = m_ConnectString

                l_SqlConn.Open()
                l_SqlConn.Close()

            End If

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1
            BuildTablesDataTable = False

        Finally
        End Try

    End Function

    ''' <summary>
    ''' On failure this returns Nothing, while m_TableSchemaDataTable may still hold the schema from
    ''' an earlier successful call, which TableSchema would still expose.
    ''' </summary>
    Public Function BuildTableSchema(ByVal ConnString As String, ByVal TableName As String) As DataTable

        m_ConnectString = ConnString

        If BuildTableSchema(TableName) Then
            BuildTableSchema = m_TableSchemaDataTable
        Else
            BuildTableSchema = Nothing
        End If

    End Function

    Public Function BuildTableSchema(ByVal sTableName As String) As Boolean

        Dim l_SqlConnection As OleDbConnection
        Dim l_SqlCommand As OleDbCommand
        Dim l_Reader As OleDbDataReader
        Dim l_SqlStatement As String

        BuildTableSchema = True

        Try

            ' The table name is appended verbatim, e.g. "Orders" gives "SELECT * FROM Orders", so
            ' any quoting the provider needs must already be in sTableName.
            l_SqlStatement = "SELECT * FROM "
            l_SqlStatement &= sTableName
            l_SqlConnection = New OleDbConnection(m_ConnectString)
            l_SqlConnection.Open()

            l_SqlCommand = New OleDbCommand
            l_SqlCommand.Connection = l_SqlConnection
            l_SqlCommand.CommandText = l_SqlStatement

            ' SchemaOnly asks for column information without fetching rows; GetSchemaTable then
            ' returns one row per result column describing its name, type and size.
            l_Reader = l_SqlCommand.ExecuteReader(CommandBehavior.SchemaOnly)

            m_TableSchemaDataTable = l_Reader.GetSchemaTable()

            l_Reader.Close()
            l_SqlConnection.Close()

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1
            BuildTableSchema = False

        Finally

            ' The reader and connection are closed again here to cover the failure path; each
            ' close sits in its own Try so that an error, including one from an object never
            ' created because an earlier step threw, cannot replace the returned result.
            Try
                l_Reader.Close()
            Catch ex As Exception
            End Try

            Try
                l_SqlConnection.Close()
            Catch ex As Exception
            End Try

        End Try

    End Function

    Public Function GetDataTable() As DataTable

        Dim l_ConnectString As String
        Dim l_SqlStatement As String
        Dim l_Adapter As SqlDataAdapter
        Dim dt As DataTable = Nothing

        Try

            '
            ' Store the connect string and sql statement locally for performance
            '
            l_ConnectString = m_ConnectString
            l_SqlStatement = m_SqlStatement
            ' The adapter opens and closes its own connection inside Fill, so nothing here needs
            ' closing.
            l_Adapter = New SqlDataAdapter(l_SqlStatement, l_ConnectString)

            ' Filled rows stay in the Added state rather than Unchanged, so the table reports
            ' every row as a pending insert.
            l_Adapter.AcceptChangesDuringFill = False

            dt = New DataTable
            l_Adapter.Fill(dt)

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1
            dt = Nothing

        Finally

            Try

                l_Adapter = Nothing

            Catch ex As Exception

            End Try

        End Try

        GetDataTable = dt

    End Function

End Class
