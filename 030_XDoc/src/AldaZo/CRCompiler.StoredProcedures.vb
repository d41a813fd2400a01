Imports LanraTor.LanraTor

Namespace AldaZo
Partial Public Class CRCompiler

#Region "Stored Procedures (DB2, Netezza, Teradata)"

    ''' <summary>
    ''' DB2 stored procedure step (DB2PROC), within a sequence or before/after an ETL job.
    ''' The function returns an empty string when s is not a DB2SP step.
    ''' </summary>
    Private Function BuildBATCHDB2SPCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        If TypeOf (s) Is DB2SPCRObjectIcon Then
            Dim sp As DB2SPCRObjectIcon = CType(s, DB2SPCRObjectIcon)
            Return BuildStoredProcedureCode("DB2SP", "DB2", "IBM.Data.DB2.DB2Connection", JobName, s, sp.BuildConnectString, sp.CommandTimeout, _
                sp.PreDML, sp.OnPreDMLFailure.ToString, sp.PostDML, sp.OnPostDMLFailure.ToString, _
                sp.ProcedureBuilder, sp.ProcedureName, sp.ParameterValues, cs, pf)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Netezza stored procedure step (NZSP), through the NZOLEDB OLE DB driver that its connect
    ''' string names. The function returns an empty string when s is not an NZSP step.
    ''' </summary>
    Private Function BuildBATCHNZSPCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        If TypeOf (s) Is NZSPCRObjectIcon Then
            Dim sp As NZSPCRObjectIcon = CType(s, NZSPCRObjectIcon)
            Return BuildStoredProcedureCode("NZSP", "OLEDB", "System.Data.OleDb.OleDbConnection", JobName, s, sp.BuildConnectString, sp.CommandTimeout, _
                sp.PreDML, sp.OnPreDMLFailure.ToString, sp.PostDML, sp.OnPostDMLFailure.ToString, _
                sp.ProcedureBuilder, sp.ProcedureName, sp.ParameterValues, cs, pf)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Teradata stored procedure step (TDSP), through the Teradata .NET provider. The function
    ''' returns an empty string when s is not a TDSP step.
    ''' </summary>
    Private Function BuildBATCHTDSPCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        If TypeOf (s) Is TDSPCRObjectIcon Then
            Dim sp As TDSPCRObjectIcon = CType(s, TDSPCRObjectIcon)
            Return BuildStoredProcedureCode("TDSP", "TERADATA", "Teradata.Client.Provider.TdConnection", JobName, s, sp.BuildConnectString, sp.CommandTimeout, _
                sp.PreDML, sp.OnPreDMLFailure.ToString, sp.PostDML, sp.OnPostDMLFailure.ToString, _
                sp.ProcedureBuilder, sp.ProcedureName, sp.ParameterValues, cs, pf)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Emits, from the templates named Prefix &amp; "...": the header (connection: DBTYPE and the provider's class), the pre-DML,
    ''' the procedure builder's code, the call with one parameter per SPParameter (values are
    ''' bound as parameters of a CALL with ? markers), the post-DML, the footer and then the
    ''' status check, in the manner of the RunSQL step.
    ''' </summary>
    Private Function BuildStoredProcedureCode(ByVal Prefix As String, ByVal DbType As String, ByVal ConnectionClass As String, ByVal JobName As String, ByVal s As CRObjectIcon, _
        ByVal ConnectString As String, ByVal CommandTimeout As Integer, _
        ByVal PreDML As String, ByVal OnPreDMLFailure As String, ByVal PostDML As String, ByVal OnPostDMLFailure As String, _
        ByVal ProcedureBuilder As String, ByVal ProcedureName As String, ByVal Parameters As SPParameterCollection, _
        ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String

        Dim rstr As String
        Dim ci As CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim eol As String = vbCrLf
        Dim p As New CRParametersCollection
        Dim spp As SPParameter
        Dim Markers As String = ""
        Dim idx As Integer

        If ProcedureName Is Nothing Then ProcedureName = ""
        If ConnectString Is Nothing Then ConnectString = ""

        ci = cs.ItemData(Prefix & "Header")
        p.Clear()
        p.Add(New CRParameter("ALIAS", s.Alias))
        p.Add(New CRParameter("OBJECTNAME", s.Name))
        p.Add(New CRParameter("JOBNAME", JobName))
        p.Add(New CRParameter("CONNECTSTRING", ConnectString))
        p.Add(New CRParameter("DBTYPE", DbType))
        p.Add(New CRParameter("DBCONNECTIONCLASS", ConnectionClass))
        p.Add(New CRParameter("CMDTIMEOUT", CStr(CommandTimeout)))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)
        pf.Parameters = Nothing

        sb.Append(BuildStoredProcedureStatement(Prefix, s, PreDML, OnPreDMLFailure, cs, pf))

        ' The procedure builder holds the code that creates the procedure; it runs before the call
        ' and a failure aborts the step.
        If Not ProcedureBuilder Is Nothing AndAlso ProcedureBuilder.Trim <> "" Then
            ci = cs.ItemData(Prefix & "CreateProcedure")
            p.Clear()
            p.Add(New CRParameter("ALIAS", s.Alias))
            p.Add(New CRParameter("PROCEDURENAME", ProcedureName))
            ' Line breaks stay (a procedure body may need them); quotes are doubled for the string
            ' literal and each line break becomes a vbCrLf between literal parts.
            p.Add(New CRParameter("SQLSTATEMENT", ProcedureBuilder.Replace(vbCrLf, vbLf).Replace("""", """""").Replace(vbLf, """ & vbCrLf & """)))
            pf.Parameters = p
            rstr = pf.Replace(ci.GetCode)
            sb.Append(rstr & eol)
            pf.Parameters = Nothing
        End If

        If Not Parameters Is Nothing Then
            For idx = 0 To Parameters.Count - 1
                If Markers <> "" Then Markers &= ", "
                Markers &= "?"
            Next
        End If

        ci = cs.ItemData(Prefix & "CallHeader")
        p.Clear()
        p.Add(New CRParameter("ALIAS", s.Alias))
        p.Add(New CRParameter("OBJECTNAME", s.Name))
        p.Add(New CRParameter("PROCEDURENAME", ProcedureName.Replace("""", """""")))
        p.Add(New CRParameter("CALLSTATEMENT", ("CALL " & ProcedureName.Trim & "(" & Markers & ")").Replace("""", """""")))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)
        pf.Parameters = Nothing

        If Not Parameters Is Nothing Then
            idx = 0
            For Each spp In Parameters
                ci = cs.ItemData(Prefix & "Parameter")
                p.Clear()
                p.Add(New CRParameter("ALIAS", s.Alias))
                p.Add(New CRParameter("PARAMINDEX", CStr(idx)))
                p.Add(New CRParameter("PARAMNAME", NotNull(spp.ParameterName).Replace("""", """""")))
                p.Add(New CRParameter("PARAMDIRECTION", MapSPParameterDirection(spp.ParameterMode)))
                p.Add(New CRParameter("PARAMTYPE", NotNull(spp.ParameterType).Replace("""", """""")))
                p.Add(New CRParameter("PARAMSIZE", IIf(IsNumeric(spp.ParameterSize), CStr(Val(spp.ParameterSize)), "0")))
                p.Add(New CRParameter("PARAMVALUE", NotNull(spp.ParameterValue).Replace("""", """""")))
                pf.Parameters = p
                rstr = pf.Replace(ci.GetCode)
                sb.Append(rstr & eol)
                pf.Parameters = Nothing
                idx += 1
            Next
        End If

        ci = cs.ItemData(Prefix & "CallFooter")
        p.Clear()
        p.Add(New CRParameter("ALIAS", s.Alias))
        p.Add(New CRParameter("OBJECTNAME", s.Name))
        p.Add(New CRParameter("PROCEDURENAME", ProcedureName.Replace("""", """""")))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)
        pf.Parameters = Nothing

        sb.Append(BuildStoredProcedureStatement(Prefix, s, PostDML, OnPostDMLFailure, cs, pf))

        ci = cs.ItemData(Prefix & "Footer")
        p.Clear()
        p.Add(New CRParameter("ALIAS", s.Alias))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)
        pf.Parameters = Nothing

        'check status
        ci = cs.ItemData(Prefix & "CheckStatusForSequence")
        p.Clear()
        p.Add(New CRParameter("ALIAS", s.Alias))
        p.Add(New CRParameter("OBJECTNAME", s.Name))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        sb.Append(rstr & eol)
        pf.Parameters = Nothing

        Return (sb.ToString)
    End Function

    ''' <summary>
    ''' A pre- or post-DML statement of a stored procedure step, with the template chosen by its
    ''' failure action (AbortJob, else ContinueOn). Blank SQL gives an empty string.
    ''' </summary>
    Private Function BuildStoredProcedureStatement(ByVal Prefix As String, ByVal s As CRObjectIcon, ByVal SQL As String, ByVal OnFailure As String, _
        ByVal cs As CRCodeItemCollection, ByVal pf As CRParameterFunctions) As String
        Dim ci As CRCodeItem
        Dim p As New CRParametersCollection
        Dim rstr As String

        SQL = PrepareSQLString(SQL)
        If SQL.Trim = "" Then Return ""
        If OnFailure = "AbortJob" Then
            ci = cs.ItemData(Prefix & "RunCommandAbortJob")
        Else
            ci = cs.ItemData(Prefix & "RunCommandContinueOn")
        End If
        p.Add(New CRParameter("ALIAS", s.Alias))
        p.Add(New CRParameter("SQLSTATEMENT", SQL.Replace("""", """""")))
        pf.Parameters = p
        rstr = pf.Replace(ci.GetCode)
        pf.Parameters = Nothing
        Return rstr & vbCrLf
    End Function

    ''' <summary>
    ''' The ParameterDirection member name for a parameter mode as the catalogs give it ("I", "IN",
    ''' "P", "O", "OUT", "B", "INOUT", "R", "RETURN"); anything else is an input.
    ''' </summary>
    Private Function MapSPParameterDirection(ByVal Mode As String) As String
        Dim m As String = NotNull(Mode).Trim.ToUpper
        If m = "B" OrElse m = "IO" OrElse m = "INOUT" OrElse m = "IN/OUT" OrElse m = "IN OUT" Then Return "InputOutput"
        If m = "O" OrElse m = "OUT" OrElse m = "OUTPUT" Then Return "Output"
        If m = "R" OrElse m = "RETURN" OrElse m = "RETURNVALUE" Then Return "ReturnValue"
        Return "Input"
    End Function

    Private Function NotNull(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return s
    End Function

#End Region

End Class
End Namespace
