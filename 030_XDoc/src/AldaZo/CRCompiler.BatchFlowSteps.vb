' Generates source text for the batch-flow steps of a job, one private builder per kind of step
' icon. Each builder looks up a named code template in cs, fills a fresh CRParametersCollection
' with placeholder names and values taken from the icon s, points the shared pf.Parameters at that
' collection, and appends pf.Replace of the template text plus CRLF to a StringBuilder. Because pf
' is passed in and reused, its Parameters property is shared state: it must be set just before
' each Replace, and most builders reset it to Nothing afterwards. A folder watch is emitted in
' pieces: init vars, loop begin, and a loop end built from the matching loop-logic icon. Several
' builders check the icon's type first and return an empty string when it does not match.
Imports XDoc
Namespace AldaZo

Partial Public Class CRCompiler

#Region "Functions"


#Region "Batch"

#Region "BATCHELSE"

    ''' <summary>
    ''' Fills the SeqBATCHELSEFunctionCall template with the icon's alias and name. There is no type
    ''' check, so any CRObjectIcon is accepted, and the result is always that single filled template
    ''' followed by CRLF.
    ''' </summary>
    Private Function BuildBATCHELSECode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf

        Dim SQL As SQLBuilder = New SQLBuilder(s)


        ci = cs.ItemData("SeqBATCHELSEFunctionCall")
        ' Parameters are detached from pf before the new values are added. pf.Replace works from
        ' whatever collection pf.Parameters refers to when it is called, so the assignment on the
        ' next lines must come before Replace.
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        p.Add(New LanraTor.LanraTor.CRParameter("OBJECTNAME", s.Name))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)


        Return (sb.ToString)
    End Function

#End Region

#Region "BATCHENDIF"

    ''' <summary>
    ''' Same shape as the ELSE builder; only the template key differs. The ALIAS and OBJECTNAME
    ''' placeholders are filled from the same icon properties.
    ''' </summary>
    Private Function BuildBATCHENDIFCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf

        Dim SQL As SQLBuilder = New SQLBuilder(s)

        ci = cs.ItemData("SeqBATCHENDIFFunctionCall")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        p.Add(New LanraTor.LanraTor.CRParameter("OBJECTNAME", s.Name))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)


        Return (sb.ToString)
    End Function

#End Region

#Region "BATCHFolderWatch"

    ''' <summary>
    ''' Emits the variable setup for a folder watch. s is cast to BATCHFolderWatchCRObjectIcon
    ''' without a type test, so passing any other icon type raises an InvalidCastException instead
    ''' of returning an empty string.
    ''' </summary>
    Private Function BuildBATCHFolderWatchInitVarsCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf

        Dim SQL As SQLBuilder = New SQLBuilder(s)

        ci = cs.ItemData("SeqBATCHFolderWatchInitVars")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))

        ' SHOULDMOVEFLAG depends only on whether the move target is blank after trimming. For
        ' example, "   " gives "False" and "D:\Done" gives "True".
        If CType(s, BATCHFolderWatchCRObjectIcon).MoveProcessedFileTo.Trim = "" Then
            p.Add(New LanraTor.LanraTor.CRParameter("SHOULDMOVEFLAG", "False"))
        Else
            p.Add(New LanraTor.LanraTor.CRParameter("SHOULDMOVEFLAG", "True"))
        End If

        ' Wildcards and FolderToWatch are inserted as they are, without the quote doubling that
        ' the Exec builder applies.
        p.Add(New LanraTor.LanraTor.CRParameter("WILDCARDSTRING", CType(s, BATCHFolderWatchCRObjectIcon).Wildcards))
        p.Add(New LanraTor.LanraTor.CRParameter("FOLDERTOWATCH", CType(s, BATCHFolderWatchCRObjectIcon).FolderToWatch))

        ' Only SearchSubFolderOptions.Yes yields "True"; every other value of IncludeSubfolders
        ' yields "False".
        If CType(s, BATCHFolderWatchCRObjectIcon).IncludeSubfolders = BATCHFolderWatchCRObjectIcon.SearchSubFolderOptions.Yes Then
            p.Add(New LanraTor.LanraTor.CRParameter("RECURSIVEFLAG", "True"))
        Else
            p.Add(New LanraTor.LanraTor.CRParameter("RECURSIVEFLAG", "False"))
        End If

        ' Each of the three LoopUntil options maps to a StopType name. There is no Case Else, so
        ' any other value adds no STOPTYPE parameter to the collection.
        Select Case CType(s, BATCHFolderWatchCRObjectIcon).LoopUntil
            Case BATCHFolderWatchCRObjectIcon.LoopControlOptions.ManualStop
                p.Add(New LanraTor.LanraTor.CRParameter("STOPTYPE", "StopTypeManual"))
            Case BATCHFolderWatchCRObjectIcon.LoopControlOptions.FolderIsEmpty
                p.Add(New LanraTor.LanraTor.CRParameter("STOPTYPE", "StopTypeFolderIsEmpty"))
            Case BATCHFolderWatchCRObjectIcon.LoopControlOptions.FileIsFound
                p.Add(New LanraTor.LanraTor.CRParameter("STOPTYPE", "StopTypeFileIsFound"))
        End Select

        ' The collection is attached only after all parameters are added, so the single Replace
        ' sees the complete set.
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)

        Return (sb.ToString)
    End Function

    ''' <summary>
    ''' Emits the loop-begin template for a folder watch. ParameterToMapFilePathTo is passed through
    ''' as PASSTHROUGHPARAM beside the alias, and no other watch settings are used here; they belong
    ''' to the init-vars and loop-end templates.
    ''' </summary>
    Private Function BuildBATCHFolderWatchCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf

        Dim SQL As SQLBuilder = New SQLBuilder(s)

        'inside while-begin
        ci = cs.ItemData("SeqBATCHFolderWatchBeginLoop")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        p.Add(New LanraTor.LanraTor.CRParameter("PASSTHROUGHPARAM", CType(s, BATCHFolderWatchCRObjectIcon).ParameterToMapFilePathTo))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)

        Return (sb.ToString)
    End Function

    ''' <summary>
    ''' Emits the loop-end template, but only when the loop-logic icon's MatchingObject is a folder
    ''' watch. Otherwise the result is an empty string. s itself is cast to
    ''' BATCHLoopLogicCRObjectIcon without a test.
    ''' </summary>
    Private Function BuildBATCHLoopLogicCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim fw As BATCHFolderWatchCRObjectIcon
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf

        Dim SQL As SQLBuilder = New SQLBuilder(s)

        If TypeOf (CType(s, BATCHLoopLogicCRObjectIcon).MatchingObject) Is BATCHFolderWatchCRObjectIcon Then
            ' From here, every parameter comes from the matched watch fw and not from s. ALIAS is
            ' therefore the watch's alias, which is the same value its init-vars and loop-begin
            ' templates received.
            fw = CType(CType(s, BATCHLoopLogicCRObjectIcon).MatchingObject, BATCHFolderWatchCRObjectIcon)
            ci = cs.ItemData("SeqBATCHFolderWatchEndLoop")
            p.Clear()
            pf.Parameters = Nothing
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", fw.Alias))
            p.Add(New LanraTor.LanraTor.CRParameter("FOLDERTOWATCH", fw.FolderToWatch))
            p.Add(New LanraTor.LanraTor.CRParameter("FOLDERTOMOVETO", fw.MoveProcessedFileTo))
            ' KEEPDIRSTRUCT is fixed at "True" and is not driven by any icon setting.
            p.Add(New LanraTor.LanraTor.CRParameter("KEEPDIRSTRUCT", "True"))
            ' OVERWRITEFLAG mirrors DateStampArchivedFiles: True gives "True", and anything else
            ' gives "False".
            If fw.DateStampArchivedFiles = True Then
                p.Add(New LanraTor.LanraTor.CRParameter("OVERWRITEFLAG", "True"))
            Else
                p.Add(New LanraTor.LanraTor.CRParameter("OVERWRITEFLAG", "False"))
            End If
            ' Converts the seconds setting to milliseconds for the sleep. For example, 30 becomes
            ' 30 * 1000 = 30000, which is passed as the string "30000".
            p.Add(New LanraTor.LanraTor.CRParameter("SLEEPMILLISECONDS", CType((fw.CheckEveryXSeconds * 1000), String)))

            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

        End If


        Return (sb.ToString)
    End Function

    ''' <summary>
    ''' Wraps the loop-logic icon's own code between a header template and a footer template. The
    ''' header receives ALIAS, MATCHINGALIAS (from MatchingAliasObject) and OBJECTNAME; the footer
    ''' receives ALIAS and OBJECTNAME.
    ''' </summary>
    Private Function BuildLoopControlFunction(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf

        Dim SQL As SQLBuilder = New SQLBuilder(s)

        ci = cs.ItemData("SeqBATCHFolderWatchLoopControlHeader")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        p.Add(New LanraTor.LanraTor.CRParameter("MATCHINGALIAS", CType(s, BATCHLoopLogicCRObjectIcon).MatchingAliasObject))
        p.Add(New LanraTor.LanraTor.CRParameter("OBJECTNAME", s.Name))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)

        ' The user code is not passed through pf.Replace, so placeholders inside it stay as
        ' written. Each line feed is replaced by CRLF to match the eol used elsewhere.
        rstr = Replace(CType(s, BATCHLoopLogicCRObjectIcon).NonVisibleCode, vbLf, vbCrLf)
        ' The user code is framed by an extra CRLF on each side, which separates it from the
        ' header and footer text.
        sb.Append(eol & rstr & eol)

        ci = cs.ItemData("SeqBATCHFolderWatchLoopControlFooter")
        ' The collection is cleared and rebuilt for the footer, so MATCHINGALIAS from the header
        ' is not present when the footer is filled.
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        p.Add(New LanraTor.LanraTor.CRParameter("OBJECTNAME", s.Name))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)

        Return (sb.ToString)
    End Function


#End Region

#Region "BATCHCode"

    ''' <summary>
    ''' Emits the call to a batch function. The icon name becomes BATCHJOBDESC.
    ''' BuildBATCHCodeFunction emits the function itself and fills the same two placeholders from
    ''' the same icon.
    ''' </summary>
    Private Function BuildBATCHCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf

        Dim SQL As SQLBuilder = New SQLBuilder(s)

        ci = cs.ItemData("SeqBATCHBatchCodeFunctionCall")
        p.Clear()
        pf.Parameters = Nothing
        p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
        p.Add(New LanraTor.LanraTor.CRParameter("BATCHJOBDESC", s.Name))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)


        Return (sb.ToString)
    End Function

    ''' <summary>
    ''' Builds the batch function definition in this order: filled header, any missing standard
    ''' declarations, the icon's own code, then the footer. s is cast to BatchCRObjectIcon without a
    ''' type test.
    ''' </summary>
    Private Function BuildBATCHCodeFunction(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String, FirstPartOfCode As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf

        Dim SQL As SQLBuilder = New SQLBuilder(s)

        ' Unlike the other builders, pf.Parameters is not set to Nothing before the assignment
        ' here. p is a new local collection, so no values carry over.
        ci = cs.ItemData("BatchFunctionHeader")
        p.Clear()
        p.Add(New LanraTor.LanraTor.CRParameter("BATCHJOBDESC", s.Name))
        p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", CType(s, BatchCRObjectIcon).Alias))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)


        FirstPartOfCode = ""
        ' InStr returns 0 when the text is absent, so each declaration is added only when that
        ' exact text does not already occur anywhere in the user code. If the code already
        ' contains both declarations, FirstPartOfCode stays empty and nothing is inserted.
        If InStr(CType(s, BatchCRObjectIcon).NonVisibleCode, "Dim Prc As CRProcess") = 0 Then
            FirstPartOfCode = "Dim Prc As CRProcess" & eol
        End If
        If InStr(CType(s, BatchCRObjectIcon).NonVisibleCode, "Dim buf As String") = 0 Then
            FirstPartOfCode = FirstPartOfCode & "Dim buf As String" & eol
        End If
        ' The declarations are inserted only when at least one is missing. They are framed by
        ' CRLFs between the header and the user code.
        If FirstPartOfCode <> "" Then
            rstr = rstr & eol & FirstPartOfCode & eol
        End If

        ' As in the loop-control builder, the user code is inserted without placeholder
        ' replacement, with each line feed replaced by CRLF.
        rstr = rstr & eol & Replace(CType(s, BatchCRObjectIcon).NonVisibleCode, vbLf, vbCrLf)
        ci = cs.ItemData("BatchFunctionFooter")
        ' The footer template text is appended straight from GetCode without pf.Replace, so it is
        ' emitted exactly as stored.
        rstr = rstr & eol & ci.GetCode

        sb.Append(rstr & eol)

        ' pf.Parameters is reset only at the end, after the header Replace is complete.
        pf.Parameters = Nothing
        Return (sb.ToString)
    End Function

#End Region

#Region "BATCHRunSQL"

    ''' <summary>
    ''' Returns an empty string unless s is a RunSQLCRObjectIcon. It emits, in order: a header with
    ''' connection details, one run-command block per non-blank statement, a footer, and a status
    ''' check. All of these are keyed on the icon's alias.
    ''' </summary>
    Private Function BuildBATCHRunSQLCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf
        Dim CurrentStatement As SQLStatement = Nothing, SQLstmtHnd As String = "", ErrorHnd As String = ""

        If TypeOf (s) Is RunSQLCRObjectIcon Then
            ci = cs.ItemData("RunSQLHeader")
            p.Clear()
            ' The connect string comes from the icon's BuildConnectString and is placed into the
            ' header template as CONNECTSTRING.
            p.Add(New LanraTor.LanraTor.CRParameter("CONNECTSTRING", CType(s, RunSQLCRObjectIcon).BuildConnectString))
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", CType(s, RunSQLCRObjectIcon).Alias))
            ' The connection class is written as a type name into the generated code. Several
            ' kinds share one class: XtremeData uses Npgsql, ValtaTecDatabase uses SQLite, and
            ' Excel and Access use OleDb. There is no Case Else, so an unlisted DbType adds no
            ' DBCONNECTIONCLASS.
            Select Case CType(s, RunSQLCRObjectIcon).DbType
                Case RunSQLCRObjectIcon.RunSQLDBTypes.Odbc
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "System.Data.Odbc.OdbcConnection"))
                Case RunSQLCRObjectIcon.RunSQLDBTypes.OleDb
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "System.Data.OleDb.OleDbConnection"))
                Case RunSQLCRObjectIcon.RunSQLDBTypes.MSSqlServer
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "System.Data.SqlClient.SqlConnection"))
                Case RunSQLCRObjectIcon.RunSQLDBTypes.MySQL
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "MySql.Data.MySqlClient.MySqlConnection"))
                Case RunSQLCRObjectIcon.RunSQLDBTypes.DB2
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "IBM.Data.DB2.DB2Connection"))
                Case RunSQLCRObjectIcon.RunSQLDBTypes.PostgreSQL
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "Npgsql.NpgsqlConnection"))
                Case RunSQLCRObjectIcon.RunSQLDBTypes.Teradata
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "Teradata.Client.Provider.TdConnection"))
                Case RunSQLCRObjectIcon.RunSQLDBTypes.XtremeData
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "Npgsql.NpgsqlConnection"))
                Case RunSQLCRObjectIcon.RunSQLDBTypes.MSExcel
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "System.Data.OleDb.OleDbConnection"))
                Case RunSQLCRObjectIcon.RunSQLDBTypes.MSAccess
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "System.Data.OleDb.OleDbConnection"))
                Case RunSQLCRObjectIcon.RunSQLDBTypes.ValtaTecDatabase
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "System.Data.SQLite.SQLiteConnection"))
                Case RunSQLCRObjectIcon.RunSQLDBTypes.SQLite
                    p.Add(New LanraTor.LanraTor.CRParameter("DBCONNECTIONCLASS", "System.Data.SQLite.SQLiteConnection"))
            End Select
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)
            pf.Parameters = Nothing

            ' Statements are emitted in the order the icon's SQL collection yields them. Each
            ' statement is passed through PrepareSQLString before it is tested and inserted.
            For Each CurrentStatement In CType(s, RunSQLCRObjectIcon).SQL

                SQLstmtHnd = CurrentStatement.SQL
                SQLstmtHnd = PrepareSQLString(SQLstmtHnd)

                ' A statement that is blank after preparation is skipped entirely, so no
                ' run-command block is written for it.
                If SQLstmtHnd.Trim <> "" Then

                    ' The error action chooses which template wraps the statement. Any action
                    ' other than the three listed falls back to the abort-job template.
                    Select Case CurrentStatement.ErrorAction
                        Case SQLStatement.SQLErrorActions.AbortJob
                            ErrorHnd = "RunSQLRunCommandAbortJob"
                        Case SQLStatement.SQLErrorActions.AbortThisProcess
                            ErrorHnd = "RunSQLRunCommandAbortProcess"
                        Case SQLStatement.SQLErrorActions.ContinueOn
                            ErrorHnd = "RunSQLRunCommandContinueOn"
                        Case Else
                            ErrorHnd = "RunSQLRunCommandAbortJob"
                    End Select

                    ci = cs.ItemData(ErrorHnd)
                    p.Clear()
                    p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", CType(s, RunSQLCRObjectIcon).Alias))
                    ' The prepared statement text is inserted as SQLSTATEMENT. No escaping is
                    ' applied here beyond what PrepareSQLString does.
                    p.Add(New LanraTor.LanraTor.CRParameter("SQLSTATEMENT", SQLstmtHnd))
                    pf.Parameters = p
                    rstr = pf.Replace(ci.GetCode)
                    'Write the SQL code
                    sb.Append(rstr & eol)

                    pf.Parameters = Nothing
                End If

            Next CurrentStatement

            ' The footer and status check are emitted even when every statement was skipped, so
            ' the header always has a matching footer.
            ci = cs.ItemData("RunSQLFooter")
            p.Clear()
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", CType(s, RunSQLCRObjectIcon).Alias))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

            pf.Parameters = Nothing

            'check status
            ci = cs.ItemData("RunSQLCheckStatusForSequence")
            p.Clear()
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", CType(s, RunSQLCRObjectIcon).Alias))
            ' The status check is the only RunSQL template that also receives OBJECTNAME.
            p.Add(New LanraTor.LanraTor.CRParameter("OBJECTNAME", CType(s, RunSQLCRObjectIcon).Name))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

            pf.Parameters = Nothing

        End If

        Return (sb.ToString)
    End Function

#End Region

#Region "BATCHTDFLSA"

    ''' <summary>
    ''' Returns an empty string unless s is a TDFLSACRObjectIcon. Otherwise it emits the run call
    ''' followed by the status check, and both are keyed on the alias. The TDMLSA and NZBULKSA
    ''' builders below follow the same two-step shape with their own template keys.
    ''' </summary>
    Private Function BuildBATCHTDFLSACode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf


        If TypeOf (s) Is TDFLSACRObjectIcon Then

            ci = cs.ItemData("TDFLSARunProcessFunctionCall")
            p.Clear()
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", CType(s, TDFLSACRObjectIcon).Alias))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

            pf.Parameters = Nothing

            'check status
            ci = cs.ItemData("TDFLSACheckStatusForSequence")
            p.Clear()
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", CType(s, TDFLSACRObjectIcon).Alias))
            p.Add(New LanraTor.LanraTor.CRParameter("OBJECTNAME", CType(s, TDFLSACRObjectIcon).Name))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

            pf.Parameters = Nothing

        End If

        Return (sb.ToString)
    End Function

#End Region

#Region "BATCHTDMLSA"

    ''' <summary>
    ''' Same two-step shape as the TDFLSA builder: a run call, then a status check with ALIAS and
    ''' OBJECTNAME. It is guarded by a TDMLSACRObjectIcon type test.
    ''' </summary>
    Private Function BuildBATCHTDMLSACode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf


        If TypeOf (s) Is TDMLSACRObjectIcon Then

            ci = cs.ItemData("TDMLSARunProcessFunctionCall")
            p.Clear()
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", CType(s, TDMLSACRObjectIcon).Alias))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

            pf.Parameters = Nothing

            'check status
            ci = cs.ItemData("TDMLSACheckStatusForSequence")
            p.Clear()
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", CType(s, TDMLSACRObjectIcon).Alias))
            p.Add(New LanraTor.LanraTor.CRParameter("OBJECTNAME", CType(s, TDMLSACRObjectIcon).Name))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

            pf.Parameters = Nothing

        End If

        Return (sb.ToString)
    End Function

#End Region

#Region "BATCHNZBULKSA"

    ''' <summary>
    ''' Same two-step shape again, using the NZBULKSA templates and guarded by an
    ''' NZBULKSACRObjectIcon type test.
    ''' </summary>
    Private Function BuildBATCHNZBULKSACode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf


        If TypeOf (s) Is NZBULKSACRObjectIcon Then

            ci = cs.ItemData("NZBULKSARunProcessFunctionCall")
            p.Clear()
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", CType(s, NZBULKSACRObjectIcon).Alias))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

            pf.Parameters = Nothing

            'check status
            ci = cs.ItemData("NZBULKSACheckStatusForSequence")
            p.Clear()
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", CType(s, NZBULKSACRObjectIcon).Alias))
            p.Add(New LanraTor.LanraTor.CRParameter("OBJECTNAME", CType(s, NZBULKSACRObjectIcon).Name))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

            pf.Parameters = Nothing

        End If

        Return (sb.ToString)
    End Function

#End Region

#Region "BATCHRetailLink"

    ''' <summary>
    ''' Guarded by a WRLCRObjectIcon type test, but it reads Alias and Name through the base
    ''' CRObjectIcon. Both the call and the status check receive the same two parameters.
    ''' </summary>
    Private Function BuildBATCHRetailLinkCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf
        Dim SQL As SQLBuilder = New SQLBuilder(s)

        If TypeOf (s) Is WRLCRObjectIcon Then

            ci = cs.ItemData("RetailLinkCallFunction")
            p.Clear()
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            p.Add(New LanraTor.LanraTor.CRParameter("OBJECTNAME", s.Name))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

            pf.Parameters = Nothing

            ci = cs.ItemData("RetailLinkCallFunctionCheckStatusForSequence")
            p.Clear()
            p.Add(New LanraTor.LanraTor.CRParameter("ALIAS", s.Alias))
            p.Add(New LanraTor.LanraTor.CRParameter("OBJECTNAME", s.Name))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

            pf.Parameters = Nothing

        End If

        Return (sb.ToString)
    End Function

#End Region

#Region "BatchExec"

    ''' <summary>
    ''' Returns an empty string unless s is an ExecCRObjectIcon. WaitType chooses the template:
    ''' NoWait selects ProcessNoWaitCode, and every other value selects ProcessWaitCode.
    ''' </summary>
    Private Function BuildBATCHExecCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String
        Dim rstr As String
        Dim ci As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String
        Dim p As New LanraTor.LanraTor.CRParametersCollection
        eol = vbCrLf

        Dim SQL As SQLBuilder = New SQLBuilder(s)

        If TypeOf (s) Is ExecCRObjectIcon Then

            If CType(s, ExecCRObjectIcon).WaitType = ExecCRObjectIcon.WaitTypes.NoWait Then
                ci = cs.ItemData("ProcessNoWaitCode")
            Else
                ci = cs.ItemData("ProcessWaitCode")
            End If

            p.Clear()
            p.Add(New LanraTor.LanraTor.CRParameter("EXECDESC", s.Name))
            ' Each double quote in the command and its arguments is doubled, which is how a quote
            ' is written inside a VB string literal. For example, run "a b" becomes run ""a b"".
            p.Add(New LanraTor.LanraTor.CRParameter("EXECCMD", CType(s, ExecCRObjectIcon).Command.Replace("""", """""")))
            p.Add(New LanraTor.LanraTor.CRParameter("EXECCMDLINE", CType(s, ExecCRObjectIcon).CommandLineArguments.Replace("""", """""")))
            ' TailOutput and Timeout are converted with CStr, so their text form depends on the
            ' property types.
            p.Add(New LanraTor.LanraTor.CRParameter("EXECTAILOUTPUT", CStr(CType(s, ExecCRObjectIcon).TailOutput)))
            p.Add(New LanraTor.LanraTor.CRParameter("EXECTIMEOUT", CStr(CType(s, ExecCRObjectIcon).Timeout)))
            ' The icon's alias is passed under the name PRCCOUNT.
            p.Add(New LanraTor.LanraTor.CRParameter("PRCCOUNT", s.Alias))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)

            pf.Parameters = Nothing


        End If

        Return (sb.ToString)
    End Function


#End Region

#End Region

#End Region


End Class

End Namespace
