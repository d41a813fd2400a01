Imports Schedule = CRScheduler.CRServerObjects.CRScheduler

Public Class SchedulerTests
    Private Shared ReadOnly Wednesday As New DateTime(2026, 12, 16, 10, 30, 0)

    <Fact>
    Public Sub WeekdayScheduleRunsOnTheNextListedDay()
        Dim s As New Schedule With {.rdoEvery = True, .lstDays = "Mon,Fri", .txtRunAt = New DateTime(2000, 1, 1, 9, 15, 0)}
        s.CalculateNextRun(Wednesday)
        Assert.Equal(New DateTime(2026, 12, 18, 9, 15, 0), s.NextRun)
        ' a run time already past today moves on to the next week
        s.lstDays = "Weds"
        s.CalculateNextRun(Wednesday)
        Assert.Equal(New DateTime(2026, 12, 23, 9, 15, 0), s.NextRun)
    End Sub

    <Fact>
    Public Sub LastDayOfMonthAndHeldOrExpiredSchedules()
        Dim s As New Schedule With {.rdoLastDayOfEachMonth = True, .txtRunAt = New DateTime(2000, 1, 1, 23, 0, 0)}
        s.CalculateNextRun(Wednesday)
        Assert.Equal(New DateTime(2026, 12, 31, 23, 0, 0), s.NextRun)
        s.rdoHoldFlag = True
        s.CalculateNextRun(Wednesday)
        Assert.Equal(Nothing, s.NextRun)
        s.rdoHoldFlag = False
        s.rdoExpireOn = True
        s.rdoExpireOnDate = Wednesday.AddDays(-1)
        s.CalculateNextRun(Wednesday)
        Assert.Equal(Nothing, s.NextRun)
    End Sub
End Class
