' Provides helpers for a job-running tool: TreeView trees of job folders and XML job files, a
' file-backed counter, a process runner and an XML parameter store with token substitution. The
' tree builders tag folder nodes with a path String and file nodes with an Integer, and
' BuildTreeNodeImageIndexes relies on that to restore images. CRUniqueId and CRParameterFunctions
' share one pattern: open the file with FileShare.None, retry once a second, and close the stream
' after each operation so other instances or processes can take their turn. CRProcess can take its
' command from a CRJobWorld and then read the job's status after the run.
Imports System.IO
Imports System.Threading
Imports System.Xml.Serialization
Imports System.Runtime.Serialization

''' <summary>
''' Builds TreeView trees of a job folder; folder tags are path Strings and file tags Integers,
''' which is what lets BuildTreeNodeImageIndexes tell them apart.
''' </summary>
Public Class TreeHelpers
	''' <summary>
	''' Sets the images of a tree made by GetDirectoryTreeNodes[AndFiles] again (they are lost when
	''' the tree travels from the server): folders (a String tag) 0 and 1, job files 2.
	''' </summary>
	Public Sub BuildTreeNodeImageIndexes(ByVal Node As TreeNode)
		If Node Is Nothing Then Return
		If TypeOf Node.Tag Is String Then
			Node.ImageIndex = 0
			Node.SelectedImageIndex = 1
		Else
			Node.ImageIndex = 2
			Node.SelectedImageIndex = 2
		End If
		For Each child As TreeNode In Node.Nodes
			BuildTreeNodeImageIndexes(child)
		Next
	End Sub
''' <summary>
''' Builds folders only under a root labelled "Jobs" whose tag is the starting directory as passed.
''' Any exception is swallowed, so the tree may be partial. No return type is declared, so the node
''' comes back as Object.
''' </summary>
Public Function GetDirectoryTreeNodes(ByVal StartingDirectory As String)
Dim StartingNode As TreeNode
           Try
			StartingNode = New TreeNode("Jobs", 0, 1)
			StartingNode.Tag = StartingDirectory

			RecurseSubDirsOnly(StartingNode, StartingDirectory)

			Catch Ex As Exception
        
       End Try

			Return StartingNode
End Function
''' <summary>
''' Builds the same folder tree plus XML job files. The root's own XML files are appended after all
''' of its subfolder nodes.
''' </summary>
Public Function GetDirectoryTreeNodesAndFiles(ByVal StartingDirectory As String)
		Dim StartingNode As TreeNode
		Try
		Dim di As DirectoryInfo
			Dim i As Integer
				Dim fi() As FileInfo
				Dim FileNode As TreeNode
				Dim CRJW As New CRJobWorld
			StartingNode = New TreeNode("Jobs", 0, 1)
			StartingNode.Tag = StartingDirectory
			RecurseSubDirs(StartingNode, StartingDirectory)
			
			di = New DirectoryInfo(StartingDirectory)
			fi = di.GetFiles

			If fi Is Nothing = False Then
				For i = 0 To fi.Length - 1
					' The double negative keeps only files whose extension is .xml, in any letter
					' case.
					If Not fi(i).Extension.ToUpper <> ".XML" Then
						' add the file to the start node
						FileNode = New TreeNode(CRJW.ExtractJobName(fi(i).FullName), 2, 2)
						' The tag is the file's position in this folder's full GetFiles result,
						' with non-XML files counted, so tags can skip numbers: with a.txt then
						' b.xml, b.xml gets tag 1.
						FileNode.Tag = i
						StartingNode.Nodes.Add(FileNode)
					End If
				Next
			End If

			Catch Ex As Exception
		        
		       End Try

			Return StartingNode
			End Function
''' <summary>
''' Adds one node per subfolder, depth first, and skips names beginning "CRJ_" in any case along
''' with their whole subtree. The Try wraps the loop, so an error on one folder leaves the rest of
''' that level out, while nodes already added stay.
''' </summary>
Private Sub RecurseSubDirsOnly(ByRef curNode As TreeNode, ByVal StartingDirectory As String)
		Dim di As DirectoryInfo
			Dim i As Integer
			Dim subdi() As DirectoryInfo
Dim subNode As TreeNode
Dim addSub As Boolean
Try
			di = New DirectoryInfo(StartingDirectory)
			
			subdi = di.GetDirectories
			For i = 0 To subdi.Length - 1
				addSub = True
				' The length check keeps Substring(0, 4) from throwing on names shorter than four
				' characters.
				If subdi(i).Name.Length >= 4 Then
					If subdi(i).Name.Substring(0, 4).ToUpper = "CRJ_" Then
						addSub = False
					End If
				End If
				If addSub = True Then
					subNode = New TreeNode(subdi(i).Name, 0, 1)
					subNode.Tag = subdi(i).FullName
					' Child folder tags always end in a backslash, so "...\A" becomes "...\A\";
					' only the root tag is left as passed.
					If subNode.Tag.Chars(subNode.Tag.Length - 1) <> "\" Then
						subNode.Tag += "\"
					End If
					curNode.Nodes.Add(subNode)
					RecurseSubDirsOnly(subNode, subdi(i).FullName)
				End If
			Next
		Catch Ex As Exception
		        subNode = Nothing
		       Finally
				di = Nothing
				subdi = Nothing
		       End Try


		End Sub
''' <summary>
''' Works as RecurseSubDirsOnly, but each kept folder also gets its XML files as leaves before
''' recursion adds its subfolders. Inside a folder node the files therefore come first, while at the
''' root the subfolders come first.
''' </summary>
Private Sub RecurseSubDirs(ByRef curNode As TreeNode, ByVal StartingDirectory As String)
		Dim di As DirectoryInfo
			Dim i As Integer, j As Integer
			Dim fi() As FileInfo
			Dim subdi() As DirectoryInfo
			Dim CurFile As TreeNode
Dim subNode As TreeNode
Dim addSub As Boolean
Try
Dim CRJW As New CRJobWorld

			di = New DirectoryInfo(StartingDirectory)
			
				subdi = di.GetDirectories
				For i = 0 To subdi.Length - 1
				addSub = True
				If subdi(i).Name.Length >= 4 Then
					If subdi(i).Name.Substring(0, 4).ToUpper = "CRJ_" Then
						addSub = False
					End If
				End If
				If addSub = True Then
                       
                    subNode = New TreeNode(subdi(i).Name, 0, 1)

					subNode.Tag = subdi(i).FullName
					If subNode.Tag.Chars(subNode.Tag.Length - 1) <> "\" Then
						subNode.Tag += "\"
					End If
                      
                    curNode.Nodes.Add(subNode)
					fi = subdi(i).GetFiles
					If fi Is Nothing = False Then
						For j = 0 To fi.Length - 1
							If Not fi(j).Extension.ToUpper <> ".XML" Then
								' add the file to the start node
								CurFile = New TreeNode(CRJW.ExtractJobName(fi(j).FullName), 2, 2)
								CurFile.Tag = j
								subNode.Nodes.Add(CurFile)

							End If
						Next
					End If

					RecurseSubDirs(subNode, subdi(i).FullName)
				End If
                Next
		Catch Ex As Exception
		        subNode = Nothing
		       Finally
				di = Nothing
				subdi = Nothing
		       End Try


		End Sub
End Class
''' <summary>
''' Hands out increasing Long values kept in an XML file, so instances sharing the file get distinct
''' values. Each NextVal holds an exclusive lock across the read and the rewrite.
''' </summary>
Public Class CRUniqueId
Dim m_Filename As String
Dim m_FileTimeout As Integer
Dim infile_stream As FileStream

Dim m_Object As UniqueIdObject

''' <summary>
''' timeout is the number of one-second retries GetLockedFileHandle makes. A missing file is created
''' holding 1, so the first NextVal returns 2. An existing file is left untouched.
''' </summary>
Sub New(ByVal Filename As String, ByVal timeout As Integer)
	m_Filename = Filename
	m_FileTimeout = timeout

		If Not (File.Exists(Filename)) Then
			m_Object = New UniqueIdObject
			m_Object.CurVal = 1
			' infile_stream is still Nothing here, so WriteFile takes the FileMode.Create path.
			WriteFile()
			Cleanup()
	End If

End Sub

''' <summary>
''' Reads the value, adds one, stores it and returns it: a file holding 5 yields 6 and then holds 6.
''' When the file can't be opened or read, it returns 0 and the file is not rewritten.
''' </summary>
Public Function NextVal() As Long
	Dim ReturnVal As Long
	If LoadFile() = True Then
		ReturnVal = m_Object.CurVal + 1
		m_Object.CurVal = ReturnVal
		WriteFile()
		Cleanup()
	End If
	Return ReturnVal
End Function
Sub Cleanup()
	If infile_stream Is Nothing = False Then
		infile_stream.Close()
		infile_stream = Nothing
	End If
End Sub
''' <summary>
''' Opens the file ReadWrite with no sharing and deserializes m_Object, leaving the stream open for
''' WriteFile. The Finally sets the result from m_Object alone.
''' </summary>
Private Function LoadFile() As Boolean
	Dim RetVal As Boolean = True

	m_Object = Nothing

	Cleanup()
	Try

		If GetLockedFileHandle(FileMode.Open, FileAccess.ReadWrite) = True Then
			If infile_stream Is Nothing = False Then
				Dim infile_xml As New XmlSerializer(GetType(UniqueIdObject))
				m_Object = CType(infile_xml.Deserialize(infile_stream), UniqueIdObject)
				RetVal = True

			Else
				RetVal = False
			End If
		End If

	Catch Ex As Exception
		RetVal = False
		m_Object = Nothing
	Finally
		If m_Object Is Nothing Then
			RetVal = False
		Else
			RetVal = True
		End If
	End Try

	Return RetVal

End Function
Private Function WriteFile() As Boolean
	Dim RetVal As Boolean = False

	Try
		' NextVal writes through the stream LoadFile opened, so no other caller reads between.
		If infile_stream Is Nothing = False Then infile_stream.SetLength(0)
		' When no stream is open, which happens only on the constructor's first write, the file is
		' created or overwritten.
		If infile_stream Is Nothing = False OrElse GetLockedFileHandle(FileMode.Create, FileAccess.Write) = True Then
			Dim outfile_xml As New XmlSerializer(GetType(UniqueIdObject))
			outfile_xml.Serialize(infile_stream, m_Object)
			RetVal = True
		Else
			RetVal = False
		End If
	Catch Ex As Exception
		RetVal = False
	Finally
		Cleanup()
	End Try

	Return RetVal

End Function
''' <summary>
''' Opens m_Filename with FileShare.None and retries each second on any exception until the failure
''' count passes m_FileTimeout. A timeout of 3 gives four attempts and about four seconds of
''' waiting; 0 gives one attempt. On success the open stream is left in infile_stream for the
''' caller.
''' </summary>
Private Function GetLockedFileHandle(ByVal fm As System.IO.FileMode, ByVal fa As System.IO.FileAccess) As Boolean
	Dim Working As Boolean = True
	Dim cnt As Integer = 0
	Dim RetVal As Boolean = False

	While (Working)
		Try
			infile_stream = New FileStream(m_Filename, fm, fa, FileShare.None)
			RetVal = True
			Working = False
		Catch Ex As Exception
			infile_stream = Nothing
			Working = True
		Finally
			If RetVal = False Then
				cnt += 1
				Thread.Sleep(1000)
				If cnt > m_FileTimeout Then
					Working = False
				End If
			Else
				Working = False
			End If
		End Try
	End While
	If infile_stream Is Nothing Then
		RetVal = False
	End If
	Return RetVal
End Function
End Class
''' <summary>
''' XmlSerializer writes the public field CurVal and needs the parameterless constructor to read it
''' back.
''' </summary>
<Serializable()> _
Public Class UniqueIdObject
	Public CurVal As Long

	Sub New()
		CurVal = 0
	End Sub
End Class
''' <summary>
''' Runs a command line, either waiting and capturing standard output or starting it detached. The
''' job constructor takes the command from a CRJobWorld, and only that enables RunJobAndWait's
''' status lookup.
''' </summary>
Public Class CRProcess
	Dim m_Command As String
	Dim m_CommandLineArgs As String
	Dim m_Tail As Integer
	Dim m_Timeout As Integer
	Dim m_LastOutput As String
	Dim m_JobWorld As CRJobWorld

#Region "Constructors"
	''' <summary>
	''' Without a CRJobWorld, RunJobAndWait returns NotCompiled for every run.
	''' </summary>
	Sub New(ByVal cmd As String, ByVal Args As String)
		m_Command = cmd
		m_CommandLineArgs = Args
		m_Tail = 0
		m_Timeout = 0
		m_LastOutput = ""
	End Sub
	''' <summary>
	''' The command becomes m_JobWorld.JobPath, with no arguments.
	''' </summary>
	Sub New(ByVal JobName As String, ByVal RelativePath As String, ByVal AppDomainName As String, ByVal AppDomainPath As String)
		m_JobWorld = New CRJobWorld(JobName, RelativePath, AppDomainName, AppDomainPath)

		m_Command = m_JobWorld.JobPath
		m_CommandLineArgs = ""
		m_Tail = 0
		m_Timeout = 0
		m_LastOutput = ""

	End Sub

#End Region

#Region "Properties"
	Public Property Command() As String
		Get
			Return m_Command
		End Get
		Set(ByVal Value As String)
			m_Command = Value
		End Set
	End Property
	Public Property CommandLineArgs As String
		Get
			Return m_CommandLineArgs
		End Get
		Set(ByVal Value As String)
			m_CommandLineArgs = Value
		End Set
	End Property

	''' <summary>
	''' The number of trailing output characters RunAndWait keeps; 0 keeps all.
	''' </summary>
	Public Property TailOutput() As Integer
		Get
			Return m_Tail
		End Get
		Set(ByVal Value As Integer)
			m_Tail = Value
		End Set
	End Property

	''' <summary>
	''' In seconds; 0 lets RunAndWait wait with no limit.
	''' </summary>
	Public Property Timeout() As Integer
		Get
			Return m_Timeout
		End Get
		Set(ByVal Value As Integer)
			m_Timeout = Value
		End Set
	End Property

	Public Property Output() As String
		Get
			Return m_LastOutput
		End Get
		Set(ByVal Value As String)
			m_LastOutput = Value
		End Set
	End Property


#End Region

#Region "Functions"
	''' <summary>
	''' Runs the job, then reads the status stored for m_JobWorld.JobName through
	''' CRJobStatusFunctions, and returns NotCompiled when none is found. A zero Timeout is set to
	''' 600 seconds first and stays so for later calls on this instance.
	''' </summary>
	Public Function RunJobAndWait() As CRJobStatus.StatusTypes
		If m_Timeout = 0 Then
			m_Timeout = 600
		End If
		Dim cjs As CRJobStatus
		Dim cjsf As CRJobStatusFunctions

		If m_JobWorld Is Nothing = False Then
			cjsf = New CRJobStatusFunctions(m_JobWorld.JobStatusFileName, m_Timeout)
		End If

		' RunAndWait also stores the captured text in Output.
		Dim JobRun As String = RunAndWait()

		If cjsf Is Nothing = False Then
			cjs = cjsf.GetJobStatus(m_JobWorld.JobName)
		End If
		Dim jobstate As CRJobStatus.StatusTypes = CRJobStatus.StatusTypes.NotCompiled
		If cjs Is Nothing = False Then
			jobstate = cjs.JobStatus
		End If

		If cjsf Is Nothing = False Then
			cjsf.Cleanup()
			cjsf = Nothing
		End If
		cjs = Nothing

		Return jobstate

	End Function

	''' <summary>
	''' Starts the command hidden with standard output redirected, and returns the output, also
	''' stored in Output. A failure to start or read is rethrown, wrapped with the command line.
	''' </summary>
	Public Function RunAndWait() As String
		Dim cmd As Process
		' StreamReader.Null lets the Finally close the reader even when Start threw before
		' StandardOutput was taken.
		Dim OutputStream As StreamReader = StreamReader.Null
		Dim RetVal As String = ""
		Dim b As Boolean = False
		Try
			cmd = New Process
			cmd.StartInfo.FileName = m_Command
			cmd.StartInfo.Arguments = m_CommandLineArgs
			cmd.StartInfo.UseShellExecute = False
			cmd.StartInfo.CreateNoWindow = True
			cmd.StartInfo.RedirectStandardOutput = True
			cmd.Start()

			' Reading to the end before WaitForExit means the child never blocks on a full output
			' pipe.
			If m_Timeout = 0 Then
				OutputStream = cmd.StandardOutput

				RetVal = OutputStream.ReadToEnd
				cmd.WaitForExit()
			Else
				' m_Timeout is in seconds. Output is read while the process runs, so a full pipe
				' does not stall it. On timeout the result is a message, not output.
				OutputStream = cmd.StandardOutput
				Dim Reading As System.Threading.Tasks.Task(Of String) = OutputStream.ReadToEndAsync
				' Seconds are turned into milliseconds: a Timeout of 600 waits 600000 ms.
				b = cmd.WaitForExit(CType(m_Timeout * 1000, Integer))
				If b = True Then
					RetVal = Reading.Result
				Else
					RetVal = "Timed out at " & m_Timeout & " seconds waiting for " & m_Command & " " & m_CommandLineArgs & " to exit."
				End If
			End If

		Catch Ex As Exception
			Throw New Exception("An error occurred running " + m_Command + " " + m_CommandLineArgs, Ex)
		Finally
			OutputStream.Close()
		End Try
		' Keeps the last m_Tail characters: 10 characters of output with a tail of 4 gives
		' Substring(6). Output shorter than the tail is kept whole.
		If m_Tail > 0 Then
			If RetVal.Length - m_Tail >= 0 Then
				Try
					RetVal = RetVal.Substring(RetVal.Length - m_Tail)
				Catch Ex As Exception
				Finally

				End Try
			End If
		End If
		m_LastOutput = RetVal

		Return RetVal
	End Function

	''' <summary>
	''' Starts through the shell and returns at once with True; a failure to start is rethrown,
	''' wrapped with the command line.
	''' </summary>
	Public Function RunNoWait() As Boolean
		Dim RetVal As Boolean = True
		Dim cmd As Process
		Try
			cmd = New Process
			cmd.StartInfo.FileName = m_Command
			cmd.StartInfo.Arguments = m_CommandLineArgs
			cmd.StartInfo.UseShellExecute = True
			cmd.Start()
		Catch Ex As Exception
			RetVal = False
			Throw New Exception("An error occurred running " + m_Command + " " + m_CommandLineArgs, Ex)
		Finally
			cmd = Nothing
		End Try

		Return RetVal
	End Function

	''' <summary>
	''' As RunNoWait, with the started program's window shown (e.g. to open a file in its
	''' program).
	''' </summary>
	Public Function RunNoWaitNotHidden() As Boolean
		Dim cmd As New Process
		cmd.StartInfo.FileName = m_Command
		cmd.StartInfo.Arguments = m_CommandLineArgs
		cmd.StartInfo.UseShellExecute = True
		cmd.StartInfo.WindowStyle = ProcessWindowStyle.Normal
		Try
			cmd.Start()
		Catch Ex As Exception
			Throw New Exception("An error occurred running " + m_Command + " " + m_CommandLineArgs, Ex)
		End Try
		Return True
	End Function
#End Region

End Class

''' <summary>
''' Keeps name/value parameters in an XML file. Every public operation except Replace reloads or
''' rewrites the file and then drops the list in memory, so the file is the lasting state. Errors
''' are caught and described in LastError rather than thrown.
''' </summary>
Public Class CRParameterFunctions
#Region "Private Members"
	Dim m_Filename As String
	Dim m_Parameter As CRParametersCollection
	Dim m_FileTimeout As Integer
	Dim infile_stream As FileStream
	Dim m_LastError As String

#End Region

#Region "Public Properties"

#Region "Constructors"

	''' <summary>
	''' Creates the file's folder when it is missing, ignoring any failure, and raises a timeout
	''' below 30 to 30 retries.
	''' </summary>
	Sub New(ByVal filename As String, ByVal FileTimeout As Integer)

		m_Filename = filename
		m_Parameter = Nothing
		Try
			Dim pf As String = ExtractParamPath(filename)
			If Not (Directory.Exists(pf)) Then
				Directory.CreateDirectory(pf)
			End If
		Catch
		End Try

		If FileTimeout < 30 Then
			m_FileTimeout = 30
		Else
			m_FileTimeout = FileTimeout
		End If

	End Sub
	Sub New()
		m_Filename = ""
		m_Parameter = Nothing
		m_FileTimeout = 30
	End Sub

#End Region

	''' <summary>
	''' Returns the text before the last backslash, so "a\b\p.xml" gives "a\b". With no backslash, j
	''' stays 0 and the result is empty.
	''' </summary>
	Private Function ExtractParamPath(ByVal FullFileName As String) As String
		Dim j As Integer
		Dim i As Integer
		Dim RetVal As String

		Dim CurFileName As String
		Try
			RetVal = FullFileName
			CurFileName = FullFileName
			For i = CurFileName.Length - 1 To 0 Step -1
				If CurFileName(i) = "\" Then
					j = i
					Exit For
				End If
			Next
			RetVal = FullFileName.Substring(0, j)

		Catch Ex As Exception
			RetVal = ""
		Finally

		End Try
		Return RetVal
	End Function
	Sub Cleanup()
		If infile_stream Is Nothing = False Then
			infile_stream.Close()
			infile_stream = Nothing
		End If
	End Sub

	Public Property Parameters() As CRParametersCollection
		Get
			Return m_Parameter
		End Get
		Set(ByVal Value As CRParametersCollection)

			m_Parameter = Value
		End Set
	End Property

	Public Property Filename() As String
		Get
			Return m_Filename
		End Get
		Set(ByVal Value As String)
			m_Filename = Value
		End Set
	End Property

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
	''' <summary>
	''' Builds LastError from the message, the inner message in brackets, the caller label and the
	''' stack trace, joined with CR LF.
	''' </summary>
	Private Sub ProcessException(ByVal Ex As Exception, ByVal udf As String)
		Dim ErrInfo As String
		Dim crlf As String = vbCr + vbLf

		If Ex Is Nothing = False Then
			ErrInfo = Ex.Message

			If Ex.InnerException Is Nothing = False Then
				ErrInfo = ErrInfo + crlf + " [" + Ex.InnerException.Message + "]"
			End If

			If udf Is Nothing = False Then
				ErrInfo = ErrInfo + crlf + udf
			End If


			If Ex.StackTrace Is Nothing = False Then
				ErrInfo = ErrInfo + crlf + crlf + Ex.StackTrace
			End If
		End If
		m_LastError = ErrInfo
	End Sub

#End Region

#Region "Operations"

	''' <summary>
	''' Writes crp as the whole file, replacing its contents; Nothing writes an empty list.
	''' </summary>
	Public Function CreateParameters(ByVal crp As CRParametersCollection) As Boolean
		Dim RetVal As Boolean
		Try
			RetVal = True

			m_Parameter = crp
			If m_Parameter Is Nothing = True Then
				m_Parameter = New CRParametersCollection
			End If
			RetVal = WriteParameterFile()

		Catch Ex As Exception
			ProcessException(Ex, "In CreateParameters")
			RetVal = False
		Finally
			m_Parameter = Nothing
			Cleanup()
		End Try
		Return RetVal

	End Function
	''' <summary>
	''' Updates every parameter whose trimmed name matches pName ignoring case, or appends a new
	''' one, then rewrites the file. Adding " path " over a stored "Path" changes that value rather
	''' than adding an entry. A missing file starts an empty list.
	''' </summary>
	Public Function AddParameter(ByVal pName As String, ByVal pValue As String) As Boolean
		Dim b As Boolean
		Dim p As CRParameter
		Dim RetVal As Boolean
		Dim enumerator As IEnumerator
		Try
			RetVal = True
			If System.IO.File.Exists(m_Filename) = True Then
				' A file that exists but can't be loaded is left as it is and the call fails, so its
				' stored parameters are not lost.
				If LoadParameterList() = False Then
					RetVal = False
				End If
			Else
				m_Parameter = New CRParametersCollection
			End If
			If m_Parameter Is Nothing = False Then

				' Check for existing parameter with this name and replace the value

				b = False
				enumerator = m_Parameter.GetEnumerator
				While enumerator.MoveNext()
					p = CType(enumerator.Current, CRParameter)
					If p.pName.ToUpper.Trim = pName.ToUpper.Trim Then
						b = True
						p.pValue = pValue
					End If
				End While
				If b = False Then
					p = New CRParameter
					p.pName = pName
					p.pValue = pValue
					m_Parameter.Add(p)
				End If
				RetVal = WriteParameterFile()
			End If
		Catch Ex As Exception
			ProcessException(Ex, "In AddParameter")
			RetVal = False
		Finally
			m_Parameter = Nothing
			Cleanup()
		End Try
		Return RetVal
	End Function

	''' <summary>
	''' Replaces each &lt;CRP&gt;name&lt;/CRP&gt; token, with the name trimmed and matched
	''' case-sensitively, in list order: Dir = X turns "copy &lt;CRP&gt;Dir&lt;/CRP&gt;" into "copy
	''' X". The list is loaded only if none is held and is kept afterwards for later calls. Empty
	''' text returns unchanged, and on error the input comes back.
	''' </summary>
	Public Function Replace(ByVal sText As String) As String
		Dim p As CRParameter
		Dim RetVal As String
		Dim enumerator As IEnumerator
		Try
			If sText = "" Then
				RetVal = sText
			Else

				If m_Parameter Is Nothing = True Then
					LoadParameterList()
				End If

				If m_Parameter Is Nothing = False Then
					RetVal = sText
					enumerator = m_Parameter.GetEnumerator
					While enumerator.MoveNext
						p = CType(enumerator.Current, CRParameter)
						RetVal = RetVal.Replace("<CRP>" + p.pName.Trim + "</CRP>", p.pValue)
					End While
				Else
					RetVal = sText
				End If
			End If
		Catch Ex As Exception
			ProcessException(Ex, "In CRParameters.Replace")
			RetVal = sText
		Finally
			p = Nothing
			Cleanup()
		End Try

		Return RetVal
	End Function
	Public Function ClearParameters() As Boolean
		Dim RetVal As Boolean = True
		Try
			m_Parameter = New CRParametersCollection
			RetVal = WriteParameterFile()

		Catch Ex As Exception
			ProcessException(Ex, "In ClearParameters")
			RetVal = False
		Finally
			m_Parameter = Nothing
			Cleanup()
		End Try
		Return RetVal

	End Function
	''' <summary>
	''' After success the list stays readable through Parameters. A missing file is first written
	''' empty. The file is opened for reading with no sharing, and the Finally sets the result from
	''' m_Parameter.
	''' </summary>
	Public Function LoadParameterList() As Boolean
		Dim RetVal As Boolean = True
		m_Parameter = Nothing


		Cleanup()

		Try
			If System.IO.File.Exists(m_Filename) = False Then
				m_Parameter = New CRParametersCollection
				WriteParameterFile()
			End If

			If GetLockedFileHandle(FileMode.Open, FileAccess.Read) = True Then
				If infile_stream Is Nothing = False Then
					Dim infile_xml As New XmlSerializer(GetType(CRParametersCollection))
					m_Parameter = CType(infile_xml.Deserialize(infile_stream), CRParametersCollection)
					RetVal = True

				Else
					RetVal = False
				End If
			End If

		Catch Ex As Exception
			ProcessException(Ex, "In LoadParameterList")
			RetVal = False
			m_Parameter = Nothing

		Finally
			If m_Parameter Is Nothing Then
				RetVal = False
			Else
				RetVal = True
			End If

			Cleanup()
		End Try

		Return RetVal

	End Function
	''' <summary>
	''' FileMode.Create empties or creates the file before m_Parameter is serialized into it.
	''' </summary>
	Private Function WriteParameterFile() As Boolean
		Dim RetVal As Boolean

		Try
			Cleanup()
			If GetLockedFileHandle(FileMode.Create, FileAccess.Write) = True Then
				Dim outfile_xml As New XmlSerializer(GetType(CRParametersCollection))
				outfile_xml.Serialize(infile_stream, m_Parameter)
				RetVal = True
			Else
				RetVal = False
			End If
		Catch Ex As Exception
			ProcessException(Ex, "In CRParameters.WriteParameterFile")
			RetVal = False
		Finally
			Cleanup()
		End Try

		Return RetVal

	End Function
	''' <summary>
	''' Uses the same retry loop as CRUniqueId: one attempt a second until failures exceed
	''' m_FileTimeout, so the minimum of 30 allows up to 31 attempts. Each failure overwrites
	''' LastError, which keeps the last open error even after a later success.
	''' </summary>
	Private Function GetLockedFileHandle(ByVal fm As System.IO.FileMode, ByVal fa As System.IO.FileAccess) As Boolean
		Dim Working As Boolean = True
		Dim cnt As Integer = 0
		Dim RetVal As Boolean = False

		While (Working)
			Try
				infile_stream = New FileStream(m_Filename, fm, fa, FileShare.None)
				RetVal = True
				Working = False
			Catch Ex As Exception
				ProcessException(Ex, "In CRParameters.GetLockedFileHandle")
				infile_stream = Nothing
				Working = True
			Finally
				If RetVal = False Then
					cnt += 1
					Thread.Sleep(1000)
					If cnt > m_FileTimeout Then
						Working = False
					End If
				Else
					Working = False
				End If
			End Try
		End While
		If infile_stream Is Nothing Then
			RetVal = False
		End If
		Return RetVal
	End Function

	''' <summary>
	''' Returns a "Parameter" table with Name and Value columns for the last LastNumEvents
	''' parameters in file order: 10 stored with 3 asked gives StartCount 7 and rows 7 to 9. Asking
	''' for more than are stored, or for 0 or less, gives all rows. A failed load or an error yields
	''' a table with no columns.
	''' </summary>
	Public Function GetDataTable(ByVal LastNumEvents As Long) As DataTable
		Dim CurParam As CRParameter
		Dim dr As DataRow
		Dim RetVal As DataTable
		Dim Countbegin As Long
		Dim CurCount As Long
		Dim StartCount As Long
		Dim enumerator As IEnumerator
		Try
			If LoadParameterList() = False Then
				RetVal = New DataTable("Parameter")
			Else
				Countbegin = m_Parameter.ParameterCount
				If LastNumEvents > 0 Then
					If Countbegin < LastNumEvents Then
						LastNumEvents = 0
						StartCount = 0
					Else
						StartCount = Countbegin - LastNumEvents
					End If
				Else
					StartCount = 0
				End If
				CurCount = 0
				If m_Parameter Is Nothing = False Then
					RetVal = New DataTable("Parameter")
					RetVal.Columns.Add(New DataColumn("Name"))
					RetVal.Columns.Add(New DataColumn("Value"))
					enumerator = m_Parameter.GetEnumerator
					While enumerator.MoveNext()
						CurParam = CType(enumerator.Current, CRParameter)
						If CurCount >= StartCount Then
							dr = RetVal.NewRow
							dr("Name") = CurParam.pName
							dr("Value") = CurParam.pValue

							RetVal.Rows.Add(dr)
						End If
						CurCount += 1
					End While
				Else
					RetVal = New DataTable("Parameter")
				End If
			End If
		Catch Ex As Exception
			RetVal = New DataTable("Parameter")
		Finally
			m_Parameter = Nothing
			Cleanup()
		End Try
		Return RetVal
	End Function
#End Region

End Class

''' <summary>
''' The public fields and parameterless constructor serve XmlSerializer; the ISerializable members
''' serve formatter serialization, under the entries "pName" and "pValue".
''' </summary>
<Serializable()> _
Public Class CRParameter
	Implements ISerializable

	Public pName As String
	Public pValue As String

    Sub New()
        pName = ""
        pValue = ""
    End Sub
    Sub New(ByVal Name As String, ByVal Value As String)
        pName = Name
        pValue = Value
    End Sub

    ''' <summary>
    ''' A missing or unreadable entry leaves that field Nothing instead of failing the whole object.
    ''' </summary>
    Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Try
            pName = info.GetValue("pName", GetType(String))
        Catch Ex As Exception
            pName = Nothing
        End Try
        Try
            pValue = info.GetValue("pValue", GetType(String))

        Catch Ex As Exception
            pValue = Nothing
        End Try

    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        info.AddValue("pName", pName)
        info.AddValue("pValue", pValue)
    End Sub
End Class

''' <summary>
''' A typed list over CollectionBase; XmlInclude lets XmlSerializer write and read the CRParameter
''' elements in it.
''' </summary>
<Serializable()> _
<XmlInclude(GetType(CRParameter))> _
Public Class CRParametersCollection
    Inherits System.Collections.CollectionBase

	Sub New()

	End Sub

#Region "IList Implementation"
    ''' <summary>
    ''' A value that isn't a CRParameter throws InvalidCastException, so only CRParameter items get
    ''' in.
    ''' </summary>
    Public Sub Add(ByVal Value As Object)
        InnerList.Add(CType(Value, CRParameter))
    End Sub
    Public Function Add(ByVal Value As CRParameter) As CRParameter
        InnerList.Add(Value)
        Return Value
    End Function
    Public Function ParameterCount() As Integer
        Return InnerList.Count
    End Function
    Default Public Property Item(ByVal idx As Integer) As CRParameter
        Get

            Return CType(InnerList.Item(idx), CRParameter)
        End Get
        Set(ByVal value As CRParameter)
            InnerList.Item(idx) = value
        End Set
    End Property


    ''' <summary>
    ''' Finds p by reference, since CRParameter doesn't override Equals, and returns that element,
    ''' which is p itself. A p not in the list gives index -1, and Item throws.
    ''' </summary>
    Public Function ItemData(ByVal p As CRParameter) As CRParameter
        Dim idx As Integer
        idx = InnerList.IndexOf(p)

        Return CType(InnerList.Item(idx), CRParameter)
    End Function

    Public Function IndexOf(ByVal p As CRParameter) As Integer
        Dim j As Integer = InnerList.IndexOf(p)
        Return j
    End Function
    ''' <summary>
    ''' Matches the name exactly and case-sensitively, and keeps scanning, so with duplicates the
    ''' last match's index wins; -1 means no match.
    ''' </summary>
    Public Function IndexOf(ByVal pName As String) As Integer
        Dim RetVal As Integer = -1
        Dim p As CRParameter
        Dim enumerator As IEnumerator
        enumerator = InnerList.GetEnumerator
        While enumerator.MoveNext
            p = CType(enumerator.Current, CRParameter)
            If p.pName = pName Then
                RetVal = InnerList.IndexOf(p)
            End If
        End While
        Return RetVal
    End Function

    Public Sub Remove(ByVal p As CRParameter)
        InnerList.Remove(p)
    End Sub
    ''' <summary>
    ''' Removes the first occurrence of the object found at Index; an index out of range throws from
    ''' Item.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        Dim p As CRParameter
        p = CType(InnerList.Item(Index), CRParameter)
        If p Is Nothing = False Then
            InnerList.Remove(p)
        End If

    End Sub

    ''' <summary>
    ''' Replaces every &lt;CRP&gt;name&lt;/CRP&gt; token with the parameter's value, as
    ''' CRParameterFunctions.Replace does with the parameter file.
    ''' </summary>
    Public Function Replace(ByVal sText As String) As String
        ' Works on the list in memory and never reads a file; Nothing and empty text come back
        ' unchanged.
        If sText Is Nothing OrElse sText = "" Then Return sText
        Dim RetVal As String = sText
        For Each p As CRParameter In InnerList
            RetVal = RetVal.Replace("<CRP>" + p.pName.Trim + "</CRP>", p.pValue)
        Next
        Return RetVal
    End Function

    ''' <summary>
    ''' Swaps the named parameter (as IndexOf(pName) finds it) with the one before it. An unknown
    ''' name or the first parameter leaves the order as it is.
    ''' </summary>
    Public Sub MoveUp(ByVal pName As String)
        Dim idx As Integer = IndexOf(pName)
        ' Index 0 (already first) and -1 (not found) stop here; index 2 swaps items 2 and 1.
        If idx < 1 Then Exit Sub
        Dim p As Object = InnerList.Item(idx)
        InnerList.Item(idx) = InnerList.Item(idx - 1)
        InnerList.Item(idx - 1) = p
    End Sub
    ''' <summary>
    ''' Swaps the named parameter with the one after it. An unknown name or the last parameter
    ''' leaves the order as it is.
    ''' </summary>
    Public Sub MoveDown(ByVal pName As String)
        Dim idx As Integer = IndexOf(pName)
        ' With 3 items, index 2 is last and stops here; index 0 swaps with item 1.
        If idx < 0 OrElse idx >= InnerList.Count - 1 Then Exit Sub
        Dim p As Object = InnerList.Item(idx)
        InnerList.Item(idx) = InnerList.Item(idx + 1)
        InnerList.Item(idx + 1) = p
    End Sub
#End Region


End Class
