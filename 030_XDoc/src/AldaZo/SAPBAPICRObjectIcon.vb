Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' Designer object for a SAP function module (BAPI/RFC) whose result is read as a source.
    ''' The SAP logon (server or HTTP address, system number, client, user, language, proxy) is kept
    ''' in one SAPConnection, the selection parameters in a SAPSelectionParameterCollection. The
    ''' settings live in private fields behind XmlIgnore properties; only the public xmlSAPBAPICRObject
    ''' field carries them through serialization. A double click opens the SAP wizard.
    ''' </summary>
    <Serializable()> _
    Public Class SAPBAPICRObjectIcon
        Inherits SAPCRObjectIconBase
        Implements ISerializable

        Private m_Imports As SAPSelectionParameterCollection
        Private m_FunctionName As String

        ''' <summary>
        ''' Public so XmlSerializer includes it; every setting travels in this object.
        ''' </summary>
        Public xmlSAPBAPICRObject As xmlSAPBAPICRObjectIcon

        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType, ptrConn, WaitTime, "ABAP", "Function")
            Initialize()
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs. The object has no connection and
        ''' a zero wait time until SetExternalMembers supplies them.
        ''' </summary>
        Public Sub New()
            MyBase.New("ABAP", "Function")
            Initialize()
        End Sub

        ''' <summary>
        ''' Deserialization constructor. The key read here must match the one written in
        ''' GetObjectData; a missing entry leaves the holder Nothing.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context, "ABAP", "Function")
            Try
                xmlSAPBAPICRObject = CType(info.GetValue("xmlSAPBAPICRObject", GetType(xmlSAPBAPICRObjectIcon)), xmlSAPBAPICRObjectIcon)
            Catch ex As Exception
                xmlSAPBAPICRObject = Nothing
            End Try
            Deserialize(info, context)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlSAPBAPICRObject", xmlSAPBAPICRObject)
            Serialize(info, context)
        End Sub

        Private Sub Initialize()
            m_Imports = New SAPSelectionParameterCollection
            m_FunctionName = ""
            xmlSAPBAPICRObject = New xmlSAPBAPICRObjectIcon
        End Sub

        ''' <summary>
        ''' Copies every private setting into xmlSAPBAPICRObject before serialization; the base class
        ''' syncs its own members last.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            xmlSAPBAPICRObject.m_ServerWaitTime = m_ServerWaitTime
            xmlSAPBAPICRObject.m_SAPConn = m_SAPConn
            xmlSAPBAPICRObject.m_SelectionParameters = m_SelectionParameters
            xmlSAPBAPICRObject.m_Imports = m_Imports
            xmlSAPBAPICRObject.m_FunctionName = m_FunctionName
            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers after a load. A design saved without the SAP
        ''' holder keeps the defaults; a missing logon or parameter list is made new.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            If xmlSAPBAPICRObject IsNot Nothing Then
                m_ServerWaitTime = xmlSAPBAPICRObject.m_ServerWaitTime
                m_SAPConn = xmlSAPBAPICRObject.m_SAPConn
                m_SelectionParameters = xmlSAPBAPICRObject.m_SelectionParameters
                m_Imports = xmlSAPBAPICRObject.m_Imports
                m_FunctionName = xmlSAPBAPICRObject.m_FunctionName
            Else
                xmlSAPBAPICRObject = New xmlSAPBAPICRObjectIcon
            End If
            MyBase.InitializeSerializedMembers()
        End Sub

        Protected Overrides ReadOnly Property SAPObjectName() As String
            Get
                Return m_FunctionName
            End Get
        End Property

#Region "Public Properties"
        <XmlIgnore()> _
        <Category("SAP Object")> _
        <Description("Name of the SAP function module")> _
        Public Property FunctionName() As String
            Get
                Return m_FunctionName
            End Get
            Set(ByVal Value As String)
                m_FunctionName = Value
                SetDocChanged(True)
            End Set
        End Property

#End Region

    End Class

End Namespace
