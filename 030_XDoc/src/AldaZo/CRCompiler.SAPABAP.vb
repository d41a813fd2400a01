' Generates the source text of a reader class for one SAP function call by filling named code
' templates from cs and joining them in a fixed order. The order is class header, per-field
' declarations, constructor, initialize, the execute section (connection settings, selection
' parameters, footer), fixed cleanup, key and clear blocks, property blocks, then the read routine
' and the class end. One parameter collection and one replacer are shared by every step: each
' filled template clears psc, detaches pf.Parameters, adds its values, reattaches psc and calls
' pf.Replace. Every field flagged AsExpression gets a companion String member named with the
' suffix "AsExpression" in the declaration, property and initialize sections.
Option Strict Off
Option Explicit On

Imports LanraTor.LanraTor
Imports XDoc.CREvaluator
Imports XDoc.CRFs
Imports System.Text
Imports XDoc.CRText
Imports XDoc.DralaVio
Imports XDoc.DBFavoritesBookshelf.Favorites
Imports XDoc.CRWizard
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinListBar
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Checksums
Imports CRHash
Imports CREncryption

Namespace AldaZo
Partial Public Class CRCompiler

    ''' <summary>
    ''' Returns the generated class text; s is cast to SAPBAPICRObjectIcon further down, so any
    ''' other icon type makes CType throw InvalidCastException partway through the build.
    ''' </summary>
    Private Function BuildSAPABAPClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

        Dim Code As String
        Dim c As LanraTor.LanraTor.CRCodeItem
        Dim p As CRParameter
        Dim psc As LanraTor.LanraTor.CRParametersCollection = New LanraTor.LanraTor.CRParametersCollection
        Dim sb As StringBuilder = New StringBuilder()
        Dim fs As CRFs.CRStructure.FileStructure
        Dim cfs As CRFs.CRStructure.CRFileStructure
        Dim crlf As String = ControlChars.CrLf

        Dim sqlb As SQLBuilder = New SQLBuilder(s)
        ' Gives fs a real instance up front; if the column structure is empty, no loop ever
        ' reassigns fs, and the selection-parameter loop still needs it to call
        ' MapDataTypeFromSAP.
        fs = New CRFs.CRStructure.FileStructure

        'Build Header 
        c = cs.ItemData("SAPABAPClassHeader")
        psc.Clear()
        ' Detaching the parameters before refilling psc means the Replace below sees only this
        ' template's values, not those left by the previous step.
        pf.Parameters = Nothing
        psc.Add(New CRParameter("ALIAS", s.Alias))
        psc.Add(New CRParameter("DESCRIPTION", s.Name))
        psc.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = psc
        Code = pf.Replace(c.GetCode())
        sb.Append(Code & crlf)

        'build declaration of fields and fields with asexpression

        cfs = ExtractFileStructure(s)
        ' Each column becomes one declaration typed by MapDataTypeToVB, plus a String companion
        ' when it is an AsExpression column.
        For Each fs In cfs
            psc.Clear()
            pf.Parameters = Nothing
            c = cs.ItemData("GenericFieldDeclaration")
            psc.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            psc.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB()))
            pf.Parameters = psc
            Code = pf.Replace(c.GetCode())
            sb.Append(Code & crlf)

            If fs.AsExpression Then
                psc.Clear()
                pf.Parameters = Nothing
                c = cs.ItemData("GenericFieldDeclaration")
                ' The alias is trimmed only for the companion name, so an alias "Qty " yields
                ' "QtyAsExpression", while the main field keeps the untrimmed alias.
                psc.Add(New CRParameter("FLDNAME", fs.AliasColumnName.Trim() & "AsExpression"))
                psc.Add(New CRParameter("FLDTYPE", "String"))
                pf.Parameters = psc
                Code = pf.Replace(c.GetCode())
                sb.Append(Code & crlf)
            End If
        Next


        c = cs.ItemData("SAPABAPClassNew")
        psc.Clear()
        pf.Parameters = Nothing
        ' The license value comes from the m_SAPLicense field of this class rather than from the
        ' icon, so it must be set before this method runs.
        psc.Add(New CRParameter("ERPCONNECTLICNUM", m_SAPLicense))
        pf.Parameters = psc
        Code = pf.Replace(c.GetCode())
        sb.Append(Code & crlf)

        c = cs.ItemData("SAPABAPClassInitialize")
        psc.Clear()
        pf.Parameters = Nothing
        psc.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = psc
        Code = pf.Replace(c.GetCode())
        sb.Append(Code & crlf)

        ' Clears the shared state left by the initialize step before the execute section starts.
        psc.Clear()
        pf.Parameters = Nothing


        'Then Build ExecuteDataReader Header
        c = cs.ItemData("SAPABAPClassExecuteDataReader")
        psc.Clear()
        pf.Parameters = Nothing
        psc.Add(New CRParameter("ALIAS", s.Alias))
        psc.Add(New CRParameter("DESCRIPTION", s.Name))
        pf.Parameters = psc
        Code = pf.Replace(c.GetCode())
        sb.Append(Code & crlf)

        'Then Build ExecuteDataReader

        psc.Clear()
        pf.Parameters = Nothing
        c = cs.ItemData("SAPABAPExecuteHeader")
        psc.Clear()
        pf.Parameters = Nothing
        psc.Add(New CRParameter("ALIAS", s.Alias))
        psc.Add(New CRParameter("DESCRIPTION", s.Name))
        ' The connection settings of the SAP icon are written into the generated execute header as
        ' template values; SystemNumber is converted to text because parameters carry strings.
        psc.Add(New CRParameter("SAPSERVER", CType(s, SAPBAPICRObjectIcon).Server))
        psc.Add(New CRParameter("SYSTEMNUMBER", CType(s, SAPBAPICRObjectIcon).SystemNumber.ToString()))
        psc.Add(New CRParameter("USERNAME", CType(s, SAPBAPICRObjectIcon).Username))
        psc.Add(New CRParameter("PASSWORD", CType(s, SAPBAPICRObjectIcon).Password))
        psc.Add(New CRParameter("LANGUAGE", CType(s, SAPBAPICRObjectIcon).Language))
        psc.Add(New CRParameter("CLIENTID", CType(s, SAPBAPICRObjectIcon).ClientID))
        psc.Add(New CRParameter("FUNCTIONNAME", CType(s, SAPBAPICRObjectIcon).FunctionName))
        pf.Parameters = psc
        Code = pf.Replace(c.GetCode())
        sb.Append(Code & crlf)


        psc.Clear()
        pf.Parameters = Nothing
        ' The parameter template is fetched once and reused for every selection parameter in the
        ' loop below.
        c = cs.ItemData("SAPABAPExecuteParam")
        psc.Clear()
        pf.Parameters = Nothing

        Dim selparam As SAPSelectionParameter = Nothing

        ' A missing SelectionParameters collection simply yields an execute section with no
        ' parameter lines.
        If CType(s, SAPBAPICRObjectIcon).SelectionParameters IsNot Nothing Then

            For Each selparam In CType(s, SAPBAPICRObjectIcon).SelectionParameters
                ' Entries with a blank or missing name, or a blank or missing first value, produce
                ' no code; an entry named "MATNR" with Value1 "  " is skipped entirely.
                If selparam.Name IsNot Nothing AndAlso selparam.Name.Trim() <> "" Then
                    If selparam.Value1 IsNot Nothing AndAlso selparam.Value1.Trim <> "" Then
                        psc.Clear()
                        pf.Parameters = Nothing
                        ' fs here is whatever the last field loop left behind, or the instance
                        ' created at the start when there were no columns; only its mapping method
                        ' is used, not its column data.
                        psc.Add(New CRParameter("PARAMETERDATATYPE", fs.MapDataTypeFromSAP(selparam.Type)))
                        psc.Add(New CRParameter("PARAMETERNAME", selparam.Name))
                        ' Only the first value of each selection parameter goes into the code,
                        ' formatted by the parameter itself for use as a literal.
                        psc.Add(New CRParameter("PARAMETERVALUE", selparam.GetParameterValueFormattedForCode(SAPSelectionParameter.WhichValue.One)))
                        pf.Parameters = psc
                        Code = pf.Replace(c.GetCode())
                        sb.Append(Code & crlf)
                        psc.Clear()
                        pf.Parameters = Nothing
                    End If
                End If
            Next
        End If

        'Then Build ExecuteDataReader Footer
        psc.Clear()
        pf.Parameters = Nothing
        ' The footer needs only the alias; connection values are not repeated here.
        c = cs.ItemData("SAPABAPExecuteFooter")
        psc.Clear()
        pf.Parameters = Nothing
        psc.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = psc
        Code = pf.Replace(c.GetCode())
        sb.Append(Code & crlf)

        'Then Build Cleanup
        psc.Clear()
        pf.Parameters = Nothing
        c = cs.ItemData("SAPABAPClassCleanup")
        ' These blocks are appended verbatim, with no placeholder replacement, so their templates
        ' must not depend on parameters.
        sb.Append(c.GetCode() & crlf)

        psc.Clear()
        pf.Parameters = psc
        c = cs.ItemData("SAPABAPClassSetReadKeyHeader")
        sb.Append(c.GetCode() & crlf)

        psc.Clear()
        pf.Parameters = psc
        c = cs.ItemData("SAPABAPClassSetReadKeyFooter")
        sb.Append(c.GetCode() & crlf)

        psc.Clear()
        pf.Parameters = psc
        c = cs.ItemData("SAPABAPClassSetWriteKeyHeader")
        sb.Append(c.GetCode() & crlf)

        psc.Clear()
        pf.Parameters = psc
        c = cs.ItemData("SAPABAPClassSetWriteKeyFooter")
        sb.Append(c.GetCode() & crlf)

        psc.Clear()
        pf.Parameters = psc
        c = cs.ItemData("SAPABAPClassClearFunction")
        sb.Append(c.GetCode() & crlf)

        psc.Clear()
        pf.Parameters = psc

        'Then Build Generic Field Properties
        c = cs.ItemData("SAPABAPClassGenericFunctionsProperties")
        psc.Clear()
        pf.Parameters = Nothing
        psc.Add(New CRParameter("ALIAS", s.Alias))
        ' The date format is fixed as an eight-digit year-month-day pattern for the generic
        ' property helpers.
        psc.Add(New CRParameter("DATETIMEFORMAT", "yyyyMMdd"))
        pf.Parameters = psc
        Code = pf.Replace(c.GetCode())
        sb.Append(Code & crlf)

        'then build fields properties and fields properties with asexpression

        psc.Clear()
        pf.Parameters = Nothing

        ' The column structure is extracted again for each per-field section instead of reusing
        ' the earlier result.
        cfs = ExtractFileStructure(s)
        For Each fs In cfs
            psc.Clear()
            pf.Parameters = Nothing
            c = cs.ItemData("GenericFieldProperties")
            psc.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            psc.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB()))
            pf.Parameters = psc
            Code = pf.Replace(c.GetCode())
            sb.Append(Code & crlf)

            If fs.AsExpression Then
                psc.Clear()
                pf.Parameters = Nothing
                c = cs.ItemData("GenericFieldProperties")
                psc.Add(New CRParameter("FLDNAME", fs.AliasColumnName.Trim() & "AsExpression"))
                psc.Add(New CRParameter("FLDTYPE", "String"))
                pf.Parameters = psc
                Code = pf.Replace(c.GetCode())
                sb.Append(Code & crlf)
            End If
        Next

        'Then Build Read
        c = cs.ItemData("SAPABAPClassReadHeader")
        sb.Append(c.GetCode() & crlf)

        cfs = ExtractFileStructure(s)
        For Each fs In cfs
            psc.Clear()
            pf.Parameters = Nothing
            ' Each field is reset to the default for its data type before a row is read, so values
            ' from a previous row cannot leak through.
            c = cs.ItemData("GenericFieldInitialize")
            psc.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            psc.Add(New CRParameter("INITVAL", fs.MapDataTypeToDefaultValue()))
            pf.Parameters = psc
            Code = pf.Replace(c.GetCode())
            sb.Append(Code & crlf)

            'If there is asexpression, we need to initialize the matching field too.
            If fs.AsExpression Then
                psc.Clear()
                pf.Parameters = Nothing
                c = cs.ItemData("GenericFieldInitialize")
                psc.Add(New CRParameter("FLDNAME", fs.AliasColumnName.Trim() & "AsExpression"))
                ' The VB literal """""" produces two quote characters, so the generated code
                ' assigns an empty string to the companion field.
                psc.Add(New CRParameter("INITVAL", """"""))
                pf.Parameters = psc
                Code = pf.Replace(c.GetCode())
                sb.Append(Code & crlf)
            End If
        Next

        psc.Clear()
        pf.Parameters = Nothing
        ' The begin-read block separates field initialization from the per-column fetch code that
        ' follows.
        c = cs.ItemData("SAPABAPClassBeginRead")
        sb.Append(c.GetCode() & crlf)

        cfs = ExtractFileStructure(s)
        For Each fs In cfs
            psc.Clear()
            pf.Parameters = Nothing
            c = cs.ItemData("SAPABAPClassGetFieldCode")
            ' The ordinal is looked up by alias in cfs, so each generated fetch reads the column
            ' at the position cfs reports for that alias; companion AsExpression fields get no
            ' fetch code here.
            psc.Add(New CRParameter("COLUMNORDINAL", CStr(cfs.IndexOf(fs.AliasColumnName))))
            psc.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            ' DEFAULTTO uses the same type default as initialization, giving the fetch code a
            ' fallback value for each column.
            psc.Add(New CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue()))
            pf.Parameters = psc
            Code = pf.Replace(c.GetCode())
            sb.Append(Code & crlf)
        Next

        psc.Clear()
        pf.Parameters = Nothing
        c = cs.ItemData("SAPABAPClassReadFooter")
        sb.Append(c.GetCode() & crlf)

        'Then Build Footer
        c = cs.ItemData("SAPABAPClassEndClass")
        sb.Append(c.GetCode() & crlf)

        ' The result is the concatenation of all blocks, each followed by a CR/LF pair.
        Return sb.ToString
    End Function


End Class
End Namespace
