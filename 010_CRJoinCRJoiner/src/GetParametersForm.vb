' Lets the user view and edit a list of named parameters for a file in an Infragistics grid, after
' fetching that list from a server. Load checks the connection and starts Timer1, and the timer's
' first tick sends the request through a modal wait dialog. A reply carrying a parameters
' collection is stored in m_Parameters and copied into dtParams, the table bound to the grid.
' While the form is open, dtParams is the working copy. OK rebuilds m_Parameters from it and sets
' Status to True, while Cancel clears the collection, so callers read Status and Parameters after
' the form closes.
Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Public Class GetParametersForm
    ''' <summary>
    ''' Shared by every instance, so one hidden owner form is reused for help windows and recreated
    ''' only after it has been disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As Windows.Forms.Form
    ''' <summary>
    ''' When False, names cannot be edited, no blank row is added and both key handlers do nothing.
    ''' The constructor sets it to True, so callers change it through AllowUpdate before the
    ''' parameters arrive and the grid lays out.
    ''' </summary>
    Private m_AllowUpdate As Boolean
    ''' <summary>
    ''' The grid-bound working copy, with NAME and VALUE string columns. It is rebuilt whenever
    ''' parameters arrive and is copied back into m_Parameters only by SyncParams.
    ''' </summary>
    Private dtParams As DataTable
    Private m_Filename As String
    Private m_Conn As SmartConnection
    ''' <summary>
    ''' Passed unchanged to the send-and-wait dialog and to its Reset call.
    ''' </summary>
    Private ServerWaitTime As Integer
    ''' <summary>
    ''' Filled from the server reply. After OK it holds the edited list; after Cancel it is cleared
    ''' and set to Nothing.
    ''' </summary>
    Private m_Parameters As CRParametersCollection
    ''' <summary>
    ''' Becomes True only after OK has synced the table; every other way of closing the form leaves
    ''' it False.
    ''' </summary>
    Private m_Status As Boolean
    Private HelpPath As String

    ''' <summary>
    ''' Only stores the request file name, the connection and the wait time; no server traffic
    ''' happens until the timer fires.
    ''' </summary>
    Public Sub New(ByVal ParamFile As String, ByVal conn As SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_Filename = ParamFile
        m_Conn = conn
        ServerWaitTime = WaitTime
        m_AllowUpdate = True
    End Sub

    ''' <summary>
    ''' Resets Status and points help at VISHelp.chm in the application folder. The server request
    ''' then runs on the timer's first tick, after Load has returned.
    ''' </summary>
    Private Sub GetParametersForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Status = False

        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory

        ' Adds a trailing backslash only when it is missing, so "C:\App" becomes "C:\App\" before
        ' the help file name is appended.
        If Not HelpPath(HelpPath.Length - 1) = "\" Then
            HelpPath = HelpPath & "\"
        End If
        Me.HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        ' With no connection the form closes at once, Status stays False and the timer never
        ' starts.
        If m_Conn Is Nothing Then
            MsgBox("Not connected to server, local or remote", MsgBoxStyle.Information, "Error")
            Me.Close()
            Exit Sub
        End If

        Timer1.Enabled = True
    End Sub

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Public Property Parameters() As CRParametersCollection
        Get
            Return m_Parameters
        End Get

        Set(ByVal Value As CRParametersCollection)
            m_Parameters = Value
        End Set
    End Property

    ''' <summary>
    ''' A reply object that is not a parameters collection is ignored, which leaves m_Parameters and
    ''' the grid untouched.
    ''' </summary>
    Private Sub ProcessJobParameters(ByVal obj As Object)
        If TypeOf obj Is CRParametersCollection Then
            m_Parameters = CType(obj, CRParametersCollection)
            InitParameters()
        End If
    End Sub

    ''' <summary>
    ''' Empties the collection and drops it, so Parameters returns Nothing after a cancel.
    ''' </summary>
    Private Sub CleanupAndExit()
        If Not (m_Parameters Is Nothing) Then
            m_Parameters.Clear()
            m_Parameters = Nothing
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds m_Parameters from the grid table. A trailing row with an empty name, such as the
    ''' spare row AddParameterRow appends, is first removed. Then every row with a non-null,
    ''' non-empty name becomes a CRParameter, and a null VALUE becomes an empty string through
    ''' ToString.
    ''' </summary>
    Private Sub SyncParams()
        'Create a parameters collection from the data table
        Dim drRow As DataRow
        ' Requires m_Parameters to be set; btnOK_Click checks this before calling.
        m_Parameters.Clear()
        If dtParams.Rows.Count > 0 Then
            drRow = dtParams.Rows(dtParams.Rows.Count - 1)
            Dim strName As String
            Dim strValue As String

            'First, make sure last row had a parameter name in it. If not, nuke it.
            Try
                strName = CStr(drRow("NAME"))
            Catch ex As Exception
                strName = ""
            End Try

            Try
                strValue = CStr(drRow("VALUE"))
            Catch ex As Exception
                strValue = ""
            End Try

            ' Only the last row is removed this way. A blank row in the middle stays in the table,
            ' but the loop below skips it.
            If strName = "" Then  'Last row had no parameter name.
                dtParams.Rows.RemoveAt(dtParams.Rows.Count - 1)
                Me.ug.Refresh()
            End If
        End If
        For Each drRow In dtParams.Rows
            If Not IsDBNull(drRow("NAME")) AndAlso _
               CStr(drRow("NAME")) <> "" Then
                m_Parameters.Add(New CRParameter(CStr(drRow("NAME")), _
                                                 drRow("VALUE").ToString))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Throws away any previous table, builds a new one from m_Parameters and binds it to the grid.
    ''' This is the only place the grid's data source is set.
    ''' </summary>
    Private Sub InitParameters()
        If Not (dtParams Is Nothing) Then dtParams = Nothing

        dtParams = New DataTable("dtParams")
        Dim drParam As DataRow
        Dim parameter As CRParameter
        Dim dcName As New DataColumn("NAME", GetType(String))
        Dim dcValue As New DataColumn("VALUE", GetType(String))
        dtParams.Columns.Add(dcName)
        dtParams.Columns.Add(dcValue)

        If Not (m_Parameters Is Nothing) Then
            For Each parameter In m_Parameters
                drParam = dtParams.NewRow
                drParam("NAME") = parameter.pName
                drParam("VALUE") = parameter.pValue
                dtParams.Rows.Add(drParam)
            Next
        End If

        ' In editable mode, an empty list gets one blank row so the user has a cell to type into.
        ' In read-only mode the grid stays empty.
        If dtParams.Rows.Count = 0 AndAlso _
           m_AllowUpdate = True Then
            AddParameterRow()
        End If

        ug.DataSource = dtParams
    End Sub

    Public Property AllowUpdate() As Boolean
        Get
            Return m_AllowUpdate
        End Get

        Set(ByVal Value As Boolean)
            m_AllowUpdate = Value
        End Set
    End Property

    Public Property Filename() As String
        Get
            Return m_Filename
        End Get

        Set(ByVal Value As String)
            m_Filename = Value
        End Set
    End Property

    ''' <summary>
    ''' Requires dtParams to have been built by InitParameters.
    ''' </summary>
    Public Sub AddParameterRow()
        Dim drTmp As DataRow = dtParams.NewRow
        drTmp("NAME") = ""
        drTmp("VALUE") = ""
        dtParams.Rows.Add(drTmp)
        ug.Refresh()
    End Sub

    ''' <summary>
    ''' Leaves edit mode, moves to the row and enters edit mode again, so the caret lands in that
    ''' row's cell. Errors from an empty grid are swallowed.
    ''' </summary>
    Public Sub ParamsGotoFirstRow()
        Try
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstRowInGrid, False, False)
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
        Catch ex As Exception
            'Ignore. There are no rows
        End Try
    End Sub

    Public Sub ParamsGotoLastRow()
        Try
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastRowInGrid, False, False)
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
        Catch ex As Exception
            'Ignore. There are no rows
        End Try
    End Sub

    Private Sub ug_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ug.InitializeLayout
        ' Every column gets an equal share of the visible client width, counted over the visible
        ' columns only. For example, 400 pixels and 2 visible columns give each column 200.
        Dim RowScrollRegionWidth As Integer = e.Layout.ColScrollRegions(0).GetClientWidth(e.Layout.RowScrollRegions(0))
        Dim nVisible = 0

        Dim col As Infragistics.Win.UltraWinGrid.UltraGridColumn
        For Each col In e.Layout.Bands(0).Columns
            If col.Hidden = False Then nVisible = nVisible + 1
        Next

        Dim enum_col As Infragistics.Win.UltraWinGrid.ColumnEnumerator = e.Layout.Bands(0).Columns.GetEnumerator
        While enum_col.MoveNext
            col = enum_col.Current
            col.Width = RowScrollRegionWidth / nVisible
        End While

        ' The name column's caption is fixed, while the value column's caption below depends on
        ' the mode: "Default Value" when editable and "Value" when read-only.
        e.Layout.Bands(0).Columns("NAME").Header.Caption = "Parameter Name"
        e.Layout.Bands(0).Columns("NAME").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("NAME").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

        'Disallow editing for Parameter Name. 
        If Not m_AllowUpdate Then
            e.Layout.Bands(0).Columns("NAME").CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        End If

        If m_AllowUpdate Then
            e.Layout.Bands(0).Columns("VALUE").Header.Caption = "Default Value"
        Else
            e.Layout.Bands(0).Columns("VALUE").Header.Caption = "Value"
        End If

        e.Layout.Bands(0).Columns("VALUE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns("VALUE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
    End Sub

    ''' <summary>
    ''' Keeps one spare row at the end. When a printable key is released in the last row and that
    ''' row's first cell has text, a blank row is appended. For example, typing "A" as the last
    ''' row's name adds an empty row below it.
    ''' </summary>
    Private Sub ug_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyUp
        If Not m_AllowUpdate Then Exit Sub

        ' Key codes below 32 are control keys such as Backspace, Tab, Enter and Escape, and they
        ' never add a row.
        If e.KeyValue < 32 Then Exit Sub

        If Not ug.ActiveCell Is Nothing AndAlso _
           ug.ActiveRow.Cells(0).Text <> "" Then
            If Not (ug.ActiveCell.Row.HasNextSibling) Then AddParameterRow()
        End If
    End Sub

    ''' <summary>
    ''' Each handled key leaves edit mode, moves the active cell and re-enters edit mode, and marks
    ''' the key handled so the grid does not move a second time. Home, End, Left and Right do this
    ''' only when the whole cell text is selected; otherwise the key is left to the cell editor.
    ''' </summary>
    Private Sub ug_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyDown
        If Not m_AllowUpdate Then Exit Sub

        Select Case e.KeyValue
            Case Keys.Home
                If Not ug.ActiveCell Is Nothing AndAlso ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then
                    'Selection extends through the complete length of the text - display start of text
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInRow, False, False)
                    e.Handled = True
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
            Case Keys.End
                If Not ug.ActiveCell Is Nothing AndAlso ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then
                    'Selection extends through the complete length of the text - display end of text
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastCellInRow, False, False)
                    e.Handled = True
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
            ' Up and Down always move between rows, whatever the selection.
            Case Keys.Up
                ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell, False, False)
                e.Handled = True
                ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            Case Keys.Down
                ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell, False, False)
                e.Handled = True
                ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
            Case Keys.Right
                If Not ug.ActiveCell Is Nothing AndAlso ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then
                    'Selection extends through the complete length of the text - display end of text
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCell, False, False)
                    e.Handled = True
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
            Case Keys.Left
                If Not ug.ActiveCell Is Nothing AndAlso ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then
                    'Selection extends through the complete length of the text - display end of text
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCell, False, False)
                    e.Handled = True
                    ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' If no parameters ever arrived, OK simply closes the form and Status stays False.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If dtParams Is Nothing OrElse m_Parameters Is Nothing Then
            m_Status = False
            Me.Close()
            Exit Sub
        End If
        ' Syncing before Status is set to True means a caller who sees True also sees the edited
        ' rows in Parameters.
        SyncParams()
        m_Status = True
        Me.Close()
    End Sub

    Private Function ProcessSaveJobParameters(ByVal obj As Object) As Boolean
        ProcessSaveJobParameters = False

        If TypeOf obj Is CRSimpleMessage Then
            Dim strRet As String = CType(obj, CRSimpleMessage).Message
            If strRet = "OK" Then
                ProcessSaveJobParameters = True
            Else
                MsgBox(strRet, MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "Error")
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Cancel sets Status to False and discards the collection.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        CleanupAndExit()
    End Sub

    Private Sub ParametersInterface_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

    ''' <summary>
    ''' Turning the timer off first makes the request run only once. The wait dialog sends a command
    ''' carrying the file name when it is shown, and it expects a PROCESSJOBPARAMETERS reply. If the
    ''' dialog times out or returns something else, dtParams is never built, so OK later closes with
    ''' Status False.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Dim cmdBODef As CRProcessCommand

        'Create a SendandWaitForm
        Dim oBo As New CRSendAndWaitForm(m_Conn, ServerWaitTime)
        Dim oTMsg As CRSimpleMessage = New CRSimpleMessage(m_Filename)

        cmdBODef = New CRProcessCommand("ADMIN_REQUESTJOBPARAMETERS", CRProcessCommand.CRCommandState.NONE)
        cmdBODef.ObjectToProcess = oTMsg
        oBo.SendObject = cmdBODef
        oBo.SendOnShowDialog = True
        oBo.ExpectedReturnCommand = "PROCESSJOBPARAMETERS"

        oBo.ShowDialog()

        If Not oBo.TimedOutFlag Then
            'We did not time out, but we may have received something unexpected
            If Not (oBo.ReturnObject Is Nothing) Then
                If TypeOf oBo.ReturnObject Is CRProcessCommand Then
                    ProcessJobParameters(CType(oBo.ReturnObject, CRProcessCommand).ObjectToProcess)
                End If
            End If
        End If

        ' The dialog is reset, unhooked and disposed whether or not a reply arrived.
        oBo.Reset(m_Conn, ServerWaitTime)
        oBo.UnHookEvents()
        oBo.Dispose()
        oBo = Nothing
    End Sub

    ''' <summary>
    ''' Opens the Parameters.htm topic of the help file, using the shared owner form. Any failure is
    ''' ignored without a message.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            'Pass the HelpProvider's component name or the name of the top level
            'parent of linked control
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Windows.Forms.Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable

            Help.ShowHelp(helpOwnerFrm, Me.HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Parameters.htm")
        Catch ex As Exception
        End Try
    End Sub
End Class
