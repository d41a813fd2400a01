Namespace AldaZo
    ''' <summary>
    ''' Asks which kind of object a data object should be converted to. It lists the kinds the
    ''' object can become (the codes its GetCapableConversions gives, e.g. "MSSQL", "TDFL"), each
    ''' with a description; on OK, Status is True and SelectedType holds the chosen code. The
    ''' caller may change SelectedType afterwards (to offer a faster kind).
    ''' </summary>
    Public Class ConvertObjectTo

        Private m_Status As Boolean = False
        Private m_SelectedType As String = ""

        Public Sub New(ByVal conversions As ArrayList)
            MyBase.New()
            InitializeComponent()
            If Not conversions Is Nothing Then
                For Each code As Object In conversions
                    lstTypes.Items.Add(New ConversionItem(CStr(code)))
                Next
            End If
            If lstTypes.Items.Count > 0 Then lstTypes.SelectedIndex = 0
            btnOK.Enabled = lstTypes.Items.Count > 0
        End Sub

        Public ReadOnly Property Status() As Boolean
            Get
                Return m_Status
            End Get
        End Property

        Public Property SelectedType() As String
            Get
                Return m_SelectedType
            End Get
            Set(ByVal Value As String)
                m_SelectedType = Value
            End Set
        End Property

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If lstTypes.SelectedItem Is Nothing Then Exit Sub
            m_SelectedType = CType(lstTypes.SelectedItem, ConversionItem).Code
            m_Status = True
            Me.Close()
        End Sub

        Private Sub lstTypes_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstTypes.DoubleClick
            btnOK.PerformClick()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            m_Status = False
            m_SelectedType = ""
            Me.Close()
        End Sub

        Private Class ConversionItem
            Public Code As String
            Public Sub New(ByVal c As String)
                Code = c
            End Sub
            Public Overrides Function ToString() As String
                Select Case Code
                    Case "MSSQL" : Return "MS SQL Server"
                    Case "SQLBULK" : Return "MS SQL Server Bulk Load"
                    Case "ODPNET" : Return "Oracle (ODP.NET)"
                    Case "ORCL" : Return "Oracle Bulk Load"
                    Case "DBSWITCHER" : Return "Database Switcher"
                    Case "TDFL" : Return "Teradata FastLoad"
                    Case "TDML" : Return "Teradata MultiLoad"
                    Case "TDDN" : Return "Teradata .NET"
                    Case "MYSQL" : Return "MySQL"
                    Case "DB2DOTNET" : Return "IBM DB2 .NET"
                    Case "DB2PROC" : Return "IBM DB2 Stored Procedure"
                    Case "DB2BULK" : Return "IBM DB2 Bulk Load"
                    Case "DEALERAS400" : Return "Dealer AS/400"
                    Case Else : Return Code
                End Select
            End Function
        End Class

    End Class
End Namespace
