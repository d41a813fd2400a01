' Serializable data carriers for directory listings, error details, progress reports, job and
' cache transfers, file contents and compiler diagnostics, most of them plain field bags whose
' constructors replace Nothing with empty strings or fixed defaults. CRServerDirectoryInfo reads
' one directory when it is constructed and sorts the entries with the two comparer classes.
' DownloadFileObject copies whole files into and out of MemoryStream objects, recording failures
' in LastError instead of throwing. CRCompilerErrorCollection copies CodeDom compiler errors into
' CRCompilerError items, which serialize themselves field by field.
Imports System.IO
Imports CREncryption.CREncryptionStuff
Imports CRHash.CRHashTables.CRHashTable
Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports System.Drawing
Imports CRText


''' <summary>
''' Holds a one-time snapshot of a directory; nothing refreshes it after construction.
''' </summary>
<Serializable()> Public Class CRServerDirectoryInfo

    Public ServerDrives() As String
    Private vServerDirectories As DirectoryInfo()
    Private vServerFiles As FileInfo()
    Private vDir As DirectoryInfo
    Private vFile As FileInfo
    Public ServerDirectories As ArrayList
    Public ServerFiles As ArrayList
    Private oFS As DirectoryInfo

    ''' <summary>
    ''' ServerDrives is filled before the Try, so it keeps its value even when reading the directory
    ''' fails; on that failure both lists are Nothing rather than empty, so callers must test for
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal FullPath As String)
        oFS = New IO.DirectoryInfo(FullPath)
        ServerDrives = IO.Directory.GetLogicalDrives
        Try
            vServerDirectories = oFS.GetDirectories
            vServerFiles = oFS.GetFiles
            ServerDirectories = New ArrayList

            For Each vDir In vServerDirectories
                ServerDirectories.Add(vDir)
            Next
            ' String.CompareTo is culture-sensitive, so the order follows the current culture
            ' rather than raw character codes; as all entries share one parent, this amounts to
            ' ordering by name.
            ServerDirectories.Sort(New CompareDirectoryNames)

            ServerFiles = New ArrayList

            For Each vFile In vServerFiles
                ServerFiles.Add(vFile)
            Next
            ServerFiles.Sort(New CompareFileNames)

        Catch ex As Exception
            ' If GetDirectories or GetFiles throws, for example on a missing or inaccessible path,
            ' every list is cleared, including any directory list already built, so no partial
            ' listing is left behind.
            vServerDirectories = Nothing
            vServerFiles = Nothing
            ServerFiles = Nothing
            ServerDirectories = Nothing
        End Try
    End Sub

End Class

''' <summary>
''' Comparer for ArrayList.Sort; both arguments are cast to DirectoryInfo, so the list must hold
''' only DirectoryInfo items or the sort throws InvalidCastException.
''' </summary>
Public Class CompareDirectoryNames
    Implements IComparer
    Public Function IComparer_Compare(ByVal x As Object, ByVal y As Object) As Integer _
    Implements IComparer.Compare
            Return DirectCast(x, DirectoryInfo).FullName.CompareTo(DirectCast(y, DirectoryInfo).FullName)
        End Function 'Compare
    End Class

''' <summary>
''' Same full-path ordering as CompareDirectoryNames, but for FileInfo items only.
''' </summary>
Public Class CompareFileNames
    Implements IComparer
    Public Function IComparer_Compare(ByVal x As Object, ByVal y As Object) As Integer _
    Implements IComparer.Compare
        Return DirectCast(x, FileInfo).FullName.CompareTo(DirectCast(y, FileInfo).FullName)
    End Function 'Compare
End Class

<Serializable()> Public Class CRSampleTextFile

    Public sFileName As String, eEncoding As System.Text.Encoding, lNumRecords As Long

End Class


<Serializable()> Public Class CRServerError
    Public ErrorCode As Short
    Public ErrorMessage, FromServerFunction, AttemptingWhat, OtherInfo As String

    Public Sub New()
        ' Assigning Nothing to a Short sets it to 0.
        ErrorCode = Nothing
        ErrorMessage = ""
        FromServerFunction = ""
        AttemptingWhat = ""
        OtherInfo = ""
    End Sub

End Class

<Serializable()> Public Class CRUpdateProgress
    Public Message As String = ""
    Public ProgressPercent As Integer = 0
    Public StatusType As StatusTypes = StatusTypes.Initializing
    ''' <summary>
    ''' Finished, Complete, Completed and ImportCompleted all equal 3, so a test against any of them
    ''' matches the same state; ToString on 3 may return any one of these names.
    ''' </summary>
    Public Enum StatusTypes
        Initializing = 0
        Running = 1
        Aborted = 2
        Finished = 3
        Complete = 3
        Completed = 3
        ImportCompleted = 3
    End Enum
End Class

<Serializable()> Public Class CRImportTableMetaDataList
    Public TableList As ArrayList = Nothing
    Public DataType As String = ""
    Public ConnString As String = ""
    Public SaveToPath As String = ""
    Public AppDomainName As String = ""
    Public UseFullCanonicalNaming As Boolean = True
End Class

<Serializable()> Public Class RemoteDesignObject

    Public FilePath, JobType As String
    Public MemStream As MemoryStream
    Public JobName, AppDomainName As String
    Public SaveAsFromJobPath As String
    Public SaveAsFromDesignName As String
    Public SaveAsFromAppDomain As String
    Public SaveAsFlag As Boolean

    Public Sub New()
        FilePath = ""
        JobType = "Job"
        MemStream = Nothing
        AppDomainName = ""
        SaveAsFromJobPath = ""
        SaveAsFromDesignName = ""
        SaveAsFromAppDomain = ""
        SaveAsFlag = False
    End Sub
    
End Class

<Serializable()> Public Class RemoteCacheObject
    Public CacheFile, ExeFile As String, RunJobFlag As Boolean, JobControlFile, JobStatusFile, JobStatisticsFile As String
    Public DesignName, CachePath As String
    Public MemStream As MemoryStream
    Public IsComplete As Boolean
    ''' <summary>
    ''' With the constructor defaults the block range starts at 1 and ends at 500, while BlockSize
    ''' and CurrentTotal start at 0.
    ''' </summary>
    Public CurrentTotal, BlockStart, BlockEnd, BlockSize As Long
    ''' <summary>
    ''' Declared as Object, so the default 600 is held as a boxed Integer and readers must convert
    ''' it before doing arithmetic.
    ''' </summary>
    Public TimeoutInSeconds As Object
    Public TimeoutFlag As Boolean
    Public JobAbortedFlag As Boolean

    Public Sub New()
        CacheFile = ""
        ExeFile = ""
        RunJobFlag = True
        JobControlFile = ""
        JobStatusFile = ""
        JobStatisticsFile = ""
        DesignName = ""
        CachePath = ""
        MemStream = Nothing
        IsComplete = False
        CurrentTotal = 0
        BlockStart = 1
        BlockEnd = 500
        TimeoutInSeconds = 600
        TimeoutFlag = False
        JobAbortedFlag = False
    End Sub

End Class

<Serializable()> Public Class UploadCompiledJob

    Public AppDomain, JobName, JobType, FilePath, CompiledFilePath As String, CompileAsEXE As Boolean, MemStream As MemoryStream, AppDomainPath As String

    Public Sub New()
        AppDomain = ""
        AppDomainPath = ""
        FilePath = ""
        JobName = ""
        JobType = "Job"
        CompiledFilePath = ""
        CompileAsEXE = True
        MemStream = Nothing
    End Sub

End Class

''' <summary>
''' Unlike the classes around it, this one has no Serializable attribute, so the runtime serializers
''' used for the others will reject it.
''' </summary>
Public Class FileMoveObject
    Public FromFile, ToFile As String
    Public Sub New(ByVal sFromFile As String, ByVal sToFile As String)
        FromFile = sFromFile
        ToFile = sToFile
    End Sub
End Class

<Serializable()> Public Class DownloadFileObject
    Public FileName As String, LastError As String, MemStream As MemoryStream

    Public Sub New()
        FileName = ""
        MemStream = Nothing
        LastError = ""
    End Sub

    ''' <summary>
    ''' Returns Nothing without setting LastError when the file is missing, and Nothing with
    ''' LastError set when reading fails. The buffer is sized to the file: a 1,024-byte file gives
    ''' ReDim(1023), which is 1,024 elements; an empty file gives ReDim(-1), an empty array; a file
    ''' over Integer.MaxValue bytes makes CInt overflow, and the catch handles that.
    ''' </summary>
    Function ReadFileIntoMemoryStream(ByVal FilePath As String) As MemoryStream
        If Not File.Exists(FilePath) Then
            Return Nothing
        End If

        Dim bytImageData() As Byte
        Dim fs As System.IO.FileStream

        Try
            fs = New System.IO.FileStream(FilePath, FileMode.Open, FileAccess.Read)
            ReDim bytImageData(CInt(fs.Length - 1))
            fs.Read(bytImageData, 0, bytImageData.Length)
            ' A MemoryStream built over an existing array cannot grow, so writes past the file's
            ' original length will fail.
            Dim mems As MemoryStream = New MemoryStream(bytImageData)
            fs.Close()
            Return mems

        Catch ex As Exception
            LastError = ex.Message
            ' fs is still Nothing if the FileStream constructor itself threw, hence the check
            ' before closing.
            If Not fs Is Nothing Then
                fs.Close()
            End If
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Does nothing when ms is Nothing. WriteTo writes the stream's whole buffer whatever its
    ''' current Position, so the file receives every byte even after the stream has been read.
    ''' Failures are stored in LastError, not thrown.
    ''' </summary>
    Public Sub DumpMemoryStreamToFile(ByVal sFullPath As String, ByVal ms As MemoryStream)
        Dim fs As System.IO.FileStream

        Try
            If Not ms Is Nothing Then
                If File.Exists(sFullPath) Then
                    Try
                        ' A failed delete is ignored because FileMode.Create truncates an existing
                        ' file anyway; if the file is locked, the FileStream constructor fails and
                        ' the outer catch records the error.
                        File.Delete(sFullPath)
                    Catch ex As Exception
                        'dont error o.0
                    End Try
                End If
                fs = New System.IO.FileStream(sFullPath, IO.FileMode.Create)
                ms.WriteTo(fs)
                If Not fs Is Nothing Then
                    fs.Flush()
                    fs.Close()
                    fs = Nothing
                End If
            End If
        Catch ex As Exception
            LastError = ex.Message
            If Not fs Is Nothing Then
                fs.Close()
            End If
        End Try
    End Sub

End Class

<Serializable()> Public Class CompilationReturnObject
    Public Output As String
    Public CompileErrors As CRCompilerErrorCollection
    Public AdditionalMessages As String
    Public Status As String
    Public TheCode As String
    Public JobName As String

    Public Sub New()
        JobName = ""
        Output = ""
        CompileErrors = Nothing
        AdditionalMessages = ""
        Status = ""
        TheCode = ""
    End Sub


End Class

<Serializable()> Public Class JobValidationInfo

    ''' <summary>
    ''' UniqueId is the only field the constructor leaves unset, so it starts as Nothing rather than
    ''' an empty string.
    ''' </summary>
    Public JobName, JobFilename As String, AppDomain As String, AppDomainPath As String, CodeStoreItems As Object, CurrentStatus As String, FileExists As Boolean
    Public Parameters, JobWorld As Object

    Public VBImports, CSImports As String
    Public UniqueId As String

    Public Sub New()
        JobName = ""
        JobFilename = ""
        AppDomain = ""
        AppDomainPath = ""
        CodeStoreItems = Nothing
        CurrentStatus = ""
        FileExists = False
        Parameters = Nothing
        JobWorld = Nothing
        VBImports = ""
        CSImports = ""
    End Sub



End Class

''' <summary>
''' Has no constructor, so its strings start as Nothing and its enum and numeric fields start at
''' zero.
''' </summary>
<Serializable()>
Public Class GenericDataObject
    Public Fs As Object, TypeName, FilePath, ConnectString, SQL As String
    Public EOFMarker As CRTextFiles.CRTextClass.EOFMarkers, FileTimeout As Integer, FirstRecordIsHeadings As Boolean
    Public TextDelimiter As CRTextFiles.CRTextClass.DelimiterTypes, TextDelimiterOther As Integer, TextEncoding As System.Text.Encoding
    Public TextLayout As CRTextFiles.CRTextClass.LayoutTypes, StringsWrappedIn As Boolean, StringsWrappedInChar As Integer
    Public KeyCase As HashTypes
End Class
#Region "CodeDom"
''' <summary>
''' Controls its own serialization: GetObjectData writes seven named values, and the matching
''' constructor reads them back.
''' </summary>
<Serializable()>
Public Class CRCompilerError : Implements ISerializable
    Public ErrorText As String = ""
    Public IsWarning As Boolean = False
    Public Column As Integer = 0
    Public Line As Integer = 0
    Public FileName As String = ""
    Public ErrorNumber As String = ""
    Public IsOtherError As Boolean = False

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each value is read in its own Try, so a missing or mistyped entry falls back to its default
    ''' instead of failing the whole object.
    ''' </summary>
    Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Try
            ErrorText = CStr(info.GetValue("ErrorText", GetType(String)))
        Catch ex As Exception
            ErrorText = ""
        End Try
        Try
            IsWarning = CBool(info.GetValue("IsWarning", GetType(Boolean)))
        Catch ex As Exception
            IsWarning = False
        End Try
        Try
            Column = CInt(info.GetValue("Column", GetType(Integer)))
        Catch ex As Exception
            Column = 0
        End Try
        Try
            Line = CInt(info.GetValue("Line", GetType(Integer)))
        Catch ex As Exception
            Line = 0
        End Try
        Try
            FileName = CStr(info.GetValue("FileName", GetType(String)))
        Catch ex As Exception
            FileName = ""
        End Try
        Try
            ErrorNumber = CStr(info.GetValue("ErrorNumber", GetType(String)))
        Catch ex As Exception
            ErrorNumber = ""
        End Try
        Try
            IsOtherError = CBool(info.GetValue("IsOtherError", GetType(Boolean)))
        Catch ex As Exception
            IsOtherError = False
        End Try
    End Sub

    ''' <summary>
    ''' The names written here must match those read by the deserialization constructor; a renamed
    ''' key would quietly become its default on reading.
    ''' </summary>
    Public Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("ErrorText", ErrorText)
        info.AddValue("IsWarning", IsWarning)
        info.AddValue("Column", Column)
        info.AddValue("Line", Line)
        info.AddValue("FileName", FileName)
        info.AddValue("ErrorNumber", ErrorNumber)
        info.AddValue("IsOtherError", IsOtherError)
    End Sub
End Class

''' <summary>
''' XmlInclude registers CRCompilerError with XmlSerializer for the collection's items. Items go
''' straight into InnerList, so CollectionBase's OnInsert and OnRemove hooks never run. HasErrors
''' and HasWarnings are stored flags, not computed from the items, and Add does not change them.
''' </summary>
<Serializable(), XmlInclude(GetType(CRCompilerError))> _
Public Class CRCompilerErrorCollection : Inherits CollectionBase

    Private m_HasErrors As Boolean = False
    Private m_HasWarnings As Boolean = False

    Public Property HasErrors() As Boolean
        Get
            Return m_HasErrors
        End Get
        Set(ByVal value As Boolean)
            m_HasErrors = value
        End Set
    End Property

    Public Property HasWarnings() As Boolean
        Get
            Return m_HasWarnings
        End Get
        Set(ByVal value As Boolean)
            m_HasWarnings = value
        End Set
    End Property

    ''' <summary>
    ''' Appends rather than replaces, and the flags are only ever raised: once True they stay True
    ''' across calls, so merging several CodeDom result sets keeps any earlier error. Copied items
    ''' keep IsOtherError False.
    ''' </summary>
    Public Sub BuildCollection(ByVal CodeDomCE As System.CodeDom.Compiler.CompilerErrorCollection)
        If Not m_HasErrors Then m_HasErrors = CodeDomCE.HasErrors
        If Not m_HasWarnings Then m_HasWarnings = CodeDomCE.HasWarnings

        For Each ce As System.CodeDom.Compiler.CompilerError In CodeDomCE
            Dim cre As New CRCompilerError
            cre.Column = ce.Column
            cre.ErrorNumber = ce.ErrorNumber
            cre.ErrorText = ce.ErrorText
            cre.FileName = ce.FileName
            cre.IsWarning = ce.IsWarning
            cre.Line = ce.Line
            InnerList.Add(cre)
        Next
    End Sub

    ''' <summary>
    ''' Anything that is not a CRCompilerError throws InvalidCastException here; a caller passing a
    ''' typed CRCompilerError binds to the function overload below.
    ''' </summary>
    Public Sub Add(ByVal Value As Object)
        InnerList.Add(DirectCast(Value, CRCompilerError))
    End Sub

    Public Function Add(ByVal Value As CRCompilerError) As CRCompilerError
        InnerList.Add(Value)
        Return Value
    End Function

    ''' <summary>
    ''' Counts every entry, warnings included, not just errors.
    ''' </summary>
    Public Function ErrorCount() As Integer
        Return Me.InnerList.Count
    End Function

    Default Public Property Item(ByVal idx As Integer) As CRCompilerError
        Get
            Return DirectCast(InnerList.Item(idx), CRCompilerError)
        End Get
        Set(ByVal Value As CRCompilerError)
            InnerList.Item(idx) = Value
        End Set
    End Property

    Public Function ItemData(ByVal Index As String) As CRCompilerError
        ' sAppHolder is never assigned, which is how both fallback paths return Nothing.
        Dim sApp As CRCompilerError, sAppHolder As CRCompilerError
        Dim iIndex As Integer


        ' If no ErrorText matches, Nothing is returned. With duplicate texts the last match wins.
        iIndex = -1
        For Each sApp In InnerList
            ' IndexOf matches by reference, since CRCompilerError does not override Equals; if the
            ' same instance is stored twice, it gives the first position.
            If sApp.ErrorText = Index Then iIndex = InnerList.IndexOf(sApp)
        Next
        If iIndex < 0 Then Return sAppHolder


        sApp = CType(InnerList.Item(iIndex), CRCompilerError)

        If Not sApp Is Nothing Then Return sApp

        Return sAppHolder
    End Function

    Public Function ItemData(ByVal ce As CRCompilerError) As CRCompilerError

        Dim iIndex As Integer
        ' If ce is not in the list, IndexOf gives -1 and the Item call below throws
        ' ArgumentOutOfRangeException.
        iIndex = InnerList.IndexOf(ce)

        Return CType(InnerList.Item(iIndex), CRCompilerError)
    End Function

    Public Function IndexOf(ByVal ce As CRCompilerError) As Integer

        Dim iIndex As Integer
        iIndex = InnerList.IndexOf(ce)

        Return iIndex
    End Function

    Public Sub Remove(ByVal ce As CRCompilerError)
        ' ArrayList.Remove does nothing when ce is absent and removes only the first occurrence
        ' when it is present.
        InnerList.Remove(ce)
    End Sub

    Public Function Remove(ByVal Index As String) As CRCompilerError
        Dim sApp As CRCompilerError, sAppHolder As CRCompilerError
        Dim iIndex As Integer


        ' As in ItemData, no match removes nothing and returns Nothing. Otherwise the removed item
        ' is returned.
        iIndex = -1
        For Each sApp In InnerList
            If sApp.ErrorText = Index Then iIndex = InnerList.IndexOf(sApp)
        Next
        If iIndex < 0 Then Return sAppHolder


        sApp = CType(InnerList.Item(iIndex), CRCompilerError)

        If Not sApp Is Nothing Then
            ' Removes by reference, which is the item at iIndex unless the same instance also
            ' appears earlier in the list.
            InnerList.Remove(sApp)
            sAppHolder = sApp
        End If

        Return sAppHolder
    End Function

    Public Sub Remove(ByVal Index As Integer)
        Dim sApp As CRCompilerError
        ' An index outside 0 to Count - 1 throws ArgumentOutOfRangeException. Removal is then by
        ' object, so if the same instance also sits earlier in the list, that earlier entry is
        ' removed instead of the one at Index.
        sApp = CType(InnerList.Item(Index), CRCompilerError)

        If Not sApp Is Nothing Then
            InnerList.Remove(sApp)
        End If
    End Sub
End Class
#End Region
