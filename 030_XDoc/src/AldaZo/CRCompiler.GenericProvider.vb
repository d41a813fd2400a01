' Generates the source text of a provider class for one data object by filling named code
' templates from `cs` and appending them, in a fixed order, to a single StringBuilder. Each
' template follows the same cycle: clear the shared parameter collection `ps`, add name/value
' pairs, assign `ps` to `pf.Parameters`, then let `pf.Replace` substitute them into the template
' text. Column-level sections loop over the structure from `ExtractFileStructure`, emitting
' declarations, properties, initializers and reader code for each column, with an extra String
' companion for expression columns. SQL text for reading, referencing, inserting, updating and
' deleting comes from a `SQLBuilder` built on the same object and from the `Extract*` helpers.
' Sections that use a command timeout also get a `CTOCOMMENT` value that depends on whether the
' timeout is positive.
#Region " Imports "

Imports System.Text
Imports System.Data.OleDb
Imports App = XDocWizard.App
Imports LanraTor.LanraTor
Imports CRFs.CRStructure
Imports CRText.CRTextStructure
Imports DBFavoritesBookshelf.DBFavoritesBookshelf
Imports System.Web.HttpUtility
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinGrid
Imports CREvaluator.CREvaluator

#End Region

Namespace AldaZo

    Partial Public Class CRCompiler

#Region " Private Methods "

#Region " Compiler Methods "

#Region " Methods used to build the code piece by piece. "

        ''' <summary>
        ''' Returns the whole generated class as one string, sections separated by
        ''' `ControlChars.NewLine`. `s` must actually be a `PROVCRObjectIcon`, because many
        ''' parameters come from `CType(s, PROVCRObjectIcon)`, and that cast throws for any other
        ''' type. `cs` must contain every template key used below, since each `ItemData` result is
        ''' used without a check.
        ''' </summary>
        Private Function BuildGENPROVClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
            Dim strCode As String
            Dim cs0 As CRCodeItem

            Dim ps As New CRParametersCollection
            Dim sb As New Text.StringBuilder
            Dim iColumn As Integer
            Dim fs0 As FileStructure
            Dim fs As CRFileStructure
            Dim strNewLineChars As String
            ' One builder serves every SQL statement below: reference keys, clear-delete, update,
            ' delete on key match and insert.
            Dim sql As New XDoc.AldaZo.SQLBuilder(s)

            strNewLineChars = ControlChars.NewLine

            ' The class header takes the alias, the object name as description, the job name and
            ' the data provider prefix.
            cs0 = cs.ItemData("GENPROVClassHeader")
            ps.Clear()
            ' `pf.Parameters` is set to Nothing before the new set is built and reassigned once it
            ' is complete. Each template therefore gets only the parameters added for it, and
            ' never leftovers from the previous section.
            pf.Parameters = Nothing

            ps.Add(New CRParameter("ALIAS", s.Alias))
            ps.Add(New CRParameter("DESCRIPTION", s.Name))
            ps.Add(New CRParameter("JOBNAME", JobName))
            ps.Add(New CRParameter("PROVPREFIX", CType(s, PROVCRObjectIcon).DataProviderPrefix))
            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)

            fs = ExtractFileStructure(s)
            ' Declares one field per column, typed through `MapDataTypeToVB`.
            For Each fs0 In fs
                ps.Clear()
                pf.Parameters = Nothing

                cs0 = cs.ItemData("GenericFieldDeclaration")
                ps.Add(New CRParameter("FLDNAME", fs0.AliasColumnName))
                ps.Add(New CRParameter("FLDTYPE", fs0.MapDataTypeToVB))
                pf.Parameters = ps

                strCode = pf.Replace(cs0.GetCode)
                sb.Append(strCode & strNewLineChars)

                ' Expression columns get a second String field named after the trimmed alias plus
                ' "AsExpression", e.g. alias "Price " gives "PriceAsExpression". The main field
                ' keeps the alias untrimmed.
                If fs0.AsExpression Then
                    ' Write new declaration for the "asExpression"
                    ps.Clear()
                    pf.Parameters = Nothing

                    cs0 = cs.ItemData("GenericFieldDeclaration")
                    ps.Add(New CRParameter("FLDNAME", fs0.AliasColumnName.Trim & "AsExpression"))
                    ps.Add(New CRParameter("FLDTYPE", "String"))
                    pf.Parameters = ps

                    strCode = pf.Replace(cs0.GetCode)
                    sb.Append(strCode & strNewLineChars)
                End If
            Next fs0

            cs0 = cs.ItemData("GENPROVClassNew")
            ps.Clear()
            pf.Parameters = Nothing
            ' `RowsPerTransaction` is turned into text and trimmed, e.g. 500 becomes "500".
            ps.Add(New CRParameter("NUMTRANSACTIONS", CStr(CType(s, PROVCRObjectIcon).RowsPerTransaction).Trim))
            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)


            cs0 = cs.ItemData("GENPROVClassInitialize")
            ps.Clear()
            pf.Parameters = Nothing

            ps.Add(New CRParameter("JOBNAME", JobName))
            ' The read SQL is wrapped in double quotes so that it lands in the generated code as a
            ' string literal.
            ps.Add(New CRParameter("READSQLSTATEMENT", """" & ExtractReadSQL(s) & """"))
            ps.Add(New CRParameter("PROVPREFIX", CType(s, PROVCRObjectIcon).DataProviderPrefix))
            ps.Add(New CRParameter("SQLOUTPUTFILE", ExtractSQLOutputFile(s)))
            ps.Add(New CRParameter("CMDTIMEOUT", CStr(CType(s, PROVCRObjectIcon).CommandTimeout).Trim))
            ' `CTOCOMMENT` is a single quote, the Visual Basic comment mark, when the timeout is
            ' zero or less, and a space otherwise. This pattern repeats for every section that
            ' uses `CMDTIMEOUT`.
            If CType(s, PROVCRObjectIcon).CommandTimeout <= 0 Then
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            Else
                ps.Add(New CRParameter("CTOCOMMENT", " "))
            End If
            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)

            ps.Clear()
            pf.Parameters = Nothing

            cs0 = cs.ItemData("GENPROVClassExecuteDataReader")
            ps.Clear()
            pf.Parameters = Nothing

            ps.Add(New CRParameter("ALIAS", s.Alias))
            ps.Add(New CRParameter("DESCRIPTION", s.Name))
            ps.Add(New CRParameter("CMDTIMEOUT", CStr(CType(s, PROVCRObjectIcon).CommandTimeout).Trim))
            If CType(s, PROVCRObjectIcon).CommandTimeout <= 0 Then
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            Else
                ps.Add(New CRParameter("CTOCOMMENT", " "))
            End If
            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)

            ps.Clear()
            pf.Parameters = Nothing

            cs0 = cs.ItemData("GENPROVClassCleanup")
            ' The cleanup template is appended as it is, with no parameter substitution.
            sb.Append(cs0.GetCode & strNewLineChars)

            ps.Clear()
            pf.Parameters = ps

            ' The key-setter header is not run through `Replace`. It is extended directly with a
            ' parameter list built from the key columns.
            cs0 = cs.ItemData("GENPROVClassSetReadKeyHeader")
            strCode = cs0.GetCode
            ' Strips a trailing LF and then a trailing CR so that the parameter list continues on
            ' the header's last line. The template must be non-empty, because `Chars(Length - 1)`
            ' on an empty string throws.
            If strCode.Chars(strCode.Length - 1) = Chr(10) Then strCode = strCode.Substring(0, strCode.Length - 1)
            If strCode.Chars(strCode.Length - 1) = Chr(13) Then strCode = strCode.Substring(0, strCode.Length - 1)

            fs = ExtractFileStructure(s)
            iColumn = 0
            ' Appends one `Object` parameter per key column, comma-separated. For example, keys
            ' CustId and OrderNo give "ByVal v_CustId As Object,ByVal v_OrderNo As Object)". With
            ' no key columns, only ")" is added.
            For Each fs0 In fs
                If fs0.IsKey Then
                    If iColumn > 0 Then strCode = strCode & ","
                    strCode = strCode & "ByVal v_" & fs0.AliasColumnName & " As Object"
                    iColumn += 1
                End If
            Next
            strCode = strCode & ")"

            sb.Append(strCode & strNewLineChars)

            cs0 = cs.ItemData("GENPROVClassSetReadKeyFooter")
            ps.Clear()
            pf.Parameters = Nothing

            ' The read SQL is used twice. It goes in quoted as `READSQLSTATEMENT`, and unquoted as
            ' the input to `BuildReferenceTableSQLKeys`, whose result is inserted as
            ' `REFSQLSTATEMENT` without added quotes.
            Dim strSQL As String = ExtractReadSQL(s)
            ps.Add(New CRParameter("READSQLSTATEMENT", """" & strSQL & """"))
            strCode = strSQL
            strSQL = ""
            strSQL = sql.BuildReferenceTableSQLKeys(strCode, False)
            ps.Add(New CRParameter("REFSQLSTATEMENT", strSQL))

            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)

            ps.Clear()
            pf.Parameters = Nothing

            ' The write-key header has no placeholders filled and is appended verbatim.
            cs0 = cs.ItemData("GENPROVClassSetWriteKeyHeader")
            sb.Append(cs0.GetCode & strNewLineChars)

            cs0 = cs.ItemData("GENPROVClassSetWriteKeyFooter")
            ps.Clear()
            pf.Parameters = Nothing

            ' The write-key footer receives three statements from the builder: a delete for
            ' clearing, a variable-based update, and a delete on key match.
            strSQL = sql.BuildDeleteSQLStatement()
            ps.Add(New CRParameter("CLEARDELETESQL", strSQL))

            strSQL = sql.BuildVariableBasedUpdateSQLStatement(False)
            ps.Add(New CRParameter("UPDATESQL", strSQL))

            strSQL = sql.BuildDeleteOnKeyMatchSQLStatement(False)
            ps.Add(New CRParameter("DELETEONKEYMATCHSQL", strSQL))

            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)

            ps.Clear()
            pf.Parameters = Nothing

            ' The clear function needs the provider prefix and the timeout pair.
            cs0 = cs.ItemData("GENPROVClassClearFunction")
            ps.Clear()
            pf.Parameters = Nothing

            ps.Add(New CRParameter("PROVPREFIX", CType(s, PROVCRObjectIcon).DataProviderPrefix))
            ps.Add(New CRParameter("CMDTIMEOUT", CStr(CType(s, PROVCRObjectIcon).CommandTimeout).Trim))
            If CType(s, PROVCRObjectIcon).CommandTimeout <= 0 Then
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            Else
                ps.Add(New CRParameter("CTOCOMMENT", " "))
            End If
            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)

            ps.Clear()
            pf.Parameters = Nothing

            ' The create-table section gets the drop and create statements, plus `RUNDROPSQL`, the
            ' text returned by `ExtractDropTableBoolean`. The template can use it to decide
            ' whether the drop runs.
            cs0 = cs.ItemData("GENPROVClassCreateTable")
            ps.Clear()
            pf.Parameters = Nothing

            ps.Add(New CRParameter("PROVPREFIX", CType(s, PROVCRObjectIcon).DataProviderPrefix))

            strSQL = ""
            strSQL = ExtractDropTableStatement(s)
            ps.Add(New CRParameter("DROPTABLESQL", strSQL))

            strSQL = ""
            strSQL = ExtractCreateTableStatement(s)
            ps.Add(New CRParameter("CREATETABLESQL", strSQL))

            strCode = ""
            ' `strCode` is reused here as a plain holder for the drop flag text. It is overwritten
            ' again before the next section.
            strCode = ExtractDropTableBoolean(s)
            ps.Add(New CRParameter("RUNDROPSQL", strCode))

            ps.Add(New CRParameter("ALIAS", s.Alias))
            ps.Add(New CRParameter("CMDTIMEOUT", CStr(CType(s, PROVCRObjectIcon).CommandTimeout).Trim))
            If CType(s, PROVCRObjectIcon).CommandTimeout <= 0 Then
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            Else
                ps.Add(New CRParameter("CTOCOMMENT", " "))
            End If
            pf.Parameters = ps

            strCode = ""
            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)

            ps.Clear()
            pf.Parameters = Nothing

            ' The same template is filled twice, first with FUNCNAME "PreDML", TYPE "Pre" and the
            ' pre-DML SQL, then with "PostDML", "Post" and the post-DML SQL.
            cs0 = cs.ItemData("GENPROVClassPrePostDMLFunction")
            ps.Clear()
            pf.Parameters = Nothing

            ps.Add(New CRParameter("FUNCNAME", "PreDML"))

            strSQL = ExtractPreDMLSQL(s)
            ps.Add(New CRParameter("PREPOSTSQLSTATEMENT", strSQL))

            ps.Add(New CRParameter("TYPE", "Pre"))

            ps.Add(New CRParameter("ALIAS", s.Alias))
            ps.Add(New CRParameter("PROVPREFIX", CType(s, PROVCRObjectIcon).DataProviderPrefix))
            ps.Add(New CRParameter("CMDTIMEOUT", CStr(CType(s, PROVCRObjectIcon).CommandTimeout).Trim))
            If CType(s, PROVCRObjectIcon).CommandTimeout <= 0 Then
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            Else
                ps.Add(New CRParameter("CTOCOMMENT", " "))
            End If
            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)
            ps.Clear()
            pf.Parameters = Nothing

            ' Second use of the pre/post template, now for the statement that runs after the DML.
            cs0 = cs.ItemData("GENPROVClassPrePostDMLFunction")
            ps.Clear()
            pf.Parameters = Nothing

            ps.Add(New CRParameter("FUNCNAME", "PostDML"))

            strSQL = ExtractPostDMLSQL(s)
            ps.Add(New CRParameter("PREPOSTSQLSTATEMENT", strSQL))

            ps.Add(New CRParameter("TYPE", "Post"))

            ps.Add(New CRParameter("ALIAS", s.Alias))
            ps.Add(New CRParameter("PROVPREFIX", CType(s, PROVCRObjectIcon).DataProviderPrefix))
            ps.Add(New CRParameter("CMDTIMEOUT", CStr(CType(s, PROVCRObjectIcon).CommandTimeout).Trim))
            If CType(s, PROVCRObjectIcon).CommandTimeout <= 0 Then
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            Else
                ps.Add(New CRParameter("CTOCOMMENT", " "))
            End If
            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)

            ps.Clear()
            pf.Parameters = Nothing

            ' The generic functions and properties section takes the alias and the object's
            ' date-time format.
            cs0 = cs.ItemData("GENPROVClassGenericFunctionsProperties")
            ps.Clear()
            pf.Parameters = Nothing

            ps.Add(New CRParameter("ALIAS", s.Alias))

            strCode = ""
            ' `o` is typed `Object`, so `o.DateTimeFormat` is resolved by late binding at run time
            ' on the object's real type. `Convert.ChangeType` to `s`'s own type yields an `Object`
            ' reference for that.
            Dim o As Object = Nothing
            o = Convert.ChangeType(s, s.GetType)
            ' `DATETIMEFORMAT` stays an empty string when the format is Nothing or only blanks.
            ' Otherwise it is the format as stored, untrimmed.
            If o.DateTimeFormat IsNot Nothing Then
                If o.DateTimeFormat.Trim <> "" Then strCode = o.DateTimeFormat
            End If
            ps.Add(New CRParameter("DATETIMEFORMAT", strCode))

            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)

            ps.Clear()
            pf.Parameters = Nothing

            ' Emits one property per column, plus a String property for each expression column's
            ' "AsExpression" companion.
            fs = ExtractFileStructure(s)
            For Each fs0 In fs
                ps.Clear()
                pf.Parameters = Nothing

                cs0 = cs.ItemData("GenericFieldProperties")
                ps.Add(New CRParameter("FLDNAME", fs0.AliasColumnName))
                ps.Add(New CRParameter("FLDTYPE", fs0.MapDataTypeToVB))
                pf.Parameters = ps

                strCode = pf.Replace(cs0.GetCode)
                sb.Append(strCode & strNewLineChars)

                If fs0.AsExpression Then
                    ' Write new property for the "asExpression"
                    ps.Clear()
                    pf.Parameters = Nothing

                    cs0 = cs.ItemData("GenericFieldProperties")
                    ps.Add(New CRParameter("FLDNAME", fs0.AliasColumnName.Trim & "AsExpression"))
                    ps.Add(New CRParameter("FLDTYPE", "String"))
                    pf.Parameters = ps

                    strCode = pf.Replace(cs0.GetCode)
                    sb.Append(strCode & strNewLineChars)
                End If
            Next fs0


            ' The read section starts by resetting every field to the default value from
            ' `MapDataTypeToDefaultValue`.
            cs0 = cs.ItemData("GENPROVClassReadHeader")
            sb.Append(cs0.GetCode & strNewLineChars)

            fs = ExtractFileStructure(s)
            For Each fs0 In fs
                ps.Clear()
                pf.Parameters = Nothing

                cs0 = cs.ItemData("GenericFieldInitialize")
                ps.Add(New CRParameter("FLDNAME", fs0.AliasColumnName))
                ps.Add(New CRParameter("INITVAL", fs0.MapDataTypeToDefaultValue))
                pf.Parameters = ps

                strCode = pf.Replace(cs0.GetCode)
                sb.Append(strCode & strNewLineChars)

                If fs0.AsExpression Then
                    ' Write Initialize for the "asExpression"
                    ps.Clear()
                    pf.Parameters = Nothing

                    cs0 = cs.ItemData("GenericFieldInitialize")
                    ps.Add(New CRParameter("FLDNAME", fs0.AliasColumnName.Trim & "AsExpression"))
                    ' The value `""""""` is two double-quote characters, which form an
                    ' empty-string literal in the generated code. The "AsExpression" companion
                    ' therefore starts empty.
                    ps.Add(New CRParameter("INITVAL", """"""))
                    pf.Parameters = ps

                    strCode = pf.Replace(cs0.GetCode)
                    sb.Append(strCode & strNewLineChars)
                End If
            Next fs0
            ps.Clear()
            pf.Parameters = Nothing

            ' After the initializers, the read body copies each column from the data reader.
            cs0 = cs.ItemData("GENPROVClassBeginRead")
            sb.Append(cs0.GetCode & strNewLineChars)

            fs = ExtractFileStructure(s)
            For Each fs0 In fs
                ps.Clear()
                pf.Parameters = Nothing

                cs0 = cs.ItemData("GENPROVClassGetFieldCode")
                ' The ordinal comes from looking up the column's alias in `fs`, so reader
                ' positions follow the order of the file structure.
                ps.Add(New CRParameter("COLUMNORDINAL", CStr(fs.IndexOf(fs0.AliasColumnName))))
                ps.Add(New CRParameter("FLDNAME", fs0.AliasColumnName))
                ps.Add(New CRParameter("DEFAULTTO", fs0.MapDataTypeToDefaultValue))
                pf.Parameters = ps

                strCode = pf.Replace(cs0.GetCode)
                sb.Append(strCode & strNewLineChars)

                ' `DateTime` columns get a formatting block when the object has a non-blank
                ' date-time format. `ps` is not cleared and `pf.Parameters` is not reassigned
                ' first, so `DATETIMEFORMAT` is added alongside this column's `COLUMNORDINAL`,
                ' `FLDNAME` and `DEFAULTTO`.
                If fs0.Datatype = "DateTime" Then
                    If Not s Is Nothing Then
                        If Not CType(s, PROVCRObjectIcon).DateTimeFormat Is Nothing Then
                            If CType(s, PROVCRObjectIcon).DateTimeFormat.Trim <> "" Then
                                cs0 = cs.ItemData("GenericDateTimeFormat")
                                ps.Add(New CRParameter("DATETIMEFORMAT", CType(s, PROVCRObjectIcon).DateTimeFormat))

                                strCode = pf.Replace(cs0.GetCode)
                                sb.Append(strCode & strNewLineChars)
                            End If
                        End If
                    End If
                End If
            Next
            ' Resets parameters before the read footer, so the next column's leftovers do not
            ' carry into later sections.
            ps.Clear()
            pf.Parameters = Nothing

            cs0 = cs.ItemData("GENPROVClassReadFooter")
            sb.Append(cs0.GetCode & strNewLineChars)

            ' The reference read resets only the columns themselves. Unlike the main read, this
            ' loop emits no initializer for "AsExpression" companions.
            cs0 = cs.ItemData("GENPROVClassReadReferenceHeader")
            sb.Append(cs0.GetCode & strNewLineChars)

            fs = ExtractFileStructure(s)
            For Each fs0 In fs
                ps.Clear()
                pf.Parameters = Nothing

                cs0 = cs.ItemData("GenericFieldInitialize")
                ps.Add(New CRParameter("FLDNAME", fs0.AliasColumnName))
                ps.Add(New CRParameter("INITVAL", fs0.MapDataTypeToDefaultValue))
                pf.Parameters = ps

                strCode = pf.Replace(cs0.GetCode)
                sb.Append(strCode & strNewLineChars)
            Next fs0
            ps.Clear()
            pf.Parameters = Nothing

            ' The reference read's setup needs the provider prefix and the timeout pair before the
            ' per-column copying.
            cs0 = cs.ItemData("GENPROVClassBeginReadReference")
            ps.Clear()
            pf.Parameters = Nothing

            ps.Add(New CRParameter("PROVPREFIX", CType(s, PROVCRObjectIcon).DataProviderPrefix))
            ps.Add(New CRParameter("CMDTIMEOUT", CStr(CType(s, PROVCRObjectIcon).CommandTimeout).Trim))
            If CType(s, PROVCRObjectIcon).CommandTimeout <= 0 Then
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            Else
                ps.Add(New CRParameter("CTOCOMMENT", " "))
            End If
            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)

            ps.Clear()
            pf.Parameters = Nothing

            ' Reads the columns in the reference section the same way as the main read, including
            ' the `DateTime` formatting block.
            fs = ExtractFileStructure(s)
            For Each fs0 In fs
                ps.Clear()
                pf.Parameters = Nothing

                cs0 = cs.ItemData("GENPROVClassGetFieldCode")
                ps.Add(New CRParameter("COLUMNORDINAL", CStr(fs.IndexOf(fs0.AliasColumnName))))
                ps.Add(New CRParameter("FLDNAME", fs0.AliasColumnName))
                ps.Add(New CRParameter("DEFAULTTO", fs0.MapDataTypeToDefaultValue))
                pf.Parameters = ps

                strCode = pf.Replace(cs0.GetCode)
                sb.Append(strCode & strNewLineChars)
                If fs0.Datatype = "DateTime" Then
                    If Not s Is Nothing Then
                        If Not CType(s, PROVCRObjectIcon).DateTimeFormat Is Nothing Then
                            If CType(s, PROVCRObjectIcon).DateTimeFormat.Trim <> "" Then
                                cs0 = cs.ItemData("GenericDateTimeFormat")
                                ps.Add(New CRParameter("DATETIMEFORMAT", CType(s, PROVCRObjectIcon).DateTimeFormat))

                                strCode = pf.Replace(cs0.GetCode)
                                sb.Append(strCode & strNewLineChars)
                            End If
                        End If
                    End If
                End If
            Next fs0
            ps.Clear()
            pf.Parameters = Nothing

            cs0 = cs.ItemData("GENPROVClassReadReferenceFooter")
            sb.Append(cs0.GetCode & strNewLineChars)

            ' The write header gets the variable-based insert SQL, the provider prefix, the
            ' timeout and `SQLENDCHAR` from `AppendSQLWith`. It also gets the pre- and
            ' post-transaction SQL, which the template can place around the batch of rows.
            cs0 = cs.ItemData("GENPROVClassWriteHeader")
            ps.Clear()
            pf.Parameters = Nothing

            strSQL = sql.BuildVariableBasedInsertSQLStatement(False, False)
            ps.Add(New CRParameter("INSERTSQL", strSQL))

            ps.Add(New CRParameter("PROVPREFIX", CType(s, PROVCRObjectIcon).DataProviderPrefix))
            ps.Add(New CRParameter("CMDTIMEOUT", CStr(CType(s, PROVCRObjectIcon).CommandTimeout).Trim))
            ps.Add(New CRParameter("SQLENDCHAR", CType(s, PROVCRObjectIcon).AppendSQLWith))

            ps.Add(New CRParameter("PRETXNSQL", ExtractPreTransactionSQL(s)))
            ps.Add(New CRParameter("POSTTXNSQL", ExtractPostTransactionSQL(s)))

            If CType(s, PROVCRObjectIcon).CommandTimeout <= 0 Then
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            Else
                ps.Add(New CRParameter("CTOCOMMENT", " "))
            End If
            pf.Parameters = ps

            strCode = pf.Replace(cs0.GetCode)
            sb.Append(strCode & strNewLineChars)

            ps.Clear()
            pf.Parameters = Nothing

            ' The closing template ends the generated class, and the builder's content is returned
            ' as the complete source.
            cs0 = cs.ItemData("GENPROVClassEndClass")
            sb.Append(cs0.GetCode & strNewLineChars)

            Return sb.ToString

        End Function

#End Region

#End Region

#End Region

#Region " Public Methods "

#Region " Compiler Methods "

#End Region

#End Region

    End Class

End Namespace
