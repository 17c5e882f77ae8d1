' Date helpers that return the boundaries of the month, week or year that hold a given date.
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json

Public Module DateTimeExtensions

    <Extension()> _
     Public Function FirstDayOfMonth(ByVal value As DateTime) As DateTime
        ' Only year and month are kept, so the result is midnight of the 1st, with no time of day.
        Return New DateTime(value.Year, value.Month, 1)
    End Function

    <Extension()>
    Public Function LastDayOfMonth(ByVal value As DateTime) As DateTime
        Return New DateTime(value.Year, value.Month, DateTime.DaysInMonth(value.Year, value.Month))
    End Function

   <Extension>
   Public Function StartOfWeek(dt As DateTime, Optional _startOfWeek As DayOfWeek = DayOfWeek.Monday) As DateTime
        ' This is the number of days back to the week's first day. For a Wednesday (3) with a
        ' Monday (1) start it is (7+2) mod 7 = 2. For a Sunday (0) it is (7-1) mod 7 = 6, so
        ' Sunday counts as the end of the previous week.
        Dim diff As Integer = (7 + CInt(dt.DayOfWeek - _startOfWeek)) Mod 7
        Return dt.AddDays(-1 * diff).Date
    End Function
    <Extension>
   Public Function EndOfWeek(dt As DateTime, Optional _startOfWeek As DayOfWeek = DayOfWeek.Monday) As DateTime
        ' The result is midnight of the next week's first day, an exclusive upper bound, not the
        ' last day of this week.
        Return dt.StartOfWeek(_startOfWeek).AddDays(7)
    End Function
    <Extension>
    Public Function StartOfYear(dt As DateTime, Optional _startOfWeek As DayOfWeek = DayOfWeek.Monday) As DateTime
        Return New DateTime(dt.Year, 1, 1)
    End Function

End Module
