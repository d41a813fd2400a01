' Sets up the wizard's parameter grids: the function grid ugFunc, the query selection grid ugQuery
' and, for row jumps only, ugBWCube. The InitializeLayout handlers show, caption, size and lock
' the columns of the NAME/TYPE/ISREQUIRED/SIGN/OPERATOR/VALUE1/VALUE2 shape that ugFunc and
' ugQuery both expect. The KeyDown handlers and the Goto helpers share one sequence: leave edit
' mode, perform a grid move, then enter edit mode again, so the user keeps typing into the new
' cell. Every handler wraps its work in an empty Catch, so any failure leaves the grid as far as
' it got without a message.
Imports Infragistics.Win.UltraWinGrid
Imports CRSAPWizard
Imports Infragistics.Win
Imports ERPConnect
Imports CRHash

Namespace AldaZo
Partial Public Class SAPWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lays out ugFunc so only NAME, TYPE and VALUE1 show. Only VALUE1 stays editable, for typing
    ''' one value per row. Total shown width is 200 + 50 + 200 = 450 pixels.
    ''' </summary>
    Private Sub ugFunc_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ugFunc.InitializeLayout
        Dim region As Integer = e.Layout.ColScrollRegions(0).GetClientWidth(e.Layout.RowScrollRegions(0))

        ' Columns are looked up by key, so a data source lacking one of these names throws at that
        ' line and the Catch skips every later setting in this handler.
        Try
            ' ugFunc takes a single value per row, so the include/operator/range columns and the
            ' required flag are hidden here, though ugQuery shows them.
            e.Layout.Bands(0).Columns("ISREQUIRED").Hidden = True
            e.Layout.Bands(0).Columns("SIGN").Hidden = True
            e.Layout.Bands(0).Columns("OPERATOR").Hidden = True
            e.Layout.Bands(0).Columns("VALUE2").Hidden = True

            'modify the NAME column
            e.Layout.Bands(0).Columns("NAME").Header.Caption = "Name"
            ' The header colours fade vertically from 239 grey to 214 grey. The same pair is
            ' repeated on every header in both grids, so a change of look must be made in each
            ' block.
            e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackGradientStyle = GradientStyle.Vertical
            e.Layout.Bands(0).Columns("NAME").CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("NAME").CellAppearance.TextVAlign = VAlign.Middle
            ' NoEdit keeps the parameter name from being changed, since it only identifies the
            ' row.
            e.Layout.Bands(0).Columns("NAME").CellActivation = Activation.NoEdit
            e.Layout.Bands(0).Columns("NAME").Width = 200

            'modify the TYPE column
            e.Layout.Bands(0).Columns("TYPE").Header.Caption = "Type"
            e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackGradientStyle = GradientStyle.Vertical
            e.Layout.Bands(0).Columns("TYPE").CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("TYPE").CellAppearance.TextVAlign = VAlign.Middle
            e.Layout.Bands(0).Columns("TYPE").CellActivation = Activation.NoEdit
            e.Layout.Bands(0).Columns("TYPE").Width = 50

            'modify the VALUE1 column
            e.Layout.Bands(0).Columns("VALUE1").Header.Caption = "Value"
            e.Layout.Bands(0).Columns("VALUE1").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("VALUE1").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("VALUE1").Header.Appearance.BackGradientStyle = GradientStyle.Vertical
            e.Layout.Bands(0).Columns("VALUE1").CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("VALUE1").CellAppearance.TextVAlign = VAlign.Middle
            ' VALUE1 gets no CellActivation setting, unlike NAME and TYPE, so it keeps the grid's
            ' default activation and takes input.
            e.Layout.Bands(0).Columns("VALUE1").Width = 200
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns arrow, Home and End keys into cell-to-cell moves while staying in edit mode. Setting
    ''' e.Handled stops the grid's own handling of a key it has already acted on.
    ''' </summary>
    Private Sub ugFunc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugFunc.KeyDown
        ' When no cell is active, reading ActiveCell throws, and the empty Catch ends the handler
        ' with the key left unhandled.
        Try
            Select Case e.KeyValue
                Case Keys.Home
                    ' Home leaves the cell only when the whole text is selected. For "ABC" fully
                    ' selected, SelLength 3 equals length 3 and the jump happens. With the caret
                    ' inside the text, e.Handled stays False and Home moves the caret as usual. An
                    ' empty cell gives 0 = 0, so it always jumps.
                    If ugFunc.ActiveCell.SelLength = ugFunc.ActiveCell.Text.Length Then
                        ' Edit mode is left before moving so the grid can change cells, then
                        ' re-entered on the new cell so typing continues without a click.
                        ugFunc.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ugFunc.PerformAction(UltraGridAction.FirstCellInRow, False, False)
                        e.Handled = True
                        ugFunc.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        Exit Sub
                    End If
                ' End follows the same whole-text rule as Home but goes to the last cell of the
                ' row.
                Case Keys.End
                    If ugFunc.ActiveCell.SelLength = ugFunc.ActiveCell.Text.Length Then
                        ugFunc.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ugFunc.PerformAction(UltraGridAction.LastCellInRow, False, False)
                        e.Handled = True
                        ugFunc.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        Exit Sub
                    End If
                ' Up and Down have no selection test, because caret movement inside a single-line
                ' cell has no use for them. They always change rows.
                Case Keys.Up
                    ugFunc.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    ugFunc.PerformAction(UltraGridAction.AboveCell, False, False)
                    e.Handled = True
                    ugFunc.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    Exit Sub
                Case Keys.Down
                    ugFunc.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    ugFunc.PerformAction(UltraGridAction.BelowCell, False, False)
                    e.Handled = True
                    ugFunc.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    Exit Sub
                ' Right moves in tab order only when the whole text is selected. Otherwise the key
                ' falls through to the editor and moves the caret within the text.
                Case Keys.Right
                    If ugFunc.ActiveCell.SelLength = ugFunc.ActiveCell.Text.Length Then
                        ugFunc.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ugFunc.PerformAction(UltraGridAction.NextCellByTab, False, False)
                        e.Handled = True
                        ugFunc.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        Exit Sub
                    End If
                ' Left mirrors Right, going to the previous cell in tab order under the same
                ' whole-text rule.
                Case Keys.Left
                    If ugFunc.ActiveCell.SelLength = ugFunc.ActiveCell.Text.Length Then
                        ugFunc.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ugFunc.PerformAction(UltraGridAction.PrevCellByTab, False, False)
                        e.Handled = True
                        ugFunc.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        Exit Sub
                    End If
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Acts only on key codes from Keys.Space (32) upward. It makes the inner call only when the
    ''' active row's first cell is not empty.
    ''' </summary>
    Private Sub ugFunc_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugFunc.KeyUp
        Try
            If e.KeyValue >= Keys.Space Then
                If Not ugFunc.ActiveCell Is Nothing And ugFunc.ActiveRow.Cells(0).Text <> "" Then
                    ugFunc.ActiveCell.Row.HasNextSibling()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Exiting edit mode first lets the grid leave the current cell before FirstRowInBand moves the
    ''' active row. Re-entering puts the cursor straight into the new cell.
    ''' </summary>
    Sub QueryGotoFirstRow() 'turns the current cell to the first row in the QueryGrid
        Try
            ugQuery.PerformAction(UltraGridAction.ExitEditMode, False, False)
            ugQuery.PerformAction(UltraGridAction.FirstRowInBand, False, False)
            ugQuery.PerformAction(UltraGridAction.EnterEditMode, False, False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same three-step sequence as QueryGotoFirstRow, but lands on the last row of the band.
    ''' </summary>
    Sub QueryGotoLastRow() 'turns the current cell to last row in the QueryGrid
        Try
            ugQuery.PerformAction(UltraGridAction.ExitEditMode, False, False)
            ugQuery.PerformAction(UltraGridAction.LastRowInBand, False, False)
            ugQuery.PerformAction(UltraGridAction.EnterEditMode, False, False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lays out ugQuery with all seven columns shown. NAME, TYPE and ISREQUIRED are read-only. SIGN
    ''' and OPERATOR are picked from lists, and VALUE1/VALUE2 are typed. Widths add up to 150 + 50 +
    ''' 60 + 70 + 100 + 100 + 100 = 630 pixels.
    ''' </summary>
    Private Sub ugQuery_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ugQuery.InitializeLayout
        Dim region As Integer = e.Layout.ColScrollRegions(0).GetClientWidth(e.Layout.RowScrollRegions(0))
        Try

            ' Called inside the Try, so an exception from InitInternals also skips all the column
            ' setup below.
            InitInternals()

            e.Layout.Bands(0).Columns("NAME").Header.Caption = "Name"
            e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackGradientStyle = GradientStyle.Vertical
            e.Layout.Bands(0).Columns("NAME").CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("NAME").CellAppearance.TextVAlign = VAlign.Middle
            e.Layout.Bands(0).Columns("NAME").CellActivation = Activation.NoEdit
            e.Layout.Bands(0).Columns("NAME").Width = 150

            e.Layout.Bands(0).Columns("TYPE").Header.Caption = "Type"
            e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackGradientStyle = GradientStyle.Vertical
            e.Layout.Bands(0).Columns("TYPE").CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("TYPE").CellAppearance.TextVAlign = VAlign.Middle
            e.Layout.Bands(0).Columns("TYPE").CellActivation = Activation.NoEdit
            e.Layout.Bands(0).Columns("TYPE").Width = 50

            ' ISREQUIRED is shown here, where it is hidden in ugFunc, so the user can see which
            ' selections must be filled in. NoEdit keeps the flag from being changed.
            e.Layout.Bands(0).Columns("ISREQUIRED").Header.Caption = "Required"
            e.Layout.Bands(0).Columns("ISREQUIRED").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("ISREQUIRED").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("ISREQUIRED").Header.Appearance.BackGradientStyle = GradientStyle.Vertical
            e.Layout.Bands(0).Columns("ISREQUIRED").CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("ISREQUIRED").CellAppearance.TextVAlign = VAlign.Middle
            e.Layout.Bands(0).Columns("ISREQUIRED").CellActivation = Activation.NoEdit
            e.Layout.Bands(0).Columns("ISREQUIRED").Width = 60

            ' DropDownList limits SIGN to entries of its value list, so no free text can be typed.
            e.Layout.Bands(0).Columns("SIGN").Style = ColumnStyle.DropDownList
            e.Layout.Bands(0).Columns("SIGN").Header.Caption = "Incl"
            e.Layout.Bands(0).Columns("SIGN").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("SIGN").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("SIGN").Header.Appearance.BackGradientStyle = GradientStyle.Vertical
            e.Layout.Bands(0).Columns("SIGN").CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("SIGN").CellAppearance.TextVAlign = VAlign.Middle
            ' The list is fetched by the key "SIGNS" from ugQuery's layout. If no list with that
            ' key exists yet, the lookup throws, and the Catch abandons OPERATOR, VALUE1 and
            ' VALUE2 setup.
            e.Layout.Bands(0).Columns("SIGN").ValueList = ugQuery.DisplayLayout.ValueLists("SIGNS")
            e.Layout.Bands(0).Columns("SIGN").Width = 70

            ' OPERATOR is likewise restricted to the entries of the "OPERATORS" value list. A
            ' missing list stops the rest of the layout the same way.
            e.Layout.Bands(0).Columns("OPERATOR").Style = ColumnStyle.DropDownList
            e.Layout.Bands(0).Columns("OPERATOR").Header.Caption = "Op"
            e.Layout.Bands(0).Columns("OPERATOR").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("OPERATOR").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("OPERATOR").Header.Appearance.BackGradientStyle = GradientStyle.Vertical
            e.Layout.Bands(0).Columns("OPERATOR").CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("OPERATOR").CellAppearance.TextVAlign = VAlign.Middle
            e.Layout.Bands(0).Columns("OPERATOR").ValueList = ugQuery.DisplayLayout.ValueLists("OPERATORS")
            e.Layout.Bands(0).Columns("OPERATOR").Width = 100

            ' VALUE1 and VALUE2 keep default activation so both bounds can be entered. They are
            ' captioned Value1 and Value2 here, where ugFunc shows only "Value".
            e.Layout.Bands(0).Columns("VALUE1").Header.Caption = "Value1"
            e.Layout.Bands(0).Columns("VALUE1").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("VALUE1").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("VALUE1").Header.Appearance.BackGradientStyle = GradientStyle.Vertical
            e.Layout.Bands(0).Columns("VALUE1").CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("VALUE1").CellAppearance.TextVAlign = VAlign.Middle
            e.Layout.Bands(0).Columns("VALUE1").Width = 100

            e.Layout.Bands(0).Columns("VALUE2").Header.Caption = "Value2"
            e.Layout.Bands(0).Columns("VALUE2").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("VALUE2").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("VALUE2").Header.Appearance.BackGradientStyle = GradientStyle.Vertical
            e.Layout.Bands(0).Columns("VALUE2").CellAppearance.TextTrimming = TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("VALUE2").CellAppearance.TextVAlign = VAlign.Middle
            e.Layout.Bands(0).Columns("VALUE2").Width = 100
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same key mapping as ugFunc_KeyDown, applied to ugQuery. Up and Down always change rows,
    ''' while Home, End, Left and Right jump only when the cell's whole text is selected.
    ''' </summary>
    Private Sub ugQuery_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugQuery.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Home
                    ' A fully selected or empty cell satisfies SelLength = Text.Length and jumps
                    ' to the first cell. Otherwise Home stays with the editor.
                    If ugQuery.ActiveCell.SelLength = ugQuery.ActiveCell.Text.Length Then
                        ugQuery.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ugQuery.PerformAction(UltraGridAction.FirstCellInRow, False, False)
                        e.Handled = True
                        ugQuery.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        Exit Sub
                    End If
                Case Keys.End
                    If ugQuery.ActiveCell.SelLength = ugQuery.ActiveCell.Text.Length Then
                        ugQuery.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ugQuery.PerformAction(UltraGridAction.LastCellInRow, False, False)
                        e.Handled = True
                        ugQuery.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        Exit Sub
                    End If
                Case Keys.Up
                    ugQuery.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    ugQuery.PerformAction(UltraGridAction.AboveCell, False, False)
                    e.Handled = True
                    ugQuery.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    Exit Sub
                Case Keys.Down
                    ugQuery.PerformAction(UltraGridAction.ExitEditMode, False, False)
                    ugQuery.PerformAction(UltraGridAction.BelowCell, False, False)
                    e.Handled = True
                    ugQuery.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    Exit Sub
                Case Keys.Right
                    ' NextCellByTab follows the grid's tab order. With the caret mid-text, the
                    ' condition fails and Right moves the caret instead.
                    If ugQuery.ActiveCell.SelLength = ugQuery.ActiveCell.Text.Length Then
                        ugQuery.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ugQuery.PerformAction(UltraGridAction.NextCellByTab, False, False)
                        e.Handled = True
                        ugQuery.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        Exit Sub
                    End If
                Case Keys.Left
                    If ugQuery.ActiveCell.SelLength = ugQuery.ActiveCell.Text.Length Then
                        ugQuery.PerformAction(UltraGridAction.ExitEditMode, False, False)
                        ugQuery.PerformAction(UltraGridAction.PrevCellByTab, False, False)
                        e.Handled = True
                        ugQuery.PerformAction(UltraGridAction.EnterEditMode, False, False)
                        Exit Sub
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ugQuery_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugQuery.KeyUp
        Try
            ' Same guard as ugFunc_KeyUp: a key code of at least 32 and a non-empty first cell in
            ' the active row.
            If e.KeyValue >= Keys.Space Then
                If Not ugQuery.ActiveCell Is Nothing And ugQuery.ActiveRow.Cells(0).Text <> "" Then
                    ugQuery.ActiveCell.Row.HasNextSibling()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Moves ugBWCube to its first row with the same exit/move/enter sequence used for ugQuery, so
    ''' the user lands in edit mode.
    ''' </summary>
    Sub BWCubeGotoFirstRow()
        Try
            ugBWCube.PerformAction(UltraGridAction.ExitEditMode, False, False)
            ugBWCube.PerformAction(UltraGridAction.FirstRowInBand, False, False)
            ugBWCube.PerformAction(UltraGridAction.EnterEditMode, False, False)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of BWCubeGotoFirstRow that moves to the last row of ugBWCube's band. Errors are
    ''' swallowed in the same way.
    ''' </summary>
    Sub BWCubeGotoLastRow()
        Try
            ugBWCube.PerformAction(UltraGridAction.ExitEditMode, False, False)
            ugBWCube.PerformAction(UltraGridAction.LastRowInBand, False, False)
            ugBWCube.PerformAction(UltraGridAction.EnterEditMode, False, False)
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
