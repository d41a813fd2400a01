' Stand-in (not the vendor's code): the drop-down calendar of Infragistics.Win.UltraWinSchedule,
' written from the calls the project makes. It is a Windows Forms DateTimePicker showing a date;
' Value takes and gives the date as an Object, as the project assigns and reads it.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinSchedule

    Public Class UltraCalendarCombo
        Inherits DateTimePicker
        Implements ISupportInitialize

        Private m_NonAutoSizeHeight As Integer

        Public Sub New()
            MyBase.New()
            Format = DateTimePickerFormat.Short
        End Sub

        ' A date outside what the picker can show (an unset DateTime is year 1) is moved to the
        ' nearest date it can show.
        Public Shadows Property Value() As Object
            Get
                Return MyBase.Value
            End Get
            Set(ByVal value As Object)
                Dim d As DateTime
                If value Is Nothing OrElse TypeOf value Is DBNull Then
                    d = DateTime.Today
                Else
                    d = Convert.ToDateTime(value)
                End If
                If d < MinDate Then d = MinDate
                If d > MaxDate Then d = MaxDate
                MyBase.Value = d
            End Set
        End Property

        ' The height of the drop-down calendar; the picker's own calendar sizes itself.
        Public Property NonAutoSizeHeight() As Integer
            Get
                Return m_NonAutoSizeHeight
            End Get
            Set(ByVal value As Integer)
                m_NonAutoSizeHeight = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
