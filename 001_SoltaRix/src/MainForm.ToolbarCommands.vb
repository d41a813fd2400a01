' Routes every toolbar and menu click to its handler by tool key, and holds the handlers for
' building, licensing, help, job maintenance and job documentation. Most handlers first check for
' an open designer or a server connection, then show a modal dialog or a message box, and report
' exceptions through ProcessException. CompilerFeedback keeps one progress host in m_Progress
' across calls: it is created on the first report below 100 percent and removed at 100. The shared
' helpOwnerFrm is reused by all three help commands as the parent window for the help viewer.
Option Strict Off
Option Explicit On
Imports System.IO
Imports XDoc.AldaZo
Imports Microsoft.Win32
Imports BradaVex.BradaVex
Imports LanraTor
Imports CRJoin

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by all instances and created lazily; a help command builds a new form whenever this
    ''' is Nothing or has been disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As Form

#Region " Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Called for each compiler progress report. For example, reports of 40, 75 and 100 create and
    ''' show the host at 40, update it to 75, and then close and remove it. Creating the host needs
    ''' an active MDI child, because the host is hosted inside that child.
    ''' </summary>
    Private Sub CompilerFeedback(ByVal e As XDoc.AldaZo.CRCompilerFeedback)
        Try
            If (e.PctComplete < 100) Then
                If Not m_Progress Is Nothing Then
                    m_Progress.PercentValue = Convert.ToInt32(e.PctComplete)
                    ' Lets the window repaint while the compile keeps the UI thread busy.
                    Application.DoEvents()
                Else
                    m_Progress = New XDoc.AldaZo.CoolProgressHost
                    m_Progress.TopMost = True
                    ' A form must be non-top-level before it can be added to another control's
                    ' Controls collection.
                    m_Progress.TopLevel = False
                    ActiveMdiChild.Controls.Add(m_Progress)
                    ' Centred across the child and placed about a third of the way down. For
                    ' example, a child 600 high and a host 90 high give a Top of 200 - 30 = 170.
                    ' The Double results are converted to Integer because Option Strict is Off.
                    m_Progress.Left = (ActiveMdiChild.Width / 2) - (m_Progress.Width / 2)
                    m_Progress.Top = (ActiveMdiChild.Height / 3) - (m_Progress.Height / 3)
                    m_Progress.Show()
                    m_Progress.BringToFront()
                    m_Progress.PercentValue = Convert.ToInt32(e.PctComplete)
                    Application.DoEvents()
                End If
            Else
                If Not m_Progress Is Nothing Then
                    m_Progress.Close()
                    ActiveMdiChild.Controls.Remove(m_Progress)
                    m_Progress = Nothing
                End If
            End If
        Catch ex As System.Exception
            ' On failure the host is discarded so the next report starts fresh. The active child
            ' may be gone by now, so it is checked before removing the host.
            If Not m_Progress Is Nothing Then
                m_Progress.Close()
                If Not ActiveMdiChild Is Nothing Then ActiveMdiChild.Controls.Remove(m_Progress)
                m_Progress = Nothing
                Application.DoEvents()
            End If
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Shows the order in which the current design's objects would run. Batch jobs and other job
    ''' types use different compiler calls and return different element types.
    ''' </summary>
    Private Sub BuildExecutionPath()
        Dim pathList As ArrayList
        Dim msg As String
        Dim icon As XDoc.AldaZo.CRObjectIcon
        Dim compiler As XDoc.AldaZo.CRCompiler
        Dim errorList As ArrayList
        Dim crlf As String
        Dim item As String
        Try
            crlf = ControlChars.CrLf
            If ValidateDesigner() Then
                fDesigner.Activate()
                ' The prompt appears only when the document has changed. Either answer continues,
                ' because the compiler reads the in-memory document rather than the saved file.
                If fDesigner.XDoc.DocumentChanged AndAlso MsgBox("Save Changes?", MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
                    SaveDesign(SaveType.Save)
                End If
                compiler = New XDoc.AldaZo.CRCompiler
                compiler.Document = fDesigner.XDoc
                If fDesigner.XDoc.JobType = XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
                    errorList = New ArrayList
                    ' The compiler fills errorList. Its messages are listed after a blank line
                    ' that follows the path.
                    pathList = compiler.BuildExecutionPathForSequence(errorList)
                    msg = "Execution Path will be: " & crlf
                    ' Each element of the batch result is an icon, so its alias and name are
                    ' printed directly.
                    For Each icon In pathList
                        msg = msg & icon.Alias & " - " & icon.Name & crlf
                    Next
                    msg &= crlf
                    For Each item In errorList
                        msg = msg & item & crlf
                    Next
                    MsgBox(msg, MsgBoxStyle.Information, "Execution Path")
                Else
                    ' This path returns tags rather than icons, and Nothing means no result. Each
                    ' tag is matched against the Tag of every icon in the document, in path order.
                    ' A tag with no matching icon adds no line, and several icons sharing a tag
                    ' each add one.
                    pathList = compiler.BuildExecutionPath()
                    If Not pathList Is Nothing Then
                        msg = "Execution Path will be: " & crlf
                        For Each item In pathList
                            For Each icon In fDesigner.XDoc.CRObjectArray
                                If icon.Tag = item.ToString() Then
                                    msg = msg & icon.Name & " (" & icon.Alias & ")" & crlf
                                End If
                            Next
                        Next
                        MsgBox(msg, MsgBoxStyle.Information, "Information")
                    Else
                        ' Appends the compiler's own error text to explain why no path was found.
                        If Not compiler Is Nothing Then
                            msg = "Execution Path returned no results" & crlf
                            msg &= compiler.ErrorString
                        Else
                            msg = "Execution Path returned no results"
                        End If
                        MsgBox(msg, MsgBoxStyle.Information, "Information")
                    End If
                End If
            End If
        Catch ex As Exception
            ProcessException(ex, "BuildExecutionPath")
        End Try
    End Sub

    ''' <summary>
    ''' Needs a live connection. The metadata timer is enabled only when the dialog reports success
    ''' through Status; its tick handler is defined elsewhere in the form.
    ''' </summary>
    Private Sub BuildReferences()
        If MyConnection Is Nothing Then
            MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information, "ValtaTec Integration Studio")
            Exit Sub
        End If
        Dim addRef As XDoc.AldaZo.AddReference
        Try
            addRef = New XDoc.AldaZo.AddReference(MyConnection, ServerWaitTime, MetaDataPath)
            addRef.ShowDialog()
            If addRef.Status Then
                metadataTimer.Enabled = True
            End If
        Catch ex As Exception
            MsgBox(ProcessException(ex, "Designer->References"), MsgBoxStyle.Exclamation, "Unexpected Error")
        Finally
            addRef = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Needs a live connection and opens the server's additional-imports editor as a modal dialog.
    ''' </summary>
    Private Sub BuildImports()
        If MyConnection Is Nothing Then
            MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information, "ValtaTec Integration Studio")
            Exit Sub
        End If
        Dim addImports As XDoc.AldaZo.AdditionalImports
        Try
            addImports = New XDoc.AldaZo.AdditionalImports(MyConnection, ServerWaitTime)
            ' The editor shows the server's imports only once it is set up (as the code store does).
            addImports.InitializeIntellisenseForVB()
            ' Both setup calls come before ShowDialog, so the editor is configured for VB before
            ' the user sees it.
            addImports.ConfigureSyntaxEditorForVB()
            addImports.ShowDialog()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "Designer->BuildImports"), MsgBoxStyle.Exclamation, "Unexpected Error")
        Finally
            addImports = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reopens the first dock area before ShowAll, so a toolbar the user closed comes back.
    ''' </summary>
    Private Sub ShowToolbar()
        Try
            If Not UltraDockManager1 Is Nothing Then
                UltraDockManager1.DockAreas(0).Closed = False
                UltraDockManager1.ShowAll()
            End If
        Catch ex As Exception
            ProcessException(ex, "ShowToolbar")
        End Try
    End Sub

    ''' <summary>
    ''' Main command dispatcher. Menu keys and toolbar keys for the same command share one Case.
    ''' Keys that match no Case, including "WindowWindows", do nothing.
    ''' </summary>
    Private Sub UltraToolbarsManager1_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles UltraToolbarsManager1.ToolClick
        Try
            Dim myAppPath As String = System.AppDomain.CurrentDomain.BaseDirectory
            ' Ensures a trailing backslash so file names can be appended, e.g. "C:\App" becomes
            ' "C:\App\".
            If myAppPath.Chars(myAppPath.Length - 1) <> "\" Then myAppPath &= "\"
            Select Case e.Tool.Key
                Case "FileNew", "tbNew"
                    NewDesign(XDoc.AldaZo.XDocument.JobTypes.ETLJob)
                Case "FileNewSequenceJob"
                    NewDesign(XDoc.AldaZo.XDocument.JobTypes.BatchProcess)
                Case "FileOpen", "tbOpen"
                    OpenDesign("")
                Case "FileSave", "tbSave"
                    SaveDesign(SaveType.Save)
                Case "FileSaveAs"
                    SaveDesign(SaveType.SaveAs)
                Case "FileClose"
                    mnuFileClose()
                Case "FileExport"
                    FileExport()
                Case "FileImport"
                    FileImport()
                Case "FileExit"
                    FileExit()
                Case "ViewDesigner", "tbDesigner"
                    ViewDesigner()
                Case "ViewJobControl", "tbJobControl"
                    ViewJobControl()
                Case "ViewAdministrator", "tbAdministrator"
                    ViewAdministrator()
                Case "EDISchemaBuilder"
                    ViewEDISchemaBuilder()
                Case "ViewProperties", "tbProperties"
                    ' Forwards the original sender and event arguments to the properties click
                    ' handler.
                    mnuProperties_Click(sender, e)
                Case "StartupWindow"
                    ViewHelperWindow()
                Case "ViewToolbar", "tbShowToolbar"
                    ShowToolbar()
                Case "tbLine"
                    If ValidateDesigner() Then
                        ' Copies the line button's checked state to the designer, so the button
                        ' and the designer stay in step.
                        fDesigner.XDoc.LineButtonStatus = CType(Me.UltraToolbarsManager1.Tools(TB_LINE), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked
                    End If
                Case "tbZoom"
                    If ValidateDesigner() Then
                        ' The zoom button's checked state is passed to the designer, which resizes
                        ' its icons to match.
                        fDesigner.XDoc.ResizeIcons(CType(Me.UltraToolbarsManager1.Tools(TB_ZOOM), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked)
                    End If
                Case "ViewSampleData", "tbViewData"
                    ViewSampleData()
                Case "BuildPreCompile", "tbPreCompile"
                    PreCompileValidation()
                Case "BuildExecutable", "tbBuildExecutable"
                    BuildExecutable()
                Case "BuildComponent", "tbBuildComponent"
                    BuildComponent()
                Case "BuildSourceCode", "tbBuildSource"
                    BuildSourceCode()
                Case "BuildExecutionPath", "tbBuildExecutionPath"
                    BuildExecutionPath()
                Case "References", "tbReferences"
                    BuildReferences()
                Case "Imports", "tbImports"
                    BuildImports()
                Case "PackageJob"
                    PackageJob()
                Case "LoadJobPackage"
                    LoadJobPackage()
                Case "ServerServerStatistics"
                    ShowServerStatistics()
                Case "ServerConnect"
                    ServerConnect()
                Case "ServerBackupReport"
                    ShowServerBackupReport()
                Case "JobMaint"
                    ShowJobMaintenance()
                Case "JobPromo"
                    ' Built from the current server address, port, credentials and wait time. The
                    ' dialog object is not kept after it closes.
                    Dim promo As New XDoc.AldaZo.JobPromo(ServerIPAddress, ServerPort, CurrentUsername, CurrentPassword, ServerWaitTime)
                    promo.ShowDialog()
                Case "JobDoc"
                    BuildJobDocumentation()
                Case "WindowCascade"
                    LayoutMdi(MdiLayout.Cascade)
                Case "WindowTile"
                    LayoutMdi(MdiLayout.TileHorizontal)
                Case "WindowWindows"
                Case "HelpContents"
                    Try
                        If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
                        ' A shared hidden form with a created handle serves as the help window's
                        ' parent. Errors are swallowed, so a missing help file simply shows
                        ' nothing.
                        helpOwnerFrm.CreateControl()
                        helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
                        Help.ShowHelp(helpOwnerFrm, myAppPath & "VISHelp.chm", HelpNavigator.TableOfContents)
                    Catch ex As Exception
                    End Try
                Case "HelpIndex"
                    Try
                        ' Same owner-form handling as the contents command, but opens the index
                        ' tab.
                        If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
                        helpOwnerFrm.CreateControl()
                        helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
                        Help.ShowHelp(helpOwnerFrm, myAppPath & "VISHelp.chm", HelpNavigator.Index)
                    Catch ex As Exception
                    End Try
                Case "HelpQuickStartGuide"
                    Try
                        If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
                        ' Opens one topic from the help file instead of a navigation tab.
                        helpOwnerFrm.CreateControl()
                        helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
                        Help.ShowHelp(helpOwnerFrm, myAppPath & "VISHelp.chm", HelpNavigator.Topic, "Quick_Start_Guide.htm")
                    Catch ex As Exception
                    End Try
                Case "PeldeVikWebsite"
                    Dim myProcess As LanraTor.LanraTor.CRProcess
                    myProcess = New LanraTor.LanraTor.CRProcess("http://www.vendor.example", "")
                    ' Opens the address without waiting for the launched process.
                    myProcess.RunNoWait()
                    myProcess = Nothing
                Case "HelpAbout"
                    HelpAbout()

                Case "ChangeSerialNumber"
                    ChangeSerialNumber()
                Case Else
            End Select

        Catch ex As Exception
            ProcessException(ex, "ToolClick")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Opens the designer's property display, but only when ValidateDesigner reports a usable
    ''' designer.
    ''' </summary>
    Private Sub ShowProperties()
        Try
            If ValidateDesigner() Then
                fDesigner.ShowProperties()
            End If
        Catch ex As Exception
            ProcessException(ex, "ShowProperties")
        End Try
    End Sub
    ''' <summary>
    ''' The role lookup uses the current user name as a key. If that lookup throws, the catch shows
    ''' the error and no dialog appears.
    ''' </summary>
    Private Sub ShowJobMaintenance()
        Dim jm As XDoc.AldaZo.JobMaintenance
        Try
            ' Only administrators reach the dialog. Any exception, including one from the role
            ' lookup, is reported to the user.
            If MyUserRoles.Users.Item(CurrentUsername).IsAdmin = False Then
                MsgBox("You must be an Administrator to access Job Maintenance", MsgBoxStyle.Exclamation, "Security")
                Exit Sub
            End If
            jm = New XDoc.AldaZo.JobMaintenance(MyConnection, MyCurrentRoles)
            jm.ShowDialog()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "ShowJobMaintenance"), MsgBoxStyle.Exclamation, "Unexpected Error")
        Finally
            ' Also runs after the early Exit Sub, when jm is still Nothing, so the check is
            ' needed.
            If Not jm Is Nothing Then jm.Dispose()
            jm = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Writes an HTML description of the active job into the client temp directory and opens it
    ''' with the shell. It returns quietly when no job document window is active.
    ''' </summary>
    Public Sub BuildJobDocumentation()
        Try
            If ActiveMdiChild Is Nothing Then
                Exit Sub
            End If
            Dim goodToGo As Boolean = False
            Dim tmpForm As Form = ActiveMdiChild
            If TypeOf tmpForm Is XFormDoc Then
                goodToGo = True
            End If

            If goodToGo = False Then Exit Sub

            Const DocumentationFile As String = "JobDoc.html"
            Dim htmlData As String
            Dim writer As System.IO.StreamWriter
            Dim myAppPath As String = System.AppDomain.CurrentDomain.BaseDirectory
            If myAppPath.Chars(myAppPath.Length - 1) <> "\" Then myAppPath &= "\"
            'Before doing anything else, see if we have a "visheader.gif" file in the client temp directory...
            If File.Exists(myAppPath & "visheader.gif") = True Then
                If File.Exists(ClientTempDirectory & "visheader.gif") = False Then
                    File.Copy(myAppPath & "visheader.gif", ClientTempDirectory & "visheader.gif")
                End If
            End If
            ' An old output file is removed first, and a failed delete is ignored. When the delete
            ' succeeds, the check below always rebuilds the file; when it fails, the old file is
            ' shown instead.
            If File.Exists(ClientTempDirectory & DocumentationFile) Then
                Try
                    File.Delete(ClientTempDirectory & DocumentationFile)
                Catch ex As Exception
                End Try
            End If

            'If we have the html file then there's no reason to rebuild it, just
            'display it.
            If File.Exists(ClientTempDirectory & DocumentationFile) = False Then
                'Does not exist, need to create the file and display it.
                htmlData = BuildJobDocumentationHTML(CType(ActiveMdiChild, XFormDoc).WorkArea.Handle, CType(ActiveMdiChild, XFormDoc).XDoc)
                Try
                    ' Overwrites the file (append is False). ASCII encoding writes any non-ASCII
                    ' character as '?'.
                    writer = New StreamWriter(ClientTempDirectory & DocumentationFile, False, System.Text.Encoding.ASCII)
                    writer.Write(htmlData)
                    writer.Flush()
                Catch writeEx As Exception
                    ' Closes the writer here and clears it, so the Finally block skips a second
                    ' Close. Exit Sub stops the file from being opened.
                    MsgBox("Error Writing HTML file: " & ClientTempDirectory & DocumentationFile & ControlChars.Cr & ControlChars.Lf & writeEx.Message, MsgBoxStyle.Exclamation, "Error")
                    If Not writer Is Nothing Then
                        writer.Close()
                        writer = Nothing
                    End If
                    Exit Sub
                Finally
                    If Not writer Is Nothing Then
                        writer.Close()
                        writer = Nothing
                    End If
                End Try
            End If

            Try
                Dim p As New Process
                Dim s As New ProcessStartInfo()
                ' Shell execution opens the .html file with whatever program is associated with
                ' that file type.
                s.UseShellExecute = True
                s.FileName = ClientTempDirectory & DocumentationFile
                p.StartInfo = s
                p.Start()
            Catch procEx As Exception
                MsgBox(PelreTo.PririRia.StreamHelper.ParseException(procEx), MsgBoxStyle.Exclamation, "Error")
            End Try
        Catch ex As Exception
            ProcessException(ex, "ShowServerBackupReport")
        End Try
    End Sub
    ''' <summary>
    ''' Runs license validation with entry forced, then copies the resulting capability, trial days,
    ''' key, schemes and activation state into the form's fields.
    ''' </summary>
    Private Sub ChangeSerialNumber()
        Dim clientControl As New VISSysComp.VISSys.VISCtrl
        Try
            clientControl.ForceEntry = True
            clientControl.ValidateSystem(False)
            If clientControl.AlreadyActivated Then
                MsgBox("This software has already been activated, thank you!", MsgBoxStyle.Information, "License Manager")
            End If
            ' End stops the whole application at once, without further cleanup in this method.
            If Not clientControl Is Nothing AndAlso clientControl.KillApp Then
                End
            End If
            ClientCapability = clientControl.ClientCapability
            ClientTrialDaysLeft = clientControl.DaysLeft
            ClientSerialNumber = clientControl.KeyString
            ClientSchemes = clientControl.Schemes
            If clientControl.Activated Then
                ' The activation state is stored as the text "Yes" or "No", not as a Boolean.
                ClientActivated = "Yes"
            Else
                ClientActivated = "No"
            End If

            ' Configuration and menu enabling are redone only when the license check returned
            ' schemes.
            If Not ClientSchemes Is Nothing Then
                SystemConfiguration()
                EnableMenusBasedOnLicense()
            End If
        Catch ex As Exception
            MsgBox(ProcessException(ex, "Change Serial Number"), MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub
    ''' <summary>
    ''' Blocks the EDI builder only when an "EDI" scheme exists and its OnOff is 0. If there are no
    ''' schemes or no EDI scheme, the builder opens.
    ''' </summary>
    Private Sub ViewEDISchemaBuilder()
        Dim frmEDIParser As EDIParser
        If Not ClientSchemes Is Nothing Then
            Dim scheme As CalnoRix.CRSmartyPants.VISScheme = Nothing
            scheme = ClientSchemes.GetScheme("EDI")
            If Not scheme Is Nothing Then
                If scheme.OnOff = 0 Then
                    MsgBox("The EDI Schema Builder requires an EDI capable license key." & ControlChars.CrLf & "E-mail us at sales@vendor.example today for purchase information", MsgBoxStyle.OkOnly, "License Manager")
                    Exit Sub
                End If
            End If
        End If
        Try
            Dim doc As Object = Nothing
            ' Opened in local mode with no document (doc is Nothing).
            frmEDIParser = New EDIParser(doc, XDoc.AldaZo.EDIParser.RunAsTypes.AsLocal, MyConnection, ServerWaitTime)

            frmEDIParser.LocalEDIFilePath = LastUsed_LocalEDIFilePath
            frmEDIParser.LocalTextFilePath = LastUsed_LocalEDITextFilePath
            frmEDIParser.ShowDialog()
            ' Remembers the paths the user last chose, so the next opening starts from them.
            LastUsed_LocalEDIFilePath = frmEDIParser.LocalEDIFilePath
            LastUsed_LocalEDITextFilePath = frmEDIParser.LocalTextFilePath
        Catch ex As Exception
            ProcessException(ex, "ViewEDISchemaBuilder")
        Finally
            ' Disposed in all cases, including when the constructor threw and left the variable
            ' Nothing.
            If Not frmEDIParser Is Nothing Then frmEDIParser.Dispose()
        End Try
    End Sub

End Class
