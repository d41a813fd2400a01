Imports PelreTo.PririRia
Imports LanraTor.LanraTor

''' <summary>
''' Lets the user pick one of the job's parameters, to be put into SQL or a property as
''' &lt;CRP&gt;name&lt;/CRP&gt;. The parameters (with their current values) are asked of the
''' server for the job's parameter file when the form opens. On OK, Status is True and
''' SelectedParameter holds the chosen name.
''' </summary>
Public Class SelectParameterForm

    Public Enum ParameterListTypes As Integer
        AllParameters = 0
    End Enum

    Private m_ListType As ParameterListTypes
    Private m_JobWorld As CRJobWorld
    Private m_Conn As SmartConnection
    Private m_WaitTime As Integer
    Private m_Status As Boolean = False
    Private m_SelectedParameter As String = ""

    Public Sub New(ByVal listType As ParameterListTypes, ByVal jw As CRJobWorld, ByVal conn As SmartConnection, ByVal waitTime As Integer)
        MyBase.New()
        InitializeComponent()
        m_ListType = listType
        m_JobWorld = jw
        m_Conn = conn
        m_WaitTime = waitTime
    End Sub

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Public ReadOnly Property SelectedParameter() As String
        Get
            Return m_SelectedParameter
        End Get
    End Property

    Private Sub SelectParameterForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Dim params As CRParametersCollection = Nothing
        Try
            params = RequestParameters()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Parameters")
        End Try
        lvParameters.Items.Clear()
        If Not params Is Nothing Then
            For Each p As CRParameter In params
                Dim li As New ListViewItem(p.pName)
                li.SubItems.Add(If(p.pValue, ""))
                lvParameters.Items.Add(li)
            Next
        End If
        If lvParameters.Items.Count > 0 Then
            lvParameters.Items(0).Selected = True
        Else
            lblInfo.Text = "The job has no parameters."
        End If
        btnOK.Enabled = lvParameters.Items.Count > 0
    End Sub

    ''' <summary>
    ''' The job's parameters from the server; Nothing when there is no job, no answer in time, or
    ''' the answer holds no parameter collection.
    ''' </summary>
    Private Function RequestParameters() As CRParametersCollection
        If m_JobWorld Is Nothing Or m_Conn Is Nothing Then Return Nothing
        Dim wait As CRSendAndWaitForm = Nothing
        Try
            wait = New CRSendAndWaitForm(m_Conn, m_WaitTime)
            Dim cmd As New CRProcessCommand("ADMIN_REQUESTALLPARAMETERS", CRProcessCommand.CRCommandState.NoAnswerRequested)
            Dim msg As New CRSimpleMessage(m_JobWorld.ParameterFileName)
            msg.UDF1 = m_JobWorld.AppDomainName
            cmd.ObjectToProcess = msg
            wait.SendObject = cmd
            wait.SendOnShowDialog = True
            wait.ExpectedReturnCommand = "PROCESSALLJOBPARAMETERS"
            wait.ShowDialog()
            If wait.TimedOutFlag Then
                lblInfo.Text = "Timed out waiting for the server."
                Return Nothing
            End If
            If TypeOf wait.ReturnObject Is CRProcessCommand AndAlso TypeOf CType(wait.ReturnObject, CRProcessCommand).ObjectToProcess Is CRParametersCollection Then
                Return CType(CType(wait.ReturnObject, CRProcessCommand).ObjectToProcess, CRParametersCollection)
            End If
            Return Nothing
        Finally
            If Not wait Is Nothing Then
                wait.UnHookEvents()
                wait.Dispose()
            End If
        End Try
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If lvParameters.SelectedItems.Count = 0 Then
            MsgBox("Please select a parameter", MsgBoxStyle.Information, "Parameters")
            Exit Sub
        End If
        m_SelectedParameter = lvParameters.SelectedItems(0).Text
        m_Status = True
        Me.Close()
    End Sub

    Private Sub lvParameters_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvParameters.DoubleClick
        btnOK.PerformClick()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

End Class
