' Runs the main window's list-bar drag source, dock orientation, reconnect and startup timers,
' helper window, metadata loader and job packaging. PackageJob and LoadJobPackage share one server
' round-trip pattern. A ServerFileOpenSave dialog picks a server location, and a CRProcessCommand
' request is given to a CRSendAndWaitForm that sends it when shown and waits for a named reply
' command. The reply's payload is then type-checked before use. Most server features return early
' with a message when MyConnection is Nothing, and several actions start from timers that disable
' themselves so each trigger acts once.
Imports System.Runtime.Serialization.Formatters.Soap
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.UltraChart.Core.Primitives
Imports System.Threading
Imports XDoc.AldaZo
Imports VISEditor
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Net.Sockets
Imports PelreTo.PririRia
Imports VIS.VISUtils.Utils

#Region " Main Form "
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
#Region " " 'Attributes
#End Region
#Region " " 'Winform Designer generated code

#End Region
#Region " List Bar Code "
    ''' <summary>
    ''' Builds the backup report as BackupReport.html in ClientTempDirectory and opens it with the
    ''' shell. The header image is copied next to it first so the page's relative image reference
    ''' resolves.
    ''' </summary>
    Private Function ShowServerBackupReport()
        Dim sw As StreamWriter
        Try
            Dim htmlfullfilename As String
            Dim htmlfilename As String = "BackupReport.html"
            Dim sHTML As String
            htmlfullfilename = System.AppDomain.CurrentDomain.BaseDirectory
            ' Guarantees a trailing backslash so file names can be appended directly, for example
            ' "C:\App" becomes "C:\App\".
            If htmlfullfilename.Chars(htmlfullfilename.Length - 1) <> "\" Then htmlfullfilename = htmlfullfilename & "\"
            'Copy the visheader.gif file to the temp directory so the report looks ok
            If IO.File.Exists(htmlfullfilename & "visheader.gif") Then
                ' The copy happens only when the temp copy is absent, so an existing visheader.gif
                ' in the temp directory is never refreshed.
                If Not IO.File.Exists(ClientTempDirectory & "visheader.gif") Then
                    IO.File.Copy(htmlfullfilename & "visheader.gif", ClientTempDirectory & "visheader.gif")
                End If
            End If
            ' If this delete fails, the error is reported and the old report is not opened.
            If IO.File.Exists(ClientTempDirectory & htmlfilename) Then
                'Delete old backup file from last system backup
                Try
                    IO.File.Delete(ClientTempDirectory & htmlfilename)
                Catch ex As Exception
                    MsgBox(ProcessException(ex, "ShowServerBackupReport"), MsgBoxStyle.Exclamation, "Unexpected Error")
                    Exit Function
                End Try
            End If
            ' After a successful delete this is always true, so every call writes a freshly built
            ' report.
            If Not IO.File.Exists(ClientTempDirectory & htmlfilename) Then
                sHTML = BuildBackupReport()
                Try
                    ' Append is False, so any existing file is overwritten; ASCII encoding turns
                    ' every non-ASCII character in the report into "?".
                    sw = New StreamWriter(ClientTempDirectory & htmlfilename, False, System.Text.Encoding.ASCII)
                    sw.Write(sHTML)
                    sw.Flush()
                Catch ex As Exception
                    MsgBox("Error Writing HTML file: " & ClientTempDirectory & htmlfilename & vbCr & vbLf & ex.Message, MsgBoxStyle.Exclamation, "Error")
                    ' Closing here and setting the writer to Nothing lets the Finally block see
                    ' Nothing and skip a second Close; Exit Function still runs Finally.
                    If Not sw Is Nothing Then
                        sw.Close()
                        sw = Nothing
                    End If
                    Exit Function
                Finally
                    If Not sw Is Nothing Then
                        sw.Close()
                        sw = Nothing
                    End If
                End Try
            End If
            'Try to show it in the default browser
            Try
                Dim proc As New Process
                Dim psi As New ProcessStartInfo
                ' Shell execution opens the .html file with whatever program the system associates
                ' with that extension.
                psi.UseShellExecute = True
                ' set start information.
                psi.FileName = ClientTempDirectory & htmlfilename
                proc.StartInfo = psi
                proc.Start()
            Catch ex As Exception
                MsgBox(PelreTo.PririRia.StreamHelper.ParseException(ex), MsgBoxStyle.Exclamation, "Error")
            End Try
        Catch ex As Exception
            ProcessException(ex, "ShowServerBackupReport")
        End Try
    End Function

    ''' <summary>
    ''' Opens the server statistics dialog modally, passing the shared connection and
    ''' ServerWaitTime. Without a connection it only shows a message.
    ''' </summary>
    Private Sub ShowServerStatistics()
        Dim fserverstats As ServerStatistics
        Try
            If MyConnection Is Nothing Then
                MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information, "ValtaTec Integration Studio")
                Return
            End If
            fserverstats = New ServerStatistics(MyConnection, ServerWaitTime)
            fserverstats.ShowDialog()
        Catch ex As Exception
            ProcessException(ex, "ShowServerStats")
        Finally
            fserverstats = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Starts a drag of the hovered list-bar item while the left button is held. m_CurrentItem is
    ''' maintained by the MouseEnterElement and MouseLeaveElement handlers below.
    ''' </summary>
    Private Sub UltraListBar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UltraListBar1.MouseMove
        Try
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                    ' Comparison operators bind left to right, so this reads as (m_CurrentItem Is
                    ' Nothing) = False, and the next line as (m_CurrentItem = "") = False.
                    If m_CurrentItem Is Nothing = False Then
                        If m_CurrentItem = "" = False Then
                            ' The drag payload is the item's tag text, and the drop target may
                            ' accept it as either a move or a copy.
                            sender.DoDragDrop(m_CurrentItem, DragDropEffects.Move Or DragDropEffects.Copy)
                        End If
                    End If
                Case Else

            End Select
        Catch ex As Exception
            ProcessException(ex, "ListBarMouseMove")
        End Try
    End Sub

    Private Sub UltraListBar1_MouseEnterElement(ByVal sender As System.Object, ByVal e As Infragistics.Win.UIElementEventArgs) Handles UltraListBar1.MouseEnterElement
        Try
            ' GetContext yields the list-bar item owning the element under the pointer, or Nothing
            ' when the element belongs to no item.
            Dim li As Infragistics.Win.UltraWinListBar.Item = e.Element.GetContext(GetType(Infragistics.Win.UltraWinListBar.Item))
            If li Is Nothing = False Then
                ' An item whose appearance alpha level is exactly 70 clears the current item and
                ' returns, so it can never be dragged.
                If li.Appearance.AlphaLevel = 70 Then m_CurrentItem = "" : Return
            End If
            If li Is Nothing = False Then
                ' The item's Tag is stored as the drag payload string; an item with no tag leaves
                ' nothing to drag.
                m_CurrentItem = li.Tag
            End If
        Catch ex As Exception
            ProcessException(ex, "ListBarMouseEnter")
        End Try
    End Sub

    Private Sub UltraListBar1_MouseLeaveElement(ByVal sender As Object, ByVal e As Infragistics.Win.UIElementEventArgs) Handles UltraListBar1.MouseLeaveElement
        ' Clearing on leave keeps a drag from starting with a stale item once the pointer has
        ' moved off it.
        m_CurrentItem = ""
    End Sub

    Private Sub UltraDockManager1_BeforeDockChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinDock.BeforeDockChangeEventArgs) Handles UltraDockManager1.BeforeDockChange
        Try
            ' Docking to the left or right edge makes the list bar vertical; any other location
            ' makes it horizontal.
            If e.NewDockedLocation = Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft Or e.NewDockedLocation = Infragistics.Win.UltraWinDock.DockedLocation.DockedRight Then
                UltraListBar1.Orientation = Infragistics.Win.UltraWinListBar.Orientation.Vertical
            Else
                UltraListBar1.Orientation = Infragistics.Win.UltraWinListBar.Orientation.Horizontal
            End If
        Catch ex As Exception
            ProcessException(ex, "DockingManagerBeforeDockChange")
        End Try

    End Sub
#End Region
#Region " Reconnect code "

    Private Sub validateSignonTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles validateSignonTimer.Tick
        Try

            ' Each tick with m_ForceReconnect set counts as one sign-on attempt, and the flag is
            ' cleared at once so a single request gives a single attempt.
            If m_ForceReconnect = True Then
                'show the login form
                m_NumSignonTries = m_NumSignonTries + 1
                m_ForceReconnect = False
                ' This method only ever increments the counter, so starting from zero, the first
                ' two requests reconnect and the third ends the application.
                If m_NumSignonTries >= 3 Then
                    ServerStatusChanged("Max logon attempts exceeded, exiting...")
                    ' DoEvents lets the status message paint before End stops the process
                    ' immediately.
                    Application.DoEvents()
                    End
                Else
                    ReConnect(False)
                End If
            End If
        Catch ex As Exception
            ProcessException(ex, "validateSignonTimer")
        End Try
    End Sub
#End Region

#Region " Helper Window code "
    Public Sub HelperWindowClick(ByVal sender As Object, ByVal retSel As Int32)
        Try
            ' The selection codes 1 to 7 come from HelperWindow. Code 7 expects the sender to be
            ' that HelperWindow. Any exception here is reported.
            Select Case retSel
                Case 1  'Make new design
                    ' Option 1 always creates the new design as an ETL job type.
                    NewDesign(XDoc.AldaZo.XDocument.JobTypes.ETLJob)
                Case 2  'Open design
                    OpenDesign("")
                Case 3  'view meta data
                    ShowMetaDataManager()
                Case 4  'Job Control Form
                    ViewJobControl()
                Case 5  'Administrator
                    ViewAdministrator()
                Case 6
                    ImportSamples()
                Case 7  'Should show at startup selection changed 
                    UpdateShowStartupFlag(CType(sender, HelperWindow).ShowThisWindow)
                Case Else

            End Select
        Catch ex As Exception
            MsgBox(ProcessException(ex, "HelperWindowClick"), MsgBoxStyle.Exclamation, "Unexpected Error")
        End Try
    End Sub

    ''' <summary>
    ''' Does a read-modify-write of the config file so that all other settings are kept. Any failure
    ''' is silently ignored, and Cleanup runs in every case.
    ''' </summary>
    Private Sub UpdateShowStartupFlag(ByVal Opt As Boolean)
        Dim cfg As BradaVex.CR.CRConfigFile
        Try
            cfg = New BradaVex.CR.CRConfigFile
            cfg.ReadConfigfile()
            cfg.ConfigSettings.ShowStartup = Opt
            ' The in-memory flag is set before the write, so the running session uses the new
            ' choice even if the file write fails.
            ClientShowStartup = Opt
            cfg.WriteConfigFile()
        Catch

        Finally
            If Not cfg Is Nothing Then
                cfg.Cleanup()
                cfg = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shows the helper window as a non-modal MDI child. Its selection and open-job events route
    ''' back to HelperWindowClick and OpenDesignEventFunction.
    ''' </summary>
    Public Sub ShowHelperWindow()
        ' Disabling the timer first stops HelpWindowTimer_Tick from opening a second helper
        ' window.
        HelpWindowTimer.Enabled = False
        Dim hw As HelperWindow
        Try
            hw = New HelperWindow(ClientShowStartup)
            hw.MdiParent = Me
            hw.WindowState = FormWindowState.Normal
            hw.StartPosition = FormStartPosition.CenterParent
            AddHandler hw.HelperWindowSelection, AddressOf HelperWindowClick
            AddHandler hw.HelperWindowOpenJob, AddressOf OpenDesignEventFunction
            hw.Show()
        Catch

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Polls until sign-on reaches OK. While it has not, the timer stays enabled and the check
    ''' repeats on the next tick.
    ''' </summary>
    Private Sub HelpWindowTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpWindowTimer.Tick
        Try
            If m_SignOnState = SignonStates.OK Then
                HelpWindowTimer.Enabled = False
                'Show the helper window
                ViewHelperWindow()
            End If
        Catch
        Finally
            ' Repeats the disable in Finally so the timer stops even if ViewHelperWindow throws
            ' after sign-on succeeded.
            If m_SignOnState = SignonStates.OK Then HelpWindowTimer.Enabled = False
        End Try
    End Sub

#End Region

#Region " Metadata and Dictionary Code "
    ''' <summary>
    ''' Opens the metadata manager modally. It needs a connection and design access to at least one
    ''' application domain, as counted by Admin.NumAppDomainsWithDesignAccess.
    ''' </summary>
    Private Sub ShowMetaDataManager()
        Dim fChildForm As FSMetaData
        Dim fStrada As Admin
        Try
            If MyConnection Is Nothing Then
                MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information, "ValtaTec Integration Studio")
                Return
            End If
            fStrada = New Admin
            If fStrada.NumAppDomainsWithDesignAccess() = 0 Then
                MsgBox("You do not have Design access to any Application Domains", MsgBoxStyle.Information, "Security")
                Return
            End If
            fChildForm = New FSMetaData(MyConnection, ServerWaitTime, MyCurrentRoles, False)
            fChildForm.ShowDialog()
            ' The dialog is disposed explicitly, because ShowDialog does not dispose a form when
            ' it closes.
            fChildForm.Dispose()
        Catch ex As Exception
            MsgBox(ProcessException(ex, "ShowMetaDataManager"), MsgBoxStyle.Exclamation, "Unexpected Error")
        Finally
            fStrada = Nothing
            fChildForm = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick a sample XML file and opens it with OpenDocument.
    ''' </summary>
    Private Sub ImportSamples()
        Dim f As OpenFileDialog
        Try
            f = New OpenFileDialog
            Dim SamplesDirectory As String
            Dim sAppDirectory As String = System.AppDomain.CurrentDomain.BaseDirectory
            If sAppDirectory.Chars(sAppDirectory.Length - 1) <> "\" Then sAppDirectory &= "\"
            SamplesDirectory = sAppDirectory & "Samples\"
            ' A missing Samples folder only produces a notice; the dialog still opens, just
            ' without a preset start folder.
            If Not IO.Directory.Exists(SamplesDirectory) Then
                MsgBox("Unable to locate default Samples directory at" & vbCrLf & SamplesDirectory, MsgBoxStyle.Information, "Information")
            Else
                f.InitialDirectory = SamplesDirectory
            End If
            f.Filter = "XML Files (*.xml)|*.xml|All files (*.*)|*.*"
            f.FilterIndex = 1
            f.RestoreDirectory = False
            ' CheckFileExists makes the dialog itself reject names of files that do not exist, so
            ' OpenDocument only receives existing paths.
            f.CheckFileExists = True
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                OpenDocument(f.FileName)
            End If
        Catch ex As Exception
            ProcessException(ex, "ImportSamples")
        Finally
            f = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' A one-shot loader that builds the corlib methods object from MetaDataPath. Later ticks
    ''' replace the existing instance with a fresh one.
    ''' </summary>
    Private Sub metadataTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles metadataTimer.Tick
        Try
            ' Disabled first so a slow InitControl cannot be re-entered by another tick.
            metadataTimer.Enabled = False
            If corlib Is Nothing Then
                corlib = New VISEditor.PrideTec.CRCorLibMethods(MetaDataPath, True)
                AddHandler corlib.LoadMessage, AddressOf LoadMessageEvent
                corlib.InitControl(VISEditor.PrideTec.CRCorLibMethods.SyntaxLanguages.VB)
            Else
                Try
                    ' The old instance is detached before being dropped so that it can no longer
                    ' raise LoadMessage into this form; a failed detach is ignored.
                    RemoveHandler corlib.LoadMessage, AddressOf LoadMessageEvent
                Catch ex As Exception
                End Try
                corlib = Nothing
                ' Forces a collection so the discarded instance can be reclaimed before a new one
                ' is loaded.
                GC.Collect()
                corlib = New VISEditor.PrideTec.CRCorLibMethods(MetaDataPath, True)
                AddHandler corlib.LoadMessage, AddressOf LoadMessageEvent
                corlib.InitControl(VISEditor.PrideTec.CRCorLibMethods.SyntaxLanguages.VB)
            End If


        Catch ex As Exception
            MsgBox(ProcessException(ex, "metadataTimer"), MsgBoxStyle.Exclamation, "Unexpected Error")
        Finally
            metadataTimer.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Forwards corlib load progress to the status area. "Done" clears the status and then, when
    ''' connected, shows the server address.
    ''' </summary>
    Public Sub LoadMessageEvent(ByVal sender As Object, ByVal msg As String)
        Dim crlf As String = Chr(10)
        Try
            If msg = "Done" Then
                ServerStatusChanged("")
                If Not MyConnection Is Nothing Then
                    ServerStatusChanged("Connected to: " + ServerIPAddress)
                End If
            Else
                ServerStatusChanged(msg)
            End If
            ' DoEvents lets the status text repaint while the load is still running.
            Application.DoEvents()
        Catch ex As Exception
            ProcessException(ex, "MainForm:LoadMessageEvent")
        End Try
    End Sub
#End Region


#Region " Design Object Code "

    ''' <summary>
    ''' On minimize, the designer's property display is closed, but only when ValidateDesigner
    ''' accepts fDesigner; errors are ignored.
    ''' </summary>
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            If Me.WindowState = FormWindowState.Minimized Then
                If ValidateDesigner() Then
                    fDesigner.KillProperties()
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Asks the server to package a chosen job and saves the returned stream to a local .pkg file.
    ''' </summary>
    Private Sub PackageJob()
        Dim x As CRFilePackager.MIVEZOPackages.VISFilePackager
        Dim xFile As CRFilePackager.MIVEZOPackages.VISFilePackageTransport
        Dim fParent As Form
        Dim sJobName As String
        Dim pkgd As String
        Dim sServerPath As String
        Dim saveFileDialog As SaveFileDialog
        Dim f As ServerFileOpenSave
        saveFileDialog = New SaveFileDialog()
        Dim sel_domain As String
        Dim form As CRSendAndWaitForm = Nothing
        Dim msg As CRSimpleMessage
        Try
            If MyConnection Is Nothing Then
                MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information, "ValtaTec Integration Studio")
                Return
            End If

            ' Open mode lets the user pick an existing job; its path, application domain and
            ' design name become the request fields.
            f = New ServerFileOpenSave(MyConnection, MyCurrentRoles)
            f.DialogType = ServerFileOpenSave.ServerFileDialogTypes.Open
            f.HeaderText = "Packages all files for a selected Job into a single file for transport to another computer"
            f.ShowDialog()
            If f.Status Then
                sServerPath = f.SelectedPath
                sel_domain = f.SelectedAppDomain
                sJobName = f.SelectedDesignName

                form = New CRSendAndWaitForm(MyConnection, ServerWaitTime)
                form.WithMessage = True
                form.Message = "Packaging Job..."
                Dim message As CRProcessCommand
                message = New CRProcessCommand("FILEIO_PACKAGEJOB", CRProcessCommand.CRCommandState.REQUEST)
                ' The request carries the server path in the message body, the application domain
                ' in UDF1 and the job name in UDF2.
                msg = New CRSimpleMessage(sServerPath)
                msg.UDF1 = sel_domain
                msg.UDF2 = sJobName
                message.ObjectToProcess = msg
                form.SendObject = message
                form.SendOnShowDialog = True
                ' The wait form treats only a reply with this command name as the answer to the
                ' request.
                form.ExpectedReturnCommand = "PROCESSPACKAGEDFILE"
                form.ShowDialog()
                ' Resets the cursor after the wait dialog, which may have left it in a busy state.
                Me.Cursor = Cursors.Default
                ' A timeout, a missing reply or a reply of another type ends silently; only a null
                ' transport or a null stream is reported.
                If form.TimedOutFlag = False Then
                    If Not form.ReturnObject Is Nothing Then
                        If TypeOf form.ReturnObject Is CRProcessCommand Then
                            If TypeOf CType(form.ReturnObject, CRProcessCommand).ObjectToProcess Is CRFilePackager.MIVEZOPackages.VISFilePackageTransport Then
                                xFile = CType(CType(form.ReturnObject, CRProcessCommand).ObjectToProcess, CRFilePackager.MIVEZOPackages.VISFilePackageTransport)
                                If Not xFile Is Nothing Then
                                    If Not xFile.ms Is Nothing Then

                                        saveFileDialog.Filter = "PKG Files (*.pkg)|*.pkg|All files (*.*)|*.*"
                                        saveFileDialog.FilterIndex = 1
                                        saveFileDialog.RestoreDirectory = True
                                        ' Trims the job name before adding the extension, so
                                        ' "Orders " is offered as "Orders.pkg".
                                        saveFileDialog.FileName = sJobName.Trim() + ".pkg"

                                        If saveFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                            pkgd = saveFileDialog.FileName
                                            x = New CRFilePackager.MIVEZOPackages.VISFilePackager(pkgd)
                                            ' The packager writes the received memory stream to
                                            ' the file chosen in the save dialog.
                                            x.DumpMemoryStreamToFile(pkgd, xFile.ms)
                                            x = Nothing
                                        End If
                                    Else
                                        ProcessException(New System.Exception("Returned Package MemoryStream is null"), "Package Job")
                                    End If
                                Else
                                    ProcessException(New System.Exception("Returned Package Object is null"), "Package Job")
                                End If

                            End If
                        End If
                    End If
                End If
            End If
            Try
                ' Runs even when the dialog was cancelled, so a folder created in it still shows
                ' up in every open job control tree. Those trees are matched by the form Name
                ' "JobControlForm".
                If f.NewFolderClicked Then
                    For Each fParent In Me.MdiChildren
                        If fParent.Name = "JobControlForm" Then
                            CType(fParent, JobControlForm).RefreshTree()
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ProcessException(ex, "Package Job")
        Finally
            f = Nothing
            x = Nothing
            xFile = Nothing
            msg = Nothing
            fParent = Nothing
            saveFileDialog = Nothing
            ' Unhooks, resets and disposes the wait form. If any of these steps throws, the form
            ' reference is dropped instead.
            If Not form Is Nothing Then
                Try
                    form.UnHookEvents()
                    form.Reset(MyConnection, ServerWaitTime)
                    form.Dispose()
                Catch ex As Exception
                    form = Nothing
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uploads a local .pkg file to the server and shows the unpack result.
    ''' </summary>
    Private Sub LoadJobPackage()
        Dim filePackager As CRFilePackager.MIVEZOPackages.VISFilePackager
        Dim f As ServerFileOpenSave
        Dim sJobName As String
        Dim myStream As System.IO.MemoryStream
        Dim NewLine As String
        Dim openFileDialog As New OpenFileDialog()
        Dim sel_domain As String
        Dim form As CRSendAndWaitForm = Nothing
        Dim sJobPath As String
        Dim x As CRFilePackager.MIVEZOPackages.VISFilePackageTransport
        Dim msg As CRSimpleMessage
        Dim message As CRProcessCommand
        Dim sPackageJobName As String
        Try
            NewLine = Chr(13) + Chr(10)
            openFileDialog.Filter = "PKG Files (*.pkg)|*.pkg|All files (*.*)|*.*"
            openFileDialog.FilterIndex = 1
            openFileDialog.RestoreDirectory = True
            openFileDialog.CheckFileExists = True

            If openFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Reads the job name stored in the package before anything is sent; a Nothing
                ' result is mapped to "" so the comparison below stays simple.
                sJobName = GetPackageJobName(openFileDialog.FileName)
                If sJobName Is Nothing Then
                    sJobName = ""
                End If

                filePackager = New CRFilePackager.MIVEZOPackages.VISFilePackager(openFileDialog.FileName)
                'Trying to open up the file stream again
                myStream = filePackager.ReadFileIntoMemoryStream(openFileDialog.FileName)
                If Not myStream Is Nothing Then
                    f = New ServerFileOpenSave(MyConnection, MyCurrentRoles)
                    f.DialogType = ServerFileOpenSave.ServerFileDialogTypes.Save
                    f.HeaderText = "Select or enter a job name and location to save this package to"

                    If (sJobName <> "") Then
                        ' When the package names a job, that name is fixed in the save dialog, so
                        ' the job is unpacked under its packaged name; the user still picks the
                        ' path and domain.
                        f.SetDesignNameAndLockIt(sJobName)
                    End If
                    f.ShowDialog()
                    If f.Status Then
                        sJobPath = f.SelectedPath
                        sel_domain = f.SelectedAppDomain
                        sPackageJobName = f.SelectedDesignName

                        ' The transport carries both the package bytes and the chosen target path,
                        ' domain and job name in a single object.
                        x = New CRFilePackager.MIVEZOPackages.VISFilePackageTransport
                        x.ms = myStream
                        x.SelectedJobPath = sJobPath
                        x.SelectedAppDomain = sel_domain
                        x.SelectedJobName = sPackageJobName

                        form = New CRSendAndWaitForm(MyConnection, ServerWaitTime)

                        form.WithMessage = True
                        form.Message = "Unpacking Job to " + sPackageJobName + "..."

                        message = New CRProcessCommand("FILEIO_UNPACKAGEJOB", CRProcessCommand.CRCommandState.REQUEST)
                        message.ObjectToProcess = x
                        form.SendObject = message
                        form.SendOnShowDialog = True
                        ' The request is FILEIO_UNPACKAGEJOB, and only a PROCESSUNPACKAGEDFILE
                        ' reply is accepted as its answer.
                        form.ExpectedReturnCommand = "PROCESSUNPACKAGEDFILE"
                        form.ShowDialog()
                        Me.Cursor = Cursors.Default
                        'Check response to see if it was sucessful
                        If form.TimedOutFlag = False Then
                            If Not form.ReturnObject Is Nothing Then
                                If TypeOf form.ReturnObject Is CRProcessCommand Then
                                    If TypeOf CType(form.ReturnObject, CRProcessCommand).ObjectToProcess Is CRSimpleMessage Then
                                        msg = CType(CType(form.ReturnObject, CRProcessCommand).ObjectToProcess, CRSimpleMessage)
                                        If Not msg Is Nothing Then
                                            ' "OK" shows success. "ERROR" shows UDF1, or a generic
                                            ' message when UDF1 is Nothing or blank. Any other
                                            ' text is itself reported as the error.
                                            If msg.Message = "OK" Then
                                                MsgBox("Job has been sucessfully unpacked", MsgBoxStyle.Information, "Information")
                                            ElseIf msg.Message = "ERROR" Then
                                                If Not msg.UDF1 Is Nothing AndAlso msg.UDF1.Trim() <> "" Then
                                                    MsgBox(ProcessException(New System.Exception(msg.UDF1), "Unpacking Job"), MsgBoxStyle.Exclamation, "Error")
                                                Else
                                                    MsgBox(ProcessException(New System.Exception("Undefined Error occured during unpacking"), "Unpacking Job"), MsgBoxStyle.Exclamation, "Error")
                                                End If
                                            Else
                                                MsgBox(ProcessException(New System.Exception(msg.Message), "Unpacking Job"), MsgBoxStyle.Exclamation, "Error")
                                            End If
                                        End If
                                    Else
                                        ' Reached whenever the reply's payload is not a
                                        ' CRSimpleMessage, including when it is Nothing, because
                                        ' TypeOf on Nothing is False.
                                        ProcessException(New System.Exception("Returned server message object is null"), "Unpacking Job")
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ProcessException(ex, "Package Job")
        Finally
            f = Nothing
            filePackager = Nothing
            x = Nothing
            msg = Nothing
            If Not form Is Nothing Then
                Try
                    form.UnHookEvents()
                    form.Reset(MyConnection, ServerWaitTime)
                    form.Dispose()
                Catch ex As Exception
                    form = Nothing
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens the package, reads its piece collection and returns the job name of the JOBNODE piece.
    ''' </summary>
    Private Function GetPackageJobName(ByVal PackageFileName As String) As String
        Dim filePackager As CRFilePackager.MIVEZOPackages.VISFilePackager
        Dim x As CRFilePackager.MIVEZOPackages.VISFilePiece
        Dim HasFoundServerJob As Boolean
        Dim ServerJobName As String
        Try
            filePackager = New CRFilePackager.MIVEZOPackages.VISFilePackager(PackageFileName)
            filePackager.ReadCollection()
            HasFoundServerJob = False
            ServerJobName = ""
            ' Every piece is scanned, so with several JOBNODE pieces the last one wins; with none
            ' the result is "".
            For Each x In filePackager.FileCollection
                If x.PieceType = CRFilePackager.MIVEZOPackages.VISFilePiece.FilePieceTypes.JOBNODE Then
                    ServerJobName = x.JobName
                    HasFoundServerJob = True
                End If
            Next
        Catch ex As Exception
            ProcessException(ex, "GetPackageJobName")
        Finally
            filePackager = Nothing
            x = Nothing
        End Try
        ' If the packager throws before ServerJobName is set to "", the result is Nothing, which
        ' LoadJobPackage then maps to an empty name.
        Return ServerJobName
    End Function
#End Region





    ''' <summary>
    ''' Only XFormDoc children become the current designer; activating any other MDI child leaves
    ''' the current designer unchanged.
    ''' </summary>
    Private Sub MainForm_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        If Not Me.ActiveMdiChild Is Nothing Then
            If TypeOf Me.ActiveMdiChild Is XFormDoc Then
                SetCurrentDesigner(CType(Me.ActiveMdiChild, XFormDoc))
            End If
        End If
    End Sub

    Private Sub StartupLogonTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartupLogonTimer.Tick
        ' The startup logon runs once. The timer is disabled before and after ReConnect(True), and
        ' any exception from it is reported.
        StartupLogonTimer.Enabled = False
        Try
            ReConnect(True)
        Catch ex As Exception
            MsgBox(ProcessException(ex, "StartupLogonTimer"), MsgBoxStyle.Exclamation, "Unexpected Error")
        Finally
            StartupLogonTimer.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when attached with AddHandler; like the list-bar
    ''' group handler below, it passes its sender to SetupToolbarActivation.
    ''' </summary>
    Private Sub fDesigner_Activated(ByVal sender As Object)
        SetupToolbarActivation(sender)
    End Sub

    Private Sub UltraListBar1_GroupSelected(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListBar.GroupEventArgs) Handles UltraListBar1.GroupSelected
        SetupToolbarActivation(sender)
    End Sub
End Class
#End Region
