' Represents a database table as a configurable document object, holding its server, credential,
' table, SQL, transaction and cache settings and checking them before a job runs. Property setters
' edit private fields, mark the attached XDocument changed, and in some cases rebuild the connect
' string or regenerate the select SQL through SQLBuilder. Persistence goes through the
' xmlPGDBCRObject holder: SyncronizeSerializedMembers copies the fields into it before
' serializing, and InitializeSerializedMembers copies them back afterwards. Clone follows that
' same order. Runtime links such as the document, container, image lists and connection are not
' persisted and are reattached through SetExternalMembers.
Imports System.Text
Imports System.ComponentModel
Imports PelreTo.PririRia
Imports System.Runtime.Serialization
Imports System.Drawing.Design
Imports DevExpress.Utils

Namespace AldaZo
''' <summary>
''' Supports binary serialization through the ISerializable constructor and GetObjectData, and XML
''' serialization through Clone. In both paths the settings travel in holder objects, because every
''' settings property is marked XmlIgnore.
''' </summary>
<Serializable()> _
Public Class PGDBCRObjectIcon : Inherits CRObjectIcon : Implements System.Runtime.Serialization.ISerializable

#Region "Class Properties"
    ''' <summary>
    ''' Marked XmlIgnore, so it is not carried through XML serialization, and a Clone comes back
    ''' with the Nothing set by the parameterless constructor until SetExternalMembers supplies a
    ''' connection.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public MyConnection As SmartConnection
    ''' <summary>
    ''' Set by the constructors, SetExternalMembers, the WaitTime property and the holder. This
    ''' class only returns it and persists it.
    ''' </summary>
    Private m_ServerWaitTime As Integer
    Private m_ReadAmount As Int64
    ''' <summary>
    ''' Held as an Encoding instance at run time but persisted as a PGDBEncodingTypes value through
    ''' the TextEncoding property.
    ''' </summary>
    Private m_Encoding As Encoding
    Private m_DNSName As String
    Private m_UserName As String
    Private m_Password As String
    ''' <summary>
    ''' Only copied to and from the holder; no other member here assigns or reads it, and Initialize
    ''' leaves it Nothing.
    ''' </summary>
    Private m_HiddenPassword As String
    Private m_TableName As String
    Private m_Catalog As String
    Private m_Server As String
    ''' <summary>
    ''' The starting value depends on IOType (see Initialize). ValidateObject requires a non-None
    ''' value for output objects.
    ''' </summary>
    Private m_Action As PGDBActions
    Private m_GenerateSQL As PGDBSQLGenerate
    Private m_SQL As String
    ''' <summary>
    ''' Initialize does not set this or m_HAVING, so both stay Nothing until a property setter or
    ''' the holder assigns them.
    ''' </summary>
    Private m_WHERE As String
    Private m_HAVING As String
    ''' <summary>
    ''' Holds the last string built by _BuildConnectString or BuildViewableConnectString. Whichever
    ''' ran last is the value that SyncronizeSerializedMembers persists.
    ''' </summary>
    Private m_ConnectString As String
    Private m_OtherConnectStringParams As String
    Private m_PreDML As String
    Private m_PostDML As String
    Private m_OnPreDMLFailure As PGDBPrePostActions
    Private m_OnPostDMLFailure As PGDBPrePostActions
    Private m_DateTimeFormat As String
    Private m_SQLOutputFile As String
    Private m_CommandTimeout As Integer
    Private m_RowsPerTransaction As Integer
    Private m_AppendSQLWith As String
    Private m_PreTransactionSQL As String
    Private m_PostTransactionSQL As String
    Private m_RunningAs As PGDBRunningAs
    Private m_CreateTableSQL As String
    Private m_DropTable As Boolean
    ''' <summary>
    ''' Initialize and InitializeSerializedMembers both leave this non-Nothing, which the Cache
    ''' getter depends on when it reads Enabled.
    ''' </summary>
    Private m_CacheObject As CacheObject
    ''' <summary>
    ''' Serializable mirror of the private fields. It is written only by SyncronizeSerializedMembers
    ''' and read only by InitializeSerializedMembers.
    ''' </summary>
    Public xmlPGDBCRObject As xmlPGDBCRObjectIcon

#End Region

#Region "Construstors"
    ''' <summary>
    ''' Initialize runs after MyBase.New, so the IOType it tests is whatever the base constructor
    ''' has set by then.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)

        'set local class members
        MyBase.New(pDoc, pContainer, CRObjectType)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        Initialize()

    End Sub

    ''' <summary>
    ''' Parameterless constructor, which XmlSerializer needs when Clone deserializes. The document,
    ''' container and connection stay unset until SetExternalMembers is called.
    ''' </summary>
    Public Sub New()
        MyConnection = Nothing
        m_ServerWaitTime = 0
        Initialize()
    End Sub

    ''' <summary>
    ''' Restores only the two holder objects. It does not call Initialize, so the private fields
    ''' keep their type defaults and no F4 or Selected handlers are attached until other code runs.
    ''' </summary>
    Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        'set class properties
        Try
            xmlPGDBCRObject = New xmlPGDBCRObjectIcon
            ' A missing or unreadable entry is caught and leaves the holder Nothing instead of
            ' throwing out of deserialization.
            xmlPGDBCRObject = info.GetValue("xmlPGDBCRObject", GetType(xmlPGDBCRObjectIcon))
        Catch ex As Exception
            xmlPGDBCRObject = Nothing
        End Try
        Try
            xmlCRObjectIconObject = New xmlCRObjectIcon
            ' Same pattern for the base class holder, which is assigned here because the base
            ' constructor is not called with data.
            xmlCRObjectIconObject = info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon))
        Catch ex As Exception
            xmlCRObjectIconObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes the holder exactly as it stands and copies nothing from the private fields.
    ''' SyncronizeSerializedMembers must therefore run first, or stale holder values are stored.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        'set class properties
        info.AddValue("xmlPGDBCRObject", xmlPGDBCRObject)
        Serialize(info, context)

    End Sub

    ''' <summary>
    ''' Deep-copies the object by XML round-trip through a MemoryStream. Because the properties are
    ''' XmlIgnore, all state moves through the holders. The copy gets its own handlers from the
    ''' parameterless constructor but has no connection.
    ''' </summary>
    Public Function Clone() As PGDBCRObjectIcon

        Dim Ser As System.Xml.Serialization.XmlSerializer
        Dim ms As System.IO.MemoryStream
        Dim pgAcc As PGDBCRObjectIcon

        Try
            Ser = New System.Xml.Serialization.XmlSerializer(GetType(PGDBCRObjectIcon))
            ms = New System.IO.MemoryStream
            ' Pushes current field values into the holders. Without this, the serialized copy
            ' would carry whatever the holders held from the last sync.
            SyncronizeSerializedMembers()
            Ser.Serialize(ms, Me)
            ' The stream has to be rewound to the start, otherwise Deserialize would begin reading
            ' at the end of the written data.
            ms.Seek(0, IO.SeekOrigin.Begin)
            ' Deserialization calls the parameterless constructor, so Initialize runs on the copy
            ' before its holder is filled from the stream.
            pgAcc = Ser.Deserialize(ms)
            ' Moves the holder values back into the copy's private fields, overwriting the
            ' defaults that Initialize set.
            pgAcc.InitializeSerializedMembers()
        Catch ex As Exception
            Throw ex
        End Try

        Return pgAcc

    End Function

    ''' <summary>
    ''' Clears both DML texts and sets Action to None. It does not call UpdateDMLExists or
    ''' SetDocChanged, so DMLExists keeps its earlier value until UpdateDMLExists runs.
    ''' </summary>
    Public Sub InitCacheProperties()
        m_PreDML = ""
        m_PostDML = ""
        m_Action = PGDBActions.None
    End Sub

    ''' <summary>
    ''' Sets every default in one place. Handlers are added on each call, and this method is only
    ''' called from the two non-serialization constructors.
    ''' </summary>
    Private Sub Initialize()
        'set class properties
        m_ReadAmount = 0
        m_Encoding = Encoding.Default
        m_DNSName = ""
        m_UserName = ""
        m_Password = ""
        m_TableName = ""
        m_Server = ""
        m_Catalog = ""
        m_ConnectString = ""
        m_OtherConnectStringParams = ""
        ' Primary input and reference objects start with Action None, which ValidateObject only
        ' rejects for outputs. Every other IOType starts as InsertOnly.
        If IOType = IOTypes.PrimaryInput Or IOType = IOTypes.Reference Then m_Action = PGDBActions.None Else m_Action = PGDBActions.InsertOnly
        m_PreDML = ""
        m_PostDML = ""
        m_OnPreDMLFailure = PGDBPrePostActions.AbortJob
        m_OnPostDMLFailure = PGDBPrePostActions.AbortJob
        m_GenerateSQL = PGDBSQLGenerate.Yes
        m_SQL = ""
        m_DateTimeFormat = "yyyy-MM-dd"
        m_SQLOutputFile = ""
        ' Default of 1800 seconds, which is 30 minutes. ValidateObject warns only when the value
        ' is 0.
        m_CommandTimeout = 1800
        m_RowsPerTransaction = 100
        ' The one-character default satisfies the length rule that the AppendSQLWith setter
        ' enforces.
        m_AppendSQLWith = ";"
        m_PreTransactionSQL = ""
        m_PostTransactionSQL = ""
        m_CreateTableSQL = ""
        m_DropTable = False
        m_RunningAs = PGDBRunningAs.PostgreSQL
        m_CacheObject = New CacheObject
        xmlPGDBCRObject = New xmlPGDBCRObjectIcon

        AddHandler CRObjectF4, AddressOf PGDBCRObjectIcon_F4
        AddHandler CRObjectSelected, AddressOf PGDBCRObjectIcon_Selected
    End Sub

#End Region

#Region "Private Subs"
    ''' <summary>
    ''' Guarded so that setters can run before a document is attached, as with the parameterless
    ''' constructor.
    ''' </summary>
    Private Sub SetDocChanged(ByVal Value As Boolean)
        If Not XDocument Is Nothing Then XDocument.DocumentChanged = Value
    End Sub

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Selects how _BuildConnectString treats the extra parameters. ForCode doubles embedded double
    ''' quotes, while ForInternal copies them unchanged.
    ''' </summary>
    Public Enum ConnectStringTypes
        ForCode
        ForInternal
    End Enum

    ''' <summary>
    ''' Runs when the base raises FileStructureChange. It regenerates the select SQL only when
    ''' GenerateSQL is Yes, then reopens the property grid without the True flag. Any exception from
    ''' positioning or showing the grid is swallowed.
    ''' </summary>
    Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
        'update Me.SQLSelect
        If m_GenerateSQL = PGDBSQLGenerate.Yes Then
            '$ Update the output text with our newly selected fields
            Dim bld As New SQLBuilder(Me)
            m_SQL = bld.BuildSelectSQLStatement()
            bld = Nothing
            SetDocChanged(True)
        End If

        Try
            Dim x, y As Integer
            If Not MyBase.Container Is Nothing Then
                ' The / operator yields a Double that is rounded into the Integer. For example,
                ' Left 30 and Width 600 give 630/3 = 210, and Top 20 and Height 480 give 500/5 =
                ' 100.
                x = (MyBase.Container.Left + MyBase.Container.Width) / 3
                y = (MyBase.Container.Top + MyBase.Container.Height) / 5
                XDocument.ShowProperties(False, Me, MyBase.Name, x, y)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reattaches the non-persisted runtime objects, for example after deserialization or Clone. It
    ''' then recomputes DMLExists from the restored DML texts.
    ''' </summary>
    Public Sub SetExternalMembers(ByRef pDoc As XDocument, _
                                  ByVal pContainer As UserControl, _
                                  ByRef ptrConn As SmartConnection, _
                                  ByVal WaitTime As Integer, _
                                  ByVal LargeImageList As ImageList, _
                                  ByVal SmallImageList As ImageList)
        MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)
        MyConnection = ptrConn
        m_ServerWaitTime = WaitTime
        UpdateDMLExists()
    End Sub
    ''' <summary>
    ''' Sets DMLExists when either DML text has non-blank content. For example, PreDML "  " with
    ''' PostDML "DELETE FROM t" gives True, while both Nothing or blank gives False.
    ''' </summary>
    Public Sub UpdateDMLExists()
        DMLExists = False
        If m_PreDML IsNot Nothing Then
            If Not m_PreDML.Trim = "" Then DMLExists = True
        End If
        If m_PostDML IsNot Nothing Then
            If Not m_PostDML.Trim = "" Then DMLExists = True
        End If
    End Sub

    ''' <summary>
    ''' Must run before any serialization, because the holder is the only thing written. Keep the
    ''' field list in step with InitializeSerializedMembers when adding a setting.
    ''' </summary>
    Public Overrides Sub SyncronizeSerializedMembers()
        'set our xml serialized object
        xmlPGDBCRObject.m_ServerWaitTime = m_ServerWaitTime
        xmlPGDBCRObject.m_ReadAmount = m_ReadAmount
        ' The encoding is stored through TextEncoding's enum mapping rather than as the Encoding
        ' object itself.
        xmlPGDBCRObject.m_PGDBEncoding = TextEncoding
        xmlPGDBCRObject.m_DNSName = m_DNSName
        xmlPGDBCRObject.m_UserName = m_UserName
        xmlPGDBCRObject.m_Password = m_Password
        xmlPGDBCRObject.m_HiddenPassword = m_HiddenPassword
        xmlPGDBCRObject.m_TableName = m_TableName
        xmlPGDBCRObject.m_Server = m_Server
        xmlPGDBCRObject.m_Catalog = m_Catalog
        xmlPGDBCRObject.m_Action = m_Action
        xmlPGDBCRObject.m_GenerateSQL = m_GenerateSQL
        xmlPGDBCRObject.m_SQL = m_SQL
        xmlPGDBCRObject.m_WHERE = m_WHERE
        xmlPGDBCRObject.m_HAVING = m_HAVING
        xmlPGDBCRObject.m_ConnectString = m_ConnectString
        xmlPGDBCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
        xmlPGDBCRObject.m_PreDML = m_PreDML
        xmlPGDBCRObject.m_PostDML = m_PostDML
        xmlPGDBCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
        xmlPGDBCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
        xmlPGDBCRObject.m_DateTimeFormat = m_DateTimeFormat
        xmlPGDBCRObject.m_SQLOutputFile = m_SQLOutputFile
        xmlPGDBCRObject.m_CommandTimeout = m_CommandTimeout
        xmlPGDBCRObject.m_RowsPerTransaction = m_RowsPerTransaction
        xmlPGDBCRObject.m_AppendSQLWith = m_AppendSQLWith
        xmlPGDBCRObject.m_PreTransactionSQL = m_PreTransactionSQL
        xmlPGDBCRObject.m_PostTransactionSQL = m_PostTransactionSQL
        xmlPGDBCRObject.m_CreateTableSQL = m_CreateTableSQL
        xmlPGDBCRObject.m_DropTable = m_DropTable
        xmlPGDBCRObject.m_CacheObject = m_CacheObject
        xmlPGDBCRObject.m_RunningAs = m_RunningAs
        ' The base class members are synchronized after this class's own fields.
        MyBase.SyncronizeSerializedMembers()

    End Sub

    ''' <summary>
    ''' Reverse of SyncronizeSerializedMembers and expects xmlPGDBCRObject to be non-Nothing. It
    ''' assigns fields directly, so the connect string is not rebuilt here.
    ''' </summary>
    Public Overrides Sub InitializeSerializedMembers()
        'set class properties
        m_ServerWaitTime = xmlPGDBCRObject.m_ServerWaitTime
        m_ReadAmount = xmlPGDBCRObject.m_ReadAmount
        ' Goes through the TextEncoding setter, which maps the enum back to an Encoding instance
        ' and also marks an attached document changed.
        TextEncoding = xmlPGDBCRObject.m_PGDBEncoding
        m_DNSName = xmlPGDBCRObject.m_DNSName
        m_UserName = xmlPGDBCRObject.m_UserName
        m_Password = xmlPGDBCRObject.m_Password
        m_HiddenPassword = xmlPGDBCRObject.m_HiddenPassword
        m_TableName = xmlPGDBCRObject.m_TableName
        m_Server = xmlPGDBCRObject.m_Server
        m_Catalog = xmlPGDBCRObject.m_Catalog
        m_Action = xmlPGDBCRObject.m_Action
        m_GenerateSQL = xmlPGDBCRObject.m_GenerateSQL
        m_SQL = xmlPGDBCRObject.m_SQL
        m_WHERE = xmlPGDBCRObject.m_WHERE
        m_HAVING = xmlPGDBCRObject.m_HAVING
        m_ConnectString = xmlPGDBCRObject.m_ConnectString
        m_OtherConnectStringParams = xmlPGDBCRObject.m_OtherConnectStringParams
        m_PreDML = xmlPGDBCRObject.m_PreDML
        m_PostDML = xmlPGDBCRObject.m_PostDML
        m_OnPreDMLFailure = xmlPGDBCRObject.m_OnPreDMLFailure
        m_OnPostDMLFailure = xmlPGDBCRObject.m_OnPostDMLFailure
        m_DateTimeFormat = xmlPGDBCRObject.m_DateTimeFormat
        m_SQLOutputFile = xmlPGDBCRObject.m_SQLOutputFile
        m_CommandTimeout = xmlPGDBCRObject.m_CommandTimeout
        m_RowsPerTransaction = xmlPGDBCRObject.m_RowsPerTransaction
        m_AppendSQLWith = xmlPGDBCRObject.m_AppendSQLWith
        m_PreTransactionSQL = xmlPGDBCRObject.m_PreTransactionSQL
        m_PostTransactionSQL = xmlPGDBCRObject.m_PostTransactionSQL
        m_CreateTableSQL = xmlPGDBCRObject.m_CreateTableSQL
        m_DropTable = xmlPGDBCRObject.m_DropTable
        m_CacheObject = xmlPGDBCRObject.m_CacheObject
        ' Older or incomplete data may lack a cache object, and the Cache getter dereferences it,
        ' so a fresh one is created.
        If m_CacheObject Is Nothing Then m_CacheObject = New CacheObject
        m_RunningAs = xmlPGDBCRObject.m_RunningAs
        MyBase.InitializeSerializedMembers()

    End Sub

    ''' <summary>
    ''' Collects ValidationWarningClass entries for the object. It returns Nothing, not an empty
    ''' list, when there is nothing to report. The output-only checks are skipped when IsOutput is
    ''' False.
    ''' </summary>
    Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList

        Dim vwc As ValidationWarningClass
        Dim v As New ArrayList
        Dim fsCol As CRFs.CRStructure.FileStructure
        Dim KeyExists As Boolean
        Dim UseWrites As Boolean

        'if the object is an output object and the Action is None, report
        If IsOutput Then
            ' None is reported as an error only when the object is used as output.
            If m_Action = PGDBActions.None Then
                vwc = New ValidationWarningClass
                vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                vwc.ObjectName = Name & " (" & [Alias] & ")"
                vwc.ObjectType = "PGDB"
                vwc.Comment = "Output objects require the Action property to be set to something other than None"
                v.Add(vwc)
            End If
        End If

        ' A missing or empty ColumnLayout is a warning, not an error, for both inputs and outputs.
        If ColumnLayout Is Nothing OrElse ColumnLayout.Count = 0 Then
            vwc = New ValidationWarningClass
            vwc.WarningType = ValidationWarningClass.WarningTypes.Warning
            vwc.ObjectName = Name & " (" & [Alias] & ")"
            vwc.ObjectType = "PGDB"
            vwc.Comment = "No columns are defined for this object in the ColumnLayout property"
            v.Add(vwc)
        End If

        ' Nothing and blank or whitespace-only Server values produce the same error, handled in
        ' two branches.
        If m_Server IsNot Nothing Then
            If m_Server.Trim = "" Then
                vwc = New ValidationWarningClass
                vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                vwc.ObjectName = Name & " (" & [Alias] & ")"
                vwc.ObjectType = "PGDB"
                vwc.Comment = "No Server is defined for this object"
                v.Add(vwc)
            End If
        Else
            vwc = New ValidationWarningClass
            vwc.WarningType = ValidationWarningClass.WarningTypes.Error
            vwc.ObjectName = Name & " (" & [Alias] & ")"
            vwc.ObjectType = "PGDB"
            vwc.Comment = "No Server is defined for this object"
            v.Add(vwc)
        End If

        ' Same two-branch pattern for the table name.
        If m_TableName IsNot Nothing Then
            If m_TableName.Trim = "" Then
                vwc = New ValidationWarningClass
                vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                vwc.ObjectName = Name & " (" & [Alias] & ")"
                vwc.ObjectType = "PGDB"
                vwc.Comment = "No Table name has been defined"
                v.Add(vwc)
            End If
        Else
            vwc = New ValidationWarningClass
            vwc.WarningType = ValidationWarningClass.WarningTypes.Error
            vwc.ObjectName = Name & " (" & [Alias] & ")"
            vwc.ObjectType = "PGDB"
            vwc.Comment = "No Table name has been defined"
            v.Add(vwc)
        End If

        'make sure Alias is not null
        If [Alias].Trim = "" Then
            ' This check and the Name check below are outside any Try, unlike the later ones.
            vwc = New ValidationWarningClass
            vwc.WarningType = ValidationWarningClass.WarningTypes.Error
            vwc.ObjectName = Name & " (" & [Alias] & ")"
            vwc.ObjectType = "PGDB"
            vwc.Comment = "Alias cannot be null"
            v.Add(vwc)
        End If

        'make sure Object Name is not null
        If Name.Trim = "" Then
            vwc = New ValidationWarningClass
            vwc.WarningType = ValidationWarningClass.WarningTypes.Error
            vwc.ObjectName = Name & " (" & [Alias] & ")"
            vwc.ObjectType = "PGDB"
            vwc.Comment = "Object Name property cannot be null"
            v.Add(vwc)
        End If

        'if the CommandTimeout has not been set, throw a warning
        Try
            ' Negative values cannot reach here through the property, because the CommandTimeout
            ' setter clamps them to 0.
            If m_CommandTimeout = 0 Then
                vwc = New ValidationWarningClass
                vwc.WarningType = ValidationWarningClass.WarningTypes.Warning
                vwc.ObjectName = Name & " (" & [Alias] & ")"
                vwc.ObjectType = "PGDB"
                vwc.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                v.Add(vwc)
            End If
        Catch ex As Exception
        End Try

        'if this is an output object and the action is update, update or insert, or delete on key match and 
        'there is no key set in ColumnLayout, throw an error 
        Try
            If IsOutput Then
                ' These three actions locate existing rows, so at least one ColumnLayout entry
                ' must have IsKey set. For example, UpdateOnly with no key column gives "No Key
                ' set in ColumnLayout.  UpdateOnly requires a key column to be defined".
                If (m_Action = PGDBActions.UpdateOnly) _
                Or (m_Action = PGDBActions.UpdateOrInsertNew) _
                Or (m_Action = PGDBActions.DeleteOnKeyMatch) Then
                    KeyExists = False
                    If ColumnLayout IsNot Nothing Then
                        ' Stops at the first key column, since one is enough.
                        For Each fsCol In ColumnLayout
                            If fsCol.IsKey Then
                                KeyExists = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not KeyExists Then
                        vwc = New ValidationWarningClass
                        vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                        vwc.ObjectName = Name & " (" & [Alias] & ")"
                        vwc.ObjectType = "PGDB"
                        vwc.Comment = "No Key set in ColumnLayout.  " & m_Action.ToString & " requires a key column to be defined"
                        v.Add(vwc)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        'throw error if this is an output object and there is no write set in the column layout
        Try
            If IsOutput Then
                ' UseWrites starts True and is cleared by any column with ShouldWrite, so it ends
                ' True only when no column writes. An empty layout also ends True, but a Nothing
                ' layout skips this check.
                UseWrites = True
                If Not ColumnLayout Is Nothing Then
                    For Each fsCol In ColumnLayout
                        If fsCol.ShouldWrite Then
                            UseWrites = False
                        End If
                    Next
                    If UseWrites Then
                        vwc = New ValidationWarningClass
                        vwc.WarningType = ValidationWarningClass.WarningTypes.Error
                        vwc.ObjectName = Name & " (" & [Alias] & ")"
                        vwc.ObjectType = "PGDB"
                        vwc.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                        v.Add(vwc)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        'return the list of warnings
        If v.Count = 0 Then
            ' An empty list becomes Nothing, so callers test for Nothing rather than a zero Count.
            v = Nothing
        End If
        Return v

    End Function

    ''' <summary>
    ''' Returns the enum member name, for example "UpdateOrInsertNew".
    ''' </summary>
    Public Function GetActionAsString() As String
        Return m_Action.ToString
    End Function

    ''' <summary>
    ''' Builds a new empty list on every call.
    ''' </summary>
    Public Function GetCapableConversions() As ArrayList

        'create a list
        Dim v As New ArrayList

        'return an empty list for now
        Return v

    End Function

    ''' <summary>
    ''' Copies the connection settings out through ByRef parameters and always returns True. The
    ''' data source parameter maps to m_DNSName.
    ''' </summary>
    Public Function GetConnectionInfo(ByRef sTblName As String, _
                                      ByRef sDataSource As String, _
                                      ByRef sUser As String, _
                                      ByRef sPwd As String, _
                                      ByRef sCatalog As String, _
                                      ByRef sOtherParams As String, _
                                      ByRef sServer As String) As Boolean

        'return the variables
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
    ''' Stores all seven values at once and then rebuilds the ForCode connect string. It always
    ''' returns True and does not call SetDocChanged.
    ''' </summary>
    Public Function SetConnectionInfo(ByVal sTblName As String, _
                                      ByVal sDataSource As String, _
                                      ByVal sUser As String, _
                                      ByVal sPwd As String, _
                                      ByVal sCatalog As String, _
                                      ByVal sOtherParams As String, _
                                      ByVal sServer As String) As Boolean

        'set the member values
        m_TableName = sTblName
        m_DNSName = sDataSource
        m_UserName = sUser
        m_Password = sPwd
        m_Catalog = sCatalog
        m_OtherConnectStringParams = sOtherParams
        m_Server = sServer
        BuildConnectString()
        Return True

    End Function

    ''' <summary>
    ''' Builds Server first, which is always present even when empty, then appends each optional
    ''' part that is non-blank. For example, Server "db1", user "u1", password "pw", database
    ''' "sales" and other params "Timeout=30" give "Server=db1;User
    ''' ID=u1;Password=pw;Database=sales;Timeout=30".
    ''' </summary>
    Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String

        Dim str As String

        'initialize the string
        str = ""

        'add server information
        str &= "Server=" & m_Server

        'add UserName information
        If Not m_UserName Is Nothing Then
            ' User ID and Password are each left out entirely when Nothing or whitespace-only.
            If Not m_UserName.Trim = "" Then
                'set the UserID
                str &= ";User ID=" & m_UserName
            End If
        End If

        'add password information
        If Not m_Password Is Nothing Then
            If Not m_Password.Trim = "" Then
                'set the Password
                str &= ";Password=" & m_Password
            End If
        End If

        'add catalog information if applicable
        If Not m_Catalog Is Nothing Then
            ' Uses the VB Trim function, which treats Nothing as an empty string, so the Nothing
            ' check above only keeps the style consistent.
            If Not Trim(m_Catalog) = "" Then str &= ";Database=" & m_Catalog
        End If

        'add other connect string information if applicable
        If Not m_OtherConnectStringParams Is Nothing Then
            If Not m_OtherConnectStringParams.Trim = "" Then
                ' For ForCode, each double quote is doubled, which is how a quote is written
                ' inside a VB string literal. For example, App="x" becomes App=""x"".
                If ct = ConnectStringTypes.ForCode Then
                    Dim strOtherParams As String
                    If InStr(m_OtherConnectStringParams, """") > 0 Then
                        strOtherParams = m_OtherConnectStringParams.Replace("""", """""")
                    Else : strOtherParams = m_OtherConnectStringParams
                    End If
                    str &= ";" & strOtherParams
                Else : str &= ";" & m_OtherConnectStringParams
                End If
            End If
        End If

        ' Caches the result in m_ConnectString, so the last build type determines what gets
        ' persisted.
        m_ConnectString = str
        Return m_ConnectString

    End Function

    ''' <summary>
    ''' The ForCode form, used by every setter in this class that changes a connection part.
    ''' </summary>
    Public Function BuildConnectString() As String
        Return _BuildConnectString(ConnectStringTypes.ForCode)
    End Function

    ''' <summary>
    ''' The ForInternal form, which keeps the extra parameters' quotes unescaped.
    ''' </summary>
    Public Function BuildConnectStringInternal() As String
        Return _BuildConnectString(ConnectStringTypes.ForInternal)
    End Function

    ''' <summary>
    ''' Follows the same part order and blank rules as _BuildConnectString, but masks the password
    ''' and never escapes quotes.
    ''' </summary>
    Public Function BuildViewableConnectString() As String
        'this function will create a connect string for display
        'on the property grid that will not show the password

        Dim str As String
        Dim s As String
        Dim i As Integer

        'initialize the string
        str = ""

        'create a sample string of *'s
        s = ""
        ' The mask has one asterisk per character of the untrimmed password. For example, "abc "
        ' gives "****".
        If Not m_Password Is Nothing AndAlso m_Password.Length > 0 Then
            For i = 0 To m_Password.Length - 1
                s += "*"
            Next
        End If

        'add server information
        str &= "Server=" & m_Server

        'add UserName information
        If m_UserName IsNot Nothing Then
            If Not m_UserName.Trim = "" Then
                'set the UserID
                str &= ";User ID=" & m_UserName
            End If
        End If

        'add password information
        If m_Password IsNot Nothing Then
            ' A whitespace-only password is left out, even though the mask for it was built above.
            If Not m_Password.Trim = "" Then
                'set the Password
                str &= ";Password=" & s
            End If
        End If

        'add catalog information if applicable
        If m_Catalog IsNot Nothing Then
            If Not Trim(m_Catalog) = "" Then str &= ";Database=" & m_Catalog
        End If

        'add other connect string information if applicable
        If m_OtherConnectStringParams IsNot Nothing Then
            If Not m_OtherConnectStringParams.Trim = "" Then
                str &= ";" & m_OtherConnectStringParams
            End If
        End If

        ' Overwrites the cached connect string with the masked text. Because the ConnectString
        ' getter calls this, reading that property changes what is persisted until another build
        ' runs.
        m_ConnectString = str
        Return m_ConnectString

    End Function

    ''' <summary>
    ''' Opens the property grid with the True flag, at the same position formula that
    ''' FileStructureChanged uses.
    ''' </summary>
    Private Sub PGDBCRObjectIcon_F4()
        Dim x, y As Integer
        x = (MyBase.Container.Left + MyBase.Container.Width) / 3
        y = (MyBase.Container.Top + MyBase.Container.Height) / 5
        XDocument.ShowProperties(True, Me, MyBase.Name, x, y)
    End Sub
    ''' <summary>
    ''' Same as the F4 handler but passes False, and is raised when the object is selected.
    ''' </summary>
    Private Sub PGDBCRObjectIcon_Selected()
        Dim x, y As Integer
        x = (MyBase.Container.Left + MyBase.Container.Width) / 3
        y = (MyBase.Container.Top + MyBase.Container.Height) / 5
        XDocument.ShowProperties(False, Me, MyBase.Name, x, y)
    End Sub
    ''' <summary>
    ''' The document setting decides whether a double-click opens the column layout form modally or
    ''' behaves like F4. The form is disposed once ShowDialog returns.
    ''' </summary>
    Private Sub PGDBCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
        Dim fsForm As FileStructureForm
        If Me.XDocument.DblClickObjectOpensColumnLayout Then
            fsForm = New FileStructureForm(Me, Me.XDocument.CurrentRoles)
            fsForm.ShowDialog()
            fsForm.Dispose()
            fsForm = Nothing
        Else
            PGDBCRObjectIcon_F4()
        End If
    End Sub

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Read-only view of the connection supplied through the constructor or SetExternalMembers.
    ''' </summary>
    <Browsable(False), Xml.Serialization.XmlIgnore()> Public ReadOnly Property Connection() As SmartConnection
        Get
            Return MyConnection
        End Get
    End Property
    ''' <summary>
    ''' Hidden from the grid and excluded from XML, but still persisted through the holder. It
    ''' defaults to PGDBRunningAs.PostgreSQL.
    ''' </summary>
    <Browsable(False), Xml.Serialization.XmlIgnore()> _
    Public Property RunningAs() As PGDBRunningAs
        Get
            Return m_RunningAs
        End Get
        Set(ByVal Value As PGDBRunningAs)
            m_RunningAs = Value
        End Set
    End Property
    <Browsable(False), Xml.Serialization.XmlIgnore()> Public Property WaitTime() As Integer
        Get
            Return m_ServerWaitTime
        End Get
        Set(ByVal Value As Integer)
            m_ServerWaitTime = Value
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the property grid, but it still marks the document changed when set.
    ''' </summary>
    <Browsable(False), Category("Data Settings"), Xml.Serialization.XmlIgnore()> Public Property ReadAmount() As Int64
        Get
            Return m_ReadAmount
        End Get
        Set(ByVal Value As Int64)
            m_ReadAmount = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Maps the Encoding object to the enum by reference identity with the six static Encoding
    ''' instances. Any other instance matches none of them and returns the zero value, [Default].
    ''' </summary>
    <Browsable(False), Xml.Serialization.XmlIgnore()> Public Property TextEncoding() As PGDBEncodingTypes
        Get
            'map the encoding object to the enumeration
            Dim enc As PGDBEncodingTypes
            If m_Encoding Is Encoding.ASCII Then
                enc = PGDBEncodingTypes.ASCII
            End If
            If m_Encoding Is Encoding.BigEndianUnicode Then
                enc = PGDBEncodingTypes.BigEndianUnicode
            End If
            If m_Encoding Is Encoding.Default Then
                enc = PGDBEncodingTypes.Default
            End If
            If m_Encoding Is Encoding.Unicode Then
                enc = PGDBEncodingTypes.Unicode
            End If
            If m_Encoding Is Encoding.UTF7 Then
                enc = PGDBEncodingTypes.UTF7
            End If
            If m_Encoding Is Encoding.UTF8 Then
                enc = PGDBEncodingTypes.UTF8
            End If
            Return enc
        End Get
        Set(ByVal Value As PGDBEncodingTypes)

            'convert the enumeration into an encoding object
            Select Case Value
                ' An enum value outside the six cases leaves m_Encoding unchanged, although the
                ' document is still marked changed.
                Case PGDBEncodingTypes.ASCII
                    m_Encoding = Encoding.ASCII
                Case PGDBEncodingTypes.BigEndianUnicode
                    m_Encoding = Encoding.BigEndianUnicode
                Case PGDBEncodingTypes.Default
                    m_Encoding = Encoding.Default
                Case PGDBEncodingTypes.Unicode
                    m_Encoding = Encoding.Unicode
                Case PGDBEncodingTypes.UTF7
                    m_Encoding = Encoding.UTF7
                Case PGDBEncodingTypes.UTF8
                    m_Encoding = Encoding.UTF8
            End Select
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Direct access to the Encoding object, bypassing the enum mapping. The value persists only if
    ''' it is one of the six instances that TextEncoding recognises.
    ''' </summary>
    <Browsable(False), Xml.Serialization.XmlIgnore()> Public Property Encoding() As Encoding
        Get
            Return m_Encoding
        End Get
        Set(ByVal Value As Encoding)
            m_Encoding = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Stored in m_DNSName. It triggers a ForCode rebuild like the other connection setters.
    ''' </summary>
    <Browsable(False), Category("Data Settings"), Xml.Serialization.XmlIgnore()> Public Property DataProvider() As String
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
    ''' Changing the extra parameters rebuilds the ForCode connect string immediately.
    ''' </summary>
    <Xml.Serialization.XmlIgnore(), Category("Data Settings"), _
     Description("Other Connect String Parameters, see help file for additional Teradata-specific options")> Public Property ConnectStringOtherParams() As String
        Get
            Return m_OtherConnectStringParams
        End Get
        Set(ByVal Value As String)
            m_OtherConnectStringParams = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property
    <Category("Data Settings"), _
     Description("Max seconds to wait for a command to complete"), _
     Xml.Serialization.XmlIgnore()> _
    Public Property CommandTimeout() As Integer
        Get
            Return m_CommandTimeout
        End Get
        Set(ByVal Value As Integer)
            ' Negative input is clamped, so -5 is stored as 0, which ValidateObject then warns
            ' about.
            If Value < 0 Then Value = 0
            m_CommandTimeout = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' This setter does not refresh DMLExists. That flag is only recomputed by UpdateDMLExists, for
    ''' example through SetExternalMembers.
    ''' </summary>
    <Editor(GetType(UITypePreDMLEditor), GetType(UITypeEditor)), _
     Description("Before this object executes it will run this SQL Statement (insert, update, delete...)"), _
     Xml.Serialization.XmlIgnore(), Category("SQL")> _
    Public Property PreDML() As String
        Get
            Return m_PreDML
        End Get
        Set(ByVal Value As String)
            m_PreDML = Value
            SetDocChanged(True)
        End Set
    End Property
    <Editor(GetType(UITypePostDMLEditor), GetType(UITypeEditor)), _
     Description("After this object executes it will run this SQL Statement (insert, update, delete...)"), _
     Category("SQL"), Xml.Serialization.XmlIgnore()> _
    Public Property PostDML() As String
        Get
            Return m_PostDML
        End Get
        Set(ByVal Value As String)
            m_PostDML = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the grid and not used by anything shown here, but persisted through the holder.
    ''' </summary>
    <Browsable(False), Category("Data Settings"), Xml.Serialization.XmlIgnore()> _
    Public Property PreTransactionSQL() As String
        Get
            Return m_PreTransactionSQL
        End Get
        Set(ByVal value As String)
            m_PreTransactionSQL = value
            SetDocChanged(True)
        End Set
    End Property
    <Browsable(False), Category("Data Settings"), Xml.Serialization.XmlIgnore()> Public Property PostTransactionSQL() As String
        Get
            Return m_PostTransactionSQL
        End Get
        Set(ByVal value As String)
            m_PostTransactionSQL = value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to AbortJob, set in Initialize.
    ''' </summary>
    <Category("SQL"), _
     Description("Action to take if PreDML Statement fails"), _
     Xml.Serialization.XmlIgnore()> _
    Public Property OnPreDMLFailure() As PGDBPrePostActions
        Get
            Return m_OnPreDMLFailure
        End Get
        Set(ByVal Value As PGDBPrePostActions)
            m_OnPreDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property
    <Category("SQL"), _
     Description("Action to take if PostDML Statement fails"), _
     Xml.Serialization.XmlIgnore()> _
    Public Property OnPostDMLFailure() As PGDBPrePostActions
        Get
            Return m_OnPostDMLFailure
        End Get
        Set(ByVal Value As PGDBPrePostActions)
            m_OnPostDMLFailure = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' The getter turns Nothing into an empty string and stores it, so callers never receive
    ''' Nothing.
    ''' </summary>
    <Category("SQL"), _
     Description("Create table statement: used to pre-create an output table prior to running the job"), _
     Editor(GetType(UITypeCreateTableEditor), GetType(UITypeEditor)), _
     Xml.Serialization.XmlIgnore()> _
    Public Property CreateTable() As String
        Get
            If m_CreateTableSQL Is Nothing Then m_CreateTableSQL = ""
            Return m_CreateTableSQL
        End Get
        Set(ByVal value As String)
            m_CreateTableSQL = value
            SetDocChanged(True)
        End Set
    End Property
    <Browsable(False), Xml.Serialization.XmlIgnore()> _
    Public Property DropTable() As Boolean
        Get
            Return m_DropTable
        End Get
        Set(ByVal value As Boolean)
            m_DropTable = value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Returns "DROP TABLE " followed by the raw table name when DropTable is on, for example "DROP
    ''' TABLE sales", and otherwise an empty string.
    ''' </summary>
    <Browsable(False), Xml.Serialization.XmlIgnore()> Public ReadOnly Property GetDropTableStatement() As String
        Get
            If m_DropTable Then
                Return "DROP TABLE " & m_TableName
            Else : Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Edits the user name through the user and password editor, and rebuilds the ForCode connect
    ''' string.
    ''' </summary>
    <Editor(GetType(UITypeUserPassEditor), GetType(UITypeEditor)), _
     Category("Data Settings"), _
     Description("Username and Password used to connect to the data source"), _
     Xml.Serialization.XmlIgnore()> _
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
    ''' <summary>
    ''' Hidden from the grid. Setting it rebuilds the ForCode connect string, which then contains
    ''' the password in clear form.
    ''' </summary>
    <Browsable(False), Xml.Serialization.XmlIgnore()> Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' After the table changes, the select SQL is regenerated when GenerateSQL is Yes, replacing
    ''' any hand-written SQLSelect text.
    ''' </summary>
    <Editor(GetType(UITypeSelectTableEditor), GetType(UITypeEditor)), _
     Category("Data Settings"), _
     Description("Database Table name"), _
     Xml.Serialization.XmlIgnore()> _
    Public Property TableName() As String
        Get
            Return m_TableName
        End Get
        Set(ByVal Value As String)
            m_TableName = Value
            SetDocChanged(True)
            If m_GenerateSQL = PGDBSQLGenerate.Yes Then
                Dim bld As New SQLBuilder(Me)
                m_SQL = bld.BuildSelectSQLStatement()
                bld = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Like the other connection parts, a change rebuilds the ForCode connect string.
    ''' </summary>
    <Category("Data Settings"), _
     Description("Database Server name"), _
     Xml.Serialization.XmlIgnore()> Public Property Server() As String
        Get
            Return m_Server
        End Get
        Set(ByVal Value As String)
            m_Server = Value
            BuildConnectString()
            SetDocChanged(True)
        End Set
    End Property
    <Category("Data Settings"), _
     Description("Database if applicable"), _
     Xml.Serialization.XmlIgnore()> _
    Public Property Database() As String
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
    ''' When GenerateSQL is Yes, changing the action also regenerates the select SQL from the
    ''' current state.
    ''' </summary>
    <Category("Data Settings"), _
     Description("Update type used for output data sources only"), _
     Xml.Serialization.XmlIgnore()> _
    Public Property Action() As PGDBActions
        Get
            Return m_Action
        End Get
        Set(ByVal Value As PGDBActions)
            m_Action = Value
            SetDocChanged(True)
            If m_GenerateSQL = PGDBSQLGenerate.Yes Then
                Dim bld As New SQLBuilder(Me)
                m_SQL = bld.BuildSelectSQLStatement()
                bld = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Switching to Yes regenerates the SQL at once. Switching to No keeps whatever SQL is already
    ''' stored.
    ''' </summary>
    <Category("SQL"), _
     Description("Should the system attempt to generate the SQL"), _
     Xml.Serialization.XmlIgnore()> _
    Public Property GenerateSQL() As PGDBSQLGenerate
        Get
            Return m_GenerateSQL
        End Get
        Set(ByVal Value As PGDBSQLGenerate)
            m_GenerateSQL = Value
            SetDocChanged(True)
            If Value = PGDBSQLGenerate.Yes Then
                Dim bld As New SQLBuilder(Me)
                m_SQL = bld.BuildSelectSQLStatement()
                bld = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hand edits stay only while GenerateSQL is No. With Yes, the next table, action or file
    ''' structure change overwrites them.
    ''' </summary>
    <Category("SQL"), _
     Description("SQL Select Statement: used for input data objects"), _
     Editor(GetType(UITypeSQLEditor), GetType(UITypeEditor)), _
     Xml.Serialization.XmlIgnore()> _
    Public Property SQLSelect() As String
        Get
            Return m_SQL
        End Get
        Set(ByVal Value As String)
            m_SQL = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Stored and persisted only. Nothing shown here adds it to the generated SQL directly.
    ''' </summary>
    <Browsable(False), Xml.Serialization.XmlIgnore()> Property WhereClause() As String
        Get
            Return m_WHERE
        End Get
        Set(ByVal Value As String)
            m_WHERE = Value
            SetDocChanged(True)
        End Set
    End Property
    <Browsable(False), Xml.Serialization.XmlIgnore()> Property HavingClause() As String
        Get
            Return m_HAVING
        End Get
        Set(ByVal Value As String)
            m_HAVING = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Read-only display value built on each read from BuildViewableConnectString, so the password
    ''' appears as asterisks.
    ''' </summary>
    <Category("Data Settings"), _
     Description("Connect String used for this Data Object"), _
     Xml.Serialization.XmlIgnore()> _
    Public ReadOnly Property ConnectString() As String
        Get
            Return BuildViewableConnectString()
        End Get
    End Property
    ''' <summary>
    ''' Defaults to "yyyy-MM-dd" from Initialize.
    ''' </summary>
    <Editor(GetType(UITypeDateFormatBuilder), GetType(UITypeEditor)), _
     Category("Data Settings"), _
     Description("Default date format for incoming DateTime type columns"), _
     Xml.Serialization.XmlIgnore()> _
    Public Property DateTimeFormat() As String
        Get
            Return m_DateTimeFormat
        End Get
        Set(ByVal Value As String)
            m_DateTimeFormat = Value
            SetDocChanged(True)
        End Set
    End Property
    <Category("SQL"), _
     Description("Path and filename to SQL output file (output only). Set to log SQL statements."), _
     Xml.Serialization.XmlIgnore()> _
    Public Property SQLOutputFile() As String
        Get
            Return m_SQLOutputFile
        End Get
        Set(ByVal Value As String)
            m_SQLOutputFile = Value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' No range check is applied, so zero or negative values are stored as given. The default is
    ''' 100.
    ''' </summary>
    <Category("Transactional Properties"), _
     Description("Number of SQL rows to process in a single database transaction set"), _
     Xml.Serialization.XmlIgnore()> _
    Public Property RowsPerTransaction() As Integer
        Get
            Return m_RowsPerTransaction
        End Get
        Set(ByVal Value As Integer)
            m_RowsPerTransaction = Value
            SetDocChanged(True)
        End Set
    End Property
    <Category("SQL"), _
    Description("Character to append to the end of all SQL Statements when using batch transactions (i.e. "";"""), _
    Xml.Serialization.XmlIgnore()> _
    Public Property AppendSQLWith() As String
        Get
            Return m_AppendSQLWith
        End Get
        Set(ByVal Value As String)
            ' Length is measured after trimming, but the untrimmed value is stored: " ; " trims to
            ' one character and is kept as " ; ". "ab" shows a message box and leaves the old
            ' value and the document state unchanged.
            If Value.Trim.Length > 0 Then
                If Value.Trim.Length > 1 Then
                    MsgBox("Property cannot be greater than 1 character in length", MsgBoxStyle.Information, "Validation")
                Else
                    m_AppendSQLWith = Value
                    SetDocChanged(True)
                End If
            Else
                ' Blank or whitespace-only input clears the suffix to an empty string.
                m_AppendSQLWith = ""
                SetDocChanged(True)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Always reports False and ignores assignments.
    ''' </summary>
    <Browsable(False), Xml.Serialization.XmlIgnore()> Public Property UseStoredProcedures() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            'do nothing
        End Set
    End Property
    ''' <summary>
    ''' Accepts Nothing. InitializeSerializedMembers replaces a Nothing cache with a new object, but
    ''' this setter does not.
    ''' </summary>
    <Browsable(False), Xml.Serialization.XmlIgnore()> _
    Public Property CacheObj() As CacheObject
        Get
            Return m_CacheObject
        End Get
        Set(ByVal value As CacheObject)
            m_CacheObject = value
            SetDocChanged(True)
        End Set
    End Property
    ''' <summary>
    ''' Display-only text for the cache wizard editor; the setter discards its value. It reports
    ''' "Caching Enabled..." only when the cache is enabled and Action is UpdateOrInsertNew.
    ''' </summary>
    <Category("Data Settings")> _
    <RefreshPropertiesAttribute(RefreshProperties.Repaint)> _
    <NotifyParentProperty(True)> _
    <Editor(GetType(UITypeEditorCacheWizard), GetType(UITypeEditor))> _
    <Xml.Serialization.XmlIgnore()> _
    <Description("Cache database keys into memory. Used for the UpdateOrInsertNew action only.")> _
    Public Property Cache() As String
        Get
            If m_CacheObject.Enabled And m_Action = PGDBActions.UpdateOrInsertNew Then
                Return "Caching Enabled..."
            Else : Return "Cache Wizard..."
            End If
        End Get
        Set(ByVal value As String)

        End Set
    End Property
#End Region

#Region "Public Enumerations"
    ''' <summary>
    ''' Yes is the zero member and the Initialize default, which makes SQL regeneration active for
    ''' new objects.
    ''' </summary>
    Public Enum PGDBSQLGenerate As Integer
        Yes
        No
    End Enum
    ''' <summary>
    ''' None is the zero member. UpdateOnly, UpdateOrInsertNew and DeleteOnKeyMatch are the actions
    ''' that ValidateObject requires a key column for.
    ''' </summary>
    Public Enum PGDBActions As Integer
        None
        ClearThenInsert
        InsertOnly
        UpdateOnly
        UpdateOrInsertNew
        DeleteOnKeyMatch
    End Enum
    ''' <summary>
    ''' [Default] is the zero member, so it is also what the TextEncoding getter returns for an
    ''' unrecognised encoding.
    ''' </summary>
    Public Enum PGDBEncodingTypes As Integer
        [Default]
        ASCII
        BigEndianUnicode
        Unicode
        UTF7
        UTF8
    End Enum
    ''' <summary>
    ''' AbortJob is the zero member and the Initialize default for both pre- and post-DML failure
    ''' handling.
    ''' </summary>
    Public Enum PGDBPrePostActions As Integer
        AbortJob
        ContinueOn
    End Enum
    ''' <summary>
    ''' Selects the database flavour through RunningAs. Its zero member, PostgreSQL, is the
    ''' Initialize default.
    ''' </summary>
    Public Enum PGDBRunningAs As Integer
        PostgreSQL
        XtremeData
    End Enum
#End Region

End Class
End Namespace
