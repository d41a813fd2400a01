Option Strict Off
Option Explicit On


Imports System.Runtime.Serialization
Imports Microsoft.VisualBasic
Namespace AldaZo
''' <summary>
''' Class to hold properties for MSSQLBULK CR objects
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class xmlMSSQLBULKCRObjectIcon
    Implements ISerializable

    ''' <summary>
    ''' These public fields are the whole persisted state; both the constructor and GetObjectData
    ''' refer to each one by its name as a string key, so renaming a field here also means keeping
    ''' its old key string in both methods.
    ''' </summary>
    Public m_ServerWaitTime As Integer
    Public m_ReadAmount As Long

    Public m_DNSName As String
    Public m_UserName As String
    Public m_Password As String
    Public m_HiddenPassword As String
    Public m_TableName As String
    Public m_Server As String
    Public m_Catalog As String

    ''' <summary>
    ''' Enum-typed fields use enums nested in MSSQLBULKCRObjectIcon; the constructor reads them back
    ''' as Integer and relies on implicit conversion to the enum.
    ''' </summary>
    Public m_Action As AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKActions
    Public m_SQL As String
    Public m_ConnectString As String
    Public m_OtherConnectStringParams As String

    Public m_PreDML As String
    Public m_PostDML As String
    Public m_OnPreDMLFailure As AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions
    Public m_OnPostDMLFailure As AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions
    ''' <summary>
    ''' Only objects made with the parameterless constructor keep this initializer value; the
    ''' deserialization constructor sets m_CommandTimeout itself on every path.
    ''' </summary>
    Public m_CommandTimeout As Integer = 1800   '' adds delay for long running creation of temptabs
    Public m_CreateTableSQL As String
    Public m_DropTable As Boolean

    Public m_BATCHSIZE As String
    Public m_CHECK_CONSTRAINTS As AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff
    Public m_CODEPAGE As String
    Public m_DATAFILETYPE As String
    Public m_FIELDTERMINATOR As String
    Public m_FIRSTROW As String
    Public m_FIRE_TRIGGERS As AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff
    Public m_KEEPIDENTITY As AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff
    Public m_KEEPNULLS As AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff
    Public m_MAXERRORS As String
    Public m_ROWS_PER_BATCH As String
    Public m_ROWTERMINATOR As AldaZo.MSSQLBULKCRObjectIcon.EOLMarkers
    Public m_TABLOCK As AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff
    Public m_USEINTERNALTRANSACTION As AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff
    Public m_RowsPerTransaction As Integer

    Public m_LocalDataFile As String
    Public m_BulkInsertDataFile As String
    ''' <summary>
    ''' Stored as a nested object, so SimpleFTPInfo has to be serializable itself for GetObjectData
    ''' to succeed.
    ''' </summary>
    Public m_SimpleFTP As SimpleFTPInfo
    Public m_CopyBulkLoadFileTo As String

    ''' <summary>
    ''' Scratch text used only inside the deserialization constructor to test whether a stored value
    ''' is blank before converting it; it is never written out.
    ''' </summary>
    Private m_buf As String


    ''' <summary>
    '''    Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    '''    Reconstructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        ' Each block reads one key, and any exception, whether a missing key or a failed
        ' conversion, assigns that field's default. Block order matters only for
        ' m_RowsPerTransaction at the end, which reads m_BATCHSIZE and must stay after it.
        Try
            m_ServerWaitTime = info.GetValue("m_ServerWaitTime", GetType(Integer))
        Catch ex As Exception  ''Add new version
            m_ServerWaitTime = 0
        End Try
        Try
            m_ReadAmount = info.GetValue("m_ReadAmount", GetType(Long))
        Catch ex As Exception   ''Add new version
            m_ReadAmount = 0
        End Try

        Try
            m_DNSName = info.GetValue("m_DNSName", GetType(String))
        Catch ex As Exception   ''Add new version
            m_DNSName = Nothing
        End Try
        Try
            m_UserName = info.GetValue("m_UserName", GetType(String))
        Catch ex As Exception   ''Add new version
            m_UserName = Nothing
        End Try
        Try
            m_Password = info.GetValue("m_Password", GetType(String))
        Catch ex As Exception   ''Add new version
            m_Password = Nothing
        End Try
        Try
            m_HiddenPassword = info.GetValue("m_HiddenPassword", GetType(String))
        Catch ex As Exception   ''Add new version
            m_HiddenPassword = Nothing  ''Whooops--this value was not set in CRwizard.
        End Try

        Try
            m_TableName = info.GetValue("m_TableName", GetType(String))
        Catch ex As Exception   ''Add new version
            m_TableName = Nothing
        End Try
        Try
            m_Server = info.GetValue("m_Server", GetType(String))
        Catch ex As Exception   ''Add new version
            m_Server = Nothing
        End Try
        Try
            m_Catalog = info.GetValue("m_Catalog", GetType(String))
        Catch ex As Exception   ''Add new version
            m_Catalog = Nothing
        End Try

        Try
            ' A missing action falls back to ClearThenInsert.
            m_Action = info.GetValue("m_Action", GetType(Integer))
        Catch ex As Exception ''Add new version
            m_Action = AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKActions.ClearThenInsert
        End Try

        Try
            m_SQL = info.GetValue("m_SQL", GetType(String))
        Catch ex As Exception ''Add new version
            m_SQL = Nothing
        End Try
        Try
            m_ConnectString = info.GetValue("m_ConnectString", GetType(String))
        Catch ex As Exception ''Add new version
            m_ConnectString = Nothing
        End Try
        Try
            m_OtherConnectStringParams = info.GetValue("m_OtherConnectStringParams", GetType(String))
        Catch ex As Exception ''Add new version
            ' Unlike the connection fields above, which fall back to Nothing, these missing values
            ' become empty strings.
            m_OtherConnectStringParams = ""
        End Try
        Try
            m_PreDML = info.GetValue("m_PreDML", GetType(String))
        Catch ex As Exception ''Add new version
            m_PreDML = ""
        End Try
        Try
            m_PostDML = info.GetValue("m_PostDML", GetType(String))
        Catch ex As Exception ''Add new version
            m_PostDML = ""
        End Try
        Try
            m_OnPreDMLFailure = _
                info.GetValue("m_OnPreDMLFailure", GetType(Integer))
        Catch ex As Exception ' Add new version
            m_OnPreDMLFailure = AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
        End Try
        Try
            m_OnPostDMLFailure = _
            info.GetValue("m_OnPostDMLFailure", GetType(Integer))
        Catch ex As Exception ' Add new version
            m_OnPostDMLFailure = AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKPrePostActions.AbortJob
        End Try

        Try
            ' The value is first read as text so that a blank entry can be told apart from a
            ' number. For example, a stored 600 gives "600", which is not blank, so it is reread
            ' as Integer 600. A blank entry gives 1800.
            m_buf = info.GetValue("m_CommandTimeout", GetType(String))  '' Until we save this, it'll be "" and should take on the default val
            If m_buf = "" Then
                m_CommandTimeout = 1800
            Else
                m_CommandTimeout = info.GetValue("m_CommandTimeout", GetType(Integer))
            End If
        Catch ex As Exception ' Add new version
            m_CommandTimeout = 1800
        End Try
        Try
            m_CreateTableSQL = info.GetValue("m_CreateTableSQL", GetType(String))
        Catch ex As Exception ' Add new version
            m_CreateTableSQL = ""
        End Try
        Try
            m_DropTable = info.GetValue("m_DropTable", GetType(Boolean))
        Catch ex As Exception   ' Add new version
            m_DropTable = False
        End Try

        '' New BULK parameters for MSSQL
        Try
            ' The defaults that follow fill bulk-insert options that are missing from streams
            ' saved before these fields existed; numeric options such as BATCHSIZE and MAXERRORS
            ' are kept as strings.
            m_BATCHSIZE = info.GetValue("m_BATCHSIZE", GetType(String))
        Catch ex As Exception   ' Add new version
            m_BATCHSIZE = ""
        End Try
        Try
            m_CHECK_CONSTRAINTS = info.GetValue("m_CHECK_CONSTRAINTS", GetType(Integer))
        Catch ex As Exception   ' Add new version
            m_CHECK_CONSTRAINTS = AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.Off
        End Try
        Try
            m_CODEPAGE = info.GetValue("m_CODEPAGE", GetType(String))
        Catch ex As Exception   ' Add new version
            m_CODEPAGE = "OEM"
        End Try
        Try
            m_DATAFILETYPE = info.GetValue("m_DATAFILETYPE", GetType(String))
        Catch ex As Exception   ' Add new version
            m_DATAFILETYPE = "char"
        End Try
        Try
            m_FIELDTERMINATOR = info.GetValue("m_FIELDTERMINATOR", GetType(String))
        Catch ex As Exception   ' Add new version
            ' Visual Basic string literals have no escape sequences, so this default is the two
            ' characters backslash and t, not a tab character.
            m_FIELDTERMINATOR = "\t"
        End Try
        Try
            m_FIRSTROW = info.GetValue("m_FIRSTROW", GetType(String))
        Catch ex As Exception   ' Add new version
            m_FIRSTROW = "1"
        End Try
        Try
            m_FIRE_TRIGGERS = info.GetValue("m_FIRE_TRIGGERS", GetType(Integer))
        Catch ex As Exception   ' Add new version
            m_FIRE_TRIGGERS = AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.Off
        End Try
        Try
            m_KEEPIDENTITY = info.GetValue("m_KEEPIDENTITY", GetType(Integer))
        Catch ex As Exception   ' Add new version
            m_KEEPIDENTITY = AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.Off
        End Try
        Try
            m_KEEPNULLS = info.GetValue("m_KEEPNULLS", GetType(Integer))
        Catch ex As Exception   ' Add new version
            ' KEEPNULLS is the one on/off option whose default is On; the others default to Off.
            m_KEEPNULLS = AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.On
        End Try
        Try
            m_MAXERRORS = info.GetValue("m_MAXERRORS", GetType(String))
        Catch ex As Exception   ' Add new version
            m_MAXERRORS = "10"
        End Try
        Try
            m_ROWS_PER_BATCH = info.GetValue("m_ROWS_PER_BATCH", GetType(String))
        Catch ex As Exception   ' Add new version
            m_ROWS_PER_BATCH = ""
        End Try
        Try
            m_ROWTERMINATOR = info.GetValue("m_ROWTERMINATOR", GetType(Integer))
        Catch ex As Exception   ' Add new version
            m_ROWTERMINATOR = AldaZo.MSSQLBULKCRObjectIcon.EOLMarkers.DOS
        End Try
        Try
            m_TABLOCK = info.GetValue("m_TABLOCK", GetType(Integer))
        Catch ex As Exception   ' Add new version
            m_TABLOCK = AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.Off
        End Try

        Try
            ' Read as text first; the Nothing check comes before Trim so that Trim is never called
            ' on Nothing. Blank or whitespace-only text means Off; anything else is reread as
            ' Integer and converted to the enum.
            m_buf = info.GetValue("m_USEINTERNALTRANSACTION", GetType(String))
            If m_buf Is Nothing Then m_buf = ""
            If m_buf.Trim = "" Then
                m_USEINTERNALTRANSACTION = AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.Off  ' Add new version btided off
            Else
                m_USEINTERNALTRANSACTION = info.GetValue("m_USEINTERNALTRANSACTION", GetType(Integer))
            End If
        Catch ex As Exception
            m_USEINTERNALTRANSACTION = AldaZo.MSSQLBULKCRObjectIcon.MSSQLBULKOnOff.Off  ' Add new version btided off
        End Try


        Try
            m_LocalDataFile = info.GetValue("m_LocalDataFile", GetType(String))
        Catch ex As Exception   ' Add new version
            m_LocalDataFile = ""
        End Try
        Try
            m_BulkInsertDataFile = info.GetValue("m_BulkInsertDataFile", GetType(String))
        Catch ex As Exception   ' Add new version
            m_BulkInsertDataFile = ""
        End Try
        '' SimpleFTP Class
        Try
            ' A missing entry yields a fresh SimpleFTPInfo rather than Nothing, so callers of
            ' objects restored from older streams get an instance.
            m_SimpleFTP = CType(info.GetValue("m_SimpleFTP", GetType(SimpleFTPInfo)), SimpleFTPInfo)
        Catch ex As Exception   ' Add new version
            m_SimpleFTP = New SimpleFTPInfo()
        End Try
        Try
            m_CopyBulkLoadFileTo = info.GetValue("m_CopyBulkLoadFileTo", GetType(String))
        Catch ex As Exception   ' Add new version
            m_CopyBulkLoadFileTo = ""
        End Try

        '' beforeCRApp11.5 m_RowsPerTransaction did not exist. It is to replace m_BATCHSIZE
        Try
            ' Stored as Integer, but read as text so that an empty value or 0 can be treated as
            ' unset.
            m_buf = info.GetValue("m_RowsPerTransaction", GetType(String))
            If m_buf = "" Or m_buf = "0" Then
                ' The string m_BATCHSIZE is converted to Integer implicitly. Saved 0 with
                ' m_BATCHSIZE "5000" gives 5000. Saved 0 with m_BATCHSIZE "" makes the conversion
                ' throw, which lands in the Catch below and yields 1000.
                m_RowsPerTransaction = m_BATCHSIZE  '' Will eventually drop m_BATCHSIZE and just save to the same m_RowsPerTransaction
            Else
                m_RowsPerTransaction = info.GetValue("m_RowsPerTransaction", GetType(Integer))
            End If
        Catch ex As Exception   ' Add new version
            ' Reached when the key is missing or a conversion above failed. IsNumeric guards the
            ' conversion so this branch itself cannot throw on text. A missing key with
            ' m_BATCHSIZE "250" gives 250; with the default "" it gives 1000.
            If Not IsNumeric(m_BATCHSIZE) Then
                m_RowsPerTransaction = 1000         '' Default to one thousand
            Else
                m_RowsPerTransaction = m_BATCHSIZE
            End If
        End Try

    End Sub '' New

    ''' <summary>
    '''   Serialization procedure
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        ' Each key written here must match a key read in the constructor, or that field comes back
        ' as its default on the next load. m_buf is deliberately absent.
        info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
        info.AddValue("m_ReadAmount", m_ReadAmount)

        info.AddValue("m_DNSName", m_DNSName)
        info.AddValue("m_UserName", m_UserName)
        info.AddValue("m_Password", m_Password)
        info.AddValue("m_HiddenPassword", m_HiddenPassword)
        info.AddValue("m_TableName", m_TableName)
        info.AddValue("m_Server", m_Server)
        info.AddValue("m_Catalog", m_Catalog)

        info.AddValue("m_Action", m_Action)
        info.AddValue("m_SQL", m_SQL)
        info.AddValue("m_ConnectString", m_ConnectString)
        info.AddValue("m_OtherConnectStringParams", m_OtherConnectStringParams)

        info.AddValue("m_PreDML", m_PreDML)
        info.AddValue("m_PostDML", m_PostDML)
        info.AddValue("m_OnPreDMLFailure", m_OnPreDMLFailure)
        info.AddValue("m_OnPostDMLFailure", m_OnPostDMLFailure)
        ' Written as Integer; on reading, its text form is non-blank, so the constructor takes the
        ' stored number instead of 1800.
        info.AddValue("m_CommandTimeout", m_CommandTimeout)
        info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
        info.AddValue("m_DropTable", m_DropTable)

        ' m_BATCHSIZE is still written next to m_RowsPerTransaction, because reading a 0 row count
        ' falls back to it.
        info.AddValue("m_BATCHSIZE", m_BATCHSIZE)
        info.AddValue("m_CHECK_CONSTRAINTS", m_CHECK_CONSTRAINTS)
        info.AddValue("m_CODEPAGE", m_CODEPAGE)
        info.AddValue("m_DATAFILETYPE", m_DATAFILETYPE)
        info.AddValue("m_FIELDTERMINATOR", m_FIELDTERMINATOR)
        info.AddValue("m_FIRSTROW", m_FIRSTROW)
        info.AddValue("m_FIRE_TRIGGERS", m_FIRE_TRIGGERS)
        info.AddValue("m_KEEPIDENTITY", m_KEEPIDENTITY)
        info.AddValue("m_KEEPNULLS", m_KEEPNULLS)
        info.AddValue("m_MAXERRORS", m_MAXERRORS)
        info.AddValue("m_ROWS_PER_BATCH", m_ROWS_PER_BATCH)
        info.AddValue("m_ROWTERMINATOR", m_ROWTERMINATOR)
        info.AddValue("m_TABLOCK", m_TABLOCK)
        ' Written as the enum value; the constructor checks its text form for blanks before
        ' reading it back as Integer.
        info.AddValue("m_USEINTERNALTRANSACTION", m_USEINTERNALTRANSACTION)

        info.AddValue("m_LocalDataFile", m_LocalDataFile)
        info.AddValue("m_BulkInsertDataFile", m_BulkInsertDataFile)
        info.AddValue("m_SimpleFTP", m_SimpleFTP)
        info.AddValue("m_CopyBulkLoadFileTo", m_CopyBulkLoadFileTo)
        ' A value of 0 saved here is not restored as 0; the constructor treats it as unset and
        ' derives the count from m_BATCHSIZE, or uses 1000.
        info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction)

    End Sub '' GetObjectData
End Class
End Namespace
