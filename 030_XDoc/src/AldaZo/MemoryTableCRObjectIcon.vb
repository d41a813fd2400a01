' Represents a memory-table object on a document's design surface. It holds the data-source
' settings a job uses to load a keyed table into memory: connection type, server, user, password,
' catalog, extra parameters, table or custom SQL, key case mode and date format. These settings
' live in private fields exposed through paired properties. The hidden ones only store a value;
' the property-grid ones also rebuild the connect string and mark the document changed.
' Persistence runs through the xmlMemoryTable field: SyncronizeSerializedMembers copies the fields
' into it before saving or cloning, and InitializeSerializedMembers copies them back afterwards.
' Handlers attached at construction show the property grid on F4 and selection, and double-click
' can open the table wizard.
#Region "Imports"
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports DevExpress
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraVerticalGrid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.Data
Imports DralaVio.DralaVio
Imports LanraTor.LanraTor
Imports BradaVex.CRAppObjects
Imports CRFs.CRStructure
Imports CRHash.CRHashTables
Imports CRFusion.CRFusionObjects
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
#End Region

Namespace AldaZo
#Region "MemoryTableCRObjectIcon class"
    ''' <summary>
    ''' Supports both binary serialization, through ISerializable, and XML serialization, through
    ''' Clone. Most of its own properties carry XmlIgnore, so their values only survive XML round
    ''' trips by way of the xmlMemoryTable field.
    ''' </summary>
    <System.Serializable()> _
    Public Class MemoryTableCRObjectIcon : Inherits CRObjectIcon : Implements ISerializable
        ''' <summary>
        ''' Runtime-only connection handle. It is excluded from XML and never written by
        ''' GetObjectData, so after deserialization or cloning it is Nothing until
        ''' SetExternalMembers supplies it again.
        ''' </summary>
        <XmlIgnore()> _
        Public MyConnection As PelreTo.PririRia.SmartConnection
#Region "Private Members"
        Private m_ServerWaitTime As Integer
        ''' <summary>
        ''' Number of records to read, exposed as ReadNumRecords. Initialize sets it to 0.
        ''' </summary>
        Private m_ReadAmount As Long
        ''' <summary>
        ''' Key lookup case mode, exposed as KeyCaseType. Initialize does not set it, so it keeps
        ''' the enum's default until changed or restored from xmlMemoryTable.
        ''' </summary>
        Private m_CaseType As CRHashTable.HashTypes
        Private m_DateTimeFormat As String
        ''' <summary>
        ''' Cached result of the last BuildConnectString call, or a value set directly through
        ''' ConnectString. It is not recomputed when the hidden setters change a part.
        ''' </summary>
        Private m_ConnectString As String
        Private m_ConnectionType As String
        Private m_SourceType As String
        ''' <summary>
        ''' Holds the ODBC data source name for ODBC connections. BuildOLEDBConnectString instead
        ''' uses it as the OLE DB provider name.
        ''' </summary>
        Private m_DSN As String
        Private m_Server As String
        Private m_User As String
        Private m_Pwd As String
        Private m_Catalog As String
        Private m_OtherParams As String
        Private m_Filter As String
        Private m_SQLStatement As String
        Private m_SelectedTable As String
        ''' <summary>
        ''' Single-line form of the query, derived by the CustomSQL or TableName setters. It can
        ''' also be set directly through QueryForCompiler.
        ''' </summary>
        Private m_QueryForCompiler As String
        ''' <summary>
        ''' Persisted mirror of all the private settings. It must be non-Nothing whenever
        ''' SyncronizeSerializedMembers or InitializeSerializedMembers runs, or they throw
        ''' NullReferenceException.
        ''' </summary>
        Public xmlMemoryTable As xmlMemoryTableCRObject
#End Region

#Region "Constructors"
        ''' <summary>
        ''' Design-time constructor. The connection and wait time are stored before Initialize runs;
        ''' Initialize resets every string setting to empty and creates a fresh xmlMemoryTable.
        ''' </summary>
        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
            Initialize()
        End Sub
        ''' <summary>
        ''' Parameterless constructor, required by XmlSerializer, which Clone uses to build the
        ''' copy. The copy starts with no connection and a zero wait time until
        ''' InitializeSerializedMembers restores the saved values.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            MyConnection = Nothing
            ServerWaitTime = 0
            Initialize()
        End Sub
        ''' <summary>
        ''' Deserialization path. A missing or unreadable xmlMemoryTable entry leaves the field
        ''' Nothing instead of failing, so later code that reads it has to allow for that.
        ''' Initialize is not called on this path, so the F4 and Selected handlers are attached
        ''' here directly and MyConnection stays Nothing.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                xmlMemoryTable = info.GetValue("xmlMemoryTable", GetType(xmlMemoryTableCRObject))
            Catch ex As Exception
                xmlMemoryTable = Nothing
            End Try
            ' The base class restores its own members from the same SerializationInfo, matching
            ' the order used by GetObjectData.
            Deserialize(info, context)
            AddHandler CRObjectF4, AddressOf MemoryTableCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf MemoryTableCRObjectIcon_Selected
        End Sub
        ''' <summary>
        ''' Writes xmlMemoryTable as it currently stands. The private fields reach it only through
        ''' SyncronizeSerializedMembers, so that must run first for unsaved edits to be stored.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.AddValue("xmlMemoryTable", xmlMemoryTable)
            Serialize(info, context)
        End Sub

        ''' <summary>
        ''' Reattaches the runtime pieces that serialization drops: document, container, image
        ''' lists, connection and wait time. The base overload handles the first four.
        ''' </summary>
        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
            SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            ServerWaitTime = WaitTime
        End Sub
#End Region

        ''' <summary>
        ''' Copies every private setting into xmlMemoryTable, then lets the base class do the same
        ''' for its members. A new persisted field needs a line here and a matching line in
        ''' InitializeSerializedMembers.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            xmlMemoryTable.m_ConnectString = m_ConnectString
            xmlMemoryTable.m_ServerWaitTime = m_ServerWaitTime
            xmlMemoryTable.m_ReadAmount = m_ReadAmount
            xmlMemoryTable.m_CaseType = m_CaseType
            xmlMemoryTable.m_DateTimeFormat = m_DateTimeFormat
            xmlMemoryTable.m_ConnectionType = m_ConnectionType
            xmlMemoryTable.m_SourceType = m_SourceType
            xmlMemoryTable.m_DSN = m_DSN
            xmlMemoryTable.m_Server = m_Server
            xmlMemoryTable.m_User = m_User
            xmlMemoryTable.m_Pwd = m_Pwd
            xmlMemoryTable.m_Catalog = m_Catalog
            xmlMemoryTable.m_OtherParams = m_OtherParams
            xmlMemoryTable.m_Filter = m_Filter
            xmlMemoryTable.m_SQLStatement = m_SQLStatement
            xmlMemoryTable.m_SelectedTable = m_SelectedTable
            xmlMemoryTable.m_QueryForCompiler = m_QueryForCompiler
            MyBase.SyncronizeSerializedMembers()
        End Sub
        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers. It restores the private fields from
        ''' xmlMemoryTable after XML deserialization, so the XmlIgnore properties show the saved
        ''' values.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            m_ConnectString = xmlMemoryTable.m_ConnectString
            m_ServerWaitTime = xmlMemoryTable.m_ServerWaitTime
            m_ReadAmount = xmlMemoryTable.m_ReadAmount
            m_CaseType = xmlMemoryTable.m_CaseType
            m_DateTimeFormat = xmlMemoryTable.m_DateTimeFormat
            m_ConnectionType = xmlMemoryTable.m_ConnectionType
            m_SourceType = xmlMemoryTable.m_SourceType
            m_DSN = xmlMemoryTable.m_DSN
            m_Server = xmlMemoryTable.m_Server
            m_User = xmlMemoryTable.m_User
            m_Pwd = xmlMemoryTable.m_Pwd
            m_Catalog = xmlMemoryTable.m_Catalog
            m_OtherParams = xmlMemoryTable.m_OtherParams
            m_Filter = xmlMemoryTable.m_Filter
            m_SQLStatement = xmlMemoryTable.m_SQLStatement
            m_SelectedTable = xmlMemoryTable.m_SelectedTable
            m_QueryForCompiler = xmlMemoryTable.m_QueryForCompiler
            MyBase.InitializeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Makes a deep copy by writing this object to XML in memory and reading it back. The copy
        ''' gets its own xmlMemoryTable and fields, while MyConnection is not carried over.
        ''' </summary>
        Public Function Clone() As MemoryTableCRObjectIcon
            Dim Ser As XmlSerializer
            Dim ms As MemoryStream
            Dim NewMT As MemoryTableCRObjectIcon
            Try
                Ser = New XmlSerializer(GetType(MemoryTableCRObjectIcon))
                ms = New MemoryStream()
                ' Sync first, because the XmlIgnore properties are skipped by the serializer.
                ' Without this the copy would carry stale values from xmlMemoryTable.
                SyncronizeSerializedMembers()
                Ser.Serialize(ms, Me)
                ' Rewinds the stream to its start so Deserialize reads the XML just written.
                ms.Seek(0, SeekOrigin.Begin)
                NewMT = Ser.Deserialize(ms)
                ' Moves the values from the deserialized xmlMemoryTable back into the copy's
                ' private fields.
                NewMT.InitializeSerializedMembers()
            Catch ex As Exception
                ' Rethrows to the caller; no copy is returned on failure.
                Throw ex
            End Try
            Return NewMT
        End Function


#Region "Setup Properties"
        Public Sub InitCacheProperties()
        End Sub
#End Region

#Region "Constructor/Initialization/Validation Methods"
        ''' <summary>
        ''' Shared setup for the two normal constructors. It sets the string settings to empty so
        ''' the connect string builders and setters do not meet Nothing, and subscribes the F4 and
        ''' selection handlers.
        ''' </summary>
        Private Sub Initialize()
            m_ReadAmount = 0
            m_DateTimeFormat = ""
            m_ConnectString = ""
            m_ConnectionType = ""
            m_SourceType = ""
            m_DSN = ""
            m_Server = ""
            m_User = ""
            m_Pwd = ""
            m_Catalog = ""
            m_OtherParams = ""
            m_Filter = ""
            m_SQLStatement = ""
            m_SelectedTable = ""
            m_QueryForCompiler = ""

            xmlMemoryTable = New xmlMemoryTableCRObject()
            AddHandler CRObjectF4, AddressOf MemoryTableCRObjectIcon_F4
            AddHandler CRObjectSelected, AddressOf MemoryTableCRObjectIcon_Selected
        End Sub


        ''' <summary>
        ''' Collects validation items for this object. It returns Nothing rather than an empty list
        ''' when nothing is wrong, so callers must check for Nothing before using the result.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            Dim retArr As ArrayList
            Dim i As CRFs.CRStructure.FileStructure
            Dim bKeySet As Boolean
            Dim VItem As ValidationWarningClass

            retArr = New ArrayList()
            Try
                ' Or does not short-circuit, so a Nothing ColumnLayout makes Count throw. The
                ' catch block below then adds the same warning, so Nothing and empty both give one
                ' warning.
                If ColumnLayout Is Nothing Or ColumnLayout.Count = 0 Then
                    'There are no columns defined for this object
                    VItem = New ValidationWarningClass()
                    VItem.WarningType = ValidationWarningClass.WarningTypes.Warning
                    VItem.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    VItem.ObjectType = "MemoryTable"
                    VItem.Comment = "No columns are defined for this object in the ColumnLayout property"
                    retArr.Add(VItem)
                End If
            Catch ex As Exception
                VItem = New ValidationWarningClass()
                VItem.WarningType = ValidationWarningClass.WarningTypes.Warning
                VItem.ObjectName = Me.Name & " (" & Me.Alias & ")"
                VItem.ObjectType = "MemoryTable"
                VItem.Comment = "No columns are defined for this object in the ColumnLayout property"
                retArr.Add(VItem)
            End Try

            ' Alias and Name problems are errors, while missing columns are only a warning.
            If [Alias].Trim() = "" Then
                ' If the Alias is null then the document will not compile.
                VItem = New ValidationWarningClass()
                VItem.WarningType = ValidationWarningClass.WarningTypes.Error
                VItem.ObjectName = Me.Name & " (" & Me.Alias & ")"
                VItem.ObjectType = "MemoryTable"
                VItem.Comment = "Alias cannot be null"
                retArr.Add(VItem)
            End If

            If Name.Trim() = "" Then
                'The Object Names property cannot be null
                VItem = New ValidationWarningClass()
                VItem.WarningType = ValidationWarningClass.WarningTypes.Error
                VItem.ObjectName = Me.Name & " (" & Me.Alias & ")"
                VItem.ObjectType = "MemoryTable"
                VItem.Comment = "Object Name property cannot be null"
                retArr.Add(VItem)
            End If

            Try
                ' There has to be a key in the list for this object to compile
                ' If this is not true an error item is added
                bKeySet = False
                ' An empty or Nothing ColumnLayout finds no key and gets the missing-key error.
                If ColumnLayout IsNot Nothing Then
                    ' Stops at the first column marked as key. One key column is enough to pass.
                    For Each i In ColumnLayout
                        If i.IsKey Then
                            bKeySet = True
                            Exit For
                        End If
                    Next
                End If
                If Not bKeySet Then
                    VItem = New ValidationWarningClass()
                    VItem.WarningType = ValidationWarningClass.WarningTypes.Error
                    VItem.ObjectName = Me.Name & " (" & Me.Alias & ")"
                    VItem.ObjectType = "MemoryTable"
                    VItem.Comment = "No Key set in ColumnLayout.  MemoryTable tables require a key column to be defined"
                    retArr.Add(VItem)
                End If
            Catch ex As Exception
                'nothing to do'
            End Try

            ' Example: a layout with columns and a key, a non-blank alias and a non-blank name add
            ' nothing, so the result is Nothing.
            If (retArr.Count = 0) Then
                retArr = Nothing
            End If
            Return retArr
        End Function

        ''' <summary>
        ''' Runs when the base raises FileStructureChange. It refreshes the property grid in the
        ''' same mode as selection, and ignores any failure.
        ''' </summary>
        Public Sub FileStructureChanged() Handles Me.FileStructureChange
            Try
                If Not Container Is Nothing Then
                    Dim ycoord As Integer
                    Dim xcoord As Integer
                    ' VB's / is floating-point division and the result is rounded into an Integer.
                    ' For example, Left 30 and Width 601 give 631 / 3 = 210.33, stored as 210.
                    xcoord = (Container.Left + Container.Width) / 3
                    ycoord = (Container.Top + Container.Height) / 5
                    XDocument.ShowProperties(False, Me, Name, xcoord, ycoord)
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Marks the owning document as changed (or not) only when a document is attached, so
        ''' setters can run on a detached object.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not XDocument Is Nothing Then
                XDocument.DocumentChanged = Value
            End If
        End Sub
#End Region

#Region "Public Member Functions"
        ''' <summary>
        ''' Hands out the stored connection parts through ByRef arguments without building anything.
        ''' The data-source argument receives the DSN field, and the result is always True.
        ''' </summary>
        Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, _
                                ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, _
                                ByRef sOtherParams As String, ByRef sServer As String) As Boolean
            sTblName = m_SelectedTable
            sDataSource = m_DSN
            sUser = m_User
            sPwd = m_Pwd
            sCatalog = m_Catalog
            sOtherParams = m_OtherParams
            sServer = m_Server
            Return True
        End Function

#Region "BuildConnectString Function"
        ''' <summary>
        ''' Chooses the builder from the connection type, compared in upper case, so "odbc" and
        ''' "MySql" match. Any other value, including empty, goes to the OLE DB builder with the
        ''' type passed through, and the result is cached in m_ConnectString.
        ''' </summary>
        Public Function BuildConnectString() As String
            If m_ConnectionType.ToUpper() = "ODBC" Then
                m_ConnectString = BuildODBCConnectString()
            ElseIf m_ConnectionType.ToUpper() = "MYSQL" Then
                m_ConnectString = BuildMySQLConnectString()
            Else
                m_ConnectString = BuildOLEDBConnectString(m_ConnectionType)
            End If
            Return m_ConnectString
        End Function

        ''' <summary>
        ''' Example: DSN "Sales", user "u1", blank password, other params "Timeout=5" give
        ''' "DSN=Sales;uid=u1;Timeout=5". Blank or whitespace-only parts are left out.
        ''' </summary>
        Private Function BuildODBCConnectString() As String
            Dim ConnectingString As String
            ConnectingString = "DSN=" & m_DSN
            If Not m_User Is Nothing Then
                If Not m_User.Trim() = "" Then
                    ConnectingString += ";uid=" & m_User
                End If
            End If
            If Not m_Pwd Is Nothing Then
                If Not m_Pwd.Trim() = "" Then
                    ConnectingString += ";pwd=" & m_Pwd
                End If
            End If
            If Not m_OtherParams Is Nothing Then
                If Not m_OtherParams.Trim() = "" Then
                    Dim tmpParam As String
                    ' Other parameters are appended verbatim, so they must already be in key=value
                    ' form with their own separators.
                    tmpParam = m_OtherParams
                    ConnectingString += ";" & tmpParam
                End If
            End If
            Return ConnectingString
        End Function

        Private Function BuildOLEDBConnectString(ByVal DataType As String) As String
            Dim ConnectingString As String
            Dim tmpParam As String
            'get the driver name'
            Dim DriverName As String = ""
            Try
                ' The DSN setting doubles here as the OLE DB provider name.
                DriverName = m_DSN
            Catch ex As Exception

            End Try
            If DriverName Is Nothing Then DriverName = ""
            ' Only when no provider was given does the data type pick a default provider. A type
            ' other than these two leaves the provider blank, giving "Provider=;Data Source=...".
            If DriverName = "" Then
                If DataType = DataTypes.MSSQLBulk.ToString() Then
                    DriverName = "Microsoft OLE DB Provider for SQL Server"
                End If
                If DataType = DataTypes.ODPNET.ToString() Then
                    DriverName = "Microsoft OLE DB Provider for Oracle"
                End If
            End If
            ' Example: blank DSN, type MSSQLBulk, server "S1", catalog "C1" give
            ' "Provider=Microsoft OLE DB Provider for SQL Server;Data Source=S1;Initial
            ' Catalog=C1". Data Source is always present, even when the server is blank.
            ConnectingString = "Provider=" & DriverName
            ConnectingString += ";Data Source=" & m_Server
            If Not m_User Is Nothing Then
                If Not m_User.Trim() = "" Then
                    ConnectingString += ";User ID=" & m_User
                End If
            End If
            If Not m_Pwd Is Nothing Then
                If Not m_Pwd.Trim() = "" Then
                    ConnectingString += ";Password=" & m_Pwd
                End If
            End If
            If Not m_Catalog Is Nothing Then
                If Not m_Catalog.Trim() = "" Then
                    ConnectingString += ";Initial Catalog=" & m_Catalog
                End If
            End If
            If Not m_OtherParams Is Nothing Then
                If Not m_OtherParams.Trim() = "" Then
                    tmpParam = m_OtherParams
                    ConnectingString += ";" & tmpParam
                End If
            End If
            Return ConnectingString
        End Function

        ''' <summary>
        ''' Same parts as the OLE DB form but without a Provider entry. The string starts as
        ''' Nothing, which VB concatenation treats as empty, so the result begins with "Data
        ''' Source=".
        ''' </summary>
        Public Function BuildMySQLConnectString() As String
            Dim ConnectingString As String
            ConnectingString += "Data Source=" & m_Server
            If Not m_User Is Nothing Then
                If Not m_User.Trim() = "" Then
                    ConnectingString += ";User ID=" & m_User
                End If
            End If
            If Not m_Pwd Is Nothing Then
                If Not m_Pwd.Trim() = "" Then
                    ConnectingString += ";Password=" & m_Pwd
                End If
            End If
            If Not m_Catalog Is Nothing Then
                If Not m_Catalog.Trim() = "" Then
                    ConnectingString += ";Initial Catalog=" & m_Catalog
                End If
            End If
            If Not m_OtherParams Is Nothing Then
                If Not m_OtherParams.Trim() = "" Then
                    Dim tmpParam As String
                    tmpParam = m_OtherParams
                    ConnectingString += ";" & tmpParam
                End If
            End If
            Return ConnectingString
        End Function
#End Region

#End Region

#Region "CRObject Events"
        ''' <summary>
        ''' F4 handler. It shows the property grid with True as the first argument, where selection
        ''' and double-click pass False, at a spot derived from the container's bounds.
        ''' </summary>
        Private Sub MemoryTableCRObjectIcon_F4()
            Dim ycoord As Integer
            Dim xcoord As Integer
            xcoord = (Container.Left + Container.Width) / 3
            ycoord = (Container.Top + Container.Height) / 5
            XDocument.ShowProperties(True, Me, Name, xcoord, ycoord)
        End Sub
        ''' <summary>
        ''' Selection handler. It shows the property grid at the same computed spot as F4.
        ''' </summary>
        Private Sub MemoryTableCRObjectIcon_Selected()
            Dim ycoord As Integer
            Dim xcoord As Integer
            xcoord = (Container.Left + Container.Width) / 3
            ycoord = (Container.Top + Container.Height) / 5
            XDocument.ShowProperties(False, Me, Name, xcoord, ycoord)
        End Sub
        ''' <summary>
        ''' Double-click handler. It first tries to build a job context for the wizard, then opens
        ''' either the wizard or the property grid depending on the document setting.
        ''' </summary>
        Private Sub MemoryTableCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles Me.CRObjectDblClick
            Dim JobWorld As CRJobWorld = Nothing
            Dim AppDomainInfo As CRApplicationDomain
            Dim DesignConnection As Boolean = True
            Dim i As Integer
            Dim TableWizardForm As MemoryTableWizard = Nothing
            Dim ycoord As Integer
            Dim xcoord As Integer
            Try
                If Not XDocument Is Nothing Then
                    If XDocument.Filename Is Nothing Then XDocument.Filename = ""
                    ' A blank filename or "UNTITLED" in any case means the document was never
                    ' saved. In that case no job context is built and the wizard gets Nothing.
                    If XDocument.Filename.Trim() = "" Then DesignConnection = False
                    If XDocument.Filename.Trim().ToUpper() = "UNTITLED" Then DesignConnection = False
                    If DesignConnection Then
                        AppDomainInfo = Nothing
                        If Not XDocument.CurrentAppDomains Is Nothing Then
                            ' Finds the application domain entry whose name equals the document's
                            ' current domain; the first match wins. With no match JobWorld stays
                            ' Nothing.
                            For i = 0 To XDocument.CurrentAppDomains.GetUpperBound(0)
                                If XDocument.CurrentAppDomains(i).m_ApplicationDomainName = XDocument.AppDomain Then
                                    AppDomainInfo = XDocument.CurrentAppDomains(i)
                                    Exit For
                                End If
                            Next
                        End If
                        If Not AppDomainInfo Is Nothing Then
                            JobWorld = New CRJobWorld(XDocument.Filename, XDocument.AppDomain, AppDomainInfo.m_FilePath)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Any failure while building the context is ignored, and the wizard still opens
                ' without one.
                JobWorld = Nothing
            End Try
            Try
                ' This block also runs when XDocument is Nothing; the resulting exception is shown
                ' in a message box rather than propagated.
                If XDocument.DblClickObjectOpensColumnLayout Then
                    TableWizardForm = New MemoryTableWizard(Me, JobWorld)
                    ' The wizard is modal and edits this object directly. The property grid is
                    ' redrawn afterwards so it shows the wizard's changes.
                    TableWizardForm.ShowDialog()
                    xcoord = (Container.Left + Container.Width) / 3
                    ycoord = (Container.Top + Container.Height) / 5
                    XDocument.ShowProperties(False, Me, Name, xcoord, ycoord)
                Else
                    MemoryTableCRObjectIcon_F4()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
            Finally
                ' Disposes the wizard whether it closed normally or threw.
                If Not TableWizardForm Is Nothing Then
                    TableWizardForm.Dispose()
                    TableWizardForm = Nothing
                End If
            End Try
        End Sub
#End Region

#Region "Public Properties"
        ''' <summary>
        ''' Fixed value; the setter discards whatever is assigned.
        ''' </summary>
        <Browsable(False), Category("Data Settings"), XmlIgnore()> _
        Public Property Action() As String
            Get
                Return "UpdateOrInsertNew"
            End Get
            Set(ByVal Value As String)
            End Set
        End Property

        ''' <summary>
        ''' Exposed as Long but stored as Integer. CInt throws OverflowException for values outside
        ''' the Integer range, and the setter does not mark the document changed.
        ''' </summary>
        <CategoryAttribute("Data Settings"), XmlIgnore(), Browsable(False)> _
        Public Property ServerWaitTime() As Long
            Get
                Return m_ServerWaitTime
            End Get
            Set(ByVal Value As Long)
                m_ServerWaitTime = CInt(Value)
            End Set
        End Property

        <CategoryAttribute("Data Settings"), Browsable(False), XmlIgnore()> _
        Public Property ReadNumRecords() As Long
            Get
                Return m_ReadAmount
            End Get
            Set(ByVal Value As Long)
                m_ReadAmount = Value
                SetDocChanged(True)
            End Set
        End Property

        <CategoryAttribute("Data Settings"), Description("Key lookups should be Case sensitive or Case Insensitive"), XmlIgnore(), Browsable(True)> _
        Public Property KeyCaseType() As CRHashTable.HashTypes
            Get
                Return m_CaseType
            End Get
            Set(ByVal Value As CRHashTable.HashTypes)
                m_CaseType = Value
                SetDocChanged(True)
            End Set
        End Property

        <CategoryAttribute("Data Settings"), Description("Default date format for incoming DateTime type columns"), XmlIgnore(), Editor(GetType(UITypeDateFormatBuilder), GetType(Drawing.Design.UITypeEditor))> _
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
        ''' This and the other hidden setters below only store the value. They neither rebuild the
        ''' connect string nor mark the document changed, so BuildConnectString must be called after
        ''' using them.
        ''' </summary>
        <CategoryAttribute("Data Settings"), XmlIgnore(), Browsable(False)> _
        Public Property ConnectionType() As String
            Get
                Return m_ConnectionType
            End Get
            Set(ByVal Value As String)
                m_ConnectionType = Value
            End Set
        End Property

        <CategoryAttribute("Data Settings"), XmlIgnore(), Browsable(False)> _
        Public Property SourceType() As String
            Get
                Return m_SourceType
            End Get
            Set(ByVal Value As String)
                m_SourceType = Value
            End Set
        End Property

        <CategoryAttribute("Data Settings"), Browsable(False), XmlIgnore()> _
        Public Property DSN() As String
            Get
                Return m_DSN
            End Get
            Set(ByVal Value As String)
                m_DSN = Value
            End Set
        End Property

        ''' <summary>
        ''' Read-only grid view of the DSN field; changes go through the wizard or DSN.
        ''' </summary>
        <Category("Data Settings"), Description("DataSource name, use the Wizard to modify"), Browsable(True), XmlIgnore()> _
        Public ReadOnly Property DataSourceName() As String
            Get
                Return m_DSN
            End Get
        End Property

        <Browsable(False), Category("Data Settings"), XmlIgnore()> _
        Public Property ConnectString() As String
            Get
                Return m_ConnectString
            End Get
            Set(ByVal Value As String)
                m_ConnectString = Value
            End Set
        End Property
        ''' <summary>
        ''' Read-only grid view of the cached connect string, refreshed when a grid-visible
        ''' connection property is set.
        ''' </summary>
        <Category("Data Settings"), Description("Connection String"), Browsable(True), XmlIgnore()> _
        Public ReadOnly Property ConnectionString() As String
            Get
                Return m_ConnectString
            End Get
        End Property
        <CategoryAttribute("Data Settings"), XmlIgnore(), Browsable(False)> _
        Public Property Server() As String
            Get
                Return m_Server
            End Get
            Set(ByVal Value As String)
                m_Server = Value
            End Set
        End Property
        ''' <summary>
        ''' Grid-visible twin of Server. Setting it rebuilds the connect string from the current
        ''' parts and marks the document changed; RefreshProperties makes the grid repaint
        ''' ConnectionString.
        ''' </summary>
        <CategoryAttribute("Data Settings"), Description("Server name"), Browsable(True), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> _
                Public Property ServerName() As String
            Get
                Return m_Server
            End Get
            Set(ByVal Value As String)
                m_Server = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <CategoryAttribute("Data Settings"), Browsable(False), XmlIgnore()> _
        Public Property User() As String
            Get
                Return m_User
            End Get
            Set(ByVal Value As String)
                m_User = Value
            End Set
        End Property
        ''' <summary>
        ''' Grid-visible twin of User, with the same rebuild and change marking as ServerName.
        ''' </summary>
        <CategoryAttribute("Data Settings"), Description("User name"), Browsable(True), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> _
        Public Property UserName() As String
            Get
                Return m_User
            End Get
            Set(ByVal Value As String)
                m_User = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <Browsable(False), XmlIgnore()> _
        Public Property Pwd() As String
            Get
                Return m_Pwd
            End Get
            Set(ByVal Value As String)
                m_Pwd = Value
            End Set
        End Property
        ''' <summary>
        ''' Grid-visible twin of Pwd. PasswordPropertyText masks it in the grid; setting it rebuilds
        ''' the connect string and marks the document changed.
        ''' </summary>
        <CategoryAttribute("Data Settings"), PasswordPropertyText(True), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint), Description("Password")> _
       Public Property Password() As String
            Get
                Return m_Pwd
            End Get
            Set(ByVal Value As String)
                m_Pwd = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <CategoryAttribute("Data Settings"), XmlIgnore(), Browsable(False)> _
        Public Property Catalog() As String
            Get
                Return m_Catalog
            End Get
            Set(ByVal Value As String)
                m_Catalog = Value
            End Set
        End Property
        ''' <summary>
        ''' Grid-visible twin of Catalog, with the same rebuild and change marking as ServerName.
        ''' </summary>
        <CategoryAttribute("Data Settings"), Description("Database Catalog name"), Browsable(True), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> _
        Public Property CatalogName() As String
            Get
                Return m_Catalog
            End Get
            Set(ByVal Value As String)
                m_Catalog = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <CategoryAttribute("Data Settings"), XmlIgnore(), Browsable(False)> _
        Public Property OtherParams() As String
            Get
                Return m_OtherParams
            End Get
            Set(ByVal Value As String)
                m_OtherParams = Value
            End Set
        End Property
        ''' <summary>
        ''' Grid-visible twin of OtherParams. The text is appended as is at the end of the built
        ''' connect string.
        ''' </summary>
        <CategoryAttribute("Data Settings"), Description("Other Connect String Parameters"), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> _
        Public Property ConnectStringOtherParams() As String
            Get
                Return m_OtherParams
            End Get
            Set(ByVal Value As String)
                m_OtherParams = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <CategoryAttribute("Data Settings"), XmlIgnore(), Browsable(False)> _
        Public Property Filter() As String
            Get
                Return m_Filter
            End Get
            Set(ByVal Value As String)
                m_Filter = Value
            End Set
        End Property
        ''' <summary>
        ''' Raw SQL text. Setting it here does not update QueryForCompiler, unlike CustomSQL.
        ''' </summary>
        <CategoryAttribute("Data Settings"), XmlIgnore(), Browsable(False)> _
        Public Property SQLStatement() As String
            Get
                Return m_SQLStatement
            End Get
            Set(ByVal Value As String)
                m_SQLStatement = Value
            End Set
        End Property

        ''' <summary>
        ''' Stores the SQL as typed and derives the compiler form from it. It does not mark the
        ''' document changed or rebuild the connect string.
        ''' </summary>
        <CategoryAttribute("Data Settings"), Description("Custom SQL Statement"), _
        Editor(GetType(UITypeSQLEditorDialog), GetType(Drawing.Design.UITypeEditor)), XmlIgnore(), NotifyParentProperty(True), RefreshProperties(RefreshProperties.Repaint)> _
        Public Property CustomSQL() As String
            Get
                Return m_SQLStatement
            End Get
            Set(ByVal Value As String)
                Dim tmpSQL As String
                m_SQLStatement = Value
                tmpSQL = m_SQLStatement
                ' CRLF is replaced before a lone LF so that each Windows line break becomes one
                ' space rather than two.
                tmpSQL = tmpSQL.Replace(vbCrLf, " ")
                tmpSQL = tmpSQL.Replace(vbLf, " ")
                ' Doubles every double quote. Example: SELECT "a", a line break, then FROM t
                ' becomes SELECT ""a"" FROM t.
                tmpSQL = tmpSQL.Replace(""""c.ToString(), """"c.ToString() & """"c.ToString())
                m_QueryForCompiler = tmpSQL
            End Set
        End Property

        <CategoryAttribute("Data Settings"), XmlIgnore(), Browsable(False)> _
        Public Property SelectedTable() As String
            Get
                Return m_SelectedTable
            End Get
            Set(ByVal Value As String)
                m_SelectedTable = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting a table regenerates the compiler query from a SELECT built by SQLBuilder. This
        ''' replaces any query derived earlier from CustomSQL.
        ''' </summary>
        <CategoryAttribute("Data Settings"), Description("Table name"), Browsable(True), XmlIgnore()> _
        Public Property TableName() As String
            Get
                Return m_SelectedTable
            End Get
            Set(ByVal Value As String)
                Dim SelectSQL As String = ""
                Dim SelectBuilder As SQLBuilder
                ' The table must be stored before SQLBuilder is created, since the builder is
                ' given this object and builds from its current state.
                m_SelectedTable = Value
                SelectBuilder = New SQLBuilder(Me)
                SelectSQL = SelectBuilder.BuildSelectSQLStatement()
                ' Line breaks are flattened as in CustomSQL, but quotes are not doubled here.
                SelectSQL = SelectSQL.Replace(vbCrLf, " ")
                SelectSQL = SelectSQL.Replace(vbLf, " ")
                m_QueryForCompiler = SelectSQL
            End Set
        End Property

        ''' <summary>
        ''' Direct access to the derived query. Values set here are overwritten by the next
        ''' CustomSQL or TableName assignment.
        ''' </summary>
        <CategoryAttribute("Data Settings"), XmlIgnore(), Browsable(False)> _
        Public Property QueryForCompiler() As String
            Get
                Return m_QueryForCompiler
            End Get
            Set(ByVal Value As String)
                m_QueryForCompiler = Value
            End Set
        End Property

        ''' <summary>
        ''' Fixed text shown in the grid; the attached editor opens the memory-table wizard, and the
        ''' setter discards what is assigned.
        ''' </summary>
        <CategoryAttribute("Wizards"), Description("Data Source Wiard to assist in defining the dataset that will be imported into Memory for the duration of this job"), _
        Editor(GetType(UITypeMemoryTableWizard), GetType(Drawing.Design.UITypeEditor)), XmlIgnore()> _
        Public Property Wizard() As String
            Get
                Return "Data Source Wizard..."
            End Get
            Set(ByVal Value As String)
            End Set
        End Property
#End Region
    End Class
#End Region

End Namespace
