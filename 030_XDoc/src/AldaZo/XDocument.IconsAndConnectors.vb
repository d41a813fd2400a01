' Places designer icons on a container and links them with connectors. AddCRObjectIcon picks an
' icon class from a drag-type string and wires its events. It then snaps the drop point to the
' grid, tags the icon with a fresh key index and stores it in CRObjectArray. CRObjectIconHitTest
' finds the icon under a point and passes the source and target icons to AddConnector, which
' validates the pair, styles the line by its IO type and stores it in ConnectionArray.
' ReDrawConnectors repaints every stored connection by looking icons up through the tags each
' connection recorded. SaveSnapshot renders the grid and connectors into the off-screen
' BufferBitmap.
Imports XDoc.Infrastructure.CRObjects
Imports XDoc.Infrastructure.Enums
Imports PelreTo
Imports ActiproSoftware.SyntaxEditor
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports XDoc.Infrastructure.CRObjects.BatchJobCRObject
Imports XDoc.Infrastructure.CRObjects.BatchStatusReportCRObject
Imports XDoc.Infrastructure.Connections
Imports XDoc.Infrastructure.FTP
Imports XDoc.Infrastructure.MailEvents

Namespace AldaZo
    Partial Public Class XDocument
        Implements ISerializable

#Region "Private and Friend Variables"
#End Region

#Region "Delegates and Events"
#End Region

#Region "Public Methods, Properties, and Functions"
        ''' <summary>
        ''' Builds the icon for one dropped item and returns it already registered in CRObjectArray.
        ''' pX and pY are screen coordinates; they are converted to container client coordinates and
        ''' snapped to the grid. A False tbIconSize gives large icons and True gives small ones, the
        ''' same mapping ResizeIcons uses.
        ''' </summary>
        Public Function AddCRObjectIcon(ByVal LargeImages As ImageList, ByVal SmallImages As ImageList, ByVal tbIconSize As Boolean, ByVal DragType As String, ByVal pX As Integer, ByVal pY As Integer) As CRObjectIcon
            Dim pt As System.Drawing.Point
            Dim screenPt As System.Drawing.Point
            screenPt = New System.Drawing.Point
            pt = New System.Drawing.Point
            Dim iX, iY As Integer
            Dim pCRObjectIcon As CRObjectIcon

            ' Each branch is an exact string comparison against DragType, and the same DragType
            ' string is passed into every constructor. Any value that matches no branch falls
            ' through to GenericCRObjectIcon at the end of the chain.
            If DragType = "Text" Then
                pCRObjectIcon = New TextCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "EDI" Then
                pCRObjectIcon = New EDICRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "HASH" Then
                pCRObjectIcon = New HashCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "MEMORYTABLE" Then
                pCRObjectIcon = New MemoryTableCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "ODBC" Then
                pCRObjectIcon = New ODBCCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "ABAP" Then
                pCRObjectIcon = New SAPBAPICRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "SAPBW" Then
                pCRObjectIcon = New SAPBWCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "SAPQUERY" Then
                pCRObjectIcon = New SAPQUERYCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "SAPTBL" Then
                pCRObjectIcon = New SAPTBLCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "IDOC" Then
                pCRObjectIcon = New ODBCCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "OLEDB" Then
                pCRObjectIcon = New OLEDBCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "EXCEL" Then
                pCRObjectIcon = New ExcelCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "ACCESS" Then
                pCRObjectIcon = New AccessCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "PROV" Then
                pCRObjectIcon = New PROVCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "ODPNET" Then
                pCRObjectIcon = New ODPNETCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "DBSWITCH" Then
                pCRObjectIcon = New DBSwitchCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "DBSWITCHER" Then
                pCRObjectIcon = New DBSwitcherCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "MSSQL" Then
                pCRObjectIcon = New MSSQLCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "SQLBULK" Then
                pCRObjectIcon = New MSSQLBULKCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "MYSQL" Then
                pCRObjectIcon = New MySQLCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "BSDB" Then
                ' BSDB and SQLITE build the same class and differ only in RunningAs. That property
                ' is set right after construction, before the icon is sized, added to its parent
                ' or positioned.
                pCRObjectIcon = New BSDBCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
                CType(pCRObjectIcon, BSDBCRObjectIcon).RunningAs = BSDBCRObjectIcon.BSDBRunningAs.ValtaTecDatabase
            ElseIf DragType = "SQLITE" Then
                pCRObjectIcon = New BSDBCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
                CType(pCRObjectIcon, BSDBCRObjectIcon).RunningAs = BSDBCRObjectIcon.BSDBRunningAs.SQLite
            ElseIf DragType = "XTREME" Then
                ' XTREME and POSTGRESQL share PGDBCRObjectIcon, and the two bulk variants below
                ' share PGCPCRObjectIcon. In each pair, RunningAs alone selects the target.
                pCRObjectIcon = New PGDBCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
                CType(pCRObjectIcon, PGDBCRObjectIcon).RunningAs = PGDBCRObjectIcon.PGDBRunningAs.XtremeData
            ElseIf DragType = "POSTGRESQL" Then
                pCRObjectIcon = New PGDBCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
                CType(pCRObjectIcon, PGDBCRObjectIcon).RunningAs = PGDBCRObjectIcon.PGDBRunningAs.PostgreSQL
            ElseIf DragType = "XTREMEBULK" Then
                pCRObjectIcon = New PGCPCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
                CType(pCRObjectIcon, PGCPCRObjectIcon).RunningAs = PGCPCRObjectIcon.PGCPRunningAs.XtremeData
            ElseIf DragType = "POSTGRESQLBULK" Then
                pCRObjectIcon = New PGCPCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
                CType(pCRObjectIcon, PGCPCRObjectIcon).RunningAs = PGCPCRObjectIcon.PGCPRunningAs.PostgreSQL
            ElseIf DragType = "DB2DOTNET" Then
                pCRObjectIcon = New DB2CRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "DB2PROC" Then
                pCRObjectIcon = New DB2SPCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "DB2BULK" Then
                pCRObjectIcon = New DB2BulkCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "NZBULK" Then
                pCRObjectIcon = New NZBULKCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "NZBULKSA" Then
                pCRObjectIcon = New NZBULKSACRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "NZSP" Then
                pCRObjectIcon = New NZSPCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "TDDN" Then
                pCRObjectIcon = New TDDNCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "TDFL" Then
                pCRObjectIcon = New TDFLCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "TDML" Then
                pCRObjectIcon = New TDMLCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "TDFLSA" Then
                pCRObjectIcon = New TDFLSACRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "TDMLSA" Then
                pCRObjectIcon = New TDMLSACRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "TDSP" Then
                pCRObjectIcon = New TDSPCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "XFORM" Then
                pCRObjectIcon = New JoinCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "COMMENT" Then
                pCRObjectIcon = New CommentCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "EXEC" Then
                pCRObjectIcon = New ExecCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "RUNSQL" Then
                pCRObjectIcon = New RunSQLCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "RETAILLINK" Then
                pCRObjectIcon = New WRLCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "ORCL" Then
                pCRObjectIcon = New ORCLCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "FTP" Then
                pCRObjectIcon = New FTPCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "MAPDRIVE" Then
                pCRObjectIcon = New MapDriveCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "FASTCOPY" Then
                pCRObjectIcon = New FastCopyCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "PARAM" Then
                pCRObjectIcon = New ParamCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "PERFBOOK" Then
                pCRObjectIcon = New PerfBookCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "BEACON" Then
                pCRObjectIcon = New DataBeaconCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
                ' Beacon icons are the only ones seeded from document state at creation: they take
                ' the document's current builder and watermark locations.
                CType(pCRObjectIcon, DataBeaconCRObjectIcon).BuilderLocation = m_CurrentDBBuilderLocation
                CType(pCRObjectIcon, DataBeaconCRObjectIcon).WatermarkLocation = m_CurrentDBWatermarkLocation
            ElseIf DragType = "MAIL" Then
                pCRObjectIcon = New MailCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "BATCH" Then
                pCRObjectIcon = New BatchCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "BATCHJOB" Then
                pCRObjectIcon = New BATCHJobCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "STOPNOW" Then
                pCRObjectIcon = New BATCHStopCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "IF_LOGIC" Then
                pCRObjectIcon = New BATCHIfCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "ELSEIF_LOGIC" Then
                pCRObjectIcon = New BATCHElseIfCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "ELSE_LOGIC" Then
                pCRObjectIcon = New BATCHElseCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "ENDIF_LOGIC" Then
                pCRObjectIcon = New BATCHEndIfCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "FOLDERWATCH" Then
                pCRObjectIcon = New BATCHFolderWatchCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "LOOP_LOGIC" Then
                pCRObjectIcon = New BATCHLoopLogicCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "WAITFORJOBS" Then
                pCRObjectIcon = New BATCHWaitForJobsCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            ElseIf DragType = "STATUSRPT" Then
                pCRObjectIcon = New BATCHStatusReportCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            Else
                pCRObjectIcon = New GenericCRObjectIcon(Me, m_Container, DragType, m_PtrConn, m_ServerWaitTime)
            End If
            ' m_CRObjectIcon holds the new icon only while handlers are attached and the initial
            ' mouse-down runs; it is cleared before returning. The handlers stay attached to the
            ' icon object itself.
            m_CRObjectIcon = pCRObjectIcon

            AddHandler m_CRObjectIcon.CRObjectDeleted, AddressOf CRObjectDeletedEvent
            AddHandler m_CRObjectIcon.CRObjectMouseDown, AddressOf CRObjectMouseDown
            AddHandler m_CRObjectIcon.RepaintObjects, AddressOf FireRepaintObjectsEvent
            AddHandler m_CRObjectIcon.CRObjectConvertTo, AddressOf ConvertObjectTo
            ' Only BatchCRObjectIcon exposes CodeStoreClick. The cast is therefore guarded by the
            ' same BATCH test that chose that class, and it would fail for any other icon type.
            If DragType = "BATCH" Then
                AddHandler CType(m_CRObjectIcon, BatchCRObjectIcon).CodeStoreClick, AddressOf CodeStore_Click
            End If

            pCRObjectIcon.LargeIconImages = LargeImages
            pCRObjectIcon.SmallIconImages = SmallImages

            ' The counter is incremented before it is appended to the tag, so each icon made here
            ' gets a new suffix. This method only ever increases the counter, so suffixes are not
            ' reused after an icon is deleted.
            CRObjectKeyIndex = CRObjectKeyIndex + 1
            If tbIconSize = False Then
                pCRObjectIcon.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons
            Else
                pCRObjectIcon.ViewIconSize = CRObjectIcon.CRObjectIconSize.SmallIcons
            End If

            ' AddToParent runs after the icon size is chosen but before GridSize, Left and Top are
            ' assigned.
            pCRObjectIcon.AddToParent(DragType)

            pCRObjectIcon.GridSize = m_GridSize
            screenPt.X = pX
            screenPt.Y = pY
            ' Screen-to-client conversion must come before snapping, because the grid is anchored
            ' at the container's client origin.
            pt = m_Container.PointToClient(screenPt)
            ' put the icon in the grid
            iX = pt.X Mod m_GridSize
            ' A point left of the client area gives a negative remainder, which is always below
            ' half. Such a point is therefore moved to zero; for example, -7 with a grid of 10
            ' becomes 0.
            If iX < (m_GridSize / 2) Then
                pt.X = pt.X - iX
            Else
                pt.X = pt.X + (m_GridSize - iX)
            End If
            ' Find y difference
            iY = pt.Y Mod m_GridSize
            If iY < (m_GridSize / 2) Then
                pt.Y = pt.Y - iY
            Else
                pt.Y = pt.Y + (m_GridSize - iY)
            End If

            pCRObjectIcon.Left = pt.X
            pCRObjectIcon.Top = pt.Y

            ' The tag becomes the icon's identity. Connections store it, connection keys are built
            ' from it, and CRObjectArray.ItemData is queried with it in the hit test and redraw
            ' code.
            pCRObjectIcon.Tag = Trim(pCRObjectIcon.Tag) & Trim(CStr(CRObjectKeyIndex))
            CRObjectArray.Add(pCRObjectIcon)

            ' Runs the same handler the icon raises on mouse down, passing the new icon, before
            ' the temporary reference is cleared.
            CRObjectMouseDown(pCRObjectIcon)
            m_CRObjectIcon = Nothing

            ' Marks the document as modified for every icon added through this path.
            m_DocChanged = True
            Return pCRObjectIcon
        End Function

        ''' <summary>
        ''' Passes Index straight to CRObjectArray, so range handling is whatever that collection
        ''' does.
        ''' </summary>
        Public Function GetCRObjectLabelPointer(ByVal Index As Integer) As System.Windows.Forms.Label
            Return CRObjectArray(Index).CRObjectLabel
        End Function

        ''' <summary>
        ''' Reapplies the icon size to every stored icon. The container is invalidated only when at
        ''' least one icon exists, so an empty document triggers no repaint.
        ''' </summary>
        Public Sub ResizeIcons(ByVal tbLargeSmallPushed As Boolean)
            Dim x As Integer = CRObjectArray.Count
            If x > 0 Then
                For Each pCRObjectIcon As CRObjectIcon In CRObjectArray
                    If tbLargeSmallPushed = False Then
                        pCRObjectIcon.ViewIconSize = CRObjectIcon.CRObjectIconSize.LargeIcons
                    Else
                        pCRObjectIcon.ViewIconSize = CRObjectIcon.CRObjectIconSize.SmallIcons
                    End If
                Next pCRObjectIcon
                m_Container.Invalidate()
            End If
        End Sub
#End Region
#Region "Public Methods for Connectors"
        ''' <summary>
        ''' Redraws every stored connection onto the given Graphics. Each connection's g is
        ''' repointed to that surface and stays so after the call. Both end labels are found by the
        ''' tags saved in AddConnector, and the line strategy follows the job type: ForBatch for
        ''' batch processes and ForJob otherwise.
        ''' </summary>
        Public Sub ReDrawConnectors(ByVal g As Graphics)
            Dim tConn As Connections
            If ConnectionArray.Count < 1 Then Exit Sub
            For Each tConn In ConnectionArray
                tConn.g = g
                If m_JobType = JobTypes.BatchProcess Then
                    tConn.ConnectTheseLabels(True, CRObjectArray.ItemData(tConn.FromCRObject).CRObjectLabel, _
                                             CRObjectArray.ItemData(tConn.ToCRObject).CRObjectLabel, cLine.Strategies.ForBatch)
                Else
                    tConn.ConnectTheseLabels(True, CRObjectArray.ItemData(tConn.FromCRObject).CRObjectLabel, _
                                             CRObjectArray.ItemData(tConn.ToCRObject).CRObjectLabel, cLine.Strategies.ForJob)
                End If
            Next tConn
        End Sub

        ''' <summary>
        ''' Rebuilds the off-screen buffer in this order: a new bitmap compatible with the
        ''' container's display, then a cleared background, the grid dots, the connectors, and
        ''' finally the previous snapshot drawn at the origin. The old bitmap is disposed only after
        ''' it has been drawn. BufferGraphics stays bound to the new bitmap, so later drawing
        ''' through it lands in BufferBitmap.
        ''' </summary>
        Public Sub SaveSnapshot()
            Dim pBitMap As System.Drawing.Bitmap
            Dim pSize As New System.Drawing.Size
            Dim pRect As System.Drawing.Rectangle
            Dim pContainerGraphics As System.Drawing.Graphics

            pContainerGraphics = m_Container.CreateGraphics
            ' This Bitmap overload takes its resolution from the container's Graphics, so that
            ' temporary Graphics can be disposed as soon as the bitmap exists.
            pBitMap = New System.Drawing.Bitmap(m_Container.Size.Width, m_Container.Size.Height, pContainerGraphics)
            pContainerGraphics.Dispose()
            ' The previous BufferGraphics is bound to the old bitmap and is released before being
            ' replaced.
            If BufferGraphics IsNot Nothing Then
                BufferGraphics.Dispose()
            End If
            BufferGraphics = Drawing.Graphics.FromImage(pBitMap)
            BufferGraphics.Clear(m_Container.BackColor)

            pSize.Height = m_GridSize
            pSize.Width = m_GridSize
            ' Only the size is set; as a structure, the Rectangle keeps its default location of
            ' 0,0, so the grid starts at the client origin.
            pRect.Size = m_Container.Size
            ' DrawGrid places dots at GridSize spacing and uses the back color to pick a
            ' contrasting dot color.
            System.Windows.Forms.ControlPaint.DrawGrid(BufferGraphics, pRect, pSize, m_Container.BackColor)
            ReDrawConnectors(BufferGraphics)
            If BufferBitmap IsNot Nothing Then
                BufferGraphics.DrawImage(BufferBitmap, 0, 0)
                BufferBitmap.Dispose()
            End If
            BufferBitmap = pBitMap
        End Sub

        ''' <summary>
        ''' Finds the icon whose label rectangle contains X,Y and, if one is found, connects
        ''' FromCRObjectTag to it. The coordinates must be in the same space as the labels' Left and
        ''' Top. Every icon is tested, so when labels overlap, the last match in CRObjectArray order
        ''' wins. With no match, nothing is connected and no event is raised.
        ''' </summary>
        Public Sub CRObjectIconHitTest(ByVal FromCRObjectTag As String, ByVal X As Long, ByVal Y As Long)
            Dim icnt As Integer
            Dim pt(3) As Point
            Dim pPath As New System.Drawing.Drawing2D.GraphicsPath

            Dim pCRObjectIcon As CRObjectIcon
            Dim pLabel As Windows.Forms.Label
            Dim ToCRObjectTag As String = ""

            icnt = CRObjectArray.Count
            If icnt > 0 Then
                For Each pCRObjectIcon In CRObjectArray
                    pLabel = pCRObjectIcon.CRObjectLabel

                    ' The four corners are added in the order top-left, bottom-left, bottom-right,
                    ' top-right, forming the label's bounding rectangle as a closed polygon.
                    pt(0).X = pLabel.Left
                    pt(0).Y = pLabel.Top

                    pt(1).X = pLabel.Left
                    pt(1).Y = pLabel.Top + pLabel.Height

                    pt(2).X = pLabel.Left + pLabel.Width
                    pt(2).Y = pLabel.Top + pLabel.Height

                    pt(3).X = pLabel.Left + pLabel.Width
                    pt(3).Y = pLabel.Top

                    pPath.AddPolygon(pt)
                    If pPath.IsVisible(X, Y) = True Then
                        ToCRObjectTag = pCRObjectIcon.Tag
                    End If
                    ' Clearing the path after each test keeps every label's polygon separate.
                    ' Without the reset, figures would accumulate and a point inside an earlier
                    ' label would also match every later icon.
                    pPath.Reset()
                Next pCRObjectIcon
            End If
            pPath.Dispose()

            ' A drop on the source icon itself yields its own tag here and is passed on, leaving
            ' ValidateConnection to decide on a self-link.
            If ToCRObjectTag <> "" Then
                AddConnector(CRObjectArray.ItemData(FromCRObjectTag), CRObjectArray.ItemData(ToCRObjectTag))
            End If

        End Sub

        ''' <summary>
        ''' Creates and styles a connection between two icons after ValidateConnection accepts the
        ''' pair, then adds it to ConnectionArray. The drawing surface comes from the container when
        ''' one exists and is Nothing otherwise.
        ''' </summary>
        Public Sub AddConnector(ByVal FromCRObject As CRObjectIcon, ByVal ToCRObject As CRObjectIcon)
            Dim pNewConn As Connections
            Dim pGref As Drawing.Graphics
            Dim rtnvalid As cLine.cIOTypes
            Dim ConnKey As String

            If m_Container Is Nothing Then
                pGref = Nothing
            Else
                pGref = m_Container.CreateGraphics
            End If

            ' The key joins the two tags with the character 2; for example, tags A1 and B3 give
            ' A12B3.
            ConnKey = FromCRObject.Tag & "2" & ToCRObject.Tag

            ' On rejection, the Graphics created above is disposed. ConnectorAttached is still
            ' raised, so listeners get the event whether or not a connection was added.
            If ValidateConnection(FromCRObject, ToCRObject, ConnKey, rtnvalid) = False Then
                If pGref IsNot Nothing Then
                    pGref.Dispose()
                End If
                RaiseEvent ConnectorAttached()
                Exit Sub
            Else
                ' On acceptance, the Graphics is handed to the new connection rather than disposed
                ' here.
                pNewConn = New Connections(pGref)
                pNewConn.ShowArrow = True
                pNewConn.ShowGrabHandles = False
                ' rtnvalid, as left by ValidateConnection, sets both the line style and the IO
                ' role of each end. PrimaryInput is blue, Reference is gold and Output is dark
                ' green. Any other value leaves the connection's default pen and both icons' IO
                ' types unchanged.
                If rtnvalid = cLine.cIOTypes.PrimaryInput Then
                    pNewConn.IOType = cLine.cIOTypes.PrimaryInput
                    FromCRObject.IOType = CRObjectIcon.IOTypes.PrimaryInput
                    ToCRObject.IOType = CRObjectIcon.IOTypes.Transformer
                    pNewConn.PenColor = System.Drawing.Color.Blue
                    pNewConn.PenDashStyle = Drawing2D.DashStyle.Solid
                    pNewConn.PenWidth = 1
                End If
                If rtnvalid = cLine.cIOTypes.Reference Then
                    pNewConn.IOType = cLine.cIOTypes.Reference
                    FromCRObject.IOType = CRObjectIcon.IOTypes.Reference
                    ToCRObject.IOType = CRObjectIcon.IOTypes.Transformer
                    pNewConn.PenColor = System.Drawing.Color.Gold
                    pNewConn.PenDashStyle = Drawing2D.DashStyle.Solid
                    pNewConn.PenWidth = 1
                    ' Reference links are the only ones that also have the source icon create a
                    ' join file structure keyed by the target's tag.
                    FromCRObject.CreateNewJoinFileStructure(ToCRObject.Tag)
                End If
                If rtnvalid = cLine.cIOTypes.Output Then
                    pNewConn.IOType = cLine.cIOTypes.Output
                    FromCRObject.IOType = CRObjectIcon.IOTypes.Transformer
                    ToCRObject.IOType = CRObjectIcon.IOTypes.Output
                    pNewConn.PenColor = System.Drawing.Color.DarkGreen
                    pNewConn.PenDashStyle = Drawing2D.DashStyle.Solid
                    pNewConn.PenWidth = 1
                End If
                ' Draws the new line once, using the same strategy choice as ReDrawConnectors.
                If m_JobType = JobTypes.BatchProcess Then
                    pNewConn.ConnectTheseLabels(True, FromCRObject.CRObjectLabel, ToCRObject.CRObjectLabel, cLine.Strategies.ForBatch)
                Else
                    pNewConn.ConnectTheseLabels(True, FromCRObject.CRObjectLabel, ToCRObject.CRObjectLabel, cLine.Strategies.ForJob)
                End If
                ' Tags rather than object references are stored, so later redraws resolve the
                ' icons through CRObjectArray.ItemData.
                pNewConn.FromCRObject = FromCRObject.Tag
                pNewConn.ToCRObject = ToCRObject.Tag
                pNewConn.ConnectionKey = ConnKey

                ' Database target types have Action reset to InsertOnly on every new incoming
                ' connection, replacing whatever action they had before.
                If TypeOf ToCRObject Is ODBCCRObjectIcon Then
                    CType(ToCRObject, ODBCCRObjectIcon).Action = ODBCCRObjectIcon.ODBCActions.InsertOnly
                End If
                If TypeOf ToCRObject Is OLEDBCRObjectIcon Then
                    CType(ToCRObject, OLEDBCRObjectIcon).Action = OLEDBCRObjectIcon.OleDbActions.InsertOnly
                End If
                If TypeOf ToCRObject Is MSSQLCRObjectIcon Then
                    CType(ToCRObject, MSSQLCRObjectIcon).Action = MSSQLCRObjectIcon.MSSQLActions.InsertOnly
                End If
                If TypeOf ToCRObject Is MySQLCRObjectIcon Then
                    CType(ToCRObject, MySQLCRObjectIcon).Action = MySQLCRObjectIcon.MySQLActions.InsertOnly
                End If
                If TypeOf ToCRObject Is PROVCRObjectIcon Then
                    CType(ToCRObject, PROVCRObjectIcon).Action = PROVCRObjectIcon.PROVActions.InsertOnly
                End If
                If TypeOf ToCRObject Is ODPNETCRObjectIcon Then
                    CType(ToCRObject, ODPNETCRObjectIcon).Action = ODPNETCRObjectIcon.ODPNETActions.InsertOnly
                End If
                If TypeOf ToCRObject Is DBSwitchCRObjectIcon Then
                    CType(ToCRObject, DBSwitchCRObjectIcon).Action = DBSwitchCRObjectIcon.DBSwitchActions.InsertOnly
                End If
                If TypeOf ToCRObject Is DBSwitcherCRObjectIcon Then
                    CType(ToCRObject, DBSwitcherCRObjectIcon).Action = DBSwitcherCRObjectIcon.DBSwitcherActions.InsertOnly
                End If

                ' The connection is stored only after it is fully configured and drawn, so
                ' ReDrawConnectors never sees a partly set-up entry.
                ConnectionArray.Add(pNewConn)
                RaiseEvent ConnectorAttached()

                ' Only the accepted path marks the document as changed.
                m_DocChanged = True
            End If
        End Sub

#End Region


    End Class
End Namespace
