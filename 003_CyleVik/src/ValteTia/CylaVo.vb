' Re-indents Visual Basic source text held in TextIn and appends each re-indented line to TextOut.
' PrettyCode takes the lines in order. For each one, AdjustTabsEndings first lowers the depth for
' closing keywords, the line is written behind the current Tabs prefix, and AdjustTabsAll then
' raises the depth for opening keywords. This puts a closer at the level of its opener and a
' block's body one level deeper. NumTabs carries the depth from line to line, and BuildTabs turns
' it into Tabs after each adjustment. Neither field is reset, so a second run starts from the old
' depth and appends to the old output.
Option Explicit On

Imports System
Imports System.Text

Namespace ValteTia
Public Class CylaVo

    Public TextIn As String = ""
    Public TextOut As New StringBuilder

    ''' <summary>
    ''' Used both to split the input and as the terminator written after every output line, the last
    ''' included.
    ''' </summary>
    Public SplitChars As String = ControlChars.Lf
    Public Tabs As String = ""
    ''' <summary>
    ''' Indentation depth, in tab characters; BuildTabs stores it back as zero whenever it falls
    ''' below one.
    ''' </summary>
    Public NumTabs As Integer = 0


    Public Sub PrettyCode()
        Dim nextline As String
        Dim t As Char() = New Char() {" "c, ControlChars.Tab}
        ' Blank lines are still written, carrying the current Tabs prefix, and they leave the
        ' depth unchanged.
        For Each nextline In TextIn.Split(SplitChars)
            ' Leading spaces and tabs are stripped so old indentation is discarded; only trailing
            ' spaces are removed from the end.
            Dim line As String = nextline.TrimStart(t)
            Dim fline As String = line.TrimEnd(New Char() {" "c})
            ' Closers are applied before writing so "End If" prints at its If's depth, while
            ' openers are applied after and affect only the following lines.
            AdjustTabsEndings(fline)
            TextOut.Append(Tabs & fline & SplitChars)
            AdjustTabsAll(fline)
        Next nextline
    End Sub
    ''' <summary>
    ''' Raises NumTabs for lines that open a block. Each test skips the line when its trimmed text
    ''' is the matching closer, and most match the keyword anywhere in the line while ignoring lines
    ''' that start with an apostrophe. Else, ElseIf, Case, Catch and Finally are lowered by
    ''' AdjustTabsEndings and raised again here, so they print one level out and their body returns
    ''' to the block's depth.
    ''' </summary>
    Private Sub AdjustTabsAll(ByVal line As String)

        If line.Length = 0 Then Exit Sub

        If Trim(line) <> "End Class" Then
            If InStr(line, " Class ") > 0 And line.Chars(0) <> "'"c Then
                NumTabs += 1
            End If
        End If

        If Trim(line) <> "End Enum" Then
            If InStr(line, " Enum ") > 0 And line.Chars(0) <> "'"c Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then NumTabs = 0
        End If

        If Trim(line) <> "End Sub" Then
            If InStr(line, " Sub ") > 0 And line.Chars(0) <> "'"c Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then NumTabs = 0
        End If

        If Trim(line) <> "End Function" Then
            If InStr(line, " Function ") > 0 And line.Chars(0) <> "'"c Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then NumTabs = 0
        End If

        If Trim(line) <> "End Property" Then
            If InStr(line, " Property ") > 0 And line.Chars(0) <> "'"c Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then NumTabs = 0
        End If

        If Trim(line) <> "End Get" Then
            ' Looks at the fifth character: "Get" and any four-character line starting with Get
            ' open a block, but "GetValue" does not, because index 4 holds the letter 'a'.
            If Line.Length >= 3 AndAlso (Line.Substring(0, 3) = "Get") Then
                If Line.Length <= 3 Then
                    NumTabs += 1
                Else
                    If Line.Length > 4 Then
                        If Not Char.IsLetterOrDigit(Line.Chars(4)) Then
                            NumTabs += 1
                        End If
                    Else
                        NumTabs += 1
                    End If
                End If
            End If
        Else
            If NumTabs < 0 Then NumTabs = 0
        End If

        If Trim(line) <> "End Set" Then
            If (InStr(line, "Set ") > 0 Or InStr(line, "Set(") > 0) And line.Chars(0) <> "'"c Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then NumTabs = 0
        End If

        If Trim(line) <> "End If" Then
            If line.Length >= 3 Then
                If line.Substring(0, 3) = "If " Then
                    ' A one-line "If ... End If" leaves the depth unchanged.
                    ' An If whose action follows Then on the same line opens no block.
                    Dim afterThen As Integer = InStr(line, " Then ")
                    Dim action As String = ""
                    ' InStr gives the 1-based start p of " Then ", so the six-character match ends
                    ' at 0-based index p+5; for "If a Then b()" p is 5 and the action is "b()". A
                    ' line ending in "Then" with no trailing space has no match, so its action
                    ' stays empty and a block opens.
                    If afterThen > 0 Then action = line.Substring(afterThen + 5).Trim(" "c, ControlChars.Tab)
                    If InStr(line, "End If") = 0 And (action = "" Or action.StartsWith("'")) Then
                        NumTabs += 1
                    End If
                End If
            End If
        Else
            If NumTabs < 0 Then NumTabs = 0
        End If

        If Trim(line) <> "Loop" Then
            If (InStr(line, "Do Until ") > 0 Or InStr(line, "Do While ") > 0) And line.Chars(0) <> "'"c Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then NumTabs = 0
        End If

        If Trim(line) <> "Next" Then
            If InStr(line, "For ") > 0 And line.Chars(0) <> "'"c Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then NumTabs = 0
        End If

        If Trim(line) <> "End Try" Then
            If line.Length >= 3 AndAlso line.Substring(0, 3) = "Try" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then NumTabs = 0
        End If

        If Trim(line) <> "End Select" Then
            If InStr(line, "Select Case") > 0 And line.Chars(0) <> "'"c Then
                ' Adds one level for the Select and one for the Case lines. Example: from depth 1
                ' the Select line takes the depth to 3, a Case line prints at 2 and its body at 3,
                ' and "End Select" subtracts 2 to return to 1.
                NumTabs += 2
            End If
        Else
            If NumTabs < 0 Then NumTabs = 0
        End If

        If Trim(line) <> "End Structure" Then
            If InStr(line, " Structure ") > 0 And line.Chars(0) <> "'"c Then
                NumTabs += 1
            End If
        End If

        If Trim(line) <> "End Namespace" Then
            If InStr(line, "Namespace") > 0 And line.Chars(0) <> "'"c Then
                NumTabs += 1
            End If
        End If

        If line.Length >= 4 Then
            If line.Substring(0, 4) = "Case" Then
                NumTabs += 1
            End If
        End If
        If Trim(line) = "Else" Then NumTabs += 1
        If line.Length >= 6 Then
            If line.Substring(0, 6) = "ElseIf" Then
                NumTabs += 1
            End If
        End If
        If line.Length >= 5 Then
            If line.Substring(0, 5) = "Catch" Then
                NumTabs += 1
            End If
        End If
        If Trim(line) = "Finally" Then NumTabs += 1

        BuildTabs()
    End Sub

    ''' <summary>
    ''' Lowers NumTabs before the line is written. Closers must match the whole trimmed line, while
    ''' ElseIf, Case and Catch match as prefixes so that lines carrying conditions or exception
    ''' clauses still count.
    ''' </summary>
    Private Sub AdjustTabsEndings(ByVal line As String)

        If line.Length = 0 Then Exit Sub

        If Trim(line) = "End Class" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End Enum" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End Sub" Then
            NumTabs -= 1
        End If
        If Trim(line) = "End Function" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End Property" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End Get" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End Set" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End If" Then
            NumTabs -= 1
        End If

        If Trim(line) = "Else" Then
            NumTabs -= 1
        End If

        If line.Length >= 6 Then
            If line.Substring(0, 6) = "ElseIf" Then
                NumTabs -= 1
            End If
        End If

        If line.Length >= 4 Then
            If line.Substring(0, 4) = "Case" Then
                NumTabs -= 1
            End If
        End If

        If line.Length >= 5 Then
            If line.Substring(0, 5) = "Catch" Then
                NumTabs -= 1
            End If
        End If

        ' Exit lines close no block, so they keep the depth.
        If Trim(line) = "Exit Sub" Then
        End If
        If Trim(line) = "Exit Function" Then
        End If
        If Trim(line) = "Exit For" Then
        End If
        If Trim(line) = "Exit Do" Then
        End If
        If Trim(line) = "Finally" Then NumTabs -= 1
        If Trim(line) = "Loop" Then
            NumTabs -= 1
        End If

        If Trim(line) = "Next" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End Try" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End Select" Then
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
    ''' Rebuilds Tabs as NumTabs tab characters, so depth 2 gives two tabs. A depth of zero or below
    ''' gives no prefix and is stored back as zero, so surplus closers never carry a negative depth
    ''' into later lines.
    ''' </summary>
    Private Sub BuildTabs()
        Tabs = ""
        If NumTabs >= 1 Then
            For i As Integer = 0 To NumTabs - 1
                Tabs += ControlChars.Tab
            Next
        Else
            NumTabs = 0
            Tabs = ""
        End If
    End Sub
End Class
End Namespace
