''' <summary>
''' A dialog for picking a character code from a tree. PickerFor must be set before the form loads,
''' because FillTree runs on Load and uses it to choose the short "Common codes" list. A second
''' group always lists codes 1 to 255. Double-click or OK stores the chosen node's Tag, a decimal
''' code as text, in SelectedValue and closes the form; Cancel clears it.
''' </summary>
Public Class AsciiPicker

    ''' <summary>
    ''' TextDelimiters is the list shown when the caller sets nothing.
    ''' </summary>
    Private m_PickerFor As PickerForTypes = PickerForTypes.TextDelimiters
    Private m_SelectedValue As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub AsciiPicker_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillTree()
    End Sub

    Public Property PickerFor() As PickerForTypes
        Get
            Return m_PickerFor
        End Get
        Set(ByVal Value As PickerForTypes)
            m_PickerFor = Value
        End Set
    End Property

    Public Property SelectedValue() As String
        Get
            Return m_SelectedValue
        End Get
        Set(ByVal Value As String)
            m_SelectedValue = Value
        End Set
    End Property

    Public Enum PickerForTypes As Integer
        StringWrappers = 0
        TextDelimiters
    End Enum

    Private Sub FillTree()
        Dim tnParent As TreeNode
        Dim tnChild As TreeNode

        '============================================================================
        tnChild = New TreeNode("Common codes", 0, 0)
        ' An empty Tag marks a group node; double-click ignores such nodes.
        tnChild.Tag = ""

        If m_PickerFor = PickerForTypes.StringWrappers Then

            tnParent = New TreeNode("Double quote", 0, 0)
            ' Tags hold the decimal character code as text, and that text becomes SelectedValue.
            tnParent.Tag = "34"
            tnChild.Nodes.Add(tnParent)

            tnParent = New TreeNode("Single quote", 0, 0)
            tnParent.Tag = "39"
            tnChild.Nodes.Add(tnParent)

            tnParent = New TreeNode("Star", 0, 0)
            tnParent.Tag = "42"
            tnChild.Nodes.Add(tnParent)

        End If
        If m_PickerFor = PickerForTypes.TextDelimiters Then
            'Add the gang of five
            tnParent = New TreeNode("Comma", 0, 0)
            tnParent.Tag = "44"
            tnChild.Nodes.Add(tnParent)

            tnParent = New TreeNode("Tab", 0, 0)
            tnParent.Tag = "9"
            tnChild.Nodes.Add(tnParent)

            tnParent = New TreeNode("Space", 0, 0)
            tnParent.Tag = "32"
            tnChild.Nodes.Add(tnParent)

            tnParent = New TreeNode("Pipe", 0, 0)
            tnParent.Tag = "124"
            tnChild.Nodes.Add(tnParent)

            tnParent = New TreeNode("Star", 0, 0)
            tnParent.Tag = "42"
            tnChild.Nodes.Add(tnParent)

        End If
        AsciiTree.Nodes.Add(tnChild)
        '============================================================================
        tnChild = New TreeNode("Ascii codes", 0, 0)
        tnChild.Tag = ""

        Dim i As Integer
        For i = 1 To 255
            ' The label shows the code padded to ten characters, then " - ", then the character
            ' right-aligned in five: code 65 gives "65", eight spaces, " - ", four spaces and "A".
            tnParent = New TreeNode(CStr(i).PadRight(10) & " - " & CStr(Chr(i)).PadLeft(5), 0, 0)
            tnParent.Tag = CStr(i)
            tnChild.Nodes.Add(tnParent)
        Next
        AsciiTree.Nodes.Add(tnChild)
    End Sub

    Private Sub AsciiTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AsciiTree.DoubleClick
        If AsciiTree.SelectedNode Is Nothing = False Then
            ' With no node selected this check is skipped, so GetSelectedValue leaves
            ' SelectedValue unchanged and the form still closes.
            If AsciiTree.SelectedNode.Tag = "" Then
                Exit Sub
            End If
        End If
        GetSelectedValue()
        Close()
    End Sub
    Private Sub GetSelectedValue()
        If AsciiTree.SelectedNode Is Nothing = False Then
            Dim tn As TreeNode
            tn = AsciiTree.SelectedNode

            m_SelectedValue = CStr(tn.Tag)
            m_SelectedValue = m_SelectedValue.Trim
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel always leaves SelectedValue empty.
        m_SelectedValue = ""
        Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' OK only needs some selection; choosing a group node stores its empty Tag, so
        ' SelectedValue becomes "".
        If AsciiTree.SelectedNode Is Nothing = True Then
            MsgBox("Nothing has been selected...", MsgBoxStyle.Information, "Information")
            Exit Sub
        End If

        GetSelectedValue()

        Close()
    End Sub


End Class
