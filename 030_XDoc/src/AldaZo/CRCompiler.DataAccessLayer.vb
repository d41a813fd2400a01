' Generates the Visual Basic source for a data access class and its object-layer class and
' interface, all driven by one data object icon. BuildDALClass steps through a fixed sequence of
' named code templates from the code item collection. It fills each one through the parameter
' functions, using values from the icon, its field structure and SQL built by a SQLBuilder, and
' appends the results to one StringBuilder. The order of those appends is the order of members in
' the generated source. Database-specific output is chosen by testing the icon's runtime type, and
' an ODPNET class is appended last when that applies.
Imports System.Data.SqlClient
Imports XDoc.AldaZo
Imports System.Text
Imports CRFs
Imports LanraTor.LanraTor
Imports CREvaluator

Namespace AldaZo
    Partial Public Class CRCompiler
        ''' <summary>
        ''' Returns the whole generated source as one string. Every section follows the same
        ''' pattern: pick template ci by name, clear the shared parameter set ps, add the values
        ''' that section needs, hand ps to pf, and append pf.Replace of the template text followed
        ''' by CRLF. A template name missing from cs, or a field structure that cannot be extracted,
        ''' surfaces as an exception from the called members rather than being handled here.
        ''' </summary>
        Function BuildDALClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

            Dim tStr As String
            Dim ci As CRCodeItem
            ' ps is a single parameter collection reused for every section. It is cleared before
            ' each one, so values such as DBTYPE or FLDNAME from an earlier section cannot leak
            ' into the next template's substitution.
            Dim ps As New CRParametersCollection
            Dim sb As New StringBuilder

            Dim cnt As Integer
            Dim tField As CRFs.CRStructure.FileStructure
            Dim bFirstPass As Boolean
            Dim CRFields As CRFs.CRStructure.CRFileStructure
            Dim SQL As String
            Dim s_upsert As String
            Dim s_mssql_update As String
            Dim FileDT As String

            Dim sCRLF As String = ControlChars.CrLf
            ' sb2 is built once from the icon and supplies every generated SQL statement: the
            ' reference key SQL, delete, update, upsert, keys-only select and insert. Its output
            ' therefore reflects the icon as it stood when it was constructed.
            Dim sb2 As New SQLBuilder(s)

            'Class Header
            ci = cs.ItemData("DALClassHeader")
            ps.Clear()
            pf.Parameters = Nothing
            ' The class header template receives the alias, the icon's display name and the job
            ' name passed in by the caller.
            ps.Add(New CRParameter("ALIAS", s.Alias))
            ps.Add(New CRParameter("DESCRIPTION", s.Name))
            ps.Add(New CRParameter("JOBNAME", JobName))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Property Variablea
            CRFields = ExtractFileStructure(s)
            ' Each field in the icon's structure gets one member declaration typed by its VB
            ' mapping. A field flagged AsExpression also gets a companion String member whose name
            ' is the trimmed alias plus "AsExpression", so a field aliased "Amount" yields both
            ' Amount and AmountAsExpression.
            For Each tField In CRFields
                ps.Clear()
                pf.Parameters = Nothing
                ci = cs.ItemData("DALClassFieldDeclaration")
                ps.Add(New CRParameter("ALIAS", s.Alias))
                ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName))
                ps.Add(New CRParameter("FLDTYPE", tField.MapDataTypeToVB))
                pf.Parameters = ps
                tStr = pf.Replace(ci.GetCode)
                sb.Append(tStr & sCRLF)
                If tField.AsExpression = True Then
                    ps.Clear()
                    pf.Parameters = Nothing
                    ci = cs.ItemData("DALClassFieldDeclaration")
                    ps.Add(New CRParameter("ALIAS", s.Alias))
                    ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName.Trim & "AsExpression"))
                    ps.Add(New CRParameter("FLDTYPE", "String"))
                    pf.Parameters = ps
                    tStr = pf.Replace(ci.GetCode)
                    sb.Append(tStr & sCRLF)
                End If
            Next tField

            'Class New
            ci = cs.ItemData("DALClassNew")
            ps.Clear()
            pf.Parameters = Nothing

            'Class New that uses the value in the object layer command timeout.
            Dim p As Object = Nothing
            ' Converting s to its own runtime type and holding it in an Object makes the member
            ' accesses on p late-bound. RowsPerTransaction, CacheObj, CommandTimeout and
            ' DateTimeFormat are then resolved against whichever icon subclass s actually is, and
            ' this relies on late binding being permitted.
            p = Convert.ChangeType(s, s.GetType)
            ps.Add(New CRParameter("NUMTRANSACTIONS", p.RowsPerTransaction.ToString.Trim))
            ' PRELOADKEYS is "True" only when the action, compared in upper case, is
            ' UpdateOrInsertNew and the cache is enabled. Every other action, and an
            ' UpdateOrInsertNew with the cache disabled, gives "False".
            If p.GetActionAsString.ToUpper = "UPDATEORINSERTNEW" Then
                If p.CacheObj.Enabled = True Then
                    ps.Add(New CRParameter("PRELOADKEYS", "True"))
                Else
                    ps.Add(New CRParameter("PRELOADKEYS", "False"))
                End If
            Else
                ps.Add(New CRParameter("PRELOADKEYS", "False"))
            End If

            'MultiDatabase support class new code adds DBType property value to generated object layer code.
            If TypeOf s Is DBSwitcherCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", CType(s, DBSwitcherCRObjectIcon).DatabaseType))
            End If

            If TypeOf s Is MSSQLCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "MSSQL"))
            End If

            If TypeOf s Is MySQLCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "MYSQL"))
            End If

            If TypeOf s Is OLEDBCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "OLEDB"))
            End If

            If TypeOf s Is ODBCCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "ODBC"))
            End If

            If TypeOf s Is ExcelCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "OLEDB"))
            End If

            If TypeOf s Is AccessCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "OLEDB"))
            End If

            If TypeOf s Is ODPNETCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "ODPNET"))
            End If

            If TypeOf s Is DB2CRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "DB2"))
            End If

            ' ps now carries NUMTRANSACTIONS, PRELOADKEYS and, for recognised icon types, DBTYPE
            ' for the constructor template.
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Initialize
            ci = cs.ItemData("DALClassInitialize")
            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))
            ps.Add(New CRParameter("JOBNAME", JobName))
            ' The read SQL is wrapped in double-quote characters so it is substituted as a VB
            ' string literal in the generated code, not as bare text.
            ps.Add(New CRParameter("READSQLSTATEMENT", Chr(34) & ExtractReadSQL(s) & Chr(34)))
            ps.Add(New CRParameter("SQLOUTPUTFILE", ExtractSQLOutputFile(s)))
            p = Nothing
            p = Convert.ChangeType(s, s.GetType)
            ' CommandTimeout is rendered as trimmed text. The same conversion is repeated for
            ' every section whose template takes CMDTIMEOUT.
            ps.Add(New CRParameter("CMDTIMEOUT", p.CommandTimeout.ToString.Trim))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Execute Data Reader
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassExecuteDataReader")
            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))
            ps.Add(New CRParameter("DESCRIPTION", s.Name))
            p = Nothing
            p = Convert.ChangeType(s, s.GetType)
            ps.Add(New CRParameter("CMDTIMEOUT", p.CommandTimeout.ToString.Trim))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Load Query Results To Cache
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassLoadQueryResultsToCacheDb")
            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))
            ps.Add(New CRParameter("QUERYNAME", s.Name))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)


            'Class Cleanup
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassCleanup")
            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Set Read Key
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassSetReadKeyHeader")
            ' The SetReadKey header is used as raw text with no parameter substitution, because
            ' its parameter list is appended directly to it below.
            tStr = ci.GetCode
            'Fix for missing blank line after property?
            If tStr.Chars(tStr.Length - 1) = ControlChars.Lf Then
                tStr = tStr.Substring(0, tStr.Length - 1)
            End If
            If tStr.Chars(tStr.Length - 1) = ControlChars.Cr Then
                tStr = tStr.Substring(0, tStr.Length - 1)
            End If


            CRFields = ExtractFileStructure(s)
            cnt = 0
            For Each tField In CRFields
                If tField.IsKey = True Then
                    ' The parameters are comma-separated with no space, and every key is typed As
                    ' Object whatever its data type. Keys CustID and Qty give "ByVal v_CustID As
                    ' Object,ByVal v_Qty As Object". With no key fields the list is empty and the
                    ' signature closes as "()".
                    If cnt > 0 Then tStr &= ","
                    tStr &= "ByVal v_" & tField.AliasColumnName & " As Object"
                    cnt += 1
                End If
            Next
            ' The generated method is tied to the interface named myIObjectLayer_ plus the trimmed
            ' alias, which is the interface emitted later in this function from the
            ' ObjectLayerInterface templates.
            tStr &= ") Implements myIObjectLayer_" & s.Alias.Trim & ".SetReadKey"
            sb.Append(tStr & sCRLF)


            ci = cs.ItemData("DALClassSetReadKeyFooter")
            ps.Clear()
            pf.Parameters = Nothing

            ' The read SQL is fetched once and used twice: quoted, as READSQLSTATEMENT, and
            ' unquoted, as input to BuildReferenceTableSQLKeys, whose result becomes
            ' REFSQLSTATEMENT.
            Dim ReadSQL As String = ExtractReadSQL(s)
            ps.Add(New CRParameter("READSQLSTATEMENT", Chr(34) & ReadSQL & Chr(34)))
            tStr = ReadSQL
            ReadSQL = ""
            ReadSQL = sb2.BuildReferenceTableSQLKeys(tStr, False)
            ps.Add(New CRParameter("REFSQLSTATEMENT", ReadSQL))

            pf.Parameters = ps
            SQL = pf.Replace(ci.GetCode)
            sb.Append(SQL & sCRLF)

            'Class Set Write Key
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassSetWriteKeyHeader")
            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassSetWriteKeyFooter")
            ps.Clear()
            pf.Parameters = Nothing
            Dim DeleteSQL As String
            Dim UpdateSQL As String
            ' The write-key footer receives several alternative statements at once: delete,
            ' variable-based update, an MSSQL procedure-based update, a MySQL upsert and a
            ' delete-on-key-match. The template itself decides which of them to use.
            DeleteSQL = sb2.BuildDeleteSQLStatement
            ps.Add(New CRParameter("CLEARDELETESQL", DeleteSQL))
            UpdateSQL = sb2.BuildVariableBasedUpdateSQLStatement(False)
            ps.Add(New CRParameter("UPDATESQL", UpdateSQL))
            s_mssql_update = sb2.BuildMSSQLProcedureBasedUpdateSQLStatement(False)
            ps.Add(New CRParameter("MSSQLUPDATESQL", s_mssql_update))
            s_upsert = Chr(34) & Chr(34)
            s_upsert = sb2.BuildMySQLUpsertStatement(False)
            ps.Add(New CRParameter("UPSERTSQL", s_upsert))
            ' DeleteSQL is overwritten here with the key-match delete after the first delete
            ' statement has already been stored in ps, so the CLEARDELETESQL value is unaffected.
            DeleteSQL = sb2.BuildDeleteOnKeyMatchSQLStatement(False)
            ps.Add(New CRParameter("DELETEONKEYMATCHSQL", DeleteSQL))

            'Build set current key code here
            CRFields = ExtractFileStructure(s)
            ' DeleteSQL is reused here to build a VB expression, not SQL, that joins the current
            ' key values with " + vbNullChar + ". With key CustID as String and Qty as Integer, it
            ' yields "m_CustID.Value + vbNullChar + CStr(m_Qty.Value)". DateTime keys are tested first and use
            ' .Value.ToUpper instead.
            DeleteSQL = ""
            bFirstPass = True
            For Each tField In CRFields
                If tField.IsKey = True Then
                    If bFirstPass = True Then
                        bFirstPass = False
                    Else
                        DeleteSQL &= " + vbNullChar + "
                    End If
                    If tField.Datatype = "DateTime" Then
                        DeleteSQL &= "m_" & tField.AliasColumnName.Trim & ".Value.ToUpper"
                    Else
                        If tField.MapDataTypeToVB = "String" Then
                            DeleteSQL &= "m_" & tField.AliasColumnName.Trim & ".Value"
                        Else
                            DeleteSQL &= "CStr(m_" & tField.AliasColumnName.Trim & ".Value)"
                        End If
                    End If
                End If
            Next

            If DeleteSQL Is Nothing Then DeleteSQL = ""
            ' When there are no key fields the expression is empty, so two quote characters are
            ' substituted instead. The generated code then receives the empty string literal ""
            ' and still compiles.
            If DeleteSQL.Trim = "" Then
                ps.Add(New CRParameter("SETCURRENTKEY", Chr(34) & Chr(34)))
            Else
                ps.Add(New CRParameter("SETCURRENTKEY", DeleteSQL))
            End If
            pf.Parameters = ps
            ' ps at this point holds CLEARDELETESQL, UPDATESQL, MSSQLUPDATESQL, UPSERTSQL,
            ' DELETEONKEYMATCHSQL and SETCURRENTKEY for the footer template.
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)


            'Class Get ReadCount
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassGetReadCount")
            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Update CacheStatistics
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassUpdateCacheStatistics")
            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Pre Read Keys Header
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassPreReadKeysHeader")
            ' The pre-read keys header is appended verbatim, with no substitution.
            sb.Append(ci.GetCode & sCRLF)


            'Class Pre Read Keys Dimension SQL output variables
            CRFields = ExtractFileStructure(s)
            ' Only key fields get a local variable declaration in the pre-read keys routine.
            ' Non-key fields are skipped entirely here.
            For Each tField In CRFields
                If tField.IsKey = True Then
                    ps.Clear()
                    pf.Parameters = Nothing
                    ci = cs.ItemData("DALClassPreReadKeysDimVars")
                    ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName))
                    ps.Add(New CRParameter("FLDTYPE", tField.MapDataTypeToVB))
                    pf.Parameters = ps
                    tStr = pf.Replace(ci.GetCode)
                    sb.Append(tStr & sCRLF)
                End If
            Next tField

            'Class Pre Read Keys Begin Read
            ci = cs.ItemData("DALClassPreReadKeysBeginRead")
            ps.Clear()
            pf.Parameters = Nothing
            SQL = ""
            ' The keys-only select is the base of READKEYSSQL. A user WHERE clause is appended to
            ' it only for an enabled cache whose wizard type is Custom. Express caches, and
            ' disabled caches, read all keys without a filter.
            SQL = sb2.BuildSelectSQLStatementKeysOnly()
            'Add WHERE clause if there is one.
            Dim WhereClause As String = ""
            p = Nothing
            p = Convert.ChangeType(s, s.GetType)
            If p.CacheObj.Enabled = True Then
                If p.CacheObj.CacheWizardType = CacheWizardTypes.Custom Then
                    WhereClause = p.CacheObj.WHEREClause
                    If WhereClause Is Nothing Then WhereClause = ""
                    ' CRLF pairs are replaced before lone LFs, so "A = 1\r\nAND B = 2" becomes "A
                    ' = 1 AND B = 2" with one space, not two. This keeps the clause on one line so
                    ' it can be joined to the select with a single separating space.
                    WhereClause = WhereClause.Replace(ControlChars.CrLf, " ")
                    WhereClause = WhereClause.Replace(ControlChars.Lf, " ")
                    SQL &= " " & WhereClause
                End If
            End If

            ps.Add(New CRParameter("READKEYSSQL", SQL))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            ps.Clear()
            pf.Parameters = Nothing

            'Class Pre Read Keys Get Fields
            CRFields = ExtractFileStructure(s)
            cnt = 0
            For Each tField In CRFields
                If tField.IsKey = True Then
                    ps.Clear()
                    pf.Parameters = Nothing
                    ci = cs.ItemData("DALClassPreReadKeysGetFields")
                    ' COLUMNORDINAL counts only key fields, starting at 0. With keys CustID and
                    ' Qty in field order, CustID reads column 0 and Qty column 1, so the keys-only
                    ' select must list key columns in that same order.
                    ps.Add(New CRParameter("COLUMNORDINAL", CStr(cnt).Trim))
                    ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName))
                    ' DEFAULTTO is the field type's default value, given to the generated read
                    ' code alongside the column ordinal.
                    ps.Add(New CRParameter("DEFAULTTO", tField.MapDataTypeToDefaultValue))
                    pf.Parameters = ps
                    tStr = pf.Replace(ci.GetCode)
                    sb.Append(tStr & sCRLF)

                    ' A date-format snippet follows a key's read code only when the key is
                    ' DateTime and the icon has a non-blank DateTimeFormat. Non-date keys and
                    ' blank formats add nothing.
                    If tField.Datatype = "DateTime" Then
                        If Not s Is Nothing Then
                            If Not p.DateTimeFormat Is Nothing Then
                                If Not p.DateTimeFormat.Trim = "" Then
                                    ci = cs.ItemData("DALClassPreReadKeysFormatDates")
                                    ps.Add(New CRParameter("DATETIMEFORMAT", CStr(p.DateTimeFormat)))
                                    tStr = pf.Replace(ci.GetCode)
                                    sb.Append(tStr & sCRLF)
                                End If
                            End If
                        End If

                    End If

                    ' cnt advances only inside the key branch, so non-key fields never consume an
                    ' ordinal.
                    cnt += 1
                End If
            Next tField


            ps.Clear()
            pf.Parameters = Nothing

            'Class Pre Read Keys Footer
            ci = cs.ItemData("DALClassPreReadKeysFooter")

            ps.Clear()
            pf.Parameters = Nothing

            ' The pre-read keys footer receives the alias and BUILDKEYSCODE, the v_-parameter key
            ' expression built below.
            ps.Add(New CRParameter("ALIAS", s.Alias))

            'Build set current key code
            CRFields = ExtractFileStructure(s)
            ' This has the same shape as SETCURRENTKEY but is built from the v_ parameters of
            ' SetReadKey. Keys CustID as String and Qty as Integer give "v_CustID + vbNullChar + CStr(v_Qty)".
            ' The field filter and order must match the SETCURRENTKEY loop so that both produce
            ' comparable key strings.
            DeleteSQL = ""
            bFirstPass = True
            For Each tField In CRFields
                If tField.IsKey = True Then
                    If bFirstPass = True Then
                        bFirstPass = False
                    Else
                        DeleteSQL &= " + vbNullChar + "
                    End If
                    If tField.Datatype = "DateTime" Then
                        DeleteSQL &= "v_" & tField.AliasColumnName.Trim & ".ToUpper()"
                    Else
                        If tField.MapDataTypeToVB = "String" Then
                            DeleteSQL &= "v_" & tField.AliasColumnName.Trim
                        Else
                            DeleteSQL &= "CStr(v_" & tField.AliasColumnName.Trim & ")"
                        End If
                    End If
                End If
            Next

            If DeleteSQL Is Nothing Then DeleteSQL = ""
            If DeleteSQL.Trim = "" Then
                ' As with SETCURRENTKEY, an empty key list becomes the literal "" so the generated
                ' assignment remains valid VB.
                ps.Add(New CRParameter("BUILDKEYSCODE", Chr(34) & Chr(34)))
            Else
                ps.Add(New CRParameter("BUILDKEYSCODE", DeleteSQL))
            End If

            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Use Cache Function Header
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassUseCacheHeader")

            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))
            Dim UseCacheCode As String
            Dim dtbox As New CRCollectionCRObjectIcon
            Dim dtcol As New CRCollectionCRObjectIcon
            p = Nothing
            p = Convert.ChangeType(s, s.GetType)
            tStr = ""
            ' FUNCCODE becomes the body of the generated use-cache function. A disabled cache
            ' returns False, an enabled Express cache returns True, and a Custom cache uses the
            ' user's own code.
            If p.CacheObj.Enabled = True Then
                If p.CacheObj.CacheWizardType = CacheWizardTypes.Custom Then
                    ' Custom use-cache code has CRLF collapsed to LF. It is then passed through
                    ' RefactorDataTypes with a collection holding only this icon and an empty
                    ' second collection.
                    UseCacheCode = p.CacheObj.UseCacheCode.Replace(ControlChars.CrLf, ControlChars.Lf)
                    dtbox.Add(s)

                    'Refactor binddatatype syntax from old to new style.
                    tStr = RefactorDataTypes(UseCacheCode, dtbox, dtcol)

                Else
                    tStr = "Return True      'Wizard Type = Express"
                End If
            Else
                tStr = "Return False    'No Cache, Enabled = False"
            End If

            ps.Add(New CRParameter("FUNCCODE", tStr))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Use Cache Function Footer
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassUseCacheFooter")

            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Clear Method
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassClearFunction")

            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))
            p = Nothing
            p = Convert.ChangeType(s, s.GetType)
            ' The clear function template gets the alias and the command timeout.
            ps.Add(New CRParameter("CMDTIMEOUT", p.CommandTimeout.ToString.Trim))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)


            'Class Create Table Method
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassCreateTable")

            ps.Clear()
            pf.Parameters = Nothing

            'Extract the Drop Table SQL Syntax.
            SQL = ""
            ' The drop and create statements and the run-drop flag all come from the icon.
            ' RUNDROPSQL is substituted as the string that ExtractDropTableBoolean returns.
            SQL = ExtractDropTableStatement(s)
            ps.Add(New CRParameter("DROPTABLESQL", SQL))

            'Extract the Create Table SQL Syntax.
            SQL = ""
            SQL = ExtractCreateTableStatement(s)
            ps.Add(New CRParameter("CREATETABLESQL", SQL))

            'Extract the Run Drop boolean
            tStr = ""
            tStr = ExtractDropTableBoolean(s)
            ps.Add(New CRParameter("RUNDROPSQL", tStr))

            ps.Add(New CRParameter("ALIAS", s.Alias))
            p = Nothing
            p = Convert.ChangeType(s, s.GetType)
            ps.Add(New CRParameter("CMDTIMEOUT", p.CommandTimeout.ToString.Trim))

            pf.Parameters = ps

            tStr = ""
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class PreDML Method
            ps.Clear()
            pf.Parameters = Nothing
            ' PreDML and PostDML share one template. They differ only by FUNCNAME, TYPE and the
            ' SQL taken from ExtractPreDMLSQL or ExtractPostDMLSQL.
            ci = cs.ItemData("DALClassPrePostDMLFunction")

            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("FUNCNAME", "PreDML"))

            SQL = ExtractPreDMLSQL(s)
            ps.Add(New CRParameter("PREPOSTSQLSTATEMENT", SQL))
            ps.Add(New CRParameter("TYPE", "Pre"))
            ps.Add(New CRParameter("ALIAS", s.Alias))
            p = Nothing
            p = Convert.ChangeType(s, s.GetType)
            ps.Add(New CRParameter("CMDTIMEOUT", p.CommandTimeout.ToString.Trim))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class PostDML Method
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassPrePostDMLFunction")

            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("FUNCNAME", "PostDML"))

            SQL = ExtractPostDMLSQL(s)
            ps.Add(New CRParameter("PREPOSTSQLSTATEMENT", SQL))
            ps.Add(New CRParameter("TYPE", "Post"))
            ps.Add(New CRParameter("ALIAS", s.Alias))
            p = Nothing
            p = Convert.ChangeType(s, s.GetType)
            ps.Add(New CRParameter("CMDTIMEOUT", p.CommandTimeout.ToString.Trim))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Generic Functions Properties
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassGenericFunctionsProperties")

            ps.Clear()
            pf.Parameters = Nothing

            ps.Add(New CRParameter("ALIAS", s.Alias))
            ' FileDT stays empty unless the icon has a non-blank DateTimeFormat, so DATETIMEFORMAT
            ' is always present in ps, possibly as an empty string.
            FileDT = ""
            p = Nothing
            p = Convert.ChangeType(s, s.GetType)

            If Not p.DateTimeFormat Is Nothing Then
                If Not p.DateTimeFormat.Trim = "" Then
                    FileDT = p.DateTimeFormat
                End If
            End If
            ps.Add(New CRParameter("DATETIMEFORMAT", FileDT))

            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Class Field Properties
            CRFields = ExtractFileStructure(s)
            ' These property templates mirror the field declarations above, one per field plus an
            ' AsExpression String property. The two loops must stay in step, or properties would
            ' refer to members that were never declared.
            For Each tField In CRFields
                ps.Clear()
                pf.Parameters = Nothing
                ci = cs.ItemData("DALClassFieldProperties")
                ps.Add(New CRParameter("ALIAS", s.Alias))
                ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName))
                ps.Add(New CRParameter("FLDTYPE", tField.MapDataTypeToVB))
                pf.Parameters = ps
                tStr = pf.Replace(ci.GetCode)
                sb.Append(tStr & sCRLF)
                If tField.AsExpression = True Then
                    ps.Clear()
                    pf.Parameters = Nothing
                    ci = cs.ItemData("DALClassFieldProperties")
                    ps.Add(New CRParameter("ALIAS", s.Alias))
                    ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName.Trim & "AsExpression"))
                    ps.Add(New CRParameter("FLDTYPE", "String"))
                    pf.Parameters = ps
                    tStr = pf.Replace(ci.GetCode)
                    sb.Append(tStr & sCRLF)
                End If
            Next tField

            'Class Read Header
            ci = cs.ItemData("DALClassReadHeader")

            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))

            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)
            ps.Clear()
            pf.Parameters = Nothing

            'Add code to initialize fields.

            CRFields = ExtractFileStructure(s)
            ' Before the read, each field is reset to its type's default. Each AsExpression
            ' companion is reset to two quote characters, which is the empty string literal "" in
            ' the generated code.
            For Each tField In CRFields
                ps.Clear()
                pf.Parameters = Nothing

                ci = cs.ItemData("GenericFieldInitialize")
                ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName))
                ps.Add(New CRParameter("INITVAL", tField.MapDataTypeToDefaultValue))
                pf.Parameters = ps
                tStr = pf.Replace(ci.GetCode)
                sb.Append(tStr & sCRLF)

                If tField.AsExpression = True Then
                    ps.Clear()
                    pf.Parameters = Nothing
                    ci = cs.ItemData("GenericFieldInitialize")
                    ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName.Trim & "AsExpression"))
                    ps.Add(New CRParameter("INITVAL", Chr(34) & Chr(34)))
                    pf.Parameters = ps
                    tStr = pf.Replace(ci.GetCode)
                    sb.Append(tStr & sCRLF)
                End If

            Next

            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("DALClassBeginRead")
            ' The begin-read template is appended verbatim.
            sb.Append(ci.GetCode & sCRLF)

            CRFields = ExtractFileStructure(s)
            For Each tField In CRFields
                ps.Clear()
                pf.Parameters = Nothing

                ci = cs.ItemData("DALClassGetFieldCode")
                ' Here the ordinal comes from CRFields.IndexOf on the alias column name, not from
                ' a running counter as in the pre-read keys loop, because this read covers every
                ' field rather than keys only.
                ps.Add(New CRParameter("COLUMNORDINAL", CStr(CRFields.IndexOf(tField.AliasColumnName))))
                ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName))
                ps.Add(New CRParameter("DEFAULTTO", tField.MapDataTypeToDefaultValue))
                pf.Parameters = ps

                tStr = pf.Replace(ci.GetCode)
                sb.Append(tStr & sCRLF)

                ' The date-format snippet is emitted per DateTime field only when the icon's
                ' DateTimeFormat is non-blank. p is re-fetched from s before the check.
                If tField.Datatype = "DateTime" Then
                    If Not s Is Nothing Then
                        p = Nothing
                        p = Convert.ChangeType(s, s.GetType)
                        If Not p.DateTimeFormat Is Nothing Then
                            If Not p.DateTimeFormat.Trim = "" Then
                                ci = cs.ItemData("GenericDateTimeFormat")
                                ps.Add(New CRParameter("DATETIMEFORMAT", CStr(p.DateTimeFormat)))
                                tStr = pf.Replace(ci.GetCode)
                                sb.Append(tStr & sCRLF)
                            End If
                        End If
                    End If
                End If
            Next

            ps.Clear()
            pf.Parameters = Nothing

            ci = cs.ItemData("DALClassReadFooter")
            ' The read footer is appended verbatim and closes the read routine opened by
            ' DALClassReadHeader.
            sb.Append(ci.GetCode & sCRLF)


            ci = cs.ItemData("DALClassReadReferenceHeader")

            ps.Clear()
            pf.Parameters = Nothing
            ps.Add(New CRParameter("ALIAS", s.Alias))

            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)
            ps.Clear()
            pf.Parameters = Nothing

            'Add code to initialize fields.

            CRFields = ExtractFileStructure(s)
            ' The reference read resets only the plain fields. Unlike the read above, it has no
            ' AsExpression companions to initialise.
            For Each tField In CRFields
                ps.Clear()
                pf.Parameters = Nothing

                ci = cs.ItemData("GenericFieldInitialize")
                ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName))
                ps.Add(New CRParameter("INITVAL", tField.MapDataTypeToDefaultValue))
                pf.Parameters = ps
                tStr = pf.Replace(ci.GetCode)
                sb.Append(tStr & sCRLF)
            Next
            ps.Clear()
            pf.Parameters = Nothing

            ci = cs.ItemData("DALClassBeginReadReference")
            ps.Clear()
            pf.Parameters = Nothing
            p = Nothing
            p = Convert.ChangeType(s, s.GetType)
            ' The begin-reference-read template takes only CMDTIMEOUT.
            ps.Add(New CRParameter("CMDTIMEOUT", p.CommandTimeout.ToString.Trim))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            ps.Clear()
            pf.Parameters = Nothing

            CRFields = ExtractFileStructure(s)
            ' The field read code repeats the main read's per-field pattern, including the
            ' conditional date formatting, inside the reference read routine.
            For Each tField In CRFields
                ps.Clear()
                pf.Parameters = Nothing

                ci = cs.ItemData("DALClassGetFieldCode")
                ps.Add(New CRParameter("COLUMNORDINAL", CStr(CRFields.IndexOf(tField.AliasColumnName))))
                ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName))
                ps.Add(New CRParameter("DEFAULTTO", tField.MapDataTypeToDefaultValue))
                pf.Parameters = ps

                tStr = pf.Replace(ci.GetCode)
                sb.Append(tStr & sCRLF)

                If tField.Datatype = "DateTime" Then
                    If Not s Is Nothing Then
                        p = Nothing
                        p = Convert.ChangeType(s, s.GetType)
                        If Not p.DateTimeFormat Is Nothing Then
                            If Not p.DateTimeFormat.Trim = "" Then
                                ci = cs.ItemData("GenericDateTimeFormat")
                                ps.Add(New CRParameter("DATETIMEFORMAT", CStr(p.DateTimeFormat)))
                                tStr = pf.Replace(ci.GetCode)
                                sb.Append(tStr & sCRLF)
                            End If
                        End If
                    End If
                End If
            Next


            ps.Clear()
            pf.Parameters = Nothing

            ci = cs.ItemData("DALClassReadReferenceFooter")
            ' The reference read footer is appended verbatim and closes that routine.
            sb.Append(ci.GetCode & sCRLF)

            'Class Write Header
            ci = cs.ItemData("DALClassWriteHeader")

            ps.Clear()
            pf.Parameters = Nothing
            p = Nothing
            p = Convert.ChangeType(s, s.GetType)
            ps.Add(New CRParameter("ALIAS", s.Alias))
            ' Each of the three parameters is either a single quote, the VB comment mark, or a
            ' space. For any icon exactly one of them is a space: MySQL icons get
            ' WRITEMYSQLCOMMENT, DB2 icons get WRITEDB2COMMENT, and every other type gets
            ' WRITESTANDARDCOMMENT.
            If TypeOf s Is MySQLCRObjectIcon Then
                ps.Add(New CRParameter("WRITESTANDARDCOMMENT", "'"))
                ps.Add(New CRParameter("WRITEDB2COMMENT", "'"))
                ps.Add(New CRParameter("WRITEMYSQLCOMMENT", " "))
            Else
                If TypeOf s Is DB2CRObjectIcon Then
                    ps.Add(New CRParameter("WRITESTANDARDCOMMENT", "'"))
                    ps.Add(New CRParameter("WRITEDB2COMMENT", " "))
                    ps.Add(New CRParameter("WRITEMYSQLCOMMENT", "'"))
                Else
                    ps.Add(New CRParameter("WRITESTANDARDCOMMENT", " "))
                    ps.Add(New CRParameter("WRITEDB2COMMENT", "'"))
                    ps.Add(New CRParameter("WRITEMYSQLCOMMENT", "'"))
                End If
            End If

            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'This logic will be added into the code based on the if/then statement.
            ps.Clear()
            pf.Parameters = Nothing
            Dim s_values_only As String = ""


            'Build write logic for MySQL which uses REPLACE INTO syntax.
            If TypeOf s Is MySQLCRObjectIcon Then
                ci = cs.ItemData("DALClassWriteMySQL")
                ps.Clear()
                pf.Parameters = Nothing

                SQL = sb2.BuildVariableBasedInsertSQLStatement(False, False)
                ps.Add(New CRParameter("INSERTSQL", SQL))
                s_values_only = sb2.BuildVariableBasedInsertSQLStatement(False, True)
                ps.Add(New CRParameter("INSERTVALUESONLYSQL", s_values_only))

                ps.Add(New CRParameter("ALIAS", s.Alias))
                p = Nothing
                p = Convert.ChangeType(s, s.GetType)
                ps.Add(New CRParameter("CMDTIMEOUT", p.CommandTimeout.ToString.Trim))
                ' SQLENDCHAR is the icon's AppendSQLWith value as text. The pre- and
                ' post-transaction SQL are taken from the icon as well.
                ps.Add(New CRParameter("SQLENDCHAR", CStr(p.AppendSQLWith)))

                ps.Add(New CRParameter("PRETXNSQL", ExtractPreTransactionSQL(s)))
                ps.Add(New CRParameter("POSTTXNSQL", ExtractPostTransactionSQL(s)))
                pf.Parameters = ps
                tStr = pf.Replace(ci.GetCode)
                sb.Append(tStr & sCRLF)

                ps.Clear()
                pf.Parameters = Nothing
            Else
                If TypeOf s Is DB2CRObjectIcon Then
                    ci = cs.ItemData("DALClassWriteDB2")
                    ps.Clear()
                    pf.Parameters = Nothing

                    SQL = sb2.BuildVariableBasedInsertSQLStatement(False, False)
                    ps.Add(New CRParameter("INSERTSQL", SQL))
                    s_values_only = sb2.BuildVariableBasedInsertSQLStatement(False, True)
                    ps.Add(New CRParameter("INSERTVALUESONLYSQL", s_values_only))

                    ps.Add(New CRParameter("ALIAS", s.Alias))
                    p = Nothing
                    p = Convert.ChangeType(s, s.GetType)
                    ps.Add(New CRParameter("CMDTIMEOUT", p.CommandTimeout.ToString.Trim))
                    ps.Add(New CRParameter("SQLENDCHAR", CStr(p.AppendSQLWith)))

                    ps.Add(New CRParameter("PRETXNSQL", ExtractPreTransactionSQL(s)))
                    ps.Add(New CRParameter("POSTTXNSQL", ExtractPostTransactionSQL(s)))
                    pf.Parameters = ps
                    tStr = pf.Replace(ci.GetCode)
                    sb.Append(tStr & sCRLF)

                    ps.Clear()
                    pf.Parameters = Nothing
                Else
                    'Build write logic for non-MySQL databases which use standard INSERT INTO syntax.
                    ci = cs.ItemData("DALClassWriteStandard")
                    ps.Clear()
                    pf.Parameters = Nothing

                    ' The standard branch builds only the full variable-based insert. Its other
                    ' parameters match the MySQL and DB2 branches.
                    SQL = sb2.BuildVariableBasedInsertSQLStatement(False, False)
                    ps.Add(New CRParameter("INSERTSQL", SQL))

                    ps.Add(New CRParameter("ALIAS", s.Alias))
                    p = Nothing
                    p = Convert.ChangeType(s, s.GetType)
                    ps.Add(New CRParameter("CMDTIMEOUT", p.CommandTimeout.ToString.Trim))
                    ps.Add(New CRParameter("SQLENDCHAR", CStr(p.AppendSQLWith)))

                    ps.Add(New CRParameter("PRETXNSQL", ExtractPreTransactionSQL(s)))
                    ps.Add(New CRParameter("POSTTXNSQL", ExtractPostTransactionSQL(s)))
                    pf.Parameters = ps
                    tStr = pf.Replace(ci.GetCode)
                    sb.Append(tStr & sCRLF)

                    ps.Clear()
                    pf.Parameters = Nothing
                End If
            End If


            'Class End
            ci = cs.ItemData("DALClassEndClass")
            ' The end-class template closes the data access class. Everything appended after this
            ' point belongs to the object-layer class and interface.
            sb.Append(ci.GetCode & sCRLF)

            'Class Object Layer
            ci = cs.ItemData("ObjectLayerClass")

            ps.Clear()
            pf.Parameters = Nothing

            ps.Add(New CRParameter("ALIAS", s.Alias))

            'Add DBType property value to the properties of the DB connection manager.
            If TypeOf s Is DBSwitcherCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", CType(s, DBSwitcherCRObjectIcon).DatabaseType))
                If ODPNETExists = True Then
                    ps.Add(New CRParameter("CTOCOMMENT", " "))
                Else
                    ps.Add(New CRParameter("CTOCOMMENT", "'"))
                End If
            End If

            If TypeOf s Is MSSQLCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "MSSQL"))
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            End If

            If TypeOf s Is MySQLCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "MYSQL"))
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            End If

            If TypeOf s Is OLEDBCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "OLEDB"))
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            End If

            If TypeOf s Is ODBCCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "ODBC"))
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            End If

            If TypeOf s Is ExcelCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "OLEDB"))
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            End If

            If TypeOf s Is AccessCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "OLEDB"))
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            End If

            If TypeOf s Is ODPNETCRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "ODPNET"))
                ps.Add(New CRParameter("CTOCOMMENT", " "))
            End If

            If TypeOf s Is DB2CRObjectIcon Then
                ps.Add(New CRParameter("DBTYPE", "DB2"))
                ps.Add(New CRParameter("CTOCOMMENT", "'"))
            End If

            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            'Instert Object Layer Interface Header
            ci = cs.ItemData("ObjectLayerInterfaceHeader")

            ps.Clear()
            pf.Parameters = Nothing

            ps.Add(New CRParameter("ALIAS", s.Alias))
            ' The interface header takes its job name from pdoc.DesignName, not from the JobName
            ' argument used by the class header and initialisation.
            ps.Add(New CRParameter("JOBNAME", pdoc.DesignName))
            pf.Parameters = ps
            tStr = pf.Replace(ci.GetCode)
            sb.Append(tStr & sCRLF)

            CRFields = ExtractFileStructure(s)
            'Instert Object Layer Interface Fields
            For Each tField In CRFields
                ps.Clear()
                pf.Parameters = Nothing

                ci = cs.ItemData("ObjectLayerInterfaceFields")
                ps.Add(New CRParameter("ALIAS", s.Alias))
                ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName))
                ps.Add(New CRParameter("FLDTYPE", tField.MapDataTypeToVB))
                pf.Parameters = ps
                tStr = pf.Replace(ci.GetCode)
                sb.Append(tStr & sCRLF)
                If tField.AsExpression = True Then
                    ps.Clear()
                    pf.Parameters = Nothing
                    ci = cs.ItemData("ObjectLayerInterfaceFields")
                    ps.Add(New CRParameter("ALIAS", s.Alias))
                    ps.Add(New CRParameter("FLDNAME", tField.AliasColumnName.Trim & "AsExpression"))
                    ps.Add(New CRParameter("FLDTYPE", "String"))
                    pf.Parameters = ps
                    tStr = pf.Replace(ci.GetCode)
                    sb.Append(tStr & sCRLF)
                End If
            Next

            'Instert Object Layer Interface Interface SetReadKey
            ci = cs.ItemData("ObjectLayerInterfaceSetReadKey")
            ' The interface SetReadKey signature is built like the class one, with the same
            ' trailing-newline trimming and As Object key parameters, so the two signatures match.
            tStr = ci.GetCode
            'Fix for missing blank line after property?
            If tStr.Chars(tStr.Length - 1) = ControlChars.Lf Then
                tStr = tStr.Substring(0, tStr.Length - 1)
            End If
            If tStr.Chars(tStr.Length - 1) = ControlChars.Cr Then
                tStr = tStr.Substring(0, tStr.Length - 1)
            End If

            CRFields = ExtractFileStructure(s)
            cnt = 0
            For Each tField In CRFields
                If tField.IsKey = True Then
                    If cnt > 0 Then tStr &= ","
                    tStr &= "ByVal v_" & tField.AliasColumnName & " As Object"
                    cnt += 1
                End If
            Next
            ' The interface declaration closes with only ")", without the Implements clause that
            ' the class method carries.
            tStr &= ")"
            sb.Append(tStr & sCRLF)


            ci = cs.ItemData("ObjectLayerInterfaceFooter")
            sb.Append(ci.GetCode & sCRLF)

            'MultiDatabase support
            'Class MultiDatabase setup
            If TypeOf s Is DBSwitcherCRObjectIcon Or TypeOf s Is ODPNETCRObjectIcon Then
                If ODPNETExists = True Then
                    Dim strTmp As String = ""
                    strTmp = BuildODPNETClass(JobName, s, cs, pf)
                    sb.Append(strTmp & sCRLF)
                End If
            End If


            ' The result is every section appended above, in order, each followed by CRLF.
            Return sb.ToString

        End Function

    End Class

End Namespace
