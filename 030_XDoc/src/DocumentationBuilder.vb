' Builds Word (.docx) job documentation with DOCXFramework and JobDocumenter, in four modes: one
' job held in memory, every job in an application domain's status list, a caller-given list of job
' names, and a job sequence walked recursively from a starting job. The three multi-job modes
' follow the same steps: find the domain by name, load CRJobStatus.xml, write a title page, let
' JobDocumenter append one section per job whose design file exists, then build the file and
' return its bytes as a MemoryStream, with any error text in the ByRef Errors argument. The
' sequence mode shares m_JobHierarchy and m_CurrentTreeLevel with RecurseJobs, which records each
' visited job with its depth. That list is then rendered into a second document whose XML replaces
' a bookmark placed after the title page. DumpMemoryStreamToFile writes a returned stream to disk,
' and the remaining methods are file and indentation helpers.
Option Explicit On

#Region "Imports"
Imports System.Data.SqlClient
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Text


#End Region ' Imports

#Region "DocumentationBuilder Class"
Public Class DocumentationBuilder

#Region "Private Class Variables"
    ''' <summary>
    ''' Depth of the job RecurseJobs is visiting. It is raised on entry and lowered in that method's
    ''' Finally, so it is back to 0 when the top call returns, and the starting job is recorded at
    ''' level 1.
    ''' </summary>
    Private m_CurrentTreeLevel As Int32
    ''' <summary>
    ''' Jobs visited by the latest DoFromSequenceJobDocumentation run, in visit order (a parent
    ''' before its children), each with its depth and its "SEQ" or "ETL" type. The list is replaced
    ''' at the start of each run.
    ''' </summary>
    Private m_JobHierarchy As ArrayList
#End Region ' Private Class Variables

#Region "Public Class Properties"

    ''' <summary>
    ''' Gives the caller the list object filled by the last sequence run; it is Nothing until
    ''' DoFromSequenceJobDocumentation has run once.
    ''' </summary>
    ReadOnly Property JobHierarchy() As ArrayList
        Get
            Return m_JobHierarchy
        End Get
    End Property
#End Region ' Public Class Properties

#Region "Public Class Methods"

    ''' <summary>
    ''' Documents one job held in memory: a title page, a screenshot of the given window as the job
    ''' image, one JobDocumenter section, and then the built file is moved to a path the user picks.
    ''' Errors are shown in a message box, not returned, and cancelling the dialog saves nothing.
    ''' </summary>
    Public Sub DoSingleJobDocumentation(ByVal xDoc As AldaZo.XDocument, _
                                        ByVal WindowHandle As IntPtr, _
                                        ByVal CurrentUserName As String, _
                                        ByVal ClientTempDirectory As String, _
                                        ByVal ClientDOCXTemplateDirectory As String, _
                                        ByVal AppDomains() As LanraTor.LanraTor.CRApplicationDomain)
        Dim DOCX As DOCXFramework
        Dim DOCXFilePath As String = ""
        Dim ImageData As DOCXImageData
        Dim Documenter As JobDocumenter
        Dim msImage As MemoryStream
        Dim LineBreak As String = ControlChars.NewLine
        Dim FileProcess As LanraTor.LanraTor.CRProcess
        Dim sfd As New SaveFileDialog
        ' Set only after StartDocument succeeds, so Finally calls Cleanup only on a document that
        ' was started; a failure in the constructor or in StartDocument skips it.
        Dim bInitialized As Boolean = False
        msImage = Nothing
        Try
            DOCX = New DOCXFramework(CurrentUserName, ClientTempDirectory, ClientDOCXTemplateDirectory)
            DOCX.StartDocument()
            bInitialized = True

            DOCX.InsertEmptyLinesBig(3)
            DOCX.InsertTitleText("ValtaTec Integration Studio")
            DOCX.InsertRegularText12ptBold("Job Documentation")
            ' Format with no style returns the text unchanged, so the date follows the current
            ' culture's short date pattern.
            DOCX.InsertRegularText12ptBold("Generated on:  " & Format(Now.ToShortDateString))
            DOCX.InsertPageBreak()

            ' The screenshot must be registered with AddImageReference before JobDocumenter is
            ' created, because the returned DOCXImageData is what the documenter receives to place
            ' the image.
            msImage = xDoc.GetScreenShotAsMemoryStream(WindowHandle, ClientTempDirectory)

            ImageData = DOCX.AddImageReference(msImage, DOCXFramework.ImageTypes.jpeg)
            ' This constructor takes the in-memory document and the window handle rather than
            ' design file text as in the other modes.
            Documenter = New JobDocumenter(xDoc, ImageData, DOCX, WindowHandle, AppDomains)
            Documenter.BuildDocumentation()

            ' Every mode keeps this order: close the document with EndDocumentAndSave, then call
            ' BuildDOCXFile and use the path it returns.
            DOCX.EndDocumentAndSave()
            DOCXFilePath = DOCX.BuildDOCXFile()

            If File.Exists(DOCXFilePath) = True Then
                sfd.Filter = "Microsoft Word Files (*.docx)|*.docx"
                sfd.FilterIndex = 1
                sfd.RestoreDirectory = True
                sfd.AddExtension = True
                sfd.DefaultExt = ".docx"
                sfd.OverwritePrompt = True
                sfd.Title = "Save Documentation"
                sfd.ShowHelp = False
                If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' File.Move throws when the target exists, so an existing file is deleted
                    ' first; if the delete fails, the error is ignored and the following Move
                    ' throws, which the outer Catch reports.
                    If File.Exists(sfd.FileName) = True Then
                        Try
                            File.Delete(sfd.FileName)
                        Catch ex As Exception

                        End Try
                    End If
                    File.Move(DOCXFilePath, sfd.FileName)
                    If MsgBox("Would you like to open the file?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Open?") = MsgBoxResult.Yes Then
                        ' Opens the saved file through CRProcess with an empty argument string and
                        ' does not wait for it.
                        FileProcess = New LanraTor.LanraTor.CRProcess(sfd.FileName, "")
                        FileProcess.RunNoWait()
                    End If
                    ' Returning inside Try still runs Finally, so the document is cleaned up on
                    ' this path too.
                    Return
                End If
            Else
                ' Reached only when BuildDOCXFile returned a path that does not exist.
                MsgBox("Build file does not exist, an unknown error prevented the documentation file from being built")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, "Error")
        Finally
            If DOCX IsNot Nothing Then
                If bInitialized Then
                    DOCX.Cleanup()
                End If
                DOCX = Nothing
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Documents every job in the named application domain's status list into one document and
    ''' returns the built file's bytes. Nothing with an empty Errors means the domain name matched
    ''' nothing or no status collection loaded; Nothing with "ERROR: " plus a message means an
    ''' exception occurred.
    ''' </summary>
    Public Function DoAllJobsDocumentation( _
                                                ByVal AppDomainName As String, _
                                                ByVal AppDomains() As LanraTor.LanraTor.CRApplicationDomain, _
                                                ByVal CurrentUserName As String, _
                                                ByVal ClientTempDirectory As String, _
                                                ByVal ClientDOCXTemplateDirectory As String, _
                                                ByRef Errors As String) As MemoryStream

        Dim i As Int32 = 0
        Dim AppDomainFound As Boolean = False
        Dim AppDomain As LanraTor.LanraTor.CRApplicationDomain
        Dim JobStatusFilePath As String = ""
        Dim JobStatusFunctions As LanraTor.LanraTor.CRJobStatusFunctions
        Dim ImageData As New DOCXImageData
        Dim Documenter As JobDocumenter
        Dim msImage As MemoryStream = Nothing
        Dim ExeImagePath As String = ""
        Dim JobDesignFileText As String = ""
        Dim DOCX As DOCXFramework
        Dim DOCXInitialized As Boolean = False
        Dim JobStatus As LanraTor.LanraTor.CRJobStatus
        Dim JW As LanraTor.LanraTor.CRJobWorld
        Dim msOutput As MemoryStream
        Dim sError As String = ""
        Dim iIndex As Int32 = 0
        Dim ReturnedFile As String = ""
        msOutput = Nothing

        Try
            ' Matches the domain name without regard to case through ToUpper. The first match ends
            ' the loop and AppDomain keeps that element.
            For i = 0 To AppDomains.GetUpperBound(0)
                AppDomain = CType(AppDomains(i), LanraTor.LanraTor.CRApplicationDomain)
                If AppDomain.m_ApplicationDomainName.ToUpper = AppDomainName.ToUpper Then
                    AppDomainFound = True
                    Exit For
                End If
            Next

            If AppDomainFound = True Then
                JobStatusFilePath = AppDomain.m_FilePath
                ' Builds the status file path from the domain's file path, a backslash if one is
                ' missing, the domain name and "\CRJobStatus.xml"; for example "C:\Jobs" and "Dev"
                ' give "C:\Jobs\Dev\CRJobStatus.xml".
                If JobStatusFilePath(JobStatusFilePath.Length - 1) <> "\" Then
                    JobStatusFilePath = JobStatusFilePath & "\"
                End If
                JobStatusFilePath = JobStatusFilePath & AppDomain.m_ApplicationDomainName
                JobStatusFilePath = JobStatusFilePath & "\CRJobStatus.xml"

                JobStatusFunctions = New LanraTor.LanraTor.CRJobStatusFunctions(JobStatusFilePath, 30)
                ' The list is loaded and Cleanup is called at once, yet JobStatusCollection is
                ' read afterwards; Finally calls Cleanup again.
                JobStatusFunctions.LoadJobStatusList()
                JobStatusFunctions.Cleanup()
                ' Without a loaded collection no document is started, so DOCXInitialized stays
                ' False and Finally skips DOCX.Cleanup.
                If IsNothing(JobStatusFunctions.JobStatusCollection) = False Then
                    DOCX = New DOCXFramework(CurrentUserName, ClientTempDirectory, ClientDOCXTemplateDirectory)
                    DOCX.StartDocument()
                    DOCXInitialized = True

                    DOCX.InsertEmptyLinesBig(3)
                    DOCX.InsertTitleText("ValtaTec Integration Studio")
                    DOCX.InsertRegularText12ptBold("Job Documentation")
                    DOCX.InsertRegularText12ptBold("Generated on:  " & Format(Now.ToShortDateString))
                    DOCX.InsertPageBreak()

                    For Each JobStatus In JobStatusFunctions.JobStatusCollection
                        iIndex += 1
                        JW = Nothing
                        ' CRJobWorld is built from the job's name and path and the domain's name
                        ' and path; it supplies JobDesignFile and ExePathOnly below.
                        JW = New LanraTor.LanraTor.CRJobWorld(JobStatus.JobName, JobStatus.JobPath, AppDomain.m_ApplicationDomainName, AppDomain.m_FilePath)

                        ' Status entries with an empty JobName get no section.
                        If JobStatus.JobName <> "" Then
                            Documenter = Nothing

                            JobDesignFileText = ReadTextFile(JW.JobDesignFile)
                            ' A new DOCXImageData per job keeps a job without JobImage.jpg from
                            ' reusing the previous job's image. ExePathOnly is joined to the file
                            ' name with no separator added.
                            ImageData = New DOCXImageData
                            If File.Exists(JW.ExePathOnly & "JobImage.jpg") = True Then
                                msImage = ReadFileIntoMemoryStream(JW.ExePathOnly & "JobImage.jpg")
                                ImageData = DOCX.AddImageReference(msImage, DOCXFramework.ImageTypes.jpeg)
                            End If
                            ' ReadTextFile returns this text for a missing design file, and such a
                            ' job gets no section.
                            If JobDesignFileText <> "No output found" Then
                                ' This constructor parses the design file text as XML, and each
                                ' BuildDocumentation call appends its job's section to the shared
                                ' DOCX.
                                Documenter = New JobDocumenter(JobDesignFileText, ImageData, DOCX, JobDocumenter.ReadFromTypes.XML, AppDomains)
                                Documenter.BuildDocumentation()
                            End If
                        End If
                    Next

                    DOCX.EndDocumentAndSave()
                    ReturnedFile = DOCX.BuildDOCXFile()
                    If IO.File.Exists(ReturnedFile) = True Then
                        ' The built file is read back into memory so the caller gets its bytes
                        ' rather than a temp path.
                        msOutput = ReadFileIntoMemoryStream(ReturnedFile)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception drops the partial output, so the caller sees Nothing together with the
            ' message.
            sError = "ERROR: " & ex.Message
            msOutput = Nothing
        Finally
            ' The check covers paths where the status functions were never created, such as an
            ' unmatched domain name.
            If IsNothing(JobStatusFunctions) = False Then
                JobStatusFunctions.Cleanup()
                JobStatusFunctions = Nothing
            End If
            If DOCX IsNot Nothing Then
                If DOCXInitialized Then
                    DOCX.Cleanup()
                End If
                DOCX = Nothing
            End If
        End Try

        Errors = sError
        Return msOutput

    End Function
    ''' <summary>
    ''' Works like DoAllJobsDocumentation, except that sections follow the order of ListOfJobNames,
    ''' each name looked up with GetJobStatus. A name given twice is documented twice, and there is
    ''' no check for an empty job name.
    ''' </summary>
    Public Function DoListOfJobsDocumentation(ByVal ListOfJobNames As ArrayList, _
                                                ByVal AppDomainName As String, _
                                                ByVal AppDomains() As LanraTor.LanraTor.CRApplicationDomain, _
                                                ByVal CurrentUserName As String, _
                                                ByVal ClientTempDirectory As String, _
                                                ByVal ClientDOCXTemplateDirectory As String, _
                                                ByRef Errors As String) As MemoryStream

        Dim i As Int32 = 0
        Dim AppDomainFound As Boolean = False
        Dim AppDomain As LanraTor.LanraTor.CRApplicationDomain
        Dim JobStatusFilePath As String = ""
        Dim JobStatusFunctions As LanraTor.LanraTor.CRJobStatusFunctions
        Dim ImageData As New DOCXImageData
        Dim Documenter As JobDocumenter
        Dim msImage As MemoryStream = Nothing
        Dim ExeImagePath As String = ""
        Dim JobDesignFileText As String = ""
        Dim DOCX As DOCXFramework
        Dim DOCXInitialized As Boolean = False
        Dim JobStatus As LanraTor.LanraTor.CRJobStatus
        Dim JW As LanraTor.LanraTor.CRJobWorld
        Dim msOutput As MemoryStream
        Dim sError As String = ""
        Dim iIndex As Int32 = 0
        Dim sCurrentJob As String = ""
        Dim ReturnedFile As String = ""
        msOutput = Nothing

        Try
            For i = 0 To AppDomains.GetUpperBound(0)
                AppDomain = CType(AppDomains(i), LanraTor.LanraTor.CRApplicationDomain)
                If AppDomain.m_ApplicationDomainName.ToUpper = AppDomainName.ToUpper Then
                    AppDomainFound = True
                    Exit For
                End If
            Next

            If AppDomainFound = True Then
                JobStatusFilePath = AppDomain.m_FilePath
                If JobStatusFilePath(JobStatusFilePath.Length - 1) <> "\" Then
                    JobStatusFilePath = JobStatusFilePath & "\"
                End If
                JobStatusFilePath = JobStatusFilePath & AppDomain.m_ApplicationDomainName
                JobStatusFilePath = JobStatusFilePath & "\CRJobStatus.xml"

                JobStatusFunctions = New LanraTor.LanraTor.CRJobStatusFunctions(JobStatusFilePath, 30)
                JobStatusFunctions.LoadJobStatusList()
                JobStatusFunctions.Cleanup()
                If IsNothing(JobStatusFunctions.JobStatusCollection) = False Then
                    DOCX = New DOCXFramework(CurrentUserName, ClientTempDirectory, ClientDOCXTemplateDirectory)
                    DOCX.StartDocument()
                    DOCXInitialized = True

                    DOCX.InsertEmptyLinesBig(3)
                    DOCX.InsertTitleText("ValtaTec Integration Studio")
                    DOCX.InsertRegularText12ptBold("Job Documentation")
                    DOCX.InsertRegularText12ptBold("Generated on:  " & Format(Now.ToShortDateString))
                    DOCX.InsertPageBreak()

                    ' For Each over the ArrayList converts each element to String into
                    ' sCurrentJob.
                    For Each sCurrentJob In ListOfJobNames
                        JobStatus = JobStatusFunctions.GetJobStatus(sCurrentJob)
                        JW = Nothing
                        JW = New LanraTor.LanraTor.CRJobWorld(JobStatus.JobName, JobStatus.JobPath, AppDomain.m_ApplicationDomainName, AppDomain.m_FilePath)

                        Documenter = Nothing

                        JobDesignFileText = ReadTextFile(JW.JobDesignFile)
                        ImageData = New DOCXImageData
                        If File.Exists(JW.ExePathOnly & "JobImage.jpg") = True Then
                            msImage = ReadFileIntoMemoryStream(JW.ExePathOnly & "JobImage.jpg")
                            ImageData = DOCX.AddImageReference(msImage, DOCXFramework.ImageTypes.jpeg)
                        End If
                        If JobDesignFileText <> "No output found" Then
                            Documenter = New JobDocumenter(JobDesignFileText, ImageData, DOCX, JobDocumenter.ReadFromTypes.XML, AppDomains)
                            Documenter.BuildDocumentation()
                        End If
                    Next

                    DOCX.EndDocumentAndSave()
                    ReturnedFile = DOCX.BuildDOCXFile()
                    If IO.File.Exists(ReturnedFile) = True Then
                        msOutput = ReadFileIntoMemoryStream(ReturnedFile)
                    End If
                End If
            End If
        Catch ex As Exception
            sError = "ERROR: " & ex.Message
            msOutput = Nothing
        Finally
            If IsNothing(JobStatusFunctions) = False Then
                JobStatusFunctions.Cleanup()
                JobStatusFunctions = Nothing
            End If
            If DOCX IsNot Nothing Then
                If DOCXInitialized Then
                    DOCX.Cleanup()
                End If
                DOCX = Nothing
            End If
        End Try

        Errors = sError
        Return msOutput

    End Function
    ''' <summary>
    ''' Documents a job sequence from FromJobName: RecurseJobs appends sections depth first, then a
    ''' hierarchy listing is built in a second document and its XML replaces the bookmark after the
    ''' title page. The listing therefore appears before the job sections even though it is built
    ''' after them. Return values follow DoAllJobsDocumentation.
    ''' </summary>
    Public Function DoFromSequenceJobDocumentation( _
                                                ByVal FromJobName As String, _
                                                ByVal AppDomainName As String, _
                                                ByVal AppDomains() As LanraTor.LanraTor.CRApplicationDomain, _
                                                ByVal CurrentUserName As String, _
                                                ByVal ClientTempDirectory As String, _
                                                ByVal ClientDOCXTemplateDirectory As String, _
                                                ByRef Errors As String) As MemoryStream

        Dim i As Int32 = 0
        Dim AppDomainFound As Boolean = False
        Dim AppDomain As LanraTor.LanraTor.CRApplicationDomain
        Dim JobStatusFilePath As String = ""
        Dim JobStatusFunctions As LanraTor.LanraTor.CRJobStatusFunctions
        Dim ImageData As DOCXImageData
        Dim Documenter As JobDocumenter
        Dim msImage As MemoryStream = Nothing
        Dim ExeImagePath As String = ""
        Dim JobDesignFileText As String = ""
        Dim DOCX As DOCXFramework
        Dim DOCXInitialized As Boolean = False
        Dim JobStatus As LanraTor.LanraTor.CRJobStatus
        Dim JW As LanraTor.LanraTor.CRJobWorld
        Dim msOutput As MemoryStream
        Dim sError As String = ""
        Dim iIndex As Int32 = 0
        Dim sCurrentJob As String = ""
        Dim ReturnedFile As String = ""
        msOutput = Nothing

        Try
            ' Resetting here keeps repeat calls from adding to the last run's list, and level 0
            ' makes the first RecurseJobs call record level 1.
            m_JobHierarchy = New ArrayList()
            m_CurrentTreeLevel = 0

            For i = 0 To AppDomains.GetUpperBound(0)
                AppDomain = CType(AppDomains(i), LanraTor.LanraTor.CRApplicationDomain)
                If AppDomain.m_ApplicationDomainName.ToUpper = AppDomainName.ToUpper Then
                    AppDomainFound = True
                    Exit For
                End If
            Next

            If AppDomainFound = True Then
                JobStatusFilePath = AppDomain.m_FilePath
                If JobStatusFilePath(JobStatusFilePath.Length - 1) <> "\" Then
                    JobStatusFilePath = JobStatusFilePath & "\"
                End If
                JobStatusFilePath = JobStatusFilePath & AppDomain.m_ApplicationDomainName
                JobStatusFilePath = JobStatusFilePath & "\CRJobStatus.xml"

                JobStatusFunctions = New LanraTor.LanraTor.CRJobStatusFunctions(JobStatusFilePath, 30)
                JobStatusFunctions.LoadJobStatusList()
                JobStatusFunctions.Cleanup()
                If IsNothing(JobStatusFunctions.JobStatusCollection) = False Then
                    DOCX = New DOCXFramework(CurrentUserName, ClientTempDirectory, ClientDOCXTemplateDirectory)
                    DOCX.StartDocument()
                    DOCXInitialized = True

                    DOCX.InsertEmptyLinesBig(3)
                    DOCX.InsertTitleText("ValtaTec Integration Studio")
                    DOCX.InsertRegularText12ptBold("Job Documentation")
                    DOCX.InsertRegularText12ptBold("Generated on:  " & Format(Now.ToShortDateString))
                    DOCX.InsertPageBreak()

                    ' The bookmark marks the position right after the title page and must be
                    ' placed before RecurseJobs appends any section.
                    DOCX.InsertBookmark("HIERARCHY")

                    RecurseJobs(FromJobName, DOCX, JobStatusFunctions, AppDomain, AppDomains)

                    Dim DOCXHeir As DOCXFramework
                    ' The second DOCXFramework is used only to produce the listing, whose RawXML
                    ' is placed into the main document.
                    DOCXHeir = New DOCXFramework(CurrentUserName, ClientTempDirectory, ClientDOCXTemplateDirectory)
                    Try
                        If Not m_JobHierarchy Is Nothing Then
                            DOCXHeir.InsertHeading1("Sequence Hierarchy - " & FromJobName)
                            DOCXHeir.InsertEmptyLinesBig(1)
                            Dim dbjh As DocumentationBuilderJobHierarchyObject
                            For Each dbjh In Me.m_JobHierarchy
                                ' Sequence jobs get a small blank line before them and a dark-red
                                ' highlight, with the indent passed apart from the name. Other
                                ' jobs are plain Courier lines. BuildTabsString(level - 1) leaves
                                ' level 1 unindented and indents level 3 by 10 spaces.
                                If dbjh.JobType = "SEQ" Then
                                    DOCXHeir.InsertEmptyLinesSmall(1)
                                    DOCXHeir.Courier10ptSpacedDarkRedHighlight(BuildTabsString(dbjh.HierarchyLevel - 1), dbjh.JobName)
                                Else
                                    DOCXHeir.InsertCourierText10pt(BuildTabsString(dbjh.HierarchyLevel - 1) & dbjh.JobName)
                                End If
                            Next
                            DOCXHeir.InsertPageBreak()
                            Dim sXMLText As String = DOCXHeir.RawXML
                            DOCX.ReplaceBookmark("HIERARCHY", sXMLText)
                        End If
                    Catch ex As Exception

                    Finally
                        ' Runs after a successful replacement and after a swallowed error alike;
                        ' an error in the listing does not stop the main document from being
                        ' saved.
                        DOCX.RemoveBookmark("HIERARCHY")
                        DOCXHeir.Cleanup()
                    End Try

                    DOCX.EndDocumentAndSave()
                    ReturnedFile = DOCX.BuildDOCXFile()
                    If IO.File.Exists(ReturnedFile) = True Then
                        msOutput = ReadFileIntoMemoryStream(ReturnedFile)
                    End If
                End If
            End If
        Catch ex As Exception
            sError = "ERROR: " & ex.Message
            msOutput = Nothing
        Finally
            If IsNothing(JobStatusFunctions) = False Then
                JobStatusFunctions.Cleanup()
                JobStatusFunctions = Nothing
            End If
            If DOCX IsNot Nothing Then
                If DOCXInitialized Then
                    DOCX.Cleanup()
                End If
                DOCX = Nothing
            End If
        End Try

        Errors = sError
        Return msOutput

    End Function
    ''' <summary>
    ''' Walks a sequence depth first. It documents the named job, records it in m_JobHierarchy at
    ''' the current depth, and, for a sequence job, compiles its sequence with CRCompiler and
    ''' recurses into each BATCHJobCRObjectIcon's JobName in the order BuildSequenceArray returns
    ''' them. Exceptions are swallowed, so a failing job ends only its own subtree. For example,
    ''' sequence A with batch jobs B and C records A at 1, B at 2 and C at 2.
    ''' </summary>
    Private Sub RecurseJobs(ByVal ParentJobName As String, _
                            ByRef DOCX As DOCXFramework, _
                            ByRef jsf As LanraTor.LanraTor.CRJobStatusFunctions, _
                            ByVal ad As LanraTor.LanraTor.CRApplicationDomain, _
                            ByVal AppDomains() As LanraTor.LanraTor.CRApplicationDomain)
        Dim CRCompiler As AldaZo.CRCompiler
        Dim ChildObjectList As New ArrayList

        Dim jw As LanraTor.LanraTor.CRJobWorld = Nothing
        Dim js As LanraTor.LanraTor.CRJobStatus = Nothing
        Dim JobDesignFileText As String = ""
        Dim Documenter As JobDocumenter = Nothing
        Dim Icon As AldaZo.CRObjectIcon = Nothing
        Dim ImageData As New DOCXImageData
        Dim ExeImagePath As String = ""
        Dim msImage As MemoryStream = Nothing

        Try
            ' The level is raised before the guard checks; Finally lowers it on every exit,
            ' including the early Return, so the count stays balanced.
            m_CurrentTreeLevel = m_CurrentTreeLevel + 1

            ' Nothing is treated as empty, and blank or whitespace-only names end the call without
            ' recording anything.
            If ParentJobName Is Nothing Then
                ParentJobName = ""
            End If

            If ParentJobName.Trim = "" Then
                Return
            End If

            js = jsf.GetJobStatus(ParentJobName)

            ' When GetJobStatus yields Nothing, the job is skipped and not added to the hierarchy.
            If IsNothing(js) = False Then
                jw = Nothing
                jw = New LanraTor.LanraTor.CRJobWorld(js.JobName, js.JobPath, ad.m_ApplicationDomainName, ad.m_FilePath)

                Documenter = Nothing

                JobDesignFileText = ReadTextFile(jw.JobDesignFile)
                ' ImageData is local to each call, so a job without JobImage.jpg does not pick up
                ' its parent's image.
                If File.Exists(jw.ExePathOnly & "JobImage.jpg") = True Then
                    msImage = ReadFileIntoMemoryStream(jw.ExePathOnly & "JobImage.jpg")
                    ImageData = DOCX.AddImageReference(msImage, DOCXFramework.ImageTypes.jpeg)
                End If
                If JobDesignFileText <> "No output found" Then
                    Documenter = New JobDocumenter(JobDesignFileText, ImageData, DOCX, JobDocumenter.ReadFromTypes.XML, AppDomains)
                    Documenter.BuildDocumentation()
                    ' The entry is added after the job's own section and before its children's, so
                    ' list order matches section order. The type text is "SEQ" for sequence jobs
                    ' and "ETL" otherwise.
                    Dim dbjh As New DocumentationBuilderJobHierarchyObject(js.JobName, Me.m_CurrentTreeLevel, IIf(Documenter.IsJobSequenceJob = True, "SEQ", "ETL"))
                    Me.m_JobHierarchy.Add(dbjh)
                    If Documenter.IsJobSequenceJob() Then
                        Dim bl As AldaZo.CRCollectionCRObjectIcon
                        Dim ob As AldaZo.CRObjectIcon
                        ' The compiler is given the job's parsed document, and BuildSequenceArray
                        ' returns the sequence's icons; only batch job icons lead to further
                        ' recursion.
                        CRCompiler = New AldaZo.CRCompiler
                        CRCompiler.Document = Documenter.BISJob
                        bl = CRCompiler.BuildSequenceArray(Documenter.BISJob, ChildObjectList)
                        For Each ob In bl
                            If TypeOf (ob) Is AldaZo.BATCHJobCRObjectIcon Then
                                RecurseJobs(CType(ob, AldaZo.BATCHJobCRObjectIcon).JobName, DOCX, jsf, ad, AppDomains)
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception

        Finally
            ' Restores the parent's level on every exit, whether normal, an early Return or a
            ' swallowed exception.
            m_CurrentTreeLevel = m_CurrentTreeLevel - 1
            Documenter = Nothing
            JobDesignFileText = Nothing
            jw = Nothing
            Icon = Nothing
            CRCompiler = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Writes the whole stream to a .docx file. When ShowDialog is True, sFullPath is ignored and
    ''' the user picks the path; otherwise sFullPath is used, replacing any existing file. A Nothing
    ''' stream or a cancelled dialog writes nothing and returns True. Exceptions are rethrown, so
    ''' the method returns True whenever it returns.
    ''' </summary>
    Public Function DumpMemoryStreamToFile(ByVal sFullPath As String, _
                                                ByVal ms As MemoryStream, _
                                                ByVal ShowDialog As Boolean) As Boolean
        Dim fs As FileStream = Nothing
        Dim fp As LanraTor.LanraTor.CRProcess
        Dim bReturn As Boolean = True
        Dim sfd As New SaveFileDialog
        fp = Nothing


        Try
            If Not ms Is Nothing Then
                If ShowDialog Then
                    sfd.Filter = "Microsoft Word Files (*.docx)|*.docx"
                    sfd.FilterIndex = 1
                    sfd.RestoreDirectory = True
                    sfd.AddExtension = True
                    sfd.DefaultExt = ".docx"
                    sfd.OverwritePrompt = True
                    sfd.Title = "Save Documentation"
                    sfd.ShowHelp = False
                    If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        If File.Exists(sfd.FileName) = True Then
                            Try
                                File.Delete(sfd.FileName)
                            Catch ex As Exception

                            End Try
                        End If
                        ' MemoryStream.WriteTo copies the whole buffer whatever the stream's
                        ' Position is, so a stream just read from a file is written in full.
                        fs = New FileStream(sfd.FileName, FileMode.Create)
                        ms.WriteTo(CType(fs, Stream))
                        If Not fs Is Nothing Then
                            fs.Flush()
                            fs.Close()
                            fs = Nothing
                        End If

                        If MsgBox("Would you like to open the file?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Open?") = MsgBoxResult.Yes Then
                            fp = New LanraTor.LanraTor.CRProcess(sfd.FileName, "")
                            fp.RunNoWait()
                        End If
                    End If
                Else
                    If File.Exists(sFullPath) = True Then
                        Try
                            File.Delete(sFullPath)
                        Catch ex As Exception

                        End Try
                    End If
                    ' FileMode.Create would also overwrite; the delete before it only adds an
                    ' attempt whose failure is ignored.
                    fs = New FileStream(sFullPath, FileMode.Create)
                    ms.WriteTo(CType(fs, Stream))
                    If Not fs Is Nothing Then
                        fs.Flush()
                        fs.Close()
                        fs = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            bReturn = False
            Throw ex
        Finally
            ' Closes the file when a write threw before the inline Close ran.
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

        Return bReturn

    End Function
    ''' <summary>
    ''' Loads a whole file into a MemoryStream positioned at 0. A missing file raises an exception,
    ''' and FileShare.ReadWrite lets a file still open for writing elsewhere be read.
    ''' </summary>
    Public Function ReadFileIntoMemoryStream(ByVal FilePath As String) As MemoryStream
        Dim ms As MemoryStream = Nothing
        Dim b() As Byte = Nothing
        Dim s As FileStream = Nothing
        Try
            If Not File.Exists(FilePath) Then
                Throw New Exception("File does not exist [ReadFileInfoMemoryStream]")
            End If
            s = New FileStream(FilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' The upper bound is Length - 1, so the array holds Length bytes: a 10-byte file gives
            ' b(9), and an empty file gives b(-1), an empty array and an empty stream.
            ReDim b(CInt(s.Length - 1))
            s.Read(b, 0, b.Length)
            ms = New MemoryStream(b)
        Catch ex As Exception
            Throw ex
        Finally
            If Not s Is Nothing Then
                s.Close()
                s.Dispose()
                s = Nothing
            End If
        End Try
        Return ms
    End Function
    ''' <summary>
    ''' Returns "No output found" when the file is missing; an error while opening or reading is
    ''' passed on to the caller.
    ''' </summary>
    Public Function ReadTextFile(ByVal sFile As String) As String
        Dim sResult As String = ""
        Dim oEnc As System.Text.Encoding
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Dim sCodePage As String = Nothing
        Dim sSampleEncText As String = ""
        Dim sToken As String = ""

        sResult = ""
        sSampleEncText = ""
        sToken = ""

        If Not File.Exists(sFile) Then
            Return "No output found"
        End If

        Try
            ' sCodePage starts as Nothing, so ISO-8859-1 is chosen. A numeric value would be taken
            ' as a code page number, any other value as an encoding name.
            If sCodePage Is Nothing Then
                sCodePage = "ISO-8859-1"
            End If
            If sCodePage.Trim = "" Then
                sCodePage = "ISO-8859-1"
            End If

            If IsNumeric(sCodePage) = True Then
                oEnc = System.Text.Encoding.GetEncoding(CInt(sCodePage))
            Else
                oEnc = System.Text.Encoding.GetEncoding(sCodePage)
            End If

            ' FileShare.Read lets other readers open the file but blocks writers while it is read.
            fs = New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.Read)
            sr = New StreamReader(fs, oEnc)

            sResult = sr.ReadToEnd()
        Catch ex As Exception
            ' Throw without an argument passes the exception on with its original stack trace.
            Throw
        Finally
            If Not sr Is Nothing Then
                sr.Close()
                sr = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try
        Return sResult
    End Function
    ''' <summary>
    ''' Returns five spaces per level rather than tab characters. For example, 2 gives 10 spaces,
    ''' and 0 or a negative count gives "".
    ''' </summary>
    Public Function BuildTabsString(ByVal NumTabs As Int32) As String
        Dim sTabs As String = "     "
        Dim i As Int32 = 0
        Dim sReturn As String = ""
        For i = 1 To NumTabs
            sReturn = sReturn & sTabs
        Next
        Return sReturn
    End Function
#End Region ' Public Class Methods

End Class
#End Region ' DocumentationBuilder Class
