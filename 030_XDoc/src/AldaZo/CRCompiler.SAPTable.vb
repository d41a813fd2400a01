' Generates the Visual Basic source text of a class that reads one SAP table. It looks up named
' code templates in a code item collection, fills their placeholders through a parameter-functions
' object, and appends each result to a StringBuilder. The order of the appends sets the layout of
' the generated class. Sections that depend on fields repeat once per entry from
' ExtractFileStructure: declarations, properties, initializers and get-field code. A single
' parameter collection is shared by all sections and rebuilt for each one.
#Region " Imports "

Imports System.Text
Imports System.Environment
Imports System.Runtime.InteropServices

Imports ActiproSoftware.Shared
Imports ActiproSoftware.Shared.Controls.DropDownPanel
Imports ActiproSoftware.SyntaxEditor
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTabControl

#End Region

Namespace AldaZo

Partial Public Class CRCompiler

#Region " Class Declarations "

#End Region

#Region " SAP TABLE "
    
    ''' <summary>
    ''' Returns the full generated class for the table object s. JobName fills the JOBNAME
    ''' placeholders, cs supplies templates by key, and pf replaces placeholders using whatever
    ''' collection is currently assigned to its Parameters. Later steps cast s to
    ''' SAPTBLCRObjectIcon, so any other icon type fails with an InvalidCastException partway
    ''' through, after several sections have already been appended.
    ''' </summary>
    Private Function BuildSAPTABLEClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String

      ' One collection is reused for every template and cleared before each section, so keys from
      ' an earlier section never reach a later Replace.
      Dim params As New LanraTor.LanraTor.CRParametersCollection
      Dim codeitem As LanraTor.LanraTor.CRCodeItem
      Dim codeitemstring As String
      Dim codesb As StringBuilder
      Dim fs As CRFs.CRStructure.FileStructure
      Dim fscoll As CRFs.CRStructure.CRFileStructure
      Dim cconstruct As SQLBuilder
      Dim crlf As String

      '   Get SAP Table fields and 
      '   aliases into a syntax parseable 
      '   field string. With the fields separated 
      '   by commas.
      codesb = New StringBuilder
      crlf = vbCrLf

      cconstruct = New SQLBuilder(s)
      fs = New CRFs.CRStructure.FileStructure

      ' The class header receives ALIAS, DESCRIPTION (taken from s.Name) and JOBNAME.
      codeitem = cs.ItemData("SAPTABLEClassHeader")
      params.Clear()
      ' Each section follows the same pattern: detach pf.Parameters, refill params, reattach it,
      ' then call Replace, so that only the current section's keys are substituted.
      pf.Parameters = Nothing
      params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
      params.Add(New LanraTor.LanraTor.CRParameter("DESCRIPTION", s.Name))
      params.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", JobName))
      pf.Parameters = params
      codeitemstring = pf.Replace(codeitem.GetCode)
      codesb.Append(codeitemstring & crlf)

      ' The first pass over the file structure emits one field declaration per column.
      ' ExtractFileStructure is called again before each later pass instead of reusing this
      ' collection.
      fscoll = ExtractFileStructure(s)
      For Each fs In fscoll

        'NOTE: the aliased column names are two words
        'thus proper brackets are used to enclose it
        params.Clear()
        pf.Parameters = Nothing
        codeitem = cs.ItemData("GenericFieldDeclaration")
        params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
        params.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fs.MapDataTypeToVB))
        pf.Parameters = params
        codeitemstring = pf.Replace(codeitem.GetCode)
        codesb.Append(codeitemstring & crlf)
        ' A column flagged AsExpression also gets a String companion field named with the trimmed
        ' alias plus "AsExpression". For example, "Order Date " becomes "Order DateAsExpression".
        ' The property and initializer passes build the same name, so the three passes must stay
        ' in step.
        If True = fs.AsExpression Then
          params.Clear()
          pf.Parameters = Nothing
          codeitem = cs.ItemData("GenericFieldDeclaration")
          params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName.Trim & "AsExpression"))
          params.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", "String"))
          pf.Parameters = params
          codeitemstring = pf.Replace(codeitem.GetCode)
          codesb.Append(codeitemstring & crlf)
        End If

      Next

      codeitem = cs.ItemData("SAPTABLEClassNew")
      params.Clear()
      pf.Parameters = Nothing

      'Parsing of SAP Lic Num
      params.Add(New LanraTor.LanraTor.CRParameter("ERPCONNECTLICNUM", m_SAPLicense))
      pf.Parameters = params
      codeitemstring = pf.Replace(codeitem.GetCode)
      codesb.Append(codeitemstring & crlf)

      ' The initialize section needs only JOBNAME.
      codeitem = cs.ItemData("SAPTABLEClassInitialize")
      params.Clear()
      pf.Parameters = Nothing
      params.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", JobName))
      pf.Parameters = params
      codeitemstring = pf.Replace(codeitem.GetCode)
      codesb.Append(codeitemstring & crlf)

      params.Clear()
      pf.Parameters = Nothing

      ' Write SAP Connection DATA READER
      ' Execution
      ' 
      codeitem = cs.ItemData("SAPTABLEClassExecuteDataReader")
      params.Clear()
      pf.Parameters = Nothing
      params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
      params.Add(New LanraTor.LanraTor.CRParameter("DESCRIPTION", s.Name))
      pf.Parameters = params
      codeitemstring = pf.Replace(codeitem.GetCode)
      codesb.Append(codeitemstring & crlf)

      params.Clear()
      pf.Parameters = Nothing

      codeitem = cs.ItemData("SAPTABLEExecuteHeader")
      params.Clear()
      pf.Parameters = Nothing
      params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
      params.Add(New LanraTor.LanraTor.CRParameter("DESCRIPTION", s.Name))
      ' Connection settings are copied from the SAP table icon. SystemNumber and PackageSize are
      ' converted to text with ToString before they are substituted.
      params.Add(New LanraTor.LanraTor.CRParameter("SAPSERVER", CType(s, SAPTBLCRObjectIcon).Server))
      params.Add(New LanraTor.LanraTor.CRParameter("SYSTEMNUMBER", CType(s, SAPTBLCRObjectIcon).SystemNumber.ToString))
      params.Add(New LanraTor.LanraTor.CRParameter("USERNAME", CType(s, SAPTBLCRObjectIcon).Username))
      params.Add(New LanraTor.LanraTor.CRParameter("PASSWORD", CType(s, SAPTBLCRObjectIcon).Password))
      params.Add(New LanraTor.LanraTor.CRParameter("LANGUAGE", CType(s, SAPTBLCRObjectIcon).Language))
      params.Add(New LanraTor.LanraTor.CRParameter("CLIENTID", CType(s, SAPTBLCRObjectIcon).ClientID))
      params.Add(New LanraTor.LanraTor.CRParameter("TABLENAME", CType(s, SAPTBLCRObjectIcon).TableName))
      params.Add(New LanraTor.LanraTor.CRParameter("PACKAGESIZE", CType(s, SAPTBLCRObjectIcon).PackageSize.ToString))
      ' The criteria placeholder is filled with the text built by ExtractSAPTableCriteria from the
      ' same icon.
      params.Add(New LanraTor.LanraTor.CRParameter("CRITERIACODE", ExtractSAPTableCriteria(CType(s, SAPTBLCRObjectIcon))))
      pf.Parameters = params
      codeitemstring = pf.Replace(codeitem.GetCode)
      codesb.Append(codeitemstring & crlf)

      params.Clear()
      pf.Parameters = Nothing

      codeitem = cs.ItemData("SAPTABLEExecuteSelectField")
      params.Clear()
      pf.Parameters = Nothing
      ' Select-field lines come from ColumnLayout, not from ExtractFileStructure, and use the
      ' actual column name rather than the alias. A Nothing ColumnLayout emits no select fields.
      ' Entries whose ActualColumnName is Nothing or only whitespace are skipped.
      If Not CType(s, SAPTBLCRObjectIcon).ColumnLayout Is Nothing Then
        For Each fs In CType(s, SAPTBLCRObjectIcon).ColumnLayout
          'Trap the non-null and non-blank coluimn name.
          If Not fs.ActualColumnName Is Nothing AndAlso fs.ActualColumnName.Trim <> "" Then
            params.Clear()
            pf.Parameters = Nothing
            params.Add(New LanraTor.LanraTor.CRParameter("FIELDNAME", fs.ActualColumnName))
            pf.Parameters = params
            codeitemstring = pf.Replace(codeitem.GetCode)
            codesb.Append(codeitemstring & crlf)
          End If
        Next
      End If

      params.Clear()
      pf.Parameters = Nothing

      ' The execute footer needs only ALIAS.
      codeitem = cs.ItemData("SAPTABLEExecuteFooter")
      params.Clear()
      pf.Parameters = Nothing
      params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
      pf.Parameters = params
      codeitemstring = pf.Replace(codeitem.GetCode)
      codesb.Append(codeitemstring & crlf)

      params.Clear()
      pf.Parameters = Nothing

      ' The background events section is also keyed only by ALIAS.
      codeitem = cs.ItemData("SAPTABLEExecuteBackgroundEvents")
      params.Clear()
      pf.Parameters = Nothing
      params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
      pf.Parameters = params
      codeitemstring = pf.Replace(codeitem.GetCode)
      codesb.Append(codeitemstring & crlf)

      params.Clear()
      pf.Parameters = Nothing

      ' Write Class Cleanup Function
      ' 
      codeitem = cs.ItemData("SAPTABLEClassCleanup")
      ' The cleanup template, and the read-key, write-key and clear templates after it, are
      ' appended exactly as returned by GetCode. No Replace runs on them, so any placeholder text
      ' inside them is left untouched.
      codesb.Append(codeitem.GetCode & crlf)

      params.Clear()
      ' Here pf.Parameters is assigned the emptied collection instead of Nothing. Since no Replace
      ' follows before the next reset, this does not change the output.
      pf.Parameters = params
      codeitem = cs.ItemData("SAPTABLEClassSetReadKeyHeader")
      codesb.Append(codeitem.GetCode & crlf)

      params.Clear()
      pf.Parameters = params
      codeitem = cs.ItemData("SAPTABLEClassSetReadKeyFooter")
      codesb.Append(codeitem.GetCode & crlf)

      params.Clear()
      pf.Parameters = params
      codeitem = cs.ItemData("SAPTABLEClassSetWriteKeyHeader")
      codesb.Append(codeitem.GetCode & crlf)

      params.Clear()
      pf.Parameters = params
      codeitem = cs.ItemData("SAPTABLEClassSetWriteKeyFooter")
      codesb.Append(codeitem.GetCode & crlf)

      params.Clear()
      pf.Parameters = params
      codeitem = cs.ItemData("SAPTABLEClassClearFunction")
      codesb.Append(codeitem.GetCode & crlf)

      params.Clear()
      pf.Parameters = params

      ' Generic Functions Properties
      codeitem = cs.ItemData("SAPTABLEClassGenericFunctionsProperties")
      params.Clear()
      pf.Parameters = Nothing
      ' Place in later part of the parsing to conserve parsing time.
      params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
      ' The date format passed to the generic functions template is fixed at "yyyyMMdd".
      params.Add(New LanraTor.LanraTor.CRParameter("DATETIMEFORMAT", "yyyyMMdd"))
      pf.Parameters = params
      codeitemstring = pf.Replace(codeitem.GetCode)
      codesb.Append(codeitemstring & crlf)

      params.Clear()
      pf.Parameters = Nothing

      fscoll = ExtractFileStructure(s)
      For Each fs In fscoll

        'NOTE: the aliased column names are two words
        'thus proper brackets are used to enclose it
        params.Clear()
        pf.Parameters = Nothing
        ' The property pass mirrors the declaration pass: one property per column, plus a String
        ' property for each AsExpression companion.
        codeitem = cs.ItemData("GenericFieldProperties")
        params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
        params.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", fs.MapDataTypeToVB))
        pf.Parameters = params
        codeitemstring = pf.Replace(codeitem.GetCode)
        codesb.Append(codeitemstring & crlf)
        If True = fs.AsExpression Then
          params.Clear()
          pf.Parameters = Nothing
          codeitem = cs.ItemData("GenericFieldProperties")
          params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName.Trim & "AsExpression"))
          params.Add(New LanraTor.LanraTor.CRParameter("FLDTYPE", "String"))
          pf.Parameters = params
          codeitemstring = pf.Replace(codeitem.GetCode)
          codesb.Append(codeitemstring & crlf)
        End If
      Next

      ' Read Header
      codeitem = cs.ItemData("SAPTABLEClassReadHeader")
      codesb.Append(codeitem.GetCode & crlf)

      fscoll = ExtractFileStructure(s)
      For Each fs In fscoll
        params.Clear()
        pf.Parameters = Nothing
        ' The initializer pass gives each column the default value returned by
        ' MapDataTypeToDefaultValue.
        codeitem = cs.ItemData("GenericFieldInitialize")
        'NOTE: the aliased column names are two words
        'thus proper brackets are used to enclose it
        params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
        params.Add(New LanraTor.LanraTor.CRParameter("INITVAL", fs.MapDataTypeToDefaultValue))
        ' Program has a problem with an empty string, such
        ' as the firstname is empty. It tries to 
        ' substract from SYSDAT - "" InitVal.  

        pf.Parameters = params
        codeitemstring = pf.Replace(codeitem.GetCode)
        codesb.Append(codeitemstring & crlf)
        If True = fs.AsExpression Then
          params.Clear()
          pf.Parameters = Nothing
          codeitem = cs.ItemData("GenericFieldInitialize")
          params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName.Trim & "AsExpression"))
          ' The VB literal """""" is the two-character text "", so the generated code initializes
          ' the companion field to an empty string literal.
          params.Add(New LanraTor.LanraTor.CRParameter("INITVAL", """"""))
          pf.Parameters = params
          codeitemstring = pf.Replace(codeitem.GetCode)
          codesb.Append(codeitemstring & crlf)
        End If
      Next

      params.Clear()
      pf.Parameters = Nothing
      ' The begin-read template opens the per-row read section that the get-field code below fills
      ' in.
      codeitem = cs.ItemData("SAPTABLEClassBeginRead")
      codesb.Append(codeitem.GetCode & crlf)

      fscoll = ExtractFileStructure(s)
      For Each fs In fscoll

        ' Write Generic Fields get code
        params.Clear()
        pf.Parameters = Nothing
        ' Get-field code is emitted only for the base columns. AsExpression companions get no read
        ' code here.
        codeitem = cs.ItemData("SAPTABLEClassGetFieldCode")
        'NOTE: the aliased column names are two words
        'thus proper brackets are used to enclose it
        params.Add(New LanraTor.LanraTor.CRParameter("COLUMNORDINAL", CStr(fscoll.IndexOf(fs.AliasColumnName))))
        params.Add(New LanraTor.LanraTor.CRParameter("FLDNAME", fs.AliasColumnName))
        params.Add(New LanraTor.LanraTor.CRParameter("DEFAULTTO", fs.MapDataTypeToDefaultValue))
        pf.Parameters = params
        codeitemstring = pf.Replace(codeitem.GetCode)
        codesb.Append(codeitemstring & crlf)
      Next

      params.Clear()
      pf.Parameters = Nothing
      ' Write SAP Connection Read Footer
      ' 
      codeitem = cs.ItemData("SAPTABLEClassReadFooter")
      ' The read footer and end-class templates close the generated class, so they must be
      ' appended last.
      codesb.Append(codeitem.GetCode & crlf)

      codeitem = cs.ItemData("SAPTABLEClassEndClass")
      codesb.Append(codeitem.GetCode & crlf)

      ' The returned text is every section in append order, each followed by a CRLF.
      Return codesb.ToString

    End Function

#End Region

  End Class

End Namespace
