Imports Infragistics.Win.UltraWinGrid
Imports XDoc.AldaZo

' One property editor of each family, by the form it opens, as the designer's property grid
' calls it: the form shows the property's value and the user's choice comes back.
Public Class EditorFamilyTests

    <Fact>
    Public Sub DateFormatBuilderReturnsPickedFormat()
        Dim icon As New PGDBCRObjectIcon With {.DateTimeFormat = "dd/MM/yy"}
        Dim shown As String = Nothing
        EditOnForm(Of DateFormatBuilder)(icon, "DateTimeFormat", Sub(f)
                                                                     shown = Find(Of TextBox)(f, "txtSelectedFormat").Text
                                                                     Find(Of ListBox)(f, "l").SelectedItem = "yyyy-MM-dd"
                                                                 End Sub)
        Assert.Equal("dd/MM/yy", shown)
        Assert.Equal("yyyy-MM-dd", icon.DateTimeFormat)
    End Sub

    <Fact>
    Public Sub DateCompareBuilderKeepsTimeWhenNotStripped()
        Using f As New DateCompareBuilder
            f.Show()
            Find(Of CheckBox)(f, "chkTime").Checked = False
            Find(Of Button)(f, "btnOK").PerformClick()
            Assert.Equal("Now.AddDays(1)", f.DateCalc)
        End Using
    End Sub

    <Fact>
    Public Sub TextEditorWindowEditsFtpFiles()
        Dim icon As New FTPCRObjectIcon With {.Files = "orders.csv"}
        Dim shown As String = Nothing
        EditOnForm(Of XDoc.TextEditorWindow)(icon, "Files", Sub(f)
                                                                shown = f.Text & ": " & f.EditorText
                                                                Find(Of TextBox)(f, "cw").Text = "orders.csv" & vbCrLf & "items.csv"
                                                            End Sub)
        Assert.Equal("Files: orders.csv", shown)
        Assert.Equal("orders.csv" & vbCrLf & "items.csv", icon.Files)
    End Sub

    <Fact>
    Public Sub FtpWizardStoresPerfBookFtpSettings()
        Dim icon As New PerfBookCRObjectIcon With {.DataFilePath = "/data/book.xml"}
        Dim shown As String = Nothing
        Dim result As Object = EditOnForm(Of GenericFTPWizard)(icon, "FTPWizard", Sub(f)
                                                                                      shown = Find(Of TextBox)(f, "txtFileToFTP").Text
                                                                                      Find(Of CheckBox)(f, "chkDoFTP").Checked = True
                                                                                      Find(Of TextBox)(f, "txtFTPServer").Text = "127.0.0.1"
                                                                                      Find(Of TextBox)(f, "txtFTPUsername").Text = "ftpuser"
                                                                                  End Sub)
        Assert.Equal("/data/book.xml", shown)
        Assert.Equal("FTP Wizard...", result)
        Assert.True(icon.FTPObject.DoFTP)
        Assert.Equal("127.0.0.1", icon.FTPObject.FTPServer)
        Assert.Equal("ftpuser", icon.FTPObject.FTPUsername)
    End Sub

    <Fact>
    Public Sub MailDialogStoresJobCompletionMail()
        Dim icon As New BATCHJobCRObjectIcon With {.NotifyOnCompletionInternal = New visMailObject With {.m_To = "ops@example.com"}}
        Dim shown As String = Nothing
        Dim result As Object = EditOnForm(Of visMailDialog)(icon, "NotifyOnCompletion", Sub(f)
                                                                                            shown = Find(Of TextBox)(f, "txtTo").Text
                                                                                            Find(Of TextBox)(f, "txtTo").Text = "night@example.com"
                                                                                            Find(Of TextBox)(f, "txtRe").Text = "Job done"
                                                                                        End Sub)
        Assert.Equal("ops@example.com", shown)
        Assert.Equal("Email...", result)
        Assert.Equal("night@example.com", icon.NotifyOnCompletionInternal.m_To)
        Assert.Equal("Job done", icon.NotifyOnCompletionInternal.m_Re)
    End Sub

    <Fact>
    Public Sub DatabaseTypeListReturnsPickedType()
        Dim icon As New DBSwitchCRObjectIcon With {.DatabaseType = "ODBC"}
        Dim shown As String = Nothing
        EditOnForm(Of SelectDBSwitchType)(icon, "DatabaseType", Sub(f)
                                                                    Dim list As ListView = Find(Of ListView)(f, "lvSelectObject")
                                                                    shown = CStr(list.SelectedItems(0).Tag)
                                                                    list.Items(0).Selected = False
                                                                    list.Items(2).Selected = True
                                                                End Sub)
        Assert.Equal("ODBC", shown)
        Assert.Equal("MSSQL", icon.DatabaseType)
    End Sub

    <Fact>
    Public Sub ConnectionFormBuildsSwitchConnectString()
        Dim icon As New DBSwitchCRObjectIcon With {.DatabaseType = "ODBC", .DataProvider = "crtest"}
        Dim shown As String = Nothing
        EditOnForm(Of DatabaseConnectionForm)(icon, "ConnectString", Sub(f)
                                                                         shown = Find(Of TextBox)(f, "txtDataProvider").Text
                                                                         Find(Of TextBox)(f, "txtDataProvider").Text = "orders"
                                                                         Find(Of TextBox)(f, "txtUserName").Text = "postgres"
                                                                         Find(Of TextBox)(f, "txtPassword").Text = "secret"
                                                                     End Sub)
        Assert.Equal("crtest", shown)
        Assert.Equal("postgres", icon.SignOn)
        Assert.Equal("DSN=orders;uid=postgres;pwd=secret", icon.ConnectString)
    End Sub

    <Fact>
    Public Sub AttachmentsFormDropsRemovedFile()
        Dim files As New MailFileCollection
        files.Add(New MailFiles("/out/a.csv"))
        files.Add(New MailFiles("/out/b.csv"))
        Dim icon As New MailCRObjectIcon With {.FileAttachments = files}
        EditOnForm(Of MailAttachmentsForm)(icon, "FileAttachments", Sub(f)
                                                                        Find(Of ListBox)(f, "lstFiles").SelectedIndex = 0
                                                                        Find(Of Button)(f, "btnRemove").PerformClick()
                                                                    End Sub)
        Assert.Equal({"/out/b.csv"}, icon.FileAttachments.Cast(Of MailFiles).Select(Function(m) m.Filename).ToArray())
    End Sub

    <Fact>
    Public Sub CodeWindowStoresPreJoinCode()
        Dim join As JoinCRObjectIcon = AddIcon(NewDocument(Nothing), "XFORM", 20)
        join.InternalPreJoinCode = "Return ReturnStatusTypes.Success"
        Dim shown As String = Nothing
        Dim result As Object = EditOnForm(Of CRJoin.CRJoiner.CodeWindow)(join, "PreJoinCode", Sub(f)
                                                                                                 shown = f.CodeText
                                                                                                 Find(Of Control)(f, "editor").Text = "le.LogMessage(""start"")"
                                                                                             End Sub)
        Assert.Equal("Return ReturnStatusTypes.Success", shown)
        Assert.Equal("Code...", result)
        Assert.Equal("le.LogMessage(""start"")", join.InternalPreJoinCode)
    End Sub

    <Fact>
    Public Sub GlobalVariablesStoresJobGlobals()
        Dim doc As XDocument = NewDocument(Nothing)
        doc.GlobalVarCode = "Dim Total As Integer"
        Dim shown As String = Nothing
        EditOnForm(Of GlobalVariables)(doc, "GlobalJobCode", Sub(f)
                                                                 shown = f.VariablesCode
                                                                 Find(Of Control)(f, "editorVariables").Text = "Dim Total As Decimal"
                                                                 Find(Of Control)(f, "editorNew").Text = "Total = 0"
                                                             End Sub, okButton:="btnOk")
        Assert.Equal("Dim Total As Integer", shown)
        Assert.Equal("Dim Total As Decimal", doc.GlobalVarCode)
        Assert.Equal("Total = 0", doc.GlobalNewCode)
    End Sub

    <Fact>
    Public Sub ExcludesWizardStoresTypedExclude()
        Dim icon As New DataBeaconCRObjectIcon
        Dim result As Object = EditOnForm(Of DataBeaconExcludesWizard)(icon, "Excludes", Sub(f)
                                                                                             Dim grid As UltraGrid = Find(Of UltraGrid)(f, "ExcludesGrid")
                                                                                             grid.ActiveRow = grid.Rows(0)
                                                                                             grid.Rows(0).Cells("EXCLUDENAME").Value = "Region"
                                                                                         End Sub)
        Assert.Equal("Excludes...", result)
        Dim rule As DataBeaconExclude = icon.ExcludesObject.Cast(Of DataBeaconExclude).Single()
        Assert.Equal("Region", rule.ExcludeName)
        Assert.Equal(DataBeaconExclude.DataBeaconExcludeTypes.Category, rule.ExcludeType)
        Assert.NotEqual("", rule.DataBeaconCommand)
    End Sub

    <Fact>
    Public Sub MemoryTableWizardStoresCustomSql()
        Dim icon As New MemoryTableCRObjectIcon With {.ConnectionType = "ODBC", .DSN = "crtest", .SourceType = "TABLE", .TableName = "orders"}
        Dim shown As String = Nothing
        EditOnForm(Of MemoryTableWizard)(icon, "Wizard", Sub(f)
                                                             shown = Find(Of TextBox)(f, "txtDSN").Text & "/" & Find(Of TextBox)(f, "txtTableName").Text
                                                             Find(Of RadioButton)(f, "optCustomSQL").Checked = True
                                                             Find(Of TextBox)(f, "txtCustomSQL").Text = "SELECT id FROM orders"
                                                         End Sub)
        Assert.Equal("crtest/orders", shown)
        Assert.Equal("SQL", icon.SourceType)
        Assert.Equal("SELECT id FROM orders", icon.CustomSQL)
    End Sub

    <Fact>
    Public Sub ParametersEditorSavesJobParameters()
        Dim messages As New List(Of String)
        Dim doc As XDocument
        Using server As New LocalServer, boxes As Timer = AnswerMessages(messages)
            doc = NewDocument(server.Connection)
            doc.Filename = "\Jobs\crtest_params.xml"
            doc.AppDomain = "SharedDomain"
            doc.CurrentAppDomains = {New LanraTor.LanraTor.CRApplicationDomain With {.m_ApplicationDomainName = "SharedDomain", .m_FilePath = AppDomain.CurrentDomain.BaseDirectory}}
            EditOnForm(Of ParametersInterface)(doc, "JobParameters", Sub(f)
                                                                         Find(Of Button)(f, "btnAddRow").PerformClick()
                                                                         Dim grid As UltraGrid = Find(Of UltraGrid)(f, "ug")
                                                                         grid.Rows(grid.Rows.Count - 1).Cells("NAME").Value = "Region"
                                                                         grid.Rows(grid.Rows.Count - 1).Cells("VALUE").Value = "West"
                                                                     End Sub, Function(f) Find(Of UltraGrid)(f, "ug").DataSource IsNot Nothing)
        End Using
        Directory.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SharedDomain", "Jobs", "crj_crtest_params"), True)
        Assert.Empty(messages)
        Dim saved As LanraTor.LanraTor.CRParameter = doc.ParameterCollection.Cast(Of LanraTor.LanraTor.CRParameter).Single()
        Assert.Equal("Region", saved.pName)
        Assert.Equal("West", saved.pValue)
    End Sub

    <Fact>
    Public Sub DataSourceListFromServerReturnsPickedDsn()
        Dim ini As String = Nothing
        LocalServer.PostgresDataSource("crtest_dsn", ini)
        Dim listed As String() = Nothing
        Using server As New LocalServer
            Dim icon As ODBCCRObjectIcon = AddIcon(NewDocument(server.Connection), "ODBC", 20)
            EditOnForm(Of SelectDataSource)(icon, "DataSourceName", Sub(f)
                                                                        Dim list As ComboBox = Find(Of ComboBox)(f, "cboDSNList")
                                                                        listed = list.Items.Cast(Of String).ToArray()
                                                                        list.SelectedItem = "crtest_dsn"
                                                                    End Sub, Function(f) Find(Of ComboBox)(f, "cboDSNList").Items.Count > 0)
            Assert.Contains("crtest_dsn", listed)
            Assert.Equal("crtest_dsn", icon.DataSourceName)
        End Using
        File.Delete(ini)
    End Sub

    <Fact>
    Public Sub EdiSchemaListFromServerSetsSchemaAndLayout()
        ' A schema on the server, and the folder of a job saved there.
        Dim schema As New EvmeLio.PelroDor.EvmeLio.Message With {.name = "Order"}
        Dim head As New EvmeLio.PelroDor.EvmeLio.Segment("Header", "BEG")
        head.Elements.Add(New EvmeLio.PelroDor.EvmeLio.Element("PO", "BEG03", 3, "PONumber", 0, "String", 10, False, False, ""))
        schema.Segments.Add(head)
        schema.Serialize(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EDI", "crtest_order.xml"))
        Dim jobDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SharedDomain", "Jobs", "crj_crtest_edi")
        Directory.CreateDirectory(jobDir)
        Dim messages As New List(Of String)
        Dim icon As EDICRObjectIcon
        Dim shown As String = Nothing
        Using server As New LocalServer, boxes As Timer = AnswerMessages(messages)
            Dim doc As XDocument = NewDocument(server.Connection)
            doc.Filename = "\Jobs\crtest_edi.xml"
            doc.DesignName = "crtest_edi"
            doc.AppDomain = "SharedDomain"
            icon = AddIcon(doc, "EDI", 20)
            icon.EDISchema = "crtest_order.xml"
            EditOnForm(Of SelectEDISchema)(icon, "EDISchema", Sub(f) shown = Find(Of ComboBox)(f, "cboEDISchema").Text,
                                           Function(f) Find(Of ComboBox)(f, "cboEDISchema").Items.Count > 0)
        End Using
        File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EDI", "crtest_order.xml"))
        Directory.Delete(jobDir, True)
        Assert.Empty(messages)
        Assert.Equal("crtest_order.xml", shown)
        Assert.Equal("crtest_order.xml", icon.EDISchema)
        Assert.Equal("PONumber", icon.ColumnLayout(0).AliasColumnName)
    End Sub
End Class
