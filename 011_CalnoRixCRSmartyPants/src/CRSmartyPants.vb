Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Threading
Imports CREncryption.CRCryptographyServices

''' <summary>
''' Keeps a list of VISScheme entries in a binary file, each entry keyed by the pair KeyName and
''' KeyID with an integer OnOff value. Every public change reloads the whole file into mSchesmes,
''' edits the list and writes it all back, so between calls the file, not memory, holds the current
''' state. KeyName and KeyID are encrypted only on disk; in memory they stay plain text.
''' </summary>
Public Class LicenseSchemeFunctions

	''' <summary>
	''' Path of the scheme file that LoadSchemes reads and SaveSchemes rewrites.
	''' </summary>
	Private mstrFilename As String
	Private mSchesmes As VISSchemes

	''' <summary>
	''' Number of failed open attempts TryToOpenFile tolerates, each followed by a one-second sleep;
	''' the constructors never set it below 10.
	''' </summary>
	Private mFileLocked_Timeout As Integer
	''' <summary>
	''' Stream shared by LoadSchemes, SaveSchemes and Cleanup. LoadSchemes leaves it open after a
	''' successful read, and Cleanup closes it. SaveSchemes calls Cleanup before it reopens the file
	''' for writing.
	''' </summary>
	Private mFileStream As FileStream


	''' <summary>
	''' Uses the application's base directory, appending a backslash when it is missing so that the
	''' file name joins into a valid path.
	''' </summary>
	Public Sub New()
		Dim strLocalPath As String
		strLocalPath = System.AppDomain.CurrentDomain.BaseDirectory
		If strLocalPath.Chars(strLocalPath.Length - 1) <> "\"c Then
			strLocalPath = strLocalPath & "\"
		End If

		mstrFilename = strLocalPath & "VISScheme.dll"

		mSchesmes = Nothing
		mFileLocked_Timeout = 10
	End Sub

	''' <summary>
	''' Timeouts below 10 are raised to 10, so a caller passing 0 still gets the same retry length
	''' as the default constructor.
	''' </summary>
	Public Sub New(ByVal filename As String, ByVal FileTimeout As Integer)
		mstrFilename = filename
		mSchesmes = Nothing
		If FileTimeout < 10 Then
			mFileLocked_Timeout = 10
		Else
			mFileLocked_Timeout = FileTimeout
		End If
	End Sub

	''' <summary>
	''' Does nothing when no stream is open, so callers can invoke it repeatedly.
	''' </summary>
	Public Sub Cleanup()
		If mFileStream Is Nothing = False Then
			mFileStream.Close()
			mFileStream = Nothing
		End If
	End Sub

	Public ReadOnly Property Filename() As String
		Get
			Return mstrFilename
		End Get
	End Property

	Public ReadOnly Property FileTimeout() As Integer
		Get
			Return mFileLocked_Timeout
		End Get
	End Property
	''' <summary>
	''' None of this class's mutating methods writes a list set here, because each one first reloads
	''' or rebuilds mSchesmes.
	''' </summary>
	Public Property Schemes() As VISSchemes
		Get
			Return mSchesmes
		End Get
		Set(ByVal Value As VISSchemes)
			mSchesmes = Value
		End Set
	End Property

	''' <summary>
	''' Imports tab-separated lines of KeyName, KeyID and OnOff from ThePath; for example
	''' "ODBC&lt;tab&gt;K1&lt;tab&gt;1" gives KeyName ODBC, KeyID K1 and OnOff 1. Each accepted line
	''' goes through CreateOrReplaceScheme, so the scheme file is reloaded and rewritten once per
	''' line.
	''' </summary>
	Public Sub UpdateFromFile(ByVal ThePath As String)
		Dim myFileStream As FileStream
		Dim strLine As String
		Dim os As StreamReader
		Dim keyName As String
		Dim keyID As String
		Dim OFF_ON As String
		Dim NewScheme As VISScheme
		Dim sParts() As String
		Try
			'load the scheme properties
			If TryToOpenFile(myFileStream, ThePath, FileMode.Open, FileAccess.Read) = True Then
				If myFileStream Is Nothing = False Then
					os = New StreamReader(myFileStream)
					While os.Peek > -1
						strLine = os.ReadLine
						sParts = strLine.Split(ControlChars.Tab)
						' An upper bound of 2 means exactly three fields. A line with two fields
						' (upper bound 1) or four fields (upper bound 3) is ignored.
						If sParts.GetUpperBound(0) = 2 Then
							keyName = sParts(0)
							keyID = sParts(1)
							OFF_ON = sParts(2)
							NewScheme = New VISScheme
							NewScheme.KeyName = keyName
							NewScheme.KeyID = keyID
							If OFF_ON.Trim = "" Then
								OFF_ON = 0
							End If
							' The string converts implicitly to Integer. A non-numeric value
							' throws, and the Catch rethrows it, so lines imported before it
							' remain saved.
							NewScheme.OnOff = OFF_ON
							CreateOrReplaceScheme(NewScheme)
						End If
					End While
				End If
			End If
		Catch ex As Exception
			' The Finally still closes the reader and the stream before the exception leaves the
			' method.
			Throw ex
		Finally
			' Closing the reader also closes its underlying stream. The close below is guarded,
			' and any exception it raises is swallowed.
			If os Is Nothing = False Then
				Try
					os.Close()
				Catch exx As Exception
				Finally
					os = Nothing
				End Try
			End If
			If myFileStream Is Nothing = False Then
				Try
					myFileStream.Close()
				Catch exx As Exception
				Finally
					myFileStream = Nothing
				End Try
			End If
		End Try
	End Sub
	''' <summary>
	''' Removes every scheme whose KeyID matches, using one RemoveScheme call per scheme, and each
	''' call reloads and rewrites the file.
	''' </summary>
	Public Function RemoveSchemeKeyIDSet(ByVal KeyID As String)
		Dim schemes As VISSchemes
		Dim Scheme As VISScheme

		'load the scheme properties
		If IO.File.Exists(mstrFilename) Then
			If LoadSchemes() = False Then
				mSchesmes = New VISSchemes
			End If
		Else
			mSchesmes = New VISSchemes
		End If

		' GetSchemes returns copies in a new collection, so this loop is not disturbed when
		' RemoveScheme reloads and shrinks mSchesmes.
		schemes = mSchesmes.GetSchemes(KeyID)
		For Each Scheme In schemes
			RemoveScheme(Scheme.KeyName, Scheme.KeyID)
		Next

	End Function
	''' <summary>
	''' Unlike the set methods, this returns False when the file is missing or unreadable instead of
	''' starting an empty list. It returns True when a matching pair was found and removed; the
	''' result of the save is not checked.
	''' </summary>
	Public Function RemoveScheme(ByVal KeyName As String, ByVal KeyID As String) As Boolean
		Dim result As Boolean

		result = True

		'load the scheme properties
		If IO.File.Exists(mstrFilename) Then
			If LoadSchemes() = False Then
				Return False
			End If
		Else
			Return False
		End If

		result = mSchesmes.Remove(KeyName, KeyID)
		If result = True Then
			SaveSchemes()
		End If
		Return result
	End Function
	''' <summary>
	''' Creates a new KeyID with one entry per name in the fixed list below, each with OnOff 0. It
	''' returns "OK" or an error text instead of throwing, and leaves the file untouched when the
	''' KeyID already exists.
	''' </summary>
	Public Function CreateNewKeyIdSet(ByVal KeyID As String) As String
		Dim schemes() As String
		Dim newScheme As VISScheme

		'load the scheme properties
		If IO.File.Exists(mstrFilename) Then
			If LoadSchemes() = False Then
				mSchesmes = New VISSchemes
			End If
		Else
			mSchesmes = New VISSchemes
		End If

		If mSchesmes.DoesKeyIDExist(KeyID) = True Then
			Return "ERROR: Key ID already exists"
		End If
		Dim text As String
		text = "BEACON,ODBC,OLEDB,MSSQL,GENPROV,ACCESS,EXCEL,TEXT,HASH,JOIN,FTP,EMAIL,EXEC,BATCH,ORCL,EDI"
		' The second part starts with a comma so the last name of the first part and the first
		' name of the second stay separate after Split. The list yields 26 names.
		text = text & ",BATCHSQL,COMMENT,CODESTORE,PERSSERV,METADATA,EXECCOMP,DLLCOMP,SOURCE,ENTERPRISE,SCHEDULING"
		schemes = text.Split(","c)
		For Each Str As String In schemes
			newScheme = New VISScheme
			newScheme.KeyID = KeyID
			newScheme.KeyName = Str.Trim
			newScheme.OnOff = 0
			' Each entry goes through CreateOrReplaceScheme, so the file is reloaded and rewritten
			' 26 times.
			CreateOrReplaceScheme(newScheme)
		Next
		Return "OK"
	End Function
	''' <summary>
	''' Duplicates every entry of KeyID under AsKeyID, keeping each KeyName and OnOff. It returns an
	''' error text when the source is absent or the target already exists, so it never merges into
	''' an existing set.
	''' </summary>
	Public Function CopySchemeIDSet(ByVal KeyID As String, ByVal AsKeyID As String) As String
		Dim schemes As VISSchemes
		Dim Scheme As VISScheme, NewScheme As VISScheme

		'load the scheme properties
		If IO.File.Exists(mstrFilename) Then
			If LoadSchemes() = False Then
				mSchesmes = New VISSchemes
			End If
		Else
			mSchesmes = New VISSchemes
		End If

		If mSchesmes.DoesKeyIDExist(KeyID) = False Then
			Return "ERROR: Key ID " & KeyID & " does not exist"
		End If
		If mSchesmes.DoesKeyIDExist(AsKeyID) = True Then
			Return "ERROR: Key ID " & AsKeyID & " already exists"
		End If
		schemes = mSchesmes.GetSchemes(KeyID)
		For Each Scheme In schemes
			NewScheme = New VISScheme
			NewScheme.KeyID = AsKeyID
			NewScheme.KeyName = Scheme.KeyName
			NewScheme.OnOff = Scheme.OnOff
			CreateOrReplaceScheme(NewScheme)
		Next
		Return "OK"
	End Function
	''' <summary>
	''' Updates or adds one entry, matched by its KeyName and KeyID pair. A Nothing argument counts
	''' as success and leaves the file alone. If the file exists but cannot be loaded, it returns
	''' False and writes nothing; if the file does not exist, a fresh list is started and saved,
	''' which creates the file.
	''' </summary>
	Public Function CreateOrReplaceScheme(ByVal obj As VISScheme) As Boolean
		Dim index As Integer
		If obj Is Nothing Then
			Return True
		End If

		'load the scheme properties
		If IO.File.Exists(mstrFilename) Then
			If LoadSchemes() = False Then
				Return False
			End If
		Else
			mSchesmes = New VISSchemes
		End If

		index = -1
		If mSchesmes Is Nothing = False Then
			' Returns the index of the last entry with this pair, or -1 when there is none.
			index = mSchesmes.IndexOf(obj.KeyName, obj.KeyID)
			If index >= 0 Then
				' The stored object is updated field by field. The caller's obj enters the list
				' only when no match exists.
				mSchesmes(index).KeyName = obj.KeyName
				mSchesmes(index).KeyID = obj.KeyID
				mSchesmes(index).OnOff = obj.OnOff
			Else
				mSchesmes.Add(obj)
			End If
			SaveSchemes()
		End If
		' Ensures no stream remains open when the method returns.
		Cleanup()
		Return True
	End Function

	''' <summary>
	''' Replaces mSchesmes with the deserialized list and decrypts KeyID and KeyName of each entry.
	''' The result depends only on whether mSchesmes ends up non-Nothing. A file that cannot be
	''' opened, a deserialize error or a Nothing payload each give False and leave mSchesmes
	''' Nothing. On success the read stream stays open in mFileStream until Cleanup.
	''' </summary>
	Public Function LoadSchemes() As Boolean
		Dim brfmt As BinaryFormatter
		Dim result As Boolean

		result = True
		' Cleared first so every failure path leaves Nothing rather than a stale list.
		mSchesmes = Nothing
		Cleanup()

		Try

			If TryToOpenFile(mFileStream, Me.mstrFilename, FileMode.Open, FileAccess.Read) = True Then
				If mFileStream Is Nothing = False Then
					brfmt = New BinaryFormatter
					' Each entry is rebuilt through VISScheme's serialization constructor.
					mSchesmes = brfmt.Deserialize(mFileStream)
					If mSchesmes Is Nothing = False Then
						' finally decrypt it
						Dim vs As VISScheme
						For Each vs In mSchesmes
							vs.KeyID = DecryptString("getVersion", vs.KeyID)
							vs.KeyName = DecryptString("getVersion", vs.KeyName)
						Next
					End If
					result = True
				Else
					result = False
				End If
			End If
		Catch ex As Exception
			' not concerned that might be an error
			' simply set unregistered
			result = False
			mSchesmes = Nothing
			Cleanup()
		Finally
			If brfmt Is Nothing = False Then
				brfmt = Nothing
			End If
			' The outcome is decided here from mSchesmes alone, overriding the values set in the
			' Try and Catch.
			If mSchesmes Is Nothing Then
				result = False
				Cleanup()
			Else
				result = True
			End If
		End Try

		Return result
	End Function

	''' <summary>
	''' Writes mSchesmes to the scheme file. KeyID and KeyName are encrypted in place before
	''' Serialize and decrypted right after it, so the file holds cipher text while the list stays
	''' plain for later lookups. It returns False when the file cannot be opened or writing throws.
	''' </summary>
	Private Function SaveSchemes() As Boolean
		Dim brfmt As BinaryFormatter
		Dim result As Boolean
		Dim vs As VISScheme

		result = False
		Try
			Cleanup()
			' FileMode.Create empties an existing file before writing.
			If TryToOpenFile(mFileStream, Me.mstrFilename, FileMode.Create, FileAccess.Write) = True Then
				If mSchesmes Is Nothing = False Then
					' first encrypt it
					For Each vs In mSchesmes
						vs.KeyID = EncryptString("getVersion", vs.KeyID)
						vs.KeyName = EncryptString("getVersion", vs.KeyName)
					Next
				End If
				brfmt = New BinaryFormatter
				brfmt.Serialize(mFileStream, mSchesmes)
				If mSchesmes Is Nothing = False Then
					' finally decrypt it
					Dim vs2 As VISScheme
					For Each vs2 In mSchesmes
						vs2.KeyID = DecryptString("getVersion", vs2.KeyID)
						vs2.KeyName = DecryptString("getVersion", vs2.KeyName)
					Next
				End If
				result = True
				' The Return inside the Try still runs the Finally, which closes the stream.
				Return result
			Else
				result = False
				Return result
			End If
		Catch ex As Exception
			' not concerned that might be an error
			' simply do not register
			result = False
		Finally
			Cleanup()
			If brfmt Is Nothing = False Then
				brfmt = Nothing
			End If
		End Try
		Return result
	End Function

	''' <summary>
	''' Opens filename with the given mode and access, lets others read and write it at the same
	''' time, and retries after any exception. After each failure it sleeps one second and gives up
	''' once the failure count exceeds mFileLocked_Timeout. With the minimum of 10 that is 11
	''' attempts and about 11 seconds of waiting, after which fsTest is Nothing.
	''' </summary>
	Private Function TryToOpenFile(ByRef fsTest As FileStream, ByVal filename As String, ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
		Dim Loop_Ctr As Integer
		Dim Cont As Boolean
		Dim success As Boolean
		Dim ex As Exception

		Cont = True
		Loop_Ctr = 0
		success = False
		While Cont = True
			Try
				fsTest = New FileStream(filename, fm, fa, FileShare.ReadWrite)
				success = True
				Cont = False
			Catch ex
				fsTest = Nothing
				Cont = True
			Finally
				If success = False Then
					Loop_Ctr += 1
					Thread.Sleep(1000)
					' Loop_Ctr counts failures. With a timeout of 10, the 11th failure makes it 11
					' and ends the loop.
					If Loop_Ctr > mFileLocked_Timeout Then
						Cont = False
					End If
				Else
					Cont = False
				End If
			End Try
		End While
		If fsTest Is Nothing = True Then
			success = False
		End If
		Return success
	End Function

	''' <summary>
	''' A new Crypto built from the fixed key handles each call, so every string is encrypted on its
	''' own.
	''' </summary>
	Private Function EncryptString(ByVal Key As String, ByVal text As String) As String
		Dim Security As New Crypto(Key)
		Dim res As String

		res = Security.EncryptString(text)

		Security = Nothing
		Return res
	End Function
	Private Function DecryptString(ByVal Key As String, ByVal text As String) As String
		Dim Security As Crypto, result As String
		Security = New Crypto(Key)
		result = Security.DecryptString(text)
		' Strips null and space characters from both ends of the decrypted text so it compares
		' equal to plain values. Values that really begin or end with spaces lose them.
		result = result.Trim(ControlChars.NullChar, " "c)
		Security = Nothing
		Return result
	End Function

End Class


''' <summary>
''' Holds seven string fields saved to VIS.DLL in the application's base directory. Each field is
''' encrypted separately, with the same key and Crypto helper as the scheme file. Custom
''' ISerializable keeps the stored value names equal to the field names.
''' </summary>
<Serializable()> Public Class VISLicFile
	Implements ISerializable


	Public ma As String
	Public sn As String
	Public un As String
	Public co As String
	Public de As String
	Public di As String
	Public kod As String
	Public Sub New()
		MyBase.New()
		ma = ""
		sn = ""
		un = ""
		co = ""
		de = ""
		di = ""
		kod = ""
	End Sub

	''' <summary>
	''' Serialization constructor used by BinaryFormatter. Each field is read in its own Try, so a
	''' value missing from the stream becomes an empty string instead of failing the whole load.
	''' </summary>
	Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

		Try
			ma = CStr(info.GetValue("ma", GetType(String)))
		Catch ex As Exception
			ma = ""
		End Try

		Try
			sn = CStr(info.GetValue("sn", GetType(String)))
		Catch ex As Exception
			sn = ""
		End Try

		Try
			un = CStr(info.GetValue("un", GetType(String)))
		Catch ex As Exception
			un = ""
		End Try

		Try
			co = CStr(info.GetValue("co", GetType(String)))
		Catch ex As Exception
			co = ""
		End Try


		Try
			de = CStr(info.GetValue("de", GetType(String)))
		Catch ex As Exception
			de = ""
		End Try

		Try
			di = CStr(info.GetValue("di", GetType(String)))
		Catch ex As Exception
			di = ""
		End Try


		Try
			kod = CStr(info.GetValue("kod", GetType(String)))
		Catch ex As Exception
			kod = ""
		End Try

	End Sub

#Region "ISerializable Members"

	''' <summary>
	''' The names written here must match those the constructor above reads.
	''' </summary>
	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		info.AddValue("ma", ma)
		info.AddValue("sn", sn)
		info.AddValue("un", un)
		info.AddValue("co", co)
		info.AddValue("de", de)
		info.AddValue("di", di)
		info.AddValue("kod", kod)
	End Sub

#End Region

	''' <summary>
	''' Deserializes the file into a separate instance and decrypts its fields into this instance.
	''' This instance's fields stay unchanged when the file cannot be opened or deserialized.
	''' </summary>
	Public Function Load() As Boolean

		Dim brfmt As BinaryFormatter
		Dim thisVISLicFile As VISLicFile
		Dim fsTest As FileStream
		Dim strLocalPath As String
		Dim result As Boolean
		strLocalPath = System.AppDomain.CurrentDomain.BaseDirectory
		If strLocalPath.Chars(strLocalPath.Length - 1) <> "\"c Then
			strLocalPath = strLocalPath & "\"
		End If
		result = True
		Try
			If TryToOpenFile(fsTest, strLocalPath & "VIS.DLL", FileMode.Open, FileAccess.Read) = True Then
				If fsTest Is Nothing = False Then
					brfmt = New BinaryFormatter
					thisVISLicFile = brfmt.Deserialize(fsTest)
					' finally decrypt it
					If thisVISLicFile Is Nothing = False Then
						ma = DecryptString("getVersion", thisVISLicFile.ma)
						sn = DecryptString("getVersion", thisVISLicFile.sn)
						un = DecryptString("getVersion", thisVISLicFile.un)
						co = DecryptString("getVersion", thisVISLicFile.co)
						de = DecryptString("getVersion", thisVISLicFile.de)
						di = DecryptString("getVersion", thisVISLicFile.di)
						kod = DecryptString("getVersion", thisVISLicFile.kod)
					End If
					result = True
				Else
					result = False
				End If
			End If
		Catch ex As Exception
			' not concerned that might be an error
			' simply set unregistered
			result = False
			thisVISLicFile = Nothing
		Finally
			If brfmt Is Nothing = False Then
				brfmt = Nothing
			End If
			If fsTest Is Nothing = False Then
				Try
					fsTest.Close()
				Catch ex As Exception

				Finally
					fsTest = Nothing
				End Try
			End If
			If thisVISLicFile Is Nothing Then
				thisVISLicFile = Nothing
			Else
				result = True
			End If
		End Try
		Return result
	End Function

	''' <summary>
	''' Writes encrypted copies of the fields through a fresh VISLicFile, so this instance's fields
	''' stay plain after saving. FileMode.Create truncates the file, and the Finally closes the
	''' stream even after the Return.
	''' </summary>
	Public Function Save() As Boolean
		Dim brfmt As BinaryFormatter
		Dim fsTest As FileStream
		Dim strLocalPath As String
		Dim result As Boolean
		Dim thisVISLicFile As VISLicFile
		strLocalPath = System.AppDomain.CurrentDomain.BaseDirectory
		If strLocalPath.Chars(strLocalPath.Length - 1) <> "\"c Then
			strLocalPath = strLocalPath & "\"
		End If
		result = False
		Try
			If TryToOpenFile(fsTest, strLocalPath & "VIS.DLL", FileMode.Create, FileAccess.Write) = True Then
				' first encrypt it
				thisVISLicFile = New VISLicFile
				If thisVISLicFile Is Nothing = False Then
					thisVISLicFile.ma = EncryptString("getVersion", ma)
					thisVISLicFile.sn = EncryptString("getVersion", sn)
					thisVISLicFile.un = EncryptString("getVersion", un)
					thisVISLicFile.co = EncryptString("getVersion", co)
					thisVISLicFile.de = EncryptString("getVersion", de)
					thisVISLicFile.di = EncryptString("getVersion", di)
					thisVISLicFile.kod = EncryptString("getVersion", kod)
				End If

				brfmt = New BinaryFormatter
				brfmt.Serialize(fsTest, thisVISLicFile)
				result = True
				Return result
			Else
				result = False
				Return result
			End If
		Catch ex As Exception
			' not concerned that might be an error
			' simply do not register
			result = False
		Finally
			If brfmt Is Nothing = False Then
				brfmt = Nothing
			End If
			If fsTest Is Nothing = False Then
				Try
					fsTest.Close()
				Catch ex As Exception

				Finally
					fsTest = Nothing
				End Try
			End If
		End Try
		Return result
	End Function

	''' <summary>
	''' Same retry loop as in LicenseSchemeFunctions but with a fixed limit of 10: up to 11
	''' attempts, with a one-second sleep after each failure.
	''' </summary>
	Private Function TryToOpenFile(ByRef fsTest As FileStream, ByVal filename As String, ByVal fm As FileMode, ByVal fa As FileAccess) As Boolean
		Dim Loop_Ctr As Integer
		Dim Cont As Boolean
		Dim success As Boolean
		Dim ex As Exception

		Cont = True
		Loop_Ctr = 0
		success = False
		While Cont = True
			Try
				fsTest = New FileStream(filename, fm, fa, FileShare.ReadWrite)
				success = True
				Cont = False
			Catch ex
				fsTest = Nothing
				Cont = True
			Finally
				If success = False Then
					Loop_Ctr += 1
					Thread.Sleep(1000)
					If Loop_Ctr > 10 Then
						Cont = False
					End If
				Else
					Cont = False
				End If
			End Try
		End While
		If fsTest Is Nothing = True Then
			success = False
		End If
		Return success
	End Function

	Private Function EncryptString(ByVal Key As String, ByVal text As String) As String
		Dim Security As New Crypto(Key)
		Dim res As String

		res = Security.EncryptString(text)

		Security = Nothing
		Return res
	End Function
	''' <summary>
	''' Same trimming as the scheme decryption, so loaded values lose leading and trailing nulls and
	''' spaces.
	''' </summary>
	Private Function DecryptString(ByVal Key As String, ByVal text As String) As String
		Dim Security As Crypto, result As String
		Security = New Crypto(Key)
		result = Security.DecryptString(text)
		result = result.Trim(ControlChars.NullChar, " "c)
		Security = Nothing
		Return result
	End Function


End Class

''' <summary>OnOff value of a switched-off scheme, as VISScheme.OnOffModes.Off.</summary>
Public Enum SchemeOnOff
	OFFX = 0
End Enum

''' <summary>
''' One scheme entry: a KeyName and KeyID pair with an integer OnOff. Custom serialization names the
''' three values explicitly and tolerates missing ones when loading.
''' </summary>
<Serializable()> Public Class VISScheme
	Implements ISerializable

	Public KeyName As String
	Public KeyID As String
	''' <summary>
	''' 0 means off. UpdateFromFile stores whatever integer the import file gives.
	''' </summary>
	Public OnOff As Integer

	''' <summary>Value of OnOff for a switched-off feature; other code tests OnOff = 0.</summary>
	Public Enum FeatureStatus
		CR_Disabled = 0
	End Enum
	Public Enum OnOffModes
		Off = 0
	End Enum

	Public Sub New()
		MyBase.New()
		KeyName = ""
		KeyID = ""
		OnOff = 0
	End Sub

#Region "ISerializable Members"

	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		info.AddValue("KeyName", Me.KeyName)
		info.AddValue("KeyID", Me.KeyID)
		info.AddValue("OnOff", Me.OnOff)
	End Sub

	''' <summary>
	''' Each value is read in its own Try. A missing or unconvertible value falls back to "" or 0,
	''' so entries lacking OnOff load as off.
	''' </summary>
	Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

		Try
			KeyName = CStr(info.GetValue("KeyName", GetType(String)))
		Catch ex As Exception
			KeyName = ""
		End Try

		Try
			KeyID = CStr(info.GetValue("KeyID", GetType(String)))
		Catch ex As Exception
			KeyID = ""
		End Try

		Try
			OnOff = CInt(info.GetValue("OnOff", GetType(Integer)))
		Catch ex As Exception
			OnOff = 0
		End Try

	End Sub

#End Region

End Class

''' <summary>
''' Untyped CollectionBase list of VISScheme entries with lookups by KeyName, KeyID or both. Lookups
''' by the pair scan the whole list and report the last match, while DoesKeyIDExist and GetScheme
''' stop at the first.
''' </summary>
<Serializable()> Public Class VISSchemes
	Inherits CollectionBase

#Region "From the List: "

	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' CType makes a value that is not a VISScheme throw InvalidCastException before it enters the
	''' list.
	''' </summary>
	Public Sub Add(ByVal Value As Object)
		InnerList.Add(CType(Value, VISScheme))
	End Sub

	''' <summary>
	''' Chosen for VISScheme arguments; it returns the argument it added.
	''' </summary>
	Public Function Add(ByVal Value As VISScheme) As VISScheme
		InnerList.Add(Value)
		Return Value
	End Function

#End Region

#Region "For an inherited class: "


	Public Function GetCount() As Integer
		Return InnerList.Count
	End Function


	''' <summary>
	''' An index outside 0 to Count-1 raises ArgumentOutOfRangeException from the underlying
	''' ArrayList.
	''' </summary>
	Default Public Property Item(ByVal idx As Integer) As VISScheme
		Get
			Return CType(InnerList.Item(idx), VISScheme)
		End Get
		Set(ByVal Value As VISScheme)
			InnerList.Item(idx) = Value
		End Set
	End Property

	''' <summary>
	''' Scans all entries, keeping the index of the last one whose KeyName and KeyID both match. It
	''' returns that stored entry itself, not a copy.
	''' </summary>
	Public Function ItemData(ByVal KeyName As String, ByVal KeyID As String) As VISScheme
		Dim index As Integer
		Dim scheme As VISScheme

		For Each scheme In InnerList
			If scheme.KeyName = KeyName And scheme.KeyID = KeyID Then
				index = InnerList.IndexOf(scheme)
			End If
		Next

		Return CType(InnerList.Item(index), VISScheme)
	End Function

	''' <summary>
	''' Stops at the first match. Any exception during the scan is swallowed and reported as False.
	''' </summary>
	Public Function DoesKeyIDExist(ByVal KeyID As String) As Boolean
		Dim result As Boolean

		result = False
		Dim s As VISScheme
		Try
			For Each s In InnerList
				If s.KeyID = KeyID Then
					result = True
					Exit For
				End If

			Next
		Catch ex As Exception

		End Try
		Return result
	End Function

	''' <summary>
	''' Returns copies in a new collection, so callers may change or remove items in the result
	''' without affecting this list. The result is empty when nothing matches.
	''' </summary>
	Public Function GetSchemes(ByVal KeyID As String) As VISSchemes
		Dim items As New VISSchemes
		Try
			Dim index As Integer, s As VISScheme, newScheme As VISScheme
			For Each s In InnerList
				If s.KeyID = KeyID Then
					index = InnerList.IndexOf(s)
					newScheme = Nothing
					newScheme = New VISScheme
					newScheme.KeyName = s.KeyName
					newScheme.KeyID = s.KeyID
					newScheme.OnOff = s.OnOff
					items.Add(newScheme)
				End If
			Next
		Catch ex As Exception

		End Try
		Return items
	End Function

	''' <summary>
	''' Matches on KeyName alone and returns a copy of the first entry found, or Nothing. When the
	''' same KeyName exists under several KeyIDs, list order decides which one is returned.
	''' </summary>
	Public Function GetScheme(ByVal KeyName As String) As VISScheme
		Dim index As Integer
		Dim itm As VISScheme = Nothing

		Dim s As VISScheme
		Try
			For Each s In InnerList
				If s.KeyName = KeyName Then
					index = InnerList.IndexOf(s)
					itm = Nothing
					itm = New VISScheme
					itm.KeyName = s.KeyName
					itm.KeyID = s.KeyID
					itm.OnOff = s.OnOff
					Exit For
				End If
			Next
		Catch ex As Exception

		End Try

		Return itm
	End Function

	''' <summary>
	''' VISScheme does not override Equals, so IndexOf compares references and finds only the very
	''' same stored object.
	''' </summary>
	Public Function ItemData(ByVal obj As VISScheme) As VISScheme
		Dim index As Integer

		index = InnerList.IndexOf(obj)

		Return CType(InnerList.Item(index), VISScheme)
	End Function

	''' <summary>
	''' Compares references as above, so a copy from GetSchemes or GetScheme gives -1.
	''' </summary>
	Public Function IndexOf(ByVal obj As VISScheme) As Integer
		Dim index As Integer

		index = InnerList.IndexOf(obj)

		Return index
	End Function


	''' <summary>
	''' Keeps scanning after a hit, so with duplicate pairs the last index is returned. It returns
	''' -1 when none match.
	''' </summary>
	Public Function IndexOf(ByVal KeyName As String, ByVal KeyID As String) As Integer
		Dim index As Integer = -1
		Dim s As VISScheme
		For Each s In InnerList
			If s.KeyName = KeyName And s.KeyID = KeyID Then
				index = InnerList.IndexOf(s)
			End If
		Next
		Return index
	End Function

	Public Sub Remove(ByVal obj As VISScheme)
		InnerList.Remove(obj)
	End Sub

	''' <summary>
	''' Removes the last entry matching both values and returns True. When none matches, it returns
	''' False and changes nothing.
	''' </summary>
	Public Function Remove(ByVal KeyName As String, ByVal KeyID As String) As Boolean
		Dim result As Boolean = True
		Dim index As Integer = -1
		Dim s As VISScheme
		For Each s In InnerList
			If s.KeyName = KeyName And s.KeyID = KeyID Then
				index = InnerList.IndexOf(s)
			End If
		Next
		s = Nothing
		If index >= 0 Then
			s = InnerList(index)
			If s Is Nothing = False Then
				' Remove drops the first occurrence of this exact object, which is the entry found
				' at index.
				InnerList.Remove(s)
			End If
		Else
			result = False
		End If
		Return result
	End Function

	''' <summary>
	''' An index out of range throws from the ArrayList indexer.
	''' </summary>
	Public Sub Remove(ByVal Index As Integer)
		Dim obj As VISScheme
		obj = InnerList.Item(Index)
		If obj Is Nothing = False Then
			InnerList.Remove(obj)
		End If
	End Sub

#End Region

End Class
