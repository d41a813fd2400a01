Option Explicit On 

Imports PelreTo.PririRia
Imports BradaVex.CR
Imports System.IO
Imports System.ComponentModel

Namespace AldaZo
''' <summary>
''' Picks a path on the server by browsing a tree filled on demand over the connection. SelectedPath
''' holds the result, or "CANCEL" after Cancel.
''' </summary>
Public Class ServerFileSelect
    Inherits System.Windows.Forms.Form

#Region "DataMembers"
    Private ptrConn As SmartConnection
    Private LastFullPathRequestNode As TreeNode
    Private DirInfo As CRServerDirectoryInfo
    Private m_SelectedPath As String
    Private m_LoadedDrives As Boolean
    Private m_SendAndWait As CRSendAndWait
    Private m_ShowFiles As Boolean
    Private m_ServerWaitTime As Integer
    Private HelpPath As String
    Private m_ListingAsked As Boolean
#End Region

    Public Sub New(ByRef conn As SmartConnection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ptrConn = conn
        ' The 30 applies only until Load reads the configured wait; every send resets with
        ' m_ServerWaitTime.
        m_SendAndWait = New CRSendAndWait(ptrConn, 30)
        m_ShowFiles = True
    End Sub

#Region "Events"
    Private Sub ServerFileDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim iTimeout As Integer = 30
        Dim n As New TreeNode
        m_ShowFiles = True
        Try

            HelpPath = AppDomain.CurrentDomain().BaseDirectory
            If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then HelpPath = HelpPath & "\"
            HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

            'Retrieve the timeout setting for the server
            Dim cnfg As New CRConfigFile

            iTimeout = cnfg.ConfigSettings.ServerTimeout
            cnfg.Cleanup()
            cnfg = Nothing

            ' Values under 30 become 600, not 30: a configured 10 gives 600, a configured 45 stays
            ' 45.
            If iTimeout < 30 Then
                iTimeout = 600
            End If

            m_ServerWaitTime = iTimeout

            ' Closing calls UnHookEvents and sets m_SendAndWait to Nothing; RequestDirectoryInfo
            ' checks for Nothing before sending.
            AddHandler m_SendAndWait.ServerResponse, AddressOf Me.ServerFileDialog_DataReceived
            AddHandler m_SendAndWait.ServerTimeout, AddressOf Me.ServerFileDialog_TimedOut
            AddHandler m_SendAndWait.ServerClosed, AddressOf Me.ServerConnectionClosed

            TreeView1.Nodes.Clear()
            m_LoadedDrives = False
            n.ImageIndex = 0
            n.SelectedImageIndex = 0
            n.Text = "C:"

            TreeView1.Nodes.Add(n)
            ' The empty child gives the root an expand button and marks it as not yet fetched for
            ' TreeView1_BeforeExpand.
            n.Nodes.Add("")
            TreeView1.Nodes(0).Expand()
        Catch ex As Exception
            MsgBox("Cannot create initial node:" & ex.Message)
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
    Private Sub ServerFileDialog_TimedOut()
        Try
            Me.Cursor = Cursors.Default
            m_ListingAsked = False
            MsgBox("Timed out waiting for Server")
            ' The placeholder comes back and resetting lets the next expansion send a new request
            ' after the timeout.
            LastFullPathRequestNode.Nodes.Add("")
            m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub ServerConnectionClosed()
        Try
            Me.Cursor = Cursors.Default
            MsgBox("Server Connection Closed!")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ServerFileDialog_DataReceived(ByVal data As Object)
        ' The reply ends the wait, whatever it holds.
        m_ListingAsked = False
        Try
            If TypeOf (data) Is CRProcessCommand Then
                Dim cmd As CRProcessCommand = DirectCast(data, CRProcessCommand)
                Select Case cmd.Command
                    Case "PROCESSDIRECTORYINFO"
                        Me.ProcessDirectoryInfo(cmd.ObjectToProcess)
                    Case "PROCESSSERVERERROR"
                        Me.Cursor = Cursors.Default
                        LastFullPathRequestNode.Nodes.Add("")
                        Call xDocGlobals.BuildServerErrorMessage(cmd.ObjectToProcess)
                End Select
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

    Private Sub ProcessDirectoryInfo(ByVal obj As Object)
        Try
            Try
                Dim sDrv As String

                DirInfo = DirectCast(obj, CRServerDirectoryInfo)
                ' Neither list present means the drive could not be read; the drive list below is
                ' still loaded.
                If (DirInfo.ServerDirectories Is Nothing And DirInfo.ServerFiles Is Nothing) Then
                    Me.Cursor = Cursors.Default
                    LastFullPathRequestNode.Nodes.Add("")
                    ' Not for the first request on a server without "C:\" (Linux): the tree moves
                    ' to the server's first drive below.
                    If m_LoadedDrives Or Array.IndexOf(DirInfo.ServerDrives, "C:\") >= 0 Then MsgBox("Drive is not ready")
                Else
                    Call EnumerateDirs(DirInfo)
                    ' Expanding raises BeforeExpand again; the placeholder is gone, so no second
                    ' request is sent and the node takes the open-folder image.
                    LastFullPathRequestNode.Expand()
                End If
                m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
                ' The drive list is filled from the first reply only; the flag is set by the
                ' SelectedIndexChanged that the selection below raises. With no "C:\" the flag is
                ' set first, so selecting the first drive rebuilds the tree (and sends after the
                ' Reset above).
                If Not m_LoadedDrives Then
                    cboDrives.Items.Clear()
                    For Each sDrv In DirInfo.ServerDrives
                        cboDrives.Items.Add(sDrv)
                    Next
                    m_LoadedDrives = cboDrives.Items.IndexOf("C:\") < 0
                    cboDrives.SelectedIndex = If(m_LoadedDrives, 0, cboDrives.Items.IndexOf("C:\"))
                End If
                DirInfo = Nothing
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            End Try
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        ' Image index 2 marks a file, 1 an open folder, 0 a closed folder or drive; files have
        ' nothing to fetch.
        If e.Node.ImageIndex = 2 Then Exit Sub

        Try
            ' A folder whose only child is the empty placeholder has not been fetched yet;
            ' removing the placeholder and requesting the contents means each folder loads once,
            ' on its first expansion.
            If e.Node.GetNodeCount(False) = 1 And e.Node.Nodes(0).Text = "" Then
                ' The reply arrives later and does not name a node, so its contents go under the
                ' node expanded last; while a folder of the tree waits for its reply, another
                ' folder stays closed with its placeholder.
                If m_ListingAsked AndAlso LastFullPathRequestNode.TreeView IsNot Nothing Then
                    e.Cancel = True
                    Exit Sub
                End If
                e.Node.Nodes(0).Remove()
                LastFullPathRequestNode = e.Node
                m_ListingAsked = True
                Me.Cursor = Cursors.WaitCursor
                DirInfo = Nothing
                Call RequestDirectoryInfo(e.Node.FullPath)
            End If
        Catch ex As Exception
            MsgBox("Unable to expand node for " & e.Node.FullPath & ":" & ex.ToString())
        End Try
        If e.Node.GetNodeCount(False) > 0 Then
            e.Node.ImageIndex = 1
            e.Node.SelectedImageIndex = 1
        End If
    End Sub

    Private Sub EnumerateDirs(ByVal dirs As CRServerDirectoryInfo)
        Dim d As DirectoryInfo
        Dim f As FileInfo

        Try
            For Each d In dirs.ServerDirectories
                Dim t As New TreeNode
                t.Text = d.Name
                t.ImageIndex = 0
                t.SelectedImageIndex = 0
                LastFullPathRequestNode.Nodes.Add(t)
                ' Each subfolder gets the same empty placeholder so its contents are fetched only
                ' when it is expanded.
                t.Nodes.Add("")
            Next
        Catch ex As Exception
            MsgBox("Unable to enumerate subfolders of " & LastFullPathRequestNode.FullPath & ":" & ex.ToString())
        End Try
        If m_ShowFiles Then
            Try
                For Each f In dirs.ServerFiles
                    Dim t As New TreeNode
                    t.Text = f.Name
                    t.ImageIndex = 2
                    t.SelectedImageIndex = 2
                    LastFullPathRequestNode.Nodes.Add(t)
                Next
            Catch ex As Exception
                MsgBox("Unable to enumerate files in " & LastFullPathRequestNode.FullPath & ":" & ex.ToString())
            End Try
        End If
    End Sub

    Private Sub TreeView1_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeCollapse
        Try
            e.Node.ImageIndex = 0
            e.Node.SelectedImageIndex = 0
        Catch
        End Try
    End Sub

    Private Sub RequestDirectoryInfo(ByVal sFullPath As String)
        Dim cmd As CRProcessCommand = New CRProcessCommand("SENDDIRECTORYINFO", CRProcessCommand.CRCommandState.[Nothing])
        ' The trailing separator turns a root "C:" into "C:\" and a folder "C:\Data" into
        ' "C:\Data\"; on a Linux server "/" stays "/" and "//tmp" (under the root "/") gives "/tmp/".
        Dim obj As New CRSimpleMessage((sFullPath & TreeView1.PathSeparator).Replace("//", "/"))

        If Not m_SendAndWait Is Nothing Then
            'Send the request
            cmd.ObjectToProcess = obj
            m_SendAndWait.Reset(ptrConn, m_ServerWaitTime)
            m_SendAndWait.Send(cmd)
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        FileSelected()
    End Sub

    ''' <summary>
    ''' With a folder selected, a typed name is required and appended. With a file selected, an
    ''' empty name returns the file itself; otherwise the typed name replaces it in the same folder:
    ''' "C:\Data\a.txt" plus "b.txt" gives "C:\Data\b.txt".
    ''' </summary>
    Private Sub FileSelected()
        Dim i As TreeNode = TreeView1.SelectedNode
        If i Is Nothing Then
            MsgBox("You must select a path...", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If Not i.ImageIndex = 2 Then
            m_SelectedPath = i.FullPath
            ' A drive root has FullPath "C:", so the separator is added before the name.
            If m_SelectedPath.Chars(m_SelectedPath.Length - 1) <> TreeView1.PathSeparator Then m_SelectedPath = m_SelectedPath & TreeView1.PathSeparator
            If txtFileName.Text.Trim <> "" Then
                m_SelectedPath = m_SelectedPath & txtFileName.Text
            Else
                MsgBox("Please enter or select a file name", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        Else
            If txtFileName.Text.Trim = "" Then
                m_SelectedPath = i.FullPath
            Else
                m_SelectedPath = ExtractPath(i.FullPath)
                If m_SelectedPath.Chars(m_SelectedPath.Length - 1) <> TreeView1.PathSeparator Then m_SelectedPath = m_SelectedPath & TreeView1.PathSeparator
                m_SelectedPath = m_SelectedPath & txtFileName.Text
            End If
        End If
        ' Under a Linux server's root "/" the tree's paths begin "//".
        m_SelectedPath = m_SelectedPath.Replace("//", "/")
        If m_SelectedPath Is Nothing Then
            MsgBox("You must select a path...", MsgBoxStyle.Exclamation)
            Exit Sub
        Else
            If m_SelectedPath.Trim = "" Then
                MsgBox("You must select a path...", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns the text before the last separator of the tree: "C:\Data\a.txt" gives "C:\Data",
    ''' "C:\a.txt" gives "C:". With no separator LastSlash stays 0 and the result is empty.
    ''' </summary>
    Private Function ExtractPath(ByVal FullPathAndName As String) As String
        If FullPathAndName Is Nothing Then Return ""
        If FullPathAndName Is "" Then Return ""
        Dim sTemp As String
        Dim LastSlash As Integer
        Try
            sTemp = FullPathAndName
            Dim sLetter As String
            Dim idx As Integer
            For idx = sTemp.Length - 1 To 0 Step -1
                sLetter = sTemp(idx)
                If sLetter = TreeView1.PathSeparator Then
                    LastSlash = idx
                    Exit For
                End If
            Next
            sTemp = FullPathAndName.Substring(0, LastSlash)
        Catch ex As Exception
            sTemp = ""
        Finally
        End Try
        Return sTemp
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Callers detect cancellation by this marker in SelectedPath; Escape also reaches here
        ' because btnCancel is the CancelButton.
        m_SelectedPath = "CANCEL"
        Me.Close()
    End Sub

    Private Sub cboDrives_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDrives.SelectedIndexChanged


        ' Filling the drive list the first time sets SelectedIndex and lands here; that call only
        ' sets the flag, so the tree already built for C: is kept. Later choices rebuild the tree,
        ' and so does the first one on a server without "C:\".
        If Not m_LoadedDrives Then
            m_LoadedDrives = True
            GoTo EndOfSub
        End If

        TreeView1.Nodes.Clear()
        Dim p As New TreeNode
        Try

            p.ImageIndex = 0
            p.SelectedImageIndex = 0
            ' Drive entries such as "D:\" are cut to "D:" to match the initial "C:" root, so
            ' FullPath builds as "D:\Data". A Linux server's "/" stays whole; its paths join with "/".
            Dim drv As String = cboDrives.Items(cboDrives.SelectedIndex)
            TreeView1.PathSeparator = If(drv.StartsWith("/"), "/", "\")
            p.Text = If(drv.StartsWith("/"), drv, drv.Substring(0, 2))
            TreeView1.Nodes.Add(p)
            p.Nodes.Add("")
            TreeView1.Nodes(0).Expand()

        Catch ex As Exception
            MsgBox("Cannot create initial node:" & ex.ToString())
        End Try


EndOfSub:


    End Sub


    Private Sub ServerFileDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Unhook ALL events or ERPConnect WILL crash!!!
        Try
            Me.m_SendAndWait.UnHookEvents()
            RemoveHandler m_SendAndWait.ServerClosed, AddressOf Me.ServerConnectionClosed
        Catch ex As Exception
        Finally
            m_SendAndWait = Nothing
        End Try
    End Sub

    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        If TreeView1 IsNot Nothing Then
            If TreeView1.SelectedNode IsNot Nothing Then
                Dim selectedNode As TreeNode = TreeView1.SelectedNode
                ' Double-click returns only files; on folders it keeps its default expand and
                ' collapse.
                If m_ShowFiles AndAlso selectedNode.ImageIndex = 2 Then
                    FileSelected()
                End If
            End If
        End If
    End Sub
#End Region
End Class
End Namespace
