' Stand-in (not the vendor's code): the SAP connector's connection, licence call and RFC types,
' written from the calls the project makes. No SAP system can be reached here: an open connection
' hands every call to SapSystemFolder, a plain stand-in SAP system that answers from the files
' of a local folder (see SapSystemFolder.vb for the folder's layout and the setting naming it).
Imports System.Collections.ObjectModel

Namespace ERPConnect

    Public Enum RFCTYPE
        [CHAR]
        [DATE]
        BCD
        TIME
        [BYTE]
        ITAB
        NUM
        FLOAT
        INT
        INT2
        INT1
        [STRUCTURE]
        [STRING]
        XSTRING
        XMLDATA
    End Enum

    ''' <summary>
    ''' Takes the connector licence. The stand-in keeps it as given and judges no key: it neither
    ''' makes nor accepts one in place of the product's own licence checks.
    ''' </summary>
    Public NotInheritable Class LIC
        Private Shared s_Licence As String = ""
        Private Sub New()
        End Sub
        Public Shared Sub SetLic(ByVal licence As String)
            s_Licence = If(licence, "")
        End Sub
    End Class

    Public Class R3Connection
        Implements IDisposable

        Private ReadOnly m_Host As String
        Private ReadOnly m_SystemNumber As Integer
        Private ReadOnly m_Url As String
        Private ReadOnly m_User As String
        Private ReadOnly m_Language As String
        Private ReadOnly m_Client As String
        Private m_System As SapSystemFolder

        ''' <summary>A direct connection to an application server.</summary>
        Public Sub New(ByVal host As String, ByVal systemNumber As Integer, ByVal userName As String, ByVal password As String, ByVal language As String, ByVal client As String)
            m_Host = host
            m_SystemNumber = systemNumber
            m_User = userName
            m_Language = language
            m_Client = client
        End Sub

        ''' <summary>A connection over HTTP (SOAP) to the given URL.</summary>
        Public Sub New(ByVal url As String, ByVal userName As String, ByVal password As String, ByVal language As String, ByVal client As String)
            m_Url = url
            m_User = userName
            m_Language = language
            m_Client = client
        End Sub

        Public Property HttpTimeout As Integer
        Public Property HttpProxy As String = ""
        Public Property HttpProxyUserName As String = ""
        Public Property HttpProxyPassword As String = ""

        ''' <summary>Opens the stand-in system named by the setting; fails when it is unset or missing.</summary>
        Public Sub Open(ByVal loadBalancing As Boolean)
            m_System = SapSystemFolder.OpenFromSetting()
        End Sub

        Public Sub Close()
            m_System = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Friend ReadOnly Property SapSystem() As SapSystemFolder
            Get
                If m_System Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
                Return m_System
            End Get
        End Property

        Public Function CreateFunction(ByVal name As String) As RFCFunction
            Return SapSystem.CreateFunction(Me, name)
        End Function

        Public Function CreateQuery(ByVal workSpace As Queries.WorkSpace, ByVal userGroup As String, ByVal queryName As String) As Queries.Query
            Return SapSystem.CreateQuery(workSpace, userGroup, queryName)
        End Function

        Public Function CreateBWCube(ByVal cubeName As String) As BW.BWCube
            Return SapSystem.CreateCube(cubeName)
        End Function
    End Class

    ''' <summary>A function module: parameters sent (Exports), returned (Imports), and tables.</summary>
    Public Class RFCFunction
        Implements IDisposable

        Private ReadOnly m_Connection As R3Connection
        Private ReadOnly m_Name As String
        Private ReadOnly m_Exports As New RFCParameterCollection()
        Private ReadOnly m_Imports As New RFCParameterCollection()
        Private ReadOnly m_Tables As New RFCTableCollection()

        Friend Sub New(ByVal connection As R3Connection, ByVal name As String)
            m_Connection = connection
            m_Name = name
        End Sub

        Friend ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property Exports() As RFCParameterCollection
            Get
                Return m_Exports
            End Get
        End Property

        Public ReadOnly Property [Imports]() As RFCParameterCollection
            Get
                Return m_Imports
            End Get
        End Property

        Public ReadOnly Property Tables() As RFCTableCollection
            Get
                Return m_Tables
            End Get
        End Property

        ''' <summary>Calls the function in the stand-in system, which fills Imports and Tables.</summary>
        Public Sub Execute()
            m_Connection.SapSystem.Execute(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class RFCParameter
        Private ReadOnly m_Name As String
        Private ReadOnly m_Type As RFCTYPE
        Friend Sub New(ByVal name As String, ByVal type As RFCTYPE)
            m_Name = name
            m_Type = type
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property Type() As RFCTYPE
            Get
                Return m_Type
            End Get
        End Property
        Public Property ParamValue As Object
    End Class

    Public Class RFCParameterCollection
        Inherits Collection(Of RFCParameter)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As RFCParameter
            Get
                For Each p As RFCParameter In Me
                    If String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase) Then Return p
                Next
                Throw New ArgumentException("The function has no parameter " & name & ".", "name")
            End Get
        End Property
    End Class

    Public Class RFCTableColumn
        Private ReadOnly m_Name As String
        Private ReadOnly m_Type As RFCTYPE
        Private ReadOnly m_Length As Integer
        Private ReadOnly m_Decimals As Integer
        Friend Sub New(ByVal name As String, ByVal type As RFCTYPE, ByVal length As Integer, ByVal decimals As Integer)
            m_Name = name
            m_Type = type
            m_Length = length
            m_Decimals = decimals
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property Type() As RFCTYPE
            Get
                Return m_Type
            End Get
        End Property
        Public ReadOnly Property Length() As Integer
            Get
                Return m_Length
            End Get
        End Property
        Public ReadOnly Property Decimals() As Integer
            Get
                Return m_Decimals
            End Get
        End Property
    End Class

    Public Class RFCTableColumnCollection
        Inherits Collection(Of RFCTableColumn)
    End Class

    ''' <summary>One row of a table: its values by column name.</summary>
    Public Class RFCStructure
        Private ReadOnly m_Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Default Public ReadOnly Property Item(ByVal columnName As String) As Object
            Get
                Dim value As Object = Nothing
                If Not m_Values.TryGetValue(columnName, value) Then Throw New ArgumentException("The row has no column " & columnName & ".", "columnName")
                Return value
            End Get
        End Property
        Friend Sub SetValue(ByVal columnName As String, ByVal value As Object)
            m_Values(columnName) = value
        End Sub
    End Class

    Public Class RFCStructureCollection
        Inherits Collection(Of RFCStructure)
    End Class

    Public Class RFCTable
        Private ReadOnly m_Name As String
        Private ReadOnly m_Columns As New RFCTableColumnCollection()
        Private ReadOnly m_Rows As New RFCStructureCollection()
        Friend Sub New(ByVal name As String)
            m_Name = name
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property Columns() As RFCTableColumnCollection
            Get
                Return m_Columns
            End Get
        End Property
        Public ReadOnly Property Rows() As RFCStructureCollection
            Get
                Return m_Rows
            End Get
        End Property
    End Class

    Public Class RFCTableCollection
        Inherits Collection(Of RFCTable)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As RFCTable
            Get
                For Each t As RFCTable In Me
                    If String.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase) Then Return t
                Next
                Throw New ArgumentException("The function has no table " & name & ".", "name")
            End Get
        End Property
    End Class

End Namespace
