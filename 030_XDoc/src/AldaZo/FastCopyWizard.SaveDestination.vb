' Copies the wizard's destination settings from the form controls into
' FastCopyObject.DestinationObject, and builds the column-layout grid for
' FastCopyObject.SourceObject. SaveDestinationData takes the layout from DestFsGrid and gives it
' to the destination. It then picks a block by the destination's runtime type and copies the
' shared connection text boxes into that type's own properties. The same controls mean different
' things per type: txtServer is a server name, an Excel file name or an Access database file name,
' txtCatalog feeds Catalog or Database, and cboDSNList feeds a DSN or a data provider.
' CreateSourceFsGrid picks a branch by the source's DataType, sets the form caption, builds
' SourceFsGrid and docks it into ColumnLayoutContainer.
Imports CRFs.CRStructure
Imports CRFs
Imports PelreTo
Imports PelreTo.BradaVex
Imports LanraTor
Imports System.Data.OleDb
Imports CRText
Imports CRHash
Imports DBFavoritesBookshelf

Namespace AldaZo
Partial Public Class FastCopyWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the destination page's control values into the destination object. The object is
    ''' changed in place and nothing is returned, so the controls must already hold their final
    ''' values when this runs. Text destinations are handled by ApplyDestinationTextSettings. Every
    ''' other kind goes through the chain of TypeOf blocks below.
    ''' </summary>
    Private Sub SaveDestinationData()

        ' The destination layout always comes from the grid the user edited, whatever the
        ' destination kind.
        Dim fs As CRFileStructure = DestFsGrid.FileStructure
        ' An empty structure stands in when the grid has none, so no destination is ever given
        ' Nothing as its layout.
        If fs Is Nothing Then fs = New CRFileStructure
        ' Set once on the base reference so that every destination gets the layout, including Text
        ' and any type with no block below. Each typed block sets it again through its own cast.
        FastCopyObject.DestinationObject.ColumnLayout = fs
        ' Text destinations take only the Else-free path. None of the database blocks below run
        ' for them, and their settings come from ApplyDestinationTextSettings instead.
        If TypeOf FastCopyObject.DestinationObject Is TextCRObjectIcon Then
            ApplyDestinationTextSettings(CType(FastCopyObject.DestinationObject, TextCRObjectIcon))
        Else
            ' These tests are separate Ifs, not ElseIf. An object that passes more than one TypeOf
            ' test gets every matching block applied, in the order written.
            If TypeOf FastCopyObject.DestinationObject Is ODBCCRObjectIcon Then
                CType(FastCopyObject.DestinationObject, ODBCCRObjectIcon).ColumnLayout = fs
                ' For ODBC the combo box holds the data source name. OLEDB, Excel and Access read
                ' the same combo as DataProvider.
                CType(FastCopyObject.DestinationObject, ODBCCRObjectIcon).DataSourceName = Me.cboDSNList.Text
                CType(FastCopyObject.DestinationObject, ODBCCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, ODBCCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, ODBCCRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, ODBCCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                ' When checked, the SQL text box becomes the create script and DropTable is set.
                ' When unchecked, CreateTable is reset to an empty string so that a script saved
                ' earlier does not survive. For example, checked with txtSQL "CREATE TABLE T (A
                ' INT)" stores that text and True; unchecked stores "" and False, whatever txtSQL
                ' holds.
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, ODBCCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, ODBCCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, ODBCCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, ODBCCRObjectIcon).DropTable = False
                End If
            End If
            ' OLEDB reads both a server and a catalog, and also takes its provider from
            ' cboDSNList.
            If TypeOf FastCopyObject.DestinationObject Is OLEDBCRObjectIcon Then
                CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).DataProvider = Me.cboDSNList.Text
                CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).Catalog = Me.txtCatalog.Text
                CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).Server = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, OLEDBCRObjectIcon).DropTable = False
                End If
            End If
            ' The Excel block differs from the other blocks: it runs a validation first, stores
            ' txtServer as the workbook file name, and sets no ConnectStringOtherParams, so any
            ' value the object already holds for that is kept.
            If TypeOf FastCopyObject.DestinationObject Is ExcelCRObjectIcon Then
                ' Runs before any Excel field is copied. Whatever it leaves in txtTableName is
                ' what TableName receives a few lines down.
                ValidateDestinationExcelTableName()
                CType(FastCopyObject.DestinationObject, ExcelCRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, ExcelCRObjectIcon).DataProvider = Me.cboDSNList.Text
                CType(FastCopyObject.DestinationObject, ExcelCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, ExcelCRObjectIcon).Catalog = Me.txtCatalog.Text
                ' The Server text box is reused here to carry the Excel file name, not a server.
                CType(FastCopyObject.DestinationObject, ExcelCRObjectIcon).ExcelFileName = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, ExcelCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, ExcelCRObjectIcon).Password = Me.txtPassword.Text
                ' Same create/drop rule as the other blocks: checked stores the SQL and True,
                ' unchecked stores an empty script and False.
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, ExcelCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, ExcelCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, ExcelCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, ExcelCRObjectIcon).DropTable = False
                End If
            End If
            ' Access takes a provider from the combo and keeps the file path in DatabaseFileName,
            ' filled from the Server text box.
            If TypeOf FastCopyObject.DestinationObject Is AccessCRObjectIcon Then
                CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).DataProvider = Me.cboDSNList.Text
                CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).Catalog = Me.txtCatalog.Text
                ' As with Excel, txtServer holds a file path for this kind.
                CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).DatabaseFileName = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, AccessCRObjectIcon).DropTable = False
                End If
            End If
            ' MSSQL, MySQL and the blocks after them never read cboDSNList. Only table, catalog or
            ' database, server, credentials and extra connect-string text are copied.
            If TypeOf FastCopyObject.DestinationObject Is MSSQLCRObjectIcon Then
                CType(FastCopyObject.DestinationObject, MSSQLCRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, MSSQLCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, MSSQLCRObjectIcon).Catalog = Me.txtCatalog.Text
                CType(FastCopyObject.DestinationObject, MSSQLCRObjectIcon).Server = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, MSSQLCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, MSSQLCRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, MSSQLCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                ' The checkbox rule repeats per type because CreateTable and DropTable are set
                ' through each type's own cast, not once on the base reference.
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, MSSQLCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, MSSQLCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, MSSQLCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, MSSQLCRObjectIcon).DropTable = False
                End If
            End If
            ' Same field mapping as MSSQL: txtCatalog goes to Catalog and txtServer to Server.
            If TypeOf FastCopyObject.DestinationObject Is MySQLCRObjectIcon Then
                CType(FastCopyObject.DestinationObject, MySQLCRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, MySQLCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, MySQLCRObjectIcon).Catalog = Me.txtCatalog.Text
                CType(FastCopyObject.DestinationObject, MySQLCRObjectIcon).Server = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, MySQLCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, MySQLCRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, MySQLCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, MySQLCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, MySQLCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, MySQLCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, MySQLCRObjectIcon).DropTable = False
                End If
            End If
            ' For BSDB the catalog text box fills Database rather than Catalog. PGDB, PGCP, DB2
            ' and TDDN use the same mapping.
            If TypeOf FastCopyObject.DestinationObject Is BSDBCRObjectIcon Then
                CType(FastCopyObject.DestinationObject, BSDBCRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, BSDBCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, BSDBCRObjectIcon).Database = Me.txtCatalog.Text
                CType(FastCopyObject.DestinationObject, BSDBCRObjectIcon).Server = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, BSDBCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, BSDBCRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, BSDBCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                ' An unchecked box always clears the stored create script, so turning the option
                ' off and saving again removes the old SQL.
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, BSDBCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, BSDBCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, BSDBCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, BSDBCRObjectIcon).DropTable = False
                End If
            End If
            ' Same mapping as BSDB, with txtCatalog stored as Database.
            If TypeOf FastCopyObject.DestinationObject Is PGDBCRObjectIcon Then
                CType(FastCopyObject.DestinationObject, PGDBCRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, PGDBCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, PGDBCRObjectIcon).Database = Me.txtCatalog.Text
                CType(FastCopyObject.DestinationObject, PGDBCRObjectIcon).Server = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, PGDBCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, PGDBCRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, PGDBCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, PGDBCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, PGDBCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, PGDBCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, PGDBCRObjectIcon).DropTable = False
                End If
            End If
            ' Same fields as PGDB, set through the PGCPCRObjectIcon cast.
            If TypeOf FastCopyObject.DestinationObject Is PGCPCRObjectIcon Then
                CType(FastCopyObject.DestinationObject, PGCPCRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, PGCPCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, PGCPCRObjectIcon).Database = Me.txtCatalog.Text
                CType(FastCopyObject.DestinationObject, PGCPCRObjectIcon).Server = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, PGCPCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, PGCPCRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, PGCPCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, PGCPCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, PGCPCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, PGCPCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, PGCPCRObjectIcon).DropTable = False
                End If
            End If
            ' DB2 destinations also store txtCatalog as Database.
            If TypeOf FastCopyObject.DestinationObject Is DB2CRObjectIcon Then
                CType(FastCopyObject.DestinationObject, DB2CRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, DB2CRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, DB2CRObjectIcon).Database = Me.txtCatalog.Text
                CType(FastCopyObject.DestinationObject, DB2CRObjectIcon).Server = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, DB2CRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, DB2CRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, DB2CRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, DB2CRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, DB2CRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, DB2CRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, DB2CRObjectIcon).DropTable = False
                End If
            End If
            ' TDDN follows the same Database/Server/SignOn mapping as the DB2 block.
            If TypeOf FastCopyObject.DestinationObject Is TDDNCRObjectIcon Then
                CType(FastCopyObject.DestinationObject, TDDNCRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, TDDNCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, TDDNCRObjectIcon).Database = Me.txtCatalog.Text
                CType(FastCopyObject.DestinationObject, TDDNCRObjectIcon).Server = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, TDDNCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, TDDNCRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, TDDNCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, TDDNCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, TDDNCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, TDDNCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, TDDNCRObjectIcon).DropTable = False
                End If
            End If
            ' PROV goes back to the Catalog property for txtCatalog, like OLEDB and MSSQL, but
            ' reads no provider from the combo.
            If TypeOf FastCopyObject.DestinationObject Is PROVCRObjectIcon Then
                CType(FastCopyObject.DestinationObject, PROVCRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, PROVCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, PROVCRObjectIcon).Catalog = Me.txtCatalog.Text
                CType(FastCopyObject.DestinationObject, PROVCRObjectIcon).Server = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, PROVCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, PROVCRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, PROVCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, PROVCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, PROVCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, PROVCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, PROVCRObjectIcon).DropTable = False
                End If
            End If
            ' This is the last block in the chain. ODPNET uses Catalog and Server, and a
            ' destination type matching none of the tests keeps only the ColumnLayout set on the
            ' base reference above.
            If TypeOf FastCopyObject.DestinationObject Is ODPNETCRObjectIcon Then
                CType(FastCopyObject.DestinationObject, ODPNETCRObjectIcon).ColumnLayout = fs
                CType(FastCopyObject.DestinationObject, ODPNETCRObjectIcon).TableName = Me.txtTableName.Text
                CType(FastCopyObject.DestinationObject, ODPNETCRObjectIcon).Catalog = Me.txtCatalog.Text
                CType(FastCopyObject.DestinationObject, ODPNETCRObjectIcon).Server = Me.txtServer.Text
                CType(FastCopyObject.DestinationObject, ODPNETCRObjectIcon).SignOn = Me.txtUserName.Text
                CType(FastCopyObject.DestinationObject, ODPNETCRObjectIcon).Password = Me.txtPassword.Text
                CType(FastCopyObject.DestinationObject, ODPNETCRObjectIcon).ConnectStringOtherParams = Me.txtOtherConnectStringParams.Text
                ' Same create/drop rule: checked stores txtSQL and True, unchecked stores "" and
                ' False.
                If Me.chkDropFinalOutputEachTime.Checked = True Then
                    CType(FastCopyObject.DestinationObject, ODPNETCRObjectIcon).CreateTable = Me.txtSQL.Text
                    CType(FastCopyObject.DestinationObject, ODPNETCRObjectIcon).DropTable = True
                Else
                    CType(FastCopyObject.DestinationObject, ODPNETCRObjectIcon).CreateTable = ""
                    CType(FastCopyObject.DestinationObject, ODPNETCRObjectIcon).DropTable = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds SourceFsGrid from the source object's column layout and shows it in
    ''' ColumnLayoutContainer. The branch is chosen by the DataType enum rather than by runtime
    ''' type. Because a source has one DataType value, at most one branch assigns the grid. If none
    ''' matches, SourceFsGrid keeps whatever it held before this call.
    ''' </summary>
    Private Sub CreateSourceFsGrid()

        ' Text is the only source whose grid gets False as the third FsGrid argument. Every
        ' database kind below passes True.
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.Text Then
            ' The caption is built from the source name. A source named Orders gives "Column
            ' Layout - [Orders]".
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, TextCRObjectIcon).Name & "]"
            ' The grid receives the source's own ColumnLayout object together with this form as
            ' its first argument.
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, TextCRObjectIcon).ColumnLayout, False)
            ' Every branch sets Editable to True after construction, so the source layout can be
            ' edited whatever the data type.
            SourceFsGrid.Editable = True
        End If
        ' DataType decides the cast. The source object must actually be an ODBCCRObjectIcon when
        ' DataType is ODBC, or CType throws InvalidCastException.
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.ODBC Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, ODBCCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, ODBCCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.OLEDB Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, OLEDBCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, OLEDBCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        ' Excel sources pass True like the other database kinds, even though the destination side
        ' treats Excel differently.
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.EXCEL Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, ExcelCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, ExcelCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.ACCESS Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, AccessCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, AccessCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.PROV Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, PROVCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, PROVCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.ODPNET Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, ODPNETCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, ODPNETCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        ' The MSSQLBulk data type maps to MSSQLCRObjectIcon.
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.MSSQLBulk Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, MSSQLCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, MSSQLCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.MYSQL Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, MySQLCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, MySQLCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.BSDB Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, BSDBCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, BSDBCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        ' SQLITE sources are read through BSDBCRObjectIcon, so an SQLITE source object must be of
        ' that type for the cast to succeed.
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.SQLITE Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, BSDBCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, BSDBCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.POSTGRESQL Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, PGDBCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, PGDBCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        ' XTREME sources are read through PGDBCRObjectIcon, sharing the PostgreSQL branch's cast.
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.XTREME Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, PGDBCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, PGDBCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        ' POSTGRESQLBULK maps to PGCPCRObjectIcon. XTREMEBULK below uses the same type.
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.POSTGRESQLBULK Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, PGCPCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, PGCPCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        ' XTREMEBULK also relies on a PGCPCRObjectIcon cast, so its source object must be of that
        ' type.
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.XTREMEBULK Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, PGCPCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, PGCPCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        ' DB2DOTNET is the enum value for DB2CRObjectIcon sources.
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.DB2DOTNET Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, DB2CRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, DB2CRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        ' TDDN is the last DataType checked. Any other value leaves both the caption and
        ' SourceFsGrid untouched by this method.
        If FastCopyObject.SourceObject.DataType = CRObjectIcon.DataTypes.TDDN Then
            Me.Text = "Column Layout - [" & CType(FastCopyObject.SourceObject, TDDNCRObjectIcon).Name & "]"
            SourceFsGrid = New FsGrid(Me, CType(FastCopyObject.SourceObject, TDDNCRObjectIcon).ColumnLayout, True)
            SourceFsGrid.Editable = True
        End If
        ' The grid is added after the branches, so this uses whichever grid the matching branch
        ' built, or the earlier one if none matched.
        Me.ColumnLayoutContainer.Controls.Add(SourceFsGrid)
        ' Fill docking makes the grid take the container's whole client area and follow it when
        ' the form is resized.
        SourceFsGrid.Dock = DockStyle.Fill
        SourceFsGrid.Visible = True
        ' Pumps pending window messages so the new grid is laid out and painted before this method
        ' returns. Other queued input events can also run during this call.
        System.Windows.Forms.Application.DoEvents()

    End Sub

End Class
End Namespace
