' Holds one SQL statement together with the action to take if it fails, a category and a
' description, and lets it be saved and restored through .NET runtime serialization. GetObjectData
' writes the four fields under fixed keys, and the special constructor reads them back by the same
' keys.
Option Strict On
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.soap
Imports System.Runtime.Serialization.Formatters.Binary

<Serializable()> _
Public Class SQLStatement
    Implements ISerializable
    Private m_SQL As String
    Private m_ErrorAction As SQLErrorActions
    Private m_Category As String
    Private m_Description As String
    ''' <summary>
    ''' A new statement starts with empty strings and AbortJob as its error action.
    ''' </summary>
    Sub New()
        m_SQL = ""
        m_ErrorAction = SQLErrorActions.AbortJob
        m_Category = ""
        m_Description = ""
    End Sub
    ''' <summary>
    ''' Each field is read in its own Try block, so a missing or unreadable key resets only that
    ''' field. An empty string takes the place of a missing text field.
    ''' </summary>
    Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            m_SQL = CType(info.GetValue("m_SQL", GetType(String)), String)
        Catch ex As Exception
            m_SQL = ""
        End Try
        Try
            ' Assigning Nothing to an enum gives its zero value, so a failed read leaves the error
            ' action at AbortJob.
            m_ErrorAction = Nothing
            m_ErrorAction = CType(info.GetInt32("m_ErrorAction"), SQLErrorActions)
        Catch ex As Exception
            m_ErrorAction = Nothing
        End Try
        Try
            m_Category = CType(info.GetValue("m_Category", GetType(String)), String)
        Catch ex As Exception
            m_Category = ""
        End Try
        Try
            m_Description = CType(info.GetValue("m_Description", GetType(String)), String)
        Catch ex As Exception
            m_Description = ""
        End Try
    End Sub

    ''' <summary>
    ''' These keys must match the ones the deserialization constructor reads. The enum is stored as
    ''' an Int32 because the constructor reads it back with GetInt32.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("m_SQL", m_SQL)
        info.AddValue("m_ErrorAction", CInt(m_ErrorAction))
        info.AddValue("m_Category", m_Category)
        info.AddValue("m_Description", m_Description)
    End Sub

    ''' <summary>
    ''' The members take the values 0, 1 and 2 in this order. Stored data holds these integers, so
    ''' reordering the members changes what saved statements mean.
    ''' </summary>
    Public Enum SQLErrorActions
        AbortJob
        AbortThisProcess
        ContinueOn
    End Enum

    Public Property SQL() As String
        Get
            SQL = m_SQL
        End Get
        Set(ByVal Value As String)
            m_SQL = Value
        End Set
    End Property


    Public Property ErrorAction() As SQLErrorActions
        Get
            ErrorAction = m_ErrorAction
        End Get
        Set(ByVal Value As SQLErrorActions)
            m_ErrorAction = Value
        End Set
    End Property

    Public Property Category() As String
        Get
            Category = m_Category
        End Get
        Set(ByVal Value As String)
            m_Category = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property
End Class
