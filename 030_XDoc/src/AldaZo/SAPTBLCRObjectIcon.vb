Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' Designer object for a SAP table read as a source.
    ''' The SAP logon (server or HTTP address, system number, client, user, language, proxy) is kept
    ''' in one SAPConnection, the selection parameters in a SAPSelectionParameterCollection. The
    ''' settings live in private fields behind XmlIgnore properties; only the public xmlSAPTBLCRObject
    ''' field carries them through serialization. A double click opens the SAP wizard.
    ''' </summary>
    <Serializable()> _
    Public Class SAPTBLCRObjectIcon
        Inherits SAPCRObjectIconBase
        Implements ISerializable

        Private m_TableName As String
        Private m_WHEREClause As String
        Private m_PackageSize As Integer

        ''' <summary>
        ''' Public so XmlSerializer includes it; every setting travels in this object.
        ''' </summary>
        Public xmlSAPTBLCRObject As xmlSAPTBLCRObjectIcon

        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType, ptrConn, WaitTime, "SAPTBL", "Table")
            Initialize()
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs. The object has no connection and
        ''' a zero wait time until SetExternalMembers supplies them.
        ''' </summary>
        Public Sub New()
            MyBase.New("SAPTBL", "Table")
            Initialize()
        End Sub

        ''' <summary>
        ''' Deserialization constructor. The key read here must match the one written in
        ''' GetObjectData; a missing entry leaves the holder Nothing.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context, "SAPTBL", "Table")
            Try
                xmlSAPTBLCRObject = CType(info.GetValue("xmlSAPTBLCRObject", GetType(xmlSAPTBLCRObjectIcon)), xmlSAPTBLCRObjectIcon)
            Catch ex As Exception
                xmlSAPTBLCRObject = Nothing
            End Try
            Deserialize(info, context)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlSAPTBLCRObject", xmlSAPTBLCRObject)
            Serialize(info, context)
        End Sub

        Private Sub Initialize()
            m_TableName = ""
            m_WHEREClause = ""
            m_PackageSize = 10000
            xmlSAPTBLCRObject = New xmlSAPTBLCRObjectIcon
        End Sub

        ''' <summary>
        ''' Copies every private setting into xmlSAPTBLCRObject before serialization; the base class
        ''' syncs its own members last.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            xmlSAPTBLCRObject.m_ServerWaitTime = m_ServerWaitTime
            xmlSAPTBLCRObject.m_SAPConn = m_SAPConn
            xmlSAPTBLCRObject.m_SelectionParameters = m_SelectionParameters
            xmlSAPTBLCRObject.m_TableName = m_TableName
            xmlSAPTBLCRObject.m_WHEREClause = m_WHEREClause
            xmlSAPTBLCRObject.m_PackageSize = m_PackageSize
            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers after a load. A design saved without the SAP
        ''' holder keeps the defaults; a missing logon or parameter list is made new.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            If xmlSAPTBLCRObject IsNot Nothing Then
                m_ServerWaitTime = xmlSAPTBLCRObject.m_ServerWaitTime
                m_SAPConn = xmlSAPTBLCRObject.m_SAPConn
                m_SelectionParameters = xmlSAPTBLCRObject.m_SelectionParameters
                m_TableName = xmlSAPTBLCRObject.m_TableName
                m_WHEREClause = xmlSAPTBLCRObject.m_WHEREClause
                m_PackageSize = xmlSAPTBLCRObject.m_PackageSize
            Else
                xmlSAPTBLCRObject = New xmlSAPTBLCRObjectIcon
            End If
            MyBase.InitializeSerializedMembers()
        End Sub

        Protected Overrides ReadOnly Property SAPObjectName() As String
            Get
                Return m_TableName
            End Get
        End Property

#Region "Public Properties"
        <XmlIgnore()> _
        <Category("SAP Object")> _
        <Description("Name of the SAP table")> _
        Public Property TableName() As String
            Get
                Return m_TableName
            End Get
            Set(ByVal Value As String)
                m_TableName = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Object")> _
        <Description("Condition that selects the rows read from the table")> _
        Public Property WHEREClause() As String
            Get
                Return m_WHEREClause
            End Get
            Set(ByVal Value As String)
                m_WHEREClause = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SAP Object")> _
        <Description("Rows fetched from SAP per call")> _
        Public Property PackageSize() As Integer
            Get
                Return m_PackageSize
            End Get
            Set(ByVal Value As Integer)
                m_PackageSize = Value
                SetDocChanged(True)
            End Set
        End Property

#End Region

    End Class

End Namespace
