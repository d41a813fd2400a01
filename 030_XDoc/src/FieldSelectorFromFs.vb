''' <summary>
''' Lets the user choose and order a subset of the columns in the file structure given to the
''' constructor. On load, aList receives every column's alias name; when AutoSelectAll is set, sList
''' receives them as well. The add, remove and move buttons then edit only sList. OK looks each
''' sList name up in the source structure to build SelectedFileStructure, optionally reorders it by
''' ordinal, and sets Status to True; Cancel leaves Status False. AutoSelectAll and
''' SortSelectedByOrdinal are read in the load handler, so they must be set before the form is
''' shown.
''' </summary>
Public Class FieldSelectorFromFs

  Public Sub New(ByRef fs As CRFs.CRStructure.CRFileStructure)
    MyBase.New()
    InitializeComponent()
    m_CRFs = fs
    m_SortSelectedByOrdinal = False
    m_AutoSelectAll = True
    m_FieldMetadata = Nothing
  End Sub

  Private m_CRFs As CRFs.CRStructure.CRFileStructure
  ''' <summary>
  ''' Becomes True only when OK builds a selection without an exception; Cancel, closing the form
  ''' any other way, or an error during OK leave it False.
  ''' </summary>
  Private m_Status As Boolean
  Private m_SelectedFileStructure As CRFs.CRStructure.CRFileStructure
  Private m_AutoSelectAll As Boolean
  Private m_FieldMetadata As Hashtable
  Private m_SortSelectedByOrdinal As Boolean
  Dim HelpPath As String

  Private Sub FieldSelectorFromFs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
    ' Adds a trailing backslash when missing so the help file name can be appended directly to the
    ' base directory.
    If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
      HelpPath &= "\"
    End If
    HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"
    m_Status = False
    lblMetadata.Text = ""
    InitializeScreen()
  End Sub

  Public ReadOnly Property Status() As Boolean
    Get
      Return m_Status
    End Get
  End Property

  Public ReadOnly Property SelectedFileStructure() As CRFs.CRStructure.CRFileStructure
    Get
      Return m_SelectedFileStructure
    End Get
  End Property

  Public Property AutoSelectAll() As Boolean
    Get
      Return m_AutoSelectAll
    End Get
    Set(ByVal Value As Boolean)
      m_AutoSelectAll = Value
    End Set
  End Property

  Public Property FieldMetadata() As Hashtable
    Get
      Return m_FieldMetadata
    End Get
    Set(ByVal Value As Hashtable)
      m_FieldMetadata = Value
    End Set
  End Property

  Public Property SortSelectedByOrdinal() As Boolean
    Get
      Return m_SortSelectedByOrdinal
    End Get
    Set(ByVal Value As Boolean)
      m_SortSelectedByOrdinal = Value
    End Set
  End Property

  Public Sub ShowMoveUpDownButtons(ByVal Show As Boolean)
    btnMoveUp.Visible = Show
    btnMoveDown.Visible = Show
  End Sub

  ''' <summary>
  ''' Appends alias names to sList without clearing it or checking for duplicates, and any exception
  ''' is discarded.
  ''' </summary>
  Public Sub SetSelectedValues(ByVal fsc As CRFs.CRStructure.CRFileStructure)
    Try
      If fsc Is Nothing = False Then
        Dim fs As CRFs.CRStructure.FileStructure
        For Each fs In fsc
          sList.Items.Add(fs.AliasColumnName)
        Next
      End If
    Catch ex As Exception
    End Try
  End Sub

  Private Sub InitializeScreen()
    Dim fs As CRFs.CRStructure.FileStructure
    Dim Ordinal As Integer = 0
    If m_CRFs Is Nothing Then Exit Sub
    For Each fs In m_CRFs
      aList.Items.Add(fs.AliasColumnName)
      If m_AutoSelectAll = True Then
        sList.Items.Add(fs.AliasColumnName)
      End If
      ' Numbers each field 1, 2, 3 in source order, replacing any earlier ordinal. OK relies on
      ' this to restore source order whatever order the user arranged.
      If m_SortSelectedByOrdinal = True Then
        Ordinal = Ordinal + 1
        fs.Ordinal = Ordinal
      End If
    Next fs
    If aList.Items.Count > 0 Then aList.SelectedIndex = 0
    If sList.Items.Count > 0 Then sList.SelectedIndex = 0
  End Sub

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Dim fsc As CRFs.CRStructure.CRFileStructure = Nothing
    Dim fs As CRFs.CRStructure.FileStructure = Nothing
    Dim Index As Integer
    Dim ColumnName As String
    Dim sl As SortedList = Nothing

    Try
      If sList.Items.Count = 0 Then
        MsgBox("Nothing has been selected", MsgBoxStyle.Information, "Warning")
        Exit Sub
      Else
        m_SelectedFileStructure = New CRFs.CRStructure.CRFileStructure
        For Index = 0 To sList.Items.Count - 1
          ColumnName = CStr(sList.Items(Index))
          ' ItemData resolves the alias name back to the field in the source structure; names in
          ' sList come from aList or SetSelectedValues.
          m_SelectedFileStructure.Add(m_CRFs.ItemData(ColumnName))
        Next Index

        ' Example: source A, B, C gets ordinals 1, 2, 3. If the user selects C then A, the
        ' SortedList keys are 3 and 1, so the result is rebuilt as A, C.
        If m_SortSelectedByOrdinal = True Then
          fsc = m_SelectedFileStructure.Clone
          sl = New SortedList
          For Each fs In fsc
            ' SortedList.Add throws on a duplicate key. Two selected fields sharing an ordinal
            ' therefore end in the error message below, and Status stays False.
            sl.Add(fs.Ordinal, fs)
          Next fs
          m_SelectedFileStructure = Nothing
          m_SelectedFileStructure = New CRFs.CRStructure.CRFileStructure
          For Each fs In sl.Values
            m_SelectedFileStructure.Add(fs.Duplicate)
          Next fs
        End If

        m_Status = True
      End If

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
    Finally
      sl = Nothing
      fsc = Nothing
      fs = Nothing
    End Try
    ' Reached after success or a caught error. When nothing is selected, the earlier Exit Sub
    ' skips it, so the dialog stays open.
    Me.Close()
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    m_Status = False
    Me.Close()
  End Sub

  Private Sub btnAddAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAll.Click
    Dim ndx As Integer
    sList.Items.Clear()
    For ndx = 0 To aList.Items.Count - 1
      sList.Items.Add(aList.Items(ndx))
    Next ndx
  End Sub

  Private Sub btnAddOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddOne.Click
    Dim SelectedIndex As Integer
    Dim ColumnName As String
    Dim Index As Integer
    For SelectedIndex = 0 To aList.SelectedIndices.Count - 1
      ColumnName = CStr(aList.Items(aList.SelectedIndices.Item(SelectedIndex)))
      ' Skips names already in sList, so adding the same column twice leaves one entry.
      Index = sList.Items.IndexOf(ColumnName)
      If Index = -1 Then
        sList.Items.Add(ColumnName)
      End If
    Next SelectedIndex
    ' With sList still empty this sets -1, which clears the selection.
    sList.SelectedIndex = sList.Items.Count - 1
    Exit Sub

  End Sub

  Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
    sList.Items.Clear()
  End Sub

  Private Sub btnRemoveOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveOne.Click
    If sList.SelectedIndex >= 0 Then
      ' A VB array bound is an upper index, so this holds Count + 1 slots. Names are copied first
      ' because removing items renumbers SelectedIndices.
      Dim Text(sList.SelectedIndices.Count) As String
      Dim ndx As Integer
      For ndx = 0 To sList.SelectedIndices.Count - 1
        Text(ndx) = CStr(sList.Items(sList.SelectedIndices.Item(ndx)))
      Next
      For ndx = 0 To sList.SelectedIndices.Count - 1
        ' Remove by value takes out the first matching entry.
        sList.Items.Remove(Text(ndx))
      Next ndx
      If sList.Items.Count > 0 Then sList.SelectedIndex = sList.Items.Count - 1
    End If
  End Sub

  Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
    ' Moving works on exactly one selected item.
    If sList.SelectedIndices.Count > 1 Or sList.SelectedIndices.Count < 1 Then Exit Sub
    If sList.SelectedIndex = 0 Then Exit Sub
    Dim NewIndex As Integer = sList.SelectedIndex - 1
    ' A copy is inserted one place above and the original removed, leaving the item at NewIndex.
    sList.Items.Insert(NewIndex, sList.Items(sList.SelectedIndex))
    sList.Items.RemoveAt(sList.SelectedIndex)
    sList.SelectedIndex = NewIndex
  End Sub

  Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
    If sList.SelectedIndices.Count > 1 Or sList.SelectedIndices.Count < 1 Then Exit Sub
    If sList.SelectedIndex = sList.Items.Count - 1 Then Exit Sub
    ' Example: item 2 of 5 is inserted at 4, after its lower neighbour. Removing index 2 shifts
    ' that copy to 3, which is then selected.
    Dim NewIndex As Integer = sList.SelectedIndex + 2
    sList.Items.Insert(NewIndex, sList.Items(sList.SelectedIndex))
    sList.Items.RemoveAt(sList.SelectedIndex)
    sList.SelectedIndex = NewIndex - 1
  End Sub

  Private Sub aList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles aList.SelectedIndexChanged
    ' Without metadata the label keeps its current text.
    If m_FieldMetadata Is Nothing = True Then Exit Sub
    If m_FieldMetadata.Count = 0 Then Exit Sub

    Dim key As String = ""
    Dim value As String = ""
    key = CStr(aList.Items(aList.SelectedIndex))

    If key Is Nothing = False Then
      ' A Hashtable returns Nothing for a missing key, so fields without metadata leave the label
      ' unchanged. DoEvents repaints it at once.
      value = CStr(m_FieldMetadata(key))
      If value Is Nothing = False Then
        lblMetadata.Text = value
        Application.DoEvents()
      End If
    End If
  End Sub
End Class
