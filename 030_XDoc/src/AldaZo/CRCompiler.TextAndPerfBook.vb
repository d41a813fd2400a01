' Generates source text for a record class bound to a text-file data object. Two variants exist:
' BuildTEXTClass for delimited or fixed text files, and BuildPERFBOOKClass for PerfBook files.
' Each function takes named code templates from the CRCodeItemCollection, fills their placeholders
' through CRParameterFunctions.Replace, and appends the results in order to one StringBuilder. The
' order of appends is the order of the generated class: header, field declarations, New,
' Initialize, data reader, cleanup, helpers, properties, Read, Write, then End Class. Both
' functions reuse one parameter collection: they clear it and detach it from pf before each
' template, then attach it again before calling Replace.
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Web
Imports System.Windows.Forms
Imports XDoc.ERPAdapter
Imports XDoc.ERPAdapter.ERPAdapters
Imports XDoc.CRmacros.CRMacros
Imports XDoc.CRDatabase.CRDatabase
Imports XDoc.BradaVex.BradaVex
Imports LanraTor.LanraTor
Imports CRFs.CRStructure
Imports XDoc.CREvaluator.CREvaluator
Imports XDoc.CRWizard.CRWizard
Imports XDoc.CRJoin.CRJoin
Imports XDoc.QueryDesignObjects.Functions
Imports XDoc.CRHash.CRHash
Imports XDoc.CRText.CRTextFile
Imports XDoc.RTL.RTLDataDictionary

Namespace AldaZo
Partial Public Class CRCompiler


#Region "BUILD TEXT CLASS FUNCTION"

    ''' <summary>
    ''' Returns the full class text for a text-file object. s must be a TextCRObjectIcon, because
    ''' the Initialize, Read and Write sections cast it with DirectCast, which throws
    ''' InvalidCastException on any other type. cs must contain every template name requested here.
    ''' A field list from ExtractFileStructure(s) with no fields still gives a class with all
    ''' headers and footers but no per-field code.
    ''' </summary>
    Private Function BuildTEXTClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

        Dim NewClass As String
        Dim Method As CRCodeItem
        ' Shared scratch collection for template parameters. It is cleared and handed to pf again
        ' before each Replace, so values from one template do not carry into the next.
        Dim CodeMethod As New CRParametersCollection
        Dim builder As New System.Text.StringBuilder
        Dim field As FileStructure
        Dim fs As CRFileStructure
        ' Every appended snippet ends with a newline, so the templates themselves need no trailing
        ' line break.
        Dim nl As String = ControlChars.NewLine


        Dim SQL As New SQLBuilder(s)


        'Start New Class
        Method = cs.ItemData("TextClassHeader")
        ' pf.Parameters is set to Nothing while CodeMethod is refilled, and assigned again only
        ' when the collection is complete. The Replace call on the next template then sees exactly
        ' this set of parameters.
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        CodeMethod.Add(New CRParameter("DESCRIPTION", s.Name))
        CodeMethod.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = CodeMethod
        ' GetCode returns the raw template text. Replace substitutes ALIAS, DESCRIPTION and
        ' JOBNAME into it to form the class header.
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)

        ' The file structure is extracted again before each per-field loop. Every loop enumerates
        ' the same fields in the order the structure returns them, so declarations, properties and
        ' read/write code line up field by field.
        fs = ExtractFileStructure(s)
        For Each field In fs
            CodeMethod.Clear()
            pf.Parameters = Nothing
            Method = cs.ItemData("GenericFieldDeclaration")
            CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
            CodeMethod.Add(New CRParameter("FLDTYPE", field.MapDataTypeToVB))
            pf.Parameters = CodeMethod
            NewClass = pf.Replace(Method.GetCode)
            builder.Append(NewClass & nl)
        Next


        'Class New
        Method = cs.ItemData("TextClassNew")
        ' A template appended straight from GetCode, with no Replace call. Any placeholders in it
        ' stay unsubstituted.
        builder.Append(Method.GetCode & nl)


        'Class Initialize
        Method = cs.ItemData("TextClassInitializeHeader")
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)
        CodeMethod.Clear()
        pf.Parameters = Nothing
        ' Example of the per-field output: a file with three fields gives three Initialize entries
        ' here, along with three declarations, three properties, three initial values, three
        ' get-field snippets and three write snippets elsewhere.
        fs = ExtractFileStructure(s)
        For Each field In fs
            CodeMethod.Clear()
            pf.Parameters = Nothing
            Method = cs.ItemData("TextClassInitializeFields")
            CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
            CodeMethod.Add(New CRParameter("FLDTYPE", field.MapDataTypeToVB))
            CodeMethod.Add(New CRParameter("FLDISKEY", field.IsKey.ToString))
            CodeMethod.Add(New CRParameter("FLDSIZE", field.ColumnSize.ToString))
            CodeMethod.Add(New CRParameter("FLDDEC", field.ColumnDecs.ToString))
            pf.Parameters = CodeMethod
            NewClass = pf.Replace(Method.GetCode)
            builder.Append(NewClass & nl)
        Next

        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("TextClassInitializeFooter")
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("JOBNAME", JobName))
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        ' The footer needs the file-reading options of the text object. Each is turned into its
        ' string form, so Boolean flags arrive as "True" or "False" and enum values as their
        ' member names.
        CodeMethod.Add(New CRParameter("EOFMARKER", DirectCast(s, TextCRObjectIcon).EOFMarker.ToString))
        CodeMethod.Add(New CRParameter("FIRSTRECORDISHEADINGS", DirectCast(s, TextCRObjectIcon).FirstRowColumnHeaders.ToString))
        CodeMethod.Add(New CRParameter("STRINGSWRAPPEDIN", DirectCast(s, TextCRObjectIcon).StringsWrappedIn.ToString))
        CodeMethod.Add(New CRParameter("STRINGSWRAPPEDINCHAR", DirectCast(s, TextCRObjectIcon).StringsWrappedInChar.ToString))
        CodeMethod.Add(New CRParameter("TEXTDELIMITER", DirectCast(s, TextCRObjectIcon).DelimiterType.ToString))
        CodeMethod.Add(New CRParameter("TEXTDELIMITEROTHER", DirectCast(s, TextCRObjectIcon).DelimiterTypeOther.ToString))

        ' Is compares object references. This branch is taken only when the object's Encoding is
        ' the same instance that GetEncoding(1252) returns here. In that case the literal call
        ' text is emitted, and in every other case the TextEncoding value's string form is used.
        If DirectCast(s, TextCRObjectIcon).Encoding Is System.Text.Encoding.GetEncoding(1252) Then
            CodeMethod.Add(New CRParameter("TEXTENCODING", "GetEncoding(1252)"))
        Else
            CodeMethod.Add(New CRParameter("TEXTENCODING", DirectCast(s, TextCRObjectIcon).TextEncoding.ToString))
        End If

        CodeMethod.Add(New CRParameter("SKIPBLANKROWS", DirectCast(s, TextCRObjectIcon).SkipBlankRows.ToString))
        ' CStr converts the numeric row count into its plain digit text, for example 2 becomes
        ' "2".
        CodeMethod.Add(New CRParameter("SKIPHEADERROWS", CStr(DirectCast(s, TextCRObjectIcon).SkipHeaderRows)))
        CodeMethod.Add(New CRParameter("STOPREADINGATFIRSTBLANKROW", DirectCast(s, TextCRObjectIcon).StopReadingAtFirstBlankRow.ToString))
        CodeMethod.Add(New CRParameter("TEXTLAYOUT", DirectCast(s, TextCRObjectIcon).LayoutType.ToString))
        ' The data-reader flag is fixed to the text "False" for this class, in both the Initialize
        ' footer and the ExecuteDataReader template.
        CodeMethod.Add(New CRParameter("RUNEDIJOBFLAG", "False"))
        CodeMethod.Add(New CRParameter("FLUSHAFTERXROWS", DirectCast(s, TextCRObjectIcon).FlushAfterXRows.ToString))

        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)

        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("TEXTClassExecuteDataReader")

        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        CodeMethod.Add(New CRParameter("DESCRIPTION", s.Name))
        CodeMethod.Add(New CRParameter("RUNEDIJOBFLAG", "False"))
        ' The apostrophe is the Visual Basic comment mark. Wherever the ExecuteDataReader template
        ' puts COMMENTONOFF at the start of a line, that generated line becomes a comment.
        CodeMethod.Add(New CRParameter("COMMENTONOFF", "'"))

        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)

        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("TextClassCleanup")
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)


        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("TextClassSetWriteKey")
        ' SetWriteKey, Clear and the generic helper functions need no per-object values, so they
        ' are appended unchanged.
        builder.Append(Method.GetCode & nl)

        Method = cs.ItemData("TextClassClear")
        builder.Append(Method.GetCode & nl)

        Method = cs.ItemData("TextClassGenericFunctions")
        builder.Append(Method.GetCode & nl)

        ' One property per field, using the same name and VB type as the declarations emitted
        ' earlier.
        fs = ExtractFileStructure(s)
        For Each field In fs
            CodeMethod.Clear()
            pf.Parameters = Nothing
            Method = cs.ItemData("GenericFieldProperties")
            CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
            CodeMethod.Add(New CRParameter("FLDTYPE", field.MapDataTypeToVB))
            pf.Parameters = CodeMethod
            NewClass = pf.Replace(Method.GetCode)
            builder.Append(NewClass & nl)
        Next


        'Begin Read
        Method = cs.ItemData("TextClassReadHeader")
        builder.Append(Method.GetCode & nl)

        ' Inside the Read section, each field is first reset to the default value for its data
        ' type. This happens before the BeginRead template and the per-field get code.
        fs = ExtractFileStructure(s)
        For Each field In fs
            CodeMethod.Clear()
            pf.Parameters = Nothing
            Method = cs.ItemData("GenericFieldInitialize")
            CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
            CodeMethod.Add(New CRParameter("INITVAL", field.MapDataTypeToDefaultValue))
            pf.Parameters = CodeMethod
            NewClass = pf.Replace(Method.GetCode)
            builder.Append(NewClass & nl)
        Next
        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("TextClassBeginRead")
        builder.Append(Method.GetCode & nl)
        ' Each field gets a get-field snippet. DateTime fields may also get a format snippet
        ' directly after it.
        fs = ExtractFileStructure(s)
        For Each field In fs
            CodeMethod.Clear()
            pf.Parameters = Nothing
            Method = cs.ItemData("TextClassGetFieldCode")
            CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
            CodeMethod.Add(New CRParameter("DEFAULTTO", field.MapDataTypeToDefaultValue))
            ' The comparison operator depends on the data type. String fields get "Is", which
            ' compares references in Visual Basic, and every other type gets "=", which compares
            ' values.
            If field.MapDataTypeToIndex() = eDataTypeIndex.iStringDataType Then
                CodeMethod.Add(New CRParameter("COMPARETYPE", "Is"))
            Else
                CodeMethod.Add(New CRParameter("COMPARETYPE", "="))
            End If
            pf.Parameters = CodeMethod
            NewClass = pf.Replace(Method.GetCode)
            builder.Append(NewClass & nl)
            ' The date format snippet is added only when the field's Datatype is exactly
            ' "DateTime" and the object has a DateTimeFormat that is not Nothing and not blank
            ' after trimming. A format of "  " therefore emits nothing extra.
            If field.Datatype = "DateTime" Then
                If Not s Is Nothing Then
                    If Not DirectCast(s, TextCRObjectIcon).DateTimeFormat Is Nothing Then
                        If DirectCast(s, TextCRObjectIcon).DateTimeFormat.Trim <> "" Then
                            Method = cs.ItemData("GenericDateTimeFormat")
                            ' DATETIMEFORMAT is added to the same CodeMethod collection that
                            ' pf.Parameters was last set to, and pf.Parameters is not assigned
                            ' again before the next Replace. The FLDNAME, DEFAULTTO and
                            ' COMPARETYPE entries for this field are still in the collection at
                            ' that point.
                            CodeMethod.Add(New CRParameter("DATETIMEFORMAT", DirectCast(s, TextCRObjectIcon).DateTimeFormat))
                            NewClass = pf.Replace(Method.GetCode)
                            builder.Append(NewClass & nl)
                        End If
                    End If
                End If
            End If
        Next

        CodeMethod.Clear()
        pf.Parameters = Nothing
        ' The read footer takes only ALIAS. The next section starts by clearing the collection
        ' again.
        Method = cs.ItemData("TextClassReadFooter")
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)

        'Begin Write 
        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("TextClassWriteHeader")
        builder.Append(Method.GetCode & nl)

        fs = ExtractFileStructure(s)
        For Each field In fs
            ' For writing, DateTime fields use a separate template that receives the object's
            ' DateTimeFormat as it is, with no blank check. All other fields use the plain
            ' set-fields template with the name only.
            If field.Datatype = "DateTime" Then
                CodeMethod.Clear()
                pf.Parameters = Nothing
                Method = cs.ItemData("TextClassWriteSetFieldsDateTime")
                CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
                ' This cast also requires s to be a TextCRObjectIcon.
                CodeMethod.Add(New CRParameter("DATETIMEFORMAT", DirectCast(s, TextCRObjectIcon).DateTimeFormat))
                pf.Parameters = CodeMethod
                NewClass = pf.Replace(Method.GetCode)
                builder.Append(NewClass & nl)
            Else
                CodeMethod.Clear()
                pf.Parameters = Nothing
                Method = cs.ItemData("TextClassWriteSetFields")
                CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
                pf.Parameters = CodeMethod
                NewClass = pf.Replace(Method.GetCode)
                builder.Append(NewClass & nl)
            End If
        Next

        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("TextClassWriteFooter")
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)

        'End Class
        CodeMethod.Clear()
        pf.Parameters = Nothing
        ' The closing template has no parameters and ends the generated class.
        Method = cs.ItemData("TextClassEndClass")
        builder.Append(Method.GetCode & nl)

        ' The result is the concatenation of every snippet in append order, each followed by
        ' ControlChars.NewLine.
        Return builder.ToString

    End Function

#End Region

#Region "BUILD PERFBOOK TEXT CLASS FUNCTION"

    ''' <summary>
    ''' Builds the class text for a PerfBook object, following the same section order as
    ''' BuildTEXTClass but with PerfBooks-specific templates. Here s is cast to PerfBookCRObjectIcon
    ''' only in the DateTime read branch. All file-reading options are fixed literals rather than
    ''' values read from the object.
    ''' </summary>
    Private Function BuildPERFBOOKClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

        Dim NewClass As String
        Dim Method As CRCodeItem
        Dim CodeMethod As New CRParametersCollection
        Dim builder As New System.Text.StringBuilder
        Dim field As FileStructure
        Dim fs As CRFileStructure
        Dim nl As String = ControlChars.NewLine


        Dim SQL As New SQLBuilder(s)


        'Start New Class
        Method = cs.ItemData("PerfBooksClassHeader")
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        CodeMethod.Add(New CRParameter("DESCRIPTION", s.Name))
        CodeMethod.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)

        fs = ExtractFileStructure(s)
        For Each field In fs
            CodeMethod.Clear()
            pf.Parameters = Nothing
            Method = cs.ItemData("GenericFieldDeclaration")
            CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
            CodeMethod.Add(New CRParameter("FLDTYPE", field.MapDataTypeToVB))
            pf.Parameters = CodeMethod
            NewClass = pf.Replace(Method.GetCode)
            builder.Append(NewClass & nl)
        Next


        'Class New
        Method = cs.ItemData("PerfBooksClassNew")
        builder.Append(Method.GetCode & nl)


        'Class Initialize
        Method = cs.ItemData("PerfBooksClassInitializeHeader")
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)

        CodeMethod.Clear()
        pf.Parameters = Nothing
        ' Same per-field Initialize entry as in the text class: name, VB type, key flag, size and
        ' decimals, each as a string.
        fs = ExtractFileStructure(s)
        For Each field In fs
            CodeMethod.Clear()
            pf.Parameters = Nothing
            Method = cs.ItemData("PerfBooksClassInitializeFields")
            CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
            CodeMethod.Add(New CRParameter("FLDTYPE", field.MapDataTypeToVB))
            CodeMethod.Add(New CRParameter("FLDISKEY", field.IsKey.ToString))
            CodeMethod.Add(New CRParameter("FLDSIZE", field.ColumnSize.ToString))
            CodeMethod.Add(New CRParameter("FLDDEC", field.ColumnDecs.ToString))
            pf.Parameters = CodeMethod
            NewClass = pf.Replace(Method.GetCode)
            builder.Append(NewClass & nl)
        Next

        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("PerfBooksClassInitializeFooter")
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("JOBNAME", JobName))
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        ' These options are constants, so every generated PerfBook class reads with the same
        ' settings whatever the object holds. Examples are the "DOS" end-of-file marker, an
        ' "Other" delimiter, the GetEncoding(1252) text and Delimited layout.
        CodeMethod.Add(New CRParameter("EOFMARKER", "DOS"))
        CodeMethod.Add(New CRParameter("FIRSTRECORDISHEADINGS", "False"))
        CodeMethod.Add(New CRParameter("STRINGSWRAPPEDIN", "False"))
        CodeMethod.Add(New CRParameter("STRINGSWRAPPEDINCHAR", "0"))
        CodeMethod.Add(New CRParameter("TEXTDELIMITER", "Other"))
        CodeMethod.Add(New CRParameter("TEXTDELIMITEROTHER", "0"))
        ' The encoding is always emitted as the literal call text. No comparison with the object's
        ' own encoding is made, unlike in the text class.
        CodeMethod.Add(New CRParameter("TEXTENCODING", "GetEncoding(1252)"))
        CodeMethod.Add(New CRParameter("SKIPBLANKROWS", "True"))
        CodeMethod.Add(New CRParameter("SKIPHEADERROWS", "0"))
        CodeMethod.Add(New CRParameter("TEXTLAYOUT", "Delimited"))
        CodeMethod.Add(New CRParameter("RUNEDIJOBFLAG", "False"))

        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)

        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("PerfBooksClassExecuteDataReader")

        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        CodeMethod.Add(New CRParameter("DESCRIPTION", s.Name))
        CodeMethod.Add(New CRParameter("RUNEDIJOBFLAG", "False"))
        ' Same as in the text class: the data-reader flag is "False" and COMMENTONOFF is the
        ' apostrophe comment mark.
        CodeMethod.Add(New CRParameter("COMMENTONOFF", "'"))

        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)

        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("PerfBooksClassCleanup")
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)


        CodeMethod.Clear()
        pf.Parameters = Nothing
        ' Appended without substitution, as in the text class.
        Method = cs.ItemData("PerfBooksClassSetWriteKey")
        builder.Append(Method.GetCode & nl)

        Method = cs.ItemData("PerfBooksClassClear")
        builder.Append(Method.GetCode & nl)

        Method = cs.ItemData("PerfBooksClassGenericFunctions")
        builder.Append(Method.GetCode & nl)

        fs = ExtractFileStructure(s)
        For Each field In fs
            CodeMethod.Clear()
            pf.Parameters = Nothing
            Method = cs.ItemData("GenericFieldProperties")
            CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
            CodeMethod.Add(New CRParameter("FLDTYPE", field.MapDataTypeToVB))
            pf.Parameters = CodeMethod
            NewClass = pf.Replace(Method.GetCode)
            builder.Append(NewClass & nl)
        Next


        'Begin Read
        Method = cs.ItemData("PerfBooksClassReadHeader")
        builder.Append(Method.GetCode & nl)

        fs = ExtractFileStructure(s)
        For Each field In fs
            CodeMethod.Clear()
            pf.Parameters = Nothing
            Method = cs.ItemData("GenericFieldInitialize")
            CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
            CodeMethod.Add(New CRParameter("INITVAL", field.MapDataTypeToDefaultValue))
            pf.Parameters = CodeMethod
            NewClass = pf.Replace(Method.GetCode)
            builder.Append(NewClass & nl)
        Next
        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("PerfBooksClassBeginRead")
        builder.Append(Method.GetCode & nl)
        ' The PerfBooks get-field template also receives the column's position.
        fs = ExtractFileStructure(s)
        For Each field In fs
            CodeMethod.Clear()
            pf.Parameters = Nothing
            Method = cs.ItemData("PerfBooksClassGetFieldCode")
            ' The ordinal is found by looking up the field's alias name in fs on each pass and
            ' converting the result with CStr. The position passed is therefore whatever IndexOf
            ' reports for that name in the current structure, not a separate loop counter.
            CodeMethod.Add(New CRParameter("COLUMNORDINAL", CStr(fs.IndexOf(field.AliasColumnName))))
            CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
            CodeMethod.Add(New CRParameter("DEFAULTTO", field.MapDataTypeToDefaultValue))
            If field.MapDataTypeToIndex() = eDataTypeIndex.iStringDataType Then
                CodeMethod.Add(New CRParameter("COMPARETYPE", "Is"))
            Else
                CodeMethod.Add(New CRParameter("COMPARETYPE", "="))
            End If
            pf.Parameters = CodeMethod
            NewClass = pf.Replace(Method.GetCode)
            builder.Append(NewClass & nl)
            ' The date format snippet follows the same rules as in the text class: Datatype must
            ' be exactly "DateTime" and the format must be non-blank. Here s must be a
            ' PerfBookCRObjectIcon when this branch is reached.
            If field.Datatype = "DateTime" Then
                If Not s Is Nothing Then
                    If Not DirectCast(s, PerfBookCRObjectIcon).DateTimeFormat Is Nothing Then
                        If DirectCast(s, PerfBookCRObjectIcon).DateTimeFormat.Trim <> "" Then
                            Method = cs.ItemData("GenericDateTimeFormat")
                            CodeMethod.Add(New CRParameter("DATETIMEFORMAT", DirectCast(s, PerfBookCRObjectIcon).DateTimeFormat))
                            ' As in the text class, pf.Parameters is not assigned again here. The
                            ' format parameter is appended to the collection already in use for
                            ' this field.
                            NewClass = pf.Replace(Method.GetCode)
                            builder.Append(NewClass & nl)
                        End If
                    End If
                End If
            End If
        Next

        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("PerfBooksClassReadFooter")
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)

        'Begin Write 
        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("PerfBooksClassWriteHeader")
        builder.Append(Method.GetCode & nl)

        fs = ExtractFileStructure(s)
        ' Unlike the text class, every field, DateTime included, gets the same write template with
        ' only its name. No date format is passed when writing.
        For Each field In fs
            CodeMethod.Clear()
            pf.Parameters = Nothing
            Method = cs.ItemData("PerfBooksClassWriteSetFields")
            CodeMethod.Add(New CRParameter("FLDNAME", field.AliasColumnName))
            pf.Parameters = CodeMethod
            NewClass = pf.Replace(Method.GetCode)
            builder.Append(NewClass & nl)
        Next

        CodeMethod.Clear()
        pf.Parameters = Nothing
        ' The write footer, like the read footer, is filled with the alias alone.
        Method = cs.ItemData("PerfBooksClassWriteFooter")
        CodeMethod.Clear()
        pf.Parameters = Nothing
        CodeMethod.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = CodeMethod
        NewClass = pf.Replace(Method.GetCode)
        builder.Append(NewClass & nl)

        'End Class
        CodeMethod.Clear()
        pf.Parameters = Nothing
        Method = cs.ItemData("PerfBooksClassEndClass")
        builder.Append(Method.GetCode & nl)

        ' Returns the finished PerfBook class text, with each section in the same order as the
        ' text class.
        Return builder.ToString

    End Function

#End Region

End Class
End Namespace
