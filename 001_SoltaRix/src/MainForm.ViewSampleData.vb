Partial Public Class MainForm

    ''' <summary>
    ''' View › View Sample Data: shows the rows of the data object selected on the active design in
    ''' the data viewer, which asks the server for them.
    ''' </summary>
    Private Sub ViewSampleData()
        Dim dv As XDoc.AldaZo.DataViewer = Nothing
        Dim oIcon As Object

        Try
            If Not ValidateDesigner() Then Exit Sub

            oIcon = fDesigner.GetSelectedObject()
            If oIcon Is Nothing Then
                MsgBox("Please select a data object on the design first.", MsgBoxStyle.Information, "View Sample Data")
                Exit Sub
            End If

            dv = New XDoc.AldaZo.DataViewer(oIcon, MyConnection, ServerWaitTime)
            dv.ShowDialog()
        Catch ex As Exception
            ProcessException(ex, "View Sample Data")
        Finally
            If dv IsNot Nothing Then dv.Dispose()
        End Try
    End Sub

End Class
