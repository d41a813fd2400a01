' Holds the settings of a DB2 bulk-load configuration as public fields and saves and restores them
' through .NET custom serialization. These include connection details, the table name, SQL to run
' before and after loading, delimiters, date formats, file paths and row counters. GetObjectData
' writes each field under a key spelled exactly like the field name. The special constructor reads
' each key back inside its own Try block, so a key that is absent or unreadable leaves that one
' field at a fallback value instead of aborting the whole load. Enum settings take their types
' from DB2BulkCRObjectIcon and travel as Integer, so both methods must agree on key names and
' stored types for a value to round-trip.
Imports System
Imports System.Data
Imports System.IO
Imports System.Windows.Forms
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Namespace AldaZo


''' <summary>
''' Implementing ISerializable on a Serializable class makes the formatter call GetObjectData to
''' save and the (info, context) constructor to load, instead of copying fields automatically. Any
''' field added to the class is therefore lost on save and load unless it is written in
''' GetObjectData and read back in the constructor under the same key.
''' </summary>
<Serializable()> Public Class xmlDB2BulkCRObjectIcon : Implements ISerializable

        ''' <summary>
        ''' Like m_CommandTimeout, this defaults to 0. Nothing in the class range-checks it, so any
        ''' Integer, negatives included, is stored and serialized exactly as set.
        ''' </summary>
        Public m_ServerWaitTime As Integer = 0

        Public m_UserName As String = ""
        Public m_Password As String = ""
        ''' <summary>
        ''' Persisted under its own key, separately from m_Password. Nothing in this class derives
        ''' either value from the other.
        ''' </summary>
        Public m_HiddenPassword As String = ""
        Public m_TableName As String = ""

        Public m_DNSName As String = ""
        Public m_Catalog As String = ""
        Public m_Server As String = ""
        ''' <summary>
        ''' New objects start with ClearThenInsert. The deserializing constructor instead falls back
        ''' to InsertOnly when the stored m_Action value cannot be read, so a freshly created object
        ''' and one loaded from incomplete data can hold different actions.
        ''' </summary>
        Public m_Action As DB2BulkCRObjectIcon.DB2BulkActions = DB2BulkCRObjectIcon.DB2BulkActions.ClearThenInsert

        ''' <summary>
        ''' Stored independently of m_OtherConnectStringParams and the server, catalog and user
        ''' fields. Nothing here combines them into one string.
        ''' </summary>
        Public m_ConnectString As String = ""

        Public m_OtherConnectStringParams As String = ""

        Public m_PreDML As String = ""               'DDL/SQL statements to issue prior to loading data (must already be set above the loading section)

        Public m_PostDML As String = ""              'DDL/SQL statements to issue after    loading data (must already be set above the loading section)

        ''' <summary>
        ''' AbortJob is both the initializer value and the constructor's fallback for this field and
        ''' m_OnPostDMLFailure, so unreadable saved data never changes the failure behaviour.
        ''' </summary>
        Public m_OnPreDMLFailure As DB2BulkCRObjectIcon.DB2BulkPrePostActions = DB2BulkCRObjectIcon.DB2BulkPrePostActions.AbortJob  'action to take if a failure occurs during processing of the pre-load DDL/SQL

        Public m_OnPostDMLFailure As DB2BulkCRObjectIcon.DB2BulkPrePostActions = DB2BulkCRObjectIcon.DB2BulkPrePostActions.AbortJob  'action to take if a failure occurs during processing of the post-load DDL/SQL


        Public m_DateTimeFormat As String = ""                'the input date format, if any present in the data file

        Public m_CommandTimeout As Integer = 0

        Public m_PreTransactionSQL As String = ""
        Public m_PostTransactionSQL As String = ""
        Public m_CreateTableSQL As String = ""
        Public m_DropTable As Boolean = False           'User option - drop tables before re-create
        Public m_WorkingDirectory As String = ""        'folder where data file and generated control file are put

        Public m_LoadFile As String = ""
        Public m_ControlFile As String = ""
        Public m_OutputLogFile As String = ""

        Public m_Command As String = ""
        Public m_CommandLineArgs As String = ""

        Public m_VBNetDateFormat As String = ""

        Public m_AutoTerminateOnError As DB2BulkCRObjectIcon.DB2BulkAutoTerminateOnError = DB2BulkCRObjectIcon.DB2BulkAutoTerminateOnError.On

        ''' <summary>
        ''' For the four enum settings starting at m_AutoTerminateOnError, the default set here (On,
        ''' Comma, DoubleQuote, Period) is the same value the constructor uses when its read fails.
        ''' </summary>
        Public m_ColumnDelimiter As DB2BulkCRObjectIcon.DB2BulkColumnDelimiters = DB2BulkCRObjectIcon.DB2BulkColumnDelimiters.Comma

        Public m_FieldDelimiter As DB2BulkCRObjectIcon.DB2BulkStringFieldDelimiters = DB2BulkCRObjectIcon.DB2BulkStringFieldDelimiters.DoubleQuote

        Public m_DecimalCharacter As DB2BulkCRObjectIcon.DB2BulkDecimalCharacters = DB2BulkCRObjectIcon.DB2BulkDecimalCharacters.Period

        ''' <summary>
        ''' The counters are saved and restored with the settings, so whatever counts an object held
        ''' when it was saved come back on load. Nothing in this class resets them.
        ''' </summary>
        Public m_RowCount As Integer = 0

        Public m_WarningCount As Integer = 0

        Public m_DB2DateFormat As String = ""

        Public m_DB2TimeFormat As String = ""

        Public m_DB2TimeStampFormat As String = ""


        Public m_DB2DumpFile As String = ""

        Private m_buf As String

        ''' <summary>
        ''' A fresh object carries only the field-initializer values shown above.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The formatter calls this constructor when it loads a saved object. Visual Basic runs the
        ''' field initializers before this body, so each field already holds its default when the
        ''' reads begin. The Catch assignments mostly restate those defaults; m_Action is the one
        ''' that differs.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New()

            ' Each field has its own Try because GetValue throws SerializationException when a key
            ' is missing, for example in data saved before that field existed. With a single
            ' block, the first missing key would stop every later field from being read.
            Try
                Me.m_ServerWaitTime = Ctype(info.GetValue("m_ServerWaitTime", GetType(Integer)), Integer)
            Catch ex As Exception
                Me.m_ServerWaitTime = 0
            End Try

            Try
                ' If the saved string was Nothing, GetValue returns Nothing without throwing. A
                ' string field can therefore come back as Nothing rather than "", even though
                ' every Catch fallback is an empty string.
                Me.m_UserName = Ctype(info.GetValue("m_UserName", GetType(String)), String)
            Catch ex As Exception
                Me.m_UserName = ""
            End Try

            Try
                Me.m_Password = Ctype(info.GetValue("m_Password", GetType(String)), String)
            Catch ex As Exception
                Me.m_Password = ""
            End Try

            Try
                Me.m_HiddenPassword = Ctype(info.GetValue("m_HiddenPassword", GetType(String)), String)
            Catch ex As Exception
                Me.m_HiddenPassword = ""
            End Try

            Try
                Me.m_TableName = Ctype(info.GetValue("m_TableName", GetType(String)), String)
            Catch ex As Exception
                Me.m_TableName = ""
            End Try

            Try
                Me.m_DNSName = Ctype(info.GetValue("m_DNSName", GetType(String)), String)
            Catch ex As Exception
                Me.m_DNSName = ""
            End Try

            Try
                Me.m_Catalog = Ctype(info.GetValue("m_Catalog", GetType(String)), String)
            Catch ex As Exception
                Me.m_Catalog = ""
            End Try

            Try
                Me.m_Server = Ctype(info.GetValue("m_Server", GetType(String)), String)
            Catch ex As Exception
                Me.m_Server = ""
            End Try

            Try
                ' CType turns the stored Integer into the enum without checking that it names a
                ' defined member. A saved 99 would load as m_Action = 99 even if no member has
                ' that value, and only an exception reaches the InsertOnly fallback.
                Me.m_Action = Ctype(info.GetValue("m_Action", GetType(Integer)), DB2BulkCRObjectIcon.DB2BulkActions)
            Catch ex As Exception
                Me.m_Action = DB2BulkCRObjectIcon.DB2BulkActions.InsertOnly
            End Try

            Try
                Me.m_ConnectString = Ctype(info.GetValue("m_ConnectString", GetType(String)), String)
            Catch ex As Exception
                Me.m_ConnectString = ""
            End Try

            Try
                Me.m_OtherConnectStringParams = Ctype(info.GetValue("m_OtherConnectStringParams", GetType(String)), String)
            Catch ex As Exception
                Me.m_OtherConnectStringParams = ""
            End Try

            Try
                Me.m_PreDML = Ctype(info.GetValue("m_PreDML", GetType(String)), String)
            Catch ex As Exception
                Me.m_PreDML = ""
            End Try

            Try
                Me.m_PostDML = Ctype(info.GetValue("m_PostDML", GetType(String)), String)
            Catch ex As Exception
                Me.m_PostDML = ""
            End Try

            Try
                Me.m_OnPreDMLFailure = Ctype(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), DB2BulkCRObjectIcon.DB2BulkPrePostActions)
            Catch ex As Exception
                Me.m_OnPreDMLFailure = DB2BulkCRObjectIcon.DB2BulkPrePostActions.AbortJob
            End Try

            Try
                Me.m_OnPostDMLFailure = Ctype(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), DB2BulkCRObjectIcon.DB2BulkPrePostActions)
            Catch ex As Exception
                Me.m_OnPostDMLFailure = DB2BulkCRObjectIcon.DB2BulkPrePostActions.AbortJob
            End Try

            Try
                Me.m_DateTimeFormat = Ctype(info.GetValue("m_DateTimeFormat", GetType(String)), String)
            Catch ex As Exception
                Me.m_DateTimeFormat = ""
            End Try

            Try
                Me.m_CommandTimeout = Ctype(info.GetValue("m_CommandTimeout", GetType(Integer)), Integer)
            Catch ex As Exception
                Me.m_CommandTimeout = 0
            End Try

            Try
                Me.m_PreTransactionSQL = Ctype(info.GetValue("m_PreTransactionSQL", GetType(String)), String)
            Catch ex As Exception
                Me.m_PreTransactionSQL = ""
            End Try

            Try
                Me.m_PostTransactionSQL = Ctype(info.GetValue("m_PostTransactionSQL", GetType(String)), String)
            Catch ex As Exception
                Me.m_PostTransactionSQL = ""
            End Try

            Try
                Me.m_CreateTableSQL = Ctype(info.GetValue("m_CreateTableSQL", GetType(String)), String)
            Catch ex As Exception
                Me.m_CreateTableSQL = ""
            End Try

            Try
                ' GetValue converts the stored value to the requested type through the formatter's
                ' converter when it can. When the conversion fails, the exception lands in the
                ' Catch and m_DropTable becomes False.
                Me.m_DropTable = Ctype(info.GetValue("m_DropTable", GetType(Boolean)), Boolean)
            Catch ex As Exception
                Me.m_DropTable = False
            End Try

            Try
                Me.m_WorkingDirectory = Ctype(info.GetValue("m_WorkingDirectory", GetType(String)), String)
            Catch ex As Exception
                Me.m_WorkingDirectory = ""
            End Try

            Try
                Me.m_LoadFile = Ctype(info.GetValue("m_LoadFile", GetType(String)), String)
            Catch ex As Exception
                Me.m_LoadFile = ""
            End Try

            Try
                Me.m_ControlFile = Ctype(info.GetValue("m_ControlFile", GetType(String)), String)
            Catch ex As Exception
                Me.m_ControlFile = ""
            End Try

            Try
                Me.m_OutputLogFile = Ctype(info.GetValue("m_OutputLogFile", GetType(String)), String)
            Catch ex As Exception
                Me.m_OutputLogFile = ""
            End Try

            Try
                Me.m_Command = Ctype(info.GetValue("m_Command", GetType(String)), String)
            Catch ex As Exception
                Me.m_Command = ""
            End Try

            Try
                Me.m_CommandLineArgs = Ctype(info.GetValue("m_CommandLineArgs", GetType(String)), String)
            Catch ex As Exception
                Me.m_CommandLineArgs = ""
            End Try

            Try
                Me.m_VBNetDateFormat = Ctype(info.GetValue("m_VBNetDateFormat", GetType(String)), String)
            Catch ex As Exception
                Me.m_VBNetDateFormat = ""
            End Try

            Try
                Me.m_AutoTerminateOnError = Ctype(info.GetValue("m_AutoTerminateOnError", GetType(Integer)), DB2BulkCRObjectIcon.DB2BulkAutoTerminateOnError)
            Catch ex As Exception
                Me.m_AutoTerminateOnError = DB2BulkCRObjectIcon.DB2BulkAutoTerminateOnError.On
            End Try

            Try
                Me.m_ColumnDelimiter = Ctype(info.GetValue("m_ColumnDelimiter", GetType(Integer)), DB2BulkCRObjectIcon.DB2BulkColumnDelimiters)
            Catch ex As Exception
                Me.m_ColumnDelimiter = DB2BulkCRObjectIcon.DB2BulkColumnDelimiters.Comma
            End Try

            Try
                Me.m_FieldDelimiter = Ctype(info.GetValue("m_FieldDelimiter", GetType(Integer)), DB2BulkCRObjectIcon.DB2BulkStringFieldDelimiters)
            Catch ex As Exception
                Me.m_FieldDelimiter = DB2BulkCRObjectIcon.DB2BulkStringFieldDelimiters.DoubleQuote
            End Try

            Try
                Me.m_DecimalCharacter = Ctype(info.GetValue("m_DecimalCharacter", GetType(Integer)), DB2BulkCRObjectIcon.DB2BulkDecimalCharacters)
            Catch ex As Exception
                Me.m_DecimalCharacter = DB2BulkCRObjectIcon.DB2BulkDecimalCharacters.Period
            End Try

            Try
                ' Counters read here come back exactly as saved. A missing key resets only the
                ' affected counter to 0.
                Me.m_RowCount = Ctype(info.GetValue("m_RowCount", GetType(Integer)), Integer)
            Catch ex As Exception
                Me.m_RowCount = 0
            End Try

            Try
                Me.m_WarningCount = Ctype(info.GetValue("m_WarningCount", GetType(Integer)), Integer)
            Catch ex As Exception
                Me.m_WarningCount = 0
            End Try

            Try
                Me.m_DB2DateFormat = Ctype(info.GetValue("m_DB2DateFormat", GetType(String)), String)
            Catch ex As Exception
                Me.m_DB2DateFormat = ""
            End Try

            Try
                Me.m_DB2TimeFormat = Ctype(info.GetValue("m_DB2TimeFormat", GetType(String)), String)
            Catch ex As Exception
                Me.m_DB2TimeFormat = ""
            End Try

            Try
                Me.m_DB2TimeStampFormat = Ctype(info.GetValue("m_DB2TimeStampFormat", GetType(String)), String)
            Catch ex As Exception
                Me.m_DB2TimeStampFormat = ""
            End Try

            Try
                ' This is the last field read. A new setting needs a block like this one plus a
                ' matching AddValue call in GetObjectData, using the same key and type, or it will
                ' always load as its default.
                Me.m_DB2DumpFile = Ctype(info.GetValue("m_DB2DumpFile", GetType(String)), String)
            Catch ex As Exception
                Me.m_DB2DumpFile = ""
            End Try
        End Sub

        ''' <summary>
        ''' Every field is written under a key identical to its name. The constructor looks values
        ''' up by name, so the order of these calls does not matter, but spelling does: a misspelled
        ''' key on either side makes that value fall back to its default on load, with no error.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            ' For Integer, String and Boolean fields, these CType calls leave the value unchanged.
            ' They only make sure the AddValue overload matches the type the constructor asks
            ' GetValue for.
            info.AddValue("m_ServerWaitTime", CType(Me.m_ServerWaitTime, Integer))

            info.AddValue("m_UserName", CType(Me.m_UserName, String))
            info.AddValue("m_Password", CType(Me.m_Password, String))
            info.AddValue("m_HiddenPassword", CType(Me.m_HiddenPassword, String))
            info.AddValue("m_TableName", CType(Me.m_TableName, String))

            info.AddValue("m_DNSName", CType(Me.m_DNSName, String))

            info.AddValue("m_Catalog", CType(Me.m_Catalog, String))
            info.AddValue("m_Server", CType(Me.m_Server, String))
            ' Enums are stored as their Integer value, not as the enum type. The constructor reads
            ' them back as Integer, and if that read fails the field takes its
            ' Catch default. Changing an enum's member numbers changes what saved data maps to.
            info.AddValue("m_Action", CType(Me.m_Action, Integer))

            info.AddValue("m_ConnectString", CType(Me.m_ConnectString, String))

            info.AddValue("m_OtherConnectStringParams", CType(Me.m_OtherConnectStringParams, String))

            info.AddValue("m_PreDML", CType(Me.m_PreDML, String))
            info.AddValue("m_PostDML", CType(Me.m_PostDML, String))
            info.AddValue("m_OnPreDMLFailure", CType(Me.m_OnPreDMLFailure, Integer))
            info.AddValue("m_OnPostDMLFailure", CType(Me.m_OnPostDMLFailure, Integer))
            info.AddValue("m_DateTimeFormat", CType(Me.m_DateTimeFormat, String))
            info.AddValue("m_CommandTimeout", CType(Me.m_CommandTimeout, Integer))

            info.AddValue("m_PreTransactionSQL", CType(Me.m_PreTransactionSQL, String))
            info.AddValue("m_PostTransactionSQL", CType(Me.m_PostTransactionSQL, String))
            info.AddValue("m_CreateTableSQL", CType(Me.m_CreateTableSQL, String))
            ' Saved as Boolean to match the GetType(Boolean) read in the constructor. Saving it as
            ' another type would rely on the converter during load.
            info.AddValue("m_DropTable", CType(Me.m_DropTable, Boolean))
            info.AddValue("m_WorkingDirectory", CType(Me.m_WorkingDirectory, String))
            info.AddValue("m_LoadFile", CType(Me.m_LoadFile, String))
            info.AddValue("m_ControlFile", CType(Me.m_ControlFile, String))
            info.AddValue("m_OutputLogFile", CType(Me.m_OutputLogFile, String))

            info.AddValue("m_Command", CType(Me.m_Command, String))
            info.AddValue("m_CommandLineArgs", CType(Me.m_CommandLineArgs, String))
            info.AddValue("m_VBNetDateFormat", CType(Me.m_VBNetDateFormat, String))

            info.AddValue("m_AutoTerminateOnError", CType(Me.m_AutoTerminateOnError, Integer))
            info.AddValue("m_ColumnDelimiter", CType(Me.m_ColumnDelimiter, Integer))
            info.AddValue("m_FieldDelimiter", CType(Me.m_FieldDelimiter, Integer))
            info.AddValue("m_DecimalCharacter", CType(Me.m_DecimalCharacter, Integer))
            ' The row and warning counters are written with the settings, so a save made after a
            ' run keeps that run's counts.
            info.AddValue("m_RowCount", CType(Me.m_RowCount, Integer))
            info.AddValue("m_WarningCount", CType(Me.m_WarningCount, Integer))

            info.AddValue("m_DB2DateFormat", CType(Me.m_DB2DateFormat, String))
            info.AddValue("m_DB2TimeFormat", CType(Me.m_DB2TimeFormat, String))
            info.AddValue("m_DB2TimeStampFormat", CType(Me.m_DB2TimeStampFormat, String))

            ' This is the last key written; it must stay in step with the final read block in the
            ' constructor.
            info.AddValue("m_DB2DumpFile", CType(Me.m_DB2DumpFile, String))
        End Sub

    End Class

End Namespace
