Imports System.Xml.Serialization
Imports System.Runtime.Serialization

<Serializable()> _
Public Class CRScheduler

    Implements ISerializable

    Public JobName As String = ""
    Public JobPath As String = ""   'Holds path to the file either in FRS or on the disk
    Public LastRan As DateTime = Nothing
    Public NextRun As DateTime = Nothing
    Public rdoOn As Boolean = False
    Public cboOnDate As DateTime = Nothing
    Public rdoLastDayOfEachMonth As Boolean = False
    Public rdoEvery As Boolean = False
    Public lstDays As String = ""
    Public txtMinutes As Integer = Nothing
    Public rdoFrequency As Boolean = False
    Public rdoBetween As Boolean = False
    Public txtBetweenFrom As DateTime = Nothing
    Public txtBetweenTo As DateTime = Nothing
    Public txtRunAt As DateTime = Nothing
    Public rdoExpireOn As Boolean = False
    Public rdoExpireOnDate As DateTime = Nothing
    Public rdoExpireOnTime As DateTime = Nothing
    Public rdoHoldFlag As Boolean = False

    Public Sub New()

    End Sub

    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        ' Each key is read in its own Try, so one missing key does not stop the others from
        ' loading. The key strings must match those in GetObjectData, or the field silently takes
        ' its default.
        Try
            JobName = info.GetValue("JobName", GetType(String))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            JobName = Nothing
        End Try

        Try
            JobPath = info.GetValue("JobPath", GetType(String))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            JobPath = Nothing
        End Try

        Try
            LastRan = Nothing
            LastRan = info.GetValue("LastRan", GetType(DateTime))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            LastRan = Nothing
        End Try

        Try
            NextRun = Nothing
            NextRun = info.GetValue("NextRun", GetType(DateTime))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            NextRun = Nothing
        End Try

        Try
            rdoOn = info.GetValue("rdoOn", GetType(Boolean))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            rdoOn = False
        End Try

        Try
            cboOnDate = Nothing
            cboOnDate = info.GetValue("cboOnDate", GetType(DateTime))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            cboOnDate = Nothing
        End Try

        Try
            rdoLastDayOfEachMonth = info.GetValue("rdoLastDayOfEachMonth", GetType(Boolean))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            rdoLastDayOfEachMonth = False
        End Try

        Try
            rdoEvery = info.GetValue("rdoEvery", GetType(Boolean))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            rdoEvery = False
        End Try

        Try
            lstDays = info.GetValue("lstDays", GetType(String))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            lstDays = Nothing
        End Try

        Try
            rdoFrequency = info.GetValue("rdoFrequency", GetType(Boolean))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            rdoFrequency = False
        End Try

        Try
            txtMinutes = info.GetValue("txtMinutes", GetType(Integer))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            txtMinutes = Nothing
        End Try

        Try
            rdoBetween = info.GetValue("rdoBetween", GetType(Boolean))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            rdoBetween = False
        End Try

        Try
            txtBetweenFrom = Nothing
            txtBetweenFrom = info.GetValue("txtBetweenFrom", GetType(DateTime))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            txtBetweenFrom = Nothing
        End Try

        Try
            txtBetweenTo = Nothing
            txtBetweenTo = info.GetValue("txtBetweenTo", GetType(DateTime))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            txtBetweenTo = Nothing
        End Try

        Try
            txtRunAt = Nothing
            txtRunAt = info.GetValue("txtRunAt", GetType(DateTime))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            txtRunAt = Nothing
        End Try

        Try
            rdoExpireOn = info.GetValue("rdoExpireOn", GetType(Boolean))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            rdoExpireOn = False
        End Try

        Try
            rdoExpireOnDate = Nothing
            rdoExpireOnDate = info.GetValue("rdoExpireOnDate", GetType(DateTime))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            rdoExpireOnDate = Nothing
        End Try

        Try
            rdoExpireOnTime = Nothing
            rdoExpireOnTime = info.GetValue("rdoExpireOnTime", GetType(DateTime))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            rdoExpireOnTime = Nothing
        End Try

        Try
            rdoHoldFlag = info.GetValue("rdoHoldFlag", GetType(Boolean))
        Catch ex As Exception
            'It's O.K. This only happens if the property is not saved
            'out yet.
            rdoHoldFlag = False
        End Try
    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, _
                             ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' These names are the stored keys read back by the deserialising constructor. Renaming one
        ' here loses that field from saved jobs.
        info.AddValue("JobName", JobName)
        info.AddValue("JobPath", JobPath)
        info.AddValue("LastRan", LastRan)
        info.AddValue("NextRun", NextRun)
        info.AddValue("rdoOn", rdoOn)
        info.AddValue("cboOnDate", cboOnDate)
        info.AddValue("rdoLastDayOfEachMonth", rdoLastDayOfEachMonth)
        info.AddValue("rdoEvery", rdoEvery)
        info.AddValue("lstDays", lstDays)
        info.AddValue("rdoFrequency", rdoFrequency)
        info.AddValue("txtMinutes", txtMinutes)
        info.AddValue("rdoBetween", rdoBetween)
        info.AddValue("txtBetweenFrom", txtBetweenFrom)
        info.AddValue("txtBetweenTo", txtBetweenTo)
        info.AddValue("txtRunAt", txtRunAt)
        info.AddValue("rdoExpireOn", rdoExpireOn)
        info.AddValue("rdoExpireOnDate", rdoExpireOnDate)
        info.AddValue("rdoExpireOnTime", rdoExpireOnTime)
        info.AddValue("rdoHoldFlag", rdoHoldFlag)
    End Sub

    Public Sub CalculateNextRun(ByVal InDateTime As DateTime)

        'By Default set the Next run to null
        NextRun = Nothing

        Dim gEventLog As New System.Diagnostics.EventLog
        Try
            ' Source must be set before WriteEntry. An unregistered source is created on first
            ' write, which needs rights to the event log.
            gEventLog.Source = "VISEnterpriseScheduler"

            'If we have hold flag set just return so we will not run again
            If rdoHoldFlag = True Then

                NextRun = Nothing

                Exit Sub

            End If

            'If Expire is set and we have reached expire time then don't run anymore
            If rdoExpireOn Then
                ' Same-day expiry is decided by hour and minute only. An expiry time equal to the
                ' current minute has not yet passed.
                If rdoExpireOnDate <= InDateTime Then
                    If rdoExpireOnDate.ToShortDateString = InDateTime.ToShortDateString Then
                        'If it is the same day then check for time
                        Dim tCurrentTime As DateTime = TimeSerial(InDateTime.Hour, InDateTime.Minute, 0)
                        Dim tExpireOnTime As DateTime = TimeSerial(rdoExpireOnTime.Hour, rdoExpireOnTime.Minute, 0)
                        If tExpireOnTime < tCurrentTime Then
                            'We have passed the expire time so get out
                            NextRun = Nothing
                            Exit Sub
                        End If
                    Else
                        'Expired and we have passed that day
                        NextRun = Nothing
                        Exit Sub
                    End If
                End If
            End If

            'If radio button RUN ON  then return Run on (specific) date which is in the 'On' control

            If rdoOn = True Then
                ' The later branches can overwrite this value: with rdoLastDayOfEachMonth or
                ' rdoEvery also set, the last one checked decides NextRun.
                NextRun = New DateTime(cboOnDate.Year, cboOnDate.Month, cboOnDate.Day, txtRunAt.Hour, txtRunAt.Minute, 0)
            End If
            '------------------------------------------
            'Run on Last day of each month

            Dim tCurDateTime As DateTime
            If rdoLastDayOfEachMonth = True Then
                tCurDateTime = InDateTime
                ' This uses the month of InDateTime. For example, 15 Feb 2024 gives 29 Feb 2024 at
                ' the txtRunAt hour and minute.
                NextRun = New DateTime(tCurDateTime.Year, tCurDateTime.Month, DateTime.DaysInMonth(tCurDateTime.Year, tCurDateTime.Month), txtRunAt.Hour, txtRunAt.Minute, 0)
            End If

            If rdoEvery = True Then
                ' we have "Every day of week " OR "daily"  OR "Every Day of the month", 
                'two possible values - either a day number x or it weekday string

                tCurDateTime = InDateTime
                'First determine if lstDays has a squiggly bracket in it, meaning if it is a day of the month type
                If InStr(lstDays, "}") > 0 Then
                    'We have a month
                    NextRun = GetNextDay(tCurDateTime)
                    ' The dialog saves checked weekdays ahead of the days of the month, so a list
                    ' like "Mon,{15}" runs on whichever of the two comes first.
                    If Not lstDays.StartsWith("{") Then
                        Dim tWeekDayRun As DateTime = GetNextWeekDay(tCurDateTime)
                        If NextRun = Nothing OrElse tWeekDayRun < NextRun Then NextRun = tWeekDayRun
                    End If
                Else
                    'We do not have a number so this is the day of week type
                    NextRun = GetNextWeekDay(tCurDateTime)
                End If
            End If

        Catch ex As Exception
            ' Errors are only logged. NextRun keeps whatever was set before the failure.
            gEventLog.WriteEntry(FormatException(ex))
        Finally
        End Try

    End Sub

    Private Function GetNextWeekDay(ByVal curDateTime As Date) As Date
        Dim gEventLog As New System.Diagnostics.EventLog
        Dim WeekDayNbr As Integer
        Try
            gEventLog.Source = "VISEnterpriseScheduler"

            Dim WeekDayStr As String
            ' Monday is 1 through Sunday 7, unlike DayOfWeek where Sunday is 0, so Sunday sorts
            ' last in the week.
            Select Case curDateTime.DayOfWeek
                Case DayOfWeek.Monday
                    WeekDayStr = "Mon"
                    WeekDayNbr = 1
                Case DayOfWeek.Tuesday
                    WeekDayStr = "Tues"
                    WeekDayNbr = 2
                Case DayOfWeek.Wednesday
                    WeekDayStr = "Weds"
                    WeekDayNbr = 3
                Case DayOfWeek.Thursday
                    WeekDayStr = "Thurs"
                    WeekDayNbr = 4
                Case DayOfWeek.Friday
                    WeekDayStr = "Fri"
                    WeekDayNbr = 5
                Case DayOfWeek.Saturday
                    WeekDayStr = "Sat"
                    WeekDayNbr = 6
                Case DayOfWeek.Sunday
                    WeekDayStr = "Sun"
                    WeekDayNbr = 7
            End Select

            'lets make an arraylist that represents the list of days from the string
            'list that we have and which will make it is to check
            Dim cArrList As New ArrayList
            Dim Days() As String = lstDays.Split(",")
            Dim Day As String
            For Each Day In Days
                ' Names must match these spellings exactly. " Weds" with a leading space or "Tue"
                ' is skipped without error.
                Select Case Day
                    Case "Mon"
                        cArrList.Add(1)
                    Case "Tues"
                        cArrList.Add(2)
                    Case "Weds"
                        cArrList.Add(3)
                    Case "Thurs"
                        cArrList.Add(4)
                    Case "Fri"
                        cArrList.Add(5)
                    Case "Sat"
                        cArrList.Add(6)
                    Case "Sun"
                        cArrList.Add(7)
                End Select
            Next

            Dim NextDay As Integer = -1
            Dim NxtFlag As Boolean = False
            Dim tDay As Integer
            Dim tMonth As Integer
            Dim tYear As Integer
            Dim tDateTime As DateTime
            Dim tCurrentTime As DateTime
            Dim tNxtTime As DateTime
            For Each NextDay In cArrList
                ' The scan takes the first entry at or after today, so lstDays is expected to list
                ' days in week order from Mon to Sun. For example, today Weds with "Mon,Fri" gives
                ' Friday.
                If NextDay >= WeekDayNbr Then
                    If NextDay = WeekDayNbr Then
                        'If the day (NextDay) we are looking at is the current day the check the time
                        tCurrentTime = TimeSerial(curDateTime.Hour, curDateTime.Minute, 0)
                        tNxtTime = TimeSerial(txtRunAt.Hour, txtRunAt.Minute, 0)
                        ' TimeSerial drops the date and seconds, so only hour and minute are
                        ' compared. A run time equal to the current minute still counts as today.
                        If tNxtTime < tCurrentTime Then
                            'If the time to run is less that the current time
                            'then we have already missed that time so dont consider the day
                            Continue For
                        Else
                            NxtFlag = True
                            'Todays Stuff (AddDays returns date and time)
                            tDay = curDateTime.Day
                            tMonth = curDateTime.Month
                            tYear = curDateTime.Year
                            'Get out we have done what we need to do
                            Exit For
                        End If
                        'Since the time has been replaced by the runat time
                        'a date time comparison will give us our answer
                    Else
                        NxtFlag = True
                        Dim tDate As DateTime = GetDateForNextWeekDayInt(curDateTime, NextDay)
                        tDay = tDate.Day
                        tMonth = tDate.Month
                        tYear = tDate.Year
                        'Get out we have done what we need to do
                        Exit For
                    End If
                End If
            Next
            If NxtFlag = True Then
                'We found the next day of the week which is gte whatever day we started on
                tDateTime = New DateTime(tYear, tMonth, tDay, txtRunAt.Hour, txtRunAt.Minute, 0)
                'Return since we are done
                Return tDateTime
            Else
                'we have not found the next day of the week greater than or equal to the start day of the week
                'so we will have to use the first one in the array
                NextDay = cArrList(0)
                Dim tDate As DateTime = GetDateForNextWeekDayInt(curDateTime, NextDay)
                tDay = tDate.Day
                tMonth = tDate.Month
                tYear = tDate.Year
                tDateTime = New DateTime(tYear, tMonth, tDay, txtRunAt.Hour, txtRunAt.Minute, 0)
                'Return since we are done
                Return tDateTime
            End If
        Catch ex As Exception
            gEventLog.WriteEntry(FormatException(ex))
        Finally

        End Try
    End Function

    Private Function GetDateForNextWeekDayInt(ByVal curDateTime As DateTime, ByVal WeekDay As Integer) As DateTime
        Dim cWeekDay As DayOfWeek

        Dim LoopDate As DateTime = curDateTime
        Select Case WeekDay
            Case 1
                cWeekDay = DayOfWeek.Monday
            Case 2
                cWeekDay = DayOfWeek.Tuesday
            Case 3
                cWeekDay = DayOfWeek.Wednesday
            Case 4
                cWeekDay = DayOfWeek.Thursday
            Case 5
                cWeekDay = DayOfWeek.Friday
            Case 6
                cWeekDay = DayOfWeek.Saturday
            Case 7
                cWeekDay = DayOfWeek.Sunday
        End Select

        Dim nxtDateTime As DateTime
        Dim NxtFlag As Boolean = False
        Do Until NxtFlag = True
            ' Stepping forward before the first check means the result is always 1 to 7 days ahead
            ' and never curDateTime itself. Callers only ask when today is not the target day.
            LoopDate = LoopDate.AddDays(1)
            If LoopDate.DayOfWeek = cWeekDay Then
                NxtFlag = True
                nxtDateTime = LoopDate
            End If
        Loop

        Return nxtDateTime

    End Function

    Private Function GetNextDay(ByVal curDateTime As DateTime) As DateTime
        Dim gEventLog As New System.Diagnostics.EventLog
        Dim DayNbr As Integer
        Try
            gEventLog.Source = "VISEnterpriseScheduler"

            'lets make an arraylist that represents the list of days from the string
            'list that we have and which will make it is to check
            Dim Days() As String
            If InStr(lstDays, ",") > 0 Then
                Days = lstDays.Split(",")
            Else
                ReDim Days(0)
                Days(0) = lstDays
            End If
            Dim CArrList As New ArrayList
            Dim Day As String
            For Each Day In Days
                ' Only the days of the month (in braces) count here; weekday names are left to
                ' GetNextWeekDay.
                If InStr(Day, "{") > 0 Then CArrList.Add(CInt(StripSquigglies(Day)))
            Next

            Dim NextDay As Integer = -1
            Dim NxtFlag As Boolean = False
            Dim tDateTime As DateTime
            Dim tCurrentTime As DateTime
            Dim tNxtTime As DateTime
            For Each DayNbr In CArrList
                ' As in GetNextWeekDay, the first entry at or after today's day number wins, so
                ' the numbers are expected in ascending order. A day this month lacks (31 in
                ' April) is skipped.
                If DayNbr >= curDateTime.Day And DayNbr <= DateTime.DaysInMonth(curDateTime.Year, curDateTime.Month) Then
                    If DayNbr = curDateTime.Day Then
                        'If the day (NextDay) we are looking at is the current day the check the time
                        tCurrentTime = TimeSerial(curDateTime.Hour, curDateTime.Minute, 0)
                        tNxtTime = TimeSerial(txtRunAt.Hour, txtRunAt.Minute, 0)
                        If tNxtTime < tCurrentTime Then
                            'If the time to run is less that the current time
                            'then we have already missed that time so dont consider the day
                            Continue For
                        Else
                            NxtFlag = True
                            'Todays Stuff (AddDays returns date and time)
                            NextDay = DayNbr
                            Exit For
                        End If
                        'Since the time has been replaced by the runat time
                        'a date time comparison will give us our answer
                    Else
                        NxtFlag = True
                        NextDay = DayNbr
                        Exit For
                    End If
                End If
            Next
            If NxtFlag = True Then
                tDateTime = New DateTime(curDateTime.Year, curDateTime.Month, NextDay, txtRunAt.Hour, txtRunAt.Minute, 0)
                'We found the next day of the week which is gte whatever day we started on
                'Return since we are done
                Return tDateTime
            Else
                ' No listed day is left this month, so use the first entry in the next month. For
                ' example, 20 Dec with "{5}" gives 5 Jan of the next year.
                Dim tMonth As Integer = curDateTime.Month + 1
                Dim tYear As Integer
                If tMonth >= 13 Then
                    tMonth = 1
                    tYear = curDateTime.Year + 1
                Else
                    tYear = curDateTime.Year
                End If
                'we have not found the next day of the week greater than or equal to the start day of the week
                'so we will have to use the first one in the array
                NextDay = CArrList(0)
                ' A day that month lacks (31 in April) moves on to the next month that has it.
                Do While NextDay <= 31 And NextDay > DateTime.DaysInMonth(tYear, tMonth)
                    tMonth = tMonth + 1
                    If tMonth >= 13 Then
                        tMonth = 1
                        tYear = tYear + 1
                    End If
                Loop
                tDateTime = New DateTime(tYear, tMonth, NextDay, txtRunAt.Hour, txtRunAt.Minute, 0)
                'Return since we are done
                Return tDateTime
            End If
        Catch ex As Exception
            gEventLog.WriteEntry(FormatException(ex))
        Finally

        End Try
    End Function

    Public Function FormatException(ByVal Ex As Exception) As String
        Dim crlf As String = vbCrLf
        Dim sReturn As String = ""
        If Not Ex Is Nothing Then
            If Not Ex.Message Is Nothing Then
                sReturn = Ex.Message
            End If
            If Not Ex.InnerException Is Nothing Then
                ' Only the first inner exception's message is added, without its stack trace.
                sReturn = sReturn & crlf & " [" & Ex.InnerException.Message & "]"
            End If
            If Not Ex.StackTrace Is Nothing Then
                sReturn = sReturn & crlf & crlf & Ex.StackTrace
            End If
        End If
        Return sReturn
    End Function

    Private Function StripSquigglies(ByVal str As String) As String
        If InStr(str, "{") Then
            ' Braces become spaces and Trim removes them, so "{15}" becomes "15". InStr returns a
            ' position, and any nonzero value is True.
            str = str.Replace("{", " ")
        End If
        If InStr(str, "}") Then
            str = str.Replace("}", " ")
        End If
        str = str.Trim
        Return str
    End Function

End Class
