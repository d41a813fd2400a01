' Holds one validation finding: the object concerned, its type, a severity level and comment text.
Namespace AldaZo
Public Class ValidationWarningClass
    Public ObjectName As String
    Public ObjectType As String
    Public WarningType As WarningTypes
    Public Comment As String

    Public Enum WarningTypes
        [Error] = 0
        Warning = 1
        Informational = 2
    End Enum


End Class
End Namespace
