' Holds the save step and event handlers for a wizard form that edits the settings of a Netezza
' bulk-load object. The finish page's close copies every control value into `obj`. Browse buttons
' open modal pickers and write the chosen name or path back into their text boxes. The pre- and
' post-load SQL editors get syntax highlighting and a shared project resolver, and link labels
' open a separate SQL editing dialog. The Validating handlers keep most numeric text boxes
' parseable before `SaveObject` converts them with `CInt`.
#Region "Imports"

Imports System.Windows.Forms
Imports System.IO
Imports XDoc.AldaZo
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom
#End Region

Partial Public Class NetezzaBulkWizard
    Inherits System.Windows.Forms.Form


#Region "Class Level Variables and Constants"
    Public Enum NetezzaWizardTypes
        ETL
        StandAlone
    End Enum

    ' Number Error String

#End Region

#Region "Controls"
#End Region

    ''' <summary>
    ''' Copies each control onto `obj` field by field and does nothing when `obj` is Nothing. Combo
    ''' boxes are stored by `SelectedIndex`, not by text, so their item order must match the values
    ''' the object expects. `CInt` raises an exception on non-numeric text, and the Validating
    ''' handlers below guard most of these fields. `IsNumeric` also accepts "2.5", which `CInt`
    ''' rounds to 2.
    ''' </summary>
    Private Function SaveObject() As Boolean
        If Not obj Is Nothing Then
            obj.OleDbDriverName = cboDSNList.Text
            obj.Server = txtServer.Text
            obj.Port = CInt(txtPort.Text)
            obj.Database = txtCatalog.Text
            obj.OtherConnectStringParams = txtOtherConnectStringParams.Text

            obj.CommandTimeout = CInt(txtCommandTimeout.Text)
            obj.Username = txtUserName.Text
            obj.Password = txtPassword.Text
            obj.Tablename = txtTableName.Text

            obj.NZLoadPath = txtNZLoadPath.Text
            obj.ControlFileName = txtControlFileName.Text
            obj.LoadType = cboLoadType.SelectedIndex
            obj.OutputDirectory = txtOutputDirectory.Text
            obj.LogFile = txtLogFile.Text
            obj.BadFile = txtBadFile.Text
            obj.MaxErrors = CInt(txtMaxErrors.Text)
            obj.LoadFilename = txtLoadFileName.Text
            obj.FieldDelimiter = txtFieldDelimiter.Text
            obj.DecimalDelimiter = txtDecimalDelimiter.Text
            obj.DateStyle = cboDateStyle.SelectedIndex
            obj.DateDelimiter = txtDateDelimiter.Text
            obj.DateTimeFormat = txtDateTimeFormat.Text
            obj.TimeStyle = cboTimeStyles.SelectedIndex
            obj.TimeDelimiter = txtTimeDelimiter.Text
            obj.QuotedValue = cboQuotedValue.SelectedIndex
            obj.RequireQuotes = chkRequireQuotes.Checked
            obj.Encoding = cboEncoding.SelectedIndex
            obj.BoolStyle = cboBoolStyle.SelectedIndex
            obj.CRInString = chkCRInString.Checked
            obj.CtrlCharacters = chkCtrlCharacters.Checked
            obj.IgnoreZeroByte = chkIgnoreZeroByte.Checked
            obj.TruncString = chkTruncString.Checked
            obj.UseEscapeChar = chkUseEscapeChar.Checked
            obj.FillRecord = chkFillRecord.Checked
            obj.MaxRows = CInt(txtMaxRows.Text)
            obj.SkipRows = CInt(txtSkipRows.Text)
            obj.NullValue = txtNullValue.Text
            ' Y2Base is checked as numeric on entry but is stored as text.
            obj.Y2Base = txtY2Base.Text
            obj.SocketBufferSize = CInt(txtSocketBufferSize.Text)
            ' The two SQL editors' texts become the statements run before and after the load.
            obj.PreDML = txtSQLPre.Text
            obj.PostDML = txtSQLPost.Text

        End If

    End Function

#Region "SQL parsing controls"

    ''' <summary>
    ''' Must run before `ConfigureSyntaxEditorForSQL`, because that method assigns
    ''' `dotNetProjectResolver` to both editors and only this call creates it.
    ''' </summary>
    Public Sub InitializeIntellisense()
        ConfigureDotNetProjectResolver()
    End Sub

    Public Sub ConfigureSyntaxEditorForSQL()

        Try
            ' Set File name for InteliSense cache
            ' ALLOWS THE USE OF CODE COMPLETION
            Dim currentFolderName As String = AppDomain.CurrentDomain.BaseDirectory
            ' Appends a trailing backslash so file names can be concatenated, for example "C:\App"
            ' becomes "C:\App\SQLDMLParserCache.txt".
            If Not currentFolderName.Chars(currentFolderName.Length - 1) = "\" Then
                currentFolderName = currentFolderName & "\"
            End If

            ' Both editors are given the same cache file name.
            txtSQLPre.Document.Filename = currentFolderName & "SQLDMLParserCache.txt"
            txtSQLPost.Document.Filename = currentFolderName & "SQLDMLParserCache.txt"

            ' Load the language from XML
            txtSQLPre.Document.LoadLanguageFromXml(currentFolderName & "tSQLLanguagePrePostDML.xml", 0)
            ' The second argument of `LoadLanguageFromXml` is passed as 0 for both editors.
            txtSQLPost.Document.LoadLanguageFromXml(currentFolderName & "tSQLLanguagePrePostDML.xml", 0)

            ' This ensures that all documents use only one project resolver
            txtSQLPre.Document.LanguageData = dotNetProjectResolver
            ' `Reparse` is called after the resolver is set, so the document is parsed with the
            ' resolver attached.
            txtSQLPre.Document.Reparse()
            txtSQLPost.Document.LanguageData = dotNetProjectResolver
            txtSQLPost.Document.Reparse()

        Catch ex As Exception
            ' Any setup failure is shown to the user and swallowed, so the form still opens with
            ' unconfigured editors.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

    ' Configure the project resolver to use a cache that is guaranteed to be writable.
    Private Sub ConfigureDotNetProjectResolver()


        Try
            Dim cachePath As String
            ' Set cache path for InteliSense to the Cache directory
            Dim currentFolderName As String = AppDomain.CurrentDomain.BaseDirectory
            ' Uses the same trailing-backslash rule as `ConfigureSyntaxEditorForSQL`, so the cache
            ' folder resolves to "<base>\Cache\".
            If Not currentFolderName.Chars(currentFolderName.Length - 1) = "\" Then
                currentFolderName = currentFolderName & "\"
            End If

            cachePath = currentFolderName & "Cache\"

            If Not Directory.Exists(cachePath) Then
                Try
                    ' A failure to create the folder is ignored, and `CachePath` below is still
                    ' set to the Cache path.
                    Directory.CreateDirectory(cachePath)
                Catch
                    ' OK, just default to the current path
                End Try
            End If
            ' Create the project resolver instance.
            If dotNetProjectResolver Is Nothing Then
                ' The resolver is created once and reused on later calls; only its cache path is
                ' reassigned each time.
                dotNetProjectResolver = New DotNetProjectResolver
            End If

            ' Update project resolver's cache path
            dotNetProjectResolver.CachePath = cachePath

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

#End Region

    ' Expand SQL statement
    Private Sub llExpandPreSQL_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llExpandPreSQL.LinkClicked
        ' The editor's text is replaced only by what `ExpandSQL` returns, which is the unchanged
        ' input when the dialog is cancelled or fails.
        txtSQLPre.Text = ExpandSQL(txtSQLPre.Text)
    End Sub

    ' Expand SQL statement
    Private Sub llExpandPostSQL_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llExpandPostSQL.LinkClicked
        txtSQLPost.Text = ExpandSQL(txtSQLPost.Text)
    End Sub

    ''' <summary>
    ''' Opens a modal `DMLSql` dialog seeded with the given SQL and returns the edited SQL only when
    ''' the dialog's `Status` is True. Otherwise, and on any exception, it returns the input
    ''' unchanged. The dialog's setup calls run in the same order required here: resolver first,
    ''' then editor configuration.
    ''' </summary>
    Private Function ExpandSQL(ByVal SQL As String) As String
        Dim sqlOutput As String
        Dim EditSQL As DMLSql = Nothing


        sqlOutput = SQL

        Try
            ' sqlOutput starts as the incoming SQL. If DMLSql throws here, that SQL is
            ' returned and the caller's editor text is kept.
            EditSQL = New DMLSql(SQL)

            sqlOutput = SQL

            EditSQL.InitializeIntellisense()
            EditSQL.ConfigureSyntaxEditorForSQL()

            ' Display the form
            EditSQL.ShowDialog()

            If EditSQL.Status Then
                sqlOutput = EditSQL.SQL
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            ' Disposes the dialog whether or not it succeeded. `sqlOutput` was already copied from
            ' it, so the return value does not depend on the disposed form.
            If EditSQL IsNot Nothing Then EditSQL.Dispose()
            EditSQL = Nothing
        End Try

        Return sqlOutput

    End Function

    ''' <summary>
    ''' Saving happens only when the wizard is closed forward from its finish page. Other ways of
    ''' closing leave `obj` untouched, and the Boolean result of `SaveObject` is ignored.
    ''' </summary>
    Private Sub wpFinishPage_CloseFromNext(ByVal sender As Object, ByVal e As VIS.Gui.Wizard.PageEventArgs) Handles wpFinishPage.CloseFromNext
        SaveObject()
        Return
    End Sub

    Private Sub btnDSNList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDSNList.Click
        Dim ConnectionName As String
        ' Pop up a data source browser and fill cboDSNList with the information if available
        Dim DSN As SelectDataSource = Nothing

        ' The enum member's name, "OLEDB", is passed as the connection type filter for the data
        ' source picker.
        ConnectionName = CRObjectIcon.DataTypes.OLEDB.ToString

        Try
            ' "ALL", `MyConnection` and `ServerWaitTime` are passed straight through to the
            ' picker.
            DSN = New SelectDataSource(ConnectionName, "ALL", MyConnection, ServerWaitTime)

            ' Display the form
            DSN.ShowDialog()

            ' The combo text changes only when the picker reports a selection. Cancelling leaves
            ' the current driver name in place.
            If DSN.ReturnValue Then
                cboDSNList.Text = DSN.DataSourceName
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            If Not DSN Is Nothing Then
                DSN.Dispose()
                DSN = Nothing
            End If
        End Try

    End Sub

    Private Sub btnGetTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Get Table Names
    End Sub

    Private Sub btnGetNZLoadPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetNZLoadPath.Click
        ' Each browse button passes the current text in so it survives a cancelled or failed
        ' dialog.
        txtNZLoadPath.Text = GetServerFilePath(txtNZLoadPath.Text)
    End Sub

    Private Sub btnGetControlFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetControlFile.Click
        txtControlFileName.Text = GetServerFilePath(txtControlFileName.Text)
    End Sub
    Private Sub btnGetLoggingFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetLoggingFolder.Click
        ' The logging folder uses the folder-only picker, while the other three browse buttons
        ' pick files.
        txtOutputDirectory.Text = GetServerPath(txtOutputDirectory.Text)
    End Sub
    Private Sub btnGetLoadFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetLoadFilePath.Click
        txtLoadFileName.Text = GetServerFilePath(txtLoadFileName.Text)
    End Sub
    ''' <summary>
    ''' Returns the current value unless the picker yields a path. A Nothing value becomes "". The
    ''' literal "CANCEL" in `SelectedPath` marks a cancelled dialog, so for example "C:\in.csv" plus
    ''' Cancel returns "C:\in.csv". If the dialog throws, the error is shown and the prior value is
    ''' returned.
    ''' </summary>
    Private Function GetServerFilePath(ByVal value As String) As String
        Dim RetVal As String
        Dim getPath As ServerFileSelect = Nothing
        RetVal = ""
        Try
            If value IsNot Nothing Then
                RetVal = value
            Else
                RetVal = ""
            End If

            getPath = New ServerFileSelect(MyConnection)

            ' Display the form
            getPath.ShowDialog()

            If getPath.SelectedPath <> "CANCEL" Then
                RetVal = getPath.SelectedPath
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            If getPath IsNot Nothing Then getPath.Dispose()
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Works like `GetServerFilePath` but uses `ServerFileDialog` with files hidden, so only
    ''' folders can be chosen. The same "CANCEL" sentinel keeps the prior value.
    ''' </summary>
    Private Function GetServerPath(ByVal value As String) As String

        Dim RetVal As String
        Dim getPath As ServerFileDialog = Nothing

        RetVal = ""

        Try
            If value IsNot Nothing Then
                RetVal = value
            Else
                RetVal = ""
            End If

            getPath = New ServerFileDialog(MyConnection)

            ' Hiding files is what makes this a folder picker. The header texts only label the
            ' dialog.
            getPath.ShowFiles = False
            getPath.HeaderText = "Select folder"
            getPath.HeaderDesc = "Select the folder in the tree below"

            ' Display the form
            getPath.ShowDialog()

            If getPath.SelectedPath <> "CANCEL" Then
                RetVal = getPath.SelectedPath
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            If getPath IsNot Nothing Then getPath.Dispose()
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Fills in log and bad file names only when they are blank, so user-entered names are never
    ''' overwritten. For example, a table name of " Orders " gives "Orders.log" and "Orders.bad".
    ''' </summary>
    Private Sub txtTableName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTableName.LostFocus
        'Set Required Text
        If txtLogFile.Text.Trim = "" Then txtLogFile.Text = txtTableName.Text.Trim & ".log"
        If txtBadFile.Text.Trim = "" Then txtBadFile.Text = txtTableName.Text.Trim & ".bad"

    End Sub

    ''' <summary>
    ''' Setting `e.Cancel` keeps focus in the box until its text passes `IsNumeric`, which stops
    ''' `CInt` in `SaveObject` from failing on this field.
    ''' </summary>
    Private Sub txtCommandTimeout_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCommandTimeout.Validating
        If Not IsNumeric(txtCommandTimeout.Text) Then
            MsgBox(NUMBER_ERROR_STRING, MsgBoxStyle.Exclamation, "Error")
            e.Cancel = True
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same numeric guard for the maximum error count.
    ''' </summary>
    Private Sub txtMaxErrors_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMaxErrors.Validating
        If Not IsNumeric(txtMaxErrors.Text) Then
            MsgBox(NUMBER_ERROR_STRING, MsgBoxStyle.Exclamation, "Error")
            e.Cancel = True
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same numeric guard for the maximum row count.
    ''' </summary>
    Private Sub txtMaxRows_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMaxRows.Validating
        If Not IsNumeric(txtMaxRows.Text) Then
            MsgBox(NUMBER_ERROR_STRING, MsgBoxStyle.Exclamation, "Error")
            e.Cancel = True
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same numeric guard for the number of rows to skip.
    ''' </summary>
    Private Sub txtSkipRows_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSkipRows.Validating
        If Not IsNumeric(txtSkipRows.Text) Then
            MsgBox(NUMBER_ERROR_STRING, MsgBoxStyle.Exclamation, "Error")
            e.Cancel = True
        Else
        End If
    End Sub

    ''' <summary>
    ''' Y2Base gets the numeric check even though `SaveObject` keeps it as text.
    ''' </summary>
    Private Sub txtY2Base_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtY2Base.Validating
        If Not IsNumeric(txtY2Base.Text) Then
            MsgBox(NUMBER_ERROR_STRING, MsgBoxStyle.Exclamation, "Error")
            e.Cancel = True
        Else
        End If
    End Sub

    ''' <summary>
    ''' Same numeric guard for the socket buffer size, which `SaveObject` converts with `CInt`.
    ''' </summary>
    Private Sub txtSocketBufferSize_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSocketBufferSize.Validating
        If Not IsNumeric(txtSocketBufferSize.Text) Then
            MsgBox(NUMBER_ERROR_STRING, MsgBoxStyle.Exclamation, "Error")
            e.Cancel = True
        Else
        End If
    End Sub


End Class
