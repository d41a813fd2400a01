Namespace AldaZo
    ''' <summary>
    ''' Picks one entry of a list (tables, stored procedures): ListItems fills the list, FormTitle
    ''' and HeaderTitle say what is picked. On OK, Status is True and SelectedItem holds the entry.
    ''' </summary>
    Public Class SelectionListBox

        Private m_ListItems As New ArrayList
        Private m_Status As Boolean = False
        Private m_SelectedItem As String = ""

        Public Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Public Property ListItems() As ArrayList
            Get
                Return m_ListItems
            End Get
            Set(ByVal Value As ArrayList)
                m_ListItems = Value
                lstItems.Items.Clear()
                If Not Value Is Nothing Then
                    For Each item As Object In Value
                        If Not item Is Nothing Then lstItems.Items.Add(item.ToString)
                    Next
                End If
                If lstItems.Items.Count > 0 Then lstItems.SelectedIndex = 0
            End Set
        End Property

        Public Property FormTitle() As String
            Get
                Return Me.Text
            End Get
            Set(ByVal Value As String)
                Me.Text = Value
            End Set
        End Property

        Public Property HeaderTitle() As String
            Get
                Return lblHeader.Text
            End Get
            Set(ByVal Value As String)
                lblHeader.Text = Value
            End Set
        End Property

        Public ReadOnly Property Status() As Boolean
            Get
                Return m_Status
            End Get
        End Property

        Public ReadOnly Property SelectedItem() As String
            Get
                Return m_SelectedItem
            End Get
        End Property

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If lstItems.SelectedItem Is Nothing Then
                MsgBox("Please select an item", MsgBoxStyle.Information, Me.Text)
                Exit Sub
            End If
            m_SelectedItem = CStr(lstItems.SelectedItem)
            m_Status = True
            Me.Close()
        End Sub

        Private Sub lstItems_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstItems.DoubleClick
            btnOK.PerformClick()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            m_Status = False
            Me.Close()
        End Sub

    End Class
End Namespace
