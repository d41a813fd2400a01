#Region "Option Statements"

Option Strict On
Option Explicit On

#End Region

#Region "Imports Statements"


Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinListBar
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinTabbedMdi

Imports SoltaRix.TypeDefs
Imports SoltaRix.SoltaRixAppGlobals
#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Group7 As Infragistics.Win.UltraWinListBar.Group = New Infragistics.Win.UltraWinListBar.Group()
        Dim Appearance70 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Item12 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item13 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item14 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item15 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item16 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item17 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item18 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item19 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item20 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item11 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Group1 As Infragistics.Win.UltraWinListBar.Group = New Infragistics.Win.UltraWinListBar.Group()
        Dim Appearance54 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Item2 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item3 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item4 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item5 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item6 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item7 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item8 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item1 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Group2 As Infragistics.Win.UltraWinListBar.Group = New Infragistics.Win.UltraWinListBar.Group(True)
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Item21 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item22 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item23 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item24 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item25 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item26 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item27 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item28 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item29 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item30 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item31 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item32 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item33 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item34 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item35 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Item36 As Infragistics.Win.UltraWinListBar.Item = New Infragistics.Win.UltraWinListBar.Item()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Dim UltraToolbar1 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("ImportedMainMenuBar")
        Dim Appearance51 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim PopupMenuTool8 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuFile")
        Dim PopupMenuTool10 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuView")
        Dim PopupMenuTool11 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuBuild")
        Dim PopupMenuTool12 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuServer")
        Dim PopupMenuTool13 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuWindow")
        Dim PopupMenuTool14 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuHelp")
        Dim UltraToolbar2 As Infragistics.Win.UltraWinToolbars.UltraToolbar = New Infragistics.Win.UltraWinToolbars.UltraToolbar("ToolBar1")
        Dim Appearance57 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool1 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbNew")
        Dim ButtonTool2 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbOpen")
        Dim ButtonTool3 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbSave")
        Dim ButtonTool4 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbAdministrator")
        Dim ButtonTool5 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbJobControl")
        Dim ButtonTool6 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbDesigner")
        Dim StateButtonTool2 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("tbLine", "")
        Dim StateButtonTool3 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("tbZoom", "")
        Dim PopupMenuTool15 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("tbGridSize")
        Dim ButtonTool7 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbProperties")
        Dim ButtonTool8 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbShowToolbar")
        Dim ButtonTool9 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbPreCompile")
        Dim ButtonTool10 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbBuildExecutable")
        Dim ButtonTool11 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbBuildComponent")
        Dim ButtonTool12 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbBuildSource")
        Dim ButtonTool13 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbBuildExecutionPath")
        Dim ButtonTool14 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbReferences")
        Dim ButtonTool15 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbImports")
        Dim ButtonTool16 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbViewData")
        Dim ButtonTool17 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewSampleData")
        Dim ButtonTool18 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbViewData")
        Dim PopupMenuTool2 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuFile")
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim PopupMenuTool1 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("FileNewPopup")
        Dim ButtonTool19 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileOpen")
        Dim ButtonTool20 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileSave")
        Dim ButtonTool21 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileSaveAs")
        Dim ButtonTool22 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileClose")
        Dim ButtonTool23 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileExport")
        Dim ButtonTool24 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileImport")
        Dim ButtonTool25 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileExit")
        Dim ButtonTool26 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileNew")
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool27 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileOpen")
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool28 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileSave")
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool29 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileSaveAs")
        Dim ButtonTool30 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileClose")
        Dim ButtonTool31 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileExport")
        Dim ButtonTool32 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileImport")
        Dim ButtonTool33 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileExit")
        Dim PopupMenuTool3 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuEdit")
        Dim PopupMenuTool4 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuView")
        Dim ButtonTool34 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewDesigner")
        Dim ButtonTool35 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewJobControl")
        Dim ButtonTool36 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewAdministrator")
        Dim ButtonTool37 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("EDISchemaBuilder")
        Dim ButtonTool38 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewProperties")
        Dim ButtonTool39 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewToolbar")
        Dim ButtonTool40 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("StartupWindow")
        Dim ButtonTool41 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewSampleData")
        Dim ButtonTool42 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewDesigner")
        Dim Appearance55 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool43 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewAdministrator")
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool44 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewProperties")
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim PopupMenuTool5 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuBuild")
        Dim ButtonTool45 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("JobDoc")
        Dim ButtonTool46 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("BuildPreCompile")
        Dim ButtonTool47 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("BuildExecutable")
        Dim ButtonTool48 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("BuildComponent")
        Dim ButtonTool49 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("BuildSourceCode")
        Dim ButtonTool50 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("BuildExecutionPath")
        Dim ButtonTool51 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("References")
        Dim ButtonTool52 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Imports")
        Dim ButtonTool53 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("PackageJob")
        Dim ButtonTool54 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadJobPackage")
        Dim ButtonTool55 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("BuildPreCompile")
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool56 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("BuildExecutable")
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool57 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("BuildComponent")
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool58 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("BuildSourceCode")
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool59 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("BuildExecutionPath")
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim PopupMenuTool6 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuServer")
        Dim ButtonTool60 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("JobMaint")
        Dim ButtonTool61 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ServerServerStatistics")
        Dim ButtonTool62 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ServerBackupReport")
        Dim ButtonTool63 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ServerConnect")
        Dim ButtonTool135 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("JobPromo")
        Dim ButtonTool136 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("JobPromo")
        Dim ButtonTool64 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ServerServerStatistics")
        Dim ButtonTool65 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ServerConnect")
        Dim PopupMenuTool7 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuWindow")
        Dim ButtonTool66 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("WindowCascade")
        Dim ButtonTool67 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("WindowTile")
        Dim MdiWindowListTool1 As Infragistics.Win.UltraWinToolbars.MdiWindowListTool = New Infragistics.Win.UltraWinToolbars.MdiWindowListTool("WindowWindows")
        Dim ButtonTool68 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("WindowCascade")
        Dim ButtonTool69 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("WindowTile")
        Dim MdiWindowListTool2 As Infragistics.Win.UltraWinToolbars.MdiWindowListTool = New Infragistics.Win.UltraWinToolbars.MdiWindowListTool("WindowWindows")
        Dim PopupMenuTool16 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("mnuHelp")
        Dim ButtonTool70 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpContents")
        Dim ButtonTool71 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpIndex")
        Dim ButtonTool72 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpQuickStartGuide")
        Dim ButtonTool73 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("PeldeVikWebsite")
        Dim ButtonTool74 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ChangeSerialNumber")
        Dim ButtonTool75 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpAbout")
        Dim ButtonTool76 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpAbout")
        Dim ButtonTool77 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewJobControl")
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool78 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("References")
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool79 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("Imports")
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool80 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ServerBackupReport")
        Dim ButtonTool81 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewToolbar")
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool82 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ViewSampleData")
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool83 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpContents")
        Dim Appearance32 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool84 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpIndex")
        Dim Appearance33 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool85 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpQuickStartGuide")
        Dim ButtonTool86 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpVisualIntegrationStudioWebsite")
        Dim ButtonTool87 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("HelpOnlineForums")
        Dim ButtonTool88 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("ChangeSerialNumber")
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool89 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("StartupWindow")
        Dim ButtonTool90 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("PackageJob")
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool91 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("LoadJobPackage")
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool92 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("PeldeVikWebsite")
        Dim ButtonTool93 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("EDISchemaBuilder")
        Dim ButtonTool94 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("JobDoc")
        Dim ButtonTool95 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("JobMaint")
        Dim ButtonTool96 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbNew")
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool97 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbOpen")
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool98 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbSave")
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool99 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbAdministrator")
        Dim Appearance40 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool100 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbJobControl")
        Dim Appearance41 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool101 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbDesigner")
        Dim Appearance42 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim StateButtonTool1 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("tbLine", "")
        Dim Appearance43 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance44 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim StateButtonTool4 As Infragistics.Win.UltraWinToolbars.StateButtonTool = New Infragistics.Win.UltraWinToolbars.StateButtonTool("tbZoom", "")
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance46 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim PopupMenuTool17 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("tbGridSize")
        Dim Appearance47 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool102 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu10")
        Dim ButtonTool103 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu20")
        Dim ButtonTool104 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu30")
        Dim ButtonTool105 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu40")
        Dim ButtonTool106 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu50")
        Dim ButtonTool107 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu60")
        Dim ButtonTool108 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu70")
        Dim ButtonTool109 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu80")
        Dim ButtonTool110 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu90")
        Dim ButtonTool111 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu100")
        Dim ButtonTool112 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbProperties")
        Dim Appearance48 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool113 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbShowToolbar")
        Dim Appearance49 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool114 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbPreCompile")
        Dim Appearance50 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool115 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbBuildExecutable")
        Dim Appearance53 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool116 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbBuildComponent")
        Dim Appearance58 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool117 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbBuildSource")
        Dim Appearance59 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool118 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbBuildExecutionPath")
        Dim Appearance60 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool119 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbReferences")
        Dim Appearance61 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool120 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbImports")
        Dim Appearance62 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool121 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("tbViewData")
        Dim Appearance63 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim ButtonTool122 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu10")
        Dim ButtonTool123 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu20")
        Dim ButtonTool124 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu30")
        Dim ButtonTool125 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu40")
        Dim ButtonTool126 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu50")
        Dim ButtonTool127 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu60")
        Dim ButtonTool128 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu80")
        Dim ButtonTool129 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu90")
        Dim ButtonTool130 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu100")
        Dim ButtonTool131 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("GridMenu70")
        Dim ButtonTool132 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileNewSequenceJob")
        Dim Appearance64 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim PopupMenuTool18 As Infragistics.Win.UltraWinToolbars.PopupMenuTool = New Infragistics.Win.UltraWinToolbars.PopupMenuTool("FileNewPopup")
        Dim ButtonTool133 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileNew")
        Dim ButtonTool134 As Infragistics.Win.UltraWinToolbars.ButtonTool = New Infragistics.Win.UltraWinToolbars.ButtonTool("FileNewSequenceJob")
        Dim Appearance65 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance66 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim DockableWindow1_DockAreaPane1 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft, New System.Guid("8b2c430c-390c-4915-813b-738cfe45ee06"))
        Dim DockableControlPane1 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane(New System.Guid("cab2c240-8942-4694-9907-c343dc9cbc97"), New System.Guid("ad6364b9-4dd6-4282-a241-2d799b59204a"), -1, New System.Guid("8b2c430c-390c-4915-813b-738cfe45ee06"), 0)
        Dim Appearance67 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance69 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance68 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim DockAreaPane2 As Infragistics.Win.UltraWinDock.DockAreaPane = New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.Floating, New System.Guid("ad6364b9-4dd6-4282-a241-2d799b59204a"))
        Dim AppSettings As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader
        Me.UltraListBar1 = New Infragistics.Win.UltraWinListBar.UltraListBar
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tbImages = New System.Windows.Forms.ImageList(Me.components)
        Me.MainStatusBar = New System.Windows.Forms.StatusBar
        Me.sbServerStatus = New System.Windows.Forms.StatusBarPanel
        Me.sbCurrentUser = New System.Windows.Forms.StatusBarPanel
        Me.sbClientTime = New System.Windows.Forms.StatusBarPanel
        Me.sbTime = New System.Windows.Forms.StatusBarPanel
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TimeTimer = New System.Windows.Forms.Timer(Me.components)
        Me._MainForm_Toolbars_Dock_Area_Top = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.UltraToolbarsManager1 = New Infragistics.Win.UltraWinToolbars.UltraToolbarsManager(Me.components)
        Me._MainForm_Toolbars_Dock_Area_Bottom = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._MainForm_Toolbars_Dock_Area_Left = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me._MainForm_Toolbars_Dock_Area_Right = New Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
        Me.UltraDockManager1 = New Infragistics.Win.UltraWinDock.UltraDockManager(Me.components)
        Me._MainFormUnpinnedTabAreaLeft = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._MainFormUnpinnedTabAreaRight = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._MainFormUnpinnedTabAreaTop = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._MainFormUnpinnedTabAreaBottom = New Infragistics.Win.UltraWinDock.UnpinnedTabArea
        Me._MainFormAutoHideControl = New Infragistics.Win.UltraWinDock.AutoHideControl
        Me.validateSignonTimer = New System.Windows.Forms.Timer(Me.components)
        Me.DockableWindow1 = New Infragistics.Win.UltraWinDock.DockableWindow
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.HelpWindowTimer = New System.Windows.Forms.Timer(Me.components)
        Me.metadataTimer = New System.Windows.Forms.Timer(Me.components)
        Me.WindowDockingArea2 = New Infragistics.Win.UltraWinDock.WindowDockingArea
        Me.WindowDockingArea1 = New Infragistics.Win.UltraWinDock.WindowDockingArea
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.StartupLogonTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.sbServerStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbCurrentUser, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbClientTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DockableWindow1.SuspendLayout()
        Me.WindowDockingArea1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraListBar1
        '
        Appearance13.BackColor = System.Drawing.Color.AliceBlue
        Appearance13.BackColor2 = System.Drawing.Color.White
        Appearance13.BackColorDisabled = System.Drawing.Color.AliceBlue
        Appearance13.BackColorDisabled2 = System.Drawing.Color.White
        Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance13.ImageBackgroundStyle = Infragistics.Win.ImageBackgroundStyle.Tiled
        Me.UltraListBar1.Appearance = Appearance13
        '
        'Group7
        '
        Appearance70.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer))
        Appearance70.BackColor2 = System.Drawing.Color.White
        Appearance70.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical
        Group7.Appearance = Appearance70
        Item12.Key = "BATCHJOB"
        Item12.LargeImageIndex = 21
        Item12.SmallImageIndex = 21
        Item12.Tag = "BATCHJOB"
        Item12.Text = "Run Job"
        Item13.Key = "WAITFORJOBS"
        Item13.LargeImageIndex = 32
        Item13.SmallImageIndex = 32
        Item13.Tag = "WAITFORJOBS"
        Item13.Text = "Wait for Jobs"
        Item14.Key = "STATUSRPT"
        Item14.LargeImageIndex = 33
        Item14.SmallImageIndex = 33
        Item14.Tag = "STATUSRPT"
        Item14.Text = "Status Report"
        Item15.Key = "IF_LOGIC"
        Item15.LargeImageIndex = 25
        Item15.SmallImageIndex = 25
        Item15.Tag = "IF_LOGIC"
        Item15.Text = "If"
        Item16.Key = "ELSEIF_LOGIC"
        Item16.LargeImageIndex = 26
        Item16.SmallImageIndex = 26
        Item16.Tag = "ELSEIF_LOGIC"
        Item16.Text = "Else If"
        Item17.Key = "ELSE_LOGIC"
        Item17.LargeImageIndex = 27
        Item17.SmallImageIndex = 27
        Item17.Tag = "ELSE_LOGIC"
        Item17.Text = "Else"
        Item18.Key = "ENDIF_LOGIC"
        Item18.LargeImageIndex = 28
        Item18.SmallImageIndex = 28
        Item18.Tag = "ENDIF_LOGIC"
        Item18.Text = "End If"
        Item19.Key = "FOLDERWATCH"
        Item19.LargeImageIndex = 29
        Item19.SmallImageIndex = 29
        Item19.Tag = "FOLDERWATCH"
        Item19.Text = "Folder Watch"
        Item20.Key = "LOOP_LOGIC"
        Item20.LargeImageIndex = 30
        Item20.SmallImageIndex = 30
        Item20.Tag = "LOOP_LOGIC"
        Item20.Text = "Loop"
        Item11.Key = "STOPNOW"
        Item11.LargeImageIndex = 31
        Item11.SmallImageIndex = 31
        Item11.Tag = "STOPNOW"
        Item11.Text = "Stop"
        Group7.Items.Add(Item12)
        Group7.Items.Add(Item13)
        Group7.Items.Add(Item14)
        Group7.Items.Add(Item15)
        Group7.Items.Add(Item16)
        Group7.Items.Add(Item17)
        Group7.Items.Add(Item18)
        Group7.Items.Add(Item19)
        Group7.Items.Add(Item20)
        Group7.Items.Add(Item11)
        Group7.Tag = "SEQUENCEOBJECTS"
        Group7.Text = "Job Sequence"
        '
        'Group1
        '
        Appearance54.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer))
        Appearance54.BackColor2 = System.Drawing.Color.White
        Appearance54.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical
        Group1.Appearance = Appearance54
        Appearance20.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(189, Byte), Integer))
        Appearance20.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Group1.HeaderAppearance = Appearance20
        Item2.Key = "BATCH"
        Item2.LargeImageIndex = 11
        Item2.SmallImageIndex = 11
        Item2.Tag = "BATCH"
        Item2.Text = "Batch Code"
        Item3.Key = "EXEC"
        Item3.LargeImageIndex = 8
        Item3.SmallImageIndex = 8
        Item3.Tag = "EXEC"
        Item3.Text = "Execute"
        Item4.Key = "EMAIL"
        Item4.LargeImageIndex = 10
        Item4.SmallImageIndex = 10
        Item4.Tag = "MAIL"
        Item4.Text = "E-mail"
        Item5.Key = "STICKY"
        Item5.LargeImageIndex = 24
        Item5.SmallImageIndex = 24
        Item5.Tag = "STICKY"
        Item5.Text = "Sticky Note"
        Item6.Key = "COMMENT"
        Item6.LargeImageIndex = 9
        Item6.SmallImageIndex = 9
        Item6.Tag = "COMMENT"
        Item6.Text = "Comments"
        Item7.Key = "BEACON"
        Item7.LargeImageIndex = 14
        Item7.SmallImageIndex = 14
        Item7.Tag = "BEACON"
        Item7.Text = "DataBeacon"
        Item8.Key = "FTP"
        Item8.LargeImageIndex = 15
        Item8.SmallImageIndex = 15
        Item8.Tag = "FTP"
        Item8.Text = "FTP"
        Item1.Key = "MAPDRIVE"
        Item1.LargeImageIndex = 20
        Item1.SmallImageIndex = 20
        Item1.Tag = "MAPDRIVE"
        Item1.Text = "Map Network Drive"
        Group1.Items.Add(Item2)
        Group1.Items.Add(Item3)
        Group1.Items.Add(Item4)
        Group1.Items.Add(Item5)
        Group1.Items.Add(Item6)
        Group1.Items.Add(Item7)
        Group1.Items.Add(Item8)
        Group1.Items.Add(Item1)
        Group1.Tag = "PROCESSOBJECTS"
        Group1.Text = "Process Objects"
        '
        'Group2
        '
        Appearance3.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer))
        Appearance3.BackColor2 = System.Drawing.Color.White
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Elliptical
        Group2.Appearance = Appearance3
        Appearance1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(189, Byte), Integer))
        Appearance1.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Group2.HeaderAppearance = Appearance1
        Item21.Key = "JOIN"
        Item21.LargeImageIndex = 5
        Item21.SmallImageIndex = 5
        Item21.Tag = "XFORM"
        Item21.Text = "Join"
        Item22.Key = "OLEDB"
        Item22.LargeImageIndex = 2
        Item22.SmallImageIndex = 2
        Item22.Tag = "OLEDB"
        Item22.Text = "OLEDB"
        Item23.Key = "ODBC"
        Item23.LargeImageIndex = 1
        Item23.SmallImageIndex = 1
        Item23.Tag = "ODBC"
        Item23.Text = "ODBC"
        Item24.Key = "MSSQL"
        Item24.LargeImageIndex = 7
        Item24.SmallImageIndex = 7
        Item24.Tag = "MSSQL"
        Item24.Text = "MS SQL"
        Item25.Key = "SQLBULK"
        Item25.LargeImageIndex = 19
        Item25.SmallImageIndex = 19
        Item25.Tag = "SQLBULK"
        Item25.Text = "MS SQL Bulk Insert"
        Item26.Key = "ODPNET"
        Item26.LargeImageIndex = 23
        Item26.SmallImageIndex = 23
        Item26.Tag = "ODPNET"
        Item26.Text = "Oracle ODP.NET"
        Item27.Key = "DBSWITCH"
        Item27.LargeImageIndex = 34
        Item27.SmallImageIndex = 34
        Item27.Tag = "DBSWITCH"
        Item27.Text = "Database Switch"
        Item28.Key = "ORCL"
        Item28.LargeImageIndex = 6
        Item28.SmallImageIndex = 6
        Item28.Tag = "ORCL"
        Item28.Text = "ORCL Bulk"
        Item29.Key = "TEXT"
        Item29.LargeImageIndex = 3
        Item29.SmallImageIndex = 3
        Item29.Tag = "Text"
        Item29.Text = "Text"
        Item30.Key = "HASH"
        Item30.LargeImageIndex = 4
        Item30.SmallImageIndex = 4
        Item30.Tag = "HASH"
        Item30.Text = "Hash"
        Item31.Key = "EXCEL"
        Item31.LargeImageIndex = 16
        Item31.SmallImageIndex = 16
        Item31.Tag = "EXCEL"
        Item31.Text = "Excel"
        Item32.Key = "ACCESS"
        Item32.LargeImageIndex = 17
        Item32.SmallImageIndex = 17
        Item32.Tag = "ACCESS"
        Item32.Text = "Access"
        Item33.Key = "PERFBOOK"
        Item33.LargeImageIndex = 35
        Item33.SmallImageIndex = 35
        Item33.Tag = "PERFBOOK"
        Item33.Text = "Performance Book"
        Item34.Key = "GENPROV"
        Item34.LargeImageIndex = 12
        Item34.SmallImageIndex = 12
        Item34.Tag = "PROV"
        Item34.Text = ".NET Data Provider"
        Item35.Key = "EDI"
        Item35.LargeImageIndex = 13
        Item35.SmallImageIndex = 13
        Item35.Tag = "EDI"
        Item35.Text = "EDI"
        Item36.Key = "PARAM"
        Item36.LargeImageIndex = 22
        Item36.SmallImageIndex = 22
        Item36.Tag = "PARAM"
        Item36.Text = "Job Parameters"
        Group2.Items.Add(Item21)
        Group2.Items.Add(Item22)
        Group2.Items.Add(Item23)
        Group2.Items.Add(Item24)
        Group2.Items.Add(Item25)
        Group2.Items.Add(Item26)
        Group2.Items.Add(Item27)
        Group2.Items.Add(Item28)
        Group2.Items.Add(Item29)
        Group2.Items.Add(Item30)
        Group2.Items.Add(Item31)
        Group2.Items.Add(Item32)
        Group2.Items.Add(Item33)
        Group2.Items.Add(Item34)
        Group2.Items.Add(Item35)
        Group2.Items.Add(Item36)
        Group2.Tag = "DATAOBJECTS"
        Group2.Text = "Data Objects"
        '
        'UltraListBar1
        '
        Me.UltraListBar1.Groups.Add(Group7)
        Me.UltraListBar1.Groups.Add(Group1)
        Me.UltraListBar1.Groups.Add(Group2)
        Appearance8.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(207, Byte), Integer))
        Appearance8.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraListBar1.HeaderAppearance = Appearance8
        Me.UltraListBar1.LargeImageList = Me.ImageList1
        Me.UltraListBar1.Location = New System.Drawing.Point(0, 19)
        Me.UltraListBar1.Name = "UltraListBar1"
        Me.UltraListBar1.ShowContextMenus = False
        Me.UltraListBar1.Size = New System.Drawing.Size(113, 402)
        Me.UltraListBar1.SmallImageList = Me.ImageList1
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(30, 30)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'tbImages
        '
        Me.tbImages.ImageSize = New System.Drawing.Size(20, 20)
        Me.tbImages.ImageStream = CType(resources.GetObject("tbImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tbImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'MainStatusBar
        '
        Me.MainStatusBar.Location = New System.Drawing.Point(0, 479)
        Me.MainStatusBar.Name = "MainStatusBar"
        Me.MainStatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbServerStatus, Me.sbCurrentUser, Me.sbClientTime, Me.sbTime})
        Me.MainStatusBar.ShowPanels = True
        Me.MainStatusBar.Size = New System.Drawing.Size(698, 24)
        Me.MainStatusBar.TabIndex = 2
        '
        'sbServerStatus
        '
        Me.sbServerStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbServerStatus.Text = "Not Connected"
        Me.sbServerStatus.Width = 284
        '
        'sbCurrentUser
        '
        Me.sbCurrentUser.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbCurrentUser.Text = "Current User:"
        Me.sbCurrentUser.Width = 284
        '
        'sbClientTime
        '
        Me.sbClientTime.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbClientTime.Text = "Client Time:"
        Me.sbClientTime.Width = 75
        '
        'sbTime
        '
        Me.sbTime.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.sbTime.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.sbTime.Text = "Time"
        Me.sbTime.Width = 39
        '
        'TimeTimer
        '
        Me.TimeTimer.Enabled = True
        Me.TimeTimer.Interval = 1000
        '
        '_MainForm_Toolbars_Dock_Area_Top
        '
        Me._MainForm_Toolbars_Dock_Area_Top.BackColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me._MainForm_Toolbars_Dock_Area_Top.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Top
        Me._MainForm_Toolbars_Dock_Area_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me._MainForm_Toolbars_Dock_Area_Top.Location = New System.Drawing.Point(0, 0)
        Me._MainForm_Toolbars_Dock_Area_Top.Name = "_MainForm_Toolbars_Dock_Area_Top"
        Me._MainForm_Toolbars_Dock_Area_Top.Size = New System.Drawing.Size(698, 58)
        Me._MainForm_Toolbars_Dock_Area_Top.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraToolbarsManager1
        '
        Me.UltraToolbarsManager1.AlwaysShowFullMenus = True
        Me.UltraToolbarsManager1.DockWithinContainer = Me
        Me.UltraToolbarsManager1.ImageSizeSmall = New System.Drawing.Size(20, 20)
        Me.UltraToolbarsManager1.ShowFullMenusDelay = 500
        Me.UltraToolbarsManager1.ShowQuickCustomizeButton = False
        Me.UltraToolbarsManager1.Style = Infragistics.Win.UltraWinToolbars.ToolbarStyle.OfficeXP
        '
        'UltraToolbar1
        '
        UltraToolbar1.DockedColumn = 0
        UltraToolbar1.DockedRow = 0
        UltraToolbar1.IsMainMenuBar = True
        Appearance51.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraToolbar1.Settings.Appearance = Appearance51
        Appearance52.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        UltraToolbar1.Settings.DockedAppearance = Appearance52
        UltraToolbar1.Text = "Main Menu"
        UltraToolbar1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool8, PopupMenuTool10, PopupMenuTool11, PopupMenuTool12, PopupMenuTool13, PopupMenuTool14})
        '
        'ToolBar1
        '
        UltraToolbar2.DockedColumn = 0
        UltraToolbar2.DockedRow = 1
        UltraToolbar2.Settings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        UltraToolbar2.Settings.CaptionPlacement = Infragistics.Win.TextPlacement.BelowImage
        Appearance57.BackColorAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        UltraToolbar2.Settings.FloatingAppearance = Appearance57
        UltraToolbar2.Settings.GrabHandleStyle = Infragistics.Win.UltraWinToolbars.GrabHandleStyle.Office2000
        UltraToolbar2.Settings.ToolSpacing = 3
        UltraToolbar2.Text = "System Toolbar"
        ButtonTool1.InstanceProps.IsFirstInGroup = True
        ButtonTool1.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool2.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool3.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool4.InstanceProps.IsFirstInGroup = True
        ButtonTool4.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool5.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool6.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        StateButtonTool2.InstanceProps.IsFirstInGroup = True
        StateButtonTool2.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        StateButtonTool3.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        PopupMenuTool15.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool7.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool8.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool9.InstanceProps.IsFirstInGroup = True
        ButtonTool9.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool10.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool11.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool12.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool13.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool14.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool15.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool17.InstanceProps.IsFirstInGroup = True
        ButtonTool18.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        UltraToolbar2.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool1, ButtonTool2, ButtonTool3, ButtonTool4, ButtonTool5, ButtonTool6, StateButtonTool2, StateButtonTool3, PopupMenuTool15, ButtonTool7, ButtonTool8, ButtonTool9, ButtonTool10, ButtonTool11, ButtonTool12, ButtonTool13, ButtonTool14, ButtonTool15, ButtonTool16, ButtonTool17, ButtonTool18})
        Me.UltraToolbarsManager1.Toolbars.AddRange(New Infragistics.Win.UltraWinToolbars.UltraToolbar() {UltraToolbar1, UltraToolbar2})
        Me.UltraToolbarsManager1.ToolbarSettings.AllowCustomize = Infragistics.Win.DefaultableBoolean.[False]
        Me.UltraToolbarsManager1.ToolbarSettings.BorderStyleDocked = Infragistics.Win.UIElementBorderStyle.RaisedSoft
        '
        'PopupMenuTool2
        '
        PopupMenuTool2.Settings.IsSideStripVisible = Infragistics.Win.DefaultableBoolean.[True]
        Appearance4.BackColor = System.Drawing.Color.White
        Appearance4.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(189, Byte), Integer))
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance4.FontData.Bold = Infragistics.Win.DefaultableBoolean.[False]
        Appearance4.FontData.Italic = Infragistics.Win.DefaultableBoolean.[False]
        Appearance4.FontData.Name = "Arial"
        Appearance4.FontData.SizeInPoints = 11.0!
        Appearance4.ForeColor = System.Drawing.Color.Black
        PopupMenuTool2.Settings.SideStripAppearance = Appearance4
        PopupMenuTool2.Settings.SideStripText = "ValtaTec Integration  Studio"
        PopupMenuTool2.SharedProps.Caption = "&File"
        PopupMenuTool2.SharedProps.Category = "Imported"
        ButtonTool22.InstanceProps.IsFirstInGroup = True
        ButtonTool23.InstanceProps.IsFirstInGroup = True
        ButtonTool25.InstanceProps.IsFirstInGroup = True
        PopupMenuTool2.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool1, ButtonTool19, ButtonTool20, ButtonTool21, ButtonTool22, ButtonTool23, ButtonTool24, ButtonTool25})
        Appearance5.Image = resources.GetObject("Appearance12.Image")
        ButtonTool26.SharedProps.AppearancesSmall.Appearance = Appearance5
        ButtonTool26.SharedProps.Caption = "Job Design"
        ButtonTool26.SharedProps.Category = "Imported"
        Appearance6.Image = resources.GetObject("Appearance13.Image")
        ButtonTool27.SharedProps.AppearancesSmall.Appearance = Appearance6
        ButtonTool27.SharedProps.Caption = "&Open"
        ButtonTool27.SharedProps.Category = "Imported"
        Appearance9.Image = resources.GetObject("Appearance14.Image")
        ButtonTool28.SharedProps.AppearancesSmall.Appearance = Appearance9
        ButtonTool28.SharedProps.Caption = "&Save"
        ButtonTool28.SharedProps.Category = "Imported"
        ButtonTool28.SharedProps.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        ButtonTool29.SharedProps.Caption = "Save &As..."
        ButtonTool29.SharedProps.Category = "Imported"
        ButtonTool30.SharedProps.Caption = "Close"
        ButtonTool30.SharedProps.Category = "Imported"
        ButtonTool31.SharedProps.Caption = "Export"
        ButtonTool31.SharedProps.Category = "Imported"
        ButtonTool32.SharedProps.Caption = "Import"
        ButtonTool32.SharedProps.Category = "Imported"
        ButtonTool33.SharedProps.Caption = "E&xit"
        ButtonTool33.SharedProps.Category = "Imported"
        PopupMenuTool3.SharedProps.Caption = "&Edit"
        PopupMenuTool3.SharedProps.Category = "Imported"
        PopupMenuTool4.SharedProps.Caption = "View"
        PopupMenuTool4.SharedProps.Category = "Imported"
        ButtonTool37.InstanceProps.Visible = Infragistics.Win.DefaultableBoolean.[True]
        ButtonTool38.InstanceProps.IsFirstInGroup = True
        ButtonTool39.InstanceProps.IsFirstInGroup = True
        ButtonTool41.InstanceProps.IsFirstInGroup = True
        PopupMenuTool4.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool34, ButtonTool35, ButtonTool36, ButtonTool37, ButtonTool38, ButtonTool39, ButtonTool40, ButtonTool41})
        Appearance55.Image = resources.GetObject("Appearance15.Image")
        ButtonTool42.SharedProps.AppearancesSmall.Appearance = Appearance55
        ButtonTool42.SharedProps.Caption = "Designer"
        ButtonTool42.SharedProps.Category = "Imported"
        Appearance21.Image = resources.GetObject("Appearance16.Image")
        ButtonTool43.SharedProps.AppearancesSmall.Appearance = Appearance21
        ButtonTool43.SharedProps.Caption = "Administrator"
        ButtonTool43.SharedProps.Category = "Imported"
        Appearance16.Image = resources.GetObject("Appearance17.Image")
        ButtonTool44.SharedProps.AppearancesSmall.Appearance = Appearance16
        ButtonTool44.SharedProps.Caption = "Properties"
        ButtonTool44.SharedProps.Category = "Imported"
        ButtonTool44.SharedProps.Shortcut = System.Windows.Forms.Shortcut.F4
        PopupMenuTool5.SharedProps.Caption = "Build"
        PopupMenuTool5.SharedProps.Category = "Imported"
        ButtonTool47.InstanceProps.IsFirstInGroup = True
        ButtonTool50.InstanceProps.IsFirstInGroup = True
        ButtonTool53.InstanceProps.IsFirstInGroup = True
        PopupMenuTool5.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool45, ButtonTool46, ButtonTool47, ButtonTool48, ButtonTool49, ButtonTool50, ButtonTool51, ButtonTool52, ButtonTool53, ButtonTool54})
        Appearance22.Image = resources.GetObject("Appearance18.Image")
        ButtonTool55.SharedProps.AppearancesSmall.Appearance = Appearance22
        ButtonTool55.SharedProps.Caption = "Pre-compile"
        ButtonTool55.SharedProps.Category = "Imported"
        Appearance23.Image = resources.GetObject("Appearance19.Image")
        ButtonTool56.SharedProps.AppearancesSmall.Appearance = Appearance23
        ButtonTool56.SharedProps.Caption = "Executable"
        ButtonTool56.SharedProps.Category = "Imported"
        ButtonTool56.SharedProps.Shortcut = System.Windows.Forms.Shortcut.F5
        Appearance24.Image = resources.GetObject("Appearance20.Image")
        ButtonTool57.SharedProps.AppearancesSmall.Appearance = Appearance24
        ButtonTool57.SharedProps.Caption = "Component"
        ButtonTool57.SharedProps.Category = "Imported"
        Appearance25.Image = resources.GetObject("Appearance21.Image")
        ButtonTool58.SharedProps.AppearancesSmall.Appearance = Appearance25
        ButtonTool58.SharedProps.Caption = "Source Code"
        ButtonTool58.SharedProps.Category = "Imported"
        Appearance26.Image = resources.GetObject("Appearance22.Image")
        ButtonTool59.SharedProps.AppearancesSmall.Appearance = Appearance26
        ButtonTool59.SharedProps.Caption = "Execution Path"
        ButtonTool59.SharedProps.Category = "Imported"
        PopupMenuTool6.SharedProps.Caption = "Server"
        PopupMenuTool6.SharedProps.Category = "Imported"
        ButtonTool63.InstanceProps.IsFirstInGroup = True
        PopupMenuTool6.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool60, ButtonTool135, ButtonTool61, ButtonTool62, ButtonTool63})
        ButtonTool64.SharedProps.Caption = "Server Statistics"
        ButtonTool64.SharedProps.Category = "Imported"
        ButtonTool65.SharedProps.Caption = "Connect"
        ButtonTool65.SharedProps.Category = "Imported"
        PopupMenuTool7.SharedProps.Caption = "&Window"
        PopupMenuTool7.SharedProps.Category = "Imported"
        MdiWindowListTool1.InstanceProps.IsFirstInGroup = True
        PopupMenuTool7.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool66, ButtonTool67, MdiWindowListTool1})
        ButtonTool68.SharedProps.Caption = "Cascade"
        ButtonTool68.SharedProps.Category = "Imported"
        ButtonTool69.SharedProps.Caption = "Tile"
        ButtonTool69.SharedProps.Category = "Imported"
        MdiWindowListTool2.SharedProps.Caption = "Windows"
        MdiWindowListTool2.SharedProps.Category = "Imported"
        PopupMenuTool16.SharedProps.Caption = "&Help"
        PopupMenuTool16.SharedProps.Category = "Imported"
        ButtonTool72.InstanceProps.IsFirstInGroup = True
        ButtonTool74.InstanceProps.IsFirstInGroup = True
        ButtonTool75.InstanceProps.IsFirstInGroup = True
        PopupMenuTool16.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool70, ButtonTool71, ButtonTool72, ButtonTool73, ButtonTool74, ButtonTool75})
        ButtonTool76.SharedProps.Caption = "About"
        ButtonTool76.SharedProps.Category = "Imported"
        Appearance27.Image = resources.GetObject("Appearance23.Image")
        ButtonTool77.SharedProps.AppearancesSmall.Appearance = Appearance27
        ButtonTool77.SharedProps.Caption = "Job Control"
        ButtonTool77.SharedProps.Category = "Imported"
        Appearance28.Image = resources.GetObject("Appearance24.Image")
        ButtonTool78.SharedProps.AppearancesSmall.Appearance = Appearance28
        ButtonTool78.SharedProps.Caption = "References"
        ButtonTool78.SharedProps.Category = "Imported"
        Appearance29.Image = resources.GetObject("Appearance25.Image")
        ButtonTool79.SharedProps.AppearancesSmall.Appearance = Appearance29
        ButtonTool79.SharedProps.Caption = "Imports"
        ButtonTool79.SharedProps.Category = "Imported"
        ButtonTool80.SharedProps.Caption = "Backup Report"
        ButtonTool80.SharedProps.Category = "Imported"
        Appearance30.Image = resources.GetObject("Appearance26.Image")
        ButtonTool81.SharedProps.AppearancesSmall.Appearance = Appearance30
        ButtonTool81.SharedProps.Caption = "Toolbar"
        ButtonTool81.SharedProps.Category = "Imported"
        Appearance31.Image = resources.GetObject("Appearance27.Image")
        ButtonTool82.SharedProps.AppearancesSmall.Appearance = Appearance31
        ButtonTool82.SharedProps.Caption = "View Sample Data"
        ButtonTool82.SharedProps.Category = "Imported"
        Appearance32.Image = resources.GetObject("Appearance28.Image")
        ButtonTool83.SharedProps.AppearancesSmall.Appearance = Appearance32
        ButtonTool83.SharedProps.Caption = "Contents"
        ButtonTool83.SharedProps.Category = "Imported"
        Appearance33.Image = resources.GetObject("Appearance29.Image")
        ButtonTool84.SharedProps.AppearancesSmall.Appearance = Appearance33
        ButtonTool84.SharedProps.Caption = "Index"
        ButtonTool84.SharedProps.Category = "Imported"
        ButtonTool85.SharedProps.Caption = "Quick Start Guide"
        ButtonTool85.SharedProps.Category = "Imported"
        ButtonTool86.SharedProps.Caption = "ValtaTec Integration Studio Website"
        ButtonTool86.SharedProps.Category = "Imported"
        ButtonTool87.SharedProps.Caption = "Online Forums"
        ButtonTool87.SharedProps.Category = "Imported"
        Appearance34.Image = resources.GetObject("Appearance30.Image")
        ButtonTool88.SharedProps.AppearancesSmall.Appearance = Appearance34
        ButtonTool88.SharedProps.Caption = "Change Serial Number"
        ButtonTool88.SharedProps.Category = "Imported"
        ButtonTool89.SharedProps.Caption = "Startup Window"
        ButtonTool89.SharedProps.Category = "Imported"
        Appearance35.Image = resources.GetObject("Appearance31.Image")
        ButtonTool90.SharedProps.AppearancesSmall.Appearance = Appearance35
        ButtonTool90.SharedProps.Caption = "Package Job"
        ButtonTool90.SharedProps.Category = "Imported"
        Appearance36.Image = resources.GetObject("Appearance32.Image")
        ButtonTool91.SharedProps.AppearancesSmall.Appearance = Appearance36
        ButtonTool91.SharedProps.Caption = "Load Job Package"
        ButtonTool91.SharedProps.Category = "Imported"
        ButtonTool92.SharedProps.Caption = "PeldeVik Website"
        ButtonTool92.SharedProps.Category = "Imported"
        ButtonTool93.SharedProps.Caption = "EDI Schema Builder"
        ButtonTool93.SharedProps.Category = "Imported"
        ButtonTool94.SharedProps.Caption = "Job Documentation"
        ButtonTool94.SharedProps.Category = "Imported"
        ButtonTool94.SharedProps.Shortcut = System.Windows.Forms.Shortcut.F12
        ButtonTool95.SharedProps.Caption = "Job Maintenance"
        ButtonTool95.SharedProps.Category = "Imported"
        ButtonTool136.SharedProps.Caption = "Job Promotion"
        ButtonTool136.SharedProps.Category = "Imported"
        Appearance37.Image = resources.GetObject("Appearance33.Image")
        ButtonTool96.SharedProps.AppearancesSmall.Appearance = Appearance37
        ButtonTool96.SharedProps.Category = "ImportedTB"
        ButtonTool96.SharedProps.ToolTipText = "New Design"
        Appearance38.Image = resources.GetObject("Appearance34.Image")
        ButtonTool97.SharedProps.AppearancesSmall.Appearance = Appearance38
        ButtonTool97.SharedProps.Category = "ImportedTB"
        ButtonTool97.SharedProps.ToolTipText = "Open Design"
        Appearance39.Image = resources.GetObject("Appearance35.Image")
        ButtonTool98.SharedProps.AppearancesSmall.Appearance = Appearance39
        ButtonTool98.SharedProps.Category = "ImportedTB"
        ButtonTool98.SharedProps.ToolTipText = "Save Design"
        Appearance40.Image = resources.GetObject("Appearance36.Image")
        ButtonTool99.SharedProps.AppearancesSmall.Appearance = Appearance40
        ButtonTool99.SharedProps.Category = "ImportedTB"
        ButtonTool99.SharedProps.ToolTipText = "View Administrator"
        Appearance41.Image = resources.GetObject("Appearance37.Image")
        ButtonTool100.SharedProps.AppearancesSmall.Appearance = Appearance41
        ButtonTool100.SharedProps.Category = "ImportedTB"
        ButtonTool100.SharedProps.ToolTipText = "View Job Control"
        Appearance42.Image = resources.GetObject("Appearance38.Image")
        ButtonTool101.SharedProps.AppearancesSmall.Appearance = Appearance42
        ButtonTool101.SharedProps.Category = "ImportedTB"
        ButtonTool101.SharedProps.ToolTipText = "View Designer"
        Appearance43.Image = resources.GetObject("Appearance39.Image")
        StateButtonTool1.SharedProps.AppearancesSmall.Appearance = Appearance43
        Appearance44.BackColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(164, Byte), Integer))
        Appearance44.BackColor2 = System.Drawing.Color.White
        Appearance44.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        StateButtonTool1.SharedProps.AppearancesSmall.PressedAppearanceOnToolbar = Appearance44
        StateButtonTool1.SharedProps.Category = "ImportedTB"
        StateButtonTool1.SharedProps.ToolTipText = "Connector"
        Appearance45.Image = resources.GetObject("Appearance41.Image")
        StateButtonTool4.SharedProps.AppearancesSmall.Appearance = Appearance45
        Appearance46.BackColor = System.Drawing.Color.FromArgb(CType(CType(131, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(164, Byte), Integer))
        Appearance46.BackColor2 = System.Drawing.Color.White
        Appearance46.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        StateButtonTool4.SharedProps.AppearancesSmall.PressedAppearanceOnToolbar = Appearance46
        StateButtonTool4.SharedProps.Category = "ImportedTB"
        StateButtonTool4.SharedProps.ToolTipText = "Zoom"
        PopupMenuTool17.DropDownArrowStyle = Infragistics.Win.UltraWinToolbars.DropDownArrowStyle.Segmented
        Appearance47.Image = resources.GetObject("Appearance43.Image")
        PopupMenuTool17.SharedProps.AppearancesSmall.Appearance = Appearance47
        PopupMenuTool17.SharedProps.Category = "ImportedTB"
        PopupMenuTool17.SharedProps.ToolTipText = "Snap to grid size"
        PopupMenuTool17.SharedProps.Visible = False
        PopupMenuTool17.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool102, ButtonTool103, ButtonTool104, ButtonTool105, ButtonTool106, ButtonTool107, ButtonTool108, ButtonTool109, ButtonTool110, ButtonTool111})
        Appearance48.Image = resources.GetObject("Appearance44.Image")
        ButtonTool112.SharedProps.AppearancesSmall.Appearance = Appearance48
        ButtonTool112.SharedProps.Category = "ImportedTB"
        ButtonTool112.SharedProps.ToolTipText = "Show Properties"
        Appearance49.Image = resources.GetObject("Appearance45.Image")
        ButtonTool113.SharedProps.AppearancesSmall.Appearance = Appearance49
        ButtonTool113.SharedProps.Category = "ImportedTB"
        ButtonTool113.SharedProps.ToolTipText = "View Toolbar"
        Appearance50.Image = resources.GetObject("Appearance46.Image")
        ButtonTool114.SharedProps.AppearancesSmall.Appearance = Appearance50
        ButtonTool114.SharedProps.Category = "ImportedTB"
        ButtonTool114.SharedProps.ToolTipText = "Pre-compile"
        Appearance53.Image = resources.GetObject("Appearance47.Image")
        ButtonTool115.SharedProps.AppearancesSmall.Appearance = Appearance53
        ButtonTool115.SharedProps.Category = "ImportedTB"
        ButtonTool115.SharedProps.ToolTipText = "Build Executable"
        Appearance58.Image = resources.GetObject("Appearance48.Image")
        ButtonTool116.SharedProps.AppearancesSmall.Appearance = Appearance58
        ButtonTool116.SharedProps.Category = "ImportedTB"
        ButtonTool116.SharedProps.ToolTipText = "Build Component"
        Appearance59.Image = resources.GetObject("Appearance49.Image")
        ButtonTool117.SharedProps.AppearancesSmall.Appearance = Appearance59
        ButtonTool117.SharedProps.Category = "ImportedTB"
        ButtonTool117.SharedProps.ToolTipText = "Build Source code"
        Appearance60.Image = resources.GetObject("Appearance50.Image")
        ButtonTool118.SharedProps.AppearancesSmall.Appearance = Appearance60
        ButtonTool118.SharedProps.Category = "ImportedTB"
        ButtonTool118.SharedProps.ToolTipText = "Show Execution Path"
        Appearance61.Image = resources.GetObject("Appearance51.Image")
        ButtonTool119.SharedProps.AppearancesSmall.Appearance = Appearance61
        ButtonTool119.SharedProps.Category = "ImportedTB"
        ButtonTool119.SharedProps.ToolTipText = "References"
        Appearance62.Image = resources.GetObject("Appearance52.Image")
        ButtonTool120.SharedProps.AppearancesSmall.Appearance = Appearance62
        ButtonTool120.SharedProps.Category = "ImportedTB"
        ButtonTool120.SharedProps.ToolTipText = "Imports"
        Appearance63.Image = resources.GetObject("Appearance53.Image")
        ButtonTool121.SharedProps.AppearancesSmall.Appearance = Appearance63
        ButtonTool121.SharedProps.Category = "ImportedTB"
        ButtonTool121.SharedProps.ToolTipText = "View Sample Data for the currently selected Design Object"
        ButtonTool122.SharedProps.Caption = "10"
        ButtonTool122.SharedProps.Category = "ImportedTB"
        ButtonTool123.SharedProps.Caption = "20"
        ButtonTool123.SharedProps.Category = "ImportedTB"
        ButtonTool124.SharedProps.Caption = "30"
        ButtonTool124.SharedProps.Category = "ImportedTB"
        ButtonTool125.SharedProps.Caption = "40"
        ButtonTool125.SharedProps.Category = "ImportedTB"
        ButtonTool126.SharedProps.Caption = "50"
        ButtonTool126.SharedProps.Category = "ImportedTB"
        ButtonTool127.SharedProps.Caption = "60"
        ButtonTool127.SharedProps.Category = "ImportedTB"
        ButtonTool128.SharedProps.Caption = "80"
        ButtonTool128.SharedProps.Category = "ImportedTB"
        ButtonTool129.SharedProps.Caption = "90"
        ButtonTool129.SharedProps.Category = "ImportedTB"
        ButtonTool130.SharedProps.Caption = "100"
        ButtonTool130.SharedProps.Category = "ImportedTB"
        ButtonTool131.SharedProps.Caption = "70"
        ButtonTool131.SharedProps.Category = "ImportedTB"
        Appearance64.Image = resources.GetObject("Appearance54.Image")
        ButtonTool132.SharedProps.AppearancesSmall.Appearance = Appearance64
        ButtonTool132.SharedProps.Caption = "Job Sequence"
        ButtonTool132.SharedProps.Category = "Imported"
        PopupMenuTool18.SharedProps.Caption = "New"
        PopupMenuTool18.SharedProps.Category = "Imported"
        PopupMenuTool18.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {ButtonTool133, ButtonTool134})
        Me.UltraToolbarsManager1.Tools.AddRange(New Infragistics.Win.UltraWinToolbars.ToolBase() {PopupMenuTool2, ButtonTool26, ButtonTool27, ButtonTool28, ButtonTool29, ButtonTool30, ButtonTool31, ButtonTool32, ButtonTool33, PopupMenuTool3, PopupMenuTool4, ButtonTool42, ButtonTool43, ButtonTool44, PopupMenuTool5, ButtonTool55, ButtonTool56, ButtonTool57, ButtonTool58, ButtonTool59, PopupMenuTool6, ButtonTool64, ButtonTool65, PopupMenuTool7, ButtonTool68, ButtonTool69, MdiWindowListTool2, PopupMenuTool16, ButtonTool76, ButtonTool77, ButtonTool78, ButtonTool79, ButtonTool80, ButtonTool81, ButtonTool82, ButtonTool83, ButtonTool84, ButtonTool85, ButtonTool86, ButtonTool87, ButtonTool88, ButtonTool89, ButtonTool90, ButtonTool91, ButtonTool92, ButtonTool93, ButtonTool94, ButtonTool95, ButtonTool96, ButtonTool97, ButtonTool98, ButtonTool99, ButtonTool100, ButtonTool101, StateButtonTool1, StateButtonTool4, PopupMenuTool17, ButtonTool112, ButtonTool113, ButtonTool114, ButtonTool115, ButtonTool116, ButtonTool117, ButtonTool118, ButtonTool119, ButtonTool120, ButtonTool121, ButtonTool122, ButtonTool123, ButtonTool124, ButtonTool125, ButtonTool126, ButtonTool127, ButtonTool128, ButtonTool129, ButtonTool130, ButtonTool131, ButtonTool132, PopupMenuTool18, ButtonTool136})
        '
        '_MainForm_Toolbars_Dock_Area_Bottom
        '
        Me._MainForm_Toolbars_Dock_Area_Bottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me._MainForm_Toolbars_Dock_Area_Bottom.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Bottom
        Me._MainForm_Toolbars_Dock_Area_Bottom.ForeColor = System.Drawing.SystemColors.ControlText
        Me._MainForm_Toolbars_Dock_Area_Bottom.Location = New System.Drawing.Point(0, 479)
        Me._MainForm_Toolbars_Dock_Area_Bottom.Name = "_MainForm_Toolbars_Dock_Area_Bottom"
        Me._MainForm_Toolbars_Dock_Area_Bottom.Size = New System.Drawing.Size(698, 0)
        Me._MainForm_Toolbars_Dock_Area_Bottom.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_MainForm_Toolbars_Dock_Area_Left
        '
        Me._MainForm_Toolbars_Dock_Area_Left.BackColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me._MainForm_Toolbars_Dock_Area_Left.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Left
        Me._MainForm_Toolbars_Dock_Area_Left.ForeColor = System.Drawing.SystemColors.ControlText
        Me._MainForm_Toolbars_Dock_Area_Left.Location = New System.Drawing.Point(0, 58)
        Me._MainForm_Toolbars_Dock_Area_Left.Name = "_MainForm_Toolbars_Dock_Area_Left"
        Me._MainForm_Toolbars_Dock_Area_Left.Size = New System.Drawing.Size(0, 421)
        Me._MainForm_Toolbars_Dock_Area_Left.ToolbarsManager = Me.UltraToolbarsManager1
        '
        '_MainForm_Toolbars_Dock_Area_Right
        '
        Me._MainForm_Toolbars_Dock_Area_Right.BackColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me._MainForm_Toolbars_Dock_Area_Right.DockedPosition = Infragistics.Win.UltraWinToolbars.DockedPosition.Right
        Me._MainForm_Toolbars_Dock_Area_Right.ForeColor = System.Drawing.SystemColors.ControlText
        Me._MainForm_Toolbars_Dock_Area_Right.Location = New System.Drawing.Point(698, 58)
        Me._MainForm_Toolbars_Dock_Area_Right.Name = "_MainForm_Toolbars_Dock_Area_Right"
        Me._MainForm_Toolbars_Dock_Area_Right.Size = New System.Drawing.Size(0, 421)
        Me._MainForm_Toolbars_Dock_Area_Right.ToolbarsManager = Me.UltraToolbarsManager1
        '
        'UltraDockManager1
        '
        Me.UltraDockManager1.AllowDrop = False
        Me.UltraDockManager1.AutoHideDelay = 1000
        Me.UltraDockManager1.BorderStyleSplitterBars = Infragistics.Win.UIElementBorderStyle.RaisedSoft
        Me.UltraDockManager1.BorderStyleUnpinnedTabArea = Infragistics.Win.UIElementBorderStyle.RaisedSoft
        Me.UltraDockManager1.CaptionButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton
        Me.UltraDockManager1.CaptionStyle = Infragistics.Win.UltraWinDock.CaptionStyle.Small
        Appearance65.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance65.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance65.TextHAlign = Infragistics.Win.HAlign.Center
        Me.UltraDockManager1.DefaultPaneSettings.ActiveCaptionAppearance = Appearance65
        Appearance66.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance66.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Me.UltraDockManager1.DefaultPaneSettings.CaptionAppearance = Appearance66
        DockableControlPane1.Control = Me.UltraListBar1
        DockableControlPane1.OriginalControlBounds = New System.Drawing.Rectangle(16, 72, 120, 256)
        Appearance67.BackColor = System.Drawing.Color.White
        Appearance67.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance67.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        DockableControlPane1.Settings.ActiveCaptionAppearance = Appearance67
        Appearance69.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance69.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        DockableControlPane1.Settings.ActivePaneAppearance = Appearance69
        Appearance10.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        DockableControlPane1.Settings.ActiveSlidingGroupAppearance = Appearance10
        Appearance11.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance11.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        DockableControlPane1.Settings.ActiveTabAppearance = Appearance11
        DockableControlPane1.Settings.AllowClose = Infragistics.Win.DefaultableBoolean.[True]
        Appearance12.BackColor = System.Drawing.Color.White
        Appearance12.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance12.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance12.TextHAlign = Infragistics.Win.HAlign.Center
        DockableControlPane1.Settings.Appearance = Appearance12
        Appearance2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        DockableControlPane1.Settings.HotTrackingCaptionAppearance = Appearance2
        Appearance14.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        DockableControlPane1.Settings.HotTrackingSlidingGroupAppearance = Appearance14
        Appearance15.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance15.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        DockableControlPane1.Settings.HotTrackingTabAppearance = Appearance15
        Appearance17.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        DockableControlPane1.Settings.PaneAppearance = Appearance17
        Appearance18.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance18.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        DockableControlPane1.Settings.SlidingGroupAppearance = Appearance18
        Appearance19.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        DockableControlPane1.Settings.TabAppearance = Appearance19
        DockableControlPane1.Size = New System.Drawing.Size(100, 100)
        DockableControlPane1.Text = "Toolbar"
        DockableWindow1_DockAreaPane1.Panes.AddRange(New Infragistics.Win.UltraWinDock.DockablePaneBase() {DockableControlPane1})
        Appearance68.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(200, Byte), Integer))
        Appearance68.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        DockableWindow1_DockAreaPane1.Settings.ActiveCaptionAppearance = Appearance68
        DockableWindow1_DockAreaPane1.Size = New System.Drawing.Size(113, 421)
        DockAreaPane2.FloatingLocation = New System.Drawing.Point(40, 241)
        DockAreaPane2.Size = New System.Drawing.Size(92, 437)
        Me.UltraDockManager1.DockAreas.AddRange(New Infragistics.Win.UltraWinDock.DockAreaPane() {DockableWindow1_DockAreaPane1, DockAreaPane2})
        Me.UltraDockManager1.HostControl = Me
        '
        '_MainFormUnpinnedTabAreaLeft
        '
        Me._MainFormUnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me._MainFormUnpinnedTabAreaLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._MainFormUnpinnedTabAreaLeft.Location = New System.Drawing.Point(0, 58)
        Me._MainFormUnpinnedTabAreaLeft.Name = "_MainFormUnpinnedTabAreaLeft"
        Me._MainFormUnpinnedTabAreaLeft.Owner = Me.UltraDockManager1
        Me._MainFormUnpinnedTabAreaLeft.Size = New System.Drawing.Size(0, 421)
        Me._MainFormUnpinnedTabAreaLeft.TabIndex = 6
        '
        '_MainFormUnpinnedTabAreaRight
        '
        Me._MainFormUnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right
        Me._MainFormUnpinnedTabAreaRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._MainFormUnpinnedTabAreaRight.Location = New System.Drawing.Point(698, 58)
        Me._MainFormUnpinnedTabAreaRight.Name = "_MainFormUnpinnedTabAreaRight"
        Me._MainFormUnpinnedTabAreaRight.Owner = Me.UltraDockManager1
        Me._MainFormUnpinnedTabAreaRight.Size = New System.Drawing.Size(0, 421)
        Me._MainFormUnpinnedTabAreaRight.TabIndex = 7
        '
        '_MainFormUnpinnedTabAreaTop
        '
        Me._MainFormUnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top
        Me._MainFormUnpinnedTabAreaTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._MainFormUnpinnedTabAreaTop.Location = New System.Drawing.Point(0, 58)
        Me._MainFormUnpinnedTabAreaTop.Name = "_MainFormUnpinnedTabAreaTop"
        Me._MainFormUnpinnedTabAreaTop.Owner = Me.UltraDockManager1
        Me._MainFormUnpinnedTabAreaTop.Size = New System.Drawing.Size(698, 0)
        Me._MainFormUnpinnedTabAreaTop.TabIndex = 8
        '
        '_MainFormUnpinnedTabAreaBottom
        '
        Me._MainFormUnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._MainFormUnpinnedTabAreaBottom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._MainFormUnpinnedTabAreaBottom.Location = New System.Drawing.Point(0, 479)
        Me._MainFormUnpinnedTabAreaBottom.Name = "_MainFormUnpinnedTabAreaBottom"
        Me._MainFormUnpinnedTabAreaBottom.Owner = Me.UltraDockManager1
        Me._MainFormUnpinnedTabAreaBottom.Size = New System.Drawing.Size(698, 0)
        Me._MainFormUnpinnedTabAreaBottom.TabIndex = 9
        '
        '_MainFormAutoHideControl
        '
        Me._MainFormAutoHideControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._MainFormAutoHideControl.Location = New System.Drawing.Point(0, 53)
        Me._MainFormAutoHideControl.Name = "_MainFormAutoHideControl"
        Me._MainFormAutoHideControl.Owner = Me.UltraDockManager1
        Me._MainFormAutoHideControl.Size = New System.Drawing.Size(134, 440)
        Me._MainFormAutoHideControl.TabIndex = 10
        '
        'validateSignonTimer
        '
        Me.validateSignonTimer.Interval = 1000
        '
        'DockableWindow1
        '
        Me.DockableWindow1.Controls.Add(Me.UltraListBar1)
        Me.DockableWindow1.Location = New System.Drawing.Point(0, 0)
        Me.DockableWindow1.Name = "DockableWindow1"
        Me.DockableWindow1.Owner = Me.UltraDockManager1
        Me.DockableWindow1.Size = New System.Drawing.Size(113, 421)
        Me.DockableWindow1.TabIndex = 0
        '
        'HelpWindowTimer
        '
        Me.HelpWindowTimer.Interval = 500
        '
        'metadataTimer
        '
        Me.metadataTimer.Interval = 300
        '
        'WindowDockingArea2
        '
        Me.WindowDockingArea2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WindowDockingArea2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea2.Location = New System.Drawing.Point(4, 4)
        Me.WindowDockingArea2.Name = "WindowDockingArea2"
        Me.WindowDockingArea2.Owner = Me.UltraDockManager1
        Me.WindowDockingArea2.Size = New System.Drawing.Size(92, 437)
        Me.WindowDockingArea2.TabIndex = 0
        '
        'WindowDockingArea1
        '
        Me.WindowDockingArea1.Controls.Add(Me.DockableWindow1)
        Me.WindowDockingArea1.Dock = System.Windows.Forms.DockStyle.Left
        Me.WindowDockingArea1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WindowDockingArea1.Location = New System.Drawing.Point(0, 58)
        Me.WindowDockingArea1.Name = "WindowDockingArea1"
        Me.WindowDockingArea1.Owner = Me.UltraDockManager1
        Me.WindowDockingArea1.Size = New System.Drawing.Size(118, 421)
        Me.WindowDockingArea1.TabIndex = 27
        '
        'MainForm
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(698, 503)
        Me.Controls.Add(Me._MainFormAutoHideControl)
        Me.Controls.Add(Me.WindowDockingArea1)
        Me.Controls.Add(Me._MainFormUnpinnedTabAreaTop)
        Me.Controls.Add(Me._MainFormUnpinnedTabAreaBottom)
        Me.Controls.Add(Me._MainFormUnpinnedTabAreaLeft)
        Me.Controls.Add(Me._MainFormUnpinnedTabAreaRight)
        Me.Controls.Add(Me._MainForm_Toolbars_Dock_Area_Left)
        Me.Controls.Add(Me._MainForm_Toolbars_Dock_Area_Right)
        Me.Controls.Add(Me._MainForm_Toolbars_Dock_Area_Top)
        Me.Controls.Add(Me._MainForm_Toolbars_Dock_Area_Bottom)
        Me.Controls.Add(Me.MainStatusBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Name = "MainForm"
        Me.Text = CType(AppSettings.GetValue("MainForm.Text", GetType(System.String)), String)
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.sbServerStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbCurrentUser, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbClientTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraToolbarsManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraDockManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DockableWindow1.ResumeLayout(False)
        Me.WindowDockingArea1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
