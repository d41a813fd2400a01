' Wraps the folder browser nested in FolderNameEditor so a caller sets Description, calls
' ShowDialog, then reads ReturnPath, which holds the chosen folder only after an OK result.
Imports System
Imports System.Windows.Forms.Design
Imports System.Windows.Forms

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
        Dim fb As New FolderNameEditor.FolderBrowser
        fb.Description = _desc
        Dim retVal As DialogResult = fb.ShowDialog
        If retVal = System.Windows.Forms.DialogResult.OK Then
            _returnPath = fb.DirectoryPath
        Else
            ' Any result other than OK clears the path, so ReturnPath never keeps a folder from an
            ' earlier call.
            _returnPath = String.Empty
        End If
        Return retVal
    End Function

End Class
