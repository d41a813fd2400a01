Imports System.ComponentModel
Imports System.Drawing.Design
Imports PelreTo.PririRia

Namespace AldaZo
''' <summary>
''' Value editor that picks a file on the server, using ServerFileDialog with files shown.
''' Returns the chosen path, or the old value on cancel.
''' </summary>
Public Class UITypeSelectFilePathEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Using theDialog As New ServerFileDialog(CType(context.Instance, CRObjectIcon).XDocument.ConnectionPointer)
        theDialog.ShowFiles = True
        theDialog.ShowDialog()
        ' "CANCEL" is the dialog's answer when nothing was chosen; the value then stays.
        If theDialog.SelectedPath <> "CANCEL" Then
            Return theDialog.SelectedPath
        End If
        End Using
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Value editor that picks a folder on the server, using ServerFileDialog with folders only.
''' </summary>
Public Class UITypeSelectPathEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Using theDialog As New ServerFileDialog(CType(context.Instance, CRObjectIcon).XDocument.ConnectionPointer)
        theDialog.ShowFiles = False
        theDialog.HeaderText = "Select folder"
        theDialog.HeaderDesc = "Select the folder in the tree below"
        theDialog.ShowDialog()
        If theDialog.SelectedPath <> "CANCEL" Then
            Return theDialog.SelectedPath
        End If
        End Using
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Value editor that picks an ODBC data source or an OLE DB provider from the server, using
''' SelectDataSource. The import type is the icon's data type; for a Run SQL icon it follows the
''' database type.
''' </summary>
Public Class UITypeSelectDSNEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim theIcon As CRObjectIcon = CType(context.Instance, CRObjectIcon)
        Dim theImportType As String = theIcon.DataType.ToString

        If TypeOf context.Instance Is RunSQLCRObjectIcon Then
            Select Case DirectCast(context.Instance, RunSQLCRObjectIcon).DbType
                Case RunSQLCRObjectIcon.RunSQLDBTypes.Odbc
                    theImportType = "ODBC"
                Case RunSQLCRObjectIcon.RunSQLDBTypes.MSExcel
                    theImportType = "EXCEL"
                Case RunSQLCRObjectIcon.RunSQLDBTypes.MSAccess
                    theImportType = "ACCESS"
                Case Else
                    theImportType = "OLEDB"
            End Select
        End If
        Using theForm As New SelectDataSource(theImportType, theIcon.XDocument.AppDomain, context.Instance)
        theForm.ShowDialog()
        If theForm.ReturnValue Then
            Return theForm.DataSourceName
        End If
        End Using
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Value editor for the connection type of the database switch icons, using SelectDBSwitchType.
''' </summary>
Public Class UITypeSelectDatabaseType
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim theCurrent As String = ""
        If value IsNot Nothing Then theCurrent = CStr(value)
        Using theForm As New SelectDBSwitchType(theCurrent)
        theForm.ShowDialog()
        If theForm.Status Then
            Return theForm.SelectedDBType
        End If
        End Using
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Value editor that picks a table through the icon's own connection. The connect string is sent
''' to the server, which answers with the tables (catalog, schema, name); the names are offered in
''' a SelectionListBox. A "DSN=" string is listed through ODBC, any other through OLE DB.
''' </summary>
Public Class UITypeSelectTableEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim theIcon As Object = context.Instance
        Dim theConnString As String
        Dim SendAndWait As CRSendAndWaitForm = Nothing
        Dim Cmd As CRProcessCommand
        Dim ReturnData As DataTable
        Dim dtRow As DataRow
        Dim tName As String
        Dim tableList As New ArrayList
        Dim sl As SelectionListBox

        Try
            ' The unescaped string is wanted here; icons without it only have BuildConnectString.
            Try
                theConnString = theIcon.BuildConnectStringInternal()
            Catch ex As MissingMemberException
                theConnString = theIcon.BuildConnectString()
            End Try
            If theConnString Is Nothing Then theConnString = ""

            If theConnString.Trim.ToUpper.StartsWith("DSN=") Then
                Cmd = New CRProcessCommand("ADMIN_REQUESTODBCTABLES", CRProcessCommand.CRCommandState.Request)
            Else
                Cmd = New CRProcessCommand("ADMIN_REQUESTOLEDBTABLES", CRProcessCommand.CRCommandState.Request)
            End If
            Cmd.ObjectToProcess = theConnString

            SendAndWait = New CRSendAndWaitForm(CType(context.Instance, CRObjectIcon).XDocument.ConnectionPointer, CType(context.Instance, CRObjectIcon).XDocument.ServerWaitTime)
            SendAndWait.SendObject = Cmd
            SendAndWait.SendOnShowDialog = True
            If Cmd.Command = "ADMIN_REQUESTODBCTABLES" Then
                SendAndWait.ExpectedReturnCommand = "PROCESSODBCTABLES"
            Else
                SendAndWait.ExpectedReturnCommand = "PROCESSOLEDBTABLES"
            End If
            SendAndWait.ShowDialog()

            If SendAndWait.TimedOutFlag Then
                MsgBox("Timed out waiting for Server", MsgBoxStyle.Information, "Warning")
                Return value
            End If
            If SendAndWait.ReturnObject Is Nothing OrElse Not TypeOf SendAndWait.ReturnObject Is CRProcessCommand Then Return value
            If Not TypeOf CType(SendAndWait.ReturnObject, CRProcessCommand).ObjectToProcess Is DataTable Then
                xDocGlobals.BuildServerErrorMessage(CType(SendAndWait.ReturnObject, CRProcessCommand).ObjectToProcess)
                Return value
            End If

            ReturnData = CType(CType(SendAndWait.ReturnObject, CRProcessCommand).ObjectToProcess, DataTable)
            For Each dtRow In ReturnData.Rows
                ' Catalog and schema prefix the name when present, as in the import dialog.
                tName = ""
                If Not dtRow.IsNull(0) AndAlso CStr(dtRow(0)).Trim <> "" Then tName = CStr(dtRow(0)).Trim & "."
                If Not dtRow.IsNull(1) AndAlso CStr(dtRow(1)).Trim <> "" Then tName = tName & CStr(dtRow(1)).Trim & "."
                If Not dtRow.IsNull(2) AndAlso CStr(dtRow(2)).Trim <> "" Then tableList.Add(tName & CStr(dtRow(2)).Trim)
            Next

            sl = New SelectionListBox
            sl.ListItems = tableList
            sl.FormTitle = "Tables"
            sl.HeaderTitle = "Select a table"
            sl.ShowDialog()
            If sl.Status Then
                Return sl.SelectedItem
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            If SendAndWait IsNot Nothing Then
                SendAndWait.UnHookEvents()
                SendAndWait.Dispose()
            End If
            If sl IsNot Nothing Then sl.Dispose()
        End Try
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
