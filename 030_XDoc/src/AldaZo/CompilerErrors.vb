' Shows a compiler's error list in a grid next to the source text it came from, and narrows the
' text view to the routine around the error in whichever row is activated. The caller sets Code
' first, which also keeps a full copy of the source lines, and then ErrorsDataSource, which
' converts the error collection into a DataTable bound to the grid. Activating a row slices that
' saved copy around the reported line, passes the slice through CylaVo, and colors the error line
' blue. Because the text box is overwritten on each activation, every lookup reads the saved copy
' rather than the text box.
Namespace AldaZo
''' <summary>
''' A form with a help provider pointed at VISHelp.chm in the application folder; the grid, the code
''' box and the output box are designer controls.
''' </summary>
Public Class CompilerErrors

    ''' <summary>
    ''' Scratch buffer for the lines copied out of allLines during one row activation; the Finally
    ''' block empties it after every activation.
    ''' </summary>
    Private tmpArray As String()
    ''' <summary>
    ''' Full source lines captured when Code is set; row activation only writes to txtCode.Lines and
    ''' txtCode.Text directly, so this copy keeps the whole source for later activations.
    ''' </summary>
    Private allLines As String()
    Dim HelpPath As String

    Private Sub CompilerErrors_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The base directory may or may not end in a backslash, so one is added when missing
        ' before the help file name is appended.
        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory

        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath = HelpPath & "\"
        End If

        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        Dim WSWidth As Short, WSHeight As Short

        WSWidth = Screen.PrimaryScreen.Bounds.Width
        WSHeight = Screen.PrimaryScreen.Bounds.Height

        ' Sizes the form to 80% of the primary screen, centers it horizontally, and puts its top
        ' at a quarter of the leftover height, e.g. 1920x1080 gives 1536x864 at left 192, top 54.
        Me.Width = CInt(WSWidth * 0.8) 'Width
        Me.Height = CInt(WSHeight * 0.8) 'Height
        Me.Left = CInt((WSWidth - Width) / 2) 'Left
        Me.Top = CInt((WSHeight - Height) / 4) 'Top

    End Sub

    Public Property Code() As String
        Get
            Return txtCode.Text
        End Get
        Set(ByVal Value As String)
            txtCode.Text = Value
            ' Snapshots the lines at assignment time; later edits to txtCode do not refresh
            ' allLines unless Code is assigned again.
            allLines = txtCode.Lines
        End Set
    End Property

    Public Property ErrorsDataSource() As Object
        Get
            ' Returns the bound DataTable, not the collection that was assigned.
            Return Me.UltraGrid1.DataSource
        End Get
        Set(ByVal Value As Object)
            ' Any value other than a CRCompilerErrorCollection, including Nothing, is ignored and
            ' the grid keeps its previous data source.
            If TypeOf Value Is PelreTo.PririRia.CRCompilerErrorCollection Then
                Me.UltraGrid1.DataSource = BuildDataTable(Value)
            End If
        End Set
    End Property

    Public Property Output() As String
        Get
            Return txtOutput.Text
        End Get
        Set(ByVal Value As String)
            txtOutput.Text = Value
        End Set
    End Property

#Region " Functions "

    ''' <summary>
    ''' Flattens each compiler error into one row of a new table; an empty collection gives a table
    ''' with all seven columns and no rows.
    ''' </summary>
    Public Function BuildDataTable(ByVal Values As PelreTo.PririRia.CRCompilerErrorCollection) As DataTable

        Dim nErrors As PelreTo.PririRia.CRCompilerError
        Dim objColumn As DataColumn
        Dim objRow As DataRow
        Dim objDataTable As DataTable = New DataTable("CompilerResults")

        'columns
        objColumn = New DataColumn("ErrorText", GetType(System.String))
        objDataTable.Columns.Add(objColumn)
        objColumn = New DataColumn("IsWarning", GetType(System.Boolean))
        objDataTable.Columns.Add(objColumn)
        objColumn = New DataColumn("Column", GetType(System.Int32))
        objDataTable.Columns.Add(objColumn)
        objColumn = New DataColumn("Line", GetType(System.Int32))
        objDataTable.Columns.Add(objColumn)
        objColumn = New DataColumn("FileName", GetType(System.String))
        objDataTable.Columns.Add(objColumn)
        objColumn = New DataColumn("ErrorNumber", GetType(System.String))
        objDataTable.Columns.Add(objColumn)
        objColumn = New DataColumn("IsOtherError", GetType(System.Boolean))
        objDataTable.Columns.Add(objColumn)

        For Each nErrors In Values
            objRow = objDataTable.NewRow
            objRow.Item("ErrorText") = nErrors.ErrorText
            objRow.Item("IsWarning") = nErrors.IsWarning
            objRow.Item("Column") = nErrors.Column
            objRow.Item("Line") = nErrors.Line
            objRow.Item("FileName") = nErrors.FileName
            objRow.Item("ErrorNumber") = nErrors.ErrorNumber
            objRow.Item("IsOtherError") = nErrors.IsOtherError
            objDataTable.Rows.Add(objRow)
        Next

        Return objDataTable

    End Function

#End Region

#Region "UltraGrid"

    ''' <summary>
    ''' Runs when the grid binds the table; it looks up columns by the names BuildDataTable creates,
    ''' so renaming a column there needs the same change here.
    ''' </summary>
    Private Sub UltraGrid1_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles UltraGrid1.InitializeLayout

        e.Layout.Bands(0).Columns("ErrorText").Header.Caption = "Error Text"
        e.Layout.Bands(0).Columns("ErrorText").Header.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(239, Byte), CType(239, Byte), CType(239, Byte))
        e.Layout.Bands(0).Columns("ErrorText").Header.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(214, Byte), CType(214, Byte), CType(214, Byte))
        e.Layout.Bands(0).Columns("ErrorText").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop
        ' Disabled activation keeps every cell read-only; FileName is also hidden below.
        e.Layout.Bands(0).Columns("ErrorText").CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        e.Layout.Bands(0).Columns("ErrorText").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisPath
        e.Layout.Bands(0).Columns("ErrorText").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("ErrorText").Width = 400

        e.Layout.Bands(0).Columns("IsWarning").Header.Caption = "Is Warning"
        e.Layout.Bands(0).Columns("IsWarning").Header.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(239, Byte), CType(239, Byte), CType(239, Byte))
        e.Layout.Bands(0).Columns("IsWarning").Header.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(214, Byte), CType(214, Byte), CType(214, Byte))
        e.Layout.Bands(0).Columns("IsWarning").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop
        e.Layout.Bands(0).Columns("IsWarning").CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        e.Layout.Bands(0).Columns("IsWarning").Width = 80

        e.Layout.Bands(0).Columns("Column").Header.Caption = "Column"
        e.Layout.Bands(0).Columns("Column").Header.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(239, Byte), CType(239, Byte), CType(239, Byte))
        e.Layout.Bands(0).Columns("Column").Header.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(214, Byte), CType(214, Byte), CType(214, Byte))
        e.Layout.Bands(0).Columns("Column").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop
        e.Layout.Bands(0).Columns("Column").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisPath
        e.Layout.Bands(0).Columns("Column").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("Column").CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        e.Layout.Bands(0).Columns("Column").Width = 50

        e.Layout.Bands(0).Columns("Line").Header.Caption = "Line"
        e.Layout.Bands(0).Columns("Line").Header.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(239, Byte), CType(239, Byte), CType(239, Byte))
        e.Layout.Bands(0).Columns("Line").Header.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(214, Byte), CType(214, Byte), CType(214, Byte))
        e.Layout.Bands(0).Columns("Line").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop
        e.Layout.Bands(0).Columns("Line").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisPath
        e.Layout.Bands(0).Columns("Line").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("Line").CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        e.Layout.Bands(0).Columns("Line").Width = 50

        e.Layout.Bands(0).Columns("FileName").Header.Caption = "File Name"
        e.Layout.Bands(0).Columns("FileName").Header.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(239, Byte), CType(239, Byte), CType(239, Byte))
        e.Layout.Bands(0).Columns("FileName").Header.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(214, Byte), CType(214, Byte), CType(214, Byte))
        e.Layout.Bands(0).Columns("FileName").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop
        e.Layout.Bands(0).Columns("FileName").Hidden = True
        e.Layout.Bands(0).Columns("FileName").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisPath
        e.Layout.Bands(0).Columns("FileName").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("FileName").CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        e.Layout.Bands(0).Columns("FileName").Width = 50

        e.Layout.Bands(0).Columns("ErrorNumber").Header.Caption = "Error Number"
        e.Layout.Bands(0).Columns("ErrorNumber").Header.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(239, Byte), CType(239, Byte), CType(239, Byte))
        e.Layout.Bands(0).Columns("ErrorNumber").Header.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(214, Byte), CType(214, Byte), CType(214, Byte))
        e.Layout.Bands(0).Columns("ErrorNumber").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop
        e.Layout.Bands(0).Columns("ErrorNumber").CellAppearance.TextTrimming = Infragistics.Win.TextTrimming.EllipsisPath
        e.Layout.Bands(0).Columns("ErrorNumber").CellAppearance.TextVAlign = Infragistics.Win.VAlign.Middle
        e.Layout.Bands(0).Columns("ErrorNumber").CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        e.Layout.Bands(0).Columns("ErrorNumber").Width = 90

        e.Layout.Bands(0).Columns("IsOtherError").Header.Caption = "Other Warning"
        e.Layout.Bands(0).Columns("IsOtherError").Header.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(239, Byte), CType(239, Byte), CType(239, Byte))
        e.Layout.Bands(0).Columns("IsOtherError").Header.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(214, Byte), CType(214, Byte), CType(214, Byte))
        e.Layout.Bands(0).Columns("IsOtherError").Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.GlassTop
        e.Layout.Bands(0).Columns("IsOtherError").CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        e.Layout.Bands(0).Columns("IsOtherError").Width = 80

    End Sub

    Private Sub UltraGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid1.DoubleClick

    End Sub

    Private Sub UltraGrid1_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraGrid1.AfterRowActivate

        Try

            Dim tmpLine, intStartFrom, intEndAt, intStartAt, I As Integer
            Dim blnIsOtherError As Boolean
            Dim tmpStr As String

            ' Cells are read by position, so Cells(3) is Line and Cells(6) is IsOtherError as laid
            ' out in BuildDataTable.
            tmpLine = CInt(UltraGrid1.ActiveRow.Cells(3).Text)
            blnIsOtherError = CBool(UltraGrid1.ActiveRow.Cells(6).Text)

            ' Rows flagged as other errors have no source position, so the error text itself
            ' replaces the code view.
            If blnIsOtherError Then
                txtCode.Text = UltraGrid1.ActiveRow.Cells(0).Text
                Exit Sub
            End If

            If txtCode.Text.Trim = "" Then Exit Sub

            If tmpLine > 3 Then

                'this is where we grab enough lines so that we can 
                'look through for the start of the sub or the function
                'all the error lines seem to be -4 or -3, but this way
                'we can add this functionality when we have more time

                For I = tmpLine To 0 Step -1
                    tmpStr = allLines(I)
                    If InStr(tmpStr, "Public Function") > 0 Then
                        intStartAt = I
                        Exit For
                    End If
                    If InStr(tmpStr, "Public Overrides Function") > 0 Then
                        intStartAt = I
                        Exit For
                    End If
                    If InStr(tmpStr, "Private Function") > 0 Then
                        intStartAt = I
                        Exit For
                    End If
                    If InStr(tmpStr, "Private Overrides Function") > 0 Then
                        intStartAt = I
                        Exit For
                    End If
                    If InStr(tmpStr, "Public Sub") > 0 Then
                        intStartAt = I
                        Exit For
                    End If
                    If InStr(tmpStr, "Public Overrides Sub") > 0 Then
                        intStartAt = I
                        Exit For
                    End If
                    If InStr(tmpStr, "Private Sub") > 0 Then
                        intStartAt = I
                        Exit For
                    End If
                    If InStr(tmpStr, "Private Overrides Sub") > 0 Then
                        intStartAt = I
                        Exit For
                    End If
                    intStartAt = tmpLine - 3
                Next

            Else
                intStartAt = 0
            End If

            ' Scans forward for "End Function" or "End Sub" when more than three lines follow the
            ' error; a miss leaves tmpLine + 3. Example: 100 lines (upper bound 99), error at 20,
            ' "End Sub" at 25 gives intEndAt 25, so the slice holds indexes 15 to 25, eleven
            ' lines.
            If allLines.GetUpperBound(0) > tmpLine + 3 Then

                For I = tmpLine To allLines.GetUpperBound(0) - 1
                    tmpStr = allLines(I)
                    If InStr(tmpStr, "End Function") > 0 Then
                        intEndAt = I
                        Exit For
                    End If
                    If InStr(tmpStr, "End Sub") > 0 Then
                        intEndAt = I
                        Exit For
                    End If
                    intEndAt = tmpLine + 3
                Next

            Else
                ' Near the end of the source the slice stops at the second-to-last line.
                intEndAt = allLines.GetUpperBound(0) - 1
            End If

            ReDim tmpArray(intEndAt - intStartAt)

            intStartFrom = 0
            For I = intStartAt To intEndAt
                tmpArray(intStartFrom) = allLines(I)
                intStartFrom += 1
            Next

            ' Writes to the text box directly rather than through Code, so allLines still holds
            ' the whole source.
            txtCode.Lines = tmpArray

            'pretty code that puppy....
            Dim cc As New XDoc.ValteTia.CylaVo
            cc.TextIn = txtCode.Text
            cc.NumTabs = 0
            cc.PrettyCode()
            txtCode.Text = cc.TextOut.ToString
            cc = Nothing

            ' Resets the whole text to black so a highlight from an earlier activation does not
            ' remain.
            txtCode.SelectionStart = 0
            txtCode.SelectionLength = txtCode.Text.Length
            txtCode.SelectionColor = System.Drawing.Color.Black

            If allLines.GetUpperBound(0) > tmpLine Then
                'find the error and highlight the line
                tmpStr = allLines(tmpLine - 1)
                intStartAt = -1
                tmpStr = tmpStr.Trim(CChar(" "))
                tmpStr = tmpStr.Trim(CChar(vbTab))
                ' InStr is 1-based and returns 0 when absent, so a hit is shifted down by one for
                ' SelectionStart; only the first occurrence in the shown text is colored blue.
                intStartAt = InStr(txtCode.Text, tmpStr)
                If intStartAt > 0 Then
                    txtCode.SelectionStart = intStartAt - 1
                    txtCode.SelectionLength = tmpStr.Length
                    txtCode.SelectionColor = System.Drawing.Color.Blue
                End If
            End If

        Catch ex As Exception

        Finally

            ' Clearing the scratch buffer here means it never carries lines from one activation
            ' into the next.
            ReDim tmpArray(0)
            tmpArray = Nothing

        End Try

    End Sub

#End Region

End Class
End Namespace
