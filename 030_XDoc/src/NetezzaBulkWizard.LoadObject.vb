' Shows a form for editing Netezza bulk-load settings. The constructor stores the passed object,
' connection, wait time and wizard type. When the form loads, LoadObject copies the object's
' settings into the controls. The project resolver and the SQL syntax editor are then configured,
' and the load-file prompt is worded for the wizard type.
Imports PelreTo.PririRia
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet

Partial Public Class NetezzaBulkWizard
    Inherits System.Windows.Forms.Form

    Public Sub New(ByRef TheObject As Object, ByRef Conn As SmartConnection, ByVal WaitTime As Integer, ByVal WizardType As NetezzaWizardTypes)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.obj = Convert.ChangeType(TheObject, TheObject.GetType)
        ' The connection and wait time are only stored here. Nothing in this file reads them back.
        MyConnection = Conn
        ServerWaitTime = WaitTime

        m_WizardType = WizardType

        ' The resolver is created in the constructor so that ConfigureDotNetProjectResolver has an
        ' instance to set up when Load fires.
        Me.dotNetProjectResolver = New DotNetProjectResolver()

    End Sub


    Private Sub NetezzaBulkWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The controls are filled from the object before the editors are configured.
        LoadObject()
        ConfigureDotNetProjectResolver()
        ConfigureSyntaxEditorForSQL()

        ' Any wizard type other than ETL or StandAlone leaves the label's designer text unchanged.
        Select Case m_WizardType
            Case NetezzaWizardTypes.ETL
                Me.lblLoadFilePath.Text = "Where do you want the system to write the bulk load data file?"
            Case NetezzaWizardTypes.StandAlone
                Me.lblLoadFilePath.Text = "Where is the text file that you want to bulk load?"
        End Select
    End Sub
    Private Sub LoadObject()
        ' With no object, every control keeps its designer default.
        If Not obj Is Nothing Then
            Me.cboDSNList.Text = obj.OleDbDriverName

            Me.txtServer.Text = obj.Server
            ' Numeric settings are shown as text. The port 5480, for example, becomes "5480".
            Me.txtPort.Text = obj.Port.ToString
            Me.txtCatalog.Text = obj.Database
            Me.txtOtherConnectStringParams.Text = obj.OtherConnectStringParams
            Me.txtCommandTimeout.Text = obj.CommandTimeout.ToString

            Me.txtUserName.Text = obj.Username
            Me.txtPassword.Text = obj.Password

            Me.txtTableName.Text = obj.Tablename

            Me.txtNZLoadPath.Text = obj.NZLoadPath
            Me.txtControlFileName.Text = obj.ControlFileName
            ' The stored value is used directly as a list position, so it must be less than the
            ' combo's item count. Otherwise WinForms throws ArgumentOutOfRangeException.
            Me.cboLoadType.SelectedIndex = obj.LoadType
            Me.txtOutputDirectory.Text = obj.OutputDirectory
            Me.txtLogFile.Text = obj.LogFile
            Me.txtBadFile.Text = obj.BadFile
            Me.txtMaxErrors.Text = obj.MaxErrors.ToString
            Me.txtLoadFileName.Text = obj.LoadFilename
            Me.txtFieldDelimiter.Text = obj.FieldDelimiter
            Me.txtDecimalDelimiter.Text = obj.DecimalDelimiter
            Me.cboDateStyle.SelectedIndex = obj.DateStyle
            Me.txtDateDelimiter.Text = obj.DateDelimiter
            Me.txtDateTimeFormat.Text = obj.DateTimeFormat
            Me.cboTimeStyles.SelectedIndex = obj.TimeStyle
            Me.txtTimeDelimiter.Text = obj.TimeDelimiter
            Me.cboQuotedValue.SelectedIndex = obj.QuotedValue
            Me.chkRequireQuotes.Checked = obj.RequireQuotes
            Me.cboEncoding.SelectedIndex = obj.Encoding
            Me.cboBoolStyle.SelectedIndex = obj.BoolStyle
            Me.chkCRInString.Checked = obj.CRInString
            Me.chkCtrlCharacters.Checked = obj.CtrlCharacters
            Me.chkIgnoreZeroByte.Checked = obj.IgnoreZeroByte
            Me.chkTruncString.Checked = obj.TruncString
            Me.chkUseEscapeChar.Checked = obj.UseEscapeChar
            Me.chkFillRecord.Checked = obj.FillRecord

            Me.txtMaxRows.Text = obj.MaxRows.ToString
            Me.txtSkipRows.Text = obj.SkipRows.ToString
            Me.txtNullValue.Text = obj.NullValue
            Me.txtY2Base.Text = obj.Y2Base
            Me.txtSocketBufferSize.Text = obj.SocketBufferSize.ToString

            ' The SQL run before and after the load goes into the two SQL text boxes.
            Me.txtSQLPre.Text = obj.PreDML
            Me.txtSQLPost.Text = obj.PostDML

        End If
    End Sub

End Class
