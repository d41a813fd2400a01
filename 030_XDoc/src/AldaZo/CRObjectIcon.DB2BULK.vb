' Holds and edits the settings of a DB2 bulk-load target on the designer surface: connection
' details, pre- and post-load SQL, load, control and log file paths, delimiters and date formats.
' Each setting lives in a private field and is shown through an XmlIgnore property, so persistence
' goes through the public xmlDB2BulkCRObject holder instead. SyncronizeSerializedMembers copies
' the fields into that holder before binary or XML serialization, and InitializeSerializedMembers
' copies them back afterwards. Connection-related setters rebuild m_ConnectString and flag the
' owning XDocument as changed. The class also validates its settings into a warning list and
' builds connect strings and CREATE TABLE, INSERT/REPLACE and DROP TABLE text from ColumnLayout.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports XDoc.AldaZo.DB2BulkCRObjectIcon
Imports PelreTo.PririRia
Imports CRFs.CRStructure
Imports CRFs.UserException
Namespace AldaZo
    ''' <summary>
    ''' Supports two persistence routes: ISerializable (GetObjectData plus the SerializationInfo
    ''' constructor) and XmlSerializer (used by Clone). Both carry the settings only through the
    ''' xmlDB2BulkCRObject holder, because every settings property is marked XmlIgnore.
    ''' </summary>
    <Serializable()> _
    Public Class DB2BulkCRObjectIcon
        Inherits CRObjectIcon
        Implements ISerializable

#Region "variables"
        ''' <summary>
        ''' Runtime-only reference, set by the designer constructor or by SetExternalMembers. It is
        ''' XmlIgnore and is not copied into the holder, so a cloned or deserialized instance starts
        ''' with Nothing here until SetExternalMembers is called.
        ''' </summary>
        <XmlIgnore()> Public MyConnection As SmartConnection

        'xml serialized members variables
        Dim m_ServerWaitTime As Integer
        Dim m_UserName As String
        Dim m_Password As String
        Dim m_HiddenPassword As String
        Dim m_TableName As String
        Dim m_DNSName As String
        Dim m_Catalog As String
        Dim m_Server As String
        ''' <summary>
        ''' Picks the verb in BuildDB2INSERTSQLStmt: ClearThenInsert gives REPLACE INTO and anything
        ''' else gives INSERT INTO. Initialize starts it at InsertOnly and InitCacheProperties
        ''' switches it to ClearThenInsert.
        ''' </summary>
        Dim m_Action As DB2BulkActions
        ''' <summary>
        ''' Overwritten by every build method, including BuildViewableConnectString, so it holds
        ''' whichever form was built last, which may be the masked one. Code that needs the real
        ''' string should rebuild it first, as DB2ConnectString does.
        ''' </summary>
        Dim m_ConnectString As String
        Dim m_OtherConnectStringParams As String 'the rest of the connectstring params
        ''' <summary>
        ''' A non-blank value in either of these two fields makes UpdateDMLExists set DMLExists to
        ''' True.
        ''' </summary>
        Dim m_PreDML As String
        Dim m_PostDML As String
        Dim m_OnPreDMLFailure As DB2BulkPrePostActions
        Dim m_OnPostDMLFailure As DB2BulkPrePostActions
        ''' <summary>
        ''' Kept equal to m_VBNetDateFormat by the VBNetDateFormat setter, but DateTimeFormat can
        ''' still set it on its own.
        ''' </summary>
        Dim m_DateTimeFormat As String
        ''' <summary>
        ''' Starts at 7200 seconds (two hours). The property setter clamps negative values to 0, and
        ''' ValidateObject warns when the value is 0.
        ''' </summary>
        Dim m_CommandTimeout As Integer
        Dim m_PreTransactionSQL As String
        Dim m_PostTransactionSQL As String
        Dim m_CreateTableSQL As String
        Dim m_DropTable As Boolean
        ''' <summary>
        ''' The WorkingDirectory setter keeps a trailing backslash on any non-empty value so that
        ''' file names can be appended directly.
        ''' </summary>
        Dim m_WorkingDirectory As String
        Dim m_LoadFile As String
        Dim m_ControlFile As String
        Dim m_OutputLogFile As String
        Dim m_Command As String
        Dim m_CommandLineArgs As String
        Dim m_VBNetDateFormat As String
        Dim m_AutoTerminateOnError As DB2BulkAutoTerminateOnError
        Dim m_ColumnDelimiter As DB2BulkColumnDelimiters
        Dim m_FieldDelimiter As DB2BulkStringFieldDelimiters
        Dim m_DecimalCharacter As DB2BulkDecimalCharacters
        Dim m_RowCount As Integer
        Dim m_WarningCount As Integer
        Dim m_DB2DateFormat As String
        Dim m_DB2TimeFormat As String
        Dim m_DB2TimeStampFormat As String
        Dim m_DB2DumpFile As String

        ''' <summary>
        ''' Serializable mirror of every private setting. It must be non-Nothing whenever
        ''' SyncronizeSerializedMembers or InitializeSerializedMembers runs; Initialize creates it,
        ''' and the SerializationInfo constructor sets it to Nothing if the stored entry cannot be
        ''' read.
        ''' </summary>
        Public xmlDB2BulkCRObject As xmlDB2BulkCRObjectIcon
#End Region


#Region "Constructors"

        ''' <summary>
        ''' Designer-time constructor: the base call attaches the document and container, then the
        ''' connection and wait time are stored before Initialize resets all settings to their
        ''' defaults and wires the F4 and Selected handlers.
        ''' </summary>
        Sub New(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            Initialize()
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs when Clone deserializes. The
        ''' defaults set here are then replaced by InitializeSerializedMembers.
        ''' </summary>
        Sub New()
            MyBase.New()
            MyConnection = Nothing
            m_ServerWaitTime = 0
            Initialize()
        End Sub

        ''' <summary>
        ''' Binary deserialization constructor. It does not call Initialize, so the private fields
        ''' keep their type defaults (Nothing or 0) and the F4 and Selected handlers are not
        ''' attached here. The settings reach the fields only when InitializeSerializedMembers runs
        ''' later. Each entry is read inside its own Try, so a missing or unreadable entry leaves
        ''' that holder as Nothing instead of failing the whole load.
        ''' </summary>
        Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New()
            Try
                xmlDB2BulkCRObject = New xmlDB2BulkCRObjectIcon
                xmlDB2BulkCRObject = CType(info.GetValue("xmlDB2BulkCRObject", GetType(xmlDB2BulkCRObjectIcon)), xmlDB2BulkCRObjectIcon)
            Catch ex As Exception
                xmlDB2BulkCRObject = Nothing
            End Try
            Try
                xmlCRObjectIconObject = New xmlCRObjectIcon
                xmlCRObjectIconObject = CType(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
            Catch ex As Exception
                xmlCRObjectIconObject = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Writes the holder under the same key the SerializationInfo constructor reads back. The
        ''' holder is written as it stands, so it reflects the private fields only if
        ''' SyncronizeSerializedMembers has run beforehand.
        ''' </summary>
        Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("xmlDB2BulkCRObject", xmlDB2BulkCRObject)
            MyBase.Serialize(info, context)
        End Sub

        ''' <summary>
        ''' Makes a deep copy by an XML round trip. Fields are first pushed into the holder, Me is
        ''' serialized to a memory stream, the stream is rewound (otherwise Deserialize would start
        ''' reading at the end), and the result is deserialized. InitializeSerializedMembers then
        ''' moves the holder values into the copy's private fields. MyConnection, the document and
        ''' the container are not carried over, so the copy needs SetExternalMembers before use.
        ''' </summary>
        Function Clone() As DB2BulkCRObjectIcon
            Try
                Dim xmlSerializer As XmlSerializer
                xmlSerializer = New XmlSerializer(GetType(DB2BulkCRObjectIcon))
                Dim mstream As New System.IO.MemoryStream
                SyncronizeSerializedMembers()
                xmlSerializer.Serialize(mstream, Me)
                mstream.Seek(0, IO.SeekOrigin.Begin)
                Clone = CType(xmlSerializer.Deserialize(mstream), DB2BulkCRObjectIcon)
                Clone.InitializeSerializedMembers()
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Resets only the DML texts and the action. It neither refreshes DMLExists nor marks the
        ''' document changed, so UpdateDMLExists has to be called afterwards if the flag matters.
        ''' </summary>
        Public Sub InitCacheProperties()
            Me.m_PreDML = ""
            Me.m_PostDML = ""
            Me.m_Action = DB2BulkActions.ClearThenInsert
        End Sub

        ''' <summary>
        ''' Sets every setting to its default and creates an empty holder. Each call also adds the
        ''' F4 and Selected handlers again, and only the two non-serialization constructors call it,
        ''' which gives one set of handlers per instance.
        ''' </summary>
        Private Sub Initialize()
            m_UserName = ""
            m_Password = ""
            m_TableName = ""
            m_Server = ""
            m_Catalog = ""
            m_ConnectString = ""
            m_OtherConnectStringParams = ""
            m_Action = DB2BulkActions.InsertOnly
            m_PreDML = ""
            m_PostDML = ""
            m_OnPreDMLFailure = DB2BulkPrePostActions.AbortJob
            m_OnPostDMLFailure = DB2BulkPrePostActions.AbortJob
            ' These two are .NET format strings, in which MM means month.
            m_DateTimeFormat = "yyyy-MM-dd"
            m_VBNetDateFormat = "yyyy-MM-dd"
            ' 7200 seconds is two hours.
            m_CommandTimeout = 7200
            m_PreTransactionSQL = ""
            m_PostTransactionSQL = ""
            m_CreateTableSQL = ""
            m_DropTable = False
            m_DNSName = ""
            m_WorkingDirectory = ""
            m_LoadFile = ""
            m_ControlFile = ""
            m_OutputLogFile = ""
            m_Command = ""
            m_CommandLineArgs = ""
            m_AutoTerminateOnError = DB2BulkAutoTerminateOnError.On
            m_ColumnDelimiter = DB2BulkColumnDelimiters.Comma
            m_FieldDelimiter = DB2BulkStringFieldDelimiters.DoubleQuote
            m_DecimalCharacter = DB2BulkDecimalCharacters.Period
            m_RowCount = 0
            m_WarningCount = 0
            ' The DB2 formats are kept as separate strings with upper-case tokens in DB2 notation,
            ' so they are not interchangeable with the .NET formats above.
            m_DB2DateFormat = "YYYY-MM-DD"
            m_DB2TimeFormat = "HH:MM:SS"
            m_DB2TimeStampFormat = "YYYY-MM-DD HH:MM:SS"
            m_DB2DumpFile = ""
            ' A fresh holder gives SyncronizeSerializedMembers a target before any save or clone.
            xmlDB2BulkCRObject = New xmlDB2BulkCRObjectIcon

            AddHandler Me.CRObjectF4, AddressOf Me.DB2BulkCRObjectIcon_F4
            AddHandler Me.CRObjectSelected, AddressOf Me.DB2BulkCRObjectIcon_Selected

        End Sub

#End Region


#Region "object implementation"

        ''' <summary>
        ''' Skips the flag when no document is attached, as happens on cloned or deserialized
        ''' instances before SetExternalMembers has run.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not Me.XDocument Is Nothing Then
                Me.XDocument.DocumentChanged = Value
            End If
        End Sub

        ''' <summary>
        ''' Runs when the column layout changes. It marks the document dirty and refreshes the
        ''' property panel without the F4 focus flag. Failures while positioning or showing the
        ''' panel are swallowed, and a missing Container only skips the refresh.
        ''' </summary>
        Public Sub FileStructureChanged() Handles Me.FileStructureChange
            SetDocChanged(True)
            Try
                If Not Container Is Nothing Then
                    ' The panel is placed one third of the way along the container's right edge
                    ' and one fifth down its bottom edge. For example, Left 30 and Width 600 give
                    ' 630 / 3 = 210, and Top 20 and Height 480 give 500 / 5 = 100. CInt rounds any
                    ' fraction to the nearest integer.
                    Dim lLeft As Integer = CInt((Container.Left + Container.Width) / 3)
                    Dim lTop As Integer = CInt((Container.Top + Container.Height) / 5)
                    Me.XDocument.ShowProperties(False, CType(Me, Object), Name, lLeft, lTop)
                End If
            Catch ex As Exception
                'not important
            End Try
        End Sub

        ''' <summary>
        ''' Reattaches the runtime-only references after a clone or deserialization. The base
        ''' overload takes the document, container and image lists; then the connection and wait
        ''' time are stored, replacing the serialized wait time. DMLExists is recomputed last
        ''' because it is not derived during deserialization.
        ''' </summary>
        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As System.Windows.Forms.ImageList, ByVal SmallImageList As System.Windows.Forms.ImageList)
            SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            Me.UpdateDMLExists()
        End Sub

        ''' <summary>
        ''' DMLExists ends True if either text is non-blank. Nothing, "" and whitespace-only strings
        ''' all count as absent. For example, a PreDML of "   " with a PostDML of "DELETE FROM T"
        ''' gives True, and both blank gives False.
        ''' </summary>
        Public Sub UpdateDMLExists()
            Me.DMLExists = False
            If Not m_PreDML Is Nothing Then
                If Not m_PreDML.Trim = "" Then
                    Me.DMLExists = True
                End If
            End If
            If Not m_PostDML Is Nothing Then
                If Not m_PostDML.Trim = "" Then
                    Me.DMLExists = True
                End If
            End If
        End Sub

#End Region

#Region "xmlDB2BULKCRObjectIcon"
        ''' <summary>
        ''' Copies every private setting into the holder, then lets the base class sync its own
        ''' members. m_DNSName and MyConnection are not among them, so DataProvider and the
        ''' connection do not survive a save or a Clone. A new field must be added both here and in
        ''' InitializeSerializedMembers, or it will be silently dropped.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()

            xmlDB2BulkCRObject.m_ServerWaitTime = Me.m_ServerWaitTime
            xmlDB2BulkCRObject.m_UserName = Me.m_UserName
            xmlDB2BulkCRObject.m_Password = Me.m_Password
            xmlDB2BulkCRObject.m_HiddenPassword = Me.m_HiddenPassword
            xmlDB2BulkCRObject.m_TableName = Me.m_TableName
            xmlDB2BulkCRObject.m_Server = Me.m_Server
            xmlDB2BulkCRObject.m_Catalog = Me.m_Catalog
            xmlDB2BulkCRObject.m_Action = Me.m_Action
            xmlDB2BulkCRObject.m_ConnectString = Me.m_ConnectString
            xmlDB2BulkCRObject.m_OtherConnectStringParams = Me.m_OtherConnectStringParams
            xmlDB2BulkCRObject.m_PreDML = Me.m_PreDML
            xmlDB2BulkCRObject.m_PostDML = Me.m_PostDML
            xmlDB2BulkCRObject.m_OnPreDMLFailure = Me.m_OnPreDMLFailure
            xmlDB2BulkCRObject.m_OnPostDMLFailure = Me.m_OnPostDMLFailure
            xmlDB2BulkCRObject.m_DateTimeFormat = Me.m_DateTimeFormat
            xmlDB2BulkCRObject.m_CommandTimeout = Me.m_CommandTimeout
            xmlDB2BulkCRObject.m_PreTransactionSQL = Me.m_PreTransactionSQL
            xmlDB2BulkCRObject.m_PostTransactionSQL = Me.m_PostTransactionSQL
            xmlDB2BulkCRObject.m_CreateTableSQL = Me.m_CreateTableSQL
            xmlDB2BulkCRObject.m_DropTable = Me.m_DropTable
            xmlDB2BulkCRObject.m_VBNetDateFormat = Me.m_VBNetDateFormat
            xmlDB2BulkCRObject.m_WorkingDirectory = Me.m_WorkingDirectory
            xmlDB2BulkCRObject.m_LoadFile = Me.m_LoadFile
            xmlDB2BulkCRObject.m_ControlFile = Me.m_ControlFile
            xmlDB2BulkCRObject.m_OutputLogFile = Me.m_OutputLogFile
            xmlDB2BulkCRObject.m_Command = Me.m_Command
            xmlDB2BulkCRObject.m_CommandLineArgs = Me.m_CommandLineArgs
            xmlDB2BulkCRObject.m_AutoTerminateOnError = Me.m_AutoTerminateOnError
            xmlDB2BulkCRObject.m_ColumnDelimiter = Me.m_ColumnDelimiter
            xmlDB2BulkCRObject.m_FieldDelimiter = Me.m_FieldDelimiter
            xmlDB2BulkCRObject.m_DecimalCharacter = Me.m_DecimalCharacter
            xmlDB2BulkCRObject.m_RowCount = Me.m_RowCount
            xmlDB2BulkCRObject.m_WarningCount = Me.m_WarningCount
            xmlDB2BulkCRObject.m_DB2DateFormat = Me.m_DB2DateFormat
            xmlDB2BulkCRObject.m_DB2TimeFormat = Me.m_DB2TimeFormat
            xmlDB2BulkCRObject.m_DB2TimeStampFormat = Me.m_DB2TimeStampFormat
            xmlDB2BulkCRObject.m_DB2DumpFile = Me.m_DB2DumpFile

            MyBase.SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' The exact reverse of SyncronizeSerializedMembers, field for field, followed by the base
        ''' class. It needs a non-Nothing holder, so after a binary load whose holder entry failed
        ''' to read, this call raises an error instead of restoring defaults.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            m_ServerWaitTime = xmlDB2BulkCRObject.m_ServerWaitTime
            m_UserName = xmlDB2BulkCRObject.m_UserName
            m_Password = xmlDB2BulkCRObject.m_Password
            m_HiddenPassword = xmlDB2BulkCRObject.m_HiddenPassword
            m_TableName = xmlDB2BulkCRObject.m_TableName
            m_Server = xmlDB2BulkCRObject.m_Server
            m_Catalog = xmlDB2BulkCRObject.m_Catalog
            m_Action = xmlDB2BulkCRObject.m_Action
            m_ConnectString = xmlDB2BulkCRObject.m_ConnectString
            m_OtherConnectStringParams = xmlDB2BulkCRObject.m_OtherConnectStringParams
            m_PreDML = xmlDB2BulkCRObject.m_PreDML
            m_PostDML = xmlDB2BulkCRObject.m_PostDML
            m_OnPreDMLFailure = xmlDB2BulkCRObject.m_OnPreDMLFailure
            m_OnPostDMLFailure = xmlDB2BulkCRObject.m_OnPostDMLFailure
            m_DateTimeFormat = xmlDB2BulkCRObject.m_DateTimeFormat
            m_CommandTimeout = xmlDB2BulkCRObject.m_CommandTimeout
            m_PreTransactionSQL = xmlDB2BulkCRObject.m_PreTransactionSQL
            m_PostTransactionSQL = xmlDB2BulkCRObject.m_PostTransactionSQL
            m_CreateTableSQL = xmlDB2BulkCRObject.m_CreateTableSQL
            m_DropTable = xmlDB2BulkCRObject.m_DropTable
            m_VBNetDateFormat = xmlDB2BulkCRObject.m_VBNetDateFormat
            m_WorkingDirectory = xmlDB2BulkCRObject.m_WorkingDirectory
            m_LoadFile = xmlDB2BulkCRObject.m_LoadFile
            m_ControlFile = xmlDB2BulkCRObject.m_ControlFile
            m_OutputLogFile = xmlDB2BulkCRObject.m_OutputLogFile
            m_Command = xmlDB2BulkCRObject.m_Command
            m_CommandLineArgs = xmlDB2BulkCRObject.m_CommandLineArgs
            m_AutoTerminateOnError = xmlDB2BulkCRObject.m_AutoTerminateOnError
            m_ColumnDelimiter = xmlDB2BulkCRObject.m_ColumnDelimiter
            m_FieldDelimiter = xmlDB2BulkCRObject.m_FieldDelimiter
            m_DecimalCharacter = xmlDB2BulkCRObject.m_DecimalCharacter
            m_RowCount = xmlDB2BulkCRObject.m_RowCount
            m_WarningCount = xmlDB2BulkCRObject.m_WarningCount
            m_DB2DateFormat = xmlDB2BulkCRObject.m_DB2DateFormat
            m_DB2TimeFormat = xmlDB2BulkCRObject.m_DB2TimeFormat
            m_DB2TimeStampFormat = xmlDB2BulkCRObject.m_DB2TimeStampFormat
            m_DB2DumpFile = xmlDB2BulkCRObject.m_DB2DumpFile

            MyBase.InitializeSerializedMembers()
        End Sub

#End Region

#Region "general purpose methods"

        ''' <summary>
        ''' Collects ValidationWarningClass entries, each marked as Warning or Error and tagged with
        ''' "Name (Alias)". Checks do not stop early, so one call reports every problem found. It
        ''' returns Nothing rather than an empty list when nothing is wrong, so callers test for
        ''' Nothing. IsOutput adds the write-flag check at the end.
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As System.Collections.ArrayList
            Dim lvalidation As New System.Collections.ArrayList
            ' A missing or empty column layout is only a warning here. With IsOutput set, an empty
            ' (non-Nothing) layout also triggers the write-flag error further down.
            If Me.ColumnLayout Is Nothing OrElse Me.ColumnLayout.Count = 0 Then
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Warning
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "DB2BULK"
                wc.Comment = "No columns are defined for this object in the ColumnLayout property"
                lvalidation.Add(wc)
            End If

            ' Nothing and blank are reported with the same Error. The nested test keeps Trim from
            ' being called on Nothing.
            If Not m_Server Is Nothing Then
                If m_Server.Trim = "" Then
                    Dim wc As New ValidationWarningClass
                    wc.WarningType = ValidationWarningClass.WarningTypes.Error
                    wc.ObjectName = Name & " (" & [Alias] & ")"
                    wc.ObjectType = "DB2BULK"
                    wc.Comment = "No Server is defined for this object"
                    lvalidation.Add(wc)
                End If
            Else
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "DB2BULK"
                wc.Comment = "No Server is defined for this object"
                lvalidation.Add(wc)
            End If


            If Not m_TableName Is Nothing Then
                If m_TableName.Trim = "" Then
                    Dim wc As New ValidationWarningClass
                    wc.WarningType = ValidationWarningClass.WarningTypes.Error
                    wc.ObjectName = Name & " (" & [Alias] & ")"
                    wc.ObjectType = "DB2BULK"
                    wc.Comment = "No Table name has been defined"
                    lvalidation.Add(wc)
                End If
            Else
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "DB2BULK"
                wc.Comment = "No Table name has been defined"
                lvalidation.Add(wc)
            End If

            If Me.Alias.Trim = "" Then
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "DB2BULK"
                wc.Comment = "Alias cannot be null"
                lvalidation.Add(wc)
            End If

            If Me.Name.Trim = "" Then
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "DB2BULK"
                wc.Comment = "Object Name property cannot be null"
                lvalidation.Add(wc)
            End If

            Try
                ' Because the CommandTimeout setter turns negative input into 0, zero is the only
                ' non-positive value that can arrive through the property.
                If m_CommandTimeout = 0 Then
                    Dim wc As New ValidationWarningClass
                    wc.WarningType = ValidationWarningClass.WarningTypes.Warning
                    wc.ObjectName = Name & " (" & [Alias] & ")"
                    wc.ObjectType = "DB2BULK"
                    wc.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                    lvalidation.Add(wc)
                End If
            Catch ex As Exception
            End Try

            ' Validation normalizes a Nothing working directory to "" in the field itself, so this
            ' method can change the object's state.
            If m_WorkingDirectory Is Nothing Then
                m_WorkingDirectory = ""
            End If

            If m_WorkingDirectory.Trim = "" Then
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "DB2BULK"
                wc.Comment = "Working Directory is a required property"
                lvalidation.Add(wc)
            End If

            ' From here on the ObjectType text is "DB2Bulk", while the checks above use "DB2BULK".
            If m_LoadFile.Trim = "" Then
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "DB2Bulk"
                wc.Comment = "Load File is a required property"
                lvalidation.Add(wc)
            End If

            If m_ControlFile.Trim = "" Then
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "DB2Bulk"
                wc.Comment = "Control File is a required property"
                lvalidation.Add(wc)
            End If


            If m_OutputLogFile.Trim = "" Then
                Dim wc As New ValidationWarningClass
                wc.WarningType = ValidationWarningClass.WarningTypes.Error
                wc.ObjectName = Name & " (" & [Alias] & ")"
                wc.ObjectType = "DB2Bulk"
                wc.Comment = "Output Log File is a required property"
                lvalidation.Add(wc)
            End If


            ' lflg stays True only if no column has ShouldWrite set. For example, flags False,
            ' False give the error; False, True clear it. A non-Nothing but empty layout also
            ' leaves lflg True and so produces the error. A Nothing layout skips the check.
            Try
                If IsOutput Then
                    Dim lflg As Boolean = True
                    Dim lfilestruc As FileStructure
                    If Not Me.ColumnLayout Is Nothing Then
                        For Each lfilestruc In Me.ColumnLayout
                            If lfilestruc.ShouldWrite Then lflg = False
                        Next
                        If lflg Then
                            Dim vwc As New ValidationWarningClass
                            vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                            vwc.ObjectName = Name & " (" & [Alias] & ")"
                            vwc.ObjectType = "DB2Bulk"
                            vwc.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                            lvalidation.Add(vwc)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' not needed
            End Try

            ' An empty result is turned into Nothing, which callers read as "valid".
            If lvalidation.Count = 0 Then
                lvalidation = Nothing
            End If
            Return lvalidation
        End Function

        ''' <summary>
        ''' Gives the enum member name, for example "ClearThenInsert" or "InsertOnly".
        ''' </summary>
        Public Function GetActionAsString() As String
            Return m_Action.ToString
        End Function

        ''' <summary>
        ''' No conversions are offered. Each call returns a new empty list, never Nothing.
        ''' </summary>
        Public Function GetCapableConversions() As System.Collections.ArrayList
            Dim lconversions As New ArrayList
            Return lconversions
        End Function

        ''' <summary>
        ''' Hands the stored connection parts back through ByRef parameters. sDataSource is always
        ''' set to "" and the result is always True, so callers cannot use the return value to
        ''' detect missing settings.
        ''' </summary>
        Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, _
                                            ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
            sTblName = m_TableName
            sDataSource = ""
            sUser = m_UserName
            sPwd = m_Password
            sCatalog = m_Catalog
            sOtherParams = m_OtherConnectStringParams
            sServer = m_Server
            Return True
        End Function

        ''' <summary>
        ''' Stores the parts and rebuilds m_ConnectString. sDataSource is accepted but not stored,
        ''' and the result is always True.
        ''' </summary>
        Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, _
                                            ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
            m_TableName = sTblName
            m_UserName = sUser
            m_Password = sPwd
            m_Catalog = sCatalog
            m_OtherConnectStringParams = sOtherParams
            m_Server = sServer
            BuildConnectString()
            Return True
        End Function

        ''' <summary>
        ''' Server is always written, even when blank, while UID, PWD and Database appear only when
        ''' non-blank; extra parameters are appended last. ForCode doubles every double quote in the
        ''' extra parameters, and ForInternal appends them as typed. For example, server db1, user
        ''' u, blank password, database SAMPLE and extras Opt="a b" give, in ForCode form:
        ''' Server=db1;UID=u;Database=SAMPLE;Opt=""a b"". The result is also stored in
        ''' m_ConnectString.
        ''' </summary>
        Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
            'Format:
            '        Server=<ServerName>;
            '        UID=<UserName>;
            '        PWD=<Password>;
            '        Database=<DatabaseName>;
            '        <Other Connection String Options If Any>;

            Dim buff As String = ""

            buff = buff + "Server=" + m_Server

            If Not m_UserName Is Nothing AndAlso Not m_UserName.Trim = "" Then
                buff = buff + ";UID=" + m_UserName
            End If

            If Not m_Password Is Nothing AndAlso Not m_Password.Trim = "" Then
                buff = buff + ";PWD=" + m_Password
            End If
            If Not m_Catalog Is Nothing AndAlso Not Trim(m_Catalog) = "" Then buff = buff & ";Database=" & m_Catalog

            If Not m_OtherConnectStringParams Is Nothing Then
                If Not m_OtherConnectStringParams.Trim = "" Then
                    If ct = ConnectStringTypes.ForCode Then
                        Dim temp As String
                        ' The InStr test only skips the Replace when no quote is present; either
                        ' branch yields the same text.
                        If InStr(m_OtherConnectStringParams, """") > 0 Then
                            temp = m_OtherConnectStringParams.Replace("""", """""") 'replace  " with ""
                        Else
                            temp = m_OtherConnectStringParams
                        End If
                        buff = buff & ";" & temp

                    Else
                        buff = buff & ";" & m_OtherConnectStringParams
                    End If
                End If
            End If
            m_ConnectString = buff
            Return m_ConnectString
        End Function

        ''' <summary>
        ''' Builds the ForCode form into m_ConnectString. The value returned is m_LoadFile, not the
        ''' connect string, so callers that need the string read m_ConnectString or DB2ConnectString
        ''' instead.
        ''' </summary>
        Public Function BuildConnectString() As String
            _BuildConnectString(ConnectStringTypes.ForCode)
            Return m_LoadFile
        End Function

        ''' <summary>
        ''' Returns the ForInternal form, with the extra parameters unchanged; it also overwrites
        ''' m_ConnectString.
        ''' </summary>
        Public Function BuildConnectStringInternal() As String
            Return _BuildConnectString(ConnectStringTypes.ForInternal)
        End Function

        ''' <summary>
        ''' Builds the string for display only, yet it still overwrites m_ConnectString with the
        ''' masked text. Unlike the ForCode build, quotes in the extra parameters are not doubled
        ''' here.
        ''' </summary>
        Public Function BuildViewableConnectString() As String
            'Same format as _BuildConnectString, with the password masked

            Dim lHiddenPwd As String
            Dim i As Integer
            Dim buff As String = ""

            lHiddenPwd = ""
            ' One asterisk per password character, so "abc1" shows as "****". A whitespace-only
            ' password is still counted here but is then left out by the PWD check below.
            If Not m_Password Is Nothing AndAlso m_Password.Length > 0 Then
                For i = 0 To m_Password.Length - 1
                    lHiddenPwd = lHiddenPwd & "*"
                Next
            End If

            buff = buff + "Server=" + m_Server

            If Not m_UserName Is Nothing AndAlso Not m_UserName.Trim = "" Then
                buff = buff + ";UID=" + m_UserName
            End If

            If Not m_Password Is Nothing AndAlso Not m_Password.Trim = "" Then
                buff = buff + ";PWD=" + lHiddenPwd
            End If
            If Not m_Catalog Is Nothing AndAlso Not Trim(m_Catalog) = "" Then buff = buff & ";Database=" & m_Catalog
            If Not m_OtherConnectStringParams Is Nothing Then
                If Not m_OtherConnectStringParams.Trim = "" Then
                    buff = buff + ";" + m_OtherConnectStringParams
                End If
            End If

            m_ConnectString = buff
            Return m_ConnectString
        End Function


        ''' <summary>
        ''' Opens the property panel with the focus flag True, at the same position formula as
        ''' FileStructureChanged. Neither this handler nor the Selected one checks Container or
        ''' catches errors, so both need Container and XDocument to be set.
        ''' </summary>
        Private Sub DB2BulkCRObjectIcon_F4()
            Dim lLeft As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim lTop As Integer = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(True, CType(Me, Object), Name, lLeft, lTop)
        End Sub

        ''' <summary>
        ''' Same as the F4 handler but with the focus flag False, matching the refresh done in
        ''' FileStructureChanged.
        ''' </summary>
        Private Sub DB2BulkCRObjectIcon_Selected()
            Dim lLeft As Integer = CInt((Container.Left + Container.Width) / 3)
            Dim lTop As Integer = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(False, CType(Me, Object), Name, lLeft, lTop)
        End Sub

        ''' <summary>
        ''' When the document option is set, shows the column layout editor modally with the
        ''' document's current roles and disposes it once it closes. Otherwise it behaves exactly
        ''' like pressing F4.
        ''' </summary>
        Private Sub DB2BulkCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CRObjectDblClick
            If Me.XDocument.DblClickObjectOpensColumnLayout Then
                'User requested that double-clicking object opens column layout
                Dim lcurroles As System.Collections.ArrayList = Me.XDocument.CurrentRoles
                Dim sfrmFileStruct As New FileStructureForm(CType(Me, Object), lcurroles)
                sfrmFileStruct.ShowDialog()
                sfrmFileStruct.Dispose()
                sfrmFileStruct = Nothing
            Else
                'Normal behaviour
                Me.DB2BulkCRObjectIcon_F4()
            End If
        End Sub

#End Region

#Region "functions for SQL Statement building"
        ''' <summary>
        ''' Includes every column, whatever its ShouldWrite flag, with each definition produced by
        ''' FileStructure for the "IBM DB2" type set. Columns are separated by ", ". For example,
        ''' table T with definitions "A INT" and "B CHAR(10)" gives "CREATE TABLE T( A INT, B
        ''' CHAR(10)  );". A Nothing layout gives "CREATE TABLE T(   );".
        ''' </summary>
        Public Function GenerateCreateTable(ByVal tbl As String) As String
            Dim Delimiter As String = " "
            Dim FirstColumn As Boolean = True
            Dim ReturnString As String = "CREATE TABLE " & tbl & "(" & Delimiter
            Dim fs As FileStructure, dtm As DBTypeMappingFunctions = New DBTypeMappingFunctions
            If Not Me.ColumnLayout Is Nothing Then
                For Each fs In Me.ColumnLayout
                    Dim TempDelim As String
                    If FirstColumn Then
                        FirstColumn = False
                        TempDelim = ""
                    Else
                        TempDelim = "," & Delimiter
                        ReturnString = ReturnString & TempDelim
                    End If
                    ReturnString = ReturnString & fs.GetCreateTableDefinition(dtm.DBTypes.GetTypes("IBM DB2"))
                Next
            End If

            ReturnString = ReturnString & " " & Delimiter & ");"
            Return ReturnString

        End Function


        ''' <summary>
        ''' Numbers the written columns consecutively from 1; skipped columns do not use up a
        ''' number. For example, ShouldWrite flags True, False, True give "1, 2". No separator comes
        ''' before the first number. ColumnLayout must not be Nothing, because the loop enumerates
        ''' it directly.
        ''' </summary>
        Public Function BuildMethodFieldNumbers() As String
            Dim ReturnString As String = ""
            Dim FirstColumn As Boolean = True
            Dim Column As CRFs.CRStructure.FileStructure
            Dim TempDelim As String = ""
            Dim FieldNumber As Integer = 1
            For Each Column In Me.ColumnLayout
                If Column.ShouldWrite Then
                    If FirstColumn Then
                        FirstColumn = False
                    Else : TempDelim = ", "
                    End If
                    ReturnString = ReturnString & TempDelim & FieldNumber.ToString
                    FieldNumber += 1
                End If
            Next
            Return ReturnString
        End Function

        ''' <summary>
        ''' Produces only the statement head and column list, with no VALUES or SELECT part.
        ''' ClearThenInsert selects REPLACE INTO and any other action selects INSERT INTO. For
        ''' example, table T with columns a (written), b (not written) and c (written) under
        ''' ClearThenInsert gives "REPLACE INTO T (a, c)". The opening parenthesis is added at the
        ''' first written column. ColumnLayout must not be Nothing.
        ''' </summary>
        Public Function BuildDB2INSERTSQLStmt() As String
            Dim ReturnString As String = "", FirstColumn As Boolean = True, Column As CRFs.CRStructure.FileStructure, TempDelim As String = ""
            Dim Delimiter As String = " "
            If Me.m_Action = DB2BulkActions.ClearThenInsert Then
                ReturnString = "REPLACE INTO " & Me.m_TableName & Delimiter
            Else
                ReturnString = "INSERT INTO " & Me.m_TableName & Delimiter
            End If

            For Each Column In Me.ColumnLayout
                If Column.ShouldWrite Then
                    If FirstColumn Then
                        FirstColumn = False
                        ReturnString = ReturnString & "("
                    Else : TempDelim = ", "
                    End If
                    ReturnString = ReturnString & TempDelim & Column.ActualColumnName
                End If
            Next
            ReturnString = ReturnString & ")"
            Return ReturnString
        End Function


#End Region
#Region "public properties"
        ''' <summary>
        ''' Exposes the runtime connection. Browsable(False) keeps it off the property grid and
        ''' XmlIgnore keeps it out of XML.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> Public ReadOnly Property Connection() As SmartConnection
            Get
                Return MyConnection
            End Get
        End Property
        ''' <summary>
        ''' Backed by the same field that constructors and SetExternalMembers set. The holder
        ''' carries it, not this property.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> Public Property WaitTime() As Integer
            Get
                Return m_ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                m_ServerWaitTime = Value
            End Set
        End Property
        ''' <summary>
        ''' Like the other connection setters, this one rebuilds m_ConnectString in ForCode form and
        ''' marks the document dirty.
        ''' </summary>
        <XmlIgnore(), Category("Connection Settings"), Description("Other Connect String Parameters, see DB2 Documentation for additional DB2-specific options")> _
        Public Property ConnectStringOtherParams() As String
            Get
                Return m_OtherConnectStringParams
            End Get
            Set(ByVal Value As String)
                m_OtherConnectStringParams = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Stores m_DNSName, which none of the build methods read, so the rebuild here leaves the
        ''' string content unchanged. The field is also not copied into the holder.
        ''' </summary>
        <Category("Data Settings"), XmlIgnore(), Browsable(False)> _
        Public Property DataProvider() As String
            Get
                Return m_DNSName
            End Get
            Set(ByVal Value As String)
                m_DNSName = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property


        ''' <summary>
        ''' Negative input is clamped, so setting -5 stores 0, which ValidateObject then reports as
        ''' a warning.
        ''' </summary>
        <XmlIgnore(), Category("Connection Settings"), Description("Max seconds to wait for a command to complete")> _
        Public Property CommandTimeout() As Integer
            Get
                Return m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                If Value < 0 Then Value = 0
                m_CommandTimeout = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Changing the text does not refresh DMLExists; that happens only when UpdateDMLExists
        ''' runs, for example through SetExternalMembers.
        ''' </summary>
        <XmlIgnore(), Category("SQL"), Description("Before this object executes it will run this SQL Statement (insert, update, delete...)"), Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property PreDML() As String
            Get
                Return m_PreDML
            End Get
            Set(ByVal Value As String)
                m_PreDML = Value
                SetDocChanged(True)
            End Set
        End Property


        <XmlIgnore(), Category("SQL"), Description("After this object executes it will run this SQL Statement (insert, update, delete...)"), Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property PostDML() As String
            Get
                Return m_PostDML
            End Get
            Set(ByVal Value As String)
                m_PostDML = Value
                SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore(), Category("Data Settings"), Browsable(False)> _
        Public Property PreTransactionSQL() As String
            Get
                Return m_PreTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PreTransactionSQL = Value
                SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore(), Category("Data Settings"), Browsable(False)> _
        Public Property PostTransactionSQL() As String
            Get
                Return m_PostTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PostTransactionSQL = Value
                SetDocChanged(True)
            End Set
        End Property


        ''' <summary>
        ''' Holds the chosen AbortJob or ContinueOn value; Initialize sets both failure actions to
        ''' AbortJob.
        ''' </summary>
        <XmlIgnore(), Category("SQL"), Description("Action to take if PreDML Statement fails")> _
        Public Property OnPreDMLFailure() As DB2BulkPrePostActions
            Get
                Return m_OnPreDMLFailure
            End Get
            Set(ByVal Value As DB2BulkPrePostActions)
                m_OnPreDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property


        <XmlIgnore(), Category("SQL"), Description("Action to take if PostDML Statement fails")> _
        Public Property OnPostDMLFailure() As DB2BulkPrePostActions
            Get
                Return m_OnPostDMLFailure
            End Get
            Set(ByVal Value As DB2BulkPrePostActions)
                m_OnPostDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' The getter turns a Nothing value into "", so readers always get a string.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> _
        Public Property [CreateTable]() As String
            Get
                If m_CreateTableSQL Is Nothing Then m_CreateTableSQL = ""
                Return m_CreateTableSQL
            End Get
            Set(ByVal Value As String)
                m_CreateTableSQL = Value
                SetDocChanged(True)
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> Public Property [DropTable]() As Boolean
            Get
                Return m_DropTable
            End Get
            Set(ByVal Value As Boolean)
                m_DropTable = Value
                SetDocChanged(True)
            End Set
        End Property
        ''' <summary>
        ''' Gives "DROP TABLE " followed by m_TableName when DropTable is True, for example "DROP
        ''' TABLE T", and "" otherwise. A blank table name yields "DROP TABLE " with nothing after
        ''' it.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> Public ReadOnly Property GetDropTableStatement() As String
            Get
                If m_DropTable Then
                    Return "DROP TABLE " & m_TableName
                Else
                    Return ""
                End If
            End Get
        End Property

        ''' <summary>
        ''' Reads and stores only the user name. The password is held by the separate Password
        ''' property, which is hidden from the grid.
        ''' </summary>
        <XmlIgnore(), Category("Connection Settings"), Description("Username and Password used to connect to the data source"), Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property SignOn() As String
            Get
                Return m_UserName
            End Get
            Set(ByVal Value As String)
                m_UserName = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Browsable(False)> Public Property Password() As String
            Get
                Return m_Password
            End Get
            Set(ByVal Value As String)
                m_Password = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Description("Database Server name"), Category("Connection Settings")> Public Property Server() As String
            Get
                Return m_Server
            End Get
            Set(ByVal Value As String)
                m_Server = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore(), Description("Database if applicable"), Category("Connection Settings")> Public Property Database() As String
            Get
                Return m_Catalog
            End Get
            Set(ByVal Value As String)
                m_Catalog = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property


        ''' <summary>
        ''' Changing the table does not rebuild the connect string, because the table is not part of
        ''' it. It does feed the INSERT/REPLACE and DROP TABLE text.
        ''' </summary>
        <XmlIgnore(), Description("Database Table name"), Category("Bulk Load Settings"), Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property TableName() As String
            Get
                Return m_TableName
            End Get
            Set(ByVal Value As String)
                m_TableName = Value
                SetDocChanged(True)
            End Set
        End Property
        ''' <summary>
        ''' In this class the action only chooses between REPLACE INTO and INSERT INTO in
        ''' BuildDB2INSERTSQLStmt.
        ''' </summary>
        <XmlIgnore(), Description("ClearThenInsert will automatically clear out the destination table, then Fastload the data.  InsertOnly will FastLoad the data into a temporary load table (TempLoadTableName), then insert the records into the output table via a INSERT INTO...SELECT FROM statement"), Category("Bulk Load Settings")> Public Property Action() As DB2BulkActions
            Get
                Return m_Action
            End Get
            Set(ByVal Value As DB2BulkActions)
                m_Action = Value
                SetDocChanged(True)
            End Set

        End Property
        ''' <summary>
        ''' Every grid read rebuilds the masked string and leaves it in m_ConnectString.
        ''' </summary>
        <XmlIgnore(), Description("Connect String used for this Data Object"), Category("Connection Settings")> Public ReadOnly Property ConnectString() As String
            Get
                Return BuildViewableConnectString()
            End Get
        End Property
        ''' <summary>
        ''' Rebuilds the ForCode form before returning, so a masked value left in m_ConnectString by
        ''' ConnectString is never returned here.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> Public ReadOnly Property DB2ConnectString() As String
            Get
                BuildConnectString()
                Return m_ConnectString
            End Get
        End Property
        ''' <summary>
        ''' Also overwritten whenever VBNetDateFormat is set, so a value set here lasts only until
        ''' the next VBNetDateFormat assignment.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> Public Property DateTimeFormat() As String
            Get
                Return m_DateTimeFormat
            End Get
            Set(ByVal Value As String)
                m_DateTimeFormat = Value
                SetDocChanged(True)
            End Set
        End Property

        ''' <summary>
        ''' Sets both the .NET date format and DateTimeFormat to the same value.
        ''' </summary>
        <XmlIgnore(), Description("VB.NET date format specifier for incoming DateTime type columns.  If a value is given, all DateTime type data will automatically be formatted before being written."), Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor)), Category("Bulk Load Settings")> Public Property VBNetDateFormat() As String
            Get
                Return m_VBNetDateFormat
            End Get
            Set(ByVal Value As String)
                m_VBNetDateFormat = Value
                m_DateTimeFormat = m_VBNetDateFormat
                SetDocChanged(True)
            End Set
        End Property
        ''' <summary>
        ''' Always reads False, and the setter discards its value, so assignments have no effect.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> Public Property UseStoredProcedures() As Boolean
            Get
                Return False
            End Get
            Set(ByVal Value As Boolean)
                'nothing
            End Set

        End Property
        ''' <summary>
        ''' From here down the setters only store their value; they neither rebuild the connect
        ''' string nor mark the document as changed.
        ''' </summary>
        <XmlIgnore(), Browsable(False)> Public Property Command() As String
            Get
                Return m_Command
            End Get
            Set(ByVal Value As String)
                m_Command = Value
            End Set
        End Property

        <XmlIgnore(), Browsable(False)> Public Property CommandLineArgs() As String
            Get
                Return m_CommandLineArgs
            End Get

            Set(ByVal Value As String)
                m_CommandLineArgs = Value
            End Set
        End Property

        <XmlIgnore(), Description("The full path and file name of the load file.  This file is automatically generated and contains the raw data to be loaded into DB2."), Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor)), Category("Bulk Load Settings"), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), NotifyParentProperty(True)> Public Property LoadFile() As String
            Get
                Return m_LoadFile
            End Get

            Set(ByVal Value As String)
                m_LoadFile = Value
            End Set
        End Property
        <XmlIgnore(), Description("DB2 Load control file (filename only).  This file is automatically generated and contains all of the LOAD commands necessary to run this job."), Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor)), Category("Bulk Load Settings"), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), NotifyParentProperty(True)> Public Property ControlFile() As String
            Get
                Return m_ControlFile
            End Get

            Set(ByVal Value As String)
                m_ControlFile = Value
            End Set
        End Property

        <XmlIgnore(), Description("DB2 LOAD output log file (filename only).  This file is automatically generated and will contain the output log information from DB2 LOAD"), Editor(GetType(UITypeSelectFilePathEditor), GetType(System.Drawing.Design.UITypeEditor)), Category("Bulk Load Settings"), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), NotifyParentProperty(True)> Public Property OutputLogFile() As String
            Get
                Return m_OutputLogFile
            End Get

            Set(ByVal Value As String)
                m_OutputLogFile = Value
            End Set
        End Property
        ''' <summary>
        ''' A trailing backslash is added when missing, so "C:\load" is stored as "C:\load\", while
        ''' "C:\load\" and "" are stored unchanged. A Nothing value compares equal to "" in VB and
        ''' is therefore stored as Nothing.
        ''' </summary>
        <XmlIgnore(), Description("Working directory where the control file and log files will be generated, and where DB2 LOAD will be run from."), Editor(GetType(UITypeSelectPathEditor), GetType(System.Drawing.Design.UITypeEditor)), Category("Bulk Load Settings"), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), NotifyParentProperty(True)> Public Property WorkingDirectory() As String
            Get
                Return m_WorkingDirectory
            End Get

            Set(ByVal Value As String)
                m_WorkingDirectory = Value
                If m_WorkingDirectory <> "" AndAlso Not m_WorkingDirectory(m_WorkingDirectory.Length - 1) = "\" Then
                    m_WorkingDirectory = m_WorkingDirectory & "\"
                End If
            End Set
        End Property
        <XmlIgnore(), Description("Auto terminate the Bulk load operation when an error occurs"), NotifyParentProperty(True), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), Category("Bulk Load Settings")> _
        Public Property AutoTerminateOnError() As DB2BulkAutoTerminateOnError
            Get
                Return m_AutoTerminateOnError
            End Get
            Set(ByVal Value As DB2BulkAutoTerminateOnError)
                m_AutoTerminateOnError = Value
            End Set

        End Property
        ''' <summary>
        ''' The property name is spelled ColumnDelimter and is the name callers and the grid use;
        ''' the backing field is m_ColumnDelimiter.
        ''' </summary>
        <XmlIgnore(), Description("Column delimiter character to use in the bulk load file"), NotifyParentProperty(True), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), Category("Bulk Load Settings")> _
        Public Property ColumnDelimter() As DB2BulkColumnDelimiters
            Get
                Return m_ColumnDelimiter
            End Get
            Set(ByVal Value As DB2BulkColumnDelimiters)
                m_ColumnDelimiter = Value
            End Set

        End Property
        ''' <summary>
        ''' Stored in m_FieldDelimiter, which is the field name used in the holder as well.
        ''' </summary>
        <XmlIgnore(), Description("Character to use to wrap string columns in the load file"), NotifyParentProperty(True), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), Category("Bulk Load Settings")> _
        Public Property StringColumnWrapper() As DB2BulkStringFieldDelimiters
            Get
                Return m_FieldDelimiter
            End Get
            Set(ByVal Value As DB2BulkStringFieldDelimiters)
                m_FieldDelimiter = Value
            End Set

        End Property
        <XmlIgnore(), Description("Decimal place character"), NotifyParentProperty(True), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), Category("Bulk Load Settings")> Public Property DecimalCharacter() As DB2BulkDecimalCharacters
            Get
                Return m_DecimalCharacter
            End Get
            Set(ByVal Value As DB2BulkDecimalCharacters)
                m_DecimalCharacter = Value
            End Set
        End Property

        ''' <summary>
        ''' The meaning of zero comes from the description; this class stores the value without
        ''' checking it.
        ''' </summary>
        <XmlIgnore(), Description("Number of rows to load. Zero (0) tells the system to load ALL records"), NotifyParentProperty(True), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), Category("Bulk Load Settings")> Public Property RowCount() As Integer
            Get
                Return m_RowCount
            End Get
            Set(ByVal Value As Integer)
                m_RowCount = Value
            End Set
        End Property
        <XmlIgnore(), Description("Number of warnings to allow before the DB LOAD operation aborts"), NotifyParentProperty(True), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), Category("Bulk Load Settings")> Public Property WarningCount() As Integer
            Get
                Return m_WarningCount
            End Get
            Set(ByVal Value As Integer)
                m_WarningCount = Value
            End Set
        End Property

        <XmlIgnore(), Description("DB2 specific date format"), NotifyParentProperty(True), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), Category("Bulk Load Settings")> Public Property DB2DateFormat() As String
            Get
                Return m_DB2DateFormat
            End Get
            Set(ByVal Value As String)
                m_DB2DateFormat = Value
            End Set
        End Property
        <XmlIgnore(), Description("DB2 specific time format"), NotifyParentProperty(True), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), Category("Bulk Load Settings")> Public Property DB2TimeFormat() As String
            Get
                Return m_DB2TimeFormat
            End Get
            Set(ByVal Value As String)
                m_DB2TimeFormat = Value
            End Set
        End Property
        <XmlIgnore(), Description("DB2 specific timestamp format"), NotifyParentProperty(True), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), Category("Bulk Load Settings")> Public Property DB2TimeStampFormat() As String
            Get
                Return m_DB2TimeStampFormat
            End Get
            Set(ByVal Value As String)
                m_DB2TimeStampFormat = Value
            End Set
        End Property
        <XmlIgnore(), Description("Server side dump file path and filename where DB2 will dump errored out records"), NotifyParentProperty(True), RefreshPropertiesAttribute(System.ComponentModel.RefreshProperties.Repaint), Category("Bulk Load Settings")> Public Property DB2DumpFile() As String
            Get
                Return m_DB2DumpFile
            End Get
            Set(ByVal Value As String)
                m_DB2DumpFile = Value
            End Set
        End Property


        ''' <summary>
        ''' The enums are nested in the class; the Imports of XDoc.AldaZo.DB2BulkCRObjectIcon at the
        ''' top makes them usable unqualified. Initialize defaults to Period.
        ''' </summary>
        Public Enum DB2BulkDecimalCharacters
            [Period]
            Comma
        End Enum

        ''' <summary>
        ''' Used for both OnPreDMLFailure and OnPostDMLFailure; Initialize sets both to AbortJob.
        ''' </summary>
        Public Enum DB2BulkPrePostActions
            AbortJob
            ContinueOn
        End Enum
        Public Enum DB2BulkStringFieldDelimiters
            DoubleQuote
            SingleQuote
        End Enum
        ''' <summary>
        ''' Initialize defaults to Comma.
        ''' </summary>
        Public Enum DB2BulkColumnDelimiters
            Comma
            Tab
            Pipe
            Star
        End Enum
        ''' <summary>
        ''' Initialize defaults to On.
        ''' </summary>
        Public Enum DB2BulkAutoTerminateOnError
            [On]
            Off
        End Enum
#End Region
        ''' <summary>
        ''' The explicit values fix the numbers; in _BuildConnectString the only difference between
        ''' the two is whether quotes in the extra parameters are doubled.
        ''' </summary>
        Public Enum ConnectStringTypes
            ForCode = 0
            ForInternal = 1
        End Enum
        ''' <summary>
        ''' Initialize starts at InsertOnly and InitCacheProperties switches to ClearThenInsert;
        ''' BuildDB2INSERTSQLStmt maps ClearThenInsert to REPLACE INTO and InsertOnly to INSERT
        ''' INTO.
        ''' </summary>
        Public Enum DB2BulkActions
            ClearThenInsert
            InsertOnly
        End Enum



    End Class
End Namespace
