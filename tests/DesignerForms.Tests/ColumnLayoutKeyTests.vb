Imports CRFs.CRStructure
Imports XDoc.AldaZo

' A Key chosen from the drop-down of one row of the column layout, then OK, as a user does.
Public Class ColumnLayoutKeyTests

    <Fact>
    Public Sub KeyIsSavedOnTheChosenRowAlone()
        Dim icon As TextCRObjectIcon = AddIcon(NewDocument(Nothing), "Text", 20)
        Dim fs As New CRFileStructure
        For Each n As String In New String() {"Id", "Balance", "OrderDate", "Notes"}
            fs.Add(n, n, False, "String", 10, 0, "")
        Next
        icon.ColumnLayout = fs
        Using f As New FileStructureForm(icon, New ArrayList)
            f.Show()
            Dim g As DataGridView = Find(Of DataGridView)(f, "DataGrid1")
            ' Mono re-binds the grid when it first asks for a binding context (a user's first click).
            Assert.NotNull(g.BindingContext)
            g.CurrentCell = g(g.Columns("KEY").Index, 1)
            g.BeginEdit(True)
            CType(g.EditingControl, ComboBox).SelectedIndex = 1
            Find(Of Button)(f, "btnOK").PerformClick()
        End Using
        Dim keys As New List(Of Boolean)
        For i As Integer = 0 To icon.ColumnLayout.Count - 1
            keys.Add(icon.ColumnLayout(i).IsKey)
        Next
        Assert.Equal(New Boolean() {False, True, False, False}, keys.ToArray())
    End Sub
End Class
