''' <summary>
''' A Windows form for managing users and their role memberships on a server, for the application
''' domain chosen in cboAppDomains. Every server action follows one pattern. A CRProcessCommand,
''' carrying a CRSimpleMessage or nothing, goes to a modal CRSendAndWaitForm along with the reply
''' command to wait for. Only a reply that did not time out and is a CRProcessCommand reaches the
''' matching Process handler. A full refresh fills LastUserRolesData, and ProcessUsersAndRoles and
''' RebuildTree redraw the user list, the available list and the tree from it; switching views
''' reuses that cache without a server trip. Dragging from lstAvail onto the tree grants a role and
''' btnRevoke removes one; both end in a refresh, and after a drop that refresh reselects the new
''' leaf.
''' </summary>
Public Class UserRoles
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by every instance, so help always opens against one hidden owner form, which is only
    ''' recreated after it has been disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As Form
    ''' <summary>
    ''' Set near the end of UserRoles_Load; until then the radio-button handlers ignore changes,
    ''' while LastUserRolesData is still unset.
    ''' </summary>
    Private IsLoaded As Boolean = False
    ''' <summary>
    ''' Latest users-and-roles snapshot from the server, replaced by each successful refresh and
    ''' read by the view toggles, user selection, chkAdmin_Click and btnOK.
    ''' </summary>
    Private LastUserRolesData As DralaVio.LanraTor.CRUsersAndRoleData
    ''' <summary>
    ''' Set by CRTree_DragDrop before the grant request and cleared by RebuildTree after it tries to
    ''' select the matching leaf, so only the first rebuild after a drop reselects.
    ''' </summary>
    Private LastDroppedUser As String
    Private LastDroppedRole As String
    ''' <summary>
    ''' Application directory with a trailing backslash, used both by HelpProvider1 and by
    ''' btnHelp_Click.
    ''' </summary>
    Private HelpPath As String

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Sets up help, fills the domain list and enables Timer1, which sends a full refresh after
    ''' Load returns.
    ''' </summary>
    Private Sub UserRoles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A backslash is appended when missing, e.g. C:\App becomes C:\App\, so the help file name
        ' can be concatenated directly.
        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory()
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath = HelpPath & "\"
        End If
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"
        IsLoaded = True

        LastDroppedUser = ""
        LastDroppedRole = ""

        ' AppDomains is read from outside this form; when it is Nothing the user is warned and a
        ' single SharedDomain entry is offered so the domain filter still has a value.
        If AppDomains IsNot Nothing Then
            Dim a As LanraTor.LanraTor.CRApplicationDomain
            For Each a In AppDomains
                Me.cboAppDomains.Items.Add(a.m_ApplicationDomainName)
            Next
            ' Moving the selection from none to the first entry raises
            ' cboAppDomains_SelectedIndexChanged, which already sends one refresh during Load; the
            ' timer sends another shortly after.
            If Me.cboAppDomains.Items.Count > 0 Then Me.cboAppDomains.SelectedIndex = 0
        Else
            MsgBox("Unable to read AppDomains, try re-connecting to the server", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Error")
            Me.cboAppDomains.Items.Add("SharedDomain")
            If Me.cboAppDomains.Items.Count > 0 Then Me.cboAppDomains.SelectedIndex = 0
        End If

        'Use a short timer here because the connection might not be ready yet
        Me.Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Restores the default cursor, tells the user and clears the shared ValidConnection flag.
    ''' </summary>
    Sub ServerConnectionClosed()
        Me.Cursor = Cursors.Default
        MsgBox("Server Connection Closed!")
        ValidConnection = False
    End Sub

    ''' <summary>
    ''' Requests the complete users-and-roles data with no payload and passes a valid
    ''' PROCESSUSERSANDROLES reply to ProcessUsersAndRoles; on a time-out or any other reply nothing
    ''' on the form changes.
    ''' </summary>
    Private Sub SendRefreshLists()
        Dim Form As PelreTo.PririRia.CRSendAndWaitForm
        Dim C As PelreTo.PririRia.CRProcessCommand
        Dim TimeOutFlag As Boolean = False
        Form = New PelreTo.PririRia.CRSendAndWaitForm(MyConnection, ServerWaitTime)
        C = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTUSERSANDROLES", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
        C.ObjectToProcess = Nothing
        Form.SendObject = C
        Form.SendOnShowDialog = True
        Form.ExpectedReturnCommand = "PROCESSUSERSANDROLES"
        Form.ShowDialog()
        ' The reply is used only when all three checks pass: no time-out, a return object, and
        ' that object a CRProcessCommand.
        If Form.TimedOutFlag = False Then
            If Form.ReturnObject IsNot Nothing Then
                If TypeOf Form.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                    C = CType(Form.ReturnObject, PelreTo.PririRia.CRProcessCommand)
                    ProcessUsersAndRoles(C.ObjectToProcess)
                End If
            End If
        End If
        ' Teardown runs whether or not a reply arrived: reset, unhook events, then dispose, and
        ' every request builds a new wait form.
        Form.Reset(MyConnection, ServerWaitTime)
        Form.UnHookEvents()
        Form.Dispose()
        Form = Nothing
    End Sub

    'When called from Form_Load event the connection was not always made to the server
    'so I turn the connection on a short timer.
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabling first makes the timer fire once per load, so the delayed refresh is not
        ' repeated.
        Me.Timer1.Enabled = False
        SendRefreshLists()
    End Sub

    ''' <summary>
    ''' Anything that is not a CRUsersAndRoleData, including Nothing, is ignored and the lists stay
    ''' as they were. Otherwise the data is cached and lstUsers gets every user. lstAvail gets what
    ''' can be dragged onto the tree: users in the Role/User view, or the current domain's roles in
    ''' the User/Role view.
    ''' </summary>
    Private Sub ProcessUsersAndRoles(ByVal obj As Object)
        If TypeOf obj Is DralaVio.LanraTor.CRUsersAndRoleData Then
            Me.lstUsers.Items.Clear()
            Me.lstAvail.Items.Clear()
            Dim UsersAndRoleData As DralaVio.LanraTor.CRUsersAndRoleData = CType(obj, DralaVio.LanraTor.CRUsersAndRoleData)
            LastUserRolesData = UsersAndRoleData
            Dim User As DralaVio.LanraTor.CRUser
            For Each User In UsersAndRoleData.Users
                Me.lstUsers.Items.Add(User.Username)
                If Me.rdoRoleUser.Checked Then
                    lstAvail.Items.Add(User.Username)
                End If
            Next

            If Me.rdoUserRole.Checked Then
                Dim Role As DralaVio.LanraTor.CRRole
                For Each Role In UsersAndRoleData.Roles
                    If Role.AppDomainName = Me.cboAppDomains.Text Then
                        lstAvail.Items.Add(Role.Rolename)
                    End If
                Next
                ' When no role matches the selected domain, three built-in role names are offered
                ' so roles can still be granted by drag and drop.
                If lstAvail.Items.Count = 0 Then
                    lstAvail.Items.Add("Administer")
                    lstAvail.Items.Add("JobControl")
                    lstAvail.Items.Add("Design")
                End If
            End If
            ' The tree is redrawn from the same snapshot after the lists, using the current view
            ' and domain.
            RebuildTree(UsersAndRoleData.UserRoles)

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds CRTree as a header node, one second-level node per distinct first key, and one leaf
    ''' per pair, for the selected domain only. In the Role/User view the header is Roles with roles
    ''' below and users as leaves; the User/Role view swaps them. One of the two radio buttons must
    ''' be checked, because TopLevelNode is only created inside those branches.
    ''' </summary>
    Private Sub RebuildTree(ByVal UserRoles As DralaVio.LanraTor.DranoZos)
        Dim n As System.Windows.Forms.TreeNode
        Dim node As System.Windows.Forms.TreeNode
        Dim TopLevelNode As System.Windows.Forms.TreeNode
        Dim TopLevelImageIndex As Integer
        Dim SubLevelImageIndex As Integer
        Dim i As Integer
        Dim UserRole As DralaVio.LanraTor.DranoZo
        Dim TL As String
        Dim SL As String
        Dim AppDomain As String
        Dim LastTL As String
        Dim SL_User, SL_Role As System.Windows.Forms.TreeNode
        Dim SList As New SortedList

        'Build the Tree with information from the SERVER:
        CRTree.Nodes.Clear()

        If Me.rdoRoleUser.Checked Then
            TopLevelImageIndex = 1
            SubLevelImageIndex = 0

            TopLevelNode = New System.Windows.Forms.TreeNode
            TopLevelNode.Text = "Roles"
            TopLevelNode.ImageIndex = 0
            TopLevelNode.SelectedImageIndex = 0
            CRTree.Nodes.Add(TopLevelNode)
        End If
        If Me.rdoUserRole.Checked Then
            TopLevelImageIndex = 0
            SubLevelImageIndex = 1

            TopLevelNode = New System.Windows.Forms.TreeNode
            TopLevelNode.Text = "Users"
            TopLevelNode.ImageIndex = 1
            TopLevelNode.SelectedImageIndex = 1
            CRTree.Nodes.Add(TopLevelNode)

        End If

        'Use a sorted list to sort since the UserRoles collection
        'does not provide sorting
        For Each UserRole In UserRoles
            ' The key is first,second,domain and the value is the leaf text, so SortedList orders
            ' entries by first key, then second. Example: role Design, user bob, domain
            ' SharedDomain gives key Design,bob,SharedDomain with value bob. Adding the same pair
            ' twice makes SortedList.Add throw, since keys must be unique.
            If Me.rdoRoleUser.Checked Then
                SList.Add(UserRole.Rolename & "," & UserRole.Username & "," & UserRole.AppDomainName, UserRole.Username)
            End If
            If Me.rdoUserRole.Checked Then
                SList.Add(UserRole.Username & "," & UserRole.Rolename & "," & UserRole.AppDomainName, UserRole.Rolename)
            End If

        Next
        LastTL = ""

        Dim separator() As Char = {","c}

        Dim substrings() As String
        Dim curString As String

        ' Keys are walked in sorted order, so entries sharing a first key are adjacent and
        ' comparing with LastTL is enough to group them. Example: Admin,alice,D then Admin,bob,D
        ' then Design,alice,D give an Admin node holding alice and bob and a Design node holding
        ' alice.
        For i = 0 To SList.Count - 1
            curString = CStr(SList.GetKey(i))
            ' Split the string at the delimiters.
            substrings = curString.Split(separator)

            ' Index 0 is the group text and index 2 the domain, which holds while names contain no
            ' commas; the leaf text comes from the stored value, not index 1.
            TL = substrings(0)
            AppDomain = substrings(2)
            SL = CStr(SList.GetByIndex(i))

            'Check to see that the Role is in the current AppDomain
            If AppDomain = cboAppDomains.Text Then
                'Only add the Level 1 role if it has not been added:
                If TL <> LastTL Then
                    ' A new group node starts here; the Else branch appends to the n left from an
                    ' earlier pass, which is the node for the same first key because skipped
                    ' domains never update LastTL.
                    n = New System.Windows.Forms.TreeNode
                    n.Text = TL
                    n.ImageIndex = TopLevelImageIndex
                    n.SelectedImageIndex = SubLevelImageIndex
                    TopLevelNode.Nodes.Add(n)
                    node = New System.Windows.Forms.TreeNode
                    node.Text = SL
                    ' Each second-level node ends with ImageIndex equal to SubLevelImageIndex
                    ' while leaves keep the default. CRTree_DragDrop relies on this value, 0 in
                    ' the Role/User view and 1 in the User/Role view, to tell a second-level node
                    ' from a leaf.
                    n.ImageIndex = SubLevelImageIndex
                    node.SelectedImageIndex = TopLevelImageIndex
                    n.Nodes.Add(node)
                Else
                    node = New System.Windows.Forms.TreeNode
                    node.Text = SL
                    n.ImageIndex = SubLevelImageIndex
                    node.SelectedImageIndex = TopLevelImageIndex
                    n.Nodes.Add(node)
                End If
                LastTL = TL
            End If
        Next
        ' These tree-wide image indexes apply to nodes without their own, which here are the
        ' leaves.
        CRTree.ImageIndex = TopLevelImageIndex
        CRTree.SelectedImageIndex = SubLevelImageIndex
        TopLevelNode.Expand()
        ' The header is expanded and selected by default; a recent drop below may move the
        ' selection.
        CRTree.SelectedNode = TopLevelNode

        'This code shows the newly dropped role with the user
        If LastDroppedUser <> "" And LastDroppedRole <> "" Then
            ' In the Role/User view the dropped role is a second-level node with the user as a
            ' leaf under it; the User/Role view below searches the other way round. The last match
            ' found is selected and its parent expanded.
            If Me.rdoRoleUser.Checked Then
                For Each n In TopLevelNode.Nodes
                    If n.Text = LastDroppedRole Then
                        For Each node In n.Nodes
                            If node.Text = LastDroppedUser Then
                                SL_User = node
                            End If
                        Next
                    End If
                Next
                If SL_User IsNot Nothing Then
                    SL_User.Parent.Expand()
                    CRTree.SelectedNode = SL_User
                End If
            End If
            If Me.rdoUserRole.Checked Then
                For Each n In TopLevelNode.Nodes
                    If n.Text = LastDroppedUser Then
                        For Each node In n.Nodes
                            If node.Text = LastDroppedRole Then
                                SL_Role = node
                            End If
                        Next
                    End If
                Next
                If SL_Role IsNot Nothing Then
                    SL_Role.Parent.Expand()
                    CRTree.SelectedNode = SL_Role
                End If
            End If
            ' Cleared so later refreshes, such as after a revoke or a domain change, keep the
            ' default header selection.
            LastDroppedUser = ""
            LastDroppedRole = ""
        End If
        SList.Clear()
        SList = Nothing
    End Sub

    ''' <summary>
    ''' The reply must be a CRSimpleMessage, or CType throws InvalidCastException. Only OK confirms
    ''' and clears the inputs; the lists are refreshed either way so the form shows the server's
    ''' current state. Shared by btnCreateUser and btnCreateLike.
    ''' </summary>
    Private Sub ProcessAddUsersComplete(ByVal obj As Object)
        Dim Msg As PelreTo.PririRia.CRSimpleMessage
        Msg = CType(obj, PelreTo.PririRia.CRSimpleMessage)
        If Msg.Message = "OK" Then
            MsgBox("User Created: " & Me.txtUser_AddUser.Text.Trim, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Information")
            Me.txtUser_AddUser.Text = ""
            Me.txtPwd_AddUser.Text = ""
        End If
        SendRefreshLists()
    End Sub

    ''' <summary>
    ''' Same confirmation as an add, but no refresh follows.
    ''' </summary>
    Private Sub ProcessChangePasswordComplete(ByVal obj As Object)
        Dim Msg As PelreTo.PririRia.CRSimpleMessage
        Msg = CType(obj, PelreTo.PririRia.CRSimpleMessage)
        If Msg.Message = "OK" Then
            MsgBox("Password successfully changed for: " & Me.txtUser_AddUser.Text.Trim, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Information")
            Me.txtUser_AddUser.Text = ""
            Me.txtPwd_AddUser.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Confirms on OK and refreshes either way, so a removed user drops out of the lists and tree.
    ''' </summary>
    Private Sub ProcessDeleteUserComplete(ByVal obj As Object)
        Dim Msg As PelreTo.PririRia.CRSimpleMessage
        Msg = CType(obj, PelreTo.PririRia.CRSimpleMessage)
        If Msg.Message = "OK" Then
            MsgBox("User successfully removed: " & Me.txtUser_AddUser.Text.Trim, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Information")
            Me.txtUser_AddUser.Text = ""
            Me.txtPwd_AddUser.Text = ""
        End If
        SendRefreshLists()
    End Sub

    ''' <summary>
    ''' The reply content is not inspected; the refresh shows whether the grant took effect and,
    ''' through LastDroppedUser and LastDroppedRole, selects the new leaf.
    ''' </summary>
    Private Sub ProcessAddUserToRole(ByVal obj As Object)
        SendRefreshLists()
    End Sub

    ''' <summary>
    ''' The reply is likewise not inspected; the refresh redraws the tree without the removed leaf.
    ''' </summary>
    Private Sub ProcessRemoveUserFromRole(ByVal obj As Object)
        SendRefreshLists()
    End Sub

    ''' <summary>
    ''' A domain change refetches everything instead of filtering the cached snapshot.
    ''' </summary>
    Private Sub cboAppDomains_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAppDomains.SelectedIndexChanged
        SendRefreshLists()
    End Sub

    ''' <summary>
    ''' Message carries the trimmed name, UDF1 the trimmed password and UDF2 True or False from
    ''' chkAdmin. An empty name stops here; an empty password only asks for confirmation.
    ''' </summary>
    Private Sub btnCreateUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateUser.Click
        If Me.txtUser_AddUser.Text.Trim = "" Then
            If InStr(Me.txtUser_AddUser.Text, " ") > 0 Then
                MsgBox("Please enter a valid user name with no spaces", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Error")
            Else
                MsgBox("Please enter a valid user name", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Error")
            End If
            Exit Sub
        End If
        If Me.txtPwd_AddUser.Text.Trim = "" Then
            If MsgBox("Although passwords are not necessary, it is advisable that you use password protection.  Continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Warning") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Dim Msg As PelreTo.PririRia.CRSimpleMessage
        Msg = New PelreTo.PririRia.CRSimpleMessage(Me.txtUser_AddUser.Text.Trim)
        Msg.UDF1 = Me.txtPwd_AddUser.Text.Trim
        If Me.chkAdmin.Checked Then
            Msg.UDF2 = "True"
        Else
            Msg.UDF2 = "False"
        End If

        Dim Form As PelreTo.PririRia.CRSendAndWaitForm
        Dim C As PelreTo.PririRia.CRProcessCommand
        Dim TimeOutFlag As Boolean = False
        Form = New PelreTo.PririRia.CRSendAndWaitForm(MyConnection, ServerWaitTime)
        C = New PelreTo.PririRia.CRProcessCommand("ADMIN_ADDUSERS", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
        C.ObjectToProcess = Msg
        Form.SendObject = C
        Form.SendOnShowDialog = True
        ' PROCESSADDUSERS is also the reply btnCreateLike waits for, so both share
        ' ProcessAddUsersComplete.
        Form.ExpectedReturnCommand = "PROCESSADDUSERS"
        Form.ShowDialog()
        If Form.TimedOutFlag = False Then
            If Form.ReturnObject IsNot Nothing Then
                If TypeOf Form.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                    C = CType(Form.ReturnObject, PelreTo.PririRia.CRProcessCommand)
                    ProcessAddUsersComplete(C.ObjectToProcess)
                End If
            End If
        End If
        Form.Reset(MyConnection, ServerWaitTime)
        Form.UnHookEvents()
        Form.Dispose()
        Form = Nothing
    End Sub

    ''' <summary>
    ''' Typed spaces are swallowed in the name and password boxes; values are still trimmed when
    ''' read.
    ''' </summary>
    Private Sub txtUser_AddUser_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUser_AddUser.KeyPress
        'No spaces
        If e.KeyChar = CChar(" ") Then e.Handled = True
    End Sub

    Private Sub txtPwd_AddUser_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPwd_AddUser.KeyPress
        'No spaces
        If e.KeyChar = CChar(" ") Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Same checks as creating a user; the message carries the name with the new password in UDF1
    ''' and no admin flag.
    ''' </summary>
    Private Sub btnChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangePassword.Click
        If Me.txtUser_AddUser.Text.Trim = "" Then
            If InStr(Me.txtUser_AddUser.Text, " ") > 0 Then
                MsgBox("Please enter a valid user name with no spaces", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Error")
            Else
                MsgBox("Please enter a valid user name", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Error")
            End If

            Exit Sub
        End If
        If Me.txtPwd_AddUser.Text.Trim = "" Then
            If MsgBox("Although passwords are not necessary, it is advisable that you use password protection.  Continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Warning") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Dim Msg As PelreTo.PririRia.CRSimpleMessage
        Msg = New PelreTo.PririRia.CRSimpleMessage(Me.txtUser_AddUser.Text.Trim)
        Msg.UDF1 = Me.txtPwd_AddUser.Text.Trim

        Dim Form As PelreTo.PririRia.CRSendAndWaitForm
        Dim C As PelreTo.PririRia.CRProcessCommand
        Dim TimeOutFlag As Boolean = False
        Form = New PelreTo.PririRia.CRSendAndWaitForm(MyConnection, ServerWaitTime)
        C = New PelreTo.PririRia.CRProcessCommand("ADMIN_CHANGEPASSWORD", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
        C.ObjectToProcess = Msg
        Form.SendObject = C
        Form.SendOnShowDialog = True
        Form.ExpectedReturnCommand = "PROCESSCHANGEPASSWORD"
        Form.ShowDialog()
        If Form.TimedOutFlag = False Then
            If Form.ReturnObject IsNot Nothing Then
                If TypeOf Form.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                    C = CType(Form.ReturnObject, PelreTo.PririRia.CRProcessCommand)
                    ProcessChangePasswordComplete(C.ObjectToProcess)
                End If
            End If
        End If
        Form.Reset(MyConnection, ServerWaitTime)
        Form.UnHookEvents()
        Form.Dispose()
        Form = Nothing
    End Sub

    ''' <summary>
    ''' Fills the edit fields from the selected user in the cached snapshot, showing its IsAdmin
    ''' value and clearing the password. When the lookup yields Nothing, the raw list text is used
    ''' and the admin box is cleared. A refresh must have set LastUserRolesData first.
    ''' </summary>
    Private Sub lstUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstUsers.SelectedIndexChanged
        'Pick up the user from the user list
        Dim User As DralaVio.LanraTor.CRUser = LastUserRolesData.Users.Item(Me.lstUsers.SelectedItem)
        If User IsNot Nothing Then
            Me.txtUser_AddUser.Text = User.Username
            Me.chkAdmin.Checked = User.IsAdmin
            Me.txtPwd_AddUser.Text = ""
        Else
            Me.txtUser_AddUser.Text = CStr(Me.lstUsers.SelectedItem)
            Me.txtPwd_AddUser.Text = ""
            Me.chkAdmin.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Only the name is sent. ADMINISTRATOR is refused in any letter case after trimming, e.g. "
    ''' administrator" is blocked.
    ''' </summary>
    Private Sub btnDeleteUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteUser.Click
        If Me.txtUser_AddUser.Text.Trim = "" Then
            MsgBox("Please enter a valid user name", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Error")
            Exit Sub
        End If
        If Me.txtUser_AddUser.Text.Trim.ToUpper = "ADMINISTRATOR" Then
            MsgBox("Unable to delete the Administrator account", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

        Dim Msg As PelreTo.PririRia.CRSimpleMessage
        Msg = New PelreTo.PririRia.CRSimpleMessage(Me.txtUser_AddUser.Text.Trim)

        Dim Form As PelreTo.PririRia.CRSendAndWaitForm
        Dim C As PelreTo.PririRia.CRProcessCommand
        Dim TimeOutFlag As Boolean = False
        Form = New PelreTo.PririRia.CRSendAndWaitForm(MyConnection, ServerWaitTime)
        C = New PelreTo.PririRia.CRProcessCommand("ADMIN_DELETEUSER", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
        C.ObjectToProcess = Msg
        Form.SendObject = C
        Form.SendOnShowDialog = True
        Form.ExpectedReturnCommand = "PROCESSDELETEUSER"
        Form.ShowDialog()
        If Form.TimedOutFlag = False Then
            If Form.ReturnObject IsNot Nothing Then
                If TypeOf Form.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                    C = CType(Form.ReturnObject, PelreTo.PririRia.CRProcessCommand)
                    ProcessDeleteUserComplete(C.ObjectToProcess)
                End If
            End If
        End If
        Form.Reset(MyConnection, ServerWaitTime)
        Form.UnHookEvents()
        Form.Dispose()
        Form = Nothing
    End Sub

    ''' <summary>
    ''' A toggle runs both radio handlers, one for the button being cleared and one for the button
    ''' being set; only the handler whose button is now checked relabels the panels and redraws.
    ''' </summary>
    Private Sub rdoRoleUser_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoRoleUser.CheckedChanged
        If IsLoaded = False Then Exit Sub

        If Me.rdoRoleUser.Checked = True Then
            Me.lblList.Text = "Users"
            Me.lblTree.Text = "Roles / Users"
            ' Redraws from LastUserRolesData without asking the server.
            ProcessUsersAndRoles(LastUserRolesData)
        End If
    End Sub

    Private Sub rdoUserRole_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoUserRole.CheckedChanged
        If IsLoaded = False Then Exit Sub

        If Me.rdoUserRole.Checked = True Then
            Me.lblList.Text = "Roles"
            Me.lblTree.Text = "Users / Roles"
            ProcessUsersAndRoles(LastUserRolesData)
        End If
    End Sub

    ''' <summary>
    ''' Starts a drag carrying the selected entry's text, allowing copy or move. With no selection,
    ''' SelectedIndex is -1, the item lookup throws and the empty Catch means no drag starts.
    ''' DoDragDrop is called late-bound on sender.
    ''' </summary>
    Private Sub lstAvail_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstAvail.MouseDown
        Dim s As String
        Try
            s = CStr(CType(sender, System.Windows.Forms.ListBox).Items(CType(sender, System.Windows.Forms.ListBox).SelectedIndex))
            sender.DoDragDrop(s, DragDropEffects.Copy Or DragDropEffects.Move)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Grants a role by drop. The dropped text is a user in the Role/User view or a role in the
    ''' User/Role view, and the node under the cursor, or its parent when a leaf is hit, supplies
    ''' the other half. Empty text, the text Tree, empty space and the header node are all refused.
    ''' </summary>
    Private Sub CRTree_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CRTree.DragDrop
        Dim S As String = e.Data.GetData(DataFormats.Text).ToString
        If (S.Trim <> "") And (S.Trim <> "Tree") Then
            Dim n As System.Windows.Forms.TreeNode
            ' Drag coordinates are screen coordinates and are converted to tree client coordinates
            ' before hit-testing.
            n = CRTree.GetNodeAt(CRTree.PointToClient(New Point(e.X, e.Y)))
            If n Is Nothing Then Exit Sub

            If (n.Text = "Roles") Or (n.Text = "Users") Then
                MsgBox("Unable to drop at this location")
                Exit Sub
            End If

            Dim LookForImageType As Integer
            Dim SL As System.Windows.Forms.TreeNode
            If Me.rdoRoleUser.Checked = True Then LookForImageType = 0
            If Me.rdoUserRole.Checked = True Then LookForImageType = 1
            'Get the subnode so we know the level we are looking for 
            If n.ImageIndex = LookForImageType Then
                SL = n
            Else
                SL = n.Parent
            End If

            Dim Msg As PelreTo.PririRia.CRSimpleMessage
            ' Both views produce the same shape: user in Message, role in UDF1, domain in UDF2.
            ' E.g. dropping user bob on role Design in domain D gives Message bob, UDF1 Design,
            ' UDF2 D.
            If Me.rdoRoleUser.Checked = True Then
                Msg = New PelreTo.PririRia.CRSimpleMessage(S)
                Msg.UDF1 = SL.Text
                Msg.UDF2 = Me.cboAppDomains.Text
            End If
            If Me.rdoUserRole.Checked = True Then
                Msg = New PelreTo.PririRia.CRSimpleMessage(SL.Text)
                Msg.UDF1 = S
                Msg.UDF2 = Me.cboAppDomains.Text
            End If
            ' Remembered so the refresh after the grant selects the new leaf in RebuildTree.
            LastDroppedUser = Msg.Message
            LastDroppedRole = Msg.UDF1


            Dim Form As PelreTo.PririRia.CRSendAndWaitForm
            Dim C As PelreTo.PririRia.CRProcessCommand

            Form = New PelreTo.PririRia.CRSendAndWaitForm(MyConnection, ServerWaitTime)

            C = New PelreTo.PririRia.CRProcessCommand("ADMIN_ADDUSERTOROLE", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
            C.ObjectToProcess = Msg
            Form.SendObject = C
            Form.SendOnShowDialog = True
            Form.ExpectedReturnCommand = "PROCESSADDUSERTOROLE"
            Form.ShowDialog()
            If Form.TimedOutFlag = False Then
                If Form.ReturnObject IsNot Nothing Then
                    If TypeOf Form.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                        C = CType(Form.ReturnObject, PelreTo.PririRia.CRProcessCommand)
                        ProcessAddUserToRole(C.ObjectToProcess)
                    End If
                End If
            End If
            Form.Reset(MyConnection, ServerWaitTime)
            Form.UnHookEvents()
            Form.Dispose()
            Form = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Any text drag is accepted and shown as a move, one of the effects lstAvail_MouseDown allows.
    ''' </summary>
    Private Sub CRTree_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CRTree.DragEnter
        If (e.Data.GetDataPresent(DataFormats.Text)) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Revokes the selected pair using the same message shape as a grant. In both views TL ends as
    ''' the user and SL as the role, e.g. leaf bob under role Design gives Message bob, UDF1 Design.
    ''' </summary>
    Private Sub btnRevoke_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRevoke.Click
        'Checks that the node selected is a sub-node before revoking
        Dim TL As String
        Dim SL As String
        Dim node As System.Windows.Forms.TreeNode
        Dim n As System.Windows.Forms.TreeNode
        Dim Msg As PelreTo.PririRia.CRSimpleMessage
        Try
            ' With no selection, reading Parent throws and the exception text is shown instead.
            n = Me.CRTree.SelectedNode
            node = n.Parent
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        ' An expanded node is a group, not a leaf, and is skipped; collapsed group nodes are
        ' caught by the header tests below.
        If n.IsExpanded Then Exit Sub

        If Me.rdoRoleUser.Checked = True Then
            TL = Me.CRTree.SelectedNode.Text
            SL = node.Text
            If SL = "Roles" Then Exit Sub
        End If
        If Me.rdoUserRole.Checked = True Then
            TL = node.Text
            SL = Me.CRTree.SelectedNode.Text
            If TL = "Users" Then Exit Sub
        End If

        ' No role is ever revoked from the ADMINISTRATOR user, in any letter case.
        If TL.ToUpper = "ADMINISTRATOR" Then
            MsgBox("Unable to revoke Administrator", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        Msg = New PelreTo.PririRia.CRSimpleMessage(TL)
        Msg.UDF1 = SL
        Msg.UDF2 = Me.cboAppDomains.Text

        Dim Form As PelreTo.PririRia.CRSendAndWaitForm
        Dim C As PelreTo.PririRia.CRProcessCommand

        Form = New PelreTo.PririRia.CRSendAndWaitForm(MyConnection, ServerWaitTime)

        C = New PelreTo.PririRia.CRProcessCommand("ADMIN_REMOVEUSERFROMROLE", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
        C.ObjectToProcess = Msg
        Form.SendObject = C
        Form.SendOnShowDialog = True
        Form.ExpectedReturnCommand = "PROCESSREMOVEUSERFROMROLE"
        Form.ShowDialog()
        If Form.TimedOutFlag = False Then
            If Form.ReturnObject IsNot Nothing Then
                If TypeOf Form.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                    C = CType(Form.ReturnObject, PelreTo.PririRia.CRProcessCommand)
                    ProcessRemoveUserFromRole(C.ObjectToProcess)
                End If
            End If
        End If
        Form.Reset(MyConnection, ServerWaitTime)
        Form.UnHookEvents()
        Form.Dispose()
        Form = Nothing
    End Sub

    ''' <summary>
    ''' Refreshes once more, publishes the snapshot to MyUserRoles and the current user's roles to
    ''' MyCurrentRoles, then closes. Any exception, such as a Nothing snapshot after a failed
    ''' refresh, is shown in full, and the form still closes.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            SendRefreshLists()
            MyUserRoles = LastUserRolesData
            MyCurrentRoles = MyUserRoles.UserRoles.GetRoles(CurrentUsername)
        Catch Ex As Exception
            MsgBox(ParseException(Ex))
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the text from the exception message, then the first inner message in brackets on a
    ''' new line, then a blank line and the stack trace; missing parts are left out and Nothing
    ''' gives an empty string. Example: message A with inner B gives A, CRLF, " [B]", CRLF CRLF,
    ''' then the trace. Only one inner level is shown.
    ''' </summary>
    Shared Function ParseException(ByVal Ex As Exception) As String
        Dim NewLine, Message As String

        NewLine = Chr(13) & Chr(10)
        Message = ""
        If Not Ex Is Nothing Then
            If Not Ex.Message Is Nothing Then
                Message = Ex.Message
            End If
            If Not Ex.InnerException Is Nothing Then
                Message = Message & NewLine & " [" & Ex.InnerException.Message & "]"
            End If
            If Not Ex.StackTrace Is Nothing Then
                Message = Message & NewLine & NewLine & Ex.StackTrace
            End If
        End If
        Return Message
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Creates a new user modelled on the user selected in lstUsers: Message is that existing user,
    ''' UDF1 the new name and UDF2 the password. The reply is handled like a plain add.
    ''' </summary>
    Private Sub btnCreateLike_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateLike.Click

        If Me.txtUser_AddUser.Text.Trim = "" Then
            MsgBox("Please enter a valid user name", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Error")
            Exit Sub
        End If
        If Me.txtPwd_AddUser.Text.Trim = "" Then
            If MsgBox("Although passwords are not necessary, it is advisable that you use password protection.  Continue?", MsgBoxStyle.YesNo + MsgBoxStyle.Information, "Warning") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        'Pick up the user from the user list
        Dim User As String = CStr(Me.lstUsers.SelectedItem)
        If User.Trim = "" Then
            MsgBox("Please select a user from the list that you would like to Create Like...", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

        Dim Msg As PelreTo.PririRia.CRSimpleMessage = New PelreTo.PririRia.CRSimpleMessage(User)
        Msg.UDF1 = Me.txtUser_AddUser.Text.Trim
        Msg.UDF2 = Me.txtPwd_AddUser.Text.Trim

        Dim Form As PelreTo.PririRia.CRSendAndWaitForm
        Dim C As PelreTo.PririRia.CRProcessCommand
        Form = New PelreTo.PririRia.CRSendAndWaitForm(MyConnection, ServerWaitTime)
        C = New PelreTo.PririRia.CRProcessCommand("ADMIN_ADDUSERSLIKE", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
        C.ObjectToProcess = Msg
        Form.SendObject = C
        Form.SendOnShowDialog = True
        Form.ExpectedReturnCommand = "PROCESSADDUSERS"
        Form.ShowDialog()
        If Form.TimedOutFlag = False Then
            If Form.ReturnObject IsNot Nothing Then
                If TypeOf Form.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                    C = CType(Form.ReturnObject, PelreTo.PririRia.CRProcessCommand)
                    ProcessAddUsersComplete(C.ObjectToProcess)
                End If
            End If
        End If
        Form.Reset(MyConnection, ServerWaitTime)
        Form.UnHookEvents()
        Form.Dispose()
        Form = Nothing
    End Sub
    ''' <summary>
    ''' Acts only for a name present in lstUsers, compared case-insensitively; an unknown name exits
    ''' with the box left as clicked. The Administrator account is forced back to checked. On an OK
    ''' reply the cached user's IsAdmin is updated, so reselecting that user shows the new state
    ''' without a refresh.
    ''' </summary>
    Private Sub chkAdmin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdmin.Click
        'Can't flag a non-existant user as Admin
        Dim UserFound As Boolean
        Try
            UserFound = False
            Dim s As String
            ' Items are read as strings, which holds because lstUsers is filled only with user
            ' names.
            For Each s In Me.lstUsers.Items
                If s.ToUpper = Me.txtUser_AddUser.Text.Trim.ToUpper Then UserFound = True
            Next
            If UserFound = False Then

                Exit Sub
            End If
        Catch
        Finally
            UserFound = True
        End Try

        If Me.txtUser_AddUser.Text.Trim = "" Then
            MsgBox("Please enter a valid user name", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Error")
            Exit Sub
        End If
        Dim SetToTrue As Boolean
        Dim Msg As PelreTo.PririRia.CRSimpleMessage
        'Don't uncheck the Administrator
        If Me.txtUser_AddUser.Text.Trim.ToUpper = "ADMINISTRATOR" Then
            Me.chkAdmin.Checked = True
            Exit Sub
        Else
            If Me.chkAdmin.Checked Then
                Msg = New PelreTo.PririRia.CRSimpleMessage(Me.txtUser_AddUser.Text.Trim)
                Msg.UDF1 = "True"
                SetToTrue = True
            Else
                Msg = New PelreTo.PririRia.CRSimpleMessage(Me.txtUser_AddUser.Text.Trim)
                Msg.UDF2 = "False"
                SetToTrue = False
            End If
        End If

        Dim Form As PelreTo.PririRia.CRSendAndWaitForm
        Dim C As PelreTo.PririRia.CRProcessCommand
        Form = New PelreTo.PririRia.CRSendAndWaitForm(MyConnection, ServerWaitTime)
        C = New PelreTo.PririRia.CRProcessCommand("ADMIN_SETUSERADMINBIT", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
        C.ObjectToProcess = Msg
        Form.SendObject = C
        Form.SendOnShowDialog = True
        Form.ExpectedReturnCommand = "PROCESSUSERADMINBIT"
        Form.ShowDialog()
        If Form.TimedOutFlag = False Then
            If Form.ReturnObject IsNot Nothing Then
                If TypeOf Form.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                    C = CType(Form.ReturnObject, PelreTo.PririRia.CRProcessCommand)
                    If TypeOf C.ObjectToProcess Is PelreTo.PririRia.CRSimpleMessage Then
                        Msg = CType(C.ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                        If Msg.Message = "OK" Then
                            ' Updates the cached snapshot only; the lists and tree are not
                            ' redrawn.
                            LastUserRolesData.Users.Item(Me.txtUser_AddUser.Text).IsAdmin = SetToTrue
                        End If
                    End If
                End If
            End If
        End If
        Form.Reset(MyConnection, ServerWaitTime)
        Form.UnHookEvents()
        Form.Dispose()
        Form = Nothing
    End Sub

    ''' <summary>
    ''' Help is shown against a shared hidden form, and any failure to open it is ignored.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The owner form is created on first use and again after disposal; the same instance
            ' serves every later help request.
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            ' Opens the User_Administration.htm topic from the help file in the application
            ' directory.
            Call Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "User_Administration.htm")
        Catch ex As Exception
        End Try
    End Sub

End Class
