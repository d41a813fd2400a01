' Dialog that fetches the server's list of EDI schemas into a combo box, then asks the server to
' make a local copy of the chosen schema for a job and keeps the file structure it returns. The
' caller sets Connection, WaitTime, JobPath, AppDomain and JobName before showing it, and may set
' EDISchema to preselect an entry. Each server exchange uses a CRSendAndWaitForm that sends a
' CRProcessCommand when shown and waits for a reply with a named return command. Status becomes
' True only after the server answers "OK", and only then do FileStructureFromEDISchema and
' EDISchema hold the result.
Namespace AldaZo
Public Class SelectEDISchema

    Private m_Conn As PelreTo.PririRia.SmartConnection
    Private ServerWaitTime As Integer

    Private m_Status As Boolean
    Private HelpPath As String
    Private m_SelectedSchema As String

    Private m_JobPath As String
    Private m_AppDomain As String
    Private m_JobName As String

    Private m_Fs As CRFs.CRStructure.CRFileStructure

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_SelectedSchema = ""
    End Sub

    Private Sub SelectEDISchema_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Status = False
        ' The list request is started from the timer rather than here, so the form can finish
        ' loading and appear before the blocking server call.
        Timer1.Enabled = True

    End Sub

    Public Property JobPath() As String
        Get
            Return m_JobPath
        End Get
        Set(ByVal value As String)
            m_JobPath = value
        End Set
    End Property

    Public Property AppDomain() As String
        Get
            Return m_AppDomain
        End Get
        Set(ByVal value As String)
            m_AppDomain = value
        End Set
    End Property

    Public Property JobName() As String
        Get
            Return m_JobName
        End Get
        Set(ByVal value As String)
            m_JobName = value
        End Set
    End Property

    Public Property Connection() As PelreTo.PririRia.SmartConnection
        Get
            Return m_Conn
        End Get
        Set(ByVal Value As PelreTo.PririRia.SmartConnection)
            m_Conn = Value
        End Set
    End Property

    Public Property WaitTime() As Integer
        Get
            Return ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            ServerWaitTime = Value
        End Set
    End Property

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Public Property EDISchema() As String
        Get
            Return m_SelectedSchema
        End Get
        Set(ByVal Value As String)
            m_SelectedSchema = Value
        End Set
    End Property

    Public ReadOnly Property FileStructureFromEDISchema() As CRFs.CRStructure.CRFileStructure
        Get
            Return m_Fs
        End Get
    End Property

    'Processes the EDI schema list object returned from the server
    Private Sub ProcessEDISchemaList(ByVal obj As Object)
        'Fill the cbo with the data
        Dim strEDISchema As String
        ' A payload that is not an ArrayList, including Nothing, leaves the combo empty, and each
        ' element is cast to String as it is added.
        If TypeOf obj Is ArrayList Then
            For Each strEDISchema In CType(obj, ArrayList)
                cboEDISchema.Items.Add(strEDISchema)
            Next
        End If

        ' Setting Text instead of choosing an index shows the caller's schema even if the server
        ' list does not contain it.
        If Not m_SelectedSchema Is Nothing AndAlso m_SelectedSchema.Trim <> "" Then
            cboEDISchema.Text = m_SelectedSchema
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is turned off first so it fires only once and does not repeat the request
        ' while the modal wait form is open.
        Timer1.Enabled = False

        Dim objSendAndWait As PelreTo.PririRia.CRSendAndWaitForm
        objSendAndWait = New PelreTo.PririRia.CRSendAndWaitForm(m_Conn, ServerWaitTime)

        Dim cmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTEDISCHEMAS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Request)
        cmd.ObjectToProcess = Nothing

        With objSendAndWait
            .SendObject = cmd
            .SendOnShowDialog = True
            .ExpectedReturnCommand = "PROCESSEDISCHEMALIST"

            .ShowDialog()

            ' On a timeout or an empty reply the combo stays empty and no message is shown.
            If Not .TimedOutFlag AndAlso Not .ReturnObject Is Nothing Then
                If TypeOf .ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                    Dim c As PelreTo.PririRia.CRProcessCommand
                    c = CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand)
                    ProcessEDISchemaList(c.ObjectToProcess)
                End If
            End If

            ' This cleanup runs whatever the result, including after a timeout, before the wait
            ' form reference is released.
            .Reset(m_Conn, ServerWaitTime)
            .UnHookEvents()
            .Dispose()
        End With
        objSendAndWait = Nothing

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' blnError starts True, so a timeout, an empty reply or a reply that is not a command
        ' keeps the dialog open with Status False.
        Dim blnError As Boolean = True

        If cboEDISchema.Text.Trim = "" Then
            MsgBox("Please select an EDI Schema from the list", MsgBoxStyle.OkOnly, "Warning")
            Exit Sub
        End If

        m_SelectedSchema = cboEDISchema.Text.Trim

        Timer1.Enabled = False
        Dim objSendAndWait As PelreTo.PririRia.CRSendAndWaitForm
        objSendAndWait = New PelreTo.PririRia.CRSendAndWaitForm(m_Conn, ServerWaitTime)

        Dim cmd As New PelreTo.PririRia.CRProcessCommand("ADMIN_EDISCHEMACREATELOCALCOPY", PelreTo.PririRia.CRProcessCommand.CRCommandState.Request)
        ' The job path is the message text, and UDF1 to UDF4 carry the app domain, the schema, the
        ' job name and the overwrite flag as "True" or "False".
        Dim cm As New PelreTo.PririRia.CRSimpleMessage(m_JobPath)
        cm.UDF1 = m_AppDomain
        cm.UDF2 = m_SelectedSchema
        cm.UDF3 = m_JobName
        cm.UDF4 = chkForceOverwrite.Checked.ToString

        cmd.ObjectToProcess = cm

        With objSendAndWait
            .SendObject = cmd
            .SendOnShowDialog = True
            .ExpectedReturnCommand = "PROCESSEDISCHEMALOCALCOPY"

            .ShowDialog()

            If Not .TimedOutFlag AndAlso Not .ReturnObject Is Nothing Then
                If TypeOf .ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                    Dim c As PelreTo.PririRia.CRProcessCommand
                    c = CType(.ReturnObject, PelreTo.PririRia.CRProcessCommand)
                    Dim ret As PelreTo.PririRia.CRSimpleMessage
                    ret = CType(c.ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                    ' The reply payload is cast to CRSimpleMessage, and a Message of exactly "OK"
                    ' means success; any other text is shown to the user as a server error.
                    If ret.Message <> "OK" Then
                        MsgBox(ret.Message, MsgBoxStyle.Exclamation, "Server Error")
                        blnError = True
                    Else
                        ' Get the file structure object from the return command
                        m_Fs = CType(ret.Obj, CRFs.CRStructure.CRFileStructure)
                        blnError = False
                    End If
                End If
            End If

            .Reset(m_Conn, ServerWaitTime)
            .UnHookEvents()
            .Dispose()
        End With
        objSendAndWait = Nothing

        ' After a failure the form stays open, so the user can pick another schema or tick force
        ' overwrite and press OK again.
        If blnError = True Then
            Exit Sub
        End If

        m_Status = True
        m_SelectedSchema = cboEDISchema.Text.Trim

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        ' Cancel clears the schema, so the caller sees an empty EDISchema together with Status
        ' False.
        m_SelectedSchema = ""
        Me.Close()
    End Sub


End Class

End Namespace
