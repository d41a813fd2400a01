' Context-menu handlers and helpers for a two-pane form. Each pane has its own tree, server
' connection, application-domain list and domain combo box. Folder creation, folder deletion and
' job deletion all build a server path from the selected domain's file path, the domain name and
' the selected node's FullPath. They then send a command through a modal CRSendAndWaitForm and
' change the tree only after a successful reply. The rest of the file covers XML serialization of
' XDocument through a temp file, status-bar progress updates, recursive node expansion, and two
' small data classes used for dragging and for EDI text.
Option Explicit On 

Imports CREvaluator.CRFormulaParser
Imports CRWizard.CRWizard
Imports CRFs.CRFs
Imports LanraTor.LanraTor
Imports System.Web.Mail
Imports System.Xml
Imports System.Data.SqlClient
Imports CRText.CRText
Imports PelreTo.PririRia
Imports DralaVio.DralaVio
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports CRJoin.CRJoin
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win

Namespace AldaZo
Partial Public Class JobPromo
    Inherits System.Windows.Forms.Form

    Public Enum MoveDirections
        LeftToRight
        RightToLeft
        None
    End Enum
    Public Enum SignonStates
        Checking
        OK
        Invalid
    End Enum

    ''' <summary>
    ''' Sends ADMIN_DELETEJOB and blocks in a modal wait form until PROCESSDELETEJOBRETURN arrives
    ''' or WaitTime runs out. The result starts False and becomes True only when the reply message
    ''' is "OK".
    ''' </summary>
    Public Function DeleteJob(ByVal svr As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal JobWorld As LanraTor.LanraTor.CRJobWorld) As Boolean
        Dim fWait As PelreTo.PririRia.CRSendAndWaitForm
        Dim m_send As PelreTo.PririRia.CRProcessCommand
        Dim m_return As PelreTo.PririRia.CRSimpleMessage
        Dim RetVal As Boolean = False
        Try
            fWait = New PelreTo.PririRia.CRSendAndWaitForm(svr, WaitTime)
            m_send = New PelreTo.PririRia.CRProcessCommand("ADMIN_DELETEJOB", PelreTo.PririRia.CRProcessCommand.CRCommandState.Send)
            ' The server receives three values for the delete: the job path as the message text,
            ' the application domain name in UDF1 and the job name in UDF2.
            Dim msg As New PelreTo.PririRia.CRSimpleMessage(JobWorld.JobPath)
            msg.UDF1 = JobWorld.AppDomainName
            msg.UDF2 = JobWorld.JobName
            m_send.ObjectToProcess = msg
            fWait.SendObject = m_send
            ' With SendOnShowDialog set, ShowDialog both sends SendObject and blocks until the
            ' expected return command arrives or the wait time ends. SendObject and
            ' ExpectedReturnCommand must therefore be assigned before the call.
            fWait.SendOnShowDialog = True
            fWait.ExpectedReturnCommand = "PROCESSDELETEJOBRETURN"
            fWait.ShowDialog()

            ' A timeout, a missing reply or a reply of another type all leave RetVal False with no
            ' message, so the caller cannot tell these cases apart.
            If Not fWait.TimedOutFlag Then
                If Not fWait.ReturnObject Is Nothing Then
                    If TypeOf fWait.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                        If TypeOf CType(fWait.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.CRSimpleMessage Then
                            m_return = CType(CType(fWait.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)

                            If m_return.Message = "OK" Then
                                RetVal = True
                            Else
                                RetVal = False
                                ' Any reply text other than "OK" is shown to the user verbatim as
                                ' the error.
                                MsgBox(m_return.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, "Error")
                            End If
                        Else
                            'do nothing
                        End If
                    End If
                Else
                    'do nothing...
                End If
            Else
                'no response before timer expired.. (server or communications layers down.. etc.)
            End If

        Catch ex As Exception
            RetVal = False
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        Finally
            ' This cleanup runs after success, failure and exceptions alike. The form is reset to
            ' the same connection and wait time, its event handlers are detached, and then it is
            ' disposed.
            If fWait Is Nothing Then
            Else
                fWait.Reset(svr, WaitTime)
                fWait.UnHookEvents()
                fWait.Dispose()
                fWait = Nothing
            End If
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Serializes doc with XmlSerializer into a new MemoryStream and returns it without rewinding,
    ''' so Position sits at the end of the data. MemoryStream.WriteTo, used by
    ''' DeserializeFromMemoryStream, copies the whole buffer whatever the Position is. Any failure
    ''' is rethrown to the caller.
    ''' </summary>
    Public Function SerializeToMemoryStream(ByVal doc As XDocument) As System.IO.MemoryStream
        Dim ser As System.Xml.Serialization.XmlSerializer
        Dim fs As System.IO.MemoryStream
        Try
            fs = New System.IO.MemoryStream()
            ser = New System.Xml.Serialization.XmlSerializer(GetType(XDocument))
            ser.Serialize(fs, doc)
            Return fs
        Catch ex As Exception
            fs = Nothing
            Throw ex
        Finally
            ser = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads an XDocument back from a stream by way of a file. It copies the bytes into a file in
    ''' the Temp folder, reopens that file through an ISO-8859-1 StreamReader, deserializes it, and
    ''' deletes the file in Finally whether or not deserialization worked. The caller's stream is
    ''' neither closed nor rewound.
    ''' </summary>
    Private Function DeserializeFromMemoryStream(ByVal ms As IO.MemoryStream) As XDocument
        Dim fs As System.IO.FileStream
        Dim ds As System.IO.StreamReader
        Dim doc As XDocument
        Dim RetVal As Boolean = False
        Dim encoderText As String = "ISO-8859-1"
        Dim textEncoding As System.Text.Encoding
        Dim cPath As String
        Dim tPath As String
        Dim tempFileName As String
        Try
            ' GetPaths puts the application base directory plus "Temp\" into tPath, so the file
            ' lands at, for example, "C:\App\Temp\promojob.xml".
            GetPaths(cPath, tPath)
            tempFileName = tPath & "promojob.xml"
            ' If a leftover promojob.xml cannot be deleted, for instance because it is still open,
            ' the method switches to lastjobA.xml and clears that name instead, ignoring errors.
            ' FileMode.Create below truncates whichever file remains.
            If IO.File.Exists(tempFileName) Then
                Try
                    IO.File.Delete(tempFileName)
                Catch ex As Exception
                    tempFileName = tPath & "lastjobA.xml"
                    If IO.File.Exists(tempFileName) Then
                        Try
                            IO.File.Delete(tempFileName)
                        Catch ex1 As Exception
                        End Try
                    End If
                End Try
            End If
            fs = New System.IO.FileStream(tempFileName, System.IO.FileMode.Create)
            If Not fs Is Nothing Then
                ' WriteTo writes the entire stream buffer, so a stream returned by
                ' SerializeToMemoryStream needs no rewind first.
                ms.WriteTo(fs)
                fs.Flush()
                fs.Close()
                fs = Nothing
            End If
            Dim ser As System.Xml.Serialization.XmlSerializer
            ser = New System.Xml.Serialization.XmlSerializer(GetType(XDocument))
            fs = New System.IO.FileStream(tempFileName, System.IO.FileMode.Open)
            ' These checks keep encoderText usable if it is ever set elsewhere. Nothing or blank
            ' falls back to ISO-8859-1, a numeric string is passed to GetEncoding as a code page
            ' number, and anything else is treated as an encoding name.
            If encoderText Is Nothing Then encoderText = "ISO-8859-1"
            If encoderText.Trim = "" Then encoderText = "ISO-8859-1"
            If IsNumeric(encoderText) = True Then
                textEncoding = System.Text.Encoding.GetEncoding(CType(encoderText, Integer))
            Else
                textEncoding = System.Text.Encoding.GetEncoding(encoderText)
            End If
            ds = New System.IO.StreamReader(fs, textEncoding)
            ' Deserialize returns Object, and the assignment to XDocument converts it implicitly.
            ' XML that does not match XDocument makes XmlSerializer throw
            ' InvalidOperationException, which is rethrown.
            doc = ser.Deserialize(ds)
            Return doc
        Catch ex As Exception
            Throw ex
        Finally
            ' The reader and file are closed before the delete below, because an open handle would
            ' make File.Delete fail and leave the temp file behind.
            If Not ds Is Nothing Then
                ds.Close()
                ds = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
            ' tempFileName is still Nothing if GetPaths threw, so it is replaced with an empty
            ' string, for which File.Exists returns False.
            If tempFileName Is Nothing Then
                tempFileName = ""
            End If
            If IO.File.Exists(tempFileName) Then
                Try
                    IO.File.Delete(tempFileName)
                Catch ex1 As Exception
                End Try
            End If
        End Try
    End Function
    ''' <summary>
    ''' Ensures the base directory ends in a backslash, so "C:\App" becomes "C:\App\" and TempPath
    ''' becomes "C:\App\Temp\". Errors from creating the directory are swallowed, so a missing Temp
    ''' folder only shows up later, when a file is opened there.
    ''' </summary>
    Private Sub GetPaths(ByRef SysPath As String, ByRef TempPath As String)
        SysPath = System.AppDomain.CurrentDomain.BaseDirectory
        If SysPath.Chars(SysPath.Length - 1) <> "\"c Then
            SysPath = SysPath & "\"
        End If
        TempPath = SysPath & "Temp\"
        If System.IO.Directory.Exists(TempPath) = False Then
            Try
                System.IO.Directory.CreateDirectory(TempPath)
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Asks the server to create DirPath and reports whether the directory can be relied on. "OK"
    ''' and any reply containing "ALREADY EXISTS", in any letter case, both count as True, so the
    ''' call works as an exists-or-create check. The wait time comes from the form's ServerWaitTime
    ''' rather than a parameter.
    ''' </summary>
    Public Function ValidateDirectoryExists(ByVal svr As PelreTo.PririRia.SmartConnection, ByVal DirPath As String) As Boolean
        Dim fWait As PelreTo.PririRia.CRSendAndWaitForm
        Dim m_send As PelreTo.PririRia.CRProcessCommand
        Dim m_return As PelreTo.PririRia.CRSimpleMessage
        Dim m_sendsimple As PelreTo.PririRia.CRSimpleMessage
        Dim RetVal As Boolean = False
        Try
            fWait = New PelreTo.PririRia.CRSendAndWaitForm(svr, ServerWaitTime)
            m_send = New PelreTo.PririRia.CRProcessCommand("FILEIO_CREATEDIRECTORY", PelreTo.PririRia.CRProcessCommand.CRCommandState.Send)
            m_sendsimple = New PelreTo.PririRia.CRSimpleMessage("CREATEDIR")
            m_sendsimple.UDF1 = DirPath
            m_send.ObjectToProcess = m_sendsimple
            fWait.SendObject = m_send
            fWait.SendOnShowDialog = True
            ' HideWindow keeps the wait form out of sight during this background check, unlike
            ' DeleteJob, which shows it.
            fWait.HideWindow = True
            fWait.ExpectedReturnCommand = "FILEIO_DIRECTORYCREATED"
            fWait.ShowDialog()

            If Not fWait.TimedOutFlag Then
                If Not fWait.ReturnObject Is Nothing Then
                    If TypeOf fWait.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                        If TypeOf CType(fWait.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.CRSimpleMessage Then
                            m_return = CType(CType(fWait.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)

                            If m_return.Message = "OK" Then
                                RetVal = True
                            Else
                                ' A reply such as "Directory already exists" becomes upper case,
                                ' contains the phrase, and is treated as success without a
                                ' warning.
                                If InStr(m_return.Message.ToUpper, "ALREADY EXISTS") > 0 Then
                                    RetVal = True
                                Else
                                    RetVal = False
                                    MsgBox(m_return.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, "Warning")
                                End If
                            End If
                        Else
                            'do nothing
                        End If
                    End If
                Else
                    'do nothing...
                End If
            Else
                'no response before timer expired.. (server or communications layers down.. etc.)
            End If

        Catch ex As Exception
            RetVal = False
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        Finally
            If fWait Is Nothing Then
            Else
                ' The form is reset with a fixed wait of 30 here, not with ServerWaitTime.
                fWait.Reset(svr, 30)
                fWait.UnHookEvents()
                fWait.Dispose()
                fWait = Nothing
            End If
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Writes the percentage straight into the progress control and the text into the status label.
    ''' DoEvents lets both repaint during long synchronous work, but it also lets other queued UI
    ''' events run before this call returns.
    ''' </summary>
    Private Sub UpdateStatusBar(ByVal msg As String, ByVal PercComp As Integer)
        Progress.Value = PercComp
        lblStatus.Text = msg
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Derives a percentage from a count. Current / Total is floating-point division, and assigning
    ''' it to an Integer rounds: 1 of 3 gives 33.33, stored as 33, and 2 of 3 gives 66.67, stored as
    ''' 67. A Total of 0 gives 0 instead of dividing, and Abs turns a negative ratio positive.
    ''' </summary>
    Private Sub UpdateStatusBar(ByVal msg As String, ByVal Total As Integer, ByVal Current As Integer)
        Dim PercComp As Integer = 0
        Try
            If Total = 0 Then
                PercComp = 0
            Else
                PercComp = System.Math.Abs(Current / Total * 100)
            End If
        Catch ex As Exception
            PercComp = 0
        End Try
        Progress.Value = PercComp
        lblStatus.Text = msg
        System.Windows.Forms.Application.DoEvents()
    End Sub
 

    ''' <summary>
    ''' Walks every descendant of ParentNode depth-first and expands each node whose FullPath
    ''' matches, ignoring case. The search does not stop at the first match, and ParentNode itself
    ''' is never compared.
    ''' </summary>
    Private Sub ExpandFullTreePath(ByVal ParentNode As TreeNode, ByVal FullPath As String)
        Dim tNode As TreeNode
        For Each tNode In ParentNode.Nodes
            If tNode.FullPath.ToUpper = FullPath.ToUpper Then
                tNode.Expand()
            End If
            ExpandFullTreePath(tNode, FullPath)
        Next
    End Sub

    ''' <summary>
    ''' Creates a folder on the left server beneath the selected node. Nodes with image index 2 or 3
    ''' are jobs and are rejected, as is a multi-node selection. The child node is added only after
    ''' CreateServerFolder returns True.
    ''' </summary>
    Private Sub mnuNewFolderLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewFolderLeft.Click
        Dim tAppDomainName As String
        Dim tAppDomainPath As String
        Dim tFolderPath As String
        Dim i As Integer
        Dim newNode As TreeNode
        Dim errMsg As String = ""

        If ValidateConnection(l_ServerConnection, True, "Left") = False Then Exit Sub
        If LeftTree.Nodes Is Nothing Then Exit Sub
        If LeftTree.SelectedNodes Is Nothing Then Exit Sub
        If LeftTree.SelectedNodes(0) Is Nothing Then Exit Sub
        If LeftTree.SelectedNodes.Count > 1 Then
            MsgBox("Please select a single folder", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If
        ' Image indexes 2 and 3 mark job nodes and lower indexes mark folders. The delete handlers
        ' use the same convention.
        If LeftTree.SelectedNodes(0).SelectedImageIndex = 2 Or _
            LeftTree.SelectedNodes(0).SelectedImageIndex = 3 Then
            MsgBox("Please select a folder", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If
        tAppDomainPath = ""
        For i = 0 To l_AppDomains.GetUpperBound(0)
            ' The combo box text is matched against the domain names without regard to case, and
            ' Exit For stops at the first match. If no domain matches, nothing is created and no
            ' message appears.
            If cboAppDomainsLeft.SelectedItem.ToUpper = l_AppDomains(i).m_ApplicationDomainName.ToUpper Then
                tAppDomainPath = l_AppDomains(i).m_FilePath
                tAppDomainName = l_AppDomains(i).m_ApplicationDomainName
                ' Example: m_FilePath "D:\Jobs", domain "Sales" and node path "Reports" give
                ' "D:\Jobs\Sales\" and then "D:\Jobs\Sales\Reports".
                If Not tAppDomainPath.Chars(tAppDomainPath.Length - 1) = "\" Then tAppDomainPath = tAppDomainPath & "\"
                tAppDomainPath = tAppDomainPath & tAppDomainName & "\"
                tFolderPath = tAppDomainPath & LeftTree.SelectedNodes(0).FullPath
                If CreateServerFolder(l_ServerConnection, ServerWaitTime, tFolderPath, errMsg) = False Then Exit For
                ' The new node's text is whatever CreateServerFolder left in errMsg when it
                ' returned True.
                newNode = New TreeNode(errMsg, 0, 0)
                LeftTree.SelectedNodes(0).Nodes.Add(newNode)
                LeftTree.SelectedNodes(0).Expand()
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' Context-menu items forward to the matching button handlers, so the menu and the toolbar
    ''' share one code path.
    ''' </summary>
    Private Sub newRefreshLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles newRefreshLeft.Click
        btnRefreshLeft_Click(sender, e)
    End Sub
    Private Sub mnuMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMoveRight.Click
        btnMoveRight_Click(sender, e)
    End Sub

    Private Sub mnuConnectLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConnectLeft.Click
        btnLeftConnect_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Deletes the selected left-side node on the server. A folder, with image index below 2, goes
    ''' through RemoveServerFolder. A job, with index 2 or 3, is deleted through DeleteJob only
    ''' after the user confirms. The tree node is removed only when the server call returns True,
    ''' and any exception is caught and shown in a message box.
    ''' </summary>
    Private Sub mnuDeleteFolderOrJobLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteFolderOrJobLeft.Click
        Try
            Dim tAppDomainName As String
            Dim tAppDomainPath As String
            Dim tFolderPath As String
            Dim i As Integer
            Dim errMsg As String = ""
            Dim tString As String
            Dim tP As String
            Dim tJobWorld As CRJobWorld
            If ValidateConnection(l_ServerConnection, True, "Left") = False Then Exit Sub
            If LeftTree.Nodes Is Nothing Then Exit Sub
            If LeftTree.SelectedNodes Is Nothing Then Exit Sub
            If LeftTree.SelectedNodes(0) Is Nothing Then Exit Sub
            If LeftTree.SelectedNodes.Count > 1 Then
                MsgBox("Please select a single job or folder to delete", MsgBoxStyle.Information, "Validation")
                Exit Sub
            End If
            tAppDomainPath = ""
            For i = 0 To l_AppDomains.GetUpperBound(0)
                If cboAppDomainsLeft.SelectedItem.ToUpper = l_AppDomains(i).m_ApplicationDomainName.ToUpper Then
                    tAppDomainPath = l_AppDomains(i).m_FilePath
                    tAppDomainName = l_AppDomains(i).m_ApplicationDomainName
                    If Not tAppDomainPath.Chars(tAppDomainPath.Length - 1) = "\" Then tAppDomainPath = tAppDomainPath & "\"
                    tAppDomainPath = tAppDomainPath & tAppDomainName & "\"
                    tFolderPath = tAppDomainPath & LeftTree.SelectedNodes(0).FullPath
                    ' The folder branch and the job branch are separate Ifs, but a node's image
                    ' index selects at most one of them.
                    If LeftTree.SelectedNodes(0).SelectedImageIndex < 2 Then
                        If RemoveServerFolder(l_ServerConnection, ServerWaitTime, tFolderPath, errMsg) = True Then
                            LeftTree.SelectedNodes(0).Parent.Nodes.Remove(LeftTree.SelectedNodes(0))
                        End If
                    End If
                    If LeftTree.SelectedNodes(0).SelectedImageIndex = 2 Or _
                            LeftTree.SelectedNodes(0).SelectedImageIndex = 3 Then
                        'File missing ,,,
                        tP = LeftTree.SelectedNodes(0).FullPath
                        tString = tP & ".XML"
                        'find the proper path...
                        tP = tAppDomainPath & tString & ".XML"
                        ' CRJobWorld is built from the job path, the domain name and the domain
                        ' root. Its JobName goes into the confirmation prompt, and the object
                        ' itself is what DeleteJob sends.
                        tJobWorld = New LanraTor.LanraTor.CRJobWorld(tP, l_AppDomains(i).m_ApplicationDomainName, l_AppDomains(i).m_FilePath)
                        ' Answering No leaves both the server and the tree unchanged.
                        If MsgBox("This will delete your job from the system" & System.Environment.NewLine & _
                                "completely, including your job design..." & System.Environment.NewLine & System.Environment.NewLine & _
                                "Delete all traces of job: " & tJobWorld.JobName & System.Environment.NewLine & "Are you sure?", _
                                MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Delete Job?") = MsgBoxResult.Yes Then
                            If DeleteJob(l_ServerConnection, ServerWaitTime, tJobWorld) = True Then
                                LeftTree.SelectedNodes(0).Parent.Nodes.Remove(LeftTree.SelectedNodes(0))
                            End If
                        End If
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors mnuNewFolderLeft_Click but uses the right-side connection, domain list, combo box
    ''' and tree. A change to either handler should be made in both.
    ''' </summary>
    Private Sub mnuNewFolderRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNewFolderRight.Click
        Dim tAppDomainName As String
        Dim tAppDomainPath As String
        Dim tFolderPath As String
        Dim i As Integer
        Dim newNode As TreeNode
        Dim errMsg As String = ""

        If ValidateConnection(r_ServerConnection, True, "Right") = False Then Exit Sub
        If RightTree.Nodes Is Nothing Then Exit Sub
        If RightTree.SelectedNodes Is Nothing Then Exit Sub
        If RightTree.SelectedNodes(0) Is Nothing Then Exit Sub
        If RightTree.SelectedNodes.Count > 1 Then
            MsgBox("Please select a single folder", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If
        If RightTree.SelectedNodes(0).SelectedImageIndex = 2 Or _
            RightTree.SelectedNodes(0).SelectedImageIndex = 3 Then
            MsgBox("Please select a folder", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If
        tAppDomainPath = ""
        For i = 0 To r_AppDomains.GetUpperBound(0)
            If cboAppDomainsRight.SelectedItem.ToUpper = r_AppDomains(i).m_ApplicationDomainName.ToUpper Then
                tAppDomainPath = r_AppDomains(i).m_FilePath
                tAppDomainName = r_AppDomains(i).m_ApplicationDomainName
                If Not tAppDomainPath.Chars(tAppDomainPath.Length - 1) = "\" Then tAppDomainPath = tAppDomainPath & "\"
                tAppDomainPath = tAppDomainPath & tAppDomainName & "\"
                tFolderPath = tAppDomainPath & RightTree.SelectedNodes(0).FullPath
                If CreateServerFolder(r_ServerConnection, ServerWaitTime, tFolderPath, errMsg) = False Then Exit For
                newNode = New TreeNode(errMsg, 0, 0)
                RightTree.SelectedNodes(0).Nodes.Add(newNode)
                RightTree.SelectedNodes(0).Expand()
                Exit For
            End If
        Next
    End Sub
    Private Sub mnuRefreshRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefreshRight.Click
        btnRefreshRight_Click(sender, e)
    End Sub
    Private Sub mnuMoveToLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMoveToLeft.Click
        btnMoveLeft_Click(sender, e)
    End Sub
    Private Sub mnuConnectRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConnectRight.Click
        btnRightConnect_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Mirrors mnuDeleteFolderOrJobLeft_Click for the right side, with the same image-index rules
    ''' and the same confirm-then-DeleteJob sequence.
    ''' </summary>
    Private Sub mnuDeleteFolderOrJobRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteFolderOrJobRight.Click
        Try
            Dim tAppDomainName As String
            Dim tAppDomainPath As String
            Dim tFolderPath As String
            Dim i As Integer
            Dim errMsg As String = ""
            Dim tString As String
            Dim tP As String
            Dim tJobWorld As CRJobWorld
            If ValidateConnection(r_ServerConnection, True, "Right") = False Then Exit Sub
            If RightTree.Nodes Is Nothing Then Exit Sub
            If RightTree.SelectedNodes Is Nothing Then Exit Sub
            If RightTree.SelectedNodes(0) Is Nothing Then Exit Sub
            If RightTree.SelectedNodes.Count > 1 Then
                MsgBox("Please select a single job or folder to delete", MsgBoxStyle.Information, "Validation")
                Exit Sub
            End If
            tAppDomainPath = ""
            For i = 0 To r_AppDomains.GetUpperBound(0)
                If cboAppDomainsRight.SelectedItem.ToUpper = r_AppDomains(i).m_ApplicationDomainName.ToUpper Then
                    tAppDomainPath = r_AppDomains(i).m_FilePath
                    tAppDomainName = r_AppDomains(i).m_ApplicationDomainName
                    If Not tAppDomainPath.Chars(tAppDomainPath.Length - 1) = "\" Then tAppDomainPath = tAppDomainPath & "\"
                    tAppDomainPath = tAppDomainPath & tAppDomainName & "\"
                    tFolderPath = tAppDomainPath & RightTree.SelectedNodes(0).FullPath
                    If RightTree.SelectedNodes(0).SelectedImageIndex < 2 Then
                        If RemoveServerFolder(r_ServerConnection, ServerWaitTime, tFolderPath, errMsg) = True Then
                            RightTree.SelectedNodes(0).Parent.Nodes.Remove(RightTree.SelectedNodes(0))
                        End If
                    End If
                    If RightTree.SelectedNodes(0).SelectedImageIndex = 2 Or _
                        RightTree.SelectedNodes(0).SelectedImageIndex = 3 Then
                        'File missing ,,,
                        tP = RightTree.SelectedNodes(0).FullPath
                        tString = tP & ".XML"
                        'find the proper path...
                        tP = tAppDomainPath & tString & ".XML"
                        tJobWorld = New LanraTor.LanraTor.CRJobWorld(tP, r_AppDomains(i).m_ApplicationDomainName, r_AppDomains(i).m_FilePath)
                        If MsgBox("This will delete your job from the system" & System.Environment.NewLine & _
                                "completely, including your job design..." & System.Environment.NewLine & System.Environment.NewLine & _
                                "Delete all traces of job: " & tJobWorld.JobName & System.Environment.NewLine & "Are you sure?", _
                                MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Delete Job?") = MsgBoxResult.Yes Then
                            If DeleteJob(r_ServerConnection, ServerWaitTime, tJobWorld) = True Then
                                RightTree.SelectedNodes(0).Parent.Nodes.Remove(RightTree.SelectedNodes(0))
                            End If
                        End If
                    End If
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

End Class

''' <summary>
''' Drag payload passed between the two trees. It holds the dragged nodes and the tree they came
''' from, so a drop handler can tell which way the move goes. Nodes keeps a reference to the
''' caller's ArrayList, so later changes to that list show up here.
''' </summary>
Public Class JobPromoDragObject
    Public Enum Trees
        Left
        Right
    End Enum

    Public Nodes As ArrayList
    Public SourceTree As Trees
    Public Sub New(ByVal al As ArrayList, ByVal SrcTree As Trees)
        Nodes = al
        SourceTree = SrcTree
    End Sub
End Class
''' <summary>
''' Pairs an EDI file name with its full text content. It has no behavior of its own.
''' </summary>
Public Class EDIFileObject
    Public EDIFileName As String
    Public EDIFileText As String
End Class
End Namespace
