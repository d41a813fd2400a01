' A schema editor form that creates, opens and saves an XML schema file as a Message object and
' shows its nested segments in a tree. Each tree node's Tag holds the Message or Segment it stands
' for. Segment and element edits change that model object and the tree or list at the same time,
' then call LoadMappingsList to rebuild the mapping view. The handlers share _message,
' _currentSchemaPath and the last-clicked node and element. Context-menu handlers depend on
' MouseDown, Click or DoubleClick having recorded clickedNode or clickedElement first.
Imports EvmeLio.PelroDor.EvmeLio
Imports System.IO

Namespace AldaZo
Partial Public Class EDIParser
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Creates a schema by writing an empty Message to the chosen path and reading it straight
    ''' back, so the tree is built from what the file now holds.
    ''' </summary>
    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        Dim sfd As New SaveFileDialog
        sfd.CheckFileExists = False
        sfd.OverwritePrompt = True
        sfd.Title = "New EDI Schema File"
        sfd.Filter = "XML Files (*.xml)|*.xml"
        If sfd.ShowDialog <> DialogResult.Cancel Then
            ' The dot test looks at the whole path, so a dot anywhere, even in a folder name,
            ' stops ".xml" from being appended.
            If InStr(sfd.FileName, ".") = 0 Then
                sfd.FileName = sfd.FileName.Trim & ".xml"
            End If
            _currentSchemaPath = sfd.FileName
            Me.Text = _AppName & " - " & _currentSchemaPath
            txtSchemaFile.Text = _currentSchemaPath

            _message = New Message
            _message.Serialize(_currentSchemaPath)
            ' This fresh instance only serves as the object Deserialize is called on; its result
            ' replaces it on the next line.
            _message = New Message

            _message = _message.Deserialize(_currentSchemaPath)
            LoadMessageIntoTree()
        End If

    End Sub

    ''' <summary>
    ''' Title and path are set before the load. On failure they are reset to empty. _message is only
    ''' replaced after Deserialize returns without throwing.
    ''' </summary>
    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        Dim ofd As New OpenFileDialog
        ofd.Title = "Select EDI Schema File"
        ofd.Filter = "XML Files (*.xml)|*.xml"
        ofd.CheckFileExists = True
        If ofd.ShowDialog <> DialogResult.Cancel Then
            _currentSchemaPath = ofd.FileName
            Me.Text = _AppName & " - " & _currentSchemaPath
            txtSchemaFile.Text = _currentSchemaPath
            Try
                Dim loadedMessage As New Message
                loadedMessage = loadedMessage.Deserialize(_currentSchemaPath)
                _message = loadedMessage
                LoadMessageIntoTree()
            Catch ex As Exception
                Dim eMsg As String
                Dim crlf As String = vbCrLf

                eMsg = "Unable to parse EDI schema, is this a valid file?" & crlf
                eMsg &= "File: [" & _currentSchemaPath & "]" & crlf
                eMsg &= crlf
                ' The dialog text ends with text built from the exception by the helper, after the
                ' file path and a blank line.
                eMsg &= PelreTo.PririRia.StreamHelper.ParseException(ex)

                MsgBox(eMsg, MsgBoxStyle.Exclamation, "Error")
                Me.Text = _AppName
                txtSchemaFile.Text = String.Empty
                _currentSchemaPath = String.Empty
            End Try
        End If
    End Sub

    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        SaveLocalSchema()
    End Sub

    ''' <summary>
    ''' Shared by Save and the Apply button. It does nothing when no message is loaded, and shows
    ''' write errors instead of rethrowing them.
    ''' </summary>
    Private Sub SaveLocalSchema()
        Try
            If _message IsNot Nothing Then
                _message.Serialize(_currentSchemaPath)
            End If
        Catch ex As Exception
            MsgBox(PelreTo.PririRia.StreamHelper.ParseException(ex), MsgBoxStyle.OkOnly, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when a message exists. The title and path box change only after Serialize returns.
    ''' </summary>
    Private Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        Dim sfd As New SaveFileDialog

        If Not _message Is Nothing Then
            sfd.Title = "Save Schema File As..."
            sfd.Filter = "XML Files (*.xml)|*.xml"
            sfd.CheckFileExists = False
            sfd.OverwritePrompt = True
            If sfd.ShowDialog <> DialogResult.Cancel Then
                Try
                    If InStr(sfd.FileName, ".") = 0 Then
                        sfd.FileName = sfd.FileName.Trim & ".xml"
                    End If
                    _currentSchemaPath = sfd.FileName
                    _message.Serialize(_currentSchemaPath)
                    Me.Text = _AppName & " - " & _currentSchemaPath
                    txtSchemaFile.Text = _currentSchemaPath
                Catch ex As Exception
                    MsgBox(PelreTo.PririRia.StreamHelper.ParseException(ex), MsgBoxStyle.OkOnly, "Error")
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' The tree and element list are cleared even when _message is Nothing, which leaves an empty
    ''' editor. The root node uses image 0 and carries the Message. Segments use image 1 and carry
    ''' their Segment.
    ''' </summary>
    Public Sub LoadMessageIntoTree()
        sTree.Nodes.Clear()
        eList.Items.Clear()

        If _message Is Nothing Then Exit Sub
        Dim treeMessageNode As New TreeNode("Message Envelope")
        treeMessageNode.Tag = _message
        treeMessageNode.ImageIndex = 0
        treeMessageNode.SelectedImageIndex = 0
        sTree.Nodes.Add(treeMessageNode)
        Dim s As Segment
        For Each s In _message.Segments
            CreateTreeSegment(s, treeMessageNode)
        Next
        ' The mapping list is rebuilt from the same _message after every tree reload.
        sTree.ExpandAll()
        LoadMappingsList()
    End Sub

    ''' <summary>
    ''' Builds the subtree depth-first. A segment is shown dark red when any of its own elements has
    ''' a mappedColumnName that is not Nothing. A blank name counts here, although the mapping list
    ''' skips blanks. Children's mappings do not colour the parent.
    ''' </summary>
    Private Sub CreateTreeSegment(ByVal segment As Segment, ByVal branch As TreeNode)
        Dim treeSegmentNode As New TreeNode(segment.Name)
        treeSegmentNode.Tag = segment
        treeSegmentNode.ImageIndex = 1
        treeSegmentNode.SelectedImageIndex = 1
        branch.Nodes.Add(treeSegmentNode)

        Dim e As Element
        For Each e In segment.Elements
            If Not (e.mappedColumnName Is Nothing) Then
                treeSegmentNode.ForeColor = Color.DarkRed
                Exit For
            End If
        Next
        Dim s As Segment
        For Each s In segment.Segments
            CreateTreeSegment(s, treeSegmentNode)
        Next
    End Sub

    ''' <summary>
    ''' Adds one node without recursion or colouring, then scrolls to it and selects it. Selecting
    ''' it raises AfterSelect, which refills the element list for the new segment.
    ''' </summary>
    Public Sub AddTreeSegment(ByVal parentNode As TreeNode, ByVal newSegment As Segment)
        Dim treeSegmentNode As New TreeNode(newSegment.Name)
        treeSegmentNode.Tag = newSegment
        treeSegmentNode.ImageIndex = 1
        treeSegmentNode.SelectedImageIndex = 1
        parentNode.Nodes.Add(treeSegmentNode)
        treeSegmentNode.EnsureVisible()
        sTree.SelectedNode = treeSegmentNode
    End Sub

    Public Sub RemoveTreeSegment(ByVal segmentNode As TreeNode)
        Dim prevNode As TreeNode
        ' The parent is read before removal, because a detached node has no parent. Selecting the
        ' parent afterwards refreshes the element list through AfterSelect.
        prevNode = segmentNode.Parent
        sTree.Nodes.Remove(segmentNode)
        sTree.SelectedNode = prevNode
    End Sub


    ''' <summary>
    ''' clickedNode comes from a right-click or double-click in MouseDown. If none was recorded, the
    ''' dialog still shows but nothing is added.
    ''' </summary>
    Private Sub cmnuAddSegment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuAddSegment.Click
        Dim s As New SegmentForm
        If s.ShowDialog = DialogResult.OK Then
            'add segment to selected segment
            Dim newSegment As New Segment(s.SegmentName, s.StartTag)
            If Not clickedNode Is Nothing Then
                AddTreeSegment(clickedNode, newSegment)
                ' The root node's Tag is the Message and every other node's Tag is a Segment, so
                ' the new segment goes into whichever Segments collection the clicked node holds.
                If clickedNode.Tag.GetType Is GetType(Message) Then
                    CType(clickedNode.Tag, Message).Segments.Add(newSegment)
                Else
                    CType(clickedNode.Tag, Segment).Segments.Add(newSegment)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Editing applies only to Segment nodes, so the Message root is refused.
    ''' </summary>
    Private Sub cmnuEditSegment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuEditSegment.Click
        Dim f As New SegmentForm
        If clickedNode Is Nothing OrElse Not TypeOf clickedNode.Tag Is Segment Then Exit Sub
        Dim segment As Segment = CType(clickedNode.Tag, Segment)
        f.SegmentName = segment.Name
        f.StartTag = segment.StartTag
        If f.ShowDialog = DialogResult.OK Then
            Dim newSegment As New Segment(f.SegmentName, f.StartTag)
            ' Name and start tag are copied onto the existing instance, so the parent collection
            ' keeps the same object. VB names are case-insensitive, so startTag and StartTag are
            ' the same member.
            segment.Name = newSegment.Name
            segment.startTag = newSegment.startTag

            If Not clickedNode Is Nothing Then
                clickedNode.Text = segment.Name
                clickedNode.Tag = segment
            End If
        End If
    End Sub

    Private Sub cmnuRemoveSegment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuRemoveSegment.Click
        If Not clickedNode Is Nothing Then
            ' Only Segment nodes can be removed, so the Message root always stays.
            If clickedNode.Tag.GetType Is GetType(Segment) Then
                Dim segment As Segment = CType(clickedNode.Tag, Segment)

                If Not clickedNode.Parent Is Nothing Then
                    'remove from parent collection
                    If TypeOf clickedNode.Parent.Tag Is Message Then
                        ' The segment is removed from the parent's model collection by reference
                        ' before its node leaves the tree.
                        CType(clickedNode.Parent.Tag, Message).Segments.Remove(segment)
                    Else
                        CType(clickedNode.Parent.Tag, Segment).Segments.Remove(segment)
                    End If
                End If

                'remove from tree
                RemoveTreeSegment(clickedNode)

                ' Rebuilt because the removed subtree may have held mapped elements.
                LoadMappingsList()
            End If
        End If
    End Sub

    Private Sub sTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles sTree.MouseDown
        ' Only right-clicks and double-clicks update clickedNode. After a plain left click,
        ' clickedNode can differ from SelectedNode. GetNodeAt gives Nothing over empty space.
        If e.Button = MouseButtons.Right Or e.Clicks = 2 Then
            clickedNode = sTree.GetNodeAt(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Also called directly from element editing with a built event argument to reload the list.
    ''' </summary>
    Private Sub sTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles sTree.AfterSelect
        eList.Items.Clear()
        eList.DisplayMember = "DisplayName"
        Dim segment As Segment
        Try
            ' For the root node the Tag is a Message, so the cast throws. The catch turns that
            ' into an empty element list.
            segment = CType(e.Node.Tag, Segment)
        Catch ex As Exception
            segment = Nothing
        End Try

        If segment Is Nothing Then Exit Sub

        Dim s As Element
        For Each s In segment.Elements
            eList.Items.Add(s)
        Next
        'order by element position
        SortListBox()
    End Sub

    Private Sub btnApplySchemaChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplySchemaChanges.Click
        SaveLocalSchema()
    End Sub

    ''' <summary>
    ''' Owner-draws each element row from its ToString text. Selected rows get white text on dark
    ''' blue and return early. Otherwise a non-blank mapped column gives a light yellow fill and
    ''' blue text. "[Write]" in the text gives red text. When both hold, the fill is a left-to-right
    ''' yellow-to-white gradient and the text is red.
    ''' </summary>
    Private Sub eList_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles eList.DrawItem
        If e.Index < 0 Then Exit Sub
        Dim ismapped As Boolean = False
        Dim brush As Brush
        Dim iswrite As Boolean = False

        e.DrawBackground()
        brush = Brushes.Black

        ' State is a flags value whose text reads like "Selected, Focus", so a substring test
        ' detects selection whatever flags come with it.
        If InStr(e.State.ToString, "Selected") > 0 Then
            Using selBrush As New SolidBrush(Color.DarkBlue)
                e.Graphics.FillRectangle(selBrush, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            End Using
            brush = Brushes.White
            e.Graphics.DrawString(eList.Items(e.Index).ToString, e.Font, brush, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            e.DrawFocusRectangle()
            Exit Sub
        Else
            If Not CType(eList.Items(e.Index), Element).mappedColumnName Is Nothing Then
                If CType(eList.Items(e.Index), Element).mappedColumnName.Trim <> "" Then
                    ismapped = True
                End If
            End If
            If InStr(eList.Items(e.Index).ToString, "[Write]") > 0 Then
                iswrite = True
            End If
            If ismapped Then
                If iswrite Then
                    Dim myRect As New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                    Using lineargrad As New System.Drawing.Drawing2D.LinearGradientBrush(myRect, Color.LightGoldenrodYellow, Color.White, Drawing2D.LinearGradientMode.Horizontal)
                        e.Graphics.FillRectangle(lineargrad, myRect)
                    End Using
                Else
                    Using mapBrush As New SolidBrush(Color.LightGoldenrodYellow)
                        e.Graphics.FillRectangle(mapBrush, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
                    End Using
                End If
            End If
            If iswrite Then
                brush = Brushes.Red
                e.Graphics.DrawString(eList.Items(e.Index).ToString, e.Font, brush, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            Else
                If ismapped Then
                    brush = Brushes.Blue
                Else
                    brush = Brushes.Black
                End If
                e.Graphics.DrawString(eList.Items(e.Index).ToString, e.Font, brush, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
            End If
        End If


        e.DrawFocusRectangle()

    End Sub

    ''' <summary>
    ''' Adds to the selected node, not clickedNode. The new item is appended at the end of the list
    ''' without sorting.
    ''' </summary>
    Private Sub cmnuAddElement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuAddElement.Click
        If Not sTree.SelectedNode Is Nothing AndAlso TypeOf sTree.SelectedNode.Tag Is Segment Then
            Dim f As New frmElement
            If f.ShowDialog = DialogResult.OK Then
                Dim newElement As Element = f.newElement
                eList.Items.Add(newElement)
                CType(sTree.SelectedNode.Tag, Segment).Elements.Add(newElement)
                LoadMappingsList()
            End If
        End If
    End Sub

    ''' <summary>
    ''' clickedElement comes from a click in the list. Every field is copied onto that same
    ''' instance, so the segment's Elements collection still holds it.
    ''' </summary>
    Private Sub cmnuEditElement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuEditElement.Click
        Dim f As New frmElement
        Dim Element As Element = clickedElement
        f.LoadElement(Element)
        If f.ShowDialog = DialogResult.OK Then
            Dim newElement As Element = f.newElement

            Element.name = newElement.name
            Element.elementID = newElement.elementID
            Element.position = newElement.position
            Element.mappedColumnName = newElement.mappedColumnName
            Element.dataType = newElement.dataType
            Element.lineNumber = newElement.lineNumber
            Element.size = newElement.size
            Element.writeflag = newElement.writeflag
            Element.clearvalue = newElement.clearvalue
            Element.clearonsegment = newElement.clearonsegment
            Element.OutputIfFlag = newElement.OutputIfFlag
            Element.IfPosition = newElement.IfPosition
            Element.IfEquals = newElement.IfEquals

            ' Reloading through AfterSelect re-reads the segment's elements and sorts them, so the
            ' edited row shows its new text and position.
            sTree_AfterSelect(sender, New System.Windows.Forms.TreeViewEventArgs(sTree.SelectedNode))
            SortListBox()
            LoadMappingsList()
        End If
    End Sub

    Private Sub cmnuRemoveElement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuRemoveElement.Click
        If Not clickedElement Is Nothing AndAlso Not sTree.SelectedNode Is Nothing Then
            ' The element is removed by reference from both the model and the list. clickedElement
            ' still points to it afterwards.
            CType(sTree.SelectedNode.Tag, Segment).Elements.Remove(clickedElement)
            eList.Items.Remove(clickedElement)
            LoadMappingsList()
        End If
    End Sub

    ''' <summary>
    ''' Records the double-clicked row as clickedElement, then reuses the edit handler.
    ''' </summary>
    Private Sub eList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles eList.DoubleClick
        If eList.SelectedIndex >= 0 Then
            clickedElement = CType(eList.Items(eList.SelectedIndex), Element)
            If Not clickedElement Is Nothing Then
                cmnuEditElement_Click(sender, e)
            End If
        End If
    End Sub

    Private Sub eList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles eList.Click
        If eList.SelectedIndex >= 0 Then
            clickedElement = CType(eList.Items(eList.SelectedIndex), Element)
        End If
    End Sub

    ''' <summary>
    ''' Order comes from ArrayList.Sort, which uses each item's IComparable implementation, so
    ''' Element defines the ordering. Refilling the list clears the current selection.
    ''' </summary>
    Private Sub SortListBox()
        Dim ar As New ArrayList
        For i As Integer = 0 To eList.Items.Count - 1
            ar.Add(eList.Items.Item(i))
        Next
        ar.Sort()

        eList.Items.Clear()
        Dim item As Object
        For Each item In ar
            eList.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Prefills the dialog from the clicked element with an incremented ID. The position is one
    ''' higher only when the selected row is the last in the list. For example, copying "REF01" at
    ''' position 3 from the last row gives "REF02" at 4. From any other row it gives "REF02" at 3.
    ''' </summary>
    Private Sub cmnuCopyIncrementElement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuCopyIncrementElement.Click
        Dim f As New frmElement
        Dim element As Element = clickedElement
        Dim position As String
        If eList.SelectedIndex = eList.Items.Count - 1 Then
            position = element.position + 1
        Else
            position = element.position
        End If
        f.LoadElement(element)
        f.UpdateIDAndPosition(IncrementStringValue(element.elementID), position)
        If f.ShowDialog = DialogResult.OK Then
            Dim newElement As Element = f.newElement
            eList.Items.Add(newElement)
            CType(sTree.SelectedNode.Tag, Segment).Elements.Add(newElement)

            'order by element position
            SortListBox()
            LoadMappingsList()
        End If
    End Sub

    ''' <summary>
    ''' Increments a trailing number and keeps at least two digits. "N109" becomes "N110" and
    ''' "REF01" becomes "REF02". "AB9" fails the two-character test on "B9" and becomes "AB10". "X7"
    ''' becomes "X08". Text with no numeric tail, or an empty string, gives "".
    ''' </summary>
    Private Function IncrementStringValue(ByVal str As String) As String
        Dim strPrefix, strLastTwo As String
        Dim strLastOne, newValueStr As String
        newValueStr = ""
        If str.Length >= 2 Then
            strLastTwo = str.Substring(str.Length - 2)
            If IsNumeric(strLastTwo) Then
                'increment last two if numeric
                strPrefix = str.Substring(0, str.Length - 2)
                ' A one-digit result is zero-padded, so "08" plus one gives "09", not "9". The
                ' prefix is trimmed, so "N1 09" gives "N110".
                If CStr(CInt(strLastTwo + 1)).Length = 1 Then
                    strLastOne = "0" & CInt(strLastTwo + 1)
                Else
                    strLastOne = CInt(strLastTwo + 1)
                End If
                newValueStr = strPrefix.Trim & strLastOne
                Return newValueStr
            End If
        End If
        ' Reached only when the last two characters are not numeric or the string is one character
        ' long.
        If str.Length >= 1 Then
            'increment last one if numeric
            strLastTwo = str.Substring(str.Length - 1)
            If IsNumeric(strLastTwo) Then
                strPrefix = str.Substring(0, str.Length - 1)
                If CStr(CInt(strLastTwo + 1)).Length = 1 Then
                    strLastOne = "0" & CInt(strLastTwo + 1)
                Else
                    strLastOne = CInt(strLastTwo + 1)
                End If
                newValueStr = strPrefix.Trim & strLastOne
                Return newValueStr
            End If
        End If
        Return newValueStr
    End Function

    ''' <summary>
    ''' Index 0 lists element-to-column lines in tree order. Index 1 groups lines by output column.
    ''' Any other index, including -1 when nothing is chosen, lists distinct column and data type
    ''' pairs. outputCols is recreated on every call, so it reflects only this pass.
    ''' </summary>
    Public Sub LoadMappingsList()
        eListMappings.Items.Clear()
        If _message Is Nothing Then Exit Sub
        outputCols = Nothing
        outputCols = New ArrayList
        If cboViewMappingsAs.SelectedIndex = 0 Then
            Dim s As Segment
            For Each s In _message.Segments
                CreateMappingItem(s)
            Next
        ElseIf cboViewMappingsAs.SelectedIndex = 1 Then
            LoadMappingsByOutputColumns()
        Else
            Dim s As Segment
            For Each s In _message.Segments
                CreateMappingItem(s)
            Next
            ' The element lines from the walk above are discarded. They were built only to fill
            ' outputCols, which replaces them.
            eListMappings.Items.Clear()
            Dim c As String
            Dim cd As Object
            For Each cd In outputCols
                c = cd
                eListMappings.Items.Add(c)
            Next
        End If
    End Sub

    Private Sub CreateMappingItem(ByVal segment As Segment)
        Dim e As Element
        For Each e In segment.Elements
            AddElementToMappingsList(e)
        Next
        Dim s As Segment
        For Each s In segment.Segments
            CreateMappingItem(s)
        Next
    End Sub

    ''' <summary>
    ''' Each line shows the element ID padded to 10 characters, an arrow and the column name. An
    ''' outputCols entry is the column padded to 20 characters, a tab and the data type. The same
    ''' column with two data types gives two entries.
    ''' </summary>
    Private Sub AddElementToMappingsList(ByVal e As Element)
        If Not e Is Nothing Then
            If Not e.mappedColumnName Is Nothing Then
                If e.mappedColumnName.Trim <> "" Then
                    eListMappings.Items.Add(e.elementID.PadRight(10) & " -----> " & e.mappedColumnName)
                    If Not outputCols Is Nothing Then
                        If outputCols.LastIndexOf(e.mappedColumnName.PadRight(20) & vbTab & e.dataType) = -1 Then
                            outputCols.Add(e.mappedColumnName.PadRight(20) & vbTab & e.dataType)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' mapArray is rebuilt empty on each call. Ordinal comparison sorts keys by character code, so
    ''' upper-case names come before lower-case ones.
    ''' </summary>
    Private Sub LoadMappingsByOutputColumns()
        Dim curCol As String
        Dim mapEntry As mapStruct
        Dim sortedCols As String = "   "
        If Not mapArray Is Nothing Then
            mapArray.Clear()
            mapArray = Nothing
            mapArray = New SortedList(StringComparer.Ordinal)
        Else
            mapArray = New SortedList(StringComparer.Ordinal)
        End If
        Dim s As Segment
        For Each s In _message.Segments
            GetMappingItem(s)
        Next

        'now load the listbox
        Dim curColName As String = ""
        ' Values come back in key order. A header line is written whenever mapColumn differs from
        ' the previous entry's, and each element line is indented three spaces.
        For Each mapEntry In mapArray.Values
            curCol = mapEntry.mapColumn
            If curCol <> curColName Then
                eListMappings.Items.Add(curCol)
                eListMappings.Items.Add(sortedCols & mapEntry.ediColumn & " - " & mapEntry.ediColumnDesc)
            Else
                eListMappings.Items.Add(sortedCols & mapEntry.ediColumn & " - " & mapEntry.ediColumnDesc)
            End If
            curColName = curCol
        Next

    End Sub

    ''' <summary>
    ''' Walks the segment tree depth-first, adding one entry per element with a non-blank mapped
    ''' column.
    ''' </summary>
    Private Sub GetMappingItem(ByVal segment As Segment)
        Dim mapEntry As mapStruct
        Dim mapKey As String
        Dim e As Element
        For Each e In segment.Elements
            If Not e Is Nothing Then
                If Not e.mappedColumnName Is Nothing Then
                    If e.mappedColumnName.Trim <> "" Then
                        mapEntry = New mapStruct
                        mapEntry.mapColumn = e.mappedColumnName
                        mapEntry.ediColumn = e.elementID
                        mapEntry.ediColumnDesc = e.name
                        ' The key is the trimmed column, a separator, the element ID and a running
                        ' count, so entries sort by column, stay grouped and never repeat.
                        mapKey = e.mappedColumnName.Trim & vbNullChar & e.elementID.Trim & vbNullChar & mapArray.Count.ToString()
                        ' The null separator sorts below every printable character, so "AMT"
                        ' entries stay ahead of "AMT2" entries. The count suffix keeps every key
                        ' distinct, so Add never meets a duplicate. For example, column "AMT",
                        ' element "BEG03" and count 7 give the key "AMT", null, "BEG03", null,
                        ' "7".
                        mapArray.Add(mapKey, mapEntry)
                    End If
                End If
            End If
        Next
        Dim s As Segment
        For Each s In segment.Segments
            GetMappingItem(s)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the mapping list in the newly chosen view.
    ''' </summary>
    Private Sub cboViewMappingsAs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboViewMappingsAs.SelectedIndexChanged
        LoadMappingsList()
    End Sub
End Class
End Namespace
