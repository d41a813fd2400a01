' Helper methods for CRCompiler that read settings from diagram object icons and turn them into
' single-line text or generated source lines. Most Extract methods take an Object and read its
' properties through late binding at run time, so a wrong type, a missing member or Nothing raises
' an error that the Catch turns into a default such as "", "False" or "ContinueOn". SQL text
' usually goes through StripCommentLines first, which drops "--" lines and ends each kept line
' with CRLF; the CRLF and LF breaks are then replaced by spaces so the statement fits on one
' configuration line. BuildTextToVariableCode and the two mail builders produce source text that
' builds a string variable line by line, writing quotes as Chr(34).
Imports System.IO
Imports System.Web.Mail
Imports CRFs
Imports CRFs.CRStructure
Imports Infragistics.Win.UltraWinGrid

Imports XDoc.MemoryTable
Imports XDoc.AldaZo

Namespace AldaZo

Partial Public Class CRCompiler

#Region " Methods - Public - Misc "

  ''' <summary>
  ''' Removes comment lines and flattens the SQL to one line. For example, "SELECT a" &amp; vbLf
  ''' &amp; "-- note" &amp; vbLf &amp; "FROM t" becomes "SELECT a" &amp; vbCrLf &amp; "FROM t" &amp;
  ''' vbCrLf after StripCommentLines, then "SELECT a FROM t " with a trailing space. Nothing or any
  ''' error gives "".
  ''' </summary>
  Public Function PrepareSQLString(ByVal s As String) As String
    Dim strRet As String = ""
    Try
      strRet = s
      If Not strRet Is Nothing Then
        strRet = StripCommentLines(strRet)
        '  Replace Carriage returns and Linefeeds in SQL statement before inserting into configuration file
        strRet = strRet.Replace(vbCrLf, " ")
        ' Lone LFs are replaced only after the CRLF pairs, so each pair becomes one space rather
        ' than two.
        strRet = strRet.Replace(Chr(10), " ")
      End If
    Catch ex As Exception
      strRet = ""
    End Try
    If strRet Is Nothing Then
      strRet = ""
    End If
    Return strRet
  End Function

  ''' <summary>
  ''' Returns source lines, each indented by five tabs, that build VarName at run time. The first
  ''' line sets it to a CRLF, and then each EOLChar-separated piece of sOutput is appended, followed
  ''' by CRLF. For example, sOutput "a|b" with EOLChar "|" and VarName "s" gives three lines: s = ""
  ''' + CRLF, s = s + "a" + CRLF, and s = s + "b" + CRLF.
  ''' </summary>
  Public Function BuildTextToVariableCode(ByVal sOutput As String, ByVal EOLChar As String, ByVal VarName As String, ByVal CDPathVar As String) As String
    Dim Data() As String
    Dim x As Integer = 0
    Dim Whitespace As String = Chr(9) & Chr(9) & Chr(9) & Chr(9) & Chr(9)
    Dim strReturn As String = Whitespace & VarName & " = """" + Chr(13) + Chr(10)" & vbCrLf
    'Look for a cd path var to set the current directory
    If CDPathVar.Trim <> "" Then
      ' CDPathVar is written without quotes, so it is read as an expression in the generated code
      ' and its run-time value follows "cd ".
      strReturn &= Whitespace & VarName & " = " & VarName & " + ""cd "" + " & CDPathVar & " + Chr(13) + Chr(10)" & vbCrLf
    End If
    Try
      Data = sOutput.Split(EOLChar)
      For x = 0 To Data.GetUpperBound(0)
        'Modify any double quotes in strings to Chr(34)
        If InStr(Data(x), """") Then
          ' Each quote ends the generated literal, adds Chr(34) and opens a new literal, so the
          ' generated literal stays balanced. For example, say "hi" becomes say " + Chr(34) + "hi"
          ' + Chr(34) + ".
          Data(x) = Data(x).Replace("""", """ + Chr(34) + """)
        End If
        strReturn &= Whitespace & VarName & " = " & VarName & " + """ & Data(x) & """ + Chr(13) + Chr(10)" & vbCrLf
      Next
    Catch ex As Exception
      Throw ex
    End Try
    Return strReturn
  End Function

#End Region

#Region " Methods - Private - Utility "

  ''' <summary>
  ''' Returns the icon's column layout. If obj is not a CRObjectIcon the cast fails, and if it is
  ''' Nothing the property access fails; either way the result is Nothing.
  ''' </summary>
  Private Function ExtractFileStructure(ByVal obj As Object) As CRFs.CRStructure.CRFileStructure

    Try
      Return CType(obj, CRObjectIcon).ColumnLayout
    Catch ex As Exception
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Works the same way as ExtractFileStructure, but returns the structure of the join named by
  ''' JoinKey, or Nothing on failure.
  ''' </summary>
  Private Function ExtractJoinFileStructure(ByVal obj As Object, ByVal JoinKey As String) As CRFs.CRStructure.CRFileStructure
    Try
      Return CType(obj, CRObjectIcon).GetJoinFileStructure(JoinKey)
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Finds the first column in the join structure whose AliasColumnName equals AliasCol and returns
  ''' its AsExpression flag. No join, no matching alias or any error gives False.
  ''' </summary>
  Private Function IsJoinKeyAnExpression(ByVal obj As Object, ByVal JoinKey As String, ByVal AliasCol As String) As Boolean
    Dim fsRet As FileStructure
    Dim csRet As CRFileStructure
    Dim bRet As Boolean = False
    Try
      csRet = CType(obj, CRObjectIcon).GetJoinFileStructure(JoinKey)
    Catch ex As Exception
      csRet = Nothing
    End Try
    Try
      If Not csRet Is Nothing Then
        For Each fsRet In csRet
          If fsRet.AliasColumnName = AliasCol Then
            bRet = fsRet.AsExpression
            Exit For
          End If
        Next
      End If
    Catch ex As Exception
      '  ignore error and return false
    End Try
    Return bRet

  End Function

  ''' <summary>
  ''' Returns the icon's Action value as text. "None" or an empty value maps to "InsertOnly", and a
  ''' failure gives "". For example, an Action of None yields "InsertOnly".
  ''' </summary>
  Private Function ExtractWriteType(ByVal obj As Object) As String

    Dim strRet As String
    Try
      ' Changing obj to its own type leaves it as it is, but obj.GetType throws when obj is
      ' Nothing, which sends control to the Catch.
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = obj.Action.ToString
      If strRet = "None" Or strRet = "" Then
        strRet = "InsertOnly"
      End If
    Catch ex As Exception
      strRet = ""
    End Try
    Return strRet

  End Function

  ''' <summary>
  ''' Returns the text from the icon's BuildConnectString. Only for a MemoryTableCRObjectIcon whose
  ''' ConnectionType is "EXCEL" is each quote doubled, so a"b becomes a""b.
  ''' </summary>
  Private Function ExtractConnectString(ByVal obj As Object) As String

    Dim strRet As String
    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = CType(obj.BuildConnectString, String)
      'Replace any double quotes in the Connect string with double, double quotes
      If TypeOf obj Is MemoryTableCRObjectIcon AndAlso CType(obj, MemoryTableCRObjectIcon).ConnectionType = "EXCEL" Then
        strRet = strRet.Replace(Chr(34).ToString, Chr(34).ToString & Chr(34).ToString)
      End If
    Catch ex As Exception
      strRet = ""
    End Try
    Return strRet

  End Function

  ''' <summary>
  ''' Follows the same strip-and-flatten steps as PrepareSQLString on the SQLSelect text and then
  ''' doubles every quote. The doubling comes last so that quotes are not changed by the comment
  ''' check. A Nothing SQLSelect becomes "" inside StripCommentLines.
  ''' </summary>
  Private Function ExtractReadSQL(ByVal obj As Object) As String
    Dim strRet As String
    Dim strTempChar As String = Chr(34).ToString
    Dim strTempChar2 As String = Chr(34).ToString & Chr(34).ToString
    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = CType(obj.SQLSelect, String)
      strRet = StripCommentLines(strRet)
      '  Replace Carriage returns and Linefeeds in SQL statement before inserting into configuration file
      strRet = strRet.Replace(vbCrLf, " ")
      strRet = strRet.Replace(Chr(10), " ")
      strRet = strRet.Replace(strTempChar, strTempChar2)
    Catch ex As Exception
      strRet = ""
    End Try
    Return strRet

  End Function

  ''' <summary>
  ''' Returns the SQLOutputFile setting, with Nothing or a failure mapped to "".
  ''' </summary>
  Private Function ExtractSQLOutputFile(ByVal obj As Object) As String

    Dim strRet As String
    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = CType(obj.SQLOutputFile, String)
    Catch ex As Exception
      strRet = ""
    End Try
    If strRet Is Nothing Then
      strRet = ""
    End If
    Return strRet
  End Function

  ''' <summary>
  ''' Only line breaks are replaced here; unlike the read and DML extractors, "--" comment lines are
  ''' not removed.
  ''' </summary>
  Private Function ExtractCreateTableStatement(ByVal obj As Object) As String
    Dim strRet As String = ""

    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = CType(obj.CreateTable, String)
      If Not strRet Is Nothing Then
        ' Replace Carriage returns and Linefeeds in SQL statement before inserting into configuration file
        strRet = strRet.Replace(vbCrLf, " ")
        strRet = strRet.Replace(Chr(10), " ")
      End If
    Catch ex As Exception
      strRet = ""
    End Try
    If strRet Is Nothing Then
      strRet = ""
    End If
    Return strRet

  End Function

  ''' <summary>
  ''' Flattens the text from GetDropTableStatement the same way as the create statement, without
  ''' removing comment lines.
  ''' </summary>
  Private Function ExtractDropTableStatement(ByVal obj As Object) As String

    Dim strRet As String = ""
    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = CType(obj.GetDropTableStatement, String)
      If Not strRet Is Nothing Then
        '  Replace Carriage returns and Linefeeds in SQL statement before inserting into configuration file
        strRet = strRet.Replace(vbCrLf, " ")
        strRet = strRet.Replace(Chr(10), " ")
      End If
    Catch ex As Exception
      strRet = ""
    End Try
    If strRet Is Nothing Then
      strRet = ""
    End If
    Return strRet

  End Function

  ''' <summary>
  ''' Returns the DropTable flag as "True" or "False"; any failure gives "False".
  ''' </summary>
  Private Function ExtractDropTableBoolean(ByVal obj As Object) As String

    Dim bRet As Boolean
    Dim strRet As String
    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      bRet = CType(obj.DropTable, Boolean)
      strRet = bRet.ToString
    Catch ex As Exception
      strRet = "False"
    End Try
    Return strRet

  End Function

  ''' <summary>
  ''' Strips comment lines from the PreDML SQL and flattens it. Nothing or a failure gives "".
  ''' </summary>
  Private Function ExtractPreDMLSQL(ByVal obj As Object) As String
    Dim strRet As String = ""
    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = CType(obj.PreDML, String)
      If Not strRet Is Nothing Then
        strRet = StripCommentLines(strRet)
        '  Replace Carriage returns and Linefeeds in SQL statement before inserting into configuration file
        strRet = strRet.Replace(vbCrLf, " ")
        strRet = strRet.Replace(Chr(10), " ")
      End If
    Catch ex As Exception
      strRet = ""
    End Try
    If strRet Is Nothing Then
      strRet = ""
    End If
    Return strRet
  End Function

  ''' <summary>
  ''' Works the same way as ExtractPreDMLSQL, but on the PostDML text.
  ''' </summary>
  Private Function ExtractPostDMLSQL(ByVal obj As Object) As String
    Dim strRet As String = ""
    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = CType(obj.PostDML, String)
      If Not strRet Is Nothing Then
        strRet = StripCommentLines(strRet)
        '  Replace Carriage returns and Linefeeds in SQL statement before inserting into configuration file
        strRet = strRet.Replace(vbCrLf, " ")
        strRet = strRet.Replace(Chr(10), " ")
      End If
    Catch ex As Exception
      strRet = ""
    End Try
    If strRet Is Nothing Then
      strRet = ""
    End If
    Return strRet
  End Function

  ''' <summary>
  ''' The parameter is typed, so WHEREClause is not late-bound. A Nothing obj still throws here, and
  ''' the Catch turns that into "".
  ''' </summary>
  Private Function ExtractSAPTableCriteria(ByVal obj As SAPTBLCRObjectIcon) As String
    Dim strRet As String = ""
    Try
      strRet = obj.WHEREClause
      If Not strRet Is Nothing Then
        strRet = StripCommentLines(strRet)
        '  Replace Carriage returns and Linefeeds in SQL statement before inserting into configuration file
        strRet = strRet.Replace(vbCrLf, " ")
        strRet = strRet.Replace(Chr(10), " ")
      End If
    Catch ex As Exception
      strRet = ""
    End Try
    If strRet Is Nothing Then
      strRet = ""
    End If
    Return strRet
  End Function

  ''' <summary>
  ''' Returns the code with every line whose first non-blank characters are "--" removed. Each kept
  ''' line ends with CRLF, so "a" &amp; vbCrLf &amp; "  -- x" &amp; vbCrLf &amp; "b" becomes "a"
  ''' &amp; vbCrLf &amp; "b" &amp; vbCrLf. Nothing, blank input or input made only of comment lines
  ''' gives "".
  ''' </summary>
  Private Function StripCommentLines(ByVal Code As String) As String
    Dim i As Integer
    Dim strLst() As String
    Dim strRet As String = ""
    Dim strSpacer As String = Chr(13).ToString & Chr(10).ToString
    Dim strCR As String = Chr(13).ToString
    Dim achars(0) As Char
    achars(0) = Chr(10)

    If Code Is Nothing Then
      Return ""
    End If
    If Code.Trim = "" Then
      Return ""
    End If
    '  If there are any stray extra carriage return chars without a line feed
    '  remove them ( these occur in SQL statements read as text from database columns
    Code = Code.Replace(strCR, "")
    strLst = Code.Split(achars)
    For i = 0 To strLst.GetUpperBound(0)
      ' Only a line that starts with "--" after leading whitespace is dropped; a "--" later in a
      ' line stays, together with the rest of that line.
      If Not strLst(i) Is Nothing AndAlso Not strLst(i).TrimStart.StartsWith("--") Then
        strRet &= strLst(i) & strSpacer
      End If
    Next
    Return strRet
  End Function

  ''' <summary>
  ''' Returns the OnPreDMLFailure setting as text, and "ContinueOn" when it cannot be read.
  ''' </summary>
  Private Function ExtractPreDMLAction(ByVal obj As Object) As String
    Dim strRet As String = ""
    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = obj.OnPreDMLFailure.ToString
    Catch ex As Exception
      strRet = "ContinueOn"
    End Try
    If strRet Is Nothing Then
      strRet = "ContinueOn"
    End If
    Return strRet
  End Function

  ''' <summary>
  ''' Returns the OnPostDMLFailure setting as text, with the same "ContinueOn" default.
  ''' </summary>
  Private Function ExtractPostDMLAction(ByVal obj As Object) As String
    Dim strRet As String = ""
    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = obj.OnPostDMLFailure.ToString
    Catch ex As Exception
      strRet = "ContinueOn"
    End Try
    If strRet Is Nothing Then
      strRet = "ContinueOn"
    End If
    Return strRet
  End Function

  ''' <summary>
  ''' Flattens the PreTransactionSQL text without removing comment lines. Nothing or a failure gives
  ''' "".
  ''' </summary>
  Private Function ExtractPreTransactionSQL(ByVal obj As Object) As String
    Dim strRet As String = ""
    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = CType(obj.PreTransactionSQL, String)
      If Not strRet Is Nothing Then
        '  Replace Carriage returns and Linefeeds in SQL statement before inserting into configuration file
        strRet = strRet.Replace(vbCrLf, " ")
        strRet = strRet.Replace(Chr(10), " ")
      End If
    Catch ex As Exception
      strRet = ""
    End Try
    If strRet Is Nothing Then
      strRet = ""
    End If
    Return strRet
  End Function

  ''' <summary>
  ''' Works the same way as ExtractPreTransactionSQL, but for PostTransactionSQL.
  ''' </summary>
  Private Function ExtractPostTransactionSQL(ByVal obj As Object) As String
    Dim strRet As String = ""
    Try
      obj = Convert.ChangeType(obj, obj.GetType)
      strRet = CType(obj.PostTransactionSQL, String)
      If Not strRet Is Nothing Then
        ' Replace Carriage returns and Linefeeds in SQL statement before inserting into configuration file
        strRet = strRet.Replace(vbCrLf, " ")
        strRet = strRet.Replace(Chr(10), " ")
      End If
    Catch ex As Exception
      strRet = ""
    End Try
    If strRet Is Nothing Then
      strRet = ""
    End If
    Return strRet
  End Function

  ''' <summary>
  ''' Maps a bare type name, matched without regard to case, to a .NET type name. Any name not
  ''' listed falls through to "String", including one with a size such as "NUMERIC(20, 8)". TINYINT
  ''' maps to Int32, and date and time types map to String. A Nothing argument throws, because there
  ''' is no Try here.
  ''' </summary>
  Public Function MapTypicalDatabaseTypesToVB(ByVal DatabaseType As String) As String
    Dim strRet As String
    Select Case DatabaseType.ToUpper
      'Double: NUMERIC(20, 8), NUMBER, FLOAT, MONEY, DOUBLE(), CURRENCY
      Case "NUMERIC"
        strRet = "Double"
      Case "SMALLINT"
        strRet = "Int16"
      Case "DATE"
        strRet = "String"
      Case "DATETIME"
        strRet = "String"
      Case "TIME"
        strRet = "String"
      Case "TIMESTAMP"
        strRet = "String"
      Case "STRING"
        strRet = "String"
      Case "DECIMAL"
        strRet = "Decimal"
      Case "DOUBLE"
        strRet = "Double"
      Case "DOUBLE PRECISION"
        strRet = "Double"
      Case "DOUBLE NULL"
        strRet = "Double"
      Case "CURRENCY"
        strRet = "Double"
      Case "MONEY"
        strRet = "Double"
      Case "INTEGER"
        strRet = "Int32"
      Case "INT"
        strRet = "Int32"
      Case "BIGINT"
        strRet = "Int64"
      Case "INT8"
        strRet = "Int64"
      Case "TINYINT"
        strRet = "Int32"
      Case "NUMBER"
        strRet = "Double"
      Case "FLOAT"
        strRet = "Double"
      Case "VARCHAR"
        strRet = "String"
      Case "VARCHAR2"
        strRet = "String"
      Case "CHAR"
        strRet = "String"
      Case "MEMO"
        strRet = "String"
      Case Else
        strRet = "String"
    End Select
    Return strRet
  End Function

  ''' <summary>
  ''' Fills the template parameters for a mail object from a MailCRObjectIcon. The object and buffer
  ''' names come from the trimmed alias, so an alias " Ops " gives "MailOps" and "MailOpsBuf". Any
  ''' error, including a failed cast or a Nothing memo, is passed on to the caller.
  ''' </summary>
  Private Function BuildMailObjectParameters(ByVal s As CRObjectIcon) As LanraTor.LanraTor.CRParametersCollection
    Dim P As New LanraTor.LanraTor.CRParametersCollection
    Dim strLst() As String
    Dim strBuildCode As String
    Dim strLine As String
    Dim strAttach As String
    Dim strMailObjectBuf As String
    Dim mf As MailFiles

    Try
      P.Add(New LanraTor.LanraTor.CRParameter("MAILOBJECTNAME", "Mail" & s.Alias.Trim))
      strMailObjectBuf = "Mail" & s.Alias.Trim & "Buf"
      P.Add(New LanraTor.LanraTor.CRParameter("MAILOBJECTBUF", strMailObjectBuf))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILNAME", s.Name))
      ' If s is not a MailCRObjectIcon the cast fails here; the Catch passes the error on to
      ' the caller.
      P.Add(New LanraTor.LanraTor.CRParameter("MAILTO", CType(s, MailCRObjectIcon).To))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILCC", CType(s, MailCRObjectIcon).CC))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILBCC", CType(s, MailCRObjectIcon).BCC))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILFROM", CType(s, MailCRObjectIcon).From))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILRE", CType(s, MailCRObjectIcon).Re))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILMEMOTYPE", CType(s, MailCRObjectIcon).MemoType.ToString))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILPRIORITY", CType(s, MailCRObjectIcon).Priority.ToString))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILSMTPSERVER", CType(s, MailCRObjectIcon).SmtpServer))
      '  ### Mail memo text handling
      strLst = CType(s, MailCRObjectIcon).Memo.Split(Chr(10))
      strBuildCode = ""
      For Each strLine In strLst
        strLine = strLine.Replace(vbCr, "").Replace("""", """ + Chr(34) + """)
        strBuildCode &= strMailObjectBuf & " = " & strMailObjectBuf & " + """ & strLine & """ + Environment.Newline" & System.Environment.NewLine
      Next
      P.Add(New LanraTor.LanraTor.CRParameter("MAILOBJECTBUILDMEMO", strBuildCode))
      strAttach = ""
      ' Adds one ".AddFileAttachment = CRParam.Replace(...)" line for each attachment whose
      ' filename is not blank. With no attachments the parameter is still added, with an empty
      ' value.
      If CType(s, MailCRObjectIcon).FileAttachments.FilesCount > 0 Then
        For Each mf In CType(s, MailCRObjectIcon).FileAttachments
          If mf.Filename IsNot Nothing AndAlso mf.Filename.Trim <> "" Then
            strAttach &= ".AddFileAttachment = CRParam.Replace(""" & mf.Filename & """)" & System.Environment.NewLine
          End If
        Next
      End If
      P.Add(New LanraTor.LanraTor.CRParameter("MAILOBJECTFILEATTACHMENTS", strAttach))
    Catch ex As Exception
      Throw
    End Try
    Return P
  End Function

  ''' <summary>
  ''' Produces the same parameter keys as BuildMailObjectParameters, taking the values from a
  ''' DataBeaconCRObjectIcon's MailObject. The memo format is fixed to Text and the priority to
  ''' Normal.
  ''' </summary>
  Private Function BuildMailObjectFromDataBeacon(ByVal s As CRObjectIcon) As LanraTor.LanraTor.CRParametersCollection
    Dim P As New LanraTor.LanraTor.CRParametersCollection
    Dim strAttach As String
    Dim strLst() As String
    Dim strBuildCode As String
    Dim strLine As String
    Dim strMailObjectBuf As String

    Try
      P.Add(New LanraTor.LanraTor.CRParameter("MAILOBJECTNAME", "Mail" & s.Alias.Trim))
      strMailObjectBuf = "Mail" & s.Alias.Trim & "Buf"
      P.Add(New LanraTor.LanraTor.CRParameter("MAILOBJECTBUF", strMailObjectBuf))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILNAME", s.Name))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILTO", CType(s, DataBeaconCRObjectIcon).MailObject.m_To))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILCC", CType(s, DataBeaconCRObjectIcon).MailObject.m_CC))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILBCC", CType(s, DataBeaconCRObjectIcon).MailObject.m_BCC))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILFROM", CType(s, DataBeaconCRObjectIcon).MailObject.m_From))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILRE", CType(s, DataBeaconCRObjectIcon).MailObject.m_Re))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILMEMOTYPE", MailFormat.Text.ToString))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILPRIORITY", MailPriority.Normal.ToString))
      P.Add(New LanraTor.LanraTor.CRParameter("MAILSMTPSERVER", CType(s, DataBeaconCRObjectIcon).MailObject.m_SmtpServer))
      '  ### Mail memo text handling
      strLst = CType(s, DataBeaconCRObjectIcon).MailObject.m_Memo.Split(Chr(10))
      strBuildCode = ""
      For Each strLine In strLst
        strLine = strLine.Replace(vbCr, "").Replace("""", """ + Chr(34) + """)
        strBuildCode &= strMailObjectBuf & " = " & strMailObjectBuf & " + """ & strLine & """ + Environment.Newline" & System.Environment.NewLine
      Next
      P.Add(New LanraTor.LanraTor.CRParameter("MAILOBJECTBUILDMEMO", strBuildCode))
      strAttach = ""
      ' There is exactly one attachment, the name returned by GetCubeFilename, and it is added
      ' without checking whether that name is blank.
      strAttach = ".AddFileAttachment = CRParam.Replace(""" & CType(s, DataBeaconCRObjectIcon).GetCubeFilename() & """)" & System.Environment.NewLine
      P.Add(New LanraTor.LanraTor.CRParameter("MAILOBJECTFILEATTACHMENTS", strAttach))
    Catch ex As Exception
      Throw
    End Try
    Return P
  End Function

  ''' <summary>
  ''' Returns the upper-cased value of a "LOG=" setting, found without regard to case and ending at
  ''' the next space. For example, "userid=x log=run.log direct=y" gives ix1 = 10 and ix2 = 21, so
  ''' Substring(9, 11) is "log=run.log", which becomes "RUN.LOG".
  ''' </summary>
  Public Function GetOracleLogfileName(ByVal ConfigStr As String) As String
    Dim strRet As String = ""
    Dim ix1 As Integer
    Dim ix2 As Integer
    Try
      ix1 = InStr(ConfigStr.ToUpper, "LOG=")
      If ix1 > 0 Then
        ix2 = InStr(ix1, ConfigStr.ToUpper, " ")
        ' If "LOG=" is the last token and no space follows it, the result stays "".
        If ix2 > 0 Then
          strRet = ConfigStr.Substring(ix1 - 1, ix2 - ix1)
          strRet = strRet.ToUpper
          strRet = strRet.Replace("LOG=", "").Trim
        End If
      End If
    Catch ex As Exception
      strRet = ""
    End Try
    Return strRet
  End Function

#End Region

End Class

End Namespace
