''' <summary>
''' Holds one join, its input or output role, alias, filter code and completion list.
''' </summary>
Public Class JoinItem
    Public Join As CRJoin
    Public Type As JoinTypes
    Public AliasText As String
    Public FilterCode As String
    Public IntellisenseList As ArrayList

    Public Enum JoinTypes
        Input
        Output
    End Enum
End Class
