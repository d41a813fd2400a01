Option Strict Off

Imports System.Data
Imports System.Data.Odbc
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Wraps ODBC access for the server, with the same members as CROLEDBHelper. Failures never
''' propagate; they set ErrorCode to -1 and store the exception text in ErrorMessage.
''' </summary>
Public Class CRODBCHelper

    Private m_DSNDataTable As DataTable
    Private m_TablesDataTable As DataTable
    Private m_TableSchemaDataTable As DataTable
    Private m_ConnectString As String
    '
    ' Variables to report errors
    '
    Private m_NativeError As Integer = 0
    Private m_ErrorMessage As String

    Public Sub New()

        MyBase.New()

        m_DSNDataTable = New DataTable("DSNList")
        ' Column 0 is the data source name, which the client lists.
        m_DSNDataTable.Columns.Add(New DataColumn("DSN"))
        m_DSNDataTable.Columns.Add(New DataColumn("DRIVER"))

    End Sub 'New

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = m_ErrorMessage
        End Get
    End Property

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

    Public ReadOnly Property DSNDataTable() As DataTable
        Get
            DSNDataTable = m_DSNDataTable
        End Get
    End Property

    Public ReadOnly Property TablesDataTable() As DataTable
        Get
            TablesDataTable = m_TablesDataTable
        End Get
    End Property

    ''' <summary>
    ''' Lists the user and system data sources: from the registry on Windows, from the odbc.ini
    ''' files of unixODBC elsewhere.
    ''' </summary>
    Public Function BuildDSNDataTable() As Boolean

        Dim okRet As Boolean = True

        m_NativeError = 0

        Try

            m_DSNDataTable.Clear()

            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                AddRegistryDSNs(Registry.CurrentUser)
                AddRegistryDSNs(Registry.LocalMachine)
            Else
                If Environment.GetEnvironmentVariable("ODBCINI") <> "" Then
                    AddIniDSNs(Environment.GetEnvironmentVariable("ODBCINI"))
                End If
                AddIniDSNs(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".odbc.ini"))
                AddIniDSNs("/etc/odbc.ini")
            End If

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1
            okRet = False

        End Try

        BuildDSNDataTable = okRet

    End Function 'BuildDSNDataTable

    Private Sub AddRegistryDSNs(ByVal Root As RegistryKey)

        Dim key As RegistryKey = Root.OpenSubKey("Software\ODBC\ODBC.INI\ODBC Data Sources", False)

        If key Is Nothing Then Exit Sub
        For Each Name As String In key.GetValueNames()
            AddDSN(Name, CStr(key.GetValue(Name)))
        Next
        key.Close()

    End Sub

    Private Sub AddIniDSNs(ByVal FileName As String)

        Dim Section As String = ""
        Dim Driver As String = ""

        If Not File.Exists(FileName) Then Exit Sub
        ' Each [section] but [ODBC] is a data source; its Driver line names the driver.
        For Each Line As String In File.ReadAllLines(FileName)
            Line = Line.Trim
            If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                If Section <> "" Then AddDSN(Section, Driver)
                Section = Line.Substring(1, Line.Length - 2).Trim
                Driver = ""
                If Section.ToUpper = "ODBC" Then Section = ""
            ElseIf Section <> "" AndAlso Line.ToUpper.StartsWith("DRIVER") AndAlso Line.IndexOf("=") > 0 Then
                Driver = Line.Substring(Line.IndexOf("=") + 1).Trim
            End If
        Next
        If Section <> "" Then AddDSN(Section, Driver)

    End Sub

    Private Sub AddDSN(ByVal Name As String, ByVal Driver As String)

        ' A name listed in more than one place is shown once.
        For Each row As DataRow In m_DSNDataTable.Rows
            If String.Compare(CStr(row("DSN")), Name, True) = 0 Then Exit Sub
        Next
        m_DSNDataTable.Rows.Add(New Object() {Name, Driver})

    End Sub

    Public Function BuildTablesDataTable(ByVal ConnectStr As String) As Boolean

        m_ConnectString = ConnectStr

        BuildTablesDataTable = BuildTablesDataTable()

    End Function

    ''' <summary>
    ''' Lists every table the source exposes into TablesDataTable: catalog, schema and name are
    ''' columns 0 to 2.
    ''' </summary>
    Public Function BuildTablesDataTable() As Boolean

        Dim l_Connection As OdbcConnection = Nothing

        BuildTablesDataTable = True

        Try

            l_Connection = New OdbcConnection(m_ConnectString)
            l_Connection.Open()

            Try
                m_TablesDataTable = l_Connection.GetSchema("Tables")
            Catch ex As ArgumentNullException
                ' Mono's ODBC provider has no schema collections; the standard catalog view gives
                ' the same first three columns.
                m_TablesDataTable = New DataTable("Tables")
                Dim l_Adapter As New OdbcDataAdapter("SELECT TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, TABLE_TYPE FROM INFORMATION_SCHEMA.TABLES", l_Connection)
                l_Adapter.Fill(m_TablesDataTable)
            End Try

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1
            BuildTablesDataTable = False

        Finally

            If Not l_Connection Is Nothing Then l_Connection.Close()

        End Try

    End Function 'BuildTablesDataTable

    ''' <summary>
    ''' One row per column of the named table (the reader's schema table), or Nothing on failure.
    ''' </summary>
    Public Function GetTableSchema(ByVal ConnString As String, ByVal sTableName As String) As DataTable

        Dim objConnection As OdbcConnection = Nothing
        Dim objCommand As OdbcCommand
        Dim objReader As OdbcDataReader

        m_ConnectString = ConnString
        m_TableSchemaDataTable = Nothing

        Try

            objConnection = New OdbcConnection(m_ConnectString)
            objConnection.Open()

            ' The name is appended as given, as in CROLEDBHelper.BuildTableSchema.
            objCommand = New OdbcCommand("SELECT * FROM " & sTableName, objConnection)

            objReader = objCommand.ExecuteReader(CommandBehavior.SchemaOnly Or CommandBehavior.KeyInfo)
            m_TableSchemaDataTable = objReader.GetSchemaTable()
            objReader.Close()

        Catch ex As Exception

            m_ErrorMessage = ex.Message
            m_NativeError = -1
            m_TableSchemaDataTable = Nothing

        Finally

            If Not objConnection Is Nothing Then objConnection.Close()

        End Try

        Return m_TableSchemaDataTable

    End Function 'GetTableSchema

    ''' <summary>
    ''' Runs one statement on its own connection. True means ExecuteNonQuery returned without an
    ''' exception; otherwise ErrMsg holds the message.
    ''' </summary>
    Public Function RunDDL(ByVal ConnectString As String, ByVal Query As String, ByRef ErrMsg As String) As Boolean

        Dim l_objConnection As OdbcConnection = Nothing
        Dim l_ReturnValue As Boolean = True

        ErrMsg = ""

        Try

            l_objConnection = New OdbcConnection(ConnectString)
            l_objConnection.Open()

            Dim l_objCommand As New OdbcCommand(Query, l_objConnection)
            l_objCommand.ExecuteNonQuery()

        Catch ex As Exception

            l_ReturnValue = False
            ErrMsg = ex.Message
            If Not ex.InnerException Is Nothing Then
                ErrMsg = ErrMsg & vbCrLf & " [" & ex.InnerException.Message & "]"
            End If
            m_ErrorMessage = ex.Message
            m_NativeError = -1

        Finally

            Try
                If Not l_objConnection Is Nothing Then l_objConnection.Close()
            Catch
            End Try

        End Try

        Return l_ReturnValue

    End Function 'RunDDL

End Class 'CRODBCHelper
