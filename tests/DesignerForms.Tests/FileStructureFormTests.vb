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
            Dim grid As FsGrid = CType(Find(Of Control)(f, "MainPanel").Controls.OfType(Of FsGrid)().Single(), FsGrid)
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
End Class
