' Saves a file structure handed to the constructor as user-defined metadata on a server, through a
' send-and-wait helper built on the shared connection. Loading the form asks the server for the
' application domain list and shows a wait cursor until a reply, timeout or closed connection
' arrives. ServerResponse routes each reply by command name: the domain list fills the combo box,
' and a save status shows a message and closes the form. OK validates the name and domain, builds
' the metadata with a path under the chosen domain's Custom folder, and sends the save request.
' Closing the form detaches the helper's events.
Imports System.ComponentModel
Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports CRFs.CRStructure
Public Class SaveUDFMetadata
    Private m_SendAndWait As CRSendAndWait
    Private tmpFs As New CRFileStructure
    Private m_RetStr As String
    Private MyConnection As SmartConnection
    Private ServerWaitTime As Integer
    Private WorkingAppDomain As String
    Private AppDomains As CRApplicationDomain()
    Private HelpPath As String

    ''' <summary>
    ''' Only stores its arguments; the connection and wait time are first used in Load, where the
    ''' helper is created.
    ''' </summary>
    Public Sub New(ByVal cFs As CRFileStructure, ByVal wAppDomain As String, ByVal wName As String, ByRef Conn As SmartConnection, ByVal WaitTime As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyConnection = Conn
        ServerWaitTime = WaitTime
        tmpFs = cFs
        WorkingAppDomain = wAppDomain
        txtName.Text = wName
    End Sub


    Private Sub SaveUDFMetadata_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HelpPath = System.AppDomain.CurrentDomain.BaseDirectory
        ' Adds a trailing backslash to the base directory if it lacks one, so appending the help
        ' file name gives a valid path.
        If HelpPath.Chars(HelpPath.Length - 1) <> "\" Then
            HelpPath = HelpPath & "\"
        End If
        HelpProvider1.HelpNamespace = HelpPath & "VISHelp.chm"
        txtName.Focus()

        ' Every server reply, timeout and closed-connection notice reaches the form only through
        ' the callbacks wired here.
        m_SendAndWait = New CRSendAndWait(MyConnection, ServerWaitTime, AddressOf ServerResponse, AddressOf ServerTimeout)
        AddHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed

        Dim tmpObj As New CRProcessCommand("ADMIN_REQUESTAPPDOMAINLIST", CRProcessCommand.CRCommandState.Request)
        tmpObj.ObjectToProcess = Nothing
        m_SendAndWait.Send(tmpObj)
        Me.Cursor = Cursors.WaitCursor
    End Sub


    Public Sub ServerConnectionClosed()
        Me.Cursor = Cursors.Default
        MsgBox("Server Connection Closed!")

    End Sub

    ''' <summary>
    ''' Anything that is not a CRProcessCommand, or has an unlisted command name, is ignored, and
    ''' the wait cursor stays on.
    ''' </summary>
    Public Sub ServerResponse(ByVal obj As Object)
        If TypeOf obj Is CRProcessCommand Then
            Dim tmpObj As CRProcessCommand = CType(obj, CRProcessCommand)
            Select Case tmpObj.Command
                Case "PROCESSSAVEMETADATASTATUS"
                    ProcessSaveMetaDataStatus(tmpObj.ObjectToProcess)
                Case "ADMIN_PROCESSAPPDOMAINLIST"
                    ProcessAppDomainList(tmpObj.ObjectToProcess)
                Case "PROCESSSERVERERROR"
                    Me.Cursor = Cursors.Default
                    BuildServerErrorMessage(tmpObj.ObjectToProcess)
            End Select
        End If
    End Sub

    Public Sub ServerTimeout()
        Me.Cursor = Cursors.Default
        MsgBox("Timed out waiting for Server")
        ' Calls Reset with the stored connection and wait time, as each reply handler does after
        ' finishing.
        m_SendAndWait.Reset(MyConnection, ServerWaitTime)
    End Sub

    Public Sub ProcessAppDomainList(ByVal obj As Object)
        Dim cnt As Integer
        Dim index As Integer = -1
        Me.Cursor = Cursors.Default
        ' If the reply is not a domain array, AppDomains is unchanged and no items are added.
        If TypeOf obj Is CRApplicationDomain() Then
            AppDomains = CType(obj, CRApplicationDomain())
            For Each myAppDomain As CRApplicationDomain In AppDomains
                cboAppDomains.Items.Add(myAppDomain.m_ApplicationDomainName)
            Next
        End If
        cnt = 0
        ' Compares names case-insensitively; if several match, the last one wins, and with no
        ' match nothing is selected.
        For Each z As String In cboAppDomains.Items
            If z.ToUpper = "SHAREDDOMAIN" Then index = cnt
            cnt = cnt + 1
        Next
        If index > -1 Then cboAppDomains.SelectedIndex = index
        m_SendAndWait.Reset(MyConnection, ServerWaitTime)
    End Sub
    Public Sub ProcessSaveMetaDataStatus(ByVal obj As Object)
        Me.Cursor = Cursors.Default
        ' Only the exact text "TRUE" counts as success; any other message is reported as a
        ' failure, and the form closes either way.
        Dim vMsg As CRSimpleMessage = CType(obj, CRSimpleMessage)
        If vMsg.Message = "TRUE" Then
            MsgBox("Metadata Successfully Saved...", MsgBoxStyle.Information, "Information")
        Else
            MsgBox("Metadata was not successfully saved due to an error...", MsgBoxStyle.Information, "Information")
        End If
        m_SendAndWait.Reset(MyConnection, ServerWaitTime)
        Me.Close()
    End Sub

    Private Sub SaveUDFMetadata_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        AppDomains = Nothing
        ' Unhooks the helper before dropping it, so later server events no longer call into the
        ' closed form.
        m_SendAndWait.UnHookEvents()
        RemoveHandler m_SendAndWait.ServerClosed, AddressOf ServerConnectionClosed
        m_SendAndWait = Nothing
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim myApp As CRApplicationDomain
        Dim vProcessCmd As CRProcessCommand
        Dim vFMD As CRFileStructureMetaData
        Dim locAppPath As String = ""
        Dim i As Short

        If cboAppDomains.Text = "" Then
            MsgBox("Please select an Application Domain", MsgBoxStyle.Information, "Warning")
            Exit Sub
        End If

        If txtName.Text.Length = 0 Then
            MsgBox("Please enter a Name that consist of letters and/or digits, but no spaces or special characters", MsgBoxStyle.Information, "Error")
            Exit Sub
        End If

        ' Checks each character, so "My Data" is rejected at the space and "MyData2" passes.
        For i = 0 To txtName.Text.Length - 1
            If Char.IsLetterOrDigit(txtName.Text.Chars(i)) = False Then
                MsgBox("Please enter a Name that consist of letters and/or digits, but no spaces or special characters", MsgBoxStyle.Information, "Error")
                Exit Sub
            End If
        Next

        vProcessCmd = New CRProcessCommand("ADMIN_SAVEFSMETADATA", CRProcessCommand.CRCommandState.Request)
        vFMD = New CRFileStructureMetaData
        vFMD.Name = txtName.Text
        vFMD.ApplicationDomain = cboAppDomains.Text
        vFMD.Catalog = ""
        vFMD.Schema = ""
        vFMD.Tablename = ""
        vFMD.CreatedOn = Now()
        vFMD.UserWhoCreated = "Administrator"
        vFMD.DSN = ""
        vFMD.DataType = "User-defined"

        ' Takes the file path of the domain whose name matches the combo text exactly; if none
        ' matches, locAppPath stays empty.
        For Each myApp In AppDomains
            If cboAppDomains.Text = myApp.m_ApplicationDomainName Then
                locAppPath = myApp.m_FilePath
            End If
        Next
        If locAppPath.Chars(locAppPath.Length - 1) <> "\" Then
            locAppPath = locAppPath & "\"
        End If
        ' For example, a domain path "D:\Data" with domain "SharedDomain" gives
        ' "D:\Data\SharedDomain\Custom\".
        locAppPath = locAppPath & cboAppDomains.Text & "\Custom\"
        vFMD.FilePath = locAppPath
        ' Attaches the file structure from the constructor and calls BuildFsArray before the
        ' metadata is sent.
        vFMD.SetFileStructureCollection(tmpFs)
        vFMD.BuildFsArray()
        vProcessCmd.ObjectToProcess = vFMD
        m_SendAndWait.Send(vProcessCmd)
        Me.Cursor = Cursors.WaitCursor
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
