' Holds part of the SAPWizard form's state: an untyped selected object with its type, a
' selection-parameters table, the current file structure and a utilities instance, plus integer
' code constants, a no-parameters message and designer controls released on disposal.
#Region " Imports "

Imports VIS.Gui.Wizard
Imports VIS.Gui.Wizard.BaseClasses
Imports XDoc.AldaZo.SAPUtilities
Imports XDoc.AldaZo.SAPParams

Imports System.Security.Cryptography

Imports XDoc.CRFs.CRStructure
Imports System.Environment
Imports System.Net.Sockets

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinListBar
Imports Infragistics.Documents.Excel
Imports XDoc.CRText
Imports XDoc.DralaVio
Imports XDoc.CRFusion

#End Region

Namespace AldaZo

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public Class SAPWizard
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Typed as Object, so any member access needs a cast or late binding.
        ''' </summary>
        Private m_Object As Object
        Private m_Type As SAPUtilities.SAPObjectTypes
        Private m_SelectionParametersDT As DataTable
        Private m_CurrentFileStructure As CRFileStructure
        Private m_Utils As SAPUtilities

        ''' <summary>
        ''' The two codes are 0 and 1, so an Integer setting can be compared against either name.
        ''' </summary>
        Public Const DIRECT As Integer = 0
        Public Const HTTP As Integer = 1

        Public Const QUERY_WORKSPACE_GLOBAL As Integer = 0
        Public Const QUERY_WORKSPACE_STANDARD As Integer = 1
        ''' <summary>
        ''' The two vbCrLf pairs leave a blank line between the two sentences.
        ''' </summary>
        Public Const NoParamMsg As String = "This object does not contain any parameters." & vbCrLf & vbCrLf & "Note: This is not an error, just informational."

        Private m_SAPLicense As String

#Region " Windows Form Designer generated code "

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Try/Finally makes MyBase.Dispose run even if components.Dispose throws.
            Try
                ' Components are released only when disposing is True, not on the finalizer path.
                If disposing Then
                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub
        ''' <summary>
        ''' WithEvents lets Handles clauses attach to these controls.
        ''' </summary>
        Friend WithEvents lblStatus3 As System.Windows.Forms.Label
        Friend WithEvents lblStatus4 As System.Windows.Forms.Label
        Friend WithEvents lblStatus2 As System.Windows.Forms.Label
        Friend WithEvents txtTablePackageSize As System.Windows.Forms.TextBox
        Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
        Friend WithEvents Label30 As System.Windows.Forms.Label
#End Region

    End Class

End Namespace
