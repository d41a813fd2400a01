Imports VISEditor.PrideTec
Imports VISEditor.ValteTia

''' <summary>
''' The modal code editor for one generated function: the help text on top, the fixed function
''' header and footer around the editable body, and a tree of the input aliases and their fields.
''' Typing an alias and "." lists that alias's fields; double-clicking a field inserts it.
''' Status is True only when the user leaves with OK.
''' </summary>
Public Class CodeWindow

    Public Event CodeStoreClick()

    Private m_Conn As PelreTo.PririRia.SmartConnection
    Private m_ServerWaitTime As Integer
    Private m_Status As Boolean
    Private m_CorLib As CRCorLibMethods
    Private m_GlobalVariables As String = ""
    Private m_DesignName As String = ""
    Private m_OriginalColumnName As String = ""
    Private m_OriginalColumnType As String = ""
    ' Alias name -> the ArrayList of TriggerListItem the popup list shows after "alias.". The
    ' popup keeps the same list, so fields added later reach it.
    Private m_Triggers As New Hashtable(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal Conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal ShowTree As Boolean)
        MyBase.New()

        InitializeComponent()

        m_Conn = Conn
        m_ServerWaitTime = WaitTime
        Me.TreeVisible = ShowTree
        Me.chkExpression.Visible = False
    End Sub

#Region "   Properties"

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    Public Property CodeText() As String
        Get
            Return Me.editor.Text
        End Get
        Set(ByVal Value As String)
            Me.editor.Text = Value
        End Set
    End Property

    Public Property HeaderHelp() As String
        Get
            Return Me.lblHeaderHelp.Text
        End Get
        Set(ByVal Value As String)
            Me.lblHeaderHelp.Text = Value
        End Set
    End Property

    Public Property DescriptiveHelp() As String
        Get
            Return Me.lblDescriptiveHelp.Text
        End Get
        Set(ByVal Value As String)
            Me.lblDescriptiveHelp.Text = Value
        End Set
    End Property

    Public Property WindowCaption() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    Public Property HeaderText() As String
        Get
            Return Me.lblFunctionHeader.Text
        End Get
        Set(ByVal Value As String)
            Me.lblFunctionHeader.Text = Value
        End Set
    End Property

    Public Property FooterText() As String
        Get
            Return Me.lblFunctionFooter.Text
        End Get
        Set(ByVal Value As String)
            Me.lblFunctionFooter.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The output column the code is written for; with OriginalColumnType it lets the header
    ''' follow the expression check box.
    ''' </summary>
    Public Property OriginalColumnName() As String
        Get
            Return m_OriginalColumnName
        End Get
        Set(ByVal Value As String)
            m_OriginalColumnName = Value
        End Set
    End Property

    Public Property OriginalColumnType() As String
        Get
            Return m_OriginalColumnType
        End Get
        Set(ByVal Value As String)
            m_OriginalColumnType = Value
        End Set
    End Property

    Public Property OutputAsExpression() As Boolean
        Get
            Return Me.chkExpression.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.chkExpression.Checked = Value
        End Set
    End Property

    Public Property ShowExpression() As Boolean
        Get
            Return Me.chkExpression.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.chkExpression.Visible = Value
        End Set
    End Property

    Public Property TreeVisible() As Boolean
        Get
            Return Me.TreeFields.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.TreeFields.Visible = Value
            Me.Splitter1.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' The design's global variable declarations; InitializeIntellisenseForVB makes them known
    ''' to the completion lists.
    ''' </summary>
    Public Property GlobalVariables() As String
        Get
            Return m_GlobalVariables
        End Get
        Set(ByVal Value As String)
            m_GlobalVariables = Value
        End Set
    End Property

    Public Property DesignName() As String
        Get
            Return m_DesignName
        End Get
        Set(ByVal Value As String)
            m_DesignName = Value
        End Set
    End Property

#End Region

#Region "   Intellisense"

    Public Sub SetCorLib(ByRef cl As CRCorLibMethods)
        m_CorLib = cl
        Me.editor.SetCorlib(cl)
    End Sub

    ''' <summary>
    ''' Adds an input's alias to the tree and to the popup lists, with the items already known
    ''' for it (its intellisense list).
    ''' </summary>
    Public Sub AddTrigger(ByVal DataSourceName As String, ByVal AliasName As String, ByVal al As ArrayList)
        Dim list As ArrayList = TriggerList(AliasName)
        If Not al Is Nothing Then
            list.AddRange(al)
        End If
        AliasNode(AliasName).Text = DataSourceName & " (" & AliasName & ")"
    End Sub

    ''' <summary>
    ''' Adds one field of an alias: it is listed after "alias." and shown under the alias in the
    ''' tree, where a double click inserts "alias.field".
    ''' </summary>
    Public Sub AddTrigger(ByVal AliasName As String, ByVal Fld As String, ByVal FldType As String)
        TriggerList(AliasName).Add(New PopUpTypesList.TriggerListItem(Fld, 0))
        Dim n As TreeNode = AliasNode(AliasName).Nodes.Add(Fld & " As " & FldType)
        n.Tag = AliasName & "." & Fld
    End Sub

    Private Function TriggerList(ByVal AliasName As String) As ArrayList
        Dim list As ArrayList = CType(m_Triggers(AliasName), ArrayList)
        If list Is Nothing Then
            list = New ArrayList
            m_Triggers(AliasName) = list
            ' Aliases are not types the corlib knows, so the popup list is switched to the
            ' triggers added here.
            Me.editor.SyntaxPopupList.CustomTriggers = True
            Me.editor.SyntaxPopupList.AddTrigger(New PopUpTypesList.TriggerItem(AliasName, list))
        End If
        Return list
    End Function

    Private Function AliasNode(ByVal AliasName As String) As TreeNode
        For Each n As TreeNode In Me.TreeFields.Nodes
            If String.Equals(CStr(n.Tag), AliasName, StringComparison.OrdinalIgnoreCase) Then
                Return n
            End If
        Next
        Dim node As TreeNode = Me.TreeFields.Nodes.Add(AliasName)
        node.Tag = AliasName
        Return node
    End Function

    ''' <summary>
    ''' Makes the global variables known to the completion lists. Without a corlib (SetCorLib)
    ''' there are no completion lists and nothing is done.
    ''' </summary>
    Public Sub InitializeIntellisenseForVB()
        If m_CorLib Is Nothing Then Exit Sub
        If m_GlobalVariables Is Nothing OrElse m_GlobalVariables.Trim = "" Then Exit Sub
        m_CorLib.ParseVBCodeBlockNonThreaded(m_GlobalVariables, vbLf, Method.VISTYPE_GLOBAL)
    End Sub

    ''' <summary>
    ''' Colours the code as Visual Basic and makes the variables it declares known to the
    ''' completion lists.
    ''' </summary>
    Public Sub ConfigureSyntaxEditorForVB()
        Me.editor.SetHighlighting("VBNET")
        Me.editor.ReparseCode()
    End Sub

    ''' <summary>
    ''' Declares a variable the code may use without a Dim, such as a parameter of the generated
    ''' function, so that its members are listed.
    ''' </summary>
    Public Sub CreateCodeVar(ByVal var As String, ByVal type As String)
        If m_CorLib Is Nothing Then Exit Sub
        m_CorLib.CreateCodeVar(var, type, Method.VISTYPE_CODEVAR)
    End Sub

#End Region

#Region "   Events"

    Private Sub CodeWindow_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' The same window is shown again for each cell, so each showing starts without a result.
        If Me.Visible Then
            m_Status = False
            Me.editor.Focus()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_Status = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

    Private Sub btnCodeStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCodeStore.Click
        RaiseEvent CodeStoreClick()
    End Sub

    ''' <summary>
    ''' Re-indents the code. A blank body is left alone, and on any error the text is kept.
    ''' </summary>
    Private Sub btnFormatCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormatCode.Click
        Dim ret As String = Me.editor.Text
        Try
            If ret.Trim <> "" Then
                Dim ppc As New CylaVo
                ppc.TextIn = ret
                ppc.PrettyCode()
                Me.editor.Text = ppc.TextOut.ToString
            End If
        Catch ex As Exception
            Me.editor.Text = ret
        End Try
    End Sub

    ''' <summary>
    ''' An expression always returns String; otherwise the function returns the column's type.
    ''' </summary>
    Private Sub chkExpression_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExpression.CheckedChanged
        If m_OriginalColumnName Is Nothing OrElse m_OriginalColumnName.Trim = "" Then Exit Sub
        If Me.chkExpression.Checked Then
            Me.HeaderText = "Public Function " & m_OriginalColumnName & "() As String"
        Else
            Me.HeaderText = "Public Function " & m_OriginalColumnName & "() As " & m_OriginalColumnType
        End If
    End Sub

    Private Sub TreeFields_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles TreeFields.NodeMouseDoubleClick
        If e.Node.Parent Is Nothing Then Exit Sub
        Me.editor.ActiveTextAreaControl.TextArea.InsertString(CStr(e.Node.Tag))
        Me.editor.Focus()
    End Sub

#End Region

End Class
