Imports VIS.CodingWindow
Imports VIS.CodingWindow.Document
Imports VISEditor.ValteTia
Imports VISEditor.PrideTec


Partial Public Class VISEditorControl
    Inherits VIS.CodingWindow.TextEditorControl

    Private WithEvents tac As VIS.CodingWindow.TextArea
    Private WithEvents pu As PopUpTypesList
    Private WithEvents put As PopUpText
    Private corlib As CRCorLibMethods
    Private m_PopupListEnabled As Boolean = True
    Private NL As String = ControlChars.CrLf
    ''' <summary>
    ''' New Char(23) holds exactly 24 entries, so adding a separator means raising the bound. NL is
    ''' a String, so only its first character, the carriage return, goes into the array. "." is not
    ''' a separator, so a dotted name like a.b.c is read as one word.
    ''' </summary>
    Private wordSeparators As Char() = New Char(23) {";", " ", ",", ":", "!", "@", "#", "$", "%", "^", "&", "*", "(", ")", "[", "]", "<", ">", "/", Chr(34), ControlChars.Lf, ControlChars.Tab, NL, Microsoft.VisualBasic.ControlChars.Back}
    Private LastChar As Char
    Private m_Reparse As Boolean
    Private m_Editable As Boolean = True


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitForm call
        tac = Me.ActiveTextAreaControl.TextArea
        AddHandler tac.KeyEventHandler, AddressOf SyntaxEditorKeyEventHandler

        'set default mode text editor
        Me.ShowEOLMarkers = False
        Me.ShowHRuler = False
        Me.ShowInvalidLines = False
        Me.ShowLineNumbers = False
        Me.ShowMatchingBracket = False
        Me.ShowSpaces = False
        Me.ShowTabs = False
        Me.ShowVRuler = False
        Me.ConvertTabsToSpaces = False
        Me.EnableFolding = False

        'default hightighting "Visual Basic"
        Me.SetHighlighting("VBNET")

        'create the populist
        Try
            ' If either popup fails to construct, the exception is swallowed and the field stays
            ' Nothing.
            put = New PopUpText(tac)
            pu = New PopUpTypesList(tac)
            If Not pu Is Nothing Then
                pu.ImageList = ImageList1
                pu.ImageIndex = 6
                pu.DisplayMember = "Display"
                ' Both members are "Display", so the selected value equals the shown text.
                pu.ValueMember = "Display"
                Dim f As FontFamily = FontFamily.GenericSansSerif
                pu.Font = New Font(f, 10, FontStyle.Regular)
                pu.BackColor = Color.White
                pu.IncludeLeadingSpace = False
                pu.BorderStyle = BorderStyle.FixedSingle
                pu.AppendSelected = True
                ' puKeyPress also handles tac.KeyUp, so both events share one handler.
                AddHandler pu.KeyInserted, AddressOf puKeyPress
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub VISEditorControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' No reparse is pending when the control loads.
        m_Reparse = False
    End Sub

#Region "Properties"

    ''' <summary>
    ''' A reference to the text editor engine
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Property ReflectionClass() As CRCorLibMethods
        Get
            Return corlib
        End Get
        Set(ByVal Value As CRCorLibMethods)
            corlib = Value
        End Set
    End Property

    <System.ComponentModel.Category("Custom"), System.ComponentModel.Description("Determines whether the popup list is enabled")> _
    Public Property PopupListsEnabled() As Boolean
        Get
            Return m_PopupListEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_PopupListEnabled = Value
            ' Both popups must exist here; this does not check for Nothing.
            pu.Enabled = Value
            put.Enabled = Value
        End Set
    End Property

    <System.ComponentModel.Category("Behavior"), System.ComponentModel.Description("Determines whether the user can edit text")> _
    Public Property Editable() As Boolean
        Get
            Return m_Editable
        End Get
        Set(ByVal value As Boolean)
            ' Only stored here; keys are blocked in tacKeyDown and puKeyPress.
            m_Editable = value
        End Set
    End Property


    <System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
    Public Property SyntaxPopupList() As PopUpTypesList
        Get
            Return pu
        End Get
        Set(ByVal Value As PopUpTypesList)
            pu = Value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Sets the corlib reference for the Syntax editor.
    ''' </summary>
    ''' <param name="cl">Reference to VB Reflection library</param>
    ''' <remarks>Pointer to an instance of the VB Reflection Library is kept for returning lists</remarks>
    Public Sub SetCorlib(ByRef cl As CRCorLibMethods)
        corlib = cl
        ' pu must exist. cl is only read, even though it is passed ByRef.
        pu.SetCorLib(corlib)
    End Sub

    Public Sub InitCorlib(ByVal language As CRCorLibMethods.SyntaxLanguages)
        ' Does nothing until SetCorlib or ReflectionClass has supplied a library.
        If corlib Is Nothing Then
            Return
        End If

        corlib.InitControl(language)
        pu.SetCorLib(corlib)
    End Sub

    ''' <summary>
    ''' Adds a trigger and array list to the syntax editor
    ''' </summary>
    ''' <param name="sTriggerString">The string that triggers the popup list</param>
    ''' <param name="al">The arraylist of items that are displayed</param>
    Public Sub AddTrigger(ByVal sTriggerString As String, ByVal al As ArrayList)
        If pu Is Nothing Then
            Exit Sub
        End If
        ' al must not be Nothing. ToArray copies the items, so later changes to al do not reach
        ' the trigger.
        pu.AddTrigger(New PopUpTypesList.TriggerItem(sTriggerString, al.ToArray))
    End Sub

    ''' <summary>
    ''' Method copies the selected text
    ''' </summary>
    Public Overloads Sub Copy()
        Me.tac.ClipboardHandler.Copy(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Method cuts the selected text and copies it to the clipboard
    ''' </summary>
    Public Overloads Sub Cut()
        Me.tac.ClipboardHandler.Cut(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Method pastes the clipboard contents at the cursor
    ''' </summary>
    Public Overloads Sub Paste()
        Me.tac.ClipboardHandler.Paste(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Method selects all text
    ''' </summary>
    Public Overloads Sub SelectAll()
        Me.tac.ClipboardHandler.SelectAll(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Method deletes the selected text
    ''' </summary>
    Public Overloads Sub DeleteSelected()
        Me.tac.ClipboardHandler.Delete(Nothing, Nothing)
    End Sub

    Public Sub ReparseCode()
        ParseCodeAll()
    End Sub

    ''' <summary>
    ''' Method returns the selected text
    ''' </summary>
    Public Overloads Function SelectedText() As String
        Try
            If Me.tac.SelectionManager.HasSomethingSelected Then
                Return Me.tac.SelectionManager.SelectedText
            Else
                ' Returns Nothing, not an empty string, when nothing is selected.
                Return Nothing
            End If
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Method selects a region of text
    ''' </summary>
    ''' <param name="StartPos">The start position for selection of text</param>
    ''' <param name="Length">The total number of characters to select</param>
    Public Overloads Sub SelectText(ByVal StartPos As Integer, ByVal Length As Integer)
        Dim sp, ep As Point
        Try
            ' This stays False after the call.
            Me.tac.AutoClearSelection = False
            Me.tac.SelectionManager.ClearSelection()
            sp = Me.tac.Document.OffsetToPosition(StartPos)
            ' The end is an offset, not a length: StartPos 10 and Length 5 select offsets 10 to
            ' 15.
            ep = Me.tac.Document.OffsetToPosition(StartPos + Length)
            Me.tac.SelectionManager.SetSelection(New DefaultSelection(Me.tac.Document, sp, ep))
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub

    ''' <summary>
    ''' The position within the text where the selection begins
    ''' </summary>
    Public Overloads Function SelectionStart() As Integer
        Dim sp As Integer = 0
        Try
            If Me.tac.SelectionManager.HasSomethingSelected Then
                Dim p As Point
                ' Only the first selection is used.
                p = Me.tac.SelectionManager.SelectionCollection.Item(0).StartPosition
                sp = Me.tac.Document.PositionToOffset(p)
            Else
                ' This is also 0 for a selection starting at offset 0; SelectionLength tells the
                ' two apart.
                Return 0
            End If
        Catch ex As Exception
            Throw (ex)
        End Try
        Return sp
    End Function

    ''' <summary>
    ''' The number of characters selected in the text
    ''' </summary>
    Public Overloads Function SelectionLength() As Integer
        Try
            If Me.tac.SelectionManager.HasSomethingSelected Then
                Return Me.tac.SelectionManager.SelectionCollection.Item(0).Length
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Parses the code 1 line at a time. Called when the enter key is pressed.
    ''' </summary>
    Private Sub ParseCodePrevLine()
        ' Parsing is tied to the popup flag, so turning popups off also stops reparsing.
        If Not m_PopupListEnabled = True Then
            Return
        End If

        Try
            Dim fullText As String = Me.Text
            Dim ts As VIS.CodingWindow.Document.TextUtilities = New VIS.CodingWindow.Document.TextUtilities
            ' After Enter the caret is on the new line, so line - 1 is the line just finished.
            ' Nothing is parsed when the caret is on the first line.
            Dim lastLineNumber As Integer = tac.Caret.Line
            If (lastLineNumber - 1) >= 0 And (lastLineNumber - 1) <= tac.Document.TotalNumberOfLines Then
                Dim s As String = VIS.CodingWindow.Document.TextUtilities.GetLineAsString(tac.Document, tac.Caret.Line - 1)
                ' The match is case-insensitive and finds the words anywhere in the line,
                ' including inside longer identifiers. A match reparses the whole text, not just
                ' this line.
                If InStr(s.ToUpper, "DIM") > 0 Or InStr(s.ToUpper, "PUBLIC") > 0 Or InStr(s.ToUpper, "PRIVATE") > 0 Then
                    If Not corlib Is Nothing Then
                        corlib.ParseVBCodeBlock(fullText, vbLf)
                    End If
                End If
            End If
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Parses the Entire block of code
    ''' </summary>
    Private Sub ParseCodeAll()
        If Not m_PopupListEnabled = True Then
            Return
        End If

        Dim fullText As String
        Try
            fullText = Me.Text
            If Not corlib Is Nothing Then
                corlib.ParseVBCodeBlock(fullText, vbLf)
            End If
        Catch ex As Exception
            fullText = ""
        End Try
    End Sub

    ''' <summary>
    ''' Catches the key press before the character is sent to the textarea
    ''' </summary>
    ''' <param name="sender">The textarea object</param>
    ''' <param name="e">The argument</param>
    ''' <remarks>Attaches KeyDown to the TextArea</remarks>
    Private Sub tacKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tac.KeyDown
        If Not m_Editable Then
            ' Marking the key handled keeps it from editing the text.
            e.Handled = True
            Exit Sub
        End If
        If Not m_PopupListEnabled = True Then
            Return
        End If

        ' Any Ctrl combination, such as a paste, marks the whole text for reparsing on the next
        ' key release.
        If e.Control Then
            m_Reparse = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' We catch the key press so we can send the text directly
    ''' </summary>
    ''' <param name="sender">the textarea object</param>
    ''' <param name="e">The arguments</param>
    ''' <remarks>Attaches KeyUp to the TextArea</remarks>
    Private Sub puKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tac.KeyUp
        If Not m_PopupListEnabled = True Then
            Return
        End If

        If Not m_Editable Then
            e.Handled = True
            Exit Sub
        End If

        Dim prevLine As String

        Try
            ' The flag is cleared before parsing, and the popup logic is skipped for this release.
            If m_Reparse Then
                m_Reparse = False
                ParseCodeAll()
                Exit Sub
            End If

            If e.KeyValue = Keys.Enter Then
                ParseCodePrevLine()
                Exit Sub
            ElseIf e.KeyValue = Keys.LineFeed Then
                ParseCodePrevLine()
                Exit Sub
            ElseIf e.KeyCode = Keys.OemOpenBrackets Then
                LastChar = "("
            End If

            'fix an issue where a popuplist opens after pressing the escape key
            If e.KeyCode = Keys.Escape Then
                ' Escape clears LastChar so the next key release does not reopen the method list.
                LastChar = " "c
            End If

            ' LastChar changes only when a character is typed, on "[" or on Escape. Any other key
            ' released after "(" therefore shows the method list again.
            If LastChar = "(" Then
                If put Is Nothing Then
                    'trigger not defined
                    Exit Sub
                End If

                If corlib Is Nothing Then
                    Exit Sub
                Else
                    ' No method list is shown until the library reports it has finished loading.
                    If Not corlib.DoneLoading Then
                        Exit Sub
                    End If
                End If

                Dim ts As VIS.CodingWindow.Document.TextUtilities = New VIS.CodingWindow.Document.TextUtilities
                Dim lastLineNumber As Integer
                Dim s As String

                lastLineNumber = tac.Caret.Line
                prevLine = VIS.CodingWindow.Document.TextUtilities.GetLineAsString(tac.Document, tac.Caret.Line)
                Dim lastWordStart As Integer
                Dim lastWordLength As Integer
                ' The caret sits just after "(", which GetLastWord skips, so s is the name before
                ' the bracket.
                GetLastWord(Me.Text, tac.Caret.Offset, lastWordStart, lastWordLength)
                s = Me.Text.Substring(lastWordStart, lastWordLength)

                'In some cases (like dim x as new ObjName("Methodname(")) we get more codecompletion
                Dim bIn_New As Boolean
                Try
                    Dim newWordStart As Integer
                    Dim newWordLength As Integer
                    Dim sNews As String
                    ' Starting at lastWordStart skips the separator before the word and reads the
                    ' word in front of it. For "New Foo(" this gives "New", and the lookup is then
                    ' asked for constructor completion.
                    GetLastWord(Me.Text, lastWordStart, newWordStart, newWordLength)
                    sNews = Me.Text.Substring(newWordStart, newWordLength)
                    If sNews.Trim.ToUpper = "NEW" Then
                        bIn_New = True
                    Else
                        bIn_New = False
                    End If
                Catch ex As Exception
                    ' A failed lookup, such as a word at the very start of the text, counts as not
                    ' being after New.
                    bIn_New = False
                End Try
                Dim al As ArrayList
                al = corlib.GetMethodCompletion(s, bIn_New)
                'differentiate between MyObject.SomeProperty.SomeMethod

                Dim sTemp As String
                Dim sClass As String
                Dim strArr() As String
                Dim i As Integer
                Dim sRetClass As String
                Dim sObj As String
                Dim al2 As ArrayList
                Try
                    ' The dotted fallback runs only when the direct lookup found nothing. For s =
                    ' "a.b.c", sObj is "c" and sClass is "a.b".
                    If al.Count = 0 AndAlso InStr(s, ".") > 0 Then
                        'get the string parse in reverse order until we find the class
                        strArr = s.Split(New Char() {"."})
                        sObj = strArr(strArr.GetUpperBound(0)) 'sObj = "MyMethod"
                        sClass = strArr(0) 'sClass = "MyClass"
                        For i = 1 To strArr.GetUpperBound(0) - 1
                            sClass &= "." & strArr(i)
                        Next
                        sRetClass = RecursiveParseReturnType(sClass)
                        If Not sRetClass = "" Then
                            If InStr(sRetClass, ".") > 0 Then
                                'we take the last "object" for now
                                strArr = sRetClass.Split(New Char() {"."})
                                ' Only the last segment is kept, so "System.Drawing.Color" becomes
                                ' "Color".
                                sRetClass = strArr(strArr.GetUpperBound(0))
                            End If
                        End If
                        ' If no return type was found, sTemp becomes ".c". Its result replaces al
                        ' only when it is non-empty.
                        sTemp = sRetClass & "." & sObj
                        al2 = corlib.GetMethodCompletion(sTemp, bIn_New)
                        If Not al2 Is Nothing Then
                            If al2.Count > 0 Then
                                al = al2
                            End If
                        End If
                    End If
                Catch ex As Exception
                    strArr = Nothing
                    al2 = Nothing
                End Try

                put.ShowMethods = al
                put.ShowList()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' parses the classes in testString
    ''' </summary>
    ''' <param name="testString"></param>
    ''' <remarks>Generates a return type which can be used to parse for the last method</remarks>
    Private Function RecursiveParseReturnType(ByVal testString As String) As String
        Dim sTemp As String
        Dim sRetClass As String
        Dim strArr() As String
        Dim b As Integer
        Dim classSearchStart As Integer
        Dim sClassName As String

        Try
            If corlib Is Nothing Then
                Return ""
            End If

            'we start from the end, then parse the subclasses for ABC.def.ghi.jkl
            strArr = testString.Split(New Char() {"."})
            ' The search starts at the second-to-last segment, so the last segment is never tried
            ' as a class. For "x.y.z" it tries "y", then "x".
            b = strArr.GetUpperBound(0) - 1

            Do While b >= 0
                sTemp = corlib.TheMethods.GetReturnTypeByClass(strArr(b))
                If sTemp.Trim.Length > 0 Then
                    classSearchStart = b
                    Exit Do
                End If
                b -= 1
            Loop

            'now find the subclasses for jkl.Add.BackColor
            For b = classSearchStart + 1 To strArr.GetUpperBound(0)
                sClassName = sTemp
                sRetClass = corlib.TheMethods.GetReturnTypeByClassMethod(sClassName, strArr(b))
                sTemp = sRetClass
            Next

        Catch ex As Exception
            ' Any failure in the chain returns an empty string.
            sRetClass = ""
        End Try

        Return sRetClass
    End Function


    ''' <summary>
    ''' Returns the last word preceding the parenthesis
    ''' </summary>
    ''' <param name="fullString">The full string</param>
    ''' <param name="curPos">The current position</param>
    ''' <param name="startPosition">The start of the last word</param>
    ''' <param name="length">The length of the last word</param>
    ''' <remarks>Used for popup list of methods</remarks>
    Private Sub GetLastWord(ByVal fullString As String, ByVal curPos As Integer, ByRef startPosition As Integer, ByRef length As Integer)
        Dim bFound As Boolean = False
        Dim lastWord As Char()
        Dim lwCount As Integer = 0

        If curPos > 0 Then
            ' A line feed just before curPos is stepped over so a word ending a line can still be
            ' found.
            If fullString.Chars(curPos - 1) = Chr(10) Then
                curPos -= 1
            End If
        End If

        ' Only one separator before curPos is skipped, such as the "(" just typed. If curPos is 0
        ' at this point, Chars(-1) throws; both callers in puKeyPress are inside Try blocks.
        If InStr(New [String](wordSeparators), fullString.Chars(curPos - 1)) > 0 Then
            curPos -= 1
        End If

        While bFound = False
            ReDim Preserve lastWord(lwCount)
            curPos -= 1

            If curPos < 0 Then
                bFound = True
                Exit While
            End If

            If InStr(New [String](wordSeparators), fullString.Chars(curPos)) > 0 Then
                bFound = True
                Exit While
            Else
                lastWord(lwCount) = fullString.Chars(curPos)
                lwCount += 1
            End If
        End While

        ' For "x = Foo(" with curPos 8, the "(" is skipped, the loop reads o, o, F and stops at
        ' the space at index 3, giving startPosition 4 and length 3, which is "Foo".
        startPosition = curPos + 1
        length = lwCount
    End Sub

    ''' <summary>
    ''' This records the last typed character for puKeyPress. No value is ever assigned, so it
    ''' always returns False.
    ''' </summary>
    Public Function SyntaxEditorKeyEventHandler(ByVal c As Char) As Boolean
        LastChar = c
    End Function

#End Region

End Class
