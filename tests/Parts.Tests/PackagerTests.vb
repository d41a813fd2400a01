Imports CRFilePackager.MIVEZOPackages

Public Class PackagerTests
    <Fact>
    Public Sub FilesArePackedAndExtracted()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "pkg" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim job As String = IO.Path.Combine(dir, "Orders.exe"), param As String = IO.Path.Combine(dir, "OrdersParam.crf")
        File.WriteAllText(job, "job body")
        File.WriteAllText(param, "City=Oslo")
        Dim pack As New VISFilePackager(IO.Path.Combine(dir, "Orders.pkg"))
        Assert.True(pack.AddFile(pack.ReadFileIntoMemoryStream(job), "Orders.exe", "Sales", "Orders", VISFilePiece.FilePieceTypes.TASK))
        Assert.True(pack.AddFile(pack.ReadFileIntoMemoryStream(param), "OrdersParam.crf", "Sales", "Orders", VISFilePiece.FilePieceTypes.PARAM))
        Assert.True(pack.WriteCollection(), pack.LastError)

        Dim back As New VISFilePackager(IO.Path.Combine(dir, "Orders.pkg"))
        Assert.True(back.ReadCollection(), back.LastError)
        Dim outDir As String = Directory.CreateDirectory(IO.Path.Combine(dir, "out")).FullName
        For Each piece As VISFilePiece In back.FileCollection
            back.DumpMemoryStreamToFile(IO.Path.Combine(outDir, piece.OriginalFileName), piece.Piece)
        Next
        Assert.Equal("job body", File.ReadAllText(IO.Path.Combine(outDir, "Orders.exe")))
        Assert.Equal("City=Oslo", File.ReadAllText(IO.Path.Combine(outDir, "OrdersParam.crf")))
        Assert.Equal(VISFilePiece.FilePieceTypes.JOBNODE, back.FileCollection(0).PieceType)
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub NamesWithoutADirectoryKeepTheirFirstCharacter()
        Dim pack As New VISFilePackager("Orders.pkg")
        Assert.Equal("Orders", pack.ExtractJobName("Orders.exe"))
        Assert.Equal("Orders.exe", pack.ExtractFileName("Orders.exe"))
    End Sub

    <Serializable>
    Public Class NotAPiece
        Public Shared Built As Boolean
        <Runtime.Serialization.OnDeserialized>
        Private Sub OnBuilt(ByVal context As Runtime.Serialization.StreamingContext)
            Built = True
        End Sub
    End Class

    <Fact>
    Public Sub PackageOfAnotherType_IsRefusedWithoutBuildingIt()
        Dim file As String = IO.Path.GetTempFileName()
        Using fs As New FileStream(file, FileMode.Create)
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(fs, New NotAPiece)
        End Using
        Dim pack As New VISFilePackager(file)
        Assert.False(pack.ReadCollection())
        Assert.False(NotAPiece.Built)
        IO.File.Delete(file)
    End Sub
End Class
