' Loads a list of code snippets from disk, either as XML through XmlSerializer or as
' BinaryFormatter data whose type names are filtered by a nested binder. Both loaders return
' Nothing both when the file is absent and when reading throws. CRCodeItemCollection is an
' ArrayList-backed list that can be searched by object or by CodeKey. CRCodeItem writes and reads
' its own four named values, so an entry missing from a stream loads as a fallback value instead
' of stopping the read.
Imports System
Imports System.Collections
Imports System.Data
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization


Public Class CRCodeItems

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Returns the deserialized collection, or Nothing when the file does not exist or when opening
    ''' or deserializing throws. The Catch swallows the exception, so the caller gets the same
    ''' Nothing for a malformed file as for a missing one.
    ''' </summary>
    Public Function GetCodeItemsXML(ByVal m_FileName As String) As CRCodeItemCollection
        Dim fs As FileStream
        Try
            Dim m_Data As CRCodeItemCollection = Nothing

            If Not File.Exists(m_FileName) Then
                m_Data = Nothing
                Return (m_Data)
            End If
            Dim serializer As New XmlSerializer(GetType(CRCodeItemCollection))
            fs = New FileStream(m_FileName, FileMode.Open, FileAccess.Read)
            m_Data = CType(serializer.Deserialize(fs), CRCodeItemCollection)
            fs.Close()
            Return (m_Data)
        Catch ex As Exception
            GetCodeItemsXML = Nothing
        Finally
            ' The stream is closed here as well, so a throw from Deserialize still releases the
            ' read handle. When the file was absent, fs was never assigned and is still Nothing.
            If Not IsNothing(fs) Then
                fs.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same contract as GetCodeItemsXML, but for BinaryFormatter data. The binder set below is
    ''' consulted for each type named in the stream, and a rejected name throws, which the Catch
    ''' turns into Nothing.
    ''' </summary>
    Public Function GetCodeItemsBinary(ByVal m_FileName As String) As CRCodeItemCollection
        Dim fs As FileStream
        Try
            Dim m_Data As CRCodeItemCollection = Nothing

            If Not File.Exists(m_FileName) Then
                m_Data = Nothing
                Return (m_Data)
            End If
            Dim serializer As New BinaryFormatter
            serializer.Binder = New CRCodeItemBinder
            fs = New FileStream(m_FileName, FileMode.Open, FileAccess.Read)
            m_Data = CType(serializer.Deserialize(fs), CRCodeItemCollection)
            fs.Close()
            Return (m_Data)
        Catch ex As Exception
            GetCodeItemsBinary = Nothing
        Finally
            If Not IsNothing(fs) Then
                fs.Close()
            End If
        End Try
    End Function

    'Only lets the code item types through the binary formatter
    Private Class CRCodeItemBinder
        Inherits SerializationBinder

        ''' <summary>
        ''' Returning Nothing lets the formatter resolve the type itself, so only the three full
        ''' type names checked here get through. Any other name throws and ends the whole
        ''' Deserialize call.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            If typeName = GetType(CRCodeItemCollection).FullName Then Return Nothing
            If typeName = GetType(CRCodeItem).FullName Then Return Nothing
            If typeName = GetType(ArrayList).FullName Then Return Nothing
            Throw New SerializationException("Type not allowed: " & typeName)
        End Function

    End Class


End Class


''' <summary>
''' Summary of CRCodeItemCollection.
''' </summary>
<System.Serializable()> <System.Xml.Serialization.XmlInclude(GetType(CRCodeItem))> Public Class CRCodeItemCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Untyped overload. CType throws InvalidCastException for anything that is not a CRCodeItem,
    ''' so this overload never adds a foreign object.
    ''' </summary>
    Public Sub Add(ByVal Value As Object)
        InnerList.Add(CType(Value, CRCodeItem))
    End Sub

    Public Function Add(ByVal Value As CRCodeItem) As CRCodeItem
        InnerList.Add(Value)
        Return Value
    End Function


    Public Function CodeItemCount() As Integer
        Return InnerList.Count
    End Function

    Default Public Property Item(ByVal idx As Integer) As CRCodeItem
        Get
            Return CType(InnerList(idx), CRCodeItem)
        End Get
        Set(ByVal Value As CRCodeItem)
            InnerList(idx) = Value
        End Set
    End Property

    Public Function ItemData(ByVal ci As CRCodeItem) As CRCodeItem
        Dim idx As Integer = InnerList.IndexOf(ci)
        If idx = -1 Then Return Nothing
        Return CType(InnerList(idx), CRCodeItem)
    End Function

    ''' <summary>
    ''' Scans every item without stopping, so with duplicate keys the last match wins. For keys A,
    ''' B, A it returns the object at index 2, unless that same object also sits at index 0, because
    ''' IndexOf reports the first occurrence.
    ''' </summary>
    Public Function ItemData(ByVal key As String) As CRCodeItem
        Dim idx As Integer = -1
        Dim c As CRCodeItem
        For Each c In InnerList
            If c.CodeKey = key Then idx = InnerList.IndexOf(c)
        Next
        If Not idx = -1 Then
            c = CType(InnerList(idx), CRCodeItem)
        Else
            c = CType(Nothing, CRCodeItem)
        End If
        Return c
    End Function

    Public Function IndexOf(ByVal ci As CRCodeItem) As Integer
        Dim Index As Integer = InnerList.IndexOf(ci)
        Return Index
    End Function

    Public Function IndexOf(ByVal Index As String) As Integer
        Dim idx As Integer = -1
        Dim c As CRCodeItem
        For Each c In InnerList
            If c.CodeKey = Index Then idx = InnerList.IndexOf(c)
        Next
        Return idx
    End Function

    Public Sub Remove(ByVal ci As CRCodeItem)
        InnerList.Remove(ci)
    End Sub

    ''' <summary>
    ''' An out-of-range Index throws from InnerList. Otherwise Remove drops the first occurrence of
    ''' the object stored at Index, which is that slot unless the same reference appears earlier.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        Dim ci As CRCodeItem = CType(InnerList(Index), CRCodeItem)
        If ci IsNot Nothing Then
            InnerList.Remove(ci)
        End If
    End Sub

End Class

''' <summary>
''' Summary of CRCodeItem.
''' </summary>
<System.Serializable()> Public Class CRCodeItem : Implements System.Runtime.Serialization.ISerializable

    'The stuff to be serialized
    Public CodeKey As String
    Public Version As Double
    Public LastUpdated As String
    Public CodeItem As String


    Public Sub New()
        CodeKey = ""
        Version = 1
        LastUpdated = CStr(Now)
        CodeItem = ""
    End Sub

    ''' <summary>
    ''' Turns each bare line feed into a CR LF pair, so "a" &amp; Chr(10) &amp; "b" becomes "a"
    ''' &amp; vbCrLf &amp; "b". It throws if CodeItem is Nothing, which the deserialization
    ''' constructor can produce.
    ''' </summary>
    Public Function GetCode() As String
        Return (CodeItem.Replace(Chr(10), vbCrLf))
    End Function

    ''' <summary>
    ''' Each field is read in its own Try, so a stream lacking one entry still loads. The missing
    ''' value becomes Nothing or 0, not the defaults the parameterless constructor sets.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            CodeKey = CType(info.GetValue("CodeKey", GetType(String)), String)
        Catch ex As Exception
            CodeKey = Nothing
        End Try
        Try
            Version = CType(info.GetValue("Version", GetType(Double)), Double)
        Catch ex As Exception
            Version = 0
        End Try
        Try
            LastUpdated = CType(info.GetValue("LastUpdated", GetType(String)), String)
        Catch ex As Exception
            LastUpdated = Nothing
        End Try
        Try
            CodeItem = CType(info.GetValue("CodeItem", GetType(String)), String)
        Catch ex As Exception
            CodeItem = Nothing
        End Try
    End Sub

    'Serialize the object
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' These four key names must match the ones the deserialization constructor reads; renaming
        ' one makes that field load as its fallback.
        info.AddValue("CodeKey", CodeKey)
        info.AddValue("Version", Version)
        info.AddValue("LastUpdated", LastUpdated)
        info.AddValue("CodeItem", CodeItem)
    End Sub


End Class
