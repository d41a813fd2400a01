Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Stores user-written evaluation functions in one XML file. Every file access goes through an
''' exclusive handle held in infile_stream, and Cleanup releases it.
''' </summary>
Public Class CRCodeStoreFunctions

    Private m_Filename As String
    Private m_CodeStoreItems As CRCodeStoreItems
    Private m_FileTimeout As Integer
    Private infile_stream As FileStream

    ''' <summary>
    ''' FileTimeout is in seconds, because each failed open sleeps 1000 ms. Values below 30 are
    ''' raised to 30.
    ''' </summary>
    Public Sub New(ByVal filename As String, ByVal FileTimeout As Integer)

        m_Filename = filename
        m_CodeStoreItems = Nothing
        If FileTimeout < 30 Then
            m_FileTimeout = 30
        Else
            m_FileTimeout = FileTimeout
        End If

    End Sub

    Public Sub Cleanup()

        If Not infile_stream Is Nothing Then
            infile_stream.Close()
            infile_stream = Nothing
        End If

    End Sub

    ReadOnly Property Filename() As String
        Get
            Return m_Filename
        End Get
    End Property

    ReadOnly Property FileTimeout() As Integer
        Get
            Return m_FileTimeout
        End Get
    End Property

    Property CodeStoreItems() As CRCodeStoreItems
        Get
            Return m_CodeStoreItems
        End Get
        Set(ByVal Value As CRCodeStoreItems)
            m_CodeStoreItems = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when the file is missing, cannot be loaded, or holds no entry with this name.
    ''' The file is rewritten only when an entry was removed.
    ''' </summary>
    Public Function RemoveCodeStoreItem(ByVal FunctionName As String) As Boolean
        Dim Result As Boolean = True
        Dim idx As Integer

        If File.Exists(m_Filename) = True Then
            If LoadCodeStoreItems() = False Then
                'the file should always be there because a different
                '   process handles the creation (eval canvas)
                Return False
            End If
        Else
            Return False
        End If

        Result = m_CodeStoreItems.Remove(FunctionName)
        If Result = True Then
            Result = WriteCodeStoreItems()
        End If
        Me.Cleanup()
        Return Result

    End Function

    ''' <summary>
    ''' Returns True without touching the file when cs is Nothing. If the file does not exist yet,
    ''' it is created with cs as its only entry.
    ''' </summary>
    Public Function CreateOrReplaceCodeStoreItem(ByVal cs As CREvaluatorInterface) As Boolean
        Dim idx As Integer = -1
        Dim written As Boolean = True

        If cs Is Nothing Then
            Return True
        End If

        'add an item or replace an existing item with one of the same name
        If File.Exists(m_Filename) = True Then
            If LoadCodeStoreItems() = False Then
                'the file should always be there because a different
                '   process handles the creation (eval canvas)
                Return False
            End If
        Else
            'the file is going to be created here
            m_CodeStoreItems = New CRCodeStoreItems
        End If

        'PURPOSE: Add a new Code Store Item or update a Code Store Item
        '   that has the same name
        If Not m_CodeStoreItems Is Nothing Then
            ' A match copies the fields into the existing object, so its position in the file
            ' stays the same. A new name is appended at the end.
            idx = m_CodeStoreItems.IndexOf(cs.FunctionName)
            If idx >= 0 Then
                m_CodeStoreItems.Item(idx).FunctionName = cs.FunctionName
                m_CodeStoreItems.Item(idx).Code = cs.Code
                m_CodeStoreItems.Item(idx).Imports = cs.Imports
                m_CodeStoreItems.Item(idx).LastError = cs.LastError
                m_CodeStoreItems.Item(idx).Params = cs.Params
                m_CodeStoreItems.Item(idx).ReturnType = cs.ReturnType
                m_CodeStoreItems.Item(idx).ReturnValue = cs.ReturnValue
                m_CodeStoreItems.Item(idx).IsValid = cs.IsValid
                m_CodeStoreItems.Item(idx).GroupName = cs.GroupName
                'handle possible old code store values
                If m_CodeStoreItems.Item(idx).GroupName Is Nothing Then
                    m_CodeStoreItems.Item(idx).GroupName = "Default"
                End If
                If m_CodeStoreItems.Item(idx).GroupName.Trim() = "" Then
                    m_CodeStoreItems.Item(idx).GroupName = "Default"
                End If
            Else
                'add a new item
                m_CodeStoreItems.Add(cs)
            End If

            'save the db here (xml file)
            written = WriteCodeStoreItems()

            'make sure the obect is removed
            m_CodeStoreItems = Nothing

        End If 'not null

        'PURPOSE: each operation does an open and close (to help with simplified file access)
        Me.Cleanup()
        Return written 'report whether the save succeeded

    End Function

    ''' <summary>
    ''' Success is decided in Finally only by whether m_CodeStoreItems ends up set. After a
    ''' successful load the read handle stays open and locked until Cleanup or the next write closes
    ''' it.
    ''' </summary>
    Public Function LoadCodeStoreItems() As Boolean
        Dim returnValue As Boolean = True

        'always destroy the current instance of CodeStoreItems
        m_CodeStoreItems = Nothing
        Me.Cleanup()

        Try
            If GetLockedFileHandle(FileMode.Open, FileAccess.Read) = True Then
                If Not infile_stream Is Nothing Then
                    Dim s As New XmlSerializer(GetType(CRCodeStoreItems))
                    m_CodeStoreItems = CType(s.Deserialize(infile_stream), CRCodeStoreItems)

                    returnValue = True
                Else
                    'for some reason the filegen didn't work on the open
                    returnValue = False
                End If
            End If
        Catch ex As Exception
            returnValue = False
            m_CodeStoreItems = Nothing
            Me.Cleanup()
        Finally
            'This code block will always execute.
            '   Even when a function returns from the TRY section or exits.
            'this catches the condition of a missing db
            If m_CodeStoreItems Is Nothing Then
                returnValue = False
                Me.Cleanup()
            Else
                'otherwise there was an instance of the object created
                returnValue = True
            End If
        End Try

        Return returnValue

    End Function

    Private Function WriteCodeStoreItems() As Boolean
        Dim Result As Boolean = False

        Try
            'ALWAYS close the file before a WriteCodeStoreItems
            Me.Cleanup()

            ' FileMode.Create truncates the existing file, so a failed serialize can leave it
            ' partly written.
            If GetLockedFileHandle(FileMode.Create, FileAccess.Write) = True Then
                Dim s As New XmlSerializer(GetType(CRCodeStoreItems))

                s.Serialize(infile_stream, m_CodeStoreItems)

                Result = True
            Else
                Result = False
            End If
        Catch ex As Exception
            Result = False
        Finally
            'ALWAYS close the file
            Me.Cleanup()
        End Try

        Return Result

    End Function

    ''' <summary>
    ''' Opens m_Filename with FileShare.None, so other processes are locked out until Cleanup. Any
    ''' failure, including a missing file, is retried once per second. secondCount must exceed
    ''' m_FileTimeout before it gives up, so a timeout of 30 allows up to 31 attempts, about 31
    ''' seconds of waiting. On success the stream is left open for the caller.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
        Dim loopForever As Boolean = True
        Dim secondCount As Integer
        Dim fileOpened As Boolean = False

        secondCount = 0
        Do While loopForever
            Try
                infile_stream = New FileStream(m_Filename, fm, fa, FileShare.None)

                fileOpened = True
                loopForever = False
            Catch ef As Exception
                infile_stream = Nothing
                loopForever = True
            Finally
                If fileOpened = False Then
                    secondCount += 1
                    System.Threading.Thread.Sleep(1000)
                    If secondCount > m_FileTimeout Then
                        'timeout reached
                        loopForever = False
                    End If
                Else
                    'get out of the loop
                    loopForever = False
                End If
            End Try
        Loop

        If infile_stream Is Nothing Then
            fileOpened = False
        End If

        Return fileOpened

    End Function
End Class

''' <summary>
''' XmlSerializer fills this collection through the public parameterless New, Add, and the
''' Integer-indexed Item.
''' </summary>
<Serializable()> Public Class CRCodeStoreItems
    Inherits CollectionBase

    ''' <summary>
    ''' Throws InvalidCastException when Value is not a CREvaluatorInterface.
    ''' </summary>
    Public Sub Add(ByVal Value As Object)

        InnerList.Add(CType(Value, CREvaluatorInterface))

    End Sub

    Public Function Add(ByVal Value As CREvaluatorInterface) As CREvaluatorInterface

        InnerList.Add(Value)
        Return Value

    End Function

    Public Function FunctionCount() As Integer
        Return InnerList.Count
    End Function

    Default Public Property Item(ByVal idx As Integer) As CREvaluatorInterface
        Get
            'Cast to CREvaluatorInterface makes the compiler choose the correct Property
            Return CType(InnerList.Item(idx), CREvaluatorInterface)

        End Get

        Set(ByVal Value As CREvaluatorInterface)
            InnerList.Item(idx) = Value
        End Set

    End Property

    Public Function ItemData(ByVal Index As String) As CREvaluatorInterface
        Dim item As CREvaluatorInterface
        Dim idx As Integer = -1
        For Each item In InnerList
            If item.FunctionName = Index Then
                idx = InnerList.IndexOf(item)
            End If
        Next
        If idx < 0 Then
            Return Nothing
        End If

        'Cast to CREvaluatorInterface makes the compiler choose the correct Property
        ItemData = CType(InnerList.Item(idx), CREvaluatorInterface)

    End Function

    Public Function ItemData(ByVal parm As CREvaluatorInterface) As CREvaluatorInterface
        Dim idx As Integer
        idx = InnerList.IndexOf(parm)

        'Cast to CREvaluatorInterface makes the compiler choose the correct Property
        ItemData = CType(InnerList.Item(idx), CREvaluatorInterface)

    End Function

    Public Function IndexOf(ByVal func As CREvaluatorInterface) As Integer

        IndexOf = -1
        IndexOf = InnerList.IndexOf(func)
    End Function

    ''' <summary>
    ''' Names are compared with =. The loop does not stop early, so duplicates return the index of
    ''' the last match, and no match returns -1.
    ''' </summary>
    Public Function IndexOf(ByVal Index As String) As Integer
        Dim item As CREvaluatorInterface

        IndexOf = -1
        For Each item In InnerList
            If item.FunctionName = Index Then
                IndexOf = InnerList.IndexOf(item)
            End If
        Next

    End Function

    Public Overloads Sub Remove(ByVal func As CREvaluatorInterface)

        InnerList.Remove(func)

    End Sub

    ''' <summary>
    ''' Returns False when no name matches. With duplicate names, the entry at the last matching
    ''' index is the one removed.
    ''' </summary>
    Public Overloads Function Remove(ByVal Index As String) As Boolean
        Dim item As CREvaluatorInterface
        Remove = True

        'there might be no match
        Dim idx As Integer = -1
        For Each item In InnerList
            If item.FunctionName = Index Then
                idx = InnerList.IndexOf(item)
            End If
        Next

        If idx >= 0 Then
            'Cast to CREvaluatorInterface makes the compiler choose the correct Property
            item = CType(InnerList.Item(idx), CREvaluatorInterface)
            If Not item Is Nothing Then
                InnerList.Remove(item)
            End If
        Else
            Remove = False
        End If

    End Function

    Public Overloads Sub Remove(ByVal Index As Integer)
        Dim item As CREvaluatorInterface

        'Cast to CREvaluatorInterface makes the compiler choose the correct Property
        item = CType(InnerList.Item(Index), CREvaluatorInterface)
        If Not item Is Nothing Then
            InnerList.Remove(item)
        End If

    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

End Class

<Serializable()> Public Class CREvalInputs
    Implements System.Runtime.Serialization.ISerializable

    Private m_EvalInterface As CREvaluatorInterface
    Private m_TestCollection As CREvalTestDataCollection

    Sub New()
        m_EvalInterface = Nothing
        m_TestCollection = Nothing
    End Sub

    ''' <summary>
    ''' Each key is read separately, so a stream that lacks one still restores the other. A missing
    ''' key leaves its field as Nothing.
    ''' </summary>
    Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        'this version avoids a cast operator when getting data

        Try
            m_EvalInterface = New CREvaluatorInterface()
            m_EvalInterface = info.GetValue("m_EvalInterface", GetType(CREvaluatorInterface))
        Catch ex As Exception
            'Mapped property may have been removed, use default value
            m_EvalInterface = Nothing
        End Try

        Try
            m_TestCollection = New CREvalTestDataCollection()
            m_TestCollection = info.GetValue("m_TestCollection", GetType(CREvalTestDataCollection))
        Catch ex As Exception
            'Mapped property may have been removed, use default value
            m_TestCollection = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' These key names must match the ones read in the serialization constructor.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData

        info.AddValue("m_EvalInterface", m_EvalInterface)
        info.AddValue("m_TestCollection", m_TestCollection)

    End Sub

    Public Property EvalInterface() As CREvaluatorInterface
        Get
            Return m_EvalInterface
        End Get
        Set(ByVal Value As CREvaluatorInterface)
            m_EvalInterface = Value
        End Set
    End Property

    Public Property TestCollection() As CREvalTestDataCollection
        Get
            Return m_TestCollection
        End Get
        Set(ByVal Value As CREvalTestDataCollection)
            m_TestCollection = Value
        End Set
    End Property

End Class
