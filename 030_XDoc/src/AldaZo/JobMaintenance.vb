' Maintains the jobs of an application domain through a server connection. The user picks a domain
' from a combo that lists only domains the user may design in, browses that domain's job folder
' tree, and sees the jobs of the selected folder with their status. From there the user can move a
' job by dragging it onto a folder, delete a job, and create or remove folders. Every server call
' follows one pattern: a CRProcessCommand carrying a CRSimpleMessage goes into a modal
' CRSendAndWaitForm, which sends it when shown and waits for a named reply command; the reply's
' type is checked, then the form is reset, unhooked and disposed. Loading runs
' RefreshAppDomainsList, then ProcessAppDomainList, RefreshJobsDirectory and RefreshJobsView in
' turn. The fields m_CurAppDomain and m_CurRelativePath link the combo, the tree and the list, so
' SetupVarPointers must run before RefreshJobsView.
#Region " Imports "

Imports System.ComponentModel

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports LanraTor.LanraTor
Imports PelreTo
Imports PelreTo.PririRia

#End Region

Namespace AldaZo
Partial Public Class JobMaintenance
    Inherits System.Windows.Forms.Form

#Region " Private Variable Declarations "

    ''' <summary>
    ''' Folder of the running application, always ending in a backslash once Load has run; both the
    ''' help provider and the Help button open VISHelp.chm from it.
    ''' </summary>
    Private HelpPath As String
    ''' <summary>
    ''' Connection handed to every CRSendAndWaitForm this form creates, and passed again to Reset
    ''' when each one is cleaned up.
    ''' </summary>
    Private ptrConn As PelreTo.PririRia.SmartConnection
    ''' <summary>
    ''' Full, unfiltered array of domains returned by the server. The combo shows only the permitted
    ''' names, and those names are looked up again in this array, without regard to case, to find
    ''' the matching object.
    ''' </summary>
    Private AppDomains() As CRApplicationDomain
    ''' <summary>
    ''' Role list given to CRSecurityCheck when deciding which domains appear in the combo.
    ''' </summary>
    Private m_UserRoles As ArrayList
    ''' <summary>
    ''' Folder relative to the domain's Jobs folder, "\" for the root or of the form "\Sub\" below
    ''' it. RefreshJobsView compares it exactly with each job's JobPath.
    ''' </summary>
    Private m_CurRelativePath As String
    ''' <summary>
    ''' Domain matching the combo's current selection, or Nothing when none matches; the job, folder
    ''' and refresh actions do nothing while it is Nothing.
    ''' </summary>
    Private m_CurAppDomain As CRApplicationDomain
    ''' <summary>
    ''' Set once any move succeeds and never cleared, so closing the form shows the notice about
    ''' moved jobs.
    ''' </summary>
    Private m_JobWasMoved As Boolean
    ''' <summary>
    ''' Restored as the tree selection after a drop, because DirTree_DragOver keeps changing the
    ''' selection while the job is dragged.
    ''' </summary>
    Private m_DragFromNode As TreeNode 'stores the node where drag operation originated
    ''' <summary>
    ''' Lets DirTree_DragDrop ignore text dragged in from anywhere other than this form's job list.
    ''' </summary>
    Private m_DraggingJob As Boolean 'true while a job drag started from JobsList is in progress

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Only stores the connection and roles; no server request is made until the Load event.
    ''' </summary>
    Public Sub New(ByVal conn As PelreTo.PririRia.SmartConnection, ByVal UserRoles As ArrayList)

        'This call is required by the Win Form Designer
        InitializeComponent()
        ' Kept for every later request; the form does not create a connection of its own.
        ptrConn = conn
        m_UserRoles = UserRoles

    End Sub

#End Region

#Region " Form Events "

    ''' <summary>
    ''' Shows the form first, then fills the domain combo. Filling the combo goes on to fill the
    ''' tree and the job list.
    ''' </summary>
    Private Sub JobMaintenance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set path of help provider
        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
        ' Adds the separator only when the base directory lacks one, so the help file name can be
        ' appended directly.
        If HelpPath(HelpPath.Length - 1) <> "\" Then HelpPath = HelpPath & "\"
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        ' Showing and pumping messages here lets the form paint before the modal request dialogs
        ' open and wait on the server.
        Me.Show()
        ' Processes pending paint messages so the form is not left blank while it waits.
        System.Windows.Forms.Application.DoEvents()

        'Requery
        Try
            ' Redraw of the tree and list is suspended for the whole refresh chain and resumed in
            ' Finally even if it fails.
            DirTree.BeginUpdate()
            ' Paired with the EndUpdate in Finally, so the list resumes drawing even when the
            ' refresh throws.
            JobsList.BeginUpdate()

            'Get all AppDomains
            RefreshAppDomainsList()

        Catch ex As Exception
        Finally
            ' Failures from the refresh are swallowed here; the request methods already show their
            ' own error messages.
            DirTree.EndUpdate()
            JobsList.EndUpdate()
        End Try

        'Initialize flag to false
        m_JobWasMoved = False

    End Sub

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Sends the ADMIN_MOVEJOB request and waits up to 60 for PROCESSMOVEJOB. The message text is
    ''' the job's current path, UDF1 is the domain, UDF2 the job name and UDF3 the destination
    ''' folder. Only a reply of "OK" counts as success; any other reply, or a timeout, passes
    ''' without a message.
    ''' </summary>
    Private Sub MoveJob(ByVal FullJobPathAndName As String, ByVal AppDomainName As String, ByVal JobName As String, ByVal MoveToPath As String)

        Dim s As String
        Dim ptrCommand As PelreTo.PririRia.CRProcessCommand
        Dim message As PelreTo.PririRia.CRSimpleMessage
        Dim ptrForm As PelreTo.PririRia.CRSendAndWaitForm = Nothing

        ' An exception from building or sending the request is shown in a message box, and the
        ' cleanup in Finally still runs.
        Try

            '*** Create Form ***
            ptrForm = New PelreTo.PririRia.CRSendAndWaitForm(ptrConn, 60)

            '*** Set Up Command To Send ***
            ptrCommand = New PelreTo.PririRia.CRProcessCommand("ADMIN_MOVEJOB", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
            ' The Message slot carries the job's current path; the other values go in the UDF
            ' fields, in the same layout that btnDeleteJob_Click uses.
            message = New PelreTo.PririRia.CRSimpleMessage(FullJobPathAndName)
            message.UDF1 = AppDomainName
            message.UDF2 = JobName
            message.UDF3 = MoveToPath
            ptrCommand.ObjectToProcess = message

            '*** Place Command Into Send Form & Send ***
            ptrForm.SendObject = ptrCommand
            ' With this set, ShowDialog itself sends SendObject, and the dialog stays open until
            ' the reply named by ExpectedReturnCommand arrives or the wait ends.
            ptrForm.SendOnShowDialog = True
            ptrForm.ExpectedReturnCommand = "PROCESSMOVEJOB"
            ' Blocks here until a reply arrives or the wait times out; TimedOutFlag and
            ' ReturnObject are read afterwards.
            ptrForm.ShowDialog()

            '*** Process response if recieved ***
            If (Not (ptrForm.TimedOutFlag)) AndAlso (ptrForm.ReturnObject IsNot Nothing) _
                AndAlso TypeOf (ptrForm.ReturnObject) Is PelreTo.PririRia.CRProcessCommand _
                AndAlso TypeOf (CType(ptrForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) _
                Is PelreTo.PririRia.CRSimpleMessage Then

                ' The checks just above guarantee this double cast succeeds: the reply is a
                ' CRProcessCommand wrapping a CRSimpleMessage.
                message = CType(CType(ptrForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PririRia.CRSimpleMessage)
                ' The server marks success with the exact text "OK"; any other text is taken as a
                ' failure and nothing is shown.
                If message.Message = "OK" Then
                    s = "Job has been successfully moved"
                    MsgBox(s, msgBoxStyle.Information, "Job moved")
                    'set the flag so we know to give informational message on closing 
                    m_JobWasMoved = True
                End If
            End If


        Catch ex As System.Exception
            ' Exceptions are shown to the user rather than passed on, so the drop handler that
            ' called this still refreshes the list.
            MsgBox(ex.Message, msgBoxStyle.Information, "Error")
        Finally
            If ptrForm IsNot Nothing Then
                ' Every request method in this form runs the same cleanup order: Reset, then
                ' UnHookEvents, then Dispose.
                ptrForm.Reset(ptrConn, 30)
                ptrForm.UnHookEvents()
                ptrForm.Dispose()
                ptrForm = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Asks the server for every application domain with ADMIN_REQUESTAPPDOMAINLIST and a 30 wait.
    ''' Whatever the reply command carries is handed to ProcessAppDomainList, which checks its type
    ''' itself.
    ''' </summary>
    Private Sub RefreshAppDomainsList()

        Dim ptrCommand As PelreTo.PririRia.CRProcessCommand
        Dim ptrForm As PelreTo.PririRia.CRSendAndWaitForm = Nothing

        Try
            '*** Create Form ***
            ptrForm = New PelreTo.PririRia.CRSendAndWaitForm(ptrConn, 30)

            '*** Set Up Command To Send ***
            ptrCommand = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTAPPDOMAINLIST", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
            ' This request carries no payload; the command name alone identifies it.
            ptrCommand.ObjectToProcess = Nothing

            '*** Place Command Into Send Form & Send ***
            ptrForm.SendObject = ptrCommand
            ptrForm.SendOnShowDialog = True
            ' The reply must come back as ADMIN_PROCESSAPPDOMAINLIST for the dialog to take it as
            ' the answer.
            ptrForm.ExpectedReturnCommand = "ADMIN_PROCESSAPPDOMAINLIST"
            ptrForm.ShowDialog()

            '*** Process response if recieved ***
            If (Not (ptrForm.TimedOutFlag)) AndAlso (ptrForm.ReturnObject IsNot Nothing) AndAlso TypeOf (ptrForm.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then
                ' Passes the payload without checking its type; ProcessAppDomainList ignores
                ' anything that is not a CRApplicationDomain array.
                ProcessAppDomainList(CType(ptrForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess)
            End If

        Catch ex As System.Exception
            ' A failed request leaves the combo as it was and reports the exception text.
            MsgBox(ex.Message, msgBoxStyle.Information, "Error")
        Finally
            If ptrForm IsNot Nothing Then
                ptrForm.Reset(ptrConn, 30)
                ptrForm.UnHookEvents()
                ptrForm.Dispose()
                ptrForm = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Stores the whole domain array, then fills the combo with only the names for which
    ''' CRSecurityCheck returns aOK. When at least one name is left, it selects the first name, sets
    ''' m_CurAppDomain, resets the relative path to the Jobs root and loads the folder tree. If no
    ''' domain is permitted, the combo stays empty and nothing further is loaded.
    ''' </summary>
    Private Sub ProcessAppDomainList(ByVal obj As Object)
        Dim AppDomain As CRApplicationDomain
        Dim obSec As DralaVio.LanraTor.CRSecurityCheck

        'Default cursor
        Me.Cursor = Cursors.Default

        ' A payload of any other type, including Nothing, leaves the stored domains and the combo
        ' unchanged.
        If TypeOf (obj) Is CRApplicationDomain() Then

            'Create Object
            obSec = New DralaVio.LanraTor.CRSecurityCheck(m_UserRoles)

            'Get List
            AppDomains = CType(obj, CRApplicationDomain())

            'Reset items in combo
            cboAppDomain.Items.Clear()

            'Get rid of ones that the user doesn't have design rights for and add the others to the combo...
            For Each AppDomain In AppDomains
                ' Domains the user may not design in stay in AppDomains but never reach the combo,
                ' so no later lookup by combo name can pick them.
                If obSec.CanUserDesignIn(AppDomain.m_ApplicationDomainName) = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.aOK Then
                    cboAppDomain.Items.Add(AppDomain.m_ApplicationDomainName)
                End If
            Next

            'Get rid of object
            obSec = Nothing

            'If we have an item then find the current app domain 
            'object and make it the current one...
            If cboAppDomain.Items.Count > 0 Then

                'Select first item...
                cboAppDomain.SelectedIndex = 0

                'Set the current appdomain object
                For Each AppDomain In AppDomains
                    ' Names are compared in upper case, and the loop does not stop at the first
                    ' match, so if two domains share a name the last one wins.
                    If AppDomain.m_ApplicationDomainName.ToUpper = CStr(cboAppDomain.SelectedItem).ToUpper Then
                        ' Set again by SetupVarPointers once the tree root is selected, so it
                        ' always follows the combo's selection.
                        m_CurAppDomain = AppDomain
                    End If
                Next

                'Clear out list...
                JobsList.Items.Clear()

                'Reset this...
                m_CurRelativePath = "\"

                'Refresh the list...
                RefreshJobsDirectory()

            End If

        End If

    End Sub

#End Region

#Region " Command Button Events "

    ''' <summary>
    ''' Setting SelectedIndex, whether by the user or in ProcessAppDomainList, raises this event and
    ''' reloads the tree for the newly selected domain.
    ''' </summary>
    Private Sub cboAppDomain_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAppDomain.SelectedIndexChanged
        'Get jobs....
        RefreshJobsDirectory()
    End Sub

    ''' <summary>
    ''' Builds the domain's Jobs folder path and asks the server (FILEIO_GETJOBSTREENODES) for its
    ''' folder tree. On a reply it replaces the tree's contents, selects and expands the returned
    ''' root, points the shared state at that root and reloads the job list. It is public and is
    ''' also called after a folder is created or removed, so the tree is rebuilt and the selection
    ''' goes back to the root.
    ''' </summary>
    Public Sub RefreshJobsDirectory()

        Dim ptrCommand As PelreTo.PririRia.CRProcessCommand
        Dim ptrForm As PelreTo.PririRia.CRSendAndWaitForm = Nothing
        ' Example: m_FilePath "D:\Data" and domain "Sales" give "D:\Data\Sales\Jobs\"; the
        ' separator is added only when m_FilePath lacks one.
        Dim PathToJobsDir As String
        Dim AppDomainName As String
        Dim Node As TreeNode
        ' Used only to assign image indexes to the returned node and all nodes under it before
        ' they are shown.
        Dim oTreeHelper As New LanraTor.LanraTor.TreeHelpers
        Dim message As PelreTo.PririRia.CRSimpleMessage

        Try
            'Find the app domain selected in the combo
            Dim SelDomain As CRApplicationDomain = Nothing
            ' Finds the domain by combo text, ignoring case. If nothing matches, SelDomain stays
            ' Nothing, the next lines throw, and the Catch shows the error.
            For Each Domain As CRApplicationDomain In Me.AppDomains
                If Domain.m_ApplicationDomainName.ToUpper = CStr(cboAppDomain.SelectedItem).ToUpper Then SelDomain = Domain
            Next

            'Set Up Job Path
            PathToJobsDir = SelDomain.m_FilePath
            AppDomainName = SelDomain.m_ApplicationDomainName
            ' Expects a non-empty m_FilePath, because the last character is indexed.
            If PathToJobsDir(PathToJobsDir.Length - 1) <> "\" Then PathToJobsDir = PathToJobsDir & "\"
            ' Trim is applied to the domain name only for this path, not when the name is sent in
            ' UDF2.
            PathToJobsDir = PathToJobsDir & AppDomainName.Trim & "\Jobs\"

            '*** Create Form ***
            ptrForm = New PelreTo.PririRia.CRSendAndWaitForm(ptrConn, 30)

            '*** Set Up Command To Send ***
            ptrCommand = New PelreTo.PririRia.CRProcessCommand("FILEIO_GETJOBSTREENODES", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
            message = New PelreTo.PririRia.CRSimpleMessage(PathToJobsDir)
            ' Sent as the text "False"; per its comment, this asks for no root node.
            message.UDF1 = "False" 'No root node...
            ' UDF2 carries the untrimmed domain name, while the path above uses the trimmed one.
            message.UDF2 = AppDomainName
            ptrCommand.ObjectToProcess = message

            '*** Place Command Into Send Form & Send ***
            ptrForm.SendObject = ptrCommand
            ptrForm.SendOnShowDialog = True
            ' PROCESSTREENODES is the reply command this request waits for.
            ptrForm.ExpectedReturnCommand = "PROCESSTREENODES"
            ptrForm.ShowDialog()

            '*** Process response if recieved ***
            If (Not (ptrForm.TimedOutFlag)) AndAlso (ptrForm.ReturnObject IsNot Nothing) AndAlso TypeOf (ptrForm.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then

                'Extract node recieved
                Node = CType(CType(ptrForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, TreeNode)

                'Set up image indexes of returned node and
                'all subtending nodes
                oTreeHelper.BuildTreeNodeImageIndexes(Node)

                'Clear existing
                DirTree.Nodes.Clear()

                'add the node - even if nothing - since it's the root node...
                If Node IsNot Nothing Then
                    ' The returned node becomes the single top-level node. SetupVarPointers
                    ' expects its FullPath to begin with "Jobs".
                    DirTree.Nodes.Add(Node)
                    ' Expanding the root shows its first level of folders straight away.
                    Node.Expand()
                    ' Selecting the root makes the job list show jobs at the top of the Jobs
                    ' folder.
                    DirTree.SelectedNode = Node
                    ' Must run before RefreshJobsView so the relative path filter matches the root
                    ' that was just selected.
                    SetupVarPointers(Node.FullPath)
                    ' Loads the job list for the root just selected, using the relative path set
                    ' on the line before.
                    RefreshJobsView()
                End If

            End If

        Catch ex As System.Exception
            ' Shows the exception text; the tree may already have been cleared at this point.
            MsgBox(ex.Message, msgBoxStyle.Information, "Error")
        Finally
            If ptrForm IsNot Nothing Then
                ptrForm.Reset(ptrConn, 30)
                ptrForm.UnHookEvents()
                ptrForm.Dispose()
                ptrForm = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Affects only the client tree display; nothing is sent to the server.
    ''' </summary>
    Private Sub btnExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpandAll.Click

        ' Expands every loaded node so all folders are visible at once.
        DirTree.ExpandAll()

    End Sub

    ''' <summary>
    ''' Only the display changes; the selection and job list stay as they are.
    ''' </summary>
    Private Sub btnCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCollapseAll.Click

        ' Collapses every node, leaving only the root visible.
        DirTree.CollapseAll()

    End Sub

    ''' <summary>
    ''' Click gives no coordinates, so the node under the mouse is found from the screen cursor
    ''' position. The job list is reloaded only when the node's FullPath differs from the one
    ''' selected before the click, which saves a server request when the same folder is clicked
    ''' again. Any exception is swallowed.
    ''' </summary>
    Private Sub DirTree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirTree.Click

        ' FullPath of the node under the cursor, compared with origPath.
        Dim NewPath As String
        ' Stays empty when nothing was selected, so the first click on any node counts as a
        ' change.
        Dim origPath As String = ""
        Try
            'save current fullpath
            If Not DirTree Is Nothing Then
                If Not DirTree.SelectedNode Is Nothing Then
                    ' Captured before the selection moves, because the next statement replaces
                    ' SelectedNode.
                    origPath = DirTree.SelectedNode.FullPath
                End If
            End If

            'Set the selectednode 
            DirTree.SelectedNode = DirTree.GetNodeAt(DirTree.PointToClient(System.Windows.Forms.Cursor.Position))

            'If we have a selected node and fullpath is new then refresh...
            If Not DirTree Is Nothing AndAlso Not DirTree.SelectedNode Is Nothing Then
                ' Reading FullPath gives the path of the node that was just clicked.
                NewPath = DirTree.SelectedNode.FullPath
                ' Clicking the already selected folder, or empty space that leaves the selection
                ' unchanged, causes no server request.
                If NewPath <> origPath Then
                    ' Recomputes the relative path before the list request so the list filter
                    ' matches the new node.
                    Me.SetupVarPointers(NewPath)
                    ' Reloads the list for the newly clicked folder, using the path just set.
                    Me.RefreshJobsView()
                End If
            End If
        Catch exp As Exception
            'Nothing for now
        End Try

    End Sub

    ''' <summary>
    ''' Looks up m_CurAppDomain again from the combo's selected name and turns a tree FullPath into
    ''' the relative path used to filter jobs. Example: "Jobs" gives "\", and "Jobs\Monthly" gives
    ''' "\Monthly\". A path that does not begin with "Jobs" gives an empty string. A path shorter
    ''' than four characters makes Substring throw, which reaches the caller.
    ''' </summary>
    Private Sub SetupVarPointers(ByVal CurrentPath As String)
        Dim AppDomain As CRApplicationDomain
        ' Default result; it is kept when the path does not start with "Jobs", and then no job's
        ' JobPath will match.
        Dim s As String = ""
        ' Uses the combo's current item, so the tree and list always belong to the domain shown in
        ' the combo.
        Dim AppDomainName As String = Me.cboAppDomain.Items(cboAppDomain.SelectedIndex)

        'Set this flag to nothing
        m_CurAppDomain = Nothing

        'Setup App Domain
        For Each AppDomain In AppDomains
            ' The comparison ignores case, and the last matching domain is kept.
            If AppDomain.m_ApplicationDomainName.ToUpper = AppDomainName.ToUpper Then
                m_CurAppDomain = AppDomain
            End If
        Next

        'If we have an appdomain then need to set the path...
        If Not m_CurAppDomain Is Nothing Then

            'Handle the path...

            If CurrentPath.Substring(0, 4).ToUpper = "JOBS" Then
                ' The bare root, compared ignoring case, maps to a single backslash.
                If CurrentPath.ToUpper = "JOBS" Then
                    s = "\"
                Else
                    ' Removing the four letters "Jobs" keeps the leading separator, so "Jobs\A\B"
                    ' becomes "\A\B".
                    s = CurrentPath.Substring(4)
                    ' Ensures a trailing separator, giving "\A\B\", the form compared against
                    ' JobPath in RefreshJobsView.
                    If s(s.Length - 1) <> "\" Then s = s & "\"
                End If
            End If
            ' Assigned only when a domain was found; otherwise the previous relative path is kept.
            m_CurRelativePath = s
        End If

    End Sub

    ''' <summary>
    ''' Requests the domain's whole job status file (ADMIN_REQUESTJOBSTATUSFILE) and lists only the
    ''' entries whose JobPath exactly equals m_CurRelativePath. Each list item holds "name", a line
    ''' feed and the status, plus a CRJobWorld that the move and delete actions use. If the reply is
    ''' not a CRJobStatusCollection, the current list is left untouched.
    ''' </summary>
    Private Sub RefreshJobsView()
        '*** Request Jobs for Current Application Domain/Path (m_CurRelPath) ***

        Dim ptrCommand As PelreTo.PririRia.CRProcessCommand
        Dim ptrForm As PelreTo.PririRia.CRSendAndWaitForm = Nothing
        Dim JobStatusFilesPath As String
        Dim JobStatusMessage As PelreTo.PririRia.CRSimpleMessage
        Dim gf As New PririRia.CRGlobalFunctions
        Dim JobStatusData As LanraTor.LanraTor.CRJobStatus
        Dim JobStatusCollection As LanraTor.LanraTor.CRJobStatusCollection
        Dim JobWorld As LanraTor.LanraTor.CRJobWorld
        Dim listitem As JobListBoxItem

        ' With no current domain there is no file path to ask for, so the list stays as it is.
        If m_CurAppDomain Is Nothing Then Exit Sub

        Try
            '*** Form Messages Path to JobStatus File ***
            JobStatusFilesPath = m_CurAppDomain.m_FilePath
            ' Expects a non-empty m_FilePath; a separator is added only when the path lacks one.
            If JobStatusFilesPath(JobStatusFilesPath.Length - 1) <> "\" Then JobStatusFilesPath = JobStatusFilesPath & "\"
            ' Example: "D:\Data\" plus "Sales" gives "D:\Data\Sales\CRJobStatus.xml"; this file
            ' covers every folder of the domain.
            JobStatusFilesPath = JobStatusFilesPath & m_CurAppDomain.m_ApplicationDomainName & "\CRJobStatus.xml"

            '*** Create Form ***
            ptrForm = New PelreTo.PririRia.CRSendAndWaitForm(ptrConn, 30)

            '*** Set Up Command To Send ***
            ptrCommand = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
            JobStatusMessage = New PelreTo.PririRia.CRSimpleMessage(JobStatusFilesPath)
            ptrCommand.ObjectToProcess = JobStatusMessage

            '*** Place Command Into Send Form & Send ***
            ptrForm.SendObject = ptrCommand
            ptrForm.SendOnShowDialog = True
            ' PROCESSJOBSTATUSFILE is the reply command this request waits for.
            ptrForm.ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
            ptrForm.ShowDialog()

            '*** Process response if recieved ***
            If (Not (ptrForm.TimedOutFlag)) AndAlso (ptrForm.ReturnObject IsNot Nothing) AndAlso TypeOf (ptrForm.ReturnObject) Is PelreTo.PririRia.CRProcessCommand Then

                ' The outer check only confirms the reply is a command; its payload type is tested
                ' separately on the next line.
                Dim ptrCommand2 As PelreTo.PririRia.CRProcessCommand = CType(ptrForm.ReturnObject, PelreTo.PririRia.CRProcessCommand)
                ' Only a status collection replaces the list; any other payload is ignored, as is
                ' a timeout.
                If TypeOf (ptrCommand2.ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then

                    '*** Update Entire File and Job Status Files Inside This AppDomain ***
                    JobStatusCollection = CType(ptrCommand2.ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection)

                    'REFRESH
                    JobsList.Items.Clear()

                    'FILL IN LIST BOX WITH JOBS TO DISPLAY OF THIS PATH
                    For Each JobStatusData In JobStatusCollection
                        ' Ordinary string equality: case and separators must match exactly, so
                        ' "\Monthly\" does not match "\monthly\" or "\Monthly".
                        If m_CurRelativePath = JobStatusData.JobPath Then
                            ' Each listed job gets its own CRJobWorld, built from the current
                            ' domain's name and file path.
                            JobWorld = New LanraTor.LanraTor.CRJobWorld(JobStatusData.JobName, JobStatusData.JobPath, m_CurAppDomain.m_ApplicationDomainName, m_CurAppDomain.m_FilePath)
                            ' The line feed separates name and status; JobsList_DrawItem splits on
                            ' it, and the Running checks search this text.
                            listitem = New JobListBoxItem(JobStatusData.JobName & vbLf & JobStatusData.JobStatus.ToString(), JobWorld)
                            ' The item keeps the job details so the drag and delete handlers do
                            ' not need to look the job up again.
                            JobsList.Items.Add(listitem)
                        End If
                    Next

                End If

            End If 'JobStatusCollection returned okay

        Catch ex As System.Exception
            ' Shows the exception text; the list may already have been cleared by then.
            MsgBox(ex.Message, msgBoxStyle.Information, "Error")
        Finally
            If ptrForm IsNot Nothing Then
                ptrForm.Reset(ptrConn, 30)
                ptrForm.UnHookEvents()
                ptrForm.Dispose()
                ptrForm = Nothing
            End If
        End Try

    End Sub

#End Region

#Region "Job dragging and dropping"
    ''' <summary>
    ''' Starts a drag whose data is the selected index as text, for example "3", or "-1" when
    ''' nothing is selected. DoDragDrop does not return until the drop ends, so DirTree_DragDrop
    ''' runs while m_DraggingJob is still True, and the flag is cleared on both the normal and the
    ''' exception path.
    ''' </summary>
    Private Sub JobsList_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles JobsList.MouseDown
        'when mouse down within the job listbox store the node at current position
        'if drag and drop completed - if tree node value changed then we perform our actions
        'controling cancel condition here is possible but cancel information is poor -
        'better to control inside drop event procedure
        Try
            ' Saved before dragging because hovering over the tree changes its selection.
            m_DragFromNode = Me.DirTree.SelectedNode
            Dim nodevalue As String
            Dim index As Integer = CType(sender, System.Windows.Forms.ListBox).SelectedIndex
            nodevalue = index.ToString
            m_DraggingJob = True
            ' Both Copy and Move are allowed here; DirTree_DragEnter chooses Move for text data.
            sender.DoDragDrop(nodevalue, DragDropEffects.Copy Or DragDropEffects.Move)
            m_DraggingJob = False
        Catch ex As Exception
            m_DraggingJob = False
        End Try
    End Sub

    ''' <summary>
    ''' Reads back the dragged index, refuses Running jobs, works out the target folder from the
    ''' node under the drop point, and sends MoveJob unless the source and target folders are the
    ''' same, compared ignoring case. Afterwards the tree selection and the relative path go back to
    ''' the folder the drag started from, and the list is reloaded, so a job that moved disappears
    ''' from it.
    ''' </summary>
    Private Sub DirTree_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DirTree.DragDrop
        'when item gets dropped, if attempt to drop in same folder then ignore, else move the job
        Dim NewTargetIndex As Integer
        Dim DropNodeString As String
        Dim DropNode As TreeNode
        Dim SourceNode As String = ""
        Dim TargetNode As String = ""
        ' Drops not started from this form's job list are ignored.
        If Not m_DraggingJob Then Exit Sub
        DropNodeString = e.Data.GetData(DataFormats.Text).ToString()
        ' The text is the index set in JobsList_MouseDown; "-1" means no job was selected when the
        ' drag began.
        NewTargetIndex = CInt(DropNodeString)
        If NewTargetIndex < 0 Then Exit Sub
        Dim targetlistItem As JobListBoxItem
        ' The index refers to the list as it was when the drag started; nothing changes the list
        ' during the drag.
        targetlistItem = CType(Me.JobsList.Items(NewTargetIndex), JobListBoxItem)
        ' The status is part of the item text, so a substring search for Running finds running
        ' jobs.
        If InStr(targetlistItem.Text, "Running") > 0 Then
            MsgBox("Unable to move a job that is in a Running state", msgBoxStyle.Information, "Validation")
            Exit Sub
        End If
        Dim TargetJobWorld As LanraTor.LanraTor.CRJobWorld
        TargetJobWorld = CType(targetlistItem.JobWorld, LanraTor.LanraTor.CRJobWorld)
        If Not (DropNodeString.Trim = "") And Not (DropNodeString.Trim = "Tree") Then
            ' e.X and e.Y are screen coordinates, so they are converted to tree coordinates before
            ' the hit test.
            DropNode = Me.DirTree.GetNodeAt(Me.DirTree.PointToClient(New Point(e.X, e.Y)))
            If DropNode Is Nothing Then Exit Sub
            Dim temp As String
            temp = Me.m_CurAppDomain.m_FilePath
            If temp(temp.Length - 1) <> "\" Then temp = temp & "\"
            ' Same mapping as SetupVarPointers: "Jobs" gives "\", and "Jobs\Q1" gives "\Q1\".
            If DropNode.FullPath.Substring(0, 4).ToUpper = "JOBS" Then
                If DropNode.FullPath.ToUpper = "JOBS" Then
                    TargetNode = "\"
                Else
                    TargetNode = DropNode.FullPath.Substring(4)
                    If TargetNode(TargetNode.Length - 1) <> "\" Then TargetNode = TargetNode & "\"
                End If
            End If
            Dim target2JobWorld As LanraTor.LanraTor.CRJobWorld
            ' A second CRJobWorld with the same name and domain but the target folder yields the
            ' destination folder through PathOnly.
            target2JobWorld = New LanraTor.LanraTor.CRJobWorld(TargetJobWorld.JobName, TargetNode, Me.m_CurAppDomain.m_ApplicationDomainName, Me.m_CurAppDomain.m_FilePath)
            ' Destination passed as MoveJob's UDF3 and compared with the source folder.
            Dim TargetJobPath As String = target2JobWorld.PathOnly
            Try
                ' If reading the source folder throws, the source is treated as empty, so the move
                ' still goes ahead.
                SourceNode = TargetJobWorld.PathOnly
            Catch ex As Exception
                SourceNode = ""
            Finally
                ' Case is ignored, so dropping on the job's own folder is refused without asking
                ' the server.
                If SourceNode.ToUpper = TargetJobPath.ToUpper Then
                    MsgBox("Cannot move a job to the same folder", MsgBoxStyle.Exclamation, "Error")
                Else
                    ' Sends the job's current path, domain and name, with the destination folder
                    ' as the move target.
                    MoveJob(TargetJobWorld.JobPath, TargetJobWorld.AppDomainName, TargetJobWorld.JobName, TargetJobPath)
                    If Not Me.m_DragFromNode Is Nothing Then
                        ' Restores the node the drag started from, undoing the selection changes
                        ' DirTree_DragOver made.
                        Me.DirTree.SelectedNode = Me.m_DragFromNode
                        Me.SetupVarPointers(Me.m_DragFromNode.FullPath)
                    Else
                        Me.DirTree.SelectedNode = m_DragFromNode
                        Me.SetupVarPointers(DropNode.FullPath)
                    End If
                    ' Reloads the list for the folder the drag started from.
                    RefreshJobsView()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Any text payload gets the Move effect, which lets DragDrop fire; other data is refused here.
    ''' </summary>
    Private Sub DirTree_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DirTree.DragEnter
        'if drop target starts with 'tree then this stops the move occuring - note not preferred
        'method of controling stuff like this
        If e.Data.GetDataPresent(DataFormats.Text) = True Then
            ' Move is one of the effects JobsList_MouseDown allowed, so the drop can complete.
            e.Effect = DragDropEffects.Move
        Else
            ' Non-text data gets no effect, so the tree raises no drop for it.
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Highlights the folder under the pointer while dragging; over empty space the selection is
    ''' left unchanged.
    ''' </summary>
    Private Sub DirTree_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DirTree.DragOver
        'set the selected node based on where cursor is on screen
        Dim CursorLoc As New Point
        CursorLoc = CType(Me.DirTree.PointToClient(System.Windows.Forms.Cursor.Position), Point)
        ' The event's screen coordinates give the point used for the hit test.
        CursorLoc = Me.DirTree.PointToClient(New Point(e.X, e.Y))
        Dim targetNode As TreeNode
        targetNode = Me.DirTree.GetNodeAt(CursorLoc)
        ' Empty space under the pointer keeps the last highlighted folder selected.
        If targetNode Is Nothing Then Exit Sub
        ' This changes the real tree selection, which is why the drop handler restores
        ' m_DragFromNode afterwards.
        Me.DirTree.SelectedNode = targetNode
    End Sub

    ''' <summary>
    ''' Owner-draws each job. The background is a horizontal gradient from white to silver, or to
    ''' light blue when selected, with a raised border. The first image of ImageList1 sits at the
    ''' top left, and the text starts after the image's width. A two-line item draws the name, then
    ''' "Status: " and the status on the next line, blue for Running, red for Aborted and black for
    ''' anything else.
    ''' </summary>
    Private Sub JobsList_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles JobsList.DrawItem

        Dim strText As String
        Dim TextWidth As Integer
        Dim br As System.Drawing.Drawing2D.LinearGradientBrush
        Dim rec As Rectangle = e.Bounds
        ' Tests the Selected bit among the combined state flags.
        If Not (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            br = New LinearGradientBrush(rec, Color.White, Color.Silver, LinearGradientMode.Horizontal)
        Else
            br = New LinearGradientBrush(rec, Color.White, Color.LightBlue, LinearGradientMode.Horizontal)
        End If
        e.Graphics.FillRectangle(br, rec)
        ' The brush is released straight after the fill; the text uses the stock brushes.
        br.Dispose()
        ControlPaint.DrawBorder3D(e.Graphics, rec, Border3DStyle.RaisedInner)
        ' Draws the focus rectangle only when the item has focus.
        e.DrawFocusRectangle()

        ' The background is drawn even for an index outside the list, such as -1 on an empty list,
        ' but text is drawn only for a valid index.
        If e.Index >= 0 And e.Index < Me.JobsList.Items.Count Then

            strText = CType(JobsList.Items(e.Index), JobListBoxItem).Text
            TextWidth = 0

            ImageList1.Draw(e.Graphics, rec.Left, rec.Top, 0)
            ' Text starts this many pixels from the left edge, so it never overlaps the icon.
            TextWidth = ImageList1.ImageSize.Width

            Dim strTextArray() As String
            Dim StatusSize As SizeF
            Dim stringheight As Integer
            If InStr(strText, Chr(10)) > 0 Then
                ' Splits the "name" and status text built in RefreshJobsView at the line feed.
                strTextArray = strText.Split(Chr(10))
                stringheight = 0
                ' Width of the label, so the status value starts right where "Status: " ends.
                StatusSize = e.Graphics.MeasureString("Status: ", e.Font)
                e.Graphics.DrawString(strTextArray(0), e.Font, Brushes.Black, rec.Left + TextWidth, rec.Top + stringheight)
                stringheight = stringheight + e.Font.Height + 1
                e.Graphics.DrawString("Status: ", e.Font, Brushes.Black, rec.Left + TextWidth, rec.Top + stringheight)
                ' The status must match exactly; any other value is drawn in black.
                If strTextArray(1) = "Running" Then
                    e.Graphics.DrawString(strTextArray(1), e.Font, Brushes.Blue, rec.Left + TextWidth + StatusSize.Width, rec.Top + stringheight)
                ElseIf strTextArray(1) = "Aborted" Then
                    e.Graphics.DrawString(strTextArray(1), e.Font, Brushes.Red, rec.Left + TextWidth + StatusSize.Width, rec.Top + stringheight)
                Else
                    e.Graphics.DrawString(strTextArray(1), e.Font, Brushes.Black, rec.Left + TextWidth + StatusSize.Width, rec.Top + stringheight)
                End If
            Else
                ' Text without a line feed is drawn on one line, after the icon.
                e.Graphics.DrawString(strText, e.Font, Brushes.Black, rec.Left + TextWidth, rec.Top)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for a folder name and, if confirmed, sends FILEIO_CREATEDIRECTORY for a new folder
    ''' under the selected tree node, waiting up to 60. An "OK" reply reloads the whole tree, which
    ''' also selects the root again; any other reply text is shown as a warning. Nothing happens
    ''' when no node is selected.
    ''' </summary>
    Private Sub btnCreateFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateFolder.Click

        Dim ptrCommand As PelreTo.PririRia.CRProcessCommand
        Dim ptrForm As PelreTo.PririRia.CRSendAndWaitForm = Nothing
        Dim fnif As FolderNameInfo
        Dim CurrentPath As String
        Dim message As PelreTo.PririRia.CRSimpleMessage
        Dim FolderName As String

        If m_CurAppDomain Is Nothing Then Exit Sub

        ' A separator is added after m_FilePath when it lacks one, as in the other path
        ' builders. Example: "D:\Data\" + "Sales" + "\" +
        ' "Jobs\Monthly" + "\" + "Q1" gives "D:\Data\Sales\Jobs\Monthly\Q1".
        CurrentPath = Me.m_CurAppDomain.m_FilePath
        If CurrentPath(CurrentPath.Length - 1) <> "\" Then CurrentPath = CurrentPath & "\"
        CurrentPath = CurrentPath & Me.m_CurAppDomain.m_ApplicationDomainName
        If CurrentPath(CurrentPath.Length - 1) <> "\" Then CurrentPath = CurrentPath & "\"

        ' Without a selected node there is no parent folder, so the button does nothing.
        If Not IsNothing(Me.DirTree.SelectedNode) Then
            CurrentPath = CurrentPath & Me.DirTree.SelectedNode.FullPath
            If CurrentPath(CurrentPath.Length - 1) <> "\" Then CurrentPath = CurrentPath & "\"

            'Get name to call it...
            fnif = New FolderNameInfo("")
            ' Modal prompt; Status is read afterwards to tell confirm from cancel.
            fnif.ShowDialog()

            ' Cancelling skips the request, but the dialog is still disposed below.
            If fnif.Status Then
                FolderName = fnif.FolderName

                Try

                    '*** Create Form ***
                    ptrForm = New PelreTo.PririRia.CRSendAndWaitForm(ptrConn, 60)

                    '*** Set Up Command To Send ***
                    ptrCommand = New PelreTo.PririRia.CRProcessCommand("FILEIO_CREATEDIRECTORY", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
                    ' The message text names the action; the full path of the new folder travels
                    ' in UDF1.
                    message = New PelreTo.PririRia.CRSimpleMessage("CREATEDIR")
                    ' The entered name is appended with no trailing separator.
                    message.UDF1 = CurrentPath & FolderName
                    ptrCommand.ObjectToProcess = message

                    '*** Place Command Into Send Form & Send ***
                    ptrForm.SendObject = ptrCommand
                    ptrForm.SendOnShowDialog = True
                    ptrForm.ExpectedReturnCommand = "FILEIO_DIRECTORYCREATED"
                    ptrForm.ShowDialog()

                    '*** Process response if recieved ***
                    If (Not (ptrForm.TimedOutFlag)) AndAlso (ptrForm.ReturnObject IsNot Nothing) _
                        AndAlso TypeOf (ptrForm.ReturnObject) Is PelreTo.PririRia.CRProcessCommand _
                        AndAlso TypeOf (CType(ptrForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) _
                        Is PelreTo.PririRia.CRSimpleMessage Then

                        '*** Process Response ***
                        message = CType(CType(ptrForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PririRia.CRSimpleMessage)
                        ' Only the exact text "OK" triggers the reload; any other reply text is
                        ' shown to the user.
                        If message.Message = "OK" Then
                            'Reload data...
                            RefreshJobsDirectory()
                        Else
                            ' The server's own reply text is shown as the warning.
                            MsgBox(message.Message, msgBoxStyle.OkOnly, "Warning")
                        End If

                    End If


                Catch ex As System.Exception
                    MsgBox(ex.Message, msgBoxStyle.Information, "Error")
                Finally

                    '*** Clean Up Items ***
                    If ptrForm IsNot Nothing Then
                        ptrForm.Reset(ptrConn, 30)
                        ptrForm.UnHookEvents()
                        ptrForm.Dispose()
                        ptrForm = Nothing
                    End If

                End Try

            End If

            ' Disposed whether or not the user confirmed.
            fnif.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Deletes the selected job after a Yes/No confirmation, sending ADMIN_DELETEJOB with the job
    ''' path as the message text, the domain in UDF1 and the name in UDF2, and waiting up to 60.
    ''' Running jobs are refused before anything is asked. After the reply, the job list for the
    ''' selected folder is reloaded; if the request throws, the method returns without reloading.
    ''' </summary>
    Private Sub btnDeleteJob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteJob.Click

        Dim s As String
        Dim selIndex As Integer
        Dim listitem As JobListBoxItem
        Dim JobWorld As LanraTor.LanraTor.CRJobWorld
        Dim ptrCommand As PelreTo.PririRia.CRProcessCommand
        Dim message As PelreTo.PririRia.CRSimpleMessage
        Dim ptrForm As PelreTo.PririRia.CRSendAndWaitForm = Nothing

        If m_CurAppDomain Is Nothing Then
            MsgBox("Current Application Domain is null, please select a valid Application Domain", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        ' SelectedIndex is -1 when no job is selected.
        If JobsList.SelectedIndex < 0 Then
            MsgBox("Please select a job to delete", msgBoxStyle.Information, "Select a job")
            Exit Sub
        Else
            selIndex = JobsList.SelectedIndex
            listitem = CType(JobsList.Items(selIndex), JobListBoxItem)
            ' Checked on the item text, which includes the status line.
            If InStr(listitem.Text, "Running") > 0 Then
                MsgBox("Unable to delete a job that is in a Running state", msgBoxStyle.Information, "Validation")
                Exit Sub
            End If
            ' Job details are taken from the list item, so the list must not have changed since
            ' RefreshJobsView built it.
            JobWorld = CType(listitem.JobWorld, LanraTor.LanraTor.CRJobWorld)
        End If

        ' The default answer is taken from the dialog; only No cancels, and Yes goes ahead.
        If MsgBox("This will delete your job from the system" & System.Environment.NewLine & _
            "completely, including your job design..." & _
            System.Environment.NewLine & _
            System.Environment.NewLine & _
            "Delete all traces of job: " & JobWorld.JobName & System.Environment.NewLine & _
            "Are you sure?", msgBoxStyle.YesNo Or MsgBoxStyle.Question, "Delete Job?") = MsgBoxResult.No Then
            Exit Sub
        End If

        Try

            '*** Create Form ***
            ptrForm = New PelreTo.PririRia.CRSendAndWaitForm(ptrConn, 60)

            '*** Set Up Command To Send ***
            ptrCommand = New PelreTo.PririRia.CRProcessCommand("ADMIN_DELETEJOB", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
            message = New PelreTo.PririRia.CRSimpleMessage(JobWorld.JobPath)
            message.UDF1 = JobWorld.AppDomainName
            message.UDF2 = JobWorld.JobName
            ptrCommand.ObjectToProcess = message

            '*** Place Command Into Send Form & Send ***
            ptrForm.SendObject = ptrCommand
            ptrForm.SendOnShowDialog = True
            ' PROCESSDELETEJOBRETURN is the reply command this request waits for.
            ptrForm.ExpectedReturnCommand = "PROCESSDELETEJOBRETURN"
            ptrForm.ShowDialog()

            '*** Process response if recieved ***
            If (Not (ptrForm.TimedOutFlag)) AndAlso (ptrForm.ReturnObject IsNot Nothing) _
                AndAlso TypeOf (ptrForm.ReturnObject) Is PelreTo.PririRia.CRProcessCommand _
                AndAlso TypeOf (CType(ptrForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) _
                Is PelreTo.PririRia.CRSimpleMessage Then
                message = CType(CType(ptrForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PririRia.CRSimpleMessage)
                ' Only an "OK" reply is reported; any other reply is passed over in silence, and
                ' the list is reloaded either way.
                If message.Message = "OK" Then
                    s = "Job has been sucessfully deleted"
                    MsgBox(s, msgBoxStyle.Information, "Job deleted")
                End If
            End If

        Catch ex As System.Exception
            MsgBox(ex.Message, msgBoxStyle.Information, "Error")
            ' Leaving from Catch still runs Finally, so the request form is cleaned up before the
            ' method returns.
            Exit Sub
        Finally

            '*** Clean Up Items ***
            If ptrForm IsNot Nothing Then
                ptrForm.Reset(ptrConn, 30)
                ptrForm.UnHookEvents()
                ptrForm.Dispose()
                ptrForm = Nothing
            End If

        End Try

        'Reflect changes....
        If Me.DirTree.SelectedNode IsNot Nothing Then
            ' Sets the relative path from the current node so the reloaded list shows the same
            ' folder.
            SetupVarPointers(DirTree.SelectedNode.FullPath)
            RefreshJobsView()
        End If

    End Sub

    ''' <summary>
    ''' Sends FILEIO_REMOVEDIRECTORY for the folder of the selected tree node itself, waiting up to
    ''' 60. An "OK" reply reloads the whole tree from the root; any other reply text is shown as a
    ''' warning. Nothing happens when no node is selected.
    ''' </summary>
    Private Sub btnRemoveFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveFolder.Click

        Dim ptrCommand As PelreTo.PririRia.CRProcessCommand
        Dim ptrForm As PelreTo.PririRia.CRSendAndWaitForm = Nothing
        Dim CurrentPath As String
        Dim message As PelreTo.PririRia.CRSimpleMessage

        If m_CurAppDomain Is Nothing Then Exit Sub

        ' This builds the path the same way as btnCreateFolder_Click, adding the same
        ' trailing separator to m_FilePath when it lacks one.
        CurrentPath = Me.m_CurAppDomain.m_FilePath
        If CurrentPath(CurrentPath.Length - 1) <> "\" Then CurrentPath = CurrentPath & "\"
        CurrentPath = CurrentPath & Me.m_CurAppDomain.m_ApplicationDomainName
        If CurrentPath(CurrentPath.Length - 1) <> "\" Then CurrentPath = CurrentPath & "\"

        ' Without a selected node there is no folder to remove, so nothing is sent.
        If Not IsNothing(Me.DirTree.SelectedNode) Then
            CurrentPath = CurrentPath & Me.DirTree.SelectedNode.FullPath
            If CurrentPath(CurrentPath.Length - 1) <> "\" Then CurrentPath = CurrentPath & "\"

            Try

                '*** Create Form ***
                ptrForm = New PelreTo.PririRia.CRSendAndWaitForm(ptrConn, 60)

                '*** Set Up Command To Send ***
                ptrCommand = New PelreTo.PririRia.CRProcessCommand("FILEIO_REMOVEDIRECTORY", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
                message = New PelreTo.PririRia.CRSimpleMessage("REMOVEDIR")
                ' Unlike folder creation, the path sent is the selected folder itself, with its
                ' trailing separator.
                message.UDF1 = CurrentPath
                ptrCommand.ObjectToProcess = message

                '*** Place Command Into Send Form & Send ***
                ptrForm.SendObject = ptrCommand
                ptrForm.SendOnShowDialog = True
                ptrForm.ExpectedReturnCommand = "FILEIO_DIRECTORYREMOVED"
                ptrForm.ShowDialog()

                '*** Process response if recieved ***
                If (Not (ptrForm.TimedOutFlag)) AndAlso (ptrForm.ReturnObject IsNot Nothing) _
                    AndAlso TypeOf (ptrForm.ReturnObject) Is PelreTo.PririRia.CRProcessCommand _
                    AndAlso TypeOf (CType(ptrForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess) _
                    Is PelreTo.PririRia.CRSimpleMessage Then

                    '*** Process Response ***
                    message = CType(CType(ptrForm.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PririRia.CRSimpleMessage)
                    ' "OK" rebuilds the tree, which also drops the removed node and selects the
                    ' root.
                    If message.Message = "OK" Then
                        'Reload data...
                        RefreshJobsDirectory()
                    Else
                        ' The server's reply text is shown as the warning.
                        MsgBox(message.Message, msgBoxStyle.OkOnly, "Warning")
                    End If
                End If


            Catch ex As System.Exception
                MsgBox(ex.Message, msgBoxStyle.Information, "Error")
            Finally

                '*** Clean Up Items ***
                If ptrForm IsNot Nothing Then
                    ptrForm.Reset(ptrConn, 30)
                    ptrForm.UnHookEvents()
                    ptrForm.Dispose()
                    ptrForm = Nothing
                End If

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Tells the user how to move a job while the pointer is over the job list.
    ''' </summary>
    Private Sub JobsList_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles JobsList.MouseEnter
        lblStatus.Text = "To move a job, drag and drop it into the destination folder"
    End Sub

    Private Sub JobsList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles JobsList.MouseLeave
        ' Clears the hint as soon as the pointer leaves the list.
        lblStatus.Text = ""
    End Sub

    ''' <summary>
    ''' Shared by every instance of this form, and created again if it has been disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As Form

    ''' <summary>
    ''' ShowHelp is given one shared hidden parent form. Any failure to open the help file is
    ''' ignored.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Created only when none exists or the old one is disposed, so repeated clicks reuse
            ' one owner.
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            ' Opens the table of contents of the same help file that Load pointed the help
            ' provider at.
            Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", HelpNavigator.TableOfContents)
        Catch exp As Exception
            'shh...
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Closing raises the Closing event, where the notice about moved jobs is shown.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows a notice about references to the old job locations if any move succeeded during this
    ''' session. It never cancels the close.
    ''' </summary>
    Private Sub JobMaintenance_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim s As String
        Dim a As String = vbNewLine
        ' Stays True from the first successful move, so one notice covers every move made.
        If m_JobWasMoved = True Then
            s = "Please note:  Batch Code may reference jobs by path location" & a
            s = s & "and Sequence Jobs bind to a job's location during compilation." & a & a
            s = s & "If the job(s) you moved are referenced by a batch code object," & a
            s = s & "or are being called in a Sequence job via the Run Job object" & a
            s = s & "then you will either need to modify the code in the batch code object" & a
            s = s & "and/or re-compile the Sequence Job to reference the job's new location"
            MsgBox(s, MsgBoxStyle.Information, "Informational")
        End If
    End Sub
#End Region

End Class
End Namespace
