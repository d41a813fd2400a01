' Generates Visual Basic source for one custom function from a CREvaluatorInterface, writes it to
' a per-id .vb file, and runs the function over rows of test data by reflection. The source is
' built from the imports, a signature assembled from the parameter list, and the body. The setters
' for FunctionName, ReturnType, Code, imports and parameters all call BuildCode, so the .vb file
' on disk follows every change. Evaluate loads an existing assembly from OutputFilename; nothing
' in this class produces that file. ReadInterface and WriteInterface store the interface as XML in
' a per-id file, opened through an exclusive lock that is retried.
Imports Microsoft.VisualBasic
Imports System.CodeDom.Compiler
Imports System.Diagnostics
Imports System.Reflection
Imports System.IO
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization

<Serializable()> Public Class CREvaluatorFunctions

#Region "Private Data Storage"
    ''' <summary>
    ''' The function definition all members work on; ReadInterface replaces it and leaves it Nothing
    ''' when the read fails, so later calls through it would then fail.
    ''' </summary>
    Private ei As CREvaluatorInterface
    Private m_TempPath As String
    Private m_Filename As String
    ''' <summary>
    ''' Number of one-second retries GetLockedFileHandle makes before it gives up, read from the
    ''' server timeout setting.
    ''' </summary>
    Private m_FileTimeout As Integer
    Private m_OutputFilename As String
    Private m_OutputAssembly As String
    Private m_VBFilename As String
    Private m_CodeToCompile As String
    Private m_TestDataFile As String

    ''' <summary>
    ''' Shared by GetLockedFileHandle (opens it), ReadInterface and WriteInterface (use it) and
    ''' CleanUp (closes it); at most one stream is held at a time.
    ''' </summary>
    Private infile_stream As FileStream
#End Region

#Region "Public Methods - New(), Cleanup()"
    ''' <summary>
    ''' All file names come from UniqueId, e.g. "C:\cache" and 42 give "C:\cache\creval_42.dll",
    ''' assembly name "creval_42", "C:\cache\creval_42.vb", "C:\cache\creval_42.xml" and test data
    ''' "C:\cache\42.xml".
    ''' </summary>
    Public Sub New(ByVal CacheDirectoryPath As String, ByVal UniqueId As Long)
        Dim c As New BradaVex.CR.CRConfigFile
        Dim timeout As Integer = c.ConfigSettings.ServerTimeout
        c.Cleanup()
        c = Nothing
        Me.ei = New CREvaluatorInterface
        Me.m_FileTimeout = timeout
        Me.m_TempPath = CacheDirectoryPath
        ' An empty CacheDirectoryPath makes Chars(-1) throw here; otherwise the trailing backslash
        ' lets the plain concatenations below form valid paths.
        If Me.m_TempPath.Chars(Me.m_TempPath.Length - 1) <> "\"c Then Me.m_TempPath &= "\"
        Me.m_TempPath = Me.m_TempPath
        Me.m_OutputFilename = Me.m_TempPath & _
            "creval_" & CType(UniqueId, String).Trim & ".dll"
        Me.m_OutputAssembly = "creval_" & CType(UniqueId, String).Trim
        Me.m_VBFilename = Me.m_TempPath & _
            "creval_" & CType(UniqueId, String).Trim & ".vb"
        Me.m_Filename = Me.m_TempPath & _
            "creval_" & CType(UniqueId, String).Trim & ".xml"
        Me.m_TestDataFile = Me.m_TempPath & _
            CType(UniqueId, String).Trim & ".xml"

        ' Created up front so BuildCode and GetLockedFileHandle can write files without first
        ' checking for the folder.
        If IO.Directory.Exists(Me.m_TempPath) = False Then
            IO.Directory.CreateDirectory(Me.m_TempPath)
        End If
    End Sub
    ''' <summary>
    ''' Errors on close are swallowed and the field is always reset, so the next GetLockedFileHandle
    ''' starts with no stream held.
    ''' </summary>
    Public Sub CleanUp()
        If Not infile_stream Is Nothing Then
            Try
                infile_stream.Close()
            Catch ex As Exception
            Finally
                infile_stream = Nothing
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Each of the four per-id files is deleted on its own, so one failure does not stop the
    ''' others.
    ''' </summary>
    Public Sub CleanUpFiles()
        Me.CleanUp()
        If System.IO.File.Exists(Me.m_Filename) Then
            Try
                System.IO.File.Delete(Me.m_Filename)
            Catch ex As Exception
            End Try
        End If
        If System.IO.File.Exists(Me.m_TestDataFile) Then
            Try
                System.IO.File.Delete(Me.m_TestDataFile)
            Catch ex As Exception
            End Try
        End If
        If System.IO.File.Exists(Me.m_OutputFilename) Then
            Try
                System.IO.File.Delete(Me.m_OutputFilename)
            Catch ex As Exception
            End Try
        End If
        If System.IO.File.Exists(Me.m_VBFilename) Then
            Try
                System.IO.File.Delete(Me.m_VBFilename)
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region "Public Properties - ei, Code, CodeToCompile, TestData, VBFileName, OutputFilename, InterfaceFilename, OutputAssembly"
    Public ReadOnly Property InterfaceObject() As CREvaluatorInterface
        Get
            Return Me.ei
        End Get
    End Property
    Public Property TestData() As CREvalTestDataCollection
        Get
            Return Me.m_TestData
        End Get
        Set(ByVal value As CREvalTestDataCollection)
            Me.m_TestData = value
        End Set
    End Property
    Public ReadOnly Property VBFileName() As String
        Get
            Return Me.m_VBFilename
        End Get
    End Property
    Public ReadOnly Property OutputFilename() As String
        Get
            Return Me.m_OutputFilename
        End Get
    End Property
    Public ReadOnly Property OutputAssembly() As String
        Get
            Return Me.m_OutputAssembly
        End Get
    End Property
    Public ReadOnly Property InterfaceFilename() As String
        Get
            Return Me.m_Filename
        End Get
    End Property
#End Region

#Region "Public Properties - LastError, ReturnType, AppendImports, FunctionName, ReturnValue, ClearReturnValue"
    Public Property LastError() As String
        Get
            Return Me.ei.LastError
        End Get
        Set(ByVal Value As String)
            Me.ei.LastError = Value
        End Set
    End Property
    ''' <summary>
    ''' Each set calls BuildCode, which rewrites the .vb file; setting three properties in a row
    ''' writes the file three times.
    ''' </summary>
    Public Property FunctionName() As String
        Get
            Return Me.ei.FunctionName
        End Get
        Set(ByVal Value As String)
            Me.ei.FunctionName = Value
            Me.BuildCode()
        End Set
    End Property
    Public Property ReturnType() As String
        Get
            Return Me.ei.ReturnType
        End Get
        Set(ByVal Value As String)
            Me.ei.ReturnType = Value
            Me.BuildCode()
        End Set
    End Property
    Public Property Code() As String
        Get
            Return Me.ei.Code
        End Get
        Set(ByVal Value As String)
            Me.ei.Code = Value
            Me.BuildCode()
        End Set
    End Property
    ''' <summary>
    ''' The leading CrLf puts each appended import on its own line; nothing checks for duplicates,
    ''' so appending the same text twice repeats it.
    ''' </summary>
    Public Sub AppendImports(ByVal sImports As String)
        Me.ei.Imports &= ControlChars.CrLf & sImports
        Me.BuildCode()
    End Sub

    Public ReadOnly Property CodeToCompile() As String
        Get
            Return Me.m_CodeToCompile
        End Get
    End Property
    ''' <summary>
    ''' Evaluate does not write this value; per-row results are stored on each test-data collection
    ''' instead.
    ''' </summary>
    Public ReadOnly Property ReturnValue() As Object
        Get
            Return Me.ei.ReturnValue
        End Get
    End Property
    Public Sub ClearReturnValue()
        Me.ei.ReturnValue = Nothing
    End Sub
#End Region

#Region "Public Methods - AddParameter, RemoveParameter, SetParameterValue"
    ''' <summary>
    ''' No duplicate-name check is made, so adding a name twice yields a signature with repeated
    ''' parameter names.
    ''' </summary>
    Public Function AddParameter(ByVal pName As String, ByVal pType As String)
        Me.ei.AddParameter(pName, pType)
        Me.BuildCode()
    End Function
    Public Function RemoveParameter(ByVal pName As String)
        Me.ei.RemoveParameter(pName)
        Me.BuildCode()
    End Function
    ''' <summary>
    ''' Test values do not appear in the generated source, so no rebuild is needed here.
    ''' </summary>
    Public Function SetParameterValue(ByVal pName As String, ByVal pObj As Object)
        Me.ei.SetParameterValue(pName, pObj)
    End Function
    Public Function ClearParameters()
        Me.ei.ClearParameters()
    End Function
#End Region

#Region "Public Methods - BuildCode, BuildFunction, Evaluate"
    ''' <summary>
    ''' Example: FunctionName "Add", parameters a and b of type Integer, and ReturnType Integer give
    ''' "Public Function Add(ByVal a As Integer,ByVal b As Integer) As Integer" inside class Temp,
    ''' which is the name Evaluate looks up.
    ''' </summary>
    Public Sub BuildCode()
        Dim i As Boolean
        Dim CrLf As String = ControlChars.CrLf
        Dim p As CREvalParam
        Dim outfile_stream As System.IO.StreamWriter
        Dim s As String = ""

        s &= Me.ei.Imports & CrLf
        s &= "Public Class Temp" & CrLf
        s &= "Public Function " & Me.ei.FunctionName & "("
        ' The flag is true only for the first parameter, so a comma goes before every parameter
        ' but the first.
        i = True
        For Each p In Me.ei.Params
            If i = True Then
                i = False
            Else
                s &= ","
            End If
            s &= "ByVal " & p.ParameterName & " As " & p.ParameterType
        Next
        s &= ") As " & Me.ei.ReturnType & CrLf
        s &= CrLf
        ' Bare line feeds in the body become CrLf so the body matches the line endings of the
        ' surrounding generated lines.
        s &= Me.ei.Code.Replace(ControlChars.Lf, ControlChars.CrLf) & CrLf
        s &= "End Function" & CrLf
        s &= "End Class" & CrLf
        Me.m_CodeToCompile = s
        ' CreateText overwrites any earlier .vb file for this id.
        outfile_stream = System.IO.File.CreateText(Me.m_VBFilename)
        outfile_stream.WriteLine(Me.m_CodeToCompile)
        outfile_stream.Close()
        outfile_stream = Nothing
    End Sub

    ''' <summary>
    ''' Produces a Shared version of the function with no imports or class wrapper, for embedding in
    ''' other source; it writes no file and leaves CodeToCompile unchanged.
    ''' </summary>
    Public Function BuildFunction() As String
        Dim i As Boolean
        Dim CrLf As String = ControlChars.CrLf
        Dim p As CREvalParam
        Dim s As String = ""

        s &= CrLf
        s &= "Public Shared Function " & Me.ei.FunctionName & "("
        i = True
        For Each p In Me.ei.Params
            If i = True Then
                i = False
            Else
                s &= ","
            End If
            s &= "ByVal " & p.ParameterName & " As " & p.ParameterType
        Next
        s &= ") As " & Me.ei.ReturnType & CrLf
        s &= CrLf
        s &= Me.ei.Code.Replace(ControlChars.Lf, ControlChars.CrLf) & CrLf
        s &= "End Function" & CrLf
        s &= CrLf

        Return s
    End Function

    Private m_TestData As CREvalTestDataCollection
    Public Function Evaluate() As Object
        Dim a As System.Reflection.Assembly = Nothing
        Dim tName As Type
        Dim obj As Object
        Dim f As BindingFlags
        Dim objOut As Object
        Dim i As Integer
        Dim v As CREvalParam
        Dim vc As CREvalParamCollection
        Dim parm_list() As Object

        a = System.Reflection.Assembly.LoadFrom(Me.m_OutputFilename)
        ' The name must match the class emitted by BuildCode, with no namespace.
        tName = a.GetType("Temp")
        f = BindingFlags.Public Or _
         BindingFlags.NonPublic Or _
         BindingFlags.DeclaredOnly Or _
         BindingFlags.Instance

        ' Creates one Temp instance with its parameterless constructor, and every test row is then
        ' invoked on that same instance.
        obj = tName.InvokeMember(Me.ei.FunctionName, _
                                f Or BindingFlags.CreateInstance, _
                                Nothing, Nothing, Nothing)

        If Not Me.m_TestData Is Nothing Then
            For Each vc In Me.m_TestData
                ' A row with zero parameters gives an empty array. Values are passed in the row's
                ' collection order, which must match the order of ei.Params in the signature.
                ReDim parm_list(vc.ParameterCount - 1)
                i = 0
                For Each v In vc
                    parm_list(i) = v.TestValue
                    i += 1
                Next
                objOut = tName.InvokeMember(Me.ei.FunctionName, _
                                    f Or BindingFlags.InvokeMethod, _
                                    Nothing, obj, _
                                    parm_list)
                ' Each row keeps its own result, so after the loop every test row holds the value
                ' it produced.
                vc.ReturnValue = objOut
            Next
        End If
        a = Nothing
        tName = Nothing
        f = Nothing
        ' Returns only the last row's result; with no test data or no rows, objOut is never
        ' assigned and Nothing is returned.
        Return objOut
    End Function
#End Region

#Region "Public Methods - ReadInterface, WriteInterface"
    ''' <summary>
    ''' The old interface is dropped first. The Finally block sets the result only from whether
    ''' deserialization produced an object, and it closes the stream on every path.
    ''' </summary>
    Public Function ReadInterface() As Boolean
        Dim bolret As Boolean = True
        Dim xmlSe As XmlSerializer

        Me.ei = Nothing
        Me.CleanUp()
        Try
            If Me.GetLockedFileHandle(FileMode.Open, FileAccess.Read) = True Then
                If Not infile_stream Is Nothing Then
                    xmlSe = New XmlSerializer(GetType(CREvaluatorInterface))
                    Me.ei = CType(xmlSe.Deserialize(infile_stream), CREvaluatorInterface)
                    bolret = True
                Else
                    bolret = False
                End If
            End If
        Catch ex As Exception
            ' Errors are shown to the user in a message box rather than rethrown; the method then
            ' reports False.
            MsgBox(CREvaluatorFunctions.ParseException(ex))
            bolret = False
            Me.ei = Nothing
            Me.CleanUp()
        Finally
            If Me.ei Is Nothing Then
                bolret = False
            Else
                bolret = True
            End If
            Me.CleanUp()
        End Try
        Return bolret
    End Function
    Public Function WriteInterface() As Boolean
        Dim bolret As Boolean = False
        Dim xmlSe As XmlSerializer
        Try
            Me.CleanUp()
            ' FileMode.Create truncates any existing XML before the interface is serialized into
            ' it.
            If Me.GetLockedFileHandle(FileMode.Create, FileAccess.Write) = True Then
                xmlSe = New XmlSerializer(GetType(CREvaluatorInterface))
                xmlSe.Serialize(infile_stream, Me.ei)
                bolret = True
            Else
                bolret = False
            End If
        Catch ex As Exception
            MsgBox(CREvaluatorFunctions.ParseException(ex))
            bolret = False
        Finally
            Me.CleanUp()
        End Try

        Return bolret
    End Function
#End Region

#Region "Private Helper Functions - GetLockedFileHandle()"
    ''' <summary>
    ''' Opens m_Filename with FileShare.None so that no other process can use it at the same time.
    ''' An IOException other than file or directory not found counts as a lock, and the open is
    ''' retried after one second. With a timeout of 3 there are four attempts before it gives up;
    ''' other exceptions reach the caller.
    ''' </summary>
    Private Function GetLockedFileHandle(ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
        Dim retry As Boolean = True
        Dim tries As Integer = 0
        Dim fileLocked As Boolean = False

        Do While retry = True
            Try
                retry = False
                infile_stream = New FileStream(Me.m_Filename, fm, fa, FileShare.None)
                fileLocked = True

            Catch ex As IOException When Not (TypeOf ex Is FileNotFoundException OrElse TypeOf ex Is DirectoryNotFoundException)
                infile_stream = Nothing
                retry = True

            Finally
                ' This block also runs on success or when an exception passes through; in those
                ' cases retry is cleared and the loop ends.
                If fileLocked = False AndAlso retry = True Then

                    tries += 1
                    System.Threading.Thread.Sleep(1000)

                    If tries > Me.m_FileTimeout Then
                        retry = False
                    End If
                Else
                    retry = False
                End If
            End Try
        Loop
        If infile_stream Is Nothing Then
            fileLocked = False
        End If
        Return fileLocked
    End Function

    ''' <summary>
    ''' Joins the message, the inner exception's message in brackets and the stack trace after a
    ''' blank line; a Nothing exception gives an empty string.
    ''' </summary>
    Public Shared Function ParseException(ByVal Ex As System.Exception) As String
        Dim CrLf As String = ControlChars.CrLf
        Dim s As String = ""

        If Not Ex Is Nothing Then

            If Not Ex.Message Is Nothing Then
                s = Ex.Message
            End If
            If Not Ex.InnerException Is Nothing Then
                s = s & CrLf & " [" & Ex.InnerException.Message & "]"
            End If
            If Not Ex.StackTrace Is Nothing Then
                s = s & CrLf & CrLf & Ex.StackTrace
            End If

        End If

        Return s
    End Function
#End Region

End Class
