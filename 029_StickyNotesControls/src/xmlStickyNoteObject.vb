' Holds one sticky note's settings (alias, header, skin, wrapping, font size, text, size, help
' text, tag and X/Y position) in a form .NET serialization can save and restore. GetObjectData
' writes each field under a string key, and the deserialization constructor reads the same keys
' back, so both lists must stay in step. Every read sits in its own Try, so a missing or mistyped
' entry falls back to that field's default while the others still load.
Imports System.Runtime.Serialization

''' <summary>
''' Summary description for xmlStickyNoteObject.
''' </summary>
<Serializable()> Public Class xmlStickyNoteObject
    Implements ISerializable
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The formatter calls this when restoring an object. A failed GetValue for one key resets only
    ''' that field, so a stream with no "m_Tag" entry still loads, with m_Tag = "".
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            m_Alias = info.GetValue("m_Alias", GetType(String))
        Catch ex As Exception
            m_Alias = ""
        End Try
        Try
            m_HeaderText = info.GetValue("m_HeaderText", GetType(String))
        Catch ex As Exception
            m_HeaderText = ""
        End Try
        Try
            ' The skin is read as an Integer and cast to SkinTypes, and any failure gives the
            ' StickyNote skin.
            m_Skin = CType(info.GetValue("m_Skin", GetType(Integer)), StickyNote.SkinTypes)
        Catch ex As Exception
            m_Skin = StickyNote.SkinTypes.StickyNote
        End Try
        Try
            m_WrapText = info.GetValue("m_WrapText", GetType(Boolean))
        Catch ex As Exception
            m_WrapText = True
        End Try
        Try
            m_FontSize = info.GetValue("m_FontSize", GetType(Single))
        Catch ex As Exception
            m_FontSize = 8.0!
        End Try
        Try
            m_StickyNoteText = info.GetValue("m_StickyNoteText", GetType(String))
        Catch ex As Exception
            m_StickyNoteText = ""
        End Try
        Try
            m_Height = info.GetValue("m_Height", GetType(Int32))
        Catch ex As Exception
            m_Height = 200
        End Try
        Try
            m_Width = info.GetValue("m_Width", GetType(Int32))
        Catch ex As Exception
            m_Width = 200
        End Try
        Try
            m_BubbleHelpText = info.GetValue("m_BubbleHelpText", GetType(String))
        Catch ex As Exception
            m_BubbleHelpText = ""
        End Try
        Try
            m_Tag = info.GetValue("m_Tag", GetType(String))
        Catch ex As Exception
            m_Tag = ""
        End Try
        Try
            X = info.GetValue("X", GetType(Int32))
        Catch ex As Exception
            X = 0
        End Try
        Try
            Y = info.GetValue("Y", GetType(Int32))
        Catch ex As Exception
            Y = 0
        End Try
    End Sub

    ''' <summary>
    ''' These initial values repeat the Catch fallbacks, so a note built with New() and one restored
    ''' from incomplete data start alike.
    ''' </summary>
    Public m_Alias As String = ""
    Public m_HeaderText As String = ""
    Public m_Skin As StickyNote.SkinTypes = StickyNote.SkinTypes.StickyNote
    Public m_WrapText As Boolean = True
    Public m_FontSize As Single = 8
    Public m_StickyNoteText As String = ""
    Public m_Height As Integer = 200
    Public m_Width As Integer = 200
    Public m_BubbleHelpText As String = ""
    Public m_Tag As String = ""
    Public X As Integer = 0
    Public Y As Integer = 0

#Region " ISerializable Members "

    ''' <summary>
    ''' Each key string here must equal the one the constructor reads, and renaming only one side
    ''' makes that field silently load as its default.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("m_Alias", m_Alias)
        info.AddValue("m_HeaderText", m_HeaderText)
        info.AddValue("m_Skin", m_Skin)
        info.AddValue("m_WrapText", m_WrapText)
        info.AddValue("m_FontSize", m_FontSize)
        info.AddValue("m_StickyNoteText", m_StickyNoteText)
        info.AddValue("m_Height", m_Height)
        info.AddValue("m_Width", m_Width)
        info.AddValue("m_BubbleHelpText", m_BubbleHelpText)
        info.AddValue("m_Tag", m_Tag)
        info.AddValue("X", X)
        info.AddValue("Y", Y)
    End Sub

#End Region
End Class
