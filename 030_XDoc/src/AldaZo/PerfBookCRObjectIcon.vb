' Defines a diagram icon for a performance-book data object. It holds a data file path, metadata
' text (names, description, owner), copy and FTP settings, a date format and a load action, and
' edits them through a property grid. Editable state lives in private m_ fields behind XmlIgnore
' properties. SyncronizeSerializedMembers copies those fields into the public
' xmlPerfBookCRObjectIcon holder before saving, and InitializeSerializedMembers copies them back
' after loading, so any serialization must sit between those two calls, as Clone does. Runtime
' links (document, container, connection, wait time) come from the first constructor or
' SetExternalMembers, and ValidateObject reports missing settings as warnings and errors.
Imports XDoc.AldaZo
Imports PelreTo.PririRia
Imports System.Runtime.Serialization
Imports XDoc.AldaZo.AldaZoException
Imports CRFs.CRStructure
Imports CRText
Imports CRText.cTextFileImportor
Imports CRText.cTextFileImportor.ImportDestinationType

Namespace AldaZo

<Serializable()> _
Public Class PerfBookCRObjectIcon
    Inherits CRObjectIcon
    Implements ISerializable

    ''' <summary>
    ''' Has a single member, so ClearThenInsert is both the value set by Initialize and the fallback
    ''' used when deserialization fails.
    ''' </summary>
    Public Enum PERFBOOKActions
        ClearThenInsert
    End Enum


    ''' <summary>
    ''' Marked XmlIgnore and never copied into the holder, so the connection is not persisted. After
    ''' loading or cloning it is Nothing until SetExternalMembers supplies it.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public MyConnection As SmartConnection

    Private m_ServerWaitTime As Integer
    Private m_PerformanceBookName As String
    Private m_DescriptiveName As String
    Private m_Description As String
    Private m_Owner As String
    Private m_DataFilePath As String
    Private m_Filename As String
    Private m_Path As String

    Private m_FTPWizardText As String
    Private m_SimpleFTP As SimpleFTPInfo
    Private m_ViewStatement As String
    Private m_CopyFileTo As String
    Private m_DateTimeFormat As String

    Private m_Action As PERFBOOKActions

    ''' <summary>
    ''' This public field is the only carrier of this class's own settings in XML and binary form,
    ''' because every property below is XmlIgnore and the m_ fields are private.
    ''' </summary>
    Public xmlPerfBookCRObject As xmlPerfBookCRObjectIcon

    ''' <summary>
    ''' Designer-time constructor: the base receives the document, container and type, then the
    ''' connection and wait time are kept before Initialize sets defaults and attaches the event
    ''' handlers.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)

        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime

        Initialize()
    End Sub

    ''' <summary>
    ''' Parameterless form used by XmlSerializer during Clone. Strings start empty and the wait time
    ''' 0, and Initialize still attaches the F4 and selection handlers.
    ''' </summary>
    Public Sub New()
        MyConnection = Nothing
        m_ServerWaitTime = 0

        Initialize()
    End Sub

    ''' <summary>
    ''' Binary-deserialization constructor. It does not call Initialize, so the m_ fields keep their
    ''' type defaults (Nothing strings, 0) and no F4 or selection handlers are attached until
    ''' InitializeSerializedMembers copies values from xmlPerfBookCRObject.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New()

        ' A missing or unreadable key sets the holder to Nothing instead of failing the whole
        ' load.
        Try
            xmlPerfBookCRObject = New xmlPerfBookCRObjectIcon
            xmlPerfBookCRObject = CType(info.GetValue("xmlPerfBookCRObject", GetType(xmlPerfBookCRObjectIcon)), xmlPerfBookCRObjectIcon)
        Catch ex As Exception
            xmlPerfBookCRObject = Nothing
        End Try

        ' Reads the base holder under "xmlCRObjectIconObject". GetObjectData here writes only
        ' xmlPerfBookCRObject itself and leaves the rest to the base Serialize call.
        Try
            xmlCRObjectIconObject = New xmlCRObjectIcon
            xmlCRObjectIconObject = CType(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
        Catch ex As Exception
            xmlCRObjectIconObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The key "xmlPerfBookCRObject" must match the one read in the deserialization constructor.
    ''' Callers should run SyncronizeSerializedMembers first, or stale holder values are written.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("xmlPerfBookCRObject", xmlPerfBookCRObject)
        Me.Serialize(info, context)
    End Sub

    ''' <summary>
    ''' Deep-copies through an in-memory XML round trip. Only public, non-ignored members travel, so
    ''' the copy carries its settings in xmlPerfBookCRObject and its connection comes back as
    ''' Nothing.
    ''' </summary>
    Public Function Clone() As PerfBookCRObjectIcon
        Dim xmlSer As System.Xml.Serialization.XmlSerializer
        Dim MyClone As PerfBookCRObjectIcon
        Dim m As System.IO.MemoryStream

        Try
            xmlSer = New System.Xml.Serialization.XmlSerializer(GetType(PerfBookCRObjectIcon))
            m = New System.IO.MemoryStream()
            ' Without this sync the holder would still hold the values from the last save, and the
            ' clone would lose recent property edits.
            SyncronizeSerializedMembers()
            xmlSer.Serialize(m, Me)
            m.Seek(0, IO.SeekOrigin.Begin)
            MyClone = CType(xmlSer.Deserialize(m), PerfBookCRObjectIcon)
            ' Deserialization only fills the holder field; this call moves the values into the
            ' clone's m_ fields, where the properties read them.
            MyClone.InitializeSerializedMembers()
        Catch ex As Exception
            Throw ex
        End Try

        Return MyClone
    End Function

    Public Sub InitCacheProperties()

    End Sub

    ''' <summary>
    ''' Sets defaults shared by the two non-serialization constructors. Each call adds one F4
    ''' handler and one selection handler, so it must run only once per instance.
    ''' </summary>
    Private Sub Initialize()
        m_SimpleFTP = New SimpleFTPInfo

        m_FTPWizardText = "FTP Wizard..."
        m_ViewStatement = "View..."
        m_PerformanceBookName = ""
        m_DescriptiveName = ""
        m_Description = ""
        m_Owner = ""
        m_DataFilePath = ""
        m_Filename = ""
        m_CopyFileTo = ""
        m_DateTimeFormat = ""
        m_Action = PERFBOOKActions.ClearThenInsert
        m_Path = ""

        xmlPerfBookCRObject = New xmlPerfBookCRObjectIcon

        ' CRObjectF4 opens the properties with True, while selection (below) uses False.
        AddHandler CRObjectF4, AddressOf PerfBookCRObjectIcon_F4

        'Single clicking on the object shows the F4 properties 
        AddHandler CRObjectSelected, AddressOf PerfBookCRObjectIcon_Selected
    End Sub

    ''' <summary>
    ''' Does nothing when no document is attached, for example on an instance built by New() before
    ''' SetExternalMembers, so property setters never fail for that reason.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If XDocument IsNot Nothing Then
            XDocument.DocumentChanged = Value
        End If
    End Sub

    ''' <summary>
    ''' Errors here are swallowed and a missing container is skipped, unlike the F4 and selection
    ''' handlers, which touch Container without a check.
    ''' </summary>
    Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
        Dim Xpos As Integer
        Dim Ypos As Integer

        Try
            If Not Container Is Nothing Then
                ' "/" is floating division and the result is rounded into an Integer. Left 10 and
                ' Width 590 give 600/3 = 200; Top 0 and Height 480 give 480/5 = 96.
                Xpos = (Container.Left + Container.Width) / 3
                Ypos = (Container.Top + Container.Height) / 5
                XDocument.ShowProperties(False, Me, Name, Xpos, Ypos)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the name from the trimmed alias plus a fixed suffix, with no folder. Alias " sales "
    ''' gives "salesFTPFile.ftp"; the batch and output names below follow the same pattern.
    ''' </summary>
    Public Function GetFTPFileName() As String
        Return [Alias].Trim() & "FTPFile.ftp"
    End Function

    Public Function GetBatchFileName() As String
        Return [Alias].Trim() & "BatchFile.bat"
    End Function

    Public Function GetOutputFileName() As String
        Return [Alias].Trim() & "Output.txt"
    End Function

    ''' <summary>
    ''' Reattaches the runtime links that serialization drops. The wait time passed here replaces
    ''' any value restored from the holder.
    ''' </summary>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, _
                                    ByVal WaitTime As Integer, _
                                    ByVal LargeImageList As System.Windows.Forms.ImageList, _
                                    ByVal SmallImageList As System.Windows.Forms.ImageList)
        ' Calls the base four-argument overload first, so the document, container and image lists
        ' are set before the connection and wait time.
        SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
    End Sub

    ''' <summary>
    ''' Copies the twelve editable fields into the holder, then lets the base sync its own part. The
    ''' FTP info object is assigned by reference, so the holder and the icon share one instance
    ''' until the next round trip.
    ''' </summary>
    Public Overloads Overrides Sub SyncronizeSerializedMembers()
        xmlPerfBookCRObject.m_ServerWaitTime = m_ServerWaitTime
        xmlPerfBookCRObject.m_PerformanceBookName = m_PerformanceBookName
        xmlPerfBookCRObject.m_DescriptiveName = m_DescriptiveName
        xmlPerfBookCRObject.m_Description = m_Description
        xmlPerfBookCRObject.m_Owner = m_Owner
        xmlPerfBookCRObject.m_DataFilePath = m_DataFilePath
        xmlPerfBookCRObject.m_Filename = m_Filename
        xmlPerfBookCRObject.m_CopyFileTo = m_CopyFileTo
        xmlPerfBookCRObject.m_SimpleFTP = m_SimpleFTP
        xmlPerfBookCRObject.m_DateTimeFormat = m_DateTimeFormat
        xmlPerfBookCRObject.m_Action = m_Action
        xmlPerfBookCRObject.m_Path = m_Path

        MyBase.SyncronizeSerializedMembers()
    End Sub

    ''' <summary>
    ''' Mirror of SyncronizeSerializedMembers. Call it after any load, because the properties read
    ''' only the m_ fields and never the holder.
    ''' </summary>
    Public Overloads Overrides Sub InitializeSerializedMembers()
        m_ServerWaitTime = xmlPerfBookCRObject.m_ServerWaitTime
        m_PerformanceBookName = xmlPerfBookCRObject.m_PerformanceBookName
        m_DescriptiveName = xmlPerfBookCRObject.m_DescriptiveName
        m_Description = xmlPerfBookCRObject.m_Description
        m_Owner = xmlPerfBookCRObject.m_Owner
        m_DataFilePath = xmlPerfBookCRObject.m_DataFilePath
        m_Filename = xmlPerfBookCRObject.m_Filename
        m_CopyFileTo = xmlPerfBookCRObject.m_CopyFileTo
        m_SimpleFTP = xmlPerfBookCRObject.m_SimpleFTP
        m_DateTimeFormat = xmlPerfBookCRObject.m_DateTimeFormat
        m_Action = xmlPerfBookCRObject.m_Action
        m_Path = xmlPerfBookCRObject.m_Path

        MyBase.InitializeSerializedMembers()
    End Sub

    ''' <summary>
    ''' Collects ValidationWarningClass entries; only the empty-column check is a Warning, and every
    ''' other check is an Error. Returns Nothing rather than an empty list when nothing is found, so
    ''' callers must test for Nothing before using Count.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As System.Collections.ArrayList
        Dim MyArray As New ArrayList
        Dim aField As FileStructure
        Dim AllWriteFlagsOff As Boolean
        Dim MyWarning As ValidationWarningClass

        ' Each entry's ObjectName is formatted as "Name (Alias)", for example "PB1 (sales)".
        If (ColumnLayout Is Nothing) OrElse ColumnLayout.Count = 0 Then
            MyWarning = New ValidationWarningClass
            MyWarning.WarningType = ValidationWarningClass.WarningTypes.Warning
            MyWarning.ObjectName = Name & " (" & [Alias] & ")"
            MyWarning.ObjectType = "PerfBook"
            MyWarning.Comment = "No columns are defined for this object in the ColumnLayout property"
            MyArray.Add(MyWarning)
        End If

        If [Alias].Trim() = "" Then
            MyWarning = New ValidationWarningClass
            MyWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            MyWarning.ObjectName = Name & " (" & [Alias] & ")"
            MyWarning.ObjectType = "PerfBook"
            MyWarning.Comment = "Alias cannot be null"
            MyArray.Add(MyWarning)
        End If

        If m_DataFilePath.Trim() = "" Then
            MyWarning = New ValidationWarningClass
            MyWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            MyWarning.ObjectName = Name & " (" & [Alias] & ")"
            MyWarning.ObjectType = "PerfBook"
            MyWarning.Comment = "DataFilePath cannot be null"
            MyArray.Add(MyWarning)
        End If

        If m_DescriptiveName.Trim() = "" Then
            MyWarning = New ValidationWarningClass
            MyWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            MyWarning.ObjectName = Name & " (" & [Alias] & ")"
            MyWarning.ObjectType = "PerfBook"
            MyWarning.Comment = "DescriptiveName cannot be null, used in the Metadata"
            MyArray.Add(MyWarning)
        End If

        If m_PerformanceBookName.Trim() = "" Then
            MyWarning = New ValidationWarningClass
            MyWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            MyWarning.ObjectName = Name & " (" & [Alias] & ")"
            MyWarning.ObjectType = "PerfBook"
            MyWarning.Comment = "PerformanceBookName cannot be null, used in the Metadata"
            MyArray.Add(MyWarning)
        End If

        If m_Owner.Trim() = "" Then
            MyWarning = New ValidationWarningClass
            MyWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            MyWarning.ObjectName = Name & " (" & [Alias] & ")"
            MyWarning.ObjectType = "PerfBook"
            MyWarning.Comment = "Owner cannot be null"
            MyArray.Add(MyWarning)
        End If

        If Name.Trim() = "" Then
            MyWarning = New ValidationWarningClass
            MyWarning.WarningType = ValidationWarningClass.WarningTypes.Error
            MyWarning.ObjectName = Name & " (" & [Alias] & ")"
            MyWarning.ObjectType = "PerfBook"
            MyWarning.Comment = "Object Name property cannot be null"
            MyArray.Add(MyWarning)
        End If

        ' The write-flag check runs only for output and only when ColumnLayout exists. An empty
        ' layout leaves AllWriteFlagsOff True, so IsOutput with zero columns yields both the
        ' earlier Warning and this Error.
        Try
            If IsOutput Then
                AllWriteFlagsOff = True
                If Not ColumnLayout Is Nothing Then
                    ' One column with ShouldWrite True is enough to clear the flag; the loop does
                    ' not exit early.
                    For Each aField In ColumnLayout
                        If aField.ShouldWrite = True Then
                            AllWriteFlagsOff = False
                        End If
                    Next
                    If AllWriteFlagsOff Then
                        MyWarning = New ValidationWarningClass
                        MyWarning.WarningType = ValidationWarningClass.WarningTypes.Error
                        MyWarning.ObjectName = Name & " (" & [Alias] & ")"
                        MyWarning.ObjectType = "PerfBook"
                        MyWarning.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                        MyArray.Add(MyWarning)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        ' Converting an empty list to Nothing is part of this method's result rule, not an error
        ' path.
        If MyArray.Count = 0 Then
            MyArray = Nothing
        End If

        Return MyArray
    End Function

#Region "Connection Stuff"

    ''' <summary>
    ''' The ByRef arguments are never assigned, so the caller gets back exactly the values it passed
    ''' in, together with True.
    ''' </summary>
    Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
        'There is no connection information for this object.

        Return True
    End Function

    Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
        'There is no connection information for this object.

        Return True
    End Function

#End Region


    ''' <summary>
    ''' Returns the data file path itself as the connect string, or "" when the path is Nothing;
    ''' "D:\out\pb.xml" returns "D:\out\pb.xml".
    ''' </summary>
    Public Function BuildConnectString() As String
        If m_DataFilePath Is Nothing Then
            Return ""
        Else
            Return m_DataFilePath
        End If
    End Function

    ''' <summary>
    ''' Shared by the F4 event and double-click (below), and opens the properties with True. It
    ''' assumes Container and XDocument are set.
    ''' </summary>
    Private Sub PerfBookCRObjectIcon_F4()
        Dim Xpos As Integer
        Dim Ypos As Integer

        Xpos = (Container.Left + Container.Width) / 3
        Ypos = (Container.Top + Container.Height) / 5
        XDocument.ShowProperties(True, Me, Name, Xpos, Ypos)
    End Sub

    ''' <summary>
    ''' Raised on single selection and opens the properties with False, using the same placement
    ''' formula as the F4 handler.
    ''' </summary>
    Private Sub PerfBookCRObjectIcon_Selected()
        Dim Xpos As Integer
        Dim Ypos As Integer

        Xpos = (Container.Left + Container.Width) / 3
        Ypos = (Container.Top + Container.Height) / 5
        XDocument.ShowProperties(False, Me, Name, Xpos, Ypos)
    End Sub

    Private Sub PerfBookCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
        PerfBookCRObjectIcon_F4()
    End Sub

    ''' <summary>
    ''' Keeps everything up to and including the last backslash. For Nothing it returns "\".
    ''' </summary>
    Public Function ExtractPath(ByVal FullJobPathAndName As String) As String
        Dim counter As Integer
        Dim bufStr As String
        Dim LastIndex As Integer
        Dim ReturnPath As String

        If FullJobPathAndName Is Nothing Then
            Return "\"
        End If

        bufStr = FullJobPathAndName
        ' Scans from the end so the first match is the last backslash. "C:\jobs\run.job" stops at
        ' index 7, and Substring(0, 8) gives "C:\jobs\".
        For counter = bufStr.Length - 1 To 0 Step -1
            If bufStr.Chars(counter) = "\" Then
                'This is last backslash
                LastIndex = counter
                Exit For
            End If
        Next

        ReturnPath = bufStr.Substring(0, LastIndex + 1)

        Return ReturnPath
    End Function

    ''' <summary>
    ''' Returns the text after the last backslash, extension kept: "C:\a\b.txt" gives "b.txt". Any
    ''' exception yields "".
    ''' </summary>
    Public Function ExtractFileName(ByVal FullPathAndName As String) As String
        Dim counter As Integer
        Dim bufStr As String
        Dim LastPointIndex As Integer
        Dim LastBackSlashIndex As Integer

        If FullPathAndName Is Nothing Then
            Return ""
        End If
        If FullPathAndName Is "" Then
            Return ""
        End If

        Try
            LastPointIndex = InStr(FullPathAndName, ".")
            bufStr = FullPathAndName
            For counter = bufStr.Length - 1 To 0 Step -1
                If bufStr.Chars(counter) = "\" Then
                    'This is last backslash
                    LastBackSlashIndex = counter
                    Exit For
                End If
            Next

            ' The DataFilePath setter calls this only when the value contains a backslash, so
            ' LastBackSlashIndex is then a real position.
            bufStr = FullPathAndName.Substring(LastBackSlashIndex + 1)
        Catch ex As Exception
            bufStr = ""
        Finally
        End Try

        Return bufStr
    End Function

    ''' <summary>
    ''' Uses the last "." in the whole string (InStrRev, 1-based) and the last backslash. For
    ''' "C:\a\b.txt", LastBackSlashIndex = 4 and LastPointIndex = 7, so the length is 7-1-5 = 1 and
    ''' the result is "b". With no dot the length goes negative, Substring throws and the catch
    ''' returns "".
    ''' </summary>
    Public Function ExtractFileNameNoExt(ByVal FullPathAndName As String) As String
        Dim counter As Integer
        Dim bufStr As String
        Dim LastPointIndex As Integer
        Dim LastBackSlashIndex As Integer

        If FullPathAndName Is Nothing Then
            Return ""
        End If
        If FullPathAndName Is "" Then
            Return ""
        End If

        Try
            LastPointIndex = InStrRev(FullPathAndName, ".")
            bufStr = FullPathAndName
            For counter = bufStr.Length - 1 To 0 Step -1
                If bufStr.Chars(counter) = "\" Then
                    'This is last backslash
                    LastBackSlashIndex = counter
                    Exit For
                End If
            Next

            bufStr = FullPathAndName.Substring(LastBackSlashIndex + 1, LastPointIndex - 1 - (LastBackSlashIndex + 1))

        Catch ex As Exception
            bufStr = ""
        Finally
        End Try

        Return bufStr
    End Function

#Region "*** Properties ***"

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Connection() As SmartConnection
        Get
            Return MyConnection
        End Get
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    Public Property WaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.RefreshProperties(ComponentModel.RefreshProperties.Repaint)> _
    <System.ComponentModel.Description("Performance Book name. Used for the Metadata")> _
    <System.ComponentModel.NotifyParentProperty(True)> _
    <System.ComponentModel.Category("Data Settings")> _
    Public Property PerformanceBookName() As String
        Get
            Return m_PerformanceBookName
        End Get
        Set(ByVal Value As String)
            m_PerformanceBookName = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.RefreshProperties(ComponentModel.RefreshProperties.Repaint)> _
    <System.ComponentModel.Description("Descriptive name of the object. Used for the Metadata")> _
    <System.ComponentModel.NotifyParentProperty(True)> _
    <System.ComponentModel.Category("Data Settings")> _
    Public Property DescriptiveName() As String
        Get
            Return m_DescriptiveName
        End Get
        Set(ByVal Value As String)
            m_DescriptiveName = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.RefreshProperties(ComponentModel.RefreshProperties.Repaint)> _
    <System.ComponentModel.Description("Description of the output data. Used for the Metadata")> _
    <System.ComponentModel.NotifyParentProperty(True)> _
    <System.ComponentModel.Category("Data Settings")> _
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.RefreshProperties(ComponentModel.RefreshProperties.Repaint)> _
    <System.ComponentModel.Description("Owners name.  Enter any name or descriptive text. Used in the Metadata")> _
    <System.ComponentModel.NotifyParentProperty(True)> _
    <System.ComponentModel.Category("Data Settings")> _
    Public Property Owner() As String
        Get
            Return m_Owner
        End Get
        Set(ByVal Value As String)
            m_Owner = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Setting this property also derives Filename and PathOnly, so both should be changed through
    ''' it and not separately. A later direct set of either one is overwritten the next time
    ''' DataFilePath is assigned.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.RefreshProperties(ComponentModel.RefreshProperties.Repaint)> _
    <System.ComponentModel.Description("Path and filename of the output data file (.xml extension)")> _
    <System.ComponentModel.NotifyParentProperty(True)> _
    <System.ComponentModel.Category("Data Settings")> _
    <System.ComponentModel.Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property DataFilePath() As String
        Get
            Return m_DataFilePath
        End Get
        Set(ByVal Value As String)
            m_DataFilePath = Value
            Try
                ' "D:\out\pb.xml" sets Filename "pb.xml" and PathOnly "D:\out\". A value without a
                ' backslash, such as "pb.xml", becomes the whole file name with an empty path.
                If InStr(Value, "\") > 0 Then
                    m_Filename = ExtractFileName(Value)
                    m_Path = ExtractPath(Value)
                Else
                    m_Filename = Value
                    m_Path = ""
                End If
            Catch ex As Exception
                ' An extraction error is shown to the user and not rethrown. The new DataFilePath
                ' is already stored and the document is still flagged as changed.
                MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
            Finally
                SetDocChanged(True)
            End Try

            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    Public Property Filename() As String
        Get
            Return m_Filename
        End Get
        Set(ByVal Value As String)
            m_Filename = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    Public Property PathOnly() As String
        Get
            Return m_Path
        End Get
        Set(ByVal Value As String)
            m_Path = Value
            SetDocChanged(True)
        End Set
    End Property


    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.RefreshProperties(ComponentModel.RefreshProperties.Repaint)> _
    <System.ComponentModel.Description("Path to copy the data file to after it has been built. (optional)  Used when the data integration server is on a different machine than the Performance Books server")> _
    <System.ComponentModel.NotifyParentProperty(True)> _
    <System.ComponentModel.Category("Data Settings")> _
    Public Property CopyFileTo() As String
        Get
            Return m_CopyFileTo
        End Get
        Set(ByVal Value As String)
            m_CopyFileTo = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' The grid shows the fixed label "FTP Wizard..." from Initialize. The assigned value is
    ''' discarded and the setter only marks the document as changed; the settings themselves are
    ''' held in FTPObject.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
     <System.ComponentModel.Description("Information necessary to FTP the data file to the Performance Books Server after the file is finished building. (optional)  Used when the data integration server is on a different machine than the Performance Books server")> _
     <System.ComponentModel.Category("Data Settings")> _
     <System.ComponentModel.Editor(GetType(UITypePerfBookFTPWizard), GetType(System.Drawing.Design.UITypeEditor))> _
     Public Property FTPWizard() As String
        Get
            Return m_FTPWizardText
        End Get
        Set(ByVal Value As String)
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    Public Property FTPObject() As SimpleFTPInfo
        Get
            ' Creates the FTP info lazily, so callers always get a non-Nothing object even after a
            ' load that restored Nothing.
            If m_SimpleFTP Is Nothing Then
                m_SimpleFTP = New SimpleFTPInfo
            End If
            Return m_SimpleFTP
        End Get
        Set(ByVal Value As SimpleFTPInfo)
            m_SimpleFTP = Value
            SetDocChanged(True)
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Category("Data Settings")> _
    <System.ComponentModel.Description("Default date format for incoming DateTime type columns")> _
    <System.ComponentModel.Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor))> _
     Public Property DateTimeFormat() As String
        Get
            Return m_DateTimeFormat
        End Get
        Set(ByVal Value As String)
            m_DateTimeFormat = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid and XmlIgnore like the rest; its value persists only through the
    ''' holder's m_Action field.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    <System.ComponentModel.Browsable(False)> _
    Public Property Action() As PERFBOOKActions
        Get
            Return m_Action
        End Get
        Set(ByVal Value As PERFBOOKActions)
            m_Action = Value
            SetDocChanged(True)
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Plain holder for the icon's settings as public fields, so XmlSerializer can write them. Its
''' ISerializable constructor reads each key separately, so a stream missing any key still loads
''' with that field's default.
''' </summary>
<Serializable()> _
Public Class xmlPerfBookCRObjectIcon
    Implements ISerializable

    Public m_ServerWaitTime As Integer
    Public m_SimpleFTP As SimpleFTPInfo
    Public m_PerformanceBookName As String
    Public m_DescriptiveName As String
    Public m_Description As String
    Public m_Owner As String
    Public m_DataFilePath As String
    Public m_Filename As String
    Public m_CopyFileTo As String
    Public m_DateTimeFormat As String
    Public m_buf As String

    Public m_Action As PerfBookCRObjectIcon.PERFBOOKActions
    Public m_Path As String

    ''' <summary>
    ''' Leaves every field at its type default; XmlSerializer needs this parameterless form, and the
    ''' icon's sync then fills the fields.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            m_ServerWaitTime = CType(info.GetValue("m_ServerWaitTime", GetType(Integer)), Integer)
        Catch ex As Exception
            ' The fallback wait time here is 30, while a newly constructed icon starts at 0.
            m_ServerWaitTime = 30
        End Try

        Try
            m_SimpleFTP = CType(info.GetValue("m_SimpleFTP", GetType(SimpleFTPInfo)), SimpleFTPInfo)
        Catch ex As Exception
            ' A fresh FTP info object replaces an unreadable one, so the icon never restores
            ' Nothing from this path.
            m_SimpleFTP = New SimpleFTPInfo
        End Try

        Try
            m_PerformanceBookName = CType(info.GetValue("m_PerformanceBookName", GetType(String)), String)
        Catch ex As Exception
            m_PerformanceBookName = ""
        End Try

        Try
            m_DescriptiveName = CType(info.GetValue("m_DescriptiveName", GetType(String)), String)
        Catch ex As Exception
            m_DescriptiveName = ""
        End Try

        Try
            m_Description = CType(info.GetValue("m_Description", GetType(String)), String)
        Catch ex As Exception
            m_Description = ""
        End Try

        Try
            m_Owner = CType(info.GetValue("m_Owner", GetType(String)), String)
        Catch ex As Exception
            m_Owner = ""
        End Try

        Try
            m_DataFilePath = CType(info.GetValue("m_DataFilePath", GetType(String)), String)
        Catch ex As Exception
            m_DataFilePath = ""
        End Try

        Try
            m_Filename = CType(info.GetValue("m_Filename", GetType(String)), String)
        Catch ex As Exception
            m_Filename = ""
        End Try

        Try
            m_CopyFileTo = CType(info.GetValue("m_CopyFileTo", GetType(String)), String)
        Catch ex As Exception
            m_CopyFileTo = ""
        End Try

        Try
            m_DateTimeFormat = CType(info.GetValue("m_DateTimeFormat", GetType(String)), String)
        Catch ex As Exception
            m_DateTimeFormat = ""
        End Try

        Try
            ' The action is written as an Integer and read back as one. If the read fails, the catch
            ' sets ClearThenInsert, which is the only value the enum has.
            m_Action = CType(info.GetValue("m_Action", GetType(Integer)), PerfBookCRObjectIcon.PERFBOOKActions)
        Catch ex As Exception
            m_Action = PerfBookCRObjectIcon.PERFBOOKActions.ClearThenInsert
        End Try

        Try
            m_Path = CType(info.GetValue("m_Path", GetType(String)), String)
        Catch ex As Exception
            m_Path = ""
        End Try
    End Sub


    ''' <summary>
    ''' Each key name must match the one read in the constructor above. Values are looked up by
    ''' name, so the order of AddValue calls does not matter.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
        info.AddValue("m_SimpleFTP", m_SimpleFTP)
        info.AddValue("m_DescriptiveName", m_DescriptiveName)
        info.AddValue("m_PerformanceBookName", m_PerformanceBookName)
        info.AddValue("m_Description", m_Description)
        info.AddValue("m_Owner", m_Owner)
        info.AddValue("m_DataFilePath", m_DataFilePath)
        info.AddValue("m_Filename", m_Filename)
        info.AddValue("m_CopyFileTo", m_CopyFileTo)
        info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
        info.AddValue("m_Action", CInt(m_Action))
        info.AddValue("m_Path", m_Path)
    End Sub
End Class

End Namespace
