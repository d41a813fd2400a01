' Generates Visual Basic source text for a hash-table-backed record class by filling named code
' templates from cs with values taken from the object icon s and its column structure.
' BuildHASHClass fetches each template by key and loads the shared parameter collection ps into
' pf. It expands the template with pf.Replace and appends the result plus CRLF to one
' StringBuilder. The order is fixed: header, field declarations, constructor, init, reader
' execution, cleanup, read/write key methods, generic functions, properties, Read, ReadReference,
' BuildKey, Write and class end. The column list is re-extracted with ExtractFileStructure for
' every section that loops over columns, and s must be a HashCRObjectIcon for the case-sensitivity
' and date-format values.
Imports XDoc.AldaZo
Imports LanraTor.LanraTor
Imports System.Text
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip

Namespace AldaZo
Partial Public Class CRCompiler


#Region "Backup AS400 CRBuilder Tools"

#Region "AS400 CRBuilder CRPgm code chunks - Hash files"
    ''' <summary>
    ''' Returns the complete generated class as one string; the order of appends is the order of
    ''' members in the output, so moving a block moves that member in the generated class. ps is a
    ''' single collection reused for every template: each section clears it, adds only the tokens
    ''' that template needs and assigns it to pf.Parameters before calling Replace.
    ''' </summary>
    Private Function BuildHASHClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim ps As New LanraTor.LanraTor.CRParametersCollection
        Dim ss As String
        Dim isb As New StringBuilder
        Dim i As Integer
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim eol As String = vbCrLf

        Dim fstruct As CRFs.CRStructure.FileStructure
        Dim vstruct As CRFs.CRStructure.CRFileStructure

        Dim sqlb As New XDoc.AldaZo.SQLBuilder(s)

        ' The class header receives ALIAS from s.Alias, DESCRIPTION from s.Name and the caller's
        ' JOBNAME.
        ci = cs.ItemData("HASHClassHeader")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        ps.Add(New LanraTor.LanraTor.CRParameter("DESCRIPTION", s.Name))
        ps.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", JobName))
        pf.Parameters = ps
        ss = pf.Replace(ci.GetCode)
        isb.Append(ss & eol)

        'Generic Field Declarations
        vstruct = Me.ExtractFileStructure(s)
        ' Emits one declaration per column, using AliasColumnName as the name and the VB type text
        ' from MapDataTypeToVB.
        For Each fstruct In vstruct
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("GenericFieldDeclaration")
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fstruct.AliasColumnName))
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fstruct.MapDataTypeToVB))
            pf.Parameters = ps
            ss = pf.Replace(ci.GetCode)
            isb.Append(ss & eol)
        Next
        ' The constructor template is appended verbatim, with no token substitution.
        ci = cs.ItemData("HASHClassNew")
        isb.Append(ci.GetCode & eol)

        ci = cs.ItemData("HASHClassInitReadHashTable")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        ' CType to HashCRObjectIcon throws an InvalidCastException if s is any other icon type, so
        ' this method only accepts hash icons; KeyCaseType is an enum, so ToString puts its member
        ' name into the template.
        ps.Add(New LanraTor.LanraTor.CRParameter("CASESENSITIVE", CType(s, HashCRObjectIcon).KeyCaseType.ToString))
        pf.Parameters = ps
        ss = pf.Replace(ci.GetCode)
        isb.Append(ss & eol)

        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("HASHClassInitializeHeader")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", JobName))
        pf.Parameters = ps
        ss = pf.Replace(ci.GetCode)
        isb.Append(ss & eol)

        'Prepare Reader
        ps.Clear()
        pf.Parameters = Nothing
        vstruct = Me.ExtractFileStructure(s)
        ' Per-column initialization passes numbers and flags as text, for example IsKey gives
        ' "True" or "False" and a ColumnSize of 10 gives "10".
        For Each fstruct In vstruct
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("HASHClassInitializeFields")
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fstruct.AliasColumnName))
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fstruct.MapDataTypeToVB))
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDISKEY", fstruct.IsKey.ToString))
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDSIZE", fstruct.ColumnSize.ToString))
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDDEC", fstruct.ColumnDecs.ToString))
            pf.Parameters = ps
            ss = pf.Replace(ci.GetCode)
            isb.Append(ss & eol)
        Next

        ps.Clear()
        pf.Parameters = Nothing
        ' The initialize footer repeats JOBNAME, ALIAS and CASESENSITIVE because its template uses
        ' them again after the field list.
        ci = cs.ItemData("HASHClassInitializeFooter")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", JobName))
        ps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        ps.Add(New LanraTor.LanraTor.CRParameter("CASESENSITIVE", CType(s, HashCRObjectIcon).KeyCaseType.ToString))
        pf.Parameters = ps
        ss = pf.Replace(ci.GetCode)
        isb.Append(ss & eol)

        'Execute DataReader
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("HASHClassExecuteDataReader")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        ps.Add(New LanraTor.LanraTor.CRParameter("DESCRIPTION", s.Name))
        pf.Parameters = ps
        ss = pf.Replace(ci.GetCode)
        isb.Append(ss & eol)

        'Cleanup
        ps.Clear()
        pf.Parameters = Nothing
        ' Cleanup, like the other parameterless blocks, is appended without Replace.
        ci = cs.ItemData("HASHClassCleanup")
        isb.Append(ci.GetCode & eol)

        'SetReadKey
        ci = cs.ItemData("HASHClassSetReadKeyHeader")
        ' Drops a trailing LF and then a trailing CR, so a template ending in CRLF loses both and
        ' the parameter list below continues on its last line; an empty template makes Chars(-1)
        ' throw, as does one consisting only of a line feed.
        ss = ci.GetCode
        If ss.Chars(ss.Length - 1) = vbLf Then
            ss = ss.Substring(0, ss.Length - 1)
        End If
        If ss.Chars(ss.Length - 1) = vbCr Then
            ss = ss.Substring(0, ss.Length - 1)
        End If
        vstruct = Me.ExtractFileStructure(s)
        i = 0
        ' Only key columns become parameters, and i counts those already written so commas go
        ' between them: keys CUST (String) then SEQ (Integer) give "ByVal v_CUST As nString,ByVal
        ' v_SEQ As nInteger)". With no key columns, the header is closed with just ")".
        For Each fstruct In vstruct
            If fstruct.IsKey = True Then
                If i > 0 Then
                    ss = ss & ","
                End If
                ss = ss & "ByVal v_" & fstruct.AliasColumnName & " As n" & fstruct.MapDataTypeToVB
                i = i + 1
            End If
        Next
        ss = ss & ")"
        isb.Append(ss & eol)

        ci = cs.ItemData("HASHClassSetReadKeyTop")
        isb.Append(ci.GetCode & eol)

        ci = cs.ItemData("HASHClassSetReadKeyBuildKey")
        ' Same trailing line-break trimming as the SetReadKey header, so the key expression is
        ' appended to the template's last line.
        ss = ci.GetCode
        If ss.Chars(ss.Length - 1) = vbLf Then
            ss = ss.Substring(0, ss.Length - 1)
        End If
        If ss.Chars(ss.Length - 1) = vbCr Then
            ss = ss.Substring(0, ss.Length - 1)
        End If
        vstruct = Me.ExtractFileStructure(s)
        i = 0
        ' Builds the key by joining key column values with " + " in column order, wrapping
        ' non-String types in CStr; CUST and SEQ give "v_CUST.Value + CStr(v_SEQ.Value)". No
        ' separator is inserted between the parts, and names are trimmed here.
        For Each fstruct In vstruct
            If fstruct.IsKey = True Then
                If i > 0 Then
                    ss = ss & " + "
                End If
                ' The comparison is against the exact text "String" returned by MapDataTypeToVB;
                ' any other type text takes the CStr branch.
                If fstruct.MapDataTypeToVB = "String" Then
                    ss = ss & "v_" & fstruct.AliasColumnName.Trim & ".Value"
                Else
                    ss = ss & "CStr(v_" & fstruct.AliasColumnName.Trim & ".Value)"
                End If
                i = i + 1
            End If
        Next
        isb.Append(ss & eol)

        ci = cs.ItemData("HASHClassSetReadKeyFooter")
        isb.Append(ci.GetCode & eol)

        'SetWriteKey
        ci = cs.ItemData("HASHClassSetWriteKey")
        isb.Append(ci.GetCode & eol)

        'Generic functions
        ci = cs.ItemData("HASHClassGenericFunctions")
        isb.Append(ci.GetCode & eol)

        'Generic Field Properties
        vstruct = Me.ExtractFileStructure(s)
        ' One property per column, driven by the same name and type tokens as the declarations.
        For Each fstruct In vstruct
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("GenericFieldProperties")
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fstruct.AliasColumnName))
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fstruct.MapDataTypeToVB))
            pf.Parameters = ps
            ss = pf.Replace(ci.GetCode)
            isb.Append(ss & eol)
        Next

        'Begin Read
        ci = cs.ItemData("HASHClassReadHeader")
        isb.Append(ci.GetCode & eol)

        ' Before the read body, every column is reset to the default value text from
        ' MapDataTypeToDefaultValue.
        vstruct = Me.ExtractFileStructure(s)
        For Each fstruct In vstruct
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("GenericFieldInitialize")
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fstruct.AliasColumnName))
            ps.Add(New LanraTor.LanraTor.CRParameter("INITVAL", fstruct.MapDataTypeToDefaultValue))
            pf.Parameters = ps
            ss = pf.Replace(ci.GetCode)
            isb.Append(ss & eol)
        Next

        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("HASHClassBeginRead")
        isb.Append(ci.GetCode & eol)

        vstruct = Me.ExtractFileStructure(s)
        ' For each column the field-fetch snippet gets its default and a comparison operator: "Is"
        ' when the column maps to the string index and "=" otherwise; how the operator is used is
        ' up to the template.
        For Each fstruct In vstruct
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("HASHClassGetFieldCode")
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fstruct.AliasColumnName))
            ps.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", fstruct.MapDataTypeToDefaultValue))
            If fstruct.MapDataTypeToIndex = eDataTypeIndex.iStringDataType Then
                ps.Add(New LanraTor.LanraTor.CRParameter("COMPARETYPE", "Is"))
            Else
                ps.Add(New LanraTor.LanraTor.CRParameter("COMPARETYPE", "="))
            End If
            pf.Parameters = ps
            ss = pf.Replace(ci.GetCode)
            isb.Append(ss & eol)
            ' The DateTime test uses the raw Datatype text, not the mapped index. The extra format
            ' snippet is emitted only when the icon has a format that is neither Nothing nor blank
            ' after Trim.
            If fstruct.Datatype = "DateTime" Then
                If Not s Is Nothing Then
                    If Not CType(s, HashCRObjectIcon).DateTimeFormat Is Nothing Then
                        If Not (CType(s, HashCRObjectIcon).DateTimeFormat.Trim = "") Then
                            ci = cs.ItemData("GenericDateTimeFormat")
                            ' DATETIMEFORMAT is added to the same ps that already holds this
                            ' column's FLDNAME, DEFAULTTO and COMPARETYPE, without reassigning
                            ' pf.Parameters.
                            ps.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", CType(s, HashCRObjectIcon).DateTimeFormat))
                            ss = pf.Replace(ci.GetCode)
                            isb.Append(ss & eol)
                        End If
                    End If
                End If
            End If
        Next
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("HASHClassReadFooter")
        ps.Clear()
        pf.Parameters = Nothing
        ' The read footer needs only ALIAS.
        ps.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        pf.Parameters = ps
        ss = pf.Replace(ci.GetCode)
        isb.Append(ss & eol)

        'Begin Read Reference
        ps.Clear()
        pf.Parameters = Nothing
        ' ReadReference repeats the Read section's reset and field-fetch steps with its own
        ' header, begin and footer templates.
        ci = cs.ItemData("HASHClassReadReferenceHeader")
        isb.Append(ci.GetCode & eol)

        'prep the ps for inits
        vstruct = Me.ExtractFileStructure(s)
        ' Same per-column default reset as in Read.
        For Each fstruct In vstruct
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("GenericFieldInitialize")
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fstruct.AliasColumnName))
            ps.Add(New LanraTor.LanraTor.CRParameter("INITVAL", fstruct.MapDataTypeToDefaultValue))
            pf.Parameters = ps
            ss = pf.Replace(ci.GetCode)
            isb.Append(ss & eol)
        Next

        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("HASHClassReadReferenceBeginRead")
        isb.Append(ci.GetCode & eol)

        vstruct = Me.ExtractFileStructure(s)
        ' Same per-column fetch and DateTime format handling as in Read, so changes to one loop
        ' normally need the same change in the other.
        For Each fstruct In vstruct
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("HASHClassGetFieldCode")
            ps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fstruct.AliasColumnName))
            ps.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", fstruct.MapDataTypeToDefaultValue))
            If fstruct.MapDataTypeToIndex = eDataTypeIndex.iStringDataType Then
                ps.Add(New LanraTor.LanraTor.CRParameter("COMPARETYPE", "Is"))
            Else
                ps.Add(New LanraTor.LanraTor.CRParameter("COMPARETYPE", "="))
            End If
            pf.Parameters = ps
            ss = pf.Replace(ci.GetCode)
            isb.Append(ss & eol)
            If fstruct.Datatype = "DateTime" Then
                If Not s Is Nothing Then
                    If Not CType(s, HashCRObjectIcon).DateTimeFormat Is Nothing Then
                        If Not (CType(s, HashCRObjectIcon).DateTimeFormat.Trim = "") Then
                            ci = cs.ItemData("GenericDateTimeFormat")
                            ps.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", CType(s, HashCRObjectIcon).DateTimeFormat))
                            ss = pf.Replace(ci.GetCode)
                            isb.Append(ss & eol)
                        End If
                    End If
                End If
            End If
        Next
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("HASHClassReadReferenceFooter")
        isb.Append(ci.GetCode & eol)

        'BuildKey
        ci = cs.ItemData("HASHClassBuildKeyHeader")
        isb.Append(ci.GetCode & eol)

        ' The BuildKey body is trimmed and joined like SetReadKey, but it reads the m_ members
        ' instead of the v_ parameters; key columns with the same order and types therefore give
        ' matching expressions, for example "m_CUST.Value + CStr(m_SEQ.Value)".
        ci = cs.ItemData("HASHClassBuildKeyCode")
        ss = ci.GetCode
        If ss.Chars(ss.Length - 1) = vbLf Then
            ss = ss.Substring(0, ss.Length - 1)
        End If
        If ss.Chars(ss.Length - 1) = vbCr Then
            ss = ss.Substring(0, ss.Length - 1)
        End If
        vstruct = Me.ExtractFileStructure(s)
        i = 0
        For Each fstruct In vstruct
            If fstruct.IsKey = True Then
                If i > 0 Then
                    ss = ss & " + "
                End If
                If fstruct.MapDataTypeToVB = "String" Then
                    ss = ss & "m_" & fstruct.AliasColumnName.Trim & ".Value"
                Else
                    ss = ss & "CStr(m_" & fstruct.AliasColumnName.Trim & ".Value)"
                End If
                i = i + 1
            End If
        Next
        isb.Append(ss & eol)

        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("HASHClassBuildKeyFooter")
        isb.Append(ci.GetCode & eol)

        'Begin Write
        ci = cs.ItemData("HASHClassWriteHeader")
        isb.Append(ci.GetCode & eol)

        vstruct = Me.ExtractFileStructure(s)
        ' Write emits one setter per column. DateTime columns use a separate template that also
        ' receives the icon's DateTimeFormat, passed as is without the blank check used in Read.
        For Each fstruct In vstruct
            If fstruct.Datatype = "DateTime" Then
                ps.Clear()
                pf.Parameters = Nothing
                ci = cs.ItemData("HASHClassWriteSetFieldsDateTime")
                ps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fstruct.AliasColumnName))
                ps.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", CType(s, HashCRObjectIcon).DateTimeFormat))
                pf.Parameters = ps
                ss = pf.Replace(ci.GetCode)
                isb.Append(ss & eol)
            Else
                ps.Clear()
                pf.Parameters = Nothing
                ci = cs.ItemData("HASHClassWriteSetFields")
                ps.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fstruct.AliasColumnName))
                pf.Parameters = ps
                ss = pf.Replace(ci.GetCode)
                isb.Append(ss & eol)
            End If
        Next

        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("HASHClassWriteFooter")
        isb.Append(ci.GetCode & eol)

        ' The class-end template closes the generated class, after all member sections.
        ci = cs.ItemData("HASHClassEndClass")
        isb.Append(ci.GetCode & eol)

        ' Every block was appended with CRLF, so the returned text ends with a line break.
        Return (isb.ToString)
    End Function

#End Region 'Hash files

#End Region

End Class
End Namespace
