' A dialog for editing the VB Imports text kept on a server, in a syntax editor with IntelliSense.
' The text comes from the constructor argument or from an ADMIN_REQUESTIMPORTS round trip, and is
' held in m_Imports until OK sends it back with ADMIN_SAVEIMPORTS. InitializeIntellisenseForVB
' must run before ConfigureSyntaxEditorForVB: the first loads the references and builds the header
' and footer, and the second wraps the editable text in them. If the order is reversed, the header
' and footer hold only a line break. Status is true only after the server answers "OK" to the
' save.
Imports System.IO
Imports PelreTo.PririRia

Namespace AldaZo
Public Class AdditionalImports

    ''' <summary>
    ''' Result flag read through Status; set to False on load and on Cancel, and set to True only
    ''' after a successful save.
    ''' </summary>
    Private IsValid As Boolean
    Private m_Conn As PelreTo.PririRia.SmartConnection
    Private m_ServerWaitTime As Integer
    Private m_Imports As LanraTor.LanraTor.CRImports
    Private HelpPath As String
    Private helpForm As Form
    Private dotNetProjectResolver As ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver
    Private language As ActiproSoftware.SyntaxEditor.Addons.VB.VBSyntaxLanguage
    Private tHeaderCode As String
    Private tFooterCode As String
    ''' <summary>
    ''' Holds one "Imports X" line for each reference that ConfigureDotNetProjectResolver adds; it
    ''' is placed in front of the header so the parser sees those namespaces.
    ''' </summary>
    Private m_IntellisenseImportsString As String
    Private m_MetaDataPath As String
    ''' <summary>
    ''' Only the base file name of each entry is used; it is looked up in the Metadata folder.
    ''' </summary>
    Private m_ExtraIntellisenseFiles As ArrayList

    ''' <summary>
    ''' ImportsString becomes the initial editor text through m_Imports.VBImports. A Nothing list is
    ''' replaced by an empty one, so the loop over it in ConfigureDotNetProjectResolver needs no
    ''' null check.
    ''' </summary>
    Public Sub New(ByVal Conn As SmartConnection, ByVal WaitTime As Integer, ByVal ImportsString As String, ByVal ExtraIntellisenseFiles As ArrayList)
        Me.InitializeComponent()
        m_Conn = Conn
        m_ServerWaitTime = WaitTime
        m_Imports = New LanraTor.LanraTor.CRImports
        m_Imports.VBImports = ImportsString
        m_IntellisenseImportsString = ""
        dotNetProjectResolver = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver
        language = New ActiproSoftware.SyntaxEditor.Addons.VB.VBSyntaxLanguage
        If ExtraIntellisenseFiles Is Nothing Then
            m_ExtraIntellisenseFiles = New ArrayList
        Else
            m_ExtraIntellisenseFiles = ExtraIntellisenseFiles
        End If
    End Sub


    ''' <summary>
    ''' Opens with the imports the server holds (ADMIN_REQUESTIMPORTS), as the code store window
    ''' does; when the server doesn't answer, the text starts empty.
    ''' </summary>
    Public Sub New(ByVal Conn As SmartConnection, ByVal WaitTime As Integer)
        Me.New(Conn, WaitTime, "", Nothing)
        Dim wait As New CRSendAndWaitForm(Conn, WaitTime)
        Try
            wait.SendObject = New CRProcessCommand("ADMIN_REQUESTIMPORTS", CRProcessCommand.CRCommandState.Request)
            wait.SendOnShowDialog = True
            wait.ExpectedReturnCommand = "PROCESSIMPORTS"
            wait.ShowDialog()
            ' The reply is taken only if the wait did not time out and it carries a CRImports;
            ' otherwise the empty text from the chained constructor stays.
            If Not wait.TimedOutFlag AndAlso TypeOf wait.ReturnObject Is CRProcessCommand _
                AndAlso TypeOf CType(wait.ReturnObject, CRProcessCommand).ObjectToProcess Is LanraTor.LanraTor.CRImports Then
                m_Imports.VBImports = CType(CType(wait.ReturnObject, CRProcessCommand).ObjectToProcess, LanraTor.LanraTor.CRImports).VBImports
            End If
        Finally
            ' Being in Finally, the wait form is reset, unhooked and disposed even if ShowDialog
            ' throws.
            wait.Reset(Conn, WaitTime)
            wait.UnHookEvents()
            wait.Dispose()
        End Try
    End Sub

    Private Sub AdditionalImports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpPath = AppDomain.CurrentDomain.BaseDirectory
        ' Adds a trailing backslash so the file name joins as a path: "C:\App" gives
        ' "C:\App\VISHelp.chm".
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath = HelpPath & "\"
        End If
        Me.HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

        ' Starting False means that closing the window any way other than a successful OK reports
        ' no save.
        IsValid = False
        Me.editor.Select()

        m_MetaDataPath = AppDomain.CurrentDomain.BaseDirectory
        If (m_MetaDataPath.Chars(m_MetaDataPath.Length - 1) <> "\") Then m_MetaDataPath = m_MetaDataPath & "\"
        m_MetaDataPath = m_MetaDataPath & "MetaData\"

        Me.Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns the live editor text, not the copy last stored in m_Imports.
    ''' </summary>
    Public ReadOnly Property ImportsCode() As String
        Get
            ImportsCode = editor.Text
        End Get
    End Property
    Public Property Status() As Boolean
        Get
            Return IsValid
        End Get
        Set(ByVal Value As Boolean)
            IsValid = Value
        End Set
    End Property

    ''' <summary>
    ''' Throws if tHeaderCode.txt or tFooterCode.txt is missing, because ReadTextFile does.
    ''' </summary>
    Public Sub InitializeIntellisenseForVB()
        Dim sMetaDataClassName As String
        Dim sBaseDirectory As String
        sBaseDirectory = AppDomain.CurrentDomain.BaseDirectory
        If (sBaseDirectory.Chars(sBaseDirectory.Length - 1) <> "\") Then sBaseDirectory = sBaseDirectory & "\"
        ' Must come first, because it fills m_IntellisenseImportsString, which is used a few lines
        ' below.
        ConfigureDotNetProjectResolver()
        sMetaDataClassName = "Code"

        tHeaderCode = ReadTextFile(sBaseDirectory & "tHeaderCode.txt")
        tHeaderCode = tHeaderCode.Replace("<CRP>CLASSNAME</CRP>", sMetaDataClassName)

        ' The import lines go before the header, because VB Imports statements must precede any
        ' declarations.
        tHeaderCode = m_IntellisenseImportsString & tHeaderCode & vbCrLf

        tFooterCode = ReadTextFile(sBaseDirectory & "tFooterCode.txt")
    End Sub

    ''' <summary>
    ''' The user edits only the imports text; the header and footer around it give the parser a
    ''' complete code unit to resolve against.
    ''' </summary>
    Public Sub ConfigureSyntaxEditorForVB()
        Dim sBaseDirectory As String
        sBaseDirectory = AppDomain.CurrentDomain.BaseDirectory
        If (sBaseDirectory.Chars(sBaseDirectory.Length - 1) <> "\") Then sBaseDirectory = sBaseDirectory & "\"

        Me.language.ErrorDisplayEnabled = False
        Me.editor.Document.Language = language
        Me.editor.Document.Filename = sBaseDirectory & "tImportsCode.txt"

        Me.editor.Document.Text = m_Imports.VBImports
        ' The added line breaks keep the header's last line and the footer's first line from
        ' running into the user's text.
        Me.editor.Document.HeaderText = tHeaderCode & vbCrLf
        Me.editor.Document.FooterText = vbCrLf & tFooterCode
        Me.editor.Document.LanguageData = dotNetProjectResolver

        ' Reparse runs last, so the parse sees the final text, header, footer and resolver
        ' together.
        Me.editor.Document.Reparse()
    End Sub

    Private Sub ConfigureDotNetProjectResolver()
        Dim sTextLine As String
        Dim sBaseDirectory As String
        Dim sFileToLoad As String
        Dim sFileToLoadFullPath As String
        Dim sMetaDataFolder As String
        Dim fStream As FileStream
        Dim sReader As StreamReader

        sBaseDirectory = AppDomain.CurrentDomain.BaseDirectory
        If (sBaseDirectory.Chars(sBaseDirectory.Length - 1) <> "\") Then sBaseDirectory = sBaseDirectory & "\"

        Dim sCacheFolder As String
        sCacheFolder = sBaseDirectory & "Cache\"
        ' Creating the Cache and Metadata folders is best effort; if it fails, the method carries
        ' on.
        If Not IO.Directory.Exists(sCacheFolder) Then
            Try
                IO.Directory.CreateDirectory(sCacheFolder)
            Catch
            End Try
        End If

        sMetaDataFolder = sBaseDirectory & "Metadata\"
        If Not IO.Directory.Exists(sMetaDataFolder) Then
            Try
                IO.Directory.CreateDirectory(sMetaDataFolder)
            Catch
            End Try
        End If


        If dotNetProjectResolver Is Nothing Then
            dotNetProjectResolver = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver
        End If
        dotNetProjectResolver.CachePath = sCacheFolder
        dotNetProjectResolver.AddExternalReferenceForMSCorLib()

        'VBNET files
        If IO.File.Exists(sBaseDirectory & "tIntellisenseLoads.txt") Then
            Try
                fStream = New FileStream(sBaseDirectory & "tIntellisenseLoads.txt", FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                sReader = New StreamReader(fStream)

                ' Peek returns -1 at the end of the stream, which ends the loop.
                Do While sReader.Peek > 0
                    sTextLine = sReader.ReadLine()
                    If sTextLine IsNot Nothing Then
                        If sTextLine.Trim() <> "" Then
                            Try
                                ' The blank check trims the line, but the line itself is passed
                                ' untrimmed.
                                dotNetProjectResolver.AddExternalReferenceForSystemAssembly(sTextLine)
                                ' The Imports line is added only after the reference succeeds, so
                                ' the header never names an assembly that failed to load.
                                m_IntellisenseImportsString = m_IntellisenseImportsString & "Imports " & sTextLine & vbCrLf
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Loop

                'Load the extra intellisense files
                For Each sFileToLoad In m_ExtraIntellisenseFiles
                    ' The directory part is discarded: "D:\lib\X.dll" is looked for as
                    ' Metadata\X.dll, and a missing file is skipped without notice.
                    sFileToLoadFullPath = IO.Path.GetFileName(sFileToLoad)
                    sFileToLoadFullPath = sMetaDataFolder & sFileToLoadFullPath
                    If IO.File.Exists(sFileToLoadFullPath) Then
                        dotNetProjectResolver.AddExternalReference(sFileToLoadFullPath)
                    End If
                Next
            Catch ex As Exception
            Finally
                If sReader IsNot Nothing Then
                    sReader.Close()
                    sReader = Nothing
                End If
                If fStream IsNot Nothing Then
                    fStream.Close()
                    fStream = Nothing
                End If
            End Try
        Else
            ' Fallback set: seven fixed assemblies, each also given a matching Imports line below.
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System")
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.IO")
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Data")
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Text")
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Web")
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("System.Collections")
            dotNetProjectResolver.AddExternalReferenceForSystemAssembly("Microsoft.VisualBasic")

            m_IntellisenseImportsString = m_IntellisenseImportsString & "Imports System" & vbCrLf
            m_IntellisenseImportsString = m_IntellisenseImportsString & "Imports System.IO" & vbCrLf
            m_IntellisenseImportsString = m_IntellisenseImportsString & "Imports System.Data" & vbCrLf
            m_IntellisenseImportsString = m_IntellisenseImportsString & "Imports System.Text" & vbCrLf
            m_IntellisenseImportsString = m_IntellisenseImportsString & "Imports System.Web" & vbCrLf
            m_IntellisenseImportsString = m_IntellisenseImportsString & "Imports System.Collections" & vbCrLf
            m_IntellisenseImportsString = m_IntellisenseImportsString & "Imports Microsoft.VisualBasic" & vbCrLf
        End If

    End Sub

    ''' <summary>
    ''' Returns the whole file as one string and throws if the file is missing. FileShare.ReadWrite
    ''' lets it read a file that another process holds open for writing.
    ''' </summary>
    Public Function ReadTextFile(ByVal sFile As String) As String
        Dim fStream As FileStream = Nothing
        Dim sReader As StreamReader = Nothing
        ReadTextFile = ""
        ReadTextFile = ""

        If Not IO.File.Exists(sFile) Then
            Throw New Exception("File not found [" & sFile & "]")
        End If

        Try
            fStream = New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            sReader = New StreamReader(fStream)
            ReadTextFile = sReader.ReadToEnd()
        Catch ex As Exception
            Throw ex
        Finally
            ' The reader is closed before the underlying stream.
            If Not sReader Is Nothing Then
                sReader.Close()
                sReader = Nothing
            End If
            If Not fStream Is Nothing Then
                fStream.Close()
                fStream = Nothing
            End If
        End Try
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The edited text is copied into m_Imports before sending. If the save fails, the form
        ' stays open and Status is unchanged.
        m_Imports.VBImports = editor.Text
        If SaveImportsCode() Then
            IsValid = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns True only for a timely reply that is a CRProcessCommand carrying a CRSimpleMessage
    ''' whose text is "OK". Any other message text is shown as an error. A missing message or a
    ''' reply of another shape returns False with no message.
    ''' </summary>
    Private Function SaveImportsCode() As Boolean
        SaveImportsCode = False
        Dim dlg As PelreTo.PririRia.CRSendAndWaitForm
        dlg = New PelreTo.PririRia.CRSendAndWaitForm(m_Conn, m_ServerWaitTime)
        ' The command is sent in the NotStarted state, whereas the load request uses Request.
        Dim cmd As PelreTo.PririRia.CRProcessCommand = New PelreTo.PririRia.CRProcessCommand("ADMIN_SAVEIMPORTS", CRProcessCommand.CRCommandState.NotStarted)
        cmd.ObjectToProcess = m_Imports
        dlg.SendObject = cmd
        dlg.SendOnShowDialog = True
        dlg.ExpectedReturnCommand = "PROCESSSAVEIMPORTS"
        dlg.ShowDialog()
        If Not dlg.TimedOutFlag AndAlso dlg.ReturnObject IsNot Nothing Then
            If TypeOf dlg.ReturnObject Is PelreTo.PririRia.CRProcessCommand Then
                If TypeOf CType(dlg.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess Is PelreTo.PririRia.CRSimpleMessage Then
                    Dim msg As PelreTo.PririRia.CRSimpleMessage = CType(CType(dlg.ReturnObject, PelreTo.PririRia.CRProcessCommand).ObjectToProcess, PelreTo.PririRia.CRSimpleMessage)
                    If Not msg.Message Is Nothing Then
                        If msg.Message = "OK" Then
                            SaveImportsCode = True
                        Else
                            SaveImportsCode = False
                            MsgBox(msg.Message, MsgBoxStyle.Exclamation, "Error")
                        End If
                    End If
                End If
            End If
        End If
        ' Releases the wait form's connection hooks and resources once the reply has been read.
        dlg.Reset(m_Conn, m_ServerWaitTime)
        dlg.UnHookEvents()
        dlg.Dispose()
        dlg = Nothing
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        IsValid = False
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

    End Sub

    ''' <summary>
    ''' Disposes the hidden help owner form kept by btnHelp_Click.
    ''' </summary>
    Private Sub AdditionalImports_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If helpForm IsNot Nothing Then
            helpForm.Dispose()
            helpForm = Nothing
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Help is opened against one hidden form, kept until the dialog closes, and any failure
            ' is ignored so the dialog stays usable.
            If helpForm Is Nothing OrElse helpForm.IsDisposed Then
                helpForm = New Form
                ' CreateControl gives the hidden form a handle, so it can act as the help window's
                ' owner without being shown.
                helpForm.CreateControl()
            End If
            helpForm.FormBorderStyle = FormBorderStyle.Sizable

            ' Opens the Imports.htm topic inside VISHelp.chm from the application folder set on
            ' load.
            Help.ShowHelp(helpForm, HelpPath & _
                          "VISHelp.chm", HelpNavigator.Topic, "Imports.htm")
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
