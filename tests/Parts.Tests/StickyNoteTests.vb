Imports StickyNotes.Controls
Imports System.Windows.Forms

Public Class StickyNoteTests
    <Fact>
    Public Sub NoteRoundTripsThroughItsXmlObject()
        Using host As New Form()
            Dim note As New StickyNote(host)
            note.AddToParent(host)
            note.xmlStickyNote.m_StickyNoteText = "first<NL>second"
            note.xmlStickyNote.X = 12
            note.xmlStickyNote.Y = 34
            note.InitializeSerializedMembers()
            note.HeaderText = "Todo"
            note.SyncronizeSerializedMembers()

            Dim ser As New Xml.Serialization.XmlSerializer(GetType(xmlStickyNoteObject))
            Dim sw As New StringWriter()
            ser.Serialize(sw, note.xmlStickyNote)
            Dim copy As New StickyNote(host)
            copy.xmlStickyNote = CType(ser.Deserialize(New StringReader(sw.ToString())), xmlStickyNoteObject)
            copy.InitializeSerializedMembers()
            Assert.Equal(New Drawing.Point(12, 34), copy.Location)
            copy.SyncronizeSerializedMembers()
            Assert.Equal("first<NL>second", copy.xmlStickyNote.m_StickyNoteText)
            Assert.Equal("Todo", copy.xmlStickyNote.m_HeaderText)
        End Using
    End Sub

    <Fact>
    Public Sub NoteMadeByTheSerializationConstructorRestoresItsMembers()
        Dim stored As New xmlStickyNoteObject
        stored.m_StickyNoteText = "first<NL>second"
        stored.m_FontSize = 9
        Dim info As New Runtime.Serialization.SerializationInfo(GetType(StickyNote), New Runtime.Serialization.FormatterConverter())
        info.AddValue("xmlStickyNote", stored)
        Dim note As New StickyNote(info, New Runtime.Serialization.StreamingContext())
        note.InitializeSerializedMembers()
        Assert.Equal("first" & vbCrLf & "second", note.Text)
    End Sub
End Class
