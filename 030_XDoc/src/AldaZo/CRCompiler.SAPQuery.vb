' Generates the VB source text of a class for one SAP query data object by filling named templates
' from the code-item collection and joining the results with CrLf. The single method works through
' sections in a fixed order: header, field declarations, constructor and initializer, the execute
' block with its server settings and selection parameters, key and clear routines, properties,
' read logic and class end. The text comes out in that same order. One parameter collection is
' reused across sections. Before each template is filled, the collection is cleared and attached
' to the parameter functions object again.
Imports LanraTor.LanraTor
Imports CRFs.CRStructure

Namespace AldaZo

    Partial Public Class CRCompiler
        '--------------------------------------------------------------------------------
        '   Collection of generation code
        '--------------------------------------------------------------------------------
        Private Function BuildSAPQueryClass(ByVal JobName As String, _
                                         ByVal s As CRObjectIcon, _
                                         ByVal cs As CRCodeItemCollection, _
                                         ByVal pf As CRParameterFunctions) As String
            ' Holds each filled template before it is appended to the builder.
            Dim RetVal As String
            Dim p As New CRParametersCollection
            Dim tCode As CRCodeItem
            Dim sb As New System.Text.StringBuilder
            Dim fs As New FileStructure
            Dim tfs As CRFileStructure
            ' Every appended block is followed by CrLf, so consecutive templates always start on a
            ' new line.
            Dim Delimiter As String = ControlChars.CrLf
            Dim sql As New SQLBuilder(s)
            Dim SelectionParameter As SAPSelectionParameter = Nothing

            '--- Build header
            tCode = cs.ItemData("SAPQUERYClassHeader")
            p.Clear()
            ' Parameters is detached, the list is rebuilt, and then it is attached again, so
            ' Replace only sees the values added for this template.
            pf.Parameters = Nothing
            p.Add(New CRParameter("ALIAS", s.Alias))
            p.Add(New CRParameter("DESCRIPTION", s.Name))
            p.Add(New CRParameter("JOBNAME", JobName))
            pf.Parameters = p
            RetVal = pf.Replace(tCode.GetCode)
            sb.Append(RetVal & Delimiter)

            '--- Build class variables
            tfs = ExtractFileStructure(s)
            For Each fs In tfs
                p.Clear()
                pf.Parameters = Nothing
                tCode = cs.ItemData("GenericFieldDeclaration")
                p.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
                p.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB))
                pf.Parameters = p
                RetVal = pf.Replace(tCode.GetCode)
                sb.Append(RetVal & Delimiter)

                ' A field flagged AsExpression gets a companion String member named after the
                ' trimmed alias, e.g. alias "AMOUNT" also yields "AMOUNTAsExpression" of type
                ' String.
                If fs.AsExpression = True Then
                    p.Clear()
                    pf.Parameters = Nothing
                    tCode = cs.ItemData("GenericFieldDeclaration")
                    p.Add(New CRParameter("FLDNAME", fs.AliasColumnName.Trim & "AsExpression"))
                    p.Add(New CRParameter("FLDTYPE", "String"))
                    pf.Parameters = p
                    RetVal = pf.Replace(tCode.GetCode)
                    sb.Append(RetVal & Delimiter)
                End If
            Next

            '--- Initialize
            tCode = cs.ItemData("SAPQUERYClassNew")
            p.Clear()
            pf.Parameters = Nothing
            ' The license placeholder takes the class-level m_SAPLicense value, not a value from
            ' the data object.
            p.Add(New CRParameter("ERPCONNECTLICNUM", m_SAPLicense))
            pf.Parameters = p
            RetVal = pf.Replace(tCode.GetCode)
            sb.Append(RetVal & Delimiter)

            tCode = cs.ItemData("SAPQUERYClassInitialize")
            p.Clear()
            pf.Parameters = Nothing
            p.Add(New CRParameter("JOBNAME", JobName))
            pf.Parameters = p
            RetVal = pf.Replace(tCode.GetCode)
            sb.Append(RetVal & Delimiter)

            '--- Execute(DataReader)
            p.Clear()
            pf.Parameters = Nothing
            tCode = cs.ItemData("SAPQUERYClassExecuteDataReader")
            p.Clear()
            pf.Parameters = Nothing
            p.Add(New CRParameter("ALIAS", s.Alias))
            p.Add(New CRParameter("DESCRIPTION", s.Name))
            pf.Parameters = p
            RetVal = pf.Replace(tCode.GetCode)
            sb.Append(RetVal & Delimiter)

            p.Clear()
            pf.Parameters = Nothing
            tCode = cs.ItemData("SAPQUERYExecuteHeader")
            p.Clear()
            pf.Parameters = Nothing
            p.Add(New CRParameter("ALIAS", s.Alias))
            p.Add(New CRParameter("DESCRIPTION", s.Name))
            ' These casts throw InvalidCastException unless s is a SAPQUERYCRObjectIcon, so the
            ' caller must pass that type for any SAP query.
            p.Add(New CRParameter("SAPSERVER", CType(s, SAPQUERYCRObjectIcon).Server))
            p.Add(New CRParameter("SYSTEMNUMBER", CType(s, SAPQUERYCRObjectIcon).SystemNumber.ToString))
            p.Add(New CRParameter("USERNAME", CType(s, SAPQUERYCRObjectIcon).Username))
            p.Add(New CRParameter("PASSWORD", CType(s, SAPQUERYCRObjectIcon).Password))
            p.Add(New CRParameter("LANGUAGE", CType(s, SAPQUERYCRObjectIcon).Language))
            p.Add(New CRParameter("CLIENTID", CType(s, SAPQUERYCRObjectIcon).ClientID))
            p.Add(New CRParameter("QUERYNAME", CType(s, SAPQUERYCRObjectIcon).QueryName))

            ' Only the Global and Standard workspaces add WORKSPACE, as GlobalArea or
            ' StandardArea; for any other value the template is filled without a WORKSPACE
            ' parameter.
            Select Case CType(s, SAPQUERYCRObjectIcon).Workspace
                Case SAPUtilities.SAPWorkspaces.Global
                    p.Add(New CRParameter("WORKSPACE", "GlobalArea"))
                Case SAPUtilities.SAPWorkspaces.Standard
                    p.Add(New CRParameter("WORKSPACE", "StandardArea"))
            End Select

            p.Add(New CRParameter("USERGROUP", CType(s, SAPQUERYCRObjectIcon).UserGroup))
            pf.Parameters = p
            RetVal = pf.Replace(tCode.GetCode)
            sb.Append(RetVal & Delimiter)

            p.Clear()
            pf.Parameters = Nothing
            tCode = cs.ItemData("SAPQUERYExecuteParam")
            p.Clear()
            pf.Parameters = Nothing
            ' A Nothing SelectionParameters list emits no parameter blocks. Each entry is also
            ' skipped when its Name or Value1 is Nothing or blank after trimming.
            If Not CType(s, SAPQUERYCRObjectIcon).SelectionParameters Is Nothing Then
                For Each SelectionParameter In CType(s, SAPQUERYCRObjectIcon).SelectionParameters
                    If Not SelectionParameter.Name Is Nothing AndAlso SelectionParameter.Name.Trim <> "" Then
                        If Not SelectionParameter.Value1 Is Nothing AndAlso SelectionParameter.Value1.Trim <> "" Then
                            p.Clear()
                            pf.Parameters = Nothing
                            p.Add(New CRParameter("PARAMETERNAME", SelectionParameter.Name))
                            ' Sign and Operator are passed as their enum member names through
                            ' ToString.
                            p.Add(New CRParameter("PARAMETERSIGN", SelectionParameter.Sign.ToString))
                            p.Add(New CRParameter("PARAMETEROPERATOR", SelectionParameter.Operator.ToString))

                            ' Between and NotBetween set the dual-value token to a space and the
                            ' single-value token to an apostrophe, which is the VB comment mark;
                            ' every other operator gets the reverse, so exactly one of the two is
                            ' the comment mark. Only the range operators supply PARAMETERVALUE2.
                            Select Case SelectionParameter.Operator
                                Case SAPSelectionParameter.SAPSelectionParameterOperators.Between, SAPSelectionParameter.SAPSelectionParameterOperators.NotBetween
                                    p.Add(New CRParameter("CTOCOMMENTDUALVALUE", " "))
                                    p.Add(New CRParameter("CTOCOMMENTSINGLEVALUE", "'"))
                                    p.Add(New CRParameter("PARAMETERVALUE1", SelectionParameter.GetParameterValueFormattedForCode(SAPSelectionParameter.WhichValue.One)))
                                    p.Add(New CRParameter("PARAMETERVALUE2", SelectionParameter.GetParameterValueFormattedForCode(SAPSelectionParameter.WhichValue.Two)))
                                Case Else
                                    p.Add(New CRParameter("CTOCOMMENTDUALVALUE", "'"))
                                    p.Add(New CRParameter("CTOCOMMENTSINGLEVALUE", " "))
                                    p.Add(New CRParameter("PARAMETERVALUE1", SelectionParameter.GetParameterValueFormattedForCode(SAPSelectionParameter.WhichValue.One)))
                            End Select

                            pf.Parameters = p
                            RetVal = pf.Replace(tCode.GetCode)
                            sb.Append(RetVal & Delimiter)

                            p.Clear()
                            pf.Parameters = Nothing
                        End If
                    End If
                Next
            End If

            p.Clear()
            pf.Parameters = Nothing
            ' The footer takes only ALIAS and is emitted once, after all parameter blocks.
            tCode = cs.ItemData("SAPQUERYExecuteFooter")
            p.Clear()
            pf.Parameters = Nothing
            p.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = p
            RetVal = pf.Replace(tCode.GetCode)
            sb.Append(RetVal & Delimiter)

            '--- Cleanup
            p.Clear()
            pf.Parameters = Nothing
            tCode = cs.ItemData("SAPQUERYClassCleanup")
            ' The cleanup, key and clear templates below are appended exactly as stored, with no
            ' placeholder substitution.
            sb.Append(tCode.GetCode & Delimiter)


            '--- SetReadKey
            p.Clear()
            pf.Parameters = p
            ' Each header and footer pair is appended with nothing between them.
            tCode = cs.ItemData("SAPQUERYClassSetReadKeyHeader")
            sb.Append(tCode.GetCode & Delimiter)

            p.Clear()
            pf.Parameters = p
            tCode = cs.ItemData("SAPQUERYClassSetReadKeyFooter")
            sb.Append(tCode.GetCode & Delimiter)

            '--- SetWriteKey
            p.Clear()
            pf.Parameters = p
            tCode = cs.ItemData("SAPQUERYClassSetWriteKeyHeader")
            sb.Append(tCode.GetCode & Delimiter)

            p.Clear()
            pf.Parameters = p
            tCode = cs.ItemData("SAPQUERYClassSetWriteKeyFooter")
            sb.Append(tCode.GetCode & Delimiter)

            '--- ClearFunction
            p.Clear()
            pf.Parameters = p
            tCode = cs.ItemData("SAPQUERYClassClearFunction")
            sb.Append(tCode.GetCode & Delimiter)

            p.Clear()
            pf.Parameters = p
            tCode = cs.ItemData("SAPQUERYClassGenericFunctionsProperties")
            p.Clear()
            pf.Parameters = Nothing
            p.Add(New CRParameter("ALIAS", s.Alias))
            ' DATETIMEFORMAT is fixed to yyyyMMdd, which is a four-digit year, two-digit month and
            ' two-digit day with no separators.
            p.Add(New CRParameter("DATETIMEFORMAT", "yyyyMMdd"))
            pf.Parameters = p
            RetVal = pf.Replace(tCode.GetCode)
            sb.Append(RetVal & Delimiter)
            p.Clear()
            pf.Parameters = Nothing
            tfs = ExtractFileStructure(s)
            For Each fs In tfs
                p.Clear()
                pf.Parameters = Nothing
                ' Property blocks repeat the declaration pattern with the GenericFieldProperties
                ' template, including the String companion for expression fields, so declarations
                ' and properties stay matched by name.
                tCode = cs.ItemData("GenericFieldProperties")
                p.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
                p.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB))
                pf.Parameters = p
                RetVal = pf.Replace(tCode.GetCode)
                sb.Append(RetVal & Delimiter)

                If fs.AsExpression = True Then
                    p.Clear()
                    pf.Parameters = Nothing
                    tCode = cs.ItemData("GenericFieldProperties")
                    p.Add(New CRParameter("FLDNAME", fs.AliasColumnName.Trim & "AsExpression"))
                    p.Add(New CRParameter("FLDTYPE", "String"))
                    pf.Parameters = p
                    RetVal = pf.Replace(tCode.GetCode)
                    sb.Append(RetVal & Delimiter)
                End If
            Next

            '--- BeginRead
            tCode = cs.ItemData("SAPQUERYClassReadHeader")
            ' The read header comes first, then one reset line per field, then the BeginRead body.
            sb.Append(tCode.GetCode & Delimiter)
            '--- initialize variable for BeginRead
            tfs = ExtractFileStructure(s)
            For Each fs In tfs
                p.Clear()
                pf.Parameters = Nothing
                tCode = cs.ItemData("GenericFieldInitialize")
                p.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
                ' INITVAL is the default for the field's type as given by
                ' MapDataTypeToDefaultValue.
                p.Add(New CRParameter("INITVAL", fs.MapDataTypeToDefaultValue))
                pf.Parameters = p
                RetVal = pf.Replace(tCode.GetCode)
                sb.Append(RetVal & Delimiter)

                If fs.AsExpression = True Then
                    p.Clear()
                    pf.Parameters = Nothing
                    tCode = cs.ItemData("GenericFieldInitialize")
                    p.Add(New CRParameter("FLDNAME", fs.AliasColumnName.Trim & "AsExpression"))
                    ' This literal is a string holding two double-quote characters, so the
                    ' generated code resets the companion field to an empty string literal.
                    p.Add(New CRParameter("INITVAL", """"""))
                    pf.Parameters = p
                    RetVal = pf.Replace(tCode.GetCode)
                    sb.Append(RetVal & Delimiter)
                End If
            Next
            p.Clear()
            pf.Parameters = Nothing
            ' BeginRead is appended verbatim between the field resets and the field-value
            ' extraction.
            tCode = cs.ItemData("SAPQUERYClassBeginRead")
            sb.Append(tCode.GetCode & Delimiter)

            '--- Get Field Value
            tfs = ExtractFileStructure(s)
            For Each fs In tfs
                p.Clear()
                pf.Parameters = Nothing
                tCode = cs.ItemData("SAPQUERYClassGetFieldCode")
                ' COLUMNORDINAL is whatever tfs.IndexOf returns for the field's alias, converted
                ' with CStr. It ties each generated getter to a column position in the field list.
                p.Add(New CRParameter("COLUMNORDINAL", CStr(tfs.IndexOf(fs.AliasColumnName))))
                p.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
                ' DEFAULTTO reuses the same type default as the BeginRead reset, so a field keeps
                ' that value whenever the generated getter falls back to its default.
                p.Add(New CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))
                pf.Parameters = p
                RetVal = pf.Replace(tCode.GetCode)
                sb.Append(RetVal & Delimiter)
            Next

            p.Clear()
            pf.Parameters = Nothing
            ' Expression companion fields get no getter block here; only the base fields are read
            ' by ordinal.
            tCode = cs.ItemData("SAPQUERYClassReadFooter")
            sb.Append(tCode.GetCode & Delimiter)

            '--- End of class
            tCode = cs.ItemData("SAPQUERYClassEndClass")
            ' The end-class template closes the generated class. It is the last section, so it
            ' must stay after every member section.
            sb.Append(tCode.GetCode & Delimiter)

            ' The returned text ends with a trailing CrLf from the final append.
            Return sb.ToString
        End Function

    End Class

End Namespace
