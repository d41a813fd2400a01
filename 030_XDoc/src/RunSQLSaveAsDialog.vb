''' <summary>
''' Asks how the SQL statements are saved: as XML (read back by the dialog) or as plain text.
''' Status is True on OK and Selection holds the choice.
''' </summary>
Public Class RunSQLSaveAsDialog

    Public Enum SaveAsTypes As Integer
        XML = 0
        Text = 1
    End Enum

    Private m_Status As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Public ReadOnly Property Selection() As SaveAsTypes
        Get
            If rdoText.Checked Then Return SaveAsTypes.Text
            Return SaveAsTypes.XML
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        m_Status = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

End Class
