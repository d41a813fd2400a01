' Lets the user browse a server's drives, folders and, optionally, files in a tree and pick one
' path, loading each folder's contents from the server only when it is first expanded. Every
' unloaded folder node holds one child with empty text as a placeholder. Expanding such a node
' removes the placeholder, remembers the node and sends a SENDDIRECTORYINFO request through a
' CRSendAndWait object, whose response, timeout and closed events come back to this form. The
' reply fills the remembered node, and the first reply also fills the drive combo, which may
' rebuild the tree for another drive. After Close, Status and SelectedPath carry the outcome.
Namespace AldaZo
Public Class ServerFileDialog

    ''' <summary>
    ''' The connection is kept for later Reset calls and shared with the wait object. Files are
    ''' shown unless the caller sets ShowFiles to False before the form loads.
    ''' </summary>
    Public Sub New(ByRef conn As PelreTo.PririRia.SmartConnection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ptrConn = conn
        ' The wait object starts with 30 as its wait time; every later Reset uses
        ' m_ServerWaitTime, which is read from the config file at load.
        m_SendAndWait = New PelreTo.PririRia.CRSendAndWait(ptrConn, 30)
        m_ShowFiles = True

    End Sub

    Private ptrConn As PelreTo.PririRia.SmartConnection
    ''' <summary>
    ''' Every reply, timeout and server error is applied to this node, so it must be the node whose
    ''' listing was requested last.
    ''' </summary>
    Private LastFullPathRequestNode As System.Windows.Forms.TreeNode
    Private DirInfo As PelreTo.PririRia.CRServerDirectoryInfo
    Private m_SelectedPath As String
    ''' <summary>
    ''' False until the first programmatic combo selection has been absorbed by
    ''' cboDrives_SelectedIndexChanged; True afterwards.
    ''' </summary>
    Private m_LoadedDrives As Boolean
    Private m_SendAndWait As PelreTo.PririRia.CRSendAndWait
    Private m_ShowFiles As Boolean
    Private m_ServerWaitTime As Int32
    Private HelpPath As String
    ''' <summary>
    ''' True only after FileSelected accepts a selection; a cancel or any other close leaves it
    ''' False.
    ''' </summary>
    Private m_Status As Boolean
    ''' <summary>
    ''' True from the moment a listing is requested until its reply or timeout arrives; BeforeExpand
    ''' uses it to refuse a second request.
    ''' </summary>
    Private m_ListingAsked As Boolean

    ' Initial load of the form.
    Private Sub ServerFileDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim nTimeOut As Int32 = 30
        Dim iniNode As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode
        Dim AppConfig As BradaVex.CR.CRConfigFile

        Try
            m_Status = False
            HelpPath = System.AppDomain.CurrentDomain.BaseDirectory()
            If CStr(HelpPath.Chars(HelpPath.Length - 1)) <> "\" Then
                HelpPath = HelpPath & "\"
            End If
            HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"
            AppConfig = New BradaVex.CR.CRConfigFile
            ' A configured timeout below 30 is replaced by 600, so 0 or 10 becomes 600 while 45
            ' stays 45.
            nTimeOut = AppConfig.ConfigSettings.ServerTimeout
            AppConfig.Cleanup()
            AppConfig = Nothing
            If nTimeOut < 30 Then
                nTimeOut = 600
            End If
            m_ServerWaitTime = nTimeOut
            ' The handlers are added at load and removed in ServerFileDialog_Closing.
            AddHandler m_SendAndWait.ServerResponse, AddressOf ServerFileDialog_DataReceived
            AddHandler m_SendAndWait.ServerTimeout, AddressOf ServerFileDialog_TimedOut
            AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
            TreeView1.Nodes.Clear()

            m_LoadedDrives = False

            ' The tree always starts at "C:" before the server's drives are known. Expanding it
            ' runs BeforeExpand at once, which sends the first request; the drive list arrives
            ' with that reply.
            iniNode.ImageIndex = 0
            iniNode.SelectedImageIndex = 0
            iniNode.Text = "C:"
            TreeView1.Nodes.Add(iniNode)
            iniNode.Nodes.Add("")
            TreeView1.Nodes(0).Expand()

        Catch ex As Exception
            MsgBox("Cannot create initial node:" + ex.Message, MsgBoxStyle.OkOnly)
        End Try

    End Sub

    Public Property SelectedPath() As String
        Get
            Return m_SelectedPath
        End Get
        Set(ByVal Value As String)
            m_SelectedPath = Value
        End Set
    End Property

    Public Property ShowFiles() As Boolean
        Get
            Return m_ShowFiles
        End Get
        Set(ByVal Value As Boolean)
            m_ShowFiles = Value
        End Set
    End Property

    Public Property HeaderText() As String
        Get
            Return lblHeaderText.Text
        End Get
        Set(ByVal Value As String)
            lblHeaderText.Text = Value
        End Set
    End Property

    Public Property HeaderDesc() As String
        Get
            Return lblHeaderDesc.Text
        End Get
        Set(ByVal Value As String)
            lblHeaderDesc.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Callers should read this before SelectedPath, because a cancel also writes a value there.
    ''' </summary>
    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Private Sub ServerFileDialog_TimedOut()
        Try

            ' The request is dropped, so the node would otherwise stay empty and never ask again.
            Me.Cursor = Cursors.Default
            m_ListingAsked = False
            MsgBox("Timed out waiting for Server")
            ' The placeholder comes back so the folder can ask again on its next expand.
            LastFullPathRequestNode.Nodes.Add("")
            ' Re-arms the wait object so later requests get a fresh timeout.
            m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only informs the user; the dialog stays open.
    ''' </summary>
    Public Sub ServerConnectionClosed()
        Try
            Me.Cursor = Cursors.Default
            MsgBox("Server Connection Closed!")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only CRProcessCommand data is handled; any other object or command text is ignored, apart
    ''' from clearing the pending flag.
    ''' </summary>
    Private Sub ServerFileDialog_DataReceived(ByVal data As Object)
        Dim pCmd As PelreTo.PririRia.CRProcessCommand
        ' The reply ends the wait, whatever it holds.
        m_ListingAsked = False
        Try
            If TypeOf data Is PelreTo.PririRia.CRProcessCommand Then
                pCmd = CType(data, PelreTo.PririRia.CRProcessCommand)
                Select Case pCmd.Command
                    Case "PROCESSDIRECTORYINFO"
                        ProcessDirectoryInfo(pCmd.ObjectToProcess)
                    Case "PROCESSSERVERERROR"
                        Me.Cursor = Cursors.Default
                        ' As with a timeout, the placeholder is restored so the folder can be
                        ' requested again.
                        LastFullPathRequestNode.Nodes.Add("")
                        BuildServerErrorMessage(pCmd.ObjectToProcess)
                End Select
            End If
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    Private Sub ProcessDirectoryInfo(ByVal obj As Object)
        Try

            Dim sDrive As String
            Try
                DirInfo = CType(obj, PelreTo.PririRia.CRServerDirectoryInfo)
                ' Both lists being Nothing means the path could not be listed, for example a drive
                ' with no media.
                If DirInfo.ServerDirectories Is Nothing And DirInfo.ServerFiles Is Nothing Then
                    Me.Cursor = Cursors.Default
                    LastFullPathRequestNode.Nodes.Add("")
                    ' A server without "C:\" (a Linux server has "/") finds nothing for the first
                    ' request; the tree then moves to its first drive below.
                    If m_LoadedDrives OrElse Array.IndexOf(DirInfo.ServerDrives, "C:\") >= 0 Then MsgBox("Drive is not ready")
                Else
                    ' The listing is appended under the requested node. Expanding it re-enters
                    ' BeforeExpand, which now finds real children and sets the expanded image.
                    EnumerateDirs(DirInfo)
                    LastFullPathRequestNode.Expand()
                End If

                ' Reset comes before the combo is filled: a rebuilt tree sends its own request.
                m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)

                ' The combo is filled from the first reply. Selecting "C:\" raises
                ' SelectedIndexChanged, which sets m_LoadedDrives instead of rebuilding the tree.
                ' Without "C:\" the first drive is selected and the tree is rebuilt for it.
                If Not m_LoadedDrives Then
                    cboDrives.Items.Clear()
                    For Each sDrive In DirInfo.ServerDrives
                        cboDrives.Items.Add(sDrive)
                    Next sDrive
                    m_LoadedDrives = Not cboDrives.Items.Contains("C:\")
                    ' For drives {"D:\", "C:\"} the index is 1; for {"/"} IndexOf gives -1 and
                    ' Math.Max turns it into 0.
                    cboDrives.SelectedIndex = Math.Max(cboDrives.Items.IndexOf("C:\"), 0)
                End If

                ' The listing is used only while its reply is handled and is not kept.
                DirInfo = Nothing

                Me.Cursor = Cursors.Default

            Catch ex As Exception

                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

            End Try
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
        Handles TreeView1.BeforeExpand

        ' File nodes (image 2) never have children to load.
        If e.Node.ImageIndex = 2 Then
            Exit Sub
        End If

        Try
            ' Only a node still holding just its placeholder goes to the server; a folder loaded
            ' before expands from the nodes it already has.
            If e.Node.GetNodeCount(False) = 1 And e.Node.Nodes.Item(0).Text = "" Then
                ' The reply is added under whichever node was requested last, so while a folder
                ' of the tree waits for its reply another folder stays closed with its placeholder.
                If m_ListingAsked AndAlso LastFullPathRequestNode.TreeView IsNot Nothing Then
                    e.Cancel = True
                    Exit Sub
                End If
                ' The placeholder is removed before the request, so the node is empty until the
                ' reply; the timeout and error paths put it back.
                e.Node.Nodes.Item(0).Remove()
                LastFullPathRequestNode = e.Node
                m_ListingAsked = True
                Me.Cursor = Cursors.WaitCursor
                DirInfo = Nothing
                RequestDirectoryInfo(e.Node.FullPath)
            End If
        Catch ex As Exception
            MsgBox("Unable to expand node for " & e.Node.FullPath & ":" & ex.ToString())
        End Try
        ' Right after a request the node is empty, so it keeps image 0 here; the expanded image is
        ' set when the reply's Expand call comes back through this handler.
        If e.Node.GetNodeCount(False) > 0 Then
            e.Node.ImageIndex = 1
            e.Node.SelectedImageIndex = 1
        End If

    End Sub

    ''' <summary>
    ''' Folders get a placeholder child so they can be loaded on their own expand; files are leaves
    ''' with image 2 and no placeholder, so they never send a request. Folders are added before
    ''' files.
    ''' </summary>
    Private Sub EnumerateDirs(ByVal dirs As PelreTo.PririRia.CRServerDirectoryInfo)
        Dim dir As System.IO.DirectoryInfo
        Dim file As System.IO.FileInfo

        Try
            For Each dir In dirs.ServerDirectories
                Dim ddir As New System.Windows.Forms.TreeNode
                ddir.Text = dir.Name
                ddir.ImageIndex = 0
                ddir.SelectedImageIndex = 0
                LastFullPathRequestNode.Nodes.Add(ddir)
                ddir.Nodes.Add("")
            Next
        Catch ex As Exception
            MsgBox("Unable to enumerate subfolders of " & LastFullPathRequestNode.FullPath & ":" & ex.ToString())
        End Try

        ' With ShowFiles off only folders appear, and any folder can be chosen.
        If m_ShowFiles Then
            Try
                For Each file In dirs.ServerFiles
                    Dim ddir As New System.Windows.Forms.TreeNode
                    ddir.Text = file.Name
                    ddir.ImageIndex = 2
                    ddir.SelectedImageIndex = 2
                    LastFullPathRequestNode.Nodes.Add(ddir)
                Next
            Catch ex As Exception
                MsgBox("Unable to enumerate files in " & LastFullPathRequestNode.FullPath & ":" & ex.ToString())
            End Try
        End If

    End Sub

    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
            Handles TreeView1.BeforeCollapse

        Try
            ' Children are kept when a node collapses, so expanding it again does not query the
            ' server.
            e.Node.ImageIndex = 0
            e.Node.SelectedImageIndex = 0
        Catch
        End Try

    End Sub

    Private Sub RequestDirectoryInfo(ByVal sFullPath As String)
        Dim pCmd As New PelreTo.PririRia.CRProcessCommand("SENDDIRECTORYINFO", PelreTo.PririRia.CRProcessCommand.CRCommandState.Normal)
        ' The trailing separator turns a node path such as "D:\Data" into "D:\Data\" and a root
        ' "D:" into "D:\"; under a Linux server's root "/" the node path "//home" becomes "/home/".
        Dim pObj As New PelreTo.PririRia.CRSimpleMessage((sFullPath & TreeView1.PathSeparator).Replace("//", "/"))
        ' After ServerFileDialog_Closing has cleared the wait object, nothing is sent.
        If Not (m_SendAndWait Is Nothing) Then
            pCmd.ObjectToProcess = pObj
            ' Each send re-arms the timeout with the configured wait time.
            m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
            m_SendAndWait.Send(pCmd)
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        FileSelected()
    End Sub

    Private Sub FileSelected()
        Dim sel As System.Windows.Forms.TreeNode = TreeView1.SelectedNode

        ' In file mode a selected folder is rejected; with no selection the check falls through to
        ' the null test below.
        If m_ShowFiles Then
            If sel IsNot Nothing AndAlso sel.ImageIndex <> 2 Then
                MsgBox("You must select a file, not just a path...", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If

        If sel Is Nothing Then
            MsgBox("You must select a path...", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If sel.FullPath Is Nothing Then
            MsgBox("You must select a path...", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If sel.FullPath.Trim = "" Then
            MsgBox("You must select a path...", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' FullPath joins node texts with PathSeparator, so "D:\Data\a.txt" stays as it is and
        ' "//home/a.txt" becomes "/home/a.txt".
        m_SelectedPath = sel.FullPath.Replace("//", "/")
        m_Status = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' "CANCEL" is written as the path, and only Status tells it apart from a real selection.
        m_SelectedPath = "CANCEL"
        m_Status = False
        Me.Close()
    End Sub

    Private Sub cboDrives_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDrives.SelectedIndexChanged
        Dim iniNode As New System.Windows.Forms.TreeNode
        ' The first change event comes from the programmatic selection above, and the tree already
        ' shows C:, so the rebuild is skipped (on a server without "C:\" the flag is already set).
        If Not m_LoadedDrives Then
            m_LoadedDrives = True
            Exit Sub
        End If
        ' Clearing the tree also detaches LastFullPathRequestNode, so the BeforeExpand guard lets
        ' the new root send a request even if a reply for the old tree is still pending.
        TreeView1.Nodes.Clear()
        Try
            iniNode.ImageIndex = 0
            iniNode.SelectedImageIndex = 0
            ' Keeps the drive letter and colon only, e.g. "D:\" becomes "D:". Child paths then
            ' join with "\" to give "D:\Data". A Linux server's drive ("/") stays whole and joins
            ' with "/".
            Dim sDrive As String = cboDrives.Items(cboDrives.SelectedIndex)
            TreeView1.PathSeparator = If(sDrive.StartsWith("/"), "/", "\")
            iniNode.Text = If(sDrive.StartsWith("/"), sDrive, sDrive.Substring(0, 2))
            TreeView1.Nodes.Add(iniNode)
            iniNode.Nodes.Add("")
            ' Expanding the new root sends the request that lists the chosen drive.
            TreeView1.Nodes(0).Expand()

        Catch ex As Exception
            MsgBox("Cannot create initial node:" + ex.ToString())
        End Try

    End Sub


    Private Sub ServerFileDialog_Closing( _
            ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs) _
            Handles MyBase.Closing
        Try
            ' Any exception while unhooking is swallowed, and the field is cleared in every case
            ' so RequestDirectoryInfo sends nothing more.
            m_SendAndWait.UnHookEvents()
            RemoveHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
        Catch
        Finally
            m_SendAndWait = Nothing
        End Try
    End Sub

    Private Sub TreeView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        If Not TreeView1 Is Nothing Then
            If Not TreeView1.SelectedNode Is Nothing Then
                Dim sel As System.Windows.Forms.TreeNode = TreeView1.SelectedNode
                ' Double-click confirms only in file mode and only on a file node; on a folder the
                ' TreeView's own expand and collapse behaviour applies.
                If m_ShowFiles Then
                    If sel.ImageIndex = 2 Then
                        FileSelected()
                    End If
                End If
            End If
        End If
    End Sub
End Class
End Namespace
