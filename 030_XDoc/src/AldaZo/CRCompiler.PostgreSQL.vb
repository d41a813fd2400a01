Imports LanraTor
Imports CRFs
Imports QueryDesignObjects
Namespace AldaZo


    Partial Public Class CRCompiler


#Region "Post Gres"
        ''' <summary>
        ''' Builds the complete source of the generated PostgreSQL data-access class for s. Sections
        ''' are appended in a fixed order: class header, field members, New, Initialize, data
        ''' reader, Cleanup, SetReadKey, SetWriteKey, GetReadCount, cache statistics, key preload,
        ''' UseCache, Clear, create table, PreDML, PostDML, properties, Read, ReadReference, Write,
        ''' and end of class. Each section is a code item from cs whose placeholders pf replaces.
        ''' GetCode is called on each lookup without a check, so every named item is expected in cs.
        ''' The returned string is the only output.
        ''' </summary>
        Private Function BuildPGDBClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
            Dim tmps As String
            Dim ci As LanraTor.LanraTor.CRCodeItem
            Dim cps As LanraTor.LanraTor.CRParametersCollection
            Dim sb As New System.Text.StringBuilder
            Dim ivars As Integer
            Dim bFirst As Boolean
            Dim fs As CRFs.CRStructure.FileStructure
            Dim fss As CRFs.CRStructure.CRFileStructure
            Dim sfset As CRCollectionCRObjectIcon
            Dim sfgot As CRCollectionCRObjectIcon
            Dim scFixed As String
            Dim oWhere As String
            cps = New LanraTor.LanraTor.CRParametersCollection
            Dim tmpss As String
            Dim sqlbld As SQLBuilder
            sqlbld = New SQLBuilder(s)
            Dim t As String
            ' Every section is followed by one CRLF.
            t = vbCrLf
            'Define the class
            ci = cs.ItemData("PostgreSQLClassHeader")
            ' Every section follows the same steps: clear cps, set pf.Parameters to Nothing, add
            ' this item's parameters, assign cps back, then Replace. cps is one collection reused
            ' throughout, so a section that skipped the Clear would carry the previous section's
            ' parameters into its Replace.
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Add the parameters we need for this code item
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            cps.Add(New LanraTor.LanraTor.CRParameter("DESCRIPTION", s.Name))
            cps.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", JobName))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build all the variable declarations
            '
            fss = ExtractFileStructure(s)
            'Loop through and define the instance variables
            For Each fs In fss
                cps.Clear()
                'Reset the parameters
                pf.Parameters = Nothing
                'Add the parameters that we need for this code item
                ci = cs.ItemData("PostgreSQLClassFieldDeclaration")
                cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
                cps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
                cps.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fs.MapDataTypeToVB))
                'Assign parameters
                pf.Parameters = cps
                'Replace the parameters in this code item
                tmps = pf.Replace(ci.GetCode())
                'Output the string
                sb.Append(tmps & t)
                ' A field marked AsExpression also gets a String member named after its trimmed
                ' alias plus "AsExpression". The same companion is given a property and is
                ' initialized to an empty string in the Read code.
                If fs.AsExpression = True Then
                    'make sure we output the _AsExpression variable
                    cps.Clear()
                    'Reset the parameters
                    pf.Parameters = Nothing
                    'Add the parameters that we need for this code item
                    ci = cs.ItemData("PostgreSQLClassFieldDeclaration")
                    cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
                    cps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName.Trim() & "AsExpression"))
                    cps.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", "String"))
                    'Assign parameters
                    pf.Parameters = cps
                    'Replace the parameters in this code item
                    tmps = pf.Replace(ci.GetCode())
                    'Output the string
                    sb.Append(tmps & t)
                End If
            Next
            '
            'Build the New Sub
            '
            ci = cs.ItemData("PostgreSQLClassNew")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Add the parameters that we need for this code item
            Dim oObj As Object
            oObj = Nothing
            ' Assigning to Object makes every later member access on oObj late-bound:
            ' RowsPerTransaction, GetActionAsString, CacheObj, CommandTimeout, DateTimeFormat and
            ' AppendSQLWith are resolved at run time against the actual type of s. If that type
            ' lacks one of them, the failure shows up only when this generator runs, not at
            ' compile time. The same pattern is repeated before each section that reads these
            ' members.
            oObj = Convert.ChangeType(s, s.GetType)
            cps.Add(New LanraTor.LanraTor.CRParameter("NUMTRANSACTIONS", oObj.RowsPerTransaction.ToString.Trim))
            ' PRELOADKEYS is "True" only when the action is UpdateOrInsertNew (compared
            ' case-insensitively) and the cache is enabled. Every other combination emits "False".
            If oObj.GetActionAsString.ToUpper = "UPDATEORINSERTNEW" Then
                'add the code to include the key preload to cache in the 
                'new sub
                If oObj.CacheObj.Enabled = True Then
                    'if the cache object is enabled, then use it
                    cps.Add(New LanraTor.LanraTor.CRParameter("PRELOADKEYS", "True"))
                Else
                    cps.Add(New LanraTor.LanraTor.CRParameter("PRELOADKEYS", "False"))
                End If
            Else
                cps.Add(New LanraTor.LanraTor.CRParameter("PRELOADKEYS", "False"))
            End If
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build the Initialize Sub
            '
            ci = cs.ItemData("PostgreSQLClassInitialize")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Add the parameters that we need for this code item
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            cps.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", JobName))
            'Extract out the read sql statement and add the output sql file
            cps.Add(New LanraTor.LanraTor.CRParameter("READSQLSTATEMENT", """" & ExtractReadSQL(s) & """"))
            cps.Add(New LanraTor.LanraTor.CRParameter("SQLOUTPUTFILE", ExtractSQLOutputFile(s)))
            'Append the command timeout
            oObj = Nothing
            oObj = Convert.ChangeType(s, s.GetType)
            cps.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", oObj.CommandTimeout.ToString.Trim))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build the DataExecuteReader
            '
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            '
            'build the execute reader
            '
            ci = cs.ItemData("PostgreSQLClassExecuteDataReader")

            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Add the parameters that we need for this code item
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            'replace the description
            cps.Add(New LanraTor.LanraTor.CRParameter("DESCRIPTION", s.Name))
            oObj = Nothing
            oObj = Convert.ChangeType(s, s.GetType)
            cps.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", oObj.CommandTimeout.ToString.Trim))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build the Cleanup Sub
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            ci = cs.ItemData("PostgreSQLClassCleanup")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Add the parameters that we need for this code item
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build the SetReadKey Sub
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            ci = cs.ItemData("PostgreSQLClassSetReadKeyHeader")
            ' The header code must not be empty, because its last character is indexed. A trailing
            ' LF is dropped first and then a trailing CR, so a CRLF ending is removed and the key
            ' parameters continue on the header's last line.
            tmps = ci.GetCode
            'get rid of carriage returns at the end of this string on output
            'to the read key header
            If tmps(tmps.Length - 1) = vbLf Then tmps = tmps.Substring(0, tmps.Length - 1)
            If tmps(tmps.Length - 1) = vbCr Then tmps = tmps.Substring(0, tmps.Length - 1)
            'define all the keys
            fss = ExtractFileStructure(s)
            ivars = 0
            ' Builds the rest of the SetReadKey signature from the key fields, comma separated,
            ' then closes it. Keys Cust and Qty give "ByVal v_Cust As Object,ByVal v_Qty As
            ' Object)". With no key fields only ")" is appended. These v_ names are the ones the
            ' BUILDKEYSCODE expression refers to.
            For Each fs In fss
                If fs.IsKey = True Then
                    If ivars > 0 Then tmps = tmps & ","
                    tmps = tmps & "ByVal v_" & fs.AliasColumnName & " As Object"
                    ivars += 1
                End If
            Next
            tmps = tmps & ")"
            sb.Append(tmps & t)
            'further on in this code...
            ci = cs.ItemData("PostgreSQLClassSetReadKeyFooter")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'set the READSQLStatement parameter
            Dim tmpssKey As String
            tmpssKey = ExtractReadSQL(s)
            ' Quoted the same way as in Initialize. The raw SQL is kept in tmps so the
            ' reference-key SQL can be built from it. REFSQLSTATEMENT is passed with no added
            ' quotes.
            cps.Add(New LanraTor.LanraTor.CRParameter("READSQLSTATEMENT", """" & tmpssKey & """"))
            'Now set the REFSQLStatement parameter
            tmps = tmpssKey
            tmpssKey = "" 'clear it
            tmpssKey = sqlbld.BuildReferenceTableSQLKeys(tmps, False)
            cps.Add(New LanraTor.LanraTor.CRParameter("REFSQLSTATEMENT", tmpssKey))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build the SetWriteKey Sub
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Add the parameters that we need for this code item
            ci = cs.ItemData("PostgreSQLClassSetWriteKeyHeader")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Add the parameters that we need for this code item
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'the footer code
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            ci = cs.ItemData("PostgreSQLClassSetWriteKeyFooter")
            '
            'Add the parameters that we need for this code item
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'the clear delete sql statement
            tmpssKey = sqlbld.BuildDeleteSQLStatement
            cps.Add(New LanraTor.LanraTor.CRParameter("CLEARDELETESQL", tmpssKey))
            'the update sql statement
            tmpssKey = sqlbld.BuildVariableBasedUpdateSQLStatement(False)
            cps.Add(New LanraTor.LanraTor.CRParameter("UPDATESQL", tmpssKey))
            ' This placeholder is filled with empty text for the PostgreSQL class.
            cps.Add(New LanraTor.LanraTor.CRParameter("MSSQLUPDATESQL", ""))
            'the delete on key match sql statement
            tmpssKey = sqlbld.BuildDeleteOnKeyMatchSQLStatement(False)
            cps.Add(New LanraTor.LanraTor.CRParameter("DELETEONKEYMATCHSQL", tmpssKey))
            'build the set current key code
            'get the keys
            fss = ExtractFileStructure(s)
            'Loop through to build the keys
            tmpssKey = ""
            bFirst = True
            ' SETCURRENTKEY is a VB expression that joins the key members with " + vbNullChar + ". DateTime is
            ' tested before the VB type mapping, so a DateTime key goes through .Value.ToUpper
            ' rather than CStr. Keys Cust (String) and Qty (Integer) give "m_Cust.Value +
            ' vbNullChar + CStr(m_Qty.Value)".
            For Each fs In fss
                If fs.IsKey = True Then
                    If bFirst = True Then
                        bFirst = False
                    Else
                        tmpssKey = tmpssKey & " + vbNullChar + "
                    End If
                    If fs.Datatype = "DateTime" Then
                        tmpssKey = tmpssKey & "m_" & fs.AliasColumnName.Trim() & ".Value.ToUpper"
                    ElseIf fs.MapDataTypeToVB = "String" Then
                        tmpssKey = tmpssKey & "m_" & fs.AliasColumnName.Trim() & ".Value"
                    Else
                        tmpssKey = tmpssKey & "CStr(m_" & fs.AliasColumnName.Trim() & ".Value)"
                    End If
                End If
            Next
            If tmpssKey Is Nothing Then tmpssKey = ""
            If tmpssKey.Trim() = "" Then
                ' The value is two double-quote characters, so when no field is a key the
                ' generated code receives an empty string literal.
                cps.Add(New LanraTor.LanraTor.CRParameter("SETCURRENTKEY", """"""))
            Else
                cps.Add(New LanraTor.LanraTor.CRParameter("SETCURRENTKEY", tmpssKey))
            End If
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build the GetReadCount function
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'add get read count
            ci = cs.ItemData("PostgreSQLClassGetReadCount")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build the UpdateCacheStatistics function
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'add update cache statistics
            ci = cs.ItemData("PostgreSQLClassUpdateCacheStatistics")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build the Pre-Read keys declaration
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            ci = cs.ItemData("PostgreSQLClassPreReadKeysHeader")
            sb.Append(ci.GetCode & t)
            'Loop through and build the variable declarations
            fss = ExtractFileStructure(s)
            For Each fs In fss
                If fs.IsKey = True Then
                    'Build the code
                    cps.Clear()
                    'Reset the parameters
                    pf.Parameters = Nothing
                    ci = cs.ItemData("PostgreSQLClassPreReadKeysDimVars")
                    cps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
                    cps.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fs.MapDataTypeToVB))
                    'Assign parameters
                    pf.Parameters = cps
                    'Replace the parameters in this code item
                    tmps = pf.Replace(ci.GetCode())
                    'Output the string
                    sb.Append(tmps & t)
                End If
            Next
            '
            'Build the begin read code
            '
            ci = cs.ItemData("PostgreSQLClassPreReadKeysBeginRead")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Associate the ReadSQLParameter
            'get the read and ref sql statements
            tmps = ""
            ' This keys-only select is what the key preload reads. For a Custom cache the user's
            ' WHERE text is appended after one space. For an Express or disabled cache the select
            ' is used unchanged.
            tmps = sqlbld.BuildSelectSQLStatementKeysOnly()
            'code to check for a custom where on cache
            oWhere = ""
            oObj = Nothing
            oObj = Convert.ChangeType(s, s.GetType)
            If oObj.CacheObj.Enabled = True Then
                If oObj.CacheObj.CacheWizardType = CacheWizardTypes.Custom Then
                    oWhere = oObj.CacheObj.WHEREClause
                    If oWhere Is Nothing Then oWhere = ""
                    'ensure that no CRLFs are in this string
                    oWhere = oWhere.Replace(vbCrLf, " ")
                    ' CRLF pairs are replaced before lone LFs; doing LF first would leave the CR
                    ' of each pair behind. Line breaks are removed so the appended WHERE text
                    ' stays on the single line of READKEYSSQL.
                    oWhere = oWhere.Replace(vbLf, " ")
                    tmps = tmps & " " & oWhere
                End If
            End If
            cps.Add(New LanraTor.LanraTor.CRParameter("READKEYSSQL", tmps))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build each key field assignment from the datareader row
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            fss = ExtractFileStructure(s)

            Dim j As Integer 'the iterator for the field number
            ' j counts key fields only, so COLUMNORDINAL is a key's position among the keys in fss
            ' order (0, 1, ...). That matches the reader column only when the keys-only select
            ' lists the keys in the same order. Increment it only inside the key branch.
            j = 0
            For Each fs In fss
                If fs.IsKey = True Then
                    cps.Clear()
                    'Reset the parameters
                    pf.Parameters = Nothing
                    ci = cs.ItemData("PostgreSQLClassPreReadKeysGetFields")
                    cps.Add(New LanraTor.LanraTor.CRParameter("COLUMNORDINAL", CStr(j).Trim))
                    cps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
                    cps.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))
                    'Assign parameters
                    pf.Parameters = cps
                    tmps = pf.Replace(ci.GetCode())
                    'Output the string
                    sb.Append(tmps & t)
                    'Add the datetime formatting if set
                    If fs.Datatype = "DateTime" Then
                        'Check to see if the read object has form set
                        If Not s Is Nothing AndAlso Not oObj.DateTimeFormat Is Nothing AndAlso oObj.DateTimeFormat.Trim() <> "" Then
                            'add the datetime format sub call
                            ci = cs.ItemData("PostgreSQLClassPreReadKeysFormatDates")
                            ' oObj here is the object taken before the keys-only select and is not
                            ' refreshed in this loop. DATETIMEFORMAT is added to cps after cps was
                            ' already assigned to pf, and Replace runs without a Clear, so
                            ' FLDNAME, COLUMNORDINAL and DEFAULTTO are still in the collection.
                            cps.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", oObj.DateTimeFormat))
                            tmps = pf.Replace(ci.GetCode())
                            'Output the string
                            sb.Append(tmps & t)
                        End If
                    End If
                    j += 1
                End If
            Next
            '
            'build the footer code
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            ci = cs.ItemData("PostgreSQLClassPreReadKeysFooter")
            'Build the parameters
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            'replace the BUILDKEYSCODE parameter
            fss = ExtractFileStructure(s)
            'Loop through to build the keys
            tmpssKey = ""
            bFirst = True
            ' BUILDKEYSCODE has to be built exactly like SETCURRENTKEY above. Keep the same key
            ' order, the same " + vbNullChar + " joining and the same per-type conversion, using v_ parameters
            ' instead of m_ members. If the two drift apart, a key made from SetReadKey arguments
            ' or preloaded keys will not equal the key of the current row. Keys Cust (String) and
            ' Qty (Integer) give "v_Cust + vbNullChar + CStr(v_Qty)".
            For Each fs In fss
                If fs.IsKey = True Then
                    If bFirst = True Then
                        bFirst = False
                    Else
                        tmpssKey = tmpssKey & " + vbNullChar + "
                    End If
                    If fs.Datatype = "DateTime" Then
                        tmpssKey = tmpssKey & "v_" & fs.AliasColumnName.Trim() & ".ToUpper()"
                    ElseIf fs.MapDataTypeToVB = "String" Then
                        tmpssKey = tmpssKey & "v_" & fs.AliasColumnName.Trim()
                    Else
                        tmpssKey = tmpssKey & "CStr(v_" & fs.AliasColumnName.Trim() & ")"
                    End If
                End If
            Next
            If tmpssKey Is Nothing Then tmpssKey = ""
            If tmpssKey.Trim() = "" Then
                ' As with SETCURRENTKEY, when there are no keys the generated key is an empty
                ' string literal.
                cps.Add(New LanraTor.LanraTor.CRParameter("BUILDKEYSCODE", """"""))
            Else
                cps.Add(New LanraTor.LanraTor.CRParameter("BUILDKEYSCODE", tmpssKey))
            End If
            'Assign parameters
            pf.Parameters = cps
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'code to build the UseCache Function
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Call building of Use Cache function here
            ci = cs.ItemData("PostgreSQLClassUseCacheHeader")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            sfset = New CRCollectionCRObjectIcon()
            sfgot = New CRCollectionCRObjectIcon()
            oObj = Nothing
            oObj = Convert.ChangeType(s, s.GetType)
            scFixed = ""
            ' FUNCCODE becomes the body of the generated UseCache function. It is the user's code
            ' for a Custom cache, a fixed Return True for any other wizard type, and Return False
            ' when the cache is disabled.
            If oObj.CacheObj.Enabled = True Then
                If oObj.CacheObj.CacheWizardType = CacheWizardTypes.Custom Then
                    'only if the user picked "custom" do we substitute the code 
                    'otherwise just use the return true codes
                    scFixed = oObj.CacheObj.UseCacheCode.Replace(vbCrLf, vbLf)
                    'Get the datatypes right
                    sfset.Add(s)
                    ' By this point the user's code has CRLF turned into LF. It is passed with
                    ' sfset holding only s.
                    scFixed = RefactorDataTypes(scFixed, sfset, sfgot)
                Else
                    scFixed = "Return True      'Wizard Type = Express"
                End If
            Else
                scFixed = "Return False    'No Cache, Enabled = False"
            End If
            cps.Add(New LanraTor.LanraTor.CRParameter("FUNCCODE", scFixed))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'insert the use cache footer code
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            ci = cs.ItemData("PostgreSQLClassUseCacheFooter")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build the Clear Function
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'the clear function
            ci = cs.ItemData("PostgreSQLClassClearFunction")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            'Append the command timeout
            oObj = Nothing
            oObj = Convert.ChangeType(s, s.GetType)
            cps.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", oObj.CommandTimeout.ToString.Trim))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build the create table function
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            ci = cs.ItemData("PostgreSQLClassCreateTable")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'build the drop table statement
            Dim ssDrop As String
            ssDrop = ""
            ssDrop = ExtractDropTableStatement(s)
            cps.Add(New LanraTor.LanraTor.CRParameter("DROPTABLESQL", ssDrop))
            'build the create table statement
            Dim ssCreate As String
            ssCreate = ""
            ssCreate = ExtractCreateTableStatement(s)
            cps.Add(New LanraTor.LanraTor.CRParameter("CREATETABLESQL", ssCreate))
            'run the drop sql
            Dim ssrsd As String
            ssrsd = ""
            ' The drop decision is carried as text and inserted into the code item as returned.
            ssrsd = ExtractDropTableBoolean(s)
            cps.Add(New LanraTor.LanraTor.CRParameter("RUNDROPSQL", ssrsd))
            'pass the transform alias thru
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            oObj = Nothing
            oObj = Convert.ChangeType(s, s.GetType)
            cps.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", oObj.CommandTimeout.ToString.Trim))
            'Assign parameters
            pf.Parameters = cps
            tmps = ""
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            '
            'Build the pre functions
            '
            'Add the pre-post Functions
            ci = cs.ItemData("PostgreSQLClassPrePostDMLFunction")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            ' The same code item is filled twice, once for PreDML and once for PostDML. Only
            ' FUNCNAME, TYPE and the SQL differ.
            cps.Add(New LanraTor.LanraTor.CRParameter("FUNCNAME", "PreDML"))
            tmpss = ExtractPreDMLSQL(s)
            cps.Add(New LanraTor.LanraTor.CRParameter("PREPOSTSQLSTATEMENT", tmpss))
            cps.Add(New LanraTor.LanraTor.CRParameter("TYPE", "Pre"))
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            oObj = Nothing
            oObj = Convert.ChangeType(s, s.GetType)
            cps.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", oObj.CommandTimeout.ToString.Trim))
            'Assign parameters
            pf.Parameters = cps
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            '
            'Build the post functions
            '
            'Add the pre-post Functions
            ci = cs.ItemData("PostgreSQLClassPrePostDMLFunction")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            cps.Add(New LanraTor.LanraTor.CRParameter("FUNCNAME", "PostDML"))
            tmpss = ExtractPostDMLSQL(s)
            cps.Add(New LanraTor.LanraTor.CRParameter("PREPOSTSQLSTATEMENT", tmpss))
            cps.Add(New LanraTor.LanraTor.CRParameter("TYPE", "Post"))
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            oObj = Nothing
            oObj = Convert.ChangeType(s, s.GetType)
            cps.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", oObj.CommandTimeout.ToString.Trim))
            'Assign parameters
            pf.Parameters = cps
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing

            '
            'Build the object properties
            '
            ci = cs.ItemData("PostgreSQLClassGenericFunctionsProperties")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            'find the date time formatting
            tmps = ""
            oObj = Nothing
            oObj = Convert.ChangeType(s, s.GetType)
            ' DATETIMEFORMAT is empty when the format is unset or only whitespace. The per-field
            ' date format calls in the read loops are emitted only when it is non-empty.
            If Not oObj.DateTimeFormat Is Nothing AndAlso oObj.DateTimeFormat.Trim() <> "" Then
                tmps = oObj.DateTimeFormat
            End If
            cps.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", tmps))
            'Assign parameters
            pf.Parameters = cps
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Build all the properties
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Loop through
            fss = ExtractFileStructure(s)
            'Loop through and define the properties
            For Each fs In fss
                cps.Clear()
                'Reset the parameters
                pf.Parameters = Nothing
                'Add the parameters that we need for this code item
                ci = cs.ItemData("PostgreSQLClassFieldProperties")
                cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
                cps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
                cps.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fs.MapDataTypeToVB))
                'Assign parameters
                pf.Parameters = cps
                'Replace the parameters in this code item
                tmps = pf.Replace(ci.GetCode())
                'Output the string
                sb.Append(tmps & t)
                If fs.AsExpression = True Then
                    'make sure we output the _AsExpression property
                    cps.Clear()
                    'Reset the parameters
                    pf.Parameters = Nothing
                    'Add the parameters that we need for this code item
                    ci = cs.ItemData("PostgreSQLClassFieldProperties")
                    cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
                    cps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName.Trim() & "AsExpression"))
                    cps.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", "String"))
                    'Assign parameters
                    pf.Parameters = cps
                    'Replace the parameters in this code item
                    tmps = pf.Replace(ci.GetCode())
                    'Output the string
                    sb.Append(tmps & t)
                End If
            Next

            '
            'Build the read header
            '
            'Build the code
            ci = cs.ItemData("PostgreSQLClassReadHeader")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'create field initialization code
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Loop through
            fss = ExtractFileStructure(s)
            'Loop through and initialize the instance variables
            For Each fs In fss
                cps.Clear()
                'Reset the parameters
                pf.Parameters = Nothing
                'build the initialize individual file code
                ci = cs.ItemData("GenericFieldInitialize")
                cps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
                cps.Add(New LanraTor.LanraTor.CRParameter("INITVAL", fs.MapDataTypeToDefaultValue))
                'Assign parameters
                pf.Parameters = cps
                tmps = pf.Replace(ci.GetCode())
                'Output the string
                sb.Append(tmps & t)
                If fs.AsExpression = True Then
                    'Initialize the AsExpression property if it exists
                    cps.Clear()
                    'Reset the parameters
                    pf.Parameters = Nothing
                    'build the initialize individual file code
                    ci = cs.ItemData("GenericFieldInitialize")
                    cps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName.Trim() & "AsExpression"))
                    ' Two double-quote characters, so the companion starts as an empty string
                    ' literal in the generated code.
                    cps.Add(New LanraTor.LanraTor.CRParameter("INITVAL", """"""))
                    'Assign parameters
                    pf.Parameters = cps
                    tmps = pf.Replace(ci.GetCode())
                    'Output the string
                    sb.Append(tmps & t)
                End If
            Next
            '
            'Build the read begin code
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Get the begin read code
            ci = cs.ItemData("PostgreSQLClassBeginRead")
            sb.Append(ci.GetCode & t)
            'Loop through
            fss = ExtractFileStructure(s)
            'Loop through and read each field
            For Each fs In fss
                cps.Clear()
                'Reset the parameters
                pf.Parameters = Nothing
                ci = cs.ItemData("PostgreSQLClassGetFieldCode")
                ' Unlike the key preload loop, the ordinal here is the field's place in the whole
                ' structure, looked up by its alias name. The read SQL must therefore return every
                ' field in structure order.
                cps.Add(New LanraTor.LanraTor.CRParameter("COLUMNORDINAL", CStr(fss.IndexOf(fs.AliasColumnName))))
                cps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
                cps.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))
                'Assign parameters
                pf.Parameters = cps
                tmps = pf.Replace(ci.GetCode())
                'Output the string
                sb.Append(tmps & t)
                'Add the datetime formatting if set
                If fs.Datatype = "DateTime" Then
                    'Check to see if the read object has form set
                    If Not s Is Nothing Then
                        oObj = Nothing
                        oObj = Convert.ChangeType(s, s.GetType)
                        If Not oObj.DateTimeFormat Is Nothing AndAlso oObj.DateTimeFormat.Trim() <> "" Then
                            'add the datetime format sub call
                            ci = cs.ItemData("GenericDateTimeFormat")
                            ' Added to the same collection that still holds this field's
                            ' parameters. It is not cleared first, so the format item can use
                            ' FLDNAME as well.
                            cps.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", oObj.DateTimeFormat))
                            tmps = pf.Replace(ci.GetCode())
                            'Output the string
                            sb.Append(tmps & t)
                        End If
                    End If
                End If
            Next
            'build the footer code
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Get the read footer code
            ci = cs.ItemData("PostgreSQLClassReadFooter")
            sb.Append(ci.GetCode & t)
            '
            '
            'Build the read reference code
            '
            'Build the code
            ci = cs.ItemData("PostgreSQLClassReadReferenceHeader")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'create field initialization code
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Loop through
            fss = ExtractFileStructure(s)
            'Loop through and initialize the instance variables
            For Each fs In fss
                cps.Clear()
                'Reset the parameters
                pf.Parameters = Nothing
                'build the initialize individual file code
                ci = cs.ItemData("GenericFieldInitialize")
                cps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
                cps.Add(New LanraTor.LanraTor.CRParameter("INITVAL", fs.MapDataTypeToDefaultValue))
                'Assign parameters
                pf.Parameters = cps
                tmps = pf.Replace(ci.GetCode())
                'Output the string
                sb.Append(tmps & t)
            Next
            '
            'Build the read ref begin code
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Get the begin read reference code
            ci = cs.ItemData("PostgreSQLClassBeginReadReference")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Append the command timeout
            oObj = Nothing
            oObj = Convert.ChangeType(s, s.GetType)
            cps.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", oObj.CommandTimeout.ToString.Trim))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Loop through
            fss = ExtractFileStructure(s)
            'Loop through and read each field
            For Each fs In fss
                cps.Clear()
                'Reset the parameters
                pf.Parameters = Nothing
                ci = cs.ItemData("PostgreSQLClassGetFieldCode")
                cps.Add(New LanraTor.LanraTor.CRParameter("COLUMNORDINAL", CStr(fss.IndexOf(fs.AliasColumnName))))
                cps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
                cps.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))
                'Assign parameters
                pf.Parameters = cps
                tmps = pf.Replace(ci.GetCode())
                'Output the string
                sb.Append(tmps & t)
                'Add the datetime formatting if set
                If fs.Datatype = "DateTime" Then
                    'Check to see if the read object has form set
                    If Not s Is Nothing Then
                        oObj = Nothing
                        oObj = Convert.ChangeType(s, s.GetType)
                        If Not oObj.DateTimeFormat Is Nothing AndAlso oObj.DateTimeFormat.Trim() <> "" Then
                            'add the datetime format sub call
                            ci = cs.ItemData("GenericDateTimeFormat")
                            cps.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", oObj.DateTimeFormat))
                            tmps = pf.Replace(ci.GetCode())
                            'Output the string
                            sb.Append(tmps & t)
                        End If
                    End If
                End If
            Next
            '            
            'build the footer code
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Get the read reference footer code
            ci = cs.ItemData("PostgreSQLClassReadReferenceFooter")
            sb.Append(ci.GetCode & t)
            '
            '
            'Build the Write header
            '
            'Build the code
            ci = cs.ItemData("PostgreSQLClassWriteHeader")
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            'Insert the build insert SQL statement code
            tmps = sqlbld.BuildVariableBasedInsertSQLStatement(False, False)
            ' The insert SQL is built from variables, with both flags False.
            cps.Add(New LanraTor.LanraTor.CRParameter("INSERTSQL", tmps))
            cps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            oObj = Nothing
            oObj = Convert.ChangeType(s, s.GetType)
            cps.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", oObj.CommandTimeout.ToString.Trim))
            ' AppendSQLWith is passed exactly as returned, with no trimming, unlike the timeout
            ' values.
            cps.Add(New LanraTor.LanraTor.CRParameter("SQLENDCHAR", oObj.AppendSQLWith))
            Dim tmpss4 As String
            tmpss4 = ExtractPreTransactionSQL(s)
            cps.Add(New LanraTor.LanraTor.CRParameter("PRETXNSQL", tmpss4))
            tmpss4 = ExtractPostTransactionSQL(s)
            cps.Add(New LanraTor.LanraTor.CRParameter("POSTTXNSQL", tmpss4))
            'Assign parameters
            pf.Parameters = cps
            'Replace the parameters in this code item
            tmps = pf.Replace(ci.GetCode())
            'Output the string
            sb.Append(tmps & t)
            '
            'Add the class footer
            '
            cps.Clear()
            'Reset the parameters
            pf.Parameters = Nothing
            ci = cs.ItemData("PostgreSQLClassEndClass")
            sb.Append(ci.GetCode & t)
            Return sb.ToString
        End Function


#End Region

    End Class


End Namespace
