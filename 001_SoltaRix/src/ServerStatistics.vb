' Shows a server's statistics next to the local client's system information. Load prepares the
' process list view and starts Timer1. Its first tick turns the timer off and runs one refresh,
' and after that only the Refresh button refreshes again. Each refresh sends an
' ADMIN_GETSERVERINFO command through a modal send-and-wait dialog. It then fills the labels,
' chart, text box and process list from the reply. The connection and timeout given to the
' constructor are kept in fields and reused for every request.
Imports PelreTo.PririRia
Imports ValviNor.ValviNorTools
Imports System.Text

Public Class ServerStatistics
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connection that every refresh hands to its send-and-wait dialog.
    ''' </summary>
    Private m_Conn As SmartConnection
    ''' <summary>
    ''' Wait time for the first send of each refresh, as passed to the constructor.
    ''' </summary>
    Private m_ServerTimeout As Integer


    Public Sub New(ByVal conn As SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        m_Conn = conn
        m_ServerTimeout = WaitTime
    End Sub

    Private Sub ServerStatistics_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetupListView()
        ' The refresh is left to the timer instead of running here, so Load can finish and the
        ' form can be shown before the modal wait dialog appears.
        Timer1.Enabled = True
    End Sub

#Region "listview functions"
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Turning the timer off first makes the tick fire only once, so the automatic refresh does
        ' not repeat.
        Timer1.Enabled = False
        RefreshStatistics()
    End Sub

    Private Sub SetupListView()
        lvProcesses.View = View.Details
        lvProcesses.LabelEdit = False
        lvProcesses.AllowColumnReorder = True
        lvProcesses.CheckBoxes = False
        lvProcesses.FullRowSelect = True
        ' Sorting is by item text, which is the process name in the first column.
        lvProcesses.Sorting = Windows.Forms.SortOrder.Ascending ' Sort the items in the list in ascending order.
    End Sub

    Private Sub BuildListview(ByVal pc As CRProcessInfoCollection)
        Try
            ' Clear removes columns as well as items, so all four headers are rebuilt on every
            ' refresh and any width the user changed is reset.
            lvProcesses.Clear()
            lvProcesses.Columns.Clear()

            Dim column As ColumnHeader = New ColumnHeader
            column.Text = "Process Name"
            column.Width = 200
            column.TextAlign = HorizontalAlignment.Left
            lvProcesses.Columns.Add(column)

            column = New ColumnHeader
            column.Text = "Process ID"
            column.Width = 80
            column.TextAlign = HorizontalAlignment.Right
            lvProcesses.Columns.Add(column)

            column = New ColumnHeader
            column.Text = "CPU %"
            column.Width = 80
            column.TextAlign = HorizontalAlignment.Right
            lvProcesses.Columns.Add(column)

            column = New ColumnHeader
            column.Text = "Memory"
            column.Width = 100
            column.TextAlign = HorizontalAlignment.Right
            lvProcesses.Columns.Add(column)


            Dim count As Integer = 0

            For Each item As CRProcessInfo In pc
                Dim li As New ListViewItem(item.processName)
                ' This must be False, or the colours passed to SubItems.Add below are ignored and
                ' the item's own style is used.
                li.UseItemStyleForSubItems = False

                ' Rows for processes with a CPU share above zero are drawn in blue, and all others
                ' in black.
                If item.processCPUPercent > 0 Then
                    li.SubItems.Add(item.processID, Color.Blue, Color.White, lvProcesses.Font)
                    li.SubItems.Add(item.processCPUPercent & "%", Color.Blue, Color.White, lvProcesses.Font)
                    ' For example, processBytes of 1234567 is shown as "1,234,567 k".
                    li.SubItems.Add(Format(item.processBytes, "###,##0") & " k", Color.Blue, Color.White, lvProcesses.Font)
                Else
                    li.SubItems.Add(item.processID, Color.Black, Color.White, lvProcesses.Font)
                    li.SubItems.Add(item.processCPUPercent & "%", Color.Black, Color.White, lvProcesses.Font)
                    li.SubItems.Add(Format(item.processBytes, "###,##0") & " k", Color.Black, Color.White, lvProcesses.Font)
                End If

                lvProcesses.Items.Add(li)
                count = count + 1

            Next

        Catch exp As Exception
            ' Any error is shown to the user instead of being thrown, and the list keeps whatever
            ' rows were added before the failure.
            MsgBox(exp.Message)
        Finally
        End Try
    End Sub

#End Region

#Region "Command buttons and loading"
    Private Sub RefreshStatistics()
        Dim CR As String = Environment.NewLine
        Dim strInfo As New StringBuilder

        Dim wf As New CRSendAndWaitForm(m_Conn, m_ServerTimeout)
        Dim objReply As CRProcessCommand

        ' The command carries no payload, and the reply is matched to it by ExpectedReturnCommand
        ' below.
        objReply = New CRProcessCommand("ADMIN_GETSERVERINFO", CRProcessCommand.CRCommandState.NoError)
        objReply.ObjectToProcess = Nothing

        Dim ServerInfo As CRSystemInfoObject = Nothing

        ' assign the sendobject property

        wf.SendObject = objReply
        ' assign sendonshowdialog

        wf.SendOnShowDialog = True
        ' assign expected return command

        wf.ExpectedReturnCommand = "PROCESSGETSERVERINFO"
        ' show the dialog

        wf.ShowDialog()

        ' ServerInfo is set only if the wait did not time out and the reply is a CRProcessCommand
        ' wrapping a CRSystemInfoObject. In any other case the server section keeps its previous
        ' values.
        If wf.TimedOutFlag = False Then
            If Not wf.ReturnObject Is Nothing Then
                If TypeOf wf.ReturnObject Is CRProcessCommand Then
                    If TypeOf CType(wf.ReturnObject, CRProcessCommand).ObjectToProcess Is CRSystemInfoObject Then
                        ServerInfo = CType(CType(wf.ReturnObject, CRProcessCommand).ObjectToProcess, CRSystemInfoObject)
                    End If
                End If
            End If
        End If

        ' reset wait form
        wf.Reset(m_Conn, Globals.ServerWaitTime)
        wf.UnHookEvents()
        wf.Dispose()

        wf = Nothing

        ' With no valid reply, the labels, chart, text and list are left as they were.
        If Not ServerInfo Is Nothing Then
            ''update form with the server information
            lblServerDNSName.Text = ServerInfo.DNSName
            lblServerIPAddress.Text = ServerInfo.IPAddress

            ''update the graph with the data
            ServerChart.Data.DataSource = ServerInfo.ActiveProcessDataTable
            Try
                ServerChart.Data.DataBind()
            Catch ex As Infragistics.UltraChart.Shared.Exceptions.ChartedDataInvalidException
                ' No process used CPU: the chart keeps its frame and the other tabs still fill
            End Try

            txtServerInfo.Text = ServerInfo.SystemInformation
            BuildListview(ServerInfo.ProcessInformation)


        End If

        ' Client information is refreshed every time, whether or not the server replied.
        Dim mgmtFunc As New ValviNorFunctions
        txtClientInfo.Text = mgmtFunc.SystemInfo
        mgmtFunc.Cleanup()
        mgmtFunc = Nothing

    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RefreshStatistics()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

End Class
