' Stand-in (not the vendor's code): the dock manager of Infragistics.Win.UltraWinDock, written from
' the calls the project makes. Each control pane's control sits in a DockableWindow (a caption with
' the pane's text, a close button and a docking menu over the control), which sits in a
' WindowDockingArea: docked to a side of HostControl, or in a small floating tool window. Closing
' panes or areas hides them, ShowAll/HideAll open or close them all, the caption's menu docks a
' pane's area to another side or floats it (BeforeDockChange comes first and may cancel it), and
' SaveAsXML/LoadFromXML keep the layout (what is closed, where each area is, its size) in a stream.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml

Namespace Infragistics.Win.UltraWinDock

    <DefaultEvent("BeforeDockChange")>
    Public Class UltraDockManager
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly m_DockAreas As DockAreasCollection
        Private ReadOnly m_ControlPanes As ControlPanesCollection
        Private ReadOnly m_DefaultPaneSettings As New DockablePaneSettings()
        Private ReadOnly m_FloatingForms As New Dictionary(Of DockAreaPane, Form)
        Private ReadOnly m_DockingAreas As New List(Of WindowDockingArea)
        Private m_HostControl As Control
        Private m_AllowDrop As Boolean = True
        Private m_AutoHideDelay As Integer
        Private m_BorderStyleSplitterBars As Infragistics.Win.UIElementBorderStyle
        Private m_BorderStyleUnpinnedTabArea As Infragistics.Win.UIElementBorderStyle
        Private m_CaptionButtonStyle As Infragistics.Win.UIElementButtonStyle
        Private m_CaptionStyle As CaptionStyle
        Private m_Initializing As Boolean
        Private m_InLayout As Boolean

        Public Event BeforeDockChange As BeforeDockChangeEventHandler

        Public Sub New()
            MyBase.New()
            m_DockAreas = New DockAreasCollection(Me)
            m_ControlPanes = New ControlPanesCollection(Me)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property DockAreas() As DockAreasCollection
            Get
                Return m_DockAreas
            End Get
        End Property

        Public ReadOnly Property ControlPanes() As ControlPanesCollection
            Get
                Return m_ControlPanes
            End Get
        End Property

        Public ReadOnly Property DefaultPaneSettings() As DockablePaneSettings
            Get
                Return m_DefaultPaneSettings
            End Get
        End Property

        Public Property HostControl() As Control
            Get
                Return m_HostControl
            End Get
            Set(ByVal value As Control)
                m_HostControl = value
                UpdateLayout()
            End Set
        End Property

        ' Panes are docked through the caption menu; dragging them is not offered.
        Public Property AllowDrop() As Boolean
            Get
                Return m_AllowDrop
            End Get
            Set(ByVal value As Boolean)
                m_AllowDrop = value
            End Set
        End Property

        Public Property AutoHideDelay() As Integer
            Get
                Return m_AutoHideDelay
            End Get
            Set(ByVal value As Integer)
                m_AutoHideDelay = value
            End Set
        End Property

        Public Property BorderStyleSplitterBars() As Infragistics.Win.UIElementBorderStyle
            Get
                Return m_BorderStyleSplitterBars
            End Get
            Set(ByVal value As Infragistics.Win.UIElementBorderStyle)
                m_BorderStyleSplitterBars = value
            End Set
        End Property

        Public Property BorderStyleUnpinnedTabArea() As Infragistics.Win.UIElementBorderStyle
            Get
                Return m_BorderStyleUnpinnedTabArea
            End Get
            Set(ByVal value As Infragistics.Win.UIElementBorderStyle)
                m_BorderStyleUnpinnedTabArea = value
            End Set
        End Property

        Public Property CaptionButtonStyle() As Infragistics.Win.UIElementButtonStyle
            Get
                Return m_CaptionButtonStyle
            End Get
            Set(ByVal value As Infragistics.Win.UIElementButtonStyle)
                m_CaptionButtonStyle = value
            End Set
        End Property

        Public Property CaptionStyle() As CaptionStyle
            Get
                Return m_CaptionStyle
            End Get
            Set(ByVal value As CaptionStyle)
                m_CaptionStyle = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            m_Initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            m_Initializing = False
            UpdateLayout()
        End Sub

        ' Opens every area and pane.
        Public Sub ShowAll()
            SetAllClosed(False)
        End Sub

        ' Closes every area and pane.
        Public Sub HideAll()
            SetAllClosed(True)
        End Sub

        Private Sub SetAllClosed(ByVal closed As Boolean)
            Dim wasInit As Boolean = m_Initializing
            m_Initializing = True
            Try
                For Each a As DockAreaPane In m_DockAreas
                    a.Closed = closed
                    For Each p As DockablePaneBase In a.Panes
                        p.Closed = closed
                    Next
                Next
            Finally
                m_Initializing = wasInit
            End Try
            UpdateLayout()
        End Sub

        Friend Sub RegisterDockingArea(ByVal area As WindowDockingArea)
            If Not m_DockingAreas.Contains(area) Then m_DockingAreas.Add(area)
        End Sub

        Friend Sub PaneTextChanged(ByVal pane As DockablePaneBase)
            Dim cp As DockableControlPane = TryCast(pane, DockableControlPane)
            If cp Is Nothing OrElse cp.Control Is Nothing Then Return
            Dim w As DockableWindow = TryCast(cp.Control.Parent, DockableWindow)
            If w IsNot Nothing Then w.Invalidate()
            Dim f As Form = Nothing
            If cp.Area IsNot Nothing AndAlso m_FloatingForms.TryGetValue(cp.Area, f) Then f.Text = cp.Text
        End Sub

        ' ----- layout -----

        ' Puts every pane's window where its area says and shows what is open.
        Friend Sub UpdateLayout()
            If m_Initializing OrElse m_InLayout OrElse m_HostControl Is Nothing Then Return
            m_InLayout = True
            Try
                Dim used As New List(Of WindowDockingArea)
                For Each area As DockAreaPane In m_DockAreas
                    Dim panes As New List(Of DockableControlPane)
                    For Each p As DockablePaneBase In area.Panes
                        Dim cp As DockableControlPane = TryCast(p, DockableControlPane)
                        If cp IsNot Nothing AndAlso cp.Control IsNot Nothing Then panes.Add(cp)
                    Next
                    If panes.Count = 0 Then Continue For
                    Dim dockingArea As WindowDockingArea = Nothing
                    Dim shown As New List(Of DockableWindow)
                    For Each cp As DockableControlPane In panes
                        Dim w As DockableWindow = WindowOf(cp)
                        If dockingArea Is Nothing Then dockingArea = TryCast(w.Parent, WindowDockingArea)
                        If dockingArea Is Nothing Then
                            dockingArea = New WindowDockingArea()
                            dockingArea.Owner = Me
                        End If
                        If w.Parent IsNot dockingArea Then dockingArea.Controls.Add(w)
                        w.Visible = cp.IsVisible
                        If cp.IsVisible Then shown.Add(w)
                    Next
                    used.Add(dockingArea)
                    dockingArea.Area = area
                    ArrangeWindows(dockingArea, shown)
                    PlaceArea(area, dockingArea, shown.Count > 0)
                Next
                ' Docking areas of the designer that hold no open pane take no room.
                For Each d As WindowDockingArea In m_DockingAreas
                    If Not used.Contains(d) Then d.Visible = False
                Next
            Finally
                m_InLayout = False
            End Try
        End Sub

        ' The window that holds the pane's control (one is made when the control has none).
        Private Function WindowOf(ByVal cp As DockableControlPane) As DockableWindow
            Dim w As DockableWindow = TryCast(cp.Control.Parent, DockableWindow)
            If w Is Nothing Then
                w = New DockableWindow()
                w.Owner = Me
                w.Controls.Add(cp.Control)
            End If
            w.Pane = cp
            cp.Control.Dock = DockStyle.Fill
            Return w
        End Function

        Private Shared Sub ArrangeWindows(ByVal dockingArea As WindowDockingArea, ByVal shown As List(Of DockableWindow))
            If shown.Count = 1 Then
                shown(0).Dock = DockStyle.Fill
                Return
            End If
            ' Several open panes share the area one under the other.
            Dim h As Integer = Math.Max(40, dockingArea.ClientSize.Height \ Math.Max(1, shown.Count))
            For i As Integer = 0 To shown.Count - 1
                If i = shown.Count - 1 Then
                    shown(i).Dock = DockStyle.Fill
                Else
                    shown(i).Dock = DockStyle.Top
                    shown(i).Height = h
                End If
            Next
        End Sub

        Private Function TopForm() As Form
            Dim f As Form = TryCast(m_HostControl, Form)
            If f Is Nothing Then f = m_HostControl.FindForm()
            If f IsNot Nothing AndAlso f.IsMdiChild Then f = f.MdiParent
            Return f
        End Function

        Private Sub PlaceArea(ByVal area As DockAreaPane, ByVal dockingArea As WindowDockingArea, ByVal anyOpen As Boolean)
            If area.DockedLocation = DockedLocation.Floating Then
                Dim f As Form = Nothing
                If Not m_FloatingForms.TryGetValue(area, f) Then
                    f = New Form()
                    f.FormBorderStyle = FormBorderStyle.SizableToolWindow
                    f.ShowInTaskbar = False
                    f.StartPosition = FormStartPosition.Manual
                    f.Location = area.FloatingLocation
                    Dim size As Size = area.Size
                    If size.Width <= 0 OrElse size.Height <= 0 Then size = New Size(200, 300)
                    f.ClientSize = size
                    m_FloatingForms(area) = f
                    AddHandler f.FormClosing, AddressOf FloatingFormClosing
                    AddHandler f.LocationChanged, AddressOf FloatingFormMoved
                    AddHandler f.SizeChanged, AddressOf FloatingFormMoved
                End If
                If dockingArea.Parent IsNot f Then
                    If dockingArea.Parent IsNot Nothing Then dockingArea.Parent.Controls.Remove(dockingArea)
                    f.Controls.Add(dockingArea)
                End If
                dockingArea.Dock = DockStyle.Fill
                dockingArea.Visible = True
                Dim text As String = ""
                For Each p As DockablePaneBase In area.Panes
                    If p.Text.Length > 0 Then text = p.Text : Exit For
                Next
                f.Text = text
                If anyOpen AndAlso Not area.Closed Then
                    If Not f.Visible Then
                        Dim owner As Form = TopForm()
                        If owner IsNot Nothing AndAlso owner IsNot f.Owner Then f.Owner = owner
                        f.Show()
                    End If
                ElseIf f.Visible Then
                    f.Hide()
                End If
            Else
                Dim f As Form = Nothing
                If m_FloatingForms.TryGetValue(area, f) AndAlso f.Visible Then f.Hide()
                If dockingArea.Parent IsNot m_HostControl Then
                    If dockingArea.Parent IsNot Nothing Then dockingArea.Parent.Controls.Remove(dockingArea)
                    m_HostControl.Controls.Add(dockingArea)
                End If
                Dim size As Size = area.Size
                Select Case area.DockedLocation
                    Case DockedLocation.DockedLeft, DockedLocation.DockedRight
                        dockingArea.Dock = If(area.DockedLocation = DockedLocation.DockedLeft, DockStyle.Left, DockStyle.Right)
                        If size.Width > 0 Then dockingArea.Width = size.Width + WindowDockingArea.SplitterSize
                    Case Else
                        dockingArea.Dock = If(area.DockedLocation = DockedLocation.DockedTop, DockStyle.Top, DockStyle.Bottom)
                        If size.Height > 0 Then dockingArea.Height = size.Height + WindowDockingArea.SplitterSize
                End Select
                dockingArea.Visible = anyOpen AndAlso Not area.Closed
            End If
        End Sub

        Private Function AreaOfForm(ByVal f As Form) As DockAreaPane
            For Each kv As KeyValuePair(Of DockAreaPane, Form) In m_FloatingForms
                If kv.Value Is f Then Return kv.Key
            Next
            Return Nothing
        End Function

        ' The user closing a floating window closes its panes.
        Private Sub FloatingFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
            If e.CloseReason <> CloseReason.UserClosing Then Return
            e.Cancel = True
            Dim area As DockAreaPane = AreaOfForm(DirectCast(sender, Form))
            If area Is Nothing Then Return
            For Each p As DockablePaneBase In area.Panes
                p.Closed = True
            Next
            UpdateLayout()
        End Sub

        Private Sub FloatingFormMoved(ByVal sender As Object, ByVal e As EventArgs)
            Dim f As Form = DirectCast(sender, Form)
            Dim area As DockAreaPane = AreaOfForm(f)
            If area Is Nothing OrElse f.WindowState <> FormWindowState.Normal Then Return
            area.FloatingLocation = f.Location
            area.Size = f.ClientSize
        End Sub

        ' ----- docking -----

        ' Moves the area of the pane to a side (or floats it), unless BeforeDockChange cancels.
        Friend Sub ChangeDock(ByVal pane As DockableControlPane, ByVal location As DockedLocation)
            Dim area As DockAreaPane = pane.Area
            If area Is Nothing OrElse area.DockedLocation = location Then Return
            Dim e As New BeforeDockChangeEventArgs(pane, location)
            OnBeforeDockChange(e)
            If e.Cancel Then Return
            Dim wasVertical As Boolean = (area.DockedLocation = DockedLocation.DockedLeft OrElse area.DockedLocation = DockedLocation.DockedRight)
            Dim isVertical As Boolean = (location = DockedLocation.DockedLeft OrElse location = DockedLocation.DockedRight)
            If location <> DockedLocation.Floating AndAlso area.DockedLocation <> DockedLocation.Floating AndAlso wasVertical <> isVertical Then
                ' A long side becomes a short one: the area keeps a fitting breadth.
                area.Size = New Size(Math.Min(area.Size.Height, 200), Math.Min(area.Size.Width, 200))
            End If
            If location = DockedLocation.Floating AndAlso m_HostControl IsNot Nothing Then
                Dim p As Point = m_HostControl.PointToScreen(New Point(40, 40))
                If Not m_FloatingForms.ContainsKey(area) Then area.FloatingLocation = p
            End If
            area.SetDockedLocation(location)
            UpdateLayout()
        End Sub

        Protected Overridable Sub OnBeforeDockChange(ByVal e As BeforeDockChangeEventArgs)
            RaiseEvent BeforeDockChange(Me, e)
        End Sub

        ' ----- layout file -----

        ' Writes which areas and panes are closed, where each area is docked and its size.
        Public Sub SaveAsXML(ByVal stream As Stream)
            Dim settings As New XmlWriterSettings()
            settings.Indent = True
            settings.CloseOutput = False
            Using w As XmlWriter = XmlWriter.Create(stream, settings)
                w.WriteStartElement("DockLayout")
                For Each area As DockAreaPane In m_DockAreas
                    w.WriteStartElement("Area")
                    w.WriteAttributeString("key", area.Key.ToString())
                    w.WriteAttributeString("location", area.DockedLocation.ToString())
                    w.WriteAttributeString("closed", XmlConvert.ToString(area.Closed))
                    w.WriteAttributeString("x", XmlConvert.ToString(area.FloatingLocation.X))
                    w.WriteAttributeString("y", XmlConvert.ToString(area.FloatingLocation.Y))
                    w.WriteAttributeString("width", XmlConvert.ToString(area.Size.Width))
                    w.WriteAttributeString("height", XmlConvert.ToString(area.Size.Height))
                    For Each p As DockablePaneBase In area.Panes
                        w.WriteStartElement("Pane")
                        w.WriteAttributeString("key", p.Key.ToString())
                        w.WriteAttributeString("closed", XmlConvert.ToString(p.Closed))
                        w.WriteAttributeString("text", p.Text)
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End Using
            stream.Flush()
        End Sub

        ' Reads a layout written by SaveAsXML; areas and panes are matched by their keys.
        Public Sub LoadFromXML(ByVal stream As Stream)
            Dim doc As New XmlDocument()
            doc.Load(stream)
            Dim wasInit As Boolean = m_Initializing
            m_Initializing = True
            Try
                For Each node As XmlElement In doc.SelectNodes("/DockLayout/Area")
                    Dim area As DockAreaPane = FindArea(node.GetAttribute("key"))
                    If area Is Nothing Then Continue For
                    Dim loc As DockedLocation
                    If [Enum].TryParse(node.GetAttribute("location"), loc) Then area.SetDockedLocation(loc)
                    area.Closed = XmlConvert.ToBoolean(node.GetAttribute("closed"))
                    area.FloatingLocation = New Point(XmlConvert.ToInt32(node.GetAttribute("x")), XmlConvert.ToInt32(node.GetAttribute("y")))
                    area.Size = New Size(XmlConvert.ToInt32(node.GetAttribute("width")), XmlConvert.ToInt32(node.GetAttribute("height")))
                    Dim f As Form = Nothing
                    If m_FloatingForms.TryGetValue(area, f) Then
                        f.Location = area.FloatingLocation
                        If area.Size.Width > 0 AndAlso area.Size.Height > 0 Then f.ClientSize = area.Size
                    End If
                    For Each pn As XmlElement In node.SelectNodes("Pane")
                        For Each p As DockablePaneBase In area.Panes
                            If p.Key.ToString() = pn.GetAttribute("key") Then p.Closed = XmlConvert.ToBoolean(pn.GetAttribute("closed"))
                        Next
                    Next
                Next
            Finally
                m_Initializing = wasInit
            End Try
            UpdateLayout()
        End Sub

        Private Function FindArea(ByVal key As String) As DockAreaPane
            For Each a As DockAreaPane In m_DockAreas
                If a.Key.ToString() = key Then Return a
            Next
            Return Nothing
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                For Each f As Form In m_FloatingForms.Values
                    RemoveHandler f.FormClosing, AddressOf FloatingFormClosing
                    f.Dispose()
                Next
                m_FloatingForms.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
