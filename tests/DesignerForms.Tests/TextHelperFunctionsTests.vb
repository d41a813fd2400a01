Imports XDoc.AldaZo

' The text helper's jobs: a text file's columns guessed from the sample the server reads, and a
' block of a job's cached output written to the data viewer's file.
Public Class TextHelperFunctionsTests

    ' Skipping blank rows, a file that starts with one is guessed from its first line that holds
    ' something.
    <Fact>
    Public Sub GuessFromServerSampleSkipsBlankFirstLine()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "crtest_guess_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "orders.csv"), vbCrLf & "OrderId,Name" & vbCrLf & "1,Ann" & vbCrLf & "2,Bob" & vbCrLf)
        Dim icon As New TextCRObjectIcon With {.Path = dir & "/", .Filename = "orders.csv", .FirstRowColumnHeaders = True, .SkipBlankRows = True}
        Dim messages As New List(Of String)
        Using server As New LocalServer, boxes As Timer = AnswerMessages(messages), f As New TextBestGuess(icon, server.Connection, 30)
            Using tm = WhenShown(Of TextBestGuess)(Sub(g)
                                                       Find(Of Button)(g, "btnOK").PerformClick()
                                                       If g.Visible Then g.Close()
                                                   End Sub, Function(g) Find(Of ListBox)(g, "lstColumns").Items.Count > 0 OrElse messages.Count > 0)
                f.ShowDialog()
            End Using
            Assert.Empty(messages)
            Assert.True(f.ReturnStatus)
            Assert.Equal(New String() {"OrderId", "Name"}, f.SelectedFileStructure.Cast(Of CRFs.CRStructure.FileStructure).Select(Function(c) c.AliasColumnName).ToArray())
        End Using
        Directory.Delete(dir, True)
    End Sub

    ' The server sends the block's bytes without the last record's line break.
    <Fact>
    Public Sub CacheBlockIsWrittenWithItsLastCharacter()
        Dim viewerFile As String = Path.GetTempFileName()
        Dim block As New MemoryStream(Text.Encoding.GetEncoding(1252).GetBytes("1,Ann" & vbCrLf & "2,Bob"))
        Call New TextHelperFunctions().WriteMemStreamToFile(viewerFile, Text.Encoding.GetEncoding(1252), block)
        Assert.Equal(New String() {"1,Ann", "2,Bob"}, File.ReadAllLines(viewerFile))
        File.Delete(viewerFile)
    End Sub
End Class
