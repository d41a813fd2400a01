#Region "Imports"
Imports System
Imports System.IO
Imports System.Xml
Imports XDoc.AldaZo
Imports LanraTor.LanraTor
Imports CRScheduler.CRScheduler
Imports System.ComponentModel
Imports System.Runtime.Remoting
Imports VIS.VISComponent
Imports System.Threading
Imports System.Drawing.Printing
Imports CREvaluator.CREvaluationCode
Imports ValviNor.ValviNor
Imports System.Data.SqlClient
Imports PelreTo.PririRia
Imports System.Xml.Serialization
Imports Infragistics.Win.UltraWinToolbars
Imports XDoc.AldaZo.AldaZoControl
Imports XDoc.AldaZo.Controls
Imports VB = Microsoft.VisualBasic

#End Region

Partial Public Class MainForm
  Inherits System.Windows.Forms.Form

#Region "Form Declarations"

#End Region

#Region "Form Lifecycle Events"

#End Region

#Region "Form Controls Events"

#End Region

#Region "Private Methods"

  ''' <summary>
  ''' Returns True only when at least one XFormDoc is open among the MDI children and fDesigner is
  ''' set afterward. On the way it makes the active XFormDoc current or, if fDesigner is still
  ''' Nothing, the first XFormDoc found. With no XFormDoc open it calls KillDesigner and returns
  ''' False. Callers go on to use fDesigner after a True result.
  ''' </summary>
  Private Function ValidateDesigner() As Boolean

    Try

      ' Default result, so every early exit reports False.
      ValidateDesigner = False

      Dim bDesignerPresent As Boolean = False
      Dim frm As Form

      For Each frm In MdiChildren
        If TypeOf frm Is XFormDoc Then
          bDesignerPresent = True
          Exit For
        End If
      Next
      'Removed the CurrentDesigner from the If statement because
      'what was true at the closing of designers (CRTRACK-3258) was not true here
      If Not bDesignerPresent Then
        ' No designer windows remain, so the designer state is torn down through KillDesigner
        ' before failure is reported.
        KillDesigner()
        ValidateDesigner = False
        Exit Function
      End If

      ' The active window wins when it is a designer; if another kind of window is active,
      ' whatever fDesigner already holds is kept and activated.
      If TypeOf Me.ActiveMdiChild Is XFormDoc Then
        SetCurrentDesigner(CType(Me.ActiveMdiChild, XFormDoc))
      End If
      If Not fDesigner Is Nothing Then
        ValidateDesigner = True
        fDesigner.Activate()
      Else
        'This routine had to be "copied" from the CurrentDesigner property
        'in order to prevent an infinate loop between the SetCurrentDesigner function above
        ValidateDesigner = False
        ' The first XFormDoc in MdiChildren order becomes current. The earlier scan has already
        ' found one, so this branch normally ends with True.
        For Each frm In MdiChildren
          If TypeOf frm Is XFormDoc Then
            SetCurrentDesigner(CType(frm, XFormDoc))
            ValidateDesigner = True
            Exit For
          End If
        Next
      End If

    Catch ex As Exception
      ' The function then returns whatever value was last assigned, which is False unless the
      ' failure came from activating a designer that was already chosen.
      ProcessException(ex, "ValidateDesigner")
    End Try

  End Function
  ''' <summary>
  ''' Marks the form as reconnecting and then calls ReConnect(False). Failures go to
  ''' ProcessException instead of propagating to the caller.
  ''' </summary>
  Private Sub ServerConnect()

    Try

      m_Reconnecting = True
      ReConnect(False)

    Catch ex As Exception
      ProcessException(ex, "ServerConnect")
    End Try

  End Sub

  ''' <summary>
  ''' Shows the same pre-compile validation dialog that CompileCode uses, but with PreValidateOnly
  ''' set and with no generation or upload afterward. Without MyConnection it only shows the
  ''' no-connection message; without an open designer it does nothing.
  ''' </summary>
  Private Sub PreCompileValidation()

    Dim form As PelreTo.PririRia.CRSendAndWaitForm
    Dim ConditionResult As Boolean
    Dim cv As XDoc.AldaZo.CompilerValidation = Nothing


    Try

      If MyConnection Is Nothing Then
        MsgBox(NO_CONNECTION_MESSAGE, vbOKOnly + vbInformation, "ValtaTec Integration Studio")
      Else
        If ValidateDesigner() Then
          cv = New XDoc.AldaZo.CompilerValidation(CompilerValidation.ValidationTypes.PreCompile, fDesigner.XDoc, AppDomains, MyConnection, ServerWaitTime)
          cv.PreValidateOnly = True
          cv.ShowDialog()
        End If
      End If

    Catch ex As Exception
      ProcessException(ex, "PreCompileValidation")
    Finally
      If Not cv Is Nothing Then
        cv = Nothing
      End If
    End Try

  End Sub
  ''' <summary>
  ''' Compiles the current job as an executable through CompileCode with AsEXE True, which also
  ''' uploads it. The success message appears only when CompileCode returns True, that is, when the
  ''' server reported neither errors nor warnings. Exceptions are displayed using the text
  ''' ProcessException returns.
  ''' </summary>
  Private Sub BuildExecutable()

    Dim JW As LanraTor.LanraTor.CRJobWorld = Nothing
    Dim Status As Boolean

    Try

      Status = CompileCode(True, JW)

      If Status Then
        MsgBox("Job successfully compiled and replicated to the server", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Compiler Results")
      End If

    Catch ex As Exception
      MsgBox(ProcessException(ex, "Executable"), MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Error")
    End Try

  End Sub
  ''' <summary>
  ''' Compiles the job as a DLL component, then copies the component files returned by the server
  ''' into a directory the user picks. The gates run in order: capability values 50 and 60 are
  ''' refused, a DLLCOMP scheme switched off is refused, and batch-process jobs are refused. Only
  ''' after these does it call CompileCode with AsEXE False.
  ''' </summary>
  Private Sub BuildComponent()

    Dim Data As String
    Dim Command As CRProcessCommand
    Dim TargetPath As String
    Dim NewJob As FileStream
    Dim dfo As DownloadFileObject
    Dim FileName As String
    Dim JW As LanraTor.LanraTor.CRJobWorld
    Dim ComponentFiles As ArrayList
    Dim Status As Boolean
    Dim form As PelreTo.PririRia.CRSendAndWaitForm
    Dim DoFile As Boolean
    Dim crsm As CRSimpleMessage
    Dim sch As CalnoRix.CRSmartyPants.VISScheme
    Dim DirList As CRDirBrowser
    Dim fe, ee As Exception
    Dim cnum As Integer

    Try

      If ClientCapability = 50 Then
        Data = GetClientCapabilityString(ClientCapability)
        MsgBox("The " & Data & " version does not support component generation", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Information")
        Exit Sub
      End If

      If ClientCapability = 60 Then
        Data = GetClientCapabilityString(ClientCapability)
        MsgBox("The " & Data & " version does not support component generation", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Information")
        Exit Sub
      End If

      ' The license gate applies only when schemes are loaded and a DLLCOMP scheme exists; a
      ' missing scheme lets generation continue.
      If Not ClientSchemes Is Nothing Then
        sch = Nothing
        sch = ClientSchemes.GetScheme("DLLCOMP")
        If Not sch Is Nothing AndAlso sch.OnOff = CalnoRix.CRSmartyPants.SchemeOnOff.OFFX Then
          MsgBox("The current license does not support DLL Component generation", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "License Manager")
          Exit Sub
        End If
      End If

      ' When no designer is available this block is skipped, but CompileCode repeats the check and
      ' returns False, so nothing gets built.
      If ValidateDesigner() Then
        fDesigner.Activate()
        If fDesigner.XDoc.JobType = XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
          MsgBox("Sequence jobs cannot be compiled to a Component because they are dependent on the ValtaTec Integration Studio Server being available.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Compiler Message")
          Exit Sub
        End If
      End If

      ' CompileCode fills the CRJobWorld argument once generated code has been read; its
      ' ExePathOnly is later wrapped in a CRSimpleMessage for the download request.
      Status = CompileCode(False, JW)

      If Status Then
        If MsgBox("Job successfully compiled.  Click OK to select a directory where you want the component and dependant files to be copied", MsgBoxStyle.OKCancel + MsgBoxStyle.Information, "Compiler Results") = MsgBoxResult.Ok Then
          DirList = New LanraTor.LanraTor.CRDirBrowser
          DirList.Description = "Select a directory..."
          If DirList.ShowDialog = Windows.Forms.DialogResult.OK Then
            TargetPath = DirList.ReturnPath
            ' Adds a trailing backslash so that file names append cleanly and the prefix check
            ' below compares against a directory. A chosen C:\Out becomes C:\Out\, which keeps
            ' C:\Outside\a.dll from passing that check.
            If TargetPath.Chars(TargetPath.Length - 1) <> "\" Then
              TargetPath += "\"
            End If
          Else
            ' Cancelling the directory dialog exits without downloading, although CompileCode has
            ' already sent the compiled job to the server.
            Exit Sub
          End If

          crsm = New CRSimpleMessage(JW.ExePathOnly)

          ' The connection goes through a local and is stored back afterward. If the constructor
          ' takes its argument by reference, any replacement it makes reaches MyConnection.
          Dim tmpMC As PelreTo.PririRia.SmartConnection = MyConnection
          form = New PelreTo.PririRia.CRSendAndWaitForm(tmpMC, ServerWaitTime)
          MyConnection = tmpMC

          form.WithMessage = True
          form.Message = "Downloading Component Files..."
          Command = New CRProcessCommand("FILEIO_DOWNLOADCOMPONENT")
          Command.ObjectToProcess = crsm
          form.SendObject = Command
          form.SendOnShowDialog = True
          ' The form waits for this reply name. Below, nothing is written unless the form did not
          ' time out and its return object is a CRProcessCommand carrying an ArrayList.
          form.ExpectedReturnCommand = "PROCESSDOWNLOADCOMPONENT"
          form.ShowDialog()

          Cursor = Cursors.Default

          If Not form.TimedOutFlag Then
            If Not form.ReturnObject Is Nothing Then
              If TypeOf form.ReturnObject Is CRProcessCommand Then
                If TypeOf CType(form.ReturnObject, CRProcessCommand).ObjectToProcess Is ArrayList Then
                  ComponentFiles = CType(CType(form.ReturnObject, CRProcessCommand).ObjectToProcess, ArrayList)
                  If Not ComponentFiles Is Nothing Then
                    For Each dfo In ComponentFiles
                      DoFile = True
                      ' Each name is resolved against the target and must still lie under it. With
                      ' target C:\Out\, the name a.dll gives C:\Out\a.dll and is kept, while
                      ' ..\a.dll gives C:\a.dll and is skipped. The comparison ignores case.
                      FileName = Path.GetFullPath(Path.Combine(TargetPath, dfo.FileName))
                      If Not FileName.StartsWith(Path.GetFullPath(TargetPath), StringComparison.OrdinalIgnoreCase) Then
                        Continue For
                      End If
                      ' Declining the overwrite skips only this file. Agreeing tries to delete it
                      ' first; a failed delete is ignored because FileMode.Create below truncates
                      ' an existing file anyway.
                      If File.Exists(FileName) Then
                        If MsgBox(FileName + " exists, overwrite?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "File Exists") = MsgBoxResult.No Then
                          DoFile = False
                        Else
                          Try
                            File.Delete(FileName)
                          Catch
                          End Try
                        End If
                      End If

                      If DoFile Then
                        Try
                          ' Write failures are reported per file and the loop continues with the
                          ' next item. The Finally closes the stream whether or not the write
                          ' succeeded.
                          NewJob = New FileStream(FileName, FileMode.Create)
                          dfo.MemStream.WriteTo(NewJob)
                        Catch ee
                          MsgBox(PelreTo.PririRia.StreamHelper.ParseException(ee), MsgBoxStyle.Exclamation, "Error")
                        Finally
                          If Not NewJob Is Nothing Then
                            NewJob.Close()
                            NewJob = Nothing
                          End If
                        End Try
                      End If
                    Next
                  End If
                End If
              End If
            End If
          End If

        End If
      End If

    Catch fe
      ' Any failure outside the per-file writes ends the method and is shown with StreamHelper's
      ' parsed message.
      MsgBox(PelreTo.PririRia.StreamHelper.ParseException(fe), MsgBoxStyle.Exclamation, "Error")
    Finally
      ' The form exists only if the download was started; it is reset with the current connection
      ' before being disposed.
      If Not form Is Nothing Then
        form.Reset(MyConnection, ServerWaitTime)
        form.Dispose()
        form = Nothing
      End If
    End Try

  End Sub

#End Region

#Region "Core Compiling & Code Generation"

  ''' <summary>
  ''' Returns True only when the job has been validated, generated, uploaded and compiled by the
  ''' server with neither errors nor warnings. ReturnJobWorld is set once the generated code has
  ''' been read, even if the server later reports failure. AsEXE selects both the generated code
  ''' type and which compiled path from CRJobWorld is sent: JobPath or JobPathAsDll.
  ''' </summary>
  Private Function CompileCode(ByVal AsEXE As Boolean, ByRef ReturnJobWorld As CRJobWorld) As Boolean

    Dim form As CRSendAndWaitForm
    Dim ConditionResult As Boolean
    Dim Compiler As CRCompiler
    Dim Code As String
    Dim VBFileName As String
    Dim Cancel As Boolean
    Dim fp As New ForTestingOutput
    Dim TempPath As String
    Dim CompiledFilePath As String
    Dim FileContents() As Byte
    Dim ce As CompilerErrors
    Dim msg As String
    Dim Status As Boolean
    Dim cv As CompilerValidation
    Dim AppDomain As LanraTor.LanraTor.CRApplicationDomain
    Dim adPath As String
    Dim adObj As CRApplicationDomain
    Dim JC As PelreTo.PririRia.CRProcessCommand
    Dim cri As PelreTo.PririRia.CompilationReturnObject
    Dim jw As CRJobWorld
    Dim fs As FileStream
    Dim br As BinaryReader
    Dim ms As MemoryStream
    Dim JobT As String
    msg = "Job"
    Dim cipath As String

    Try

      CompileCode = False

      If AppDomains Is Nothing Then
        MsgBox("Application Domains Array is empty", MsgBoxStyle.OKOnly, "Error")
        Exit Function
      End If

      Cursor = Cursors.Default

      ' The temp folder sits beside the application; a base directory of C:\App gives
      ' C:\App\Temp\, created on demand, and the generated source goes there as DesignName.vb.
      cipath = System.AppDomain.CurrentDomain.BaseDirectory
      If cipath.Chars(cipath.Length - 1) <> "\" Then
        cipath += "\"
      End If
      TempPath = cipath & "Temp\"

      If Not Directory.Exists(TempPath) Then
        Directory.CreateDirectory(TempPath)
      End If

      If ValidateDesigner() Then

        If fDesigner Is Nothing Then
          Exit Function
        Else
          fDesigner.Activate()
        End If

        ' Declining the save still generates code, because the compiler is handed the in-memory
        ' XDoc.
        If fDesigner.XDoc.DocumentChanged Then
          If MsgBox("Save Changes?", MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
            SaveDesignAndWait(MainForm.SaveType.Save)
          End If
        End If

        ' The designer's AppDomain name selects the matching entry. The first match wins, and no
        ' match aborts with a message.
        adPath = ""
        For Each adObj In AppDomains
          If adObj.m_ApplicationDomainName = fDesigner.XDoc.AppDomain Then
            adPath = adObj.m_FilePath
            AppDomain = adObj
            Exit For
          End If
        Next

        If adPath = "" Then
          MsgBox("Unable to obtain the Application Domain Path", MsgBoxStyle.OKOnly, "Error")
          Exit Function
        End If

        If adPath.Chars(adPath.Length - 1) <> "\" Then
          adPath += "\"
        End If

        ' Builds the job status path from the domain's folder and name; for example, folder
        ' D:\Domains and domain Sales give D:\Domains\Sales\CRJobStatus.xml.
        adPath = adPath & fDesigner.XDoc.AppDomain & "\CRJobStatus.xml"

        Cursor = Cursors.Default

        ' The validation dialog must report Status True for compilation to continue. Its JobInfo
        ' supplies the imports copied onto the document and the code store items handed to the
        ' compiler, so validation has to come before generation.
        cv = New CompilerValidation(CompilerValidation.ValidationTypes.PreCompile, fDesigner.XDoc, AppDomains, MyConnection, ServerWaitTime)
        cv.ShowDialog()

        If Not cv.Status Then
          cv = Nothing
          CompileCode = False
          Exit Function
        End If
        If Not cv.JobInfo Is Nothing Then
          If Not cv.JobInfo.VBImports Is Nothing Then
            If Not fDesigner Is Nothing Then
              If Not fDesigner.XDoc Is Nothing Then
                fDesigner.XDoc.ImportsUsingCode = cv.JobInfo.VBImports
              End If
            End If
          End If
        End If

        Compiler = New CRCompiler
        ' Feedback is wired to CompilerFeedback only for this run and is removed on both the
        ' failure path and the success path.
        AddHandler Compiler.Feedback, AddressOf CompilerFeedback
        Compiler.Document = fDesigner.XDoc

        Compiler.AppDomain = AppDomain

        Compiler.CodeStore = cv.JobInfo.CodeStoreItems

        ' Only capability value 40 marks the generated code as trial; every other value generates
        ' it as full.
        If ClientCapability = 40 Then
          Compiler.IsTrialVersion = True
        Else
          Compiler.IsTrialVersion = False
        End If

        If AsEXE Then
          ' Source goes to Temp\DesignName.vb, together with CRCodeStore.xml from the application
          ' folder and the status path built above.
          Status = Compiler.GenerateCode(TempPath & fDesigner.XDoc.DesignName & ".vb", cipath & "CRCodeStore.xml", CRCompiler.CodeTypes.AsEXE, adPath)
        Else
          Status = Compiler.GenerateCode(TempPath & fDesigner.XDoc.DesignName & ".vb", cipath & "CRCodeStore.xml", CRCompiler.CodeTypes.AsDLL, adPath)
        End If

        If Not Status Then
          MsgBox(Compiler.ErrorString)
          RemoveHandler Compiler.Feedback, AddressOf CompilerFeedback
          Exit Function
        End If

        RemoveHandler Compiler.Feedback, AddressOf CompilerFeedback

        ' The generated text is kept so the errors dialog can show it alongside the server's
        ' messages.
        Code = Compiler.LastCodeRun
        Compiler = Nothing

        If Not File.Exists(TempPath & fDesigner.XDoc.DesignName & ".vb") Then
          MsgBox("No code generated due to potential error", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Error")
          Exit Function
        End If
        ' The file is opened exclusively, with retries for up to ServerWaitTime. If it cannot be
        ' opened, nothing is uploaded and the result stays False. Otherwise its bytes are copied
        ' into a MemoryStream, and the file is closed and deleted so only the in-memory copy
        ' travels on.
        fs = GetLockedFileHandle(TempPath & fDesigner.XDoc.DesignName & ".vb", ServerWaitTime, FileMode.Open, FileAccess.Read)
        If Not fs Is Nothing Then
          ms = New MemoryStream
          ' ReDim takes an upper bound, so Length - 1 gives exactly Length elements, and an empty
          ' file gives an empty array.
          ReDim FileContents(fs.Length - 1)
          fs.Read(FileContents, 0, fs.Length)
          ms.Write(FileContents, 0, FileContents.Length)
          If Not fs Is Nothing Then
            fs.Close()
            fs = Nothing
            If File.Exists(TempPath & fDesigner.XDoc.DesignName & ".vb") Then
              Try
                File.Delete(TempPath & fDesigner.XDoc.DesignName & ".vb")
              Catch
              End Try
            End If
          End If
          ' CRJobWorld, built from the document file name and the domain, supplies the source file
          ' name and the compiled target path recorded in the upload request.
          jw = New CRJobWorld(fDesigner.XDoc.Filename, AppDomain.m_ApplicationDomainName, AppDomain.m_FilePath)
          Dim UCO As New UploadCompiledJob
          UCO.FilePath = jw.VBFileName
          UCO.CompileAsEXE = AsEXE
          If fDesigner.XDoc.JobType = XDocument.JobTypes.BatchProcess Then
            UCO.JobType = "Batch"
          Else
            UCO.JobType = "Job"
          End If
          If AsEXE Then
            UCO.CompiledFilePath = jw.JobPath
          Else
            UCO.CompiledFilePath = jw.JobPathAsDll
          End If

          ReturnJobWorld = jw

          UCO.AppDomain = fDesigner.XDoc.AppDomain
          UCO.AppDomainPath = AppDomain.m_FilePath
          UCO.JobName = fDesigner.XDoc.DesignName
          UCO.MemStream = ms
          Timer1.Enabled = False

          Cursor = Cursors.Default

          Dim tmpMC As PelreTo.PririRia.SmartConnection = MyConnection
          form = New PelreTo.PririRia.CRSendAndWaitForm(tmpMC, ServerWaitTime)
          MyConnection = tmpMC

          form.WithMessage = True
          form.Message = "Generation complete.  Compiling Job...."
          ' The upload command carries the generated source and its settings, and the form waits
          ' for PROCESSUPLOADCOMPILEDJOB for up to ServerWaitTime.
          JC = New PelreTo.PririRia.CRProcessCommand("FILEIO_UPLOADCOMPILEDJOB")
          JC.ObjectToProcess = UCO
          form.SendObject = JC
          form.SendOnShowDialog = True
          form.ExpectedReturnCommand = "PROCESSUPLOADCOMPILEDJOB"
          form.ShowDialog()

          Cursor = Cursors.Default

          If Not form.TimedOutFlag Then
            If Not form.ReturnObject Is Nothing Then
              If TypeOf form.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                If TypeOf CType(form.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.CompilationReturnObject Then
                  cri = CType(CType(form.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CompilationReturnObject)
                  ' If CompileErrors holds errors or warnings, the CompilerErrors dialog is shown
                  ' and the result stays False, so warnings alone also count as failure. If it
                  ' holds neither, the result is True. If it is absent, the result stays False,
                  ' and AdditionalMessages is shown when the status contains ERROR in any case.
                  If Not cri.CompileErrors Is Nothing Then
                    If cri.CompileErrors.HasErrors Or cri.CompileErrors.HasWarnings Then
                      ce = New CompilerErrors()
                      ce.ErrorsDataSource = cri.CompileErrors
                      ce.Output = cri.Output
                      ce.Code = Code
                      ce.ShowDialog()
                      ce.Dispose()
                    Else
                      CompileCode = True
                    End If
                  Else
                    If InStr(cri.Status.ToUpper, "ERROR") > 0 Then
                      MsgBox(cri.AdditionalMessages, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Error")
                    End If
                  End If
                End If
              End If
            End If
          End If
        End If
      End If

    Catch ee As Exception

      MsgBox(PelreTo.PririRia.StreamHelper.ParseException(ee), MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Error")

    Finally

      ' This runs on every path: the temp source is removed if a failure left it behind, and the
      ' send-and-wait form, if one was created, is reset and disposed.
      Cursor = Cursors.Default

      If Not fDesigner Is Nothing AndAlso Not fDesigner.XDoc Is Nothing Then
        If File.Exists(TempPath & fDesigner.XDoc.DesignName & ".vb") Then
          Try
            File.Delete(TempPath & fDesigner.XDoc.DesignName & ".vb")
          Catch
          End Try
        End If
      End If
      If Not form Is Nothing Then
        form.Reset(MyConnection, ServerWaitTime)
        form.Dispose()
        form = Nothing
      End If

    End Try

  End Function
  ''' <summary>
  ''' Opens the file with no sharing, retrying once a second until it succeeds or the failure count
  ''' exceeds m_FileTimeout, and returns Nothing on timeout. A sleep follows every failure,
  ''' including the last. With a timeout of 3 there are up to four attempts and about four seconds
  ''' of waiting; with 0 there is one attempt and one second.
  ''' </summary>
  Private Function GetLockedFileHandle(ByVal m_Filename As String, ByVal m_FileTimeout As Integer, ByVal fm As FileMode, ByVal fa As FileAccess) As FileStream

    Dim fm_Continue As Boolean = True
    Dim fm_Counter As Integer
    Dim m_FileStream As FileStream
    Dim m_FileStatus As Boolean = False

    fm_Counter = 0
    While fm_Continue
      Try
        m_FileStream = New FileStream(m_Filename, fm, fa, FileShare.None)
        m_FileStatus = True
        fm_Continue = False
      Catch ex As Exception
        m_FileStream = Nothing
        fm_Continue = True
      Finally
        If Not m_FileStatus Then
          fm_Counter += 1
          Thread.Sleep(1000)
          If fm_Counter > m_FileTimeout Then fm_Continue = False
        Else
          fm_Continue = False
        End If
      End Try
    End While
    If m_FileStream Is Nothing Then
      m_FileStatus = False
    End If
    Return m_FileStream

  End Function
  ''' <summary>
  ''' Writes generated source to a file the user names, with no server compile. It checks the SOURCE
  ''' scheme, asks for the target file first, then repeats CompileCode's designer, domain and
  ''' validation steps. Code is always generated with the DLL code type and never as trial, whatever
  ''' ClientCapability holds.
  ''' </summary>
  Private Sub BuildSourceCode()

    Dim Compiler As CRCompiler
    Dim Code As String
    Dim VBFileName As String
    Dim Cancel As Boolean
    Dim TempPath As String
    Dim CompiledFilePath As String
    Dim FileContents() As Byte
    Dim DesignerDirectory As String
    Dim AppDomain As LanraTor.LanraTor.CRApplicationDomain
    Dim adPath As String
    Dim adObj As CRApplicationDomain
    Dim Status As Boolean
    Dim cv As CompilerValidation
    Dim sfd As New SaveFileDialog
    Dim CompilerPath As String
    Dim SCCode As String
    Dim sch As CalnoRix.CRSmartyPants.VISScheme
    Dim ee As Exception

    Try

      If Not ClientSchemes Is Nothing Then
        sch = Nothing
        sch = ClientSchemes.GetScheme("SOURCE")
        If Not sch Is Nothing AndAlso sch.OnOff = CalnoRix.CRSmartyPants.SchemeOnOff.OFFX Then
          MsgBox("The current license does not support Source Code generation", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "License Manager")
          Exit Sub
        End If
      End If

      If AppDomains Is Nothing Then
        MsgBox("Application Domains Array is empty", MsgBoxStyle.OKOnly, "Error")
        Exit Sub
      End If

      sfd.Filter = "VB.NET Files (*.vb)|*.vb|All files (*.*)|*.*"
      sfd.FilterIndex = 1
      sfd.RestoreDirectory = True

      If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then

        If ValidateDesigner() Then

          If fDesigner Is Nothing Then
            Exit Sub
          Else
            fDesigner.Activate()
          End If


          If fDesigner.XDoc.DocumentChanged Then
            If MsgBox("Save Changes?", MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes Then
              SaveDesign(MainForm.SaveType.Save)
            End If
          End If

          CompilerPath = System.AppDomain.CurrentDomain.BaseDirectory
          If CompilerPath.Chars(CompilerPath.Length - 1) <> "\" Then
            CompilerPath += "\"
          End If
          adPath = ""
          For Each adObj In AppDomains
            If adObj.m_ApplicationDomainName = fDesigner.XDoc.AppDomain Then
              adPath = adObj.m_FilePath
              AppDomain = adObj
              Exit For
            End If
          Next

          If adPath = "" Then
            MsgBox("Unable to obtain the Application Domain Path", MsgBoxStyle.OKOnly, "Error")
            Exit Sub
          End If

          If adPath.Chars(adPath.Length - 1) <> "\" Then
            adPath += "\"
          End If

          adPath = adPath & fDesigner.XDoc.AppDomain & "\CRJobStatus.xml"

          Cursor = Cursors.Default

          cv = New CompilerValidation(CompilerValidation.ValidationTypes.PreCompile, fDesigner.XDoc, AppDomains, MyConnection, ServerWaitTime)
          cv.ShowDialog()

          If Not cv.Status Then
            cv = Nothing
            Exit Sub
          End If
          If Not cv.JobInfo Is Nothing Then
            If Not cv.JobInfo.VBImports Is Nothing Then
              If Not fDesigner Is Nothing Then
                If Not fDesigner.XDoc Is Nothing Then
                  fDesigner.XDoc.ImportsUsingCode = cv.JobInfo.VBImports
                End If
              End If
            End If
          End If

          Compiler = New CRCompiler
          AddHandler Compiler.Feedback, AddressOf CompilerFeedback

          Compiler.Document = fDesigner.XDoc
          Compiler.IsTrialVersion = False
          Compiler.AppDomain = AppDomain
          Compiler.CodeStore = cv.JobInfo.CodeStoreItems


          ' Generation writes straight to the chosen path. A failure shows the compiler's error
          ' text, and in either case the feedback handler is removed afterward.
          Status = Compiler.GenerateCode(sfd.FileName, CompilerPath & "CRCodeStore.xml", CRCompiler.CodeTypes.AsDLL, adPath)
          If Not Status Then
            MsgBox(Compiler.ErrorString)
          Else
            MsgBox("Generation complete", MsgBoxStyle.Information, "Compiler results")
          End If

          RemoveHandler Compiler.Feedback, AddressOf CompilerFeedback
          Compiler = Nothing


        End If
      End If

    Catch ee
      ' Errors are shown with StreamHelper's parsed message; a cancelled save dialog or a failed
      ' designer check simply returns with nothing generated.
      MsgBox(PelreTo.PririRia.StreamHelper.ParseException(ee), MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Error")
    End Try

  End Sub

#End Region

End Class
