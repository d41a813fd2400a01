' Drives EDI-to-text conversion from the parser form and moves the EDI schema file between this
' client and a server. The conversion and preview handlers both copy the form's EDI and text
' settings onto a MessageTransformer built from _currentSchemaPath. The conversion then writes the
' text file, while the preview binds the transformer's output table to a grid. In job mode a
' one-shot timer calls LoadCurrentSchema, which downloads the schema to _currentSchemaPath,
' deserializes it into _message and fills the tree; SaveCurrentSchema and
' SaveCurrentSchemaToRepository serialize _message back to that same path and upload the file.
' Every server exchange goes through a CRSendAndWaitForm whose reply is checked against an
' expected return command. The tree's move-up menu item reorders a segment in the model first and
' mirrors the swap in the tree only when the model reports success.
#If TARGET_DB <> "INFORMIX" Then
Imports Microsoft.Win32
#End If

Imports System
Imports System.Data
Imports System.Data.OleDb
#If TARGET_DB = "INFORMIX" Then
Imports IfxTypes
Imports IfxSqliConnection
#Else
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports System.Resources
Imports System.Web.Mail
Imports System.Runtime.InteropServices
#End If
Imports PelreTo
Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports XDoc.AldaZo.DocumentTableCube
Imports XDoc.AldaZo.DocumentTableCube.XDocumentCube
Imports RSI.QueryDesignObjects
Imports CRText.CRTextFiles

Imports CRFusion
Imports CRHash
Imports CRFs.CRFolders
Imports System.Threading.Thread
Imports XDoc.AldaZo.CRDOCRelationships
Imports StickyNotes.StickyNotes
Imports XDoc.FieldBuilder

#If TARGET_DB = "INFORMIX" Then
#Else
Imports System.Data.SqlTypes
#End If
Imports System.Web
Imports System.Web.HttpUtility
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.BZip2
Imports ICSharpCode.SharpZipLib.Core

Imports XDoc.AldaZo.MetaData
Imports XDoc.AldaZo.ComputedFields
Imports XDoc.AldaZo.EDIFactory
Imports AldaZo

Namespace AldaZo
Partial Public Class EDIParser
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Validates the schema, then the input file, the output file and any "Other" ASCII settings,
    ''' in that order, stopping at the first failure with a message. Only when all pass does it
    ''' build the transformer, map each combo box onto it, run the conversion and report either
    ''' LastError or completion.
    ''' </summary>
    Private Sub btnExecuteConversion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExecuteConversion.Click
        Dim bErr As Boolean = False
        ' Both checks run: a blank path fails the first, and the second also fails for a path that
        ' names no file. With bErr set, the Else branch holding the whole conversion is skipped in
        ' either run mode; the two modes differ only in the message shown.
        If _currentSchemaPath.Trim = "" Then bErr = True
        If File.Exists(_currentSchemaPath) = False Then bErr = True
        If bErr Then
            If RunEngineAs = RunAsTypes.AsJob Then
                MsgBox("There is no EDI Schema associated with this job. Please select one using the EDISchema property.  Unable to run conversion.", MsgBoxStyle.Information, "Warning")
            End If
            If RunEngineAs = RunAsTypes.AsLocal Then
                MsgBox("You must open an EDI schema to run this function.  Unable to run conversion.", MsgBoxStyle.Information, "Warning")
                Exit Sub
            End If
        Else

            If txtEDIFilePath.Text.Trim = "" Then
                MsgBox("Please select an EDI file to convert", MsgBoxStyle.Information, "Warning")
                Exit Sub
            Else
                If File.Exists(txtEDIFilePath.Text.Trim) = False Then
                    MsgBox("Specified local EDI File does not exist", MsgBoxStyle.Information, "Warning")
                    Exit Sub
                End If
            End If
            If txtTextFile.Text.Trim = "" Then
                MsgBox("Please select a Local Text file to write to", MsgBoxStyle.Information, "Warning")
                Exit Sub
            End If
            ' Only the "Other" choice needs a typed value; the named delimiters map to fixed enum
            ' members below.
            If cboTextDelimiter.Text = "Other" Then
                ' OrElse keeps CInt from running on blank or non-numeric text. The value is an
                ' ASCII code, for example 9 for a tab or 124 for "|". Zero is refused.
                If Not IsNumeric(txtTextDelimiterOther.Text) OrElse CInt(txtTextDelimiterOther.Text) = 0 Then
                    MsgBox("Output Text Delimiter is Other but no Ascii value has been specified or it is 0 (zero), please specify the ascii value of the character to use for the text output delimiter", MsgBoxStyle.Information, "Warning")
                    Exit Sub
                End If
            End If
            ' Unlike the text delimiter check, these two accept 0, since only IsNumeric is tested;
            ' CInt converts the text later when the transformer is configured. AndAlso keeps
            ' IsNumeric from being consulted for the named choices.
            If cboEOLMarker.Text = "Other" AndAlso Not IsNumeric(txtEOLMarkerOther.Text) Then
                MsgBox("EDI Line End is Other but no valid Ascii value has been specified, please specify the ascii value of the character that ends each EDI line", MsgBoxStyle.Information, "Warning")
                Exit Sub
            End If
            If cboDelimiters.Text = "Other" AndAlso Not IsNumeric(txtDelimiterOther.Text) Then
                MsgBox("EDI Delimiter is Other but no valid Ascii value has been specified, please specify the ascii value of the character to use for the EDI delimiter", MsgBoxStyle.Information, "Warning")
                Exit Sub
            End If
            ' The prompt comes before the transformer is constructed, so a save chosen with Yes
            ' runs ahead of the MessageTransformer constructor reading _currentSchemaPath.
            Dim oResp As MsgBoxResult = MsgBox("Save schema?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, "Save")
            If oResp = MsgBoxResult.Yes Then
                Me.SaveLocalSchema()
            End If

            ' Each Select Case below maps one combo box's visible text to an enum member; text
            ' matching no case leaves that transformer property untouched here. The same mapping
            ' is repeated in btnShowOutputFile_Click, so an option added here needs adding there
            ' for the preview grid to match.
            Dim mt As New EvmeLio.PelroDor.EvmeLio.MessageTransformer(_currentSchemaPath)
            mt.EDIFile = txtEDIFilePath.Text

            Select Case cboEOLMarker.Text
                Case "DOS"
                    mt.EDIEOLMarker = EvmeLio.PelroDor.EvmeLio.EDITextParser.EOLMarkers.Dos
                Case "UNIX"
                    mt.EDIEOLMarker = EvmeLio.PelroDor.EvmeLio.EDITextParser.EOLMarkers.Unix
                Case "Other"
                    mt.EDIEOLMarker = EvmeLio.PelroDor.EvmeLio.EDITextParser.EOLMarkers.Other
                    ' The typed value is an ASCII code, for example 13 for a carriage return; it
                    ' is read only in the Other case.
                    mt.EDIEOLMarkerOther = CInt(txtEOLMarkerOther.Text)
            End Select

            Select Case cboDelimiters.Text
                Case "Tab"
                    mt.EDIDelimiter = EvmeLio.PelroDor.EvmeLio.EDITextParser.DelimiterTypes.Tab
                Case "Space"
                    mt.EDIDelimiter = EvmeLio.PelroDor.EvmeLio.EDITextParser.DelimiterTypes.Space
                Case "Comma"
                    mt.EDIDelimiter = EvmeLio.PelroDor.EvmeLio.EDITextParser.DelimiterTypes.Comma
                Case "Star"
                    mt.EDIDelimiter = EvmeLio.PelroDor.EvmeLio.EDITextParser.DelimiterTypes.Star
                Case "Other"
                    mt.EDIDelimiter = EvmeLio.PelroDor.EvmeLio.EDITextParser.DelimiterTypes.Other
                    mt.EDIDelimiterOther = CInt(txtDelimiterOther.Text)
            End Select

            mt.TextFile = txtTextFile.Text
            ' Only DOS and UNIX are offered for the output line end; there is no Other code for
            ' it.
            Select Case cboTextEOLMarker.Text
                Case "DOS"
                    mt.TextEOLMarker = CRText.CRTextFiles.CRTextClass.EOFMarkers.DOS
                Case "UNIX"
                    mt.TextEOLMarker = CRText.CRTextFiles.CRTextClass.EOFMarkers.UNIX
            End Select

            Select Case cboTextDelimiter.Text
                Case "Tab"
                    mt.TextDelimiter = CRText.CRTextFiles.CRTextClass.DelimiterTypes.Tab
                Case "Space"
                    mt.TextDelimiter = CRText.CRTextFiles.CRTextClass.DelimiterTypes.Space
                Case "Comma"
                    mt.TextDelimiter = CRText.CRTextFiles.CRTextClass.DelimiterTypes.Comma
                Case "Other"
                    mt.TextDelimiter = CRText.CRTextFiles.CRTextClass.DelimiterTypes.Other
                    mt.TextDelimiterOther = CInt(txtTextDelimiterOther.Text)
            End Select
            ' The handler is attached only for the length of RunConversion so lblWriteLine tracks
            ' progress. It is removed after CleanUpAll, so the form keeps no event link to this
            ' transformer afterward.
            AddHandler mt.OnWriteLine, AddressOf OnWrite
            mt.RunConversion()
            mt.CleanUpAll()
            RemoveHandler mt.OnWriteLine, AddressOf OnWrite
            ' IsError is read after CleanUpAll, so the error state must survive cleanup for the
            ' failure message to appear.
            If mt.IsError Then
                MsgBox(mt.LastError, MsgBoxStyle.Exclamation, "Error")
            Else
                MsgBox("Conversion complete!", MsgBoxStyle.Information, "EDI Parser Engine")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Raised by the transformer with a running line count. The conversion runs on the UI thread,
    ''' so DoEvents is what lets the label repaint between lines; for example, after 250 lines the
    ''' label shows 250.
    ''' </summary>
    Sub OnWrite(ByVal LineCount As Long)
        lblWriteLine.Text = CType(LineCount, String)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Shows the converted text file in txtOutputFile. Then, if a schema is available, it rebuilds
    ''' a transformer with the form's settings and binds its output table to grdTextOutput as a
    ''' second view.
    ''' </summary>
    Private Sub btnShowOutputFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowOutputFile.Click
        ' Clearing and pumping messages first means the box is visibly empty while a large file is
        ' read, and it stays empty if the read fails.
        txtOutputFile.Text = ""
        Application.DoEvents()
        If txtTextFile.Text.Trim = "" Then
            MsgBox("Please select a Local Text file to view on the Local EDI Parsing Test tab", MsgBoxStyle.Information, "Warning")
            Exit Sub
        End If
        If File.Exists(txtTextFile.Text) = False Then
            MsgBox("File does not exist", MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If
        Dim fs As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            ' FileShare.Read lets other readers keep the file open; ReadToEnd loads the whole file
            ' into memory at once.
            fs = New FileStream(txtTextFile.Text, FileMode.Open, FileAccess.Read, FileShare.Read)
            sr = New StreamReader(fs)
            txtOutputFile.Text = sr.ReadToEnd
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        Finally
            ' The reader is closed before the stream it wraps. Both are guarded because either
            ' constructor can throw and leave its variable Nothing.
            If sr IsNot Nothing Then
                sr.Close()
                sr = Nothing
            End If
            If fs IsNot Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

        ' Declared outside the Try so the Finally can reach it and clean up only a transformer
        ' that was actually constructed.
        Dim mt As EvmeLio.PelroDor.EvmeLio.MessageTransformer = Nothing
        ' Determine if schema is present
        Dim bErr As Boolean = False
        If _currentSchemaPath.Trim = "" Then bErr = True
        If File.Exists(_currentSchemaPath) = False Then bErr = True
        ' Failures here go to the grid caption rather than a message box, since the text view
        ' above has already been shown.
        If bErr Then
            If RunEngineAs = RunAsTypes.AsJob Then
                grdTextOutput.CaptionText = "Unable to locate EDI Schema"
            End If
            If RunEngineAs = RunAsTypes.AsLocal Then
                grdTextOutput.CaptionText = "EDI Schema file must be open for this function"
                Exit Sub
            End If
        Else
            ' A blank EDI path only sets the caption; the transformer is still built and queried
            ' below.
            If txtEDIFilePath.Text.Trim = "" Then
                grdTextOutput.CaptionText = "EDI file must be specified for this function"
            End If

            Dim oDt As DataTable
            ' Any exception from configuring or querying the transformer is caught and the grid
            ' keeps its previous data source. The text box content from the first half is
            ' unaffected.
            Try
                mt = New EvmeLio.PelroDor.EvmeLio.MessageTransformer(_currentSchemaPath)
                mt.EDIFile = txtEDIFilePath.Text

                Select Case cboEOLMarker.Text
                    Case "DOS"
                        mt.EDIEOLMarker = EvmeLio.PelroDor.EvmeLio.EDITextParser.EOLMarkers.Dos
                    Case "UNIX"
                        mt.EDIEOLMarker = EvmeLio.PelroDor.EvmeLio.EDITextParser.EOLMarkers.Unix
                    Case "Other"
                        mt.EDIEOLMarker = EvmeLio.PelroDor.EvmeLio.EDITextParser.EOLMarkers.Other
                        mt.EDIEOLMarkerOther = CInt(txtEOLMarkerOther.Text)
                End Select

                Select Case cboDelimiters.Text
                    Case "Tab"
                        mt.EDIDelimiter = EvmeLio.PelroDor.EvmeLio.EDITextParser.DelimiterTypes.Tab
                    Case "Space"
                        mt.EDIDelimiter = EvmeLio.PelroDor.EvmeLio.EDITextParser.DelimiterTypes.Space
                    Case "Comma"
                        mt.EDIDelimiter = EvmeLio.PelroDor.EvmeLio.EDITextParser.DelimiterTypes.Comma
                    Case "Star"
                        mt.EDIDelimiter = EvmeLio.PelroDor.EvmeLio.EDITextParser.DelimiterTypes.Star
                    Case "Other"
                        mt.EDIDelimiter = EvmeLio.PelroDor.EvmeLio.EDITextParser.DelimiterTypes.Other
                        mt.EDIDelimiterOther = CInt(txtDelimiterOther.Text)
                End Select

                mt.TextFile = txtTextFile.Text
                Select Case cboTextEOLMarker.Text
                    Case "DOS"
                        mt.TextEOLMarker = CRText.CRTextFiles.CRTextClass.EOFMarkers.DOS
                    Case "UNIX"
                        mt.TextEOLMarker = CRText.CRTextFiles.CRTextClass.EOFMarkers.UNIX
                End Select

                Select Case cboTextDelimiter.Text
                    Case "Tab"
                        mt.TextDelimiter = CRText.CRTextFiles.CRTextClass.DelimiterTypes.Tab
                    Case "Space"
                        mt.TextDelimiter = CRText.CRTextFiles.CRTextClass.DelimiterTypes.Space
                    Case "Comma"
                        mt.TextDelimiter = CRText.CRTextFiles.CRTextClass.DelimiterTypes.Comma
                    Case "Other"
                        mt.TextDelimiter = CRText.CRTextFiles.CRTextClass.DelimiterTypes.Other
                        mt.TextDelimiterOther = CInt(txtTextDelimiterOther.Text)
                End Select

                ' GetOutputDataTable is called instead of RunConversion, so this path feeds the
                ' grid without raising OnWrite progress through this form.
                oDt = mt.GetOutputDataTable
                grdTextOutput.DataSource = oDt
            Catch ex As Exception

            Finally
                If mt IsNot Nothing Then mt.CleanUpAll()
            End Try
        End If

    End Sub

#Region " Job Level Stuff "

    ''' <summary>
    ''' The timer turns itself off first so the load runs once per enabling. Otherwise the modal
    ''' wait inside LoadCurrentSchema pumps messages and would let the still-enabled timer tick
    ''' again.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Timer1.Enabled = False
        xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "In Timer Tick")
        If RunEngineAs = RunAsTypes.AsJob Then
            xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "Loading the current schema")
            Me.LoadCurrentSchema()
            xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "Back from loading the current schema in timer tick")
        End If
        xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "Leaving the timer tick function")
    End Sub

    ''' <summary>
    ''' Job-mode only. Asks the server for the job's schema file and writes the returned bytes to
    ''' _currentSchemaPath. Only if that file then exists does it deserialize the file into _message
    ''' and reload the tree.
    ''' </summary>
    Private Sub LoadCurrentSchema()

        If RunEngineAs = RunAsTypes.AsLocal Then Exit Sub
        ' Starts True so any path that does not end in a written file, including a timeout or an
        ' unexpected reply type, counts as failure.
        Dim bErr As Boolean = True

        Dim oMessage As PririRia.CRSimpleMessage
        Dim oDFO As PririRia.DownloadFileObject

        xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "Preparing the call the BIS Server to get the EDI schema")

        ' Built with the connection and wait time shared by every server call in this file. It is
        ' reset, unhooked and disposed once the reply has been handled.
        Dim oFrm As New CRSendAndWaitForm(m_Conn, m_ServerWaitTime)

        'Send the request with the name of the mapping that we want the information for
        Dim oCP As New PririRia.CRProcessCommand("ADMIN_SENDEDISCHEMA", CRProcessCommand.CRCommandState.PROCEED)
        ' The job path travels as the message text, and the three UDF slots carry the app domain,
        ' schema name and job name; SaveCurrentSchema fills the same slots the same way.
        Dim oJCP As New PririRia.CRSimpleMessage(_jobPath)

        oJCP.UDF1 = _appDomain
        oJCP.UDF2 = _ediSchema
        oJCP.UDF3 = _jobName

        oCP.ObjectToProcess = oJCP
        oFrm.SendObject = oCP
        oFrm.SendOnShowDialog = True
        oFrm.ExpectedReturnCommand = "PROCESSSENDEDISCHEMA"
        xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "Sending request now...")
        oFrm.ShowDialog()
        xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "Back from the request...")
        ' The reply is checked twice, once for a file payload and once for a message payload, so
        ' each recognised type is handled by its own block.
        If Not oFrm.TimedOutFlag Then
            If oFrm.ReturnObject IsNot Nothing AndAlso TypeOf oFrm.ReturnObject Is PririRia.CRProcessCommand Then
                If CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess IsNot Nothing AndAlso TypeOf CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess Is PririRia.DownloadFileObject Then
                    xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "Getting file contents from memory buffer")
                    oDFO = CType(CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess, PririRia.DownloadFileObject)
                    ' An empty payload leaves bErr True without any message box.
                    If oDFO IsNot Nothing AndAlso oDFO.MemStream IsNot Nothing Then
                        xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "Dumping EDI file to: " & _currentSchemaPath)
                        oDFO.DumpMemoryStreamToFile(_currentSchemaPath, oDFO.MemStream)
                        ' Success is judged by the file appearing on disk, not by a return value;
                        ' oDFO.LastError, when non-blank, supplies the text shown.
                        If File.Exists(_currentSchemaPath) = False Then
                            If oDFO.LastError.Trim.Length > 0 Then
                                bErr = True
                                MsgBox(oDFO.LastError, MsgBoxStyle.OkOnly, "Client Error")
                            Else
                                bErr = True
                                MsgBox("Unable to load local EDI Schema - [" & _currentSchemaPath & "] in LoadCurrentSchema", MsgBoxStyle.OkOnly, "Client Error")
                            End If
                        Else
                            bErr = False
                            xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "EDI file exists at location")
                        End If
                    End If
                    oDFO = Nothing
                End If

                'Check if the server returned an error
                If CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess IsNot Nothing AndAlso TypeOf CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess Is PririRia.CRSimpleMessage Then
                    ' Any non-Nothing Message text in a CRSimpleMessage reply is treated as an
                    ' error, even an empty string.
                    oMessage = CType(CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess, PririRia.CRSimpleMessage)
                    If oMessage IsNot Nothing AndAlso oMessage.Message IsNot Nothing Then
                        xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "Server returned error: " & oMessage.Message)
                        bErr = True
                        MsgBox(oMessage.Message, MsgBoxStyle.OkOnly, "Server Error")
                    End If
                End If

            End If
        End If

        ' This cleanup runs on every path, whether or not a reply arrived, before the downloaded
        ' schema is used.
        oFrm.Reset(m_Conn, m_ServerWaitTime)
        oFrm.UnHookEvents()
        oFrm.Dispose()
        oFrm = Nothing

        ' bErr is cleared only once the downloaded schema has been written. A timeout or a reply of
        ' another type leaves it True, and the file at _currentSchemaPath is then not deserialized.
        If bErr = False Then

            ' Set the correct titlebar text for this schema
            Me.Text = _AppName & " - " & _ediSchema
            Me.txtSchemaFile.Text = _ediSchema

            xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "Deserializing EDI schema object")
            ' The new instance is used only to call Deserialize, whose return value replaces it as
            ' _message; the tree is then rebuilt from that object.
            _message = New EvmeLio.PelroDor.EvmeLio.Message

            _message = _message.Deserialize(_currentSchemaPath)
            xDocGlobals.TraceLog("bisEDIWizardStartUp.log", "Loading EDI schema into Tree")


            Me.LoadMessageIntoTree()

        End If

    End Sub

    ''' <summary>
    ''' Job-mode save: writes _message to _currentSchemaPath, uploads that file with the job
    ''' identifiers, and returns True only when the server answers OK. In local mode Exit Function
    ''' returns the Boolean default, False.
    ''' </summary>
    Private Function SaveCurrentSchema() As Boolean

        If RunEngineAs = RunAsTypes.AsLocal Then Exit Function

        ' With no _message, the file already on disk is uploaded unchanged.
        If _message IsNot Nothing Then _message.Serialize(_currentSchemaPath)

        ' ok -- lets send it back to the server
        Dim bErr As Boolean = False
        Dim oMessage As PririRia.CRSimpleMessage

        Dim oFrm As New CRSendAndWaitForm(m_Conn, m_ServerWaitTime)

        'Send the request with the name of the mapping that we want the information for
        Dim oCP As New PririRia.CRProcessCommand("ADMIN_SAVELOCALEDISCHEMA", CRProcessCommand.CRCommandState.PROCEED)
        Dim oJCP As New PririRia.CRSimpleMessage(_jobPath)

        oJCP.UDF1 = _appDomain
        oJCP.UDF2 = _ediSchema
        oJCP.UDF3 = _jobName

        ' The file travels as an in-memory stream inside oJCP.Obj, named by the schema name rather
        ' than the local path.
        Dim oDFO As New PririRia.DownloadFileObject
        oDFO.FileName = _ediSchema

        If System.IO.File.Exists(_currentSchemaPath) Then
            oDFO.MemStream = oDFO.ReadFileIntoMemoryStream(_currentSchemaPath)

            If oDFO.MemStream IsNot Nothing Then
                oJCP.Obj = oDFO
            Else
                If oDFO.LastError.Trim.Length > 0 Then
                    bErr = True
                    MsgBox(oDFO.LastError, MsgBoxStyle.OkOnly, "Client Error")
                Else
                    bErr = True
                    MsgBox("a. Unable to load local EDI Schema - [" & _currentSchemaPath & "] in SaveCurrentSchema", MsgBoxStyle.OkOnly, "Client Error")
                End If
            End If
        Else
            bErr = True
            MsgBox("b. Unable to load local EDI Schema - [" & _currentSchemaPath & "] in SaveCurrentSchema", MsgBoxStyle.OkOnly, "Client Error")
        End If

        ' On a read failure the form is torn down without ever being shown, and nothing is sent.
        If bErr Then
            oDFO = Nothing
            oFrm.Reset(m_Conn, m_ServerWaitTime)
            oFrm.UnHookEvents()
            oFrm.Dispose()
            oFrm = Nothing

            oJCP = Nothing
            Return False
        End If

        oCP.ObjectToProcess = oJCP
        oFrm.SendObject = oCP
        oFrm.SendOnShowDialog = True
        oFrm.ExpectedReturnCommand = "PROCESSSAVELOCALEDISCHEMA"
        ' Reset to True before sending so a timeout or a reply of the wrong type reports failure.
        ' Only a CRSimpleMessage reply clears it, and then only if its text is OK.
        bErr = True
        oFrm.ShowDialog()
        If Not oFrm.TimedOutFlag Then
            If oFrm.ReturnObject IsNot Nothing AndAlso TypeOf oFrm.ReturnObject Is PririRia.CRProcessCommand Then
                If CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess IsNot Nothing AndAlso TypeOf CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess Is PririRia.CRSimpleMessage Then
                    bErr = False
                    oMessage = CType(CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess, PririRia.CRSimpleMessage)
                    ' The comparison is exact, so "ok" or "OK " counts as an error and its text is
                    ' shown.
                    If oMessage.Message <> "OK" Then
                        MsgBox(oMessage.Message, MsgBoxStyle.OkOnly, "Server Error")
                        bErr = True
                    Else
                        ' On OK, the server's attached object is passed to m_EDIInstance so its
                        ' file structure is synchronized with the reply.
                        m_EDIInstance.SyncronizeFileStructure(oMessage.Obj)
                    End If

                End If
            End If
        End If
        oFrm.Reset(m_Conn, m_ServerWaitTime)
        oFrm.UnHookEvents()
        oFrm.Dispose()
        oFrm = Nothing
        oDFO = Nothing
        oMessage = Nothing
        oJCP = Nothing
        If bErr = False Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Local-mode counterpart of SaveCurrentSchema that sends the schema with the repository
    ''' command instead of the job command. In job mode it returns False at once.
    ''' </summary>
    Private Function SaveCurrentSchemaToRepository() As Boolean
        Dim bErr As Boolean = False
        Dim oMessage As PririRia.CRSimpleMessage
        ' bErr is still False here, so job mode returns False.
        If RunEngineAs = RunAsTypes.AsJob Then Return bErr

        If _currentSchemaPath.Trim = "" Then
            MsgBox("You must have an EDI schema open to perform this function", MsgBoxStyle.Exclamation, "Error")
            Return False
        End If

        If _message IsNot Nothing Then
            _message.Serialize(_currentSchemaPath)
        End If

        ' ok -- lets send it back to the server

        Dim oFrm As New CRSendAndWaitForm(m_Conn, m_ServerWaitTime)

        'Send the request with the name of the mapping that we want the information for
        Dim oCP As New PririRia.CRProcessCommand("ADMIN_SAVEREPOSITORYEDISCHEMA", CRProcessCommand.CRCommandState.PROCEED)
        ' The field is overwritten, so any later code reading _ediSchema sees this value rather
        ' than what was set before.
        _ediSchema = ExtractFileName(_currentSchemaPath) ' make sure we are using only the file name
        ' Unlike the job save, the message text is the schema name and no UDF slots are filled.
        Dim oJCP As PririRia.CRSimpleMessage = New PririRia.CRSimpleMessage(_ediSchema)

        Dim oDFO As New PririRia.DownloadFileObject

        oDFO.FileName = _ediSchema

        If System.IO.File.Exists(_currentSchemaPath) Then
            oDFO.MemStream = oDFO.ReadFileIntoMemoryStream(_currentSchemaPath)

            If oDFO.MemStream IsNot Nothing Then
                oJCP.Obj = oDFO
            Else
                If oDFO.LastError.Trim.Length > 0 Then
                    bErr = True
                    MsgBox(oDFO.LastError, MsgBoxStyle.Exclamation, "Client Error")
                Else
                    bErr = True
                    MsgBox("a. Unable to load local EDI Schema - [" & _currentSchemaPath & "] in SaveCurrentSchema", MsgBoxStyle.Exclamation, "Client Error")
                End If
            End If
        Else
            bErr = True
            MsgBox("b. Unable to load local EDI Schema - [" & _currentSchemaPath & "] in SaveCurrentSchema", MsgBoxStyle.Exclamation, "Client Error")
        End If

        If bErr Then
            oDFO = Nothing
            oFrm.Reset(m_Conn, m_ServerWaitTime)
            oFrm.UnHookEvents()
            oFrm.Dispose()
            oFrm = Nothing
            oJCP = Nothing
            Return False
        End If

        oCP.ObjectToProcess = oJCP
        oFrm.SendObject = oCP
        oFrm.SendOnShowDialog = True
        oFrm.ExpectedReturnCommand = "PROCESSSAVEREPOSITORYEDISCHEMA"
        ' As in SaveCurrentSchema, failure is assumed until an OK reply arrives; no structure
        ' synchronization follows here.
        bErr = True
        oFrm.ShowDialog()
        If Not oFrm.TimedOutFlag Then
            If oFrm.ReturnObject IsNot Nothing AndAlso TypeOf oFrm.ReturnObject Is PririRia.CRProcessCommand Then
                If CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess IsNot Nothing AndAlso TypeOf CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess Is PririRia.CRSimpleMessage Then
                    bErr = False
                    oMessage = CType(CType(oFrm.ReturnObject, CRProcessCommand).ObjectToProcess, PririRia.CRSimpleMessage)
                    If oMessage.Message <> "OK" Then
                        MsgBox(oMessage.Message, MsgBoxStyle.Exclamation, "Server Error")
                        bErr = True
                    End If

                End If
            End If
        End If
        oFrm.Reset(m_Conn, m_ServerWaitTime)
        oFrm.UnHookEvents()
        oFrm.Dispose()
        oFrm = Nothing
        oDFO = Nothing
        oMessage = Nothing
        oJCP = Nothing
        If bErr = False Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region

    ''' <summary>
    ''' Moves the right-clicked segment one place up among its siblings, in the model first and then
    ''' in the tree.
    ''' </summary>
    Private Sub cmnuMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuMoveUp.Click
        If clickedNode IsNot Nothing Then
            ' An exact type match is required here, so the Tag must be non-Nothing. The parent
            ' checks below use TypeOf, which also accepts derived types.
            If clickedNode.Tag.GetType Is GetType(EvmeLio.PelroDor.EvmeLio.Segment) Then
                Dim iIndex As Integer
                Dim pSeg As EvmeLio.PelroDor.EvmeLio.Segment = CType(clickedNode.Tag, EvmeLio.PelroDor.EvmeLio.Segment)
                Dim bMoveCompleted As Boolean
                ' A root-level node has no parent, so nothing moves and bMoveCompleted stays
                ' False.
                If Not clickedNode.Parent Is Nothing Then
                    If TypeOf clickedNode.Parent.Tag Is EvmeLio.PelroDor.EvmeLio.Segment Then
                        bMoveCompleted = CType(clickedNode.Parent.Tag, EvmeLio.PelroDor.EvmeLio.Segment).Segments.MoveUp(pSeg)
                    End If
                    If TypeOf clickedNode.Parent.Tag Is EvmeLio.PelroDor.EvmeLio.Message Then
                        bMoveCompleted = CType(clickedNode.Parent.Tag, EvmeLio.PelroDor.EvmeLio.Message).Segments.MoveUp(pSeg)
                    End If
                End If
                ' The tree is changed only when the collection reported a move, keeping node order
                ' equal to segment order.
                If bMoveCompleted = True Then
                    Try
                        sTree.BeginUpdate()
                        iIndex = clickedNode.Index
                        Dim oTmp As TreeNode = clickedNode.Parent
                        ' Index 0 has no sibling above it, so the tree is left alone there.
                        If iIndex > 0 Then
                            ' Swap nodes
                            Dim oMovedDown As TreeNode = oTmp.Nodes(iIndex)
                            Dim oMovedUp As TreeNode = oTmp.Nodes(iIndex - 1)
                            If Not oTmp Is Nothing Then
                                ' The higher index is removed first so iIndex - 1 still points at
                                ' the same node. For iIndex = 3, the nodes at 3 and 2 come out and
                                ' go back in at 2 and then 3, so the clicked node ends one place
                                ' higher.
                                oTmp.Nodes.RemoveAt(iIndex)
                                oTmp.Nodes.RemoveAt(iIndex - 1)
                                oTmp.Nodes.Insert(iIndex - 1, oMovedDown)
                                oTmp.Nodes.Insert(iIndex, oMovedUp)
                                ' Selecting the moved node keeps it highlighted at its new
                                ' position.
                                sTree.SelectedNode = oMovedDown
                            End If
                        End If
                    Catch ex As Exception

                    Finally
                        ' EndUpdate is in Finally so the tree repaints even when the swap throws.
                        sTree.EndUpdate()

                    End Try

                End If

                Application.DoEvents()
                ' The mappings list is reloaded after any click on a segment node, whether or not
                ' a move happened.
                LoadMappingsList()
            End If
        End If
    End Sub

End Class
End Namespace
