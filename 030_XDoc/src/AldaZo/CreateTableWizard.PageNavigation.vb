' Builds provider-specific connection strings from the database page's text boxes and steers the
' page flow of the table-creation wizard. The three connect-string functions read the same server,
' user, password, catalog and extra-parameter fields and differ only in key names. The page-close
' handlers check the runtime type of m_SelectedObject. For text, ORCL, PerfBook and Hash objects
' they move WhichOutput, FieldMapping and Options straight to one another in both directions, and
' for MSSQL objects they may add Integrated Security to the extra parameters. The many small focus
' and click handlers each call ddFavs.SwitchStatus when ddFavs is taller than 50 pixels.
Imports System.Data.OleDb
Imports ActiproSoftware.SyntaxEditor

Imports XDoc.CRFs
Imports XDoc.PelreTo
Imports XDoc.LanraTor
Imports XDoc.CRText
Imports XDoc.CRWizard
Namespace AldaZo
Partial Public Class CreateTableWizard
    Inherits System.Windows.Forms.Form

    Enum StatusTypes
        FinishedUpdate
        FinishedNoUpdate
        Cancelled
    End Enum

    ''' <summary>
    ''' The server key is always written first, and each later part is added only when its box holds
    ''' something other than whitespace. For example, server "db1", user "sa", blank password and
    ''' catalog, and no extras give "Data Source=db1;User ID=sa". Values are appended untrimmed,
    ''' because the Trim only serves the emptiness test.
    ''' </summary>
    Function BuildMySQLConnectString() As String
        Dim myConnectionString As String
        myConnectionString = ""
        Dim OtherConnect As String
        OtherConnect = ""

        myConnectionString &= "Data Source=" & txtServer.Text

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
            OtherConnect = txtOtherConnectStringParams.Text

            ' The extra parameters are added verbatim after a single separator, so text that
            ' already starts with ";" yields ";;" in the result.
            myConnectionString &= ";" & OtherConnect
        End If

        Return myConnectionString

    End Function

    ''' <summary>
    ''' Follows the same steps as BuildMySQLConnectString but uses the keys Server= and Database= in
    ''' place of Data Source= and Initial Catalog=.
    ''' </summary>
    Function BuildPostgreSQLConnectString() As String
        Dim myConnectionString As String
        myConnectionString = ""
        Dim OtherConnect As String
        OtherConnect = ""

        myConnectionString &= "Server=" & txtServer.Text

        If Not txtUserName.Text Is Nothing AndAlso txtUserName.Text.Trim <> "" Then
            myConnectionString &= ";User ID=" & txtUserName.Text
        End If


        If Not txtPassword.Text Is Nothing AndAlso txtPassword.Text.Trim <> "" Then
            myConnectionString &= ";Password=" & txtPassword.Text
        End If

        If Not txtCatalog.Text Is Nothing AndAlso txtCatalog.Text.Trim <> "" Then
            myConnectionString &= ";Database=" & txtCatalog.Text
        End If

        If Not txtOtherConnectStringParams.Text Is Nothing AndAlso txtOtherConnectStringParams.Text.Trim <> "" Then
            OtherConnect = txtOtherConnectStringParams.Text

            myConnectionString &= ";" & OtherConnect
        End If

        Return myConnectionString

    End Function

    ''' <summary>
    ''' Produces the same key names and order as BuildMySQLConnectString, so both give identical
    ''' strings for identical input.
    ''' </summary>
    Function BuildODPNETConnectString() As String
        Dim myConnectionString As String
        myConnectionString = ""
        Dim OtherConnect As String
        OtherConnect = ""

        myConnectionString &= "Data Source=" & txtServer.Text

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
            OtherConnect = txtOtherConnectStringParams.Text

            myConnectionString &= ";" & OtherConnect
        End If

        Return myConnectionString

    End Function
    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcel.Click
		' Replaces whatever the box held. The doubled quotes write literal quotes around Excel
		' 8.0;HDR=YES, so the inner semicolon stays inside the Extended Properties value instead
		' of splitting the connection string.
		txtOtherConnectStringParams.Text = "Extended Properties=""Excel 8.0;HDR=YES"""
    End Sub

    ''' <summary>
    ''' Hands the grid's current file structure to a ColumnOrder dialog and writes the result back
    ''' only when the dialog reports Status True. Cancelling leaves the grid untouched.
    ''' </summary>
    Private Sub btnColumnOrdering_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColumnOrdering.Click
        Dim DistCO As ColumnOrder
		Dim fs As CRFs.CRStructure.CRFileStructure

		Try
			fs = m_FsGrid.FileStructure

			If fs Is Nothing = False Then
				DistCO = New ColumnOrder(fs)
				DistCO.ShowDialog()
				If DistCO.Status = True Then
					m_FsGrid.FileStructure = DistCO.ReturnFileStructure
				End If
			End If

		Catch ex As Exception
			MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error")
		Finally
			' The dialog is disposed whether or not an exception occurred. DistCO is still Nothing
			' if the failure happened before the dialog was created, which is why it is checked
			' first.
			If Not DistCO Is Nothing Then
				DistCO.Dispose()
				DistCO = Nothing
			End If

		End Try

	End Sub

    Private Sub CreateTableWizard_Closing(ByVal sender As Object,
                   ByVal e As System.ComponentModel.CancelEventArgs) _
               Handles Me.Closing
        ' The flag is one-shot: it blocks a single close attempt and is then cleared, so the next
        ' close goes through unless something sets it again.
        If m_CancelClose Then
            m_CancelClose = False
            e.Cancel = True
        End If
    End Sub

    Private Sub chkOverwrite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOverwrite.CheckedChanged

        ' Automap is only available while overwrite is on. Unchecking overwrite also clears
        ' automap so no hidden checked state carries over.
        If chkOverwrite.Checked Then
            chkAutomap.Enabled = True
        Else
            chkAutomap.Enabled = False
            chkAutomap.Checked = False
        End If

    End Sub

    Private Sub chkRunEveryJobRun_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRunEveryJobRun.CheckedChanged

        ' Dropping the table is tied to running on every job run in the same way: disabling the
        ' parent clears the child.
        If chkRunEveryJobRun.Checked Then
            chkDropTable.Enabled = True
        Else
            chkDropTable.Enabled = False
            chkDropTable.Checked = False
        End If

    End Sub

    Private Sub WhichOutput_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles WhichOutput.CloseFromNext
        Try

            ' For these four object types the wizard goes straight to FieldMapping.
            ' FieldMapping_CloseFromBack, FieldMapping_CloseFromNext and Options_CloseFromBack
            ' test the same four types, so the lists must be changed together or forward and back
            ' navigation will diverge.
            If TypeOf m_SelectedObject Is TextCRObjectIcon Or TypeOf m_SelectedObject Is ORCLCRObjectIcon Or TypeOf m_SelectedObject Is PerfBookCRObjectIcon Or TypeOf m_SelectedObject Is HashCRObjectIcon Then
                e.Page = FieldMapping

            End If

            If TypeOf m_SelectedObject Is PROVCRObjectIcon Then
                lblPROVMessage.Visible = True
            ElseIf TypeOf m_SelectedObject Is ODPNETCRObjectIcon Then
                lblPROVMessage.Visible = True
            Else
                lblPROVMessage.Visible = False
            End If

            If TypeOf m_SelectedObject Is MSSQLCRObjectIcon Or TypeOf m_SelectedObject Is MSSQLBULKCRObjectIcon Then
                ' The search is case-insensitive because both sides are upper case, so an existing
                ' "integrated security=..." suppresses the question.
                If InStr(txtOtherConnectStringParams.Text.ToUpper, "INTEGRATED SECURITY") = 0 Then
                    If MsgBox("Do you use Integrated Security?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Question") = vbYes Then
                        ' A separator is added only when text is already present. For example,
                        ' "Timeout=30" becomes "Timeout=30;Integrated Security=SSPI", while an
                        ' empty box becomes just "Integrated Security=SSPI".
                        If txtOtherConnectStringParams.Text.Trim <> "" Then
                            txtOtherConnectStringParams.Text = txtOtherConnectStringParams.Text & ";Integrated Security=SSPI"
                        Else
                            txtOtherConnectStringParams.Text = "Integrated Security=SSPI"
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any failure while checking types or prompting leaves the provider message hidden.
            lblPROVMessage.Visible = False
        End Try

    End Sub

    Private Sub FieldMapping_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles FieldMapping.CloseFromBack
        If TypeOf m_SelectedObject Is TextCRObjectIcon Or TypeOf m_SelectedObject Is ORCLCRObjectIcon Or TypeOf m_SelectedObject Is PerfBookCRObjectIcon Or TypeOf m_SelectedObject Is HashCRObjectIcon Then

            ' Mirrors the forward jump in WhichOutput_CloseFromNext, so Back from FieldMapping
            ' returns to WhichOutput for the same object types.
            e.Page = WhichOutput

        End If

    End Sub

    Private Sub FieldMapping_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles FieldMapping.CloseFromNext
        If TypeOf m_SelectedObject Is TextCRObjectIcon Or TypeOf m_SelectedObject Is ORCLCRObjectIcon Or TypeOf m_SelectedObject Is PerfBookCRObjectIcon Or TypeOf m_SelectedObject Is HashCRObjectIcon Then

            ' For these types Next from FieldMapping goes directly to Options.
            e.Page = Options

        End If

    End Sub

    Private Sub Options_CloseFromBack(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles Options.CloseFromBack
        If TypeOf m_SelectedObject Is TextCRObjectIcon Or TypeOf m_SelectedObject Is ORCLCRObjectIcon Or TypeOf m_SelectedObject Is PerfBookCRObjectIcon Or TypeOf m_SelectedObject Is HashCRObjectIcon Then

            ' Completes the round trip: Back from Options lands on FieldMapping for the same four
            ' types.
            e.Page = FieldMapping

        End If


    End Sub

    Private Sub btnSelectFilename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFilename.Click
        Dim myServerFileSelect As ServerFileSelect
        Try
            myServerFileSelect = New ServerFileSelect(xDoc.ConnectionPointer)
            myServerFileSelect.ShowDialog()

            ' ServerFileSelect reports a cancelled dialog through the literal "CANCEL" in
            ' SelectedPath. Only a real selection overwrites txtServer.
            If myServerFileSelect.SelectedPath <> "CANCEL" Then
                txtServer.Text = myServerFileSelect.SelectedPath


            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error")
        Finally
            If Not myServerFileSelect Is Nothing Then
                myServerFileSelect.Dispose()
            End If
            myServerFileSelect = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Assigning DBInfo to e.Page keeps the user on the database page when a visible required
    ''' choice is blank. Hidden combo boxes are not checked.
    ''' </summary>
    Private Sub DBInfo_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles DBInfo.CloseFromNext
        Try
            If cboDSNList.Visible = True AndAlso cboDSNList.Text.Trim = "" Then
                ' The prompt reuses the label's own text with any colons removed, so it stays in
                ' step with the label.
                MsgBox(lblSelectDataSource.Text.Replace(":", ""), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Error")
                e.Page = DBInfo
                Exit Sub
            End If

            If cboDBType.Visible = True AndAlso cboDBType.Text.Trim = "" Then
                MsgBox("Please select a database type", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Error")
                e.Page = DBInfo
                Exit Sub
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub DBInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DBInfo.Click
        ' Every handler from here to the end repeats this test: clicking a label or focusing a
        ' field on the page calls SwitchStatus on ddFavs only while its Height is above 50.
        If ddFavs.Height > 50 Then
            ddFavs.SwitchStatus()
        End If
    End Sub

    Private Sub cboDSNList_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDSNList.GotFocus
        If ddFavs.Height > 50 Then
            ddFavs.SwitchStatus()
        End If
    End Sub

    Private Sub txtServer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServer.GotFocus
        If ddFavs.Height > 50 Then
            ddFavs.SwitchStatus()
        End If
    End Sub

    Private Sub txtUserName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUserName.GotFocus
        If ddFavs.Height > 50 Then
            ddFavs.SwitchStatus()
        End If

    End Sub

    Private Sub txtPassword_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.GotFocus
        If ddFavs.Height > 50 Then
            ddFavs.SwitchStatus()
        End If
    End Sub

    Private Sub txtOtherConnectStringParams_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOtherConnectStringParams.GotFocus
        If ddFavs.Height > 50 Then
            ddFavs.SwitchStatus()
        End If

    End Sub

    Private Sub txtCatalog_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCatalog.GotFocus
        If ddFavs.Height > 50 Then
            ddFavs.SwitchStatus()
        End If
    End Sub


    Private Sub lblServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblServer.Click

        If ddFavs.Height > 50 Then

            ddFavs.SwitchStatus()

        End If

    End Sub

    Private Sub lblSelectDataSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSelectDataSource.Click

        If ddFavs.Height > 50 Then

            ddFavs.SwitchStatus()

        End If



    End Sub

    Private Sub lblCatalog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCatalog.Click

        If ddFavs.Height > 50 Then

            ddFavs.SwitchStatus()

        End If


    End Sub

    Private Sub lblPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPassword.Click

        If ddFavs.Height > 50 Then

            ddFavs.SwitchStatus()

        End If



    End Sub

    Private Sub lblUserName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUserName.Click

        If ddFavs.Height > 50 Then

            ddFavs.SwitchStatus()

        End If


    End Sub

    Private Sub lblDBType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDBType.Click

        If ddFavs.Height > 50 Then

            ddFavs.SwitchStatus()

        End If


    End Sub
	Private Sub cboDBType_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDBType.GotFocus
		If ddFavs.Height > 50 Then

			ddFavs.SwitchStatus()

		End If


	End Sub
	Private Sub lblPROVMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPROVMessage.Click

		If ddFavs.Height > 50 Then

			ddFavs.SwitchStatus()

		End If



	End Sub
End Class
End Namespace
