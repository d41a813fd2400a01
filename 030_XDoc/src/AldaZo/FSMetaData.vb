' Browses the server's application domains and their folders as a lazily filled tree, lists the
' XML metadata objects of the chosen folder, and sends create, delete, duplicate, import and
' folder commands to the server. Every request goes out through one CRSendAndWait, and every reply
' comes back through ServerResponse, which routes it by command string to a handler. Shared fields
' tie each reply to its request: LastFullPathRequestNode names the folder being read or refreshed,
' JustFilesFlag says whether subfolders should be read as well, and
' ProcessDirParent/ProcessDirWork hold the nodes a folder reply acts on. The domain list requested
' on Load must arrive before any path can be built, because paths are made from each domain's
' server file path. In list-only mode the form also returns the chosen object through its
' read-only properties.
Imports System.Web
Imports CRFs.CRStructure
Imports DralaVio.LanraTor
Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports System.IO

Imports BradaVex.CR


Namespace AldaZo
Public Class FSMetaData
    ''' <summary>
    ''' Sends every request and calls ServerResponse or ServerTimeout when an answer or a timeout
    ''' comes; most handlers call Reset on it once they are done.
    ''' </summary>
    Private m_SendAndWait As CRSendAndWait
    ''' <summary>
    ''' The domains from the last domain-list reply. GetPathForSelectedNode and
    ''' TreeViewMgr_BeforeExpand find the server file path of a domain by matching
    ''' m_ApplicationDomainName against the second element of a node's FullPath.
    ''' </summary>
    Private m_AppDomains() As CRApplicationDomain
    Private DirInfo As CRServerDirectoryInfo
    Private m_SelectedPath As String
    ''' <summary>
    ''' The single root of the tree. Selecting it clears the list and sends nothing, which is why
    ''' the refresh code selects it briefly before reselecting a folder.
    ''' </summary>
    Private AppDomainsNode As New TreeNode
    ''' <summary>
    ''' The node whose folder was last expanded or selected. Reply handlers expand it, refresh it
    ''' and print its path, and the toolbar actions build their server paths from it, so it must
    ''' point at the folder the pending reply belongs to.
    ''' </summary>
    Private LastFullPathRequestNode As TreeNode
    ''' <summary>
    ''' Holds LastFullPathRequestNode while selection jumps to AppDomainsNode and back, because that
    ''' jump overwrites LastFullPathRequestNode through TreeViewMgr_AfterSelect.
    ''' </summary>
    Private SavedNodeLocation As TreeNode
    ''' <summary>
    ''' True when a reply should only refill the object list; False when it should also add missing
    ''' subfolder nodes. EnumerateDirs resets it to False after every reply.
    ''' </summary>
    Private JustFilesFlag As Boolean
    ''' <summary>
    ''' The progress form shown inside ListViewMgr during an import; Nothing whenever no import
    ''' progress is being shown.
    ''' </summary>
    Private Progress As CoolProgressHost
    Delegate Sub RemoveProgressBarDelegate()
    ''' <summary>
    ''' Set to the selected tree node by AddFolder and DeleteFolder. The directory-created reply
    ''' adds the new node under it, and the directory-removed reply removes it from the tree.
    ''' </summary>
    Private ProcessDirParent As TreeNode
    ''' <summary>
    ''' The node AddFolder builds for the requested folder; it is only added to the tree once the
    ''' server answers "OK".
    ''' </summary>
    Private ProcessDirWork As TreeNode
    Delegate Sub SetNodeDelegate(ByVal n As TreeNode)

    ''' <summary>
    ''' When True, the form shows Select and Cancel so a caller can use it to pick one metadata
    ''' object.
    ''' </summary>
    Private m_ActLikeListOnly As Boolean
    Private m_SelectedItem As String
    Private m_SelectedItemPath As String
    Private m_SelectedItemFullPath As String
    Private m_SelectedMetaData As CRFileStructureMetaData
    ''' <summary>
    ''' True only after btnSelect_Click has stored a pick; Close and Cancel set it back to False.
    ''' </summary>
    Private m_SomethingSelected As Boolean
    ''' <summary>
    ''' The application's base folder, always ending with a backslash, used to find the help file.
    ''' </summary>
    Private ThePath As String
    Private m_Connection As SmartConnection
    Private m_ServerWaitTime As Integer
    Private m_UserRoles As ArrayList
    Private m_HelpForm As Form

    ''' <summary>
    ''' Only stores the arguments; the Select/Close buttons and the first server request are set up
    ''' in FSMetaData_Load.
    ''' </summary>
    Public Sub New(ByVal sConn As SmartConnection, ByVal WaitTime As Integer, ByVal aUserRoles As ArrayList, ByVal SelectionList As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_ActLikeListOnly = SelectionList
        m_Connection = sConn
        m_ServerWaitTime = WaitTime
        m_UserRoles = aUserRoles

    End Sub

    Private Sub FSMetaData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim MsgObj As CRProcessCommand
        Dim Width As Int16
        Dim Height As Int16

        ' The trailing backslash is added so that the help file name can simply be appended to the
        ' folder.
        ThePath = AppDomain.CurrentDomain.BaseDirectory
        If ThePath.Chars(ThePath.Length - 1) <> "\" Then ThePath = ThePath + "\"
        HelpProvider1.HelpNamespace = ThePath + "VISHelp.chm"

        ' With a 1920x1080 primary screen the form becomes 1536x864, Left = (1920 - 1536) / 2 =
        ' 192 and Top = (1080 - 864) / 4 = 54, so it is centred across and sits a quarter of the
        ' spare height from the top.
        Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        Height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        Me.Width = Width * 0.8
        Me.Height = Height * 0.8
        Me.Left = (Width - Me.Width) / 2
        Me.Top = (Height - Me.Height) / 4

        ' The constructor only set the field, so the property setter is run here to show or hide
        ' the Select button and label the close button.
        Me.ActLikeListOnly = m_ActLikeListOnly
        m_SomethingSelected = False
        JustFilesFlag = False
        ' The tree starts with only the root node; domain nodes are added when the
        ' ADMIN_PROCESSAPPDOMAINLIST reply reaches ProcessAppDomainList.
        TreeViewMgr.Nodes.Clear()
        TreeViewMgr.ImageList = TreeImages
        AppDomainsNode.Text = "Application Domains"
        AppDomainsNode.ImageIndex = 0
        AppDomainsNode.SelectedImageIndex = 0
        TreeViewMgr.Nodes.Add(AppDomainsNode)
        AppDomainsNode.Expand()
        ' The connection and wait time given here are the same ones later passed to Reset, unless
        ' a handler reads its own timeout from CRConfigFile.
        m_SendAndWait = New PelreTo.PririRia.CRSendAndWait(m_Connection, m_ServerWaitTime, AddressOf ServerResponse, AddressOf ServerTimeout)
        MsgObj = New CRProcessCommand("ADMIN_REQUESTAPPDOMAINLIST", CRProcessCommand.CRCommandState.CmdRequest)
        MsgObj.ObjectToProcess = Nothing
        m_SendAndWait.Send(MsgObj)
        AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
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

    ''' <summary>
    ''' Setting True shows Select and labels the close button "Cancel"; setting False hides Select
    ''' and labels it "Close".
    ''' </summary>
    Public Property ActLikeListOnly() As Boolean
        Get
            Return m_ActLikeListOnly
        End Get
        Set(ByVal Value As Boolean)
            m_ActLikeListOnly = Value
            If m_ActLikeListOnly = True Then
                btnClose.Text = "Cancel"
                btnClose.Visible = True
                btnSelect.Visible = True

            Else
                btnClose.Text = "Close"
                btnClose.Visible = True
                btnSelect.Visible = False

            End If
        End Set
    End Property

    ''' <summary>
    ''' Calls itself through Invoke when reached from a thread other than the form's own, so the
    ''' progress form is removed and closed only on the UI thread. Calling it when no progress form
    ''' exists does nothing.
    ''' </summary>
    Public Sub RemoveProgressHost()
        If Me.InvokeRequired Then
            Me.Invoke(New RemoveProgressBarDelegate(AddressOf RemoveProgressHost), Nothing)
        Else
            If Not Progress Is Nothing Then
                ListViewMgr.Controls.Remove(Progress)
                Progress.CloseWindow()
                Progress = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Selects a node on the UI thread, calling itself through Invoke when needed; a Nothing node
    ''' is ignored. Selecting raises TreeViewMgr_AfterSelect, which is how ProcessUpdateProgress
    ''' refreshes the list.
    ''' </summary>
    Public Sub SetNode(ByVal n As TreeNode)
        If Me.InvokeRequired Then
            Me.Invoke(New SetNodeDelegate(AddressOf SetNode), New Object() {n})
        Else
            If Not n Is Nothing Then
                TreeViewMgr.SelectedNode = n
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single entry point for server replies. Objects that are not CRProcessCommand, and commands
    ''' not named below, are ignored without a message.
    ''' </summary>
    Public Sub ServerResponse(ByVal obj As Object)
        If TypeOf obj Is PelreTo.PririRia.CRProcessCommand Then
            Dim mso As PelreTo.PririRia.CRProcessCommand
            mso = CType(obj, PelreTo.PririRia.CRProcessCommand)
            ' Each reply command matches one request: the domain list comes from Load, directory
            ' info from RequestDirectoryInfo, progress from the imports, and the FILEIO and
            ' duplicate replies from the toolbar actions.
            Select Case mso.Command
                Case "ADMIN_PROCESSAPPDOMAINLIST"
                    ProcessAppDomainList(mso.ObjectToProcess)
                Case "PROCESSSAVEMETADATASTATUS"
                    ProcessSaveMetaDataStatus(mso.ObjectToProcess)
                Case "PROCESSDIRECTORYINFO"
                    ProcessDirectoryInfo(mso.ObjectToProcess)
                Case "UPDATEPROGRESS"
                    ProcessUpdateProgress(mso.ObjectToProcess)
                Case "FILEIO_DIRECTORYCREATED"
                    ProcessDirectoryCreation(mso.ObjectToProcess)
                Case "FILEIO_DIRECTORYREMOVED"
                    ProcessDirectoryRemoved(mso.ObjectToProcess)
                Case "FILEIO_FILEREMOVED"
                    ProcessFileRemoved(mso.ObjectToProcess)
                Case "PROCESSDUPLICATEFSMETADATA"
                    ProcessDuplicateMetaData(mso.ObjectToProcess)
                Case "PROCESSSERVERERROR"
                    xDocGlobals.BuildServerErrorMessage(mso.ObjectToProcess)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Tells the user, then calls Reset so that later requests can still be sent.
    ''' </summary>
    Public Sub ServerTimeout()
        MsgBox("Timed out waiting for Server")
        m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
    End Sub
    Public Sub ServerConnectionClosed()
        MsgBox("Server Connection Closed!")
    End Sub

    ''' <summary>
    ''' Adds one tree node for each domain the user may design in, as decided by
    ''' CRSecurityCheck.CanUserDesignIn returning Yes; domains with any other answer are left out of
    ''' the tree but stay in m_AppDomains.
    ''' </summary>
    Private Sub ProcessAppDomainList(ByVal obj As Object)
        Dim NewNode As TreeNode
        Dim s As CRApplicationDomain
        If TypeOf obj Is CRApplicationDomain() Then
            m_AppDomains = CType(obj, CRApplicationDomain())
            Dim tmpSecurity As CRSecurityCheck
            If Not m_AppDomains Is Nothing Then
                tmpSecurity = New CRSecurityCheck(m_UserRoles)
                For Each s In m_AppDomains
                    If tmpSecurity.CanUserDesignIn(s.m_ApplicationDomainName) = CRSecurityCheck.SecurityAnswers.Yes Then
                        NewNode = New TreeNode
                        NewNode.Text = s.m_ApplicationDomainName
                        NewNode.ImageIndex = 1
                        NewNode.SelectedImageIndex = 2
                        AppDomainsNode.Nodes.Add(NewNode)
                        ' A blank child makes the node show an expand marker;
                        ' TreeViewMgr_BeforeExpand treats a single blank child as "not yet read"
                        ' and replaces it with the server's folders.
                        NewNode.Nodes.Add("")
                    End If
                Next
            Else
                MsgBox("Unable to read AppDomains, try re-connecting to the server", MsgBoxStyle.Exclamation, "Error")
                NewNode = New TreeNode
                NewNode.Text = "SharedDomain"
                NewNode.ImageIndex = 1
                NewNode.SelectedImageIndex = 2
                AppDomainsNode.Nodes.Add(NewNode)
                NewNode.Nodes.Add("")
            End If

            tmpSecurity = Nothing
            If Not AppDomainsNode Is Nothing Then
                AppDomainsNode.Expand()
            End If
        End If
        ' Runs whatever the reply held, so the next request can be sent even when the payload was
        ' not a domain array.
        m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)

    End Sub

    ''' <summary>
    ''' Handles a SENDDIRECTORYINFO reply for LastFullPathRequestNode. Whether subfolders are added
    ''' as well as objects depends on JustFilesFlag.
    ''' </summary>
    Private Sub ProcessDirectoryInfo(ByVal obj As Object)
        DirInfo = CType(obj, CRServerDirectoryInfo)
        ' Both lists being Nothing is how an unreadable location is reported; one list alone being
        ' Nothing is not caught here.
        If DirInfo.ServerDirectories Is Nothing And DirInfo.ServerFiles Is Nothing Then
            MsgBox("Drive is not ready")
            m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
        Else
            EnumerateDirs(DirInfo)
            ' If the node still holds its blank placeholder, as when a collapsed folder is only
            ' selected, this Expand raises TreeViewMgr_BeforeExpand, which removes the placeholder
            ' and sends a second request that reads the subfolders.
            LastFullPathRequestNode.Expand()
        End If
        DirInfo = Nothing
        m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
    End Sub

    ''' <summary>
    ''' Answers AddFolder. On "OK" the new node is added under ProcessDirParent; any other text is
    ''' shown to the user as a warning.
    ''' </summary>
    Private Sub ProcessDirectoryCreation(ByVal obj As Object)
        Try
            Dim status As CRSimpleMessage
            status = CType(obj, CRSimpleMessage)
            If status.Message = "OK" Then
                ' A lone blank child is removed first so that the folder does not keep its "not
                ' yet read" placeholder next to the real child, and so that Expand below does not
                ' send a request.
                If ProcessDirParent.GetNodeCount(False) = 1 AndAlso _
                        ProcessDirParent.Nodes(0).Text = "" Then
                    ProcessDirParent.Nodes(0).Remove()
                End If
                ProcessDirParent.Expand()
                ProcessDirParent.Nodes.Add(ProcessDirWork)
            Else
                MsgBox(status.Message, MsgBoxStyle.OkOnly, "Warning")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Answers DeleteFolder. On "OK" the folder node that was selected when the request was sent is
    ''' taken out of the tree.
    ''' </summary>
    Private Sub ProcessDirectoryRemoved(ByVal obj As Object)
        Try
            Dim status As CRSimpleMessage
            status = CType(obj, CRSimpleMessage)
            If status.Message = "OK" Then
                ProcessDirParent.Remove()
            Else
                MsgBox(status.Message, MsgBoxStyle.OkOnly, "Warning")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Answers DeleteMetaData. Selecting the root and then the saved node makes
    ''' TreeViewMgr_AfterSelect run again for the same folder, even though it was already selected,
    ''' so its object list is requested again.
    ''' </summary>
    Private Sub ProcessFileRemoved(ByVal obj As Object)
        Try
            Dim status As CRSimpleMessage
            status = CType(obj, CRSimpleMessage)
            If status.Message = "OK" Then
                SavedNodeLocation = LastFullPathRequestNode
                TreeViewMgr.SelectedNode = AppDomainsNode
                TreeViewMgr.SelectedNode = SavedNodeLocation
            Else
                MsgBox(status.Message, MsgBoxStyle.OkOnly, "Warning")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Answers DuplicateMetaData and refreshes the current folder's list in the same way, so the
    ''' copy shows up.
    ''' </summary>
    Private Sub ProcessDuplicateMetaData(ByVal obj As Object)
        Try
            Dim status As CRSimpleMessage
            status = CType(obj, CRSimpleMessage)
            If status.Message = "OK" Then
                SavedNodeLocation = LastFullPathRequestNode
                TreeViewMgr.SelectedNode = AppDomainsNode
                TreeViewMgr.SelectedNode = SavedNodeLocation
            Else
                MsgBox(status.Message, MsgBoxStyle.OkOnly, "Warning")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Answers the save sent by SaveMetaData; only the exact text "TRUE" counts as success, and
    ''' only then is the folder list refreshed.
    ''' </summary>
    Public Sub ProcessSaveMetaDataStatus(ByVal obj As Object)
        Dim status As CRSimpleMessage
        Try
            status = CType(obj, CRSimpleMessage)
            If status.Message = "TRUE" Then
                MsgBox("Metadata Successfully Saved...", MsgBoxStyle.Information, "Information")
                SavedNodeLocation = LastFullPathRequestNode
                TreeViewMgr.SelectedNode = AppDomainsNode
                TreeViewMgr.SelectedNode = SavedNodeLocation
            Else
                MsgBox("Metadata was not successfully saved due to an error... [" & status.Message & "]", MsgBoxStyle.Information, "Information")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Fills the tree and list from one directory reply. The list is always cleared; subfolder
    ''' nodes are merged into LastFullPathRequestNode only when JustFilesFlag is False.
    ''' </summary>
    Private Sub EnumerateDirs(ByVal dirs As CRServerDirectoryInfo)
        Dim di As System.IO.DirectoryInfo
        Dim tn As TreeNode
        Dim deleteNodes As ArrayList
        Dim fi As System.IO.FileInfo
        Dim newItem As ListViewItem
        Dim FileName As String
        Dim ndx As Integer
        Dim Count As Integer
        Dim FoundSubnode As Boolean = False

        'Clear the listview box before processing metadata objects
        ListViewMgr.Clear()

        ' Each server folder is added at most once: a child with the same text already in the tree
        ' is kept as it is, so repeated replies for the same node do not duplicate nodes.
        If Not JustFilesFlag Then
            'First fill the directories
            Try
                For Each di In dirs.ServerDirectories
                    deleteNodes = New ArrayList
                    FoundSubnode = False
                    ' The scan stops at the first child whose text matches. Blank placeholder
                    ' children seen before that point are collected and removed after the loop,
                    ' because the node collection cannot be changed while it is being enumerated.
                    For Each tn In LastFullPathRequestNode.Nodes
                        If tn.Text = di.Name Then
                            FoundSubnode = True
                            Exit For
                        Else
                            If tn.Text = "" Then
                                'empty subnode!
                                deleteNodes.Add(tn)
                            End If
                        End If
                    Next
                    If deleteNodes.Count > 0 Then
                        For Each tn In deleteNodes
                            LastFullPathRequestNode.Nodes.Remove(tn)
                        Next
                    End If
                    deleteNodes.Clear()
                    deleteNodes = Nothing
                    ' "Jobs" is hidden only with that exact case, while "VERSIONING" is hidden in
                    ' any case.
                    If (Not FoundSubnode) AndAlso ((di.Name <> "Jobs") And (di.Name.ToUpper <> "VERSIONING")) Then
                        tn = New TreeNode
                        tn.Text = di.Name
                        tn.ImageIndex = 3
                        tn.SelectedImageIndex = 4
                        LastFullPathRequestNode.Nodes.Add(tn)
                        ' Each new folder gets its own blank placeholder, so it can be read from
                        ' the server when it is first expanded.
                        tn.Nodes.Add("")
                    End If
                Next
            Catch ex As Exception
                MsgBox("Unable to enumerate subfolders of " & LastFullPathRequestNode.FullPath & ":" & ex.ToString)
            End Try
            ' If the expanded node was not already selected, this raises TreeViewMgr_AfterSelect,
            ' which clears the list and sends a files-only request for the same folder.
            TreeViewMgr.SelectedNode = LastFullPathRequestNode
        End If
        'now enumerate the files
        Try
            ndx = 0
            lblListCount.Text = "Number of objects: 0"
            Application.DoEvents()
            ' Only names containing ".xml" are listed, shown without the extension. The label
            ' counts only the items actually added.
            For Each fi In dirs.ServerFiles
                newItem = New ListViewItem
                ' InStr is 1-based, so subtracting 1 gives the length of the name before ".xml":
                ' for "Orders.xml" InStr returns 7, Count is 6 and the text is "Orders". A name
                ' without ".xml" gives -1 and is skipped.
                Count = InStr(fi.Name, ".xml") - 1
                If Count >= 0 Then
                    FileName = fi.Name.Substring(0, Count)
                    newItem.Text = FileName
                    ' Icon 0 marks editable metadata. Objects anywhere under a path containing
                    ' "\Jobs" get icon 1, and double-click, Select, Delete and Duplicate all
                    ' ignore items with that icon.
                    If InStr(LastFullPathRequestNode.FullPath, "\Jobs") = 0 Then
                        newItem.ImageIndex = 0
                    Else
                        newItem.ImageIndex = 1
                    End If
                    ' These two names are never shown. They are also not counted when DeleteFolder
                    ' checks whether a folder is empty.
                    If (FileName <> "CRScheduler") And (FileName <> "CRJobStatus") Then
                        ListViewMgr.Items.Add(newItem)
                        ndx = ndx + 1
                    End If
                End If
            Next
            ' Leaving here still runs the Finally block, so the object count and the JustFilesFlag
            ' reset happen on success as well as on failure.
            Exit Sub
        Catch ex As Exception
            MsgBox("Unable to create metadata list in " & LastFullPathRequestNode.FullPath & ":" & ex.ToString)
        Finally
            JustFilesFlag = False
            lblListCount.Text = "Number of objects: " & ndx
            Application.DoEvents()
        End Try


    End Sub

    ''' <summary>
    ''' Sends SENDDIRECTORYINFO for one server folder, with a backslash appended to the path. The
    ''' reply is handled by ProcessDirectoryInfo, which acts on whatever LastFullPathRequestNode is
    ''' at that moment.
    ''' </summary>
    Private Sub RequestDirectoryInfo(ByVal sFullPath As String)
        Dim MsgObj As CRProcessCommand
        Dim MsgContent As CRSimpleMessage
        MsgObj = New CRProcessCommand("SENDDIRECTORYINFO", CRProcessCommand.CRCommandState.CmdRequest)
        MsgContent = New CRSimpleMessage(sFullPath & "\")
        MsgObj.ObjectToProcess = MsgContent
        m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
        m_SendAndWait.Send(MsgObj)

    End Sub
    ''' <summary>
    ''' Reads a folder from the server the first time it is expanded. Nodes whose placeholder was
    ''' already removed expand without any request.
    ''' </summary>
    Private Sub TreeViewMgr_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeViewMgr.BeforeExpand
        Dim app As CRApplicationDomain
        Dim File As String
        Dim i As Short
        Dim ReqPath As String
        Dim Elements() As String
        Dim nodePath As String

        Try
            ' Only a node holding just the blank placeholder has not been read yet; removing the
            ' placeholder here makes later expansions local.
            If e.Node.GetNodeCount(False) = 1 And e.Node.Nodes(0).Text.Trim = "" Then

                e.Node.Nodes(0).Remove()
                LastFullPathRequestNode = e.Node
                JustFilesFlag = False
                DirInfo = Nothing
                ' The tree path does not match the server path. For the FullPath "Application
                ' Domains\Sales\Orders", Elements(1) = "Sales" picks the domain; if that domain's
                ' m_FilePath is "D:\Meta", the path becomes "D:\Meta\Sales\Orders\". The root text
                ' in Elements(0) is dropped.
                Elements = Split(e.Node.FullPath, "\")
                'We have to re-construct the path here.
                'e.fullpath - the first element, should be \AppDomainName\
                'This first element is NOT valid for building directory path
                'We need to substitute the appropriate base path
                File = Elements(1)
                ' If no domain has that name, nodePath stays Nothing, the Chars call throws, and
                ' the Catch reports that the node could not be expanded.
                For Each app In m_AppDomains
                    If app.m_ApplicationDomainName = File Then
                        nodePath = app.m_FilePath
                    End If

                Next
                If nodePath.Chars(nodePath.Length - 1) <> "\" Then
                    nodePath = nodePath & "\"
                End If

                nodePath = nodePath & File & "\"
                If Elements.GetUpperBound(0) >= 2 Then
                    For i = 2 To Elements.GetUpperBound(0)
                        nodePath = nodePath & Elements(i) & "\"
                    Next
                End If

                If nodePath.Chars(nodePath.Length - 1) <> "\" Then
                    nodePath = nodePath & "\"
                End If


                RequestDirectoryInfo(nodePath)
            End If
        Catch ex As Exception
            MsgBox("Unable to expand node for " & e.Node.FullPath & ":" & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Each selection clears the list and makes the node the current folder. For folders below a
    ''' domain it also sends a files-only request.
    ''' </summary>
    Private Sub TreeViewMgr_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewMgr.AfterSelect
        Try
            Dim thisPath As String
            Dim Elements() As String

            Try
                ListViewMgr.Clear()
                LastFullPathRequestNode = e.Node
                Elements = Split(e.Node.FullPath, "\")
                ' "Application Domains" gives upper bound 0 and "Application Domains\Sales" gives
                ' 1, so selecting the root or a domain node clears the list and sends nothing.
                If Elements.GetUpperBound(0) < 2 Then
                    Exit Sub
                End If

                JustFilesFlag = True
                DirInfo = Nothing
                thisPath = GetPathForSelectedNode(e.Node)
                RequestDirectoryInfo(thisPath)
            Catch ex As Exception
                JustFilesFlag = False
                MsgBox("Unable to expand files for " & e.Node.FullPath & ":" & ex.ToString)
            End Try

        Finally
            ' JustFilesFlag stays set while the reply is pending; EnumerateDirs clears it.
        End Try

    End Sub

    ''' <summary>
    ''' MenuItem4, MenuItem5 and MenuItem6 only switch the list between large icons, small icons and
    ''' a plain list.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        ListViewMgr.View = View.LargeIcon
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        ListViewMgr.View = View.SmallIcon
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        ListViewMgr.View = View.List
    End Sub

    ''' <summary>
    ''' Handles UPDATEPROGRESS replies during a database import; the progress form is created on the
    ''' first one if SetupProgressHost has not already made it.
    ''' </summary>
    Public Sub ProcessUpdateProgress(ByVal obj As Object)
        If TypeOf obj Is CRUpdateProgress Then
            Dim up As CRUpdateProgress
            up = CType(obj, CRUpdateProgress)

            If Progress Is Nothing Then
                'Create a new "Cool" progress object
                SetupProgressHost()
            End If
            Progress.PercentValue = up.ProgressPercent
            ' On either completed status the progress form is removed, the connection handlers
            ' that the import attached are detached, and the current folder is refreshed so that
            ' the imported objects appear.
            If up.StatusType = CRUpdateProgress.StatusTypes.ImportCompleted Or up.StatusType = CRUpdateProgress.StatusTypes.Completed Then
                KillProgressHost()
                RemoveHandler m_Connection.DataReceived, AddressOf ServerResponse
                RemoveHandler m_Connection.ConnectionClosed, AddressOf ServerConnectionClosed
                m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
                MsgBox("Import Processing Complete", MsgBoxStyle.Information, "Information")
                ' SetNode is used instead of setting SelectedNode directly because it marshals to
                ' the UI thread; the jump through the root forces the list to reload.
                SavedNodeLocation = LastFullPathRequestNode
                SetNode(AppDomainsNode)
                SetNode(SavedNodeLocation)
            End If
        End If



    End Sub

    ''' <summary>
    ''' Shows the progress form as a child control floating over ListViewMgr rather than as a
    ''' separate window.
    ''' </summary>
    Public Sub SetupProgressHost()
        Progress = New CoolProgressHost

        'Set its properties.
        Progress.TopMost = True
        ' A form must have TopLevel set to False before it can be added to another control's
        ' Controls collection.
        Progress.TopLevel = False

        'Position it in the center of the Parent Window.
        Progress.Left = (ListViewMgr.Width / 2) - (Progress.Width / 2)
        Progress.Top = (ListViewMgr.Height / 3) - (Progress.Height / 3)
        ListViewMgr.Controls.Add(Progress)

        Progress.Show()

    End Sub

    Public Sub KillProgressHost()
        RemoveProgressHost()
    End Sub

    ''' <summary>
    ''' Builds the server folder path for a tree node, always ending in a backslash. It returns ""
    ''' for Nothing and for the root node, and for a domain node it returns the domain's folder,
    ''' such as "D:\Meta\Sales\".
    ''' </summary>
    Public Function GetPathForSelectedNode(ByVal Node As TreeNode) As String
        Dim app As CRApplicationDomain
        Dim Elements() As String
        Dim nodePath As String = ""
        Dim appName As String
        Dim i As Short

        If Node Is Nothing Then
            Return nodePath
        End If


        Elements = Split(Node.FullPath, "\")
        If Elements.GetUpperBound(0) <= 0 Then
            Return nodePath
        End If
        If Elements.GetUpperBound(0) < 1 Then
            Return nodePath
        End If

        appName = Elements(1)
        ' The last domain with a matching name wins. If no domain matches, nodePath stays "" and
        ' the Chars call below throws to the caller.
        For Each app In m_AppDomains
            If app.m_ApplicationDomainName = appName Then
                nodePath = app.m_FilePath
            End If
        Next
        If nodePath.Chars(nodePath.Length - 1) <> "\" Then
            nodePath = nodePath & "\"
        End If

        nodePath = nodePath & appName & "\"
        If Elements.GetUpperBound(0) >= 2 Then
            For i = 2 To Elements.GetUpperBound(0)
                nodePath = nodePath & Elements(i) & "\"
            Next
        End If

        ' The path already ends with a backslash after the loop; this check repeats the rule that
        ' every returned path does.
        If nodePath.Chars(nodePath.Length - 1) <> "\" Then
            nodePath = nodePath & "\"
        End If

        Return nodePath

    End Function

    ''' <summary>
    ''' Opens the double-clicked metadata object for editing in a modal MetaDataViewer. Nothing
    ''' happens without a current folder, or when the item is not an icon-0 object.
    ''' </summary>
    Private Sub ListViewMgr_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewMgr.DoubleClick
        If LastFullPathRequestNode Is Nothing Then
            Exit Sub
        End If

        Dim Elements() As String
        Dim appName As String
        Dim nMDV As MetaDataViewer

        Try

            ' With nothing selected, SelectedItems(0) throws and the empty Catch turns the
            ' double-click into a no-op.
            If ListViewMgr.SelectedItems(0).ImageIndex = 0 Then
                Elements = Split(LastFullPathRequestNode.FullPath, "\")
                appName = Elements(1)
                m_SelectedItemPath = GetPathForSelectedNode(LastFullPathRequestNode)
                m_SelectedItem = ListViewMgr.SelectedItems(0).Text
                m_SelectedItemFullPath = m_SelectedItemPath & m_SelectedItem & ".xml"
                ' m_SendAndWait stays unhooked for as long as the modal viewer, which is given the
                ' same connection, is open, and it is Reset once the viewer closes.
                m_SendAndWait.UnHookEvents()
                nMDV = New MetaDataViewer(m_Connection, m_ServerWaitTime, m_SelectedItem, m_SelectedItemPath, m_SelectedItemFullPath, appName)
                nMDV.EditType = MetaDataViewer.EditTypes.EditExistingMetaData
                nMDV.ShowDialog()
                m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FSMetaData_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Undoes the wiring made in FSMetaData_Load and by an import still running.
        RemoveHandler m_Connection.DataReceived, AddressOf ServerResponse
        RemoveHandler m_Connection.ConnectionClosed, AddressOf ServerConnectionClosed
        m_SendAndWait.UnHookEvents()
        RemoveHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
        m_SendAndWait = Nothing
        If Not m_HelpForm Is Nothing Then m_HelpForm.Dispose()
        m_HelpForm = Nothing
    End Sub

    ''' <summary>
    ''' Buttons are matched by their position in ToolBar1.Buttons, so adding or reordering buttons
    ''' changes which action runs; positions 11 and 12 and any position not listed do nothing.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        Dim index As Integer = ToolBar1.Buttons.IndexOf(e.Button)
        Select Case index
            Case 2
                'Create a new MetaData Object
                AddMetaData()
            Case 3
                'Delete existing MetaData Object
                DeleteMetaData()
            Case 4
                DuplicateMetaData()
            Case 6
                'Import from a database
                ImportFromDBButton()
            Case 7
                ImportFromTextButton()
            Case 9
                'Add a new folder
                AddFolder()

            Case 10
                'Delete a folder if it's empty
                DeleteFolder()

            Case 11

            Case 12
        End Select
    End Sub

    ''' <summary>
    ''' Asks ImportSchemaWizard for a data source and tables, then asks the server to build metadata
    ''' for them in the current folder. Progress and completion come back as UPDATEPROGRESS replies.
    ''' </summary>
    Private Sub ImportFromDBButton()

        Dim sMsgObj As CRProcessCommand
        Dim sImportFromDBMsgContent As CRImportTableMetaDataList
        Dim newConnectionString As String
        Dim Success As Boolean
        Dim oUserSelected As ArrayList
        Dim Elements() As String

        Dim PathToSaveAt As String = GetPathForSelectedNode(LastFullPathRequestNode)
        ' An empty path means the root is selected, or nothing is; the import needs a domain or a
        ' folder below one.
        If PathToSaveAt = "" Then
            MsgBox("Invalid location selected. Please select a valid location to save the " & _
                "metadata to by selecting a folder below an Application Domain in the Tree", MsgBoxStyle.Information, "Warning")
        Else
            Dim frmImportSchemaWizard As ImportSchemaWizard
            frmImportSchemaWizard = New ImportSchemaWizard(m_Connection, m_ServerWaitTime)

            frmImportSchemaWizard.ShowDialog()
            ' A cancelled or failed wizard leaves nothing sent and no progress form shown.
            Success = frmImportSchemaWizard.Status
            If Success = False Then
                frmImportSchemaWizard = Nothing
                Exit Sub
            End If

            If Success = True Then
                oUserSelected = frmImportSchemaWizard.TableList
                newConnectionString = frmImportSchemaWizard.ConnectionString

                'Instantiate the coolprogress bar here.
                SetupProgressHost()

                sImportFromDBMsgContent = New CRImportTableMetaDataList()
                sImportFromDBMsgContent.ConnString = newConnectionString
                sImportFromDBMsgContent.DataType = frmImportSchemaWizard.DataType
                sImportFromDBMsgContent.TableList = oUserSelected
                sImportFromDBMsgContent.SaveToPath = PathToSaveAt
                sImportFromDBMsgContent.UseFullCanonicalNaming = frmImportSchemaWizard.UseFullyDefinedNaming
                Elements = Split(LastFullPathRequestNode.FullPath, "\")
                sImportFromDBMsgContent.AppDomainName = Elements(1)

                ' The wizard's DataType selects the server command: "ODBC" goes to
                ' ADMIN_IMPORTODBCTABLES and every other value goes to ADMIN_IMPORTOLEDBTABLES.
                If frmImportSchemaWizard.DataType = "ODBC" Then
                    sMsgObj = New CRProcessCommand("ADMIN_IMPORTODBCTABLES", CRProcessCommand.CRCommandState.CmdRequest)
                Else
                    sMsgObj = New CRProcessCommand("ADMIN_IMPORTOLEDBTABLES", CRProcessCommand.CRCommandState.CmdRequest)
                End If
                sMsgObj.ObjectToProcess = sImportFromDBMsgContent
                m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
                ' These handlers stay attached until ProcessUpdateProgress sees a completed
                ' status or the form closes; any left by an import that never completed are
                ' removed first.
                RemoveHandler m_Connection.DataReceived, AddressOf ServerResponse
                RemoveHandler m_Connection.ConnectionClosed, AddressOf ServerConnectionClosed
                AddHandler m_Connection.DataReceived, AddressOf ServerResponse
                AddHandler m_Connection.ConnectionClosed, AddressOf ServerConnectionClosed
                m_SendAndWait.Send(sMsgObj)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Lets the user pick a text file on the server, lets TextBestGuess work out its structure, and
    ''' saves that structure as metadata in the current folder.
    ''' </summary>
    Private Sub ImportFromTextButton()

        Dim textImporter As TextBestGuess
        Dim fd As ServerFileDialog
        Dim x As TextCRObjectIcon
        Try
            ' This local variable hides the ThePath field, which holds the help folder; here it is
            ' only the target folder check.
            Dim ThePath As String = GetPathForSelectedNode(LastFullPathRequestNode)
            If ThePath = "" Then
                MsgBox("Invalid location selected. Please select a valid location to save the " & _
                    "metadata to by selecting a folder below an Application Domain in the Tree", MsgBoxStyle.Information, "Warning")
                Exit Sub
            End If

            Dim tmpPath As String
            Dim MetaDataName As String
            Dim MetaDataPath As String

            'We need the server timeout settings...
            Dim ConfigFile As CRConfigFile
            ' This dialog and the importer get the timeout from CRConfigFile instead of the wait
            ' time the form was given.
            ConfigFile = New CRConfigFile()
            Dim NewServerWaitTime As Integer = ConfigFile.ConfigSettings.ServerTimeout
            ConfigFile.Cleanup()
            ConfigFile = Nothing

            fd = New ServerFileDialog(m_Connection)
            fd.ShowFiles = True
            fd.ShowDialog()
            ' ServerFileDialog reports a cancel with the text "CANCEL" in SelectedPath.
            If Not fd.SelectedPath = "CANCEL" Then
                tmpPath = fd.SelectedPath
            Else
                Exit Sub
            End If

            ' For "D:\In\orders.txt" the name is "orders.txt" and the path is "D:\In\".
            MetaDataName = ExtractFileName(tmpPath)
            MetaDataPath = ExtractPath(tmpPath)

            x = New TextCRObjectIcon

            x.Path = MetaDataPath
            x.Filename = MetaDataName

            textImporter = New TextBestGuess(x, m_Connection, NewServerWaitTime)

            textImporter.ShowDialog()
            ' The path is rebuilt from x after the dialog closes, so any change TextBestGuess made
            ' to x.Path or x.Filename is what gets saved.
            If textImporter.ReturnStatus Then
                tmpPath = x.Path & x.Filename
                SaveMetaData(textImporter.SelectedFileStructure, tmpPath)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

        Finally
            x = Nothing
            textImporter = Nothing
            fd = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Asks the server to create a folder under the current folder. The new tree node is only added
    ''' when the FILEIO_DIRECTORYCREATED reply says "OK".
    ''' </summary>
    Private Sub AddFolder()
        If LastFullPathRequestNode Is Nothing Then
            Exit Sub
        End If

        Dim MsgObj As CRProcessCommand
        Dim newFolder As FolderNameInfo
        Dim ThePath As String = GetPathForSelectedNode(LastFullPathRequestNode)

        If ThePath = "" Then
            MsgBox("Invalid location in the tree selected", MsgBoxStyle.Information, "Warning")
            Exit Sub
        End If

        newFolder = New FolderNameInfo("")
        newFolder.ShowDialog()
        If newFolder.Status = True Then
            ProcessDirParent = New TreeNode
            ' The reply adds the new node under the selected tree node, while the server path
            ' comes from LastFullPathRequestNode; TreeViewMgr_AfterSelect normally keeps the two
            ' the same.
            ProcessDirParent = TreeViewMgr.SelectedNode
            Dim folderpath As String = newFolder.FolderName
            newFolder.Dispose()

            ' These names are refused in any case, because EnumerateDirs hides folders with them.
            If folderpath.ToUpper = "JOBS" Or folderpath.ToUpper = "VERSIONING" Then
                MsgBox("Invalid folder name. This is an internal server keyword" & vbCrLf & vbCrLf & _
                "Please enter another name", MsgBoxStyle.Exclamation, "Validation")
                Exit Sub
            End If
            ProcessDirWork = New TreeNode
            ProcessDirWork.Text = folderpath
            ProcessDirWork.ImageIndex = 3
            ProcessDirWork.SelectedImageIndex = 3
            Dim ConfigFile As CRConfigFile
            ConfigFile = New CRConfigFile()
            Dim NewServerWaitTime As Integer = ConfigFile.ConfigSettings.ServerTimeout
            ConfigFile.Cleanup()
            ConfigFile = Nothing

            Dim sMsgObjContent As New CRSimpleMessage("CREATEDIR")
            ' The path from GetPathForSelectedNode ends in a backslash, so "D:\Meta\Sales\Orders\"
            ' and "Archive" give "D:\Meta\Sales\Orders\Archive".
            sMsgObjContent.UDF1 = ThePath & folderpath

            MsgObj = New CRProcessCommand("FILEIO_CREATEDIRECTORY", CRProcessCommand.CRCommandState.CmdRequest)
            m_SendAndWait.Reset(m_Connection, NewServerWaitTime)
            MsgObj.ObjectToProcess = sMsgObjContent
            m_SendAndWait.Send(MsgObj)
        Else
            newFolder.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Asks the server to remove the current folder. The node is only removed from the tree when
    ''' the FILEIO_DIRECTORYREMOVED reply says "OK".
    ''' </summary>
    Private Sub DeleteFolder()
        If LastFullPathRequestNode Is Nothing Then
            Exit Sub
        End If

        Dim path As String = LastFullPathRequestNode.FullPath
        Dim Elements() As String
        Elements = Split(path, "\")
        ' An upper bound of 0 or 1 means the root or a domain node, so only folders below a domain
        ' can be removed.
        If Elements.GetUpperBound(0) <= 1 Then
            MsgBox("Unable to remove folders at this level in the tree", MsgBoxStyle.Information, "Warning")
            Exit Sub
        End If

        Dim ThePath As String = GetPathForSelectedNode(LastFullPathRequestNode)
        If ThePath = "" Then
            MsgBox("Invalid location in the tree selected", MsgBoxStyle.Information, "Warning")
            Exit Sub
        End If

        ' Emptiness is judged from the object list currently shown, which must already have been
        ' loaded for this folder.
        If ListViewMgr.Items.Count > 0 Then
            MsgBox("Unable to remove a folder that still contains objects", MsgBoxStyle.Information, "Warning")
            Exit Sub
        End If
        ' The selected node is kept so that ProcessDirectoryRemoved knows which node to take out
        ' of the tree.
        ProcessDirParent = New TreeNode
        ProcessDirParent = TreeViewMgr.SelectedNode

        Dim ConfigFile As CRConfigFile
        ConfigFile = New CRConfigFile()
        Dim NewServerWaitTime As Integer = ConfigFile.ConfigSettings.ServerTimeout
        ConfigFile.Cleanup()
        ConfigFile = Nothing


        Dim sMsgObjContent As New CRSimpleMessage("REMOVEDIR")
        sMsgObjContent.UDF1 = ThePath

        Dim MsgObj As CRProcessCommand
        MsgObj = New CRProcessCommand("FILEIO_REMOVEDIRECTORY", CRProcessCommand.CRCommandState.CmdRequest)
        m_SendAndWait.Reset(m_Connection, NewServerWaitTime)
        MsgObj.ObjectToProcess = sMsgObjContent
        m_SendAndWait.Send(MsgObj)
    End Sub

    ''' <summary>
    ''' Asks for a new object name and opens a modal MetaDataViewer to create it in the current
    ''' folder, then refreshes the list so a saved object appears.
    ''' </summary>
    Private Sub AddMetaData()
        If LastFullPathRequestNode Is Nothing Then
            Exit Sub
        End If

        Dim Elements() As String
        Dim tmpPath As String
        Try
            Elements = Split(LastFullPathRequestNode.FullPath, "\")
            ' Only the root gives upper bound 0; a domain node is accepted, so an object can be
            ' created directly in a domain's folder.
            If Elements.GetUpperBound(0) <= 0 Then
                MsgBox("Invalid location in the tree selected", MsgBoxStyle.Information, "Warning")
                Exit Sub
            End If

            'Need to push the name (app domain) of this selected node...
            Dim appName As String
            Elements = Split(LastFullPathRequestNode.FullPath, "\")
            appName = Elements(1)
            Dim fni As FolderNameInfo
            fni = New FolderNameInfo("")
            fni.Text = "Metadata Object"
            fni.HeaderText = "Enter Metadata Object name"
            fni.ShowDialog()
            If fni.Status = True Then
                tmpPath = fni.ReturnText
                fni.Dispose()
            Else
                fni.Dispose()
                Exit Sub
            End If

            m_SelectedItemPath = GetPathForSelectedNode(LastFullPathRequestNode)
            m_SelectedItem = tmpPath
            m_SelectedItemFullPath = m_SelectedItemPath & m_SelectedItem & ".xml"
            m_SendAndWait.UnHookEvents()
            Dim nMDV As MetaDataViewer
            nMDV = New MetaDataViewer(m_Connection, m_ServerWaitTime, m_SelectedItem, m_SelectedItemPath, m_SelectedItemFullPath, appName)
            nMDV.EditType = MetaDataViewer.EditTypes.NewMetaData
            nMDV.ShowDialog()
            m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
            ' Reselecting through the root makes TreeViewMgr_AfterSelect request the folder's
            ' objects again, even though the folder was already selected.
            SavedNodeLocation = LastFullPathRequestNode
            TreeViewMgr.SelectedNode = AppDomainsNode
            TreeViewMgr.SelectedNode = SavedNodeLocation

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After a Yes confirmation, asks the server to remove the selected object's XML file; the
    ''' FILEIO_FILEREMOVED reply refreshes the list.
    ''' </summary>
    Private Sub DeleteMetaData()
        If LastFullPathRequestNode Is Nothing Then
            Exit Sub
        End If

        Dim ConfigFile As CRConfigFile
        ConfigFile = New CRConfigFile()
        Dim NewServerWaitTime As Integer = ConfigFile.ConfigSettings.ServerTimeout
        ConfigFile.Cleanup()
        ConfigFile = Nothing


        Dim Elements() As String
        Dim Message As CRSimpleMessage
        Dim MsgObj As CRProcessCommand
        Dim appName As String
        Dim res As MsgBoxResult
        Try
            ' Only icon-0 items can be deleted. With nothing selected, SelectedItems(0) throws and
            ' the empty Catch makes the click do nothing.
            If ListViewMgr.SelectedItems(0).ImageIndex = 0 Then
                'We need to push the name (app domain) of this selected node...

                Elements = Split(LastFullPathRequestNode.FullPath, "\")
                appName = Elements(1)

                m_SelectedItemPath = GetPathForSelectedNode(LastFullPathRequestNode)
                m_SelectedItem = ListViewMgr.SelectedItems(0).Text
                m_SelectedItemFullPath = m_SelectedItemPath & m_SelectedItem & ".xml"
                ' The selected-item fields are overwritten even if the user answers No, so the
                ' properties reflect the last object the user acted on.
                res = MsgBox("Delete Metadata Object: " & m_SelectedItem & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Are you sure?")
                If res = MsgBoxResult.Yes Then
                    Message = New CRSimpleMessage("REMOVEFILE")
                    Message.UDF1 = m_SelectedItemFullPath
                    MsgObj = New CRProcessCommand("FILEIO_REMOVEFILE", CRProcessCommand.CRCommandState.CmdRequest)
                    m_SendAndWait.Reset(m_Connection, NewServerWaitTime)
                    MsgObj.ObjectToProcess = Message
                    m_SendAndWait.Send(MsgObj)
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Asks for a new name and asks the server to copy the selected object; the
    ''' PROCESSDUPLICATEFSMETADATA reply refreshes the list.
    ''' </summary>
    Private Sub DuplicateMetaData()
        If LastFullPathRequestNode Is Nothing Then
            Exit Sub
        End If

        Dim ConfigFile As CRConfigFile
        ConfigFile = New CRConfigFile()
        Dim NewServerWaitTime As Integer = ConfigFile.ConfigSettings.ServerTimeout
        ConfigFile.Cleanup()
        ConfigFile = Nothing

        Dim Elements() As String
        Dim NewMetaData As CRSimpleMessage
        Dim MsgObj As CRProcessCommand
        Dim appName As String
        Dim tmpName As String
        Try
            If ListViewMgr.SelectedItems(0).ImageIndex = 0 Then
                'We need to push the name (app domain) of this selected node...

                Elements = Split(LastFullPathRequestNode.FullPath, "\")
                appName = Elements(1)

                m_SelectedItemPath = GetPathForSelectedNode(LastFullPathRequestNode)
                m_SelectedItem = ListViewMgr.SelectedItems(0).Text
                m_SelectedItemFullPath = m_SelectedItemPath & m_SelectedItem & ".xml"
                Dim fni As New FolderNameInfo("")
                fni.Text = "Metadata Object"
                fni.HeaderText = "Enter New Metadata Object name"
                fni.ShowDialog()
                If fni.Status = True Then
                    tmpName = fni.ReturnText
                    fni.Dispose()
                Else
                    fni.Dispose()
                    Exit Sub
                End If
                ' The message text is the source name, UDF1 the folder path, UDF2 the source file
                ' path, UDF3 the domain and UDF4 the new name.
                NewMetaData = New CRSimpleMessage(m_SelectedItem)
                NewMetaData.UDF1 = m_SelectedItemPath
                NewMetaData.UDF2 = m_SelectedItemFullPath
                NewMetaData.UDF3 = appName
                NewMetaData.UDF4 = tmpName
                MsgObj = New CRProcessCommand("ADMIN_DUPLICATEFSMETADATA", CRProcessCommand.CRCommandState.CmdRequest)
                m_SendAndWait.Reset(m_Connection, NewServerWaitTime)
                MsgObj.ObjectToProcess = NewMetaData
                m_SendAndWait.Send(MsgObj)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Follows the same flow as ImportFromDBButton, but takes the tables from SelectODBCInfo opened
    ''' for "MSSQL" and always sends the OLEDB import command.
    ''' </summary>
    Private Sub mnuImportMSSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImportMSSQL.Click
        Dim sMsgObj As CRProcessCommand
        Dim sImportFromDBMsgContent As CRImportTableMetaDataList

        Dim newConnectionString As String
        Dim Success As Boolean
        Dim MSSQLInfo As SelectODBCInfo
        Dim oUserSelected As ArrayList
        Dim Elements() As String
        Dim PathToSaveAt As String = GetPathForSelectedNode(LastFullPathRequestNode)
        If PathToSaveAt = "" Then
            MsgBox("Invalid location selected. Please select a valid location to save the " & _
                "metadata to by selecting a folder below an Application Domain in the Tree", MsgBoxStyle.Information, "Warning")
        Else
            MSSQLInfo = New SelectODBCInfo(m_Connection, m_ServerWaitTime, "MSSQL")

            MSSQLInfo.ShowDialog()
            Success = MSSQLInfo.UserAction
            If Success = False Then
                MSSQLInfo = Nothing
                Exit Sub
            End If

            If Success = True Then
                oUserSelected = MSSQLInfo.SelectedItems
                newConnectionString = MSSQLInfo.ConnectString

                SetupProgressHost()

                sImportFromDBMsgContent = New CRImportTableMetaDataList()
                sImportFromDBMsgContent.ConnString = newConnectionString
                ' DataType is fixed to "OLEDB" here, whatever SelectODBCInfo chose.
                sImportFromDBMsgContent.DataType = "OLEDB"
                sImportFromDBMsgContent.TableList = oUserSelected
                sImportFromDBMsgContent.SaveToPath = PathToSaveAt
                sImportFromDBMsgContent.UseFullCanonicalNaming = MSSQLInfo.UseFullyDefinedNaming
                MSSQLInfo = Nothing
                Elements = Split(LastFullPathRequestNode.FullPath, "\")
                sImportFromDBMsgContent.AppDomainName = Elements(1)

                sMsgObj = New CRProcessCommand("ADMIN_IMPORTOLEDBTABLES", CRProcessCommand.CRCommandState.CmdRequest)
                sMsgObj.ObjectToProcess = sImportFromDBMsgContent
                m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
                RemoveHandler m_Connection.DataReceived, AddressOf ServerResponse
                RemoveHandler m_Connection.ConnectionClosed, AddressOf ServerConnectionClosed
                AddHandler m_Connection.DataReceived, AddressOf ServerResponse
                AddHandler m_Connection.ConnectionClosed, AddressOf ServerConnectionClosed
                m_SendAndWait.Send(sMsgObj)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends a text file structure as a new metadata object in the current folder; the result comes
    ''' back as PROCESSSAVEMETADATASTATUS. The file path only supplies names, not the save location.
    ''' </summary>
    Private Sub SaveMetaData(ByVal tmpFs As CRFileStructure, ByVal FilePath As String)
        Dim SubmitObj As CRProcessCommand
        Dim ThisMetaData As CRFileStructureMetaData
        Dim AppDomain As String
        Dim Elements() As String
        Dim ThePath As String
        Try
            ThePath = GetPathForSelectedNode(LastFullPathRequestNode)
            If ThePath = "" Then
                'validation error condition
                Exit Sub
            End If
            Elements = Split(LastFullPathRequestNode.FullPath, "\")
            AppDomain = Elements(1)
            SubmitObj = New CRProcessCommand("ADMIN_SAVEFSMETADATA", CRProcessCommand.CRCommandState.CmdRequest)
            ThisMetaData = New CRFileStructureMetaData
            ' For "D:\In\orders.txt" the Name and Tablename become "orders" and the DSN
            ' "orders.txt".
            ThisMetaData.Name = ExtractFileNameNoExt(FilePath)
            ThisMetaData.ApplicationDomain = AppDomain
            ThisMetaData.Catalog = ""
            ThisMetaData.Schema = ""
            ThisMetaData.Tablename = ExtractFileNameNoExt(FilePath)
            ThisMetaData.CreatedOn = Now
            ThisMetaData.DSN = ExtractFileName(FilePath)
            ThisMetaData.DataType = "Text"
            ' The object is stored in the selected tree folder, not in the folder the text file
            ' came from.
            ThisMetaData.FilePath = ThePath
            ThisMetaData.SetFileStructureCollection(tmpFs)
            ThisMetaData.BuildFsArray()
            SubmitObj.ObjectToProcess = ThisMetaData
            m_SendAndWait.Send(SubmitObj)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Returns everything up to and including the last backslash, for example "D:\In\" for
    ''' "D:\In\orders.txt"; Nothing gives "\".
    ''' </summary>
    Public Function ExtractPath(ByVal FullJobPathAndName As String) As String
        If FullJobPathAndName Is Nothing Then Return "\"
        Dim str As String = FullJobPathAndName
        Dim i As Integer
        Dim sReturn As String
        Dim lastSlash As Integer
        For i = str.Length - 1 To 0 Step -1
            If str.Chars(i) = "\" Then
                lastSlash = i
                Exit For
            End If
        Next
        sReturn = str.Substring(0, lastSlash + 1)

        Return sReturn

    End Function

    ''' <summary>
    ''' Returns the text after the last backslash, for example "orders.txt" for "D:\In\orders.txt".
    ''' Nothing or "" gives "", and so does any exception.
    ''' </summary>
    Public Function ExtractFileName(ByVal FullPathAndName As String) As String
        If FullPathAndName Is Nothing Then Return ""
        If FullPathAndName Is "" Then Return ""
        Dim sReturn As String
        Dim i As Integer
        Dim lastSlash As Integer
        Try
            Dim dotIndex As String = InStr(FullPathAndName, ".")
            sReturn = FullPathAndName
            For i = sReturn.Length - 1 To 0 Step -1
                If sReturn.Chars(i) = "\" Then
                    lastSlash = i
                    Exit For
                End If
            Next
            sReturn = FullPathAndName.Substring(lastSlash + 1)
        Catch ex As Exception
            sReturn = ""
        Finally

        End Try

        Return sReturn

    End Function

    ''' <summary>
    ''' Returns the text between the last "\" and the last ".". Example: for "D:\Meta\Orders.xml",
    ''' InStrRev gives 15 and lastSlash is 7, so Substring(8, 6) is "Orders". With no dot the length is
    ''' negative, Substring throws and "" is returned.
    ''' </summary>
    Public Function ExtractFileNameNoExt(ByVal FullPathAndName As String) As String
        If FullPathAndName Is Nothing Then Return ""
        If FullPathAndName Is "" Then Return ""
        Dim sReturn As String
        Dim i As Integer
        Dim lastSlash As Integer
        Try
            Dim dotIndex As String = InStrRev(FullPathAndName, ".")
            sReturn = FullPathAndName
            For i = sReturn.Length - 1 To 0 Step -1
                If sReturn.Chars(i) = "\" Then
                    lastSlash = i
                    Exit For
                End If
            Next
            sReturn = FullPathAndName.Substring(lastSlash + 1, dotIndex - 1 - (lastSlash + 1))
        Catch ex As Exception
            sReturn = ""
        Finally

        End Try

        Return sReturn

    End Function

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Help.ShowHelp needs a parent control, so a form made on the first click, reused and
            ' disposed when this window closes, serves as one. Any failure opening help is ignored.
            If m_HelpForm Is Nothing Then m_HelpForm = New Form
            m_HelpForm.CreateControl()
            m_HelpForm.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            Help.ShowHelp(m_HelpForm, ThePath & "VISHelp.chm", HelpNavigator.Topic, "Metadata_Manager.htm")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deferring Close with BeginInvoke lets the click handler return before the form starts
    ''' closing.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        m_SomethingSelected = False
        Me.BeginInvoke(New MethodInvoker(AddressOf CloseMetaDataWindow))
    End Sub

    ''' <summary>
    ''' Records the selected icon-0 object in the fields read by SelectedItem, SelectedItemPath,
    ''' SelectedItemFullPath and SomethingSelected, then closes the form. With nothing selected the
    ''' click does nothing.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        If LastFullPathRequestNode Is Nothing Then
            Exit Sub
        End If

        Dim Elements() As String
        Dim appName As String
        Try
            If ListViewMgr.SelectedItems(0).ImageIndex = 0 Then
                Elements = Split(LastFullPathRequestNode.FullPath, "\")
                appName = Elements(1)
                m_SelectedItemPath = GetPathForSelectedNode(LastFullPathRequestNode)
                m_SelectedItem = ListViewMgr.SelectedItems(0).Text
                m_SelectedItemFullPath = m_SelectedItemPath & m_SelectedItem & ".xml"
                m_SomethingSelected = True
                Me.BeginInvoke(New MethodInvoker(AddressOf CloseMetaDataWindow))
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs through BeginInvoke from the Close and Select buttons; an error while closing is shown
    ''' instead of being thrown.
    ''' </summary>
    Private Sub CloseMetaDataWindow()
        Try
            Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub
End Class
End Namespace
