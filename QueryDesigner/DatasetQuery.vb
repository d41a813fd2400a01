Namespace QueryDesignObjects

    ''' <summary>
    ''' A named query of a dataset, the alias its results go by, and the query itself.
    ''' </summary>
    <Serializable()> Public Class DatasetQuery
        Public Name As String = ""
        Public [Alias] As String = ""
        Public QueryDoc As New QueryDesigner.Documents.QueryDocument
    End Class

End Namespace
