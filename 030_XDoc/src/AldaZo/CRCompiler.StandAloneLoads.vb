Imports System.Text
Imports LanraTor.LanraTor

Namespace AldaZo
Partial Public Class CRCompiler

#Region "Stand-alone loads (TDFLSA, TDMLSA, NZBULKSA) and Retail Link: the functions their steps call"

    ''' <summary>
    ''' The functions that the calls of the stand-alone load and Retail Link steps name
    ''' (RunProcess_ALIAS, RetailLink_ALIAS), one for each such step in Steps; the job class holds
    ''' them like the batch code functions.
    ''' </summary>
    Private Function BuildStepFunctions(ByVal JobName As String, ByVal Steps As IEnumerable, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim sb As New StringBuilder
        If Steps Is Nothing Then Return ""
        For Each s As CRObjectIcon In Steps
            If TypeOf s Is TDFLSACRObjectIcon Then
                Dim o As TDFLSACRObjectIcon = DirectCast(s, TDFLSACRObjectIcon)
                If NotNothing(o.CommandLineArgs).Trim = "" Then o.BuildCommandLineArgs()
                sb.Append(BuildStandAloneLoadFunction(cs, s, "FastLoad", o.WorkingDirectory, o.ControlFile, BuildFastLoadScript(o), _
                    NotNothing(o.Command) & " " & NotNothing(o.CommandLineArgs), o.PreRunOSCommand, o.PostRunOSCommand, o.CommandTimeout))
            ElseIf TypeOf s Is TDMLSACRObjectIcon Then
                Dim o As TDMLSACRObjectIcon = DirectCast(s, TDMLSACRObjectIcon)
                If NotNothing(o.CommandLineArgs).Trim = "" Then o.BuildCommandLineArgs()
                sb.Append(BuildStandAloneLoadFunction(cs, s, "MultiLoad", o.WorkingDirectory, o.ControlFile, _
                    If(o.CustomScriptEnabled, NotNothing(o.CustomScript), o.BuildStarterScript()), _
                    NotNothing(o.Command) & " " & NotNothing(o.CommandLineArgs), o.PreRunOSCommand, o.PostRunOSCommand, o.CommandTimeout))
            ElseIf TypeOf s Is NZBULKSACRObjectIcon Then
                Dim o As NZBULKSACRObjectIcon = DirectCast(s, NZBULKSACRObjectIcon)
                Dim Tool As String = NotNothing(o.NZLoadPath).Trim
                If Tool = "" Then Tool = "nzload"
                Dim Control As New StringBuilder
                For Each Line As String In o.BuildControlFile()
                    ' The lines come with quotes doubled for a string literal; the file takes them as typed.
                    Control.Append(Line.Replace("""""", """") & vbCrLf)
                Next
                sb.Append(BuildStandAloneLoadFunction(cs, s, "nzload", o.OutputDirectory, o.ControlFileName, Control.ToString, _
                    Tool & NZLoadSignOn(o) & " " & NotNothing(o.CommandLineArgs) & " -cf """ & NotNothing(o.ControlFileName) & """", "", "", o.CommandTimeout))
            ElseIf TypeOf s Is WRLCRObjectIcon Then
                Dim Reports As New StringBuilder
                For Each r As String In DirectCast(s, WRLCRObjectIcon).RetailLinkReports
                    If Reports.Length > 0 Then Reports.Append(", ")
                    Reports.Append("""" & r.Replace("""", """""") & """")
                Next
                sb.Append(TemplateCode(cs, "RetailLinkFunction", TemplateParams("ALIAS", s.Alias, "OBJECTNAME", NotNothing(s.Name).Replace("""", """"""), _
                    "REPORTS", Reports.ToString)) & vbCrLf)
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' The function of a stand-alone load: it writes the loader's control script into the
    ''' working folder and runs the command line the step names (through the system's shell, as
    ''' it redirects the script in and the log out), with the pre- and post-run OS commands.
    ''' </summary>
    Private Function BuildStandAloneLoadFunction(ByVal cs As CRCodeItemCollection, ByVal s As CRObjectIcon, ByVal Tool As String, ByVal WorkingDirectory As String, _
        ByVal ControlFile As String, ByVal Script As String, ByVal CommandLine As String, ByVal PreCommand As String, ByVal PostCommand As String, ByVal Timeout As Integer) As String
        Return TemplateCode(cs, "StandAloneLoadFunction", TemplateParams("ALIAS", s.Alias, "DESCRIPTION", (Tool & " " & NotNothing(s.Name)).Replace("""", """"""), _
            "WORKINGDIRECTORY", NotNothing(WorkingDirectory), "CONTROLFILE", NotNothing(ControlFile), "SCRIPT", NotNothing(Script), _
            "COMMANDLINE", CommandLine.Trim, "PRECOMMAND", NotNothing(PreCommand), "POSTCOMMAND", NotNothing(PostCommand), "CMDTIMEOUT", CStr(Timeout))) & vbCrLf
    End Function

    ''' <summary>
    ''' The FastLoad script of a stand-alone FastLoad step: sign on, the table (dropped and
    ''' created when the step says so), the load file's layout, the insert and the end.
    ''' </summary>
    Private Function BuildFastLoadScript(ByVal o As TDFLSACRObjectIcon) As String
        Dim sc As New StringBuilder
        Dim Target As String = o.TableName
        Dim Delimiter As String = NotNothing(o.DelimiterChar)
        If Delimiter.ToUpper = "TAB" Then Delimiter = vbTab
        If o.Action <> TDFLSACRObjectIcon.TDFLSAActions.ClearThenInsert AndAlso NotNothing(o.TempLoadTableName).Trim <> "" Then Target = o.TempLoadTableName
        sc.AppendLine("SESSIONS " & NotNothing(o.Sessions) & ";")
        sc.AppendLine("ERRLIMIT " & o.ErrorLimit & ";")
        sc.AppendLine("SLEEP " & o.Sleep & ";")
        sc.AppendLine("TENACITY " & o.Tenacity & ";")
        sc.AppendLine("LOGON " & NotNothing(o.Server) & "/" & NotNothing(o.SignOn) & "," & NotNothing(o.Password) & ";")
        sc.AppendLine("DATABASE " & NotNothing(o.Database) & ";")
        If o.DropTable Then
            sc.AppendLine("DROP TABLE " & Target & ";")
            sc.AppendLine("DROP TABLE " & NotNothing(o.ErrorTable1) & ";")
            sc.AppendLine("DROP TABLE " & NotNothing(o.ErrorTable2) & ";")
        End If
        If Target = o.TableName Then
            If NotNothing(o.CreateTable).Trim <> "" Then sc.AppendLine(StripCommentLines(o.CreateTable).Trim & ";")
        Else
            sc.AppendLine(o.GenerateCreateTable(Target) & ";")
        End If
        sc.AppendLine("SET RECORD VARTEXT """ & Delimiter & """;")
        sc.AppendLine("DEFINE " & o.BuildInputTextFileDefinition() & " FILE=" & NotNothing(o.LoadFile) & ";")
        sc.AppendLine("BEGIN LOADING " & Target & " ERRORFILES " & NotNothing(o.ErrorTable1) & ", " & NotNothing(o.ErrorTable2) & " CHECKPOINT " & o.Checkpoint & ";")
        sc.AppendLine(o.BuildFastloadScriptINSERTStmt(Target) & ";")
        sc.AppendLine("END LOADING;")
        If Target <> o.TableName Then sc.AppendLine(o.BuildFastloadAPPENDSQLStmt() & ";")
        sc.AppendLine("LOGOFF;")
        Return sc.ToString
    End Function

    ''' <summary>nzload's sign-on arguments from the step's connection settings.</summary>
    Private Function NZLoadSignOn(ByVal o As NZBULKSACRObjectIcon) As String
        Dim a As String = ""
        If NotNothing(o.Server).Trim <> "" Then a &= " -host """ & o.Server & """"
        If o.Port > 0 Then a &= " -port " & o.Port
        If NotNothing(o.SignOn).Trim <> "" Then a &= " -u """ & o.SignOn & """"
        If NotNothing(o.Password).Trim <> "" Then a &= " -pw """ & o.Password & """"
        If NotNothing(o.Database).Trim <> "" Then a &= " -db """ & o.Database & """"
        Return a
    End Function

    ''' <summary>
    ''' The runtime classes that only jobs with an icon of a family need (they name that family's
    ''' library, which other jobs don't reference): SAPRuntime for the SAP icons.
    ''' </summary>
    Private Function BuildFamilyRuntimeCode(ByVal cs As CRCodeItemCollection) As String
        For Each s As CRObjectIcon In pdoc.CRObjectArray
            Select Case s.DataType
                Case CRObjectIcon.DataTypes.ABAP, CRObjectIcon.DataTypes.SAPBW, CRObjectIcon.DataTypes.SAPQUERY, CRObjectIcon.DataTypes.SAPTBL
                    If IsObjectConnected(s) Then Return TemplateCode(cs, "SAPRuntime", Nothing) & vbCrLf
            End Select
        Next
        Return ""
    End Function

#End Region

End Class
End Namespace
