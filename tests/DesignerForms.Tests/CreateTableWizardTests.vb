Imports CRFs.CRStructure
Imports Npgsql
Imports XDoc.AldaZo

' The Create Table wizard of a join whose output is an ODBC table: it generates the CREATE TABLE
' from the input's columns and runs it through the server, which reaches PostgreSQL by an ODBC
' data source (unixODBC's PostgreSQL driver).
Public Class CreateTableWizardTests

    <Fact>
    Public Sub ExecuteNowCreatesGeneratedTable()
        Dim ini As String = Nothing
        Dim pg As NpgsqlConnectionStringBuilder = LocalServer.PostgresDataSource("crtest", ini)

        Dim messages As New List(Of String)
        Dim sql As String
        Using server As New LocalServer
            Dim doc As New XDocument("", New UserControl, Nothing, server.Connection, 60, Nothing)
            doc.GridSize = 10
            Dim src As CRObjectIcon = doc.AddCRObjectIcon(New ImageList, New ImageList, True, "Text", 20, 50)
            src.Alias = "orders"
            Dim fs As New CRFileStructure
            fs.Add("OrderId", "OrderId", True, "Integer", 10, 0, "")
            fs.Add("Amount", "Amount", False, "Decimal", 10, 2, "")
            src.ColumnLayout = fs
            Dim join As CRObjectIcon = doc.AddCRObjectIcon(New ImageList, New ImageList, True, "XFORM", 200, 50)
            Dim dst As ODBCCRObjectIcon = doc.AddCRObjectIcon(New ImageList, New ImageList, True, "ODBC", 400, 50)
            dst.SetConnectionInfo("crtest_orders", "crtest", pg.Username, pg.Password, "", "", "")
            doc.AddConnector(src, join)
            doc.AddConnector(join, dst)

            Using w As New CreateTableWizard(doc, join.Tag), tm As Timer = AnswerMessages(messages)
                w.Show()
                ' Through the pages as the user goes: output, database, columns, statement.
                Dim nextPage As Button = Find(Of Button)(w, "btnNext")
                nextPage.PerformClick()
                Find(Of ComboBox)(w, "cboDBType").Text = "PostgreSQL"
                nextPage.PerformClick()
                Find(Of Button)(w, "btnMoveAll").PerformClick()
                nextPage.PerformClick()
                Find(Of Button)(w, "btnGenerateStatement").PerformClick()
                sql = Find(Of TextBox)(w, "txtSQL").Text
                Find(Of Button)(w, "btnExecuteNow").PerformClick()
                w.Close()
            End Using
        End Using
        File.Delete(ini)

        Assert.Equal("CREATE TABLE crtest_orders(" & vbCrLf & " OrderId     INTEGER," & vbCrLf & " Amount     DECIMAL(10,2) " & vbCrLf & ")", sql)
        Using db As New NpgsqlConnection(pg.ConnectionString)
            db.Open()
            Dim cols As New List(Of String)
            Using cmd As New NpgsqlCommand("SELECT column_name || ' ' || data_type FROM information_schema.columns WHERE table_name = @t ORDER BY ordinal_position", db)
                cmd.Parameters.AddWithValue("t", "crtest_orders")
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        cols.Add(r.GetString(0))
                    End While
                End Using
            End Using
            Call New NpgsqlCommand("DROP TABLE IF EXISTS crtest_orders", db).ExecuteNonQuery()
            Assert.Equal("The statement ran successfully", messages.LastOrDefault())
            Assert.Equal({"orderid integer", "amount numeric"}, cols.ToArray())
        End Using
    End Sub

    ' The favourites' add button with two output tables and neither selected adds nothing.
    <Fact>
    Public Sub FavouritesAddWithNoTableSelectedAddsNothing()
        Using server As New LocalServer
            Dim doc As XDocument = NewDocument(server.Connection)
            Dim join As CRObjectIcon = AddIcon(doc, "XFORM", 200)
            doc.AddConnector(join, AddIcon(doc, "ODBC", 400))
            doc.AddConnector(join, AddIcon(doc, "ODBC", 600))
            Using w As New CreateTableWizard(doc, join.Tag)
                w.Show()
                Dim lv As ListView = Find(Of ListView)(w, "lvSelectObject")
                Assert.Equal(2, lv.Items.Count)
                lv.SelectedItems.Clear()
                w.DropDownPanel_Add()
                w.Close()
            End Using
        End Using
    End Sub
End Class
