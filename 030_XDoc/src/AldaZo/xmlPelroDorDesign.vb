' Holds the saved state of a design (its object and connection collections, sticky notes, names,
' display settings and code strings) and controls its own binary serialization through
' ISerializable. GetObjectData stores each field under a key equal to its field name, writing the
' two enum fields as Integer. The deserialization constructor reads each key back inside its own
' Try. A key that is missing or unreadable therefore leaves only that field at a fallback value,
' while the rest of the object still loads.
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization

Namespace AldaZo
''' <summary>
''' XmlInclude registers IncludeAssembly with any XmlSerializer built for this type.
''' </summary>
<Serializable(), XmlIncludeAttribute(GetType(IncludeAssembly))> Public Class xmlPelroDorDesign
    Implements System.Runtime.Serialization.ISerializable

#Region "Member Variable Declarations"

    ''' <summary>
    ''' The three collections are left as Nothing after binary deserialization when their key is
    ''' missing or unreadable, so code using them must allow for that.
    ''' </summary>
    Public CRObjectArray As CRCollectionCRObjectIcon
    Public ConnectionArray As CRCollectionConnections
    Public StickyNoteDefs As StickyNoteDefinitionCollection
    Public CRObjectKeyIndex As Long
    Public m_FileName As String
    Public m_DesignName As String
    Public m_AppDomain As String
    Public m_SmallLargeIconFlag As XDocument.IconSize
    Public m_GridSize As Integer
    Public m_LineButtonStatus As Boolean
    Public m_ServerWaitTime As Integer
    Public m_AdditionalIncludes As String
    Public m_AutoLogPurge As Long
    Public m_GlobalNewCode As String
    Public m_GlobalVarCode As String
    Public m_PreJobCode As String
    Public m_PostJobCode As String
    Public m_JobType As XDocument.JobTypes
    Public m_RunServerStats As Boolean
    Public m_WatermarkText As String
    Public m_WatermarkSize As Integer
    Public m_WatermarkColor As Integer

#End Region

#Region "Local Constructor"
    ''' <summary>
    ''' Leaves every field at its language default (Nothing, 0, False); XmlSerializer requires a
    ''' public parameterless constructor.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The formatter calls this constructor on deserialization. GetValue throws when a key is
    ''' absent or its value cannot be converted to the requested type, and each Catch then sets that
    ''' field's fallback, for example 1600 for m_ServerWaitTime, 500 for m_AutoLogPurge and 20 for
    ''' m_WatermarkSize.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            ' The new instance is replaced by the value read, or by Nothing in the Catch, so it
            ' never survives this block.
            Me.CRObjectArray = New CRCollectionCRObjectIcon
            Me.CRObjectArray = info.GetValue("CRObjectArray", GetType(CRCollectionCRObjectIcon))
        Catch ex As Exception
            Me.CRObjectArray = Nothing
        End Try
        Try
            Me.ConnectionArray = New CRCollectionConnections
            Me.ConnectionArray = info.GetValue("ConnectionArray", GetType(CRCollectionConnections))
        Catch ex As Exception
            Me.ConnectionArray = Nothing
        End Try
        Try
            Me.StickyNoteDefs = New StickyNoteDefinitionCollection()
            Me.StickyNoteDefs = info.GetValue("StickyNoteDefs", GetType(StickyNoteDefinitionCollection))
        Catch ex As Exception
            Me.StickyNoteDefs = Nothing
        End Try
        Try
            Me.CRObjectKeyIndex = info.GetValue("CRObjectKeyIndex", GetType(Long))
        Catch ex As Exception
            Me.CRObjectKeyIndex = 0
        End Try
        Try
            Me.m_FileName = info.GetValue("m_FileName", GetType(System.String))
        Catch ex As Exception
            Me.m_FileName = Nothing
        End Try
        Try
            Me.m_DesignName = info.GetValue("m_DesignName", GetType(System.String))
        Catch ex As Exception
            Me.m_DesignName = Nothing
        End Try
        Try
            Me.m_AppDomain = info.GetValue("m_AppDomain", GetType(System.String))
        Catch ex As Exception
            Me.m_AppDomain = Nothing
        End Try
        Try
            ' Enums were stored as Integer, so they are read as Integer and cast back; CType does
            ' not check that the number is a defined member. A missing key gives LargeIcons.
            Me.m_SmallLargeIconFlag = CType(info.GetValue("m_SmallLargeIconFlag", GetType(Integer)), XDocument.IconSize)
        Catch ex As Exception
            Me.m_SmallLargeIconFlag = XDocument.IconSize.LargeIcons
        End Try
        Try
            Me.m_GridSize = info.GetValue("m_GridSize", GetType(Integer))
        Catch ex As Exception
            Me.m_GridSize = 0
        End Try
        Try
            Me.m_LineButtonStatus = info.GetValue("m_LineButtonStatus", GetType(Boolean))
        Catch ex As Exception
            Me.m_LineButtonStatus = False
        End Try
        Try
            Me.m_ServerWaitTime = info.GetValue("m_ServerWaitTime", GetType(Integer))
        Catch ex As Exception
            Me.m_ServerWaitTime = 1600
        End Try
        Try
            Me.m_AdditionalIncludes = info.GetValue("m_AdditionalIncludes", GetType(System.String))
        Catch ex As Exception
            Me.m_AdditionalIncludes = ""
        End Try
        Try
            ' Requested as Int64 to match the Long field that GetObjectData writes.
            Me.m_AutoLogPurge = info.GetValue("m_AutoLogPurge", GetType(System.Int64))
        Catch ex As Exception
            Me.m_AutoLogPurge = 500
        End Try
        Try
            Me.m_GlobalNewCode = info.GetValue("m_GlobalNewCode", GetType(System.String))
            ' Only the four code strings turn a stored Nothing into an empty string; the file and
            ' design names, m_AppDomain and m_WatermarkText keep a stored Nothing.
            If (Me.m_GlobalNewCode Is Nothing) Then
                Me.m_GlobalNewCode = ""
            End If
        Catch ex As Exception
            Me.m_GlobalNewCode = ""
        End Try
        Try
            Me.m_GlobalVarCode = info.GetValue("m_GlobalVarCode", GetType(System.String))
            If (Me.m_GlobalVarCode Is Nothing) Then
                Me.m_GlobalVarCode = ""
            End If
        Catch ex As Exception
            Me.m_GlobalVarCode = ""
        End Try
        Try
            Me.m_PreJobCode = info.GetValue("m_PreJobCode", GetType(System.String))
            If (Me.m_PreJobCode Is Nothing) Then
                Me.m_PreJobCode = ""
            End If
        Catch ex As Exception
            Me.m_PreJobCode = ""
        End Try
        Try
            Me.m_PostJobCode = info.GetValue("m_PostJobCode", GetType(System.String))
            If (Me.m_PostJobCode Is Nothing) Then
                Me.m_PostJobCode = ""
            End If
        Catch ex As Exception
            Me.m_PostJobCode = ""
        End Try
        Try
            Me.m_RunServerStats = info.GetValue("m_RunServerStats", GetType(Boolean))
        Catch ex As Exception
            Me.m_RunServerStats = False
        End Try
        Try
            Me.m_JobType = CType(info.GetValue("m_JobType", GetType(Integer)), XDocument.JobTypes)
        Catch ex As Exception
            Me.m_JobType = XDocument.JobTypes.ETLJob
        End Try
        Try
            Me.m_WatermarkText = info.GetValue("m_WatermarkText", GetType(String))
        Catch ex As Exception
            Me.m_WatermarkText = ""
        End Try
        Try
            Me.m_WatermarkSize = info.GetValue("m_WatermarkSize", GetType(Integer))
        Catch ex As Exception
            Me.m_WatermarkSize = 20
        End Try
        Try
            Me.m_WatermarkColor = info.GetValue("m_WatermarkColor", GetType(Integer))
        Catch ex As Exception
            ' ToArgb packs the color into the same Integer form that GetObjectData stores for
            ' m_WatermarkColor.
            Me.m_WatermarkColor = Drawing.Color.LightGray.ToArgb
        End Try
    End Sub
#End Region

#Region "GetObjectData Override "
    ''' <summary>
    ''' Each key must exactly match the name the constructor asks for; a renamed key raises no error
    ''' but makes the constructor fall back to its default for that field. The collections are
    ''' stored as objects, so they and their contents must be serializable by the formatter.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("CRObjectArray", Me.CRObjectArray)
        info.AddValue("ConnectionArray", Me.ConnectionArray)
        info.AddValue("StickyNoteDefs", Me.StickyNoteDefs)
        info.AddValue("CRObjectKeyIndex", Me.CRObjectKeyIndex)
        info.AddValue("m_FileName", Me.m_FileName)
        info.AddValue("m_DesignName", Me.m_DesignName)
        info.AddValue("m_AppDomain", Me.m_AppDomain)
        ' Enums go in as Integer because the constructor requests Integer for these keys before
        ' casting.
        info.AddValue("m_SmallLargeIconFlag", CInt(Me.m_SmallLargeIconFlag))
        info.AddValue("m_GridSize", Me.m_GridSize)
        info.AddValue("m_LineButtonStatus", Me.m_LineButtonStatus)
        info.AddValue("m_ServerWaitTime", Me.m_ServerWaitTime)
        info.AddValue("m_AdditionalIncludes", Me.m_AdditionalIncludes)
        info.AddValue("m_AutoLogPurge", Me.m_AutoLogPurge)
        info.AddValue("m_GlobalNewCode", Me.m_GlobalNewCode)
        info.AddValue("m_GlobalVarCode", Me.m_GlobalVarCode)
        info.AddValue("m_PreJobCode", Me.m_PreJobCode)
        info.AddValue("m_PostJobCode", Me.m_PostJobCode)
        info.AddValue("m_JobType", CInt(Me.m_JobType))
        info.AddValue("m_RunServerStats", Me.m_RunServerStats)
        info.AddValue("m_WatermarkText", Me.m_WatermarkText)
        info.AddValue("m_WatermarkSize", Me.m_WatermarkSize)
        info.AddValue("m_WatermarkColor", Me.m_WatermarkColor)
    End Sub

#End Region

End Class
End Namespace
