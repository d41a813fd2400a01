' Represents a drawn line that links two objects, which are identified by string keys, and carries
' an IO type that sets its pen style. It serializes itself by hand through ISerializable.
' GetObjectData writes four named values and then hands off to the base Serialize. The
' deserialization constructor reads the same names back and then calls the base Deserialize.
' SetExternalMembers attaches a Graphics and picks the pen color from the IO type. Setting IOType
' also updates the base LineIOType.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

<Serializable()> _
Public Class Connections
    Inherits XDoc.AldaZo.cLine
    Implements ISerializable

    ''' <summary>
    ''' These keys start as empty strings in both ordinary constructors, but they become Nothing
    ''' when a stream lacks them.
    ''' </summary>
    Private m_FromCRObjectKey As String
    Private m_ToCRObjectKey As String
    Private m_IOType As cLine.cIOTypes
    Private m_ConnectionKey As String

    Public Sub New(ByVal pGraphics As Graphics)
        MyBase.New(pGraphics)
        m_FromCRObjectKey = ""
        m_ToCRObjectKey = ""
    End Sub

    Sub New()
        m_FromCRObjectKey = ""
        m_ToCRObjectKey = ""
    End Sub

    ''' <summary>
    ''' Each value is read in its own Try, so a stream missing one name still loads. Missing keys
    ''' become Nothing, and a missing IO type falls back to PrimaryInput. The base state is restored
    ''' last.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            Me.FromCRObject = info.GetValue("FromCRObject", GetType(String))
        Catch exc As Exception
            Me.FromCRObject = Nothing
        End Try
        Try
            Me.ToCRObject = info.GetValue("ToCRObject", GetType(String))
        Catch exc As Exception
            Me.ToCRObject = Nothing
        End Try
        Try
            Me.IOType = info.GetValue("connIOType", GetType(Integer))
            Me.LineIOType = Me.IOType
        Catch exc As Exception
            Me.IOType = XDoc.AldaZo.cLine.cIOTypes.PrimaryInput
            Me.LineIOType = XDoc.AldaZo.cLine.cIOTypes.PrimaryInput
        End Try
        Try
            Me.ConnectionKey = info.GetValue("ConnectionKey", GetType(String))
        Catch exc As Exception
            Me.ConnectionKey = Nothing
        End Try
        Me.Deserialize(info, context)
    End Sub

    ''' <summary>
    ''' These names must match those read by the deserialization constructor, for example
    ''' "connIOType".
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("FromCRObject", Me.FromCRObject)
        info.AddValue("ToCRObject", Me.ToCRObject)
        info.AddValue("connIOType", Me.IOType)
        info.AddValue("ConnectionKey", Me.ConnectionKey)
        Me.Serialize(info, context)


    End Sub

    ''' <summary>
    ''' Only PrimaryInput, Reference and Output set the pen. Any other IO type leaves the current
    ''' color, dash style and width unchanged.
    ''' </summary>
    Public Overrides Sub SetExternalMembers(ByVal pGraphics As Graphics)
        Graphics = pGraphics
        If m_IOType = cIOTypes.PrimaryInput Then
            PenColor = Color.Black
            PenDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            PenWidth = 1
        End If
        If m_IOType = cIOTypes.Reference Then
            PenColor = Color.Blue
            PenDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            PenWidth = 1
        End If

        If m_IOType = cIOTypes.Output Then
            PenColor = Color.DarkSlateBlue
            PenDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
            PenWidth = 1
        End If
    End Sub

    Property FromCRObject() As String
        Get
            Return m_FromCRObjectKey
        End Get
        Set(ByVal Value As String)
            m_FromCRObjectKey = Value
        End Set
    End Property

    Property ToCRObject() As String
        Get
            Return m_ToCRObjectKey
        End Get
        Set(ByVal Value As String)
            m_ToCRObjectKey = Value
        End Set
    End Property

    Public Property ConnectionKey() As String
        Get
            Return m_ConnectionKey
        End Get
        Set(ByVal Value As String)
            m_ConnectionKey = Value
        End Set
    End Property
    ''' <summary>
    ''' The element name matches the serialization key. The setter keeps the base LineIOType equal
    ''' to m_IOType.
    ''' </summary>
    <XmlElementAttribute(ElementName:="connIOType")> _
    Public Overloads Property IOType() As XDoc.AldaZo.cLine.cIOTypes
        Get
            Return m_IOType
        End Get
        Set(ByVal Value As XDoc.AldaZo.cLine.cIOTypes)
            m_IOType = Value
            Me.LineIOType = Value
        End Set
    End Property

End Class
End Namespace
