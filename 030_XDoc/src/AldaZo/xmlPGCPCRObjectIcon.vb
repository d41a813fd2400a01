' Holds connection, SQL, table, load-file, FTP, bulk-action and null-text settings, and moves them
' through .NET's ISerializable mechanism by hand. GetObjectData writes every public field under a
' key spelled exactly like the field name. The deserialization constructor reads those keys back
' one at a time. Each read has its own Try, so a missing or unconvertible key resets only that
' field to a default and the object still loads. This lets data saved with fewer keys be read. Key
' names on the write side and the read side must stay identical.
Imports System.Runtime.Serialization
Imports CRLib.PostBackAction
Imports XDoc.ToolAdmin

Namespace AldaZo

    ''' <summary>
    ''' Serialization is custom, so adding a field means updating this list, the reading constructor
    ''' and GetObjectData together.
    ''' </summary>
    <Serializable()>
    Public Class xmlPGCPCRObjectIcon
        Implements ISerializable

        Public m_ServerWaitTime As Integer
        Public m_DNSName As String
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String
        Public m_TableName As String
        Public m_Server As String
        Public m_Catalog As String
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String
        Public m_SQL As String
        Public m_PreDML As String
        Public m_PostDML As String
        ''' <summary>
        ''' Enum fields are written as enum values but read back as Integer, relying on implicit
        ''' conversion when the Integer is assigned to the enum field.
        ''' </summary>
        Public m_OnPreDMLFailure As PGCPCRObjectIcon.PGCPPrePostActions
        Public m_OnPostDMLFailure As PGCPCRObjectIcon.PGCPPrePostActions
        Public m_DateTimeFormat As String
        Public m_CommandTimeout As Integer
        Public m_CreateTableSQL As String
        Public m_DropTable As Boolean
        Public m_RunningAs As PGCPCRObjectIcon.PGCPRunningAs
        Public m_LoadFile As String
        Public m_FTPEnabled As Boolean
        Public m_FTPConn As FTPConnection
        Public m_FTPFileToPath As String
        Public m_BulkAction As PGCPCRObjectIcon.PGCPBulkActions
        Public m_NULLAs As String
        ''' <summary>
        ''' Scratch value used only while reading the command timeout; GetObjectData never writes
        ''' it.
        ''' </summary>
        Private m_buf As String

        ''' <summary>
        ''' A new instance starts with a command timeout of 1800; every other field keeps its
        ''' language default (Nothing, 0 or False).
        ''' </summary>
        Public Sub New()

            m_CommandTimeout = 1800

        End Sub

        ''' <summary>
        ''' Called by the formatter to rebuild an object from its SerializationInfo. Defaults after
        ''' a failed read differ by field: connection and SQL text become Nothing, most other
        ''' strings become an empty string, both failure actions become AbortJob, the running mode
        ''' becomes PostgreSQL and the bulk action becomes InsertOnly.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            ' Set before any Try block, so the timeout already has its default before its own read
            ' is attempted.
            m_CommandTimeout = 1800

            ' GetValue throws when the key is absent or the stored value cannot be converted to
            ' the requested type; each Catch turns either case into the field's default.
            Try
                m_ServerWaitTime = info.GetValue("m_ServerWaitTime", GetType(Integer))
            Catch ex As Exception
                m_ServerWaitTime = 0
            End Try

            Try
                m_DNSName = info.GetValue("m_DNSName", GetType(String))
            Catch ex As Exception
                m_DNSName = Nothing
            End Try

            Try
                m_UserName = info.GetValue("m_UserName", GetType(String))
            Catch ex As Exception
                m_UserName = Nothing
            End Try

            Try
                m_Password = info.GetValue("m_Password", GetType(String))
            Catch ex As Exception
                m_Password = Nothing
            End Try

            Try
                m_HiddenPassword = info.GetValue("m_HiddenPassword", GetType(String))
            Catch ex As Exception
                m_HiddenPassword = Nothing
            End Try

            Try
                m_TableName = info.GetValue("m_TableName", GetType(String))
            Catch ex As Exception
                m_TableName = Nothing
            End Try

            Try
                m_Server = info.GetValue("m_Server", GetType(String))
            Catch ex As Exception
                m_Server = Nothing
            End Try

            Try
                m_Catalog = info.GetValue("m_Catalog", GetType(String))
            Catch ex As Exception
                m_Catalog = Nothing
            End Try

            Try
                m_ConnectString = info.GetValue("m_ConnectString", GetType(String))
            Catch ex As Exception
                m_ConnectString = Nothing
            End Try

            Try
                m_OtherConnectStringParams = info.GetValue("m_OtherConnectStringParams", GetType(String))
            Catch ex As Exception
                m_OtherConnectStringParams = ""
            End Try

            Try
                m_SQL = info.GetValue("m_SQL", GetType(String))
            Catch ex As Exception
                m_SQL = Nothing
            End Try

            Try
                m_PreDML = info.GetValue("m_PreDML", GetType(String))
            Catch ex As Exception
                m_PreDML = ""
            End Try

            Try
                m_PostDML = info.GetValue("m_PostDML", GetType(String))
            Catch ex As Exception
                m_PostDML = ""
            End Try

            ' Read as Integer rather than as the enum type; if the key is missing the action falls
            ' back to AbortJob.
            Try
                m_OnPreDMLFailure = info.GetValue("m_OnPreDMLFailure", GetType(Integer))
            Catch ex As Exception
                m_OnPreDMLFailure = PGCPCRObjectIcon.PGCPPrePostActions.AbortJob
            End Try

            Try
                m_OnPostDMLFailure = info.GetValue("m_OnPostDMLFailure", GetType(Integer))
            Catch ex As Exception
                m_OnPostDMLFailure = PGCPCRObjectIcon.PGCPPrePostActions.AbortJob
            End Try

            Try
                m_DateTimeFormat = info.GetValue("m_DateTimeFormat", GetType(String))
            Catch ex As Exception
                m_DateTimeFormat = ""
            End Try

            ' The timeout key is read twice, first as a String to test for an empty value, then as
            ' an Integer. A stored 600 first reads as "600", which is not empty, so the second
            ' read sets 600. An empty string gives 1800. A missing key throws on the first read
            ' and also gives 1800.
            Try
                m_buf = info.GetValue("m_CommandTimeout", GetType(String))
                If m_buf = "" Then
                    m_CommandTimeout = 1800
                Else
                    m_CommandTimeout = info.GetValue("m_CommandTimeout", GetType(Integer))
                End If

            Catch ex As Exception
                m_CommandTimeout = 1800
            End Try

            Try
                m_CreateTableSQL = info.GetValue("m_CreateTableSQL", GetType(String))
            Catch ex As Exception
                m_CreateTableSQL = ""
            End Try

            Try
                m_DropTable = info.GetValue("m_DropTable", GetType(Boolean))
            Catch ex As Exception
                m_DropTable = False
            End Try

            ' A missing or unreadable running mode falls back to PostgreSQL.
            Try
                m_RunningAs = info.GetValue("m_RunningAs", GetType(Integer))
            Catch ex As Exception
                m_RunningAs = PGCPCRObjectIcon.PGCPRunningAs.PostgreSQL
            End Try

            Try
                m_LoadFile = info.GetValue("m_LoadFile", GetType(String))
            Catch ex As Exception
                m_LoadFile = ""
            End Try

            Try
                m_FTPEnabled = info.GetValue("m_FTPEnabled", GetType(Boolean))
            Catch ex As Exception
                m_FTPEnabled = False
            End Try

            ' A fresh FTPConnection is created before the read and again in the Catch, so a
            ' missing or unreadable key never leaves m_FTPConn as Nothing; a successful read
            ' replaces the fresh instance with the stored object.
            Try
                m_FTPConn = New FTPConnection
                m_FTPConn = info.GetValue("m_FTPConn", GetType(FTPConnection))
            Catch ex As Exception
                m_FTPConn = New FTPConnection
            End Try

            Try
                m_FTPFileToPath = info.GetValue("m_FTPFileToPath", GetType(String))
            Catch ex As Exception
                m_FTPFileToPath = ""
            End Try
            Try
                m_BulkAction = info.GetValue("m_BulkAction", GetType(Integer))
            Catch ex As Exception
                m_BulkAction = PGCPCRObjectIcon.PGCPBulkActions.InsertOnly
            End Try

            Try
                m_NULLAs = info.GetValue("m_NULLAs", GetType(String))
            Catch ex As Exception
                m_NULLAs = ""
            End Try

        End Sub

        ''' <summary>
        ''' Writes every public field under its own name; m_buf is omitted because it only matters
        ''' while reading. m_FTPConn is added as an object, so FTPConnection must itself be
        ''' serializable for the formatter to succeed.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

            info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
            info.AddValue("m_DNSName", m_DNSName)
            info.AddValue("m_UserName", m_UserName)
            info.AddValue("m_Password", m_Password)
            info.AddValue("m_HiddenPassword", m_HiddenPassword)
            info.AddValue("m_TableName", m_TableName)
            info.AddValue("m_Server", m_Server)
            info.AddValue("m_Catalog", m_Catalog)
            info.AddValue("m_ConnectString", m_ConnectString)
            info.AddValue("m_OtherConnectStringParams", m_OtherConnectStringParams)
            info.AddValue("m_SQL", m_SQL)
            info.AddValue("m_PreDML", m_PreDML)
            info.AddValue("m_PostDML", m_PostDML)
            info.AddValue("m_OnPreDMLFailure", m_OnPreDMLFailure)
            info.AddValue("m_OnPostDMLFailure", m_OnPostDMLFailure)
            info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
            ' Stored as an Integer, so the constructor's first String read of this key gets the
            ' number's digits rather than an empty string.
            info.AddValue("m_CommandTimeout", m_CommandTimeout)
            info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
            info.AddValue("m_DropTable", m_DropTable)
            info.AddValue("m_RunningAs", m_RunningAs)
            info.AddValue("m_LoadFile", m_LoadFile)
            info.AddValue("m_FTPEnabled", m_FTPEnabled)
            info.AddValue("m_FTPConn", m_FTPConn)
            info.AddValue("m_FTPFileToPath", m_FTPFileToPath)
            info.AddValue("m_BulkAction", m_BulkAction)
            info.AddValue("m_NULLAs", m_NULLAs)
        End Sub

    End Class

End Namespace
