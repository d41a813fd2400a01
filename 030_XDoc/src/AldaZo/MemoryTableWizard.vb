Namespace AldaZo
''' <summary>
''' Defines where a memory table icon reads its data from: the connection type, the data source
''' or provider, server, catalog, user, password and other connect string parameters, and either a
''' table or a custom SQL statement. OK writes everything back to the icon.
''' </summary>
Public Class MemoryTableWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only by OK. Cancel, or closing the window any other way, leaves it False.
    ''' </summary>
    Dim m_Status As Boolean = False
    Dim m_Object As MemoryTableCRObjectIcon

    ''' <summary>
    ''' JobWorld is the saved job's world, or Nothing for an unsaved job; the wizard does not need
    ''' it to define the source.
    ''' </summary>
    Public Sub New(ByVal MemoryTableObject As MemoryTableCRObjectIcon, ByVal JobWorld As LanraTor.LanraTor.CRJobWorld)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_Object = MemoryTableObject
        cboConnectionType.Text = m_Object.ConnectionType
        txtDSN.Text = m_Object.DSN
        txtServer.Text = m_Object.Server
        txtCatalog.Text = m_Object.Catalog
        txtUserName.Text = m_Object.User
        txtPassword.Text = m_Object.Pwd
        txtOtherParams.Text = m_Object.OtherParams
        txtTableName.Text = m_Object.SelectedTable
        txtCustomSQL.Text = m_Object.SQLStatement
        ' A source type other than SQL (blank included) means a table.
        If m_Object.SourceType IsNot Nothing AndAlso m_Object.SourceType.ToUpper = "SQL" Then
            optCustomSQL.Checked = True
        Else
            optTable.Checked = True
        End If

    End Sub

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Private Sub optTable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTable.CheckedChanged, optCustomSQL.CheckedChanged
        txtTableName.Enabled = optTable.Checked
        txtCustomSQL.Enabled = optCustomSQL.Checked
    End Sub

    ''' <summary>
    ''' ODBC lists the server's data sources; every other type lists its OLE DB providers.
    ''' </summary>
    Private Sub btnDSN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDSN.Click
        Dim ImportType As String = "OLEDB"
        If cboConnectionType.Text.ToUpper = "ODBC" Then ImportType = "ODBC"
        Dim f As New SelectDataSource(ImportType, m_Object.XDocument.AppDomain, m_Object.MyConnection, m_Object.ServerWaitTime)
        f.ShowDialog()
        If f.ReturnValue Then
            txtDSN.Text = f.DataSourceName
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cboConnectionType.Text.Trim = "" Then
            MsgBox("Please select a connection type", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Warning")
            Exit Sub
        End If
        If optTable.Checked And txtTableName.Text.Trim = "" Then
            MsgBox("Please enter a table name", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Warning")
            Exit Sub
        End If
        If optCustomSQL.Checked And txtCustomSQL.Text.Trim = "" Then
            MsgBox("Please enter a SQL statement", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Warning")
            Exit Sub
        End If

        m_Object.ConnectionType = cboConnectionType.Text.Trim
        m_Object.DSN = txtDSN.Text
        m_Object.Server = txtServer.Text
        m_Object.Catalog = txtCatalog.Text
        m_Object.User = txtUserName.Text
        m_Object.Pwd = txtPassword.Text
        m_Object.OtherParams = txtOtherParams.Text
        ' TableName and CustomSQL each set the query the compiler reads, so only the chosen source
        ' is assigned.
        If optCustomSQL.Checked Then
            m_Object.SourceType = "SQL"
            m_Object.CustomSQL = txtCustomSQL.Text
        Else
            m_Object.SourceType = "TABLE"
            m_Object.TableName = txtTableName.Text.Trim
        End If
        m_Object.BuildConnectString()
        If m_Object.XDocument IsNot Nothing Then m_Object.XDocument.DocumentChanged = True

        m_Status = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

End Class
End Namespace
