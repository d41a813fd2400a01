Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports XDoc.AldaZo

Public Class FastCopyWizardTests

    <Fact>
    Public Sub DefineSampleFillsSourceLayout()
        Dim sample As String = Path.Combine(Path.GetTempPath(), "fastcopy_" & Guid.NewGuid.ToString("N") & ".csv")
        File.WriteAllText(sample, "OrderId,Customer,Amount" & vbCrLf & "1,Smith,10.5" & vbCrLf & "2,Jones,7.25" & vbCrLf)
        Dim messages As New List(Of String)
        Dim shown As DataTable
        Dim layout As CRFs.CRStructure.CRFileStructure
        Using server As New LocalServer
            Dim doc As New XDocument("", New UserControl, Nothing, server.Connection, 60, Nothing)
            doc.GridSize = 10
            Dim fc As FastCopyCRObjectIcon = doc.AddCRObjectIcon(New ImageList, New ImageList, True, "FASTCOPY", 20, 50)
            Using w As New FastCopyWizard(fc), tm As Timer = AnswerMessages(messages)
                w.Show()
                ' A new copy from a text file: pick Text as the source, then the file's page.
                Dim sources As UltraComboEditor = Find(Of UltraComboEditor)(w, "lvSourceObjectsCombo")
                For Each item As ValueListItem In sources.Items
                    If CStr(item.Tag) = "Text" Then sources.SelectedItem = item
                Next
                Find(Of Button)(w, "btnNext").PerformClick()
                Find(Of TextBox)(w, "txtTextFilePath").Text = sample
                Find(Of CheckBox)(w, "chkFirstRowColHeaders").Checked = True
                Find(Of RadioButton)(w, "rdoComma").Checked = True
                Find(Of Button)(w, "btnDefineSample").PerformClick()
                shown = CType(Find(Of DataGrid)(w, "DefineGrid").DataSource, DataTable)
                layout = w.SourceFsGrid.FileStructure
                w.Close()
            End Using
        End Using
        File.Delete(sample)

        Assert.Empty(messages)
        Assert.Equal(2, shown.Rows.Count)
        Assert.Equal("Jones", shown.Rows(1)("Customer"))
        Assert.Equal({"OrderId", "Customer", "Amount"}, layout.Cast(Of CRFs.CRStructure.FileStructure).Select(Function(c) c.AliasColumnName).ToArray())
    End Sub

    <Fact>
    Public Sub EditingKeepsSourceExtraConnectionParameters()
        Dim messages As New List(Of String)
        Dim fc As FastCopyCRObjectIcon
        Using server As New LocalServer
            Dim doc As New XDocument("", New UserControl, Nothing, server.Connection, 60, Nothing)
            doc.GridSize = 10
            fc = doc.AddCRObjectIcon(New ImageList, New ImageList, True, "FASTCOPY", 20, 50)
            ' First a new copy from an ODBC table with extra connection parameters to a text file,
            ' then the same copy opened again and finished unchanged.
            For Each editing As Boolean In {False, True}
                Using w As New FastCopyWizard(fc), tm As Timer = AnswerMessages(messages)
                    w.Show()
                    If Not editing Then
                        Dim sources As UltraComboEditor = Find(Of UltraComboEditor)(w, "lvSourceObjectsCombo")
                        Dim dests As UltraComboEditor = Find(Of UltraComboEditor)(w, "lvDestinationObjectsCombo")
                        For Each item As ValueListItem In sources.Items
                            If CStr(item.Tag) = "ODBC" Then sources.SelectedItem = item
                        Next
                        For Each item As ValueListItem In dests.Items
                            If CStr(item.Tag) = "Text" Then dests.SelectedItem = item
                        Next
                    End If
                    Dim nextPage As Button = Find(Of Button)(w, "btnNext")
                    nextPage.PerformClick()
                    If Not editing Then
                        Find(Of TextBox)(w, "cboDSNList").Text = "crtest"
                        Find(Of TextBox)(w, "txtTableName").Text = "orders"
                        Find(Of TextBox)(w, "txtOtherConnectStringParams").Text = "Timeout=5"
                    End If
                    For i As Integer = 1 To 8
                        If w.Status Then Exit For
                        nextPage.PerformClick()
                    Next
                    Assert.True(w.Status)
                End Using
            Next
        End Using

        Assert.Empty(messages)
        Assert.Equal("Timeout=5", CType(fc.SourceObject, ODBCCRObjectIcon).ConnectStringOtherParams)
    End Sub
End Class
