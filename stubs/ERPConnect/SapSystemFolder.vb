' Stand-in (not the vendor's code, and no SAP system): a plain stand-in of a SAP system for the
' connector stand-in. It answers every call from the small text files of a local folder, so the
' lists, descriptions and rows a user or a test puts there are what the program sees.
'
' The folder: app setting "SAPSystemFolder" (appSettings of the program's .config), else the
' environment variable SAP_SYSTEM_FOLDER. A relative path is taken from the program's folder.
'
' Files (UTF-8 text; blank lines and lines starting with # are skipped; values are tab-separated;
' a field line is NAME, TYPE, LENGTH, DECIMALS, TEXT with TYPE one of the RFCTYPE names):
'   tables\NAME.txt      [TABLE] (TEXT<tab>text), [FIELDS] field lines, [ROWS] one value per field
'   functions\NAME.txt   [FUNCTION] (TEXT, GROUP), [EXPORTS] parameters the caller sends (field
'                        lines), [IMPORTS] parameters returned (field lines, then the value),
'                        and per returned table either [RESULT T] field lines + [ROWS T] rows, or
'                        [RESULT T FROM NAME] to return table NAME of tables\ as T.
'                        Execute returns the rows whose column named like a sent parameter
'                        matches its value (when the value is not empty; * and + are wildcards).
'   queries\NAME.txt     [QUERY] (USERGROUP, WORKSPACE G for the global area or empty for the
'                        standard area, TEXT, FUNCAREA), [SELECTIONS] NAME TYPE OBLIGATORY(X),
'                        [FIELDS] field lines
'   cubes\NAME.txt       [CUBE] (CATEGORY, TYPE, TEXT, UPDATED), [VARIABLES] NAME TYPE REQUIRED(X),
'                        [DIMENSIONS] and [MEASURES] NAME TYPE DECIMALS TEXT
' The system's own catalogue functions list these files: RFC_FUNCTION_SEARCH (table FUNCTIONS),
' RSAQ_REMOTE_QUERY_CATALOG (table QUERYCATALOG) and BAPI_MDPROVIDER_GET_CUBES (table CUBES).
Imports System.Globalization
Imports System.Linq
Imports System.IO
Imports System.Text.RegularExpressions

Namespace ERPConnect

    Friend Class SapSystemFolder
        Public Const FolderSetting As String = "SAPSystemFolder"
        Public Const FolderVariable As String = "SAP_SYSTEM_FOLDER"

        Private ReadOnly m_Folder As String

        Private Sub New(ByVal folder As String)
            m_Folder = folder
        End Sub

        Public Shared Function OpenFromSetting() As SapSystemFolder
            Dim folder As String = Configuration.ConfigurationManager.AppSettings(FolderSetting)
            If String.IsNullOrWhiteSpace(folder) Then folder = Environment.GetEnvironmentVariable(FolderVariable)
            If String.IsNullOrWhiteSpace(folder) Then
                Throw New InvalidOperationException("No SAP system: set the app setting " & FolderSetting & " (or the environment variable " & FolderVariable & ") to the stand-in system's folder.")
            End If
            folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder)
            If Not Directory.Exists(folder) Then Throw New DirectoryNotFoundException("SAP system folder not found: " & folder)
            Return New SapSystemFolder(folder)
        End Function

#Region " Function modules "

        Public Function CreateFunction(ByVal connection As R3Connection, ByVal name As String) As RFCFunction
            Dim f As New RFCFunction(connection, name)
            Select Case name.ToUpperInvariant()
                Case "RFC_FUNCTION_SEARCH"
                    AddExports(f, "FUNCNAME", "GROUPNAME", "LANGUAGE")
                    f.Tables.Add(NewTable("FUNCTIONS", "FUNCNAME", "GROUPNAME", "STEXT"))
                Case "RSAQ_REMOTE_QUERY_CATALOG"
                    AddExports(f, "WORKSPACE", "GENERIC_QUERYNAME", "GENERIC_USERGROUP", "GENERIC_FUNCAREA", "WITH_SYSTEM_OBJECTS")
                    f.Tables.Add(NewTable("QUERYCATALOG", "QUERY", "NUM", "QTEXT", "FUNCAREA"))
                Case "BAPI_MDPROVIDER_GET_CUBES"
                    AddExports(f, "CAT_NAM", "CUBE_NAM", "CUBE_TYPE")
                    f.Tables.Add(NewTable("CUBES", "CAT_NAM", "CUBE_NAM", "CUBE_TYPE", "DSCRPTN", "LST_DATA_UPD"))
                Case Else
                    Dim def As SectionFile = ReadObject("functions", name)
                    For Each l As String() In def.Lines("EXPORTS")
                        f.Exports.Add(New RFCParameter(l(0), ParseType(l, 1)))
                    Next
                    For Each l As String() In def.Lines("IMPORTS")
                        f.Imports.Add(New RFCParameter(l(0), ParseType(l, 1)))
                    Next
                    For Each result As String In def.SectionNames("RESULT")
                        Dim parts() As String = result.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim t As New RFCTable(parts(0))
                        Dim fieldLines As List(Of String()) = If(parts.Length >= 3, ReadObject("tables", parts(2)).Lines("FIELDS"), def.Lines("RESULT " & result))
                        For Each l As String() In fieldLines
                            t.Columns.Add(New RFCTableColumn(l(0), ParseType(l, 1), ParseInt(l, 2), ParseInt(l, 3)))
                        Next
                        f.Tables.Add(t)
                    Next
            End Select
            Return f
        End Function

        Public Sub Execute(ByVal f As RFCFunction)
            Select Case f.Name.ToUpperInvariant()
                Case "RFC_FUNCTION_SEARCH"
                    Dim t As RFCTable = f.Tables("FUNCTIONS")
                    For Each name As String In ObjectNames("functions")
                        Dim head As Dictionary(Of String, String) = ReadObject("functions", name).Values("FUNCTION")
                        AddRow(t, name, Value(head, "GROUP"), Value(head, "TEXT"))
                    Next
                    Filter(t, f, "FUNCNAME", "FUNCNAME", "GROUPNAME", "GROUPNAME")
                Case "RSAQ_REMOTE_QUERY_CATALOG"
                    Dim t As RFCTable = f.Tables("QUERYCATALOG")
                    Dim globalArea As Boolean = String.Equals(CStr(f.Exports("WORKSPACE").ParamValue), "G", StringComparison.OrdinalIgnoreCase)
                    For Each name As String In ObjectNames("queries")
                        Dim head As Dictionary(Of String, String) = ReadObject("queries", name).Values("QUERY")
                        If (Value(head, "WORKSPACE").ToUpperInvariant() = "G") = globalArea Then
                            AddRow(t, name, Value(head, "USERGROUP"), Value(head, "TEXT"), Value(head, "FUNCAREA"))
                        End If
                    Next
                    Filter(t, f, "GENERIC_QUERYNAME", "QUERY", "GENERIC_USERGROUP", "NUM", "GENERIC_FUNCAREA", "FUNCAREA")
                Case "BAPI_MDPROVIDER_GET_CUBES"
                    Dim t As RFCTable = f.Tables("CUBES")
                    For Each name As String In ObjectNames("cubes")
                        Dim head As Dictionary(Of String, String) = ReadObject("cubes", name).Values("CUBE")
                        AddRow(t, Value(head, "CATEGORY"), name, Value(head, "TYPE"), Value(head, "TEXT"), Value(head, "UPDATED"))
                    Next
                    Filter(t, f, "CAT_NAM", "CAT_NAM", "CUBE_NAM", "CUBE_NAM", "CUBE_TYPE", "CUBE_TYPE")
                Case Else
                    Dim def As SectionFile = ReadObject("functions", f.Name)
                    For Each l As String() In def.Lines("IMPORTS")
                        f.Imports(l(0)).ParamValue = Convert(f.Imports(l(0)).Type, If(l.Length > 5, l(5), ""))
                    Next
                    For Each result As String In def.SectionNames("RESULT")
                        Dim parts() As String = result.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim t As RFCTable = f.Tables(parts(0))
                        t.Rows.Clear()
                        Dim rows As List(Of String()) = If(parts.Length >= 3, ReadObject("tables", parts(2)).Lines("ROWS"), def.Lines("ROWS " & parts(0)))
                        For Each r As String() In rows
                            AddRow(t, r)
                        Next
                        Dim pairs As New List(Of String)
                        For Each p As RFCParameter In f.Exports
                            If t.Columns.Any(Function(c) String.Equals(c.Name, p.Name, StringComparison.OrdinalIgnoreCase)) Then
                                pairs.Add(p.Name)
                                pairs.Add(p.Name)
                            End If
                        Next
                        Filter(t, f, pairs.ToArray())
                    Next
            End Select
        End Sub

        Private Shared Sub AddExports(ByVal f As RFCFunction, ByVal ParamArray names() As String)
            For Each n As String In names
                f.Exports.Add(New RFCParameter(n, RFCTYPE.CHAR))
            Next
        End Sub

        Private Shared Function NewTable(ByVal name As String, ByVal ParamArray columns() As String) As RFCTable
            Dim t As New RFCTable(name)
            For Each c As String In columns
                t.Columns.Add(New RFCTableColumn(c, RFCTYPE.CHAR, 0, 0))
            Next
            Return t
        End Function

        Private Shared Sub AddRow(ByVal t As RFCTable, ByVal ParamArray values() As String)
            Dim row As New RFCStructure()
            For i As Integer = 0 To t.Columns.Count - 1
                row.SetValue(t.Columns(i).Name, Convert(t.Columns(i).Type, If(i < values.Length, values(i), "")))
            Next
            t.Rows.Add(row)
        End Sub

        ''' <summary>Keeps the rows that match the values sent; pairs are (parameter, column) names.</summary>
        Private Shared Sub Filter(ByVal t As RFCTable, ByVal f As RFCFunction, ByVal ParamArray pairs() As String)
            For i As Integer = 0 To pairs.Length - 2 Step 2
                Dim mask As String = If(f.Exports(pairs(i)).ParamValue, "").ToString().Trim()
                If mask = "" Then Continue For
                Dim rx As New Regex("^" & Regex.Escape(mask).Replace("\*", ".*").Replace("\+", ".") & "$", RegexOptions.IgnoreCase)
                Dim column As String = pairs(i + 1)
                For Each row As RFCStructure In t.Rows.ToList()
                    If Not rx.IsMatch(If(row(column), "").ToString().Trim()) Then t.Rows.Remove(row)
                Next
            Next
        End Sub

#End Region

#Region " Queries, cubes, tables "

        Public Function CreateQuery(ByVal workSpace As Queries.WorkSpace, ByVal userGroup As String, ByVal queryName As String) As Queries.Query
            Dim def As SectionFile = ReadObject("queries", queryName)
            Dim head As Dictionary(Of String, String) = def.Values("QUERY")
            Dim globalArea As Boolean = Value(head, "WORKSPACE").ToUpperInvariant() = "G"
            If globalArea <> (workSpace = Queries.WorkSpace.GlobalArea) OrElse Not String.Equals(Value(head, "USERGROUP"), If(userGroup, "").Trim(), StringComparison.OrdinalIgnoreCase) Then
                Throw New ArgumentException("Query " & queryName & " not found in user group " & userGroup & " of that work space.")
            End If
            Dim q As New Queries.Query()
            q.Rows = def.Lines("ROWS")
            For Each l As String() In def.Lines("SELECTIONS")
                q.SelectionParameters.Add(New Queries.SelectionParameter(l(0), ParseType(l, 1), IsFlag(l, 2)))
            Next
            For Each l As String() In def.Lines("FIELDS")
                q.Fields.Add(New Queries.QueryField(l(0), ParseType(l, 1), ParseInt(l, 2), ParseInt(l, 3), Text(l, 4)))
            Next
            Return q
        End Function

        ''' <summary>Cube names may be given with or without the leading "$" of the catalogue.</summary>
        Public Function CreateCube(ByVal cubeName As String) As BW.BWCube
            Dim name As String = cubeName
            If Not File.Exists(ObjectPath("cubes", name)) AndAlso File.Exists(ObjectPath("cubes", "$" & name)) Then name = "$" & name
            Dim def As SectionFile = ReadObject("cubes", name)
            Dim c As New BW.BWCube()
            c.Rows = def.Lines("ROWS")
            For Each l As String() In def.Lines("VARIABLES")
                c.Variables.Add(New BW.BWVariable(l(0), ParseType(l, 1), IsFlag(l, 2)))
            Next
            For Each l As String() In def.Lines("DIMENSIONS")
                c.Dimensions.Add(New BW.BWDimension(l(0), ParseType(l, 1), ParseInt(l, 2), Text(l, 3)))
            Next
            For Each l As String() In def.Lines("MEASURES")
                c.Measures.Add(New BW.BWMeasure(l(0), ParseType(l, 1), ParseInt(l, 2), Text(l, 3)))
            Next
            Return c
        End Function

        Public Function TableRows(ByVal tableName As String) As List(Of String())
            Return ReadObject("tables", tableName).Lines("ROWS")
        End Function

        ''' <summary>The rows (tab-separated values in column order) as a data table of the kept columns.</summary>
        Friend Shared Function ResultTable(ByVal names As IList(Of String), ByVal types As IList(Of RFCTYPE), ByVal rows As List(Of String()), ByVal keep As IList(Of Integer)) As DataTable
            Dim dt As New DataTable()
            For Each i As Integer In keep
                dt.Columns.Add(names(i), Convert(types(i), "").GetType())
            Next
            For Each r As String() In rows
                Dim values As New List(Of Object)
                For Each i As Integer In keep
                    values.Add(Convert(types(i), If(i < r.Length, r(i), "")))
                Next
                dt.Rows.Add(values.ToArray())
            Next
            Return dt
        End Function

        Public Function TableFields(ByVal tableName As String) As List(Of Utils.ReadTableField)
            Dim result As New List(Of Utils.ReadTableField)
            For Each l As String() In ReadObject("tables", tableName).Lines("FIELDS")
                result.Add(New Utils.ReadTableField(l(0), ParseType(l, 1), ParseInt(l, 2), ParseInt(l, 3), Text(l, 4)))
            Next
            Return result
        End Function

#End Region

#Region " Files "

        Private Function ObjectPath(ByVal kind As String, ByVal name As String) As String
            If String.IsNullOrWhiteSpace(name) OrElse name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
                Throw New ArgumentException("Not a valid " & kind & " name: " & name)
            End If
            Return Path.Combine(m_Folder, kind, name.Trim() & ".txt")
        End Function

        Private Function ReadObject(ByVal kind As String, ByVal name As String) As SectionFile
            Dim p As String = ObjectPath(kind, name)
            If Not File.Exists(p) Then Throw New ArgumentException(kind.TrimEnd("s"c) & " " & name & " does not exist in the SAP system (" & p & ").")
            Return New SectionFile(p)
        End Function

        Private Function ObjectNames(ByVal kind As String) As List(Of String)
            Dim names As New List(Of String)
            Dim dir As String = Path.Combine(m_Folder, kind)
            If Directory.Exists(dir) Then
                For Each p As String In Directory.GetFiles(dir, "*.txt")
                    names.Add(Path.GetFileNameWithoutExtension(p))
                Next
            End If
            names.Sort(StringComparer.OrdinalIgnoreCase)
            Return names
        End Function

        Private Shared Function Value(ByVal values As Dictionary(Of String, String), ByVal key As String) As String
            Dim v As String = Nothing
            Return If(values.TryGetValue(key, v), v, "")
        End Function

        Private Shared Function Text(ByVal l As String(), ByVal i As Integer) As String
            Return If(i < l.Length, l(i), "")
        End Function

        Private Shared Function IsFlag(ByVal l As String(), ByVal i As Integer) As Boolean
            Return Text(l, i).Trim().ToUpperInvariant() = "X"
        End Function

        Private Shared Function ParseInt(ByVal l As String(), ByVal i As Integer) As Integer
            Dim n As Integer
            Return If(Integer.TryParse(Text(l, i).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, n), n, 0)
        End Function

        Private Shared Function ParseType(ByVal l As String(), ByVal i As Integer) As RFCTYPE
            Dim t As RFCTYPE
            If Not [Enum].TryParse(Text(l, i).Trim(), True, t) Then Throw New FormatException("Unknown type """ & Text(l, i) & """ for " & l(0) & ".")
            Return t
        End Function

        ''' <summary>The value of a cell as the column's type: numbers for the numeric types, text otherwise.</summary>
        Private Shared Function Convert(ByVal type As RFCTYPE, ByVal raw As String) As Object
            raw = If(raw, "")
            Dim s As String = raw.Trim()
            Select Case type
                Case RFCTYPE.INT, RFCTYPE.INT1, RFCTYPE.INT2
                    Return If(s = "", 0, Integer.Parse(s, CultureInfo.InvariantCulture))
                Case RFCTYPE.FLOAT
                    Return If(s = "", 0.0, Double.Parse(s, CultureInfo.InvariantCulture))
                Case RFCTYPE.BCD
                    Return If(s = "", 0D, Decimal.Parse(s, CultureInfo.InvariantCulture))
                Case Else
                    Return raw
            End Select
        End Function

        ''' <summary>A file of [SECTION] blocks of tab-separated lines.</summary>
        Private Class SectionFile
            Private ReadOnly m_Sections As New Dictionary(Of String, List(Of String()))(StringComparer.OrdinalIgnoreCase)
            Private ReadOnly m_Order As New List(Of String)

            Public Sub New(ByVal path As String)
                Dim current As List(Of String()) = Nothing
                For Each line As String In File.ReadAllLines(path)
                    Dim t As String = line.Trim()
                    If t = "" OrElse t.StartsWith("#") Then Continue For
                    If t.StartsWith("[") AndAlso t.EndsWith("]") Then
                        Dim name As String = Regex.Replace(t.Substring(1, t.Length - 2).Trim(), "\s+", " ")
                        If Not m_Sections.TryGetValue(name, current) Then
                            current = New List(Of String())
                            m_Sections(name) = current
                            m_Order.Add(name)
                        End If
                    ElseIf current IsNot Nothing Then
                        current.Add(line.TrimEnd(ControlChars.Cr).Split(ControlChars.Tab))
                    End If
                Next
            End Sub

            Public Function Lines(ByVal section As String) As List(Of String())
                Dim l As List(Of String()) = Nothing
                Return If(m_Sections.TryGetValue(section, l), l, New List(Of String()))
            End Function

            Public Function Values(ByVal section As String) As Dictionary(Of String, String)
                Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each l As String() In Lines(section)
                    d(l(0).Trim()) = If(l.Length > 1, l(1).Trim(), "")
                Next
                Return d
            End Function

            ''' <summary>The rest of each section name that starts with the given word, e.g. "T FROM KNA1" of "RESULT T FROM KNA1".</summary>
            Public Function SectionNames(ByVal word As String) As List(Of String)
                Dim result As New List(Of String)
                For Each n As String In m_Order
                    If n.StartsWith(word & " ", StringComparison.OrdinalIgnoreCase) Then result.Add(n.Substring(word.Length + 1))
                Next
                Return result
            End Function
        End Class

#End Region

    End Class

End Namespace
