' Moves connection settings between the wizard's source and destination input fields and the copy
' object's source and destination objects. The two load methods first blank their group of
' controls. They then fill the controls either through a text-specific helper or through a
' late-bound GetConnectionInfo call on the object. Save writes the source side before the
' destination side. SaveSourceData takes the column layout from SourceFsGrid and copies the text
' boxes into whichever concrete type FastCopyObject.SourceObject turns out to be, so the controls
' and that object are the shared state.
Imports System.Data.SqlClient
Imports CRFs.CRStructure
Imports XDoc.AldaZo
Imports CRFs.CRError
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Shared.UI
Imports CRHash
Imports CRHtml

Namespace AldaZo

    Partial Public Class FastCopyWizard
        Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "


#End Region

        ''' <summary>
        ''' Fills the source-side controls from obj, which is typed Object so that any source kind
        ''' can be passed and dispatched at run time.
        ''' </summary>
        Public Sub LoadSourceScreenFields(ByVal obj As Object)
            Dim TableName As String = ""
            Dim DSNList As String = ""
            Dim UserName As String = ""
            Dim Password As String = ""
            Dim Catalog As String = ""
            Dim OtherInfo As String = ""
            Dim Server As String = ""

            ' Blanking every field first means that on the text branch, any control the helper
            ' does not set shows empty instead of a value left over from an earlier load.
            txtTableName.Text = TableName
            cboDSNList.Text = DSNList
            txtUserName.Text = UserName
            txtPassword.Text = Password
            txtCatalog.Text = Catalog
            txtServer.Text = Server
            txtOtherConnectStringParams.Text = OtherInfo

            ' Text sources keep their settings in a different shape, so they go to a dedicated
            ' loader and never reach GetConnectionInfo.
            If TypeOf obj Is TextCRObjectIcon Then
                LoadSourceTextSettings(CType(obj, TextCRObjectIcon))
            Else
                ' This is a late-bound call on Object: if obj has no matching GetConnectionInfo
                ' member it fails at run time, and a Nothing obj fails here too. The locals are
                ' read back afterwards, so the code relies on the called method filling them
                ' through its parameters; any it leaves alone stay empty strings.
                obj.GetConnectionInfo(TableName, DSNList, UserName, Password, Catalog, OtherInfo, Server)
                ' The arguments are matched by position, and Server comes after OtherInfo in the
                ' call, so reordering that argument list would silently put values into the wrong
                ' boxes.
                txtTableName.Text = TableName
                cboDSNList.Text = DSNList
                txtUserName.Text = UserName
                txtPassword.Text = Password
                txtCatalog.Text = Catalog
                txtServer.Text = Server
                txtOtherConnectStringParams.Text = OtherInfo
            End If
        End Sub


        ''' <summary>
        ''' Mirror of LoadSourceScreenFields for the destination page; the same steps apply to the
        ''' controls whose names carry the extra d.
        ''' </summary>
        Public Sub LoadDestinationScreenFields(ByVal obj As Object)
            Dim TableName As String = ""
            Dim DSNList As String = ""
            Dim UserName As String = ""
            Dim Password As String = ""
            Dim Catalog As String = ""
            Dim OtherInfo As String = ""
            Dim Server As String = ""

            ' Cleared up front for the same reason as on the source side, so the text branch
            ' cannot show stale destination values.
            txtdTableName.Text = TableName
            cbodDSNList.Text = DSNList
            txtdUserName.Text = UserName
            txtdPassword.Text = Password
            txtdCatalog.Text = Catalog
            txtdServer.Text = Server
            txtdOtherConnectStringParams.Text = OtherInfo

            If TypeOf obj Is TextCRObjectIcon Then
                LoadDestinationTextSettings(CType(obj, TextCRObjectIcon))
            Else
                ' Same positional, late-bound contract as the source call, with Server as the last
                ' argument.
                obj.GetConnectionInfo(TableName, DSNList, UserName, Password, Catalog, OtherInfo, Server)
                txtdTableName.Text = TableName
                cbodDSNList.Text = DSNList
                txtdUserName.Text = UserName
                txtdPassword.Text = Password
                txtdCatalog.Text = Catalog
                txtdServer.Text = Server
                txtdOtherConnectStringParams.Text = OtherInfo
            End If
        End Sub


        ''' <summary>
        ''' Source is saved before destination, and no exception is caught here, so a failure while
        ''' saving the source stops the destination from being written.
        ''' </summary>
        Private Sub Save()

            SaveSourceData()
            SaveDestinationData()

        End Sub

        ''' <summary>
        ''' Pushes the source page's controls into FastCopyObject.SourceObject; which controls are
        ''' read, and which properties receive them, depends on the object's runtime type.
        ''' </summary>
        Private Sub SaveSourceData()


            ' The grid may have no structure yet; substituting a new empty CRFileStructure means
            ' ColumnLayout is never assigned Nothing.
            Dim FileStructure As CRFileStructure = SourceFsGrid.FileStructure
            If FileStructure Is Nothing Then
                FileStructure = New CRFileStructure
            End If

            'Set the column layout
            FastCopyObject.SourceObject.ColumnLayout = FileStructure

            ' Text sources take all their settings from ApplySourceTextSettings, but they still
            ' receive the ColumnLayout assigned just above.
            If TypeOf FastCopyObject.SourceObject Is TextCRObjectIcon Then
                ApplySourceTextSettings(CType(FastCopyObject.SourceObject, TextCRObjectIcon))
            Else

                ' The type tests are separate If blocks rather than ElseIf, so each test is
                ' evaluated in turn. ColumnLayout is set again through the typed reference using
                ' the same FileStructure instance. For ODBC the combo holds the DSN, and the
                ' catalog and server boxes are not read.
                If TypeOf FastCopyObject.SourceObject Is ODBCCRObjectIcon Then
                    CType(FastCopyObject.SourceObject, ODBCCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, ODBCCRObjectIcon).DataSourceName = cboDSNList.Text
                    CType(FastCopyObject.SourceObject, ODBCCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, ODBCCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, ODBCCRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, ODBCCRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

                ' For OLE DB the combo text is stored as the data provider rather than a DSN, and
                ' both catalog and server are kept.
                If TypeOf FastCopyObject.SourceObject Is OLEDBCRObjectIcon Then
                    CType(FastCopyObject.SourceObject, OLEDBCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, OLEDBCRObjectIcon).DataProvider = cboDSNList.Text
                    CType(FastCopyObject.SourceObject, OLEDBCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, OLEDBCRObjectIcon).Catalog = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, OLEDBCRObjectIcon).Server = txtServer.Text
                    CType(FastCopyObject.SourceObject, OLEDBCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, OLEDBCRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, OLEDBCRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

                ' ValidateSourceExcelTableName runs before txtTableName.Text is read below. For
                ' Excel the server box carries the workbook file name, and the other-parameters
                ' box is not copied.
                If TypeOf FastCopyObject.SourceObject Is ExcelCRObjectIcon Then
                    ValidateSourceExcelTableName()
                    CType(FastCopyObject.SourceObject, ExcelCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, ExcelCRObjectIcon).DataProvider = cboDSNList.Text
                    CType(FastCopyObject.SourceObject, ExcelCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, ExcelCRObjectIcon).Catalog = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, ExcelCRObjectIcon).ExcelFileName = txtServer.Text
                    CType(FastCopyObject.SourceObject, ExcelCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, ExcelCRObjectIcon).Password = txtPassword.Text
                End If

                ' For Access the server box is stored as the database file name, while the combo
                ' again supplies DataProvider.
                If TypeOf FastCopyObject.SourceObject Is AccessCRObjectIcon Then
                    CType(FastCopyObject.SourceObject, AccessCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, AccessCRObjectIcon).DataProvider = cboDSNList.Text
                    CType(FastCopyObject.SourceObject, AccessCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, AccessCRObjectIcon).Catalog = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, AccessCRObjectIcon).DatabaseFileName = txtServer.Text
                    CType(FastCopyObject.SourceObject, AccessCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, AccessCRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, AccessCRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

                ' MSSQL does not read the combo; the server and catalog boxes map directly to
                ' Server and Catalog.
                If TypeOf FastCopyObject.SourceObject Is MSSQLCRObjectIcon Then
                    CType(FastCopyObject.SourceObject, MSSQLCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, MSSQLCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, MSSQLCRObjectIcon).Catalog = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, MSSQLCRObjectIcon).Server = txtServer.Text
                    CType(FastCopyObject.SourceObject, MSSQLCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, MSSQLCRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, MSSQLCRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

                ' MySQL uses the same control-to-property mapping as MSSQL.
                If TypeOf FastCopyObject.SourceObject Is MySQLCRObjectIcon Then
                    CType(FastCopyObject.SourceObject, MySQLCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, MySQLCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, MySQLCRObjectIcon).Catalog = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, MySQLCRObjectIcon).Server = txtServer.Text
                    CType(FastCopyObject.SourceObject, MySQLCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, MySQLCRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, MySQLCRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

                ' From this type onward, the catalog box is written to a property named Database
                ' instead of Catalog.
                If TypeOf FastCopyObject.SourceObject Is BSDBCRObjectIcon Then
                    CType(FastCopyObject.SourceObject, BSDBCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, BSDBCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, BSDBCRObjectIcon).Database = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, BSDBCRObjectIcon).Server = txtServer.Text
                    CType(FastCopyObject.SourceObject, BSDBCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, BSDBCRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, BSDBCRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

                ' Same mapping as the block above, with the catalog box going to Database.
                If TypeOf FastCopyObject.SourceObject Is PGDBCRObjectIcon Then
                    CType(FastCopyObject.SourceObject, PGDBCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, PGDBCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, PGDBCRObjectIcon).Database = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, PGDBCRObjectIcon).Server = txtServer.Text
                    CType(FastCopyObject.SourceObject, PGDBCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, PGDBCRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, PGDBCRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

                ' Same mapping as the block above, with the catalog box going to Database.
                If TypeOf FastCopyObject.SourceObject Is PGCPCRObjectIcon Then
                    CType(FastCopyObject.SourceObject, PGCPCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, PGCPCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, PGCPCRObjectIcon).Database = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, PGCPCRObjectIcon).Server = txtServer.Text
                    CType(FastCopyObject.SourceObject, PGCPCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, PGCPCRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, PGCPCRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

                ' Same mapping as the block above, with the catalog box going to Database.
                If TypeOf FastCopyObject.SourceObject Is DB2CRObjectIcon Then
                    CType(FastCopyObject.SourceObject, DB2CRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, DB2CRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, DB2CRObjectIcon).Database = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, DB2CRObjectIcon).Server = txtServer.Text
                    CType(FastCopyObject.SourceObject, DB2CRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, DB2CRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, DB2CRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

                ' Same mapping as the block above, with the catalog box going to Database.
                If TypeOf FastCopyObject.SourceObject Is TDDNCRObjectIcon Then
                    CType(FastCopyObject.SourceObject, TDDNCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, TDDNCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, TDDNCRObjectIcon).Database = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, TDDNCRObjectIcon).Server = txtServer.Text
                    CType(FastCopyObject.SourceObject, TDDNCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, TDDNCRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, TDDNCRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

                ' This type returns to the Catalog property for the catalog box, like MSSQL.
                If TypeOf FastCopyObject.SourceObject Is PROVCRObjectIcon Then
                    CType(FastCopyObject.SourceObject, PROVCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, PROVCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, PROVCRObjectIcon).Catalog = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, PROVCRObjectIcon).Server = txtServer.Text
                    CType(FastCopyObject.SourceObject, PROVCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, PROVCRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, PROVCRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

                ' Last type test. A source matching none of the tests keeps only the ColumnLayout
                ' set earlier, and none of the text boxes are copied into it.
                If TypeOf FastCopyObject.SourceObject Is ODPNETCRObjectIcon Then
                    CType(FastCopyObject.SourceObject, ODPNETCRObjectIcon).ColumnLayout = FileStructure
                    CType(FastCopyObject.SourceObject, ODPNETCRObjectIcon).TableName = txtTableName.Text
                    CType(FastCopyObject.SourceObject, ODPNETCRObjectIcon).Catalog = txtCatalog.Text
                    CType(FastCopyObject.SourceObject, ODPNETCRObjectIcon).Server = txtServer.Text
                    CType(FastCopyObject.SourceObject, ODPNETCRObjectIcon).SignOn = txtUserName.Text
                    CType(FastCopyObject.SourceObject, ODPNETCRObjectIcon).Password = txtPassword.Text
                    CType(FastCopyObject.SourceObject, ODPNETCRObjectIcon).ConnectStringOtherParams = txtOtherConnectStringParams.Text
                End If

            End If
        End Sub

    End Class

End Namespace
