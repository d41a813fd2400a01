' Generates the Visual Basic source text of a per-job data class for an SQL Server bulk-load
' object. It pulls named code templates from cs, fills their placeholders through pf with values
' taken from the object icon and its field list, and appends each result plus a newline to one
' StringBuilder. BuildMSSQLBULKClass emits a SqlBulkCopy-based class with pre/post DML and a
' run-command section, while BuildMSSQLBULKClassOld emits a text-file class with read and write
' sections and delimiter settings. Both reuse a single parameter collection: they clear it and
' reset pf.Parameters before each template, then assign it just before Replace.
Imports System.Text
Imports XDoc.AldaZo
Imports LanraTor.LanraTor
Imports CRFs.CRStructure
Imports QueryDesign.QueryDesignStructure
Imports CREvaluator.CorEval
Imports PelreTo.PelreTo
Imports XDoc.CRTimeline


Namespace AldaZo
Partial Public Class CRCompiler

	''' <summary>
	''' Sections are appended in a fixed order: header, field declarations, constructor, initialize,
	''' cleanup, write key, clear, generic functions, properties, write, pre/post DML, run command,
	''' end class. The returned string is their concatenation, so reordering these blocks reorders
	''' the generated class.
	''' </summary>
	Private Function BuildMSSQLBULKClass(ByVal JobName As String, ByVal s As CRObjectIcon, _
		ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
		Dim r As String
		Dim c As CRCodeItem
		Dim sb As StringBuilder
		Dim fss As FileStructure
		Dim cfs As CRFileStructure
		Dim nl As String
		Dim p As CRParametersCollection
		Dim sbc As MSSQLBULKCRObjectIcon
		Dim SQL As String
		Dim sqlBuilder As SQLBuilder
		Dim PreSQLItems As String
		Dim arrOptions As ArrayList 'for tracking all options
		Dim strOptions As String 'this will be a concatenation of all our options
		Dim boolIsFirstOption As Boolean
		Dim strOption As String
		PreSQLItems = ""
		' The cast throws InvalidCastException unless s really is an MSSQLBULKCRObjectIcon,
		' because every bulk-specific setting below is read through sbc.
		sbc = CType(s, MSSQLBULKCRObjectIcon)

		p = New CRParametersCollection
		sb = New StringBuilder
		nl = vbNewLine
		sqlBuilder = New SQLBuilder(s)
		'Start Class
		c = cs.ItemData("SqlBulkCopyClassHeader")
		' Clearing p and nulling pf.Parameters before each template keeps placeholders from an
		' earlier section from being substituted into the next one.
		p.Clear()
		pf.Parameters = Nothing
		'Set Class Specifics
		p.Add(New CRParameter("ALIAS", s.Alias))
		p.Add(New CRParameter("DESCRIPTION", s.Name))
		p.Add(New CRParameter("JOBNAME", JobName))
		'Create Class
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)

		' The field list is fetched again for each per-field section, and fields are emitted in
		' the collection's order, so declarations, initializers, properties and write code all
		' line up field by field.
		cfs = ExtractFileStructure(s)
		For Each fss In cfs
			p.Clear()
			pf.Parameters = Nothing
			c = cs.ItemData("GenericFieldDeclaration")
			p.Add(New CRParameter("FLDNAME", fss.AliasColumnName))
			p.Add(New CRParameter("FLDTYPE", fss.MapDataTypeToVB))
			pf.Parameters = p
			r = pf.Replace(c.GetCode)
			sb.Append(r & nl)
		Next

		c = cs.ItemData("SqlBulkCopyClassNew")
		p.Clear()
		pf.Parameters = Nothing

		'If the user didn't specify the number of transactions, then use the BATCHSIZE.
		'BATCHSIZE SHOULD BE the same as TransationSize.
		If sbc.RowsPerTransaction <= 0 Then
			' A RowsPerTransaction of 0 or less falls back to BATCHSIZE, which is passed as is. A
			' value such as 500 is passed as the string "500".
			p.Add(New CRParameter("NUMTRANSACTIONS", sbc.BATCHSIZE))
		Else
			p.Add(New CRParameter("NUMTRANSACTIONS", CStr(sbc.RowsPerTransaction)))
		End If

		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)





		'initialize
		p.Clear()
		pf.Parameters = Nothing

		c = cs.ItemData("SqlBulkCopyClassInitializeHeader")
		p.Clear()
		pf.Parameters = Nothing
		p.Add(New CRParameter("JOBNAME", JobName))
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)
		p.Clear()
		pf.Parameters = Nothing

		cfs = ExtractFileStructure(s)
		For Each fss In cfs
			p.Clear()
			pf.Parameters = Nothing
			' Each field's key flag, size and decimal count are converted to strings so the
			' template can embed them as literals.
			c = cs.ItemData("SqlBulkCopyClassInitializeFields")
			p.Add(New CRParameter("FLDNAME", fss.AliasColumnName))
			p.Add(New CRParameter("FLDTYPE", fss.MapDataTypeToVB))
			p.Add(New CRParameter("FLDISKEY", fss.IsKey.ToString))
			p.Add(New CRParameter("FLDSIZE", fss.ColumnSize.ToString))
			p.Add(New CRParameter("FLDDEC", fss.ColumnDecs.ToString))
			pf.Parameters = p
			r = pf.Replace(c.GetCode)
			sb.Append(r & nl)
		Next

		p.Clear()
		pf.Parameters = Nothing

		c = cs.ItemData("SqlBulkCopyClassInitializeFooter")
		p.Clear()
		pf.Parameters = Nothing
		p.Add(New CRParameter("JOBNAME", JobName))
		p.Add(New CRParameter("ALIAS", s.Alias))
		' The same CommandTimeout value fills BULKCOPYTIMEOUT here and CMDTIMEOUT in the
		' run-command section, so both generated timeouts always match.
		p.Add(New CRParameter("BATCHSIZE", sbc.BATCHSIZE))
		p.Add(New CRParameter("TABLENAME", sbc.TableName))
		p.Add(New CRParameter("BULKCOPYTIMEOUT", sbc.CommandTimeout.ToString))

		'string is used for tracking all of our options
		r = ""

		'this holds our arraylist
		arrOptions = New ArrayList

		'Get all our options and put them into the arrOptions
		If sbc.CHECK_CONSTRAINTS = MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.On Then arrOptions.Add("SqlBulkCopyOptions.CheckConstraints")
		If sbc.FIRE_TRIGGERS = MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.On Then arrOptions.Add("SqlBulkCopyOptions.FireTriggers")
		If sbc.KEEPIDENTITY = MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.On Then arrOptions.Add("SqlBulkCopyOptions.KeepIdentity")
		If sbc.KEEPNULLS = MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.On Then arrOptions.Add("SqlBulkCopyOptions.KeepNulls")
		If sbc.TABLOCK = MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.On Then arrOptions.Add("SqlBulkCopyOptions.TableLock")

		'Now add an OR it to all our options for the string
		boolIsFirstOption = True
		' The switched-on options are joined with " Or " in the fixed order checked above. For
		' example, CHECK_CONSTRAINTS and TABLOCK both On give "SqlBulkCopyOptions.CheckConstraints
		' Or SqlBulkCopyOptions.TableLock". The variable r serves as the accumulator here until
		' the footer is rendered.
		For Each strOption In arrOptions
			If boolIsFirstOption Then
				boolIsFirstOption = False
			Else
				r = r & " Or "
			End If
			r = r & strOption
		Next

		' this insures there is at least a value placed in the rendered code
		If arrOptions.Count = 0 Then
			' With every switch Off, the list is empty and the joined string would be "", so the
			' Default member is substituted instead.
			p.Add(New CRParameter("SBCOPTIONS", "SqlBulkCopyOptions.Default"))
		Else
			p.Add(New CRParameter("SBCOPTIONS", r))
		End If

		pf.Parameters = p
		' r is overwritten with the rendered footer only after the options string has been stored
		' in p, so this order must hold.
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)


		p.Clear()
		pf.Parameters = Nothing

		'Clean up
		c = cs.ItemData("SqlBulkCopyClassCleanup")
		p.Clear()
		pf.Parameters = Nothing
		p.Add(New CRParameter("ALIAS", s.Alias))
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)
		p.Clear()
		pf.Parameters = Nothing

		c = cs.ItemData("SqlBulkCopyClassSetWriteKey")
		' This template and the next two are appended verbatim, without any placeholder
		' substitution.
		sb.Append(c.GetCode & nl)

		c = cs.ItemData("SqlBulkCopyClassClear")
		sb.Append(c.GetCode & nl)


		c = cs.ItemData("SqlBulkCopyClassGenericFunctions")
		sb.Append(c.GetCode & nl)


		cfs = ExtractFileStructure(s)
		For Each fss In cfs
			p.Clear()
			pf.Parameters = Nothing
			' Each field gets a property named after its alias column and typed with its mapped VB
			' type, matching the declaration emitted earlier.
			c = cs.ItemData("GenericFieldProperties")
			p.Add(New CRParameter("FLDNAME", fss.AliasColumnName))
			p.Add(New CRParameter("FLDTYPE", fss.MapDataTypeToVB))
			pf.Parameters = p
			r = pf.Replace(c.GetCode)
			sb.Append(r & nl)
		Next


		c = cs.ItemData("SqlBulkCopyClassWriteHeader")
		sb.Append(c.GetCode & nl)

		cfs = ExtractFileStructure(s)
		For Each fss In cfs
			p.Clear()
			pf.Parameters = Nothing
			' The template is chosen by the raw Datatype text rather than the mapped VB type.
			' "String" and "DateTime" each get their own template, and any other type uses the
			' generic one.
			If fss.Datatype = "String" Then
				c = cs.ItemData("SqlBulkCopyClassWriteSetFieldsString")
			ElseIf fss.Datatype = "DateTime" Then
				c = cs.ItemData("SqlBulkCopyClassWriteSetFieldsDateTime")
			Else
				c = cs.ItemData("SqlBulkCopyClassWriteSetFields")
			End If
			p.Add(New CRParameter("FLDNAME", fss.AliasColumnName))
			pf.Parameters = p
			r = pf.Replace(c.GetCode)
			sb.Append(r & nl)
		Next

		p.Clear()
		pf.Parameters = Nothing

		c = cs.ItemData("SqlBulkCopyClassWriteFooter")
		p.Clear()
		pf.Parameters = Nothing
		p.Add(New CRParameter("ALIAS", s.Alias))
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)
		p.Clear()
		pf.Parameters = Nothing

		'*************************************************************************
		'Insert PreSQL Functions

		c = cs.ItemData("SQLBulkCopyClassPrePostDMLFunction")
		p.Clear()
		pf.Parameters = Nothing
		' One template is rendered twice, once for PreDML and once for PostDML. FUNCNAME, TYPE and
		' the extracted SQL differ between the two, and ALIAS is the same.
		p.Add(New CRParameter("FUNCNAME", "PreDML"))

		PreSQLItems = ExtractPreDMLSQL(s)
		p.Add(New CRParameter("PREPOSTSQLSTATEMENT", PreSQLItems))

		p.Add(New CRParameter("TYPE", "Pre"))
		p.Add(New CRParameter("ALIAS", s.Alias))
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)
		p.Clear()
		pf.Parameters = Nothing

		c = cs.ItemData("SQLBulkCopyClassPrePostDMLFunction")
		p.Clear()
		pf.Parameters = Nothing
		p.Add(New CRParameter("FUNCNAME", "PostDML"))

		' PreSQLItems is reused here to hold the post-DML SQL.
		PreSQLItems = ExtractPostDMLSQL(s)
		p.Add(New CRParameter("PREPOSTSQLSTATEMENT", PreSQLItems))

		p.Add(New CRParameter("TYPE", "Post"))
		p.Add(New CRParameter("ALIAS", s.Alias))
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)
		p.Clear()
		pf.Parameters = Nothing

		'********************************************************************************

		c = cs.ItemData("MSSQLRunCommand")
		p.Clear()
		pf.Parameters = Nothing

		' Only the timeout is substituted into the run-command template.
		p.Add(New CRParameter("CMDTIMEOUT", sbc.CommandTimeout.ToString))

		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)
		p.Clear()
		pf.Parameters = Nothing

		c = cs.ItemData("SqlBulkCopyClassEndClass")
		sb.Append(c.GetCode & nl)
		Return sb.ToString
	End Function

	''' <summary>
	''' Builds a text-file class from the Text* templates, plus the MSSQLBULK initialize footer
	''' carrying delimiter settings. Unlike BuildMSSQLBULKClass, it has a read section and per-field
	''' defaults, and it has no options, pre/post DML or run-command sections. Here too, a
	''' non-MSSQLBULKCRObjectIcon s makes the casts below throw.
	''' </summary>
	Private Function BuildMSSQLBULKClassOld(ByVal JobName As String, ByVal s As CRObjectIcon, _
 ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
		Dim r As String
		Dim c As CRCodeItem
		Dim sb As StringBuilder
		Dim fss As FileStructure
		Dim cfs As CRFileStructure
		Dim nl As String
		Dim p As CRParametersCollection
		Dim transform, databuilding As String
		Dim eolmarker As Integer
		Dim SQL As String
		Dim indent As String
		Dim sqlBuilder As SQLBuilder


		indent = Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9)

		p = New CRParametersCollection
		sb = New StringBuilder
		nl = vbNewLine
		sqlBuilder = New SQLBuilder(s)
		'Start Class
		c = cs.ItemData("TextClassHeader")
		p.Clear()
		pf.Parameters = Nothing
		'Set Class Specifics
		p.Add(New CRParameter("ALIAS", s.Alias))
		p.Add(New CRParameter("DESCRIPTION", s.Name))
		p.Add(New CRParameter("JOBNAME", JobName))
		'Create Class
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)

		cfs = ExtractFileStructure(s)
		For Each fss In cfs
			p.Clear()
			pf.Parameters = Nothing
			c = cs.ItemData("GenericFieldDeclaration")
			p.Add(New CRParameter("FLDNAME", fss.AliasColumnName))
			p.Add(New CRParameter("FLDTYPE", fss.MapDataTypeToVB))
			pf.Parameters = p
			r = pf.Replace(c.GetCode)
			sb.Append(r & nl)
		Next
		c = cs.ItemData("TextClassNew")
		sb.Append(c.GetCode & nl)
		c = cs.ItemData("TextClassInitializeHeader")
		p.Clear()
		pf.Parameters = Nothing
		p.Add(New CRParameter("JOBNAME", JobName))
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)
		p.Clear()
		pf.Parameters = Nothing
		cfs = ExtractFileStructure(s)
		For Each fss In cfs
			p.Clear()
			pf.Parameters = Nothing
			c = cs.ItemData("TextClassInitializeFields")
			p.Add(New CRParameter("FLDNAME", fss.AliasColumnName))
			p.Add(New CRParameter("FLDTYPE", fss.MapDataTypeToVB))
			p.Add(New CRParameter("FLDISKEY", fss.IsKey.ToString))
			p.Add(New CRParameter("FLDSIZE", fss.ColumnSize.ToString))
			p.Add(New CRParameter("FLDDEC", fss.ColumnDecs.ToString))
			pf.Parameters = p
			r = pf.Replace(c.GetCode)
			sb.Append(r & nl)
		Next
		p.Clear()
		pf.Parameters = Nothing
		c = cs.ItemData("MSSQLBULKClassInitializeFooter")
		p.Clear()
		pf.Parameters = Nothing
		p.Add(New CRParameter("JOBNAME", JobName))
		p.Add(New CRParameter("ALIAS", s.Alias))

		' The delimiter type is decided from the field terminator's ASCII code, while EOLMARKER
		' gets the trimmed row terminator text, so the two come from different settings.
		eolmarker = CType(s, MSSQLBULKCRObjectIcon).GetFieldTerminatorAsASCIINumber

		p.Add(New CRParameter("EOLMARKER", CType(s, _
		MSSQLBULKCRObjectIcon).ROWTERMINATOR.ToString.Trim))
		' Code 9 maps to "Tab" and code 44 to "Comma", each with "0" as the other value. Any other
		' code, for example 59, gives "Other" with "59" so the generated class keeps the actual
		' character code.
		Select Case eolmarker
			Case 9
				p.Add(New CRParameter("DELIMITERTYPE", "Tab"))
				p.Add(New CRParameter("DELIMITERTYPEOTHER", "0"))
			Case 44
				p.Add(New CRParameter("DELIMITERTYPE", "Comma"))
				p.Add(New CRParameter("DELIMITERTYPEOTHER", "0"))
			Case Else
				p.Add(New CRParameter("DELIMITERTYPE", "Other"))
				p.Add(New CRParameter("DELIMITERTYPEOTHER", CStr(eolmarker)))
		End Select
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)
		p.Clear()
		pf.Parameters = Nothing
		c = cs.ItemData("TextClassCleanup")
		p.Clear()
		pf.Parameters = Nothing
		p.Add(New CRParameter("ALIAS", s.Alias))
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)
		p.Clear()
		pf.Parameters = Nothing
		c = cs.ItemData("TextClassSetWriteKey")
		sb.Append(c.GetCode & nl)


		c = cs.ItemData("TextClassClear")
		sb.Append(c.GetCode & nl)


		c = cs.ItemData("TextClassGenericFunctions")
		sb.Append(c.GetCode & nl)


		cfs = ExtractFileStructure(s)
		For Each fss In cfs
			p.Clear()
			pf.Parameters = Nothing
			c = cs.ItemData("GenericFieldProperties")
			p.Add(New CRParameter("FLDNAME", fss.AliasColumnName))
			p.Add(New CRParameter("FLDTYPE", fss.MapDataTypeToVB))
			pf.Parameters = p
			r = pf.Replace(c.GetCode)
			sb.Append(r & nl)
		Next


		c = cs.ItemData("TextClassReadHeader")
		sb.Append(c.GetCode & nl)

		cfs = ExtractFileStructure(s)
		For Each fss In cfs
			p.Clear()
			pf.Parameters = Nothing
			' At the start of a read, each field is reset to the default value for its mapped
			' type.
			c = cs.ItemData("GenericFieldInitialize")
			p.Add(New CRParameter("FLDNAME", fss.AliasColumnName))
			p.Add(New CRParameter("INITVAL", fss.MapDataTypeToDefaultValue))
			pf.Parameters = p
			r = pf.Replace(c.GetCode)
			sb.Append(r & nl)
		Next
		p.Clear()
		pf.Parameters = Nothing

		c = cs.ItemData("TextClassBeginRead")
		sb.Append(c.GetCode & nl)

		cfs = ExtractFileStructure(s)
		For Each fss In cfs

			p.Clear()
			pf.Parameters = Nothing
			c = cs.ItemData("TextClassGetFieldCode")
			p.Add(New CRParameter("FLDNAME", fss.AliasColumnName))
			p.Add(New CRParameter("DEFAULTTO", fss.MapDataTypeToDefaultValue))
			' String-typed fields get the "Is" operator and all other types get "=", so the
			' comparison emitted into the get-field code suits the field's type.
			If fss.MapDataTypeToIndex = eDataTypeIndex.iStringDataType Then
				p.Add(New CRParameter("COMPARETYPE", "Is"))
			Else
				p.Add(New CRParameter("COMPARETYPE", "="))
			End If
			pf.Parameters = p
			r = pf.Replace(c.GetCode)
			sb.Append(r & nl)
		Next
		p.Clear()
		pf.Parameters = Nothing
		c = cs.ItemData("TextClassReadFooter")
		p.Clear()
		pf.Parameters = Nothing
		p.Add(New CRParameter("ALIAS", s.Alias))
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)
		p.Clear()
		pf.Parameters = Nothing

		c = cs.ItemData("TextClassWriteHeader")
		sb.Append(c.GetCode & nl)


		cfs = ExtractFileStructure(s)
		For Each fss In cfs
			p.Clear()
			pf.Parameters = Nothing
			' Unlike the bulk builder, every field uses one write template whatever its data type.
			c = cs.ItemData("TextClassWriteSetFields")
			p.Add(New CRParameter("FLDNAME", fss.AliasColumnName))
			pf.Parameters = p
			r = pf.Replace(c.GetCode)
			sb.Append(r & nl)
		Next

		p.Clear()
		pf.Parameters = Nothing
		c = cs.ItemData("TextClassWriteFooter")
		p.Clear()
		pf.Parameters = Nothing
		p.Add(New CRParameter("ALIAS", s.Alias))
		pf.Parameters = p
		r = pf.Replace(c.GetCode)
		sb.Append(r & nl)
		p.Clear()
		pf.Parameters = Nothing

		' The end-class template is appended verbatim to close the generated class.
		c = cs.ItemData("TextClassEndClass")
		sb.Append(c.GetCode & nl)
		Return sb.ToString
	End Function
End Class
End Namespace
