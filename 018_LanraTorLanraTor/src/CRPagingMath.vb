Imports System.Math

''' <summary>
''' Holds a 1-based Start..End record window over Total records, moved in steps of Increment.
''' </summary>
Public Class CRPagingMath
    'This class will keep a running total of the paging
    Private pStart As Long
    Private pEnd As Long
    Private pTotal As Long
    Private pIncrement As Long

    ''' <summary>
    ''' The first window is 1..Increment and is not clamped until Validate runs, so it can extend
    ''' past Total.
    ''' </summary>
    Public Sub New(ByVal Total As Long, ByVal Increment As Long)
        'Create a new in memory record structure
        pTotal = Total
        pIncrement = Increment
        pStart = 1
        pEnd = Increment
    End Sub

    Public Property Start() As Long
        Get
            Return pStart
        End Get
        Set(ByVal Value As Long)
            pStart = Value
        End Set
    End Property

    Public Property [End]() As Long
        Get
            Return pEnd
        End Get
        Set(ByVal Value As Long)
            pEnd = Value
        End Set
    End Property

    Public Property Total() As Long
        Get
            Return pTotal
        End Get
        Set(ByVal Value As Long)
            pTotal = Value
        End Set
    End Property

    Public Property Increment() As Long
        Get
            Return pIncrement
        End Get
        Set(ByVal Value As Long)
            pIncrement = Value
        End Set
    End Property

    Public Sub PageForward()
        pStart += Increment
        pEnd += Increment
        Validate()
    End Sub

    Public Sub PageBack()
        pStart -= Increment
        pEnd -= Increment
        Validate()
    End Sub

    Public Sub PageTop()
        pStart = 1
        pEnd = pIncrement
        Validate()
    End Sub

    Public Sub PageEnd()
        pEnd = pTotal
        ' Start is End minus Increment plus one, and Validate below may still move either bound.
        pStart = pEnd - pIncrement + 1
        Validate()
    End Sub

    Public Sub Validate()
        'If the total is lessthan an increment an a half then we'll just use the total
        If pTotal <= pIncrement + (pIncrement / 2) Then
            pStart = 1
            pEnd = pTotal
            Exit Sub
        End If
        'Make sure everything makes sense
        If pStart <= 0 Then
            pStart = 1
            pEnd = pIncrement
        End If
        If pStart >= pTotal Then
            pStart = 1
            pEnd = pIncrement
        End If
        If pEnd > pTotal Then
            pEnd = pTotal
            pStart = pEnd - Increment
            If pStart <= 0 Then pStart = 1
        End If
        If pEnd <= 0 Then
            pEnd = pIncrement
            pStart = 1
            If pEnd > pTotal Then pEnd = pTotal
        End If
        ' A start inside the first increment snaps to 1, so Increment 100 and Start 50 gives Start
        ' 1.
        If pStart < pIncrement Then
            pStart = 1
        End If
        'If the end is within an increment of the total then use the total
        If pTotal - pEnd < pIncrement Then
            pEnd = pTotal
        End If
    End Sub
End Class
