' Edits the connection and source settings of one SAP data object passed to the constructor: a
' BAPI function, BW cube, query or table. The constructor records which of the four object types
' it received. On Load the license is applied and the matching LoadX method copies the object's
' settings into the text boxes, combos and parameter grid. The matching SaveX method copies them
' back, taking connection type, server and URL from BuildSAPConnection. m_Object, m_Type,
' m_CurrentFileStructure and m_SelectionParametersDT carry state from the load step to the save
' step, while ConnectToSAP builds m_Utils from the same fields to test a connection and reports
' progress through UpdateStatus.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports ProgressReporting
Imports System.ComponentModel
Imports XDoc.BeldeTia
Imports XDoc.CRKeyTable
Imports XDoc.CRFs.CRStructure

Namespace AldaZo
Partial Public Class SAPWizard
    Inherits System.Windows.Forms.Form

#Region "Declares"

#End Region

#Region "New()"

    ''' <summary>
    ''' Stores the object to edit and the license string. An object of none of the four types, or
    ''' Nothing, leaves m_Type unset by this constructor.
    ''' </summary>
    Public Sub New(ByRef SAPObject As Object, ByVal SAPLicense As String)
        MyBase.new()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_Object = SAPObject
        m_SAPLicense = SAPLicense
        ' A Nothing license becomes "" so the Load handler always passes a string to SetLic.
        If m_SAPLicense Is Nothing Then m_SAPLicense = ""
        ' m_Utils starts empty; ConnectToSAP creates it on first use and replaces it on each later
        ' call.
        m_Utils = Nothing
        'Add any initialization after the InitializeComponent() call.

        If Not (m_Object Is Nothing) Then
            ' The four tests are separate Ifs rather than ElseIf, so an object matching more than
            ' one type would end with the last match.
            If TypeOf (m_Object) Is SAPBAPICRObjectIcon Then
                m_Type = SAPUtilities.SAPObjectTypes.BAPI
            End If

            If TypeOf (m_Object) Is SAPBWCRObjectIcon Then
                m_Type = SAPUtilities.SAPObjectTypes.BW
            End If

            If TypeOf (m_Object) Is SAPQUERYCRObjectIcon Then
                m_Type = SAPUtilities.SAPObjectTypes.QUERY
            End If

            If TypeOf (m_Object) Is SAPTBLCRObjectIcon Then
                m_Type = SAPUtilities.SAPObjectTypes.TABLE
            End If
        End If
    End Sub
#End Region

#Region "Form"

    Private Sub SAPWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Blanks all five status labels before anything loads.
        UpdateStatus("", 0)
        ' Defaults the query workspace to index 0 (Global); LoadSAPQuery overrides this when the
        ' object is a query.
        Me.cboQueryWorkspace.SelectedIndex = 0
        ' The license reaches the ERPConnect library before any loader runs or any connection is
        ' tried.
        ERPConnect.LIC.SetLic(m_SAPLicense)
        ' Only the loader for m_Type runs; controls on the other pages keep their designer values.
        Select Case m_Type
            Case SAPUtilities.SAPObjectTypes.BAPI
                LoadBAPI()
            Case SAPUtilities.SAPObjectTypes.BW
                LoadSAPBW()
            Case SAPUtilities.SAPObjectTypes.QUERY
                LoadSAPQuery()
            Case SAPUtilities.SAPObjectTypes.TABLE
                LoadSAPTable()
        End Select

    End Sub

#End Region

#Region "Load/Save"

    ''' <summary>
    ''' Copies a BAPI object's settings into the form and binds its selection parameters to the
    ''' function grid.
    ''' </summary>
    Sub LoadBAPI()
        Dim bapicrObj As SAPBAPICRObjectIcon = CType(m_Object, SAPBAPICRObjectIcon)

        ' Changing SelectedIndex raises SelectedIndexChanged, which calls ShowProxyFields; the
        ' proxy boxes are filled after this, so the object's values replace anything that call
        ' cleared or reset. DIRECT shows Server in the shared server box and HTTP shows HttpURL;
        ' any other type leaves the combo and server box untouched.
        Select Case bapicrObj.ConnectionType
            Case SAPConnection.SAPConnectionTypes.DIRECT
                Me.cboConnectionType.SelectedIndex = 0
                Me.lblServer.Text = "Server:"
                Me.txtServer.Text = bapicrObj.Server

            Case SAPConnection.SAPConnectionTypes.HTTP
                Me.cboConnectionType.SelectedIndex = 1
                Me.lblServer.Text = "Http URL:"
                Me.txtServer.Text = bapicrObj.HttpURL

        End Select

        Me.txtUser.Text = bapicrObj.SignOn
        Me.txtPassword.Text = bapicrObj.Password
        Me.txtLanguage.Text = bapicrObj.Language
        ' SystemNumber round-trips through ToString here and CInt in SaveBAPI, so "01" would be
        ' saved as "1".
        Me.txtSystemNumber.Text = bapicrObj.SystemNumber.ToString()
        Me.txtClientID.Text = bapicrObj.ClientID

        Me.txtProxy.Text = bapicrObj.HttpProxy
        Me.txtProxyUser.Text = bapicrObj.HttpProxyUsername
        Me.txtProxyPassword.Text = bapicrObj.HttpProxyPassword
        Me.txtHTTPTimeout.Text = bapicrObj.HttpTimeout.ToString()

        Me.txtFunctionName.Text = bapicrObj.FunctionName

        ' The form works on the result of Clone; SaveBAPI hands a further Clone back, so layout
        ' changes reach the object only on save.
        m_CurrentFileStructure = bapicrObj.ColumnLayout.Clone()
        ' The grid edits this DataTable directly, and SaveBAPI passes the same table to
        ' SaveDataTable.
        m_SelectionParametersDT = bapicrObj.SelectionParameters.BuildDataTable()
        Me.ugFunc.DataSource = m_SelectionParametersDT
    End Sub

    ''' <summary>
    ''' Writes the form back into the BAPI object. Because connection type, server and URL come from
    ''' BuildSAPConnection, an HTTP object gets Server "" and a DIRECT object gets HttpURL "". A
    ''' non-numeric system number or timeout makes CInt throw, and the properties set before that
    ''' line stay changed.
    ''' </summary>
    Sub SaveBAPI()

        Dim tmpSAPConn As SAPConnection = Me.BuildSAPConnection
        CType(m_Object, SAPBAPICRObjectIcon).ConnectionType = tmpSAPConn.ConnectionType
        CType(m_Object, SAPBAPICRObjectIcon).Server = tmpSAPConn.Server
        CType(m_Object, SAPBAPICRObjectIcon).HttpURL = tmpSAPConn.HttpURL
        CType(m_Object, SAPBAPICRObjectIcon).SignOn = Me.txtUser.Text
        CType(m_Object, SAPBAPICRObjectIcon).Password = Me.txtPassword.Text
        CType(m_Object, SAPBAPICRObjectIcon).Language = Me.txtLanguage.Text
        ' CInt rounds to even, so "2.5" (which passes IsNumeric) is saved as "2", and "1.5" also
        ' as "2".
        CType(m_Object, SAPBAPICRObjectIcon).SystemNumber = CStr(CInt(Me.txtSystemNumber.Text))
        CType(m_Object, SAPBAPICRObjectIcon).ClientID = Me.txtClientID.Text

        ' Proxy values come from the text boxes, not tmpSAPConn; ShowProxyFields blanks them and
        ' sets the timeout to "120" whenever DIRECT is selected.
        CType(m_Object, SAPBAPICRObjectIcon).HttpProxy = Me.txtProxy.Text
        CType(m_Object, SAPBAPICRObjectIcon).HttpProxyUsername = Me.txtProxyUser.Text
        CType(m_Object, SAPBAPICRObjectIcon).HttpProxyPassword = Me.txtProxyPassword.Text
        CType(m_Object, SAPBAPICRObjectIcon).HttpTimeout = CInt(Me.txtHTTPTimeout.Text)

        CType(m_Object, SAPBAPICRObjectIcon).FunctionName = Me.txtFunctionName.Text

        CType(m_Object, SAPBAPICRObjectIcon).ColumnLayout = m_CurrentFileStructure.Clone()
        CType(m_Object, SAPBAPICRObjectIcon).SelectionParameters.SaveDataTable(m_SelectionParametersDT)

    End Sub

    ''' <summary>
    ''' Same copy as LoadBAPI for a BW object, adding the cube name and binding the BW grid.
    ''' </summary>
    Sub LoadSAPBW()

        Dim bwcrObj As SAPBWCRObjectIcon = CType(m_Object, SAPBWCRObjectIcon)

        Select Case bwcrObj.ConnectionType
            Case SAPConnection.SAPConnectionTypes.DIRECT
                Me.cboConnectionType.SelectedIndex = 0
                Me.lblServer.Text = "Server:"
                Me.txtServer.Text = bwcrObj.Server

            Case SAPConnection.SAPConnectionTypes.HTTP
                Me.cboConnectionType.SelectedIndex = 1
                Me.lblServer.Text = "Http URL:"
                Me.txtServer.Text = bwcrObj.HttpURL

        End Select

        Me.txtUser.Text = bwcrObj.SignOn
        Me.txtPassword.Text = bwcrObj.Password
        Me.txtLanguage.Text = bwcrObj.Language
        Me.txtSystemNumber.Text = bwcrObj.SystemNumber.ToString()
        Me.txtClientID.Text = bwcrObj.ClientID

        Me.txtProxy.Text = bwcrObj.HttpProxy
        Me.txtProxyUser.Text = bwcrObj.HttpProxyUsername
        Me.txtProxyPassword.Text = bwcrObj.HttpProxyPassword
        Me.txtHTTPTimeout.Text = bwcrObj.HttpTimeout.ToString()

        Me.txtCubeName.Text = bwcrObj.CubeName

        m_CurrentFileStructure = bwcrObj.ColumnLayout.Clone()
        m_SelectionParametersDT = bwcrObj.SelectionParameters.BuildDataTable()
        Me.ugBWCube.DataSource = m_SelectionParametersDT

    End Sub

    ''' <summary>
    ''' Mirror of SaveBAPI for BW objects, with the same conversions and the same partial write when
    ''' a number fails to convert.
    ''' </summary>
    Sub SaveSAPBW()

        Dim tmpSAPConn As SAPConnection = Me.BuildSAPConnection
        CType(m_Object, SAPBWCRObjectIcon).ConnectionType = tmpSAPConn.ConnectionType
        CType(m_Object, SAPBWCRObjectIcon).Server = tmpSAPConn.Server
        CType(m_Object, SAPBWCRObjectIcon).HttpURL = tmpSAPConn.HttpURL
        CType(m_Object, SAPBWCRObjectIcon).SignOn = Me.txtUser.Text
        CType(m_Object, SAPBWCRObjectIcon).Password = Me.txtPassword.Text
        CType(m_Object, SAPBWCRObjectIcon).Language = Me.txtLanguage.Text
        CType(m_Object, SAPBWCRObjectIcon).SystemNumber = CStr(CInt(Me.txtSystemNumber.Text))
        CType(m_Object, SAPBWCRObjectIcon).ClientID = Me.txtClientID.Text

        CType(m_Object, SAPBWCRObjectIcon).HttpProxy = Me.txtProxy.Text
        CType(m_Object, SAPBWCRObjectIcon).HttpProxyUsername = Me.txtProxyUser.Text
        CType(m_Object, SAPBWCRObjectIcon).HttpProxyPassword = Me.txtProxyPassword.Text
        CType(m_Object, SAPBWCRObjectIcon).HttpTimeout = CInt(Me.txtHTTPTimeout.Text)

        CType(m_Object, SAPBWCRObjectIcon).CubeName = Me.txtCubeName.Text

        CType(m_Object, SAPBWCRObjectIcon).ColumnLayout = m_CurrentFileStructure.Clone()
        CType(m_Object, SAPBWCRObjectIcon).SelectionParameters.SaveDataTable(m_SelectionParametersDT)

    End Sub

    ''' <summary>
    ''' Same copy as LoadBAPI for a query object, adding query name, user group and workspace.
    ''' </summary>
    Sub LoadSAPQuery()
        Dim qrycrObj As SAPQUERYCRObjectIcon = CType(m_Object, SAPQUERYCRObjectIcon)

        Select Case qrycrObj.ConnectionType
            Case SAPConnection.SAPConnectionTypes.DIRECT
                Me.cboConnectionType.SelectedIndex = 0
                Me.lblServer.Text = "Server:"
                Me.txtServer.Text = qrycrObj.Server

            Case SAPConnection.SAPConnectionTypes.HTTP
                Me.cboConnectionType.SelectedIndex = 1
                Me.lblServer.Text = "Http URL:"
                Me.txtServer.Text = qrycrObj.HttpURL

        End Select

        Me.txtUser.Text = qrycrObj.SignOn
        Me.txtPassword.Text = qrycrObj.Password
        Me.txtLanguage.Text = qrycrObj.Language
        Me.txtSystemNumber.Text = qrycrObj.SystemNumber.ToString()
        Me.txtClientID.Text = qrycrObj.ClientID

        Me.txtProxy.Text = qrycrObj.HttpProxy
        Me.txtProxyUser.Text = qrycrObj.HttpProxyUsername
        Me.txtProxyPassword.Text = qrycrObj.HttpProxyPassword
        Me.txtHTTPTimeout.Text = qrycrObj.HttpTimeout.ToString()

        Me.txtQueryName.Text = qrycrObj.QueryName
        Me.txtQueryUserGroup.Text = qrycrObj.UserGroup
        ' Global maps to index 0 and Standard to 1; any other workspace keeps the index 0 set in
        ' the Load handler.
        Select Case qrycrObj.Workspace
            Case SAPUtilities.SAPWorkspaces.Global
                Me.cboQueryWorkspace.SelectedIndex = 0
            Case SAPUtilities.SAPWorkspaces.Standard
                Me.cboQueryWorkspace.SelectedIndex = 1
        End Select

        m_CurrentFileStructure = qrycrObj.ColumnLayout.Clone()
        m_SelectionParametersDT = qrycrObj.SelectionParameters.BuildDataTable()
        ' The query grid is bound to the selection table so edits land in m_SelectionParametersDT.
        Me.ugQuery.DataSource = m_SelectionParametersDT
    End Sub

    ''' <summary>
    ''' Mirror of SaveBAPI for query objects, adding query name, user group and workspace.
    ''' </summary>
    Sub SaveSAPQuery()

        Dim tmpSAPConn As SAPConnection = Me.BuildSAPConnection
        CType(m_Object, SAPQUERYCRObjectIcon).ConnectionType = tmpSAPConn.ConnectionType
        CType(m_Object, SAPQUERYCRObjectIcon).Server = tmpSAPConn.Server
        CType(m_Object, SAPQUERYCRObjectIcon).HttpURL = tmpSAPConn.HttpURL
        CType(m_Object, SAPQUERYCRObjectIcon).SignOn = Me.txtUser.Text
        CType(m_Object, SAPQUERYCRObjectIcon).Password = Me.txtPassword.Text
        CType(m_Object, SAPQUERYCRObjectIcon).Language = Me.txtLanguage.Text
        CType(m_Object, SAPQUERYCRObjectIcon).SystemNumber = CStr(CInt(Me.txtSystemNumber.Text))
        CType(m_Object, SAPQUERYCRObjectIcon).ClientID = Me.txtClientID.Text

        CType(m_Object, SAPQUERYCRObjectIcon).HttpProxy = Me.txtProxy.Text
        CType(m_Object, SAPQUERYCRObjectIcon).HttpProxyUsername = Me.txtProxyUser.Text
        CType(m_Object, SAPQUERYCRObjectIcon).HttpProxyPassword = Me.txtProxyPassword.Text
        CType(m_Object, SAPQUERYCRObjectIcon).HttpTimeout = CInt(Me.txtHTTPTimeout.Text)

        CType(m_Object, SAPQUERYCRObjectIcon).QueryName = Me.txtQueryName.Text
        CType(m_Object, SAPQUERYCRObjectIcon).UserGroup = Me.txtQueryUserGroup.Text

        ' Index 0 saves Global and index 1 saves Standard; any other index leaves Workspace as it
        ' was.
        Select Case Me.cboQueryWorkspace.SelectedIndex
            Case 0
                CType(m_Object, SAPQUERYCRObjectIcon).Workspace = SAPUtilities.SAPWorkspaces.Global
            Case 1
                CType(m_Object, SAPQUERYCRObjectIcon).Workspace = SAPUtilities.SAPWorkspaces.Standard
        End Select

        CType(m_Object, SAPQUERYCRObjectIcon).ColumnLayout = m_CurrentFileStructure.Clone()
        CType(m_Object, SAPQUERYCRObjectIcon).SelectionParameters.SaveDataTable(m_SelectionParametersDT)

    End Sub

    ''' <summary>
    ''' Tables bind no parameter grid and use the WHERE clause box instead. The selection table is
    ''' still built, so SaveSAPTable writes it back unchanged.
    ''' </summary>
    Sub LoadSAPTable()

        Dim tblcrObj As SAPTBLCRObjectIcon = CType(m_Object, SAPTBLCRObjectIcon)

        Select Case tblcrObj.ConnectionType
            Case SAPConnection.SAPConnectionTypes.DIRECT
                Me.cboConnectionType.SelectedIndex = 0
                Me.lblServer.Text = "Server:"
                Me.txtServer.Text = tblcrObj.Server

            Case SAPConnection.SAPConnectionTypes.HTTP
                Me.cboConnectionType.SelectedIndex = 1
                Me.lblServer.Text = "Http URL:"
                Me.txtServer.Text = tblcrObj.HttpURL

        End Select

        Me.txtUser.Text = tblcrObj.SignOn
        Me.txtPassword.Text = tblcrObj.Password
        Me.txtLanguage.Text = tblcrObj.Language
        Me.txtSystemNumber.Text = tblcrObj.SystemNumber.ToString()
        Me.txtClientID.Text = tblcrObj.ClientID

        Me.txtProxy.Text = tblcrObj.HttpProxy
        Me.txtProxyUser.Text = tblcrObj.HttpProxyUsername
        Me.txtProxyPassword.Text = tblcrObj.HttpProxyPassword
        Me.txtHTTPTimeout.Text = tblcrObj.HttpTimeout.ToString()

        Me.txtTableName.Text = tblcrObj.TableName
        ' Package size round-trips through ToString and CInt; its Validating handler blocks
        ' non-numeric text.
        Me.txtTablePackageSize.Text = tblcrObj.PackageSize.ToString()

        m_CurrentFileStructure = tblcrObj.ColumnLayout.Clone()
        m_SelectionParametersDT = tblcrObj.SelectionParameters.BuildDataTable()
        Me.txtTableWHEREClause.Text = tblcrObj.WHEREClause
    End Sub

    ''' <summary>
    ''' Mirror of SaveBAPI for table objects, adding table name, package size and WHERE clause; the
    ''' clause is written last.
    ''' </summary>
    Sub SaveSAPTable()

        Dim tmpSAPConn As SAPConnection = Me.BuildSAPConnection
        CType(m_Object, SAPTBLCRObjectIcon).ConnectionType = tmpSAPConn.ConnectionType
        CType(m_Object, SAPTBLCRObjectIcon).Server = tmpSAPConn.Server
        CType(m_Object, SAPTBLCRObjectIcon).HttpURL = tmpSAPConn.HttpURL
        CType(m_Object, SAPTBLCRObjectIcon).SignOn = Me.txtUser.Text
        CType(m_Object, SAPTBLCRObjectIcon).Password = Me.txtPassword.Text
        CType(m_Object, SAPTBLCRObjectIcon).Language = Me.txtLanguage.Text
        CType(m_Object, SAPTBLCRObjectIcon).SystemNumber = CStr(CInt(Me.txtSystemNumber.Text))
        CType(m_Object, SAPTBLCRObjectIcon).ClientID = Me.txtClientID.Text

        CType(m_Object, SAPTBLCRObjectIcon).HttpProxy = Me.txtProxy.Text
        CType(m_Object, SAPTBLCRObjectIcon).HttpProxyUsername = Me.txtProxyUser.Text
        CType(m_Object, SAPTBLCRObjectIcon).HttpProxyPassword = Me.txtProxyPassword.Text
        CType(m_Object, SAPTBLCRObjectIcon).HttpTimeout = CInt(Me.txtHTTPTimeout.Text)

        CType(m_Object, SAPTBLCRObjectIcon).TableName = Me.txtTableName.Text
        ' "5000" is saved as 5000; empty text makes CInt throw here, after the connection fields
        ' are already set.
        CType(m_Object, SAPTBLCRObjectIcon).PackageSize = CInt(Me.txtTablePackageSize.Text)

        CType(m_Object, SAPTBLCRObjectIcon).ColumnLayout = m_CurrentFileStructure.Clone()
        CType(m_Object, SAPTBLCRObjectIcon).SelectionParameters.SaveDataTable(m_SelectionParametersDT)
        CType(m_Object, SAPTBLCRObjectIcon).WHEREClause = Me.txtTableWHEREClause.Text

    End Sub
#End Region

#Region "Privates"

    ''' <summary>
    ''' Gives both the query and BW grids two value lists, SIGNS with 2 items and OPERATORS with 10,
    ''' plus immediate scrolling. An exception ends the setup at that point and is not reported.
    ''' </summary>
    Private Sub InitInternals()
        Try
            ' Add creates each list under a key, which the With blocks below use to look it up.
            Me.ugQuery.DisplayLayout.ValueLists.Add("SIGNS")
            Me.ugQuery.DisplayLayout.ValueLists.Add("OPERATORS")
            Me.ugQuery.DisplayLayout.ScrollStyle = ScrollStyle.Immediate

            With Me.ugQuery.DisplayLayout.ValueLists("SIGNS").ValueListItems
                ' Clearing before adding leaves exactly the listed items, even if the list already
                ' had entries.
                .Clear()
                .Add("Include")
                .Add("Exclude")
            End With

            With Me.ugQuery.DisplayLayout.ValueLists("OPERATORS").ValueListItems
                .Clear()
                .Add("Equals")
                .Add("Between")
                .Add("GreaterThan")
                .Add("GreaterThanOrEqualTo")
                .Add("LessThan")
                .Add("LessThanOrEqualTo")
                .Add("MatchesPattern")
                .Add("NotBetween")
                .Add("NotEquals")
                .Add("NotMatchesPattern")
            End With

            'init bw grid
            Me.ugBWCube.DisplayLayout.ValueLists.Add("SIGNS")
            ' The BW grid gets the same two lists with the same items as the query grid.
            Me.ugBWCube.DisplayLayout.ValueLists.Add("OPERATORS")
            Me.ugBWCube.DisplayLayout.ScrollStyle = ScrollStyle.Immediate

            With Me.ugBWCube.DisplayLayout.ValueLists("SIGNS").ValueListItems
                .Clear()
                .Add("Include")
                .Add("Exclude")
            End With

            With Me.ugBWCube.DisplayLayout.ValueLists("OPERATORS").ValueListItems
                .Clear()
                .Add("Equals")
                .Add("Between")
                .Add("GreaterThan")
                .Add("GreaterThanOrEqualTo")
                .Add("LessThan")
                .Add("LessThanOrEqualTo")
                .Add("MatchesPattern")
                .Add("NotBetween")
                .Add("NotEquals")
                .Add("NotMatchesPattern")
            End With

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Called on load and, once ConnectToSAP wires it, by m_Utils.UpdateStatus. The same text goes
    ''' to all five status labels, and a Nothing message shows as "".
    ''' </summary>
    Public Sub UpdateStatus(ByVal msg As String, ByVal pct As Integer)
        If (msg Is Nothing) Then msg = ""
        Me.lblStatus.Text = msg
        Me.lblStatus1.Text = msg
        Me.lblStatus2.Text = msg
        Me.lblStatus3.Text = msg
        Me.lblStatus4.Text = msg
        ' DoEvents lets the labels repaint while a long SAP call keeps the UI thread busy.
        Application.DoEvents()
    End Sub

#Region "Connection"

    ''' <summary>
    ''' Shows the proxy and timeout fields for HTTP and hides them for DIRECT, using the same index
    ''' mapping as GetSAPConnectionType.
    ''' </summary>
    Private Sub cboConnectionType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboConnectionType.SelectedIndexChanged
        Select Case Me.GetSAPConnectionType
            Case SAPConnection.SAPConnectionTypes.DIRECT
                ShowProxyFields(False)
            Case SAPConnection.SAPConnectionTypes.HTTP
                ShowProxyFields(True)
        End Select
    End Sub

    ''' <summary>
    ''' Showing keeps the current values. Hiding also resets them: proxy, user and password become
    ''' "" and timeout becomes "120", the same default BuildSAPConnection uses for DIRECT.
    ''' </summary>
    Private Sub ShowProxyFields(ByVal ShouldShow As Boolean)
        lblProxySetup.Visible = ShouldShow
        lblProxy.Visible = ShouldShow
        lblProxyUser.Visible = ShouldShow
        lblProxyPassword.Visible = ShouldShow
        lblHTTPTimeout.Visible = ShouldShow
        txtProxy.Visible = ShouldShow
        If (ShouldShow = False) Then
            Me.txtProxy.Text = ""
        End If

        txtProxyUser.Visible = ShouldShow
        If (ShouldShow = False) Then
            Me.txtProxyUser.Text = ""
        End If

        txtProxyPassword.Visible = ShouldShow
        If (ShouldShow = False) Then
            Me.txtProxyPassword.Text = ""
        End If

        txtHTTPTimeout.Visible = ShouldShow
        If (ShouldShow = False) Then
            Me.txtHTTPTimeout.Text = "120"
        End If

    End Sub

    ''' <summary>
    ''' Builds a connection from the current form fields; ConnectToSAP and each SaveX call it. CInt
    ''' on the system number, and for HTTP on the timeout, throws on non-numeric text.
    ''' </summary>
    Public Function BuildSAPConnection() As SAPConnection

        Dim tmpSAPConn As New SAPConnection
        tmpSAPConn.Username = Me.txtUser.Text
        tmpSAPConn.Password = Me.txtPassword.Text
        tmpSAPConn.Language = Me.txtLanguage.Text
        tmpSAPConn.SystemNumber = CInt(Me.txtSystemNumber.Text)
        tmpSAPConn.ClientID = Me.txtClientID.Text

        tmpSAPConn.ConnectionType = Me.GetSAPConnectionType

        ' The server box is shared. For HTTP its text is the URL and Server is blanked; for DIRECT
        ' it is the server and every HTTP field is blanked, so the unused address is always "".
        If tmpSAPConn.ConnectionType = SAPConnection.SAPConnectionTypes.HTTP Then
            tmpSAPConn.HttpURL = Me.txtServer.Text
            tmpSAPConn.Server = ""

            tmpSAPConn.HttpProxy = Me.txtProxy.Text
            tmpSAPConn.HttpProxyUsername = Me.txtProxyUser.Text
            tmpSAPConn.HttpProxyPassword = Me.txtProxyPassword.Text
            tmpSAPConn.HttpTimeout = CInt(Me.txtHTTPTimeout.Text)

        Else 'Direct

            tmpSAPConn.Server = Me.txtServer.Text
            tmpSAPConn.HttpURL = ""

            tmpSAPConn.HttpProxy = ""
            tmpSAPConn.HttpProxyUsername = ""
            tmpSAPConn.HttpProxyPassword = ""
            ' A fixed 120 regardless of what the hidden timeout box holds.
            tmpSAPConn.HttpTimeout = 120  'default - unused for DIRECT

        End If

        Return tmpSAPConn

    End Function

    ''' <summary>
    ''' Index 1 is HTTP; any other index, including -1 for no selection, is DIRECT.
    ''' </summary>
    Public Function GetSAPConnectionType() As SAPConnection.SAPConnectionTypes
        If Me.cboConnectionType.SelectedIndex = 1 Then  'Http
            Return SAPConnection.SAPConnectionTypes.HTTP
        Else  'direct
            Return SAPConnection.SAPConnectionTypes.DIRECT
        End If
    End Function

    ''' <summary>
    ''' Returns True only when m_Utils.Connect succeeds. A failure reported by Connect returns False
    ''' and shows a message only if ShowMessages is set. An exception shows a message if
    ''' ShowMessages is set, and otherwise is rethrown as a new Exception with the same text.
    ''' </summary>
    Private Function ConnectToSAP(ByVal ShowMessages As Boolean, ByVal ShowSuccessMessage As Boolean) As Boolean

        Dim strError As String = ""
        Dim bStatus As Boolean = False
        Dim strMsg As String = ""
        Dim CRLF As String = ControlChars.CrLf

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim tmpSAPConn As SAPConnection = Me.BuildSAPConnection

            ' Keeps a single SAPUtilities: the previous one is cleaned up and dropped before the
            ' new one is built.
            If Me.m_Utils IsNot Nothing Then
                Me.m_Utils.CleanUp()
                Me.m_Utils = Nothing
            End If

            ' Built from the form's current fields, so a test reflects edits that have not been
            ' saved.
            Me.m_Utils = New SAPUtilities(tmpSAPConn)
            'wire up the update status event so we can show the user whats going on.
            AddHandler Me.m_Utils.UpdateStatus, AddressOf Me.UpdateStatus

            ' Connect returns its error text through strError; blank text selects the generic
            ' message below.
            bStatus = Me.m_Utils.Connect(strError)
            If bStatus Then
                If ShowSuccessMessage Then
                    MsgBox("Connection Successful!", MsgBoxStyle.Information, "Information")
                End If
            Else
                ' A strError of "  " trims to "" and so gets the generic message instead.
                If strError.Trim <> "" Then
                    strMsg = "Unable to connnect..." & CRLF & CRLF
                    strMsg &= strError
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    If ShowMessages Then
                        MsgBox(strMsg, MsgBoxStyle.Exclamation, "Error")
                    End If
                Else
                    'Raise a generic message since I'm not sure it will be in plain text
                    strMsg = "Unable to connnect to the specified host" & CRLF & CRLF
                    strMsg &= "[No specific error was returned]"
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    If ShowMessages Then
                        MsgBox(strMsg, MsgBoxStyle.Exclamation, "Error")
                    End If
                End If

            End If
        Catch ex As Exception
            ' This also catches CInt failures in BuildSAPConnection, such as a non-numeric system
            ' number.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            strMsg = "Unable to connnect..." & CRLF & CRLF
            strMsg &= ex.Message
            If ShowMessages Then
                MsgBox(strMsg, MsgBoxStyle.Exclamation, "Error")
            Else
                ' The new exception's message is the prefix plus ex.Message; the Finally block
                ' still restores the cursor first.
                Throw New Exception(strMsg)
            End If
        Finally
            ' Runs on every path, including the rethrow, so the wait cursor never outlasts the
            ' call.
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

        Return bStatus
    End Function

    Private Sub llTestConnection_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llTestConnection.LinkClicked
        ' A manual test shows both failure and success messages.
        ConnectToSAP(True, True)
    End Sub


#End Region

    ''' <summary>
    ''' Rejects non-numeric timeouts, including empty text, resets the box to "0" and sets e.Cancel
    ''' so focus stays in the box.
    ''' </summary>
    Private Sub txtHTTPTimeout_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtHTTPTimeout.Validating
        If (Not IsNumeric(txtHTTPTimeout.Text)) Then
            MsgBox("This field only accepts numeric values", MsgBoxStyle.Exclamation, "Validation")
            txtHTTPTimeout.Text = "0"
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Same check for the system number, which is reset to "1" so the later CInt calls get a
    ''' number.
    ''' </summary>
    Private Sub txtSystemNumber_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSystemNumber.Validating
        If Not IsNumeric(txtSystemNumber.Text) Then
            MsgBox("This field only accepts numeric values", MsgBoxStyle.Exclamation, "Validation")
            Me.txtSystemNumber.Text = "1"
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Same check for package size, but the text is kept so the user can correct it.
    ''' </summary>
    Private Sub txtTablePackageSize_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtTablePackageSize.Validating
        If Not IsNumeric(Me.txtTablePackageSize.Text) Then
            MsgBox("This field only accepts numeric values", MsgBoxStyle.Exclamation, "Error")
            e.Cancel = True
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Moves the function grid's active cell up one, then to the first row and first column; any
    ''' exception from these actions is discarded.
    ''' </summary>
    Public Sub FuncGotoFirstRow()
        Try
            ugFunc.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell, False, False)
            ugFunc.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstRowInGrid, False, False)
            ugFunc.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstColumnInGrid, False, False)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same steps as FuncGotoFirstRow, except it ends on the last row.
    ''' </summary>
    Public Sub FuncGotoLastRow()
        Try
            ugFunc.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell, False, False)
            ugFunc.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastRowInGrid, False, False)
            ugFunc.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstColumnInGrid, False, False)
        Catch ex As Exception

        End Try
    End Sub


End Class

End Namespace
