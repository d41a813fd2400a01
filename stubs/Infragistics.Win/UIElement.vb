' Stand-in (not the vendor's code): UI elements of Infragistics.Win, written from the project's
' calls. A UI element is a rectangle of a control that knows the objects it shows (its context:
' a grid cell, a column header, a list-bar item, ...); GetContext(type) finds one of them, and
' ElementFromPoint finds the element under a point. UltraControlBase is the shared control base
' with UseOsThemes and the MouseEnterElement/MouseLeaveElement events.
Imports System.ComponentModel

Namespace Infragistics.Win

    Public Class UIElement
        Private ReadOnly m_Contexts As New List(Of Object)
        Private ReadOnly m_Children As New List(Of UIElement)

        Public Sub New()
        End Sub

        Public Sub New(ByVal parent As UIElement, ByVal rect As Rectangle, ByVal ParamArray contexts() As Object)
            Me.Parent = parent
            Me.Rect = rect
            If contexts IsNot Nothing Then
                For Each c As Object In contexts
                    If c IsNot Nothing Then m_Contexts.Add(c)
                Next
            End If
            If parent IsNot Nothing Then parent.m_Children.Add(Me)
        End Sub

        Public Property Parent As UIElement
        Public Property Rect As Rectangle
        Public Property Control As Control

        Public ReadOnly Property ChildElements As List(Of UIElement)
            Get
                Return m_Children
            End Get
        End Property

        ''' <summary>The context objects of this element.</summary>
        Public ReadOnly Property Contexts As List(Of Object)
            Get
                Return m_Contexts
            End Get
        End Property

        ''' <summary>The first context object of the type asked for, here or in a parent element.</summary>
        Public Overridable Function GetContext(ByVal type As Type) As Object
            Dim el As UIElement = Me
            While el IsNot Nothing
                For Each c As Object In el.m_Contexts
                    If type Is Nothing OrElse type.IsInstanceOfType(c) Then Return c
                Next
                el = el.Parent
            End While
            Return Nothing
        End Function

        ''' <summary>The innermost element under point (Nothing when the point is outside).</summary>
        Public Overridable Function ElementFromPoint(ByVal point As Point) As UIElement
            If Not Rect.IsEmpty AndAlso Not Rect.Contains(point) Then Return Nothing
            For Each child As UIElement In m_Children
                Dim hit As UIElement = child.ElementFromPoint(point)
                If hit IsNot Nothing Then Return hit
            Next
            Return Me
        End Function
    End Class

    Public Class UIElementEventArgs
        Inherits EventArgs

        Private ReadOnly m_Element As UIElement

        Public Sub New(ByVal element As UIElement)
            m_Element = element
        End Sub

        Public ReadOnly Property Element As UIElement
            Get
                Return m_Element
            End Get
        End Property
    End Class

    Public Delegate Sub UIElementEventHandler(ByVal sender As Object, ByVal e As UIElementEventArgs)

    ''' <summary>Shared base of the Ultra controls: OS themes switch and element mouse events.</summary>
    Public Class UltraControlBase
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_Tracker As New UIElementTracker(AddressOf OnMouseEnterElement, AddressOf OnMouseLeaveElement)

        Public Property UseOsThemes As DefaultableBoolean = DefaultableBoolean.Default

        Public Event MouseEnterElement As UIElementEventHandler
        Public Event MouseLeaveElement As UIElementEventHandler

        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>The element under a client point; a derived control returns its own elements.</summary>
        Protected Overridable Function GetElementAt(ByVal point As Point) As UIElement
            Return Nothing
        End Function

        Protected Overridable Sub OnMouseEnterElement(ByVal e As UIElementEventArgs)
            RaiseEvent MouseEnterElement(Me, e)
        End Sub

        Protected Overridable Sub OnMouseLeaveElement(ByVal e As UIElementEventArgs)
            RaiseEvent MouseLeaveElement(Me, e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            TrackElement(GetElementAt(e.Location))
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            TrackElement(Nothing)
        End Sub

        ''' <summary>Raises MouseLeaveElement/MouseEnterElement when the element under the mouse changes.</summary>
        Protected Sub TrackElement(ByVal el As UIElement)
            m_Tracker.Track(el)
        End Sub
    End Class

    ''' <summary>Follows the element under the mouse and reports when it is entered and left.</summary>
    Public Class UIElementTracker
        Private ReadOnly m_Enter As Action(Of UIElementEventArgs)
        Private ReadOnly m_Leave As Action(Of UIElementEventArgs)
        Private m_LastElement As UIElement

        Public Sub New(ByVal onEnter As Action(Of UIElementEventArgs), ByVal onLeave As Action(Of UIElementEventArgs))
            m_Enter = onEnter
            m_Leave = onLeave
        End Sub

        Public Sub Track(ByVal el As UIElement)
            If SameElement(el, m_LastElement) Then Return
            If m_LastElement IsNot Nothing Then m_Leave(New UIElementEventArgs(m_LastElement))
            m_LastElement = el
            If el IsNot Nothing Then m_Enter(New UIElementEventArgs(el))
        End Sub

        Private Shared Function SameElement(ByVal a As UIElement, ByVal b As UIElement) As Boolean
            If a Is b Then Return True
            If a Is Nothing OrElse b Is Nothing Then Return False
            If a.Contexts.Count <> b.Contexts.Count OrElse a.Rect <> b.Rect Then Return False
            For i As Integer = 0 To a.Contexts.Count - 1
                If a.Contexts(i) IsNot b.Contexts(i) Then Return False
            Next
            Return True
        End Function
    End Class

End Namespace
