Imports LanraTor.LanraTor

Namespace AldaZo
Partial Public Class CRCompiler

#Region "DBSWITCH"

    ''' <summary>
    ''' The class of a DB switch object (DBSwitchCRObjectIcon): one data class whose database
    ''' kind (ODBC, OLEDB, MSSQL or ODPNET, or a job parameter) is picked when the job runs from
    ''' DBTYPE. It fills the DBSWITCHClass templates in the order of BuildDBSWITCHERClass, with
    ''' the connection, SQL, DML and column settings the class needs, read from the icon's own
    ''' typed members; no ODP.NET class is appended.
    ''' </summary>
    Private Function BuildDBSWITCHClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

        Dim tmp As String
        Dim pm As New CRParametersCollection
        Dim c As CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim fs As CRFs.CRStructure.FileStructure
        Dim kfs As CRFs.CRStructure.CRFileStructure
        Dim crlf As String = vbCrLf
        Dim sw As DBSwitchCRObjectIcon
        Dim KeyParams As String = ""
        Dim KeyArgs As String = ""
        Dim Columns As String = ""
        Dim KeyColumns As String = ""

        If Not TypeOf s Is DBSwitchCRObjectIcon Then Return ""
        sw = CType(s, DBSwitchCRObjectIcon)

        kfs = ExtractFileStructure(s)
        If Not kfs Is Nothing Then
            For Each fs In kfs
                If Columns <> "" Then Columns &= ","
                Columns &= ColumnOf(fs)
                If fs.IsKey = True Then
                    If KeyParams <> "" Then
                        KeyParams &= ","
                        KeyArgs &= ","
                        KeyColumns &= ","
                    End If
                    KeyParams &= "ByVal v_" & fs.AliasColumnName & " As Object"
                    KeyArgs &= "v_" & fs.AliasColumnName
                    KeyColumns &= ColumnOf(fs)
                End If
            Next
        End If

        c = cs.ItemData("DBSWITCHClassHeader")
        pm.Clear()
        pm.Add(New CRParameter("ALIAS", s.Alias))
        pm.Add(New CRParameter("DESCRIPTION", s.Name))
        pm.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassNew")
        pm.Clear()
        pm.Add(New CRParameter("ALIAS", s.Alias))
        pm.Add(New CRParameter("DBTYPE", NotNull(sw.DatabaseType)))
        pm.Add(New CRParameter("WRITETYPE", ExtractWriteType(s)))
        pm.Add(New CRParameter("CONNECTSTRING", NotNull(sw.BuildConnectString)))
        pm.Add(New CRParameter("TABLENAME", NotNull(sw.TableName).Replace("""", """""")))
        pm.Add(New CRParameter("NUMTRANSACTIONS", CStr(sw.RowsPerTransaction)))
        pm.Add(New CRParameter("CMDTIMEOUT", CStr(sw.CommandTimeout)))
        pm.Add(New CRParameter("SQLENDCHAR", NotNull(sw.AppendSQLWith).Replace("""", """""")))
        pm.Add(New CRParameter("COLUMNLIST", Columns.Replace("""", """""")))
        pm.Add(New CRParameter("KEYCOLUMNLIST", KeyColumns.Replace("""", """""")))
        ' The template's CTOCOMMENT lines name the separate ODP.NET class that BuildDBSWITCHERClass
        ' appends; this class has none (Oracle is one more DBTYPE), so they stay commented out.
        pm.Add(New CRParameter("CTOCOMMENT", "'"))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassInitialize")
        pm.Clear()
        pm.Add(New CRParameter("ALIAS", s.Alias))
        pm.Add(New CRParameter("JOBNAME", JobName))
        pm.Add(New CRParameter("READSQLSTATEMENT", Chr(34) & ExtractReadSQL(s) & Chr(34)))
        pm.Add(New CRParameter("SQLOUTPUTFILE", ExtractSQLOutputFile(s)))
        pm.Add(New CRParameter("CMDTIMEOUT", CStr(sw.CommandTimeout)))
        pm.Add(New CRParameter("DATETIMEFORMATNLS", NotNull(sw.DateTimeFormatOracle)))
        pm.Add(New CRParameter("PRETRANSACTIONSQL", ExtractPreTransactionSQL(s).Replace("""", """""")))
        pm.Add(New CRParameter("POSTTRANSACTIONSQL", ExtractPostTransactionSQL(s).Replace("""", """""")))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassCleanup")
        sb.Append(c.GetCode & crlf)

        ' Read key: the template's last line takes the key parameter list, then the key arguments
        ' are passed on in the same order.
        c = cs.ItemData("DBSWITCHClassSetReadKeyHeader")
        sb.Append(TrimLastLineBreak(c.GetCode) & KeyParams & ")" & crlf)
        c = cs.ItemData("DBSWITCHClassSetReadKeyCheckObject")
        sb.Append(c.GetCode & crlf)
        c = cs.ItemData("DBSWITCHClassSetReadKeyOnObject")
        sb.Append(TrimLastLineBreak(c.GetCode) & KeyArgs & ")" & crlf)
        c = cs.ItemData("DBSWITCHClassSetReadKeyFooter")
        sb.Append(c.GetCode & crlf)

        c = cs.ItemData("DBSWITCHClassSetWriteKeyHeader")
        pm.Clear()
        pm.Add(New CRParameter("KEYCOLUMNLIST", KeyColumns.Replace("""", """""")))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassGenericFunctionsProperties")
        pm.Clear()
        pm.Add(New CRParameter("ALIAS", s.Alias))
        pm.Add(New CRParameter("DATETIMEFORMAT", NotNull(sw.DateTimeFormat).Trim))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        If Not kfs Is Nothing Then
            For Each fs In kfs
                c = cs.ItemData("DBSWITCHClassFieldProperties")
                pm.Clear()
                pm.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
                pm.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB))
                pm.Add(New CRParameter("COLNAME", ColumnOf(fs).Replace("""", """""")))
                pf.Parameters = pm
                tmp = pf.Replace(c.GetCode)
                sb.Append(tmp & crlf)
                ' Expression fields get a second String property, as in the DAL class.
                If fs.AsExpression = True Then
                    pm.Clear()
                    pm.Add(New CRParameter("FLDNAME", fs.AliasColumnName.Trim & "AsExpression"))
                    pm.Add(New CRParameter("FLDTYPE", "String"))
                    pm.Add(New CRParameter("COLNAME", ColumnOf(fs).Replace("""", """""")))
                    pf.Parameters = pm
                    tmp = pf.Replace(c.GetCode)
                    sb.Append(tmp & crlf)
                End If
            Next
        End If

        c = cs.ItemData("DBSWITCHClassExecuteDataReader")
        sb.Append(c.GetCode & crlf)
        c = cs.ItemData("DBSWITCHClassReadHeader")
        sb.Append(c.GetCode & crlf)
        c = cs.ItemData("DBSWITCHClassReadReferenceHeader")
        sb.Append(c.GetCode & crlf)
        c = cs.ItemData("DBSWITCHClassWriteHeader")
        sb.Append(c.GetCode & crlf)

        c = cs.ItemData("DBSWITCHClassPrePostDMLFunction")
        pm.Clear()
        pm.Add(New CRParameter("FUNCNAME", "PreDML"))
        pm.Add(New CRParameter("SQLSTATEMENT", ExtractPreDMLSQL(s).Replace("""", """""")))
        pm.Add(New CRParameter("ONFAILURE", ExtractPreDMLAction(s)))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassPrePostDMLFunction")
        pm.Clear()
        pm.Add(New CRParameter("FUNCNAME", "PostDML"))
        pm.Add(New CRParameter("SQLSTATEMENT", ExtractPostDMLSQL(s).Replace("""", """""")))
        pm.Add(New CRParameter("ONFAILURE", ExtractPostDMLAction(s)))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassCreateTable")
        pm.Clear()
        pm.Add(New CRParameter("CREATETABLESQL", ExtractCreateTableStatement(s).Replace("""", """""")))
        pm.Add(New CRParameter("DROPTABLESQL", ExtractDropTableStatement(s).Replace("""", """""")))
        pm.Add(New CRParameter("DROPTABLE", ExtractDropTableBoolean(s)))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassEndClass")
        sb.Append(c.GetCode & crlf)
        pf.Parameters = Nothing

        Return sb.ToString

    End Function

    ' The table column of a field: its actual name, or its alias where none is kept.
    Private Function ColumnOf(ByVal fs As CRFs.CRStructure.FileStructure) As String
        If fs.ActualColumnName Is Nothing OrElse fs.ActualColumnName.Trim = "" Then Return fs.AliasColumnName
        Return fs.ActualColumnName
    End Function

    ' A template without its trailing line break, so that code can continue its last line.
    Private Function TrimLastLineBreak(ByVal code As String) As String
        If code.EndsWith(vbLf) Then code = code.Substring(0, code.Length - 1)
        If code.EndsWith(vbCr) Then code = code.Substring(0, code.Length - 1)
        Return code
    End Function

#End Region

End Class
End Namespace
