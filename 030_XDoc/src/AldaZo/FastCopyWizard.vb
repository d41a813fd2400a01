' A Windows Forms wizard that sets up the source and destination of a fast-copy object. The
' constructor reads the object's current source and destination and decides, from each one's
' runtime type, whether the wizard is editing an existing connection or creating a new one. It
' stores that decision and the matching data type name in public fields for the rest of the class
' to read. A missing source or destination is replaced with a blank CRObjectIcon, so from then on
' both are non-null.
Imports XDoc.CRThreading
Imports XDoc.iFlowDesktop
Imports IflowObjects.IFlowExpressionTypes
Imports XDoc.iFlowDesktop.Interface
Imports XDoc.AldaZo.FastCopyCRObjectIcon.FastCopySettings
Imports XDoc.AldaZo.AldaZo.AldaZoSettings
Imports XDoc.AldaZo.CRField
Namespace AldaZo
Partial Public Class FastCopyWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the same instance the caller passed in, so any change the wizard makes to SourceObject
    ''' or DestinationObject is also seen by the caller.
    ''' </summary>
    Public FastCopyObject As FastCopyCRObjectIcon

    ''' <summary>
    ''' Set only when the source is one of the recognised types; it then holds that source's
    ''' DataType as text, otherwise it stays Nothing.
    ''' </summary>
    Public SelectedSource As String
    ''' <summary>
    ''' Set only when the destination is one of the recognised destination types, using the
    ''' destination's DataType as text; otherwise it stays Nothing.
    ''' </summary>
    Public SelectedDest As String
    Public SourceTextBestGuessFs As CRFs.CRStructure.CRFileStructure
    Public SourceFsGrid As FsGrid
    Public DestFsGrid As FsGrid
    ''' <summary>
    ''' EditObject when the source was one of the recognised types, NewObject in every other case,
    ''' including a missing source.
    ''' </summary>
    Public SourceEditType As EditTypes
    ''' <summary>
    ''' Worked out like SourceEditType, but against the shorter list of destination types.
    ''' </summary>
    Public DestinationEditType As EditTypes

    Public Status As Boolean

    ''' <summary>
    ''' May still be Nothing when the form is disposed, which is why Dispose checks it before use.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Header1 As VIS.Gui.Wizard.Header
    Friend WithEvents Wizard1 As VIS.Gui.Wizard.Wizard
    Friend WithEvents wpSelectFromTo As VIS.Gui.Wizard.WizardPage
    Friend WithEvents wpColumnLayout As VIS.Gui.Wizard.WizardPage
    Friend WithEvents wpConfigDestDb As VIS.Gui.Wizard.WizardPage
    Friend WithEvents wpConfigDestText As VIS.Gui.Wizard.WizardPage
    Friend WithEvents wpCreateTable As VIS.Gui.Wizard.WizardPage
    Friend WithEvents wpFinalOptions As VIS.Gui.Wizard.WizardPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents wpConfigSourceDb As VIS.Gui.Wizard.WizardPage
    Friend WithEvents wpConfigSourceText As VIS.Gui.Wizard.WizardPage
    Friend WithEvents btnDSNList As System.Windows.Forms.Button
    Friend WithEvents cboDSNList As System.Windows.Forms.TextBox
    Friend WithEvents txtTableName As System.Windows.Forms.TextBox
    Friend WithEvents lblTableName As System.Windows.Forms.Label
    Friend WithEvents btnExcel As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtOtherConnectStringParams As System.Windows.Forms.TextBox
    Friend WithEvents lblOtherConnectStringParams As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents txtCatalog As System.Windows.Forms.TextBox
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents lblCatalog As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblSelectDataSource As System.Windows.Forms.Label
    Friend WithEvents DefineGrid As System.Windows.Forms.DataGrid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtGuessOnLines As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cboEncoding As System.Windows.Forms.ComboBox
    Friend WithEvents btnDefineSample As System.Windows.Forms.Button
    Friend WithEvents txtStringWrapper As System.Windows.Forms.TextBox
    Friend WithEvents chkStringWrappers As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoEOLUNIX As System.Windows.Forms.RadioButton
    Friend WithEvents rdoEOLDOS As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtOtherDelimiter As System.Windows.Forms.TextBox
    Friend WithEvents rdoOther As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSpace As System.Windows.Forms.RadioButton
    Friend WithEvents rdoComma As System.Windows.Forms.RadioButton
    Friend WithEvents rdoTab As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoFixedWidth As System.Windows.Forms.RadioButton
    Friend WithEvents rdoDelimited As System.Windows.Forms.RadioButton
    Friend WithEvents chkFirstRowColHeaders As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtTextFilePath As System.Windows.Forms.TextBox
    Friend WithEvents btnTextSearch As System.Windows.Forms.Button
    Friend WithEvents btnTableSearch As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnLoadFromDB As System.Windows.Forms.Button
    Friend WithEvents btnFieldOrder As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnSaveToRepository As System.Windows.Forms.Button
    Friend WithEvents btnLoadFromRepository As System.Windows.Forms.Button
    Friend WithEvents ColumnLayoutContainer As System.Windows.Forms.Panel
    Friend WithEvents btnColumnWrapper As System.Windows.Forms.Button
    Friend WithEvents wpDestPostSQL As VIS.Gui.Wizard.WizardPage
    Friend WithEvents wpSourcePreSQL As VIS.Gui.Wizard.WizardPage
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtPreSourceSQL As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnDestTableSearch As System.Windows.Forms.Button
    Friend WithEvents btnDestSearchDSN As System.Windows.Forms.Button
    Friend WithEvents btnDestExcelOption As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtdTextFilePath As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents cbodEncoding As System.Windows.Forms.ComboBox
    Friend WithEvents txtdStringWrapper As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Takes the fast-copy object to edit and sorts its source and destination into edit or new
    ''' mode, setting the selected type names along the way.
    ''' </summary>
    Public Sub New(ByRef fco As FastCopyCRObjectIcon)
        InitializeComponent()
        FastCopyObject = fco
        If FastCopyObject.SourceObject IsNot Nothing Then
            ' The source is treated as an existing connection only for these fourteen types. For
            ' example, an ExcelCRObjectIcon source gives EditObject, and SelectedSource becomes
            ' its DataType string. Because the tests are joined with Or rather than OrElse, all
            ' fourteen checks run even after one matches.
            If TypeOf FastCopyObject.SourceObject Is TextCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is PROVCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is ODPNETCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is ODBCCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is OLEDBCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is MSSQLCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is MySQLCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is BSDBCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is PGDBCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is PGCPCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is TDDNCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is DB2CRObjectIcon Or TypeOf FastCopyObject.SourceObject Is ExcelCRObjectIcon Or TypeOf FastCopyObject.SourceObject Is AccessCRObjectIcon Then
                SourceEditType = EditTypes.EditObject
                SelectedSource = FastCopyObject.SourceObject.DataType.ToString()
            Else
                ' The source exists but is not one of the listed types, such as a plain
                ' CRObjectIcon. It is left in place, and SelectedSource stays Nothing.
                SourceEditType = EditTypes.NewObject
            End If
        Else
            ' Fills in a blank object so later code never finds a null source. A plain
            ' CRObjectIcon matches none of the listed types, so a wizard opened again on this
            ' object still reports NewObject.
            FastCopyObject.SourceObject = New CRObjectIcon()
            SourceEditType = EditTypes.NewObject
        End If
        If FastCopyObject.DestinationObject IsNot Nothing Then
            ' The destination list has eleven types and leaves out BSDBCRObjectIcon,
            ' PGDBCRObjectIcon and PGCPCRObjectIcon. So a BSDBCRObjectIcon opens in EditObject
            ' mode as a source but NewObject mode as a destination, and SelectedDest stays Nothing
            ' in that case.
            If TypeOf FastCopyObject.DestinationObject Is TextCRObjectIcon Or TypeOf FastCopyObject.DestinationObject Is PROVCRObjectIcon Or TypeOf FastCopyObject.DestinationObject Is ODPNETCRObjectIcon Or TypeOf FastCopyObject.DestinationObject Is ODBCCRObjectIcon Or TypeOf FastCopyObject.DestinationObject Is OLEDBCRObjectIcon Or TypeOf FastCopyObject.DestinationObject Is MSSQLCRObjectIcon Or TypeOf FastCopyObject.DestinationObject Is MySQLCRObjectIcon Or TypeOf FastCopyObject.DestinationObject Is TDDNCRObjectIcon Or TypeOf FastCopyObject.DestinationObject Is DB2CRObjectIcon Or TypeOf FastCopyObject.DestinationObject Is ExcelCRObjectIcon Or TypeOf FastCopyObject.DestinationObject Is AccessCRObjectIcon Then
                DestinationEditType = EditTypes.EditObject
                SelectedDest = FastCopyObject.DestinationObject.DataType.ToString()
            Else
                DestinationEditType = EditTypes.NewObject
            End If
        Else
            ' Same as for the source: the caller's object receives a blank destination, and the
            ' mode is NewObject.
            FastCopyObject.DestinationObject = New CRObjectIcon()
            DestinationEditType = EditTypes.NewObject
        End If
    End Sub

    ''' <summary>
    ''' Releases the designer container only when called with disposing True, then always passes the
    ''' call on to the base form so its own resources are released too.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
