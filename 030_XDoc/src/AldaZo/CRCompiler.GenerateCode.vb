Imports System.Text
Imports LanraTor.LanraTor
Imports CRFs.CRStructure

Namespace AldaZo

    '-----------------------------------------------------------------------
    ' The compiler's driver: fills the code store templates for the whole
    ' job (imports, module, job class, transforms or sequence steps, one
    ' class per data object, support classes) into one VB source file.
    '-----------------------------------------------------------------------
    Partial Public Class CRCompiler

        ''' <summary>
        ''' Writes the VB source of the document's job to OutputFile. CodeStoreFile is the
        ''' program's CRCodeStore.xml; JobStatusPath the application domain's CRJobStatus.xml.
        ''' Returns False with ErrorString set when the job cannot be generated.
        ''' </summary>
        Public Function GenerateCode(ByVal OutputFile As String, ByVal CodeStoreFile As String, ByVal CodeType As CodeTypes, ByVal JobStatusPath As String) As Boolean

            Dim cs As CRCodeItemCollection
            Dim pf As New CRParameterFunctions
            Dim sb As New StringBuilder
            Dim JobName As String
            Dim nl As String = vbCrLf
            Dim fw As System.IO.StreamWriter

            FatalError = ""
            m_LastCodeRun = ""
            m_JobStatusPath = JobStatusPath
            If m_JobStatusPath Is Nothing Then m_JobStatusPath = ""

            If pdoc Is Nothing Then
                FatalError = "Document is empty (nothing)"
                Return False
            End If

            cs = New CRCodeItems().GetCodeItemsXML(CodeStoreFile)
            If cs Is Nothing Then
                FatalError = "Unable to read the code store " & CodeStoreFile
                Return False
            End If

            JobName = pdoc.DesignName
            ODPNETExists = False
            ' The builders' parameter functions work on their parameter lists only; with no
            ' parameter file a failed lookup must not wait for one.
            pf.FileTimeout = 0

            Try
                RaiseEvent Feedback(New CRCompilerFeedback(3, "Starting..."))

                sb.Append("' ** Automatically generated code for job " & JobName & " on " & Now & nl)
                sb.Append(TemplateCode(cs, "BaseImports", Nothing) & nl)
                sb.Append(TemplateCode(cs, "TextImports", Nothing) & nl)
                sb.Append(TemplateCode(cs, "MailImports", Nothing) & nl)
                sb.Append(TemplateCode(cs, "DALImports", Nothing) & nl)
                If Not pdoc.ImportsUsingCode Is Nothing AndAlso pdoc.ImportsUsingCode.Trim <> "" Then
                    sb.Append(pdoc.ImportsUsingCode.Replace(vbCrLf, vbLf).Replace(vbLf, nl) & nl)
                End If
                ' Imports the code store's functions need, each once.
                If Not m_CodeStore Is Nothing Then
                    Dim Done As String = nl & sb.ToString.ToUpper & nl
                    For Each f As CREvaluator.CREvaluationCode.CREvaluatorInterface In m_CodeStore
                        For Each ImportLine As String In NotNothing(f.Imports).Replace(vbCr, "").Split(CChar(vbLf))
                            ImportLine = ImportLine.Trim
                            If ImportLine = "" Then Continue For
                            If Not ImportLine.StartsWith("Imports ", StringComparison.OrdinalIgnoreCase) Then ImportLine = "Imports " & ImportLine
                            If Done.IndexOf(nl & ImportLine.ToUpper & nl) < 0 Then
                                sb.Append(ImportLine & nl)
                                Done &= ImportLine.ToUpper & nl
                            End If
                        Next
                    Next
                End If

                If CodeType = CodeTypes.AsEXE Then
                    sb.Append(TemplateCode(cs, "ModuleCode", TemplateParams("JOBNAME", JobName, "STATUSFILEPATH", m_JobStatusPath)) & nl)
                Else
                    sb.Append(TemplateCode(cs, "JobNamespaceDeclaration", TemplateParams("NAMESPACENAME", "CRJobs")) & nl)
                End If

                RaiseEvent Feedback(New CRCompilerFeedback(7, "Building Job Classes..."))
                sb.Append(BuildJobClassCode(JobName, cs, pf))

                ' The code store's functions, callable from all job code.
                If Not m_CodeStore Is Nothing Then
                    For Each f As CREvaluator.CREvaluationCode.CREvaluatorInterface In m_CodeStore
                        sb.Append(f.BuildFunction())
                    Next
                End If

                RaiseEvent Feedback(New CRCompilerFeedback(40, "Building Object Classes..."))
                For Each s As CRObjectIcon In pdoc.CRObjectArray
                    If IsObjectConnected(s) Then
                        sb.Append(BuildObjectClass(JobName, s, cs, pf))
                    End If
                Next

                RaiseEvent Feedback(New CRCompilerFeedback(75, "Building Logger Classes..."))
                sb.Append(TemplateCode(cs, "JobDataObjectClass", Nothing) & nl)
                sb.Append(TemplateCode(cs, "DALClassesRuntime", Nothing) & nl)
                sb.Append(TemplateCode(cs, "NullableTypes", Nothing) & nl)
                sb.Append(TemplateCode(cs, "LoggersCode", TemplateParams("JOBNAME", JobName)) & nl)
                sb.Append(TemplateCode(cs, "CRProcessClass", Nothing) & nl)
                sb.Append(TemplateCode(cs, "RunSQLRuntime", Nothing) & nl)
                sb.Append(BuildFamilyRuntimeCode(cs))
                sb.Append(TemplateCode(cs, "CRMailerObject", Nothing) & nl)
                sb.Append(TemplateCode(cs, "JobClassEndClass", Nothing) & nl)
                If CodeType = CodeTypes.AsDLL Then
                    sb.Append(TemplateCode(cs, "JobNamespaceEndNamespace", Nothing) & nl)
                End If

                If FatalError <> "" Then
                    Return False
                End If

                RaiseEvent Feedback(New CRCompilerFeedback(80, "Generating Code..."))
                m_LastCodeRun = sb.ToString()

                If GetLockedFileHandle(OutputFile, IO.FileMode.Create, IO.FileAccess.Write) Then
                    fw = New IO.StreamWriter(file_stream)
                    fw.Write(m_LastCodeRun)
                    fw.Close()
                    file_stream = Nothing
                Else
                    FatalError = "Unable to write " & OutputFile
                    Return False
                End If

                RaiseEvent Feedback(New CRCompilerFeedback(100, "Compilation Complete..."))
                Return True

            Catch ex As Exception
                FatalError = ParseException(ex)
                RaiseEvent Feedback(New CRCompilerFeedback(100, "Error..."))
                Return False
            Finally
                If Not file_stream Is Nothing Then
                    file_stream.Close()
                    file_stream = Nothing
                End If
            End Try

        End Function

        '--------------------------------------------------------------
        ' The job class: header, pre/post job code, RunJob with the
        ' transforms (ETL job) or the steps (sequence job) in order.
        '--------------------------------------------------------------
        Private Function BuildJobClassCode(ByVal JobName As String, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

            Dim sb As New StringBuilder
            Dim nl As String = vbCrLf
            Dim IsSequence As Boolean = (pdoc.JobType = XDocument.JobTypes.BatchProcess)
            Dim JobType As String = IIf(IsSequence, "Batch", "Job")
            Dim Steps As ArrayList = Nothing
            Dim ErrorStrings As New ArrayList
            Dim s As CRObjectIcon

            sb.Append(TemplateCode(cs, "JobClassHeader", TemplateParams("JOBNAME", JobName, "JOBTYPE", JobType, _
                "STATUSFILEPATH", m_JobStatusPath, "GLOBALVARSCODE", NotNothing(pdoc.GlobalVarCode), _
                "LOGKEEPLINES", CStr(pdoc.LogTrimmingKeepLast), "RUNSERVERSTATS", pdoc.RunServerStatistics.ToString)) & nl)

            If Not pdoc.ParameterCollection Is Nothing Then
                For Each p As CRParameter In pdoc.ParameterCollection
                    sb.Append(TemplateCode(cs, "JobClassParameterDefault", TemplateParams("PARAMNAME", p.pName.Replace("""", """"""), _
                        "PARAMVALUE", NotNothing(p.pValue).Replace("""", """"""))) & nl)
                Next
            End If

            sb.Append(TemplateCode(cs, "JobClassPropsFuncs", TemplateParams("JOBNAME", JobName, _
                "GLOBALNEWCODE", NotNothing(pdoc.GlobalNewCode), "PREJOBCODE", NotNothing(pdoc.InternalPreJobCode), _
                "POSTJOBCODE", NotNothing(pdoc.InternalPostJobCode), "INTEGRITYCODE", "", _
                "APPDOMAINNAME", If(m_AppDomain Is Nothing, "", m_AppDomain.m_ApplicationDomainName))) & nl)

            sb.Append(TemplateCode(cs, "JobClassRunJobHeader", TemplateParams("JOBNAME", JobName, "JOBTYPE", JobType, _
                "RUNSERVERSTATS", pdoc.RunServerStatistics.ToString)) & nl)
            sb.Append(BuildMapDrivesCode(cs, pf))

            If IsSequence Then
                Steps = BuildExecutionPathForSequence(ErrorStrings)
                If ErrorStrings.Count > 0 Then
                    For Each e As String In ErrorStrings
                        FatalError &= e & vbCrLf
                    Next
                    Return ""
                End If
                ' Folder watch loops keep their state in variables declared before the steps.
                For Each s In Steps
                    If s.DataType = CRObjectIcon.DataTypes.FOLDERWATCH Then
                        sb.Append(BuildBATCHFolderWatchInitVarsCode(JobName, s, cs, pf) & nl)
                    End If
                Next
                For Each s In Steps
                    sb.Append(BuildSequenceObjectCode(JobName, s, cs, pf) & nl)
                Next
            Else
                sb.Append(BuildPrePostJobCode(JobName, "JobStarts", "BeforeJob", cs, pf))
                Dim Xforms As CRCollectionCRObjectIcon = BuildXFORMArray()
                If Xforms Is Nothing Then
                    FatalError = "Unable to build Execution Path " & FatalError
                    Return ""
                End If
                For Each s In Xforms
                    sb.Append(TemplateCode(cs, "JobClassRunJobRunXFORMS", TemplateParams("XFORMNAME", s.Alias, "XFORMDESC", NotNothing(s.Name).Replace("""", """"""))) & nl)
                Next
                sb.Append(BuildPrePostJobCode(JobName, "JobFinished", "AfterJob", cs, pf))
            End If

            sb.Append(BuildUnMapDrivesCall(cs))
            sb.Append(TemplateCode(cs, "JobClassRunJobFooter", TemplateParams("JOBNAME", JobName, "JOBTYPE", JobType, _
                "LOGKEEPLINES", CStr(pdoc.LogTrimmingKeepLast))) & nl)

            ' Mails sent when the job aborts.
            sb.Append(TemplateCode(cs, "JobClassOnAbortHeader", Nothing) & nl)
            sb.Append(BuildUnMapDrivesCall(cs))
            If Not IsSequence Then
                For Each s In BuildMailsArray("JobAborts")
                    sb.Append(BuildBATCHMailCode(JobName, s, cs, pf) & nl)
                Next
            End If
            sb.Append(TemplateCode(cs, "JobClassOnAbortFooter", Nothing) & nl)
            sb.Append(TemplateCode(cs, "JobClassInitializeStatisticsHeader", Nothing) & nl)
            sb.Append(TemplateCode(cs, "JobClassInitializeStatisticsFooter", Nothing) & nl)
            sb.Append(TemplateCode(cs, "JobClassInitializeJobControl", Nothing) & nl)
            sb.Append(BuildUnMapDrivesCode(cs, pf))

            ' Functions the steps call: batch code, conditions, loop control.
            If IsSequence Then
                For Each s In Steps
                    Select Case s.DataType
                        Case CRObjectIcon.DataTypes.BATCH
                            sb.Append(BuildBATCHCodeFunction(JobName, s, cs, pf) & nl)
                        Case CRObjectIcon.DataTypes.IF_LOGIC
                            sb.Append(BuildIfFunctionCode(JobName, s, cs, pf) & nl)
                        Case CRObjectIcon.DataTypes.ELSEIF_LOGIC
                            sb.Append(BuildElseIfFunctionCode(JobName, s, cs, pf) & nl)
                        Case CRObjectIcon.DataTypes.LOOP_LOGIC
                            sb.Append(BuildLoopControlFunction(JobName, s, cs, pf) & nl)
                        Case CRObjectIcon.DataTypes.BATCHJOB
                            sb.Append(BuildRunJobConditionFunctionCode(JobName, s, cs, pf) & nl)
                    End Select
                Next
                sb.Append(BuildStepFunctions(JobName, Steps, cs, pf))
            Else
                For Each s In BuildBatchArray("JobStarts")
                    sb.Append(BuildBATCHCodeFunction(JobName, s, cs, pf) & nl)
                Next
                For Each s In BuildBatchArray("JobFinished")
                    sb.Append(BuildBATCHCodeFunction(JobName, s, cs, pf) & nl)
                Next
                sb.Append(BuildStepFunctions(JobName, BuildExecsArray("BeforeJob"), cs, pf))
                sb.Append(BuildStepFunctions(JobName, BuildExecsArray("AfterJob"), cs, pf))
                RaiseEvent Feedback(New CRCompilerFeedback(20, "Building Transform Classes..."))
                For Each s In BuildXFORMArray()
                    sb.Append(BuildXFORMClass(JobName, s, cs, pf))
                Next
            End If

            Return sb.ToString

        End Function

        '--------------------------------------------------------------
        ' Batch code, mails and executables that run when an ETL job
        ' starts (JobStarts/BeforeJob) or finishes (JobFinished/AfterJob).
        '--------------------------------------------------------------
        Private Function BuildPrePostJobCode(ByVal JobName As String, ByVal WhenType As String, ByVal ExecWhenType As String, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
            Dim sb As New StringBuilder
            Dim s As CRObjectIcon

            For Each s In BuildBatchArray(WhenType)
                sb.Append(BuildBATCHCode(JobName, s, cs, pf) & vbCrLf)
            Next
            For Each s In BuildExecsArray(ExecWhenType)
                sb.Append(BuildSequenceObjectCode(JobName, s, cs, pf) & vbCrLf)
            Next
            For Each s In BuildMailsArray(WhenType)
                sb.Append(BuildBATCHMailCode(JobName, s, cs, pf) & vbCrLf)
            Next
            Return sb.ToString
        End Function

        '--------------------------------------------------------------
        ' One class for a data object, by its kind.
        '--------------------------------------------------------------
        Private Function BuildObjectClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

            Select Case s.DataType
                Case CRObjectIcon.DataTypes.Text
                    Return BuildTEXTClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.Hash
                    Return BuildHASHClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.MEMORYTABLE
                    Return BuildMemoryTableClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.PARAM
                    Return BuildJobParamClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.ODBC, CRObjectIcon.DataTypes.MYSQL, CRObjectIcon.DataTypes.MSSQLBulk, _
                     CRObjectIcon.DataTypes.OLEDB, CRObjectIcon.DataTypes.EXCEL, CRObjectIcon.DataTypes.ACCESS, _
                     CRObjectIcon.DataTypes.DB2DOTNET
                    Return BuildDALClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.POSTGRESQL, CRObjectIcon.DataTypes.XTREME
                    Return BuildPGDBClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.POSTGRESQLBULK, CRObjectIcon.DataTypes.XTREMEBULK
                    Return BuildPGCPClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.SQLITE, CRObjectIcon.DataTypes.BSDB
                    Return BuildBSDBClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.SQLBULK
                    Return BuildMSSQLBULKClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.PROV
                    Return BuildGENPROVClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.ODPNET
                    ' The DAL class (DBTYPE ODPNET) with its object layer interface, which the
                    ' ODP.NET class appended after it implements.
                    ODPNETExists = True
                    Return BuildDALClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.DBSWITCHER
                    Return BuildDALClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.DBSWITCH
                    Return BuildDBSWITCHClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.OraBulk
                    Return BuildORCLClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.PERFBOOK
                    Return BuildPERFBOOKClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.EDI
                    Return BuildEDIClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.TDDN
                    Return BuildTDDNClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.TDFL
                    Return BuildTeradataFastLoadClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.TDML
                    Return BuildTeradataMultiLoadClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.NZBULK
                    Return BuildNZBULKClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.DB2BULK
                    Return BuildDB2BulkLoadClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.ABAP
                    Return BuildSAPABAPClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.SAPBW
                    Return BuildSAPBWClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.SAPQUERY
                    Return BuildSAPQueryClass(JobName, s, cs, pf)
                Case CRObjectIcon.DataTypes.SAPTBL
                    Return BuildSAPTABLEClass(JobName, s, cs, pf)
            End Select
            Return ""

        End Function

        '--------------------------------------------------------------
        ' The transform (Join) class: its inputs, reference lookups,
        ' the filter of each output and the mapping of each column.
        '--------------------------------------------------------------
        Private Function BuildXFORMClass(ByVal JobName As String, ByVal x As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

            Dim sb As New StringBuilder
            Dim nl As String = vbCrLf
            Dim c As Connections
            Dim o As CRObjectIcon
            Dim Primary As CRObjectIcon = Nothing
            Dim Refs As New ArrayList
            Dim Outs As New ArrayList
            Dim fld As FileStructure
            Dim jfs As CRFileStructure
            Dim PreJoin As String = ""
            Dim PostJoin As String = ""
            Dim AbortOn As Integer = 0
            Dim keys As String

            If TypeOf x Is JoinCRObjectIcon Then
                PreJoin = NotNothing(DirectCast(x, JoinCRObjectIcon).InternalPreJoinCode)
                PostJoin = NotNothing(DirectCast(x, JoinCRObjectIcon).InternalPostJoinCode)
                AbortOn = DirectCast(x, JoinCRObjectIcon).AbortOnXErrors
            End If

            For Each c In pdoc.ConnectionArray
                If c.ToCRObject = x.Tag Then
                    o = pdoc.CRObjectArray.ItemData(c.FromCRObject)
                    If c.IOType = cLine.cIOTypes.Reference Then
                        Refs.Add(o)
                    ElseIf Primary Is Nothing Then
                        Primary = o
                    End If
                End If
                If c.FromCRObject = x.Tag Then
                    Outs.Add(pdoc.CRObjectArray.ItemData(c.ToCRObject))
                End If
            Next

            If Primary Is Nothing Then
                FatalError &= "The transform " & x.Alias & " has no primary input" & vbCrLf
                Return ""
            End If

            sb.Append(TemplateCode(cs, "XFORMClassHeader", TemplateParams("XFORMNAME", x.Alias, "XFORMDESC", NotNothing(x.Name).Replace("""", """"""), _
                "JOBNAME", JobName, "ABORTONERRORS", CStr(AbortOn))) & nl)

            ' Every input and output is a member named by its alias, so filter and
            ' mapping code can write Alias.Column.
            For Each o In AllOf(Primary, Refs, Outs)
                sb.Append(TemplateCode(cs, "XFORMClassSourceDeclaresDAL", TemplateParams("ALIAS", o.Alias)) & nl)
            Next

            sb.Append(TemplateCode(cs, "XFORMClassNewPropsFuncs", TemplateParams("JOINNAME", x.Alias, "PREJOINCODE", PreJoin, "POSTJOINCODE", PostJoin)) & nl)

            ' Open every object: the primary and references for reading, outputs for writing.
            sb.Append(TemplateCode(cs, "XFORMClassInitializeHeader", Nothing) & nl)
            For Each o In AllOf(Primary, Refs, Outs)
                sb.Append(TemplateCode(cs, "XFORMClassInitializeSourceInstanceDAL", TemplateParams("ALIAS", o.Alias, _
                    "SRCINSTANCEPARAM", NotNothing(ExtractConnectString(o)), _
                    "INITTYPE", IIf(Outs.Contains(o), "Write", "Read"), "WRITETYPE", ExtractWriteType(o), "JOBNAME", JobName)) & nl)
            Next
            For Each o In Refs
                keys = ""
                jfs = ExtractJoinFileStructure(o, x.Tag)
                If Not jfs Is Nothing Then
                    For Each fld In jfs
                        If fld.IsKey Then
                            If keys <> "" Then keys &= ", "
                            keys &= Chr(34) & fld.AliasColumnName & Chr(34)
                        End If
                    Next
                End If
                sb.Append(TemplateCode(cs, "XFORMClassInitializeLoadReference", TemplateParams("ALIAS", o.Alias, "KEYCOLUMNS", keys)) & nl)
            Next
            sb.Append(TemplateCode(cs, "XFORMClassInitializeFooter", Nothing) & nl)

            ' The row loop.
            sb.Append(TemplateCode(cs, "XFORMClassExecuteHeader", TemplateParams("XFORMNAME", x.Alias, "ALIAS", Primary.Alias)) & nl)
            For Each o In Refs
                sb.Append(TemplateCode(cs, "XFORMClassExecuteLookupReference", TemplateParams("ALIAS", o.Alias)) & nl)
            Next
            For Each o In Outs
                sb.Append(TemplateCode(cs, "XFORMClassExecuteWriteOutput", TemplateParams("ALIAS", o.Alias)) & nl)
            Next
            sb.Append(TemplateCode(cs, "XFORMClassExecuteFooter", TemplateParams("XFORMNAME", x.Alias, "ALIAS", Primary.Alias)) & nl)

            ' Reference keys: the value each key column must match, from the key code.
            For Each o In Refs
                keys = ""
                jfs = ExtractJoinFileStructure(o, x.Tag)
                sb.Append(TemplateCode(cs, "XFORMClassReferenceKeyHeader", TemplateParams("ALIAS", o.Alias)) & nl)
                If Not jfs Is Nothing Then
                    For Each fld In jfs
                        If fld.IsKey Then
                            sb.Append(TemplateCode(cs, "XFORMClassReferenceKeyColumn", TemplateParams("ALIAS", o.Alias, "FLDNAME", fld.AliasColumnName, _
                                "CODE", CodeBody(fld.Code, "Return Nothing"))) & nl)
                        End If
                    Next
                End If
                sb.Append(TemplateCode(cs, "XFORMClassReferenceKeyFooter", TemplateParams("ALIAS", o.Alias)) & nl)
            Next

            ' Outputs: the filter and the mapping of each column.
            For Each o In Outs
                sb.Append(TemplateCode(cs, "XFORMClassFilterFunction", TemplateParams("ALIAS", o.Alias, "FILTERCODE", CodeBody(o.FilterCode, "Return True"))) & nl)
                sb.Append(TemplateCode(cs, "XFORMClassMapHeader", TemplateParams("ALIAS", o.Alias)) & nl)
                jfs = ExtractFileStructure(o)
                If Not jfs Is Nothing Then
                    For Each fld In jfs
                        If Not fld.Code Is Nothing AndAlso fld.Code.Trim <> "" Then
                            sb.Append(TemplateCode(cs, "XFORMClassMapColumnCall", TemplateParams("ALIAS", o.Alias, "FLDNAME", MappedColumn(fld))) & nl)
                        End If
                    Next
                End If
                sb.Append(TemplateCode(cs, "XFORMClassMapFooter", TemplateParams("ALIAS", o.Alias)) & nl)
                If Not jfs Is Nothing Then
                    For Each fld In jfs
                        If Not fld.Code Is Nothing AndAlso fld.Code.Trim <> "" Then
                            sb.Append(TemplateCode(cs, "XFORMClassMapColumnFunction", TemplateParams("ALIAS", o.Alias, "FLDNAME", MappedColumn(fld), _
                                "FLDTYPE", If(fld.AsExpression, "String", fld.MapDataTypeToVB), "CODE", CodeBody(fld.Code, "Return Nothing"))) & nl)
                        End If
                    Next
                End If
            Next

            sb.Append(TemplateCode(cs, "XFORMClassCleanupHeader", Nothing) & nl)
            For Each o In AllOf(Primary, Refs, Outs)
                sb.Append(TemplateCode(cs, "XFORMClassCleanupSources", TemplateParams("ALIAS", o.Alias, "JOBNAME", JobName)) & nl)
            Next
            sb.Append(TemplateCode(cs, "XFORMClassCleanupFooter", Nothing) & nl)
            sb.Append(TemplateCode(cs, "XFORMClassFooter", TemplateParams("XFORMNAME", x.Alias)) & nl)

            Return sb.ToString

        End Function

        '--------------------------------------------------------------
        ' Helpers
        '--------------------------------------------------------------

        ' A template filled with the given parameters; a missing key is a fatal error.
        Private Function TemplateCode(ByVal cs As CRCodeItemCollection, ByVal Key As String, ByVal ps As CRParametersCollection) As String
            Dim ci As CRCodeItem = cs.ItemData(Key)
            Dim pf As CRParameterFunctions
            If ci Is Nothing Then
                If FatalError.IndexOf("'" & Key & "'") < 0 Then
                    FatalError &= "The code store has no item '" & Key & "'" & vbCrLf
                End If
                Return ""
            End If
            If ps Is Nothing Then Return ci.GetCode
            pf = New CRParameterFunctions
            pf.Parameters = ps
            Return pf.Replace(ci.GetCode)
        End Function

        ' Name, value, name, value... as a parameter collection.
        Private Function TemplateParams(ByVal ParamArray NamesAndValues() As String) As CRParametersCollection
            Dim ps As New CRParametersCollection
            Dim i As Integer
            For i = 0 To NamesAndValues.Length - 2 Step 2
                ps.Add(New CRParameter(NamesAndValues(i), NotNothing(NamesAndValues(i + 1))))
            Next
            Return ps
        End Function

        Private Function NotNothing(ByVal s As String) As String
            If s Is Nothing Then Return ""
            Return s
        End Function

        ' User code as a function body: a bare expression becomes "Return expression".
        Private Function CodeBody(ByVal Code As String, ByVal DefaultCode As String) As String
            If Code Is Nothing OrElse Code.Trim = "" Then Return DefaultCode
            Code = Code.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            If Code.IndexOf("Return", StringComparison.OrdinalIgnoreCase) < 0 AndAlso Code.IndexOf(vbCrLf) < 0 Then
                Code = "Return " & Code
            End If
            Return Code
        End Function

        ' A column mapped as a database expression fills its <column>AsExpression member.
        Private Function MappedColumn(ByVal fld As FileStructure) As String
            If fld.AsExpression Then Return fld.AliasColumnName.Trim & "AsExpression"
            Return fld.AliasColumnName
        End Function

        Private Function AllOf(ByVal Primary As CRObjectIcon, ByVal Refs As ArrayList, ByVal Outs As ArrayList) As ArrayList
            Dim a As New ArrayList
            a.Add(Primary)
            a.AddRange(Refs)
            For Each o As CRObjectIcon In Outs
                If Not a.Contains(o) Then a.Add(o)
            Next
            Return a
        End Function

        ' Only objects on a link take part in the job.
        Private Function IsObjectConnected(ByVal s As CRObjectIcon) As Boolean
            For Each c As Connections In pdoc.ConnectionArray
                If c.FromCRObject = s.Tag Or c.ToCRObject = s.Tag Then Return True
            Next
            Return False
        End Function

    End Class

End Namespace
