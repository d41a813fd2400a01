Imports System
Imports System.IO
Imports System.Xml.Serialization
Imports System.Collections
Imports System.text
Imports System.runtime.serialization
Imports System.Runtime.serialization.Formatters.Binary
Public Class VISFilePackager
    Private sFileName As String
    Private coll As New VISFilePieceCollection
    Public LastError As String

    Sub New(ByVal PackageFileName As String)
        sFileName = PackageFileName
    End Sub

    ' Property routine to give access to the packaging array
    Public Property FileCollection() As VISFilePieceCollection
        Get
            Return coll
        End Get
        Set(ByVal Value As VISFilePieceCollection)
            coll = Value
        End Set
    End Property

    ' Routine to add a file to the package
    Public Function AddFile(ByVal piece As MemoryStream, _
        ByVal OriginalFileName As String, _
        ByVal OriginalDomain As String, _
        ByVal JobName As String, _
        ByVal PieceType As VISFilePiece.FilePieceTypes) _
        As Boolean

        Dim bReturn As Boolean = True
        Dim vfp As VISFilePiece

        Try

            vfp = New VISFilePiece
            vfp.Piece = piece           ' Add a file to the file piece collection
            vfp.OriginalFileName = OriginalFileName
            vfp.OriginalDomain = OriginalDomain
            vfp.JobName = JobName
            vfp.PieceType = PieceType

            If coll Is Nothing Then
                coll = New VISFilePieceCollection
            End If

            coll.Add(vfp)

        Catch ex As Exception
            LastError = ex.Message
            bReturn = False
        Finally
        End Try
        Return bReturn
    End Function


    ' Routine to write the piece collection into a serialized file
    Public Function WriteCollection() As Boolean
        Dim bReturn As Boolean = True
        Dim fs As FileStream
        Dim bnf As BinaryFormatter
        Try
            fs = New FileStream(sFileName, FileMode.Create)
            bnf = New BinaryFormatter()
            bnf.Serialize(fs, coll)
        Catch ex As Exception
            LastError = ex.Message
            bReturn = False
        Finally
            If Not fs Is Nothing Then
                fs.Close()
            End If
        End Try
        Return bReturn
    End Function

    ' Routine to read a serialized file of pieces into the piece collection
    Public Function ReadCollection() As Boolean
        Dim bReturn As Boolean = True
        Dim fs As FileStream
        Dim bnf As BinaryFormatter
        Try
            fs = New FileStream(sFileName, FileMode.Open)
            bnf = New BinaryFormatter()
            bnf.Binder = New VISFilePackageBinder
            coll = CType(bnf.Deserialize(fs), VISFilePieceCollection)
            fs.Close()
        Catch ex As Exception
            LastError = ex.Message
            bReturn = False
        Finally
            If Not fs Is Nothing Then
                fs.Close()
            End If
        End Try
        Return bReturn
    End Function

    ' Routine to Read a file into a memory stream
    Public Function ReadFileIntoMemoryStream(ByVal FilePath As String) _
            As MemoryStream
        If Not File.Exists(FilePath) Then Return Nothing
        Dim buffer() As Byte
        Dim fs As FileStream
        Dim ms As MemoryStream
        Try
            fs = New FileStream(FilePath, FileMode.Open, FileAccess.Read)
            ReDim buffer(CInt(fs.Length - 1))
            fs.Read(buffer, 0, buffer.Length)
            ms = New MemoryStream(buffer)
            fs.Close()
        Catch ex As Exception
            LastError = ex.Message
            If Not fs Is Nothing Then
                fs.Close()
            End If
            ms = Nothing
        Finally
        End Try
        Return ms
    End Function

    ' Routine to save memory stream to file
    Public Sub DumpMemoryStreamToFile _
        (ByVal sFullPath As String, _
         ByVal ms As MemoryStream)
        Dim fs As FileStream
        Try

            If Not (ms Is Nothing) Then
                If System.IO.File.Exists(sFullPath) Then
                    Try
                        System.IO.File.Delete(sFullPath)
                    Catch ex As Exception
                    End Try
                End If
                fs = New FileStream(sFullPath, FileMode.Create)
                ms.WriteTo(fs)
                If Not fs Is Nothing Then
                    fs.Flush()
                    fs.Close()
                    fs = Nothing
                End If
            Else
            End If
        Catch ex As Exception
            LastError = ex.Message
            If Not fs Is Nothing Then
                fs.Close()
            End If
        Finally
        End Try
    End Sub

    ' Routine to extract the job name from the passed job path-name string
    Public Function ExtractJobName _
        (ByVal FullJobPathAndName As String) As String

        Dim sTemp As String
        Dim sPeriodIndex As String
        Dim iSlashIndex As Integer = -1

        If FullJobPathAndName Is Nothing Then Return ""
        If FullJobPathAndName = "" Then Return ""

        Try

            sTemp = FullJobPathAndName
            For i As Integer = sTemp.Length - 1 To 0 Step -1
                If sTemp.Chars(i) = "." Then
                    sPeriodIndex = CStr(i)
                    Exit For
                End If
            Next

            sTemp = FullJobPathAndName
            For i As Integer = sTemp.Length - 1 To 0 Step -1
                If sTemp.Chars(i) = "\" Then
                    iSlashIndex = i
                    Exit For
                End If
            Next

            sTemp = FullJobPathAndName.Substring(iSlashIndex + 1, _
                    CInt(CDbl(sPeriodIndex) - (iSlashIndex + 1)))

            Return sTemp

        Catch ex As Exception
            Return ""
        Finally
        End Try

    End Function

    ' Routine to extract the file name from the passed file path string
    Public Function ExtractFileName _
        (ByVal FullJobPathAndName As String) As String

        Dim sTemp As String
        Dim iSlashIndex As Integer = -1

        If FullJobPathAndName Is Nothing Then Return ""
        If FullJobPathAndName = "" Then Return ""

        Try
            sTemp = FullJobPathAndName
            For i As Integer = sTemp.Length - 1 To 0 Step -1
                If sTemp.Chars(i) = "\" Or sTemp.Chars(i) = "/" Then
                    iSlashIndex = i
                    Exit For
                End If
            Next

            sTemp = FullJobPathAndName.Substring((iSlashIndex + 1))
            Return sTemp

        Catch ex As Exception
            Return ""
        Finally
        End Try

    End Function

End Class

' Lets a package file build only what WriteCollection puts in it: the piece collection with its
' list, the pieces with their type, and their streams. Any other type is refused, so the read fails
Friend Class VISFilePackageBinder
    Inherits SerializationBinder

    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        For Each t As Type In New Type() {GetType(VISFilePieceCollection), GetType(ArrayList), GetType(VISFilePiece), GetType(VISFilePiece.FilePieceTypes), GetType(MemoryStream)}
            If t.FullName = typeName AndAlso t.Assembly.GetName().Name = New System.Reflection.AssemblyName(assemblyName).Name Then Return t
        Next
        Throw New SerializationException("A file package does not hold " & typeName)
    End Function
End Class

' Transport class for packages

<Serializable()> Public Class VISFilePackageTransport
    Public ms As MemoryStream = Nothing
    Public SelectedJobPath As String
    Public SelectedAppDomain As String
    Public SelectedJobName As String
End Class

' Class that defines the information needed in the serialized packaging array
<Serializable()> Public Class VISFilePiece
    Public Enum FilePieceTypes
        JobFile                         ' A File that encompasses the basic job information
        ReferencedFile                  ' A Reference File such as .dll with custom info for job
        ParameterFile                   ' MIVEZOFact .mivezo file  (For ver 3.x and above of MIVEZOFact
        ControlFile                     ' The control file for this task
        StatusFile                      ' The status file for this task (finished/crashed)
        LogFile                         ' The Task Error Log File 
        JobExecutable
        ' The names the server and the client use for the same pieces
        RPD = JobFile
        CRDESIGN = JobFile
        DLL = ReferencedFile
        SUBFILE = ReferencedFile
        PARAM = ParameterFile
        PRM = ParameterFile
        CTRL = ControlFile
        INIT = ControlFile
        LOG = LogFile
        TASK = JobExecutable
        JOBPATH = JobExecutable
        JOBNODE = JobExecutable
    End Enum
    Public Piece As MemoryStream = Nothing
    Public OriginalFileName As String = ""
    Public OriginalDomain As String = ""
    Public JobName As String = ""
    Public PieceType As FilePieceTypes
End Class

' Serializable class to hold the VISFilePieceCollection
<Serializable(), XmlInclude(GetType(VISFilePiece))> _
Public Class VISFilePieceCollection
    Inherits CollectionBase

    Public Sub Add(ByVal Value As Object)
        Me.InnerList.Add(CType(Value, VISFilePiece))
    End Sub

    Public Function Add(ByVal Value As VISFilePiece) As VISFilePiece
        Me.InnerList.Add(Value)
        Return Value
    End Function

    Public Function PieceCount() As Integer
        Return Me.InnerList.Count
    End Function

    Default Public Property Item(ByVal idx As Integer) As VISFilePiece
        Get
            Return CType(Me.InnerList.Item(idx), VISFilePiece)
        End Get
        Set(ByVal Value As VISFilePiece)
            Me.InnerList.Item(idx) = Value
        End Set
    End Property

    Public Function ItemData(ByVal fp As VISFilePiece) As VISFilePiece
        Dim lIdx As Integer
        lIdx = Me.InnerList.IndexOf(fp)
        Return CType(Me.InnerList.Item(lIdx), VISFilePiece)
    End Function
    Public Function IndexOf(ByVal fp As VISFilePiece) As Integer
        Dim Idx As Integer = Me.InnerList.IndexOf(fp)
        Return Idx
    End Function
    Public Sub Remove(ByVal fp As VISFilePiece)
        Me.InnerList.Remove(fp)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        Dim fp As VISFilePiece
        fp = CType(Me.InnerList.Item(Index), VISFilePiece)
        If Not fp Is Nothing Then
            Me.InnerList.Remove(fp)
        End If
    End Sub

End Class
