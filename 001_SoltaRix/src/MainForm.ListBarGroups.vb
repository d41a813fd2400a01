Imports XDoc
Imports BradaVex
Imports DralaVio
Imports CRJoin
Imports CREvaluator
Imports PelreTo
Imports ValviNor
Imports CRScheduler
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports CRFilePackager.CRFilePackage
Imports Infragistics.Win.UltraWinTabbedMdi
Imports System.Threading.Thread
Imports System.Data.SqlClient


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    'This property is the reference to the active XForm


    ''' <summary>
    ''' Matches the toolbox to the active job type: group 0 holds sequence items and group 2 holds
    ''' input items. Any other job type leaves both groups as they are.
    ''' </summary>
    Private Sub SetupToolbarActivation(ByVal sender As Object)
        Try
            'The sender can either be the toolbars supercombo or the toolstrip

            ' Validate that there is a designer to reference
            If ValidateDesigner() = False Then Exit Sub

            ' Validate and Activate ToolBars to Active Designer's states
            If Me.fDesigner.XDoc.JobType = XDoc.AldaZo.XDocument.JobTypes.ETLJob Then
                ' Whichever order these run in, if group 0 was selected then group 2 ends up
                ' selected.
                TurnOffSequenceObjects()
                TurnOnETLObjects()
                SystemConfiguration()
            End If
            If Me.fDesigner.XDoc.JobType = XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
                TurnOnSequenceObjects()
                TurnOffETLObjects()
                SystemConfiguration()
            End If

        Catch ex As Exception

        Finally
            ' This runs even after Exit Sub or a swallowed error, so the list bar always repaints
            ' with the alpha and selection already set.
            Me.UltraListBar1.Invalidate()
        End Try

    End Sub

    Private Sub TurnOffETLObjects()

        Try
            '' -- Turn off Input
            For Each smenu As Infragistics.Win.UltraWinListBar.Item In UltraListBar1.Groups(TOOLBAR_DATA_GROUP).Items
                ' 70 is the dimmed level and TurnOnETLObjects puts it back to 0, so change both
                ' values together.
                smenu.Appearance.AlphaLevel = 70
            Next

            'if any of these items that are being disable are selected then make sure they are reset
            If UltraListBar1.Groups(TOOLBAR_DATA_GROUP).Selected = True Then UltraListBar1.Groups(TOOLBAR_SEQUENCE_GROUP).Selected = True

        Catch ex As Exception

        End Try


    End Sub

    Private Sub TurnOnETLObjects()

        Try
            '' -- Turn on Input
            For Each smenu As Infragistics.Win.UltraWinListBar.Item In UltraListBar1.Groups(TOOLBAR_DATA_GROUP).Items
                smenu.Appearance.AlphaLevel = 0
            Next
            ' Selection only moves between groups 0 and 2. A selection on any other group stays
            ' put.
            If UltraListBar1.Groups(TOOLBAR_SEQUENCE_GROUP).Selected = True Then UltraListBar1.Groups(TOOLBAR_DATA_GROUP).Selected = True

        Catch ex As Exception

        End Try

    End Sub

    Private Sub TurnOffSequenceObjects()

        Try    ' -- Turn off Sequencing
            ' All four Turn methods find their groups by the TOOLBAR_*_GROUP constants, so
            ' reordering the list bar groups means changing those constants.
            For Each smenu As Infragistics.Win.UltraWinListBar.Item In UltraListBar1.Groups(TOOLBAR_SEQUENCE_GROUP).Items
                smenu.Appearance.AlphaLevel = 70
            Next

            'if any of these items that are being disable are selected then make sure they are reset
            If UltraListBar1.Groups(TOOLBAR_SEQUENCE_GROUP).Selected = True Then UltraListBar1.Groups(TOOLBAR_DATA_GROUP).Selected = True

        Catch ex As Exception

        End Try


    End Sub

    Private Sub TurnOnSequenceObjects()

        Try
            ' -- Turn on Sequencing
            For Each smenu As Infragistics.Win.UltraWinListBar.Item In UltraListBar1.Groups(TOOLBAR_SEQUENCE_GROUP).Items
                smenu.Appearance.AlphaLevel = 0
            Next
            If UltraListBar1.Groups(TOOLBAR_DATA_GROUP).Selected = True Then UltraListBar1.Groups(TOOLBAR_SEQUENCE_GROUP).Selected = True
        Catch ex As Exception

        End Try


    End Sub

    Public Enum SaveType As Integer
        Save = 0
        SaveAs = 1
    End Enum

    Public Enum SignonStates As Integer
        Checking = 0
        OK = 1
        Invalid = 2
    End Enum

End Class
