''' <summary>
''' Dialog for choosing a Teradata table kind. Load resets the choice to SET with Status False, and
''' Cancel closes with Status False. OK copies the checked radio button into TeradataTableType, sets
''' Status True and closes, so callers check Status before using the choice.
''' </summary>
Public Class TeradataCreateTableType

    Public TeradataTableType As TeradataTableTypes
    Public Status As Boolean

    Public Enum TeradataTableTypes
        [SET] = 0
        [MULTISET] = 1
    End Enum

    Private Sub TeradataCreateTableType_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TeradataTableType = TeradataTableTypes.SET
        Me.Status = False
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' If neither radio button is checked, the SET value set on Load is kept.
        If Me.rdoSET.Checked Then
            Me.TeradataTableType = TeradataTableTypes.SET
        End If
        If Me.rdoMULTISET.Checked Then
            Me.TeradataTableType = TeradataTableTypes.MULTISET
        End If

        Me.Status = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Status = False
        Me.Close()
    End Sub

End Class
