''' <summary>
''' Records which of three buttons the user clicks as a SelectedOption value and closes the form so
''' the caller can read that value afterwards. Load sets it to Cancel, so a form closed other than
''' by the Append or Insert button reports Cancel.
''' </summary>
Public Class InsertOrAppendRowDialog
    Public Enum InsertOrAppendOptions
        Append
        Insert
        Cancel
    End Enum

    Public SelectedOption As InsertOrAppendOptions

    Private Sub InsertOrAppendRowDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Reset on each load so a value left from an earlier showing is not reported.
        SelectedOption = InsertOrAppendOptions.Cancel
    End Sub

    Private Sub btnAppend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAppend.Click
        SelectedOption = InsertOrAppendOptions.Append
        Me.Close()
    End Sub

    Private Sub btnInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
        SelectedOption = InsertOrAppendOptions.Insert
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        SelectedOption = InsertOrAppendOptions.Cancel
        Me.Close()
    End Sub
End Class
