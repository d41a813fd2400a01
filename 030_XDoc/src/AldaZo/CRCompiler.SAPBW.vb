' Generates Visual Basic source text for a class that reads an SAP BW cube, by looking up named
' code templates in a CRCodeItemCollection and filling their placeholders through a
' CRParameterFunctions instance. A single parameter collection is reused for every template: it is
' cleared, refilled with name/value pairs, handed to pf, passed through Replace, and then
' detached. The templates are emitted in a fixed order. That order runs from class header, field
' declarations, constructor, initialize and execute sections (with connection settings, selection
' parameters and dimension/measure flags) through fixed helper blocks, properties, field
' initialization and per-column getters to the class end. The order of the appended text is the
' order of the generated class.
Imports System.Text
Imports ICSharpCode.SharpZipLib.Zip
Imports CRFusion
Imports DBComm
Imports CRFs.CRStructure
Imports CRFileLayout.CRFileFunctions
Imports System.Web.HttpUtility
Imports ActiproSoftware.Text
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Text.Searching
Imports ActiproSoftware.Text.Parsing
Imports LanraTor.LanraTor
Imports CRDatabaseProperties.Database

Namespace AldaZo
Partial Public Class CRCompiler

#Region "SQL Builder (internal class)"
#Region "SAP BW Functions"

    ''' <summary>
    ''' Returns the whole generated class as one string, with vbCrLf after every template. The first
    ''' four blocks accept any CRObjectIcon, but from the execute header on, s is cast to
    ''' SAPBWCRObjectIcon. Any other icon type therefore throws InvalidCastException there, and the
    ''' text built so far is lost.
    ''' </summary>
    Private Function BuildSAPBWClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim CurrentParameter As New CRParametersCollection
        Dim RetVal As String
        Dim ThisCode As CRCodeItem
        Dim CodeBuilder As New StringBuilder
        Dim CurrentField As FileStructure
        Dim CurrentFileStruct As CRFileStructure
        Dim LineFeed As String = vbCrLf
        Dim CurrentSelectionParameter As SAPSelectionParameter

        Dim sb As New SQLBuilder(s)
        CurrentField = New CRFs.CRStructure.FileStructure

        ' The class header gets the icon alias, its display name and the job name. Before any
        ' Replace, pf.Parameters is detached, and the shared list is cleared and refilled. Because
        ' pf holds a reference to the same collection, clearing it while still attached would also
        ' empty what pf sees.
        ThisCode = cs.ItemData("SAPBWClassHeader")
        CurrentParameter.Clear()
        pf.Parameters = Nothing
        CurrentParameter.Add(New CRParameter("ALIAS", s.Alias))
        CurrentParameter.Add(New CRParameter("DESCRIPTION", s.Name))
        CurrentParameter.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = CurrentParameter
        RetVal = pf.Replace(ThisCode.GetCode())
        CodeBuilder.Append(RetVal & LineFeed)

        ' Each field gets a declaration typed from MapDataTypeToVB. A field flagged AsExpression
        ' also gets a second String member whose name is the trimmed alias plus "AsExpression".
        ' For example, an alias of "Total " yields "Total " and "TotalAsExpression".
        CurrentFileStruct = ExtractFileStructure(s)
        For Each CurrentField In CurrentFileStruct
            CurrentParameter.Clear()
            pf.Parameters = Nothing
            ThisCode = cs.ItemData("GenericFieldDeclaration")
            CurrentParameter.Add(New CRParameter("FLDNAME", CurrentField.AliasColumnName))
            CurrentParameter.Add(New CRParameter("FLDTYPE", CurrentField.MapDataTypeToVB()))
            pf.Parameters = CurrentParameter
            RetVal = pf.Replace(ThisCode.GetCode())
            CodeBuilder.Append(RetVal & LineFeed)
            If CurrentField.AsExpression = True Then
                CurrentParameter.Clear()
                pf.Parameters = Nothing
                ThisCode = cs.ItemData("GenericFieldDeclaration")
                CurrentParameter.Add(New CRParameter("FLDNAME", CurrentField.AliasColumnName.Trim() & "AsExpression"))
                CurrentParameter.Add(New CRParameter("FLDTYPE", "String"))
                pf.Parameters = CurrentParameter
                RetVal = pf.Replace(ThisCode.GetCode())
                CodeBuilder.Append(RetVal & LineFeed)
            End If
        Next

        ' The constructor template is filled only with the license value held in m_SAPLicense.
        ThisCode = cs.ItemData("SAPBWClassNew")
        CurrentParameter.Clear()
        pf.Parameters = Nothing
        CurrentParameter.Add(New CRParameter("ERPCONNECTLICNUM", m_SAPLicense))
        pf.Parameters = CurrentParameter
        RetVal = pf.Replace(ThisCode.GetCode())
        CodeBuilder.Append(RetVal & LineFeed)

        ' The initialize template receives the job name again; the header does not pass it along.
        ThisCode = cs.ItemData("SAPBWClassInitialize")
        CurrentParameter.Clear()
        pf.Parameters = Nothing
        CurrentParameter.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = CurrentParameter
        RetVal = pf.Replace(ThisCode.GetCode())
        CodeBuilder.Append(RetVal & LineFeed)

        CurrentParameter.Clear()
        pf.Parameters = Nothing
        ' The data-reader template takes the same alias and description as the class header.
        ThisCode = cs.ItemData("SAPBWClassExecuteDataReader")
        CurrentParameter.Clear()
        pf.Parameters = Nothing
        CurrentParameter.Add(New CRParameter("ALIAS", s.Alias))
        CurrentParameter.Add(New CRParameter("DESCRIPTION", s.Name))
        pf.Parameters = CurrentParameter
        RetVal = pf.Replace(ThisCode.GetCode())
        CodeBuilder.Append(RetVal & LineFeed)
        CurrentParameter.Clear()
        pf.Parameters = Nothing

        ' The execute header embeds every connection setting of the SAP BW icon as literal text in
        ' the generated code. SystemNumber is converted with ToString; the other settings are
        ' inserted as they are.
        ThisCode = cs.ItemData("SAPBWExecuteHeader")
        CurrentParameter.Clear()
        pf.Parameters = Nothing
        CurrentParameter.Add(New CRParameter("ALIAS", s.Alias))
        CurrentParameter.Add(New CRParameter("DESCRIPTION", s.Name))

        CurrentParameter.Add(New CRParameter("SAPSERVER", CType(s, SAPBWCRObjectIcon).Server))
        CurrentParameter.Add(New CRParameter("SYSTEMNUMBER", CType(s, SAPBWCRObjectIcon).SystemNumber.ToString()))
        CurrentParameter.Add(New CRParameter("USERNAME", CType(s, SAPBWCRObjectIcon).Username))
        CurrentParameter.Add(New CRParameter("PASSWORD", CType(s, SAPBWCRObjectIcon).Password))
        CurrentParameter.Add(New CRParameter("LANGUAGE", CType(s, SAPBWCRObjectIcon).Language))
        CurrentParameter.Add(New CRParameter("CLIENTID", CType(s, SAPBWCRObjectIcon).ClientID))
        CurrentParameter.Add(New CRParameter("CUBENAME", CType(s, SAPBWCRObjectIcon).CubeName))

        pf.Parameters = CurrentParameter
        RetVal = pf.Replace(ThisCode.GetCode())
        CodeBuilder.Append(RetVal & LineFeed)
        CurrentParameter.Clear()
        pf.Parameters = Nothing

        ' One copy of the parameter template is emitted per selection parameter. A parameter is
        ' skipped when its Name or Value1 is Nothing or only whitespace, and nothing is emitted
        ' when the collection itself is Nothing.
        ThisCode = cs.ItemData("SAPBWExecuteParam")
        CurrentParameter.Clear()
        pf.Parameters = Nothing
        CurrentSelectionParameter = Nothing
        If Not CType(s, SAPBWCRObjectIcon).SelectionParameters Is Nothing Then
            For Each CurrentSelectionParameter In CType(s, SAPBWCRObjectIcon).SelectionParameters
                If Not CurrentSelectionParameter.Name Is Nothing AndAlso Not CurrentSelectionParameter.Name.Trim() = "" AndAlso Not CurrentSelectionParameter.Value1 Is Nothing AndAlso Not CurrentSelectionParameter.Value1.Trim() = "" Then
                    CurrentParameter.Clear()
                    pf.Parameters = Nothing
                    CurrentParameter.Add(New CRParameter("PARAMETERNAME", CurrentSelectionParameter.Name))
                    CurrentParameter.Add(New CRParameter("PARAMETERSIGN", CurrentSelectionParameter.Sign.ToString()))
                    CurrentParameter.Add(New CRParameter("PARAMETEROPERATOR", CurrentSelectionParameter.Operator.ToString()))
                    ' The two comment tokens receive opposite characters. In the generated VB, an
                    ' apostrophe starts a comment and a space leaves the following text active. So
                    ' Between and NotBetween get a space for the dual-value token and an
                    ' apostrophe for the single-value token, and every other operator gets the
                    ' reverse. Only the Between pair also supplies PARAMETERVALUE2.
                    Select Case CurrentSelectionParameter.Operator
                        Case SAPSelectionParameter.SAPSelectionParameterOperators.Between, SAPSelectionParameter.SAPSelectionParameterOperators.NotBetween
                            CurrentParameter.Add(New CRParameter("CTOCOMMENTDUALVALUE", " "))
                            CurrentParameter.Add(New CRParameter("CTOCOMMENTSINGLEVALUE", "'"))
                            CurrentParameter.Add(New CRParameter("PARAMETERVALUE1", CurrentSelectionParameter.GetParameterValueFormattedForCode(SAPSelectionParameter.WhichValue.One)))
                            CurrentParameter.Add(New CRParameter("PARAMETERVALUE2", CurrentSelectionParameter.GetParameterValueFormattedForCode(SAPSelectionParameter.WhichValue.Two)))
                        Case Else
                            CurrentParameter.Add(New CRParameter("CTOCOMMENTDUALVALUE", "'"))
                            CurrentParameter.Add(New CRParameter("CTOCOMMENTSINGLEVALUE", " "))
                            CurrentParameter.Add(New CRParameter("PARAMETERVALUE1", CurrentSelectionParameter.GetParameterValueFormattedForCode(SAPSelectionParameter.WhichValue.One)))
                    End Select
                    pf.Parameters = CurrentParameter
                    RetVal = pf.Replace(ThisCode.GetCode())
                    CodeBuilder.Append(RetVal & LineFeed)
                    CurrentParameter.Clear()
                    pf.Parameters = Nothing
                End If
            Next
        End If

        'ExecuteSetMDXFlag
        CurrentParameter.Clear()
        pf.Parameters = Nothing
        ' The dimension-flag template is repeated for each ColumnLayout entry that has a non-blank
        ' ActualColumnName and whose Comments contain "DIMENSION" in any letter case. The ToUpper
        ' call makes "Dimension" and "dimension" match too.
        ThisCode = cs.ItemData("SAPBWExecuteSetMDXFlagDimension")
        CurrentParameter.Clear()
        pf.Parameters = Nothing

        If Not CType(s, SAPBWCRObjectIcon).ColumnLayout Is Nothing Then
            For Each CurrentField In CType(s, SAPBWCRObjectIcon).ColumnLayout
                If Not CurrentField.ActualColumnName Is Nothing AndAlso Not CurrentField.ActualColumnName.Trim() = "" AndAlso _
                    Not CurrentField.Comments Is Nothing AndAlso CurrentField.Comments.ToUpper().Contains("DIMENSION") Then
                    CurrentParameter.Clear()
                    pf.Parameters = Nothing
                    CurrentParameter.Add(New CRParameter("FIELDNAME", CurrentField.ActualColumnName))
                    pf.Parameters = CurrentParameter
                    RetVal = pf.Replace(ThisCode.GetCode())
                    CodeBuilder.Append(RetVal & LineFeed)
                    CurrentParameter.Clear()
                    pf.Parameters = Nothing
                End If
            Next
        End If
        CurrentParameter.Clear()
        pf.Parameters = Nothing
        ' The measure pass applies the same filter for "MEASURE". A column whose Comments contain
        ' both words is emitted in both passes, and a column with neither word, or with Comments
        ' of Nothing, is emitted in neither.
        ThisCode = cs.ItemData("SAPBWExecuteSetMDXFlagMeasure")
        CurrentParameter.Clear()
        pf.Parameters = Nothing

        If Not CType(s, SAPBWCRObjectIcon).ColumnLayout Is Nothing Then
            For Each CurrentField In CType(s, SAPBWCRObjectIcon).ColumnLayout
                If Not CurrentField.ActualColumnName Is Nothing AndAlso Not CurrentField.ActualColumnName.Trim() = "" AndAlso _
                    Not CurrentField.Comments Is Nothing AndAlso CurrentField.Comments.ToUpper().Contains("MEASURE") Then


                    CurrentParameter.Clear()
                    pf.Parameters = Nothing
                    CurrentParameter.Add(New CRParameter("FIELDNAME", CurrentField.ActualColumnName))
                    pf.Parameters = CurrentParameter
                    RetVal = pf.Replace(ThisCode.GetCode())
                    CodeBuilder.Append(RetVal & LineFeed)
                    CurrentParameter.Clear()
                    pf.Parameters = Nothing
                End If


            Next
        End If


        CurrentParameter.Clear()
        pf.Parameters = Nothing
        ' The execute footer closes the execute section and needs only the alias.
        ThisCode = cs.ItemData("SAPBWExecuteFooter")
        CurrentParameter.Clear()
        pf.Parameters = Nothing
        CurrentParameter.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = CurrentParameter
        RetVal = pf.Replace(ThisCode.GetCode())
        CodeBuilder.Append(RetVal & LineFeed)
        CurrentParameter.Clear()
        pf.Parameters = Nothing


        ' The cleanup, read-key, write-key and clear-function templates are appended verbatim with
        ' GetCode and no Replace call. The empty collection assigned to pf between them has no
        ' effect on their text.
        ThisCode = cs.ItemData("SAPBWClassCleanup")
        CodeBuilder.Append(ThisCode.GetCode() & LineFeed)
        CurrentParameter.Clear()
        pf.Parameters = CurrentParameter
        ThisCode = cs.ItemData("SAPBWClassSetReadKeyHeader")
        CodeBuilder.Append(ThisCode.GetCode() & LineFeed)
        CurrentParameter.Clear()
        pf.Parameters = CurrentParameter
        ThisCode = cs.ItemData("SAPBWClassSetReadKeyFooter")
        CodeBuilder.Append(ThisCode.GetCode() & LineFeed)

        CurrentParameter.Clear()
        pf.Parameters = CurrentParameter
        ThisCode = cs.ItemData("SAPBWClassSetWriteKeyHeader")
        CodeBuilder.Append(ThisCode.GetCode() & LineFeed)
        CurrentParameter.Clear()
        pf.Parameters = CurrentParameter
        ThisCode = cs.ItemData("SAPBWClassSetWriteKeyFooter")
        CodeBuilder.Append(ThisCode.GetCode() & LineFeed)

        CurrentParameter.Clear()
        pf.Parameters = CurrentParameter
        ThisCode = cs.ItemData("SAPBWClassClearFunction")
        CodeBuilder.Append(ThisCode.GetCode() & LineFeed)

        CurrentParameter.Clear()
        pf.Parameters = CurrentParameter

        ' The generic functions and properties template receives the alias and a fixed date
        ' pattern of four-digit year, two-digit month and two-digit day with no separators.
        ThisCode = cs.ItemData("SAPBWClassGenericFunctionsProperties")
        CurrentParameter.Clear()
        pf.Parameters = Nothing
        CurrentParameter.Add(New CRParameter("ALIAS", s.Alias))
        CurrentParameter.Add(New CRParameter("DATETIMEFORMAT", "yyyyMMdd"))
        pf.Parameters = CurrentParameter
        RetVal = pf.Replace(ThisCode.GetCode())
        CodeBuilder.Append(RetVal & LineFeed)
        CurrentParameter.Clear()
        pf.Parameters = Nothing


        ' The structure is extracted again for the property pass. Each field, and each
        ' AsExpression companion, gets a property block with the same name and type pairing used
        ' for the declarations.
        CurrentFileStruct = ExtractFileStructure(s)
        For Each CurrentField In CurrentFileStruct
            CurrentParameter.Clear()
            pf.Parameters = Nothing
            ThisCode = cs.ItemData("GenericFieldProperties")
            CurrentParameter.Add(New CRParameter("FLDNAME", CurrentField.AliasColumnName))
            CurrentParameter.Add(New CRParameter("FLDTYPE", CurrentField.MapDataTypeToVB()))
            pf.Parameters = CurrentParameter
            RetVal = pf.Replace(ThisCode.GetCode())
            CodeBuilder.Append(RetVal & LineFeed)
            If CurrentField.AsExpression = True Then
                CurrentParameter.Clear()
                pf.Parameters = Nothing
                ThisCode = cs.ItemData("GenericFieldProperties")
                CurrentParameter.Add(New CRParameter("FLDNAME", CurrentField.AliasColumnName.Trim() & "AsExpression"))
                CurrentParameter.Add(New CRParameter("FLDTYPE", "String"))
                pf.Parameters = CurrentParameter
                RetVal = pf.Replace(ThisCode.GetCode())
                CodeBuilder.Append(RetVal & LineFeed)
            End If
        Next

        ' The read header is appended verbatim. The field resets that follow are emitted after it.
        ThisCode = cs.ItemData("SAPBWClassReadHeader")
        CodeBuilder.Append(ThisCode.GetCode() & LineFeed)

        ' Each field is reset to the default that MapDataTypeToDefaultValue gives for its type, so
        ' that a read starts from known values.
        CurrentFileStruct = ExtractFileStructure(s)
        For Each CurrentField In CurrentFileStruct
            CurrentParameter.Clear()
            pf.Parameters = Nothing
            ThisCode = cs.ItemData("GenericFieldInitialize")
            CurrentParameter.Add(New CRParameter("FLDNAME", CurrentField.AliasColumnName))
            CurrentParameter.Add(New CRParameter("INITVAL", CurrentField.MapDataTypeToDefaultValue()))
            pf.Parameters = CurrentParameter
            RetVal = pf.Replace(ThisCode.GetCode())
            CodeBuilder.Append(RetVal & LineFeed)
            If CurrentField.AsExpression = True Then
                CurrentParameter.Clear()
                pf.Parameters = Nothing
                ThisCode = cs.ItemData("GenericFieldInitialize")
                CurrentParameter.Add(New CRParameter("FLDNAME", CurrentField.AliasColumnName.Trim() & "AsExpression"))
                ' The VB literal made of six quote characters is a two-character string of two
                ' quotes. It places an empty string literal into the generated code as the
                ' starting value of each AsExpression companion.
                CurrentParameter.Add(New CRParameter("INITVAL", """"""))
                pf.Parameters = CurrentParameter
                RetVal = pf.Replace(ThisCode.GetCode())
                CodeBuilder.Append(RetVal & LineFeed)
            End If
        Next


        CurrentParameter.Clear()
        pf.Parameters = Nothing
        ' The begin-read template is appended verbatim, before the per-column getters.
        ThisCode = cs.ItemData("SAPBWClassBeginRead")
        CodeBuilder.Append(ThisCode.GetCode() & LineFeed)

        ' This final pass emits one getter per field. The pass does not emit getters for the
        ' AsExpression companions. The ordinal comes from looking up the alias name in the
        ' extracted structure, so the generated code reads each column by the position IndexOf
        ' reports for that name. DEFAULTTO uses the same type default as the initialization pass.
        CurrentFileStruct = ExtractFileStructure(s)
        For Each CurrentField In CurrentFileStruct
            CurrentParameter.Clear()
            pf.Parameters = Nothing
            ThisCode = cs.ItemData("SAPBWClassGetFieldCode")
            CurrentParameter.Add(New CRParameter("COLUMNORDINAL", CType(CurrentFileStruct.IndexOf(CurrentField.AliasColumnName), String)))
            CurrentParameter.Add(New CRParameter("FLDNAME", CurrentField.AliasColumnName))
            CurrentParameter.Add(New CRParameter("DEFAULTTO", CurrentField.MapDataTypeToDefaultValue()))
            pf.Parameters = CurrentParameter
            RetVal = pf.Replace(ThisCode.GetCode())
            CodeBuilder.Append(RetVal & LineFeed)
        Next


        CurrentParameter.Clear()
        pf.Parameters = Nothing
        ' The read footer and the class end close the generated class.
        ThisCode = cs.ItemData("SAPBWClassReadFooter")
        CodeBuilder.Append(ThisCode.GetCode() & LineFeed)

        ThisCode = cs.ItemData("SAPBWClassEndClass")
        CodeBuilder.Append(ThisCode.GetCode() & LineFeed)

        ' Returns the accumulated text. The caller receives source code, not a compiled type.
        Return CodeBuilder.ToString()

    End Function
#End Region

#End Region

End Class
End Namespace
