Imports System.Drawing.Design
Imports System.ComponentModel
Imports XDoc.AldaZoApplication

Namespace AldaZo
    ''' <summary>
    ''' Property-grid editor for the PostDML text of the database icon types tested in EditValue. The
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
        ''' Each type check is a separate If. A new icon type must be added to all three lists
        ''' (read, accept, cancel), or that path silently skips it.
        ''' </summary>
        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                                            ByVal provider As System.IServiceProvider, _
                                            ByVal value As Object) As Object
            ' If context.Instance is none of the listed types, SQLstring stays Nothing and the
            ' dialog opens with that. If the dialog is then cancelled, IC also stays Nothing and
            ' Nothing is returned.
            Dim IC, SQLstring As String
            If TypeOf (context.Instance) Is ODBCCRObjectIcon Then SQLstring = CType(context.Instance, ODBCCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is MSSQLCRObjectIcon Then SQLstring = CType(context.Instance, MSSQLCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is MySQLCRObjectIcon Then SQLstring = CType(context.Instance, MySQLCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is MSSQLBULKCRObjectIcon Then SQLstring = CType(context.Instance, MSSQLBULKCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is BSDBCRObjectIcon Then SQLstring = CType(context.Instance, BSDBCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is PGDBCRObjectIcon Then SQLstring = CType(context.Instance, PGDBCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is PGCPCRObjectIcon Then SQLstring = CType(context.Instance, PGCPCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is DB2CRObjectIcon Then SQLstring = CType(context.Instance, DB2CRObjectIcon).PostDML
            If TypeOf (context.Instance) Is DB2BulkCRObjectIcon Then SQLstring = CType(context.Instance, DB2BulkCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is TDDNCRObjectIcon Then SQLstring = CType(context.Instance, TDDNCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is TDFLCRObjectIcon Then SQLstring = CType(context.Instance, TDFLCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is TDMLCRObjectIcon Then SQLstring = CType(context.Instance, TDMLCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is TDFLSACRObjectIcon Then SQLstring = CType(context.Instance, TDFLSACRObjectIcon).PostDML
            If TypeOf (context.Instance) Is TDMLSACRObjectIcon Then SQLstring = CType(context.Instance, TDMLSACRObjectIcon).PostDML
            If TypeOf (context.Instance) Is TDSPCRObjectIcon Then SQLstring = CType(context.Instance, TDSPCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is DB2SPCRObjectIcon Then SQLstring = CType(context.Instance, DB2SPCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is PROVCRObjectIcon Then SQLstring = CType(context.Instance, PROVCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is ODPNETCRObjectIcon Then SQLstring = CType(context.Instance, ODPNETCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is OLEDBCRObjectIcon Then SQLstring = CType(context.Instance, OLEDBCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is ExcelCRObjectIcon Then SQLstring = CType(context.Instance, ExcelCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is AccessCRObjectIcon Then SQLstring = CType(context.Instance, AccessCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is DBSwitchCRObjectIcon Then SQLstring = CType(context.Instance, DBSwitchCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is DBSwitcherCRObjectIcon Then SQLstring = CType(context.Instance, DBSwitcherCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is NZBULKCRObjectIcon Then SQLstring = CType(context.Instance, NZBULKCRObjectIcon).PostDML
            If TypeOf (context.Instance) Is NZBULKSACRObjectIcon Then SQLstring = CType(context.Instance, NZBULKSACRObjectIcon).PostDML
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
                ' PostDML is assigned before UpdateDMLExists on each line, so the update call sees
                ' the new text.
                If TypeOf (context.Instance) Is ODBCCRObjectIcon Then CType(context.Instance, ODBCCRObjectIcon).PostDML = IC : CType(context.Instance, ODBCCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is MSSQLCRObjectIcon Then CType(context.Instance, MSSQLCRObjectIcon).PostDML = IC : CType(context.Instance, MSSQLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is MySQLCRObjectIcon Then CType(context.Instance, MySQLCRObjectIcon).PostDML = IC : CType(context.Instance, MySQLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is MSSQLBULKCRObjectIcon Then CType(context.Instance, MSSQLBULKCRObjectIcon).PostDML = IC : CType(context.Instance, MSSQLBULKCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is BSDBCRObjectIcon Then CType(context.Instance, BSDBCRObjectIcon).PostDML = IC : CType(context.Instance, BSDBCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is PGDBCRObjectIcon Then CType(context.Instance, PGDBCRObjectIcon).PostDML = IC : CType(context.Instance, PGDBCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is PGCPCRObjectIcon Then CType(context.Instance, PGCPCRObjectIcon).PostDML = IC : CType(context.Instance, PGCPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2CRObjectIcon Then CType(context.Instance, DB2CRObjectIcon).PostDML = IC : CType(context.Instance, DB2CRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2BulkCRObjectIcon Then CType(context.Instance, DB2BulkCRObjectIcon).PostDML = IC : CType(context.Instance, DB2BulkCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDDNCRObjectIcon Then CType(context.Instance, TDDNCRObjectIcon).PostDML = IC : CType(context.Instance, TDDNCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDFLCRObjectIcon Then CType(context.Instance, TDFLCRObjectIcon).PostDML = IC : CType(context.Instance, TDFLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDMLCRObjectIcon Then CType(context.Instance, TDMLCRObjectIcon).PostDML = IC : CType(context.Instance, TDMLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDFLSACRObjectIcon Then CType(context.Instance, TDFLSACRObjectIcon).PostDML = IC : CType(context.Instance, TDFLSACRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDMLSACRObjectIcon Then CType(context.Instance, TDMLSACRObjectIcon).PostDML = IC : CType(context.Instance, TDMLSACRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDSPCRObjectIcon Then CType(context.Instance, TDSPCRObjectIcon).PostDML = IC : CType(context.Instance, TDSPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2SPCRObjectIcon Then CType(context.Instance, DB2SPCRObjectIcon).PostDML = IC : CType(context.Instance, DB2SPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is PROVCRObjectIcon Then CType(context.Instance, PROVCRObjectIcon).PostDML = IC : CType(context.Instance, PROVCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is ODPNETCRObjectIcon Then CType(context.Instance, ODPNETCRObjectIcon).PostDML = IC : CType(context.Instance, ODPNETCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is OLEDBCRObjectIcon Then CType(context.Instance, OLEDBCRObjectIcon).PostDML = IC : CType(context.Instance, OLEDBCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is ExcelCRObjectIcon Then CType(context.Instance, ExcelCRObjectIcon).PostDML = IC : CType(context.Instance, ExcelCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is AccessCRObjectIcon Then CType(context.Instance, AccessCRObjectIcon).PostDML = IC : CType(context.Instance, AccessCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DBSwitchCRObjectIcon Then CType(context.Instance, DBSwitchCRObjectIcon).PostDML = IC : CType(context.Instance, DBSwitchCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DBSwitcherCRObjectIcon Then CType(context.Instance, DBSwitcherCRObjectIcon).PostDML = IC : CType(context.Instance, DBSwitcherCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is NZBULKCRObjectIcon Then CType(context.Instance, NZBULKCRObjectIcon).PostDML = IC : CType(context.Instance, NZBULKCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is NZBULKSACRObjectIcon Then CType(context.Instance, NZBULKSACRObjectIcon).PostDML = IC : CType(context.Instance, NZBULKSACRObjectIcon).UpdateDMLExists()
            Else
                ' On cancel, the value is read back from the icon rather than taken from the
                ' incoming value. This way the grid gets the current PostDML. UpdateDMLExists still
                ' runs here even though nothing was written.
                If TypeOf (context.Instance) Is ODBCCRObjectIcon Then IC = CType(context.Instance, ODBCCRObjectIcon).PostDML : CType(context.Instance, ODBCCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is MSSQLCRObjectIcon Then IC = CType(context.Instance, MSSQLCRObjectIcon).PostDML : CType(context.Instance, MSSQLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is MySQLCRObjectIcon Then IC = CType(context.Instance, MySQLCRObjectIcon).PostDML : CType(context.Instance, MySQLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is MSSQLBULKCRObjectIcon Then IC = CType(context.Instance, MSSQLBULKCRObjectIcon).PostDML : CType(context.Instance, MSSQLBULKCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is BSDBCRObjectIcon Then IC = CType(context.Instance, BSDBCRObjectIcon).PostDML : CType(context.Instance, BSDBCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is PGDBCRObjectIcon Then IC = CType(context.Instance, PGDBCRObjectIcon).PostDML : CType(context.Instance, PGDBCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is PGCPCRObjectIcon Then IC = CType(context.Instance, PGCPCRObjectIcon).PostDML : CType(context.Instance, PGCPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2CRObjectIcon Then IC = CType(context.Instance, DB2CRObjectIcon).PostDML : CType(context.Instance, DB2CRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2BulkCRObjectIcon Then IC = CType(context.Instance, DB2BulkCRObjectIcon).PostDML : CType(context.Instance, DB2BulkCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDDNCRObjectIcon Then IC = CType(context.Instance, TDDNCRObjectIcon).PostDML : CType(context.Instance, TDDNCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDFLCRObjectIcon Then IC = CType(context.Instance, TDFLCRObjectIcon).PostDML : CType(context.Instance, TDFLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDMLCRObjectIcon Then IC = CType(context.Instance, TDMLCRObjectIcon).PostDML : CType(context.Instance, TDMLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDFLSACRObjectIcon Then IC = CType(context.Instance, TDFLSACRObjectIcon).PostDML : CType(context.Instance, TDFLSACRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDMLSACRObjectIcon Then IC = CType(context.Instance, TDMLSACRObjectIcon).PostDML : CType(context.Instance, TDMLSACRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDSPCRObjectIcon Then IC = CType(context.Instance, TDSPCRObjectIcon).PostDML : CType(context.Instance, TDSPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2SPCRObjectIcon Then IC = CType(context.Instance, DB2SPCRObjectIcon).PostDML : CType(context.Instance, DB2SPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is PROVCRObjectIcon Then IC = CType(context.Instance, PROVCRObjectIcon).PostDML : CType(context.Instance, PROVCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is ODPNETCRObjectIcon Then IC = CType(context.Instance, ODPNETCRObjectIcon).PostDML : CType(context.Instance, ODPNETCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is OLEDBCRObjectIcon Then IC = CType(context.Instance, OLEDBCRObjectIcon).PostDML : CType(context.Instance, OLEDBCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is ExcelCRObjectIcon Then IC = CType(context.Instance, ExcelCRObjectIcon).PostDML : CType(context.Instance, ExcelCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is AccessCRObjectIcon Then IC = CType(context.Instance, AccessCRObjectIcon).PostDML : CType(context.Instance, AccessCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DBSwitchCRObjectIcon Then IC = CType(context.Instance, DBSwitchCRObjectIcon).PostDML : CType(context.Instance, DBSwitchCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DBSwitcherCRObjectIcon Then IC = CType(context.Instance, DBSwitcherCRObjectIcon).PostDML : CType(context.Instance, DBSwitcherCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is NZBULKCRObjectIcon Then IC = CType(context.Instance, NZBULKCRObjectIcon).PostDML : CType(context.Instance, NZBULKCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is NZBULKSACRObjectIcon Then IC = CType(context.Instance, NZBULKSACRObjectIcon).PostDML : CType(context.Instance, NZBULKSACRObjectIcon).UpdateDMLExists()
            End If
            ' The returned value is what the grid receives. On accept it equals the text already
            ' written to the icon.
            Return IC
        End Function 'EditValue

        ''' <summary>
        ''' No preview is painted next to the value in the grid.
        ''' </summary>
        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function 'GetPaintValueSupported 

    End Class
End Namespace
