Imports System.CodeDom.Compiler

Namespace AldaZo

    Public Class CRCodeDom

        'code supposed to auto compile

#Region "Constructos and Property Declarations"

        Sub New(ByVal InputFile As String, ByVal OutputTo As String, ByVal AsEXE As Boolean)
            m_InputFile = InputFile
            m_OutputTo = OutputTo
            m_AsEXE = AsEXE
            ' Nothing means CompileVB references the default framework assemblies.
            m_AdditionalAssemblies = Nothing
        End Sub

        Public Property AdditionalAssemblies() As LanraTor.LanraTor.CRAssemblyCollection
            Get
                Return m_AdditionalAssemblies
            End Get
            Set(ByVal Value As LanraTor.LanraTor.CRAssemblyCollection)
                m_AdditionalAssemblies = Value
            End Set
        End Property

        Public Property InputFile() As String
            Get
                Return m_InputFile
            End Get
            Set(ByVal Value As String)
                m_InputFile = Value
            End Set
        End Property

        Public Property OutputTo() As String
            Get
                Return m_OutputTo
            End Get
            Set(ByVal Value As String)
                m_OutputTo = Value
            End Set
        End Property

        Public Property AsEXE() As Boolean
            Get
                Return m_AsEXE
            End Get
            Set(ByVal Value As Boolean)
                m_AsEXE = Value
            End Set
        End Property

        Public ReadOnly Property Errors() As System.CodeDom.Compiler.CompilerErrorCollection
            Get
                Return m_Errors
            End Get
        End Property

        Public ReadOnly Property Output() As System.Collections.Specialized.StringCollection
            Get
                Return m_Output
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns everything up to and including the last backslash or slash (Mono's paths use
        ''' "/"). For example, "C:\Out\Report.dll" gives "C:\Out\". With neither, LastBackSlash
        ''' stays -1 and the result is "". Nothing gives "\".
        ''' </summary>
        Public Function ExtractPath(ByVal FullJobPathAndName As String) As String

            If FullJobPathAndName Is Nothing Then Return "\"

            Dim TheString As String = FullJobPathAndName
            Dim Idx As Integer

            'find last \ and strip from there backwards

            Dim LastBackSlash As Integer = -1
            Dim PathAndName As String

            For Idx = TheString.Length - 1 To 0 Step -1
                If TheString.Chars(Idx) = "\" OrElse TheString.Chars(Idx) = "/" Then
                    LastBackSlash = Idx
                    Exit For
                End If
            Next

            PathAndName = TheString.Substring(0, LastBackSlash + 1)

            Return PathAndName

        End Function

        ''' <summary>
        ''' Returns True, also when the compile finishes with errors, so callers must inspect
        ''' Errors. An exception (e.g. no compiler to run) comes back as the one error in Errors and
        ''' in Output, which the server passes on in its CompilationReturnObject; no box is shown.
        ''' </summary>
        Public Function CompileVB() As Boolean

            'InputFile must be a path and file to a VB file
            'OutputTo must be a path and file to a compiled output object - EXE or DLL
            'AsEXE indicates that the output will be an EXE or a DLL

            Dim Assembly As LanraTor.LanraTor.CRAssembly
            Dim VBProvider As VBCodeProvider
            Dim CompParams As CompilerParameters
            Dim Results As CompilerResults
            Dim Output As String = ""
            Dim Success As Boolean = True

            Try

                VBProvider = New VBCodeProvider
                CompParams = New CompilerParameters

                ' The compiler runs as another program: on Mono it needs the paths with "/".
                m_InputFile = CRScheduler.CRServerObjects.CRSchedulerProcess.NativePath(m_InputFile)
                m_OutputTo = CRScheduler.CRServerObjects.CRSchedulerProcess.NativePath(m_OutputTo)

                ' GenerateExecutable alone would build a console program. /t:winexe builds a
                ' Windows application without a console window.
                If AsEXE Then CompParams.CompilerOptions = "/t:winexe"

                CompParams.GenerateExecutable = AsEXE 'True = Exe; False = DLL
                ' The assembly is written to OutputTo on disk rather than kept in memory.
                CompParams.GenerateInMemory = False
                CompParams.OutputAssembly = OutputTo
                m_OutputToPath = ExtractPath(OutputTo)

                CompParams.IncludeDebugInformation = False
                ' For an EXE this appends to the /t:winexe set above. For a DLL the options start
                ' empty, and Trim drops the leading space.
                CompParams.CompilerOptions = (CompParams.CompilerOptions & " /nowarn /optimize").Trim()

                If m_AdditionalAssemblies IsNot Nothing Then
                    ' An empty collection gets the same default references as Nothing.
                    If m_AdditionalAssemblies.Count > 0 Then
                        For Each Assembly In m_AdditionalAssemblies
                            If Assembly.FromGAC = True Then
                                'use just the assembly name
                                If Not Assembly.AssemblyName Is Nothing Then
                                    ' GAC assemblies are passed by bare file name, and the
                                    ' compiler resolves them itself.
                                    CompParams.ReferencedAssemblies.Add(Assembly.AssemblyName + ".dll")
                                End If
                            Else
                                'add the path in text and copy fully
                                If Not Assembly.AssemblyFullName Is Nothing Then
                                    ' Non-GAC assemblies are referenced from the output folder, so
                                    ' the built file finds them beside it at run time.
                                    CompParams.ReferencedAssemblies.Add(m_OutputToPath + Assembly.AssemblyName + ".dll")
                                    Dim SameFile As Boolean = String.Equals(System.IO.Path.GetFullPath(Assembly.AssemblyFullName), System.IO.Path.GetFullPath(m_OutputToPath + Assembly.AssemblyName + ".dll"), StringComparison.OrdinalIgnoreCase)
                                    If Not SameFile AndAlso System.IO.File.Exists(m_OutputToPath + Assembly.AssemblyName + ".dll") Then
                                        Try
                                            ' File.Copy below does not overwrite, so an existing
                                            ' copy is deleted first. A failure in this delete or
                                            ' the copy stops the compile, and the failure comes
                                            ' back as the one error in Errors.
                                            System.IO.File.Delete(m_OutputToPath + Assembly.AssemblyName + ".dll")
                                        Catch ex As Exception
                                            Throw
                                        End Try
                                    End If
                                    If Not SameFile AndAlso System.IO.File.Exists(Assembly.AssemblyFullName) Then
                                        Try
                                            System.IO.File.Copy(Assembly.AssemblyFullName, m_OutputToPath + Assembly.AssemblyName + ".dll")
                                        Catch ex As Exception
                                            Throw
                                        End Try
                                    End If
                                End If
                            End If
                        Next
                    Else
                        'default assemblies
                        CompParams.ReferencedAssemblies.Add("System.dll")
                        CompParams.ReferencedAssemblies.Add("System.Windows.Forms.dll")
                        CompParams.ReferencedAssemblies.Add("System.Drawing.dll")
                        CompParams.ReferencedAssemblies.Add("System.Data.dll")
                        CompParams.ReferencedAssemblies.Add("System.Xml.dll")
                        CompParams.ReferencedAssemblies.Add("System.Web.dll")
                        CompParams.ReferencedAssemblies.Add("Microsoft.VisualBasic.dll")
                    End If
                Else
                    'default assemblies
                    CompParams.ReferencedAssemblies.Add("System.dll")
                    CompParams.ReferencedAssemblies.Add("System.Windows.Forms.dll")
                    CompParams.ReferencedAssemblies.Add("System.Drawing.dll")
                    CompParams.ReferencedAssemblies.Add("System.Data.dll")
                    CompParams.ReferencedAssemblies.Add("System.Xml.dll")
                    CompParams.ReferencedAssemblies.Add("System.Web.dll")
                    CompParams.ReferencedAssemblies.Add("Microsoft.VisualBasic.dll")
                End If

                Results = VBProvider.CompileAssemblyFromFile(CompParams, New String() {m_InputFile})
                m_Errors = Results.Errors()
                m_Output = Results.Output()
            Catch ex As Exception
                m_Errors = New CompilerErrorCollection(New CompilerError() {New CompilerError(m_InputFile, 0, 0, "", ex.Message)})
                m_Output = New System.Collections.Specialized.StringCollection
                m_Output.Add("Error: " & ex.Message)
            Finally

            End Try

            Return Success

        End Function

#End Region

#Region "Variable Declarations"

        Private m_InputFile As String
        Private m_OutputTo As String
        Private m_OutputToPath As String
        Private m_AsEXE As Boolean
        Private m_Errors As System.CodeDom.Compiler.CompilerErrorCollection
        Private m_Output As System.Collections.Specialized.StringCollection
        Private m_AdditionalAssemblies As LanraTor.LanraTor.CRAssemblyCollection

#End Region

    End Class

End Namespace
