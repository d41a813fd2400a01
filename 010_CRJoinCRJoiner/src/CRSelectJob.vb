' Shows a dialog for choosing where a job design is saved on a server: it fetches the application
' domains, then lets the user browse the chosen domain's folders as a tree whose contents are
' asked from the server one folder at a time. All server traffic goes through one CRSendAndWait,
' whose response, timeout and closed events are attached on load and detached on close, and
' replies are routed by command name. Folders carry an empty-text placeholder child so they show
' an expand sign, and expanding swaps it for a server listing. OK validates the inputs and stores
' the path, name, domain and wait choice for callers to read with Status.
Option Strict On
Option Explicit On 

Imports System.Data.SqlClient
Imports System.IO
Imports System.Math
Imports System.Xml
Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports CRJoin.CRJoinerUtilities

Public Class CRSelectJob
    ''' <summary>
    ''' Shared by every instance as the owner window for the help viewer, and recreated only when
    ''' missing or disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As System.Windows.Forms.Form

    Enum WaitTypes
        Wait
        NoWait
    End Enum
    Enum ServerFileDialogTypes
        Open
        Save
        SaveAs
    End Enum

    ''' <summary>
    ''' The first CRSendAndWait is built with a wait of 30, so the domain-list request sent on load
    ''' uses that value, while every later Reset uses WaitTime.
    ''' </summary>
    Public Sub New(ByVal conn As SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ptrConn = conn
        Me.m_ServerWaitTime = WaitTime
        m_SendAndWait = New CRSendAndWait(ptrConn, 30)
        m_ShowFiles = True
        m_DialogType = ServerFileDialogTypes.Open
    End Sub

    Private ptrConn As SmartConnection
    ''' <summary>
    ''' The folder node whose listing is outstanding; EnumerateDirs adds the reply's entries under
    ''' it, and the timeout handler restores its placeholder.
    ''' </summary>
    Private LastFullPathRequestNode As TreeNode
    Private DirInfo As CRServerDirectoryInfo
    Private m_SelectedPath As String
    Private m_SelectedDesignName As String
    Private m_SelectedAppDomain As String
    Private m_SelectedAppDomainPath As String
    Private m_SendAndWait As CRSendAndWait
    Private m_ShowFiles As Boolean
    Private m_DialogType As ServerFileDialogTypes
    ''' <summary>
    ''' Root file path of the selected application domain, always kept ending in a backslash so
    ''' names can be appended directly.
    ''' </summary>
    Private ADPath As String
    ''' <summary>
    ''' False unless OK passes all validation, so closing the form any other way reports no
    ''' selection.
    ''' </summary>
    Private m_Status As Boolean
    Private m_ServerWaitTime As Integer

    Private m_WaitType As WaitTypes
    ''' <summary>
    ''' True from the moment a folder listing is requested until its reply, an error, a timeout or a
    ''' closed connection, so that only one folder request is outstanding at a time.
    ''' </summary>
    Private m_DirRequestPending As Boolean

    Private ProcessDirParent As TreeNode
    Private ProcessDirWork As TreeNode
    ''' <summary>
    ''' Filled in the same order as the combo box items, so a combo index is also an index into this
    ''' array.
    ''' </summary>
    Public AppDomains() As CRApplicationDomain

    Private Sub ServerFileOpenSave_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        m_Status = False

        ' HelpPath gets a trailing backslash here because btnHelp_Click also appends the help file
        ' name to it.
        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
        If HelpPath.Chars(HelpPath.Length - 1) <> "\"c Then
            HelpPath += "\"
        End If
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        ' These handlers are removed again in ServerFileOpenSave_Closed, and the wait cursor stays
        ' until a reply, timeout or closed event resets it.
        AddHandler m_SendAndWait.ServerResponse, AddressOf ServerFileDialog_DataReceived
        AddHandler m_SendAndWait.ServerTimeout, AddressOf ServerFileDialog_TimedOut
        AddHandler m_SendAndWait.ServerClosed, AddressOf Me.ServerConnectionClosed
        Dim pc As New CRProcessCommand("ADMIN_REQUESTAPPDOMAINLIST", CRProcessCommand.CRCommandState.SoltaRix2ServerRequest)
        pc.ObjectToProcess = Nothing
        m_SendAndWait.Send(pc)
        Cursor = Cursors.WaitCursor

    End Sub

    Public ReadOnly Property WaitType() As WaitTypes
        Get
            WaitType = m_WaitType
        End Get
    End Property
    Public Property SelectedPath() As String
        Get
            SelectedPath = m_SelectedPath
        End Get
        Set(ByVal Value As String)
            m_SelectedPath = Value
        End Set
    End Property

    Public Property SelectedDesignName() As String
        Get
            SelectedDesignName = m_SelectedDesignName
        End Get
        Set(ByVal Value As String)
            m_SelectedDesignName = Value
        End Set
    End Property

    Public Property SelectedAppDomain() As String
        Get
            SelectedAppDomain = m_SelectedAppDomain
        End Get
        Set(ByVal Value As String)
            m_SelectedAppDomain = Value
        End Set
    End Property

    Public Property SelectedAppDomainPath() As String
        Get
            SelectedAppDomainPath = m_SelectedAppDomainPath
        End Get
        Set(ByVal Value As String)
            m_SelectedAppDomainPath = Value
        End Set
    End Property

    Public Property ShowFiles() As Boolean
        Get
            ShowFiles = m_ShowFiles
        End Get
        Set(ByVal Value As Boolean)
            m_ShowFiles = Value
        End Set
    End Property

    Public ReadOnly Property Status() As Boolean
        Get
            Status = m_Status
        End Get
    End Property

    Public Property DialogType() As ServerFileDialogTypes
        Get
            DialogType = m_DialogType
        End Get
        Set(ByVal Value As ServerFileDialogTypes)
            m_DialogType = Value
        End Set
    End Property


    ''' <summary>
    ''' On timeout, a folder that received no children gets its placeholder back and is collapsed,
    ''' so the user can expand it again to retry; the sender is then re-armed with the configured
    ''' wait.
    ''' </summary>
    Private Sub ServerFileDialog_TimedOut()

        Me.Cursor = Cursors.Default
        If m_DirRequestPending AndAlso LastFullPathRequestNode.GetNodeCount(False) = 0 Then
            LastFullPathRequestNode.Nodes.Add("")
            LastFullPathRequestNode.Collapse()
        End If
        m_DirRequestPending = False
        MsgBox("Timed out waiting for Server")
        m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)

    End Sub

    Public Sub ServerConnectionClosed()
        Me.Cursor = Cursors.Default
        m_DirRequestPending = False
        MsgBox("Server Connection Closed!")

    End Sub

    ''' <summary>
    ''' Dispatches replies by command name; objects that are not CRProcessCommand and commands not
    ''' listed are ignored. A server error also clears the pending flag, so that another folder can
    ''' be requested.
    ''' </summary>
    Private Sub ServerFileDialog_DataReceived(ByVal data As Object)

        If TypeOf (data) Is CRProcessCommand Then
            With CType(data, CRProcessCommand)
                Select Case .Command
                    Case "ADMIN_PROCESSAPPDOMAINLIST"
                        ProcessAppDomainList(.ObjectToProcess)
                    Case "PROCESSDIRECTORYINFO"
                        ProcessDirectoryInfo(.ObjectToProcess)
                    Case "FILEIO_DIRECTORYCREATED"
                        ProcessDirectoryCreation(.ObjectToProcess)
                    Case "PROCESSSERVERERROR"
                        Me.Cursor = Cursors.Default
                        m_DirRequestPending = False
                        BuildServerErrorMessage(.ObjectToProcess)
                End Select
            End With

        End If

    End Sub

    ''' <summary>
    ''' Shows one message box with the error fields, one per line; Str puts a leading space before a
    ''' non-negative code. Objects of any other type produce no message.
    ''' </summary>
    Public Sub BuildServerErrorMessage(ByVal obj As Object)
        Dim sCR As String = vbCrLf
        Dim sMessage As String = ""

        If TypeOf (obj) Is CRServerError Then
            With CType(obj, CRServerError)
                sMessage &= "Error Code: " & Str(.ErrorCode) & sCR
                sMessage &= "Error Message: " & .ErrorMessage & sCR
                sMessage &= "From Server Function: " & .FromServerFunction & sCR
                sMessage &= "Attempting: " & .AttemptingWhat & sCR
                sMessage &= "Other Info: " & .OtherInfo & sCR
                MsgBox(sMessage, MsgBoxStyle.Critical, "Error occurred")
                Exit Sub
            End With
        End If


    End Sub


    ''' <summary>
    ''' The first domain is selected only when the array has entries, and that selection builds the
    ''' tree.
    ''' </summary>
    Private Sub ProcessAppDomainList(ByVal obj As Object)

        Cursor = Cursors.Default

        If TypeOf (obj) Is CRApplicationDomain() Then

            AppDomains = CType(obj, CRApplicationDomain())
            cboAppDomain.Items.Clear()

            Dim ad As CRApplicationDomain
            For Each ad In AppDomains
                cboAppDomain.Items.Add(ad.m_ApplicationDomainName)
            Next
            If cboAppDomain.Items.Count > 0 Then
                ' Setting the index raises cboAppDomain_SelectedIndexChanged, which builds the
                ' tree for the first domain, so nothing more is needed here.
                cboAppDomain.SelectedIndex = 0
                Exit Sub
            End If

            'Now set up the tree view 
            TreeView1.Nodes.Clear()
            ' Reached only when the domain array has no entries.
            Dim tn As New TreeNode
            Try
                tn.ImageIndex = 0
                tn.SelectedImageIndex = 0


                ADPath = AppDomains(0).m_FilePath
                If ADPath.Chars(ADPath.Length - 1) <> "\"c Then
                    ADPath &= "\"
                End If
                tn.Text = "Jobs"
                TreeView1.Nodes.Add(tn)
                tn.Nodes.Add("")
                TreeView1.Nodes(0).Expand()    'expand one level
            Catch ex As Exception
                MsgBox("Cannot create initial node:" & ex.ToString)
            End Try


        End If

    End Sub

    ''' <summary>
    ''' Both lists being Nothing is treated as a failed listing; otherwise the entries go under
    ''' LastFullPathRequestNode. Either way the pending flag is cleared and the sender re-armed, so
    ''' the next folder can be requested.
    ''' </summary>
    Private Sub ProcessDirectoryInfo(ByVal obj As Object)

        DirInfo = CType(obj, CRServerDirectoryInfo)


        If (IsNothing(DirInfo.ServerDirectories) And IsNothing(DirInfo.ServerFiles)) = True Then
            'server didn’t do a directory listing – probably because the drive wasn’t ready
            Me.Cursor = Cursors.Default
            MsgBox("Drive is not ready")   'Do not want to use ConnectionClosing subroutine because it closes everything in memory

            m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
        Else
            EnumerateDirs(DirInfo)

            ' The listing is added under the node the pending request was sent for; no other
            ' folder request is sent until it is answered.
            LastFullPathRequestNode.Expand()    'expand one level
        End If
        DirInfo = Nothing

        m_DirRequestPending = False
        m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' On an "OK" reply, a lone placeholder under ProcessDirParent is removed before ProcessDirWork
    ''' is added, so the parent does not keep an empty child next to the real one. Any other reply
    ''' text is shown as a warning, exceptions are reported, and the cursor is always restored.
    ''' </summary>
    Private Sub ProcessDirectoryCreation(ByVal obj As Object)

        Try

            Dim SimpMsg As CRSimpleMessage = CType(obj, CRSimpleMessage)
            If SimpMsg.Message = "OK" Then
                If ProcessDirParent.GetNodeCount(False) = 1 Then
                    If ProcessDirParent.Nodes(0).Text = "" Then
                        ProcessDirParent.Nodes(0).Remove()
                    End If
                End If

                ProcessDirParent.Expand()
                ProcessDirParent.Nodes.Add(ProcessDirWork)
            Else
                MsgBox(SimpMsg.Message, , "Warning")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub


    ''' <summary>
    ''' Builds the full path from the domain root, domain name, folder and design name. For example,
    ''' ADPath "D:\Apps\", domain "Sales", folder "Jobs\Weekly\" and name "Report1" give
    ''' "D:\Apps\Sales\Jobs\Weekly\Report1.xml". Any failed check leaves Status False and the form
    ''' open.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click


        Dim i As Short
        Dim ValidDesignName As Boolean = True
        Dim sPath As String = ADPath & cboAppDomain.Text
        If sPath.Chars(sPath.Length - 1) <> "\"c Then
            sPath &= "\"
        End If

        If (txtFolderPath.Text.Trim = "") Then
            MsgBox("Please select a folder location", MsgBoxStyle.Information, "Warning")
            m_Status = False
            Exit Sub
        Else
            sPath &= txtFolderPath.Text.Trim
            If sPath.Chars(sPath.Length - 1) <> "\"c Then
                sPath &= "\"
            End If
        End If

        If (txtDesignName.Text Is Nothing) Then
            MsgBox("Please enter a design name", MsgBoxStyle.Information, "Warning")
            m_Status = False
            Exit Sub
        ElseIf (txtDesignName.Text.Trim = "") Then
            MsgBox("Please enter a design name", MsgBoxStyle.Information, "Warning")
            m_Status = False
            Exit Sub
        Else
            ' After trimming, every character must be a letter or digit, so spaces, dots and
            ' punctuation inside the name are rejected.
            For i = 0 To CShort(txtDesignName.Text.Trim.Length - 1)
                If Not Char.IsLetterOrDigit(txtDesignName.Text.Trim.Chars(i)) Then
                    ValidDesignName = False
                    Exit For
                End If
            Next
            If (ValidDesignName = False) Then
                MsgBox("Please enter a valid design name that consists of letters and digits only", MsgBoxStyle.Information, "Warning")
                m_Status = False
                Exit Sub
            End If
        End If

        ' ".xml" is appended unless the trimmed name already contains ".XML", compared without
        ' regard to case.
        If InStr(txtDesignName.Text.Trim.ToUpper, ".XML", CompareMethod.Text) = 0 Then
            m_SelectedPath = sPath & txtDesignName.Text.Trim & ".xml"
        Else
            m_SelectedPath = sPath & txtDesignName.Text.Trim
        End If

        m_SelectedDesignName = txtDesignName.Text.Trim
        m_SelectedAppDomain = cboAppDomain.Text.Trim
        m_SelectedAppDomainPath = ADPath

        ' The Run-and-wait radio button decides the WaitType that callers read after the dialog
        ' closes.
        If rdoRunWait.Checked Then
            m_WaitType = WaitTypes.Wait
        Else
            m_WaitType = WaitTypes.NoWait
        End If
        m_Status = True


        Me.Close()
        Exit Sub
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        m_Status = False
        Me.Close()
    End Sub


    ''' <summary>
    ''' Job nodes (image 2) have no children and are never requested. A node whose only child is the
    ''' placeholder triggers a server request. While another request is pending, the expansion is
    ''' cancelled and the placeholder stays, so the user can try again later.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        'when you click on the +

        If e.Node.ImageIndex = 2 Then
            Exit Sub
        End If

        Try
            If e.Node.GetNodeCount(False) = 1 And e.Node.Nodes(0).Text = "" Then 'contains dummy node, need to remove and to load the correct contents
                If m_DirRequestPending Then
                    e.Cancel = True
                    Exit Sub
                End If
                e.Node.Nodes(0).Remove()
                LastFullPathRequestNode = e.Node    'added because need to see it later
                Cursor = Cursors.WaitCursor
                DirInfo = Nothing
                ' The request path is domain root, domain name and the node's tree path, for
                ' example "D:\Apps\" + "Sales" + "\" + "Jobs\Weekly", and RequestDirectoryInfo
                ' adds the final backslash.
                Dim sPath As String = ADPath & cboAppDomain.Text

                If sPath.Chars(sPath.Length - 1) <> "\"c Then
                    sPath &= "\"
                End If

                m_DirRequestPending = True
                RequestDirectoryInfo(sPath & e.Node.FullPath)
            End If
        Catch ex As Exception
            MsgBox("Unable to expand node for " & e.Node.FullPath & ":" & ex.ToString)
        End Try

        ' The open-folder image (1) is set only if the node already has children when this runs;
        ' if the listing has not been added yet, the count is zero and the image is left
        ' unchanged.
        If e.Node.GetNodeCount(False) > 0 Then
            e.Node.ImageIndex = 1
            e.Node.SelectedImageIndex = 1
        End If

    End Sub


    ''' <summary>
    ''' Adds one folder node, with a placeholder child, for each server directory, except
    ''' directories whose name starts with "crj_" (case-sensitive). Names shorter than four
    ''' characters are always added.
    ''' </summary>
    Private Sub EnumerateDirs(ByVal dirs As CRServerDirectoryInfo)
        Dim system_directory As System.IO.DirectoryInfo
        Dim system_file As System.IO.FileInfo

        Dim sys_info As New System.IO.DirectoryInfo(LastFullPathRequestNode.FullPath & "\")
        Dim nodeSubDir As TreeNode
        Dim nodefile As TreeNode


        '*** Directories ****
        Try
            For Each system_directory In dirs.ServerDirectories
                If system_directory.Name.Length >= 4 Then
                    If system_directory.Name.Substring(0, 4) <> "crj_" Then
                        nodeSubDir = New TreeNode
                        nodeSubDir.Text = system_directory.Name
                        nodeSubDir.ImageIndex = 0
                        nodeSubDir.SelectedImageIndex = 0
                        LastFullPathRequestNode.Nodes.Add(nodeSubDir)
                        nodeSubDir.Nodes.Add("")    'Dummy node added
                    End If
                Else
                    nodeSubDir = New TreeNode
                    nodeSubDir.Text = system_directory.Name
                    nodeSubDir.ImageIndex = 0
                    nodeSubDir.SelectedImageIndex = 0
                    LastFullPathRequestNode.Nodes.Add(nodeSubDir)
                    nodeSubDir.Nodes.Add("")    'Dummy node added
                End If
            Next
        Catch ex As Exception
            MsgBox("Unable to enumerate subfolders of " & LastFullPathRequestNode.FullPath & ":" & ex.ToString)
        End Try



        ' A file is listed only when the part after its first dot is exactly "xml" or "XML", and
        ' the node shows the part before that dot. So "Report1.xml" shows as "Report1", "a.b.xml"
        ' is skipped, and "Report1.Xml" is skipped.
        If m_ShowFiles = True Then
            '*** Files ****
            Try
                For Each system_file In dirs.ServerFiles
                    nodefile = New TreeNode

                    Dim strSplit() As String
                    If InStr(system_file.Name, ".") > 0 Then
                        strSplit = system_file.Name.Split(CChar("."))
                        If strSplit(1) = "xml" Or strSplit(1) = "XML" Then
                            nodefile.Text = strSplit(0)
                            nodefile.ImageIndex = 2
                            nodefile.SelectedImageIndex = 2
                            LastFullPathRequestNode.Nodes.Add(nodefile)
                        End If
                    End If
                Next
            Catch ex As Exception
                MsgBox("Unable to enumerate files in " & LastFullPathRequestNode.FullPath & ":" & ex.ToString)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Resets the image to the closed folder on every collapse, which also covers nodes that were
    ''' never expanded.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        'when you collapse the +
        e.Node.ImageIndex = 0
        e.Node.SelectedImageIndex = 0
    End Sub

    ''' <summary>
    ''' Re-arms the sender with the configured wait before each send, so the timeout counts from
    ''' this request and not an earlier one.
    ''' </summary>
    Private Sub RequestDirectoryInfo(ByVal sFullPath As String)
        Dim cpc As New CRProcessCommand("SENDDIRECTORYINFO", CRProcessCommand.CRCommandState.SoltaRix2ServerRequest)
        Dim simp As New CRSimpleMessage(sFullPath & "\")
        cpc.ObjectToProcess = simp
        m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
        m_SendAndWait.Send(cpc)

    End Sub


    ''' <summary>
    ''' Detaching here keeps late server replies, timeouts or close events from reaching a form that
    ''' has already closed.
    ''' </summary>
    Private Sub ServerFileOpenSave_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        m_SendAndWait.UnHookEvents()
        RemoveHandler m_SendAndWait.ServerClosed, New CRSendAndWait.ServerClosedEventHandler(AddressOf Me.ServerConnectionClosed)
        RemoveHandler m_SendAndWait.ServerResponse, New CRSendAndWait.ServerResponseEventHandler(AddressOf ServerFileDialog_DataReceived)
        RemoveHandler m_SendAndWait.ServerTimeout, New CRSendAndWait.ServerTimeoutEventHandler(AddressOf ServerFileDialog_TimedOut)
        m_SendAndWait = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch for the selected domain: a single "Jobs" root with a
    ''' placeholder. Expanding it runs TreeView1_BeforeExpand, which asks the server for the root
    ''' listing.
    ''' </summary>
    Private Sub cboAppDomain_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAppDomain.SelectedIndexChanged
        'Now set up the tree view 
        TreeView1.Nodes.Clear()
        Dim tn As New TreeNode
        Try
            tn.ImageIndex = 0
            tn.SelectedImageIndex = 0


            ADPath = AppDomains(cboAppDomain.SelectedIndex).m_FilePath
            If ADPath.Chars(ADPath.Length - 1) <> "\"c Then
                ADPath &= "\"
            End If
            tn.Text = "Jobs"
            TreeView1.Nodes.Add(tn)
            tn.Nodes.Add("")
            TreeView1.Nodes(0).Expand()    'expand one level
            TreeView1.SelectedNode = tn
        Catch ex As Exception
            MsgBox("Cannot create initial node:" & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Selecting a job (image 2) fills the design name and takes the folder from the parent.
    ''' Selecting a folder uses its own tree path, so the folder box holds values such as
    ''' "Jobs\Weekly\", relative to the domain.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If IsNothing(TreeView1.SelectedNode) = False Then
            Dim sPath As String
            If TreeView1.SelectedNode.ImageIndex = 2 Then
                txtDesignName.Text = TreeView1.SelectedNode.Text
                sPath = TreeView1.SelectedNode.Parent.FullPath
            Else
                sPath = TreeView1.SelectedNode.FullPath
            End If
            If sPath.Chars(sPath.Length - 1) <> "\"c Then
                sPath &= "\"
            End If
            txtFolderPath.Text = sPath
        End If
    End Sub


    ''' <summary>
    ''' Marking every key press handled blocks typed characters, so the folder box changes only
    ''' through tree selection.
    ''' </summary>
    Private Sub txtFolderPath_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFolderPath.KeyPress
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Double-clicking a folder does nothing. A job node, or no selection at all, runs the OK
    ''' logic, whose checks then apply as usual.
    ''' </summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        If IsNothing(TreeView1.SelectedNode) = False Then
            If TreeView1.SelectedNode.ImageIndex <> 2 Then      'if not job
                Exit Sub
            End If
        End If

        btnOK_Click(sender, e)      ' simulation of clicking the OK button.
    End Sub

    Private HelpPath As String
    ''' <summary>
    ''' Exceptions from showing help are caught and discarded, so a missing help file leaves the
    ''' dialog usable.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New System.Windows.Forms.Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable


            System.Windows.Forms.Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Creating_a_batch_job.htm")

        Catch ex As Exception
        End Try
    End Sub
End Class
