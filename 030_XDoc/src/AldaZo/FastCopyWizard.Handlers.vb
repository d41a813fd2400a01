Imports PelreTo.PririRia

Namespace AldaZo
Partial Public Class FastCopyWizard
    Inherits System.Windows.Forms.Form

#Region "Data objects and grids"

    ''' <summary>
    ''' A new source or destination object for a type picked on the first page. The type is the
    ''' Tag of the combo item: PROV, MSSQLBulk, OLEDB, ODBC, Text, EXCEL or ACCESS. The object gets
    ''' the fast-copy object's document, connection and wait time, but is not placed on the
    ''' document.
    ''' </summary>
    Private Function CreateNewDataObject(ByVal DataType As String) As CRObjectIcon
        Dim doc As XDocument = FastCopyObject.XDocument
        Dim cont As UserControl = FastCopyObject.Container
        Dim conn As SmartConnection = FastCopyObject.Connection
        Dim wait As Integer = FastCopyObject.WaitTime

        Select Case UCase(DataType)
            Case "TEXT"
                Return New TextCRObjectIcon(doc, cont, "Text", conn, wait)
            Case "ODBC"
                Return New ODBCCRObjectIcon(doc, cont, "ODBC", conn, wait)
            Case "OLEDB"
                Return New OLEDBCRObjectIcon(doc, cont, "OLEDB", conn, wait)
            Case "EXCEL"
                Return New ExcelCRObjectIcon(doc, cont, "EXCEL", conn, wait)
            Case "ACCESS"
                Return New AccessCRObjectIcon(doc, cont, "ACCESS", conn, wait)
            Case "PROV"
                Return New PROVCRObjectIcon(doc, cont, "PROV", conn, wait)
            Case "MSSQLBULK", "MSSQL"
                ' The drag type of the SQL Server icon is "MSSQL"; its DataType is MSSQLBulk.
                Return New MSSQLCRObjectIcon(doc, cont, "MSSQL", conn, wait)
            Case Else
                Throw New ArgumentException("Fast copy does not handle the data type " & DataType)
        End Select
    End Function

    ''' <summary>
    ''' The destination's column layout grid, docked into DestColumnLayoutContainer. Like the
    ''' source grid, a text object's grid has no action column and a database object's grid has
    ''' one. A grid from an earlier pass is removed first.
    ''' </summary>
    Private Sub CreateDestinationFsGrid()
        If DestFsGrid IsNot Nothing Then
            DestColumnLayoutContainer.Controls.Remove(DestFsGrid)
        End If
        DestFsGrid = New FsGrid(Me, FastCopyObject.DestinationObject.ColumnLayout, Not TypeOf FastCopyObject.DestinationObject Is TextCRObjectIcon)
        DestFsGrid.Editable = True
        DestColumnLayoutContainer.Controls.Add(DestFsGrid)
        DestFsGrid.Dock = DockStyle.Fill
        DestFsGrid.Visible = True
        System.Windows.Forms.Application.DoEvents()
    End Sub

#End Region

#Region "Text settings"

    ''' <summary>
    ''' Source counterpart of LoadDestinationTextSettings: copies a text object's settings into
    ''' the source text page.
    ''' </summary>
    Private Sub LoadSourceTextSettings(ByVal obj As TextCRObjectIcon)
        Try
            If obj Is Nothing Then Exit Sub
            txtTextFilePath.Text = obj.PathAndFilename
            chkFirstRowColHeaders.Checked = obj.FirstRowColumnHeaders
            chkStringWrappers.Checked = obj.StringsWrappedIn
            txtStringWrapper.Text = CStr(obj.StringsWrappedInChar)
            rdoEOLDOS.Checked = (obj.EOFMarker = TextCRObjectIcon.EOFMarkers.DOS)
            rdoEOLUNIX.Checked = (obj.EOFMarker = TextCRObjectIcon.EOFMarkers.UNIX)
            ' The encoding list is in TextEncodingTypes order.
            cboEncoding.SelectedIndex = CInt(obj.TextEncoding)
            rdoDelimited.Checked = (obj.LayoutType = TextCRObjectIcon.LayoutTypes.Delimited)
            rdoFixedWidth.Checked = (obj.LayoutType = TextCRObjectIcon.LayoutTypes.FixedWidth)
            rdoTab.Checked = (obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Tab)
            rdoComma.Checked = (obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Comma)
            rdoSpace.Checked = (obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Space)
            rdoOther.Checked = (obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Other)
            txtOtherDelimiter.Text = CStr(obj.DelimiterTypeOther)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the source text page onto a text object.
    ''' </summary>
    Private Sub ApplySourceTextSettings(ByVal obj As TextCRObjectIcon)
        ApplyTextSettings(obj, txtTextFilePath, chkFirstRowColHeaders, chkStringWrappers, txtStringWrapper, rdoEOLUNIX, cboEncoding, _
                          rdoFixedWidth, rdoTab, rdoSpace, rdoOther, txtOtherDelimiter)
    End Sub

    ''' <summary>
    ''' Writes the destination text page onto a text object.
    ''' </summary>
    Private Sub ApplyDestinationTextSettings(ByVal obj As TextCRObjectIcon)
        ApplyTextSettings(obj, txtdTextFilePath, chkdFirstRowColHeaders, chkdStringWrappers, txtdStringWrapper, rdodEOLUNIX, cbodEncoding, _
                          rdodFixedWidth, rdodTab, rdodSpace, rdodOther, txtdOtherDelimiter)
    End Sub

    ''' <summary>
    ''' The two text pages have the same controls. The wrapper and delimiter boxes hold character
    ''' codes (34 is a double quote); a blank box gives 0. DOS, delimited and comma are the
    ''' defaults when no button of their group is checked.
    ''' </summary>
    Private Sub ApplyTextSettings(ByVal obj As TextCRObjectIcon, ByVal FilePath As TextBox, ByVal FirstRowHeaders As CheckBox, _
                                  ByVal StringWrappers As CheckBox, ByVal StringWrapper As TextBox, ByVal EOLUNIX As RadioButton, _
                                  ByVal Encoding As ComboBox, ByVal FixedWidth As RadioButton, ByVal DelimTab As RadioButton, _
                                  ByVal DelimSpace As RadioButton, ByVal DelimOther As RadioButton, ByVal OtherDelimiter As TextBox)
        If obj Is Nothing Then Exit Sub
        obj.PathAndFilename = FilePath.Text
        obj.FirstRowColumnHeaders = FirstRowHeaders.Checked
        obj.StringsWrappedIn = StringWrappers.Checked
        obj.StringsWrappedInChar = CInt(Val(StringWrapper.Text))
        obj.EOFMarker = IIf(EOLUNIX.Checked, TextCRObjectIcon.EOFMarkers.UNIX, TextCRObjectIcon.EOFMarkers.DOS)
        If Encoding.SelectedIndex >= 0 Then
            obj.TextEncoding = CType(Encoding.SelectedIndex, TextCRObjectIcon.TextEncodingTypes)
        End If
        obj.LayoutType = IIf(FixedWidth.Checked, TextCRObjectIcon.LayoutTypes.FixedWidth, TextCRObjectIcon.LayoutTypes.Delimited)
        If DelimTab.Checked Then
            obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Tab
        ElseIf DelimSpace.Checked Then
            obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Space
        ElseIf DelimOther.Checked Then
            obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Other
        Else
            obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Comma
        End If
        obj.DelimiterTypeOther = CInt(Val(OtherDelimiter.Text))
    End Sub

#End Region

#Region "Excel table names"

    Private Sub ValidateSourceExcelTableName()
        txtTableName.Text = ExcelTableName(txtTableName.Text)
    End Sub

    Private Sub ValidateDestinationExcelTableName()
        txtdTableName.Text = ExcelTableName(txtdTableName.Text)
    End Sub

    ''' <summary>
    ''' An Excel table is a sheet, written "[Name$]": a bare name is wrapped that way ("Sheet1"
    ''' becomes "[Sheet1$]"), a name already in brackets and a blank name are kept.
    ''' </summary>
    Private Function ExcelTableName(ByVal tbl As String) As String
        If tbl Is Nothing Then Return ""
        tbl = tbl.Trim
        If tbl = "" Then Return tbl
        If tbl.StartsWith("[") And tbl.EndsWith("]") Then Return tbl
        If Not tbl.EndsWith("$") Then tbl = tbl & "$"
        Return "[" & tbl & "]"
    End Function

#End Region

#Region "Buttons"

    Private Sub btnDSNList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDSNList.Click
        cboDSNList.Text = PickDataSource(lvSourceObjectsCombo.SelectedItem, cboDSNList.Text)
    End Sub

    Private Sub btnDestSearchDSN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDestSearchDSN.Click
        cbodDSNList.Text = PickDataSource(lvDestinationObjectsCombo.SelectedItem, cbodDSNList.Text)
    End Sub

    ''' <summary>
    ''' Lists the server's DSNs or providers for the type picked in the combo and returns the
    ''' chosen one, or the current value when nothing is chosen. SQL Server needs no data source.
    ''' </summary>
    Private Function PickDataSource(ByVal TypeItem As Infragistics.Win.ValueListItem, ByVal Current As String) As String
        Dim DSN As SelectDataSource = Nothing
        Dim AppDomainName As String = "ALL"
        If TypeItem Is Nothing Then Return Current
        If CStr(TypeItem.Tag) = CRObjectIcon.DataTypes.MSSQLBulk.ToString Then
            MsgBox("MS SQL Server connects by server name; no data source is needed.", MsgBoxStyle.Information, "Information")
            Return Current
        End If
        Try
            If FastCopyObject.XDocument IsNot Nothing Then AppDomainName = FastCopyObject.XDocument.AppDomain
            DSN = New SelectDataSource(CStr(TypeItem.Tag), AppDomainName, FastCopyObject.Connection, FastCopyObject.WaitTime)
            DSN.ShowDialog()
            If DSN.ReturnValue Then
                Return DSN.DataSourceName
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            DSN = Nothing
        End Try
        Return Current
    End Function

    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcel.Click
        ' The doubled quotes keep "Excel 8.0;HDR=YES" one Extended Properties value.
        txtOtherConnectStringParams.Text = "Extended Properties=""Excel 8.0;HDR=YES"""
    End Sub

    Private Sub btnDestExcelOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDestExcelOption.Click
        txtdOtherConnectStringParams.Text = "Extended Properties=""Excel 8.0;HDR=YES"""
    End Sub

    Private Sub btnTableSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTableSearch.Click
        txtTableName.Text = PickTable(lvSourceObjectsCombo.SelectedItem, cboDSNList, txtUserName, txtPassword, txtCatalog, txtServer, txtOtherConnectStringParams, txtTableName.Text)
    End Sub

    Private Sub btnDestTableSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDestTableSearch.Click
        txtdTableName.Text = PickTable(lvDestinationObjectsCombo.SelectedItem, cbodDSNList, txtdUserName, txtdPassword, txtdCatalog, txtdServer, txtdOtherConnectStringParams, txtdTableName.Text)
    End Sub

    ''' <summary>
    ''' Lists the server's tables for the connection on the page (through ODBC or OLE DB, SQL
    ''' Server through its OLE DB provider) and returns the first table chosen, or the current
    ''' name when none is.
    ''' </summary>
    Private Function PickTable(ByVal TypeItem As Infragistics.Win.ValueListItem, ByVal DSNList As TextBox, ByVal UserName As TextBox, _
                               ByVal Password As TextBox, ByVal Catalog As TextBox, ByVal Server As TextBox, _
                               ByVal OtherParams As TextBox, ByVal Current As String) As String
        Dim ImportType As String
        Dim frm As SelectODBCInfo = Nothing
        If TypeItem Is Nothing Then Return Current
        Select Case UCase(CStr(TypeItem.Tag))
            Case "ODBC"
                ImportType = "ODBC"
            Case "MSSQLBULK"
                ImportType = "MSSQL"
            Case "OLEDB", "EXCEL", "ACCESS"
                ImportType = "OLEDB"
            Case Else
                MsgBox("The table list is available for ODBC, OLEDB, MS SQL Server, Excel and MS Access connections.", MsgBoxStyle.Information, "Information")
                Return Current
        End Select
        Try
            frm = New SelectODBCInfo(FastCopyObject.Connection, FastCopyObject.WaitTime, ImportType)
            frm.cboDSNList.Text = DSNList.Text
            frm.txtUserName.Text = UserName.Text
            frm.txtPassword.Text = Password.Text
            frm.txtCatalog.Text = Catalog.Text
            frm.txtServer.Text = Server.Text
            frm.txtOtherConnectStringParams.Text = OtherParams.Text
            frm.ShowDialog()
            If frm.UserAction AndAlso frm.SelectedItems.Count > 0 Then
                Return CStr(frm.SelectedItems(0))
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            frm = Nothing
        End Try
        Return Current
    End Function

    Private Sub btnTextSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextSearch.Click
        txtTextFilePath.Text = PickServerFile(txtTextFilePath.Text)
    End Sub

    Private Sub btnDestTextFileSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDestTextFileSearch.Click
        txtdTextFilePath.Text = PickServerFile(txtdTextFilePath.Text)
    End Sub

    ''' <summary>
    ''' Picks a file on the server. The dialog reports a cancel as "CANCEL"; then, and for a
    ''' blank choice, the current path is kept.
    ''' </summary>
    Private Function PickServerFile(ByVal Current As String) As String
        Dim dlg As ServerFileDialog = Nothing
        Dim conn As SmartConnection = FastCopyObject.Connection
        Try
            dlg = New ServerFileDialog(conn)
            dlg.ShowFiles = True
            dlg.ShowDialog()
            If dlg.SelectedPath IsNot Nothing AndAlso dlg.SelectedPath <> "CANCEL" AndAlso dlg.SelectedPath.Trim <> "" Then
                Return dlg.SelectedPath
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            dlg = Nothing
        End Try
        Return Current
    End Function

    ''' <summary>
    ''' Applies the text page to the source object, asks the server for the first lines of the
    ''' file (as many as the guess box says) and shows them in the define grid with a guessed
    ''' column layout. An empty source column layout takes that guess.
    ''' </summary>
    Private Sub btnDefineSample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefineSample.Click
        Dim frmSend As CRSendAndWaitForm = Nothing
        Dim cmd As CRProcessCommand
        Dim sample As CRSampleTextFile
        Dim textObj As TextCRObjectIcon
        Dim reply As CRProcessCommand

        If Not TypeOf FastCopyObject.SourceObject Is TextCRObjectIcon Then Exit Sub
        textObj = CType(FastCopyObject.SourceObject, TextCRObjectIcon)
        If txtTextFilePath.Text.Trim = "" Then
            MsgBox("Select the text file first", MsgBoxStyle.Information, "Information")
            Exit Sub
        End If
        If Val(txtGuessOnLines.Text) <= 0 Then txtGuessOnLines.Text = "500"

        Try
            ApplySourceTextSettings(textObj)

            sample = New CRSampleTextFile
            sample.sFileName = txtTextFilePath.Text
            sample.eEncoding = textObj.Encoding
            sample.lNumRecords = CLng(Val(txtGuessOnLines.Text))
            cmd = New CRProcessCommand("SENDSAMPLETEXTFILE", CRProcessCommand.CRCommandState.Request)
            cmd.ObjectToProcess = sample

            Me.Cursor = Cursors.WaitCursor
            frmSend = New CRSendAndWaitForm(FastCopyObject.Connection, FastCopyObject.WaitTime)
            frmSend.SendObject = cmd
            frmSend.SendOnShowDialog = True
            frmSend.ExpectedReturnCommand = "PROCESSSAMPLETEXTFILE"
            frmSend.ShowDialog()

            If frmSend.TimedOutFlag Then
                MsgBox("Timed out waiting for the server", MsgBoxStyle.Exclamation, "Error")
            ElseIf TypeOf frmSend.ReturnObject Is CRProcessCommand Then
                reply = CType(frmSend.ReturnObject, CRProcessCommand)
                ProcessDefineTextGrid(reply.ObjectToProcess)
                If SourceTextBestGuessFs IsNot Nothing AndAlso SourceFsGrid IsNot Nothing Then
                    ' Validation drops the grid's blank typing row, so a grid without columns counts 0.
                    If SourceFsGrid.Validation(False) AndAlso SourceFsGrid.FileStructure.Count = 0 Then
                        SourceFsGrid.FileStructure = SourceTextBestGuessFs
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            Me.Cursor = Cursors.Default
            If frmSend IsNot Nothing Then
                Try
                    frmSend.Reset(FastCopyObject.Connection, FastCopyObject.WaitTime)
                    frmSend.UnHookEvents()
                    frmSend.Dispose()
                Catch ex As Exception
                End Try
                frmSend = Nothing
            End If
        End Try
    End Sub

#End Region

End Class
End Namespace
