' Manages job design documents in the main form's designer window: it creates blank designs, loads
' them from an XML file or a memory stream, saves them to a file or a memory stream, and counts
' app domains that allow job control. Every load or create path works the same way. It calls
' SetCurrentDesigner with a new XFormDoc, fills fDesigner.XDoc (for loads, XmlSerializer
' deserialization followed by InitializeSerializedMembers and VerifyJobDesignIntegrity), and shows
' the window maximized as an MDI child. It then hands the window's controls to the document,
' copies the form's shared connection, roles, app domains and DB locations into it, and sets
' capability flags from ClientSchemes. Saving calls SyncronizeSerializedMembers before
' serializing. Memory-stream loads try the configured job encoding first and fall back between
' encodings.
#Region "Imports"

Imports System
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic
Imports XDoc.AldaZo
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports CRFs.SoltaRixDs
Imports Infragistics.Win.UltraWinToolbars
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports PelreTo.PririRia
Imports PelreTo.PririRia.StreamHelper
Imports Infragistics.Win.UltraWinListBar
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDock
Imports Microsoft.Win32
Imports SoltaRix.ScheduleTabman
Imports LanraTor.LanraTor
Imports VIS
Imports BradaVex.CR
Imports CalnoRix.CRSmartyPants
Imports System.Text


#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


#Region "Variables"
#End Region

#Region " Windows Form Designer generated code "

#End Region


#Region " Support Procedures "

    ''' <summary>
    ''' Counts the entries in AppDomains for which a CRSecurityCheck built from MyCurrentRoles
    ''' answers YES to CanUserJobControlIn. It returns 0 when MyCurrentRoles is Nothing. After an
    ''' exception it returns the count reached so far. For example, with three domains where one has
    ''' a Nothing name and one answers YES, the result is 1.
    ''' </summary>
    Public Function NumAppDomainsWithJobControlAccess() As Long
        Dim NumAppDomains As Long = 0
        Dim AppDomain As CRApplicationDomain
        Try
            If Not (MyCurrentRoles Is Nothing) Then
                Dim Security As New DralaVio.LanraTor.CRSecurityCheck(MyCurrentRoles)
                'Loop through all app domains
                For Each AppDomain In AppDomains
                    ' Domains without a name are skipped and never passed to the security check.
                    If Not (AppDomain.m_ApplicationDomainName Is Nothing) Then
                        If Security.CanUserJobControlIn(AppDomain.m_ApplicationDomainName) = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.YES Then
                            NumAppDomains = NumAppDomains + 1
                        End If
                    End If
                Next
                Security = Nothing
            End If
        Catch ex As Exception
            ProcessException(ex, "NumAppDomainsWithJobControlAccess")
        End Try
        Return NumAppDomains
    End Function

    ''' <summary>
    ''' Brings the designer window to the front only when ValidateDesigner returns True; otherwise
    ''' nothing happens.
    ''' </summary>
    Private Sub ViewDesigner()
        Try
            If ValidateDesigner() Then
                fDesigner.Activate()
            End If
        Catch ex As Exception
            ProcessException(ex, "ViewDesigner")
        End Try
    End Sub

    ''' <summary>
    ''' Sends the new grid spacing to the designer and then to SetupGridMenu so both see the same
    ''' value; nothing happens if ValidateDesigner fails.
    ''' </summary>
    Private Sub ChangeGridSize(ByVal Value As Integer)
        Try
            If ValidateDesigner() Then
                fDesigner.ChangeGridSize(Value)
                SetupGridMenu(Value)
            End If
        Catch ex As Exception
            ProcessException(ex, "ChangeGridSize")
        End Try
    End Sub

    Private Sub SetupGridMenu(ByVal Value As Long)
    End Sub

    ''' <summary>
    ''' Writes the active designer's document to sFileName as XML. Serialization and file errors are
    ''' shown in a message box, while failures in ValidateDesigner or synchronization go to
    ''' ProcessException.
    ''' </summary>
    Private Sub SaveDocument(ByVal sFileName As String)
        Dim stream As FileStream

        Try
            'If there is a current connection
            If ValidateDesigner() Then
                'Get the current document
                Dim currentDoc As Xdocument = fDesigner.xDoc
                ' Called before Serialize, mirroring the InitializeSerializedMembers call that
                ' follows every Deserialize in the load paths.
                currentDoc.SyncronizeSerializedMembers()

                ' The Finally block closes the stream even when serialization throws, so the file
                ' is not left open.
                Try
                    'Create an XmlSerialzier as well as the output stream
                    Dim serialzier As New XmlSerializer(GetType(Xdocument))
                    ' FileMode.Create truncates an existing file, so a save fully replaces its
                    ' previous contents.
                    stream = New FileStream(sFileName, FileMode.Create)

                    'Serialize the document to the file
                    serialzier.Serialize(stream, currentDoc)
                Catch ex As Exception
                    MsgBox(ParseException(ex), MsgBoxStyle.Exclamation, "Error")
                Finally
                    'Close the stream
                    If (Not IsNothing(stream)) Then stream.Close()
                End Try
            Else
                ' Reached when ValidateDesigner returns False; no file is created.
                MsgBox("Activate the designer window to save...", MsgBoxStyle.OKOnly, "Please...")
            End If
        Catch ex As Exception
            ProcessException(ex, "SaveDocument")
        End Try
    End Sub

    ''' <summary>
    ''' Loads an XML document from disk into a new designer, but only when MyConnection is set;
    ''' otherwise it shows a message and creates no window. After loading, the document is marked
    ''' changed, named "Untitled" and given an empty app domain, so it behaves like an unsaved new
    ''' design rather than being tied to sFileName.
    ''' </summary>
    Public Sub OpenDocument(ByVal sFileName As String)
        Dim stream As FileStream

        Try
            If MyConnection Is Nothing Then
                MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information, "ValtaTec Integration Studio")
            Else
                ' The designer is replaced before loading, so a failed load below leaves a window
                ' that KillDesigner then removes.
                SetCurrentDesigner(New XFormDoc(UltraToolbarsManager1))

                Try
                    'Open the file contents
                    Dim serialzier As New XmlSerializer(GetType(Xdocument))

                    ' FileMode.Open throws if the file is missing; the catch reports it and tears
                    ' the designer down.
                    stream = New FileStream(sFileName, FileMode.Open)
                    fDesigner.XDoc = serialzier.Deserialize(stream)
                    stream.Close()
                    ' The same two calls, in this order, follow deserialization in every load path
                    ' of this class.
                    fDesigner.XDoc.InitializeSerializedMembers()
                    'Version4
                    'Check the doc for missing basic transforms
                    fDesigner.XDoc.VerifyJobDesignIntegrity()
                Catch ex As Exception
                    MsgBox(ParseException(ex), MsgBoxStyle.Exclamation, "Error")
                    ' Exit Sub skips showing the window and all document setup; the Finally block
                    ' still runs and closes the stream.
                    KillDesigner()
                    ValidateDesigner()
                    Exit Sub
                Finally
                    If (Not IsNothing(stream)) Then stream.Close()
                End Try

                ' The window is shown before its WorkArea, PropForm and toolbar icons are handed
                ' to the document through SetExternalMembers.
                fDesigner.MdiParent = Me
                fDesigner.Show()
                fDesigner.WindowState = FormWindowState.Maximized


                fDesigner.XDoc.SetExternalMembers(fDesigner.WorkArea, fDesigner.PropForm, MyConnection, ServerWaitTime, fDesigner.tbLargeIcons, fDesigner.tbSmallIcons)
                fDesigner.XDoc.DocumentChanged = True
                fDesigner.xDoc.Filename = "Untitled"
                fDesigner.xDoc.DesignName = "Untitled"
                fDesigner.xDoc.AppDomain = ""
                fDesigner.xDoc.CurrentRoles = MyCurrentRoles
                fDesigner.xDoc.CurrentAppDomains = AppDomains
                fDesigner.XDoc.CurrentDBBuilderLocation = CurrentDBBuilderLocation
                fDesigner.XDoc.CurrentDBWatermarkLocation = CurrentDBWatermarkLocation

                ' Runs the form's activation handler directly for the new designer, as the other
                ' create and load paths also do.
                Me.fDesigner_Activated(Me.fDesigner)


                ' An Off METADATA scheme clears HasMetadataCapability, and any other state sets
                ' it. If ClientSchemes or the scheme is Nothing, the flag keeps the value it
                ' already had. The BATCHSQL block below applies the same rule to
                ' HasBatchSQLCapability.
                If Not (ClientSchemes Is Nothing) Then
                    Dim myScheme As VISScheme
                    myScheme = Nothing
                    myScheme = ClientSchemes.GetScheme("METADATA")
                    If Not (myScheme Is Nothing) Then
                        If myScheme.OnOff = VISScheme.OnOffModes.Off Then
                            Me.fDesigner.XDoc.HasMetadataCapability = False
                        Else
                            Me.fDesigner.XDoc.HasMetadataCapability = True
                        End If
                    End If
                End If

                If Not (ClientSchemes Is Nothing) Then
                    Dim myScheme As VISScheme
                    myScheme = Nothing
                    myScheme = ClientSchemes.GetScheme("BATCHSQL")
                    If Not (myScheme Is Nothing) Then
                        If myScheme.OnOff = VISScheme.OnOffModes.Off Then
                            Me.fDesigner.XDoc.HasBatchSQLCapability = False
                        Else
                            Me.fDesigner.XDoc.HasBatchSQLCapability = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ProcessException(ex, "OpenDocument")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the application base directory with a trailing backslash, plus its Temp subfolder.
    ''' For example, "C:\App" becomes "C:\App\" with TempPath "C:\App\Temp\", and a path that
    ''' already ends in "\" is kept as is. Errors from creating the folder are swallowed, so
    ''' TempPath may not exist afterwards.
    ''' </summary>
    Private Sub GetPaths(ByRef SysPath As String, ByRef TempPath As String)
        SysPath = AppDomain.CurrentDomain.BaseDirectory
        If SysPath.Chars(SysPath.Length - 1) <> "\" Then SysPath = SysPath & "\"
        TempPath = SysPath & "Temp\"
        If Not Directory.Exists(TempPath) Then
            Try
                Directory.CreateDirectory(TempPath)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the document from ms by writing all its bytes to lastjob.xml in the temp folder, then
    ''' reading that file through a StreamReader with the requested encoding. On any failure it
    ''' closes whichever reader or stream is open and rethrows, so the caller can try another
    ''' encoding.
    ''' </summary>
    Private Sub ReadDocumentWithEncoding(ByVal sFileName As String, ByVal ms As System.IO.MemoryStream, ByVal JobEncoding As String)
        Dim stream As FileStream
        Dim foundconfighint As Boolean = False
        Dim reader As StreamReader
        Dim FileOnDisk As String
        Dim SysPath As String
        Dim TempPath As String
        Try
            GetPaths(SysPath, TempPath)
            FileOnDisk = TempPath & "lastjob.xml"
            ' If lastjob.xml cannot be deleted, it switches to lastjobA.xml and tries to delete
            ' that file instead. FileMode.Create below truncates whichever file name is chosen.
            If System.IO.File.Exists(FileOnDisk) Then
                Try
                    System.IO.File.Delete(FileOnDisk)
                Catch eraser As Exception
                    FileOnDisk = TempPath & "lastjobA.xml"
                    If (System.IO.File.Exists(FileOnDisk)) Then
                        Try
                            System.IO.File.Delete(FileOnDisk)
                        Catch eraser2 As Exception
                        End Try
                    End If
                End Try
            End If
            stream = New FileStream(FileOnDisk, FileMode.Create)
            If Not stream Is Nothing Then
                ' MemoryStream.WriteTo copies the whole buffer regardless of Position and does not
                ' move Position, so ms stays usable by a later default-encoding read.
                ms.WriteTo(stream)
                stream.Flush()
                stream.Close()
                stream = Nothing
            End If
            Dim serialzier As New XmlSerializer(GetType(Xdocument))
            stream = New FileStream(FileOnDisk, FileMode.Open)
            ' A Nothing or blank encoding falls back to ISO-8859-1.
            If JobEncoding Is Nothing Then JobEncoding = "ISO-8859-1"
            If JobEncoding.Trim = "" Then JobEncoding = "ISO-8859-1"
            Dim txt_encoding As System.Text.Encoding
            ' A numeric string is treated as a code page, so "1252" becomes GetEncoding(1252);
            ' anything else is looked up by name, such as "UTF-8". An unknown page or name throws,
            ' and the catch rethrows it.
            If IsNumeric(JobEncoding) Then
                txt_encoding = System.Text.Encoding.GetEncoding(CType(JobEncoding, Integer))
            Else
                txt_encoding = System.Text.Encoding.GetEncoding(JobEncoding)
            End If
            ' Because deserialization reads from a TextReader, the bytes are decoded with
            ' txt_encoding rather than with an encoding named in the XML declaration.
            reader = New StreamReader(stream, txt_encoding)
            fDesigner.XDoc = serialzier.Deserialize(reader)
            fDesigner.XDoc.InitializeSerializedMembers()
            'Version4
            'Check the doc for missing basic transforms
            fDesigner.XDoc.VerifyJobDesignIntegrity()

            ' On success the reader and stream are closed here; the catch closes them on failure.
            If Not reader Is Nothing Then
                reader.Close()
                reader = Nothing
            End If
            If Not stream Is Nothing Then
                stream.Close()
                stream = Nothing
            End If
        Catch ex As Exception
            If Not reader Is Nothing Then reader.Close()
            If Not stream Is Nothing Then stream.Close()
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Deserializes straight from ms, leaving the XML reader to detect the encoding from the bytes
    ''' and declaration. It reads from the stream's current position and rethrows any error to the
    ''' caller.
    ''' </summary>
    Private Sub ReadDocumentDefaultEncoding(ByVal sFileName As String, ByVal ms As System.IO.MemoryStream)
        Try
            Dim serializer As New XmlSerializer(GetType(Xdocument))
            fDesigner.XDoc = serializer.Deserialize(ms)
            fDesigner.XDoc.InitializeSerializedMembers()
            'Version4
            'Check the doc for missing basic transforms
            fDesigner.XDoc.VerifyJobDesignIntegrity()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Loads a job from a memory stream into a new designer, choosing the decoding path from the
    ''' config file's JobEncoding. A configured encoding is tried first, with the default read as
    ''' fallback. With no configured encoding, the default read runs first. It switches to
    ''' ISO-8859-1 only when the error text reports an invalid character in the encoding.
    ''' </summary>
    Public Sub OpenDocumentFromMemoryStream(ByVal sFileName As String, ByVal ms As System.IO.MemoryStream)
        Dim ErrMsg As String
        Dim ajobtype As String
        Try
            Dim FoundError As Boolean = False

            SetCurrentDesigner(New XFormDoc(UltraToolbarsManager1))

            'Version4.1.0 change here
            Dim x As New BradaVex.CR.CRConfigFile
            ' Starts empty, so a missing config object, settings or value all lead to the
            ' default-encoding path.
            Dim JobEncoding As String = ""
            If (Not x Is Nothing) Then
                If (Not (x.ConfigSettings Is Nothing)) Then
                    If (Not (x.ConfigSettings.JobEncoding Is Nothing)) Then
                        JobEncoding = x.ConfigSettings.JobEncoding.Trim
                    End If
                End If
                x.Cleanup()
            End If
            x = Nothing

            ' The comparison ignores case, so "default" and "Default" also select the default
            ' path.
            If JobEncoding.ToUpper() = "DEFAULT" Then JobEncoding = ""

            ' With a configured encoding, a failure retries with the default read. FoundError is
            ' set only if both reads fail, and only the second error is shown.
            If JobEncoding <> "" Then
                Try
                    Me.ReadDocumentWithEncoding(sFileName, ms, JobEncoding)
                Catch ex As Exception
                    Try
                        'default encoding on error
                        Me.ReadDocumentDefaultEncoding(sFileName, ms)
                    Catch ex5 As Exception
                        ErrMsg = ParseException(ex5)
                        MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Error")
                        FoundError = True
                    End Try
                Finally

                End Try
            Else
                'default encoding
                Try
                    Me.ReadDocumentDefaultEncoding(sFileName, ms)
                Catch ex3 As Exception
                    ErrMsg = ParseException(ex3)
                    ' Only this error text triggers a retry. SetJobEncoding first stores
                    ' ISO-8859-1 in the config so later loads take the encoding path directly,
                    ' then this load is retried through the temp file. Any other error is shown
                    ' and the load fails.
                    If InStr(ErrMsg.ToLower, "there is an invalid character in the given encoding") > 0 Then
                        Me.SetJobEncoding("ISO-8859-1")
                        JobEncoding = "ISO-8859-1"
                        Try
                            Me.ReadDocumentWithEncoding(sFileName, ms, JobEncoding)
                        Catch ex4 As Exception
                            MsgBox(ParseException(ex4), MsgBoxStyle.Exclamation, "Error")
                            FoundError = True
                        End Try
                    Else
                        MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "Error")
                        FoundError = True
                    End If
                End Try
            End If
            ' When FoundError is False the load succeeded and the window is shown; otherwise the
            ' designer created by SetCurrentDesigner is removed.
            If Not FoundError Then
                'Create the new design window
                fDesigner.MdiParent = Me
                fDesigner.Show()
                fDesigner.WindowState = FormWindowState.Maximized

                ' Any job type other than BatchProcess, including unlisted values, gets the ETL
                ' caption suffix.
                Select Case fDesigner.XDoc.JobType
                    Case XDoc.AldaZo.XDocument.JobTypes.ETLJob
                        ajobtype = " [ETL Job Design]"
                    Case XDoc.AldaZo.XDocument.JobTypes.BatchProcess
                        ajobtype = " [Job Sequence]"
                    Case Else
                        ajobtype = " [ETL Job Design]"
                End Select

                Me.fDesigner_Activated(fDesigner)

                'wire up the designer surface and other controls associated with the Designers XDoc
                fDesigner.XDoc.SetExternalMembers(fDesigner.WorkArea, fDesigner.PropForm, MyConnection, ServerWaitTime, fDesigner.tbLargeIcons, fDesigner.tbSmallIcons)
                ' The caption becomes "AppDomain - DesignName [suffix]", using values read from
                ' the stream.
                fDesigner.Text = fDesigner.xDoc.AppDomain & " - " & fDesigner.xDoc.DesignName & ajobtype
                ' A freshly loaded document matches its source, so it starts unchanged and keeps
                ' sFileName, unlike OpenDocument, which marks it changed and untitled.
                fDesigner.XDoc.DocumentChanged = False
                fDesigner.xDoc.Filename = sFileName
                fDesigner.xDoc.CurrentRoles = MyCurrentRoles
                fDesigner.xDoc.CurrentAppDomains = AppDomains
                fDesigner.XDoc.CurrentDBBuilderLocation = CurrentDBBuilderLocation
                fDesigner.XDoc.CurrentDBWatermarkLocation = CurrentDBWatermarkLocation


                ' Applies the same METADATA and BATCHSQL capability rule as OpenDocument.
                If Not (ClientSchemes Is Nothing) Then
                    Dim myScheme As VISScheme
                    myScheme = Nothing
                    myScheme = ClientSchemes.GetScheme("METADATA")
                    If Not (myScheme Is Nothing) Then
                        If myScheme.OnOff = VISScheme.OnOffModes.Off Then
                            Me.fDesigner.XDoc.HasMetadataCapability = False
                        Else
                            Me.fDesigner.XDoc.HasMetadataCapability = True
                        End If
                    End If
                End If

                If Not (ClientSchemes Is Nothing) Then
                    Dim myScheme As VISScheme
                    myScheme = Nothing
                    myScheme = ClientSchemes.GetScheme("BATCHSQL")
                    If Not (myScheme Is Nothing) Then
                        If myScheme.OnOff = VISScheme.OnOffModes.Off Then
                            Me.fDesigner.XDoc.HasBatchSQLCapability = False
                        Else
                            Me.fDesigner.XDoc.HasBatchSQLCapability = True
                        End If
                    End If
                End If
            Else
                KillDesigner()
                ValidateDesigner()
            End If
        Catch ex As Exception
            ProcessException(ex, "OpenDocumentFromMemoryStream")
        End Try
    End Sub

    ''' <summary>
    ''' Stores jenc as the config JobEncoding and persists it with WriteConfigFile. If
    ''' ConfigSettings is Nothing, nothing is written, but Cleanup still runs.
    ''' </summary>
    Private Sub SetJobEncoding(ByVal jenc As String)
        Dim y As BradaVex.CR.CRConfigFile
        y = New BradaVex.CR.CRConfigFile
        If (Not y Is Nothing) Then
            If (Not (y.ConfigSettings Is Nothing)) Then
                y.ConfigSettings.JobEncoding = jenc
                y.WriteConfigFile()
            End If
            y.Cleanup()
        End If
        y = Nothing
    End Sub

    ''' <summary>
    ''' Stamps the current document with the given app domain, design name and file name, updates
    ''' the window caption, then serializes the document into a new MemoryStream. It returns Nothing
    ''' if ValidateDesigner fails or an error occurs before the stream is created. After a
    ''' successful call, Position sits at the end of the written data.
    ''' </summary>
    Private Function SaveDocumentToMemoryStream(ByVal sFileName As String, ByVal sAppDomain As String, ByVal sDesignName As String) As System.IO.MemoryStream
        Dim ms As System.IO.MemoryStream
        Try
            'If there is a current connection
            If ValidateDesigner() Then
                'Get the current document
                Dim currentDoc As Xdocument = fDesigner.xDoc
                ' These values are set on the same object that is synchronized and serialized
                ' below, and they feed the caption built a few lines later.
                fDesigner.xDoc.AppDomain = sAppDomain
                fDesigner.xDoc.DesignName = sDesignName
                fDesigner.xDoc.Filename = sFileName
                Dim ajobtype As String
                Select Case fDesigner.XDoc.JobType
                    Case XDoc.AldaZo.XDocument.JobTypes.ETLJob
                        ajobtype = " [ETL Job Design]"
                    Case XDoc.AldaZo.XDocument.JobTypes.BatchProcess
                        ajobtype = " [Job Sequence]"
                    Case Else
                        ajobtype = " [ETL Job Design]"
                End Select
                fDesigner.Text = currentDoc.AppDomain & " - " & currentDoc.DesignName & ajobtype
                currentDoc.SyncronizeSerializedMembers()

                Try
                    'Create an XmlSerialzier as well as the output stream
                    Dim serialzier As New XmlSerializer(GetType(Xdocument))
                    ms = New System.IO.MemoryStream
                    'Serialize the document to the stream
                    serialzier.Serialize(ms, currentDoc)
                Catch ex As Exception
                    ' Serialization errors are shown here and do not reach ProcessException.
                    MsgBox(ParseException(ex), MsgBoxStyle.Exclamation, "Error")
                End Try
            End If
        Catch ex As Exception
            ProcessException(ex, "SaveDocumentToMemoryStream")
        End Try
        Return ms
    End Function

    ''' <summary>
    ''' Creates a blank design of the requested job type in a new designer, but only when
    ''' MyConnection is set. The design starts with an empty file name and app domain, the name
    ''' "Untitled", and no pending changes.
    ''' </summary>
    Private Sub NewDesign(ByVal eJobType As XDoc.AldaZo.XDocument.JobTypes)
        Dim ajobtype As String
        Try
            If MyConnection Is Nothing Then
                MsgBox(NO_CONNECTION_MESSAGE, MsgBoxStyle.Information, "ValtaTec Integration Studio")
            Else
                'Create the new design window
                SetCurrentDesigner(New XFormDoc(UltraToolbarsManager1))
                fDesigner.MdiParent = Me
                fDesigner.Show()
                fDesigner.WindowState = FormWindowState.Maximized

                'wire up the designer surface and other controls associated with the Designers XDoc
                fDesigner.xDoc.SetExternalMembers(fDesigner.WorkArea, fDesigner.PropForm, MyConnection, ServerWaitTime, fDesigner.tbLargeIcons, fDesigner.tbSmallIcons)
                fDesigner.xDoc.Filename = ""
                fDesigner.xDoc.AppDomain = ""
                fDesigner.xDoc.DesignName = "Untitled"
                fDesigner.XDoc.DocumentChanged = False
                fDesigner.xDoc.CurrentRoles = MyCurrentRoles
                fDesigner.xDoc.CurrentAppDomains = AppDomains
                fDesigner.XDoc.CurrentDBBuilderLocation = CurrentDBBuilderLocation
                fDesigner.XDoc.CurrentDBWatermarkLocation = CurrentDBWatermarkLocation
                ' JobType is set before the activation handler and the caption choice, so both see
                ' the requested type.
                fDesigner.xDoc.JobType = eJobType
                Me.fDesigner_Activated(Me.fDesigner)
                Select Case fDesigner.XDoc.JobType
                    Case XDoc.AldaZo.XDocument.JobTypes.ETLJob
                        ajobtype = " [ETL Job Design]"
                    Case XDoc.AldaZo.XDocument.JobTypes.BatchProcess
                        ajobtype = " [Job Sequence]"
                    Case Else
                        ajobtype = " [ETL Job Design]"
                End Select
                Me.fDesigner.Text = "Untitled" & ajobtype


                ' Sets up the grid menu from the new document's own GridSize, the same call
                ' ChangeGridSize makes after a change.
                SetupGridMenu(Me.fDesigner.XDoc.GridSize)

                ' Applies the same METADATA and BATCHSQL capability rule as the load paths.
                If Not (ClientSchemes Is Nothing) Then
                    Dim myScheme As VISScheme
                    myScheme = Nothing
                    myScheme = ClientSchemes.GetScheme("METADATA")
                    If Not (myScheme Is Nothing) Then
                        If myScheme.OnOff = VISScheme.OnOffModes.Off Then
                            Me.fDesigner.XDoc.HasMetadataCapability = False
                        Else
                            Me.fDesigner.XDoc.HasMetadataCapability = True
                        End If
                    End If
                End If

                If Not (ClientSchemes Is Nothing) Then
                    Dim myScheme As VISScheme
                    myScheme = Nothing
                    myScheme = ClientSchemes.GetScheme("BATCHSQL")
                    If Not (myScheme Is Nothing) Then
                        If myScheme.OnOff = VISScheme.OnOffModes.Off Then
                            Me.fDesigner.XDoc.HasBatchSQLCapability = False
                        Else
                            Me.fDesigner.XDoc.HasBatchSQLCapability = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ProcessException(ex, "NewJobDesign")
        End Try
    End Sub

#End Region

End Class
