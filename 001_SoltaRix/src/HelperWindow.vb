' A start-up helper form that turns link clicks and tree double-clicks into events for its host
' form. The constructor stores a show flag, and Load shows the inverse of that flag in the
' checkbox, builds the help-file path and fills the tree's first node with five recent jobs from
' VISMRUList. Each link raises HelperWindowSelection with one of the option codes below. Tree
' nodes with image index 3 raise HelperWindowOpenJob with their name and server path, while nodes
' with image index 2 open help or a web page by matching their text.
Imports LanraTor

Public Class HelperWindow
    ''' <summary>
    ''' Shared by all instances, so every help request uses one owner form; llHelp_Click creates it
    ''' again once it has been disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As Form

    Public Sub New(ByVal ShowTheWindow As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_ShowThisWindow = ShowTheWindow
    End Sub

#Region "Private vars"

    ''' <summary>
    ''' Option codes sent as Opt in HelperWindowSelection; the host's handler must use the same
    ''' numbers, so renumbering changes which action the host runs.
    ''' </summary>
    Private Const NONESEL As Integer = 0
    Private Const NEWJOB As Integer = 1
    Private Const OPENJOB As Integer = 2
    Private Const METADATA As Integer = 3
    Private Const JOBCONTROL As Integer = 4
    Private Const ADMINISTRATOR As Integer = 5
    Private Const SAMPLES As Integer = 6
    Private Const SETSHOWFLAG As Integer = 7
    ''' <summary>
    ''' True means the window should be shown, while a checked chkShowWindow means the opposite.
    ''' </summary>
    Private m_ShowThisWindow As Boolean
    Private ThePath As String

#End Region

#Region "Private functions"

    Private Sub HelperWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_ShowThisWindow = False Then
            ' If this changes the box's state, CheckedChanged fires and raises SETSHOWFLAG while
            ' Load is still running.
            Me.chkShowWindow.Checked = True
        ElseIf m_ShowThisWindow = True Then
            Me.chkShowWindow.Checked = False
        Else
            Me.chkShowWindow.Checked = False
        End If

        ThePath = AppDomain.CurrentDomain.BaseDirectory
        ' Guarantees the separator, so a base of C:\App becomes C:\App\ and the help path becomes
        ' C:\App\VISHelp.chm.
        If ThePath.Chars(ThePath.Length - 1) <> "\" Then ThePath = ThePath & "\"
        Me.HelpProvider1.HelpNamespace = ThePath & "VISHelp.chm"

        ' Expects the designer to have created a root node at index 0, which receives the
        ' recent-job children.
        RebuildMRUList()

        Me.HelperTree.ExpandAll()

    End Sub
#End Region

#Region "Public procedures"
    ''' <summary>
    ''' Also writes the checkbox's inverse back into m_ShowThisWindow, so a checked box returns
    ''' False, boxed as Object.
    ''' </summary>
    Public ReadOnly Property ShowThisWindow() As Object
        Get
            If Me.chkShowWindow.Checked = True Then
                m_ShowThisWindow = False
            Else
                m_ShowThisWindow = True
            End If
            Return m_ShowThisWindow
        End Get
    End Property
    Public Sub RebuildMRUList()
        Dim VISMRU As VISMRUList
        Try
            ' Any exception while fetching or building is swallowed by the empty Catch, which can
            ' leave the tree partly filled.
            VISMRU = New VISMRUList(Globals.ServerIPAddress)

            Dim TheNode As TreeNode
            Dim TheBaseNode As TreeNode
            Dim MRU As VISMRU
            MRU = VISMRU.MRUObject
            ' When no MRU object is returned, the existing children stay in place.
            If Not (MRU Is Nothing) Then
                Me.HelperTree.Nodes(0).Nodes.Clear()
                TheBaseNode = Me.HelperTree.Nodes(0)
                ' Image index 3 marks a job node for HelperTree_DoubleClick, and the Tag carries
                ' the server path it passes on; all five slots get a node whatever they contain.
                TheNode = New TreeNode(MRU.PrevJob1Name, 3, 3)
                TheNode.Tag = MRU.PrevJob1ServerPath
                TheBaseNode.Nodes.Add(TheNode)
                TheNode = New TreeNode(MRU.PrevJob2Name, 3, 3)
                TheNode.Tag = MRU.PrevJob2ServerPath
                TheBaseNode.Nodes.Add(TheNode)
                TheNode = New TreeNode(MRU.PrevJob3Name, 3, 3)
                TheNode.Tag = MRU.PrevJob3ServerPath
                TheBaseNode.Nodes.Add(TheNode)
                TheNode = New TreeNode(MRU.PrevJob4Name, 3, 3)
                TheNode.Tag = MRU.PrevJob4ServerPath
                TheBaseNode.Nodes.Add(TheNode)
                TheNode = New TreeNode(MRU.PrevJob5Name, 3, 3)
                TheNode.Tag = MRU.PrevJob5ServerPath
                TheBaseNode.Nodes.Add(TheNode)
                Me.HelperTree.ExpandAll()
            End If
        Catch ex As Exception
        Finally
            ' Runs whether or not the build succeeded; if the constructor threw, VISMRU is Nothing
            ' and Cleanup is skipped.
            If Not (VISMRU Is Nothing) Then VISMRU.Cleanup()
            VISMRU = Nothing
        End Try
    End Sub
#End Region
    Public Event HelperWindowOpenJob(ByVal JobDesignName As String, ByVal JobDesignPath As String)
    Public Event HelperWindowSelection(ByVal sender As Object, ByVal Opt As Integer)
    Private Sub llNewJob_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llNewJob.LinkClicked
        RaiseEvent HelperWindowSelection(Me, NEWJOB)
    End Sub

    Private Sub llOpen_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llOpen.LinkClicked
        RaiseEvent HelperWindowSelection(Me, OPENJOB)
    End Sub

    Private Sub llManageMetaData_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llManageMetaData.LinkClicked
        RaiseEvent HelperWindowSelection(Me, METADATA)
    End Sub

    Private Sub llJobControl_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llJobControl.LinkClicked
        RaiseEvent HelperWindowSelection(Me, JOBCONTROL)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        RaiseEvent HelperWindowSelection(Me, ADMINISTRATOR)
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Dim strTemp As String
        strTemp = "Please Note:  Sample jobs are for examples in design "
        strTemp += "techniques only.  They are designed using fake data sources"
        MsgBox(strTemp, _
                MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Information")
        ' MsgBox is modal, so the host only learns of the choice after the user closes the note.
        RaiseEvent HelperWindowSelection(Me, SAMPLES)
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so in this code it runs only when HelperTree_DoubleClick calls it.
    ''' </summary>
    Private Sub llHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable

            Help.ShowHelp(helpOwnerFrm, ThePath & "VISHelp.chm", HelpNavigator.TableOfContents)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fires on every change, programmatic ones included; the host reads ShowThisWindow to learn
    ''' the new setting.
    ''' </summary>
    Private Sub chkShowWindow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowWindow.CheckedChanged
        RaiseEvent HelperWindowSelection(Me, SETSHOWFLAG)
    End Sub

    Private Sub HelperTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelperTree.DoubleClick
        Dim theTreeNode As TreeNode
        Try
            If Not (Me.HelperTree Is Nothing) Then
                If Not (Me.HelperTree.SelectedNode Is Nothing) Then
                    theTreeNode = Me.HelperTree.SelectedNode
                End If
            End If
            Dim JobName, JobPath As String
            ' With no selected node, theTreeNode is Nothing and this access throws, which the
            ' empty Catch absorbs, so the double-click does nothing.
            If theTreeNode.ImageIndex = 3 Then
                JobName = theTreeNode.Text
                ' Tag is an Object and is converted to String implicitly.
                JobPath = theTreeNode.Tag
                RaiseEvent HelperWindowOpenJob(JobName, JobPath)
            End If
            ' Nodes with image index 2 are told apart only by their exact display text.
            If theTreeNode.ImageIndex = 2 Then
                Dim TheProc As LanraTor.LanraTor.CRProcess
                If theTreeNode.Text = "Help System" Then
                    ' A missing or unopenable VISHelp.chm is ignored by llHelp_Click's empty Catch.
                    llHelp_Click(sender, e)
                End If
                If theTreeNode.Text = "Vendor Website" Then
                    'open HTML references
                    TheProc = New LanraTor.LanraTor.CRProcess("http://www.vendor.example", "")
                    TheProc.RunNoWait()
                    TheProc = Nothing
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
