' Sets up the create-table wizard when it loads, and keeps its connection fields in step with the
' output object the user picks. Load runs Init, which first calls FillInputsTree to show the
' objects that feed the current join (pCurJoin) with their columns, and then lists the objects
' that the join feeds. Load then adds the structure grid, fills the database-type list and selects
' the first output. Choosing an output sets m_SelectedObject, shows or hides connection fields by
' its type, fills them from the object and binds its column layout to the grid. The favourites
' events either copy a saved connection into those fields or save the current fields as a new
' favourite.
Imports CRFs.CRStructure
Imports CRFs.CRFunctions
Imports BradaVex.Configuration

Imports System.IO
Imports LanraTor
Imports CREncryption.Encryption
Imports ICSharpCode.SharpZipLib.Zip

Namespace AldaZo
Partial Public Class CreateTableWizard
    Inherits System.Windows.Forms.Form

    Private Sub CreateTableWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set before the Try so the flag holds even when a later step fails and the handler leaves
        ' through the catch.
        m_CancelClose = False
        Try
            ' The wizard starts as Cancelled, and the Status property reports this value unless it
            ' is changed later.
            m_Status = StatusTypes.Cancelled
            ' Init must run first because it fills lvSelectObject, which is read further down when
            ' the first item is selected.
            Init()

            'populate structure grid with an empty fields
            m_FsGrid = New FsGrid(Me, New CRFileStructure, False)

            ' The grid has to be created and added before the first list item is selected, because
            ' the selection handler assigns m_FsGrid.FileStructure.
            pnlColumnLayout.Controls.Add(m_FsGrid)
            ' Bringing the grid to the front before docking it with Fill makes WinForms give it
            ' the panel space left after any other docked controls.
            m_FsGrid.BringToFront()
            m_FsGrid.Dock = DockStyle.Fill
            m_FsGrid.Visible = True

            ''load each database name as type compatible with CRFs
            m_DbTypes = New DBTypeMappingFunctions
            Dim db As String
            ' Only the values of the returned list go into the combo, in the order the list
            ' enumerates them.
            For Each db In m_DbTypes.DBTypes.GetDatabaseList.Values
                cboDBType.Items.Add(db)
            Next

            ' Selecting item 0 raises SelectedIndexChanged, so the first output's connection
            ' details and column layout load at once. When the list is empty, nothing is selected
            ' and the fields keep their designer state.
            If lvSelectObject.Items.Count > 0 Then
                lvSelectObject.Items(0).Selected = True
            End If

            'set up the combo box
            ddFavs.SwitchStatus()

            'TK1402 Add new connection to Faves
            AddHandler Dbf.AddButtonClicked, New DBFavoritesBookshelf.DBFavorites.AddButtonClickedEventHandler(AddressOf DropDownPanel_Add)

            'TK1459
            AddHandler Dbf.DBFavorites_ItemSelected, New DBFavoritesBookshelf.DBFavorites.DBFavorites_ItemSelectedEventHandler(AddressOf DBFavorites_ItemSelected)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reports m_Status, which Load sets to Cancelled.
    ''' </summary>
    ReadOnly Property Status() As StatusTypes
        Get
            Return m_Status
        End Get
    End Property
    ''' <summary>
    ''' The object last matched by alias, either in the selection handler or in DropDownPanel_Add.
    ''' It is Nothing until a match is found.
    ''' </summary>
    ReadOnly Property SelectedObject() As CRObjectIcon
        Get
            Return m_SelectedObject
        End Get
    End Property
    ''' <summary>
    ''' Copies a saved favourite into the connection fields. A value that is Nothing leaves the
    ''' field as it is. Driver, server and catalog are filled only when their controls are visible,
    ''' that is, when the current object type uses them. User name, password and other params are
    ''' filled whenever the favourite holds them. The combo status is switched only after all the
    ''' fields are set.
    ''' </summary>
    Sub DBFavorites_ItemSelected(ByVal co As DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject)
        If co Is Nothing Then
            Exit Sub
        End If

        If (cboDSNList.Visible AndAlso co.Driver IsNot Nothing) Then
            cboDSNList.Text = co.Driver
        End If
        If txtServer.Visible AndAlso co.Server IsNot Nothing Then
            txtServer.Text = co.Server
        End If
        If txtCatalog.Visible AndAlso co.Catalog IsNot Nothing Then
            txtCatalog.Text = co.Catalog
        End If
        If co.UserName IsNot Nothing Then
            txtUserName.Text = co.UserName
        End If
        If co.Password IsNot Nothing Then
            txtPassword.Text = co.Password
        End If
        If co.OtherParams IsNot Nothing Then
            txtOtherConnectStringParams.Text = co.OtherParams
        End If

        ' should happen last :)
        ddFavs.SwitchStatus()
    End Sub

    ''' <summary>
    ''' Builds a ConnectionObject from the fields on screen, asks for a name, and adds it to the
    ''' favourites. It needs a selected item. When nothing is selected it picks the item itself only
    ''' if the list holds exactly one, and otherwise adds nothing.
    ''' </summary>
    Sub DropDownPanel_Add()
        ' The object keeps whatever ConnectionType its constructor gives it when none of the type
        ' checks below match.
        Dim co As New DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject

        If lvSelectObject.SelectedItems.Count = 0 Then
            If lvSelectObject.Items.Count = 1 Then
                lvSelectObject.Items(0).Selected = True
            Else
                Exit Sub
            End If
        End If
        ' The Tag holds the object's alias, as Init sets it, and the alias is used to find the
        ' object again in CRObjectArray.
        Dim selectedAlias As String = lvSelectObject.SelectedItems(0).Tag
        ' A linear search where the first match wins. If no alias matches, m_SelectedObject keeps
        ' the object found by an earlier call.
        For Each obj As CRObjectIcon In xDoc.CRObjectArray
            If obj.Alias = selectedAlias Then
                m_SelectedObject = obj
                Exit For
            End If
        Next
        ' default: any db can read flat file/excel
        ' checking for object type first, since DBS/DBSWitch are also CRObjectIcons
        If TypeOf m_SelectedObject Is TextCRObjectIcon Then
            ' These checks are separate Ifs rather than ElseIf, so when one object passes more
            ' than one check, the last matching assignment decides the type.
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Text
        End If

        ' 2. database natives
        If TypeOf m_SelectedObject Is ORCLCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.OracleOleDB
        End If
        If TypeOf m_SelectedObject Is ODPNETCRObjectIcon Then
            ' ODPNET objects are saved with the same connection type as ORCL objects.
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.OracleOleDB


        End If
        If TypeOf m_SelectedObject Is ODBCCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.ODBC
        End If
        If TypeOf m_SelectedObject Is OLEDBCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.OLEDB
        End If
        If TypeOf m_SelectedObject Is ExcelCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Text
        End If
        If TypeOf m_SelectedObject Is DBSwitchCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Text
        End If
        ' 3. dynamic connections (DBSwitcher)
        If TypeOf m_SelectedObject Is DBSwitcherCRObjectIcon Then
            ' Only "ODBC", "OLEDB" and "MSSQL" map to a specific type. "ODPNET" and any other
            ' value fall back to Text, so "MSSQL" gives SqlServer while "XYZ" gives Text.
            Select Case DirectCast(m_SelectedObject, DBSwitcherCRObjectIcon).DatabaseType
                Case "ODBC"
                    co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.ODBC
                Case "OLEDB"
                    co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.OLEDB
                Case "MSSQL"
                    co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.SqlServer
                Case "ODPNET"
                    co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Text
                Case Else
                    co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Text
                    ' should not happen
            End Select

        End If
        ' 4. Plugins (Connection must be machine-specific, thus are stored in AppConfig)
        If TypeOf m_SelectedObject Is GenericCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Text
        End If
        If TypeOf m_SelectedObject Is AccessCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Text
        End If
        ' 5. SQL Server

        If TypeOf m_SelectedObject Is MSSQLBULKCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.SqlServer
        End If
        If TypeOf m_SelectedObject Is MSSQLCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.SqlServer
        End If
        If TypeOf m_SelectedObject Is MySQLCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.MySQL
        End If
        If TypeOf m_SelectedObject Is BSDBCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.SQLite
        End If
        If TypeOf m_SelectedObject Is PGDBCRObjectIcon Then
            ' Only the PostgreSQL RunningAs value gives Postgres; any other value gives Greenplum.
            ' PGCP objects below follow the same rule with their own enum.
            If DirectCast(m_SelectedObject, PGDBCRObjectIcon).RunningAs = PGDBCRObjectIcon.PGDBRunningAs.PostgreSQL Then
                co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Postgres
            Else
                co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Greenplum
            End If

        End If
        If TypeOf m_SelectedObject Is PGCPCRObjectIcon Then
            If DirectCast(m_SelectedObject, PGCPCRObjectIcon).RunningAs = PGCPCRObjectIcon.PGCPRunningAs.PostgreSQL Then
                co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Postgres
            Else
                co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Greenplum
            End If

        End If
        If TypeOf m_SelectedObject Is DB2CRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.DB2
        End If
        If TypeOf m_SelectedObject Is DB2BulkCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.DB2
        End If
        If TypeOf m_SelectedObject Is TDDNCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Teradata
        End If
        If TypeOf m_SelectedObject Is TDFLCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Teradata
        End If
        If TypeOf m_SelectedObject Is TDMLCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Teradata
        End If
        If TypeOf m_SelectedObject Is TDFLSACRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Teradata
        End If
        If TypeOf m_SelectedObject Is TDMLSACRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Teradata
        End If
        If TypeOf m_SelectedObject Is PerfBookCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Text
        End If
        If TypeOf m_SelectedObject Is HashCRObjectIcon Then
            co.ConnectionType = DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Text
        End If


        ' Server, catalog and driver are taken only when visible. Their visibility comes from the
        ' selection handler, so values left in hidden fields by another object type are not saved.
        If txtServer.Visible Then
            co.Server = txtServer.Text
        End If
        If txtCatalog.Visible Then
            co.Catalog = txtCatalog.Text
        End If
        co.UserName = txtUserName.Text
        co.Password = txtPassword.Text
        If cboDSNList.Visible Then
            co.Driver = cboDSNList.Text
        End If
        co.OtherParams = txtOtherConnectStringParams.Text
        ' Called only after every field is assigned, because the connect string is built from
        ' them.
        co.BuildConnectString()

        Dim db As New GetFavoriteDBName
        ' The suggested name depends on the type. OracleOleDB, SqlServer, OLEDB and Text use the
        ' server text, plus " - " and the trimmed catalog when the catalog is not blank: server
        ' "srv1" with catalog " sales " gives "srv1 - sales". ODBC uses the DSN text. Every other
        ' type gets no suggestion from this code.
        Select Case co.ConnectionType

            Case DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.OracleOleDB, _
                    DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.SqlServer, _
                    DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.OLEDB, _
                    DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.Text
                ' Reads the server and catalog boxes even when they are hidden.
                db.FavoriteDbName = txtServer.Text + IIf(Not txtCatalog.Text.Trim = "", " - " + txtCatalog.Text.Trim, "")


            Case DBFavoritesBookshelf.DBFavoritesObjects.ConnectionObject.ConnectionTypes.ODBC
                db.FavoriteDbName = cboDSNList.Text
        End Select


        ' Shown modally, so nothing below runs until the naming dialog closes.
        db.ShowDialog()
        If db.Status Then      'user entered a name, so add it to the db
            ' The saved name is the one in the dialog when it closes, which may differ from the
            ' suggestion.
            co.ConnectionName = db.FavoriteDbName
            Dbf.Add(co)
        End If

    End Sub
    ''' <summary>
    ''' Connections act as directed edges between objects by key. Here only edges leaving pCurJoin
    ''' count, and each target object becomes one list item. The small-icon image list of the first
    ''' object serves both views, so every item's ImageIndex, which is its DataType, points into
    ''' that one list.
    ''' </summary>
    Private Sub Init()
        If xDoc IsNot Nothing Then
            FillInputsTree()
        End If

        If xDoc IsNot Nothing AndAlso _
            xDoc.CRObjectArray IsNot Nothing AndAlso _
            xDoc.CRObjectArray.Count > 0 Then
            lvSelectObject.LargeImageList = xDoc.CRObjectArray(0).SmallIconImages
            lvSelectObject.SmallImageList = xDoc.CRObjectArray(0).SmallIconImages
        End If

        For Each oneConnection As Connections In xDoc.ConnectionArray
            ' Edges into pCurJoin pass the outer test but are skipped by the inner one;
            ' FillInputsTree handles them.
            If oneConnection.ToCRObject = pCurJoin Or oneConnection.FromCRObject = pCurJoin Then
                If oneConnection.FromCRObject = pCurJoin Then
                    ' Looks up the target object by the edge's ToCRObject key.
                    Dim crObject As CRObjectIcon = xDoc.CRObjectArray.ItemData(oneConnection.ToCRObject)
                    Dim crListItem As New ListViewItem
                    crListItem.Text = crObject.Name
                    ' The alias in Tag is the key that the selection handler and DropDownPanel_Add
                    ' use to find the object again.
                    crListItem.Tag = crObject.Alias
                    crListItem.ImageIndex = crObject.DataType
                    lvSelectObject.Items.Add(crListItem)
                End If

            End If


        Next

    End Sub
    ''' <summary>
    ''' Builds one root node per object with an edge ending at pCurJoin, labelled as Name followed
    ''' by the alias in brackets. Each column of that object becomes a child node. m_InputTableCount
    ''' starts at zero, so after the loop it equals the number of input objects added.
    ''' </summary>
    Private Sub FillInputsTree()
        'title node should be CRObject alias
        m_InputTableCount = 0
        For Each oneConnection As Connections In xDoc.ConnectionArray
            If oneConnection.ToCRObject = pCurJoin Or oneConnection.FromCRObject = pCurJoin Then
                If oneConnection.ToCRObject = pCurJoin Then
                    Dim crObject As CRObjectIcon = xDoc.CRObjectArray.ItemData(oneConnection.FromCRObject)
                    Dim crNode As New TreeNode
                    crNode.Text = crObject.Name + " (" + crObject.Alias + ")"
                    crNode.ImageIndex = 8
                    crNode.SelectedImageIndex = 8
                    TreeColumns.Nodes.Add(crNode)
                    m_InputTableCount = m_InputTableCount + 1
                    ' An input with no column layout still gets its root node and is counted, but
                    ' it has no children.
                    If crObject.ColumnLayout IsNot Nothing Then
                        For Each col As FileStructure In crObject.ColumnLayout
                            Dim colNode As New TreeNode
                            colNode.Text = col.AliasColumnName
                            ' The column's Tag records its owning object's alias, and the node's
                            ' Tag holds the column itself.
                            col.Tag = crObject.Alias
                            colNode.Tag = col
                            ' The same index is used for the normal and selected image, so the
                            ' icon does not change when the node is selected.
                            colNode.ImageIndex = col.MapDataTypeToIndex
                            colNode.SelectedImageIndex = col.MapDataTypeToIndex
                            crNode.Nodes.Add(colNode)
                        Next
                    End If
                End If


            End If
        Next
        ' Expanded so every input's columns are visible without clicking.
        TreeColumns.ExpandAll()
    End Sub
    ''' <summary>
    ''' WinForms raises this event both when the old item is deselected and when the new one is
    ''' selected, so it can run with nothing selected. In that case, when the list holds exactly one
    ''' item, the item is reselected, which raises the event again. With any other count
    ''' SelectedItems(0) throws, and the catch only restores the full field set.
    ''' </summary>
    Private Sub lvSelectObject_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvSelectObject.SelectedIndexChanged
        Dim crObj As CRObjectIcon
        Dim col As FileStructure
        Dim crObjCast As Object
        crObjCast = Nothing

        Try
            If lvSelectObject.SelectedItems.Count = 0 Then
                If lvSelectObject.Items.Count = 1 Then
                    lvSelectObject.Items(0).Selected = True
                End If
            End If
            chkRunEveryJobRun.Enabled = True
            chkDropTable.Enabled = True
            Dim selectedAlias As String = lvSelectObject.SelectedItems(0).Tag
            For Each crObj In xDoc.CRObjectArray
                If crObj.Alias = selectedAlias Then
                    m_SelectedObject = crObj
                    ' Stored as Object so that the later GetConnectionInfo call is resolved at run
                    ' time against the object's actual class.
                    crObjCast = Convert.ChangeType(crObj, crObj.GetType)
                    Exit For
                End If
            Next
            ' These types cannot use the run-every-job-run and drop-table options, so both are
            ' disabled; every other type enables them.
            If TypeOf m_SelectedObject Is TextCRObjectIcon Or _
                TypeOf m_SelectedObject Is ORCLCRObjectIcon Or _
                TypeOf m_SelectedObject Is NZBULKCRObjectIcon Or _
                TypeOf m_SelectedObject Is MSSQLBULKCRObjectIcon Or _
                TypeOf m_SelectedObject Is PerfBookCRObjectIcon Or _
                TypeOf m_SelectedObject Is HashCRObjectIcon Then

                chkRunEveryJobRun.Enabled = False
                chkDropTable.Enabled = False
            Else
                chkRunEveryJobRun.Enabled = True
                chkDropTable.Enabled = True
            End If

            ' Resets visibility and labels first, so that fields hidden for the previously
            ' selected object show again before this type hides its own.
            ShowAllDBFields() 'make sure all determining/setting the last fields are not hidden when navigating between jobs

            ' Each native type below hides the DSN picker and sets its own database-type default
            ' through the matching DefaultSelectedIndexTo method.
            If TypeOf m_SelectedObject Is MSSQLCRObjectIcon Or _
            TypeOf m_SelectedObject Is MSSQLBULKCRObjectIcon Then
                lblSelectDataSource.Visible = False
                cboDSNList.Visible = False
                btnDSNList.Visible = False
                DefaultSelectedIndexToSqlServer()
            ElseIf TypeOf m_SelectedObject Is MySQLCRObjectIcon Then
                lblSelectDataSource.Visible = False
                cboDSNList.Visible = False
                btnDSNList.Visible = False
                DefaultSelectedIndexToMySQL()
            ElseIf TypeOf m_SelectedObject Is PGDBCRObjectIcon Then
                lblSelectDataSource.Visible = False
                cboDSNList.Visible = False
                btnDSNList.Visible = False
                DefaultSelectedIndexToPostgreSQL()
            ElseIf TypeOf m_SelectedObject Is PGCPCRObjectIcon Then
                lblSelectDataSource.Visible = False
                cboDSNList.Visible = False
                btnDSNList.Visible = False
                DefaultSelectedIndexToPostgreSQL()
            ElseIf TypeOf m_SelectedObject Is DB2CRObjectIcon Or _
            TypeOf m_SelectedObject Is DB2BulkCRObjectIcon Then
                lblSelectDataSource.Visible = False
                cboDSNList.Visible = False
                btnDSNList.Visible = False
                DefaultSelectedIndexToDB2()
            ElseIf TypeOf m_SelectedObject Is TDDNCRObjectIcon Or _
            TypeOf m_SelectedObject Is TDFLCRObjectIcon Or _
            TypeOf m_SelectedObject Is TDMLCRObjectIcon Or _
            TypeOf m_SelectedObject Is TDFLSACRObjectIcon Or _
            TypeOf m_SelectedObject Is TDMLSACRObjectIcon Then
                lblSelectDataSource.Visible = False
                cboDSNList.Visible = False
                btnDSNList.Visible = False
                ' The Teradata group also relabels the catalog field.
                lblCatalog.Text = "Database:"
                DefaultSelectedIndexToTeradata()
            Else
                'don't erase values found in next sections
                lblSelectDataSource.Visible = True
                cboDSNList.Visible = True
                btnDSNList.Visible = True
                ' DBSwitch and DBSwitcher choose the DSN label from their DatabaseType. "MSSQL"
                ' hides the picker the same way the native types do. Any other value keeps the
                ' label set by ShowAllDBFields.
                If TypeOf m_SelectedObject Is DBSwitchCRObjectIcon Then
                    Select Case CType(m_SelectedObject, DBSwitchCRObjectIcon).DatabaseType
                        Case "ODBC", "ODPNET"
                            lblSelectDataSource.Text = "Data Source (DSN):"
                        Case "OLEDB"
                            lblSelectDataSource.Text = "Select a data source:"
                        Case "MSSQL"
                            lblSelectDataSource.Visible = False
                            cboDSNList.Visible = False
                            btnDSNList.Visible = False
                            DefaultSelectedIndexToSqlServer()
                    End Select

                End If
                If TypeOf m_SelectedObject Is DBSwitcherCRObjectIcon Then
                    Select Case CType(m_SelectedObject, DBSwitcherCRObjectIcon).DatabaseType
                        Case "ODBC", "ODPNET"
                            lblSelectDataSource.Text = "Data Source (DSN):"
                        Case "OLEDB"
                            lblSelectDataSource.Text = "Select a data source:"
                        Case "MSSQL"
                            lblSelectDataSource.Visible = False
                            cboDSNList.Visible = False
                            btnDSNList.Visible = False
                            DefaultSelectedIndexToSqlServer()
                    End Select

                End If
                If TypeOf m_SelectedObject Is NZBULKCRObjectIcon Then
                    lblSelectDataSource.Text = "Select a data source:"
                    cboDSNList.Text = "NZOLEDB"
                    lblCatalog.Text = "Database: "
                End If

                'now some specifics
                If TypeOf m_SelectedObject Is ExcelCRObjectIcon Then
                    lblServer.Text = "Filename:"
                    lblCatalog.Visible = False
                    txtCatalog.Text = ""
                    txtCatalog.Visible = False
                    btnSelectFilename.Visible = True
                    lblOtherConnectStringParams.Visible = True
                    txtOtherConnectStringParams.Visible = True
                    txtOtherConnectStringParams.Text = "Extended Properties=""Excel 8.0;HDR=YES"""
                End If

                If TypeOf m_SelectedObject Is BSDBCRObjectIcon Then
                    lblSelectDataSource.Visible = False
                    cboDSNList.Visible = False
                    btnDSNList.Visible = False
                    lblServer.Text = "Filename:"
                    lblCatalog.Visible = False
                    txtCatalog.Text = ""
                    txtCatalog.Visible = False
                    btnSelectFilename.Visible = True
                    lblOtherConnectStringParams.Visible = True
                    txtOtherConnectStringParams.Visible = True
                    txtOtherConnectStringParams.Text = "Cache Size=256000;Page Size=2048;Synchronous=Off"
                    DefaultSelectedIndexToValtaTecDatabase()
                End If

                If TypeOf m_SelectedObject Is AccessCRObjectIcon Then
                    lblServer.Text = "Filename:"
                    lblCatalog.Visible = False
                    txtCatalog.Text = ""
                    txtCatalog.Visible = False
                    btnSelectFilename.Visible = True
                    lblOtherConnectStringParams.Visible = True
                    txtOtherConnectStringParams.Visible = True
                    txtOtherConnectStringParams.Text = ""
                End If
            End If

            ' All fields are cleared before GetConnectionInfo runs. If that call throws, the
            ' screen is left empty instead of showing the previous object's values.
            Dim strTableName As String = ""
            Dim strDSN As String = ""
            Dim strUsername As String = ""
            Dim strPassword As String = ""
            Dim strCatalog As String = ""
            Dim strOtherConnectionParams As String = ""
            Dim strServer As String = ""
            txtTableName.Text = strTableName
            cboDSNList.Text = strDSN
            txtUserName.Text = strUsername
            txtPassword.Text = strPassword
            txtCatalog.Text = strCatalog
            txtServer.Text = strServer
            txtOtherConnectStringParams.Text = strOtherConnectionParams
            ' The arguments are passed ByRef and come back filled. Their order is table, DSN,
            ' user, password, catalog, other params and server. The values written back below
            ' replace the presets from the type sections above, including the other params.
            crObjCast.GetConnectionInfo(strTableName, strDSN, strUsername, strPassword, strCatalog, strOtherConnectionParams, strServer)
            txtTableName.Text = strTableName
            cboDSNList.Text = strDSN
            txtUserName.Text = strUsername
            txtPassword.Text = strPassword
            txtCatalog.Text = strCatalog
            txtServer.Text = strServer
            txtOtherConnectStringParams.Text = strOtherConnectionParams
            'backup original object here, 
            'currently reload every time
            m_OrigFs = DirectCast(crObjCast, CRObjectIcon).ColumnLayout.Clone
            For Each col In DirectCast(crObjCast, CRObjectIcon).ColumnLayout
                ' While a column is in the grid, its Tag holds its Code.
                col.Tag = col.Code
            Next
            ' The grid edits the object's own layout collection, not the clone kept in m_OrigFs.
            m_FsGrid.FileStructure = DirectCast(crObjCast, CRObjectIcon).ColumnLayout

            ' Only a DSN that is not blank triggers the guess, and the guess runs after the
            ' DefaultSelectedIndexTo calls above.
            If strDSN IsNot Nothing Then
                If strDSN.Trim <> "" Then
                    cboDSNList.Text = strDSN
                    BestGuessTheDatabaseType(strDSN)
                End If
            End If
        Catch ex As Exception
            ' On any failure, the full field set is shown again.
            ShowAllDBFields()
        End Try
    End Sub
    ''' <summary>
    ''' Makes every connection field visible with its default label, clears the other params and
    ''' hides the filename button. The server, catalog, user name and password text are left as they
    ''' are.
    ''' </summary>
    Private Sub ShowAllDBFields()
        lblSelectDataSource.Text = "Select a data source:"
        cboDSNList.Visible = True
        btnDSNList.Visible = True
        lblServer.Visible = True
        lblServer.Text = "Server:"
        txtServer.Visible = True
        lblUserName.Visible = True
        txtUserName.Visible = True
        lblPassword.Visible = True
        txtPassword.Visible = True
        lblCatalog.Visible = True
        txtCatalog.Visible = True
        lblOtherConnectStringParams.Visible = True
        txtOtherConnectStringParams.Visible = True
        txtOtherConnectStringParams.Text = ""
        btnSelectFilename.Visible = False
    End Sub

End Class
End Namespace
