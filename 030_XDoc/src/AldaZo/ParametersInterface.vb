' A Windows form for viewing and editing a list of name/value parameters that are read from a
' server over a SmartConnection and sent back to it. The constructor only stores the file paths,
' the connection and the wait time. Load checks the connection and enables Timer1, whose first
' tick calls LoadParameters; the reply reaches InitParameters through ProcessJobParameters, and
' InitParameters rebuilds the two-column table bound to the grid. Grid edits stay in dtParams
' until SyncParams copies them into m_Parameters, and saving, moving rows and file import/export
' all call it first. ConfigureForAppDomainParameters adds a combo that chooses which server file
' is read and written, and m_IsLoading keeps that combo quiet while a load is running.
Option Explicit On

Imports LanraTor
Imports LanraTor.LanraTor
Namespace AldaZo
Public Class ParametersInterface
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Passed to SetInteractionStyle, where ForEdit shows the tool panel and ForSelect hides it.
	''' </summary>
	Public Enum InteractionStyle

		ForEdit
		ForSelect

	End Enum

	''' <summary>
	''' When True, the grid always keeps an empty row to type into, NAME stays editable and the
	''' value header reads "Default Value". When False, the keyboard handlers do nothing and no
	''' blank row is added.
	''' </summary>
	Private m_AllowUpdate As Boolean
	''' <summary>
	''' The grid's data source, with string columns NAME and VALUE. InitParameters replaces it on
	''' every load and accepts changes after binding, so GetChanges reports only edits made since
	''' then.
	''' </summary>
	Private dtParams As DataTable
	''' <summary>
	''' m_FromFilename is the path sent with the load request, and m_ToFileName is the path sent
	''' with the save request. In app domain mode both are set to the same file.
	''' </summary>
	Private m_FromFilename As String
	Private m_ToFileName As String
	Private m_Conn As PelreTo.PririRia.SmartConnection
	''' <summary>
	''' Handed to every send-and-wait dialog and to its Reset call.
	''' </summary>
	Private ServerWaitTime As Integer
	''' <summary>
	''' The collection received from the server. SyncParams clears it and refills it from the grid
	''' rows.
	''' </summary>
	Private m_Parameters As CRParametersCollection
	Private m_Status As Boolean
	Private m_ConfigureForAppDomainParams As Boolean
	Private m_AppDomainList As ArrayList
	Private m_CurrentServerPath As String
	Private HelpPath As String
	''' <summary>
	''' True from construction until the first timer tick finishes, and again during a combo-driven
	''' reload. While it is set, cboAppDomains_SelectedIndexChanged returns at once.
	''' </summary>
	Private m_IsLoading As Boolean
	''' <summary>
	''' Set by SyncParams when copying fails outside the per-row handling. SaveParameters then sends
	''' nothing.
	''' </summary>
	Private m_SyncFailed As Boolean
	''' <summary>
	''' A hidden owner window for the help viewer. It is created on the first Help click and
	''' disposed when the form closes.
	''' </summary>
	Private m_HelpForm As Form

	''' <summary>
	''' Loading is deferred to the first Timer1 tick after Load, so this only records the inputs.
	''' The app domain controls stay hidden until ConfigureForAppDomainParameters is called.
	''' </summary>
	Public Sub New(ByVal FromParamFile As String, ByVal ToParamFile As String, ByVal conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)

		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
		m_IsLoading = True
		m_FromFilename = FromParamFile
		m_ToFileName = ToParamFile
		m_Conn = conn
		ServerWaitTime = WaitTime
		m_AllowUpdate = True
		m_ConfigureForAppDomainParams = False
		m_AppDomainList = New ArrayList()
		pnlAppDomains.Visible = False
		cboAppDomains.Visible = False
		lblAppDomains.Visible = False

	End Sub

	Private Sub ParametersInterface_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

		m_Status = False
		' A trailing backslash is ensured so the help file name can be appended directly, for
		' example "C:\App" becomes "C:\App\VISHelp.chm".
		HelpPath = AppDomain.CurrentDomain.BaseDirectory()
		If (Not (HelpPath.Chars(HelpPath.Length - 1) = "\")) Then
			HelpPath = HelpPath & "\"
		End If
		HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

		' Without a connection no request can be sent, so the form closes before the timer is ever
		' enabled.
		If m_Conn Is Nothing Then
			MsgBox("Not connected to server, local or remote", MsgBoxStyle.Information, "Error")
			Me.Close()
			Return
		End If

		ug.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
		' The load happens on the next tick. LoadParameters turns the timer off again, so it runs
		' only once.
		Timer1.Enabled = True

	End Sub

	''' <summary>
	''' True only after OK led to a successful save. Cancel, a failed save or closing the window
	''' leave it False.
	''' </summary>
	Public ReadOnly Property Status() As Boolean

		Get

			Status = m_Status

		End Get

	End Property

	''' <summary>
	''' After a successful OK this holds what SyncParams built from the grid, so the caller can read
	''' the final list here.
	''' </summary>
	Public Property Parameters() As CRParametersCollection

		Get

			Parameters = m_Parameters

		End Get

		Set(Value As CRParametersCollection)

			m_Parameters = Value

		End Set

	End Property

	Public Property AllowUpdate() As Boolean

		Get

			Return m_AllowUpdate

		End Get

		Set(Value As Boolean)

			m_AllowUpdate = Value

		End Set

	End Property

	Public Property FromFilename() As String

		Get

			Return m_FromFilename

		End Get

		Set(Value As String)

			m_FromFilename = Value

		End Set

	End Property

	Public Property ToFilename() As String

		Get

			Return m_ToFileName

		End Get

		Set(Value As String)

			m_ToFileName = Value

		End Set

	End Property

	'Get this objects parameters from the server
	Private Sub LoadParameters()

		' Sends ADMIN_REQUESTJOBPARAMETERS wrapping m_FromFilename, shows the send-and-wait dialog
		' modally and expects PROCESSJOBPARAMETERS back. Only when the dialog has not timed out
		' and the reply is a CRProcessCommand is its payload passed to ProcessJobParameters.
		' Otherwise the grid keeps its previous contents.
		Dim SendAndWait As PelreTo.PririRia.CRSendAndWaitForm
		Dim oParams As PelreTo.PririRia.CRSimpleMessage
		Dim oCmd As PelreTo.PririRia.CRProcessCommand

		Try

			' The timer is stopped before the modal dialog runs its own message loop, so no
			' further tick can start a second request while this one waits.
			Timer1.Enabled = False
			SendAndWait = New PelreTo.PririRia.CRSendAndWaitForm(m_Conn, ServerWaitTime)
			oParams = New PelreTo.PririRia.CRSimpleMessage(m_FromFilename)
			oCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBPARAMETERS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Start)
			oCmd.ObjectToProcess = CType(oParams, Object)
			SendAndWait.SendObject = oCmd
			SendAndWait.SendOnShowDialog = True
			SendAndWait.ExpectedReturnCommand = "PROCESSJOBPARAMETERS"
			SendAndWait.ShowDialog()
			If (Not (SendAndWait.TimedOutFlag)) Then

				If (Not SendAndWait.ReturnObject Is Nothing) Then

					If (TypeOf SendAndWait.ReturnObject Is PelreTo.PririRia.CRProcessCommand) Then

						Me.ProcessJobParameters(CType(CType(SendAndWait.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, Object))

					End If

				End If

			End If

		Catch ex As Exception

			MsgBox(ex.Message, MsgBoxStyle.Information, "Error")

		Finally

			' The dialog is reset, unhooked and disposed on every path, including after an
			' exception.
			Timer1.Enabled = False
			If (Not SendAndWait Is Nothing) Then
				SendAndWait.Reset(m_Conn, ServerWaitTime)
				SendAndWait.UnHookEvents()
				SendAndWait.Dispose()
				SendAndWait = Nothing
			End If

		End Try


	End Sub

	''' <summary>
	''' Syncs the grid into m_Parameters and sends ADMIN_SAVEJOBPARAMETERS with m_ToFileName and the
	''' collection. It returns True only when ProcessSaveJobParameters accepts the reply. A timeout,
	''' a missing or foreign reply, or an exception all give False.
	''' </summary>
	Private Function SaveParameters() As Boolean

		Dim sendAndWait As PelreTo.PririRia.CRSendAndWaitForm
		Dim oParams As PelreTo.PririRia.CRSimpleMessage
		Dim Status As Boolean
		Dim oCmd As PelreTo.PririRia.CRProcessCommand

		Status = False

		Try

			SyncParams()
			' Returns before any dialog is created, so the Finally block has nothing to clean up.
			If m_SyncFailed Then Return False
			oParams = New PelreTo.PririRia.CRSimpleMessage(m_ToFileName)
			oParams.Obj = m_Parameters
			Timer1.Enabled = False
			sendAndWait = New PelreTo.PririRia.CRSendAndWaitForm(m_Conn, ServerWaitTime)
			oCmd = New PelreTo.PririRia.CRProcessCommand("ADMIN_SAVEJOBPARAMETERS", PelreTo.PririRia.CRProcessCommand.CRCommandState.Start)
			oCmd.ObjectToProcess = CType(oParams, Object)
			sendAndWait.SendObject = oCmd
			sendAndWait.SendOnShowDialog = True
			sendAndWait.ExpectedReturnCommand = "PROCESSSAVEJOBPARAMETERS"
			sendAndWait.ShowDialog()
			If (Not (sendAndWait.TimedOutFlag)) Then

				If (Not sendAndWait.ReturnObject Is Nothing) Then

					If (TypeOf sendAndWait.ReturnObject Is PelreTo.PririRia.CRProcessCommand) Then

						Status = Me.ProcessSaveJobParameters(CType(CType(sendAndWait.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, Object))

					End If

				End If

			End If

		Catch ex As Exception

			Status = False
			MsgBox(ex.Message, MsgBoxStyle.Information, "Error")

		Finally

			If (Not sendAndWait Is Nothing) Then

				sendAndWait.Reset(m_Conn, ServerWaitTime)
				sendAndWait.UnHookEvents()
				sendAndWait.Dispose()
				sendAndWait = Nothing

			End If


		End Try
		Return Status

	End Function

	''' <summary>
	''' Any payload that is not a CRParametersCollection is ignored, which leaves m_Parameters and
	''' the grid unchanged.
	''' </summary>
	Private Sub ProcessJobParameters(ByVal obj As Object)

		If (TypeOf obj Is CRParametersCollection) Then

			m_Parameters = CType(obj, CRParametersCollection)
			Me.InitParameters()

		End If

	End Sub

	''' <summary>
	''' Success requires a CRSimpleMessage whose text is exactly "OK". Any other text is shown to
	''' the user and gives False. Any other payload type returns False without a message.
	''' </summary>
	Private Function ProcessSaveJobParameters(ByVal obj As Object) As Boolean

		Dim message As String
		Dim status As Boolean

		status = False
		Try

			If (TypeOf obj Is PelreTo.PririRia.CRSimpleMessage) Then

				message = CType(obj, PelreTo.PririRia.CRSimpleMessage).Message
				If message = "OK" Then

					status = True

				Else

					status = False
					MsgBox(message, MsgBoxStyle.Exclamation, "Error")

				End If

			End If

		Catch ex As Exception


		End Try

		Return status

	End Function

	''' <summary>
	''' Builds a new table on every call instead of clearing the old one, so the grid is rebound to
	''' fresh rows in the collection's order.
	''' </summary>
	Private Sub InitParameters()

		Dim oRow As DataRow	'Data row from parameters list
		Dim obj As CRParameter
		Dim dc1 As DataColumn
		Dim dc2 As DataColumn

		Try

			If Not dtParams Is Nothing Then

				dtParams = Nothing

			End If
			dtParams = New DataTable("dtParams")
			dc1 = New DataColumn("NAME", GetType(System.String))
			dc2 = New DataColumn("VALUE", GetType(System.String))
			dtParams.Columns.Add(dc1)
			dtParams.Columns.Add(dc2)

			If (Not m_Parameters Is Nothing) Then

				For Each obj In m_Parameters

					oRow = dtParams.NewRow
					oRow.Item("NAME") = obj.pName
					oRow.Item("VALUE") = obj.pValue
					dtParams.Rows.Add(oRow)

				Next

			End If

			' An editable form with an empty list gets one blank row to type into. A read-only
			' form shows an empty grid.
			If ((dtParams.Rows.Count = 0) AndAlso (m_AllowUpdate)) Then

				AddParameterRow()

			End If

			ug.DataSource = dtParams
			' This marks every row Unchanged, including the automatic blank row, so the combo
			' handler's GetChanges sees only edits the user made afterwards.
			dtParams.AcceptChanges()

		Catch ex As Exception

			MsgBox(ex.Message, MsgBoxStyle.Information, "Error")

		End Try

	End Sub


	''' <summary>
	''' In app domain mode, switching domains first offers to save any pending edits and then
	''' reloads the grid from the newly selected domain's file.
	''' </summary>
	Private Sub cboAppDomains_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAppDomains.SelectedIndexChanged

		Dim changes As DataTable = Nothing
		Dim continueWithChange As Boolean = True

		Try

			If (m_IsLoading) Then

				Return

			End If

			If (m_ConfigureForAppDomainParams) Then

				' GetChanges returns Nothing when there are no edits, so both Nothing and zero
				' rows mean there is nothing to save and no prompt appears.
				If Not dtParams Is Nothing Then changes = dtParams.GetChanges()
				If changes Is Nothing Then

					continueWithChange = False

				ElseIf (changes.Rows.Count = 0) Then

					continueWithChange = False

				Else

					'Ok, continue with the change

				End If

				If continueWithChange Then

					If (MsgBox("Save the current parameter settings?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Question") = MsgBoxResult.Yes) Then

						' If the save fails, this returns before the paths change, so the file
						' names and the grid stay with the previous domain.
						If Not Me.SaveParameters() Then Return

					End If

				End If
				' For example, server path "D:\Srv\" with "Sales" selected gives
				' "D:\Srv\Parameters\Sales.xml", and both reading and writing use that file.
				m_FromFilename = m_CurrentServerPath & "Parameters\" & cboAppDomains.Text.Trim() & ".xml"
				m_ToFileName = m_FromFilename

				Try

					' Any selection change raised during the reload returns early because of this
					' flag.
					m_IsLoading = True
					Me.LoadParameters()

				Catch ex As Exception

				Finally

					m_IsLoading = False

				End Try

			End If

		Catch ex As Exception

			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

		End Try

	End Sub


	''' <summary>
	''' Changes only the visibility of pnlTools. m_AllowUpdate is not touched.
	''' </summary>
	Public Sub SetInteractionStyle(ByVal Action As InteractionStyle)

		If (Action = InteractionStyle.ForEdit) Then

			pnlTools.Visible = True

		End If

		If (Action = InteractionStyle.ForSelect) Then

			pnlTools.Visible = False

		End If

	End Sub

	''' <summary>
	''' This must run before the first timer tick, because that tick loads from m_FromFilename,
	''' which is set here. CurrentServerPath must be non-empty, since its last character is read.
	''' </summary>
	Public Sub ConfigureForAppDomainParameters(ByVal AppDomainList As ArrayList, ByVal CurrentServerPath As String)

		Dim AppDomainName As String = ""

		m_ConfigureForAppDomainParams = True
		m_AppDomainList = AppDomainList

		' A missing or empty list is treated as a list holding only SharedDomain.
		If (m_AppDomainList Is Nothing) Then

			m_AppDomainList = New ArrayList()
			m_AppDomainList.Add("SharedDomain")

		End If

		If (m_AppDomainList.Count = 0) Then

			m_AppDomainList.Add("SharedDomain")

		End If

		If (Not CurrentServerPath.Chars(CurrentServerPath.Length - 1) = "\") Then

			CurrentServerPath = CurrentServerPath & "\"

		End If
		m_CurrentServerPath = CurrentServerPath
		pnlAppDomains.Visible = True
		cboAppDomains.Visible = True
		lblAppDomains.Visible = True
		Me.Text = "Application Domain Level Parameters"
		' SharedDomain always comes first. List entries that are blank, or equal to it after
		' trimming and ignoring case (such as " shareddomain "), are skipped so it is not listed
		' twice.
		cboAppDomains.Items.Add("SharedDomain")

		For Each AppDomainName In m_AppDomainList

			If Not AppDomainName Is Nothing AndAlso Not AppDomainName.Trim() = "" AndAlso Not AppDomainName.Trim().ToUpper() = "SHAREDDOMAIN" Then
				cboAppDomains.Items.Add(AppDomainName)
			End If

		Next

		' This raises SelectedIndexChanged, but m_IsLoading is still True from the constructor, so
		' the handler returns and the initial file is the SharedDomain one.
		cboAppDomains.SelectedIndex = 0
		m_FromFilename = CurrentServerPath & "Parameters\" & cboAppDomains.Text.Trim() & ".xml"
		m_ToFileName = m_FromFilename

	End Sub

	''' <summary>
	''' Copies the grid back into m_Parameters. It first drops a trailing row with an empty name,
	''' then adds each row that is not deleted and has a non-empty NAME, with a DBNull VALUE saved
	''' as "". A row that throws is reported and skipped.
	''' </summary>
	Private Sub SyncParams()

		Dim dr As DataRow
		Dim PName As String
		Dim PValue As String

		m_SyncFailed = False
		Try

			m_Parameters.Clear()

			If dtParams.Rows.Count > 0 Then

				' Only the last row is checked here. A blank row in the middle, for example in
				' "A", "", "B", stays in the table, but the loop below skips it.
				dr = dtParams.Rows(dtParams.Rows.Count - 1)
				Try
					' Converting DBNull to String throws, so a null name or value is caught here
					' and treated as "".
					PName = CType(dr.Item("NAME"), String)
				Catch ex As Exception
					PName = ""
				End Try
				Try
					PValue = CType(dr.Item("VALUE"), String)
				Catch ex As Exception
					PValue = ""
				End Try
				If PName = "" Then
					dtParams.Rows.RemoveAt(dtParams.Rows.Count - 1)
					ug.Refresh()
				End If

			End If

			For Each dr In dtParams.Rows()

				Try

					' Reading an item from a deleted row throws, so RowState has to be tested
					' first, and AndAlso stops the checks there.
					If Not dr.RowState = DataRowState.Deleted AndAlso
					   Not dr.Item("NAME") Is Nothing AndAlso
					   Not dr.Item("VALUE") Is Nothing AndAlso
					   Not IsDBNull(dr.Item("NAME")) AndAlso
					   dr.Item("NAME") <> "" Then

						PValue = ""
						If IsDBNull(dr.Item("VALUE")) Then
							PValue = ""
						Else
							PValue = CType(dr.Item("VALUE"), String)
						End If
						m_Parameters.Add(New CRParameter(CType(dr.Item("NAME"), String), PValue))

					End If

				Catch ex As Exception

					MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

				End Try

			Next

		Catch ex As Exception

			m_SyncFailed = True
			MsgBox(ex.Message, MsgBoxStyle.Information, "Error")

		End Try

	End Sub

	''' <summary>
	''' Appends an empty row. dtParams must already exist, so InitParameters has to have run first;
	''' otherwise the error is shown in a message box.
	''' </summary>
	Public Sub AddParameterRow()

		Dim oRow As DataRow	'Data row from parameters list

		Try

			oRow = dtParams.NewRow
			oRow.Item("NAME") = ""
			oRow.Item("VALUE") = ""
			dtParams.Rows.Add(oRow)
			ug.Refresh()

		Catch ex As Exception

			MsgBox(ex.Message, MsgBoxStyle.Information, "Error")

		End Try


	End Sub

	''' <summary>
	''' Leaves edit mode, moves to the first row and resumes editing. Failures are ignored.
	''' </summary>
	Public Sub ParamsGotoFirstRow()

		Try

			ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
			ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstRowInGrid, False, False)
			ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

		Catch ex As Exception

		End Try

	End Sub

	Public Sub ParamsGotoLastRow()

		Try

			ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
			ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastRowInGrid, False, False)
			ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

		Catch ex As Exception

		End Try

	End Sub


	''' <summary>
	''' Runs when the grid is bound and relies on the NAME and VALUE keys created by InitParameters.
	''' m_AllowUpdate must be set before binding, because it decides whether NAME is read-only and
	''' which header VALUE gets.
	''' </summary>
	Private Sub ug_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ug.InitializeLayout

		Dim regionWidth As Integer = e.Layout.ColScrollRegions(0).GetClientWidth(e.Layout.RowScrollRegions(0))

		Try

			e.Layout.Bands(0).Columns("NAME").Header.Caption = "Parameter Name"
			e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
			e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
			e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.DiagonalForward
			e.Layout.Bands(0).Columns("NAME").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
			e.Layout.Bands(0).Columns("NAME").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

			If m_AllowUpdate = False Then

				e.Layout.Bands(0).Columns("NAME").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

			End If

			If m_AllowUpdate = True Then

				e.Layout.Bands(0).Columns("VALUE").Header.Caption = "Default Value"

			Else

				e.Layout.Bands(0).Columns("VALUE").Header.Caption = "Value"

			End If
			e.Layout.Bands(0).Columns("VALUE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
			e.Layout.Bands(0).Columns("VALUE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
			e.Layout.Bands(0).Columns("VALUE").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.DiagonalForward
			e.Layout.Bands(0).Columns("VALUE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
			e.Layout.Bands(0).Columns("VALUE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

		Catch ex As Exception



		End Try


	End Sub


	'Check for passwords. Display password as primary
	Private Sub ug_InitializeRow(sender As Object, e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles ug.InitializeRow

		Dim passCol As Integer = 0	'Check if password appears in the text - assume parameter = password is always column zero
		Dim name As String	'Object name

		'Check if password
		name = TryCast(e.Row.Cells.Item("NAME").Value, String)
		' A row whose name contains "PASSWORD" in any case, such as "DbPassword", gets a value
		' cell with white text on a white-to-gray gradient.
		If name IsNot Nothing Then

			If InStr(name.ToUpper, "PASSWORD") > 0 Then

				e.Row.Cells.Item("VALUE").Appearance.BackColor = Color.White
				e.Row.Cells.Item("VALUE").Appearance.BackColor2 = Color.LightGray
				e.Row.Cells.Item("VALUE").Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.VerticalBump
				e.Row.Cells.Item("VALUE").Appearance.ForeColor = Color.White

			End If

		End If

	End Sub

	''' <summary>
	''' In editable mode, a printable key (KeyValue at or above Space) typed into the last row, once
	''' its first cell is non-empty, appends a new blank row. This keeps an empty row below the
	''' entries.
	''' </summary>
	Private Sub ug_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyUp

		Try

			If m_AllowUpdate = True Then

				If e.KeyValue < CInt(Keys.Space) Then

					Exit Sub

				End If

				If (Not ug.ActiveCell Is Nothing) And (Not ug.ActiveRow.Cells(0).Text = "") Then

					If Not ug.ActiveCell.Row.HasNextSibling() Then

						AddParameterRow()

					End If

				End If

			End If

		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' Arrow, Home and End keys move between cells by leaving edit mode, moving, marking the key
	''' handled and re-entering edit mode. Home, End, Left and Right do this only when the whole
	''' cell text is selected; otherwise they move the caret normally. Up and Down always move.
	''' </summary>
	Private Sub ug_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyDown

		If m_AllowUpdate = False Then

			Exit Sub

		End If

		Try

			Select Case e.KeyValue

				Case CInt(Keys.Home)

					If ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then

						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EditCellBegin, False, False)
						e.Handled = True
						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

					End If

				Case CInt(Keys.End)

					If ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then

						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EditCellEnd, False, False)
						e.Handled = True
						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

					End If

				Case CInt(Keys.Up)

					ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
					ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell, False, False)
					e.Handled = True
					ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

				Case CInt(Keys.Down)

					ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
					ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell, False, False)
					e.Handled = True
					ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

				Case CInt(Keys.Right)

					If ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then

						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab, False, False)
						e.Handled = True
						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

					End If

				Case CInt(Keys.Left)

					If ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then

						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCellByTab, False, False)
						e.Handled = True
						ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)

					End If

			End Select

		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' Only a successful save sets Status and closes the form. A failed save leaves the form open
	''' so the user can correct the entries.
	''' </summary>
	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

		Try

			If SaveParameters() Then

				m_Status = True
				Me.Close()

			Else

				m_Status = False

			End If

		Catch ex As Exception

			MsgBox(ex.Message, MsgBoxStyle.Information, "Error")

		End Try

	End Sub

	Private Sub ParametersInterface_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		If Not m_HelpForm Is Nothing Then m_HelpForm.Dispose()
		m_HelpForm = Nothing
	End Sub

	''' <summary>
	''' Closes without sending anything to the server.
	''' </summary>
	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

		Try

			m_Status = False
			Me.Close()

		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' Performs the single initial load, then clears m_IsLoading in Finally whatever the outcome,
	''' which lets the combo handler react from then on.
	''' </summary>
	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

		Try

			LoadParameters()


		Catch ex As Exception

		Finally

			m_IsLoading = False

		End Try

	End Sub

	''' <summary>
	''' Reuses one hidden owner form and opens the Parameters.htm topic in the help file located
	''' next to the application.
	''' </summary>
	Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

		Try

			If m_HelpForm Is Nothing Then m_HelpForm = New Form
			m_HelpForm.CreateControl()
			m_HelpForm.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
			Windows.Forms.Help.ShowHelp(m_HelpForm, HelpPath & "VISHelp.chm", Windows.Forms.HelpNavigator.Topic, "Parameters.htm")

		Catch ex As Exception

		End Try

	End Sub

	Private Sub btnAddRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddRow.Click

		Try

			Me.AddParameterRow()

		Catch ex As Exception

		End Try


	End Sub

	''' <summary>
	''' Syncs the grid into the collection, moves the named parameter up, and rebuilds the grid.
	''' DoEvents then lets the rebinding finish before the row is refocused by name. An empty name
	''' does nothing.
	''' </summary>
	Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click

		Dim ugr As Infragistics.Win.UltraWinGrid.UltraGridRow
		Dim PName As String

		Try

			ugr = ug.ActiveRow
			If ugr Is Nothing OrElse ugr.Cells Is Nothing OrElse ugr.Cells("NAME").Value Is Nothing Then

				Return

			End If
			PName = ugr.Cells("NAME").Value.ToString
			If Not PName Is Nothing Then

				If Not PName.Trim = "" Then

					Me.SyncParams()
					Me.m_Parameters.MoveUp(PName)
					Me.InitParameters()
					Application.DoEvents()
					FocusParameterRow(PName)

				End If

			End If

		Catch ex As Exception

			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

		End Try

	End Sub

	''' <summary>
	''' Works like move up, but calls MoveDown on the collection.
	''' </summary>
	Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click

		Dim ugr As Infragistics.Win.UltraWinGrid.UltraGridRow
		Dim PName As String

		Try

			ugr = ug.ActiveRow
			If ugr Is Nothing OrElse ugr.Cells Is Nothing OrElse ugr.Cells("NAME").Value Is Nothing Then

				Return

			End If
			PName = ugr.Cells("NAME").Value.ToString
			If Not PName Is Nothing Then

				If Not PName.Trim = "" Then

					Me.SyncParams()
					Me.m_Parameters.MoveDown(PName)
					Me.InitParameters()
					Application.DoEvents()
					FocusParameterRow(PName)

				End If

			End If

		Catch ex As Exception

			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

		End Try

	End Sub

	''' <summary>
	''' Activates the first row whose NAME matches exactly, so with duplicate names the first one
	''' wins. If nothing matches, the active row stays as it was.
	''' </summary>
	Private Sub FocusParameterRow(ByVal pName As String)

		Dim ugr As Infragistics.Win.UltraWinGrid.UltraGridRow

		Try

			For Each ugr In ug.Rows()

				If Not ugr.Cells("NAME") Is Nothing AndAlso Not ugr.Cells("NAME").Value Is Nothing Then

					If ugr.Cells("NAME").Value.ToString() = pName Then

						ug.ActiveRow = ugr
						Return

					End If

				End If

			Next

		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' Reads the chosen XML file, syncs the current grid, and then appends each loaded parameter
	''' after the existing ones, keeping the existing entries, before rebuilding the grid.
	''' </summary>
	Private Sub btnOpenFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFromFile.Click

		Dim f As OpenFileDialog = New OpenFileDialog
		Dim filename As String = ""
		Dim p As LanraTor.LanraTor.CRParameter
		Dim fn As LanraTor.LanraTor.CRParameterFunctions = Nothing

		Try

			f.Filter = "XML Files (*.xml)|*.xml"
			f.RestoreDirectory = True
			f.CheckFileExists = True
			If (f.ShowDialog() = DialogResult.OK) Then

				filename = f.FileName
				fn = New LanraTor.LanraTor.CRParameterFunctions(filename, 20)
				fn.LoadParameterList()
				SyncParams()
				For Each p In fn.Parameters
					m_Parameters.Add(New LanraTor.LanraTor.CRParameter(p.pName, p.pValue))
				Next
				InitParameters()
				System.Windows.Forms.Application.DoEvents()

			End If

		Catch ex As Exception

			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

		Finally

			If Not fn Is Nothing Then

				fn.Cleanup()
				fn = Nothing

			End If

		End Try

	End Sub

	''' <summary>
	''' Syncs the grid and writes the collection to the chosen XML file. The server is not
	''' contacted.
	''' </summary>
	Private Sub btnSaveToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveToFile.Click

		Dim f As SaveFileDialog = New SaveFileDialog
		Dim filename As String = ""
		Dim fn As LanraTor.LanraTor.CRParameterFunctions = Nothing

		Try

			f.Filter = "XML Files (*.xml)|*.xml"
			f.RestoreDirectory = True
			If (f.ShowDialog() = DialogResult.OK) Then

				filename = f.FileName
				Me.SyncParams()
				fn = New LanraTor.LanraTor.CRParameterFunctions(filename, 20)
				fn.Parameters = Me.m_Parameters
				fn.CreateParameters(m_Parameters)

			End If

		Catch ex As Exception

			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

		Finally

			If Not fn Is Nothing Then

				fn.Cleanup()
				fn = Nothing

			End If

		End Try

	End Sub

	Private Sub btnDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteRow.Click

		Dim activeRow As Infragistics.Win.UltraWinGrid.UltraGridRow

		Try

			'Find the active row and delete it
			activeRow = ug.ActiveRow
			If Not activeRow Is Nothing Then

				' Rows present since the last AcceptChanges stay in the table marked Deleted,
				' which is why SyncParams checks RowState.
				activeRow.Delete(True)

			Else

				MsgBox("Please select a row to delete", MsgBoxStyle.Information, "Validation")

			End If

		Catch ex As Exception

			MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

		End Try

	End Sub


End Class
End Namespace
