Imports RSIDataControls.DatabaseClasses

Namespace Documents

    ''' <summary>
    ''' One query of a dataset: the SQL that runs and the connection it runs on. A query bound to
    ''' the Source reads from its own database; one bound to the Dataset reads from the results of
    ''' the other queries.
    ''' </summary>
    <Serializable()> Public Class QueryDocument

        Public Enum SourceLocale As Integer
            Source
            Dataset
        End Enum

        Public SourceBindingLocale As SourceLocale = SourceLocale.Source
        Public RuntimeConnectionObj As New ConnectionObject
        Public RuntimeSQL As String = ""

    End Class

    ''' <summary>
    ''' A dataset: its queries in the order they run (DatasetArray holds DatasetQuery items).
    ''' </summary>
    <Serializable()> Public Class DatasetDocument
        Public DatasetArray As New ArrayList
    End Class

End Namespace
