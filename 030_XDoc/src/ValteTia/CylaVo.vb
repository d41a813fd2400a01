' Re-indents Visual Basic source held in TextIn and appends the result to TextOut, one line per
' split segment. PrettyCode trims each line, then calls AdjustTabsEndings to outdent closing
' keywords before the line is written, and calls AdjustTabsAll after writing to indent the lines
' that follow an opening keyword. Both helpers change the shared NumTabs counter and rebuild the
' Tabs prefix through BuildTabs. Neither TextOut nor NumTabs is reset at the start of PrettyCode,
' so a second call appends to the earlier output and continues from the current indent level.
Imports System.Text
Namespace ValteTia
Public Class CylaVo
    Public TextIn As String = ""
    Public TextOut As New StringBuilder
    ''' <summary>
    ''' Only the first character is used as the split character, but the whole string is appended
    ''' after each output line, including the last.
    ''' </summary>
    Public SplitChars As String = vbLf
#Region "Helpers"
    ''' <summary>
    ''' Tabs is the prefix for the next written line and always holds NumTabs tab characters, as
    ''' rebuilt by BuildTabs.
    ''' </summary>
    Public Tabs As String = ""
    Public NumTabs As Integer = 0
#End Region

    Public Sub PrettyCode()
        Dim SplitList() As String = TextIn.Split(CChar(SplitChars))

        Dim TrimChars(3) As Char
        TrimChars(0) = " "
        TrimChars(1) = vbTab
        TrimChars(2) = vbCr
        TrimChars(3) = vbLf

        Dim BeingHandled As String
        For Each sLine As String In SplitList

            ' Leading and trailing spaces, tabs, CRs and LFs are removed, and any CR left inside
            ' the line becomes a space. A CRLF text split on LF therefore yields clean lines.
            BeingHandled = sLine.TrimStart(TrimChars).TrimEnd(TrimChars)
            BeingHandled = BeingHandled.Replace(vbCr, " ")

            ' The order matters. Closing lines such as "End If" must lose a level before they are
            ' printed, and opening lines must gain one only after they are printed.
            AdjustTabsEndings(BeingHandled)
            TextOut.Append(Tabs & BeingHandled & SplitChars)
            AdjustTabsAll(BeingHandled)
        Next


    End Sub

#Region "Helper Functions"
    ''' <summary>
    ''' Each block opener raises NumTabs after its own line is written. Most tests skip lines whose
    ''' first character is a comment quote, and the outer "&lt;&gt; End ..." test keeps the closing
    ''' line of the same block from counting as an opener.
    ''' </summary>
    Private Sub AdjustTabsAll(ByVal line As String)
        If line.Length = 0 Then
            Exit Sub
        End If

        Dim tmpline As String = line
        tmpline = tmpline.TrimStart(CChar(" "))
        tmpline = tmpline.TrimStart(CChar(vbTab))

        If tmpline.Length >= 6 Then
            If tmpline.Substring(0, 6) = "Return" Then
            End If
        End If

        If Trim(line) <> "End Class" Then
            ' The keyword needs a space on each side, so "Private Class Foo" matches, while a line
            ' beginning with "Class", after trimming, does not.
            If InStr(line, " Class ") > 0 And Not line(0) = "'" Then
                NumTabs += 1
            End If
        Else
        End If

        If Trim(line) <> "End Enum" Then
            If InStr(line, " Enum ") > 0 And Not line(0) = "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If

        If Trim(line) <> "End Sub" Then
            If InStr(line, " Sub ") > 0 And Not line(0) = "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If

        If Trim(line) <> "End Function" Then
            If InStr(line, " Function ") > 0 And Not line(0) = "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If

        If Trim(line) <> "End Property" Then
            If InStr(line, " Property ") > 0 And Not line(0) = "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If

        If Trim(line) <> "End Get" Then
            If line.Length >= 3 Then
                ' Only a line starting with "Get" qualifies. "Get" itself counts, and so does
                ' "Get()" because index 4 is ")". "GetValue" does not, because index 4 is the
                ' letter "a".
                If line.Substring(0, 3) = "Get" Then
                    If line.Length <= 3 Then
                        NumTabs += 1
                    ElseIf line.Length > 4 Then
                        If Not Char.IsLetterOrDigit(CChar(line(4))) Then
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

        If Trim(line) <> "End Set" Then
            If (InStr(line, "Set ") > 0 Or InStr(line, "Set(") > 0) And Not line(0) = "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If

        If Trim(line) <> "End If" Then
            If line.Length >= 3 Then
                ' An If whose action follows Then on the same line opens no block.
                Dim afterThen As Integer = InStr(line, " Then ")
                Dim action As String = ""
                If afterThen > 0 Then action = line.Substring(afterThen + 5).Trim(" "c, ControlChars.Tab)
                If line.Substring(0, 3) = "If " And InStr(line, "End If") = 0 And (action = "" Or action.StartsWith("'")) Then
                    NumTabs += 1
                End If
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If

        End If

        If Trim(line) <> "Loop" Then

            ' Only "Do Until" and "Do While" open a level that "Loop" closes.
            If (InStr(line, "Do Until ") > 0 Or InStr(line, "Do While ") > 0) And Not line(0) = "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If

        End If

        If Trim(line) <> "Next" Then

            ' Any "For " anywhere in the line counts, so "For Each" lines indent too, and "Next"
            ' closes them.
            If InStr(line, "For ") > 0 And Not line(0) = "'" Then
                NumTabs += 1
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If

        End If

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

        If Trim(line) <> "End Select" Then
            If InStr(line, "Select Case") > 0 And Not line(0) = "'" Then
                ' A Select opens two levels and End Select removes two. Case lines then sit one
                ' level in, and their bodies two. For example, "Select Case x" at level 1 moves to
                ' 3. "Case 1" drops to 2, prints, and returns to 3. "End Select" drops back to 1.
                NumTabs += 2
            End If
        Else
            If NumTabs < 0 Then
                NumTabs = 0
            End If
        End If

        If Trim(line) <> "End Structure" Then
            If InStr(line, " Structure ") > 0 And Not line(0) = "'" Then
                NumTabs += 1
            End If
        End If

        If Trim(line) <> "End Namespace" Then
            If InStr(line, "Namespace") > 0 And Not line(0) = "'" Then
                NumTabs += 1
            End If
        Else
        End If

        If line.Length >= 4 Then
            If line.Substring(0, 4) = "Case" Then
                ' Case, Else, ElseIf, Catch and Finally are each lowered in AdjustTabsEndings and
                ' raised again here, so they print one level out from the body they introduce.
                NumTabs += 1
            End If
        End If

        If Trim(line) = "Else" Then
            NumTabs += 1
        End If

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

        If Trim(line) = "Finally" Then
            NumTabs += 1
        End If


        BuildTabs()

    End Sub

    ''' <summary>
    ''' Lowers NumTabs for closing and mid-block keywords before the line is written. The matching
    ''' rises for Else, ElseIf, Case, Catch and Finally happen in AdjustTabsAll after the line.
    ''' </summary>
    Private Sub AdjustTabsEndings(ByVal line As String)
        If line.Length = 0 Then
            Exit Sub
        End If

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

        If Trim(line) = "Next" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End Try" Then
            NumTabs -= 1
        End If

        If Trim(line) = "End Select" Then
            ' Removes both levels that "Select Case" added in AdjustTabsAll.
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
    ''' Rebuilds Tabs from scratch on every call. A count that has gone below 1 is reset to 0, so
    ''' too many closing lines print at the left margin and never produce negative indentation.
    ''' </summary>
    Private Sub BuildTabs()
        Tabs = ""
        If NumTabs >= 1 Then
            For i As Integer = 0 To NumTabs - 1
                Tabs += vbTab
            Next
        Else
            NumTabs = 0
            Tabs = ""

        End If
    End Sub
#End Region
End Class
End Namespace
