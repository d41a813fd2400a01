' Provides two helpers for the EDI icon. The first is a property-grid editor that picks a file on
' the server through a dialog using the icon's connection. The second is the serializable
' companion whose public fields mirror the icon's settings. The companion writes each field under
' its own key and reads each key back inside its own Try, so a missing or unreadable entry falls
' back to a default instead of failing the whole load.
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Security.AccessControl
Imports PelreTo
Imports System.Runtime.Serialization
Imports XDoc.AldaZo.XDocument
Imports System.Windows.Forms
Imports CRFs.CRStructure
Imports System.Xml.Serialization
Imports System.Drawing.Design

Namespace AldaZo
''' <summary>
''' The editor is modal, and it shows its dialog with ShowDialog directly rather than through an
''' editor service.
''' </summary>
Public Class UITypeServerEDIFileDialog
    Inherits UITypeEditor


    Public Sub New()
        MyBase.New()
    End Sub
    Public Overrides Function GetEditStyle(ByVal Context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        Dim ptrServerFileDialog As ServerFileDialog

        '*--- Instantiate a new ServerFileDialog, passing it the object's smartconnection ---*
        ptrServerFileDialog = New ServerFileDialog(CType(context.Instance, EDICRObjectIcon).MyConnection)
        Dim FilePath As String = CType(value, String)

        '*--- Show ServerFileDialog using Form.ShowDialog method (different from other UITypeEditors) ---*
        ptrServerFileDialog.ShowDialog()

        '*--- If ServerFileDialog was CANCELED, retain previous FilePath ---*
        '*--- NOTE: Value is typed to String only to avoid breaking changes ---*
        If ptrServerFileDialog.SelectedPath <> "CANCEL" Then FilePath = ptrServerFileDialog.SelectedPath
        ' The dialog is disposed only after SelectedPath has been read. The value "CANCEL" keeps
        ' the previous path.
        ptrServerFileDialog.Dispose()

        Return FilePath

    End Function

    Public Overrides Function GetPaintValueSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' The fields are public so that XmlSerializer writes them when the icon is cloned; the binary path
''' goes through GetObjectData instead.
''' </summary>
<Serializable()> _
Public Class xmlEDICRObjectIcon : Implements ISerializable

    Public m_EDISchemaPath As String
    Public m_EDIFilePath As String
    Public m_TextOutputPath As String

    Public m_EDIEOLMarker As EDICRObjectIcon.EDIEOLMarkers
    Public m_EDIEOLMarkerOther As Integer

    Public m_EDIDelimiterType As EDICRObjectIcon.EDIDelimiterTypes
    Public m_EDIDelimiterTypeOther As Integer
    Public m_TextEOLMarker As EDICRObjectIcon.TextEOLMarkers


    Public m_TextDelimiterType As EDICRObjectIcon.TextDelimiterTypes
    Public m_TextDelimiterTypeOther As Integer

    '* Restores the waiting time for the server to finish reporting
    Public m_ServerWaitTime As Integer

    Public m_LocalTestingEDIFile As String
    Public m_LocalTestingTextFile As String
    ''' <summary>
    ''' The parameterless constructor is used by Initialize and by XmlSerializer, and it leaves
    ''' every field at its type default.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' When a key fails, the fallbacks are Nothing for the three paths, "" for the local testing
    ''' files, and 0 for the codes and the wait time. The text delimiter falls back to Tab, while
    ''' Initialize starts it at Comma.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            m_EDISchemaPath = CType(info.GetValue("m_EDISchemaPath", GetType(String)), String)
        Catch ex As Exception
            m_EDISchemaPath = Nothing
        End Try
        Try
            m_EDIFilePath = CType(info.GetValue("m_EDIFilePath", GetType(String)), String)
        Catch ex As Exception
            m_EDIFilePath = Nothing
        End Try
        Try
            m_TextOutputPath = CType(info.GetValue("m_TextOutputPath", GetType(String)), String)
        Catch ex As Exception
            m_TextOutputPath = Nothing
        End Try
        Try
            ' The entry is read as an Integer and cast to the enum. If the read fails, the field
            ' becomes DOS.
            m_EDIEOLMarker = CType(info.GetValue("m_EDIEOLMarker", GetType(Integer)), EDICRObjectIcon.EDIEOLMarkers)
        Catch ex As Exception
            m_EDIEOLMarker = EDICRObjectIcon.EDIEOLMarkers.DOS
        End Try
        Try
            m_EDIEOLMarkerOther = CType(info.GetValue("m_EDIEOLMarkerOther", GetType(System.Int32)), Integer)
        Catch ex As Exception
            m_EDIEOLMarkerOther = 0
        End Try

        Try
            m_EDIDelimiterType = CType(info.GetValue("m_EDIDelimiterType", GetType(Integer)), EDICRObjectIcon.EDIDelimiterTypes)
        Catch ex As Exception
            m_EDIDelimiterType = EDICRObjectIcon.EDIDelimiterTypes.Star
        End Try
        Try
            m_EDIDelimiterTypeOther = CType(info.GetValue("m_EDIDelimiterTypeOther", GetType(System.Int32)), Integer)
        Catch ex As Exception
            m_EDIDelimiterTypeOther = 0
        End Try
        Try
            m_TextEOLMarker = CType(info.GetValue("m_TextEOLMarker", GetType(Integer)), EDICRObjectIcon.TextEOLMarkers)
        Catch ex As Exception
            m_TextEOLMarker = EDICRObjectIcon.TextEOLMarkers.DOS
        End Try
        Try
            m_TextDelimiterType = CType(info.GetValue("m_TextDelimiterType", GetType(Integer)), EDICRObjectIcon.TextDelimiterTypes)
        Catch ex As Exception
            m_TextDelimiterType = EDICRObjectIcon.TextDelimiterTypes.Tab
        End Try
        Try
            m_TextDelimiterTypeOther = CType(info.GetValue("m_TextDelimiterTypeOther", GetType(System.Int32)), Integer)
        Catch ex As Exception
            m_TextDelimiterTypeOther = 0
        End Try

        Try
            m_ServerWaitTime = CType(info.GetValue("m_ServerWaitTime", GetType(System.Int32)), Integer)
        Catch ex As Exception
            m_ServerWaitTime = 0
        End Try

        Try
            m_LocalTestingEDIFile = CType(info.GetValue("m_LocalTestingEDIFile", GetType(String)), String)
        Catch ex As Exception
            m_LocalTestingEDIFile = ""
        End Try

        Try
            m_LocalTestingTextFile = CType(info.GetValue("m_LocalTestingTextFile", GetType(String)), String)
        Catch ex As Exception
            m_LocalTestingTextFile = ""
        End Try

    End Sub

    ''' <summary>
    ''' The keys must match the constructor's keys exactly. Renaming one here makes previously saved
    ''' data load that field's default instead.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("m_EDISchemaPath", m_EDISchemaPath)
        info.AddValue("m_EDIFilePath", m_EDIFilePath)
        info.AddValue("m_TextOutputPath", m_TextOutputPath)
        info.AddValue("m_EDIEOLMarker", m_EDIEOLMarker)
        info.AddValue("m_EDIEOLMarkerOther", m_EDIEOLMarkerOther)
        info.AddValue("m_EDIDelimiterType", m_EDIDelimiterType)
        info.AddValue("m_EDIDelimiterTypeOther", m_EDIDelimiterTypeOther)
        info.AddValue("m_TextEOLMarker", m_TextEOLMarker)
        info.AddValue("m_TextDelimiterType", m_TextDelimiterType)
        info.AddValue("m_TextDelimiterTypeOther", m_TextDelimiterTypeOther)

        info.AddValue("m_ServerWaitTime", m_ServerWaitTime)

        info.AddValue("m_LocalTestingEDIFile", m_LocalTestingEDIFile)
        info.AddValue("m_LocalTestingTextFile", m_LocalTestingTextFile)


    End Sub

End Class

End Namespace
