' A form that edits two Visual Basic fragments, global variable declarations and "new" code, each
' in its own syntax editor with IntelliSense backed by its own project resolver and language
' instance. InitializeIntellisenseForVB must run before ConfigureSyntaxEditorForVB: the first
' loads assembly references, collects matching Imports lines and builds header and footer text
' from template files in the application folder, and the second attaches that text, the language
' and the resolver to each editor. After the form closes, callers read Status and the two code
' properties.
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.VB
Imports System.IO
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom

Namespace AldaZo
Public Class GlobalVariables
    Inherits System.Windows.Forms.Form

    Private HelpPath As String ' help file path
    ''' <summary>
    ''' Shared by every instance, so the help viewer keeps one owner window across dialogs; it is
    ''' recreated only when missing or disposed.
    ''' </summary>
    Private Shared helpOwnerFrm As System.Windows.Forms.Form
    ''' <summary>
    ''' True only after OK is clicked; Load and Cancel set it to False, so closing the form any
    ''' other way leaves it False.
    ''' </summary>
    Private m_status As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        dotNetProjectResolverVars = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.DotNetProjectResolver()
        languageVars = New VBSyntaxLanguage
        ' Starts empty because ConfigureDotNetProjectResolver builds it with &= appends.
        m_ImportsStringVars = ""

        dotNetProjectResolverNew = New DotNetProjectResolver()
        languageNew = New VBSyntaxLanguage
        m_ImportsStringNew = ""
    End Sub

    Private Sub GlobalVariables_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        m_status = False

        ' Set size and position of form
        Dim iWidth As Double = Screen.PrimaryScreen.Bounds.Width
        Dim iHeight As Double = Screen.PrimaryScreen.Bounds.Height

        ' On a 1920x1080 screen this gives 1728x972, Left = (1920-1728)/2 = 96 and Top =
        ' (1080-972)/4 = 27, so the form sits above centre rather than exactly centred.
        Me.Width = CInt(iWidth * 0.9#)
        Me.Height = CInt(iHeight * 0.9#)
        Me.Left = CInt((iWidth - Me.Width) / 2)
        Me.Top = CInt((iHeight - Me.Height) / 4)

        Panel3.Height = CInt(Me.Height * 0.5)

        ' 
        ' Set help path/file
        ' 

        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory


        ' BaseDirectory may or may not end in a backslash; one is added so file names can be
        ' appended directly. The other methods repeat this check.
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath = HelpPath & "\"
        End If
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"

    End Sub  'GlobalVariables_Load


    Public Property Status As Boolean
        Get
            Return m_status
        End Get
        Set(ByVal value As Boolean)
            m_status = value
        End Set
    End Property

    Public Property VariablesCode As String
        Get
            ' Returns only the editor's text; the header and footer are assigned through separate
            ' document properties in ConfigureSyntaxEditorForVB.
            Return editorVariables.Text
        End Get
        Set(ByVal Value As String)
            editorVariables.Text = Value
        End Set
    End Property

    Public Property NewCode As String
        Get
            Return editorNew.Text
        End Get
        Set(ByVal Value As String)
            editorNew.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Reparses both documents, for example after their text has been set through the properties;
    ''' any exception is swallowed so the caller continues.
    ''' </summary>
    Public Sub ForceCodeParse()
        Try
            editorVariables.Document.Reparse()
            editorNew.Document.Reparse()
        Catch ex As Exception
        End Try
    End Sub


    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The help viewer is parented to one shared form that is never shown, not to this dialog.
            If helpOwnerFrm Is Nothing OrElse helpOwnerFrm.IsDisposed Then
                helpOwnerFrm = New System.Windows.Forms.Form
            End If
            ' Creating the handle gives ShowHelp a valid owner window without ever displaying that
            ' form.
            helpOwnerFrm.CreateControl()

            helpOwnerFrm.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable

            System.Windows.Forms.Help.ShowHelp(helpOwnerFrm, HelpPath & "VISHelp.chm", System.Windows.Forms.HelpNavigator.Topic, "Global_Variables_and_Objects.htm")

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        m_status = True
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_status = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the header and footer text for both editors. Exceptions from ReadTextFile are not
    ''' caught here, so a missing template file stops this method and reaches the caller.
    ''' </summary>
    Public Sub InitializeIntellisenseForVB()

        Dim appPath As String
        Dim strClassName As String

        appPath = System.AppDomain.CurrentDomain.BaseDirectory
        If appPath.Chars(appPath.Length - 1) <> "\" Then
            appPath = appPath & "\"
        End If

        ' Must come first: it fills the Imports strings that are prefixed to both headers below.
        ConfigureDotNetProjectResolver()

        strClassName = "Code"
        tHeaderCodeVars = ReadTextFile(appPath & "tHeaderCode.txt")
        ' The template's placeholder becomes "Code", so both fragments are parsed inside a class
        ' named Code.
        tHeaderCodeVars = tHeaderCodeVars.Replace("<CRP>CLASSNAME</CRP>", strClassName)
        ' The header is the collected Imports lines, then the template, then a line break.
        tHeaderCodeVars = m_ImportsStringVars & tHeaderCodeVars & vbCrLf


        tFooterCodeVars = ReadTextFile(appPath & "tFooterCode.txt")

        tHeaderCodeNew = ReadTextFile(appPath & "tHeaderCode.txt")
        tHeaderCodeNew = tHeaderCodeNew.Replace("<CRP>CLASSNAME</CRP>", strClassName)
        tHeaderCodeNew = m_ImportsStringNew & tHeaderCodeNew & vbCrLf


        tFooterCodeNew = ReadTextFile(appPath & "tFooterCode.txt")

        Return

    End Sub

    ''' <summary>
    ''' Depends on the header and footer fields set by InitializeIntellisenseForVB; called before
    ''' that, the header and footer fields are still unset.
    ''' </summary>
    Public Sub ConfigureSyntaxEditorForVB()


        Dim strAppPath As String
        Dim tFileNameVars As String
        Dim tFileNameNew As String

        strAppPath = System.AppDomain.CurrentDomain.BaseDirectory
        If strAppPath.Chars(strAppPath.Length - 1) <> "\" Then
            strAppPath = strAppPath & "\"
        End If
        tFileNameVars = strAppPath & "tGlobalVars.txt"
        tFileNameNew = strAppPath & "tGlobalNewCode.txt"

        languageVars.ErrorDisplayEnabled = False
        languageNew.ErrorDisplayEnabled = False

        editorVariables.Document.Language = languageVars
        editorVariables.Document.Filename = tFileNameVars
        ' The extra line break puts the user's first line on a line of its own after the header,
        ' and the footer's leading break likewise follows the user's last line.
        editorVariables.Document.HeaderText = tHeaderCodeVars & vbCrLf
        editorVariables.Document.FooterText = vbCrLf & tFooterCodeVars
        editorVariables.Document.LanguageData = dotNetProjectResolverVars
        editorVariables.Document.Reparse()


        editorNew.Document.Language = languageNew
        editorNew.Document.Filename = tFileNameNew
        editorNew.Document.HeaderText = tHeaderCodeNew & vbCrLf
        editorNew.Document.FooterText = vbCrLf & tFooterCodeNew
        editorNew.Document.LanguageData = dotNetProjectResolverNew
        editorNew.Document.Reparse()

        Return

    End Sub

    ''' <summary>
    ''' Points both resolvers at a shared Cache folder and registers mscorlib plus either the
    ''' assemblies listed in tIntellisenseLoads.txt or a fixed default list, appending one Imports
    ''' line per assembly name.
    ''' </summary>
    Private Sub ConfigureDotNetProjectResolver()

        Dim appPath As String
        Dim libPath As String
        Dim fs As FileStream = Nothing
        Dim r As StreamReader = Nothing

        appPath = System.AppDomain.CurrentDomain.BaseDirectory
        If appPath.Chars(appPath.Length - 1) <> "\" Then
            appPath = appPath & "\"
        End If
        libPath = appPath & "Cache\"

        If Not Directory.Exists(libPath) Then
            ' A failure to create the folder is ignored; the resolvers are still given the path.
            Try
                Directory.CreateDirectory(libPath)
            Catch
            End Try
        End If

        ' Constructor-created resolvers are kept; new ones are made only if a field is Nothing.
        If dotNetProjectResolverVars Is Nothing Then dotNetProjectResolverVars = New DotNetProjectResolver()
        dotNetProjectResolverVars.CachePath = libPath

        If dotNetProjectResolverNew Is Nothing Then dotNetProjectResolverNew = New DotNetProjectResolver()
        dotNetProjectResolverNew.CachePath = libPath

        dotNetProjectResolverVars.AddExternalReferenceForMSCorLib()
        dotNetProjectResolverNew.AddExternalReferenceForMSCorLib()

        If File.Exists(appPath & "tIntellisenseLoads.txt") Then

            Try

                fs = New FileStream(appPath & "tIntellisenseLoads.txt", FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                r = New StreamReader(fs)

                Dim token As String = ""

                ' Peek returns -1 at end of file, which ends the loop; a character with code zero
                ' would also end it early.
                While r.Peek > 0
                    token = r.ReadLine
                    ' Blank lines are skipped. For a line "System.Xml", both resolvers get that
                    ' assembly and both strings gain "Imports System.Xml".
                    If Not token Is Nothing AndAlso token.Trim <> "" Then
                        Try

                            dotNetProjectResolverVars.AddExternalReferenceForSystemAssembly(token)
                            dotNetProjectResolverNew.AddExternalReferenceForSystemAssembly(token)
                            m_ImportsStringVars &= "Imports " & token & vbCrLf
                            m_ImportsStringNew &= "Imports " & token & vbCrLf

                        Catch ex As Exception

                        End Try
                    End If
                End While

            Catch exp As Exception

            Finally
                ' Runs even when opening or reading fails, closing the reader before its
                ' underlying stream.
                If Not r Is Nothing Then
                    r.Close()
                    r = Nothing
                End If
                If Not fs Is Nothing Then
                    fs.Close()
                    fs = Nothing
                End If
            End Try

        Else

            ' Without a list file, the same six names go to each resolver and each Imports string.
            dotNetProjectResolverVars.AddExternalReferenceForSystemAssembly("System")
            dotNetProjectResolverVars.AddExternalReferenceForSystemAssembly("System.IO")
            dotNetProjectResolverVars.AddExternalReferenceForSystemAssembly("System.Data")
            dotNetProjectResolverVars.AddExternalReferenceForSystemAssembly("System.Text")
            dotNetProjectResolverVars.AddExternalReferenceForSystemAssembly("System.Collections")
            dotNetProjectResolverVars.AddExternalReferenceForSystemAssembly("Microsoft.VisualBasic")
            m_ImportsStringVars &= "Imports System" & vbCrLf
            m_ImportsStringVars &= "Imports System.IO" & vbCrLf
            m_ImportsStringVars &= "Imports System.Data" & vbCrLf
            m_ImportsStringVars &= "Imports System.Text" & vbCrLf
            m_ImportsStringVars &= "Imports System.Collections" & vbCrLf
            m_ImportsStringVars &= "Imports Microsoft.VisualBasic" & vbCrLf

            dotNetProjectResolverNew.AddExternalReferenceForSystemAssembly("System")
            dotNetProjectResolverNew.AddExternalReferenceForSystemAssembly("System.IO")
            dotNetProjectResolverNew.AddExternalReferenceForSystemAssembly("System.Data")
            dotNetProjectResolverNew.AddExternalReferenceForSystemAssembly("System.Text")
            dotNetProjectResolverNew.AddExternalReferenceForSystemAssembly("System.Collections")
            dotNetProjectResolverNew.AddExternalReferenceForSystemAssembly("Microsoft.VisualBasic")
            m_ImportsStringNew &= "Imports System" & vbCrLf
            m_ImportsStringNew &= "Imports System.IO" & vbCrLf
            m_ImportsStringNew &= "Imports System.Data" & vbCrLf
            m_ImportsStringNew &= "Imports System.Text" & vbCrLf
            m_ImportsStringNew &= "Imports System.Collections" & vbCrLf
            m_ImportsStringNew &= "Imports Microsoft.VisualBasic" & vbCrLf


        End If


        Return

    End Sub

    ''' <summary>
    ''' Returns the whole file as one string, throwing if the file does not exist.
    ''' FileShare.ReadWrite lets the file be opened while another process has it open for writing.
    ''' </summary>
    Public Function ReadTextFile(ByVal sFile As String) As String
        Dim fs As FileStream = Nothing
        Dim r As StreamReader = Nothing
        Dim retStr As String = ""

        ' Overwritten by the Return inside the Try on success; on failure the exception propagates
        ' instead.
        ReadTextFile = ""

        If Not File.Exists(sFile) Then
            Throw New Exception("File not found [" & sFile & "]")
        End If

        Try
            fs = New FileStream(sFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            r = New StreamReader(fs)

            retStr = r.ReadToEnd

            Return retStr

        Catch exp As Exception
            ' Rethrows to the caller after the Finally block closes the reader and stream.
            Throw exp

        Finally
            If Not r Is Nothing Then
                r.Close()
                r = Nothing
            End If
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If
        End Try

    End Function

    ' Defines ...
    ' Intellisense stuff 
    ' Strictly for intellisense
    Private tHeaderCodeVars As String
    ''' <summary>
    ''' The header and footer text pairs are built in InitializeIntellisenseForVB and read only by
    ''' ConfigureSyntaxEditorForVB.
    ''' </summary>
    Private tFooterCodeVars As String
    Private tHeaderCodeNew As String
    Private tFooterCodeNew As String
    ''' <summary>
    ''' Each editor has its own resolver and language, so references and parsing for one document
    ''' stay separate from the other, though both resolvers share one cache folder.
    ''' </summary>
    Private dotNetProjectResolverVars As DotNetProjectResolver
    Private dotNetProjectResolverNew As DotNetProjectResolver
    Private languageVars As VBSyntaxLanguage
    Private languageNew As VBSyntaxLanguage

    ''' <summary>
    ''' Accumulates "Imports name" lines with line breaks; nothing here clears it, so each call to
    ''' ConfigureDotNetProjectResolver appends again.
    ''' </summary>
    Private m_ImportsStringVars As String
    Private m_ImportsStringNew As String

End Class
End Namespace
