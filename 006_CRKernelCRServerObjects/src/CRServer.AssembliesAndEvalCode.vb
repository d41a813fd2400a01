#If Not LINUX Then
Imports System.IO
#End If
Imports System.Text

#Region "CRKernel.CRServerObjects"

Partial Public Class CRServer
    Inherits PelreTo.PririRia.SmartConnection
    Implements PelreTo.PririRia.IServer
    Implements PelreTo.PririRia.IServerFactory

    Private Sub ProcessUploadAssembly(ByVal obj As Object)
        If TypeOf obj Is PelreTo.PririRia.UploadCompiledJob = False Then
            CRServer_SendError("Expecting Upload Object", 0, "ProcessUploadAssembly", "a. Checking for valid Upload Object in ProcessUploadAssembly", "")
            Exit Sub
        End If
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim FS As FileStream
        Dim o As PelreTo.PririRia.CRSimpleMessage
        Dim result As String
        Dim ujac As PelreTo.PririRia.UploadCompiledJob
        Try
            'read the object to get the File Path and AssemblyName
            ujac = CType(obj, PelreTo.PririRia.UploadCompiledJob)
            'the assembly goes only into the server's own folder, beside its libraries ("\" read as a separator, as Mono's file calls do)
            If Not IsPathInsideFolder(System.AppDomain.CurrentDomain.BaseDirectory, ujac.FilePath.Replace("\"c, Path.DirectorySeparatorChar)) Then
                CRServer_SendError("File path is outside the server's folder", 0, "ProcessUploadAssembly", "b. Checking the file path in ProcessUploadAssembly", ujac.FilePath)
                Exit Sub
            End If
            'delete any existing file
            If System.IO.File.Exists(ujac.FilePath) Then
                System.IO.File.Delete(ujac.FilePath)
            End If
            'Open up the .dll memory stream
            FS = New FileStream(ujac.FilePath, FileMode.CreateNew)
            ujac.MemStream.WriteTo(FS)
            FS.Flush()
            FS.Close()
            FS = Nothing
            result = "OK"
            If result = "OK" Then
                o = New PelreTo.PririRia.CRSimpleMessage("OK")
                cmd = New PelreTo.PririRia.CRProcessCommand("PROCESSUPLOADASSEMBLY", PelreTo.PririRia.CRProcessCommand.CRCommandState.Status)
                cmd.ObjectToProcess = o
                Send(cmd)
            End If
            '*** Free up memory
            ujac = Nothing
        Catch ex As System.Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessUploadAssembly", "c. Attempting to upload reference assembly", ujac.FilePath)
        Finally
            If Not FS Is Nothing Then
                Try
                    FS.Close()
                Catch
                End Try
                FS = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessRequestAssemblies(ByVal obj As Object)
        Dim a As LanraTor.LanraTor.CRAssemblyFunctions
        Dim oServerInit As CRServerInit.CR.CRServerInitFile
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim s As String
        Dim Timeout As Integer = 600 '*** 10 minutes
        '*** Get the Configuration Timeout for waiting for file locks
        Try
            oServerInit = New CRServerInit.CR.CRServerInitFile
            Timeout = oServerInit.ConfigSettings.ServerTimeout
            oServerInit.Cleanup()
            oServerInit = Nothing
            If Timeout < 30 Then
                Timeout = 30
            End If
        Catch
            Timeout = 600   '*** 10 Minutes
        Finally
            If Not oServerInit Is Nothing Then
                oServerInit.Cleanup()
                oServerInit = Nothing
            End If
        End Try
        '*** Load the Assemblies File and Send it to the Client
        Try
            s = System.AppDomain.CurrentDomain.BaseDirectory
            '*** append the directory separator if needed
            If s.Chars(s.Length - 1) <> "\" Then s &= "\"
            a = New LanraTor.LanraTor.CRAssemblyFunctions(s & "CRAssemblies.xml", Timeout)
            a.LoadAssemblies()
            If Not a.AssemblyCollection Is Nothing Then
                cmd = New PelreTo.PririRia.CRProcessCommand("PROCESSASSEMBLIES", PelreTo.PririRia.CRProcessCommand.CRCommandState.Status)
                cmd.ObjectToProcess = a.AssemblyCollection
                Send(cmd)
            Else
                CRServer_SendError("Error reading Assemblies File.  No Assemblies exist", 0, "ProcessRequestAssemblies", "c. Attempting to Load Assemblies File", "")
            End If

        Catch ex As System.Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessRequestAssemblies", "c. Attempting to Load Assemblies", "")
        Finally
            If Not a Is Nothing Then
                a.Cleanup()
                a = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessSaveAssemblies(ByVal obj As Object)
        Dim a As LanraTor.LanraTor.CRAssemblyFunctions
        Dim oServerInit As CRServerInit.CR.CRServerInitFile
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim WasOK As Boolean
        Dim s As String
        Dim Timeout As Integer = 600 '*** 10 minutes
        Dim o As PelreTo.PririRia.CRSimpleMessage
        '*** Get the Configuration Timeout for waiting for file locks
        Try
            oServerInit = New CRServerInit.CR.CRServerInitFile
            Timeout = oServerInit.ConfigSettings.ServerTimeout
            oServerInit.Cleanup()
            oServerInit = Nothing
            If Timeout < 30 Then
                Timeout = 30
            End If
        Catch
            Timeout = 600   '*** 10 Minutes
        Finally
            If Not oServerInit Is Nothing Then
                oServerInit.Cleanup()
                oServerInit = Nothing
            End If
        End Try
        If TypeOf obj Is LanraTor.LanraTor.CRAssemblyCollection = False Then
            CRServer_SendError("Expecting CRAssemblyCollection Object", 0, "ProcessSaveAssemblies", "a. Checking for valid CRAssemblyCollection Object in ProcessSaveAssemblies", "")
            Exit Sub
        End If
        WasOK = True
        Try
            s = System.AppDomain.CurrentDomain.BaseDirectory
            '*** append the directory separator if needed
            If s.Chars(s.Length - 1) <> "\" Then s &= "\"
            a = New LanraTor.LanraTor.CRAssemblyFunctions(s & "CRAssemblies.xml", Timeout)
            a.AssemblyCollection = CType(obj, LanraTor.LanraTor.CRAssemblyCollection)
            WasOK = a.WriteAssemblyFile()
            a.Cleanup()
            If WasOK Then
                cmd = New PelreTo.PririRia.CRProcessCommand("PROCESSSAVEASSEMBLIES", PelreTo.PririRia.CRProcessCommand.CRCommandState.Status)
                o = New PelreTo.PririRia.CRSimpleMessage("OK")
                cmd.ObjectToProcess = o
                Send(cmd)
            Else
                CRServer_SendError("Error writing Assemblies File", 0, "ProcessSaveAssemblies", "c. Attempting to write Assemblies File", "[" & a.LastError & "]")
            End If
        Catch ex As System.Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessSaveAssemblies", "c. Attempting to Write Assemblies File", "")
        Finally
            If Not a Is Nothing Then
                a.Cleanup()
                a = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessRequestImports(ByVal obj As Object)
        Dim a As LanraTor.LanraTor.CRImportFunctions
        Dim oServerInit As CRServerInit.CR.CRServerInitFile
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim s As String
        Dim Timeout As Integer = 600 '*** 10 minutes
        '*** Get the Configuration Timeout for waiting for file locks
        Try
            oServerInit = New CRServerInit.CR.CRServerInitFile
            Timeout = oServerInit.ConfigSettings.ServerTimeout
            oServerInit.Cleanup()
            oServerInit = Nothing
            If Timeout < 30 Then
                Timeout = 30
            End If
        Catch
            Timeout = 600   '*** 10 Minutes
        Finally
            If Not oServerInit Is Nothing Then
                oServerInit.Cleanup()
                oServerInit = Nothing
            End If
        End Try
        '*** Load the Imports File and Send it to the Client
        Try
            s = System.AppDomain.CurrentDomain.BaseDirectory
            '*** append the directory separator if needed
            If s.Chars(s.Length - 1) <> "\" Then s &= "\"
            a = New LanraTor.LanraTor.CRImportFunctions(s & "CRImports.xml", Timeout)
            a.LoadImports()
            If Not a.ImportsObject Is Nothing Then
                cmd = New PelreTo.PririRia.CRProcessCommand("PROCESSIMPORTS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Status)
                cmd.ObjectToProcess = a.ImportsObject
                Send(cmd)
            Else
                CRServer_SendError("Error reading Imports File.  No addl. Imports exist", 0, "ProcessRequestImports", "c. Attempting to Load Imports File", "")
            End If
        Catch ex As System.Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessRequestImports", "c. Attempting to Load Imports File", "")
        Finally
            If Not a Is Nothing Then
                a.Cleanup()
                a = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessSaveImports(ByVal obj As Object)
        Dim a As LanraTor.LanraTor.CRImportFunctions
        Dim oServerInit As CRServerInit.CR.CRServerInitFile
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim WasOK As Boolean
        Dim s As String
        Dim Timeout As Integer = 600 '*** 10 minutes
        Dim o As PelreTo.PririRia.CRSimpleMessage
        '*** Get the Configuration Timeout for waiting for file locks
        Try
            oServerInit = New CRServerInit.CR.CRServerInitFile
            Timeout = oServerInit.ConfigSettings.ServerTimeout
            oServerInit.Cleanup()
            oServerInit = Nothing
            If Timeout < 30 Then
                Timeout = 30
            End If
        Catch
            Timeout = 600   '*** 10 Minutes
        Finally
            If Not oServerInit Is Nothing Then
                oServerInit.Cleanup()
                oServerInit = Nothing
            End If
        End Try
        If TypeOf obj Is LanraTor.LanraTor.CRImports = False Then
            CRServer_SendError("Expecting CRImports Object", 0, "ProcessSaveImports", "a. Checking for valid CRImports Object in ProcessSaveImports", "")
            Exit Sub
        End If
        WasOK = True
        Try
            s = System.AppDomain.CurrentDomain.BaseDirectory
            '*** append the directory separator if needed
            If s.Chars(s.Length - 1) <> "\" Then s &= "\"
            a = New LanraTor.LanraTor.CRImportFunctions(s & "CRImports.xml", Timeout)
            a.ImportsObject = CType(obj, LanraTor.LanraTor.CRImports)
            WasOK = a.WriteImportsFile()
            a.Cleanup()
            If WasOK Then
                cmd = New PelreTo.PririRia.CRProcessCommand("PROCESSSAVEIMPORTS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Status)
                o = New PelreTo.PririRia.CRSimpleMessage("OK")
                cmd.ObjectToProcess = o
                Send(cmd)
            Else
                CRServer_SendError("Error writing Imports File", 0, "ProcessSaveImports", "c. Attempting to write Imports File", "[" & a.LastError & "]")
            End If
        Catch ex As System.Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessSaveImports", "c. Attempting to Write Imports File", "")
        Finally
            If Not a Is Nothing Then
                a.Cleanup()
                a = Nothing
            End If
        End Try
    End Sub

    Private Sub ProcessGetUniqueID(ByVal obj As Object)
        Dim oServerInit As CRServerInit.CR.CRServerInitFile
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim lUniqueID As Long
        Dim oid As LanraTor.LanraTor.CRUniqueId
        Dim s As String
        Dim o As PelreTo.PririRia.CRSimpleMessage
        Dim Timeout As Integer = 600 '*** 10 minutes
        '*** Get the Configuration Timeout for waiting for file locks
        Try
            oServerInit = New CRServerInit.CR.CRServerInitFile
            Timeout = oServerInit.ConfigSettings.ServerTimeout
            oServerInit.Cleanup()
            oServerInit = Nothing
            If Timeout < 30 Then
                Timeout = 30
            End If
        Catch
            Timeout = 600   '*** 10 Minutes
        Finally
            If Not oServerInit Is Nothing Then
                oServerInit.Cleanup()
                oServerInit = Nothing
            End If
        End Try
        Try
            s = System.AppDomain.CurrentDomain.BaseDirectory
            '*** append the directory separator if needed
            If s.Chars(s.Length - 1) <> "\" Then s &= "\"
            oid = New LanraTor.LanraTor.CRUniqueId(s & "CRIDS.XML", Timeout)
            lUniqueID = oid.NextVal
            '*** Generate a Unique Return ID
            cmd = New PelreTo.PririRia.CRProcessCommand("PROCESSGETUNIQUEID", PelreTo.PririRia.CRProcessCommand.CRCommandState.Status)
            o = New PelreTo.PririRia.CRSimpleMessage(CStr(lUniqueID))
            cmd.ObjectToProcess = o
            Send(cmd)
        Catch ex As System.Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessGetUniqueID", "c. Attempting to generate a unique identifier", "")
        Finally
            If Not oid Is Nothing Then
                oid.Cleanup()
                oid = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Gets the unique ID object
    ''' </summary>
    Private Function GetUniqueID() As Long
        Dim oServerInit As CRServerInit.CR.CRServerInitFile
        Dim oid As LanraTor.LanraTor.CRUniqueId
        Dim lUniqueID As Long = 0
        '*** if the unique id mechanism isn't working, substitute for it
        '*** via getting a random number
        Dim r As New Random
        Dim s As String
        Dim Timeout As Integer = 600 '*** 10 minutes
        '*** Get the Configuration Timeout for waiting for file locks
        Try
            oServerInit = New CRServerInit.CR.CRServerInitFile
            Timeout = oServerInit.ConfigSettings.ServerTimeout
            oServerInit.Cleanup()
            oServerInit = Nothing
            If Timeout < 30 Then
                Timeout = 30
            End If
        Catch
            Timeout = 600   '*** 10 Minutes
        Finally
            If Not oServerInit Is Nothing Then
                oServerInit.Cleanup()
                oServerInit = Nothing
            End If
        End Try
        Try
            s = System.AppDomain.CurrentDomain.BaseDirectory
            '*** append the directory separator if needed
            If s.Chars(s.Length - 1) <> "\" Then s &= "\"
            oid = New LanraTor.LanraTor.CRUniqueId(s & "CRIDS.XML", Timeout)
            If Not oid Is Nothing Then
                lUniqueID = oid.NextVal
            Else
                lUniqueID = r.Next(1000, 99999999)
            End If
        Catch ex As System.Exception
            lUniqueID = r.Next(1000, 99999999)
        Finally
            If Not oid Is Nothing Then
                oid.Cleanup()
                oid = Nothing
            End If
        End Try
        Return lUniqueID
    End Function

    Private Sub ProcessCompileEvalCode(ByVal obj As Object)
        '*** Compile the function
        If TypeOf obj Is CREvaluator.CREvaluationCode.CREvalInputs = False Then
            CRServer_SendError("Expecting CREvalInputs Object", 0, "ProcessCompileEvalCode", "a. Checking for valid CREvalInputs Object in ProcessCompileEvalCode", "")
            Exit Sub
        End If
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim WasOK As Boolean = True
        Dim c As PelreTo.PririRia.CompilationReturnObject
        Dim o As PelreTo.PririRia.CRSimpleMessage
        Dim lUniqueID As Long
        '*** Get the Unique ID
        Try
            c = CompileEvalCode(obj, lUniqueID, True)
            If Not c Is Nothing Then
                '*** Send a message to the Client that everything is OK
                cmd = New PelreTo.PririRia.CRProcessCommand("PROCESSCOMPILEEVALCODE", PelreTo.PririRia.CRProcessCommand.CRCommandState.Status)
                o = New PelreTo.PririRia.CRSimpleMessage("OK")
                '*** Send the Output to the Client
                o.Obj = c
                cmd.ObjectToProcess = o
                Send(cmd)
            End If
        Catch ex As System.Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessCompileEvalCode", "c. Attempting to compile Code Store Function", "")
        Finally
            c = Nothing
        End Try
    End Sub

    Private Sub ProcessEvaluateEvalCode(ByVal obj As Object)
        '*** Compile the function
        If TypeOf obj Is CREvaluator.CREvaluationCode.CREvalInputs = False Then
            CRServer_SendError("Expecting CREvalInputs Object", 0, "ProcessCompileEvalCode", "a. Checking for valid CREvalInputs Object in ProcessCompileEvalCode", "")
            Exit Sub
        End If
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim WasOK As Boolean = True
        Dim c As PelreTo.PririRia.CompilationReturnObject
        Dim o As PelreTo.PririRia.CRSimpleMessage
        Dim oEval As CREvaluator.CREvaluationCode.CREvaluatorFunctions
        Dim lUniqueID As Long
        Dim s As String
        Dim oInput As CREvaluator.CREvaluationCode.CREvalInputs
        Dim sEX As String
        '*** Get the Unique ID
        Try
            lUniqueID = 0
            '*** Get the Unique ID and Compile the Code
            c = CompileEvalCode(obj, lUniqueID, False)
            If Not c Is Nothing Then
                '*** Does the Evaluator class have errors
                If c.CompileErrors.HasErrors Or c.CompileErrors.HasWarnings Then
                    '*** Send the compile results to the Client
                    cmd = New PelreTo.PririRia.CRProcessCommand("PROCESSEVALUATEEVALCODE", PelreTo.PririRia.CRProcessCommand.CRCommandState.Status)
                    o = New PelreTo.PririRia.CRSimpleMessage("OK")
                    '*** Send the Output to the Client
                    o.Obj = c
                    cmd.ObjectToProcess = o
                    Send(cmd)
                    oEval = New CREvaluator.CREvaluationCode.CREvaluatorFunctions(TempFilesPath, lUniqueID)
                    Exit Try
                End If
                '*** Everything is OK, evaluate the code
                '*** Get the server directory
                s = System.AppDomain.CurrentDomain.BaseDirectory
                '*** append the directory separator if needed
                If s.Chars(s.Length - 1) <> "\" Then s &= "\"
                oInput = CType(obj, CREvaluator.CREvaluationCode.CREvalInputs)
                oEval = New CREvaluator.CREvaluationCode.CREvaluatorFunctions(TempFilesPath, lUniqueID)
                oEval.ReadInterface()
                oEval.TestData = oInput.TestCollection
                oEval.Evaluate()
                oInput.TestCollection = oEval.TestData
                '*** Send the Output to the Client
                cmd = New PelreTo.PririRia.CRProcessCommand("PROCESSEVALUATEEVALCODE", PelreTo.PririRia.CRProcessCommand.CRCommandState.Status)
                o = New PelreTo.PririRia.CRSimpleMessage("OK")
                o.Obj = oInput
                cmd.ObjectToProcess = o
                Send(cmd)
            End If
        Catch ex As System.Exception
            sEX = PelreTo.PririRia.StreamHelper.ParseException(ex)
            CRServer_SendError(sEX, 0, "ProcessCompileEvalCode", "c. Attempting to compile Code Store Function", "")
        Finally
            oInput = Nothing
            If Not oEval Is Nothing Then
                oEval.CleanUp()
                oEval.CleanUpFiles()
                oEval = Nothing
            End If
            c = Nothing
        End Try
    End Sub


    Private Function CompileEvalCode(ByVal obj As Object, ByRef lUniqueID As Long, ByVal DeleteTempFiles As Boolean) As PelreTo.PririRia.CompilationReturnObject
        Dim oAssemblies As LanraTor.LanraTor.CRAssemblyFunctions
        Dim oServerInit As CRServerInit.CR.CRServerInitFile
        Dim oEval As CREvaluator.CREvaluationCode.CREvaluatorFunctions
        Dim FS As FileStream
        Dim oImports As LanraTor.LanraTor.CRImportFunctions
        Dim oDoc As XDoc.AldaZo.CRCodeDom
        Dim errCollection As PelreTo.PririRia.CRCompilerErrorCollection
        Dim sb As StringBuilder
        Dim oRead As StreamReader
        Dim s As String
        Dim Timeout As Integer = 600 '*** 10 minutes
        Dim cRet As PelreTo.PririRia.CompilationReturnObject = New PelreTo.PririRia.CompilationReturnObject
        Dim ocrEVI As CREvaluator.CREvaluationCode.CREvaluatorInterface
        Dim WasOK As Boolean = True
        Dim lUID As Long
        '*** Get the Configuration Timeout for waiting for file locks
        Try
            oServerInit = New CRServerInit.CR.CRServerInitFile
            Timeout = oServerInit.ConfigSettings.ServerTimeout
            oServerInit.Cleanup()
            oServerInit = Nothing
            If Timeout < 30 Then
                Timeout = 30
            End If
        Catch
            Timeout = 600   '*** 10 Minutes
        Finally
            If Not oServerInit Is Nothing Then
                oServerInit.Cleanup()
                oServerInit = Nothing
            End If
        End Try
        Try
            '*** Get the Output Path
            s = System.AppDomain.CurrentDomain.BaseDirectory
            '*** append the directory separator if needed
            If s.Chars(s.Length - 1) <> "\" Then s &= "\"
            '*** Retrieve a unique ID
            lUniqueID = GetUniqueID()
            lUID = lUniqueID
            '*** Create the CRExpr.VB File and modify it
            '*** Get the EvalInterface Object to figure out what to build
            ocrEVI = (CType(obj, CREvaluator.CREvaluationCode.CREvalInputs)).EvalInterface
            '*** Add the parameters to the Interface Object
            oEval = New CREvaluator.CREvaluationCode.CREvaluatorFunctions(Me.TempFilesPath, lUID)
            oImports = New LanraTor.LanraTor.CRImportFunctions(s & "CRImports.xml", Timeout)
            oImports.LoadImports()
            If Not oImports.ImportsObject Is Nothing Then
                If Not oImports.ImportsObject.VBImports Is Nothing Then
                    oEval.AppendImports(oImports.ImportsObject.VBImports)
                End If
            End If
            oEval.FunctionName = ocrEVI.FunctionName
            oEval.ReturnType = ocrEVI.ReturnType
            '*** Add the parameters
            Dim p As CREvaluator.CREvaluationCode.CREvalParam
            For Each p In ocrEVI.Params
                oEval.AddParameter(p.ParameterName, p.ParameterType)
            Next
            '*** set the code and build it
            oEval.Code = ocrEVI.Code
            oEval.BuildCode()
            '*** Write out the Interface File
            oEval.WriteInterface()
            '*** Load any added Assemblies
            oAssemblies = New LanraTor.LanraTor.CRAssemblyFunctions(s & "CRAssemblies.xml", Timeout)
            oAssemblies.LoadAssemblies()
            '*** Compile the VB File, load Errors
            oDoc = New XDoc.AldaZo.CRCodeDom(oEval.VBFileName, oEval.OutputFilename, False)
            If Not oAssemblies Is Nothing Then
                If Not oAssemblies.AssemblyCollection Is Nothing Then
                    oDoc.AdditionalAssemblies = oAssemblies.AssemblyCollection
                End If
            End If
            oDoc.CompileVB()
            errCollection = New PelreTo.PririRia.CRCompilerErrorCollection
            errCollection.BuildCollection(oDoc.Errors)
            cRet.Output = oDoc.Output.ToString
            cRet.CompileErrors = errCollection
            If InStr(cRet.Output.ToUpper, "ERROR") > 0 Then
                cRet.CompileErrors.HasErrors = True
            End If
            If InStr(cRet.Output.ToUpper, "FATAL") > 0 Then
                cRet.CompileErrors.HasErrors = True
            End If
            If cRet.CompileErrors.HasErrors Or cRet.CompileErrors.HasWarnings Then
                cRet.Status = "ERROR"
            Else
                cRet.Status = "OK"
            End If
            '*** Read the File
            Try
                FS = New FileStream(oEval.VBFileName, FileMode.Open, FileAccess.Read)
                oRead = New StreamReader(FS)
                If Not oRead Is Nothing Then
                    sb = New StringBuilder
                    Do While oRead.Peek > -1
                        sb.Append(oRead.ReadLine & vbCr & vbLf)
                    Loop
                End If
                cRet.TheCode = sb.ToString
            Catch ex As System.Exception
            Finally
                If Not oRead Is Nothing Then
                    Try
                        oRead.Close()
                    Catch
                    End Try
                    oRead = Nothing
                End If
                If Not FS Is Nothing Then
                    Try
                        FS.Close()
                    Catch
                    End Try
                    FS = Nothing
                End If
            End Try
        Catch ex As System.Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessCompileEvalCode", "c. Attempting to compile Code Store Function", "")
            cRet = Nothing
        Finally
            If Not oEval Is Nothing Then
                oEval.CleanUp()
                If DeleteTempFiles Then oEval.CleanUpFiles()
                oEval = Nothing
            End If
            If Not oAssemblies Is Nothing Then
                oAssemblies.Cleanup()
                oAssemblies = Nothing
            End If
            oDoc = Nothing
            errCollection = Nothing
            If Not oImports Is Nothing Then
                oImports.Cleanup()
                oImports = Nothing
            End If
        End Try
        Return cRet
    End Function

    Private Sub ProcessGetServerInfo(ByVal obj As Object)
        Dim cmd As PelreTo.PririRia.CRProcessCommand
        Dim srvInfo As ValviNor.ValviNorTools.ValviNorFunctions
        Dim ServerReturn As ValviNor.ValviNorTools.CRSystemInfoObject
        Try
            srvInfo = New ValviNor.ValviNorTools.ValviNorFunctions
            ServerReturn = srvInfo.BuildSystemInfoObject()
            cmd = New PelreTo.PririRia.CRProcessCommand("PROCESSGETSERVERINFO", PelreTo.PririRia.CRProcessCommand.CRCommandState.Status)
            cmd.ObjectToProcess = ServerReturn
            ' Sent at once, before the Finally below cleans up the system information.
            Send(cmd, True)
        Catch ex As System.Exception
            CRServer_SendError(FormatEx(ex), 0, "ProcessGetServerInfo", "c. Attempting to obtain Server Information", "")
        Finally
            If Not srvInfo Is Nothing Then
                srvInfo.Cleanup()
                srvInfo = Nothing
            End If
            If Not ServerReturn Is Nothing Then
                ServerReturn = Nothing
            End If
        End Try

    End Sub

End Class

#End Region
