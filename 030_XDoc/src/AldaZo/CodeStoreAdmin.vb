' Lets an administrator view and maintain the server's CodeStore functions through a form. The
' form keeps one CRSendAndWait over the shared connection: requests go out through it, and replies
' come back through the ServerResponse and ServerTimeout callbacks. When the form loads it asks
' for the function list, and ProcessCodeStoreList rebuilds the tree from the reply. The add, edit
' and delete handlers send requests on the same channel and set the wait cursor, which only a
' server error, a list reply, a timeout or a closed connection clears. The imports editor uses its
' own short-lived waiting form instead of the shared channel.
Imports PelreTo.PririRia
Imports CREvaluator.CREvaluationCode
Imports System.IO

Namespace AldaZo
Public Class CodeStoreAdmin
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by every instance, so the help window keeps one hidden owner form that is reused
    ''' until it has been disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As Form

    ''' <summary>
    ''' Created in Load only after a connection is confirmed, and set to Nothing on close, so it is
    ''' Nothing before Load and after closing.
    ''' </summary>
    Private m_SendAndWait As CRSendAndWait
    Private m_Conn As SmartConnection
    ''' <summary>
    ''' Passed to every Reset call so the channel is re-armed with the same timeout each time.
    ''' </summary>
    Private ServerWaitTime As Integer

    ''' <summary>
    ''' The last list the server sent, used to look up functions by name for edit, delete, paste and
    ''' the new-name check in add.
    ''' </summary>
    Private m_CodeStoreItems As CRCodeStoreItems
    Private m_UserRoles As ArrayList
    Private HelpPath As String

    ''' <summary>
    ''' Root node of the tree, so group nodes sit at level 1 and function nodes at level 2, which
    ''' GetLevelOfNode relies on.
    ''' </summary>
    Private m_ParentNode As TreeNode
    ''' <summary>
    ''' Group names in tree order, handed to the item dialog so it can offer the existing groups.
    ''' </summary>
    Private m_ListOfGroups As ArrayList

    ''' <summary>
    ''' Only stores its arguments; nothing is sent to the server until the Load event.
    ''' </summary>
    Public Sub New(ByVal conn As SmartConnection, ByVal WaitTime As Integer, ByVal UserRoles As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_Conn = conn
        ServerWaitTime = WaitTime
        m_UserRoles = UserRoles

    End Sub

    Private Sub CodeStoreAdmin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The help file is looked up beside the executable, and a trailing backslash is added so
        ' the file name can be appended.
        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath &= "\"
        End If
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        ' Without a connection no channel is created, so the form closes at once.
        If m_Conn Is Nothing Then
            MsgBox("Not connected to server, local or remote", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Error")
            Me.Close()
            Exit Sub
        End If

        ' From here on, replies are delivered asynchronously to ServerResponse, or to
        ' ServerTimeout if the wait time passes.
        m_SendAndWait = New CRSendAndWait(m_Conn, ServerWaitTime, AddressOf Me.ServerResponse, AddressOf Me.ServerTimeout)
        AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
        Dim cmd As New CRProcessCommand("ADMIN_REQUESTCODESTORELIST", CRProcessCommand.CRCommandState.Request)
        cmd.ObjectToProcess = Nothing

        m_SendAndWait.Send(cmd)
        ' The wait cursor stays until ServerResponse, ServerTimeout or ServerConnectionClosed
        ' restores it.
        Me.Cursor = Cursors.WaitCursor
    End Sub

    Public WriteOnly Property PasteButtonVisible() As Boolean
        Set(ByVal Value As Boolean)
            btnPaste.Visible = Value
        End Set
    End Property

    Public Sub ServerConnectionClosed()
        Me.Cursor = Cursors.Default
        MsgBox("Server Connection Closed!")
    End Sub

    ''' <summary>
    ''' Only server errors and code store lists are handled, and any other command or object type is
    ''' ignored with the wait cursor left on.
    ''' </summary>
    Public Sub ServerResponse(ByVal obj As Object)
        If TypeOf obj Is CRProcessCommand Then
            Dim cmd As CRProcessCommand = CType(obj, CRProcessCommand)
            Select Case cmd.Command
                Case "PROCESSSERVERERROR"
                    Me.Cursor = Cursors.Default
                    xDocGlobals.BuildServerErrorMessage(cmd.ObjectToProcess)
                Case "PROCESSCODESTORELIST"
                    Me.Cursor = Cursors.Default
                    Call ProcessCodeStoreList(cmd.ObjectToProcess)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reset re-arms the channel after the timeout so the next Send can wait again.
    ''' </summary>
    Public Sub ServerTimeout()
        Me.Cursor = Cursors.Default
        MsgBox("Timed out waiting for Server", MsgBoxStyle.OkOnly)
        m_SendAndWait.Reset(m_Conn, ServerWaitTime)
    End Sub

    Private Sub ProcessCodeStoreList(ByVal obj As Object)
        Dim list As SortedList = Nothing
        Dim Group As String = ""
        Dim LastGroup As String = ""
        Dim ParentNode As TreeNode = Nothing
        Dim node As TreeNode = Nothing

        Try

            ' Ordinal ordering keeps the sort independent of culture and case rules.
            list = New SortedList(StringComparer.Ordinal)

            If TypeOf obj Is CRCodeStoreItems Then

                m_CodeStoreItems = obj
                m_ListOfGroups = Nothing
                m_ListOfGroups = New ArrayList
                CsTree.Nodes.Clear()
                m_ParentNode = Nothing
                m_ParentNode = New TreeNode("CodeStore Functions")
                m_ParentNode.ImageIndex = 3
                m_ParentNode.SelectedImageIndex = 3

                CsTree.Nodes.Add(m_ParentNode)

                For Each item As CREvaluatorInterface In m_CodeStoreItems
                    ' The key is group, a null character, then function name, so each group's
                    ' items stay together. For example, "Math" plus NUL plus "abs" sorts before
                    ' "Math2" plus NUL plus "x", because NUL is lower than any other character. If
                    ' two items share a group and name, Add throws and the outer Catch reports it.
                    list.Add(item.GroupName.Trim & vbNullChar & item.FunctionName.Trim, item)
                Next

                For Each item As CREvaluatorInterface In list.GetValueList
                    Group = item.GroupName
                    ' A new group node is made only when the group changes, which works because
                    ' the sorted order keeps each group contiguous.
                    If Group <> LastGroup Then
                        ParentNode = New TreeNode(Group)
                        ParentNode.ImageIndex = 3
                        ParentNode.SelectedImageIndex = 3

                        m_ParentNode.Nodes.Add(ParentNode)
                        m_ListOfGroups.Add(Group)
                        LastGroup = Group
                    End If

                    If Not ParentNode Is Nothing Then
                        ' Valid functions get image 0 and invalid ones image 1, so the tree marks
                        ' functions that did not pass validation.
                        If item.IsValid Then
                            node = New TreeNode(item.FunctionName)
                            node.ImageIndex = 0
                            node.SelectedImageIndex = 0
                            ParentNode.Nodes.Add(node)
                        Else
                            node = New TreeNode(item.FunctionName)
                            node.ImageIndex = 1
                            node.SelectedImageIndex = 1
                            ParentNode.Nodes.Add(node)
                        End If
                    End If

                    ' Any failure to expand is ignored so the tree keeps loading.
                    Try
                        CsTree.ExpandAll()
                    Catch ex As Exception
                    End Try
                Next

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
        list.Clear()
        list = Nothing

        ' Re-arms the channel so later add, edit or delete requests can receive the refreshed
        ' reply.
        m_SendAndWait.Reset(m_Conn, ServerWaitTime)
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Dim i As Integer
        Dim obj As CREvaluatorInterface
        Dim gotone As Boolean
        Dim existingItem As CREvaluatorInterface

        obj = Nothing
        obj = New CREvaluatorInterface

        ' Finds the lowest free default name. If newFunction1 and newFunction2 already exist,
        ' passes 1 and 2 find a match, pass 3 does not, and the name becomes newFunction3.
        i = 0
        gotone = True
        While gotone
            gotone = False
            i += 1
            If Not m_CodeStoreItems Is Nothing Then
                For Each existingItem In m_CodeStoreItems
                    If existingItem.FunctionName = "newFunction" & CStr(i).Trim Then gotone = True
                Next
            End If
        End While
        obj.FunctionName = "newFunction" & CStr(i).Trim

        ' New functions start in the "Default" group and open the dialog in Add mode.
        Dim item As New CodeStoreItem(obj, "Default", m_ListOfGroups, CodeStoreItem.CodeStoreItemModes.Add, m_Conn, ServerWaitTime)
        item.InitializeIntellisenseForVB(True)
        item.ConfigureSyntaxEditorForVB()
        item.ShowDialog()

        ' A request is sent only if the dialog reports success and returns an evaluator object,
        ' and the dialog is disposed in every case.
        If item.Status Then
            If Not item.EvaluatorInterface Is Nothing Then
                Dim cmd As New CRProcessCommand("ADMIN_ADDCODESTOREITEM", CRProcessCommand.CRCommandState.Request)
                cmd.ObjectToProcess = item.EvaluatorInterface
                m_SendAndWait.Send(cmd)
                Me.Cursor = Cursors.WaitCursor
            End If
        End If
        item.Dispose()
    End Sub


    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        EditCodeStoreItem()
    End Sub

    Private Sub EditCodeStoreItem()
        Dim obj As CREvaluatorInterface
        Dim Group As String

        ' Only function nodes (level 2) can be edited, so clicks on the root or a group node do
        ' nothing.
        If GetLevelOfNode(CsTree.SelectedNode) = 2 Then
            ' The lookup uses only the node's text, so the function name alone identifies the
            ' item.
            obj = m_CodeStoreItems.ItemData(CsTree.SelectedNode.Text)

            If obj Is Nothing Then
                MsgBox("Function not found", MsgBoxStyle.Exclamation, "Error")
                Exit Sub
            Else
                ' The current group comes from the parent group node, not from the stored item.
                Group = CsTree.SelectedNode.Parent.Text
                Dim item As New CodeStoreItem(obj, Group, m_ListOfGroups, CodeStoreItem.CodeStoreItemModes.Edit, m_Conn, ServerWaitTime)
                item.InitializeIntellisenseForVB(True)
                item.ConfigureSyntaxEditorForVB()

                item.ShowDialog()
                If item.Status Then
                    If Not item.EvaluatorInterface Is Nothing Then
                        Dim cmd As New CRProcessCommand("ADMIN_EDITCODESTOREITEM", CRProcessCommand.CRCommandState.Request)
                        cmd.ObjectToProcess = item.EvaluatorInterface
                        m_SendAndWait.Send(cmd)
                        Me.Cursor = Cursors.WaitCursor

                    End If
                End If
                item.Dispose()
            End If
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim obj As CREvaluatorInterface

        ' As with editing, only a function node can be deleted, and nothing is sent until the user
        ' confirms.
        If GetLevelOfNode(CsTree.SelectedNode) = 2 Then
            obj = m_CodeStoreItems.ItemData(CsTree.SelectedNode.Text)
            If obj Is Nothing Then
                MsgBox("Function not found", MsgBoxStyle.Exclamation, "Error")
                Exit Sub
            Else
                If MsgBox("Delete Function: " & obj.FunctionName & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Delete Function?") = MsgBoxResult.Yes Then
                    Dim cmd As New CRProcessCommand("ADMIN_DELETECODESTOREITEM", CRProcessCommand.CRCommandState.Request)
                    cmd.ObjectToProcess = obj
                    m_SendAndWait.Send(cmd)
                    Me.Cursor = Cursors.WaitCursor

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts backslash separators in the node's full path: the root gives 0, a group 1, a function
    ''' 2, and Nothing gives 0. A name that contains a backslash adds a level.
    ''' </summary>
    Public Function GetLevelOfNode(ByVal Node As TreeNode) As Integer
        Dim sTemp() As String
        Dim at As Integer = 0

        If Not Node Is Nothing Then
            sTemp = Node.FullPath.Split("\"c)
            If Not sTemp Is Nothing Then
                at = sTemp.GetUpperBound(0)
            End If
        End If

        Return at
    End Function

    ''' <summary>
    ''' If the close button already set the channel to Nothing, or Load closed the form before
    ''' creating it, the calls throw and the empty Catch absorbs it.
    ''' </summary>
    Private Sub CodeStoreAdmin_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            m_SendAndWait.Reset(m_Conn, ServerWaitTime)
            m_SendAndWait.UnHookEvents()
        Catch ex As Exception
        Finally
            m_SendAndWait = Nothing
        End Try
    End Sub

    'The close button does not shut down the server
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' The channel is released before closing, so the Closing handler finds it already
            ' Nothing.
            If Not m_SendAndWait Is Nothing Then
                m_SendAndWait.Reset(m_Conn, ServerWaitTime)
                m_SendAndWait.UnHookEvents()
            End If
            If Not m_CodeStoreItems Is Nothing Then
                m_CodeStoreItems.Clear()
            End If

        Catch ex As Exception
        Finally
            m_SendAndWait = Nothing
            m_CodeStoreItems = Nothing
            Me.Close()
        End Try
    End Sub
    Private Sub btnImports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImports.Click
        Dim cmd As CRProcessCommand
        Dim imp As LanraTor.LanraTor.CRImports
        Dim RenvazoGlobals As String = ""
        Dim CustomReferences As New ArrayList

        Dim wait As CRSendAndWaitForm = Nothing
        Dim vbi As AdditionalImports

        Try

            ' This separate waiting form sends the request itself when shown and returns only a
            ' reply whose command is PROCESSIMPORTS.
            wait = New CRSendAndWaitForm(m_Conn, ServerWaitTime)

            cmd = Nothing
            cmd = New CRProcessCommand("ADMIN_REQUESTIMPORTS", CRProcessCommand.CRCommandState.Request)
            cmd.ObjectToProcess = Nothing
            wait.SendObject = cmd
            wait.SendOnShowDialog = True
            wait.ExpectedReturnCommand = "PROCESSIMPORTS"
            wait.ShowDialog()

            ' On a timeout, an empty reply or an unexpected type, the global imports stay an empty
            ' string and the editor still opens.
            If Not wait.TimedOutFlag Then
                If Not wait.ReturnObject Is Nothing Then
                    If TypeOf (wait.ReturnObject) Is CRProcessCommand Then
                        If TypeOf CType(wait.ReturnObject, CRProcessCommand).ObjectToProcess Is LanraTor.LanraTor.CRImports Then
                            imp = CType(wait.ReturnObject, CRProcessCommand).ObjectToProcess
                            RenvazoGlobals = imp.VBImports
                        End If
                    End If
                End If
            End If

            ' Local references from the file beside the executable are passed to the imports
            ' editor together with the server's imports.
            CustomReferences = ReadLocalReferencesFile()

            vbi = New AdditionalImports(m_Conn, ServerWaitTime, RenvazoGlobals, CustomReferences)

            vbi.InitializeIntellisenseForVB()
            vbi.ConfigureSyntaxEditorForVB()
            vbi.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Unexpected Error")
        Finally
            ' Both dialogs are released even after an error, and the waiting form's channel is
            ' reset and unhooked before it is disposed.
            If Not vbi Is Nothing Then vbi.Dispose()
            vbi = Nothing
            If Not wait Is Nothing Then
                wait.Reset(m_Conn, ServerWaitTime)
                wait.UnHookEvents()
                wait.Dispose()
                wait = Nothing
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Returns the trimmed lines of tReferences.txt from the application folder. A blank line
    ''' becomes an empty string, a missing file gives an empty list, and a read error keeps whatever
    ''' lines were read before it.
    ''' </summary>
    Public Function ReadLocalReferencesFile() As ArrayList
        Dim RetArray As ArrayList
        Dim Line As String
        Dim fl As FileStream = Nothing
        Dim FName As String
        Dim rf As StreamReader = Nothing
        Dim SBPath As String

        RetArray = New ArrayList

        Try

            SBPath = System.AppDomain.CurrentDomain.BaseDirectory
            If SBPath.Chars(SBPath.Length - 1) <> "\" Then SBPath &= "\"

            FName = SBPath & "tReferences.txt"
            If File.Exists(FName) Then

                Try
                    ' FileShare.ReadWrite lets the file be opened even while another process has
                    ' it open for writing.
                    fl = New FileStream(FName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    rf = New StreamReader(fl)
                    While rf.Peek() > -1
                        Line = rf.ReadLine()
                        Line = Line.Trim
                        RetArray.Add(Line)
                    End While
                Catch ex As Exception
                    If RetArray Is Nothing Then RetArray = New ArrayList
                Finally
                    If Not rf Is Nothing Then rf.Close()
                    rf = Nothing
                    If Not fl Is Nothing Then fl.Close()
                    fl = Nothing
                End Try
            End If

        Catch ex As Exception

        End Try


        Return RetArray
    End Function


    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        Try
            ' The owner form is created only when missing or disposed, so repeated help clicks
            ' reuse the same window.
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form

            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "CodeStore.htm")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A double-click follows the same path as the edit button, so it does nothing unless a
    ''' function node is selected.
    ''' </summary>
    Private Sub CsTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CsTree.DoubleClick
        EditCodeStoreItem()
    End Sub

    Private Sub btnPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPaste.Click
        Dim obj As CREvaluatorInterface
        Dim ClipText As String
        Dim gotone As Boolean
        Dim p As CREvalParam

        Try
            ' Copies a call template such as Add(<a As Integer>,<b As Integer>), with commas added
            ' only between parameters. Any failure, such as a name not found in the list, is
            ' swallowed and leaves the clipboard unchanged.
            If GetLevelOfNode(CsTree.SelectedNode) = 2 Then
                obj = m_CodeStoreItems.ItemData(CsTree.SelectedNode.Text)
                ClipText = ""
                ClipText = obj.FunctionName & "("
                gotone = True
                For Each p In obj.Params
                    If gotone Then
                        gotone = False
                    Else
                        ClipText = ClipText & ","
                    End If
                    ClipText = ClipText & "<" & p.ParameterName & " As " & p.ParameterType & ">"
                Next
                ClipText = ClipText & ")"
                Clipboard.SetDataObject(New DataObject(DataFormats.Text, ClipText))
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
End Namespace
