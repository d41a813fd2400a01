' Generates the Visual Basic source of one memory table class for a job. BuildMemoryTableClass
' works through a fixed sequence of named code templates from the template collection, fills each
' with values from the icon and its extracted file structure, and appends each result, followed by
' CRLF, to one StringBuilder. A single parameter list and one parameter-function object are reused
' for every template. Before each substitution the list is cleared and detached, then given the
' new values and reattached before Replace is called. Per-field sections repeat a template for
' each field that ExtractFileStructure returns, while the key sections build signatures and key
' expressions inline from the fields flagged IsKey. The order of the appends is the layout of the
' generated class, from the header template through the closing one.
Imports System 
Imports System.Text 
Imports XDoc.CRFs.CRStructure
Imports XDoc.PelreTo.PelreToDataObjects
Imports LanraTor.LanraTor
Imports XDoc.CRWizard.CRWizard
Imports Infragistics.Win.UltraWinGrid
Imports XDoc.CRHash.CRHash

Namespace AldaZo
Partial Public Class CRCompiler

#Region " Compile Functions: Build Memory Tables "

    ''' <summary>
    ''' Returns the complete generated class text for icon s. Several sections cast s to
    ''' MemoryTableCRObjectIcon, so it must be of that type. JobName fills the JOBNAME placeholders,
    ''' cs supplies templates by name, and pf performs the placeholder substitution. pf.Parameters
    ''' is left set to Nothing when the method returns.
    ''' </summary>
    Private Function BuildMemoryTableClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String

        Dim CompileBuffer As String
        Dim cs_item As LanraTor.LanraTor.CRCodeItem
        Dim CompileText As System.Text.StringBuilder
        Dim c As Integer
        Dim pl As New LanraTor.LanraTor.CRParametersCollection
        Dim fs As FileStructure
        Dim fsc As CRFileStructure
        Dim EndOfLine As String

        CompileText = New StringBuilder()
        ' Every appended chunk ends with CRLF, so a template that already ends in a line break is
        ' followed by an empty line, except where its trailing break is stripped below.
        EndOfLine = vbCrLf

        'start off with creating the SQL
        Dim sql As SQLBuilder = New SQLBuilder(s)

        'next do all of the one time initializations - namely the Jobname
        cs_item = cs.ItemData("MemoryTableClassHeader")
        ' This order is repeated for every template that takes parameters: clear pl, set
        ' pf.Parameters to Nothing, add values, then assign pl back. It keeps values from the
        ' previous template out of the next substitution.
        pl.Clear()
        pf.Parameters = Nothing
        pl.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        pl.Add(New LanraTor.LanraTor.CRParameter("DESCRIPTION", s.Name))
        pl.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", JobName))
        pf.Parameters = pl
        CompileBuffer = pf.Replace(cs_item.GetCode)
        CompileText.Append(CompileBuffer + EndOfLine)


        ' next do the class-level fields
        fsc = ExtractFileStructure(s)
        ' Emits one field declaration per column, using the alias column name and the VB type
        ' mapped from the column's data type. Each later per-field loop calls
        ' ExtractFileStructure(s) again rather than reusing this fsc.
        For Each fs In fsc
            pl.Clear()
            pf.Parameters = Nothing
            cs_item = cs.ItemData("GenericFieldDeclaration")
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fs.MapDataTypeToVB))
            pf.Parameters = pl
            CompileBuffer = pf.Replace(cs_item.GetCode)
            CompileText.Append(CompileBuffer + EndOfLine)
        Next fs

        ' next do the NEW function
        cs_item = cs.ItemData("MemoryTableClassNew")
        pl.Clear()
        pf.Parameters = Nothing
        ' CType throws InvalidCastException here if s is not a MemoryTableCRObjectIcon, which
        ' makes this the first step that depends on the concrete icon type.
        pl.Add(New LanraTor.LanraTor.CRParameter("DBTYPE", CType(s, MemoryTableCRObjectIcon).ConnectionType))
        pf.Parameters = pl
        CompileBuffer = pf.Replace(cs_item.GetCode)
        CompileText.Append(CompileBuffer + EndOfLine)

        ' next do the Initialize function
        cs_item = cs.ItemData("MemoryTableClassInitializeHeader")
        pl.Clear()
        pf.Parameters = Nothing
        pl.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", JobName))
        pf.Parameters = pl
        CompileBuffer = pf.Replace(cs_item.GetCode)
        CompileText.Append(CompileBuffer + EndOfLine)

        pl.Clear()
        pf.Parameters = Nothing
        fsc = ExtractFileStructure(s)
        ' Key flag, column size and decimal count are substituted as their ToString text, so the
        ' initialize template gets everything it needs for each column.
        For Each fs In fsc
            pl.Clear()
            pf.Parameters = Nothing
            cs_item = cs.ItemData("MemoryTableClassInitializeFields")
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fs.MapDataTypeToVB))
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDISKEY", fs.IsKey.ToString))
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDSIZE", fs.ColumnSize.ToString))
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDDEC", fs.ColumnDecs.ToString))
            pf.Parameters = pl
            CompileBuffer = pf.Replace(cs_item.GetCode)
            CompileText.Append(CompileBuffer + EndOfLine)
        Next fs

        pl.Clear()
        pf.Parameters = Nothing
        cs_item = cs.ItemData("MemoryTableClassInitializeFooter")
        pl.Clear()
        pf.Parameters = Nothing
        pl.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", JobName))
        pl.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        ' CASESENSITIVE receives the string form of the icon's KeyCaseType. The initialize footer
        ' is the only template that receives JOBNAME, ALIAS and this setting together.
        pl.Add(New LanraTor.LanraTor.CRParameter("CASESENSITIVE", CType(s, MemoryTableCRObjectIcon).KeyCaseType.ToString))
        pf.Parameters = pl
        CompileBuffer = pf.Replace(cs_item.GetCode)
        CompileText.Append(CompileBuffer + EndOfLine)


        'generate the ExecuteDataReader funtion)
        pl.Clear()
        pf.Parameters = Nothing
        ' ExecuteDataReader is filled with the alias and with the icon's Name as DESCRIPTION, the
        ' same pair given to the class header.
        cs_item = cs.ItemData("MemoryTableClassExecuteDataReader")
        pl.Clear()
        pf.Parameters = Nothing
        pl.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        pl.Add(New LanraTor.LanraTor.CRParameter("DESCRIPTION", s.Name))
        pf.Parameters = pl
        CompileBuffer = pf.Replace(cs_item.GetCode)
        CompileText.Append(CompileBuffer + EndOfLine)

        ' get the cleanup function
        pl.Clear()
        pf.Parameters = Nothing
        cs_item = cs.ItemData("MemoryTableClassCleanup")
        ' Templates appended straight from GetCode, like this one, never go through pf.Replace, so
        ' any placeholder text inside them stays literal in the output.
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' next do the SetReadKey method header

        cs_item = cs.ItemData("MemoryTableClassSetReadKeyHeader")
        ' The header's trailing line break is removed so the key parameters can be appended on the
        ' same line as the method signature.
        CompileBuffer = cs_item.GetCode
        ' LF is checked before CR, so a CRLF ending is removed in two steps and a lone CR is also
        ' removed. The template must not be empty, because Chars(Length - 1) needs at least one
        ' character.
        If CompileBuffer.Chars(CompileBuffer.Length - 1) = ControlChars.Lf Then CompileBuffer = CompileBuffer.Substring(0, CompileBuffer.Length - 1)
        If CompileBuffer.Chars(CompileBuffer.Length - 1) = ControlChars.Cr Then CompileBuffer = CompileBuffer.Substring(0, CompileBuffer.Length - 1)

        fsc = ExtractFileStructure(s)
        ' c counts the key fields written so far, so a comma is written only before the second and
        ' later keys.
        c = 0
        For Each fs In fsc
            If fs.IsKey Then
                If c > 0 Then
                    CompileBuffer = CompileBuffer + ","
                End If
                ' Worked example: key CustID mapped to String, then OrderNo mapped to Integer,
                ' gives "ByVal v_CustID As nString,ByVal v_OrderNo As nInteger". The type is the
                ' mapped VB type prefixed with n, and no space follows the comma.
                CompileBuffer = CompileBuffer + "ByVal v_" + fs.AliasColumnName + " As n" + fs.MapDataTypeToVB()
                c += 1
            End If
        Next fs
        ' The closing parenthesis is added even when no field is a key, so in that case the header
        ' line is followed directly by ")".
        CompileBuffer = CompileBuffer + ")"

        CompileText.Append(CompileBuffer + EndOfLine)

        ' next do the SetReadKey method top
        cs_item = cs.ItemData("MemoryTableClassSetReadKeyTop")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' next do SetReadKey method buildkey
        cs_item = cs.ItemData("MemoryTableClassSetReadKeyBuildKey")
        ' As with the header, the trailing break is stripped so the key expression continues the
        ' template's last line instead of starting a new one.
        CompileBuffer = cs_item.GetCode
        If CompileBuffer.Chars(CompileBuffer.Length - 1) = ControlChars.Lf Then CompileBuffer = CompileBuffer.Substring(0, CompileBuffer.Length - 1)
        If CompileBuffer.Chars(CompileBuffer.Length - 1) = ControlChars.Cr Then CompileBuffer = CompileBuffer.Substring(0, CompileBuffer.Length - 1)

        fsc = ExtractFileStructure(s)
        c = 0
        For Each fs In fsc
            If fs.IsKey Then
                If c > 0 Then
                    CompileBuffer = CompileBuffer + " + ChrW(31) + "
                End If
                ' Worked example: keys CustID (String) and OrderNo (Integer) give "v_CustID.Value
                ' + ChrW(31) + CStr(v_OrderNo.Value)". The parts are joined with a ChrW(31)
                ' separator. With no key fields, only the template text is emitted.
                If fs.MapDataTypeToVB = "String" Then
                    CompileBuffer = CompileBuffer + "v_" + fs.AliasColumnName.Trim() + ".Value"
                Else
                    CompileBuffer = CompileBuffer + "CStr(v_" + fs.AliasColumnName.Trim() + ".Value)"
                End If
                c += 1
            End If
        Next fs

        CompileText.Append(CompileBuffer + EndOfLine)

        ' next do SetReadKey footer
        cs_item = cs.ItemData("MemoryTableClassSetReadKeyFooter")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' next do SetWriteKey function
        cs_item = cs.ItemData("MemoryTableClassSetWriteKey")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' next do generic functions
        cs_item = cs.ItemData("MemoryTableClassGenericFunctions")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        fsc = ExtractFileStructure(s)
        ' Generates one property block per field from GenericFieldProperties, placed after the
        ' generic functions template.
        For Each fs In fsc
            pl.Clear()
            pf.Parameters = Nothing
            cs_item = cs.ItemData("GenericFieldProperties")
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fs.MapDataTypeToVB))
            pf.Parameters = pl
            CompileBuffer = pf.Replace(cs_item.GetCode)
            CompileText.Append(CompileBuffer + EndOfLine)
        Next fs

        'generate the UpdateStatistics method
        cs_item = cs.ItemData("MemoryTableClassUpdateStatistics")
        pl.Clear()
        pf.Parameters = Nothing
        pl.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        pf.Parameters = pl
        CompileBuffer = pf.Replace(cs_item.GetCode)
        CompileText.Append(CompileBuffer + EndOfLine)

        ' next do the Pre-Read comments
        pl.Clear()
        pf.Parameters = Nothing
        cs_item = cs.ItemData("MemoryTableClassPreReadHeader")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' next do the Pre-Read function
        cs_item = cs.ItemData("MemoryTableClassPreReadBeginRead")
        pl.Clear()
        pf.Parameters = Nothing
        ' READKEYSSQL is the icon's QueryForCompiler text, inserted as it stands into the pre-read
        ' template.
        pl.Add(New LanraTor.LanraTor.CRParameter("READKEYSSQL", CType(s, MemoryTableCRObjectIcon).QueryForCompiler))
        pf.Parameters = pl
        CompileBuffer = pf.Replace(cs_item.GetCode)
        CompileText.Append(CompileBuffer + EndOfLine)
        pl.Clear()
        pf.Parameters = Nothing

        fsc = ExtractFileStructure(s)
        c = 0
        For Each fs In fsc
            pl.Clear()
            pf.Parameters = Nothing
            cs_item = cs.ItemData("MemoryTableClassPreReadGetFields")
            ' Here c counts every field, not just key fields, so COLUMNORDINAL is the field's
            ' zero-based position in the structure; for example, the third field gets 2. The
            ' emitted code therefore reads columns by the position of each field in the file
            ' structure.
            pl.Add(New LanraTor.LanraTor.CRParameter("COLUMNORDINAL", CStr(c).Trim))
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            pl.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))
            pf.Parameters = pl
            CompileBuffer = pf.Replace(cs_item.GetCode)
            CompileText.Append(CompileBuffer + EndOfLine)

            'do date time format if any.
            If fs.Datatype = "DateTime" Then
                If (Not s Is Nothing) AndAlso (Not CType(s, MemoryTableCRObjectIcon).DateTimeFormat Is Nothing) AndAlso CType(s, MemoryTableCRObjectIcon).DateTimeFormat.Trim <> "" Then
                    cs_item = cs.ItemData("MemoryTableClassPreReadFormatDates")
                    ' DATETIMEFORMAT is added to the same pl that was assigned to pf.Parameters
                    ' earlier in this iteration, without reassigning it, so the list also still
                    ' holds COLUMNORDINAL, FLDNAME and DEFAULTTO.
                    pl.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", CType(s, MemoryTableCRObjectIcon).DateTimeFormat))
                    CompileBuffer = pf.Replace(cs_item.GetCode)
                    CompileText.Append(CompileBuffer + EndOfLine)
                End If
            End If

            c += 1
        Next fs

        pl.Clear()
        pf.Parameters = Nothing
        cs_item = cs.ItemData("MemoryTableClassPreReadFooter")
        pl.Clear()
        pf.Parameters = Nothing
        pl.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        pf.Parameters = pl
        CompileBuffer = pf.Replace(cs_item.GetCode)
        CompileText.Append(CompileBuffer + EndOfLine)

        ' next do the Read comments
        pl.Clear()
        pf.Parameters = Nothing
        cs_item = cs.ItemData("MemoryTableClassReadHeader")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' Before the Read body, each field is reset to its type's default value. The same
        ' initialization block is emitted again for ReadReference.
        fsc = ExtractFileStructure(s)
        For Each fs In fsc
            pl.Clear()
            pf.Parameters = Nothing
            cs_item = cs.ItemData("GenericFieldInitialize")
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            pl.Add(New LanraTor.LanraTor.CRParameter("INITVAL", fs.MapDataTypeToDefaultValue))
            pf.Parameters = pl
            CompileBuffer = pf.Replace(cs_item.GetCode)
            CompileText.Append(CompileBuffer + EndOfLine)
        Next fs
        pl.Clear()
        pf.Parameters = Nothing

        ' next do the Read function
        cs_item = cs.ItemData("MemoryTableClassBeginRead")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        fsc = ExtractFileStructure(s)
        For Each fs In fsc
            pl.Clear()
            pf.Parameters = Nothing
            cs_item = cs.ItemData("MemoryTableClassGetFieldCode")
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            pl.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))
            ' COMPARETYPE becomes Is for fields whose mapped index is the string type and = for
            ' every other type, so one get-field template yields the operator that fits each
            ' field.
            If fs.MapDataTypeToIndex = eDataTypeIndex.iStringDataType Then
                pl.Add(New LanraTor.LanraTor.CRParameter("COMPARETYPE", "Is"))
            Else
                pl.Add(New LanraTor.LanraTor.CRParameter("COMPARETYPE", "="))
            End If
            pf.Parameters = pl
            CompileBuffer = pf.Replace(cs_item.GetCode)
            CompileText.Append(CompileBuffer + EndOfLine)

            'do date time format if any.
            If fs.Datatype = "DateTime" Then
                If (Not s Is Nothing) AndAlso (Not CType(s, MemoryTableCRObjectIcon).DateTimeFormat Is Nothing) AndAlso CType(s, MemoryTableCRObjectIcon).DateTimeFormat.Trim <> "" Then
                    cs_item = cs.ItemData("GenericDateTimeFormat")
                    ' As in the pre-read section, DATETIMEFORMAT is added to the list already
                    ' holding FLDNAME, DEFAULTTO and COMPARETYPE, and GenericDateTimeFormat is
                    ' emitted only for DateTime fields with a non-blank format.
                    pl.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", CType(s, MemoryTableCRObjectIcon).DateTimeFormat))
                    CompileBuffer = pf.Replace(cs_item.GetCode)
                    CompileText.Append(CompileBuffer + EndOfLine)
                End If
            End If
        Next fs

        pl.Clear()
        pf.Parameters = Nothing
        cs_item = cs.ItemData("MemoryTableClassReadFooter")
        pl.Clear()
        pf.Parameters = Nothing
        pl.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        pf.Parameters = pl
        CompileBuffer = pf.Replace(cs_item.GetCode)
        CompileText.Append(CompileBuffer + EndOfLine)

        ' next do the ReadReference comments
        pl.Clear()
        pf.Parameters = Nothing
        cs_item = cs.ItemData("MemoryTableClassReadReferenceHeader")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        fsc = ExtractFileStructure(s)
        For Each fs In fsc
            pl.Clear()
            pf.Parameters = Nothing
            cs_item = cs.ItemData("GenericFieldInitialize")
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            pl.Add(New LanraTor.LanraTor.CRParameter("INITVAL", fs.MapDataTypeToDefaultValue))
            pf.Parameters = pl
            CompileBuffer = pf.Replace(cs_item.GetCode)
            CompileText.Append(CompileBuffer + EndOfLine)
        Next fs
        pl.Clear()
        pf.Parameters = Nothing


        ' next do the ReadReference function
        cs_item = cs.ItemData("MemoryTableClassReadReferenceBeginRead")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' ReadReference repeats the Read field section with the same templates and parameters.
        ' Only its begin and footer templates differ, and its footer takes no ALIAS substitution.
        fsc = ExtractFileStructure(s)
        For Each fs In fsc
            pl.Clear()
            pf.Parameters = Nothing
            cs_item = cs.ItemData("MemoryTableClassGetFieldCode")
            pl.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
            pl.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))
            If fs.MapDataTypeToIndex = eDataTypeIndex.iStringDataType Then
                pl.Add(New LanraTor.LanraTor.CRParameter("COMPARETYPE", "Is"))
            Else
                pl.Add(New LanraTor.LanraTor.CRParameter("COMPARETYPE", "="))
            End If
            pf.Parameters = pl
            CompileBuffer = pf.Replace(cs_item.GetCode)
            CompileText.Append(CompileBuffer + EndOfLine)

            'do date time format if any.
            If fs.Datatype = "DateTime" Then
                If (Not s Is Nothing) AndAlso (Not CType(s, MemoryTableCRObjectIcon).DateTimeFormat Is Nothing) AndAlso CType(s, MemoryTableCRObjectIcon).DateTimeFormat.Trim <> "" Then
                    cs_item = cs.ItemData("GenericDateTimeFormat")
                    pl.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", CType(s, MemoryTableCRObjectIcon).DateTimeFormat))
                    CompileBuffer = pf.Replace(cs_item.GetCode)
                    CompileText.Append(CompileBuffer + EndOfLine)
                End If
            End If
        Next fs

        pl.Clear()
        pf.Parameters = Nothing
        cs_item = cs.ItemData("MemoryTableClassReadReferenceFooter")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' next do the WriteKeyGenerate comments
        cs_item = cs.ItemData("MemoryTableClassBuildKeyHeader")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' next do WriteKeyGenerate buildkey
        cs_item = cs.ItemData("MemoryTableClassBuildKeyCode")
        ' The trailing break is stripped as in SetReadKey so the key expression stays on the
        ' template's last line.
        CompileBuffer = cs_item.GetCode
        If CompileBuffer.Chars(CompileBuffer.Length - 1) = ControlChars.Lf Then CompileBuffer = CompileBuffer.Substring(0, CompileBuffer.Length - 1)
        If CompileBuffer.Chars(CompileBuffer.Length - 1) = ControlChars.Cr Then CompileBuffer = CompileBuffer.Substring(0, CompileBuffer.Length - 1)

        ' Builds the key expression from the m_ instance fields instead of the v_ parameters. The
        ' key filter, the ChrW(31) separator and the CStr conversion of non-String values are the
        ' same as in the SetReadKey loop, so for the same field order and values both expressions
        ' produce the same key text.
        fsc = ExtractFileStructure(s)
        c = 0
        For Each fs In fsc
            If fs.IsKey Then
                If c > 0 Then
                    CompileBuffer = CompileBuffer + " + ChrW(31) + "
                End If
                If fs.MapDataTypeToVB = "String" Then
                    CompileBuffer = CompileBuffer + "m_" + fs.AliasColumnName.Trim() + ".Value"
                Else
                    CompileBuffer = CompileBuffer + "CStr(m_" + fs.AliasColumnName.Trim() + ".Value)"
                End If
                c += 1
            End If
        Next fs

        CompileText.Append(CompileBuffer + EndOfLine)

        ' next do WriteKeyGenerate footer
        pl.Clear()
        pf.Parameters = Nothing
        cs_item = cs.ItemData("MemoryTableClassBuildKeyFooter")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' next do the MemoryTableClassWriteHeader
        cs_item = cs.ItemData("MemoryTableClassWriteHeader")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' next do the WriteSetFields section
        fsc = ExtractFileStructure(s)
        ' DateTime fields use the DateTime write template and always receive DateTimeFormat as
        ' stored on the icon, even when it is blank. Every other field uses the plain write
        ' template with FLDNAME only.
        For Each fs In fsc

            If fs.Datatype = "DateTime" Then
                pl.Clear()
                pf.Parameters = Nothing
                cs_item = cs.ItemData("MemoryTableClassWriteSetFieldsDateTime")
                pl.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
                pl.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", CType(s, MemoryTableCRObjectIcon).DateTimeFormat))
                pf.Parameters = pl
                CompileBuffer = pf.Replace(cs_item.GetCode)
                CompileText.Append(CompileBuffer + EndOfLine)


            Else

                pl.Clear()
                pf.Parameters = Nothing
                cs_item = cs.ItemData("MemoryTableClassWriteSetFields")
                pl.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
                pf.Parameters = pl
                CompileBuffer = pf.Replace(cs_item.GetCode)
                CompileText.Append(CompileBuffer + EndOfLine)


            End If

        Next fs
        pl.Clear()
        pf.Parameters = Nothing

        ' next do the Write footer
        cs_item = cs.ItemData("MemoryTableClassWriteFooter")
        ' The write footer, CreateTable and class-end templates are appended verbatim in this
        ' order with no substitution.
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' next do the CreateTable method
        cs_item = cs.ItemData("MemoryTableClassCreateTable")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' next do the end of the clas
        cs_item = cs.ItemData("MemoryTableClassEndClass")
        CompileText.Append(cs_item.GetCode + EndOfLine)

        ' The returned text ends with the class-end template followed by CRLF, since every chunk,
        ' including the last, gets EndOfLine.
        Return CompileText.ToString

    End Function

    
#End Region

End Class
End Namespace
