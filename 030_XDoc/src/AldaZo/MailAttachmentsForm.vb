Imports PelreTo.PririRia

Namespace AldaZo
''' <summary>
''' Edits the list of files a mail icon attaches. Files are chosen on the server with
''' ServerFileDialog; the list is returned as a new MailFileCollection.
''' </summary>
Public Class MailAttachmentsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only by OK. Cancel, or closing the window any other way, leaves it False.
    ''' </summary>
    Dim m_Status As Boolean = False
    Dim m_Connection As SmartConnection

    Public Sub New(ByVal InitFiles As MailFileCollection, ByVal conn As SmartConnection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_Connection = conn
        If InitFiles IsNot Nothing Then
            For Each mFile As MailFiles In InitFiles
                lstFiles.Items.Add(mFile.Filename)
            Next
        End If

    End Sub

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    ''' <summary>
    ''' A new collection holding the listed files in their order.
    ''' </summary>
    Public ReadOnly Property Files() As MailFileCollection
        Get
            Dim mfc As New MailFileCollection
            For Each sFile As String In lstFiles.Items
                mfc.Add(New MailFiles(sFile))
            Next
            Return mfc
        End Get
    End Property

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim f As New ServerFileDialog(m_Connection)
        f.ShowFiles = True
        f.ShowDialog()
        ' "CANCEL" is the dialog's answer when nothing was chosen.
        If f.SelectedPath <> "CANCEL" AndAlso f.SelectedPath.Trim <> "" Then
            lstFiles.Items.Add(f.SelectedPath)
        End If
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If lstFiles.SelectedIndex >= 0 Then
            lstFiles.Items.RemoveAt(lstFiles.SelectedIndex)
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_Status = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

End Class
End Namespace
