Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports PelreTo.PririRia
Namespace AldaZo
''' <summary>
''' Represents an implementation of a CRObjectIcon for the BATCHIfCRObjectIcon.
''' </summary>		
<Serializable()> Public Class BATCHIfCRObjectIcon
    Inherits CRObjectIcon
    Implements ISerializable

#Region "Delegates"

#End Region

#Region "Members"

    ''' <summary>
    ''' Holds a reference to the SmartConnection to the CRServer application (used for Server Stuff)
    ''' </summary>		
    Private MyConnection As SmartConnection

    ''' <summary>
    ''' Stores the ServerWaitTime in Milliseconds.
    ''' (Passed to the Select Page when selecting a File)
    ''' </summary>		
    Private ServerWaitTime As Integer

    ''' <summary>
    ''' Holds the string that will be returned by the Code property.
    ''' </summary>		
    Private m_Code As String


    ''' <summary>
    ''' Public so XmlSerializer writes it. This is the only path by which the code survives XML
    ''' serialization.
    ''' </summary>
    Public xmlIfLogic As xmlIfLogicCRObject

    ''' <summary>
    ''' Raised when the code window's CodeStore_Click event occurs.
    ''' <seealso cref="CodeWindow.CodeStore_Click">CodeWindow.CodeStore_Click()</seealso>
    ''' </summary>		
    Public Event CodeStoreClick()

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Creates a new instance of the BatchIfCRObjectIcon object linked to the specified Document.
    ''' </summary>		
    ''' <param name="pDoc">The XDocument that contains this object.</param>
    ''' <param name="pContainer"></param>
    ''' <param name="CRObjectType"></param>
    ''' <param name="ptrConn"></param>
    ''' <param name="WaitTime"></param>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)

        MyConnection = ptrConn
        ServerWaitTime = WaitTime

        Initialize()
    End Sub

    ''' <summary>
    ''' Creates a new instance of the BATCHIfCRObjectIcon object not linked to any Document.
    ''' </summary>		
    Public Sub New()
        MyBase.New()
        MyConnection = Nothing
        ServerWaitTime = 0
        Initialize()

    End Sub

    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Runs Initialize first, so handlers are attached and m_Code starts as "" before any
        ' stored values are applied.
        Me.New()

        Try
            ' A missing or unreadable "xmlIfLogic" value leaves the field holding a new empty
            ' holder, like the one Initialize created through Me.New().
            xmlIfLogic = CType(info.GetValue("xmlIfLogic", GetType(xmlIfLogicCRObject)), xmlIfLogicCRObject)
        Catch ex As Exception
           xmlIfLogic = Nothing
        End Try
        If xmlIfLogic Is Nothing Then xmlIfLogic = New xmlIfLogicCRObject()

        ' Base state is read after xmlIfLogic, the same order GetObjectData writes it.
        Deserialize(info, context)
    End Sub

#End Region

#Region "Methods"
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' The key must match the one read in the deserializing constructor. It stores
        ' xmlIfLogic.m_Code, which reflects m_Code only after SyncronizeSerializedMembers has run.
        info.AddValue("xmlIfLogic", xmlIfLogic)

        Serialize(info, context)

    End Sub

    ''' <summary>
    ''' Sets the DocChanged property on the Container document. 
    ''' </summary>		
    ''' <param name="Value">Boolean indicating if the document has been changed or not.</param>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If Not (XDocument Is Nothing) Then XDocument.DocumentChanged = Value
    End Sub

    Public Function BuildConnectString() As String
        Return ""
    End Function


    Private Sub Initialize()
        m_Code = ""
        xmlIfLogic = New xmlIfLogicCRObject()

        ' Every constructor path calls Initialize exactly once, so each instance subscribes to
        ' these events once.
        AddHandler CRObjectF4, AddressOf BatchIfCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf BatchIfCRObjectIcon_Selected

    End Sub

    ''' <summary>
    ''' Method that clones (makes an near identical copy of) itself and returns a new CRObjectIcon.
    ''' The Parent CRObjectIcon is responsible for Adding it to the Document Collection in the DocPage.
    ''' </summary>
    Public Function Clone() As BATCHIfCRObjectIcon
        Try
            Dim xsClone As New XmlSerializer(GetType(BATCHIfCRObjectIcon))
            Dim ms As New System.IO.MemoryStream()

            SyncronizeSerializedMembers()
            xsClone.Serialize(ms, Me)
            ' Rewinds the stream so deserialization reads from the start of what was just written.
            ms.Seek(0, System.IO.SeekOrigin.Begin)
            ' Code and NonVisibleCode are XmlIgnore, so the copy gets its code only through the
            ' public xmlIfLogic field. That is why the sync step above must run before
            ' serializing.
            Clone = CType(xsClone.Deserialize(ms), BATCHIfCRObjectIcon)
            ' The deserialized copy holds its code only in xmlIfLogic until this step copies it
            ' back into m_Code.
            Clone.InitializeSerializedMembers()
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Sub InitCacheProperties()

    End Sub

    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
        Dim retarr As ArrayList = Nothing
        ' Always returns Nothing rather than an empty list.
        Return retarr
    End Function
    Private Sub BatchIfCRObjectIcon_F4()
        ' The grid is placed at a third of the container's right edge and a fifth of its bottom
        ' edge. For example, Left 0 and Width 1000 give 333, and Top 0 and Height 500 give 100. F4
        ' passes True, while plain selection passes False.
        XDocument.ShowProperties(True, Me, Name, CType((Container.Left + Container.Width) / 3, Integer), CType((Container.Top + Container.Height) / 5, Integer))
    End Sub
    Private Sub BatchIfCRObjectIcon_Selected()
        XDocument.ShowProperties(False, Me, Name, CType((Container.Left + Container.Width) / 3, Integer), CType((Container.Top + Container.Height) / 5, Integer))
    End Sub

    Public Sub CodeStore_Click()
        RaiseEvent CodeStoreClick()
    End Sub

    ''' <summary>
    ''' Used to refresh the references to the Connection and WaitTime.
    ''' </summary>		
    ''' <param name="pDoc">XDocument being passed by reference.</param>
    ''' <param name="pContainer">Container to be assigned at the Document level.</param>
    ''' <param name="ptrConn">Connection passed by Reference.</param>
    ''' <param name="WaitTime">New Timeout value for server calls.</param>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
        ' The base overload sets the document, container and images. This overload also refreshes
        ' the connection and wait time that the code editor uses.
        MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        ServerWaitTime = WaitTime
    End Sub

    Public Overrides Sub SyncronizeSerializedMembers()
        ' Copies the code into the serialized holder before the base class syncs its own members.
        xmlIfLogic.m_Code = m_Code
        MyBase.SyncronizeSerializedMembers()
    End Sub

    Public Overrides Sub InitializeSerializedMembers()
        ' Restores the working code from the holder. xmlIfLogic must not be Nothing here.
        m_Code = xmlIfLogic.m_Code

        MyBase.InitializeSerializedMembers()
    End Sub
#End Region

#Region "Events"
    Private Sub BatchIfCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CRObjectDblClick
        ShowCodeEditor()
    End Sub

    Private Sub ShowCodeEditor()
        Dim MyCodeWindow As CRJoin.CRJoiner.CodeWindow = Nothing
        Try
            Dim tempCode As String
            Dim tempName As String
            Dim tempConnection As SmartConnection
            Dim tempWaitTime As Integer
            Dim tempDesign As String

            'Get values in temp variables before creating code window.
            tempCode = m_Code
            tempName = [Alias]
            tempConnection = MyConnection
            tempWaitTime = ServerWaitTime
            tempDesign = XDocument.DesignName

            MyCodeWindow = New CRJoin.CRJoiner.CodeWindow(tempConnection, tempWaitTime, False)
            MyCodeWindow.GlobalVariables = XDocument.GlobalVarCode
            MyCodeWindow.InitializeIntellisenseForVB()
            MyCodeWindow.CodeText = tempCode
            MyCodeWindow.DesignName = tempDesign
            ' The function name is the trimmed alias plus "_IF". For example, " Check1 " gives
            ' "Check1_IF".
            MyCodeWindow.HeaderText = "Public Function " & tempName.Trim & "_IF(ByRef le As CRLogEventFunctions, ByRef CurrentStatus As ReturnStatusTypes) As Boolean"
            MyCodeWindow.FooterText = "End Function"
            MyCodeWindow.HeaderHelp = "Code Window"
            MyCodeWindow.DescriptiveHelp = "Sequence If statement.  Return True or False"

            MyCodeWindow.TreeVisible = False

            Try
                MyCodeWindow.CreateCodeVar("le", "CRLogEventFunctions")
            Catch ex As Exception
                'Do Nothing.  This can occur if the code window already exists as a CodeVar.
            End Try

            AddHandler MyCodeWindow.CodeStoreClick, AddressOf CodeStore_Click
            MyCodeWindow.ConfigureSyntaxEditorForVB()
            MyCodeWindow.ShowDialog()

            ' Edits are kept only when the window reports Status True. Otherwise m_Code is left
            ' unchanged.
            If MyCodeWindow.Status = True Then
                'Set m_Code with data.
                m_Code = MyCodeWindow.CodeText
            End If
        Catch ex As Exception
            ' Any failure while building or showing the editor ends here, and m_Code keeps its
            ' previous value.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        Finally
            If MyCodeWindow IsNot Nothing Then MyCodeWindow.Dispose()
        End Try

    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Overridden to mark the document as changed when the layout is set.
    ''' </summary>		
    <XmlIgnore(), Browsable(False)> _
    Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
        Get
            Return MyBase.ColumnLayout
        End Get
        Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
            MyBase.ColumnLayout = Value
            XDocument.DocumentChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Returns a string value representing the actual content visible on the Server.
    ''' </summary>		
    <System.ComponentModel.Editor(GetType(UITypeCodeEditor), GetType(System.Drawing.Design.UITypeEditor)), Browsable(True), XmlIgnore(), Category("Data Settings"), Description("If logic code.  Must return True or False.")> _
    Public Property Code() As String
        Get
            ' The grid always shows this placeholder text. The real code lives in m_Code and is
            ' edited through UITypeCodeEditor.
            Return "Code..."
        End Get
        'This property is displayed as editable in the property grid so you must provide a setter even though it is never used!
        Set(ByVal Cd As String)

        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Code for the object.
    ''' </summary>
    <Browsable(False), XmlIgnore()> _
    Public Property NonVisibleCode() As String
        Get
            Return m_Code
        End Get
        Set(ByVal value As String)
            m_Code = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the smart connection object associated with this formula files dsn.
    ''' </summary>		
    <Browsable(False), XmlIgnore()> _
    Public ReadOnly Property Connection() As SmartConnection
        Get
            Return MyConnection
        End Get
    End Property

    ''' <summary>
    ''' Gets the WaitTime in Milliseconds.
    ''' (Passed to the Select Page when selecting a File)
    ''' </summary>		
    <Browsable(False), XmlIgnore()> _
    Public ReadOnly Property WaitTime() As Integer
        Get
            Return ServerWaitTime
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Holder for the step's code. Its public field carries the code for XML serialization, and the
''' "m_Code" key carries it for binary serialization.
''' </summary>
<Serializable()> Public Class xmlIfLogicCRObject
    Implements System.Runtime.Serialization.ISerializable

#Region "Members"
    Public m_Code As String

#End Region

#Region "Constructors"

    Public Sub New()
        m_Code = ""

    End Sub

    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            ' A missing key falls back to "", never Nothing.
            m_Code = CType(info.GetValue("m_Code", GetType(String)), String)
        Catch ex As Exception
            m_Code = ""
        End Try

    End Sub

#End Region

#Region "Methods"
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("m_Code", m_Code)
    End Sub

#End Region
End Class
End Namespace
