' Declares the state and controls of a Windows Forms wizard whose pages cover database connection
' details, options, output choice, field mapping and table creation. It also handles the form's
' construction and disposal. The constructor builds the designer controls first and only then
' stores the passed document and join string. Disposal releases the designer's component container
' before the base form cleans up. The remaining working fields are declared but not assigned here.
Imports PelreTo.CRHash
Imports PelreTo.BradaVex
Imports PelreTo.CRFs
Imports PelreTo.CRFs.CRStructure
Imports PelreTo.CRText
Imports PelreTo.CRFusion

Imports VisTools.FieldProperties
Imports VisTools.WizUtil
Imports VBTextToFields.DelimitedFields
Imports Wizard
Imports ErpInfo

Namespace AldaZo
Partial Public Class CreateTableWizard
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Refers to the same document object the caller passed in, so changes made through this field
    ''' are visible to the caller.
    ''' </summary>
    Private xDoc As XDocument
    Private pCurJoin As String
    Private m_FsGrid As FsGrid
    Private m_SelectedObject As CRObjectIcon
    Private m_DbTypes As DBTypeMappingFunctions

    ''' <summary>
    ''' Starts at zero until assigned.
    ''' </summary>
    Private m_InputTableCount As Integer



    ''' <summary>
    ''' Starts at the first member of StatusTypes (value zero) until assigned.
    ''' </summary>
    Private m_Status As StatusTypes

    Private m_CancelClose As Boolean
    Private m_OrigFs As CRFileStructure

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls; assigning a new control to one of
    ''' these fields moves those handlers to it.
    ''' </summary>
    Friend WithEvents Wizard1 As VIS.Gui.Wizard.Wizard
    Friend WithEvents Header1 As VIS.Gui.Wizard.Header
    Friend WithEvents DBInfo As VIS.Gui.Wizard.WizardPage
    Friend WithEvents Options As VIS.Gui.Wizard.WizardPage
    Friend WithEvents txtOtherConnectStringParams As System.Windows.Forms.TextBox
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents txtCatalog As System.Windows.Forms.TextBox
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents lblCatalog As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblSelectDataSource As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnExcel As System.Windows.Forms.Button
    Friend WithEvents chkDropTable As System.Windows.Forms.CheckBox
    Friend WithEvents WhichOutput As VIS.Gui.Wizard.WizardPage
    Friend WithEvents FieldMapping As VIS.Gui.Wizard.WizardPage
    Friend WithEvents CreateTable As VIS.Gui.Wizard.WizardPage
    Friend WithEvents cboDBType As System.Windows.Forms.ComboBox
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents txtTableName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnGenerateStatement As System.Windows.Forms.Button
    Friend WithEvents btnExecuteNow As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkRunEveryJobRun As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvSelectObject As System.Windows.Forms.ListView
    Friend WithEvents TreeColumns As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents pnlColumnLayout As System.Windows.Forms.Panel
    Friend WithEvents txtSQL As System.Windows.Forms.TextBox
    Friend WithEvents pnlToolbar As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cboDSNList As System.Windows.Forms.TextBox
    Friend WithEvents btnDSNList As System.Windows.Forms.Button
    Friend WithEvents btnMoveAll As System.Windows.Forms.Button
    Friend WithEvents btnColumnOrdering As System.Windows.Forms.Button
    Friend WithEvents btnClearGrid As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAutomap As System.Windows.Forms.CheckBox
    Friend WithEvents chkOverwrite As System.Windows.Forms.CheckBox
    Friend WithEvents lblPROVMessage As System.Windows.Forms.Label
    Friend WithEvents btnSelectFilename As System.Windows.Forms.Button
    Friend WithEvents lblTableName As System.Windows.Forms.Label

    ''' <summary>
    ''' ByRef has no effect on sharing here because XDocument is a reference type, and this
    ''' constructor never reassigns pDoc.
    ''' </summary>
    Public Sub New(ByRef pDoc As XDocument, ByVal CurJoin As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Assigned after InitializeComponent, so any handler that fires while the controls are
        ' being built still sees xDoc and pCurJoin as Nothing.
        xDoc = pDoc
        pCurJoin = CurJoin

    End Sub 'New

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, not on the finalizer path
        ' where disposing is False.
        If disposing Then
            ' components can be Nothing when no designer component needed a container.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whether or not disposing is True, so the base form always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
