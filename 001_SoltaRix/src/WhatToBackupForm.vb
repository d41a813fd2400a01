' Lists the directories that need to be backed up for a server and its application domains. The
' constructor stores the domain array, server path and server name. Load then builds the report
' once into txtWhatToBackup.
#Region "Imports"

Imports System.IO

#End Region

Public Class WhatToBackupForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These fields are filled by the constructor and read by BuildBackupReport.
    ''' </summary>
    Dim m_AppDomains As LanraTor.LanraTor.CRApplicationDomain()
    Dim m_ServerPath As String
    Dim m_ServerName As String

    Public Sub New(ByVal AppDomainArray As LanraTor.LanraTor.CRApplicationDomain(), ByVal ServerPath As String, ByVal ServerName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_AppDomains = AppDomainArray
        m_ServerPath = ServerPath
        m_ServerName = ServerName

    End Sub

    Private Sub WhatToBackupForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BuildBackupReport()
    End Sub

    Private Sub BuildBackupReport()
        Dim LineBreak As String = vbCrLf

        Dim tempPath As String = System.IO.Path.GetTempPath()

        ' With no domain array the method returns early, leaving both lblServerName and
        ' txtWhatToBackup unchanged.
        If m_AppDomains Is Nothing Then
            Exit Sub
        End If

        Dim sb As New System.Text.StringBuilder

        Dim appDomain As LanraTor.LanraTor.CRApplicationDomain

        ' A missing server name becomes an empty string, so the label and the header still render.
        If m_ServerName Is Nothing Then
            m_ServerName = ""
        End If

        lblServerName.Text = m_ServerName

        sb.Append("Connecting to " & m_ServerName & "..." & LineBreak & LineBreak)

        sb.Append("********************************************************************" & LineBreak)
        sb.Append("** ValtaTec Integration Studio Server:  Backup Report" & LineBreak)
        sb.Append("********************************************************************" & LineBreak & LineBreak)

        sb.Append("Backup the following directories and all sub-directories below them" & LineBreak & LineBreak)

        sb.Append("SERVER PATH: " & LineBreak)
        sb.Append(m_ServerPath & LineBreak & LineBreak)

        sb.Append("APPLICATION DOMAINS: " & LineBreak & LineBreak)

        For Each appDomain In m_AppDomains
            Try
                ' The domain path is m_FilePath with the domain name appended, so "C:\Data\" and
                ' "Sales" give "Sales: C:\Data\Sales". A failure on one entry skips only that
                ' line, and the rest are still listed.
                sb.Append(appDomain.m_ApplicationDomainName & ": " & appDomain.m_FilePath & appDomain.m_ApplicationDomainName & LineBreak)
            Catch
            End Try
        Next

        ' The report appears only after every domain has been appended.
        txtWhatToBackup.Text = sb.ToString()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
