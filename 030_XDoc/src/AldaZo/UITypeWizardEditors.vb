Imports System.ComponentModel
Imports System.Drawing.Design

Namespace AldaZo
''' <summary>
''' Value editor for the date format properties, using DateFormatBuilder. Returns the built
''' format, or the old value on cancel.
''' </summary>
Public Class UITypeDateFormatBuilder
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim theCurrent As String = ""
        If value IsNot Nothing Then theCurrent = CStr(value)
        Using theForm As New DateFormatBuilder(theCurrent)
        theForm.ShowDialog()
        If theForm.Status Then
            Return theForm.SelectedFormat
        End If
        End Using
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Opens the FastCopy wizard on the icon, as a double-click on the icon does. The wizard writes
''' its settings to the icon itself.
''' </summary>
Public Class UITypeFastCopyWizard
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is FastCopyCRObjectIcon Then
            Dim theWizard As New FastCopyWizard(DirectCast(context.Instance, FastCopyCRObjectIcon))
            theWizard.ShowDialog()
            theWizard.Dispose()
        End If
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Modal editor for the FTP settings of a PerfBook icon, using GenericFTPWizard.
''' </summary>
Public Class UITypePerfBookFTPWizard
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim theForm As New GenericFTPWizard

        If TypeOf context.Instance Is PerfBookCRObjectIcon Then
            theForm.Alias = DirectCast(context.Instance, PerfBookCRObjectIcon).Alias
            theForm.FileToFTP = DirectCast(context.Instance, PerfBookCRObjectIcon).DataFilePath
            theForm.FTPServer = DirectCast(context.Instance, PerfBookCRObjectIcon).FTPObject.FTPServer
            theForm.FTPServerPath = DirectCast(context.Instance, PerfBookCRObjectIcon).FTPObject.FTPServerPath
            theForm.FTPUsername = DirectCast(context.Instance, PerfBookCRObjectIcon).FTPObject.FTPUsername
            theForm.FTPPassword = DirectCast(context.Instance, PerfBookCRObjectIcon).FTPObject.FTPPassword
            theForm.DoFTP = DirectCast(context.Instance, PerfBookCRObjectIcon).FTPObject.DoFTP
        End If
        theForm.ShowDialog()
        If theForm.Status Then
            If TypeOf context.Instance Is PerfBookCRObjectIcon Then
                DirectCast(context.Instance, PerfBookCRObjectIcon).FTPObject = theForm.FTPInfoObject
            End If
        End If
        theForm.Dispose()
        Return "FTP Wizard..."
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Opens the EDI wizard in job mode on an EDI icon. In job mode its OK button writes the EDI and
''' text settings back to the icon.
''' </summary>
Public Class UITypeEDIWizard
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is EDICRObjectIcon Then
            Dim theIcon As EDICRObjectIcon = DirectCast(context.Instance, EDICRObjectIcon)
            Dim theWizard As New EDIParser(theIcon, EDIParser.RunAsTypes.AsJob, theIcon.MyConnection, theIcon.ServerWaitTime)
            theWizard.ShowDialog()
            theWizard.Dispose()
        End If
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Value editor that picks a server EDI schema for an EDI icon, using SelectEDISchema. The
''' schema's file structure becomes the icon's column layout; the schema path is returned.
''' </summary>
Public Class UITypeSelectEDISchema
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is EDICRObjectIcon Then
            Dim theIcon As EDICRObjectIcon = DirectCast(context.Instance, EDICRObjectIcon)
            Using theForm As New SelectEDISchema
            theForm.Connection = theIcon.MyConnection
            theForm.WaitTime = theIcon.ServerWaitTime
            theForm.JobPath = theIcon.XDocument.Filename
            theForm.AppDomain = theIcon.XDocument.AppDomain
            theForm.JobName = theIcon.XDocument.DesignName
            theForm.EDISchema = CStr(value)
            theForm.ShowDialog()
            If theForm.Status Then
                theIcon.ColumnLayout = theForm.FileStructureFromEDISchema
                Return theForm.EDISchema
            End If
            End Using
        End If
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
