' Supplies modal property-grid editors for the designer's object icons. Each editor opens a dialog
' seeded from the selected icon, and on confirmation writes the result back into that icon. It
' then returns a value that the property grid stores in the edited property. The create-table
' editor and the code editor find the icon's concrete type by testing against a list of classes
' with TypeOf, then reach its members through CType. Adding a new icon class means adding it to
' every list inside that editor. Otherwise that class quietly falls through with default values.
Imports System.ComponentModel
Imports System.Drawing.Design


Namespace AldaZo
    ''' <summary>
    ''' Edits the create-table SQL of database-target icons, together with their drop-table flag, in
    ''' a DMLSql dialog that is switched into create-table mode.
    ''' </summary>
    Public Class UITypeCreateTableEditor : Inherits UITypeEditor
        ''' <summary>
        ''' Modal makes the property grid show an ellipsis button, and clicking it calls EditValue.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        ''' <summary>
        ''' Runs in three phases over the same list of icon types, in the same order: read the
        ''' icon's state, run the dialog, then either write back and return the new SQL or return
        ''' the icon's stored SQL unchanged. The incoming value argument is never read, so the
        ''' icon's CreateTable property is the only source of the starting text.
        ''' </summary>
        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            ' Stays empty when the dialog is cancelled and the instance matches none of the listed
            ' types, so the property receives an empty string.
            Dim resultSQL As String = ""
            Dim currentSQL As String = ""
            ' Despite its name, this local carries the icon's DropTable flag into the dialog, not
            ' the create-table text.
            Dim CreateTable As Boolean
            ' Column layout handed to the dialog as its file structure. It stays Nothing for an
            ' unmatched instance.
            Dim CFS As CRFs.CRStructure.CRFileStructure = Nothing
            Dim m As DMLSql
            ' Receives the icon's TableName and is passed to the dialog, but it is never written
            ' back.
            Dim SSGT As String = ""
            ' These are separate If blocks, not ElseIf. An instance matching several checks keeps
            ' the values from the last matching block. An instance matching none leaves currentSQL and
            ' SSGT empty, CreateTable False and CFS Nothing, and the dialog still opens with that
            ' empty state.
            If TypeOf context.Instance Is ODBCCRObjectIcon Then
                ' Each matching block copies the same four members: CreateTable text, DropTable
                ' flag, ColumnLayout and TableName.
                currentSQL = CType(context.Instance, ODBCCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, ODBCCRObjectIcon).DropTable
                CFS = CType(context.Instance, ODBCCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, ODBCCRObjectIcon).TableName
            End If
            If TypeOf context.Instance Is MSSQLCRObjectIcon Then
                currentSQL = CType(context.Instance, MSSQLCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, MSSQLCRObjectIcon).DropTable
                CFS = CType(context.Instance, MSSQLCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, MSSQLCRObjectIcon).TableName
            End If
            If TypeOf context.Instance Is MySQLCRObjectIcon Then
                currentSQL = CType(context.Instance, MySQLCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, MySQLCRObjectIcon).DropTable
                CFS = CType(context.Instance, MySQLCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, MySQLCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is MSSQLBULKCRObjectIcon Then
                currentSQL = CType(context.Instance, MSSQLBULKCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, MSSQLBULKCRObjectIcon).DropTable
                CFS = CType(context.Instance, MSSQLBULKCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, MSSQLBULKCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is DB2CRObjectIcon Then
                currentSQL = CType(context.Instance, DB2CRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, DB2CRObjectIcon).DropTable
                CFS = CType(context.Instance, DB2CRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, DB2CRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is DB2BulkCRObjectIcon Then
                currentSQL = CType(context.Instance, DB2BulkCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, DB2BulkCRObjectIcon).DropTable
                CFS = CType(context.Instance, DB2BulkCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, DB2BulkCRObjectIcon).TableName
            End If


            If TypeOf context.Instance Is TDDNCRObjectIcon Then
                currentSQL = CType(context.Instance, TDDNCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, TDDNCRObjectIcon).DropTable
                CFS = CType(context.Instance, TDDNCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, TDDNCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is BSDBCRObjectIcon Then
                currentSQL = CType(context.Instance, BSDBCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, BSDBCRObjectIcon).DropTable
                CFS = CType(context.Instance, BSDBCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, BSDBCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is PGDBCRObjectIcon Then
                currentSQL = CType(context.Instance, PGDBCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, PGDBCRObjectIcon).DropTable
                CFS = CType(context.Instance, PGDBCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, PGDBCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is PGCPCRObjectIcon Then
                currentSQL = CType(context.Instance, PGCPCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, PGCPCRObjectIcon).DropTable
                CFS = CType(context.Instance, PGCPCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, PGCPCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is TDFLCRObjectIcon Then
                currentSQL = CType(context.Instance, TDFLCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, TDFLCRObjectIcon).DropTable
                CFS = CType(context.Instance, TDFLCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, TDFLCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is TDMLCRObjectIcon Then
                currentSQL = CType(context.Instance, TDMLCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, TDMLCRObjectIcon).DropTable
                CFS = CType(context.Instance, TDMLCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, TDMLCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is TDFLSACRObjectIcon Then
                currentSQL = CType(context.Instance, TDFLSACRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, TDFLSACRObjectIcon).DropTable
                CFS = CType(context.Instance, TDFLSACRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, TDFLSACRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is TDMLSACRObjectIcon Then
                currentSQL = CType(context.Instance, TDMLSACRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, TDMLSACRObjectIcon).DropTable
                CFS = CType(context.Instance, TDMLSACRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, TDMLSACRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is PROVCRObjectIcon Then
                currentSQL = CType(context.Instance, PROVCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, PROVCRObjectIcon).DropTable
                CFS = CType(context.Instance, PROVCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, PROVCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is ODPNETCRObjectIcon Then
                currentSQL = CType(context.Instance, ODPNETCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, ODPNETCRObjectIcon).DropTable
                CFS = CType(context.Instance, ODPNETCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, ODPNETCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is OLEDBCRObjectIcon Then
                currentSQL = CType(context.Instance, OLEDBCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, OLEDBCRObjectIcon).DropTable
                CFS = CType(context.Instance, OLEDBCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, OLEDBCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is ExcelCRObjectIcon Then
                currentSQL = CType(context.Instance, ExcelCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, ExcelCRObjectIcon).DropTable
                CFS = CType(context.Instance, ExcelCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, ExcelCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is AccessCRObjectIcon Then
                currentSQL = CType(context.Instance, AccessCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, AccessCRObjectIcon).DropTable
                CFS = CType(context.Instance, AccessCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, AccessCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
                currentSQL = CType(context.Instance, DBSwitchCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, DBSwitchCRObjectIcon).DropTable
                CFS = CType(context.Instance, DBSwitchCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, DBSwitchCRObjectIcon).TableName
            End If

            If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
                currentSQL = CType(context.Instance, DBSwitcherCRObjectIcon).CreateTable
                CreateTable = CType(context.Instance, DBSwitcherCRObjectIcon).DropTable
                CFS = CType(context.Instance, DBSwitcherCRObjectIcon).ColumnLayout
                SSGT = CType(context.Instance, DBSwitcherCRObjectIcon).TableName
            End If

            ' The dialog is built with the current SQL as its starting text, so the user edits the
            ' existing statement rather than starting from blank.
            m = New DMLSql(currentSQL)
            ' Intellisense is set up before the editor is configured for SQL, and both happen
            ' before the dialog is shown.
            m.InitializeIntellisense()
            m.ConfigureSyntaxEditorForSQL()
            ' Create-table mode, together with the drop flag, file structure and table name, must
            ' be set before ShowDialog. The dialog is modal, so nothing can be passed in once it
            ' is open.
            m.ForCreateTable = True
            m.DropTable = CreateTable
            ' May be Nothing when no listed type matched.
            m.FileStructure = CFS
            m.TableName = SSGT
            m.ShowDialog()
            ' Status True means the user confirmed. Any other outcome takes the Else branch,
            ' leaving the icon untouched.
            If m.Status = True Then
                ' The confirmed SQL becomes both the icon's new CreateTable value and the return
                ' value. The grid then writes it into the same property again, and the two agree.
                resultSQL = m.SQL
                If TypeOf context.Instance Is ODBCCRObjectIcon Then
                    CType(context.Instance, ODBCCRObjectIcon).CreateTable = resultSQL
                    ' Only the SQL and the drop flag flow back. Changes to column layout or table
                    ' name made in the dialog, if any, are not copied to the icon.
                    CType(context.Instance, ODBCCRObjectIcon).DropTable = m.DropTable
                End If
                If TypeOf context.Instance Is MSSQLCRObjectIcon Then
                    CType(context.Instance, MSSQLCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, MSSQLCRObjectIcon).DropTable = m.DropTable
                End If
                If TypeOf context.Instance Is MySQLCRObjectIcon Then
                    CType(context.Instance, MySQLCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, MySQLCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is MSSQLBULKCRObjectIcon Then
                    CType(context.Instance, MSSQLBULKCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, MSSQLBULKCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is DB2CRObjectIcon Then
                    CType(context.Instance, DB2CRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, DB2CRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is DB2BulkCRObjectIcon Then
                    CType(context.Instance, DB2BulkCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, DB2BulkCRObjectIcon).DropTable = m.DropTable
                End If


                If TypeOf context.Instance Is TDDNCRObjectIcon Then
                    CType(context.Instance, TDDNCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, TDDNCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is BSDBCRObjectIcon Then
                    CType(context.Instance, BSDBCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, BSDBCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is PGDBCRObjectIcon Then
                    CType(context.Instance, PGDBCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, PGDBCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is PGCPCRObjectIcon Then
                    CType(context.Instance, PGCPCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, PGCPCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is TDFLCRObjectIcon Then
                    CType(context.Instance, TDFLCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, TDFLCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is TDMLCRObjectIcon Then
                    CType(context.Instance, TDMLCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, TDMLCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is TDFLSACRObjectIcon Then
                    CType(context.Instance, TDFLSACRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, TDFLSACRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is TDMLSACRObjectIcon Then
                    CType(context.Instance, TDMLSACRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, TDMLSACRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is PROVCRObjectIcon Then
                    CType(context.Instance, PROVCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, PROVCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is ODPNETCRObjectIcon Then
                    CType(context.Instance, ODPNETCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, ODPNETCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is OLEDBCRObjectIcon Then
                    CType(context.Instance, OLEDBCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, OLEDBCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is ExcelCRObjectIcon Then
                    CType(context.Instance, ExcelCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, ExcelCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is AccessCRObjectIcon Then
                    CType(context.Instance, AccessCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, AccessCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
                    CType(context.Instance, DBSwitchCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, DBSwitchCRObjectIcon).DropTable = m.DropTable
                End If

                If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
                    CType(context.Instance, DBSwitcherCRObjectIcon).CreateTable = resultSQL
                    CType(context.Instance, DBSwitcherCRObjectIcon).DropTable = m.DropTable
                End If

            Else
                ' On cancel the icon's current CreateTable text is re-read and returned, so the
                ' property grid keeps the old value instead of receiving an empty string.
                If TypeOf context.Instance Is ODBCCRObjectIcon Then
                    resultSQL = CType(context.Instance, ODBCCRObjectIcon).CreateTable
                End If
                If TypeOf context.Instance Is MSSQLCRObjectIcon Then
                    resultSQL = CType(context.Instance, MSSQLCRObjectIcon).CreateTable
                End If
                If TypeOf context.Instance Is MySQLCRObjectIcon Then
                    resultSQL = CType(context.Instance, MySQLCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is MSSQLBULKCRObjectIcon Then
                    resultSQL = CType(context.Instance, MSSQLBULKCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is DB2CRObjectIcon Then
                    resultSQL = CType(context.Instance, DB2CRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is DB2BulkCRObjectIcon Then
                    resultSQL = CType(context.Instance, DB2BulkCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is TDDNCRObjectIcon Then
                    resultSQL = CType(context.Instance, TDDNCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is BSDBCRObjectIcon Then
                    resultSQL = CType(context.Instance, BSDBCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is PGDBCRObjectIcon Then
                    resultSQL = CType(context.Instance, PGDBCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is PGCPCRObjectIcon Then
                    resultSQL = CType(context.Instance, PGCPCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is TDFLCRObjectIcon Then
                    resultSQL = CType(context.Instance, TDFLCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is TDMLCRObjectIcon Then
                    resultSQL = CType(context.Instance, TDMLCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is TDFLSACRObjectIcon Then
                    resultSQL = CType(context.Instance, TDFLSACRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is TDMLSACRObjectIcon Then
                    resultSQL = CType(context.Instance, TDMLSACRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is PROVCRObjectIcon Then
                    resultSQL = CType(context.Instance, PROVCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is ODPNETCRObjectIcon Then
                    resultSQL = CType(context.Instance, ODPNETCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is OLEDBCRObjectIcon Then
                    resultSQL = CType(context.Instance, OLEDBCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is ExcelCRObjectIcon Then
                    resultSQL = CType(context.Instance, ExcelCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is AccessCRObjectIcon Then
                    resultSQL = CType(context.Instance, AccessCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is DBSwitchCRObjectIcon Then
                    resultSQL = CType(context.Instance, DBSwitchCRObjectIcon).CreateTable
                End If

                If TypeOf context.Instance Is DBSwitcherCRObjectIcon Then
                    resultSQL = CType(context.Instance, DBSwitcherCRObjectIcon).CreateTable
                End If

            End If
            ' Disposal comes after m.SQL and m.DropTable have been read, so the dialog's results
            ' are already taken before its resources are released.
            m.Dispose()
            ' For example, if the user confirms "CREATE TABLE T (A INT)", that exact string is
            ' returned. If the user cancels, the icon's previous SQL is returned.
            Return resultSQL
        End Function

        ''' <summary>
        ''' False stops the property grid from drawing a small preview box beside the value.
        ''' </summary>
        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Declares a modal edit style for the additional-includes property, so the grid shows an
    ''' ellipsis button for it.
    ''' </summary>
    Public Class UITypeAdditionalIncludesEditor : Inherits UITypeEditor
        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            Dim Temp As ArrayList = Nothing
            Dim result As String
            Dim ai As AdditionalImports = Nothing

            Return result
        End Function
        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Opens a VB code window for batch-sequence icons. The window is given a function header and
    ''' footer that match how the icon's code is wrapped, and confirmed code is stored in the icon's
    ''' NonVisibleCode.
    ''' </summary>
    Public Class UITypeCodeEditor : Inherits UITypeEditor
        ''' <summary>
        ''' Holds the icon being edited, so the parameterless CodeStore_Click handler can reach it
        ''' after the code window raises its event. It is overwritten on each EditValue call.
        ''' </summary>
        Private CallingObject As Object
        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        ''' <summary>
        ''' Handles five icon types, each in its own If block with the same sequence: read the code,
        ''' alias, connection, wait time and design name, build a CodeWindow, show it, and store the
        ''' code if confirmed. Only the header text, the help text and the Batch-only prepend
        ''' differ.
        ''' </summary>
        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

            ' Saved before any dialog opens, because CodeStore_Click may be invoked while the
            ' modal window is showing.
            CallingObject = context.Instance

            ' Plain batch icons get a function named Batch_ plus the alias, returning a
            ' ReturnStatusTypes value, rather than a Boolean condition.
            If TypeOf context.Instance Is BatchCRObjectIcon Then
                Dim Code As String = CType(context.Instance, BatchCRObjectIcon).NonVisibleCode
                Dim Alias1 As String = CType(context.Instance, BatchCRObjectIcon).Alias
                Dim ConnectionObject As PelreTo.PririRia.SmartConnection = CType(context.Instance, BatchCRObjectIcon).Connection
                Dim WaitTime As Integer = CType(context.Instance, BatchCRObjectIcon).WaitTime
                Dim DesignName As String = CType(context.Instance, BatchCRObjectIcon).XDocument.DesignName
                ' The window is built with the icon's own connection and wait time, so it runs
                ' against the same data source the icon uses.
                Dim template As CRJoin.CRJoiner.CodeWindow = New CRJoin.CRJoiner.CodeWindow(ConnectionObject, WaitTime, False)
                template.InitializeIntellisenseForVB()
                Dim temp As String = ""
                ' InStr returns 0 when the declaration text is absent, and only then is a
                ' declaration line queued for prepending. The check is an exact, case-sensitive
                ' substring match.
                If InStr(Code, "Dim Prc As CRProcess") = 0 Then
                    temp = "Dim Prc As CRProcess" & vbCrLf
                End If

                If temp <> "" Then
                    ' For example, Code "x = 1" becomes "Dim Prc As CRProcess", a CRLf, a blank
                    ' line, then "x = 1". The declaration line already ends in vbCrLf, and a
                    ' second vbCrLf is added. Code that already contains the declaration is left
                    ' unchanged.
                    Code = temp & vbCrLf & Code
                End If
                template.CodeText = Code
                template.DesignName = DesignName
                ' The alias is used here without trimming. The other four blocks call Trim, so an
                ' alias with spaces produces a header name containing those spaces only for plain
                ' batch icons.
                template.HeaderText = "Public Function Batch_" & Alias1 & "(ByRef le As CRLogEventFunctions) As ReturnStatusTypes"
                template.FooterText = "End Function"
                template.HeaderHelp = "Code Window"
                template.DescriptiveHelp = "Batch code to execute within this job."
                template.TreeVisible = False
                ' Any exception from declaring the "le" variable is swallowed, so the window still
                ' opens without that variable registered.
                Try
                    template.CreateCodeVar("le", "CRLogEventFunctions")
                Catch ex As Exception

                End Try
                ' The handler is attached to this editor instance, and the click is forwarded
                ' through CallingObject to the icon being edited.
                AddHandler template.CodeStoreClick, AddressOf CodeStore_Click
                template.ConfigureSyntaxEditorForVB()
                ' ShowDialog blocks until the window closes. Status is read afterwards to decide
                ' whether to keep the edit.
                template.ShowDialog()
                If template.Status = True Then
                    ' Only the body text is stored. The header and footer are supplied fresh on
                    ' every edit from the alias.
                    CType(context.Instance, BatchCRObjectIcon).NonVisibleCode = template.CodeText
                End If
                ' The window is disposed whether or not the edit was confirmed.
                template.Dispose()
            End If

            ' Sequence If icons wrap their code in a Boolean function that receives the current
            ' status by reference.
            If TypeOf context.Instance Is BATCHIfCRObjectIcon Then
                Dim Code As String = CType(context.Instance, BATCHIfCRObjectIcon).NonVisibleCode
                Dim Alias1 As String = CType(context.Instance, BATCHIfCRObjectIcon).Alias
                Dim ConnectionObject As PelreTo.PririRia.SmartConnection = CType(context.Instance, BATCHIfCRObjectIcon).Connection
                Dim WaitTime As Integer = CType(context.Instance, BATCHIfCRObjectIcon).WaitTime
                Dim DesignName As String = CType(context.Instance, BATCHIfCRObjectIcon).XDocument.DesignName
                Dim template As CRJoin.CRJoiner.CodeWindow = New CRJoin.CRJoiner.CodeWindow(ConnectionObject, WaitTime, False)
                template.InitializeIntellisenseForVB()
                template.CodeText = Code
                template.DesignName = DesignName
                ' For example, alias " Step1 " is trimmed, giving the function name Step1_IF.
                template.HeaderText = "Public Function " & Alias1.Trim & "_IF(ByRef le As CRLogEventFunctions, ByRef CurrentStatus As ReturnStatusTypes) As Boolean"
                template.FooterText = "End Function"
                template.HeaderHelp = "Code Window"
                template.DescriptiveHelp = "Sequence If statement.  Return True or False"
                template.TreeVisible = False
                Try
                    template.CreateCodeVar("le", "CRLogEventFunctions")
                Catch ex As Exception

                End Try
                AddHandler template.CodeStoreClick, AddressOf CodeStore_Click
                template.ConfigureSyntaxEditorForVB()
                template.ShowDialog()
                If template.Status = True Then
                    CType(context.Instance, BATCHIfCRObjectIcon).NonVisibleCode = template.CodeText
                End If
                template.Dispose()
            End If

            ' Else If icons use the same Boolean shape as If icons, with the suffix _ELSEIF.
            If TypeOf context.Instance Is BATCHElseIfCRObjectIcon Then
                Dim Code As String = CType(context.Instance, BATCHElseIfCRObjectIcon).NonVisibleCode
                Dim Alias1 As String = CType(context.Instance, BATCHElseIfCRObjectIcon).Alias
                Dim ConnectionObject As PelreTo.PririRia.SmartConnection = CType(context.Instance, BATCHElseIfCRObjectIcon).Connection
                Dim WaitTime As Integer = CType(context.Instance, BATCHElseIfCRObjectIcon).WaitTime
                Dim DesignName As String = CType(context.Instance, BATCHElseIfCRObjectIcon).XDocument.DesignName
                Dim template As CRJoin.CRJoiner.CodeWindow = New CRJoin.CRJoiner.CodeWindow(ConnectionObject, WaitTime, False)
                template.InitializeIntellisenseForVB()
                template.CodeText = Code
                template.DesignName = DesignName
                ' For example, alias "Check" produces the function name Check_ELSEIF.
                template.HeaderText = "Public Function " & Alias1.Trim & "_ELSEIF(ByRef le As CRLogEventFunctions, ByRef CurrentStatus As ReturnStatusTypes) As Boolean"
                template.FooterText = "End Function"
                template.HeaderHelp = "Code Window"
                template.DescriptiveHelp = "Sequence Else If statement.  Return True or False"
                template.TreeVisible = False
                Try
                    template.CreateCodeVar("le", "CRLogEventFunctions")
                Catch ex As Exception

                End Try
                AddHandler template.CodeStoreClick, AddressOf CodeStore_Click
                template.ConfigureSyntaxEditorForVB()
                template.ShowDialog()
                If template.Status = True Then
                    CType(context.Instance, BATCHElseIfCRObjectIcon).NonVisibleCode = template.CodeText
                End If
                template.Dispose()
            End If

            ' Loop-logic icons supply code whose Boolean result decides whether the loop
            ' continues.
            If TypeOf context.Instance Is BATCHLoopLogicCRObjectIcon Then
                Dim Code As String = CType(context.Instance, BATCHLoopLogicCRObjectIcon).NonVisibleCode
                Dim Alias1 As String = CType(context.Instance, BATCHLoopLogicCRObjectIcon).Alias
                Dim ConnectionObject As PelreTo.PririRia.SmartConnection = CType(context.Instance, BATCHLoopLogicCRObjectIcon).Connection
                Dim WaitTime As Integer = CType(context.Instance, BATCHLoopLogicCRObjectIcon).WaitTime
                Dim DesignName As String = CType(context.Instance, BATCHLoopLogicCRObjectIcon).XDocument.DesignName
                Dim template As CRJoin.CRJoiner.CodeWindow = New CRJoin.CRJoiner.CodeWindow(ConnectionObject, WaitTime, False)
                template.InitializeIntellisenseForVB()
                template.CodeText = Code
                template.DesignName = DesignName
                ' For example, alias "Loop1" produces the function name Loop1_LoopControl.
                template.HeaderText = "Public Function " & Alias1.Trim & "_LoopControl(ByRef le As CRLogEventFunctions, ByRef CurrentStatus As ReturnStatusTypes) As Boolean"
                template.FooterText = "End Function"
                template.HeaderHelp = "Code Window"
                template.DescriptiveHelp = "Loop control code to determine if the loop should continue or stop looping.  Return True or False"
                template.TreeVisible = False
                Try
                    template.CreateCodeVar("le", "CRLogEventFunctions")
                Catch ex As Exception

                End Try
                AddHandler template.CodeStoreClick, AddressOf CodeStore_Click
                template.ConfigureSyntaxEditorForVB()
                template.ShowDialog()
                If template.Status = True Then
                    CType(context.Instance, BATCHLoopLogicCRObjectIcon).NonVisibleCode = template.CodeText
                End If
                template.Dispose()
            End If

            ' Job icons supply a Boolean run condition under the suffix _Condition.
            If TypeOf context.Instance Is BATCHJobCRObjectIcon Then
                Dim Code As String = CType(context.Instance, BATCHJobCRObjectIcon).NonVisibleCode
                Dim Alias1 As String = CType(context.Instance, BATCHJobCRObjectIcon).Alias
                Dim ConnectionObject As PelreTo.PririRia.SmartConnection = CType(context.Instance, BATCHJobCRObjectIcon).Connection
                Dim WaitTime As Integer = CType(context.Instance, BATCHJobCRObjectIcon).WaitTime
                Dim DesignName As String = CType(context.Instance, BATCHJobCRObjectIcon).XDocument.DesignName
                Dim template As CRJoin.CRJoiner.CodeWindow = New CRJoin.CRJoiner.CodeWindow(ConnectionObject, WaitTime, False)
                template.InitializeIntellisenseForVB()
                template.CodeText = Code
                template.DesignName = DesignName
                ' For example, alias "Nightly" produces the function name Nightly_Condition.
                template.HeaderText = "Public Function " & Alias1.Trim & "_Condition(ByRef le As CRLogEventFunctions, ByRef CurrentStatus As ReturnStatusTypes) As Boolean"
                template.FooterText = "End Function"
                template.HeaderHelp = "Code Window"
                template.DescriptiveHelp = "Run Job condition code.  Return True or False"
                template.TreeVisible = False
                Try
                    template.CreateCodeVar("le", "CRLogEventFunctions")
                Catch ex As Exception

                End Try
                AddHandler template.CodeStoreClick, AddressOf CodeStore_Click
                template.ConfigureSyntaxEditorForVB()
                template.ShowDialog()
                If template.Status = True Then
                    CType(context.Instance, BATCHJobCRObjectIcon).NonVisibleCode = template.CodeText
                End If
                template.Dispose()
            End If

            ' The fixed text "Code..." is returned in every case, including cancel and unmatched
            ' types. The grid therefore shows a placeholder, while the real code lives only in
            ' NonVisibleCode.
            Return "Code..."
        End Function


        ''' <summary>
        ''' Forwards the code window's CodeStoreClick event to a CodeStore_Click method on the icon
        ''' currently being edited.
        ''' </summary>
        Public Sub CodeStore_Click()
            Try
                Dim temp As Object = CallingObject
                ' Converting to the object's own runtime type returns the same object, and the
                ' call that follows is resolved at run time.
                temp = Convert.ChangeType(temp, temp.GetType)
                ' Late-bound call: the member is looked up by name on the icon at run time. A type
                ' without a public CodeStore_Click raises an exception, which the Catch below
                ' shows to the user.
                temp.CodeStore_Click()
            Catch ex As Exception
                ' A Nothing CallingObject also ends up here, because GetType on Nothing throws.
                ' The error becomes a message box instead of propagating into the designer.
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            End Try
        End Sub

        ''' <summary>
        ''' False stops the property grid from painting a value preview.
        ''' </summary>
        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Edits free text on icons in a CommentsForm. Mail icons edit their Memo under the title "Mail
    ''' Body", and every other CRObjectIcon edits Comments under the title "Comments".
    ''' </summary>
    Public Class UITypeCommentsEditor : Inherits UITypeEditor
        Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        ''' <summary>
        ''' Follows the same read, show, then write-back-or-reread pattern as the create-table
        ''' editor, with the Mail test nested inside the CRObjectIcon test each time.
        ''' </summary>
        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            Dim result As String
            Dim cf As New CommentsForm
            ' An instance that is not a CRObjectIcon opens the form with its default comments and
            ' title, and nothing is written back afterwards.
            If TypeOf context.Instance Is CRObjectIcon Then
                ' This branch is reached only when the instance also passed the CRObjectIcon test.
                ' The more specific Mail test is checked first, so Mail icons never fall to the
                ' Comments branch.
                If TypeOf context.Instance Is MailCRObjectIcon Then
                    cf.Comments = CType(context.Instance, MailCRObjectIcon).Memo
                    cf.Text = "Mail Body"
                Else
                    cf.Comments = CType(context.Instance, CRObjectIcon).Comments
                    cf.Text = "Comments"
                End If

            End If
            ' The form is modal, so the comments and title must be set before this call.
            cf.ShowDialog()
            ' A True status means confirmed. Otherwise the stored text is re-read below, leaving
            ' the property unchanged.
            If cf.Status Then
                If TypeOf context.Instance Is CRObjectIcon Then
                    If TypeOf context.Instance Is MailCRObjectIcon Then
                        CType(context.Instance, MailCRObjectIcon).Memo = cf.Comments
                    Else
                        CType(context.Instance, CRObjectIcon).Comments = cf.Comments
                    End If
                End If
                ' The confirmed text is returned even for an instance outside CRObjectIcon,
                ' although nothing was stored on it.
                result = cf.Comments
            Else
                ' On cancel, an instance outside CRObjectIcon leaves result unassigned, so Nothing
                ' is returned.
                If TypeOf context.Instance Is CRObjectIcon Then
                    If TypeOf context.Instance Is MailCRObjectIcon Then
                        result = CType(context.Instance, MailCRObjectIcon).Memo
                    Else
                        result = CType(context.Instance, CRObjectIcon).Comments
                    End If
                End If
            End If
            ' Disposed after cf.Comments has been read, in both branches.
            cf.Dispose()

            Return result
        End Function

        Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return False
        End Function
    End Class

End Namespace
