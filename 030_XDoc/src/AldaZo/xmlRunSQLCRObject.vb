' Holds the settings for one SQL step: a timeout, when and in what order it runs, the database
' type, connection details and a collection of SQL statements. The class handles its own
' serialization. GetObjectData writes each field under a key equal to the field's name, and the
' special constructor reads those keys back. Each read has its own Try, so data that lacks a key
' or holds an unreadable value still loads, with only that field set to a default.
Imports System.Xml.Serialization
Imports XDoc.CRRunObject
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports XDoc.CRUserAppConfig
Imports XDoc.CRAudit
Imports XDoc.CRBase
Imports XDoc.CREdit

Namespace AldaZo


    ''' <summary>
    ''' With both Serializable and ISerializable, the formatter calls GetObjectData to write and the
    ''' (SerializationInfo, StreamingContext) constructor to read, instead of copying fields itself.
    ''' </summary>
    <Serializable()> _
    Public Class xmlRunSQLCRObject
        Implements ISerializable

        Public m_Timeout As Integer
        Public m_Runtime As XDoc.AldaZo.RunSQLCRObjectIcon.RunSQLRuntimes
        Public m_ExecutionOrder As Integer
        Public m_DBType As XDoc.AldaZo.RunSQLCRObjectIcon.RunSQLDBTypes
        Public m_DSNName As String
        Public m_UserName As String
        Public m_Password As String
        Public m_HiddenPassword As String
        Public m_Server As String
        Public m_Catalog As String
        Public m_ConnectString As String
        Public m_OtherConnectStringParams As String
        Public m_SQL As XDoc.SQLStatementCollection

        ''' <summary>
        ''' Leaves every field at its type default, so m_SQL stays Nothing until a caller assigns a
        ''' collection.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The default in each Catch is the value a field gets when its key is missing or cannot be
        ''' read.
        ''' </summary>
        Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            Try
                m_Timeout = info.GetValue("m_Timeout", GetType(System.Int32))
            Catch ex As Exception
                m_Timeout = 0
            End Try


            Try
                ' The enum is requested as Integer and converted back to the enum on assignment;
                ' if the read fails, the field falls back to BeforeJob.
                m_Runtime = info.GetValue("m_Runtime", GetType(Integer))
            Catch ex As Exception
                m_Runtime = AldaZo.RunSQLCRObjectIcon.RunSQLRuntimes.BeforeJob
            End Try

            Try
                m_ExecutionOrder = info.GetValue("m_ExecutionOrder", GetType(Integer))
            Catch ex As Exception
                m_ExecutionOrder = 0
            End Try

            Try
                ' Follows the same pattern as m_Runtime, with Odbc as the fallback database type.
                m_DBType = info.GetValue("m_DBType", GetType(Integer))
            Catch ex As Exception
                m_DBType = AldaZo.RunSQLCRObjectIcon.RunSQLDBTypes.Odbc
            End Try

            Try
                m_DSNName = info.GetValue("m_DSNName", GetType(String))
            Catch ex As Exception
                m_DSNName = Nothing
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
                ' Unlike the other strings, a failed read here gives an empty string rather than
                ' Nothing.
                m_OtherConnectStringParams = ""
            End Try

            Try
                ' The collection created here is replaced when GetValue succeeds. If GetValue
                ' throws, the Catch builds a new empty collection, so a failed read leaves an
                ' empty statement list.
                m_SQL = New XDoc.SQLStatementCollection()
                m_SQL = info.GetValue("m_SQL", GetType(XDoc.SQLStatementCollection))

            Catch ex As Exception
                m_SQL = New XDoc.SQLStatementCollection()
            End Try


        End Sub

        ''' <summary>
        ''' Each key written here must match a key read in the constructor. A new field needs both
        ''' an AddValue here and a guarded GetValue there to round-trip.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

            info.AddValue("m_Timeout", m_Timeout)
            info.AddValue("m_Runtime", m_Runtime)
            info.AddValue("m_ExecutionOrder", m_ExecutionOrder)
            info.AddValue("m_DBType", m_DBType)
            info.AddValue("m_DSNName", m_DSNName)
            info.AddValue("m_UserName", m_UserName)
            info.AddValue("m_Password", m_Password)
            info.AddValue("m_HiddenPassword", m_HiddenPassword)
            info.AddValue("m_Server", m_Server)
            info.AddValue("m_Catalog", m_Catalog)
            info.AddValue("m_ConnectString", m_ConnectString)
            info.AddValue("m_OtherConnectStringParams", m_OtherConnectStringParams)
            info.AddValue("m_SQL", m_SQL)
        End Sub

    End Class


End Namespace
