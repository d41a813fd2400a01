' Dialog for choosing one of four database types from a list view, with the item matching the
' string passed to the constructor preselected. OK takes the chosen item's Tag as the result and
' sets Status to True. Cancel closes with Status False, so callers should check Status before
' using SelectedDBType.
Namespace AldaZo
Public Class SelectDBSwitchType
    Private m_Status As Boolean
    Private m_Selection As String

    Public Sub New(ByVal CurrentSelection As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_Selection = CurrentSelection

    End Sub

    Public Property SelectedDBType() As String
        Get
            Return m_Selection
        End Get
        Set(ByVal Value As String)
            m_Selection = Value

        End Set
    End Property
    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Private Sub SelectDBSwitchType_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_Status = False
        ' Nothing becomes an empty string so the Select Case below can compare it; an empty or
        ' unrecognised value leaves every item unselected.
        If m_Selection Is Nothing Then m_Selection = ""

        ' Items 0 to 3 must exist, because the code uses fixed indexes that map to the four type
        ' strings in the Select Case.
        lvSelectObject.Items(0).Selected = False
        lvSelectObject.Items(1).Selected = False
        lvSelectObject.Items(2).Selected = False
        lvSelectObject.Items(3).Selected = False
        Select Case m_Selection
            Case "ODBC"
                lvSelectObject.Items(0).Selected = True
            Case "OLEDB"
                lvSelectObject.Items(1).Selected = True
            Case "MSSQL"
                lvSelectObject.Items(2).Selected = True
            Case "ODPNET"
                lvSelectObject.Items(3).Selected = True

        End Select
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' With nothing selected the dialog stays open and Status stays False.
        If lvSelectObject.SelectedItems.Count = 0 Then
            MsgBox("Please select a database type", MsgBoxStyle.Information, "Nothing Selected")
            Exit Sub

        End If
        m_Status = True
        ' The result is the first selected item's Tag, not its text, so each item's Tag must hold
        ' the type string the caller expects.
        m_Selection = CStr(lvSelectObject.SelectedItems(0).Tag)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()

    End Sub
End Class
End Namespace
