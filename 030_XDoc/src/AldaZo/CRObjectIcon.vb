Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports CRFs.CRStructure

Namespace AldaZo

    ''' <summary>
    ''' Base of every icon on the design surface. An icon is not a control itself: it owns four
    ''' controls that AddToParent puts on the document's container, the icon picture (a label, so
    ''' link lines and hit tests work on labels), the alias text under it, an edit box for renaming
    ''' and a selection frame behind the picture. Every public property is XmlIgnore; the state that
    ''' must survive a save travels in xmlCRObjectIconObject, which SyncronizeSerializedMembers fills
    ''' before a save and InitializeSerializedMembers reads after a load. SetExternalMembers and
    ''' AddToParent then attach the loaded icon to its document, container and image lists.
    ''' </summary>
    <Serializable()> _
    Public Class CRObjectIcon

#Region "Enums"

        Public Enum CRObjectIconSize As Integer
            LargeIcons
            SmallIcons
        End Enum

        ''' <summary>
        ''' The icon's role in an ETL job; the document sets it when a link is made.
        ''' </summary>
        Public Enum IOTypes As Integer
            PrimaryInput
            Reference
            Transformer
            Output
        End Enum

        ''' <summary>
        ''' The kind of object. The 3-argument constructor maps the drag type to one of these.
        ''' </summary>
        Public Enum DataTypes As Integer
            PROV
            Text
            EDI
            Hash
            MEMORYTABLE
            ODBC
            IDOC
            OLEDB
            EXCEL
            ACCESS
            MSSQLBulk
            SQLBULK
            MYSQL
            ODPNET
            OraBulk
            DBSWITCH
            DBSWITCHER
            BSDB
            SQLITE
            XTREME
            POSTGRESQL
            XTREMEBULK
            POSTGRESQLBULK
            DB2DOTNET
            DB2PROC
            DB2BULK
            NZBULK
            NZBULKSA
            NZSP
            TDDN
            TDFL
            TDML
            TDFLSA
            TDMLSA
            TDSP
            ABAP
            SAPBW
            SAPQUERY
            SAPTBL
            RETAILLINK
            Transfomer
            COMMENT
            PrePostJob
            RUNSQL
            FTP
            MAPDRIVE
            FASTCOPY
            PARAM
            PERFBOOK
            BEACON
            MAIL
            BATCH
            BATCHJOB
            STOPNOW
            IF_LOGIC
            ELSEIF_LOGIC
            ELSE_LOGIC
            ENDIF_LOGIC
            FOLDERWATCH
            LOOP_LOGIC
            WAITFORJOBS
            STATUSRPT
        End Enum

#End Region

#Region "Events"

        Public Event CRObjectDblClick(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FileStructureChange()
        Public Event CRObjectDeleted(ByVal CRObjectPtr As CRObjectIcon)
        Public Event CRObjectMouseDown(ByVal sender As Object)
        Public Event RepaintObjects()
        Public Event CRObjectConvertTo(ByVal ObjectToConvert As CRObjectIcon)
        Public Event CRObjectF4()
        Public Event CRObjectSelected()
        Public Event CRObjectKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

#End Region

#Region "Variables"

        ' Runtime links, set again by SetExternalMembers after a load.
        <NonSerialized()> Private m_Doc As XDocument
        <NonSerialized()> Private m_Container As UserControl
        <NonSerialized()> Private m_LargeIconImages As ImageList
        <NonSerialized()> Private m_SmallIconImages As ImageList

        ' The four controls and the right-click menu.
        <NonSerialized()> Private m_IconLabel As IconLabel
        <NonSerialized()> Private m_TextLabel As Label
        <NonSerialized()> Private m_EditText As TextBox
        <NonSerialized()> Private m_Selector As Label
        <NonSerialized()> Private m_Menu As ContextMenuStrip
        <NonSerialized()> Private m_ConvertMenuItem As ToolStripMenuItem

        ' Saved state: the same names as in xmlCRObjectIcon.
        Private m_MouseDownX As Long
        Private m_MouseDownY As Long
        Private m_blnMoving As Boolean
        Private m_blnDrawing As Boolean
        Private m_GridSize As Long
        Private m_LargeIconSize As Long
        Private m_SmallIconSize As Long
        Private m_ViewIconSize As CRObjectIconSize
        Private m_Top As Long
        Private m_Left As Long
        Private m_LineButtonStatus As Boolean
        Private m_previousX As Long
        Private m_previousY As Long
        Private m_X1 As Long
        Private m_X2 As Long
        Private m_Y1 As Long
        Private m_Y2 As Long
        Private m_IOType As IOTypes
        Private m_Tag As String
        Private m_Alias As String
        Private m_Name As String
        Private m_DataType As DataTypes
        Private m_IsSelected As Boolean
        Private m_FilterCode As String
        Private m_FileStructure As CRFileStructure
        Private m_FileStructureJoins As CRFileStructureItems
        Private m_Comments As String
        Private m_ImageIndex As Integer

        Private m_DMLExists As Boolean
        Private m_Deleted As Boolean

        ''' <summary>
        ''' The saved base state; public so XmlSerializer writes it.
        ''' </summary>
        Public xmlCRObjectIconObject As xmlCRObjectIcon

        ' Room between the picture and the selection frame, and between the picture and the text.
        Private Const SelectorMargin As Integer = 3
        Private Const TextGap As Integer = 2

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Used when an icon is placed on a document. CRObjectType is the drag type ("ODBC",
        ''' "XFORM", ...): it sets DataType, and it starts Tag, Alias and Name. The document adds a
        ''' number to Tag, and Alias follows Tag until it is set on its own.
        ''' </summary>
        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String)
            Me.New()
            m_Doc = pDoc
            m_Container = pContainer
            m_DataType = DataTypeFromDragType(CRObjectType)
            m_Tag = CRObjectType
            m_Alias = CRObjectType
            m_Name = CRObjectType
            m_ImageIndex = ImageIndexFromDragType(CRObjectType)
            ' A new icon starts selected; the document then deselects the others.
            m_IsSelected = True
            If pDoc IsNot Nothing Then
                m_GridSize = pDoc.GridSize
                m_LineButtonStatus = pDoc.LineButtonStatus
            End If
            m_TextLabel.Text = m_Alias
        End Sub

        ''' <summary>
        ''' Used by XmlSerializer and by the deserialization constructors of the derived classes.
        ''' The icon has no document or container until SetExternalMembers.
        ''' </summary>
        Public Sub New()
            m_Tag = ""
            m_Alias = ""
            m_Name = ""
            m_FilterCode = ""
            m_Comments = ""
            m_DataType = DataTypes.PROV
            m_IOType = IOTypes.PrimaryInput
            m_ViewIconSize = CRObjectIconSize.LargeIcons
            m_GridSize = 8
            m_FileStructure = New CRFileStructure
            m_FileStructureJoins = New CRFileStructureItems
            xmlCRObjectIconObject = New xmlCRObjectIcon
            CreateControls()
        End Sub

        Private Sub CreateControls()
            m_Selector = New Label
            m_Selector.BackColor = SystemColors.Highlight
            m_Selector.Visible = False

            m_IconLabel = New IconLabel
            m_IconLabel.BackColor = Color.Transparent
            m_IconLabel.ImageAlign = ContentAlignment.MiddleCenter
            m_IconLabel.Size = New Size(32, 32)

            m_TextLabel = New Label
            m_TextLabel.AutoSize = False
            m_TextLabel.TextAlign = ContentAlignment.TopCenter
            m_TextLabel.BackColor = Color.Transparent

            m_EditText = New TextBox
            m_EditText.Visible = False

            m_ConvertMenuItem = New ToolStripMenuItem("Convert To...", Nothing, AddressOf ConvertMenu_Click)
            m_Menu = New ContextMenuStrip
            m_Menu.Items.Add(New ToolStripMenuItem("Properties", Nothing, AddressOf PropertiesMenu_Click))
            m_Menu.Items.Add(New ToolStripMenuItem("Rename", Nothing, AddressOf RenameMenu_Click))
            m_Menu.Items.Add(m_ConvertMenuItem)
            m_Menu.Items.Add(New ToolStripSeparator)
            m_Menu.Items.Add(New ToolStripMenuItem("Delete", Nothing, AddressOf DeleteMenu_Click))
            AddHandler m_Menu.Opening, AddressOf Menu_Opening
            m_IconLabel.ContextMenuStrip = m_Menu
            m_TextLabel.ContextMenuStrip = m_Menu

            AddHandler m_IconLabel.MouseDown, AddressOf Part_MouseDown
            AddHandler m_IconLabel.MouseMove, AddressOf Part_MouseMove
            AddHandler m_IconLabel.MouseUp, AddressOf Part_MouseUp
            AddHandler m_IconLabel.DoubleClick, AddressOf IconLabel_DoubleClick
            AddHandler m_IconLabel.KeyDown, AddressOf IconLabel_KeyDown
            AddHandler m_TextLabel.MouseDown, AddressOf Part_MouseDown
            AddHandler m_TextLabel.MouseMove, AddressOf Part_MouseMove
            AddHandler m_TextLabel.MouseUp, AddressOf Part_MouseUp
            AddHandler m_TextLabel.DoubleClick, AddressOf TextLabel_DoubleClick
            AddHandler m_EditText.KeyDown, AddressOf EditText_KeyDown
            AddHandler m_EditText.KeyPress, AddressOf EditText_KeyPress
            AddHandler m_EditText.LostFocus, AddressOf EditText_LostFocus
        End Sub

        ''' <summary>
        ''' Attaches the icon to a document, its container and the image lists; called after a load
        ''' (with MyBase. from the derived classes' own SetExternalMembers). AddToParent follows.
        ''' </summary>
        Public Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
            m_Doc = pDoc
            m_Container = pContainer
            m_LargeIconImages = LargeImageList
            m_SmallIconImages = SmallImageList
            If pDoc IsNot Nothing Then m_LineButtonStatus = pDoc.LineButtonStatus
        End Sub

        ''' <summary>
        ''' Puts the icon's controls on the container (once) and draws it. DragType is the drag
        ''' type or the Tag; trailing digits are ignored when the picture is chosen.
        ''' </summary>
        Public Sub AddToParent(ByVal DragType As String)
            m_ImageIndex = ImageIndexFromDragType(DragType)
            If m_Container IsNot Nothing AndAlso m_IconLabel.Parent IsNot m_Container Then
                m_Container.Controls.Add(m_Selector)
                m_Container.Controls.Add(m_IconLabel)
                m_Container.Controls.Add(m_TextLabel)
                m_Container.Controls.Add(m_EditText)
            End If
            m_TextLabel.Text = m_Alias
            RefreshImage()
            PositionControls()
            SetupCRObjectSelector(m_IsSelected)
        End Sub

        ''' <summary>
        ''' Takes the controls off the container and frees them. The document calls this after it
        ''' removed the icon and its links.
        ''' </summary>
        Public Sub Dispose()
            For Each c As Control In New Control() {m_EditText, m_TextLabel, m_IconLabel, m_Selector}
                If c IsNot Nothing Then
                    If c.Parent IsNot Nothing Then c.Parent.Controls.Remove(c)
                    c.Dispose()
                End If
            Next
            If m_Menu IsNot Nothing Then m_Menu.Dispose()
        End Sub

#End Region

#Region "Properties"

        <XmlIgnore(), Browsable(False)> _
        Public ReadOnly Property XDocument() As XDocument
            Get
                Return m_Doc
            End Get
        End Property

        ''' <summary>
        ''' Moves a detached icon (built with New()) into a document without putting it on a
        ''' container.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> _
        Public Property ChangeDocument() As XDocument
            Get
                Return m_Doc
            End Get
            Set(ByVal Value As XDocument)
                m_Doc = Value
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public ReadOnly Property Container() As UserControl
            Get
                Return m_Container
            End Get
        End Property

        ''' <summary>
        ''' The name the generated code and the mappings use for this object. A change rewrites
        ''' "Old." references in the document's code (XDocument.AliasChange).
        ''' </summary>
        <XmlIgnore(), Browsable(True), Category("Data Settings"), Description("Unique name of this object used in code and mappings")> _
        Public Property [Alias]() As String
            Get
                Return m_Alias
            End Get
            Set(ByVal Value As String)
                Dim OldValue As String = m_Alias
                m_Alias = Value
                m_TextLabel.Text = Value
                PositionControls()
                If m_Doc IsNot Nothing AndAlso OldValue <> "" AndAlso OldValue <> Value Then
                    m_Doc.AliasChange(OldValue, Value)
                    m_Doc.DocumentChanged = True
                End If
            End Set
        End Property

        <XmlIgnore(), Browsable(True), Category("Data Settings"), Description("Descriptive name of this object")> _
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal Value As String)
                m_Name = Value
                SetDocChanged()
            End Set
        End Property

        ''' <summary>
        ''' The key by which the document and the links find this icon. While Alias still equals
        ''' Tag, Alias follows a new Tag.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> _
        Public Property Tag() As String
            Get
                Return m_Tag
            End Get
            Set(ByVal Value As String)
                If m_Alias = m_Tag Then
                    m_Alias = Value
                    m_TextLabel.Text = Value
                    PositionControls()
                End If
                m_Tag = Value
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public Property DataType() As DataTypes
            Get
                Return m_DataType
            End Get
            Set(ByVal Value As DataTypes)
                m_DataType = Value
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public Property IOType() As IOTypes
            Get
                Return m_IOType
            End Get
            Set(ByVal Value As IOTypes)
                m_IOType = Value
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public Property DMLExists() As Boolean
            Get
                Return m_DMLExists
            End Get
            Set(ByVal Value As Boolean)
                m_DMLExists = Value
            End Set
        End Property

        <XmlIgnore(), Browsable(True), Category("Data Settings"), Description("Comments about this object")> _
        Public Property Comments() As String
            Get
                Return m_Comments
            End Get
            Set(ByVal Value As String)
                m_Comments = Value
                SetDocChanged()
            End Set
        End Property

        ''' <summary>
        ''' Code that decides whether a row of this object is used; edited in the mapping window.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> _
        Public Property FilterCode() As String
            Get
                Return m_FilterCode
            End Get
            Set(ByVal Value As String)
                m_FilterCode = Value
            End Set
        End Property

        ''' <summary>
        ''' The object's columns. Setting it raises FileStructureChange; the join layouts are not
        ''' brought in line until SyncronizeJoinFileStructures.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> _
        Public Overridable Property ColumnLayout() As CRFileStructure
            Get
                Return m_FileStructure
            End Get
            Set(ByVal Value As CRFileStructure)
                m_FileStructure = Value
                RaiseEvent FileStructureChange()
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public Property ViewIconSize() As CRObjectIconSize
            Get
                Return m_ViewIconSize
            End Get
            Set(ByVal Value As CRObjectIconSize)
                m_ViewIconSize = Value
                RefreshImage()
                PositionControls()
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public Property LargeIconImages() As ImageList
            Get
                Return m_LargeIconImages
            End Get
            Set(ByVal Value As ImageList)
                m_LargeIconImages = Value
                RefreshImage()
                PositionControls()
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public Property SmallIconImages() As ImageList
            Get
                Return m_SmallIconImages
            End Get
            Set(ByVal Value As ImageList)
                m_SmallIconImages = Value
                RefreshImage()
                PositionControls()
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public Property GridSize() As Integer
            Get
                Return CInt(m_GridSize)
            End Get
            Set(ByVal Value As Integer)
                m_GridSize = Value
            End Set
        End Property

        ''' <summary>
        ''' True while the document's line tool is on: a drag from the icon then draws a link
        ''' instead of moving the icon.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> _
        Public Property LineButtonStatus() As Boolean
            Get
                Return m_LineButtonStatus
            End Get
            Set(ByVal Value As Boolean)
                m_LineButtonStatus = Value
            End Set
        End Property

        ''' <summary>
        ''' Position of the picture in the container's client coordinates.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> _
        Public Property Left() As Integer
            Get
                Return CInt(m_Left)
            End Get
            Set(ByVal Value As Integer)
                m_Left = Value
                PositionControls()
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public Property Top() As Integer
            Get
                Return CInt(m_Top)
            End Get
            Set(ByVal Value As Integer)
                m_Top = Value
                PositionControls()
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public ReadOnly Property IsSelected() As Boolean
            Get
                Return m_IsSelected
            End Get
        End Property

        ''' <summary>
        ''' The picture label: links are drawn between these and the document hit-tests them.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> _
        Public ReadOnly Property CRObjectLabel() As Label
            Get
                Return m_IconLabel
            End Get
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public ReadOnly Property ActiveIcon() As Control
            Get
                Return m_IconLabel
            End Get
        End Property

        <XmlIgnore(), Browsable(False)> _
        Public ReadOnly Property IconControl() As Control
            Get
                Return m_IconLabel
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' The picture's top-left corner in screen coordinates, the form AddCRObjectIcon takes.
        ''' </summary>
        Public Function GetScreenPoint() As Point
            Dim pt As New Point(CInt(m_Left), CInt(m_Top))
            If m_Container Is Nothing Then Return pt
            Return m_Container.PointToScreen(pt)
        End Function

        ''' <summary>
        ''' True when any link of the document starts or ends at this icon.
        ''' </summary>
        Public Function IsConnected() As Boolean
            If m_Doc Is Nothing OrElse m_Doc.ConnectionArray Is Nothing Then Return False
            For Each conn As Connections In m_Doc.ConnectionArray
                If conn.FromCRObject = m_Tag OrElse conn.ToCRObject = m_Tag Then Return True
            Next
            Return False
        End Function

        Public Sub MoveObjectRight(ByVal Amount As Integer)
            m_Left += Amount
            PositionControls()
        End Sub

        Public Sub MoveObjectDown(ByVal Amount As Integer)
            m_Top += Amount
            PositionControls()
        End Sub

        ''' <summary>
        ''' Shows or hides the selection frame; the alias text is highlighted with it.
        ''' </summary>
        Public Sub SetupCRObjectSelector(ByVal Selected As Boolean)
            m_IsSelected = Selected
            m_Selector.Visible = Selected
            If Selected Then
                m_TextLabel.BackColor = SystemColors.Highlight
                m_TextLabel.ForeColor = SystemColors.HighlightText
            Else
                m_TextLabel.BackColor = Color.Transparent
                m_TextLabel.ForeColor = SystemColors.ControlText
            End If
        End Sub

        ''' <summary>
        ''' Raises CRObjectDeleted once; the document removes the icon, its links and its controls.
        ''' </summary>
        Public Sub DeleteCRObject()
            If m_Deleted Then Exit Sub
            m_Deleted = True
            RaiseEvent CRObjectDeleted(Me)
        End Sub

        ''' <summary>
        ''' Deletes from the icon's own menu: the document disposes the icon's controls, so the
        ''' delete waits until the menu's handler has returned.
        ''' </summary>
        Private Sub DeleteLater()
            If m_Container IsNot Nothing AndAlso m_Container.IsHandleCreated Then
                m_Container.BeginInvoke(New MethodInvoker(AddressOf DeleteCRObject))
            Else
                DeleteCRObject()
            End If
        End Sub

        ''' <summary>
        ''' Fills in what a design saved by an older version lacks, after a load.
        ''' </summary>
        Public Sub ValidateForUpgrades()
            If m_FileStructure Is Nothing Then m_FileStructure = New CRFileStructure
            If m_FileStructureJoins Is Nothing Then m_FileStructureJoins = New CRFileStructureItems
            If m_Comments Is Nothing Then m_Comments = ""
            If m_FilterCode Is Nothing Then m_FilterCode = ""
            If m_Name Is Nothing OrElse m_Name.Trim = "" Then m_Name = m_Tag
            If m_Alias Is Nothing OrElse m_Alias.Trim = "" Then
                m_Alias = m_Tag
                m_TextLabel.Text = m_Alias
                PositionControls()
            End If
        End Sub

#End Region

#Region "Join file structures"

        ''' <summary>
        ''' The join layouts of this icon, one per reference link, keyed by the Tag of the join
        ''' (transformer) icon the link goes to.
        ''' </summary>
        Public Function GetJoinFileStructures() As CRFileStructureItems
            Return m_FileStructureJoins
        End Function

        ''' <summary>
        ''' The join layout under JoinKey, or Nothing.
        ''' </summary>
        Public Function GetJoinFileStructure(ByVal JoinKey As String) As CRFileStructure
            If m_FileStructureJoins Is Nothing Then Return Nothing
            Dim item As CRFileStructureItem = m_FileStructureJoins.ItemData(JoinKey)
            If item Is Nothing Then Return Nothing
            Return item.CRFs
        End Function

        ''' <summary>
        ''' Stores fs under JoinKey, replacing any layout already there.
        ''' </summary>
        Public Sub SetJoinFileStructure(ByVal JoinKey As String, ByVal fs As CRFileStructure)
            If m_FileStructureJoins Is Nothing Then m_FileStructureJoins = New CRFileStructureItems
            If Not m_FileStructureJoins.UpdateStructure(JoinKey, fs) Then
                m_FileStructureJoins.Add(fs, JoinKey)
            End If
            SetDocChanged()
        End Sub

        ''' <summary>
        ''' Starts a join layout under JoinKey as a copy of the column layout. An existing one is
        ''' kept, so a link that is made again does not lose its join code.
        ''' </summary>
        Public Sub CreateNewJoinFileStructure(ByVal JoinKey As String)
            If GetJoinFileStructure(JoinKey) IsNot Nothing Then Exit Sub
            Dim fs As CRFileStructure
            If m_FileStructure Is Nothing Then
                fs = New CRFileStructure
            Else
                fs = m_FileStructure.Clone()
            End If
            SetJoinFileStructure(JoinKey, fs)
        End Sub

        Public Sub RemoveJoinFileStructure(ByVal JoinKey As String)
            If m_FileStructureJoins Is Nothing Then Exit Sub
            m_FileStructureJoins.Remove(JoinKey)
            SetDocChanged()
        End Sub

        ''' <summary>
        ''' Rewrites OldValue to NewValue in the code of every join layout column (the document
        ''' passes "Alias." forms).
        ''' </summary>
        Public Sub UpdateAliasInJoinFileStructure(ByVal OldValue As String, ByVal NewValue As String)
            If m_FileStructureJoins Is Nothing Then Exit Sub
            For Each item As CRFileStructureItem In m_FileStructureJoins
                If item.CRFs Is Nothing Then Continue For
                For Each fs As FileStructure In item.CRFs
                    If fs IsNot Nothing AndAlso fs.Code IsNot Nothing AndAlso fs.Code.Trim <> "" Then
                        fs.Code = fs.Code.Replace(OldValue, NewValue)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Brings every join layout in line with the column layout after it changed: the columns
        ''' become those of the column layout, and a column that was there before keeps its join
        ''' code and expression flag.
        ''' </summary>
        Public Sub SyncronizeJoinFileStructures()
            If m_FileStructureJoins Is Nothing OrElse m_FileStructure Is Nothing Then Exit Sub
            For Each item As CRFileStructureItem In m_FileStructureJoins
                Dim newFs As CRFileStructure = m_FileStructure.Clone()
                If item.CRFs IsNot Nothing Then
                    For Each fs As FileStructure In newFs
                        Dim oldFs As FileStructure = item.CRFs.ItemData(fs.AliasColumnName)
                        If oldFs IsNot Nothing Then
                            fs.Code = oldFs.Code
                            fs.AsExpression = oldFs.AsExpression
                        End If
                    Next
                End If
                item.CRFs = newFs
            Next
        End Sub

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Copies the base state into xmlCRObjectIconObject; the derived classes call it last from
        ''' their own SyncronizeSerializedMembers.
        ''' </summary>
        Public Overridable Sub SyncronizeSerializedMembers()
            If xmlCRObjectIconObject Is Nothing Then xmlCRObjectIconObject = New xmlCRObjectIcon
            With xmlCRObjectIconObject
                .MouseDownX = m_MouseDownX
                .MouseDownY = m_MouseDownY
                .blnMoving = m_blnMoving
                .blnDrawing = m_blnDrawing
                .m_GridSize = m_GridSize
                .m_LargeIconSize = m_LargeIconSize
                .m_SmallIconSize = m_SmallIconSize
                .m_ViewIconSize = m_ViewIconSize
                .m_Top = m_Top
                .m_Left = m_Left
                .m_LineButtonStatus = m_LineButtonStatus
                .m_previousX = m_previousX
                .m_previousY = m_previousY
                .m_X1 = m_X1
                .m_X2 = m_X2
                .m_Y1 = m_Y1
                .m_Y2 = m_Y2
                .m_IOType = m_IOType
                .m_Tag = m_Tag
                .m_Alias = m_Alias
                .m_Name = m_Name
                .m_DataType = m_DataType
                .m_IsSelected = m_IsSelected
                .m_FilterCode = m_FilterCode
                .m_FileStructure = m_FileStructure
                .m_FileStructureJoins = m_FileStructureJoins
                .m_Comments = m_Comments

                .CRObjectIconImageIndex = m_ImageIndex
                .CRObjectIconWidth = m_IconLabel.Width
                .CRObjectIconHeight = m_IconLabel.Height
                .CRObjectIconX = m_IconLabel.Left
                .CRObjectIconY = m_IconLabel.Top
                .CRObjectTextText = m_TextLabel.Text
                .CRObjectTextHeight = m_TextLabel.Height
                .CRObjectTextWidth = m_TextLabel.Width
                .CRObjectTextX = m_TextLabel.Left
                .CRObjectTextY = m_TextLabel.Top
                .CRObjectEditTextText = m_EditText.Text
                .CRObjectEditTextHeight = m_EditText.Height
                .CRObjectEditTextWidth = m_EditText.Width
                .CRObjectEditTextX = m_EditText.Left
                .CRObjectEditTextY = m_EditText.Top
                .CRObjectSelectText = m_Selector.Text
                .CRObjectSelectHeight = m_Selector.Height
                .CRObjectSelectWidth = m_Selector.Width
                .CRObjectSelectX = m_Selector.Left
                .CRObjectSelectY = m_Selector.Top
                .CRObjectSelectVisible = m_IsSelected
            End With
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers after a load. A design that has no base state
        ''' keeps the defaults of New().
        ''' </summary>
        Public Overridable Sub InitializeSerializedMembers()
            If xmlCRObjectIconObject Is Nothing Then Exit Sub
            With xmlCRObjectIconObject
                ' The drag state is not taken back: a loaded icon is never in the middle of a drag.
                m_GridSize = .m_GridSize
                m_LargeIconSize = .m_LargeIconSize
                m_SmallIconSize = .m_SmallIconSize
                m_ViewIconSize = .m_ViewIconSize
                m_Top = .m_Top
                m_Left = .m_Left
                m_LineButtonStatus = .m_LineButtonStatus
                m_previousX = .m_previousX
                m_previousY = .m_previousY
                m_X1 = .m_X1
                m_X2 = .m_X2
                m_Y1 = .m_Y1
                m_Y2 = .m_Y2
                m_IOType = .m_IOType
                m_Tag = .m_Tag
                m_Alias = .m_Alias
                m_Name = .m_Name
                m_DataType = .m_DataType
                m_FilterCode = .m_FilterCode
                m_FileStructure = .m_FileStructure
                m_FileStructureJoins = .m_FileStructureJoins
                m_Comments = .m_Comments
                m_ImageIndex = .CRObjectIconImageIndex

                If .CRObjectIconWidth > 0 AndAlso .CRObjectIconHeight > 0 Then
                    m_IconLabel.Size = New Size(.CRObjectIconWidth, .CRObjectIconHeight)
                End If
                m_EditText.Text = .CRObjectEditTextText
                SetupCRObjectSelector(.m_IsSelected)
            End With
            m_TextLabel.Text = m_Alias
            PositionControls()
        End Sub

        ''' <summary>
        ''' Writes the base state for the binary form; the derived classes call it from
        ''' GetObjectData after SyncronizeSerializedMembers has run.
        ''' </summary>
        Public Sub Serialize(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            info.AddValue("xmlCRObjectIconObject", xmlCRObjectIconObject)
        End Sub

        ''' <summary>
        ''' Reads the base state written by Serialize. InitializeSerializedMembers copies it into
        ''' the icon.
        ''' </summary>
        Public Sub Deserialize(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                xmlCRObjectIconObject = CType(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
            Catch ex As Exception
                xmlCRObjectIconObject = Nothing
            End Try
        End Sub

#End Region

#Region "Drawing and layout"

        Private Function CurrentImageList() As ImageList
            If m_ViewIconSize = CRObjectIconSize.SmallIcons Then Return m_SmallIconImages
            Return m_LargeIconImages
        End Function

        ''' <summary>
        ''' Shows the picture from the image list of the current view size. Without images the
        ''' picture is an empty bordered square of 32 (large) or 16 (small) pixels.
        ''' </summary>
        Private Sub RefreshImage()
            If m_LargeIconImages IsNot Nothing Then m_LargeIconSize = m_LargeIconImages.ImageSize.Width
            If m_SmallIconImages IsNot Nothing Then m_SmallIconSize = m_SmallIconImages.ImageSize.Width
            Dim images As ImageList = CurrentImageList()
            If images IsNot Nothing AndAlso images.Images.Count > 0 Then
                Dim idx As Integer = m_ImageIndex
                If idx < 0 OrElse idx >= images.Images.Count Then idx = 0
                m_IconLabel.Image = images.Images(idx)
                m_IconLabel.BorderStyle = BorderStyle.None
                m_IconLabel.Size = images.ImageSize
            Else
                m_IconLabel.Image = Nothing
                m_IconLabel.BorderStyle = BorderStyle.FixedSingle
                If m_ViewIconSize = CRObjectIconSize.SmallIcons Then
                    m_IconLabel.Size = New Size(16, 16)
                Else
                    m_IconLabel.Size = New Size(32, 32)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Lays the four controls out around Left/Top: the frame behind the picture, the alias
        ''' centred under it and the edit box over the alias.
        ''' </summary>
        Private Sub PositionControls()
            If m_IconLabel Is Nothing Then Exit Sub
            Dim x As Integer = CInt(m_Left)
            Dim y As Integer = CInt(m_Top)
            Dim w As Integer = m_IconLabel.Width
            Dim h As Integer = m_IconLabel.Height

            m_IconLabel.Location = New Point(x, y)
            m_Selector.SetBounds(x - SelectorMargin, y - SelectorMargin, w + SelectorMargin * 2, h + SelectorMargin * 2)

            Dim textSize As Size = TextRenderer.MeasureText(If(m_TextLabel.Text = "", " ", m_TextLabel.Text), m_TextLabel.Font)
            Dim tw As Integer = textSize.Width + 4
            m_TextLabel.SetBounds(x + (w - tw) \ 2, y + h + SelectorMargin + TextGap, tw, textSize.Height + 2)

            Dim ew As Integer = Math.Max(tw + 20, 80)
            m_EditText.SetBounds(x + (w - ew) \ 2, m_TextLabel.Top, ew, m_EditText.Height)

            m_X1 = x
            m_Y1 = y
            m_X2 = x + w
            m_Y2 = y + h
            If m_IconLabel.Parent IsNot Nothing Then
                m_Selector.SendToBack()
                m_IconLabel.BringToFront()
                If m_EditText.Visible Then m_EditText.BringToFront()
            End If
        End Sub

        ''' <summary>
        ''' The nearest grid line, as AddCRObjectIcon snaps a dropped icon.
        ''' </summary>
        Private Function SnapToGrid(ByVal Value As Integer) As Integer
            If m_GridSize <= 0 Then Return Value
            Dim g As Integer = CInt(m_GridSize)
            Dim r As Integer = ((Value Mod g) + g) Mod g
            If r < g / 2 Then Return Value - r
            Return Value + (g - r)
        End Function

        Private Sub SetDocChanged()
            If m_Doc IsNot Nothing Then m_Doc.DocumentChanged = True
        End Sub

#End Region

#Region "Mouse and keyboard"

        ''' <summary>
        ''' Selects the icon (the document deselects the others) and starts a move, or, while the
        ''' line tool is on, a link.
        ''' </summary>
        Private Sub Part_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim part As Control = CType(sender, Control)
            SetupCRObjectSelector(True)
            RaiseEvent CRObjectMouseDown(Me)
            RaiseEvent CRObjectSelected()
            m_IconLabel.Focus()
            If e.Button <> MouseButtons.Left Then Exit Sub
            ' The grab point is kept relative to the picture so the icon does not jump.
            m_MouseDownX = part.Left + e.X - m_Left
            m_MouseDownY = part.Top + e.Y - m_Top
            m_previousX = m_Left
            m_previousY = m_Top
            m_blnDrawing = m_LineButtonStatus
            m_blnMoving = Not m_LineButtonStatus
        End Sub

        Private Sub Part_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
            If Not (m_blnMoving OrElse m_blnDrawing) OrElse e.Button <> MouseButtons.Left Then Exit Sub
            Dim part As Control = CType(sender, Control)
            Dim px As Integer = part.Left + e.X
            Dim py As Integer = part.Top + e.Y
            If m_blnMoving Then
                m_Left = px - m_MouseDownX
                m_Top = py - m_MouseDownY
                PositionControls()
                RaiseEvent RepaintObjects()
            ElseIf m_Container IsNot Nothing Then
                ' A dashed line follows the mouse from the middle of the picture.
                m_Container.Refresh()
                Using gr As Graphics = m_Container.CreateGraphics
                    Using pen As New Pen(Color.Gray)
                        pen.DashStyle = Drawing2D.DashStyle.Dash
                        gr.DrawLine(pen, m_IconLabel.Left + m_IconLabel.Width \ 2, m_IconLabel.Top + m_IconLabel.Height \ 2, px, py)
                    End Using
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Ends a move by snapping to the grid, or ends a link by asking the document to connect
        ''' this icon to the icon under the mouse.
        ''' </summary>
        Private Sub Part_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim part As Control = CType(sender, Control)
            If m_blnMoving Then
                m_blnMoving = False
                m_Left = SnapToGrid(CInt(m_Left))
                m_Top = SnapToGrid(CInt(m_Top))
                PositionControls()
                If m_Left <> m_previousX OrElse m_Top <> m_previousY Then SetDocChanged()
                RaiseEvent RepaintObjects()
            ElseIf m_blnDrawing Then
                m_blnDrawing = False
                ' Mono's MouseUp Y is wrong when released left of the control: read the pointer.
                Dim pt As Point = part.PointToClient(Control.MousePosition)
                Dim px As Integer = part.Left + pt.X
                Dim py As Integer = part.Top + pt.Y
                If m_Doc IsNot Nothing AndAlso Not m_IconLabel.Bounds.Contains(px, py) Then
                    m_Doc.CRObjectIconHitTest(m_Tag, px, py)
                End If
                If m_Container IsNot Nothing Then m_Container.Refresh()
                RaiseEvent RepaintObjects()
            End If
        End Sub

        Private Sub IconLabel_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            m_blnMoving = False
            m_blnDrawing = False
            RaiseEvent CRObjectDblClick(Me, e)
        End Sub

        Private Sub TextLabel_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            m_blnMoving = False
            BeginRename()
        End Sub

        ''' <summary>
        ''' Every key is passed on through CRObjectKeyDown first; unless a handler set Handled, F4
        ''' shows the properties and F2 renames a selected icon. Delete is the form's: it deletes the
        ''' selected icons.
        ''' </summary>
        Private Sub IconLabel_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            RaiseEvent CRObjectKeyDown(sender, e)
            If e.Handled Then Exit Sub
            Select Case e.KeyCode
                Case Keys.F4
                    RaiseEvent CRObjectF4()
                    e.Handled = True
                Case Keys.F2
                    If m_IsSelected Then BeginRename()
                    e.Handled = True
            End Select
        End Sub

#End Region

#Region "Rename"

        Private Sub BeginRename()
            If m_Container Is Nothing Then Exit Sub
            If m_Doc IsNot Nothing Then m_Doc.InRename = True
            m_EditText.Text = m_Alias
            m_EditText.Visible = True
            m_EditText.BringToFront()
            m_EditText.Focus()
            m_EditText.SelectAll()
        End Sub

        ''' <summary>
        ''' Hides the edit box and, when Commit is True, takes its text as the new alias if it is a
        ''' valid name no other icon of the document has.
        ''' </summary>
        Private Sub EndRename(ByVal Commit As Boolean)
            If Not m_EditText.Visible Then Exit Sub
            m_EditText.Visible = False
            If m_Doc IsNot Nothing Then m_Doc.InRename = False
            If Not Commit Then Exit Sub
            Dim NewAlias As String = m_EditText.Text.Trim
            If NewAlias = m_Alias Then Exit Sub
            If Not IsValidAlias(NewAlias) Then
                MsgBox("""" & NewAlias & """ is not a valid alias. An alias starts with a letter or an underscore and holds only letters, digits and underscores.", MsgBoxStyle.Information, "Rename")
                Exit Sub
            End If
            If m_Doc IsNot Nothing AndAlso m_Doc.CRObjectArray IsNot Nothing Then
                For Each other As CRObjectIcon In m_Doc.CRObjectArray
                    If other IsNot Me AndAlso String.Compare(other.Alias, NewAlias, True) = 0 Then
                        MsgBox("Another object already uses the alias """ & NewAlias & """.", MsgBoxStyle.Information, "Rename")
                        Exit Sub
                    End If
                Next
            End If
            [Alias] = NewAlias
            RaiseEvent RepaintObjects()
        End Sub

        Private Shared Function IsValidAlias(ByVal Value As String) As Boolean
            If Value = "" Then Return False
            If Not (Char.IsLetter(Value(0)) OrElse Value(0) = "_"c) Then Return False
            For Each c As Char In Value
                If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Return False
            Next
            Return True
        End Function

        Private Sub EditText_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Escape Then
                e.SuppressKeyPress = True
                EndRename(False)
                m_IconLabel.Focus()
            End If
        End Sub

        ''' <summary>
        ''' Enter is taken as its character: the designer form (KeyPreview) marks the Return key
        ''' handled, so the box's KeyDown never sees it.
        ''' </summary>
        Private Sub EditText_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            If e.KeyChar = ControlChars.Cr Then
                e.Handled = True
                EndRename(True)
                m_IconLabel.Focus()
            End If
        End Sub

        Private Sub EditText_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
            EndRename(True)
        End Sub

#End Region

#Region "Context menu"

        ''' <summary>
        ''' Convert To is offered only by the kinds that list their conversions
        ''' (GetCapableConversions).
        ''' </summary>
        Private Sub Menu_Opening(ByVal sender As Object, ByVal e As CancelEventArgs)
            m_ConvertMenuItem.Visible = Me.GetType().GetMethod("GetCapableConversions", Type.EmptyTypes) IsNot Nothing
        End Sub

        Private Sub PropertiesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent CRObjectF4()
        End Sub

        Private Sub RenameMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
            BeginRename()
        End Sub

        Private Sub ConvertMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent CRObjectConvertTo(Me)
        End Sub

        Private Sub DeleteMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
            DeleteLater()
        End Sub

#End Region

#Region "Drag type tables"

        ''' <summary>
        ''' The DataType for a drag type. MSSQL is MSSQLBulk and SQLBULK is SQLBULK (the compiler and
        ''' the column layout form read them so); a type not listed is PROV.
        ''' </summary>
        Private Shared Function DataTypeFromDragType(ByVal DragType As String) As DataTypes
            Select Case DragType
                Case "MSSQL" : Return DataTypes.MSSQLBulk
                Case "HASH" : Return DataTypes.Hash
                Case "ORCL" : Return DataTypes.OraBulk
                Case "XFORM" : Return DataTypes.Transfomer
                Case "EXEC" : Return DataTypes.PrePostJob
            End Select
            Dim dt As DataTypes
            If [Enum].TryParse(Of DataTypes)(DragType, True, dt) AndAlso [Enum].IsDefined(GetType(DataTypes), dt) Then
                Return dt
            End If
            Return DataTypes.PROV
        End Function

        ''' <summary>
        ''' The picture for a drag type (or a Tag, whose number is dropped): the image index of the
        ''' designer toolbox for that type, or of the nearest kind for the types the toolbox does not
        ''' show; 0 for any other type.
        ''' </summary>
        Private Shared Function ImageIndexFromDragType(ByVal DragType As String) As Integer
            Dim kind As String = If(DragType, "").TrimEnd("0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c).ToUpperInvariant
            Select Case kind
                Case "ODBC", "IDOC", "MYSQL", "BSDB", "SQLITE", "XTREME", "POSTGRESQL", "DB2DOTNET", "TDDN", _
                     "ABAP", "SAPBW", "SAPQUERY", "SAPTBL" : Return 1
                Case "OLEDB" : Return 2
                Case "TEXT" : Return 3
                Case "HASH", "MEMORYTABLE" : Return 4
                Case "XFORM" : Return 5
                Case "ORCL" : Return 6
                Case "MSSQL" : Return 7
                Case "EXEC", "RUNSQL", "DB2PROC", "NZSP", "TDSP", "NZBULKSA", "TDFLSA", "TDMLSA", "RETAILLINK" : Return 8
                Case "COMMENT" : Return 9
                Case "MAIL" : Return 10
                Case "BATCH" : Return 11
                Case "PROV" : Return 12
                Case "EDI" : Return 13
                Case "BEACON" : Return 14
                Case "FTP" : Return 15
                Case "EXCEL" : Return 16
                Case "ACCESS" : Return 17
                Case "SQLBULK", "XTREMEBULK", "POSTGRESQLBULK", "DB2BULK", "NZBULK", "TDFL", "TDML", "FASTCOPY" : Return 19
                Case "MAPDRIVE" : Return 20
                Case "BATCHJOB" : Return 21
                Case "PARAM" : Return 22
                Case "ODPNET" : Return 23
                Case "IF_LOGIC" : Return 25
                Case "ELSEIF_LOGIC" : Return 26
                Case "ELSE_LOGIC" : Return 27
                Case "ENDIF_LOGIC" : Return 28
                Case "FOLDERWATCH" : Return 29
                Case "LOOP_LOGIC" : Return 30
                Case "STOPNOW" : Return 31
                Case "WAITFORJOBS" : Return 32
                Case "STATUSRPT" : Return 33
                Case "DBSWITCH", "DBSWITCHER" : Return 34
                Case "PERFBOOK" : Return 35
            End Select
            Return 0
        End Function

#End Region

        ''' <summary>
        ''' The picture label: it can take the focus, so the icon gets F4 and F2.
        ''' </summary>
        Private Class IconLabel
            Inherits Label

            Public Sub New()
                SetStyle(ControlStyles.Selectable, True)
                TabStop = True
            End Sub

        End Class

    End Class

End Namespace
