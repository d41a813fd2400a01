' Lets a user choose which assemblies are selected, by fetching that selection from a server over
' a connection, editing it in a list view and sending it back, while a local text file of assembly
' names is kept in step. On load a one-shot timer sends ADMIN_REQUESTASSEMBLIES through a modal
' send-and-wait form and shows the returned collection as rows of name, from-GAC flag and full
' name or path. The user changes only the list view rows: Select copies a row from the GAC list,
' Browse adds a file picked on the server, and Remove drops a row that is not a core component. OK
' rebuilds m_SelectedAssemblies from those rows, merges the row names into tIntellisenseLoads.txt
' beside the executable and sends ADMIN_SAVEASSEMBLIES. Only an "OK" reply sets Status to True and
' closes the form.
#Region "Imports statements"

Imports PelreTo.PririRia
Imports System.Web.Mail

#End Region

Namespace AldaZo
Public Class AddReference

    ''' <summary>
    ''' Connection and wait time are passed to every CRSendAndWaitForm created here, and again to
    ''' its Reset call once the reply is handled.
    ''' </summary>
    Private m_Conn As PelreTo.PririRia.SmartConnection
    Private m_ServerWaitTime As Int32
    Private m_GACComponents As ArrayList 'ArrayList<CR.Fusion.NativeFunctions.GACItem>
    ''' <summary>
    ''' Filled from the server reply in Timer1_Tick or through the SelectedItems setter, rebuilt
    ''' from the list view rows on OK, and sent to the server by SaveAssemblyInfo.
    ''' </summary>
    Private m_SelectedAssemblies As LanraTor.LanraTor.CRAssemblyCollection
    Private m_MetadataPath As String
    ''' <summary>
    ''' Used as the loop variable in FillSelectedItemsListView, so after a fill it holds the last
    ''' assembly listed.
    ''' </summary>
    Private m_Include As LanraTor.LanraTor.CRAssembly
    ''' <summary>
    ''' Stays False until the server accepts a save; callers read it through Status after the form
    ''' closes.
    ''' </summary>
    Private m_Status As Boolean
    ''' <summary>
    ''' Set in Load and read by btnHelp_Click, so help only works after the form has loaded.
    ''' </summary>
    Private HelpPath As String
    ''' <summary>
    ''' Created on the first Help click and reused as the owner window for Help.ShowHelp.
    ''' </summary>
    Private FakeForm As Form


    ''' <summary>
    ''' Only stores the connection settings; no server traffic happens until the timer fires after
    ''' Load.
    ''' </summary>
    Public Sub New(ByVal Conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Int32, ByVal MDPath As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_Conn = Conn
        m_ServerWaitTime = WaitTime
        m_MetadataPath = MDPath
    End Sub

    Private Sub AddReference_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A trailing backslash is added when the base directory lacks one, so the help file name
        ' joins onto it as a path.
        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath = HelpPath & "\"
        End If
        Me.HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        m_Status = False
        SetupListView()
        ' Defers the server request until the message loop runs after Load; the tick handler
        ' disables the timer first, so the request is sent once per load.
        Me.Timer1.Enabled = True
    End Sub

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property
    ''' <summary>
    ''' The setter clears both rows and columns because FillSelectedItemsListView appends its three
    ''' columns on every call and would otherwise repeat them.
    ''' </summary>
    Public Property SelectedItems() As LanraTor.LanraTor.CRAssemblyCollection
        Get
            Return m_SelectedAssemblies
        End Get
        Set(ByVal Value As LanraTor.LanraTor.CRAssemblyCollection)
            m_SelectedAssemblies = Value
            Me.SelectedItemsListView.Items.Clear()
            Me.SelectedItemsListView.Columns.Clear()
            FillSelectedItemsListView()
        End Set
    End Property
    ''' <summary>
    ''' Both views show detail rows with full-row selection and ascending sort on the item text, so
    ''' rows appear ordered by name, not in the order they were added.
    ''' </summary>
    Private Sub SetupListView()
        'TabControl1
        '       GAC List
        GACListView.View = View.Details
        GACListView.LabelEdit = False
        GACListView.AllowColumnReorder = False
        GACListView.CheckBoxes = False
        GACListView.FullRowSelect = True
        GACListView.GridLines = False
        GACListView.Sorting = SortOrder.Ascending

        'Selected Items List
        SelectedItemsListView.View = View.Details
        SelectedItemsListView.LabelEdit = False
        SelectedItemsListView.AllowColumnReorder = False
        SelectedItemsListView.CheckBoxes = False
        SelectedItemsListView.FullRowSelect = True
        SelectedItemsListView.GridLines = False
        SelectedItemsListView.Sorting = SortOrder.Ascending
    End Sub

    ''' <summary>
    ''' Adds one row per cached GAC item (short name, version, full name) and then empties the
    ''' cache, so a later call will not add the same rows again; a fresh cache adds no rows, only
    ''' the columns.
    ''' </summary>
    Private Sub FillGlobalAssemblyCacheComponents()
        'GACComponents will be populated on the GUI side, because I couldn't get access to get a full list of GAC components easily on the 
        '   server side (there was access denied errors when trying to use the GAC from the BIS service which runs under an isolation account [non-admin])
        '   Both the client and server side use the native fusion api (fusion.dll) coded into the CR.Fusion class (CR.Fusion project).
        If m_GACComponents Is Nothing Then
            m_GACComponents = New ArrayList
        End If
        Dim _LstItem As ListViewItem
        Dim _GAC As CR.Fusion.NativeFunctions.GACItem
        With m_GACComponents
            For Each _GAC In m_GACComponents
                _LstItem = New ListViewItem(_GAC.ShortName, 0)
                _LstItem.UseItemStyleForSubItems = False
                _LstItem.SubItems.Add(_GAC.Version)
                _LstItem.SubItems.Add(_GAC.FullName)
                GACListView.Items.Add(_LstItem)
            Next
            ' Clears the list after its items have been copied into the view.
            .Clear()
        End With
        Dim _API As CR.Fusion.NativeFunctions.FusionApi = Nothing

        ' Column order matches the subitem order above; btnSelect_Click reads the full name from
        ' subitem index 2.
        Dim _Col As ColumnHeader
        _Col = New ColumnHeader
        _Col.Text = "Component Name"
        _Col.Width = 200
        _Col.TextAlign = HorizontalAlignment.Left
        GACListView.Columns.Add(_Col)
        _Col = New ColumnHeader
        _Col.Text = "Version"
        _Col.Width = 100
        _Col.TextAlign = HorizontalAlignment.Left
        GACListView.Columns.Add(_Col)
        _Col = New ColumnHeader
        _Col.Text = "Component Information"
        _Col.Width = 300
        _Col.TextAlign = HorizontalAlignment.Left
        GACListView.Columns.Add(_Col)
    End Sub
    ''' <summary>
    ''' Row layout is name, FromGAC as "True"/"False" text, then full name; SyncronizeSelectedItems
    ''' parses exactly this layout back, so the two must change together.
    ''' </summary>
    Private Sub FillSelectedItemsListView()
        Dim _Col As ColumnHeader
        Dim _LstItem As ListViewItem
        If Not m_SelectedAssemblies Is Nothing Then
            For Each m_Include In m_SelectedAssemblies
                _LstItem = New ListViewItem(m_Include.AssemblyName, 0)
                _LstItem.UseItemStyleForSubItems = False
                _LstItem.SubItems.Add(m_Include.FromGAC.ToString)
                _LstItem.SubItems.Add(m_Include.AssemblyFullName)
                SelectedItemsListView.Items.Add(_LstItem)
            Next
        End If

        ' Columns are appended, not replaced, so a caller that refills the view clears Columns
        ' first.
        _Col = New ColumnHeader
        _Col.Text = "Component Name"
        _Col.Width = 175
        _Col.TextAlign = HorizontalAlignment.Left
        SelectedItemsListView.Columns.Add(_Col)
        _Col = New ColumnHeader
        _Col.Text = "From GAC"
        _Col.Width = 70
        _Col.TextAlign = HorizontalAlignment.Left
        SelectedItemsListView.Columns.Add(_Col)
        _Col = New ColumnHeader
        _Col.Text = "Component Information"
        _Col.Width = 600
        _Col.TextAlign = HorizontalAlignment.Left
        SelectedItemsListView.Columns.Add(_Col)
    End Sub
    ''' <summary>
    ''' Asks the server for the saved assembly collection and shows it; on a timeout or an
    ''' unexpected reply the previous collection (Nothing on first load) is kept, and then only the
    ''' column headers appear.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabled first so the modal dialog below cannot let a second tick send another request.
        Timer1.Enabled = False
        Dim _Form As PelreTo.PririRia.CRSendAndWaitForm = New PelreTo.PririRia.CRSendAndWaitForm(m_Conn, m_ServerWaitTime)
        Dim _ProcessCommand As CRProcessCommand
        ' The server reply must carry the command name set in ExpectedReturnCommand, and its
        ' ObjectToProcess is taken as the assembly collection.
        _ProcessCommand = New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTASSEMBLIES", CRProcessCommand.CRCommandState.EnumeratingFileNames)
        _ProcessCommand.ObjectToProcess = Nothing
        _Form.SendObject = _ProcessCommand
        _Form.SendOnShowDialog = True
        _Form.ExpectedReturnCommand = "PROCESSASSEMBLIES"
        _Form.ShowDialog()

        If _Form.TimedOutFlag = False Then 'If we did not time out
            If Not _Form.ReturnObject Is Nothing AndAlso _
               TypeOf _Form.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                m_SelectedAssemblies = _
                    CType(CType(_Form.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, _
                            LanraTor.LanraTor.CRAssemblyCollection)
            End If
        End If
        FillSelectedItemsListView()
        ' The send form is reset, unhooked from its events and disposed after each exchange;
        ' SaveAssemblyInfo follows the same order.
        _Form.Reset(m_Conn, m_ServerWaitTime)
        _Form.UnHookEvents()
        _Form.Dispose()
        _Form = Nothing
    End Sub

    ''' <summary>
    ''' Order matters: rows are copied into m_SelectedAssemblies before the file merge and the save,
    ''' so both see the user's edits.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim _IntelliSenseLoads As New ArrayList
        Dim _Path As String = ""
        Dim _Item As ListViewItem

        SyncronizeSelectedItems()
        ' Errors while updating the names file are swallowed, so the server save below still runs.
        Try
            'get the list of all the assemblies we need to include in the intellisense file
            For Each _Item In SelectedItemsListView.Items
                Call _IntelliSenseLoads.Add(_Item.Text)
            Next
            _Path = AppDomain.CurrentDomain.BaseDirectory
            If _Path.Chars(_Path.Length - 1) <> "\" Then
                _Path &= "\"
            End If
            ' Every row name, GAC or browsed, becomes one line in the local names file.
            SyncronizeDefaultLibsFile(_Path & "tIntellisenseLoads.txt", _IntelliSenseLoads)
        Catch ex As Exception
        End Try

        ' The form stays open when the save fails or times out, letting the user retry or cancel.
        If SaveAssemblyInfo() Then
            m_Status = True
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Rewrites the file so it holds the names in newList (compared case-insensitively) plus any
    ''' existing "mscorlib". Example: file {System, System.IO, Foo}, newList {system, Bar}; Bar is
    ''' added, System matches system and stays, System.IO and Foo are removed, and the file becomes
    ''' {System, Bar}.
    ''' </summary>
    Public Sub SyncronizeDefaultLibsFile(ByVal path As String, ByVal newList As ArrayList)

        Dim _FStream As IO.FileStream
        Dim _SWriter As IO.StreamWriter

        Dim _ExistingList As ArrayList
        Dim _InGlobalsButNotInLocal As ArrayList
        Dim _String As String
        Dim _Match As Boolean
        Dim _Item As String
        Dim _Path As String = path
        Try
            ' A missing or empty file is first replaced by the seven default names and read again,
            ' so the merge always starts from a non-empty list.
            _ExistingList = ReadDefaultLibsFile(path)
            If _ExistingList Is Nothing Then
                'create the standard default file
                CreateDefaultLibsFile(path)
                _ExistingList = ReadDefaultLibsFile(path)
            End If
            If _ExistingList.Count = 0 Then
                CreateDefaultLibsFile(path)
                _ExistingList = ReadDefaultLibsFile(path)
            End If
            If _ExistingList Is Nothing Then
                Exit Sub
            End If
            If _ExistingList.Count = 0 Then
                Exit Sub
            End If
            ' An empty or missing newList leaves the file as read, with no rewrite.
            If newList Is Nothing Then
                Exit Sub
            End If
            If newList.Count = 0 Then
                Exit Sub
            End If
            _InGlobalsButNotInLocal = New ArrayList

            'Loop through the global list (the future value) or the passed in value for the intellisense file and find the items that are not 
            '   in THIS machine's file... They will need to be added (if appropriate)
            For Each _Item In newList
                _Match = False
                For Each _String In _ExistingList
                    ' ToUpper on both sides makes the match case-insensitive; an existing name
                    ' keeps its own casing when matched.
                    If _String.ToUpper = _Item.ToUpper Then
                        _Match = True
                        Exit For
                    End If
                Next
                If _Match = False Then
                    'local list is missing this one... Add it!
                    _ExistingList.Add(_Item)
                End If
            Next


            'now loop through items currently in this machine's intellisense file, make sure we still want it (is it in the new global list?)
            For Each _Item In _ExistingList
                _Match = False
                For Each _String In newList
                    ' Names added by the previous loop all come from newList, so only names
                    ' already in the file can land in the removal list.
                    If _String.ToUpper = _Item.ToUpper Then
                        _Match = True
                        Exit For
                    End If
                Next
                If _Match = False Then
                    'we no longer want this one
                    _InGlobalsButNotInLocal.Add(_Item)
                End If
            Next

            _String = ""
            For Each _Item In _InGlobalsButNotInLocal
                _String = _Item
                ' This test is case-sensitive, so only the exact text "mscorlib" survives removal;
                ' ArrayList.Remove deletes the first equal entry.
                If _String <> "mscorlib" Then
                    'Do not allow the user to delete the base library.
                    _ExistingList.Remove(_String)
                End If
            Next

            ' FileMode.Create truncates the file, so the merged list replaces the old contents;
            ' blank lines read from the old file are skipped when writing.
            _FStream = New IO.FileStream(_Path, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
            _SWriter = New IO.StreamWriter(_FStream)

            _String = ""
            For Each _Item In _ExistingList
                _String = _Item
                If _String = "" Then Continue For
                _SWriter.WriteLine(_String)
            Next

        Catch ex As Exception
        Finally
            ' The writer is flushed and closed before the stream beneath it, so buffered lines
            ' reach the file even when an exception was swallowed above.
            If Not _SWriter Is Nothing Then
                _SWriter.Flush()
                _SWriter.Close()
                _SWriter = Nothing
            End If
            If Not _FStream Is Nothing Then
                _FStream.Close()
                _FStream = Nothing
            End If
            If Not _InGlobalsButNotInLocal Is Nothing Then
                _InGlobalsButNotInLocal.Clear()
                _InGlobalsButNotInLocal = Nothing
            End If
        End Try


    End Sub
    ''' <summary>
    ''' Returns the trimmed lines of the file, blank ones included; a missing or unreadable file
    ''' instead yields the seven default names, and that default file is also written to disk.
    ''' </summary>
    Public Function ReadDefaultLibsFile(ByVal path As String) As ArrayList

        Dim _FStream As IO.FileStream
        Dim _SReader As IO.StreamReader
        Dim _ReturnList As New ArrayList
        Dim _String As String
        Dim _CreateDefault As Boolean = False
        Dim _Path As String = path
        If IO.File.Exists(_Path) Then
            Try
                _FStream = New IO.FileStream(_Path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                _SReader = New IO.StreamReader(_FStream)
                ' Peek returns -1 at end of stream, so this reads every line, and an existing
                ' empty file gives an empty list.
                While _SReader.Peek > -1
                    _String = _SReader.ReadLine
                    _String = _String.Trim
                    _ReturnList.Add(_String)
                End While
            Catch ex As Exception
                ' A read failure discards any lines already read and falls back to the defaults.
                If _ReturnList Is Nothing Then
                    _ReturnList = New ArrayList
                End If
                _ReturnList.Clear()
                _ReturnList.Add("System")
                _ReturnList.Add("System.IO")
                _ReturnList.Add("System.Data")
                _ReturnList.Add("System.Text")
                _ReturnList.Add("System.Web")
                _ReturnList.Add("System.Collections")
                _ReturnList.Add("Microsoft.VisualBasic")
                _CreateDefault = True
            Finally
                If Not _SReader Is Nothing Then
                    _SReader.Close()
                    _SReader = Nothing
                End If
                If Not _FStream Is Nothing Then
                    _FStream.Close()
                    _FStream = Nothing
                End If
            End Try
        Else
            ' A missing file gives the same seven defaults as a read error.
            If _ReturnList Is Nothing Then
                _ReturnList = New ArrayList
            End If
            _ReturnList.Add("System")
            _ReturnList.Add("System.IO")
            _ReturnList.Add("System.Data")
            _ReturnList.Add("System.Text")
            _ReturnList.Add("System.Web")
            _ReturnList.Add("System.Collections")
            _ReturnList.Add("Microsoft.VisualBasic")
            _CreateDefault = True
        End If
        Try
            ' Failures while writing the default file are ignored; the caller still gets the
            ' default list.
            If _CreateDefault = True Then
                'create a default file
                CreateDefaultLibsFile(_Path)
            End If
        Catch ex As Exception
        End Try
        Return _ReturnList
    End Function
    ''' <summary>
    ''' Overwrites or creates the file with seven default names; errors are swallowed, so the file
    ''' may be missing or partial afterwards.
    ''' </summary>
    Public Sub CreateDefaultLibsFile(ByVal path As String)
        Dim _ReturnList As New ArrayList
        Dim _FStream As IO.FileStream
        Dim _SWriter As IO.StreamWriter
        Dim _Path As String = path
        Try
            _FStream = New IO.FileStream(_Path, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
            _SWriter = New IO.StreamWriter(_FStream)
            _SWriter.WriteLine("System")
            _SWriter.WriteLine("System.IO")
            _SWriter.WriteLine("System.Data")
            _SWriter.WriteLine("System.Text")
            _SWriter.WriteLine("System.Web")
            _SWriter.WriteLine("System.Collections")
            _SWriter.WriteLine("Microsoft.VisualBasic")
        Catch ex As Exception
        Finally
            If Not _SWriter Is Nothing Then
                _SWriter.Flush()
                _SWriter.Close()
                _SWriter = Nothing
            End If
            If Not _FStream Is Nothing Then
                _FStream.Close()
                _FStream = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Leaves Status False so the caller can tell no save took place.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sends the current collection to the server and returns True only when the reply message is
    ''' exactly "OK"; a timeout or a reply that is not a CRProcessCommand leaves the function at its
    ''' default False with no message shown.
    ''' </summary>
    Private Function SaveAssemblyInfo() As Boolean
        Dim _Form As PelreTo.PririRia.CRSendAndWaitForm = New PelreTo.PririRia.CRSendAndWaitForm(m_Conn, m_ServerWaitTime)
        Dim _ProcessCommand As CRProcessCommand
        _ProcessCommand = New PelreTo.PririRia.CRProcessCommand("ADMIN_SAVEASSEMBLIES", CRProcessCommand.CRCommandState.EnumeratingFileNames)
        ' The collection is sent as rebuilt by SyncronizeSelectedItems, so it matches the visible
        ' rows.
        _ProcessCommand.ObjectToProcess = m_SelectedAssemblies
        _Form.SendObject = _ProcessCommand
        _Form.SendOnShowDialog = True
        _Form.ExpectedReturnCommand = "PROCESSSAVEASSEMBLIES"
        _Form.ShowDialog()

        If _Form.TimedOutFlag = False Then 'If we did not time out
            If Not _Form.ReturnObject Is Nothing AndAlso _
               TypeOf _Form.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                ' The reply's ObjectToProcess is taken to be a CRSimpleMessage whose text is
                ' either "OK" or an error shown to the user.
                Dim _Msg As PelreTo.PririRia.CRSimpleMessage = _
                    CType(CType(_Form.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, CRSimpleMessage)
                If _Msg.Message = "OK" Then
                    SaveAssemblyInfo = True
                Else
                    SaveAssemblyInfo = False
                    MsgBox(_Msg.Message, MsgBoxStyle.Exclamation, "Error")
                End If
            End If
        End If
        _Form.Reset(m_Conn, m_ServerWaitTime)
        _Form.UnHookEvents()
        _Form.Dispose()
        _Form = Nothing
    End Function
    ''' <summary>
    ''' Empties the shared collection in place and refills it from the rows: column 1 text "True"
    ''' sets FromGAC, anything else clears it, and column 2 becomes AssemblyFullName.
    ''' </summary>
    Private Sub SyncronizeSelectedItems()
        Dim _Item As ListViewItem
        Dim _Asm As LanraTor.LanraTor.CRAssembly
        m_SelectedAssemblies.Clear()
        For Each _Item In Me.SelectedItemsListView.Items
            _Asm = New LanraTor.LanraTor.CRAssembly
            _Asm.AssemblyName = _Item.Text
            ' Rows from btnSelect carry "True" and rows from Browse carry "False", so the GAC flag
            ' survives the round trip through the view.
            If _Item.SubItems(1).Text = "True" Then
                _Asm.FromGAC = True
            Else
                _Asm.FromGAC = False
            End If
            _Asm.AssemblyFullName = _Item.SubItems(2).Text
            m_SelectedAssemblies.Add(_Asm)
        Next
    End Sub

    ''' <summary>
    ''' Acts on the first selected row only, and only the list view changes; nothing reaches the
    ''' server until OK.
    ''' </summary>
    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim _IsOkToRemove As Boolean = False
        If Me.SelectedItemsListView.Items.Count > 0 Then
            If Not Me.SelectedItemsListView.SelectedItems.Count > 0 Then Exit Sub
            If Me.SelectedItemsListView.SelectedItems(0) Is Nothing Then Exit Sub
            Dim _Item As ListViewItem = Me.SelectedItemsListView.SelectedItems(0)
            ' Setting this flag True marks a core name that is refused; the comparisons are
            ' case-sensitive, so "system" in lower case would not be blocked.
            If _Item.Text = "mscorlib" Then
                _IsOkToRemove = True
            End If
            If _Item.Text = "Microsoft.VisualBasic" Then
                _IsOkToRemove = True
            End If
            If _Item.Text = "System" Then
                _IsOkToRemove = True
            End If
            If _Item.Text = "System.Data" Then
                _IsOkToRemove = True
            End If
            If _Item.Text = "System.Drawing" Then
                _IsOkToRemove = True
            End If
            If _Item.Text = "System.Web" Then
                _IsOkToRemove = True
            End If
            If _Item.Text = "System.Windows.Forms" Then
                _IsOkToRemove = True
            End If
            If _Item.Text = "System.Xml" Then
                _IsOkToRemove = True
            End If
            If _IsOkToRemove Then
                MsgBox(_Item.Text & " is a core component and cannot be removed from the system.", MsgBoxStyle.Exclamation, "Error")
            Else
                ' Removal needs an explicit Yes; any other answer leaves the row.
                If MsgBox("Remove " & _Item.Text & " from ValtaTec Integration Studio?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Are you sure?") = MsgBoxResult.Yes Then
                    Me.SelectedItemsListView.Items.Remove(_Item)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the first selected GAC row into the selected list unless its name is already there or
    ''' it is one of four data provider names that must be added by browsing to the file.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim _IsSelectedAlready As Boolean = False

        If Not Me.GACListView.Items.Count > 0 Then Exit Sub
        If Not Me.GACListView.SelectedItems.Count > 0 Then Exit Sub
        If Me.GACListView.SelectedItems(0) Is Nothing Then Exit Sub

        Dim _Item As ListViewItem = Me.GACListView.SelectedItems(0)
        If _Item Is Nothing Then Exit Sub
        Dim _ExistingItem As ListViewItem
        'VALIDATE THIS ITEM     
        For Each _ExistingItem In Me.SelectedItemsListView.Items
            ' Duplicate detection compares names exactly, so the same name in different case is
            ' treated as new.
            If _ExistingItem.Text = _Item.Text Then
                _IsSelectedAlready = True
            End If
        Next
        If Not _IsSelectedAlready Then
            ' ToUpper makes this check case-insensitive, unlike the duplicate check above.
            If _Item.Text.ToUpper = "MYSQL.DATA" _
                Or _Item.Text.ToUpper = "ORACLE.DATAACCESS" _
                Or _Item.Text.ToUpper = "TERADATA.CLIENT.PROVIDER" _
                Or _Item.Text.ToUpper = "IBM.DATA.DB2" Then
                MsgBox(_Item.Text & " should be selected by clicking Browse and selecting the actual .dll file", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Validation")
            Else
                Dim _NewItem As ListViewItem
                _NewItem = New ListViewItem(_Item.Text, 0)
                _NewItem.UseItemStyleForSubItems = False
                _NewItem.SubItems.Add("True")
                ' Subitem 2 of a GAC row holds the full name, which becomes the third column here.
                _NewItem.SubItems.Add(_Item.SubItems(2).Text)
                Me.SelectedItemsListView.Items.Add(_NewItem)
            End If
        Else
            MsgBox(_Item.Text & " is already selected", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "")
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick a file on the server and adds it as a non-GAC row whose full name is the
    ''' server path.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddComponent.Click
        Dim _FileDialog As New OpenFileDialog
        Dim _Item As ListViewItem
        Dim _SelectedPath As String
        Dim _SelectDialog As ServerFileDialog
        _SelectDialog = New ServerFileDialog(m_Conn)
        _SelectDialog.ShowFiles = True
        _SelectDialog.ShowDialog()
        ' The server dialog reports a cancel through the literal path "CANCEL", which therefore
        ' can never be added as a file.
        If _SelectDialog.SelectedPath = "CANCEL" Then
            'must have cancelled the dialog!
        Else
            _SelectedPath = _SelectDialog.SelectedPath
            ' The row name is taken from the file name; a path the name extractor cannot parse
            ' gives an empty name.
            _Item = New ListViewItem(ExtractAssemblyName(_SelectedPath), 0)
            _Item.UseItemStyleForSubItems = False
            _Item.SubItems.Add("False")
            _Item.SubItems.Add(_SelectedPath)
            Me.SelectedItemsListView.Items.Add(_Item)
        End If
        _SelectDialog.Dispose()
        _FileDialog.Dispose()
    End Sub

    Private Function ExtractAssemblyName(ByVal FullPathAndName As String) As String
        Dim _DotDLLPos As String
        Dim _BeforeNamePos As Int32
        Try
            ' InStr is 1-based and returns 0 when ".DLL" is absent; the number is held in a String
            ' variable and converted back when used in the arithmetic below.
            _DotDLLPos = InStr(FullPathAndName.ToUpper, ".DLL")
            ' The scan runs from the end so the last separator wins, and both "\" and "/" are
            ' accepted as separators.
            For _Index As Int32 = FullPathAndName.Length - 1 To 0 Step -1
                If FullPathAndName.Chars(_Index) = "\" OrElse FullPathAndName.Chars(_Index) = "/" Then
                    _BeforeNamePos = _Index
                    Exit For
                End If
            Next
            ' Takes the text between the last backslash (or slash) and the first ".DLL", in any case. For
            ' "C:\Libs\Foo.Bar.dll", InStr gives 16 and the last backslash is at index 7, so
            ' Substring(8, 16 - 1 - 8) returns "Foo.Bar". A path with no ".dll" makes the length
            ' negative, and the catch then returns "".
            Return FullPathAndName.Substring(_BeforeNamePos + 1, _DotDLLPos - 1 - (_BeforeNamePos + 1))
        Catch ex As Exception
            Return ""
        Finally
        End Try
    End Function


    ''' <summary>
    ''' Opens the References.htm topic of VISHelp.chm at the path built in Load; any error is
    ''' swallowed, so a missing help file shows nothing.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' One hidden parent form is created and reused across clicks rather than a new one per
            ' click.
            If FakeForm Is Nothing Then
                FakeForm = New Form
                FakeForm.CreateControl()
                FakeForm.FormBorderStyle = FormBorderStyle.Sizable
            End If
            Help.ShowHelp(FakeForm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "References.htm")
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
