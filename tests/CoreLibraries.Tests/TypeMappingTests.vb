Imports CRFs.CRStructure

Public Class TypeMappingTests
    <Fact>
    Public Sub ColumnIsDefinedInTheDatabasesTypes()
        Dim dbtm As New DBTypeMappingFunctions
        Assert.Contains("Oracle", dbtm.DBTypes.GetDatabaseList().Values)
        Dim oracle As DBTypeMappingCollection = dbtm.DBTypes.GetTypes("Oracle")

        Dim fs As New FileStructure
        fs.ActualColumnName = "ORDERS.AMOUNT"
        fs.Datatype = "Decimal"
        fs.ColumnSize = 10
        fs.ColumnDecs = 2
        Assert.Equal(" AMOUNT     DECIMAL(10,2)", fs.GetCreateTableDefinition(oracle))
        Assert.Equal("DECIMAL", fs.GetBasicDBType(oracle))

        fs.ActualColumnName = "[NAME]"
        fs.Datatype = "String"
        Assert.Equal(" NAME     VARCHAR(10)", fs.GetCreateTableDefinitionNoBrackets(dbtm.DBTypes.GetTypes("MS SQL Server")))
    End Sub

    <Fact>
    Public Sub UnknownDatabaseIsRefused()
        Assert.Throws(Of ArgumentException)(Function() New DBTypeMappingFunctions().DBTypes.GetTypes("NoSuchDB"))
    End Sub
End Class
