' Stand-in for the Persia calendar library: only the members that PersianTools calls, handing the
' calendar work on to .NET's PersianCalendar and HijriCalendar. An impossible date is refused by
' those calendars' own exceptions.
Namespace Persia

    Public Enum DateType
        Persian
        Islamic
    End Enum

    Public NotInheritable Class Calendar
        Friend Shared ReadOnly Persian As New PersianCalendar()
        Private Shared ReadOnly Islamic As New HijriCalendar()

        Public Shared Function ConvertToPersian(ByVal value As Date) As SunDate
            Return New SunDate(PartsOf(Persian, value), DayOfWeekOf(value))
        End Function
        Public Shared Function ConvertToIslamic(ByVal value As Date) As MoonDate
            Return New MoonDate(PartsOf(Islamic, value), DayOfWeekOf(value))
        End Function
        Public Shared Function ConvertToGregorian(ByVal value As SunDate) As Date
            Return ConvertToGregorian(value.ArrayType(0), value.ArrayType(1), value.ArrayType(2), DateType.Persian)
        End Function
        Public Shared Function ConvertToGregorian(ByVal value As MoonDate) As Date
            Return ConvertToGregorian(value.ArrayType(0), value.ArrayType(1), value.ArrayType(2), DateType.Islamic)
        End Function
        Public Shared Function ConvertToGregorian(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer, ByVal type As DateType) As Date
            If type = DateType.Persian Then Return Persian.ToDateTime(year, month, day, 0, 0, 0, 0)
            Return Islamic.ToDateTime(year, month, day, 0, 0, 0, 0)
        End Function

        Private Shared Function PartsOf(ByVal calendar As Global.System.Globalization.Calendar, ByVal value As Date) As Integer()
            Return New Integer() {calendar.GetYear(value), calendar.GetMonth(value), calendar.GetDayOfMonth(value)}
        End Function
        ' 0 is Saturday and 6 is Friday.
        Private Shared Function DayOfWeekOf(ByVal value As Date) As Integer
            Return (value.DayOfWeek + 1) Mod 7
        End Function
    End Class

    ''' <summary>A Persian date: ArrayType holds year, month and day at indexes 0, 1 and 2.</summary>
    Public Class SunDate
        Public ReadOnly ArrayType() As Integer
        Public ReadOnly DayOfWeek As Integer

        Friend Sub New(ByVal parts() As Integer, ByVal dayOfWeek As Integer)
            ArrayType = parts
            Me.DayOfWeek = dayOfWeek
        End Sub

        Public Function IsLeapYear() As Boolean
            Return Calendar.Persian.IsLeapYear(ArrayType(0))
        End Function
    End Class

    ''' <summary>An Islamic date: ArrayType holds year, month and day at indexes 0, 1 and 2.</summary>
    Public Class MoonDate
        Public ReadOnly ArrayType() As Integer
        Public ReadOnly DayOfWeek As Integer

        Friend Sub New(ByVal parts() As Integer, ByVal dayOfWeek As Integer)
            ArrayType = parts
            Me.DayOfWeek = dayOfWeek
        End Sub
    End Class

End Namespace
