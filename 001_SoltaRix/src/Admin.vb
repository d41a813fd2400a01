' An administration form that opens four management dialogs and hides or blocks the licensed ones.
' On load it enables every licensed control, then turns off the Metadata and Code Store controls
' whose scheme in Globals.ClientSchemes reports CR_Disabled. Each feature has a label and a link
' label, and both route to one Show method. Each Show method checks the user's rights first: the
' admin flag, design access across application domains, or any design capability. The metadata and
' code store paths then repeat the license check, open a modal dialog with state from Globals, and
' dispose it once the dialog closes.
Option Strict Off
Option Explicit On

Imports XDoc.AldaZo
Imports BradaVex.CR

Public Class Admin

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Admin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Scheme As CalnoRix.CRSmartyPants.VISScheme
        'Code Store, FileStructure Metadata
        Try
            ' Everything starts enabled, so a missing scheme list or a missing scheme leaves the
            ' feature available; only an explicit CR_Disabled status turns controls off.
            Me.lblCodeStore.Enabled = True
            Me.llCodeStore.Enabled = True
            Me.llFileStructureMetaData.Enabled = True
            Me.Label1.Enabled = True


            'FileStructure Metadata
            If Not Globals.ClientSchemes Is Nothing Then
                Scheme = Nothing
                Scheme = Globals.ClientSchemes.GetScheme("METADATA")
                If Not Scheme Is Nothing Then
                    ' Any status other than CR_Disabled keeps the metadata link and its label
                    ' enabled.
                    If Scheme.OnOff = CalnoRix.CRSmartyPants.VISScheme.FeatureStatus.CR_Disabled Then
                        'Not Licensed
                        Me.llFileStructureMetaData.Enabled = False
                        Me.Label1.Enabled = False
                    End If
                End If
            End If
            'Check if the area should be disabled
            If Not Globals.ClientSchemes Is Nothing Then
                Scheme = Nothing
                ' The same pattern applies to CODESTORE, which disables only the code store label
                ' and link.
                Scheme = Globals.ClientSchemes.GetScheme("CODESTORE")
                If Not Scheme Is Nothing Then
                    If Scheme.OnOff = CalnoRix.CRSmartyPants.VISScheme.FeatureStatus.CR_Disabled Then
                        'Not Licensed
                        Me.lblCodeStore.Enabled = False
                        Me.llCodeStore.Enabled = False
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub llFileStructureMetaData_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llFileStructureMetaData.LinkClicked
        ' The label click and the link click share one path, so the checks below apply to both.
        ShowFileStructureMetaData()
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        ShowFileStructureMetaData()
    End Sub
    Private Sub ShowFileStructureMetaData()
        Dim dlgMetaData As XDoc.AldaZo.FSMetaData
        Try
            ' Design access is checked before the license, so a user with no design rights sees
            ' the security message even when metadata is unlicensed.
            If Me.NumAppDomainsWithDesignAccess() = 0 Then
                MsgBox("You do not have Design access to any Application Domains", MsgBoxStyle.Information, "Security")
                Exit Sub
            End If
            'Accounts for special CLM
            If Not Globals.ClientSchemes Is Nothing Then
                Dim Scheme As CalnoRix.CRSmartyPants.VISScheme
                Scheme = Nothing
                Scheme = Globals.ClientSchemes.GetScheme("METADATA")
                If Not Scheme Is Nothing Then
                    If Scheme.OnOff = CalnoRix.CRSmartyPants.VISScheme.FeatureStatus.CR_Disabled Then
                        'Not Licensed
                        MsgBox("The current license does not support the Metadata repository functionality", MsgBoxStyle.Exclamation, "License Manager")
                        Exit Sub
                    End If
                End If
            End If
            ' The dialog gets the shared connection, Globals.ServerWaitTime and the current roles;
            ' a form shown with ShowDialog is not disposed on close, hence the explicit Dispose.
            dlgMetaData = New XDoc.AldaZo.FSMetaData(Globals.MyConnection, Globals.ServerWaitTime, Globals.MyCurrentRoles, False)
            dlgMetaData.ShowDialog()
            dlgMetaData.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Metadata")
        End Try
    End Sub

    ''' <summary>
    ''' Counts the application domains the user can design in and returns 0 when there are no
    ''' current roles; for example, three domains where one has a Nothing name and one answers
    ''' HasAccess give 1.
    ''' </summary>
    Public Function NumAppDomainsWithDesignAccess() As Long
        Dim ad As LanraTor.LanraTor.CRApplicationDomain
        Dim Security As DralaVio.LanraTor.CRSecurityCheck
        Dim rtn As Long = 0
        If Not Globals.MyCurrentRoles Is Nothing Then
            Security = New DralaVio.LanraTor.CRSecurityCheck(Globals.MyCurrentRoles)
            If Not Globals.AppDomains Is Nothing Then
                For Each ad In Globals.AppDomains
                    ' Domains with no name are skipped and never counted.
                    If Not ad.m_ApplicationDomainName Is Nothing Then
                        If Security.CanUserDesignIn(ad.m_ApplicationDomainName) = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.HasAccess Then
                            rtn += 1
                        End If
                    End If
                Next ad
            Else
                ' With no domain list loaded, the count falls back to the administrator check: 1
                ' for an administrator, otherwise 0, so administrators still pass the metadata
                ' gate.
                rtn = 0
                If Not (Security Is Nothing) Then
                    If Security.IsUserAnAdministrator() = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.HasAccess Then
                        rtn = 1
                    Else
                        rtn = 0
                    End If
                End If
            End If
            Security = Nothing
        End If
        Return rtn
    End Function

    Private Sub llAppDomains_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llAppDomains.LinkClicked
        ShowAppDomains()
    End Sub

    Private Sub lblAppDomains_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAppDomains.Click
        ShowAppDomains()
    End Sub
    Private Sub ShowAppDomains()
        Dim frm As CreateAppDom
        ' Access depends only on the IsAdmin flag of the entry keyed by Globals.CurrentUsername;
        ' this feature has no license check.
        If Globals.MyUserRoles.Users.Item(Globals.CurrentUsername).IsAdmin = False Then
            MsgBox("You must be an Administrator to access the Application Domains", MsgBoxStyle.Exclamation, "Security")
            Exit Sub
        End If
        frm = New CreateAppDom()
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub lblUserAdmin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUserAdmin.Click
        ShowUserRoles()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ShowUserRoles()
    End Sub
    Private Sub ShowUserRoles()
        Dim frm As UserRoles
        ' This uses the same administrator gate as ShowAppDomains, again with no license check.
        If Globals.MyUserRoles.Users.Item(Globals.CurrentUsername).IsAdmin = False Then
            MsgBox("You must be an Administrator to access User Management", MsgBoxStyle.Exclamation, "Security")
            Exit Sub
        End If
        frm = New UserRoles()
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub lblCodeStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCodeStore.Click
        ShowCodeStore()
    End Sub

    Private Sub llCodeStore_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llCodeStore.LinkClicked
        ShowCodeStore()
    End Sub
    Private Sub ShowCodeStore()
        Dim dlg As XDoc.AldaZo.CodeStoreAdmin
        Dim timeout As Integer
        Dim config As CRConfigFile
        Dim Security As DralaVio.LanraTor.CRSecurityCheck

        Try
            ' The timeout comes from a freshly read config file, released right after reading,
            ' rather than from Globals.ServerWaitTime as in the metadata dialog.
            config = New CRConfigFile
            timeout = config.ConfigSettings.ServerTimeout
            config.Cleanup()
            config = Nothing
            Security = New DralaVio.LanraTor.CRSecurityCheck(Globals.MyCurrentRoles)
            ' Only an AccessDenied answer blocks; any other answer from
            ' DoesUserHaveAnyDesignCapability lets the user continue.
            If Security.DoesUserHaveAnyDesignCapability() = DralaVio.LanraTor.CRSecurityCheck.SecurityAnswers.AccessDenied Then
                MsgBox("You must have Design access to use CodeStore", MsgBoxStyle.Information, "Security")
                Security = Nothing
                Exit Sub
            End If
            Security = Nothing
            'Accounts for special CLM
            If Not Globals.ClientSchemes Is Nothing Then
                Dim Scheme As CalnoRix.CRSmartyPants.VISScheme
                Scheme = Nothing
                Scheme = Globals.ClientSchemes.GetScheme("CODESTORE")
                If Not Scheme Is Nothing Then
                    If Scheme.OnOff = CalnoRix.CRSmartyPants.VISScheme.FeatureStatus.CR_Disabled Then
                        'Not Licensed
                        MsgBox("The current license does not support the Code Store functionality", MsgBoxStyle.Exclamation, "License Manager")
                        Exit Sub
                    End If
                End If
            End If

            dlg = New XDoc.AldaZo.CodeStoreAdmin(Globals.MyConnection, timeout, Globals.MyCurrentRoles)
            dlg.ShowDialog()
            dlg.Dispose()
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Exclamation, "Code Store")
        End Try
    End Sub
End Class
