Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.ComponentModel.Design

Namespace AldaZo

Public Class UITypePostTransactionSQLEditor

    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle( _
        ByVal Context As ITypeDescriptorContext) _
        As UITypeEditorEditStyle

        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, _
        ByVal provider As IServiceProvider, ByVal value As Object) As Object

        ' If the instance is none of the listed connector types, both strings stay Nothing. The
        ' dialog then opens with Nothing and Nothing is returned.
        Dim strT As String
        Dim Sqlstrin As String

        ' Each connector type exposes its own PostTransactionSQL and no shared type is used here,
        ' so each one is tested and cast separately. A new connector has to be added to the read
        ' list, the accept list and the cancel list.
        If TypeOf context.Instance Is ODBCCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, ODBCCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is MSSQLCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, MSSQLCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is MySQLCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, MySQLCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is PROVCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, PROVCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is BSDBCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, BSDBCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is PGDBCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, PGDBCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is DB2CRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, DB2CRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is DB2BulkCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, DB2BulkCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is TDDNCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, TDDNCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is TDFLCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, TDFLCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is TDMLCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, TDMLCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is TDFLSACRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, TDFLSACRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is TDMLSACRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, TDMLSACRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is ODPNETCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, ODPNETCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, DBSwitchCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, DBSwitcherCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is OLEDBCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, OLEDBCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is ExcelCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, ExcelCRObjectIcon).PostTransactionSQL
        End If

        If TypeOf context.Instance Is AccessCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, AccessCRObjectIcon).PostTransactionSQL
        End If

        ' The dialog is seeded with the connector's current SQL.
        Dim dmlWindoe As New DMLSql(Sqlstrin)
        dmlWindoe.InitializeIntellisense()
        dmlWindoe.ConfigureSyntaxEditorForSQL()
        dmlWindoe.ShowDialog()
        ' On acceptance, the edited SQL is stored on the icon and also returned to the grid.
        If dmlWindoe.Status = True Then
            strT = dmlWindoe.SQL
            If TypeOf context.Instance Is ODBCCRObjectIcon Then
                DirectCast(context.Instance, ODBCCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is MSSQLCRObjectIcon Then
                DirectCast(context.Instance, MSSQLCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is MySQLCRObjectIcon Then
                DirectCast(context.Instance, MySQLCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is PROVCRObjectIcon Then
                DirectCast(context.Instance, PROVCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is BSDBCRObjectIcon Then
                DirectCast(context.Instance, BSDBCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is PGDBCRObjectIcon Then
                DirectCast(context.Instance, PGDBCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is DB2CRObjectIcon Then
                DirectCast(context.Instance, DB2CRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is DB2BulkCRObjectIcon Then
                DirectCast(context.Instance, DB2BulkCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is TDDNCRObjectIcon Then
                DirectCast(context.Instance, TDDNCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is TDFLCRObjectIcon Then
                DirectCast(context.Instance, TDFLCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is TDMLCRObjectIcon Then
                DirectCast(context.Instance, TDMLCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is TDFLSACRObjectIcon Then
                DirectCast(context.Instance, TDFLSACRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is TDMLSACRObjectIcon Then
                DirectCast(context.Instance, TDMLSACRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is ODPNETCRObjectIcon Then
                DirectCast(context.Instance, ODPNETCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
                DirectCast(context.Instance, DBSwitchCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
                DirectCast(context.Instance, DBSwitcherCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is OLEDBCRObjectIcon Then
                DirectCast(context.Instance, OLEDBCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is ExcelCRObjectIcon Then
                DirectCast(context.Instance, ExcelCRObjectIcon).PostTransactionSQL = strT
            End If

            If TypeOf context.Instance Is AccessCRObjectIcon Then
                DirectCast(context.Instance, AccessCRObjectIcon).PostTransactionSQL = strT
            End If

        Else

            ' On cancel, the current value is read again so the grid keeps the existing SQL.
            If TypeOf context.Instance Is ODBCCRObjectIcon Then
                strT = DirectCast(context.Instance, ODBCCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is MSSQLCRObjectIcon Then
                strT = DirectCast(context.Instance, MSSQLCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is MySQLCRObjectIcon Then
                strT = DirectCast(context.Instance, MySQLCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is BSDBCRObjectIcon Then
                strT = DirectCast(context.Instance, BSDBCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is PGDBCRObjectIcon Then
                strT = DirectCast(context.Instance, PGDBCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is DB2CRObjectIcon Then
                strT = DirectCast(context.Instance, DB2CRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is DB2BulkCRObjectIcon Then
                strT = DirectCast(context.Instance, DB2BulkCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is TDDNCRObjectIcon Then
                strT = DirectCast(context.Instance, TDDNCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is TDFLCRObjectIcon Then
                strT = DirectCast(context.Instance, TDFLCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is TDMLCRObjectIcon Then
                strT = DirectCast(context.Instance, TDMLCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is TDFLSACRObjectIcon Then
                strT = DirectCast(context.Instance, TDFLSACRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is TDMLSACRObjectIcon Then
                strT = DirectCast(context.Instance, TDMLSACRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is PROVCRObjectIcon Then
                strT = DirectCast(context.Instance, PROVCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is ODPNETCRObjectIcon Then
                strT = DirectCast(context.Instance, ODPNETCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
                strT = DirectCast(context.Instance, DBSwitchCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
                strT = DirectCast(context.Instance, DBSwitcherCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is OLEDBCRObjectIcon Then
                strT = DirectCast(context.Instance, OLEDBCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is ExcelCRObjectIcon Then
                strT = DirectCast(context.Instance, ExcelCRObjectIcon).PostTransactionSQL
            End If

            If TypeOf context.Instance Is AccessCRObjectIcon Then
                strT = DirectCast(context.Instance, AccessCRObjectIcon).PostTransactionSQL
            End If

        End If

        dmlWindoe.Dispose()
        ' Unlike the other editors here, this returns the SQL text itself rather than a label.
        Return strT

    End Function

    Public Overloads Overrides Function GetPaintValueSupported( _
        ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
