' Edits the column mappings of one join object in a document. On load it walks the document's
' connections and builds a grid control for each object linked to the selected join key. Sources
' go in the input panel and targets in the output panel, and every grid is recorded in JoinArray.
' InitializeIntellisense must run after that, because it reads JoinArray to give each output
' grid's code window the input columns as completion triggers. While the form is open, users edit
' per-column code, filter code through image labels, join keys through a JoinTables dialog, and
' name-based auto-mapping. OK copies grid code back into the document's object layouts and filter
' code, while Cancel only sets Status to False and closes.
Imports CRFs.CRStructure
Imports LanraTor
Imports CRJoin.CRJoiner
Imports CRHash
Imports RTL
Namespace AldaZo
Public Class MappingForm
    ''' <summary>
    ''' The document passed to the constructor; its ConnectionArray and CRObjectArray drive which
    ''' grids are built, and its DocumentChanged flag is raised by edits here.
    ''' </summary>
    Private pxDoc As XDocument     'Master Document Class
    ''' <summary>
    ''' Key compared against each connection's ToCRObject and FromCRObject to decide direction, and
    ''' passed on to ExtractJoinFileStructure and the create-table wizard.
    ''' </summary>
    Private pCurJoin As String     'currently selected join key
    ''' <summary>
    ''' One JoinItem per grid built in InitializeMappings, inputs and outputs together and told
    ''' apart by Type; created in Load, so it is Nothing until the form loads.
    ''' </summary>
    Private JoinArray As Collection
    ''' <summary>
    ''' False on load and on Cancel, True only after OK; exposed through Status.
    ''' </summary>
    Private m_Status As Boolean
    ''' <summary>
    ''' Base directory with a guaranteed trailing backslash, set in Load; the help button builds the
    ''' help file path from it.
    ''' </summary>
    Private HelpPath As String
    ''' <summary>
    ''' Hidden owner form for the help viewer, created on the first help click and disposed when
    ''' this form closes.
    ''' </summary>
    Private m_HelpForm As Form
    ''' <summary>
    ''' Created in the constructor and recreated by ConfigureDotNetProjectResolver only if it is
    ''' Nothing; ConfigureSyntaxEditorForVB attaches it to the editor document.
    ''' </summary>
    Private dotNetProjectResolver As ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver
    Private language As ActiproSoftware.SyntaxEditor.Addons.VB.VBSyntaxLanguage

    Private m_ImportsString As String

    ''' <summary>
    ''' True only while the constructor runs; paint, move and mouse handlers exit early while it is
    ''' set, so events raised by InitializeComponent do nothing.
    ''' </summary>
    Private m_IsLoadingForm As Boolean


    ''' <summary>
    ''' Stores the document and join key only; the grids are built later in Load, once the designer
    ''' controls exist.
    ''' </summary>
    Public Sub New(ByRef xDocPtr As XDocument, ByVal sCurJoin As String)
        MyBase.New()
        Try
            ' Set before InitializeComponent so designer-triggered events are ignored; the Finally
            ' block clears it even if initialization throws.
            m_IsLoadingForm = True
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            pxDoc = xDocPtr
            pCurJoin = sCurJoin
            dotNetProjectResolver = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver
            language = New ActiproSoftware.SyntaxEditor.Addons.VB.VBSyntaxLanguage()
            m_ImportsString = ""
        Catch ex As Exception
            Throw ex
        Finally
            m_IsLoadingForm = False


        End Try

    End Sub


#Region "Join Initialization Functionality"

    ''' <summary>
    ''' Sets up help, sizes the form to the screen, then builds the grids and their completion
    ''' lists. Any exception is shown in a message box and the form stays open with whatever was
    ''' built so far.
    ''' </summary>
    Private Sub MappingForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'Size the form
        Try
            Dim nWidth As Integer
            Dim nHeight As Integer


            Me.Cursor = Cursors.WaitCursor
            m_Status = False

            HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
            ' A base directory without a trailing backslash gets one, so appending a file name
            ' yields a path inside that directory.
            If HelpPath(HelpPath.Length - 1) <> "\" Then HelpPath = HelpPath & "\"
            HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

            nWidth = Screen.PrimaryScreen.Bounds.Width
            nHeight = Screen.PrimaryScreen.Bounds.Height
            ' Worked example on a 1920x1080 screen: Width 1728, Height 972, Left (1920-1728)/2 =
            ' 96, Top (1080-972)/4 = 27, which places the form above true vertical centre.
            Me.Width = nWidth * 0.9
            Me.Height = nHeight * 0.9
            Me.Left = (nWidth - Me.Width) / 2
            Me.Top = (nHeight - Me.Height) / 4
            ' The input panel width comes from the form height, e.g. 972 * 0.35 = 340.2, stored as
            ' 340.
            pnlInputs.Width = Me.Height * 0.35


            ' A new collection on each load, so InitializeMappings starts from an empty list.
            JoinArray = New Collection

            ' Must come before InitializeIntellisense, which only sees joins already added to
            ' JoinArray.
            InitializeMappings()
            InitializeIntellisense()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            Me.Cursor = Cursors.Default
        End Try


    End Sub

    ''' <summary>
    ''' Releases the hidden help owner form if one was ever created.
    ''' </summary>
    Private Sub MappingForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not m_HelpForm Is Nothing Then m_HelpForm.Dispose()
        m_HelpForm = Nothing
    End Sub

    ''' <summary>
    ''' True only when the form was closed through OK.
    ''' </summary>
    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    ''' <summary>
    ''' Prepares the project resolver and its cache folder through ConfigureDotNetProjectResolver.
    ''' </summary>
    Public Sub InitializeIntellisenseForVB()
        Dim sPath As String
        Dim sEntryNamespace As String
        sPath = System.AppDomain.CurrentDomain.BaseDirectory
        If sPath(sPath.Length - 1) <> "\" Then sPath = sPath & "\"


        ConfigureDotNetProjectResolver()
        sEntryNamespace = "Code"


    End Sub

    ''' <summary>
    ''' Attaches the VB language and the project resolver to the editor document with error display
    ''' off, then reparses so the current text is highlighted under the new language.
    ''' </summary>
    Public Sub ConfigureSyntaxEditorForVB()
        Dim sPath As String

        sPath = System.AppDomain.CurrentDomain.BaseDirectory
        If sPath(sPath.Length - 1) <> "\" Then sPath = sPath & "\"

        language.ErrorDisplayEnabled = False
        editor.Document.Language = language
        editor.Document.Filename = sPath & "tCodeViewer.txt"
        editor.Document.LanguageData = dotNetProjectResolver

        editor.Document.Reparse()


    End Sub

    ''' <summary>
    ''' The cache folder lives under the base directory. If creating it fails, the exception is
    ''' swallowed and the resolver still receives the path.
    ''' </summary>
    Private Sub ConfigureDotNetProjectResolver()
        '-------------------------------------------------------------------
        ' Configures the .NET Project Resolver.  Intended to be called when
        ' a new variable is defined (i.e. a new global variable or a new 
        ' master column).
        '--------------------------------------------------------------------
        Dim cachePath As String
        Dim sPath As String
        cachePath = ""
        sPath = System.AppDomain.CurrentDomain.BaseDirectory
        If sPath(sPath.Length - 1) <> "\" Then sPath = sPath & "\"

        cachePath = sPath & "Cache\"

        If Not System.IO.Directory.Exists(cachePath) Then
            Try
                System.IO.Directory.CreateDirectory(cachePath)
            Catch
            End Try
        End If


        ' Create project resolved if it doesn't already exist
        If dotNetProjectResolver Is Nothing Then
            dotNetProjectResolver = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver
        End If

        ' Configure the resolver with the specified cache path
        dotNetProjectResolver.CachePath = cachePath


    End Sub

    ''' <summary>
    ''' Each connection touching pCurJoin adds a grid. When ToCRObject matches, the source object is
    ''' an input stacked in pnlInputs at the left padding. When FromCRObject matches, the target
    ''' object is an output stacked in pnlOutputs, indented by nLeftSplit to leave room for its
    ''' filter label. A connection with both ends equal to pCurJoin produces one grid of each kind.
    ''' </summary>
    Private Sub InitializeMappings()
        Dim connLine As Connections
        Dim CCr1 As CRFs.CRStructure.CRFileStructure 'File structure for F section datatype
        Dim CCr2 As CRFs.CRStructure.CRFileStructure 'File structure for H section datatype
        Dim MyJoin As CRJoin.CRJoiner.CRJoin
        Dim MyLabel As Label
        Dim nLeftPad As Integer
        Dim thisItem As JoinItem
        Dim rightTop As Integer
        Dim leftTop As Integer
        Dim nLeftSplit As Integer
        Dim CRObject As CRObjectIcon


        ' Padding between grids and panel edges, and the indent of output grids that holds the
        ' filter label.
        nLeftPad = 20
        nLeftSplit = 100

        rightTop = 0
        leftTop = 0


        For Each connLine In pxDoc.ConnectionArray
            If connLine.ToCRObject = pCurJoin Or connLine.FromCRObject = pCurJoin Then
                'Current Join is Output
                If connLine.ToCRObject = pCurJoin Then
                    CRObject = pxDoc.CRObjectArray.ItemData(connLine.FromCRObject)
                    CCr1 = ExtractFileStructure(CRObject)
                    ' Only a Reference connection gets a join structure from the source object,
                    ' keyed by the current join. Otherwise it is Nothing, and JoinIconClicked then
                    ' refuses to open the join dialog.
                    If connLine.IOType = cLine.cIOTypes.Reference Then
                        CCr2 = ExtractJoinFileStructure(CRObject, connLine.ToCRObject)
                    Else
                        CCr2 = Nothing
                    End If

                    MyJoin = New CRJoin.CRJoiner.CRJoin(pxDoc.ConnectionPointer, pxDoc.ServerWaitTime)
                    ' The header offset is added again before every grid and so doubles as
                    ' spacing. With lblInputs at Top 0 and Height 24 and a pad of 20, the first
                    ' grid sits at 44; after a 200-high grid, leftTop is 244 and the next grid
                    ' sits at 288.
                    leftTop = leftTop + (lblInputs.Top + lblInputs.Height + nLeftPad)
                    MyJoin.Left = nLeftPad
                    MyJoin.Top = leftTop
                    ' Fills the panel width minus the padding on both sides.
                    MyJoin.Width = pnlInputs.Width - (MyJoin.Left * 2)
                    MyJoin.HeaderText = CRObject.Name
                    MyJoin.AliasText = CRObject.Alias
                    MyJoin.HideCodeColumn = True
                    ' Expressions are allowed or not according to the object's data type; see
                    ' AllowExpression.
                    MyJoin.AllowExpression = AllowExpression(CRObject)
                    MyJoin.ClearButtonVisible = False

                    ' Primary inputs hide the join icon. InitializeIntellisense and btnAutoMapping
                    ' later use this HideJoin flag to tell primary inputs from joined ones.
                    If CRObject.IOType = CRObjectIcon.IOTypes.PrimaryInput Then
                        MyJoin.HideJoin = True
                    Else
                        MyJoin.HideJoin = False
                    End If


                    MyJoin.FileStructure = CCr1
                    MyJoin.JoinFileStructure = CCr2
                    ' Must follow the structure assignments, because the row count used for the
                    ' height below comes from the initialized grid.
                    MyJoin.InitializeClasses()

                    ' An empty layout gets a fixed 200 here (300 on the output side). Fewer than
                    ' 20 rows gets rows plus 4 extra rows plus the pad, e.g. 18-pixel rows and 5
                    ' rows give 90 + 72 + 20 = 182. Twenty or more rows are capped at 20 row
                    ' heights.
                    If CCr1.Count = 0 Then
                        MyJoin.Height = 200
                        leftTop = leftTop + MyJoin.Height
                    Else
                        If MyJoin.GridRowCount < 20 Then
                            MyJoin.Height = (MyJoin.GridRowHeight * MyJoin.GridRowCount) + (MyJoin.GridRowHeight * 4) + nLeftPad
                            leftTop = leftTop + MyJoin.Height
                        Else
                            MyJoin.Height = MyJoin.GridRowHeight * 20
                            leftTop = leftTop + MyJoin.Height
                        End If
                    End If

                    pnlInputs.Controls.Add(MyJoin)
                    ' Only input grids subscribe to the join icon; output grids hide it.
                    AddHandler MyJoin.JoinIconClick, AddressOf JoinIconClicked


                    ' Input items carry no filter code; only output items do.
                    thisItem = New JoinItem
                    thisItem.Join = MyJoin
                    thisItem.AliasText = CRObject.Alias
                    thisItem.Type = JoinItem.JoinTypes.Input
                    JoinArray.Add(thisItem)
                End If

                'Current Join is input
                If connLine.FromCRObject = pCurJoin Then
                    ' Output side: the connection's target object supplies the grid. No join
                    ' structure is set here.
                    CRObject = pxDoc.CRObjectArray.ItemData(connLine.ToCRObject)
                    CCr1 = ExtractFileStructure(CRObject)

                    MyJoin = New CRJoin.CRJoiner.CRJoin(pxDoc.ConnectionPointer, pxDoc.ServerWaitTime)

                    MyLabel = New Label
                    ' Same accumulation as leftTop, but measured from the Outputs header label.
                    rightTop = rightTop + (lblOutputs.Top + lblOutputs.Height + nLeftPad)
                    MyJoin.Left = nLeftSplit
                    MyJoin.Top = rightTop
                    ' Leaves the left indent plus padding on both sides, e.g. a panel 800 wide
                    ' gives 800 - (100 + 40) = 660.
                    MyJoin.Width = pnlOutputs.Width - (nLeftSplit + (nLeftPad * 2))
                    MyJoin.HeaderText = CRObject.Name
                    MyJoin.AliasText = CRObject.Alias
                    ' Output grids show the code column and a clear button, and never a join icon.
                    MyJoin.HideCodeColumn = False
                    MyJoin.HideJoin = True
                    MyJoin.ClearButtonVisible = True
                    MyJoin.FileStructure = CCr1
                    MyJoin.AllowExpression = AllowExpression(CRObject)
                    MyJoin.InitializeClasses()


                    If CCr1.Count = 0 Then
                        MyJoin.Height = 300
                        rightTop = rightTop + MyJoin.Height
                    Else
                        If MyJoin.GridRowCount < 20 Then
                            MyJoin.Height = (MyJoin.GridRowHeight * MyJoin.GridRowCount) + (MyJoin.GridRowHeight * 4) + nLeftPad
                            rightTop = rightTop + MyJoin.Height
                        Else
                            MyJoin.Height = MyJoin.GridRowHeight * 20
                            rightTop = rightTop + MyJoin.Height
                        End If
                    End If


                    ' The label shows only an image; index 0 is the normal state and index 1 the
                    ' pressed state set on MouseDown.
                    MyLabel.Height = MapperImages.ImageSize.Height
                    MyLabel.Width = MapperImages.ImageSize.Width
                    MyLabel.Text = ""
                    MyLabel.ImageList = MapperImages
                    MyLabel.ImageIndex = 0

                    MyLabel.Left = 0 'label will always reside off side left edge of the join
                    ' Placed 40 pixels below the grid's top, in the indent left of the grid.
                    MyLabel.Top = MyJoin.Top + (nLeftPad * 2)
                    ' The Tag holds the object name, which is also the grid's HeaderText; the
                    ' filter handlers match a label to its grid through this value.
                    MyLabel.Tag = CRObject.Name
                    pnlOutputs.Controls.Add(MyJoin)
                    pnlOutputs.Controls.Add(MyLabel)

                    ' Output grids feed the preview editor, report data changes and relay code
                    ' store clicks; the label handlers manage filter code.
                    AddHandler MyJoin.GridCellSelected, AddressOf AfterGridCellActivate
                    AddHandler MyJoin.JoinDataChanged, AddressOf JoinDataChanged
                    AddHandler MyLabel.Click, AddressOf OnFilterClick
                    AddHandler MyLabel.MouseDown, AddressOf OnFilterMouseDown
                    AddHandler MyLabel.MouseUp, AddressOf OnFilterMouseUp
                    AddHandler MyLabel.MouseEnter, AddressOf OnFilterMouseEnter
                    AddHandler MyLabel.MouseLeave, AddressOf OnFilterMouseLeave
                    AddHandler MyJoin.CodeStoreClick, AddressOf CodeStore_Click
                    thisItem = New JoinItem
                    thisItem.Join = MyJoin
                    ' Filter code is copied from the object, edited through the label and written
                    ' back to the object only in btnOK_Click.
                    thisItem.FilterCode = CRObject.FilterCode
                    thisItem.AliasText = CRObject.Alias
                    thisItem.Type = JoinItem.JoinTypes.Output
                    JoinArray.Add(thisItem)

                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Marks the document changed as soon as a grid reports an edit, whether or not the form later
    ''' closes with OK.
    ''' </summary>
    Private Sub JoinDataChanged(ByVal sender As Object)
        pxDoc.DocumentChanged = True
    End Sub
    ''' <summary>
    ''' Relays code store clicks from output grids and from JoinTables dialogs to whoever hosts this
    ''' form.
    ''' </summary>
    Public Event CodeStoreClick()
    Private Sub CodeStore_Click()

        RaiseEvent CodeStoreClick()
    End Sub


    ''' <summary>
    ''' The first pass gives every input whose structure has columns a list of trigger items (column
    ''' alias plus type index) and collects it in inputList. Inputs with no columns never appear in
    ''' completion. The second pass gives each output's code window the document globals, a trigger
    ''' per collected input and a column list, then configures its editor. An error on one output is
    ''' shown and the next output continues, while errors outside that loop are swallowed.
    ''' </summary>
    Private Sub InitializeIntellisense()
        Dim iJoin As CRJoin.CRJoiner.JoinItem
        Dim thisItem As CRJoin.CRJoiner.JoinItem
        Dim AList As ArrayList
        Dim A1 As ArrayList
        Dim CCr As CRFs.CRStructure.FileStructure
        Dim inputList As New ArrayList


        Try

            For Each iJoin In JoinArray
                If iJoin.Type = JoinItem.JoinTypes.Input Then


                    If Not IsNothing(iJoin.Join.FileStructure) Then
                        If DirectCast(iJoin.Join.FileStructure, CRFileStructure).Count > 0 Then

                            'this input join has a columns specifed
                            AList = New ArrayList


                            For Each CCr In DirectCast(iJoin.Join.FileStructure, CRFileStructure)

                                ' Each completion entry pairs the column's alias with the index
                                ' from its MapDataTypeToIndex.
                                AList.Add(New VISEditor.ValteTia.PopUpTypesList.TriggerListItem(CCr.AliasColumnName, CCr.MapDataTypeToIndex))
                            Next

                            ' The Found entry is added only for inputs showing a join icon, the
                            ' same condition used for the Found column in the second pass.
                            If iJoin.Join.HideJoin = False Then
                                AList.Add(New VISEditor.ValteTia.PopUpTypesList.TriggerListItem("Found", 3))
                            End If


                            iJoin.IntellisenseList = AList
                            inputList.Add(iJoin)
                        End If
                    End If
                End If
            Next

            For Each iJoin In JoinArray
                If iJoin.Type = JoinItem.JoinTypes.Output Then
                  Try
                    ' The globals are assigned before the code window's intellisense is
                    ' initialized, and every trigger is added before ConfigureSyntaxEditorForVB
                    ' runs for this output.
                    iJoin.Join.CodeWindow.GlobalVariables = pxDoc.GlobalVarCode
                    iJoin.Join.CodeWindow.InitializeIntellisenseForVB()

                    For Each thisItem In inputList


                        ' A new list for every input, so one input's columns never end up under
                        ' another input's alias.
                        A1 = New ArrayList

                        iJoin.Join.AddTrigger(thisItem.Join.HeaderText, thisItem.Join.AliasText, thisItem.IntellisenseList)

                        'construct array list containing only columns
                        For Each CCr In DirectCast(thisItem.Join.FileStructure, CRFileStructure)
                            A1.Add(CCr)
                        Next

                        'add special "found" pseudo column 
                        If thisItem.Join.HideJoin = False Then
                            ' A standalone column object added only to this completion list; the
                            ' input's own file structure is not modified.
                            CCr = New CRFs.CRStructure.FileStructure
                            CCr.AliasColumnName = "Found"
                            CCr.ActualColumnName = "Found"
                            CCr.Datatype = "Boolean"
                            A1.Add(CCr)
                        End If

                        iJoin.Join.AddIntellisenseTriggers(thisItem.AliasText, A1)
                    Next

                    iJoin.Join.CodeWindow.ConfigureSyntaxEditorForVB()
                  Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
                  End Try
                End If
            Next
        Catch ex As Exception

        Finally

        End Try


    End Sub

    ''' <summary>
    ''' Shows the activated cell's value in the form's editor; when the value is Nothing, the editor
    ''' keeps its previous text.
    ''' </summary>
    Private Sub AfterGridCellActivate(ByVal sender As Object)
        Dim strNew As String
        With DirectCast(sender, CRJoin.CRJoiner.CRJoin)
            strNew = .ActiveCellValue

        End With

        If Not IsNothing(strNew) Then
            editor.Text = strNew
            editor.Document.Reparse()
        End If
    End Sub


#End Region

#Region "Filter Label Conde"
    ''' <summary>
    ''' Finds the output grid whose HeaderText equals the label Tag and opens its code window as the
    ''' body of a Boolean AllowPassThrough function. The window is prefilled with the stored filter,
    ''' or with "Return True" (also stored) when the filter is Nothing or blank. On a confirmed
    ''' dialog the document is marked changed and the text is saved, with blank text saved as
    ''' "Return True".
    ''' </summary>
    Private Sub OnFilterClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim thisJoin As JoinItem

        ' Restores the unpressed image before the modal dialog opens.
        DirectCast(sender, Label).ImageIndex = 0
        For Each thisJoin In JoinArray
            If thisJoin.Join.HeaderText = DirectCast(sender, Label).Tag Then
                'Matched Output Join
                thisJoin.Join.CodeWindow.HeaderText = "Public Function AllowPassThrough() As Boolean"
                thisJoin.Join.CodeWindow.FooterText = "End Function"
                thisJoin.Join.CodeWindow.HeaderHelp = "Code Window"
                thisJoin.Join.CodeWindow.ShowExpression = False
                thisJoin.Join.CodeWindow.DescriptiveHelp = "Enter the code to filter your data as it passes through the Join Phase. Must return Boolean True or False"
                If Not IsNothing(thisJoin.FilterCode) Then
                    If thisJoin.FilterCode.Trim = "" Then
                        thisJoin.Join.CodeWindow.CodeText = "Return True"
                        thisJoin.FilterCode = "Return True"
                    Else
                        thisJoin.Join.CodeWindow.CodeText = thisJoin.FilterCode
                    End If
                Else
                    thisJoin.Join.CodeWindow.CodeText = "Return True"
                    thisJoin.FilterCode = "Return True"
                End If

                thisJoin.Join.CodeWindow.ShowDialog()
                ' A cancelled dialog leaves the loop; any "Return True" default stored above is
                ' kept.
                If thisJoin.Join.CodeWindow.Status = False Then Exit For

                pxDoc.DocumentChanged = True
                If Not IsNothing(thisJoin.Join.CodeWindow.CodeText) Then
                    If thisJoin.Join.CodeWindow.CodeText.Trim = "" Then
                        thisJoin.FilterCode = "Return True"
                    Else
                        thisJoin.FilterCode = thisJoin.Join.CodeWindow.CodeText
                    End If
                Else
                    thisJoin.FilterCode = "Return True"
                End If


                ' Only the first grid with a matching header is edited.
                Exit Sub 'done clicking on the label
            End If
        Next


    End Sub

    Private Sub OnFilterMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If m_IsLoadingForm Then Exit Sub
        ' Shows the pressed image while the mouse button is down.
        DirectCast(sender, Label).ImageIndex = 1
    End Sub

    Private Sub OnFilterMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If m_IsLoadingForm Then Exit Sub
        DirectCast(sender, Label).ImageIndex = 0
    End Sub

    Private Sub OnFilterMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_IsLoadingForm Then Exit Sub
        ' Leaving the label clears the preview shown on MouseEnter.
        editor.Text = ""
        editor.Document.Reparse()
    End Sub

    ''' <summary>
    ''' Previews the matching output's filter code in the editor. A Nothing or blank filter is shown
    ''' and stored as "Return True", so hovering alone can change FilterCode.
    ''' </summary>
    Private Sub OnFilterMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim thisJoin As JoinItem
        If m_IsLoadingForm Then Exit Sub
        DirectCast(sender, Label).ImageIndex = 0
        For Each thisJoin In JoinArray
            If thisJoin.Join.HeaderText = DirectCast(sender, Label).Tag Then
                'Matched Output Join
                If Not IsNothing(thisJoin.FilterCode) Then
                    If thisJoin.FilterCode.Trim = "" Then
                        editor.Text = "Return True"
                        editor.Document.Reparse()
                        thisJoin.FilterCode = "Return True"

                    Else
                        editor.Text = thisJoin.FilterCode
                        editor.Document.Reparse()
                    End If

                Else
                    editor.Text = "Return True"
                    editor.Document.Reparse()
                    thisJoin.FilterCode = "Return True"
                End If

                Exit Sub 'done hovering over the label
            End If
        Next


    End Sub
#End Region

#Region "Join Icon Code"
    ''' <summary>
    ''' Opens the join dialog for an input grid only when its join structure exists and marks at
    ''' least one column as key. Before opening, the grid's current code is copied into its file
    ''' structure so the dialog works from current data. The dialog gets the grid, every JoinArray
    ''' item and the document connection, and a True Status marks the document changed.
    ''' </summary>
    Private Sub JoinIconClicked(ByVal sender As Object)
        Dim cCr As FileStructure
        Dim Kf As Boolean
        If m_IsLoadingForm Then Exit Sub

        Dim CJn As CRJoin.CRJoiner.CRJoin = DirectCast(sender, CRJoin.CRJoiner.CRJoin)
        If CJn.JoinFileStructure Is Nothing Then
            MsgBox("The Column layout is empty or does not contain any specified keys", , "Error")
            Exit Sub
        End If

        Kf = False
        ' Scans every column with no early exit; any single key column is enough.
        For Each cCr In CJn.JoinFileStructure
            If cCr.IsKey = True Then
                Kf = True
            End If
        Next
        If Kf = False Then
            MsgBox("The Column layout is empty or does not contain any specified keys", , "Error")
            Exit Sub
        End If

        If Not IsNothing(CJn) Then
            SyncJoinDataWithFileStructure(CJn)
            Dim J As JoinTables = New JoinTables(CJn, JoinArray, pxDoc.ConnectionPointer, pxDoc.ServerWaitTime)
            ' Code store clicks inside the dialog reach the same relay as clicks on output grids.
            AddHandler J.CodeStoreClick, AddressOf CodeStore_Click
            J.ShowDialog()
            If J.Status = True Then
                pxDoc.DocumentChanged = True
            End If

        End If
    End Sub


    ''' <summary>
    ''' Each DataTable row names its column as "alias.column". The key is built from the trimmed
    ''' grid alias and the trimmed column alias, so alias "src " and column " Id" give "src.Id".
    ''' Every matching column receives the row's CODE and EXPRESSION values, and rows matching no
    ''' column change nothing.
    ''' </summary>
    Private Sub SyncJoinDataWithFileStructure(ByVal Ji As CRJoin.CRJoiner.CRJoin)
        Dim dr As System.Data.DataRow
        Dim Code As String
        Dim Column As String
        Dim Expression As Boolean
        Dim cCr As CRFs.CRStructure.FileStructure
        Dim jonKey As String

        'Synchonizes the join data with the file structure
        For Each dr In Ji.DataTable.Rows
            Column = dr("COLUMN")
            Code = dr("CODE")
            Expression = dr("EXPRESSION")

            'Get corresponding FileStructure cCr object for this code block
            For Each cCr In Ji.FileStructure
                jonKey = Ji.AliasText.Trim & "." & cCr.AliasColumnName.Trim

                If Column = jonKey Then
                    cCr.Code = Code
                    cCr.AsExpression = Expression
                End If
            Next
        Next

    End Sub


#End Region

#Region " Extraction functions "

    ''' <summary>
    ''' Database-style types return True. Text, PARAM, Hash, MEMORYTABLE and OraBulk return False,
    ''' as do any type not listed and an argument that is not a CRObjectIcon, whose failed cast is
    ''' caught.
    ''' </summary>
    Private Function AllowExpression(ByVal obj As Object) As Boolean
        '-----------------------------------------------------------------
        'Checks CR object against datatype object to determine whether
        'CRObject has Everything pseudo column and therefore allows 
        'expressions
        '------------------------------------------------------------------

        Try
            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.Text Then Return False
            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.PARAM Then Return False
            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.Hash Then Return False
            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.MEMORYTABLE Then Return False
            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.ODBC Then Return True
            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.OLEDB Then Return True
            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.PROV Then Return True
            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.MSSQLBulk Then Return True
            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.ODPNET Then Return True

            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.DBSWITCH Then Return True
            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.DBSWITCHER Then Return True
            If DirectCast(obj, CRObjectIcon).DataType = CRObjectIcon.DataTypes.OraBulk Then Return False
        Catch ex As Exception

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Returns the object's ColumnLayout, or Nothing when the argument cannot be cast to
    ''' CRObjectIcon or the lookup throws.
    ''' </summary>
    Private Function ExtractFileStructure(ByVal obj As Object) As CRFs.CRStructure.CRFileStructure
        '---------------------------------------------------
        'Given a CRObject, extract its column layout
        '--------------------------------------------------
        Dim CCr As CRFs.CRStructure.CRFileStructure
        Dim CRObject As CRObjectIcon


        Try
            CRObject = DirectCast(obj, CRObjectIcon)
            CCr = CRObject.ColumnLayout
        Catch ex As Exception

            CCr = Nothing
        End Try

        Return CCr

    End Function


    ''' <summary>
    ''' Same pattern as ExtractFileStructure but asks the object for its join structure under the
    ''' given key; any exception yields Nothing.
    ''' </summary>
    Private Function ExtractJoinFileStructure(ByVal obj As Object, _
        ByVal JoinKey As String) As CRFs.CRStructure.CRFileStructure
        '---------------------------------------------------
        'Given a CRObject, extract the join file structure
        '--------------------------------------------------
        Dim CCr As CRFs.CRStructure.CRFileStructure
        Dim CRObject As CRObjectIcon


        Try
            CRObject = DirectCast(obj, CRObjectIcon)
            CCr = CRObject.GetJoinFileStructure(JoinKey)
        Catch ex As Exception

            CCr = Nothing
        End Try

        Return CCr

    End Function


#End Region

#Region "Code Functionality"
    Private Sub SaveCodeBlocks()

    End Sub
#End Region

#Region "Form UI Functionality"
    ''' <summary>
    ''' Reads and writes the form's title bar text.
    ''' </summary>
    Public Property Caption() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Draws a vertical silver-to-white gradient with a sunken border and a bold "Input" caption at
    ''' 5,5. The font and brushes are created and disposed on every paint.
    ''' </summary>
    Private Sub lblInputs_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblInputs.Paint
        If m_IsLoadingForm Then Exit Sub

        'Paints gradient on "Inputs" panel using gradient of two colors
        Dim g As Graphics = e.Graphics
        Dim myFont As Font
        Dim rect As Rectangle
        Dim linBrush As Drawing2D.LinearGradientBrush
        Dim fontBrush As Brush

        rect = New Rectangle(0, 0, lblInputs.Width, lblInputs.Height)
        myFont = New Font(lblInputs.Font, FontStyle.Bold)
        fontBrush = New SolidBrush(Color.Black)
        linBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, Color.Silver, Color.White, Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(linBrush, rect)
        ControlPaint.DrawBorder3D(g, rect, Border3DStyle.Sunken)
        g.DrawString("Input", myFont, fontBrush, 5, 5)

        'Dispose of items so that they can be ready to garbage collected
        myFont.Dispose()
        myFont = Nothing
        fontBrush.Dispose()
        fontBrush = Nothing
        linBrush.Dispose()
        linBrush = Nothing
        rect = Nothing

    End Sub

    ''' <summary>
    ''' Same drawing as the Inputs header, captioned "Output".
    ''' </summary>
    Private Sub lblOutputs_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblOutputs.Paint
        If m_IsLoadingForm Then Exit Sub

        'Paints gradient on "Outputs" using gradient of two colors
        Dim g As Graphics = e.Graphics
        Dim myFont As Font
        Dim rect As Rectangle
        Dim linBrush As Drawing2D.LinearGradientBrush
        Dim fontBrush As Brush

        rect = New Rectangle(0, 0, lblOutputs.Width, lblOutputs.Height)
        myFont = New Font(lblOutputs.Font, FontStyle.Bold)
        fontBrush = New SolidBrush(Color.Black)
        linBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, Color.Silver, Color.White, Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(linBrush, rect)
        ControlPaint.DrawBorder3D(g, rect, Border3DStyle.Sunken)
        g.DrawString("Output", myFont, fontBrush, 5, 5)

        'Dispose of items so that they can be ready to garbage collected
        myFont.Dispose()
        myFont = Nothing
        fontBrush.Dispose()
        fontBrush = Nothing
        linBrush.Dispose()
        linBrush = Nothing
        rect = Nothing

    End Sub

    ''' <summary>
    ''' Draws a horizontal silver-to-white gradient with a raised border and no caption.
    ''' </summary>
    Private Sub Splitter1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Splitter1.Paint
        If m_IsLoadingForm Then Exit Sub

        'Paints gradient on the splitter using gradient of two colors
        Dim g As Graphics = e.Graphics
        Dim myFont As Font
        Dim rect As Rectangle
        Dim linBrush As Drawing2D.LinearGradientBrush
        Dim fontBrush As Brush

        rect = New Rectangle(0, 0, Splitter1.Width, Splitter1.Height)
        myFont = New Font(Splitter1.Font, FontStyle.Bold)
        fontBrush = New SolidBrush(Color.Black)
        linBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, Color.Silver, Color.White, Drawing2D.LinearGradientMode.Horizontal)
        g.FillRectangle(linBrush, rect)
        ControlPaint.DrawBorder3D(g, rect, Border3DStyle.Raised)

        'Dispose of items so that they can be ready to garbage collected
        myFont.Dispose()
        myFont = Nothing
        fontBrush.Dispose()
        fontBrush = Nothing
        linBrush.Dispose()
        linBrush = Nothing
        rect = Nothing

    End Sub

    ''' <summary>
    ''' Moving the splitter repaints both panels and the second splitter so their gradients are
    ''' redrawn at the new sizes.
    ''' </summary>
    Private Sub Splitter1_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter1.Move

        If m_IsLoadingForm Then Exit Sub
        pnlInputs.Invalidate()
        pnlOutputs.Invalidate()
        Splitter2.Invalidate()
    End Sub

    ''' <summary>
    ''' Same drawing as Splitter1_Paint, applied to Splitter2.
    ''' </summary>
    Private Sub Splitter2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If m_IsLoadingForm Then Exit Sub

        'Paints gradient on the splitter using gradient of two colors
        Dim g As Graphics = e.Graphics
        Dim myFont As Font
        Dim rect As Rectangle
        Dim linBrush As Drawing2D.LinearGradientBrush
        Dim fontBrush As Brush

        rect = New Rectangle(0, 0, Splitter2.Width, Splitter2.Height)
        myFont = New Font(Splitter2.Font, FontStyle.Bold)
        fontBrush = New SolidBrush(Color.Black)
        linBrush = New System.Drawing.Drawing2D.LinearGradientBrush(rect, Color.Silver, Color.White, Drawing2D.LinearGradientMode.Horizontal)
        g.FillRectangle(linBrush, rect)
        ControlPaint.DrawBorder3D(g, rect, Border3DStyle.Raised)

        'Dispose of items so that they can be ready to garbage collected
        myFont.Dispose()
        myFont = Nothing
        fontBrush.Dispose()
        fontBrush = Nothing
        linBrush.Dispose()
        linBrush = Nothing
        rect = Nothing

    End Sub

    ''' <summary>
    ''' Repaints the output panel after Splitter2 moves, unless the form is still loading.
    ''' </summary>
    Private Sub Splitter2_Move(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_IsLoadingForm Then Exit Sub
        pnlOutputs.Invalidate()

    End Sub

    ''' <summary>
    ''' Sets Status to True, marks the document changed, and first copies every grid's DataTable
    ''' into its file structure. For each connection touching the current join, it then resolves the
    ''' far object and finds the JoinArray items with the same alias. It copies their code into the
    ''' object's ColumnLayout and, for output objects, copies the filter code back. The form then
    ''' closes.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Apply all changes
        Dim CRObject As CRObjectIcon = Nothing
        Dim thislObject As ObjectDirection
        Dim thisJoin As JoinItem
        Dim connLine As Connections

        m_Status = True
        pxDoc.DocumentChanged = True

        'Sync columns with file structure
        For Each thisJoin In JoinArray
            SyncJoinDataWithFileStructure(thisJoin.Join)
        Next

        For Each connLine In pxDoc.ConnectionArray
            If connLine.ToCRObject = pCurJoin Or connLine.FromCRObject = pCurJoin Then
                ' For a connection whose two ends both equal the current join, the second
                ' assignment wins, so the direction becomes Output.
                If connLine.ToCRObject = pCurJoin Then
                    CRObject = pxDoc.CRObjectArray.ItemData(connLine.FromCRObject)
                    thislObject = ObjectDirection.Input
                End If
                If connLine.FromCRObject = pCurJoin Then

                    CRObject = pxDoc.CRObjectArray.ItemData(connLine.ToCRObject)
                    thislObject = ObjectDirection.Output
                End If
                For Each thisJoin In JoinArray
                    ' Items are matched by alias, so every item sharing the object's alias is
                    ' copied into that object.
                    If thisJoin.AliasText = CRObject.Alias Then
                        SyncFileStructures(thisJoin.Join.FileStructure, CRObject.ColumnLayout)

                        'SET FILTER CODE
                        If thislObject = ObjectDirection.Output Then
                            CRObject.FilterCode = thisJoin.FilterCode

                        End If

                    End If
                Next

            End If
        Next
        Me.Close()
    End Sub

    ''' <summary>
    ''' Matches columns by AliasColumnName in a nested loop and copies only Code and AsExpression
    ''' into the target's existing columns. Columns present on only one side are left alone, and a
    ''' repeated name in the target is updated in every copy.
    ''' </summary>
    Private Sub SyncFileStructures(ByVal FromFs As CRFs.CRStructure.CRFileStructure, ByRef ToFs As CRFs.CRStructure.CRFileStructure)
        Dim fsNew As CRFs.CRStructure.FileStructure
        Dim fsOld As CRFs.CRStructure.FileStructure

        'This function syncs the fromFs to the toFs parameters
        For Each fsNew In FromFs
            For Each fsOld In ToFs
                If fsNew.AliasColumnName = fsOld.AliasColumnName Then
                    fsOld.Code = fsNew.Code
                    fsOld.AsExpression = fsNew.AsExpression
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Records in btnOK_Click whether the object being synced is a source or a target of the
    ''' current join; only targets receive filter code.
    ''' </summary>
    Private Enum ObjectDirection
        Input
        Output
    End Enum
    ''' <summary>
    ''' Closes with Status False; document changes already flagged by grid edits stay flagged.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub


    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        'When the user clicks this help button, ShowHelp will be called.  So why am I also creating 
        'and showing a form that I don't want the user to ever see?  Well if I don't, I have to click on 
        'the help button twice to make it work.  Something to do with the call to help.dll in an objects 
        'focus event.  The first click just gives the object the focus and doesn't seem to route to my handler.  
        'At least that's the theory.  I could go in and change all the object focus events to events called 
        'when the object is clicked on, but I would end up with a lot of unhappy users who, having forgotten 
        'or not realized that the help button is all they need to click on, click on the help button and then 
        'get an edit window to the object and the focus of the main VIS window jumps to that object.  So 
        'instead of changing all that code, I've hidden what I think is the problem.

        'UPDATE.  When user is tabbing through object edit windows and hits F1, some object loses the 
        'focus, and no edit window is displayed.  I see no reason why the object shouldn't recieve the focus and 
        'call it's help function.  The side effect of creating this form is now the edit window actually has 
        'the focus when Help is called so it now knows what help key to send to the help file.

        Try
            ' The owner form is created once and reused. CreateControl gives it a handle without
            ' showing it, and the Mapping.htm topic of the help file under HelpPath is opened. Any
            ' error is ignored.
            If m_HelpForm Is Nothing Then m_HelpForm = New Form
            m_HelpForm.CreateControl()
            m_HelpForm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            Help.ShowHelp(m_HelpForm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Mapping.htm")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the wizard for this document and join key. When it finishes with an update, the first
    ''' grid whose alias equals the wizard's selected object reloads that object's column layout and
    ''' reinitializes. Only the grid is refreshed here; the sizes and completion lists set at load
    ''' are left as they were.
    ''' </summary>
    Private Sub btnCreateTableWizard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreateTableWizard.Click
        Dim wiz As CreateTableWizard
        Dim myJoin As JoinItem


        Try
            wiz = New CreateTableWizard(pxDoc, pCurJoin)
            wiz.ShowDialog()
            If wiz.Status = CreateTableWizard.StatusTypes.FinishedUpdate Then
                For Each myJoin In JoinArray
                    If myJoin.Join.AliasText = wiz.SelectedObject.Alias Then
                        myJoin.Join.FileStructure = ExtractFileStructure(wiz.SelectedObject)
                        myJoin.Join.InitializeClasses()
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            wiz = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Asks whether existing code may be overwritten, then offers every input column to every
    ''' output grid as "Return alias.column", e.g. column Id of input alias "Cust " gives "Return
    ''' Cust.Id". Joined inputs (HideJoin False) go first and primary inputs second, so for a column
    ''' name present in both, the primary input's call comes last.
    ''' </summary>
    Private Sub btnAutoMapping_Click(ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles btnAutoMapping.Click

        Dim fs As CRFs.CRStructure.FileStructure
        Dim tfs As CRFs.CRStructure.CRFileStructure
        Dim myOutputJoin As CRJoin.CRJoiner.JoinItem
        Dim ms As String
        Dim myInputJoin As CRJoin.CRJoiner.JoinItem
        Dim ret As MsgBoxResult
        Dim overWrite As Boolean

        'Are we overwriting existing code?
        ret = MsgBox("If a mapping or code already exists in the output columns, do you want to overwrite it?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Overwrite existing code?")
        If ret = MsgBoxResult.Yes Then
            overWrite = True
        Else
            overWrite = False
        End If

        ' Fixed to "Name", so only the name-matching branch below runs.
        ms = "Name"
        Try
            If ms = "Name" Then
                'Loop through each input filestructure
                For Each myOutputJoin In JoinArray
                    If myOutputJoin.Type = JoinItem.JoinTypes.Input Then
                        If myOutputJoin.Join.HideJoin = False Then

                            tfs = DirectCast(myOutputJoin.Join.FileStructure, CRFs.CRStructure.CRFileStructure)
                            For Each fs In tfs
                                'Go find any matches in the output file structures
                                For Each myInputJoin In JoinArray
                                    If myInputJoin.Type = JoinItem.JoinTypes.Output Then
                                        myInputJoin.Join.UpdateCodeForMatchedColumnName(fs.AliasColumnName, "Return " & myOutputJoin.AliasText.Trim & "." & fs.AliasColumnName, overWrite)
                                    End If
                                Next
                            Next

                        End If
                    End If
                Next
                'Now handle the primary inputs
                For Each myOutputJoin In JoinArray
                    If myOutputJoin.Type = JoinItem.JoinTypes.Input Then
                        If myOutputJoin.Join.HideJoin = True Then

                            tfs = DirectCast(myOutputJoin.Join.FileStructure, CRFs.CRStructure.CRFileStructure)
                            For Each fs In tfs
                                'Go find any matches in the output file structures
                                For Each myInputJoin In JoinArray
                                    If myInputJoin.Type = JoinItem.JoinTypes.Output Then
                                        myInputJoin.Join.UpdateCodeForMatchedColumnName(fs.AliasColumnName, "Return " & myOutputJoin.AliasText.Trim & "." & fs.AliasColumnName, overWrite)
                                    End If
                                Next
                            Next

                        End If
                    End If
                Next

                'now give output joins time to refresh since there may have been collection modifications while
                'they weren't active
                For Each myInputJoin In JoinArray
                    If myInputJoin.Type = JoinItem.JoinTypes.Output Then
                        ' Each output grid is refreshed once after both passes rather than after
                        ' every update.
                        myInputJoin.Join.ForceGridRefresh()
                    End If
                Next


            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
        End Try

    End Sub

#End Region

End Class
End Namespace
