Imports System.Drawing.Design
Imports System.ComponentModel
Imports XDoc.AldaZoApplication

Namespace AldaZo
    ''' <summary>
    ''' Property-grid editor for the PreDML text of the database icon types tested in EditValue. The
    ''' SQL is edited in a modal DMLSql dialog and written straight back to the icon.
    ''' </summary>
    Public Class UITypePreDMLEditor
        Inherits System.Drawing.Design.UITypeEditor

        ''' <summary>
        ''' Modal makes the grid show an ellipsis button, which calls EditValue.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            ' The Context argument is not examined, so every property bound to this editor gets
            ' the modal style no matter which object owns it. The grid then leaves all reading and
            ' writing of the value to EditValue.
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
            If TypeOf (context.Instance) Is ODBCCRObjectIcon Then SQLstring = CType(context.Instance, ODBCCRObjectIcon).PreDML
            ' Each check re-reads context.Instance, which is the same object reference on every
            ' line. The order of these lines only matters when one instance matches more than one
            ' of the listed types.
            If TypeOf (context.Instance) Is MSSQLCRObjectIcon Then SQLstring = CType(context.Instance, MSSQLCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is MySQLCRObjectIcon Then SQLstring = CType(context.Instance, MySQLCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is MSSQLBULKCRObjectIcon Then SQLstring = CType(context.Instance, MSSQLBULKCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is BSDBCRObjectIcon Then SQLstring = CType(context.Instance, BSDBCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is PGDBCRObjectIcon Then SQLstring = CType(context.Instance, PGDBCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is PGCPCRObjectIcon Then SQLstring = CType(context.Instance, PGCPCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is DB2CRObjectIcon Then SQLstring = CType(context.Instance, DB2CRObjectIcon).PreDML
            If TypeOf (context.Instance) Is DB2BulkCRObjectIcon Then SQLstring = CType(context.Instance, DB2BulkCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is TDDNCRObjectIcon Then SQLstring = CType(context.Instance, TDDNCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is TDFLCRObjectIcon Then SQLstring = CType(context.Instance, TDFLCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is TDMLCRObjectIcon Then SQLstring = CType(context.Instance, TDMLCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is TDFLSACRObjectIcon Then SQLstring = CType(context.Instance, TDFLSACRObjectIcon).PreDML
            If TypeOf (context.Instance) Is TDMLSACRObjectIcon Then SQLstring = CType(context.Instance, TDMLSACRObjectIcon).PreDML
            If TypeOf (context.Instance) Is TDSPCRObjectIcon Then SQLstring = CType(context.Instance, TDSPCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is DB2SPCRObjectIcon Then SQLstring = CType(context.Instance, DB2SPCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is PROVCRObjectIcon Then SQLstring = CType(context.Instance, PROVCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is ODPNETCRObjectIcon Then SQLstring = CType(context.Instance, ODPNETCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is OLEDBCRObjectIcon Then SQLstring = CType(context.Instance, OLEDBCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is ExcelCRObjectIcon Then SQLstring = CType(context.Instance, ExcelCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is AccessCRObjectIcon Then SQLstring = CType(context.Instance, AccessCRObjectIcon).PreDML
            ' DBSwitchCRObjectIcon and DBSwitcherCRObjectIcon are tested as two separate types.
            ' Dropping either line makes that type open the dialog with Nothing instead of its
            ' stored text.
            If TypeOf (context.Instance) Is DBSwitchCRObjectIcon Then SQLstring = CType(context.Instance, DBSwitchCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is DBSwitcherCRObjectIcon Then SQLstring = CType(context.Instance, DBSwitcherCRObjectIcon).PreDML
            If TypeOf (context.Instance) Is NZBULKCRObjectIcon Then SQLstring = CType(context.Instance, NZBULKCRObjectIcon).PreDML
            ' The type order here mirrors the accept and cancel blocks below. Comparing the three
            ' blocks side by side shows whether a type is missing from one of them.
            If TypeOf (context.Instance) Is NZBULKSACRObjectIcon Then SQLstring = CType(context.Instance, NZBULKSACRObjectIcon).PreDML
            ' The dialog is built and configured before ShowDialog, which blocks. Everything after
            ' that line runs only once the user closes it.
            Dim DMLS As DMLSql = New DMLSql(SQLstring)
            ' Both setup calls run on the dialog after its constructor has received SQLstring and
            ' before ShowDialog. Whatever they configure is therefore already applied when the
            ' user first sees the text.
            DMLS.InitializeIntellisense()
            DMLS.ConfigureSyntaxEditorForSQL()
            ' The DialogResult returned by ShowDialog is discarded. Whether the edit counts as
            ' accepted is decided only by DMLS.Status() on the next line, so a dialog that closes
            ' normally while Status stays False is handled as a cancel.
            DMLS.ShowDialog()
            ' Only a True status counts as accepting. Any other result leaves PreDML as it was.
            If DMLS.Status() = True Then
                IC = DMLS.SQL()
                ' A Nothing result from the dialog is stored as an empty string, so accepting
                ' never writes Nothing to PreDML.
                If IC Is Nothing Then IC = ""
                ' PreDML is assigned before UpdateDMLExists on each line, so the update call sees
                ' the new text.
                If TypeOf (context.Instance) Is ODBCCRObjectIcon Then CType(context.Instance, ODBCCRObjectIcon).PreDML = IC : CType(context.Instance, ODBCCRObjectIcon).UpdateDMLExists()
                ' In a single-line If, all the colon-separated statements belong to the Then part.
                ' Both the PreDML assignment and UpdateDMLExists therefore run only for the
                ' matching type. Example: for an MSSQLCRObjectIcon, only this line acts, and every
                ' other line in this block does nothing.
                If TypeOf (context.Instance) Is MSSQLCRObjectIcon Then CType(context.Instance, MSSQLCRObjectIcon).PreDML = IC : CType(context.Instance, MSSQLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is MySQLCRObjectIcon Then CType(context.Instance, MySQLCRObjectIcon).PreDML = IC : CType(context.Instance, MySQLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is MSSQLBULKCRObjectIcon Then CType(context.Instance, MSSQLBULKCRObjectIcon).PreDML = IC : CType(context.Instance, MSSQLBULKCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is BSDBCRObjectIcon Then CType(context.Instance, BSDBCRObjectIcon).PreDML = IC : CType(context.Instance, BSDBCRObjectIcon).UpdateDMLExists()
                ' As in the read block, TypeOf also matches subclasses of a listed type. An
                ' instance that matches several lines is written and updated once for each line it
                ' matches.
                If TypeOf (context.Instance) Is PGDBCRObjectIcon Then CType(context.Instance, PGDBCRObjectIcon).PreDML = IC : CType(context.Instance, PGDBCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is PGCPCRObjectIcon Then CType(context.Instance, PGCPCRObjectIcon).PreDML = IC : CType(context.Instance, PGCPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2CRObjectIcon Then CType(context.Instance, DB2CRObjectIcon).PreDML = IC : CType(context.Instance, DB2CRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2BulkCRObjectIcon Then CType(context.Instance, DB2BulkCRObjectIcon).PreDML = IC : CType(context.Instance, DB2BulkCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDDNCRObjectIcon Then CType(context.Instance, TDDNCRObjectIcon).PreDML = IC : CType(context.Instance, TDDNCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDFLCRObjectIcon Then CType(context.Instance, TDFLCRObjectIcon).PreDML = IC : CType(context.Instance, TDFLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDMLCRObjectIcon Then CType(context.Instance, TDMLCRObjectIcon).PreDML = IC : CType(context.Instance, TDMLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDFLSACRObjectIcon Then CType(context.Instance, TDFLSACRObjectIcon).PreDML = IC : CType(context.Instance, TDFLSACRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDMLSACRObjectIcon Then CType(context.Instance, TDMLSACRObjectIcon).PreDML = IC : CType(context.Instance, TDMLSACRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDSPCRObjectIcon Then CType(context.Instance, TDSPCRObjectIcon).PreDML = IC : CType(context.Instance, TDSPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2SPCRObjectIcon Then CType(context.Instance, DB2SPCRObjectIcon).PreDML = IC : CType(context.Instance, DB2SPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is PROVCRObjectIcon Then CType(context.Instance, PROVCRObjectIcon).PreDML = IC : CType(context.Instance, PROVCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is ODPNETCRObjectIcon Then CType(context.Instance, ODPNETCRObjectIcon).PreDML = IC : CType(context.Instance, ODPNETCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is OLEDBCRObjectIcon Then CType(context.Instance, OLEDBCRObjectIcon).PreDML = IC : CType(context.Instance, OLEDBCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is ExcelCRObjectIcon Then CType(context.Instance, ExcelCRObjectIcon).PreDML = IC : CType(context.Instance, ExcelCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is AccessCRObjectIcon Then CType(context.Instance, AccessCRObjectIcon).PreDML = IC : CType(context.Instance, AccessCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DBSwitchCRObjectIcon Then CType(context.Instance, DBSwitchCRObjectIcon).PreDML = IC : CType(context.Instance, DBSwitchCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DBSwitcherCRObjectIcon Then CType(context.Instance, DBSwitcherCRObjectIcon).PreDML = IC : CType(context.Instance, DBSwitcherCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is NZBULKCRObjectIcon Then CType(context.Instance, NZBULKCRObjectIcon).PreDML = IC : CType(context.Instance, NZBULKCRObjectIcon).UpdateDMLExists()
                ' Once this block finishes, IC still holds the accepted dialog text, and that is
                ' the value the Return below hands to the grid.
                If TypeOf (context.Instance) Is NZBULKSACRObjectIcon Then CType(context.Instance, NZBULKSACRObjectIcon).PreDML = IC : CType(context.Instance, NZBULKSACRObjectIcon).UpdateDMLExists()
            Else
                ' On cancel, the value is read back from the icon rather than taken from the
                ' incoming value. This way the grid gets the current PreDML. UpdateDMLExists still
                ' runs here even though nothing was written.
                If TypeOf (context.Instance) Is ODBCCRObjectIcon Then IC = CType(context.Instance, ODBCCRObjectIcon).PreDML : CType(context.Instance, ODBCCRObjectIcon).UpdateDMLExists()
                ' Unlike the accept path, this path does not map Nothing to an empty string. An
                ' icon whose PreDML is Nothing therefore returns Nothing to the grid.
                If TypeOf (context.Instance) Is MSSQLCRObjectIcon Then IC = CType(context.Instance, MSSQLCRObjectIcon).PreDML : CType(context.Instance, MSSQLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is MySQLCRObjectIcon Then IC = CType(context.Instance, MySQLCRObjectIcon).PreDML : CType(context.Instance, MySQLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is MSSQLBULKCRObjectIcon Then IC = CType(context.Instance, MSSQLBULKCRObjectIcon).PreDML : CType(context.Instance, MSSQLBULKCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is BSDBCRObjectIcon Then IC = CType(context.Instance, BSDBCRObjectIcon).PreDML : CType(context.Instance, BSDBCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is PGDBCRObjectIcon Then IC = CType(context.Instance, PGDBCRObjectIcon).PreDML : CType(context.Instance, PGDBCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is PGCPCRObjectIcon Then IC = CType(context.Instance, PGCPCRObjectIcon).PreDML : CType(context.Instance, PGCPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2CRObjectIcon Then IC = CType(context.Instance, DB2CRObjectIcon).PreDML : CType(context.Instance, DB2CRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2BulkCRObjectIcon Then IC = CType(context.Instance, DB2BulkCRObjectIcon).PreDML : CType(context.Instance, DB2BulkCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDDNCRObjectIcon Then IC = CType(context.Instance, TDDNCRObjectIcon).PreDML : CType(context.Instance, TDDNCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDFLCRObjectIcon Then IC = CType(context.Instance, TDFLCRObjectIcon).PreDML : CType(context.Instance, TDFLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDMLCRObjectIcon Then IC = CType(context.Instance, TDMLCRObjectIcon).PreDML : CType(context.Instance, TDMLCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDFLSACRObjectIcon Then IC = CType(context.Instance, TDFLSACRObjectIcon).PreDML : CType(context.Instance, TDFLSACRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDMLSACRObjectIcon Then IC = CType(context.Instance, TDMLSACRObjectIcon).PreDML : CType(context.Instance, TDMLSACRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is TDSPCRObjectIcon Then IC = CType(context.Instance, TDSPCRObjectIcon).PreDML : CType(context.Instance, TDSPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DB2SPCRObjectIcon Then IC = CType(context.Instance, DB2SPCRObjectIcon).PreDML : CType(context.Instance, DB2SPCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is PROVCRObjectIcon Then IC = CType(context.Instance, PROVCRObjectIcon).PreDML : CType(context.Instance, PROVCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is ODPNETCRObjectIcon Then IC = CType(context.Instance, ODPNETCRObjectIcon).PreDML : CType(context.Instance, ODPNETCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is OLEDBCRObjectIcon Then IC = CType(context.Instance, OLEDBCRObjectIcon).PreDML : CType(context.Instance, OLEDBCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is ExcelCRObjectIcon Then IC = CType(context.Instance, ExcelCRObjectIcon).PreDML : CType(context.Instance, ExcelCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is AccessCRObjectIcon Then IC = CType(context.Instance, AccessCRObjectIcon).PreDML : CType(context.Instance, AccessCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is DBSwitchCRObjectIcon Then IC = CType(context.Instance, DBSwitchCRObjectIcon).PreDML : CType(context.Instance, DBSwitchCRObjectIcon).UpdateDMLExists()
                ' If a type is missing from this block, cancelling leaves IC as Nothing for it,
                ' and the grid receives Nothing instead of the icon's current PreDML.
                If TypeOf (context.Instance) Is DBSwitcherCRObjectIcon Then IC = CType(context.Instance, DBSwitcherCRObjectIcon).PreDML : CType(context.Instance, DBSwitcherCRObjectIcon).UpdateDMLExists()
                If TypeOf (context.Instance) Is NZBULKCRObjectIcon Then IC = CType(context.Instance, NZBULKCRObjectIcon).PreDML : CType(context.Instance, NZBULKCRObjectIcon).UpdateDMLExists()
                ' An instance of an unlisted type skips every line of this block as well as the
                ' accept block. No UpdateDMLExists call runs for it on either branch.
                If TypeOf (context.Instance) Is NZBULKSACRObjectIcon Then IC = CType(context.Instance, NZBULKSACRObjectIcon).PreDML : CType(context.Instance, NZBULKSACRObjectIcon).UpdateDMLExists()
            End If
            ' Dispose is reached on both branches, after the last read of Status and SQL. A new
            ' DMLSql is built on every call to EditValue, so each dialog instance serves exactly
            ' one edit.
            DMLS.Dispose()
            ' The returned value is what the grid receives. On accept it equals the text already
            ' written to the icon.
            Return IC
        End Function 'EditValue

        ''' <summary>
        ''' No preview is painted next to the value in the grid.
        ''' </summary>
        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            ' Returning False tells the grid that this editor draws no PaintValue preview, so only
            ' the PreDML text is shown in the cell. The context argument is not consulted, so the
            ' answer is the same for every icon type.
            Return False
        End Function 'GetPaintValueSupported 

    End Class
End Namespace
