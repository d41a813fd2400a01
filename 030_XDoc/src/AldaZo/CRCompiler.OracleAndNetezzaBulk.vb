' Generates the VB.NET source text of a loader class for an ORCL icon and for an NZBULK icon. It
' pulls named code templates from the supplied CRCodeItemCollection, fills their placeholders
' through CRParameterFunctions.Replace, and appends each result, followed by CRLF, to a
' StringBuilder. Both functions emit the same section sequence: class header, per-field
' declarations, constructor, initialization, cleanup, helper functions, per-field properties, the
' read block, the write block and the class end. They differ in the loader-specific initialize
' footer, in the extra run-command section, and in how NZBULK writes DateTime fields. The icon
' passed in must be of the matching subtype, because the loader-specific parts cast it with CType.
Imports CRWizard
Imports CRFs
Imports EvmeLio
Imports CRText
Imports LanraTor
Imports LanraTor.LanraTor
Imports CRJoin
Imports QueryDesignObjects
Imports System.Text
Imports System.Web
Imports DralaVio
Imports CRHash
Imports RSIDataControls
Imports CRFusion
Imports BradaVex
Imports CREncryption
Imports System.IO

Namespace AldaZo
Partial Public Class CRCompiler

    ''' <summary>
    ''' Builds the VB.NET class used to do the ORCL data load.
    ''' </summary>
    ''' <param name="JobName"></param>
    ''' <param name="s"></param>
    ''' <param name="cs"></param>
    ''' <param name="pf"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BuildORCLClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        ' Seven tab characters, prefixed to each control-file header line injected into the
        ' ORCLHEADER placeholder below so that it sits indented inside the generated code.
        Dim tabs As String = vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab
        Dim TempString As String
        Dim ci As CRCodeItem
        Dim ps As CRParametersCollection
        Dim sb As System.Text.StringBuilder
        Dim sf As CRFs.CRStructure.FileStructure
        Dim fs As CRFs.CRStructure.CRFileStructure
        Dim sbCF As SQLBuilder
        Dim ILines As System.Collections.ArrayList
        Dim CurrentTabs As String
        Dim Line As String
        Dim nl As String

        ' ps is the single parameter collection reused for every template in this function; it is
        ' cleared and re-attached to pf before each fill, so a key set for one template never
        ' carries into the next.
        ps = New CRParametersCollection
        sb = New System.Text.StringBuilder
        nl = vbCrLf
        sbCF = New SQLBuilder(s)

        ' The class header is filled with the alias, the icon's display name and the job name.
        ' Every later append follows in sequence, so the order of the steps below is the order of
        ' the members in the generated class.
        ci = cs.ItemData("TextClassHeader")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New CRParameter("ALIAS", s.Alias))
        ps.Add(New CRParameter("DESCRIPTION", s.Name))
        ps.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)

        ' Need to add the fields found in the business layout
        ' GenericFieldDeclaration code item
        fs = ExtractFileStructure(s)
        ' One declaration per field of the icon's file structure, using its alias column name and
        ' the VB type mapped from its data type. For fields A, B and C this appends three filled
        ' copies of GenericFieldDeclaration in that order.
        For Each sf In fs
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("GenericFieldDeclaration")
            ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
            ps.Add(New CRParameter("FLDTYPE", sf.MapDataTypeToVB))
            pf.Parameters = ps
            TempString = pf.Replace(ci.GetCode)
            sb.Append(TempString & nl)
        Next

        ' Now add the standard methods
        ' TextClassNew
        ci = cs.ItemData("TextClassNew")
        ' No placeholders are filled here: the constructor template is appended exactly as stored,
        ' without a call to pf.Replace.
        sb.Append(ci.GetCode & nl)

        ' TextClassInitializeHeader
        ci = cs.ItemData("TextClassInitializeHeader")
        ps.Clear()
        pf.Parameters = Nothing
        ' The initialize header needs only the job name.
        ps.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)
        ' Need to add the fields found in the business layout
        ' TextClassInitializeFields code item
        ps.Clear()
        pf.Parameters = Nothing
        ' The field list is fetched again rather than reused, as in every per-field section below,
        ' so each section walks whatever ExtractFileStructure returns at that point.
        fs = ExtractFileStructure(s)
        ' Each field's key flag, size and decimal count are passed as text from ToString. For
        ' example, a key column of size 10 with 2 decimals gives FLDISKEY "True", FLDSIZE "10" and
        ' FLDDEC "2".
        For Each sf In fs
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("TextClassInitializeFields")
            ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
            ps.Add(New CRParameter("FLDTYPE", sf.MapDataTypeToVB))
            ps.Add(New CRParameter("FLDISKEY", sf.IsKey.ToString))
            ps.Add(New CRParameter("FLDSIZE", sf.ColumnSize.ToString))
            ps.Add(New CRParameter("FLDDEC", sf.ColumnDecs.ToString))
            pf.Parameters = ps
            TempString = pf.Replace(ci.GetCode)
            sb.Append(TempString & nl)
        Next

        ps.Clear()
        pf.Parameters = Nothing
        ' ORCLClassInitializeFooter
        ci = cs.ItemData("ORCLClassInitializeFooter")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New CRParameter("JOBNAME", JobName))
        ps.Add(New CRParameter("ALIAS", s.Alias))
        ' The loader the icon names runs once the control file is written.
        ps.Add(New CRParameter("COMMAND", NotNull(CType(s, ORCLCRObjectIcon).Command).Replace("""", """""")))
        ' The command-line arguments get the same quote doubling as the command.
        ps.Add(New CRParameter("COMMANDLINEARGS", NotNull(CType(s, ORCLCRObjectIcon).CommandLineArgs).Replace("""", """""")))
        ps.Add(New CRParameter("EOFMARKER", CType(s, ORCLCRObjectIcon).EOLMarker.ToString))
        ' Only Comma and Tab are mapped by name; any other TerminatedBy value falls back to
        ' "Comma", so the template only ever receives one of these two delimiter types.
        If CType(s, ORCLCRObjectIcon).TerminatedBy = ORCLCRObjectIcon.ORCLDelimiters.Comma Then
            ps.Add(New CRParameter("DELIMITERTYPE", "Comma"))
        ElseIf CType(s, ORCLCRObjectIcon).TerminatedBy = ORCLCRObjectIcon.ORCLDelimiters.Tab Then
            ps.Add(New CRParameter("DELIMITERTYPE", "Tab"))
        Else
            ps.Add(New CRParameter("DELIMITERTYPE", "Comma"))
        End If
        ' Asc reads only the first character of StringsEnclosedBy, so a value of " yields 34 and
        ' any further characters are ignored. The non-empty check keeps Asc from being called
        ' without a character.
        If CType(s, ORCLCRObjectIcon).StringsEnclosedBy <> "" Then
            ps.Add(New CRParameter("STRINGSWRAPPEDIN", "True"))
            ps.Add(New CRParameter("STRINGSWRAPPEDINCHAR", Asc(CType(s, ORCLCRObjectIcon).StringsEnclosedBy)))
        Else
            ' Without an enclosing character the flag is False and the code is 0, passed here as
            ' an Integer rather than as text.
            ps.Add(New CRParameter("STRINGSWRAPPEDIN", "False"))
            ps.Add(New CRParameter("STRINGSWRAPPEDINCHAR", 0))
        End If
        ' Lines from BuildControlFileHeader are placed verbatim into one block, each prefixed with
        ' the tabs and ended by CRLF. A Nothing result skips this loop.
        ILines = CType(s, ORCLCRObjectIcon).BuildControlFileHeader
        CurrentTabs = ""
        If Not ILines Is Nothing Then
            For Each Line In ILines
                CurrentTabs &= tabs & Line & nl
            Next
        End If
        ' The block always ends with a blank line and a tc.ManualFlush() call, so ORCLHEADER holds
        ' that call even with no header lines. For lines L1 and L2 the block is tabs+L1, tabs+L2,
        ' a blank line, tabs+tc.ManualFlush(), then a blank line.
        CurrentTabs &= nl
        CurrentTabs &= tabs & "tc.ManualFlush()" & nl & nl
        ps.Add(New CRParameter("ORCLHEADER", CurrentTabs))
        pf.Parameters = ps
        ' All ORCL settings gathered above are substituted into the footer template in this single
        ' pass.
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)
        ' TextClassInitializeCleanup
        ps.Clear()
        pf.Parameters = Nothing
        ' The cleanup template, like the read and write footers later on, needs only the alias.
        ci = cs.ItemData("TextClassCleanup")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassSetWriteKeys 
        '''''''''''''''''''''''''''''''''''''''''''
        ps.Clear()
        pf.Parameters = Nothing
        ' The set-write-key, clear and generic-function templates are emitted unchanged, with
        ' nothing attached to pf.
        ci = cs.ItemData("TextClassSetWriteKey")
        sb.Append(ci.GetCode & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassClear 
        '''''''''''''''''''''''''''''''''''''''''''
        ci = cs.ItemData("TextClassClear")
        sb.Append(ci.GetCode & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassGenericFunctions 
        '''''''''''''''''''''''''''''''''''''''''''
        ci = cs.ItemData("TextClassGenericFunctions")
        sb.Append(ci.GetCode & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  GenericFieldProperties 
        '''''''''''''''''''''''''''''''''''''''''''
        fs = ExtractFileStructure(s)
        ' One property per field, using the same name and type pair as the declaration loop
        ' earlier.
        For Each sf In fs
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("GenericFieldProperties")
            ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
            ps.Add(New CRParameter("FLDTYPE", sf.MapDataTypeToVB))
            pf.Parameters = ps
            TempString = pf.Replace(ci.GetCode)
            sb.Append(TempString & nl)
        Next
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassReadHeader 
        '''''''''''''''''''''''''''''''''''''''''''
        ci = cs.ItemData("TextClassReadHeader")
        sb.Append(ci.GetCode & nl)
        ' Column Name  
        ' Value 
        ' Comp Type
        ' Output Index 
        ' Create Condition Statement
        fs = ExtractFileStructure(s)
        ' After the read header, each field gets the GenericFieldInitialize template, with the
        ' default value for its mapped type as INITVAL.
        For Each sf In fs
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("GenericFieldInitialize")
            ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
            ps.Add(New CRParameter("INITVAL", sf.MapDataTypeToDefaultValue))
            pf.Parameters = ps
            TempString = pf.Replace(ci.GetCode)
            sb.Append(TempString & nl)
        Next
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassBeginRead")
        sb.Append(ci.GetCode & nl)

        fs = ExtractFileStructure(s)
        ' Each field's get-field code receives the same type default as DEFAULTTO. COMPARETYPE is
        ' the operator placed in the template: Is when the field's type maps to the string index,
        ' and = for every other type. For example, a string column yields Is and an integer column
        ' yields =.
        For Each sf In fs
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("TextClassGetFieldCode")
            ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
            ps.Add(New CRParameter("DEFAULTTO", sf.MapDataTypeToDefaultValue))
            If sf.MapDataTypeToIndex = eDataTypeIndex.iStringDataType Then
                ps.Add(New CRParameter("COMPARETYPE", "Is"))
            Else
                ps.Add(New CRParameter("COMPARETYPE", "="))
            End If
            pf.Parameters = ps
            TempString = pf.Replace(ci.GetCode)
            sb.Append(TempString & nl)
        Next
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassReadFooter 
        '''''''''''''''''''''''''''''''''''''''''''
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassReadFooter")
        ps.Clear()
        pf.Parameters = Nothing
        ' The read block is closed with the alias filled in.
        ps.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassWriteHeader 
        '''''''''''''''''''''''''''''''''''''''''''
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassWriteHeader")
        sb.Append(ci.GetCode & nl)
        '' One call for each file structure row
        '' Field Name 

        fs = ExtractFileStructure(s)
        ' One write entry per field, keyed only by its alias column name. Unlike the NZBULK
        ' variant, the ORCL class applies no date-time format here.
        For Each sf In fs
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("TextClassWriteSetFields")
            ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
            pf.Parameters = ps
            TempString = pf.Replace(ci.GetCode)
            sb.Append(TempString & nl)
        Next
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassWriteFooter 
        '''''''''''''''''''''''''''''''''''''''''''
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassWriteFooter")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassEndClass 
        '''''''''''''''''''''''''''''''''''''''''''
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassEndClass")
        ' The end-class template closes the generated class, and the whole source is returned as a
        ' single string in append order.
        sb.Append(ci.GetCode & nl)

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Builds the VB.NET class used to do the Netezza Bulk data
    ''' Importer.
    ''' </summary>
    ''' <param name="JobName"></param>
    ''' <param name="s"></param>
    ''' <param name="cs"></param>
    ''' <param name="pf"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BuildNZBULKClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        ' Seven tab characters, prefixed to each generated buf assignment line placed in
        ' NETEZZACONTROLFILECODE.
        Dim tabs As String = vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab
        Dim TempString As String
        Dim ci As CRCodeItem
        Dim ps As CRParametersCollection
        Dim sb As System.Text.StringBuilder
        Dim sf As CRFs.CRStructure.FileStructure
        Dim fs As CRFs.CRStructure.CRFileStructure
        Dim sbCF As SQLBuilder
        Dim ILines As System.Collections.ArrayList
        Dim Line As String
        Dim CN As String
        Dim nl As String

        ' Same reuse of one cleared and re-attached parameter collection as in BuildORCLClass.
        ps = New CRParametersCollection
        sb = New System.Text.StringBuilder
        nl = vbCrLf
        sbCF = New SQLBuilder(s)

        ' Up to the initialize footer, the sections match BuildORCLClass one for one: header,
        ' field declarations, constructor, initialize header and per-field initialization.
        ci = cs.ItemData("TextClassHeader")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New CRParameter("ALIAS", s.Alias))
        ps.Add(New CRParameter("DESCRIPTION", s.Name))
        ps.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)
        ' Need to add the fields found in the business layout
        ' GenericFieldDeclaration code item
        fs = ExtractFileStructure(s)
        For Each sf In fs
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("GenericFieldDeclaration")
            ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
            ps.Add(New CRParameter("FLDTYPE", sf.MapDataTypeToVB))
            pf.Parameters = ps
            TempString = pf.Replace(ci.GetCode)
            sb.Append(TempString & nl)
        Next

        ' Now add the standard methods
        ' TextClassNew
        ci = cs.ItemData("TextClassNew")
        sb.Append(ci.GetCode & nl)

        ' TextClassInitializeHeader
        ci = cs.ItemData("TextClassInitializeHeader")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)
        ' Need to add the fields found in the business layout
        ' TextClassInitializeFields code item
        ps.Clear()
        pf.Parameters = Nothing
        fs = ExtractFileStructure(s)
        For Each sf In fs
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("TextClassInitializeFields")
            ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
            ps.Add(New CRParameter("FLDTYPE", sf.MapDataTypeToVB))
            ps.Add(New CRParameter("FLDISKEY", sf.IsKey.ToString))
            ps.Add(New CRParameter("FLDSIZE", sf.ColumnSize.ToString))
            ps.Add(New CRParameter("FLDDEC", sf.ColumnDecs.ToString))
            pf.Parameters = ps
            TempString = pf.Replace(ci.GetCode)
            sb.Append(TempString & nl)
        Next

        ps.Clear()
        pf.Parameters = Nothing
        ' NZBULKClassInitializeFooter
        ci = cs.ItemData("NZBULKClassInitializeFooter")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New CRParameter("JOBNAME", JobName))
        ps.Add(New CRParameter("ALIAS", s.Alias))
        ps.Add(New CRParameter("EOFMARKER", "DOS"))
        ps.Add(New CRParameter("DELIMITERTYPE", "Other"))
        ps.Add(New CRParameter("CONTROLFILE", CType(s, NZBULKCRObjectIcon).ControlFileName))
        ILines = CType(s, NZBULKCRObjectIcon).BuildControlFile
        CN = ""
        If Not ILines Is Nothing Then
            For Each Line In ILines
                ' Each control-file line becomes a generated statement that appends it, wrapped in
                ' Chr(34) quotes, to buf followed by nl. For example, the line DATAFILE x becomes
                ' tabs followed by buf = buf + "DATAFILE x" + nl. A Nothing result leaves the
                ' placeholder empty.
                CN &= tabs & "buf = buf + " & Chr(34) & Line & Chr(34) & " + nl" & nl
            Next
        End If
        ps.Add(New CRParameter("NETEZZACONTROLFILECODE", CN))
        ' A numeric FieldDelimiter is taken as the decimal code itself, so 124 passes through as
        ' 124. Otherwise AscW of its first character is used, so | also yields 124. A one-digit
        ' value such as 9 is therefore read as code 9, not as the character 9.
        If IsNumeric(CType(s, NZBULKCRObjectIcon).FieldDelimiter) Then
            ps.Add(New CRParameter("DELIMITERTYPEOTHERDECIMALVALUE", CType(s, NZBULKCRObjectIcon).FieldDelimiter))
        Else
            ps.Add(New CRParameter("DELIMITERTYPEOTHERDECIMALVALUE", AscW(CType(s, NZBULKCRObjectIcon).FieldDelimiter).ToString))
        End If
        ' DOUBLE and SINGLE quoting map to codes 34 and 39, the double and single quote
        ' characters. Any other QuotedValue turns wrapping off, with code 0.
        If CType(s, NZBULKCRObjectIcon).QuotedValue = NZBULKCRObjectIcon.NZBULKQuotedValueTypes.DOUBLE Then
            ps.Add(New CRParameter("STRINGSWRAPPEDIN", "True"))
            ps.Add(New CRParameter("STRINGSWRAPPEDINCHAR", "34"))
        ElseIf CType(s, NZBULKCRObjectIcon).QuotedValue = NZBULKCRObjectIcon.NZBULKQuotedValueTypes.SINGLE Then
            ps.Add(New CRParameter("STRINGSWRAPPEDIN", "True"))
            ps.Add(New CRParameter("STRINGSWRAPPEDINCHAR", "39"))
        Else
            ps.Add(New CRParameter("STRINGSWRAPPEDIN", "False"))
            ps.Add(New CRParameter("STRINGSWRAPPEDINCHAR", 0))
        End If

        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  NetezzaRunCommand 
        '''''''''''''''''''''''''''''''''''''''''''
        ps.Clear()
        pf.Parameters = Nothing
        ' This section exists only for NZBULK and sits between the initialize footer and cleanup.
        ' It is filled with the alias and the icon's CommandTimeout as text.
        ci = cs.ItemData("NZRunCommand")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New CRParameter("ALIAS", s.Alias))
        ps.Add(New CRParameter("CMDTIMEOUT", CType(s, NZBULKCRObjectIcon).CommandTimeout.ToString))
        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)


        ' TextClassInitializeCleanup
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassCleanup")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassSetWriteKeys 
        '''''''''''''''''''''''''''''''''''''''''''
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassSetWriteKey")
        sb.Append(ci.GetCode & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassClear 
        '''''''''''''''''''''''''''''''''''''''''''
        ci = cs.ItemData("TextClassClear")
        sb.Append(ci.GetCode & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassGenericFunctions 
        '''''''''''''''''''''''''''''''''''''''''''
        ci = cs.ItemData("TextClassGenericFunctions")
        sb.Append(ci.GetCode & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  GenericFieldProperties 
        '''''''''''''''''''''''''''''''''''''''''''
        fs = ExtractFileStructure(s)
        For Each sf In fs
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("GenericFieldProperties")
            ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
            ps.Add(New CRParameter("FLDTYPE", sf.MapDataTypeToVB))
            pf.Parameters = ps
            TempString = pf.Replace(ci.GetCode)
            sb.Append(TempString & nl)
        Next
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassReadHeader 
        '''''''''''''''''''''''''''''''''''''''''''
        ci = cs.ItemData("TextClassReadHeader")
        ' The read block is built exactly as in BuildORCLClass: read header, per-field initialize,
        ' begin read, per-field get code with Is or =, then the read footer.
        sb.Append(ci.GetCode & nl)
        ' Column Name  
        ' Value 
        ' Comp Type
        ' Output Index 
        ' Create Condition Statement
        fs = ExtractFileStructure(s)
        For Each sf In fs
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("GenericFieldInitialize")
            ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
            ps.Add(New CRParameter("INITVAL", sf.MapDataTypeToDefaultValue))
            pf.Parameters = ps
            TempString = pf.Replace(ci.GetCode)
            sb.Append(TempString & nl)
        Next
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassBeginRead")
        sb.Append(ci.GetCode & nl)

        fs = ExtractFileStructure(s)
        For Each sf In fs
            ps.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("TextClassGetFieldCode")
            ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
            ps.Add(New CRParameter("DEFAULTTO", sf.MapDataTypeToDefaultValue))
            If sf.MapDataTypeToIndex = eDataTypeIndex.iStringDataType Then
                ps.Add(New CRParameter("COMPARETYPE", "Is"))
            Else
                ps.Add(New CRParameter("COMPARETYPE", "="))
            End If
            pf.Parameters = ps
            TempString = pf.Replace(ci.GetCode)
            sb.Append(TempString & nl)
        Next
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassReadFooter 
        '''''''''''''''''''''''''''''''''''''''''''
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassReadFooter")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassWriteHeader 
        '''''''''''''''''''''''''''''''''''''''''''
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassWriteHeader")
        sb.Append(ci.GetCode & nl)
        '' One call for each file structure row
        '' Field Name 

        fs = ExtractFileStructure(s)
        For Each sf In fs
            ' Only fields whose Datatype is exactly the text DateTime use the separate write
            ' template, which also receives the icon's DateTimeFormat. Every other field uses the
            ' same TextClassWriteSetFields template as BuildORCLClass. This test reads Datatype
            ' directly, not the mapped VB type used elsewhere.
            If sf.Datatype = "DateTime" Then
                ps.Clear()
                pf.Parameters = Nothing
                ci = cs.ItemData("TextClassWriteSetFieldsDateTime")
                ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
                ps.Add(New CRParameter("DATETIMEFORMAT", CType(s, NZBULKCRObjectIcon).DateTimeFormat))
                pf.Parameters = ps
                TempString = pf.Replace(ci.GetCode)
                sb.Append(TempString & nl)
            Else
                ps.Clear()
                pf.Parameters = Nothing
                ci = cs.ItemData("TextClassWriteSetFields")
                ps.Add(New CRParameter("FLDNAME", sf.AliasColumnName))
                pf.Parameters = ps
                TempString = pf.Replace(ci.GetCode)
                sb.Append(TempString & nl)
            End If

        Next
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassWriteFooter 
        '''''''''''''''''''''''''''''''''''''''''''
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassWriteFooter")
        ps.Clear()
        pf.Parameters = Nothing
        ps.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = ps
        TempString = pf.Replace(ci.GetCode)
        sb.Append(TempString & nl)
        '''''''''''''''''''''''''''''''''''''''''''
        ''  TextClassEndClass 
        '''''''''''''''''''''''''''''''''''''''''''
        ps.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TextClassEndClass")
        ' The class is closed and returned the same way as in BuildORCLClass.
        sb.Append(ci.GetCode & nl)

        Return sb.ToString
    End Function

End Class
End Namespace
