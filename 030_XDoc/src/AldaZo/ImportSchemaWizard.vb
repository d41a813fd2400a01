Imports PelreTo.PririRia

Namespace AldaZo
    ''' <summary>
    ''' The import-from-database wizard of the column layout screens and the metadata manager. It
    ''' is the data source dialog SelectODBCInfo (data source or provider, connection fields, the
    ''' server's table list, the tables chosen), under the names these callers use, plus the
    ''' option to turn spaces in the imported aliases into underscores. Opened for an icon, it
    ''' lists through the icon's connection and kind of database: ODBC icons through ODBC, SQL
    ''' Server icons through the SQL Server provider, every other kind through OLE DB.
    ''' </summary>
    Public Class ImportSchemaWizard
        Inherits SelectODBCInfo

        Private m_SelectedType As String
        Friend WithEvents chkCleanUpAliases As System.Windows.Forms.CheckBox

        Public Sub New(ByVal sConn As SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(sConn, WaitTime, "ODBC")
            m_SelectedType = "ODBC"
            AddAliasOption()
        End Sub

        Public Sub New(ByVal obj As CRObjectIcon)
            Me.New(obj, Nothing)
        End Sub

        ''' <summary>
        ''' jw is the job the icon belongs to; the tables are listed from the connection fields
        ''' alone, so it is not needed here.
        ''' </summary>
        Public Sub New(ByVal obj As CRObjectIcon, ByVal jw As LanraTor.LanraTor.CRJobWorld)
            MyBase.New(IconConnection(obj), IconWaitTime(obj), ImportTypeFor(obj))
            If obj Is Nothing Then
                m_SelectedType = "ODBC"
            Else
                m_SelectedType = obj.DataType.ToString
            End If
            AddAliasOption()
        End Sub

        Private Shared Function IconConnection(ByVal obj As CRObjectIcon) As SmartConnection
            If obj Is Nothing Then Return Nothing
            ' Every data icon has its own Connection property; the base class has none.
            Return CType(CObj(obj).Connection, SmartConnection)
        End Function

        Private Shared Function IconWaitTime(ByVal obj As CRObjectIcon) As Integer
            If obj Is Nothing Then Return 0
            Return CInt(CObj(obj).WaitTime)
        End Function

        Private Shared Function ImportTypeFor(ByVal obj As CRObjectIcon) As String
            If obj Is Nothing Then Return "ODBC"
            Select Case obj.DataType
                Case CRObjectIcon.DataTypes.ODBC
                    Return "ODBC"
                Case CRObjectIcon.DataTypes.MSSQLBulk, CRObjectIcon.DataTypes.SQLBULK
                    Return "MSSQL"
                Case Else
                    Return "OLEDB"
            End Select
        End Function

        ''' <summary>
        ''' Puts the alias option under the naming option and moves what is below it down.
        ''' </summary>
        Private Sub AddAliasOption()
            Const rowHeight As Integer = 20
            Dim host As Control = chkUseFullyDefinedNaming.Parent
            Dim below As Integer = chkUseFullyDefinedNaming.Bottom
            ' The window grows first, so controls anchored to its bottom have already moved.
            Me.ClientSize = New Size(Me.ClientSize.Width, Me.ClientSize.Height + rowHeight)
            For Each c As Control In host.Controls
                If c.Top >= below AndAlso (c.Anchor And AnchorStyles.Top) = AnchorStyles.Top Then
                    If (c.Anchor And AnchorStyles.Bottom) = AnchorStyles.Bottom Then
                        c.SetBounds(c.Left, c.Top + rowHeight, c.Width, c.Height - rowHeight)
                    Else
                        c.Top += rowHeight
                    End If
                End If
            Next
            chkCleanUpAliases = New System.Windows.Forms.CheckBox
            chkCleanUpAliases.Text = "Replace spaces in column aliases with underscores"
            chkCleanUpAliases.Location = New Point(chkUseFullyDefinedNaming.Left, below + 2)
            chkCleanUpAliases.Size = New Size(320, 16)
            chkCleanUpAliases.FlatStyle = chkUseFullyDefinedNaming.FlatStyle
            host.Controls.Add(chkCleanUpAliases)
        End Sub

        ''' <summary>True when OK was pressed with at least one table chosen.</summary>
        Public ReadOnly Property Status() As Boolean
            Get
                Return UserAction
            End Get
        End Property

        Public ReadOnly Property TableList() As ArrayList
            Get
                Return SelectedItems
            End Get
        End Property

        Public ReadOnly Property ConnectionString() As String
            Get
                Return ConnectString
            End Get
        End Property

        ''' <summary>How the server reads the tables: "ODBC", "OLEDB" or "MSSQL".</summary>
        Public ReadOnly Property DataType() As String
            Get
                Return ImportType
            End Get
        End Property

        ''' <summary>The kind of icon the wizard was opened for (its DataType name).</summary>
        Public ReadOnly Property SelectedType() As String
            Get
                Return m_SelectedType
            End Get
        End Property

        Public ReadOnly Property CleanUpAliases() As Boolean
            Get
                Return chkCleanUpAliases.Checked
            End Get
        End Property

    End Class
End Namespace
