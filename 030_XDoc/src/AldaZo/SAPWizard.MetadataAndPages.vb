' Supplies the SAP wizard's behavior for picking SAP objects, loading their metadata and moving
' between wizard pages. It styles the BW cube selection grid and lets arrow, Home and End keys
' move between cells while editing. Lookup buttons fill name boxes from a list dialog, and
' retrieve buttons load selection parameters and column layouts. Every button handler first reuses
' m_Utils when it is connected, otherwise calls ConnectToSAP, and does nothing further if that
' returns False. Retrieve handlers share state through m_SelectionParametersDT, which is bound to
' the active grid, and m_CurrentFileStructure, which holds the chosen columns. Page events route
' by m_Type, so only the config page for the current object type lies between the connection page
' and the finish page, where the matching Save routine runs.
Imports XDoc.AldaZo.SAPUtilities
Imports XDoc.Data
Imports XDoc.AldaZo.CRAcquire
Imports XDoc.AldaZo
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports CRFs.CRStructure
Imports CRHash
Imports System.Web

Namespace AldaZo
Partial Public Class SAPWizard
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Styles the BW cube selection-parameter grid each time its layout is built, which happens
    ''' after a DataSource is assigned to ugBWCube. Columns are looked up by name in band 0, so the
    ''' bound table has to contain NAME, TYPE, ISREQUIRED, SIGN, OPERATOR, VALUE1 and VALUE2. If one
    ''' of them is missing, the exception ends the setup at that point and the remaining columns
    ''' keep the grid's defaults.
    ''' </summary>
    Private Sub ugBWCube_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ugBWCube.InitializeLayout
        ' Declare Variables
        Dim rowScrollRegionWidth As Integer = e.Layout.ColScrollRegions(0).GetClientWidth(e.Layout.RowScrollRegions(0))


        '''''''''''''' BEGIN BANDS ''''''''''''//

        Try

            InitInternals()

            '''''''''''''''''''''' Setup the Name Column in the 1st Band''''''''''''''''''''''' 
            ' Lets set the column caption
            e.Layout.Bands(0).Columns("NAME").Header.Caption = "Name"
            ' Lets set the appearance attributes Flat header style
            e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            ' Every header gets the same vertical gradient, from a light grey (239) to a slightly
            ' darker grey (214), so all columns share one flat header look.
            e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("NAME").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical


            ' Lets fine tune the appearance and behavior of the cells
            e.Layout.Bands(0).Columns("NAME").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter

            e.Layout.Bands(0).Columns("NAME").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
            ' NAME, TYPE and ISREQUIRED describe the parameter and are made read-only. SIGN,
            ' OPERATOR, VALUE1 and VALUE2 keep default activation, so the user can fill in the
            ' selection criteria.
            e.Layout.Bands(0).Columns("NAME").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

            ' Column widths add up to 150 + 50 + 60 + 70 + 100 + 100 + 100 = 630 across the seven
            ' columns.
            e.Layout.Bands(0).Columns("NAME").Width = 150

            '''''''''''''''''''''' Setup the Type Column in the 1st Band''''''''''''''''''''''' 
            ' Lets set the column caption
            e.Layout.Bands(0).Columns("TYPE").Header.Caption = "Type"
            ' Lets set the appearance attributes Flat header style
            e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("TYPE").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical


            ' Lets fine tune the appearance and behavior of the cells
            e.Layout.Bands(0).Columns("TYPE").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("TYPE").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
            e.Layout.Bands(0).Columns("TYPE").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
            e.Layout.Bands(0).Columns("TYPE").Width = 50

            '''''''''''''''''''''' Setup the ISREQUIRED Column in the 1st Band''''''''''''''''''''''' 
            ' Lets set the column caption
            e.Layout.Bands(0).Columns("ISREQUIRED").Header.Caption = "Required"
            ' Lets set the appearance attributes Flat header style
            e.Layout.Bands(0).Columns("ISREQUIRED").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("ISREQUIRED").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("ISREQUIRED").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical

            ' Lets fine tune the appearance and behavior of the cells
            e.Layout.Bands(0).Columns("ISREQUIRED").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("ISREQUIRED").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
            e.Layout.Bands(0).Columns("ISREQUIRED").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit

            e.Layout.Bands(0).Columns("ISREQUIRED").Width = 60

            ' ''''''''''''''''''''' Setup the Sign Column in the 1st Band''''''''''''''''''''''' 
            e.Layout.Bands(0).Columns("SIGN").Style = ColumnStyle.DropDownValidate

            ' Lets set the column caption
            e.Layout.Bands(0).Columns("SIGN").Header.Caption = "Incl"
            ' Lets set the appearance attributes Flat header style
            e.Layout.Bands(0).Columns("SIGN").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("SIGN").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("SIGN").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical

            ' Lets fine tune the appearance and behavior of the cells
            e.Layout.Bands(0).Columns("SIGN").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("SIGN").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
            ' Works with the DropDownValidate style set above: the SIGN cell offers the items of
            ' the layout's SIGNS value list and checks typed text against them.
            e.Layout.Bands(0).Columns("SIGN").ValueList = Me.ugBWCube.DisplayLayout.ValueLists("SIGNS")

            e.Layout.Bands(0).Columns("SIGN").Width = 70

            ' ''''''''''''''''''''' Setup the Operator Column in the 1st Band''''''''''''''''''''''' 
            e.Layout.Bands(0).Columns("OPERATOR").Style = ColumnStyle.DropDownValidate

            ' Lets set the column caption
            e.Layout.Bands(0).Columns("OPERATOR").Header.Caption = "Op"
            ' Lets set the appearance attributes Flat header style
            e.Layout.Bands(0).Columns("OPERATOR").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("OPERATOR").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("OPERATOR").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical

            ' Lets fine tune the appearance and behavior of the cells
            e.Layout.Bands(0).Columns("OPERATOR").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("OPERATOR").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

            ' OPERATOR works the same way as SIGN and takes its choices from the OPERATORS value
            ' list.
            e.Layout.Bands(0).Columns("OPERATOR").ValueList = Me.ugBWCube.DisplayLayout.ValueLists("OPERATORS")

            e.Layout.Bands(0).Columns("OPERATOR").Width = 100

            ' ''''''''''''''''''''' Setup the Value1 Column in the 1st Band''''''''''''''''''''''' 

            ' Lets set the column caption
            e.Layout.Bands(0).Columns("VALUE1").Header.Caption = "Value1"
            ' Lets set the appearance attributes Flat header style
            e.Layout.Bands(0).Columns("VALUE1").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("VALUE1").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("VALUE1").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical

            ' Lets fine tune the appearance and behavior of the cells
            e.Layout.Bands(0).Columns("VALUE1").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("VALUE1").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

            ' VALUE1 and VALUE2 have no value list or style, so they accept free text.
            e.Layout.Bands(0).Columns("VALUE1").Width = 100

            ' ''''''''''''''''''''' Setup the Value2 Column in the 1st Band''''''''''''''''''''''' 
            ' Lets set the column caption
            e.Layout.Bands(0).Columns("VALUE2").Header.Caption = "Value2"
            ' Lets set the appearance attributes Flat header style
            e.Layout.Bands(0).Columns("VALUE2").Header.Appearance.BackColor = Color.FromArgb(239, 239, 239)
            e.Layout.Bands(0).Columns("VALUE2").Header.Appearance.BackColor2 = Color.FromArgb(214, 214, 214)
            e.Layout.Bands(0).Columns("VALUE2").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical


            ' Lets fine tune the appearance and behavior of the cells
            e.Layout.Bands(0).Columns("VALUE2").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
            e.Layout.Bands(0).Columns("VALUE2").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle

            e.Layout.Bands(0).Columns("VALUE2").Width = 100


        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Lets arrow, Home and End keys move between cells while the grid stays in edit mode. Each
    ''' move first leaves edit mode so the grid can change cell, then runs the navigation action. It
    ''' marks the key handled so the editor does not also act on it, and finally re-enters edit mode
    ''' on the new cell.
    ''' </summary>
    Private Sub ugBWCube_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugBWCube.KeyDown

        ' With no active cell, ActiveCell is Nothing and reading its properties throws. The empty
        ' catch discards that exception, so the key gets no special handling.
        Try

            Select Case e.KeyValue

                Case Keys.Home
                    ' Home and End jump rows only when the cell's whole text is selected. For
                    ' example, with "ABC" fully selected, SelLength 3 equals length 3 and the row
                    ' changes. With only a caret placed, SelLength 0 differs from 3 and the editor
                    ' moves the caret as usual. An empty cell gives 0 = 0, so it always jumps.
                    If ugBWCube.ActiveCell.SelLength = ugBWCube.ActiveCell.Text.Length Then
                        Me.ugBWCube.PerformAction(UltraGridAction.ExitEditMode)
                        ' Home moves to the previous row and End to the next row, not to the start
                        ' or end of the text.
                        ugBWCube.PerformAction(UltraGridAction.PrevRow)
                        e.Handled = True
                        Me.ugBWCube.PerformAction(UltraGridAction.EnterEditMode)
                    End If

                Case Keys.End
                    If ugBWCube.ActiveCell.SelLength = ugBWCube.ActiveCell.Text.Length Then
                        Me.ugBWCube.PerformAction(UltraGridAction.ExitEditMode)
                        ugBWCube.PerformAction(UltraGridAction.NextRow)
                        e.Handled = True
                        Me.ugBWCube.PerformAction(UltraGridAction.EnterEditMode)
                    End If

                ' Up and Down skip the selection test, so they always leave the current cell.
                Case Keys.Up
                    Me.ugBWCube.PerformAction(UltraGridAction.ExitEditMode)
                    ugBWCube.PerformAction(UltraGridAction.AboveCell)
                    e.Handled = True
                    Me.ugBWCube.PerformAction(UltraGridAction.EnterEditMode)
                Case Keys.Down
                    Me.ugBWCube.PerformAction(UltraGridAction.ExitEditMode)
                    ugBWCube.PerformAction(UltraGridAction.BelowCell)
                    e.Handled = True
                    Me.ugBWCube.PerformAction(UltraGridAction.EnterEditMode)
                Case Keys.Right
                    ' Right and Left use the same whole-text test, then step to the next or
                    ' previous cell in tab order.
                    If ugBWCube.ActiveCell.SelLength = ugBWCube.ActiveCell.Text.Length Then
                        Me.ugBWCube.PerformAction(UltraGridAction.ExitEditMode)
                        ugBWCube.PerformAction(UltraGridAction.NextCellByTab)
                        e.Handled = True
                        Me.ugBWCube.PerformAction(UltraGridAction.EnterEditMode)
                    End If
                Case Keys.Left
                    If ugBWCube.ActiveCell.SelLength = ugBWCube.ActiveCell.Text.Length Then
                        Me.ugBWCube.PerformAction(UltraGridAction.ExitEditMode)
                        ugBWCube.PerformAction(UltraGridAction.PrevCellByTab)
                        e.Handled = True
                        Me.ugBWCube.PerformAction(UltraGridAction.EnterEditMode)
                    End If
            End Select
        Catch ex As Exception

        End Try

    End Sub


    Private Sub ugBWCube_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ugBWCube.KeyUp

        Try

            ' Key codes below 32 are control keys such as Backspace (8), Tab (9), Enter (13) and
            ' Escape (27). They return here, so only space and higher codes reach the row check.
            If e.KeyValue < 32 Then
                Exit Sub
            End If

            ' Goes on only when a cell is active and the first cell of the active row has text.
            If Not ugBWCube.ActiveCell Is Nothing And ugBWCube.ActiveRow.Cells(0).Text <> "" Then
                ugBWCube.ActiveCell.Row.HasNextSibling()
            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Connects if needed, then lets the user pick a BAPI from the SAPGetLists dialog. A confirmed
    ''' choice (Status True) is copied into the function name box; a cancel leaves the box
    ''' unchanged.
    ''' </summary>
    Private Sub btnGetFunctionList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetFunctionList.Click
        Dim bConnected As Boolean

        ' Connection pattern repeated in every button handler here. It creates the connection when
        ' m_Utils is Nothing, reuses it when IsConnected is True, and otherwise reconnects. A
        ' False result skips the rest of the handler.
        If m_Utils Is Nothing Then
            bConnected = ConnectToSAP(True, False)
        Else
            bConnected = m_Utils.IsConnected
            If Not bConnected Then
                bConnected = ConnectToSAP(True, False)
            End If
        End If

        If bConnected Then
            Dim frmLists As New SAPGetLists(m_Utils, SAPObjectTypes.BAPI)
            frmLists.ShowDialog()
            If frmLists.Status Then
                txtFunctionName.Text = frmLists.SelectedValue
            End If
            ' The dialog is disposed after its values are read, because ShowDialog does not
            ' dispose the form it shows.
            frmLists.Dispose()
            frmLists = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Loads the input parameters of the function named in txtFunctionName into ugFunc and stores
    ''' the function's column layout as m_CurrentFileStructure. The wait cursor is reset in both the
    ''' catch and the finally, so it is back to normal before the error box appears and after a
    ''' normal finish.
    ''' </summary>
    Private Sub btnGetFunctionParameters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetFunctionParameters.Click
        Dim sErrMsg As String
        Dim bConnected As Boolean = True
        sErrMsg = ""

        Try
            Me.Cursor = Cursors.WaitCursor

            If m_Utils Is Nothing Then
                bConnected = ConnectToSAP(True, False)
            Else
                bConnected = m_Utils.IsConnected
                If Not bConnected Then
                    bConnected = ConnectToSAP(True, False)
                End If
            End If

            If bConnected Then
                ' Parameters and ColumnLayout are read from m_Utils only after it has been
                ' initialized with this function name.
                m_Utils.InitializeFunction(txtFunctionName.Text)
                m_SelectionParametersDT = m_Utils.Parameters.BuildDataTable()
                ugFunc.DataSource = m_SelectionParametersDT
                ugFunc.Refresh()
                ' Unlike the cube and table handlers, this takes the whole layout with no field
                ' selection dialog.
                m_CurrentFileStructure = m_Utils.ColumnLayout.Clone()

                ' A Nothing table and a table with zero rows both show the same NoParamMsg notice;
                ' a table with rows shows nothing.
                If Not m_SelectionParametersDT Is Nothing Then
                    If m_SelectionParametersDT.Rows.Count = 0 Then
                        MsgBox(NoParamMsg, MsgBoxStyle.Information, "Error")
                    End If
                Else
                    MsgBox(NoParamMsg, MsgBoxStyle.Information, "Error")
                End If
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            sErrMsg = ex.Message
            MsgBox(sErrMsg, MsgBoxStyle.Exclamation, "Error")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Same flow as the function handler, but for a query identified by workspace, user group and
    ''' query name, with the results bound to ugQuery.
    ''' </summary>
    Private Sub btnRetrieveQueryMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRetrieveQueryMetadata.Click
        Dim sErrMsg As String
        Dim bConnected As Boolean = True
        sErrMsg = ""
        Dim eWorkspace As SAPWorkspaces = SAPWorkspaces.[Global]

        Try
            Me.Cursor = Cursors.WaitCursor

            If m_Utils Is Nothing Then
                bConnected = ConnectToSAP(True, False)
            Else
                bConnected = m_Utils.IsConnected
                If Not bConnected Then
                    bConnected = ConnectToSAP(True, False)
                End If
            End If

            If bConnected Then
                ' Index 1 selects the Standard workspace. Index 0, and any other value including
                ' -1 when nothing is selected, falls back to Global.
                If cboQueryWorkspace.SelectedIndex = 1 Then
                    eWorkspace = SAPWorkspaces.Standard
                Else
                    eWorkspace = SAPWorkspaces.[Global]
                End If

                m_Utils.InitializeQuery(eWorkspace, txtQueryUserGroup.Text, txtQueryName.Text)
                m_SelectionParametersDT = m_Utils.Parameters.BuildDataTable()
                ugQuery.DataSource = m_SelectionParametersDT
                ugQuery.Refresh()
                m_CurrentFileStructure = m_Utils.ColumnLayout.Clone()

                If Not m_SelectionParametersDT Is Nothing Then
                    If m_SelectionParametersDT.Rows.Count = 0 Then
                        MsgBox(NoParamMsg, MsgBoxStyle.Information, "Error")
                    End If
                Else
                    MsgBox(NoParamMsg, MsgBoxStyle.Information, "Error")
                End If
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            sErrMsg = ex.Message
            MsgBox(sErrMsg, MsgBoxStyle.Exclamation, "Error")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Lets the user pick a query. The dialog's workspace combo starts at this form's current
    ''' index, and a confirmed choice copies back the name, user group and workspace.
    ''' </summary>
    Private Sub btnGetQueryList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetQueryList.Click
        Dim bConnected As Boolean

        If m_Utils Is Nothing Then
            bConnected = ConnectToSAP(True, False)
        Else
            bConnected = m_Utils.IsConnected
            If Not bConnected Then
                bConnected = ConnectToSAP(True, False)
            End If
        End If

        If bConnected Then
            Dim frmLists As New SAPGetLists(m_Utils, SAPObjectTypes.QUERY)
            frmLists.cboQueryWorkspace.SelectedIndex = cboQueryWorkspace.SelectedIndex
            frmLists.ShowDialog()
            If frmLists.Status Then
                txtQueryName.Text = frmLists.SelectedValue
                txtQueryUserGroup.Text = frmLists.SelectedUserGroup
                ' Maps the workspace back to combo positions, Global to 0 and Standard to 1, the
                ' reverse of the mapping in btnRetrieveQueryMetadata_Click. Any other workspace
                ' value leaves the combo as it was.
                Select Case frmLists.SelectedWorkspace
                    Case SAPWorkspaces.[Global]
                        cboQueryWorkspace.SelectedIndex = 0
                    Case SAPWorkspaces.Standard
                        cboQueryWorkspace.SelectedIndex = 1
                End Select
            End If
            frmLists.Dispose()
            frmLists = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Loads the cube's selection parameters into ugBWCube, then asks the user which cube columns
    ''' to keep. m_CurrentFileStructure changes only when the field selector is confirmed; a cancel
    ''' keeps whatever it held before.
    ''' </summary>
    Private Sub btnRetrieveBWCubeMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRetrieveBWCubeMetadata.Click
        Dim sErrMsg As String
        Dim frmSelector As FieldSelectorFromFs
        Dim oField As CRFs.CRStructure.FileStructure
        Dim oLayout As CRFs.CRStructure.CRFileStructure
        Dim bConnected As Boolean = True
        sErrMsg = ""
        Dim htMetadata As Hashtable
        htMetadata = Nothing

        Try
            Me.Cursor = Cursors.WaitCursor

            If m_Utils Is Nothing Then
                bConnected = ConnectToSAP(True, False)
            Else
                bConnected = m_Utils.IsConnected
                If Not bConnected Then
                    bConnected = ConnectToSAP(True, False)
                End If
            End If

            If bConnected Then
                m_Utils.InitializeCube(txtCubeName.Text)
                m_SelectionParametersDT = m_Utils.Parameters.BuildDataTable()
                ' Assigning the DataSource raises ugBWCube_InitializeLayout, which styles the
                ' parameter columns.
                ugBWCube.DataSource = m_SelectionParametersDT
                ugBWCube.Refresh()

                oLayout = m_Utils.ColumnLayout.Clone()
                frmSelector = New FieldSelectorFromFs(oLayout)
                frmSelector.SortSelectedByOrdinal = True
                frmSelector.ShowMoveUpDownButtons(False)

                ' Builds a map from each alias column name to that field's comments for the
                ' selector to show. The lookup before Add skips an alias that already holds a
                ' non-Nothing comment, so a repeated alias keeps its first comment.
                htMetadata = New Hashtable
                For Each oField In oLayout
                    If htMetadata(oField.AliasColumnName) Is Nothing Then
                        htMetadata.Add(oField.AliasColumnName, oField.Comments)
                    End If
                Next

                ' An empty layout gives an empty map, which is not passed on, so the selector's
                ' FieldMetadata stays at its default.
                If htMetadata.Count > 0 Then
                    frmSelector.FieldMetadata = htMetadata
                End If

                ' When the object being edited already has saved columns, those are preselected
                ' instead of selecting everything; with no saved columns, AutoSelectAll keeps its
                ' default. CType raises InvalidCastException if m_Object is not a
                ' SAPBWCRObjectIcon, and the catch shows that as a message.
                If Not CType(m_Object, SAPBWCRObjectIcon).ColumnLayout Is Nothing AndAlso CType(m_Object, SAPBWCRObjectIcon).ColumnLayout.Count > 0 Then
                    frmSelector.AutoSelectAll = False
                    frmSelector.SetSelectedValues(CType(m_Object, SAPBWCRObjectIcon).ColumnLayout.Clone())
                End If

                frmSelector.ShowDialog()
                If frmSelector.Status Then
                    m_CurrentFileStructure = frmSelector.SelectedFileStructure.Clone()
                End If
                frmSelector.Dispose()

                ' This check runs after the selector closes, so any NoParamMsg notice comes after
                ' the column dialog, not before it.
                If Not m_SelectionParametersDT Is Nothing Then
                    If m_SelectionParametersDT.Rows.Count = 0 Then
                        MsgBox(NoParamMsg, MsgBoxStyle.Information, "Error")
                    End If
                Else
                    MsgBox(NoParamMsg, MsgBoxStyle.Information, "Error")
                End If
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            sErrMsg = ex.Message
            MsgBox(sErrMsg, MsgBoxStyle.Exclamation, "Error")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Same pattern as the BAPI list button, but uses the BW object type and fills txtCubeName.
    ''' </summary>
    Private Sub btnGetCubeList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetCubeList.Click
        Dim bConnected As Boolean

        If m_Utils Is Nothing Then
            bConnected = ConnectToSAP(True, False)
        Else
            bConnected = m_Utils.IsConnected
            If Not bConnected Then
                bConnected = ConnectToSAP(True, False)
            End If
        End If

        If bConnected Then
            Dim frmLists As New SAPGetLists(m_Utils, SAPObjectTypes.BW)
            frmLists.ShowDialog()
            If frmLists.Status Then
                txtCubeName.Text = frmLists.SelectedValue
            End If
            frmLists.Dispose()
            frmLists = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Table version of the cube handler. A table has no selection parameters here, so nothing is
    ''' bound to a grid and no NoParamMsg check runs. The selector is built directly from
    ''' GetSAPTableStructure's result, without the ordinal sort or the hidden move buttons, and
    ''' preselects any columns already saved on the object.
    ''' </summary>
    Private Sub btnRetrieveTableMetadata_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRetrieveTableMetadata.Click
        Dim sErrMsg As String
        Dim frmSelector As FieldSelectorFromFs
        Dim oField As CRFs.CRStructure.FileStructure
        Dim oLayout As CRFs.CRStructure.CRFileStructure
        Dim bConnected As Boolean = True
        sErrMsg = ""
        Dim htMetadata As Hashtable
        htMetadata = Nothing

        Try
            Me.Cursor = Cursors.WaitCursor

            If m_Utils Is Nothing Then
                bConnected = ConnectToSAP(True, False)
            Else
                bConnected = m_Utils.IsConnected
                If Not bConnected Then
                    bConnected = ConnectToSAP(True, False)
                End If
            End If

            If bConnected Then
                oLayout = m_Utils.GetSAPTableStructure(txtTableName.Text)
                frmSelector = New FieldSelectorFromFs(oLayout)

                htMetadata = New Hashtable
                For Each oField In oLayout
                    If htMetadata(oField.AliasColumnName) Is Nothing Then
                        htMetadata.Add(oField.AliasColumnName, oField.Comments)
                    End If
                Next

                If htMetadata.Count > 0 Then
                    frmSelector.FieldMetadata = htMetadata
                End If

                ' As in the cube handler, m_Object has to be a SAPTBLCRObjectIcon, or the cast
                ' fails and the catch reports it.
                If Not CType(m_Object, SAPTBLCRObjectIcon).ColumnLayout Is Nothing AndAlso CType(m_Object, SAPTBLCRObjectIcon).ColumnLayout.Count > 0 Then
                    frmSelector.AutoSelectAll = False
                    frmSelector.SetSelectedValues(CType(m_Object, SAPTBLCRObjectIcon).ColumnLayout.Clone())
                End If

                frmSelector.ShowDialog()
                If frmSelector.Status Then
                    m_CurrentFileStructure = frmSelector.SelectedFileStructure.Clone()
                End If
                frmSelector.Dispose()
            End If

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            sErrMsg = ex.Message
            MsgBox(sErrMsg, MsgBoxStyle.Exclamation, "Error")
        Finally
            Me.Cursor = Cursors.Default
            ' oLayout is cleared whether or not the selector was confirmed; m_CurrentFileStructure
            ' keeps the clone taken from the selection.
            oLayout = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Sends Next from the connection page to the config page for m_Type, so the other three config
    ''' pages are skipped. If m_Type matches none of the four cases, e.Page is left as the wizard
    ''' passed it.
    ''' </summary>
    Private Sub wpSAPConnection_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpSAPConnection.CloseFromNext
        Select Case m_Type
            Case SAPObjectTypes.BAPI
                e.Page = wpBAPIConfig
            Case SAPObjectTypes.BW
                e.Page = wpBWCubeConfig
            Case SAPObjectTypes.QUERY
                e.Page = wpQueryConfig
            Case SAPObjectTypes.TABLE
                e.Page = wpSAPTable
        End Select
    End Sub

    ''' <summary>
    ''' Every config page goes Back to the connection page and Next straight to the finish page, so
    ''' the path is always connection, one config page, finish.
    ''' </summary>
    Private Sub wpBAPIConfig_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpBAPIConfig.CloseFromBack
        e.Page = wpSAPConnection
    End Sub

    Private Sub wpBAPIConfig_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpBAPIConfig.CloseFromNext
        e.Page = wpFinish
    End Sub

    Private Sub wpBWCubeConfig_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpBWCubeConfig.CloseFromBack
        e.Page = wpSAPConnection
    End Sub

    Private Sub wpBWCubeConfig_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpBWCubeConfig.CloseFromNext
        e.Page = wpFinish
    End Sub

    Private Sub wpQueryConfig_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpQueryConfig.CloseFromBack
        e.Page = wpSAPConnection
    End Sub

    Private Sub wpQueryConfig_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpQueryConfig.CloseFromNext
        e.Page = wpFinish
    End Sub

    Private Sub wpSAPTable_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpSAPTable.CloseFromBack
        e.Page = wpSAPConnection
    End Sub

    Private Sub wpSAPTable_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpSAPTable.CloseFromNext
        e.Page = wpFinish
    End Sub

    ''' <summary>
    ''' Back from the finish page mirrors the routing out of the connection page and returns to the
    ''' config page for m_Type.
    ''' </summary>
    Private Sub wpFinish_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpFinish.CloseFromBack
        Select Case m_Type
            Case SAPObjectTypes.BAPI
                e.Page = wpBAPIConfig
            Case SAPObjectTypes.BW
                e.Page = wpBWCubeConfig
            Case SAPObjectTypes.QUERY
                e.Page = wpQueryConfig
            Case SAPObjectTypes.TABLE
                e.Page = wpSAPTable
        End Select
    End Sub

    ''' <summary>
    ''' Finishing runs the save routine for the current type. At most one runs, and none runs for a
    ''' type outside the four cases.
    ''' </summary>
    Private Sub wpFinish_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpFinish.CloseFromNext
        Select Case m_Type
            Case SAPObjectTypes.BAPI
                SaveBAPI()
            Case SAPObjectTypes.BW
                SaveSAPBW()
            Case SAPObjectTypes.QUERY
                SaveSAPQuery()
            Case SAPObjectTypes.TABLE
                SaveSAPTable()
        End Select
    End Sub

End Class
End Namespace
