Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' Designer object for a SAP query (of a user group and workspace) read as a source.
    ''' The SAP logon (server or HTTP address, system number, client, user, language, proxy) is kept
    ''' in one SAPConnection, the selection parameters in a SAPSelectionParameterCollection. The
    ''' settings live in private fields behind XmlIgnore properties; only the public xmlSAPQUERYCRObject
    ''' field carries them through serialization. A double click opens the SAP wizard.
    ''' </summary>
    <Serializable()> _
    Public Class SAPQUERYCRObjectIcon
        Inherits SAPCRObjectIconBase
        Implements ISerializable

        Private m_QueryName As String
        Private m_UserGroup As String
        Private m_Workspace As SAPUtilities.SAPWorkspaces

        ''' <summary>
        ''' Public so XmlSerializer includes it; every setting travels in this object.
        ''' </summary>
        Public xmlSAPQUERYCRObject As xmlSAPQUERYCRObjectIcon

        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType, ptrConn, WaitTime, "SAPQUERY", "Query")
            Initialize()
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs. The object has no connection and
        ''' a zero wait time until SetExternalMembers supplies them.
        ''' </summary>
        Public Sub New()
            MyBase.New("SAPQUERY", "Query")
            Initialize()
        End Sub

        ''' <summary>
        ''' Deserialization constructor. The key read here must match the one written in
        ''' GetObjectData; a missing entry leaves the holder Nothing.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context, "SAPQUERY", "Query")
            Try
                xmlSAPQUERYCRObject = CType(info.GetValue("xmlSAPQUERYCRObject", GetType(xmlSAPQUERYCRObjectIcon)), xmlSAPQUERYCRObjectIcon)
            Catch ex As Exception
                xmlSAPQUERYCRObject = Nothing
            End Try
            Deserialize(info, context)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlSAPQUERYCRObject", xmlSAPQUERYCRObject)
            Serialize(info, context)
        End Sub

        Private Sub Initialize()
            m_QueryName = ""
            m_UserGroup = ""
            m_Workspace = SAPUtilities.SAPWorkspaces.Global
            xmlSAPQUERYCRObject = New xmlSAPQUERYCRObjectIcon
        End Sub

        ''' <summary>
        ''' Copies every private setting into xmlSAPQUERYCRObject before serialization; the base class
        ''' syncs its own members last.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            xmlSAPQUERYCRObject.m_ServerWaitTime = m_ServerWaitTime
            xmlSAPQUERYCRObject.m_SAPConn = m_SAPConn
            xmlSAPQUERYCRObject.m_SelectionParameters = m_SelectionParameters
            xmlSAPQUERYCRObject.m_QueryName = m_QueryName
            xmlSAPQUERYCRObject.m_UserGroup = m_UserGroup
            xmlSAPQUERYCRObject.m_Workspace = m_Workspace
            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers after a load. A design saved without the SAP
        ''' holder keeps the defaults; a missing logon or parameter list is made new.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            If xmlSAPQUERYCRObject IsNot Nothing Then
                m_ServerWaitTime = xmlSAPQUERYCRObject.m_ServerWaitTime
                m_SAPConn = xmlSAPQUERYCRObject.m_SAPConn
                m_SelectionParameters = xmlSAPQUERYCRObject.m_SelectionParameters
                m_QueryName = xmlSAPQUERYCRObject.m_QueryName
                m_UserGroup = xmlSAPQUERYCRObject.m_UserGroup
                m_Workspace = xmlSAPQUERYCRObject.m_Workspace
            Else
                xmlSAPQUERYCRObject = New xmlSAPQUERYCRObjectIcon
            End If
            MyBase.InitializeSerializedMembers()
        End Sub

        Protected Overrides ReadOnly Property SAPObjectName() As String
            Get
                Return m_QueryName
            End Get
        End Property

#Region "Public Properties"
        <XmlIgnore()> _
        <Category("SAP Object")> _
        <Description("Name of the SAP query")> _
        Public Property QueryName() As String
            Get
                Return m_QueryName
            End Get
            Set(ByVal Value As String)
                m_QueryName = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Object")> _
        <Description("User group of the SAP query")> _
        Public Property UserGroup() As String
            Get
                Return m_UserGroup
            End Get
            Set(ByVal Value As String)
                m_UserGroup = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Object")> _
        <Description("Workspace of the SAP query (global or standard)")> _
        Public Property Workspace() As SAPUtilities.SAPWorkspaces
            Get
                Return m_Workspace
            End Get
            Set(ByVal Value As SAPUtilities.SAPWorkspaces)
                m_Workspace = Value
                SetDocChanged(True)
            End Set
        End Property

#End Region

    End Class

End Namespace
