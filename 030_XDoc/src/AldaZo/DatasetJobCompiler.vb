' Builds the source text of a generated VB job program from a dataset design document, then writes
' it to a file. The caller sets Document, and optionally InstanceLocation and FileTimeout, then
' calls GenerateCode. GenerateCode reads named code templates from an XML code store in a fixed
' order and fills their placeholders through CRParameterFunctions. It walks the document's
' DatasetArray several times, and for each source-bound query it asks a CRCompiler for a DAL
' class. The finished text goes to LastCodeRun and to disk: GetLockedFileHandle opens the target
' exclusively and hands the open stream back through the shared file_stream field, and progress is
' reported through the Feedback event.
Option Explicit On
Option Infer Off
Option Strict Off

Imports System.Text
Imports QueryDesigner.QueryDesignObjects
Imports CRFs.CRStructure
Imports CRjoin.CRjoin
Imports LanraTor.LanraTor
Imports RSIDataControls.DatabaseClasses

Namespace AldaZo
Public Class DatasetJobCompiler
    ''' <summary>
    ''' Holds the design document that GenerateCode reads. It must be set through Document first; if
    ''' it is Nothing, GenerateCode returns False and ErrorString explains why.
    ''' </summary>
    Private pdoc As QueryDesigner.Documents.DatasetDocument = Nothing
    ''' <summary>
    ''' Holds the output folder from the last GenerateCode call, always ending in a backslash. In
    ''' EXE mode it is substituted as STATUSFILEPATH.
    ''' </summary>
    Private m_JobStatusPath As String
    ''' <summary>
    ''' Reset to an empty string at the start of every GenerateCode call. Only the empty-document
    ''' check sets it to a message.
    ''' </summary>
    Private FatalError As String
    Private ExecutionPath As ArrayList
    Private m_LastCodeRun As String
    ''' <summary>
    ''' GetLockedFileHandle opens this stream, and GenerateCode writes through it, closes it and
    ''' sets it back to Nothing. Because the handle passes through a field, two GenerateCode calls
    ''' on one instance must not overlap.
    ''' </summary>
    Dim file_stream As System.IO.FileStream
    ''' <summary>
    ''' Number of failed open attempts GetLockedFileHandle tolerates, each followed by a one-second
    ''' sleep. With the default of 30, it gives up after the 31st failure.
    ''' </summary>
    Private m_FileTimeout As Integer = 30
    ''' <summary>
    ''' Chooses how GenerateCode reports exceptions: Local shows a message box, and Server rethrows
    ''' to the caller.
    ''' </summary>
    Private m_InstanceLocation As InstanceLocations = InstanceLocations.Local

    ''' <summary>
    ''' Folder where GenerateCode looks for the UseAssembliesDS.txt marker file and the imports XML
    ''' files.
    ''' </summary>
    Private m_SystemPath As String = AppDomain.CurrentDomain.BaseDirectory
    Public Enum InstanceLocations
        Local = 0
        Server = 1
    End Enum
    Public Enum CodeTypes
        AsEXE = 0
        AsDLL = 1
    End Enum
    Public Sub New()
        ' Appends a backslash so file names can be concatenated directly. For example, "C:\App"
        ' becomes "C:\App\", and a value already ending in "\" is left unchanged.
        If Not m_SystemPath.Chars(m_SystemPath.Length - 1) = "\" Then m_SystemPath &= "\"
    End Sub
    Private Sub CleanUp()
        'Clean up data, only if necessary
        pdoc = Nothing
    End Sub

#Region "Properties"
    Public Property InstanceLocation() As InstanceLocations
        Get
            Return m_InstanceLocation
        End Get
        Set(ByVal value As InstanceLocations)
            m_InstanceLocation = value
        End Set
    End Property
    Public Property Document() As QueryDesigner.Documents.DatasetDocument
        Get
            Return pdoc
        End Get
        Set(ByVal Value As QueryDesigner.Documents.DatasetDocument)
            pdoc = Value
        End Set
    End Property
    Public ReadOnly Property ErrorString() As String
        Get
            Return FatalError
        End Get
    End Property
    ''' <summary>
    ''' Assigned just before the file write, so it holds the full generated text even when the file
    ''' lock cannot be obtained.
    ''' </summary>
    Public ReadOnly Property LastCodeRun() As String
        Get
            Return m_LastCodeRun
        End Get
    End Property
    ''' <summary>
    ''' Read by GetLockedFileHandle on every call, so a change affects the next GenerateCode run.
    ''' </summary>
    Public Property FileTimeout() As Integer
        Get
            Return m_FileTimeout
        End Get
        Set(ByVal value As Integer)
            m_FileTimeout = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' GenerateCode raises this with first argument values 3, 5, 7, 10, 13, 75 and 80 as sections
    ''' are built. The value 100 is raised at completion, on error, on an empty document, and once
    ''' more from the Finally block.
    ''' </summary>
    Public Event Feedback(ByVal e As CRCompilerFeedback)
    ''' <summary>
    ''' Joins the message, the first-level inner message in brackets, and the stack trace. Example:
    ''' message "Bad" with inner "Io" gives "Bad", CRLF, " [Io]", then two CRLFs and the trace.
    ''' Deeper inner exceptions are not included, and Nothing gives "".
    ''' </summary>
    Public Shared Function ParseException(ByVal Ex As System.Exception) As String
        Dim strMesg As String
        Dim strLineFeed As String
        strLineFeed = vbCrLf
        strMesg = ""
        If Not (Ex Is Nothing) Then
            If Not (Ex.Message Is Nothing) Then
                strMesg = Ex.Message
            End If
            If Not (Ex.InnerException Is Nothing) Then
                strMesg = strMesg & strLineFeed & " [" & Ex.InnerException.Message & "]"
            End If
            If Not (Ex.StackTrace Is Nothing) Then
                strMesg = strMesg & strLineFeed & strLineFeed & Ex.StackTrace
            End If
        End If
        Return strMesg
    End Function
    ''' <summary>
    ''' Appends template text to one StringBuilder in a fixed order: the header comment, the
    ''' imports, the EXE module or DLL namespace opening, and the job class. Next come the transform
    ''' class, whose per-query sections come from repeated passes over DatasetArray, then the DAL
    ''' classes, the helper classes, and the closing class and namespace. The order of appends is
    ''' the layout of the generated program, so moving a block moves code in the output.
    ''' </summary>
    Public Function GenerateCode( _
        ByVal FileName As String, _
        ByVal FilePath As String, _
        ByVal CodeType As CodeTypes, _
        ByVal CodeStoreFilePath As String, _
        ByVal ReportId As String, _
        ByVal AlertUserId As String, _
        ByVal SystemDirectory As String) As Boolean
        'Compile code for the dataset job
        'calls compiler
        Dim str_job As String

        Dim Code As LanraTor.LanraTor.CRCodeItem
        Dim CRJ As CRCompiler
        Dim cco As ConnectionObject
        Dim CodeItems As LanraTor.LanraTor.CRCodeItems
        Dim CodeStore As LanraTor.LanraTor.CRCodeItemCollection
        Dim sb As StringBuilder
        Dim TermChar As String
        Dim OrderedClause As DatasetQuery
        Dim ExecutionPath As ArrayList
        Dim ConnectString As String = ""
        Dim SourceString As String = ""
        Dim SQLSource As MSSQLCRObjectIcon
        Dim MySQLSource As MySQLCRObjectIcon
        Dim UseMySQL As Boolean
        Dim ODBCSource As ODBCCRObjectIcon
        Dim DB2Source As OLEDBCRObjectIcon
        Dim params As CRParametersCollection
        Dim pFnt As CRParameterFunctions
        Dim fs As System.IO.StreamWriter
        Dim XDoc As XDoc.AldaZo.XDocument
        Dim strUpdateAlertExeName As String
        Dim strUpdateAlertCommandLine As String
        strUpdateAlertCommandLine = ""
        strUpdateAlertExeName = ""
        UseMySQL = False
        ' CRLF is appended after most templates so that each block starts on its own line.
        TermChar = vbCrLf

        FatalError = ""
        ExecutionPath = New ArrayList()

        If FilePath Is Nothing Then FilePath = ""
        ' Example: "C:\Jobs" becomes "C:\Jobs\", and Nothing becomes "" and then "\". The
        ' normalized value is used for the status path, the alert command line and the output file
        ' name.
        If Not Right(FilePath, 1) = "\" Then FilePath &= "\"
        m_JobStatusPath = FilePath
        Try
            ' The Return happens inside Try, so the Finally still runs. Listeners therefore see
            ' two 100 events here, the second with empty text.
            If pdoc Is Nothing Then
                RaiseEvent Feedback(New CRCompilerFeedback(100, ""))
                FatalError = "Document is empty (nothing)"
                Return False
            End If

            'load some code items, may need others
            'load some of it into a code store
            CodeItems = New LanraTor.LanraTor.CRCodeItems()
            ' Every ItemData key used below is looked up in this store, so the XML at
            ' CodeStoreFilePath must contain all of them.
            CodeStore = CodeItems.GetCodeItemsXML(CodeStoreFilePath)

            RaiseEvent Feedback(New CRCompilerFeedback(3, "Starting..."))
            sb = New StringBuilder()
            ' The first generated line is a VB comment stamped with Now. Output for the same
            ' document therefore differs between runs.
            sb.Append("' ** Automatically generated code from ValtaTec Integration Studio on " & Now & TermChar)
            RaiseEvent Feedback(New CRCompilerFeedback(5, "Building Imports..."))
            'baseimports
            Code = CodeStore.ItemData("BaseImports")
            sb.Append(Code.GetCode() & TermChar)
            '
            Code = CodeStore.ItemData("TextImports")
            sb.Append(Code.GetCode() & TermChar)
            str_job = ""
            'mailimports
            Code = CodeStore.ItemData("MailImports")
            sb.Append(Code.GetCode() & TermChar)
            'dalimports
            Code = CodeStore.ItemData("DALImports")
            sb.Append(Code.GetCode() & TermChar)

            'Write out the imports code.
            Dim sImports As String = ""

            Dim ifuncs As LanraTor.LanraTor.CRImportFunctions
            ' The mere presence of this marker file switches the imports source from CRImports.xml
            ' to CRImportsDS.xml. Either file is read from m_SystemPath.
            If IO.File.Exists(m_SystemPath & "UseAssembliesDS.txt") Then
                ifuncs = New LanraTor.LanraTor.CRImportFunctions(m_SystemPath & "CRImportsDS.xml", 10)
            Else
                ifuncs = New LanraTor.LanraTor.CRImportFunctions(m_SystemPath & "CRImports.xml", 10)
            End If

            If Not ifuncs Is Nothing Then
                ifuncs.LoadImports()
                If Not ifuncs.ImportsObject Is Nothing Then
                    sImports = ifuncs.ImportsObject.VBImports
                    If sImports Is Nothing Then sImports = ""
                    ' An imports list that is missing or blank adds nothing, and a non-blank list
                    ' is wrapped in extra line breaks.
                    If Not sImports.Trim = "" Then
                        sb.Append(vbCrLf & sImports & vbCrLf)
                    End If
                End If
            End If

            'JSE Job ********************************
            params = New LanraTor.LanraTor.CRParametersCollection()
            pFnt = New LanraTor.LanraTor.CRParameterFunctions()
            ' AsEXE wraps the job in the dataset-job module template, while AsDLL opens a
            ' namespace. That namespace is closed only by the matching AsDLL check near the end,
            ' so both checks must stay paired.
            If CodeType = CodeTypes.AsEXE Then
                Code = CodeStore.ItemData("ModuleCodeForDatasetJob")
                params.Clear()
                params.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", "BISDatasetJob"))
                'TEMP FILE PATH
                params.Add(New LanraTor.LanraTor.CRParameter("STATUSFILEPATH", m_JobStatusPath))
                ' Each templated block follows the same cycle: fill params, attach them to pFnt,
                ' run Replace on the template, then clear params and detach them. The clearing
                ' keeps one block's placeholder values from reaching the next template.
                pFnt.Parameters = params
                str_job = pFnt.Replace(Code.GetCode())
                sb.Append(str_job & TermChar)
                params.Clear()
                pFnt.Parameters = Nothing
            End If
            If CodeType = CodeTypes.AsDLL Then
                Code = CodeStore.ItemData("JobNamespaceDeclaration")
                params.Clear()
                params.Add(New LanraTor.LanraTor.CRParameter("NAMESPACENAME", "ValtaTecIntegrationStudio.ValtaTec"))
                pFnt.Parameters = params
                str_job = pFnt.Replace(Code.GetCode())
                sb.Append(str_job & TermChar)
                params.Clear()
                pFnt.Parameters = Nothing
            End If
            RaiseEvent Feedback(New CRCompilerFeedback(7, "Building Job Classes..."))
            '12A
            'JOB class header
            Code = CodeStore.ItemData("JobClassHeader")
            params.Clear()
            params.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", "BISDatasetJob"))
            params.Add(New LanraTor.LanraTor.CRParameter("GLOBALVARSCODE", ""))
            pFnt.Parameters = params
            str_job = pFnt.Replace(Code.GetCode())
            sb.Append(str_job & TermChar)
            params.Clear()
            pFnt.Parameters = Nothing
            'job transform declares
            Code = CodeStore.ItemData("TransformDecl")
            params.Clear()
            params.Add(New LanraTor.LanraTor.CRParameter("XFORMNAME", "BISDatasetJobTransform"))
            params.Add(New LanraTor.LanraTor.CRParameter("XFORMDESC", "BIS Dataset Builder job"))
            pFnt.Parameters = params
            str_job = pFnt.Replace(Code.GetCode())
            sb.Append(str_job & TermChar)
            ' params is not cleared here. The JobClassPropsFuncs block clears it before adding its
            ' own values.
            pFnt.Parameters = Nothing
            'job 
            Code = CodeStore.ItemData("JobClassPropsFuncs")
            params.Clear()
            params.Add(New LanraTor.LanraTor.CRParameter("GLOBALNEWCODE", ""))
            params.Add(New LanraTor.LanraTor.CRParameter("PREJOBCODE", ""))
            params.Add(New LanraTor.LanraTor.CRParameter("POSTJOBCODE", ""))
            params.Add(New LanraTor.LanraTor.CRParameter("INTEGRITYCODE", ""))
            params.Add(New LanraTor.LanraTor.CRParameter("BISSERVERPATH", ""))
            params.Add(New LanraTor.LanraTor.CRParameter("APPDOMAINNAME", ""))
            pFnt.Parameters = params
            str_job = ""
            str_job = pFnt.Replace(Code.GetCode())
            sb.Append(str_job & TermChar)

            params.Clear()
            pFnt.Parameters = Nothing

            'unmapdrives
            Code = CodeStore.ItemData("UNMapDrivesHeader")
            str_job = Code.GetCode()
            sb.Append(str_job & TermChar)


            Code = CodeStore.ItemData("UNMapDrivesFooter")
            str_job = Code.GetCode()
            sb.Append(str_job & TermChar)

            'runjob
            params.Clear()
            params.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", "BISDatasetJob"))
            params.Add(New LanraTor.LanraTor.CRParameter("JOBTYPE", "Job"))
            ' EMBEDDEDCODE receives only a VB comment line, so the run-job template gets no custom
            ' code.
            str_job = "' If necessary, embedded code..."
            params.Add(New LanraTor.LanraTor.CRParameter("EMBEDDEDCODE", str_job))
            params.Add(New LanraTor.LanraTor.CRParameter("RUNSERVERSTATS", "False"))

            Code = CodeStore.ItemData("JobClassRunJobHeader")
            pFnt.Parameters = params
            str_job = ""
            str_job = pFnt.Replace(Code.GetCode())
            sb.Append(str_job & TermChar)
            pFnt.Parameters = Nothing

            Code = CodeStore.ItemData("JobClassRunJobHeaderTwo")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("JobClassRunJobRunXFORMS")
            params.Clear()
            params.Add(New LanraTor.LanraTor.CRParameter("XFORMNAME", "BISDatasetJobTransform"))
            params.Add(New LanraTor.LanraTor.CRParameter("XFORMDESC", "Dataset builder job"))
            pFnt.Parameters = params
            str_job = pFnt.Replace(Code.GetCode())
            sb.Append(str_job & TermChar)
            pFnt.Parameters = Nothing

            params.Clear()
            params.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", "BISDatasetJob"))
            params.Add(New LanraTor.LanraTor.CRParameter("LOGKEEPLINES", 10000))
            params.Add(New LanraTor.LanraTor.CRParameter("JOBTYPE", "Job"))
            Code = CodeStore.ItemData("JobClassRunJobFooter")
            pFnt.Parameters = params
            str_job = pFnt.Replace(Code.GetCode())
            sb.Append(str_job & TermChar)
            pFnt.Parameters = Nothing

            'initializestatistics
            Code = CodeStore.ItemData("JobClassInitializeStatisticsHeader")
            sb.Append(Code.GetCode() & TermChar)

            ' Clearing here leaves params empty for the loops below. Each loop adds its ALIAS
            ' values on the assumption that nothing is left over.
            params.Clear()
            Code = CodeStore.ItemData("JobClassInitializeStatisticsFooter")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("JobClassInitializeJobControl")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("JobClassCleanUpHeader")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("JobClassCleanUpFooter")
            sb.Append(Code.GetCode() & TermChar)

            'job end class
            RaiseEvent Feedback(New CRCompilerFeedback(10, "Building Job World Class..."))

            Code = CodeStore.ItemData("JobWorldClass")
            sb.Append(Code.GetCode() & TermChar)

            'Create the nullable types class
            RaiseEvent Feedback(New CRCompilerFeedback(13, "Building NullableTypes Class..."))
            Code = CodeStore.ItemData("NullableTypes")
            sb.Append(Code.GetCode() & TermChar)

            '12B
            'XFORM classes
            Code = CodeStore.ItemData("XFORMClassHeader")
            params.Clear()
            params.Add(New LanraTor.LanraTor.CRParameter("XFORMNAME", "BISDatasetJobTransform"))
            params.Add(New LanraTor.LanraTor.CRParameter("XFORMDESC", ""))
            pFnt.Parameters = params
            str_job = pFnt.Replace(Code.GetCode())
            sb.Append(str_job & TermChar)

            params.Clear()
            pFnt.Parameters = Nothing
            'now we get the SJ transform, for each source
            'if Source bound

            For Each OrderedClause In pdoc.DatasetArray
                'source DAL dec
                If OrderedClause.QueryDoc.SourceBindingLocale = QueryDesigner.Documents.QueryDocument.SourceLocale.Source Then
                    ' Only queries whose SourceBindingLocale is Source take part. Every later pass
                    ' over DatasetArray uses the same filter, so declarations, initialization,
                    ' execution, worker functions and cleanup are generated for the same set of
                    ' aliases.
                    params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", OrderedClause.Alias))
                    pFnt.Parameters = params
                    Code = CodeStore.ItemData("XFORMClassSourceDeclaresDAL")
                    sb.Append(pFnt.Replace(Code.GetCode()) & TermChar)
                    Code = CodeStore.ItemData("XFORMClassSourceDatasetWorkerDeclares")
                    ' No TermChar is appended after this block, so consecutive queries'
                    ' declarations run together unless the template supplies its own line break.
                    sb.Append(pFnt.Replace(Code.GetCode()))
                    params.Clear()
                    pFnt.Parameters = Nothing
                End If
            Next
            ' Clears the loop variable after each pass. The same pattern repeats after every loop.
            OrderedClause = Nothing
            Code = CodeStore.ItemData("XFORMClassDeclares")
            sb.Append(Code.GetCode() & TermChar)
            'XFORM props and funcs
            Code = CodeStore.ItemData("XFORMClassNewPropsFuncs")
            params.Clear()
            params.Add(New LanraTor.LanraTor.CRParameter("JOINNAME", "DatasetBuild"))
            params.Add(New LanraTor.LanraTor.CRParameter("PREJOINCODE", ""))
            params.Add(New LanraTor.LanraTor.CRParameter("POSTJOINCODE", ""))
            pFnt.Parameters = params
            str_job = pFnt.Replace(Code.GetCode())
            sb.Append(str_job & TermChar)
            params.Clear()
            pFnt.Parameters = Nothing

            Code = CodeStore.ItemData("XFORMClassExecuteHeader")
            sb.Append(Code.GetCode() & TermChar)
            'initialize the sources
            For Each OrderedClause In pdoc.DatasetArray
                'source DAL dec
                If OrderedClause.QueryDoc.SourceBindingLocale = QueryDesigner.Documents.QueryDocument.SourceLocale.Source Then
                    params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", OrderedClause.Alias))
                    params.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", "BISDatasetJob"))
                    params.Add(New LanraTor.LanraTor.CRParameter("INITTYPE", "Read"))
                    pFnt.Parameters = params
                    Code = CodeStore.ItemData("XFORMClassExecuteInitSources")
                    ' Like the declarations, the init-source blocks are joined without TermChar.
                    sb.Append(pFnt.Replace(Code.GetCode()))
                    params.Clear()
                    pFnt.Parameters = Nothing
                End If
            Next
            OrderedClause = Nothing

            'initialize the destinations
            Code = CodeStore.ItemData("XFORMClassExecutePreFooterForDatasetJob")
            sb.Append(Code.GetCode() & TermChar)

            'now create the main execute routine:  Call the source DAL Read routine directly
            'read a row from the Source DAL, then loop thru each object code and read again if the rejection code is satisfied
            'Call each OBJECT code
            'call all of the destination code
            'next row from the source
            'signal main process when this query is done
            'after all of the queries are complete execute the SJ TF post-process

            'if Source bound execute source DAL read & loop with destinations
            For Each OrderedClause In pdoc.DatasetArray
                'source DAL dec
                If OrderedClause.QueryDoc.SourceBindingLocale = QueryDesigner.Documents.QueryDocument.SourceLocale.Source Then
                    params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", OrderedClause.Alias))
                    ' Double quotes in the query name are doubled. For example, the name Sales
                    ' "Q1" becomes Sales ""Q1"", which is the escaping for a quote inside a VB
                    ' string literal.
                    params.Add(New LanraTor.LanraTor.CRParameter("QUERYNAME", OrderedClause.Name.Replace(Chr(34).ToString, String.Concat(Chr(34).ToString, Chr(34).ToString))))
                    pFnt.Parameters = params
                    ' DB2 and Oracle connections get the OLE DB execute template, and every other
                    ' type gets the add-handlers-and-run template. This matches the OLEDB DAL
                    ' class chosen for these two types further down.
                    If OrderedClause.QueryDoc.RuntimeConnectionObj.ConnectionType = ConnectionTypes.DB2 Or OrderedClause.QueryDoc.RuntimeConnectionObj.ConnectionType = ConnectionTypes.Oracle Then
                        Code = CodeStore.ItemData("XFORMClassExecuteDatasetOLEDB")
                        sb.Append(pFnt.Replace(Code.GetCode()) & TermChar)
                    Else
                        Code = CodeStore.ItemData("XFORMClassExecuteDatasetAddHandlersAndRun")
                        sb.Append(pFnt.Replace(Code.GetCode()) & TermChar)
                    End If

                    params.Clear()
                    pFnt.Parameters = Nothing
                End If
            Next
            OrderedClause = Nothing

            'end the transform
            Code = CodeStore.ItemData("XFORMClassDatasetCheckLoop")
            params.Clear()
            pFnt.Parameters = Nothing

            ' This value matches the WaitTime of 7200 given to every source icon below.
            params.Add(New LanraTor.LanraTor.CRParameter("DATASETTIMEOUT", "7200"))
            '12D
            'if using an alert 
            'build executable name and parameters

            strUpdateAlertExeName = SystemDirectory & "UpdateAlertCount.exe"
            ' Example: ReportId "12", AlertUserId "34" and FilePath "C:\Jobs\" give 12 34
            ' ""C:\Jobs\\"". If the template places this inside a VB string literal, each doubled
            ' quote reads as one quote there.
            strUpdateAlertCommandLine = ReportId & " " & AlertUserId & " """"" & FilePath & "\"""""
            ' The alert flag is True only when both IDs convert to integers greater than zero. For
            ' example, ReportId "12" with AlertUserId "0" gives False, while "12" and "34" gives
            ' True. A value CInt cannot convert throws and lands in the outer Catch.
            If CInt(ReportId) <= 0 Or CInt(AlertUserId) <= 0 Then
                params.Add(New LanraTor.LanraTor.CRParameter("RUNALERTUPDATEFLAG", "False"))
            Else
                params.Add(New LanraTor.LanraTor.CRParameter("RUNALERTUPDATEFLAG", "True"))
            End If
            params.Add(New LanraTor.LanraTor.CRParameter("UPDATEALERTEXECCMD", strUpdateAlertExeName))
            params.Add(New LanraTor.LanraTor.CRParameter("UPDATEALERTEXECCMDLINE", strUpdateAlertCommandLine))
            pFnt.Parameters = params
            str_job = pFnt.Replace(Code.GetCode())
            ' The check-loop template gets the timeout, the alert flag, and the executable path
            ' and command line built above in a single Replace call.
            sb.Append(str_job & TermChar)

            Code = CodeStore.ItemData("XFORMClassExecuteFooter")
            params.Clear()
            pFnt.Parameters = Nothing
            params.Add(New LanraTor.LanraTor.CRParameter("XFORMNAME", "BISDatasetJobTransform"))
            params.Add(New LanraTor.LanraTor.CRParameter("XFORMDESC", ""))
            pFnt.Parameters = params
            str_job = pFnt.Replace(Code.GetCode())
            sb.Append(str_job & TermChar)

            Code = CodeStore.ItemData("XFORMClassWriteAvailableQueryDataHeader")
            sb.Append(Code.GetCode() & TermChar)
            For Each OrderedClause In pdoc.DatasetArray
                'source DAL dec
                If OrderedClause.QueryDoc.SourceBindingLocale = QueryDesigner.Documents.QueryDocument.SourceLocale.Source Then
                    params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", OrderedClause.Alias))
                    params.Add(New LanraTor.LanraTor.CRParameter("QUERYNAME", OrderedClause.Name.Replace(Chr(34).ToString, String.Concat(Chr(34).ToString, Chr(34).ToString))))
                    pFnt.Parameters = params
                    Code = CodeStore.ItemData("XFORMClassWriteAvailableQueryDataSources")
                    sb.Append(pFnt.Replace(Code.GetCode()) & TermChar)
                    params.Clear()
                    pFnt.Parameters = Nothing
                End If
            Next
            OrderedClause = Nothing
            Code = CodeStore.ItemData("XFORMClassWriteAvailableQueryDataFooter")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMClassInitializeHeader")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMClassInitializeInitLoggers")
            sb.Append(Code.GetCode() & TermChar)

            'does the source DAL and destination DALs
            '15483
            'connstring
            For Each OrderedClause In pdoc.DatasetArray
                'this is the entry point and
                'it pulls the detail from the codestore
                'source DAL dec
                If OrderedClause.QueryDoc.SourceBindingLocale = QueryDesigner.Documents.QueryDocument.SourceLocale.Source Then
                    params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", OrderedClause.Alias))
                    '12E
                    'Write Open Instance Call
                    'Open DAL Instance
                    If OrderedClause.QueryDoc.RuntimeConnectionObj.ConnectionType = ConnectionTypes.Oracle Then
                        'the additional calls 
                        'are done in the class.instance.osrcinitsrcinstance method.
                        ConnectString = OrderedClause.QueryDoc.RuntimeConnectionObj.BuildConnectString()
                        ' Oracle connect strings get an OLE DB provider clause prepended. Other
                        ' types use BuildConnectString unchanged.
                        ConnectString = "Provider=Microsoft OLE DB Provider for Oracle;" & ConnectString
                        params.Add(New LanraTor.LanraTor.CRParameter("SRCINSTANCEPARAM", ConnectString))
                    Else
                        params.Add(New LanraTor.LanraTor.CRParameter("SRCINSTANCEPARAM", OrderedClause.QueryDoc.RuntimeConnectionObj.BuildConnectString()))
                    End If
                    ' The same params set feeds all three templates in this pass: instance DAL,
                    ' counters and handlers. Each template therefore sees ALIAS, SRCINSTANCEPARAM
                    ' and WRITETYPE.
                    params.Add(New LanraTor.LanraTor.CRParameter("WRITETYPE", "InsertOnly"))
                    pFnt.Parameters = params
                    Code = CodeStore.ItemData("XFORMClassInitializeSourceInstanceDAL") 'generate calls to initialize each Dataset's DAL
                    sb.Append(pFnt.Replace(Code.GetCode()) & TermChar)
                    ' destinations count code
                    Code = CodeStore.ItemData("XFORMClassInitializeInitCounters")
                    sb.Append(pFnt.Replace(Code.GetCode()) & TermChar)

                    Code = CodeStore.ItemData("XFORMClassInitializeAddHandlers")
                    sb.Append(pFnt.Replace(Code.GetCode()) & TermChar)
                    params.Clear()
                    pFnt.Parameters = Nothing
                End If
            Next
            OrderedClause = Nothing
            Code = CodeStore.ItemData("XFORMClassInitializeFooter")
            sb.Append(Code.GetCode() & TermChar)

            'dataset thread functions
            For Each OrderedClause In pdoc.DatasetArray
                'source DAL dec
                If OrderedClause.QueryDoc.SourceBindingLocale = QueryDesigner.Documents.QueryDocument.SourceLocale.Source Then
                    params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", OrderedClause.Alias))
                    params.Add(New LanraTor.LanraTor.CRParameter("QUERYNAME", OrderedClause.Name.Replace(Chr(34).ToString, String.Concat(Chr(34).ToString, Chr(34).ToString))))
                    pFnt.Parameters = params
                    Code = CodeStore.ItemData("XFORMClassDatasetWorkerThreadFunctions")
                    sb.Append(pFnt.Replace(Code.GetCode()) & TermChar)
                    params.Clear()
                    pFnt.Parameters = Nothing
                End If
            Next
            OrderedClause = Nothing

            'Cleanup routine
            Code = CodeStore.ItemData("XFORMClassCleanupHeader")
            sb.Append(Code.GetCode() & TermChar)
            For Each OrderedClause In pdoc.DatasetArray
                'source DAL dec
                If OrderedClause.QueryDoc.SourceBindingLocale = QueryDesigner.Documents.QueryDocument.SourceLocale.Source Then
                    params.Add(New LanraTor.LanraTor.CRParameter("ALIAS", OrderedClause.Alias))
                    ' JOBNAME here is the raw query Name, without the quote doubling applied to
                    ' QUERYNAME elsewhere.
                    params.Add(New LanraTor.LanraTor.CRParameter("JOBNAME", OrderedClause.Name))
                    pFnt.Parameters = params
                    Code = CodeStore.ItemData("XFORMClassCleanupSources")
                    sb.Append(pFnt.Replace(Code.GetCode()))
                    params.Clear()
                    pFnt.Parameters = Nothing
                End If
            Next
            OrderedClause = Nothing
            'source
            Code = CodeStore.ItemData("XFORMClassCleanupFooter")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMClassCreateTableHeader")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMClassCreateTableFooter")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMClassPreDMLHeader")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMClassPreDMLFooter")
            sb.Append(Code.GetCode() & TermChar)


            Code = CodeStore.ItemData("XFORMClassPostDMLHeader")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMClassPostDMLFooter")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMPostProcessHeader")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMPostProcessFooter")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMClassSummaryReportHeader")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMClassSummaryReportFooter")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMClassUpdateStatisticsHeader")
            sb.Append(Code.GetCode() & TermChar)

            Code = CodeStore.ItemData("XFORMClassUpdateStatisticsFooter")
            sb.Append(Code.GetCode() & TermChar)

            ' A single XDocument, with only DesignName set, is shared by every CRCompiler created
            ' in the loop below.
            XDoc = New XDocument()
            'leave this hard-coded...
            XDoc.DesignName = "BISDatasetJob"

            Code = CodeStore.ItemData("XFORMClassFooter")
            sb.Append(Code.GetCode() & TermChar)

            'process command objects
            For Each OrderedClause In pdoc.DatasetArray
                ' Reset per query so that a skipped or unmatched query does not re-append the
                ' previous query's DAL text.
                SourceString = ""
                If OrderedClause.QueryDoc.SourceBindingLocale = QueryDesigner.Documents.QueryDocument.SourceLocale.Source Then
                    cco = OrderedClause.QueryDoc.RuntimeConnectionObj
                    ' Connection types without a Case here get no DAL class, although they still
                    ' received the per-alias transform blocks above.
                    Select Case cco.ConnectionType
                        Case ConnectionTypes.MSSQL
                            SQLSource = New MSSQLCRObjectIcon()
                            SQLSource.ColumnLayout = New CRFs.CRStructure.CRFileStructure()
                            ' MSSQL and MySQL pass an empty second argument, while ODBC and
                            ' DB2/Oracle pass cco.Driver. The other connection details come from
                            ' the query's runtime connection object.
                            SQLSource.SetConnectionInfo("", "", cco.UserName, cco.Password, cco.Catalog, cco.OtherParams, cco.Server)
                            SQLSource.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.No
                            SQLSource.SQLSelect = OrderedClause.QueryDoc.RuntimeSQL
                            SQLSource.Alias = OrderedClause.Alias
                            SQLSource.Name = OrderedClause.Name
                            SQLSource.Action = MSSQLCRObjectIcon.MSSQLActions.None
                            SQLSource.DataType = CRObjectIcon.DataTypes.MSSQLBulk
                            SQLSource.IOType = CRObjectIcon.IOTypes.PrimaryInput
                            SQLSource.WaitTime = 7200
                            CRJ = New CRCompiler()
                            CRJ.Document = XDoc
                            ' A new CRCompiler is created for each source, and its BuildDALClass
                            ' output is appended right after the transform class.
                            SourceString = CRJ.BuildDALClass("BISDatasetJob", SQLSource, CodeStore, pFnt)
                            sb.Append(SourceString & TermChar)
                        Case ConnectionTypes.MySQL
                            ' Set if any source uses MySQL. It later decides which DALClasses
                            ' variant is emitted and whether the MySQL DAL block is added.
                            UseMySQL = True
                            MySQLSource = New MySQLCRObjectIcon()
                            MySQLSource.ColumnLayout = New CRFs.CRStructure.CRFileStructure()
                            MySQLSource.SetConnectionInfo("", "", cco.UserName, cco.Password, cco.Catalog, cco.OtherParams, cco.Server)
                            MySQLSource.GenerateSQL = MySQLCRObjectIcon.MySQLSQLGenerate.No
                            MySQLSource.SQLSelect = OrderedClause.QueryDoc.RuntimeSQL
                            MySQLSource.Alias = OrderedClause.Alias
                            MySQLSource.Name = OrderedClause.Name
                            MySQLSource.Action = MySQLCRObjectIcon.MySQLActions.None
                            MySQLSource.DataType = CRObjectIcon.DataTypes.MYSQL
                            MySQLSource.IOType = CRObjectIcon.IOTypes.PrimaryInput
                            MySQLSource.WaitTime = 7200
                            CRJ = New CRCompiler()
                            CRJ.Document = XDoc

                            SourceString = CRJ.BuildDALClass("BISDatasetJob", MySQLSource, CodeStore, pFnt)
                            sb.Append(SourceString & TermChar)
                        Case ConnectionTypes.ODBC
                            ODBCSource = New ODBCCRObjectIcon()
                            ODBCSource.ColumnLayout = New CRFs.CRStructure.CRFileStructure()
                            ODBCSource.SetConnectionInfo("", cco.Driver, cco.UserName, cco.Password, cco.Catalog, cco.OtherParams, cco.Server)
                            ODBCSource.GenerateSQL = ODBCCRObjectIcon.ODBCSQLGenerate.No
                            ODBCSource.SQLSelect = OrderedClause.QueryDoc.RuntimeSQL
                            ODBCSource.Alias = OrderedClause.Alias
                            ODBCSource.Name = OrderedClause.Name
                            ODBCSource.Action = ODBCCRObjectIcon.ODBCActions.None
                            ' ODBC and DB2/Oracle sources reuse DataTypes.MSSQLBulk, while MySQL
                            ' uses DataTypes.MYSQL.
                            ODBCSource.DataType = CRObjectIcon.DataTypes.MSSQLBulk
                            ODBCSource.IOType = CRObjectIcon.IOTypes.PrimaryInput
                            '15966
                            ODBCSource.WaitTime = 7200
                            CRJ = New CRCompiler()
                            CRJ.Document = XDoc

                            SourceString = CRJ.BuildDALClass("BISDatasetJob", ODBCSource, CodeStore, pFnt)
                            sb.Append(SourceString & TermChar)
                        Case ConnectionTypes.DB2, ConnectionTypes.Oracle
                            'other connection types, need different SQL
                            'need native SQL here
                            DB2Source = New OLEDBCRObjectIcon()
                            DB2Source.ColumnLayout = New CRFs.CRStructure.CRFileStructure()
                            DB2Source.SetConnectionInfo("", cco.Driver, cco.UserName, cco.Password, cco.Catalog, cco.OtherParams, cco.Server)
                            DB2Source.GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.No
                            DB2Source.SQLSelect = OrderedClause.QueryDoc.RuntimeSQL
                            DB2Source.Alias = OrderedClause.Alias
                            DB2Source.Name = OrderedClause.Name
                            DB2Source.Action = OLEDBCRObjectIcon.OleDbActions.None
                            DB2Source.DataType = CRObjectIcon.DataTypes.MSSQLBulk
                            DB2Source.IOType = CRObjectIcon.IOTypes.PrimaryInput
                            '15966
                            DB2Source.WaitTime = 7200
                            CRJ = New CRCompiler()
                            CRJ.Document = XDoc

                            SourceString = CRJ.BuildDALClass("BISDatasetJob", DB2Source, CodeStore, pFnt)
                            sb.Append(SourceString & TermChar)
                    End Select
                End If
            Next
            'now the source and dest DALs
            'the CRDALclasses class
            If UseMySQL = True Then
                'The following code syncs up the various DALClass strings and 
                'BuildDALClass to generate this section of code correctly.
                'It also compensates for multiple connection strings in a 
                'single DAL Class (mySQL and DB2 in the same DLL.)
                Code = CodeStore.ItemData("DALClasses")
                params.Clear()
                pFnt.Parameters = Nothing
                ' The two DALClasses variants differ only in MYSQLCOMMENT: a space here versus an
                ' apostrophe, the VB comment character, below. This branch also adds
                ' DALClassesMySQL. DB2COMMENT is an apostrophe in both.
                params.Add(New LanraTor.LanraTor.CRParameter("MYSQLCOMMENT", " "))
                params.Add(New LanraTor.LanraTor.CRParameter("DB2COMMENT", "'"))
                pFnt.Parameters = params
                sb.Append(pFnt.Replace(Code.GetCode()) & TermChar)
                Code = CodeStore.ItemData("DALClassesMySQL")
                sb.Append(Code.GetCode() & TermChar)
            Else
                Code = CodeStore.ItemData("DALClasses")
                params.Clear()
                pFnt.Parameters = Nothing
                params.Add(New LanraTor.LanraTor.CRParameter("MYSQLCOMMENT", "'"))
                params.Add(New LanraTor.LanraTor.CRParameter("DB2COMMENT", "'"))
                pFnt.Parameters = params
                sb.Append(pFnt.Replace(Code.GetCode()) & TermChar)
            End If

            'TextClass
            Code = CodeStore.ItemData("CRTextClass")
            sb.Append(Code.GetCode() & TermChar)
            'Mailer
            Code = CodeStore.ItemData("CRMailerObject")
            sb.Append(Code.GetCode() & TermChar)
            'process command class
            Code = CodeStore.ItemData("CRProcessClass")
            sb.Append(Code.GetCode() & TermChar)

            '12H
            'write out the loggers
            RaiseEvent Feedback(New CRCompilerFeedback(75, "Building Logger Classes..."))
            Code = CodeStore.ItemData("LoggersCode")
            sb.Append(Code.GetCode() & TermChar)
            'network drive mapping class
            Code = CodeStore.ItemData("visNetworkDriveMappingClass")
            sb.Append(Code.GetCode() & TermChar)
            'log message class
            Code = CodeStore.ItemData("LogMessageExClass")
            sb.Append(Code.GetCode() & TermChar)

            'JSE Class
            '12L
            Code = CodeStore.ItemData("JobClassEndClass")
            sb.Append(Code.GetCode() & TermChar)
            ' Closes the namespace opened for AsDLL at the top. AsEXE output gets no closing
            ' namespace.
            If CodeType = CodeTypes.AsDLL Then
                Code = CodeStore.ItemData("JobNamespaceEndNamespace")
                str_job = Code.GetCode()
                sb.Append(str_job & TermChar)
            End If

            RaiseEvent Feedback(New CRCompilerFeedback(80, "Generating Code..."))
            m_LastCodeRun = sb.ToString()
            ' On success the open stream is left in file_stream, and FileMode.Create truncates any
            ' existing file. If the lock is never obtained, no file is written, but LastCodeRun is
            ' still set.
            If GetLockedFileHandle(FilePath & FileName, IO.FileMode.Create, IO.FileAccess.Write) Then
                Try
                    ' The writer wraps the locked stream. Flushing before the close ensures the
                    ' buffered text reaches the file.
                    fs = New IO.StreamWriter(file_stream)
                    fs.WriteLine(sb.ToString())
                    fs.Flush()
                    fs.Close()
                    file_stream.Close()
                Catch ex As Exception
                    ' In Server mode a write error is rethrown. The outer Catch then raises the
                    ' error feedback and rethrows again.
                    If m_InstanceLocation = InstanceLocations.Local Then
                        MsgBox(ex.Message)
                    Else
                        Throw ex
                    End If
                Finally
                    'We must dispose the FileStream object before releasing the file handle.
                    If Not file_stream Is Nothing Then
                        ' Runs even when writing throws, so the exclusive lock is released.
                        ' Setting the field to Nothing makes the next GetLockedFileHandle start
                        ' fresh.
                        file_stream.Close()
                        file_stream = Nothing
                    End If
                End Try
            End If

            RaiseEvent Feedback(New CRCompilerFeedback(100, "Compilation Complete..."))

        Catch ex As Exception
            RaiseEvent Feedback(New CRCompilerFeedback(100, "Error..."))

            ' Local callers get a message built by ParseException, and Server callers get the
            ' exception.
            If m_InstanceLocation = InstanceLocations.Local Then
                MsgBox(ParseException(ex), , "Error")
            Else
                Throw ex
            End If
        Finally
            ' Runs on every exit path, so a final 100 event with empty text always follows the
            ' earlier 100 event.
            RaiseEvent Feedback(New CRCompilerFeedback(100, ""))
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Removes every CR, splits on LF, drops lines that start with "--" after leading whitespace,
    ''' and rejoins the rest with CRLF. Example: "a" CRLF "  -- x" CRLF "b" gives "a" CRLF "b" CRLF.
    ''' Input ending in a line break gets an extra CRLF from the final empty piece.
    ''' </summary>
    Private Function StripCommentLines(ByVal Code As String) As String
        Dim lines() As String
        Dim sep() As Char = {vbLf}
        Dim CodeOut As String = ""
        Dim TermChar As String = vbCr & vbLf
        Dim count As Integer
        'strip out comment lines, to fool the C3 compiler 
        Dim CommentChar As String = Chr(13)
        If Code Is Nothing Then Return ""
        If Code.Trim = "" Then Return ""
        ' CRs are removed first so that CRLF and bare LF input split the same way and no line
        ' keeps a trailing CR.
        Code = Code.Replace(CommentChar, "")
        lines = Code.Split(sep)
        For count = 0 To lines.GetUpperBound(0)
            If Not lines(count) Is Nothing Then
                ' An empty char array makes TrimStart strip whitespace, so indented "--" lines are
                ' caught too.
                If Not lines(count).TrimStart(New Char() {}).StartsWith("--") Then
                    CodeOut &= lines(count) & TermChar
                End If
            End If

        Next
        Return CodeOut
    End Function
    ''' <summary>
    ''' Matching ignores case but not surrounding spaces, so a name such as " INT" with a leading
    ''' space falls to the String default. Date and time types map to String, INT8 maps to Int64,
    ''' and TINYINT maps to Integer. A Nothing argument throws on ToUpper.
    ''' </summary>
    Public Function MapTypicalDatabaseTypesToVB(ByVal DatabaseType As String) As String
        ' Example: "varchar2" upper-cases to VARCHAR2 and returns String, while "bit" matches no
        ' case and also returns String. A String result therefore does not show whether the type
        ' was recognized.
        Select Case DatabaseType.ToUpper
            Case "NUMERIC"
                Return "Double"
            Case "SMALLINT"
                Return "Int16"
            Case "DATE"
                Return "String"
            Case "DATETIME"
                Return "String"
            Case "TIME"
                Return "String"
            Case "TIMESTAMP"
                Return "String"
            Case "STRING"
                Return "String"
            Case "DECIMAL"
                Return "Decimal"
            Case "DOUBLE"
                Return "Double"
            Case "DOUBLE PRECISION"
                Return "Double"
            Case "DOUBLE NULL"
                Return "Double"
            Case "CURRENCY"
                Return "Double"
            Case "MONEY"
                Return "Double"
            Case "INTEGER"
                Return "Integer"
            Case "INT"
                Return "Integer"
            Case "BIGINT"
                Return "Int64"
            Case "INT8"
                Return "Int64"
            Case "TINYINT"
                Return "Integer"
            Case "NUMBER"
                Return "Double"
            Case "FLOAT"
                Return "Double"
            Case "VARCHAR"
                Return "String"
            Case "VARCHAR2"
                Return "String"
            Case "CHAR"
                Return "String"
            Case "MEMO"
                Return "String"
            Case Else
                Return "String"
        End Select

    End Function
    ''' <summary>
    ''' Tries to open the file with FileShare.None, which excludes all other handles. On success it
    ''' returns True and leaves the stream open in file_stream for the caller to close.
    ''' </summary>
    Private Function GetLockedFileHandle _
    (ByVal m_FileName As String, _
    ByVal fm As IO.FileMode, _
    ByVal fa As IO.FileAccess) As Boolean
        'This function "loops" until there is no file 
        'sharing violation generated but each attempt 
        'to open the passed-in file.

        'Declare a Boolean to drop the loop and some
        'counters for done processing and timeout.
        Dim lbContinue As Boolean = True
        Dim lbDoneProcessing As Boolean = False
        Dim liRetryCounter As Integer = 0
        While lbContinue
            Try
                ' Any exception is retried, not just sharing violations. A missing folder or
                ' denied access therefore also waits out the full timeout.
                file_stream = New System.IO.FileStream(m_FileName, fm, fa, System.IO.FileShare.None)
                lbDoneProcessing = True
                lbContinue = False
            Catch ex As Exception
                'Log or do anything here...we'll try...
                'failure
                file_stream = Nothing
                lbContinue = True
            Finally
                ' Each failure adds one to the counter and sleeps one second before the check.
                ' With FileTimeout 30, the loop stops after the 31st failure, having slept about
                ' 31 seconds.
                If lbDoneProcessing = False Then
                    liRetryCounter += 1
                    System.Threading.Thread.Sleep(1000)
                    ' Because the check is strictly greater-than, a FileTimeout of 0 still allows
                    ' one failed attempt and one sleep before giving up.
                    If liRetryCounter > m_FileTimeout Then
                        lbContinue = False
                    End If
                Else
                    'Drop out...
                    lbContinue = False
                End If
            End Try
        End While
        ' After the timeout file_stream is Nothing, so the result is False.
        If file_stream Is Nothing Then
            lbDoneProcessing = False
        End If
        Return lbDoneProcessing
    End Function
End Class
End Namespace
