Option Explicit On
Option Strict On

''' <summary>
''' Fixed set of zone names with whole- or half-hour offsets from UTC. Daylight saving follows the
''' US rule for every name except "Mountain(Arizona)".
''' </summary>
Public Class ZENVAFENTimeZone


    ''' <summary>
    ''' Each name here must match a Case label in UTCOffset exactly. A name missing there gets a
    ''' zero offset.
    ''' </summary>
    Public Shared Function GetTimeZoneList() As List(Of String)
        Dim result As New List(Of String)
        result.Add("Eastern Europe Time")
        result.Add("Central Europe Time")
        result.Add("Greenwich Mean Time")
        result.Add("Newfoundland")
        result.Add("Atlantic")
        result.Add("Eastern")
        result.Add("Central")
        result.Add("Mountain")
        result.Add("Pacific")
        result.Add("Alaska")
        Return result

        '(GMT+02:00) Eastern Europe Time (Athens, Bucharest, Cairo, Istanbul, Jerusalem)
        '(GMT+01:00) Central Europe Time (using Daylight Savings Time)
        '(GMT+00:00) Greenwich Mean Time (using Daylight Savings Time)
        '(GMT-03:30) Newfoundland
        '(GMT-04:00) Atlantic
        '(GMT-05:00) Eastern
        '(GMT-06:00) Central
        '(GMT-07:00) Mountain
        '(GMT-08:00) Pacific
        '(GMT-09:00) Alaska

    End Function
    ''' <summary>
    ''' Any name not matched, including an empty or misspelled one, falls through to zero, the same
    ''' as Greenwich Mean Time.
    ''' </summary>
    Public Shared Function UTCOffset(ByVal tz As String) As TimeSpan
        Select Case tz
            Case "Eastern Europe Time"
                Return TimeSpan.FromHours(2)
            Case "Central Europe Time"
                Return TimeSpan.FromHours(1)
            Case "Greenwich Mean Time"
                Return TimeSpan.FromHours(0)
            Case "Newfoundland"
                ' FromHours accepts fractions, so -3.5 gives -03:30.
                Return TimeSpan.FromHours(-3.5)
            Case "Atlantic"
                Return TimeSpan.FromHours(-4)
            Case "Eastern"
                Return TimeSpan.FromHours(-5)
            Case "Central"
                Return TimeSpan.FromHours(-6)
            Case "Mountain", "Mountain(Arizona)"
                Return TimeSpan.FromHours(-7)
            Case "Pacific"
                Return TimeSpan.FromHours(-8)
            Case "Alaska"
                Return TimeSpan.FromHours(-9)
        End Select

        Return TimeSpan.FromHours(0)

    End Function

    ''' <summary>
    ''' One hour for every name other than "Mountain(Arizona)", including names UTCOffset does not
    ''' know.
    ''' </summary>
    Public Shared Function DSTOffset(ByVal tz As String) As TimeSpan
        Select Case tz
            Case "Mountain(Arizona)"
                Return TimeSpan.FromHours(0)
            Case Else
                Return TimeSpan.FromHours(1)
        End Select
    End Function
    ''' <summary>
    ''' compareDate is read as local time in the zone, because the 02:00 switch is checked against
    ''' its hour.
    ''' </summary>
    Public Shared Function IsDST(ByVal tz As String, ByVal compareDate As Date) As Boolean
        Select Case tz
            Case "Mountain(Arizona)"
                Return False
            Case Else
                Return IsDST_USRule(compareDate)
        End Select
    End Function
    Public Shared Function IsDSTByUTC(ByVal tz As String, ByVal compareUTCDate As Date) As Boolean
        ' The standard offset is added first, so the 02:00 start check sees standard time.
        ' For example, 07:00 UTC in Eastern becomes 02:00. The end check also adds DSTOffset,
        ' so it sees daylight time.
        Dim compareDate As Date = compareUTCDate + UTCOffset(tz)
        Select Case tz
            Case "Mountain(Arizona)"
                Return False
            Case Else
                Return IsDST_USRule(compareDate) AndAlso IsDST_USRule(compareDate + DSTOffset(tz))
        End Select
    End Function

    ''' <summary>
    ''' US rule: from the second Sunday of March to the first Sunday of November, switching at
    ''' 02:00. April to October is always true, and December to February always false. The
    ''' transition days are found in compareDate's year.
    ''' </summary>
    Private Shared Function IsDST_USRule(ByVal compareDate As Date) As Boolean
        Dim dstBeginMonth As Integer = 3
        Dim dstBeginWeek As Integer = 2
        Dim dstBeginDOW As Integer = 0
        Dim dstEndMonth As Integer = 11
        Dim dstEndWeek As Integer = 1
        Dim dstEndDOW As Integer = 0
        If compareDate.Month > dstBeginMonth AndAlso compareDate.Month < dstEndMonth Then
            Return True
        End If
        If compareDate.Month > dstEndMonth OrElse compareDate.Month < dstBeginMonth Then
            Return False
        End If
        If compareDate.Month = dstBeginMonth Then
            Dim dt As Date = New ZENVAFENTimeZone().FindTheNthSpecificWeekday(compareDate.Year, dstBeginMonth, dstBeginWeek, CType(dstBeginDOW, DayOfWeek))
            If compareDate.Day < dt.Day Then
                Return False
            End If
            If compareDate.Day > dt.Day Then
                Return True
            End If
            ' On the starting Sunday, hours before 02:00 are still standard time.
            If compareDate.Hour < 2 Then
                Return False
            End If
            Return True
        End If
        ' 11;1;0
        Dim dtEnd As Date = New ZENVAFENTimeZone().FindTheNthSpecificWeekday(compareDate.Year, dstEndMonth, dstEndWeek, CType(dstEndDOW, DayOfWeek))
        If compareDate.Day < dtEnd.Day Then
            Return True
        End If
        If compareDate.Day > dtEnd.Day Then
            Return False
        End If
        ' On the ending Sunday, hours before 02:00 are still daylight time.
        If compareDate.Hour < 2 Then
            Return True
        End If
        Return False
    End Function
    Private Function GetLastDayOfMonth(ByVal iMonth As Integer) As DateTime
        ' The last day of the month can be calculated by taking
        ' day one of the next month and substracting 1 day from it

        Dim datDate As New DateTime(DateTime.Now.Year, iMonth, 1)
        'Add a month and substract the days to get last of current month
        datDate = datDate.AddMonths(1)
        datDate = datDate.AddDays(-datDate.Day)

        Return datDate

    End Function

    ''' <summary>
    ''' First of iMonth in the current year. An iMonth outside 1 to 12 throws from the DateTime
    ''' constructor.
    ''' </summary>
    Private Shared Function GetFirstDayOfMonth(ByVal iMonth As Integer) As DateTime
        'We start from the first day
        Dim datDate As New DateTime(DateTime.Now.Year, iMonth, 1)
        'And substract the number of days that have
        'already passed, to get the first of this month
        datDate = datDate.AddDays(-(datDate.Day - 1))

        Return datDate
    End Function
    ''' <summary>
    ''' weekday uses DayOfWeek numbering, with Sunday as 0. The result is the first such weekday
    ''' plus (week - 1) weeks. For example, if the first Sunday of March is the 3rd, week 2 gives
    ''' the 10th.
    ''' </summary>
    Private Shared Function getDateByMonthWeekWeekday(ByVal month As Integer, ByVal week As Integer, ByVal weekday As Integer) As Date
        Dim startDate As Date = GetFirstDayOfMonth(month)
        While startDate.Month <> month
            startDate = startDate.AddMonths(1)
        End While
        While CInt(startDate.DayOfWeek) <> weekday
            startDate = startDate.AddDays(1)
        End While
        ' now startDate should be set to the first of the month for the
        ' month of interest and at the right weekday
        If week = 1 Then
            Return startDate
        End If
        ' now walk forward by the number of weeks dictated by 'week'
        Dim numDays As Integer = ((week * 7) - 7)
        Dim nextDay As Integer = startDate.Day + numDays
        ' A week that runs past month end steps back seven days, so week 5 yields the last
        ' occurrence.
        If nextDay > Date.DaysInMonth(startDate.Year, startDate.Month) Then
            nextDay = nextDay - 7
        End If
        Dim result As Date = New Date(startDate.Year, startDate.Month, nextDay)
        Return result
    End Function
    Public Function FindTheNthSpecificWeekday(ByVal year As Integer, _
                                                    ByVal month As Integer, _
                                                    ByVal nth As Integer, _
                                                    ByVal day_of_the_week As DayOfWeek) As DateTime
        '*********************************************************************
        ' :Description: Find the nth specific day of the week in a month.
        ' :Args:
        '           year                - the whole to indicate a year
        '           month               - the month on which we are working on.
        '           nth                 - whether it be first, second, third, fourth, or fifth
        '           day_of_the_week     - Valid values are Sunday, Monday, Tuesday, Wednesday
        '                                 Thursday, Friday, Saturday
        ' :Returns: the date of the nth occurrence of that specific week day.
        '*********************************************************************
        If (month < 1) OrElse (month > 12) Then
            Throw New ArgumentOutOfRangeException("Invalid month value.")
        ElseIf (nth < 1) OrElse (nth > 5) Then
            Throw New ArgumentOutOfRangeException("Invalid nth value.")
        End If

        Dim date_requested As New DateTime(year, month, 1)
        While date_requested.DayOfWeek <> day_of_the_week
            date_requested = date_requested.AddDays(1)
        End While
        If date_requested.AddDays((nth - 1) * 7).Month <> month Then
            Throw New ArgumentOutOfRangeException( _
                        "The given month has less than " + _
                         nth.ToString + " " + day_of_the_week.ToString + "s")
        End If
        ' nth counts from 1. For example, the third Monday when the first Monday is the 4th is 4 +
        ' 14 = the 18th.
        date_requested = date_requested.AddDays((nth - 1) * 7)

        Return date_requested
    End Function


End Class
