
Public Class JoinTables
    Private Shared helpOwnerFrm As Form

    'Global Variables
    Private OrigJoinTable As CRJoin                 'Original datadefinition
    Private NewJoin As CRJoin                       'Dialog Datadefinition
    Private JoinArray As Collection                 'datadefinitions in this report. Used for intellisense
    Private m_Status As Boolean                     'For Cancel and OK do not work ShowDialog method

    Public Event CodeStoreClick()
    Private m_Conn As PelreTo.PririRia.SmartConnection 'Smart Connection
    Private m_ServerWaitTime As Integer 'Time to wait for server

    'Help path and file
    Private HelpPath As String

    'Corlib methods used for check code completions corlibs
    Private m_CorLib As VISEditor.PrideTec.CRCorLibMethods  'Corlib methods

    ''' <summary>
    ''' Every entry of jArray must be a JoinItem, because InitializeIntellisense loops over it as
    ''' JoinItem.
    ''' </summary>
    Public Sub New(ByVal j As CRJoin, ByVal jArray As Collection, ByVal Conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        OrigJoinTable = j
        JoinArray = jArray
        m_Conn = Conn
        m_ServerWaitTime = WaitTime
    End Sub

    Private Sub JoinTables_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set up the help path
        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
        ' Keeps the help file path valid when BaseDirectory lacks a trailing slash.
        If HelpPath(HelpPath.Length - 1) <> "\" Then HelpPath = HelpPath + "\"
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        m_Status = False 'Cancel is default

        'Set up the Dialog box sizes
        Dim Width As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim Height As Integer = Screen.PrimaryScreen.Bounds.Height
        ' At 1920x1080 this gives a 1152x648 dialog at left 384 and top 108, with a tree about 346
        ' wide.
        Me.Width = Width * 0.6
        Me.Height = Height * 0.6
        Me.Left = (Width - Me.Width) / 2
        ' Dividing by 4 places the dialog in the upper part of the screen rather than centring it.
        Me.Top = (Height - Me.Height) / 4
        Me.TreeColumns.Width = Me.Width * 0.3

        InitializeClasses()

    End Sub

    ''' <summary>
    ''' True only after OK; False after Cancel or closing the window.
    ''' </summary>
    Public Property Status() As Boolean
        Get
            Return m_Status
        End Get
        Set(ByVal Value As Boolean)
            m_Status = Value
        End Set
    End Property

    'Name    - InitializeClasses
    'Purpose - Initialize the CRJoins
    '        - NOTE This is the old data definitions
    Private Sub InitializeClasses()
        'Main Join

        Dim Left As Integer
        Left = 20

        If IsNothing(OrigJoinTable) = False Then

            'set up lookup
            NewJoin = New CRJoin(m_Conn, m_ServerWaitTime)
            NewJoin.HideCodeColumn = False
            NewJoin.Left = Left
            NewJoin.Top = Left
            ' Sized from pnlMain after Load has already resized the form.
            NewJoin.Width = Me.pnlMain.Width * 0.8
            NewJoin.Height = Me.pnlMain.Height * 0.8
            NewJoin.HeaderText = OrigJoinTable.HeaderText
            NewJoin.AliasText = OrigJoinTable.AliasText
            NewJoin.HideCodeColumn = False
            NewJoin.HideJoin = True
            NewJoin.HideFilter = True
            NewJoin.HideNonKeyFields = True
            NewJoin.AllowExpression = False
            ' Code-store clicks in the editor are forwarded as this form's CodeStoreClick event.
            AddHandler NewJoin.CodeStoreClick, AddressOf CodeStore_Click
            NewJoin.FileStructure = OrigJoinTable.JoinFileStructure
            ' Must run after FileStructure is assigned.
            NewJoin.InitializeClasses()

        End If


        'Add Joins to window
        Me.pnlMain.Controls.Add(NewJoin)

        'Set up codewindow here
        InitializeIntellisense()

    End Sub



    'Name    - SetCorLib 
    'Purpose - determines the Corlib information   
    Public Sub SetCorLib(ByRef cl As VISEditor.PrideTec.CRCorLibMethods)

        m_CorLib = cl

    End Sub

    Private Sub CodeStore_Click()
        RaiseEvent CodeStoreClick()
    End Sub

    Private Sub InitializeIntellisense()
        Dim J As JoinItem
        Dim FS As CRFs.CRStructure.FileStructure
        Dim TL As VISEditor.ValteTia.PopUpTypesList.TriggerListItem
        Dim ParentNode As TreeNode
        Dim ChildNode As TreeNode

        'loop through each Present Join in the ReportDoc object (not the temp joins)
        For Each J In JoinArray
            'Dont add the join we are Editing
            If J.Type = JoinItem.JoinTypes.Input AndAlso (NewJoin Is Nothing OrElse J.Join.HeaderText <> NewJoin.HeaderText) Then

                'Add triggers to the Joins Code Window (NewJoin) for the Present Join
                If Not NewJoin Is Nothing Then
                    'Add the join name
                    If Not NewJoin Is Nothing AndAlso Not NewJoin.CodeWindow Is Nothing Then
                        'Set the corlib information (For completions) The corlibs is used from the CRControl 
                        NewJoin.CodeWindow.SetCorLib(m_CorLib)
                    End If
                    NewJoin.AddTrigger(J.Join.HeaderText, J.Join.AliasText, J.IntellisenseList)

                    'Add the File fields
                    Dim x As CRFs.CRStructure.CRFileStructure = J.Join.FileStructure
                    For Each FS In x
                        NewJoin.AddTrigger(J.AliasText, FS.AliasColumnName, FS.MapDataTypeToVB)
                    Next
                End If

                'Add triggers to the Treeview column
                'Add top level node
                ParentNode = New TreeNode
                ' Shown as "Header (Alias)"; only the child nodes are draggable.
                ParentNode.Text = J.Join.HeaderText & " (" & J.Join.AliasText & ")"
                ' Image 8 is also the tree's default image index set in the designer.
                ParentNode.ImageIndex = 8
                ParentNode.SelectedImageIndex = 8
                Me.TreeColumns.Nodes.Add(ParentNode)

                If Not J.IntellisenseList Is Nothing Then
                    'Now add all the columns to the specific node
                    For Each TL In J.IntellisenseList
                        ChildNode = New TreeNode
                        ' This text is exactly what a drag carries, so changing its format changes
                        ' what lands in the join editor.
                        ChildNode.Text = J.Join.AliasText.Trim & "." & TL.Display.Trim
                        ChildNode.ImageIndex = TL.ImageIndex
                        ChildNode.SelectedImageIndex = TL.ImageIndex
                        ParentNode.Nodes.Add(ChildNode)
                    Next

                End If
            End If

        Next J
    End Sub


    Private Function GetSelectedData(ByVal t As TreeView) As DataObject
        Dim InputArray() As Byte
        Dim inputStream As System.IO.MemoryStream
        Dim d As DataObject
        'Get Stream of bytes and create Data Object
        InputArray = System.Text.Encoding.UTF8.GetBytes(t.SelectedNode.Text)
        inputStream = New System.IO.MemoryStream(InputArray)
        d = New DataObject
        d.SetData(DataFormats.CommaSeparatedValue, True, inputStream)
        Return d
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Status is set first so that callers reading it after Close see True.
        m_Status = True
        SyncDataWithOriginalDataSource()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Rows are matched by "alias.column" built from NewJoin.AliasText, which was copied from the
    ''' original. Rows with no matching field are skipped. Every field that matches gets the row's
    ''' CODE and EXPRESSION values, and nothing else is copied back.
    ''' </summary>
    Private Sub SyncDataWithOriginalDataSource()
        'We have to sync the new JOIN information with the original values since we are using a dialog box
        Dim ORow As DataRow 'Orig row
        Dim MyFS As CRFs.CRStructure.FileStructure
        Dim colname As String
        Dim FieldName As String
        Dim Code As String
        Dim ISExp As Boolean

        'Add to the data table
        For Each ORow In Me.NewJoin.DataTable.Rows
            colname = ORow("COLUMN")
            Code = ORow("CODE")
            ISExp = ORow("EXPRESSION")
            'Loop through filestructure find matching column name
            For Each MyFS In Me.OrigJoinTable.JoinFileStructure
                FieldName = MyFS.AliasColumnName
                FieldName = Me.NewJoin.AliasText & "." & FieldName
                If colname = FieldName Then
                    'Sync information
                    MyFS.Code = ORow("CODE")
                    MyFS.AsExpression = ORow("EXPRESSION")
                End If
            Next
        Next

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

    Private Sub TreeColumns_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeColumns.MouseDown
        Dim t As TreeNode
        t = Me.TreeColumns.GetNodeAt(e.X, e.Y)
        If Not t Is Nothing Then
            'Select the node at the current mouse position.
            Me.TreeColumns.SelectedNode = t
            'If this is the top level select nothing
            If Me.TreeColumns.SelectedNode.Parent Is Nothing Then Exit Sub
            Dim dobject As DataObject = GetSelectedData(Me.TreeColumns)
            Me.TreeColumns.DoDragDrop(dobject, DragDropEffects.All)
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        Try
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            ' The help file is opened with one shared hidden form as owner, and any failure to open
            ' it is ignored.
            Help.ShowHelp(helpOwnerFrm, Me.HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Mapping.htm")
        Catch ex As Exception
        End Try

    End Sub

End Class
