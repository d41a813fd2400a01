' Discovers the public type names and namespaces of a set of .NET assemblies, and keeps a list of
' assembly descriptions in an XML file. CRAssemblyInfo loads each listed assembly by path or by
' name, gathers distinct public type names and namespaces, then derives sorted
' NamespaceTriggerItem entries from every multi-part namespace. CRAssemblyCollection holds
' CRAssembly records, and CRAssemblyFunctions serializes that collection to and from one file
' through a single shared FileStream. That stream is opened with no sharing and retried once a
' second, so concurrent users of the file wait rather than fail at once. Every class except
' CRAssemblyFunctions can round-trip through binary serialization.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization

#Region " Crystal Reports Assemblies Classes "


<Serializable()> Public Class CRAssemblyInfo
    Implements ISerializable

    ''' <summary>
    ''' Entries are file paths or assembly names; the constructor appends seven framework assembly
    ''' names to whatever list it is given.
    ''' </summary>
    Public FileNames As ArrayList
    Public Fullname As String
    ''' <summary>
    ''' Short type names (Type.Name, no namespace), each stored once; two public types with the same
    ''' name in different namespaces share one entry.
    ''' </summary>
    Public TypesArray As ArrayList
    ''' <summary>
    ''' Distinct namespaces of the public types found; a type in the global namespace contributes
    ''' Nothing, which BuildNamespaceTriggers skips.
    ''' </summary>
    Public NamespaceArray As ArrayList
    ''' <summary>
    ''' Rebuilt from NamespaceArray at the end of every ReflectOnAssembly call and kept sorted by
    ''' NamespaceTriggerItem.Trigger.
    ''' </summary>
    Public NamespaceTriggers As ArrayList
    ''' <summary>
    ''' Holds the message of the last load or reflection failure, even when the overall call still
    ''' returned True.
    ''' </summary>
    Public LastError As String

    ''' <summary>
    ''' The list is stored by reference, so the seven names added below also appear in the caller's
    ''' ArrayList; passing Nothing fails at the first Add.
    ''' </summary>
    Public Sub New(ByVal Files As ArrayList)
        Me.FileNames = Files
        Me.Fullname = ""
        Me.TypesArray = New ArrayList
        Me.NamespaceArray = New ArrayList
        Me.NamespaceTriggers = New ArrayList

        FileNames.Add("System")
        FileNames.Add("System.Windows.Forms")
        FileNames.Add("System.Drawing")
        FileNames.Add("System.Data")
        FileNames.Add("System.Xml")
        FileNames.Add("System.Web")
        FileNames.Add("Microsoft.VisualBasic")
    End Sub

    ''' <summary>
    ''' Each field is read on its own, so a missing key only blanks that field; a deserialized
    ''' instance can therefore hold Nothing lists, on which AddType, AddNamespace and
    ''' ReflectOnAssembly's loops would throw.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            Me.FileNames = New ArrayList
            ' The empty list created above is replaced by the stored one; if GetValue throws for a
            ' missing key, the Catch sets FileNames to Nothing.
            Me.FileNames = info.GetValue("FileNames", GetType(ArrayList))
        Catch ex As Exception
            FileNames = Nothing
        End Try

        Try
            Me.Fullname = info.GetValue("Fullname", GetType(String))
        Catch ex As Exception
            Me.Fullname = Nothing
        End Try

        Try
            Me.TypesArray = New ArrayList
            Me.TypesArray = info.GetValue("TypesArray", GetType(ArrayList))
        Catch ex As Exception
            Me.TypesArray = Nothing
        End Try

        Try
            Me.NamespaceArray = New ArrayList
            Me.NamespaceArray = info.GetValue("NamespaceArray", GetType(ArrayList))
        Catch ex As Exception
            Me.NamespaceArray = Nothing
        End Try

        Try
            Me.NamespaceTriggers = New ArrayList
            Me.NamespaceTriggers = info.GetValue("NamespaceTriggers", GetType(ArrayList))
        Catch ex As Exception
            Me.NamespaceTriggers = Nothing
        End Try

        Try
            Me.LastError = info.GetValue("LastError", GetType(String))
        Catch ex As Exception
            Me.LastError = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The key strings here must match those read by the deserialization constructor exactly, or
    ''' the matching field comes back as Nothing.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("FileNames", Me.FileNames)
        info.AddValue("Fullname", Me.Fullname)
        info.AddValue("TypesArray", Me.TypesArray)
        info.AddValue("NamespaceArray", Me.NamespaceArray)
        info.AddValue("NamespaceTriggers", Me.NamespaceTriggers)
        info.AddValue("LastError", Me.LastError)
    End Sub


    ''' <summary>
    ''' Returns True when at least one listed entry was loaded and its types enumerated; entries
    ''' that fail are skipped with their message left in LastError. Types and namespaces accumulate
    ''' across calls because TypesArray and NamespaceArray are never cleared here.
    ''' </summary>
    Public Function ReflectOnAssembly() As Boolean
        Dim bSuccess As Boolean = False
        Dim sAssembly As String
        Dim ass As Assembly
        Dim t As Type
        Dim exTypes() As Type
        Dim tt As Type
        Dim ex As Exception  'dim an exception object in case we need to log it here
        LastError = ""
        For Each sAssembly In FileNames
            If Not sAssembly Is Nothing AndAlso sAssembly.Trim <> "" Then
                Try
                    ' An existing file is loaded from its path; anything else is treated as an
                    ' assembly name and resolved with LoadWithPartialName, so "System.Data" finds
                    ' the installed assembly.
                    If File.Exists(sAssembly) Then
                        ass = Assembly.LoadFrom(sAssembly)
                    Else : ass = [Assembly].LoadWithPartialName(sAssembly)
                    End If
                Catch ex
                    LastError = ex.Message
                    ass = Nothing
                End Try

                If Not ass Is Nothing Then
                    Try
                        Me.Fullname = ass.FullName
                        ' If GetTypes throws (for example when some types cannot be loaded), the
                        ' exception skips the loop, so none of that assembly's types are recorded.
                        exTypes = ass.GetTypes()         'retrieve list of types in assembly

                        For Each tt In exTypes
                            ' Only public types are recorded; nested types report IsPublic as
                            ' False and are therefore left out.
                            If tt.IsPublic Then
                                Me.AddType(tt.Name)      'add this type to type array for specific assembly
                                Me.AddNamespace(tt.Namespace)    'add namespace to namespace array for specific assembly
                            End If
                        Next tt
                        bSuccess = True
                    Catch ex
                        LastError = ex.Message
                    Finally
                        ass = Nothing
                    End Try
                End If
            End If

        Next sAssembly

        ' Runs even when every load failed, leaving triggers built from whatever namespaces were
        ' gathered earlier.
        Me.BuildNamespaceTriggers()                  'build list of namespace triggers

        Return bSuccess
    End Function

    ''' <summary>
    ''' Linear scan over the existing names; the loop does not stop at the first match, so cost
    ''' grows with the list size on every call.
    ''' </summary>
    Private Sub AddType(ByVal TypeName As String)
        Dim bFound As Boolean = False
        Dim sType As String

        For Each sType In Me.TypesArray
            If sType = TypeName Then bFound = True
        Next sType

        If Not bFound Then                        'if type not already defined in array then add it
            Me.TypesArray.Add(TypeName)
        End If
    End Sub

    ''' <summary>
    ''' VB string equality treats Nothing and "" as equal, so only one of the two can ever be
    ''' stored.
    ''' </summary>
    Private Sub AddNamespace(ByVal Name As String)
        Dim bFound As New Boolean
        Dim sName As String
        bFound = False

        For Each sName In Me.NamespaceArray
            If sName = Name Then bFound = True
        Next sName

        If Not bFound Then
            Me.NamespaceArray.Add(Name)            'if namespace does not exist in array then add it
        End If
    End Sub


    ''' <summary>
    ''' For a namespace of n dot-separated parts, produces n-1 items, each pairing a dotted prefix
    ''' with the part that follows it, then removes repeats across all namespaces and sorts by
    ''' prefix.
    ''' </summary>
    Private Sub BuildNamespaceTriggers()
        Dim ht As New Hashtable
        Dim NTI As ArrayList
        Dim bDuplicate As Boolean
        Dim ns As String
        Dim tsa() As String

        Dim sx As Integer
        Dim sValue As String
        Dim sTrigger As String
        Dim sx2 As Integer

        ' The old list is discarded so repeated ReflectOnAssembly calls do not pile up stale
        ' triggers.
        If Not Me.NamespaceTriggers Is Nothing Then        'if namespace triggers array already exist then clear it
            Me.NamespaceTriggers.Clear()
            Me.NamespaceTriggers = Nothing
            Me.NamespaceTriggers = New ArrayList
        Else : Me.NamespaceTriggers = New ArrayList
        End If

        For Each ns In Me.NamespaceArray           'build trigger for each element in assembly namespace array
            NTI = New ArrayList
            If Not ns Is Nothing AndAlso ns.Trim <> "" Then
                tsa = ns.Split(".")
                ' Example "System.Windows.Forms": sx=2 gives prefix "System.Windows." with part
                ' "Forms"; sx=1 gives "System." with "Windows"; sx=0 gives an empty prefix and
                ' adds nothing.
                For sx = tsa.GetUpperBound(0) To 0 Step -1
                    sValue = ""

                    For sx2 = 0 To sx - 1
                        If sx2 > 0 Then
                            ' Inserts the separator only when the prefix does not already end with
                            ' a dot, so "System." plus "Windows" becomes "System.Windows".
                            If sValue(sValue.Length - 1) <> "." Then sValue = sValue & "."
                            sValue = sValue & tsa(sx2)
                        Else
                            sValue = tsa(sx2) & "."
                        End If
                    Next sx2

                    sTrigger = tsa(sx)

                    ' Skips the sx=0 case, which is why a one-part namespace such as "System"
                    ' produces no item at all.
                    If sValue.Trim <> "" Then
                        If sValue(sValue.Length - 1) <> "." Then sValue = sValue & "."
                        ' The prefix is passed as the constructor's first argument, so it lands in
                        ' the Trigger field and the namespace part lands in Value.
                        NTI.Add(New NamespaceTriggerItem(sValue, sTrigger))
                    End If
                Next sx
            End If
            For Each NTInew As NamespaceTriggerItem In NTI
                bDuplicate = False
                Try
                    ' Hashtable.Add throws on a key already present, which marks the item as a
                    ' repeat; the key is prefix and part joined, e.g. "System." & "Windows".
                    ht.Add(NTInew.Trigger & NTInew.Value, "")
                Catch
                    bDuplicate = True
                End Try
                If Not bDuplicate Then
                    Me.NamespaceTriggers.Add(NTInew)
                End If
            Next
        Next ns
        ht.Clear()
        ht = Nothing
        If Not Me.NamespaceTriggers Is Nothing Then
            If Me.NamespaceTriggers.Count > 0 Then
                ' ArrayList.Sort relies on NamespaceTriggerItem.CompareTo, giving ascending order
                ' by Trigger; items with equal Trigger keep no guaranteed relative order.
                Me.NamespaceTriggers.Sort()
            End If
        End If
    End Sub
End Class

''' <summary>
''' Pairs a dotted namespace prefix (Trigger) with the single name that follows it (Value); sortable
''' by Trigger.
''' </summary>
<Serializable()> Public Class NamespaceTriggerItem
    Implements System.IComparable
    Implements ISerializable

    Public Trigger As String
    Public Value As String

    Public Sub New(ByVal sTrigger As String, ByVal sValue As String)
        Me.Trigger = sTrigger
        Me.Value = sValue
    End Sub

    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            Me.Trigger = info.GetValue("Trigger", GetType(String))
        Catch ex As Exception
            Me.Trigger = Nothing
        End Try

        Try
            Me.Value = info.GetValue("Value", GetType(String))
        Catch ex As Exception
            Me.Value = Nothing
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("Trigger", Me.Trigger)
        info.AddValue("Value", Me.Value)
    End Sub

    ''' <summary>
    ''' Compares only Trigger with VB's string operators, so items with the same prefix but
    ''' different Value compare as equal; a non-item argument raises ArgumentException, and Nothing
    ''' fails on obj.GetType.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is NamespaceTriggerItem Then
            Dim NTI As NamespaceTriggerItem = CType(obj, NamespaceTriggerItem)
            If NTI.Trigger = Me.Trigger Then
                Return 0
            ElseIf NTI.Trigger < Me.Trigger Then
                Return 1
            Else
                Return -1
            End If
        End If
        Throw New ArgumentException("NamespaceTriggerItems can only be compared against other NamespaceTriggerItems. The object being passed in was a " & _
                                    obj.GetType.ToString)
    End Function

End Class

''' <summary>
''' One assembly description as written to the XML file by CRAssemblyFunctions; FromGAC is stored as
''' given and never checked here.
''' </summary>
<Serializable()> Public Class CRAssembly
    Implements ISerializable

    Public AssemblyName As String
    Public AssemblyVersion As String
    Public AssemblyFullName As String
    Public FromGAC As Boolean

    Public Sub New()
        Me.AssemblyName = ""
        Me.AssemblyVersion = ""
        Me.AssemblyFullName = ""
        Me.FromGAC = False
    End Sub

    Public Sub New(ByVal assName As String, ByVal assVersion As String, _
    ByVal assFullName As String, ByVal bFromGAC As Boolean)

        Me.AssemblyName = assName
        Me.AssemblyVersion = assVersion
        Me.AssemblyFullName = assFullName
        Me.FromGAC = bFromGAC
    End Sub

    ''' <summary>
    ''' Unlike CRAssemblyInfo, missing keys fall back to empty strings and False rather than
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            Me.AssemblyName = info.GetValue("AssemblyName", GetType(String))
        Catch ex As Exception
            Me.AssemblyName = ""
        End Try

        Try
            Me.AssemblyVersion = info.GetValue("AssemblyVersion", GetType(String))
        Catch ex As Exception
            Me.AssemblyVersion = ""
        End Try

        Try
            Me.AssemblyFullName = info.GetValue("AssemblyFullName", GetType(String))
        Catch ex As Exception
            Me.AssemblyFullName = ""
        End Try

        Try
            Me.FromGAC = info.GetValue("FromGAC", GetType(Boolean))
        Catch ex As Exception
            Me.FromGAC = False
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("AssemblyName", Me.AssemblyName)
        info.AddValue("AssemblyVersion", Me.AssemblyVersion)
        info.AddValue("AssemblyFullName", Me.AssemblyFullName)
        info.AddValue("FromGAC", Me.FromGAC)
    End Sub
End Class

''' <summary>
''' XmlInclude registers CRAssembly with XmlSerializer so the untyped InnerList items can be written
''' and read back.
''' </summary>
<Serializable(), System.Xml.Serialization.XmlInclude(GetType(CRAssembly))> _
Public Class CRAssemblyCollection
    Inherits CollectionBase

    ''' <summary>
    ''' Accepts any object but the CType throws InvalidCastException unless it is a CRAssembly (or
    ''' Nothing); a call with a CRAssembly-typed argument binds to the overload below instead.
    ''' </summary>
    Public Sub Add(ByVal Value As Object)
        Me.InnerList.Add(CType(Value, CRAssembly))
    End Sub

    Public Function Add(ByVal Value As CRAssembly) As CRAssembly           'this procedure allows return of assembly object added to collection
        Me.InnerList.Add(Value)
        Return Value
    End Function

    ''' <summary>
    ''' Returns the same number as CollectionBase.Count.
    ''' </summary>
    Public Function AssemblyCount() As Integer
        Return Me.InnerList.Count            'return count of collection
    End Function

    ''' <summary>
    ''' An index outside 0 to Count-1 throws ArgumentOutOfRangeException from the inner ArrayList.
    ''' </summary>
    Default Public Property Item(ByVal idx As Integer) As CRAssembly
        Get
            Return CType(Me.InnerList(idx), CRAssembly)
        End Get
        Set(ByVal Value As CRAssembly)
            Me.InnerList(idx) = Value
        End Set
    End Property

    ''' <summary>
    ''' Finds an entry by exact AssemblyName match; when several match, the last one scanned wins,
    ''' and the result is Nothing when none matches.
    ''' </summary>
    Public Function ItemData(ByVal Index As String) As CRAssembly
        Dim ass As CRAssembly, iret As Integer = -1, assr As CRAssembly
        For Each ass In Me.InnerList
            If ass.AssemblyName = Index Then iret = Me.InnerList.IndexOf(ass)
        Next ass
        If iret < 0 Then Return assr
        ass = CType(Me.InnerList(iret), CRAssembly)
        If Not ass Is Nothing Then
            Return ass
        End If
        Return assr
    End Function

    ''' <summary>
    ''' Lookup is by object identity, as CRAssembly does not override Equals; an object not in the
    ''' list gives index -1 and the indexer then throws.
    ''' </summary>
    Public Function ItemData(ByVal ass As CRAssembly) As CRAssembly
        Dim iidx As Integer = Me.InnerList.IndexOf(ass)
        Return CType(Me.InnerList(iidx), CRAssembly)
    End Function

    Public Function IndexOf(ByVal ass As CRAssembly) As Integer
        Dim iret As Integer = Me.InnerList.IndexOf(ass)
        Return iret
    End Function

    ''' <summary>
    ''' Removes the first occurrence of this exact object; nothing happens if it is absent.
    ''' </summary>
    Public Sub Remove(ByVal ass As CRAssembly)
        Me.InnerList.Remove(ass)
    End Sub

    ''' <summary>
    ''' Same name lookup as ItemData(String); returns the removed entry, or Nothing when no name
    ''' matched.
    ''' </summary>
    Public Function Remove(ByVal Index As String) As CRAssembly
        Dim ass As CRAssembly, iret As Integer = -1, assr As CRAssembly
        For Each ass In Me.InnerList
            If ass.AssemblyName = Index Then iret = Me.InnerList.IndexOf(ass)
        Next ass
        If iret < 0 Then Return assr
        ass = CType(Me.InnerList(iret), CRAssembly)
        If Not ass Is Nothing Then Me.InnerList.Remove(ass)
        Return ass
    End Function

    ''' <summary>
    ''' Removes by object reference after reading the slot, so if the same object sits at an earlier
    ''' index, that earlier one is removed instead.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        Dim ass As CRAssembly
        ass = CType(Me.InnerList(Index), CRAssembly)
        If Not ass Is Nothing Then Me.InnerList.Remove(ass)
    End Sub

End Class

''' <summary>
''' Owns the XML file named at construction: CreateNew seeds and writes it, LoadAssemblies reads it
''' into AssemblyCollection, WriteAssemblyFile saves the collection back. Each opens infile_stream
''' through GetLockedFileHandle and closes it with Cleanup.
''' </summary>
Public Class CRAssemblyFunctions

    Dim m_Filename As String
    Dim m_Assemblies As CRAssemblyCollection
    Dim m_FileTimeout As Integer
    Dim m_LastError As String
    ''' <summary>
    ''' Shared by GetLockedFileHandle, the read and write methods and Cleanup; only one file handle
    ''' is held at a time, so these methods must not overlap on one instance.
    ''' </summary>
    Dim infile_stream As FileStream

    ''' <summary>
    ''' The timeout counts one-second retries in GetLockedFileHandle; values below 30, including
    ''' zero or negatives, are raised to 30.
    ''' </summary>
    Public Sub New(ByVal filename As String, ByVal FileTimeout As Integer)
        m_Filename = filename
        m_Assemblies = Nothing

        If FileTimeout < 30 Then
            m_FileTimeout = 30
        Else : m_FileTimeout = FileTimeout
        End If
    End Sub

    Public ReadOnly Property LastError() As String
        Get
            Return m_LastError
        End Get
    End Property

    ''' <summary>
    ''' Safe to call repeatedly; it does nothing once the stream has been released.
    ''' </summary>
    Public Sub Cleanup()
        If Not (infile_stream Is Nothing) Then
            infile_stream.Close()
            infile_stream = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Replaces any in-memory collection with seven framework entries and writes them, overwriting
    ''' an existing file; the ServerPath argument is not used.
    ''' </summary>
    Public Function CreateNew(ByVal ServerPath As String) As Boolean

        m_LastError = ""
        Dim bOK As Boolean = True
        Try

            m_Assemblies = New CRAssemblyCollection

            Dim ass As CRAssembly

            ' These seven names match the ones CRAssemblyInfo's constructor appends to its
            ' FileNames list.
            ass = New CRAssembly("System", "1.0.5000.0", _
                        "System, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089", True)
            m_Assemblies.Add(ass)

            ass = New CRAssembly("System.Windows.Forms", "1.0.5000.0", _
                             "System.Windows.Forms, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089", True)
            m_Assemblies.Add(ass)

            ass = New CRAssembly("System.Drawing", "1.0.5000.0", _
                                    "System.Drawing, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", True)
            m_Assemblies.Add(ass)

            ass = New CRAssembly("System.Data", "1.0.5000.0", _
                                    "System.Data, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089", True)
            m_Assemblies.Add(ass)

            ass = New CRAssembly("System.Xml", "1.0.5000.0", _
                                    "System.Xml, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b77a5c561934e089", True)
            m_Assemblies.Add(ass)

            ass = New CRAssembly("System.Web", "1.0.5000.0", _
                                    "System.Web, Version=1.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", True)
            m_Assemblies.Add(ass)

            ass = New CRAssembly("Microsoft.VisualBasic", "7.0.5000.0", _
                                        "Microsoft.VisualBasic, Version=7.0.5000.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", True)
            m_Assemblies.Add(ass)

            ' WriteAssemblyFile leaves m_LastError set on failure, so the generic message below is
            ' used only when no specific one was recorded.
            Dim bWritten As Boolean = Me.WriteAssemblyFile()
            Me.Cleanup()
            ' Success requires both the return value of WriteAssemblyFile and the file
            ' existing afterwards.
            If Not bWritten OrElse Not File.Exists(m_Filename) Then
                If m_LastError = "" Then m_LastError = "Error Creating file"
                bOK = False
            End If
        Catch ex As Exception
            m_LastError = ex.Message
            bOK = False
        Finally
            Me.Cleanup()
        End Try
        Return bOK
    End Function

    Public ReadOnly Property Filename() As String
        Get
            Return m_Filename
        End Get
    End Property

    Public ReadOnly Property FileTimeout() As Integer
        Get
            Return Me.m_FileTimeout
        End Get
    End Property

    Public Property AssemblyCollection() As CRAssemblyCollection
        Get
            Return m_Assemblies
        End Get
        Set(ByVal Value As CRAssemblyCollection)
            m_Assemblies = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns True only when deserialization produced a collection; on any failure
    ''' AssemblyCollection is Nothing afterwards.
    ''' </summary>
    Public Function LoadAssemblies() As Boolean


        Dim bOK As Boolean = True
        m_Assemblies = Nothing
        Me.Cleanup()
        m_LastError = ""
        Try
            ' When the lock cannot be obtained within the timeout, m_Assemblies stays Nothing and
            ' m_LastError stays empty, so the Finally block reports False.
            If GetLockedFileHandle(FileMode.Open, FileAccess.Read) Then

                If Not (infile_stream Is Nothing) Then
                    Dim x As New System.Xml.Serialization.XmlSerializer(GetType(CRAssemblyCollection))
                    m_Assemblies = CType(x.Deserialize(infile_stream), CRAssemblyCollection)
                    bOK = True
                Else : bOK = False
                End If

            End If
        Catch ex As Exception
            m_LastError = ex.Message
            bOK = False
            m_Assemblies = Nothing
            Me.Cleanup()

        Finally
            ' The outcome is decided here: whatever the Try branch set, bOK ends up reflecting
            ' whether m_Assemblies is non-Nothing.
            If m_Assemblies Is Nothing Then
                bOK = False
                Me.Cleanup()
            Else : bOK = True
            End If

        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Serializes the current AssemblyCollection; a Nothing collection is written as whatever
    ''' XmlSerializer produces for a null root.
    ''' </summary>
    Public Function WriteAssemblyFile() As Boolean

        Dim bOK As Boolean = False
        m_LastError = ""
        Try
            Me.Cleanup()
            ' FileMode.Create truncates an existing file, so the previous contents are lost even
            ' if serialization then fails.
            If GetLockedFileHandle(FileMode.Create, FileAccess.Write) Then

                Dim x As New System.Xml.Serialization.XmlSerializer(GetType(CRAssemblyCollection))
                x.Serialize(infile_stream, m_Assemblies)
                bOK = True
            Else : bOK = False
            End If
        Catch ex As Exception
            m_LastError = ex.Message
            bOK = False
        Finally
            Me.Cleanup()
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Tries to open m_Filename with FileShare.None, retrying after a one-second sleep on each
    ''' failure; on success infile_stream holds the open handle that the caller must release with
    ''' Cleanup.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
        Dim bLoop As Boolean = True
        Dim nLoop As Integer
        Dim bRetVal As Boolean = False
        nLoop = 0
        While bLoop
            Try
                infile_stream = New FileStream(m_Filename, fm, fa, FileShare.None)
                bRetVal = True
                bLoop = False
            Catch ex As System.Exception
                infile_stream = Nothing
                bLoop = True
            Finally
                If bRetVal = False Then
                    nLoop = nLoop + 1
                    System.Threading.Thread.Sleep(1000)
                    ' With the minimum timeout of 30, failures raise nLoop from 1 to 31 and the
                    ' loop stops after the 31st, about 31 seconds of waiting.
                    If nLoop > m_FileTimeout Then bLoop = False
                Else
                    bLoop = False
                End If
            End Try
        End While

        If infile_stream Is Nothing Then bRetVal = False

        Return bRetVal
    End Function

    ''' <summary>
    ''' Polls for the file once a second for up to 31 misses before returning False; an exception
    ''' from File.Exists counts as a miss.
    ''' </summary>
    Private Function DoesFileExist() As Boolean
        Dim nTimeOut As Integer = 30
        Dim bLoop As Boolean = True
        Dim nLoop As Integer
        ' Assigning Nothing to a Boolean yields False, so the first pass starts from False.
        Dim bRetValue As Boolean = Nothing
        nLoop = 0
        While bLoop
            Try
                If System.IO.File.Exists(m_Filename) Then
                    bRetValue = True
                    bLoop = False
                Else
                    bRetValue = False
                    bLoop = True
                End If
            Catch ex As Exception
                bLoop = True
            Finally
                If bRetValue = False Then
                    nLoop += 1
                    System.Threading.Thread.Sleep(1000)
                    If nLoop > nTimeOut Then bLoop = False
                Else
                    bLoop = False
                End If
            End Try
        End While
        Return bRetValue
    End Function

End Class

#End Region

#Region " Crystal Reports Application Domain Class "

''' <summary>
''' Plain serializable record describing an application domain; CreatedOn is kept as text, and the
''' parameterless constructor leaves every field Nothing.
''' </summary>
<Serializable()> Public Class CRApplicationDomain
    Public m_FilePath As String
    Public m_ApplicationDomainName As String
    Public m_Version As String
    Public m_CreatedOn As String
    Public m_UserWhoCreated As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal FilePath As String, ByVal AppDomainName As String, ByVal Version As String, ByVal CreatedOn As String, _
    ByVal User As String)

        Me.m_FilePath = FilePath
        Me.m_ApplicationDomainName = AppDomainName
        Me.m_Version = Version
        Me.m_CreatedOn = CreatedOn
        Me.m_UserWhoCreated = User

    End Sub

End Class


#End Region
