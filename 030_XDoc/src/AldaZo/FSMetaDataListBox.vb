' Lets the user browse the server folders of the application domains they may design in and pick
' an XML metadata file, then closes with that choice exposed through the Selected* properties. All
' server traffic goes through one CRSendAndWait: loading the form requests the domain list,
' expanding or selecting a tree node sends a directory request, and ServerResponse routes each
' reply by its command name. Replies carry no node of their own, so LastFullPathRequestNode and
' JustFilesFlag, set just before each request, tell the handlers which node to fill and whether to
' add folders or only list files. A node whose folders have not been loaded holds one blank child,
' so the tree shows an expander until the folders arrive.
Imports System.IO
Imports PelreTo
Imports PelreTo.PririRia
Imports DevExpress.XtraEditors

Imports LanraTor.LanraTor
Imports DralaVio.LanraTor

Namespace AldaZo
Public Class FSMetaDataListBox

	Private m_SendAndWait As CRSendAndWait
	''' <summary>
	''' Domain list from the server, used to map a node's domain name to its base file path; it
	''' stays Nothing until the first list arrives.
	''' </summary>
	Private m_AppDomains() As CRApplicationDomain
	Dim DirInfo As CRServerDirectoryInfo
	Private m_SelectedPath As String
    Private AppDomainsNode As New TreeNode
    ''' <summary>
    ''' Node that the pending directory request belongs to; ProcessDirectoryInfo and EnumerateDirs
    ''' add children to this node and expand it, so it must be set before every RequestDirectoryInfo
    ''' call.
    ''' </summary>
    Private LastFullPathRequestNode As TreeNode
	Private SavedNodeLocation As TreeNode

	''' <summary>
	''' True when the pending request comes from selecting a node, so EnumerateDirs only refreshes
	''' the file list; False when it comes from expanding a node, so folders are added too.
	''' </summary>
	Private JustFilesFlag As Boolean

	''' <summary>
	''' Set only by a double-click on a file, just before the form closes; callers should check
	''' SomethingSelected first, because closing the form any other way leaves these unset.
	''' </summary>
	Private m_SelectedItem As String
	Private m_SelectedItemPath As String
	Private m_SelectedItemFullPath As String
	Dim m_SelectedMetaData As CRFileStructureMetaData
	Private MyConnection As SmartConnection
	Private ServerWaitTime As Integer
    Private m_SomethingSelected As Boolean
    Dim m_UserRoles As ArrayList

    ''' <summary>
    ''' Stores the connection, the reply wait time and the roles; nothing is sent to the server
    ''' until the form's Load event.
    ''' </summary>
    Public Sub New(ByRef Conn As SmartConnection, ByVal WaitTime As Integer, ByVal UserRoles As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MyConnection = Conn
        ServerWaitTime = WaitTime
        m_UserRoles = UserRoles
    End Sub

    Public ReadOnly Property SomethingSelected() As Boolean
        Get
            Return m_SomethingSelected
        End Get
    End Property

	Public ReadOnly Property SelectedItem() As String
		Get
			Return m_SelectedItem
		End Get
	End Property

	Public ReadOnly Property SelectedItemPath() As String
		Get
			Return m_SelectedItemPath
		End Get
	End Property

	Public ReadOnly Property SelectedItemFullPath() As String
		Get
			Return m_SelectedItemFullPath
		End Get
	End Property


    Private Sub FSMetaData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'reset 

		Me.m_SomethingSelected = False
		JustFilesFlag = False

		'Fill controls in
		TreeViewMgr.Nodes.Clear()
        TreeViewMgr.ImageList = TreeImages
        AppDomainsNode.Text = "Application Domains"
        AppDomainsNode.ImageIndex = 0
        AppDomainsNode.SelectedImageIndex = 0
        TreeViewMgr.Nodes.Add(AppDomainsNode)
		AppDomainsNode.Expand()

		' Every reply, timeout or closed connection for this form comes back through these
		' callbacks.
		m_SendAndWait = New CRSendAndWait(MyConnection, ServerWaitTime, New CRSendAndWait.ServerResponseDelegate(AddressOf ServerResponse), New CRSendAndWait.ServerTimeoutDelegate(AddressOf ServerTimeout))
		AddHandler m_SendAndWait.ServerClosed, AddressOf Me.ServerConnectionClosed

		'Request AppDomains from server
		Dim CommandObj As PelreTo.PririRia.CRProcessCommand
		' The reply arrives as ADMIN_PROCESSAPPDOMAINLIST and is handled by ProcessAppDomainList.
		CommandObj = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTAPPDOMAINLIST", PelreTo.PririRia.CRProcessCommand.CRCommandState.HasParameters)
		CommandObj.ObjectToProcess = Nothing
		m_SendAndWait.Send(CommandObj)
		Cursor = Cursors.WaitCursor

	End Sub

	Public Sub ServerResponse(ByVal obj As Object)
		' Objects that are not commands, and commands with any other name, are ignored.
		If TypeOf (obj) Is PelreTo.PririRia.CRProcessCommand Then
			Dim CmdObj As PelreTo.PririRia.CRProcessCommand
			CmdObj = obj
			Select Case CmdObj.Command
				Case "ADMIN_PROCESSAPPDOMAINLIST"
					ProcessAppDomainList(CmdObj.ObjectToProcess)
				Case "PROCESSDIRECTORYINFO"
					ProcessDirectoryInfo(CmdObj.ObjectToProcess)

				Case "PROCESSSERVERERROR"
					Cursor = Cursors.Default
					Call xDocGlobals.BuildServerErrorMessage(CmdObj.ObjectToProcess)
			End Select
		End If

	End Sub

	Public Sub ServerTimeout()
		Cursor = Cursors.Default
		MsgBox("Timed out waiting for Server")
		m_SendAndWait.Reset(MyConnection, ServerWaitTime)
	End Sub

	Public Sub ServerConnectionClosed()
		Cursor = Cursors.Default
		MsgBox("Server Connection Closed!")
	End Sub

	Private Sub ProcessAppDomainList(ByVal obj As Object)
		Dim TempAppDomain As CRApplicationDomain
		Dim ApplicationDomainArray() As CRApplicationDomain
		Dim NewNode As TreeNode

		' Anything other than a domain array leaves the tree unchanged, but the helper is still
		' reset and the cursor restored below.
		If TypeOf (obj) Is CRApplicationDomain() Then
            ApplicationDomainArray = CType(CType(obj, Object), CRApplicationDomain())
			m_AppDomains = ApplicationDomainArray
			Dim SecurityCheck As New DralaVio.LanraTor.CRSecurityCheck(m_UserRoles)
            For Each TempAppDomain In ApplicationDomainArray
                ' Only domains that the roles allow designing in get a node; the others stay in
                ' m_AppDomains but are not shown.
                If SecurityCheck.CanUserDesignIn(TempAppDomain.m_ApplicationDomainName) = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.CanDesignIn Then
                    NewNode = New TreeNode
                    NewNode.Text = TempAppDomain.m_ApplicationDomainName
                    NewNode.ImageIndex = 1
                    NewNode.SelectedImageIndex = 2
                    AppDomainsNode.Nodes.Add(NewNode)
                    ' The blank child gives the node an expander; BeforeExpand sees it and
                    ' requests the domain's folders.
                    NewNode.Nodes.Add("")
                End If
			Next
            SecurityCheck = Nothing
			If Not AppDomainsNode Is Nothing Then AppDomainsNode.Expand()

		End If

		m_SendAndWait.Reset(MyConnection, ServerWaitTime)
		Cursor = Cursors.Default

	End Sub


	Private Sub ProcessDirectoryInfo(ByVal obj As Object)
		DirInfo = obj

		' A reply with neither folders nor files is reported as a drive that is not ready, and the
		' tree is left unchanged.
		If DirInfo.ServerDirectories Is Nothing And DirInfo.ServerFiles Is Nothing Then
            Cursor = Cursors.Default
            MsgBox("Drive is not ready")
            m_SendAndWait.Reset(MyConnection, ServerWaitTime)
        Else
            'Add directories to treeview
            EnumerateDirs(DirInfo)
            LastFullPathRequestNode.Expand()
        End If

		DirInfo = Nothing

		m_SendAndWait.Reset(MyConnection, ServerWaitTime)
		Cursor = Cursors.Default

	End Sub

    Private Sub EnumerateDirs(ByVal dirs As CRServerDirectoryInfo)
		Dim dir As System.IO.DirectoryInfo
		Dim fil As System.IO.FileInfo
		Dim TextString As String
        Dim XDocIndex As Integer
		Dim node1 As System.Windows.Forms.TreeNode

		'Clear listview display
		ListViewMgr.Clear()

        'Add directories to treeview
        If JustFilesFlag = False Then
            Try
			For Each dir In dirs.ServerDirectories
                    Dim RemoveNodes As ArrayList = New ArrayList
                    Dim TempNode As TreeNode
                    Dim DuplicateFlag As Boolean = False
                    'Remove Temporary Node
                    For Each TempNode In LastFullPathRequestNode.Nodes
                        If TempNode.Text = dir.Name Then
                            DuplicateFlag = True
                            Exit For
                        ElseIf TempNode.Text = "" Then
                            RemoveNodes.Add(TempNode)
                        End If
                    Next
                    If RemoveNodes.Count > 0 Then
                        For Each TempNode In CType(RemoveNodes, IEnumerable)
                            LastFullPathRequestNode.Nodes.Remove(TempNode)
                        Next
                    End If
                    RemoveNodes.Clear()
                    RemoveNodes = Nothing

                    If DuplicateFlag = True Then Continue For
                    ' The Jobs folder (exact case) and a VERSIONING folder in any case are never
                    ' shown.
                    If dir.Name = "Jobs" Then Continue For
                    If dir.Name.ToUpper = "VERSIONING" Then Continue For
                    node1 = New TreeNode()
                    node1.Text = dir.Name
                    node1.ImageIndex = 3
                    node1.SelectedImageIndex = 4
                    LastFullPathRequestNode.Nodes.Add(node1)
                    node1.Nodes.Add("")
                Next
            Catch ex As Exception
                Cursor = Cursors.Default
                MsgBox("Unable to enumerate subfolders of " & LastFullPathRequestNode.FullPath & ":" & ex.ToString)
            End Try
            ' Setting SelectedNode raises AfterSelect when the selection changes, and for a node
            ' below a domain that sends a second request for the node's files.
            TreeViewMgr.SelectedNode = LastFullPathRequestNode
        End If

        'add files to listview window
        Try
            For Each fil In dirs.ServerFiles
                Dim item As ListViewItem = New ListViewItem()
                ' InStr is 1-based and returns 0 when the text is absent, so the index is -1 for
                ' non-XML files. For Orders.xml InStr gives 7, the index is 6 and the item shows
                ' Orders; the first ".xml" found ends the name.
                XDocIndex = InStr(fil.Name, ".xml") - 1
                If XDocIndex >= 0 Then
                    TextString = fil.Name.Substring(0, XDocIndex)
                    item.Text = TextString
                    item.ImageIndex = 0
					' Both names are skipped after the item is built, so they never reach the
					' list.
					If TextString = "CRScheduler" Then Continue For
					If TextString = "CRJobStatus" Then Continue For
					ListViewMgr.Items.Add(item)
                End If
            Next
        Catch ex As Exception
            Cursor = Cursors.Default
            MsgBox("Unable to create metadata list in " & LastFullPathRequestNode.FullPath & ":" & ex.ToString)
        Finally
            ' Reset to False after every reply, so the next reply also adds folders unless a
            ' selection sets the flag again.
            JustFilesFlag = False
        End Try

    End Sub

    Private Sub RequestDirectoryInfo(ByVal sFullPath As String)
        Dim CommandObj As PelreTo.PririRia.CRProcessCommand
        CommandObj = New PelreTo.PririRia.CRProcessCommand("SENDDIRECTORYINFO", PelreTo.PririRia.CRProcessCommand.CRCommandState.HasParameters)
        ' One more trailing backslash is appended to the path the server receives.
        Dim SendDirInfoMsg As CRSimpleMessage = New CRSimpleMessage(sFullPath & "\")
        CommandObj.ObjectToProcess = SendDirInfoMsg
        ' Reset comes before each Send, as it does in the response handlers.
        m_SendAndWait.Reset(MyConnection, ServerWaitTime)
        m_SendAndWait.Send(CommandObj)
    End Sub

    Private Sub TreeViewMgr_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeViewMgr.BeforeExpand
        Dim TempAppDomain As CRApplicationDomain
        Dim AppDomainFilePath As String = ""
        Dim AppDomainName As String
        Dim NodeParts() As String
        Dim i As Short

        Try
            ' Only a node that still holds just its blank placeholder is loaded; once it has real
            ' children, expanding it sends nothing.
            If e.Node.GetNodeCount(False) = 1 And e.Node.Nodes.Item(0).Text = "" Then
                e.Node.Nodes.Item(0).Remove()
				LastFullPathRequestNode = e.Node
				JustFilesFlag = False
				Me.Cursor = Cursors.WaitCursor
                DirInfo = Nothing

				' FullPath splits into the root text, then the domain name, then the folder names
				' below it.
				NodeParts = e.Node.FullPath.Split("\")
                AppDomainName = NodeParts(1)
				' The domain name must match an entry in m_AppDomains; otherwise the path stays
				' empty, Chars(-1) throws, and the Catch below shows a message.
				For Each TempAppDomain In m_AppDomains
					If TempAppDomain.m_ApplicationDomainName = AppDomainName Then
						AppDomainFilePath = TempAppDomain.m_FilePath
					End If
				Next
                If Not AppDomainFilePath.Chars(AppDomainFilePath.Length - 1) = "\" Then
                    AppDomainFilePath += "\"
                End If
                ' With m_FilePath D:\Data and the node Application Domains\Sales\Forms, the path
                ' becomes D:\Data\Sales\Forms\.
                AppDomainFilePath += AppDomainName & "\"
                If NodeParts.GetUpperBound(0) >= 2 Then
                    For i = 2 To NodeParts.GetUpperBound(0)
                        AppDomainFilePath += NodeParts(i) & "\"
                    Next
                End If
                If Not AppDomainFilePath.Chars(AppDomainFilePath.Length - 1) = "\" Then
                    AppDomainFilePath += "\"
                End If
                RequestDirectoryInfo(AppDomainFilePath)
            End If
        Catch ex As Exception
            Cursor = Cursors.Default
            MsgBox("Unable to expand node for " & e.Node.FullPath & ":" & ex.ToString)
        End Try

    End Sub

    Private Sub TreeViewMgr_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewMgr.AfterSelect
        Dim NewPath As String
		Dim NodeParts() As String

        Try
            'Clear listview display
            ListViewMgr.Clear()
            NodeParts = e.Node.FullPath.Split("\")
            ' The root node and the domain nodes give fewer than three parts and only clear the
            ' list; files are requested only for folders below a domain.
            If NodeParts.GetUpperBound(0) < 2 Then Exit Sub
            LastFullPathRequestNode = e.Node

            ' Marks the reply as files-only, so EnumerateDirs leaves the tree alone.
            JustFilesFlag = True
            Cursor = Cursors.WaitCursor
            DirInfo = Nothing

            NewPath = GetPathForSelectedNode(e.Node)
            RequestDirectoryInfo(NewPath)

        Catch ex As Exception
            JustFilesFlag = False
            Cursor = Cursors.Default
            MsgBox("Unable to expand files for " & e.Node.FullPath & ":" & ex.ToString)
        End Try

	End Sub

    ''' <summary>
    ''' Builds the server folder path for a node, always ending in "\". It returns "" for Nothing
    ''' and for the root node.
    ''' </summary>
    Public Function GetPathForSelectedNode(ByVal Node As TreeNode) As String
        Dim AppDomainFilePath As String = ""
        Dim NodeParts() As String
        Dim i As Short
        Dim TempAppDomain As CRApplicationDomain
		Dim AppDomainName As String

        If Node Is Nothing Then Return AppDomainFilePath
        NodeParts = Node.FullPath.Split("\")
        If NodeParts.GetUpperBound(0) < 1 Then Return AppDomainFilePath

        AppDomainName = NodeParts(1)
        ' Same mapping as in BeforeExpand: the last matching domain's base path is used, and
        ' without a match the empty path makes Chars(-1) throw to the caller.
        For Each TempAppDomain In m_AppDomains
            If TempAppDomain.m_ApplicationDomainName = AppDomainName Then
                AppDomainFilePath = TempAppDomain.m_FilePath
            End If
        Next
        If Not AppDomainFilePath.Chars(AppDomainFilePath.Length - 1) = "\" Then
            AppDomainFilePath += "\"
        End If
        AppDomainFilePath += AppDomainName & "\"
        If NodeParts.GetUpperBound(0) >= 2 Then
            For i = 2 To NodeParts.GetUpperBound(0)
                AppDomainFilePath += NodeParts(i) & "\"
            Next
        End If

        If Not AppDomainFilePath.Chars(AppDomainFilePath.Length - 1) = "\" Then
            AppDomainFilePath += "\"
        End If
        Return AppDomainFilePath
    End Function

    Private Sub ListViewMgr_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewMgr.DoubleClick
		Dim NodeParts() As String
		Dim AppDomainName As String
        Try
            'set up file name for information to be read
            NodeParts = LastFullPathRequestNode.FullPath.Split("\")
            AppDomainName = NodeParts(1)

            m_SelectedItemPath = GetPathForSelectedNode(LastFullPathRequestNode)
            ' With no item selected, SelectedItems(0) throws; the empty Catch swallows it and the
            ' form stays open with nothing selected.
            m_SelectedItem = ListViewMgr.SelectedItems(0).Text
            ' For the path D:\Data\Sales\Forms\ and the item Orders, this gives
            ' D:\Data\Sales\Forms\Orders.xml.
            m_SelectedItemFullPath = m_SelectedItemPath & m_SelectedItem & ".xml"
            m_SomethingSelected = True
            ' Closing hands control back to the caller, which reads the Selected* properties.
            Me.Close()
        Catch ex As Exception
        End Try
	End Sub

End Class
End Namespace
