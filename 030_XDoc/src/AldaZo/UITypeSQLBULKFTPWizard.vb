' Property-grid editor that opens GenericFTPWizard modally to edit the FTP settings of a
' MSSQLBULKCRObjectIcon. The form is pre-filled from the icon's alias, bulk insert data file and
' FTPObject. When the user accepts, the icon's FTPObject is replaced by the form's FTPInfoObject.
Namespace AldaZo
    Public Class UITypeSQLBULKFTPWizard
        Inherits System.Drawing.Design.UITypeEditor

        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            ' Using disposes the wizard when the block ends, including when an exception is
            ' thrown.
            Using theForm As New GenericFTPWizard

            ' For any other instance the wizard opens with no values filled in, and its result is
            ' discarded.
            If TypeOf context.Instance Is MSSQLBULKCRObjectIcon Then
                theForm.Alias = DirectCast(context.Instance, MSSQLBULKCRObjectIcon).Alias
                theForm.FileToFTP = DirectCast(context.Instance, MSSQLBULKCRObjectIcon).BulkInsertDataFile
                theForm.FTPServer = DirectCast(context.Instance, MSSQLBULKCRObjectIcon).FTPObject.FTPServer
                theForm.FTPServerPath = DirectCast(context.Instance, MSSQLBULKCRObjectIcon).FTPObject.FTPServerPath
                theForm.FTPUsername = DirectCast(context.Instance, MSSQLBULKCRObjectIcon).FTPObject.FTPUsername
                theForm.FTPPassword = DirectCast(context.Instance, MSSQLBULKCRObjectIcon).FTPObject.FTPPassword
                theForm.DoFTP = DirectCast(context.Instance, MSSQLBULKCRObjectIcon).FTPObject.DoFTP
            End If
            theForm.ShowDialog()
            If theForm.Status Then
                If TypeOf context.Instance Is MSSQLBULKCRObjectIcon Then
                    DirectCast(context.Instance, MSSQLBULKCRObjectIcon).FTPObject = theForm.FTPInfoObject
                End If
            End If
            End Using
            ' The fixed caption is returned whatever the outcome, so the grid shows this label
            ' instead of the FTP settings, which live on the icon itself.
            Return "FTP Wizard..."
        End Function

        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function
    End Class
End Namespace
