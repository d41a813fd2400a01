Imports System.ComponentModel
Imports System.Drawing.Design

Namespace AldaZo
''' <summary>
''' Modal editor for the key cache of the database icons, using CacheWizard on a copy of the
''' icon's CacheObj. The copy is assigned back on OK; the grid gets the icon's label.
''' </summary>
Public Class UITypeEditorCacheWizard
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        ' Every icon that uses this editor has a CacheObj property and a Cache label, so they are
        ' reached late bound rather than through one cast per icon type.
        Dim theIcon As Object = context.Instance
        Dim theForm As New CacheWizard(theIcon.CacheObj)
        theForm.ShowDialog()
        If theForm.Status Then
            theIcon.CacheObj = theForm.CacheObj
        End If
        theForm.Dispose()
        ' The label follows the cache state ("Caching Enabled..." or "Cache Wizard...").
        Return theIcon.Cache
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
