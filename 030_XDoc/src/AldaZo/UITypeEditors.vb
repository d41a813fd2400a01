' Property-grid editors that open modal windows to edit an icon's VB code or SQL, or to pick
' reports. Each class reports a modal edit style, so the grid offers a button that calls
' EditValue. EditValue reads the edited object from context.Instance, fills a dialog from it and
' shows it. The code and SQL editors write the result back onto the object only when the dialog's
' Status is True. Three editors return a fixed label, while the pre-transaction SQL editor returns
' the resulting SQL string.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.ComponentModel.Design

Namespace AldaZo

''' <summary>
''' Edits a join icon's pre-join VB code in a code window that shows the text between a fixed
''' function header and footer.
''' </summary>
Public Class UITypePreJoinCode

    Inherits UITypeEditor

    ''' <summary>
    ''' Holds the instance last passed to EditValue. CodeStore_Click takes no arguments, so it uses
    ''' this field to reach the icon while the code window is open.
    ''' </summary>
    Private CallingObject As Object

    ''' <summary>
    ''' The modal style makes the property grid show an ellipsis button that calls EditValue, not a
    ''' drop-down.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle( _
        ByVal Context As ITypeDescriptorContext) _
        As UITypeEditorEditStyle

        Return UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' Any other instance type skips the window. In every case the grid receives the fixed text
    ''' "Code...", not the code, which is kept in InternalPreJoinCode.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, _
        ByVal provider As IServiceProvider, ByVal value As Object) As Object

        CallingObject = context.Instance

        ' The window is built only for a JoinCRObjectIcon, but CallingObject was already set above
        ' for any instance.
        If TypeOf context.Instance Is JoinCRObjectIcon Then
            ' The window receives the icon's connection and wait time, and False as its third
            ' argument.
            Dim myCode As New CRJoin.CRJoiner.CodeWindow(DirectCast(context.Instance, JoinCRObjectIcon).Connection, DirectCast(context.Instance, JoinCRObjectIcon).WaitTime, False)
            ' The document's global variable code is given to the window before intellisense is
            ' initialized on the next line.
            myCode.GlobalVariables = DirectCast(context.Instance, JoinCRObjectIcon).XDocument.GlobalVarCode
            myCode.InitializeIntellisenseForVB()
            Dim TextArea As String = DirectCast(context.Instance, JoinCRObjectIcon).InternalPreJoinCode
            myCode.CodeText = TextArea
            myCode.DesignName = DirectCast(context.Instance, JoinCRObjectIcon).XDocument.DesignName
            ' The header declares the le parameter that CreateCodeVar registers below by name and
            ' type, so both must agree if either changes.
            myCode.HeaderText = "Public Function PreJoinCode(ByRef le As CRLogEventFunctions) As ReturnStatusTypes"
            myCode.FooterText = "End Function"
            myCode.HeaderHelp = "Code Window"
            myCode.DescriptiveHelp = "This code will be executed prior to this Join process executing."
            myCode.TreeVisible = False
            Try
                myCode.CreateCodeVar("le", "CRLogEventFunctions")
            Catch e As Exception
                'do nothing at this time. this is mainly to catch that the code var may already be defined
            End Try

            ' Routes the window's code-store request to CodeStore_Click, which forwards it through
            ' CallingObject to the icon.
            AddHandler myCode.CodeStoreClick, AddressOf CodeStore_Click
            myCode.ConfigureSyntaxEditorForVB()
            myCode.ShowDialog()
            ' Status True is the only path that writes back; otherwise the icon's code stays as it
            ' was.
            If myCode.Status = True Then
                DirectCast(context.Instance, JoinCRObjectIcon).InternalPreJoinCode = myCode.CodeText
            End If
            ' Disposed once the modal window closes. A new window and a new handler are created on
            ' every edit.
            myCode.Dispose()
        End If

        Return "Code..."

    End Function

    ''' <summary>
    ''' Does nothing when the last edited instance was not a JoinCRObjectIcon, including before any
    ''' EditValue call, when CallingObject is Nothing.
    ''' </summary>
    Public Sub CodeStore_Click()
        If TypeOf CallingObject Is JoinCRObjectIcon Then
            Dim ri As JoinCRObjectIcon = DirectCast(CallingObject, JoinCRObjectIcon)
            ri.CodeStore_Click()
        End If
    End Sub

    ''' <summary>
    ''' False tells the grid not to draw a small value preview beside the property.
    ''' </summary>
    Public Overloads Overrides Function GetPaintValueSupported( _
        ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Edits the PreTransactionSQL property that many database icon types share, using a SQL editor
''' window.
''' </summary>
Public Class UITypePreTransactionSQLEditor

    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle( _
        ByVal Context As ITypeDescriptorContext) _
        As UITypeEditorEditStyle

        Return UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' The three blocks below test the same nineteen icon types with separate If statements, not
    ''' ElseIf, so every test runs; the blocks differ only in order. If the instance matches none of
    ''' them, the window opens with Nothing and the method returns Nothing.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, _
        ByVal provider As IServiceProvider, ByVal value As Object) As Object

        Dim strT As String
        Dim Sqlstrin As String

        ' Reads the current SQL to seed the editor window.
        If TypeOf context.Instance Is ODBCCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, ODBCCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is MSSQLCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, MSSQLCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is MySQLCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, MySQLCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is PROVCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, PROVCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is BSDBCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, BSDBCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is PGDBCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, PGDBCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is DB2CRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, DB2CRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is DB2BulkCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, DB2BulkCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is TDDNCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, TDDNCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is TDFLCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, TDFLCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is TDMLCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, TDMLCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is TDFLSACRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, TDFLSACRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is TDMLSACRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, TDMLSACRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is ODPNETCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, ODPNETCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, DBSwitchCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, DBSwitcherCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is OLEDBCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, OLEDBCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is ExcelCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, ExcelCRObjectIcon).PreTransactionSQL
        End If

        If TypeOf context.Instance Is AccessCRObjectIcon Then
            Sqlstrin = DirectCast(context.Instance, AccessCRObjectIcon).PreTransactionSQL
        End If

        ' Intellisense is initialized and the editor configured for SQL before the modal
        ' ShowDialog call.
        Dim dmlWindoe As New DMLSql(Sqlstrin)
        dmlWindoe.InitializeIntellisense()
        dmlWindoe.ConfigureSyntaxEditorForSQL()
        dmlWindoe.ShowDialog()
        ' On accept, the edited text is stored on the icon and also returned, so the grid sees the
        ' new value.
        If dmlWindoe.Status = True Then
            strT = dmlWindoe.SQL
            If TypeOf context.Instance Is ODBCCRObjectIcon Then
                DirectCast(context.Instance, ODBCCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is MSSQLCRObjectIcon Then
                DirectCast(context.Instance, MSSQLCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is MySQLCRObjectIcon Then
                DirectCast(context.Instance, MySQLCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is PROVCRObjectIcon Then
                DirectCast(context.Instance, PROVCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is BSDBCRObjectIcon Then
                DirectCast(context.Instance, BSDBCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is PGDBCRObjectIcon Then
                DirectCast(context.Instance, PGDBCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is DB2CRObjectIcon Then
                DirectCast(context.Instance, DB2CRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is DB2BulkCRObjectIcon Then
                DirectCast(context.Instance, DB2BulkCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is TDDNCRObjectIcon Then
                DirectCast(context.Instance, TDDNCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is TDFLCRObjectIcon Then
                DirectCast(context.Instance, TDFLCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is TDMLCRObjectIcon Then
                DirectCast(context.Instance, TDMLCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is TDFLSACRObjectIcon Then
                DirectCast(context.Instance, TDFLSACRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is TDMLSACRObjectIcon Then
                DirectCast(context.Instance, TDMLSACRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is ODPNETCRObjectIcon Then
                DirectCast(context.Instance, ODPNETCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
                DirectCast(context.Instance, DBSwitchCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
                DirectCast(context.Instance, DBSwitcherCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is OLEDBCRObjectIcon Then
                DirectCast(context.Instance, OLEDBCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is ExcelCRObjectIcon Then
                DirectCast(context.Instance, ExcelCRObjectIcon).PreTransactionSQL = strT
            End If

            If TypeOf context.Instance Is AccessCRObjectIcon Then
                DirectCast(context.Instance, AccessCRObjectIcon).PreTransactionSQL = strT
            End If

        Else

            ' On cancel, the current property value is read again and returned, so the grid gets
            ' back what the icon already holds.
            If TypeOf context.Instance Is ODBCCRObjectIcon Then
                strT = DirectCast(context.Instance, ODBCCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is MSSQLCRObjectIcon Then
                strT = DirectCast(context.Instance, MSSQLCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is MySQLCRObjectIcon Then
                strT = DirectCast(context.Instance, MySQLCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is BSDBCRObjectIcon Then
                strT = DirectCast(context.Instance, BSDBCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is PGDBCRObjectIcon Then
                strT = DirectCast(context.Instance, PGDBCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is DB2CRObjectIcon Then
                strT = DirectCast(context.Instance, DB2CRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is DB2BulkCRObjectIcon Then
                strT = DirectCast(context.Instance, DB2BulkCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is TDDNCRObjectIcon Then
                strT = DirectCast(context.Instance, TDDNCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is TDFLCRObjectIcon Then
                strT = DirectCast(context.Instance, TDFLCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is TDMLCRObjectIcon Then
                strT = DirectCast(context.Instance, TDMLCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is TDFLSACRObjectIcon Then
                strT = DirectCast(context.Instance, TDFLSACRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is TDMLSACRObjectIcon Then
                strT = DirectCast(context.Instance, TDMLSACRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is PROVCRObjectIcon Then
                strT = DirectCast(context.Instance, PROVCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is ODPNETCRObjectIcon Then
                strT = DirectCast(context.Instance, ODPNETCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
                strT = DirectCast(context.Instance, DBSwitchCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
                strT = DirectCast(context.Instance, DBSwitcherCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is OLEDBCRObjectIcon Then
                strT = DirectCast(context.Instance, OLEDBCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is ExcelCRObjectIcon Then
                strT = DirectCast(context.Instance, ExcelCRObjectIcon).PreTransactionSQL
            End If

            If TypeOf context.Instance Is AccessCRObjectIcon Then
                strT = DirectCast(context.Instance, AccessCRObjectIcon).PreTransactionSQL
            End If

        End If

        ' Disposed on both paths, after the result has been copied into strT.
        dmlWindoe.Dispose()
        Return strT

    End Function

    Public Overloads Overrides Function GetPaintValueSupported( _
        ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Opens the report-selection window for a WRL icon.
''' </summary>
Public Class UITypeRetailLinkDialog

    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle( _
        ByVal Context As ITypeDescriptorContext) _
        As UITypeEditorEditStyle

        Return UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' context.Instance must be a WRLCRObjectIcon with a non-Nothing XDocument. A failed cast or a
    ''' Nothing document raises an exception, which is shown in a message box instead of reaching
    ''' the grid.
    ''' </summary>
    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, _
        ByVal provider As IServiceProvider, ByVal value As Object) As Object

        Dim Retaillink As RetailLinkMain = Nothing
        Dim thisDocument As XDocument = Nothing

        Try
            thisDocument = DirectCast(context.Instance, WRLCRObjectIcon).XDocument

            Dim ThisWRL As WRLCRObjectIcon = DirectCast(context.Instance, WRLCRObjectIcon)
            ' The icon itself is handed to the window, and no result is read back here, so any
            ' change is made through that reference.
            Retaillink = New RetailLinkMain(ThisWRL, thisDocument.ConnectionPointer, thisDocument.ServerWaitTime)
            Retaillink.ShowDialog()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Error")
        Finally
            ' CleanUp runs only when construction got far enough to assign Retaillink, whether or
            ' not ShowDialog threw.
            If Not Retaillink Is Nothing Then
                Retaillink.CleanUp()
                Retaillink = Nothing
            End If

        End Try

        ' The fixed label is returned on every path, including after an error.
        Return "Select Reports..."

    End Function

    Public Overloads Overrides Function GetPaintValueSupported( _
        ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Edits a RunSQL icon's SQL statements in a dialog that also receives a connection string, a
''' database type and, when one can be built, a job world.
''' </summary>
Public Class UITypeRunSQLDialog

    Inherits UITypeEditor

    Public Overloads Overrides Function GetEditStyle( _
        ByVal Context As ITypeDescriptorContext) _
        As UITypeEditorEditStyle

        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, _
        ByVal provider As IServiceProvider, ByVal value As Object) As Object

        Dim SQLStuff As SQLStatementCollection
        Dim RunSQLWindow As RunSQLsDialog
        Dim Sqlstrin As String = ""
        Dim ConnString As String = ""
        Dim DBType As String = ""
        Dim thisJobWorld As LanraTor.LanraTor.CRJobWorld = Nothing

        ' Looks up the document's application domain by name among CurrentAppDomains and takes the
        ' first match. For names A and B with AppDomain B, index 1 is chosen, and its m_FilePath
        ' is passed to CRJobWorld with the document's Filename. No match, a Nothing list or
        ' document, or any exception leaves thisJobWorld Nothing, and the dialog then receives
        ' Nothing.
        Try
            If Not DirectCast(context.Instance, CRObjectIcon).XDocument Is Nothing Then
                Dim ac As LanraTor.LanraTor.CRApplicationDomain = Nothing
                If Not DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains Is Nothing Then
                    For i As Integer = 0 To DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains.GetUpperBound(0)
                        If DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains(i).m_ApplicationDomainName = DirectCast(context.Instance, CRObjectIcon).XDocument.AppDomain Then
                            ac = DirectCast(context.Instance, CRObjectIcon).XDocument.CurrentAppDomains(i)
                            Exit For
                        End If
                    Next
                End If
                If Not ac Is Nothing Then
                    thisJobWorld = New LanraTor.LanraTor.CRJobWorld(DirectCast(context.Instance, CRObjectIcon).XDocument.Filename, DirectCast(context.Instance, CRObjectIcon).XDocument.AppDomain, ac.m_FilePath)
                End If
            End If
        Catch ex As Exception
            thisJobWorld = Nothing
        End Try

        ' Connection details come from the icon's own members only when it is a
        ' RunSQLCRObjectIcon; otherwise ConnString and DBType stay empty strings.
        If TypeOf context.Instance Is RunSQLCRObjectIcon Then
            SQLStuff = DirectCast(context.Instance, RunSQLCRObjectIcon).SQL
            ConnString = DirectCast(context.Instance, RunSQLCRObjectIcon).BuildConnectString()
            DBType = DirectCast(context.Instance, RunSQLCRObjectIcon).DBTypeFromObject

        End If

        ' This line and those below cast to RunSQLCRObjectIcon without a type test, so the method
        ' requires that type; any other instance throws InvalidCastException here.
        RunSQLWindow = New RunSQLsDialog(DirectCast(context.Instance, RunSQLCRObjectIcon).XDocument.ConnectionPointer, _
                                         DirectCast(context.Instance, RunSQLCRObjectIcon).XDocument.ServerWaitTime, _
                                         DirectCast(context.Instance, RunSQLCRObjectIcon).SQL, DBType, ConnString, thisJobWorld)

        ' DbType is shown by its enum name through ToString.
        RunSQLWindow.lblDatabaseType.Text = "Database Type: " + DirectCast(context.Instance, RunSQLCRObjectIcon).DbType.ToString
        ' For OleDb or Odbc the label shows DataProvider; for every other DbType it shows Server.
        If DirectCast(context.Instance, RunSQLCRObjectIcon).DbType = RunSQLCRObjectIcon.RunSQLDBTypes.OleDb Or DirectCast(context.Instance, RunSQLCRObjectIcon).DbType = RunSQLCRObjectIcon.RunSQLDBTypes.Odbc Then
            RunSQLWindow.lblConnection.Text = "Connection: " + DirectCast(context.Instance, RunSQLCRObjectIcon).DataProvider

        Else
            RunSQLWindow.lblConnection.Text = "Connection: " + DirectCast(context.Instance, RunSQLCRObjectIcon).Server


        End If


        RunSQLWindow.ShowDialog()
        ' Only an accepted dialog replaces the icon's statement collection with the dialog's.
        If RunSQLWindow.Status = True Then
            If TypeOf context.Instance Is RunSQLCRObjectIcon Then
                DirectCast(context.Instance, RunSQLCRObjectIcon).SQL = RunSQLWindow.SQL
            End If
        End If

        RunSQLWindow.Dispose()
        ' Returns a fixed label; the statements themselves are kept on the icon.
        Return "SQL Dialog..."

    End Function

    Public Overloads Overrides Function GetPaintValueSupported( _
        ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
