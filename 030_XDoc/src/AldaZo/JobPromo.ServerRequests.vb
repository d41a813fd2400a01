' Sends job, design, compile and folder requests to a server and reads the replies, alongside
' local helpers that align parameter lists and compare hosts and application domains. Each request
' method builds a CRProcessCommand naming an operation, attaches a payload, hands it to a new
' CRSendAndWaitForm together with the reply command it expects, and shows that form. After
' ShowDialog returns, the method checks TimedOutFlag and the type of the reply before reading it.
' Each method then resets, unhooks and disposes its own form in a Finally block. ChangeJobDomain
' edits the MemStream of a RemoteDesignObject, the type OpenDesignDocument returns and
' SaveDesignDocument sends.
#Region "Imports"
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Collections
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Web
Imports System.Web.Mail
Imports System.Net
Imports System.Net.Sockets
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.Skins
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Checksums
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports Infragistics.Win.UltraWinTree
Imports ActiproSoftware.Text
Imports ActiproSoftware.Text.RegularExpressions
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Text.Searching
Imports ActiproSoftware.UIStudio.Dialogs
Imports Infragistics.Win.UltraWinToolbars
Imports Microsoft.Win32
Imports DevExpress.XtraCharts
Imports DevExpress.Utils.Menu
Imports WeifenLuo.WinFormsUI.Docking
Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports DralaVio.DralaVio
Imports DBFavoritesBookshelf

#End Region

Namespace AldaZo
Partial Public Class JobPromo
    Inherits System.Windows.Forms.Form

#Region "Sync Params"

    ''' <summary>
    ''' Makes DestParams hold the same parameter names as SrcParams, compared case-insensitively.
    ''' Missing names are added as new CRParameter objects that copy name and value, and names
    ''' absent from SrcParams are removed. Parameters present on both sides keep their existing
    ''' destination value. For example, Src {A=1, b=2} and Dest {B=9, C=3} give Dest {B=9, A=1}. A
    ''' Nothing source leaves DestParams untouched, and a Nothing destination is replaced by a new
    ''' collection, which is why DestParams is ByRef.
    ''' </summary>
    Public Sub SyncParams(ByVal SrcParams As CRParametersCollection, ByRef DestParams As CRParametersCollection)
        Dim toAdd As New ArrayList
        Dim toRemove As New ArrayList
        Dim Match As Boolean = False

        Try
            If SrcParams Is Nothing Then
                Exit Sub
            End If
            ' A new collection is needed here because the loops below enumerate DestParams and
            ' call Add on it.
            If DestParams Is Nothing Then
                DestParams = New CRParametersCollection
            End If

            Dim srcPrm As CRParameter
            Dim destPrm As CRParameter

            ' First pass: gathers source parameters whose upper-cased name matches no destination
            ' name. Adding happens after the scan, so DestParams does not grow while it is
            ' enumerated.
            For Each srcPrm In SrcParams
                Match = False
                For Each destPrm In DestParams
                    If destPrm.pName.ToUpper = srcPrm.pName.ToUpper Then
                        Match = True
                        Exit For
                    End If
                Next
                If Match = False Then
                    toAdd.Add(srcPrm)
                End If
            Next

            For Each srcPrm In toAdd
                Dim np As New CRParameter(srcPrm.pName, srcPrm.pValue)
                DestParams.Add(np)
            Next

            ' Second pass runs after the additions, so newly added parameters always find their
            ' source match and are never queued for removal.
            For Each destPrm In DestParams
                Match = False
                For Each srcPrm In SrcParams
                    If srcPrm.pName.ToUpper = destPrm.pName.ToUpper Then
                        Match = True
                        Exit For
                    End If
                Next
                If Match = False Then
                    toRemove.Add(destPrm)
                End If
            Next

            ' Removals are collected in toRemove first, so DestParams is not changed while it is
            ' being enumerated.
            For Each destPrm In toRemove
                DestParams.Remove(destPrm)
            Next

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "Validate Connection"

    ''' <summary>
    ''' Returns True only when svr exists and reports ConnectionValid. TheSide is placed in the
    ''' message text, so "Source" gives "Server not connected (Source side)". When the connection
    ''' object exists but is invalid, the host name is appended in brackets. ShowMessage only
    ''' controls the message box, never the result.
    ''' </summary>
    Public Function ValidateConnection(ByVal svr As PelreTo.PririRia.SmartConnection, ByVal ShowMessage As Boolean, ByVal TheSide As String) As Boolean

        If svr Is Nothing Then
            If ShowMessage Then
                MsgBox("Server not connected (" & TheSide & " side)", MsgBoxStyle.Information, "Error")
            End If
            Return False
        End If
        If svr.ConnectionValid = False Then
            If ShowMessage Then
                MsgBox("Server not connected (" & TheSide & " side) [" & svr.HostName & "]", MsgBoxStyle.Information, "Error")
            End If
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Resolves both names through DNS and compares one address string from each, so two different
    ''' names that resolve to the same address count as the same server. An empty, blank or Nothing
    ''' name returns False without a lookup. Any exception, such as a failed lookup, is caught and
    ''' thrown again to the caller.
    ''' </summary>
    Public Function IsSameServers(ByVal srcDNS As String, ByVal destDNS As String) As Boolean
        Dim bFlag As Boolean = False
        Dim addrIdx As Integer = 0
        Dim ipv4Idx As Integer = 0

        Try
            If srcDNS Is Nothing Then
                Return False
            End If
            If srcDNS.Trim = "" Then
                Return False
            End If
            If destDNS Is Nothing Then
                Return False
            End If
            If destDNS.Trim = "" Then
                Return False
            End If


            Dim ipa As System.Net.IPAddress
            Dim ipstring As String()
            Dim srcAddress As String
            Dim destAddress As String

            ' Picks the first address whose text splits into four dot-separated parts, which is
            ' the IPv4 form. If there is none, ipv4Idx stays 0 and the first address in the list is
            ' used. Each pass resolves the name again.
            For addrIdx = 0 To System.Net.Dns.GetHostEntry(srcDNS).AddressList.GetUpperBound(0)
                ipa = System.Net.Dns.GetHostEntry(srcDNS).AddressList(addrIdx)
                If Not ipa Is Nothing Then
                    ipstring = ipa.ToString.Split(CChar("."))
                    If Not ipstring Is Nothing Then
                        If ipstring.GetUpperBound(0) = 3 Then
                            ipv4Idx = addrIdx
                            Exit For
                        End If
                    End If
                End If
            Next
            ' If indexing at ipv4Idx fails, the first address is used when the list has at least
            ' one entry.
            Try
                srcAddress = System.Net.Dns.GetHostEntry(srcDNS).AddressList(ipv4Idx).ToString()
            Catch ex As Exception
                If System.Net.Dns.GetHostEntry(srcDNS).AddressList.GetUpperBound(0) >= 0 Then
                    srcAddress = System.Net.Dns.GetHostEntry(srcDNS).AddressList(0).ToString()
                End If
            End Try

            ' ipv4Idx is reset so the destination search starts from index 0 and does not reuse the
            ' source index.
            ipa = Nothing
            ipstring = Nothing
            ipv4Idx = 0

            For addrIdx = 0 To System.Net.Dns.GetHostEntry(destDNS).AddressList.GetUpperBound(0)
                ipa = System.Net.Dns.GetHostEntry(destDNS).AddressList(addrIdx)
                If Not ipa Is Nothing Then
                    ipstring = ipa.ToString.Split(CChar("."))
                    If Not ipstring Is Nothing Then
                        If ipstring.GetUpperBound(0) = 3 Then
                            ipv4Idx = addrIdx
                            Exit For
                        End If
                    End If
                End If
            Next
            Try
                destAddress = System.Net.Dns.GetHostEntry(destDNS).AddressList(ipv4Idx).ToString()
            Catch ex As Exception
                If System.Net.Dns.GetHostEntry(destDNS).AddressList.GetUpperBound(0) >= 0 Then
                    destAddress = System.Net.Dns.GetHostEntry(destDNS).AddressList(0).ToString()
                End If
            End Try


            If srcAddress = destAddress Then
                bFlag = True
            End If


        Catch ex As Exception
            Throw ex
        End Try

        Return bFlag

    End Function

    ''' <summary>
    ''' Compares two application domain names without regard to case, so "Sales" and "SALES" match.
    ''' Unlike IsSameServers, blank strings are not rejected here, so two empty names compare equal
    ''' and return True.
    ''' </summary>
    Public Function IsSameAppDomains(ByVal srcAppDomain As String, ByVal destAppDomain As String) As Boolean
        Dim bFlag As Boolean = False

        Try
            If srcAppDomain Is Nothing Then
                Return False
            End If
            If destAppDomain Is Nothing Then
                Return False
            End If
            If srcAppDomain.ToUpper = destAppDomain.ToUpper Then
                bFlag = True
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return bFlag

    End Function

    ''' <summary>
    ''' True only when the hosts resolve to the same address and the domain names match. All four
    ''' strings must be non-blank, which the two helpers do not require on their own.
    ''' </summary>
    Private Function IsSameAppDomainAndServer(ByVal srcDNS As String, ByVal destDNS As String, ByVal srcAppDomain As String, ByVal destAppDomain As String) As Boolean
        Dim bFlag As Boolean = False

        If srcAppDomain Is Nothing Then
            Return False
        End If
        If srcAppDomain.Trim = "" Then
            Return False
        End If
        If destAppDomain Is Nothing Then
            Return False
        End If
        If destAppDomain.Trim = "" Then
            Return False
        End If
        If srcDNS Is Nothing Then
            Return False
        End If
        If srcDNS.Trim = "" Then
            Return False
        End If
        If destDNS Is Nothing Then
            Return False
        End If
        If destDNS.Trim = "" Then
            Return False
        End If


        ' VB's And does not short-circuit, so IsSameServers and its DNS lookups run even when the
        ' domain names differ.
        If (IsSameServers(srcDNS, destDNS) And IsSameAppDomains(srcAppDomain, destAppDomain)) = True Then
            bFlag = True
        End If

        Return bFlag

    End Function

#End Region

#Region "Job Date Stamps"

    ''' <summary>
    ''' Asks the server for a job's save, compile and status stamps and returns them through the
    ''' ByRef strings. In the request, the message carries the design file path and UDF1 carries the
    ''' application domain. In the reply, Message, UDF1 and UDF2 map to LastSave, LastCompile and
    ''' CurrentStatus in that order. On timeout or an unexpected reply type the three outputs keep
    ''' whatever values the caller passed in. Exceptions are thrown again after the Finally block
    ''' has cleaned up the form.
    ''' </summary>
    Public Sub GetJobDateStamps(ByVal svr As PelreTo.PririRia.SmartConnection, _
                          ByVal WaitTime As Integer, _
                          ByVal jw As LanraTor.LanraTor.CRJobWorld, _
                          ByRef LastSave As String, _
                          ByRef LastCompile As String, _
                          ByRef CurrentStatus As String)

        Dim snw As PelreTo.PririRia.CRSendAndWaitForm
        Dim pc As PelreTo.PririRia.CRProcessCommand
        Dim sm As PelreTo.PririRia.CRSimpleMessage

        Try

            ' HideWindow is not set here, unlike the design and compile requests, so the form
            ' keeps its default visibility.
            snw = New PelreTo.PririRia.CRSendAndWaitForm(svr, WaitTime)
            pc = New PelreTo.PririRia.CRProcessCommand("FILEIO_GETJOBDATESTAMPS")
            Dim obj As New PelreTo.PririRia.CRSimpleMessage(jw.JobDesignFile)
            obj.UDF1 = jw.AppDomainName
            pc.ObjectToProcess = obj
            snw.SendObject = pc
            ' With SendOnShowDialog set, the command is sent when the form is shown, so SendObject
            ' and ExpectedReturnCommand must be assigned before ShowDialog.
            snw.SendOnShowDialog = True
            snw.ExpectedReturnCommand = "PROCESSGETJOBDATESTAMPS"
            snw.ShowDialog()


            If snw.TimedOutFlag = False Then

                If Not snw.ReturnObject Is Nothing Then
                    If TypeOf snw.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                        If TypeOf DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.CRSimpleMessage Then

                            sm = DirectCast(DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)

                            LastSave = sm.Message
                            LastCompile = sm.UDF1
                            CurrentStatus = sm.UDF2

                        End If
                    End If

                End If



            End If

        Catch ex As Exception
            Throw ex
        Finally
            ' Reset, UnHookEvents and Dispose run whether the request succeeded, timed out or
            ' threw, so no form outlives the call.
            If Not snw Is Nothing Then
                snw.Reset(svr, WaitTime)
                snw.UnHookEvents()
                snw.Dispose()
                snw = Nothing
            End If
        End Try

    End Sub

#End Region

#Region "Duplicate Jobs"

    ''' <summary>
    ''' Fetches the domain's CRJobStatus.xml list from the server and looks for another job with the
    ''' destination job's name. Returns True only when a job with that name exists at a different
    ''' relative path, and puts that path in DupJobRelativePath. A Nothing AppDom returns False
    ''' before either ByRef output is assigned. Exceptions are shown in a message box rather than
    ''' thrown.
    ''' </summary>
    Private Function IsDuplicateJob(ByVal svr As PelreTo.PririRia.SmartConnection, _
                                    ByVal WaitTime As Integer, _
                                    ByVal DestJobWorld As LanraTor.LanraTor.CRJobWorld, _
                                    ByVal AppDom As LanraTor.LanraTor.CRApplicationDomain, _
                                    ByRef DupJobRelativePath As String, _
                                    ByRef ExistsButSameLocation As Boolean) As Boolean

        Dim bFlag As Boolean = False
        Dim job As LanraTor.LanraTor.CRJobStatus
        Dim jsc As LanraTor.LanraTor.CRJobStatusCollection
        Dim snw As PelreTo.PririRia.CRSendAndWaitForm = Nothing

        Try

            If AppDom Is Nothing Then
                Exit Function
            End If

            Dim jsf As String
            ' A separator is added after m_FilePath when it lacks one. For example
            ' "D:\Jobs" + "Sales" gives "D:\Jobs\Sales\CRJobStatus.xml".
            jsf = AppDom.m_FilePath
            If jsf.Chars(jsf.Length - 1) <> "\" Then jsf &= "\"
            jsf = jsf & AppDom.m_ApplicationDomainName & "\" & "CRJobStatus.xml"

            Dim sm As New PelreTo.PririRia.CRSimpleMessage(jsf)

            ' Outputs are cleared only once a request is actually made.
            DupJobRelativePath = ""
            bFlag = False

            snw = New PelreTo.PririRia.CRSendAndWaitForm(svr, WaitTime)
            Dim pc As New PelreTo.PririRia.CRProcessCommand("ADMIN_REQUESTJOBSTATUSFILE")
            pc.ObjectToProcess = sm
            jsc = Nothing
            snw.SendObject = pc
            snw.SendOnShowDialog = True
            snw.HideWindow = True
            snw.ExpectedReturnCommand = "PROCESSJOBSTATUSFILE"
            snw.ShowDialog()
            If snw.TimedOutFlag = False Then
                If Not snw.ReturnObject Is Nothing Then
                    If TypeOf snw.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                        ' The payload is cast without a type check. A reply carrying a different
                        ' type raises an exception, which the Catch reports in a message box.
                        jsc = DirectCast(DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRJobStatusCollection)

                    End If
                End If
            End If

            ' Names and paths are compared case-insensitively. The loop stops at the first
            ' different-path match, so ExistsButSameLocation reflects only entries seen before it.
            ' For example, entries ("Sales","\A") and ("Sales","\B") checked against "sales" at
            ' "\A" set ExistsButSameLocation to True, set DupJobRelativePath to "\B" and return
            ' True.
            ExistsButSameLocation = False

            For Each job In jsc
                If job.JobName.ToUpper = DestJobWorld.JobName.ToUpper Then
                    If job.JobPath.ToUpper = DestJobWorld.RelativePath.ToUpper Then
                        ExistsButSameLocation = True
                    End If
                    If job.JobPath.ToUpper <> DestJobWorld.RelativePath.ToUpper Then
                        DupJobRelativePath = job.JobPath
                        bFlag = True
                        Exit For
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If Not snw Is Nothing Then
                snw.Reset(svr, WaitTime)
                snw.UnHookEvents()
                snw.Dispose()
                snw = Nothing
            End If
            jsc = Nothing
            job = Nothing
        End Try

        Return bFlag

    End Function

#End Region

#Region "Open/Save Design"

    ''' <summary>
    ''' Requests the job's design file from the server and returns the RemoteDesignObject from the
    ''' reply. On timeout, a wrong reply type or an exception, it returns the request object
    ''' instead, with FilePath set and MemStream Nothing. Callers can therefore test MemStream to
    ''' tell whether content arrived. Exceptions are reported in a message box, not thrown.
    ''' </summary>
    Public Function OpenDesignDocument(ByVal svr As PelreTo.PririRia.SmartConnection, _
                                       ByVal WaitTime As Integer, _
           ByVal jw As LanraTor.LanraTor.CRJobWorld) As PelreTo.PririRia.RemoteDesignObject

        Dim snw As PelreTo.PririRia.CRSendAndWaitForm
        Dim pc As PelreTo.PririRia.CRProcessCommand
        Dim bFlag As Boolean = True
        Dim obj As PelreTo.PririRia.RemoteDesignObject

        Try
            obj = New PelreTo.PririRia.RemoteDesignObject
            obj.FilePath = jw.JobDesignFile
            obj.MemStream = Nothing

            snw = New PelreTo.PririRia.CRSendAndWaitForm(svr, WaitTime)
            pc = New PelreTo.PririRia.CRProcessCommand("FILEIO_PROCESSOPENDESIGN")
            pc.ObjectToProcess = obj
            snw.SendObject = pc
            snw.SendOnShowDialog = True
            snw.HideWindow = True
            snw.ExpectedReturnCommand = "PROCESSOPENDESIGN"
            snw.ShowDialog()


            If snw.TimedOutFlag = False Then
                If Not snw.ReturnObject Is Nothing Then
                    If TypeOf snw.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                        If TypeOf DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.RemoteDesignObject Then
                            obj = DirectCast(DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.RemoteDesignObject)
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        Finally

            If Not snw Is Nothing Then
                snw.Reset(svr, WaitTime)
                snw.UnHookEvents()
                snw.Dispose()
                snw = Nothing
            End If
        End Try

        Return obj

    End Function

    ''' <summary>
    ''' Sends a design back to the server under the job's design file path, domain and job name.
    ''' These three properties are written onto the passed obj before sending. Returns True only
    ''' when the reply message is exactly "OK". Any other reply text is shown as a warning. A
    ''' timeout or an unexpected reply type returns False without a message.
    ''' </summary>
    Public Function SaveDesignDocument(ByVal svr As PelreTo.PririRia.SmartConnection, _
                                       ByVal WaitTime As Integer, _
            ByVal obj As PelreTo.PririRia.RemoteDesignObject, _
            ByVal jw As LanraTor.LanraTor.CRJobWorld) As Boolean

        Dim snw As PelreTo.PririRia.CRSendAndWaitForm
        Dim pc As PelreTo.PririRia.CRProcessCommand
        Dim bFlag As Boolean = False
        Dim rdoTemp As PelreTo.PririRia.RemoteDesignObject

        Try
            rdoTemp = obj
            rdoTemp.FilePath = jw.JobDesignFile
            rdoTemp.AppDomainName = jw.AppDomainName
            rdoTemp.JobName = jw.JobName

            snw = New PelreTo.PririRia.CRSendAndWaitForm(svr, WaitTime)
            pc = New PelreTo.PririRia.CRProcessCommand("FILEIO_PROCESSSAVEDESIGN")
            pc.ObjectToProcess = rdoTemp
            snw.SendObject = pc
            snw.SendOnShowDialog = True
            snw.HideWindow = True
            snw.ExpectedReturnCommand = "PROCESSSAVEDESIGN"
            snw.ShowDialog()


            If snw.TimedOutFlag = False Then
                If Not snw.ReturnObject Is Nothing Then
                    If TypeOf snw.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                        If TypeOf DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.CRSimpleMessage Then
                            Dim sm As PelreTo.PririRia.CRSimpleMessage
                            sm = DirectCast(DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)

                            If sm.Message = "OK" Then
                                bFlag = True
                            Else
                                bFlag = False
                                MsgBox(sm.Message, MsgBoxStyle.OkOnly, "Warning")
                            End If
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            bFlag = False
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        Finally

            If Not snw Is Nothing Then
                snw.Reset(svr, WaitTime)
                snw.UnHookEvents()
                snw.Dispose()
                snw = Nothing
            End If
        End Try

        Return bFlag

    End Function

    ''' <summary>
    ''' Rewrites the application domain stored inside a serialized design. The stream is
    ''' deserialized into an XDocument, and AppDomain is set between InitializeSerializedMembers and
    ''' SyncronizeSerializedMembers. The document is then serialized again into rdo.MemStream, and
    ''' the same rdo is returned. VerifyJobDesignIntegrity runs before the domain is changed.
    ''' </summary>
    Public Function ChangeJobDomain(ByVal rdo As PelreTo.PririRia.RemoteDesignObject, ByVal AppDomain As String) As PelreTo.PririRia.RemoteDesignObject

        Dim xd As XDocument = DeserializeFromMemoryStream(rdo.MemStream)
        xd.InitializeSerializedMembers()
        xd.VerifyJobDesignIntegrity()
        xd.AppDomain = AppDomain
        xd.SyncronizeSerializedMembers()
        rdo.MemStream = SerializeToMemoryStream(xd)

        Return rdo

    End Function

    ''' <summary>
    ''' Sends a compile request for the jobs in cjs and returns a single CompilationReturnObject.
    ''' The result is Nothing unless the reply holds a CompilationReturnObjects collection with
    ''' exactly one item, so a reply with zero or several results also yields Nothing. Exceptions
    ''' are shown in a message box and Nothing is returned.
    ''' </summary>
    Public Function CompileJob(ByVal svr As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, _
       ByVal cjs As PelreTo.PririRia.UploadCompiledJobs) As PelreTo.PririRia.CompilationReturnObject

        Dim snw As PelreTo.PririRia.CRSendAndWaitForm
        Dim pc As PelreTo.PririRia.CRProcessCommand
        Dim bFlag As Boolean = True
        Dim njs As PelreTo.PririRia.CompilationReturnObjects = Nothing
        Dim nj As PelreTo.PririRia.CompilationReturnObject = Nothing

        Try
            snw = New PelreTo.PririRia.CRSendAndWaitForm(svr, WaitTime)
            pc = New PelreTo.PririRia.CRProcessCommand("FILEIO_COMPILEJOBS")
            pc.ObjectToProcess = cjs
            snw.SendObject = pc
            snw.SendOnShowDialog = True
            snw.HideWindow = True
            snw.ExpectedReturnCommand = "PROCESSCOMPILEJOBS"
            snw.ShowDialog()


            If snw.TimedOutFlag = False Then
                If Not snw.ReturnObject Is Nothing Then
                    If TypeOf snw.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                        If TypeOf DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.CompilationReturnObjects Then
                            njs = DirectCast(DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CompilationReturnObjects)
                            If Not njs Is Nothing Then
                                If njs.Count = 1 Then
                                    nj = njs.Item(0)
                                End If
                            End If
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            bFlag = False
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        Finally

            If Not snw Is Nothing Then
                snw.Reset(svr, WaitTime)
                snw.UnHookEvents()
                snw.Dispose()
                snw = Nothing
            End If
        End Try

        Return nj

    End Function

#End Region

#Region "Folder Management"

    ''' <summary>
    ''' Prompts for a folder name with FolderNameInfo, then asks the server to create that folder
    ''' under DestinationPath. DestinationPath must be non-empty, because its last character is read
    ''' outside the Try block. If the dialog's Status is not True, nothing is sent, NewFolder is
    ''' left unchanged and the result is False. True requires the reply message to be exactly "OK".
    ''' </summary>
    Public Function CreateServerFolder(ByVal svr As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, _
          ByVal DestinationPath As String, ByRef NewFolder As String) As Boolean

        Dim fn As FolderNameInfo
        Dim snw As PelreTo.PririRia.CRSendAndWaitForm
        Dim pc As PelreTo.PririRia.CRProcessCommand
        Dim bFlag As Boolean = False
        Dim DestPath As String
        Dim sm As PelreTo.PririRia.CRSimpleMessage


        DestPath = DestinationPath
        ' Ensures a trailing separator before the new name is appended, for example "D:\Jobs" and
        ' "New" give "D:\Jobs\New" in UDF1.
        If DestPath.Chars(DestPath.Length - 1) <> "\" Then
            DestPath &= "\"
        End If

        fn = New FolderNameInfo("")
        fn.ShowDialog()

        If fn.Status = True Then
            NewFolder = fn.FolderName


            Try
                snw = New PelreTo.PririRia.CRSendAndWaitForm(svr, WaitTime)
                pc = New PelreTo.PririRia.CRProcessCommand("FILEIO_CREATEDIRECTORY")
                Dim obj As New PelreTo.PririRia.CRSimpleMessage("CREATEDIR")
                obj.UDF1 = DestPath & NewFolder
                pc.ObjectToProcess = obj
                snw.SendObject = pc
                snw.SendOnShowDialog = True
                snw.ExpectedReturnCommand = "FILEIO_DIRECTORYCREATED"
                snw.ShowDialog()


                If snw.TimedOutFlag = False Then
                    If Not snw.ReturnObject Is Nothing Then
                        If TypeOf snw.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                            If TypeOf DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.CRSimpleMessage Then

                                sm = DirectCast(DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                                If sm.Message = "OK" Then
                                    bFlag = True
                                Else
                                    bFlag = False
                                    MsgBox(sm.Message, MsgBoxStyle.OkOnly, "Warning")
                                End If
                            End If
                        End If

                    End If
                End If


            Catch ex As Exception
                bFlag = False
                MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
            Finally

                If Not snw Is Nothing Then
                    snw.Reset(svr, WaitTime)
                    snw.UnHookEvents()
                    snw.Dispose()
                    snw = Nothing
                End If
            End Try

        End If

        ' The name dialog is disposed on every path, including when the user cancels.
        fn.Dispose()
        Return bFlag

    End Function

    ''' <summary>
    ''' Asks the server to remove the folder at DestinationPath itself, sent in UDF1 with a trailing
    ''' separator added, for example "D:\Jobs\Old" becomes "D:\Jobs\Old\". NewFolder is not read.
    ''' DestinationPath must be non-empty, because its last character is read before the Try block.
    ''' True requires an "OK" reply message. Other replies are shown as warnings, and exceptions are
    ''' shown as errors.
    ''' </summary>
    Public Function RemoveServerFolder(ByVal svr As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer, _
       ByVal DestinationPath As String, ByRef NewFolder As String) As Boolean

        Dim snw As PelreTo.PririRia.CRSendAndWaitForm
        Dim pc As PelreTo.PririRia.CRProcessCommand
        Dim bFlag As Boolean = False
        Dim DestPath As String
        Dim sm As PelreTo.PririRia.CRSimpleMessage


        DestPath = DestinationPath
        If DestPath.Chars(DestPath.Length - 1) <> "\" Then
            DestPath &= "\"
        End If


        Try
            snw = New PelreTo.PririRia.CRSendAndWaitForm(svr, WaitTime)
            pc = New PelreTo.PririRia.CRProcessCommand("FILEIO_REMOVEDIRECTORY")
            Dim obj As New PelreTo.PririRia.CRSimpleMessage("REMOVEDIR")
            obj.UDF1 = DestPath
            pc.ObjectToProcess = obj
            snw.SendObject = pc
            snw.SendOnShowDialog = True
            snw.ExpectedReturnCommand = "FILEIO_DIRECTORYREMOVED"
            snw.ShowDialog()


            If snw.TimedOutFlag = False Then
                If Not snw.ReturnObject Is Nothing Then
                    If TypeOf snw.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                        If TypeOf DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.CRSimpleMessage Then

                            sm = DirectCast(DirectCast(snw.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                            If sm.Message = "OK" Then
                                bFlag = True
                            Else
                                bFlag = False
                                MsgBox(sm.Message, MsgBoxStyle.OkOnly, "Warning")
                            End If
                        End If
                    End If

                End If
            End If


        Catch ex As Exception
            bFlag = False
            MsgBox(ex.Message, MsgBoxStyle.Information, "Error")
        Finally

            If Not snw Is Nothing Then
                snw.Reset(svr, WaitTime)
                snw.UnHookEvents()
                snw.Dispose()
                snw = Nothing
            End If
        End Try

        Return bFlag

    End Function

#End Region


End Class
End Namespace
