Imports System.ComponentModel
Imports System.Drawing.Design

Namespace AldaZo
''' <summary>
''' Opens the data source wizard of a memory table icon, as a double-click on the icon does when
''' double-click opens the column layout. The wizard writes its settings to the icon itself.
''' </summary>
Public Class UITypeMemoryTableWizard
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is MemoryTableCRObjectIcon Then
            Dim theIcon As MemoryTableCRObjectIcon = DirectCast(context.Instance, MemoryTableCRObjectIcon)
            Dim theWizard As New MemoryTableWizard(theIcon, UITypeParametersEditor.GetJobWorld(theIcon.XDocument))
            theWizard.ShowDialog()
            theWizard.Dispose()
        End If
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
