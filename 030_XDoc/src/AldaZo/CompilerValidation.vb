' Implements a dialog form that checks a job design before it is compiled or run, and remembers
' whether the user chose to go ahead. On load it sends a job-info request to the server through a
' blocking send-and-wait form, then handles the reply in ProcessJobValidationInfo. In PreCompile
' mode that reply triggers ValidateJob, which checks every design object, the batch sequence and
' the mapped columns along XFORM connections, and stores any findings for the View Warnings
' button. In PreRun mode it only checks whether the compiled executable exists and whether the job
' is already running. The caller reads Status, ValidationStatus, FinalValidationResults and
' JobInfo after the dialog closes.
#Region "Imports"
Imports System
Imports DBQueryWizardControl
Imports CRNodes
Imports CRFs
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Collections
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml
Imports System.Web
Imports System.Environment
Imports PelreTo.PririRia
Imports CRHash.CRHash
Imports CREncryption.CREncryptDecrypt
Imports LanraTor.LanraTor
Imports XDoc.AldaZo
Imports System.ComponentModel
#End Region

Namespace AldaZo
''' <summary>
''' Lifetime: construct, optionally set PreValidateOnly and the job properties, show the form, then
''' read the results. Most of the work runs inside the Load handler, not in the constructor.
''' </summary>
Public Class CompilerValidation

    ''' <summary>
    ''' Server connection supplied by the caller; if it is Nothing, Load reports an error and closes
    ''' the form before any request is sent.
    ''' </summary>
    Dim m_Conn As PelreTo.PririRia.SmartConnection
    ''' <summary>
    ''' Timeout passed to CRSendAndWaitForm, both when it is created and when it is reset
    ''' afterwards.
    ''' </summary>
    Dim ServerWaitTime As Integer
    Dim pDoc As XDocument
    Dim m_AppDomainName As String
    Dim m_AppDomainPath As String
    Dim m_JobName As String
    Dim m_JobPath As String
    ''' <summary>
    ''' Searched by Init to find the file path for the document's application domain.
    ''' </summary>
    Dim m_AppDomains() As CRApplicationDomain
    ''' <summary>
    ''' Built in Load from the job fields, then replaced by the server's reply when that reply
    ''' carries a JobValidationInfo.
    ''' </summary>
    Dim jvi As JobValidationInfo
    Dim m_ValidationType As ValidationTypes
    ''' <summary>
    ''' Becomes True only in btnOK_Click; Load, ProcessJobValidationInfo and Cancel all leave or set
    ''' it to False.
    ''' </summary>
    Dim m_Status As Boolean
    Dim m_ValidationStatus As Boolean
    ''' <summary>
    ''' Holds ValidationWarningClass entries after ValidateJob; it is Nothing rather than an empty
    ''' list when nothing was found.
    ''' </summary>
    Dim m_FinalValidationResults As ArrayList
    ''' <summary>
    ''' Picks the OK-button caption in PreCompile mode: OK when True, Compile when False. It must be
    ''' set before Load runs to take effect.
    ''' </summary>
    Dim m_PreValidateOnly As Boolean

#Region " Constructor "

    ''' <summary>
    ''' Only stores its arguments; no server traffic happens until the form's Load event.
    ''' </summary>
    Public Sub New(ByVal ValidationType As ValidationTypes, ByVal Doc As XDocument, ByVal AppDomains() As CRApplicationDomain, ByVal conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        InitializeComponent()
        Me.m_Conn = conn
        Me.ServerWaitTime = WaitTime
        Me.pDoc = Doc
        Me.m_AppDomains = AppDomains
        Me.m_ValidationType = ValidationType
        Me.m_PreValidateOnly = False

    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' PreCompile runs the full design validation; PreRun only checks the compiled file and the
    ''' running state reported by the server.
    ''' </summary>
    Public Enum ValidationTypes
        PreCompile
        PreRun
    End Enum

    ''' <summary>
    ''' Nothing until ValidateJob finds at least one warning or error, so a Nothing value means a
    ''' clean validation or no validation at all.
    ''' </summary>
    Public ReadOnly Property FinalValidationResults() As ArrayList
        Get
            Return m_FinalValidationResults
        End Get
    End Property

    Public Property PreValidateOnly() As Boolean
        Get
            Return m_PreValidateOnly
        End Get
        Set(ByVal Value As Boolean)
            m_PreValidateOnly = Value
        End Set
    End Property

    ''' <summary>
    ''' In PreRun mode the caller must set JobName, JobPath and the AppDomain properties before
    ''' Load, because Init only runs for PreCompile. In PreCompile mode Init overwrites them from
    ''' the document.
    ''' </summary>
    Public Property JobName() As String
        Get
            Return m_JobName
        End Get
        Set(ByVal Value As String)
            m_JobName = Value
        End Set
    End Property

    Public Property JobPath() As String
        Get
            Return m_JobPath
        End Get
        Set(ByVal Value As String)
            m_JobPath = Value
        End Set
    End Property

    Public Property AppDomainName() As String
        Get
            Return m_AppDomainName
        End Get
        Set(ByVal Value As String)
            m_AppDomainName = Value
        End Set
    End Property

    Public Property AppDomainPath() As String
        Get
            Return m_AppDomainPath
        End Get
        Set(ByVal Value As String)
            m_AppDomainPath = Value
        End Set
    End Property

    ''' <summary>
    ''' After a successful round trip this is the object returned by the server, not the one built
    ''' locally.
    ''' </summary>
    Public ReadOnly Property JobInfo() As PelreTo.PririRia.JobValidationInfo
        Get
            Return jvi
        End Get
    End Property

    ''' <summary>
    ''' Result of the last ValidateJob call; stays False in PreRun mode because no validation runs
    ''' there.
    ''' </summary>
    Public ReadOnly Property ValidationStatus() As Boolean
        Get
            Return m_ValidationStatus
        End Get
    End Property

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

#End Region

#Region " Form Control "

    ''' <summary>
    ''' The order matters: reset the results, show the form, fill in the job fields, ask the server,
    ''' then process the reply. The reply handler drives validation and enables the buttons.
    ''' </summary>
    Private Sub CompilerValidation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Initialize validation status flags
        m_Status = False
        m_ValidationStatus = False
        m_FinalValidationResults = Nothing

        ' Showing and pumping messages first lets the form paint before the blocking server round
        ' trip begins.
        Me.Show()
        System.Windows.Forms.Application.DoEvents()
        Try
            If m_Conn Is Nothing Then
                MsgBox("Not connected to server, local or remote", MsgBoxStyle.Information, "Error")
                Me.Close()
                Exit Sub
            End If

            ' Init must run before jvi is built, since it fills m_JobName, m_JobPath and the
            ' AppDomain fields from the document.
            If m_ValidationType = ValidationTypes.PreCompile Then
                If Me.m_PreValidateOnly Then
                    Me.btnOK.Text = "OK"
                Else
                    Me.btnOK.Text = "Compile"
                End If

                ' Stays disabled until ProcessJobValidationInfo finds that ValidateJob returned
                ' False.
                Me.btnViewWarnings.Visible = True
                Me.btnViewWarnings.Enabled = False
                Me.Init()
            Else
                Me.btnViewWarnings.Visible = False
                Me.btnOK.Text = "Run"
            End If

            jvi = New JobValidationInfo
            jvi.JobFilename = Me.m_JobPath
            jvi.JobName = Me.m_JobName
            jvi.AppDomain = Me.m_AppDomainName
            jvi.AppDomainPath = Me.m_AppDomainPath

            lblHeader.Text = "Job name: "
            lblJobName.Text = Me.m_JobName
            lblStatus.Text = "Obtaining job information"

            ' Using Non-Modal "Send and Wait" object on thread coordinates all communication to server
            Dim p As New CRSendAndWaitForm(m_Conn, ServerWaitTime)
            ' ShowDialog sends this command as the dialog opens and waits for a reply command
            ' named PROCESSJOBVALIDATIONINFO, or until ServerWaitTime elapses.
            Dim ProcessCommand As PelreTo.PririRia.CRProcessCommand = New CRProcessCommand("ADMIN_REQUESTJOBVALIDATIONINFO", CRProcessCommand.CRCommandState.NONE)
            ProcessCommand.ObjectToProcess = jvi
            p.SendObject = ProcessCommand
            p.SendOnShowDialog = True
            p.ExpectedReturnCommand = "PROCESSJOBVALIDATIONINFO"
            Try
                p.ShowDialog()
                ' On timeout or an empty reply, ProcessJobValidationInfo is skipped. No validation
                ' runs, the status label keeps reading "Obtaining job information", and the
                ' buttons keep their earlier state.
                If p.TimedOutFlag = False Then
                    If Not p.ReturnObject Is Nothing Then
                        ProcessJobValidationInfo(p.ReturnObject)
                    End If
                End If
            Finally
                ' We are done with the form - release internal resources
                p.Reset(m_Conn, ServerWaitTime)
                ' The Finally block releases the send-and-wait form even when ShowDialog or the
                ' reply processing throws.
                p.UnHookEvents()
                p.Dispose()
                p = Nothing
            End Try

        Catch ex As Exception
            ' Any failure, including one raised while processing the reply, is reported here and
            ' the form stays open.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Takes the AppDomain name, design name and file name from the document. Any exception, such
    ''' as one from iterating the domain array, is shown in a message box and leaves the remaining
    ''' fields as they were.
    ''' </summary>
    Private Sub Init()
        ' PreCondition - Program name and AppDomain must have been set with 
        ' public properties p.AppDomainName, p.JobName and p.AppDomainPath

        If pDoc Is Nothing Then
            Exit Sub
        End If

        Try
            Dim ad As CRApplicationDomain
            m_AppDomainName = pDoc.AppDomain
            ' Every matching domain overwrites the path, so the last match wins; with no match,
            ' m_AppDomainPath keeps its previous value.
            For Each ad In Me.m_AppDomains
                If ad.m_ApplicationDomainName = m_AppDomainName Then
                    m_AppDomainPath = ad.m_FilePath
                End If
            Next
            m_JobName = pDoc.DesignName
            m_JobPath = pDoc.Filename

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Public so other code can close the dialog; it restores the cursor before closing.
    ''' </summary>
    Public Sub CleanupAndExit()
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub

    ''' <summary>
    ''' If the reply is not a CRProcessCommand wrapping JobValidationInfo, the locally built jvi is
    ''' kept and used for the status checks below.
    ''' </summary>
    Private Sub ProcessJobValidationInfo(ByVal obj As Object)
        If TypeOf (obj) Is CRProcessCommand Then
            Dim pc As CRProcessCommand = CType(obj, CRProcessCommand)
            If TypeOf (pc.ObjectToProcess) Is JobValidationInfo Then
                jvi = Nothing
                jvi = CType(pc.ObjectToProcess, JobValidationInfo)
            End If
        End If

        ' The warnings button is enabled exactly when ValidateJob reports findings; the Compile/OK
        ' button is blocked only by a running job, not by warnings.
        If m_ValidationType = ValidationTypes.PreCompile Then
            If Not ValidateJob() Then
                Me.btnViewWarnings.Enabled = True
            Else
                Me.btnViewWarnings.Enabled = False
            End If

            If Me.m_PreValidateOnly Then
                Me.btnOK.Text = "OK"
            Else
                Me.btnOK.Text = "Compile"
            End If

            Progress.Value = 100
            Me.m_Status = False
            ' The comparison trims and upper-cases first, so " running " also counts as running.
            If jvi.CurrentStatus.Trim.ToUpper = "RUNNING" Then
                lblStatus.Text = "Unable to compile, Job is currently running!"
                Me.btnOK.Enabled = False
            Else
                Me.btnOK.Enabled = True
            End If

        Else        ' ValidationTypes.PreRun

            ' FileExists comes from the server reply; Run is enabled only when the file exists and
            ' the job is not running.
            If jvi.FileExists Then  ' - Job has already been compiled !
                Progress.Value = 100
                Me.m_Status = False
                Me.btnOK.Text = "Run"
                If jvi.CurrentStatus.Trim.ToUpper = "RUNNING" Then
                    Me.btnOK.Enabled = False
                    lblStatus.Text = "Unable to run this job, it is already running..."
                Else
                    Me.btnOK.Enabled = True
                    lblStatus.Text = "Job is ready, click Run..."
                End If

            Else    'Job has not been compiled - display message and don't let user run it !!
                Progress.Value = 100
                Me.m_Status = False
                Me.btnOK.Text = "Run"
                Me.btnOK.Enabled = False
                lblStatus.Text = "You must compile the job before it can be run - (Job executable does not exist)"

            End If
        End If
    End Sub

#End Region

#Region " Validation "

    ''' <summary>
    ''' Runs three passes that all add to one list: per-object validation, the batch sequence check,
    ''' and checks on columns along XFORM connections. It returns True only when the list is empty,
    ''' and it updates the labels, the progress bar, m_FinalValidationResults and
    ''' m_ValidationStatus.
    ''' </summary>
    Public Function ValidateJob() As Boolean
        Dim GenericValidationWarnings As ArrayList
        Dim SQLStatement As String
        Dim conn As Connections
        Dim obj As CRCollectionCRObjectIcon
        Dim pCompiler As CRCompiler
        Dim nSequence As Integer
        Dim Warning As String
        Dim SequenceArrayErrors As ArrayList
        Dim fs As CRFs.CRStructure.FileStructure
        Dim fsItem As CRStructure.CRFileStructureItem
        Dim fsItems As CRStructure.CRFileStructureItems
        Dim OutputHasJoin As Boolean
        Dim PctComplete As Integer
        Dim bSuccess As Boolean
        Dim crObj, crObjSrc As CRObjectIcon
        Dim oSrc As CRObjectIcon = Nothing
        Dim ValidationWarning As ValidationWarningClass

        ' Initialize flags
        bSuccess = True

        ' Initialize variables
        Dim Warnings As New ArrayList
        SequenceArrayErrors = New ArrayList
        ' nSequence starts at 1 and is incremented before the percentage is computed. With 4
        ' objects, progress reads 50, 75, then 100 and 125, both capped to 90, which leaves 100
        ' for the end of the method.
        nSequence = 1

        If Not pDoc Is Nothing AndAlso Not pDoc.CRObjectArray Is Nothing Then

            Dim nTotObj As Integer = pDoc.CRObjectArray.Count

            ' *** Validate directly thru properties of each object in doc ***
            For Each crObj In pDoc.CRObjectArray
                If crObj.Name IsNot Nothing Then
                    Me.lblStatus.Text = "Validating: " & crObj.Name
                    Application.DoEvents()
                End If

                OutputHasJoin = False
                ' An object counts as having a join input when some connection starts at a tag
                ' containing XFORM and ends at this object's tag; the first such connection ends
                ' the search.
                If Not (pDoc.ConnectionArray Is Nothing) AndAlso pDoc.ConnectionArray.Count > 0 Then
                    For Each conn In pDoc.ConnectionArray
                        If InStr(conn.FromCRObject, "XFORM") > 0 And conn.ToCRObject = crObj.Tag Then
                            OutputHasJoin = True
                            Exit For
                        End If
                    Next
                End If

                'For Intermediary Table, pass in TRUE if there is a JOIN into the output
                GenericValidationWarnings = GenericObjectValidation(crObj, OutputHasJoin)

                If Not GenericValidationWarnings Is Nothing Then
                    Warnings.AddRange(GenericValidationWarnings)
                End If

                nSequence = nSequence + 1

                ' Calculate % complete based of # of objects verified thus far
                If nTotObj > 0 Then
                    PctComplete = CInt((nSequence / nTotObj) * 100)
                    If PctComplete > 90 Then
                        PctComplete = 90
                    End If
                Else
                    PctComplete = 50
                End If

                Me.Progress.Value = PctComplete
                Application.DoEvents()
            Next
        End If


        ' Run validations for batch processes
        If Not pDoc Is Nothing AndAlso Me.pDoc.JobType = XDocument.JobTypes.BatchProcess Then

            ' Call sequence generator to verify object order
            pCompiler = New CRCompiler
            ' Only the error strings gathered in SequenceArrayErrors are used; the returned
            ' sequence is discarded. Each string becomes an Error-type entry attributed to the
            ' whole job.
            obj = pCompiler.BuildSequenceArray(Me.pDoc, SequenceArrayErrors)

            If SequenceArrayErrors.Count > 0 Then
                For Each Warning In SequenceArrayErrors
                    Dim ValidationError As New ValidationWarningClass
                    ValidationError.WarningType = ValidationWarningClass.WarningTypes.Error
                    ValidationError.ObjectName = pDoc.DesignName
                    ValidationError.ObjectType = "Job"
                    ValidationError.Comment = Warning
                    Warnings.Add(ValidationError)
                Next
            End If

            obj = Nothing
            SequenceArrayErrors = Nothing

        End If

        ' *** Validate Joins ***
        Me.lblStatus.Text = "Validating Joins...."
        System.Windows.Forms.Application.DoEvents()

        ' Column checks need at least one object and a non-Nothing connection list; otherwise only
        ' the earlier passes contribute.
        If Not pDoc Is Nothing AndAlso Not pDoc.CRObjectArray Is Nothing AndAlso pDoc.CRObjectArray.Count > 0 AndAlso Not pDoc.ConnectionArray Is Nothing Then

            ' *** KEY COLUMN VALIDATION ***
            For Each conn In pDoc.ConnectionArray
                ' For a connection into an XFORM node, the key columns of the join source are
                ' checked. Because the inner test also requires the From tag to contain XFORM, key
                ' warnings come only from connections where both tags contain XFORM.
                If InStr(conn.ToCRObject, "XFORM") > 0 Then
                    ' *** In order to do validation, we must match up the join XForm to where it came 
                    ' from and validate those properties against the Key Column(s) that have been 
                    ' set on it 
                    oSrc = Nothing
                    For Each crObjSrc In pDoc.CRObjectArray
                        ' Join input (Source of Join XForm)
                        If crObjSrc.IOType <> CRObjectIcon.IOTypes.PrimaryInput And crObjSrc.Tag = conn.FromCRObject Then
                            oSrc = crObjSrc
                            Exit For
                        End If
                    Next
                    If Not oSrc Is Nothing Then
                        If Not oSrc.GetJoinFileStructures Is Nothing Then
                            fsItems = CType(oSrc.GetJoinFileStructures, CRStructure.CRFileStructureItems)
                            If Not fsItems Is Nothing Then
                                For Each fsItem In fsItems
                                    If Not fsItem.CRFs Is Nothing Then
                                        For Each fs In fsItem.CRFs
                                            If fs.IsKey AndAlso InStr(conn.FromCRObject, "XFORM") > 0 Then
                                                ' Code that is Nothing is treated as empty. Key code
                                                ' is not trimmed, so "   " produces the must-Return
                                                ' warning rather than the not-mapped one, and "x =
                                                ' 1" also produces the must-Return warning.
                                                If Not fs.Code Is Nothing Then SQLStatement = fs.Code Else SQLStatement = ""
                                                If SQLStatement = "" Then
                                                    ValidationWarning = New ValidationWarningClass
                                                    ValidationWarning.WarningType = ValidationWarningClass.WarningTypes.Warning
                                                    ValidationWarning.ObjectName = oSrc.Name & " (" & oSrc.Alias & ")"
                                                    ValidationWarning.ObjectType = oSrc.DataType.ToString
                                                    ValidationWarning.Comment = "No columns, data, or code has been mapped to KEY Column: " & oSrc.Alias & "." & fs.AliasColumnName
                                                    Warnings.Add(ValidationWarning)
                                                ElseIf InStr(SQLStatement, "Return") = 0 Then
                                                    ValidationWarning = New ValidationWarningClass
                                                    ValidationWarning.WarningType = ValidationWarningClass.WarningTypes.Warning
                                                    ValidationWarning.ObjectName = oSrc.Name & " (" & oSrc.Alias & ")"
                                                    ValidationWarning.ObjectType = oSrc.DataType.ToString
                                                    ValidationWarning.Comment = "You must Return a value for KEY Column: " & oSrc.Alias & "." & fs.AliasColumnName
                                                    Warnings.Add(ValidationWarning)
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

                ' For a connection out of an XFORM node, every column of the target Output object
                ' that is marked ShouldWrite must have code containing Return.
                If InStr(conn.FromCRObject, "XFORM") > 0 Then
                    oSrc = Nothing
                    For Each crObjSrc In pDoc.CRObjectArray
                        If crObjSrc.IOType = CRObjectIcon.IOTypes.Output AndAlso crObjSrc.Tag = conn.ToCRObject Then
                            oSrc = crObjSrc
                            Exit For
                        End If
                    Next
                    If Not oSrc Is Nothing Then
                        For Each fs In oSrc.ColumnLayout
                            If Not fs.Code Is Nothing Then SQLStatement = fs.Code Else SQLStatement = ""
                            If fs.ShouldWrite Then
                                ' Unlike the key-column check, whitespace-only code counts as
                                ' unmapped here.
                                If SQLStatement.Trim = "" Then
                                    ValidationWarning = New ValidationWarningClass
                                    ValidationWarning.WarningType = ValidationWarningClass.WarningTypes.Warning
                                    ValidationWarning.ObjectName = oSrc.Name & " (" & oSrc.Alias & ")"
                                    ValidationWarning.ObjectType = oSrc.DataType.ToString
                                    ValidationWarning.Comment = "No columns, data, or code has been mapped to: " & oSrc.Alias & "." & fs.AliasColumnName
                                    Warnings.Add(ValidationWarning)
                                ElseIf InStr(SQLStatement, "Return") = 0 Then
                                    ValidationWarning = New ValidationWarningClass
                                    ValidationWarning.WarningType = ValidationWarningClass.WarningTypes.Warning
                                    ValidationWarning.ObjectName = oSrc.Name & " (" & oSrc.Alias & ")"
                                    ValidationWarning.ObjectType = oSrc.DataType.ToString
                                    ValidationWarning.Comment = "You must Return a value for: " & oSrc.Alias & "." & fs.AliasColumnName
                                    Warnings.Add(ValidationWarning)
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If
        ' An empty list is turned into Nothing so that callers and btnViewWarnings can treat
        ' Nothing as no findings.
        If Warnings.Count = 0 Then
            Warnings = Nothing
            Me.m_FinalValidationResults = Nothing
            bSuccess = True
        Else
            Me.m_FinalValidationResults = Warnings
            bSuccess = False
        End If

        If bSuccess Then
            lblStatus.Text = "Job validation complete.  No Errors or Warnings found."
        Else
            ' Str adds a leading space for positive numbers, so 3 findings reads "complete.   3:
            ' Errors / Warnings".
            lblStatus.Text = "Job validation complete.  " & Str(Me.m_FinalValidationResults.Count) & ": Errors / Warnings" & vbCrLf & _
                             "** JOB VALIDATION FOUND ERRORS or WARNINGS!! **"
        End If
        Progress.Value = 100
        Application.DoEvents()

        m_ValidationStatus = bSuccess
        Return bSuccess

    End Function

    ''' <summary>
    ''' Calls ValidateObject late-bound on whatever object is passed, with IsOutput set to the
    ''' caller's join flag. Converting the object to its own runtime type returns the same object;
    ''' the late-bound call dispatches on that runtime type. Any exception, including a missing
    ''' ValidateObject, yields Nothing.
    ''' </summary>
    Public Function GenericObjectValidation(ByVal obj As Object, ByVal IsOutput As Boolean) As ArrayList
        Try
            'obj should be an object derived from CRObjectIcon so convert it to it's
            'derived type and have it, specifically do it's validation.  Again, using the 
            'ChangeType allows the appropriate type to be called rather than assuming
            'it to be CRObjectIcon (using CTYPE)
            obj = Convert.ChangeType(obj, obj.GetType)
            Return obj.ValidateObject(IsOutput)
        Catch ex As Exception
            'If we have an error, return "Nothing"
            Return Nothing
        End Try
    End Function

#End Region

#Region " Buttons "

    ''' <summary>
    ''' Status True is the only signal the caller gets that the user chose OK, Compile or Run.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_Status = True
        Me.CleanupAndExit()
    End Sub

    ''' <summary>
    ''' Closes with Status False so the caller does not go on to compile or run.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.CleanupAndExit()
    End Sub

    Private Sub btnViewWarnings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewWarnings.Click
        Dim frm As ValidationForm
        Dim dt As DataTable

        ' Both Nothing and an empty list give the same message; ValidateJob itself never leaves an
        ' empty list.
        If Me.m_FinalValidationResults Is Nothing Then
            MsgBox("No Warnings to view...", MsgBoxStyle.Information, "Validation")
            Exit Sub
        ElseIf Me.m_FinalValidationResults.Count = 0 Then
            MsgBox("No Warnings to view...", MsgBoxStyle.Information, "Validation")
            Exit Sub
        End If

        ' The grid dialog is modal and is disposed as soon as it closes.
        dt = BuildValidationDataTable()
        If Not dt Is Nothing Then
            frm = New ValidationForm
            frm.SetDataTable(dt)
            frm.ShowDialog()
            frm.Dispose()
        End If
        frm = Nothing
        dt = Nothing

    End Sub

#End Region

#Region " Support Functions "

    ''' <summary>
    ''' Builds a four-column string table with one row per stored finding, using the name of the
    ''' WarningType enum value. It assumes m_FinalValidationResults is non-empty, which
    ''' btnViewWarnings_Click checks, and that each entry is a ValidationWarningClass.
    ''' </summary>
    Private Function BuildValidationDataTable() As DataTable
        Dim dt As DataTable = New DataTable("ValidationResults")
        Dim dc As DataColumn
        Dim dr As DataRow

        ' Add columns to table
        dc = New DataColumn("ObjectName", GetType(System.String))
        dt.Columns.Add(dc)

        dc = New DataColumn("ObjectType", GetType(System.String))
        dt.Columns.Add(dc)

        dc = New DataColumn("WarningType", GetType(System.String))
        dt.Columns.Add(dc)

        dc = New DataColumn("Comments", GetType(System.String))
        dt.Columns.Add(dc)

        Dim ValidationWarning As ValidationWarningClass
        ' Add rows to table
        For Each ValidationWarning In m_FinalValidationResults
            dr = dt.NewRow
            dr("ObjectName") = ValidationWarning.ObjectName
            dr("ObjectType") = ValidationWarning.ObjectType
            dr("WarningType") = ValidationWarning.WarningType.ToString
            dr("Comments") = ValidationWarning.Comment
            dt.Rows.Add(dr)
        Next

        Return dt

    End Function

#End Region


End Class

End Namespace
