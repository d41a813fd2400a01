Imports System.IO
Imports PelreTo.PririRia

Namespace AldaZo
Partial Public Class CreateTableWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Drags one input column onto the column layout grid. The payload is the column as the
    ''' 12-field CSV line that FsGrid_DragDrop reads, so a drop adds the same row, tagged
    ''' "alias.column", that Move All adds for that column. Table (root) nodes do not drag.
    ''' </summary>
    Private Sub TreeColumns_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeColumns.MouseDown
        Dim node As TreeNode
        Dim col As FileStructure
        Try
            node = TreeColumns.GetNodeAt(e.X, e.Y)
            If node Is Nothing Then Exit Sub
            TreeColumns.SelectedNode = node
            If node.Parent Is Nothing OrElse Not TypeOf node.Tag Is FileStructure Then Exit Sub
            If e.Button <> MouseButtons.Left Then Exit Sub

            col = CType(node.Tag, FileStructure)
            ' GetFileStructureAsCSV reads Comments with Replace, so it must not be Nothing.
            If col.Comments Is Nothing Then col.Comments = ""
            Dim d As New DataObject
            d.SetData(DataFormats.CommaSeparatedValue, True, New MemoryStream(System.Text.Encoding.UTF8.GetBytes(col.GetFileStructureAsCSV())))
            TreeColumns.DoDragDrop(d, DragDropEffects.Copy)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Lists the server's data sources (DSNs or providers, by the output object's type) and puts
    ''' the chosen one in the data source box.
    ''' </summary>
    Private Sub btnDSNList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDSNList.Click
        Dim DSN As SelectDataSource = Nothing
        If ddFavs.Height > 50 Then
            ddFavs.SwitchStatus()
        End If
        If m_SelectedObject Is Nothing Then
            MsgBox("Please select an output object first", MsgBoxStyle.Information, "Information")
            Exit Sub
        End If
        Try
            DSN = New SelectDataSource(m_SelectedObject.DataType.ToString, xDoc.AppDomain, xDoc.ConnectionPointer, xDoc.ServerWaitTime)
            DSN.ShowDialog()
            If DSN.ReturnValue Then
                cboDSNList.Text = DSN.DataSourceName
                BestGuessTheDatabaseType(cboDSNList.Text)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            DSN = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Runs the CREATE TABLE statement on the server against the output's database. The server
    ''' runs DDL through ODBC or OLE DB only, so SQL Server goes through its OLE DB provider and
    ''' the other database kinds are refused with a message.
    ''' </summary>
    Private Sub btnExecuteNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecuteNow.Click
        Dim frmSend As CRSendAndWaitForm = Nothing
        Dim cmd As CRProcessCommand
        Dim msg As CRSimpleMessage
        Dim reply As CRSimpleMessage
        Dim DriverType As String
        Dim strConnect As String

        If txtSQL.Text.Trim = "" Then
            If MsgBox("There is no CREATE TABLE statement. Generate it now?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Question") = MsgBoxResult.Yes Then
                btnGenerateStatement_Click(btnGenerateStatement, EventArgs.Empty)
            End If
            If txtSQL.Text.Trim = "" Then Exit Sub
        End If

        If TypeOf m_SelectedObject Is ODBCCRObjectIcon Then
            DriverType = "ODBC"
            strConnect = BuildODBCConnectString()
        ElseIf TypeOf m_SelectedObject Is MSSQLCRObjectIcon Then
            DriverType = "OLEDB"
            strConnect = BuildOLEDBConnectString(CRObjectIcon.DataTypes.MSSQLBulk.ToString)
        ElseIf TypeOf m_SelectedObject Is OLEDBCRObjectIcon Or TypeOf m_SelectedObject Is ExcelCRObjectIcon Or TypeOf m_SelectedObject Is AccessCRObjectIcon Then
            DriverType = "OLEDB"
            strConnect = BuildOLEDBConnectString(m_SelectedObject.DataType.ToString)
        Else
            MsgBox("Execute Now runs the statement through ODBC or OLE DB, so it works for ODBC, OLE DB, SQL Server, Excel and Access outputs only.", MsgBoxStyle.Information, "Information")
            Exit Sub
        End If

        If MsgBox("Run this statement on the server now?" & vbCrLf & vbCrLf & txtSQL.Text, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Question") <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        Try
            msg = New CRSimpleMessage(strConnect)
            msg.UDF1 = DriverType
            msg.UDF2 = txtSQL.Text
            cmd = New CRProcessCommand("ADMIN_RUNCREATETABLESTMT", CRProcessCommand.CRCommandState.Request)
            cmd.ObjectToProcess = msg

            frmSend = New CRSendAndWaitForm(xDoc.ConnectionPointer, xDoc.ServerWaitTime)
            frmSend.SendObject = cmd
            frmSend.SendOnShowDialog = True
            frmSend.ExpectedReturnCommand = "PROCESSRUNCREATETABLESTMT"
            frmSend.ShowDialog()

            If frmSend.TimedOutFlag Then
                MsgBox("Timed out waiting for the server", MsgBoxStyle.Exclamation, "Error")
            ElseIf TypeOf frmSend.ReturnObject Is CRProcessCommand AndAlso TypeOf CType(frmSend.ReturnObject, CRProcessCommand).ObjectToProcess Is CRSimpleMessage Then
                reply = CType(CType(frmSend.ReturnObject, CRProcessCommand).ObjectToProcess, CRSimpleMessage)
                If reply.Message = "OK" Then
                    MsgBox("The statement ran successfully", MsgBoxStyle.Information, "Create Table")
                Else
                    MsgBox(reply.UDF1, MsgBoxStyle.Exclamation, "Error")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            If frmSend IsNot Nothing Then
                Try
                    frmSend.Reset(xDoc.ConnectionPointer, xDoc.ServerWaitTime)
                    frmSend.UnHookEvents()
                    frmSend.Dispose()
                Catch ex As Exception
                End Try
                frmSend = Nothing
            End If
        End Try
    End Sub

    Private Sub pnlToolbar_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlToolbar.Paint
        Dim g As Graphics = e.Graphics
        Dim Rec As Rectangle = New Rectangle(0, 0, pnlToolbar.Width, pnlToolbar.Height)
        Dim brush As System.Drawing.Drawing2D.LinearGradientBrush
        ' An empty panel (width or height 0) cannot make a gradient brush.
        If Rec.Width <= 0 Or Rec.Height <= 0 Then Exit Sub
        brush = New System.Drawing.Drawing2D.LinearGradientBrush(Rec, Color.FromArgb(239, 239, 239), Color.FromArgb(214, 214, 214), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(brush, Rec)
        brush.Dispose()
    End Sub

    ''' <summary>
    ''' "DSN=name" plus user, password and the extra parameters; blank parts are left out, e.g.
    ''' "DSN=Sales;uid=sa;pwd=x".
    ''' </summary>
    Function BuildODBCConnectString() As String
        Dim myConnectionString As String = "DSN=" & cboDSNList.Text

        If Not txtUserName.Text Is Nothing AndAlso txtUserName.Text.Trim <> "" Then
            myConnectionString &= ";uid=" & txtUserName.Text
        End If
        If Not txtPassword.Text Is Nothing AndAlso txtPassword.Text.Trim <> "" Then
            myConnectionString &= ";pwd=" & txtPassword.Text
        End If
        If Not txtOtherConnectStringParams.Text Is Nothing AndAlso txtOtherConnectStringParams.Text.Trim <> "" Then
            myConnectionString &= ";" & txtOtherConnectStringParams.Text
        End If

        Return myConnectionString
    End Function

    ''' <summary>
    ''' "Provider=...;Data Source=..." plus user, password, catalog and the extra parameters. The
    ''' provider is the data source box; when it is blank, SQL Server takes SQLOLEDB.1 and Excel
    ''' and Access take Jet 4.0. For Excel and Access the server box holds the file name.
    ''' </summary>
    Function BuildOLEDBConnectString(ByVal ServerType As String) As String
        Dim declareProvider As String = cboDSNList.Text
        If declareProvider Is Nothing Then declareProvider = ""
        If declareProvider.Trim = "" Then
            If ServerType = CRObjectIcon.DataTypes.MSSQLBulk.ToString Then
                declareProvider = "SQLOLEDB.1"
            ElseIf ServerType = CRObjectIcon.DataTypes.EXCEL.ToString Or ServerType = CRObjectIcon.DataTypes.ACCESS.ToString Then
                declareProvider = "Microsoft.Jet.OLEDB.4.0"
            End If
        End If
        Dim myConnectionString As String = "Provider=" & declareProvider
        myConnectionString &= ";Data Source=" & txtServer.Text

        If Not txtUserName.Text Is Nothing AndAlso txtUserName.Text.Trim <> "" Then
            myConnectionString &= ";User ID=" & txtUserName.Text
        End If
        If Not txtPassword.Text Is Nothing AndAlso txtPassword.Text.Trim <> "" Then
            myConnectionString &= ";Password=" & txtPassword.Text
        End If
        If Not txtCatalog.Text Is Nothing AndAlso txtCatalog.Text.Trim <> "" Then
            myConnectionString &= ";Initial Catalog=" & txtCatalog.Text
        End If
        If Not txtOtherConnectStringParams.Text Is Nothing AndAlso txtOtherConnectStringParams.Text.Trim <> "" Then
            myConnectionString &= ";" & txtOtherConnectStringParams.Text
        End If

        Return myConnectionString
    End Function

    ''' <summary>
    ''' The SQL Server client form, with the keys MSSQLCRObjectIcon uses: "Data Source=srv;User
    ''' ID=u;Password=p;Initial Catalog=db" plus the extra parameters.
    ''' </summary>
    Function BuildMSSQLConnectString() As String
        Dim myConnectionString As String = "Data Source=" & txtServer.Text

        If Not txtUserName.Text Is Nothing AndAlso txtUserName.Text.Trim <> "" Then
            myConnectionString &= ";User ID=" & txtUserName.Text
        End If
        If Not txtPassword.Text Is Nothing AndAlso txtPassword.Text.Trim <> "" Then
            myConnectionString &= ";Password=" & txtPassword.Text
        End If
        If Not txtCatalog.Text Is Nothing AndAlso txtCatalog.Text.Trim <> "" Then
            myConnectionString &= ";Initial Catalog=" & txtCatalog.Text
        End If
        If Not txtOtherConnectStringParams.Text Is Nothing AndAlso txtOtherConnectStringParams.Text.Trim <> "" Then
            myConnectionString &= ";" & txtOtherConnectStringParams.Text
        End If

        Return myConnectionString
    End Function

    ''' <summary>
    ''' An Excel table is a sheet, written "[Name$]". A bare name typed in the table box is
    ''' wrapped that way ("Sheet1" becomes "[Sheet1$]"); a name already in brackets is kept.
    ''' </summary>
    Private Sub ValidateExcelTableName()
        Dim tbl As String = txtTableName.Text
        If tbl Is Nothing Then Exit Sub
        tbl = tbl.Trim
        If tbl = "" Then Exit Sub
        If tbl.StartsWith("[") And tbl.EndsWith("]") Then Exit Sub
        If Not tbl.EndsWith("$") Then tbl = tbl & "$"
        txtTableName.Text = "[" & tbl & "]"
    End Sub

    ''' <summary>
    ''' Without automap the grid's Tag values must not change the output's code: each column
    ''' takes back the Code of the same-named column (ignoring case) in the layout the object had
    ''' when it was selected. New columns keep their code.
    ''' </summary>
    Private Sub SyncCodeWithOriginalFileStructure(ByVal fs As CRFileStructure)
        If m_OrigFs Is Nothing Or fs Is Nothing Then Exit Sub
        For Each fOrig As FileStructure In m_OrigFs
            For Each fNew As FileStructure In fs
                If fOrig.AliasColumnName IsNot Nothing AndAlso fNew.AliasColumnName IsNot Nothing AndAlso _
                    fOrig.AliasColumnName.ToUpper = fNew.AliasColumnName.ToUpper Then
                    fNew.Code = fOrig.Code
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' "[Sheet1$]" becomes "Sheet1" for the CREATE TABLE statement; other names come back
    ''' unchanged. The same rule as DMLSql.StripExcelFormatting.
    ''' </summary>
    Private Function StripExcelFormatting(ByVal tblName As String) As String
        If tblName Is Nothing Then Return tblName
        If tblName.Length > 2 AndAlso tblName.Substring(0, 1) = "[" AndAlso tblName.Substring(tblName.Length - 2) = "$]" Then
            Return tblName.Replace("[", " ").Replace("]", " ").Replace("$", " ").Trim(" "c)
        End If
        Return tblName
    End Function

End Class
End Namespace
