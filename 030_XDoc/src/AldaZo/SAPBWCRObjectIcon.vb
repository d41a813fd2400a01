Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' Designer object for a SAP Business Warehouse cube read as a source.
    ''' The SAP logon (server or HTTP address, system number, client, user, language, proxy) is kept
    ''' in one SAPConnection, the selection parameters in a SAPSelectionParameterCollection. The
    ''' settings live in private fields behind XmlIgnore properties; only the public xmlSAPBWCRObject
    ''' field carries them through serialization. A double click opens the SAP wizard.
    ''' </summary>
    <Serializable()> _
    Public Class SAPBWCRObjectIcon
        Inherits SAPCRObjectIconBase
        Implements ISerializable

        Private m_CubeName As String

        ''' <summary>
        ''' Public so XmlSerializer includes it; every setting travels in this object.
        ''' </summary>
        Public xmlSAPBWCRObject As xmlSAPBWCRObjectIcon

        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType, ptrConn, WaitTime, "SAPBW", "Cube")
            Initialize()
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs. The object has no connection and
        ''' a zero wait time until SetExternalMembers supplies them.
        ''' </summary>
        Public Sub New()
            MyBase.New("SAPBW", "Cube")
            Initialize()
        End Sub

        ''' <summary>
        ''' Deserialization constructor. The key read here must match the one written in
        ''' GetObjectData; a missing entry leaves the holder Nothing.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context, "SAPBW", "Cube")
            Try
                xmlSAPBWCRObject = CType(info.GetValue("xmlSAPBWCRObject", GetType(xmlSAPBWCRObjectIcon)), xmlSAPBWCRObjectIcon)
            Catch ex As Exception
                xmlSAPBWCRObject = Nothing
            End Try
            Deserialize(info, context)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlSAPBWCRObject", xmlSAPBWCRObject)
            Serialize(info, context)
        End Sub

        Private Sub Initialize()
            m_CubeName = ""
            xmlSAPBWCRObject = New xmlSAPBWCRObjectIcon
        End Sub

        ''' <summary>
        ''' Copies every private setting into xmlSAPBWCRObject before serialization; the base class
        ''' syncs its own members last.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            xmlSAPBWCRObject.m_ServerWaitTime = m_ServerWaitTime
            xmlSAPBWCRObject.m_SAPConn = m_SAPConn
            xmlSAPBWCRObject.m_SelectionParameters = m_SelectionParameters
            xmlSAPBWCRObject.m_CubeName = m_CubeName
            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers after a load. A design saved without the SAP
        ''' holder keeps the defaults; a missing logon or parameter list is made new.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            If xmlSAPBWCRObject IsNot Nothing Then
                m_ServerWaitTime = xmlSAPBWCRObject.m_ServerWaitTime
                m_SAPConn = xmlSAPBWCRObject.m_SAPConn
                m_SelectionParameters = xmlSAPBWCRObject.m_SelectionParameters
                m_CubeName = xmlSAPBWCRObject.m_CubeName
            Else
                xmlSAPBWCRObject = New xmlSAPBWCRObjectIcon
            End If
            MyBase.InitializeSerializedMembers()
        End Sub

        Protected Overrides ReadOnly Property SAPObjectName() As String
            Get
                Return m_CubeName
            End Get
        End Property

#Region "Public Properties"
        <XmlIgnore()> _
        <Category("SAP Object")> _
        <Description("Name of the SAP BW cube")> _
        Public Property CubeName() As String
            Get
                Return m_CubeName
            End Get
            Set(ByVal Value As String)
                m_CubeName = Value
                SetDocChanged(True)
            End Set
        End Property

#End Region

    End Class

End Namespace
