Imports System.IO
Imports PelreTo.PririRia

Namespace AldaZo
    ''' <summary>
    ''' Guesses the column layout of a text file: the first lines of the icon's file are read from
    ''' the server (SENDSAMPLETEXTFILE), and TextHelperFunctions builds the columns and a sample
    ''' from them with the delimiter and header settings shown, which start as the icon's. Guess
    ''' reads again with changed settings. On OK, ReturnStatus is True, SelectedFileStructure holds
    ''' the guessed columns and the settings used go back to the icon.
    ''' </summary>
    Public Class TextBestGuess

        Private m_Text As TextCRObjectIcon
        Private m_Conn As SmartConnection
        Private m_WaitTime As Integer
        Private m_Status As Boolean = False
        Private m_Fs As CRFs.CRStructure.CRFileStructure = Nothing
        Private m_SampleFile As String = ""

        Public Sub New(ByVal TextObject As TextCRObjectIcon, ByVal conn As SmartConnection, ByVal WaitTime As Integer)
            MyBase.New()
            InitializeComponent()
            m_Text = TextObject
            m_Conn = conn
            m_WaitTime = WaitTime
            txtLines.Text = "500"
            lblFile.Text = FilePath()
            Select Case m_Text.DelimiterType
                Case TextCRObjectIcon.DelimiterTypes.Tab : rdoTab.Checked = True
                Case TextCRObjectIcon.DelimiterTypes.Space : rdoSpace.Checked = True
                Case TextCRObjectIcon.DelimiterTypes.Other : rdoOther.Checked = True
                Case Else : rdoComma.Checked = True
            End Select
            txtOther.Text = m_Text.DelimiterTypeOther.ToString
            chkFirstRowColumnHeaders.Checked = m_Text.FirstRowColumnHeaders
        End Sub

        Public ReadOnly Property ReturnStatus() As Boolean
            Get
                Return m_Status
            End Get
        End Property

        Public ReadOnly Property SelectedFileStructure() As CRFs.CRStructure.CRFileStructure
            Get
                Return m_Fs
            End Get
        End Property

        Private Function FilePath() As String
            Dim p As String = If(m_Text.Path, "")
            If p <> "" AndAlso Not p.EndsWith("\") AndAlso Not p.EndsWith("/") Then p &= "\"
            Return p & If(m_Text.Filename, "")
        End Function

        Private Sub TextBestGuess_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            Guess(True)
        End Sub

        Private Sub btnGuess_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGuess.Click
            Guess(True)
        End Sub

        ''' <summary>
        ''' Reads the sample (again when asked) and rebuilds the column list and the sample grid
        ''' with the settings on screen. The icon's own settings are kept until OK.
        ''' </summary>
        Private Sub Guess(ByVal fetch As Boolean)
            If fetch Then
                If Not ReadSample() Then Exit Sub
            End If
            If m_SampleFile = "" Then Exit Sub
            Dim keepType As TextCRObjectIcon.DelimiterTypes = m_Text.DelimiterType
            Dim keepOther As Integer = m_Text.DelimiterTypeOther
            Dim keepHeaders As Boolean = m_Text.FirstRowColumnHeaders
            Dim thf As New TextHelperFunctions
            Try
                Me.Cursor = Cursors.WaitCursor
                ApplySettings()
                m_Fs = thf.BuildBestGuessStructure(m_Text, m_SampleFile)
                lstColumns.Items.Clear()
                If Not m_Fs Is Nothing Then
                    For Each c As CRFs.CRStructure.FileStructure In m_Fs
                        lstColumns.Items.Add(c.AliasColumnName & "  (" & c.Datatype & ")")
                    Next
                    grdSample.DataSource = thf.BuildDataTable(m_Text, m_SampleFile, m_Fs, True)
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Finally
                m_Text.DelimiterType = keepType
                m_Text.DelimiterTypeOther = keepOther
                m_Text.FirstRowColumnHeaders = keepHeaders
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub ApplySettings()
            If rdoTab.Checked Then
                m_Text.DelimiterType = TextCRObjectIcon.DelimiterTypes.Tab
            ElseIf rdoSpace.Checked Then
                m_Text.DelimiterType = TextCRObjectIcon.DelimiterTypes.Space
            ElseIf rdoOther.Checked Then
                m_Text.DelimiterType = TextCRObjectIcon.DelimiterTypes.Other
                m_Text.DelimiterTypeOther = CInt(Val(txtOther.Text))
            Else
                m_Text.DelimiterType = TextCRObjectIcon.DelimiterTypes.Comma
            End If
            m_Text.FirstRowColumnHeaders = chkFirstRowColumnHeaders.Checked
        End Sub

        ''' <summary>
        ''' Asks the server for the first lines of the file and writes them to a temporary file;
        ''' False (with a message) when the server reports an error or does not answer.
        ''' </summary>
        Private Function ReadSample() As Boolean
            Dim wait As CRSendAndWaitForm = Nothing
            Try
                If FilePath() = "" Then
                    MsgBox("Define the file and path in properties first", MsgBoxStyle.Exclamation, "Text File")
                    Return False
                End If
                Dim sample As New CRSampleTextFile
                sample.sFileName = FilePath()
                sample.eEncoding = m_Text.Encoding
                sample.lNumRecords = CLng(Math.Max(Val(txtLines.Text), 1))
                Dim cmd As New CRProcessCommand("SENDSAMPLETEXTFILE", CRProcessCommand.CRCommandState.Request)
                cmd.ObjectToProcess = sample
                wait = New CRSendAndWaitForm(m_Conn, m_WaitTime)
                wait.SendObject = cmd
                wait.SendOnShowDialog = True
                wait.ExpectedReturnCommand = "PROCESSSAMPLETEXTFILE"
                wait.ShowDialog()
                If wait.TimedOutFlag Then
                    MsgBox("Timed out waiting for the server", MsgBoxStyle.Exclamation, "Error")
                    Return False
                End If
                Dim lines() As String = Nothing
                If TypeOf wait.ReturnObject Is CRProcessCommand Then
                    lines = TryCast(CType(wait.ReturnObject, CRProcessCommand).ObjectToProcess, String())
                End If
                If lines Is Nothing OrElse lines.Length = 0 Then
                    MsgBox("The server sent no lines of the file", MsgBoxStyle.Exclamation, "Server Error")
                    Return False
                End If
                If InStr(lines(0), "ERROR") > 0 Then
                    MsgBox(lines(0), MsgBoxStyle.Exclamation, "Server Error")
                    Return False
                End If
                If m_SampleFile = "" Then m_SampleFile = Path.GetTempFileName
                Using sw As New StreamWriter(m_SampleFile, False, m_Text.Encoding)
                    For Each l As String In lines
                        If Not l Is Nothing Then sw.WriteLine(l)
                    Next
                End Using
                Return True
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
                Return False
            Finally
                If Not wait Is Nothing Then
                    wait.UnHookEvents()
                    wait.Dispose()
                End If
            End Try
        End Function

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            If m_Fs Is Nothing OrElse m_Fs.Count = 0 Then
                MsgBox("No columns could be guessed from the file", MsgBoxStyle.Information, Me.Text)
                Exit Sub
            End If
            ApplySettings()
            m_Status = True
            Me.Close()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            m_Status = False
            m_Fs = Nothing
            Me.Close()
        End Sub

        Private Sub TextBestGuess_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
            Try
                If m_SampleFile <> "" AndAlso File.Exists(m_SampleFile) Then File.Delete(m_SampleFile)
            Catch ex As Exception
            End Try
        End Sub

    End Class
End Namespace
