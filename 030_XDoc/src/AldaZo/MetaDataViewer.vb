' A Windows form that shows and saves file-structure metadata by talking to a server. On load it
' sets up a send-and-wait channel and, based on EditType, either requests an existing record or
' saves a blank "Custom" record with an empty grid right away. Server replies come back through
' ServerResponse, which dispatches on the command string to fill the text boxes and grid or to
' report save status. Each reply handler resets the channel before the next request. OK rebuilds a
' record from the screen and sends it again, and closing the form detaches the channel.
Imports PelreTo.PririRia
Imports LanraTor.LanraTor
Imports CRFs.CRStructure

Namespace AldaZo
Public Class MetaDataViewer

    ''' <summary>
    ''' Created in Load and used for every request; Closing sets it to Nothing.
    ''' </summary>
    Private m_SendAndWait As CRSendAndWait
    Private m_FsGrid As FsGrid
    ''' <summary>
    ''' Holds the record the server returns; only the edit path sets it.
    ''' </summary>
    Private m_FsMD As CRFileStructureMetaData
    Private m_MDItem As String
    Private m_MDPath As String
    Private m_MDFullPath As String
    Private m_AppDomainName As String
    ''' <summary>
    ''' Load reads this once, so EditType must be set before the form loads; if it is never set it
    ''' keeps the enum default NewMetaData.
    ''' </summary>
    Private m_EditType As EditTypes
    ''' <summary>
    ''' The application base directory, always ending in a backslash so the help file name can be
    ''' appended directly.
    ''' </summary>
    Private ThePath As String
    Private m_Connection As SmartConnection
    Private m_ServerWaitTime As Integer
    Private m_HelpForm As Form

    ''' <summary>
    ''' Stores connection details only; nothing is sent to the server until Load runs.
    ''' </summary>
    Public Sub New(ByVal sConn As SmartConnection, ByVal WaitTime As Integer, ByVal MDItem As String, ByVal MDPath As String, ByVal MDFullPath As String, ByVal AppDomainName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_Connection = sConn
        m_ServerWaitTime = WaitTime
        m_MDItem = MDItem
        m_MDPath = MDPath
        m_MDFullPath = MDFullPath
        m_AppDomainName = AppDomainName


    End Sub

    Private Sub MetaDataViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ThePath = AppDomain.CurrentDomain.BaseDirectory
        If Not ThePath.Chars(ThePath.Length - 1) = "\" Then
            ThePath += "\"
        End If

        Me.HelpProvider1.HelpNamespace = ThePath & "VISHelp.chm"

        ' The two callbacks handle every reply and every timeout for this form.
        m_SendAndWait = New CRSendAndWait(m_Connection, m_ServerWaitTime, AddressOf Me.ServerResponse, AddressOf Me.ServerTimeout)
        AddHandler m_SendAndWait.ServerClosed, AddressOf Me.ServerConnectionClosed

        Dim cMd As CRProcessCommand
        ' Edit path sends the item name with its path and full path in UDF1 and UDF2; the screen
        ' is filled later, when PROCESSMETADATARETURN arrives.
        If m_EditType = EditTypes.EditExistingMetaData Then
            cMd = New CRProcessCommand("ADMIN_GETFSMETADATA", CRProcessCommand.CRCommandState.Pending)
            Dim sMsg As CRSimpleMessage = New CRSimpleMessage(m_MDItem)
            sMsg.UDF1 = m_MDPath
            sMsg.UDF2 = m_MDFullPath
            cMd.ObjectToProcess = sMsg
            m_SendAndWait.Send(cMd)
            Me.Cursor = Cursors.WaitCursor
        End If
        ' New path writes a placeholder record to the server at once, before the user edits
        ' anything; because EditType is NewMetaData, the status reply shows no message.
        If m_EditType = EditTypes.NewMetaData Then
            cMd = New CRProcessCommand("ADMIN_SAVEFSMETADATA", CRProcessCommand.CRCommandState.Pending)

            Dim cMetaData As CRFileStructureMetaData
            cMetaData = New CRFileStructureMetaData
            cMetaData.Name = m_MDItem
            cMetaData.ApplicationDomain = m_AppDomainName
            cMetaData.Catalog = ""
            cMetaData.Schema = ""
            cMetaData.Tablename = ""
            cMetaData.CreatedOn = Now
            cMetaData.UserWhoCreated = ""
            cMetaData.DSN = ""
            cMetaData.DataType = "Custom"
            cMetaData.FilePath = m_MDPath

            txtName.Text = m_MDItem
            txtAppDomain.Text = m_AppDomainName
            txtCatalog.Text = ""
            txtSchema.Text = ""
            txtTablename.Text = ""
            txtCreatedOn.Text = Now
            txtUserWhoCreated.Text = ""
            txtDSN.Text = ""
            txtDataType.Text = "Custom"

            ' Starts with an empty structure, using the same position and size as
            ' InitializeMetaDataScreen.
            m_FsGrid = New FsGrid(Me, New CRFileStructure)
            Me.Controls.Add(m_FsGrid)
            m_FsGrid.Left = 20
            m_FsGrid.Top = 230
            m_FsGrid.Width = 580
            m_FsGrid.Height = 190
            m_FsGrid.Visible = True

            ' The collection is attached before BuildFsArray runs, and btnOK_Click keeps the same
            ' order.
            cMetaData.SetFileStructureCollection(m_FsGrid.FileStructure)
            cMetaData.BuildFsArray()

            cMd.ObjectToProcess = cMetaData
            m_SendAndWait.Send(cMd)
            Me.Cursor = Cursors.WaitCursor

            cMetaData = Nothing

        End If
    End Sub

    Public Enum EditTypes
        NewMetaData
        EditExistingMetaData
    End Enum

    Public Property EditType() As EditTypes
        Get
            Return m_EditType
        End Get
        Set(ByVal Value As EditTypes)
            m_EditType = Value
        End Set
    End Property

    Public Sub ServerConnectionClosed()
        Me.Cursor = Cursors.Default
        MsgBox("Server Connection Closed!")
    End Sub

    ''' <summary>
    ''' Objects that are not a CRProcessCommand, and unknown command strings, are ignored and leave
    ''' the wait cursor showing.
    ''' </summary>
    Public Sub ServerResponse(ByVal obj As Object)
        If TypeOf obj Is CRProcessCommand Then
            Dim cmd As CRProcessCommand
            cmd = obj
            Select Case cmd.Command
                Case "PROCESSMETADATARETURN"
                    Me.ProcessMetaDataReturn(cmd.ObjectToProcess)

                Case "PROCESSSAVEMETADATASTATUS"
                    Me.ProcessSaveMetaDataStatus(cmd.ObjectToProcess)

                Case "PROCESSSERVERERROR"
                    Me.Cursor = Cursors.Default
                    xDocGlobals.BuildServerErrorMessage(cmd.ObjectToProcess)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Resetting the channel after a timeout lets a later Send go ahead.
    ''' </summary>
    Public Sub ServerTimeout()
        Me.Cursor = Cursors.Default
        MsgBox("Timed out waiting for Server")
        m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
    End Sub

    ''' <summary>
    ''' A message box appears only in edit mode; in new mode both the first save and later OK saves
    ''' finish silently apart from restoring the cursor.
    ''' </summary>
    Public Sub ProcessSaveMetaDataStatus(ByVal obj As Object)
        Me.Cursor = Cursors.Default
        Dim M As CRSimpleMessage
        ' Assumes the payload is a CRSimpleMessage whose Message is "TRUE" on success.
        M = obj

        If m_EditType = EditTypes.EditExistingMetaData Then
            If M.Message = "TRUE" Then
                MsgBox("Metadata Successfully Saved...", MsgBoxStyle.Information, "Information")
            Else
                MsgBox("Metadata was not successfully saved due to an error...", MsgBoxStyle.Information, "Information")
            End If
        End If

        m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
    End Sub


    Public Sub ProcessMetaDataReturn(ByVal obj As Object)
        ' A wrong payload type resets the channel and leaves the screen and grid unfilled.
        If Not (TypeOf obj Is CRFileStructureMetaData) Then
            Me.Cursor = Cursors.Default
            MsgBox("Invalid Structure - expecting CRFileStructureMetaData", MsgBoxStyle.Exclamation, "Error")
            m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
            Exit Sub
        End If

        m_FsMD = obj

        InitializeMetaDataScreen()

        m_SendAndWait.Reset(m_Connection, m_ServerWaitTime)
        Me.Cursor = Cursors.Default
    End Sub

    Public Sub InitializeMetaDataScreen()
        txtName.Text = m_FsMD.Name
        txtAppDomain.Text = m_FsMD.ApplicationDomain
        txtCatalog.Text = m_FsMD.Catalog
        txtSchema.Text = m_FsMD.Schema
        txtTablename.Text = m_FsMD.Tablename
        txtCreatedOn.Text = m_FsMD.CreatedOn
        txtUserWhoCreated.Text = m_FsMD.UserWhoCreated
        txtDSN.Text = m_FsMD.DSN
        txtDataType.Text = m_FsMD.DataType
        ' Each call adds another grid control built from the returned structure; without a reply,
        ' m_FsGrid stays Nothing and OK sends nothing.
        m_FsGrid = New FsGrid(Me, m_FsMD.GetFsObject)
        Me.Controls.Add(m_FsGrid)
        m_FsGrid.Left = 20
        m_FsGrid.Top = 230
        m_FsGrid.Width = 580
        m_FsGrid.Height = 190
        m_FsGrid.Visible = True
    End Sub


    ''' <summary>
    ''' Detaches the channel's handlers so no callbacks reach this form after it closes, and
    ''' disposes the help form if one was made.
    ''' </summary>
    Private Sub MetaDataViewer_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Cursor = Cursors.Default
        m_SendAndWait.UnHookEvents()
        RemoveHandler m_SendAndWait.ServerClosed, AddressOf Me.ServerConnectionClosed
        m_SendAndWait = Nothing
        If Not m_HelpForm Is Nothing Then m_HelpForm.Dispose()
        m_HelpForm = Nothing
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds a full record from the text boxes rather than editing m_FsMD; CreatedOn is taken
    ''' from the text box.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim cMd As CRProcessCommand
        cMd = New CRProcessCommand("ADMIN_SAVEFSMETADATA", CRProcessCommand.CRCommandState.Pending)

        Dim cMetaData As CRFileStructureMetaData
        cMetaData = New CRFileStructureMetaData
        cMetaData.Name = txtName.Text
        cMetaData.ApplicationDomain = txtAppDomain.Text
        cMetaData.Catalog = txtCatalog.Text
        cMetaData.Schema = txtSchema.Text
        cMetaData.Tablename = txtTablename.Text
        cMetaData.CreatedOn = txtCreatedOn.Text
        cMetaData.UserWhoCreated = txtUserWhoCreated.Text
        cMetaData.DSN = txtDSN.Text
        cMetaData.DataType = txtDataType.Text
        ' FilePath always comes from the constructor argument, not from the screen.
        cMetaData.FilePath = m_MDPath

        ' If the grid does not exist yet, for example because the edit reply has not arrived, the
        ' record is discarded and nothing is sent.
        If m_FsGrid Is Nothing Then Exit Sub
        cMetaData.SetFileStructureCollection(m_FsGrid.FileStructure)
        cMetaData.BuildFsArray()

        cMd.ObjectToProcess = cMetaData
        ' The reply goes to ProcessSaveMetaDataStatus through ServerResponse.
        m_SendAndWait.Send(cMd)
        Me.Cursor = Cursors.WaitCursor
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' One hidden help owner form is created and then reused on later clicks.
            If m_HelpForm Is Nothing Then m_HelpForm = New Form
            m_HelpForm.CreateControl()
            m_HelpForm.FormBorderStyle = FormBorderStyle.Sizable
            ' Opens a fixed topic in the help file beside the application; any error is ignored,
            ' so help simply does not appear.
            Help.ShowHelp(m_HelpForm, ThePath & "VISHelp.chm", HelpNavigator.Topic, "Metadata_Manager.htm")
        Catch ex As Exception
        End Try
    End Sub


End Class
End Namespace
