' Implements a dialog that shows and edits the SELECT statement for one data-source icon, along
' with its WHERE and HAVING clauses. The constructor checks the runtime type of the passed object,
' stores it in the matching typed field, records a type tag in m_Type and hides Apply when the
' icon is set not to generate SQL. On Load the tag picks the branch that either builds SQL through
' SQLBuilder or shows the icon's stored SQLSelect. Apply and OK write the clause boxes back into
' the icon and rebuild; OK then copies the boxes into the backing fields read through the
' properties and sets Status before closing.
#Region "Imports statements"
Imports XDoc.CRWizard
Imports XDoc.AldaZo
Imports XDoc.Common
Imports System.Windows.Forms
#End Region

Namespace AldaZo
Public Class SQLWindow

    ''' <summary>
    ''' Backing value for SQLText. It is refreshed by Load when a statement is built, by the setter
    ''' and by OK, but not as the user types into txtSQL.
    ''' </summary>
    Private m_SQLText As String
    ''' <summary>
    ''' Backing values for WhereText and HavingText. They are filled only by their setters or by OK,
    ''' so they stay Nothing until one of those runs.
    ''' </summary>
    Private m_WhereText As String
    Private m_HavingText As String
    ''' <summary>
    ''' Result flag read through Status. Load and Cancel clear it, and only a completed OK sets it
    ''' to True, so a caller can tell OK from any other way of closing.
    ''' </summary>
    Private m_Status As Boolean

    ''' <summary>
    ''' Backing value for IsLocked. The setter also switches txtSQL between read-only and editable
    ''' and, when unlocked, rearranges the layout.
    ''' </summary>
    Private m_IsLocked As Boolean
    ''' <summary>
    ''' One typed reference per supported icon kind. The constructor fills only the fields whose
    ''' type the passed object matches, and m_Type decides which one the handlers read, so the rest
    ''' stay Nothing.
    ''' </summary>
    Private m_ODBCCRObject As ODBCCRObjectIcon
    Private m_OLEDBCRObject As OLEDBCRObjectIcon
    Private m_ExcelCRObject As ExcelCRObjectIcon
    Private m_AccessCRObject As AccessCRObjectIcon
    Private m_MSSQLCRObject As MSSQLCRObjectIcon
    Private m_MySQLCRObject As MySQLCRObjectIcon
    Private m_TDDNCRObject As TDDNCRObjectIcon
    Private m_DB2CRObject As DB2CRObjectIcon
    Private m_BSDBCRObject As BSDBCRObjectIcon
    Private m_PGDBCRObject As PGDBCRObjectIcon
    Private m_PGCPCRObject As PGCPCRObjectIcon
    Private m_PROVCRObject As PROVCRObjectIcon
    Private m_ODPNETCRObject As ODPNETCRObjectIcon
    Private m_DBSwitchCRObject As DBSwitchCRObjectIcon
    Private m_DBSwitcherCRObject As DBSwitcherCRObjectIcon
    ''' <summary>
    ''' Tag that routes Load, OK and Apply to the right typed field. If the object matches none of
    ''' the constructor's type checks, it stays Nothing and none of the type branches in the
    ''' handlers run.
    ''' </summary>
    Private m_Type As String

    ''' <summary>
    ''' Takes the icon as Object and dispatches on its runtime type. InitializeComponent must run
    ''' first because the checks below change btnApply, which exists only after the designer code
    ''' has created it.
    ''' </summary>
    Public Sub New(ByVal obj As Object)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


        ' Each check is a separate If, not ElseIf, so every test runs. The matched branch casts
        ' once, keeps the typed reference and sets the tag. Apply is hidden when the icon's
        ' GenerateSQL is No, since the Apply handler always rebuilds through SQLBuilder.
        If TypeOf (obj) Is ODBCCRObjectIcon Then
            'The object is that of ODBC
            m_ODBCCRObject = CType(obj, ODBCCRObjectIcon)
            If m_ODBCCRObject.GenerateSQL = ODBCCRObjectIcon.ODBCSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "ODBC"
        End If

        If TypeOf (obj) Is OLEDBCRObjectIcon Then
            'The object is that of OLEDB
            m_OLEDBCRObject = CType(obj, OLEDBCRObjectIcon)
            If m_OLEDBCRObject.GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "OLEDB"
        End If

        If TypeOf (obj) Is ExcelCRObjectIcon Then
            'The object is that of Excel
            m_ExcelCRObject = CType(obj, ExcelCRObjectIcon)
            If m_ExcelCRObject.GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "EXCEL"
        End If

        If TypeOf (obj) Is AccessCRObjectIcon Then
            'The object is that of Access
            m_AccessCRObject = CType(obj, AccessCRObjectIcon)
            If m_AccessCRObject.GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "ACCESS"
        End If

        If TypeOf (obj) Is MSSQLCRObjectIcon Then
            'The object is that of SQLServer
            m_MSSQLCRObject = CType(obj, MSSQLCRObjectIcon)
            If m_MSSQLCRObject.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "MSSQL"
        End If

        If TypeOf (obj) Is MySQLCRObjectIcon Then
            'The object is that of MySQL
            m_MySQLCRObject = CType(obj, MySQLCRObjectIcon)
            If m_MySQLCRObject.GenerateSQL = MySQLCRObjectIcon.MySQLSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "MYSQL"
        End If

        If TypeOf (obj) Is DB2CRObjectIcon Then
            'The object is that of DB2
            m_DB2CRObject = CType(obj, DB2CRObjectIcon)
            If m_DB2CRObject.GenerateSQL = DB2CRObjectIcon.DB2SQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "DB2DOTNET"
        End If

        If TypeOf (obj) Is TDDNCRObjectIcon Then
            'The object is that of TDDN
            m_TDDNCRObject = CType(obj, TDDNCRObjectIcon)
            If m_TDDNCRObject.GenerateSQL = TDDNCRObjectIcon.TDDNSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "TDDN"
        End If

        If TypeOf (obj) Is BSDBCRObjectIcon Then
            'The object is that of SQLITE
            m_BSDBCRObject = CType(obj, BSDBCRObjectIcon)
            If m_BSDBCRObject.GenerateSQL = BSDBCRObjectIcon.BSDBSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "BSDB"
        End If

        If TypeOf (obj) Is PGDBCRObjectIcon Then
            'The object is that of Postgres
            m_PGDBCRObject = CType(obj, PGDBCRObjectIcon)
            If m_PGDBCRObject.GenerateSQL = PGDBCRObjectIcon.PGDBSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "PGDB"
        End If

        ' This branch hides Apply without reading any GenerateSQL setting, and btnApply_Click has
        ' no PGCP branch of its own.
        If TypeOf (obj) Is PGCPCRObjectIcon Then
            'The object is that of Command Prompt
            m_PGCPCRObject = CType(obj, PGCPCRObjectIcon)
            btnApply.Visible = False
            m_Type = "PGCP"
        End If

        If TypeOf (obj) Is PROVCRObjectIcon Then
            'The object is that of Progress
            m_PROVCRObject = CType(obj, PROVCRObjectIcon)
            If m_PROVCRObject.GenerateSQL = PROVCRObjectIcon.PROVSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "PROV"
        End If

        If TypeOf (obj) Is ODPNETCRObjectIcon Then
            'The object is that of ODP.NET
            m_ODPNETCRObject = CType(obj, ODPNETCRObjectIcon)
            If m_ODPNETCRObject.GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "ODPNET"
        End If

        If TypeOf (obj) Is DBSwitchCRObjectIcon Then
            'The object is that of DBSwitch
            m_DBSwitchCRObject = CType(obj, DBSwitchCRObjectIcon)
            If m_DBSwitchCRObject.GenerateSQL = DBSwitchCRObjectIcon.DBSwitchSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "DBSWITCH"
        End If

        If TypeOf (obj) Is DBSwitcherCRObjectIcon Then
            'The object is that of DBSwitcher
            m_DBSwitcherCRObject = CType(obj, DBSwitcherCRObjectIcon)
            If m_DBSwitcherCRObject.GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.No Then
                btnApply.Visible = False
            End If
            m_Type = "DBSWITCHER"
        End If
    End Sub

    ''' <summary>
    ''' Folder that holds the help file, computed in Load from the application base directory.
    ''' </summary>
    Private HelpPath As String
    ''' <summary>
    ''' Runs when the form is first shown, so it sees the icon the constructor stored. It resets
    ''' Status, points the help provider at the help file and fills txtSQL from the icon chosen by
    ''' m_Type.
    ''' </summary>
    Private Sub SQLWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Status = False


        HelpPath = AppDomain.CurrentDomain.BaseDirectory
        ' Ensures a trailing backslash so the file name can be appended directly. For example,
        ' C:\App becomes C:\App\ before VISHelp.chm is added, and a directory already ending in a
        ' backslash is left unchanged.
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            '0 based string
            HelpPath = HelpPath & "\"
        End If

        ' Help is looked up in VISHelp.chm in the application folder.
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        ' Declared once and assigned by whichever branch matches m_Type; each branch constructs it
        ' from its own typed icon field.
        Dim sqlBuilder As SQLBuilder

        ' When the icon generates SQL, the statement is always rebuilt from the icon. Otherwise a
        ' stored SQLSelect is shown as is, and the builder is used only when that stored text is
        ' empty or whitespace. A builder exception is swallowed, leaving txtSQL with its previous
        ' text.
        If m_Type = "ODBC" Then
            sqlBuilder = New SQLBuilder(m_ODBCCRObject)
            If m_ODBCCRObject.GenerateSQL = ODBCCRObjectIcon.ODBCSQLGenerate.Yes Then
                Try
                    ' In the generate case the built statement replaces any text that was set
                    ' through SQLText before the form was shown, and m_SQLText is updated to
                    ' match.
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                ' SQLSelect.Trim is called directly, so the icon must return a non-Nothing
                ' SQLSelect when generation is off.
                If m_ODBCCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    ' Only the text box gets the stored statement. m_SQLText keeps its prior value
                    ' until OK copies txtSQL back into it.
                    Me.txtSQL.Text = m_ODBCCRObject.SQLSelect
                End If
            End If

        End If
        If m_Type = "OLEDB" Then
            sqlBuilder = New SQLBuilder(m_OLEDBCRObject)
            If m_OLEDBCRObject.GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_OLEDBCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_OLEDBCRObject.SQLSelect
                End If
            End If

        End If
        If m_Type = "EXCEL" Then
            sqlBuilder = New SQLBuilder(m_ExcelCRObject)
            ' The Excel and Access branches compare GenerateSQL against the OleDbSQLGenerate
            ' values, as their constructor checks do.
            If m_ExcelCRObject.GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_ExcelCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_ExcelCRObject.SQLSelect
                End If
            End If

        End If

        If m_Type = "ACCESS" Then
            sqlBuilder = New SQLBuilder(m_AccessCRObject)
            If m_AccessCRObject.GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_AccessCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_AccessCRObject.SQLSelect
                End If
            End If

        End If

        If m_Type = "MSSQL" Then
            sqlBuilder = New SQLBuilder(m_MSSQLCRObject)
            If m_MSSQLCRObject.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_MSSQLCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_MSSQLCRObject.SQLSelect
                End If
            End If


        End If
        If m_Type = "MYSQL" Then
            sqlBuilder = New SQLBuilder(m_MySQLCRObject)
            If m_MySQLCRObject.GenerateSQL = MySQLCRObjectIcon.MySQLSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_MySQLCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_MySQLCRObject.SQLSelect
                End If
            End If


        End If

        If m_Type = "DB2DOTNET" Then
            sqlBuilder = New SQLBuilder(m_DB2CRObject)
            If m_DB2CRObject.GenerateSQL = DB2CRObjectIcon.DB2SQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_DB2CRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_DB2CRObject.SQLSelect
                End If
            End If


        End If

        If m_Type = "TDDN" Then
            sqlBuilder = New SQLBuilder(m_TDDNCRObject)
            If m_TDDNCRObject.GenerateSQL = TDDNCRObjectIcon.TDDNSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_TDDNCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_TDDNCRObject.SQLSelect
                End If
            End If


        End If

        If m_Type = "BSDB" Or m_Type = "SQLITE" Then
            sqlBuilder = New SQLBuilder(m_BSDBCRObject)
            If m_BSDBCRObject.GenerateSQL = BSDBCRObjectIcon.BSDBSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_BSDBCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_BSDBCRObject.SQLSelect
                End If
            End If


        End If

        If m_Type = "PGDB" Then
            sqlBuilder = New SQLBuilder(m_PGDBCRObject)
            If m_PGDBCRObject.GenerateSQL = PGDBCRObjectIcon.PGDBSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_PGDBCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_PGDBCRObject.SQLSelect
                End If
            End If


        End If

        ' There is no GenerateSQL choice or stored-statement fallback for this icon: the statement
        ' is always built, and a builder exception leaves txtSQL unchanged.
        If m_Type = "PGCP" Then
            sqlBuilder = New SQLBuilder(m_PGCPCRObject)

            Try
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
            Catch ex As Exception
            End Try
        End If

        If m_Type = "PROV" Then
            sqlBuilder = New SQLBuilder(m_PROVCRObject)
            If m_PROVCRObject.GenerateSQL = PROVCRObjectIcon.PROVSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_PROVCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_PROVCRObject.SQLSelect
                End If
            End If


        End If

        If m_Type = "ODPNET" Then
            sqlBuilder = New SQLBuilder(m_ODPNETCRObject)
            If m_ODPNETCRObject.GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_ODPNETCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_ODPNETCRObject.SQLSelect
                End If
            End If


        End If

        If m_Type = "DBSWITCH" Then
            sqlBuilder = New SQLBuilder(m_DBSwitchCRObject)
            If m_DBSwitchCRObject.GenerateSQL = DBSwitchCRObjectIcon.DBSwitchSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_DBSwitchCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_DBSwitchCRObject.SQLSelect
                End If
            End If


        End If

        If m_Type = "DBSWITCHER" Then
            sqlBuilder = New SQLBuilder(m_DBSwitcherCRObject)
            If m_DBSwitcherCRObject.GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.Yes Then
                Try
                    m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                    Me.txtSQL.Text = m_SQLText
                    sqlBuilder = Nothing
                Catch ex As Exception
                End Try
            Else
                If m_DBSwitcherCRObject.SQLSelect.Trim = "" Then
                    Try
                        m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                        Me.txtSQL.Text = m_SQLText
                        sqlBuilder = Nothing
                    Catch ex As Exception
                    End Try
                Else
                    Me.txtSQL.Text = m_DBSwitcherCRObject.SQLSelect
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' The getter returns the backing field, not the text box, so edits the user makes in txtSQL
    ''' show up here only after OK. The setter writes both, keeping them equal at that moment.
    ''' </summary>
    Public Property SQLText() As String
        Get
            Return m_SQLText
        End Get
        Set(ByVal Value As String)
            m_SQLText = Value
            txtSQL.Text = m_SQLText
        End Set
    End Property

    ''' <summary>
    ''' The setter pushes the clause into txtWhere so it is visible when the dialog opens. The
    ''' getter returns only what was set here or captured by OK.
    ''' </summary>
    Public Property WhereText() As String
        Get
            Return m_WhereText
        End Get
        Set(ByVal Value As String)
            m_WhereText = Value
            txtWhere.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Same pairing as WhereText, applied to the HAVING box.
    ''' </summary>
    Public Property HavingText() As String
        Get
            Return m_HavingText
        End Get
        Set(ByVal Value As String)
            m_HavingText = Value
            txtHaving.Text = Value
        End Set
    End Property


    ''' <summary>
    ''' Setting True makes txtSQL read-only and leaves the clause boxes in place. Setting False
    ''' makes txtSQL editable, hides both clause labels and boxes, and stretches txtSQL down to
    ''' where txtHaving ended, so the statement box takes over their space.
    ''' </summary>
    Public Property IsLocked() As Boolean
        Get
            Return m_IsLocked
        End Get
        Set(ByVal Value As Boolean)
            m_IsLocked = Value
            If m_IsLocked Then
                txtSQL.ReadOnly = True
            Else
                txtSQL.ReadOnly = False
                lblWhere.Visible = False
                lblHaving.Visible = False
                txtWhere.Visible = False
                txtHaving.Visible = False
                ' The new height runs from the top of txtSQL to the bottom edge of txtHaving. For
                ' example, with txtSQL at Y 10, txtHaving at Y 200 and txtHaving height 80, the
                ' height becomes 200 + 80 - 10 = 270. Hiding a control does not change its
                ' location or size, so the values are still usable here.
                txtSQL.Height = txtHaving.Location.Y + txtHaving.Size.Height - txtSQL.Location.Y
            End If

        End Set
    End Property

    ''' <summary>
    ''' True only after OK has finished all its steps. There is no setter, so callers can only read
    ''' it.
    ''' </summary>
    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    ''' <summary>
    ''' Commits the dialog. For an icon that generates SQL, the clause boxes are written into the
    ''' icon, the statement is rebuilt and shown, and the three boxes are captured into the backing
    ''' fields. For any other icon the boxes are captured as typed. Unlike Load and Apply there is
    ''' no Try here, so a builder exception propagates out of the handler.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If m_Type = "ODBC" Then


            ' With generation on, any text the user typed into txtSQL is discarded, because the
            ' rebuilt statement overwrites the box before it is read back.
            If m_ODBCCRObject.GenerateSQL = ODBCCRObjectIcon.ODBCSQLGenerate.Yes Then
                m_ODBCCRObject.WhereClause = txtWhere.Text
                m_ODBCCRObject.HavingClause = txtHaving.Text
                ' The clauses are written to the icon before the builder is created from it, so
                ' the builder is given the icon already holding the new WHERE and HAVING values.
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_ODBCCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                ' This reads back the value just written to txtSQL, so m_SQLText ends up equal to
                ' the built statement.
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                ' With generation off, whatever is in txtSQL is taken as the statement. That is
                ' either the stored SQLSelect shown by Load or the user's edits when the box is
                ' editable.
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "OLEDB" Then

            If m_OLEDBCRObject.GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                m_OLEDBCRObject.WhereClause = txtWhere.Text
                m_OLEDBCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_OLEDBCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "EXCEL" Then

            If m_ExcelCRObject.GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                m_ExcelCRObject.WhereClause = txtWhere.Text
                m_ExcelCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_ExcelCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "ACCESS" Then

            If m_AccessCRObject.GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes Then
                m_AccessCRObject.WhereClause = txtWhere.Text
                m_AccessCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_AccessCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "MSSQL" Then

            If m_MSSQLCRObject.GenerateSQL = MSSQLCRObjectIcon.MSSQLSQLGenerate.Yes Then
                m_MSSQLCRObject.WhereClause = txtWhere.Text
                m_MSSQLCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_MSSQLCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "MYSQL" Then

            If m_MySQLCRObject.GenerateSQL = MySQLCRObjectIcon.MySQLSQLGenerate.Yes Then
                m_MySQLCRObject.WhereClause = txtWhere.Text
                m_MySQLCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_MySQLCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "DB2DOTNET" Then

            If m_DB2CRObject.GenerateSQL = DB2CRObjectIcon.DB2SQLGenerate.Yes Then
                m_DB2CRObject.WhereClause = txtWhere.Text
                m_DB2CRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_DB2CRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "TDDN" Then

            If m_TDDNCRObject.GenerateSQL = TDDNCRObjectIcon.TDDNSQLGenerate.Yes Then
                m_TDDNCRObject.WhereClause = txtWhere.Text
                m_TDDNCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_TDDNCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "BSDB" Or m_Type = "SQLITE" Then

            If m_BSDBCRObject.GenerateSQL = BSDBCRObjectIcon.BSDBSQLGenerate.Yes Then
                m_BSDBCRObject.WhereClause = txtWhere.Text
                m_BSDBCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_BSDBCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "PGDB" Then

            If m_PGDBCRObject.GenerateSQL = PGDBCRObjectIcon.PGDBSQLGenerate.Yes Then
                m_PGDBCRObject.WhereClause = txtWhere.Text
                m_PGDBCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_PGDBCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        ' This icon is never rebuilt here. The boxes are captured as they are, so the statement
        ' built once in Load, or the user's edits to it, is kept.
        If m_Type = "PGCP" Then

            m_SQLText = txtSQL.Text
            m_WhereText = txtWhere.Text
            m_HavingText = txtHaving.Text

        End If

        If m_Type = "PROV" Then

            If m_PROVCRObject.GenerateSQL = PROVCRObjectIcon.PROVSQLGenerate.Yes Then
                m_PROVCRObject.WhereClause = txtWhere.Text
                m_PROVCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_PROVCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "ODPNET" Then

            If m_ODPNETCRObject.GenerateSQL = ODPNETCRObjectIcon.ODPNETSQLGenerate.Yes Then
                m_ODPNETCRObject.WhereClause = txtWhere.Text
                m_ODPNETCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_ODPNETCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "DBSWITCH" Then

            If m_DBSwitchCRObject.GenerateSQL = DBSwitchCRObjectIcon.DBSwitchSQLGenerate.Yes Then
                m_DBSwitchCRObject.WhereClause = txtWhere.Text
                m_DBSwitchCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_DBSwitchCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        If m_Type = "DBSWITCHER" Then

            If m_DBSwitcherCRObject.GenerateSQL = DBSwitcherCRObjectIcon.DBSwitcherSQLGenerate.Yes Then
                m_DBSwitcherCRObject.WhereClause = txtWhere.Text
                m_DBSwitcherCRObject.HavingClause = txtHaving.Text
                Dim sqlBuilder As SQLBuilder = New SQLBuilder(m_DBSwitcherCRObject)
                m_SQLText = sqlBuilder.BuildSelectSQLStatement()
                Me.txtSQL.Text = m_SQLText
                sqlBuilder = Nothing
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            Else
                m_SQLText = txtSQL.Text
                m_WhereText = txtWhere.Text
                m_HavingText = txtHaving.Text
            End If

        End If

        ' Status is set and the form closes only when no exception occurred above.
        m_Status = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Flattens a multi-line statement onto one line by turning each CRLF pair, then each remaining
    ''' lone LF, into one space. For example, SELECT a, CRLF, FROM t, LF, WHERE x becomes SELECT a
    ''' FROM t WHERE x. A lone CR is left in place.
    ''' </summary>
    Public Function RemoveCRLF(ByVal Str As String) As String
        Dim strTemp As String = Str

        If strTemp Is Nothing Then
            Return strTemp
        End If
        ' Nothing and whitespace-only input are returned unchanged, including any CR or LF
        ' characters they contain, rather than flattened.
        If strTemp.Trim() = "" Then
            Return strTemp
        End If

        ' CRLF must be replaced before LF. Doing LF first would turn each CRLF into a CR followed
        ' by a space and leave the CR in the result. The InStr tests only skip a Replace that
        ' would find nothing.
        If InStr(strTemp, ControlChars.CrLf) > 0 Then
            strTemp = strTemp.Replace(ControlChars.CrLf, " ")
        End If

        ' After the first pass no CRLF pairs remain, so every LF found here is one that stood
        ' alone.
        If InStr(strTemp, ControlChars.Lf) > 0 Then
            strTemp = strTemp.Replace(ControlChars.Lf, " ")
        End If

        Return strTemp

    End Function

    ''' <summary>
    ''' Only clears the result flag. Any WHERE and HAVING text that Apply already wrote into the
    ''' icon stays there.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
    End Sub

    ''' <summary>
    ''' Previews the statement without closing: it stores the clause boxes on the icon and rebuilds
    ''' into txtSQL. Unlike OK, it rebuilds without checking GenerateSQL, but the constructor hides
    ''' this button when GenerateSQL is No.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Left as Nothing when m_Type matches no branch below, PGCP included. The build call in
        ' the Try then fails, and the empty Catch absorbs it, leaving txtSQL unchanged.
        Dim sqlBuilder As SQLBuilder = Nothing

        If m_Type = "ODBC" Then

            ' These writes go to the icon object held by the dialog, so they take effect before OK
            ' and remain even if Cancel is clicked later.
            m_ODBCCRObject.WhereClause = txtWhere.Text
            m_ODBCCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_ODBCCRObject)

        End If

        If m_Type = "OLEDB" Then

            m_OLEDBCRObject.WhereClause = txtWhere.Text
            m_OLEDBCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_OLEDBCRObject)

        End If

        If m_Type = "EXCEL" Then

            m_ExcelCRObject.WhereClause = txtWhere.Text
            m_ExcelCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_ExcelCRObject)

        End If

        If m_Type = "ACCESS" Then

            m_AccessCRObject.WhereClause = txtWhere.Text
            m_AccessCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_AccessCRObject)

        End If

        If m_Type = "MSSQL" Then

            m_MSSQLCRObject.WhereClause = txtWhere.Text
            m_MSSQLCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_MSSQLCRObject)

        End If

        If m_Type = "MYSQL" Then

            m_MySQLCRObject.WhereClause = txtWhere.Text
            m_MySQLCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_MySQLCRObject)

        End If

        If m_Type = "DB2DOTNET" Then

            m_DB2CRObject.WhereClause = txtWhere.Text
            m_DB2CRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_DB2CRObject)

        End If

        If m_Type = "TDDN" Then
            m_TDDNCRObject.WhereClause = txtWhere.Text
            m_TDDNCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_TDDNCRObject)

        End If

        If m_Type = "BSDB" Or m_Type = "SQLITE" Then

            m_BSDBCRObject.WhereClause = txtWhere.Text
            m_BSDBCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_BSDBCRObject)

        End If

        If m_Type = "PGDB" Then

            m_PGDBCRObject.WhereClause = txtWhere.Text
            m_PGDBCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_PGDBCRObject)

        End If

        If m_Type = "PROV" Then

            m_PROVCRObject.WhereClause = txtWhere.Text
            m_PROVCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_PROVCRObject)

        End If

        If m_Type = "ODPNET" Then

            m_ODPNETCRObject.WhereClause = txtWhere.Text
            m_ODPNETCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_ODPNETCRObject)

        End If

        If m_Type = "DBSWITCH" Then

            m_DBSwitchCRObject.WhereClause = txtWhere.Text
            m_DBSwitchCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_DBSwitchCRObject)

        End If

        If m_Type = "DBSWITCHER" Then

            m_DBSwitcherCRObject.WhereClause = txtWhere.Text
            m_DBSwitcherCRObject.HavingClause = txtHaving.Text
            sqlBuilder = New SQLBuilder(m_DBSwitcherCRObject)

        End If

        ' A builder failure is swallowed, so txtSQL and m_SQLText keep their previous values and
        ' the user gets no message.
        Try
            m_SQLText = sqlBuilder.BuildSelectSQLStatement()
            Me.txtSQL.Text = m_SQLText
            sqlBuilder = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removes SQL lines whose first non-blank characters are --, and returns the rest joined with
    ''' CRLF. Nothing or blank input returns an empty string. For example, SELECT a, CRLF, an
    ''' indented -- note, CRLF, FROM t becomes SELECT a CRLF FROM t CRLF. A -- that follows code on
    ''' the same line is kept.
    ''' </summary>
    Private Function StripCommentLines(ByVal Code As String) As String
        Dim strTemp As String = ""
        Dim CommentToken As String = "--"
        Dim i As Integer
        Dim strCodeLines As String()
        ' Lines are split on LF alone and rejoined with CRLF, so the output always uses CRLF line
        ' ends whatever the input used.
        Dim strDelimiter As Char() = {ControlChars.Lf}
        Dim returnDelimiter As String = ControlChars.Cr & ControlChars.Lf
        Dim replaceString As String = ControlChars.Cr.ToString()

        If Code Is Nothing Then
            Return ""
        End If
        If Code.Trim = "" Then
            Return ""
        End If
        ' Every CR is removed, not just those before an LF, so CRLF and LF input split the same
        ' way. Text separated only by a lone CR ends up joined on one line.
        Code = Code.Replace(replaceString, "")
        strCodeLines = Code.Split(strDelimiter)
        For i = 0 To strCodeLines.GetUpperBound(0)
            If Not strCodeLines(i) Is Nothing Then
                ' TrimStart with an empty character array trims leading white space, so indented
                ' comment lines are dropped as well.
                If Not strCodeLines(i).TrimStart(New Char() {}).StartsWith(CommentToken) Then
                    ' The separator is appended after every kept line, so a non-empty result
                    ' always ends in CRLF, even when the input had no trailing newline.
                    strTemp = strTemp + strCodeLines(i) + returnDelimiter
                End If
            End If
        Next
        ' Returns an empty string, not Nothing, when every line was a comment.
        Return strTemp
    End Function

End Class
End Namespace
