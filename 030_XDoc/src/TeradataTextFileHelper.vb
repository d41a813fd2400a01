' A dialog that edits the load-file settings (path, delimiter and whether the first line holds
' column headers) of a passed-in icon object and previews a sample of that file taken from the
' server. The constructor and LoadSettings copy the icon's values into the controls, and
' ApplySettings writes them back. Define Sample sends a SENDSAMPLETEXTFILE request through the
' CRSendAndWait object built in Load. The reply reaches ServerResponse, which hands the returned
' lines to ProcessDefineTextGrid. That method writes the lines to a temp file, has
' TextHelperFunctions guess a structure, and binds the parsed table to the grid. The send-and-wait
' object exists only between Load and FormClosing, and is Reset after each sample reply and each
' timeout.
Imports PelreTo.PririRia
Imports CRFs.CRStructure
Imports XDoc.AldaZo

Public Class TeradataTextFileHelper

    ''' <summary>
    ''' Created in Load with this form's response and timeout callbacks, and released in
    ''' FormClosing; every other method that uses it assumes Load has already run.
    ''' </summary>
    Private m_SendAndWait As PelreTo.PririRia.CRSendAndWait

    ''' <summary>
    ''' Replaced by the best-guess structure each time a sample is processed, and returned by
    ''' SelectedFileStructure; until then it is the empty instance created here.
    ''' </summary>
    Private tmpFs As New CRFileStructure
    Private MyConnection As SmartConnection
    Private ServerWaitTime As Integer
    ''' <summary>
    ''' The icon being edited; settings are read from and written to it only when it is one of the
    ''' four icon types tested below, otherwise the controls keep their designer values and
    ''' ApplySettings changes nothing.
    ''' </summary>
    Private obj As Object
    Private HelpPath As String
    Private m_OrigPath As String
    ''' <summary>
    ''' True only after OK; Load and Cancel set it to False, so a caller reads Status after the
    ''' dialog closes to learn whether the settings were applied.
    ''' </summary>
    Private m_Status As Boolean

    ''' <summary>
    ''' Only path and delimiter are copied here; the header checkbox is set later by LoadSettings in
    ''' Load. Conn and WaitTime are kept for the send-and-wait object and the server file dialog.
    ''' </summary>
    Public Sub New(ByRef TDObject As Object, ByVal Conn As SmartConnection, ByVal WaitTime As Integer)
        'This call is required by the Windows Form Designer.

        InitializeComponent()
        obj = TDObject
        ' Each icon type exposes the same LoadFile and DelimiterChar members, so the same copy is
        ' repeated once per type.
        If TypeOf obj Is TDFLSACRObjectIcon Then
            m_OrigPath = CType(obj, TDFLSACRObjectIcon).LoadFile
            txtFilePath.Text = CType(obj, TDFLSACRObjectIcon).LoadFile
            txtDelimiter.Text = CType(obj, TDFLSACRObjectIcon).DelimiterChar
        End If
        If TypeOf obj Is TDFLCRObjectIcon Then
            m_OrigPath = CType(obj, TDFLCRObjectIcon).LoadFile
            txtFilePath.Text = CType(obj, TDFLCRObjectIcon).LoadFile
            txtDelimiter.Text = CType(obj, TDFLCRObjectIcon).DelimiterChar
        End If
        If TypeOf obj Is TDMLSACRObjectIcon Then
            m_OrigPath = CType(obj, TDMLSACRObjectIcon).LoadFile
            txtFilePath.Text = CType(obj, TDMLSACRObjectIcon).LoadFile
            txtDelimiter.Text = CType(obj, TDMLSACRObjectIcon).DelimiterChar
        End If
        If TypeOf obj Is TDMLCRObjectIcon Then
            m_OrigPath = CType(obj, TDMLCRObjectIcon).LoadFile
            txtFilePath.Text = CType(obj, TDMLCRObjectIcon).LoadFile
            txtDelimiter.Text = CType(obj, TDMLCRObjectIcon).DelimiterChar
        End If

        MyConnection = Conn
        ServerWaitTime = WaitTime

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Undoes what Load set up, removing the ServerClosed handler added there before dropping the
    ''' reference.
    ''' </summary>
    Private Sub TeradataTextFileHelper_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_SendAndWait.UnHookEvents()
        RemoveHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
        m_SendAndWait = Nothing
    End Sub

    Private Sub TeradataTextFileHelper_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        m_Status = False
        ' ServerResponse and ServerTimeout are passed as callbacks, so server replies and
        ' client-side timeouts arrive at those methods rather than as return values of Send.
        m_SendAndWait = New PelreTo.PririRia.CRSendAndWait(MyConnection, ServerWaitTime, AddressOf ServerResponse, AddressOf ServerTimeout)
        AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
        ' Runs after the constructor and is what sets the header checkbox from RecordStartAt.
        LoadSettings()
    End Sub

    Public ReadOnly Property SelectedFileStructure() As CRFs.CRStructure.CRFileStructure
        Get
            Return tmpFs
        End Get
    End Property

    Public Property LoadFile() As String
        Get
            Return txtFilePath.Text
        End Get
        Set(ByVal value As String)
            txtFilePath.Text = value
        End Set
    End Property

    ''' <summary>
    ''' ApplySettings turns this checkbox into RecordStartAt 2 when checked and 1 when not.
    ''' </summary>
    Public Property ContainsColumnHeaders() As Boolean
        Get
            Return chkColumnHeaders.Checked
        End Get
        Set(ByVal value As Boolean)
            chkColumnHeaders.Checked = value
        End Set
    End Property

    Public ReadOnly Property Status() As Boolean
        Get
            Return m_Status
        End Get
    End Property

    ''' <summary>
    ''' Only CRProcessCommand replies are acted on; any other object, or any other command string,
    ''' is ignored and leaves the wait cursor as it is.
    ''' </summary>
    Public Sub ServerResponse(ByVal obj As Object)
        'Here is where you do something with the response
        If TypeOf obj Is PelreTo.PririRia.CRProcessCommand Then
            Dim ResponseCommand As PelreTo.PririRia.CRProcessCommand = CType(obj, PelreTo.PririRia.CRProcessCommand)

            Select Case ResponseCommand.Command
                Case "PROCESSSAMPLETEXTFILE"
                    ' ProcessDefineTextGrid restores the cursor and resets the send-and-wait
                    ' object itself in its Finally block.
                    ProcessDefineTextGrid(ResponseCommand.ObjectToProcess)
                Case "PROCESSSERVERERROR"
                    Me.Cursor = Cursors.Default
                    BuildServerErrorMessage(ResponseCommand.ObjectToProcess)

            End Select
        End If
    End Sub

    Public Sub ServerTimeout()
        'SEND NOTICE THAT THE WAIT TIMER ON THE CLIENT HAS EXPIRED
        ' YOU SHOULD DECIDE HOW TO DEAL WITH THIS - 
        ' THE TIME PERIOD FOR CLIENT SERVER WAIT TIME IS CLIENT SIDE TIMEOUT.
        ' BASED ON PROPERTY - ServerWaitTime - SET ON CONSTRUCTOR

        Me.Cursor = Cursors.Default
        MsgBox("Timed out waiting for Server")
        ' Rebuilt with the same connection and wait time so that Define Sample can issue a fresh
        ' request after the timeout.
        m_SendAndWait.Reset(MyConnection, ServerWaitTime)
    End Sub

    ''' <summary>
    ''' Only restores the cursor and informs the user; unlike ServerTimeout it does not reset the
    ''' send-and-wait object.
    ''' </summary>
    Public Sub ServerConnectionClosed()
        Me.Cursor = Cursors.Default
        MsgBox("Server Connection Closed!")

    End Sub

    Private Sub ProcessDefineTextGrid(ByVal obj As Object)
        Dim tmpStream As System.IO.FileStream = Nothing
        Dim tmpWriter As System.IO.StreamWriter = Nothing
        ' GetTempFileName creates an empty file, which is why FileMode.Open below succeeds; the
        ' file is deleted in the Finally block.
        Dim tmpFile As String = System.IO.Path.GetTempFileName
        Dim BytePointer As Long
        Dim TextArray As String()
        Dim TextFunctions As New TextHelperFunctions

        Try

            tmpStream = New System.IO.FileStream(tmpFile, System.IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
            tmpWriter = New System.IO.StreamWriter(tmpStream, System.Text.Encoding.UTF8)
            Dim TempFileInfo As New System.IO.FileInfo(tmpFile)

            Me.Cursor = Cursors.Default
            ' A missing reply is turned into a two-slot array whose first slot holds an error
            ' text, so the error check below reports it like a server error.
            If Not obj Is Nothing Then
                TextArray = CType(obj, String())
            Else
                ReDim TextArray(1)
                TextArray(0) = "ERROR: Object is empty or does not exist"
            End If

            ' CHECK FOR ERRORS
            If InStr(TextArray(0), "ERROR:") Then
                ' Matches both the empty-reply text above and server messages about a missing
                ' file, and adds a hint to set the path first.
                If InStr(TextArray(0), "not exist") Then
                    MsgBox(TextArray(0) & vbCrLf & "Define the file and path in properties first", MsgBoxStyle.Exclamation, "Server Error")
                Else
                    MsgBox(TextArray(0), MsgBoxStyle.Exclamation, "Server Error")
                End If

                ' Leaving here still runs the Finally block, so the cursor and send-and-wait are
                ' reset and the temp file is deleted.
                Exit Sub
            End If

            ' The server's sample array (GetSampleData) is one slot longer than the lines it read,
            ' and that last slot is Nothing, so the loop stops one short of the upper bound.
            For BytePointer = 0 To TextArray.GetUpperBound(0) - 1
                ' For example, with three lines read the upper bound is 3 and indices 0 to 2 are
                ' written.
                tmpWriter.WriteLine(TextArray(BytePointer))
            Next

            ' The writer is flushed and closed before TextHelperFunctions reads the file by path,
            ' so every written line is on disk by then.
            Try
                If (Not tmpWriter Is Nothing) Then
                    tmpWriter.Flush()
                End If
            Catch ex As Exception
            Finally
                Try
                    If (Not tmpWriter Is Nothing) Then
                        tmpWriter.Close()
                        tmpWriter.Dispose()
                    End If
                Catch ex As Exception
                Finally
                    tmpWriter = Nothing
                End Try
            End Try

            Try
                If (Not tmpStream Is Nothing) Then
                    tmpStream.Close()
                    tmpStream.Dispose()
                End If
            Catch ex As Exception
            Finally
                tmpStream = Nothing
            End Try

            ' LETS DO THIS
            Dim dtSample As System.Data.DataTable = Nothing
            ' Clearing the grid and calling DoEvents lets the empty grid repaint before the file
            ' is parsed.
            DefineGrid.DataSource = dtSample
            Application.DoEvents()
            ' The structure is guessed first, and BuildDataTable then parses the same file using
            ' that structure, delimiter and header flag; tmpFs is replaced even if parsing later
            ' fails.
            tmpFs = TextFunctions.BuildBestGuessStructure(txtDelimiter.Text, chkColumnHeaders.Checked, tmpFile)
            dtSample = TextFunctions.BuildDataTable(txtDelimiter.Text, chkColumnHeaders.Checked, tmpFile, tmpFs)
            DefineGrid.DataSource = dtSample

            ' A non-blank ErrorString is shown only as a warning, after the grid has already been
            ' bound.
            If TextFunctions.ErrorString.Trim <> "" Then
                MsgBox(TextFunctions.ErrorString, MsgBoxStyle.Information, "Warning")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            Me.Cursor = Cursors.Default
            ' Runs on every exit path, including the early Exit Sub and caught exceptions.
            m_SendAndWait.Reset(MyConnection, ServerWaitTime)

            ' The writer and stream are still set here only if an exception occurred before the
            ' cleanup blocks above set them to Nothing.
            If Not tmpWriter Is Nothing Then
                Try
                    tmpWriter.Close()
                Catch ex As Exception
                Finally
                    tmpWriter = Nothing
                End Try
            End If

            If Not tmpStream Is Nothing Then
                Try
                    tmpStream.Close()
                Catch ex As Exception
                Finally
                    tmpStream = Nothing
                End Try
            End If

            ' A failed delete is ignored and leaves the temp file in place.
            If System.IO.File.Exists(tmpFile) Then
                Try
                    System.IO.File.Delete(tmpFile)
                Catch
                End Try
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Only sends the request; the reply is handled later in ServerResponse, which is also where
    ''' the wait cursor set after Send is cleared.
    ''' </summary>
    Private Sub RebuildDefineGrid()
        Try
            Dim ThisCommand As New PelreTo.PririRia.CRProcessCommand("SENDSAMPLETEXTFILE", PelreTo.PririRia.CRProcessCommand.CRCommandState.REQUEST)
            Dim SampleTextFile As New PelreTo.PririRia.CRSampleTextFile

            SampleTextFile.sFileName = txtFilePath.Text
            SampleTextFile.eEncoding = System.Text.Encoding.UTF8
            ' CLng throws on empty or non-numeric text such as "abc"; the Catch below then shows
            ' the message and nothing is sent.
            SampleTextFile.lNumRecords = CLng(txtGuessOnLines.Text)
            ThisCommand.ObjectToProcess = SampleTextFile
            m_SendAndWait.Send(ThisCommand)
            Me.Cursor = Cursors.WaitCursor

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' RecordStartAt is changed only when it is 2 or less. For example, 1 with headers checked
    ''' becomes 2, while 5 stays 5 whatever the checkbox says.
    ''' </summary>
    Private Sub ApplySettings()
        Try
            If TypeOf obj Is TDFLSACRObjectIcon Then
                CType(obj, TDFLSACRObjectIcon).LoadFile = txtFilePath.Text
                CType(obj, TDFLSACRObjectIcon).DelimiterChar = txtDelimiter.Text
                If CType(obj, TDFLSACRObjectIcon).RecordStartAt <= 2 Then
                    If chkColumnHeaders.Checked Then
                        CType(obj, TDFLSACRObjectIcon).RecordStartAt = 2
                    Else
                        CType(obj, TDFLSACRObjectIcon).RecordStartAt = 1
                    End If
                End If
            End If
            If TypeOf obj Is TDFLCRObjectIcon Then
                CType(obj, TDFLCRObjectIcon).LoadFile = txtFilePath.Text
                CType(obj, TDFLCRObjectIcon).DelimiterChar = txtDelimiter.Text
                If CType(obj, TDFLCRObjectIcon).RecordStartAt <= 2 Then
                    If chkColumnHeaders.Checked Then
                        CType(obj, TDFLCRObjectIcon).RecordStartAt = 2
                    Else
                        CType(obj, TDFLCRObjectIcon).RecordStartAt = 1
                    End If
                End If
            End If
            If TypeOf obj Is TDMLSACRObjectIcon Then
                CType(obj, TDMLSACRObjectIcon).LoadFile = txtFilePath.Text
                CType(obj, TDMLSACRObjectIcon).DelimiterChar = txtDelimiter.Text
                If CType(obj, TDMLSACRObjectIcon).RecordStartAt <= 2 Then
                    If chkColumnHeaders.Checked Then
                        CType(obj, TDMLSACRObjectIcon).RecordStartAt = 2
                    Else
                        CType(obj, TDMLSACRObjectIcon).RecordStartAt = 1
                    End If
                End If
            End If
            If TypeOf obj Is TDMLCRObjectIcon Then
                CType(obj, TDMLCRObjectIcon).LoadFile = txtFilePath.Text
                CType(obj, TDMLCRObjectIcon).DelimiterChar = txtDelimiter.Text
                If CType(obj, TDMLCRObjectIcon).RecordStartAt <= 2 Then
                    If chkColumnHeaders.Checked Then
                        CType(obj, TDMLCRObjectIcon).RecordStartAt = 2
                    Else
                        CType(obj, TDMLCRObjectIcon).RecordStartAt = 1
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' The checkbox is checked only when RecordStartAt is exactly 2; a value of 5 shows unchecked,
    ''' and ApplySettings will then leave that 5 alone.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            If TypeOf obj Is TDFLSACRObjectIcon Then
                txtFilePath.Text = CType(obj, TDFLSACRObjectIcon).LoadFile
                txtDelimiter.Text = CType(obj, TDFLSACRObjectIcon).DelimiterChar
                chkColumnHeaders.Checked = IIf(CType(obj, TDFLSACRObjectIcon).RecordStartAt = 2, True, False)
            End If
            If TypeOf obj Is TDFLCRObjectIcon Then
                txtFilePath.Text = CType(obj, TDFLCRObjectIcon).LoadFile
                txtDelimiter.Text = CType(obj, TDFLCRObjectIcon).DelimiterChar
                chkColumnHeaders.Checked = IIf(CType(obj, TDFLCRObjectIcon).RecordStartAt = 2, True, False)
            End If
            If TypeOf obj Is TDMLSACRObjectIcon Then
                txtFilePath.Text = CType(obj, TDMLSACRObjectIcon).LoadFile
                txtDelimiter.Text = CType(obj, TDMLSACRObjectIcon).DelimiterChar
                chkColumnHeaders.Checked = IIf(CType(obj, TDMLSACRObjectIcon).RecordStartAt = 2, True, False)
            End If
            If TypeOf obj Is TDMLCRObjectIcon Then
                txtFilePath.Text = CType(obj, TDMLCRObjectIcon).LoadFile
                txtDelimiter.Text = CType(obj, TDMLCRObjectIcon).DelimiterChar
                chkColumnHeaders.Checked = IIf(CType(obj, TDMLCRObjectIcon).RecordStartAt = 2, True, False)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Settings reach the icon before Status is set and the form closes.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ApplySettings()
        m_Status = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel does not undo values already written by ApplySettings during Define Sample.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Status = False
        Me.Close()
    End Sub

    Private Sub btnDefineSample_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefineSample.Click
        ' Writes the current path and delimiter to the icon before requesting the sample.
        ApplySettings()
        RebuildDefineGrid()
    End Sub

    Private Sub btnGetTextFileLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetTextFileLocation.Click
        Try
            Dim tmpServerFileDialogWindow As New XDoc.AldaZo.ServerFileDialog(MyConnection)
            Dim tmpRet As String
            tmpServerFileDialogWindow.ShowFiles = True
            tmpServerFileDialogWindow.ShowDialog()
            ' "CANCEL" is the dialog's cancel result; a cancelled, empty or blank selection leaves
            ' the current path unchanged.
            If (tmpServerFileDialogWindow.SelectedPath <> "CANCEL") Then
                tmpRet = tmpServerFileDialogWindow.SelectedPath
            End If
            If tmpRet Is Nothing Then tmpRet = ""
            If tmpRet.Trim = "" Then
                Exit Sub
            End If

            txtFilePath.Text = tmpRet

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try

    End Sub

End Class
