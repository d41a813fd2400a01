Imports CRText.CRTextFiles

Public Class TextFilesTests
    Private Shared Function Layout() As CRTextFileStructure
        Dim fs As New CRTextFileStructure
        fs.Add("Id", "Id", True, "Integer", 5, 0)
        fs.Add("Name", "Name", False, "String", 8, 0)
        Return fs
    End Function

    Private Shared Function RoundTrip(ByVal layoutType As CRTextClass.LayoutTypes) As List(Of String)
        Dim path As String = IO.Path.GetTempFileName()
        Dim w As New CRTextClass(path, Layout())
        w.TextLayout = layoutType
        w.TextDelimiter = CRTextClass.DelimiterTypes.Comma
        Assert.True(w.Initialize(CRTextClass.InitTypes.ForWrite), w.LastError)
        For Each pair In {New Object() {1, "alpha"}, New Object() {22, "beta"}}
            Dim row As CRTextRow = w.GetNewRow()
            row.SetValue("Id", pair(0))
            row.SetValue("Name", pair(1))
            Assert.True(w.Write(row), w.LastError)
        Next
        w.Cleanup()
        Dim r As New CRTextClass(path, Layout())
        r.TextLayout = layoutType
        r.TextDelimiter = CRTextClass.DelimiterTypes.Comma
        Assert.True(r.Initialize(CRTextClass.InitTypes.ForRead), r.LastError)
        Dim got As New List(Of String)
        Dim tr As CRTextRow = r.GetNext()
        While tr IsNot Nothing
            got.Add(CStr(tr.Column("Id")).Trim() & "|" & CStr(tr.Column("Name")).Trim())
            tr = r.GetNext()
        End While
        r.Cleanup()
        File.Delete(path)
        Return got
    End Function

    <Fact>
    Public Sub DelimitedFileRoundTrips()
        Assert.Equal({"1|alpha", "22|beta"}, RoundTrip(CRTextClass.LayoutTypes.Delimited))
    End Sub

    <Fact>
    Public Sub FixedWidthFileRoundTrips()
        Assert.Equal({"1|alpha", "22|beta"}, RoundTrip(CRTextClass.LayoutTypes.FixedWidth))
    End Sub

    <Fact>
    Public Sub EmptyIntegerAndFractionalNumberFieldsKeepTheirRowsInTheDataTable()
        Dim fs As New CRTextFileStructure
        fs.Add("Id", "Id", True, "Integer", 5, 0)
        fs.Add("Amount", "Amount", False, "Number", 8, 2)
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllText(path, "1,2.5" & vbCrLf & ",3" & vbCrLf)
        Dim r As New CRTextClass(path, fs)
        r.TextLayout = CRTextClass.LayoutTypes.Delimited
        r.TextDelimiter = CRTextClass.DelimiterTypes.Comma
        Assert.True(r.Initialize(CRTextClass.InitTypes.ForRead), r.LastError)
        Dim dt As DataTable = r.GetDataTable()
        r.Cleanup()
        File.Delete(path)
        Assert.True(dt IsNot Nothing, r.LastError)
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal(2.5D, dt.Rows(0)("AMOUNT"))
        Assert.Equal(DBNull.Value, dt.Rows(1)("ID"))
    End Sub

    <Fact>
    Public Sub FileWithOnlyTheHeadingLineHasNoRows()
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllText(path, "Id,Name" & vbCrLf)
        Dim r As New CRTextClass(path, Layout())
        r.TextLayout = CRTextClass.LayoutTypes.Delimited
        r.TextDelimiter = CRTextClass.DelimiterTypes.Comma
        r.FirstRecordIsHeadings = True
        Assert.True(r.Initialize(CRTextClass.InitTypes.ForRead), r.LastError)
        Dim tr As CRTextRow = r.GetNext()
        r.Cleanup()
        File.Delete(path)
        Assert.Null(tr)
    End Sub
End Class
