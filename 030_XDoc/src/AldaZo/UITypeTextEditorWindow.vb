' Shows a modal text editor for a TDMLCRObjectIcon's custom script, seeded with its script or,
' when blank, a starter script. Confirmed text is written back to the object and returned;
' otherwise its existing script is returned.
Namespace AldaZo
Public Class UITypeTextEditorWindow
    Inherits System.Drawing.Design.UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle

        ' Modal makes the property grid offer an ellipsis button that runs EditValue.
        Return Drawing.Design.UITypeEditorEditStyle.Modal

    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        Dim oFrm As New TextEditorWindow
        Dim sRet As String

        If TypeOf context.Instance Is TDMLCRObjectIcon Then

            oFrm.WindowTitle = "Custom Script"
            ' A Nothing script becomes an empty string so the Trim check below can run.
            If (CType(context.Instance, TDMLCRObjectIcon).CustomScript Is Nothing) Then
                CType(context.Instance, TDMLCRObjectIcon).CustomScript = ""
            End If
            If CType(context.Instance, TDMLCRObjectIcon).CustomScript.Trim = "" Then
                oFrm.EditorText = CType(context.Instance, TDMLCRObjectIcon).BuildStarterScript()
            Else
                oFrm.EditorText = CType(context.Instance, TDMLCRObjectIcon).CustomScript
            End If

        End If

        oFrm.ShowDialog()

        ' A true Status marks a confirmed edit.
        If oFrm.Status Then
            sRet = oFrm.EditorText
            If TypeOf context.Instance Is TDMLCRObjectIcon Then

                CType(context.Instance, TDMLCRObjectIcon).CustomScript = sRet
            End If
        Else
            If TypeOf context.Instance Is TDMLCRObjectIcon Then

                sRet = CType(context.Instance, TDMLCRObjectIcon).CustomScript
            End If
        End If

        ' The form is disposed only after its text has been read.
        oFrm.Dispose()

        Return sRet

    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean

        ' No preview of the value is painted in the grid.
        Return False

    End Function

End Class
End Namespace
