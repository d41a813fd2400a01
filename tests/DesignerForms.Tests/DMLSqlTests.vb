Imports XDoc.AldaZo

Public Class DMLSqlTests

    <Fact>
    Public Sub PreDMLEditorReturnsEditedSql()
        Dim icon As New PGDBCRObjectIcon
        icon.PreDML = "DELETE FROM orders"
        Dim shown As String = Nothing
        Dim result As Object
        Using tm = WhenShown(Of XDoc.DMLSql)(Sub(f)
                                                 Dim ed As Control = Find(Of Control)(f, "txtSQL")
                                                 shown = ed.Text
                                                 ed.Text = "TRUNCATE orders"
                                                 Find(Of Button)(f, "btnOK").PerformClick()
                                             End Sub)
            result = EditProperty(icon, "PreDML")
        End Using
        Assert.Equal("DELETE FROM orders", shown)
        Assert.Equal("TRUNCATE orders", result)
        Assert.Equal("TRUNCATE orders", icon.PreDML)
    End Sub
End Class
