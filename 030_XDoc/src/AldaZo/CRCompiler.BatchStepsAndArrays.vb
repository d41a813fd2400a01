' Turns design icons into generated job code and builds ordered lists of icons for the compiler.
' Each code builder looks up a named template in the CRCodeItemCollection and fills a parameter
' collection from the icon. It assigns that collection to pf.Parameters, expands the template with
' pf.Replace and appends the result with a CRLF. pf is shared between calls, so its Parameters are
' set right before each Replace and cleared around it. The list builders walk pdoc.CRObjectArray,
' filter icons by DataType and run-time setting, and use a SortedList or the execution path to fix
' the order.
Imports System.Text
Imports System.xml
Imports System.io
Imports System.Security.Cryptography
Imports System.runtime.InteropServices

Imports LanraTor.LanraTor
Imports CREvaluator
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree

Namespace AldaZo
Partial Public Class CRCompiler

#Region "Build Methods"


#Region "Build SQL Methods"


#End Region

#Region "Build EDI Methods"


#End Region

#Region " Build BATCH Methods "

    ''' <summary>
    ''' Emits one filled "ProcessFTPWaitCode" block when s is an FTP icon. Any other icon type
    ''' returns an empty string.
    ''' </summary>
    Private Function BuildBATCHFTPCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim cParameters As New CRParametersCollection

        Dim cItem As CRCodeItem
        Dim pObject As String
        Dim psbBuildText As New StringBuilder
        Dim strEOL As String = vbCrLf
        Dim sql As New SQLBuilder(s)

        If TypeOf s Is FTPCRObjectIcon Then
            'process FTP code
            cItem = cs.ItemData("ProcessFTPWaitCode")
            cParameters.Clear()

            ' This runs before FTPScript and BatchFileScript are read, so the parameters below
            ' take the scripts as they stand after this call.
            CType(s, FTPCRObjectIcon).BuildScripts()
            ' The script is split on line feeds and turned into variable-assignment code named
            ' Output1. The batch file script below uses Output2 and additionally passes "File2".
            cParameters.Add(New CRParameter("FTPFILECODE", Me.BuildTextToVariableCode(CType(s, FTPCRObjectIcon).FTPScript, Chr(10).ToString, "Output1", "")))
            cParameters.Add(New CRParameter("FTPFILENAME", CType(s, FTPCRObjectIcon).GetFTPFileName))
            cParameters.Add(New CRParameter("BATCHFILECODE", Me.BuildTextToVariableCode(CType(s, FTPCRObjectIcon).BatchFileScript, Chr(10).ToString, "Output2", "File2")))
            ' Each double quote is doubled so the path can sit inside a quoted string in the
            ' generated code; for example, a "b" becomes a ""b"".
            cParameters.Add(New CRParameter("BATCHFILENAME", CType(s, FTPCRObjectIcon).GetBatchFileName.Replace("""", """""")))
            cParameters.Add(New CRParameter("OUTPUTFILENAME", CType(s, FTPCRObjectIcon).GetOutputFileName))
            cParameters.Add(New CRParameter("EXECDESC", s.Name))
            ' For FTP steps, tail output and timeout are fixed at "0" instead of being read from
            ' the icon.
            cParameters.Add(New CRParameter("EXECTAILOUTPUT", "0"))
            cParameters.Add(New CRParameter("EXECTIMEOUT", "0"))
            ' PRCCOUNT is filled with the icon's Alias, not with a running counter.
            cParameters.Add(New CRParameter("PRCCOUNT", s.Alias))

            ' pf is shared state. Its Parameters are attached only for this Replace and reset to
            ' Nothing afterwards, so the next template cannot pick up these values.
            pf.Parameters = cParameters
            pObject = pf.Replace(cItem.GetCode)
            psbBuildText.Append(pObject & strEOL)
            pf.Parameters = Nothing
        End If

        Return psbBuildText.ToString
    End Function

    ''' <summary>
    ''' Emits the "MailCodeOnFinished" block only for a Mail icon whose Enabled value converts to
    ''' True with CBool. Otherwise it returns an empty string.
    ''' </summary>
    Private Function BuildBATCHMailCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim cParameters As New CRParametersCollection

        Dim cItem As CRCodeItem
        Dim pObject As String
        Dim psbBuildText As New StringBuilder
        Dim strEOL As String = vbCrLf
        Dim sql As New SQLBuilder(s)

        If TypeOf s Is MailCRObjectIcon AndAlso CBool(CType(s, MailCRObjectIcon).Enabled) Then
            'do send mail if selected
            cItem = cs.ItemData("MailCodeOnFinished")
            cParameters.Clear()
            ' The empty collection is dropped and replaced by the one returned from
            ' BuildMailObjectParameters, which supplies every mail template value.
            cParameters = Nothing
            cParameters = Me.BuildMailObjectParameters(s)

            pf.Parameters = cParameters
            pObject = pf.Replace(cItem.GetCode)
            psbBuildText.Append(pObject & strEOL)
            pf.Parameters = Nothing
        End If

        Return psbBuildText.ToString
    End Function

    ''' <summary>
    ''' Emits up to three blocks in a fixed order: the run step, then an FTP block if
    ''' FTPObject.DoFTP is set, then a mail block if MailObject.m_DoMail converts to True. s must be
    ''' a DataBeaconCRObjectIcon, because each CType throws InvalidCastException for any other type.
    ''' </summary>
    Private Function BuildBATCHDataBeaconCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions, ByVal ProcessCount As Integer) As String
        Dim cParameters As New CRParametersCollection

        Dim cItem As CRCodeItem
        Dim pObject As String
        Dim psbBuildText As New StringBuilder
        Dim iProcessCount As Integer
        Dim strEOL As String = vbCrLf

        'do the object
        iProcessCount = ProcessCount
        ' NoWait selects the template that starts the process without waiting; every other
        ' WaitType selects the waiting template.
        If CType(s, DataBeaconCRObjectIcon).WaitType = DataBeaconCRObjectIcon.DataBeaconWaitTypes.NoWait Then
            cItem = cs.ItemData("ProcessNoWaitCode")
        Else
            cItem = cs.ItemData("ProcessWaitCode")
        End If
        cParameters.Clear()

        ' This is called before Command and CommandLineArguments are read, so both parameters
        ' reflect the command it assembles.
        CType(s, DataBeaconCRObjectIcon).BuildFullCommand()
        cParameters.Add(New CRParameter("EXECDESC", s.Name))
        cParameters.Add(New CRParameter("EXECCMD", CType(s, DataBeaconCRObjectIcon).Command.Replace("""", """""")))
        cParameters.Add(New CRParameter("EXECCMDLINE", CType(s, DataBeaconCRObjectIcon).CommandLineArguments.Replace("""", """""")))
        ' TailOutput and Timeout are converted with CStr, because template parameters are strings.
        cParameters.Add(New CRParameter("EXECTAILOUTPUT", CStr(CType(s, DataBeaconCRObjectIcon).TailOutput)))
        cParameters.Add(New CRParameter("EXECTIMEOUT", CStr(CType(s, DataBeaconCRObjectIcon).Timeout)))
        cParameters.Add(New CRParameter("PRCCOUNT", s.Alias))

        pf.Parameters = cParameters
        pObject = pf.Replace(cItem.GetCode)
        psbBuildText.Append(pObject & strEOL)
        pf.Parameters = Nothing

        'Check for FTP
        iProcessCount += 1
        If CType(s, DataBeaconCRObjectIcon).FTPObject.DoFTP Then
            ' The FTP block reuses the template and parameter names of BuildBATCHFTPCode but reads
            ' the scripts from the DataBeacon's FTPObject.
            cItem = cs.ItemData("ProcessFTPWaitCode")
            cParameters.Clear()

            cParameters.Add(New CRParameter("FTPFILECODE", Me.BuildTextToVariableCode(CType(s, DataBeaconCRObjectIcon).FTPObject.FTPScript, Chr(10).ToString, "Output1", "")))
            cParameters.Add(New CRParameter("FTPFILENAME", CType(s, DataBeaconCRObjectIcon).GetFTPFileName))
            cParameters.Add(New CRParameter("BATCHFILECODE", Me.BuildTextToVariableCode(CType(s, DataBeaconCRObjectIcon).FTPObject.FTPBatchFileCode, Chr(10).ToString, "Output2", "File2")))
            cParameters.Add(New CRParameter("BATCHFILENAME", CType(s, DataBeaconCRObjectIcon).GetBatchFileName.Replace("""", """""")))
            cParameters.Add(New CRParameter("OUTPUTFILENAME", CType(s, DataBeaconCRObjectIcon).GetOutputFileName))
            ' The description is prefixed so the FTP step can be told apart from the main step; an
            ' icon named Load1 gives "DataBeacon FTP for Load1".
            cParameters.Add(New CRParameter("EXECDESC", "DataBeacon FTP for " & s.Name))
            cParameters.Add(New CRParameter("EXECTAILOUTPUT", "0"))
            cParameters.Add(New CRParameter("EXECTIMEOUT", "0"))
            cParameters.Add(New CRParameter("PRCCOUNT", s.Alias))

            pf.Parameters = cParameters
            pObject = pf.Replace(cItem.GetCode)
            psbBuildText.Append(pObject & strEOL)
            pf.Parameters = Nothing
            iProcessCount += 1
        End If

        If CBool(CType(s, DataBeaconCRObjectIcon).MailObject.m_DoMail) Then
            'do send mail if selected
            cItem = cs.ItemData("MailCodeOnFinished")
            cParameters.Clear()
            cParameters = Nothing
            ' The mail parameters come from the DataBeacon's own mail settings through
            ' BuildMailObjectFromDataBeacon.
            cParameters = Me.BuildMailObjectFromDataBeacon(s)

            pf.Parameters = cParameters
            pObject = pf.Replace(cItem.GetCode)
            psbBuildText.Append(pObject & strEOL)
            pf.Parameters = Nothing
        End If

        Return psbBuildText.ToString
    End Function

    ''' <summary>
    ''' Builds the wait-for-jobs step as a fixed sequence of blocks: init vars, one add block per
    ''' selected job, check jobs, notify header, an optional e-mail, notify footer and an optional
    ''' abort. Most blocks receive the icon's Alias as ALIAS. The one shared cParameters object is
    ''' emptied with Clear before each block, so values never carry over.
    ''' </summary>
    Private Function BuildBATCHWaitForJobsCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions, ByVal ProcessCount As Integer) As String
        Dim cParameters As New CRParametersCollection

        Dim cItem As CRCodeItem
        Dim pObject As String
        Dim psbBuildText As New StringBuilder
        Dim iProcessCount As Integer
        Dim strEOL As String = vbCrLf

        iProcessCount = ProcessCount
        'reset the job stack
        cItem = cs.ItemData("SeqBATCHWFJInitVars")
        cParameters.Clear()

        ' pf.Parameters is cleared before the collection is refilled, so pf never refers to a
        ' half-built set while the parameters are added.
        pf.Parameters = Nothing
        cParameters.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = cParameters
        pObject = pf.Replace(cItem.GetCode)
        psbBuildText.Append(pObject & strEOL)

        'add jobs to the stack
        Dim Job As String
        ' Adds one block per entry in InternalSelectedJobs, in list order. An empty list emits
        ' none, and a repeated job name emits a repeated block.
        For Each Job In CType(s, BATCHWaitForJobsCRObjectIcon).InternalSelectedJobs
            cItem = cs.ItemData("SeqBATCHWFJAddJobToWaitFor")
            cParameters.Clear()

            pf.Parameters = Nothing
            cParameters.Add(New CRParameter("ALIAS", s.Alias))
            cParameters.Add(New CRParameter("JOBNAME", Job))
            pf.Parameters = cParameters
            pObject = pf.Replace(cItem.GetCode)
            psbBuildText.Append(pObject & strEOL)
        Next
        'build the start
        cItem = cs.ItemData("SeqBATCHWFJCheckJobs")
        cParameters.Clear()

        pf.Parameters = Nothing
        cParameters.Add(New CRParameter("ALIAS", s.Alias))
        ' NUMSECONDS is the polling interval from CheckEveryXSeconds. SEQJOBNAME is the current
        ' design's name, not the name of a waited-on job.
        cParameters.Add(New CRParameter("NUMSECONDS", CStr(CType(s, BATCHWaitForJobsCRObjectIcon).CheckEveryXSeconds)))
        cParameters.Add(New CRParameter("SEQJOBNAME", Me.pdoc.DesignName))
        pf.Parameters = cParameters
        pObject = pf.Replace(cItem.GetCode)
        psbBuildText.Append(pObject & strEOL)

        'Build the send Notifications
        cItem = cs.ItemData("SeqBATCHWFJNotifyHeader")
        cParameters.Clear()

        pf.Parameters = Nothing
        cParameters.Add(New CRParameter("ALIAS", s.Alias))
        cParameters.Add(New CRParameter("OBJECTDESC", s.Name))
        pf.Parameters = cParameters
        pObject = pf.Replace(cItem.GetCode)
        psbBuildText.Append(pObject & strEOL)

        ' The e-mail block is emitted only when the abort notification profile has m_DoMail set;
        ' the header and footer are emitted regardless.
        If CType(s, BATCHWaitForJobsCRObjectIcon).NotifyOnAbortInternal.m_DoMail Then
            cItem = cs.ItemData("SeqBATCHWFJSendEmail")
            cParameters.Clear()

            pf.Parameters = Nothing
            cParameters.Add(New CRParameter("JOBNAME", Me.pdoc.DesignName))

            Dim profile As visMailObject = CType(s, BATCHWaitForJobsCRObjectIcon).NotifyOnAbortInternal
            Dim rstr As String = "MailMemo"
            ' The memo is split on line feeds. Each piece loses its carriage return, has its
            ' quotes doubled and becomes one generated line that appends to MailMemo. For example,
            ' Hi CRLF Say "ok" yields MailMemo = MailMemo + "Hi" + Environment.Newline, then
            ' MailMemo = MailMemo + "Say ""ok""" + Environment.Newline. An empty memo still yields
            ' one line that appends "".
            Dim MemoLines As String() = CType(s, BATCHWaitForJobsCRObjectIcon).NotifyOnAbortInternal.m_Memo.Split(CType(Chr(10), Char))
            Dim Memo As String = ""
            For Each MemoLine As String In MemoLines
                Memo &= rstr & " = " & rstr & " + """ & MemoLine.Replace(vbCr, "").Replace("""", """""") & """ + Environment.Newline" & Environment.NewLine
            Next

            cParameters.Add(New CRParameter("MAILOBJECTBUILDMEMO", Memo))
            cParameters.Add(New CRParameter("SMTPSERVER", profile.m_SmtpServer))
            cParameters.Add(New CRParameter("FROMADDRESS", profile.m_From))
            cParameters.Add(New CRParameter("EMAILTOLIST", profile.m_To))
            cParameters.Add(New CRParameter("EMAILCCLIST", profile.m_CC))
            cParameters.Add(New CRParameter("EMAILBCCLIST", profile.m_BCC))
            cParameters.Add(New CRParameter("EMAILRE", profile.m_Re))

            pf.Parameters = cParameters
            pObject = pf.Replace(cItem.GetCode)
            psbBuildText.Append(pObject & strEOL)
        End If

        cItem = cs.ItemData("SeqBATCHWFJNotifyFooter")
        cParameters.Clear()

        pf.Parameters = Nothing
        cParameters.Add(New CRParameter("ALIAS", s.Alias))
        cParameters.Add(New CRParameter("OBJECTDESC", s.Name))
        pf.Parameters = cParameters
        pObject = pf.Replace(cItem.GetCode)
        psbBuildText.Append(pObject & strEOL)

        'build the end
        If CType(s, BATCHWaitForJobsCRObjectIcon).OnJobAbort = BATCHWaitForJobsCRObjectIcon.WaitForJobsOnAbortTypes.AbortJob Then
            cItem = cs.ItemData("SeqBATCHWFJAbortJob")
            cParameters.Clear()

            pf.Parameters = Nothing
            cParameters.Add(New CRParameter("ALIAS", s.Alias))
            cParameters.Add(New CRParameter("OBJECTDESC", s.Name))
            pf.Parameters = cParameters
            pObject = pf.Replace(cItem.GetCode)
            psbBuildText.Append(pObject & strEOL)
        End If

        Return psbBuildText.ToString
    End Function

    ''' <summary>
    ''' Collects the comment icons from pdoc.CRObjectArray in the order they appear there. If there
    ''' are none, it returns an empty collection rather than Nothing.
    ''' </summary>
    Public Function BuildCommentsArray() As CRCollectionCRObjectIcon
        Dim c As New CRCollectionCRObjectIcon
        Dim s As CRObjectIcon

        For Each s In pdoc.CRObjectArray
            If s.DataType = CRObjectIcon.DataTypes.COMMENT Then
                c.Add(CType(s, CommentCRObjectIcon))
            End If
        Next s

        s = Nothing

        'return the array
        Return c
    End Function

    ''' <summary>
    ''' Emits the "SeqBATCHSendStatusReport" block only when MailToInternal.m_DoMail is set, and
    ''' otherwise returns an empty string. The memo is turned into MailMemo assignment lines exactly
    ''' as in BuildBATCHWaitForJobsCode.
    ''' </summary>
    Private Function BuildBATCHStatusReportCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim cParameters As New CRParametersCollection

        Dim cItem As CRCodeItem
        Dim pObject As String
        Dim psbBuildText As New StringBuilder
        Dim strEOL As String = vbCrLf
        Dim sql As New SQLBuilder(s)

        If CType(s, BATCHStatusReportCRObjectIcon).MailToInternal.m_DoMail Then
            cItem = cs.ItemData("SeqBATCHSendStatusReport")
            cParameters.Clear()

            pf.Parameters = Nothing
            cParameters.Add(New CRParameter("JOBNAME", Me.pdoc.DesignName))

            Dim profile As visMailObject = CType(s, BATCHStatusReportCRObjectIcon).MailToInternal
            Dim rstr As String = "MailMemo"
            ' Splitting on line feed and stripping each carriage return handles memos with either
            ' LF or CRLF line endings.
            Dim MemoLines As String() = CType(s, BATCHStatusReportCRObjectIcon).MailToInternal.m_Memo.Split(CType(Chr(10), Char))
            Dim Memo As String = ""
            For Each MemoLine As String In MemoLines
                Memo &= rstr & " = " & rstr & " + """ & MemoLine.Replace(vbCr, "").Replace("""", """""") & """ + Environment.Newline" & Environment.NewLine
            Next

            cParameters.Add(New CRParameter("MAILOBJECTBUILDMEMO", Memo))
            cParameters.Add(New CRParameter("SMTPSERVER", profile.m_SmtpServer))
            cParameters.Add(New CRParameter("FROMADDRESS", profile.m_From))
            cParameters.Add(New CRParameter("EMAILTOLIST", profile.m_To))
            cParameters.Add(New CRParameter("EMAILCCLIST", profile.m_CC))
            cParameters.Add(New CRParameter("EMAILBCCLIST", profile.m_BCC))
            cParameters.Add(New CRParameter("EMAILRE", profile.m_Re))

            pf.Parameters = cParameters
            pObject = pf.Replace(cItem.GetCode)
            psbBuildText.Append(pObject & strEOL)
        End If

        Return psbBuildText.ToString
    End Function

    ''' <summary>
    ''' Returns the icons in the order given by BuildExecutionPath, matching each path entry against
    ''' icon Tags. Icons whose Tag is not in the path are left out. An icon is added once for each
    ''' path entry equal to its Tag. Each entry rescans the whole object array.
    ''' </summary>
    Public Function BuildXFORMArray() As CRCollectionCRObjectIcon
        Dim s As CRObjectIcon
        Dim Xforms As CRCollectionCRObjectIcon
        Dim ExecutionPath As ArrayList
        Dim strEOL As String = vbCrLf

        ExecutionPath = BuildExecutionPath()

        Xforms = New CRCollectionCRObjectIcon
        Dim m_Result As String
        ' When the path cannot be built, the method returns Nothing instead of an empty
        ' collection, so callers must test for Nothing.
        If ExecutionPath Is Nothing Then
            m_Result = ""
            m_Result = "Unable to build Execution Path" & strEOL
            m_Result += FatalError
            ' The error message box is shown only when running at the local instance location;
            ' elsewhere the failure is reported only through the Nothing result.
            If Me.m_InstanceLocation = InstanceLocations.Local Then MsgBox(m_Result, MsgBoxStyle.Exclamation, "Error!")
            Xforms = Nothing
            Return Xforms
        End If

        'add the objects in the order of the execution path
        For Each p As String In ExecutionPath
            For Each s In pdoc.CRObjectArray
                If p = s.Tag Then Xforms.Add(s)
            Next s
        Next

        Return Xforms
    End Function

    ''' <summary>
    ''' Gathers the run-before or run-after icons of the listed types, sorted by their
    ''' ExecutionOrder. BeforeOrAfterType is compared with the name of each icon's Execute enum
    ''' value, so it must match that member name exactly, with the same case. WithinSequence icons
    ''' are always excluded.
    ''' </summary>
    Public Function BuildExecsArray(ByVal BeforeOrAfterType As String) As CRCollectionCRObjectIcon

        Dim IN_Execs As CRCollectionCRObjectIcon
        Dim Execs As SortedList
        Dim Exec As DictionaryEntry
        Dim s As CRObjectIcon

        IN_Execs = New CRCollectionCRObjectIcon
        Execs = New SortedList

        'go through all objects and add the ones outside the sequence to the stack
        For Each s In pdoc.CRObjectArray
            'do execute objects
            If s.DataType = CRObjectIcon.DataTypes.PrePostJob AndAlso _
                CType(s, ExecCRObjectIcon).Execute <> ExecCRObjectIcon.ExecRuntimes.WithinSequence AndAlso _
                CType(s, ExecCRObjectIcon).Execute.ToString = BeforeOrAfterType Then
                ' All the types share one SortedList keyed on ExecutionOrder, so they are
                ' interleaved by that number. Two matching icons with equal ExecutionOrder make
                ' SortedList.Add throw ArgumentException.
                Execs.Add(CType(s, ExecCRObjectIcon).ExecutionOrder, s)
            End If
            If s.DataType = CRObjectIcon.DataTypes.BEACON AndAlso _
                CType(s, DataBeaconCRObjectIcon).Execute <> DataBeaconCRObjectIcon.DataBeaconRuntimes.WithinSequence AndAlso _
                CType(s, DataBeaconCRObjectIcon).Execute.ToString = BeforeOrAfterType Then
                Execs.Add(CType(s, DataBeaconCRObjectIcon).ExecutionOrder, s)
            End If
            If s.DataType = CRObjectIcon.DataTypes.FTP AndAlso _
                CType(s, FTPCRObjectIcon).Execute <> FTPCRObjectIcon.FTPRuntimes.WithinSequence AndAlso _
                CType(s, FTPCRObjectIcon).Execute.ToString = BeforeOrAfterType Then
                Execs.Add(CType(s, FTPCRObjectIcon).ExecutionOrder, s)
            End If
            If s.DataType = CRObjectIcon.DataTypes.TDSP AndAlso _
                CType(s, TDSPCRObjectIcon).Execute <> TDSPCRObjectIcon.TDSPExecute.WithinSequence AndAlso _
                CType(s, TDSPCRObjectIcon).Execute.ToString = BeforeOrAfterType Then
                Execs.Add(CType(s, TDSPCRObjectIcon).ExecutionOrder, s)
            End If
            If s.DataType = CRObjectIcon.DataTypes.TDFLSA AndAlso _
                CType(s, TDFLSACRObjectIcon).Execute <> TDFLSACRObjectIcon.TDFLSARuntimes.WithinSequence AndAlso _
                CType(s, TDFLSACRObjectIcon).Execute.ToString = BeforeOrAfterType Then
                Execs.Add(CType(s, TDFLSACRObjectIcon).ExecutionOrder, s)
            End If
            If s.DataType = CRObjectIcon.DataTypes.TDMLSA AndAlso _
                CType(s, TDMLSACRObjectIcon).Execute <> TDMLSACRObjectIcon.TDMLSARuntimes.WithinSequence AndAlso _
                CType(s, TDMLSACRObjectIcon).Execute.ToString = BeforeOrAfterType Then
                Execs.Add(CType(s, TDMLSACRObjectIcon).ExecutionOrder, s)
            End If
            If s.DataType = CRObjectIcon.DataTypes.NZBULKSA AndAlso _
                CType(s, NZBULKSACRObjectIcon).Execute <> NZBULKSACRObjectIcon.NZBULKSARuntimes.WithinSequence AndAlso _
                CType(s, NZBULKSACRObjectIcon).Execute.ToString = BeforeOrAfterType Then
                Execs.Add(CType(s, NZBULKSACRObjectIcon).ExecutionOrder, s)
            End If
            If s.DataType = CRObjectIcon.DataTypes.NZSP AndAlso _
                CType(s, NZSPCRObjectIcon).Execute <> NZSPCRObjectIcon.NZSPExecute.WithinSequence AndAlso _
                CType(s, NZSPCRObjectIcon).Execute.ToString = BeforeOrAfterType Then
                Execs.Add(CType(s, NZSPCRObjectIcon).ExecutionOrder, s)
            End If
            If s.DataType = CRObjectIcon.DataTypes.DB2PROC AndAlso _
                CType(s, DB2SPCRObjectIcon).Execute <> DB2SPCRObjectIcon.DB2SPExecute.WithinSequence AndAlso _
                CType(s, DB2SPCRObjectIcon).Execute.ToString = BeforeOrAfterType Then
                Execs.Add(CType(s, DB2SPCRObjectIcon).ExecutionOrder, s)
            End If
            If s.DataType = CRObjectIcon.DataTypes.RETAILLINK AndAlso _
                CType(s, WRLCRObjectIcon).Execute <> WRLCRObjectIcon.WRLRuntimes.WithinSequence AndAlso _
                CType(s, WRLCRObjectIcon).Execute.ToString = BeforeOrAfterType Then
                Execs.Add(CType(s, WRLCRObjectIcon).ExecutionOrder, s)
            End If
            If s.DataType = CRObjectIcon.DataTypes.RUNSQL AndAlso _
                CType(s, RunSQLCRObjectIcon).Execute <> RunSQLCRObjectIcon.RunSQLRuntimes.WithinSequence AndAlso _
                CType(s, RunSQLCRObjectIcon).Execute.ToString = BeforeOrAfterType Then
                Execs.Add(CType(s, RunSQLCRObjectIcon).ExecutionOrder, s)
            End If
        Next s

        'do the exec list
        For Each Exec In Execs

            'do the object
            If TypeOf Exec.Value Is ExecCRObjectIcon Then IN_Execs.Add(CType(Exec.Value, ExecCRObjectIcon))
            If TypeOf Exec.Value Is DataBeaconCRObjectIcon Then IN_Execs.Add(CType(Exec.Value, DataBeaconCRObjectIcon))
            If TypeOf Exec.Value Is FTPCRObjectIcon Then IN_Execs.Add(CType(Exec.Value, FTPCRObjectIcon))
            If TypeOf Exec.Value Is DB2SPCRObjectIcon Then IN_Execs.Add(CType(Exec.Value, DB2SPCRObjectIcon))
            If TypeOf Exec.Value Is WRLCRObjectIcon Then IN_Execs.Add(CType(Exec.Value, WRLCRObjectIcon))
            If TypeOf Exec.Value Is RunSQLCRObjectIcon Then IN_Execs.Add(CType(Exec.Value, RunSQLCRObjectIcon))
            If TypeOf Exec.Value Is TDFLSACRObjectIcon Then IN_Execs.Add(CType(Exec.Value, TDFLSACRObjectIcon))
            If TypeOf Exec.Value Is TDMLSACRObjectIcon Then IN_Execs.Add(CType(Exec.Value, TDMLSACRObjectIcon))
            If TypeOf Exec.Value Is TDSPCRObjectIcon Then IN_Execs.Add(CType(Exec.Value, TDSPCRObjectIcon))
            If TypeOf Exec.Value Is NZBULKSACRObjectIcon Then IN_Execs.Add(CType(Exec.Value, NZBULKSACRObjectIcon))
            If TypeOf Exec.Value Is NZSPCRObjectIcon Then IN_Execs.Add(CType(Exec.Value, NZSPCRObjectIcon))
        Next

        s = Nothing
        ' The sorted list is emptied and released once its contents have been copied into
        ' IN_Execs.
        Execs.Clear()
        Execs = Nothing

        'return the array
        Return IN_Execs
    End Function

    ''' <summary>
    ''' Gathers Mail icons whose SendWhen name equals BeforeOrAfterType, excluding WithinSequence,
    ''' and returns them ordered by Tag through a SortedList. Two matching mail icons with the same
    ''' Tag make SortedList.Add throw ArgumentException.
    ''' </summary>
    Private Function BuildMailsArray(ByVal BeforeOrAfterType As String) As CRCollectionCRObjectIcon
        Dim Execs As CRCollectionCRObjectIcon
        Dim StackOfWaits As SortedList
        Dim Exec As DictionaryEntry
        Dim s As CRObjectIcon

        Execs = New CRCollectionCRObjectIcon
        StackOfWaits = New SortedList

        'go through all objects and add the ones outside the sequence to the stack
        For Each s In pdoc.CRObjectArray
            If s.DataType = CRObjectIcon.DataTypes.MAIL AndAlso _
                CType(s, MailCRObjectIcon).SendWhen <> MailCRObjectIcon.MailSendWhenTypes.WithinSequence AndAlso _
                CType(s, MailCRObjectIcon).SendWhen.ToString = BeforeOrAfterType Then
                StackOfWaits.Add(CType(s, MailCRObjectIcon).Tag, s)
            End If
        Next s
        ' Enumerating the SortedList yields the mails in ascending Tag order, which becomes the
        ' order of the returned collection.
        For Each Exec In StackOfWaits
            Execs.Add(CType(Exec.Value, MailCRObjectIcon))
        Next

        s = Nothing
        StackOfWaits.Clear()
        StackOfWaits = Nothing

        Return Execs
    End Function

#Region " Build DB String Methods "


#End Region

#End Region

#End Region

End Class
End Namespace
