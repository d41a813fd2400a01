' Builds the form for an EDI parsing wizard and sets up its run state in the constructor. In job
' mode the constructor copies the file name, app domain, design name and EDI schema from the job
' object. It then makes sure a Temp folder exists under the application base directory and names a
' schema file in that folder after a newly requested unique ID. In every mode it fills the
' end-of-line and delimiter combo boxes and turns any numeric codes already in the three Other
' text boxes into the characters shown beside them. Dispose releases the designer's component
' container before the base form.
Imports PelreTo.PririRia
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports ActiproSoftware.Shared
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports System.Windows.Forms.ContextMenu
Imports System.Web.UI.WebControls.DataGrid
Imports EvmeLio.PelroDor.EvmeLio

Namespace AldaZo
Partial Public Class EDIParser
    Inherits System.Windows.Forms.Form


    'Declared module level variables
    Private _message As EvmeLio.PelroDor.EvmeLio.Message
    ''' <summary>
    ''' Set by the constructor: in job mode it is the Temp folder path plus the unique ID and .xml,
    ''' otherwise it is empty.
    ''' </summary>
    Private _currentSchemaPath As String

    'EDI Parser tree handling helper variables
    Private clickedNode As TreeNode
    Private clickedElement As Element

    Private mapArray As Collections.SortedList
    Private outputCols As Collections.ArrayList
    Private _AppName As String = "ValtaTec Integration Studio"
    Private m_Conn As PelreTo.PririRia.SmartConnection
    ''' <summary>
    ''' Wait time passed to the unique ID source in job mode.
    ''' </summary>
    Private m_ServerWaitTime As Integer

    ''' <summary>
    ''' Kept only in job mode, where it supplies the XDocument values and EDI schema read in the
    ''' constructor.
    ''' </summary>
    Private m_EDIInstance As EDICRObjectIcon

    Private HelpPath As String

    ' JOB Processing
    Private _jobPath As String
    ''' <summary>
    ''' Filled from the job instance in job mode and left unset otherwise.
    ''' </summary>
    Private _appDomain As String
    Private _jobName As String
    Private _ediSchema As String
    ''' <summary>
    ''' Public field that decides in the constructor whether the job branch runs.
    ''' </summary>
    Public RunEngineAs As RunAsTypes

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' EDIInstance is typed Object, but in job mode it is assigned to an EDICRObjectIcon field, so
    ''' an object of another type fails at that assignment. Conn is only stored here, while WaitTime
    ''' is stored before the unique ID request that uses it.
    ''' </summary>
    Public Sub New(ByRef EDIInstance As Object, ByVal RunAs As RunAsTypes, ByVal Conn As PelreTo.PririRia.SmartConnection, ByVal WaitTime As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        TraceLog("bisEDIWizardStartUp.log", "After InitializeComponent() in constructor")

        ' Must be set before the mode test below, because that test reads this field rather than
        ' the RunAs argument.
        RunEngineAs = RunAs

        m_Conn = Conn
        m_ServerWaitTime = WaitTime

        Dim newId As LanraTor.LanraTor.CRUniqueId
        Dim AppBasePath As String
        Dim TempPath As String
        Dim newVal As Long = 49324

        If RunEngineAs = RunAsTypes.AsJob Then
            m_EDIInstance = EDIInstance
            ' All three job values come from the same XDocument of the instance, and they are read
            ' before any folder or ID work starts.
            _jobPath = m_EDIInstance.XDocument.Filename
            _appDomain = m_EDIInstance.XDocument.AppDomain
            _jobName = m_EDIInstance.XDocument.DesignName
            _ediSchema = m_EDIInstance.EDISchema

            TraceLog("bisEDIWizardStartUp.log", "Storing a local copy of the EDI schema")

            ' Store a local copy of the EDI schema
            AppBasePath = AppDomain.CurrentDomain.BaseDirectory
            ' Makes sure the base directory ends in a backslash so that Temp\ and CRIDS.xml can be
            ' appended directly. For example, a base ending in \bin becomes \bin\, and Temp\ then
            ' gives \bin\Temp\.
            If AppBasePath(AppBasePath.Length - 1) <> "\" Then
                AppBasePath = AppBasePath & "\"
            End If

            TempPath = AppBasePath & "Temp\"
            TraceLog("bisEDIWizardStartUp.log", "   at Path: " & TempPath)

            If System.IO.Directory.Exists(TempPath) = False Then
                ' Any error while creating the folder is logged, shown and passed on to the caller,
                ' so no schema path is built under a missing Temp\ folder. (The property grid that
                ' opens this wizard may drop the exception without a word.)
                Try
                    TraceLog("bisEDIWizardStartUp.log", "     * Folder did not exist, creating it")
                    System.IO.Directory.CreateDirectory(TempPath)
                Catch ex As Exception
                    TraceLog("bisEDIWizardStartUp.log", "     * Folder could not be created: " & ex.Message)
                    MsgBox("Unable to create the folder " & TempPath & " for the EDI schema: " & ex.Message, MsgBoxStyle.Exclamation, "Error")
                    Throw
                End Try
            Else
                ' An existing Temp folder is reused as it is; only the trace log records the
                ' choice.
                TraceLog("bisEDIWizardStartUp.log", "     * Folder already exists")
            End If

            TraceLog("bisEDIWizardStartUp.log", "Requesting a Unique ID")
            ' The ID source is built over CRIDS.xml in the base directory, not in Temp, and it
            ' receives the server wait time stored above.
            newId = New LanraTor.LanraTor.CRUniqueId(AppBasePath & "CRIDS.xml", m_ServerWaitTime)
            ' NextVal is read before Cleanup is called, and the reference is cleared right after,
            ' so each constructor call takes exactly one value from this object.
            newVal = newId.NextVal
            newId.Cleanup()
            newId = Nothing

            TraceLog("bisEDIWizardStartUp.log", "     Unique ID: " & newVal.ToString)
            ' Names the schema file after the ID. With NextVal 17 the path is the Temp folder plus
            ' 17.xml, and Trim drops any padding left by the string conversion.
            _currentSchemaPath = TempPath & CType(newVal, String).Trim & ".xml"
        Else
            TraceLog("bisEDIWizardStartUp.log", "Current Schema Path Is Empty, running engine as: " & RunEngineAs.ToString)
            ' Outside job mode no folder is checked, no ID is requested and no schema file name is
            ' built.
            _currentSchemaPath = ""
        End If


        ' The combo boxes are filled in code, so each index follows the Add order here. The
        ' end-of-line box starts on index 2, which is Other.
        Me.cboEOLMarker.Items.Add("DOS")
        Me.cboEOLMarker.Items.Add("UNIX")
        Me.cboEOLMarker.Items.Add("Other")
        Me.cboEOLMarker.SelectedIndex = 2
        Me.cboDelimiters.Items.Add("Tab")
        Me.cboDelimiters.Items.Add("Space")
        Me.cboDelimiters.Items.Add("Comma")
        Me.cboDelimiters.Items.Add("Other")
        Me.cboDelimiters.Items.Add("Star")
        ' Index 3 selects Other, because Star was added after it as index 4.
        Me.cboDelimiters.SelectedIndex = 3

        Me.cboTextEOLMarker.Items.Add("DOS")
        Me.cboTextEOLMarker.Items.Add("UNIX")
        ' Both text-file boxes start on index 0, which is DOS and Tab; this end-of-line list has
        ' no Other entry.
        Me.cboTextEOLMarker.SelectedIndex = 0
        Me.cboTextDelimiter.Items.Add("Tab")
        Me.cboTextDelimiter.Items.Add("Space")
        Me.cboTextDelimiter.Items.Add("Comma")
        Me.cboTextDelimiter.Items.Add("Other")
        Me.cboTextDelimiter.SelectedIndex = 0

        ' Each non-empty Other box holds a decimal character code, which Chr turns into the
        ' character shown in the label beside it. For example, 9 shows a tab. An empty box leaves
        ' its label unchanged.
        If txtEOLMarkerOther.Text.Trim <> "" Then
            Me.lblEOLChar.Text = Chr(CType(txtEOLMarkerOther.Text.Trim, Integer))
        End If

        If txtDelimiterOther.Text.Trim <> "" Then
            Me.lblDelimiterChar.Text = Chr(CType(txtDelimiterOther.Text.Trim, Integer))
        End If

        If txtTextDelimiterOther.Text.Trim <> "" Then
            Me.lblTextDelimiterChar.Text = Chr(CType(txtTextDelimiterOther.Text.Trim, Integer))
        End If


        TraceLog("bisEDIWizardStartUp.log", "Leaving Constructor...")

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer's container is disposed only on an explicit dispose, not from the finalizer
        ' path, while the base form is disposed in both cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tc As System.Windows.Forms.TabControl
    Friend WithEvents txtEDIFile As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnLoadEDIFile As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtEDIFilePath As System.Windows.Forms.TextBox
    Friend WithEvents btnEDIFileEllipse As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' Filled by the constructor with Tab, Space, Comma, Other and Star, in that order.
    ''' </summary>
    Friend WithEvents cboDelimiters As System.Windows.Forms.ComboBox
    Friend WithEvents txtDelimiterOther As System.Windows.Forms.TextBox
    Friend WithEvents txtAscii As System.Windows.Forms.TextBox
    Friend WithEvents txtEOLMarkerOther As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Filled by the constructor with DOS, UNIX and Other.
    ''' </summary>
    Friend WithEvents cboEOLMarker As System.Windows.Forms.ComboBox
    Friend WithEvents tpShowEDI As System.Windows.Forms.TabPage
    Friend WithEvents tpAscii As System.Windows.Forms.TabPage
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSchemaDocument As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem

    Friend WithEvents tpXMLEDISchema As System.Windows.Forms.TabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents sTree As System.Windows.Forms.TreeView
    Friend WithEvents eList As System.Windows.Forms.ListBox
    Friend WithEvents cmnuTree As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuAddSegment As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuRemoveSegment As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuElementList As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnuAddElement As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuEditElement As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Shows the character whose decimal code is in txtEOLMarkerOther when the constructor finds
    ''' that box non-empty.
    ''' </summary>
    Friend WithEvents lblEOLChar As System.Windows.Forms.Label
    ''' <summary>
    ''' Shows the character whose decimal code is in txtDelimiterOther when the constructor finds
    ''' that box non-empty.
    ''' </summary>
    Friend WithEvents lblDelimiterChar As System.Windows.Forms.Label
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuCopyIncrementElement As System.Windows.Forms.MenuItem
    Friend WithEvents eListMappings As System.Windows.Forms.ListBox
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTextFile As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnTextFileEllipse As System.Windows.Forms.Button
    ''' <summary>
    ''' Holds only DOS and UNIX and starts on DOS.
    ''' </summary>
    Friend WithEvents cboTextEOLMarker As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Holds Tab, Space, Comma and Other and starts on Tab.
    ''' </summary>
    Friend WithEvents cboTextDelimiter As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Shows the character whose decimal code is in txtTextDelimiterOther when the constructor
    ''' finds that box non-empty.
    ''' </summary>
    Friend WithEvents lblTextDelimiterChar As System.Windows.Forms.Label
    Friend WithEvents txtTextDelimiterOther As System.Windows.Forms.TextBox
    Friend WithEvents tpConvert As System.Windows.Forms.TabPage
    Friend WithEvents btnExecuteConversion As System.Windows.Forms.Button
    Friend WithEvents tpShowOutputFile As System.Windows.Forms.TabPage
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents txtOutputFile As System.Windows.Forms.TextBox
    Friend WithEvents btnShowOutputFile As System.Windows.Forms.Button
    Friend WithEvents cmnuRemoveElement As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents cboViewMappingsAs As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtSchemaFile As System.Windows.Forms.TextBox
    Friend WithEvents lblTextFile As System.Windows.Forms.Label
    Friend WithEvents cmnuEditSegment As System.Windows.Forms.MenuItem
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents TreeImages As System.Windows.Forms.ImageList
    Friend WithEvents lblWriteLine As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnApplySchemaChanges As System.Windows.Forms.Button
    Friend WithEvents chkEDIInsertCRLF As System.Windows.Forms.CheckBox
    Friend WithEvents chkViewUnreadables As System.Windows.Forms.CheckBox
    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents lblEDIFilePath As System.Windows.Forms.Label
    Friend WithEvents btnReplicateToRepository As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents btnHelp1 As System.Windows.Forms.Label
    Friend WithEvents btnHelp2 As System.Windows.Forms.Label
    Friend WithEvents btnHelp3 As System.Windows.Forms.Label
    Friend WithEvents btnHelp4 As System.Windows.Forms.Label
#End Region

End Class
End Namespace
