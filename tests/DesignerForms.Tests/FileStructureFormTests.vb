Imports CRFs.CRStructure
Imports XDoc.AldaZo

Public Class FileStructureFormTests

    <Fact>
    Public Sub LoadBuildsGridOnColumnLayout()
        Dim icon As New TextCRObjectIcon
        icon.Name = "orders"
        Dim fs As New CRFileStructure
        fs.Add("OrderId", "OrderId", True, "Integer", 10, 0, "")
        fs.Add("Amount", "Amount", False, "Double", 20, 0, "")
        icon.ColumnLayout = fs
        icon.ChangeDocument = New XDocument()
        Using f As New FileStructureForm(icon, New ArrayList)
            f.Show()
            Dim grid As FsGrid = Find(Of Control)(f, "MainPanel").Controls.OfType(Of FsGrid)().Single()
            Dim built As CRFileStructure = grid.FileStructure
            Assert.Equal(2, built.Count)
            Assert.True(built(0).IsKey)
            Assert.Equal("OrderId", built(0).AliasColumnName)
            Assert.Equal("Amount", built(1).AliasColumnName)
            Assert.False(grid.ShowAction)
            Assert.Equal("Column Layout - [orders]", f.Text)
            f.Close()
        End Using
    End Sub

    ' A user renames one column in the grid and presses OK: the expressions of the other columns stay.
    <Fact>
    Public Sub OkKeepsExpressionsBesideARenamedColumn()
        Dim icon As TextCRObjectIcon = CType(AddIcon(NewDocument(Nothing), "Text", 20), TextCRObjectIcon)
        Dim fs As New CRFileStructure
        fs.Add("Qty", "Qty", False, "Integer", 10, 0, "")
        fs.Add("Amount", "Price * Qty", False, "Double", 20, 0, "")
        fs(1).AsExpression = True
        icon.ColumnLayout = fs
        Using f As New FileStructureForm(icon, New ArrayList)
            f.Show()
            Dim g As DataGridView = Find(Of DataGridView)(f, "DataGrid1")
            Assert.NotNull(g.BindingContext)
            g.CurrentCell = g(g.Columns("ALIAS").Index, 0)
            g.BeginEdit(True)
            g.EditingControl.Text = "Quantity"
            Find(Of Button)(f, "btnOK").PerformClick()
        End Using
        Assert.Equal("Quantity", icon.ColumnLayout(0).AliasColumnName)
        Assert.True(icon.ColumnLayout.ItemData("Amount").AsExpression)
    End Sub
End Class
