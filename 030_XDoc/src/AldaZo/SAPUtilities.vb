' Wraps a single ERPConnect R/3 connection and lets callers browse and describe four kinds of SAP
' objects: RFC function modules, ABAP queries, BW cubes and tables. Each object's metadata is
' turned into two shared structures. One is a selection-parameter collection, exposed as
' Parameters and, for functions, FunctionImports. The other is a column layout, exposed as
' ColumnLayout. The usual call order is: construct with connection settings, call Connect,
' optionally browse a catalog with one of the Get...List methods, then call an Initialize...
' method or GetSAPTableStructure, then fill values with SetParameterValue and, for functions, call
' RunFunction, which exposes the first result table through FunctionResult. The connection and the
' active function, cube and query handles are fields shared by all these calls and released by
' CleanUp, while long steps report progress through the UpdateStatus event.
Imports System.Data
Imports ERPConnect
Imports ERPConnect.BW

Namespace AldaZo

    Public Class SAPUtilities

#Region " Class Level Declarations "

        ''' <summary>
        ''' Picks which of a parameter's two stored values GetParameterValue converts and returns:
        ''' One reads Value1, Two reads Value2.
        ''' </summary>
        Public Enum ParameterValues
            One = 0
            Two = 1
        End Enum
        ''' <summary>
        ''' Kept only through the ObjectType property; no method in this class branches on it.
        ''' </summary>
        Public Enum SAPObjectTypes
            BAPI
            QUERY
            BW
            TABLE
        End Enum
        ''' <summary>
        ''' GetQueryList sends Global as "G" and Standard as an empty string in the WORKSPACE
        ''' export, while InitializeQuery maps them to the library's GlobalArea and StandardArea
        ''' values.
        ''' </summary>
        Public Enum SAPWorkspaces
            [Global]
            Standard
        End Enum

        ''' <summary>
        ''' Settings supplied by the constructor and read by Connect; Connect also writes empty
        ''' strings back into its null proxy fields, so the caller's object is changed.
        ''' </summary>
        Private m_SAPConn As SAPConnection
        ''' <summary>
        ''' Set by Connect and cleared by CleanUp; the three Get...List methods check it, but the
        ''' Initialize methods and GetSAPTableStructure use con directly without checking it.
        ''' </summary>
        Private m_IsConnected As Boolean
        Private m_ObjectType As SAPObjectTypes
        'Connection to a R/3 system
        Private con As R3Connection = Nothing
        ''' <summary>
        ''' Function handle created by InitializeFunction and kept for RunFunction and
        ''' DoesFunctionExportExist; the list methods declare a local variable with the same name,
        ''' so they never replace or dispose this handle.
        ''' </summary>
        Private func As RFCFunction
        ''' <summary>
        ''' Set by InitializeCube; CleanUp only drops the reference and does not dispose it.
        ''' </summary>
        Private cube As BWCube
        ''' <summary>
        ''' Set by InitializeQuery; CleanUp only drops the reference and does not dispose it.
        ''' </summary>
        Private query As ERPConnect.Queries.Query
        ''' <summary>
        ''' Lives only for the duration of GetSAPTableStructure, whose Finally block sets it back to
        ''' Nothing.
        ''' </summary>
        Private table As ERPConnect.Utils.ReadTable
        Private m_FunctionName As String
        Private m_CubeName As String
        Private m_QueryName As String
        Private m_QueryWorkspace As SAPWorkspaces
        Private m_QueryUserGroup As String
        ''' <summary>
        ''' Written both by InitializeFunction (from the name of its first table) and by
        ''' GetSAPTableStructure; InitializeQuery and InitializeCube leave it unchanged.
        ''' </summary>
        Private m_TableName As String
        ''' <summary>
        ''' Parameters of the current object, replaced by every Initialize method and by
        ''' GetSAPTableStructure. For functions it holds the function's Exports, the values that
        ''' RunFunction sends into SAP.
        ''' </summary>
        Private m_Parameters As SAPSelectionParameterCollection
        ''' <summary>
        ''' Filled only by InitializeFunction from the function's Imports; the query, cube and table
        ''' initializers do not reset it, so it can still describe an earlier function.
        ''' </summary>
        Private m_Imports As SAPSelectionParameterCollection
        ''' <summary>
        ''' Column layout of the current object, replaced by each initializer; GetSAPTableStructure
        ''' resets it to empty and returns its layout separately.
        ''' </summary>
        Private m_Columns As CRFs.CRStructure.CRFileStructure
        ''' <summary>
        ''' Nothing in this class fills this; it holds only what a caller assigns through
        ''' QueryResult.
        ''' </summary>
        Private m_DataTable As DataTable
        ''' <summary>
        ''' Set by RunFunction to the function's first table, or by a caller through FunctionResult.
        ''' </summary>
        Private m_RFCTable As RFCTable
        Private m_TableLoadingFlag As Boolean
        ''' <summary>
        ''' Progress notification with a message and a percentage; the values raised here are 0, 20,
        ''' 40, 50, 60, 80 and 90, and an empty message with 0 clears the status.
        ''' </summary>
        Public Event UpdateStatus(ByVal msg As String, ByVal pct As Integer)

#End Region

#Region " Public Properties and Methods "

        ''' <summary>
        ''' Only stores the settings and does not connect. The collections start empty, so
        ''' Parameters, FunctionImports and ColumnLayout return objects rather than Nothing before
        ''' any initializer runs. m_IsConnected starts False and ObjectType starts as BAPI, the
        ''' enum's zero member.
        ''' </summary>
        Public Sub New(ByVal conn As SAPConnection)
            MyBase.New()
            m_SAPConn = conn
            con = Nothing
            func = Nothing
            cube = Nothing
            query = Nothing
            m_FunctionName = ""
            m_CubeName = ""
            m_QueryName = ""
            m_QueryUserGroup = ""
            m_QueryWorkspace = SAPWorkspaces.[Global]
            m_TableName = ""
            m_Parameters = New SAPSelectionParameterCollection
            m_Imports = New SAPSelectionParameterCollection
            m_Columns = New CRFs.CRStructure.CRFileStructure
            m_TableLoadingFlag = False
            m_DataTable = Nothing
            m_RFCTable = Nothing
        End Sub

        Public ReadOnly Property IsConnected() As Boolean
            Get
                Return m_IsConnected
            End Get
        End Property

        ''' <summary>
        ''' Returns the live structure held in m_Columns. Each initializer assigns a new structure,
        ''' so a reference taken earlier keeps the old layout.
        ''' </summary>
        Public ReadOnly Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
            Get
                Return m_Columns
            End Get
        End Property

        ''' <summary>
        ''' A caller may replace the whole collection; the SetParameterValue overloads simply return
        ''' when it is Nothing.
        ''' </summary>
        Public Property Parameters() As SAPSelectionParameterCollection
            Get
                Return m_Parameters
            End Get
            Set(ByVal value As SAPSelectionParameterCollection)
                m_Parameters = value
            End Set
        End Property

        Public Property FunctionImports() As SAPSelectionParameterCollection
            Get
                Return m_Imports
            End Get
            Set(ByVal value As SAPSelectionParameterCollection)
                m_Imports = value
            End Set
        End Property

        ''' <summary>
        ''' Name of the first result table from InitializeFunction, or of the table passed to
        ''' GetSAPTableStructure.
        ''' </summary>
        Public ReadOnly Property TableName() As String
            Get
                Return m_TableName
            End Get
        End Property

        Public Property ObjectType() As SAPObjectTypes
            Get
                Return m_ObjectType
            End Get
            Set(ByVal value As SAPObjectTypes)
                m_ObjectType = value
            End Set
        End Property

        ''' <summary>
        ''' After a RunFunction call that returns True, this holds func.Tables(0); a call that
        ''' returns False leaves the earlier value in place.
        ''' </summary>
        Public Property FunctionResult() As RFCTable
            Get
                Return m_RFCTable
            End Get
            Set(ByVal value As RFCTable)
                m_RFCTable = value
            End Set
        End Property

        Public Property QueryResult() As DataTable
            Get
                Return m_DataTable
            End Get
            Set(ByVal value As DataTable)
                m_DataTable = value
            End Set
        End Property

        ''' <summary>
        ''' Marks the object disconnected before releasing anything. It disposes the function and
        ''' closes and disposes the connection, and only dereferences the cube and query. Each
        ''' handle is checked and then set to Nothing, so repeated calls do nothing more, and
        ''' parameters and layout are kept.
        ''' </summary>
        Public Sub CleanUp()
            m_IsConnected = False
            If func IsNot Nothing Then
                func.Dispose()
                func = Nothing
            End If
            If cube IsNot Nothing Then
                cube = Nothing
            End If
            If query IsNot Nothing Then
                query = Nothing
            End If
            If con IsNot Nothing Then
                con.Close()
                con.Dispose()
                con = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Any existing connection is closed and disposed first, so reconnecting does not leave the
        ''' old one open. m_IsConnected is set True before Open and reset to False in Catch, so the
        ''' return value reflects whether Open threw. Err is written only on failure or when it
        ''' arrives as Nothing, and if m_SAPConn is Nothing the method returns the previous
        ''' connected state unchanged.
        ''' </summary>
        Public Function Connect(ByRef Err As String) As Boolean
            Try
                If m_SAPConn IsNot Nothing Then
                    If con IsNot Nothing Then
                        con.Close()
                        con.Dispose()
                        con = Nothing
                    End If
                    m_IsConnected = True
                    ' A DIRECT connection opens with server, system number and client; any other
                    ' type opens through the HTTP URL with its timeout and optional proxy.
                    If m_SAPConn.ConnectionType = SAPConnection.SAPConnectionTypes.DIRECT Then
                        RaiseEvent UpdateStatus("Connecting to SAP...", 0)
                        con = New ERPConnect.R3Connection(m_SAPConn.Server, m_SAPConn.SystemNumber, m_SAPConn.Username, m_SAPConn.Password, m_SAPConn.Language, m_SAPConn.ClientID)
                        con.Open(False)
                    Else
                        RaiseEvent UpdateStatus("Connecting to SAP...", 0)
                        con = New ERPConnect.R3Connection(m_SAPConn.HttpURL, m_SAPConn.Username, m_SAPConn.Password, m_SAPConn.Language, m_SAPConn.ClientID)
                        con.HttpTimeout = m_SAPConn.HttpTimeout
                        ' Null proxy fields are replaced with empty strings on the shared settings
                        ' object so that the Trim calls below cannot fail on Nothing.
                        If m_SAPConn.HttpProxy Is Nothing Then m_SAPConn.HttpProxy = ""
                        If m_SAPConn.HttpProxyUsername Is Nothing Then m_SAPConn.HttpProxyUsername = ""
                        If m_SAPConn.HttpProxyPassword Is Nothing Then m_SAPConn.HttpProxyPassword = ""
                        ' The proxy user name and password are applied only when a proxy host is
                        ' given; blank credentials are not set on the connection.
                        If m_SAPConn.HttpProxy.Trim <> "" Then
                            con.HttpProxy = m_SAPConn.HttpProxy
                            If m_SAPConn.HttpProxyUsername.Trim <> "" Then con.HttpProxyUserName = m_SAPConn.HttpProxyUsername
                            If m_SAPConn.HttpProxyPassword.Trim <> "" Then con.HttpProxyPassword = m_SAPConn.HttpProxyPassword
                        End If
                        con.Open(False)
                    End If
                End If
            Catch ex As Exception
                m_IsConnected = False
                Err = ex.Message
            Finally
                ' Runs on success and on failure, so the status line is always cleared when
                ' connecting ends.
                RaiseEvent UpdateStatus("", 0)
            End Try
            If Err Is Nothing Then Err = ""
            Return m_IsConnected
        End Function

        ''' <summary>
        ''' Names are matched after trimming and upper-casing both sides, so " matnr " finds
        ''' "MATNR". Only the first match is updated and an unknown name is ignored without error.
        ''' This overload keeps the parameter's existing Operator and Sign.
        ''' </summary>
        Public Sub SetParameterValue(ByVal ParameterName As String, ByVal Value1 As Object, ByVal Value2 As Object)
            Dim p As SAPSelectionParameter
            If m_Parameters Is Nothing Then Exit Sub
            For Each p In m_Parameters
                If p.Name IsNot Nothing AndAlso ParameterName IsNot Nothing AndAlso p.Name.Trim.ToUpper = ParameterName.Trim.ToUpper Then
                    p.Value1 = Value1
                    p.Value2 = Value2
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same matching as the two-value overload, but also sets the comparison operator; the
        ''' parameter's Sign is kept.
        ''' </summary>
        Public Sub SetParameterValue(ByVal ParameterName As String, ByVal Oper As SAPSelectionParameter.SAPSelectionParameterOperators, ByVal Value1 As Object, ByVal Value2 As Object)
            Dim p As SAPSelectionParameter
            If m_Parameters Is Nothing Then Exit Sub
            For Each p In m_Parameters
                If p.Name IsNot Nothing AndAlso ParameterName IsNot Nothing AndAlso p.Name.Trim.ToUpper = ParameterName.Trim.ToUpper Then
                    p.Operator = Oper
                    p.Value1 = Value1
                    p.Value2 = Value2
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same matching, but sets Sign, Operator and both values, fully replacing the parameter's
        ''' selection criterion.
        ''' </summary>
        Public Sub SetParameterValue(ByVal ParameterName As String, ByVal Oper As SAPSelectionParameter.SAPSelectionParameterOperators, ByVal InclusionSign As SAPSelectionParameter.SAPSelectionParameterSigns, ByVal Value1 As Object, ByVal Value2 As Object)
            Dim p As SAPSelectionParameter
            If m_Parameters Is Nothing Then Exit Sub
            For Each p In m_Parameters
                If p.Name IsNot Nothing AndAlso ParameterName IsNot Nothing AndAlso p.Name.Trim.ToUpper = ParameterName.Trim.ToUpper Then
                    p.Sign = InclusionSign
                    p.Operator = Oper
                    p.Value1 = Value1
                    p.Value2 = Value2
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' Parameter types are stored as the text of the library enum (Type.ToString in the
        ''' initializers), so the comparison is against RFCTYPE member names. BCD, FLOAT, INT, INT1,
        ''' INT2 and NUM count as numeric. An unknown name or an unlisted type gives False, and
        ''' because the loop does not stop at a match, the last parameter with the name decides.
        ''' </summary>
        Public Function IsParameterTypeNumeric(ByVal ParameterName As String) As Boolean
            Dim bOK As Boolean
            Dim p As SAPSelectionParameter
            bOK = False
            If m_Parameters IsNot Nothing Then
                For Each p In m_Parameters
                    If p.Name IsNot Nothing AndAlso ParameterName IsNot Nothing AndAlso p.Name.Trim.ToUpper = ParameterName.Trim.ToUpper Then

                        Select Case p.Type
                            Case RFCTYPE.BCD.ToString
                                bOK = True
                            Case RFCTYPE.BYTE.ToString
                                bOK = False
                            Case RFCTYPE.CHAR.ToString
                                bOK = False
                            Case RFCTYPE.DATE.ToString
                                bOK = False
                            Case RFCTYPE.FLOAT.ToString
                                bOK = True
                            Case RFCTYPE.INT.ToString
                                bOK = True
                            Case RFCTYPE.INT1.ToString
                                bOK = True
                            Case RFCTYPE.INT2.ToString
                                bOK = True
                            Case RFCTYPE.ITAB.ToString
                                bOK = False
                            Case RFCTYPE.NUM.ToString
                                bOK = True
                            Case RFCTYPE.STRING.ToString
                                bOK = False
                            Case RFCTYPE.STRUCTURE.ToString
                                bOK = False
                            Case RFCTYPE.TIME.ToString
                                bOK = False
                            Case RFCTYPE.XMLDATA.ToString
                                bOK = False
                            Case RFCTYPE.XSTRING.ToString
                                bOK = False
                        End Select

                    End If
                Next
            End If
            Return bOK
        End Function

        ''' <summary>
        ''' Converts the chosen value by parameter type. BCD, FLOAT and NUM become Decimal via CDec,
        ''' and INT, INT1 and INT2 become Integer via CInt, so Type "INT" with Value1 "42" gives 42.
        ''' Any other type is returned as stored, and a Nothing parameter gives Nothing. CDec and
        ''' CInt raise InvalidCastException on an empty string, and the query and cube initializers
        ''' start every value as "", so numeric values must be set before conversion.
        ''' </summary>
        Public Function GetParameterValue(ByVal p As SAPSelectionParameter, ByVal WhichValue As ParameterValues) As Object
            Dim o As Object = Nothing
            If p IsNot Nothing Then
                Select Case p.Type
                    Case RFCTYPE.BCD.ToString
                        If WhichValue = ParameterValues.One Then o = CDec(p.Value1)
                        If WhichValue = ParameterValues.Two Then o = CDec(p.Value2)
                    Case RFCTYPE.FLOAT.ToString
                        If WhichValue = ParameterValues.One Then o = CDec(p.Value1)
                        If WhichValue = ParameterValues.Two Then o = CDec(p.Value2)
                    Case RFCTYPE.INT.ToString, RFCTYPE.INT1.ToString, RFCTYPE.INT2.ToString
                        If WhichValue = ParameterValues.One Then o = CInt(p.Value1)
                        If WhichValue = ParameterValues.Two Then o = CInt(p.Value2)
                    Case RFCTYPE.NUM.ToString
                        If WhichValue = ParameterValues.One Then o = CDec(p.Value1)
                        If WhichValue = ParameterValues.Two Then o = CDec(p.Value2)
                    Case Else
                        If WhichValue = ParameterValues.One Then o = p.Value1
                        If WhichValue = ParameterValues.Two Then o = p.Value2
                End Select
            End If
            Return o
        End Function

        ''' <summary>
        ''' Uses an exact, case-sensitive name comparison, unlike the SetParameterValue overloads.
        ''' It returns False when no function has been initialized.
        ''' </summary>
        Public Function DoesFunctionExportExist(ByVal Name As String) As Boolean
            Dim p As RFCParameter
            DoesFunctionExportExist = False
            If func IsNot Nothing AndAlso func.Exports IsNot Nothing Then
                For Each p In func.Exports
                    If p.Name = Name Then
                        DoesFunctionExportExist = True
                        Exit Function
                    End If
                Next
            End If
        End Function

        ''' <summary>
        ''' Requires a prior Connect, since con is used without a check. It resets parameters,
        ''' imports and layout and disposes any earlier function handle before creating a new one.
        ''' Exports become m_Parameters, the values RunFunction will send, and Imports become
        ''' m_Imports. Errors are rethrown after the Finally block clears the status.
        ''' </summary>
        Public Sub InitializeFunction(ByVal FunctionName As String)
            Dim tblColumn As CRFs.CRStructure.FileStructure
            Dim cnt As Integer = 0
            Dim p As SAPSelectionParameter
            Try
                m_Parameters = Nothing
                m_Parameters = New SAPSelectionParameterCollection
                m_Columns = Nothing
                m_Columns = New CRFs.CRStructure.CRFileStructure
                m_Imports = New SAPSelectionParameterCollection
                m_FunctionName = FunctionName
                RaiseEvent UpdateStatus("Creating Function: " & m_FunctionName, 40)
                If func IsNot Nothing Then
                    func.Dispose()
                    func = Nothing
                End If
                func = con.CreateFunction(m_FunctionName)
                RaiseEvent UpdateStatus("Extracting Function Parameters...", 60)
                If func IsNot Nothing Then
                    If func.Exports IsNot Nothing Then
                        ' Export parameters are created with name and type only, so Operator, Sign
                        ' and values keep whatever defaults SAPSelectionParameter gives them.
                        For cnt = 0 To func.Exports.Count - 1
                            p = New SAPSelectionParameter
                            p.Name = func.Exports(cnt).Name
                            p.Type = func.Exports(cnt).Type.ToString
                            'Parameters
                            m_Parameters.Add(p)
                        Next
                    End If
                    'Get function imports
                    If func.Imports IsNot Nothing Then
                        For cnt = 0 To func.Imports.Count - 1
                            p = New SAPSelectionParameter
                            p.Name = func.Imports(cnt).Name
                            p.Type = func.Imports(cnt).Type.ToString
                            'Imports
                            m_Imports.Add(p)
                        Next
                    End If
                    RaiseEvent UpdateStatus("Extracting Column Layout...", 80)
                    If m_Columns Is Nothing Then m_Columns = New CRFs.CRStructure.CRFileStructure
                    m_Columns.Clear()
                    ' Only the first table describes the layout and sets TableName; further tables
                    ' are ignored. If the function has no tables, the layout stays empty and
                    ' TableName keeps its earlier value.
                    If func.Tables IsNot Nothing AndAlso func.Tables.Count > 0 AndAlso func.Tables(0) IsNot Nothing Then
                        m_TableName = func.Tables(0).Name
                        For cnt = 0 To func.Tables(0).Columns.Count - 1
                            tblColumn = New CRFs.CRStructure.FileStructure
                            ' Alias and technical name start out equal; CleanUpAliases is applied
                            ' to the whole layout after the loop.
                            tblColumn.ActualColumnName = func.Tables(0).Columns(cnt).Name
                            tblColumn.AliasColumnName = func.Tables(0).Columns(cnt).Name
                            ' The SAP column type is passed as enum text to MapDataTypeFromSAP,
                            ' which chooses the layout's data type.
                            tblColumn.Datatype = tblColumn.MapDataTypeFromSAP(func.Tables(0).Columns(cnt).Type.ToString)
                            tblColumn.ColumnSize = func.Tables(0).Columns(cnt).Length
                            tblColumn.ColumnDecs = func.Tables(0).Columns(cnt).Decimals
                            tblColumn.IsKey = False
                            m_Columns.Add(tblColumn)
                        Next
                    End If
                    If m_Columns IsNot Nothing Then m_Columns.CleanUpAliases()
                End If
            Catch ex As Exception
                Throw ex
            Finally
                RaiseEvent UpdateStatus("", 0)
            End Try
        End Sub

        ''' <summary>
        ''' Throws if InitializeFunction has not run. For each parameter whose name exactly matches
        ''' a function export, only Value1, converted by GetParameterValue, is sent; Value2,
        ''' Operator and Sign are not used here. It returns True and stores the first table in
        ''' FunctionResult only when the function has at least one table.
        ''' </summary>
        Public Function RunFunction() As Boolean
            Dim p As SAPSelectionParameter
            RunFunction = False
            If func Is Nothing Then
                Throw New Exception("Function not initialized (call InitializeFunction first")
            Else
                For Each p In m_Parameters
                    If DoesFunctionExportExist(p.Name) Then
                        func.Exports(p.Name).ParamValue = GetParameterValue(p, ParameterValues.One)
                    End If
                Next
                func.Execute()
                If (func.Tables IsNot Nothing) AndAlso (func.Tables.Count > 0) Then
                    RunFunction = True
                    m_RFCTable = func.Tables(0)
                End If
            End If
        End Function

        ''' <summary>
        ''' Fills a NAME/DESC table from the RFC_FUNCTION_SEARCH function module. It throws when not
        ''' connected, and any failure clears the status and is rethrown after the local function
        ''' handle is disposed in Finally. A null, blank or "*" mask is sent as "**", and a null,
        ''' blank or "*" language is sent as "EN", so FunctionMask "*" searches with "**".
        ''' </summary>
        Public Function GetFunctionList(ByVal FunctionMask As String, ByVal GroupMask As String, ByVal Language As String) As DataTable
            Dim tbl As DataTable = Nothing
            Dim row As DataRow = Nothing
            Dim col As DataColumn = Nothing
            Dim func As ERPConnect.RFCFunction = Nothing
            Dim FuncStruct As ERPConnect.RFCStructure = Nothing
            Dim bNeedsSqlTerminator As Boolean = False
            Try
                tbl = New DataTable("FUNCTIONS")
                col = New DataColumn("NAME", GetType(String))
                tbl.Columns.Add(col)
                col = New DataColumn("DESC", GetType(String))
                tbl.Columns.Add(col)
                If m_IsConnected Then
                    RaiseEvent UpdateStatus("Initializing Function List...", 20)
                    func = con.CreateFunction("RFC_FUNCTION_SEARCH")
                    If (FunctionMask Is Nothing) Then FunctionMask = "**"
                    If (FunctionMask.Trim = "") Then FunctionMask = "**"
                    If (FunctionMask.Trim = "*") Then FunctionMask = "**"
                    If (GroupMask Is Nothing) Then GroupMask = "**"
                    If (GroupMask.Trim = "") Then GroupMask = "**"
                    If (GroupMask.Trim = "*") Then GroupMask = "**"
                    If (Language Is Nothing) Then Language = "EN"
                    If (Language.Trim = "") Then Language = "EN"
                    If (Language.Trim = "*") Then Language = "EN"
                    func.Exports("FUNCNAME").ParamValue = FunctionMask
                    func.Exports("GROUPNAME").ParamValue = GroupMask
                    func.Exports("LANGUAGE").ParamValue = Language
                    RaiseEvent UpdateStatus("Retrieving List of Functions...", 50)
                    func.Execute()
                    RaiseEvent UpdateStatus("Loading List of Functions...", 90)
                    ' Results are read only when the first returned table is named FUNCTIONS;
                    ' otherwise the empty two-column table is returned.
                    If func.Tables.Count > 0 AndAlso func.Tables(0).Name = "FUNCTIONS" AndAlso func.Tables("FUNCTIONS").Rows.Count > 0 Then
                        For Each FuncStruct In func.Tables("FUNCTIONS").Rows
                            row = tbl.NewRow
                            ' Rows without a function name are skipped, and a missing short text
                            ' becomes an empty description.
                            If Not (IsDBNull(FuncStruct("FUNCNAME"))) Then
                                row("NAME") = FuncStruct("FUNCNAME")
                                If Not (IsDBNull(FuncStruct("STEXT"))) Then
                                    row("DESC") = FuncStruct("STEXT")
                                Else
                                    row("DESC") = ""
                                End If
                                tbl.Rows.Add(row)
                            End If
                        Next
                    End If
                    If (tbl IsNot Nothing) Then
                        If (tbl.Rows.Count = 0) Then
                            RaiseEvent UpdateStatus("No functions found...", 0)
                        Else
                            RaiseEvent UpdateStatus(tbl.Rows.Count.ToString() + " functions found", 0)
                        End If
                    Else
                        RaiseEvent UpdateStatus("No functions found...", 0)
                    End If
                Else
                    Throw New Exception("Not connected in GetFunctionList()")
                End If
            Catch ex As Exception
                RaiseEvent UpdateStatus("", 0)
                Throw ex
            Finally
                If func IsNot Nothing Then
                    func.Dispose()
                    func = Nothing
                End If
            End Try
            GetFunctionList = tbl
        End Function

        ''' <summary>
        ''' Fills a NAME/USERGROUP/DESC table from RSAQ_REMOTE_QUERY_CATALOG. Unlike
        ''' GetFunctionList, failures and a missing connection are shown in a message box instead of
        ''' thrown, and the table, which may be empty, is still returned. Null or blank masks
        ''' default to "*", and IncludeSystemObjects is sent as "X" or an empty string.
        ''' </summary>
        Public Function GetQueryList(ByVal Workspace As SAPWorkspaces, ByVal UserGroupMask As String, ByVal QueryNameMask As String, ByVal FuncAreaMask As String, ByVal IncludeSystemObjects As Boolean) As DataTable
            Dim tbl As DataTable = Nothing
            Dim row As DataRow = Nothing
            Dim col As DataColumn = Nothing
            Dim func As ERPConnect.RFCFunction = Nothing
            Dim QryStruct As ERPConnect.RFCStructure = Nothing
            Dim bNeedsSqlTerminator As Boolean = False
            Try
                tbl = New DataTable("QUERYCATALOG")
                col = New DataColumn("NAME", GetType(String))
                tbl.Columns.Add(col)
                col = New DataColumn("USERGROUP", GetType(String))
                tbl.Columns.Add(col)
                col = New DataColumn("DESC", GetType(String))
                tbl.Columns.Add(col)
                If m_IsConnected Then
                    RaiseEvent UpdateStatus("Initializing Query List...", 20)
                    func = con.CreateFunction("RSAQ_REMOTE_QUERY_CATALOG")
                    If (QueryNameMask Is Nothing) Then QueryNameMask = "*"
                    If (QueryNameMask.Trim = "") Then QueryNameMask = "*"
                    If (UserGroupMask Is Nothing) Then UserGroupMask = "*"
                    If (UserGroupMask.Trim = "") Then UserGroupMask = "*"
                    If (FuncAreaMask Is Nothing) Then FuncAreaMask = "*"
                    If (FuncAreaMask.Trim = "") Then FuncAreaMask = "*"
                    Select Case Workspace
                        Case SAPWorkspaces.[Global]
                            func.Exports("WORKSPACE").ParamValue = "G"
                        Case SAPWorkspaces.Standard
                            func.Exports("WORKSPACE").ParamValue = ""
                    End Select
                    func.Exports("GENERIC_QUERYNAME").ParamValue = QueryNameMask
                    func.Exports("GENERIC_USERGROUP").ParamValue = UserGroupMask
                    func.Exports("GENERIC_FUNCAREA").ParamValue = FuncAreaMask
                    If IncludeSystemObjects = True Then
                        func.Exports("WITH_SYSTEM_OBJECTS").ParamValue = "X"
                    Else
                        func.Exports("WITH_SYSTEM_OBJECTS").ParamValue = ""
                    End If
                    RaiseEvent UpdateStatus("Retrieving List of Queries...", 50)
                    func.Execute()
                    RaiseEvent UpdateStatus("Loading List of Queries...", 90)
                    ' Rows are read only when the first returned table is named QUERYCATALOG.
                    ' USERGROUP comes from the NUM field, and InitializeQuery takes that value as
                    ' its UserGroup argument.
                    If func.Tables.Count > 0 AndAlso func.Tables(0).Name = "QUERYCATALOG" AndAlso func.Tables("QUERYCATALOG").Rows.Count > 0 Then
                        For Each QryStruct In func.Tables("QUERYCATALOG").Rows
                            row = tbl.NewRow
                            If Not (IsDBNull(QryStruct("QUERY"))) Then
                                row("NAME") = QryStruct("QUERY")
                                If Not (IsDBNull(QryStruct("NUM"))) Then
                                    row("USERGROUP") = QryStruct("NUM")
                                Else
                                    row("USERGROUP") = ""
                                End If
                                If Not (IsDBNull(QryStruct("QTEXT"))) Then
                                    row("DESC") = QryStruct("QTEXT")
                                Else
                                    row("DESC") = ""
                                End If
                                tbl.Rows.Add(row)
                            End If
                        Next
                    End If
                    If (tbl IsNot Nothing) Then
                        If (tbl.Rows.Count = 0) Then
                            RaiseEvent UpdateStatus("No queries found...", 0)
                        Else
                            RaiseEvent UpdateStatus(tbl.Rows.Count.ToString() + " queries found", 0)
                        End If
                    Else
                        RaiseEvent UpdateStatus("No queries found...", 0)
                    End If
                Else
                    MsgBox("Not connected in GetQueryList()", MsgBoxStyle.Exclamation, "Error")
                End If
            Catch ex As Exception
                RaiseEvent UpdateStatus("", 0)
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Finally
                If func IsNot Nothing Then
                    func.Dispose()
                    func = Nothing
                End If
            End Try
            GetQueryList = tbl
        End Function

        ''' <summary>
        ''' Like InitializeFunction, it needs a prior Connect and resets parameters and layout, but
        ''' it leaves m_Imports and TableName untouched. Each selection parameter starts as
        ''' Equals/Include with empty values and IsRequired taken from Obligatory. Field names are
        ''' shortened by CleanQueryFieldName before they enter the layout.
        ''' </summary>
        Public Sub InitializeQuery(ByVal Workspace As SAPWorkspaces, ByVal UserGroup As String, ByVal QueryName As String)
            Dim tblColumn As CRFs.CRStructure.FileStructure
            Dim cnt As Integer = 0
            Dim p As SAPSelectionParameter
            Try
                m_Parameters = Nothing
                m_Parameters = New SAPSelectionParameterCollection
                m_Columns = Nothing
                m_Columns = New CRFs.CRStructure.CRFileStructure
                m_QueryName = QueryName
                m_QueryUserGroup = UserGroup
                m_QueryWorkspace = Workspace
                Dim sapWorkSpace As ERPConnect.Queries.WorkSpace
                Select Case m_QueryWorkspace
                    Case SAPWorkspaces.Standard
                        sapWorkSpace = ERPConnect.Queries.WorkSpace.StandardArea
                    Case SAPWorkspaces.[Global]
                        sapWorkSpace = ERPConnect.Queries.WorkSpace.GlobalArea
                End Select
                RaiseEvent UpdateStatus("Creating Query: " & m_QueryName, 40)
                ' The workspace, user group and query name together identify the query, so they
                ' must match a row returned by GetQueryList.
                query = con.CreateQuery(sapWorkSpace, m_QueryUserGroup, m_QueryName)
                RaiseEvent UpdateStatus("Extracting Query Parameters...", 60)
                If query IsNot Nothing Then
                    If query.SelectionParameters IsNot Nothing Then
                        For cnt = 0 To query.SelectionParameters.Count - 1
                            p = New SAPSelectionParameter
                            p.Name = query.SelectionParameters(cnt).Name
                            p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.Equals
                            p.Sign = SAPSelectionParameter.SAPSelectionParameterSigns.Include
                            p.IsRequired = query.SelectionParameters(cnt).Obligatory
                            p.Type = query.SelectionParameters(cnt).ABAPType.ToString()
                            p.Value1 = ""
                            p.Value2 = ""
                            m_Parameters.Add(p)
                        Next
                    End If

                    RaiseEvent UpdateStatus("Extracting Column Layout...", 80)
                    If m_Columns Is Nothing Then m_Columns = New CRFs.CRStructure.CRFileStructure
                    m_Columns.Clear()
                    If query.Fields IsNot Nothing AndAlso query.Fields.Count > 0 Then
                        For cnt = 0 To query.Fields.Count - 1
                            tblColumn = New CRFs.CRStructure.FileStructure
                            tblColumn.ActualColumnName = CleanQueryFieldName(query.Fields(cnt).Name)
                            tblColumn.AliasColumnName = tblColumn.ActualColumnName
                            tblColumn.Datatype = tblColumn.MapDataTypeFromSAP(query.Fields(cnt).ABAPType.ToString())
                            tblColumn.ColumnSize = query.Fields(cnt).Length
                            tblColumn.ColumnDecs = query.Fields(cnt).Decimals
                            tblColumn.Comments = query.Fields(cnt).Description
                            tblColumn.IsKey = False
                            m_Columns.Add(tblColumn)
                        Next
                    End If
                    If m_Columns IsNot Nothing Then m_Columns.CleanUpAliases()
                End If
            Catch ex As Exception
                Throw ex
            Finally
                RaiseEvent UpdateStatus("", 0)
            End Try
        End Sub

        ''' <summary>
        ''' Drops everything up to and including the first hyphen. InStr is 1-based and Substring is
        ''' 0-based, so for "TAB-FIELD" InStr gives 4 and Substring(4) gives "FIELD". Later hyphens
        ''' are kept, so "A-B-C" becomes "B-C". A name ending in a hyphen becomes empty, and Nothing
        ''' or a name without a hyphen is returned unchanged.
        ''' </summary>
        Private Function CleanQueryFieldName(ByVal TechnicalFieldName As String) As String

            Dim sFieldName As String
            Dim sTemp As String
            Dim i As Integer

            sTemp = TechnicalFieldName
            sFieldName = TechnicalFieldName
            i = 0

            If sTemp IsNot Nothing AndAlso sTemp.Contains("-") Then
                i = InStr(sTemp, "-")
                sFieldName = sTemp.Substring(i)
            End If

            Return sFieldName

        End Function

        ''' <summary>
        ''' Fills NAME/CATEGORY/DESC/CUBE_TYPE/LAST_UPDATED from BAPI_MDPROVIDER_GET_CUBES. A null,
        ''' blank or "*" mask is sent as an empty string. As in GetQueryList, errors and a missing
        ''' connection go to a message box, and the table built so far is returned.
        ''' </summary>
        Public Function GetCubeList(ByVal CategoryMask As String, ByVal CubeNameMask As String, ByVal CubeTypeMask As String) As DataTable
            Dim sNameTmp As String = ""
            Dim tbl As DataTable = Nothing
            Dim row As DataRow = Nothing
            Dim col As DataColumn = Nothing
            Dim func As ERPConnect.RFCFunction = Nothing
            Dim CubeStruct As ERPConnect.RFCStructure = Nothing
            Dim bNeedsSqlTerminator As Boolean = False
            Try
                tbl = New DataTable("CUBES")
                col = New DataColumn("NAME", GetType(String))
                tbl.Columns.Add(col)
                col = New DataColumn("CATEGORY", GetType(String))
                tbl.Columns.Add(col)
                col = New DataColumn("DESC", GetType(String))
                tbl.Columns.Add(col)
                col = New DataColumn("CUBE_TYPE", GetType(String))
                tbl.Columns.Add(col)
                col = New DataColumn("LAST_UPDATED", GetType(String))
                tbl.Columns.Add(col)
                If m_IsConnected Then
                    RaiseEvent UpdateStatus("Initializing BW Cube List...", 20)
                    func = con.CreateFunction("BAPI_MDPROVIDER_GET_CUBES")
                    If (CubeNameMask Is Nothing) Then CubeNameMask = ""
                    If (CubeNameMask.Trim = "") Then CubeNameMask = ""
                    If (CubeNameMask.Trim = "*") Then CubeNameMask = ""
                    If (CategoryMask Is Nothing) Then CategoryMask = ""
                    If (CategoryMask.Trim = "") Then CategoryMask = ""
                    If (CategoryMask.Trim = "*") Then CategoryMask = ""
                    If (CubeTypeMask Is Nothing) Then CubeTypeMask = ""
                    If (CubeTypeMask.Trim = "") Then CubeTypeMask = ""
                    If (CubeTypeMask.Trim = "*") Then CubeTypeMask = ""
                    func.Exports("CAT_NAM").ParamValue = CategoryMask
                    func.Exports("CUBE_NAM").ParamValue = CubeNameMask
                    func.Exports("CUBE_TYPE").ParamValue = CubeTypeMask
                    RaiseEvent UpdateStatus("Retrieving List of BW Cubes...", 50)
                    func.Execute()
                    RaiseEvent UpdateStatus("Loading List of BW Cubes...", 90)
                    ' Rows are read only when the first returned table is named CUBES, and rows
                    ' without a cube name are skipped.
                    If func.Tables.Count > 0 AndAlso func.Tables(0).Name = "CUBES" AndAlso func.Tables("CUBES").Rows.Count > 0 Then
                        For Each CubeStruct In func.Tables("CUBES").Rows
                            row = tbl.NewRow
                            If Not (IsDBNull(CubeStruct("CUBE_NAM"))) Then
                                sNameTmp = CubeStruct("CUBE_NAM")
                                ' A leading "$" is removed from the listed name, so "$ABC" is
                                ' shown as "ABC"; other names pass through unchanged.
                                If sNameTmp.StartsWith("$") Then
                                    row("NAME") = sNameTmp.Substring(1)
                                Else
                                    row("NAME") = sNameTmp
                                End If
                                If Not (IsDBNull(CubeStruct("CAT_NAM"))) Then
                                    row("CATEGORY") = CubeStruct("CAT_NAM")
                                Else
                                    row("CATEGORY") = ""
                                End If
                                If Not (IsDBNull(CubeStruct("DSCRPTN"))) Then
                                    row("DESC") = CubeStruct("DSCRPTN")
                                Else
                                    row("DESC") = ""
                                End If
                                If Not (IsDBNull(CubeStruct("CUBE_TYPE"))) Then
                                    row("CUBE_TYPE") = CubeStruct("CUBE_TYPE")
                                Else
                                    row("CUBE_TYPE") = ""
                                End If
                                If Not (IsDBNull(CubeStruct("LST_DATA_UPD"))) Then
                                    row("LAST_UPDATED") = CubeStruct("LST_DATA_UPD")
                                Else
                                    row("LAST_UPDATED") = ""
                                End If
                                tbl.Rows.Add(row)
                            End If
                        Next
                    End If
                    If (tbl IsNot Nothing) Then
                        If (tbl.Rows.Count = 0) Then
                            RaiseEvent UpdateStatus("No cubes found...", 0)
                        Else
                            RaiseEvent UpdateStatus(tbl.Rows.Count.ToString() + " cubes found", 0)
                        End If
                    Else
                        RaiseEvent UpdateStatus("No cubes found...", 0)
                    End If
                Else
                    MsgBox("Not connected in GetCubeList()", MsgBoxStyle.Exclamation, "Error")
                End If
            Catch ex As Exception
                RaiseEvent UpdateStatus("", 0)
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Finally
                If func IsNot Nothing Then
                    func.Dispose()
                    func = Nothing
                End If
            End Try
            GetCubeList = tbl
        End Function

        ''' <summary>
        ''' Requires a prior Connect and passes the name to CreateBWCube exactly as given. Cube
        ''' variables become parameters with Equals/Include, empty values and the variable's
        ''' Required flag. The layout lists all dimensions first and then all measures, and Tag and
        ''' the Comments prefix record which kind each column is.
        ''' </summary>
        Public Sub InitializeCube(ByVal CubeName As String)
            Dim tblColumn As CRFs.CRStructure.FileStructure
            Dim cnt As Integer = 0
            Dim p As SAPSelectionParameter
            Try
                m_Parameters = Nothing
                m_Parameters = New SAPSelectionParameterCollection
                m_Columns = Nothing
                m_Columns = New CRFs.CRStructure.CRFileStructure
                m_CubeName = CubeName
                RaiseEvent UpdateStatus("Creating BW Cube: " & m_CubeName, 40)
                cube = con.CreateBWCube(m_CubeName)
                RaiseEvent UpdateStatus("Extracting Cube Variables...", 60)
                If cube IsNot Nothing Then
                    If cube.Variables IsNot Nothing Then
                        For cnt = 0 To cube.Variables.Count - 1
                            p = New SAPSelectionParameter
                            p.Name = cube.Variables(cnt).Name
                            p.Operator = SAPSelectionParameter.SAPSelectionParameterOperators.Equals
                            p.Sign = SAPSelectionParameter.SAPSelectionParameterSigns.Include
                            p.IsRequired = cube.Variables(cnt).Required
                            p.Type = cube.Variables(cnt).Type.ToString()
                            p.Value1 = ""
                            p.Value2 = ""
                            m_Parameters.Add(p)
                        Next
                    End If
                    RaiseEvent UpdateStatus("Extracting Column Layout...", 80)
                    If m_Columns Is Nothing Then m_Columns = New CRFs.CRStructure.CRFileStructure
                    m_Columns.Clear()
                    If cube.Dimensions IsNot Nothing AndAlso cube.Dimensions.Count > 0 Then
                        For cnt = 0 To cube.Dimensions.Count - 1
                            tblColumn = New CRFs.CRStructure.FileStructure
                            tblColumn.ActualColumnName = cube.Dimensions(cnt).Name
                            tblColumn.AliasColumnName = tblColumn.ActualColumnName
                            tblColumn.Datatype = tblColumn.MapDataTypeFromSAP(cube.Dimensions(cnt).DataType.ToString())
                            ' Every dimension column gets width 20, regardless of its data type.
                            tblColumn.ColumnSize = 20
                            tblColumn.ColumnDecs = cube.Dimensions(cnt).Decimals
                            tblColumn.Comments = "DIMENSION: " & cube.Dimensions(cnt).Description
                            tblColumn.Tag = "DIMENSION"
                            tblColumn.IsKey = False
                            m_Columns.Add(tblColumn)
                        Next
                    End If
                    If cube.Measures IsNot Nothing AndAlso cube.Measures.Count > 0 Then
                        For cnt = 0 To cube.Measures.Count - 1
                            tblColumn = New CRFs.CRStructure.FileStructure
                            tblColumn.ActualColumnName = cube.Measures(cnt).Name
                            tblColumn.AliasColumnName = tblColumn.ActualColumnName
                            tblColumn.Datatype = tblColumn.MapDataTypeFromSAP(cube.Measures(cnt).DataType.ToString())
                            ' Measures get the same fixed width of 20 as dimensions.
                            tblColumn.ColumnSize = 20
                            tblColumn.ColumnDecs = cube.Measures(cnt).Decimals
                            tblColumn.Comments = "MEASURE: " & cube.Measures(cnt).Description
                            tblColumn.Tag = "MEASURE"
                            tblColumn.IsKey = False
                            m_Columns.Add(tblColumn)
                        Next
                    End If
                End If
                ' Runs even when the cube could not be created, in which case the layout is simply
                ' empty.
                If m_Columns IsNot Nothing Then m_Columns.CleanUpAliases()
            Catch ex As Exception
                Throw ex
            Finally
                RaiseEvent UpdateStatus("", 0)
            End Try
        End Sub

        ''' <summary>
        ''' Requires a prior Connect. It clears Parameters and ColumnLayout and sets TableName, but
        ''' builds the field list in a separate local structure, so the result is available only as
        ''' the return value and ColumnLayout stays empty. Tables get no selection parameters, and
        ''' errors are rethrown after Finally clears the status and drops the ReadTable.
        ''' </summary>
        Public Function GetSAPTableStructure(ByVal TableName As String) As CRFs.CRStructure.CRFileStructure
            Dim tblColumn As CRFs.CRStructure.FileStructure = Nothing
            Dim sapCol As ERPConnect.Utils.ReadTableField
            Dim cnt As Integer = 0

            Dim SAPColList As New CRFs.CRStructure.CRFileStructure
            Try
                m_Parameters = Nothing
                m_Parameters = New SAPSelectionParameterCollection
                m_Columns = Nothing
                m_Columns = New CRFs.CRStructure.CRFileStructure
                m_TableName = TableName
                RaiseEvent UpdateStatus("Defining Table Link: " & m_TableName, 40)
                table = New ERPConnect.Utils.ReadTable(con)
                RaiseEvent UpdateStatus("Extracting Table Metadata...", 60)
                If table IsNot Nothing Then
                    table.TableName = m_TableName
                    ' Loads the table's field metadata from SAP; the loop below reads
                    ' table.Fields, which this call fills.
                    table.RetrieveAllFieldsOfTable()
                    RaiseEvent UpdateStatus("Extracting Column Layout...", 80)
                    For Each sapCol In table.Fields
                        tblColumn = New CRFs.CRStructure.FileStructure
                        tblColumn.ActualColumnName = sapCol.FieldName
                        tblColumn.AliasColumnName = sapCol.FieldName
                        tblColumn.IsKey = False
                        tblColumn.Datatype = tblColumn.MapDataTypeFromSAP(sapCol.ABAPType.ToString())
                        tblColumn.ColumnSize = sapCol.Length
                        tblColumn.ColumnDecs = sapCol.Decimals
                        tblColumn.Comments = sapCol.FieldText
                        SAPColList.Add(tblColumn)
                    Next
                End If
                If SAPColList IsNot Nothing Then SAPColList.CleanUpAliases()
            Catch ex As Exception
                Throw ex
            Finally
                RaiseEvent UpdateStatus("", 0)
                table = Nothing
            End Try
            GetSAPTableStructure = SAPColList
        End Function


#End Region

    End Class

End Namespace
