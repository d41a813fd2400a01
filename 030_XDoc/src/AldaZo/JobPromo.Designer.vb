Imports System.ComponentModel

Namespace AldaZo
Partial Class JobPromo
    Inherits System.Windows.Forms.Form

    Private l_ServerConnection As PelreTo.PririRia.SmartConnection
    Private l_ClientInfoSent As Boolean
    Private l_NumTicks As Integer
    Private l_NoServerResponse As Boolean
    Private l_SendAndWait As PelreTo.PririRia.CRSendAndWait
    Private l_ValidConnection As Boolean
    Private l_JustIn As Boolean
    Private l_AppDomains() As LanraTor.LanraTor.CRApplicationDomain
    Private l_ClientDNSName As String
    Private l_ClientIPAddress As String
    Private l_ServerIP As String
    Private l_ServerPort As String
    Private l_User As String
    Private l_Pwd As String
    Private l_SignOnState As SignonStates
    Private r_ServerConnection As PelreTo.PririRia.SmartConnection
    Private r_ClientInfoSent As Boolean
    Private r_NumTicks As Integer
    Private r_NoServerResponse As Boolean
    Private r_SendAndWait As PelreTo.PririRia.CRSendAndWait
    Private r_ValidConnection As Boolean
    Private r_JustIn As Boolean
    Private r_AppDomains() As LanraTor.LanraTor.CRApplicationDomain
    Private r_ClientDNSName As String
    Private r_ClientIPAddress As String
    Private r_ServerIP As String
    Private r_ServerPort As String
    Private r_User As String
    Private r_Pwd As String
    Private r_SignOnState As SignonStates
    Private ThePath As String
    Friend WithEvents TreeListImages As ImageList
    Private ServerWaitTime As Integer

    Public Sub New(ByVal ServerIP As String, ByVal Port As String, ByVal User As String, ByVal Pwd As String, ByVal WaitTime As Integer)
        InitializeComponent()
        l_ServerIP = ServerIP
        l_ServerPort = Port
        l_User = User
        l_Pwd = Pwd
        ServerWaitTime = WaitTime
    End Sub

    Public Sub New()
        InitializeComponent()
        l_ServerIP = ""
        l_ServerPort = "7570"
        l_User = ""
        l_Pwd = ""
        ServerWaitTime = 30
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As IContainer
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents btnHelp As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Splitter1 As Splitter
    Friend WithEvents btnClose As Button
    Friend WithEvents pnlLeftTop As Panel
    Friend WithEvents pnlMiddle As Panel
    Friend WithEvents pnlRightTop As Panel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents lblStatus As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents lblServerLeft As Label
    Friend WithEvents btnMoveLeft As Label
    Friend WithEvents btnMoveRight As Label
    Friend WithEvents ImageListButtons As ImageList
    Friend WithEvents Progress As ProgressBar
    Friend WithEvents btnRightConnect As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents btnLeftConnect As Label
    Friend WithEvents lsTimer1 As Timer
    Friend WithEvents cboAppDomainsLeft As ComboBox
    Friend WithEvents cboAppDomainsRight As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Panel7 As Panel
    Friend WithEvents Panel8 As Panel
    Friend WithEvents Panel9 As Panel
    Friend WithEvents Panel10 As Panel
    Friend WithEvents Panel11 As Panel
    Friend WithEvents Panel12 As Panel
    Friend WithEvents Panel13 As Panel
    Friend WithEvents Panel14 As Panel
    Friend WithEvents Panel15 As Panel
    Friend WithEvents Panel16 As Panel
    Friend WithEvents Panel17 As Panel
    Friend WithEvents Panel18 As Panel
    Friend WithEvents Panel19 As Panel
    Friend WithEvents Panel20 As Panel
    Friend WithEvents Panel21 As Panel
    Friend WithEvents btnRefreshLeft As Label
    Friend WithEvents btnRefreshRight As Label
    Friend WithEvents pnlLeftTree As Panel
    Friend WithEvents pnlRightTree As Panel
    Friend WithEvents rsTimer1 As Timer
    Friend WithEvents lblServerRight As Label
    Friend WithEvents RightTree As LanraTor.CRMultiSelectTreeView
    Friend WithEvents LeftTree As LanraTor.CRMultiSelectTreeView
    Friend WithEvents ContextMenuLeft As ContextMenu
    Friend WithEvents mnuNewFolderLeft As MenuItem
    Friend WithEvents newRefreshLeft As MenuItem
    Friend WithEvents MenuItem3 As MenuItem
    Friend WithEvents mnuMoveRight As MenuItem
    Friend WithEvents MenuItem5 As MenuItem
    Friend WithEvents mnuDeleteFolderOrJobLeft As MenuItem
    Friend WithEvents MenuItem1 As MenuItem
    Friend WithEvents mnuConnectLeft As MenuItem
    Friend WithEvents ContextMenuRight As ContextMenu
    Friend WithEvents mnuNewFolderRight As MenuItem
    Friend WithEvents mnuRefreshRight As MenuItem
    Friend WithEvents MenuItem6 As MenuItem
    Friend WithEvents mnuMoveToLeft As MenuItem
    Friend WithEvents MenuItem8 As MenuItem
    Friend WithEvents mnuConnectRight As MenuItem
    Friend WithEvents MenuItem10 As MenuItem
    Friend WithEvents mnuDeleteFolderOrJobRight As MenuItem
    Friend WithEvents btnViewDifferences As Label
End Class
End Namespace
