Imports System.ComponentModel
Imports System.Drawing.Design

Namespace AldaZo
''' <summary>
''' Value editor for a sign-on (SignOn on the data icons, UserName on the FTP icon) together with
''' the hidden Password property of the same icon, using UserPasswordForm. The password is written
''' to the icon; the user name is returned to the grid, or the old value on cancel.
''' </summary>
Public Class UITypeUserPassEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        ' Every icon that uses this editor has a String Password property, so it is reached late
        ' bound rather than through one cast per icon type.
        Dim theIcon As Object = context.Instance
        Dim theUser As String = ""
        Dim thePassword As String = ""

        If value IsNot Nothing Then theUser = CStr(value)
        If theIcon.Password IsNot Nothing Then thePassword = CStr(theIcon.Password)
        Using theForm As New UserPasswordForm(theUser, thePassword)
        theForm.ShowDialog()
        If theForm.Status Then
            theIcon.Password = theForm.Password
            Return theForm.UserName
        End If
        End Using
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
