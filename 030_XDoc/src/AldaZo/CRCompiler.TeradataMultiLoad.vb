' Generates the Visual Basic source text of a Teradata MultiLoad job class from one object icon by
' filling named code templates and joining the results in order. Each section fetches a template
' from the code item collection, fills the shared parameter collection, hands it to the parameter
' functions object, lets Replace substitute the placeholders, and appends the result plus a CRLF
' to one StringBuilder. The column structure is extracted from the icon again for each per-column
' section. The order of the appends is the order of members in the generated class: the header,
' fields, Initialize, RunCommand, error count, Cleanup, helpers, properties, Read, Write, and the
' closing template.
Imports System.Text
Imports XDoc.CRFs.CRStructure
Imports XDoc.CRFs.CRDataType
Imports LanraTor.LanraTor
Imports System.Web.HttpUtility
Imports XDoc.CoreXDoc
Imports XDoc.RSI.RSIDataControls
Imports XDoc.EvmeLio.EvmeLio

Namespace AldaZo
Partial Public Class CRCompiler

    ''' <summary>
    ''' Builds the whole generated class as one string and returns it. JobName, the icon's Alias and
    ''' its Name fill the header placeholders. The TDML-specific settings all come from the icon
    ''' cast to TDMLCRObjectIcon. The same cs and pf objects are reused for every template section.
    ''' </summary>
    Private Function BuildTeradataMultiLoadClass(ByVal JobName As String, ByVal s As CRObjectIcon, _
    ByVal cs As CRCodeItemCollection, _
    ByVal pf As CRParameterFunctions) As String
        Dim Indent As String = vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab
        Dim Code As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New StringBuilder
        Dim c As FileStructure, cf As CRFileStructure
        Dim NL As String = vbCrLf
        ' The cast throws InvalidCastException unless s is a TDMLCRObjectIcon or derives from one,
        ' so the method only accepts MultiLoad icons.
        Dim o As TDMLCRObjectIcon = CType(s, TDMLCRObjectIcon)
        ' One parameter collection serves every template. Each section clears it before adding its
        ' own placeholders, so values from an earlier section are never substituted into a later
        ' one.
        Dim p As New CRParametersCollection

        Dim s1 As String = ""
        Dim sb1 As SQLBuilder
        sb1 = New SQLBuilder(s)

        ' *********************************************************************************
        ' Add TextClass - Header.
        ' *********************************************************************************
        ci = cs.ItemData("TextClassHeader")
        ' pf is detached from the collection while it is refilled, then attached again just before
        ' Replace runs. Every later section follows the same clear, fill, attach, Replace
        ' sequence.
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New CRParameter("ALIAS", s.Alias))
        p.Add(New CRParameter("DESCRIPTION", s.Name))
        p.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = p
        ' Replace turns the template's placeholders into the values added above, for example ALIAS
        ' into s.Alias.
        Code = pf.Replace(ci.GetCode)
        sb.Append(Code & NL)

        ' *********************************************************************************
        ' Add TextClass - Fields.
        ' *********************************************************************************
        cf = Me.ExtractFileStructure(s)
        ' Emits one field declaration per column, in the order the structure yields them. An icon
        ' with no columns produces no declarations.
        For Each c In cf
            p.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("GenericFieldDeclaration")
            p.Add(New CRParameter("FLDNAME", c.AliasColumnName))
            ' FLDTYPE is the column's data type translated to a VB type name by MapDataTypeToVB.
            p.Add(New CRParameter("FLDTYPE", c.MapDataTypeToVB))
            pf.Parameters = p
            Code = pf.Replace(ci.GetCode)
            sb.Append(Code & NL)
        Next

        ' *********************************************************************************
        ' Add TextClass - New method.
        ' *********************************************************************************
        ci = cs.ItemData("TextClassNew")
        ' This template is appended as is, with no parameter substitution.
        sb.Append(ci.GetCode & NL)

        ' *********************************************************************************
        ' Add TDMLClass - Initialize() Header.
        ' *********************************************************************************
        ci = cs.ItemData("TDMLClassInitializeHeader")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = p
        Code = pf.Replace(ci.GetCode)
        sb.Append(Code & NL)

        ' *********************************************************************************
        ' Add TDMLClass - Initialize() - For each.
        ' *********************************************************************************
        p.Clear()
        pf.Parameters = Nothing
        ' The structure is extracted again rather than reusing the earlier cf, and each later
        ' per-column section does the same.
        cf = Me.ExtractFileStructure(s)
        For Each c In cf
            p.Clear()
            pf.Parameters = Nothing
            ci = cs.ItemData("TextClassInitializeFields")
            p.Add(New CRParameter("FLDNAME", c.AliasColumnName))
            p.Add(New CRParameter("FLDTYPE", c.MapDataTypeToVB))
            ' Key flag, size and decimals are passed as text through ToString. For example, IsKey
            ' True becomes "True" and a ColumnSize of 10 becomes "10".
            p.Add(New CRParameter("FLDISKEY", c.IsKey.ToString))
            p.Add(New CRParameter("FLDSIZE", c.ColumnSize.ToString))
            p.Add(New CRParameter("FLDDEC", c.ColumnDecs.ToString))
            pf.Parameters = p
            Code = pf.Replace(ci.GetCode)
            sb.Append(Code & NL)
        Next

        ' *********************************************************************************
        ' Add TDMLClass - Initialize() Footer.
        ' *********************************************************************************
        p.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TDMLClassInitializeFooter")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New CRParameter("JOBNAME", JobName))
        p.Add(New CRParameter("ALIAS", s.Alias))
        ' The end-of-file marker is always "DOS", whatever the icon holds.
        p.Add(New CRParameter("EOFMARKER", "DOS"))
        ' The first test is case-insensitive through ToUpper, so "tab" or "Tab" selects Tab. The
        ' comma test is an exact match. Both named types pass a character code of "0". Any other
        ' delimiter goes to Other with its character code.
        If CType(s, TDMLCRObjectIcon).DelimiterChar.ToUpper = "TAB" Then
            p.Add(New CRParameter("DELIMITERTYPE", "Tab"))
            p.Add(New CRParameter("DELIMITERCHARCODE", "0"))
        ElseIf CType(s, TDMLCRObjectIcon).DelimiterChar = "," Then
            p.Add(New CRParameter("DELIMITERTYPE", "Comma"))
            p.Add(New CRParameter("DELIMITERCHARCODE", "0"))
        Else
            p.Add(New CRParameter("DELIMITERTYPE", "Other"))
            ' AscW gives the UTF-16 code of the first character only. For example, "|" gives
            ' "124", and "||" also gives "124". An empty delimiter makes AscW throw
            ' ArgumentException.
            p.Add(New CRParameter("DELIMITERCHARCODE", AscW(o.DelimiterChar).ToString))
        End If
        ' String wrapping is always reported off, with a wrap character code of "0".
        p.Add(New CRParameter("STRINGSWRAPPEDIN", "False"))
        p.Add(New CRParameter("STRINGSWRAPPEDINCHAR", CStr(0)))

        p.Add(New CRParameter("ControlFile", o.ControlFile))
        p.Add(New CRParameter("DelimiterChar", o.DelimiterChar))
        p.Add(New CRParameter("Sessions", o.Sessions))
        p.Add(New CRParameter("ErrorLimit", o.ErrorLimit.ToString))
        p.Add(New CRParameter("Sleep", o.Sleep.ToString))
        p.Add(New CRParameter("Tenacity", o.Tenacity.ToString))
        p.Add(New CRParameter("Server", o.Server.ToString))
        ' Some placeholder names differ from the icon's property names: SignOn fills UserName and
        ' Database fills Catalog.
        p.Add(New CRParameter("UserName", o.SignOn))
        p.Add(New CRParameter("Password", o.Password))
        p.Add(New CRParameter("Catalog", o.Database))
        p.Add(New CRParameter("PreRunOSCommand", o.PreRunOSCommand))
        p.Add(New CRParameter("TableName", o.TableName))
        ' The CREATE TABLE text is flattened to a single line. Comment lines are stripped while
        ' the text still has its line breaks, and then the breaks become spaces.
        s1 = o.CreateTable
        s1 = StripCommentLines(s1)
        ' CRLF is replaced before bare LF so each pair becomes one space. In the other order, "a"
        ' CRLF "b" would end up as "a", a stray CR, a space, then "b".
        s1 = s1.Replace(vbCrLf, " ")
        s1 = s1.Replace(vbLf, " ")
        p.Add(New CRParameter("CreateTableSQL", s1))
        ' The input layout definition keeps its line structure by encoding breaks as the marker
        ' "<CRNL>". The same CRLF-then-LF order applies, so "A" CRLF "B" becomes "A<CRNL>B".
        s1 = o.BuildInputTextFileDefinition
        s1 = s1.Replace(vbCrLf, "<CRNL>")
        s1 = s1.Replace(vbLf, "<CRNL>")
        p.Add(New CRParameter("DEFINELayout", s1))
        p.Add(New CRParameter("LoadFile", o.LoadFile))
        p.Add(New CRParameter("RecordStartAt", o.RecordStartAt.ToString))
        p.Add(New CRParameter("RecordEndAt", o.RecordEndAt.ToString))
        p.Add(New CRParameter("CheckPoint", o.Checkpoint.ToString))
        p.Add(New CRParameter("PostRunOSCommand", o.PostRunOSCommand))
        p.Add(New CRParameter("DropTable", o.DropTable.ToString))
        p.Add(New CRParameter("Action", o.Action.ToString))
        p.Add(New CRParameter("DataEncryption", o.DataEncryption.ToString))
        p.Add(New CRParameter("ErrorTable1", o.ErrorTable1))
        p.Add(New CRParameter("ErrorTable2", o.ErrorTable2))
        ' Mutates the icon itself, so the trailing backslash stays on o.WorkingDirectory after
        ' this call. For example, "C:\Jobs" becomes "C:\Jobs\". An empty WorkingDirectory is left
        ' empty.
        If o.WorkingDirectory <> "" AndAlso o.WorkingDirectory(o.WorkingDirectory.Length - 1) <> "\"c Then o.WorkingDirectory = o.WorkingDirectory & "\"
        p.Add(New CRParameter("WORKINGDIRECTORY", o.WorkingDirectory))
        p.Add(New CRParameter("AMPCheck", o.AMPCheck.ToString))
        p.Add(New CRParameter("DateForm", o.DateForm.ToString))
        p.Add(New CRParameter("WorkTable", o.WorkTable))
        p.Add(New CRParameter("LogTable", o.LogTable))
        p.Add(New CRParameter("TableWaitHrs", o.TableWaitHours.ToString))
        p.Add(New CRParameter("DMLLabel", o.BuildDMLLabel))
        ' An enabled custom script is passed with its breaks encoded as "<CRNL>" and a flag of
        ' "True". Otherwise the script value is a single space and the flag is "False".
        If o.CustomScriptEnabled = True Then
            s1 = o.CustomScript
            s1 = s1.Replace(vbCrLf, "<CRNL>")
            s1 = s1.Replace(vbLf, "<CRNL>")
            p.Add(New CRParameter("CustomScript", s1))
            p.Add(New CRParameter("CustomScriptFlag", "True"))
        Else
            p.Add(New CRParameter("CustomScript", " "))
            p.Add(New CRParameter("CustomScriptFlag", "False"))
        End If

        ' The INSERT, UPDATE and DELETE statements for the script are all built by the icon
        ' against its TableName.
        p.Add(New CRParameter("SCRIPTInsertStmt", o.BuildMultiLoadScriptINSERTStmt(o.TableName)))
        p.Add(New CRParameter("SCRIPTUpdateStmt", o.BuildMultiLoadScriptUPDATEStmt(o.TableName)))
        p.Add(New CRParameter("SCRIPTDeleteStmt", o.BuildMultiLoadScriptDELETEStmt(o.TableName)))

        ' The footer template receives every setting gathered since the footer section began, in a
        ' single Replace call.
        pf.Parameters = p
        Code = pf.Replace(ci.GetCode)

        sb.Append(Code & NL)

        ' *********************************************************************************
        ' Add TDMLClass - RunCommand() Header.
        ' *********************************************************************************
        p.Clear()
        pf.Parameters = Nothing
        ' The RunCommand template needs only the alias and the icon's CommandTimeout as text.
        ci = cs.ItemData("TDMLRunCommand")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New CRParameter("ALIAS", s.Alias))
        p.Add(New CRParameter("CMDTIMEOUT", CType(s, TDMLCRObjectIcon).CommandTimeout.ToString))
        pf.Parameters = p
        Code = pf.Replace(ci.GetCode)
        sb.Append(Code & NL)

        ' *********************************************************************************
        ' Add TDMLClass - GetErrorTableCount() Header.
        ' *********************************************************************************
        p.Clear()
        pf.Parameters = Nothing
        ci = cs.ItemData("TDMLGetErrorTableCount")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New CRParameter("ALIAS", s.Alias))
        p.Add(New CRParameter("CMDTIMEOUT", CType(s, TDMLCRObjectIcon).CommandTimeout.ToString))
        ' The error-count template is pointed at ErrorTable1 only; ErrorTable2 is not passed to
        ' this section.
        p.Add(New CRParameter("ERRORTABLENAME", CType(s, TDMLCRObjectIcon).ErrorTable1))
        pf.Parameters = p
        Code = pf.Replace(ci.GetCode)
        sb.Append(Code & NL)

        ' *********************************************************************************
        ' Add TextClassClass - Cleanup() Header.
        ' *********************************************************************************
        p.Clear()
        pf.Parameters = Nothing
        ' The Cleanup template is filled with the alias alone, and the collection is emptied
        ' afterwards for the verbatim templates that follow.
        ci = cs.ItemData("TextClassCleanup")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = p
        Code = pf.Replace(ci.GetCode)
        sb.Append(Code & NL)
        p.Clear()
        pf.Parameters = Nothing

        ' *********************************************************************************
        ' Add TextClassClass - SetWriteKey() Header.
        ' *********************************************************************************
        ci = cs.ItemData("TextClassSetWriteKey")
        ' SetWriteKey, Clear and the generic functions are emitted verbatim, one after another.
        sb.Append(ci.GetCode & NL)

        ' *********************************************************************************
        ' Add TextClassClass - Clear() Header.
        ' *********************************************************************************
        ci = cs.ItemData("TextClassClear")
        sb.Append(ci.GetCode & NL)

        ' *********************************************************************************
        ' Add TextClassClass - GenericFunctions() Header.
        ' *********************************************************************************
        ci = cs.ItemData("TextClassGenericFunctions")
        sb.Append(ci.GetCode & NL)

        ' *********************************************************************************
        ' Add TextClass - Declare Properties.
        ' *********************************************************************************
        cf = Me.ExtractFileStructure(s)
        ' Emits one property per column, built from the same name and VB type used for the field
        ' declarations.
        For Each c In cf
            p.Clear()
            pf.Parameters = Nothing

            ci = cs.ItemData("GenericFieldProperties")
            p.Add(New CRParameter("FLDNAME", c.AliasColumnName))
            p.Add(New CRParameter("FLDTYPE", c.MapDataTypeToVB))
            pf.Parameters = p
            Code = pf.Replace(ci.GetCode)
            sb.Append(Code & NL)
        Next

        ' *********************************************************************************
        ' Add TextClassClass - Read() Header.
        ' *********************************************************************************
        ci = cs.ItemData("TextClassReadHeader")
        ' The Read header is appended verbatim and opens the Read section, which the per-column
        ' initialisation and field-reading code below fill in before the Read footer.
        sb.Append(ci.GetCode & NL)

        ' *********************************************************************************
        ' Add TextClass - Initialize fields.
        ' *********************************************************************************
        cf = Me.ExtractFileStructure(s)
        ' Each column is reset to the default value its data type maps to, through
        ' MapDataTypeToDefaultValue.
        For Each c In cf
            p.Clear()
            pf.Parameters = Nothing

            ci = cs.ItemData("GenericFieldInitialize")
            p.Add(New CRParameter("FLDNAME", c.AliasColumnName))
            p.Add(New CRParameter("INITVAL", c.MapDataTypeToDefaultValue))
            pf.Parameters = p
            Code = pf.Replace(ci.GetCode)
            sb.Append(Code & NL)
        Next
        p.Clear()
        pf.Parameters = Nothing


        ' *********************************************************************************
        ' Add TextClass - Begin Read.
        ' *********************************************************************************
        ci = cs.ItemData("TextClassBeginRead")
        ' The begin-read template is appended verbatim before the per-column read code.
        sb.Append(ci.GetCode & NL)

        cf = Me.ExtractFileStructure(s)
        For Each c In cf
            p.Clear()
            pf.Parameters = Nothing

            ' Each column's read code gets the same type default as DEFAULTTO.
            ci = cs.ItemData("TextClassGetFieldCode")
            p.Add(New CRParameter("FLDNAME", c.AliasColumnName))
            p.Add(New CRParameter("DEFAULTTO", c.MapDataTypeToDefaultValue()))
            ' COMPARETYPE supplies the operator for the template: "Is" for string columns and "="
            ' for every other type.
            If c.MapDataTypeToIndex = eDataTypeIndex.iStringDataType Then
                p.Add(New CRParameter("COMPARETYPE", "Is"))
            Else
                p.Add(New CRParameter("COMPARETYPE", "="))
            End If
            pf.Parameters = p
            Code = pf.Replace(ci.GetCode)
            sb.Append(Code & NL)
        Next

        ' *********************************************************************************
        ' Add TextClassClass - Read() Footer.
        ' *********************************************************************************
        p.Clear()
        pf.Parameters = Nothing
        ' The Read footer is filled with the alias alone, and the collection is emptied again
        ' afterwards.
        ci = cs.ItemData("TextClassReadFooter")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = p
        Code = pf.Replace(ci.GetCode)
        sb.Append(Code & NL)
        p.Clear()
        pf.Parameters = Nothing

        ' *********************************************************************************
        ' Add TextClassClass - Write() Header.
        ' *********************************************************************************
        ci = cs.ItemData("TextClassWriteHeader")
        ' The Write header is appended verbatim before the per-column write code.
        sb.Append(ci.GetCode & NL)

        ' *********************************************************************************
        ' Add TextClassClass - Write() Fields.
        ' *********************************************************************************
        cf = Me.ExtractFileStructure(s)
        For Each c In cf
            ' The test is an exact, case-sensitive match on "DateTime". Only those columns use the
            ' date template with the icon's VBNetDateFormat, and every other column uses the plain
            ' set-field template.
            If c.Datatype = "DateTime" Then
                p.Clear()
                pf.Parameters = Nothing
                ci = cs.ItemData("TextClassWriteSetFieldsDateTime")
                p.Add(New CRParameter("FLDNAME", c.AliasColumnName))
                p.Add(New CRParameter("DATETIMEFORMAT", o.VBNetDateFormat))
                pf.Parameters = p
                Code = pf.Replace(ci.GetCode)
                sb.Append(Code & NL)
            Else
                p.Clear()
                pf.Parameters = Nothing
                ci = cs.ItemData("TextClassWriteSetFields")
                p.Add(New CRParameter("FLDNAME", c.AliasColumnName))
                pf.Parameters = p
                Code = pf.Replace(ci.GetCode)
                sb.Append(Code & NL)
            End If
        Next

        ' *********************************************************************************
        ' Add TextClassClass - Write() Footer.
        ' *********************************************************************************
        p.Clear()
        pf.Parameters = Nothing

        ' The Write footer is filled with the alias alone, and the collection is emptied
        ' afterwards.
        ci = cs.ItemData("TextClassWriteFooter")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = p
        Code = pf.Replace(ci.GetCode)
        sb.Append(Code & NL)
        p.Clear()
        pf.Parameters = Nothing

        ' *********************************************************************************
        ' Add TextClassClass - End Class.
        ' *********************************************************************************
        ci = cs.ItemData("TextClassEndClass")
        ' The closing template ends the generated class. Every section, including this one, is
        ' followed by a CRLF in the returned text.
        sb.Append(ci.GetCode & NL)

        Return sb.ToString
    End Function

End Class
End Namespace
