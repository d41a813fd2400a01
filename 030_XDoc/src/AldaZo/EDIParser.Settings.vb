Imports System.IO
Imports System.Text

Namespace AldaZo
Partial Public Class EDIParser
    Inherits System.Windows.Forms.Form
#Region "Undocumented Properties"
    ''' <summary>
    ''' Reads and writes the backing field directly. txtSchemaFile is filled from the field only on
    ''' Load.
    ''' </summary>
    Public Property SchemaPath() As String
        Get
            Return _currentSchemaPath
        End Get
        Set(ByVal Value As String)
            _currentSchemaPath = Value
        End Set
    End Property
    Public Property EDIEOLMarker() As String
        Get
            Return cboEOLMarker.Text
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Exit Property
            ' If the combo has no items yet, the value is dropped silently with no selection
            ' change and no message.
            If cboEOLMarker.Items Is Nothing OrElse cboEOLMarker.Items.Count = 0 Then Exit Property
            Try
                Select Case Value
                    Case "DOS"
                        cboEOLMarker.SelectedIndex = 0
                    Case "UNIX"
                        cboEOLMarker.SelectedIndex = 1
                    ' Any value other than "DOS" or "UNIX" selects index 2, which is treated as
                    ' "Other".
                    Case Else
                        cboEOLMarker.SelectedIndex = 2
                End Select
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
            End Try
        End Set
    End Property
    Public Property EDIEOLMarkerOther() As String
        Get
            Return txtEOLMarkerOther.Text
        End Get
        Set(ByVal Value As String)
            txtEOLMarkerOther.Text = Value
            ' The text must be a decimal character code. For example, "124" shows "|" in the
            ' preview label. Text that CInt cannot parse throws here, because this setter has no
            ' Try.
            If txtEOLMarkerOther.Text.Trim <> "" Then
                lblEOLChar.Text = Chr(CInt(txtEOLMarkerOther.Text.Trim))
            End If
        End Set
    End Property
    Public Property EDIDelimiter() As String
        Get
            Return cboDelimiters.Text
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Exit Property
            If cboDelimiters.Items Is Nothing OrElse cboDelimiters.Items.Count = 0 Then Exit Property
            Try
                Select Case Value
                    Case "Tab"
                        cboDelimiters.SelectedIndex = 0
                    Case "Space"
                        cboDelimiters.SelectedIndex = 1
                    Case "Comma"
                        cboDelimiters.SelectedIndex = 2
                    Case "Star"
                        ' Index 4 is "Star" and index 3 is "Other", so "Other" sits before "Star"
                        ' in the combo list. btnOK_Click matches on the item text, so reordering
                        ' the items changes what gets saved.
                        cboDelimiters.SelectedIndex = 4
                    Case Else '"Other"
                        cboDelimiters.SelectedIndex = 3
                End Select
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
            End Try
        End Set
    End Property
    Public Property EDIDelimiterOther() As String
        Get
            Return txtDelimiterOther.Text
        End Get
        Set(ByVal Value As String)
            txtDelimiterOther.Text = Value
            If txtDelimiterOther.Text.Trim <> "" Then
                lblDelimiterChar.Text = Chr(CInt(txtDelimiterOther.Text.Trim))
            End If
        End Set
    End Property
    Public Property TextEOLMarker() As String
        Get
            Return cboTextEOLMarker.Text
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Exit Property
            If cboTextEOLMarker.Items Is Nothing OrElse cboTextEOLMarker.Items.Count = 0 Then Exit Property
            Try
                Select Case Value
                    Case "DOS"
                        cboTextEOLMarker.SelectedIndex = 0
                    Case "UNIX"
                        cboTextEOLMarker.SelectedIndex = 1
                    ' The text EOL combo has no "Other" entry. Any value other than "DOS" or
                    ' "UNIX" falls back to DOS at index 0.
                    Case Else '"Other"
                        cboTextEOLMarker.SelectedIndex = 0
                End Select
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
            End Try
        End Set
    End Property
    Public Property TextDelimiter() As String
        Get
            Return cboTextDelimiter.Text
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Exit Property
            If cboTextDelimiter.Items Is Nothing OrElse cboTextDelimiter.Items.Count = 0 Then Exit Property
            Try
                Select Case Value
                    Case "Tab"
                        cboTextDelimiter.SelectedIndex = 0
                    Case "Space"
                        cboTextDelimiter.SelectedIndex = 1
                    Case "Comma"
                        cboTextDelimiter.SelectedIndex = 2
                    Case Else '"Other"
                        cboTextDelimiter.SelectedIndex = 3
                End Select
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
            End Try
        End Set
    End Property
    Public Property TextDelimiterOther() As String
        Get
            Return txtTextDelimiterOther.Text
        End Get
        Set(ByVal Value As String)
            txtTextDelimiterOther.Text = Value
            If txtTextDelimiterOther.Text.Trim <> "" Then
                lblTextDelimiterChar.Text = Chr(CInt(txtTextDelimiterOther.Text.Trim))
            End If
        End Set
    End Property
#End Region
#Region "Form Methods"
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim sb As New StringBuilder
        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
        ' This guarantees a trailing backslash so that "VISHelp.chm" can be appended directly.
        If HelpPath.Chars(HelpPath.Length - 1) <> "\"c Then
            HelpPath &= "\"
        End If
        Me.HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"
        cboViewMappingsAs.Items.Add("Elements to Column")
        cboViewMappingsAs.Items.Add("Column to Elements")
        cboViewMappingsAs.Items.Add("Show Output columns")
        cboViewMappingsAs.SelectedIndex = 0
        ' The reference table starts at 1, so code 0 is not listed.
        For i = 1 To 255
            sb.Append(i & vbTab & Chr(i) & vbNewLine)
        Next
        txtAscii.Text = sb.ToString
        txtSchemaFile.Text = _currentSchemaPath
        _message = Nothing
        Me.Text = _AppName
        ' In job mode the controls are filled from m_EDIInstance, and replication to the
        ' repository is hidden.
        If RunEngineAs = RunAsTypes.AsJob Then
            ' Assign each marker before its "Other" code. Setting SelectedIndex raises
            ' SelectedIndexChanged, and that handler resets the Other box to "0". Reversing the
            ' order would wipe the loaded code.
            Me.EDIEOLMarker = m_EDIInstance.EDIEOLMarker.ToString
            Me.EDIEOLMarkerOther = m_EDIInstance.EDIEOLMarkerOther
            Me.EDIDelimiter = m_EDIInstance.EDIDelimiterType.ToString
            Me.EDIDelimiterOther = m_EDIInstance.EDIDelimiterTypeOther
            Me.TextEOLMarker = m_EDIInstance.TextEOLMarker.ToString
            Me.TextDelimiter = m_EDIInstance.TextDelimiterType.ToString
            Me.TextDelimiterOther = m_EDIInstance.TextDelimiterTypeOther
            Me.btnReplicateToRepository.Visible = False
            Timer1.Enabled = True
        End If
        ' In local mode the tree context menu and the schema menu are enabled, and Apply is
        ' hidden.
        If RunEngineAs = RunAsTypes.AsLocal Then
            Me.sTree.ContextMenu = Me.cmnuTree
            Me.mnuSchemaDocument.Visible = True
            Me.btnApplySchemaChanges.Visible = False
            Me.btnReplicateToRepository.Visible = True
        End If
        ' These calls run after the job values are loaded. Any box whose combo is not "Other" is
        ' reset to "0", disabled, and has its preview label cleared.
        ValidateEDIEOLDelimiter()
        ValidateEDIDelimiter()
        ValidateTextDelimiter()
    End Sub
    Public Property LocalEDIFilePath() As String
        Get
            Return txtEDIFilePath.Text
        End Get
        Set(ByVal Value As String)
            txtEDIFilePath.Text = Value
        End Set
    End Property
    Public Property LocalTextFilePath() As String
        Get
            Return txtTextFile.Text
        End Get
        Set(ByVal Value As String)
            txtTextFile.Text = Value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If MsgBox("Save schema?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Save") = MsgBoxResult.Yes Then
            SaveLocalSchema()
        End If

        ' SaveLocalSchema above is offered in every mode. In job mode the dialog copies settings
        ' to m_EDIInstance and closes only when SaveCurrentSchema returns True. Otherwise the form
        ' stays open and the instance is left unchanged.
        If RunEngineAs = RunAsTypes.AsJob Then
            Try
                Dim code As Integer
                If cboEOLMarker.Text = "Other" Then code = CInt(txtEOLMarkerOther.Text)
                If cboDelimiters.Text = "Other" Then code = CInt(txtDelimiterOther.Text)
                If cboTextDelimiter.Text = "Other" Then code = CInt(txtTextDelimiterOther.Text)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
                Exit Sub
            End Try
            If SaveCurrentSchema() = True Then
                With m_EDIInstance
                    ' If the combo text matches no case, the instance keeps its previous EOL
                    ' settings. The same holds for the selects below.
                    Select Case cboEOLMarker.Text
                        Case "DOS"
                            .EDIEOLMarker = EDICRObjectIcon.EDIEOLMarkers.DOS
                            .EDIEOLMarkerOther = 0
                        Case "UNIX"
                            .EDIEOLMarker = EDICRObjectIcon.EDIEOLMarkers.UNIX
                            .EDIEOLMarkerOther = 0
                        Case "Other"
                            .EDIEOLMarker = EDICRObjectIcon.EDIEOLMarkers.Other
                            ' The Other box holds "0" unless "Other" is selected, because
                            ' ValidateEDIEOLDelimiter enforces this. So CInt here only sees user
                            ' input when "Other" is chosen.
                            .EDIEOLMarkerOther = CInt(txtEOLMarkerOther.Text)
                    End Select

                    Select Case cboDelimiters.Text
                        Case "Tab"
                            .EDIDelimiterType = EDICRObjectIcon.EDIDelimiterTypes.Tab
                            .EDIDelimiterTypeOther = 0
                        Case "Space"
                            .EDIDelimiterType = EDICRObjectIcon.EDIDelimiterTypes.Space
                            .EDIDelimiterTypeOther = 0
                        Case "Comma"
                            .EDIDelimiterType = EDICRObjectIcon.EDIDelimiterTypes.Comma
                            .EDIDelimiterTypeOther = 0
                        Case "Star"
                            .EDIDelimiterType = EDICRObjectIcon.EDIDelimiterTypes.Star
                            .EDIDelimiterTypeOther = 0
                        Case "Other"
                            .EDIDelimiterType = EDICRObjectIcon.EDIDelimiterTypes.Other
                            .EDIDelimiterTypeOther = CInt(txtDelimiterOther.Text)
                    End Select
                    ' Only DOS and UNIX exist for text EOL, and there is no Other code to store.
                    Select Case cboTextEOLMarker.Text
                        Case "DOS"
                            .TextEOLMarker = EDICRObjectIcon.TextEOLMarkers.DOS
                        Case "UNIX"
                            .TextEOLMarker = EDICRObjectIcon.TextEOLMarkers.UNIX
                    End Select
                    Select Case cboTextDelimiter.Text
                        Case "Tab"
                            .TextDelimiterType = EDICRObjectIcon.TextDelimiterTypes.Tab
                            .TextDelimiterTypeOther = 0
                        Case "Space"
                            .TextDelimiterType = EDICRObjectIcon.TextDelimiterTypes.Space
                            .TextDelimiterTypeOther = 0
                        Case "Comma"
                            .TextDelimiterType = EDICRObjectIcon.TextDelimiterTypes.Comma
                            .TextDelimiterTypeOther = 0
                        Case "Other"
                            .TextDelimiterType = EDICRObjectIcon.TextDelimiterTypes.Other
                            .TextDelimiterTypeOther = CInt(txtTextDelimiterOther.Text)
                    End Select
                    .LocalTestingEDIFile = txtEDIFilePath.Text
                    .LocalTestingTextFile = txtTextFile.Text
                End With
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub btnReplicateToRepository_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplicateToRepository.Click
        ' Replication needs an open schema path and an explicit Yes answer. The success message
        ' appears only when SaveCurrentSchemaToRepository returns True.
        If _currentSchemaPath.Trim = "" Then
            MsgBox("You must have an EDI schema open to perform this function", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If
        Dim s As String
        s = "This process will overwrite the existing EDI schema definition in the server's EDI repository database"
        s &= vbCrLf
        s &= "Are you sure you want to replicate this EDI schema?"
        Select Case MsgBox(s, _
                            MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                            "Warning")
            Case MsgBoxResult.No
                Exit Sub
        End Select
        Dim r As Boolean = SaveCurrentSchemaToRepository()

        If r Then MsgBox("Schema has been saved to the server repository", MsgBoxStyle.Information, "Results")

    End Sub
    Private Sub btnEDIFileEllipse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEDIFileEllipse.Click
        Dim dlg As OpenFileDialog

        dlg = New OpenFileDialog
        dlg.Title = "Select EDI File"
        ' The label says *.edi, but the pattern is *.*, so every file is listed.
        dlg.Filter = "EDI Files (*.edi)|*.*"
        If dlg.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            txtEDIFilePath.Text = dlg.FileName
            lblEDIFilePath.Text = txtEDIFilePath.Text
        End If
    End Sub
    Private Sub btnTextFileEllipse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextFileEllipse.Click
        Dim dlg As SaveFileDialog

        dlg = New SaveFileDialog
        dlg.Title = "Output Text File"
        dlg.Filter = "Text Files (*.txt)|*.*"
        ' Overwrite is only confirmed here. Nothing is written until the output file is produced
        ' elsewhere.
        dlg.OverwritePrompt = True
        If dlg.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            txtTextFile.Text = dlg.FileName
            lblTextFile.Text = dlg.FileName
        End If
    End Sub
    Private Sub txtEDIFilePath_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEDIFilePath.Leave
        lblEDIFilePath.Text = txtEDIFilePath.Text
    End Sub
    ''' <summary>
    ''' The text file label follows every edit. The EDI path label is refreshed only on Leave or
    ''' after browsing.
    ''' </summary>
    Private Sub txtTextFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTextFile.TextChanged
        lblTextFile.Text = txtTextFile.Text
    End Sub
    Private Sub txtTextFile_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextFile.Leave
        lblTextFile.Text = txtTextFile.Text
    End Sub
    Private Sub txtEDIFile_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEDIFile.KeyPress
        ' Discarding typed characters keeps the preview box from being edited through the
        ' keyboard.
        e.Handled = True
    End Sub
    Private Sub txtOutputFile_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOutputFile.KeyPress
        e.Handled = True
    End Sub
    Private Sub txtAscii_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAscii.KeyPress
        e.Handled = True
    End Sub
    Private Sub txtEOLMarkerOther_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEOLMarkerOther.Leave
        Try
        If txtEOLMarkerOther.Text.Trim <> "" Then
            ' Code 9 is shown as the word "tab" because a tab character would be invisible in the
            ' label. The property setters do not have this special case.
            If CInt(txtEOLMarkerOther.Text.Trim) = 9 Then
                lblEOLChar.Text = "tab"
            Else
                lblEOLChar.Text = Chr(CInt(txtEOLMarkerOther.Text.Trim))
            End If
        End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub
    Private Sub cboEOLMarker_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboEOLMarker.SelectedIndexChanged
        ValidateEDIEOLDelimiter()
    End Sub
    ''' <summary>
    ''' When the marker is not "Other", the stored code is forced to "0" and input is disabled.
    ''' btnOK_Click relies on this when it converts the box.
    ''' </summary>
    Private Sub ValidateEDIEOLDelimiter()
        If cboEOLMarker.Text <> "Other" Then
            txtEOLMarkerOther.Text = "0"
            txtEOLMarkerOther.Enabled = False
            lblEOLChar.Text = ""
        Else
            txtEOLMarkerOther.Enabled = True
        End If
    End Sub
    Private Sub cboDelimiters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDelimiters.SelectedIndexChanged
        ValidateEDIDelimiter()
    End Sub
    Private Sub ValidateEDIDelimiter()
        If cboDelimiters.Text <> "Other" Then
            txtDelimiterOther.Text = "0"
            txtDelimiterOther.Enabled = False
            lblDelimiterChar.Text = ""
        Else
            txtDelimiterOther.Enabled = True
        End If
    End Sub
    Private Sub ValidateTextDelimiter()
        If cboTextDelimiter.Text <> "Other" Then
            txtTextDelimiterOther.Text = "0"
            txtTextDelimiterOther.Enabled = False
            lblTextDelimiterChar.Text = ""
        Else
            txtTextDelimiterOther.Enabled = True
        End If
    End Sub
    Private Sub txtDelimiterOther_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelimiterOther.Leave
        Try
        If txtDelimiterOther.Text.Trim <> "" Then
            If CInt(txtDelimiterOther.Text.Trim) = 9 Then
                lblDelimiterChar.Text = "tab"
            Else
                lblDelimiterChar.Text = Chr(CInt(txtDelimiterOther.Text.Trim))
            End If
        End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub
    Private Sub txtTextDelimiterOther_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTextDelimiterOther.Leave
        Try
        If txtTextDelimiterOther.Text.Trim <> "" Then
            If CInt(txtTextDelimiterOther.Text.Trim) = 9 Then
                lblTextDelimiterChar.Text = "tab"
            Else
                lblTextDelimiterChar.Text = Chr(CInt(txtTextDelimiterOther.Text.Trim))
            End If
        End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub
    Private Sub cboTextDelimiter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTextDelimiter.SelectedIndexChanged
        ValidateTextDelimiter()
    End Sub
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        If MsgBox("Save schema?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Save") = MsgBoxResult.Yes Then
            SaveLocalSchema()
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns "" for Nothing, for an empty string, or on any exception.
    ''' </summary>
    Public Function ExtractFileName(ByVal FullJobPathAndName As String) As String
        If FullJobPathAndName Is Nothing Then Return ""
        If FullJobPathAndName = "" Then Return ""
        Dim s As String
        Dim i As Integer
        Try
            s = FullJobPathAndName
            ' If no backslash or slash is found, the loop ends with i = -1, so Substring(0) returns
            ' the whole string. For example, "C:\jobs\a.job" and "/jobs/a.job" give "a.job", "a.job"
            ' gives "a.job", and a path ending in a separator gives "".
            For i = s.Length - 1 To 0 Step -1
                If s.Chars(i) = "\" Or s.Chars(i) = "/" Then Exit For
            Next
            s = FullJobPathAndName.Substring(i + 1)
            Return s
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Shared helpOwnerFrm As Form
    Private Sub btnHelp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp1.Click
        Try
            ' One shared hidden form is passed as the owner of the help window. Any failure while
            ' showing help is ignored, so the dialog keeps running.
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            Windows.Forms.Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Using_the_EDI_Data_Object.htm")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnHelp2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp2.Click
        Try
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            Windows.Forms.Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Using_the_EDI_Data_Object.htm")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnHelp3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp3.Click
        Try
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            Windows.Forms.Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Using_the_EDI_Data_Object.htm")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnHelp4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp4.Click
        Try
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            Windows.Forms.Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Using_the_EDI_Data_Object.htm")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnHelp5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp5.Click
        Try
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then helpOwnerFrm = New Form
            helpOwnerFrm.CreateControl()
            helpOwnerFrm.FormBorderStyle = FormBorderStyle.Sizable
            Windows.Forms.Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", HelpNavigator.Topic, "Using_the_EDI_Data_Object.htm")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnLoadEDIFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadEDIFile.Click
        Dim str As String
        Dim ch As Char
        Dim i As Integer
        Dim eolMarker As String = ""
        Dim fs As FileStream = Nothing
        Dim x As Integer
        Dim sb As StringBuilder
        Dim sr As StreamReader = Nothing

        txtEDIFile.Text = ""
        ' This lets the cleared box repaint before a possibly long read.
        Application.DoEvents()
        If txtEDIFilePath.Text.Trim = "" Then
            MsgBox("Please select a Local EDI file to view on the Local EDI Parsing Test tab", MsgBoxStyle.Information, "Warning")
            Exit Sub
        End If
        If Not System.IO.File.Exists(txtEDIFilePath.Text) Then
            MsgBox("File does not exist", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If
        Try
            ' FileShare.Read lets other readers keep the file open while the preview reads it.
            fs = New FileStream(txtEDIFilePath.Text, FileMode.Open, FileAccess.Read, FileShare.Read)
            sr = New StreamReader(fs)
            ' The line breaks are inserted only when the EDI EOL marker is "Other". Each
            ' occurrence of the marker gets CRLF appended after it while the marker itself is
            ' kept. For example, with marker "~", "ISA~GS~" becomes "ISA~" CRLF "GS~" CRLF.
            If chkEDIInsertCRLF.Checked = True Then
                str = sr.ReadToEnd
                If cboEOLMarker.Text = "Other" Then
                    eolMarker = Chr(CInt(txtEOLMarkerOther.Text))
                    str = str.Replace(eolMarker, eolMarker & vbCrLf)
                End If
            Else
                str = sr.ReadToEnd
            End If
            If chkViewUnreadables.Checked = True Then
                sb = New StringBuilder
                For x = 0 To str.Length - 1
                    ch = str.Chars(x)
                    i = AscW(ch)
                    Select Case i
                        ' Codes 10 and 13 are left out so that real line breaks still wrap the
                        ' preview. Code 0 is not listed and passes through unchanged.
                        Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 11, 12, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24
                            ' A listed control character is replaced by its code in braces. For
                            ' example, character 28 becomes "{28}".
                            sb.Append("{" & AscW(ch) & "}")
                            Continue For
                        Case 25, 26, 27, 28, 29, 30, 31
                            sb.Append("{" & AscW(ch) & "}")
                            Continue For
                        Case 127, 129, 141, 143, 144, 157, 160
                            sb.Append("{" & AscW(ch) & "}")
                            Continue For
                    End Select
                    sb.Append(ch)
                Next
                str = sb.ToString
            End If
            txtEDIFile.Text = str
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        Finally
            ' Both reader and stream are closed in Finally, so the file is released even when
            ' reading or conversion fails.
            If Not sr Is Nothing Then
                sr.Close()
                sr = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try
    End Sub
#End Region


End Class
End Namespace
