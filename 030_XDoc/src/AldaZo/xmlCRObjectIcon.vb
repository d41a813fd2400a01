' Holds the state of one icon in public fields and carries it through .NET custom serialization.
' GetObjectData writes every field into a SerializationInfo under a key spelled exactly like the
' field. The special constructor reads each key back inside its own Try block, so a missing or
' unconvertible entry resets only that field to a fallback and the rest still load. The two
' methods share nothing but those key strings, so a field added to one must be added to the other
' under the same key, and a renamed key makes existing streams fall back silently. Option Strict
' On is why each Object returned by GetValue goes through an explicit CType.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization
Imports CRFs.CRStructure

Namespace AldaZo

    ''' <summary>
    ''' The Serializable attribute lets a formatter accept the type at all; because the class also
    ''' implements ISerializable, the formatter calls GetObjectData and the (info, context)
    ''' constructor instead of copying fields itself.
    ''' </summary>
    <Serializable()> _
    Public Class xmlCRObjectIcon
        Implements ISerializable

        'Variables
        Public MouseDownX As Long
        Public MouseDownY As Long
        Public blnMoving As Boolean
        Public blnDrawing As Boolean
        ''' <summary>
        ''' These Long fields are 64-bit and are both written and read as Long; a stored value the
        ''' formatter's converter cannot turn into Long makes the field 0.
        ''' </summary>
        Public m_GridSize As Long
        Public m_LargeIconSize As Long
        Public m_SmallIconSize As Long
        ''' <summary>
        ''' After the parameterless constructor, enum fields like this one hold their zero member,
        ''' while the deserializing constructor falls back to a named member (LargeIcons here), so
        ''' the two construction paths can give different defaults.
        ''' </summary>
        Public m_ViewIconSize As CRObjectIcon.CRObjectIconSize
        Public m_Top As Long
        Public m_Left As Long
        Public m_LineButtonStatus As Boolean
        Public m_previousX As Long
        Public m_previousY As Long
        Public m_X1 As Long
        Public m_X2 As Long
        Public m_Y1 As Long
        Public m_Y2 As Long
        Public m_IOType As CRObjectIcon.IOTypes
        Public m_Tag As String
        Public m_Alias As String
        Public m_Name As String
        Public m_DataType As CRObjectIcon.DataTypes
        Public m_IsSelected As Boolean
        Public m_FilterCode As String
        ''' <summary>
        ''' These two fields are whole objects stored with the icon rather than simple values, and a
        ''' failed read sets them to Nothing, not to empty objects.
        ''' </summary>
        Public m_FileStructure As CRFileStructure
        Public m_FileStructureJoins As CRFileStructureItems
        ''' <summary>
        ''' Unlike the other string fields, which fall back to Nothing, this one falls back to an
        ''' empty string when its entry cannot be read; it can still be Nothing if Nothing was
        ''' stored.
        ''' </summary>
        Public m_Comments As String

        ''' <summary>
        ''' These fields are Integer and are read back with GetType(Int32), matching how they are
        ''' written, so changing one to Long also means changing the type in its GetValue call.
        ''' </summary>
        Public CRObjectIconImageIndex As Integer
        Public CRObjectIconWidth As Integer
        Public CRObjectIconHeight As Integer
        Public CRObjectIconX As Integer
        Public CRObjectIconY As Integer
        Public CRObjectTextText As String
        Public CRObjectTextHeight As Integer
        Public CRObjectTextWidth As Integer
        Public CRObjectTextX As Integer
        Public CRObjectTextY As Integer
        Public CRObjectEditTextText As String
        Public CRObjectEditTextHeight As Integer
        Public CRObjectEditTextWidth As Integer
        Public CRObjectEditTextX As Integer
        Public CRObjectEditTextY As Integer
        Public CRObjectSelectText As String
        Public CRObjectSelectHeight As Integer
        Public CRObjectSelectWidth As Integer
        Public CRObjectSelectX As Integer
        Public CRObjectSelectY As Integer
        Public CRObjectSelectVisible As Boolean

        ''' <summary>
        ''' Leaves every field at its language default: 0, False, Nothing, or each enum's zero
        ''' member, and callers set the fields directly; the formatter does not use this constructor
        ''' when loading.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Called by the formatter with the entries GetObjectData wrote. A missing key raises
        ''' SerializationException and a failed conversion raises another exception; each is caught
        ''' per field, so a stream lacking only the m_Comments entry still restores every other
        ''' field and sets m_Comments to an empty string.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, _
            ByVal context As StreamingContext)
            Try
                MouseDownX = CType(info.GetValue("MouseDownX", GetType(Long)), Long)
            Catch ex As Exception
                MouseDownX = 0
            End Try
            Try
                MouseDownY = CType(info.GetValue("MouseDownY", GetType(Long)), Long)
            Catch ex As Exception
                MouseDownY = 0
            End Try
            Try
                blnMoving = CType(info.GetValue("blnMoving", GetType(Boolean)), Boolean)
            Catch ex As Exception
                blnMoving = False
            End Try
            Try
                blnDrawing = CType(info.GetValue("blnDrawing", GetType(Boolean)), Boolean)
            Catch ex As Exception
                blnDrawing = False
            End Try
            Try
                m_GridSize = CType(info.GetValue("m_GridSize", GetType(Long)), Long)
            Catch ex As Exception
                m_GridSize = 0
            End Try
            Try
                m_LargeIconSize = CType(info.GetValue("m_LargeIconSize", GetType(Long)), Long)
            Catch ex As Exception
                m_LargeIconSize = 0
            End Try
            Try
                m_SmallIconSize = CType(info.GetValue("m_SmallIconSize", GetType(Long)), Long)
            Catch ex As Exception
                m_SmallIconSize = 0
            End Try
            Try
                ' The enum was stored as a boxed enum value; it is requested back as Integer,
                ' which the formatter's converter produces from the enum, then cast to the enum
                ' type, so any integer, even one matching no named member, is accepted without
                ' error.
                m_ViewIconSize = New CRObjectIcon.CRObjectIconSize
                m_ViewIconSize = CType(info.GetValue("m_ViewIconSize", GetType(Integer)), CRObjectIcon.CRObjectIconSize)
            Catch ex As Exception
                m_ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons
            End Try
            Try
                m_Top = CType(info.GetValue("m_Top", GetType(Long)), Long)
            Catch ex As Exception
                m_Top = 0
            End Try
            Try
                m_Left = CType(info.GetValue("m_Left", GetType(Long)), Long)
            Catch ex As Exception
                m_Left = 0
            End Try
            Try
                m_LineButtonStatus = CType(info.GetValue("m_LineButtonStatus", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_LineButtonStatus = False
            End Try
            Try
                m_previousX = CType(info.GetValue("m_previousX", GetType(Long)), Long)
            Catch ex As Exception
                m_previousX = 0
            End Try
            Try
                m_previousY = CType(info.GetValue("m_previousY", GetType(Long)), Long)
            Catch ex As Exception
                m_previousY = 0
            End Try
            Try
                m_X1 = CType(info.GetValue("m_X1", GetType(Long)), Long)
            Catch ex As Exception
                m_X1 = 0
            End Try
            Try
                m_X2 = CType(info.GetValue("m_X2", GetType(Long)), Long)
            Catch ex As Exception
                m_X2 = 0
            End Try
            Try
                m_Y1 = CType(info.GetValue("m_Y1", GetType(Long)), Long)
            Catch ex As Exception
                m_Y1 = 0
            End Try
            Try
                m_Y2 = CType(info.GetValue("m_Y2", GetType(Long)), Long)
            Catch ex As Exception
                m_Y2 = 0
            End Try
            Try
                m_IOType = New CRObjectIcon.IOTypes
                m_IOType = CType(info.GetValue("m_IOType", GetType(Integer)), CRObjectIcon.IOTypes)
            Catch ex As Exception
                m_IOType = CRObjectIcon.IOTypes.PrimaryInput
            End Try
            Try
                m_Tag = CType(info.GetValue("m_Tag", GetType(String)), String)
            Catch ex As Exception
                m_Tag = Nothing
            End Try
            Try
                m_Alias = CType(info.GetValue("m_Alias", GetType(String)), String)
            Catch ex As Exception
                m_Alias = Nothing
            End Try
            Try
                m_Name = CType(info.GetValue("m_Name", GetType(String)), String)
            Catch ex As Exception
                m_Name = Nothing
            End Try
            Try
                m_DataType = New CRObjectIcon.DataTypes
                m_DataType = CType(info.GetValue("m_DataType", GetType(Integer)), CRObjectIcon.DataTypes)
            Catch ex As Exception
                m_DataType = CRObjectIcon.DataTypes.PROV
            End Try
            Try
                m_IsSelected = CType(info.GetValue("m_IsSelected", GetType(Boolean)), Boolean)
            Catch ex As Exception
                m_IsSelected = False
            End Try
            Try
                m_FilterCode = CType(info.GetValue("m_FilterCode", GetType(String)), String)
            Catch ex As Exception
                m_FilterCode = Nothing
            End Try
            Try
                m_FileStructure = New CRFileStructure
                ' If the entry exists but holds Nothing, GetValue returns Nothing without reaching
                ' the Catch, so the object created on the line above is replaced in every case.
                m_FileStructure = CType(info.GetValue("m_FileStructure", GetType(CRFileStructure)), CRFileStructure)
            Catch ex As Exception
                m_FileStructure = Nothing
            End Try
            Try
                m_FileStructureJoins = New CRFileStructureItems
                m_FileStructureJoins = CType(info.GetValue("m_FileStructureJoins", GetType(CRFileStructureItems)), CRFileStructureItems)
            Catch ex As Exception
                m_FileStructureJoins = Nothing
            End Try
            Try
                m_Comments = CType(info.GetValue("m_Comments", GetType(String)), String)
            Catch ex As Exception
                m_Comments = ""
            End Try
            Try
                ' Entries written as Int32 come back unchanged; an entry stored as a Long holding
                ' 3000000000 would overflow during conversion, and the Catch would turn it into 0.
                CRObjectIconImageIndex = CType(info.GetValue("CRObjectIconImageIndex", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectIconImageIndex = 0
            End Try
            Try
                CRObjectIconWidth = CType(info.GetValue("CRObjectIconWidth", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectIconWidth = 0
            End Try
            Try
                CRObjectIconHeight = CType(info.GetValue("CRObjectIconHeight", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectIconHeight = 0
            End Try
            Try
                CRObjectIconX = CType(info.GetValue("CRObjectIconX", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectIconX = 0
            End Try
            Try
                CRObjectIconY = CType(info.GetValue("CRObjectIconY", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectIconY = 0
            End Try
            Try
                ' String entries come back exactly as stored, including Nothing; only a missing or
                ' unconvertible entry reaches the Catch.
                CRObjectTextText = CType(info.GetValue("CRObjectTextText", GetType(String)), String)
            Catch ex As Exception
                CRObjectTextText = Nothing
            End Try
            Try
                CRObjectTextHeight = CType(info.GetValue("CRObjectTextHeight", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectTextHeight = 0
            End Try
            Try
                CRObjectTextWidth = CType(info.GetValue("CRObjectTextWidth", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectTextWidth = 0
            End Try
            Try
                CRObjectTextX = CType(info.GetValue("CRObjectTextX", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectTextX = 0
            End Try
            Try
                CRObjectTextY = CType(info.GetValue("CRObjectTextY", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectTextY = 0
            End Try
            Try
                CRObjectEditTextText = CType(info.GetValue("CRObjectEditTextText", GetType(String)), String)
            Catch ex As Exception
                CRObjectEditTextText = Nothing
            End Try
            Try
                CRObjectEditTextHeight = CType(info.GetValue("CRObjectEditTextHeight", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectEditTextHeight = 0
            End Try
            Try
                CRObjectEditTextWidth = CType(info.GetValue("CRObjectEditTextWidth", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectEditTextWidth = 0
            End Try
            Try
                CRObjectEditTextX = CType(info.GetValue("CRObjectEditTextX", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectEditTextX = 0
            End Try
            Try
                CRObjectEditTextY = CType(info.GetValue("CRObjectEditTextY", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectEditTextY = 0
            End Try
            Try
                CRObjectSelectText = CType(info.GetValue("CRObjectSelectText", GetType(String)), String)
            Catch ex As Exception
                CRObjectSelectText = Nothing
            End Try
            Try
                CRObjectSelectHeight = CType(info.GetValue("CRObjectSelectHeight", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectSelectHeight = 0
            End Try
            Try
                CRObjectSelectWidth = CType(info.GetValue("CRObjectSelectWidth", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectSelectWidth = 0
            End Try
            Try
                CRObjectSelectX = CType(info.GetValue("CRObjectSelectX", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectSelectX = 0
            End Try
            Try
                CRObjectSelectY = CType(info.GetValue("CRObjectSelectY", GetType(Int32)), Int32)
            Catch ex As Exception
                CRObjectSelectY = 0
            End Try
            Try
                ' A missing entry leaves this flag False, the same value the parameterless
                ' constructor gives.
                CRObjectSelectVisible = CType(info.GetValue("CRObjectSelectVisible", GetType(Boolean)), Boolean)
            Catch ex As Exception
                CRObjectSelectVisible = False
            End Try
        End Sub

        ''' <summary>
        ''' Writes one entry per public field under the keys the deserializing constructor reads;
        ''' the order of the calls does not matter, because SerializationInfo entries are looked up
        ''' by name.
        ''' </summary>
        Public Sub GetObjectData( _
            ByVal info As SerializationInfo, _
            ByVal context As StreamingContext) Implements ISerializable.GetObjectData

            ' AddValue picks its Long overload for these fields, so they are stored as Int64,
            ' matching the GetType(Long) reads.
            info.AddValue("MouseDownX", MouseDownX)
            info.AddValue("MouseDownY", MouseDownY)
            info.AddValue("blnMoving", blnMoving)
            info.AddValue("blnDrawing", blnDrawing)

            info.AddValue("m_GridSize", m_GridSize)
            info.AddValue("m_LargeIconSize", m_LargeIconSize)
            info.AddValue("m_SmallIconSize", m_SmallIconSize)
            ' Enums go through the AddValue(String, Object) overload and are stored as the enum
            ' type; the reader asks for Integer and relies on conversion, so an underlying value
            ' outside Integer range would fail and fall back.
            info.AddValue("m_ViewIconSize", m_ViewIconSize)
            info.AddValue("m_Top", m_Top)
            info.AddValue("m_Left", m_Left)

            info.AddValue("m_LineButtonStatus", m_LineButtonStatus)
            info.AddValue("m_previousX", m_previousX)
            info.AddValue("m_previousY", m_previousY)
            info.AddValue("m_X1", m_X1)
            info.AddValue("m_X2", m_X2)
            info.AddValue("m_Y1", m_Y1)
            info.AddValue("m_Y2", m_Y2)

            info.AddValue("m_IOType", m_IOType)
            ' String fields that are Nothing are stored as Nothing and read back as Nothing, not
            ' as empty strings.
            info.AddValue("m_Tag", m_Tag)
            info.AddValue("m_Alias", m_Alias)
            info.AddValue("m_Name", m_Name)
            info.AddValue("m_DataType", m_DataType)
            info.AddValue("m_IsSelected", m_IsSelected)
            info.AddValue("m_FilterCode", m_FilterCode)
            ' The formatter serializes this object along with the icon, so its type must be
            ' serializable by that formatter, otherwise writing the whole icon fails.
            info.AddValue("m_FileStructure", m_FileStructure)
            info.AddValue("m_FileStructureJoins", m_FileStructureJoins)
            info.AddValue("m_Comments", m_Comments)

            ' The Integer fields use AddValue's Int32 overload, which is why the constructor reads
            ' them with GetType(Int32).
            info.AddValue("CRObjectIconImageIndex", CRObjectIconImageIndex)
            info.AddValue("CRObjectIconWidth", CRObjectIconWidth)
            info.AddValue("CRObjectIconHeight", CRObjectIconHeight)
            info.AddValue("CRObjectIconX", CRObjectIconX)
            info.AddValue("CRObjectIconY", CRObjectIconY)

            info.AddValue("CRObjectTextText", CRObjectTextText)
            info.AddValue("CRObjectTextHeight", CRObjectTextHeight)
            info.AddValue("CRObjectTextWidth", CRObjectTextWidth)
            info.AddValue("CRObjectTextX", CRObjectTextX)
            info.AddValue("CRObjectTextY", CRObjectTextY)

            info.AddValue("CRObjectEditTextText", CRObjectEditTextText)
            info.AddValue("CRObjectEditTextHeight", CRObjectEditTextHeight)
            info.AddValue("CRObjectEditTextWidth", CRObjectEditTextWidth)
            info.AddValue("CRObjectEditTextX", CRObjectEditTextX)
            info.AddValue("CRObjectEditTextY", CRObjectEditTextY)

            info.AddValue("CRObjectSelectText", CRObjectSelectText)
            info.AddValue("CRObjectSelectHeight", CRObjectSelectHeight)
            info.AddValue("CRObjectSelectWidth", CRObjectSelectWidth)
            info.AddValue("CRObjectSelectX", CRObjectSelectX)
            info.AddValue("CRObjectSelectY", CRObjectSelectY)
            info.AddValue("CRObjectSelectVisible", CRObjectSelectVisible)
        End Sub
    End Class

End Namespace
