' Builds the Visual Basic source text of a generated class for one FastLoad-style load object. It
' looks up named code templates in cs, fills their placeholders through pf.Replace with values
' from a shared CRParametersCollection, and appends each result with a line break. Output order
' matches call order: class header, field declarations, constructor, an Initialize section
' carrying the load settings, run-command and cleanup code, fixed helper blocks, per-field
' properties, read code, write code and the class end. Because PP and pf.Parameters are reused by
' every template, each block resets them before adding its own values.
Imports LanraTor.LanraTor
Imports CRFs.CRStructure
Imports System.Text

Namespace AldaZo
  Partial Public Class CRCompiler

    ''' <summary>
    ''' Returns all template results concatenated, each followed by CRLF. s must really be a
    ''' TDFLCRObjectIcon, since the CType below throws InvalidCastException for any other icon type.
    ''' The tdflm cast gives typed access to the load settings used later.
    ''' </summary>
    Private Function BuildTeradataFastLoadClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
      Dim ResultString As String
      Dim CodeItem As CRCodeItem
      Dim CodeBuilder As New StringBuilder
      Dim FileDef As CRFileStructure
      Dim FieldDef As FileStructure
      Dim CRLF As String = vbCrLf
      Dim IndentLevelOne As String = vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab
      Dim PP As CRParametersCollection = New CRParametersCollection()
      Dim SQLText As String = ""
      Dim tdflm As TDFLCRObjectIcon = CType(s, TDFLCRObjectIcon)

      Dim sb As SQLBuilder = New SQLBuilder(s)

      'handle the class
      CodeItem = cs.ItemData("TextClassHeader")
      ' PP is a single collection reused for every template, so it is cleared first. Without this,
      ' names such as FLDNAME from an earlier block would still be present when the next template
      ' is filled. pf.Parameters is detached while PP is rebuilt and reattached just before
      ' Replace.
      PP.Clear()
      pf.Parameters = Nothing
      PP.Add(New CRParameter("ALIAS", s.Alias))
      PP.Add(New CRParameter("DESCRIPTION", s.Name))
      PP.Add(New CRParameter("JOBNAME", JobName))

      pf.Parameters = PP
      ResultString = pf.Replace(CodeItem.GetCode)
      CodeBuilder.Append(ResultString & CRLF)

      'do normal fields
      FileDef = ExtractFileStructure(s)
      ' First of several per-field passes. FileDef is extracted again before each pass, so every
      ' pass walks the fields in the same order and declarations, initializers, properties,
      ' getters and setters line up. An empty structure produces no field lines, but the rest of
      ' the class is still emitted.
      For Each FieldDef In FileDef
        PP.Clear()
        pf.Parameters = Nothing
        CodeItem = cs.ItemData("GenericFieldDeclaration")
        PP.Add(New CRParameter("FLDNAME", FieldDef.AliasColumnName))
        PP.Add(New CRParameter("FLDTYPE", FieldDef.MapDataTypeToVB))
        pf.Parameters = PP
        ResultString = pf.Replace(CodeItem.GetCode)
        CodeBuilder.Append(ResultString & CRLF)

      Next

      'handle the class
      CodeItem = cs.ItemData("TextClassNew")
      ' This template is appended verbatim with no placeholder substitution. The same holds for
      ' the other blocks appended straight from GetCode.
      CodeBuilder.Append(CodeItem.GetCode & CRLF)

      'handle the Initialize procedure
      CodeItem = cs.ItemData("TDFLClassInitializeHeader")
      PP.Clear()
      pf.Parameters = Nothing
      PP.Add(New CRParameter("JOBNAME", JobName))
      pf.Parameters = PP
      ResultString = pf.Replace(CodeItem.GetCode)
      CodeBuilder.Append(ResultString & CRLF)


      PP.Clear()
      pf.Parameters = Nothing
      FileDef = ExtractFileStructure(s)
      For Each FieldDef In FileDef
        PP.Clear()
        pf.Parameters = Nothing
        ' Key flag, size and decimals are passed as their ToString forms. For example, IsKey True
        ' becomes "True" and a size of 10 becomes "10".
        CodeItem = cs.ItemData("TextClassInitializeFields")
        PP.Add(New CRParameter("FLDNAME", FieldDef.AliasColumnName))
        PP.Add(New CRParameter("FLDTYPE", FieldDef.MapDataTypeToVB))
        PP.Add(New CRParameter("FLDISKEY", FieldDef.IsKey.ToString))
        PP.Add(New CRParameter("FLDSIZE", FieldDef.ColumnSize.ToString))
        PP.Add(New CRParameter("FLDDEC", FieldDef.ColumnDecs.ToString))

        pf.Parameters = PP
        ResultString = pf.Replace(CodeItem.GetCode)
        CodeBuilder.Append(ResultString & CRLF)

      Next

      PP.Clear()
      pf.Parameters = Nothing
      CodeItem = cs.ItemData("TDFLClassInitializeFooter")
      PP.Clear()
      pf.Parameters = Nothing
      PP.Add(New CRParameter("JOBNAME", JobName))

      PP.Add(New CRParameter("ALIAS", s.Alias))
      PP.Add(New CRParameter("EOFMARKER", "DOS"))
      ' Chooses the delimiter description. "TAB" matches in any letter case because of ToUpper. A
      ' literal comma (Chr(44)) is named Comma. Both of these send a character code of "0". Any
      ' other value is named Other and sends the AscW code of its first character, so "|" gives
      ' "124". An empty DelimiterChar reaches AscW, which raises ArgumentException.
      If CType(s, TDFLCRObjectIcon).DelimiterChar.ToUpper = "TAB" Then
        PP.Add(New CRParameter("DELIMITERTYPE", "Tab"))
        PP.Add(New CRParameter("DELIMITERCHARCODE", "0"))
      ElseIf CType(s, TDFLCRObjectIcon).DelimiterChar = Chr(44) Then
        PP.Add(New CRParameter("DELIMITERTYPE", "Comma"))
        PP.Add(New CRParameter("DELIMITERCHARCODE", "0"))
      Else
        PP.Add(New CRParameter("DELIMITERTYPE", "Other"))
        PP.Add(New CRParameter("DELIMITERCHARCODE", AscW(tdflm.DelimiterChar).ToString))
      End If
      ' Quoted-string handling is always emitted as disabled, with "0" as its character. The EOF
      ' marker above is likewise fixed at "DOS".
      PP.Add(New CRParameter("STRINGSWRAPPEDIN", "False"))
      PP.Add(New CRParameter("STRINGSWRAPPEDINCHAR", CStr(0)))
      PP.Add(New CRParameter("ControlFile", tdflm.ControlFile))
      PP.Add(New CRParameter("DelimiterChar", tdflm.DelimiterChar))
      PP.Add(New CRParameter("Sessions", tdflm.Sessions))
      PP.Add(New CRParameter("ErrorLimit", tdflm.ErrorLimit.ToString))
      PP.Add(New CRParameter("Sleep", tdflm.Sleep.ToString))
      PP.Add(New CRParameter("Tenacity", tdflm.Tenacity.ToString))
      PP.Add(New CRParameter("Server", tdflm.Server.ToString))
      PP.Add(New CRParameter("UserName", tdflm.SignOn))
      PP.Add(New CRParameter("Password", tdflm.Password))
      PP.Add(New CRParameter("Catalog", tdflm.Database))
      PP.Add(New CRParameter("PreRunOSCommand", tdflm.PreRunOSCommand))
      PP.Add(New CRParameter("TableName", tdflm.TableName))

      ' The create-table SQL is reduced to one line. Comment lines are stripped while the original
      ' line breaks still exist. Then each CRLF is replaced before bare LFs, so a Windows line
      ' break becomes exactly one space. For example, "t(" CRLF " a INT)" becomes "t(  a INT)". A
      ' lone CR is left unchanged.
      SQLText = tdflm.CreateTable
      SQLText = StripCommentLines(SQLText)
      SQLText = SQLText.Replace(vbCrLf, " ")
      SQLText = SQLText.Replace(vbLf, " ")
      PP.Add(New CRParameter("CreateTableSQL", SQLText))

      PP.Add(New CRParameter("TempLoadTable", tdflm.TempLoadTableName))
      ' The temporary table's create statement is generated from the temp table name, unlike
      ' CreateTableSQL, which is the user-supplied text prepared above.
      PP.Add(New CRParameter("TempLoadTableCreateStmt", tdflm.GenerateCreateTable(tdflm.TempLoadTableName)))
      PP.Add(New CRParameter("DEFINELayout", tdflm.BuildInputTextFileDefinition()))
      PP.Add(New CRParameter("LoadFile", tdflm.LoadFile))
      PP.Add(New CRParameter("RecordStartAt", tdflm.RecordStartAt.ToString))
      PP.Add(New CRParameter("RecordEndAt", tdflm.RecordEndAt.ToString))
      PP.Add(New CRParameter("CheckPoint", tdflm.Checkpoint.ToString))
      ' With ClearThenInsert, the generated insert statement targets the real table directly.
      ' Every other Action value targets the temporary load table instead.
      If tdflm.Action = TDFLCRObjectIcon.TDFLActions.ClearThenInsert Then
        PP.Add(New CRParameter("SCRIPTInsertStmt", tdflm.BuildFastloadScriptINSERTStmt(tdflm.TableName)))
      Else
        PP.Add(New CRParameter("SCRIPTInsertStmt", tdflm.BuildFastloadScriptINSERTStmt(tdflm.TempLoadTableName)))
      End If
      PP.Add(New CRParameter("PostRunOSCommand", tdflm.PostRunOSCommand))
      PP.Add(New CRParameter("DropTable", tdflm.DropTable.ToString))
      PP.Add(New CRParameter("Action", tdflm.Action.ToString))
      PP.Add(New CRParameter("DataEncryption", tdflm.DataEncryption.ToString))
      PP.Add(New CRParameter("ErrorTable1", tdflm.ErrorTable1))
      PP.Add(New CRParameter("ErrorTable2", tdflm.ErrorTable2))
      ' An empty WorkingDirectory is left empty. The trailing backslash is written back onto tdflm
      ' itself, and the check leaves an existing backslash alone.
      If tdflm.WorkingDirectory <> "" AndAlso CStr(tdflm.WorkingDirectory.Chars(tdflm.WorkingDirectory.Length - 1)) <> "\" Then
        tdflm.WorkingDirectory &= "\"
      End If
      ' The value passed here already includes any backslash appended above.
      PP.Add(New CRParameter("WORKINGDIRECTORY", tdflm.WorkingDirectory))
      pf.Parameters = PP
      ' All the load settings collected since the footer lookup are substituted into
      ' TDFLClassInitializeFooter in one Replace call.
      ResultString = pf.Replace(CodeItem.GetCode)
      CodeBuilder.Append(ResultString & CRLF)

      'process the run command function
      PP.Clear()
      pf.Parameters = Nothing
      CodeItem = cs.ItemData("TDFLRunCommand")
      PP.Clear()
      pf.Parameters = Nothing
      PP.Add(New CRParameter("ALIAS", s.Alias))
      ' The command timeout is taken from the icon and passed as text. The alias identifies the
      ' object inside the run-command template.
      PP.Add(New CRParameter("CMDTIMEOUT", CType(s, TDFLCRObjectIcon).CommandTimeout.ToString))
      pf.Parameters = PP
      ResultString = pf.Replace(CodeItem.GetCode)
      CodeBuilder.Append(ResultString & CRLF)


      'process the cleanup function
      PP.Clear()
      pf.Parameters = Nothing
      CodeItem = cs.ItemData("TextClassCleanup")
      PP.Clear()
      pf.Parameters = Nothing
      PP.Add(New CRParameter("ALIAS", s.Alias))
      pf.Parameters = PP
      ResultString = pf.Replace(CodeItem.GetCode)
      CodeBuilder.Append(ResultString & CRLF)

      'process SetWriteKey function
      PP.Clear()
      pf.Parameters = Nothing
      CodeItem = cs.ItemData("TextClassSetWriteKey")
      ' SetWriteKey, Clear and GenericFunctions carry no parameters and are appended in this fixed
      ' order.
      CodeBuilder.Append(CodeItem.GetCode & CRLF)

      'process clear function
      CodeItem = cs.ItemData("TextClassClear")
      CodeBuilder.Append(CodeItem.GetCode & CRLF)

      'process GenericFunctions function
      CodeItem = cs.ItemData("TextClassGenericFunctions")
      CodeBuilder.Append(CodeItem.GetCode & CRLF)

      'process the normal fields
      FileDef = ExtractFileStructure(s)
      ' Each field gets a property block, keyed by its alias column name and its mapped VB type.
      For Each FieldDef In FileDef
        PP.Clear()
        pf.Parameters = Nothing
        CodeItem = cs.ItemData("GenericFieldProperties")
        PP.Add(New CRParameter("FLDNAME", FieldDef.AliasColumnName))
        PP.Add(New CRParameter("FLDTYPE", FieldDef.MapDataTypeToVB))

        pf.Parameters = PP
        ResultString = pf.Replace(CodeItem.GetCode)
        CodeBuilder.Append(ResultString & CRLF)
      Next

      'process ReadHeader function
      CodeItem = cs.ItemData("TextClassReadHeader")
      CodeBuilder.Append(CodeItem.GetCode & CRLF)

      'process InitializeFields function
      FileDef = ExtractFileStructure(s)
      For Each FieldDef In FileDef
        PP.Clear()
        pf.Parameters = Nothing
        CodeItem = cs.ItemData("GenericFieldInitialize")
        PP.Add(New CRParameter("FLDNAME", FieldDef.AliasColumnName))
        ' INITVAL is the type-mapped default value. The getter pass below also uses it as its
        ' DEFAULTTO value.
        PP.Add(New CRParameter("INITVAL", FieldDef.MapDataTypeToDefaultValue))
        pf.Parameters = PP
        ResultString = pf.Replace(CodeItem.GetCode)
        CodeBuilder.Append(ResultString & CRLF)
      Next
      PP.Clear()
      pf.Parameters = Nothing
      'process the Beginread function
      CodeItem = cs.ItemData("TextClassBeginRead")
      CodeBuilder.Append(CodeItem.GetCode & CRLF)
      'now need to process gets
      FileDef = ExtractFileStructure(s)
      For Each FieldDef In FileDef
        PP.Clear()
        pf.Parameters = Nothing
        CodeItem = cs.ItemData("TextClassGetFieldCode")
        PP.Add(New CRParameter("FLDNAME", FieldDef.AliasColumnName))
        PP.Add(New CRParameter("DEFAULTTO", FieldDef.MapDataTypeToDefaultValue))
        ' Fields whose mapped index is the string type get the comparison keyword "Is". All other
        ' types get "=".
        If FieldDef.MapDataTypeToIndex = eDataTypeIndex.iStringDataType Then
          PP.Add(New CRParameter("COMPARETYPE", "Is"))
        Else
          PP.Add(New CRParameter("COMPARETYPE", "="))
        End If
        pf.Parameters = PP

        ResultString = pf.Replace(CodeItem.GetCode)
        CodeBuilder.Append(ResultString & CRLF)
      Next
      PP.Clear()
      pf.Parameters = Nothing

      'process read footer
      CodeItem = cs.ItemData("TextClassReadFooter")
      PP.Clear()
      pf.Parameters = Nothing
      PP.Add(New CRParameter("ALIAS", s.Alias))
      pf.Parameters = PP
      ResultString = pf.Replace(CodeItem.GetCode)
      CodeBuilder.Append(ResultString & CRLF)

      'process write header
      PP.Clear()
      pf.Parameters = Nothing
      CodeItem = cs.ItemData("TextClassWriteHeader")
      CodeBuilder.Append(CodeItem.GetCode & CRLF)

      'process write statements
      FileDef = ExtractFileStructure(s)
      For Each FieldDef In FileDef
        ' Only fields whose Datatype equals "DateTime" use the DateTime setter template, which
        ' also receives the icon's VBNetDateFormat. Every other field uses the plain setter with
        ' just its name.
        If FieldDef.Datatype = "DateTime" Then
          PP.Clear()
          pf.Parameters = Nothing
          CodeItem = cs.ItemData("TextClassWriteSetFieldsDateTime")
          PP.Add(New CRParameter("FLDNAME", FieldDef.AliasColumnName))
          PP.Add(New CRParameter("DATETIMEFORMAT", CType(s, TDFLCRObjectIcon).VBNetDateFormat))
          pf.Parameters = PP
          ResultString = pf.Replace(CodeItem.GetCode)
          CodeBuilder.Append(ResultString & CRLF)
        Else
          PP.Clear()
          pf.Parameters = Nothing
          CodeItem = cs.ItemData("TextClassWriteSetFields")
          PP.Add(New CRParameter("FLDNAME", FieldDef.AliasColumnName))
          pf.Parameters = PP
          ResultString = pf.Replace(CodeItem.GetCode)
          CodeBuilder.Append(ResultString & CRLF)
        End If
      Next

      'process write footer
      PP.Clear()
      pf.Parameters = Nothing
      CodeItem = cs.ItemData("TextClassWriteFooter")
      PP.Clear()
      pf.Parameters = Nothing
      ' The write footer, like the read footer, needs only the object alias.
      PP.Add(New CRParameter("ALIAS", s.Alias))
      pf.Parameters = PP
      ResultString = pf.Replace(CodeItem.GetCode)
      CodeBuilder.Append(ResultString & CRLF)

      ' process the end of the class
      PP.Clear()
      pf.Parameters = Nothing
      CodeItem = cs.ItemData("TextClassEndClass")
      CodeBuilder.Append(CodeItem.GetCode & CRLF)

      ' The whole generated class is returned as one string. Nothing is written to disk here, but
      ' tdflm.WorkingDirectory may have been changed above.
      Return CodeBuilder.ToString
    End Function


  End Class
End Namespace
