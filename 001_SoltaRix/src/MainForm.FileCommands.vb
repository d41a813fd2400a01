' Implements the main window's file commands against a remote design server and the local disk.
' Saving serializes the active designer's document to a memory stream and wraps it in a
' RemoteDesignObject with its path, app domain, name and job type. It then sends that object as a
' FILEIO_PROCESSSAVEDESIGN command; opening sends FILEIO_PROCESSOPENDESIGN carrying only the path.
' The asynchronous paths share the m_SendAndWait field: the request method creates it and hooks
' its events, and ProcessSaveDesign or ProcessOpenDesign unhooks and clears it, so a second
' request started before a reply replaces the field. SaveDesignAndWait instead blocks on a modal
' wait form and clears the dirty flag only on an OK reply, which mnuFileClose relies on. Export
' and import work on local XML files and need no server connection.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data.OleDb
Imports PelreTo
Imports PelreTo.Compression
Imports PelreTo.PririRia
Imports CRFs.CRFileSystem
Imports XDoc.AldaZo.XDocument
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.Xml
Imports XDoc.AldaZo
Imports CREvaluator
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win
Imports System.Resources
Imports VIS.VISUtils

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sends the active design to the server without waiting; the reply is handled later by
    ''' ProcessSaveDesign. For a Save As of an already named design it also tells the server which
    ''' design the copy came from.
    ''' </summary>
    Private Sub SaveDesign(ByVal sType As SaveType)
        Dim mru As VISMRUList = Nothing
        Dim oServer As XDoc.AldaZo.ServerFileOpenSave
        Dim XMLPath As String, appdomain As String, designname As String
        ' These stay blank unless a named design is being saved under a new location; the check
        ' before building the command relies on that.
        Dim SaveAsJobPath As String = ""
        Dim SaveAsDesignName As String = ""
        Dim SaveAsAppDomain As String = ""
        Dim oForm As Form
        Dim oCommand As CRProcessCommand

        Dim msStream As MemoryStream
        Dim oRDO As RemoteDesignObject
        Dim sJobType As String = "Job"

        ' Without a connection nothing is built or shown, not even the save dialog.
        If MyConnection Is Nothing Then
            MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ValtaTec Integration Studio")
            Exit Sub
        End If
        Try

            'strip off the job
            oServer = New XDoc.AldaZo.ServerFileOpenSave(MyConnection, MyCurrentRoles)

            'se if we need to call the save dialog
            If ValidateDesigner() Then

                Try

                    ' Activating the designer, scrolling it to the origin and pumping pending
                    ' messages happens before the document is read and serialized; any failure
                    ' here is ignored so the save still proceeds.
                    fDesigner.Activate()
                    fDesigner.ScrollToZeroZero()
                    Application.DoEvents()

                Catch ex As Exception

                End Try


                If Not fDesigner Is Nothing Then

                    XMLPath = fDesigner.xDoc.Filename
                    appdomain = fDesigner.xDoc.AppDomain
                    designname = fDesigner.xDoc.DesignName
                    If fDesigner.xDoc.JobType = XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
                        sJobType = "Batch"
                    Else
                        sJobType = "Job"
                    End If
                End If

                ' The server dialog is needed when there is no usable target: an untitled or
                ' unnamed design, a blank app domain, or an explicit Save As. For example, a
                ' design named "Orders" with a blank app domain saved with Save still opens the
                ' dialog.
                If designname = "Untitled" Or appdomain = "" Or _
                                           designname = "" Or sType = SaveType.SaveAs Then

                    ' Only a Save As of a design that already has a real name records its current
                    ' path, name and domain, so the server can be told the source of the copy; an
                    ' untitled design has no source to report.
                    If designname <> "Untitled" And designname <> "" And _
                                           sType = SaveType.SaveAs Then

                        SaveAsJobPath = fDesigner.xDoc.Filename
                        SaveAsDesignName = fDesigner.xDoc.DesignName
                        SaveAsAppDomain = fDesigner.xDoc.AppDomain
                    End If
                    oServer.DialogType = ServerFileOpenSave.ServerFileDialogTypes.Save
                    oServer.ShowDialog()
                    ' Status False means the dialog was cancelled, so the method leaves with
                    ' nothing sent and the dirty flag unchanged.
                    If oServer.Status Then
                        XMLPath = oServer.SelectedPath
                        appdomain = oServer.SelectedAppDomain
                        designname = oServer.SelectedDesignName
                    Else
                        'user hit cancel
                        Exit Sub
                    End If
                End If

                Try
                    ' Creating a folder in the server dialog changes the server tree, so every
                    ' open JobControlForm is refreshed; failures here are swallowed because they
                    ' must not block the save.
                    If oServer.NewFolderClicked Then
                        For Each oForm In Me.MdiChildren
                            If oForm.Name = "JobControlForm" Then
                                'we stil have a job control form so need to reload
                                'else we will see the little directory to the far left of all the
                                'files we are opening..


                                'rebuild the tree
                                CType(oForm, JobControlForm).RefreshTree()
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try


                ' A Nothing stream means serialization produced nothing, and then no command is
                ' sent and the design stays marked as changed.
                msStream = SaveDocumentToMemoryStream(XMLPath, appdomain, designname)

                If Not IsNothing(msStream) Then

                    Cursor = Cursors.WaitCursor


                    ' The single shared m_SendAndWait field carries this request;
                    ' ProcessSaveDesign later removes these same handlers and sets the field to
                    ' Nothing.
                    m_SendAndWait = New CRSendAndWait(MyConnection, ServerWaitTime)

                    AddHandler m_SendAndWait.ServerResponse, AddressOf MyConnection_DataReceived
                    AddHandler m_SendAndWait.ServerTimeout, AddressOf MyConnection_TimedOut

                    oRDO = New PelreTo.PririRia.RemoteDesignObject
                    oRDO.FilePath = XMLPath
                    oRDO.AppDomainName = appdomain
                    oRDO.JobName = designname
                    oRDO.MemStream = msStream
                    oRDO.JobType = sJobType

                    ' The recent-files entry is pushed before the server has answered, and in its
                    ' own Try so a broken list cannot stop the save; Cleanup runs in Finally
                    ' whether or not Push failed.
                    Try
                        'our MRU list
                        mru = New VISMRUList(ServerIPAddress)
                        mru.Push(ServerIPAddress, designname, XMLPath)
                    Catch ex As Exception

                    Finally
                        If Not mru Is Nothing Then
                            mru.Cleanup()
                        End If
                        mru = Nothing
                    End Try

                    ' The SaveAs fields are filled only when an existing named design is being
                    ' copied; for a first save of an untitled design, or a plain Save, they are
                    ' left unset.
                    If SaveAsJobPath.Trim() <> "" Then
                        If sType = SaveType.SaveAs Then
                            oRDO.SaveAsFromJobPath = SaveAsJobPath
                            oRDO.SaveAsFromDesignName = SaveAsDesignName
                            oRDO.SaveAsFromAppDomain = SaveAsAppDomain
                            oRDO.SaveAsFlag = True
                        Else
                            oRDO.SaveAsFlag = False
                        End If
                    End If

                    ' Send returns without waiting; the server's answer arrives through the hooked
                    ' ServerResponse event.
                    oCommand = New CRProcessCommand("FILEIO_PROCESSSAVEDESIGN", CRProcessCommand.CRCommandState.Download)
                    oCommand.ObjectToProcess = oRDO
                    m_SendAndWait.Send(oCommand)

                    ' The dirty flag is cleared as soon as the command is sent, before any reply;
                    ' SaveDesignAndWait differs here by clearing it only after an OK.
                    fDesigner.xDoc.DocumentChanged = False


                End If
                oServer = Nothing

                oRDO = Nothing
                msStream = Nothing
            Else
                ' Reached when ValidateDesigner fails, so nothing is saved.
                MsgBox("Select a design to save...", MsgBoxStyle.OkOnly, "Please...")
            End If
        Catch ex As Exception
            ProcessException(ex, "SaveDesign")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the server's answer to an asynchronous save: any message other than "OK" is shown as
    ''' a warning, then the shared m_SendAndWait is reset, unhooked and released.
    ''' </summary>
    Private Sub ProcessSaveDesign(ByVal obj As Object)
        Dim sMessage As CRSimpleMessage
        Try
            ' Exit Sub inside the Try still runs the Finally block, so the helper window is
            ' refreshed even with no connection, while the cursor is left as it was.
            If MyConnection Is Nothing Then Exit Sub
            Cursor = Cursors.Default

            ' A reply that is not a CRSimpleMessage makes this cast throw; ProcessException
            ' reports it and m_SendAndWait stays hooked, but the Finally refresh still runs.
            sMessage = CType(obj, CRSimpleMessage)
            If sMessage.Message <> "OK" Then
                MsgBox(sMessage.Message, MsgBoxStyle.OkOnly, "Warning")
            End If

            ' Reset and UnHookEvents come before RemoveHandler and releasing the field, so the
            ' object is torn down while this form's handlers are still attached.
            m_SendAndWait.Reset(MyConnection, ServerWaitTime)
            m_SendAndWait.UnHookEvents()

            RemoveHandler m_SendAndWait.ServerResponse, AddressOf MyConnection_DataReceived
            RemoveHandler m_SendAndWait.ServerTimeout, AddressOf MyConnection_TimedOut

            m_SendAndWait = Nothing

        Catch ex As Exception
            ProcessException(ex, "ProcessSaveDesign")
        Finally
            Try
                ' Refreshing the recent-files list here picks up the entry SaveDesign pushed;
                ' errors from it are swallowed so they cannot mask the save result.
                UpdateHelperWindow()
            Catch ex As Exception

            End Try

        End Try
    End Sub


    ''' <summary>
    ''' Only the first HelperWindow among the MDI children is rebuilt; if none is open, nothing
    ''' happens.
    ''' </summary>
    Private Sub UpdateHelperWindow()
        Dim oForm As Form

        ' at this point, we need to sync with the helper window
        For Each oForm In Me.MdiChildren
            If TypeOf oForm Is HelperWindow Then
                CType(oForm, HelperWindow).RebuildMRUList()
                Exit For
            End If
        Next oForm

    End Sub



    ''' <summary>
    ''' Saves the active design and blocks until the server answers or the wait times out. The dirty
    ''' flag is cleared only on an "OK" reply, which lets mnuFileClose tell whether the save worked.
    ''' Unlike SaveDesign it pushes no recent-files entry and sends no Save As source fields.
    ''' </summary>
    Private Sub SaveDesignAndWait(ByVal sType As SaveType)
        Dim oServer As XDoc.AldaZo.ServerFileOpenSave
        Dim XMLPath As String, appdomain As String, designname As String
        Dim oForm As Form
        Dim oCommand As CRProcessCommand

        Dim msStream As MemoryStream
        Dim oRDO As RemoteDesignObject
        Dim sJobType As String = "Job"

        Dim oSaveSendAndWaitForm As CRSendAndWaitForm
        Dim bSaved As Boolean = False

        ' Without a connection nothing is built or shown, not even the save dialog.
        If MyConnection Is Nothing Then
            MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ValtaTec Integration Studio")
            Exit Sub
        End If

        Try

            'strip off the job
            oServer = New XDoc.AldaZo.ServerFileOpenSave(MyConnection, MyCurrentRoles)

            'se if we need to call the save dialog
            If ValidateDesigner() Then

                If Not fDesigner Is Nothing Then


                    ' Activating and scrolling the designer and pumping messages happens before
                    ' its document is read, and any failure is ignored.
                    Try

                        fDesigner.Activate()
                        fDesigner.ScrollToZeroZero()
                        Application.DoEvents()

                    Catch ex As Exception

                    End Try
                    XMLPath = fDesigner.xDoc.Filename
                    appdomain = fDesigner.xDoc.AppDomain
                    designname = fDesigner.xDoc.DesignName
                    If fDesigner.xDoc.JobType = XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
                        sJobType = "Batch"
                    Else
                        sJobType = "Job"
                    End If
                End If

                ' Same rule as SaveDesign: an untitled or unnamed design, a blank app domain, or
                ' Save As sends the user to the server dialog.
                If designname = "Untitled" Or appdomain = "" Or _
                                           designname = "" Or sType = SaveType.SaveAs Then

                    oServer.DialogType = ServerFileOpenSave.ServerFileDialogTypes.Save
                    oServer.ShowDialog()
                    ' A cancelled dialog ends the method with nothing sent and the dirty flag
                    ' still set, so a close waiting on this save keeps the design open.
                    If oServer.Status Then
                        XMLPath = oServer.SelectedPath
                        appdomain = oServer.SelectedAppDomain
                        designname = oServer.SelectedDesignName
                    Else
                        'user hit cancel
                        Exit Sub
                    End If
                End If
                Try
                    ' A folder created in the dialog changes the server tree, so every open
                    ' JobControlForm is rebuilt; errors are ignored.
                    If oServer.NewFolderClicked Then
                        For Each oForm In Me.MdiChildren
                            If oForm.Name = "JobControlForm" Then
                                'we stil have a job control form so need to reload
                                'else we will see the little directory to the far left of all the
                                'files we are opening..


                                'rebuild the tree
                                CType(oForm, JobControlForm).RefreshTree()
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try

                ' A Nothing stream skips the send, leaving bSaved False and the design marked as
                ' changed.
                msStream = SaveDocumentToMemoryStream(XMLPath, appdomain, designname)

                If Not IsNothing(msStream) Then

                    Cursor = Cursors.WaitCursor


                    ' A modal wait form is used here instead of the shared m_SendAndWait field, so
                    ' this save does not touch the asynchronous request state.
                    oSaveSendAndWaitForm = New CRSendAndWaitForm(MyConnection, ServerWaitTime)


                    oRDO = New PelreTo.PririRia.RemoteDesignObject
                    oRDO.FilePath = XMLPath
                    oRDO.AppDomainName = appdomain
                    oRDO.JobName = designname
                    oRDO.MemStream = msStream
                    oRDO.JobType = sJobType

                    oCommand = New CRProcessCommand("FILEIO_PROCESSSAVEDESIGN", CRProcessCommand.CRCommandState.Download)
                    oCommand.ObjectToProcess = oRDO

                    oSaveSendAndWaitForm.SendObject = oCommand
                    ' With SendOnShowDialog set, the form sends the command itself when shown, and
                    ' ShowDialog returns only after a reply matching ExpectedReturnCommand arrives
                    ' or the wait times out.
                    oSaveSendAndWaitForm.SendOnShowDialog = True
                    oSaveSendAndWaitForm.ExpectedReturnCommand = "PROCESSSAVEDESIGN"

                    oSaveSendAndWaitForm.ShowDialog()
                    ' bSaved becomes True only on the path where there is no timeout, a
                    ' non-Nothing reply, a CRSimpleMessage type and the text "OK"; a timeout or
                    ' any other reply type leaves the design dirty without a message.
                    If Not oSaveSendAndWaitForm.TimedOutFlag Then
                        If Not oSaveSendAndWaitForm.ReturnObject Is Nothing Then
                            If TypeOf (oSaveSendAndWaitForm.ReturnObject) Is CRSimpleMessage Then
                                Dim sMessage As CRSimpleMessage
                                sMessage = CType(oSaveSendAndWaitForm.ReturnObject, CRSimpleMessage)


                                If sMessage.Message <> "OK" Then
                                    MsgBox(sMessage.Message, MsgBoxStyle.OkOnly, "Warning")
                                Else
                                    bSaved = True
                                End If
                            End If
                        End If
                    End If


                    ' The wait form is reset, unhooked and disposed after every send, whether or
                    ' not the save succeeded.
                    oSaveSendAndWaitForm.Reset(MyConnection, ServerWaitTime)
                    oSaveSendAndWaitForm.UnHookEvents()
                    oSaveSendAndWaitForm.Dispose()
                    ' clear any reference
                    oSaveSendAndWaitForm = Nothing

                    ' The dirty flag is cleared only when the server replied OK.
                    If bSaved Then
                        fDesigner.xDoc.DocumentChanged = False
                    End If


                End If
                oServer = Nothing

                oRDO = Nothing
                msStream = Nothing
            Else
                MsgBox("Select a design to save...", MsgBoxStyle.OkOnly, "Please...")
            End If
        Catch ex As Exception
            ProcessException(ex, "SaveDesignAndWait")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the server's reply to a compiled-job upload: "OK" returns silently, a compile result
    ''' is left to its own wait window, and anything else is reported. Exit Sub still passes through
    ''' Finally, so the cursor is always restored.
    ''' </summary>
    Private Sub ProcessUploadCompiledJob(ByVal obj As Object)
        Cursor = Cursors.Default
        Try
            If Not obj Is Nothing Then
                If TypeOf obj Is CRSimpleMessage Then
                    Dim sMessage As CRSimpleMessage
                    sMessage = CType(obj, CRSimpleMessage)
                    If sMessage.Message = "OK" Then
                        'all went well, so just return...
                        Exit Sub
                    End If

                    MsgBox(sMessage.Message, MsgBoxStyle.OkOnly, "Warning")
                ElseIf TypeOf obj Is CompilationReturnObject Then
                    ' The compile's result: CompileCode's wait window takes it and shows it
                Else
                    ' Any reply type other than a message or a compile result is shown with its
                    ' runtime type name.
                    MsgBox("Expected return: CRSimpleMessage, returned: " + obj.GetType.ToString(), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error")
                End If
            Else
                MsgBox("Expected return: CRSimpleMessage, returned: Nothing", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error")
            End If
        Catch ex As Exception
            ' Exceptions are shown as a text produced by StreamHelper.ParseException rather than
            ' through ProcessException.
            MsgBox(PelreTo.PririRia.StreamHelper.ParseException(ex), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Closes every MDI child, stores the last server address, port and user name, disconnects, and
    ''' then ends the process. The End in Finally runs even if closing, saving settings or
    ''' disconnecting throws, and such errors are silently dropped.
    ''' </summary>
    Private Sub FileExit()

        Try
            Dim oForm As Form
            For Each oForm In Me.MdiChildren
                oForm.Close()
            Next


            ' Declaring the writer As Object, with Option Strict Off, makes the indexed
            ' assignments and SaveFile late-bound calls resolved at run time.
            Dim oWriter As Object = New AppSettingsWriter()
            oWriter("LastServerAddress") = ServerIPAddress
            oWriter("LastPort") = ServerPort
            oWriter("LastUserSignedOn") = CurrentUsername
            oWriter.SaveFile()

            If Not MyConnection Is Nothing Then
                MyConnection.Disconnect()
                MyConnection = Nothing
            End If
        Catch ex As Exception

        Finally
            End
        End Try

    End Sub
    ''' <summary>
    ''' Writes the active design to a local XML file chosen by the user; the server and connection
    ''' are not involved.
    ''' </summary>
    Private Sub FileExport()

        Dim TmpDialog As SaveFileDialog

        TmpDialog = New SaveFileDialog()

        Try
            'Update the design to preserve current changes
            'Check that a design is open and prompt if not
            If ValidateDesigner() Then

                If Not fDesigner Is Nothing Then
                    ' The designer is activated and scrolled before saving so the export holds the
                    ' current state; any failure is ignored.
                    Try
                        fDesigner.Activate()
                        fDesigner.ScrollToZeroZero()
                        System.Windows.Forms.Application.DoEvents()

                    Catch ex As Exception

                    End Try

                    TmpDialog.Filter = _
                        "XML Files (*.xml)|*.xml|" & _
                        "All files (*.*)|*.*"
                    TmpDialog.FilterIndex = 1
                    TmpDialog.RestoreDirectory = True
                    ' Cancelling the dialog writes nothing.
                    If TmpDialog.ShowDialog() = DialogResult.OK Then
                        SaveDocument(TmpDialog.FileName)
                    End If


                End If
            Else
                MsgBox("Select a job to export...", MsgBoxStyle.OkOnly, "Please...")
            End If
        Catch ex As Exception

            ProcessException(ex, "FileExport")
        End Try

    End Sub

    ''' <summary>
    ''' Loads a design from a local XML file; CheckFileExists makes the dialog reject names that do
    ''' not exist, so OpenDocument is called only with an existing file.
    ''' </summary>
    Private Sub FileImport()

        Dim TmpDialog As OpenFileDialog
        TmpDialog = New OpenFileDialog()
        Try
            TmpDialog.Filter = _
                "XML Files (*.xml)|*.xml|" & _
                "All files (*.*)|*.*"
            TmpDialog.FilterIndex = 1
            TmpDialog.RestoreDirectory = True
            TmpDialog.CheckFileExists = True
            If TmpDialog.ShowDialog() = DialogResult.OK Then
                OpenDocument(TmpDialog.FileName)
            End If

        Catch ex As Exception
            ProcessException(ex, "FileImport")
        End Try
    End Sub

    ''' <summary>
    ''' Event adapter: the design name is ignored and only the path is passed on.
    ''' </summary>
    Private Sub OpenDesignEventFunction(ByVal JobDesignName As String, ByVal JobDesignPath As String)
        OpenDesign(JobDesignPath)
    End Sub

    ''' <summary>
    ''' Opens a server design, either from the given path or from a path the user picks. If a
    ''' designer already shows that file it is only activated; otherwise an open request is sent and
    ''' ProcessOpenDesign loads the reply.
    ''' </summary>
    Private Sub OpenDesign(ByVal DesignPath As String)


        If MyConnection Is Nothing Then
            MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ValtaTec Integration Studio")
            Exit Sub
        End If
        Dim oCommand As CRProcessCommand
        Dim oForm As Form

        Dim oFileDialog As XDoc.AldaZo.ServerFileOpenSave

        Try
            Dim isLoaded As Boolean
            Dim oRDO As RemoteDesignObject
            Dim sMemPath As String

            oFileDialog = New XDoc.AldaZo.ServerFileOpenSave(MyConnection, MyCurrentRoles)
            isLoaded = False

            oFileDialog.DialogType = XDoc.AldaZo.ServerFileOpenSave.ServerFileDialogTypes.Open
            ' A Nothing path is treated like a blank one, which makes the user choose from the
            ' dialog.
            If DesignPath Is Nothing Then
                DesignPath = ""
            End If

            ' A non-blank path skips the dialog by setting Status and SelectedPath directly, so
            ' the later code cannot tell it apart from a user choice.
            If DesignPath.Trim() <> "" Then
                oFileDialog.Status = True
                oFileDialog.SelectedPath = DesignPath
            Else
                oFileDialog.ShowDialog()
            End If

            If oFileDialog.Status Then

                sMemPath = oFileDialog.SelectedPath

                For Each oForm In Me.MdiChildren
                    If TypeOf (oForm) Is XFormDoc Then
                        ' The match ignores case, for example "/Jobs/A.xml" matches "/JOBS/a.xml";
                        ' the loop does not stop at the first match, so if several forms match,
                        ' the last one is activated.
                        If CType(oForm, XFormDoc).xDoc.Filename.ToUpper = sMemPath.ToUpper Then
                            oForm.Activate()
                            isLoaded = True
                        End If
                    End If
                Next oForm

                ' document not loaded yet...
                If Not isLoaded Then
                    'create a new response object
                    oRDO = New PelreTo.PririRia.RemoteDesignObject
                    ' The request carries only the path; a MemStream of Nothing leaves the content
                    ' to be returned by the server in the reply object.
                    oRDO.FilePath = sMemPath
                    oRDO.MemStream = Nothing

                    'assign a new connection object
                    m_SendAndWait = New CRSendAndWait(MyConnection, ServerWaitTime)

                    AddHandler m_SendAndWait.ServerResponse, AddressOf MyConnection_DataReceived
                    AddHandler m_SendAndWait.ServerTimeout, AddressOf MyConnection_TimedOut
                    ' Send returns at once; the reply reaches ProcessOpenDesign, which removes
                    ' these handlers and clears m_SendAndWait.
                    oCommand = New CRProcessCommand("FILEIO_PROCESSOPENDESIGN", CRProcessCommand.CRCommandState.Download)
                    oCommand.ObjectToProcess = oRDO
                    m_SendAndWait.Send(oCommand)

                    'end if not open


                    Cursor = Cursors.WaitCursor


                End If


                'end if a file was selected
            End If


            Try
                ' The folder check runs even when the dialog was cancelled, since a folder may
                ' have been created before cancelling; failures in the refresh are ignored.
                If oFileDialog.NewFolderClicked Then
                    For Each oForm In Me.MdiChildren
                        If oForm.Name = "JobControlForm" Then
                            'we stil have a job control form so need to reload
                            'else we will see the little directory to the far left of all the
                            'files we are opening..


                            'rebuild the tree
                            CType(oForm, JobControlForm).RefreshTree()
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ProcessException(ex, "Open Job")
        Finally
            ' The dialog reference is dropped in Finally on every path, including errors.
            oFileDialog = Nothing
        End Try


    End Sub


    ''' <summary>
    ''' Same as the open path of OpenDesign, but for a path supplied by an event, with no dialog and
    ''' no folder refresh.
    ''' </summary>
    Private Sub OpenDesignFromEvent(ByVal JobXMLPath As String)


        If MyConnection Is Nothing Then
            MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "ValtaTec Integration Studio")
            Exit Sub
        End If
        Dim oCommand As CRProcessCommand
        Dim oForm As Form

        Try
            Dim isLoaded As Boolean
            Dim oRDO As RemoteDesignObject
            Dim sMemPath As String

            isLoaded = False

            sMemPath = JobXMLPath

            For Each oForm In Me.MdiChildren
                If TypeOf (oForm) Is XFormDoc Then
                    ' If the file is already open in a designer it is activated instead, and no
                    ' server request is made; the comparison ignores case.
                    If CType(oForm, XFormDoc).xDoc.Filename.ToUpper = sMemPath.ToUpper Then
                        oForm.Activate()
                        isLoaded = True
                    End If
                End If
            Next oForm

            ' document not loaded yet...
            If Not isLoaded Then
                'create a new response object
                oRDO = New PelreTo.PririRia.RemoteDesignObject
                ' Only the path is sent; the design content comes back in the server's reply.
                oRDO.FilePath = sMemPath
                oRDO.MemStream = Nothing

                'assign a new connection object
                m_SendAndWait = New CRSendAndWait(MyConnection, ServerWaitTime)

                AddHandler m_SendAndWait.ServerResponse, AddressOf MyConnection_DataReceived
                AddHandler m_SendAndWait.ServerTimeout, AddressOf MyConnection_TimedOut
                oCommand = New CRProcessCommand("FILEIO_PROCESSOPENDESIGN", CRProcessCommand.CRCommandState.Download)
                oCommand.ObjectToProcess = oRDO
                m_SendAndWait.Send(oCommand)


                'end if not open
                Cursor = Cursors.WaitCursor
            End If


        Catch ex As Exception
            ProcessException(ex, "Open Job")
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Handles the server's reply to an open request. A reply with a stream is loaded into a
    ''' designer and marked unchanged. The shared request state is released in both cases.
    ''' </summary>
    Private Sub ProcessOpenDesign(ByVal obj As Object)
        Try
            Cursor = Cursors.Default

            Dim oRDO As RemoteDesignObject

            ' This cast throws for any reply that is not a RemoteDesignObject; ProcessException
            ' then reports it and the handlers stay attached.
            oRDO = CType(obj, RemoteDesignObject)

            ' A reply without a stream opens nothing.
            If Not IsNothing(oRDO.MemStream) Then
                OpenDocumentFromMemoryStream(oRDO.FilePath, oRDO.MemStream)
            End If

            RemoveHandler m_SendAndWait.ServerResponse, AddressOf MyConnection_DataReceived
            RemoveHandler m_SendAndWait.ServerTimeout, AddressOf MyConnection_TimedOut
            m_SendAndWait = Nothing

            'reset the dirty state
            If Not IsNothing(oRDO.MemStream) Then
                ' Clearing the flag after loading makes a design just opened from the server start
                ' out unmodified, so closing it right away does not prompt to save.
                fDesigner.xDoc.DocumentChanged = False
            End If


            'ensure that the designer can handle multiple AppDomains
            fDesigner.xDoc.CurrentAppDomains = Globals.AppDomains
        Catch ex As Exception
            ProcessException(ex, "ProcessOpenDesign")
        End Try


    End Sub

    ''' <summary>
    ''' Asks about saving only when the design has changed; No discards the changes. Yes waits for
    ''' the server reply, and the design stays open if it is still unsaved.
    ''' </summary>
    Private Sub mnuFileClose()
        ' KillDesigner is reached when the design had no changes, when the user answered No, or
        ' when SaveDesignAndWait got an OK.
        Try
            If ValidateDesigner() Then

                ' The casts assume ActiveMdiChild is an XFormDoc whenever ValidateDesigner
                ' succeeds; otherwise the cast throws and ProcessException reports it.
                If CType(ActiveMdiChild, XFormDoc).xDoc.DocumentChanged Then
                    If MsgBox("Save Changes to " + CType(ActiveMdiChild, XFormDoc).xDoc.DesignName + "?", MsgBoxStyle.YesNo, "Save Changes?") = MsgBoxResult.Yes Then
                        SaveDesignAndWait(SaveType.Save)
                        ' A dirty flag still set after the wait means the save was cancelled,
                        ' timed out or refused, so the method stops without closing.
                        If CType(ActiveMdiChild, XFormDoc).xDoc.DocumentChanged Then Exit Sub
                    End If
                End If
                KillDesigner()
            Else
                'it is not an XForm
                ActiveMdiChild.Close()
            End If
        Catch ex As Exception
            ProcessException(ex, "mnuFileClose")
        End Try

    End Sub

    ''' <summary>
    ''' Errors from ShowProperties are reported under the name "mnuPropertiesClick" instead of
    ''' escaping the click handler.
    ''' </summary>
    Private Sub mnuProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ShowProperties()
        Catch ex As Exception
            ProcessException(ex, "mnuPropertiesClick")
        End Try
    End Sub

    ''' <summary>
    ''' Formats the current date and time with the named "Long Date" and "Long Time" formats, which
    ''' follow the current culture; any error is swallowed so a timer tick never raises.
    ''' </summary>
    Private Sub TimeTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeTimer.Tick
        Try
            'set the time display in the status bar
            sbTime.Text = Format(Now, "Long Date") & " " & Format(Now, "Long Time")
        Catch ex As Exception

        End Try
    End Sub
End Class
