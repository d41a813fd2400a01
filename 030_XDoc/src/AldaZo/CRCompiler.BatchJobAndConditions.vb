' Generates Visual Basic source text for the steps of a batch flow: a batch-job step, a stop step,
' IF and ELSEIF call sites, and the function wrappers that hold the user's condition code. Each
' builder takes a named template from the CRCodeItemCollection and fills it through the shared
' CRParameterFunctions: clear the reusable CRParametersCollection, set pf.Parameters to Nothing,
' add the tokens, assign the collection, then call Replace. Every filled section is appended to a
' StringBuilder followed by a newline, so the order of the appends is the order of the generated
' code. Before it emits anything, the batch-job builder resolves the referenced job's relative
' path and a parameter list. In a local instance it asks the server through a modal send-and-wait
' form; otherwise it reads the job-status and parameter files from disk.
Imports System.Text
Imports System.IO
Imports PelreTo.PririRia
Imports ActiproSoftware.SyntaxEditor
Imports LanraTor.LanraTor
Imports ERPConnect20
Imports System.Data.OleDb
Imports System.Xml
Imports System.Web.Mail

Namespace AldaZo
Partial Public Class CRCompiler

    ' The Design that will be compiled

#Region "Batch Job Specific Code"

    ''' <summary>
    ''' Returns the code for one batch-job step, assembled in this order: header, set-parameter
    ''' statements, run-wait or no-wait call, status check, log report, failure log, optional abort
    ''' email, optional abort sequence, check footer, optional completion email, and job footer. s
    ''' is cast to BATCHJobCRObjectIcon throughout. After the lookup, s2 holds the referenced job's
    ''' relative path and s3 holds the path of the job entry named like the current design.
    ''' </summary>
    Private Function BuildBATCHJobCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

        Dim fo As String
        Dim S1 As String
        Dim ci As CRCodeItem
        Dim link As CRProcessCommand
        Dim sb As New StringBuilder
        ' Every section is appended with c after it, so sections are separated by a line break.
        Dim c As String = vbNewLine
        Dim ss As SQLBuilder
        Dim smf As CRSendAndWaitForm
        Dim jp As String
        Dim ja As String
        Dim jfound As Boolean
        Dim jobs As String
        Dim jws As CRJobWorld
        Dim jps As CRParameterFunctions
        Dim plist As CRParametersCollection

        Dim psend As String
        Dim appdompath As String
        Dim JobStatusFileName As String
        Dim JobStatusDomainJobPath As String
        Dim xps As New CRParametersCollection
        Dim cs1 As CRObjectIcon

        Dim jsf As CRJobStatusFunctions
        Dim jl As CRJobStatusCollection
        Dim j As CRJobStatus
        Dim i As CRParameter

        ' plist starts as Nothing so the set-parameter loop further down is skipped when no
        ' parameter list is obtained.
        smf = Nothing
        plist = Nothing
        Dim fm As CRSimpleMessage
        Dim s2 As String
        Dim s3 As String = ""
        jobs = ""
        s2 = ""
        ' jfound is set only in the local branch, and only when the server's list contains the
        ' referenced job's name.
        jfound = False

        ' Need to load the ParameterFunctionList to find what
        ' the alias's jobpath is
        ' Since the job list has the most current info, and not the
        ' current job, always use the job list to overwrite the 
        ' path that will be in the parameters file

        ss = New SQLBuilder(s)

        ' Set the JobStatusFilePath

        appdompath = Me.AppDomain.m_FilePath
        ' Adds a separator only when one is missing. For example, m_FilePath C:\Apps and domain
        ' Sales give C:\Apps\Sales, and the status file becomes C:\Apps\Sales\CRJobStatus.xml.
        If appdompath.Chars(appdompath.Length - 1) <> "\" Then
            appdompath += "\"
        End If
        appdompath += Me.AppDomain.m_ApplicationDomainName

        JobStatusFileName = appdompath & "\CRJobStatus.xml"

        ' Load the parameter file

        ' If Run Local -- Use the server JobStatus file
        If Me.m_InstanceLocation = InstanceLocations.Local Then
            ' In a local instance the status file is on the server, so its path is sent in an
            ' ADMIN_REQUESTJOBSTATUSFILE request, and the form waits for a PROCESSJOBSTATUSFILE
            ' reply.
            Try
                smf = New CRSendAndWaitForm(s.XDocument.ConnectionPointer, s.XDocument.ServerWaitTime)
                link = New CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE", CRProcessCommand.CRCommandState.Request)
                fm = New CRSimpleMessage(JobStatusFileName)
                link.ObjectToProcess = fm

                smf.SendObject = link
                smf.SendOnShowDialog = True
                smf.ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
                ' ShowDialog blocks until a reply arrives or the wait time passes, and
                ' TimedOutFlag reports which of the two happened.
                smf.ShowDialog()
                ' If the request timed out, returned nothing, or returned another type, the list
                ' is not read and jfound stays False, so the exception below is thrown.
                If smf.TimedOutFlag = False AndAlso _
                    Not (smf.ReturnObject Is Nothing) AndAlso TypeOf smf.ReturnObject Is CRProcessCommand Then

                    link = DirectCast(smf.ReturnObject, CRProcessCommand)

                    If TypeOf link.ObjectToProcess Is CRJobStatusCollection Then
                        jl = DirectCast(link.ObjectToProcess, CRJobStatusCollection)

                        s2 = ""
                        s3 = ""

                        ' Names are compared trimmed and upper-cased, so " load " matches "LOAD".
                        ' When several entries match, the last one wins.
                        For Each j In jl
                            If j.JobName.ToUpper.Trim = DirectCast(s, BATCHJobCRObjectIcon).JobName.ToUpper.Trim Then
                                s2 = j.JobPath
                                jfound = True
                            End If
                            ' s3 stays empty when no entry carries the current design's name.
                            If j.JobName.ToUpper.Trim = s.XDocument.DesignName.ToUpper.Trim Then
                                s3 = j.JobPath
                            End If
                        Next j
                    End If
                End If

                ' A referenced job that the server does not know stops compilation, with a message
                ' telling the user to re-select the job and compile again.
                If jfound = False Then
                    Throw New ApplicationException("The job " & DirectCast(s, BATCHJobCRObjectIcon).JobName & " is referenced, but it cannot be found on the server.  Please resolve this by re-selecting the job in the properties, and then re-compiling the job")
                Else
                    ' When the matching entry has no path, the relative path stored on the icon is
                    ' used instead.
                    If s2 Is Nothing Then
                        s2 = ""
                    End If

                    If s2.Trim = "" Then
                        s2 = DirectCast(s, BATCHJobCRObjectIcon).RelativePath
                    End If

                    ' The job world is built from the design name, its path s3 and the application
                    ' domain, and it supplies the name of the parameter file requested next.
                    jws = New CRJobWorld(s.XDocument.DesignName, s3, Me.AppDomain.m_ApplicationDomainName, Me.AppDomain.m_FilePath)

                    ' The first form is torn down before the second request, because each form
                    ' carries one send object and one expected reply command.
                    smf.Reset(s.XDocument.ConnectionPointer, s.XDocument.ServerWaitTime)
                    smf.UnHookEvents()
                    smf.Dispose()
                    smf = Nothing

                    smf = New CRSendAndWaitForm(s.XDocument.ConnectionPointer, s.XDocument.ServerWaitTime)
                    fm = New CRSimpleMessage(jws.ParameterFileName)
                    link = New CRProcessCommand("ADMIN_REQUESTJOBPARAMETERS", CRProcessCommand.CRCommandState.Request)
                    link.ObjectToProcess = fm

                    ' plist stays Nothing unless the reply is a CRParametersCollection, in which
                    ' case no set-parameter statements are generated.
                    plist = Nothing

                    smf.SendObject = link
                    smf.SendOnShowDialog = True
                    smf.ExpectedReturnCommand = "PROCESSJOBPARAMETERS"
                    smf.ShowDialog()

                    If smf.TimedOutFlag = False AndAlso _
                       Not smf.ReturnObject Is Nothing AndAlso TypeOf smf.ReturnObject Is CRProcessCommand Then

                        Dim tpl As Object = DirectCast(smf.ReturnObject, CRProcessCommand).ObjectToProcess
                        If TypeOf tpl Is CRParametersCollection Then
                            plist = DirectCast(tpl, CRParametersCollection)
                        End If
                    End If
                End If

            Catch ex As Exception
                ' The error is shown to the user and then rethrown, so the whole compilation
                ' stops.
                If Me.m_InstanceLocation = InstanceLocations.Local Then
                    MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
                End If
                Throw
            Finally
                ' Runs on both success and failure, unhooking the form's events before disposing
                ' it.
                smf.Reset(s.XDocument.ConnectionPointer, s.XDocument.ServerWaitTime)
                smf.UnHookEvents()
                smf.Dispose()
                smf = Nothing
            End Try
            ' Skips the file-based lookup; the values of s2 and plist obtained from the server go
            ' straight to code generation.
            GoTo Quit
        End If

        ' Outside a local instance, the job-status file is read directly from the application
        ' domain folder.
        jsf = New CRJobStatusFunctions(JobStatusFileName, 30)

        jsf.LoadJobStatusList()

        jl = jsf.JobStatusCollection

        jobs = ""
        s2 = ""

        ' Uses the same matching as the server branch, but here a missing referenced job is not an
        ' error: s2 stays empty and falls back to the icon's relative path below.
        For Each j In jl
            If j.JobName.ToUpper.Trim = DirectCast(s, BATCHJobCRObjectIcon).JobName.ToUpper.Trim Then
                s2 = j.JobPath
            End If
            If j.JobName.ToUpper.Trim = Me.pdoc.DesignName.ToUpper.Trim Then
                s3 = j.JobPath
            End If
        Next j

        ' The status list is released once both paths have been read from it.
        If jsf Is Nothing = False Then
            jsf.Cleanup()
            jsf = Nothing
        End If

        If s2 Is Nothing Then
            s2 = ""
        End If

        If s2.Trim = "" Then
            s2 = DirectCast(s, BATCHJobCRObjectIcon).RelativePath
        End If

        jws = New CRJobWorld(Me.pdoc.DesignName, s3, Me.AppDomain.m_ApplicationDomainName, Me.AppDomain.m_FilePath)

        ' The parameters come from the file named by the job world for the current design and its
        ' path s3.
        jps = New CRParameterFunctions(jws.ParameterFileName, 720)
        jps.LoadParameterList()
        plist = jps.Parameters

' Both lookup branches join here with s2 and plist set, and code generation starts.
Quit:

        ' The header template receives the alias, job name, resolved relative path, application
        ' domain name and domain path.
        ci = cs.ItemData("SeqBATCHJobHeader")

        ' Clearing xps and resetting pf.Parameters before filling keeps the tokens of the previous
        ' section from carrying into this one; every later section repeats this step.
        xps.Clear()
        pf.Parameters = Nothing

        xps.Add(New CRParameter("ALIAS", s.Alias))
        xps.Add(New CRParameter("JOBNAME", DirectCast(s, BATCHJobCRObjectIcon).JobName))
        xps.Add(New CRParameter("RELATIVEPATH", s2))
        xps.Add(New CRParameter("APPDOMAINNAME", Me.AppDomain.m_ApplicationDomainName))
        xps.Add(New CRParameter("APPDOMAINPATH", Me.AppDomain.m_FilePath))

        pf.Parameters = xps

        ' Replace fills the template text from GetCode with the values just assigned, and the
        ' result becomes the next section of the output.
        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        If plist Is Nothing = False Then
            ' One set-parameter section is emitted per parameter. PARAMVARIABLE is an expression
            ' in the generated code: parameter Region yields CRParam.Replace("<CRP>Region</CRP>"),
            ' so the value is looked up when that code runs, not at compile time.
            For Each i In plist
                ci = cs.ItemData("SeqBATCHJobSetParameter")
                xps.Clear()
                pf.Parameters = Nothing
                xps.Add(New CRParameter("PARAMNAME", i.pName))
                xps.Add(New CRParameter("PARAMVARIABLE", "CRParam.Replace(" & Chr(34) & "<CRP>" & i.pName & "</CRP>" & Chr(34) & ")"))
                pf.Parameters = xps
                S1 = pf.Replace(ci.GetCode)
                sb.Append(S1 & c)
            Next i
        End If

        ' Finally append the code for the type
        If DirectCast(s, BATCHJobCRObjectIcon).WaitType = BATCHJobCRObjectIcon.BatchJobWaitTypes.RunWait Then
            ' Only RunWait selects the waiting template; every other wait type gets the no-wait
            ' template, and both receive the same three values.
            ci = cs.ItemData("SeqBATCHJobRunWaitCode")
            xps.Clear()
            pf.Parameters = Nothing

            xps.Add(New CRParameter("ALIAS", s.Alias))
            xps.Add(New CRParameter("BATCHJOBNAME", pdoc.DesignName))
            xps.Add(New CRParameter("JOBNAME", DirectCast(s, BATCHJobCRObjectIcon).JobName))

            pf.Parameters = xps

            S1 = pf.Replace(ci.GetCode)
            sb.Append(S1 & c)
        Else
            ci = cs.ItemData("SeqBATCHJobNoWaitCode")
            xps.Clear()
            pf.Parameters = Nothing

            xps.Add(New CRParameter("ALIAS", s.Alias))
            xps.Add(New CRParameter("BATCHJOBNAME", pdoc.DesignName))
            xps.Add(New CRParameter("JOBNAME", DirectCast(s, BATCHJobCRObjectIcon).JobName))

            pf.Parameters = xps

            S1 = pf.Replace(ci.GetCode)
            sb.Append(S1 & c)
        End If

        ' Finally append the code for the type
        ci = cs.ItemData("SeqBATCHJobCheckStatusHeader")
        ' The status-check header is filled with the step's alias and the job name.
        xps.Clear()
        pf.Parameters = Nothing

        xps.Add(New CRParameter("ALIAS", s.Alias))
        xps.Add(New CRParameter("JOBNAME", DirectCast(s, BATCHJobCRObjectIcon).JobName))

        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        ' Finally append the code for the type
        ci = cs.ItemData("SeqBATCHJobCheckStatusLogReport")
        xps.Clear()
        pf.Parameters = Nothing

        xps.Add(New CRParameter("JOBNAME", DirectCast(s, BATCHJobCRObjectIcon).JobName))

        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        ' The failure is logged as Fatal when the step's abort setting is AbortJob, and as Warning
        ' for any other setting.
        ci = cs.ItemData("SeqBATCHJobCheckStatusLogFailure")
        xps.Clear()
        pf.Parameters = Nothing

        xps.Add(New CRParameter("BATCHJOBNAME", pdoc.DesignName))
        If DirectCast(s, BATCHJobCRObjectIcon).OnJobAbort = BATCHJobCRObjectIcon.BatchJobOnAbortTypes.AbortJob Then
            xps.Add(New CRParameter("LOGTYPE", "Fatal"))
        Else
            xps.Add(New CRParameter("LOGTYPE", "Warning"))
        End If
        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)


        ' If OnJobAbort...
        If DirectCast(s, BATCHJobCRObjectIcon).NotifyOnAbortInternal.m_DoMail = True Then
            ' The abort email section is generated only when mail is enabled in the abort
            ' notification settings.
            ci = cs.ItemData("SeqBATCHJobCheckStatusSendEmail")
            xps.Clear()
            pf.Parameters = Nothing

            xps.Add(New CRParameter("JOBNAME", DirectCast(s, BATCHJobCRObjectIcon).JobName))


            ' {MailMemo = MailMemo + "value" + "m_Memo Line1"}
            ' build m_Memo Line1 part
            Dim MailMemo As visMailObject = DirectCast(s, BATCHJobCRObjectIcon).NotifyOnAbortInternal
            Dim sMemoVarName As String = "MailMemo"
            ' The memo is split on LF, and each line becomes one statement in the generated code.
            ' For example, memo "A" LF "B" gives MailMemo = MailMemo + "A" + Environment.Newline
            ' followed by the same statement for "B". A CR is dropped and a double quote is doubled.
            Dim lines() As String = DirectCast(s, BATCHJobCRObjectIcon).NotifyOnAbortInternal.m_Memo.Split(ControlChars.Lf)
            ' The statements built here fill the MAILOBJECTBUILDMEMO token. An empty memo still
            ' yields one statement that appends an empty string and a newline.
            Dim MailObjectBuildMemo As String = ""
            For Each line As String In lines
                MailObjectBuildMemo &= sMemoVarName & " = " & sMemoVarName & " + " & Chr(34) & line.Replace(vbCr, "").Replace("""", """""") & Chr(34) & " + Environment.Newline" + Environment.NewLine
            Next

            xps.Add(New CRParameter("MAILOBJECTBUILDMEMO", MailObjectBuildMemo))
            ' A single quote placed in front of a template line comments that line out in the
            ' generated VB. The job-log part therefore stays active only when m_SendJobLogInEmail
            ' is True.
            If DirectCast(s, BATCHJobCRObjectIcon).NotifyOnAbortInternal.m_SendJobLogInEmail Then
                xps.Add(New CRParameter("CTOCOMMENT", ""))
            Else
                xps.Add(New CRParameter("CTOCOMMENT", "'"))
            End If
            ' The server, sender, recipient lists and subject are inserted exactly as they are
            ' stored on the notification object.
            xps.Add(New CRParameter("SMTPSERVER", MailMemo.m_SmtpServer))
            xps.Add(New CRParameter("FROMADDRESS", MailMemo.m_From))
            xps.Add(New CRParameter("EMAILTOLIST", MailMemo.m_To))
            xps.Add(New CRParameter("EMAILCCLIST", MailMemo.m_CC))
            xps.Add(New CRParameter("EMAILBCCLIST", MailMemo.m_BCC))
            xps.Add(New CRParameter("EMAILRE", MailMemo.m_Re))

            pf.Parameters = xps

            S1 = pf.Replace(ci.GetCode)
            sb.Append(S1 & c)
        End If


        ' The abort sequence is emitted only for AbortJob; with any other setting the status check
        ' ends without it.
        If DirectCast(s, BATCHJobCRObjectIcon).OnJobAbort = BATCHJobCRObjectIcon.BatchJobOnAbortTypes.AbortJob Then
            ci = cs.ItemData("SeqBATCHJobCheckStatusAbortSeq")
            xps.Clear()
            pf.Parameters = Nothing

            xps.Add(New CRParameter("ALIAS", s.Alias))

            pf.Parameters = xps

            S1 = pf.Replace(ci.GetCode)
            sb.Append(S1 & c)

        End If

        ' Finally append the code for the type
        ci = cs.ItemData("SeqBATCHJobCheckStatusFooter")
        ' The check-status footer has no tokens, so its text is appended without Replace.
        sb.Append(ci.GetCode & c)

        'If NotifyOnCompletion
        If DirectCast(s, BATCHJobCRObjectIcon).NotifyOnCompletionInternal.m_DoMail = True Then

            ' The completion email gets its own header and footer around the same SendEmail
            ' template used for the abort email, filled here from the completion notification
            ' settings.
            ci = cs.ItemData("SeqBATCHJobSendFinishedEmailHeader")
            xps.Clear()
            pf.Parameters = Nothing

            xps.Add(New CRParameter("JOBNAME", DirectCast(s, BATCHJobCRObjectIcon).JobName))

            pf.Parameters = xps

            S1 = pf.Replace(ci.GetCode)
            sb.Append(S1 & c)


            ' Finally append the code for the type
            ci = cs.ItemData("SeqBATCHJobCheckStatusSendEmail")
            xps.Clear()
            pf.Parameters = Nothing

            xps.Add(New CRParameter("JOBNAME", DirectCast(s, BATCHJobCRObjectIcon).JobName))

            ' {MailMemo = MailMemo + "value" + "m_Memo Line1"}
            ' build m_Memo Line1 part
            Dim MailMemo As visMailObject = DirectCast(s, BATCHJobCRObjectIcon).NotifyOnCompletionInternal
            Dim sMemoVarName As String = "MailMemo"
            ' The memo is turned into statements exactly as for the abort email: split on LF, CR
            ' removed, and double quotes doubled.
            Dim lines() As String = DirectCast(s, BATCHJobCRObjectIcon).NotifyOnCompletionInternal.m_Memo.Split(ControlChars.Lf)
            Dim MailObjectBuildMemo As String = ""
            For Each line As String In lines
                MailObjectBuildMemo &= sMemoVarName & " = " & sMemoVarName & " + " & Chr(34) & line.Replace(vbCr, "").Replace("""", """""") & Chr(34) & " + Environment.Newline" + Environment.NewLine
            Next

            xps.Add(New CRParameter("MAILOBJECTBUILDMEMO", MailObjectBuildMemo))

            ' CTOCOMMENT works as in the abort email: an empty value keeps the job-log line, and a
            ' quote comments it out.
            If DirectCast(s, BATCHJobCRObjectIcon).NotifyOnCompletionInternal.m_SendJobLogInEmail Then
                xps.Add(New CRParameter("CTOCOMMENT", ""))
            Else
                xps.Add(New CRParameter("CTOCOMMENT", "'"))
            End If
            xps.Add(New CRParameter("SMTPSERVER", MailMemo.m_SmtpServer))
            xps.Add(New CRParameter("FROMADDRESS", MailMemo.m_From))
            xps.Add(New CRParameter("EMAILTOLIST", MailMemo.m_To))
            xps.Add(New CRParameter("EMAILCCLIST", MailMemo.m_CC))
            xps.Add(New CRParameter("EMAILBCCLIST", MailMemo.m_BCC))
            xps.Add(New CRParameter("EMAILRE", MailMemo.m_Re))

            pf.Parameters = xps

            S1 = pf.Replace(ci.GetCode)
            sb.Append(S1 & c)

            ' Finally append the code for the type
            ci = cs.ItemData("SeqBATCHJobSendFinishedEmailFooter")

            ' The finished-email footer has no tokens and is appended as is.
            sb.Append(ci.GetCode & c)

        End If

        ' Finally append the code for the type
        ci = cs.ItemData("SeqBATCHJobFooter")
        ' The job footer closes the step and takes the same three values as the run-wait and
        ' no-wait calls.
        xps.Clear()
        pf.Parameters = Nothing

        xps.Add(New CRParameter("ALIAS", s.Alias))
        xps.Add(New CRParameter("BATCHJOBNAME", pdoc.DesignName))
        xps.Add(New CRParameter("JOBNAME", DirectCast(s, BATCHJobCRObjectIcon).JobName))

        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        ' The sections are returned in the order they were appended.
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Returns the code for a stop step from a single template. With CurrentStatus, the
    ''' status-return line is commented out and its status text reads " - Commented Out". Finished,
    ''' Aborted and Stopped keep the line active and pass that word as RETURNSTATUSTYPE.
    ''' </summary>
    Private Function BuildBATCHStopCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

        Dim S1 As String
        Dim ci As CRCodeItem
        Dim sb As New StringBuilder
        Dim c As String = vbNewLine
        Dim ss As SQLBuilder
        Dim xps As New CRParametersCollection

        ss = New SQLBuilder(s)

        ci = cs.ItemData("SeqBATCHStopReturnFinalStatus")
        xps.Clear()
        pf.Parameters = Nothing
        If DirectCast(s, BATCHStopCRObjectIcon).StopStatusAs = BATCHStopCRObjectIcon.StopStatusTypes.CurrentStatus Then
            xps.Add(New CRParameter("CTOCOMMENT", "'"))
            xps.Add(New CRParameter("RETURNSTATUSTYPE", " - Commented Out"))
        Else
            xps.Add(New CRParameter("CTOCOMMENT", ""))
            ' A StopStatusAs value other than these three adds no RETURNSTATUSTYPE token.
            Select Case DirectCast(s, BATCHStopCRObjectIcon).StopStatusAs
                Case BATCHStopCRObjectIcon.StopStatusTypes.Finished
                    xps.Add(New CRParameter("RETURNSTATUSTYPE", "Finished"))
                Case BATCHStopCRObjectIcon.StopStatusTypes.Aborted
                    xps.Add(New CRParameter("RETURNSTATUSTYPE", "Aborted"))
                Case BATCHStopCRObjectIcon.StopStatusTypes.Stopped
                    xps.Add(New CRParameter("RETURNSTATUSTYPE", "Stopped"))
            End Select
        End If

        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Returns the call site for an IF step, filled with its alias and object name;
    ''' BuildIfFunctionCode produces the function that this call invokes.
    ''' </summary>
    Private Function BuildBATCHIFCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

        Dim S1 As String
        Dim ci As CRCodeItem
        Dim sb As New StringBuilder
        Dim c As String = vbNewLine
        Dim ss As SQLBuilder
        Dim xps As New CRParametersCollection

        ss = New SQLBuilder(s)

        ci = cs.ItemData("SeqBATCHIFFunctionCall")
        xps.Clear()
        pf.Parameters = Nothing
        xps.Add(New CRParameter("ALIAS", s.Alias))
        xps.Add(New CRParameter("OBJECTNAME", s.Name))
        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Returns the run-job condition function for a batch-job icon: a header template, the icon's
    ''' stored user code, and a footer template, where the header and footer each take the alias and
    ''' object name.
    ''' </summary>
    Private Function BuildRunJobConditionFunctionCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim S1 As String
        Dim ci As CRCodeItem
        Dim sb As New StringBuilder
        Dim c As String = vbNewLine
        Dim ss As SQLBuilder
        '
        ' Build Quavaria.CRBatchFlow.RunJobCondtionCheck() code
        ' 
        '          Function RunJobCondtionCheck(ByVal param1 As String) As Boolean
        '                    User Code
        '          End Function
        '

        ' First, the code generates text
        Dim xps As New CRParametersCollection


        ss = New SQLBuilder(s)

        ci = cs.ItemData("SeqBATCHRunJobConditionHeader")
        xps.Clear()
        pf.Parameters = Nothing

        xps.Add(New CRParameter("ALIAS", s.Alias))
        xps.Add(New CRParameter("OBJECTNAME", s.Name))

        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        ' Each LF in the user code becomes a CR LF pair, and the code is wrapped in line breaks on
        ' both sides so that it sits on its own lines between the header and footer.
        S1 = Replace(DirectCast(s, BATCHJobCRObjectIcon).NonVisibleCode, vbLf, vbNewLine)
        sb.Append(c & S1 & c)

        ci = cs.ItemData("SeqBATCHRunJobConditionFooter")
        xps.Clear()
        pf.Parameters = Nothing

        xps.Add(New CRParameter("ALIAS", s.Alias))
        xps.Add(New CRParameter("OBJECTNAME", s.Name))

        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Returns the IF function body for a BATCHIfCRObjectIcon, built like the run-job condition
    ''' function: header, the user's code with LF turned into CR LF, and footer.
    ''' </summary>
    Private Function BuildIfFunctionCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim S1 As String
        Dim ci As CRCodeItem
        Dim sb As New StringBuilder
        Dim c As String = vbNewLine
        Dim ss As SQLBuilder
        '
        ' Build Quavaria.CRBatchFlow.Alias_IF() code
        ' 
        '          Sub Alias_IF()
        '                    User Code
        '          End Sub
        '

        ' First, the code generates text
        Dim xps As New CRParametersCollection

        ss = New SQLBuilder(s)

        ci = cs.ItemData("SeqBATCHIFFunctionHeader")
        xps.Clear()
        pf.Parameters = Nothing

        xps.Add(New CRParameter("ALIAS", s.Alias))
        xps.Add(New CRParameter("OBJECTNAME", s.Name))

        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        ' The user code is taken from the IF icon and placed on its own lines between the header
        ' and footer.
        S1 = Replace(DirectCast(s, BATCHIfCRObjectIcon).NonVisibleCode, vbLf, vbNewLine)
        sb.Append(c & S1 & c)

        ci = cs.ItemData("SeqBATCHIFFunctionFooter")
        xps.Clear()
        pf.Parameters = Nothing

        xps.Add(New CRParameter("ALIAS", s.Alias))
        xps.Add(New CRParameter("OBJECTNAME", s.Name))

        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Returns the ELSEIF function body for a BATCHElseIfCRObjectIcon, wrapping its user code in
    ''' the ELSEIF header and footer templates.
    ''' </summary>
    Private Function BuildElseIfFunctionCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim S1 As String
        Dim ci As CRCodeItem
        Dim sb As New StringBuilder
        Dim c As String = vbNewLine
        Dim ss As SQLBuilder
        '
        ' Build Quavaria.CRBatchFlow.Alias_ElseIF() code
        ' 
        '          Sub Alias_ElseIf(ByVal param1 As String)
        '                    User Code
        '          End Sub
        '

        ' First, the code generates text
        Dim xps As New CRParametersCollection

        ss = New SQLBuilder(s)

        ci = cs.ItemData("SeqBATCHELSEIFFunctionHeader")
        xps.Clear()
        pf.Parameters = Nothing

        xps.Add(New CRParameter("ALIAS", s.Alias))
        xps.Add(New CRParameter("OBJECTNAME", s.Name))

        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        S1 = Replace(DirectCast(s, BATCHElseIfCRObjectIcon).NonVisibleCode, vbLf, vbNewLine)
        sb.Append(c & S1 & c)

        ci = cs.ItemData("SeqBATCHELSEIFFunctionFooter")
        xps.Clear()
        pf.Parameters = Nothing

        xps.Add(New CRParameter("ALIAS", s.Alias))
        xps.Add(New CRParameter("OBJECTNAME", s.Name))

        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Returns the call site for an ELSEIF step, filled with its alias and object name;
    ''' BuildElseIfFunctionCode produces the function it calls.
    ''' </summary>
    Private Function BuildBATCHELSEIFCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

        Dim S1 As String
        Dim ci As CRCodeItem
        Dim sb As New StringBuilder
        Dim c As String = vbNewLine
        Dim ss As SQLBuilder
        Dim xps As New CRParametersCollection

        ss = New SQLBuilder(s)

        ci = cs.ItemData("SeqBATCHELSEIFFunctionCall")
        xps.Clear()
        pf.Parameters = Nothing
        xps.Add(New CRParameter("ALIAS", s.Alias))
        xps.Add(New CRParameter("OBJECTNAME", s.Name))
        pf.Parameters = xps

        S1 = pf.Replace(ci.GetCode)
        sb.Append(S1 & c)

        Return sb.ToString

    End Function

#End Region

End Class
End Namespace
