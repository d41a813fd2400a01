Imports CRHash.CRHashTables

Public Class HashTablesTests
    <Fact>
    Public Sub RowsAreFoundByTheirKeyAndSurviveAFileRoundTrip()
        Dim fs As New CRHashFileStructure
        fs.Add("Code", "Code", True, "String", 10, 0)
        fs.Add("Qty", "Qty", False, "Integer", 5, 0)
        Dim ht As New CRHashTable(CRHashTable.HashTypes.CaseInSensitive, fs)
        For Each pair In {New Object() {"ab", 1}, New Object() {"CD", 2}}
            Dim row As CRHashRow = ht.GetNewRow()
            row.SetValue("Code", pair(0))
            row.SetValue("Qty", pair(1))
            Assert.True(ht.Add(row))
        Next
        Assert.True(ht.DoesKeyExist("AB"))
        Assert.Equal(2, CInt(ht.KeyRow("cd").Column("Qty")))
        Assert.False(ht.DoesKeyExist("EF"))

        Dim path As String = IO.Path.GetTempFileName()
        ht.Write(path)
        Assert.Equal("", ht.LastError)
        Dim reader As New CRHashTable()
        Dim back As CRHashTable = reader.Read(path)
        Assert.True(back IsNot Nothing, reader.LastError)
        File.Delete(path)
        Assert.Equal(2L, back.Count)
        Assert.Equal(1, CInt(back.KeyRow("ab").Column("Qty")))
    End Sub

    <Fact>
    Public Sub InitializeWriteAndColumnLookupGiveTheRightResults()
        Dim fs As New CRHashFileStructure
        fs.Add("Code", "Code", True, "String", 10, 0)
        Dim ht As New CRHashTable()
        ht.FileStructure = fs
        ht.Initialize(CRHashTable.HashTypes.CaseInSensitive)
        Dim row As CRHashRow = ht.GetNewRow()
        row.SetValue("Code", "ab")
        Assert.True(ht.Add(row))
        Assert.True(ht.DoesKeyExist("AB"))
        Assert.Null(row.Item("Missing"))
        Dim path As String = IO.Path.GetTempFileName()
        Assert.True(ht.Write(path), ht.LastError)
        File.Delete(path)
    End Sub
End Class
