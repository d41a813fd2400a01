Imports System.Runtime.Serialization
Imports System.IO
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports XDoc.AldaZo.CRObjectIcon
Imports PelreTo.PririRia

Namespace AldaZo

<Serializable()>  Public Class ORCLCRObjectIcon
    Inherits CRObjectIcon
    Implements System.Runtime.Serialization.ISerializable

    <XmlIgnore()> Private MyConnection As SmartConnection
    Private ServerWaitTime As Integer

    Private m_TableName As String
    Private m_LoadType As ORCLLoadTypes
    Private m_Filename As String
    Private m_StringsEnclosedBy As String
    Private m_TerminatedBy As ORCLDelimiters
    Private m_Command As String
    Private m_CommandLineArgs As String
    Private m_Options As String
    Private m_DateMask As String
    Private m_EOLMarker As ORCLEOLMarkers

    Public xmlORCLCRObject As xmlORCLCRObjectIcon

    ''' <summary>Types of Bulk Inserts Available to an ORCL Bulk Object Icon</summary>
    Public Enum ORCLActions
        ''' <remarks>Clear the table then load the Bulk file</remarks>
        ClearThenInsert
    End Enum

    ''' <summary>Delimiters Available</summary>
    Public Enum ORCLDelimiters
        Comma
        Tab
    End Enum

    ''' <summary>EOL MArker to use</summary>
    Public Enum ORCLEOLMarkers
        ''' <summary>Use Carriage Return and Line Feed</summary>
        DOS
        ''' <summary>Use only Line Feed</summary>
        UNIX
    End Enum

    Public Enum ORCLLoadTypes
        ''' <remarks>If this is set the ORACLE Bulk Loader program MUST be called via "Command" (Typically using a batch file)</remarks>
        INSERT
        ''' <remarks>If this is set the ORACLE Bulk Loader program MUST be called via "Command" (Typically using a batch file)</remarks>
        APPEND
        ''' <remarks>If this is set the ORACLE Bulk Loader program MUST be called via "Command" (Typically using a batch file)</remarks>
        TRUNCATE
        ''' <remarks>Does not require that the ORACLE Bulk Loader program is used as it clears the ORACLE table first</remarks>
        REPLACE
    End Enum

    ''' <summary>Creates a new instance of an ORCL Bulk Object</summary>
    ''' <param name="pDoc">XDocument the object will be a member of</param>
    ''' <param name="pContainer">UserControl that will contain the CRObjectIcon instance</param>
    ''' <param name="CRObjectType">CRObjectType of the form "ImageName.Class"</param>
    ''' <param name="ptrConn">Pointer to a valid connection to a data source</param>
    ''' <param name="WaitTime">Wait time, in seconds, for the Connection (ptrConn)</param>
    ''' <remarks></remarks>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn
        ServerWaitTime = WaitTime
        ' Initialize runs after ServerWaitTime is assigned, so the configured ServerTimeout
        ' replaces the WaitTime argument.
        Initialize()
    End Sub

    ''' <summary>Creates a new instance of an ORCL Bulk Object</summary>
    ''' <remarks> ALWAYS provide the New(XDocument,UserControl,CRObjectType) or New(XDocument,UserControl,CRObjectType,SmartConnection) constructor.</remarks>
    Public Sub New()
        MyConnection = Nothing
        ServerWaitTime = 0
        Initialize()
    End Sub

    ''' <summary>This is the custom constructor for deserialization (purposely expanded explicitly here to highlight it's overload routine)</summary>
    ''' <param name="info">Serialized Values</param>
    ''' <param name="context">Streaming Context</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            xmlORCLCRObject = New xmlORCLCRObjectIcon
            ' If the entry is missing or unreadable, xmlORCLCRObject ends up Nothing. Both
            ' SyncronizeSerializedMembers and InitializeSerializedMembers dereference it.
            xmlORCLCRObject = CType(info.GetValue("xmlORCLCRObject", GetType(xmlORCLCRObjectIcon)), xmlORCLCRObjectIcon)
        Catch ex As Exception
            xmlORCLCRObject = Nothing
        End Try
        ' This constructor does not call Initialize, so defaults are not set up on this path; the
        ' F4/Selected handlers are attached here.
        Deserialize(info, context)
        AddHandler MyBase.CRObjectF4, AddressOf ORCLCRObjectIcon_F4
        AddHandler MyBase.CRObjectSelected, AddressOf ORCLCRObjectIcon_Selected
    End Sub

    ''' <summary>Custom serialization Routine</summary>
    ''' <param name="info">Serialized Values</param>
    ''' <param name="context">Streaming Context</param>
    ''' <remarks></remarks>
    Public Overloads Sub GetObjectData( _
        ByVal info As SerializationInfo, _
        ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' This writes xmlORCLCRObject as it stands. SyncronizeSerializedMembers must run first, or
        ' stale values are saved.
        info.AddValue("xmlORCLCRObject", xmlORCLCRObject)
        Serialize(info, context)
    End Sub

    Public Function Clone() As ORCLCRObjectIcon

        Dim CloneXML As XmlSerializer
        Dim CloneData As ORCLCRObjectIcon

        Try
            ' XmlSerializer writes only public read/write members. The m_ fields are private and
            ' the properties are XmlIgnore, so settings travel only through the public
            ' xmlORCLCRObject field. That is why members are synchronized before Serialize and
            ' initialized after Deserialize. The clone is built with the parameterless
            ' constructor, so it has no Connection until SetExternalMembers is called.
            CloneXML = New XmlSerializer(GetType(ORCLCRObjectIcon))
            Dim writer As New IO.MemoryStream
            SyncronizeSerializedMembers()

            'Workaround for removing My Document membership issue....
            CloneXML.Serialize(writer, Me)

            ' Rewind to the start of the stream. After Serialize the position is at the end, so
            ' Deserialize would otherwise read nothing.
            writer.Seek(0, SeekOrigin.Begin)

            CloneData = CType(CloneXML.Deserialize(writer), ORCLCRObjectIcon)
            CloneData.InitializeSerializedMembers()

        Catch ex As Exception
            Throw ex
        End Try

        Return CloneData

    End Function

    Public Sub InitCacheProperties()
        'Do not remove, many external routines call this subroutine 
    End Sub

    ''' <summary>Initializes class members to default settings</summary>
    ''' <remarks>This subroutine is called by each constructor automatically</remarks>
    Private Sub Initialize()
        Dim config As BradaVex.CR.CRConfigFile
        Dim timeout As Integer

        config = New BradaVex.CR.CRConfigFile
        ' The timeout is read once from the config file, and the config object is released
        ' immediately.
        timeout = config.ConfigSettings.ServerTimeout
        config.Cleanup()
        config = Nothing
        ServerWaitTime = timeout
        m_TableName = ""
        ' These defaults match the fallbacks in xmlORCLCRObjectIcon's deserialization constructor,
        ' except StringsEnclosedBy (" here, "" there) and ServerWaitTime (config value here, 600
        ' there). Keep both places in step when changing a default.
        m_LoadType = ORCLLoadTypes.APPEND
        m_Filename = ""
        m_StringsEnclosedBy = """"
        m_TerminatedBy = ORCLDelimiters.Comma
        m_Command = ""
        m_CommandLineArgs = ""
        m_Options = ""
        m_DateMask = "YYYY-MM-DD HH24:MI:SS"
        m_EOLMarker = ORCLEOLMarkers.DOS
        xmlORCLCRObject = New xmlORCLCRObjectIcon

        'Events
        AddHandler MyBase.CRObjectF4, AddressOf ORCLCRObjectIcon_F4
        AddHandler MyBase.CRObjectSelected, AddressOf ORCLCRObjectIcon_Selected
    End Sub

    ''' <summary>
    ''' Returns Nothing, not an empty list, when there are no problems, so callers must test for
    ''' Nothing. Missing columns is only a Warning. Every other check is an Error.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList

        Dim ErrorsList As ArrayList
        Dim Err As ValidationWarningClass

        'Initialize the arraylist
        ErrorsList = New ArrayList

        'Must have columns
        If ColumnLayout Is Nothing OrElse Me.ColumnLayout.Count = 0 Then
            Err = New ValidationWarningClass
            Err.WarningType = ValidationWarningClass.WarningTypes.Warning
            Err.ObjectName = Name & " (" & [Alias] & ")"
            Err.ObjectType = "OrclBulk"
            Err.Comment = "No columns are defined for this object in the ColumnLayout property"
            ErrorsList.Add(Err)
        End If

        ' A Nothing TableName and a blank one produce the same error entry.
        If Not m_TableName Is Nothing Then
            If m_TableName.Trim = "" Then
                'Error
                Err = New ValidationWarningClass
                Err.WarningType = ValidationWarningClass.WarningTypes.Error
                Err.ObjectName = Name & " (" & [Alias] & ")"
                Err.ObjectType = "OrclBulk"
                Err.Comment = "TableName cannot be null"
                ErrorsList.Add(Err)
            End If
        Else
            'Error
            Err = New ValidationWarningClass
            Err.WarningType = ValidationWarningClass.WarningTypes.Error
            Err.ObjectName = Name & " (" & [Alias] & ")"
            Err.ObjectType = "OrclBulk"
            Err.Comment = "TableName cannot be null"
            ErrorsList.Add(Err)
        End If

        ' The DateMask setter already refuses blanks, but deserialized data can still bring one
        ' in, so it is checked again here.
        If Not m_DateMask Is Nothing Then
            If m_DateMask.Trim = "" Then
                'Error
                Err = New ValidationWarningClass
                Err.WarningType = ValidationWarningClass.WarningTypes.Error
                Err.ObjectName = Name & " (" & [Alias] & ")"
                Err.ObjectType = "OrclBulk"
                Err.Comment = "DateMask cannot be null, please enter a valid Orcl Date Mask (ex: YYYY-MM-DD HH24:MI:SS)"
                ErrorsList.Add(Err)
            End If
        Else
            'Error
            Err = New ValidationWarningClass
            Err.WarningType = ValidationWarningClass.WarningTypes.Error
            Err.ObjectName = Name & " (" & [Alias] & ")"
            Err.ObjectType = "OrclBulk"
            Err.Comment = "DateMask cannot be null, please enter a valid Orcl Date Mask (ex: YYYY-MM-DD HH24:MI:SS)"
            ErrorsList.Add(Err)
        End If

        'Check the user chosen Alias
        If [Alias].Trim = "" Then
            'Error
            Err = New ValidationWarningClass
            Err.WarningType = ValidationWarningClass.WarningTypes.Error
            Err.ObjectName = Name & " (" & [Alias] & ")"
            Err.ObjectType = "OrclBulk"
            Err.Comment = "Alias cannot be null"
            ErrorsList.Add(Err)
        End If

        'Check to see if the Name property is blank
        If Name.Trim = "" Then
            Err = New ValidationWarningClass
            Err.WarningType = ValidationWarningClass.WarningTypes.Error
            Err.ObjectName = Name & " (" & [Alias] & ")"
            Err.ObjectType = "OrclBulk"
            Err.Comment = "Object Name property cannot be null"
            ErrorsList.Add(Err)
        End If

        'Check the filename
        If Not m_Filename Is Nothing Then
            If m_Filename.Trim = "" Then
                'Error
                Err = New ValidationWarningClass
                Err.WarningType = ValidationWarningClass.WarningTypes.Error
                Err.ObjectName = Name & " (" & [Alias] & ")"
                Err.ObjectType = "OrclBulk"
                Err.Comment = "FileName property cannot be null"
                ErrorsList.Add(Err)
            End If
        Else
            'Error
            Err = New ValidationWarningClass
            Err.WarningType = ValidationWarningClass.WarningTypes.Error
            Err.ObjectName = Name & " (" & [Alias] & ")"
            Err.ObjectType = "OrclBulk"
            Err.Comment = "FileName property cannot be null"
            ErrorsList.Add(Err)
        End If

        'Check to see if anything was on the error list
        If ErrorsList.Count = 0 Then
            ErrorsList = Nothing
        End If

        Return ErrorsList 'Minimum error checking

    End Function

    ''' <summary>Changes the DocumentChanged property of the XDocument to the specified value</summary>
    ''' <param name="Value">New value to give the XDocument's DocumentChanged property</param>
    ''' <remarks>If no XDocument is set for this object, nothing happens</remarks>
    Private Overloads Sub SetDocChanged(ByVal Value As Boolean)
        If Not XDocument Is Nothing Then XDocument.DocumentChanged = Value
    End Sub

    ''' <summary>Sets members that were not serialized</summary>
    ''' <param name="pDoc">XDocument the object will be a member of</param>
    ''' <param name="pContainer">UserControl that will contain the CRObjectIcon instance</param>
    ''' <param name="ptrConn">Pointer to a valid connection to a data source</param>
    ''' <param name="WaitTime">Wait time, in seconds, for the Connection (ptrConn)</param>
    ''' <param name="LargeImageList">ImageList containing large verions of the object icons</param>
    ''' <param name="SmallImageList">ImageList containing small verions of the object icons</param>
    ''' <remarks>This function should only be used if the object is deserialized outside the normal methods called within an XDocument object. FOR INTERNAL USE ONLY</remarks>
    Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
        SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        ServerWaitTime = WaitTime
    End Sub

    ''' <summary>Gets connection information for this object (all values are returned empty)</summary>
    ''' <param name="sTblName">Name of table</param>
    ''' <param name="sDataSource">DataSource to use in connecting to the data</param>
    ''' <param name="sUser">User to log into data with</param>
    ''' <param name="sPwd">Password to log into data with</param>
    ''' <param name="sCatalog">Catalog to use in connecting to data (if the data requires one)</param>
    ''' <param name="sOtherParams">String containing other connection specific parameters.</param>
    ''' <param name="sServer">String containing Server specific parameters.</param>
    ''' <returns>Returns true if connectable.  Otherwise, returns false</returns>
    ''' <remarks></remarks>
    Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
        ' Every value comes back empty and the result is always True. This object connects through
        ' a control file, not a data source.
        sTblName = "" 'TableName should be ""
        sDataSource = "" 'DataSource is a DSN for an ODBC driver or an OleDB connectionstring used by .NET
        sUser = ""
        sPwd = "" 'Password to connect to the data source
        sCatalog = "" 'Catalog (not to be confused with database) to connect to within the data source (i.e. SQL Server)
        sOtherParams = "" '(Optional) Other parameters to include in the connection string (such as an InstanceID)
        sServer = "" '(Optional) Server specific parameters.
        Return True
    End Function
    
    Public Function BuildConnectString() As String
        ' The "connect string" for this object is the control file path.
        Return m_Filename
    End Function

    ''' <summary>Builds the strings for the control file header</summary>
    ''' <returns>An ArrayList containing the strings to add to the control file header</returns>
    ''' <remarks></remarks>
    Public Function BuildControlFileHeader() As ArrayList

        Dim files As New ArrayList
        Dim strCodeLine As String
        Dim idx As Integer
        Dim StartLine As Boolean = True
        Dim StructLine As CRFs.CRStructure.FileStructure
        Dim SepChar As String

        'This function builds a control file header for each individual stream instead of one
        'for the entire structure so the structure will need to be traced in DrawCode()

        Select Case m_EOLMarker
            Case ORCLEOLMarkers.DOS
                SepChar = vbCrLf
            Case ORCLEOLMarkers.UNIX
                SepChar = vbLf
            Case Else
                SepChar = vbCrLf
        End Select

        Try

            ''Assumes that there isn't many delimter problems.  BEWARE: Workaround for dynamic schema
            files = New ArrayList
            ' Each header entry is a line of VB code, not control file text. The doubled quotes
            ' leave the text inside a tc.Write("...") call. The first line, or the second after an
            ' OPTIONS line, is a comment that stamps the build time, so the output differs on every
            ' run.
            files.Add("tc.Write(""-- Bulk Loader control file built by ValtaTec Integration Studio(tm) on " & DateAndTime.Now.ToLongDateString & " " & DateAndTime.Now.ToLongTimeString & """)")
            files.Add("tc.Write(""LOAD DATA"")")
            files.Add("tc.Write(""INFILE *"")")
            ' The enum member name is written straight into the control file as the load keyword
            ' (INSERT, APPEND, TRUNCATE, REPLACE), so renaming a member changes the generated
            ' file.
            files.Add("tc.Write(""" & m_LoadType.ToString & """)")

            'Options
            If Not m_Options Is Nothing Then
                If m_Options.Length > 0 Then
                    ' OPTIONS text is written only if it contains "OPTIONS". Any other non-empty
                    ' value is left out of the header. The loader takes OPTIONS only ahead of LOAD
                    ' DATA, so it goes first in the file.
                    If InStr(m_Options, "OPTIONS") > 0 Then
                        files.Insert(0, "tc.Write(""" & m_Options & """)")
                    End If
                End If
            End If

            'Into table
            files.Add("tc.Write(""INTO TABLE " & m_TableName & """)")

            'Recordterminator and FieldTerminator fields
            strCodeLine = ""
            If Not m_StringsEnclosedBy Is Nothing Then
                If m_StringsEnclosedBy.Length > 0 Then
                    ' Asc takes only the first character. The character is emitted as a Chr(n)
                    ' call instead of a literal, so a double quote cannot end the generated
                    ' string. The default " becomes Chr(34). The Length check keeps Asc from ever
                    ' seeing an empty string.
                    strCodeLine = " OPTIONALLY ENCLOSED BY '"" + Chr(" & Asc(m_StringsEnclosedBy) & ") + ""'"""
                End If
            End If
            ' Empty or Nothing StringsEnclosedBy drops the OPTIONALLY ENCLOSED BY clause. Only the
            ' terminator is written.
            If strCodeLine = "" Then
                If m_TerminatedBy = ORCLDelimiters.Comma Then
                    files.Add("tc.Write(""FIELDS TERMINATED BY ','"")")
                ElseIf m_TerminatedBy = ORCLDelimiters.Tab Then
                    ' Tab is written as hex X'09' so no literal tab character ends up in the
                    ' generated code.
                    files.Add("tc.Write(""FIELDS TERMINATED BY X'09'"")")
                Else
                    'Default to comma
                    files.Add("tc.Write(""FIELDS TERMINATED BY ','"")")
                End If
            Else
                If m_TerminatedBy = ORCLDelimiters.Comma Then
                    ' The FIELDS literal is left open here, and strCodeLine closes it. The
                    ' generated line becomes tc.Write("FIELDS TERMINATED BY ',' OPTIONALLY
                    ' ENCLOSED BY '" + Chr(34) + "'").
                    files.Add("tc.Write(""FIELDS TERMINATED BY ','" & strCodeLine & ")")
                ElseIf m_TerminatedBy = ORCLDelimiters.Tab Then
                    files.Add("tc.Write(""FIELDS TERMINATED BY X'09'" & strCodeLine & ")")
                Else
                    'Default to comma
                    files.Add("tc.Write(""FIELDS TERMINATED BY ','" & strCodeLine & ")")
                End If
            End If

            ' TRAILING NULLCOLS lets rows with missing trailing fields load those columns as null
            ' instead of being rejected.
            files.Add("tc.Write(""TRAILING NULLCOLS"")")

            'Fields listing
            idx = 0 'Counter to deal with terminated by issues on last field (only for non-fixed width delimted formats)
            ' Column list. The first column opens with "(", each column writes its alias in double
            ' quotes (Chr(34)) followed by its mapped type, and DATE columns also get the date
            ' mask. For example, with columns A (mapped to some type T) and B (mapped to DATE),
            ' the emitted control text is: ("A" T, then "B" DATE "YYYY-MM-DD HH24:MI:SS"). An
            ' empty ColumnLayout emits no column list at all, so TRAILING NULLCOLS is followed
            ' directly by BEGINDATA.
            For Each StructLine In Me.ColumnLayout()
                strCodeLine = ""
                If StartLine Then
                    strCodeLine = """(""" & " + "
                    StartLine = False
                End If
                strCodeLine += "Chr(34) + """ & StructLine.AliasColumnName & """ + Chr(34) + Chr(32) + """ & StructLine.MapDataTypeToORCLBulk & """"
                If StructLine.MapDataTypeToORCLBulk = "DATE" Then
                    strCodeLine += " + Chr(32) + Chr(34) + """ & m_DateMask & """ + Chr(34)"
                End If
                idx += 1
                ' Every column except the last one ends in a comma. The last one closes the list
                ' with ")".
                If idx < Columnlayout.Count Then
                    strCodeLine += " + "","""
                    files.Add("tc.Write(" & strCodeLine & ")")
                Else
                    strCodeLine += " + "")"""
                    files.Add("tc.Write(" & strCodeLine & ")")
                End If
            Next
            files.Add("tc.Write(""BEGINDATA"")")

        Catch
        End Try

        ' Any exception inside the Try is swallowed, and the lines built so far are returned. A
        ' Nothing ColumnLayout therefore yields a header without the column list and without
        ' BEGINDATA.
        Return files

    End Function

    ''' <summary>Synchronizes the non-serialized members to the XMLperson members</summary>
    ''' <remarks>This is a nearly optimized version which it only syncronizes the members that this object defines.  This subroutine should allways call admin.SyncronizeSerialized members to properly update all other members.</remarks>
    Public Overrides Sub SyncronizeSerializedMembers()

        ' Copy this class's members before the base synchronization. MyClass.WaitTime reads
        ' ServerWaitTime directly.
        xmlORCLCRObject.ServerWaitTime = MyClass.WaitTime
        xmlORCLCRObject.m_Command = m_Command
        xmlORCLCRObject.m_CommandLineArgs = m_CommandLineArgs
        xmlORCLCRObject.m_DateMask = m_DateMask
        xmlORCLCRObject.m_Filename = m_Filename
        xmlORCLCRObject.m_LoadType = m_LoadType
        xmlORCLCRObject.m_Options = m_Options
        xmlORCLCRObject.m_StringsEnclosedBy = m_StringsEnclosedBy
        xmlORCLCRObject.m_TableName = m_TableName
        xmlORCLCRObject.m_TerminatedBy = m_TerminatedBy
        xmlORCLCRObject.m_EOLMarker = m_EOLMarker

        'Synchronize my base's serialized members
        MyBase.SyncronizeSerializedMembers()

    End Sub

    ''' <summary>Copies the xmlperson members' contents to the current members</summary>
    ''' <remarks>This is a nearly optimized version which it only initializes the members this object defines.  This subroutine should allways call admin.InitializeSerializedMembers to update all other members.</remarks>
    Public Overrides Sub InitializeSerializedMembers()

        ' On the deserialization path a missing ServerWaitTime entry arrives here as 600.
        WaitTime = xmlORCLCRObject.ServerWaitTime
        m_Command = xmlORCLCRObject.m_Command
        m_CommandLineArgs = xmlORCLCRObject.m_CommandLineArgs
        m_DateMask = xmlORCLCRObject.m_DateMask
        m_Filename = xmlORCLCRObject.m_Filename
        m_LoadType = xmlORCLCRObject.m_LoadType
        m_Options = xmlORCLCRObject.m_Options
        m_StringsEnclosedBy = xmlORCLCRObject.m_StringsEnclosedBy
        m_TableName = xmlORCLCRObject.m_TableName
        m_TerminatedBy = xmlORCLCRObject.m_TerminatedBy
        m_EOLMarker = xmlORCLCRObject.m_EOLMarker

        'Initialize my base's serialized members
        MyBase.InitializeSerializedMembers()

    End Sub

    ''' <summary>Actions taken when the object is associated with a FSC event</summary>
    ''' <remarks>Handles the FileStructureChanged Event</remarks>
    Private Sub FileStructureChanged() Handles MyClass.FileStructureChange
        SetDocChanged(True)

        'Display the Properties for user inspection
        XDocument.ShowProperties(False, Me, Name, (Container.Left + Container.Width) / 3, (Container.Top + Container.Height) / 5)
    End Sub

    Private Sub ORCLCRObjectIcon_F4()
        'Display the Properties for user inspection
        XDocument.ShowProperties(True, Me, Name, (Container.Left + Container.Width) / 3, (Container.Top + Container.Height) / 5)
    End Sub

    Private Sub ORCLCRObjectIcon_Selected()
        'Display the Properties for user inspection
        XDocument.ShowProperties(False, Me, Name, (Container.Left + Container.Width) / 3, (Container.Top + Container.Height) / 5)
    End Sub

    ''' <summary>Handles the dblClick event for the ORCL Bulk object icon</summary>
    ''' <remarks></remarks>
    Private Sub ORCLCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyClass.CRObjectDblClick
        ' The column layout dialog is modal. Otherwise the same property display as F4 is shown.
        If Me.XDocument.DblClickObjectOpensColumnLayout Then
            Dim Roles As ArrayList
            Dim frm As FileStructureForm
            Roles = Me.XDocument.CurrentRoles
            frm = New FileStructureForm(Me, Roles)
            Call frm.ShowDialog()
            Call frm.Dispose()
            frm = Nothing
        Else
            Call ORCLCRObjectIcon_F4()
        End If
    End Sub

    ''' <summary>Database Connection</summary>
    <XmlIgnore(), _
     Browsable(False)> _
    Public ReadOnly Property Connection() As SmartConnection
        Get
            Return MyConnection
        End Get
    End Property

    ''' <summary>Time out interval for Database Connections</summary>
    ''' <remarks>Used to facilitate the setting of the Connection's CommandTimeout.</remarks>
    <XmlIgnore(), _
     Browsable(False)> _
    Public Property WaitTime() As Integer
        Get
            Return ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            ServerWaitTime = Value
        End Set
    End Property

    ''' <summary>Filename for control file</summary>
    ''' <remarks>Required.</remarks>
    <Category("Data Settings"), Description("Path to the control file to create"), _
     XmlIgnore()> _
    Public Property ControlFilename() As String
        Get
            Return m_Filename
        End Get
        Set(ByVal Value As String)
            m_Filename = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>Action Taken by the File Destination</summary>
    <XmlIgnore(), _
     Browsable(False)> _
    Public ReadOnly Property Action() As ORCLActions
        Get
            ' Every load type, including REPLACE through the Else branch, reports ClearThenInsert.
            If m_LoadType = ORCLLoadTypes.APPEND Then
                Return ORCLActions.ClearThenInsert
            ElseIf m_LoadType = ORCLLoadTypes.INSERT Then
                Return ORCLActions.ClearThenInsert
            Else 'TRUNCATE
                Return ORCLActions.ClearThenInsert
            End If
        End Get
    End Property

    ''' <summary>Command (program) to run after control file is written out</summary>
    ''' <remarks>Required for all LoadType values other than REPLACE</remarks>
    <Category("Data Settings"), Description("Program to run after completion. Typically used to call the ORCL Bulk loader or a batch/script file that calls the ORCL Bulk Loader program"), _
     XmlIgnore()> _
    Public Property Command() As String
        Get
            Return m_Command
        End Get
        Set(ByVal Value As String)
            m_Command = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>Command Line arguments for the program</summary>
    ''' <remarks>as in C:\Progra~1\CallaRex\path</remarks>
    <Description("Command line arguments for Command property"), _
     Category("Data Settings"), _
     XmlIgnore()> _
    Public Property CommandLineArgs() As String
        Get
            Return m_CommandLineArgs
        End Get
        Set(ByVal Value As String)
            m_CommandLineArgs = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>Any date fields in the Layout will be converted to a string using this mask</summary>
    ''' <remarks></remarks>
    <Category("Data Settings"), Description("Date mask used for DateTime type fields"), _
     XmlIgnore()> _
    Public Property DateMask() As String
        Get
            Return m_DateMask
        End Get
        Set(ByVal Value As String)
            ' Nothing or whitespace is rejected with a message box, and the previous mask is kept.
            ' SetDocChanged runs only when a value is accepted.
            Dim Valid As Boolean = True
            If Not Value Is Nothing Then
                If Value.Trim = "" Then
                    Valid = False
                End If
            Else
                Valid = False
            End If
            If Not Valid Then
                MsgBox("You must have a date mask", MsgBoxStyle.OkOnly, "Warning")
            Else
                m_DateMask = Value
                SetDocChanged(True)
            End If
        End Set
    End Property

    ''' <summary>Character that terminates each field is the control file</summary>
    ''' <remarks></remarks>
    <Category("Data Settings"), Description("Character that terminates the fields in the control file"), _
     XmlIgnore()> _
    Public Property TerminatedBy() As ORCLDelimiters
        Get
            Return m_TerminatedBy
        End Get
        Set(ByVal Value As ORCLDelimiters)
            m_TerminatedBy = Value
            SetDocChanged(True)
        End Set
    End Property


    ''' <summary>Mode to perform the stream load (Clear the table first, then load)</summary>
    <Description("Bulk load type"), _
     XmlIgnore(), _
     Category("Data Settings")> _
    Public Property BulkLoadType() As ORCLLoadTypes
        Get
            Return m_LoadType
        End Get
        Set(ByVal Value As ORCLLoadTypes)
            m_LoadType = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>EOL marker to use.  DOS uses CR and LF, Unix uses only LF</summary>
    <Category("Data Settings"), Description("EOL Marker to use in Bulk loader control file"), _
     XmlIgnore()> _
    Public Property EOLMarker() As ORCLEOLMarkers
        Get
            Return m_EOLMarker
        End Get
        Set(ByVal Value As ORCLEOLMarkers)
            m_EOLMarker = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>OPTIONS command to insert into control file</summary>
    ''' <remarks>Format: OPTIONS (SILENT = FEEDBACK, DIRECT = TRUE).</remarks>
    <Category("Data Settings"), Description("OPTIONS command to insert into control file (i.e. OPTIONS (SILENT = FEEDBACK, DIRECT = TRUE) (optional)"), _
     XmlIgnore()> _
    Public Property OPTIONS() As String
        Get
            Return m_Options
        End Get
        Set(ByVal Value As String)
            m_Options = Value
            SetDocChanged(True)
        End Set
    End Property

    ''' <summary>The string delimter character to use when a string is enclosed by (I.E. ")</summary>
    ''' <remarks>DO NOT ENTER A COMMA AS THIS WILL MESS UP MICROSoFT JET.</remarks>
    <Category("Data Settings"), Description("Optional character used to enclose strings in bulk load file"), _
     XmlIgnore()> _
    Public Property StringsEnclosedBy() As String
        Get
            Return m_StringsEnclosedBy
        End Get
        Set(ByVal Value As String)
            ' Nothing and empty are accepted and turn off string enclosure. Anything longer than
            ' one character is rejected, and the old value is kept.
            If Not Value Is Nothing AndAlso Value.Length > 1 Then
                MsgBox("Please enter a single character value (i.e. "")", MsgBoxStyle.OkOnly, "Warning")
            Else
                m_StringsEnclosedBy = Value
                SetDocChanged(True)
            End If
        End Set
    End Property

    ''' <summary>Name of the table to insert into</summary>
    <Category("Data Settings"), Description("Tablename to load data into"), _
     XmlIgnore()> _
    Public Property Tablename() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal Value As String)
            m_TableName = Value
            SetDocChanged(True)
        End Set
    End Property

End Class

''' <summary>
''' A flat, public-field copy of the settings, used for both XML and binary serialization of
''' ORCLCRObjectIcon.
''' </summary>
<Serializable()> Public Class xmlORCLCRObjectIcon
    Implements System.Runtime.Serialization.ISerializable

    Public ServerWaitTime As Integer
    Public m_TableName As String
    Public m_LoadType As ORCLCRObjectIcon.ORCLLoadTypes
    Public m_Filename As String
    Public m_StringsEnclosedBy As String
    Public m_TerminatedBy As ORCLCRObjectIcon.ORCLDelimiters    
    Public m_Command As String
    Public m_CommandLineArgs As String
    Public m_Options As String
    Public m_DateMask As String
    Public m_When As String
    Public m_EOLMarker As ORCLCRObjectIcon.ORCLEOLMarkers

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Each entry is read in its own Try, so an entry missing from saved data falls back to its
    ''' default instead of failing the whole object.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            ServerWaitTime = CType(info.GetValue("ServerWaitTime", GetType(System.Int32)), Integer)
        Catch ex As Exception
            ServerWaitTime = 600
        End Try

        Try
            m_TableName = CType(info.GetValue("m_TableName", GetType(System.String)), String)
        Catch ex As Exception
            m_TableName = ""
        End Try

        Try
            m_LoadType = CType(info.GetValue("m_LoadType", GetType(Integer)), ORCLCRObjectIcon.ORCLLoadTypes)
        Catch ex As Exception
            m_LoadType = ORCLCRObjectIcon.ORCLLoadTypes.APPEND
        End Try

        Try
            m_Filename = CType(info.GetValue("m_Filename", GetType(System.String)), String)
        Catch ex As Exception
            m_Filename = ""
        End Try

        Try
            m_StringsEnclosedBy = CType(info.GetValue("m_StringsEnclosedBy", GetType(System.String)), String)
        Catch ex As Exception
            m_StringsEnclosedBy = ""
        End Try

        Try
            m_TerminatedBy = CType(info.GetValue("m_TerminatedBy", GetType(Integer)), ORCLCRObjectIcon.ORCLDelimiters)
        Catch ex As Exception
            m_TerminatedBy = ORCLCRObjectIcon.ORCLDelimiters.Comma
        End Try

        Try
            m_Command = CType(info.GetValue("m_Command", GetType(System.String)), String)
        Catch ex As Exception
            m_Command = ""
        End Try

        Try
            m_CommandLineArgs = CType(info.GetValue("m_CommandLineArgs", GetType(System.String)), String)
        Catch ex As Exception
            m_CommandLineArgs = ""
        End Try

        Try
            m_Options = CType(info.GetValue("m_Options", GetType(System.String)), String)
        Catch ex As Exception
            m_Options = ""
        End Try

        Try
            m_DateMask = CType(info.GetValue("m_DateMask", GetType(System.String)), String)
        Catch ex As Exception
            m_DateMask = "YYYY-MM-DD HH24:MI:SS"
        End Try

        Try
            m_EOLMarker = CType(info.GetValue("m_EOLMarker", GetType(Integer)), ORCLCRObjectIcon.ORCLEOLMarkers)
        Catch ex As Exception
            m_EOLMarker = ORCLCRObjectIcon.ORCLEOLMarkers.DOS
        End Try

    End Sub

    Public Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("ServerWaitTime", ServerWaitTime)
        info.AddValue("m_TableName", m_TableName)
        ' Enum values are saved as their Int32 values, not their names.
        info.AddValue("m_LoadType", CInt(m_LoadType))
        info.AddValue("m_Filename", m_Filename)
        info.AddValue("m_StringsEnclosedBy", m_StringsEnclosedBy)
        info.AddValue("m_TerminatedBy", CInt(m_TerminatedBy))
        info.AddValue("m_Command", m_Command)
        info.AddValue("m_CommandLineArgs", m_CommandLineArgs)
        info.AddValue("m_Options", m_Options)
        info.AddValue("m_DateMask", m_DateMask)
        info.AddValue("m_EOLMarker", CInt(m_EOLMarker))
    End Sub

End Class

End Namespace
