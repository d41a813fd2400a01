Imports CRJoin.CRJoiner
Imports CRFs.CRStructure

Public Class JoinerTests

    Private Shared Function Columns() As CRFileStructure
        Dim fs As New CRFileStructure
        fs.Add("CustId", "CUST_ID", True, "String", 10, 0, "")
        fs.Add("Amount", "AMOUNT", False, "Decimal", 12, 2, "")
        Return fs
    End Function

    Private Shared Function CodeOf(ByVal j As CRJoin.CRJoiner.CRJoin, ByVal column As String) As String
        For Each r As DataRow In j.DataTable.Rows
            If CStr(r("COLUMN")) = column Then Return If(IsDBNull(r("CODE")), "", CStr(r("CODE")))
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub MatchedInputColumnFillsOutputCode()
        Using output As New CRJoin.CRJoiner.CRJoin(Columns(), Nothing, 30)
            output.AliasText = "o"
            output.InitializeClasses()

            output.UpdateCodeForMatchedColumnName("custid", "Return i.CustId", False)
            Assert.Equal("Return i.CustId", CodeOf(output, "o.CustId"))
            Assert.Equal("", CodeOf(output, "o.Amount"))

            ' Code already written is kept unless overwriting is asked for.
            output.UpdateCodeForMatchedColumnName("CustId", "Return x.CustId", False)
            Assert.Equal("Return i.CustId", CodeOf(output, "o.CustId"))
            output.UpdateCodeForMatchedColumnName("CustId", "Return x.CustId", True)
            Assert.Equal("Return x.CustId", CodeOf(output, "o.CustId"))
        End Using
    End Sub

    <Fact>
    Public Sub CodeWindowListsInputFieldsAfterAlias()
        Using output As New CRJoin.CRJoiner.CRJoin(Columns(), Nothing, 30)
            Dim input As New ArrayList
            For Each c As FileStructure In Columns()
                input.Add(c)
            Next
            output.AddTrigger("Orders", "i", New ArrayList)
            output.AddIntellisenseTriggers("i", input)

            Dim cw As CodeWindow = output.CodeWindow
            cw.Show()
            Try
                Dim ed As VISEditor.VISEditorControl = cw.Controls.OfType(Of VISEditor.VISEditorControl)().First
                Type(ed.ActiveTextAreaControl.TextArea, "Return i.")

                Assert.Equal(New String() {"Amount", "CustId"}, Shown(ed.SyntaxPopupList.ListBox))
                Assert.Equal("Return i.", cw.CodeText)
                ed.SyntaxPopupList.HideList()
            Finally
                cw.Close()
            End Try
        End Using
    End Sub

End Class
