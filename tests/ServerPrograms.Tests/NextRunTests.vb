Imports Schedule = CRScheduler.CRServerObjects.CRScheduler

''' <summary>
''' The next run of each kind of schedule the Scheduler dialog offers (weekdays alone, last day of
''' the month, hold and expiry are in Parts.Tests).
''' </summary>
Public Class NextRunTests
    Private Shared ReadOnly Wednesday As New DateTime(2026, 12, 16, 10, 30, 0)
    Private Shared ReadOnly RunAt As New DateTime(2000, 1, 1, 9, 15, 0)

    <Fact>
    Public Sub OnADateRunsThatDayAtTheRunTime()
        Dim s As New Schedule With {.rdoOn = True, .cboOnDate = New DateTime(2027, 1, 20), .txtRunAt = RunAt}
        s.CalculateNextRun(Wednesday)
        Assert.Equal(New DateTime(2027, 1, 20, 9, 15, 0), s.NextRun)
    End Sub

    <Fact>
    Public Sub DaysOfTheMonthRunOnTheNextListedDayThatTheMonthHas()
        Dim s As New Schedule With {.rdoEvery = True, .lstDays = "{1},{15}", .txtRunAt = RunAt}
        s.CalculateNextRun(Wednesday)
        Assert.Equal(New DateTime(2027, 1, 1, 9, 15, 0), s.NextRun)
        ' April has no 31st
        s.lstDays = "{31}"
        s.CalculateNextRun(New DateTime(2027, 4, 5, 10, 30, 0))
        Assert.Equal(New DateTime(2027, 5, 31, 9, 15, 0), s.NextRun)
        s.CalculateNextRun(New DateTime(2027, 3, 31, 10, 30, 0))
        Assert.Equal(New DateTime(2027, 5, 31, 9, 15, 0), s.NextRun)
    End Sub

    <Fact>
    Public Sub WeekdaysOrDaysOfTheMonthRunOnWhicheverComesFirst()
        Dim s As New Schedule With {.rdoEvery = True, .lstDays = "Mon,{17}", .txtRunAt = RunAt}
        s.CalculateNextRun(Wednesday)
        Assert.Equal(New DateTime(2026, 12, 17, 9, 15, 0), s.NextRun)
        s.lstDays = "Mon,{1}"
        s.CalculateNextRun(Wednesday)
        Assert.Equal(New DateTime(2026, 12, 21, 9, 15, 0), s.NextRun)
    End Sub
End Class
