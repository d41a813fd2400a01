Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO


<Serializable()> Public Class CRHashTable
    Implements System.Runtime.Serialization.ISerializable
    Public Enum HashTypes
        CaseSensitive
        CaseInSensitive
    End Enum

    ''' <summary>
    ''' Maps each row key to its CRHashRow. The parameterless constructor and Cleanup set it to
    ''' Nothing, so Count, Add, Clear, the lookups and the enumerator members throw until Initialize
    ''' builds a new table.
    ''' </summary>
    Private ht As Hashtable
    Dim htType As HashTypes
    ''' <summary>
    ''' The column schema. GetDataTable uses it to create columns, Add(hr) uses it to build keys,
    ''' and GetNewRow uses it to shape rows. GetLockedFileHandle declares a local FileStream with
    ''' the same name, which hides this field inside that method.
    ''' </summary>
    Dim fs As CRHashFileStructure
    Dim m_FilePath As String
    ''' <summary>
    ''' The cursor shared by InitEnumerator and GetNext. If the table changes between those calls,
    ''' the next MoveNext throws InvalidOperationException, as Hashtable enumerators do.
    ''' </summary>
    Dim myEnumerator As IDictionaryEnumerator
    ''' <summary>
    ''' The number of one-second retries GetLockedFileHandle makes before giving up on opening
    ''' FilePath.
    ''' </summary>
    Dim m_FileTimeout As Integer
    ''' <summary>
    ''' Set by GetDataTable, Write and Read. Write and Read clear it on entry, and on failure fill
    ''' it with the exception text.
    ''' </summary>
    Dim m_LastError As String

    ''' <summary>
    ''' Leaves the object without a table, so Initialize must run before any table member is used.
    ''' The FileStructure and FilePath are usually set as well.
    ''' </summary>
    Public Sub New()
        ht = Nothing
        fs = Nothing
        m_FilePath = ""
        htType = HashTypes.CaseSensitive
    End Sub

    ''' <summary>
    ''' Builds an object ready for use: an empty table with the chosen key comparison and the schema
    ''' used to build keys.
    ''' </summary>
    Public Sub New(ByVal HashType As HashTypes, ByVal iFs As CRHashFileStructure)
        htType = HashType
        Initialize(htType)
        fs = iFs
    End Sub

    ''' <summary>
    ''' BinaryFormatter calls this constructor through ISerializable. Each field is read in its own
    ''' Try, so a missing or unreadable entry leaves only that field at a fallback (ht and fs
    ''' Nothing, CaseSensitive, path Nothing, timeout 0) and the rest of the object still loads.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            If htType = HashTypes.CaseInSensitive Then
                ht = Collections.Specialized.CollectionsUtil.CreateCaseInsensitiveHashtable()
            Else
                ht = New Hashtable()
            End If
            ' The Hashtable read from the stream replaces the one created just above, and it
            ' brings its own serialized comparer with it.
            ht = CType(info.GetValue("ht", GetType(Hashtable)), Hashtable)
        Catch ex As System.Exception
            ht = Nothing
        End Try
        Try
            ' GetObjectData stores this as an Int32, and the cast turns it back into the enum.
            htType = CType(info.GetValue("htType", GetType(System.Int32)), HashTypes)
        Catch ex As System.Exception
            htType = HashTypes.CaseSensitive
        End Try
        Try
            fs = New CRHashFileStructure
            fs = CType(info.GetValue("fs", GetType(CRHashFileStructure)), CRHashFileStructure)
        Catch ex As System.Exception
            fs = Nothing
        End Try
        Try
            m_FilePath = CType(info.GetValue("m_FilePath", GetType(System.String)), String)
        Catch ex As System.Exception
            m_FilePath = Nothing
        End Try
        Try
            m_FileTimeout = CType(info.GetValue("m_FileTimeout", GetType(System.Int32)), Integer)
        Catch ex As System.Exception
            m_FileTimeout = 0
        End Try
    End Sub


    ''' <summary>
    ''' Writes the five fields under the exact names the deserialization constructor reads. The
    ''' enumerator and LastError are not stored, so a table returned by Read has no cursor and an
    ''' empty error.
    ''' </summary>
    Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("ht", ht)
        info.AddValue("htType", CInt(htType))
        info.AddValue("fs", fs)
        info.AddValue("m_FilePath", m_FilePath)
        info.AddValue("m_FileTimeout", m_FileTimeout)
    End Sub


    ''' <summary>
    ''' Drops the table, the schema and the cursor. Call Initialize and set FileStructure again
    ''' before reusing the object.
    ''' </summary>
    Public Sub Cleanup()
        ht = Nothing
        fs = Nothing
        myEnumerator = Nothing
    End Sub

    ''' <summary>
    ''' Closing releases the FileShare.None lock taken by GetLockedFileHandle, so later opens of the
    ''' same file can succeed. A Nothing stream, left when the lock was never obtained, is skipped.
    ''' </summary>
    Private Sub CleanupFileStream(ByVal fs As FileStream)
        If fs IsNot Nothing Then
            fs.Close()
            fs = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The file that Write and Read use. The overloads that take a path overwrite it, so the path
    ''' they set stays for later calls.
    ''' </summary>
    Public Property FilePath() As String
        Get
            Return m_FilePath
        End Get
        Set(ByVal Value As String)
            m_FilePath = Value
        End Set
    End Property

    ''' <summary>
    ''' Retry budget for file locking. For example, 3 allows up to four open attempts, each failure
    ''' followed by a one-second sleep, or about four seconds in all. Zero or a negative value
    ''' allows one attempt.
    ''' </summary>
    Public Property FileTimeout() As Integer
        Get
            Return m_FileTimeout
        End Get
        Set(ByVal Value As Integer)
            m_FileTimeout = Value
        End Set
    End Property

    Public ReadOnly Property LastError() As String
        Get
            Return m_LastError
        End Get
    End Property

    Public Property FileStructure() As CRHashFileStructure
        Get
            Return fs
        End Get
        Set(ByVal Value As CRHashFileStructure)
            fs = Value
        End Set
    End Property

    ' The number of Key/Value pairs in this Hashtable. 
    Public ReadOnly Property Count() As Long
        Get
            Return ht.Count
        End Get
    End Property

    ''' <summary>
    ''' Always replaces the current table, so any rows already stored are lost. CaseInSensitive
    ''' makes string keys that differ only in letter case count as the same key.
    ''' </summary>
    Public Sub Initialize(ByVal HashType As HashTypes)
        If HashType = HashTypes.CaseInSensitive Then
            ht = Collections.Specialized.CollectionsUtil.CreateCaseInsensitiveHashtable()
        Else
            ht = New Hashtable()
        End If
    End Sub

    ''' <summary>
    ''' Creates one DataColumn per schema entry, named by the upper-cased alias and typed by
    ''' GetDataGridType, then one DataRow per stored row. Rows come out in hash order, not in the
    ''' order they were added. The method returns Nothing when there is no schema, or when any step
    ''' throws, in which case LastError holds the message.
    ''' </summary>
    Public Function GetDataTable() As System.Data.DataTable
        Dim dt As System.Data.DataTable
        Dim dc As System.Data.DataColumn
        Dim dr As System.Data.DataRow
        Dim de As IDictionaryEnumerator
        Dim crhs As HashFileStructure
        Dim crhr As CRHashRow
        Try
            If fs Is Nothing Then Return Nothing
            dt = New System.Data.DataTable
            For Each crhs In fs
                dc = New System.Data.DataColumn(crhs.AliasColumnName.ToUpper)
                dc.DataType = GetDataGridType(crhs.Datatype)
                dt.Columns.Add(dc)
            Next
            de = ht.GetEnumerator
            ' A non-Nothing placeholder row gets the Do Until loop started. crhr becomes Nothing
            ' once the enumerator runs out, and that ends the loop.
            crhr = New CRHashRow(Nothing)
            Do Until crhr Is Nothing
                If Not de Is Nothing Then
                    If de.MoveNext() Then
                        crhr = CType(de.Value, CRHashRow)
                    Else
                        crhr = Nothing
                    End If
                End If
                If Not crhr Is Nothing Then
                    dr = dt.NewRow
                    For Each crhs In fs
                        ' Column throws when a stored row has no column with this alias, and
                        ' DataRow throws when a value can't convert to the column type. Either one
                        ' sends control to the Catch, so the whole table comes back as Nothing.
                        dr(crhs.AliasColumnName.ToUpper) = crhr.Column(crhs.AliasColumnName)
                    Next
                    dt.Rows.Add(dr)
                End If
            Loop
        Catch ex As System.Exception
            m_LastError = ex.Message
            dt = Nothing
        Finally
            de = Nothing
            dr = Nothing
            dc = Nothing
            crhs = Nothing
        End Try
        Return dt
    End Function

    '********************************************************
    'Routine to convert from crHash ODBC Type to VB .NET type
    '********************************************************
    Private Function GetDataGridType(ByVal s As String) As Type
        ' Turns the schema's type name into a DataColumn type. DateTime maps to String, so date
        ' text is kept as written, and Number maps to Integer. Any name not listed, including one
        ' with different letter case, falls back to String.
        Select Case s
            Case "BigInt"
                Return GetType(Long)
            Case "Boolean"
                Return GetType(Boolean)
            Case "Char"
                Return GetType(String)
            Case "String"
                Return GetType(String)
            Case "DateTime"
                Return GetType(String)
            Case "Decimal"
                Return GetType(Decimal)
            Case "Double"
                Return GetType(Double)
            Case "Integer"
                Return GetType(Integer)
            Case "Number"
                Return GetType(Integer)
            Case "SmallInt"
                Return GetType(Short)
            Case "Varchar"
                Return GetType(String)
            Case Else
                Return GetType(String)
        End Select
    End Function

    ''' <summary>
    ''' The key is built from the row's key columns, following fs. Returns False only when that key
    ''' is Nothing or empty, for example when no column is marked IsKey.
    ''' </summary>
    Public Function Add(ByVal hr As CRHashRow) As Boolean
        Dim key As String
        Dim bKeyIsOK As Boolean = True
        key = hr.BuildKey(fs)
        If Not key Is Nothing And key <> "" Then
            ' Adds are serialized on the table's SyncRoot. A duplicate key makes Hashtable.Add
            ' throw ArgumentException, which is caught, so the row stored first keeps the key and
            ' the method still returns True.
            SyncLock ht.SyncRoot
                Try
                    ht.Add(key, hr)
                Catch ex As ArgumentException
                    bKeyIsOK = True
                End Try
            End SyncLock
        Else
            bKeyIsOK = False
        End If
        Return bKeyIsOK
    End Function

    ' Adds an element with the specified key and value into the Hashtable. 
    Public Function Add(ByVal Key As Object, ByVal Value As CRHashRow) As Boolean
        Dim bKeyIsOK As Boolean = True
        SyncLock ht.SyncRoot
            Try
                ' Monitor locks are re-entrant, so taking the same SyncRoot again on the same
                ' thread does not block.
                SyncLock ht.SyncRoot
                    ht.Add(Key, Value)
                End SyncLock
            Catch exArg As ArgumentException
                bKeyIsOK = True
            Catch ex As Exception
                bKeyIsOK = False
            End Try
        End SyncLock
        Return bKeyIsOK
    End Function

    ' Removes all elements from the Hashtable. 
    Public Sub Clear()
        ' Clearing under SyncRoot keeps it from running at the same time as Add. The schema, path
        ' and cursor are left as they are.
        SyncLock ht.SyncRoot
            ht.Clear()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Uses the table's comparer, so in CaseInSensitive mode the string "abc" finds a row stored
    ''' under "ABC".
    ''' </summary>
    Public Function DoesKeyExist(ByVal Key As Object) As Boolean
        Return ht.Contains(Key)
    End Function

    ''' <summary>
    ''' Returns Nothing for a key that is not present, and throws for a Nothing key.
    ''' </summary>
    Public Function KeyRow(ByVal Key As Object) As CRHashRow
        Return CType(ht(Key), CRHashRow)
    End Function

    ''' <summary>
    ''' Delegates to Add(Key, Value), so an existing key keeps its old row instead of being
    ''' overwritten.
    ''' </summary>
    Public Function Insert(ByVal Key As Object, ByVal Value As CRHashRow) As Boolean
        Return Add(Key, Value)
    End Function


    ''' <summary>
    ''' Replaces the row only when the key is already present and returns False otherwise. This path
    ''' does not take the SyncRoot lock that Add uses.
    ''' </summary>
    Public Function UpdateOnly(ByVal Key As Object, ByVal Value As CRHashRow) As Boolean
        Dim bKeyIsOK As Boolean
        If ht.Contains(Key) Then
            ht(Key) = Value
            bKeyIsOK = True
        Else
            bKeyIsOK = False
        End If
        Return bKeyIsOK
    End Function

    ''' <summary>
    ''' Overwrites an existing key, and for a new key goes through Add. It returns True in every
    ''' case, even when Add rejects the entry.
    ''' </summary>
    Public Function UpdateOrInsert(ByVal Key As Object, ByVal Value As CRHashRow) As Boolean
        Dim bKeyIsOK As Boolean
        If ht.Contains(Key) Then
            ht(Key) = Value
            bKeyIsOK = True
        Else
            Call Add(Key, Value)
            bKeyIsOK = True
        End If
        Return bKeyIsOK
    End Function

    ''' <summary>
    ''' Removal is decided by the key alone. The method returns True only when a row was present and
    ''' removed.
    ''' </summary>
    Public Function DeleteOnKeyMatch(ByVal Key As Object, ByVal Value As CRHashRow) As Boolean
        Dim bOK As Boolean
        If ht.Contains(Key) Then
            ht.Remove(Key)
            bOK = True
        Else
            bOK = False
        End If
        Return bOK
    End Function

    Public Function GetNewRow() As CRHashRow
        ' The new row has one column per schema entry, in schema order, each with the value
        ' Nothing. With no schema, the row is empty.
        Return New CRHashRow(fs)
    End Function

    ''' <summary>
    ''' Must be called before GetNext, and calling it again restarts the walk from the first row in
    ''' hash order.
    ''' </summary>
    Public Function InitEnumerator()
        myEnumerator = ht.GetEnumerator()
    End Function

    ''' <summary>
    ''' Returns rows one at a time in hash order and Nothing once they run out. If InitEnumerator
    ''' was never called, the function ends without assigning a result, so it also yields Nothing.
    ''' </summary>
    Public Function GetNext() As CRHashRow
        If Not myEnumerator Is Nothing Then
            If myEnumerator.MoveNext() Then
                Return CType(myEnumerator.Value, CRHashRow)
            Else
                Return Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' Serializes this whole object through GetObjectData into FilePath, creating or truncating the
    ''' file while holding an exclusive lock. If the lock can't be obtained within FileTimeout, it
    ''' returns False and leaves LastError empty. On an exception, LastError gets the message, the
    ''' inner message and the stack trace joined by CR LF.
    ''' </summary>
    Public Function Write() As Boolean
        Dim serializationStream As FileStream
        Dim binFormatter As BinaryFormatter
        Dim stackTrace As String
        Dim ex_message As String
        m_LastError = ""
        Write = True
        Try
            Dim hTable As CRHashTable = Me
            serializationStream = GetLockedFileHandle(FileMode.Create, FileAccess.Write)
            If Not serializationStream Is Nothing Then
                binFormatter = New BinaryFormatter()
                binFormatter.Serialize(serializationStream, hTable)
            Else
                Return False
            End If
        Catch ex As System.Exception
            Write = False
            m_LastError = ex.Message
            stackTrace = ""
            ex_message = ""
            If Not ex.InnerException Is Nothing Then
                If Not ex.InnerException.Message Is Nothing Then
                    stackTrace = ex.InnerException.Message
                End If
            End If

            If Not ex.StackTrace Is Nothing Then
                ex_message = ex.StackTrace
            End If
            m_LastError = m_LastError & vbCr & vbLf & stackTrace & vbCr & vbLf & ex_message
        Finally
            ' Runs on every path, including the early Return False, and closes the stream so the
            ' lock is released.
            CleanupFileStream(serializationStream)
        End Try
    End Function

    Public Function Write(ByVal sFilePath As String)
        ' The path is kept in FilePath, so later calls to Write() or Read() without a path use it
        ' too.
        m_FilePath = sFilePath
        Return Write()
    End Function

    ''' <summary>
    ''' Deserializes a new CRHashTable from FilePath and returns it, leaving this instance
    ''' unchanged, so the caller must use the returned object. A missing file returns Nothing with a
    ''' message in LastError. Lock timeouts and exceptions also return Nothing.
    ''' </summary>
    Public Function Read() As CRHashTable
        Dim myDeserial As CRHashTable
        Dim serializationStream As FileStream
        Dim binFormatter As BinaryFormatter
        Dim stackTrace As String
        Dim ex_message As String
        m_LastError = ""
        Try
            If File.Exists(m_FilePath) = False Then
                m_LastError = "HashTable File does not exist"
                Return Nothing
            End If
            serializationStream = GetLockedFileHandle(FileMode.Open, FileAccess.Read)
            If Not serializationStream Is Nothing Then
                binFormatter = New BinaryFormatter()

                'new line to handle Version differences in Serialiable objects
                binFormatter.Binder = New CRHashTableBinder()

                myDeserial = CType(binFormatter.Deserialize(serializationStream), CRHashTable)
                Return myDeserial
            Else
                Return Nothing
            End If
        Catch ex As System.Exception
            myDeserial = Nothing
            m_LastError = ex.Message
            stackTrace = ""
            ex_message = ""
            If Not ex.InnerException Is Nothing Then
                If Not ex.InnerException.Message Is Nothing Then
                    stackTrace = ex.InnerException.Message
                End If
            End If

            If Not ex.StackTrace Is Nothing Then
                ex_message = ex.StackTrace
            End If
            m_LastError = m_LastError & vbCr & vbLf & stackTrace & vbCr & vbLf & ex_message
        Finally
            CleanupFileStream(serializationStream)
        End Try
        Return Nothing
    End Function

    Public Function Read(ByVal sFilePath As String) As CRHashTable
        ' Like Write(sFilePath), this leaves the path stored in FilePath.
        m_FilePath = sFilePath
        Return Read()
    End Function

    ''' <summary>
    ''' Keeps trying to open the file exclusively until it succeeds or the retry budget runs out,
    ''' and returns Nothing on timeout. With FileTimeout set to 2: first failure, counter 1, sleep;
    ''' second, counter 2, sleep; third, counter 3, sleep, and 3 &gt; 2 stops. That is three
    ''' attempts and three seconds.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As FileStream
        Dim bTryAgain As Boolean = True
        Dim counter As Integer
        Dim fs As FileStream
        Dim bGotHandle As Boolean = False
        counter = 0
        While bTryAgain = True
            Try
                ' FileShare.None keeps every other open of the file out, whether from this process
                ' or another, until CleanupFileStream closes it. Every kind of failure, not only a
                ' sharing conflict, is retried the same way.
                fs = New FileStream(m_FilePath, fm, fa, FileShare.None)
                bGotHandle = True
                bTryAgain = False
            Catch ex As System.Exception
                fs = Nothing
                bTryAgain = True
            Finally
                If bGotHandle = False Then
                    counter = counter + 1
                    System.Threading.Thread.Sleep(1000)
                    If counter > m_FileTimeout Then
                        bTryAgain = False
                    End If
                Else
                    bTryAgain = False
                End If
            End Try
        End While
        If fs Is Nothing Then bGotHandle = False
        Return fs
    End Function
End Class


''' <summary>
''' Used by Read to match stored type names to types loaded now by their last name segment alone.
''' Assembly names and versions are ignored, so data written by another build of these types can
''' still bind.
''' </summary>
Public NotInheritable Class CRHashTableBinder
    Inherits System.Runtime.Serialization.SerializationBinder

    ' The binder implementation is based on how you deserialize the object.
    Public Overloads Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        Dim m_assemblyDate As String
        Dim m_self_version As String = System.AppDomain.CurrentDomain.FriendlyName
        If InStr(m_self_version, ".") > 0 Then m_assemblyDate = m_self_version.Substring(0, InStr(m_self_version, ".") - 1)

        ' The framework collection types stored inside the table are resolved directly instead of
        ' by the name search below.
        If typeName = "System.Collections.Hashtable" Then
            Return Type.GetType("System.Collections.Hashtable")
        ElseIf typeName = "System.Collections.ArrayList" Then
            Return Type.GetType("System.Collections.ArrayList")
        Else
            Dim sType As String
            Dim t() As String
            Dim s As String
            ' The name is cut down in two passes so mixed separators reduce to the last segment.
            ' For example, "A.B+C" splits on '.' into "B+C", and the second pass splits on '+'
            ' into "C".
            If InStr(typeName, ".") > 0 Then
                t = typeName.Split(".".ToCharArray)
                s = t(t.GetUpperBound(0))
            ElseIf InStr(typeName, "+") > 0 Then
                t = typeName.Split("+".ToCharArray)
                s = t(t.GetUpperBound(0))
            End If
            If InStr(s, ".") > 0 Then
                t = s.Split(".".ToCharArray)
                s = t(t.GetUpperBound(0))
            ElseIf InStr(s, "+") > 0 Then
                t = s.Split("+".ToCharArray)
                s = t(t.GetUpperBound(0))
            End If

            sType = Nothing
            sType = GetCRHashType(s)
            ' When no loaded type matches, the function returns Nothing, and as a
            ' SerializationBinder that lets the formatter resolve the type in its usual way.
            If Not sType Is Nothing Then
                Return Type.GetType(sType)
            End If
        End If
    End Function

    ''' <summary>
    ''' Scans every non-dynamic assembly loaded in the AppDomain. A type is a candidate when its
    ''' FullName contains sLike, but it counts only when a whole '.' or '+' segment equals sLike, so
    ''' "Row" does not match "CRHashRow". A later match replaces an earlier one.
    ''' </summary>
    Private Function GetCRHashType(ByVal sLike As String) As String
        Dim assem As System.Reflection.Assembly
        Dim curAssembly As System.Reflection.Assembly() = System.AppDomain.CurrentDomain.GetAssemblies()
        Dim t As Type
        Dim myString() As String
        Dim theString() As String, aString As String
        Dim sType As String = Nothing
        For Each assem In curAssembly
            If assem.IsDynamic Then Continue For
            For Each t In assem.GetTypes
                If InStr(t.FullName, sLike) > 0 Then
                    myString = t.FullName.Split(".".ToCharArray)
                    theString = t.FullName.Split("+".ToCharArray)
                    For Each aString In myString
                        If aString = sLike Then
                            sType = t.FullName
                            Exit For
                        End If
                    Next
                    If sType Is Nothing Then
                        For Each aString In theString
                            If aString = sLike Then
                                sType = t.FullName
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        Next
        Return sType
    End Function
End Class

''' <summary>
''' An ordered list of CRHashColumn entries, usually built from a CRHashFileStructure. Lookups by
''' alias compare exactly, with case sensitivity, and scan the whole list.
''' </summary>
<Serializable()> Public Class CRHashRow
    Inherits CollectionBase
    Public Sub New(ByVal crFs As CRHashFileStructure)
        Dim hfs As HashFileStructure
        Dim crHC As CRHashColumn
        If crFs Is Nothing Then
            Return
        End If
        ' Columns follow the schema order, which is the order BuildKey and GetDataTable rely on.
        For Each hfs In crFs
            crHC = New CRHashColumn(hfs)
            crHC.Value = Nothing
            InnerList.Add(crHC)
        Next
    End Sub

    Public Function Add(ByVal Value As CRHashColumn) As Object
        InnerList.Add(Value)
    End Function

    Public Function Add(ByVal Fs As HashFileStructure, ByVal Value As Object) As Object
        Dim cc As CRHashColumn
        cc = New CRHashColumn(Fs)
        cc.Value = Value
        InnerList.Add(cc)
    End Function

    Public Function ColumnCount() As Integer
        Return InnerList.Count
    End Function

    Public Function Item(ByVal Index As Integer) As CRHashColumn
        Return CType(InnerList.Item(Index), CRHashColumn)
    End Function

    ''' <summary>
    ''' If several columns share an alias, the last one wins. Returns Nothing when none matches.
    ''' </summary>
    Public Function Item(ByVal Index As String) As CRHashColumn
        Dim riValue As Integer = -1
        Dim s As CRHashColumn
        Dim cc As CRHashColumn
        For Each s In InnerList
            If s.ColumnDef.AliasColumnName = Index Then
                riValue = InnerList.IndexOf(s)
            End If
        Next
        If riValue < 0 Then Return Nothing
        cc = CType(InnerList.Item(riValue), CRHashColumn)
        If Not cc Is Nothing Then
            Return cc
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Throws NullReferenceException when no column has this alias, because Item returns Nothing.
    ''' </summary>
    Public Function Column(ByVal Index As String) As Object
        Return Item(Index).GetValue
    End Function

    Public Function IndexOf(ByVal ColumnName As String) As Integer
        Dim Index As Integer = -1
        Dim s As CRHashColumn
        For Each s In InnerList
            If s.ColumnDef.AliasColumnName = ColumnName Then
                Index = InnerList.IndexOf(s)
            End If
        Next
        Return Index
    End Function

    ''' <summary>
    ''' Sets the value of the last column whose alias matches. Returns False, leaving the row
    ''' unchanged, when no alias matches.
    ''' </summary>
    Public Function SetValue(ByVal ColumnName As String, ByVal Value As Object) As Boolean
        Dim Index As Integer = -1
        SetValue = False
        Dim HC As CRHashColumn
        For Each HC In InnerList
            If HC.ColumnDef.AliasColumnName = ColumnName Then
                Index = InnerList.IndexOf(HC)
            End If
        Next
        HC = Nothing
        If Index >= 0 Then
            HC = CType(InnerList.Item(Index), CRHashColumn)
            HC.Value = Value
            InnerList.Item(Index) = HC
            Return True
        End If
    End Function

    Public Sub Remove(ByVal str As CRHashColumn)
        InnerList.Remove(str)
    End Sub

    ''' <summary>
    ''' Finds the last column with a matching alias and removes that column object. Returns False
    ''' when there is no match.
    ''' </summary>
    Public Function Remove(ByVal ColumnName As String) As Boolean
        Dim Index As Integer = -1
        Remove = False
        Dim s As CRHashColumn
        For Each s In InnerList
            If s.ColumnDef.AliasColumnName = ColumnName Then
                Index = InnerList.IndexOf(s)
            End If
        Next
        If Index < 0 Then
            Remove = False
        Else
            s = CType(InnerList.Item(Index), CRHashColumn)
            If Not s Is Nothing Then
                InnerList.Remove(s)
                Remove = True
            End If
        End If
    End Function

    ''' <summary>
    ''' An index outside the list throws ArgumentOutOfRangeException instead of returning False.
    ''' </summary>
    Public Function Remove(ByVal Index As Integer) As Boolean
        Remove = False
        Dim s As CRHashColumn
        s = CType(InnerList.Item(Index), CRHashColumn)
        If Not s Is Nothing Then
            InnerList.RemoveAt(Index)
            Remove = True
        End If
    End Function

    ''' <summary>
    ''' Concatenates the string form of every key column in schema order, with no separator. For
    ''' example, Id=12 and Code="AB" give "12AB". A schema with no key columns gives "", which
    ''' Add(hr) rejects.
    ''' </summary>
    Public Function BuildKey(ByVal crFs As CRHashFileStructure) As String
        Dim key As String
        key = ""
        Dim fs As HashFileStructure
        For Each fs In crFs
            If fs.IsKey = True Then
                key = key & ConvertValueToString(Item(fs.AliasColumnName).GetValue, fs)
            End If
        Next
        Return key
    End Function

    Public Function ConvertValueToString(ByVal Value As Object, ByVal fs As HashFileStructure) As String
        ' Numeric and Boolean values are trimmed, so an Integer " 42 " becomes "42", while Char,
        ' String, Varchar and DateTime keep their spaces as part of the key. A Nothing value gives
        ' "" for BigInt, because Trim() accepts Nothing, but the .Trim calls throw on Nothing.
        Select Case fs.Datatype
            Case "BigInt"
                Return Trim(CType(Value, String))
            Case "Boolean"
                Return CType(Value, String).Trim
            Case "Char"
                Return CType(Value, String)
            Case "String"
                Return CType(Value, String)
            Case "DateTime"
                Return CType(Value, String)
            Case "Decimal"
                Return CType(Value, String).Trim
            Case "Double"
                Return CType(Value, String).Trim
            Case "Integer"
                Return CType(Value, String).Trim
            Case "Number"
                Return CType(Value, String).Trim
            Case "SmallInt"
                Return CType(Value, String).Trim
            Case "Varchar"
                Return CType(Value, String)
            Case Else
                Return CType(Value, String)
        End Select
    End Function
End Class
