Namespace AldaZo


#Region "UITypeTeradataMultiloadImportTasks Class"

    ''' <summary>
    ''' Modal editor for the import tasks text of a TDML object icon, using
    ''' TeradataImportTasksBuilder.
    ''' </summary>
    Public Class UITypeTeradataMultiloadImportTasks
        Inherits System.Drawing.Design.UITypeEditor


#Region "GetEditStyle Function"

        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            ' -- Return the editor style
            Return System.Drawing.Design.UITypeEditorEditStyle.Modal

        End Function 'GetEditStyle

#End Region


#Region "EditValue Function"

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            ' -- Declare variables
            Dim theCurrentImportTasksValue As String

            ' -- Get the current import tasks
            If TypeOf context.Instance Is TDMLCRObjectIcon Then
                ' For any other instance type the builder opens with Nothing as its import tasks.
                theCurrentImportTasksValue = DirectCast(context.Instance, TDMLCRObjectIcon).ImportTasks
            End If

            ' -- Declare variables
            Dim theFormValue As String
            Dim theForm As New TeradataImportTasksBuilder

            ' -- Setup the form
            theForm.ImportTasks = theCurrentImportTasksValue

            ' -- Show the form
            theForm.ShowDialog()

            ' -- If we canceled the form nothing changed and the import tasks stay as they were. If we did not cancel then the import tasks have been changed and we need to register
            ' -- this new value with the object icon.
            If Not theForm.Status Then
                If TypeOf context.Instance Is TDMLCRObjectIcon Then
                    ' On cancel the icon is read again instead of returning the value passed in.
                    theFormValue = DirectCast(context.Instance, TDMLCRObjectIcon).ImportTasks
                End If
            Else
                ' The accepted value is returned even when the instance is not a TDML icon, in
                ' which case it is not stored anywhere.
                theFormValue = theForm.ImportTasks
                If TypeOf context.Instance Is TDMLCRObjectIcon Then
                    ' Only a TDML icon stores the new value. That is what makes the change last
                    ' beyond the grid's returned value.
                    DirectCast(context.Instance, TDMLCRObjectIcon).ImportTasks = theFormValue
                End If
            End If

            theForm.Dispose()

            ' -- Return the import tasks
            Return theFormValue
        End Function 'EditValue

#End Region


#Region "GetPaintValueSupported Function"

        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function 'GetPaintValueSupported

#End Region


    End Class 'UITypeTeradataMultiloadImportTasks

#End Region

End Namespace
