''' <summary>
''' Lets a caller pick a directory through the folder browser nested in FolderNameEditor: set
''' Description, call ShowDialog, then read ReturnPath. ReturnPath holds the chosen path only after
''' an OK result and is reset to empty otherwise.
''' </summary>
Public Class CRDirBrowser
    Inherits System.Windows.Forms.Design.FolderNameEditor

    Private _desc As String = "Select a directory..."
    Private _returnPath As String = String.Empty

    Public Property Description() As String
        Get
            Return _desc
        End Get
        Set(ByVal Value As String)
            _desc = Value
        End Set
    End Property

    Public ReadOnly Property ReturnPath() As String
        Get
            Return _returnPath
        End Get
    End Property

    Public Function ShowDialog() As System.Windows.Forms.DialogResult

        ' A new browser is built on each call, so only Description carries over between dialogs.
        Dim objFolderBrowser As New System.Windows.Forms.Design.FolderNameEditor.FolderBrowser

        objFolderBrowser.Description = _desc
        Dim cr As System.Windows.Forms.DialogResult = objFolderBrowser.ShowDialog

        If cr = System.Windows.Forms.DialogResult.OK Then
            _returnPath = objFolderBrowser.DirectoryPath
        Else
            _returnPath = String.Empty
        End If
        Return cr

    End Function

End Class
