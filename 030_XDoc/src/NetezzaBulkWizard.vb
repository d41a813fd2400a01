' Designer-side declarations for a wizard form: one wizard page, panels, numbered labels, two
' syntax-editor boxes named for pre- and post-SQL with matching expand links, and private fields
' for a connection, a wait time, a wizard type and a .NET project resolver. The Dispose override
' releases the designer's component container before handing off to the base form.
Imports PelreTo.PririRia
Imports CRHash
Imports PelreToQueries
Imports LanraTor
Imports DBFavoritesBookshelf
Imports QueryDesignObjects
Imports XDoc.DataSourceOptionsForm
Imports CREncryption
Imports VIS.Gui.Wizard
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom
Imports System.Data.SqlClient
Imports Infragistics.Win.UltraWinGrid
Imports System.Collections.Generic
Imports ActiproSoftware.Shared
Imports ActiproSoftware.Shared.Primitives
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Text


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class NetezzaBulkWizard
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents WizardPage6 As VIS.Gui.Wizard.WizardPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label35 As System.Windows.Forms.Label
    ''' <summary>
    ''' This is the LanraTor ToolTip type, not System.Windows.Forms.ToolTip, so members must be
    ''' checked against that type.
    ''' </summary>
    Friend WithEvents ToolTip1 As LanraTor.ToolTip
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    ''' <summary>
    ''' WithEvents lets event handlers bind to these editor fields through Handles clauses, and
    ''' rebinds them whenever the field is reassigned.
    ''' </summary>
    Friend WithEvents txtSQLPre As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents txtSQLPost As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents llExpandPostSQL As System.Windows.Forms.LinkLabel
    Friend WithEvents llExpandPreSQL As System.Windows.Forms.LinkLabel
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label

    ''' <summary>
    ''' Nothing in this declaration assigns the connection, wait time, wizard type or obj, so each
    ''' stays at its default (Nothing or zero) until other code sets it.
    ''' </summary>
    Private MyConnection As PelreTo.PririRia.SmartConnection
    Private ServerWaitTime As Integer
    Private m_WizardType As NetezzaWizardTypes
    Private obj As Object
    ''' <summary>
    ''' This is the Actipro .NET add-on resolver type, not a standard framework class.
    ''' </summary>
    Private dotNetProjectResolver As DotNetProjectResolver

    ''' <summary>
    ''' The constant only supplies the message text; no validation is declared alongside it.
    ''' </summary>
    Private Const NUMBER_ERROR_STRING As String = "This field only accepts numeric values"

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' The container can be Nothing when the designer created no components, and when
            ' disposing is False this is the finalizer path, where other managed objects must not
            ' be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
