Imports PelreTo.PririRia
Imports PelreTo
Imports CRFs.CRStructure
Imports System.ComponentModel
Imports System.Text
Imports System.Xml.Serialization
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Runtime.Serialization

Namespace AldaZo

    ''' <summary>
    ''' Designer object for a Microsoft SQL Server table or query, as source or target. It works as
    ''' the ODBC object does but connects by server and catalog (SqlClient form of the connect
    ''' string). Settings live in private fields behind XmlIgnore properties; only the public
    ''' xmlMSSQLCRObject field carries them through serialization.
    ''' </summary>
    <Serializable()> _
    Public Class MSSQLCRObjectIcon
        Inherits CRObjectIcon
        Implements ISerializable


        Public Enum MSSQLEncodingTypes As Integer
            [Default]
            [ASCII]
            [BigEndianUnicode]
            [Unicode]
            [UTF7]
            [UTF8]
        End Enum
        'Added 68665
        Public Enum MSSQLSQLGenerate As Integer
            Yes
            No
        End Enum
        Public Enum MSSQLPrePostActions As Integer
            AbortJob
            ContinueOn
        End Enum
        ''' <summary>
        ''' Action matters only for outputs. ValidateObject rejects None on an output, and
        ''' UpdateOnly, UpdateOrInsertNew and DeleteOnKeyMatch also need a key column.
        ''' </summary>
        Public Enum MSSQLActions As Integer
            None
            ClearThenInsert
            InsertOnly
            UpdateOnly
            UpdateOrInsertNew
            DeleteOnKeyMatch
        End Enum

        ''' <summary>
        ''' Selects how _BuildConnectString treats the extra parameters: ForCode doubles every
        ''' double quote, ForInternal passes them through unchanged.
        ''' </summary>
        Public Enum ConnectStringTypes As Integer
            ForCode
            ForInternal

        End Enum

        ''' <summary>
        ''' Runtime-only: the connection is not serialized and is supplied again through
        ''' SetExternalMembers.
        ''' </summary>
        <XmlIgnore()> Private MyConnection As SmartConnection
        Private ServerWaitTime As Integer 'milliseconds server wait
        Private m_ReadAmount As Long
        Private m_Encoding As System.Text.Encoding
        Private m_DNSName As String
        Private m_Server As String
        Private m_Catalog As String
        Private m_UserName As String
        Private m_Password As String
        Private m_HiddenPassword As String
        Private m_TableName As String
        Private m_Action As MSSQLActions
        'Added 68665
        Private m_GenerateSQL As MSSQLSQLGenerate
        'Redundant below: better stored in XmlMSSQL object now
        Private m_SQL As String
        Private m_WHERE As String
        Private m_HAVING As String
        Private m_ConnectString As String
        Private m_OtherConnectStringParams As String
        Private m_PreDML As String
        Private m_PostDML As String
        'Added 4061
        Private m_OnPreDMLFailure As MSSQLPrePostActions
        Private m_OnPostDMLFailure As MSSQLPrePostActions
        'Added 21094
        Private m_DateTimeFormat As String
        'Added 22199
        Private m_SQLOutputFile As String
        'Added 34176
        Private m_CommandTimeout As Integer
        'Added 63544
        Private m_RowsPerTransaction As Integer
        Private m_AppendSQLWith As String
        Private m_PreTransactionSQL As String 'added 76917
        Private m_PostTransactionSQL As String 'added 76917
        Private m_CreateTableSQL As String
        Private m_DropTable As Boolean
        Private m_CacheObject As CacheObject


        ''' <summary>
        ''' Public so XmlSerializer includes it; every setting travels in this object.
        ''' </summary>
        Public xmlMSSQLCRObject As xmlMSSQLCRObjectIcon  '<-- "visible", serializable member

        ''' <summary>
        ''' Constructor used when the object is placed in a document with a live connection;
        ''' WaitTime is stored as given.
        ''' </summary>
        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)


            MyBase.New(pDoc, pContainer, CRObjectType)


            MyConnection = ptrConn
            ServerWaitTime = WaitTime
            Initialize()
        End Sub

        ''' <summary>
        ''' Parameterless constructor, which XmlSerializer needs. The object has no
        ''' connection and a zero wait time until SetExternalMembers supplies them.
        ''' </summary>
        Public Sub New()


            MyBase.New()


            MyConnection = Nothing
            ServerWaitTime = 0
            Initialize()
        End Sub

        ''' <summary>
        ''' Deserialization constructor. The key read here must match the one written in
        ''' GetObjectData.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)


            Try
                xmlMSSQLCRObject = New xmlMSSQLCRObjectIcon
                ' If the entry is missing or unreadable, GetValue throws. The field is then left
                ' Nothing and only the base data is restored by Deserialize.
                xmlMSSQLCRObject = CType(info.GetValue("xmlMSSQLCRObject", GetType(xmlMSSQLCRObjectIcon)), xmlMSSQLCRObjectIcon)

            Catch ex As Exception
                'Possibly old document
                xmlMSSQLCRObject = Nothing
            End Try

            Deserialize(info, context)

        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) _
         Implements ISerializable.GetObjectData
            ' The deserialization constructor reads this key back; renaming one side loses every
            ' SQL Server setting on load.
            info.AddValue("xmlMSSQLCRObject", xmlMSSQLCRObject)
            Serialize(info, context)
        End Sub

        ''' <summary>
        ''' Neither refreshes DMLExists nor marks the document changed; callers that need either
        ''' must do it themselves.
        ''' </summary>
        Public Sub InitCacheProperties()

            'Call when change ScriptType of MSSQL Icon from/to DB Extract 
            'This is necessary as these properties should not show for these two script types.

            m_PreDML = ""
            m_PostDML = ""
            m_Action = MSSQLActions.None

        End Sub

        ''' <summary>
        ''' Sets the defaults for a new object. It also registers the F4, key-down and selection
        ''' handlers, and each call adds them again.
        ''' </summary>
        Private Sub Initialize()

            m_ReadAmount = 0
            m_Encoding = System.Text.Encoding.Default
            m_DNSName = ""
            m_Server = ""
            m_Catalog = ""
            m_UserName = ""
            m_Password = ""
            m_TableName = ""
            m_ConnectString = ""
            m_OtherConnectStringParams = ""
            ' Input and reference objects start with Action None; every other IOType starts as
            ' InsertOnly.
            If IOType = IOTypes.PrimaryInput Or IOType = IOTypes.Reference Then
                m_Action = MSSQLActions.None
            Else
                m_Action = MSSQLActions.InsertOnly
            End If

            m_PreDML = ""
            m_PostDML = ""
            'Added 4061
            m_OnPreDMLFailure = MSSQLPrePostActions.AbortJob
            m_OnPostDMLFailure = MSSQLPrePostActions.AbortJob

            'Added 68665
            m_GenerateSQL = MSSQLSQLGenerate.Yes
            m_SQL = ""
            'Added 21094
            m_DateTimeFormat = ""
            'Added 22199
            m_SQLOutputFile = ""

            'Added 34176
            m_CommandTimeout = 1800 'default of 30 minutes is used by FDL system to Net.SQLClient object, so use same here

            ' Batch defaults: 1000 rows per transaction, with each statement ending in ";".
            m_RowsPerTransaction = 1000
            m_AppendSQLWith = ";"

            m_PreTransactionSQL = ""
            m_PostTransactionSQL = ""
            m_CreateTableSQL = ""
            m_DropTable = False

            m_CacheObject = New CacheObject

            xmlMSSQLCRObject = New xmlMSSQLCRObjectIcon

            AddHandler CRObjectF4, AddressOf MSSQLCRObjectIcon_F4
            AddHandler CRObjectKeyDown, AddressOf MSSQLCRObjectIcon_KeyDown
            AddHandler CRObjectSelected, AddressOf MSSQLCRObjectIcon_Selected

        End Sub

        ''' <summary>
        ''' Does nothing while no document is attached, so setters can run on a detached object.
        ''' </summary>
        Private Sub SetDocChanged(ByVal Value As Boolean)
            If Not Me.XDocument Is Nothing Then
                Me.XDocument.DocumentChanged = Value
            End If
        End Sub

        ''' <summary>
        ''' Re-attaches the runtime members that are not serialized. DMLExists is recomputed from
        ''' the loaded PreDML and PostDML.
        ''' </summary>
        Public Shadows Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)

            MyBase.SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)

            MyConnection = ptrConn
            ServerWaitTime = WaitTime
            UpdateDMLExists()


        End Sub
        'Added 4061
        Public Sub UpdateDMLExists()

            ' DMLExists is True when PreDML or PostDML holds anything besides whitespace; Nothing
            ' and blank both count as absent.
            DMLExists = False

            If m_PreDML IsNot Nothing Then
                If m_PreDML.Trim <> "" Then
                    DMLExists = True
                End If
            End If
            If m_PostDML IsNot Nothing Then
                If m_PostDML.Trim <> "" Then
                    DMLExists = True
                End If
            End If

        End Sub
        ''' <summary>
        ''' Copies every private setting into xmlMSSQLCRObject before serialization. Any new field
        ''' must be added here and in InitializeSerializedMembers with matching names. Otherwise it
        ''' resets to its default on save and load.
        ''' </summary>
        Public Overrides Sub SyncronizeSerializedMembers()

            xmlMSSQLCRObject.m_ServerWaitTime = WaitTime
            xmlMSSQLCRObject.m_ReadAmount = m_ReadAmount
            ' Stored as the enum, so only the six listed encodings survive a round trip; any other
            ' Encoding instance comes back as Default.
            xmlMSSQLCRObject.m_MSSQLEncoding = TextEncoding
            xmlMSSQLCRObject.m_DNSName = m_DNSName
            xmlMSSQLCRObject.m_Server = m_Server
            xmlMSSQLCRObject.m_Catalog = m_Catalog
            xmlMSSQLCRObject.m_UserName = m_UserName
            xmlMSSQLCRObject.m_Password = m_Password
            xmlMSSQLCRObject.m_HiddenPassword = m_HiddenPassword
            xmlMSSQLCRObject.m_TableName = m_TableName
            xmlMSSQLCRObject.m_Action = m_Action
            'Added 68665
            xmlMSSQLCRObject.m_GenerateSQL = m_GenerateSQL
            xmlMSSQLCRObject.m_SQL = m_SQL
            xmlMSSQLCRObject.m_WHERE = m_WHERE
            xmlMSSQLCRObject.m_HAVING = m_HAVING
            xmlMSSQLCRObject.m_ConnectString = m_ConnectString
            xmlMSSQLCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
            xmlMSSQLCRObject.m_PreDML = m_PreDML
            xmlMSSQLCRObject.m_PostDML = m_PostDML
            'Added 4061
            xmlMSSQLCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
            xmlMSSQLCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
            'Added 21094
            xmlMSSQLCRObject.m_DateTimeFormat = m_DateTimeFormat
            'Added 22199
            xmlMSSQLCRObject.m_SQLOutputFile = m_SQLOutputFile
            'Added 34176
            xmlMSSQLCRObject.m_CommandTimeout = m_CommandTimeout
            'Added 63544
            xmlMSSQLCRObject.m_RowsPerTransaction = m_RowsPerTransaction
            xmlMSSQLCRObject.m_AppendSQLWith = m_AppendSQLWith
            xmlMSSQLCRObject.m_PreTransactionSQL = m_PreTransactionSQL
            xmlMSSQLCRObject.m_PostTransactionSQL = m_PostTransactionSQL
            xmlMSSQLCRObject.m_CreateTableSQL = m_CreateTableSQL
            xmlMSSQLCRObject.m_DropTable = m_DropTable
            xmlMSSQLCRObject.m_CacheObject = m_CacheObject

            ' The base class syncs its own members last.
            MyBase.SyncronizeSerializedMembers()

        End Sub
        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers. It restores the private fields from
        ''' xmlMSSQLCRObject after loading or cloning, and xmlMSSQLCRObject must not be Nothing here.
        ''' </summary>
        Public Overrides Sub InitializeSerializedMembers()

            WaitTime = xmlMSSQLCRObject.m_ServerWaitTime
            m_ReadAmount = xmlMSSQLCRObject.m_ReadAmount
            TextEncoding = xmlMSSQLCRObject.m_MSSQLEncoding
            m_DNSName = xmlMSSQLCRObject.m_DNSName
            m_Server = xmlMSSQLCRObject.m_Server
            m_Catalog = xmlMSSQLCRObject.m_Catalog
            m_UserName = xmlMSSQLCRObject.m_UserName
            m_Password = xmlMSSQLCRObject.m_Password
            m_HiddenPassword = xmlMSSQLCRObject.m_HiddenPassword
            m_TableName = xmlMSSQLCRObject.m_TableName
            m_Action = xmlMSSQLCRObject.m_Action
            'Added 68665
            m_GenerateSQL = xmlMSSQLCRObject.m_GenerateSQL
            m_SQL = xmlMSSQLCRObject.m_SQL
            m_WHERE = xmlMSSQLCRObject.m_WHERE
            m_HAVING = xmlMSSQLCRObject.m_HAVING
            m_ConnectString = xmlMSSQLCRObject.m_ConnectString
            m_OtherConnectStringParams = xmlMSSQLCRObject.m_OtherConnectStringParams
            m_PreDML = xmlMSSQLCRObject.m_PreDML
            m_PostDML = xmlMSSQLCRObject.m_PostDML
            'Added 4061
            m_OnPreDMLFailure = xmlMSSQLCRObject.m_OnPreDMLFailure
            m_OnPostDMLFailure = xmlMSSQLCRObject.m_OnPostDMLFailure
            'Added 21094
            m_DateTimeFormat = xmlMSSQLCRObject.m_DateTimeFormat
            'Added 22199
            m_SQLOutputFile = xmlMSSQLCRObject.m_SQLOutputFile
            'Added 34176
            m_CommandTimeout = xmlMSSQLCRObject.m_CommandTimeout
            'Added 63544
            m_RowsPerTransaction = xmlMSSQLCRObject.m_RowsPerTransaction
            m_AppendSQLWith = xmlMSSQLCRObject.m_AppendSQLWith
            m_PreTransactionSQL = xmlMSSQLCRObject.m_PreTransactionSQL
            m_PostTransactionSQL = xmlMSSQLCRObject.m_PostTransactionSQL
            m_CreateTableSQL = xmlMSSQLCRObject.m_CreateTableSQL
            m_DropTable = xmlMSSQLCRObject.m_DropTable
            m_CacheObject = xmlMSSQLCRObject.m_CacheObject
            ' The Cache getter dereferences m_CacheObject without a check, so it must never stay
            ' Nothing.
            If m_CacheObject Is Nothing Then
                'Must be an old job: create new cache object
                m_CacheObject = New CacheObject


            End If

            MyBase.InitializeSerializedMembers()

        End Sub
        ''' <summary>
        ''' Returns ValidationWarningClass items, or Nothing when there are none, so callers must
        ''' test for Nothing rather than for an empty list. Each item names the object as "Name
        ''' (Alias)", e.g. "Orders (ord)".
        ''' </summary>
        Public Function ValidateObject(ByVal IsOutput As Boolean) As ArrayList

            Dim warnings As New ArrayList
            Dim col As FileStructure
            Dim found_key As Boolean
            Dim all_flags_off As Boolean
            Dim twc As ValidationWarningClass

            If IsOutput Then
                If m_Action = MSSQLActions.None Then
                    twc = New ValidationWarningClass
                    twc.WarningType = ValidationWarningClass.WarningTypes.Error
                    twc.ObjectName = Name & " (" & [Alias] & ")"
                    twc.ObjectType = "MSSQL"
                    twc.Comment = "Output objects require the Action property to be set to something other than None"
                    warnings.Add(twc)
                End If
            End If

            'Set the column layout first - do not allow the rest of the properties to be set
            If ColumnLayout Is Nothing OrElse ColumnLayout.Count = 0 Then
                twc = New ValidationWarningClass
                twc.WarningType = ValidationWarningClass.WarningTypes.Warning
                twc.ObjectName = Name & " (" & [Alias] & ")"
                twc.ObjectType = "MSSQL"
                twc.Comment = "No columns are defined for this object in the ColumnLayout property"
                warnings.Add(twc)
            End If

            ' Nothing and whitespace-only table names give the same error.
            If m_TableName IsNot Nothing Then
                If m_TableName.Trim = "" Then
                    twc = New ValidationWarningClass
                    twc.WarningType = ValidationWarningClass.WarningTypes.Error
                    twc.ObjectName = Name & " (" & [Alias] & ")"
                    twc.ObjectType = "MSSQL"
                    twc.Comment = "No Table name has been defined"
                    warnings.Add(twc)
                End If
            Else
                twc = New ValidationWarningClass
                twc.WarningType = ValidationWarningClass.WarningTypes.Error
                twc.ObjectName = Name & " (" & [Alias] & ")"
                twc.ObjectType = "MSSQL"
                twc.Comment = "No Table name has been defined"
                warnings.Add(twc)
            End If

            If [Alias].Trim = "" Then
                twc = New ValidationWarningClass
                twc.WarningType = ValidationWarningClass.WarningTypes.Error
                twc.ObjectName = Name & " (" & [Alias] & ")"
                twc.ObjectType = "MSSQL"
                twc.Comment = "Alias cannot be null"
                warnings.Add(twc)
            End If

            If Name.Trim = "" Then
                twc = New ValidationWarningClass
                twc.WarningType = ValidationWarningClass.WarningTypes.Error
                twc.ObjectName = Name & " (" & [Alias] & ")"
                twc.ObjectType = "MSSQL"
                twc.Comment = "Object Name property cannot be null"
                warnings.Add(twc)
            End If

            'Added 34176
            Try
                ' Zero is only a warning. The CommandTimeout setter turns negative values into
                ' zero, so this also covers them.
                If m_CommandTimeout = 0 Then
                    twc = New ValidationWarningClass
                    twc.WarningType = ValidationWarningClass.WarningTypes.Warning
                    twc.ObjectName = Name & " (" & [Alias] & ")"
                    twc.ObjectType = "MSSQL"
                    twc.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                    warnings.Add(twc)
                End If

            Catch ex As Exception
            End Try

            ' Same rule as the table name: a server that is Nothing or blank is an error.
            If m_Server IsNot Nothing Then
                If m_Server.Trim = "" Then
                    twc = New ValidationWarningClass
                    twc.WarningType = ValidationWarningClass.WarningTypes.Error
                    twc.ObjectName = Name & " (" & [Alias] & ")"
                    twc.ObjectType = "MSSQL"
                    twc.Comment = "No Server has been specified"
                    warnings.Add(twc)
                End If
            Else
                twc = New ValidationWarningClass
                twc.WarningType = ValidationWarningClass.WarningTypes.Error
                twc.ObjectName = Name & " (" & [Alias] & ")"
                twc.ObjectType = "MSSQL"
                twc.Comment = "No Server has been specified"
                warnings.Add(twc)
            End If

            Try
                If IsOutput Then
                    ' These actions locate rows by key, so at least one ColumnLayout column must
                    ' have IsKey set. If ColumnLayout is Nothing, no key is found and the key error
                    ' is reported too.
                    If m_Action = MSSQLActions.UpdateOnly Or m_Action = MSSQLActions.UpdateOrInsertNew Or m_Action = MSSQLActions.DeleteOnKeyMatch Then
                        found_key = False
                        If ColumnLayout IsNot Nothing Then
                            For Each col In ColumnLayout
                                If col.IsKey Then
                                    found_key = True
                                    Exit For
                                End If
                            Next
                        End If
                        If Not found_key Then
                            twc = New ValidationWarningClass
                            twc.WarningType = ValidationWarningClass.WarningTypes.Error
                            twc.ObjectName = Name & " (" & [Alias] & ")"
                            twc.ObjectType = "MSSQL"
                            twc.Comment = "No Key set in ColumnLayout.  " & m_Action.ToString() & " requires a key column to be defined"
                            warnings.Add(twc)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try

            Try
                If IsOutput Then
                    ' Starts True, so an existing but empty ColumnLayout also gives this error on
                    ' an output, in addition to the earlier warning.
                    all_flags_off = True
                    If ColumnLayout IsNot Nothing Then
                        For Each col In ColumnLayout
                            If col.ShouldWrite Then
                                all_flags_off = False
                            End If
                        Next
                        If all_flags_off Then
                            twc = New ValidationWarningClass
                            twc.WarningType = ValidationWarningClass.WarningTypes.Error
                            twc.ObjectName = Name & " (" & [Alias] & ")"
                            twc.ObjectType = "MSSQL"
                            twc.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                            warnings.Add(twc)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try

            ' An empty result becomes Nothing; see the method comment.
            If warnings.Count = 0 Then
                warnings = Nothing
            End If


            Return warnings

        End Function

        ''' <summary>
        ''' Shared signature for database objects; the result is always True.
        ''' </summary>
        Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean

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
        ''' The connect string is rebuilt, but the document is not marked changed here.
        ''' </summary>
        Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean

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
        ''' Runs when the column layout changes. With GenerateSQL set to Yes, the select statement
        ''' is regenerated and any hand edits to SQLSelect are discarded.
        ''' </summary>
        Private Sub FileStructureChanged() Handles MyBase.FileStructureChange


            Dim dl As Integer
            Dim dt As Integer
            Dim sb As SQLBuilder

            If m_GenerateSQL = MSSQLSQLGenerate.Yes Then
                sb = New SQLBuilder(Me)
                m_SQL = sb.BuildSelectSQLStatement
                sb = Nothing
                SetDocChanged(True)
            End If

            Try
                'Show the properties form
                If Container IsNot Nothing Then
                    ' Places the properties window at one third of the container's right edge and
                    ' one fifth of its bottom edge. For example, Left 0, Width 900, Top 0 and
                    ' Height 500 give (300, 100).
                    dl = CInt((Container.Left + Container.Width) / 3)
                    dt = CInt((Container.Top + Container.Height) / 5)
                    Me.XDocument.ShowProperties(False, Me, Name, dl, dt)
                End If

            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Builds "Data Source=&lt;server&gt;", then appends ";User ID=", ";Password=", ";Initial
        ''' Catalog=" and the extra parameters, each only when non-blank. The result is also stored in m_ConnectString, so that field holds
        ''' whatever this method or BuildViewableConnectString built last.
        ''' </summary>
        Private Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String


            Dim s As String

            ' A server of Nothing concatenates as empty, giving "Data Source=".
            s = "Data Source=" + m_Server
            If m_UserName IsNot Nothing Then
                If m_UserName.Trim <> "" Then
                    s = s & ";User ID=" & m_UserName
                End If
            End If
            If m_Password IsNot Nothing Then
                If m_Password.Trim <> "" Then
                    s = s & ";Password=" & m_Password
                End If
            End If
            If m_Catalog IsNot Nothing Then
                If m_Catalog.Trim <> "" Then
                    s = s & ";Initial Catalog=" & m_Catalog
                End If
            End If
            If m_OtherConnectStringParams IsNot Nothing Then
                If m_OtherConnectStringParams.Trim <> "" Then


                    ' ForCode doubles each double quote in the extra parameters, e.g. Opt="a b"
                    ' becomes Opt=""a b"".
                    If ct = ConnectStringTypes.ForCode Then

                        Dim s2 As String
                        If InStr(m_OtherConnectStringParams, """") > 0 Then
                            ' escape double quotes
                            s2 = m_OtherConnectStringParams.Replace("""", """""")
                        Else
                            s2 = m_OtherConnectStringParams
                        End If
                        s = s & ";" & s2

                    Else

                        s = s & ";" & m_OtherConnectStringParams

                    End If


                End If
            End If
            m_ConnectString = s

            Return m_ConnectString

        End Function
        Public Function GetActionAsString() As String
            Return m_Action.ToString
        End Function

        ''' <summary>
        ''' Quote-doubled form; every setter that changes a connection field calls this.
        ''' </summary>
        Public Function BuildConnectString() As String

            Return _BuildConnectString(ConnectStringTypes.ForCode)

        End Function

        ''' <summary>
        ''' Form with the extra parameters unchanged.
        ''' </summary>
        Public Function BuildConnectStringInternal() As String

            Return _BuildConnectString(ConnectStringTypes.ForInternal)

        End Function

        ''' <summary>
        ''' Display form of the connect string, with one asterisk per password character, e.g. "abc"
        ''' becomes "***". It also overwrites m_ConnectString, so after ConnectString is read the
        ''' field holds the masked form until the next build.
        ''' </summary>
        Public Function BuildViewableConnectString() As String
            Dim sVal As String = ""
            Dim i, ubnd, lbnd, dsize As Integer

            ' The mask is built before the checks. A whitespace-only password still produces
            ' asterisks here but is left out below.
            If m_Password IsNot Nothing Then
                dsize = m_Password.Length
                ubnd = dsize - 1
                lbnd = 0
                For i = lbnd To ubnd
                    sVal &= "*"
                Next
            End If

            Dim s As String

            s = "Data Source=" + m_Server
            If m_UserName IsNot Nothing Then
                If m_UserName.Trim <> "" Then
                    s = s & ";User ID=" & m_UserName
                End If
            End If
            If m_Password IsNot Nothing Then
                If m_Password.Trim <> "" Then
                    s = s & ";Password=" & sVal
                End If
            End If
            If m_Catalog IsNot Nothing Then
                If m_Catalog.Trim <> "" Then
                    s = s & ";Initial Catalog=" & m_Catalog
                End If
            End If
            If m_OtherConnectStringParams IsNot Nothing Then
                If m_OtherConnectStringParams.Trim <> "" Then
                    s = s & ";" & m_OtherConnectStringParams
                End If
            End If
            m_ConnectString = s

            Return m_ConnectString


        End Function

        ''' <summary>
        ''' Uses the same placement as FileStructureChanged and requires Container to be set.
        ''' </summary>
        Private Sub MSSQLCRObjectIcon_F4()
            Dim dl As Integer
            Dim dt As Integer

            dl = CInt((Container.Left + Container.Width) / 3)
            dt = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(True, Me, Name, dl, dt)

        End Sub
        Private Sub MSSQLCRObjectIcon_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        End Sub
        ''' <summary>
        ''' Shows the same window as F4, but with False as the first argument.
        ''' </summary>
        Private Sub MSSQLCRObjectIcon_Selected()

            Dim dl As Integer
            Dim dt As Integer

            dl = CInt((Container.Left + Container.Width) / 3)
            dt = CInt((Container.Top + Container.Height) / 5)
            Me.XDocument.ShowProperties(False, Me, Name, dl, dt)

        End Sub
        ''' <summary>
        ''' Opens the column layout dialog modally, passing the document's current roles, when the
        ''' document option asks for it; otherwise it behaves like F4.
        ''' </summary>
        Private Sub MSSQLCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.CRObjectDblClick

            Dim ff As FileStructureForm
            Dim roles As ArrayList

            'If the option is set to open FileStructure instead of PropertiesForm, do it
            If Me.XDocument.DblClickObjectOpensColumnLayout Then
                roles = Me.XDocument.CurrentRoles
                ff = New FileStructureForm(Me, roles)
                ff.ShowDialog()
                ff.Dispose()
                ff = Nothing
            Else
                MSSQLCRObjectIcon_F4()
            End If


        End Sub

        ''' <summary>
        ''' Codes of the object types ConvertObjectTo can turn this object into.
        ''' </summary>
        Public Function GetCapableConversions() As ArrayList

            Dim a As ArrayList

            a = New ArrayList()

            a.Add("SQLBULK")
            a.Add("ODPNET")
            a.Add("DBSWITCHER")
            a.Add("MYSQL")

            Return a

        End Function

#Region "Public Properties"

        <Browsable(False)> _
        <XmlIgnore()> _
        Public ReadOnly Property Connection() As SmartConnection
            Get
                Return MyConnection
            End Get
        End Property
        <Browsable(False)> _
        <XmlIgnore()> _
        Public Property WaitTime() As Integer
            Get
                Return ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                ServerWaitTime = Value
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("Sets the type of Text Encoding to use")> _
        <Browsable(True)> _
        Public Property TextEncoding() As MSSQLEncodingTypes
            Get
                ' Matches by reference against the shared Encoding instances. Any other instance
                ' fails every test, and because the getter then ends without a Return, it reads as
                ' 0, which is Default.
                If m_Encoding Is System.Text.Encoding.ASCII Then
                    Return MSSQLEncodingTypes.ASCII
                End If
                If m_Encoding Is System.Text.Encoding.BigEndianUnicode Then
                    Return MSSQLEncodingTypes.BigEndianUnicode
                End If
                If m_Encoding Is System.Text.Encoding.Default Then
                    Return MSSQLEncodingTypes.Default
                End If
                If m_Encoding Is System.Text.Encoding.Unicode Then
                    Return MSSQLEncodingTypes.Unicode
                End If
                If m_Encoding Is System.Text.Encoding.UTF7 Then
                    Return MSSQLEncodingTypes.UTF7
                End If
                If m_Encoding Is System.Text.Encoding.UTF8 Then
                    Return MSSQLEncodingTypes.UTF8
                End If
            End Get
            Set(ByVal Value As MSSQLEncodingTypes)
                ' Exactly one branch matches a defined enum value. An undefined value leaves
                ' m_Encoding unchanged but still marks the document changed.
                If Value = MSSQLEncodingTypes.ASCII Then m_Encoding = System.Text.Encoding.ASCII
                If Value = MSSQLEncodingTypes.BigEndianUnicode Then m_Encoding = System.Text.Encoding.BigEndianUnicode
                If Value = MSSQLEncodingTypes.Default Then m_Encoding = System.Text.Encoding.Default
                If Value = MSSQLEncodingTypes.Unicode Then m_Encoding = System.Text.Encoding.Unicode
                If Value = MSSQLEncodingTypes.UTF7 Then m_Encoding = System.Text.Encoding.UTF7
                If Value = MSSQLEncodingTypes.UTF8 Then m_Encoding = System.Text.Encoding.UTF8

                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Encoding() As System.Text.Encoding
            Get
                Return m_Encoding
            End Get
            Set(ByVal Value As System.Text.Encoding)
                m_Encoding = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("SQL Server name (and instance)")> _
        Public Property Server() As String
            Get
                Return m_Server
            End Get
            Set(ByVal Value As String)
                m_Server = Value
                ' Rebuilt on every change so m_ConnectString follows the server.
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("Database (initial catalog) on the server")> _
        Public Property Catalog() As String
            Get
                Return m_Catalog
            End Get
            Set(ByVal Value As String)
                m_Catalog = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Description("Before this object executes it will run this SQL Statement (insert, update, delete...)")> _
        <Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        <Category("SQL")> _
        Public Property PreDML() As String
            Get
                Return m_PreDML
            End Get
            Set(ByVal Value As String)
                m_PreDML = Value
                SetDocChanged(True)
            End Set
        End Property
        <Category("SQL")> _
        <Description("After this object executes it will run this SQL Statement (insert, update, delete...)")> _
        <Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        <XmlIgnore()> _
        Public Property PostDML() As String
            Get
                Return m_PostDML
            End Get
            Set(ByVal Value As String)
                m_PostDML = Value
                SetDocChanged(True)
            End Set
        End Property
        <Editor(GetType(UITypePreTransactionSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        <XmlIgnore()> _
        <Description("SQL Code to prepend when using transaction-based SQL (ex: BEGIN)")> _
        <Category("Transactional Properties")> _
        Public Property PreTransactionSQL() As String
            Get
                Return m_PreTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PreTransactionSQL = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Transactional Properties")> _
        <Description("SQL Code to append to the end of the SQL transaction batch when using transaction-based SQL (ex: END;)")> _
        <Editor(GetType(UITypePostTransactionSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property PostTransactionSQL() As String
            Get
                Return m_PostTransactionSQL
            End Get
            Set(ByVal Value As String)
                m_PostTransactionSQL = Value
                SetDocChanged(True)
            End Set
        End Property
        <Description("Number of SQL rows to process in a single database transaction set")> _
        <XmlIgnore()> _
        <Category("Transactional Properties")> _
        Public Property RowsPerTransaction() As Integer
            Get
                Return m_RowsPerTransaction
            End Get
            Set(ByVal Value As Integer)
                ' Values above 1 need the batch SQL license. Without it the value is forced to 1
                ' and the document is not marked changed. Values of 1 or less, and any value while
                ' no document is attached, are stored as given.
                If Value > 1 Then
                    If Me.XDocument IsNot Nothing Then
                        If Not Me.XDocument.HasBatchSQLCapability Then
                            MsgBox("The current license does not support Batch SQL operations", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "License Manager")
                            m_RowsPerTransaction = 1
                            Exit Property
                        End If
                    End If
                End If
                m_RowsPerTransaction = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("SQL")> _
        <Description("Character to append to the end of all SQL Statements when using batch transactions")> _
        Public Property AppendSQLWith() As String
            Get
                Return m_AppendSQLWith
            End Get
            Set(ByVal Value As String)
                ' The trimmed length decides. Blank stores "". More than one character is rejected
                ' with a message and the old value is kept. Exactly one character stores Value
                ' untrimmed, so " ; " keeps its spaces.
                If Value.Trim.Length > 0 Then
                    If Value.Trim.Length > 1 Then
                        MsgBox("Property cannot be greater than 1 character in length", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Validation")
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
        <Description("Max seconds to wait for a command to complete")> _
        <Category("Data Settings")> _
        Public Property CommandTimeout() As Integer
            Get
                Return m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                ' Negative timeouts become zero, which ValidateObject then reports as a warning.
                If Value < 0 Then Value = 0
                m_CommandTimeout = Value

                SetDocChanged(True)
            End Set
        End Property

        'Added 4061
        <Category("SQL")> _
        <XmlIgnore()> _
        <Description("Action to take if PreDML Statement fails")> _
        Public Property OnPreDMLFailure() As MSSQLPrePostActions
            Get
                Return m_OnPreDMLFailure
            End Get
            Set(ByVal Value As MSSQLPrePostActions)
                m_OnPreDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property

        'Added 4061
        <Category("SQL")> _
        <XmlIgnore()> _
        <Description("Action to take if PostDML Statement fails")> _
        Public Property OnPostDMLFailure() As MSSQLPrePostActions
            Get
                Return m_OnPostDMLFailure
            End Get
            Set(ByVal Value As MSSQLPrePostActions)
                m_OnPostDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property

        'Added 21094
        <Category("SQL")> _
        <Editor(GetType(UITypeCreateTableEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        <Description("Create table statement: used to pre-create an output table prior to running the job")> _
        <XmlIgnore()> _
        Public Property CreateTable() As String
            Get
                Return m_CreateTableSQL
            End Get
            Set(ByVal Value As String)
                m_CreateTableSQL = Value
                SetDocChanged(True)
            End Set
        End Property

        'Added 21094
        <Browsable(False)> _
        <XmlIgnore()> _
        Public Property DropTable() As Boolean
            Get
                Return m_DropTable
            End Get
            Set(ByVal Value As Boolean)
                m_DropTable = Value
                SetDocChanged(True)
            End Set
        End Property
        <Browsable(False)> _
        <XmlIgnore()> _
        Public ReadOnly Property GetDropTableStatement() As String

            'Added 21094
            Get
                ' The table name is appended as stored, e.g. Orders gives "DROP TABLE Orders"; the
                ' result is empty when DropTable is off.
                If m_DropTable Then
                    Return "DROP TABLE " & m_TableName
                End If
                Return ""

            End Get
        End Property
        <Description("Username and Password used to connect to the data source")> _
        <Category("Data Settings")> _
        <XmlIgnore()> _
        <Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor))> _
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
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property Password() As String
            Get
                Return m_Password
            End Get
            Set(ByVal Value As String)
                m_Password = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        <Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        <Description("Database Table name")> _
        <Category("Data Settings")> _
        <XmlIgnore()> _
        Public Property TableName() As String
            Get
                Return m_TableName
            End Get
            Set(ByVal Value As String)
                m_TableName = Value
                SetDocChanged(True)

                ' With GenerateSQL set to Yes, changing the table regenerates SQLSelect and
                ' overwrites manual edits.
                If m_GenerateSQL = MSSQLSQLGenerate.Yes Then
                    Dim sb As SQLBuilder
                    sb = New SQLBuilder(Me)
                    m_SQL = sb.BuildSelectSQLStatement
                    sb = Nothing
                End If
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("Update type used for output data sources only")> _
        Public Property Action() As MSSQLActions
            Get
                Return m_Action
            End Get
            Set(ByVal Value As MSSQLActions)
                m_Action = Value
                SetDocChanged(True)

                'Added 68665
                If m_GenerateSQL = MSSQLSQLGenerate.Yes Then
                    Dim sb As SQLBuilder
                    sb = New SQLBuilder(Me)
                    m_SQL = sb.BuildSelectSQLStatement
                    sb = Nothing
                End If
            End Set
        End Property
        <Category("SQL")> _
        <Description("Should the system attempt to generate the SQL")> _
        <XmlIgnore()> _
        Public Property GenerateSQL() As MSSQLSQLGenerate
            Get

                Return m_GenerateSQL
            End Get
            Set(ByVal Value As MSSQLSQLGenerate)

                m_GenerateSQL = Value
                SetDocChanged(True)

                ' Switching to Yes regenerates at once; switching to No keeps the current SQL for
                ' manual editing.
                If Value = MSSQLSQLGenerate.Yes Then
                    Dim sb As SQLBuilder
                    sb = New SQLBuilder(Me)
                    m_SQL = sb.BuildSelectSQLStatement
                    sb = Nothing
                End If

            End Set
        End Property
        <Description("SQL Select Statement: used for input data objects")> _
        <Editor(GetType(UITypeSQLEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        <XmlIgnore()> _
        <Category("SQL")> _
        Public Property SQLSelect() As String
            Get
                Return m_SQL
            End Get
            Set(ByVal Value As String)
                m_SQL = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Property WhereClause() As String
            Get
                Return m_WHERE
            End Get
            Set(ByVal Value As String)
                m_WHERE = Value
                SetDocChanged(True)
            End Set
        End Property
        <Browsable(False)> _
        <XmlIgnore()> _
        Public Property HavingClause() As String
            Get
                Return m_HAVING
            End Get
            Set(ByVal Value As String)
                m_HAVING = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Category("Data Settings")> _
        <Description("Other Connect String Parameters")> _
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
        <XmlIgnore()> _
        <Description("Connect String used for this SQL Server Data Object")> _
        <Category("Data Settings")> _
        Public ReadOnly Property ConnectString() As String
            Get
                ' Display only: this returns the masked form, never the real password.
                Return BuildViewableConnectString()
            End Get
        End Property

        'Added 21094
        <Category("Data Settings")> _
        <Editor(GetType(UITypeDateFormatBuilder), GetType(System.Drawing.Design.UITypeEditor))> _
        <XmlIgnore()> _
        <Description("Default date format for incoming DateTime type columns")> _
        Public Property DateTimeFormat() As String
            Get
                Return m_DateTimeFormat
            End Get
            Set(ByVal Value As String)
                m_DateTimeFormat = Value
                SetDocChanged(True)
            End Set
        End Property

        'Added 22199
        <XmlIgnore()> _
        <Category("SQL")> _
        <Description("Path and filename to SQL output file (output only). Set to log SQL statements.")> _
        Public Property SQLOutputFile() As String
            Get
                Return m_SQLOutputFile
            End Get
            Set(ByVal Value As String)
                m_SQLOutputFile = Value
                SetDocChanged(True)
            End Set
        End Property
        <XmlIgnore()> _
        <Browsable(False)> _
        Public Overloads Property CacheObj() As CacheObject
            Get
                Return m_CacheObject
            End Get
            Set(ByVal Value As CacheObject)
                m_CacheObject = Value
                SetDocChanged(True)
            End Set
        End Property
        <NotifyParentProperty(True)> _
        <RefreshProperties(RefreshProperties.Repaint)> _
        <Editor(GetType(UITypeEditorCacheWizard), GetType(System.Drawing.Design.UITypeEditor))> _
        <Category("Data Settings")> _
        <Description("Cache database keys into memory. Used for the UpdateOrInsertNew action only.")> _
        <XmlIgnore()> _
        Public Overloads Property Cache() As String
            Get
                ' Shows "Caching Enabled..." only when the cache is enabled and Action is
                ' UpdateOrInsertNew. This relies on m_CacheObject never being Nothing.
                If m_CacheObject.Enabled And m_Action = MSSQLActions.UpdateOrInsertNew Then
                    Return "Caching Enabled..."
                Else
                    Return "Cache Wizard..."
                End If
            End Get
            Set(ByVal value As String)
                'Handled in the typeeditor
            End Set
        End Property

#End Region

    End Class

End Namespace
