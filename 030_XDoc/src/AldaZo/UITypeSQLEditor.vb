Namespace AldaZo
    ''' <summary>
    ''' Modal editor for the SELECT text of query-based object icons. Each supported type gives
    ''' SQLWindow its WHERE text, HAVING text and a lock flag. On accept it receives SQLSelect,
    ''' WhereClause and HavingClause back.
    ''' </summary>
    Public Class UITypeSQLEditor
        Inherits System.Drawing.Design.UITypeEditor

        ''' <summary>
        ''' Returning Modal makes the property grid show an ellipsis button for this property and
        ''' call EditValue when it is clicked. No drop-down is offered.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return System.Drawing.Design.UITypeEditorEditStyle.Modal
        End Function

        ''' <summary>
        ''' Returns the edited SQL on accept, or the icon's current SQLSelect on cancel. A new icon
        ''' type needs a block in all three sections: setup, accept and cancel. Otherwise its edits
        ''' are dropped or its cancel value is lost.
        ''' </summary>
        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            ' Declared without a value, so it starts as Nothing. The accept branch always assigns
            ' it. The cancel branch assigns it only through one of the per-type blocks.
            Dim theReturnValue As String
            ' The window receives the edited instance in its constructor, before any WHERE, HAVING
            ' or lock value is assigned below. Instance is read from context directly, so context
            ' must not be Nothing.
            Dim theForm As New SQLWindow(context.Instance)

            ' Handle Proprietary WHERE, HAVING, and GENERATE SQL options for specific object types
            If TypeOf context.Instance Is ODBCCRObjectIcon Then
                ' Each type block is a separate If rather than ElseIf, and TypeOf also matches
                ' derived classes. An instance that passes two tests therefore runs both blocks,
                ' and the later block's values win. Within a block the icon is cast again for
                ' every property read.
                theForm.WhereText = DirectCast(context.Instance, ODBCCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, ODBCCRObjectIcon).HavingClause
                ' The window is unlocked only when GenerateSQL is No. Every other setting locks
                ' it.
                If DirectCast(context.Instance, ODBCCRObjectIcon).GenerateSQL = ODBCCRObjectIcon.ODBCSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            If TypeOf context.Instance Is OLEDBCRObjectIcon Then
                ' Clauses are assigned as the icon holds them, with no trimming or defaulting, so
                ' a Nothing or blank clause reaches the form unchanged.
                theForm.WhereText = DirectCast(context.Instance, OLEDBCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, OLEDBCRObjectIcon).HavingClause
                ' The lock rule is the same for every type that has a GenerateSQL setting: No
                ' unlocks, anything else locks.
                If DirectCast(context.Instance, OLEDBCRObjectIcon).GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            If TypeOf context.Instance Is ExcelCRObjectIcon Then
                ' Apart from the cast type, this setup matches the OLE DB block line for line.
                theForm.WhereText = DirectCast(context.Instance, ExcelCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, ExcelCRObjectIcon).HavingClause
                ' Excel is compared against the OLE DB enum, so its GenerateSQL value is read as
                ' an OLEDBCRObjectIcon.OleDbSQLGenerate.
                If DirectCast(context.Instance, ExcelCRObjectIcon).GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            If TypeOf context.Instance Is AccessCRObjectIcon Then
                ' Access reads the same three properties as every other type that can be unlocked:
                ' WhereClause, HavingClause and GenerateSQL.
                theForm.WhereText = DirectCast(context.Instance, AccessCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, AccessCRObjectIcon).HavingClause
                ' Access also uses the OLE DB enum for the No comparison.
                If DirectCast(context.Instance, AccessCRObjectIcon).GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            If TypeOf context.Instance Is MSSQLCRObjectIcon Then
                theForm.WhereText = DirectCast(context.Instance, MSSQLCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, MSSQLCRObjectIcon).HavingClause
                ' Example: an MSSQL icon whose GenerateSQL is No opens with IsLocked False, and
                ' any other MSSQLSQLGenerate value gives IsLocked True. The same holds for each
                ' following type that has its own enum.
                If DirectCast(context.Instance, MSSQLCRObjectIcon).GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            If TypeOf context.Instance Is MySQLCRObjectIcon Then
                theForm.WhereText = DirectCast(context.Instance, MySQLCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, MySQLCRObjectIcon).HavingClause
                If DirectCast(context.Instance, MySQLCRObjectIcon).GenerateSQL = MySQLCRObjectIcon.MySQLSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            If TypeOf context.Instance Is BSDBCRObjectIcon Then
                ' Example: a BSDB icon with GenerateSQL No, a WhereClause and an empty
                ' HavingClause opens unlocked. WHERE shows the icon's clause and HAVING is blank.
                theForm.WhereText = DirectCast(context.Instance, BSDBCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, BSDBCRObjectIcon).HavingClause
                If DirectCast(context.Instance, BSDBCRObjectIcon).GenerateSQL = BSDBCRObjectIcon.BSDBSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            If TypeOf context.Instance Is PGDBCRObjectIcon Then
                ' PGDB and PGCP are separate types handled differently. PGDB gets the usual clause
                ' copy and lock rule, and PGCP gets the fixed setup that follows.
                theForm.WhereText = DirectCast(context.Instance, PGDBCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, PGDBCRObjectIcon).HavingClause
                If DirectCast(context.Instance, PGDBCRObjectIcon).GenerateSQL = PGDBCRObjectIcon.PGDBSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            ' PGCP has no WHERE or HAVING here. Both start empty and the window is always locked,
            ' whatever the icon holds.
            If TypeOf context.Instance Is PGCPCRObjectIcon Then
                theForm.WhereText = ""
                theForm.HavingText = ""
                theForm.IsLocked = True
            End If

            If TypeOf context.Instance Is DB2CRObjectIcon Then
                ' DB2 follows the common pattern, with its own DB2SQLGenerate enum deciding the
                ' lock.
                theForm.WhereText = DirectCast(context.Instance, DB2CRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, DB2CRObjectIcon).HavingClause
                If DirectCast(context.Instance, DB2CRObjectIcon).GenerateSQL = DB2CRObjectIcon.DB2SQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            If TypeOf context.Instance Is TDDNCRObjectIcon Then
                theForm.WhereText = DirectCast(context.Instance, TDDNCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, TDDNCRObjectIcon).HavingClause
                If DirectCast(context.Instance, TDDNCRObjectIcon).GenerateSQL = TDDNCRObjectIcon.TDDNSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            If TypeOf context.Instance Is PROVCRObjectIcon Then
                ' The PROV block differs from its neighbours only in the cast type and in the
                ' PROVSQLGenerate enum used for the No test.
                theForm.WhereText = DirectCast(context.Instance, PROVCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, PROVCRObjectIcon).HavingClause
                If DirectCast(context.Instance, PROVCRObjectIcon).GenerateSQL = PROVCRObjectIcon.PROVSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            If TypeOf context.Instance Is ODPNETCRObjectIcon Then
                theForm.WhereText = DirectCast(context.Instance, ODPNETCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, ODPNETCRObjectIcon).HavingClause
                If DirectCast(context.Instance, ODPNETCRObjectIcon).GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            ' DBSwitch and DBSwitcher are separate types, each compared against its own enum.
            If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
                theForm.WhereText = DirectCast(context.Instance, DBSwitchCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, DBSwitchCRObjectIcon).HavingClause
                If DirectCast(context.Instance, DBSwitchCRObjectIcon).GenerateSQL = DBSwitchCRObjectIcon.DBSwitchSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
                ' A DBSwitcher icon is compared only with DBSwitcherSQLGenerate.No. The DBSwitch
                ' enum in the block above plays no part for it.
                theForm.WhereText = DirectCast(context.Instance, DBSwitcherCRObjectIcon).WhereClause
                theForm.HavingText = DirectCast(context.Instance, DBSwitcherCRObjectIcon).HavingClause
                If DirectCast(context.Instance, DBSwitcherCRObjectIcon).GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.No Then
                    theForm.IsLocked = False
                Else
                    theForm.IsLocked = True
                End If
            End If

            ' The dialog is shown for any instance, including one that matched no block above. It
            ' then opens with the form's own defaults.
            theForm.ShowDialog()

            ' Acceptance is read from the form's Status property, and the DialogResult returned by
            ' ShowDialog is not used. Every form property read below happens after the window has
            ' closed and before it is disposed.
            If theForm.Status Then
                ' On accept the form's SQLText is returned for every instance type, even one that
                ' none of the blocks below writes to.
                theReturnValue = theForm.SQLText

                ' The WHERE and HAVING texts are written back as the form holds them and replace
                ' the icon's clauses. They are written after SQLSelect, in the same order for
                ' every type.
                If TypeOf context.Instance Is ODBCCRObjectIcon Then
                    ' SQLSelect is written directly onto the icon, and the same text is also
                    ' returned. The icon therefore holds the edited SQL whether or not the caller
                    ' applies the return value.
                    DirectCast(context.Instance, ODBCCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, ODBCCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, ODBCCRObjectIcon).HavingClause = theForm.HavingText
                End If

                ' As in setup, an instance that passes several TypeOf tests is written by each
                ' matching block in turn. The same form values land each time, so the outcome does
                ' not depend on which block runs last.
                If TypeOf context.Instance Is OLEDBCRObjectIcon Then
                    DirectCast(context.Instance, OLEDBCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, OLEDBCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, OLEDBCRObjectIcon).HavingClause = theForm.HavingText
                End If

                If TypeOf context.Instance Is ExcelCRObjectIcon Then
                    DirectCast(context.Instance, ExcelCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, ExcelCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, ExcelCRObjectIcon).HavingClause = theForm.HavingText
                End If

                If TypeOf context.Instance Is AccessCRObjectIcon Then
                    ' For Access, as for every type except PGCP, WHERE and HAVING are written back
                    ' whatever IsLocked value the form was opened with.
                    DirectCast(context.Instance, AccessCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, AccessCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, AccessCRObjectIcon).HavingClause = theForm.HavingText
                End If

                If TypeOf context.Instance Is MSSQLCRObjectIcon Then
                    DirectCast(context.Instance, MSSQLCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, MSSQLCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, MSSQLCRObjectIcon).HavingClause = theForm.HavingText
                End If

                If TypeOf context.Instance Is MySQLCRObjectIcon Then
                    DirectCast(context.Instance, MySQLCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, MySQLCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, MySQLCRObjectIcon).HavingClause = theForm.HavingText
                End If

                If TypeOf context.Instance Is BSDBCRObjectIcon Then
                    DirectCast(context.Instance, BSDBCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, BSDBCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, BSDBCRObjectIcon).HavingClause = theForm.HavingText
                End If


                If TypeOf context.Instance Is PGDBCRObjectIcon Then
                    ' PGDB writes all three properties, unlike PGCP just below, which writes only
                    ' SQLSelect.
                    DirectCast(context.Instance, PGDBCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, PGDBCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, PGDBCRObjectIcon).HavingClause = theForm.HavingText
                End If


                ' Only SQLSelect is written for PGCP. The blank WHERE and HAVING shown in the form
                ' are discarded, and the icon's clauses are left untouched.
                If TypeOf context.Instance Is PGCPCRObjectIcon Then
                    DirectCast(context.Instance, PGCPCRObjectIcon).SQLSelect = theForm.SQLText
                End If

                If TypeOf context.Instance Is DB2CRObjectIcon Then
                    ' The write order matches the setup order, and each type's block is
                    ' independent. Placing a new type anywhere in the sequence does not change
                    ' what the others write.
                    DirectCast(context.Instance, DB2CRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, DB2CRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, DB2CRObjectIcon).HavingClause = theForm.HavingText
                End If

                If TypeOf context.Instance Is TDDNCRObjectIcon Then
                    DirectCast(context.Instance, TDDNCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, TDDNCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, TDDNCRObjectIcon).HavingClause = theForm.HavingText
                End If

                If TypeOf context.Instance Is PROVCRObjectIcon Then
                    DirectCast(context.Instance, PROVCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, PROVCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, PROVCRObjectIcon).HavingClause = theForm.HavingText
                End If

                If TypeOf context.Instance Is ODPNETCRObjectIcon Then
                    DirectCast(context.Instance, ODPNETCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, ODPNETCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, ODPNETCRObjectIcon).HavingClause = theForm.HavingText
                End If

                If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
                    DirectCast(context.Instance, DBSwitchCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, DBSwitchCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, DBSwitchCRObjectIcon).HavingClause = theForm.HavingText
                End If


                If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
                    ' DBSwitcher writes to its own three properties only. Nothing here touches a
                    ' DBSwitch icon, even though the names are close.
                    DirectCast(context.Instance, DBSwitcherCRObjectIcon).SQLSelect = theForm.SQLText
                    DirectCast(context.Instance, DBSwitcherCRObjectIcon).WhereClause = theForm.WhereText
                    DirectCast(context.Instance, DBSwitcherCRObjectIcon).HavingClause = theForm.HavingText
                End If
            Else
                ' On cancel nothing is written. The icon's stored SQLSelect is returned so the
                ' grid value stays as it was.
                If TypeOf context.Instance Is ODBCCRObjectIcon Then
                    ' Each cancel block reads SQLSelect back from the icon rather than returning
                    ' the incoming value argument. The result is therefore whatever the icon
                    ' currently stores, which the accept branch has not changed on this path.
                    theReturnValue = DirectCast(context.Instance, ODBCCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is OLEDBCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, OLEDBCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is ExcelCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, ExcelCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is AccessCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, AccessCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is MSSQLCRObjectIcon Then
                    ' Only SQLSelect is read on cancel. The icon's WhereClause and HavingClause
                    ' are neither read nor reset here.
                    theReturnValue = DirectCast(context.Instance, MSSQLCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is MySQLCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, MySQLCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is BSDBCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, BSDBCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is PGDBCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, PGDBCRObjectIcon).SQLSelect
                End If

                ' PGCP returns its SQLSelect on cancel like the other types, even though its setup
                ' differs.
                If TypeOf context.Instance Is PGCPCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, PGCPCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is DB2CRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, DB2CRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is TDDNCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, TDDNCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is PROVCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, PROVCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is ODPNETCRObjectIcon Then
                    theReturnValue = DirectCast(context.Instance, ODPNETCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
                    ' Like every cancel block, this one only reads from the icon, so cancelling
                    ' leaves the instance exactly as it was before the dialog opened.
                    theReturnValue = DirectCast(context.Instance, DBSwitchCRObjectIcon).SQLSelect
                End If

                If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
                    ' If no block in this branch matched, theReturnValue is still Nothing after
                    ' this point, and Nothing is what EditValue returns.
                    theReturnValue = DirectCast(context.Instance, DBSwitcherCRObjectIcon).SQLSelect
                End If
            End If
            ' The form is disposed only after all of its values have been read. A form shown with
            ' ShowDialog is hidden, not disposed, when it closes, so this call releases it.
            theForm.Dispose()
            ' Example: accepting with SQLText "SELECT a FROM t" returns that text and also stores
            ' it in SQLSelect. Cancelling on the same icon returns the SQLSelect it already held.
            Return theReturnValue
        End Function

        ''' <summary>
        ''' False tells the property grid not to paint a small value preview beside the property
        ''' text, so no preview is drawn for this editor.
        ''' </summary>
        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function
    End Class
End Namespace
