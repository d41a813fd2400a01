' Hosts one design document in a window. A scrolling work-area panel receives drag-and-drop,
' clicks and key presses, and the XDoc object holds the icons and connections that those handlers
' add, select and delete. Each paint, scroll or document request redraws through RepaintObjects,
' which draws a title and the connectors into an off-screen bitmap the size of the work area and
' then copies it to the panel. The current selection is shown in PropertyGrid1 and in the caption
' of dm.ControlPanes(0). The pane layout is written to and read from propdock.xml beside the
' executable, and Globals.WasPropertiesUp carries its visibility from one window to the next.
' Handlers on the shared Globals.MyConnection are attached in Load and removed on close or when
' the connection closes.
Imports System.IO

Public Class XFormDoc

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Cleanup acts only when this is set: it clears the field, then closes and drops
    ''' XDoc.Properties.
    ''' </summary>
    Public PropForm As XDoc.AldaZo.PropertyForm

#Region "            Events and Event Handlers"
    ''' <summary>
    ''' Raised from the Finally of XFormDoc_Closing whenever the close goes ahead, meaning unless a
    ''' save was asked for and the design stayed changed.
    ''' </summary>
    Public Event OnClosingDoc(ByVal sender As Object)
    ''' <summary>
    ''' Re-raises the payload of a SENDCLIENTINFO command that arrives on the shared connection; see
    ''' MyConnection_DataReceived.
    ''' </summary>
    Public Event SendClientInfoEvent(ByVal obj As Object)
    Public Event ServerStatusChange(ByVal Msg As String)
    ''' <summary>
    ''' Raised first on every activation, before the property pane is refreshed.
    ''' </summary>
    Public Event DesignerActivated(ByVal sender As Object)
    ''' <summary>
    ''' Raised when the user answers Yes to the save prompt; the close then proceeds only if
    ''' XDoc.DocumentChanged is False once the handlers return.
    ''' </summary>
    Public Event OnClosingSave(ByVal sender As Object)
#End Region

#Region "        Declarations"

    ''' <summary>
    ''' WithEvents connects the Handles clauses below for CodeStoreClicked, ConnectorAttached,
    ''' Invalidate and RefreshProperties; RepaintObjects is attached separately with AddHandler in
    ''' Load.
    ''' </summary>
    Public WithEvents XDoc As XDoc.AldaZo.XDocument
    ''' <summary>
    ''' Supplied by the constructor; its TB_ZOOM and TB_LINE state buttons are read and written by
    ''' Load, WorkArea_DragDrop and xDoc_ConnectorAttached.
    ''' </summary>
    Private MainToolBar As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    ''' <summary>
    ''' Last mouse position over the work area, set by WorkArea_MouseMove and read by WorkArea_Click
    ''' for the connector hot-spot test, because a Click event carries no coordinates.
    ''' </summary>
    Private mx As Integer
    Private my As Integer

    ''' <summary>
    ''' Created in the constructor and docked to fill the form; all drawing and mouse input for the
    ''' design go through this panel.
    ''' </summary>
    Public WorkArea As MyCustomPanel

    ''' <summary>
    ''' Set True only in XFormDoc_Closing when the close goes ahead; XFormDoc_Deactivate reads it to
    ''' skip writing propdock.xml once the form is closing.
    ''' </summary>
    Private IsClosing As Boolean
    ''' <summary>
    ''' Back buffer for RepaintObjects. It is created in Load at the work area's size and replaced
    ''' whenever that size changes; offScreenDC draws into it and is recreated with it.
    ''' </summary>
    Private offScreenBmp As Bitmap
    Private offScreenDC As Graphics
#End Region

#Region "        Procedures"
    ''' <summary>
    ''' Builds the work area before XDoc because the XDocument is handed WorkArea. The toolbar must
    ''' be stored before Load, which reads TB_ZOOM from it.
    ''' </summary>
    Public Sub New(ByRef tbMainToolBar As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager)
        MyBase.New()

        InitializeComponent()

        WorkArea = New MyCustomPanel()
        Me.Controls.Add(WorkArea)
        WorkArea.AutoScroll = True
        WorkArea.AllowDrop = True
        WorkArea.BackColor = System.Drawing.Color.White
        WorkArea.Dock = System.Windows.Forms.DockStyle.Fill
        WorkArea.Visible = True
        ' All panel events are routed to this form. Paint and both scroll events redraw the whole
        ' picture through RepaintObjects.
        AddHandler WorkArea.Paint, AddressOf WorkArea_Paint
        AddHandler WorkArea.DragEnter, AddressOf WorkArea_DragEnter
        AddHandler WorkArea.DragDrop, AddressOf WorkArea_DragDrop
        AddHandler WorkArea.Click, AddressOf Me.WorkArea_Click
        AddHandler WorkArea.DoubleClick, AddressOf WorkArea_DblClick
        AddHandler WorkArea.MouseMove, AddressOf WorkArea_MouseMove
        AddHandler WorkArea.OnVScroll, AddressOf WorkArea_OnVScroll
        AddHandler WorkArea.OnHScroll, AddressOf WorkArea_OnHScroll

        MainToolBar = tbMainToolBar

        ' The document takes the shared connection (cast to SmartConnection), the server wait time
        ' and the current roles from Globals. Its name "Untitled" matches the window caption set
        ' below.
        XDoc = New XDoc.AldaZo.XDocument("Untitled", WorkArea, PropForm, CType(Globals.MyConnection, PelreTo.PririRia.SmartConnection), Globals.ServerWaitTime, Globals.MyCurrentRoles)

        Me.Text = "Untitled"
    End Sub

    Private Sub XFormDoc_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' 20 is the starting grid size; ChangeGridSize can change it later. Because TB_ZOOM is
        ' checked here, a drop right after opening passes True to AddCRObjectIcon.
        XDoc.GridSize = 20
        CType(MainToolBar.Tools(Globals.TB_ZOOM), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = True
        ' Connection handlers are attached here rather than in the constructor, and are removed in
        ' XFormDoc_Closing or ServerConnectionClosed. Each opened form adds its own pair to the
        ' shared connection.
        AddHandler Globals.MyConnection.DataReceived, AddressOf MyConnection_DataReceived
        AddHandler Globals.MyConnection.ConnectionClosed, AddressOf ServerConnectionClosed

        ' The back buffer must exist before any paint reaches RepaintObjects, which reads its
        ' size. This needs a non-zero work-area size, because Bitmap rejects zero dimensions.
        offScreenBmp = New Bitmap(WorkArea.Width, WorkArea.Height)
        offScreenDC = Graphics.FromImage(offScreenBmp)

        If Not XDoc Is Nothing Then
            ' Gives the document a direct way to request a full redraw, in addition to the
            ' Invalidate event handled below.
            AddHandler XDoc.RepaintObjects, AddressOf RepaintObjects
        End If

        IsClosing = False
    End Sub

    ''' <summary>
    ''' Releases the property window only when PropForm is set. Because the field is cleared first,
    ''' a second call does nothing.
    ''' </summary>
    Public Sub Cleanup()
        If Not PropForm Is Nothing Then
            PropForm = Nothing
            XDoc.Properties.Close()
            XDoc.Properties = Nothing
        End If
    End Sub

    Private Sub WorkArea_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Me.RepaintObjects()
    End Sub

    ''' <summary>
    ''' Draws into the back buffer in a fixed order: a white background, a light-gray title at the
    ''' top left chosen by job type, then the connectors through XDoc.ReDrawConnectors. The finished
    ''' bitmap is then copied to the panel in one DrawImage, so the panel receives a complete frame.
    ''' Any exception is swallowed and the panel keeps its previous picture.
    ''' </summary>
    Public Sub RepaintObjects()
        Dim Brush As System.Drawing.Brush
        Dim bFont As Font
        Dim offGr As Graphics
        Dim myFont As Font
        Dim GridSize As Size
        Dim myBrush As Brush
        Dim MyRect As Rectangle

        GridSize = New Size
        GridSize.Height = XDoc.GridSize
        GridSize.Width = XDoc.GridSize

        MyRect = New Rectangle
        MyRect.Size = WorkArea.Size

        Try
            ' The buffer follows the panel's size. For example, after a resize from 800x600 to
            ' 1024x600, the old bitmap and its Graphics are disposed and a 1024x600 pair replaces
            ' them. The new bitmap is created before anything is disposed, so a failure there
            ' leaves the old pair usable.
            If offScreenBmp.Width <> WorkArea.Width Or offScreenBmp.Height <> WorkArea.Height Then
                Dim newBmp As New Bitmap(WorkArea.Width, WorkArea.Height)
                offScreenDC.Dispose()
                offScreenBmp.Dispose()
                offScreenBmp = newBmp
                offScreenDC = Graphics.FromImage(offScreenBmp)
            End If

            'clear out the background
            Brush = New System.Drawing.SolidBrush(Color.White)
            offScreenDC.FillRectangle(Brush, 0, 0, WorkArea.Width, WorkArea.Height)

            'write the title
            bFont = New Font(Font.FontFamily, 16, FontStyle.Bold)
            myBrush = New SolidBrush(Color.LightGray)

            ' BatchProcess documents are titled Job Sequence; every other job type is titled ETL
            ' Job Design.
            If Me.XDoc.JobType = Global.XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
                Me.offScreenDC.DrawString("Job Sequence", bFont, myBrush, 5, 5)
            Else
                Me.offScreenDC.DrawString("ETL Job Design", bFont, myBrush, 5, 5)
            End If

            'paint the connectors
            XDoc.ReDrawConnectors(offScreenDC)

            ' A new Graphics for the panel is created on each paint and disposed in Finally. The
            ' bitmap is always drawn at 0,0; scrolling only triggers this redraw.
            offGr = WorkArea.CreateGraphics
            offGr.DrawImage(offScreenBmp, 0, 0)
        Catch ex As Exception
        Finally
            ' The fonts, brushes and graphics made for each paint are disposed here.
            If Not Brush Is Nothing Then
                Brush.Dispose()
            End If
            If Not offGr Is Nothing Then
                offGr.Dispose()
            End If
            If Not bFont Is Nothing Then
                bFont.Dispose()
            End If
            bFont = Nothing
            If Not myFont Is Nothing Then
                myFont.Dispose()
            End If
            myFont = Nothing
            If Not myBrush Is Nothing Then
                myBrush.Dispose()
            End If
            myBrush = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Shows the property pane for the selected icon, or for the document when no icon is selected;
    ''' see FindProperties.
    ''' </summary>
    Public Sub ShowProperties()
        FindProperties(True)
    End Sub

    ''' <summary>
    ''' Called from XFormDoc_Closing and XFormDoc_Deactivate, so the panes are hidden whenever this
    ''' window loses focus or closes.
    ''' </summary>
    Public Sub KillProperties()
        dm.HideAll()
    End Sub

    ''' <summary>
    ''' DoEvents lets the scroll, and the repaint it triggers, run before the caller continues.
    ''' Failures are ignored.
    ''' </summary>
    Public Sub ScrollToTop()
        Try
            WorkArea.ScrollToTop()
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ScrollToLeft()
        Try
            WorkArea.ScrollToLeft()
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Scrolls left first, then to the top; each step processes pending messages on its own.
    ''' </summary>
    Public Sub ScrollToZeroZero()
        Try
            Me.ScrollToLeft()
            Me.ScrollToTop()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The license check blocks only when a CODESTORE scheme exists and its OnOff is 0. A missing
    ''' scheme list or scheme lets the dialog open. Style 48 shows the message with an exclamation
    ''' icon.
    ''' </summary>
    Public Sub CodeStore_Click() Handles XDoc.CodeStoreClicked
        Try
            If Not Globals.ClientSchemes Is Nothing Then
                Dim Scheme As CalnoRix.CRSmartyPants.VISScheme = Nothing
                Scheme = Globals.ClientSchemes.GetScheme("CODESTORE")
                If Not Scheme Is Nothing Then
                    If Scheme.OnOff = 0 Then
                        MsgBox("The current license does not support the Code Store functionality", 48, "License Manager")
                        Exit Sub
                    End If
                End If
            End If
            ' The admin dialog is modal and receives the same connection, wait time and roles as
            ' the document.
            Dim frm As New XDoc.AldaZo.CodeStoreAdmin(Globals.MyConnection, Globals.ServerWaitTime, Globals.MyCurrentRoles)
            frm.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, 0, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Accepts any text payload as a copy; whether the text names a valid type is decided only at
    ''' drop time.
    ''' </summary>
    Private Sub WorkArea_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' The dropped text names the object type. Listed types become icons at the drop point, STICKY
    ''' becomes a sticky note, and any other text is ignored without a message.
    ''' </summary>
    Private Sub WorkArea_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim icon As XDoc.AldaZo.CRObjectIcon
        ' The checked state of the TB_ZOOM tool is passed to AddCRObjectIcon as its third argument.
        Dim LineButtonStatus As Boolean = CType(MainToolBar.Tools(Globals.TB_ZOOM), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked
        ' The data is read as text because WorkArea_DragEnter allowed only text drops.
        Dim objType As String = e.Data.GetData(DataFormats.Text).ToString

        ' DragEventArgs reports e.X and e.Y in screen coordinates, and they are passed to the
        ' document unchanged.
        If objType = "XML" Or objType = "ODBC" Or objType = "Text" Or objType = "XFORM" Or objType = "ORCL" Or objType = "MSSQL" Or objType = "EXEC" Or objType = "HASH" Or objType = "OLEDB" _
        Or objType = "COMMENT" Or objType = "MAIL" Or objType = "BATCH" Or objType = "PROV" Or objType = "EDI" Or objType = "BEACON" Or objType = "FTP" Or objType = "EXCEL" Or objType = "ACCESS" _
        Or objType = "FASTCOPY" Or objType = "SQLBULK" Or objType = "MAPDRIVE" Or objType = "ODPNET" Or objType = "PARAM" Or objType = "BATCHJOB" Or objType = "STOPNOW" Or objType = "IF_LOGIC" _
        Or objType = "ELSEIF_LOGIC" Or objType = "ELSE_LOGIC" Or objType = "ENDIF_LOGIC" Or objType = "FOLDERWATCH" Or objType = "LOOP_LOGIC" Or objType = "WAITFORJOBS" Or objType = "STATUSRPT" Or objType = "DBSWITCH" Or objType = "PERFBOOK" Then
            ' The two branches differ only in the third argument, which always equals
            ' LineButtonStatus.
            If LineButtonStatus = False Then
                icon = XDoc.AddCRObjectIcon(tbLargeIcons, tbSmallIcons, False, objType, e.X, e.Y)
            Else
                icon = XDoc.AddCRObjectIcon(tbLargeIcons, tbSmallIcons, True, objType, e.X, e.Y)
            End If
        End If

        If objType = "STICKY" Then
            XDoc.AddStickyNote(objType, e.X, e.Y)
        End If
    End Sub

    Private Sub xDoc_ConnectorAttached() Handles XDoc.ConnectorAttached
        ' When a connector attaches, the TB_LINE tool is unchecked and its new state is copied to
        ' the document.
        CType(MainToolBar.Tools(Globals.TB_LINE), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked = False
        XDoc.LineButtonStatus = CType(MainToolBar.Tools(Globals.TB_LINE), Infragistics.Win.UltraWinToolbars.StateButtonTool).Checked
    End Sub

    ''' <summary>
    ''' The document's Invalidate event is answered with a full redraw of the back buffer.
    ''' </summary>
    Private Sub xDoc_Invalidate() Handles XDoc.Invalidate
        RepaintObjects()
    End Sub

    ''' <summary>
    ''' The Long is narrowed with CInt, so a value beyond the Integer range throws OverflowException
    ''' before the grid changes. Otherwise the new grid is drawn at once.
    ''' </summary>
    Public Sub ChangeGridSize(ByVal Value As Long)
        XDoc.GridSize = CInt(Value)
        RepaintObjects()
    End Sub

    ''' <summary>
    ''' A click on the canvas first deselects every icon. It then gives grab handles to each
    ''' connector whose hot spot contains the last mouse position and takes them from all others;
    ''' both branches redraw the arrow with the strategy for the job type. More than one connector
    ''' can keep handles, and Delete in XFormDoc_KeyDown acts only on the last of them. The document
    ''' itself then becomes the property grid's object. Errors are swallowed.
    ''' </summary>
    Private Sub WorkArea_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim myIcon As XDoc.AldaZo.CRObjectIcon
            For Each myIcon In XDoc.CRObjectArray
                myIcon.SetupCRObjectSelector(False)
            Next

            Dim myLine As XDoc.AldaZo.Connections
            For Each myLine In XDoc.ConnectionArray
                ' mx and my come from WorkArea_MouseMove, so the test uses the position of the
                ' last mouse move before the click.
                If myLine.InHotSpot(mx, my) Then
                    myLine.ShowGrabHandles = True
                    If XDoc.JobType = Global.XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
                        myLine.DrawArrow(myLine.LastQuadrant, Global.XDoc.AldaZo.cLine.Strategies.ForBatch)
                    Else
                        myLine.DrawArrow(myLine.LastQuadrant, Global.XDoc.AldaZo.cLine.Strategies.ForJob)
                    End If
                Else
                    myLine.ShowGrabHandles = False
                    If XDoc.JobType = Global.XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
                        myLine.DrawArrow(myLine.LastQuadrant, Global.XDoc.AldaZo.cLine.Strategies.ForBatch)
                    Else
                        myLine.DrawArrow(myLine.LastQuadrant, Global.XDoc.AldaZo.cLine.Strategies.ForJob)
                    End If
                End If
            Next
            RepaintObjects()
            dm.ControlPanes(0).Text = XDoc.DesignName
            Me.PropertyGrid1.SelectedObject = Me.XDoc
        Catch ex As Exception
            Dim tmp As String = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the saved pane layout only when dm.ControlPanes(0) is hidden, and forces all panes
    ''' visible when ShowIfDown is True. It then shows obj under TheCaption. Errors are swallowed;
    ''' tmp only holds the message.
    ''' </summary>
    Private Sub xDoc_RefreshProperties(ByVal obj As Object, ByVal ShowIfDown As Boolean, ByVal TheCaption As String) Handles XDoc.RefreshProperties
        Dim tmp As String
        Try
            If Not dm.ControlPanes(0).IsVisible Then
                LoadPropertyDockingInfo()
            End If

            If ShowIfDown = True Then
                dm.ShowAll()
                Me.PropertyGrid1.HelpVisible = True
            End If
            dm.ControlPanes(0).Text = TheCaption
            Me.PropertyGrid1.SelectedObject = obj
        Catch ex As Exception
            tmp = ex.Message
        Finally
            tmp = ""
        End Try
    End Sub

    ''' <summary>
    ''' Always shows all panes and selects the document itself, whereas a single click leaves pane
    ''' visibility as it is.
    ''' </summary>
    Private Sub WorkArea_DblClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tmp As String
        Try
            dm.ShowAll()
            dm.ControlPanes(0).Text = XDoc.DesignName
            Me.PropertyGrid1.SelectedObject = Me.XDoc
            Me.PropertyGrid1.HelpVisible = True
        Catch ex As Exception
            tmp = ex.Message
        Finally
            tmp = ""
        End Try

    End Sub

    ''' <summary>
    ''' Chooses the property grid's object: the first selected icon in CRObjectArray order,
    ''' captioned Name (Alias), for example "Load1 (L)". When no icon is selected, the document is
    ''' shown under its DesignName. When WasPropertiesUp is set, the saved layout is reloaded and
    ''' shown even if ShowIfDown is False.
    ''' </summary>
    Private Sub FindProperties(ByVal ShowIfDown As Boolean)
        Dim tmp As String
        Dim foundIcon As Boolean = False
        Try
            If ShowIfDown = True Then
                dm.ShowAll()
            End If

            If Globals.WasPropertiesUp = True Then
                LoadPropertyDockingInfo()
                dm.ShowAll()
            End If

            For Each myIcon As XDoc.AldaZo.CRObjectIcon In Me.XDoc.CRObjectArray
                If myIcon.IsSelected = True Then
                    dm.ControlPanes(0).Text = myIcon.Name & " (" & myIcon.Alias & ")"
                    Me.PropertyGrid1.SelectedObject = myIcon

                    Me.PropertyGrid1.HelpVisible = True
                    foundIcon = True
                    Exit For
                End If
            Next

            If foundIcon = False Then
                dm.ControlPanes(0).Text = XDoc.DesignName
                Me.PropertyGrid1.SelectedObject = Me.XDoc
                Me.PropertyGrid1.HelpVisible = True
            End If
        Catch ex As Exception
            tmp = ex.Message
        Finally
            tmp = ""
        End Try
    End Sub

    ''' <summary>
    ''' Handles only CRProcessCommand payloads; other objects and unknown commands are ignored. On a
    ''' server error the cursor is reset before Globals builds the message.
    ''' </summary>
    Private Sub MyConnection_DataReceived(ByVal data As Object)
        If TypeOf data Is PelreTo.PririRia.CRProcessCommand Then
            Dim myProcess As PelreTo.PririRia.CRProcessCommand = CType(data, PelreTo.PririRia.CRProcessCommand)
            If Not myProcess Is Nothing Then
                Select Case myProcess.Command
                    Case "SENDCLIENTINFO"
                        RaiseEvent SendClientInfoEvent(myProcess.ObjectToProcess)
                    Case "PROCESSSERVERERROR"
                        Me.Cursor = Cursors.Default
                        Globals.BuildServerErrorMessage(myProcess.ObjectToProcess)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first selected icon in array order. It returns Nothing when no icon is selected
    ''' or the enumeration throws, and never returns the document itself, unlike FindProperties.
    ''' </summary>
    Public Function GetSelectedObject() As Object
        Dim oIcon As XDoc.AldaZo.CRObjectIcon
        Try
            oIcon = Nothing
            For Each oIcon In Me.XDoc.CRObjectArray
                If oIcon.IsSelected = True Then
                    Return oIcon
                End If
            Next
        Catch ex As Exception
            oIcon = Nothing
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Delete removes every selected icon and then the last connector that shows grab handles.
    ''' Return is marked handled and F4 opens the properties. The whole Delete path is skipped while
    ''' the property grid has focus or the document is renaming, so the key still edits text there.
    ''' </summary>
    Private Sub XFormDoc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim cIcons As ArrayList
        Dim cIcon As XDoc.AldaZo.Connections
        Dim connKey As String
        Dim FromObj, ToObj As String
        Dim connType As XDoc.AldaZo.cLine.cIOTypes
        Dim icon As XDoc.AldaZo.CRObjectIcon
        Dim fromObjIcon As XDoc.AldaZo.CRObjectIcon
        Dim toObjIcon As XDoc.AldaZo.CRObjectIcon
        Try
            If e.KeyValue = Keys.Delete Then
                If TypeOf sender Is XFormDoc Then
                    If TypeOf CType(sender, XFormDoc).ActiveControl Is PropertyGrid Then
                        Exit Sub
                    End If
                End If

                If Not XDoc Is Nothing Then
                    If XDoc.InRename = False Then
                        ' Selected icons are gathered into a separate list before any is deleted,
                        ' so the deletions happen outside the enumeration of CRObjectArray.
                        cIcons = New ArrayList
                        For Each icon In Me.XDoc.CRObjectArray
                            If icon.IsSelected = True Then
                                cIcons.Add(icon)
                            End If
                        Next

                        If cIcons.Count > 0 Then
                            For Each icon In cIcons
                                icon.DeleteCRObject()
                            Next
                        End If

                        cIcons.Clear()
                        cIcons = Nothing

                        ' connKey stays empty when no connector has grab handles, and the removal
                        ' is then skipped. If several connectors have handles, the loop keeps the
                        ' key and ends of the last one.
                        connKey = ""
                        For Each cIcon In XDoc.ConnectionArray
                            If cIcon.ShowGrabHandles = True Then
                                connKey = cIcon.ConnectionKey
                                FromObj = cIcon.FromCRObject
                                ToObj = cIcon.ToCRObject
                                connType = cIcon.IOType
                            End If
                        Next
                        If connKey <> "" Then
                            Try
                                Try
                                    ' For a Reference connection, the source icon drops the join
                                    ' structure it held for the target. A failed lookup or removal
                                    ' is ignored, and the connection is still removed.
                                    If connType = Global.XDoc.AldaZo.cLine.cIOTypes.Reference Then
                                        Dim item As XDoc.AldaZo.CRObjectIcon = Me.XDoc.CRObjectArray.ItemData(FromObj)
                                        If Not item Is Nothing Then
                                            item.RemoveJoinFileStructure(ToObj)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                                Try
                                    ' A DataBeacon at the target end becomes stand-alone once this
                                    ' incoming connection is deleted.
                                    Dim item As XDoc.AldaZo.CRObjectIcon = Me.XDoc.CRObjectArray.ItemData(ToObj)
                                    If TypeOf item Is XDoc.AldaZo.DataBeaconCRObjectIcon Then
                                        Dim db As XDoc.AldaZo.DataBeaconCRObjectIcon = CType(item, XDoc.AldaZo.DataBeaconCRObjectIcon)
                                        db.IsStandAlone = True
                                    End If
                                Catch ex As Exception
                                End Try

                                ' Removal comes after the two steps above and before the
                                ' run-condition reset below, so the IsConnected checks run once
                                ' this connection is gone.
                                XDoc.ConnectionArray.Remove(connKey)

                                Try
                                    ' In a job sequence, a Batch, Exec, FTP, Mail or DataBeacon
                                    ' icon at either end that is no longer connected has its run
                                    ' condition reset to a stand-alone one (Mail: when the job aborts; the others: before the job). For each type only one icon is
                                    ' checked, and the source end wins when both ends are of that
                                    ' type.
                                    If XDoc.JobType = Global.XDoc.AldaZo.XDocument.JobTypes.BatchProcess Then
                                        toObjIcon = Me.XDoc.CRObjectArray.ItemData(ToObj)
                                        fromObjIcon = Me.XDoc.CRObjectArray.ItemData(FromObj)
                                        If TypeOf fromObjIcon Is XDoc.AldaZo.BatchCRObjectIcon _
                                        Or TypeOf toObjIcon Is XDoc.AldaZo.BatchCRObjectIcon Then
                                            icon = Nothing
                                            If TypeOf fromObjIcon Is XDoc.AldaZo.BatchCRObjectIcon Then
                                                icon = fromObjIcon
                                            ElseIf TypeOf toObjIcon Is XDoc.AldaZo.BatchCRObjectIcon Then
                                                icon = toObjIcon
                                            End If

                                            If Not icon Is Nothing Then
                                                Dim bIsConnected As Boolean = False
                                                bIsConnected = icon.IsConnected
                                                If bIsConnected = False Then
                                                    CType(icon, XDoc.AldaZo.BatchCRObjectIcon).RunWhen = Global.XDoc.AldaZo.BatchCRObjectIcon.BatchSendWhenTypes.JobStarts
                                                End If
                                            End If
                                        End If
                                        ' For example, deleting the only link between a Mail icon
                                        ' and an Exec icon resets the Mail icon to JobAborts and
                                        ' the Exec icon to BeforeJob, each only if IsConnected
                                        ' reports it unconnected.
                                        If TypeOf fromObjIcon Is XDoc.AldaZo.ExecCRObjectIcon _
                                        Or TypeOf toObjIcon Is XDoc.AldaZo.ExecCRObjectIcon Then
                                            icon = Nothing
                                            If TypeOf fromObjIcon Is XDoc.AldaZo.ExecCRObjectIcon Then
                                                icon = fromObjIcon
                                            ElseIf TypeOf toObjIcon Is XDoc.AldaZo.ExecCRObjectIcon Then
                                                icon = toObjIcon
                                            End If

                                            If Not icon Is Nothing Then
                                                Dim bIsConnected As Boolean = False
                                                bIsConnected = icon.IsConnected
                                                If bIsConnected = False Then
                                                    CType(icon, XDoc.AldaZo.ExecCRObjectIcon).Execute = Global.XDoc.AldaZo.ExecCRObjectIcon.ExecRuntimes.BeforeJob
                                                End If
                                            End If
                                        End If
                                        If TypeOf fromObjIcon Is XDoc.AldaZo.FTPCRObjectIcon _
                                        Or TypeOf toObjIcon Is XDoc.AldaZo.FTPCRObjectIcon Then
                                            icon = Nothing
                                            If TypeOf fromObjIcon Is XDoc.AldaZo.FTPCRObjectIcon Then
                                                icon = fromObjIcon
                                            ElseIf TypeOf toObjIcon Is XDoc.AldaZo.FTPCRObjectIcon Then
                                                icon = toObjIcon
                                            End If

                                            If Not icon Is Nothing Then
                                                Dim bIsConnected As Boolean = False
                                                bIsConnected = icon.IsConnected
                                                If bIsConnected = False Then
                                                    CType(icon, XDoc.AldaZo.FTPCRObjectIcon).Execute = Global.XDoc.AldaZo.FTPCRObjectIcon.FTPRuntimes.BeforeJob
                                                End If
                                            End If
                                        End If
                                        If TypeOf fromObjIcon Is XDoc.AldaZo.MailCRObjectIcon _
                                        Or TypeOf toObjIcon Is XDoc.AldaZo.MailCRObjectIcon Then
                                            icon = Nothing
                                            If TypeOf fromObjIcon Is XDoc.AldaZo.MailCRObjectIcon Then
                                                icon = fromObjIcon
                                            ElseIf TypeOf toObjIcon Is XDoc.AldaZo.MailCRObjectIcon Then
                                                icon = toObjIcon
                                            End If

                                            If Not icon Is Nothing Then
                                                Dim bIsConnected As Boolean = False
                                                bIsConnected = icon.IsConnected
                                                If bIsConnected = False Then
                                                    CType(icon, XDoc.AldaZo.MailCRObjectIcon).SendWhen = Global.XDoc.AldaZo.MailCRObjectIcon.MailSendWhenTypes.JobAborts
                                                End If
                                            End If
                                        End If
                                        If TypeOf fromObjIcon Is XDoc.AldaZo.DataBeaconCRObjectIcon _
                                        Or TypeOf toObjIcon Is XDoc.AldaZo.DataBeaconCRObjectIcon Then
                                            icon = Nothing
                                            If TypeOf fromObjIcon Is XDoc.AldaZo.DataBeaconCRObjectIcon Then
                                                icon = fromObjIcon
                                            ElseIf TypeOf toObjIcon Is XDoc.AldaZo.DataBeaconCRObjectIcon Then
                                                icon = toObjIcon
                                            End If

                                            If Not icon Is Nothing Then
                                                Dim bIsConnected As Boolean = False
                                                bIsConnected = icon.IsConnected
                                                If bIsConnected = False Then
                                                    CType(icon, XDoc.AldaZo.DataBeaconCRObjectIcon).Execute = Global.XDoc.AldaZo.DataBeaconCRObjectIcon.DataBeaconRuntimes.BeforeJob
                                                End If
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try

                            Catch ex As Exception
                            End Try
                        End If
                        ' Redraws whether or not anything was deleted.
                        RepaintObjects()
                    End If
                End If
            End If

            ' Return is marked handled, and no other action is taken for it here.
            If e.KeyValue = Keys.Return Then
                e.Handled = True
            End If

            ' F4 forces the property pane visible for the current selection.
            If e.KeyValue = Keys.F4 Then
                FindProperties(True)
            End If
        Catch ex As Exception
            ' Only errors outside the inner Try blocks reach this message box.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        Finally
            icon = Nothing
            cIcon = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Detaches this form's handlers only if ValidateConnection still accepts the connection. In
    ''' every case it then resets the cursor and marks the global connection invalid.
    ''' </summary>
    Public Sub ServerConnectionClosed()
        Dim gFuncs As New PelreTo.PririRia.CRGlobalFunctions

        Try
            If Not Globals.MyConnection Is Nothing Then
                If gFuncs.ValidateConnection(Globals.MyConnection, False) = True Then
                    RemoveHandler Globals.MyConnection.DataReceived, AddressOf MyConnection_DataReceived
                    RemoveHandler Globals.MyConnection.ConnectionClosed, AddressOf ServerConnectionClosed
                End If
            End If

            Me.Cursor = Cursors.Default
            Globals.ValidConnection = False
        Catch ex As Exception
        Finally
        End Try
    End Sub
    
    ''' <summary>
    ''' Records the position for the hot-spot test in WorkArea_Click.
    ''' </summary>
    Private Sub WorkArea_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mx = e.X
        my = e.Y
    End Sub

    Public Sub WorkArea_OnVScroll()
        RepaintObjects()
    End Sub

    Public Sub WorkArea_OnHScroll()
        RepaintObjects()
    End Sub

    ''' <summary>
    ''' Answering Yes raises OnClosingSave so the owner can save. Answering No goes on to close
    ''' without saving. The prompt appears only when DocumentChanged is set.
    ''' </summary>
    Private Sub XFormDoc_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim gFuncs As New PelreTo.PririRia.CRGlobalFunctions
        Dim SaveRequested As Boolean = False

        ' The Finally runs even after Exit Sub, so SaveRequested decides whether the close goes
        ' ahead. It is True only when Yes was answered and the design is still changed. Example:
        ' Yes, followed by a save that clears DocumentChanged, gives e.Cancel False and
        ' SaveRequested False, so the Finally raises OnClosingDoc and the form closes.
        Try
            If Not XDoc Is Nothing Then
                If XDoc.DocumentChanged = True Then
                    If MsgBox("Save Changes to " & XDoc.DesignName & "?", MsgBoxStyle.YesNo, "Save Changes?") = MsgBoxResult.Yes Then
                        RaiseEvent OnClosingSave(Me)
                        ' The window stays open while the design is still unsaved, e.g. after a
                        ' cancelled save.
                        e.Cancel = XDoc.DocumentChanged
                        SaveRequested = e.Cancel
                        Exit Sub
                    End If
                End If
            End If

            ' These handlers are removed so they do not stay attached to the global connection
            ' after this form closes.
            If Not Globals.MyConnection Is Nothing Then
                RemoveHandler Globals.MyConnection.DataReceived, AddressOf MyConnection_DataReceived
                RemoveHandler Globals.MyConnection.ConnectionClosed, AddressOf ServerConnectionClosed
            End If

            ' The layout is written before WasPropertiesUp is read and before the panes are
            ' hidden, so the file and the flag both record the state as the user left it.
            Try
                SavePropertyDockingInfo()
                Globals.WasPropertiesUp = dm.ControlPanes(0).IsVisible
            Catch ex As Exception
                Dim tmp As String = ex.Message
            Finally
                KillProperties()
            End Try
        Catch ex As Exception
            Dim tmp As String = ex.Message
        Finally
            ' e.Cancel is cleared here as well, which overrides any earlier cancel on every path
            ' except a pending save.
            If Not SaveRequested Then
                RaiseEvent OnClosingDoc(Me)
                Me.Cursor = Cursors.Default
                IsClosing = True
                e.Cancel = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes the layout to propdock.xml in the application base directory, replacing any earlier
    ''' file; a backslash is added when the base path lacks a trailing one. Errors are ignored, and
    ''' the stream is closed in Finally.
    ''' </summary>
    Private Sub SavePropertyDockingInfo()
        Dim fs As System.IO.FileStream
        Try
            Dim BaseDirectory As String = System.AppDomain.CurrentDomain.BaseDirectory
            If BaseDirectory(BaseDirectory.Length - 1) <> "\" Then
                BaseDirectory = BaseDirectory & "\"
            End If

            fs = New FileStream(BaseDirectory & "propdock.xml", FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
            Me.dm.SaveAsXML(fs)
        Catch ex As Exception
        Finally
            If Not fs Is Nothing Then
                fs.Close()
            End If
            fs = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Restores the layout from propdock.xml only when the file exists. The first pane's visibility
    ''' is read before loading, and if it was hidden the pane is closed again afterwards, so the
    ''' call restores the layout without showing a hidden pane.
    ''' </summary>
    Private Sub LoadPropertyDockingInfo()
        Dim fs As System.IO.FileStream
        Try
            Dim BaseDirectory As String = System.AppDomain.CurrentDomain.BaseDirectory
            If BaseDirectory(BaseDirectory.Length - 1) <> "\" Then
                BaseDirectory = BaseDirectory & "\"
            End If

            fs = Nothing
            Dim WasVisible As Boolean = dm.ControlPanes(0).IsVisible
            If System.IO.File.Exists(BaseDirectory & "propdock.xml") Then
                fs = New FileStream(BaseDirectory & "propdock.xml", FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
                dm.LoadFromXML(fs)
                If WasVisible = False Then
                    dm.ControlPanes(0).Close()
                End If
            End If
        Catch ex As Exception
        Finally
            If Not fs Is Nothing Then
                fs.Close()
            End If
            fs = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Activating a document window reselects its properties. The pane is forced visible only when
    ''' it was up as the last window lost focus.
    ''' </summary>
    Private Sub XFormDoc_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Dim tmp As String
        Try
            RaiseEvent DesignerActivated(Me)

            If Globals.WasPropertiesUp = True Then
                FindProperties(True)
            Else
                FindProperties(False)
            End If
        Catch ex As Exception
            tmp = ex.Message
        Finally
            tmp = ""
        End Try
    End Sub

    ''' <summary>
    ''' Records the pane's visibility for the next activation and saves the layout unless the form
    ''' is closing. It always hides the panes afterwards, so each document window shows properties
    ''' only while it is active.
    ''' </summary>
    Private Sub XFormDoc_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Dim tmp As String
        Try
            Globals.WasPropertiesUp = dm.ControlPanes(0).IsVisible
            If IsClosing = False Then
                SavePropertyDockingInfo()
            End If
        Catch ex As Exception
            tmp = ex.Message
        Finally
            KillProperties()
        End Try
    End Sub

#End Region

End Class
