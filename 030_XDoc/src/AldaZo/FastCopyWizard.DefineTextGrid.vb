Imports PelreTo.CommClasses
Imports ERPConnect
Imports XDoc.AldaZo.CRStructure
Imports CRWizard
Imports PelreTo
Imports System.IO
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports QueryDesignObjects.Design
Imports CRText

Namespace AldaZo
Partial Public Class FastCopyWizard
    Inherits System.Windows.Forms.Form

    Enum EditTypes
        NewObject
        EditObject
    End Enum

    ''' <summary>
    ''' Copies a text object's saved settings into the destination controls. Any exception is shown
    ''' as a message box.
    ''' </summary>
    Private Sub LoadDestinationTextSettings(ByRef obj As TextCRObjectIcon)
        Try
            'load everything into form
            If TypeOf obj Is TextCRObjectIcon Then
                Dim strFilename As String = IIf(obj.Filename Is Nothing = False, obj.Filename, "")
                Dim strPath As String = IIf(obj.Path Is Nothing = False, obj.Path, "")
                Dim strPathAndFilename As String
                If strPath.Trim <> "" Then
                    ' A separator is added only to a non-blank path, e.g. "C:\data" and "a.txt"
                    ' give "C:\data\a.txt". A blank path leaves the filename alone.
                    If strPath.Chars(strPath.Length - 1) <> "\" Then
                        strPath = strPath & "\"
                    End If
                End If
                strPathAndFilename = strPath & strFilename
                txtdTextFilePath.Text = strPathAndFilename
                chkdFirstRowColHeaders.Checked = obj.FirstRowColumnHeaders
                chkdStringWrappers.Checked = obj.StringsWrappedIn
                If txtdStringWrapper.Text = "" Then txtdStringWrapper.Text = "0"
                txtdStringWrapper.Text = Str(obj.StringsWrappedInChar)
                ' If EOFMarker is neither DOS nor UNIX, both buttons are left unchecked. The
                ' layout and delimiter buttons below behave the same way.
                rdodEOLDOS.Checked = IIf(obj.EOFMarker = TextCRObjectIcon.EOFMarkers.DOS, True, False)
                rdodEOLUNIX.Checked = IIf(obj.EOFMarker = TextCRObjectIcon.EOFMarkers.UNIX, True, False)
                ' These checks compare references with Is, so an Encoding instance other than
                ' these shared ones selects nothing. If more than one matches, the later line
                ' wins. The indexes 0 to 6 must follow the order of the combo box items.
                If obj.Encoding Is System.Text.Encoding.Default Then Me.cbodEncoding.SelectedIndex = 0 : Me.cbodEncoding.Text = "Default"
                If obj.Encoding Is System.Text.Encoding.ASCII Then Me.cbodEncoding.SelectedIndex = 1 : Me.cbodEncoding.Text = "ASCII"
                If obj.Encoding Is System.Text.Encoding.UTF7 Then Me.cbodEncoding.SelectedIndex = 2 : Me.cbodEncoding.Text = "UTF7"
                If obj.Encoding Is System.Text.Encoding.UTF8 Then Me.cbodEncoding.SelectedIndex = 3 : Me.cbodEncoding.Text = "UTF8"
                If obj.Encoding Is System.Text.Encoding.Unicode Then Me.cbodEncoding.SelectedIndex = 4 : Me.cbodEncoding.Text = "Unicode"
                If obj.Encoding Is System.Text.Encoding.BigEndianUnicode Then Me.cbodEncoding.SelectedIndex = 5 : Me.cbodEncoding.Text = "BigEndianUnicode"
                If obj.Encoding Is System.Text.Encoding.GetEncoding(1252) Then Me.cbodEncoding.SelectedIndex = 6 : Me.cbodEncoding.Text = "CodePage1252"
                rdodDelimited.Checked = IIf(obj.LayoutType = TextCRObjectIcon.LayoutTypes.Delimited, True, False)
                rdodFixedWidth.Checked = IIf(obj.LayoutType = TextCRObjectIcon.LayoutTypes.FixedWidth, True, False)
                rdodTab.Checked = IIf(obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Tab, True, False)
                rdodComma.Checked = IIf(obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Comma, True, False)
                rdodSpace.Checked = IIf(obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Space, True, False)
                rdodOther.Checked = IIf(obj.DelimiterType = TextCRObjectIcon.DelimiterTypes.Other, True, False)
                txtdOtherDelimiter.Text = Str(obj.DelimiterTypeOther)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the given string array to a temp file, guesses a file structure from it, and binds
    ''' the resulting table to DefineGrid.
    ''' </summary>
    Private Sub ProcessDefineTextGrid(ByVal obj As Object)
        'this copies the text results to a temp file, then builds a grid with call to temp file

        'set up temp files/file streams and file names

        Dim dt As DataTable
        Dim strTempFilename As String
        Dim fsTemp As FileStream = Nothing
        Dim fiTemp As IO.FileInfo
        strTempFilename = System.IO.Path.GetTempFileName
        Dim oStreamWriter As StreamWriter = Nothing
        Dim i As Long
        Dim strResults() As String
        Dim thf As New TextHelperFunctions
        Try
            ' Only text sources are previewed; any other source type leaves the grid as it is.
            If TypeOf FastCopyObject.SourceObject Is TextCRObjectIcon Then

                ' GetTempFileName has already created an empty file with this name, so
                ' FileMode.Open succeeds here.
                fsTemp = New FileStream(strTempFilename, FileMode.Open)
                oStreamWriter = New StreamWriter(fsTemp, CType(FastCopyObject.SourceObject, TextCRObjectIcon).Encoding)


                'get file size
                fiTemp = New FileInfo(strTempFilename)
                Me.Cursor = Cursors.Default
                If Not obj Is Nothing Then
                    ' If obj is not a String array, this cast throws, and the outer Catch ends the
                    ' method with a message.
                    strResults = CType(obj, String())
                Else
                    ' ReDim (1) gives two elements, so the error text sits at index 0 and index 1
                    ' stays Nothing.
                    ReDim strResults(1)
                    strResults(0) = "ERROR: Object is empty or does not exist"
                End If
                ' Only the first element is checked, and "ERROR" anywhere in it counts, because
                ' InStr returns a nonzero position on a match.
                If InStr(strResults(0), "ERROR") Then
                    If InStr(strResults(0), "not exist") Then
                        MsgBox(strResults(0) & vbCrLf & "Define the file and path in properties first", MsgBoxStyle.Exclamation, "Server Error")
                        ' Leaving from inside the Try still runs the Finally block, which closes
                        ' the writer and the stream.
                        Exit Sub
                    Else
                        MsgBox(strResults(0), MsgBoxStyle.Exclamation, "Server Error")
                        Exit Sub
                    End If
                End If
                ' Only indices 0 through the upper bound minus one are written, so the last
                ' element never reaches the temp file; an array of five lines writes four.
                For i = 0 To strResults.GetUpperBound(0) - 1
                    oStreamWriter.WriteLine(strResults(i))
                Next i
                ' The writer must be flushed and closed, and the stream released, before the
                ' helper reopens the temp file by name; otherwise it may read a partial file or
                ' find it locked.
                Try
                    If Not oStreamWriter Is Nothing Then oStreamWriter.Flush()
                Catch skipex5 As Exception
                Finally
                    Try
                        If Not oStreamWriter Is Nothing Then oStreamWriter.Close()
                    Catch skipex As Exception
                    Finally
                        oStreamWriter = Nothing
                    End Try
                End Try
                Try
                    If Not fsTemp Is Nothing Then fsTemp.Close()
                Catch skipex2 As Exception
                Finally
                    fsTemp = Nothing
                End Try

                ' The grid is unbound and repainted before the rebuild, so an old table is not
                ' shown while the new one is built.
                dt = Nothing
                DefineGrid.DataSource = dt
                Application.DoEvents()

                ' The guessed structure is built first because BuildDataTable takes it as input.
                SourceTextBestGuessFs = thf.BuildBestGuessStructure(CType(FastCopyObject.SourceObject, TextCRObjectIcon), strTempFilename)
                dt = thf.BuildDataTable(CType(FastCopyObject.SourceObject, TextCRObjectIcon), strTempFilename, SourceTextBestGuessFs, True)

                'rebuild the file structure and datatable

                DefineGrid.DataSource = dt

                If thf.ErrorString.Trim <> "" Then MsgBox(thf.ErrorString, MsgBoxStyle.Information, "Warning")

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            Me.Cursor = Cursors.Default
            If Not oStreamWriter Is Nothing Then
                Try
                    oStreamWriter.Close()
                Catch skipex As Exception
                Finally
                    oStreamWriter = Nothing
                End Try
            End If
            If Not fsTemp Is Nothing Then
                Try
                    fsTemp.Close()
                Catch skipex As Exception
                Finally
                    fsTemp = Nothing
                End Try
            End If
            ' The temp file is deleted on every path, after the DataTable has been read from it.
            If IO.File.Exists(strTempFilename) Then
                Try
                    IO.File.Delete(strTempFilename)
                Catch skipex As Exception
                End Try
            End If
        End Try
    End Sub

    Private Sub txtdOtherDelimiter_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdOtherDelimiter.KeyPress
        'Set the KeyPress event argument to true to ignore a keystroke if necessary.
        'Checks for backspace... 
        If e.KeyChar = ControlChars.Back Or e.KeyChar = ControlChars.Tab Then Exit Sub
        ' IsNumeric on one character passes only digits, so "." and "-" are rejected. Text that is
        ' pasted in does not raise KeyPress and is not filtered.
        If IsNumeric(e.KeyChar) = False Then e.Handled = True
        'Here, only numeric digits will be processed; all other characters are rejected with no change shown in the text box.
    End Sub

    Private Sub txtdStringWrapper_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdStringWrapper.KeyPress
        'Set the KeyPress event argument to true to ignore a keystroke if necessary.
        'Checks for backspace... 
        If e.KeyChar = ControlChars.Back Or e.KeyChar = ControlChars.Tab Then Exit Sub
        If IsNumeric(e.KeyChar) = False Then e.Handled = True
        'Here, only numeric digits will be processed; all other characters are rejected with no change shown in the text box.
    End Sub

    Private Sub txtGuessOnLines_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtGuessOnLines.KeyPress
        'Set the KeyPress event argument to true to ignore a keystroke if necessary.
        'Checks for backspace... 
        If e.KeyChar = ControlChars.Back Or e.KeyChar = ControlChars.Tab Then Exit Sub
        If IsNumeric(e.KeyChar) = False Then e.Handled = True
        'Here, only numeric digits will be processed; all other characters are rejected with no change shown in the text box.
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        SourceFsGrid.DataGrid1.PrintPreview()
    End Sub

    Private Sub btndPrintGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndPrintGrid.Click
        DestFsGrid.DataGrid1.PrintPreview()
    End Sub

    Private Sub btnColumnWrapper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColumnWrapper.Click
        Dim dlgColBrackets As ColLayoutBracketWizard
        Try
            'open up dialog to get requirements
            dlgColBrackets = New ColLayoutBracketWizard
            Dim fs As CRFs.CRStructure.CRFileStructure
            dlgColBrackets.ShowDialog()

            If dlgColBrackets.Status Then
                'get first and last level of columns to add layout brackets around 
                Dim strFrontString As String = dlgColBrackets.FrontStr
                Dim strBackString As String = dlgColBrackets.BackStr
                SourceFsGrid.GotoLastRow()
                SourceFsGrid.GotoFirstRow()
                fs = SourceFsGrid.FileStructure
                Call fs.InsertColumnLayoutBrackets(strFrontString, strBackString)
                ' The structure is assigned back so the grid takes up the inserted brackets.
                SourceFsGrid.FileStructure = fs
            End If
        Catch ex As Exception
        Finally
            dlgColBrackets = Nothing
        End Try
    End Sub

    Private Sub btnDestColumnWrapper_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDestColumnWrapper.Click
        Dim dlgColBrackets As ColLayoutBracketWizard
        Try
            'open up dialog to get requirements
            dlgColBrackets = New ColLayoutBracketWizard
            Dim fs As CRFs.CRStructure.CRFileStructure
            dlgColBrackets.ShowDialog()

            If dlgColBrackets.Status Then
                'get first and last level of columns to add layout brackets around 
                Dim strFrontString As String = dlgColBrackets.FrontStr
                Dim strBackString As String = dlgColBrackets.BackStr
                DestFsGrid.GotoLastRow()
                DestFsGrid.GotoFirstRow()
                fs = DestFsGrid.FileStructure
                Call fs.InsertColumnLayoutBrackets(strFrontString, strBackString)
                DestFsGrid.FileStructure = fs
            End If
        Catch ex As Exception
        Finally
            dlgColBrackets = Nothing
        End Try
    End Sub

End Class
End Namespace
