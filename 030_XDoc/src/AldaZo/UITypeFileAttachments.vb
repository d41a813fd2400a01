Imports System.ComponentModel
Imports System.Drawing.Design

Namespace AldaZo
''' <summary>
''' Value editor for the file attachments of a mail icon, using MailAttachmentsForm. Returns the
''' edited collection, or the old one on cancel.
''' </summary>
Public Class UITypeFileAttachments
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is MailCRObjectIcon Then
            Using theForm As New MailAttachmentsForm(CType(value, MailFileCollection), DirectCast(context.Instance, MailCRObjectIcon).Connection)
            theForm.ShowDialog()
            If theForm.Status Then
                Return theForm.Files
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
