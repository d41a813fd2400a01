Imports System.Drawing.Design
Imports System.ComponentModel
Imports XDoc.AldaZoApplication

Namespace AldaZo
    ''' <summary>
    ''' Property-grid editor for the PostDML text of the database icon types in EditedTypes. The
    ''' SQL is edited in a modal DMLSql dialog and written straight back to the icon.
    ''' </summary>
    Public Class UITypePostDMLEditor
        Inherits System.Drawing.Design.UITypeEditor

        ''' <summary>
        ''' Modal makes the grid show an ellipsis button, which calls EditValue.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function 'GetEditStyle

        ''' <summary>
        ''' Only the icon types in EditedTypes are read and written (late bound, each has PostDML and
        ''' UpdateDMLExists); a new icon type must be added there, or the editor silently skips it.
        ''' </summary>
        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                                            ByVal provider As System.IServiceProvider, _
                                            ByVal value As Object) As Object
            ' If context.Instance is none of the listed types, SQLstring stays Nothing and the
            ' dialog opens with that. If the dialog is then cancelled, IC also stays Nothing and
            ' Nothing is returned.
            Dim IC, SQLstring As String
            If IsEdited(context.Instance) Then SQLstring = context.Instance.PostDML
            ' The dialog is built and configured before ShowDialog, which blocks. Everything after
            ' that line runs only once the user closes it.
            Dim DMLS As DMLSql = New DMLSql(SQLstring)
            DMLS.InitializeIntellisense()
            DMLS.ConfigureSyntaxEditorForSQL()
            DMLS.ShowDialog()
            ' Only a True status counts as accepting. Any other result leaves PostDML as it was.
            If DMLS.Status() = True Then
                IC = DMLS.SQL()
                ' A Nothing result from the dialog is stored as an empty string, so accepting
                ' never writes Nothing to PostDML.
                If IC Is Nothing Then IC = ""
                ' PostDML is assigned before UpdateDMLExists, so the update call sees the new text.
                If IsEdited(context.Instance) Then context.Instance.PostDML = IC : context.Instance.UpdateDMLExists()
            Else
                ' On cancel, the value is read back from the icon rather than taken from the
                ' incoming value. This way the grid gets the current PostDML. UpdateDMLExists still
                ' runs here even though nothing was written.
                If IsEdited(context.Instance) Then IC = context.Instance.PostDML : context.Instance.UpdateDMLExists()
            End If
            DMLS.Dispose()
            ' The returned value is what the grid receives. On accept it equals the text already
            ' written to the icon.
            Return IC
        End Function 'EditValue

        Private Shared ReadOnly EditedTypes() As Type = { _
            GetType(ODBCCRObjectIcon), _
            GetType(MSSQLCRObjectIcon), _
            GetType(MySQLCRObjectIcon), _
            GetType(MSSQLBULKCRObjectIcon), _
            GetType(BSDBCRObjectIcon), _
            GetType(PGDBCRObjectIcon), _
            GetType(PGCPCRObjectIcon), _
            GetType(DB2CRObjectIcon), _
            GetType(DB2BulkCRObjectIcon), _
            GetType(TDDNCRObjectIcon), _
            GetType(TDFLCRObjectIcon), _
            GetType(TDMLCRObjectIcon), _
            GetType(TDFLSACRObjectIcon), _
            GetType(TDMLSACRObjectIcon), _
            GetType(TDSPCRObjectIcon), _
            GetType(DB2SPCRObjectIcon), _
            GetType(PROVCRObjectIcon), _
            GetType(ODPNETCRObjectIcon), _
            GetType(OLEDBCRObjectIcon), _
            GetType(ExcelCRObjectIcon), _
            GetType(AccessCRObjectIcon), _
            GetType(DBSwitchCRObjectIcon), _
            GetType(DBSwitcherCRObjectIcon), _
            GetType(NZBULKCRObjectIcon), _
            GetType(NZBULKSACRObjectIcon)}

        Private Shared Function IsEdited(ByVal Instance As Object) As Boolean
            For Each t As Type In EditedTypes
                If t.IsInstanceOfType(Instance) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' No preview is painted next to the value in the grid.
        ''' </summary>
        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function 'GetPaintValueSupported 

    End Class
End Namespace
