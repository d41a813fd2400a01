' Lets the user search an SAP connection for functions, BW cubes or queries and returns the chosen
' row to the caller. The constructor stores a shared SAPUtilities and an object type, and Load
' uses that type to decide which search tab is visible and to subscribe to the utilities' status
' events. The search buttons, or Enter in any filter box, call LoadGrid, which fetches a DataTable
' for the current type and binds it to the grid; InitializeLayout then styles the columns expected
' for that type. Double-click or OK copies the active row into fields read through the properties,
' sets Status and closes the form, while Cancel closes it with Status False; closing removes the
' status handler.
Namespace AldaZo
Public Class SAPGetLists
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Shared with the caller, who owns the connection; this form only reads lists through it and
  ''' listens to its UpdateStatus event.
  ''' </summary>
  Private m_Utils As SAPUtilities
  ''' <summary>
  ''' Fixed for the form's lifetime. It picks the visible tab, the list that LoadGrid fetches, the
  ''' columns that get styled and whether a user group and workspace are captured.
  ''' </summary>
  Private m_Type As SAPUtilities.SAPObjectTypes

  Private GridDT As DataTable
  Private m_SelectedValue As String
  Private m_SelectedUserGroup As String
  Private m_SelectedWorkspace As SAPUtilities.SAPWorkspaces
  ''' <summary>
  ''' False until a row is accepted through double-click or OK, so a caller can tell a real
  ''' selection from Cancel or closing the window.
  ''' </summary>
  Private m_Status As Boolean

  ''' <summary>
  ''' Positions in the Tabs collection. They must match the designer's tab order, or
  ''' ConfigureForObjectType shows the wrong page.
  ''' </summary>
  Private Const TAB_FUNCTION As Integer = 0
  Private Const TAB_QUERIES As Integer = 1
  Private Const TAB_CUBES As Integer = 2

  Public Sub New(ByRef SapUtils As SAPUtilities, ByVal ObjectType As SAPUtilities.SAPObjectTypes)
    MyBase.New()

    '-- Required by the Windows Form Designer
    InitializeComponent()

    '-- Add any initialization after the InitializeComponent() call
    m_Utils = SapUtils
    m_Type = ObjectType
    m_Status = False

    lblStatus.Text = ""
    ' Index 0 means Global, because LoadGrid and GetSelectedRowValue map only index 1 to Standard.
    ' The combo must already hold at least one item here.
    cboQueryWorkspace.SelectedIndex = 0
  End Sub

  '//--------------------------------------------------------------------
  Private Sub SAPGetLists_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    '-- Init the form
    ConfigureForObjectType()
    ' Clears the status label left over from the designer before any search runs.
    UpdateStatus("", 0)

    '-- Add the status event handler
    If (m_Utils IsNot Nothing) Then
      ' ConfigureForObjectType has just added this handler. Removing one subscription and adding
      ' one leaves exactly one, so Cleanup's single RemoveHandler fully detaches the form.
      RemoveHandler m_Utils.UpdateStatus, AddressOf UpdateStatus
      AddHandler m_Utils.UpdateStatus, AddressOf UpdateStatus
    End If
  End Sub
  '//--------------------------------------------------------------------
  Private Sub SAPGetLists_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
      Handles MyBase.FormClosing
    ' Runs on every close path (OK, double-click, Cancel or the window's close box), so the shared
    ' utilities never keep a reference to a closed form.
    Cleanup()
  End Sub
  '//--------------------------------------------------------------------
  Private Sub Cleanup()
    '-- Release the status event
    Try
      ' Failures are ignored so that closing the form can never be blocked by detaching the event.
      If (m_Utils IsNot Nothing) Then
        RemoveHandler m_Utils.UpdateStatus, AddressOf UpdateStatus
      End If
    Catch ex As Exception
    End Try
  End Sub
  '//--------------------------------------------------------------------
  Public ReadOnly Property SelectedValue() As String
    Get
      Return m_SelectedValue
    End Get
  End Property
  '//--------------------------------------------------------------------
  Public ReadOnly Property SelectedUserGroup() As String
    Get
      Return m_SelectedUserGroup
    End Get
  End Property
  '//--------------------------------------------------------------------
  Public ReadOnly Property SelectedWorkspace() As SAPUtilities.SAPWorkspaces
    Get
      Return m_SelectedWorkspace
    End Get
  End Property

  '//--------------------------------------------------------------------
  Public ReadOnly Property Status() As Boolean
    Get
      Return m_Status
    End Get
  End Property

  '//--------------------------------------------------------------------
  Private Sub ConfigureForObjectType()
    '-- Configure the form based on the object type we are trying to open

    '-- Add the update status handler
    If (m_Utils IsNot Nothing) Then
      ' This subscription is balanced by the Remove/Add pair in Load. Calling this method from
      ' anywhere else would add a second subscription that Cleanup does not remove.
      AddHandler m_Utils.UpdateStatus, AddressOf UpdateStatus
    End If

    ' TABLE and any other type match no case and change nothing, so the designer's default tab
    ' visibility and labels stay in place.
    Select Case m_Type
      Case SAPUtilities.SAPObjectTypes.BAPI
        Tabs.Tabs(TAB_FUNCTION).Visible = True
        Tabs.Tabs(TAB_QUERIES).Visible = False
        Tabs.Tabs(TAB_CUBES).Visible = False

        lblHeader.Text = "Function Selection List"
        lblDescription.Text = "This search utility will help you to select a Function from the system"

      Case SAPUtilities.SAPObjectTypes.BW
        ' Only the cube list gets the group-by box, which lets the user group cubes by a column
        ' such as category or type.
        ug.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        ug.DisplayLayout.GroupByBox.Hidden = False

        Tabs.Tabs(TAB_FUNCTION).Visible = False
        Tabs.Tabs(TAB_QUERIES).Visible = False
        Tabs.Tabs(TAB_CUBES).Visible = True

        lblHeader.Text = "BW Cube Selection List"
        lblDescription.Text = "This search utility will help you to select a BW Cube from the system"

      Case SAPUtilities.SAPObjectTypes.QUERY
        Tabs.Tabs(TAB_FUNCTION).Visible = False
        Tabs.Tabs(TAB_QUERIES).Visible = True
        Tabs.Tabs(TAB_CUBES).Visible = False

        lblHeader.Text = "Query Selection List"
        lblDescription.Text = "This search utility will help you to select a Query from the system"

    End Select
  End Sub

  '//--------------------------------------------------------------------
  Public Sub UpdateStatus(ByVal msg As String, ByVal pct As Integer)
    ' The pct argument is ignored and only the text is shown. The signature has to match the
    ' utilities' UpdateStatus event.
    lblStatus.Text = msg
    ' Status events arrive while a long list call runs on the UI thread, so pumping messages lets
    ' the label repaint before the call returns.
    System.Windows.Forms.Application.DoEvents()
  End Sub

  '//--------------------------------------------------------------------
  Private Sub LoadGrid()
    ' Unlike Load, this assumes m_Utils was given. When there is no connection it returns without
    ' clearing the grid, so earlier results stay visible.
    If (m_Utils.IsConnected = False) Then
      Return
    End If

    Select Case m_Type
      ' TABLE has no search here and leaves the grid unchanged.
      Case SAPUtilities.SAPObjectTypes.TABLE
      Case SAPUtilities.SAPObjectTypes.BAPI
        ' The three filter boxes are passed as typed, and their meaning is left to
        ' GetFunctionList.
        GridDT = m_Utils.GetFunctionList(txtFunctionFunctionName.Text, _
                                          txtFunctionGroupName.Text, _
                                          txtFunctionLanguage.Text)
        ug.DataSource = GridDT

      Case SAPUtilities.SAPObjectTypes.BW
        GridDT = m_Utils.GetCubeList(txtCubeCategoryName.Text, _
                                          txtCubeCubeName.Text, _
                                          txtCubeCubeType.Text)

        ug.DataSource = GridDT

      Case SAPUtilities.SAPObjectTypes.QUERY
        Dim ws As SAPUtilities.SAPWorkspaces
        ' Example: the default index 0 searches Global and index 1 searches Standard.
        ' GetSelectedRowValue repeats this mapping, so the two must change together.
        If (cboQueryWorkspace.SelectedIndex = 1) Then
          ws = SAPUtilities.SAPWorkspaces.Standard
        Else
          ws = SAPUtilities.SAPWorkspaces.Global
        End If

        ' The checkbox decides whether system objects are included in the query list.
        GridDT = m_Utils.GetQueryList(ws, _
                                          txtQueryUserGroup.Text, _
                                          txtQueryName.Text, _
                                          txtQueryFuncArea.Text, _
                                          chkQueryIncludeSystemObjects.Checked)

        ug.DataSource = GridDT

    End Select
  End Sub

  '//--------------------------------------------------------------------
  'Move the grid to the first row
  Public Sub GotoFirstRow()
    ' Leaves edit mode before the jump and enters it again on the new row. Any failure, such as an
    ' empty grid, is ignored.
    Try
      ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
      ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstRowInGrid, False, False)
      ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
    Catch ex As Exception
    End Try
  End Sub

  '//--------------------------------------------------------------------
  'Move the grid to the last row
  Public Sub GotoLastRow()
    Try
      Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
      Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastRowInGrid, False, False)
      Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
    Catch ex As Exception
    End Try
  End Sub
  '//--------------------------------------------------------------------
  Private Sub ug_DoubleClickRow(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) _
      Handles ug.DoubleClickRow
    '-- Copy the info from this row to the caller's
    If (GetSelectedRowValue()) Then
      ' Set only after a row value has been captured, so a double-click on nothing keeps the form
      ' open with a prompt.
      m_Status = True
      Me.Close()
      Return
    End If
  End Sub
  '//--------------------------------------------------------------------
  Private Function GetSelectedRowValue() As Boolean
    ' Returns True only when an active row exists and its cells could be read. On failure it shows
    ' a message and leaves the form open for another try.
    Dim ugr As Infragistics.Win.UltraWinGrid.UltraGridRow
    Dim v As String = ""
    Dim sts As Boolean = False

    Try
      '-- The user has selected a row
      ugr = ug.ActiveRow
      If (ugr IsNot Nothing) Then
        sts = True
        ' Reads the first cell by position rather than by name, so the column order of the
        ' DataTable returned by the utilities decides what the caller receives.
        v = (ugr.Cells(0).Value).ToString
        m_SelectedValue = v

        If (m_Type = SAPUtilities.SAPObjectTypes.QUERY) Then
          ' The workspace is taken from the combo at selection time rather than at search time. If
          ' the user changes the combo after searching, the recorded workspace follows the combo.
          If cboQueryWorkspace.SelectedIndex = 1 _
            Then m_SelectedWorkspace = SAPUtilities.SAPWorkspaces.Standard _
            Else m_SelectedWorkspace = SAPUtilities.SAPWorkspaces.Global

          ' For queries the second column is read positionally as the user group. For other types
          ' SelectedUserGroup and SelectedWorkspace keep their default values.
          v = (ugr.Cells(1).Value).ToString
          m_SelectedUserGroup = v
        End If

      Else
        sts = False
        MsgBox("Please select a row", MsgBoxStyle.Information, "Validation")
      End If

    Catch ex As Exception
      ' A null cell value makes ToString throw, which ends here as an error box and a False
      ' result.
      sts = False
      MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")

    End Try

    Return sts
  End Function

  '//--------------------------------------------------------------------
  Private Sub ug_InitializeLayout(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) _
    Handles ug.InitializeLayout

    Dim LeftPlusWidth As Integer = e.Layout.ColScrollRegions(0).GetClientWidth(e.Layout.RowScrollRegions(0))
    Try
      ' Each column is styled by name. If a column is missing, the exception is swallowed and the
      ' columns after it in this method stay unstyled.
      e.Layout.Bands(0).Columns.Item("NAME").Header.Caption = "Name"
      ' The light-to-darker grey pair combined with VerticalBump gives every header the same
      ' gradient.
      e.Layout.Bands(0).Columns.Item("NAME").Header.Appearance.BackColor = Color.FromArgb(&HEF, &HEF, &HEF)
      e.Layout.Bands(0).Columns.Item("NAME").Header.Appearance.BackColor2 = Color.FromArgb(&HD6, &HD6, &HD6)
      e.Layout.Bands(0).Columns.Item("NAME").Header.Appearance.BackGradientStyle = _
        Infragistics.Win.GradientStyle.VerticalBump
      e.Layout.Bands(0).Columns.Item("NAME").CellAppearance.TextTrimming = _
        Infragistics.Win.TextTrimming.EllipsisCharacter
      e.Layout.Bands(0).Columns.Item("NAME").CellAppearance.TextVAlign = _
        Infragistics.Win.VAlign.Middle
      ' The columns are read-only, so the grid is used only for picking a row and its values
      ' cannot be changed before they are returned.
      e.Layout.Bands(0).Columns.Item("NAME").CellActivation = _
        Infragistics.Win.UltraWinGrid.Activation.NoEdit

      ' USERGROUP exists only in the query list, matching the second cell that GetSelectedRowValue
      ' reads for queries.
      If (m_Type = SAPUtilities.SAPObjectTypes.QUERY) Then
        e.Layout.Bands(0).Columns.Item("USERGROUP").Header.Caption = "User Group"
        e.Layout.Bands(0).Columns.Item("USERGROUP").Header.Appearance.BackColor = Color.FromArgb(&HEF, &HEF, &HEF)
        e.Layout.Bands(0).Columns.Item("USERGROUP").Header.Appearance.BackColor2 = Color.FromArgb(&HD6, &HD6, &HD6)
        e.Layout.Bands(0).Columns.Item("USERGROUP").Header.Appearance.BackGradientStyle = _
          Infragistics.Win.GradientStyle.VerticalBump
        e.Layout.Bands(0).Columns.Item("USERGROUP").CellAppearance.TextTrimming = _
          Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns.Item("USERGROUP").CellAppearance.TextVAlign = _
          Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns.Item("USERGROUP").CellActivation = _
          Infragistics.Win.UltraWinGrid.Activation.NoEdit
      End If

      e.Layout.Bands(0).Columns.Item("DESC").Header.Caption = "Description"
      e.Layout.Bands(0).Columns.Item("DESC").Header.Appearance.BackColor = Color.FromArgb(&HEF, &HEF, &HEF)
      e.Layout.Bands(0).Columns.Item("DESC").Header.Appearance.BackColor2 = Color.FromArgb(&HD6, &HD6, &HD6)
      e.Layout.Bands(0).Columns.Item("DESC").Header.Appearance.BackGradientStyle = _
        Infragistics.Win.GradientStyle.VerticalBump
      e.Layout.Bands(0).Columns.Item("DESC").CellAppearance.TextTrimming = _
        Infragistics.Win.TextTrimming.EllipsisCharacter
      e.Layout.Bands(0).Columns.Item("DESC").CellAppearance.TextVAlign = _
        Infragistics.Win.VAlign.Middle
      e.Layout.Bands(0).Columns.Item("DESC").CellActivation = _
        Infragistics.Win.UltraWinGrid.Activation.NoEdit

      ' The cube list adds category, type and last-updated columns with fixed narrow widths,
      ' leaving the rest of the space to name and description.
      If (m_Type = SAPUtilities.SAPObjectTypes.BW) Then

        e.Layout.Bands(0).Columns.Item("CATEGORY").Header.Caption = "Category"
        e.Layout.Bands(0).Columns.Item("CATEGORY").Header.Appearance.BackColor = Color.FromArgb(&HEF, &HEF, &HEF)
        e.Layout.Bands(0).Columns.Item("CATEGORY").Header.Appearance.BackColor2 = Color.FromArgb(&HD6, &HD6, &HD6)
        e.Layout.Bands(0).Columns.Item("CATEGORY").Header.Appearance.BackGradientStyle = _
          Infragistics.Win.GradientStyle.VerticalBump
        e.Layout.Bands(0).Columns.Item("CATEGORY").CellAppearance.TextTrimming = _
          Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns.Item("CATEGORY").CellAppearance.TextVAlign = _
          Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns.Item("CATEGORY").CellActivation = _
          Infragistics.Win.UltraWinGrid.Activation.NoEdit
        e.Layout.Bands(0).Columns.Item("CATEGORY").Width = 75

        e.Layout.Bands(0).Columns.Item("CUBE_TYPE").Header.Caption = "Type"
        e.Layout.Bands(0).Columns.Item("CUBE_TYPE").Header.Appearance.BackColor = Color.FromArgb(&HEF, &HEF, &HEF)
        e.Layout.Bands(0).Columns.Item("CUBE_TYPE").Header.Appearance.BackColor2 = Color.FromArgb(&HD6, &HD6, &HD6)
        e.Layout.Bands(0).Columns.Item("CUBE_TYPE").Header.Appearance.BackGradientStyle = _
          Infragistics.Win.GradientStyle.VerticalBump
        e.Layout.Bands(0).Columns.Item("CUBE_TYPE").CellAppearance.TextTrimming = _
          Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns.Item("CUBE_TYPE").CellAppearance.TextVAlign = _
          Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns.Item("CUBE_TYPE").CellActivation = _
          Infragistics.Win.UltraWinGrid.Activation.NoEdit
        e.Layout.Bands(0).Columns.Item("CUBE_TYPE").Width = 65

        e.Layout.Bands(0).Columns.Item("LAST_UPDATED").Header.Caption = "Last Updated"
        e.Layout.Bands(0).Columns.Item("LAST_UPDATED").Header.Appearance.BackColor = Color.FromArgb(&HEF, &HEF, &HEF)
        e.Layout.Bands(0).Columns.Item("LAST_UPDATED").Header.Appearance.BackColor2 = Color.FromArgb(&HD6, &HD6, &HD6)
        e.Layout.Bands(0).Columns.Item("LAST_UPDATED").Header.Appearance.BackGradientStyle = _
          Infragistics.Win.GradientStyle.VerticalBump
        e.Layout.Bands(0).Columns.Item("LAST_UPDATED").CellAppearance.TextTrimming = _
          Infragistics.Win.TextTrimming.EllipsisCharacter
        e.Layout.Bands(0).Columns.Item("LAST_UPDATED").CellAppearance.TextVAlign = _
          Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns.Item("LAST_UPDATED").CellActivation = _
          Infragistics.Win.UltraWinGrid.Activation.NoEdit
        e.Layout.Bands(0).Columns.Item("LAST_UPDATED").Width = 65

      End If

    Catch ex As Exception
    End Try
  End Sub

  '//--------------------------------------------------------------------
  Private Sub ug_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyDown
    Try
      ' Home, End, Left and Right leave the cell only when its whole text is selected, so inside a
      ' partly selected cell they still move the caret. Up and Down always change rows.
      Select Case e.KeyValue
        Case Keys.Home
          ' If no cell is active, ActiveCell is Nothing and the exception is swallowed, so the key
          ' has no effect.
          If ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstCellInRow, False, False)
            ' Marking the key handled stops the grid from also applying its own movement after
            ' this one.
            e.Handled = True
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
          End If

        Case Keys.End
          If ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastCellInRow, False, False)
            e.Handled = True
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
          End If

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
          If ug.ActiveCell.SelLength = ug.ActiveCell.Text.Length Then
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode, False, False)
            ' Right and Left use tab order, so at the end of a row they wrap to the next or
            ' previous row.
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCellByTab, False, False)
            e.Handled = True
            ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode, False, False)
          End If

        Case Keys.Left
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

  '//--------------------------------------------------------------------
  Private Sub ug_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyUp
    Try
      ' Skips keys below Space, such as Enter, Tab, Backspace, Escape and the modifier keys.
      If e.KeyValue < Keys.Space Then
        Return
      End If

      If (ug.ActiveCell Is Nothing) = False And ug.ActiveRow.Cells(0).Text <> "" Then
        ug.ActiveCell.Row.HasNextSibling()
      End If

    Catch ex As Exception
    End Try
  End Sub

  '//--------------------------------------------------------------------
  Private Sub btnFunctionSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles btnFunctionSearch.Click
    ' Every search button calls the same LoadGrid, which chooses by m_Type and not by the tab that
    ' holds the button.
    LoadGrid()
  End Sub

  Private Sub btnQuerySearch_Click(sender As Object, e As EventArgs) Handles btnQuerySearch.Click
    LoadGrid()
  End Sub

  Private Sub btnCubeSearch_Click(sender As Object, e As EventArgs) Handles btnCubeSearch.Click
    LoadGrid()
  End Sub

  Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
    ' Same acceptance path as a double-click. Without an active row, the prompt appears and the
    ' form stays open.
    If (GetSelectedRowValue()) Then
      m_Status = True
      Me.Close()
      Return
    End If
  End Sub

  '//--------------------------------------------------------------------
  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    ' Cleared explicitly, so Cancel reports no selection even though the selection fields may hold
    ' values captured earlier.
    m_Status = False
    Me.Close()
  End Sub

  Private Sub txtFunctionFunctionName_KeyUp(sender As Object, e As KeyEventArgs) _
             Handles txtFunctionFunctionName.KeyUp
    ' Enter in a filter box runs the matching search. EventArgs is passed as Nothing because the
    ' click handlers ignore it.
    If e.KeyCode = Keys.Return Then
      btnFunctionSearch_Click(sender, Nothing)
    End If
  End Sub

  Private Sub txtFunctionGroupName_KeyUp(sender As Object, e As KeyEventArgs) _
             Handles txtFunctionGroupName.KeyUp
    If e.KeyCode = Keys.Return Then
      btnFunctionSearch_Click(sender, Nothing)
    End If
  End Sub

  Private Sub txtFunctionLanguage_KeyUp(sender As Object, e As KeyEventArgs) _
             Handles txtFunctionLanguage.KeyUp
    If e.KeyCode = Keys.Return Then
      btnFunctionSearch_Click(sender, Nothing)
    End If
  End Sub

  Private Sub txtQueryName_KeyUp(sender As Object, e As KeyEventArgs) Handles txtQueryName.KeyUp
    If e.KeyCode = Keys.Return Then
      ' The query filters share the query search, which also reads the workspace combo and the
      ' system-object checkbox.
      btnQuerySearch_Click(sender, Nothing)
    End If
  End Sub

  Private Sub txtQueryUserGroup_KeyUp(sender As Object, e As KeyEventArgs) Handles txtQueryUserGroup.KeyUp
    If e.KeyCode = Keys.Return Then
      btnQuerySearch_Click(sender, Nothing)
    End If
  End Sub

  Private Sub txtQueryFuncArea_KeyUp(sender As Object, e As KeyEventArgs) Handles txtQueryFuncArea.KeyUp
    If e.KeyCode = Keys.Return Then
      btnQuerySearch_Click(sender, Nothing)
    End If
  End Sub

  Private Sub txtCubeCategoryName_KeyUp(sender As Object, e As KeyEventArgs) Handles txtCubeCategoryName.KeyUp
    If e.KeyCode = Keys.Return Then
      ' The cube filters share the cube search, which reads all three cube boxes at once whichever
      ' box had focus.
      btnCubeSearch_Click(sender, Nothing)
    End If
  End Sub

  Private Sub txtCubeCubeName_KeyUp(sender As Object, e As KeyEventArgs) Handles txtCubeCubeName.KeyUp
    If e.KeyCode = Keys.Return Then
      btnCubeSearch_Click(sender, Nothing)
    End If
  End Sub

  Private Sub txtCubeCubeType_KeyUp(sender As Object, e As KeyEventArgs) Handles txtCubeCubeType.KeyUp
    If e.KeyCode = Keys.Return Then
      btnCubeSearch_Click(sender, Nothing)
    End If
  End Sub
End Class
End Namespace
