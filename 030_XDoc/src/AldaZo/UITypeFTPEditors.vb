Imports System.ComponentModel
Imports System.Drawing.Design

Namespace AldaZo
''' <summary>
''' Property-grid editor for the Files list of an FTP icon (one file per line), edited in a
''' TextEditorWindow. The grid writes the returned text to the property.
''' </summary>
Public Class UITypeFTPFilesEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Return EditFTPText(value, "Files")
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Shared by the FTP text editors: opens the text window on the current value and returns the
    ''' edited text, or the value unchanged when the window is cancelled.
    ''' </summary>
    Friend Shared Function EditFTPText(ByVal value As Object, ByVal Title As String) As Object
        Using oFrm As New TextEditorWindow
        oFrm.WindowTitle = Title
        If value Is Nothing Then
            oFrm.EditorText = ""
        Else
            oFrm.EditorText = CStr(value)
        End If
        oFrm.ShowDialog()
        If oFrm.Status Then
            Return oFrm.EditorText
        End If
        End Using
        Return value
    End Function
End Class

''' <summary>
''' Property-grid editor for the FTP script of an FTP icon.
''' </summary>
Public Class UITypeFTPScriptEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Return UITypeFTPFilesEditor.EditFTPText(value, "FTP Script")
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Property-grid editor for the operating system commands run before the FTP script.
''' </summary>
Public Class UITypeFTPPreOpSysCommandsEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Return UITypeFTPFilesEditor.EditFTPText(value, "Pre FTP Operating System Commands")
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Property-grid editor for the operating system commands run after the FTP script.
''' </summary>
Public Class UITypeFTPPostOpSysCommandsEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Return UITypeFTPFilesEditor.EditFTPText(value, "Post FTP Operating System Commands")
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Property-grid editor for the FTP connection of a PostgreSQL copy icon, using GenericFTPWizard.
''' The connection object is read and written late bound through the same fields SimpleFTPInfo
''' has (DoFTP, FTPServer, FTPServerPath, FTPUsername, FTPPassword).
''' </summary>
Public Class UITypeFTPConnection
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim theForm As New GenericFTPWizard
        Dim theConn As Object = value

        If theConn Is Nothing Then theConn = New FTPConnection
        theForm.Alias = CType(context.Instance, CRObjectIcon).Alias
        theForm.FTPServer = theConn.FTPServer
        theForm.FTPServerPath = theConn.FTPServerPath
        theForm.FTPUsername = theConn.FTPUsername
        theForm.FTPPassword = theConn.FTPPassword
        theForm.DoFTP = theConn.DoFTP
        theForm.ShowDialog()
        If theForm.Status Then
            ' A new connection object is returned, so the grid assigns it through the property
            ' setter.
            Dim theNewConn As Object = New FTPConnection
            theNewConn.FTPServer = theForm.FTPInfoObject.FTPServer
            theNewConn.FTPServerPath = theForm.FTPInfoObject.FTPServerPath
            theNewConn.FTPUsername = theForm.FTPInfoObject.FTPUsername
            theNewConn.FTPPassword = theForm.FTPInfoObject.FTPPassword
            theNewConn.DoFTP = theForm.FTPInfoObject.DoFTP
            Return theNewConn
        End If
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
