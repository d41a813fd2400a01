' Holds the settings of a SQL Server bulk-load icon object within an XDocument and turns them into
' a connection string and a T-SQL BULK INSERT statement. The settings live in private m_ fields
' exposed through property-grid properties, whose setters check input and mark the owning document
' as changed. For saving and cloning, SyncronizeSerializedMembers copies the fields into the
' public xmlMSSQLBULKCRObject holder and InitializeSerializedMembers copies them back, so sync
' must run before serializing and init after deserializing. ValidateObject checks the settings
' before a run and can rewrite BATCHSIZE and RowsPerTransaction. Single clicks, F4 and
' double-clicks route to the document's property window or the column layout form.
Imports XDoc.AldaZo
Imports System.Windows.Forms
Imports PelreTo.PririRia
Imports CRFs.CRStructure

Namespace AldaZo
    ''' <summary>
    ''' Two save paths exist: ISerializable, through GetObjectData and the matching constructor, and
    ''' XmlSerializer, as used by Clone. Both carry this class's settings inside
    ''' xmlMSSQLBULKCRObject rather than in the m_ fields themselves, because every property
    ''' declared here is marked XmlIgnore.
    ''' </summary>
    <Serializable()> _
    Public Class MSSQLBULKCRObjectIcon
        Inherits CRObjectIcon
        Implements System.Runtime.Serialization.ISerializable

        '********************************************************************
        'Overloads for object members here
        '  -Needed for Var1 because it has a get but no set

        '=========================================
        'Non Serialized members
        '  Add references in InitializeSerializedMembers and SyncronizeSerializedMembers
        '=========================================
        <System.Xml.Serialization.XmlIgnore()> Public MyConnection As SmartConnection
        ''' <summary>
        ''' Set from the WaitTime constructor argument, SetExternalMembers or the WaitTime property.
        ''' Although it sits under the non-serialized heading, SyncronizeSerializedMembers and
        ''' InitializeSerializedMembers copy it through the xml holder like the other fields.
        ''' </summary>
        Private m_ServerWaitTime As Integer

        'End of Non Serialized Members
        '=========================================
        '
        '********************************************************************
        '
        'Any change to a serialized member must be sync'ed up in the xml class
        '  Add references in InitializeSerializedMembers and SyncronizeSerializedMembers
        'Illegal Xml charaters & " ' < >
        'Any other char can be encoded like &#65; where A is the letter character
        '  to encode
        '
        Private m_ReadAmount As Long
        ''' <summary>
        ''' Initialize sets this to the system default encoding, but it is not among the fields
        ''' copied to the xml holder, so its value is not carried through a save or a clone.
        ''' </summary>
        Private m_Encoding As System.Text.Encoding
        ''' <summary>
        ''' Exposed as DataProvider and filled from SetConnectionInfo's sDataSource argument; none
        ''' of the three connect string builders read it, so the Data Source part of the string
        ''' always comes from m_Server.
        ''' </summary>
        Private m_DNSName As String
        Private m_UserName As String
        Private m_Password As String
        Private m_HiddenPassword As String
        Private m_TableName As String
        Private m_Catalog As String
        Private m_Server As String
        Private m_Action As MSSQLBULKActions
        Private m_SQL As String
        ''' <summary>
        ''' Cache of the last connect string built. _BuildConnectString and
        ''' BuildViewableConnectString both overwrite it, so it holds whichever form ran last,
        ''' including the masked form after the ConnectString property has been read.
        ''' </summary>
        Private m_ConnectString As String
        ''' <summary>
        ''' Free text appended after the standard pairs, separated by a semicolon, when it is not
        ''' blank.
        ''' </summary>
        Private m_OtherConnectStringParams As String
        ''' <summary>
        ''' UpdateDMLExists sets the base DMLExists flag when either this or m_PostDML holds
        ''' non-whitespace text.
        ''' </summary>
        Private m_PreDML As String
        Private m_PostDML As String
        ''' <summary>
        ''' Both failure actions default to AbortJob in Initialize.
        ''' </summary>
        Private m_OnPreDMLFailure As MSSQLBULKPrePostActions
        Private m_OnPostDMLFailure As MSSQLBULKPrePostActions
        ''' <summary>
        ''' Seconds; Initialize sets 1800, the CommandTimeout setter clamps negatives to 0, and
        ''' ValidateObject warns when it is 0.
        ''' </summary>
        Private m_CommandTimeout As Integer
        Private m_CreateTableSQL As String
        Private m_DropTable As Boolean
        ''' <summary>
        ''' Kept as text so that blank can mean unset; InitializeSerializedMembers and
        ''' ValidateObject both turn blank or "0" into "1000", and ValidateObject also caps it at
        ''' RowsPerTransaction.
        ''' </summary>
        Private m_BATCHSIZE As String
        Private m_CHECK_CONSTRAINTS As MSSQLBULKOnOff
        ''' <summary>
        ''' ACP, OEM, RAW or a numeric code page, written as CODEPAGE='...' in the statement
        ''' whenever it is not blank.
        ''' </summary>
        Private m_CODEPAGE As String
        Private m_DATAFILETYPE As String
        ''' <summary>
        ''' Held as the escape text written into the statement, such as the two characters \t;
        ''' GetFieldTerminatorAsASCIINumber maps that text to a character code.
        ''' </summary>
        Private m_FIELDTERMINATOR As String
        Private m_FIRSTROW As String
        Private m_FIRE_TRIGGERS As MSSQLBULKOnOff
        Private m_KEEPIDENTITY As MSSQLBULKOnOff
        Private m_KEEPNULLS As MSSQLBULKOnOff
        ''' <summary>
        ''' MAXERRORS and ROWS_PER_BATCH are written into the statement only when non-blank and
        ''' numeric; the blank ROWS_PER_BATCH default leaves that option out.
        ''' </summary>
        Private m_MAXERRORS As String
        Private m_ROWS_PER_BATCH As String
        ''' <summary>
        ''' DOS or UNIX line endings, chosen in BuildBulkInsertStatement between ROWTERMINATOR='\n'
        ''' and the hex form '0x0A'.
        ''' </summary>
        Private m_ROWTERMINATOR As EOLMarkers
        Private m_TABLOCK As MSSQLBULKOnOff
        Private m_USEINTERNALTRANSACTION As MSSQLBULKOnOff
        ''' <summary>
        ''' LocalDataFile is copied into BulkInsertDataFile while the latter is blank;
        ''' BulkInsertDataFile is the path placed in quotes in the FROM clause.
        ''' </summary>
        Private m_LocalDataFile As String
        Private m_BulkInsertDataFile As String
        Private m_FTPWizardText As String
        ''' <summary>
        ''' Created by Initialize and again lazily by the FTPObject getter if it is Nothing.
        ''' </summary>
        Private m_SimpleFTP As SimpleFTPInfo
        Private m_ViewStatement As String
        Private m_CopyBulkLoadFileTo As String
        ''' <summary>
        ''' Initialize sets -1, then the designer constructor sets 1000 and the parameterless one 0;
        ''' the property setter refuses values below 1 and ValidateObject raises anything at or
        ''' below 0 to 1.
        ''' </summary>
        Private m_RowsPerTransaction As Integer
        '
        Public xmlMSSQLBULKCRObject As xmlMSSQLBULKCRObjectIcon
        '
        Enum MSSQLBULKActions
            ''' <summary>
            ''' ClearThenInsert is listed first, so it is the zero value a field holds before
            ''' Initialize or InitializeSerializedMembers runs; both Initialize and
            ''' InitCacheProperties pick InsertOnly explicitly.
            ''' </summary>
            ClearThenInsert
            InsertOnly
        End Enum
        '
        Enum MSSQLBULKOnOff
            ''' <summary>
            ''' On is the zero value here; Initialize sets every flag explicitly, with KEEPNULLS and
            ''' TABLOCK On and CHECK_CONSTRAINTS, FIRE_TRIGGERS, KEEPIDENTITY and
            ''' USEINTERNALTRANSACTION Off.
            ''' </summary>
            [On]
            [Off]
        End Enum
        '
        Enum MSSQLBULKPrePostActions
            ''' <summary>
            ''' Choices for OnPreDMLFailure and OnPostDMLFailure; AbortJob is the zero value and
            ''' Initialize's default for both.
            ''' </summary>
            AbortJob
            ContinueOn
        End Enum
        '
        Enum EOLMarkers
            ''' <summary>
            ''' BuildBulkInsertStatement writes ROWTERMINATOR='\n' for DOS, which BULK INSERT reads
            ''' as carriage return plus line feed, and the hex form '0x0A' for UNIX to match a bare
            ''' line feed.
            ''' </summary>
            DOS
            UNIX
        End Enum
        '
        Enum ConnectStringTypes
            ''' <summary>
            ''' ForCode doubles any double quote found in the other connect string parameters so the
            ''' string can sit inside a quoted literal; ForInternal passes those parameters through
            ''' unchanged.
            ''' </summary>
            ForCode
            ForInternal
        End Enum
        '
        Public Sub New(ByRef pDoc As XDocument, ByVal pContainer As UserControl, ByVal CRObjectType As String, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer)
            ' The base constructor runs first, then Initialize sets the defaults and attaches the
            ' handlers. Because Initialize sets RowsPerTransaction to -1, the assignment after it
            ' must stay last so a newly placed object starts at 1000.
            MyBase.New(pDoc, pContainer, CRObjectType)
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            Initialize()
            m_RowsPerTransaction = 1000
        End Sub
        ''' <summary>
        ''' XmlSerializer needs a parameterless constructor to deserialize this type in Clone. The
        ''' defaults set here are replaced once InitializeSerializedMembers copies from the
        ''' deserialized holder; RowsPerTransaction ends at 0, which InitializeSerializedMembers
        ''' swaps for BATCHSIZE when the saved value is also 0 or less.
        ''' </summary>
        Public Sub New()
            MyConnection = Nothing
            m_ServerWaitTime = 0
            Initialize()
            m_RowsPerTransaction = 0
        End Sub
        '
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            '
            'Get the class's xml objects
            '
            Try
                ' The key must match the one GetObjectData writes; if it is missing or of another
                ' type, the Catch leaves the holder Nothing. Until InitializeSerializedMembers
                ' copies from this holder, every m_ field keeps its type default, such as Nothing
                ' for strings and 0 for numbers.
                xmlMSSQLBULKCRObject = New xmlMSSQLBULKCRObjectIcon
                xmlMSSQLBULKCRObject = DirectCast(info.GetValue("xmlMSSQLBULKCRObject", GetType(xmlMSSQLBULKCRObjectIcon)), xmlMSSQLBULKCRObjectIcon)
            Catch Ex As System.Exception
                xmlMSSQLBULKCRObject = Nothing
            End Try
            '
            'Get the base class's xml objects
            '
            Try
                ' Initialize is not run by this constructor, so the F4 and Selected handlers are
                ' attached at the end of it instead.
                xmlCRObjectIconObject = New xmlCRObjectIcon
                'Try to get the xmlCRObjectObject object from the dataset
                '  This will fail unless the object existed and was saved
                xmlCRObjectIconObject = DirectCast(info.GetValue("xmlCRObjectIconObject", GetType(xmlCRObjectIcon)), xmlCRObjectIcon)
            Catch ex As System.Exception
                ' A failed base read is likewise swallowed, leaving the base holder Nothing rather
                ' than failing the whole deserialization.
                xmlCRObjectIconObject = Nothing
            End Try
            '
            AddHandler Me.CRObjectF4, AddressOf MSSQLBULKCRObjectIcon_F4
            AddHandler Me.CRObjectSelected, AddressOf MSSQLBULKCRObjectIcon_Selected
            '
        End Sub
        '
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            '
            'Add the xml dataset for the specific object
            '
            info.AddValue("xmlMSSQLBULKCRObject", xmlMSSQLBULKCRObject)
            '
            Serialize(info, context)
            '
        End Sub
        '
        Public Function Clone() As MSSQLBULKCRObjectIcon
            ' Makes a deep copy by round-tripping through XML in memory: the live fields are
            ' pushed into the xml holder, the whole object is serialized, and the copy's m_ fields
            ' are refilled from its deserialized holder. Since this class's settings cross only
            ' through that holder, skipping either sync step would give the copy stale or default
            ' values.
            Dim xs As System.Xml.Serialization.XmlSerializer
            Dim ms As System.IO.MemoryStream
            Dim NewDo As MSSQLBULKCRObjectIcon

            Try
                'create an xml serializer and a buffer (memory stream) to hold the xml, 
                xs = New System.Xml.Serialization.XmlSerializer(GetType(MSSQLBULKCRObjectIcon))
                ms = New System.IO.MemoryStream
                '
                SyncronizeSerializedMembers()
                ' SyncronizeSerializedMembers must come before this call, otherwise the holder
                ' written out still has the values from the last sync.
                xs.Serialize(ms, Me)
                '
                'rewind the buffer stream ... VERY IMPORTANT!
                ms.Seek(0, IO.SeekOrigin.Begin)

                'create another object that is a duplicate of the original
                NewDo = CType(xs.Deserialize(ms), MSSQLBULKCRObjectIcon)
                ' Without this call the copy's m_ fields would keep the defaults from its
                ' parameterless constructor instead of the copied settings.
                NewDo.InitializeSerializedMembers()
                '
            Catch ex As Exception
                ' Any serialization failure propagates to the caller, so no partly built copy is
                ' ever returned.
                Throw ex
            End Try
            '
            Return (NewDo)
            '
        End Function
        '
        Public Sub InitCacheProperties()
            '
            m_PreDML = ""
            ' Resets only the pre and post statements and the action, which becomes InsertOnly. It
            ' neither refreshes DMLExists nor marks the document changed, so a caller that needs
            ' either must call UpdateDMLExists or go through the properties.
            m_PostDML = ""
            m_Action = MSSQLBULKActions.InsertOnly
            '
        End Sub
        '
        Private Sub Initialize()
            '
            m_ReadAmount = 0
            ' Sets the defaults for a new object; both ordinary constructors call it, and it also
            ' creates a fresh xml holder and attaches the F4 and Selected handlers at its end.
            m_Encoding = System.Text.Encoding.Default
            m_DNSName = ""
            m_UserName = ""
            m_Password = ""
            m_TableName = ""
            m_Server = ""
            m_Catalog = ""
            m_ConnectString = ""
            m_OtherConnectStringParams = ""
            ' Placeholder only; each constructor overwrites it after Initialize returns.
            m_RowsPerTransaction = -1
            '
            m_Action = MSSQLBULKActions.InsertOnly
            m_PreDML = ""
            m_PostDML = ""
            m_OnPreDMLFailure = MSSQLBULKPrePostActions.AbortJob
            m_OnPostDMLFailure = MSSQLBULKPrePostActions.AbortJob
            m_SQL = ""
            ' 1800 seconds is 30 minutes.
            m_CommandTimeout = 1800
            m_CreateTableSQL = ""
            m_DropTable = False
            ' Text "1000", matching the value InitializeSerializedMembers and ValidateObject fall
            ' back to.
            m_BATCHSIZE = "1000"
            m_CHECK_CONSTRAINTS = MSSQLBULKOnOff.Off
            m_CODEPAGE = "OEM"
            m_DATAFILETYPE = "char"
            ' Stored as the two-character escape text, not a tab character;
            ' GetFieldTerminatorAsASCIINumber maps it to 9.
            m_FIELDTERMINATOR = "\t"
            m_FIRSTROW = "1"
            m_FIRE_TRIGGERS = MSSQLBULKOnOff.Off
            m_KEEPIDENTITY = MSSQLBULKOnOff.Off
            m_KEEPNULLS = MSSQLBULKOnOff.On
            m_MAXERRORS = "10"
            ' Blank, so BuildBulkInsertStatement omits ROWS_PER_BATCH from a new object's
            ' statement.
            m_ROWS_PER_BATCH = ""
            m_ROWTERMINATOR = EOLMarkers.DOS
            m_TABLOCK = MSSQLBULKOnOff.On
            m_USEINTERNALTRANSACTION = MSSQLBULKOnOff.Off
            m_LocalDataFile = ""
            m_BulkInsertDataFile = ""
            m_SimpleFTP = New SimpleFTPInfo
            ' Caption returned by the FTPWizard property; it is not copied to the xml holder.
            m_FTPWizardText = "FTP Wizard..."
            ' Caption returned by the ViewBulkInsertStatement property; its setter always puts
            ' this same text back.
            m_ViewStatement = "View..."
            m_CopyBulkLoadFileTo = ""
            '
            'Serializable member initializations here
            xmlMSSQLBULKCRObject = New xmlMSSQLBULKCRObjectIcon
            '
            'Add any object specific constructor code here
            '
            AddHandler Me.CRObjectF4, AddressOf MSSQLBULKCRObjectIcon_F4
            ' AddHandler on an already attached handler would make it run twice per event, so
            ' Initialize must run only once per object.
            AddHandler Me.CRObjectSelected, AddressOf MSSQLBULKCRObjectIcon_Selected
            '
        End Sub
        '
        Private Sub SetDocChanged(ByVal Value As Boolean)
            '
            If XDocument Is Nothing = False Then XDocument.DocumentChanged = Value
            '
        End Sub
        '
        Public Sub FileStructureChanged() Handles MyBase.FileStructureChange
            'Add code here to handle the FileStructureChanged event.
            '
            'Display the object
            '
            Dim x As Integer
            Dim y As Integer
            ' Any failure while positioning or showing the properties is swallowed, so a file
            ' structure change does not raise out of this handler.
            Try
                ' With no container there is nothing to position against, and the properties are
                ' not shown.
                If Container Is Nothing = False Then
                    ' x is a third of the container's right edge coordinate and y a fifth of its
                    ' bottom edge: Left 30 and Width 600 give x = 630 / 3 = 210, Top 20 and Height
                    ' 480 give y = 500 / 5 = 100. The / operator yields a Double, which is rounded
                    ' into the Integer, so 631 / 3 gives 210.
                    x = (Container.Left + Container.Width) / 3
                    y = (Container.Top + Container.Height) / 5
                    XDocument.ShowProperties(False, Me, Name, x, y)
                End If
            Catch ex As Exception

            End Try
            '
        End Sub
        '
        Public Function GetFTPFileName() As String
            ' Per-object file names come from the trimmed Alias, so Alias "Load1 " gives
            ' Load1FTPFile.ftp; two objects with the same Alias produce the same names.
            GetFTPFileName = [Alias].Trim & "FTPFile.ftp"
        End Function
        '
        Public Function GetBatchFileName() As String
            ' Same pattern: Alias Load1 gives Load1BatchFile.bat.
            GetBatchFileName = [Alias].Trim & "BatchFile.bat"
        End Function
        '
        Public Function GetOutputFileName() As String
            ' Same pattern: Alias Load1 gives Load1Output.txt.
            GetOutputFileName = [Alias].Trim & "Output.txt"
        End Function
        '
        Public Overloads Sub SetExternalMembers(ByRef pDoc As XDocument, ByVal pContainer As System.Windows.Forms.UserControl, ByRef ptrConn As SmartConnection, ByVal WaitTime As Integer, ByVal LargeImageList As ImageList, ByVal SmallImageList As ImageList)
            '
            SetExternalMembers(pDoc, pContainer, LargeImageList, SmallImageList)

            ' The base overload runs first with the document, container and image lists; only then
            ' are this class's connection and wait time stored.
            MyConnection = ptrConn
            m_ServerWaitTime = WaitTime
            ' DMLExists is recomputed from whatever PreDML and PostDML hold at this point, such as
            ' values just restored from a saved document.
            UpdateDMLExists()
            '
        End Sub
        '
        Public Sub UpdateDMLExists()
            '
            DMLExists = False
            '
            If m_PreDML Is Nothing = False Then
                ' The flag starts False and either statement with non-whitespace text sets it:
                ' PreDML of only spaces with PostDML "UPDATE t SET x=1" leaves it True, while two
                ' blank or Nothing statements leave it False.
                If m_PreDML.Trim <> "" Then DMLExists = True
            End If
            '
            If m_PostDML Is Nothing = False Then
                If m_PostDML.Trim <> "" Then DMLExists = True
            End If
            '
        End Sub
        '
        Public Overrides Sub SyncronizeSerializedMembers()
            '
            'This must be called before the file is saved (Serialized)
            '
            'Synchronize non-serialized data
            '
            xmlMSSQLBULKCRObject.m_ServerWaitTime = m_ServerWaitTime
            '
            'Synchonize the serializable members
            '
            xmlMSSQLBULKCRObject.m_ReadAmount = m_ReadAmount
            ' Field-by-field copy into the holder. Any field added to this class has to be added
            ' here and in InitializeSerializedMembers, or it is dropped on save and on Clone.
            xmlMSSQLBULKCRObject.m_DNSName = m_DNSName
            xmlMSSQLBULKCRObject.m_UserName = m_UserName
            xmlMSSQLBULKCRObject.m_Password = m_Password
            xmlMSSQLBULKCRObject.m_HiddenPassword = m_HiddenPassword
            xmlMSSQLBULKCRObject.m_TableName = m_TableName
            xmlMSSQLBULKCRObject.m_Server = m_Server
            xmlMSSQLBULKCRObject.m_Catalog = m_Catalog
            xmlMSSQLBULKCRObject.m_Action = m_Action
            xmlMSSQLBULKCRObject.m_SQL = m_SQL
            xmlMSSQLBULKCRObject.m_ConnectString = m_ConnectString
            xmlMSSQLBULKCRObject.m_OtherConnectStringParams = m_OtherConnectStringParams
            xmlMSSQLBULKCRObject.m_PreDML = m_PreDML
            xmlMSSQLBULKCRObject.m_PostDML = m_PostDML
            xmlMSSQLBULKCRObject.m_OnPreDMLFailure = m_OnPreDMLFailure
            xmlMSSQLBULKCRObject.m_OnPostDMLFailure = m_OnPostDMLFailure
            xmlMSSQLBULKCRObject.m_CommandTimeout = m_CommandTimeout
            xmlMSSQLBULKCRObject.m_CreateTableSQL = m_CreateTableSQL
            xmlMSSQLBULKCRObject.m_DropTable = m_DropTable
            xmlMSSQLBULKCRObject.m_BATCHSIZE = m_BATCHSIZE
            xmlMSSQLBULKCRObject.m_CHECK_CONSTRAINTS = m_CHECK_CONSTRAINTS
            xmlMSSQLBULKCRObject.m_CODEPAGE = m_CODEPAGE
            xmlMSSQLBULKCRObject.m_DATAFILETYPE = m_DATAFILETYPE
            xmlMSSQLBULKCRObject.m_FIELDTERMINATOR = m_FIELDTERMINATOR
            xmlMSSQLBULKCRObject.m_FIRSTROW = m_FIRSTROW
            xmlMSSQLBULKCRObject.m_FIRE_TRIGGERS = m_FIRE_TRIGGERS
            xmlMSSQLBULKCRObject.m_KEEPIDENTITY = m_KEEPIDENTITY
            xmlMSSQLBULKCRObject.m_KEEPNULLS = m_KEEPNULLS
            xmlMSSQLBULKCRObject.m_MAXERRORS = m_MAXERRORS
            xmlMSSQLBULKCRObject.m_ROWS_PER_BATCH = m_ROWS_PER_BATCH
            xmlMSSQLBULKCRObject.m_ROWTERMINATOR = m_ROWTERMINATOR
            xmlMSSQLBULKCRObject.m_TABLOCK = m_TABLOCK
            xmlMSSQLBULKCRObject.m_USEINTERNALTRANSACTION = m_USEINTERNALTRANSACTION
            xmlMSSQLBULKCRObject.m_LocalDataFile = m_LocalDataFile
            xmlMSSQLBULKCRObject.m_BulkInsertDataFile = m_BulkInsertDataFile
            xmlMSSQLBULKCRObject.m_SimpleFTP = m_SimpleFTP
            xmlMSSQLBULKCRObject.m_CopyBulkLoadFileTo = m_CopyBulkLoadFileTo
            ' m_Encoding, m_FTPWizardText, m_ViewStatement and MyConnection are not among the
            ' copied fields; the base class then syncs its own members.
            xmlMSSQLBULKCRObject.m_RowsPerTransaction = m_RowsPerTransaction
            '
            'Call the base class to synchronize the base class's data
            '
            MyBase.SyncronizeSerializedMembers()
            '
        End Sub
        '
        Public Overrides Sub InitializeSerializedMembers()
            '
            'This is required to re-initialize the object.
            '  an object initializer will not be called when the object is initialized from a serialized form
            '
            'Synchronize non-serialized data
            '
            m_ServerWaitTime = xmlMSSQLBULKCRObject.m_ServerWaitTime
            '
            'Synchonize the serializable members
            '
            m_ReadAmount = xmlMSSQLBULKCRObject.m_ReadAmount
            ' Mirror of SyncronizeSerializedMembers in the other direction. It has to run after
            ' deserialization because both save paths restore only the holder, not the m_ fields.
            m_DNSName = xmlMSSQLBULKCRObject.m_DNSName
            m_UserName = xmlMSSQLBULKCRObject.m_UserName
            m_Password = xmlMSSQLBULKCRObject.m_Password
            m_HiddenPassword = xmlMSSQLBULKCRObject.m_HiddenPassword
            m_TableName = xmlMSSQLBULKCRObject.m_TableName
            m_Server = xmlMSSQLBULKCRObject.m_Server
            m_Catalog = xmlMSSQLBULKCRObject.m_Catalog
            m_Action = xmlMSSQLBULKCRObject.m_Action
            m_SQL = xmlMSSQLBULKCRObject.m_SQL
            m_ConnectString = xmlMSSQLBULKCRObject.m_ConnectString
            m_OtherConnectStringParams = xmlMSSQLBULKCRObject.m_OtherConnectStringParams
            m_PreDML = xmlMSSQLBULKCRObject.m_PreDML
            m_PostDML = xmlMSSQLBULKCRObject.m_PostDML
            m_OnPreDMLFailure = xmlMSSQLBULKCRObject.m_OnPreDMLFailure
            m_OnPostDMLFailure = xmlMSSQLBULKCRObject.m_OnPostDMLFailure
            m_CommandTimeout = xmlMSSQLBULKCRObject.m_CommandTimeout
            m_CreateTableSQL = xmlMSSQLBULKCRObject.m_CreateTableSQL
            m_DropTable = xmlMSSQLBULKCRObject.m_DropTable
            m_BATCHSIZE = xmlMSSQLBULKCRObject.m_BATCHSIZE
            ' A blank or "0" saved batch size becomes 1000, which VB converts to the text "1000"
            ' on assignment.
            If m_BATCHSIZE.Trim = "" Then m_BATCHSIZE = 1000
            If m_BATCHSIZE.Trim = "0" Then m_BATCHSIZE = 1000
            m_CHECK_CONSTRAINTS = xmlMSSQLBULKCRObject.m_CHECK_CONSTRAINTS
            m_CODEPAGE = xmlMSSQLBULKCRObject.m_CODEPAGE
            m_DATAFILETYPE = xmlMSSQLBULKCRObject.m_DATAFILETYPE
            m_FIELDTERMINATOR = xmlMSSQLBULKCRObject.m_FIELDTERMINATOR
            m_FIRSTROW = xmlMSSQLBULKCRObject.m_FIRSTROW
            m_FIRE_TRIGGERS = xmlMSSQLBULKCRObject.m_FIRE_TRIGGERS
            m_KEEPIDENTITY = xmlMSSQLBULKCRObject.m_KEEPIDENTITY
            m_KEEPNULLS = xmlMSSQLBULKCRObject.m_KEEPNULLS
            m_MAXERRORS = xmlMSSQLBULKCRObject.m_MAXERRORS
            m_ROWS_PER_BATCH = xmlMSSQLBULKCRObject.m_ROWS_PER_BATCH
            m_ROWTERMINATOR = xmlMSSQLBULKCRObject.m_ROWTERMINATOR
            m_TABLOCK = xmlMSSQLBULKCRObject.m_TABLOCK
            m_USEINTERNALTRANSACTION = xmlMSSQLBULKCRObject.m_USEINTERNALTRANSACTION
            m_LocalDataFile = xmlMSSQLBULKCRObject.m_LocalDataFile
            m_BulkInsertDataFile = xmlMSSQLBULKCRObject.m_BulkInsertDataFile
            m_SimpleFTP = xmlMSSQLBULKCRObject.m_SimpleFTP
            m_CopyBulkLoadFileTo = xmlMSSQLBULKCRObject.m_CopyBulkLoadFileTo
            m_RowsPerTransaction = xmlMSSQLBULKCRObject.m_RowsPerTransaction
            ' A saved RowsPerTransaction of 0 or less falls back to the batch size when it is
            ' numeric: 0 with BATCHSIZE "500" becomes 500. BATCHSIZE has already been replaced
            ' above if it was blank or "0".
            If m_RowsPerTransaction <= 0 Then
                If IsNumeric(m_BATCHSIZE) Then m_RowsPerTransaction = m_BATCHSIZE
            End If
            '
            'Call base class to initialize the base class's data
            '
            MyBase.InitializeSerializedMembers()
            '
        End Sub
        '
        Public Function ValidateObject(ByVal IsOutput As Boolean) As System.Collections.ArrayList
            ' Collects ValidationWarningClass entries, each marked Warning or Error and labelled
            ' with Name and Alias, and returns Nothing rather than an empty list when no check
            ' fires. Besides reporting, it rewrites BATCHSIZE and RowsPerTransaction to usable
            ' values, so calling it changes the object.
            Dim AllWarnings As New ArrayList
            Dim ClmStruct As FileStructure
            Dim IsInput As Boolean
            Dim Warning As ValidationWarningClass
            '
            If ColumnLayout Is Nothing = True OrElse ColumnLayout.Count = 0 Then
                ' A missing or empty ColumnLayout is only a warning here; the output check below
                ' may add an error for the same cause.
                Warning = New ValidationWarningClass
                Warning.WarningType = ValidationWarningClass.WarningTypes.Warning
                Warning.ObjectName = Name & " (" & [Alias] & ")"
                Warning.ObjectType = "MsSqlBulk"
                Warning.Comment = "No columns are defined for this object in the ColumnLayout property"
                AllWarnings.Add(Warning)
            End If
            '
            If m_Server Is Nothing = False Then
                ' Server and TableName give the same error whether they are blank or Nothing; the
                ' Else branches handle Nothing.
                If m_Server.Trim = "" Then
                    Warning = New ValidationWarningClass
                    Warning.WarningType = ValidationWarningClass.WarningTypes.Error
                    Warning.ObjectName = Name & " (" & [Alias] & ")"
                    Warning.ObjectType = "MsSqlBulk"
                    Warning.Comment = "No Server is defined for this object"
                    AllWarnings.Add(Warning)
                End If
            Else
                Warning = New ValidationWarningClass
                Warning.WarningType = ValidationWarningClass.WarningTypes.Error
                Warning.ObjectName = Name & " (" & [Alias] & ")"
                Warning.ObjectType = "MsSqlBulk"
                Warning.Comment = "No Server is defined for this object"
                AllWarnings.Add(Warning)
            End If
            '
            If m_TableName Is Nothing = False Then
                If m_TableName.Trim = "" Then
                    Warning = New ValidationWarningClass
                    Warning.WarningType = ValidationWarningClass.WarningTypes.Error
                    Warning.ObjectName = Name & " (" & [Alias] & ")"
                    Warning.ObjectType = "MsSqlBulk"
                    Warning.Comment = "No Table name has been defined"
                    AllWarnings.Add(Warning)
                End If
            Else
                Warning = New ValidationWarningClass
                Warning.WarningType = ValidationWarningClass.WarningTypes.Error
                Warning.ObjectName = Name & " (" & [Alias] & ")"
                Warning.ObjectType = "MsSqlBulk"
                Warning.Comment = "No Table name has been defined"
                AllWarnings.Add(Warning)
            End If
            '
            If [Alias].Trim = "" Then
                Warning = New ValidationWarningClass
                Warning.WarningType = ValidationWarningClass.WarningTypes.Error
                Warning.ObjectName = Name & " (" & [Alias] & ")"
                Warning.ObjectType = "MsSqlBulk"
                Warning.Comment = "Alias cannot be null"
                AllWarnings.Add(Warning)
            End If
            '
            If Name.Trim = "" Then
                Warning = New ValidationWarningClass
                Warning.WarningType = ValidationWarningClass.WarningTypes.Error
                Warning.ObjectName = Name & " (" & [Alias] & ")"
                Warning.ObjectType = "MsSqlBulk"
                Warning.Comment = "Object Name property cannot be null"
                AllWarnings.Add(Warning)
            End If
            '
            Try
                ' The CommandTimeout setter already turns negatives into 0, so 0 is the only value
                ' left to flag.
                If (m_CommandTimeout = 0) Then
                    Warning = New ValidationWarningClass
                    Warning.WarningType = ValidationWarningClass.WarningTypes.Warning
                    Warning.ObjectName = Name & " (" & [Alias] & ")"
                    Warning.ObjectType = "MsSqlBulk"
                    Warning.Comment = "CommandTimeout should not be zero, the job may wait indefinitely"
                    AllWarnings.Add(Warning)
                End If
            Catch ex As System.Exception
                'do nothing
            End Try
            '
            Try
                ' For output objects at least one column must have ShouldWrite set. IsInput stays
                ' True when none do, including when ColumnLayout is present but empty, which then
                ' yields this error as well as the earlier warning.
                If IsOutput = True Then
                    IsInput = True
                    If ColumnLayout Is Nothing = False Then
                        For Each ClmStruct In ColumnLayout
                            If ClmStruct.ShouldWrite = True Then IsInput = False
                        Next
                        If IsInput = True Then
                            Warning = New ValidationWarningClass
                            Warning.WarningType = ValidationWarningClass.WarningTypes.Error
                            Warning.ObjectName = Name & " (" & [Alias] & ")"
                            Warning.ObjectType = "MsSqlBulk"
                            Warning.Comment = "All write flags in ColumnLayout are turned off, no data will be output."
                            AllWarnings.Add(Warning)
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            '
            Try
                ' BATCHSIZE is normalized first, then RowsPerTransaction, and only then are the
                ' two compared, so the comparison below works on two numbers.
                If m_BATCHSIZE Is Nothing = True Then m_BATCHSIZE = ""
                ' OrElse short-circuits, so CInt runs only on text IsNumeric accepted: "-5",
                ' "abc", "" and "0" all become "1000" with a warning. A number too large for
                ' Integer makes CInt throw, and the Catch leaves BATCHSIZE as it was.
                If m_BATCHSIZE.Trim = "0" OrElse m_BATCHSIZE.Trim = "" OrElse Not (IsNumeric(m_BATCHSIZE)) OrElse CInt(m_BATCHSIZE) < 0 Then
                    Warning = New ValidationWarningClass
                    Warning.WarningType = ValidationWarningClass.WarningTypes.Warning
                    Warning.ObjectName = Name & " (" & [Alias] & ")"
                    Warning.ObjectType = "MsSqlBulk"
                    Warning.Comment = "BATCHSIZE must be a numeric value greater than 0 (defaulting to 1000)"
                    AllWarnings.Add(Warning)
                    m_BATCHSIZE = "1000"
                End If
            Catch ex As Exception

            End Try
            '
            Try
                ' A value of 0 or less is raised to 1 with a warning; the setter refuses such
                ' values, but an object built by the parameterless constructor or loaded from a
                ' save can still hold one.
                If (m_RowsPerTransaction <= 0) Then
                    Warning = New ValidationWarningClass
                    Warning.WarningType = ValidationWarningClass.WarningTypes.Warning
                    Warning.ObjectName = Name & " (" & [Alias] & ")"
                    Warning.ObjectType = "MsSqlBulk"
                    Warning.Comment = "RowsPerTransaction must be 1 or more"
                    AllWarnings.Add(Warning)
                    m_RowsPerTransaction = 1
                End If
            Catch ex As System.Exception
                'do nothing
            End Try
            '
            Try
                ' Caps the batch at RowsPerTransaction: BATCHSIZE "5000" with 1000 rows becomes
                ' "1000". Traced together, BATCHSIZE "" and RowsPerTransaction 0 become "1000",
                ' then 1, then BATCHSIZE "1", with three warnings.
                If CDbl(m_BATCHSIZE) > m_RowsPerTransaction Then
                    Warning = New ValidationWarningClass
                    Warning.WarningType = ValidationWarningClass.WarningTypes.Warning
                    Warning.ObjectName = Name & " (" & [Alias] & ")"
                    Warning.ObjectType = "MsSqlBulk"
                    Warning.Comment = "BATCH_SIZE must be less than or equal to RowsPerTransaction"
                    AllWarnings.Add(Warning)
                    m_BATCHSIZE = m_RowsPerTransaction.ToString
                End If
            Catch ex As Exception

            End Try
            '
            If AllWarnings.Count = 0 Then AllWarnings = Nothing
            ValidateObject = AllWarnings
            '
        End Function
        '
        Public Function GetCapableConversions() As System.Collections.ArrayList
            ' Builds a new one-element list holding "MYSQL" on each call.
            Dim DbTypes As New System.Collections.ArrayList
            '
            DbTypes.Add("MYSQL")
            GetCapableConversions = DbTypes
            '
        End Function
        '
        Public Function GetConnectionInfo(ByRef sTblName As String, ByRef sDataSource As String, ByRef sUser As String, ByRef sPwd As String, ByRef sCatalog As String, ByRef sOtherParams As String, ByRef sServer As String) As Boolean
            '
            sTblName = m_TableName
            ' Hands back the stored values through the ByRef arguments and always returns True;
            ' the data source slot receives m_DNSName.
            sDataSource = m_DNSName
            sUser = m_UserName
            sPwd = m_Password
            sCatalog = m_Catalog
            sOtherParams = m_OtherConnectStringParams
            sServer = m_Server
            GetConnectionInfo = True
            '
        End Function
        '
        Public Function SetConnectionInfo(ByVal sTblName As String, ByVal sDataSource As String, ByVal sUser As String, ByVal sPwd As String, ByVal sCatalog As String, ByVal sOtherParams As String, ByVal sServer As String) As Boolean
            '
            m_TableName = sTblName
            ' Stores all seven values, then rebuilds the ForCode connect string into
            ' m_ConnectString, and always returns True. sDataSource lands in m_DNSName, which the
            ' builders do not read, so the Data Source pair comes from sServer.
            m_DNSName = sDataSource
            m_UserName = sUser
            m_Password = sPwd
            m_Catalog = sCatalog
            m_OtherConnectStringParams = sOtherParams
            m_Server = sServer
            '
            BuildConnectString()
            '
            SetConnectionInfo = True
            '
        End Function
        '
        Public Function _BuildConnectString(ByVal ct As ConnectStringTypes) As String
            ' Builds SQL Server connection string keyword pairs joined by semicolons. S starts as
            ' Nothing, which VB concatenation treats as empty. Data Source is always written, even
            ' when blank; User ID, Password and Initial Catalog only when non-blank. Server SRV1,
            ' user loader, password pw, catalog Sales and no extra parameters give Data
            ' Source=SRV1;User ID=loader;Password=pw;Initial Catalog=Sales.
            Dim S As String
            Dim TmpS As String
            '
            S = S & "Data Source=" & m_Server
            '
            If m_UserName Is Nothing = False Then
                If m_UserName.Trim <> "" Then S = S & ";User ID=" & m_UserName
            End If
            '
            If m_Password Is Nothing = False Then
                If m_Password.Trim <> "" Then S = S & ";Password=" & m_Password
            End If
            '
            If m_Catalog Is Nothing = False Then
                If Trim(m_Catalog) <> "" Then S = S & ";Initial Catalog=" & m_Catalog
            End If
            '
            If m_OtherConnectStringParams Is Nothing = False Then
                If m_OtherConnectStringParams.Trim <> "" Then
                    ' In ForCode mode embedded quotes are doubled, so App="X" becomes App=""X"",
                    ' the form a quoted VB string literal needs; in ForInternal mode the text is
                    ' appended unchanged.
                    If ct = ConnectStringTypes.ForCode Then
                        'Encode the string for the generated code
                        If InStr(m_OtherConnectStringParams, """", CompareMethod.Binary) > 0 Then
                            TmpS = m_OtherConnectStringParams.Replace("""", """""")
                        Else
                            TmpS = m_OtherConnectStringParams
                        End If
                        S = S & ";" & TmpS
                    Else
                        S = S & ";" & m_OtherConnectStringParams
                    End If
                End If
            End If
            '
            m_ConnectString = S
            ' The result is also cached in m_ConnectString, replacing whatever the last builder
            ' left there.
            _BuildConnectString = m_ConnectString
            '
        End Function
        '
        Public Function BuildConnectString() As String
            '
            'Use for generated code
            '
            Return _BuildConnectString(ConnectStringTypes.ForCode)
            '
        End Function
        '
        Public Function BuildConnectStringInternal() As String
            '
            'Use for internal connections
            '
            Return _BuildConnectString(ConnectStringTypes.ForInternal)
        End Function
        '
        Public Function BuildViewableConnectString() As String
            'Displays asterisks in place of the password for UI only views
            Dim S As String = ""
            ' Builds the same pairs as the ForInternal form, but the password is replaced by one
            ' asterisk per character, so pw12 shows as ****. The asterisk count uses the untrimmed
            ' length, while the Password pair is written only when the trimmed password is
            ' non-blank.
            Dim I As Integer
            Dim TmpS As String
            '
            If m_Password Is Nothing = False Then
                If m_Password.Length > 0 Then
                    For I = 0 To m_Password.Length - 1
                        S = S & "*"
                    Next
                End If
            End If
            '
            TmpS = TmpS & "Data Source=" & m_Server
            '
            If m_UserName Is Nothing = False Then
                If m_UserName.Trim <> "" Then TmpS = TmpS & ";User ID=" & m_UserName
            End If
            '
            If m_Password Is Nothing = False Then
                If m_Password.Trim <> "" Then TmpS = TmpS & ";Password=" & S
            End If
            '
            If m_Catalog Is Nothing = False Then
                If Trim(m_Catalog) <> "" Then TmpS = TmpS & ";Initial Catalog=" & m_Catalog
            End If
            '
            If m_OtherConnectStringParams Is Nothing = False Then
                ' Other parameters are appended without quote doubling, as in the ForInternal
                ' form.
                If m_OtherConnectStringParams.Trim <> "" Then TmpS = TmpS & ";" & m_OtherConnectStringParams
            End If
            '
            m_ConnectString = TmpS
            Return m_ConnectString
            '
        End Function
        '
        Public Function BuildBulkInsertStatement(ByVal ShowNewlines As Boolean) As String
            '
            Dim NL As String
            ' Assembles a T-SQL BULK INSERT into m_TableName from the file named by
            ' m_BulkInsertDataFile, with the options inside the WITH list. ShowNewlines True puts
            ' each clause on its own line for display; False leaves clauses separated only by
            ' their trailing spaces.
            Dim S As String
            '
            NL = vbCrLf
            If ShowNewlines = False Then NL = ""
            '
            S = ""
            ' With the defaults, table dbo.T, file C:\d.txt and ShowNewlines False, the result is
            ' BULK INSERT dbo.T FROM 'C:\d.txt' WITH ( CODEPAGE='OEM', DATAFILETYPE='char',
            ' FIELDTERMINATOR='\t', KEEPNULLS, MAXERRORS=10, ROWTERMINATOR='\n', TABLOCK ).
            S = S & "BULK INSERT " & m_TableName & " " & NL
            S = S & "FROM '" & m_BulkInsertDataFile & "' " & NL
            S = S & "WITH " & NL
            S = S & "( " & NL
            '
            '**ENSURE THAT THIS FUNCTION IS IN SYNC WITH THE 
            '  GetFieldTerminatorAsASCIINumber AND VALIDATEOBJECT FUNCTIONS AND THE TABLOCK TAB STUFF
            '
            If m_CHECK_CONSTRAINTS = MSSQLBULKOnOff.On Then S = S & "CHECK_CONSTRAINTS, " & NL
            ' Each option before ROWTERMINATOR ends with a comma and a space, and ROWTERMINATOR is
            ' always written without one, so the list never ends in a stray comma; TABLOCK
            ' supplies its own leading comma.
            If m_CODEPAGE.Trim <> "" Then S = S & "CODEPAGE='" & m_CODEPAGE.Trim & "', " & NL
            If m_DATAFILETYPE.Trim <> "" Then S = S & "DATAFILETYPE='" & m_DATAFILETYPE.Trim & "', " & NL
            If m_FIELDTERMINATOR.Trim <> "" Then
                S = S & "FIELDTERMINATOR='" & m_FIELDTERMINATOR.Trim & "', " & NL
            Else
                ' A blank terminator still writes tab, matching the fallback of 9 in
                ' GetFieldTerminatorAsASCIINumber.
                S = S & "FIELDTERMINATOR='\t', " & NL
            End If
            If m_FIRE_TRIGGERS = MSSQLBULKOnOff.On Then S = S & "FIRE_TRIGGERS, " & NL
            If m_KEEPIDENTITY = MSSQLBULKOnOff.On Then S = S & "KEEPIDENTITY, " & NL
            If m_KEEPNULLS = MSSQLBULKOnOff.On Then S = S & "KEEPNULLS, " & NL
            ' MAXERRORS or ROWS_PER_BATCH text that is not numeric is left out of the statement
            ' rather than written.
            If m_MAXERRORS.Trim <> "" AndAlso IsNumeric(m_MAXERRORS) Then S = S & "MAXERRORS=" & m_MAXERRORS.Trim & ", " & NL
            If m_ROWS_PER_BATCH.Trim <> "" AndAlso IsNumeric(m_ROWS_PER_BATCH) Then S = S & "ROWS_PER_BATCH=" & m_ROWS_PER_BATCH.Trim & ", " & NL
            ' Only these two choices exist, so any value other than DOS is written as the hex line
            ' feed form.
            If m_ROWTERMINATOR = MSSQLBULKCRObjectIcon.EOLMarkers.DOS Then
                S = S & "ROWTERMINATOR='\n'"
            Else
                S = S & "ROWTERMINATOR='" & "0x0A" & "'"
            End If
            '
            'this can be slow depending on indexes, triggers, db size, concurrency...
            If m_TABLOCK = MSSQLBULKOnOff.On Then
                S = S & ", " & NL
                S = S & "TABLOCK " & NL
            Else
                ' Without TABLOCK, ROWTERMINATOR stays the last option, followed only by the
                ' optional newline before the closing parenthesis.
                S = S & NL
            End If
            '
            'close the WITH parenthesis
            S = S & ")"
            '
            BuildBulkInsertStatement = S
            '
        End Function
        '
        Public Function GetFieldTerminatorAsASCIINumber() As Integer
            '
            If m_FIELDTERMINATOR Is Nothing Then m_FIELDTERMINATOR = "\t"
            '
            If m_FIELDTERMINATOR.Trim = "\t" Then Return 9
            ' The two-character text \t maps to tab (9) and a comma to 44; any other value returns
            ' the code of its first character, so | gives 124. A Nothing terminator is first reset
            ' to \t, which changes the field itself.
            If m_FIELDTERMINATOR.Trim = "," Then Return 44
            ' The first character is read from the untrimmed text, while the checks above compare
            ' trimmed text.
            If m_FIELDTERMINATOR.Length >= 1 Then Return AscW(m_FIELDTERMINATOR.Chars(0))
            ' Reached only for an empty string, which falls back to tab like a blank terminator
            ' does in BuildBulkInsertStatement.
            Return 9
            '
        End Function
        '
        Private Sub MSSQLBULKCRObjectIcon_F4()
            'Add code here to handle everything when the user presses the F4 key.
            'Display the object
            '
            Dim x As Integer
            ' Uses the same position formula as FileStructureChanged and passes True as
            ' ShowProperties's first argument; the Selected handler below differs only by passing
            ' False.
            Dim y As Integer
            '
            x = (Container.Left + Container.Width) / 3
            y = (Container.Top + Container.Height) / 5
            XDocument.ShowProperties(True, Me, Name, x, y)
            '
        End Sub
        '
        Private Sub MSSQLBULKCRObjectIcon_Selected()
            'Add code here to handle everything when the user single clicks the icon
            'Display the object
            '
            Dim x As Integer
            ' Single-click path: same position as F4, with False as ShowProperties's first
            ' argument.
            Dim y As Integer
            '
            x = (Container.Left + Container.Width) / 3
            y = (Container.Top + Container.Height) / 5
            XDocument.ShowProperties(False, Me, Name, x, y)
            '
        End Sub
        '
        Private Sub MSSQLBULKCRObjectIcon_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.CRObjectDblClick
            ' The document's DblClickObjectOpensColumnLayout setting picks between opening the
            ' column layout form and taking the F4 path.
            If XDocument.DblClickObjectOpensColumnLayout = True Then
                Dim CurrRoles As ArrayList = XDocument.CurrentRoles
                Dim frmFS As FileStructureForm
                ' The form is shown modally with the document's current roles, and disposed as
                ' soon as it closes.
                frmFS = New FileStructureForm(Me, CurrRoles)
                frmFS.ShowDialog()
                frmFS.Dispose()
                frmFS = Nothing
            Else
                ' Falls back to the same property display as pressing F4.
                MSSQLBULKCRObjectIcon_F4()
            End If
        End Sub
        '
        'Other public functions here
        '
        '=======================================================================================
        'Accessor Properties Here
        '=======================================================================================
        '
        'Serializable Members here
        '
        '-----------------------------------
        'Non-Serializable Members here
        '-----------------------------------
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Overloads ReadOnly Property Connection() As SmartConnection
            Get
                ' Read-only view of the connection given to the constructor or SetExternalMembers;
                ' the public MyConnection field is the writable side.
                Connection = MyConnection
            End Get
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Overloads Property WaitTime() As Integer
            Get
                WaitTime = m_ServerWaitTime
            End Get
            Set(ByVal Value As Integer)
                ' Unlike most setters here, this one does not mark the document changed.
                m_ServerWaitTime = Value
            End Set
        End Property
        '
        'Serializable Members here
        '
        '-----------------------------------
        'Non-Serializable Members here
        '-----------------------------------
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore(), _
        System.ComponentModel.Category("Connection Settings")> _
        Public Overloads Property ReadAmount() As Long
            Get
                ReadAmount = m_ReadAmount
            End Get
            Set(ByVal Value As Long)
                ' Hidden from the property grid; the setter marks the document changed.
                m_ReadAmount = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore(), _
        System.ComponentModel.Category("Connection Settings")> _
        Public Property DataProvider() As String
            Get
                DataProvider = m_DNSName
            End Get
            Set(ByVal Value As String)
                ' Stored into m_DNSName, and the ForCode connect string is rebuilt like in the
                ' other connection setters.
                m_DNSName = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("Connection Settings"), _
        System.ComponentModel.Description("Max seconds to wait for a command to complete"), _
        System.Xml.Serialization.XmlIgnore()> _
        Public Property CommandTimeout() As Integer
            Get
                CommandTimeout = m_CommandTimeout
            End Get
            Set(ByVal Value As Integer)
                ' Negative input is stored as 0, so -5 becomes 0, which ValidateObject then
                ' reports as a possible endless wait.
                If Value < 0 Then Value = 0
                m_CommandTimeout = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("Connection Settings"), _
        System.ComponentModel.Description("Other Connect String Parameters"), _
        System.Xml.Serialization.XmlIgnore()> _
        Public Property ConnectStringOtherParams() As String
            Get
                ConnectStringOtherParams = m_OtherConnectStringParams
            End Get
            Set(ByVal Value As String)
                m_OtherConnectStringParams = Value
                ' Changing any connection part rebuilds m_ConnectString through the ForCode
                ' builder, so the cached string follows each edit.
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        '
        'Accessor Properties Here
        '
        <System.ComponentModel.Category("SQL"), _
        System.ComponentModel.Editor(GetType(UITypePreDMLEditor), GetType(System.Drawing.Design.UITypeEditor)), _
        System.ComponentModel.Description("Before this object executes it will run this SQL Statement (insert, update, delete...)"), _
        System.Xml.Serialization.XmlIgnore()> _
        Public Property PreDML() As String
            Get
                Return m_PreDML
            End Get
            Set(ByVal Value As String)
                ' Setting PreDML or PostDML does not refresh DMLExists; UpdateDMLExists does that,
                ' and SetExternalMembers calls it.
                m_PreDML = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("SQL"), _
        System.ComponentModel.Editor(GetType(UITypePostDMLEditor), GetType(System.Drawing.Design.UITypeEditor)), _
        System.ComponentModel.Description("After this object executes it will run this SQL Statement (insert, update, delete...)"), _
        System.Xml.Serialization.XmlIgnore()> _
        Public Property PostDML() As String
            Get
                Return m_PostDML
            End Get
            Set(ByVal Value As String)
                m_PostDML = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("SQL"), _
        System.ComponentModel.Description("Action to take if PreDML Statement fails"), _
        System.Xml.Serialization.XmlIgnore()> _
        Public Property OnPreDMLFailure() As MSSQLBULKPrePostActions
            Get
                OnPreDMLFailure = m_OnPreDMLFailure
            End Get
            Set(ByVal Value As MSSQLBULKPrePostActions)
                m_OnPreDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("SQL"), _
        System.ComponentModel.Description("Action to take if PostDML Statement fails"), _
        System.Xml.Serialization.XmlIgnore()> _
        Public Property OnPostDMLFailure() As MSSQLBULKPrePostActions
            Get
                OnPostDMLFailure = m_OnPostDMLFailure
            End Get
            Set(ByVal Value As MSSQLBULKPrePostActions)
                m_OnPostDMLFailure = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Property CreateTable() As String
            Get
                CreateTable = m_CreateTableSQL
            End Get
            Set(ByVal Value As String)
                ' Holds the table creation SQL; hidden from the property grid.
                m_CreateTableSQL = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Property DropTable() As Boolean
            Get
                DropTable = m_DropTable
            End Get
            Set(ByVal Value As Boolean)
                m_DropTable = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property GetDropTableStatement() As String
            Get
                ' Yields DROP TABLE followed by the table name as stored, such as DROP TABLE
                ' dbo.T, or an empty string when DropTable is False.
                If m_DropTable Then
                    Return "DROP TABLE " & m_TableName
                Else
                    Return ""
                End If
            End Get
        End Property
        '
        <System.ComponentModel.Category("Connection Settings"), _
        System.ComponentModel.Description("Username and Password used to connect to the data source"), _
        System.ComponentModel.Editor(GetType(UITypeUserPassEditor), GetType(System.Drawing.Design.UITypeEditor)), _
        System.Xml.Serialization.XmlIgnore()> _
        Public Property SignOn() As String
            Get
                SignOn = m_UserName
            End Get
            Set(ByVal Value As String)
                ' SignOn is the property grid's name for m_UserName, which becomes the User ID
                ' pair when not blank.
                m_UserName = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Overloads Property Password() As String
            Get
                Password = m_Password
            End Get
            Set(ByVal Value As String)
                ' Hidden from the grid; ConnectString shows this value masked with asterisks.
                m_Password = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("Connection Settings"), _
        System.ComponentModel.Description("Database Server name"), _
         System.Xml.Serialization.XmlIgnore()> _
        Public Property Server() As String
            Get
                Server = m_Server
            End Get
            Set(ByVal Value As String)
                ' Feeds the Data Source pair, which is written even when this is blank.
                m_Server = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("Connection Settings"), _
        System.ComponentModel.Description("Database Catalog if applicable"), _
         System.Xml.Serialization.XmlIgnore()> _
        Public Property Catalog() As String
            Get
                Catalog = m_Catalog
            End Get
            Set(ByVal Value As String)
                m_Catalog = Value
                BuildConnectString()
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("Data Settings"), _
         System.ComponentModel.Description("Update type used for output data sources only"), _
         System.Xml.Serialization.XmlIgnore()> _
         Public Property Action() As MSSQLBULKActions
            Get
                Action = m_Action
            End Get
            Set(ByVal Value As MSSQLBULKActions)
                ' Default InsertOnly; InitCacheProperties also resets it to InsertOnly.
                m_Action = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Property SQLSelect() As String
            Get
                SQLSelect = m_SQL
            End Get
            Set(ByVal Value As String)
                ' Holds free SQL text; hidden from the property grid.
                m_SQL = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("Connection Settings"), _
         System.ComponentModel.Description("Connect String used for this Data Object"), _
         System.Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property ConnectString() As String
            Get
                ' Returns the masked form, and reading it replaces m_ConnectString with that
                ' masked text.
                ConnectString = BuildViewableConnectString()
            End Get
        End Property
        '
        <System.ComponentModel.Category("Data Settings"), _
         System.ComponentModel.Editor(GetType(UITypeSelectTableEditor), GetType(System.Drawing.Design.UITypeEditor)), _
         System.ComponentModel.Description("Database Table name to Bulk Insert into"), _
         System.Xml.Serialization.XmlIgnore()> _
         Public Overloads Property TableName() As String
            Get
                TableName = m_TableName
            End Get
            Set(ByVal Value As String)
                ' Inserted as is after BULK INSERT, and after DROP TABLE in GetDropTableStatement.
                m_TableName = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        'Bulk Insert Related Settings
        ' 
        <System.ComponentModel.Category("Transactional Properties"), _
        System.ComponentModel.Description("Number of rows to process in each bulk copy transaction"), _
        System.Xml.Serialization.XmlIgnore()> _
       Public Property RowsPerTransaction() As Integer
            Get
                Return m_RowsPerTransaction
            End Get
            Set(ByVal Value As Integer)
                ' A value of 0 or less shows a message and leaves the old value in place without
                ' marking the document changed, so entering 0 over 1000 keeps 1000.
                If Value <= 0 Then
                    MsgBox("RowsPerTransaction must be a value of 1 or more", MsgBoxStyle.Information, "Informational")
                    m_RowsPerTransaction = m_RowsPerTransaction
                Else
                    m_RowsPerTransaction = Value
                    SetDocChanged(True)
                End If
            End Set
        End Property
        '
        <System.ComponentModel.Category("SqlBulkCopy Settings"), _
         System.ComponentModel.Description("Specifies the number of rows in each batch. Each batch is copied to the server in one transaction."), _
         System.Xml.Serialization.XmlIgnore()> _
         Public Property BATCHSIZE() As String
            Get
                BATCHSIZE = m_BATCHSIZE
            End Get
            Set(ByVal Value As String)
                ' "0" becomes blank; non-numeric text shows a message and also becomes blank;
                ' anything else is stored trimmed, so " 250 " becomes "250". A blank value is
                ' later turned into "1000" by ValidateObject or InitializeSerializedMembers.
                If Value.Trim = "0" Then
                    m_BATCHSIZE = ""
                ElseIf IsNumeric(Value.Trim) = False Then
                    MsgBox("BATCHSIZE must be a number or left blank", MsgBoxStyle.Information, "Informational")
                    m_BATCHSIZE = ""
                Else
                    m_BATCHSIZE = Value.Trim
                End If
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("SqlBulkCopy Settings"), _
         System.ComponentModel.Description("Specifies whether constraints are checked during the bulk insert operation."), _
         System.Xml.Serialization.XmlIgnore()> _
         Public Property CHECK_CONSTRAINTS() As MSSQLBULKOnOff
            Get
                CHECK_CONSTRAINTS = m_CHECK_CONSTRAINTS
            End Get
            Set(ByVal Value As MSSQLBULKOnOff)
                m_CHECK_CONSTRAINTS = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
         Public Property CODEPAGE() As String
            Get
                CODEPAGE = m_CODEPAGE
            End Get
            Set(ByVal Value As String)
                ' ACP, OEM and RAW are kept by name; other numeric text such as 65001 is stored as
                ' a code page number, and anything else shows a message and falls back to OEM.
                If Value.Trim = "ACP" Or Value.Trim = "OEM" Or Value.Trim = "RAW" Then
                    m_CODEPAGE = Value.Trim
                ElseIf IsNumeric(Value.Trim) = False Then
                    MsgBox("CODEPAGE must be a valid codepage number or ACP, OEM, or RAW", MsgBoxStyle.Information, "Informational")
                    m_CODEPAGE = "OEM"
                Else
                    m_CODEPAGE = Value.Trim
                End If
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Property FIELDTERMINATOR() As String
            Get
                FIELDTERMINATOR = m_FIELDTERMINATOR
            End Get
            Set(ByVal Value As String)
                ' Stored untrimmed; BuildBulkInsertStatement trims it and
                ' GetFieldTerminatorAsASCIINumber compares trimmed text.
                m_FIELDTERMINATOR = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("SqlBulkCopy Settings"), _
          System.ComponentModel.Description("Specifies that any insert triggers defined on the destination table will execute during the bulk insert operation"), _
          System.Xml.Serialization.XmlIgnore()> _
          Public Property FIRE_TRIGGERS() As MSSQLBULKOnOff
            Get
                FIRE_TRIGGERS = m_FIRE_TRIGGERS
            End Get
            Set(ByVal Value As MSSQLBULKOnOff)
                m_FIRE_TRIGGERS = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("SqlBulkCopy Settings"), _
        System.ComponentModel.Description("Specifies that the values for an identity column are present in the file. If Off, Identity field values are ignored."), _
        System.Xml.Serialization.XmlIgnore()> _
        Public Property KEEPIDENTITY() As MSSQLBULKOnOff
            Get
                KEEPIDENTITY = m_KEEPIDENTITY
            End Get
            Set(ByVal Value As MSSQLBULKOnOff)
                m_KEEPIDENTITY = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("SqlBulkCopy Settings"), _
         System.ComponentModel.Description("Specifies that empty columns should retain a null database value during the bulk insert operation."), _
         System.Xml.Serialization.XmlIgnore()> _
         Public Property KEEPNULLS() As MSSQLBULKOnOff
            Get
                KEEPNULLS = m_KEEPNULLS
            End Get
            Set(ByVal Value As MSSQLBULKOnOff)
                m_KEEPNULLS = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), _
        System.Xml.Serialization.XmlIgnore()> _
        Public Property MAXERRORS() As String
            Get
                MAXERRORS = m_MAXERRORS
            End Get
            Set(ByVal Value As String)
                ' Non-numeric text shows a message and restores the default of 10.
                If IsNumeric(Value.Trim) = False Then
                    MsgBox("MAXERRORS must be a number", MsgBoxStyle.Information, "Informational")
                    m_MAXERRORS = "10"
                Else
                    m_MAXERRORS = Value.Trim
                End If
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), _
         System.Xml.Serialization.XmlIgnore()> _
         Public Property ROWS_PER_BATCH() As String
            Get
                ROWS_PER_BATCH = m_ROWS_PER_BATCH
            End Get
            Set(ByVal Value As String)
                ' Non-numeric text shows a message and clears the value, which drops
                ' ROWS_PER_BATCH from the statement.
                If IsNumeric(Value.Trim) = False Then
                    MsgBox("ROWS_PER_BATCH must be a number", MsgBoxStyle.Information, "Informational")
                    m_ROWS_PER_BATCH = ""
                Else
                    m_ROWS_PER_BATCH = Value.Trim
                End If
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), _
         System.Xml.Serialization.XmlIgnore()> _
         Public Property ROWTERMINATOR() As EOLMarkers
            Get
                ROWTERMINATOR = m_ROWTERMINATOR
            End Get
            Set(ByVal Value As EOLMarkers)
                m_ROWTERMINATOR = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Category("SqlBulkCopy Settings"), _
         System.ComponentModel.Description("Specifies whether a table level lock is acquired during the bulk insert operation.  If Off, row level locking is used."), _
         System.Xml.Serialization.XmlIgnore()> _
         Public Property TABLOCK() As MSSQLBULKOnOff
            Get
                TABLOCK = m_TABLOCK
            End Get
            Set(ByVal Value As MSSQLBULKOnOff)
                ' On appends TABLOCK as the last WITH option; Off leaves ROWTERMINATOR last.
                m_TABLOCK = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), _
         System.Xml.Serialization.XmlIgnore()> _
         Public Property USEINTERNALTRANSACTION() As MSSQLBULKOnOff
            Get
                USEINTERNALTRANSACTION = m_USEINTERNALTRANSACTION
            End Get
            Set(ByVal Value As MSSQLBULKOnOff)
                m_USEINTERNALTRANSACTION = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Property LocalDataFile() As String
            Get
                LocalDataFile = m_LocalDataFile
            End Get
            Set(ByVal Value As String)
                m_LocalDataFile = Value
                ' The first local path also becomes the bulk insert path while that is blank:
                ' setting C:\out\d.txt on a new object fills both, and later local changes leave a
                ' set BulkInsertDataFile alone.
                If m_BulkInsertDataFile.Trim = "" Then
                    m_BulkInsertDataFile = Value
                End If
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Property BulkInsertDataFile() As String
            Get
                BulkInsertDataFile = m_BulkInsertDataFile
            End Get
            Set(ByVal Value As String)
                ' Setting this directly lets the FROM clause path differ from the local file path.
                m_BulkInsertDataFile = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Property CopyBulkLoadFileTo() As String
            Get
                Return m_CopyBulkLoadFileTo
            End Get
            Set(ByVal Value As String)
                m_CopyBulkLoadFileTo = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Property FTPWizard() As String
            Get
                Return m_FTPWizardText
            End Get
            Set(ByVal Value As String)
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Property FTPObject() As SimpleFTPInfo
            Get
                ' Creates the FTP settings object on first read when absent, so this getter does
                ' not return Nothing.
                If m_SimpleFTP Is Nothing Then m_SimpleFTP = New SimpleFTPInfo
                Return m_SimpleFTP
            End Get
            Set(ByVal Value As SimpleFTPInfo)
                m_SimpleFTP = Value
                SetDocChanged(True)
            End Set
        End Property
        '
        <System.ComponentModel.Browsable(False), System.Xml.Serialization.XmlIgnore()> _
        Public Property ViewBulkInsertStatement() As String
            Get
                ' Returns the View... caption set in Initialize.
                Return m_ViewStatement
            End Get
            Set(ByVal Value As String)
                m_ViewStatement = "View..."
            End Set
        End Property
        '
    End Class
End Namespace
