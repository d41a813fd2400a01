' Generates the Visual Basic source of a DB2 bulk-load class for one design icon. It fills named
' code templates from cs and joins the results in a fixed order. For each template it fetches the
' item with cs.ItemData and fills the shared Params collection. It assigns that collection to
' pf.Parameters and lets pf.Replace substitute the placeholders, then appends the text plus a
' newline to one StringBuilder. The per-column sections each loop over a fresh
' ExtractFileStructure result. The order of the appends sets the layout of the generated class:
' header, declarations, constructor, initialize, run command, cleanup, helpers, properties, read,
' write, end.
Imports XDoc.CRFs.CRStructure
Imports XDoc.CRFs.CRData
Imports LanraTor.LanraTor
Imports XDoc.PelreTo.PelreTo
Imports XDoc.AldaZo.AldaZo

Namespace AldaZo
Partial Public Class CRCompiler
    'CQ 18649, 08/15/2012
    Private Function BuildDB2BulkLoadClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        ' The icon arrives as a plain CRObjectIcon but is assigned to a DB2BulkCRObjectIcon below,
        ' so at run time s must really be that type or the conversion fails before any code is
        ' built.
        Dim ClassCode As String
        Dim ClassItem As CRCodeItem
        Dim sb As New Text.StringBuilder
        Dim fs As FileStructure
        Dim fc As CRFileStructure
        Dim CRLF As String
        Dim ObjDB2BulkLoad As DB2BulkCRObjectIcon
        Dim Params As New CRParametersCollection
        Dim bSQL2 As SQLBuilder

        ' CRLF is appended after every template, so each generated section starts on its own line.
        ObjDB2BulkLoad = s : CRLF = vbNewLine
        bSQL2 = New SQLBuilder(s)
        ' The header template receives ALIAS, DESCRIPTION (taken from s.Name) and JOBNAME.
        ClassItem = cs.ItemData("TextClassHeader")

        ' Params is one collection reused for every template, so it is cleared and detached from
        ' pf before each refill; otherwise values from the previous template would still be
        ' present when pf.Replace runs.
        Params.Clear()
        pf.Parameters = Nothing
        Params.Add(New CRParameter("ALIAS", s.Alias))
        Params.Add(New CRParameter("DESCRIPTION", s.Name))
        Params.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = Params
        ClassCode = pf.Replace(ClassItem.GetCode())
        sb.Append(ClassCode & CRLF)

        fc = Me.ExtractFileStructure(s)
        ' Emits one GenericFieldDeclaration per column, with FLDNAME from AliasColumnName and
        ' FLDTYPE from MapDataTypeToVB; an empty structure simply yields a class with no field
        ' declarations.
        For Each fs In fc
            Params.Clear()
            pf.Parameters = Nothing

            ClassItem = cs.ItemData("GenericFieldDeclaration")
            Params.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            Params.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB))
            pf.Parameters = Params
            ClassCode = pf.Replace(ClassItem.GetCode)
            sb.Append(ClassCode & CRLF)
        Next

        ' The constructor template is appended verbatim, with no substitution.
        ClassItem = cs.ItemData("TextClassNew")
        sb.Append(ClassItem.GetCode & CRLF)

        ClassItem = cs.ItemData("DB2BulkClassInitializeHeader")
        Params.Clear()
        pf.Parameters = Nothing
        Params.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = Params
        ClassCode = pf.Replace(ClassItem.GetCode())
        sb.Append(ClassCode & CRLF)

        Params.Clear()
        pf.Parameters = Nothing
        fc = Me.ExtractFileStructure(s)
        ' Initialize entries also carry the key flag, size and decimal count as text, e.g. a
        ' column of size 10 with 2 decimals gives FLDSIZE "10" and FLDDEC "2".
        For Each fs In fc
            Params.Clear()
            pf.Parameters = Nothing
            ClassItem = cs.ItemData("TextClassInitializeFields")
            Params.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            Params.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB))

            Params.Add(New CRParameter("FLDISKEY", fs.IsKey.ToString))
            Params.Add(New CRParameter("FLDSIZE", fs.ColumnSize.ToString))
            Params.Add(New CRParameter("FLDDEC", fs.ColumnDecs.ToString))

            pf.Parameters = Params
            ClassCode = pf.Replace(ClassItem.GetCode())
            sb.Append(ClassCode & CRLF)
        Next
        Params.Clear()
        pf.Parameters = Nothing

        ' This footer template takes the largest parameter set; every Add between here and the
        ' assignment to pf.Parameters must happen before Replace runs.
        ClassItem = cs.ItemData("DB2BulkClassInitializeFooter")
        Params.Clear()
        pf.Parameters = Nothing
        Params.Add(New CRParameter("JOBNAME", JobName))
        Params.Add(New CRParameter("ALIAS", s.Alias))

        ' EOFMARKER is the fixed text "DOS" whatever the icon settings are.
        Params.Add(New CRParameter("EOFMARKER", "DOS"))

        ' Each delimiter case supplies a DELIMITERTYPE, a decimal character code and a ColDel
        ' text; e.g. Pipe gives "Other", "124" (the code of "|") and "|", while Comma and any
        ' unlisted value give "Comma", "0" and an empty ColDel.
        Select Case ObjDB2BulkLoad.ColumnDelimter
            Case DB2BulkCRObjectIcon.DB2BulkColumnDelimiters.Comma
                Params.Add(New CRParameter("DELIMITERTYPE", "Comma"))
                Params.Add(New CRParameter("DELIMITERCHARCODE", "0"))
                Params.Add(New CRParameter("ColDel", ""))
            Case DB2BulkCRObjectIcon.DB2BulkColumnDelimiters.Pipe
                Params.Add(New CRParameter("DELIMITERTYPE", "Other"))
                Params.Add(New CRParameter("DELIMITERCHARCODE", "124"))
                Params.Add(New CRParameter("ColDel", "|"))
            Case DB2BulkCRObjectIcon.DB2BulkColumnDelimiters.Star
                Params.Add(New CRParameter("DELIMITERTYPE", "Other"))
                Params.Add(New CRParameter("DELIMITERCHARCODE", "42"))
                Params.Add(New CRParameter("ColDel", "*"))
            Case DB2BulkCRObjectIcon.DB2BulkColumnDelimiters.Tab
                ' Tab reports char code "0" like Comma, and its ColDel is the literal text "x09"
                ' rather than an actual tab character.
                Params.Add(New CRParameter("DELIMITERTYPE", "Tab"))
                Params.Add(New CRParameter("DELIMITERCHARCODE", "0"))
                'Tab char code 09: http://msdn.microsoft.com/en-us/library/ms165013.aspx
                Params.Add(New CRParameter("ColDel", "x09"))
            Case Else 'Comma is our default
                Params.Add(New CRParameter("DELIMITERTYPE", "Comma"))
                Params.Add(New CRParameter("DELIMITERCHARCODE", "0"))
                Params.Add(New CRParameter("ColDel", ""))
        End Select

        ' Both quote choices set STRINGSWRAPPEDIN to "True"; double quote gives code 34 with an
        ' empty CharDel, single quote gives code 39 with the two-character text "''", and unlisted
        ' values fall back to the double-quote settings.
        Select Case ObjDB2BulkLoad.StringColumnWrapper
            Case DB2BulkCRObjectIcon.DB2BulkStringFieldDelimiters.DoubleQuote
                Params.Add(New CRParameter("STRINGSWRAPPEDIN", "True"))
                Params.Add(New CRParameter("STRINGSWRAPPEDINCHAR", "34"))
                Params.Add(New CRParameter("CharDel", ""))
            Case DB2BulkCRObjectIcon.DB2BulkStringFieldDelimiters.SingleQuote
                Params.Add(New CRParameter("STRINGSWRAPPEDIN", "True"))
                Params.Add(New CRParameter("STRINGSWRAPPEDINCHAR", "39"))
                Params.Add(New CRParameter("CharDel", "'" & "'"))
            Case Else 'Double Quote is our default
                Params.Add(New CRParameter("STRINGSWRAPPEDIN", "True"))
                Params.Add(New CRParameter("STRINGSWRAPPEDINCHAR", "34"))
                Params.Add(New CRParameter("CharDel", ""))
        End Select

        ' Date, time and timestamp formats and the dump file are copied from the icon as they
        ' stand.
        Params.Add(New CRParameter("DateFormat", ObjDB2BulkLoad.DB2DateFormat))
        Params.Add(New CRParameter("TimeFormat", ObjDB2BulkLoad.DB2TimeFormat))
        Params.Add(New CRParameter("TimeStampFormat", ObjDB2BulkLoad.DB2TimeStampFormat))
        Params.Add(New CRParameter("DumpFile", ObjDB2BulkLoad.DB2DumpFile))

        ' The numeric counts become text via ToString, e.g. a RowCount of 0 is passed as "0".
        Params.Add(New CRParameter("RowCount", ObjDB2BulkLoad.RowCount.ToString))
        Params.Add(New CRParameter("WarningCount", ObjDB2BulkLoad.WarningCount.ToString))
        Params.Add(New CRParameter("OutputLogFile", ObjDB2BulkLoad.OutputLogFile))
        ' Only the Comma choice yields a non-empty DecPt (","); Period and any unlisted value both
        ' pass an empty string.
        Select Case ObjDB2BulkLoad.DecimalCharacter
            Case DB2BulkCRObjectIcon.DB2BulkDecimalCharacters.Comma
                Params.Add(New CRParameter("DecPt", ","))
            Case DB2BulkCRObjectIcon.DB2BulkDecimalCharacters.Period
                Params.Add(New CRParameter("DecPt", ""))
            Case Else 'Period is our default
                Params.Add(New CRParameter("DecPt", ""))
        End Select
        Params.Add(New CRParameter("MethodFieldNumbers", ObjDB2BulkLoad.BuildMethodFieldNumbers))
        Params.Add(New CRParameter("ControlFile", ObjDB2BulkLoad.ControlFile))
        Params.Add(New CRParameter("Server", ObjDB2BulkLoad.Server.ToString))
        ' UserName is filled from SignOn and Catalog from Database, so template placeholder names
        ' differ from the icon property names here.
        Params.Add(New CRParameter("UserName", ObjDB2BulkLoad.SignOn))
        Params.Add(New CRParameter("Password", ObjDB2BulkLoad.Password))
        Params.Add(New CRParameter("Catalog", ObjDB2BulkLoad.Database))
        Params.Add(New CRParameter("TableName", ObjDB2BulkLoad.TableName))
        Params.Add(New CRParameter("LoadFile", ObjDB2BulkLoad.LoadFile))

        ' SCRIPTInsertStmt is taken from BuildDB2INSERTSQLStmt whichever Action is set.
        If (ObjDB2BulkLoad.Action = DB2BulkCRObjectIcon.DB2BulkActions.ClearThenInsert) Then
            Params.Add(New CRParameter("SCRIPTInsertStmt", ObjDB2BulkLoad.BuildDB2INSERTSQLStmt()))
        Else
            Params.Add(New CRParameter("SCRIPTInsertStmt", ObjDB2BulkLoad.BuildDB2INSERTSQLStmt))
        End If

        ' Action is passed as its enum member name, e.g. "ClearThenInsert".
        Params.Add(New CRParameter("Action", ObjDB2BulkLoad.Action.ToString))
        'CQ16368.3: if working directory does not end with \ then add one
        If ObjDB2BulkLoad.WorkingDirectory <> "" AndAlso ObjDB2BulkLoad.WorkingDirectory(ObjDB2BulkLoad.WorkingDirectory.Length - 1) <> "\" Then
            ' This changes the design object itself, so the added backslash stays on the icon
            ' after this call. An empty WorkingDirectory is left empty.
            ObjDB2BulkLoad.WorkingDirectory = ObjDB2BulkLoad.WorkingDirectory & "\"
        End If
        ' E.g. a working directory of "C:\work" reaches the template as "C:\work\", and "C:\work\"
        ' is passed unchanged.
        Params.Add(New CRParameter("WORKINGDIRECTORY", ObjDB2BulkLoad.WorkingDirectory))

        pf.Parameters = Params
        ' ClassItem still holds the initialize-footer template fetched before the parameter block.
        ClassCode = pf.Replace(ClassItem.GetCode())
        sb.Append(ClassCode & CRLF)

        Params.Clear()
        pf.Parameters = Nothing
        ' The run-command template gets ALIAS and CMDTIMEOUT, the latter from the icon's
        ' CommandTimeout as text.
        ClassItem = cs.ItemData("DB2BulkRunCommand")
        'Command
        Params.Clear()
        pf.Parameters = Nothing
        Params.Add(New CRParameter("ALIAS", s.Alias))
        Params.Add(New CRParameter("CMDTIMEOUT", CType(s, DB2BulkCRObjectIcon).CommandTimeout.ToString))
        pf.Parameters = Params
        ClassCode = pf.Replace(ClassItem.GetCode())
        sb.Append(ClassCode & CRLF)

        Params.Clear()
        pf.Parameters = Nothing
        'write the class cleanup method
        ClassItem = cs.ItemData("TextClassCleanup")
        Params.Clear()
        pf.Parameters = Nothing
        ' The cleanup template needs only ALIAS.
        Params.Add(New CRParameter("ALIAS", s.Alias))

        pf.Parameters = Params
        ClassCode = pf.Replace(ClassItem.GetCode())
        sb.Append(ClassCode & CRLF)
        'end of cleanup method
        Params.Clear()
        pf.Parameters = Nothing


        ' The write-key, clear and generic-function templates are appended verbatim.
        ClassItem = cs.ItemData("TextClassSetWriteKey")
        sb.Append(ClassItem.GetCode & CRLF)
        ClassItem = cs.ItemData("TextClassClear")
        sb.Append(ClassItem.GetCode & CRLF)

        ClassItem = cs.ItemData("TextClassGenericFunctions")
        sb.Append(ClassItem.GetCode & CRLF)

        fc = Me.ExtractFileStructure(s)
        ' Emits one property per column, using the same name and type mapping as the declarations,
        ' so the two loops stay in step.
        For Each fs In fc
            Params.Clear()
            pf.Parameters = Nothing
            ClassItem = cs.ItemData("GenericFieldProperties")
            Params.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            Params.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB))
            pf.Parameters = Params
            ClassCode = pf.Replace(ClassItem.GetCode)
            sb.Append(ClassCode & CRLF)
        Next
        ClassItem = cs.ItemData("TextClassReadHeader")
        sb.Append(ClassItem.GetCode & CRLF)

        fc = Me.ExtractFileStructure(s)
        ' After the read header, each column gets a reset to MapDataTypeToDefaultValue, supplied
        ' as INITVAL.
        For Each fs In fc
            Params.Clear()
            pf.Parameters = Nothing
            ClassItem = cs.ItemData("GenericFieldInitialize")
            Params.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            Params.Add(New CRParameter("INITVAL", fs.MapDataTypeToDefaultValue))
            pf.Parameters = Params
            ClassCode = pf.Replace(ClassItem.GetCode)
            sb.Append(ClassCode & CRLF)
        Next

        Params.Clear()
        pf.Parameters = Nothing
        ClassItem = cs.ItemData("TextClassBeginRead")
        sb.Append(ClassItem.GetCode & CRLF)

        fc = Me.ExtractFileStructure(s)
        For Each fs In fc
            Params.Clear()
            pf.Parameters = Nothing
            ClassItem = cs.ItemData("TextClassGetFieldCode")
            Params.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            Params.Add(New CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))
            ' String columns get COMPARETYPE "Is", every other data type gets "="; DEFAULTTO
            ' reuses the same default value as the reset loop.
            If fs.MapDataTypeToIndex = eDataTypeIndex.iStringDataType Then
                Params.Add(New CRParameter("COMPARETYPE", "Is"))
            Else
                Params.Add(New CRParameter("COMPARETYPE", "="))
            End If
            pf.Parameters = Params
            ClassCode = pf.Replace(ClassItem.GetCode)
            sb.Append(ClassCode & CRLF)
        Next

        Params.Clear()
        pf.Parameters = Nothing
        ' The read footer is filled with ALIAS only.
        ClassItem = cs.ItemData("TextClassReadFooter")
        Params.Clear()
        pf.Parameters = Nothing
        Params.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = Params
        ClassCode = pf.Replace(ClassItem.GetCode())
        sb.Append(ClassCode & CRLF)

        Params.Clear()
        pf.Parameters = Nothing
        ClassItem = cs.ItemData("TextClassWriteHeader")
        sb.Append(ClassItem.GetCode & CRLF)

        fc = Me.ExtractFileStructure(s)
        For Each fs In fc
            ' Only columns whose Datatype equals "DateTime" use the date-time template, which also
            ' takes DATETIMEFORMAT from VBNetDateFormat; all others use the plain template with
            ' FLDNAME alone.
            If fs.Datatype = "DateTime" Then
                Params.Clear()
                pf.Parameters = Nothing
                ClassItem = cs.ItemData("TextClassWriteSetFieldsDateTime")
                Params.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
                Params.Add(New CRParameter("DATETIMEFORMAT", CType(s, DB2BulkCRObjectIcon).VBNetDateFormat))
                pf.Parameters = Params
                ClassCode = pf.Replace(ClassItem.GetCode)
                sb.Append(ClassCode & CRLF)
            Else
                Params.Clear()
                pf.Parameters = Nothing
                ClassItem = cs.ItemData("TextClassWriteSetFields")
                Params.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
                pf.Parameters = Params
                ClassCode = pf.Replace(ClassItem.GetCode)
                sb.Append(ClassCode & CRLF)
            End If
        Next

        Params.Clear()
        pf.Parameters = Nothing
        ' The write footer is filled with ALIAS only.
        ClassItem = cs.ItemData("TextClassWriteFooter")
        Params.Clear()
        pf.Parameters = Nothing
        Params.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = Params
        ClassCode = pf.Replace(ClassItem.GetCode())
        sb.Append(ClassCode & CRLF)

        Params.Clear()
        pf.Parameters = Nothing
        ' The end-class template closes the generated class, and the function returns the whole
        ' accumulated text through its own name.
        ClassItem = cs.ItemData("TextClassEndClass")
        sb.Append(ClassItem.GetCode & CRLF)
        BuildDB2BulkLoadClass = sb.ToString
    End Function

End Class
End Namespace
