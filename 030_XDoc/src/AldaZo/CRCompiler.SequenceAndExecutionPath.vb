Imports XDoc.CRStickyNote
Imports BradaVex.XdocFolders
Imports System.Web.HttpUtility
Imports Infragistics.Win.UltraWinExplorerBar
Imports DevExpress.XtraTreeList
Imports Infragistics.Win.UltraWinDataSource
Imports XDoc.CRCurrencyFormat
Imports CRText.PlainTextTable
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Data.SqlClient
Imports CRSearch.SearchControl
Imports XDoc.CRCredentials
Imports XDoc.CRPackageHeader
Imports System.ServiceProcess
Imports XDoc.CRRule
Imports XDoc.AldaZo
Imports XDoc.CRUser
Imports System.Web

Namespace AldaZo
Partial Public Class CRCompiler


    ''' <summary>
    ''' Build the batch array (or any array based on the passed variable
    ''' </summary>
    ''' <param name="BeforeOrAfterType">Type of batch object (after, before, etc.)</param>
    ''' <returns>Subset of batch objects</returns>
    ''' <remarks>To support before and after batch objects</remarks>
    Public Function BuildBatchArray(ByVal BeforeOrAfterType As String) As CRCollectionCRObjectIcon

        Dim d, de As DictionaryEntry
        Dim o As CRObjectIcon
        Dim CorrectSequence As New CRCollectionCRObjectIcon
        Dim list As New SortedList

        ' Results come back in the SortedList's key order of Tag, not diagram order; two matching
        ' objects with the same Tag make Add throw ArgumentException.
        For Each o In pdoc.CRObjectArray
            If o.DataType = CRObjectIcon.DataTypes.BATCH Then
                ' WithinSequence objects are never returned, even when BeforeOrAfterType is
                ' "WithinSequence".
                If DirectCast(o, BatchCRObjectIcon).RunWhen <> BatchCRObjectIcon.BatchSendWhenTypes.WithinSequence Then
                    ' The RunWhen member name is compared as text, so BeforeOrAfterType must be
                    ' spelled exactly as the enum member.
                    If (DirectCast(o, BatchCRObjectIcon).RunWhen.ToString() = BeforeOrAfterType) Then
                        list.Add(DirectCast(o, BatchCRObjectIcon).Tag, o)
                    End If
                End If
            End If
        Next

        Dim denum As IDictionaryEnumerator
        denum = list.GetEnumerator()
        While denum.MoveNext
            de = denum.Current
            CorrectSequence.Add(DirectCast(de.Value, BatchCRObjectIcon))
        End While

        o = Nothing
        list.Clear()
        list = Nothing
        Return CorrectSequence
    End Function


    Private Function BuildDriveMappingsArray() As CRCollectionCRObjectIcon

        Dim Mydict As DictionaryEntry
        Dim o As CRObjectIcon
        Dim CorrectSequence As New CRCollectionCRObjectIcon

        For Each o In pdoc.CRObjectArray
            If o.DataType = CRObjectIcon.DataTypes.MAPDRIVE Then
                ' DirectCast throws InvalidCastException if an object marked MAPDRIVE is not a
                ' MapDriveCRObjectIcon; the result keeps CRObjectArray order.
                CorrectSequence.Add(DirectCast(o, MapDriveCRObjectIcon))
            End If
        Next

        o = Nothing
        Return CorrectSequence
    End Function


    Private Function BuildRetailLinkObjectsArray() As CRCollectionCRObjectIcon

        Dim Mydict As DictionaryEntry
        Dim o As CRObjectIcon
        Dim CorrectSequence As New CRCollectionCRObjectIcon

        For Each o In pdoc.CRObjectArray
            If o.DataType = CRObjectIcon.DataTypes.RETAILLINK Then
                ' DirectCast throws InvalidCastException if an object marked RETAILLINK is not a
                ' WRLCRObjectIcon; the result keeps CRObjectArray order.
                CorrectSequence.Add(DirectCast(o, WRLCRObjectIcon))
            End If
        Next

        o = Nothing
        Return CorrectSequence
    End Function

    ''' <summary>
    ''' Build execution path for just an event
    ''' </summary>
    ''' <returns>Collection of object icons</returns>
    Public Function BuildSequenceArray(ByRef ptrDoc As XDocument, ByRef ErrorStrings As ArrayList) As CRCollectionCRObjectIcon
        Dim c As Connections
        Dim Mydict As DictionaryEntry
        Dim o As CRObjectIcon
        Dim StartObject As CRObjectIcon = Nothing
        Dim CurObj As CRObjectIcon
        Dim FirstAlias As String
        Dim EndObject As CRObjectIcon = Nothing
        Dim NextAlias As String
        Dim NextObject As CRObjectIcon
        Dim ErrorMsg As String
        Dim CurPos As Integer
        Dim Sequence As Boolean
        Dim Connected As Boolean
        Dim ctr As Integer
        Dim CRLF As String = vbCrLf
        Dim TempPos As Integer

        If ErrorStrings Is Nothing Then
            ErrorStrings = New ArrayList
        End If

        ErrorMsg = ""
        ' Primary WIP list of objects
        Dim rawList As New CRCollectionCRObjectIcon

        ' Master Sequence List
        Dim CorrectSequence As New CRCollectionCRObjectIcon

        ' This little code segment strips out blocks of unrelated
        ' objects from the sequence array
        For Each o In ptrDoc.CRObjectArray
            ' An object counts as connected if it is either end of any connection; objects with
            ' none are dropped before the start and end are chosen.
            Connected = False
            For Each c In ptrDoc.ConnectionArray
                If c.ToCRObject = o.Tag Or c.FromCRObject = o.Tag Then
                    Connected = True
                    Exit For
                End If
            Next
            If Connected Then
                rawList.Add(o)
            End If
        Next

        ' First Step:
        ' Determine the middle, correct starting point
        ' of the array.  This would be an object that has inputs on the left side,
        ' but no connections on the right side.
        For Each o In rawList
            Connected = False
            For Each c In ptrDoc.ConnectionArray
                If c.ToCRObject = o.Tag Then
                    Connected = True
                End If
            Next

            If Connected = False Then
                StartObject = o
                Exit For
            End If
        Next

        ' Finally, determin the right end of the 
        ' Array
        For Each o In rawList
            Connected = False
            For Each c In ptrDoc.ConnectionArray
                If c.FromCRObject = o.Tag Then
                    Connected = True
                End If
            Next

            If Connected = False Then
                EndObject = o
                Exit For
            End If
        Next
        ' Now I have the beginning point of the array
        ' and the ending point of the array

        '---------------------------------------------------------------
        ' If the Start object is nothing, it could be that there are only
        ' batch objects for the event.  In that case, the user hasn't
        ' picked a starting point for exporting, so the program should
        ' just use the first batch object as a starting point
        If StartObject Is Nothing Then
            If CorrectSequence Is Nothing Then
                CorrectSequence = New CRCollectionCRObjectIcon
            End If

            For Each o In ptrDoc.CRObjectArray
                If TypeOf o Is BATCHJobCRObjectIcon Then
                    StartObject = o
                    CorrectSequence.Add(o)
                    Exit For
                End If
            Next
            Return CorrectSequence
        End If

        CurObj = StartObject
        FirstAlias = StartObject.Tag
        NextObject = Nothing
        NextAlias = ""

        ' Using the starting and ending points, 
        ' fill in this rough array with the rest of the objects
        Dim MaxLoop As Boolean = False
        Dim tctr As Integer = 0
        Dim m As Integer

        CorrectSequence.Add(StartObject)

        Do Until MaxLoop = True
            NextAlias = ""
            ' find the object connected to the current object that is FROM the current object
            For Each c In ptrDoc.ConnectionArray
                If c.FromCRObject = CurObj.Tag Then
                    ' If an object has several outgoing connections, the last one in
                    ' ConnectionArray wins, so only one branch is followed and the others never
                    ' enter the sequence.
                    NextAlias = c.ToCRObject
                End If
            Next

            ' If that from object is found, add it to the array and reset values
            ' for next iteration.  If it is not found, then something is wrong.
            If NextAlias <> "" Then
                CurObj = ptrDoc.CRObjectArray.ItemData(FirstAlias)
                NextObject = ptrDoc.CRObjectArray.ItemData(NextAlias)
                CorrectSequence.Add((NextObject))
                CurObj = NextObject
                FirstAlias = NextObject.Tag
                NextObject = Nothing
                NextAlias = ""
                ' This is a dirty little way to get out of the loop, sometimes
                ' the converter gets caught in this loop forever if it reaches the end object
                ' and layout is confusing.  This test makes it exit more gracefully
                If FirstAlias = EndObject.Tag Then
                    MaxLoop = True
                End If
            Else
                MaxLoop = True
            End If
            tctr += 1
            ' The 1000-step cap ends a walk that circles without reaching EndObject or a dead end;
            ' the sequence then holds at most 1001 entries, repeats included.
            If tctr >= 1000 Then
                MaxLoop = True
            End If
        Loop
        ' End part 1 of code


        ' Start Part 2
        ' Make sure there's not an unqueal number of LOOP START / LOOP END shapes
        Dim StartLoopObjects As CRCollectionCRObjectIcon
        Dim EndLoopObjects As CRCollectionCRObjectIcon
        StartLoopObjects = New CRCollectionCRObjectIcon
        For Each o In CorrectSequence
            If TypeOf o Is BATCHFolderWatchCRObjectIcon Then
                StartLoopObjects.Add(o)
            End If
        Next
        EndLoopObjects = New CRCollectionCRObjectIcon
        For Each o In CorrectSequence
            If TypeOf o Is BATCHLoopLogicCRObjectIcon Then
                EndLoopObjects.Add(o)
            End If
        Next
        If StartLoopObjects.Count <> EndLoopObjects.Count Then
            ErrorMsg = "Error: Loop count mismatch" & CRLF
            ErrorMsg &= "Each looping object must have a matching end loop object"
            ErrorStrings.Add(ErrorMsg)
        End If

        ' Pairing runs only when ErrorStrings is empty, and that includes any entries the caller
        ' passed in, so any error leaves every MatchingObject unset.
        If ErrorStrings.Count = 0 Then
            TempPos = StartLoopObjects.Count - 1
            ctr = 0
            For Each o In StartLoopObjects
                ' Pairing runs inward: the first loop start gets the last loop end. With starts
                ' S1,S2 and ends E1,E2 in sequence order, S1 pairs with E2 and S2 with E1.
                DirectCast(EndLoopObjects(TempPos - ctr), BATCHLoopLogicCRObjectIcon).MatchingAliasObject = o.Alias
                DirectCast(EndLoopObjects(TempPos - ctr), BATCHLoopLogicCRObjectIcon).MatchingObject = o
                ctr += 1
            Next

            ' Now fill in each of the sequence loop objects with
            ' the alias and iconkey it connects with

            For Each EndObject In EndLoopObjects
                For Each o In CorrectSequence
                    ' The match is copied to the first sequence object with the same Alias; the
                    ' cast requires that object to be a loop-end object, or InvalidCastException
                    ' is thrown.
                    If EndObject.Alias = o.Alias Then
                        DirectCast(o, BATCHLoopLogicCRObjectIcon).MatchingAliasObject = DirectCast(EndObject, BATCHLoopLogicCRObjectIcon).MatchingAliasObject
                        DirectCast(o, BATCHLoopLogicCRObjectIcon).MatchingObject = DirectCast(EndObject, BATCHLoopLogicCRObjectIcon).MatchingObject

                        Exit For
                    End If
                Next
            Next
        End If

        ' Part 3
        ' Make sure every IF case has a matching END IF
        ErrorMsg = ""
        StartLoopObjects = New CRCollectionCRObjectIcon
        For Each o In CorrectSequence
            If TypeOf o Is BATCHIfCRObjectIcon Then
                StartLoopObjects.Add(o)
            End If
        Next
        EndLoopObjects = New CRCollectionCRObjectIcon
        For Each o In CorrectSequence
            If TypeOf o Is BATCHEndIfCRObjectIcon Then
                EndLoopObjects.Add(o)
            End If
        Next
        ' Only the counts are compared; IF and END IF objects are not paired or checked for order
        ' here.
        If StartLoopObjects.Count <> EndLoopObjects.Count Then
            ErrorMsg = "Error: Unmatched If / EndIf objects" & CRLF
            ErrorMsg &= "Each IF object must have a matching END IF object"
            ErrorStrings.Add(ErrorMsg)
        End If

        '' Final error checking
        '' this makes sure that when there is an elseif or an else object, that somewhere back there is a
        '' matching IF case.  An array would be better that this, but this works.
        Dim OtherCases As New ArrayList
        Dim DFF As Boolean
        For CurPos = 0 To CorrectSequence.Count - 1
            If TypeOf (CorrectSequence(CurPos)) Is BATCHElseCRObjectIcon Then
                OtherCases.Add(CurPos)
            End If
            If TypeOf (CorrectSequence(CurPos)) Is BATCHElseIfCRObjectIcon Then
                OtherCases.Add(CurPos)
            End If
        Next
        ' Any IF earlier in the sequence satisfies an ELSE or ELSE IF, even one whose END IF has
        ' already appeared; one with no IF before it is reported by Alias.
        For Each CurPos In OtherCases
            DFF = False
            TempPos = CurPos - 1
            For ctr = TempPos To 0 Step -1
                If ctr < 0 Then
                    Exit For
                End If
                If TypeOf (CorrectSequence(ctr)) Is BATCHIfCRObjectIcon Then
                    DFF = True
                    Exit For
                End If
            Next
            If DFF = False Then
                ErrorMsg = "Error: Unmatched ELSE or ELSE IF objects (" & CorrectSequence(CurPos).Alias & ")" & CRLF
                ErrorMsg &= "Each ELSE or ELSE IF object must have a matching IF object"
                ErrorStrings.Add(ErrorMsg)
            End If
        Next
        o = Nothing
        rawList = Nothing
        StartObject = Nothing
        EndObject = Nothing
        CurObj = Nothing
        NextObject = Nothing
        StartLoopObjects = Nothing
        EndLoopObjects = Nothing

        Return CorrectSequence

    End Function

    ''' <summary>
    ''' Build the execution path
    ''' </summary>
    ''' <returns>Arraylist of connections sorted in the correct order</returns>
    Public Function BuildExecutionPath() As ArrayList
        Dim c As Connections
        Dim oName As String = ""
        Dim iFound As Boolean
        Dim NewFrom As String
        Dim s As String = ""
        FatalError = ""

        ' ExecutionPath is class state, rebuilt on every call; SetDependence reorders it in place.
        ExecutionPath = New ArrayList
        If pdoc Is Nothing Then
            ExecutionPath = Nothing
            Return ExecutionPath
        End If
        Try
            Dim i As CRObjectIcon
            ' Only Transformer tags enter the path, in CRObjectArray order.
            For Each i In pdoc.CRObjectArray
                If i.DataType = CRObjectIcon.DataTypes.Transfomer Then
                    ExecutionPath.Add(i.Tag)
                End If
            Next
            For Each i In pdoc.CRObjectArray
                If Not (i.DataType = CRObjectIcon.DataTypes.Transfomer) And _
                Not (i.DataType = CRObjectIcon.DataTypes.COMMENT) And _
                Not (i.DataType = CRObjectIcon.DataTypes.BATCH) And _
                Not (i.DataType = CRObjectIcon.DataTypes.MAIL) And _
                Not (i.DataType = CRObjectIcon.DataTypes.PrePostJob) Then
                    ' First, find the first connection
                    iFound = False
                    ' With several incoming connections, oName ends as the source of the last one
                    ' in ConnectionArray.
                    For Each c In pdoc.ConnectionArray
                        If c.ToCRObject = i.Tag Then
                            oName = c.FromCRObject
                            iFound = True
                        End If
                    Next
                    ' Now, find the dependent connections
                    If iFound Then
                        For Each c In pdoc.ConnectionArray
                            If c.FromCRObject = i.Tag Then
                                NewFrom = c.ToCRObject
                                ' Each object's upstream source is moved ahead of each of its
                                ' downstream targets when it sits after them.
                                SetDependence(oName, NewFrom)
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            s = ex.Message
            FatalError = s
        Finally
            ' On any exception the result is Nothing and FatalError holds the message; FatalError
            ' is "" after a call that raised nothing.
            If s.Trim <> "" Then
                ExecutionPath = Nothing
            End If
        End Try

        Return ExecutionPath
    End Function

    ''' <summary>
    ''' Using build sequence build array, build the execution path
    ''' for only a single event
    ''' </summary>
    Public Function BuildExecutionPathForSequence(ByRef ErrorStrings As ArrayList) As ArrayList
        Dim SeqArray As CRCollectionCRObjectIcon
        Dim CRLF As String = vbCrLf
        Dim ErrMsg As String
        Dim oName As String
        Dim o As CRObjectIcon
        Dim s As String
        Dim ret As New ArrayList
        ' ErrorStrings is ByRef; a Nothing argument is replaced by a new list the caller sees.
        If ErrorStrings Is Nothing Then
            ErrorStrings = New ArrayList
        End If
        If pdoc Is Nothing Then
            ret = Nothing
            Return ret
        End If
        Try

            SeqArray = BuildSequenceArray(pdoc, ErrorStrings)

            ' Any entry, including ones present before the call, returns an empty list rather than
            ' Nothing. Nothing means only that pdoc is Nothing, so callers must check ErrorStrings
            ' to tell an error from an empty sequence.
            If ErrorStrings.Count > 0 Then
                oName = ""
                For Each oName In ErrorStrings
                    ErrMsg = oName & CRLF
                Next
                ' Exit this function because there's a problem with linkage
                Return ret
            End If

            For Each o In SeqArray
                ret.Add(o)
            Next
            Return ret

        Catch ex As Exception
            ' An exception also yields the empty list, with its message added to ErrorStrings.
            ErrorStrings.Add(ex.Message)
            Return ret
        Finally

        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Set the dependence.  Using the Execution Path Order, move the dependent connection right after
    ''' the first connection.  This is done because if you are linked to a matrix next that is
    ''' executed prior to the starting point, it should be executed right after the starting point
    ''' Basically, like a QuickSort, you are reordering the like-linked execution objects
    '''   Also
    '''   Otherwise, it looks confusing since it would update an array before it gets
    '''   the data it needs!!!!
    ''' </summary>
    ''' <param name="First">Destination Connection</param>
    ''' <param name="Second">Originating Connection</param>
    ''' <remarks>The execution path arraylist is a class level variable</remarks>
    Private Sub SetDependence(ByVal First As String, ByVal Second As String)
        Dim Pos As Integer
        Dim PosSecond As Integer
        Dim s As String

        Try
            Pos = ExecutionPath.IndexOf(First)
            PosSecond = ExecutionPath.IndexOf(Second)
            ' First already at the front, or already ahead of Second, needs no move.
            If Pos = 0 Then Exit Sub
            If Pos < PosSecond Then Exit Sub
            If PosSecond < 0 Then Exit Sub
            ' if you get here, remove and add to the correct spot in the array'
            s = ExecutionPath.Item(Pos)
            ExecutionPath.Remove(s)
            ExecutionPath.Insert(PosSecond, s)
        Catch ex As Exception
            ' No need to handle error because if screw up, the execution path is the normal array
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites each Alias.Column reference to a column of Inputs or References as
    ''' Alias.Column.Value.
    ''' </summary>
    Public Function RefactorDataTypes(ByVal FuncCode As String, ByVal Inputs As CRCollectionCRObjectIcon, ByVal References As CRCollectionCRObjectIcon) As String
        Dim CRLF As String = vbCrLf
        Dim s, sKey As String
        Dim fs As CRFs.CRStructure.FileStructure
        Dim hb, hbMetaData As Hashtable
        Dim c As Char
        Dim pos, qty As Integer
        Dim s2, s3 As String
        Dim oList() As String
        Dim sWord As String
        Dim wrd As String
        Dim result As String = ""
        Dim curObj As CRObjectIcon
        Dim curStartPos As Integer
        Dim ctr As Integer
        Dim wl As ArrayList
        Dim ic() As String
        Dim line As String
        Dim w As String
        Dim newObj As String
        Dim w2 As String
        Dim BreakChars() As Char = {";".Chars(0), ".".Chars(0), " ".Chars(0), ",".Chars(0), _
                            ":".Chars(0), "!".Chars(0), "@".Chars(0), _
                            "#".Chars(0), "$".Chars(0), "%".Chars(0), _
                            "^".Chars(0), "&".Chars(0), "*".Chars(0), _
                            "(".Chars(0), ")".Chars(0), "[".Chars(0), "]".Chars(0), "<".Chars(0), ">".Chars(0), "/".Chars(0), _
                            """".Chars(0), Chr(10), vbTab.Chars(0), CRLF.Chars(0), Chr(8)}
        Dim StartPosition As Integer
        Dim length As Integer
        Dim ctrOffset As Integer

        Try
            s = FuncCode
            hbMetaData = New Hashtable
            hb = New Hashtable
            ' First, build a list of appropriate columns
            For Each curObj In Inputs
                Try
                    ' Hashtable.Add throws on a duplicate key; the empty Catch keeps the first
                    ' entry and moves on. Lookups are case-sensitive.
                    hb.Add(curObj.Alias, curObj.Alias)
                Catch ex As Exception
                End Try
                For Each fs In curObj.ColumnLayout
                    sKey = curObj.Alias.Trim & "." & fs.AliasColumnName.Trim

                    Try
                        hbMetaData.Add(sKey, sKey)
                    Catch ex As Exception
                    End Try
                Next
            Next

            For Each curObj In References
                Try
                    hb.Add(curObj.Alias, curObj.Alias)
                Catch ex As Exception

                End Try
                For Each fs In curObj.ColumnLayout
                    sKey = curObj.Alias.Trim & "." & fs.AliasColumnName.Trim

                    Try
                        hbMetaData.Add(sKey, sKey)
                    Catch ex As Exception
                    End Try
                Next
            Next

            ' Now, iterate thru each line in the funcCode
            oList = s.Split(Chr(10))
            s2 = ""
            curStartPos = 0

            pos = 0
            sWord = ""
            wl = New ArrayList
            ' Now iterate thru each word in the line
            For Each line In oList
                w = ""
                w = CStr(line)


                w = w.TrimStart(Chr(9))
                ic = w.Split(" ")
                wl.Clear()
                For Each wrd In ic
                    If Not wrd Is Nothing Then
                        If Not wrd.Trim = "" Then
                            wl.Add(wrd)
                        End If
                    End If
                Next
                w2 = ""
                sWord = ""
                curStartPos = 0
                pos = 0
                newObj = line
                ctrOffset = 0
                ' ctr and the positions from GetLastWord index the unchanged line; ctrOffset
                ' converts them to positions in newObj, which grows six characters per insertion.
                For ctr = 1 To line.Length

                    GetLastWord(line, ctr, curStartPos, pos)
                    ' pos receives the word length from GetLastWord, not a position.
                    sWord = CStr(line.Substring(curStartPos, pos))
                    wrd = hb.Item(sWord)
                    ' w2 keeps the last alias seen on this line, so a column is recognised only
                    ' after an alias has appeared earlier on the same line.
                    If Not wrd Is Nothing Then
                        w2 = sWord
                    End If

                    If Not w2.Trim = "" Then
                        If Not sWord.Trim = "" Then
                            wrd = hbMetaData.Item(w2 & "." & sWord)
                            If Not wrd Is Nothing Then
                                Dim YesItCanEval As Boolean = True
                                ' A line that is just "Return Alias.Column", optionally followed
                                ' by a ' comment, is left without .Value. Words here come from
                                ' splitting on spaces after leading tabs are trimmed.
                                If wl.Count >= 2 Then
                                    If wl.Item(0) = "Return" Then
                                        If wl.Item(1) = w2 & "." & sWord Then
                                            If wl.Count > 2 Then
                                                If CStr(wl.Item(2)).Length > 0 Then
                                                    If CStr(wl.Item(2)).Chars(0) = "'"c Then
                                                        YesItCanEval = False
                                                    End If
                                                End If
                                            Else
                                                YesItCanEval = False
                                            End If
                                        End If
                                    End If
                                End If


                                ' The character after the word must be a break char, or the scan
                                ' is still inside a longer word. A word at the very end of the
                                ' line has no following character and gets .Value.
                                If (curStartPos + pos + ctrOffset) < newObj.Length Then
                                    Try
                                        c = newObj.Chars(curStartPos + pos + ctrOffset)
                                        If CStr(c).IndexOfAny(BreakChars) = -1 Then
                                            YesItCanEval = False
                                        End If
                                        ' An existing .Value or .IsNull after the column keeps it
                                        ' from being doubled; the bounds tests keep Substring
                                        ' inside newObj.
                                        If CStr(c) = "." Then
                                            Try


                                                If (curStartPos + pos + ctrOffset + 6 - 1) <= newObj.Length - 1 Then


                                                    If newObj.Substring(curStartPos + pos, 6) = ".Value" Then
                                                        YesItCanEval = False
                                                    End If
                                                    If newObj.Substring(curStartPos + pos + ctrOffset, 6) = ".Value" Then
                                                        YesItCanEval = False
                                                    End If
                                                End If
                                            Catch
                                            End Try

                                            Try

                                                If (curStartPos + pos + ctrOffset + 7 - 1) <= newObj.Length - 1 Then


                                                    If newObj.Substring(curStartPos + pos, 7) = ".IsNull" Then
                                                        YesItCanEval = False
                                                    End If
                                                    If newObj.Substring(curStartPos + pos + ctrOffset, 7) = ".IsNull" Then
                                                        YesItCanEval = False
                                                    End If
                                                End If
                                            Catch
                                            End Try
                                        End If
                                    Catch
                                    End Try
                                End If
                                If YesItCanEval Then
                                    newObj = newObj.Insert(curStartPos + pos + ctrOffset, ".Value")
                                    ctrOffset += 6      ' Offset because the string is now longer than the original
                                    ' Skip the next position. There, GetLastWord would step back
                                    ' over the break char after the column and return the same
                                    ' word again. Without this skip, "A.B + 1" would get ".Value"
                                    ' inserted twice after B.
                                    ctr += 1
                                End If
                            End If
                        End If
                    End If

                Next

                s2 &= newObj & CRLF
            Next
            ' s2 always ends with the CRLF added above, so it has at least two characters and only
            ' that final separator is removed; an empty FuncCode returns "".
            If s2.Chars(s2.Length - 2) = vbCr Then
                If s2.Chars(s2.Length - 1) = vbLf Then
                    s2 = s2.Substring(0, s2.Length - 2)
                End If
            End If

            Return s2

        Catch ex As Exception
            Throw ex
        Finally
            oList = Nothing
            ic = Nothing
            wl = Nothing
            hbMetaData = Nothing
            hb = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the start and length of the run of non-break characters ending before curPos. For
    ''' "A.B" with curPos 3, startPosition is 2 and length is 1 ("B").
    ''' </summary>
    Private Sub GetLastWord(ByVal fullString As String, ByVal curPos As Integer, ByRef startPosition As Integer, ByRef length As Integer)
        ' This function parses backwards until you hit a period,
        ' a space, or the start of the string.  It returns everything between that last
        ' bit of character and the period at the end
        Dim c As Char
        Dim s As String
        Dim ctr As Integer
        Dim string1 As String
        Dim CRLF As String = vbCrLf
        Dim c2() As Char
        Dim BreakChars() As Char = {";".Chars(0), ".".Chars(0), " ".Chars(0), ",".Chars(0), _
                            ":".Chars(0), "!".Chars(0), "@".Chars(0), _
                            "#".Chars(0), "$".Chars(0), "%".Chars(0), _
                            "^".Chars(0), "&".Chars(0), "*".Chars(0), _
                            "(".Chars(0), ")".Chars(0), "[".Chars(0), "]".Chars(0), "<".Chars(0), ">".Chars(0), "/".Chars(0), _
                            """".Chars(0), Chr(10), vbTab.Chars(0), CRLF.Chars(0), Chr(8)}

        Dim finishParse As Boolean
        finishParse = False
        ctr = 0
        ' A break char just before curPos is skipped first, so curPos 2 in "A.B" still yields "A".
        If curPos > 0 Then
            ' CStr of a Char array gives one string of those characters; InStr returns a 1-based
            ' index, or 0 when the character is not a break char.
            Dim RC As Integer = InStr(CStr(BreakChars), CStr(fullString.Chars(curPos - 1)))
            If RC > 0 Then
                curPos -= 1
            End If
        End If

        While finishParse = False
            ReDim Preserve c2(ctr)
            curPos -= 1
            If curPos < 0 Then
                finishParse = True
                Exit While
            End If
            Dim RC As Integer = InStr(CStr(BreakChars), CStr(fullString.Chars(curPos)))
            If RC > 0 Then
                finishParse = True
                Exit While
            End If
            c2(ctr) = fullString.Chars(curPos)
            ctr = ctr + 1
        End While
        ' If the first character scanned is a break char, length is 0 and the word is empty.
        startPosition = curPos + 1
        length = ctr
    End Sub

 
End Class
End Namespace
