' Builds the Visual Basic source of one generated data-access class for a single work object. It
' takes named code templates from the item collection one at a time, fills their placeholders
' through the parameter-function object, and appends each filled block to one StringBuilder in a
' fixed order. The values come from three places: the work object itself, the field structure
' returned by ExtractFileStructure, and SQL text produced by an SQLBuilder over the same object.
' Every block shares one parameter collection and one late-bound view of the work object, so each
' block first empties the collection and detaches it before adding its own values. The result is
' returned as a single string.
Imports LanraTor.LanraTor
Imports XDoc.CRFs.clsParseCRFileStructure
Imports XDoc.CRFs
Imports XDoc.LanraTor
Imports XDoc.CRText
Imports XDoc.CRFs.clsCRFileStructure
Imports XDoc.CRFs.CRStructure
Imports XDoc.CRFs.clsCRHashStructure
Imports XDoc.CRFusion.clsCRFusionCode
Imports XDoc.CRFs.clsCyleViktructure
Imports XDoc.CRHash
Imports XDoc.CREvaluator
Imports XDoc.CREvaluator.CREvaluator
Imports XDoc.QueryDesignObjects.classes
Imports XDoc.XDocCustomJobSteps
Imports System.Text
Imports System.IO


Namespace AldaZo
    Partial Public Class CRCompiler


#Region "ODP.NET"

        ''' <summary>
        ''' Returns the complete class text for work object s; JobName, cs and pf are only read or
        ''' configured here. Each cs.ItemData result has GetCode called on it without a check for
        ''' Nothing. s must be a DBSwitchCRObjectIcon, a DBSwitcherCRObjectIcon or an
        ''' ODPNETCRObjectIcon, because the date-format and action branches cast to one of these
        ''' three with CType, which throws InvalidCastException for any other type.
        ''' </summary>
        Private Function BuildODPNETClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String 'String Return Type
            Dim ReplacedText As String 'Returns XDoc Code
            Dim Params As New CRParametersCollection 'XDoc Parameters
            Dim tmpItemData As CRCodeItem 'Item from XDoc Library
            Dim CodeBlock As New StringBuilder 'Holds XDoc Code Snippet
            Dim FieldIndex As Integer 'Field Array Index
            Dim FldItem As CRFs.CRStructure.FileStructure 'Field structure
            Dim FldItems As CRFs.CRStructure.CRFileStructure 'Field structures
            Dim Is_DeleteOnKeyMatch As Boolean = False
            ' vbNewLine is a carriage return plus a line feed, so every appended block ends with
            ' that pair.
            Dim NewLine As String = vbNewLine
            ' One SQLBuilder over s supplies every generated statement below: the keys-only
            ' select, stored procedure, update, insert, delete and count. All of them are
            ' therefore built from the same work object.
            Dim SQLMain As New SQLBuilder(s)
            Dim SQL As String = ""
            Dim FilesList As CRCollectionCRObjectIcon = Nothing
            Dim tObj As Object = Nothing
            ' tObj is typed Object, so its members are resolved by late binding at run time. These
            ' include RowsPerTransaction, CacheObj, CommandTimeout, UseStoredProcedures,
            ' StoredProcedureName and DateTimeFormat. The runtime type of s must expose all of
            ' them, or the access fails with MissingMemberException.
            tObj = Convert.ChangeType(s, s.GetType)
            tmpItemData = cs.ItemData("ODPNETClassHeader")
            ' Every block follows the same steps: empty the shared Params, set pf.Parameters to
            ' Nothing, add this block's values, attach Params again and call pf.Replace. As a
            ' result, no placeholder value from an earlier block is offered to a later template.
            Params.Clear()
            pf.Parameters = Nothing
            ' ALIAS here is the trimmed alias with ODPNET appended, while ALIASONLY keeps the
            ' alias as stored. For an alias " EMP " these give "EMPODPNET" and " EMP ". Most later
            ' blocks pass s.Alias untrimmed as ALIAS.
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias.Trim & "ODPNET"))
            Params.Add(New CRParameter("ALIASONLY", s.Alias))
            Params.Add(New CRParameter("DESCRIPTION", s.Name))
            Params.Add(New CRParameter("JOBNAME", JobName))
            pf.Parameters = Params
            ' The class header receives both alias forms, the object name as DESCRIPTION and the
            ' job name.
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Extract File Structure from Selects
            FldItems = ExtractFileStructure(s)
            ' One declaration is emitted per field, in the order ExtractFileStructure returns the
            ' fields, with the VB type taken from MapDataTypeToVB.
            For Each FldItem In FldItems
                Params.Clear()
                pf.Parameters = Nothing
                tmpItemData = cs.ItemData("ODPNETFieldDeclaration")
                Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                Params.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", FldItem.MapDataTypeToVB))
                pf.Parameters = Params
                ReplacedText = pf.Replace(tmpItemData.GetCode())
                CodeBlock.Append(ReplacedText & NewLine)
                'Added to Compiler 4.2.269
                If FldItem.AsExpression Then
                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("ODPNETFieldDeclaration")
                    Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName.Trim & "AsExpression"))
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", "String"))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)
                End If
            Next

            ' The constructor block receives the transaction size, the key-preload flag and the
            ' stored-procedure flag, all passed as text.
            tmpItemData = cs.ItemData("ODPNETClassNew")
            Params.Clear()
            pf.Parameters = Nothing
            ' RowsPerTransaction is converted to text and trimmed, so a value of 500 becomes
            ' "500".
            Params.Add(New CRParameter("NUMTRANSACTIONS", tObj.RowsPerTransaction.ToString.Trim))
            ' PRELOADKEYS is "True" only when the action text, compared in upper case, is
            ' UPDATEORINSERTNEW and the cache is enabled. An UpdateOrInsertNew action with the
            ' cache off gives "False", and so does any other action with the cache on.
            If tObj.GetActionAsString.ToUpper = "UPDATEORINSERTNEW" Then
                If tObj.CacheObj.Enabled = True Then
                    'Pre-Loading Cache IO Key Values - ODP.NET Memory Cache IO
                    Params.Add(New CRParameter("PRELOADKEYS", "True"))
                Else
                    Params.Add(New CRParameter("PRELOADKEYS", "False"))
                End If
            Else
                Params.Add(New CRParameter("PRELOADKEYS", "False"))
            End If

            ' The stored-procedure choice reaches the template as the literal text True or False
            ' rather than as a Boolean value.
            If tObj.UseStoredProcedures = True Then
                Params.Add(New CRParameter("USESTOREDPROCEDURES", "True"))
            Else
                Params.Add(New CRParameter("USESTOREDPROCEDURES", "False"))
            End If
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'DONE
            tmpItemData = cs.ItemData("ODPNETClassInitialize")
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            Params.Add(New CRParameter("JOBNAME", JobName))
            ' The read statement is wrapped in Chr(34) double quotes, so the template receives it
            ' as a quoted string literal.
            Params.Add(New CRParameter("READSQLSTATEMENT", Chr(34) & ExtractReadSQL(s) & Chr(34)))
            Params.Add(New CRParameter("SQLOUTPUTFILE", ExtractSQLOutputFile(s)))
            ' The timeout is converted with CStr and trimmed, so a value of 30 gives "30".
            Params.Add(New CRParameter("CMDTIMEOUT", CStr(tObj.CommandTimeout).Trim))

            ' DATETIMEFORMATNLS comes from DateTimeFormatOracle for the two switch types and from
            ' DateTimeFormatForNLS otherwise. The Else branch casts with CType, so a work object
            ' of any other type raises InvalidCastException here.
            If TypeOf s Is DBSwitchCRObjectIcon Or TypeOf s Is DBSwitcherCRObjectIcon Then
                If TypeOf s Is DBSwitcherCRObjectIcon Then
                    Params.Add(New CRParameter("DATETIMEFORMATNLS", CType(s, DBSwitcherCRObjectIcon).DateTimeFormatOracle))
                End If
                If TypeOf s Is DBSwitchCRObjectIcon Then
                    Params.Add(New CRParameter("DATETIMEFORMATNLS", CType(s, DBSwitchCRObjectIcon).DateTimeFormatOracle))
                End If
            Else
                Params.Add(New CRParameter("DATETIMEFORMATNLS", CType(s, ODPNETCRObjectIcon).DateTimeFormatForNLS))
            End If

            ' CTOCOMMENT is the Visual Basic comment mark when CommandTimeout is zero or negative,
            ' and a single space otherwise. A timeout of 0 gives "'" and a timeout of 60 gives "
            ' ". The same rule is repeated for each later template that takes CTOCOMMENT, so a
            ' change to it must be made in every copy.
            Dim tCTOC As String = ""
            If tObj.CommandTimeout <= 0 Then
                tCTOC = "'"
            Else
                tCTOC = " "
            End If
            Params.Add(New CRParameter("CTOCOMMENT", tCTOC))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'DONE
            Params.Clear()
            pf.Parameters = Nothing
            ' The data-reader block receives the alias, the object name as DESCRIPTION, and the
            ' same timeout and CTOCOMMENT pair as the initialize block.
            tmpItemData = cs.ItemData("ODPNETClassExecuteDataReader")
            'Done - XDoc 4.2.62
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            Params.Add(New CRParameter("DESCRIPTION", s.Name))
            Params.Add(New CRParameter("CMDTIMEOUT", CStr(tObj.CommandTimeout).Trim))
            If tObj.CommandTimeout <= 0 Then
                tCTOC = "'"
            Else
                tCTOC = " "
            End If
            Params.Add(New LanraTor.LanraTor.CRParameter("CTOCOMMENT", tCTOC))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done - XDoc 4.2.62
            Params.Clear()
            pf.Parameters = Nothing
            ' The read-count, cache-statistics and cache-load blocks need only naming values. Each
            ' takes the alias, and the cache load also takes the object name as QUERYNAME.
            tmpItemData = cs.ItemData("ODPNETClassGetReadCount")
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'DONE
            Params.Clear()
            pf.Parameters = Nothing
            tmpItemData = cs.ItemData("ODPNETClassUpdateCacheStatistics")
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'DONE
            Params.Clear()
            pf.Parameters = Nothing
            tmpItemData = cs.ItemData("ODPNETLoadQueryResultsToCacheDb")
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New CRParameter("ALIAS", s.Alias))
            Params.Add(New CRParameter("QUERYNAME", s.Name))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'DONE
            Params.Clear()
            pf.Parameters = Nothing
            ' The pre-read-keys header has no placeholders and is appended as it stands.
            tmpItemData = cs.ItemData("ODPNETClassPreReadKeysHeader")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)
            'Done - XDoc 4.2.18
            'Declare Array for Keys.  Arr for each field.
            FldItems = ExtractFileStructure(s)
            ' Only key fields get a declaration here. A structure with no key fields emits the
            ' header with no declarations, and the later key-only loops likewise emit nothing.
            For Each FldItem In FldItems
                'Create Array For each Key
                If FldItem.IsKey Then
                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("ODPNETClassPreReadKeysDimVars")
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", FldItem.MapDataTypeToVB))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)
                End If
            Next

            'Done - XDoc 4.2.62
            'Begin Read Code
            ' Set the value returned from the Key buildout.
            tmpItemData = cs.ItemData("ODPNETClassPreReadKeysBeginRead")
            Params.Clear()
            pf.Parameters = Nothing
            'Build the Read sql to only include the SQLKeys.

            SQL = ""
            ' The keys-only SELECT begins the READKEYSSQL text. A WHERE clause is appended only
            ' when the cache is enabled and its wizard type is Custom; an Express wizard or a
            ' disabled cache leaves the statement without a filter.
            SQL = SQLMain.BuildSelectSQLStatementKeysOnly()

            'Lookup the Key Values already using the Where Clause Inclusion/Exclusion from the Work Object.
            'ODP.NET Memory Cache IO
            Dim WhereClause As String = ""
            tObj = Nothing
            tObj = Convert.ChangeType(s, s.GetType)
            If tObj.CacheObj.Enabled = True Then
                If tObj.CacheObj.CacheWizardType = CacheWizardTypes.Custom Then
                    WhereClause = tObj.CacheObj.WHEREClause
                    ' A Nothing clause is treated as empty, so the Replace and Trim calls below do
                    ' not fail.
                    If WhereClause Is Nothing Then
                        WhereClause = ""
                    End If

                    'Remove Line Feeds
                    WhereClause = WhereClause.Replace(vbNewLine, " ")
                    ' This runs after the CRLF replacement above, so a Windows line break becomes
                    ' one space rather than two. A lone carriage return stays in the text.
                    WhereClause = WhereClause.Replace(vbLf, " ")

                    ' Trim and ToUpper are used only for the test. A clause "  where STATUS = 'A'"
                    ' is appended after one space exactly as stored, while "STATUS = 'A'" gets "
                    ' WHERE " put in front of it.
                    If WhereClause.Trim.ToUpper.StartsWith("WHERE") Then
                        SQL = SQL & " " & WhereClause
                    Else
                        SQL = SQL & " WHERE " & WhereClause
                    End If
                End If
            End If

            Params.Add(New LanraTor.LanraTor.CRParameter("READKEYSSQL", SQL))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done - XDoc 4.2.62
            Params.Clear()
            pf.Parameters = Nothing
            FldItems = ExtractFileStructure(s)
            ' FieldIndex counts key fields only, so COLUMNORDINAL is a position among the keys.
            ' For fields NAME, ID (key), CITY, CODE (key), ID gets ordinal 0 and CODE gets ordinal
            ' 1, which fits the keys-only statement passed as READKEYSSQL.
            FieldIndex = 0
            For Each FldItem In FldItems
                'Done
                If FldItem.IsKey Then
                    'Get Values from Results
                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("ODPNETClassPreReadKeysGetFields")
                    Params.Add(New LanraTor.LanraTor.CRParameter("COLUMNORDINAL", CStr(FieldIndex).Trim))
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                    Params.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", FldItem.MapDataTypeToDefaultValue))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)

                    ' A DateTime key gets an extra formatting block only when the object has a
                    ' non-blank DateTimeFormat. The nested Ifs check for Nothing before calling
                    ' Trim. DATETIMEFORMAT is added to the Params that already hold this key's
                    ' values.
                    If FldItem.Datatype = "DateTime" Then
                        If Not s Is Nothing Then
                            If Not tObj.DateTimeFormat Is Nothing Then
                                If tObj.DateTimeFormat.Trim <> "" Then
                                    tmpItemData = cs.ItemData("ODPNETClassPreReadKeysFormatDates")
                                    Params.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", tObj.DateTimeFormat))
                                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                                    CodeBlock.Append(ReplacedText & NewLine)
                                End If
                            End If
                        End If
                    End If
                    ' The counter advances only inside the key branch, so non-key fields never use
                    ' up an ordinal.
                    FieldIndex = FieldIndex + 1
                End If
            Next

            'Done - XDoc 4.2.64
            Params.Clear()
            pf.Parameters = Nothing
            'End Read Code
            tmpItemData = cs.ItemData("ODPNETClassPreReadKeysFooter")
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            FldItems = ExtractFileStructure(s)
            SQL = ""
            ' tFirstTime suppresses the separator before the first key, so the built expression
            ' never starts with vbNullChar.
            Dim tFirstTime As Boolean = True
            ' Builds a Visual Basic expression that joins all key variables into one string key.
            ' DateTime keys are upper-cased, String keys are used as they are, and any other type
            ' goes through CStr. Keys ID (Integer) and CODE (String) give "CStr(v_ID) + vbNullChar
            ' + v_CODE"; the parts are joined with a vbNullChar separator.
            For Each FldItem In FldItems
                If FldItem.IsKey Then
                    If tFirstTime Then
                        tFirstTime = False
                    Else
                        SQL &= " + vbNullChar + "
                    End If
                    ' The DateTime test reads the declared Datatype text and comes before the
                    ' String test. A DateTime key therefore takes the ToUpper branch whatever
                    ' MapDataTypeToVB returns for it.
                    If FldItem.Datatype = "DateTime" Then
                        SQL &= "v_" & FldItem.AliasColumnName.Trim & ".ToUpper()"
                    Else
                        If FldItem.MapDataTypeToVB = "String" Then
                            SQL &= "v_" & FldItem.AliasColumnName.Trim
                        Else
                            SQL &= "CStr(v_" & FldItem.AliasColumnName.Trim & ")"
                        End If
                    End If
                End If
            Next

            If SQL Is Nothing Then
                SQL = ""
            End If

            ' With no key fields the expression is empty, and the placeholder gets """""" instead.
            ' In this source that is the two-character text "", which is an empty string literal
            ' in the generated code, so a keyless object produces a constant empty key.
            If SQL.Trim = "" Then
                Params.Add(New LanraTor.LanraTor.CRParameter("BUILDKEYSCODE", """"""))
            Else
                Params.Add(New LanraTor.LanraTor.CRParameter("BUILDKEYSCODE", SQL))
            End If

            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'USE CACHE
            'Done - XDoc 4.2.62
            'Done
            Params.Clear()
            pf.Parameters = Nothing

            tmpItemData = cs.ItemData("ODPNETClassUseCacheHeader")
            'Done
            Params.Clear()
            pf.Parameters = Nothing
            ' The use-cache header takes the trimmed alias plus ODPNET as ALIAS and the trimmed
            ' alias alone as ALIASONLY. The class header, by contrast, leaves ALIASONLY untrimmed.
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias.Trim() & "ODPNET"))
            Params.Add(New CRParameter("ALIASONLY", s.Alias.Trim))

            FilesList = New CRCollectionCRObjectIcon
            Dim FieldsToFilter As New CRCollectionCRObjectIcon

            tObj = Nothing
            tObj = Convert.ChangeType(s, s.GetType)
            Dim UseCacheCode As String = ""

            ' FUNCCODE depends on the cache settings. A disabled cache gives a fixed Return False
            ' line and an enabled Express wizard gives a fixed Return True line; only an enabled
            ' Custom wizard uses the stored UseCacheCode. The trailing comment text inside the
            ' fixed strings is copied into the generated source.
            If tObj.CacheObj.Enabled = True Then
                If tObj.CacheObj.CacheWizardType = CacheWizardTypes.Custom Then
                    ' The custom code has its CRLF pairs reduced to line feeds before
                    ' RefactorDataTypes sees it. s is the only entry in FilesList, and
                    ' FieldsToFilter is passed empty.
                    UseCacheCode = tObj.CacheObj.UseCacheCode.Replace(vbNewLine, vbLf)
                    FilesList.Add(s)
                    UseCacheCode = RefactorDataTypes(UseCacheCode, FilesList, FieldsToFilter)
                Else
                    'Express Rules Embedded in the IO
                    UseCacheCode = "Return True      'Wizard Type = Express"
                End If
            Else
                UseCacheCode = "Return False    'No Cache, Enabled = False"
            End If

            Params.Add(New CRParameter("FUNCCODE", UseCacheCode))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done
            Params.Clear()
            pf.Parameters = Nothing
            tmpItemData = cs.ItemData("ODPNETClassUseCacheFooter")
            'Done
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done
            Params.Clear()
            pf.Parameters = Nothing
            tmpItemData = cs.ItemData("ODPNETClassBuildStoredProcedures")
            'Done
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New CRParameter("ALIAS", s.Alias))
            Params.Add(New CRParameter("CMDTIMEOUT", CStr(tObj.CommandTimeout).Trim))
            ' Stored-procedure code is built from StoredProcedureName only when
            ' UseStoredProcedures is True; otherwise STOREDPROCEDURECODE is empty. This block
            ' passes CMDTIMEOUT without CTOCOMMENT.
            If tObj.UseStoredProcedures = True Then
                SQL = SQLMain.BuildODPNETProcedure(tObj.StoredProcedureName)
            Else
                SQL = ""
            End If
            Params.Add(New CRParameter("STOREDPROCEDURECODE", SQL))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done - XDoc 4.2.62
            Params.Clear()
            pf.Parameters = Nothing
            tmpItemData = cs.ItemData("ODPNETClassCleanup")
            'Done - XDoc 4.2.62
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done
            Params.Clear()
            pf.Parameters = Nothing
            tmpItemData = cs.ItemData("ODPNETClassSetReadKeyHeader")
            ' The SetReadKey header does not go through pf.Replace. Its raw template text is
            ' trimmed of a trailing line break and then extended with one parameter per key field.
            ' The two lines below strip a line feed and then a carriage return, in that order, so
            ' a CRLF ending is fully removed and the parameter list continues on the header's own
            ' line. Both lines read the last character, so the template must not be empty and must
            ' not become empty after the first strip.
            ReplacedText = tmpItemData.GetCode
            'Remove Trailing new line char
            If ReplacedText.Chars(ReplacedText.Length - 1) = vbLf Then ReplacedText = ReplacedText.Substring(0, ReplacedText.Length - 1)
            If ReplacedText.Chars(ReplacedText.Length - 1) = Chr(13) Then ReplacedText = ReplacedText.Substring(0, ReplacedText.Length - 1)
            'Add Key Fields
            FldItems = ExtractFileStructure(s)
            FieldIndex = 0
            For Each FldItem In FldItems
                If FldItem.IsKey Then
                    ' FieldIndex here only decides whether a comma is needed. It is zero before
                    ' the first key, so the parameters come out comma-separated with no leading
                    ' comma.
                    If FieldIndex > 0 Then
                        ReplacedText &= ","
                    End If
                    ReplacedText &= "ByVal v_" & FldItem.AliasColumnName & " As Object"
                    FieldIndex = FieldIndex + 1
                End If
            Next
            ' Keys ID and CODE on alias EMP yield "ByVal v_ID As Object,ByVal v_CODE As Object)
            ' Implements myIObjectLayer_EMP.SetReadKey". The v_ prefix is the same one the
            ' BUILDKEYSCODE expression uses.
            ReplacedText &= ") Implements myIObjectLayer_" & s.Alias.Trim & ".SetReadKey"
            CodeBlock.Append(ReplacedText & NewLine)
            'Done
            tmpItemData = cs.ItemData("ODPNETClassSetReadKeyFooter")
            Params.Clear()
            pf.Parameters = Nothing
            ' The read SQL is used twice: quoted as READSQLSTATEMENT, and unquoted as the input to
            ' BuildReferenceTableSQLKeys. ReplacedText briefly holds the unquoted text so that SQL
            ' can be reused for the builder's result.
            SQL = ExtractReadSQL(s)
            Params.Add(New CRParameter("READSQLSTATEMENT", Chr(34) & SQL & Chr(34)))
            ReplacedText = SQL
            SQL = ""
            SQL = SQLMain.BuildReferenceTableSQLKeys(ReplacedText, False)
            Params.Add(New CRParameter("REFSQLSTATEMENT", SQL))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'SET WRITE KEY
            'Done
            Params.Clear()
            pf.Parameters = Nothing
            tmpItemData = cs.ItemData("ODPNETClassSetWriteKeyHeader")
            'Done
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done
            Params.Clear()
            pf.Parameters = Nothing
            ' Every statement variant below is built whatever action is selected. They are the
            ' clear delete, plain and bound update, delete-on-key-match, bound insert, bound
            ' delete, the stored-procedure call and the count; this method does not choose among
            ' them.
            tmpItemData = cs.ItemData("ODPNETClassSetWriteKeyFooter")

            'Create Delete Statement if User selects the DeleteOnKeyMatch Action
            'Done
            Params.Clear()
            pf.Parameters = Nothing
            SQL = SQLMain.BuildDeleteSQLStatement()
            Params.Add(New CRParameter("CLEARDELETESQL", SQL))

            'Create Update Statement (Code) if User selects the DeleteInsertOnKeyMatch/UpdateInsertOnKeyMatch Action
            'DONE
            SQL = SQLMain.BuildVariableBasedUpdateSQLStatement(False)
            Params.Add(New CRParameter("UPDATESQL", SQL))

            'Create Update Statement (Code) if User selects the DeleteInsertOnKeyMatch/UpdateInsertOnKeyMatch Action - With Stored Procedures.
            'DONE
            SQL = SQLMain.BuildODPNETProcedureCall(tObj.StoredProcedureName)
            ' SPUPDATESQL is built from StoredProcedureName even when UseStoredProcedures is
            ' False, unlike STOREDPROCEDURECODE above.
            Params.Add(New CRParameter("SPUPDATESQL", SQL))

            'Create Delete (Code) if User selects the DeleteOnKeyMatch Action
            'Done
            SQL = SQLMain.BuildDeleteOnKeyMatchSQLStatement(False)
            Params.Add(New CRParameter("DELETEONKEYMATCHSQL", SQL))

            'Create Variable Based Insert if User selects the UpdateOnKeyMatch/UpdateInsertOnKeyMatch
            'Done
            SQL = SQLMain.BuildVariableBasedInsertSQLStatement(True, False)
            Params.Add(New CRParameter("BOUNDINSERTSQL", SQL))

            'Create Variable Based Update if User selects the UpdateOnKeyMatch/UpdateInsertOnKeyMatch
            'Done
            SQL = SQLMain.BuildVariableBasedUpdateSQLStatement(True)
            ' The plain and bound variants come from the same builders and differ only in the
            ' Boolean argument. UPDATESQL passes False and BOUNDUPDATESQL passes True;
            ' DELETEONKEYMATCHSQL passes False and BOUNDDELETESQL passes True.
            Params.Add(New CRParameter("BOUNDUPDATESQL", SQL))

            'Create Variable Based Delete if User selects the DeleteOnKeyMatch
            'Done
            SQL = SQLMain.BuildDeleteOnKeyMatchSQLStatement(True)
            Params.Add(New CRParameter("BOUNDDELETESQL", SQL))

            'Create Get Count Statement
            'DONE
            SQL = SQLMain.BuildGetCountSQLStatement(False)
            Params.Add(New CRParameter("GETCOUNTSQL", SQL))

            'Done
            FldItems = ExtractFileStructure(s)
            ' This loop must stay in step with the BUILDKEYSCODE loop: same key order, same
            ' conversions, with m_X.Value in place of v_X. Only then do both produce the same text
            ' for the same key values. Keys ID (Integer) and CODE (String) give "CStr(m_ID.Value)
            ' + vbNullChar + m_CODE.Value".
            SQL = ""
            ' tFirstTime is reset because the BUILDKEYSCODE loop left it False. Without the reset,
            ' the first key here would be preceded by a vbNullChar separator.
            tFirstTime = True
            For Each FldItem In FldItems
                If FldItem.IsKey Then
                    If tFirstTime Then
                        tFirstTime = False
                    Else
                        SQL &= " + vbNullChar + "
                    End If
                    If FldItem.Datatype = "DateTime" Then
                        SQL &= "m_" & FldItem.AliasColumnName.Trim & ".Value.ToUpper"
                    Else
                        If FldItem.MapDataTypeToVB = "String" Then
                            SQL &= "m_" & FldItem.AliasColumnName.Trim & ".Value"
                        Else
                            SQL &= "CStr(m_" & FldItem.AliasColumnName.Trim & ".Value)"
                        End If
                    End If
                End If
            Next

            If SQL Is Nothing Then
                SQL = ""
            End If

            ' This uses the same empty-key fallback as BUILDKEYSCODE. With no key fields,
            ' SETCURRENTKEY also gets the empty-literal text, so both key expressions stay equal
            ' for a keyless object.
            If SQL.Trim = "" Then
                Params.Add(New CRParameter("SETCURRENTKEY", """"""))
            Else
                Params.Add(New CRParameter("SETCURRENTKEY", SQL))
            End If

            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'CLEAR FUNCTION
            'Done
            Params.Clear()
            pf.Parameters = Nothing
            ' The clear-function block receives the alias and the timeout and CTOCOMMENT pair.
            tmpItemData = cs.ItemData("ODPNETClassClearFunction")
            'Done
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New CRParameter("ALIAS", s.Alias))
            Params.Add(New CRParameter("CMDTIMEOUT", CStr(tObj.CommandTimeout).Trim))
            If tObj.CommandTimeout <= 0 Then
                tCTOC = "'"
            Else
                tCTOC = " "
            End If
            Params.Add(New LanraTor.LanraTor.CRParameter("CTOCOMMENT", tCTOC))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done
            Params.Clear()
            pf.Parameters = Nothing
            tmpItemData = cs.ItemData("ODPNETClassCreateTable")
            Params.Clear()
            pf.Parameters = Nothing
            SQL = ""
            ' The create-table block receives the drop statement and the create statement. It also
            ' gets, as RUNDROPSQL, the text returned by ExtractDropTableBoolean, plus the alias
            ' and the timeout pair.
            SQL = ExtractDropTableStatement(s)
            Params.Add(New CRParameter("DROPTABLESQL", SQL))
            SQL = ""
            SQL = ExtractCreateTableStatement(s)
            Params.Add(New CRParameter("CREATETABLESQL", SQL))
            ReplacedText = ""
            ReplacedText = ExtractDropTableBoolean(s)
            Params.Add(New CRParameter("RUNDROPSQL", ReplacedText))
            Params.Add(New CRParameter("ALIAS", s.Alias))
            Params.Add(New CRParameter("CMDTIMEOUT", CStr(tObj.CommandTimeout).Trim))

            If tObj.CommandTimeout <= 0 Then
                tCTOC = "'"
            Else
                tCTOC = " "
            End If

            Params.Add(New LanraTor.LanraTor.CRParameter("CTOCOMMENT", tCTOC))
            pf.Parameters = Params
            ReplacedText = ""
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done
            Params.Clear()
            pf.Parameters = Nothing
            ' The same PrePostDML template is filled twice to produce two functions. The first
            ' pass uses PreDML, Pre and the pre-DML SQL, and the second uses PostDML, Post and the
            ' post-DML SQL; the two blocks differ in no other value.
            tmpItemData = cs.ItemData("ODPNETClassPrePostDMLFunction")
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New CRParameter("FUNCNAME", "PreDML"))
            SQL = ""
            SQL = ExtractPreDMLSQL(s)
            Params.Add(New CRParameter("PREPOSTSQLSTATEMENT", SQL))
            Params.Add(New CRParameter("TYPE", "Pre"))
            Params.Add(New CRParameter("ALIAS", s.Alias))
            Params.Add(New CRParameter("CMDTIMEOUT", CStr(tObj.CommandTimeout).Trim))

            If tObj.CommandTimeout <= 0 Then
                tCTOC = "'"
            Else
                tCTOC = " "
            End If

            Params.Add(New LanraTor.LanraTor.CRParameter("CTOCOMMENT", tCTOC))

            pf.Parameters = Params
            ReplacedText = ""
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done
            Params.Clear()

            pf.Parameters = Nothing
            tmpItemData = cs.ItemData("ODPNETClassPrePostDMLFunction")
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New CRParameter("FUNCNAME", "PostDML"))
            SQL = ""
            SQL = ExtractPostDMLSQL(s)
            Params.Add(New CRParameter("PREPOSTSQLSTATEMENT", SQL))
            Params.Add(New CRParameter("TYPE", "Post"))
            Params.Add(New CRParameter("ALIAS", s.Alias))
            Params.Add(New CRParameter("CMDTIMEOUT", CStr(tObj.CommandTimeout).Trim))

            If tObj.CommandTimeout <= 0 Then
                tCTOC = "'"
            Else
                tCTOC = " "
            End If

            Params.Add(New LanraTor.LanraTor.CRParameter("CTOCOMMENT", tCTOC))
            pf.Parameters = Params
            ReplacedText = ""
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done 
            Params.Clear()
            pf.Parameters = Nothing
            tmpItemData = cs.ItemData("ODPNETClassGenericFunctionsProperties")
            'Done 
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            ' DATETIMEFORMAT is the stored format when it is set and not blank, and empty
            ' otherwise. A format of "   " is passed as "", while a non-blank format is passed
            ' untrimmed.
            Dim DateTimeFormat As String = ""
            tObj = Nothing
            tObj = Convert.ChangeType(s, s.GetType)
            If Not tObj.DateTimeFormat Is Nothing Then
                If tObj.DateTimeFormat.Trim <> "" Then
                    DateTimeFormat = tObj.DateTimeFormat
                End If
            End If
            Params.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", DateTimeFormat))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Add the FieldName Property Get's to the Class.
            Params.Clear()
            pf.Parameters = Nothing
            FldItems = ExtractFileStructure(s)
            ' One property is emitted per field. AsExpression fields get an extra String property
            ' with the AsExpression suffix, matching the declarations at the top of the class.
            For Each FldItem In FldItems
                Params.Clear()
                pf.Parameters = Nothing
                tmpItemData = cs.ItemData("DALClassFieldProperties")
                Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
                Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                Params.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", FldItem.MapDataTypeToVB))
                pf.Parameters = Params
                ReplacedText = pf.Replace(tmpItemData.GetCode())
                CodeBlock.Append(ReplacedText & NewLine)
                If FldItem.AsExpression Then
                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("DALClassFieldProperties")
                    Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName.Trim & "AsExpression"))
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", "String"))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)
                End If
            Next
            'Done - BeginRead() Function.  Set all doVariable = nothing before any reads are performed.
            tmpItemData = cs.ItemData("ODPNETClassReadHeader")
            ' The read section is built in order: the header, then one GenericFieldInitialize
            ' block per field with INITVAL from MapDataTypeToDefaultValue, then the fixed
            ' BeginRead text. All the initialization blocks come before any field-reading code.
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done - XDoc 4.2.62
            Params.Clear()
            pf.Parameters = Nothing
            FldItems = ExtractFileStructure(s)
            For Each FldItem In FldItems
                Params.Clear()
                pf.Parameters = Nothing
                tmpItemData = cs.ItemData("GenericFieldInitialize")
                Params.Add(New CRParameter("FLDNAME", FldItem.AliasColumnName))
                Params.Add(New CRParameter("INITVAL", FldItem.MapDataTypeToDefaultValue))
                pf.Parameters = Params
                ReplacedText = pf.Replace(tmpItemData.GetCode())
                CodeBlock.Append(ReplacedText & NewLine)
            Next
            'Done - XDoc 4.2.62
            Params.Clear()
            pf.Parameters = Nothing
            'Begin Read Code
            tmpItemData = cs.ItemData("ODPNETClassBeginRead")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)
            'Done - XDoc 4.2.62
            FldItems = ExtractFileStructure(s)
            For Each FldItem In FldItems
                Params.Clear()
                pf.Parameters = Nothing
                tmpItemData = cs.ItemData("ODPNETClassGetFieldCode")
                ' COLUMNORDINAL here comes from looking up the alias in the field collection
                ' rather than from a counter. So every field is numbered, whereas the
                ' pre-read-keys loop numbers key fields only.
                Params.Add(New CRParameter("COLUMNORDINAL", CStr(FldItems.IndexOf(FldItem.AliasColumnName))))
                Params.Add(New CRParameter("FLDNAME", FldItem.AliasColumnName))
                Params.Add(New CRParameter("DEFAULTTO", FldItem.MapDataTypeToDefaultValue))
                pf.Parameters = Params
                ReplacedText = pf.Replace(tmpItemData.GetCode())
                CodeBlock.Append(ReplacedText & NewLine)

                ' This applies the same non-blank DateTimeFormat rule as the key loop. A DateTime
                ' field gets the GenericDateTimeFormat block only when a format is set, and the
                ' value is added to the Params already holding this field's values.
                If FldItem.Datatype = "DateTime" Then
                    If Not tObj Is Nothing Then
                        If Not tObj.DateTimeFormat Is Nothing Then
                            If tObj.DateTimeFormat.Trim <> "" Then
                                tmpItemData = cs.ItemData("GenericDateTimeFormat")
                                Params.Add(New CRParameter("DATETIMEFORMAT", tObj.DateTimeFormat))
                                ReplacedText = pf.Replace(tmpItemData.GetCode())
                                CodeBlock.Append(ReplacedText & NewLine)
                            End If
                        End If
                    End If
                End If
            Next

            'Done - XDoc 4.2.64
            Params.Clear()
            pf.Parameters = Nothing
            'End Read Code
            tmpItemData = cs.ItemData("ODPNETClassReadFooter")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.64
            tmpItemData = cs.ItemData("ODPNETClassReadReferenceHeader")
            ' The reference-read section repeats the read section's layout. It has a header,
            ' per-field initialization, and a BeginReadReference block that also takes the timeout
            ' pair. Then come per-field read code using the same ordinal lookup and date rule, and
            ' finally a footer.
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done - XDoc 4.2.64
            Params.Clear()
            pf.Parameters = Nothing
            FldItems = ExtractFileStructure(s)
            For Each FldItem In FldItems
                Params.Clear()
                pf.Parameters = Nothing
                tmpItemData = cs.ItemData("GenericFieldInitialize")
                Params.Add(New CRParameter("FLDNAME", FldItem.AliasColumnName))
                Params.Add(New CRParameter("INITVAL", FldItem.MapDataTypeToDefaultValue))
                pf.Parameters = Params
                ReplacedText = pf.Replace(tmpItemData.GetCode())
                CodeBlock.Append(ReplacedText & NewLine)
            Next
            'Done - XDoc 4.2.64
            Params.Clear()
            pf.Parameters = Nothing
            'Begin Read Code
            tmpItemData = cs.ItemData("ODPNETClassBeginReadReference")
            'Done
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", CStr(tObj.CommandTimeout).Trim))

            If tObj.CommandTimeout <= 0 Then
                tCTOC = "'"
            Else
                tCTOC = " "
            End If

            Params.Add(New LanraTor.LanraTor.CRParameter("CTOCOMMENT", tCTOC))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done - XDoc 4.2.64
            Params.Clear()
            pf.Parameters = Nothing
            FldItems = ExtractFileStructure(s)
            For Each FldItem In FldItems
                Params.Clear()
                pf.Parameters = Nothing
                tmpItemData = cs.ItemData("ODPNETClassGetFieldCode")
                Params.Add(New CRParameter("COLUMNORDINAL", CStr(FldItems.IndexOf(FldItem.AliasColumnName))))
                Params.Add(New CRParameter("FLDNAME", FldItem.AliasColumnName))
                Params.Add(New CRParameter("DEFAULTTO", FldItem.MapDataTypeToDefaultValue))
                pf.Parameters = Params
                ReplacedText = pf.Replace(tmpItemData.GetCode())
                CodeBlock.Append(ReplacedText & NewLine)

                If FldItem.Datatype = "DateTime" Then
                    If Not tObj.DateTimeFormat Is Nothing Then
                        If tObj.DateTimeFormat.Trim <> "" Then
                            tmpItemData = cs.ItemData("GenericDateTimeFormat")
                            Params.Add(New CRParameter("DATETIMEFORMAT", tObj.DateTimeFormat))
                            ReplacedText = pf.Replace(tmpItemData.GetCode())
                            CodeBlock.Append(ReplacedText & NewLine)
                        End If
                    End If
                End If
            Next

            'Done - XDoc 4.2.64
            Params.Clear()
            pf.Parameters = Nothing
            'End Read Code
            tmpItemData = cs.ItemData("ODPNETClassReadReferenceFooter")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.64
            tmpItemData = cs.ItemData("ODPNETClassWriteHeader")
            Params.Clear()
            pf.Parameters = Nothing
            ' The write header gets the insert statement from BuildVariableBasedInsertSQLStatement
            ' with False, False. This is a different argument pair from the one used for
            ' BOUNDINSERTSQL, which passes True, False.
            SQL = SQLMain.BuildVariableBasedInsertSQLStatement(False, False)
            Params.Add(New CRParameter("INSERTSQL", SQL))
            Params.Add(New CRParameter("CMDTIMEOUT", CStr(tObj.CommandTimeout).Trim))
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            If tObj.CommandTimeout <= 0 Then
                tCTOC = "'"
            Else
                tCTOC = " "
            End If
            Params.Add(New LanraTor.LanraTor.CRParameter("CTOCOMMENT", tCTOC))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'XDoc - 4.2.97 
            'Done - XDoc 4.2.100
            Params.Clear()
            pf.Parameters = Nothing
            ' The batch-handler section runs from this header to the BatchHandlerClassFooter block
            ' further down. The ODPNETClassEndClass block is appended only after that footer. This
            ' header and the constructor block both take the trimmed alias plus ODPNET.
            tmpItemData = cs.ItemData("ODPNETClassBatchHandlerClassHeader")
            'Done - XDoc 4.2.100
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias.Trim() & "ODPNET"))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done - XDoc 4.2.100
            Params.Clear()
            pf.Parameters = Nothing
            FldItems = ExtractFileStructure(s)
            ' One declaration per field, passing only the field name; unlike the field
            ' declarations at the top, no type is supplied.
            For Each FldItem In FldItems
                Params.Clear()
                pf.Parameters = Nothing
                tmpItemData = cs.ItemData("ODPNETClassBatchHandlerFieldDeclares")
                Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                pf.Parameters = Params
                ReplacedText = pf.Replace(tmpItemData.GetCode())
                CodeBlock.Append(ReplacedText & NewLine)
            Next

            tmpItemData = cs.ItemData("ODPNETClassBatchHandlerNewProps")
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias.Trim() & "ODPNET"))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done - XDoc 4.2.100
            Params.Clear()
            pf.Parameters = Nothing
            ' Array initialization consists of a fixed header, one block per field, and a fixed
            ' footer.
            tmpItemData = cs.ItemData("ODPNETClassInitializeArraysHeader")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done 4.2.100
            Params.Clear()
            ' Here pf.Parameters is attached to the emptied Params rather than set to Nothing.
            ' Each loop pass below sets it again before calling Replace.
            pf.Parameters = Params
            FldItems = ExtractFileStructure(s)
            For Each FldItem In FldItems
                Params.Clear()
                pf.Parameters = Nothing
                tmpItemData = cs.ItemData("ODPNETClassInitializeArrays")
                Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                pf.Parameters = Params
                ReplacedText = pf.Replace(tmpItemData.GetCode())
                CodeBlock.Append(ReplacedText & NewLine)
            Next
            tmpItemData = cs.ItemData("ODPNETClassInitializeArraysFooter")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            ' Params is left empty and attached. The blocks that follow, up to the batch execute
            ' header, are appended without going through pf.Replace.
            Params.Clear()
            pf.Parameters = Params

            'Done - XDoc 4.2.100
            'Add the SQL Batching Handler
            tmpItemData = cs.ItemData("ODPNETClassSQLBatchingHandler")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.101
            tmpItemData = cs.ItemData("ODPNETClassSetArrayElementsHeader")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.101
            FldItems = ExtractFileStructure(s)
            ' Nothing is replaced by an empty string on every pass because the condition uses And,
            ' which evaluates both sides, so Trim runs even for non-DateTime fields. DateTime
            ' fields with a non-blank format get the date setter block. Every other field gets the
            ' plain setter, including DateTime fields when no format is set.
            For Each FldItem In FldItems
                If tObj.DateTimeFormat Is Nothing Then tObj.DateTimeFormat = ""
                If FldItem.Datatype = "DateTime" And tObj.DateTimeFormat.Trim <> "" Then
                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("ODPNETClassSetArrayElementsDates")
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                    Params.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", tObj.DateTimeFormat))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)
                Else
                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("ODPNETClassSetArrayElements")
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)
                End If
            Next

            'Done - XDoc 4.2.101
            tmpItemData = cs.ItemData("ODPNETClassSetArrayElementsFooter")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.100
            tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteHeader")
            ' The batch execute header takes only the timeout pair, following the same CTOCOMMENT
            ' rule as the other blocks.
            Params.Clear()
            pf.Parameters = Nothing
            Params.Add(New LanraTor.LanraTor.CRParameter("CMDTIMEOUT", CStr(tObj.CommandTimeout).Trim))
            If tObj.CommandTimeout <= 0 Then
                tCTOC = "'"
            Else
                tCTOC = " "
            End If
            Params.Add(New LanraTor.LanraTor.CRParameter("CTOCOMMENT", tCTOC))
            pf.Parameters = Params
            ReplacedText = pf.Replace(tmpItemData.GetCode())
            CodeBlock.Append(ReplacedText & NewLine)

            'Done - XDoc 4.2.100
            Params.Clear()
            pf.Parameters = Nothing
            FldItems = ExtractFileStructure(s)
            ' Every field gets a parameter declaration, whether or not it is written. Creation and
            ' disposal below are limited to ShouldWrite fields and keys.
            For Each FldItem In FldItems
                Params.Clear()
                pf.Parameters = Nothing
                tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteDimParams")
                Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                pf.Parameters = Params
                ReplacedText = pf.Replace(tmpItemData.GetCode())
                CodeBlock.Append(ReplacedText & NewLine)

                ' Each key field gets two more declarations, named with ISNULL and with KEY
                ' appended. A key ID yields ID, IDISNULL and IDKEY.
                If FldItem.IsKey Then
                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteDimParams")
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName.Trim & "ISNULL"))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)

                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteDimParams")
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName.Trim & "KEY"))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)
                End If
            Next

            FldItems = ExtractFileStructure(s)
            Is_DeleteOnKeyMatch = False

            ' Is_DeleteOnKeyMatch is read from the Action of whichever of the three types s is.
            ' Each is compared with that type's own DeleteOnKeyMatch member, and the final Else
            ' casts to ODPNETCRObjectIcon.
            If TypeOf s Is DBSwitchCRObjectIcon Then
                If CType(s, DBSwitchCRObjectIcon).Action = DBSwitchCRObjectIcon.DBSwitchActions.DeleteOnKeyMatch Then
                    Is_DeleteOnKeyMatch = True
                End If
            ElseIf TypeOf s Is DBSwitcherCRObjectIcon Then
                If CType(s, DBSwitcherCRObjectIcon).Action = DBSwitcherCRObjectIcon.DBSwitcherActions.DeleteOnKeyMatch Then
                    Is_DeleteOnKeyMatch = True
                End If
            Else
                If CType(s, ODPNETCRObjectIcon).Action = ODPNETCRObjectIcon.ODPNETActions.DeleteOnKeyMatch Then
                    Is_DeleteOnKeyMatch = True
                End If
            End If

            ' For a delete-on-key-match action, no parameter is created for written fields, only
            ' the key parameters between the IF and ENDIF blocks. For every other action, each
            ' field with ShouldWrite gets one parameter, typed by MapDataTypeToOracleODPNET.
            If Is_DeleteOnKeyMatch = False Then
                For Each FldItem In FldItems
                    If FldItem.ShouldWrite Then
                        Params.Clear()
                        pf.Parameters = Nothing
                        tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteCreateParams")
                        Params.Add(New LanraTor.LanraTor.CRParameter("ARRAYFLDNAME", FldItem.AliasColumnName))
                        Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                        Params.Add(New LanraTor.LanraTor.CRParameter("ORACLEFIELDTYPE", FldItem.MapDataTypeToOracleODPNET))
                        pf.Parameters = Params
                        ReplacedText = pf.Replace(tmpItemData.GetCode())
                        CodeBlock.Append(ReplacedText & NewLine)
                    End If
                Next
            End If
            ' The KeyParamsIF and KeyParamsENDIF blocks have no placeholders and enclose the key
            ' parameter creation. The same pair encloses the key disposal further down.
            tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteKeyParamsIF")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.101
            FldItems = ExtractFileStructure(s)
            For Each FldItem In FldItems
                If FldItem.IsKey Then
                    Params.Clear()
                    pf.Parameters = Nothing
                    ' Both extra key parameters take the plain alias as ARRAYFLDNAME and the key's
                    ' Oracle type; only their names differ. For a key ID, both IDISNULL and IDKEY
                    ' get ID as ARRAYFLDNAME.
                    tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteCreateParams")
                    Params.Add(New LanraTor.LanraTor.CRParameter("ARRAYFLDNAME", FldItem.AliasColumnName))
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName.Trim & "ISNULL"))
                    Params.Add(New LanraTor.LanraTor.CRParameter("ORACLEFIELDTYPE", FldItem.MapDataTypeToOracleODPNET))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)

                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteCreateParams")
                    Params.Add(New LanraTor.LanraTor.CRParameter("ARRAYFLDNAME", FldItem.AliasColumnName))
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName.Trim & "KEY"))
                    Params.Add(New LanraTor.LanraTor.CRParameter("ORACLEFIELDTYPE", FldItem.MapDataTypeToOracleODPNET))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)
                End If
            Next
            tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteKeyParamsENDIF")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done 4.2.100
            tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecute")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.101
            FldItems = ExtractFileStructure(s)
            ' Disposal follows the same order as creation. ShouldWrite fields come first, then the
            ' ISNULL and KEY names of each key field inside the IF and ENDIF pair.
            For Each FldItem In FldItems
                If FldItem.ShouldWrite Then
                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteDisposeParams")
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)
                End If
            Next
            tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteKeyParamsIF")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.101
            FldItems = ExtractFileStructure(s)
            For Each FldItem In FldItems
                If FldItem.IsKey Then
                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteDisposeParams")
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName.Trim & "ISNULL"))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)

                    Params.Clear()
                    pf.Parameters = Nothing
                    tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteDisposeParams")
                    Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName.Trim & "KEY"))
                    pf.Parameters = Params
                    ReplacedText = pf.Replace(tmpItemData.GetCode())
                    CodeBlock.Append(ReplacedText & NewLine)
                End If
            Next

            tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteKeyParamsENDIF")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.100
            tmpItemData = cs.ItemData("ODPNETClassSQLBatchExecuteFooter")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.100
            tmpItemData = cs.ItemData("ODPNETClassReInitArrayElementsHeader")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.101
            FldItems = ExtractFileStructure(s)
            ' Re-initialization covers every field, not only the written ones.
            For Each FldItem In FldItems
                Params.Clear()
                pf.Parameters = Nothing
                tmpItemData = cs.ItemData("ODPNETClassReInitArrayElements")
                Params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", FldItem.AliasColumnName))
                pf.Parameters = Params
                ReplacedText = pf.Replace(tmpItemData.GetCode())
                CodeBlock.Append(ReplacedText & NewLine)
            Next

            'Done - XDoc 4.2.101
            tmpItemData = cs.ItemData("ODPNETClassReInitArrayElementsFooter")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'Done - XDoc 4.2.100
            tmpItemData = cs.ItemData("ODPNETClassBatchHandlerClassFooter")
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)

            'CLOSE ODP.NET CLASS

            'Done
            tmpItemData = cs.ItemData("ODPNETClassEndClass")
            ' The end-class block is appended last, after the batch-handler footer.
            CodeBlock.Append(tmpItemData.GetCode() & NewLine)


            ' Assigning to the function name sets the return value. The text is every block in
            ' order, each followed by CRLF, so it ends with a CRLF after the end-class block.
            BuildODPNETClass = CodeBlock.ToString

        End Function

#End Region

    End Class
End Namespace
