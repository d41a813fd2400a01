' Declares the application's main window as a partial form: designer-created toolbar, docking,
' status bar, timer and image-list fields, three toolbar group constants, private state fields,
' and the shared Main entry point. Main creates one instance and hands it to the Windows Forms
' message loop. Construction runs the base form constructor and then InitializeComponent, which
' assigns the WithEvents fields. Dispose releases the component container before the base form.
Option Strict Off
Option Explicit On
Imports System.Threading
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports System.Collections.Generic

Imports CRFs.Core.IResource
Imports CRFs.Core.IService


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        ' MyBase.New must be the first statement of a Visual Basic constructor, so the base Form
        ' is ready before InitializeComponent adds controls to it.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call (disposing True); on
        ' the finalizer path they are left alone because they may already be finalized.
        If disposing Then
            ' The container can be Nothing when no components were created, so it is checked
            ' before use.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base Form's cleanup runs on both paths, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainStatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents sbServerStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbTime As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents tbImages As System.Windows.Forms.ImageList
    Friend WithEvents TimeTimer As System.Windows.Forms.Timer
    '''''''''''''''''ultratoolbar manager --does gradient background for toolbar
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraToolbarsManager1 As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraDockManager1 As Infragistics.Win.UltraWinDock.UltraDockManager
    Friend WithEvents _MainFormUnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _MainFormUnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _MainFormUnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _MainFormUnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Friend WithEvents _MainFormAutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents UltraListBar1 As Infragistics.Win.UltraWinListBar.UltraListBar
    Friend WithEvents sbClientTime As System.Windows.Forms.StatusBarPanel
    Friend WithEvents validateSignonTimer As System.Windows.Forms.Timer
#Disable Warning BC40000 ' Type or member is obsolete
    Friend WithEvents DockableWindow1 As Infragistics.Win.UltraWinDock.DockableWindow
#Enable Warning BC40000 ' Type or member is obsolete
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents sbCurrentUser As System.Windows.Forms.StatusBarPanel
    Friend WithEvents HelpWindowTimer As System.Windows.Forms.Timer
    Friend WithEvents metadataTimer As System.Windows.Forms.Timer
    Friend WithEvents WindowDockingArea2 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Friend WithEvents WindowDockingArea1 As Infragistics.Win.UltraWinDock.WindowDockingArea
    ''' <summary>
    ''' Unlike the designer fields, fDesigner is Private, but WithEvents still lets methods of this
    ''' class handle its events with Handles clauses.
    ''' </summary>
    Private WithEvents fDesigner As XFormDoc
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents StartupLogonTimer As System.Windows.Forms.Timer

#End Region

    ''' <summary>
    ''' The three group constants hold the distinct consecutive values 0, 1 and 2.
    ''' </summary>
    Private Const TOOLBAR_SEQUENCE_GROUP As Integer = 0
    Private Const TOOLBAR_PROCESS_GROUP As Integer = 1
    Private Const TOOLBAR_DATA_GROUP As Integer = 2

    ''' <summary>
    ''' A mutable field despite its constant-style name; it starts as Nothing until assigned.
    ''' </summary>
    Private NO_CONNECTION_MESSAGE As String
    Private fAdmin As Admin
    Private ClientInfoSent As Boolean
    Private NumTicks As Long
    Private m_SendAndWait As PelreTo.PririRia.CRSendAndWait


    ''' <summary>
    ''' These Boolean fields start as False, and the Short and Long counters below start at 0.
    ''' </summary>
    Private NoServerResponse As Boolean
    Private m_Reconnecting As Boolean
    Private m_CurrentItem As String

    Private m_Progress As XDoc.AldaZo.CoolProgressHost
    Private fJobControl As JobControlForm
    Private m_ForceReconnect As Boolean
    Private m_NumSignonTries As Short
    Private m_SignOnState As SignonStates
    Private WebConnectionThread As System.Threading.Thread

    ''' <summary>
    ''' Windows Forms requires a single-threaded apartment on the UI thread. Application.Run blocks
    ''' until the new MainForm closes, then Main returns and the process ends.
    ''' </summary>
    <System.STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New MainForm())
    End Sub


End Class
