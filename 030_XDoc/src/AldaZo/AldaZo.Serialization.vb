' Keeps a set of settings, mostly strings, integers, enum values and a CacheObject, and saves and
' restores them through the ISerializable pattern. GetObjectData writes each public field under a
' key equal to its own name. The serialization constructor reads those same keys back. Each key is
' read in its own Try, so an entry that is missing or fails to convert affects only that field,
' which then takes a fallback value. When a field is added, it must be added to both methods under
' the same key, or it is either not saved or always falls back.
Option Strict Off
Option Explicit On 

Imports CRHash.CRHashtable

Namespace AldaZo
''' <summary>
''' Two kinds of instance exist: one from New(), with plain type defaults apart from
''' m_CommandTimeout, and one from deserialization, which uses the fallbacks in the serialization
''' constructor.
''' </summary>
<Serializable()> Public Class xmlAccessCRObjectIcon
	Implements System.Runtime.Serialization.ISerializable
	
	''' <summary>
	''' A new instance holds 0 here; a deserialized instance with no stored entry gets 600.
	''' </summary>
	Public m_ServerWaitTime As Integer 'How much time to wait for the server
	Public m_ReadAmount As Long
	'Oledb specific fields
	Public m_OleDbEncoding As OLEDBCRObjectIcon.OleDbEncodingTypes
	Public m_DNSName As String
	Public m_UserName As String
	Public m_Password As String
	Public m_HiddenPassword As String
	Public m_TableName As String
	Public m_Server As String
	Public m_Catalog As String
	Public m_Action As OLEDBCRObjectIcon.OleDbActions
	Public m_GenerateSQL As OLEDBCRObjectIcon.OleDbSQLGenerate
	Public m_SQL As String
	Public m_WHERE As String
	Public m_HAVING As String
	Public m_ConnectString As String
	Public m_OtherConnectStringParams As String
	Public m_PreDML As String
	Public m_PostDML As String
	Public m_OnPreDMLFailure As OLEDBCRObjectIcon.OleDbPrePostActions
	Public m_OnPostDMLFailure As OLEDBCRObjectIcon.OleDbPrePostActions
	Public m_DateTimeFormat As String
	
	Public m_SQLOutputFile As String
	''' <summary>
	''' This initializer affects only instances built with New(); the serialization constructor sets
	''' the same 1800 on its own when the entry is missing, empty or unreadable.
	''' </summary>
	Public m_CommandTimeout As Integer = 1800 '(30)mins
	''' <summary>
	''' New() leaves this at 0, but deserialization never falls back to 0: a missing, empty or
	''' unreadable entry becomes 1.
	''' </summary>
	Public m_RowsPerTransaction As Integer
	Public m_AppendSQLWith As String
	Public m_PreTransactionSQL As String
	Public m_PostTransactionSQL As String
	Public m_CreateTableSQL As String
	Public m_DropTable As Boolean
	Public m_CacheObject As CacheObject
	
	
	''' <summary>
	''' Scratch value used only while deserializing, to test a stored entry for emptiness before
	''' reading it as Integer; it is never written by GetObjectData.
	''' </summary>
	Private m_buf As String
	
	Public Sub New()
		MyBase.New()
	End Sub
	''' <summary>
	''' The fallbacks here differ from New() in several places: m_ServerWaitTime becomes 600 instead
	''' of 0, m_DNSName a provider name instead of Nothing, m_AppendSQLWith ";" and m_CacheObject a
	''' fresh object instead of Nothing.
	''' </summary>
	Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		MyBase.New()
		
		Try
			m_ServerWaitTime = CInt(info.GetValue("m_ServerWaitTime", GetType(Integer)))
		Catch ex As Exception
			m_ServerWaitTime = 600
		End Try
		
		Try
			m_ReadAmount = CLng(info.GetValue("m_ReadAmount", GetType(Long)))
		Catch ex As Exception
			m_ReadAmount = 0
		End Try
		
		Try
			' The enum is read as Integer and cast back; if the formatter cannot supply an Integer
			' for the key, the Default member is used.
			m_OleDbEncoding = CType(info.GetValue("m_OleDbEncoding", GetType(Integer)), OLEDBCRObjectIcon.OleDbEncodingTypes)
		Catch ex As Exception
			m_OleDbEncoding = OLEDBCRObjectIcon.OleDbEncodingTypes.Default
		End Try
		
		Try
			m_DNSName = CStr(info.GetValue("m_DNSName", GetType(String)))
		Catch ex As Exception
			m_DNSName = "Microsoft Jet 4.0 OLE DB Provider"
		End Try
		
		Try
			m_UserName = CStr(info.GetValue("m_UserName", GetType(String)))
		Catch ex As Exception
			m_UserName = ""
		End Try
		
		Try
			m_Password = CStr(info.GetValue("m_Password", GetType(String)))
		Catch ex As Exception
			m_Password = ""
		End Try
		
		Try
			m_HiddenPassword = CStr(info.GetValue("m_HiddenPassword", GetType(String)))
		Catch ex As Exception
			m_HiddenPassword = ""
		End Try
		
		Try
			m_TableName = CStr(info.GetValue("m_TableName", GetType(String)))
		Catch ex As Exception
			m_TableName = ""
		End Try
		
		Try
			m_Server = CStr(info.GetValue("m_Server", GetType(String)))
		Catch ex As Exception
			m_Server = ""
		End Try
		
		Try
			m_Catalog = CStr(info.GetValue("m_Catalog", GetType(String)))
		Catch ex As Exception
			m_Catalog = ""
		End Try
		
		Try
			m_Action = CType(info.GetValue("m_Action", GetType(Integer)), OLEDBCRObjectIcon.OleDbActions)
		Catch ex As Exception
			m_Action = OLEDBCRObjectIcon.OleDbActions.None
		End Try
		
		Try
			m_GenerateSQL = CType(info.GetValue("m_GenerateSQL", GetType(Integer)), OLEDBCRObjectIcon.OleDbSQLGenerate)
		Catch ex As Exception
			m_GenerateSQL = OLEDBCRObjectIcon.OleDbSQLGenerate.Yes
		End Try
		
		Try
			m_SQL = CStr(info.GetValue("m_SQL", GetType(String)))
		Catch ex As Exception
			' vbNullString is Nothing, so a missing SQL, WHERE or HAVING entry leaves Nothing
			' rather than the "" used for the other strings; VB's = treats both as equal, but
			' member calls such as Length do not.
			m_SQL = vbNullString
		End Try
		
		Try
			m_WHERE = CStr(info.GetValue("m_WHERE", GetType(String)))
		Catch ex As Exception
			m_WHERE = vbNullString
		End Try
		
		Try
			m_HAVING = CStr(info.GetValue("m_HAVING", GetType(String)))
		Catch ex As Exception
			m_HAVING = vbNullString
		End Try
		
		Try
			m_ConnectString = CStr(info.GetValue("m_ConnectString", GetType(String)))
		Catch ex As Exception
			m_ConnectString = ""
		End Try
		
		Try
			m_OtherConnectStringParams = CStr(info.GetValue("m_OtherConnectStringParams", GetType(String)))
		Catch ex As Exception
			m_OtherConnectStringParams = ""
		End Try
		
		Try
			m_PreDML = CStr(info.GetValue("m_PreDML", GetType(String)))
		Catch ex As Exception
			m_PreDML = ""
		End Try
		
		Try
			m_PostDML = CStr(info.GetValue("m_PostDML", GetType(String)))
		Catch ex As Exception
			m_PostDML = ""
		End Try
		
		Try
			m_OnPreDMLFailure = CType(info.GetValue("m_OnPreDMLFailure", GetType(Integer)), OLEDBCRObjectIcon.OleDbPrePostActions)
		Catch ex As Exception
			m_OnPreDMLFailure = OLEDBCRObjectIcon.OleDbPrePostActions.AbortJob
		End Try
		
		Try
			m_OnPostDMLFailure = CType(info.GetValue("m_OnPostDMLFailure", GetType(Integer)), OLEDBCRObjectIcon.OleDbPrePostActions)
		Catch ex As Exception
			m_OnPostDMLFailure = OLEDBCRObjectIcon.OleDbPrePostActions.AbortJob
		End Try
		
		Try
			m_DateTimeFormat = CStr(info.GetValue("m_DateTimeFormat", GetType(String)))
		Catch ex As Exception
			m_DateTimeFormat = ""
		End Try
		
		Try
			m_SQLOutputFile = CStr(info.GetValue("m_SQLOutputFile", GetType(String)))
		Catch ex As Exception
			m_SQLOutputFile = ""
		End Try
		
		Try
			' The entry is first read as String so that an empty stored value can be told apart; a
			' stored Integer 900 converts to "900", is not empty, and is then read again as
			' Integer 900, while a stored "" or Nothing gives 1800.
			m_buf = CStr(info.GetValue("m_CommandTimeout", GetType(String)))
			If m_buf = "" Then
				m_CommandTimeout = 1800
				' Leaving here skips the Integer read, which would fail on an empty string.
				Exit Try
			End If
			m_CommandTimeout = CInt(info.GetValue("m_CommandTimeout", GetType(Integer)))
		Catch ex As Exception
			m_CommandTimeout = 1800
		End Try
		
		Try
			' Same two-step read as m_CommandTimeout, with 1 as the value for empty or unreadable
			' entries.
			m_buf = CStr(info.GetValue("m_RowsPerTransaction", GetType(String)))
			If m_buf = "" Then
				m_RowsPerTransaction = 1
				Exit Try
			End If
			m_RowsPerTransaction = CInt(info.GetValue("m_RowsPerTransaction", GetType(Integer)))
		Catch ex As Exception
			m_RowsPerTransaction = 1
		End Try
		
		Try
			m_AppendSQLWith = CStr(info.GetValue("m_AppendSQLWith", GetType(String)))
		Catch ex As Exception
			m_AppendSQLWith = ";"
		End Try
		
		Try
			m_PreTransactionSQL = CStr(info.GetValue("m_PreTransactionSQL", GetType(String)))
		Catch ex As Exception
			m_PreTransactionSQL = ""
		End Try
		
		Try
			m_PostTransactionSQL = CStr(info.GetValue("m_PostTransactionSQL", GetType(String)))
		Catch ex As Exception
			m_PostTransactionSQL = ""
		End Try
		
		Try
			m_CreateTableSQL = CStr(info.GetValue("m_CreateTableSQL", GetType(String)))
		Catch ex As Exception
			m_CreateTableSQL = ""
		End Try
		
		Try
			m_DropTable = CBool(info.GetValue("m_DropTable", GetType(Boolean)))
		Catch ex As Exception
			m_DropTable = False
		End Try
		
		Try
			' The fallback guarantees m_CacheObject is never Nothing after deserialization,
			' although New() leaves it Nothing.
			m_CacheObject = CType(info.GetValue("m_CacheObject", GetType(CacheObject)), CacheObject)
		Catch ex As Exception
			m_CacheObject = New CacheObject
		End Try
		
	End Sub
	
	''' <summary>
	''' Writes every public field and leaves m_buf out; enum fields are added as their enum values,
	''' which the constructor reads back as Integer.
	''' </summary>
	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		
		info.AddValue("m_ServerWaitTime", m_ServerWaitTime)
		info.AddValue("m_ReadAmount", m_ReadAmount)
		info.AddValue("m_OleDbEncoding", m_OleDbEncoding)
		info.AddValue("m_DNSName", m_DNSName)
		info.AddValue("m_UserName", m_UserName)
		info.AddValue("m_Password", m_Password)
		info.AddValue("m_HiddenPassword", m_HiddenPassword)
		info.AddValue("m_TableName", m_TableName)
		info.AddValue("m_Server", m_Server)
		info.AddValue("m_Catalog", m_Catalog)
		info.AddValue("m_Action", m_Action)
		info.AddValue("m_GenerateSQL", m_GenerateSQL)
		info.AddValue("m_SQL", m_SQL)
		info.AddValue("m_WHERE", m_WHERE)
		info.AddValue("m_HAVING", m_HAVING)
		info.AddValue("m_ConnectString", m_ConnectString)
		info.AddValue("m_OtherConnectStringParams", m_OtherConnectStringParams)
		info.AddValue("m_PreDML", m_PreDML)
		info.AddValue("m_PostDML", m_PostDML)
		info.AddValue("m_OnPreDMLFailure", m_OnPreDMLFailure)
		info.AddValue("m_OnPostDMLFailure", m_OnPostDMLFailure)
		info.AddValue("m_DateTimeFormat", m_DateTimeFormat)
		
		info.AddValue("m_SQLOutputFile", m_SQLOutputFile)
		
		info.AddValue("m_CommandTimeout", m_CommandTimeout)
		info.AddValue("m_RowsPerTransaction", m_RowsPerTransaction)
		info.AddValue("m_AppendSQLWith", m_AppendSQLWith)
		
		info.AddValue("m_PreTransactionSQL", m_PreTransactionSQL)
		info.AddValue("m_PostTransactionSQL", m_PostTransactionSQL)
		info.AddValue("m_CreateTableSQL", m_CreateTableSQL)
		info.AddValue("m_DropTable", m_DropTable)
		' The formatter serializes this nested object as part of the graph, so CacheObject must
		' itself be serializable or the whole save fails.
		info.AddValue("m_CacheObject", m_CacheObject)
		
	End Sub
End Class
End Namespace
