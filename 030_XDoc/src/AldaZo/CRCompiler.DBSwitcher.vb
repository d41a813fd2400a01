' Generates Visual Basic source text by pulling named templates from a code-item collection,
' filling their placeholders through the shared parameter-functions object and appending each
' result, followed by a CRLF, to a StringBuilder in a fixed order. Both methods reuse one
' parameters collection, clearing it and resetting pf.Parameters before each template so that
' values from one template do not carry into the next. The read-key method signatures are
' assembled by hand from the key fields of the icon's file structure. A DB-switcher class is
' followed by an ODP.NET class when ODP.NET is available, and a DataBeacon step may be followed by
' an FTP step and a mail step.
Option Explicit On
Imports LanraTor.LanraTor
Imports CRFs.CRStructure.CRFileStructure
Imports CRFs.CRStructure.FileStructure
Imports ERPConnect20.ERPCon20
Imports PelreTo
Imports System.Data.SqlClient
Imports System.Math
Imports ICSharpCode.SharpZipLib.Zip
Namespace AldaZo
Partial Public Class CRCompiler

#Region " Class Generator "

    ''' <summary>
    ''' Builds one complete DB-switcher class as text, from the class header through EndClass. The
    ''' append order is the layout of the generated class, so moving a block moves that member in
    ''' the output. s must really be a DBSwitchCRObjectIcon, or the DirectCast below throws.
    ''' </summary>
    Private Function BuildDBSWITCHERClass(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions) As String

        Dim tmp As String
        Dim pm As LanraTor.LanraTor.CRParametersCollection
        Dim c As LanraTor.LanraTor.CRCodeItem
        Dim sb As System.Text.StringBuilder
        Dim counter As Integer
        Dim fs As CRFs.CRStructure.FileStructure
        Dim kfs As CRFs.CRStructure.CRFileStructure
        Dim crlf As String
        pm = New LanraTor.LanraTor.CRParametersCollection
        sb = New System.Text.StringBuilder
        crlf = vbCrLf
        Dim sql As New SQLBuilder(s)

        c = cs.ItemData("DBSWITCHClassHeader")
        pm.Clear()
        ' Each template gets a fresh set of placeholders: pf is emptied, pm is refilled, and pm is
        ' then handed back to pf before Replace runs.
        pf.Parameters = Nothing
        ' this standard parameter is essential
        pm.Add(New CRParameter("ALIAS", s.Alias))
        pm.Add(New CRParameter("DESCRIPTION", s.Name))
        pm.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)


        c = cs.ItemData("DBSWITCHClassNew")
        pm.Clear()
        pf.Parameters = Nothing
        ' this standard parameter is essential
        pm.Add(New CRParameter("ALIAS", s.Alias))
        pm.Add(New CRParameter("DBTYPE", DirectCast(s, DBSwitchCRObjectIcon).DatabaseType))
        pm.Add(New CRParameter("WRITETYPE", ExtractWriteType(s)))
        ' A single space leaves lines carrying CTOCOMMENT active. An apostrophe, which is the VB
        ' comment marker, turns them into comments when ODP.NET is missing.
        If Me.ODPNETExists = True Then
            pm.Add(New CRParameter("CTOCOMMENT", " "))
        Else
            pm.Add(New CRParameter("CTOCOMMENT", "'"))
        End If

        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassInitialize")
        pm.Clear()
        pf.Parameters = Nothing
        ' this standard parameter is essential
        pm.Add(New CRParameter("JOBNAME", JobName))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        ' The cleanup template has no placeholders and is appended unchanged.
        c = cs.ItemData("DBSWITCHClassCleanup")
        sb.Append(c.GetCode & crlf)

        pm.Clear()
        pf.Parameters = pm

        c = cs.ItemData("DBSWITCHClassSetReadKeyHeader")
        tmp = c.GetCode
        ' Strips a trailing LF and then a trailing CR so that the key parameter list continues on
        ' the template's last line. For example, "Public Sub SetReadKey(" & vbCrLf becomes "Public
        ' Sub SetReadKey(". The template must not be empty, because Chars(Length - 1) needs at
        ' least one character.
        If tmp.Chars(tmp.Length - 1) = Microsoft.VisualBasic.vbLf Then
            tmp = tmp.Substring(0, tmp.Length - 1)
        End If

        If tmp.Chars(tmp.Length - 1) = vbCr Then
            tmp = tmp.Substring(0, tmp.Length - 1)
        End If

        kfs = ExtractFileStructure(s)
        counter = 0
        ' Only key fields become parameters, and commas go between them. Keys CustNo and Region
        ' give "ByVal v_CustNo As Object,ByVal v_Region As Object)". With no keys, only ")" is
        ' added.
        For Each fs In kfs
            If fs.IsKey = True Then
                If counter > 0 Then
                    tmp = tmp & ","
                End If
                tmp = tmp & "ByVal v_" & fs.AliasColumnName & " As Object"
                counter = counter + 1
            End If
        Next

        tmp = tmp & ")"
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassSetReadKeyCheckObject")
        sb.Append(c.GetCode & crlf)

        c = cs.ItemData("DBSWITCHClassSetReadKeyOnObject")
        tmp = c.GetCode
        If tmp.Chars(tmp.Length - 1) = Microsoft.VisualBasic.vbLf Then
            tmp = tmp.Substring(0, tmp.Length - 1)
        End If

        If tmp.Chars(tmp.Length - 1) = vbCr Then
            tmp = tmp.Substring(0, tmp.Length - 1)
        End If

        ' Walks the same structure in the same order, so the argument list matches the signature
        ' built above. The same keys give "v_CustNo,v_Region)".
        kfs = ExtractFileStructure(s)
        counter = 0
        For Each fs In kfs
            If fs.IsKey = True Then
                If counter > 0 Then
                    tmp = tmp & ","
                End If
                tmp = tmp & "v_" & fs.AliasColumnName
                counter = counter + 1
            End If
        Next

        tmp = tmp & ")"
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassSetReadKeyFooter")
        sb.Append(c.GetCode & crlf)

        c = cs.ItemData("DBSWITCHClassSetWriteKeyHeader")
        sb.Append(c.GetCode & crlf)


        ' Generic Functions - Properties
        c = cs.ItemData("DBSWITCHClassGenericFunctionsProperties")
        pm.Clear()
        pf.Parameters = Nothing
        pm.Add(New CRParameter("ALIAS", s.Alias))
        Dim df$ = ""
        ' Other is late-bound, so DateTimeFormat is resolved at run time and the runtime type of s
        ' must expose it. A format that is Nothing or blank leaves DATETIMEFORMAT as an empty
        ' string.
        Dim Other
        Other = Convert.ChangeType(s, s.GetType)
        If Other.DateTimeFormat IsNot Nothing Then
            If Other.DateTimeFormat.Trim <> "" Then
                df = CType(Other.DateTimeFormat, String)
            End If
        End If
        pm.Add(New CRParameter("DATETIMEFORMAT", df))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)
        pm.Clear()
        pf.Parameters = Nothing

        kfs = ExtractFileStructure(s)
        ' Each field gets one property typed by its VB mapping. A field marked AsExpression also
        ' gets a String property whose name is the trimmed alias plus "AsExpression", so "Total"
        ' also produces "TotalAsExpression".
        For Each fs In kfs

            pm.Clear()
            pf.Parameters = Nothing
            c = cs.ItemData("DBSWITCHClassFieldProperties")
            pm.Add(New CRParameter("FLDNAME", fs.AliasColumnName))
            pm.Add(New CRParameter("FLDTYPE", fs.MapDataTypeToVB))
            pf.Parameters = pm
            tmp = pf.Replace(c.GetCode)
            sb.Append(tmp & crlf)

            If fs.AsExpression = True Then
                pm.Clear()
                pf.Parameters = Nothing
                c = cs.ItemData("DBSWITCHClassFieldProperties")
                pm.Add(New CRParameter("FLDNAME", fs.AliasColumnName.Trim & "AsExpression"))
                pm.Add(New CRParameter("FLDTYPE", "String"))
                pf.Parameters = pm
                tmp = pf.Replace(c.GetCode)
                sb.Append(tmp & crlf)
            End If
        Next

        c = cs.ItemData("DBSWITCHClassExecuteDataReader")
        sb.Append(c.GetCode & crlf)


        c = cs.ItemData("DBSWITCHClassReadHeader")
        sb.Append(c.GetCode & crlf)

        c = cs.ItemData("DBSWITCHClassReadReferenceHeader")
        sb.Append(c.GetCode & crlf)

        c = cs.ItemData("DBSWITCHClassWriteHeader")
        sb.Append(c.GetCode & crlf)

        ' The same template is filled twice with different FUNCNAME values, which yields a PreDML
        ' function and a PostDML function.
        c = cs.ItemData("DBSWITCHClassPrePostDMLFunction")
        pm.Clear()
        pf.Parameters = Nothing
        pm.Add(New CRParameter("FUNCNAME", "PreDML"))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassPrePostDMLFunction")
        pm.Clear()
        pf.Parameters = Nothing
        pm.Add(New CRParameter("FUNCNAME", "PostDML"))
        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        c = cs.ItemData("DBSWITCHClassCreateTable")
        sb.Append(c.GetCode & crlf)

        c = cs.ItemData("DBSWITCHClassEndClass")
        sb.Append(c.GetCode & crlf)

        ' The ODP.NET class is appended after EndClass and takes pdoc.DesignName rather than
        ' JobName.
        If Me.ODPNETExists = True Then
            sb.Append(Me.BuildODPNETClass(pdoc.DesignName, s, cs, pf))
        End If

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Emits the code for one DataBeacon process step, then an FTP step if FTP is enabled and a
    ''' mail block if mail is enabled. ProcessCount numbers the main step, and counter advances by
    ''' one for each numbered step. With ProcessCount 3, the main step gets PRCCOUNT 3 and the FTP
    ''' step gets 4.
    ''' </summary>
    Private Function BuildDataBeaconCode(ByVal JobName As String, ByVal s As CRObjectIcon, ByVal cs As LanraTor.LanraTor.CRCodeItemCollection, ByVal pf As LanraTor.LanraTor.CRParameterFunctions, ByVal ProcessCount As Integer) As String

        Dim tmp As String
        Dim pm As New LanraTor.LanraTor.CRParametersCollection
        Dim c As LanraTor.LanraTor.CRCodeItem
        Dim sb As New System.Text.StringBuilder
        Dim crlf As String
        Dim counter As Integer = ProcessCount
        crlf = vbCrLf

        ' Wait type and stand-alone status together pick one of four templates. Icons that are not
        ' stand-alone use the XFORM variants.
        If CType(s, DataBeaconCRObjectIcon).WaitType = DataBeaconCRObjectIcon.DataBeaconWaitTypes.NoWait Then
            If (CType(s, DataBeaconCRObjectIcon).IsStandAlone = False) Then
                c = cs.ItemData("XFORMProcessNoWaitCode")
            Else
                c = cs.ItemData("ProcessNoWaitCode")
            End If
        Else
            If (CType(s, DataBeaconCRObjectIcon).IsStandAlone = False) Then
                c = cs.ItemData("XFORMProcessWaitCode")
            Else
                c = cs.ItemData("ProcessWaitCode")
            End If
        End If

        pm.Clear()
        ' Called before Command and CommandLineArguments are read, so the placeholders receive the
        ' full command built by BuildFullCommand.
        CType(s, DataBeaconCRObjectIcon).BuildFullCommand()
        pm.Add(New CRParameter("EXECDESC", s.Name))
        ' Doubling each quote lets the value sit inside a VB string literal, so a"b becomes a""b.
        pm.Add(New CRParameter("EXECCMD", CType(s, DataBeaconCRObjectIcon).Command.Replace("""", """""")))
        pm.Add(New CRParameter("EXECCMDLINE", CType(s, DataBeaconCRObjectIcon).CommandLineArguments.Replace("""", """""")))
        pm.Add(New CRParameter("EXECTAILOUTPUT", CStr(CType(s, DataBeaconCRObjectIcon).TailOutput)))
        pm.Add(New CRParameter("EXECTIMEOUT", CStr(CType(s, DataBeaconCRObjectIcon).Timeout)))
        pm.Add(New CRParameter("PRCCOUNT", CStr(ProcessCount).Trim))

        pf.Parameters = pm
        tmp = pf.Replace(c.GetCode)
        sb.Append(tmp & crlf)

        pf.Parameters = Nothing
        counter = counter + 1

        ' FTP templates are chosen only by stand-alone status, and there is no separate no-wait
        ' variant.
        If CType(s, DataBeaconCRObjectIcon).FTPObject.DoFTP = True Then

            If (CType(s, DataBeaconCRObjectIcon).IsStandAlone = False) Then
                c = cs.ItemData("XFORMProcessFTPWaitCode")
            Else
                c = cs.ItemData("ProcessFTPWaitCode")
            End If

            pm.Clear()
            pm.Add(New CRParameter("FTPFILECODE", Me.BuildTextToVariableCode(CType(s, DataBeaconCRObjectIcon).FTPObject.FTPScript, vbLf.ToString, "Output1", "")))
            pm.Add(New CRParameter("FTPFILENAME", CType(s, DataBeaconCRObjectIcon).GetFTPFileName))
            pm.Add(New CRParameter("BATCHFILECODE", Me.BuildTextToVariableCode(CType(s, DataBeaconCRObjectIcon).FTPObject.FTPBatchFileCode, vbLf.ToString, "Output2", "File2")))
            pm.Add(New CRParameter("BATCHFILENAME", CType(s, DataBeaconCRObjectIcon).GetBatchFileName.Replace("""", """""")))
            pm.Add(New CRParameter("OUTPUTFILENAME", CType(s, DataBeaconCRObjectIcon).GetOutputFileName))
            pm.Add(New CRParameter("EXECDESC", "DataBeacon FTP for " & s.Name))
            ' The FTP step always gets zero tail output and a zero timeout, whatever the main
            ' step's settings.
            pm.Add(New CRParameter("EXECTAILOUTPUT", "0"))
            pm.Add(New CRParameter("EXECTIMEOUT", "0"))
            pm.Add(New CRParameter("PRCCOUNT", CStr(counter).Trim))
            pf.Parameters = pm
            tmp = pf.Replace(c.GetCode)
            sb.Append(tmp & crlf)
            pf.Parameters = Nothing

            counter = counter + 1
        End If

        ' m_DoMail goes through CBool, so any value VB can convert to a Boolean is accepted here.
        If CBool(CType(s, DataBeaconCRObjectIcon).MailObject.m_DoMail) = True Then

            If (CType(s, DataBeaconCRObjectIcon).IsStandAlone = False) Then
                c = cs.ItemData("XFORMMailCodeOnFinished")
            Else
                c = cs.ItemData("MailCodeOnFinished")
            End If

            pm.Clear()
            ' pm is replaced by the collection returned by BuildMailObjectFromDataBeacon, and that
            ' collection supplies every placeholder of the mail template. The Clear above affected
            ' only the previous collection.
            pm = Nothing
            pm = Me.BuildMailObjectFromDataBeacon(s)
            pf.Parameters = pm
            tmp = pf.Replace(c.GetCode)
            sb.Append(tmp & crlf)
            pf.Parameters = Nothing
        End If

        Return sb.ToString

    End Function

#End Region


End Class
End Namespace
