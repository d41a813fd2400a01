' Shows rows of a server-side cache job in a grid, pulling them from the server block by block. On
' load the form sizes itself to the screen and opens a connection through a login dialog. A
' one-shot timer then asks the server to start the cache job and return the first block. Each
' returned block is written to a local temp file and stripped of blank lines. It is then parsed
' into a DataTable using the column layout and bound to the grid. Moving past the first or last
' grid row pages the block range back or forward and reloads it. The job and cache properties must
' be set before the form is shown, since every request copies them.
Imports System.Resources

Public Class CRDataViewer

    ''' <summary>
    ''' Sets the default cache timeout to 600 seconds. Callers can override it through
    ''' CacheTimeoutInSeconds before the form loads. The value is passed both to the server request
    ''' and to the local parse.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_CacheTimeoutInSeconds = 600 '- timeout in seconds

    End Sub

#Region " Private Members "

    Private m_DataObject As Object
    ''' <summary>
    ''' Connection taken from the login dialog in GetConnection and reused by every send-and-wait
    ''' request in this form.
    ''' </summary>
    Private m_Conn As PelreTo.PririRia.SmartConnection
    Private m_ServerWaitTime As Integer
    Private m_Fs As CRFs.CRStructure.CRFileStructure
    ''' <summary>
    ''' Login dialog kept after connecting; Load unhooks its events once GetConnection returns.
    ''' </summary>
    Private si As PelreTo.PririRia.CRServerInterface
    Private m_ConnObject As LanraTor.LanraTor.CRConnObject
    Private m_IsConnected As Boolean 'Set in GetConnection call

    'cache block info
    Private m_BlockSize As Long 'How Big is each block in the cache file
    Private m_CacheFile As String 'Displayname of the FileStructure
    Private m_CachePath As String 'Path to the cache file
    Private m_DesignName As String 'Name of the Job Design
    Private m_ExeFile As String 'Exe name of the Cache Job
    Private m_JobControlFile As String 'Control file of the cache job
    Private m_JobStatusFile As String 'Status File of the Cache Job
    Private m_JobStatisticsFile As String 'Statistics file of the cache job 
    Private m_JobLogFile As String 'Log File for the Cache Job
    Private m_CacheTimeoutInSeconds As Long
    ''' <summary>
    ''' Rebuilt from the temp directory and design name whenever DesignName is set.
    ''' ValidateLocalCacheFile renames it when the old file can't be deleted.
    ''' </summary>
    Private m_LocalCacheFile As String 'Upon completion of the RemoteCacheObject, Write it to this file and then parse
    ''' <summary>
    ''' Starts at 1 in Load and only grows; each failed delete bumps it and produces a new file
    ''' name.
    ''' </summary>
    Private m_CacheFileCounter As Integer 'This is to help any clean up that might need to be done if the file is busy
    ''' <summary>
    ''' Holds the current Start/End row range. It is created in Load, its Total is updated from each
    ''' server reply, and its PageForward/PageBack calls drive keyboard paging.
    ''' </summary>
    Private m_PageMath As LanraTor.LanraTor.CRPagingMath

#End Region

#Region " Initialization "

    ''' <summary>
    ''' Sizes the form to 90 percent of the primary screen, centred horizontally and placed a
    ''' quarter of the spare height from the top. On a 1920 by 1080 screen that gives 1728 by 972 at
    ''' left 96 and top 27.
    ''' </summary>
    Private Sub DataViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set the appearance of the Viewer 

        Dim w As Short = Screen.PrimaryScreen.Bounds.Width
        Dim h As Short = Screen.PrimaryScreen.Bounds.Height

        Me.Width = CInt(w * 0.9)
        Me.Height = CInt(h * 0.9)
        Me.Left = CInt((w - Me.Width) / 2)
        Me.Top = CInt((h - Me.Height) / 4)

        m_CacheFileCounter = 1

        ' The connection must exist before the timer fires, because the first LoadCacheBlock sends
        ' over m_Conn. If the login fails, the error is shown and m_Conn stays unset.
        Me.GetConnection()
        si.UnHookEvents()
        m_PageMath = New LanraTor.LanraTor.CRPagingMath(500, 500)
        ' Defers the first data request to the timer tick, so it runs after Load has finished and
        ' the form is on screen.
        Me.Timer1.Enabled = True

    End Sub

#End Region

#Region " Public Members "

    ''' <summary>
    ''' Setting stores the value in the caption with a "View Data: " prefix and plain in lblName.
    ''' Reading it back returns the prefixed caption: set "Orders", get "View Data: Orders".
    ''' </summary>
    Public Property Description() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = "View Data: " & Value
            Me.lblName.Text = Value
        End Set
    End Property

    Public Property BlockSize() As Long
        Get
            Return m_BlockSize
        End Get
        Set(ByVal Value As Long)
            m_BlockSize = Value
        End Set
    End Property

    Public Property CacheFile() As String
        Get
            Return m_CacheFile
        End Get
        Set(ByVal Value As String)
            m_CacheFile = Value
        End Set
    End Property

    Public Property CachePath() As String
        Get
            Return m_CachePath
        End Get
        Set(ByVal Value As String)
            m_CachePath = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the design name also picks the local cache file: the name plus ".cache" is appended
    ''' to Globals.ClientTempDirectory with no separator added in between. The name should therefore
    ''' be set before the first load.
    ''' </summary>
    Public Property DesignName() As String
        Get
            Return m_DesignName
        End Get
        Set(ByVal Value As String)
            m_DesignName = Value
            m_LocalCacheFile = Globals.ClientTempDirectory & m_DesignName & ".cache"
        End Set
    End Property

    Public Property ExeFile() As String
        Get
            Return m_ExeFile
        End Get
        Set(ByVal Value As String)
            m_ExeFile = Value
        End Set
    End Property

    Public Property JobControlFile() As String
        Get
            Return m_JobControlFile
        End Get
        Set(ByVal Value As String)
            m_JobControlFile = Value
        End Set
    End Property

    Public Property JobLogFile() As String
        Get
            Return m_JobLogFile
        End Get
        Set(ByVal Value As String)
            m_JobLogFile = Value
        End Set
    End Property

    Public Property JobStatusFile() As String
        Get
            Return m_JobStatusFile
        End Get
        Set(ByVal Value As String)
            m_JobStatusFile = Value
        End Set
    End Property

    Public Property JobStatisticsFile() As String
        Get
            Return m_JobStatisticsFile
        End Get
        Set(ByVal Value As String)
            m_JobStatisticsFile = Value
        End Set
    End Property

    Public Property CacheTimeoutInSeconds() As Long
        Get
            Return m_CacheTimeoutInSeconds
        End Get
        Set(ByVal Value As Long)
            m_CacheTimeoutInSeconds = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object although it returns the current cache file path string. After a failed
    ''' delete this may be a counter-numbered name.
    ''' </summary>
    Public ReadOnly Property LocalCacheFile() As Object
        Get
            Return m_LocalCacheFile
        End Get
    End Property

    ''' <summary>
    ''' Column layout used by LoadCacheFile to turn the cache file text into DataTable columns; it
    ''' must be set before data arrives.
    ''' </summary>
    Public Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
        Get
            Return m_Fs
        End Get
        Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
            m_Fs = Value
        End Set
    End Property

#End Region

#Region " Private Routines "

    ''' <summary>
    ''' Shows the server login dialog modally, filled from the global credentials, server address,
    ''' port and wait time. It keeps the dialog's connection object when the dialog reports success.
    ''' A failed connection raises an exception that is caught here and shown in a message box,
    ''' leaving m_IsConnected False and m_Conn unchanged.
    ''' </summary>
    Private Sub GetConnection()
        Try
            Dim bFailed As Boolean = False

            m_IsConnected = False

            'Get the Server Socket Connection - Just the form
            si = New PelreTo.PririRia.CRServerInterface()
            si.UserName = Globals.CurrentUsername
            si.Password = Globals.CurrentPassword
            si.ServerName = Globals.ServerIPAddress
            si.Port = Globals.ServerPort
            si.Timeout = Globals.ServerWaitTime
            ' ShowDialog blocks until the dialog closes, so ConnectionValid is read only after the
            ' user has finished connecting.
            si.ShowDialog()

            If si.ConnectionValid Then
                m_Conn = si.ConnectionObject
                m_ServerWaitTime = Globals.ServerWaitTime
            Else
                Throw New Exception("Server Object returned .ConnectionValid = False" & vbCrLf & "The server may not be running, or an invalid server address was given.")
            End If

            If bFailed = False Then
                m_IsConnected = True
            Else
                m_IsConnected = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Error")
        End Try


    End Sub


    ''' <summary>
    ''' Detaches the grid's data source before closing, so the grid lets go of the DataTable bound
    ''' by LoadCacheFile.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If Not (Me.ug Is Nothing) Then
            If Not (Me.ug.DataSource Is Nothing) Then
                Me.ug.DataSource = Nothing
            End If
        End If
        Me.Close()
    End Sub

#End Region

#Region " Timer Events "

    ''' <summary>
    ''' Runs once: the timer is switched off on entry and again in Finally, so a failure in the
    ''' first load can't retrigger it. Passes True as StartJob so the server is asked to run the
    ''' cache job, then fetches the first block. It selects the first cell and copies the paging
    ''' range into the From/To boxes. Any exception here is ignored.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Me.Timer1.Enabled = False
            Me.LoadCacheBlock(1, 500, True)
            Me.GridGotoFirstRow()
            If Not Me.ug.ActiveRow Is Nothing Then
                If Me.ug.ActiveRow.Cells.Count > 0 Then
                    Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell = Me.ug.ActiveRow.Cells(0)
                    Me.ug.ActiveCell = cell
                    Me.ug.ActiveCell.Selected = True
                    Me.ug.Focus()
                End If
            End If
            Me.txtFrom.Value = m_PageMath.Start
            txtTo.Value = m_PageMath.End
        Catch
        Finally
            Me.Timer1.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Requests one range of cache rows from the server and shows it. A RemoteCacheObject is filled
    ''' from this form's job settings plus the range and run flag, then wrapped in an
    ''' ADMIN_PROCESSCACHEJOB command. It is sent through a modal send-and-wait form that waits for
    ''' a PROCESSCACHEJOB reply. A reply carrying a RemoteCacheObject is written to the local cache
    ''' file, the status and count labels are updated, and LoadCacheFile rebinds the grid. Timeouts
    ''' and other replies leave the grid as it was.
    ''' </summary>
    Private Sub LoadCacheBlock(ByVal StartBlock As Long, ByVal EndBlock As Long, ByVal StartJob As Boolean)
        Try
            Dim rcf As New PelreTo.PririRia.CRSendAndWaitForm(m_Conn, m_ServerWaitTime)
            Dim rco As New PelreTo.PririRia.RemoteCacheObject
            rco.BlockSize = m_BlockSize
            rco.CacheFile = m_CacheFile
            rco.CachePath = m_CachePath
            rco.DesignName = m_DesignName
            rco.ExeFile = m_ExeFile
            rco.JobControlFile = m_JobControlFile
            rco.JobStatusFile = m_JobStatusFile
            rco.JobStatisticsFile = m_JobStatisticsFile
            rco.BlockStart = StartBlock
            rco.BlockEnd = EndBlock
            rco.RunJobFlag = StartJob
            ' An empty stream goes out with the request; the reply brings back its own stream
            ' holding the block's text.
            rco.MemStream = New System.IO.MemoryStream
            rco.TimeoutInSeconds = m_CacheTimeoutInSeconds

            Dim pc As New PelreTo.PririRia.CRProcessCommand("ADMIN_PROCESSCACHEJOB", PelreTo.PririRia.CRProcessCommand.CRCommandState.Request)
            pc.ObjectToProcess = rco

            rcf.SendObject = pc
            rcf.SendOnShowDialog = True
            rcf.ExpectedReturnCommand = "PROCESSCACHEJOB"
            ' SendOnShowDialog makes the form send the command as soon as it is shown. ShowDialog
            ' returns only after a reply or a timeout.
            rcf.ShowDialog()

            If rcf.TimedOutFlag = False Then
                If Not rcf.ReturnObject Is Nothing Then
                    If TypeOf rcf.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                        If TypeOf CType(rcf.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.RemoteCacheObject Then
                            rco = Nothing
                            ' The request object is replaced by the one the server returned, which
                            ' carries the data, the completion flag and the running total.
                            rco = CType(CType(rcf.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.RemoteCacheObject)
                            ' Clearing the old local file first means the write below goes to a
                            ' free path. If the old file is locked, a new numbered path is chosen
                            ' instead.
                            Me.ValidateLocalCacheFile()

                            If Not (rco Is Nothing) Then
                                If Not (rco.MemStream Is Nothing) Then
                                    Dim t As New XDoc.AldaZo.TextHelperFunctions
                                    ' Code page 1252 here must match the encoding used by
                                    ' PreProcessCacheFile and GetDataTable, or non-ASCII
                                    ' characters would be read back differently.
                                    t.WriteMemStreamToFile(m_LocalCacheFile, System.Text.Encoding.GetEncoding(1252), rco.MemStream)
                                    t = Nothing
                                End If

                                ' IsComplete False means the job is still producing rows, so the
                                ' total stored in the paging object and shown in the label is only
                                ' the count so far.
                                If rco.IsComplete = False Then
                                    Me.lblStatus.Text = "Status: Running"
                                Else
                                    Me.lblStatus.Text = "Status: Finished"
                                End If
                                m_PageMath.Total = rco.CurrentTotal
                                Me.lblRecCount.Text = "Current Record Count: " & CStr(rco.CurrentTotal)
                            End If
                            Me.LoadCacheFile()
                        End If
                    End If
                End If
            End If
            ' On every path that doesn't throw, the send-and-wait form is reset, unhooked and
            ' disposed, whether or not a usable reply came back.
            rcf.Reset(m_Conn, m_ServerWaitTime)
            rcf.UnHookEvents()
            rcf.Dispose()
            rcf = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Viewer")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the range typed into the From and To boxes without restarting the job (StartJob
    ''' False), then selects the first cell. Errors are ignored here, while LoadCacheBlock shows its
    ''' own.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            LoadCacheBlock(Convert.ToInt64(Me.txtFrom.Value), Convert.ToInt64(txtTo.Value), False)
            Me.GridGotoFirstRow()
            If Not Me.ug.ActiveRow Is Nothing Then
                If Me.ug.ActiveRow.Cells.Count > 0 Then
                    Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell = Me.ug.ActiveRow.Cells(0)
                    Me.ug.ActiveCell = cell
                    Me.ug.ActiveCell.Selected = True
                    Me.ug.Focus()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " File Routines "

    ''' <summary>
    ''' Makes sure m_LocalCacheFile names a file that can be written. An existing file is deleted.
    ''' If the delete throws, for example because another process still holds the file, the counter
    ''' is bumped and a new name is built. With DesignName "Sales" and counter 1, the next path is
    ''' the temp directory plus "Sales2.cache". A missing or empty path also falls through to the
    ''' numbered name.
    ''' </summary>
    Private Sub ValidateLocalCacheFile()
        Dim bFile As Boolean = False

        If Not (m_LocalCacheFile Is Nothing) Then
            If m_LocalCacheFile <> "" Then
                If System.IO.File.Exists(m_LocalCacheFile) = True Then
                    Try
                        System.IO.File.Delete(m_LocalCacheFile)
                        bFile = True
                    Catch
                        bFile = False
                    End Try
                Else
                    bFile = True
                End If
            End If
        End If

        If bFile = False Then
            m_CacheFileCounter = m_CacheFileCounter + 1
            m_LocalCacheFile = Globals.ClientTempDirectory & DesignName & CStr(m_CacheFileCounter).Trim & ".cache"
        End If

    End Sub

    ''' <summary>
    ''' Cleans the local cache file of blank lines, then parses it into a DataTable using the column
    ''' layout, the timeout and the wrap-strings option. The result is bound to the grid. Parse
    ''' errors are shown in a message box and the previous binding stays.
    ''' </summary>
    Private Sub LoadCacheFile()
        Dim t As New XDoc.AldaZo.TextHelperFunctions
        Dim dt As DataTable
        Try
            PreProcessCacheFile(m_LocalCacheFile, System.Text.Encoding.GetEncoding(1252))

            dt = t.GetDataTable(m_Fs, System.Text.Encoding.GetEncoding(1252), m_LocalCacheFile, m_CacheTimeoutInSeconds, chkWrapStrings.Checked)
            Me.ug.DataSource = dt
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites sFile with every empty or whitespace-only line removed. Kept lines go to a scratch
    ''' file named cache.txt in the same folder, which is then copied back over sFile. Any exception
    ''' is swallowed and Finally closes whatever streams are still open. On a failure before the
    ''' copy, sFile is left unchanged.
    ''' </summary>
    Private Sub PreProcessCacheFile(ByVal sFile As String, ByVal en As System.Text.Encoding)                ' removes empty lines
        Dim fsIn As System.IO.FileStream
        Dim fsOut As System.IO.FileStream
        Dim MyLine As String
        Dim myCount As Long
        Dim sr As System.IO.StreamReader
        Dim sw As System.IO.StreamWriter

        Try

            Dim sPath As String = ExtractFilePath(sFile)

            fsIn = New System.IO.FileStream(sFile, IO.FileMode.Open)
            ' The scratch file is opened with CreateNew, which throws if the file already exists,
            ' so any leftover copy from an earlier run is deleted first.
            If System.IO.File.Exists(sPath & "cache.txt") = True Then
                If System.IO.File.Exists(sPath & "cache.txt") = True Then
                    System.IO.File.Delete(sPath & "cache.txt")
                End If
            End If

            'Strip off empty lines and write to a temp file
            fsOut = New System.IO.FileStream(sPath & "cache.txt", IO.FileMode.CreateNew)
            sr = New System.IO.StreamReader(fsIn, en)
            sw = New System.IO.StreamWriter(fsOut, en)

            myCount = 0
            ' Peek returns -1 at the end of the stream, so the loop reads until every line has
            ' been consumed. A line such as "   " is dropped, while "  x" is kept unchanged.
            Do While sr.Peek > -1
                MyLine = sr.ReadLine
                myCount += 1
                If Not MyLine Is Nothing AndAlso Not MyLine.Trim = "" Then
                    sw.WriteLine(MyLine)
                End If
            Loop
            sw.Flush()

            ' All streams are closed before the copy, so neither file is still held open when
            ' File.Copy overwrites sFile. The variables are cleared so Finally doesn't close them
            ' a second time.
            If Not (sr Is Nothing) Then
                sr.Close()
                sr = Nothing
            End If

            If Not (sw Is Nothing) Then
                sw.Close()
                sw = Nothing
            End If

            If Not (fsIn Is Nothing) Then
                fsIn.Close()
                fsIn = Nothing
            End If

            If Not (fsOut Is Nothing) Then
                fsOut.Close()
                fsOut = Nothing
            End If

            System.IO.File.Copy(sPath & "cache.txt", sFile, True)

        Catch ex As Exception

        Finally
            If Not (sr Is Nothing) Then
                sr.Close()
                sr = Nothing
            End If

            If Not (sw Is Nothing) Then
                sw.Close()
                sw = Nothing
            End If

            If Not (fsIn Is Nothing) Then
                fsIn.Close()
                fsIn = Nothing
            End If

            If Not (fsOut Is Nothing) Then
                fsOut.Close()
                fsOut = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the folder part of a path, ending in a backslash, by scanning back to the last
    ''' backslash: C:\Temp\Job.cache gives C:\Temp\. Nothing returns an empty string.
    ''' </summary>
    Private Function ExtractFilePath(ByVal FullPath As String) As String

        Dim i As Integer

        If FullPath Is Nothing Then
            Return ""
        End If
        If FullPath Is "" Then
            Return ""
        End If

        Try
            ExtractFilePath = FullPath
            For j As Integer = ExtractFilePath.Length - 1 To 0 Step -1
                If ExtractFilePath.Chars(j) = "\" Then
                    i = j
                    Exit For
                End If
            Next j

            ExtractFilePath = FullPath.Substring(0, i + 1)
        Catch ex As Exception
            ExtractFilePath = ""
        Finally
        End Try

        ' Adds a trailing backslash when the extracted part doesn't already end with one, so
        ' callers can append a file name directly.
        If Not ExtractFilePath.Chars(ExtractFilePath.Length - 1) = "\" Then
            ExtractFilePath = ExtractFilePath & "\"
        End If

        Return ExtractFilePath

    End Function

#End Region

#Region " Navigation Methods "

    ''' <summary>
    ''' Activates the first grid row without leaving it selected; callers then select its first cell
    ''' themselves. Does nothing when the grid has no rows, and swallows any grid error.
    ''' </summary>
    Public Sub GridGotoFirstRow()
        Try
            If Not (Me.ug.Rows Is Nothing) Then
                If Me.ug.Rows.Count > 0 Then
                    Me.ug.ActiveRow = Me.ug.Rows(0)
                    Me.ug.ActiveRow.Selected = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Activates the last grid row. With more than 20 rows it first activates the row 20 above the
    ''' last: for 500 rows it goes to index 479 and then to index 499. With 20 or fewer rows it goes
    ''' straight to the last row.
    ''' </summary>
    Public Sub GridGotoLastRow()
        Try
            If Not (Me.ug.Rows Is Nothing) Then
                If Me.ug.Rows.Count > 0 Then
                    If Me.ug.Rows.Count > 20 Then
                        Me.ug.ActiveRow = Me.ug.Rows(Me.ug.Rows.Count - 21)
                        Me.ug.ActiveRow.Selected = False
                    End If
                    Me.ug.ActiveRow = Me.ug.Rows(Me.ug.Rows.Count - 1)
                    Me.ug.ActiveRow.Selected = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


#End Region

#Region " Events "

    ''' <summary>
    ''' Replaces the grid's default handling of Home, End and the arrow keys with explicit row and
    ''' cell actions. Each of these keys is marked handled so it is not processed twice; other keys
    ''' pass through unchanged.
    ''' </summary>
    Private Sub ug_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyDown
        Select Case e.KeyValue
            Case Keys.Home
                Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.FirstRowInBand, False, False)
                e.Handled = True
            Case Keys.End
                Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.LastRowInBand, False, False)
                e.Handled = True
            Case Keys.Up
                Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.AboveCell, False, False)
                e.Handled = True
            Case Keys.Down
                Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.BelowCell, False, False)
                e.Handled = True
            Case Keys.Right
                Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.NextCell, False, False)
                e.Handled = True
            Case Keys.Left
                Me.ug.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.PrevCell, False, False)
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Pages through the cache when the user moves past either end of the loaded block. A key
    ''' released while the active cell is on the last row moves the range forward, loads the next
    ''' block and selects its first row. On the first row, the range moves back, the previous block
    ''' loads and its last row is selected. KeyUp runs after KeyDown has moved the cell, so these
    ''' checks see the new position.
    ''' </summary>
    Private Sub ug_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ug.KeyUp
        If Not Me.ug.ActiveCell Is Nothing Then
            If Not Me.ug.ActiveCell.Row.HasNextSibling() Then
                m_PageMath.PageForward()
                LoadCacheBlock(m_PageMath.Start, m_PageMath.End, False)
                Me.GridGotoFirstRow()
                If Not Me.ug.ActiveRow Is Nothing Then
                    If Me.ug.ActiveRow.Cells.Count > 0 Then
                        Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell = Me.ug.ActiveRow.Cells(0)
                        Me.ug.ActiveCell = cell
                        Me.ug.ActiveCell.Selected = True
                        Me.ug.Focus()
                    End If
                End If

                ' The From/To boxes are refreshed to the new range, so Refresh reloads the page
                ' now shown.
                Me.txtFrom.Value = m_PageMath.Start
                Me.txtTo.Value = m_PageMath.End
            ElseIf (Me.ug.ActiveCell IsNot Nothing) AndAlso (Not Me.ug.ActiveCell.Row.HasPrevSibling()) AndAlso (m_PageMath.Start > 1) Then
                m_PageMath.PageBack()
                LoadCacheBlock(m_PageMath.Start, m_PageMath.End, False)
                Me.GridGotoLastRow()
                If Not Me.ug.ActiveRow Is Nothing Then
                    If Me.ug.ActiveRow.Cells.Count > 0 Then
                        Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell = Me.ug.ActiveRow.Cells(0)
                        Me.ug.ActiveCell = cell
                        Me.ug.ActiveCell.Selected = True
                        Me.ug.Focus()
                    End If
                End If

                Me.txtFrom.Value = m_PageMath.Start
                Me.txtTo.Value = m_PageMath.End
            End If
        End If
    End Sub

    ''' <summary>
    ''' Previews printing of the rows currently bound to the grid, which is only the loaded block.
    ''' </summary>
    Private Sub btnPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintPreview.Click
        Me.ug.PrintPreview()
    End Sub


    ''' <summary>
    ''' Asks the server for the job's log. A simple message naming the log file, with the design
    ''' name in UDF1, is sent as ADMIN_REQUESTJOBLOG and a PROCESSREQUESTLOG reply is awaited. If
    ''' the reply carries a log event collection, it is shown in a modal LogViewer given the same
    ''' design, log file and connection. Timeouts and other replies show nothing.
    ''' </summary>
    Private Sub btnLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLog.Click
        Dim rcf As New PelreTo.PririRia.CRSendAndWaitForm(m_Conn, m_ServerWaitTime)
        Dim msg As New PelreTo.PririRia.CRSimpleMessage(m_JobLogFile)
        msg.UDF1 = m_DesignName
        Dim pc As New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBLOG", PelreTo.PririRia.CRProcessCommand.CRCommandState.Request)
        pc.ObjectToProcess = msg
        rcf.SendObject = pc
        rcf.SendOnShowDialog = True
        rcf.ExpectedReturnCommand = "PROCESSREQUESTLOG"
        rcf.ShowDialog()

        If rcf.TimedOutFlag = False Then
            If Not rcf.ReturnObject Is Nothing Then
                If TypeOf rcf.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                    If TypeOf CType(rcf.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is LanraTor.LanraTor.CRLogEventCollection Then
                        Dim le As LanraTor.LanraTor.CRLogEventCollection = CType(CType(rcf.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRLogEventCollection)
                        If Not le Is Nothing Then
                            Dim lv As New SoltaRix.LogViewer(m_DesignName, m_JobLogFile, m_Conn, Globals.ServerWaitTime)
                            lv.LogEvents = le
                            lv.ShowDialog()
                            lv.Dispose()
                            lv = Nothing
                        End If
                    End If
                End If
            End If
        End If
        rcf.Reset(m_Conn, m_ServerWaitTime)
        rcf.UnHookEvents()
        rcf.Dispose()
        rcf = Nothing
    End Sub

#End Region

#Region " InitializedLayout Event"

    ''' <summary>
    ''' Styles each column of the bound DataTable as the grid lays it out. Grid columns are looked
    ''' up by the upper-cased column name, and each header is set to that name. Text is trimmed with
    ''' an ellipsis and centred vertically. Int16, Int32, Int64, Decimal and Double columns are
    ''' right-aligned; Boolean, String and every other type are left-aligned. The data source is
    ''' cast to DataTable, so this relies on LoadCacheFile having bound one.
    ''' </summary>
    Private Sub ug_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles ug.InitializeLayout
        Dim dc As System.Data.DataColumn
        Dim sType As String

        For Each dc In CType(ug.DataSource, DataTable).Columns
            e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Default
            e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).Header.Caption = dc.ColumnName.ToUpper

            e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter

            sType = dc.DataType.ToString()
            Select Case sType
                Case "System.Int64"
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                Case "System.Boolean"
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
                Case "System.String"
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
                Case "System.Decimal"
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                Case "System.Double"
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                Case "System.Int32"
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                Case "System.Int16"
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right
                Case Else
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
                    e.Layout.Bands(0).Columns(dc.ColumnName.ToUpper).CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            End Select
        Next
    End Sub

#End Region

End Class
