' Generates the VB source text of a data-access class for one object icon and returns it as a
' single string. The method walks a fixed sequence of named templates from the code item
' collection: header, field declarations, constructor, initialization, key handling, cache, table
' creation, DML hooks, properties, read routines, write and end of class. For each template it
' fills one reused parameter collection, hands it to the parameter functions object, and appends
' the replaced text followed by CRLF. Parts driven by columns repeat once per column of the
' object's file structure. The SQL text comes from an SQLBuilder made from the same object and
' from the Extract helpers.
#Region " Imports "

Imports XDoc.CRFs
Imports XDoc.CRFs.CRStructure
Imports XDoc.DralaVio
Imports LanraTor.LanraTor
Imports XDoc.CRText
Imports XDoc.CREvaluator
Imports XDoc.CRHash
Imports XDoc.BradaVex


#End Region

Namespace AldaZo

Partial Public Class CRCompiler

#Region " TDDN Classes "

    ''' <summary>
    ''' Returns the whole generated class as text and writes nothing elsewhere. Each template is
    ''' looked up by name in cs, and pf performs the placeholder replacement, so pf.Parameters is
    ''' overwritten many times and is left Nothing when this returns. JobName only reaches the
    ''' header and Initialize templates. Every other value comes from s, either directly or through
    ''' the Extract helpers and the SQL builder.
    ''' </summary>
    Private Function BuildTDDNClass(ByVal JobName As String, _
                                     ByVal s As CRObjectIcon, _
                                     ByVal cs As CRCodeItemCollection, _
                                     ByVal pf As CRParameterFunctions) As String

        Dim lcReturnCode As String
        Dim lcCodeItem As CRCodeItem
        Dim lcCode As System.Text.StringBuilder
        Dim lcLineFeed As String
        Dim lcParamsCollection As New CRParametersCollection
        Dim lcNumberOfKeys As Integer
        Dim lcFirstColumn As Boolean
        Dim lcColumn As FileStructure
        Dim ls As CRFileStructure
        Dim lcSQLBuilder As SQLBuilder
        Dim lcSQL As String

        lcCode = New System.Text.StringBuilder
        ' Every section appended below is followed by this CRLF, whatever line ending the template
        ' text itself carries.
        lcLineFeed = vbCrLf

        ' One builder is made from s and reused for the reference-key, delete, update,
        ' delete-on-key-match, keys-only select and insert statements generated further down.
        lcSQLBuilder = New SQLBuilder(s)

        lcCodeItem = cs.ItemData("TDDNClassHeader")

        ' Each section follows the same order. It clears the single reused collection, detaches it
        ' from pf by setting Parameters to Nothing, adds the section's parameters, reassigns the
        ' collection and then calls Replace on the template code. Keeping that order means a
        ' section sees only its own parameters. The DateTime format blocks further down are the
        ' only places where a parameter is added after the collection was already assigned.
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New CRParameter("ALIAS", s.Alias))
        lcParamsCollection.Add(New CRParameter("DESCRIPTION", s.Name))
        lcParamsCollection.Add(New CRParameter("JOBNAME", JobName))

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'get the column names ========================================================================
        ls = ExtractFileStructure(s)

        ' One field declaration is emitted per column in file-structure order, and FLDTYPE is the
        ' VB type that the column itself maps to. FLDNAME uses the alias as stored, without
        ' trimming.
        For Each lcColumn In ls
            lcParamsCollection.Clear()
            pf.Parameters = Nothing
            lcCodeItem = cs.ItemData("TDDNClassFieldDeclaration")
            lcParamsCollection.Add(New CRParameter("ALIAS", s.Alias))
            lcParamsCollection.Add(New CRParameter("FLDNAME", lcColumn.AliasColumnName))
            lcParamsCollection.Add(New CRParameter("FLDTYPE", lcColumn.MapDataTypeToVB))
            pf.Parameters = lcParamsCollection
            lcReturnCode = pf.Replace(lcCodeItem.GetCode)
            lcCode.Append(lcReturnCode & lcLineFeed)


            'add variable code for using as expressions in load lookup /index (M3)
            If lcColumn.AsExpression Then

                ' A column flagged AsExpression gets a second String field named from its trimmed
                ' alias plus AsExpression, so alias Amount gives AmountAsExpression. The same
                ' companion name is built again for the properties and for the Read
                ' initialization, so the three naming rules must stay alike.
                lcParamsCollection.Clear()
                pf.Parameters = Nothing
                lcCodeItem = cs.ItemData("TDDNClassFieldDeclaration")
                lcParamsCollection.Add(New CRParameter("ALIAS", s.Alias))
                lcParamsCollection.Add(New CRParameter("FLDNAME", lcColumn.AliasColumnName.Trim & "AsExpression"))
                lcParamsCollection.Add(New CRParameter("FLDTYPE", "String"))
                pf.Parameters = lcParamsCollection
                lcReturnCode = pf.Replace(lcCodeItem.GetCode)
                lcCode.Append(lcReturnCode & lcLineFeed)

            End If

        Next

        'New    ========================================================================

        lcCodeItem = cs.ItemData("TDDNClassNew")
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        Dim lcObject As Object = Nothing
        ' s is converted to its own runtime type and held in an Object. Members such as
        ' RowsPerTransaction, CacheObj, CommandTimeout and DateTimeFormat are therefore reached by
        ' late binding on that runtime type rather than through CRObjectIcon. The same conversion
        ' repeats before most later reads of those members.
        lcObject = Convert.ChangeType(s, s.GetType)
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("NUMTRANSACTIONS", lcObject.RowsPerTransaction.ToString.Trim))
        ' PRELOADKEYS is True only when the action, compared case-insensitively through ToUpper,
        ' is UpdateOrInsertNew and the cache is enabled. An action of Insert with the cache
        ' enabled, or UpdateOrInsertNew with the cache disabled, both give False.
        If lcObject.GetActionAsString.ToUpper = "UPDATEORINSERTNEW" Then
            If lcObject.CacheObj.Enabled = True Then
                lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("PRELOADKEYS", "True"))
            Else
                lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("PRELOADKEYS", "False"))
            End If
        Else
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("PRELOADKEYS", "False"))
        End If
        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'Initialize    ========================================================================

        lcCodeItem = cs.ItemData("TDDNClassInitialize")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New CRParameter("ALIAS", s.Alias))
        lcParamsCollection.Add(New CRParameter("JOBNAME", JobName))

        ' The read SQL is wrapped in Chr(34) so that the template receives it as a VB string
        ' literal. The SetReadKey footer below builds the same quoted value again.
        lcParamsCollection.Add(New CRParameter("READSQLSTATEMENT", Chr(34) & ExtractReadSQL(s) & Chr(34)))

        ' The output file value is passed unquoted, exactly as ExtractSQLOutputFile returns it.
        lcParamsCollection.Add(New CRParameter("SQLOUTPUTFILE", ExtractSQLOutputFile(s)))

        lcObject = Nothing
        lcObject = Convert.ChangeType(s, s.GetType)
        lcParamsCollection.Add(New CRParameter("CMDTIMEOUT", lcObject.CommandTimeout.ToString.Trim))
        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'ExecuteDataReader    ========================================================================

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' ExecuteDataReader receives the alias, the object's Name as DESCRIPTION and the command
        ' timeout as trimmed text.
        lcCodeItem = cs.ItemData("TDDNClassExecuteDataReader")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New CRParameter("ALIAS", s.Alias))
        lcParamsCollection.Add(New CRParameter("DESCRIPTION", s.Name))

        lcObject = Nothing
        lcObject = Convert.ChangeType(s, s.GetType)
        lcParamsCollection.Add(New CRParameter("CMDTIMEOUT", lcObject.CommandTimeout.ToString.Trim))

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'Cleanup   ========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' Cleanup needs only the alias.
        lcCodeItem = cs.ItemData("TDDNClassCleanup")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'SetReadKey    ========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcCodeItem = cs.ItemData("TDDNClassSetReadKeyHeader")
        ' The SetReadKey header is used as raw text without placeholder replacement, because the
        ' key parameter list is appended to it directly. A trailing LF is removed first and a
        ' trailing CR second. A header ending in CRLF therefore loses both characters, and one
        ' ending in a lone CR or a lone LF loses that one. The header must be non-empty, because
        ' Chars(Length - 1) is read without a length check.
        lcReturnCode = lcCodeItem.GetCode
        'remove the carriagereturn lf
        If lcReturnCode.Chars(lcReturnCode.Length - 1) = Chr(10) Then
            lcReturnCode = lcReturnCode.Substring(0, lcReturnCode.Length - 1)
        End If
        If lcReturnCode.Chars(lcReturnCode.Length - 1) = Chr(13) Then
            lcReturnCode = lcReturnCode.Substring(0, lcReturnCode.Length - 1)
        End If

        ls = ExtractFileStructure(s)
        lcNumberOfKeys = 0
        ' Each key column becomes an Object parameter named v_ plus its untrimmed alias, separated
        ' by commas without spaces. For keys Id and Code the appended text is "ByVal v_Id As
        ' Object,ByVal v_Code As Object)". With no key columns only the closing parenthesis is
        ' added.
        For Each lcColumn In ls
            If lcColumn.IsKey Then
                If lcNumberOfKeys > 0 Then
                    lcReturnCode &= ","
                End If
                lcReturnCode = lcReturnCode & "ByVal v_" & lcColumn.AliasColumnName & " As " & "Object"
                lcNumberOfKeys = lcNumberOfKeys + 1
            End If
        Next
        lcReturnCode = lcReturnCode & ")"
        lcCode.Append(lcReturnCode & lcLineFeed)

        lcCodeItem = cs.ItemData("TDDNClassSetReadKeyFooter")
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' READSQLSTATEMENT is quoted, while the same read SQL is handed unquoted to
        ' BuildReferenceTableSQLKeys to derive REFSQLSTATEMENT. lcReturnCode only carries that SQL
        ' across the reset of lcSQL.
        lcSQL = ExtractReadSQL(s)
        lcParamsCollection.Add(New CRParameter("READSQLSTATEMENT", Chr(34) & lcSQL & Chr(34)))
        lcReturnCode = lcSQL
        lcSQL = ""
        lcSQL = lcSQLBuilder.BuildReferenceTableSQLKeys(lcReturnCode, False)
        lcParamsCollection.Add(New CRParameter("REFSQLSTATEMENT", lcSQL))
        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'SetWriteKey   =======================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' The SetWriteKey header needs only the alias.
        lcCodeItem = cs.ItemData("TDDNClassSetWriteKeyHeader")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcCodeItem = cs.ItemData("TDDNClassSetWriteKeyFooter")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' The footer receives three SQL texts from the builder and the current-key expression.
        ' MSSQLUPDATESQL is always an empty string in this generator.
        lcSQL = lcSQLBuilder.BuildDeleteSQLStatement

        lcParamsCollection.Add(New CRParameter("CLEARDELETESQL", lcSQL))
        lcSQL = lcSQLBuilder.BuildVariableBasedUpdateSQLStatement(False)

        lcParamsCollection.Add(New CRParameter("UPDATESQL", lcSQL))
        lcParamsCollection.Add(New CRParameter("MSSQLUPDATESQL", ""))

        lcSQL = lcSQLBuilder.BuildDeleteOnKeyMatchSQLStatement(False)
        lcParamsCollection.Add(New CRParameter("DELETEONKEYMATCHSQL", lcSQL))

        ls = ExtractFileStructure(s)
        lcSQL = ""
        lcFirstColumn = True
        ' SETCURRENTKEY is a code expression that joins the current key field values with a
        ' vbNullChar separator. DateTime keys are chosen by the raw Datatype and upper-cased. String
        ' keys are used as they are, and every other type is wrapped in CStr. For keys Name
        ' (String), Id (Integer) and Created (DateTime) this gives "m_Name.Value + vbNullChar +
        ' CStr(m_Id.Value) + vbNullChar + m_Created.Value.ToUpper". BUILDKEYSCODE below is built the same way
        ' from the v_ parameters. Change both together so the two key strings keep the same form.
        For Each lcColumn In ls
            If lcColumn.IsKey Then
                If lcFirstColumn Then
                    lcFirstColumn = False
                Else
                    lcSQL &= " + vbNullChar + "
                End If

                'check for date datatypes
                If lcColumn.Datatype = "DateTime" Then
                    lcSQL = lcSQL & "m_" & lcColumn.AliasColumnName.Trim & ".Value.ToUpper"
                ElseIf lcColumn.MapDataTypeToVB = "String" Then
                    lcSQL = lcSQL & "m_" & lcColumn.AliasColumnName.Trim & ".Value"
                Else
                    lcSQL &= "CStr(m_" & lcColumn.AliasColumnName.Trim & ".Value)"
                End If
            End If
        Next
        If lcSQL Is Nothing Then
            lcSQL = ""
        End If
        ' With no key columns the loop leaves lcSQL empty, and SETCURRENTKEY becomes two quote
        ' characters, which is an empty string literal in the generated code.
        If lcSQL.Trim = "" Then
            lcParamsCollection.Add(New CRParameter("SETCURRENTKEY", Chr(34) & Chr(34)))
        Else
            lcParamsCollection.Add(New CRParameter("SETCURRENTKEY", lcSQL))
        End If

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'generate the getReadCount function  =================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' GetReadCount needs only the alias.
        lcCodeItem = cs.ItemData("TDDNClassGetReadCount")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'generate the UpdateCacheStatistics function  =================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' UpdateCacheStatistics needs only the alias.
        lcCodeItem = cs.ItemData("TDDNClassUpdateCacheStatistics")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)


        'generate the PreReadKeys function
        '========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing

        'Header ========================================================================
        lcCodeItem = cs.ItemData("TDDNClassPreReadKeysHeader")
        ' PreReadKeys is assembled from five parts in order. They are a raw header, one variable
        ' declaration per key column, a begin-read part carrying the keys-only SELECT, one field
        ' fetch per key and a footer holding the key-string expression.
        lcCode.Append(lcCodeItem.GetCode & lcLineFeed)

        'get the column names
        '========================================================================
        ls = ExtractFileStructure(s)
        For Each lcColumn In ls
            If lcColumn.IsKey Then

                'Dim Vars ========================================================================
                lcParamsCollection.Clear()
                pf.Parameters = Nothing
                ' Only key columns get a declaration here, typed by the column's mapped VB type.
                lcCodeItem = cs.ItemData("TDDNClassPreReadKeysDimVars")

                lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", lcColumn.AliasColumnName))
                lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", lcColumn.MapDataTypeToVB))

                pf.Parameters = lcParamsCollection
                lcReturnCode = pf.Replace(lcCodeItem.GetCode)
                lcCode.Append(lcReturnCode & lcLineFeed)
            End If
        Next

        'Begin Read ===============================================================================================
        lcCodeItem = cs.ItemData("TDDNClassPreReadKeysBeginRead")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcSQL = ""
        ' The keys-only SELECT is the base text. A WHERE clause is appended only for an enabled
        ' cache of the Custom wizard type, so Express caches and disabled caches read keys without
        ' that filter.
        lcSQL = lcSQLBuilder.BuildSelectSQLStatementKeysOnly

        'add primary where clause if we are using a custom cache
        Dim lcWhereClause As String
        lcWhereClause = ""
        'add primary where clause to sql for pre-reading the keys if we are using the
        'custom cache w/ a where clause.
        lcObject = Nothing
        lcObject = Convert.ChangeType(s, s.GetType)
        If (lcObject.CacheObj.Enabled = True) AndAlso _
        (lcObject.CacheObj.CacheWizardType = CacheWizardTypes.Custom) Then
            lcWhereClause = lcObject.CacheObj.WHEREClause

            ' A missing clause is treated as empty text, so the Replace calls below never run on
            ' Nothing.
            If lcWhereClause Is Nothing Then
                lcWhereClause = ""
            End If
            'remove carriage returns
            lcWhereClause = lcWhereClause.Replace(vbCrLf, " ")
            ' CRLF pairs are replaced before lone LFs, so each line break becomes exactly one
            ' space. For example, "A = 1" & vbCrLf & "AND B = 2" becomes "A = 1 AND B = 2". A lone
            ' CR is left as it is. The clause is then appended after one space, even when it is
            ' empty.
            lcWhereClause = lcWhereClause.Replace(vbLf, " ")
            lcSQL = lcSQL & " " & lcWhereClause
        End If

        ' READKEYSSQL goes into the template unquoted.
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("READKEYSSQL", lcSQL))

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'GetFields ========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ls = ExtractFileStructure(s)
        ' COLUMNORDINAL counts key columns only, so it gives the field's position among the keys
        ' rather than in the whole structure. With columns Name, Id and Code, where Id and Code
        ' are keys, Id gets 0 and Code gets 1. The Read sections below use the position in the
        ' full structure instead.
        lcNumberOfKeys = 0
        For Each lcColumn In ls
            If lcColumn.IsKey Then
                lcParamsCollection.Clear()
                pf.Parameters = Nothing
                lcCodeItem = cs.ItemData("TDDNClassPreReadKeysGetFields")

                lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("COLUMNORDINAL", CStr(lcNumberOfKeys).Trim))
                lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", lcColumn.AliasColumnName))
                lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", lcColumn.MapDataTypeToDefaultValue))

                pf.Parameters = lcParamsCollection
                lcReturnCode = pf.Replace(lcCodeItem.GetCode)
                lcCode.Append(lcReturnCode & lcLineFeed)

                ' The Datatype test is an exact, case-sensitive match on "DateTime". lcObject here
                ' is still the converted s from the custom-cache check above. When s has a
                ' non-blank DateTimeFormat, a format snippet follows the fetch of each DateTime
                ' key. The collection still holds COLUMNORDINAL, FLDNAME and DEFAULTTO from the
                ' fetch. DATETIMEFORMAT is then added to it, and pf.Parameters is not reassigned
                ' before Replace.
                If lcColumn.Datatype = "DateTime" Then
                    If Not s Is Nothing Then
                        If Not lcObject.DateTimeFormat Is Nothing Then
                            If lcObject.DateTimeFormat.Trim <> "" Then
                                lcCodeItem = cs.ItemData("TDDNClassPreReadKeysFormatDates")
                                lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", CStr(lcObject.DateTimeFormat)))
                                lcReturnCode = pf.Replace(lcCodeItem.GetCode)
                                lcCode.Append(lcReturnCode & lcLineFeed)
                            End If
                        End If
                    End If
                End If
                lcNumberOfKeys += 1
            End If
        Next
        ' The collection is reset so that the last key's fetch parameters do not reach the footer.
        lcParamsCollection.Clear()
        pf.Parameters = Nothing

        'Footer ========================================================================
        lcCodeItem = cs.ItemData("TDDNClassPreReadKeysFooter")
        lcParamsCollection.Clear()
        pf.Parameters = Nothing

        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))

        ls = ExtractFileStructure(s)
        lcSQL = ""
        lcFirstColumn = True
        ' BUILDKEYSCODE uses v_ names and ToUpper() where SETCURRENTKEY uses m_ fields. For keys
        ' Name (String) and Id (Integer) it gives "v_Name + vbNullChar + CStr(v_Id)".
        For Each lcColumn In ls
            If lcColumn.IsKey Then
                If lcFirstColumn Then
                    lcFirstColumn = False
                Else
                    lcSQL &= " + vbNullChar + "
                End If

                'check for date datatypes
                If lcColumn.Datatype = "DateTime" Then
                    lcSQL &= "v_" & lcColumn.AliasColumnName.Trim & ".ToUpper()"
                ElseIf lcColumn.MapDataTypeToVB = "String" Then
                    lcSQL &= "v_" & lcColumn.AliasColumnName.Trim
                Else
                    lcSQL &= "CStr(v_" & lcColumn.AliasColumnName.Trim & ")"
                End If
            End If
        Next
        If lcSQL Is Nothing Then
            lcSQL = ""
        End If
        ' An empty key list again becomes an empty string literal, matching SETCURRENTKEY.
        If lcSQL.Trim = "" Then
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("BUILDKEYSCODE", Chr(34) & Chr(34)))
        Else
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("BUILDKEYSCODE", lcSQL))
        End If

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'generate the Cache function
        '==========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing

        'Header ==================================================================================================
        lcCodeItem = cs.ItemData("TDDNClassUseCacheHeader")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))

        'call the refactoring step to convert ReadFields / DATA types
        Dim lcCRObjects As New CRCollectionCRObjectIcon
        Dim lcNamesChanged As New CRCollectionCRObjectIcon
        lcObject = Nothing
        lcObject = Convert.ChangeType(s, s.GetType)
        lcReturnCode = ""
        ' FUNCCODE is the body of the generated cache function. An enabled Custom cache supplies
        ' its own UseCacheCode, which is normalized to LF line endings and passed through
        ' RefactorDataTypes with a collection holding only s. An enabled Express cache gets Return
        ' True and a disabled cache gets Return False, each with a trailing comment.
        If lcObject.CacheObj.Enabled = True Then
            If lcObject.CacheObj.CacheWizardType = CacheWizardTypes.Custom Then
                lcReturnCode = lcObject.CacheObj.UseCacheCode.Replace(vbCrLf, vbLf)
                lcCRObjects.Add(s)
                lcReturnCode = RefactorDataTypes(lcReturnCode, lcCRObjects, lcNamesChanged)
            Else
                lcReturnCode = "Return True      'Wizard Type = Express"
            End If
        Else
            lcReturnCode = "Return False    'No Cache, Enabled = False"
        End If
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FUNCCODE", lcReturnCode))
        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'Footer ==================================================================================================
        lcCodeItem = cs.ItemData("TDDNClassUseCacheFooter")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'Clear ========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' The generated Clear function receives the alias and the command timeout.
        lcCodeItem = cs.ItemData("TDDNClassClearFunction")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))

        lcObject = Nothing
        lcObject = Convert.ChangeType(s, s.GetType)
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", lcObject.CommandTimeout.ToString.Trim))

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'create table   ========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcCodeItem = cs.ItemData("TDDNClassCreateTable")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing

        lcSQL = ""
        'add drop sql statement
        lcSQL = ExtractDropTableStatement(s)
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("DROPTABLESQL", lcSQL))

        lcSQL = ""
        lcSQL = ExtractCreateTableStatement(s)
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("CREATETABLESQL", lcSQL))

        lcReturnCode = ""
        lcReturnCode = ExtractDropTableBoolean(s)
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("RUNDROPSQL", lcReturnCode))

        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))

        lcObject = Nothing
        lcObject = Convert.ChangeType(s, s.GetType)
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", lcObject.CommandTimeout.ToString.Trim))

        pf.Parameters = lcParamsCollection
        lcReturnCode = ""
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'pre post dml functions    ========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' The same template yields both PreDML and PostDML. The two are told apart only by
        ' FUNCNAME, by TYPE, and by the SQL from ExtractPreDMLSQL or ExtractPostDMLSQL.
        lcCodeItem = cs.ItemData("TDDNClassPrePostDMLFunction")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FUNCNAME", "PreDML"))

        lcSQL = ExtractPreDMLSQL(s)

        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("PREPOSTSQLSTATEMENT", lcSQL))
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("TYPE", "Pre"))
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))

        lcObject = Nothing
        lcObject = Convert.ChangeType(s, s.GetType)
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", lcObject.CommandTimeout.ToString.Trim))

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcCodeItem = cs.ItemData("TDDNClassPrePostDMLFunction")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FUNCNAME", "PostDML"))

        lcSQL = ExtractPostDMLSQL(s)

        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("PREPOSTSQLSTATEMENT", lcSQL))
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("TYPE", "Post"))
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))

        lcObject = Nothing
        lcObject = Convert.ChangeType(s, s.GetType)
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", lcObject.CommandTimeout.ToString.Trim))

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'Built in functions properties ========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcCodeItem = cs.ItemData("TDDNClassGenericFunctionsProperties")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing

        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))

        ' DATETIMEFORMAT is the object's format as stored when it has non-blank text, and an empty
        ' string when it is Nothing or whitespace. Unlike the Read sections, this section always
        ' emits its template, whatever the format.
        lcReturnCode = ""
        lcObject = Nothing
        lcObject = Convert.ChangeType(s, s.GetType)
        If Not lcObject.DateTimeFormat Is Nothing Then
            If lcObject.DateTimeFormat.Trim <> "" Then
                lcReturnCode = lcObject.DateTimeFormat
            End If
        End If
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", lcReturnCode))
        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'MapPropertiesToFields   ========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ls = ExtractFileStructure(s)

        ' One property is emitted per column, with the same FLDNAME and FLDTYPE as the field
        ' declarations at the top, so the two loops must stay in step.
        For Each lcColumn In ls
            lcParamsCollection.Clear()
            pf.Parameters = Nothing
            lcCodeItem = cs.ItemData("TDDNClassFieldProperties")
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", lcColumn.AliasColumnName))
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", lcColumn.MapDataTypeToVB))
            pf.Parameters = lcParamsCollection
            lcReturnCode = pf.Replace(lcCodeItem.GetCode)
            lcCode.Append(lcReturnCode & lcLineFeed)

            'add variable code for using as expressions in load lookup/index (M3)
            If lcColumn.AsExpression Then

                lcParamsCollection.Clear()
                pf.Parameters = Nothing
                lcCodeItem = cs.ItemData("TDDNClassFieldProperties")
                lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
                lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", lcColumn.AliasColumnName.Trim & "AsExpression"))
                lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", "String"))
                pf.Parameters = lcParamsCollection
                lcReturnCode = pf.Replace(lcCodeItem.GetCode)
                lcCode.Append(lcReturnCode & lcLineFeed)

            End If

        Next

        'Read Header   ========================================================================
        lcCodeItem = cs.ItemData("TDDNClassReadHeader")

        ' The Read header takes only the alias.
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'Initialize the private variables to the default values
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ls = ExtractFileStructure(s)

        ' Before fetching, every field is set to its type's default value, and every AsExpression
        ' companion is set to an empty string literal.
        For Each lcColumn In ls
            lcParamsCollection.Clear()
            pf.Parameters = Nothing
            lcCodeItem = cs.ItemData("GenericFieldInitialize")
            lcParamsCollection.Add(New CRParameter("FLDNAME", lcColumn.AliasColumnName))
            lcParamsCollection.Add(New CRParameter("INITVAL", lcColumn.MapDataTypeToDefaultValue))
            pf.Parameters = lcParamsCollection
            lcReturnCode = pf.Replace(lcCodeItem.GetCode)
            lcCode.Append(lcReturnCode & lcLineFeed)

            'add variable initialization code for using as expressions in load lookup/index (M3)
            If lcColumn.AsExpression Then
                lcParamsCollection.Clear()
                pf.Parameters = Nothing
                lcCodeItem = cs.ItemData("GenericFieldInitialize")
                lcParamsCollection.Add(New CRParameter("FLDNAME", lcColumn.AliasColumnName.Trim & "AsExpression"))
                lcParamsCollection.Add(New CRParameter("INITVAL", Chr(34) & Chr(34)))
                pf.Parameters = lcParamsCollection
                lcReturnCode = pf.Replace(lcCodeItem.GetCode)
                lcCode.Append(lcReturnCode & lcLineFeed)
            End If
        Next

        'Begin Read ========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcCodeItem = cs.ItemData("TDDNClassBeginRead")
        ' The begin-read part is appended raw, without any parameters.
        lcCode.Append(lcCodeItem.GetCode & lcLineFeed)

        'GetFields ========================================================================
        ls = ExtractFileStructure(s)
        For Each lcColumn In ls
            lcParamsCollection.Clear()
            pf.Parameters = Nothing
            lcCodeItem = cs.ItemData("TDDNClassGetFieldCode")
            ' COLUMNORDINAL here is the column's position in the whole structure, looked up by its
            ' alias. This differs from the key-only count used in PreReadKeys.
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("COLUMNORDINAL", CStr(ls.IndexOf(lcColumn.AliasColumnName))))
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", lcColumn.AliasColumnName))
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", lcColumn.MapDataTypeToDefaultValue))
            pf.Parameters = lcParamsCollection
            lcReturnCode = pf.Replace(lcCodeItem.GetCode)
            lcCode.Append(lcReturnCode & lcLineFeed)

            ' lcObject is converted afresh for each DateTime column. The GenericDateTimeFormat
            ' snippet is added only when the format is non-blank. As in PreReadKeys,
            ' DATETIMEFORMAT joins the collection that already holds this column's fetch
            ' parameters, and pf.Parameters is not reassigned.
            If lcColumn.Datatype = "DateTime" Then
                If Not s Is Nothing Then
                    lcObject = Nothing
                    lcObject = Convert.ChangeType(s, s.GetType)
                    If Not lcObject.DateTimeFormat Is Nothing Then
                        If lcObject.DateTimeFormat.Trim <> "" Then
                            lcCodeItem = cs.ItemData("GenericDateTimeFormat")
                            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", CStr(lcObject.DateTimeFormat)))
                            lcReturnCode = pf.Replace(lcCodeItem.GetCode)
                            lcCode.Append(lcReturnCode & lcLineFeed)
                        End If
                    End If
                End If
            End If
        Next
        lcParamsCollection.Clear()
        pf.Parameters = Nothing

        'Read Footer
        lcCodeItem = cs.ItemData("TDDNClassReadFooter")
        ' The Read footer is appended raw.
        lcCode.Append(lcCodeItem.GetCode & lcLineFeed)

        'BeginReadReference===============================================================================
        lcCodeItem = cs.ItemData("TDDNClassReadReferenceHeader")
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' The reference read repeats the Read pattern with its own templates: a header, field
        ' defaults, a begin part carrying CMDTIMEOUT, per-column fetches and a footer.
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'Initialize the private variables to the default values
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' Only the base fields are reset here. Unlike the Read section, the AsExpression
        ' companions get no initialization in the reference read.
        ls = ExtractFileStructure(s)
        For Each lcColumn In ls
            lcParamsCollection.Clear()
            pf.Parameters = Nothing
            lcCodeItem = cs.ItemData("GenericFieldInitialize")
            lcParamsCollection.Add(New CRParameter("FLDNAME", lcColumn.AliasColumnName))
            lcParamsCollection.Add(New CRParameter("INITVAL", lcColumn.MapDataTypeToDefaultValue))
            pf.Parameters = lcParamsCollection
            lcReturnCode = pf.Replace(lcCodeItem.GetCode)
            lcCode.Append(lcReturnCode & lcLineFeed)
        Next
        lcParamsCollection.Clear()
        pf.Parameters = Nothing

        lcCodeItem = cs.ItemData("TDDNClassBeginReadReference")
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcObject = Nothing
        lcObject = Convert.ChangeType(s, s.GetType)
        ' The begin part of the reference read receives only the command timeout.
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", lcObject.CommandTimeout.ToString.Trim))
        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'GetFields ========================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ls = ExtractFileStructure(s)
        ' The per-column fetch and the DateTime format handling are identical to the Read section,
        ' using the same templates and the same full-structure ordinals.
        For Each lcColumn In ls
            lcParamsCollection.Clear()
            pf.Parameters = Nothing
            lcCodeItem = cs.ItemData("TDDNClassGetFieldCode")
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("COLUMNORDINAL", CStr(ls.IndexOf(lcColumn.AliasColumnName))))
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", lcColumn.AliasColumnName))
            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", lcColumn.MapDataTypeToDefaultValue))
            pf.Parameters = lcParamsCollection
            lcReturnCode = pf.Replace(lcCodeItem.GetCode)
            lcCode.Append(lcReturnCode & lcLineFeed)

            If lcColumn.Datatype = "DateTime" Then
                If Not s Is Nothing Then
                    lcObject = Nothing
                    lcObject = Convert.ChangeType(s, s.GetType)
                    If Not lcObject.DateTimeFormat Is Nothing Then
                        If lcObject.DateTimeFormat.Trim <> "" Then
                            lcCodeItem = cs.ItemData("GenericDateTimeFormat")
                            lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", CStr(lcObject.DateTimeFormat)))
                            lcReturnCode = pf.Replace(lcCodeItem.GetCode)
                            lcCode.Append(lcReturnCode & lcLineFeed)
                        End If
                    End If
                End If
            End If
        Next
        lcParamsCollection.Clear()
        pf.Parameters = Nothing

        'Read Footer
        lcCodeItem = cs.ItemData("TDDNClassReadReferenceFooter")
        ' The reference-read footer is appended raw.
        lcCode.Append(lcCodeItem.GetCode & lcLineFeed)

        'Write    ========================================================================
        lcCodeItem = cs.ItemData("TDDNClassWriteHeader")

        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        ' INSERTSQL comes from the builder with both flags False. SQLENDCHAR is AppendSQLWith
        ' converted with CStr. The pre- and post-transaction SQL come from the Extract helpers,
        ' and all of these go into one Write template.
        lcSQL = lcSQLBuilder.BuildVariableBasedInsertSQLStatement(False, False)
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("INSERTSQL", lcSQL))
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))

        lcObject = Nothing
        lcObject = Convert.ChangeType(s, s.GetType)
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", lcObject.CommandTimeout.ToString.Trim))
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("SQLENDCHAR", CStr(lcObject.AppendSQLWith)))


        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("PRETXNSQL", ExtractPreTransactionSQL(s)))
        lcParamsCollection.Add(New LanraTor.LanraTor.CRParameter("POSTTXNSQL", ExtractPostTransactionSQL(s)))

        pf.Parameters = lcParamsCollection
        lcReturnCode = pf.Replace(lcCodeItem.GetCode)
        lcCode.Append(lcReturnCode & lcLineFeed)

        'End Class ======================================================================================
        lcParamsCollection.Clear()
        pf.Parameters = Nothing
        lcCodeItem = cs.ItemData("TDDNClassEndClass")
        ' The closing template is appended raw. The StringBuilder now holds all sections in the
        ' order generated above, so reordering the sections changes the layout of the generated
        ' class.
        lcCode.Append(lcCodeItem.GetCode & lcLineFeed)

        Return lcCode.ToString

    End Function

#End Region


End Class

End Namespace
