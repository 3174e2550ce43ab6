' Keeps one start time and one stop time for each weekday in two seven-slot arrays, indexed
' Sunday=0 through Saturday=6, with defaults of 08:00 and 17:00. The setters and getters map a
' DayOfWeek to that index. TimeInSchedule takes the slot for a moment's weekday and compares only
' time of day against it. Serialize writes the fourteen values as comma-separated text, first all
' starts and then all stops, and DeSerialize reads them back in that same order, so the two
' methods must stay in step.
Imports System.Math

''' <summary>
''' This block level schedule is useful to set something in motion for limited time.
''' </summary>
''' <remarks>For e.g., Laptop may allow adhoc boot during the specified time once in a day.</remarks>
Public Class DailyBlockSchedule
    Implements IDBTranslatable

    ''' <summary>
    ''' New DateTime(6) {} gives seven elements, one per weekday in DayOfWeek order; only the
    ''' TimeOfDay part of each value is ever compared, and the constructor's date part is year 1.
    ''' </summary>
    Private mDateStart() As DateTime = New DateTime(6) {}
    Private mDateStop() As DateTime = New DateTime(6) {}

    Public Sub New()
        For i As Integer = 0 To mDateStart.Length - 1
            mDateStart(i) = New DateTime(1, 1, 1, 8, 0, 0)
        Next

        For i As Integer = 0 To mDateStop.Length - 1
            mDateStop(i) = New DateTime(1, 1, 1, 17, 0, 0)
        Next
    End Sub

    ''' <summary>
    ''' A day value outside the seven cases matches no branch, so nothing is stored.
    ''' </summary>
    Public Sub SetStartDate(ByVal day As DayOfWeek, ByVal dt As DateTime)
        Select Case day
            Case DayOfWeek.Sunday
                mDateStart(0) = dt
            Case DayOfWeek.Monday
                mDateStart(1) = dt
            Case DayOfWeek.Tuesday
                mDateStart(2) = dt
            Case DayOfWeek.Wednesday
                mDateStart(3) = dt
            Case DayOfWeek.Thursday
                mDateStart(4) = dt
            Case DayOfWeek.Friday
                mDateStart(5) = dt
            Case DayOfWeek.Saturday
                mDateStart(6) = dt
        End Select
    End Sub

    Public Sub SetStopDate(ByVal day As DayOfWeek, ByVal dt As DateTime)
        Select Case day
            Case DayOfWeek.Sunday
                mDateStop(0) = dt
            Case DayOfWeek.Monday
                mDateStop(1) = dt
            Case DayOfWeek.Tuesday
                mDateStop(2) = dt
            Case DayOfWeek.Wednesday
                mDateStop(3) = dt
            Case DayOfWeek.Thursday
                mDateStop(4) = dt
            Case DayOfWeek.Friday
                mDateStop(5) = dt
            Case DayOfWeek.Saturday
                mDateStop(6) = dt
        End Select
    End Sub

    ''' <summary>
    ''' An out-of-range day reaches Case Else, which returns nothing explicitly, so the result is
    ''' DateTime's default value.
    ''' </summary>
    Public Function GetStartDate(ByVal day As DayOfWeek) As DateTime
        Select Case day
            Case DayOfWeek.Sunday
                Return mDateStart(0)
            Case DayOfWeek.Monday
                Return mDateStart(1)
            Case DayOfWeek.Tuesday
                Return mDateStart(2)
            Case DayOfWeek.Wednesday
                Return mDateStart(3)
            Case DayOfWeek.Thursday
                Return mDateStart(4)
            Case DayOfWeek.Friday
                Return mDateStart(5)
            Case DayOfWeek.Saturday
                Return mDateStart(6)
            Case Else
                ' This should never hit
        End Select
    End Function

    Public Function GetStopDate(ByVal day As DayOfWeek) As DateTime
        Select Case day
            Case DayOfWeek.Sunday
                Return mDateStop(0)
            Case DayOfWeek.Monday
                Return mDateStop(1)
            Case DayOfWeek.Tuesday
                Return mDateStop(2)
            Case DayOfWeek.Wednesday
                Return mDateStop(3)
            Case DayOfWeek.Thursday
                Return mDateStop(4)
            Case DayOfWeek.Friday
                Return mDateStop(5)
            Case DayOfWeek.Saturday
                Return mDateStop(6)
            Case Else
                ' This should never hit
        End Select
    End Function

    ''' <summary>
    ''' Parses the layout written by Serialize: fields 0-6 are the start times and fields 7-13 are
    ''' the stop times. Fewer than 14 fields leaves every slot unchanged, and extra fields are
    ''' ignored. Returns this same instance.
    ''' </summary>
    Public Function DeSerialize(ByVal dbString As String) As Object Implements TorriLix.IDBTranslatable.DeSerialize
        Dim parts() As String = Split(dbString, ",")

        If parts.Length >= 14 Then
            ' TryParse stores DateTime.MinValue (00:00) in a slot whose field fails to parse, so
            ' one bad field resets only that day's time.
            DateTime.TryParse(parts(0), mDateStart(0))
            DateTime.TryParse(parts(1), mDateStart(1))
            DateTime.TryParse(parts(2), mDateStart(2))
            DateTime.TryParse(parts(3), mDateStart(3))
            DateTime.TryParse(parts(4), mDateStart(4))
            DateTime.TryParse(parts(5), mDateStart(5))
            DateTime.TryParse(parts(6), mDateStart(6))

            DateTime.TryParse(parts(7), mDateStop(0))
            DateTime.TryParse(parts(8), mDateStop(1))
            DateTime.TryParse(parts(9), mDateStop(2))
            DateTime.TryParse(parts(10), mDateStop(3))
            DateTime.TryParse(parts(11), mDateStop(4))
            DateTime.TryParse(parts(12), mDateStop(5))
            DateTime.TryParse(parts(13), mDateStop(6))
        End If
        Return Me
    End Function

    ''' <summary>
    ''' With the defaults this yields "0001-01-01 08:00:00" seven times and then "0001-01-01
    ''' 17:00:00" seven times, as 14 comma-joined fields.
    ''' </summary>
    Public Function Serialize() As String Implements TorriLix.IDBTranslatable.Serialize
        Dim ts As String = ""
        Dim d As DateTime
        For Each d In mDateStart
            ts &= d.ToString("yyyy-MM-dd HH:mm:ss") & ","
        Next

        For Each d In mDateStop
            ts &= d.ToString("yyyy-MM-dd HH:mm:ss") & ","
        Next

        ' Drops the trailing comma left by the last loop pass; the arrays always have seven
        ' elements, so ts is never empty here.
        Return ts.Substring(0, ts.Length - 1)
    End Function

    ''' <summary>
    ''' Both bounds are exclusive. With the defaults, 08:00:00 and 17:00:00 give False and 08:00:01
    ''' gives True. When the stop time is not later than the start time, for example 22:00 to 02:00,
    ''' no time satisfies both tests.
    ''' </summary>
    Public Function TimeInSchedule(ByVal dt As DateTime) As Boolean
        Dim d As DayOfWeek = dt.DayOfWeek
        Dim ind As Integer
        Dim ts As New TimeSpan

        Select Case d
            Case DayOfWeek.Sunday
                ind = 0
            Case DayOfWeek.Monday
                ind = 1
            Case DayOfWeek.Tuesday
                ind = 2
            Case DayOfWeek.Wednesday
                ind = 3
            Case DayOfWeek.Thursday
                ind = 4
            Case DayOfWeek.Friday
                ind = 5
            Case DayOfWeek.Saturday
                ind = 6
            ' If no case matched, ind would keep its initial 0 and the Sunday slot would be used.
            Case Else
                ' This should never hit
        End Select

        Dim sToD As TimeSpan = mDateStart(ind).TimeOfDay
        Dim spToD As TimeSpan = mDateStop(ind).TimeOfDay

        ts = dt.TimeOfDay

        If ts > sToD AndAlso ts < spToD Then
            Return True
        End If

        Return False
    End Function
End Class
