' A modal dialog for picking a design file in a server-side folder tree, used for opening, saving
' and saving-as. On load it asks the server for the application domain list, keeps the domains the
' user's roles may design in, and roots a "Jobs" tree at the chosen domain's folder that fills in
' one folder at a time. Domain, listing and folder-creation requests share one CRSendAndWait
' object. Their replies come back through ServerFileDialog_DataReceived, which routes each command
' name to its handler, and fields hold the tree node a request concerns until its reply arrives.
' OK checks the design name, builds the full .xml path, runs blocking existence checks for saves
' and sets Status before the form closes.
Namespace AldaZo
Public Class ServerFileOpenSave

    Private ptrConn As PelreTo.PririRia.SmartConnection
    ''' <summary>
    ''' The folder node whose listing was asked for last; ProcessDirectoryInfo and EnumerateDirs add
    ''' the reply's children to it, so it must stay set from TreeView1_BeforeExpand until the reply.
    ''' </summary>
    Private LastFullPathRequestNode As System.Windows.Forms.TreeNode
    Private DirInfo As PelreTo.PririRia.CRServerDirectoryInfo
    Private m_SelectedPath As String
    Private m_SelectedDesignName As String
    Private m_SelectedAppDomain As String
    Private m_SendAndWait As PelreTo.PririRia.CRSendAndWait
    Private m_ShowFiles As Boolean
    Private m_DialogType As ServerFileDialogTypes
    ''' <summary>
    ''' The selected domain's m_FilePath with a trailing backslash; server paths are built as
    ''' ADPath, domain name, backslash, then a tree node's FullPath.
    ''' </summary>
    Private ADPath As String
    ''' <summary>
    ''' True only after btnOK_Click passes all its checks; the caller reads it through Status once
    ''' the form has closed.
    ''' </summary>
    Private m_Status As Boolean

    ''' <summary>
    ''' Wait time read from the config file in ServerFileOpenSave_Load, passed to every Reset and to
    ''' each CRSendAndWaitForm.
    ''' </summary>
    Private m_ServerWaitTime As Integer
    ''' <summary>
    ''' Set by btnNewFolder_Click and read by ProcessDirectoryCreation when the server confirms: the
    ''' node the new folder goes under and the node prepared for it.
    ''' </summary>
    Private ProcessDirParent As System.Windows.Forms.TreeNode
    Private ProcessDirWork As System.Windows.Forms.TreeNode
    ''' <summary>
    ''' The full domain list from the server, including domains left out of the combo;
    ''' SelectedDomainPath and DoesJobExistInThisAppDomain look names up here.
    ''' </summary>
    Private AppDomains() As LanraTor.LanraTor.CRApplicationDomain

    Private m_UserRoles As ArrayList
    Private m_NewFolderClicked As Boolean
    Private HelpPath As String
    ''' <summary>
    ''' True from a listing request until its reply or timeout; TreeView1_BeforeExpand uses it to
    ''' allow only one outstanding listing.
    ''' </summary>
    Private m_ListingAsked As Boolean

    ''' <summary>
    ''' Chosen by the caller through DialogType; Save and SaveAs make btnOK_Click check for an
    ''' existing file or job before accepting.
    ''' </summary>
    Public Enum ServerFileDialogTypes
        Open
        Save
        SaveAs
    End Enum

    ''' <summary>
    ''' The caller's connection carries every request the dialog sends, and UserRoles decides which
    ''' domains ProcessAppDomainList shows. The wait object starts with 30 and gets the configured
    ''' wait on each Reset.
    ''' </summary>
    Public Sub New(ByVal conn As PelreTo.PririRia.SmartConnection, ByVal UserRoles As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ptrConn = conn
        m_SendAndWait = New PelreTo.PririRia.CRSendAndWait(ptrConn, 30)
        m_ShowFiles = True
        m_DialogType = ServerFileDialogTypes.Open
        m_UserRoles = UserRoles

    End Sub

    Private Sub ServerFileOpenSave_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SWF As BradaVex.CR.CRConfigFile, waittime As Integer = 30
        Dim cmd As PelreTo.PririRia.CRProcessCommand

        SWF = New BradaVex.CR.CRConfigFile
        waittime = SWF.ConfigSettings.ServerTimeout
        SWF.Cleanup()
        SWF = Nothing
        ' A configured timeout under 30 is replaced by 600: a setting of 10 becomes 600, while 45
        ' stays 45.
        If waittime < 30 Then
            waittime = 600
        End If

        m_ServerWaitTime = waittime

        HelpPath = AppDomain.CurrentDomain.BaseDirectory()
        ' BaseDirectory may or may not end in a backslash; one is added so the help file name
        ' joins correctly.
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath &= "\"
        End If
        Me.HelpProvider1.HelpNamespace = HelpPath + "VISHelp.chm"

        m_Status = False
        m_NewFolderClicked = False

        ' Handlers are attached before the first Send so the domain list reply is not missed;
        ' ServerFileOpenSave_Closed removes them again.
        AddHandler m_SendAndWait.ServerResponse, AddressOf ServerFileDialog_DataReceived
        AddHandler m_SendAndWait.ServerTimeout, AddressOf ServerFileDialog_TimedOut
        AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed

        cmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTAPPDOMAINLIST")
        cmd.ObjectToProcess = Nothing

        ' The reply arrives as ADMIN_PROCESSAPPDOMAINLIST and is handled by ProcessAppDomainList,
        ' which also restores the default cursor.
        m_SendAndWait.Send(cmd)
        Cursor = Cursors.WaitCursor

    End Sub


    Public Property SelectedPath() As String
        Get
            Return m_SelectedPath
        End Get
        Set(ByVal Value As String)
            m_SelectedPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Set True by btnNewFolder_Click when a create request is sent; only the Load handler sets it
    ''' back to False.
    ''' </summary>
    ReadOnly Property NewFolderClicked() As Boolean
        Get
            Return m_NewFolderClicked
        End Get
    End Property

    Public Property SelectedDesignName() As String
        Get
            Return m_SelectedDesignName
        End Get
        Set(ByVal Value As String)
            m_SelectedDesignName = Value
        End Set
    End Property

    Public Property SelectedAppDomain() As String
        Get
            Return m_SelectedAppDomain
        End Get
        Set(ByVal Value As String)
            m_SelectedAppDomain = Value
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

    Public Property Status() As Boolean
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Boolean)
            m_Status = Value
        End Set
    End Property

    Public Property DialogType() As ServerFileDialogTypes
        Get

            Return m_DialogType

        End Get

        Set(ByVal Value As ServerFileDialogTypes)
            ' Store this value in our private variable
            m_DialogType = Value
            ' Each dialog type writes its own header text, so HeaderText must be set after
            ' DialogType to keep a custom caption.
            Select Case m_DialogType
                Case ServerFileDialogTypes.Open
                    lblName.Text = "Open a design from the server repository"
                Case ServerFileDialogTypes.Save
                    lblName.Text = "Save a design to the server repository"
                Case ServerFileDialogTypes.SaveAs
                    lblName.Text = "Save design as..."
            End Select
        End Set

    End Property

    Public Property HeaderText() As String
        Get
            Return Me.lblName.Text
        End Get

        Set(ByVal Value As String)
            Me.lblName.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Disabling the box also stops TreeView1_AfterSelect from replacing the name when a design
    ''' node is clicked.
    ''' </summary>
    Public Sub SetDesignNameAndLockIt(ByVal DesignName As String)
        txtDesignName.Text = DesignName
        txtDesignName.Enabled = False
    End Sub

    ''' <summary>
    ''' Clearing the flag lets the next folder expand send a new listing request; Reset re-arms the
    ''' shared wait object with the configured wait.
    ''' </summary>
    Private Sub ServerFileDialog_TimedOut()
        m_ListingAsked = False
        MsgBox("Timed out waiting for Server")
        m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
    End Sub

    Public Sub ServerConnectionClosed()
        Cursor = Cursors.Default
        MsgBox("Server Connection Closed!")
    End Sub

    Private Sub ServerFileDialog_DataReceived(ByVal data As Object)
        ' The reply ends the wait, whatever it holds.
        m_ListingAsked = False
        If TypeOf data Is PelreTo.PririRia.CRProcessCommand Then
            Dim cmd As PelreTo.PririRia.CRProcessCommand

            cmd = CType(data, PelreTo.PririRia.CRProcessCommand)
            ' Replies are routed by command name; names not listed here, and objects that are not
            ' commands, are ignored.
            Select Case cmd.Command

                Case "ADMIN_PROCESSAPPDOMAINLIST"
                    ProcessAppDomainList(cmd.ObjectToProcess)

                Case "PROCESSDIRECTORYINFO"
                    ProcessDirectoryInfo(cmd.ObjectToProcess)

                Case "FILEIO_DIRECTORYCREATED"
                    ProcessDirectoryCreation(cmd.ObjectToProcess)

                Case "PROCESSSERVERERROR"
                    Cursor = Cursors.Default
                    xDocGlobals.BuildServerErrorMessage(cmd.ObjectToProcess)

            End Select
        Else
            ' Not a CRProcessCommand
            Exit Sub
        End If

    End Sub

    Private Sub ProcessAppDomainList(ByVal obj As Object)

        Dim ADName As String
        Dim lastgood As Integer = 0, securityobj As DralaVio.LanraTor.CRSecurityCheck
        Dim configfile As BradaVex.CR.CRConfigFile

        Cursor = Cursors.Default

        ' Only a CRApplicationDomain array is handled; any other object leaves the combo and tree
        ' untouched.
        If TypeOf obj Is LanraTor.LanraTor.CRApplicationDomain() Then
            securityobj = New DralaVio.LanraTor.CRSecurityCheck(m_UserRoles)

            AppDomains = CType(obj, LanraTor.LanraTor.CRApplicationDomain())
            cboAppDomain.Items.Clear()

            For Each val As LanraTor.LanraTor.CRApplicationDomain In AppDomains

                ' Only domains the security check answers Yes for are listed, so the combo can
                ' hold fewer entries than AppDomains.
                If securityobj.CanUserDesignIn(val.m_ApplicationDomainName) = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.Yes Then
                    cboAppDomain.Items.Add(val.m_ApplicationDomainName)
                End If

            Next val

            securityobj = Nothing
            'Set the selected item to the last one selected
            '(make sure that the selected item exists incase it was deleted on the client or the config file was deleted)
            ADName = ""
            lastgood = 0
            ' The favourite domain falls back to SharedDomain when the setting is Nothing, blank,
            ' or the config file cannot be read.
            Try
                configfile = New BradaVex.CR.CRConfigFile
                ADName = configfile.ConfigSettings.FavoriteAppDomain

                If ADName Is Nothing Then
                    ADName = "SharedDomain"
                End If

                If ADName.Trim = "" Then
                    ADName = "SharedDomain"
                End If
            Catch ex As Exception
                ADName = "SharedDomain"
            Finally
                If configfile IsNot Nothing Then configfile.Cleanup()
            End Try
            configfile = Nothing
            If cboAppDomain.Items.Count > 0 Then
                ' FindStringExact gives -1 for a name not in the list, which becomes 0: with a
                ' favourite of Sales and a list of SharedDomain and Test, the first entry is
                ' chosen.
                lastgood = cboAppDomain.FindStringExact(ADName)
                If lastgood < 0 Then lastgood = 0
                ' Setting SelectedIndex on the freshly cleared combo raises
                ' cboAppDomain_SelectedIndexChanged, which builds a tree and writes the favourite
                ' back to the config file. The lines below then rebuild the tree for that domain.
                cboAppDomain.SelectedIndex = lastgood
            End If

            TreeView1.Nodes.Clear()
            Dim NewNode As New System.Windows.Forms.TreeNode()

            Try
                NewNode.ImageIndex = 0
                NewNode.SelectedImageIndex = 0
                ' With an empty AppDomains array the lookup throws, and the catch below reports
                ' it.
                ADPath = SelectedDomainPath()
                If ADPath.Chars(ADPath.Length - 1) <> "\" Then
                    ADPath &= "\"c
                End If
                NewNode.Text = "Jobs"
                TreeView1.Nodes.Add(NewNode)
                ' The empty child is the placeholder that marks a folder not yet listed; expanding
                ' the root sends the first listing request.
                NewNode.Nodes.Add("")
                TreeView1.Nodes(0).Expand()
                TreeView1.SelectedNode = NewNode
            Catch ex As Exception
                MsgBox("Cannot create initial node:" & ex.ToString)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' The selected domain's folder, found by name (the list leaves out domains the user may not
    ''' design in), or the first domain's when none is selected.
    ''' </summary>
    Private Function SelectedDomainPath() As String
        ' The name match is exact and case-sensitive, and Array.Find gives Nothing when the combo
        ' text matches no domain.
        Return If(Array.Find(AppDomains, Function(d) d.m_ApplicationDomainName = cboAppDomain.Text), AppDomains(0)).m_FilePath
    End Function

    Private Sub ProcessDirectoryInfo(ByVal obj As Object)
        Dim msg As String

        ' The listing fills the node recorded in LastFullPathRequestNode, whose placeholder
        ' TreeView1_BeforeExpand already removed.
        DirInfo = CType(obj, PelreTo.PririRia.CRServerDirectoryInfo)

        If DirInfo.ServerDirectories Is Nothing And DirInfo.ServerFiles Is Nothing Then
            ' Drive not ready... user cancelled out of diskette insertion
            Cursor = Cursors.Default
            ' The placeholder comes back so the folder asks again on its next expand.
            LastFullPathRequestNode.Nodes.Add("")
            msg = "Drive is not ready"
            MsgBox(msg)
            m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
        Else
            EnumerateDirs(DirInfo)
            ' Expanding again fires TreeView1_BeforeExpand, which finds real children rather than
            ' a placeholder, sends nothing and switches the node to the open folder image.
            LastFullPathRequestNode.Expand()
        End If
        DirInfo = Nothing

        m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
        Cursor = Cursors.Default

    End Sub

    Private Sub ProcessDirectoryCreation(ByVal obj As Object)

        Try
            Dim smsg As PelreTo.PririRia.CRSimpleMessage

            smsg = CType(obj, PelreTo.PririRia.CRSimpleMessage)

            ' Any reply text other than OK is shown as a warning and the tree is left as it was.
            If smsg.Message = "OK" Then
                ' A folder not loaded yet (only its placeholder) asks the server on Expand, and
                ' that listing holds the new folder with the others. A loaded folder gets the new
                ' folder added as a real child.
                If ProcessDirParent.GetNodeCount(False) = 1 AndAlso ProcessDirParent.Nodes(0).Text = "" Then
                    ProcessDirParent.Expand()
                    Exit Sub
                End If

                ' The new node has no placeholder child, so it shows without an expand sign.
                ProcessDirParent.Expand()
                ProcessDirParent.Nodes.Add(ProcessDirWork)
            Else
                MsgBox(smsg.Message, MsgBoxStyle.OkOnly, "Warning")
            End If
        Catch ex As Exception
            ' A reply that is not a CRSimpleMessage ends here, and the cursor is reset either way.
            MsgBox(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim iStart As Short
        Dim Legal As Boolean = True
        Dim HashTable As Hashtable
        ' The keyword table is built afresh on each click.
        HashTable = BuildVBKeywordArray()

        ' Example: ADPath D:\Domains\ and domain Sales give D:\Domains\Sales\; a folder path of
        ' Jobs\Plans\ and name Report1 then yield D:\Domains\Sales\Jobs\Plans\Report1.xml.
        Dim sPath As String = ADPath & cboAppDomain.Text

        If sPath.Chars(sPath.Length - 1) <> "\" Then
            sPath &= "\"c
        End If

        ' The folder path can only come from a tree selection, since txtFolderPath_KeyPress
        ' discards typing.
        If txtFolderPath.Text.Trim = "" Then
            MsgBox("Please select a folder location", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Information, "Warning")
            m_Status = False
            Exit Sub
        End If

        sPath = sPath & txtFolderPath.Text.Trim

        If sPath.Chars(sPath.Length - 1) <> "\" Then
            sPath &= "\"c
        End If


        If txtDesignName.Text Is Nothing Then
            MsgBox("Please enter a design name", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Information, "Warning")
            m_Status = False
            Exit Sub
        End If

        If txtDesignName.Text.Trim = "" Then
            MsgBox("Please enter a design name", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Information, "Warning")
            m_Status = False
            Exit Sub
        End If

        ' The test is on the upper-cased text, so MyJobs and jobsList are both refused.
        If InStr(txtDesignName.Text.ToUpper, "JOBS") > 0 Then
            MsgBox("You cannot have the keyword ""Jobs"" in your Design Name", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Exclamation, "Error")
            Exit Sub
        End If

        ' Char.IsLetterOrDigit accepts letters outside ASCII such as é; IsValidVBWord below
        ' narrows the name to ASCII letters, digits and underscore, so Café1 passes here and is
        ' refused there.
        For iStart = 0 To txtDesignName.Text.Trim.Length - 1
            If Char.IsLetterOrDigit(txtDesignName.Text.Trim.Chars(iStart)) = False Then
                Legal = False
                Exit For
            End If
        Next iStart
        If Legal = False Then
            MsgBox("Please enter a valid design name that consists of letters and digits only", MsgBoxStyle.Information Or MsgBoxStyle.ApplicationModal, "Warning")
            m_Status = False
            Exit Sub
        End If

        If Not (HashTable Is Nothing) Then
            ' Keys are stored in upper case, so Select, select and SELECT all match; a missing key
            ' gives Nothing.
            If Not (HashTable.Item(txtDesignName.Text.Trim.ToUpper) Is Nothing) Then  ' If the given string is a reserved Visual Basic keyword
                MsgBox(txtDesignName.Text & ", cannot be a defined .NET or SQL keyword", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Warning!")
                m_Status = False
                Exit Sub
            End If
        End If
        If Not IsValidVBWord(txtDesignName.Text.Trim) Then
            MsgBox(txtDesignName.Text & ", cannot contain type characters or spaces", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Warning!")
            m_Status = False
            Exit Sub
        End If
        ' A name such as 2ndRun is refused; one starting with a letter passes.
        If IsFirstCharNumeric(txtDesignName.Text.Trim) Then
            MsgBox(txtDesignName.Text & ", cannot begin with a numeric character", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Warning!")
            m_Status = False
            Exit Sub
        End If

        ' .xml is appended unless the text already contains it in any case.
        If InStr(txtDesignName.Text.Trim.ToUpper, ".XML", CompareMethod.Text) = 0 Then
            m_SelectedPath = sPath & txtDesignName.Text.Trim & ".xml"
        Else
            m_SelectedPath = sPath & txtDesignName.Text.Trim
        End If

        ' Both values are stored before the save checks, so they hold the entered name even if the
        ' user then declines to overwrite.
        m_SelectedDesignName = txtDesignName.Text.Trim
        m_SelectedAppDomain = cboAppDomain.Text.Trim

        'If Save or SaveAs check for file existing and prompt about overwrite
        If (m_DialogType = ServerFileDialogTypes.Save) Or (m_DialogType = ServerFileDialogTypes.SaveAs) Then
            ' A file at the exact path only asks about overwriting; when no file is there, the
            ' name is checked against every job listed in the domain's status file.
            If DoesFileExist(m_SelectedPath) Then
                If MsgBox("The file: " & m_SelectedDesignName & " already exists.  Overwrite this file?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "File exists") = MsgBoxResult.No Then
                    Exit Sub
                End If
            Else
                'SEE IF JOB EXISTS IN THE JOBSTATUS.XML FILE
                If DoesJobExistInThisAppDomain(m_SelectedDesignName) = True Then
                    MsgBox("Error: " & m_SelectedDesignName & " already exists in this Application Domain.", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Exclamation, "Duplicate Job")
                    Exit Sub
                End If
            End If
        End If

        ' Closing through BeginInvoke runs only after this handler, and TreeView1_DoubleClick when
        ' it is the caller, has returned.
        m_Status = True
        Me.BeginInvoke(New MethodInvoker(AddressOf CloseFileOpenSave))
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.BeginInvoke(New MethodInvoker(AddressOf CloseFileOpenSave))
    End Sub

    Private Sub CloseFileOpenSave()
        Me.Close()
    End Sub

    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        Dim sFullPath As String
        'Don't expand the node if it is a file!
        If e.Node.ImageIndex = 2 Then Exit Sub

        Try
            ' A single child with empty text is the placeholder for a folder not yet listed; a
            ' folder already listed expands locally with no request.
            If e.Node.GetNodeCount(False) = 1 And e.Node.Nodes(0).Text = "" Then
                ' The reply arrives asynchronously, so ProcessDirectoryInfo and EnumerateDirs add
                ' the children to whichever node was recorded here last; while a folder of the
                ' tree waits for its reply, another folder stays closed with its placeholder.
                If m_ListingAsked AndAlso LastFullPathRequestNode.TreeView IsNot Nothing Then
                    e.Cancel = True
                    Exit Sub
                End If
                ' The placeholder is removed before the request so a later expand of the same node
                ' does not ask again; ProcessDirectoryInfo puts it back when the drive is not
                ' ready.
                e.Node.Nodes(0).Remove()
                LastFullPathRequestNode = e.Node
                m_ListingAsked = True
                Cursor = Cursors.WaitCursor
                DirInfo = Nothing
                ' Example: ADPath D:\Domains\, domain Sales and node path Jobs\Plans ask for
                ' D:\Domains\Sales\Jobs\Plans, to which RequestDirectoryInfo adds a backslash.
                sFullPath = ADPath & cboAppDomain.Text
                If sFullPath.Chars(sFullPath.Length - 1) <> "\" Then
                    sFullPath &= "\"c
                End If
                RequestDirectoryInfo(sFullPath & e.Node.FullPath)

            End If
        Catch ex As Exception
            MsgBox("Unable to expand node for " & e.Node.FullPath & ":" & ex.ToString)
        End Try
        ' Right after a request the node has no children yet, so the open image is set when
        ' ProcessDirectoryInfo expands it again.
        If e.Node.GetNodeCount(False) > 0 Then
            e.Node.ImageIndex = 1
            e.Node.SelectedImageIndex = 1
        End If

    End Sub

    Private Sub EnumerateDirs(ByVal dirs As PelreTo.PririRia.CRServerDirectoryInfo)
        Dim dir As System.IO.DirectoryInfo, file As System.IO.FileInfo

        Dim tndir As New System.IO.DirectoryInfo(LastFullPathRequestNode.FullPath & "\")

        Try
            For Each dir In dirs.ServerDirectories
                'CRJ is the old method to determine a Job Package directory.
                If dir.Name.Length >= 4 Then
                    If dir.Name.Substring(0, 4) <> "crj_" Then
                        Dim dirNode As New System.Windows.Forms.TreeNode
                        dirNode.Text = dir.Name
                        dirNode.ImageIndex = 0
                        dirNode.SelectedImageIndex = 0
                        LastFullPathRequestNode.Nodes.Add(dirNode)
                        dirNode.Nodes.Add("")
                    End If
                Else
                    Dim dirNode As New System.Windows.Forms.TreeNode
                    dirNode.Text = dir.Name
                    dirNode.ImageIndex = 0
                    dirNode.SelectedImageIndex = 0
                    LastFullPathRequestNode.Nodes.Add(dirNode)
                    dirNode.Nodes.Add("")
                End If

            Next dir

        Catch ex As Exception
            MsgBox("Unable to enumerate subfolders of " & LastFullPathRequestNode.FullPath & ":" & ex.ToString)
        End Try

        ' Files appear only when ShowFiles is True, and only those whose text after the first dot
        ' is exactly xml or XML.
        If m_ShowFiles = True Then
            Try
                For Each file In dirs.ServerFiles
                    Dim dirNode As New System.Windows.Forms.TreeNode()

                    Dim StringArray() As String
                    If InStr(file.Name, ".") > 0 Then
                        ' The node shows the part before the first dot: Report.xml shows as
                        ' Report, while a.b.xml has b as its second part and is left out, as is
                        ' Report.Xml.
                        StringArray = file.Name.Split(CType(".", Char))
                        If StringArray(1) = "xml" Or StringArray(1) = "XML" Then
                            dirNode.Text = StringArray(0)
                            dirNode.ImageIndex = 2
                            dirNode.SelectedImageIndex = 2
                            LastFullPathRequestNode.Nodes.Add(dirNode)
                        End If
                    End If
                Next file

            Catch ex As Exception
                MsgBox("Unable to enumerate files in " & LastFullPathRequestNode.FullPath & ":" & ex.ToString)
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Collapsing goes back to the closed-folder image; BeforeExpand sets the open image again when
    ''' the node has children.
    ''' </summary>
    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        e.Node.ImageIndex = 0
        e.Node.SelectedImageIndex = 0
    End Sub

    ''' <summary>
    ''' The request carries the folder path with a trailing backslash, and Reset re-arms the wait
    ''' before sending; the reply comes back as PROCESSDIRECTORYINFO.
    ''' </summary>
    Private Sub RequestDirectoryInfo(ByVal sFullPath As String)
        Dim cmd As PelreTo.PririRia.CRProcessCommand = New PelreTo.PririRia.CRProcessCommand("SENDDIRECTORYINFO")
        Dim msg As PelreTo.PririRia.CRSimpleMessage = New PelreTo.PririRia.CRSimpleMessage(sFullPath & "\")
        cmd.ObjectToProcess = msg
        m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
        m_SendAndWait.Send(cmd)
    End Sub

    ''' <summary>
    ''' Detaching here stops later replies or timeouts from reaching a closed form.
    ''' </summary>
    Private Sub ServerFileOpenSave_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        m_SendAndWait.UnHookEvents()
        RemoveHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
        RemoveHandler m_SendAndWait.ServerResponse, AddressOf ServerFileDialog_DataReceived
        RemoveHandler m_SendAndWait.ServerTimeout, AddressOf ServerFileDialog_TimedOut
        m_SendAndWait = Nothing
    End Sub

    Private Sub cboAppDomain_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAppDomain.SelectedIndexChanged
        Dim configfile As BradaVex.CR.CRConfigFile

        ' Clearing the tree detaches the node of any pending listing, which lets
        ' TreeView1_BeforeExpand send a request for the new root.
        TreeView1.Nodes.Clear()
        Dim NewNode As New System.Windows.Forms.TreeNode()

        Try
            NewNode.ImageIndex = 0
            NewNode.SelectedImageIndex = 0
            ADPath = SelectedDomainPath()
            If ADPath.Chars(ADPath.Length - 1) <> "\" Then
                ADPath &= "\"c
            End If
            NewNode.Text = "Jobs"
            TreeView1.Nodes.Add(NewNode)
            NewNode.Nodes.Add("")
            ' Expanding the root fires TreeView1_BeforeExpand, which swaps the placeholder for a
            ' listing request; DoEvents lets pending messages run before the config file is
            ' written.
            TreeView1.Nodes(0).Expand()
            Application.DoEvents()

            Try
                configfile = New BradaVex.CR.CRConfigFile
                ' The chosen domain is saved as the favourite that ProcessAppDomainList selects
                ' next time; a failure to write is ignored.
                configfile.ConfigSettings.FavoriteAppDomain = CStr(cboAppDomain.Items(cboAppDomain.SelectedIndex))
                configfile.WriteConfigFile()
            Catch ex As Exception
                'ignore and just don't write the config file
            Finally
                If configfile IsNot Nothing Then configfile.Cleanup()
            End Try
            configfile = Nothing
        Catch ex As Exception
            MsgBox("Cannot create initial node:" & ex.ToString)
        End Try
    End Sub

    Private Sub btnNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewFolder.Click
        Dim sPath As String = ADPath & cboAppDomain.Text
        If sPath.Chars(sPath.Length - 1) <> "\" Then
            sPath &= "\"c
        End If
        ' New folders can go only under a selected folder node; with nothing selected or a design
        ' node selected the click does nothing.
        If Not IsNothing(TreeView1.SelectedNode) AndAlso TreeView1.SelectedNode.ImageIndex <> 2 Then
            sPath &= TreeView1.SelectedNode.FullPath
            If sPath.Chars(sPath.Length - 1) <> "\" Then
                sPath &= "\"c
            End If
            Dim dlgFolder As FolderNameInfo = New FolderNameInfo("")
            dlgFolder.ShowDialog()
            If dlgFolder.Status Then

                ' Folder names containing Jobs in any case are refused, as design names are in
                ' btnOK_Click.
                If InStr(dlgFolder.FolderName.ToUpper, "JOBS") > 0 Then
                    MsgBox("You cannot have the keyword ""Jobs"" in your Folder Name", MsgBoxStyle.ApplicationModal Or MsgBoxStyle.Exclamation, "Error")
                    dlgFolder.Dispose()
                    Exit Sub
                End If

                ' Parent and new node are kept in fields because the server's answer arrives
                ' later, in ProcessDirectoryCreation.
                ProcessDirParent = New TreeNode
                ProcessDirParent = TreeView1.SelectedNode
                Dim FolderName As String = dlgFolder.FolderName
                ProcessDirWork = New TreeNode

                ProcessDirWork.Text = FolderName
                ProcessDirWork.ImageIndex = 0
                ProcessDirWork.SelectedImageIndex = 0

                ' The flag is set when the request is sent, whatever the server answers.
                m_NewFolderClicked = True

                Dim simple As New PelreTo.PririRia.CRSimpleMessage("CREATEDIR")
                ' UDF1 carries the full folder path, for example
                ' D:\Domains\Sales\Jobs\Plans\Archive.
                simple.UDF1 = sPath & FolderName
                Dim cmd As New PelreTo.PririRia.CRProcessCommand("FILEIO_CREATEDIRECTORY")
                m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
                cmd.ObjectToProcess = simple
                m_SendAndWait.Send(cmd)
            End If
            dlgFolder.Dispose()

        End If
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If Not IsNothing(TreeView1.SelectedNode) Then
            Dim sPath As String
            ' For a design node the folder is its parent's path, and the design name box takes the
            ' node's text unless SetDesignNameAndLockIt has locked it.
            If TreeView1.SelectedNode.ImageIndex = 2 Then
                If txtDesignName.Enabled = True Then
                    txtDesignName.Text = TreeView1.SelectedNode.Text
                End If
                sPath = TreeView1.SelectedNode.Parent.FullPath
            Else
                sPath = TreeView1.SelectedNode.FullPath
            End If

            ' The trailing backslash makes the box read Jobs\Plans\ rather than Jobs\Plans.
            If sPath.Chars(sPath.Length - 1) <> "\" Then
                sPath = sPath & "\"c
            End If
            txtFolderPath.Text = sPath
        End If
    End Sub

    ''' <summary>
    ''' Every key press is swallowed, so the folder path can only be set by selecting in the tree.
    ''' </summary>
    Private Sub txtFolderPath_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFolderPath.KeyPress

        e.Handled = True

    End Sub

    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        ' A double click acts as OK only when both the design name and the folder path hold text.
        If txtDesignName.Text.Trim = "" = False And txtFolderPath.Text.Trim = "" = False Then
            btnOK_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Uses its own modal CRSendAndWaitForm, so OK blocks until the server answers or the wait runs
    ''' out. Only a reply whose ObjectToProcess is the string YES counts as existing; a timeout, an
    ''' empty reply or any other text counts as not existing.
    ''' </summary>
    Private Function DoesFileExist(ByVal sFile As String) As Boolean
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim retStr As String, bExists As Boolean = False
        Dim sendreceive As PelreTo.PririRia.CRSendAndWaitForm

        sendreceive = New PelreTo.PririRia.CRSendAndWaitForm(ptrConn, m_ServerWaitTime)

        cmd = New PelreTo.PririRia.CRProcessCommand("SERVER_DOESFILEEXIST")
        cmd.ObjectToProcess = sFile

        sendreceive.SendObject = cmd
        sendreceive.SendOnShowDialog = True
        sendreceive.ExpectedReturnCommand = "SERVER_DOESFILEEXIST"
        sendreceive.ShowDialog()

        If sendreceive.TimedOutFlag = False AndAlso sendreceive.ReturnObject IsNot Nothing _
            AndAlso TypeOf sendreceive.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then

            retStr = CStr(CType(sendreceive.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess)
            If retStr IsNot Nothing Then
                If retStr = "YES" Then
                    bExists = True
                Else
                    bExists = False
                End If
            Else
                bExists = False
            End If
        End If

        If sendreceive IsNot Nothing Then
            sendreceive.Reset(ptrConn, m_ServerWaitTime)
            sendreceive.UnHookEvents()
            sendreceive.Dispose()
            sendreceive = Nothing
        End If

        DoesFileExist = bExists
    End Function

    ''' <summary>
    ''' Finds the selected domain by combo text, asks the server for that domain's job status file,
    ''' and compares each job name with the design name ignoring case. Example: FilePath D:\Domains
    ''' and domain Sales request D:\Domains\Sales\CRJobStatus.xml. No matching domain, or an
    ''' exception, which is shown in a message box, leaves the result False.
    ''' </summary>
    Private Function DoesJobExistInThisAppDomain(ByVal DesignName As String) As Boolean
        Dim sendreceive As PelreTo.PririRia.CRSendAndWaitForm
        Dim msg As PelreTo.PririRia.CRSimpleMessage
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim Appdomain As LanraTor.LanraTor.CRApplicationDomain

        Dim JobStatusFile As LanraTor.LanraTor.CRJobStatusCollection = Nothing
        Dim eachJobStatusFile As LanraTor.LanraTor.CRJobStatus = Nothing

        Try
            Appdomain = Nothing
            DoesJobExistInThisAppDomain = False

            If AppDomains IsNot Nothing Then
                If AppDomains.GetUpperBound(0) >= 0 Then
                    For Each domain As LanraTor.LanraTor.CRApplicationDomain In AppDomains
                        If domain IsNot Nothing AndAlso domain.m_ApplicationDomainName = cboAppDomain.Text Then
                            Appdomain = domain
                            Exit For
                        End If
                    Next
                End If
            End If

            If Appdomain IsNot Nothing Then
                Dim JobStatusPath As String = Appdomain.m_FilePath
                If JobStatusPath.Chars(JobStatusPath.Length - 1) <> "\" Then JobStatusPath &= "\"
                JobStatusPath &= Appdomain.m_ApplicationDomainName & "\CRJobStatus.xml"
                msg = New PelreTo.PririRia.CRSimpleMessage(JobStatusPath)

                DoesJobExistInThisAppDomain = False
                sendreceive = New PelreTo.PririRia.CRSendAndWaitForm(ptrConn, m_ServerWaitTime)
                cmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE")
                cmd.ObjectToProcess = msg
                JobStatusFile = Nothing

                sendreceive.SendObject = cmd
                sendreceive.SendOnShowDialog = True
                ' The form waits for the PROCESSJOBSTATUSFILE command rather than the name of the
                ' request it sent.
                sendreceive.ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                sendreceive.ShowDialog()

                If sendreceive.TimedOutFlag = False AndAlso sendreceive.ReturnObject IsNot Nothing _
                    AndAlso TypeOf sendreceive.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then

                    JobStatusFile = CType(CType(sendreceive.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection)

                End If

                If sendreceive IsNot Nothing Then
                    sendreceive.Reset(ptrConn, m_ServerWaitTime)
                    sendreceive.UnHookEvents()
                    sendreceive.Dispose()
                    sendreceive = Nothing
                End If

                For Each eachJobStatusFile In JobStatusFile
                    If eachJobStatusFile.JobName.ToUpper = DesignName.ToUpper Then
                        DoesJobExistInThisAppDomain = True
                    End If
                Next

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            JobStatusFile = Nothing
            eachJobStatusFile = Nothing
        End Try


    End Function
    ''' <summary>
    ''' Keys are upper-case VB keywords plus a few SQL words and namespace roots; btnOK_Click only
    ''' tests whether a key is present.
    ''' </summary>
    Private Function BuildVBKeywordArray() As Hashtable
        Dim HashTable As New Hashtable ' hashtable that is to contain the specified list of VB.NET keywords.

        HashTable.Add("NEW", 1)
        HashTable.Add("DIM", 1)
        HashTable.Add("AS", 1)
        HashTable.Add("REDIM", 1)
        HashTable.Add("PRESERVE", 1)

        HashTable.Add("IF", 1)
        HashTable.Add("THEN", 1)
        HashTable.Add("ELSE", 1)
        HashTable.Add("ELSEIF", 1)
        HashTable.Add("END", 1)
        HashTable.Add("ENDIF", 1)

        HashTable.Add("DO", 1)
        HashTable.Add("WHILE", 1)
        HashTable.Add("UNTIL", 1)
        HashTable.Add("LOOP", 1)

        HashTable.Add("FOR", 1)
        HashTable.Add("NEXT", 1)
        HashTable.Add("EACH", 1)
        HashTable.Add("TO", 1)

        HashTable.Add("ERASE", 1)
        HashTable.Add("GOTO", 1)
        HashTable.Add("EXIT", 1)
        HashTable.Add("STOP", 1)

        HashTable.Add("WITH", 1)
        HashTable.Add("SELECT", 1)
        HashTable.Add("CASE", 1)
        HashTable.Add("CALL", 1)


        HashTable.Add("ON", 1)
        HashTable.Add("ERROR", 1)
        HashTable.Add("RESUME", 1)

        HashTable.Add("TRY", 1)
        HashTable.Add("CATCH", 1)
        HashTable.Add("FINALLY", 1)

        HashTable.Add("NOTHING", 1)
        HashTable.Add("BOOLEAN", 1)
        HashTable.Add("BYTE", 1)
        HashTable.Add("CHAR", 1)
        HashTable.Add("DATE", 1)
        HashTable.Add("DECIMAL", 1)
        HashTable.Add("DOUBLE", 1)
        HashTable.Add("INTEGER", 1)
        HashTable.Add("LONG", 1)
        HashTable.Add("OBJECT", 1)
        HashTable.Add("SHORT", 1)
        HashTable.Add("SINGLE", 1)
        HashTable.Add("STRING", 1)

        HashTable.Add("NOT", 1)
        HashTable.Add("AND", 1)
        HashTable.Add("OR", 1)
        HashTable.Add("XOR", 1)
        HashTable.Add("ANDALSO", 1)
        HashTable.Add("ORELSE", 1)
        HashTable.Add("MOD", 1)
        HashTable.Add("LIKE", 1)
        HashTable.Add("IS", 1)

        HashTable.Add("RETURN", 1)
        HashTable.Add("TRUE", 1)
        HashTable.Add("FALSE", 1)
        HashTable.Add("ME", 1)

        HashTable.Add("SUB", 1)
        HashTable.Add("FUNCTION", 1)
        HashTable.Add("DECLARE", 1)
        HashTable.Add("GET", 1)
        HashTable.Add("SET", 1)
        HashTable.Add("PROPERTY", 1)

        HashTable.Add("PRIVATE", 1)
        HashTable.Add("PROTECTED", 1)
        HashTable.Add("PUBLIC", 1)
        HashTable.Add("SHARED", 1)
        HashTable.Add("SHADOWS", 1)
        HashTable.Add("STATIC", 1)

        HashTable.Add("CLASS", 1)
        HashTable.Add("DELEGATE", 1)
        HashTable.Add("ENUM", 1)
        HashTable.Add("MODULE", 1)
        HashTable.Add("NAMESPACE", 1)
        HashTable.Add("STRUCTURE", 1)

        HashTable.Add("ADDHANDLER", 1)
        HashTable.Add("REMOVEHANDLER", 1)
        HashTable.Add("EVENT", 1)
        HashTable.Add("RAISEEVENT", 1)

        HashTable.Add("INHERITS", 1)
        HashTable.Add("MUSTINHERIT", 1)
        HashTable.Add("MUSTOVERRIDE", 1)
        HashTable.Add("MYBASE", 1)
        HashTable.Add("MYCLASS", 1)
        HashTable.Add("NOTINHERITABLE", 1)
        HashTable.Add("NOTOVERRIDABLE", 1)
        HashTable.Add("OVERLOADS", 1)
        HashTable.Add("OVERRIDABLE", 1)
        HashTable.Add("OVERRIDES", 1)

        HashTable.Add("OPTION", 1)
        HashTable.Add("EXPLICIT", 1)
        HashTable.Add("STRICT", 1)
        HashTable.Add("COMPARE", 1)

        HashTable.Add("CBOOL", 1)
        HashTable.Add("CBYTE", 1)
        HashTable.Add("CCHAR", 1)
        HashTable.Add("CDATE", 1)
        HashTable.Add("CDBL", 1)
        HashTable.Add("CDEC", 1)
        HashTable.Add("CINT", 1)
        HashTable.Add("CLNG", 1)
        HashTable.Add("COBJ", 1)
        HashTable.Add("CSHORT", 1)
        HashTable.Add("CSNG", 1)
        HashTable.Add("CSTR", 1)
        HashTable.Add("CTYPE", 1)

        HashTable.Add("IMPLEMENTS", 1)
        HashTable.Add("SYSTEM", 1)
        HashTable.Add("MICROSOFT", 1)

        HashTable.Add("FROM", 1)
        HashTable.Add("WHERE", 1)
        HashTable.Add("GROUP", 1)
        HashTable.Add("ORDER", 1)
        HashTable.Add("BY", 1)
        HashTable.Add("UNION", 1)
        HashTable.Add("HAVING", 1)
        HashTable.Add("NULL", 1)

        Return HashTable

    End Function
    Public Function IsValidVBWord(ByVal stext As String) As Boolean
        ' Like with [!...] matches any string holding a character outside the set, so the negation
        ' is True when every character is an ASCII letter, digit or underscore; an empty string
        ' gives True.
        IsValidVBWord = Not stext Like "*[!a-zA-Z0-9_]*"
    End Function
    Public Function IsFirstCharNumeric(ByVal stext As String) As Boolean
        ' IsNumeric on the first character is True for 0 to 9; Nothing or an empty string returns
        ' the default False.
        If Not stext Is Nothing AndAlso stext.Length > 0 Then
            Return IsNumeric(stext.Chars(0))
        End If
    End Function

End Class
End Namespace
