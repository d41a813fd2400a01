' Shows the current license holder's details and activation state in a read-only label. The load
' handler only starts Timer1, and its first tick reads the user info file, builds a multi-line
' text block and puts it in lblInfo. The timer is switched off on that tick, so the read and the
' formatting run once.
#Region "Imports"

Imports System.Windows.Forms

#End Region

Public Class ViewLicense
    Inherits System.Windows.Forms.Form

    Private iuserinfo As CalnoRix.CRSmartyPants.RSIUserInfo

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub ViewLicense_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starting the timer defers the file read until after the load handler returns, instead of
        ' doing it inside Load.
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is stopped before any work, so a slow read cannot cause a second tick to build
        ' the text again.
        Timer1.Enabled = False

        Try
            Dim info As String
            Dim LineBreak As String = vbCrLf
            Dim iuserinfo As CalnoRix.CRSmartyPants.RSIUserInfo

            iuserinfo = New CalnoRix.CRSmartyPants.RSIUserInfo

            ' If ReadFile fails, a fresh instance replaces the partly filled one, so the text
            ' shows the empty default fields.
            If Not iuserinfo.ReadFile() Then
                iuserinfo = New CalnoRix.CRSmartyPants.RSIUserInfo
            End If

            If Not iuserinfo Is Nothing Then
                ' info starts as Nothing, which VB concatenation treats as an empty string.
                info = info & iuserinfo.FirstName & " " & iuserinfo.LastName & LineBreak
                info = info & iuserinfo.Company & LineBreak
                info = info & iuserinfo.Address1 & LineBreak

                If Not iuserinfo.Address2 Is Nothing Then
                    If iuserinfo.Address2.Trim <> "" Then
                        info = info & iuserinfo.Address2 & LineBreak
                    End If
                End If

                ' City is set to an empty string here so that the Trim call below cannot fail on
                ' Nothing.
                If iuserinfo.City Is Nothing Then iuserinfo.City = ""

                If iuserinfo.City.Trim <> "" Then
                    info = info & iuserinfo.City & ", " & iuserinfo.State & "  " & iuserinfo.Zip & LineBreak
                Else
                    ' Without a city the comma is dropped, so State "TX" and Zip "75001" give "TX
                    ' 75001".
                    info = info & iuserinfo.State & "  " & iuserinfo.Zip & LineBreak
                End If

                If Not iuserinfo.ProvinceRegion Is Nothing Then
                    If iuserinfo.ProvinceRegion.Trim <> "" Then
                        info = info & iuserinfo.ProvinceRegion & "  " & iuserinfo.PostalCodeOther & LineBreak & LineBreak
                    End If
                End If

                info = info & "Serial Number: " & iuserinfo.SerialNumber & LineBreak & LineBreak

                ' Activated users see the activation date; others see the KillDate cutoff instead.
                If iuserinfo.Activated Then
                    info = info & "Activated:     Yes" & LineBreak
                    info = info & "Activated on: " & iuserinfo.ActivatedDate & LineBreak
                Else
                    info = info & "Activated: No" & LineBreak
                    info = info & "Software will work until: " & iuserinfo.KillDate & LineBreak
                End If

                info = info & LineBreak
                info = info & "*Note: This software is licensed per machine"

                lblInfo.Text = info
            End If
        Catch ex As Exception
        Finally
            ' Any exception above is caught and ignored, so lblInfo keeps its previous text.
            Timer1.Enabled = False
        End Try

    End Sub

End Class
