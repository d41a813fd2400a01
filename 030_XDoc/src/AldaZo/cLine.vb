Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports System.Xml.Serialization

Namespace AldaZo

    ''' <summary>
    ''' A link line drawn between two icon labels on the design surface, with an arrow at the target
    ''' end. The line keeps no reference to the labels: ConnectTheseLabels is called again on every
    ''' redraw and recomputes the route from the labels' current bounds. The pen settings travel in
    ''' the public xml* fields (XML) or under the Line* keys (binary); SyncronizeSerializedMembers
    ''' must run before a save and InitializeSerializedMembers after a load.
    ''' </summary>
    <Serializable()> _
    Public Class cLine

        ''' <summary>
        ''' The kind of link: PrimaryInput and Reference run from a data object into a transformer,
        ''' Output runs from a transformer into a data object.
        ''' </summary>
        Public Enum cIOTypes As Integer
            PrimaryInput
            Reference
            Output
        End Enum

        ''' <summary>
        ''' How the line is routed. ForJob draws a straight line from label to label; ForBatch draws
        ''' an elbow (across, then up or down) as sequence steps are laid out in rows.
        ''' </summary>
        Public Enum Strategies As Integer
            ForJob
            ForBatch
        End Enum

        ' Size of the arrow head and of the grab handles, and how near a click must be to count
        ' as a hit on the line.
        Private Const ArrowLength As Integer = 10
        Private Const ArrowHalfWidth As Integer = 5
        Private Const HandleSize As Integer = 6
        Private Const HotSpotDistance As Integer = 4

        <NonSerialized()> Private m_Graphics As Graphics
        Private m_PenColor As Color
        Private m_PenDashStyle As DashStyle
        Private m_PenWidth As Single
        Private m_LineIOType As cIOTypes
        Private m_ShowArrow As Boolean
        Private m_ShowGrabHandles As Boolean

        ' The route as last computed: start, optional corner, end (container coordinates).
        Private m_Start As Point
        Private m_Corner As Point
        Private m_End As Point
        Private m_HasCorner As Boolean
        Private m_Strategy As Strategies
        Private m_LastQuadrant As Integer

        'xml serialized members
        Public xmlPenColor As Integer
        Public xmlPenDashStyle As DashStyle
        Public xmlPenWidth As Single
        Public xmlShowArrow As Boolean

        Public Sub New(ByVal pGraphics As Graphics)
            Me.New()
            m_Graphics = pGraphics
        End Sub

        ''' <summary>
        ''' XmlSerializer and the deserialization constructors of derived classes use this one. The
        ''' line draws nothing until a Graphics is set.
        ''' </summary>
        Public Sub New()
            m_Graphics = Nothing
            m_PenColor = Color.Black
            m_PenDashStyle = DashStyle.Solid
            m_PenWidth = 1
            m_LineIOType = cIOTypes.PrimaryInput
            m_ShowArrow = True
            m_ShowGrabHandles = False
            m_Strategy = Strategies.ForJob
            m_LastQuadrant = 4
            SyncronizeSerializedMembers()
        End Sub

        ''' <summary>
        ''' Re-attaches the drawing surface after a load.
        ''' </summary>
        Public Overridable Sub SetExternalMembers(ByVal pGraphics As Graphics)
            m_Graphics = pGraphics
        End Sub

#Region "Properties"

        <XmlIgnore()> _
        Public Property Graphics() As Graphics
            Get
                Return m_Graphics
            End Get
            Set(ByVal Value As Graphics)
                m_Graphics = Value
            End Set
        End Property

        ''' <summary>
        ''' The same drawing surface as Graphics; the document sets it to its buffer on a redraw.
        ''' </summary>
        <XmlIgnore()> _
        Public Property g() As Graphics
            Get
                Return m_Graphics
            End Get
            Set(ByVal Value As Graphics)
                m_Graphics = Value
            End Set
        End Property

        <XmlIgnore()> _
        Public Property PenColor() As Color
            Get
                Return m_PenColor
            End Get
            Set(ByVal Value As Color)
                m_PenColor = Value
            End Set
        End Property

        <XmlIgnore()> _
        Public Property PenDashStyle() As DashStyle
            Get
                Return m_PenDashStyle
            End Get
            Set(ByVal Value As DashStyle)
                m_PenDashStyle = Value
            End Set
        End Property

        <XmlIgnore()> _
        Public Property PenWidth() As Single
            Get
                Return m_PenWidth
            End Get
            Set(ByVal Value As Single)
                m_PenWidth = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept in step by the derived class's own IOType, which is what the XML carries.
        ''' </summary>
        <XmlIgnore()> _
        Public Property LineIOType() As cIOTypes
            Get
                Return m_LineIOType
            End Get
            Set(ByVal Value As cIOTypes)
                m_LineIOType = Value
            End Set
        End Property

        <XmlIgnore()> _
        Public Property ShowArrow() As Boolean
            Get
                Return m_ShowArrow
            End Get
            Set(ByVal Value As Boolean)
                m_ShowArrow = Value
            End Set
        End Property

        ''' <summary>
        ''' True while the line is picked (clicked on); the ends then show small handles. It is not
        ''' saved.
        ''' </summary>
        <XmlIgnore()> _
        Public Property ShowGrabHandles() As Boolean
            Get
                Return m_ShowGrabHandles
            End Get
            Set(ByVal Value As Boolean)
                m_ShowGrabHandles = Value
            End Set
        End Property

        ''' <summary>
        ''' Where the target lay from the source when the line was last routed: 1 right and above,
        ''' 2 left and above, 3 left and below, 4 right and below.
        ''' </summary>
        <XmlIgnore()> _
        Public ReadOnly Property LastQuadrant() As Integer
            Get
                Return m_LastQuadrant
            End Get
        End Property

#End Region

#Region "Drawing"

        ''' <summary>
        ''' Routes the line from FromLabel to ToLabel by Strategy and, when Draw is True and a
        ''' Graphics is set, draws it with the arrow (if ShowArrow) and the grab handles (if
        ''' ShowGrabHandles). The labels' bounds are read in their parent's client coordinates.
        ''' </summary>
        Public Sub ConnectTheseLabels(ByVal Draw As Boolean, ByVal FromLabel As Label, ByVal ToLabel As Label, ByVal Strategy As Strategies)
            Dim src As Rectangle = FromLabel.Bounds
            Dim dst As Rectangle = ToLabel.Bounds
            Dim cSrc As New Point(src.Left + src.Width \ 2, src.Top + src.Height \ 2)
            Dim cDst As New Point(dst.Left + dst.Width \ 2, dst.Top + dst.Height \ 2)

            m_Strategy = Strategy
            If cDst.X >= cSrc.X Then
                m_LastQuadrant = If(cDst.Y < cSrc.Y, 1, 4)
            Else
                m_LastQuadrant = If(cDst.Y < cSrc.Y, 2, 3)
            End If

            ' The elbow is used only when the target is clear of the source both across and down;
            ' otherwise a batch line is straight like a job line.
            m_HasCorner = Strategy = Strategies.ForBatch _
                AndAlso Math.Abs(cDst.X - cSrc.X) > src.Width \ 2 _
                AndAlso Math.Abs(cDst.Y - cSrc.Y) > dst.Height \ 2
            If m_HasCorner Then
                m_Corner = New Point(cDst.X, cSrc.Y)
                m_Start = EdgePoint(src, cSrc, m_Corner, 0)
                m_End = EdgePoint(dst, cDst, m_Corner, 2)
            Else
                m_Start = EdgePoint(src, cSrc, cDst, 0)
                m_End = EdgePoint(dst, cDst, cSrc, 2)
            End If

            If Draw AndAlso m_Graphics IsNot Nothing Then
                Using pen As New Pen(m_PenColor, m_PenWidth)
                    pen.DashStyle = m_PenDashStyle
                    If m_HasCorner Then
                        m_Graphics.DrawLines(pen, New Point() {m_Start, m_Corner, m_End})
                    Else
                        m_Graphics.DrawLine(pen, m_Start, m_End)
                    End If
                End Using
                DrawArrow(m_LastQuadrant, Strategy)
            End If
        End Sub

        ''' <summary>
        ''' Draws the arrow head at the end of the last routed line (if ShowArrow) and the grab
        ''' handles at both ends (if ShowGrabHandles). For a batch elbow the last leg is vertical, so
        ''' Quadrant tells whether it points down (3, 4) or up (1, 2).
        ''' </summary>
        Public Sub DrawArrow(ByVal Quadrant As Integer, ByVal Strategy As Strategies)
            If m_Graphics Is Nothing Then Exit Sub
            Dim dx, dy As Double
            If Strategy = Strategies.ForBatch AndAlso m_HasCorner Then
                dx = 0
                dy = If(Quadrant = 3 OrElse Quadrant = 4, 1, -1)
            Else
                dx = m_End.X - m_Start.X
                dy = m_End.Y - m_Start.Y
            End If
            Dim length As Double = Math.Sqrt(dx * dx + dy * dy)

            If m_ShowArrow AndAlso length > 0 Then
                Dim ux As Double = dx / length
                Dim uy As Double = dy / length
                Dim baseX As Double = m_End.X - ux * ArrowLength
                Dim baseY As Double = m_End.Y - uy * ArrowLength
                Dim head As Point() = { _
                    m_End, _
                    New Point(CInt(baseX - uy * ArrowHalfWidth), CInt(baseY + ux * ArrowHalfWidth)), _
                    New Point(CInt(baseX + uy * ArrowHalfWidth), CInt(baseY - ux * ArrowHalfWidth))}
                Using brush As New SolidBrush(m_PenColor)
                    m_Graphics.FillPolygon(brush, head)
                End Using
            End If

            If m_ShowGrabHandles Then
                Using brush As New SolidBrush(m_PenColor)
                    m_Graphics.FillRectangle(brush, m_Start.X - HandleSize \ 2, m_Start.Y - HandleSize \ 2, HandleSize, HandleSize)
                    m_Graphics.FillRectangle(brush, m_End.X - HandleSize \ 2, m_End.Y - HandleSize \ 2, HandleSize, HandleSize)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' True when X,Y lies within a few pixels of the line as last routed.
        ''' </summary>
        Public Function InHotSpot(ByVal X As Integer, ByVal Y As Integer) As Boolean
            If m_HasCorner Then
                Return DistanceToSegment(X, Y, m_Start, m_Corner) <= HotSpotDistance _
                    OrElse DistanceToSegment(X, Y, m_Corner, m_End) <= HotSpotDistance
            End If
            Return DistanceToSegment(X, Y, m_Start, m_End) <= HotSpotDistance
        End Function

        ''' <summary>
        ''' Shifts the routed line; the document does this with the icons when it pulls the design
        ''' back from negative coordinates.
        ''' </summary>
        Public Sub MoveObjectRight(ByVal Amount As Integer)
            m_Start.X += Amount
            m_Corner.X += Amount
            m_End.X += Amount
        End Sub

        Public Sub MoveObjectDown(ByVal Amount As Integer)
            m_Start.Y += Amount
            m_Corner.Y += Amount
            m_End.Y += Amount
        End Sub

        ''' <summary>
        ''' The point where the ray from the rectangle's centre towards Target leaves the rectangle
        ''' grown by Margin on every side.
        ''' </summary>
        Private Shared Function EdgePoint(ByVal r As Rectangle, ByVal center As Point, ByVal target As Point, ByVal Margin As Integer) As Point
            Dim dx As Double = target.X - center.X
            Dim dy As Double = target.Y - center.Y
            If dx = 0 AndAlso dy = 0 Then Return center
            Dim halfW As Double = r.Width / 2 + Margin
            Dim halfH As Double = r.Height / 2 + Margin
            Dim t As Double = Double.MaxValue
            If dx <> 0 Then t = Math.Min(t, halfW / Math.Abs(dx))
            If dy <> 0 Then t = Math.Min(t, halfH / Math.Abs(dy))
            ' A target inside the grown rectangle gives the target itself.
            If t > 1 Then t = 1
            Return New Point(CInt(center.X + dx * t), CInt(center.Y + dy * t))
        End Function

        Private Shared Function DistanceToSegment(ByVal X As Integer, ByVal Y As Integer, ByVal a As Point, ByVal b As Point) As Double
            Dim dx As Double = b.X - a.X
            Dim dy As Double = b.Y - a.Y
            Dim lengthSquared As Double = dx * dx + dy * dy
            Dim t As Double = 0
            If lengthSquared > 0 Then
                t = ((X - a.X) * dx + (Y - a.Y) * dy) / lengthSquared
                t = Math.Max(0, Math.Min(1, t))
            End If
            Dim px As Double = a.X + t * dx - X
            Dim py As Double = a.Y + t * dy - Y
            Return Math.Sqrt(px * px + py * py)
        End Function

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Copies the pen settings into the public xml* fields before an XML save.
        ''' </summary>
        Public Sub SyncronizeSerializedMembers()
            xmlPenColor = m_PenColor.ToArgb()
            xmlPenDashStyle = m_PenDashStyle
            xmlPenWidth = m_PenWidth
            xmlShowArrow = m_ShowArrow
        End Sub

        ''' <summary>
        ''' Reverse of SyncronizeSerializedMembers after an XML load. A document saved without these
        ''' fields reads 0 for colour and width: the line then gets a black 1-pixel pen, and
        ''' SetExternalMembers of the derived class may set its own pen afterwards.
        ''' </summary>
        Public Sub InitializeSerializedMembers()
            If xmlPenColor = 0 Then
                m_PenColor = Color.Black
            Else
                m_PenColor = Color.FromArgb(xmlPenColor)
            End If
            m_PenDashStyle = xmlPenDashStyle
            If xmlPenWidth <= 0 Then
                m_PenWidth = 1
            Else
                m_PenWidth = xmlPenWidth
            End If
            m_ShowArrow = xmlShowArrow
        End Sub

        ''' <summary>
        ''' Writes the line's own state; derived classes call it from GetObjectData. The keys must
        ''' match those read in Deserialize.
        ''' </summary>
        Public Sub Serialize(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            info.AddValue("LinePenColor", m_PenColor.ToArgb())
            info.AddValue("LinePenDashStyle", m_PenDashStyle)
            info.AddValue("LinePenWidth", m_PenWidth)
            info.AddValue("LineShowArrow", m_ShowArrow)
            info.AddValue("LineIOType", m_LineIOType)
        End Sub

        ''' <summary>
        ''' Each value is read in its own Try, so a stream without a key keeps the default from New.
        ''' </summary>
        Public Sub Deserialize(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Try
                m_PenColor = Color.FromArgb(CInt(info.GetValue("LinePenColor", GetType(Integer))))
            Catch ex As Exception
                m_PenColor = Color.Black
            End Try
            Try
                ' Enums go in as their Integer value (AddValue picks the Integer overload), so they
                ' are read back as Integer.
                m_PenDashStyle = CType(CInt(info.GetValue("LinePenDashStyle", GetType(Integer))), DashStyle)
            Catch ex As Exception
                m_PenDashStyle = DashStyle.Solid
            End Try
            Try
                m_PenWidth = CSng(info.GetValue("LinePenWidth", GetType(Single)))
            Catch ex As Exception
                m_PenWidth = 1
            End Try
            Try
                m_ShowArrow = CBool(info.GetValue("LineShowArrow", GetType(Boolean)))
            Catch ex As Exception
                m_ShowArrow = True
            End Try
            Try
                m_LineIOType = CType(CInt(info.GetValue("LineIOType", GetType(Integer))), cIOTypes)
            Catch ex As Exception
                ' The derived class may already have set it from its own key.
            End Try
            SyncronizeSerializedMembers()
        End Sub

#End Region

    End Class

End Namespace
