Imports CRFs.CRStructure

Namespace AldaZo

	''' <summary>
	''' Builds a separate job document that copies the source's columns through a join into a
	''' fixed-width cache file on the server.
	''' </summary>
	Public Class DataViewerDocument

		'Private class variables
		Private nDoc As XDocument
		Private SrcObject As Object
		Private TmpObject As TextCRObjectIcon
		Private Joiner As JoinCRObjectIcon
		Private ServerCachePath As String
		Private JobPath As String
		Private JobName As String
		'======================================================================
		'  Description : Initiative Constructor
		'
		'  Parameters : Src - Object needed to clone and custom column
		'			  : UniqueId - Unique string passed in to add to object aliases
		'			  : sJobPath - Path to job file
		'			  : sJobName - Name of job
		'			  : ServerPath - Path to temporary cache file created on server
		'
		'  Return : N/A
		'======================================================================
		Public Sub New(ByVal Src As Object, ByVal UniqueId As String, ByVal sJobPath As String, ByVal sJobName As String, ByVal ServerPath As String)
			ServerCachePath = ServerPath
			' ServerPath must not be empty, because its last character is read. The path is given
			' a trailing backslash so the file name can be appended directly.
			If ServerCachePath.Chars(ServerCachePath.Length - 1) <> "\" Then ServerCachePath += "\"
			JobPath = sJobPath
			JobName = sJobName

			Try
				'Clone off the original object
				SrcObject = Src.Clone
			Catch ex As Exception
				Throw ex
			End Try

			nDoc = New XDocument

			nDoc.Filename = JobPath
			nDoc.DesignName = JobName
			' Src must be a CRObjectIcon. Only the clone is moved into the new document; Src
			' itself is read just for its app domains.
			nDoc.AppDomain = CType(Src, CRObjectIcon).XDocument.AppDomain
			nDoc.CurrentAppDomains = CType(Src, CRObjectIcon).XDocument.CurrentAppDomains
			nDoc.LogTrimmingKeepLast = 50

			SrcObject.InitCacheProperties()
			CType(SrcObject, CRObjectIcon).ChangeDocument = nDoc

			nDoc.AddPrebuiltObjectToArray(SrcObject)

			TmpObject = New TextCRObjectIcon
			TmpObject.ChangeDocument = nDoc
			TmpObject.Action = TextCRObjectIcon.TEXTActions.ClearThenInsert
			' The alias and tag use UniqueId untrimmed, while the file name trims it, so " 42 "
			' gives "Cache42.cache".
			TmpObject.Alias = "xCrTmp" & UniqueId
			TmpObject.DataType = CRObjectIcon.DataTypes.Text
			TmpObject.DelimiterType = TextCRObjectIcon.DelimiterTypes.Other
			' A text source passes its encoding through to the cache file; any other source falls
			' back to code page 1252.
			If TypeOf SrcObject Is TextCRObjectIcon Then
				TmpObject.TextEncoding = CType(SrcObject, TextCRObjectIcon).TextEncoding
				TmpObject.Encoding = CType(SrcObject, TextCRObjectIcon).Encoding
			Else
				TmpObject.TextEncoding = TextCRObjectIcon.TextEncodingTypes.CodePage1252
				TmpObject.Encoding = System.Text.Encoding.GetEncoding(1252)
			End If
			TmpObject.EOFMarker = TextCRObjectIcon.EOFMarkers.DOS
			TmpObject.Filename = "Cache" & UniqueId.Trim() & ".cache"
			TmpObject.FirstRowColumnHeaders = False
			TmpObject.IOType = CRObjectIcon.IOTypes.Output
			TmpObject.LayoutType = TextCRObjectIcon.LayoutTypes.FixedWidth
			TmpObject.Name = "Temporary Cache File"
			TmpObject.Path = ServerCachePath
			TmpObject.ServerWaitTime = 30
			TmpObject.StringsWrappedIn = False
			TmpObject.Tag = "TEXT" & UniqueId

			If TmpObject.ColumnLayout Is Nothing Then TmpObject.ColumnLayout = New CRFs.CRStructure.CRFileStructure
			Dim Val As CRFs.CRStructure.FileStructure = Nothing
			Dim Col As CRFs.CRStructure.FileStructure = Nothing
			For Each Val In (CType(SrcObject, CRObjectIcon).ColumnLayout)
				Col = Val.Duplicate()
				TmpObject.ColumnLayout.Add(Col)
			Next

			Val = Nothing
			If Not TmpObject.ColumnLayout Is Nothing Then
				For Each Val In TmpObject.ColumnLayout
					' Each cache column is named after the source column's alias.
					Val.ActualColumnName = Val.AliasColumnName
					' For source alias "Src1" and column "Amount", the code becomes "Return
					' Src1.Amount".
					Val.Code = "Return " & CType(SrcObject, CRObjectIcon).Alias.Trim + "." + Val.AliasColumnName
					Val.AsExpression = False
				Next
			End If

			Val = Nothing
			' The cloned source's columns are left with empty code and are not treated as
			' expressions.
			If SrcObject.ColumnLayout IsNot Nothing Then
				For Each Val In SrcObject.ColumnLayout
					Val.Code = ""
					Val.AsExpression = False
				Next
			End If

			nDoc.AddPrebuiltObjectToArray(TmpObject)

			'Now that we have the src and tmp, create the join object  
			Joiner = New JoinCRObjectIcon
			Joiner.Alias = "xCrJoin" & UniqueId
			Joiner.ChangeDocument = nDoc
			Joiner.DataType = CRObjectIcon.DataTypes.Transfomer
			Joiner.InternalExecutionOrder = 0
			Joiner.IOType = CRObjectIcon.IOTypes.Transformer
			Joiner.Name = "Build Cache File"
			Joiner.Tag = "XFORM" & UniqueId
			nDoc.AddPrebuiltObjectToArray(Joiner)
			' The two connectors set the flow from source to join to cache file.
			nDoc.AddConnector(CType(SrcObject, CRObjectIcon), Joiner)
			nDoc.AddConnector(Joiner, TmpObject)

		End Sub

		'======================================================================
		'  Description : Clean up method to close objects and set to nothing
		'
		'  Parameters : N/A
		'
		'  Return : N/A
		'======================================================================
		Public Sub CleanUp()
			' After this, the XDocument property returns Nothing.
			If Not SrcObject Is Nothing Then SrcObject = Nothing
			If Not TmpObject Is Nothing Then TmpObject = Nothing
			If Not Joiner Is Nothing Then Joiner = Nothing
			If Not nDoc Is Nothing Then nDoc = Nothing
		End Sub

		'======================================================================
		'  Description : Returns the component array as a XDocument object
		'				 used for control states and info on the branches
		'
		'  Parameters : N/A
		'
		'  Return : XDocument object
		'======================================================================
		Public Property XDocument() As XDocument
			Get
				Return nDoc
			End Get
			Set(ByVal Value As XDocument)
				nDoc = Value
			End Set
		End Property

	End Class


End Namespace
