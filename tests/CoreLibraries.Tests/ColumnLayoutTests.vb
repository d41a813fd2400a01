Imports CRFs.CRStructure

Public Class ColumnLayoutTests
    <Fact>
    Public Sub SapTypesMapToLayoutTypes()
        Dim fs As New FileStructure
        Assert.Equal("Char", fs.MapDataTypeFromSAP("CHAR"))
        Assert.Equal("Decimal", fs.MapDataTypeFromSAP(" bcd"))
        Assert.Equal("DateTime", fs.MapDataTypeFromSAP("DATS"))
        Assert.Equal("String", fs.MapDataTypeFromSAP("NUMC"))
        Assert.Equal("String", fs.MapDataTypeFromSAP(Nothing))
    End Sub

    <Fact>
    Public Sub RefactorAllStringsMarksOnlyTextColumns()
        Dim cfs As New CRFileStructure
        cfs.Add("NAME", "NAME", False, "Varchar", 20, 0, "")
        cfs.Add("QTY", "QTY", False, "Integer", 4, 0, "")
        cfs.RefactorAllStrings()
        Assert.True(cfs(0).FixSingleQuote)
        Assert.False(cfs(1).FixSingleQuote)
    End Sub

    <Fact>
    Public Sub CaseChangesActualNamesAndKeepsAliases()
        Dim cfs As New CRFileStructure
        cfs.Add("OrderNo", "dbo.OrderNo", False, "Integer", 4, 0, "")
        cfs.Add("Blank", Nothing, False, "String", 4, 0, "")
        cfs.UpperCaseColumns()
        Assert.Equal("DBO.ORDERNO", cfs(0).ActualColumnName)
        Assert.Equal("OrderNo", cfs(0).AliasColumnName)
        Assert.Null(cfs(1).ActualColumnName)
        cfs.LowerCaseColumns()
        Assert.Equal("dbo.orderno", cfs(0).ActualColumnName)
    End Sub

    <Fact>
    Public Sub ClonedLayoutSortsBackIntoSourceOrderByOrdinal()
        ' As the field selector does: number the source columns, clone the chosen ones, sort by Ordinal.
        Dim cfs As New CRFileStructure
        cfs.Add("B", "B", False, "String", 1, 0, "").Ordinal = 2
        cfs.Add("A", "A", False, "String", 1, 0, "").Ordinal = 1
        Dim sl As New SortedList
        For Each fs As FileStructure In cfs.Clone()
            sl.Add(fs.Ordinal, fs)
        Next
        Assert.Equal("A", CType(sl.GetByIndex(0), FileStructure).AliasColumnName)
    End Sub
End Class
