Imports System.ComponentModel
Imports System.Drawing.Design

Namespace AldaZo
''' <summary>
''' Editor for the connect string of a Run SQL icon. The string is built from the icon's fields,
''' so DatabaseConnectionForm edits those fields and the rebuilt viewable string is returned.
''' </summary>
Public Class UITypeDatabaseConnectStringWizard
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        If TypeOf context.Instance Is RunSQLCRObjectIcon Then
            Dim theIcon As RunSQLCRObjectIcon = DirectCast(context.Instance, RunSQLCRObjectIcon)
            Dim theImportType As String = ""
            ' Only the ODBC and OLE DB based types have a server list of data sources or providers.
            Select Case theIcon.DbType
                Case RunSQLCRObjectIcon.RunSQLDBTypes.Odbc
                    theImportType = "ODBC"
                Case RunSQLCRObjectIcon.RunSQLDBTypes.OleDb
                    theImportType = "OLEDB"
                Case RunSQLCRObjectIcon.RunSQLDBTypes.MSExcel
                    theImportType = "EXCEL"
                Case RunSQLCRObjectIcon.RunSQLDBTypes.MSAccess
                    theImportType = "ACCESS"
            End Select
            Dim theForm As New DatabaseConnectionForm(theIcon, theImportType)
            theForm.DataProvider = theIcon.DataProvider
            theForm.Server = theIcon.Server
            theForm.Catalog = theIcon.Database
            theForm.UserName = theIcon.SignOn
            theForm.Password = theIcon.Password
            theForm.OtherParams = theIcon.ConnectStringOtherParams
            theForm.ShowDialog()
            If theForm.Status Then
                theIcon.DataProvider = theForm.DataProvider
                theIcon.Server = theForm.Server
                theIcon.Database = theForm.Catalog
                theIcon.SignOn = theForm.UserName
                theIcon.Password = theForm.Password
                theIcon.ConnectStringOtherParams = theForm.OtherParams
            End If
            theForm.Dispose()
            Return theIcon.BuildViewableConnectString()
        End If
        Return value
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Editor for the connect string of the database switch icons. DatabaseConnectionForm edits the
''' icon's connection fields; the string is then built the way the icon of the chosen database
''' type (ODBC, OLEDB, MSSQL or ODPNET) builds it and returned. Any other type (a parameter
''' included) keeps the old value, which can still be typed in the grid.
''' </summary>
Public Class UITypeEditorBuildConnectString
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal Context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        ' Both switch icons have the same connection properties, so they are reached late bound.
        Dim theIcon As Object = context.Instance
        Dim theType As String = ""
        Dim theImportType As String = ""
        Dim theBuilder As Object = Nothing

        If theIcon.DatabaseType IsNot Nothing Then theType = CStr(theIcon.DatabaseType).Trim.ToUpper
        Select Case theType
            Case "ODBC"
                theImportType = "ODBC"
                theBuilder = New ODBCCRObjectIcon
            Case "OLEDB"
                theImportType = "OLEDB"
                theBuilder = New OLEDBCRObjectIcon
            Case "MSSQL"
                theBuilder = New MSSQLCRObjectIcon
            Case "ODPNET"
                theBuilder = New ODPNETCRObjectIcon
            Case Else
                MsgBox("Please select the database type (ODBC, OLEDB, MSSQL or ODPNET) first", MsgBoxStyle.Information, "Warning")
                Return value
        End Select

        Using theForm As New DatabaseConnectionForm(CType(context.Instance, CRObjectIcon), theImportType)
        theForm.DataProvider = theIcon.DataProvider
        theForm.Server = theIcon.Server
        theForm.Catalog = theIcon.Catalog
        theForm.UserName = theIcon.SignOn
        theForm.Password = theIcon.Password
        theForm.OtherParams = theIcon.ConnectStringOtherParams
        theForm.ShowDialog()
        If Not theForm.Status Then Return value

        theIcon.DataProvider = theForm.DataProvider
        theIcon.Server = theForm.Server
        theIcon.Catalog = theForm.Catalog
        theIcon.SignOn = theForm.UserName
        theIcon.Password = theForm.Password
        theIcon.ConnectStringOtherParams = theForm.OtherParams
        theBuilder.SetConnectionInfo("", theForm.DataProvider, theForm.UserName, theForm.Password, theForm.Catalog, theForm.OtherParams, theForm.Server)
        Return theBuilder.BuildConnectStringInternal()
        End Using
    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class
End Namespace
