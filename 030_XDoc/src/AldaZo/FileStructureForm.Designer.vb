Imports PelreTo.PririRia
Imports Infragistics.Win.UltraWinGrid
Imports CRFs.CRStructure

Namespace AldaZo
Partial Public Class FileStructureForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

  Private m_FsGrid As FsGrid

  Private ptrCRObjectIcon As Object
  Dim tmpFs As New CRFileStructure
  Private LeavingViaButtons As Boolean
  Private m_Return As Boolean
  Private MyConnection As SmartConnection
  Private ServerWaitTime As Integer
  Private m_RepositorySelectedItem As String
  Private m_CurrentRoles As ArrayList
  Private HelpPath As String
  Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
  Private VBKeywords As Hashtable
  Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
  Friend WithEvents tpColumnLayout As System.Windows.Forms.TabPage
  Friend WithEvents MainPanel As System.Windows.Forms.Panel
  Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
  Friend WithEvents ListBar As Infragistics.Win.UltraWinListBar.UltraListBar
  Friend WithEvents tpExtendedProperties As System.Windows.Forms.TabPage
  Friend WithEvents Properties As DevExpress.XtraVerticalGrid.PropertyGridControl
  Friend WithEvents UltraGridExcelExporter1 As Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
  Friend WithEvents Panel6 As System.Windows.Forms.Panel
  Friend WithEvents Panel5 As System.Windows.Forms.Panel
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents lblHelp As System.Windows.Forms.Label
  Friend WithEvents SplitterControl1 As DevExpress.XtraEditors.SplitterControl
  Friend WithEvents PropertyDescriptionControl1 As DevExpress.XtraVerticalGrid.PropertyDescriptionControl
  Private Const ISENABLED As Integer = &H0

  Public Sub New(ByRef CRObjectIcon As Object, ByVal UserRoles As ArrayList)
    InitializeComponent()
    ptrCRObjectIcon = CRObjectIcon
    MyConnection = CType(CRObjectIcon, CRObjectIcon).XDocument.ConnectionPointer
    ServerWaitTime = CType(CRObjectIcon, CRObjectIcon).XDocument.ServerWaitTime
    m_CurrentRoles = UserRoles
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
  Private components As System.ComponentModel.IContainer

  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
  Friend WithEvents Panel2 As System.Windows.Forms.Panel
  Friend WithEvents lblObjectName As System.Windows.Forms.Label
  Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
  Friend WithEvents lblNonEditableNote As System.Windows.Forms.Label
  Friend WithEvents ToolsPanel As System.Windows.Forms.Panel
  Friend WithEvents Panel3 As System.Windows.Forms.Panel
  Friend WithEvents Panel4 As System.Windows.Forms.Panel

#End Region

End Class
End Namespace
