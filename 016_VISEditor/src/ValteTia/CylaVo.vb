' Reindents block-structured Visual Basic style text by tracking a nesting depth. PrettyCode
' splits TextIn into lines and strips each one. For each line it calls AdjustTabsEndings to lower
' the depth for closing keywords, writes the line to TextOut behind the current tab prefix, then
' calls AdjustTabsAll to raise the depth for opening keywords, so only the lines after an opener
' move in. Both adjusters finish with BuildTabs, which turns NumTabs into the Tabs prefix that the
' methods share through fields.
Namespace ValteTia
Public Class CylaVo
    Public TextIn As String = ""
    ''' <summary>
    ''' Output accumulates here across calls; no method in the class clears it, so a second
    ''' PrettyCode call appends after the first result.
    ''' </summary>
    Public TextOut As New System.Text.StringBuilder
    ''' <summary>
    ''' Only its first character is used to split TextIn, but the whole string is appended after
    ''' every output line.
    ''' </summary>
    Public SplitChars As String = vbLf
    Public Tabs As String = ""
    ''' <summary>
    ''' Current nesting depth, kept between lines and between PrettyCode calls; BuildTabs pulls it
    ''' back to zero whenever it drops below one.
    ''' </summary>
    Public NumTabs As Integer = 0
    '******************************************************************
    '*
    '* Purpose: Formats a string of tab patterned structure 
    '*         code and returns the aligned code.
    '*
    '* Inputs:  Textin
    '*          
    '*          
    '* Returns: Text
    '******************************************************************
    Public Sub PrettyCode()

        ' CChar takes the first character of SplitChars, so the default vbLf splits on line feeds
        ' and any carriage returns stay on the pieces until the trim below.
        Dim code() As String = TextIn.Split(CChar(SplitChars))
        Dim codeline As String
        For Each codeline In code
            ' Stripping spaces, tabs, CR and LF from both ends lets the exact comparisons such as
            ' Trim(line) = "End If" match, e.g. "    End If" followed by a carriage return becomes
            ' "End If".
            Dim line As String = codeline.TrimStart(CType(" " & vbTab & vbCr & vbLf, Char())).TrimEnd(CType(" " & vbTab & vbCr & vbLf, Char()))
            ' replace return with blank - happens in Jet SQL
            line = line.Replace(vbCr, " ")
            ' Closers are applied before the line is written so that "End Sub" prints at its
            ' opener's depth, and openers are applied afterwards so that only the body lines are
            ' indented.
            AdjustTabsEndings(line)
            TextOut.Append(Tabs & line & SplitChars)
            AdjustTabsAll(line)
        Next
    End Sub
    '******************************************************************
    '*
    '* Purpose: Adjusts Tab Counter for each line of code which has
    '*           begin patterns.
    '*
    '* Inputs:  line of code
    '*          Num Tabs
    '*
    '* Returns: Num Tabs
    '*          
    '******************************************************************
    Private Sub AdjustTabsAll(ByVal line As String)
        ' A blank line changes no depth and leaves Tabs as the previous line set it, so PrettyCode
        ' writes it with the current indent.
        If line.Length = 0 Then
            Exit Sub
        End If
        Dim trimmed As String = line.TrimStart(CType(" ", Char()))
        trimmed = trimmed.TrimStart(CType(vbTab, Char()))

        If trimmed.Length >= 6 AndAlso trimmed.Substring(0, 6) = "Return" Then
        End If

        ' End Class 
        If Trim(line) <> "End Class" Then
            ' The spaces around Class require a word before it, e.g. "Public Class Foo". Lines
            ' whose first character is a quote are comments and never open a block.
            If InStr(line, " Class ") > 0 And line.Chars(0) <> "'" Then
                NumTabs += 1
            End If
        Else
        End If
        ' End Enum
        If Trim(line) <> "End Enum" Then
            If InStr(line, " Enum ") > 0 And line.Chars(0) <> "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If

        ' End Sub
        If Trim(line) <> "End Sub" Then
            If InStr(line, " Sub ") > 0 And line.Chars(0) <> "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If
        ' End Function
        If Trim(line) <> "End Function" Then
            If InStr(line, " Function ") > 0 And line.Chars(0) <> "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If
        ' End Property
        If Trim(line) <> "End Property" Then
            If InStr(line, " Property ") > 0 And line.Chars(0) <> "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If
        ' End Get
        If Trim(line) <> "End Get" Then
            ' A line starting with Get opens a block when it is exactly "Get", is four characters
            ' long, or has a non-alphanumeric fifth character, e.g. "Get()" qualifies because its
            ' index 4 is ")".
            If line.Length >= 3 Then
                If line.Substring(0, 3) = "Get" Then
                    If line.Length <= 3 Then
                        NumTabs += 1
                    ElseIf line.Length > 4 Then
                        If Char.IsLetterOrDigit(line.Chars(4)) = False Then
                            NumTabs += 1
                        End If
                    Else
                        NumTabs += 1
                    End If
                End If
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If
        ' End Set
        If Trim(line) <> "End Set" Then
            If (InStr(line, "Set ") > 0 Or InStr(line, "Set(") > 0) And line.Chars(0) <> "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If

        ' If 
        If Trim(line) <> "End If" Then
            If line.Length >= 3 Then
                ' An If whose action follows Then on the same line opens no block.
                Dim afterThen As Integer = InStr(line, " Then ")
                Dim action As String = ""
                If afterThen > 0 Then action = line.Substring(afterThen + 5).Trim(" "c, ControlChars.Tab)
                If line.Substring(0, 3) = "If " AndAlso InStr(line, "End If") = 0 AndAlso (action = "" OrElse action.StartsWith("'")) Then
                    NumTabs += 1
                End If
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If
        ' Do While 
        If Trim(line) <> "Loop" Then
            If (InStr(line, "Do Until ") > 0 Or InStr(line, "Do While ") > 0) And line.Chars(0) <> "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If
        ' For
        If Trim(line) <> "Next" Then
            ' "For " is matched anywhere in the line, so "For Each item In list" opens a block as
            ' well, and Next closes it.
            If InStr(line, "For ") > 0 And line.Chars(0) <> "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If
        ' Try
        If Trim(line) <> "End Try" Then
            If line.Length >= 3 Then
                If line.Substring(0, 3) = "Try" Then
                    NumTabs += 1
                End If
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If


        ' Select Case
        If Trim(line) <> "End Select" Then
            ' Select Case adds two levels so that Case lines sit one level in and their bodies
            ' two. Starting from 0, this line sets 2; "Case 1" drops to 1, prints, and returns to
            ' 2; "End Select" subtracts 2 and ends back at 0.
            If InStr(line, "Select Case") > 0 And line.Chars(0) <> "'" Then
                NumTabs += 2
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If
        If Trim(line) <> "End Structure" Then
            If InStr(line, " Structure ") > 0 And line.Chars(0) <> "'" Then
                NumTabs += 1
            End If
        End If
        If Trim(line) <> "End Namespace" Then
            ' Namespace is matched without surrounding spaces, so "Namespace ValteTia" raises the
            ' depth and "End Namespace" lowers it again.
            If InStr(line, "Namespace") > 0 And line.Chars(0) <> "'" Then
                NumTabs += 1
            End If
        Else
        End If


        'Case
        If line.Length >= 4 AndAlso line.Substring(0, 4) = "Case" Then
            NumTabs += 1
        End If

        If Trim(line) = "Else" Then
            NumTabs += 1
        End If
        If line.Length >= 6 AndAlso line.Substring(0, 6) = "ElseIf" Then
            NumTabs += 1
        End If
        If line.Length >= 5 AndAlso line.Substring(0, 5) = "Catch" Then
            NumTabs += 1
        End If
        If Trim(line) = "Finally" Then
            NumTabs += 1
        End If
        BuildTabs()
    End Sub
    '******************************************************************
    '*
    '* Purpose: Adjusts Tab Counter for each line of code which has
    '*           end patterns.
    '*
    '* Inputs:  line of code
    '*          Num Tabs
    '*
    '* Returns: Num Tabs
    '*          
    '******************************************************************
    Private Sub AdjustTabsEndings(ByVal line As String)

        ' Empty lines return before BuildTabs, keeping the previous prefix.
        If line.Length = 0 Then
            Exit Sub
        End If
        ' End Class 
        If Trim(line) = "End Class" Then
            ' Closers are recognised only when the whole trimmed line equals the keyword text, and
            ' each one lowers the depth by one before the line is written.
            NumTabs -= 1
        End If
        ' End Enum
        If Trim(line) = "End Enum" Then
            NumTabs -= 1
        End If
        ' End Sub
        If Trim(line) = "End Sub" Then
            NumTabs -= 1
        End If
        ' Function
        If Trim(line) = "End Function" Then
            NumTabs -= 1
        End If
        ' Property
        If Trim(line) = "End Property" Then
            NumTabs -= 1
        End If
        ' End Get
        If Trim(line) = "End Get" Then
            NumTabs -= 1
        End If
        ' End Set
        If Trim(line) = "End Set" Then
            NumTabs -= 1
        End If
        ' If 
        If Trim(line) = "End If" Then
            NumTabs -= 1
        End If
        If Trim(line) = "Else" Then
            NumTabs -= 1
        End If
        If line.Length >= 6 AndAlso line.Substring(0, 6) = "ElseIf" Then
            NumTabs -= 1
        End If


        ' Case
        If line.Length >= 4 AndAlso line.Substring(0, 4) = "Case" Then
            NumTabs -= 1
        End If
        ' Catch
        If line.Length >= 5 AndAlso line.Substring(0, 5) = "Catch" Then
            NumTabs -= 1
        End If

        If Trim(line) = "Exit Sub" Then
        End If
        If Trim(line) = "Exit Function" Then
        End If
        If Trim(line) = "Exit For" Then
        End If
        If Trim(line) = "Exit Do" Then
        End If
        If Trim(line) = "Finally" Then
            NumTabs -= 1
        End If

        If Trim(line) = "Loop" Then
            NumTabs -= 1

        End If
        ' For
        If Trim(line) = "Next" Then
            NumTabs -= 1

        End If
        If Trim(line) = "End Try" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End Select" Then
            ' Undoes both levels added by Select Case.
            NumTabs -= 2
        End If
        If Trim(line) = "End Structure" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End Namespace" Then
            NumTabs -= 1
        End If
        BuildTabs()
    End Sub
    ''' <summary>
    ''' Rebuilds the prefix from scratch each time, e.g. NumTabs 3 gives three tab characters.
    ''' </summary>
    Private Sub BuildTabs()
        Tabs = ""
        If NumTabs >= 1 Then
            For x As Integer = 0 To NumTabs - 1
                Tabs += vbTab
            Next x
        Else
            ' A negative depth from unbalanced closers is reset here, so later lines start again
            ' from no indent.
            NumTabs = 0
            Tabs = ""
        End If
    End Sub
End Class
End Namespace
