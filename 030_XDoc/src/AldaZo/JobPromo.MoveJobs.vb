' Moves jobs dropped from one tree onto the other tree of the promotion form, copying each job
' between two server connections and application domains. The drop handler hands the dragged nodes
' and the drop target to MoveJobs. MoveJobs maps the form's two sides onto a source and a
' destination, builds each side's Jobs folder from the selected application domain, and takes each
' dragged job through these steps: open on the source, retarget the domain, check for duplicates,
' save on the destination, sync parameters, copy XML schema files and compile. Results are
' gathered for one summary at the end. The remote helpers send commands through a hidden
' CRSendAndWaitForm, wait for a named reply command, and release the form in Finally.
Imports System.IO
Imports System.Xml
Imports PelreTo.PririRia
Imports LanraTor.LanraTor

Namespace AldaZo
Partial Public Class JobPromo
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Drag N Drop Jobs"

    ''' <summary>
    ''' Runs only for drops on the left tree, so the dragged nodes come from the right tree and are
    ''' moved right-to-left; afterwards the job directory is refreshed and the drop folder is
    ''' expanded again.
    ''' </summary>
    Private Sub LeftTree_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles LeftTree.DragDrop
        Try
            Me.Cursor = Cursors.WaitCursor

            ' A drop whose data is not a JobPromoDragObject is ignored without any message.
            If e.Data.GetDataPresent("XDoc.AldaZo.JobPromoDragObject", False) Then

                Dim al As ArrayList = CType(e.Data.GetData("XDoc.AldaZo.JobPromoDragObject"), JobPromoDragObject).Nodes
                Dim DestinationNode As TreeNode
                ' The drag event gives screen coordinates, so they are turned into tree client
                ' coordinates before hit testing.
                Dim point As System.Drawing.Point = Me.LeftTree.PointToClient(New Point(e.X, e.Y))
                DestinationNode = Me.LeftTree.GetNodeAt(point)

                'nothing was selected, try and drop it on the top node...
                If DestinationNode Is Nothing Then
                    ' A drop on empty space falls back to the root node; with an empty tree
                    ' DestinationNode stays Nothing, and MoveJobs then asks the user to drop on an
                    ' existing folder.
                    If Me.LeftTree.Nodes.Count > 0 Then
                        DestinationNode = Me.LeftTree.Nodes(0)
                    End If
                End If
                ' The target is kept as a path string so the same folder can be found and expanded
                ' again after the tree is refreshed.
                Dim ReSelectPath As String = ""
                If DestinationNode Is Nothing = False Then ReSelectPath = DestinationNode.FullPath

                ' RightToLeft makes the right tree the source and the left tree the destination.
                Me.MoveJobs(JobPromo.MoveDirections.RightToLeft, al, DestinationNode)
                Me.lsRefreshJobsDirectory()

                If Me.LeftTree.Nodes Is Nothing = False Then
                    If Me.LeftTree.Nodes.Count > 0 AndAlso Me.LeftTree.Nodes(0) Is Nothing = False Then
                        'expand the appropriate paths
                        Me.ExpandFullTreePath(Me.LeftTree.Nodes(0), ReSelectPath)
                    End If
                End If

            End If

        Catch ex As Exception
            ' The wait cursor is cleared before the message box so the dialog is not shown under a
            ' busy cursor; Finally clears it again on every path.
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Inside this method the l_ locals always mean the source side and the r_ locals the
    ''' destination side, whichever form side they map to. A drop on a job node is redirected to its
    ''' folder. Each job that is saved, or rejected as a duplicate, adds an entry to CompileErrors,
    ''' and the summary counts those entries. Exceptions outside the inner Try blocks end the whole
    ''' batch, and jobs already saved are not rolled back.
    ''' </summary>
    Private Sub MoveJobs(ByVal MoveDirection As JobPromo.MoveDirections, ByVal al As ArrayList, ByVal DestinationNode As TreeNode)
        Dim LeftAppDomain As LanraTor.LanraTor.CRApplicationDomain
        Dim l_sFullDestPath, r_sFullDestPath As String
        Dim l_Array() As LanraTor.LanraTor.CRApplicationDomain
        Dim l_sReturnStatus As String
        Dim r_Array() As LanraTor.LanraTor.CRApplicationDomain
        Dim r_AppDomain As LanraTor.LanraTor.CRApplicationDomain
        Dim r_tree As LanraTor.CRMultiSelectTreeView
        Dim l_tree As LanraTor.CRMultiSelectTreeView
        Dim r_cboAppDomains As ComboBox
        Dim l_cboAppDomains As ComboBox
        Dim r_svrConn As SmartConnection
        Dim l_svrConn As SmartConnection
        Dim sNewLine As String = vbNewLine
        Dim MsgBoxTitle As String = ""
        Dim MsgBoxText As String = ""
        Dim d As RemoteDesignObject

        Dim l_FileToOpenNameXML As String = ""

        Dim l_sParentPath As String = ""
        Dim l_sFullDestPathXML As String = ""
        Dim r_sFullDestPathXML As String = ""
        Dim l_sDestParentPath As String = ""

        Dim SelectedNodesWithNoChildren As Integer = 0
        Dim ValidateDirectoryOK As Boolean
        Dim FileAlreadyExistsInADifferentFolder As Boolean
        Dim FolderWhereJobLives As String
        Dim FileAlreadyExists As Boolean = False
        Dim m As MsgBoxYesYesToAllNo
        Dim YesToAllClicked As Boolean = False
        Dim WriteOK As Boolean = True
        Dim EDISchema_FilePath As String = ""
        Dim EDISchema_FileText As String = ""
        Dim EDISchemaReturnObject As ArrayList
        Dim EDIFileObject As EDIFileObject
        Dim ErrorCount As Integer

        Dim UploadCompiledJob As UploadCompiledJob
        Dim UploadCompiledJobs As UploadCompiledJobs
        Dim CompileErrors As CompilationReturnObjects
        Dim CompileReturnObject As CompilationReturnObject
        Dim LeftJob As CRJobWorld
        Dim RightJob As CRJobWorld
        Dim RightJobParamObj As LanraTor.LanraTor.CRParametersCollection
        Dim LeftJobParamObj As LanraTor.LanraTor.CRParametersCollection
        Dim muc As SelectCompilerErrorsByJob
        Dim node As System.Windows.Forms.TreeNode

        ' The progress bar starts at zero; later calls pass c (total) and p (current position) so
        ' the bar advances per dragged node.
        UpdateStatusBar("Starting Process...", 0)

        ' c first holds the number of dragged nodes for progress and is reused later as the number
        ' of collected results; p is the 1-based position of the node being processed.
        Dim c As Integer = 0
        Dim p As Integer = 0

        Try

            ' Both connections are checked before anything is read or written; if either fails
            ' validation, no job is touched.
            If Me.ValidateConnection(l_ServerConnection, True, "Left") = False Then
                Return
            End If
            If Me.ValidateConnection(r_ServerConnection, True, "Right") = False Then
                Return
            End If

            ' The mapping swaps arrays, trees, combo boxes and connections together. LeftToRight
            ' reads from the left and writes to the right; RightToLeft does the reverse. Any other
            ' value would leave every side unset.
            Select Case MoveDirection

                Case MoveDirections.LeftToRight
                    l_Array = l_AppDomains
                    l_tree = Me.LeftTree
                    l_cboAppDomains = Me.cboAppDomainsLeft
                    l_svrConn = l_ServerConnection

                    r_Array = r_AppDomains
                    r_tree = Me.RightTree
                    r_cboAppDomains = Me.cboAppDomainsRight
                    r_svrConn = r_ServerConnection

                Case MoveDirections.RightToLeft
                    l_Array = r_AppDomains
                    l_tree = Me.RightTree
                    l_cboAppDomains = Me.cboAppDomainsRight
                    l_svrConn = r_ServerConnection

                    r_Array = l_AppDomains
                    r_tree = Me.LeftTree
                    r_cboAppDomains = Me.cboAppDomainsLeft
                    r_svrConn = l_ServerConnection

            End Select

            ' Image index 2 or 3 marks a job node, here and in the job filter below; dropping onto
            ' a job targets the folder that holds it.
            If DestinationNode Is Nothing = False AndAlso (DestinationNode.SelectedImageIndex = 2 Or DestinationNode.SelectedImageIndex = 3) Then
                DestinationNode = DestinationNode.Parent 'user set to drop on parent node if they selected a job.
            End If

            If DestinationNode Is Nothing = False Then

                l_sFullDestPath = ""
                MsgBoxTitle = ""
                Dim i As Integer

                'right dest append path
                For i = 0 To r_Array.GetUpperBound(0)
                    If r_cboAppDomains.SelectedItem.ToUpper = r_Array(i).m_ApplicationDomainName.ToUpper Then
                        r_AppDomain = r_Array(i)
                        l_sFullDestPath = r_Array(i).m_FilePath
                        MsgBoxTitle = r_Array(i).m_ApplicationDomainName
                        ' Assumes m_FilePath is not empty; a trailing backslash is added only when
                        ' missing, so "D:\Apps\" and "D:\Apps" build the same path.
                        If l_sFullDestPath.Chars(l_sFullDestPath.Length - 1) <> "\" Then
                            l_sFullDestPath &= "\"
                        End If
                        r_sFullDestPath = l_sFullDestPath & MsgBoxTitle.Trim & "\Jobs\"
                    End If
                Next i

                ' Despite its name, l_sFullDestPath from here on holds the source domain's Jobs
                ' folder, built the same way as the destination's.
                l_sFullDestPath = ""
                MsgBoxTitle = ""
                'left dest append path
                For i = 0 To l_Array.GetUpperBound(0)
                    If l_cboAppDomains.SelectedItem.ToUpper = l_Array(i).m_ApplicationDomainName.ToUpper Then
                        LeftAppDomain = l_Array(i)
                        l_sFullDestPath = l_Array(i).m_FilePath
                        MsgBoxTitle = l_Array(i).m_ApplicationDomainName
                        If l_sFullDestPath.Chars(l_sFullDestPath.Length - 1) <> "\" Then
                            l_sFullDestPath &= "\"
                        End If
                        l_sFullDestPath &= MsgBoxTitle.Trim & "\Jobs\"
                    End If
                Next i

                'validate they didn't move them to the same server and app domain
                If Me.IsSameAppDomainAndServer(l_svrConn.HostName, r_svrConn.HostName, LeftAppDomain.m_ApplicationDomainName, r_AppDomain.m_ApplicationDomainName) = True Then
                    MsgBoxText = "You cannot copy jobs between the same two Servers" & sNewLine
                    MsgBoxText = MsgBoxText & "and Application Domains. Use the Server/Job Maintenance" & sNewLine
                    MsgBoxText = MsgBoxText & "menu option instead, which allows you to move jobs"
                    MsgBox(MsgBoxText, MsgBoxStyle.Information, "Validation")
                    Exit Sub
                End If

                Dim alOriginalSelectedNodes As ArrayList

                ' One result is collected per attempted job, including the results made up for
                ' duplicate rejections, and all are shown in the summary at the end.
                CompileErrors = New CompilationReturnObjects
                If al Is Nothing = False Then
                    If al.Count > 0 Then

                        alOriginalSelectedNodes = New ArrayList()

                        ' For each dragged folder (not job) node, its descendants are added to the
                        ' source tree's selection, but only if no empty group is selected under
                        ' it, as counted by CountSelectedNodesWithNoChildren.
                        For Each DraggedNode As TreeNode In al
                            If DraggedNode.SelectedImageIndex <> 2 And DraggedNode.SelectedImageIndex <> 3 Then
                                SelectedNodesWithNoChildren = 0
                                'first check for any groups with no jobs
                                l_tree.CountSelectedNodesWithNoChildren(DraggedNode, SelectedNodesWithNoChildren)

                                If SelectedNodesWithNoChildren = 0 Then
                                    l_tree.GetAllChildNodesRecursively(DraggedNode, alOriginalSelectedNodes)
                                End If
                            End If
                        Next

                        For Each node In alOriginalSelectedNodes
                            If l_tree.SelectedNodes.Contains(node) = False Then
                                l_tree.SelectedNodes.Add(node)
                            End If
                        Next

                        ' The selection is repainted and pending messages are pumped so the user
                        ' sees the expanded selection before the long, blocking move loop starts.
                        l_tree.RefreshSelectedNodes()
                        Application.DoEvents()

                        c = al.Count

                        For Each DraggedNode As TreeNode In al

                            p += 1

                            ' Only job nodes are moved; folder nodes in the dragged list are
                            ' skipped, but they still advance p, so progress reflects every
                            ' dragged node.
                            If DraggedNode.ImageIndex = 2 Or DraggedNode.ImageIndex = 3 Then

                                'build the l_fullpathnamneXML
                                l_sFullDestPathXML = DraggedNode.FullPath

                                ' FullPath uses the tree's "\" separator, so removing five
                                ' characters strips "Jobs\". Example: "Jobs\A\Job1" becomes
                                ' "A\Job1", the relative name becomes "A\Job1.XML", and the source
                                ' file becomes "D:\Apps\Sales\Jobs\A\Job1.XML".
                                If l_sFullDestPathXML.Length >= 5 Then
                                    l_sFullDestPathXML = l_sFullDestPathXML.Remove(0, 5)    'get rid of leading \jobs
                                End If
                                l_FileToOpenNameXML = l_sFullDestPathXML & ".XML"
                                l_sFullDestPathXML = l_sFullDestPath & l_sFullDestPathXML & ".XML" 'change the path to the new name

                                ' The source tree supplies a parent path for the dragged node;
                                ' when it is not empty, a trailing backslash is ensured so the job
                                ' name can be appended.
                                l_sDestParentPath = l_tree.BuildSelectedParentPath(DraggedNode)
                                'add \ to path
                                If l_sDestParentPath.Length >= 1 Then
                                    If l_sDestParentPath.Chars(l_sDestParentPath.Length - 1) <> "\" Then
                                        l_sDestParentPath &= "\"
                                    End If
                                End If

                                ' The drop folder's path is made relative to Jobs. "Jobs\X"
                                ' becomes "X\". The root's FullPath "Jobs" is only four
                                ' characters, so it is not trimmed, and the check below turns it
                                ' into "" instead.
                                l_sParentPath = DestinationNode.FullPath  'jobs\a\b    'user selected parentpath
                                If l_sParentPath.Length >= 5 Then
                                    l_sParentPath = l_sParentPath.Remove(0, 5)           'get rid of leading \jobs
                                    If l_sParentPath.Chars(l_sParentPath.Length - 1) <> "\" Then
                                        l_sParentPath &= "\"
                                    End If
                                End If

                                If l_sParentPath.ToUpper = "JOBS" Then
                                    l_sParentPath = ""
                                End If

                                ' The dragged node's parent path is appended under the drop
                                ' folder. Example: drop folder "X\" and parent path "A\" give
                                ' "X\A\".
                                l_sParentPath &= l_sDestParentPath

                                'build the r_sfullpathname
                                r_sFullDestPathXML = l_sParentPath & DraggedNode.Text & ".XML"
                                ' l_sParentPath is reused as the full destination file. Example:
                                ' root "E:\Apps\Prod\Jobs\" with "X\A\" and job "Job1" gives
                                ' "E:\Apps\Prod\Jobs\X\A\Job1.XML".
                                l_sParentPath = r_sFullDestPath & l_sParentPath & DraggedNode.Text & ".XML" 'change the path to the new name

                                ' Each CRJobWorld is built from a full design path plus the domain
                                ' name and root. It supplies the JobName, PathOnly,
                                ' ParameterFileName, ExePathOnly and JobDesignFile values used in
                                ' the remaining steps for this job.
                                LeftJob = New CRJobWorld(l_sFullDestPathXML, LeftAppDomain.m_ApplicationDomainName, LeftAppDomain.m_FilePath)
                                RightJob = New CRJobWorld(l_sParentPath, r_AppDomain.m_ApplicationDomainName, r_AppDomain.m_FilePath)

                                'add the newly created directory to the directories array to be created.
                                UpdateStatusBar("Moving: " & LeftJob.JobName, c, p)
                                l_sReturnStatus &= l_sParentPath & sNewLine

                                'move the jobs level directory
                                ValidateDirectoryExists(r_svrConn, RightJob.PathOnly)

                                'get the job into memory from the l_dest
                                UpdateStatusBar("Opening: " & LeftJob.JobName, c, p)

                                d = Nothing
                                ' Cleared first so the previous job's document cannot carry over
                                ' into this iteration.
                                d = OpenDesignDocument(l_svrConn, Me.ServerWaitTime, LeftJob)

                                'move the job's El. Doc-app domain from one to another
                                If LeftJob.AppDomainName.ToUpper <> RightJob.AppDomainName.ToUpper Then
                                    d = Me.ChangeJobDomain(d, RightJob.AppDomainName)
                                End If

                                'Save the Job to r_dest
                                UpdateStatusBar("Saving: " & LeftJob.JobName, c, p)

                                FileAlreadyExistsInADifferentFolder = False
                                FolderWhereJobLives = ""
                                ' A True result means the job name already lives in another folder
                                ' of the destination domain, named in FolderWhereJobLives; that
                                ' job is refused. FileAlreadyExists, declared outside the loop and
                                ' passed here, drives the overwrite prompt in the other branch.
                                FileAlreadyExistsInADifferentFolder = Me.IsDuplicateJob(r_svrConn, Me.ServerWaitTime, RightJob, r_AppDomain, FolderWhereJobLives, FileAlreadyExists)
                                If FileAlreadyExistsInADifferentFolder = True Then
                                    ' A result is built by hand so this refusal is listed in the
                                    ' final summary. HasErrors is set so the summary counts it,
                                    ' even though the single error is also flagged as a warning.
                                    CompileReturnObject = New CompilationReturnObject
                                    CompileReturnObject.JobName = RightJob.JobName
                                    CompileReturnObject.Status = "Error"
                                    Dim cerror As CRCompilerError = New CRCompilerError
                                    cerror.Column = 1
                                    cerror.ErrorNumber = -1
                                    cerror.ErrorText = "Job already exists in a different folder [" & FolderWhereJobLives & "]"
                                    cerror.FileName = ""
                                    cerror.IsOtherError = True
                                    cerror.IsWarning = True
                                    cerror.Line = 1
                                    'if they dont already have a collection of errors
                                    If CompileReturnObject.CompileErrors Is Nothing Then CompileReturnObject.CompileErrors = New CRCompilerErrorCollection
                                    CompileReturnObject.CompileErrors.Add(cerror)
                                    CompileReturnObject.CompileErrors.HasErrors = True
                                    CompileReturnObject.Output = "Job already exists in a different folder [" & FolderWhereJobLives & "]" & sNewLine
                                    CompileReturnObject.Output &= "Unable to move job and create two copies of the same job name in two different folders"
                                    'add it to the collection of errors
                                    CompileErrors.Add(CompileReturnObject)
                                    UpdateStatusBar("Job Not Promoted: " & LeftJob.JobName, c, p)
                                Else

                                    ' Write rules: a new file is always written. An existing file
                                    ' is written after Yes, or without asking once YesToAll has
                                    ' been chosen for this batch. No skips only this job. Cancel
                                    ' jumps to CanceledNow, so later jobs are skipped but the
                                    ' summary still covers those already processed.
                                    WriteOK = False
                                    If FileAlreadyExists = True Then
                                        If YesToAllClicked = True Then
                                            WriteOK = True
                                        Else

                                            m = New MsgBoxYesYesToAllNo("Overwrite: " & RightJob.JobName & "?", "Job exists")
                                            m.ShowDialog()
                                            Select Case m.Answer
                                                Case MsgBoxYesYesToAllNo.Answers.Cancel
                                                    WriteOK = False
                                                    UpdateStatusBar("Operation canceled...", 0)
                                                    GoTo CanceledNow
                                                Case MsgBoxYesYesToAllNo.Answers.No
                                                    WriteOK = False
                                                Case MsgBoxYesYesToAllNo.Answers.Yes
                                                    WriteOK = True
                                                Case MsgBoxYesYesToAllNo.Answers.YesToAll
                                                    WriteOK = True
                                                    YesToAllClicked = True
                                            End Select
                                        End If
                                    Else
                                        WriteOK = True
                                    End If

                                    If WriteOK = True Then

                                        ' If the save fails, the rest of this job's steps are
                                        ' skipped (parameters, schemas, compile) and no result is
                                        ' added for it.
                                        ValidateDirectoryOK = SaveDesignDocument(r_svrConn, Me.ServerWaitTime, d, RightJob)
                                        If ValidateDirectoryOK = False Then
                                            UpdateStatusBar("Job Not Promoted: " & LeftJob.JobName, c, p)
                                            Continue For
                                        End If

                                        'copy the job parameters
                                        UpdateStatusBar("Syncronizing Parameters: " & LeftJob.JobName, c, p)
                                        ' Parameter failures are swallowed so a job that saved is
                                        ' still carried through the schema and compile steps. Both
                                        ' collections are fetched, SyncParams is given source then
                                        ' destination, and the destination collection is written
                                        ' back.
                                        Try
                                            LeftJobParamObj = GetJobParameters(l_svrConn, LeftJob.ParameterFileName, Me.ServerWaitTime)
                                            RightJobParamObj = GetJobParameters(r_svrConn, RightJob.ParameterFileName, Me.ServerWaitTime)
                                            SyncParams(LeftJobParamObj, RightJobParamObj)
                                            SetJobParameters(r_svrConn, RightJob.ParameterFileName, RightJobParamObj, ServerWaitTime)
                                        Catch ex As Exception
                                        End Try

                                        'add the edi schema to the select list...
                                        UpdateStatusBar("Processing EDI Schema's: " & LeftJob.JobName, c, p)

                                        ' The XML files in the source job's executable folder are
                                        ' copied to the same names in the destination's executable
                                        ' folder; any failure here is ignored.
                                        Try
                                            EDISchemaReturnObject = GetEDISchemaFileIfExists(l_svrConn, Me.ServerWaitTime, LeftJob.ExePathOnly)
                                            If EDISchemaReturnObject Is Nothing = False Then

                                                For Each EDIFileObject In EDISchemaReturnObject
                                                    ' A schema whose read failed has no text and is
                                                    ' skipped, so no empty file is written for it.
                                                    If EDIFileObject.EDIFileText Is Nothing = True Then Continue For
                                                    ' After a successful read GetEDISchemaFileIfExists
                                                    ' leaves only the bare file name, which is joined
                                                    ' onto the destination ExePathOnly; blank names are
                                                    ' not written.
                                                    If EDIFileObject.EDIFileName.Trim() <> "" Then
                                                        SaveEDISchemaFile(r_svrConn, Me.ServerWaitTime, RightJob.ExePathOnly & EDIFileObject.EDIFileName, EDIFileObject.EDIFileText)
                                                    End If
                                                Next
                                            End If
                                        Catch ex As Exception
                                            'ok... don't worry about it.
                                        End Try

                                        'compile it so it exists in the cache properly....
                                        UpdateStatusBar("Compiling: " & LeftJob.JobName, c, p)

                                        'recompile the job
                                        UploadCompiledJobs = Nothing
                                        UploadCompiledJob = Nothing
                                        UploadCompiledJobs = New UploadCompiledJobs
                                        UploadCompiledJob = New UploadCompiledJob
                                        UploadCompiledJob.FilePath = RightJob.JobDesignFile
                                        UploadCompiledJob.AppDomain = RightJob.AppDomainName
                                        UploadCompiledJob.AppDomainPath = RightJob.AppDomainPath
                                        UploadCompiledJob.CompileAsEXE = True
                                        UploadCompiledJob.JobName = RightJob.JobName
                                        UploadCompiledJobs.Add(UploadCompiledJob)

                                        CompileReturnObject = CompileJob(r_svrConn, Me.ServerWaitTime, UploadCompiledJobs)

                                        ' CompileJob's result is stored as returned, even Nothing;
                                        ' the summary loop skips Nothing entries.
                                        CompileErrors.Add(CompileReturnObject)

                                        UpdateStatusBar("Job Promoted: " & LeftJob.JobName, c, p)
                                    End If
                                End If
                            End If

                        Next

                    End If
                End If
' The label sits inside the destination branch, so both normal completion and Cancel reach the
' summary.
CanceledNow:
                UpdateStatusBar("Promotion Completed...", 100)
                c = 0
                ErrorCount = 0
                'Show any errors if there were errors
                For Each CompileReturnObject In CompileErrors
                    c = c + 1
                    If CompileReturnObject Is Nothing = False Then
                        If CompileReturnObject.CompileErrors.HasErrors = True Or CompileReturnObject.CompileErrors.HasWarnings = True Then
                            ErrorCount += 1
                        End If
                    End If
                Next

                If ErrorCount > 0 Then
                    Dim msg As String = ErrorCount.ToString & " of " & c.ToString & " had compilation errors." & sNewLine & sNewLine
                    msg &= "Would you like to review the errors now?"
                    If MsgBox(msg, MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "Validation") = MsgBoxResult.Yes Then
                        ' The viewer gets the whole collection, not just the failing entries.
                        muc = New SelectCompilerErrorsByJob(CompileErrors)
                        muc.ShowDialog()
                    End If
                End If

            Else
                ' Reached only when there is no destination folder, that is, a drop on an empty
                ' tree.
                MsgBox("Please drag the item to an existing folder", MsgBoxStyle.Information, "Validation")
            End If

        Catch ex As Exception
            ' Any exception that ends the batch is reported once; the status bar is reset so it
            ' does not show stale progress.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            UpdateStatusBar("Error Occurred...", 0)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Works in two phases. First a SENDDIRECTORYINFO request lists JobPath, and every file with an
    ''' .XML extension, in any case, becomes an EDIFileObject with its full name. Then each file is
    ''' read with FILEIO_READTEXTFILE. The list is returned even if empty, and an entry whose read
    ''' failed keeps a Nothing text.
    ''' </summary>
    Public Function GetEDISchemaFileIfExists(ByVal svr As SmartConnection, ByVal WaitTime As Integer, ByVal JobPath As String) As ArrayList
        Dim qf As CRSendAndWaitForm
        Dim server As CRServerDirectoryInfo
        Dim fi As FileInfo

        Dim Output As String = ""
        Dim cdo As CRProcessCommand
        Dim HasEDIExt As Boolean = False
        Dim files As ArrayList = New ArrayList()
        Dim sm As CRSimpleMessage = Nothing
        Dim f As EDIFileObject
        Dim ReturnStatus As Boolean = True

        Try
            Dim FileName As String = ""
            qf = New CRSendAndWaitForm(svr, WaitTime)
            Dim requestMsg As New CRSimpleMessage(JobPath)
            cdo = New CRProcessCommand("SENDDIRECTORYINFO", CRProcessCommand.CRCommandState.InputData)
            cdo.ObjectToProcess = requestMsg

            qf.SendObject = cdo
            qf.SendOnShowDialog = True
            qf.HideWindow = True

            qf.ExpectedReturnCommand = "PROCESSDIRECTORYINFO"
            qf.ShowDialog()

            ' A timeout, a missing reply or an unexpected reply type all leave the list empty, so
            ' the second phase does no work.
            If qf.TimedOutFlag = False Then
                If qf.ReturnObject Is Nothing = False Then
                    If TypeOf qf.ReturnObject Is CRProcessCommand = True Then
                        If TypeOf CType(qf.ReturnObject, CRProcessCommand).ObjectToProcess Is CRServerDirectoryInfo Then
                            server = CType(CType(qf.ReturnObject, CRProcessCommand).ObjectToProcess, CRServerDirectoryInfo)
                            If server Is Nothing = False Then
                                If server.ServerFiles Is Nothing = False Then
                                    For Each fi In server.ServerFiles
                                        ' Extension is compared after ToUpper, so ".xml" and
                                        ' ".Xml" match as well.
                                        If fi.Extension Is Nothing = False Then
                                            If fi.Extension.ToUpper = ".XML" Then
                                                FileName = fi.FullName
                                                'read this file into the Return Object as well
                                                HasEDIExt = True
                                                f = New EDIFileObject()
                                                f.EDIFileName = FileName
                                                files.Add(f)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' HasEDIExt only records that at least one XML file was found.
            If HasEDIExt = True Then
                HasEDIExt = False
                For Each f In files
                    ' The previous form is reset, unhooked and disposed before a new one is
                    ' created, so every request uses its own fresh form.
                    If qf Is Nothing = False Then
                        qf.Reset(svr, WaitTime)
                        qf.UnHookEvents()
                        qf.Dispose()
                        qf = Nothing
                    End If
                    qf = New CRSendAndWaitForm(svr, WaitTime)
                    requestMsg = New CRSimpleMessage(f.EDIFileName)
                    cdo = New CRProcessCommand("FILEIO_READTEXTFILE", CRProcessCommand.CRCommandState.InputData)
                    cdo.ObjectToProcess = requestMsg

                    qf.SendObject = cdo
                    qf.SendOnShowDialog = True
                    qf.HideWindow = True

                    qf.ExpectedReturnCommand = "PROCESSREADTEXTFILE"
                    qf.ShowDialog()

                    If qf.TimedOutFlag = False Then
                        If qf.ReturnObject Is Nothing = False Then
                            If TypeOf qf.ReturnObject Is CRProcessCommand = True Then
                                If TypeOf CType(qf.ReturnObject, CRProcessCommand).ObjectToProcess Is CRSimpleMessage Then
                                    sm = CType(CType(qf.ReturnObject, CRProcessCommand).ObjectToProcess, CRSimpleMessage)
                                    ' The name is cut to the bare file name only once a
                                    ' CRSimpleMessage reply arrives; after a timeout the entry
                                    ' keeps its full server path.
                                    FileName = System.IO.Path.GetFileName(f.EDIFileName)
                                    f.EDIFileName = FileName
                                    If sm Is Nothing = False AndAlso sm.Message Is Nothing = False Then
                                        ' A blank reply or one starting with "ERROR:" counts as a
                                        ' failed read, so EDIFileText stays Nothing and the caller
                                        ' skips the file.
                                        If sm.Message.Trim <> "" AndAlso sm.Message.StartsWith("ERROR:") = False Then
                                            Output = sm.Message
                                            f.EDIFileText = Output
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            ' Exceptions go on to the caller after Finally has released the form.
            Throw ex
        Finally
            ' Releases whichever form is current, on success or failure, so no hidden form is left
            ' hooked to the connection.
            If qf Is Nothing = False Then
                qf.Reset(svr, WaitTime)
                qf.UnHookEvents()
                qf.Dispose()
                qf = Nothing
            End If
        End Try
        Return files
    End Function

    ''' <summary>
    ''' Sends FILEIO_WRITETEXTFILE with the target path as the message and the text in UDF1. The
    ''' result is False only when the reply message equals "FALSE", ignoring case. A blank reply is
    ''' treated as "True", and since ReturnStatus starts True, a timeout or other reply also returns
    ''' True.
    ''' </summary>
    Public Function SaveEDISchemaFile(ByVal svr As SmartConnection, ByVal WaitTime As Integer, ByVal FilePath As String, ByVal EDIFileText As String) As Boolean
        Dim qf As CRSendAndWaitForm
        Dim cdo As CRProcessCommand
        Dim sm As CRSimpleMessage = Nothing
        Dim ReturnStatus As Boolean = True

        Try
            qf = New CRSendAndWaitForm(svr, WaitTime)
            'the udf1 property will contain the xml schema in text form
            Dim requestMsg As New CRSimpleMessage(FilePath)
            requestMsg.UDF1 = EDIFileText
            cdo = New CRProcessCommand("FILEIO_WRITETEXTFILE", CRProcessCommand.CRCommandState.InputData)
            cdo.ObjectToProcess = requestMsg

            qf.SendObject = cdo
            qf.SendOnShowDialog = True
            qf.HideWindow = True

            qf.ExpectedReturnCommand = "PROCESSWRITETEXTFILE"
            qf.ShowDialog()

            If qf.TimedOutFlag = False Then
                If qf.ReturnObject Is Nothing = False Then
                    If TypeOf qf.ReturnObject Is CRProcessCommand = True Then
                        If TypeOf CType(qf.ReturnObject, CRProcessCommand).ObjectToProcess Is CRSimpleMessage Then
                            sm = CType(CType(qf.ReturnObject, CRProcessCommand).ObjectToProcess, CRSimpleMessage)
                            ReturnStatus = True
                            If sm Is Nothing = False AndAlso sm.Message Is Nothing = False Then
                                If sm.Message.Trim = "" Then
                                    sm.Message = "True"
                                End If
                                If sm.Message.ToUpper = "FALSE" Then
                                    ReturnStatus = False
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            If qf Is Nothing = False Then
                qf.Reset(svr, WaitTime)
                qf.UnHookEvents()
                qf.Dispose()
                qf = Nothing
            End If
        End Try
        Return ReturnStatus
    End Function

    ''' <summary>
    ''' Requests a job's parameter collection with ADMIN_REQUESTJOBPARAMETERS and returns Nothing on
    ''' a timeout or any reply that does not carry a CRParametersCollection.
    ''' </summary>
    Public Function GetJobParameters(ByVal svr As SmartConnection, ByVal ParameterFileName As String, ByVal WaitTime As Integer) As LanraTor.LanraTor.CRParametersCollection
        Dim qf As CRSendAndWaitForm
        Dim cdo As CRProcessCommand
        Dim cro As LanraTor.LanraTor.CRParametersCollection = Nothing
        Dim ReturnStatus As Boolean = True
        Try
            qf = New CRSendAndWaitForm(svr, WaitTime)
            Dim requestMsg As New CRSimpleMessage(ParameterFileName)
            cdo = New CRProcessCommand("ADMIN_REQUESTJOBPARAMETERS", CRProcessCommand.CRCommandState.InputData)
            cdo.ObjectToProcess = requestMsg

            qf.SendObject = cdo
            qf.SendOnShowDialog = True
            qf.HideWindow = True

            qf.ExpectedReturnCommand = "PROCESSJOBPARAMETERS"
            qf.ShowDialog()

            If qf.TimedOutFlag = False Then
                If qf.ReturnObject Is Nothing = False Then
                    ' AndAlso makes sure the inner cast runs only after the outer reply is known
                    ' to be a CRProcessCommand.
                    If TypeOf qf.ReturnObject Is CRProcessCommand AndAlso TypeOf CType(qf.ReturnObject, CRProcessCommand).ObjectToProcess Is LanraTor.LanraTor.CRParametersCollection Then
                        cro = CType(CType(qf.ReturnObject, CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRParametersCollection)
                    End If
                End If
            End If

        Catch ex As Exception
            Throw ex
        Finally
            If qf Is Nothing = False Then
                qf.Reset(svr, WaitTime)
                qf.UnHookEvents()
                qf.Dispose()
                qf = Nothing
            End If
        End Try
        Return cro
    End Function

    ''' <summary>
    ''' Saves a parameter collection with ADMIN_SAVEJOBPARAMETERS, passing the collection in Obj and
    ''' the file name as the message. No status is returned, so a caller learns of a failure only
    ''' through an exception.
    ''' </summary>
    Public Sub SetJobParameters(ByVal svr As SmartConnection, ByVal ParameterFileName As String, ByVal pc As LanraTor.LanraTor.CRParametersCollection, ByVal WaitTime As Integer)
        Dim qf As CRSendAndWaitForm
        Dim cdo As CRProcessCommand
        Dim sm As CRSimpleMessage
        Dim ReturnStatus As Boolean = True
        Try
            qf = New CRSendAndWaitForm(svr, WaitTime)
            Dim requestMsg As New CRSimpleMessage(ParameterFileName)
            'the obj property will contain the paramcollection...
            requestMsg.Obj = pc
            cdo = New CRProcessCommand("ADMIN_SAVEJOBPARAMETERS", CRProcessCommand.CRCommandState.InputData)
            cdo.ObjectToProcess = requestMsg

            qf.SendObject = cdo
            qf.SendOnShowDialog = True
            qf.HideWindow = True

            qf.ExpectedReturnCommand = "PROCESSSAVEJOBPARAMETERS"
            qf.ShowDialog()

            If qf.TimedOutFlag = False Then
                If qf.ReturnObject Is Nothing = False Then
                    If TypeOf qf.ReturnObject Is CRProcessCommand = True Then
                        If TypeOf CType(qf.ReturnObject, CRProcessCommand).ObjectToProcess Is CRSimpleMessage Then
                            sm = CType(CType(qf.ReturnObject, CRProcessCommand).ObjectToProcess, CRSimpleMessage)
                            If sm Is Nothing = False AndAlso sm.Message Is Nothing = False Then
                                If sm.Message = "OK" Then
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Exceptions go on to the caller after Finally has released the form.
            Throw ex
        Finally
            If qf Is Nothing = False Then
                qf.Reset(svr, WaitTime)
                qf.UnHookEvents()
                qf.Dispose()
                qf = Nothing
            End If
        End Try
    End Sub

End Class 'JobPromo
End Namespace
