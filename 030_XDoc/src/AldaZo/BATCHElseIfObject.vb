' Represents an Else If step on a design surface, holding user-written Visual Basic code that must
' return True or False. The code lives in m_Code and is edited in a modal code window opened by
' double-click, while F4 and selection open the document's property window instead. For storage,
' SyncronizeSerializedMembers copies m_Code into the xmlElseIfLogic carrier and
' InitializeSerializedMembers copies it back, and both Clone and the ISerializable path depend on
' that step. The connection and wait time are passed in at construction or through
' SetExternalMembers and are never written out.
#Region " Imports "

Imports CRJoin.CRJoiner
Imports PelreTo.PririRia
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

#End Region

Namespace AldaZo

    ''' <summary>
    ''' Every constructor ends in Initialize, so the F4 and selection handlers are attached however
    ''' the object is created, including through the serialization constructor.
    ''' </summary>
    <Serializable()> _
    Public Class BATCHElseIfCRObjectIcon

        Inherits CRObjectIcon
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' GetObjectData does not write these two fields, and XmlSerializer skips private fields,
        ''' so after Clone or deserialization they are Nothing and 0 until SetExternalMembers
        ''' supplies them.
        ''' </summary>
        Private MyConnection As SmartConnection ' PelreTo
        Private ServerWaitTime As Integer
        ''' <summary>
        ''' Working copy of the Else If code, stored only through xmlElseIfLogic, which the two
        ''' serialized-member methods keep in step with it.
        ''' </summary>
        Private m_Code As String
        Public xmlElseIfLogic As xmlElseIfLogicCRObject
        Public Event CodeStoreClick()

        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, _
                        ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
            Initialize()
        End Sub

        Public Sub New()
            MyBase.New()
            MyConnection = Nothing
            ServerWaitTime = 0
            Initialize()
        End Sub

        ''' <summary>
        ''' m_Code is not restored here and stays empty until InitializeSerializedMembers copies it
        ''' out of xmlElseIfLogic.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Call the default constructor to ensure all our member fields get initialized
            ' this ensures a complete new copy of the object (deep copy)
            Me.New()
            ' Retrieve the new property
            Try
                xmlElseIfLogic = CType(info.GetValue("xmlElseIfLogic", GetType(xmlElseIfLogicCRObject)), xmlElseIfLogicCRObject)
            Catch objException As Exception
                ' A missing or unreadable entry gives the same default as Me.New().
                xmlElseIfLogic = New xmlElseIfLogicCRObject
            End Try
            Deserialize(info, context)
        End Sub

        ''' <summary>
        ''' Writes xmlElseIfLogic as it stands, so SyncronizeSerializedMembers must run first for
        ''' the current m_Code to be included.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlElseIfLogic", xmlElseIfLogic)
            Serialize(info, context)
        End Sub

        Private Sub SetDocChanged(ByVal Value As Boolean)
            If (Not XDocument Is Nothing) Then
                XDocument.DocumentChanged = Value
            End If
        End Sub

        Public Function BuildConnectString() As String
            Return ""
        End Function

        Private Sub Initialize()
            m_Code = ""
            xmlElseIfLogic = New xmlElseIfLogicCRObject
            AddHandler CRObjectF4, AddressOf BatchElseIfCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf BatchElseIfCRObjectIcon_Selected
        End Sub

        ''' <summary>
        ''' Deep copy by an XmlSerializer round trip through memory. m_Code is pushed into
        ''' xmlElseIfLogic first because the public field is what the serializer writes, and the
        ''' copy pulls it back out afterwards. The connection and wait time are not carried over.
        ''' </summary>
        Public Function Clone() As BATCHElseIfCRObjectIcon
            Try
                Dim pXS As New XmlSerializer(GetType(BATCHElseIfCRObjectIcon))

                Dim MemoryWriter As New MemoryStream

                SyncronizeSerializedMembers()

                pXS.Serialize(MemoryWriter, Me)

                ' Rewind so Deserialize reads from the start of what was just written.
                MemoryWriter.Seek(0, SeekOrigin.Begin)

                Clone = CType(pXS.Deserialize(MemoryWriter), BATCHElseIfCRObjectIcon)

                Clone.InitializeSerializedMembers()

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Sub InitCacheProperties()

        End Sub

        ''' <summary>
        ''' Returns Nothing rather than an empty list, so callers must test for Nothing.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim Errors As ArrayList = Nothing
            Return Errors
        End Function

        ''' <summary>
        ''' Places the property window from the container bounds. For example, Left 100, Width 200,
        ''' Top 50 and Height 250 give x = 300 / 3 = 100 and y = 300 / 5 = 60. F4 passes True as the
        ''' first argument and selection passes False.
        ''' </summary>
        Private Sub BatchElseIfCRObjectIcon_F4()
            XDocument.ShowProperties(True, Me, Name, CInt((Container.Left + Container.Width) / 3), _
                                     CInt((Container.Top + Container.Height) / 5))
        End Sub

        Private Sub BatchElseIfCRObjectIcon_Selected()
            XDocument.ShowProperties(False, Me, Name, CInt((Container.Left + Container.Width) / 3), _
                                     CInt((Container.Top + Container.Height) / 5))
        End Sub

        Public Sub CodeStore_Click()
            RaiseEvent CodeStoreClick()
        End Sub

        ''' <summary>
        ''' Restores the references that serialization does not carry; the base overload takes the
        ''' document, container and image lists.
        ''' </summary>
        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, _
                                                ByVal pContainer As System.Windows.Forms.UserControl, _
                                                ByRef ptrConn As SmartConnection, _
                                                ByVal WaitTime As Integer, _
                                                ByVal LargeImageList As System.Windows.Forms.ImageList, _
                                                ByVal SmallImageList As System.Windows.Forms.ImageList)
            SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
        End Sub

        Public Overrides Sub SyncronizeSerializedMembers()
            xmlElseIfLogic.m_Code = m_Code
            MyBase.SyncronizeSerializedMembers()
        End Sub

        Public Overrides Sub InitializeSerializedMembers()
            m_Code = xmlElseIfLogic.m_Code
            MyBase.InitializeSerializedMembers()
        End Sub

        Private Sub BatchElseIfCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
            ShowCodeEditor()
        End Sub

        ''' <summary>
        ''' Edits m_Code in a modal code window built from this object's connection and wait time
        ''' and the document's global variable code. The edited text is kept only when the window
        ''' reports Status True; otherwise the old code stays.
        ''' </summary>
        Private Sub ShowCodeEditor()
            Try
                Dim CodeText As String = m_Code
                Dim AliasText As String = [Alias]
                Dim ptrConn As SmartConnection = MyConnection
                Dim WaitTime As Integer = ServerWaitTime
                Dim DesignName As String = XDocument.DesignName
                Dim pWin As New CodeWindow(ptrConn, WaitTime, False)
                pWin.GlobalVariables = XDocument.GlobalVarCode
                ' load vb intellisense
                pWin.InitializeIntellisenseForVB()
                pWin.CodeText = CodeText
                pWin.DesignName = DesignName
                ' set the header and footer text
                pWin.HeaderText = "Public Function " & AliasText.Trim & "_ELSEIF(ByRef le As CRLogEventFunctions, ByRef CurrentStatus As ReturnStatusTypes) As Boolean"
                pWin.FooterText = "End Function"
                pWin.HeaderHelp = "Code Window"
                pWin.DescriptiveHelp = "Sequence Else If statement.  Return True or False"
                pWin.TreeVisible = False
                ' A failure to declare the le variable is ignored so the editor still opens.
                Try
                    pWin.CreateCodeVar("le", "CRLogEventFunctions")
                Catch ex As Exception
                End Try
                AddHandler pWin.CodeStoreClick, AddressOf CodeStore_Click
                pWin.ConfigureSyntaxEditorForVB()
                pWin.ShowDialog()
                If pWin.Status = True Then
                    m_Code = pWin.CodeText
                End If
                ' Detached before Dispose so the window's CodeStoreClick no longer forwards to
                ' this object.
                RemoveHandler pWin.CodeStoreClick, AddressOf CodeStore_Click
                pWin.Dispose()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            End Try

        End Sub

#Region " Public Properties "

        <BrowsableAttribute(False), XmlIgnore()> Public Overrides Property ColumnLayout() As CRFs.CRStructure.CRFileStructure
            Get
                Return MyBase.ColumnLayout
            End Get
            Set(ByVal Value As CRFs.CRStructure.CRFileStructure)
                ' Marks the document changed, so XDocument must be set before this setter is used.
                MyBase.ColumnLayout = Value
                XDocument.DocumentChanged = True
            End Set
        End Property

        ''' <summary>
        ''' The grid always shows the fixed text Code... and any assignment is discarded. The
        ''' attached editor type is what the grid uses for this row, and the real text is read and
        ''' written through NonVisibleCode.
        ''' </summary>
        <System.ComponentModel.Editor(GetType(UITypeCodeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
         BrowsableAttribute(True), CategoryAttribute("Data Settings"), XmlIgnore(), _
         DescriptionAttribute("Else If logic code.  Must return True or False.")> _
        Public Property Code() As String
            Get
                Return "Code..."
            End Get
            Set(ByVal Value As String)
            End Set
        End Property

        ''' <summary>
        ''' Direct access to m_Code, hidden from the grid and from XML output.
        ''' </summary>
        <BrowsableAttribute(False), XmlIgnore()> Public Property NonVisibleCode() As String
            Get
                Return m_Code
            End Get
            Set(ByVal Value As String)
                m_Code = Value
            End Set
        End Property

        <BrowsableAttribute(False), XmlIgnore()> Public ReadOnly Property Connection() As SmartConnection ' PelreTo
            Get
                Return (MyConnection)
            End Get
        End Property

        <BrowsableAttribute(False), XmlIgnore()> Public ReadOnly Property WaitTime() As Integer
            Get
                Return (ServerWaitTime)
            End Get
        End Property

#End Region

    End Class

    ''' <summary>
    ''' Carrier for the code text that both serializers write. A missing or unreadable m_Code entry
    ''' yields an empty string, the same as the default constructor.
    ''' </summary>
    <Serializable()> _
    Public Class xmlElseIfLogicCRObject
        Implements System.Runtime.Serialization.ISerializable

        Public m_Code As String

        Public Sub New()
            m_Code = ""
        End Sub

        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                m_Code = CType(info.GetValue("m_Code", GetType(String)), String)
            Catch ex As Exception
                m_Code = ""
            End Try
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("m_Code", m_Code)
        End Sub

    End Class

End Namespace
