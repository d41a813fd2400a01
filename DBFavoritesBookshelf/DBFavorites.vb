Imports System.IO
Imports System.Xml.Serialization
Imports DBFavoritesBookshelf.DBFavoritesObjects

''' <summary>
''' The list of favourite database connections. The Add button raises AddButtonClicked, so the
''' host can build a ConnectionObject from its screen and give it back through Add; clicking a
''' favourite raises DBFavorites_ItemSelected with it, and Delete removes it. The list is kept in
''' FavoritesFile (XML), by default DBFavorites.xml in the user's application data folder.
''' </summary>
Public Class DBFavorites

    Public Event AddButtonClicked()
    Public Event DBFavorites_ItemSelected(ByVal co As ConnectionObject)

    Private m_FavoritesFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DBFavorites.xml")

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        LoadFavorites()
    End Sub

    Public Property FavoritesFile() As String
        Get
            Return m_FavoritesFile
        End Get
        Set(ByVal Value As String)
            m_FavoritesFile = Value
            LoadFavorites()
        End Set
    End Property

    Public ReadOnly Property Favorites() As List(Of ConnectionObject)
        Get
            Dim list As New List(Of ConnectionObject)
            For Each co As ConnectionObject In lstFavorites.Items
                list.Add(co)
            Next
            Return list
        End Get
    End Property

    ''' <summary>
    ''' Adds the connection, replacing a favourite of the same name, and saves the list.
    ''' </summary>
    Public Sub Add(ByVal co As ConnectionObject)
        If co Is Nothing Then Exit Sub
        For i As Integer = lstFavorites.Items.Count - 1 To 0 Step -1
            If String.Compare(CType(lstFavorites.Items(i), ConnectionObject).ConnectionName, co.ConnectionName, True) = 0 Then
                lstFavorites.Items.RemoveAt(i)
            End If
        Next
        lstFavorites.Items.Add(co)
        SaveFavorites()
    End Sub

    Private Sub LoadFavorites()
        lstFavorites.Items.Clear()
        If m_FavoritesFile Is Nothing OrElse Not File.Exists(m_FavoritesFile) Then Exit Sub
        Try
            Dim ser As New XmlSerializer(GetType(List(Of ConnectionObject)))
            Using fs As New FileStream(m_FavoritesFile, FileMode.Open, FileAccess.Read)
                For Each co As ConnectionObject In CType(ser.Deserialize(fs), List(Of ConnectionObject))
                    lstFavorites.Items.Add(co)
                Next
            End Using
        Catch ex As Exception
            ' A file that cannot be read leaves the list empty; the next save writes it anew.
        End Try
    End Sub

    Private Sub SaveFavorites()
        If m_FavoritesFile Is Nothing OrElse m_FavoritesFile = "" Then Exit Sub
        Try
            Dim ser As New XmlSerializer(GetType(List(Of ConnectionObject)))
            Using fs As New FileStream(m_FavoritesFile, FileMode.Create, FileAccess.Write)
                ser.Serialize(fs, Favorites)
            End Using
        Catch ex As Exception
            MsgBox("Unable to save the favorites: " & ex.Message, MsgBoxStyle.Exclamation, "Favorites")
        End Try
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        RaiseEvent AddButtonClicked()
    End Sub

    Private Sub lstFavorites_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lstFavorites.Click
        If Not lstFavorites.SelectedItem Is Nothing Then
            RaiseEvent DBFavorites_ItemSelected(CType(lstFavorites.SelectedItem, ConnectionObject))
        End If
    End Sub

    Private Sub lstFavorites_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lstFavorites.KeyDown
        If e.KeyCode = Keys.Delete AndAlso Not lstFavorites.SelectedItem Is Nothing Then
            lstFavorites.Items.Remove(lstFavorites.SelectedItem)
            SaveFavorites()
        End If
    End Sub

End Class
