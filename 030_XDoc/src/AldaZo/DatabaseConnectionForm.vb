Namespace AldaZo
''' <summary>
''' Edits the connection fields of a database icon: data source or provider, server, catalog,
''' user, password and other connect string parameters. With an import type the "..." button
''' lists the server's data sources or providers of that type.
''' </summary>
Public Class DatabaseConnectionForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only by OK. Cancel, or closing the window any other way, leaves it False.
    ''' </summary>
    Dim m_Status As Boolean = False
    Dim m_Object As CRObjectIcon
    Dim m_ImportType As String

    ''' <summary>
    ''' ImportType is an import type of SelectDataSource ("ODBC", "OLEDB", "EXCEL", "ACCESS", ...);
    ''' blank hides the list button.
    ''' </summary>
    Public Sub New(ByVal Context As CRObjectIcon, ByVal ImportType As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_Object = Context
        m_ImportType = ImportType
        If m_ImportType Is Nothing Then m_ImportType = ""
        btnDataProvider.Visible = (m_ImportType <> "")

    End Sub

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Public Property DataProvider() As String
        Get
            Return txtDataProvider.Text
        End Get
        Set(ByVal Value As String)
            txtDataProvider.Text = Value
        End Set
    End Property

    Public Property Server() As String
        Get
            Return txtServer.Text
        End Get
        Set(ByVal Value As String)
            txtServer.Text = Value
        End Set
    End Property

    Public Property Catalog() As String
        Get
            Return txtCatalog.Text
        End Get
        Set(ByVal Value As String)
            txtCatalog.Text = Value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return txtUserName.Text
        End Get
        Set(ByVal Value As String)
            txtUserName.Text = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal Value As String)
            txtPassword.Text = Value
        End Set
    End Property

    Public Property OtherParams() As String
        Get
            Return txtOtherParams.Text
        End Get
        Set(ByVal Value As String)
            txtOtherParams.Text = Value
        End Set
    End Property

    Private Sub btnDataProvider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataProvider.Click
        Dim f As New SelectDataSource(m_ImportType, m_Object.XDocument.AppDomain, m_Object)
        f.ShowDialog()
        If f.ReturnValue Then
            txtDataProvider.Text = f.DataSourceName
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_Status = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

End Class
End Namespace
