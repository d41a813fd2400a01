' Shared file helpers and small types. CRJobControl and CRImportFunctions each guard a single file
' by opening it with FileShare.None inside a retry loop that sleeps one second per failed attempt.
' Each keeps the open stream in a field between taking the lock and the read or write, and it must
' be closed before any other opener, including a later call on the same object, can get the file.
' CRJobControl keeps one integer flag as text, while CRImportFunctions keeps a CRImports object as
' XML. The rest are a statistics list, an owner-drawn ListBox showing CRImageListItem rows with
' icons, a folder-picker wrapper and a serializable settings holder.
Imports System
Imports System.ComponentModel
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Imports System.IO
Imports System.Threading
Imports System.Windows.Forms.Design
Imports System.Drawing


''' <summary>
''' Summary of CRJobStatisticsCollection.
''' </summary>
<System.Serializable()> <System.Xml.Serialization.XmlInclude(GetType(CRJobStatistics))> Public Class CRJobStatisticsCollection
    Inherits CollectionBase

    Public Sub Add(ByVal Value As Object)
        InnerList.Add(CType(Value, CRJobStatistics))
    End Sub

    Public Function Add(ByVal Value As CRJobStatistics) As CRJobStatistics
        InnerList.Add(Value)
        Return Value
    End Function

    Public Function LogEventCount() As Integer
        Return InnerList.Count
    End Function

    Default Public Property Item(ByVal idx As Integer) As CRJobStatistics
        Get
            Return CType(InnerList(idx), CRJobStatistics)
        End Get
        Set(ByVal Value As CRJobStatistics)
            InnerList(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike ItemData in CRCodeItemCollection, an object that is not in the list makes IndexOf
    ''' return -1, and InnerList(-1) then throws ArgumentOutOfRangeException instead of returning
    ''' Nothing.
    ''' </summary>
    Public Function ItemData(ByVal le As CRJobStatistics) As CRJobStatistics
        Dim idx As Integer = InnerList.IndexOf(le)
        Return CType(InnerList(idx), CRJobStatistics)
    End Function

    Public Function IndexOf(ByVal le As CRJobStatistics) As Integer
        Dim Index As Integer = InnerList.IndexOf(le)
        Return Index
    End Function

    ''' <summary>
    ''' And does not short-circuit, so both comparisons run for every entry. The loop does not stop
    ''' early, so the last entry matching both JobName and JobObj supplies the index, and -1 means
    ''' none matched.
    ''' </summary>
    Public Function IndexOf(ByVal JobName As String, ByVal JobObj As String) As Integer
        Dim le As CRJobStatistics
        Dim Index As Integer = -1
        For Each le In InnerList
            If le.JobName = JobName And le.JobObj = JobObj Then
                Index = InnerList.IndexOf(le)
            End If
        Next
        Return Index
    End Function

    Public Sub Remove(ByVal le As CRJobStatistics)
        InnerList.Remove(le)
    End Sub

    ''' <summary>
    ''' Throws for an out-of-range Index; otherwise removes the first occurrence of the object
    ''' stored at that slot.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        Dim le As CRJobStatistics = CType(InnerList(Index), CRJobStatistics)
        If le IsNot Nothing Then
            InnerList.Remove(le)
        End If
    End Sub


End Class


''' <summary>
''' Summary of CRJobControl.
''' </summary>
Public Class CRJobControl

    ''' <summary>
    ''' Open only between GetLockedFileHandle and CleanUp; GetFlag and SetFlag both close it in
    ''' their Finally blocks before returning.
    ''' </summary>
    Private infile_stream As FileStream
    Private m_FileName As String
    ''' <summary>
    ''' Number of one-second waits GetLockedFileHandle allows before giving up; unlike
    ''' CRImportFunctions, no minimum is applied here.
    ''' </summary>
    Private m_FileTimeout As Integer

    ''' <summary>
    ''' Creates the flag file's folder up front, so a later open in FileMode.Create does not fail on
    ''' a missing directory. Any error is swallowed, such as CreateDirectory rejecting the empty
    ''' path ExtractLogPath returns for a bare file name.
    ''' </summary>
    Public Sub New(ByVal Filename As String, ByVal Timeout As Integer)
        m_FileName = Filename
        m_FileTimeout = Timeout
        Try
            Dim s As String = ExtractLogPath(Filename)
            If Not Directory.Exists(s) Then
                Directory.CreateDirectory(s)
            End If
        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Returns everything before the last backslash or slash, so "C:\Jobs\run.flg" gives "C:\Jobs".
    ''' With neither, index stays 0 and the result is an empty string.
    ''' </summary>
    Private Function ExtractLogPath(ByVal FullFileName As String) As String
        Dim index As Integer
        Dim sPath As String
        Try
            sPath = FullFileName
            Dim n As Integer = sPath.Length
            For i As Integer = n - 1 To 0 Step -1
                If sPath.Chars(i) = "\"c Or sPath.Chars(i) = "/"c Then
                    index = i
                    Exit For
                End If
            Next
            sPath = FullFileName.Substring(0, index)
        Catch ex As Exception
            sPath = ""
        Finally
        End Try
        Return (sPath)
    End Function

    Public Sub CleanUp()
        If Not infile_stream Is Nothing Then
            infile_stream.Close()
        End If
        infile_stream = Nothing
    End Sub

    ''' <summary>
    ''' Returns the integer on the file's first line, so " 7 " gives 7. It returns 1 when the lock
    ''' times out (a missing file waits the whole timeout), the read throws, or the line is empty.
    ''' CInt runs after the Try, so a non-numeric line throws to the caller.
    ''' </summary>
    Public Function GetFlag() As Integer
        Dim iFlag As String
        Dim file_reader As StreamReader
        Try
            iFlag = ""
            GetLockedFileHandle(FileMode.Open, FileAccess.Read)
            If Not infile_stream Is Nothing Then
                file_reader = New StreamReader(infile_stream)
                iFlag = file_reader.ReadLine
            End If
        Catch ex As Exception
            iFlag = ""
        Finally
            CleanUp()
        End Try
        If iFlag IsNot Nothing AndAlso iFlag.Trim() <> "" Then
            Return (CInt(iFlag.Trim()))
        Else
            Return (1)
        End If
    End Function

    ''' <summary>
    ''' Overwrites the file with the flag, then returns whatever GetFlag reads back. A successful
    ''' SetFlag(3) returns 3. If the write lock times out, the result is the value the file already
    ''' held, or 1.
    ''' </summary>
    Public Function SetFlag(ByVal flag As Integer) As Integer
        Dim file_writer As StreamWriter
        Try
            SetFlag = 1
            GetLockedFileHandle(FileMode.Create, FileAccess.ReadWrite)
            If Not infile_stream Is Nothing Then
                file_writer = New StreamWriter(infile_stream)
                file_writer.WriteLine(CStr(flag))
                file_writer.Flush()
            End If
            ' Must close here: GetFlag opens with FileShare.None, and with this stream still open
            ' its open would keep failing until the timeout and it would return 1.
            CleanUp()
            SetFlag = GetFlag()
        Catch ex As Exception
            SetFlag = 1
        Finally
            CleanUp()
        End Try
    End Function

    ''' <summary>
    ''' Retries the open until it succeeds or the failure count exceeds m_FileTimeout. With a
    ''' timeout of 5, six failed attempts and about six seconds of sleep pass before it returns
    ''' False. On success the stream is left in infile_stream, and the caller must close it through
    ''' CleanUp.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
        Dim bDone As Boolean = True
        Dim iSleeps As Integer
        Dim bGotLock As Boolean = False
        iSleeps = 0
        While (bDone)
            Try
                infile_stream = New FileStream(m_FileName, fm, fa, FileShare.None)
                bGotLock = True
                bDone = False
            Catch ex As Exception
                infile_stream = Nothing
                bDone = True
            Finally
                If bGotLock = False Then
                    iSleeps = iSleeps + 1
                    Thread.Sleep(1000)
                    If iSleeps > m_FileTimeout Then
                        bDone = False
                    End If
                Else
                    bDone = False
                End If
            End Try
        End While
        If infile_stream Is Nothing Then
            bGotLock = False
        End If
        Return (bGotLock)
    End Function

End Class

''' <summary>
''' Summary of CRImports.
''' </summary>
<System.Serializable()> Public Class CRImports : Implements System.Runtime.Serialization.ISerializable

    'The stuff to be serialized
    Public VBImports As String
    Public CSImports As String


    Public Sub New()
        VBImports = ""
        CSImports = ""
    End Sub

    ''' <summary>
    ''' Each value is read in its own Try, and a missing entry falls back to an empty string instead
    ''' of Nothing as in CRCodeItem.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            VBImports = CType(info.GetValue("VBImports", GetType(String)), String)
        Catch ex As Exception
            VBImports = ""
        End Try
        Try
            CSImports = CType(info.GetValue("CSImports", GetType(String)), String)
        Catch ex As Exception
            CSImports = ""
        End Try

    End Sub

    'Serialize the object
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("VBImports", VBImports)
        info.AddValue("CSImports", CSImports)
    End Sub


End Class

''' <summary>
''' Summary of CRImportFunctions.
''' </summary>
Public Class CRImportFunctions

    'Local variables
    Private m_Filename As String
    ''' <summary>
    ''' Nothing until LoadImports succeeds or CreateNew runs; WriteImportsFile serializes whatever
    ''' this holds.
    ''' </summary>
    Private m_Imports As CRImports
    Private m_FileTimeout As Integer
    Private m_LastError As String
    Private infile_stream As FileStream

    'Constructors
    Public Sub New(ByVal filename As String, ByVal FileTimeout As Integer)

        'Set the imports file name and the object to hold the imports
        m_Filename = filename
        m_Imports = Nothing

        ' Timeouts below 30 become 30, so a lock wait lasts at least about 31 seconds before
        ' failing.
        If FileTimeout < 30 Then
            m_FileTimeout = 30
        Else
            m_FileTimeout = FileTimeout
        End If
    End Sub

    Public ReadOnly Property LastError() As String
        Get
            Return (m_LastError)
        End Get
    End Property

    Public Sub Cleanup()
        If Not infile_stream Is Nothing Then
            infile_stream.Close()
            infile_stream = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Replaces any loaded imports with an empty CRImports and writes it out. Success is judged by
    ''' the file existing afterwards, and m_LastError is set when it does not.
    ''' </summary>
    Public Function CreateNew() As Boolean
        m_LastError = ""
        CreateNew = True
        Try
            m_Imports = New CRImports
            WriteImportsFile()
            Cleanup()
            If File.Exists(m_Filename) = False Then
                m_LastError = "Error Creating file"
                CreateNew = False
            End If
        Catch ex As Exception
            m_LastError = ex.Message
            CreateNew = False
        Finally
            Cleanup()
        End Try
    End Function

    Public ReadOnly Property Filename() As String
        Get
            Return (m_Filename)
        End Get
    End Property

    Public ReadOnly Property FileTimeout() As Integer
        Get
            Return (m_FileTimeout)
        End Get
    End Property

    Public Property ImportsObject() As CRImports
        Get
            Return (m_Imports)
        End Get
        Set(ByVal Value As CRImports)
            m_Imports = Value
        End Set
    End Property

    ''' <summary>
    ''' Waits for the file, creating an empty one if it never appears, then deserializes it under
    ''' the lock. The Finally decides the result from m_Imports alone, so a lock timeout that leaves
    ''' LoadImports True inside the Try still ends as False. On success the stream stays open and
    ''' locked until Cleanup or the next call on this object.
    ''' </summary>
    Public Function LoadImports() As Boolean
        Dim serializer As XmlSerializer
        LoadImports = True
        m_Imports = Nothing
        Cleanup()
        m_LastError = ""
        ' DoesFileExist polls for about 31 seconds, so a missing file delays this call that long
        ' before CreateNew writes a fresh one.
        If DoesFileExist() = False Then
            If CreateNew() = False Then
                Return (False)
            End If
        End If
        Try
            If GetLockedFileHandle(FileMode.Open, FileAccess.Read) = True Then
                If Not infile_stream Is Nothing Then
                    serializer = New XmlSerializer(GetType(CRImports))
                    m_Imports = CType(serializer.Deserialize(infile_stream), CRImports)
                    LoadImports = True
                Else
                    LoadImports = False
                End If
            End If
        Catch ex As Exception
            m_LastError = ex.Message
            LoadImports = False
            m_Imports = Nothing
            Cleanup()
        Finally
            If m_Imports Is Nothing Then
                LoadImports = False
                Cleanup()
            Else
                LoadImports = True
            End If
        End Try
    End Function

    Public Function WriteImportsFile() As Boolean
        Dim serializer As XmlSerializer
        WriteImportsFile = False
        m_LastError = ""
        Try
            Cleanup()
            ' FileMode.Create truncates an existing file, so the old XML is gone as soon as the
            ' lock is taken, before serialization starts.
            If GetLockedFileHandle(FileMode.Create, FileAccess.Write) = True Then
                serializer = New XmlSerializer(GetType(CRImports))
                serializer.Serialize(infile_stream, m_Imports)
                WriteImportsFile = True
            Else
                WriteImportsFile = False
            End If
        Catch ex As Exception
            m_LastError = ex.Message
            WriteImportsFile = False
        Finally
            Cleanup()
        End Try
    End Function

    ''' <summary>
    ''' Same retry loop as in CRJobControl, against m_Filename and this object's clamped timeout.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
        Dim bDone As Boolean = True
        Dim iSleeps As Integer
        Dim bGotLock As Boolean = False
        iSleeps = 0
        While (bDone)
            Try
                infile_stream = New FileStream(m_Filename, fm, fa, FileShare.None)
                bGotLock = True
                bDone = False
            Catch ex As Exception
                infile_stream = Nothing
                bDone = True
            Finally
                If bGotLock = False Then
                    iSleeps = iSleeps + 1
                    System.Threading.Thread.Sleep(1000)
                    If iSleeps > m_FileTimeout Then
                        bDone = False
                    End If
                Else
                    bDone = False
                End If
            End Try
        End While
        If infile_stream Is Nothing Then
            bGotLock = False
        End If
        Return (bGotLock)
    End Function


    ''' <summary>
    ''' Polls File.Exists once a second and returns True at the first hit without sleeping. The
    ''' local m_FileTimeout of 30 shadows the field, so it gives up after 31 misses whatever timeout
    ''' the constructor received.
    ''' </summary>
    Private Function DoesFileExist() As Boolean
        Dim bDone As Boolean = True
        Dim iSleeps As Integer
        Dim bGotLock As Boolean = False
        Dim m_FileTimeout As Integer = 30
        Dim bFileExists As Boolean = False
        iSleeps = 0
        While (bDone)
            Try
                If File.Exists(m_Filename) = True Then
                    bGotLock = True
                    bDone = False
                Else
                    bGotLock = False
                    bDone = True
                End If
            Catch ex As Exception
                bDone = True
            Finally
                If bGotLock = False Then
                    iSleeps = iSleeps + 1
                    System.Threading.Thread.Sleep(1000)
                    If iSleeps > m_FileTimeout Then
                        bDone = False
                    End If
                Else
                    bDone = False
                End If
            End Try
        End While

        Return (bGotLock)

    End Function

End Class

''' <summary>
''' Summary of CRImageListBox.
''' </summary>
Public Class CRImageListBox : Inherits ListBox

    Private _imageList As ImageList
    Private _imageindexmember As String
    Private _imageIndex As Integer

    Public Property ImageList() As ImageList
        Get
            Return Me._imageList
        End Get
        Set(ByVal value As ImageList)
            ' Setting the list also sets every row to the image height; assigning Nothing throws
            ' on this line.
            Me._imageList = value
            Me.ItemHeight = Me._imageList.ImageSize.Height
        End Set
    End Property

    Public Property ImageIndex() As Integer
        Get
            Return (Me._imageIndex)
        End Get
        Set(ByVal value As Integer)
            Me._imageIndex = value
        End Set
    End Property

    ''' <summary>
    ''' For a data-bound list, the DisplayMember property is read by reflection from the selected
    ''' object: with DisplayMember "Name" it returns SelectedItem.Name converted to String.
    ''' </summary>
    Public ReadOnly Property SelectedText() As String
        Get
            '
            ' If an item is not selected, return an empty string
            '
            If (Me.SelectedItem Is Nothing) Then
                Return (String.Empty)
            End If

            '
            ' If a data source is not used, return the item text
            '
            If ((Me.DisplayMember = String.Empty)) Then
                Return (Me.SelectedItem.ToString())
            End If

            Return CStr(Me.SelectedItem.GetType().GetProperty(Me.DisplayMember).GetValue(Me.SelectedItem, Nothing))
        End Get
    End Property

    ''' <summary>
    ''' Items are cast to CRImageListItem both here and in the Catch. An item whose ImageIndex is
    ''' not -1 gets its image at the left and its text shifted by the image width. With no
    ''' ImageList, the Draw call throws and the Catch redraws the text unshifted. A call with Index
    ''' -1 throws on Items and also lands in the Catch, which draws the control's Text.
    ''' </summary>
    Protected Overrides Sub OnDrawItem(ByVal ea As DrawItemEventArgs)
        ea.DrawBackground()
        ea.DrawFocusRectangle()
        Dim bounds As Rectangle = ea.Bounds
        Dim iSize As System.Drawing.Size
        Dim textBrush As New SolidBrush(ea.ForeColor)
        Try
            If Not Me.ImageList Is Nothing Then
                iSize = Me.ImageList.ImageSize
            End If
            Dim itemImageIndex As Integer, itemText As String
            itemImageIndex = CType(Items(ea.Index), CRImageListItem).ImageIndex
            itemText = CType(Items(ea.Index), CRImageListItem).ToString
            If itemImageIndex <> -1 Then
                ImageList.Draw(ea.Graphics, bounds.Left, bounds.Top, itemImageIndex)
                ea.Graphics.DrawString(itemText, ea.Font, _
                    textBrush, bounds.Left + iSize.Width, bounds.Top)
            Else
                ea.Graphics.DrawString(itemText, ea.Font, _
                    textBrush, bounds.Left, bounds.Top)

            End If
        Catch ex As Exception
            If ea.Index <> -1 Then
                ea.Graphics.DrawString(CType(Items(ea.Index), CRImageListItem).ToString(), ea.Font, _
                    textBrush, bounds.Left, bounds.Top)
            Else
                ea.Graphics.DrawString(Me.Text, ea.Font, _
                    textBrush, bounds.Left, bounds.Top)
            End If
        Finally
            textBrush.Dispose()
            ' Runs after the custom drawing, so DrawItem handlers still fire and can paint over
            ' it.
            MyBase.OnDrawItem(ea)
        End Try
    End Sub

    Public Sub New()
        ' Owner drawing is what makes the ListBox call OnDrawItem.
        Me.DrawMode = DrawMode.OwnerDrawFixed
    End Sub

    ''' <summary>
    ''' Builds a replacement for an existing ListBox: copies its layout, appearance and items, then
    ''' swaps itself into the same parent's Controls. lbo must already have a parent. The copied
    ''' items go through OnDrawItem, so only CRImageListItem entries are drawn with images.
    ''' </summary>
    Public Sub New(ByRef lbo As ListBox)
        Me.ColumnWidth = lbo.ColumnWidth
        Me.MultiColumn = lbo.MultiColumn
        Me.Anchor = lbo.Anchor
        Me.BackColor = lbo.BackColor
        Me.BackgroundImage = lbo.BackgroundImage
        Me.CausesValidation = lbo.CausesValidation
        Me.ContextMenu = lbo.ContextMenu
        Me.DataSource = lbo.DataSource
        Me.DisplayMember = lbo.DisplayMember
        Me.Dock = lbo.Dock
        Me.Enabled = lbo.Enabled
        Me.Font = lbo.Font
        Me.ForeColor = lbo.ForeColor
        Me.IntegralHeight = lbo.IntegralHeight
        If lbo.Items.Count > 0 Then
            Dim itemsArray(lbo.Items.Count - 1) As Object
            lbo.Items.CopyTo(itemsArray, 0)
            Me.Items.AddRange(itemsArray)
        End If
        Me.Sorted = lbo.Sorted
        Me.Text = lbo.Text
        Me.TabStop = lbo.TabStop
        Me.ValueMember = lbo.ValueMember
        Me.Visible = lbo.Visible
        Me.Location = lbo.Location
        Me.Size = lbo.Size
        Me.TabIndex = lbo.TabIndex
        Me.DrawMode = DrawMode.OwnerDrawFixed
        Me.ItemHeight = lbo.ItemHeight
        Dim lboParent As Object
        lboParent = lbo.Parent
        lboParent.Controls.Remove(lbo)
        lboParent.Controls.Add(Me)
        Me._imageIndex = 0
    End Sub

End Class


''' <summary>
''' One row of CRImageListBox: Text is what ToString returns and what gets drawn, and ImageIndex -1
''' means text only.
''' </summary>
Public Class CRImageListItem
    Public Text As String
    Public ImageIndex As Integer

    Public Sub New(ByVal ItemText As String, ByVal Index As Integer)
        Me.Text = ItemText
        Me.ImageIndex = Index
    End Sub

    Public Overrides Function ToString() As String
        Return Me.Text
    End Function
End Class

Public Class CRDirBrowser : Inherits FolderNameEditor

    '--- private declarations ---- 
    Private _desc As String
    Private _returnPath As String

    Public Sub New()
        _desc = "Select a directory..." 'default description 
        _returnPath = String.Empty
    End Sub 'new 

    '--- public properties ---- 
    Public Property Description() As String
        Get
            Return _desc
        End Get
        Set(ByVal Value As String)
            _desc = Value
        End Set
    End Property 'Description 

    Public ReadOnly Property ReturnPath() As String
        Get
            Return _returnPath
        End Get
    End Property 'ReturnPath 

    '--- public methods --- 
    Public Function ShowDialog() As DialogResult
        ' Shows a standard folder picker with Description as its prompt. ReturnPath holds the
        ' chosen folder after OK and an empty string after any other result.
        Dim BrowseDialog As New FolderBrowserDialog()
        Dim s As DialogResult

        'set the description in the dialog 
        BrowseDialog.Description = _desc
        s = BrowseDialog.ShowDialog()
        If s = DialogResult.OK Then
            _returnPath = BrowseDialog.SelectedPath
        Else
            _returnPath = String.Empty
        End If

        Return s
    End Function 'ShowDialog

End Class

''' <summary>
''' Summary of CRConnObject.
''' </summary>
<System.Serializable()> Public Class CRConnObject

    'Admin stuff
    Public AppDomains() As CRApplicationDomain = Nothing
    Public ServerPath As String
    Public UserRoles As DralaVio.LanraTor.CRUsersAndRoleData = Nothing
    Public ServerTempPath As String
    Public ServerCachePath As String
    Public DBBuilderLocation As String
    Public DBWatermarkLocation As String
    Public ServerType As String
    Public VISAssemblies As CRAssemblyCollection
End Class
