' Lets the user pick jobs from a remote application domain's job tree and returns the chosen job
' names. Load starts a timer whose first tick fetches the job tree and then the job status
' collection over the connection, tags each job node with its status, and fills the list from the
' names passed in. The Add and Remove buttons and double-clicks move status items between the tree
' and the list. OK, or answering Yes at the close prompt, rewrites the same ArrayList with the
' listed names and sets Status to True, which the caller reads after the form closes.
Imports PelreTo

Partial Public Class SelectJobsForm

    ''' <summary>
    ''' Application base directory with a trailing backslash, used to locate the help file.
    ''' </summary>
    Dim HelpPath As String
    Private ptrConn As PririRia.SmartConnection
    ''' <summary>
    ''' True only after SaveChanges runs; Load and Cancel reset it to False.
    ''' </summary>
    Dim m_Status As Boolean
    Dim m_CurAppDomain As LanraTor.LanraTor.CRApplicationDomain
    ''' <summary>
    ''' Job name strings; a list passed to the constructor is the caller's own object, so
    ''' SaveChanges clearing and refilling it is visible to the caller.
    ''' </summary>
    Dim m_SelectedJobs As ArrayList
    ''' <summary>
    ''' Set only by a successful status request; while it stays Nothing, LoadSelectedJobs disables
    ''' OK.
    ''' </summary>
    Dim m_JobStatus As LanraTor.LanraTor.CRJobStatusCollection
    ''' <summary>
    ''' Set by any add or remove, and checked in Closing to decide whether to prompt for a save.
    ''' </summary>
    Dim m_ChangedFlag As Boolean
    ''' <summary>
    ''' This flag and m_CancelClicked mark closes started by the buttons, so Closing does not prompt
    ''' a second time.
    ''' </summary>
    Dim m_OkClicked As Boolean
    Dim m_CancelClicked As Boolean

    ''' <summary>
    ''' Only stores the references; the remote requests wait for the first timer tick, which Load
    ''' enables.
    ''' </summary>
    Public Sub New(ByVal conn As PririRia.SmartConnection, ByVal AppDomain As LanraTor.LanraTor.CRApplicationDomain, ByVal SelectedJobs As ArrayList)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ptrConn = conn
        m_CurAppDomain = AppDomain
        m_SelectedJobs = SelectedJobs

    End Sub

    Private Sub SelectJobsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then HelpPath = HelpPath + "\"
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        m_Status = False
        ' The tick handler disables the timer first, so the remote load runs once per Load.
        Timer1.Enabled = True
        m_ChangedFlag = False
        m_OkClicked = False
        m_CancelClicked = False

    End Sub

    Public Property Status() As Boolean
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Boolean)
            m_Status = Value
        End Set
    End Property

    Public ReadOnly Property SelectedJobs() As ArrayList
        Get
            Return m_SelectedJobs
        End Get
    End Property

    ''' <summary>
    ''' Asks the remote for the domain's Jobs folder as a TreeNode and replaces the tree with it,
    ''' attaching job status along the way.
    ''' </summary>
    Private Sub RefreshJobsView()

        Dim ExpectedReturnObject As PririRia.CRProcessCommand
        Dim ReturnProcessCommand As PririRia.CRProcessCommand
        Dim tmpJobNodes As System.Windows.Forms.TreeNode
        Dim SendWaitForm As PririRia.CRSendAndWaitForm = Nothing
        Dim SendFileName As String
        Dim tmpGF As New PririRia.CRGlobalFunctions
        Dim tmpTH As New LanraTor.LanraTor.TreeHelpers

        Dim tmpMessage As PririRia.CRSimpleMessage
        If m_CurAppDomain Is Nothing Then Exit Sub

        Try

            'Request the jobs file from the remote
            SendFileName = m_CurAppDomain.m_FilePath
            If SendFileName.Chars(SendFileName.Length - 1) <> "\"c Then SendFileName = SendFileName + "\"c
            ' For example, a file path of Root and a domain of Dom give Root\Dom\Jobs\; the
            ' separator check above avoids a doubled or missing backslash.
            SendFileName = SendFileName + m_CurAppDomain.m_ApplicationDomainName + "\Jobs\"

            SendWaitForm = New PririRia.CRSendAndWaitForm(ptrConn, 30)
            ExpectedReturnObject = New PririRia.CRProcessCommand("FILEIO_GETJOBSTREENODES", PririRia.CRProcessCommand.CRCommandState.None)
            tmpMessage = New PririRia.CRSimpleMessage(SendFileName)
            tmpMessage.UDF1 = "True"
            tmpMessage.UDF2 = m_CurAppDomain.m_ApplicationDomainName
            ExpectedReturnObject.ObjectToProcess = tmpMessage
            SendWaitForm.SendObject = ExpectedReturnObject
            SendWaitForm.SendOnShowDialog = True
            SendWaitForm.ExpectedReturnCommand = "PROCESSTREENODES"
            ' ShowDialog is modal, so this method does not continue until the wait form closes.
            SendWaitForm.ShowDialog()
            ' The tree is replaced only when the reply did not time out, is a CRProcessCommand and
            ' carries a TreeNode; any other reply leaves the tree unchanged with no message.
            If SendWaitForm.TimedOutFlag = False Then
                'if not timed out process the information...
                If Not (SendWaitForm.ReturnObject Is Nothing) AndAlso TypeOf (SendWaitForm.ReturnObject) Is PririRia.CRProcessCommand Then
                    ReturnProcessCommand = CType(SendWaitForm.ReturnObject, PririRia.CRProcessCommand)

                    If TypeOf (ReturnProcessCommand.ObjectToProcess) Is TreeNode Then
                        tmpJobNodes = CType(CType(SendWaitForm.ReturnObject, PririRia.CRProcessCommand).ObjectToProcess, TreeNode)

                        ' The status pass and the add logic treat ImageIndex above 1 as a job
                        ' node, so the indexes must be built before UpdateNodesWithJobStatus runs.
                        tmpTH.BuildTreeNodeImageIndexes(tmpJobNodes)

                        JobsTree.Nodes.Clear()
                        If Not tmpJobNodes Is Nothing Then
                            ' Runs before the tree is shown, and it sets m_JobStatus, which
                            ' LoadSelectedJobs needs later in the same tick.
                            UpdateNodesWithJobStatus(tmpJobNodes)
                            JobsTree.Nodes.Add(tmpJobNodes)
                            tmpJobNodes.Expand()
                            JobsTree.SelectedNode = tmpJobNodes
                        End If
                    End If


                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        Finally
            ' The wait form is reset, unhooked and disposed whether the request succeeded, timed
            ' out or threw.
            If Not SendWaitForm Is Nothing Then
                SendWaitForm.Reset(ptrConn, 30)
                SendWaitForm.UnHookEvents()
                SendWaitForm.Dispose()
                SendWaitForm = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Makes a second round-trip for the domain's CRJobStatus.xml and applies the returned
    ''' collection to the job nodes.
    ''' </summary>
    Private Sub UpdateNodesWithJobStatus(ByRef JobNodes As TreeNode)
        Dim ExpectedReturnObject As PririRia.CRProcessCommand
        Dim ReturnProcessCommand As PririRia.CRProcessCommand
        Dim ReturnJobStatusColection As LanraTor.LanraTor.CRJobStatusCollection
        Dim SendWaitForm As PririRia.CRSendAndWaitForm = Nothing
        Dim SendFileName As String
        Dim tmpGF As New PririRia.CRGlobalFunctions
        Dim tmpMessage As PririRia.CRSimpleMessage

        If m_CurAppDomain Is Nothing Then Exit Sub
        Try

            'Request the job status file from the remote
            SendFileName = m_CurAppDomain.m_FilePath
            If SendFileName.Chars(SendFileName.Length - 1) <> "\"c Then SendFileName = SendFileName + "\"c
            SendFileName = SendFileName + m_CurAppDomain.m_ApplicationDomainName + "\CRJobStatus.xml"

            SendWaitForm = New PririRia.CRSendAndWaitForm(ptrConn, 30)
            ExpectedReturnObject = New PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", PririRia.CRProcessCommand.CRCommandState.None)
            tmpMessage = New PririRia.CRSimpleMessage(SendFileName)
            ExpectedReturnObject.ObjectToProcess = tmpMessage
            SendWaitForm.SendObject = ExpectedReturnObject
            SendWaitForm.SendOnShowDialog = True
            SendWaitForm.ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
            SendWaitForm.ShowDialog()
            If SendWaitForm.TimedOutFlag = False Then
                'if not timed out process the information...
                If Not (SendWaitForm.ReturnObject Is Nothing) AndAlso TypeOf (SendWaitForm.ReturnObject) Is PririRia.CRProcessCommand Then

                    ReturnProcessCommand = CType(SendWaitForm.ReturnObject, PririRia.CRProcessCommand)
                    If TypeOf (ReturnProcessCommand.ObjectToProcess) Is LanraTor.LanraTor.CRJobStatusCollection Then
                        ReturnJobStatusColection = CType(ReturnProcessCommand.ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection)
                        ' Kept so LoadSelectedJobs can map the incoming job names to status items.
                        m_JobStatus = ReturnJobStatusColection
                        RecurseNodesUpdateJobInfo(JobNodes, ReturnJobStatusColection)
                    End If

                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        Finally
            If Not SendWaitForm Is Nothing Then
                SendWaitForm.Reset(ptrConn, 30)
                SendWaitForm.UnHookEvents()
                SendWaitForm.Dispose()
                SendWaitForm = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Walks the tree depth-first, looks at the children of JobNodes but never JobNodes itself, and
    ''' recurses into every child, folders included.
    ''' </summary>
    Private Sub RecurseNodesUpdateJobInfo(ByRef JobNodes As TreeNode, ByVal jsc As LanraTor.LanraTor.CRJobStatusCollection)
        For Each ThisNode As TreeNode In JobNodes.Nodes
            If ThisNode.ImageIndex > 1 Then
                Dim tmpJS As LanraTor.LanraTor.CRJobStatus = Nothing
                'find the job status item for this node
                tmpJS = jsc.ItemData(ThisNode.Text)
                ' A job node with no matching status keeps its image and has no Tag, so the add
                ' logic skips it.
                If Not tmpJS Is Nothing Then
                    ThisNode.Tag = tmpJS
                    ' Trigger jobs get image 3 and all other jobs get image 2; the list's DrawItem
                    ' uses the same indexes.
                    If tmpJS.JobType = LanraTor.LanraTor.CRJobStatus.JobTypes.TriggerJob Then
                        ThisNode.ImageIndex = 3
                        ThisNode.SelectedImageIndex = 3
                    Else
                        ThisNode.ImageIndex = 2
                        ThisNode.SelectedImageIndex = 2
                    End If
                End If

            End If
            RecurseNodesUpdateJobInfo(ThisNode, jsc)
        Next ThisNode

    End Sub

    ''' <summary>
    ''' Shows the incoming job names as status items in the list; it must run after the status
    ''' collection has been fetched.
    ''' </summary>
    Private Sub LoadSelectedJobs()

        If m_SelectedJobs Is Nothing Then
            ' With no incoming list there is nothing to show, but an empty list is created so
            ' SaveChanges and the SelectedJobs property have one to work with.
            m_SelectedJobs = New ArrayList
            Exit Sub
        End If

        If m_JobStatus Is Nothing Then
            ' Without status data the names cannot be mapped, so OK is disabled and the caller's
            ' list cannot be overwritten by OK.
            btnOK.Enabled = False
            Exit Sub
        End If

        Try
            lstSelectedJobs.BeginUpdate()
            For Each js As String In m_SelectedJobs
                Dim tmpJS As LanraTor.LanraTor.CRJobStatus = Nothing
                'find the job status item for this job name
                tmpJS = m_JobStatus.ItemData(js)
                ' Names with no status entry are not listed, so a later save leaves them out of
                ' the caller's list.
                If Not tmpJS Is Nothing Then
                    lstSelectedJobs.Items.Add(tmpJS)
                End If
            Next
        Catch ex As Exception
        Finally
            ' Any exception in the loop is swallowed, but EndUpdate still runs, so the list is not
            ' left suspended.
            lstSelectedJobs.EndUpdate()
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_OkClicked = True
        SaveChanges(True)
    End Sub

    ''' <summary>
    ''' Rebuilds the job name list from the list box items in display order and marks the result as
    ''' accepted.
    ''' </summary>
    Private Sub SaveChanges(ByVal CloseFlag As Boolean)

        'save the contents of our list back to the give array list and return
        If m_SelectedJobs Is Nothing Then
            m_SelectedJobs = New ArrayList
        End If
        m_SelectedJobs.Clear()
        Dim tmpJS As Object
        For Each tmpJS In lstSelectedJobs.Items
            m_SelectedJobs.Add(CType(tmpJS, LanraTor.LanraTor.CRJobStatus).JobName)
        Next
        m_Status = True
        If CloseFlag Then
            ' Close raises Closing; m_OkClicked is already set by then, so no save prompt appears.
            ' Closing passes False here because the form is already closing.
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Leaves the caller's list untouched; the flags are set before Close so Closing skips the
    ''' prompt.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_CancelClicked = True
        m_Status = False
        Me.Close()
    End Sub

    Private Sub JobsTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles JobsTree.DoubleClick
        'handle the double click the same as the add button
        Dim tmpTN As TreeNode
        tmpTN = JobsTree.SelectedNode
        ' Only job nodes (ImageIndex above 1) react to a double-click; folder nodes are ignored
        ' here, unlike the Add button.
        If Not tmpTN Is Nothing AndAlso tmpTN.ImageIndex > 1 Then
            btnAddJob_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' For a selected job node, adds its status item unless a job with that name is already listed.
    ''' For a folder node, adds its direct children that carry a Tag, one level deep only.
    ''' </summary>
    Private Sub btnAddJob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddJob.Click
        Dim tmpTN As TreeNode
        Dim ThisNode As TreeNode
        tmpTN = JobsTree.SelectedNode
        If Not tmpTN Is Nothing Then
            If tmpTN.ImageIndex > 1 Then
                If Not tmpTN.Tag Is Nothing AndAlso Not IsJobSelected(CType(tmpTN.Tag, LanraTor.LanraTor.CRJobStatus)) Then
                    lstSelectedJobs.Items.Add(tmpTN.Tag)
                    m_ChangedFlag = True
                End If
            End If
            If tmpTN.ImageIndex <= 1 Then
                For Each ThisNode In tmpTN.Nodes
                    If Not ThisNode.Tag Is Nothing AndAlso Not IsJobSelected(CType(ThisNode.Tag, LanraTor.LanraTor.CRJobStatus)) Then
                        lstSelectedJobs.Items.Add(ThisNode.Tag)
                        m_ChangedFlag = True
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches by JobName rather than by reference, so the same job cannot be listed twice even
    ''' through different objects.
    ''' </summary>
    Private Function IsJobSelected(ByVal js As LanraTor.LanraTor.CRJobStatus) As Boolean
        Dim tmpJS As LanraTor.LanraTor.CRJobStatus
        Dim tmpStatus As Boolean = False
        For Each tmpJS In lstSelectedJobs.Items
            If tmpJS.JobName = js.JobName Then
                tmpStatus = True
                Exit For
            End If
        Next
        Return tmpStatus
    End Function

    Private Sub lstSelectedJobs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelectedJobs.DoubleClick
        'handle the double click the same as the remove button
        btnRemoveJob_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Removes the selected item and tries to keep the selection at the same index, so the next
    ''' item becomes selected.
    ''' </summary>
    Private Sub btnRemoveJob_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveJob.Click
        Dim tmpIdx As Integer
        If lstSelectedJobs.SelectedIndex >= 0 Then
            tmpIdx = lstSelectedJobs.SelectedIndex
            lstSelectedJobs.Items.RemoveAt(tmpIdx)
            m_ChangedFlag = True
            ' For example, removing index 1 of 3 leaves 2 items and index 1 is reselected.
            ' Removing the last item makes the index equal to Count, so the assignment throws; the
            ' handler then selects index 0 only if exactly one item remains.
            If lstSelectedJobs.Items.Count >= tmpIdx Then
                Try
                    lstSelectedJobs.SelectedIndex = tmpIdx
                Catch ex As Exception
                    If lstSelectedJobs.Items.Count = 1 Then lstSelectedJobs.SelectedIndex = 0
                End Try


            End If
        End If
    End Sub

    ''' <summary>
    ''' RefreshJobsView must come before LoadSelectedJobs, which depends on the m_JobStatus it
    ''' fills; errors are swallowed and EndUpdate always runs.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Try
            JobsTree.BeginUpdate()
            RefreshJobsView()
            LoadSelectedJobs()
        Catch ex As Exception
        Finally
            JobsTree.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Prompts only when the list changed and the form is closing some other way than OK or Cancel,
    ''' such as the window's close box. Yes saves without closing again, and No leaves Status as it
    ''' was.
    ''' </summary>
    Private Sub SelectJobsForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'if the data has changed and the user did not click OK then ask them if they want to save changes.

        If m_ChangedFlag AndAlso Not m_OkClicked And Not m_CancelClicked Then
            If MsgBox("Save Changes?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Question") = MsgBoxResult.Yes Then
                SaveChanges(False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Owner-draws each entry as a horizontal gradient (white to gray when selected, white to
    ''' silver otherwise) with a raised border, then draws the job image and its name to the right
    ''' of the image.
    ''' </summary>
    Private Sub lstSelectedJobs_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstSelectedJobs.DrawItem
        Dim tmpStr As String
        Dim ImgOffs As Integer
        Dim Rct As Rectangle = e.Bounds

        'Handle the draw portion of the ownerdraw for the list box...
        'draw the job's image and name, highlighting the selected item
        Dim br As System.Drawing.Drawing2D.LinearGradientBrush
        If CBool(e.State And (DrawItemState.Selected)) Then
            br = New Drawing2D.LinearGradientBrush(Rct, Color.White, Color.Gray, Drawing2D.LinearGradientMode.Horizontal)
        Else
            br = New Drawing2D.LinearGradientBrush(Rct, Color.White, Color.Silver, Drawing2D.LinearGradientMode.Horizontal)
        End If
        e.Graphics.FillRectangle(br, Rct)
        br.Dispose()
        ControlPaint.DrawBorder3D(e.Graphics, Rct, Border3DStyle.RaisedInner)
        e.DrawFocusRectangle()
        ' Guards against an index of -1, which DrawItem can pass when the list is empty, and
        ' against indexes past the end.
        If e.Index >= 0 And e.Index < lstSelectedJobs.Items.Count Then
            tmpStr = CType(lstSelectedJobs.Items(e.Index), LanraTor.LanraTor.CRJobStatus).JobName
            ImgOffs = 0
            If CType(lstSelectedJobs.Items(e.Index), LanraTor.LanraTor.CRJobStatus).JobType = LanraTor.LanraTor.CRJobStatus.JobTypes.TriggerJob Then
                TreeListImages.Draw(e.Graphics, Rct.Left, Rct.Top, 3)
            Else
                TreeListImages.Draw(e.Graphics, Rct.Left, Rct.Top, 2)
            End If
            ImgOffs = TreeListImages.ImageSize.Width
            Using txtBr As New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(tmpStr, e.Font, txtBr, Rct.Left + ImgOffs, Rct.Top)
            End Using
        End If
    End Sub
End Class
