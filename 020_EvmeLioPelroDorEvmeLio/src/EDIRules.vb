' Holds an in-memory rule tree: a Message holds top-level Segment objects, each Segment holds its
' own Elements and nested child Segments, and each Element carries mapping settings plus a
' run-time value. Whole trees are saved and loaded as XML through Message.Serialize and
' Message.Deserialize, which remember the file path on the Message; the ISerializable members form
' a separate binary path. Lookups walk the tree depth-first by startTag, GetAllMappedElements
' flattens it into the elements that have a column mapping, and ClearValuesFromThisSegmentForward
' resets run-time values in one subtree. These traversals share Element instances rather than
' copying them, so a value set through one collection is seen through the tree.
#Region "Segment Class"
<Serializable()> Public Class Segment
    Implements System.Runtime.Serialization.ISerializable

    Public Segments As New Segments

    Public Elements As New Elements

    <System.Xml.Serialization.XmlAttribute("name")> Public name As String = ""
    <System.Xml.Serialization.XmlAttribute("startTag")> Public startTag As String = ""
    ''' <summary>
    ''' ParentSegment is skipped by XML and left out of GetObjectData, so it never survives a save
    ''' and load and holds only what callers assign at run time.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public ParentSegment As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal name As String, ByVal startTag As String)
        Me.name = name
        Me.startTag = startTag
    End Sub

#Region "Serialization / Deserialization"
    ''' <summary>
    ''' Each key is read in its own Try block, so a missing or mistyped entry leaves just that field
    ''' Nothing instead of aborting the whole object; code walking Segments or Elements of such an
    ''' instance must allow for Nothing.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            Me.name = info.GetString("name")
        Catch e As Exception
            Me.name = Nothing
        End Try
        Try
            Me.startTag = info.GetString("startTag")
        Catch e As Exception
            Me.startTag = Nothing
        End Try
        Try
            Me.Segments = New Segments
            Me.Segments = info.GetValue("Segments", GetType(Segments))
        Catch e As Exception
            Me.Segments = Nothing
        End Try
        Try
            Me.Elements = New Elements
            Me.Elements = info.GetValue("Elements", GetType(Elements))
        Catch e As Exception
            Me.Elements = Nothing
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("name", Me.name, GetType(String))
        info.AddValue("startTag", Me.startTag, GetType(String))
        info.AddValue("Segments", Me.Segments)
        info.AddValue("Elements", Me.Elements)

    End Sub
#End Region

    ''' <summary>
    ''' Own elements whose mappedColumnName is not Nothing come first, then those of each child
    ''' subtree depth-first in collection order. An empty string counts as mapped. Example: own
    ''' elements A ("COL1") and B (Nothing) plus a child holding C ("COL2") give A, C. The result
    ''' holds the same Element instances, not copies.
    ''' </summary>
    Public Function GetAllMappedElements() As Elements

        Dim retVal As New Elements
        For Each e As Element In Me.Elements
            If Not (e.mappedColumnName Is Nothing) Then
                retVal.Add(e)
            End If
        Next

        For Each s As Segment In Me.Segments
            Dim MappedElements As Elements = s.GetAllMappedElements
            For Each e As Element In MappedElements
                If Not (e.mappedColumnName Is Nothing) Then
                    retVal.Add(e)
                End If
            Next
        Next

        Return retVal

    End Function

    ''' <summary>
    ''' Pre-order search of descendants only: this segment's own startTag is never compared. Each
    ''' child is tested before its subtree, the first match wins, and Nothing means no descendant
    ''' has the tag.
    ''' </summary>
    Public Function GetSegmentByStartTag(ByVal startTag As String) As Segment


        For Each s As Segment In Me.Segments
            If s.startTag = startTag Then
                Return s
            Else
                Dim seg As Segment = s.GetSegmentByStartTag(startTag)
                If Not (seg Is Nothing) Then
                    Return seg
                End If
            End If
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' Copies name, startTag and each element as a new Element, so edits to the clone's elements
    ''' leave the source alone. Child segments, ParentSegment and element values are not copied: the
    ''' clone has an empty Segments collection and its elements' value is Nothing.
    ''' </summary>
    Public Function CloneSegment() As Segment

        Dim retVal As New Segment

        retVal.name = Me.name
        retVal.startTag = Me.startTag


        For Each e As Element In Me.Elements
            Dim ne As New Element(e.name, e.elementID, e.position, e.mappedColumnName, _
            e.lineNumber, e.dataType, e.size, e.writeflag, e.clearvalue, e.clearonsegment)
            ' The ten-argument Element constructor does not take these three fields, so they are
            ' copied here; without these lines the clone would have False, 0 and an empty string.
            ne.OutputIfFlag = e.OutputIfFlag
            ne.IfPosition = e.IfPosition
            ne.IfEquals = e.IfEquals
            retVal.Elements.Add(ne)
        Next

        Return retVal

    End Function

End Class
#End Region

#Region "Message Class"
<Serializable()> Public Class Message
    Implements System.Runtime.Serialization.ISerializable

    Public Segments As New Segments

    <System.Xml.Serialization.XmlAttribute("name")> Public name As String = ""

    ''' <summary>
    ''' Set by Serialize(Path) after a successful write and by Deserialize on the returned instance;
    ''' the parameterless Serialize depends on it.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public path As String

    Public Sub New()
        path = Nothing
    End Sub

#Region "Serialization / Deserialization"
    ''' <summary>
    ''' Reads only name, matching GetObjectData; Segments keeps the empty collection from its field
    ''' initializer and path stays Nothing, so the segment tree travels only through the XML
    ''' methods.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            Me.name = info.GetString("name")
        Catch e As Exception
            Me.name = Nothing
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("name", Me.name, GetType(String))

    End Sub

    ''' <summary>
    ''' A Message that has never been saved or loaded has no path, and this throws.
    ''' </summary>
    Public Sub Serialize()
        If path Is Nothing Then
            Throw New Exception("No path specified!")
        Else
            Serialize(path)
        End If
    End Sub

    ''' <summary>
    ''' XmlSerializer works from the public fields and XmlAttribute markings, not the ISerializable
    ''' members. StreamWriter replaces any existing file; path is updated only when serialization
    ''' completes, and the writer is closed either way.
    ''' </summary>
    Public Sub Serialize(ByVal Path As String)
        Dim ser As New System.Xml.Serialization.XmlSerializer(GetType(Message))
        Dim writer As New System.IO.StreamWriter(Path)
        Try
            ser.Serialize(writer, Me)
            Me.path = Path
        Finally
            writer.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new Message rather than filling this instance, so callers must use the return
    ''' value. DTD processing is prohibited and no XmlResolver is set, so no DTD or external
    ''' resource is fetched while reading. Both readers close in Finally, also when a malformed file
    ''' makes the exception propagate.
    ''' </summary>
    Public Function Deserialize(ByVal Path As String) As PelroDor.EvmeLio.Message
        Dim ds As New System.Xml.Serialization.XmlSerializer(GetType(Message))
        Dim reader As New System.IO.StreamReader(Path)
        Dim xmlIn As System.Xml.XmlReader = Nothing
        Try
            Dim settings As New System.Xml.XmlReaderSettings
            settings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            settings.XmlResolver = Nothing
            xmlIn = System.Xml.XmlReader.Create(reader, settings)
            Dim tmp As PelroDor.EvmeLio.Message
            tmp = ds.Deserialize(xmlIn)
            ' The loaded object points at its source file, so a later parameterless Serialize
            ' writes back to it.
            tmp.path = Path
            Return tmp
        Finally
            If Not (xmlIn Is Nothing) Then
                xmlIn.Close()
            End If
            reader.Close()
        End Try
    End Function
#End Region

    Public Function GetAllMappedElements() As Elements

        Dim retVal As New Elements
        For Each s As Segment In Me.Segments
            Dim MappedElements As Elements = s.GetAllMappedElements

            For Each e As Element In MappedElements
                If Not (e.mappedColumnName Is Nothing) Then
                    retVal.Add(e)
                End If
            Next
        Next

        Return retVal

    End Function

    ''' <summary>
    ''' Unlike Segment.GetSegmentByStartTag, this also tests the top-level segments: each one is
    ''' compared, then its descendants, before the next. seg is reset first, so it is Nothing when
    ''' nothing matches.
    ''' </summary>
    Public Sub GetSegmentByStartTag(ByVal startTag As String, ByRef seg As Segment)


        seg = Nothing
        For Each s As Segment In Me.Segments
            If s.startTag = startTag Then
                seg = s
                Exit Sub
            Else
                Dim tmp As Segment = s.GetSegmentByStartTag(startTag)
                If Not (tmp Is Nothing) Then
                    seg = tmp
                    Exit Sub
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets value to an empty string on each element of the first segment matching startTag and of
    ''' every segment nested under it at any depth; parents and siblings are untouched. Example: in
    ''' a tree A &gt; B &gt; C, passing B's tag clears B and C but not A. An unknown tag does
    ''' nothing.
    ''' </summary>
    Public Sub ClearValuesFromThisSegmentForward(ByVal startTag As String)

        Dim segmentToClear As Segment
        Call GetSegmentByStartTag(startTag, segmentToClear)

        'First Clear Element Values
        ClearElementValues(segmentToClear)

        If Not (segmentToClear Is Nothing) Then
            For Each child As Segment In segmentToClear.Segments
                ClearValuesFromChildSegments(child)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Clears the given segment, then recurses into each child, so the whole subtree is reset
    ''' depth-first.
    ''' </summary>
    Private Sub ClearValuesFromChildSegments(ByVal s As Segment)

        'Clear Element Values
        ClearElementValues(s)

        If Not (s Is Nothing) Then
            For Each child As Segment In s.Segments
                ClearValuesFromChildSegments(child)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Guards against a Nothing segment and a Nothing Elements collection, both of which the binary
    ''' deserialization constructor can leave behind.
    ''' </summary>
    Private Sub ClearElementValues(ByVal s As Segment)
        If Not s Is Nothing Then
            If Not (s.Elements Is Nothing) Then
                For Each e As Element In s.Elements
                    e.value = ""
                Next
            End If
        End If
    End Sub

End Class
#End Region

#Region "Elements Collection"
''' <summary>
''' Typed list of Element built on CollectionBase; XmlInclude tells XmlSerializer about the Element
''' type.
''' </summary>
<Serializable(), System.Xml.Serialization.XmlInclude(GetType(Element))> Public Class Elements
    Inherits System.Collections.CollectionBase

    Default Public Property Item(ByVal Index As Integer) As Element
        Get
            Return CType(Me.InnerList.Item(Index), Element)
        End Get
        Set(ByVal Value As Element)
            Me.InnerList.Item(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Every element whose elementID matches receives the value, not just the first; no match
    ''' leaves the collection unchanged. Since elements are shared references, the value also shows
    ''' in the tree the element came from.
    ''' </summary>
    Public Sub SetValue(ByVal ElementID As String, ByVal value As String)
        For Each e As Element In Me.InnerList
            If e.elementID = ElementID Then
                e.value = value
            End If
        Next
    End Sub

    ''' <summary>
    ''' Element does not override Equals, so this finds that exact instance, or -1 if it is absent.
    ''' </summary>
    Public Function IndexOf(ByVal le As Element) As Integer
        Dim Index As Integer = Me.InnerList.IndexOf(le)
        Return Index
    End Function

    Public Sub Add(ByVal Item As Element)
        Me.InnerList.Add(Item)
    End Sub

    ''' <summary>
    ''' Removes only the first occurrence of that instance; an absent element is ignored.
    ''' </summary>
    Public Sub Remove(ByVal Item As Element)
        Me.InnerList.Remove(Item)
    End Sub

End Class
#End Region

#Region "Element Class"
''' <summary>
''' position orders an element through CompareTo and leads its DisplayName; value holds the run-time
''' data that SetValue and the clear methods change.
''' </summary>
<Serializable()> Public Class Element
    Implements System.Runtime.Serialization.ISerializable
    Implements IComparable

    <System.Xml.Serialization.XmlAttribute("name")> Public name As String = ""
    <System.Xml.Serialization.XmlAttribute("elementID")> Public elementID As String = ""
    <System.Xml.Serialization.XmlAttribute("position")> Public position As Integer = 0
    ''' <summary>
    ''' GetAllMappedElements treats only Nothing as unmapped, so this empty default still counts as
    ''' mapped.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute("mappedColumnName")> Public mappedColumnName As String = ""
    <System.Xml.Serialization.XmlAttribute("lineNumber")> Public lineNumber As Integer = 0
    <System.Xml.Serialization.XmlAttribute("dataType")> Public dataType As String = ""
    <System.Xml.Serialization.XmlAttribute("size")> Public size As Integer = 0
    <System.Xml.Serialization.XmlAttribute("writeflag")> Public writeflag As Boolean = False
    <System.Xml.Serialization.XmlAttribute("clearvalue")> Public clearvalue As Boolean = False
    <System.Xml.Serialization.XmlAttribute("clearonsegment")> Public clearonsegment As String = ""
    ''' <summary>
    ''' When set, the element's value is mapped to its column only if the token at IfPosition of the
    ''' same line equals IfEquals (see MessageTransformer).
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute("OutputIfFlag")> Public OutputIfFlag As Boolean = False
    <System.Xml.Serialization.XmlAttribute("IfPosition")> Public IfPosition As Integer = 0
    <System.Xml.Serialization.XmlAttribute("IfEquals")> Public IfEquals As String = ""
    ''' <summary>
    ''' value is never saved by XML or GetObjectData, so a loaded element starts with value Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public value As String
    <System.Xml.Serialization.XmlIgnore()> Public ParentSegment As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' OutputIfFlag, IfPosition and IfEquals are not set here and keep their defaults unless
    ''' assigned afterwards.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal ElementID As String, ByVal Position As Integer, ByVal MappedColumnName As String, ByVal LineNumber As Integer, ByVal DataType As String, ByVal size As Integer, ByVal writeflag As Boolean, ByVal clearvalue As Boolean, ByVal clearonsegment As String)
        Me.name = Name
        Me.elementID = ElementID
        Me.position = Position
        Me.mappedColumnName = MappedColumnName
        Me.lineNumber = LineNumber
        Me.dataType = DataType
        Me.size = size
        Me.writeflag = writeflag
        Me.clearvalue = clearvalue
        Me.clearonsegment = clearonsegment
    End Sub

    ''' <summary>
    ''' Builds text like "03 - ID - Name": a one-character position gets a leading zero, so 3
    ''' becomes "03" while 12 and -5 stay unchanged, and " [Write]" is appended when writeflag is
    ''' True.
    ''' </summary>
    Public ReadOnly Property DisplayName() As String
        Get
            Dim s As String
            Dim retVal As String

            If (Me.position.ToString.Trim.Length = 1) Then
                s = "0" & Me.position.ToString.Trim
            Else
                s = Me.position.ToString.Trim
            End If

            If Me.writeflag = True Then
                retVal = s & " - " & Me.elementID & " - " & Me.name & " [Write]"
            Else
                retVal = s & " - " & Me.elementID & " - " & Me.name
            End If

            Return retVal
        End Get
    End Property

#Region "Serialization / Deserialization"
    ''' <summary>
    ''' The first nine fields fall back to Nothing, which VB turns into 0 or False for the Integer
    ''' and Boolean ones; the last four fall back to their usual defaults, so data lacking those
    ''' keys still loads. A mappedColumnName left Nothing here makes the element unmapped for
    ''' GetAllMappedElements.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            Me.name = info.GetString("name")
        Catch e As Exception
            Me.name = Nothing
        End Try
        Try
            Me.elementID = info.GetString("elementID")
        Catch e As Exception
            Me.elementID = Nothing
        End Try
        Try
            Me.position = info.GetValue("position", GetType(Integer))
        Catch e As Exception
            Me.position = Nothing
        End Try
        Try
            Me.mappedColumnName = info.GetString("mappedColumnName")
        Catch e As Exception
            Me.mappedColumnName = Nothing
        End Try
        Try
            Me.lineNumber = info.GetValue("lineNumber", GetType(Integer))
        Catch e As Exception
            Me.lineNumber = Nothing
        End Try
        Try
            Me.dataType = info.GetString("dataType")
        Catch e As Exception
            Me.dataType = Nothing
        End Try
        Try
            Me.size = info.GetValue("size", GetType(Integer))
        Catch e As Exception
            Me.size = Nothing
        End Try
        Try
            Me.writeflag = info.GetValue("writeflag", GetType(Boolean))
        Catch e As Exception
            Me.writeflag = Nothing
        End Try
        Try
            Me.clearvalue = info.GetValue("clearvalue", GetType(Boolean))
        Catch e As Exception
            Me.clearvalue = Nothing
        End Try
        Try
            Me.clearonsegment = info.GetString("clearonsegment")
        Catch e As Exception
            Me.clearonsegment = ""
        End Try
        Try
            Me.OutputIfFlag = info.GetValue("OutputIfFlag", GetType(Boolean))
        Catch e As Exception
            Me.OutputIfFlag = False
        End Try
        Try
            Me.IfPosition = info.GetValue("IfPosition", GetType(Integer))
        Catch e As Exception
            Me.IfPosition = 0
        End Try
        Try
            Me.IfEquals = info.GetString("IfEquals")
        Catch e As Exception
            Me.IfEquals = ""
        End Try
    End Sub

    ''' <summary>
    ''' Writes the thirteen keys the constructor reads; value and ParentSegment are left out.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("name", Me.name)
        info.AddValue("elementID", Me.elementID)
        info.AddValue("position", Me.position)
        info.AddValue("mappedColumnName", Me.mappedColumnName)
        info.AddValue("lineNumber", Me.lineNumber)
        info.AddValue("dataType", Me.dataType)
        info.AddValue("size", Me.size)
        info.AddValue("writeflag", Me.writeflag)
        info.AddValue("clearvalue", Me.clearvalue)
        info.AddValue("clearonsegment", Me.clearonsegment)
        info.AddValue("OutputIfFlag", Me.OutputIfFlag)
        info.AddValue("IfPosition", Me.IfPosition)
        info.AddValue("IfEquals", Me.IfEquals)

    End Sub
#End Region

    ''' <summary>
    ''' Orders by position alone, so sorting a list of elements gives ascending positions, with
    ''' equal positions in no guaranteed order. The type test is exact, so a subclass or any other
    ''' object compares as 0, and a Nothing argument throws from GetType.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo


        If obj.GetType() Is GetType(Element) Then
            Dim otherElement As PelroDor.EvmeLio.Element = CType(obj, PelroDor.EvmeLio.Element)

            If Me.position < otherElement.position Then
                Return -1
            ElseIf Me.position = otherElement.position Then
                Return 0
            ElseIf Me.position > otherElement.position Then
                Return 1
            End If
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Any code that turns an Element into text gets its DisplayName.
    ''' </summary>
    Public Overloads Overrides Function ToString() As String
        Return Me.DisplayName
    End Function
End Class
#End Region
