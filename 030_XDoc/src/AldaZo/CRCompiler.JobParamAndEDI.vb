' Generates Visual Basic source text for two kinds of job classes by filling named code templates.
' BuildJobParamClass and BuildEDIClass each take a template from the CRCodeItemCollection by key.
' They load a CRParametersCollection with values from the CRObjectIcon and from each field of its
' extracted file structure, hand that collection to CRParameterFunctions, and append the result of
' Replace to a StringBuilder followed by a newline. Both methods reset the parameter collection
' and pf.Parameters before each section, and the order of the appends fixes the layout of the
' generated class from header to end of class. BuildEDIClass also casts the icon to
' EDICRObjectIcon and TextCRObjectIcon to read its delimiter, marker, path and date settings.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Text
Imports LanraTor.LanraTor
Imports LanraTor.XDOC_SETTINGS
Imports CRFs.CRStructure
Imports CRFs.CRStructure.CRFileStructure
Imports LanraTor.LanraTor.CRParameterFunctions
Imports LanraTor.LanraTor.CRJobScriptSequence

Imports CRFusion.Fusion

Imports PelreTo.CRCommunicator

Namespace AldaZo

    Partial Public Class CRCompiler

        ''' <summary>
        ''' Returns the full source of a job-parameter class as one string, built section by section
        ''' from the templates in cs. Sections with placeholders go through pf.Replace and the rest
        ''' are appended as they are. Each section ends with vbNewLine, so the sections appear in
        ''' the output in exactly the order of the appends below.
        ''' </summary>
        Private Function BuildJobParamClass(ByVal JobName As String, s As CRObjectIcon, cs As CRCodeItemCollection, pf As CRParameterFunctions) As String
            Dim sJobInfo As String
            Dim vbCodeList As CRCodeItem
            Dim result As New System.Text.StringBuilder
            Dim vbParams As New CRParametersCollection
            Dim ff As FileStructure
            Dim FileList As CRFileStructure
            Dim sNewLine As String = vbNewLine

            Dim sqlObj As New SQLBuilder(s)

            'Write jobparam class header
            vbCodeList = cs.ItemData("JobParamClassHeader")
            ' Clearing the collection and detaching pf.Parameters before loading new values keeps
            ' placeholders from an earlier section out of this template's replacement; every later
            ' section repeats the same reset.
            vbParams.Clear()
            pf.Parameters = Nothing
            vbParams.Add(New CRParameter("ALIAS", s.Alias))
            vbParams.Add(New CRParameter("DESCRIPTION", s.Name))
            vbParams.Add(New CRParameter("JOBNAME", JobName))

            ' The parameters are attached only after all values are added, and then Replace fills
            ' the header template's ALIAS, DESCRIPTION and JOBNAME placeholders.
            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write field structure
            FileList = ExtractFileStructure(s)
            ' Emits one declaration per field, in the order ExtractFileStructure returns them;
            ' each pass rebuilds FLDNAME from the alias column name and FLDTYPE from
            ' MapDataTypeToVB. With no fields the loop emits nothing and the class goes straight
            ' on to its constructor section.
            For Each ff In FileList
                vbParams.Clear()
                pf.Parameters = Nothing
                vbCodeList = cs.ItemData("GenericFieldDeclaration")
                vbParams.Add(New CRParameter("FLDNAME", ff.AliasColumnName))
                vbParams.Add(New CRParameter("FLDTYPE", ff.MapDataTypeToVB()))
                pf.Parameters = vbParams
                sJobInfo = pf.Replace(vbCodeList.GetCode)
                result.Append(sJobInfo & sNewLine)
            Next

            'Write new NULL function
            vbCodeList = cs.ItemData("JobParamClassNew")
            ' Templates without placeholders are appended as they are, with no call to Replace.
            result.Append(vbCodeList.GetCode & sNewLine)


            'Write initialize function
            vbCodeList = cs.ItemData("JobParamClassInitialize")
            vbParams.Clear()
            pf.Parameters = Nothing

            ' The initialize template gets only JOBNAME, the same job name the class header
            ' received.
            vbParams.Add(New CRParameter("JOBNAME", JobName))
            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write execute data reader
            vbParams.Clear()
            pf.Parameters = Nothing
            vbCodeList = cs.ItemData("JobParamClassExecuteDataReader")
            vbParams.Clear()
            pf.Parameters = Nothing

            ' The execute-data-reader template gets only DESCRIPTION, filled from the icon's Name.
            vbParams.Add(New CRParameter("DESCRIPTION", s.Name))
            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write cleanup
            vbParams.Clear()
            pf.Parameters = Nothing
            vbCodeList = cs.ItemData("JobParamClassCleanup")
            vbParams.Clear()
            pf.Parameters = Nothing

            ' The cleanup template gets only the icon's Alias.
            vbParams.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write set write key
            vbParams.Clear()
            pf.Parameters = Nothing
            vbCodeList = cs.ItemData("JobParamClassSetWriteKey")
            result.Append(vbCodeList.GetCode & sNewLine)

            'Write clear class
            vbCodeList = cs.ItemData("JobParamClassClear")
            result.Append(vbCodeList.GetCode & sNewLine)

            'Write generic functions
            vbCodeList = cs.ItemData("JobParamClassGenericFunctions")
            result.Append(vbCodeList.GetCode & sNewLine)

            'Write field properties
            FileList = ExtractFileStructure(s)
            ' Field properties are emitted in a second pass after the generic functions, so each
            ' field appears twice in the class: first as a declaration, then as a property, both
            ' using the same FLDNAME and FLDTYPE pair.
            For Each ff In FileList
                vbParams.Clear()
                pf.Parameters = Nothing
                vbCodeList = cs.ItemData("GenericFieldProperties")
                vbParams.Add(New CRParameter("FLDNAME", ff.AliasColumnName))
                vbParams.Add(New CRParameter("FLDTYPE", ff.MapDataTypeToVB()))
                pf.Parameters = vbParams
                sJobInfo = pf.Replace(vbCodeList.GetCode)
                result.Append(sJobInfo & sNewLine)
            Next


            'Write write header
            vbCodeList = cs.ItemData("JobParamClassWriteHeader")
            result.Append(vbCodeList.GetCode & sNewLine)

            'Write write set fields
            FileList = ExtractFileStructure(s)
            ' Each field gets one set-field line inside the write routine, which the header above
            ' opens and the footer below closes; only FLDNAME is supplied here.
            For Each ff In FileList
                vbParams.Clear()
                pf.Parameters = Nothing
                vbCodeList = cs.ItemData("JobParamClassWriteSetFields")
                vbParams.Add(New CRParameter("FLDNAME", ff.AliasColumnName))
                pf.Parameters = vbParams
                sJobInfo = pf.Replace(vbCodeList.GetCode)

                result.Append(sJobInfo & sNewLine)
            Next

            'Write write footer
            vbParams.Clear()
            pf.Parameters = Nothing
            vbCodeList = cs.ItemData("JobParamClassWriteFooter")
            vbParams.Clear()
            pf.Parameters = Nothing

            ' The write footer needs both ALIAS and DESCRIPTION, unlike the write header, which is
            ' appended without replacement.
            vbParams.Add(New CRParameter("ALIAS", s.Alias))
            vbParams.Add(New CRParameter("DESCRIPTION", s.Name))
            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write end class
            vbParams.Clear()
            pf.Parameters = Nothing
            vbCodeList = cs.ItemData("JobParamClassEndClass")
            result.Append(vbCodeList.GetCode & sNewLine)


            Return result.ToString
        End Function

        ''' <summary>
        ''' Returns the source of a text-file class that also carries EDI conversion code, built
        ''' with the same template-and-replace steps as BuildJobParamClass plus extra sections for
        ''' field initialization, reading, conversion and writing. Several sections read settings
        ''' through CType(s, EDICRObjectIcon) and one reads them through CType(s, TextCRObjectIcon),
        ''' so s must convert to those types or the cast throws an InvalidCastException.
        ''' </summary>
        Private Function BuildEDIClass(ByVal JobName As String, s As CRObjectIcon, cs As CRCodeItemCollection, pf As CRParameterFunctions) As String
            Dim sJobInfo As String
            Dim vbCodeList As CRCodeItem
            Dim result As New System.Text.StringBuilder
            Dim vbParams As New CRParametersCollection
            Dim ff As FileStructure
            Dim FileList As CRFileStructure
            Dim sNewLine As String = vbNewLine

            Dim sqlObj As New SQLBuilder(s)

            'Write text class header
            vbCodeList = cs.ItemData("TextClassHeader")
            vbParams.Clear()
            pf.Parameters = Nothing
            vbParams.Add(New CRParameter("ALIAS", s.Alias))
            vbParams.Add(New CRParameter("DESCRIPTION", s.Name))
            vbParams.Add(New CRParameter("JOBNAME", JobName))

            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write fieldstructure
            FileList = ExtractFileStructure(s)
            ' Field declarations use the same generic template as the job-parameter class, so both
            ' kinds of generated class declare their fields in the same way.
            For Each ff In FileList
                vbParams.Clear()
                pf.Parameters = Nothing
                vbCodeList = cs.ItemData("GenericFieldDeclaration")
                vbParams.Add(New CRParameter("FLDNAME", ff.AliasColumnName))
                vbParams.Add(New CRParameter("FLDTYPE", ff.MapDataTypeToVB()))
                pf.Parameters = vbParams
                sJobInfo = pf.Replace(vbCodeList.GetCode)
                result.Append(sJobInfo & sNewLine)
            Next


            'Write new NULL function
            vbCodeList = cs.ItemData("TextClassNew")
            result.Append(vbCodeList.GetCode & sNewLine)


            'Write initialize function
            vbCodeList = cs.ItemData("TextClassInitializeHeader")
            vbParams.Clear()
            pf.Parameters = Nothing
            vbParams.Add(New CRParameter("JOBNAME", JobName))
            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)
            vbParams.Clear()
            pf.Parameters = Nothing

            FileList = ExtractFileStructure(s)

            ' Each field gets an initialization line carrying its type, key flag, size and decimal
            ' count, all turned into text with ToString. For example, a field with ColumnSize 10
            ' and ColumnDecs 2 gives FLDSIZE "10" and FLDDEC "2".
            For Each ff In FileList
                vbParams.Clear()
                pf.Parameters = Nothing
                vbCodeList = cs.ItemData("TextClassInitializeFields")
                vbParams.Add(New CRParameter("FLDNAME", ff.AliasColumnName))
                vbParams.Add(New CRParameter("FLDTYPE", ff.MapDataTypeToVB()))
                vbParams.Add(New CRParameter("FLDISKEY", ff.IsKey.ToString))
                vbParams.Add(New CRParameter("FLDSIZE", ff.ColumnSize.ToString))
                vbParams.Add(New CRParameter("FLDDEC", ff.ColumnDecs.ToString))
                pf.Parameters = vbParams
                sJobInfo = pf.Replace(vbCodeList.GetCode)
                result.Append(sJobInfo & sNewLine)
            Next

            ' Write initialize footer
            vbParams.Clear()
            pf.Parameters = Nothing
            ' The initialize footer mixes values read from the icon (end-of-line marker, delimiter
            ' and its other value) with fixed literals: no heading row, no wrapping character,
            ' default encoding, delimited layout, no skipped header or blank rows, a flush every
            ' 10000 rows, and reading that does not stop at the first blank row. These fixed
            ' values go into the generated code whatever the icon's settings are.
            vbCodeList = cs.ItemData("TextClassInitializeFooter")
            vbParams.Clear()
            pf.Parameters = Nothing

            vbParams.Add(New CRParameter("JOBNAME", JobName))
            vbParams.Add(New CRParameter("ALIAS", s.Alias))
            ' EOFMARKER is filled from TextEOLMarker, the same property that is later passed as
            ' TEXTEOLMARKER to the conversion template.
            vbParams.Add(New CRParameter("EOFMARKER", CType(s, EDICRObjectIcon).TextEOLMarker.ToString))
            vbParams.Add(New CRParameter("FIRSTRECORDISHEADINGS", "False"))
            vbParams.Add(New CRParameter("STRINGSWRAPPEDIN", "False"))
            vbParams.Add(New CRParameter("STRINGSWRAPPEDINCHAR", CStr(0)))
            vbParams.Add(New CRParameter("TEXTDELIMITER", CType(s, EDICRObjectIcon).TextDelimiterType.ToString))
            vbParams.Add(New CRParameter("TEXTDELIMITEROTHER", CType(s, EDICRObjectIcon).TextDelimiterTypeOther.ToString))
            vbParams.Add(New CRParameter("TEXTENCODING", "Default"))
            vbParams.Add(New CRParameter("TEXTLAYOUT", "Delimited"))
            vbParams.Add(New CRParameter("SKIPBLANKROWS", "False"))
            vbParams.Add(New CRParameter("SKIPHEADERROWS", "0"))
            vbParams.Add(New CRParameter("RUNEDIJOBFLAG", "True"))
            vbParams.Add(New CRParameter("FLUSHAFTERXROWS", "10000"))
            vbParams.Add(New CRParameter("STOPREADINGATFIRSTBLANKROW", "False"))

            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write execute datareader
            vbParams.Clear()
            pf.Parameters = Nothing
            vbCodeList = cs.ItemData("TEXTClassExecuteDataReader")
            vbParams.Clear()
            pf.Parameters = Nothing

            vbParams.Add(New CRParameter("ALIAS", s.Alias))
            vbParams.Add(New CRParameter("DESCRIPTION", s.Name))
            ' RUNEDIJOBFLAG is set to "True" here as in the initialize footer, so both sections of
            ' the generated class get the same flag.
            vbParams.Add(New CRParameter("RUNEDIJOBFLAG", "True"))
            vbParams.Add(New CRParameter("COMMENTONOFF", ""))

            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write beginconversion
            vbParams.Clear()
            pf.Parameters = Nothing
            ' The conversion template takes every EDI and text setting of the icon: the
            ' end-of-line markers, the delimiters with their "other" values, the EDI input file
            ' path, the text output path and the schema path. The "Other" values are converted
            ' with CStr, while the markers and delimiter types use ToString.
            vbCodeList = cs.ItemData("EDI_ExecuteConversion")
            vbParams.Clear()
            pf.Parameters = Nothing


            vbParams.Add(New CRParameter("ALIAS", s.Alias))
            vbParams.Add(New CRParameter("EDIEOLMARKER", CType(s, EDICRObjectIcon).EDIEOLMarker.ToString))
            vbParams.Add(New CRParameter("EDIEOLMARKEROTHER", CStr(CType(s, EDICRObjectIcon).EDIEOLMarkerOther)))
            vbParams.Add(New CRParameter("EDIDELIMITER", CType(s, EDICRObjectIcon).EDIDelimiterType.ToString))
            vbParams.Add(New CRParameter("EDIDELIMITEROTHER", CStr(CType(s, EDICRObjectIcon).EDIDelimiterTypeOther)))
            vbParams.Add(New CRParameter("TEXTEOLMARKER", CType(s, EDICRObjectIcon).TextEOLMarker.ToString))
            vbParams.Add(New CRParameter("TEXTDELIMITER", CType(s, EDICRObjectIcon).TextDelimiterType.ToString))
            vbParams.Add(New CRParameter("TEXTDELIMITEROTHER", CStr(CType(s, EDICRObjectIcon).TextDelimiterTypeOther)))
            vbParams.Add(New CRParameter("EDIFILEPATH", CType(s, EDICRObjectIcon).EDIFilePath))
            vbParams.Add(New CRParameter("OUTPUTTEXTFILE", CType(s, EDICRObjectIcon).TextOutputPath))
            vbParams.Add(New CRParameter("EDISCHEMAPATH", CType(s, EDICRObjectIcon).EDISchema))


            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write onwrite
            vbParams.Clear()
            pf.Parameters = Nothing
            ' The on-write template receives the icon's Name under OBJECTNAME, the same value that
            ' other sections pass as DESCRIPTION.
            vbCodeList = cs.ItemData("EDI_OnWrite")
            vbParams.Clear()
            pf.Parameters = Nothing

            vbParams.Add(New CRParameter("ALIAS", s.Alias))
            vbParams.Add(New CRParameter("OBJECTNAME", s.Name))
            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write cleanup
            vbParams.Clear()
            pf.Parameters = Nothing
            vbCodeList = cs.ItemData("TextClassCleanup")
            vbParams.Clear()
            pf.Parameters = Nothing

            vbParams.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write set write key
            vbParams.Clear()
            pf.Parameters = Nothing
            ' The set-write-key, clear and generic-functions templates are appended as they are,
            ' in the same order as in the job-parameter class.
            vbCodeList = cs.ItemData("TextClassSetWriteKey")
            result.Append(vbCodeList.GetCode & sNewLine)

            'Write clear class
            vbCodeList = cs.ItemData("TextClassClear")
            result.Append(vbCodeList.GetCode & sNewLine)

            'Write generic functions
            vbCodeList = cs.ItemData("TextClassGenericFunctions")
            result.Append(vbCodeList.GetCode & sNewLine)

            'Write field properties
            FileList = ExtractFileStructure(s)
            ' As in the job-parameter class, field properties form a second per-field pass that
            ' reuses the FLDNAME and FLDTYPE pair from the declarations.
            For Each ff In FileList
                vbParams.Clear()
                pf.Parameters = Nothing
                vbCodeList = cs.ItemData("GenericFieldProperties")
                vbParams.Add(New CRParameter("FLDNAME", ff.AliasColumnName))
                vbParams.Add(New CRParameter("FLDTYPE", ff.MapDataTypeToVB()))
                pf.Parameters = vbParams
                sJobInfo = pf.Replace(vbCodeList.GetCode)
                result.Append(sJobInfo & sNewLine)
            Next


            'Write read header
            vbCodeList = cs.ItemData("TextClassReadHeader")
            result.Append(vbCodeList.GetCode & sNewLine)

            'Write read set default values
            FileList = ExtractFileStructure(s)
            ' The read routine begins by setting each field to the default value from
            ' MapDataTypeToDefaultValue, before the begin-read template is appended.
            For Each ff In FileList
                vbParams.Clear()
                pf.Parameters = Nothing
                vbCodeList = cs.ItemData("GenericFieldInitialize")
                vbParams.Add(New CRParameter("FLDNAME", ff.AliasColumnName))
                vbParams.Add(New CRParameter("INITVAL", ff.MapDataTypeToDefaultValue()))
                pf.Parameters = vbParams
                sJobInfo = pf.Replace(vbCodeList.GetCode)
                result.Append(sJobInfo & sNewLine)

            Next


            'Write begin read
            vbParams.Clear()
            pf.Parameters = Nothing
            vbCodeList = cs.ItemData("TextClassBeginRead")
            result.Append(vbCodeList.GetCode & sNewLine)

            'Write get fields
            FileList = ExtractFileStructure(s)
            ' For each field, the get-field template gets DEFAULTTO, the same default used above,
            ' and a COMPARETYPE operator chosen from the field's type index.
            For Each ff In FileList
                vbParams.Clear()
                pf.Parameters = Nothing
                vbCodeList = cs.ItemData("TextClassGetFieldCode")
                vbParams.Add(New CRParameter("FLDNAME", ff.AliasColumnName))
                vbParams.Add(New CRParameter("DEFAULTTO", ff.MapDataTypeToDefaultValue()))
                ' Fields whose index is iStringDataType get the operator "Is" and all others get
                ' "="; for example, a field that maps to iStringDataType yields COMPARETYPE "Is",
                ' while any other mapped type yields "=".
                If ff.MapDataTypeToIndex() = eDataTypeIndex.iStringDataType Then
                    vbParams.Add(New CRParameter("COMPARETYPE", "Is"))
                Else
                    vbParams.Add(New CRParameter("COMPARETYPE", "="))
                End If
                pf.Parameters = vbParams
                sJobInfo = pf.Replace(vbCodeList.GetCode)
                result.Append(sJobInfo & sNewLine)


                ' A date/time format line follows the get-field code only when the field's
                ' Datatype is exactly "DateTime" and the icon's DateTimeFormat is neither Nothing
                ' nor blank after Trim; a format of "   " therefore adds nothing.
                If ff.Datatype = "DateTime" Then
                    If s IsNot Nothing AndAlso CType(s, TextCRObjectIcon).DateTimeFormat IsNot Nothing Then
                        If CType(s, TextCRObjectIcon).DateTimeFormat.Trim <> "" Then
                            vbCodeList = cs.ItemData("GenericDateTimeFormat")
                            ' DATETIMEFORMAT is added to this field's parameter list without
                            ' clearing it first, and pf.Parameters is not reassigned before
                            ' Replace, so the list also still holds the field's FLDNAME, DEFAULTTO
                            ' and COMPARETYPE.
                            vbParams.Add(New CRParameter("DATETIMEFORMAT", CType(s, TextCRObjectIcon).DateTimeFormat))
                            sJobInfo = pf.Replace(vbCodeList.GetCode)
                            result.Append(sJobInfo & sNewLine)
                        End If
                    End If
                End If
            Next

            'Write read footer
            vbParams.Clear()
            pf.Parameters = Nothing
            ' The read footer closes the read routine with only ALIAS supplied.
            vbCodeList = cs.ItemData("TextClassReadFooter")
            vbParams.Clear()
            pf.Parameters = Nothing

            vbParams.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)

            'Write write header
            vbParams.Clear()
            pf.Parameters = Nothing
            vbCodeList = cs.ItemData("TextClassWriteHeader")
            result.Append(vbCodeList.GetCode & sNewLine)

            'Write write set fields
            FileList = ExtractFileStructure(s)
            ' Writes the same per-field set lines as the job-parameter class, but from the
            ' text-class template.
            For Each ff In FileList
                vbParams.Clear()
                pf.Parameters = Nothing
                vbCodeList = cs.ItemData("TextClassWriteSetFields")
                vbParams.Add(New CRParameter("FLDNAME", ff.AliasColumnName))
                pf.Parameters = vbParams
                sJobInfo = pf.Replace(vbCodeList.GetCode)

                result.Append(sJobInfo & sNewLine)
            Next

            'Write write footer
            vbParams.Clear()
            pf.Parameters = Nothing
            vbCodeList = cs.ItemData("TextClassWriteFooter")
            vbParams.Clear()
            pf.Parameters = Nothing


            vbParams.Add(New CRParameter("ALIAS", s.Alias))
            pf.Parameters = vbParams
            sJobInfo = pf.Replace(vbCodeList.GetCode)
            result.Append(sJobInfo & sNewLine)


            'Write end class
            vbParams.Clear()
            pf.Parameters = Nothing
            ' Appended as it is to close the generated class; the returned string ends with its
            ' newline.
            vbCodeList = cs.ItemData("TextClassEndClass")
            result.Append(vbCodeList.GetCode & sNewLine)


            Return result.ToString
        End Function


    End Class

End Namespace
