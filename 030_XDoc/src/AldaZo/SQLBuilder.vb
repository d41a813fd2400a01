' Builds SQL statement text for one table from a column layout (CRFileStructure) and a table name,
' taken from a data-source object or passed in directly. Each Build method walks vFs in order and
' turns every FileStructure record into a column reference. The record's IsKey, ShouldWrite,
' Action and AsExpression flags decide whether it lands in a select list, SET list, VALUES list or
' key condition. With ExFlag False most methods return the text of a string expression:
' double-quoted SQL fragments joined by + to calls of visFormatSQLOutput, or of
' visFormatSQLOutputMySQL for a MySQL source, on m_-prefixed variables; with ExFlag True they use
' placeholders such as :name or {var} instead. Several builders overwrite the shared vWhere field
' with the key condition they generate. The Oracle procedure, its inner UPDATE and its call come
' from three methods whose parameter orders line up.
Option Strict On
Option Explicit On 

Imports CRFs.CRStructure
Imports System.Text

Namespace AldaZo
''' <summary>
''' Holds one table's layout, name, WHERE/HAVING text and alias; vFs and vTbl are set only by the
''' constructors, while the Build methods read them and return new strings.
''' </summary>
Public Class SQLBuilder
    ''' <summary>
    ''' Ordered column records; builders iterate them with For Each and compare a 1-based position
    ''' counter with vFs.Count to choose separators, so record order fixes column order and where
    ''' commas fall.
    ''' </summary>
    Private vFs As CRFileStructure
    Private vTbl As String
    ''' <summary>
    ''' WHERE text. BuildSelectSQLStatement strips comment lines and a leading WHERE from it in
    ''' place, and the reference, update, delete and count builders replace it with the key
    ''' condition they build.
    ''' </summary>
    Private vWhere As String
    Private vHaving As String
    Private vSql As String
    ''' <summary>
    ''' When non-blank, builders that check it write each column as alias.AliasColumnName instead of
    ''' resolving the actual name, and some also append the alias after the table name.
    ''' </summary>
    Private vTableAlias As String

    '///////////////////////////////////////////////////////////
    '   This is the list of CR Object Types.
    '///////////////////////////////////////////////////////////
    Private OD As ODBCCRObjectIcon
    Private OL As OLEDBCRObjectIcon
    Private EX As ExcelCRObjectIcon
    Private AC As AccessCRObjectIcon
    Private MS As MSSQLCRObjectIcon
    Private PR As PROVCRObjectIcon
    Private ODP As ODPNETCRObjectIcon
    Private DBS As DBSwitchCRObjectIcon
    Private DBSR As DBSwitcherCRObjectIcon
    Private MT As MemoryTableCRObjectIcon
    Private TDDN As TDDNCRObjectIcon
    Private DB2 As DB2CRObjectIcon
    Private BSDB As BSDBCRObjectIcon
    Private PGDB As PGDBCRObjectIcon
    Private PGCP As PGCPCRObjectIcon
    Private MYSQL As MySQLCRObjectIcon

    ''' <summary>
    ''' The object passed to the first constructor, or Nothing for the layout-based constructors;
    ''' builders test it for MySQLCRObjectIcon to switch value formatting to
    ''' visFormatSQLOutputMySQL.
    ''' </summary>
    Private BISObject As Object

    ''' <summary>
    ''' Type-mapping source; the MS SQL Server and Oracle builders fetch a DBTypeMappingCollection
    ''' from it by provider name to render parameter declarations.
    ''' </summary>
    Private m_DbTypes As DBTypeMappingFunctions


    ''' <summary>
    ''' Copies layout, table name and WHERE/HAVING from whichever supported source type obj is, and
    ''' keeps obj itself in BISObject; if obj matches none of the types, vFs, vTbl, vWhere and
    ''' vHaving stay Nothing.
    ''' </summary>
    Sub New(ByVal obj As Object)
        BISObject = obj

        ' Each type test is a separate If rather than ElseIf, so an object that matched several
        ' types would end with the fields from the last matching block.
        If TypeOf (obj) Is ODBCCRObjectIcon Then
            OD = CType(obj, ODBCCRObjectIcon)
            vFs = OD.ColumnLayout
            vTbl = OD.TableName
            vWhere = OD.WhereClause
            vHaving = OD.HavingClause
        End If
        If TypeOf (obj) Is OLEDBCRObjectIcon Then
            OL = CType(obj, OLEDBCRObjectIcon)
            vFs = OL.ColumnLayout
            vTbl = OL.TableName
            vWhere = OL.WhereClause
            vHaving = OL.HavingClause
        End If
        If TypeOf (obj) Is ExcelCRObjectIcon Then
            EX = CType(obj, ExcelCRObjectIcon)
            vFs = EX.ColumnLayout
            vTbl = EX.TableName
            vWhere = EX.WhereClause
            vHaving = EX.HavingClause
        End If
        If TypeOf (obj) Is AccessCRObjectIcon Then
            AC = CType(obj, AccessCRObjectIcon)
            vFs = AC.ColumnLayout
            vTbl = AC.TableName
            vWhere = AC.WhereClause
            vHaving = AC.HavingClause
        End If
        If TypeOf (obj) Is MSSQLCRObjectIcon Then
            MS = CType(obj, MSSQLCRObjectIcon)
            vFs = MS.ColumnLayout
            vTbl = MS.TableName
            vWhere = MS.WhereClause
            vHaving = MS.HavingClause
        End If
        If TypeOf (obj) Is PROVCRObjectIcon Then
            PR = CType(obj, PROVCRObjectIcon)
            vFs = PR.ColumnLayout
            vTbl = PR.TableName
            vWhere = PR.WhereClause
            vHaving = PR.HavingClause
        End If
        If TypeOf (obj) Is ODPNETCRObjectIcon Then
            ODP = CType(obj, ODPNETCRObjectIcon)
            vFs = ODP.ColumnLayout
            vTbl = ODP.TableName
            vWhere = ODP.WhereClause
            vHaving = ODP.HavingClause
        End If

        If TypeOf (obj) Is DBSwitchCRObjectIcon Then
            DBS = CType(obj, DBSwitchCRObjectIcon)
            vFs = DBS.ColumnLayout
            vTbl = DBS.TableName
            vWhere = DBS.WhereClause
            vHaving = DBS.HavingClause
        End If

        If TypeOf (obj) Is DBSwitcherCRObjectIcon Then
            DBSR = CType(obj, DBSwitcherCRObjectIcon)
            vFs = DBSR.ColumnLayout
            vTbl = DBSR.TableName
            vWhere = DBSR.WhereClause
            vHaving = DBSR.HavingClause
        End If

        ' A memory table takes its name from SelectedTable and gets no WHERE or HAVING text, so
        ' its SELECT never has those clauses.
        If TypeOf (obj) Is MemoryTableCRObjectIcon Then
            MT = CType(obj, MemoryTableCRObjectIcon)
            vFs = MT.ColumnLayout
            vTbl = MT.SelectedTable
            vWhere = ""
            vHaving = ""

        End If

        ' DB2 and the next four source types read only layout and table name; WHERE and HAVING are
        ' set blank.
        If TypeOf (obj) Is DB2CRObjectIcon Then
            DB2 = CType(obj, DB2CRObjectIcon)
            vFs = DB2.ColumnLayout
            vTbl = DB2.TableName
            vWhere = ""
            vHaving = ""

        End If

        If TypeOf (obj) Is TDDNCRObjectIcon Then
            TDDN = CType(obj, TDDNCRObjectIcon)
            vFs = TDDN.ColumnLayout
            vTbl = TDDN.TableName
            vWhere = ""
            vHaving = ""

        End If

        If TypeOf (obj) Is BSDBCRObjectIcon Then
            BSDB = CType(obj, BSDBCRObjectIcon)
            vFs = BSDB.ColumnLayout
            vTbl = BSDB.TableName
            vWhere = ""
            vHaving = ""

        End If

        If TypeOf (obj) Is PGDBCRObjectIcon Then
            PGDB = CType(obj, PGDBCRObjectIcon)
            vFs = PGDB.ColumnLayout
            vTbl = PGDB.TableName
            vWhere = ""
            vHaving = ""

        End If

        If TypeOf (obj) Is PGCPCRObjectIcon Then
            PGCP = CType(obj, PGCPCRObjectIcon)
            vFs = PGCP.ColumnLayout
            vTbl = PGCP.TableName
            vWhere = ""
            vHaving = ""

        End If

        If TypeOf (obj) Is MySQLCRObjectIcon Then
            MYSQL = CType(obj, MySQLCRObjectIcon)
            vFs = MYSQL.ColumnLayout
            vTbl = MYSQL.TableName
            vWhere = MYSQL.WhereClause
            vHaving = MYSQL.HavingClause

        End If


        ' Set after the type checks so the alias is blank rather than Nothing, because builders
        ' call vTableAlias.Trim.
        vSql = ""
        vTableAlias = ""
        m_DbTypes = New DBTypeMappingFunctions

    End Sub

    ''' <summary>
    ''' Builds from a layout and table name directly; BISObject is Nothing, so the MySQL formatting
    ''' call is never chosen, and WHERE/HAVING start blank.
    ''' </summary>
    Sub New(ByVal Fs As CRFileStructure, ByVal tbl As String)
        BISObject = Nothing
        vFs = Fs
        vTbl = tbl
        vWhere = ""
        vHaving = ""
        vSql = ""
        vTableAlias = ""
        m_DbTypes = New DBTypeMappingFunctions
    End Sub
    ''' <summary>
    ''' Like the two-argument form, but seeds vWhere, which BuildSelectSQLStatement appends after
    ''' stripping comment lines and a leading WHERE keyword.
    ''' </summary>
    Sub New(ByVal Fs As CRFileStructure, ByVal tbl As String, ByVal where As String)
        BISObject = Nothing
        vFs = Fs
        vTbl = tbl
        vWhere = where
        vHaving = ""
        vSql = ""
        vTableAlias = ""
        m_DbTypes = New DBTypeMappingFunctions
    End Sub

    ''' <summary>
    ''' Must not be set to Nothing, since builders call vTableAlias.Trim; a non-blank value changes
    ''' how columns are named in the builders that check it.
    ''' </summary>
    Public Property TableAlias() As String
        Get
            Return vTableAlias
        End Get
        Set(ByVal Value As String)
            vTableAlias = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the shared WHERE text, which after a key-based build holds the generated key
    ''' condition rather than the value last set here.
    ''' </summary>
    Public Property Where() As String
        Get
            Return vWhere
        End Get
        Set(ByVal Value As String)
            vWhere = Value
        End Set
    End Property

    ''' <summary>
    ''' HAVING text; read only by BuildSelectSQLStatement and written only when at least one column
    ''' has the GROUP action.
    ''' </summary>
    Public Property Having() As String
        Get
            Return vHaving
        End Get
        Set(ByVal Value As String)
            vHaving = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True for Char, String, DateTime and Varchar and False for the numeric and Boolean
    ''' names listed; the match is exact and case-sensitive, and any other name falls through End
    ''' Select and returns the Boolean default False.
    ''' </summary>
    Private Function WrapColumnChecker(ByVal DataType As String) As Boolean

        Select Case DataType
            Case "BigInt"
                Return False

            Case "Long"
                Return False

            Case "Boolean"
                Return False

            Case "Char"
                Return True

            Case "String"
                Return True

            Case "DateTime"
                Return True

            Case "Decimal"
                Return False

            Case "Double"
                Return False

            Case "Integer"
                Return False

            Case "Number"
                Return False

            Case "SmallInt"
                Return False

            Case "Varchar"
                Return True

        End Select
    End Function

    ''' <summary>
    ''' Drops SQL line comments from WHERE/HAVING text: carriage returns are removed, the text is
    ''' split on line feeds, lines whose first non-blank characters are -- are skipped, and each
    ''' kept line is rejoined followed by CR LF, the last one included. Example: "a=1", LF, "  --
    ''' note", LF, "AND b=2" becomes "a=1" CRLF "AND b=2" CRLF. A -- later in a line is kept, and
    ''' Nothing or all-blank input returns an empty string.
    ''' </summary>
    Private Function StripCommentLines(ByVal Code As String) As String
        Dim i As Integer
        Dim splitChars(0) As Char
        splitChars(0) = Chr(10)

        Dim StrBuilder As String = ""
        Dim Sep As String = Chr(13).ToString & Chr(10).ToString
        Dim SingleCarriageReturn As String = Chr(13).ToString

        If Code Is Nothing Then Return ""
        If Code.Trim = "" Then Return ""

        'This does a little housekeeping first.  Obviously carriage return and new 
        'line feeds mess this up
        Code = Code.Replace(SingleCarriageReturn, "")

        ' Removing CR before splitting on LF makes CRLF and bare LF line endings give the same
        ' pieces.
        Dim Bits() As String = Code.Split(splitChars)
        For i = 0 To Bits.GetUpperBound(0)
            If Bits(i) IsNot Nothing Then
                If Bits(i).TrimStart.StartsWith("--") Then
                    'DO NOTHING!
                Else
                    StrBuilder &= Bits(i) & Sep
                End If
            End If
        Next

        Return StrBuilder
    End Function

    '///////////////////////////////////////////////////////////
    '   This function parses the column layout and creates
    '   a SELECT SQL Statement.
    '//////////////////////////////////////////////////////////
    Public Function BuildSelectSQLStatement() As String
        ' Builds a plain SELECT without expression quoting: one entry per record, wrapped in an
        ' aggregate per its Action, then FROM table and alias, the stored WHERE, a GROUP BY of the
        ' GROUP columns and HAVING. Example with no alias, records a (GROUP) and b (SUM) on table
        ' t: "SELECT a, SUM(b) FROM t GROUP BY a".
        Dim k As String
        Dim cacn As String
        Dim cpcn As String
        Dim tmpsql As New StringBuilder("")
        Dim sep As String
        Dim rec As FileStructure
        Dim grouplist As New StringBuilder("")
        Dim tmpgrouplist As String
        Dim value As String
        Dim outlist As New StringBuilder("")
        Dim outstr As String
        ' 1-based position of the current record, held as a string and converted with CDbl on each
        ' use; it counts every record, so only the record in the last position of vFs ends with a
        ' space instead of ", ".
        Dim i As String
        i = CStr(0)

        For Each rec In vFs
            cacn = rec.ActualColumnName
            cpcn = rec.AliasColumnName
            k = rec.Action

            ' A missing, blank, None or Custom action is treated as None, leaving the column
            ' unwrapped.
            If IsNothing(k) Then k = "None"

            If k.Trim = "" Or k.Trim = "None" Or k.Trim = "Custom" Then k = "None"

            ' Column reference rule repeated by the builders: without a table alias use
            ' ActualColumnName, fall back to AliasColumnName when that is blank, else an empty
            ' string; with an alias always use alias.AliasColumnName. Example: actual CUST_ID,
            ' alias CustId, table alias c gives "c.CustId"; without the table alias it gives
            ' "CUST_ID".
            If vTableAlias.Trim = "" Then
                If cacn.Trim = "" Then
                    If cpcn.Trim = "" Then
                        value = ""
                    Else
                        value = cpcn
                    End If
                Else
                    value = cacn
                End If
            Else
                value = vTableAlias.Trim & "." & cpcn
            End If

            ' The action must equal one of these names exactly, case and spaces included; any
            ' other value leaves the column unwrapped, as None and GROUP do.
            Select Case k
                Case "None"
                    value = value
                Case "AVG"
                    value = "AVG(" & value & ")"
                Case "COUNT"
                    value = "COUNT(" & value & ")"
                Case "GROUP"
                    value = value
                Case "MAX"
                    value = "MAX(" & value & ")"
                Case "MIN"
                    value = "MIN(" & value & ")"
                Case "SUM"
                    value = "SUM(" & value & ")"
                Case "STDDEV"
                    value = "STDDEV(" & value & ")"
            End Select

            i = CStr(CDbl(i) + 1)

            If CDbl(i) = vFs.Count Then
                sep = " "
            Else
                sep = ", "
            End If

            tmpsql.Append(value & sep)

            ' GROUP columns go into both the select list and the GROUP BY list with the same
            ' separator, so the GROUP BY list can end in a comma that is removed below.
            If k = "GROUP" Then
                grouplist.Append(value & sep)

            End If
        Next

        outlist.Append("SELECT ")
        outstr = tmpsql.ToString
        ' Clears a trailing ", " before FROM: when the second-to-last character is a comma, two
        ' characters go, one further comma directly before is also dropped, and a single space is
        ' restored, so "a, b, " becomes "a, b ".
        If outstr.Length >= 2 Then
            If outstr(outstr.Length - 2) = "," Then
                outstr = outstr.Substring(0, outstr.Length - 2)
                If outstr(outstr.Length - 1) = "," Then
                    outstr = outstr.Substring(0, outstr.Length - 1)
                End If
                outstr += " "
            End If
            If outstr(outstr.Length - 1) <> " " Then
                outstr += " "
            End If
        End If
        outlist.Append(outstr)
        outlist.Append("FROM ")
        outlist.Append(vTbl)

        If vTableAlias.Trim <> "" Then
            outlist.Append(" " & vTableAlias.Trim)
        End If

        If IsNothing(vWhere) Then
            vWhere = ""
        End If

        ' The stripped text is written back to vWhere, so the field keeps this form after the
        ' call.
        vWhere = StripCommentLines(vWhere)

        If vWhere.Trim <> "" Then
            ' If WHERE occurs anywhere, case-insensitively, everything up to it and the one
            ' character after it is dropped, because InStr is 1-based and Substring 0-based: for
            ' "WHERE a=1" InStr gives 1 and Substring(6) leaves "a=1". The keyword is then written
            ' once by the builder.
            If InStr(vWhere, "WHERE", CompareMethod.Text) > 0 Then
                vWhere = vWhere.Substring(InStr(vWhere, "WHERE", CompareMethod.Text) + 5)
            End If
            outlist.Append(" WHERE ")
            outlist.Append(vWhere)
        End If
        tmpgrouplist = ""

        ' The GROUP list is trimmed and one trailing comma removed, so "a, b, " becomes "a, b".
        If grouplist.ToString.Trim <> "" Then
            outlist.Append(" GROUP BY ")
            tmpgrouplist = grouplist.ToString.Trim
            If tmpgrouplist(tmpgrouplist.Length - 1) = "," Then
                tmpgrouplist = tmpgrouplist.Substring(0, tmpgrouplist.Length - 1)
            End If
            outlist.Append(tmpgrouplist)
        End If

        If IsNothing(vHaving) Then
            vHaving = ""
        End If

        vHaving = StripCommentLines(vHaving)

        ' HAVING is written only together with GROUP BY, because tmpgrouplist stays empty
        ' otherwise; its keyword is removed like WHERE, e.g. "HAVING x>1" gives InStr 1,
        ' Substring(7) and "x>1".
        If vHaving.Trim <> "" And tmpgrouplist <> "" Then
            If InStr(vHaving, "HAVING", CompareMethod.Text) > 0 Then
                vHaving = vHaving.Substring(InStr(vHaving, "HAVING", CompareMethod.Text) + 6)
            End If
            outlist.Append(" HAVING ")
            outlist.Append(vHaving)
        End If

        Return outlist.ToString
    End Function

    '///////////////////////////////////////////////////////////
    '   This function parses the column layout and creates
    '   a SELECT SQL Statement.  It only pulls the keys and
    '   is a part of the reports for updating records.
    '//////////////////////////////////////////////////////////
    Public Function BuildSelectSQLStatementKeysOnly() As String
        ' Same select-list rules as BuildSelectSQLStatement, but only key records, no aggregates,
        ' and only SELECT ... FROM table: no alias after the table name, no WHERE, GROUP BY or
        ' HAVING.
        Dim k As String
        Dim cacn As String
        Dim cpcn As String
        Dim tmpsql As New StringBuilder("")
        Dim sep As String
        Dim rec As FileStructure
        Dim outlist As New StringBuilder("")
        Dim outstr As String
        Dim i As String
        Dim value As String

        i = CStr(0)

        For Each rec In vFs
            If rec.IsKey Then
                cacn = rec.ActualColumnName
                cpcn = rec.AliasColumnName
                k = rec.Action

                If IsNothing(k) Then k = "None"

                If k.Trim = "" Or k.Trim = "None" Or k.Trim = "Custom" Then k = "None"

                If vTableAlias.Trim = "" Then
                    If cacn.Trim = "" Then
                        If cpcn.Trim = "" Then
                            value = ""
                        Else
                            value = cpcn
                        End If
                    Else
                        value = cacn
                    End If
                Else
                    value = vTableAlias.Trim & "." & cpcn
                End If


                i = CStr(CDbl(i) + 1)
                ' The counter advances only for keys but is compared with the count of all
                ' records, so unless the last key is the last record every key gets ", " and the
                ' clean-up below turns the final one into a space. Example: keys a and b among
                ' three records give "a, b, " and then "SELECT a, b FROM t".
                If CDbl(i) = vFs.Count Then
                    sep = " "
                Else
                    sep = ", "
                End If
                tmpsql.Append(value & sep)
            End If
        Next

        outlist.Append("SELECT ")
        outstr = tmpsql.ToString
        If outstr.Length >= 2 Then
            If outstr(outstr.Length - 2) = "," Then
                outstr = outstr.Substring(0, outstr.Length - 2)
                If outstr(outstr.Length - 1) = "," Then
                    outstr = outstr.Substring(0, outstr.Length - 1)
                End If
                outstr += " "
            End If
            If outstr(outstr.Length - 1) <> " " Then
                outstr += " "
            End If
        End If
        outlist.Append(outstr)
        outlist.Append("FROM ")
        outlist.Append(vTbl)
        Return outlist.ToString


    End Function
    '///////////////////////////////////////////////////////////
    '   This function accepts a string that represents the
    '   current SQL that is being worked with by the calling object
    '   then appends the original SQL with the Where clause.  Note:
    '   the reason for the passing and returning of a string is
    '   that this will be used by many different lookups in a given
    '   report.
    '//////////////////////////////////////////////////////////
    Public Function BuildReferenceTableSQLKeys(ByVal curSQL As String, ByVal ExFlag As Boolean) As String
        ' Adds key-match conditions to an existing query and returns it as a quoted string
        ' expression. curSQL is split at its first WHERE into a prefix and its existing condition,
        ' and any GROUP BY tail is split off; the key conditions from this layout become the new
        ' WHERE, the old condition is added in parentheses, and the GROUP BY tail goes last.
        ' vWhere is replaced by the generated key condition.
        Dim cacn As String
        Dim cpcn As String

        Dim orderbyStr As String
        Dim tmpwhere As String
        Dim whereportion As String


        Dim rec As FileStructure
        Dim tmp As New StringBuilder("")
        Dim outstr As New StringBuilder
        Dim tmpsql As String = ""
        Dim value As String
        Dim i As String
        Dim j As String
        Dim debugFlag As Boolean

        '0 assures string conversion
        i = CStr(0)
        j = CStr(0)

        For Each rec In vFs
            cacn = rec.ActualColumnName
            cpcn = rec.AliasColumnName

            If vTableAlias.Trim = "" Then
                If cacn.Trim = "" Then
                    If cpcn.Trim = "" Then
                        value = ""
                    Else
                        value = cpcn
                    End If
                Else
                    value = cacn
                End If
            Else
                value = vTableAlias.Trim & "." & cpcn
            End If

            debugFlag = WrapColumnChecker(rec.Datatype)
            ' Key conditions follow layout order; after the first, each is joined with ' + " AND '
            ' in expression form, where the previous fragment has already closed its quote, or
            ' with plain " AND " when ExFlag is True.
            If rec.IsKey = True Then
                If CDbl(j) >= 1 Then

                    If ExFlag = False Then
                        tmp.Append(" + " & Chr(34) & " AND ")
                    Else
                        tmp.Append(" AND ")
                    End If
                End If

                If ExFlag = False Then
                    tmpsql = ""

                    ' Expression form for one key: "(col" ends the open literal, the value is
                    ' visFormatSQLOutput on the v_-prefixed alias variable with FixSingleQuote,
                    ' the quoted data type and True, and the literal ")" follows. No = is written
                    ' here, and the fourth argument is True, whereas SET and VALUES lists pass
                    ' False.
                    tmpsql = "(" & value & Chr(34) & " + visFormatSQLOutput(v_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & True & ") + " & Chr(34) & ")" & Chr(34)
                    ' For a MySQL source object the same fragment calls visFormatSQLOutputMySQL
                    ' instead.
                    If Not BISObject Is Nothing AndAlso TypeOf BISObject Is MySQLCRObjectIcon Then tmpsql = "(" & value & Chr(34) & " + visFormatSQLOutputMySQL(v_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & True & ") + " & Chr(34) & ")" & Chr(34)
                    tmp.Append(tmpsql)
                Else
                    ' With ExFlag True every key uses the same literal placeholder {var}.
                    tmp.Append("(" & value & " = {var})")
                End If
                j = CStr(CDbl(j) + 1)
            End If

        Next

        ' Worked split: for "SELECT a FROM t WHERE x=1" InStr finds WHERE at 17, the prefix is the
        ' first 16 characters "SELECT a FROM t ", and Substring(22) skips WHERE plus the following
        ' space, leaving "x=1". Without WHERE the whole text is the prefix and there is no
        ' existing condition.
        If InStr(curSQL, "WHERE", CompareMethod.Text) > 0 Then
            orderbyStr = curSQL.Substring(0, InStr(curSQL, "WHERE", CompareMethod.Text) - 1)
            whereportion = curSQL.Substring(InStr(curSQL, "WHERE", CompareMethod.Text) + 5)
        Else
            orderbyStr = curSQL
            whereportion = ""
        End If

        tmpwhere = ""

        If whereportion.Trim <> "" Then
            ' The GROUP BY tail is cut from whichever part holds it; the first part keeps the
            ' space before GROUP and the tail starts at GROUP, so "x=1 GROUP BY a" splits into
            ' "x=1 " and "GROUP BY a".
            If InStr(whereportion, " GROUP BY", CompareMethod.Text) > 0 Then
                tmpsql = whereportion
                whereportion = tmpsql.Substring(0, InStr(tmpsql, " GROUP BY", CompareMethod.Text))
                tmpwhere = tmpsql.Substring(InStr(tmpsql, " GROUP BY", CompareMethod.Text))
            End If
        Else
            If InStr(orderbyStr, " GROUP BY", CompareMethod.Text) > 0 Then
                tmpsql = orderbyStr
                orderbyStr = tmpsql.Substring(0, InStr(tmpsql, " GROUP BY", CompareMethod.Text))
                tmpwhere = tmpsql.Substring(InStr(tmpsql, " GROUP BY", CompareMethod.Text))
            End If

        End If

        ' The result opens with a double quote so the prefix is a string literal; its trailing
        ' spaces are trimmed before " WHERE " and the key conditions.
        outstr.Append(Chr(34))
        outstr.Append(orderbyStr.TrimEnd)
        vWhere = tmp.ToString
        If vWhere.Trim <> "" Then
            outstr.Append(" WHERE ")
            outstr.Append(vWhere)
        End If

        ' The old condition is kept in parentheses: ANDed after the key conditions, or introduced
        ' by its own WHERE when there are none, in which case expression form first closes the
        ' prefix literal. Continuing the split example with no keys and ExFlag True gives '"SELECT
        ' a FROM t WHERE (x=1)'.
        If whereportion.Trim <> "" And vWhere <> "" Then
            If ExFlag = False Then
                outstr.Append(" + " & Chr(34) & " AND ")
            Else
                outstr.Append(" AND ")
            End If
            outstr.Append("(" & whereportion & ")")
        ElseIf whereportion.Trim <> "" And vWhere = "" Then
            If ExFlag = False Then
                outstr.Append(Chr(34) & " + " & Chr(34) & " WHERE ")
            Else
                outstr.Append(" WHERE ")
            End If
            outstr.Append("(" & whereportion & ")")
        End If
        Dim returnstr As String
        returnstr = outstr.ToString

        ' The text is closed with a double quote unless it already ends in one, giving '"SELECT a
        ' FROM t WHERE (x=1)"' in the example.
        If returnstr.Length >= 1 Then
            If returnstr.Chars(returnstr.Length - 1) <> Chr(34) Then
                returnstr = returnstr & Chr(34)
            End If
        End If

        ' The GROUP BY tail is appended as its own literal, e.g. ' + " GROUP BY a"'.
        If tmpwhere.Trim <> "" Then
            returnstr = returnstr + " + " + Chr(34) + " " + tmpwhere + Chr(34)
        End If

        ' An empty curSQL with no keys leaves only the opening quote, which becomes an empty
        ' literal of two quotes.
        If returnstr.Trim = Chr(34) Then
            returnstr = Chr(34) & Chr(34)
        End If
        Return returnstr
    End Function

    '///////////////////////////////////////////////////////////
    '   This function parses the column layout and creates
    '   an UPDATE SQL Statement.
    '//////////////////////////////////////////////////////////
    Public Function BuildVariableBasedUpdateSQLStatement(ByVal ExFlag As Boolean) As String
        ' Builds a quoted UPDATE: a SET entry for each ShouldWrite record and, if any record is a
        ' key, a WHERE of key matches. In expression form each SET value is visFormatSQLOutput on
        ' the m_-prefixed alias variable, or the AsExpression value for expression columns; with
        ' ExFlag True SET uses col = :col and keys use null-aware :colISNULL/:colKEY placeholders.
        ' vWhere is replaced by the key condition.
        Dim cacn As String
        Dim cpcn As String
        Dim cvariable As String
        Dim k As String
        Dim tmpsql As New StringBuilder("")

        Dim tmp As String
        Dim rec As FileStructure
        Dim value As String
        Dim keyscheck As Boolean
        Dim separator As String
        Dim tmpout As String
        Dim KeyStr As New StringBuilder

        Dim outstr As New StringBuilder
        Dim AsExpressionsWorkaround1 As String = ""

        Dim lastStringHasComma As Boolean = False
        ' Marks a non-written last record so the second-to-last position ends with a space instead
        ' of ", ".
        If vFs IsNot Nothing AndAlso vFs.Count > 0 Then
            rec = vFs(vFs.Count - 1)
            If rec IsNot Nothing Then
                If rec.ShouldWrite = False Then
                    lastStringHasComma = True
                End If
            End If
        End If
        rec = Nothing

        k = CStr(0)
        Dim keys As String = CStr(0)

        Dim rtnBool As Boolean

        keyscheck = False
        For Each rec In vFs

            cacn = rec.ActualColumnName
            cpcn = rec.AliasColumnName

            If vTableAlias.Trim = "" Then
                If cacn.Trim = "" Then
                    If cpcn.Trim = "" Then
                        value = ""
                    Else
                        value = cpcn
                    End If
                Else
                    value = cacn
                End If
            Else
                value = vTableAlias.Trim & "." & cpcn
            End If
            If rec.ShouldWrite = True Then
                rtnBool = WrapColumnChecker(rec.Datatype)

                If rec.AsExpression = True Then rtnBool = False

                If ExFlag = False Then

                    cvariable = Chr(34) + "'" + Chr(34)
                    If rec.AsExpression = True Then
                        ' Expression columns take m_<alias>AsExpression.Value as written, without
                        ' passing it through visFormatSQLOutput.
                        tmp = value & " = " & Chr(34) & " +  m_" & rec.AliasColumnName.Trim & "AsExpression.Value + " & Chr(34)
                    Else
                        AsExpressionsWorkaround1 = ""
                        AsExpressionsWorkaround1 = value & " = " & Chr(34) & " + visFormatSQLOutput(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34) & ""
                        If Not BISObject Is Nothing AndAlso TypeOf BISObject Is MySQLCRObjectIcon Then AsExpressionsWorkaround1 = value & " = " & Chr(34) & " + visFormatSQLOutputMySQL(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34) & ""
                        tmp = AsExpressionsWorkaround1
                    End If
                Else
                    tmp = value & " = " & ":" & value
                End If

                ' Separator by position among all records: last gives " ", second-to-last gives "
                ' " when the last record is not written, otherwise ", ". Example: a and b written,
                ' c not: a gets ", ", b at position 2 of 3 gets " ", giving "a = :a, b = :b ".
                ' Non-written records still advance the counter in the Else branch.
                k = CStr(CDbl(k) + 1)
                If CDbl(k) = vFs.Count Then
                    separator = " "
                ElseIf CDbl(k) = vFs.Count - 1 Then
                    If lastStringHasComma = True Then
                        separator = " "
                    Else
                        separator = ", "
                    End If
                Else
                    separator = ", "
                End If

                tmpsql.Append(tmp & separator)
            Else
                k = CStr(CDbl(k) + 1)
            End If
            ' Keys join the WHERE list whether or not they are written; after the first, each
            ' condition is preceded by ' + " AND ', the same text for both ExFlag values.
            If rec.IsKey = True Then
                keyscheck = True
                If CDbl(keys) >= 1 Then
                    If ExFlag = False Then
                        KeyStr.Append(" + " & Chr(34) & " AND ")
                    Else
                        KeyStr.Append(" + " & Chr(34) & " AND ")
                    End If
                End If
                If ExFlag = False Then
                    rtnBool = WrapColumnChecker(rec.Datatype)
                    If rec.AsExpression = True Then
                        rtnBool = False
                    End If
                    If rec.AsExpression = True Then
                        ' Every key fragment ends with a double quote, so the finished WHERE chain
                        ' closes the string literal and no closing quote is added later.
                        KeyStr.Append("(" & value & " = " & Chr(34) & " +  m_" & rec.AliasColumnName.Trim & "AsExpression.Value + " & Chr(34) & ")" & Chr(34))
                    Else

                        AsExpressionsWorkaround1 = ""
                        AsExpressionsWorkaround1 = "(" & value & Chr(34) & " + visFormatSQLOutput(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & True & ") + " & Chr(34) & ")" & Chr(34)
                        If Not BISObject Is Nothing AndAlso TypeOf BISObject Is MySQLCRObjectIcon Then AsExpressionsWorkaround1 = "(" & value & Chr(34) & " + visFormatSQLOutputMySQL(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & True & ") + " & Chr(34) & ")" & Chr(34)
                        KeyStr.Append(AsExpressionsWorkaround1)

                    End If
                Else
                    ' A key matches when both the :colISNULL placeholder and the column are null,
                    ' or when the column equals :colKEY, so a null key value can still be matched.
                    KeyStr.Append("((:" & value.Trim & "ISNULL is null and " & value & " is null) or (" & value & " = :" & value.Trim & "KEY))" & Chr(34))
                End If

                keys = CStr(CDbl(keys) + 1)
            End If

        Next
        ' A final ", ", left when non-written records follow the last written one, is replaced by
        ' a single space.
        If Not tmpsql Is Nothing Then
            tmpout = tmpsql.ToString
            If Not tmpout Is Nothing Then
                If Not tmpout = "" Then
                    If tmpout.Length >= 2 Then
                        If tmpout(tmpout.Length - 1) = " " And tmpout(tmpout.Length - 2) = "," Then
                            tmpout = tmpout.Substring(0, tmpout.Length - 2)
                            tmpout = tmpout + " "
                        End If
                    End If
                End If
            End If
        End If

        ' The SET text already ends in a space, so WHERE is appended without a leading one, e.g.
        ' '"UPDATE t SET a = :a, b = :b WHERE ...'.
        outstr.Append(Chr(34))
        outstr.Append("UPDATE ")
        outstr.Append(vTbl)
        If vTableAlias.Trim <> "" Then
            outstr.Append(" " & vTableAlias.Trim)
        End If
        outstr.Append(" SET ")
        outstr.Append(tmpout)

        If keyscheck = True Then
            vWhere = KeyStr.ToString
            If vWhere.Trim <> "" Then
                outstr.Append("WHERE ")
                outstr.Append(vWhere)
            End If
        Else
            ' Without keys nothing has closed the literal, so the quote is added here and the
            ' UPDATE has no WHERE, applying to every row.
            outstr.Append(Chr(34))
        End If

        Return outstr.ToString
    End Function


    Public Function BuildMSSQLProcedureBasedUpdateSQLStatement(ByVal ExFlag As Boolean) As String
        ' Builds a quoted call to sp_executesql that runs a parameterised UPDATE, with col=@col in
        ' SET and (key = @key) in WHERE. The second argument declares the @-parameters using the
        ' MS SQL Server type mapping, and the third assigns each parameter from visFormatSQLOutput
        ' in expression form. Written records feed all three lists; keys that are not written feed
        ' only the declarations and assignments. No table alias is written.
        Dim cacn As String
        Dim cpcn As String
        Dim k As String
        Dim tmpsql As New StringBuilder("")
        Dim tmpStrBuilder As New StringBuilder("")

        Dim tmp As String
        Dim tmp2 As String
        Dim tmp3 As String
        Dim rec As FileStructure
        Dim cactualtype As String
        Dim cvariable As String
        Dim tmpstr As String
        Dim keyscheck As Boolean
        Dim separator As String
        Dim tmpout As String
        Dim KeyStr As New StringBuilder
        Dim keystmpsql As String
        Dim tmplist As New StringBuilder("")
        Dim outstr As New StringBuilder

        Dim AsExpressionsWorkaround1 As String = ""

        Dim lastStringHasComma As Boolean = False
        Dim DataTypeCollection As DBTypeMappingCollection = Me.m_DbTypes.DBTypes.GetTypes("MS SQL Server")
        If vFs IsNot Nothing AndAlso vFs.Count > 0 Then
            rec = vFs(vFs.Count - 1)
            If rec IsNot Nothing Then
                ' Here the last record counts as not written only if it is also not a key, because
                ' a non-written key still adds a declaration and an assignment.
                If rec.ShouldWrite = False AndAlso rec.IsKey = False Then
                    lastStringHasComma = True
                End If
            End If
        End If
        rec = Nothing

        k = CStr(0)
        Dim keys As String = CStr(0)
        Dim rtnBool As Boolean
        keyscheck = False
        cvariable = Chr(34) + "'" + Chr(34)

        For Each rec In vFs

            cacn = rec.ActualColumnName
            cpcn = rec.AliasColumnName
            ' Names are resolved without the table alias: actual name, else alias name, else
            ' empty.
            If cacn.Trim = "" Then
                If cpcn.Trim = "" Then
                    cactualtype = ""
                Else
                    cactualtype = cpcn
                End If
            Else
                cactualtype = cacn
            End If
            If rec.ShouldWrite = True Then
                rtnBool = WrapColumnChecker(rec.Datatype)
                If rec.AsExpression = True Then
                    rtnBool = False
                End If
                If rec.AsExpression = True Then
                    ' Parameter assignment for the third sp_executesql argument; StripOffBrackets
                    ' turns the column name into a parameter name, so "[Order Date]" becomes
                    ' @OrderDate.
                    tmp = "@" & StripOffBrackets(cactualtype) & " = " & Chr(34) & " +  m_" & rec.AliasColumnName.Trim & "AsExpression.Value + " & Chr(34)
                Else
                    tmpstr = ""

                    tmpstr = "@" & StripOffBrackets(cactualtype) & " = " & Chr(34) & " + visFormatSQLOutput(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34)
                    If Not BISObject Is Nothing AndAlso TypeOf BISObject Is MySQLCRObjectIcon Then
                        tmpstr = "@" & StripOffBrackets(cactualtype) & " = " & Chr(34) & " + visFormatSQLOutputMySQL(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34)
                    End If

                    tmp = tmpstr
                End If

                ' tmp2 is the SET entry, e.g. "[Order Date]=@OrderDate"; tmp3 is the parameter
                ' declaration, @ followed by the record's create-table definition without
                ' brackets.
                tmp2 = cactualtype & "=@" & StripOffBrackets(cactualtype)
                tmp3 = "@" & rec.GetCreateTableDefinitionNoBrackets(DataTypeCollection).TrimStart

                k = CStr(CDbl(k) + 1)
                If CDbl(k) = vFs.Count Then
                    separator = " "
                ElseIf CDbl(k) = vFs.Count - 1 Then
                    If lastStringHasComma = True Then
                        separator = " "
                    Else
                        separator = ", "
                    End If
                Else
                    separator = ", "
                End If

                tmpsql.Append(tmp & separator)
                tmpStrBuilder.Append(tmp2 & separator)
                tmplist.Append(tmp3 & separator)

            Else
                k = CStr(CDbl(k) + 1)
            End If
            If rec.IsKey = True Then
                ' A key that is not written still needs its parameter declared and assigned for
                ' the WHERE, so it joins those two lists but not SET; k was already advanced in
                ' the Else above, so that position decides its separator.
                If rec.ShouldWrite = False Then
                    rtnBool = WrapColumnChecker(rec.Datatype)
                    If rec.AsExpression = True Then
                        rtnBool = False
                    End If
                    If rec.AsExpression = True Then
                        tmp = "@" & StripOffBrackets(cactualtype) & " = " & Chr(34) & " +  m_" & rec.AliasColumnName.Trim & "AsExpression.Value + " & Chr(34)
                    Else
                        tmpstr = ""

                        tmpstr = "@" & StripOffBrackets(cactualtype) & " = " & Chr(34) & " + visFormatSQLOutput(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34)
                        If Not BISObject Is Nothing AndAlso TypeOf BISObject Is MySQLCRObjectIcon Then
                            tmpstr = "@" & StripOffBrackets(cactualtype) & " = " & Chr(34) & " + visFormatSQLOutputMySQL(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34)
                        End If
                        tmp = tmpstr
                    End If
                    tmp3 = "@" & rec.GetCreateTableDefinitionNoBrackets(DataTypeCollection).TrimStart
                    If CDbl(k) = vFs.Count Then
                        separator = " "
                    ElseIf CDbl(k) = vFs.Count - 1 Then
                        If lastStringHasComma = True Then
                            separator = " "
                        Else
                            separator = ", "
                        End If
                    Else
                        separator = ", "
                    End If
                    tmplist.Append(tmp3 & separator)
                    tmpsql.Append(tmp & separator)
                End If
                keyscheck = True
                If CDbl(keys) >= 1 Then

                    KeyStr.Append(" + " & Chr(34) & " AND ")

                End If
                ' Each key condition ends with a double quote, closing the literal opened at the
                ' start; later keys reopen it with ' + " AND '.
                KeyStr.Append("(" & cactualtype & " = @" & StripOffBrackets(cactualtype) & ")" & Chr(34))

                keys = CStr(CDbl(keys) + 1)
            End If

        Next

        ' All three lists get the same ", " to space clean-up so none ends in a comma.
        If Not tmpsql Is Nothing Then
            tmpout = tmpsql.ToString
            keystmpsql = tmpStrBuilder.ToString
            tmp = tmplist.ToString
            If Not tmpout Is Nothing Then
                If Not tmpout = "" Then
                    If tmpout.Length >= 2 Then
                        If tmpout(tmpout.Length - 1) = " " And tmpout(tmpout.Length - 2) = "," Then
                            tmpout = tmpout.Substring(0, tmpout.Length - 2)
                            tmpout = tmpout + " "
                        End If
                    End If
                End If
            End If
            If Not keystmpsql Is Nothing Then
                If Not keystmpsql = "" Then
                    If keystmpsql.Length >= 2 Then
                        If keystmpsql(keystmpsql.Length - 1) = " " And keystmpsql(keystmpsql.Length - 2) = "," Then
                            keystmpsql = keystmpsql.Substring(0, keystmpsql.Length - 2)
                            keystmpsql = keystmpsql + " "
                        End If
                    End If
                End If
            End If
            If Not tmp Is Nothing Then
                If Not tmp = "" Then
                    If tmp.Length >= 2 Then
                        If tmp(tmp.Length - 1) = " " And tmp(tmp.Length - 2) = "," Then
                            tmp = tmp.Substring(0, tmp.Length - 2)
                            tmp = tmp + " "
                        End If
                    End If
                End If
            End If
        End If

        ' Resulting shape: '"EXECUTE sp_executesql N'UPDATE t SET a=@a WHERE (k = @k)" + "', N'" +
        ' "@a ..., @k ..." + "', " + "@a = " + visFormatSQLOutput(...) + ", @k = ..."', i.e.
        ' statement, declarations, then values, the argument order sp_executesql takes.
        outstr.Append(Chr(34))

        outstr.Append("EXECUTE sp_executesql N'UPDATE ")
        outstr.Append(vTbl)
        outstr.Append(" SET ")
        outstr.Append(keystmpsql)

        If keyscheck = True Then
            vWhere = KeyStr.ToString
            If vWhere.Trim <> "" Then
                outstr.Append("WHERE ")
                outstr.Append(vWhere)
            End If
        Else
            outstr.Append(Chr(34))
        End If
        outstr.Append(" + " & Chr(34) & "', N'" & Chr(34) & " + " & Chr(34))
        outstr.Append(tmp)
        outstr.Append(Chr(34) & " + " & Chr(34) & "', " & Chr(34) & " + " & Chr(34))
        outstr.Append(tmpout)
        outstr.Append(Chr(34))

        Return outstr.ToString
    End Function

    ''' <summary>
    ''' Turns a column name into a bare identifier: every space is removed, then one leading [ and
    ''' one trailing ] are dropped, so "[Order Date]" becomes "OrderDate". Nothing or blank input is
    ''' returned unchanged, and an exception is caught and the string returned as changed so far.
    ''' </summary>
    Public Function StripOffBrackets(ByVal str As String) As String
        Try

            If str Is Nothing Then Return str
            If str.Trim = "" Then Return str

            str = str.Replace(" ", "")

            If str.Trim.StartsWith("[") Then
                str = str.Trim.Substring(1)
            End If
            If str.Trim.EndsWith("]") AndAlso str.Length > 1 Then
                str = str.Trim.Substring(0, str.Length - 1)
            End If
        Catch ex As Exception

        End Try

        Return str
    End Function
    ''' <summary>
    ''' Builds Oracle CREATE OR REPLACE PROCEDURE text that takes one IN parameter per layout
    ''' record, copies each into a local v_ variable and runs the UPDATE from
    ''' BuildODPNETProcedureBasedUpdateSQLStatement with EXECUTE IMMEDIATE, binding written columns
    ''' and then keys. Types come from the Oracle type mapping.
    ''' </summary>
    Public Function BuildODPNETProcedure(ByVal ProcedureName As String) As String
        Dim cacn As String
        Dim cpcn As String
        Dim rec As FileStructure
        Dim VarName As String
        Dim keyscheck As Boolean
        Dim FuncParam As String
        Dim VarParam As String
        Dim FuncVarAssignment As String
        Dim AssignParam As String
        Dim KeyParam As String

        Dim FuncParamListStr As StringBuilder = New StringBuilder
        Dim VarParamListStr As StringBuilder = New StringBuilder
        Dim VarAssignmentStr As StringBuilder = New StringBuilder
        Dim AssignmentStr As StringBuilder = New StringBuilder
        Dim KeyParamStr As StringBuilder = New StringBuilder
        Dim KeyParamListStr As StringBuilder = New StringBuilder
        Dim FuncParamList As String
        Dim VarParamList As String
        Dim VarAssignmentList As String
        Dim AssignmentList As String
        Dim KeyParamList As String

        Dim returnstr As String = ""
        Dim outstr As New StringBuilder
        Dim UpdateSQLStatement As String

        Dim DataTypeCollection As DBTypeMappingCollection = Me.m_DbTypes.DBTypes.GetTypes("Oracle")

        keyscheck = False

        For Each rec In vFs

            cacn = rec.ActualColumnName
            cpcn = rec.AliasColumnName

            If cacn.Trim = "" Then
                If cpcn.Trim = "" Then
                    VarName = ""
                Else
                    VarName = cpcn
                End If
            Else
                VarName = cacn
            End If

            ' Every record yields an IN parameter pNAME with the name upper-cased, a local
            ' declaration v_ plus its create-table definition, and an assignment v_NAME := pNAME,
            ' all in layout order; BuildODPNETProcedureCall passes one argument per record in the
            ' same order.
            FuncParam = "p" & VarName.ToUpper.Trim & " IN " & rec.GetBasicDBType(DataTypeCollection).TrimStart & ","
            VarParam = "v_" & rec.GetCreateTableDefinition(DataTypeCollection).TrimStart & "; "
            FuncVarAssignment = "v_" & VarName.ToUpper.Trim & " := " & "p" & VarName.ToUpper.Trim & "; "

            ' Written columns and keys are collected separately for the USING list; a written key
            ' appears in both.
            If rec.ShouldWrite = True Then
                AssignParam = "v_" & VarName.ToUpper.Trim & ","
            Else
                AssignParam = ""
            End If
            If rec.IsKey = True Then
                KeyParam = "v_" & VarName.ToUpper.Trim & ","
            Else
                KeyParam = ""
            End If

            FuncParamListStr.Append(FuncParam)
            VarParamListStr.Append(VarParam)
            VarAssignmentStr.Append(FuncVarAssignment)
            If AssignParam.Trim <> "" Then AssignmentStr.Append(AssignParam)
            If KeyParam.Trim <> "" Then KeyParamStr.Append(KeyParam)

        Next

        FuncParamList = FuncParamListStr.ToString
        FuncParamList = RemoveTrailingComma(FuncParamList)

        VarParamList = VarParamListStr.ToString
        VarAssignmentList = VarAssignmentStr.ToString

        AssignmentList = AssignmentStr.ToString
        ' RemoveTrailingComma turns the final comma into a space, so "v_A,v_B," becomes "v_A,v_B
        ' ".
        AssignmentList = RemoveTrailingComma(AssignmentList)
        KeyParamList = KeyParamStr.ToString
        KeyParamList = RemoveTrailingComma(KeyParamList)

        ' The inner UPDATE numbers its placeholders over written columns first and then over keys,
        ' the order the USING list below supplies.
        UpdateSQLStatement = BuildODPNETProcedureBasedUpdateSQLStatement(False)

        outstr.Append("CREATE OR REPLACE PROCEDURE ")
        outstr.Append(ProcedureName)
        outstr.Append("(" & FuncParamList & ")")
        outstr.Append(" AS ")
        outstr.Append(VarParamList)
        outstr.Append(" ")

        outstr.Append("v_SQL   VARCHAR2(32767);")

        outstr.Append(" BEGIN ")

        outstr.Append(VarAssignmentList)
        outstr.Append(" ")
        outstr.Append("v_SQL := ")
        ' The UPDATE is placed between single quotes as the PL/SQL string assigned to v_SQL.
        outstr.Append("'" & UpdateSQLStatement & "';  ")
        ' Example: A and B written, B and C keys give the UPDATE "A = :1, B = :2 WHERE (B = :3)
        ' AND (C = :4)" and "USING v_A,v_B , v_B,v_C", so each bind lines up by position.
        outstr.Append("EXECUTE IMMEDIATE v_SQL USING ")
        outstr.Append(AssignmentList)
        If KeyParamList.Trim <> "" Then
            outstr.Append(", ")
        Else
            outstr.Append(" ")
        End If
        outstr.Append(KeyParamList)
        outstr.Append(";   ")
        ' SQL%ROWCOUNT is the row count of the last statement; zero raises NO_DATA_FOUND to the
        ' caller.
        outstr.Append("IF SQL%ROWCOUNT = 0 THEN RAISE NO_DATA_FOUND; END IF;   ")
        outstr.Append("END;")
        returnstr = outstr.ToString
        Return returnstr
    End Function

    ''' <summary>
    ''' Builds the unquoted UPDATE used inside the Oracle procedure: written columns get positional
    ''' placeholders :1, :2, ... in layout order, then keys continue the numbering in a WHERE joined
    ''' with AND. Example: A and B written, C a non-written key: "UPDATE t SET A = :1, B = :2 WHERE
    ''' (C = :3)". Names ignore the table alias, and vWhere is replaced by the key condition.
    ''' </summary>
    Public Function BuildODPNETProcedureBasedUpdateSQLStatement(ByVal ExFlag As Boolean) As String
        Dim cacn As String
        Dim cpcn As String
        Dim k As String
        Dim tmp As String = Nothing

        Dim rec As FileStructure
        Dim value As String
        Dim keyscheck As Boolean
        Dim separator As String
        Dim var As String = ""
        Dim varstr As New StringBuilder
        Dim VarsCounter As Integer
        Dim KeysVarStr As New StringBuilder
        Dim varCounter As String
        Dim outstr As New StringBuilder
        Dim lastStringHasComma As Boolean = False
        If vFs IsNot Nothing AndAlso vFs.Count > 0 Then
            rec = vFs(vFs.Count - 1)
            If rec IsNot Nothing Then
                If rec.ShouldWrite = False Then
                    lastStringHasComma = True
                End If
            End If
        End If
        rec = Nothing

        k = CStr(0)
        varCounter = CStr(0)
        VarsCounter = 0
        keyscheck = False
        For Each rec In vFs

            cacn = rec.ActualColumnName
            cpcn = rec.AliasColumnName

            If cacn.Trim = "" Then
                If cpcn.Trim = "" Then
                    value = ""
                Else
                    value = cpcn
                End If
            Else
                value = cacn
            End If
            ' VarsCounter counts only written columns here and is not reset, so the key loop
            ' continues from the last SET number.
            If rec.ShouldWrite = True Then
                VarsCounter += 1
                var = value & " = :" & VarsCounter.ToString.Trim
            Else
                var = ""
            End If
            k = CStr(CDbl(k) + 1)
            If CDbl(k) = vFs.Count Then
                separator = " "
            ElseIf CDbl(k) = vFs.Count - 1 Then
                If lastStringHasComma = True Then
                    separator = " "
                Else
                    separator = ", "
                End If
            Else
                separator = ", "
            End If
            ' Non-written records give an empty entry, which is skipped so no bare separator is
            ' added.
            If var.Trim = "" = False And var.Trim = "," = False Then
                varstr.Append(var & separator)
            End If

        Next
        ' Second pass over the same layout for keys only, so all SET placeholders come before all
        ' key placeholders.
        For Each rec In vFs

            cacn = rec.ActualColumnName
            cpcn = rec.AliasColumnName

            If cacn.Trim = "" Then
                If cpcn.Trim = "" Then
                    value = ""
                Else
                    value = cpcn
                End If
            Else
                value = cacn
            End If


            If rec.IsKey = True Then
                VarsCounter += 1
                keyscheck = True
                If CDbl(varCounter) >= 1 Then
                    KeysVarStr.Append(" AND ")
                End If
                KeysVarStr.Append("(" & value & " = :" & VarsCounter.ToString.Trim & ")")
                varCounter = CStr(CDbl(varCounter) + 1)
            End If

        Next
        If Not varstr Is Nothing Then
            tmp = varstr.ToString
            If Not tmp Is Nothing Then
                If Not tmp = "" Then
                    If tmp.Length >= 2 Then
                        If tmp(tmp.Length - 1) = " " And tmp(tmp.Length - 2) = "," Then
                            tmp = tmp.Substring(0, tmp.Length - 2)
                            tmp = tmp + " "
                        End If
                    End If
                End If
            End If
        End If

        outstr.Append("UPDATE ")
        outstr.Append(vTbl)
        outstr.Append(" SET ")

        ' Ensures a space before WHERE; this reads the last character, so at least one written
        ' column is required.
        If tmp(tmp.Length - 1) <> " " Then tmp += " "
        outstr.Append(tmp)

        If keyscheck = True Then
            vWhere = KeysVarStr.ToString
            If vWhere.Trim <> "" Then
                outstr.Append("WHERE ")
                outstr.Append(vWhere)
            End If
        End If
        Return outstr.ToString
    End Function

    ''' <summary>
    ''' Builds the quoted call to the procedure made by BuildODPNETProcedure: the procedure name and
    ''' one visFormatSQLOutput argument per record in layout order, separated by ", " literals and
    ''' joined with +. Every record is included whatever its ShouldWrite, IsKey or AsExpression
    ''' flags, matching the procedure's one parameter per record.
    ''' </summary>
    Public Function BuildODPNETProcedureCall(ByVal ProcedureName As String) As String
        Dim cacn As String
        Dim cpcn As String
        Dim tmp As New StringBuilder
        Dim tmpstr As String
        Dim fs As String

        Dim rec As FileStructure
        Dim value As String
        Dim seperator As String
        Dim outstr As New StringBuilder
        Dim KeysVarStr As New StringBuilder

        Dim KeyVar As String = ""

        Dim lastStringHasColon As Boolean = False
        Dim cnt As Integer = 0
        Dim rtnBool As Boolean
        Dim kvstr As String
        For Each rec In vFs
            cacn = rec.ActualColumnName
            cpcn = rec.AliasColumnName

            If vTableAlias.Trim = "" Then
                If cacn.Trim = "" Then
                    If cpcn.Trim = "" Then
                        value = ""
                    Else
                        value = cpcn
                    End If
                Else
                    value = cacn
                End If
            Else
                value = vTableAlias.Trim & "." & cpcn
            End If


            ' cnt is the record's 1-based position; lastStringHasColon stays False in this method,
            ' so only the last record gets " " and every other record ", ".
            cnt += 1
            If cnt = vFs.Count Then
                seperator = " "
            ElseIf cnt = vFs.Count - 1 Then
                If lastStringHasColon = True Then
                    seperator = " "
                Else
                    seperator = ", "
                End If
            Else
                seperator = ", "
            End If

            rtnBool = WrapColumnChecker(rec.Datatype)
            If rec.AsExpression = True Then rtnBool = False
            ' Argument text for one record: visFormatSQLOutput on the m_-prefixed alias variable
            ' with FixSingleQuote, the quoted data type and False, followed by a literal holding
            ' the separator.
            KeyVar = " visFormatSQLOutput(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34) & seperator & Chr(34)

            ' Every entry but the last is followed by " + " so the next argument continues the
            ' concatenation.
            If cnt = vFs.Count Then
                kvstr = ""
            ElseIf cnt = vFs.Count - 1 Then
                If lastStringHasColon = True Then
                    kvstr = ""
                Else
                    kvstr = " + "
                End If
            Else
                kvstr = " + "
            End If

            If KeyVar Is Nothing Then KeyVar = ""
            If KeyVar.Trim = "" = False And KeyVar.Trim = "+" = False Then tmp.Append(KeyVar & kvstr)
        Next

        fs = tmp.ToString

        ' A final '", " + ' of seven characters is replaced by '" "', the same check the insert
        ' builders use.
        If fs.Length >= 7 Then
            tmpstr = fs.Substring(fs.Length - 7)
            If tmpstr = Chr(34) + ", " + Chr(34) + " + " Then
                fs = fs.Substring(0, fs.Length - 7)
                fs += Chr(34) & " " & Chr(34)
            End If
        End If
        ' Example for records A and B and name P: '"P(" +  visFormatSQLOutput(m_A,...) + ", " +
        ' visFormatSQLOutput(m_B,...) + " " + ")"'; that already ends in a quote, so the check
        ' below adds none.
        outstr.Append(Chr(34) & ProcedureName & "(" & Chr(34) & " + ")
        outstr.Append(fs)
        outstr.Append(" + " & Chr(34) & ")" & Chr(34))
        Dim rtnstr As String
        rtnstr = outstr.ToString
        If rtnstr.Length >= 1 Then
            If Not rtnstr.Chars(rtnstr.Length - 1) = Chr(34) Then
                rtnstr = rtnstr & Chr(34)
            End If
        End If
        Return rtnstr
    End Function

    ''' <summary>
    ''' Replaces one trailing comma with a space and returns other text, including an empty string,
    ''' unchanged.
    ''' </summary>
    Private Function RemoveTrailingComma(ByVal InString As String) As String
        If InString.Length >= 1 Then
            If InString(InString.Length - 1) = "," Then
                InString = InString.Substring(0, InString.Length - 1)
                InString = InString + " "
            End If
        End If
        Return InString
    End Function


    '///////////////////////////////////////////////////////////
    '   This function parses the column layout and creates
    '   an INSERT INTO SQL Statement.
    '//////////////////////////////////////////////////////////
    Public Function BuildVariableBasedInsertSQLStatement(ByVal ExFlag As Boolean, ByVal ValuesOnlyFlag As Boolean) As String
        ' Builds a quoted INSERT from the written records: a column-name list and a matching
        ' VALUES list. In expression form each value is visFormatSQLOutput,
        ' visFormatSQLOutputMySQL or the AsExpression value, followed by a separator literal and
        ' joined with +; with ExFlag True the values are :AliasColumnName placeholders.
        ' ValuesOnlyFlag returns only the parenthesised value list.
        Dim cacn As String
        Dim cpcn As String
        Dim k As String
        Dim tmpsql As New StringBuilder("")
        Dim rec As FileStructure
        Dim value As String
        Dim seperator As String


        Dim returnstring As String = Nothing
        Dim fs As String
        Dim ts As String
        Dim outstr As New StringBuilder
        Dim values As New StringBuilder
        Dim tmpstr As String
        Dim keyval As String
        Dim AsExpressionsWorkaround1 As String = ""

        Dim lastStringHasComma As Boolean = False
        If vFs IsNot Nothing AndAlso vFs.Count > 0 Then
            rec = vFs(vFs.Count - 1)
            If rec IsNot Nothing Then
                If rec.ShouldWrite = False Then
                    lastStringHasComma = True
                End If
            End If
        End If
        rec = Nothing

        k = CStr(0)

        Dim rtnBool As Boolean
        For Each rec In vFs
            ' Only written records contribute; the rest just advance the position counter in the
            ' Else branch, so separators stay tied to position in the whole layout.
            If rec.ShouldWrite = True Then
                cacn = rec.ActualColumnName
                cpcn = rec.AliasColumnName

                If vTableAlias.Trim = "" Then
                    If cacn.Trim = "" Then
                        If cpcn.Trim = "" Then
                            value = ""
                        Else
                            value = cpcn
                        End If
                    Else
                        value = cacn
                    End If
                Else
                    value = vTableAlias.Trim & "." & cpcn
                End If


                k = CStr(CDbl(k) + 1)
                If CDbl(k) = vFs.Count Then
                    seperator = " "
                ElseIf CDbl(k) = vFs.Count - 1 Then
                    If lastStringHasComma = True Then
                        seperator = " "
                    Else
                        seperator = ", "
                    End If
                Else
                    seperator = ", "
                End If
                rtnBool = WrapColumnChecker(rec.Datatype)
                If rec.AsExpression = True Then rtnBool = False
                ' ts holds the column name for the column list here and is reused after the loop
                ' for the finished values text.
                ts = value
                If ExFlag = False Then
                    If rec.AsExpression = True Then
                        keyval = " m_" & rec.AliasColumnName.Trim & "AsExpression.Value + " & Chr(34) & seperator & Chr(34)
                    Else
                        AsExpressionsWorkaround1 = ""
                        AsExpressionsWorkaround1 = " visFormatSQLOutput(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34) & seperator & Chr(34)
                        If Not BISObject Is Nothing AndAlso TypeOf BISObject Is MySQLCRObjectIcon Then
                            AsExpressionsWorkaround1 = " visFormatSQLOutputMySQL(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34) & seperator & Chr(34)
                        End If
                        keyval = AsExpressionsWorkaround1
                    End If
                Else
                    ' The placeholder uses AliasColumnName as it stands, not the resolved column
                    ' name or the table alias.
                    keyval = " :" & rec.AliasColumnName & seperator
                End If
                tmpsql.Append(ts & seperator)
                ' In expression form each value but the last is followed by " + " to continue the
                ' concatenation; with ExFlag True nothing more is added because the placeholder
                ' already carries its separator.
                If ExFlag = False Then
                    If CDbl(k) = vFs.Count Then
                        seperator = ""
                    ElseIf CDbl(k) = vFs.Count - 1 Then
                        If lastStringHasComma = True Then
                            seperator = ""
                        Else
                            seperator = " + "
                        End If
                    Else
                        seperator = " + "
                    End If
                Else
                    seperator = ""
                End If
                values.Append(keyval & seperator)
            Else
                k = CStr(CDbl(k) + 1)
            End If
        Next
        fs = tmpsql.ToString
        ts = values.ToString
        ' When two or more non-written records follow the last written one, its value still ends
        ' with a comma literal and " + ". Example: A written, B and C not: '
        ' visFormatSQLOutput(m_A,...) + ", " + ' has that seven-character tail replaced, ending
        ' '... + " "'.
        If ts.Length >= 7 Then
            tmpstr = ts.Substring(ts.Length - 7)
            If tmpstr = Chr(34) + ", " + Chr(34) + " + " Then
                ts = ts.Substring(0, ts.Length - 7)
                ts += Chr(34) & " " & Chr(34)
            End If
        End If

        ' With ExFlag True the same case leaves ", " at the end of both lists, which these steps
        ' replace with a single space.
        If ts.EndsWith(", ") Then
            ts = ts.Substring(0, ts.Length - 2)
            ts = ts + " "
        End If

        If fs.EndsWith(", ") Then
            fs = fs.Substring(0, fs.Length - 2)
            fs = fs + " "
        End If

        ' Example with A and B written in expression form: '"INSERT INTO t (A, B ) VALUES(" +
        ' visFormatSQLOutput(m_A,...) + ", " +  visFormatSQLOutput(m_B,...) + " " + ")' plus the
        ' closing quote added below; with ExFlag True: '"INSERT INTO t (A, B ) VALUES( :A,  :B
        ' )"'.
        If ValuesOnlyFlag = False Then
            outstr.Append(Chr(34))
            outstr.Append("INSERT INTO ")
            outstr.Append(vTbl)
            If vTableAlias.Trim <> "" Then
                outstr.Append(" " & vTableAlias.Trim)
            End If
            outstr.Append(" (")

            outstr.Append(fs)
            If ExFlag = False Then
                outstr.Append(") VALUES(" & Chr(34) & " + ")
            Else
                outstr.Append(") VALUES(")
            End If

            outstr.Append(ts)
            If ExFlag = False Then
                outstr.Append(" + " & Chr(34) & ")")
            Else
                outstr.Append(")")
            End If
            returnstring = outstr.ToString

            If returnstring.Length >= 1 Then
                If Not returnstring.Chars(returnstring.Length - 1) = Chr(34) Then
                    returnstring = returnstring & Chr(34)
                End If
            End If
        End If

        ' Values-only output wraps the same values text in parentheses, e.g. '"(" + ... + ")"',
        ' with no INSERT INTO or column list.
        If ValuesOnlyFlag = True Then
            outstr.Append(Chr(34))
            If ExFlag = False Then
                outstr.Append("(" & Chr(34) & " + ")
            Else
                outstr.Append("(")
            End If

            outstr.Append(ts)
            If ExFlag = False Then
                outstr.Append(" + " & Chr(34) & ")")
            Else
                outstr.Append(")")
            End If
            returnstring = outstr.ToString
            If returnstring.Length >= 1 Then
                If Not returnstring.Chars(returnstring.Length - 1) = Chr(34) Then
                    returnstring = returnstring & Chr(34)
                End If
            End If

        End If

        Return returnstring
    End Function

    '///////////////////////////////////////////////////////////
    '   This function parses the column layout and creates
    '   an INSERT INTO ... ON DUPLICATE KEY UPDATE SQL Statement.
    '//////////////////////////////////////////////////////////
    Public Function BuildMySQLUpsertStatement(ByVal ExFlag As Boolean) As String
        ' Builds the same quoted INSERT as BuildVariableBasedInsertSQLStatement without the
        ' values-only option, then appends MySQL's ON DUPLICATE KEY UPDATE with the assignments
        ' from BuildMySQLUpsertUpdatePart, so a row whose key already exists is updated instead of
        ' inserted.
        Dim cacn As String
        Dim cpcn As String
        Dim k As String
        Dim tmpsql As New StringBuilder("")
        Dim rec As FileStructure
        Dim value As String
        Dim seperator As String


        Dim returnstring As String
        Dim fs As String
        Dim ts As String
        Dim outstr As New StringBuilder
        Dim values As New StringBuilder
        Dim tmpstr As String
        Dim keyval As String
        Dim AsExpressionsWorkaround1 As String = ""


        Dim lastStringHasComma As Boolean = False
        If vFs IsNot Nothing AndAlso vFs.Count > 0 Then
            rec = vFs(vFs.Count - 1)
            If rec IsNot Nothing Then
                If rec.ShouldWrite = False Then
                    lastStringHasComma = True
                End If
            End If
        End If
        rec = Nothing

        k = CStr(0)

        Dim rtnBool As Boolean
        For Each rec In vFs
            If rec.ShouldWrite = True Then
                cacn = rec.ActualColumnName
                cpcn = rec.AliasColumnName

                If vTableAlias.Trim = "" Then
                    If cacn.Trim = "" Then
                        If cpcn.Trim = "" Then
                            value = ""
                        Else
                            value = cpcn
                        End If
                    Else
                        value = cacn
                    End If
                Else
                    value = vTableAlias.Trim & "." & cpcn
                End If


                k = CStr(CDbl(k) + 1)
                If CDbl(k) = vFs.Count Then
                    seperator = " "
                ElseIf CDbl(k) = vFs.Count - 1 Then
                    If lastStringHasComma = True Then
                        seperator = " "
                    Else
                        seperator = ", "
                    End If
                Else
                    seperator = ", "
                End If
                rtnBool = WrapColumnChecker(rec.Datatype)
                If rec.AsExpression = True Then rtnBool = False
                ts = value
                If ExFlag = False Then
                    If rec.AsExpression = True Then
                        keyval = " m_" & rec.AliasColumnName.Trim & "AsExpression.Value + " & Chr(34) & seperator & Chr(34)
                    Else
                        AsExpressionsWorkaround1 = ""
                        AsExpressionsWorkaround1 = " visFormatSQLOutput(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34) & seperator & Chr(34)
                        If Not BISObject Is Nothing AndAlso TypeOf BISObject Is MySQLCRObjectIcon Then
                            AsExpressionsWorkaround1 = " visFormatSQLOutputMySQL(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34) & seperator & Chr(34)
                        End If
                        keyval = AsExpressionsWorkaround1
                    End If
                Else
                    keyval = " :" & rec.AliasColumnName & seperator
                End If
                tmpsql.Append(ts & seperator)
                If ExFlag = False Then
                    If CDbl(k) = vFs.Count Then
                        seperator = ""
                    ElseIf CDbl(k) = vFs.Count - 1 Then
                        If lastStringHasComma = True Then
                            seperator = ""
                        Else
                            seperator = " + "
                        End If
                    Else
                        seperator = " + "
                    End If
                Else
                    seperator = ""
                End If
                values.Append(keyval & seperator)
            Else
                k = CStr(CDbl(k) + 1)
            End If
        Next
        fs = tmpsql.ToString
        ts = values.ToString
        If ts.Length >= 7 Then
            tmpstr = ts.Substring(ts.Length - 7)
            If tmpstr = Chr(34) + ", " + Chr(34) + " + " Then
                ts = ts.Substring(0, ts.Length - 7)
                ts += Chr(34) & " " & Chr(34)
            End If
        End If

        If ts.EndsWith(", ") Then
            ts = ts.Substring(0, ts.Length - 2)
            ts = ts + " "
        End If

        If fs.EndsWith(", ") Then
            fs = fs.Substring(0, fs.Length - 2)
            fs = fs + " "
        End If

        outstr.Append(Chr(34))
        outstr.Append("INSERT INTO ")
        outstr.Append(vTbl)
        If vTableAlias.Trim <> "" Then
            outstr.Append(" " & vTableAlias.Trim)
        End If
        outstr.Append(" (")

        outstr.Append(fs)
        If ExFlag = False Then
            outstr.Append(") VALUES(" & Chr(34) & " + ")
        Else
            outstr.Append(") VALUES(")
        End If

        outstr.Append(ts)
        If ExFlag = False Then
            outstr.Append(" + " & Chr(34) & ")")
        Else
            outstr.Append(")")
        End If
        returnstring = outstr.ToString

        If returnstring.Length >= 1 Then
            If Not returnstring.Chars(returnstring.Length - 1) = Chr(34) Then
                returnstring = returnstring & Chr(34)
            End If
        End If
        ' In expression form the INSERT string is already closed, so ' + " ON DUPLICATE KEY UPDATE
        ' ' opens a new literal that the update part and the final quote continue and close.
        Dim UpdatePart As String = ""
        UpdatePart = BuildMySQLUpsertUpdatePart(ExFlag)
        If ExFlag = False Then
            returnstring = returnstring & " + " & Chr(34) & " ON DUPLICATE KEY UPDATE " & UpdatePart & Chr(34)
        Else
            ' With ExFlag True the INSERT's closing quote is cut off and the clause goes inside
            ' the same literal; with A a key and B written: '"INSERT INTO t (A, B ) VALUES( :A,
            ' :B ) ON DUPLICATE KEY UPDATE B = :B "'.
            returnstring = returnstring.Substring(0, returnstring.Length - 1) & " ON DUPLICATE KEY UPDATE " & UpdatePart & Chr(34)
        End If
        Return returnstring
    End Function
    ''' <summary>
    ''' Returns the assignment list for ON DUPLICATE KEY UPDATE: one entry per written non-key
    ''' record, with no quote at either end, so it continues a literal the caller has opened.
    ''' Expression entries look like 'B = " + visFormatSQLOutput(m_B,...) + "' and leave a reopened
    ''' literal; ExFlag True entries look like "B = :B".
    ''' </summary>
    Public Function BuildMySQLUpsertUpdatePart(ByVal ExFlag As Boolean) As String

        Dim cacn As String
        Dim cpcn As String
        Dim cvariable As String
        Dim k As String
        Dim tmpsql As New StringBuilder("")
        Dim tmp As String
        Dim rec As FileStructure
        Dim value As String
        Dim keyscheck As Boolean
        Dim separator As String
        Dim tmpout As String
        Dim KeyStr As New StringBuilder
        Dim outstr As New StringBuilder
        Dim AsExpressionsWorkaround1 As String = ""

        Dim lastStringHasComma As Boolean = False
        If vFs IsNot Nothing AndAlso vFs.Count > 0 Then
            rec = vFs(vFs.Count - 1)
            If rec IsNot Nothing Then
                If rec.ShouldWrite = False Then
                    lastStringHasComma = True
                End If
            End If
        End If
        rec = Nothing

        k = CStr(0)
        Dim keys As String = CStr(0)

        Dim rtnBool As Boolean

        keyscheck = False
        For Each rec In vFs

            cacn = rec.ActualColumnName
            cpcn = rec.AliasColumnName

            If vTableAlias.Trim = "" Then
                If cacn.Trim = "" Then
                    If cpcn.Trim = "" Then
                        value = ""
                    Else
                        value = cpcn
                    End If
                Else
                    value = cacn
                End If
            Else
                value = vTableAlias.Trim & "." & cpcn
            End If

            ' Keys are left out because they identify the existing row; they still advance the
            ' position counter.
            If rec.ShouldWrite = True And rec.IsKey = False Then
                rtnBool = WrapColumnChecker(rec.Datatype)

                If rec.AsExpression = True Then rtnBool = False

                If ExFlag = False Then

                    cvariable = Chr(34) + "'" + Chr(34)
                    If rec.AsExpression = True Then
                        tmp = value & " = " & Chr(34) & " +  m_" & rec.AliasColumnName.Trim & "AsExpression.Value + " & Chr(34)
                    Else
                        AsExpressionsWorkaround1 = ""
                        AsExpressionsWorkaround1 = value & " = " & Chr(34) & " + visFormatSQLOutput(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34) & ""
                        If Not BISObject Is Nothing AndAlso TypeOf BISObject Is MySQLCRObjectIcon Then
                            AsExpressionsWorkaround1 = value & " = " & Chr(34) & " + visFormatSQLOutputMySQL(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & False & ") + " & Chr(34) & ""
                        End If
                        tmp = AsExpressionsWorkaround1
                    End If
                Else
                    tmp = value & " = " & ":" & value
                End If

                k = CStr(CDbl(k) + 1)
                If CDbl(k) = vFs.Count Then
                    separator = " "
                ElseIf CDbl(k) = vFs.Count - 1 Then
                    If lastStringHasComma = True Then
                        separator = " "
                    Else
                        separator = ", "
                    End If
                Else
                    separator = ", "
                End If

                tmpsql.Append(tmp & separator)
            Else
                k = CStr(CDbl(k) + 1)
            End If
        Next
        ' A trailing ", ", left when a written key or a non-written record ends the layout,
        ' becomes one space; e.g. A written and B a written key give "A = :A, " and then "A = :A
        ' ".
        If Not tmpsql Is Nothing Then
            tmpout = tmpsql.ToString
            If Not tmpout Is Nothing Then
                If Not tmpout = "" Then
                    If tmpout.Length >= 2 Then
                        If tmpout(tmpout.Length - 1) = " " And tmpout(tmpout.Length - 2) = "," Then
                            tmpout = tmpout.Substring(0, tmpout.Length - 2)
                            tmpout = tmpout + " "
                        End If
                    End If
                End If
            End If
        End If
        outstr.Append(tmpout)
        Return outstr.ToString
    End Function

    '///////////////////////////////////////////////////////////
    '   This function creates a DELETE SQL Statement for the
    '   whole table.  No parameters required.
    '//////////////////////////////////////////////////////////
    Public Function BuildDeleteSQLStatement() As String
        ' Returns '"DELETE FROM t"', with the alias when set, and no WHERE, so it targets every
        ' row.
        Dim outstr As New StringBuilder
        Dim returnstring As String
        outstr.Append(Chr(34))
        outstr.Append("DELETE FROM ")
        outstr.Append(vTbl)
        If vTableAlias.Trim <> "" Then
            outstr.Append(" " & vTableAlias.Trim)
        End If
        returnstring = outstr.ToString
        If returnstring.Length >= 1 Then
            If Not returnstring.Chars(returnstring.Length - 1) = Chr(34) Then
                returnstring = returnstring & Chr(34)
            End If
        End If
        Return returnstring
    End Function
    '///////////////////////////////////////////////////////////
    '   This function parses the column layout and creates
    '   a DELETE SQL Statement based on key matches
    '   only.  Finds the keys matching and then kills them.
    '//////////////////////////////////////////////////////////
    Public Function BuildDeleteOnKeyMatchSQLStatement(ByVal ExFlag As Boolean) As String
        ' Builds a quoted DELETE whose WHERE matches every key column with the same fragments as
        ' BuildVariableBasedUpdateSQLStatement: visFormatSQLOutput with True in expression form,
        ' null-aware :colISNULL/:colKEY with ExFlag True. vWhere is replaced by the key condition.
        Dim cacn As String
        Dim cpcn As String
        Dim tmpsql As New StringBuilder("")
        Dim rec As FileStructure
        Dim value As String
        Dim KeyStr As New StringBuilder

        Dim outstr As New StringBuilder
        Dim returnstring As String
        Dim tmpstr As String
        Dim k As String
        Dim keys As String
        Dim rtnBool As Boolean
        Dim keyscheck As Boolean
        tmpstr = ""
        k = CStr(0)
        keys = CStr(0)

        keyscheck = False

        For Each rec In vFs

            cacn = rec.ActualColumnName
            cpcn = rec.AliasColumnName

            If vTableAlias.Trim = "" Then
                If cacn.Trim = "" Then
                    If cpcn.Trim = "" Then
                        value = ""
                    Else
                        value = cpcn
                    End If
                Else
                    value = cacn
                End If
            Else
                value = vTableAlias.Trim & "." & cpcn
            End If
            rtnBool = WrapColumnChecker(rec.Datatype)
            If rec.AsExpression = True Then rtnBool = False

            ' Key conditions follow layout order, each after the first preceded by ' + " AND ',
            ' and each ends by closing the literal with a double quote.
            If rec.IsKey = True Then
                keyscheck = True
                If CDbl(keys) >= 1 Then
                    If ExFlag = False Then
                        KeyStr.Append(" + " & Chr(34) & " AND ")
                    Else
                        KeyStr.Append(" + " & Chr(34) & " AND ")
                    End If
                End If
                If ExFlag = False Then
                    If rec.AsExpression = True Then
                        KeyStr.Append("(" & value & " = " & Chr(34) & " +  m_" & rec.AliasColumnName.Trim & "AsExpression.Value + " & Chr(34) & ")" & Chr(34))
                    Else

                        tmpstr = ""
                        tmpstr = "(" & value & Chr(34) & " + visFormatSQLOutput(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & True & ") + " & Chr(34) & ")" & Chr(34)
                        If Not BISObject Is Nothing AndAlso TypeOf BISObject Is MySQLCRObjectIcon Then
                            tmpstr = "(" & value & Chr(34) & " + visFormatSQLOutputMySQL(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & True & ") + " & Chr(34) & ")" & Chr(34)
                        End If

                        KeyStr.Append(tmpstr)

                    End If
                Else
                    KeyStr.Append("((:" & value.Trim & "ISNULL is null and " & value & " is null) or (" & value & " = :" & value.Trim & "KEY))" & Chr(34))
                End If

                keys = CStr(CDbl(keys) + 1)
            End If


        Next

        outstr.Append(Chr(34))
        outstr.Append("DELETE FROM ")
        outstr.Append(vTbl)
        If vTableAlias.Trim <> "" Then
            outstr.Append(" " & vTableAlias.Trim)
        End If
        ' With no key columns only the closing quote is added, giving the same whole-table DELETE
        ' as BuildDeleteSQLStatement.
        If keyscheck = True Then
            vWhere = KeyStr.ToString
            If vWhere.Trim <> "" Then
                outstr.Append(" WHERE ")
                outstr.Append(vWhere)
            End If
        Else
            outstr.Append(Chr(34))

        End If


        returnstring = outstr.ToString
        Return returnstring
    End Function

    '///////////////////////////////////////////////////////////
    '   This function parses the column layout and creates
    '   an SQL Select statement that simply counts
    '   all the records matching the keys.
    '//////////////////////////////////////////////////////////
    Public Function BuildGetCountSQLStatement(ByVal ExFlag As Boolean) As String
        ' Builds a quoted SELECT COUNT(*) over the table and alias, with the key condition text
        ' built exactly as in BuildDeleteOnKeyMatchSQLStatement; without keys it counts every row.
        Dim cacn As String
        Dim cpcn As String
        Dim tmpsql As New StringBuilder("")
        Dim tmp As New StringBuilder

        Dim outstr As New StringBuilder
        Dim returnstring As String

        Dim rec As FileStructure
        Dim value As String

        Dim tmpstr As String
        Dim k As String
        Dim keys As String
        Dim rtnBool As Boolean
        Dim keyscheck As Boolean
        tmpstr = ""
        k = CStr(0)
        keys = CStr(0)
        keyscheck = False

        For Each rec In vFs

            cacn = rec.ActualColumnName
            cpcn = rec.AliasColumnName

            If vTableAlias.Trim = "" Then
                If cacn.Trim = "" Then
                    If cpcn.Trim = "" Then
                        value = ""
                    Else
                        value = cpcn
                    End If
                Else
                    value = cacn
                End If
            Else
                value = vTableAlias.Trim & "." & cpcn
            End If

            rtnBool = WrapColumnChecker(rec.Datatype)
            If rec.AsExpression = True Then rtnBool = False


            If rec.IsKey = True Then
                keyscheck = True
                If CDbl(keys) >= 1 Then
                    If ExFlag = False Then
                        tmp.Append(" + " & Chr(34) & " AND ")
                    Else
                        tmp.Append(" + " & Chr(34) & " AND ")
                    End If
                End If
                If ExFlag = False Then
                    If rec.AsExpression = True Then
                        tmp.Append("(" & value & " = " & Chr(34) & " +  m_" & rec.AliasColumnName.Trim & "AsExpression.Value + " & Chr(34) & ")" & Chr(34))
                    Else
                        tmpstr = ""
                        tmpstr = "(" & value & Chr(34) & " + visFormatSQLOutput(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & True & ") + " & Chr(34) & ")" & Chr(34)
                        If Not BISObject Is Nothing AndAlso TypeOf BISObject Is MySQLCRObjectIcon Then
                            tmpstr = "(" & value & Chr(34) & " + visFormatSQLOutputMySQL(m_" & rec.AliasColumnName.Trim & "," & rec.FixSingleQuote.ToString & "," & Chr(34) & rec.Datatype & Chr(34) & ", " & True & ") + " & Chr(34) & ")" & Chr(34)
                        End If
                        tmp.Append(tmpstr)
                    End If
                Else
                    tmp.Append("((:" & value.Trim & "ISNULL is null and " & value & " is null) or (" & value & " = :" & value.Trim & "KEY))" & Chr(34))
                End If
                keys = CStr(CDbl(keys) + 1)
            End If

        Next

        outstr.Append(Chr(34))
        outstr.Append("SELECT COUNT(*) FROM ")
        outstr.Append(vTbl)
        If vTableAlias.Trim <> "" Then
            outstr.Append(" " & vTableAlias.Trim)
        End If
        ' vWhere is replaced by the key condition here as well.
        If keyscheck = True Then
            vWhere = tmp.ToString
            If vWhere.Trim <> "" Then
                outstr.Append(" WHERE ")
                outstr.Append(vWhere)
            End If
        Else
            outstr.Append(Chr(34))
        End If

        returnstring = outstr.ToString
        Return returnstring
    End Function


End Class

End Namespace
