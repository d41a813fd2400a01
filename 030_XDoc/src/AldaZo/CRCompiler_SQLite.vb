Imports System.Text
Imports LanraTor.LanraTor
Imports CRFs.CRStructure

Namespace AldaZo
Partial Public Class CRCompiler

#Region "    SQLite Object Stuff    "

    ''' <summary>
    ''' Builds the full source of the SQLite access class for one job step by filling templates from
    ''' cs and appending each result followed by CRLF. The section order below is the member order
    ''' of the generated class. The SetReadKey header and footer, and the PreReadKeys pieces, only
    ''' form valid code when appended back to back.
    ''' </summary>
    Private Function BuildBSDBClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim ClassBody As String
        Dim c As CRCodeItem
        Dim sb As New StringBuilder
        Dim p As New CRParametersCollection
        Dim fldCnt As Int32
        Dim pOK As Boolean
        Dim fs As FileStructure
        Dim dbstruct As CRFileStructure
        Dim nl As String
        nl = vbCrLf

        'Instantiate the SQL Builder object
        Dim SQLB As New SQLBuilder(s)

        '==========================================================================================
        'ClassHeader
        '==========================================================================================
        c = cs.ItemData("SQLiteClassHeader")

        'Clear the param list and set pf param to nothing
        p.Clear()
        ' Each section clears p and resets pf.Parameters before filling a template, so no
        ' placeholder value carries over from the previous template.
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))
        p.Add(New CRParameter("DESCRIPTION", s.Name))
        p.Add(New CRParameter("JOBNAME", JobName))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'Declare Table Row Fields
        '==========================================================================================
        dbstruct = ExtractFileStructure(s)
        For Each fs In dbstruct
            p.Clear()
            pf.Parameters = Nothing

            c = cs.ItemData("SQLiteClassFieldDeclaration")
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            p.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            p.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fs.MapDataTypeToVB))

            pf.Parameters = p
            ClassBody = pf.Replace(c.GetCode)
            sb.Append(ClassBody & nl)

            ' A field flagged AsExpression gets a second String member named <alias>AsExpression,
            ' so Price gives PriceAsExpression. The same extra member is produced for the
            ' declarations, the properties and the Read initialisation, so these three spots must
            ' stay in step.
            If fs.AsExpression = True Then
                'Asexpression
                p.Clear()
                pf.Parameters = Nothing

                c = cs.ItemData("SQLiteClassFieldDeclaration")
                p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
                p.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName.Trim & "AsExpression"))
                p.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", "String"))

                pf.Parameters = p
                ClassBody = pf.Replace(c.GetCode)
                sb.Append(ClassBody & nl)
            End If

        Next

        '==========================================================================================
        'NewClass
        '==========================================================================================
        c = cs.ItemData("SQLiteClassNew")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        'Num Transactions
        Dim oDef As Object = Nothing
        ' Convert.ChangeType to the object's own runtime type gives an object of that same type.
        ' Holding it in an Object makes the member accesses below late-bound. RowsPerTransaction,
        ' CacheObj, CommandTimeout, DateTimeFormat and AppendSQLWith are therefore resolved on the
        ' concrete type at run time, and a type lacking one of them fails there rather than at
        ' compile time.
        oDef = Convert.ChangeType(s, s.GetType)
        ' NUMTRANSACTIONS is the trimmed text of RowsPerTransaction, inserted into the generated
        ' code as is.
        p.Add(New CRParameter("NUMTRANSACTIONS", oDef.RowsPerTransaction.ToString.Trim))

        'PreLoadKeys
        If oDef.GetActionAsString.ToUpper = "UPDATEORINSERTNEW" Then
            ' PRELOADKEYS is True only when the action is UpdateOrInsertNew, compared upper-cased,
            ' and the cache is enabled. Every other combination emits False.
            If oDef.CacheObj.Enabled = True Then
                p.Add(New CRParameter("PRELOADKEYS", "True"))
            Else
                p.Add(New CRParameter("PRELOADKEYS", "False"))
            End If
        Else
            p.Add(New CRParameter("PRELOADKEYS", "False"))
        End If

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'Initialize for Select
        '==========================================================================================
        c = cs.ItemData("SQLiteClassInitialize")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))
        p.Add(New CRParameter("JOBNAME", JobName))
        ' The SQL is wrapped in double quotes so it lands in the generated class as a string
        ' literal.
        p.Add(New CRParameter("READSQLSTATEMENT", Chr(34) & ExtractReadSQL(s) & Chr(34)))
        p.Add(New CRParameter("SQLOUTPUTFILE", ExtractSQLOutputFile(s)))

        '            'Set CmdTimeout
        oDef = Nothing
        oDef = Convert.ChangeType(s, s.GetType)
        p.Add(New CRParameter("CMDTIMEOUT", oDef.CommandTimeout.ToString.Trim))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'Execute DataReader
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassExecuteDataReader")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))
        p.Add(New CRParameter("DESCRIPTION", s.Name))

        'Set CmdTimeout
        oDef = Nothing
        oDef = Convert.ChangeType(s, s.GetType)
        p.Add(New CRParameter("CMDTIMEOUT", oDef.CommandTimeout.ToString.Trim))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'Cleanup Code
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassCleanup")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'SetReadKey Header
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassSetReadKeyHeader")

        ' The SetReadKey header template is used raw, without placeholder replacement, because the
        ' parameter list is appended to it directly.
        Dim tempstring As String = c.GetCode
        'Trim any crlf from the end of the string if any
        If tempstring.Chars(tempstring.Length - 1) = ControlChars.Lf Then
            tempstring = tempstring.Substring(0, tempstring.Length - 1)
        End If
        If tempstring.Chars(tempstring.Length - 1) = ControlChars.Cr Then
            tempstring = tempstring.Substring(0, tempstring.Length - 1)
        End If

        dbstruct = ExtractFileStructure(s)
        fldCnt = 0 'Init the field counter to 0 before enumerating the keys
        ' One "ByVal v_<alias> As Object" is appended per key field, comma-separated without
        ' spaces, and ")" closes the list. Keys Id and Code give "ByVal v_Id As Object,ByVal
        ' v_Code As Object)". With no key fields only ")" is appended.
        For Each fs In dbstruct
            If fs.IsKey Then
                If fldCnt > 0 Then
                    tempstring += ","
                End If
                tempstring += "ByVal v_" & fs.AliasColumnName & " As Object"
                fldCnt += 1 'Increment the field counter
            End If
        Next

        tempstring += ")"

        sb.Append(tempstring & nl)

        '==========================================================================================
        'SetReadKey Footer
        '==========================================================================================
        c = cs.ItemData("SQLiteClassSetReadKeyFooter")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        ' The read SQL is extracted again here. The quoted copy goes to READSQLSTATEMENT and the
        ' unquoted copy feeds BuildReferenceTableSQLKeys.
        Dim readsql As String = ExtractReadSQL(s)

        p.Add(New CRParameter("READSQLSTATEMENT", Chr(34) & readsql & Chr(34)))

        'Reassign tempstring to readsql
        tempstring = readsql

        'Reassign the readsql variable
        readsql = ""
        'Create the Reference Table SQL Keys
        readsql = SQLB.BuildReferenceTableSQLKeys(tempstring, False)
        p.Add(New CRParameter("REFSQLSTATEMENT", readsql))

        pf.Parameters = p
        tempstring = pf.Replace(c.GetCode)
        sb.Append(tempstring & nl)

        '==========================================================================================
        'SQLiteClassSetWriteKeyHeader
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassSetWriteKeyHeader")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'SQLiteClassSetWriteKeyFooter
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassSetWriteKeyFooter")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        'Build Delete SQL Statement
        readsql = SQLB.BuildDeleteSQLStatement()
        p.Add(New CRParameter("CLEARDELETESQL", readsql))

        'Build Update SQL Statement w Variables
        readsql = SQLB.BuildVariableBasedUpdateSQLStatement(False)
        p.Add(New CRParameter("UPDATESQL", readsql))
        'Build Update SQL Statement for MS SQL
        'Not needed for this Database
        p.Add(New CRParameter("MSSQLUPDATESQL", ""))

        'Build Delete On Key Match SQL Statement
        readsql = SQLB.BuildDeleteOnKeyMatchSQLStatement(False)
        p.Add(New CRParameter("DELETEONKEYMATCHSQL", readsql))

        'Build Current Key Expression to Set
        dbstruct = ExtractFileStructure(s)
        readsql = ""
        pOK = True
        ' SETCURRENTKEY joins the key members with a vbNullChar separator, in structure order. For
        ' keys Id (Int32) and Code (String) it reads "CStr(m_Id.Value) + vbNullChar + m_Code.Value". The
        ' BUILDKEYSCODE loop further down builds the same shape from the v_ arguments, so key
        ' order and per-type conversion must stay identical in both loops.
        For Each fs In dbstruct
            If fs.IsKey Then
                ' pOK stays True only until the first key is written, so the separator goes between keys
                ' and never before the first one.
                If pOK Then
                    pOK = False
                Else
                    readsql += " + vbNullChar + "
                End If

                If fs.Datatype = "DateTime" Then
                    readsql += "m_" & fs.AliasColumnName.Trim & ".Value.ToUpper"
                Else
                    If fs.MapDataTypeToVB = "String" Then
                        readsql += "m_" & fs.AliasColumnName.Trim & ".Value"
                    Else
                        readsql += "CStr(m_" & fs.AliasColumnName.Trim & ".Value)"
                    End If
                End If

            End If
        Next
        If readsql Is Nothing Then
            readsql = ""
        End If

        'SET CURRENT KEY
        If readsql.Trim = "" Then
            p.Add(New CRParameter("SETCURRENTKEY", Chr(34) & Chr(34)))
        Else
            p.Add(New CRParameter("SETCURRENTKEY", readsql))
        End If

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'Get ReadKey Count
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassGetReadCount")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'UpdateCacheStatistics
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassUpdateCacheStatistics")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'PreReadKeys Header
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassPreReadKeysHeader")

        ' The header is appended raw with no placeholders, and the key variable declarations
        ' follow it directly.
        sb.Append(c.GetCode & nl)

        dbstruct = ExtractFileStructure(s)
        For Each fs In dbstruct
            'ONLY BUILD GET FIELD IF FIELD IS A KEY
            If fs.IsKey Then
                'Declare Table Row Fields
                p.Clear()
                pf.Parameters = Nothing

                c = cs.ItemData("SQLiteClassPreReadKeysDimVars")
                p.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
                p.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fs.MapDataTypeToVB))

                pf.Parameters = p
                ClassBody = pf.Replace(c.GetCode)
                sb.Append(ClassBody & nl)
            End If
        Next

        '==========================================================================================
        'PreReadKeys Begin Read
        '==========================================================================================
        c = cs.ItemData("SQLiteClassPreReadKeysBeginRead")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        'Create PRereadKeys SQL
        readsql = ""
        'Build the SELECT SQL Statement
        readsql = SQLB.BuildSelectSQLStatementKeysOnly
        'Add the Where Clause if not Nothing
        Dim rswhere As String = ""

        oDef = Nothing
        oDef = Convert.ChangeType(s, s.GetType)
        ' The cache WHERE clause applies only to an enabled cache set up with the Custom wizard;
        ' otherwise the keys-only select is used unchanged.
        If oDef.CacheObj.Enabled = True AndAlso oDef.CacheObj.CacheWizardType = CacheWizardTypes.Custom Then
            rswhere = oDef.CacheObj.WHEREClause
            ' A clause left as Nothing counts as empty, which leaves only a trailing space on the
            ' select.
            If rswhere Is Nothing Then
                rswhere = ""
            End If
            ' CRLF is replaced before lone LF, so each line break becomes exactly one space:
            ' "WHERE a=1" CRLF "AND b=2" becomes "WHERE a=1 AND b=2". A lone CR is left in place.
            ' The text is appended verbatim after a space, so it has to carry its own WHERE
            ' keyword.
            rswhere = rswhere.Replace(vbCrLf, " ")
            rswhere = rswhere.Replace(ControlChars.Lf, " ")
            readsql += " " & rswhere
        End If

        p.Add(New CRParameter("READKEYSSQL", readsql))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'PreReadKeys GetFields
        '==========================================================================================

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        dbstruct = ExtractFileStructure(s)
        ' The counter counts key fields only, starting at 0. Fields A, K1, B, K2 with keys K1 and
        ' K2 give ordinals 0 and 1. This relies on the keys-only select listing the keys in
        ' structure order.
        fldCnt = 0
        For Each fs In dbstruct
            'ONLY BUILD GET FIELD IF FIELD IS A KEY
            If fs.IsKey Then
                'Clear the param list and set pf param to nothing
                p.Clear()
                pf.Parameters = Nothing

                c = cs.ItemData("SQLiteClassPreReadKeysGetFields")

                p.Add(New CRParameter("COLUMNORDINAL", CStr(fldCnt).Trim))
                p.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
                p.Add(New CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))

                pf.Parameters = p
                ClassBody = pf.Replace(c.GetCode)
                sb.Append(ClassBody & nl)

                'Datetime fields must have a formating function added to it if the user has selected the FormatVbDateTime Option
                If fs.Datatype = "DateTime" Then
                    If Not s Is Nothing Then
                        'Interogate the production datetimeformat property of the definition object
                        If Not oDef.DateTimeFormat Is Nothing AndAlso oDef.DateTimeFormat.Trim <> "" Then
                            c = cs.ItemData("SQLiteClassPreReadKeysFormatDates")
                            ' DATETIMEFORMAT joins this field's COLUMNORDINAL, FLDNAME and
                            ' DEFAULTTO entries in p. pf.Parameters is not assigned again before
                            ' the replace.
                            p.Add(New CRParameter("DATETIMEFORMAT", CType(oDef.DateTimeFormat, String)))
                            'Run Replace
                            ClassBody = pf.Replace(c.GetCode)
                            sb.Append(ClassBody & nl)
                        End If
                    End If
                End If
                ' The increment sits inside the IsKey block so that non-key fields do not shift
                ' later ordinals.
                fldCnt += 1

            End If
        Next


        '==========================================================================================
        'PreReadKeys Footer
        '==========================================================================================
        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassPreReadKeysFooter")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))

        'Set BuildKeysCode
        'Build Current Key Expression to Set
        dbstruct = ExtractFileStructure(s)
        readsql = ""
        pOK = True
        ' This loop mirrors the SETCURRENTKEY loop, using v_ arguments instead of m_ members. It
        ' keeps the same key order and the same vbNullChar joins, upper-cases DateTime keys and wraps
        ' other non-String keys in CStr. Change both loops together.
        For Each fs In dbstruct
            If fs.IsKey Then
                If pOK Then
                    pOK = False
                Else
                    readsql += " + vbNullChar + "
                End If

                If fs.Datatype = "DateTime" Then
                    readsql += "v_" & fs.AliasColumnName.Trim & ".ToUpper()"
                Else
                    If fs.MapDataTypeToVB = "String" Then
                        readsql += "v_" & fs.AliasColumnName.Trim
                    Else
                        readsql += "CStr(v_" & fs.AliasColumnName.Trim & ")"
                    End If
                End If

            End If
        Next
        If readsql Is Nothing Then
            readsql = ""
        End If

        'SET BUILD KEYS CODE
        If readsql.Trim = "" Then
            p.Add(New CRParameter("BUILDKEYSCODE", Chr(34) & Chr(34)))
        Else
            p.Add(New CRParameter("BUILDKEYSCODE", readsql))
        End If

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'Use Cache
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassUseCacheHeader")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))

        'Set UseCacheCode
        Dim coll As New CRCollectionCRObjectIcon
        Dim GSVColl As New CRCollectionCRObjectIcon
        oDef = Nothing
        oDef = Convert.ChangeType(s, s.GetType)
        ClassBody = ""
        If oDef.CacheObj.Enabled = True Then
            If oDef.CacheObj.CacheWizardType = CacheWizardTypes.Custom Then
                ' Custom cache code is user-written VB. Its line endings are normalized to LF,
                ' then RefactorDataTypes runs with a collection holding only this object and an
                ' empty second collection.
                ClassBody = oDef.CacheObj.UseCacheCode.Replace(ControlChars.CrLf, ControlChars.Lf)


                coll.Add(s)
                ClassBody = RefactorDataTypes(ClassBody, coll, GSVColl)
            Else
                ' Express caching always answers True and a disabled cache always answers False.
                ' The trailing text becomes a VB comment in the generated function.
                ClassBody = "Return True      'Wizard Type = Express"
            End If
        Else
            ClassBody = "Return False    'No Cache, Enabled = False"
        End If

        p.Add(New CRParameter("FUNCCODE", ClassBody))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'Use Cache Footer
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassUseCacheFooter")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'ClearFunction
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassClearFunction")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))

        '            'Set CmdTimeout
        oDef = Nothing
        oDef = Convert.ChangeType(s, s.GetType)
        p.Add(New CRParameter("CMDTIMEOUT", oDef.CommandTimeout.ToString.Trim))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'CreateTable
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassCreateTable")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        'Set DROP TABLE SQL
        readsql = ""
        readsql = ExtractDropTableStatement(s)
        p.Add(New CRParameter("DROPTABLESQL", readsql))

        'Set CREATE TABLE SQL
        readsql = ""
        readsql = ExtractCreateTableStatement(s)
        p.Add(New CRParameter("CREATETABLESQL", readsql))

        'Set Run Drop
        ClassBody = ""
        ' The value from ExtractDropTableBoolean is placed into the template verbatim.
        ClassBody = ExtractDropTableBoolean(s)
        p.Add(New CRParameter("RUNDROPSQL", ClassBody))

        p.Add(New CRParameter("ALIAS", s.Alias))
        oDef = Nothing
        oDef = Convert.ChangeType(s, s.GetType)
        p.Add(New CRParameter("CMDTIMEOUT", oDef.CommandTimeout.ToString.Trim))

        pf.Parameters = p
        ClassBody = ""
        ClassBody = pf.Replace(c.GetCode)

        sb.Append(ClassBody & nl)

        '==========================================================================================
        'PreDML
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        ' One template serves both PreDML and PostDML; FUNCNAME and TYPE tell the two copies
        ' apart.
        c = cs.ItemData("SQLiteClassPrePostDMLFunction")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("FUNCNAME", "PreDML"))

        readsql = ExtractPreDMLSQL(s)

        p.Add(New CRParameter("PREPOSTSQLSTATEMENT", readsql))
        p.Add(New CRParameter("TYPE", "Pre"))

        p.Add(New CRParameter("ALIAS", s.Alias))
        '            'Set CmdTimeout
        oDef = Nothing
        oDef = Convert.ChangeType(s, s.GetType)
        p.Add(New CRParameter("CMDTIMEOUT", oDef.CommandTimeout.ToString.Trim))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'PostDML
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassPrePostDMLFunction")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("FUNCNAME", "PostDML"))

        readsql = ExtractPostDMLSQL(s)

        p.Add(New CRParameter("PREPOSTSQLSTATEMENT", readsql))
        p.Add(New CRParameter("TYPE", "Post"))

        p.Add(New CRParameter("ALIAS", s.Alias))
        '            'Set CmdTimeout
        oDef = Nothing
        oDef = Convert.ChangeType(s, s.GetType)
        p.Add(New CRParameter("CMDTIMEOUT", oDef.CommandTimeout.ToString.Trim))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)

        sb.Append(ClassBody & nl)


        '==========================================================================================
        'Generic Functions Properties
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassGenericFunctionsProperties")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))
        ClassBody = ""
        oDef = Nothing
        oDef = Convert.ChangeType(s, s.GetType)
        If Not oDef.DateTimeFormat Is Nothing AndAlso oDef.DateTimeFormat.Trim <> "" Then
            ClassBody = oDef.DateTimeFormat
        End If
        ' DATETIMEFORMAT is empty when no format is set, so the placeholder is still replaced.
        p.Add(New CRParameter("DATETIMEFORMAT", ClassBody))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'Declare Table Row Fields
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        dbstruct = ExtractFileStructure(s)
        For Each fs In dbstruct
            p.Clear()
            pf.Parameters = Nothing

            c = cs.ItemData("SQLiteClassFieldProperties")
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            p.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            p.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fs.MapDataTypeToVB))

            pf.Parameters = p
            ClassBody = pf.Replace(c.GetCode)
            sb.Append(ClassBody & nl)

            If fs.AsExpression = True Then
                'Asexpression
                p.Clear()
                pf.Parameters = Nothing

                c = cs.ItemData("SQLiteClassFieldProperties")
                p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
                p.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName.Trim & "AsExpression"))
                p.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", "String"))

                pf.Parameters = p
                ClassBody = pf.Replace(c.GetCode)
                sb.Append(ClassBody & nl)
            End If
        Next

        '==========================================================================================
        'Read Method Header
        '==========================================================================================
        c = cs.ItemData("SQLiteClassReadHeader")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)


        '==========================================================================================
        'Initialize All Struct Fields Code
        '==========================================================================================

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        dbstruct = ExtractFileStructure(s)
        For Each fs In dbstruct
            p.Clear()
            pf.Parameters = Nothing

            c = cs.ItemData("GenericFieldInitialize")

            p.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            p.Add(New LanraTor.LanraTor.CRParameter("INITVAL", fs.MapDataTypeToDefaultValue))

            pf.Parameters = p
            ClassBody = pf.Replace(c.GetCode)
            sb.Append(ClassBody & nl)

            ' The AsExpression companion is initialised to the empty VB literal rather than to a
            ' type default.
            If fs.AsExpression = True Then
                'Asexpression
                p.Clear()
                pf.Parameters = Nothing

                c = cs.ItemData("GenericFieldInitialize")
                p.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName.Trim & "AsExpression"))
                p.Add(New LanraTor.LanraTor.CRParameter("INITVAL", Chr(34) & Chr(34)))

                pf.Parameters = p
                ClassBody = pf.Replace(c.GetCode)
                sb.Append(ClassBody & nl)
            End If
        Next

        '==========================================================================================
        'BeginRead Code
        '==========================================================================================
        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassBeginRead")
        sb.Append(c.GetCode & nl)

        '==========================================================================================
        'Set Field Values Code
        '==========================================================================================

        dbstruct = ExtractFileStructure(s)
        For Each fs In dbstruct
            p.Clear()
            pf.Parameters = Nothing

            c = cs.ItemData("SQLiteClassGetFieldCode")

            ' Unlike the pre-read loop, the ordinal here comes from dbstruct.IndexOf on the alias
            ' rather than from a key-only counter.
            p.Add(New LanraTor.LanraTor.CRParameter("COLUMNORDINAL", CStr(dbstruct.IndexOf(fs.AliasColumnName))))
            p.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            p.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))

            pf.Parameters = p
            ClassBody = pf.Replace(c.GetCode)
            sb.Append(ClassBody & nl)

            'Datetime fields must have a formating function added to it if the user has selected the FormatVbDateTime Option
            If fs.Datatype = "DateTime" Then
                If Not s Is Nothing Then
                    'Set a definition object to s and interogate the production datetimeformat property
                    oDef = Nothing
                    oDef = Convert.ChangeType(s, s.GetType)
                    If Not oDef.DateTimeFormat Is Nothing AndAlso oDef.DateTimeFormat.Trim <> "" Then
                        c = cs.ItemData("GenericDateTimeFormat")
                        ' As in the pre-read loop, DATETIMEFORMAT is added next to the entries
                        ' already in p without reassigning pf.Parameters.
                        p.Add(New CRParameter("DATETIMEFORMAT", CType(oDef.DateTimeFormat, String)))
                        'Run Replace
                        ClassBody = pf.Replace(c.GetCode)
                        sb.Append(ClassBody & nl)
                    End If
                End If
            End If
        Next

        '==========================================================================================
        'Read Method Footer
        '==========================================================================================
        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassReadFooter")
        sb.Append(c.GetCode & nl)

        '==========================================================================================
        'BeginReadReference Header
        '==========================================================================================
        c = cs.ItemData("SQLiteClassReadReferenceHeader")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        p.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'BeginReadReference Initialize All Struct Fields Code
        '==========================================================================================

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        dbstruct = ExtractFileStructure(s)
        For Each fs In dbstruct
            p.Clear()
            pf.Parameters = Nothing

            c = cs.ItemData("GenericFieldInitialize")

            p.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            p.Add(New LanraTor.LanraTor.CRParameter("INITVAL", fs.MapDataTypeToDefaultValue))

            pf.Parameters = p
            ClassBody = pf.Replace(c.GetCode)
            sb.Append(ClassBody & nl)
        Next

        '==========================================================================================
        'BeginReadReference Begin Read
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassBeginReadReference")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        '            'Set CmdTimeout
        oDef = Nothing
        oDef = Convert.ChangeType(s, s.GetType)
        p.Add(New CRParameter("CMDTIMEOUT", oDef.CommandTimeout.ToString.Trim))

        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        'GetReferenceFieldCodeLoop
        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        dbstruct = ExtractFileStructure(s)
        For Each fs In dbstruct
            p.Clear()
            pf.Parameters = Nothing

            c = cs.ItemData("SQLiteClassGetFieldCode")

            ' This uses the same dbstruct.IndexOf ordinals as the Read loop, so both readers
            ' expect the same column layout.
            p.Add(New LanraTor.LanraTor.CRParameter("COLUMNORDINAL", CStr(dbstruct.IndexOf(fs.AliasColumnName))))
            p.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            p.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))

            pf.Parameters = p
            ClassBody = pf.Replace(c.GetCode)
            sb.Append(ClassBody & nl)

            'Datetime fields must have a formating function added to it if the user has selected the FormatVbDateTime Option
            If fs.Datatype = "DateTime" Then
                If Not s Is Nothing Then
                    'Set a definition object to s and interogate the production datetimeformat property
                    oDef = Nothing
                    oDef = Convert.ChangeType(s, s.GetType)
                    If Not oDef.DateTimeFormat Is Nothing AndAlso oDef.DateTimeFormat.Trim <> "" Then
                        c = cs.ItemData("GenericDateTimeFormat")
                        p.Add(New CRParameter("DATETIMEFORMAT", CType(oDef.DateTimeFormat, String)))
                        'Run Replace
                        ClassBody = pf.Replace(c.GetCode)
                        sb.Append(ClassBody & nl)
                    End If
                End If
            End If
        Next

        '==========================================================================================
        'Read Method Footer
        '==========================================================================================
        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassReadReferenceFooter")
        sb.Append(c.GetCode & nl)

        '==========================================================================================
        'WriteHeader Header
        '==========================================================================================
        c = cs.ItemData("SQLiteClassWriteHeader")

        'Clear the param list and set pf param to nothing
        p.Clear()
        pf.Parameters = Nothing

        'Build INSERT SQL
        readsql = SQLB.BuildVariableBasedInsertSQLStatement(False, False)
        p.Add(New CRParameter("INSERTSQL", readsql))

        p.Add(New CRParameter("ALIAS", s.Alias))

        '            'Set CmdTimeout
        oDef = Nothing
        oDef = Convert.ChangeType(s, s.GetType)
        p.Add(New CRParameter("CMDTIMEOUT", oDef.CommandTimeout.ToString.Trim))

        'Set The SQLENDCHAR
        p.Add(New LanraTor.LanraTor.CRParameter("SQLENDCHAR", CStr(oDef.AppendSQLWith)))

        'Set the Pre Transaction SQL
        p.Add(New CRParameter("PRETXNSQL", ExtractPreTransactionSQL(s)))
        'Set the Post Transaction SQL
        p.Add(New CRParameter("POSTTXNSQL", ExtractPostTransactionSQL(s)))

        ' INSERTSQL, SQLENDCHAR and the pre- and post-transaction SQL all fill the single Write
        ' template.
        pf.Parameters = p
        ClassBody = pf.Replace(c.GetCode)
        sb.Append(ClassBody & nl)

        '==========================================================================================
        'EndClass
        '==========================================================================================
        p.Clear()
        pf.Parameters = Nothing

        c = cs.ItemData("SQLiteClassEndClass")
        sb.Append(c.GetCode & nl)

        ' Every section, including the end-of-class template, ends with CRLF.
        Return sb.ToString
    End Function
#End Region
End Class
End Namespace
