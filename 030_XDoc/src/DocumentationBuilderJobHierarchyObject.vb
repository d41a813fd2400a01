' Holds one entry of the sequence hierarchy: a job name, its depth from the starting job (1 for
' that job), and the type text the builder sets to "SEQ" or "ETL".
Option Explicit On

#Region "Imports"
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
#End Region

#Region "DocumentationBuilderJobHierarchyObject"
Public Class DocumentationBuilderJobHierarchyObject
    Public HierarchyLevel As Int32
    Public JobName As String
    Public JobType As String

    Public Sub New(ByVal BISJobName As String, ByVal HierLevel As Int32, ByVal BISJobType As String)
        Me.HierarchyLevel = HierLevel
        Me.JobName = BISJobName
        Me.JobType = BISJobType
    End Sub
End Class
#End Region
