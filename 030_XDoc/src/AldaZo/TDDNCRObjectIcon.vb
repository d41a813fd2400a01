' Defines a canvas icon for a database table data object. It holds the connection, table, SQL and
' transaction settings, shows them as property-grid properties, and marks the owning document
' changed on each edit. The settings live in private fields. SyncronizeSerializedMembers copies
' them into the public xmlTDDNCRObject holder before serialization, and
' InitializeSerializedMembers copies them back afterwards; each hands off to the base class when
' done. Clone relies on that pair to duplicate an object through an in-memory XML round trip.
' Setters for connection details rebuild the cached connect string. Setters for table, action or
' generation mode regenerate the select SQL through SQLBuilder while GenerateSQL is Yes.
' ValidateObject gathers errors and warnings about the current settings.
Option Strict On
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports PelreTo.PririRia
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' The Serializable attribute plus ISerializable means formatter-based serialization goes
    ''' through the special constructor and GetObjectData. Only the two holder objects travel that
    ''' way, not the private fields.
    ''' </summary>
    <Serializable()> _
    Public Class TDDNCRObjectIcon
        Inherits CRObjectIcon
        Implements ISerializable

        '--Required elements
        <XmlIgnore()> Private MyConnection As SmartConnection
        ''' <summary>
        ''' Set by the constructor or SetExternalMembers and otherwise only read by WaitTime and the
        ''' holder copy; its setter does not mark the document changed.
        ''' </summary>
        Private m_ServerWaitTime As Integer

        '--Optional members
        Private m_ReadAmount As Long
        ''' <summary>
        ''' Only the TextEncoding enum form of this value is copied into the holder, so an encoding
        ''' outside the six mapped ones does not survive a save or Clone.
        ''' </summary>
        Private m_Encoding As System.Text.Encoding

        '--InputOutput members
        Private m_DNSName As String
        Private m_UserName As String
        Private m_Password As String
        ''' <summary>
        ''' Only copied to and from the serialized holder; no other member in this class reads or
        ''' writes it.
        ''' </summary>
        Private m_HiddenPassword As String
        Private m_TableName As String
        Private m_Catalog As String
        Private m_Server As String
        Private m_Action As TDDNActions
        Private m_GenerateSQL As TDDNSQLGenerate
        Private m_SQL As String
        Private m_WHERE As String
        Private m_HAVING As String
        ''' <summary>
        ''' Holds whatever connect-string builder ran last, so its text differs depending on whether
        ''' the code, internal or viewable form was built most recently.
        ''' </summary>
        Private m_ConnectString As String
        Private m_OtherConnectStringParams As String
        Private m_PreDML As String
        Private m_PostDML As String
        Private m_OnPreDMLFailure As TDDNPrePostActions
        Private m_OnPostDMLFailure As TDDNPrePostActions
        Private m_DateTimeFormat As String
        Private m_SQLOutputFile As String
        Private m_CommandTimeout As Integer
        ''' <summary>
        ''' Initialize sets 1000; the RowsPerTransaction setter stores any value without a range
        ''' check.
        ''' </summary>
        Private m_RowsPerTransaction As Integer   ' int32 
        Private m_AppendSQLWith As String
        Private m_PreTransactionSQL As String
        Private m_PostTransactionSQL As String
        Private m_CreateTableSQL As String
        Private m_DropTable As Boolean
        ''' <summary>
        ''' The Cache property reads Enabled on this without a Nothing check, which is why
        ''' Initialize and InitializeSerializedMembers both make sure an instance exists.
        ''' </summary>
        Private m_CacheObject As CacheObject 'Holds cache options

        '--Serialized members
        Public xmlTDDNCRObject As xmlTDDNCRObjectIcon


        '--Constructors
        Public Sub New( _
            ByRef pDoc As XDocument, _
            ByVal pContainer As UserControl, _
            ByVal CRObjectType As String, _
            ByRef ptrConn As SmartConnection, _
            ByVal WaitTime As Integer)
            ' The base constructor runs first, so IOType already has the base's value when
            ' Initialize picks the default Action.
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn '--required element (i.e. always passed connection)
            m_ServerWaitTime = WaitTime

            ' Must follow the base constructor, because Initialize reads IOType and attaches
            ' handlers to the base F4 and selection events.
            Initialize()
        End Sub
        ''' <summary>
        ''' XmlSerializer needs this parameterless form when Clone reads the copy back; the
        ''' connection stays Nothing until SetExternalMembers supplies one.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            MyConnection = Nothing
            m_ServerWaitTime = 0
            Initialize()
        End Sub
        '--Special serializable constructors
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
            ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Each holder is read in its own Try, so a missing or unreadable entry leaves only
            ' that holder as Nothing instead of failing the whole object. Initialize is not called
            ' here, so fields keep type defaults and no event handlers are attached.
            Try
                xmlTDDNCRObject = New xmlTDDNCRObjectIcon
                xmlTDDNCRObject = CType(info.GetValue("xmlTDDNCRObject", GetType(xmlTDDNCRObjectIcon)), xmlTDDNCRObjectIcon)
            Catch ex As Exception
                xmlTDDNCRObject = Nothing
            End Try
            Try
                xmlCRObjectIconObject = New xmlCRObjectIcon
                ' The base holder is read under its own key; if that throws, the base data is left
                ' unrestored, but this class's holder is unaffected.
                xmlCRObjectIconObject = CType(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
            Catch ex As Exception
                xmlCRObjectIconObject = Nothing
            End Try
        End Sub
        ''' <summary>
        ''' Writes this class's holder, then lets the base Serialize add its own entries. The holder
        ''' reflects current field values only if SyncronizeSerializedMembers ran beforehand,
        ''' because this method does not call it.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            info.AddValue("xmlTDDNCRObject", xmlTDDNCRObject)
            Serialize(info, context)
        End Sub

        '--Functions
        Public Function Clone() As TDDNCRObjectIcon
            '--Creates an exact duplicate (note: output not attached to a document)
            Dim mySerializer As XmlSerializer
            ' The copy is made by the parameterless constructor during Deserialize, so it has no
            ' connection, and any document or container must come from SetExternalMembers
            ' afterwards.
            Try
                '--Serialize this object
                mySerializer = New XmlSerializer(GetType(TDDNCRObjectIcon))
                Dim myStream As New System.IO.MemoryStream() 'buffer location
                ' Must come before Serialize: XmlSerializer sees only public members, and the
                ' settings reach it through the public holder, not the private fields.
                Call SyncronizeSerializedMembers()
                mySerializer.Serialize(myStream, Me)            'serialize
                ' Rewinds so Deserialize reads from the first byte of what was just written rather
                ' than from the end of the stream.
                myStream.Seek(0, IO.SeekOrigin.Begin)           'reset buffer
                Clone = CType(mySerializer.Deserialize(myStream), TDDNCRObjectIcon)
                ' Without this step the copy's fields would keep the defaults set by its own
                ' Initialize instead of the values carried in its holder.
                Call Clone.InitializeSerializedMembers()
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Clears both DML statements and resets Action to None. It does not call UpdateDMLExists,
        ''' so DMLExists keeps its previous value until that runs.
        ''' </summary>
        Public Sub InitCacheProperties() 'Called from dialog box cancel button
            m_PreDML = ""
            m_PostDML = ""
            m_Action = TDDNActions.None
        End Sub
        ''' <summary>
        ''' Gives every setting its default and creates an empty holder and cache object. It also
        ''' attaches the F4 and selection handlers, so it must run exactly once per construction or
        ''' handlers would be attached twice.
        ''' </summary>
        Private Sub Initialize()
            '--Set default values
            m_ReadAmount = 0
            m_Encoding = System.Text.Encoding.Default

            m_DNSName = ""
            m_UserName = ""
            m_Password = ""
            m_TableName = ""
            m_Server = ""
            m_Catalog = ""
            m_ConnectString = ""
            m_OtherConnectStringParams = ""
            ' Primary input and reference objects default to no write action, and any other IOType
            ' defaults to InsertOnly. The non-short-circuit Or evaluates both comparisons every
            ' time.
            If Me.IOType = CRObjectIcon.IOTypes.PrimaryInput Or Me.IOType = CRObjectIcon.IOTypes.Reference Then
                m_Action = TDDNActions.None
            Else
                m_Action = TDDNActions.InsertOnly
            End If
            m_PreDML = ""
            m_PostDML = ""
            m_OnPreDMLFailure = TDDNPrePostActions.AbortJob
            m_OnPostDMLFailure = TDDNPrePostActions.AbortJob
            m_GenerateSQL = TDDNSQLGenerate.Yes
            m_SQL = ""
            ' Default pattern for incoming DateTime columns; for example, a date of March 5 in
            ' year 2021 formats as 2021-03-05.
            m_DateTimeFormat = "yyyy-MM-dd"
            m_SQLOutputFile = ""
            ' The CommandTimeout property describes this value in seconds, so the default of 1800
            ' is thirty minutes.
            m_CommandTimeout = 1800
            m_RowsPerTransaction = 1000
            ' One character, which is the most the AppendSQLWith setter will accept.
            m_AppendSQLWith = ";"
            m_PreTransactionSQL = ""
            m_PostTransactionSQL = ""
            m_CreateTableSQL = ""
            m_DropTable = False
            m_CacheObject = New CacheObject

            '--Serialized members: static object instantiation
            xmlTDDNCRObject = New xmlTDDNCRObjectIcon

            '--Register events
            AddHandler Me.CRObjectF4, AddressOf Me.TDDNCRObjectIcon_F4
            ' These handlers are attached only here, so an object built by the serialization
            ' constructor responds to neither F4 nor selection.
            AddHandler Me.CRObjectSelected, AddressOf Me.TDDNCRObjectIcon_Selected
        End Sub
        ''' <summary>
        ''' Does nothing when no document is attached, such as on a fresh clone, so setters can be
        ''' called before SetExternalMembers.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not Me.XDocument Is Nothing Then _
                Me.XDocument.DocumentChanged = Value
        End Sub
        ''' <summary>
        ''' Handles the base FileStructureChange event. It regenerates the select SQL when
        ''' generation is on, then refreshes the properties panel; any exception from the refresh is
        ''' swallowed, so the SQL update still stands.
        ''' </summary>
        Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
            If m_GenerateSQL = TDDNSQLGenerate.Yes Then
                '--Should we generate the SQL, then set it
                Dim mySQL As New SQLBuilder(Me)
                m_SQL = mySQL.BuildSelectSQLStatement()
                mySQL = Nothing
                ' Only the regeneration path marks the document changed; with GenerateSQL set to
                ' No, a structure change alone leaves the flag as it was.
                SetDocChanged(True)
            End If
            '--Redraw the properties dialog to show the latest structure
            Try
                If Not Me.Container Is Nothing Then
                    ' The panel position comes from the container's far edges. For example, Left
                    ' 30 and Width 870 give 900 / 3 = 300, and Top 20 and Height 480 give 500 / 5
                    ' = 100; CInt rounds a .5 result to the nearest even integer.
                    Dim sx As Integer = CInt((Me.Container.Left + Me.Container.Width) / 3)
                    Dim sy As Integer = CInt((Me.Container.Top + Me.Container.Height) / 5)
                    XDocument.ShowProperties(False, Me, Me.Name, sx, sy)
                End If
            Catch ex As Exception
                '--Do nothing
            End Try
        End Sub
        ''' <summary>
        ''' Attaches a pasted or cloned object to its document, container, image lists and
        ''' connection, which Clone's output lacks.
        ''' </summary>
        Public Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, _
                                    ByVal LargeImageList As System.Windows.Forms.ImageList, _
                                    ByVal SmallImageList As System.Windows.Forms.ImageList)
            '--Called when a new object is added to the canvas after "Paste" from the object bar
            MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime

            '--Verify that a DML statement is defined
            Call UpdateDMLExists()
        End Sub
        ''' <summary>
        ''' Sets DMLExists when either statement has non-blank text; Nothing and whitespace-only
        ''' count as absent. For example, PreDML of two spaces and PostDML holding a DELETE give
        ''' True. The PreDML and PostDML setters do not call this.
        ''' </summary>
        Public Sub UpdateDMLExists()
            '--Verifies that if one DML is defined, the object icon displays the proper graphic
            DMLExists = False
            If m_PreDML IsNot Nothing AndAlso m_PreDML.Trim() <> "" Then
                DMLExists = True
            End If
            If m_PostDML IsNot Nothing AndAlso m_PostDML.Trim() <> "" Then
                DMLExists = True
            End If
        End Sub
        ''' <summary>
        ''' A plain field-by-field copy. A new setting added to this class must be added here and in
        ''' InitializeSerializedMembers, or it will not survive a save or a Clone.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()
            '--Copy the members to be serialized to the xmlTDDNCRObject Object
            xmlTDDNCRObject.m_ServerWaitTime = m_ServerWaitTime
            xmlTDDNCRObject.m_ReadAmount = m_ReadAmount
            ' Saves the enum form through TextEncoding rather than the Encoding object itself.
            xmlTDDNCRObject.m_TDDNEncoding = Me.TextEncoding
            xmlTDDNCRObject.m_DNSName = m_DNSName
            xmlTDDNCRObject.m_UserName = m_UserName
            xmlTDDNCRObject.m_Password = m_Password
            xmlTDDNCRObject.m_HiddenPassword = m_HiddenPassword
            xmlTDDNCRObject.m_TableName = m_TableName
            xmlTDDNCRObject.m_Server = m_Server
            xmlTDDNCRObject.m_Catalog = m_Catalog
            xmlTDDNCRObject.m_Action = m_Action
            xmlTDDNCRObject.m_GenerateSQL = m_GenerateSQL
            xmlTDDNCRObject.m_SQL = m_SQL
            xmlTDDNCRObject.m_WHERE = m_WHERE
            xmlTDDNCRObject.m_HAVING = m_HAVING
            xmlTDDNCRObject.m_ConnectString = m_ConnectString
            xmlTDDNCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
            xmlTDDNCRObject.m_PreDML = m_PreDML
            xmlTDDNCRObject.m_PostDML = m_PostDML
            xmlTDDNCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
            xmlTDDNCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
            xmlTDDNCRObject.m_DateTimeFormat = m_DateTimeFormat
            xmlTDDNCRObject.m_SQLOutputFile = m_SQLOutputFile
            xmlTDDNCRObject.m_CommandTimeout = m_CommandTimeout
            xmlTDDNCRObject.m_RowsPerTransaction = m_RowsPerTransaction
            xmlTDDNCRObject.m_AppendSQLWith = m_AppendSQLWith
            xmlTDDNCRObject.m_PreTransactionSQL = m_PreTransactionSQL
            xmlTDDNCRObject.m_PostTransactionSQL = m_PostTransactionSQL
            xmlTDDNCRObject.m_CreateTableSQL = m_CreateTableSQL
            xmlTDDNCRObject.m_DropTable = m_DropTable
            ' Assigns the same CacheObject reference, so the holder and this object share one
            ' cache instance rather than separate copies.
            xmlTDDNCRObject.m_CacheObject = m_CacheObject

            '--Allow the parent object to synchronize, next
            MyBase.SyncronizeSerializedMembers()
        End Sub
        ''' <summary>
        ''' Reverses SyncronizeSerializedMembers after a load or Clone, then lets the base class
        ''' restore its own data.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()
            '--Copy the members to be initialized from the xmlTDDNCRObject Object
            m_ServerWaitTime = xmlTDDNCRObject.m_ServerWaitTime
            m_ReadAmount = xmlTDDNCRObject.m_ReadAmount
            ' Goes through the TextEncoding setter, which calls SetDocChanged(True), so loading
            ' into an object that has a document marks that document changed.
            Me.TextEncoding = xmlTDDNCRObject.m_TDDNEncoding
            m_DNSName = xmlTDDNCRObject.m_DNSName
            m_UserName = xmlTDDNCRObject.m_UserName
            m_Password = xmlTDDNCRObject.m_Password
            m_HiddenPassword = xmlTDDNCRObject.m_HiddenPassword
            m_TableName = xmlTDDNCRObject.m_TableName
            m_Server = xmlTDDNCRObject.m_Server
            m_Catalog = xmlTDDNCRObject.m_Catalog
            m_Action = xmlTDDNCRObject.m_Action
            m_GenerateSQL = xmlTDDNCRObject.m_GenerateSQL
            m_SQL = xmlTDDNCRObject.m_SQL
            m_WHERE = xmlTDDNCRObject.m_WHERE
            m_HAVING = xmlTDDNCRObject.m_HAVING
            m_ConnectString = xmlTDDNCRObject.m_ConnectString
            m_OtherConnectStringParams = xmlTDDNCRObject.m_OtherConnectStringParams
            m_PreDML = xmlTDDNCRObject.m_PreDML
            m_PostDML = xmlTDDNCRObject.m_PostDML
            m_OnPreDMLFailure = xmlTDDNCRObject.m_OnPreDMLFailure
            m_OnPostDMLFailure = xmlTDDNCRObject.m_OnPostDMLFailure
            m_DateTimeFormat = xmlTDDNCRObject.m_DateTimeFormat
            m_SQLOutputFile = xmlTDDNCRObject.m_SQLOutputFile
            m_CommandTimeout = xmlTDDNCRObject.m_CommandTimeout
            m_RowsPerTransaction = xmlTDDNCRObject.m_RowsPerTransaction
            m_AppendSQLWith = xmlTDDNCRObject.m_AppendSQLWith
            m_PreTransactionSQL = xmlTDDNCRObject.m_PreTransactionSQL
            m_PostTransactionSQL = xmlTDDNCRObject.m_PostTransactionSQL
            m_CreateTableSQL = xmlTDDNCRObject.m_CreateTableSQL
            m_DropTable = xmlTDDNCRObject.m_DropTable
            m_CacheObject = xmlTDDNCRObject.m_CacheObject
            ' A holder with no cache data yields Nothing here; a fresh instance keeps the Cache
            ' getter, which reads Enabled unchecked, from failing.
            If m_CacheObject Is Nothing Then
                m_CacheObject = New CacheObject
            End If

            '--Allow the parent object to initialize, next
            MyBase.InitializeSerializedMembers()
        End Sub


        '--Validates
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList
            ' Returns Nothing rather than an empty list when no issue is found, so callers must
            ' test for Nothing. IsOutput turns on the Action, key-column and write-flag checks.
            Dim vList As New ArrayList
            Dim myStr As CRFs.CRStructure.FileStructure
            Dim foundKey As Boolean

            If IsOutput Then
                ' None is the zero value of TDDNActions, so an output object whose Action was
                ' never set or loaded lands here.
                If Me.m_Action = TDDNActions.None Then
                    Dim NewItem As New ValidationWarningClass
                    NewItem.WarningType = ValidationWarningClass.WarningTypes.Error
                    NewItem.ObjectName = Me.Name + " (" + Me.Alias + ")"
                    NewItem.ObjectType = "TDDN"
                    NewItem.Comment = "Output objects require the Action property to be set to something other than None"
                    vList.Add(NewItem)
                End If
            End If
            ' A missing or empty layout is only a warning. The key check below then reports an
            ' error for key-based actions, and an empty non-Nothing layout also trips the
            ' write-flag error.
            If MyBase.ColumnLayout Is Nothing OrElse MyBase.ColumnLayout.Count = 0 Then
                Dim NewItem As New ValidationWarningClass
                NewItem.WarningType = ValidationWarningClass.WarningTypes.Warning
                NewItem.ObjectName = Me.Name + " (" + Me.Alias + ")"
                NewItem.ObjectType = "TDDN"
                NewItem.Comment = "No columns are defined for this object in the ColumnLayout property"
                vList.Add(NewItem)
            End If
            ' Nothing and blank both produce the same error, so the two branches differ only in
            ' how they reach it.
            If Not Me.m_Server Is Nothing Then
                If Me.m_Server.Trim() = "" Then
                    Dim NewItem As New ValidationWarningClass
                    NewItem.WarningType = ValidationWarningClass.WarningTypes.Error
                    NewItem.ObjectName = Me.Name + " (" + Me.Alias + ")"
                    NewItem.ObjectType = "TDDN"
                    NewItem.Comment = "No Server is defined for this object"
                    vList.Add(NewItem)
                End If
            Else
                Dim NewItem As New ValidationWarningClass
                NewItem.WarningType = ValidationWarningClass.WarningTypes.Error
                NewItem.ObjectName = Me.Name + " (" + Me.Alias + ")"
                NewItem.ObjectType = "TDDN"
                NewItem.Comment = "No Server is defined for this object"
                vList.Add(NewItem)
            End If
            ' Same pattern as the server check: a Nothing or blank table name gives the same
            ' error.
            If Not Me.m_TableName Is Nothing Then
                If Me.m_TableName.Trim() = "" Then
                    Dim NewItem As New ValidationWarningClass
                    NewItem.WarningType = ValidationWarningClass.WarningTypes.Error
                    NewItem.ObjectName = Me.Name + " (" + Me.Alias + ")"
                    NewItem.ObjectType = "TDDN"
                    NewItem.Comment = "No Table name has been defined"
                    vList.Add(NewItem)
                End If
            Else
                Dim NewItem As New ValidationWarningClass
                NewItem.WarningType = ValidationWarningClass.WarningTypes.Error
                NewItem.ObjectName = Me.Name + " (" + Me.Alias + ")"
                NewItem.ObjectType = "TDDN"
                NewItem.Comment = "No Table name has been defined"
                vList.Add(NewItem)
            End If
            ' Alias and Name are trimmed with no Nothing check, and these checks sit outside any
            ' Try, so a Nothing value makes ValidateObject throw instead of returning a list.
            If Me.Alias.Trim() = "" Then
                Dim NewItem As New ValidationWarningClass
                NewItem.WarningType = ValidationWarningClass.WarningTypes.Error
                NewItem.ObjectName = Me.Name + " (" + Me.Alias + ")"
                NewItem.ObjectType = "TDDN"
                NewItem.Comment = "Alias cannot be null"
                vList.Add(NewItem)
            End If
            If Me.Name.Trim() = "" Then
                Dim NewItem As New ValidationWarningClass
                NewItem.WarningType = ValidationWarningClass.WarningTypes.Error
                NewItem.ObjectName = Me.Name + " (" + Me.Alias + ")"
                NewItem.ObjectType = "TDDN"
                NewItem.Comment = "Object Name property cannot be null"
                vList.Add(NewItem)
            End If
            Try
                ' Zero is the only value flagged. The CommandTimeout setter clamps negatives to
                ' zero, so a negative entry also ends up here.
                If Me.m_CommandTimeout = 0 Then
                    Dim NewItem As New ValidationWarningClass
                    NewItem.WarningType = ValidationWarningClass.WarningTypes.Warning
                    NewItem.ObjectName = Me.Name + " (" + Me.Alias + ")"
                    NewItem.ObjectType = "TDDN"
                    NewItem.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                    vList.Add(NewItem)
                End If
            Catch ex As Exception
                '--Do nothing
            End Try
            '--Verify a key is defined for the action
            Try
                ' Only the three key-based actions need a key column. For example, UpdateOnly with
                ' no IsKey column adds the error text "No Key set in ColumnLayout.  UpdateOnly
                ' requires a key column to be defined".
                If IsOutput AndAlso (Me.m_Action = TDDNActions.UpdateOnly _
                    Or Me.m_Action = TDDNActions.UpdateOrInsertNew _
                    Or Me.m_Action = TDDNActions.DeleteOnKeyMatch) Then
                    foundKey = False
                    ' If ColumnLayout is Nothing, no key is found and the key error is added.
                    If MyBase.ColumnLayout IsNot Nothing Then
                        ' Stops at the first key column, since one is enough to pass.
                        For Each myStr In MyBase.ColumnLayout
                            If myStr.IsKey = True Then
                                foundKey = True
                                Exit For
                            End If
                        Next
                    End If
                    If foundKey = False Then
                        Dim NewItem As New ValidationWarningClass
                        NewItem.WarningType = ValidationWarningClass.WarningTypes.Error
                        NewItem.ObjectName = Me.Name + " (" + Me.Alias + ")"
                        NewItem.ObjectType = "TDDN"
                        NewItem.Comment = "No Key set in ColumnLayout.  " + Me.m_Action.ToString + " requires a key column to be defined"
                        vList.Add(NewItem)
                    End If
                End If
            Catch ex As Exception
                '--Do nothing
            End Try
            '--Validate that all incoming objects have a write flag set somewhere
            Try
                ' Any single ShouldWrite column clears the error. A non-Nothing layout with zero
                ' columns leaves AllTurnedOFF True, so that case is reported here as well.
                If IsOutput Then
                    Dim AllTurnedOFF As Boolean = True
                    If MyBase.ColumnLayout IsNot Nothing Then   'Throws an exception when closing the file...(record is closed)
                        For Each myStr In MyBase.ColumnLayout
                            If myStr.ShouldWrite Then AllTurnedOFF = False
                        Next
                        If AllTurnedOFF Then
                            Dim NewItem As New ValidationWarningClass
                            NewItem.WarningType = ValidationWarningClass.WarningTypes.Error
                            NewItem.ObjectName = Me.Name + " (" + Me.Alias + ")"
                            NewItem.ObjectType = "TDDN"
                            NewItem.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                            vList.Add(NewItem)
                        End If
                    End If
                End If
            Catch ex As Exception
                '--Do nothing
            End Try
            ' An empty result becomes Nothing.
            If vList.Count = 0 Then vList = Nothing
            Return vList
        End Function
        ''' <summary>
        ''' Returns the enum member name, for example "UpdateOrInsertNew".
        ''' </summary>
        Public Function GetActionAsString() As String
            GetActionAsString = m_Action.ToString()
        End Function
        ''' <summary>
        ''' A fresh single-entry list is built on each call, so callers may change it freely.
        ''' </summary>
        Public Function GetCapableConversions() As ArrayList
            Dim myList As New ArrayList
            myList.Add("DB2DOTNET")
            Return myList
        End Function
        ''' <summary>
        ''' Fills the ByRef arguments straight from the fields; the data-source slot receives the
        ''' value that DataProvider exposes. Always returns True.
        ''' </summary>
        Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
            '--Used by the connection objects (CRODBC, etc.) to return info from the host object
            sTblName = m_TableName
            sDataSource = m_DNSName
            sUser = m_UserName
            sPwd = m_Password
            sCatalog = m_Catalog
            sOtherParams = m_OtherConnectStringParams
            sServer = m_Server
            Return True
        End Function
        ''' <summary>
        ''' Overwrites all seven fields, including with Nothing, then rebuilds the code form of the
        ''' connect string. It neither marks the document changed nor regenerates SQL, even when the
        ''' table name changes.
        ''' </summary>
        Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
            '--Used by the connection objects (CRODBC, etc.) to set info in the host object
            m_TableName = sTblName
            m_DNSName = sDataSource
            m_UserName = sUser
            m_Password = sPwd
            m_Catalog = sCatalog
            m_OtherConnectStringParams = sOtherParams
            m_Server = sServer
            'Now build the connection string
            Call BuildConnectString()
            Return True
        End Function
        ''' <summary>
        ''' Chooses whether _BuildConnectString doubles the double quotes in the extra parameters
        ''' (ForCode) or passes them through unchanged (ForInternal).
        ''' </summary>
        Public Enum ConnectStringTypes
            ForCode
            ForInternal
        End Enum
        ''' <summary>
        ''' Data Source is always emitted, even when the server is blank or Nothing, because VB
        ''' string concatenation treats Nothing as empty. User ID, Password, Database and the extra
        ''' parameters are appended only when non-blank, and m_DNSName never appears. For example,
        ''' server db1, user u and a blank catalog give "Data Source=db1;User ID=u".
        ''' </summary>
        Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
            Dim myString As String = ""

            myString = myString + "Data Source=" + m_Server
            If Not m_UserName Is Nothing AndAlso m_UserName.Trim() <> "" Then
                myString = myString + ";User ID=" + m_UserName
            End If
            If Not m_Password Is Nothing AndAlso m_Password.Trim() <> "" Then
                myString = myString + ";Password=" + m_Password
            End If
            If Not m_Catalog Is Nothing AndAlso Trim(m_Catalog) <> "" Then
                myString = myString + ";Database=" + m_Catalog
            End If
            If Not m_OtherConnectStringParams Is Nothing AndAlso m_OtherConnectStringParams.Trim() <> "" Then
                If ct = ConnectStringTypes.ForCode Then
                    Dim op As String
                    ' Each double quote becomes two, so extra parameters of a="x" are appended as
                    ' a=""x""; the InStr test only skips Replace when there is no quote.
                    If InStr(m_OtherConnectStringParams, """") > 0 Then
                        op = m_OtherConnectStringParams.Replace(Chr(34), Chr(34) + Chr(34))
                    Else
                        op = m_OtherConnectStringParams
                    End If
                    myString = myString + ";" + op
                Else
                    myString = myString + ";" + m_OtherConnectStringParams
                End If
            End If

            ' Storing the result is a side effect every caller relies on, since the property
            ' setters discard the return value.
            m_ConnectString = myString
            Return m_ConnectString
        End Function
        ''' <summary>
        ''' The form used by the connection-related setters and SetConnectionInfo.
        ''' </summary>
        Public Function BuildConnectString() As String
            Return _BuildConnectString(ConnectStringTypes.ForCode)
        End Function
        ''' <summary>
        ''' Keeps the extra parameters exactly as entered, with no quote doubling.
        ''' </summary>
        Public Function BuildConnectStringInternal() As String
            Return _BuildConnectString(ConnectStringTypes.ForInternal)
        End Function
        ''' <summary>
        ''' Same layout as the internal form, but the password is shown as one asterisk per
        ''' character; a six-character password appears as ******.
        ''' </summary>
        Public Function BuildViewableConnectString() As String
            Dim myString As String = ""

            Dim pwdStr As String = ""
            Dim I As Integer
            ' The mask counts every character, spaces included. A password made only of spaces
            ' builds asterisks but is then left out by the Trim test below.
            If m_Password IsNot Nothing AndAlso m_Password.Length > 0 Then
                For I = 0 To m_Password.Length - 1
                    pwdStr = pwdStr + "*"
                Next
            End If

            myString = myString + "Data Source=" + m_Server
            If Not m_UserName Is Nothing AndAlso m_UserName.Trim <> "" Then
                myString = myString + ";User ID=" + m_UserName
            End If
            If Not m_Password Is Nothing AndAlso m_Password.Trim <> "" Then
                myString = myString + ";Password=" + pwdStr
            End If
            If Not m_Catalog Is Nothing AndAlso Trim(m_Catalog) <> "" Then
                myString = myString + ";Database=" + m_Catalog
            End If
            If Not m_OtherConnectStringParams Is Nothing AndAlso m_OtherConnectStringParams.Trim() <> "" Then
                myString = myString + ";" + m_OtherConnectStringParams
            End If

            m_ConnectString = myString
            Return m_ConnectString
        End Function

        '--Events
        Private Sub TDDNCRObjectIcon_F4()
            ' Unlike FileStructureChanged, this assumes Container is set, and it passes True to
            ' ShowProperties where the selection handler passes False.
            Dim sx As Integer = CInt((Me.Container.Left + Me.Container.Width) / 3)
            Dim sy As Integer = CInt((Me.Container.Top + Me.Container.Height) / 5)
            XDocument.ShowProperties(True, Me, Me.Name, sx, sy)
        End Sub
        ''' <summary>
        ''' The same position formula as the F4 handler, with False as the first argument to
        ''' ShowProperties.
        ''' </summary>
        Private Sub TDDNCRObjectIcon_Selected()
            Dim sx As Integer = CInt((Me.Container.Left + Me.Container.Width) / 3)
            Dim sy As Integer = CInt((Me.Container.Top + Me.Container.Height) / 5)
            XDocument.ShowProperties(False, Me, Me.Name, sx, sy)
        End Sub

        ''' <summary>
        ''' Depending on the document option, either opens the column layout dialog modally with the
        ''' document's current roles, or acts like F4. The form is disposed right after ShowDialog
        ''' because a form shown modally is not disposed when it closes.
        ''' </summary>
        Private Sub TDDNCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
            '--If the "Double-Click opens Column Layout" option is enabled...
            If Me.XDocument.DblClickObjectOpensColumnLayout Then
                '--Create and show the File Structure Form, passing role array
                Dim flds As ArrayList = Me.XDocument.CurrentRoles
                Dim frmFileStructureForm As FileStructureForm
                frmFileStructureForm = New FileStructureForm(Me, flds)
                Call frmFileStructureForm.ShowDialog()
                Call frmFileStructureForm.Dispose()
                frmFileStructureForm = Nothing
            Else
                '--Fire the F4 Hotkey
                TDDNCRObjectIcon_F4()
            End If
        End Sub


        '--Public
        <XmlIgnore()> _
        <Browsable(False)> _
        Public ReadOnly Property Connection() As SmartConnection
            Get
                ' Read-only: the connection can change only through the constructor or
                ' SetExternalMembers.
                Connection = MyConnection
            End Get
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property WaitTime() As Integer
            Get
                ' Unlike most setters, changing this does not mark the document changed.
                WaitTime = m_ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                m_ServerWaitTime = Value
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        <Category("Data Settings")> _
        Public Property ReadAmount() As Long
            Get
                ' Hidden from the grid and from XML; it persists only through the holder copy.
                ReadAmount = m_ReadAmount
            End Get
            Set(ByVal Value As Long)
                m_ReadAmount = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property TextEncoding() As TDDNEncodingTypes
            Get
                ' Compares by reference against the shared Encoding instances. If m_Encoding
                ' matches none of the six, the getter returns the enum's zero value, Default.
                If m_Encoding Is System.Text.Encoding.ASCII Then TextEncoding = TDDNEncodingTypes.ASCII
                If m_Encoding Is System.Text.Encoding.BigEndianUnicode Then TextEncoding = TDDNEncodingTypes.BigEndianUnicode
                If m_Encoding Is System.Text.Encoding.Default Then TextEncoding = TDDNEncodingTypes.Default
                If m_Encoding Is System.Text.Encoding.Unicode Then TextEncoding = TDDNEncodingTypes.Unicode
                If m_Encoding Is System.Text.Encoding.UTF7 Then TextEncoding = TDDNEncodingTypes.UTF7
                If m_Encoding Is System.Text.Encoding.UTF8 Then TextEncoding = TDDNEncodingTypes.UTF8
            End Get
            Set(ByVal Value As TDDNEncodingTypes)
                ' An enum value outside the six leaves m_Encoding unchanged but still marks the
                ' document changed.
                If Value = TDDNEncodingTypes.ASCII Then m_Encoding = System.Text.Encoding.ASCII
                If Value = TDDNEncodingTypes.BigEndianUnicode Then m_Encoding = System.Text.Encoding.BigEndianUnicode
                If Value = TDDNEncodingTypes.Default Then m_Encoding = System.Text.Encoding.Default
                If Value = TDDNEncodingTypes.Unicode Then m_Encoding = System.Text.Encoding.Unicode
                If Value = TDDNEncodingTypes.UTF7 Then m_Encoding = System.Text.Encoding.UTF7
                If Value = TDDNEncodingTypes.UTF8 Then m_Encoding = System.Text.Encoding.UTF8
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Encoding() As System.Text.Encoding
            Get
                Encoding = m_Encoding
            End Get
            Set(ByVal Value As System.Text.Encoding)
                ' Any Encoding is accepted here, but only the six that TextEncoding can map back
                ' survive serialization.
                m_Encoding = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        <Category("Data Settings")> _
        Public Property DataProvider() As String
            Get
                ' Reads and writes m_DNSName, which the connect-string builders never include, so
                ' the rebuild in the setter leaves the string text unchanged.
                DataProvider = m_DNSName
            End Get
            Set(ByVal Value As String)
                m_DNSName = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("Other Connect String Parameters, see help file for additional Teradata-specific options")> _
        Public Property ConnectStringOtherParams() As String
            Get
                ConnectStringOtherParams = m_OtherConnectStringParams
            End Get
            Set(ByVal Value As String)
                ' The setter stores the raw text; quote doubling happens only when the string is
                ' built.
                m_OtherConnectStringParams = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("Max seconds to wait for a command to complete")> _
        Public Property CommandTimeout() As Integer
            Get
                CommandTimeout = m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                ' Negative input is clamped to zero; for example, -5 is stored as 0, which
                ' ValidateObject then flags.
                If Value < 0 Then Value = 0
                m_CommandTimeout = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor)) _
        , Category("SQL"), Description("Before this object executes it will run this SQL Statement (insert, update, delete...)")> _
        Public Property PreDML() As String
            Get
                PreDML = m_PreDML
            End Get
            Set(ByVal Value As String)
                ' This setter does not refresh DMLExists, so the icon graphic catches up only when
                ' UpdateDMLExists is called.
                m_PreDML = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor)) _
        , Category("SQL"), Description("After this object executes it will run this SQL Statement (insert, update, delete...)")> _
        Public Property PostDML() As String
            Get
                PostDML = m_PostDML
            End Get
            Set(ByVal Value As String)
                m_PostDML = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        <Category("Data Settings")> _
        Public Property PreTransactionSQL() As String
            Get
                ' Only stored, marked changed and serialized; nothing else in this class reads it.
                PreTransactionSQL = m_PreTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PreTransactionSQL = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        <Category("Data Settings")> _
        Public Property PostTransactionSQL() As String
            Get
                PostTransactionSQL = m_PostTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PostTransactionSQL = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SQL"), Description("Action to take if PreDML Statement fails")> _
        Public Property OnPreDMLFailure() As TDDNPrePostActions
            Get
                ' Initialize sets AbortJob, the zero value of TDDNPrePostActions.
                OnPreDMLFailure = m_OnPreDMLFailure
            End Get
            Set(ByVal Value As TDDNPrePostActions)
                m_OnPreDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SQL"), Description("Action to take if PostDML Statement fails")> _
        Public Property OnPostDMLFailure() As TDDNPrePostActions
            Get
                OnPostDMLFailure = m_OnPostDMLFailure
            End Get
            Set(ByVal Value As TDDNPrePostActions)
                m_OnPostDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Editor(GetType(UITypeCreateTableEditor), GetType(System.Drawing.Design.UITypeEditor)) _
        , Description("Create table statement: used to pre-create an output table prior to running the job"), Category("SQL")> _
        Public Property CreateTable() As String
            Get
                ' A Nothing value is replaced by an empty string and written back to the field,
                ' without marking the document changed.
                If m_CreateTableSQL Is Nothing Then
                    m_CreateTableSQL = ""
                End If
                Return m_CreateTableSQL
            End Get
            Set(ByVal Value As String)
                m_CreateTableSQL = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property DropTable() As Boolean
            Get
                Return m_DropTable
            End Get
            Set(ByVal Value As Boolean)
                m_DropTable = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public ReadOnly Property GetDropTableStatement() As String
            Get
                ' The table name is used as stored, unquoted; with DropTable set and table name
                ' sales.orders this returns "DROP TABLE sales.orders", and otherwise an empty
                ' string.
                If m_DropTable Then
                    Return "DROP TABLE " + m_TableName
                Else
                    Return ""
                End If
            End Get
        End Property
        <XmlIgnore()> _
        <Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor)) _
        , Description("Username and Password used to connect to the data source") _
        , Category("Data Settings")> _
        Public Property SignOn() As String
            Get
                ' Reads and writes the user name; the password has its own hidden Password
                ' property, and both rebuild the connect string.
                SignOn = m_UserName
            End Get
            Set(ByVal Value As String)
                m_UserName = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Password() As String
            Get
                Password = m_Password
            End Get
            Set(ByVal Value As String)
                m_Password = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor)) _
        , Description("Database Table name") _
        , Category("Data Settings")> _
        Public Property TableName() As String
            Get
                TableName = m_TableName
            End Get
            Set(ByVal Value As String)
                ' The field is set before SQLBuilder(Me) runs, so the regenerated SQL uses the new
                ' table name.
                m_TableName = Value
                SetDocChanged(True)
                If m_GenerateSQL = TDDNSQLGenerate.Yes Then
                    '--Should we generate the SQL, then set it
                    Dim mySQL As New SQLBuilder(Me)
                    m_SQL = mySQL.BuildSelectSQLStatement()
                    mySQL = Nothing
                End If
            End Set
        End Property
        <XmlIgnore()> _
        <Description("Database Server name") _
        , Category("Data Settings")> _
        Public Property Server() As String
            Get
                Server = m_Server
            End Get
            Set(ByVal Value As String)
                m_Server = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Description("Database if applicable") _
        , Category("Data Settings")> _
        Public Property Database() As String
            Get
                Database = m_Catalog
            End Get
            Set(ByVal Value As String)
                m_Catalog = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Description("Update type used for output data sources only") _
        , Category("Data Settings")> _
        Public Property Action() As TDDNActions
            Get
                Action = m_Action
            End Get
            Set(ByVal Value As TDDNActions)
                ' Assigned before regeneration so SQLBuilder sees the new action.
                m_Action = Value
                SetDocChanged(True)
                If m_GenerateSQL = TDDNSQLGenerate.Yes Then
                    '--Should we generate the SQL, then set it
                    Dim mySQL As New SQLBuilder(Me)
                    m_SQL = mySQL.BuildSelectSQLStatement()
                    mySQL = Nothing
                End If
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SQL"), Description("Should the system attempt to generate the SQL")> _
        Public Property GenerateSQL() As TDDNSQLGenerate
            Get
                GenerateSQL = m_GenerateSQL
            End Get
            Set(ByVal Value As TDDNSQLGenerate)
                m_GenerateSQL = Value
                SetDocChanged(True)
                ' Switching to Yes overwrites any hand-edited SQL at once; switching to No keeps
                ' the current text.
                If Value = TDDNSQLGenerate.Yes Then
                    '--Should we generate the SQL, then set it
                    Dim mySQL As New SQLBuilder(Me)
                    m_SQL = mySQL.BuildSelectSQLStatement()
                    mySQL = Nothing
                End If
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SQL")> _
        <Editor(GetType(UITypeSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        <Description("SQL Select Statement: used for input data objects")> _
        Public Property SQLSelect() As String
            Get
                SQLSelect = m_SQL
            End Get
            Set(ByVal Value As String)
                ' A manual edit does not switch GenerateSQL to No, so a later table, action or
                ' structure change regenerates over it.
                m_SQL = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property WhereClause() As String
            Get
                ' Initialize does not set this field, so it stays Nothing until it is assigned or
                ' loaded.
                WhereClause = m_WHERE
            End Get
            Set(ByVal Value As String)
                m_WHERE = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property HavingClause() As String
            Get
                HavingClause = m_HAVING
            End Get
            Set(ByVal Value As String)
                m_HAVING = Value
                SetDocChanged(True)
            End Set
        End Property
        <Description("Connect String used for this Data Object"), Category("Data Settings")> _
        <XmlIgnore()> _
        Public ReadOnly Property ConnectString() As String
            Get
                ' Returns the masked form, so the grid never shows the real password.
                ConnectString = Me.BuildViewableConnectString()
            End Get
        End Property
        <XmlIgnore()> _
        <Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor)) _
        , Category("Data Settings") _
        , Description("Default date format for incoming DateTime type columns")> _
        Public Property DateTimeFormat() As String
            Get
                DateTimeFormat = m_DateTimeFormat
            End Get
            Set(ByVal Value As String)
                m_DateTimeFormat = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Description("Path and filename to SQL output file (output only). Set to log SQL statements."), Category("SQL")> _
        Public Property SQLOutputFile() As String
            Get
                ' Stored as entered, with no path check.
                SQLOutputFile = m_SQLOutputFile
            End Get
            Set(ByVal Value As String)
                m_SQLOutputFile = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Transactional Properties")> _
        <Description("Number of SQL rows to process in a single database transaction set")> _
        Public Property RowsPerTransaction() As Integer
            Get
                RowsPerTransaction = m_RowsPerTransaction
            End Get
            Set(ByVal Value As Integer)
                ' No range check, so zero or negative values are stored as given.
                m_RowsPerTransaction = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SQL")> _
        <Description("Character to append to the end of all SQL Statements when using batch transactions (i.e. "";""")> _
        Public Property AppendSQLWith() As String
            Get
                AppendSQLWith = m_AppendSQLWith
            End Get
            Set(ByVal Value As String)
                ' The length test uses the trimmed value, but the untrimmed value is stored: " ;"
                ' passes and is saved with its space. Longer input shows a message box and keeps
                ' the old value, blank input clears it, and Nothing throws on Trim.
                If Value.Trim().Length > 0 Then
                    If Value.Trim().Length > 1 Then
                        MsgBox("Property cannot be greater than 1 character in length", MsgBoxStyle.Information, "Validation")
                    Else
                        m_AppendSQLWith = Value
                        SetDocChanged(True)
                    End If
                Else
                    m_AppendSQLWith = ""
                    SetDocChanged(True)
                End If
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property UseStoredProcedures() As Boolean
            '--Just a placeholder for the CRMapper.  Remove when TD supports local SPs
            Get
                ' The getter always returns False, and the empty setter discards any assignment.
                Return False
            End Get
            Set(ByVal Value As Boolean)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property CacheObj() As CacheObject
            Get
                CacheObj = m_CacheObject
            End Get
            Set(ByVal Value As CacheObject)
                ' Replaces the shared cache instance and marks the document changed; Nothing is
                ' accepted here, though the Cache getter would then fail.
                m_CacheObject = Value
                SetDocChanged(True)
            End Set
        End Property
        <RefreshProperties(RefreshProperties.Repaint) _
        , Editor(GetType(UITypeEditorCacheWizard), GetType(System.Drawing.Design.UITypeEditor)) _
        , Description("Cache database keys into memory. Used for the UpdateOrInsertNew action only.") _
        , XmlIgnore() _
        , Category("Data Settings") _
        , NotifyParentProperty(True)> _
        Public Property Cache() As String
            Get
                ' Shows "Caching Enabled..." only when the cache is enabled and Action is
                ' UpdateOrInsertNew. The non-short-circuit And reads Enabled even for other
                ' actions.
                If m_CacheObject.Enabled And m_Action = TDDNActions.UpdateOrInsertNew Then
                    Return "Caching Enabled..."
                Else
                    Return "Cache Wizard..."
                End If
            End Get
            Set(ByVal Value As String)
                '--Do nothing.  Display only
            End Set
        End Property
        ''' <summary>
        ''' Default is declared first, so it is the zero value the TextEncoding getter falls back
        ''' to.
        ''' </summary>
        Public Enum TDDNEncodingTypes
            [Default]
            ASCII
            BigEndianUnicode
            Unicode
            UTF7
            UTF8
        End Enum
        ''' <summary>
        ''' ValidateObject rejects None for outputs and requires a key column for UpdateOnly,
        ''' UpdateOrInsertNew and DeleteOnKeyMatch.
        ''' </summary>
        Public Enum TDDNActions
            None
            ClearThenInsert
            InsertOnly
            UpdateOnly
            UpdateOrInsertNew
            DeleteOnKeyMatch
        End Enum
        ''' <summary>
        ''' Yes is the zero value and also Initialize's default, so generation is on unless it is
        ''' turned off.
        ''' </summary>
        Public Enum TDDNSQLGenerate
            Yes
            No
        End Enum
        ''' <summary>
        ''' The choice applied when a PreDML or PostDML statement fails; both default to AbortJob.
        ''' </summary>
        Public Enum TDDNPrePostActions
            AbortJob
            ContinueOn
        End Enum
    End Class
End Namespace
