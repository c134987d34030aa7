' Facts, on .NET's HijriCalendar: 1 Ramadan 1445 is 2024-03-10, a Sunday; 2024-03-10 is also
' 20 Esfand 1402. Ramadan has 30 days and Sha'ban 29, and 1445 is a leap year of 355 days.
Public Class IslamicDateTests

    <Fact>
    Public Sub MakesADateForTodayFromIslamicPartsAndFromGregorian()
        ' With no arguments the date stands for today, so its Gregorian value must equal
        ' Date.Today, whose time part is midnight.
        Assert.Equal(Date.Today, New IslamicDate().ConvertToGregorian)
        Assert.Equal(#3/10/2024#, New IslamicDate(1445, 9, 1).ConvertToGregorian)
        Dim fromGregorian As New IslamicDate(#3/20/2024#)
        ' 2024-03-20 is ten days after 1 Ramadan, so it falls on 11 Ramadan in the same 30-day
        ' month.
        Assert.Equal({1445, 9, 11}, {fromGregorian.Year, fromGregorian.Month, fromGregorian.Day})
    End Sub

    <Fact>
    Public Sub ReadsItsParts()
        Dim d As New IslamicDate(#3/10/2024#)
        Assert.Equal({1445, 9, 1}, {d.Year, d.Month, d.Day})
        ' DayOfWeek counts from Saturday as 0, so the Sunday reads as 1.
        Assert.Equal(1, d.DayOfWeek)
        Assert.Equal(45, d.TwoDigitYear)
    End Sub

    <Fact>
    Public Sub SettingAPartRebuildsTheDate()
        Dim d As New IslamicDate(1445, 9, 1)
        d.Day = 11
        Assert.Equal(#3/20/2024#, d.ConvertToGregorian)
        d.Month = 8
        ' The day stays 11 when the month changes. Sha'ban has 29 days, so 11 Sha'ban is 29 days
        ' before 11 Ramadan: 2024-03-20 minus 29 days is 2024-02-20.
        Assert.Equal(#2/20/2024#, d.ConvertToGregorian)
        d.Year = 1446
        ' The month and day stay 11 Sha'ban, which lands one whole 355-day year 1445 later.
        Assert.Equal(#2/20/2024#.AddDays(355), d.ConvertToGregorian)
        ' Month 13 does not exist; ThrowsAny accepts any ArgumentException subtype.
        Assert.ThrowsAny(Of ArgumentException)(Sub() d.Month = 13)
    End Sub

    <Fact>
    Public Sub NamesTheDayAndMonth()
        Dim d As New IslamicDate(1445, 9, 1)
        Assert.Equal("اِلأَحَّد", d.DayName)
        Assert.Equal("رمضان", d.MonthName)
        Assert.Equal("رمضان المبارک", d.MonthNameExtra)
    End Sub

    <Fact>
    Public Sub ConvertsToGregorianAndPersian()
        Dim d As New IslamicDate(1445, 9, 1)
        Assert.Equal(#3/10/2024#, d.ConvertToGregorian)
        Dim persian As PersianDate = d.ConvertToPersian
        Assert.Equal({1402, 12, 20}, {persian.Year, persian.Month, persian.Day})
    End Sub

    <Fact>
    Public Sub ComparesByYearThenMonthThenDay()
        Dim first As New IslamicDate(1445, 9, 1)
        ' The year is compared first, so 1444 is earlier even with a later month and day.
        Assert.True(first > New IslamicDate(1444, 10, 2))
        Assert.True(first > New IslamicDate(1445, 8, 2))
        Assert.True(first < New IslamicDate(1445, 9, 2))
        Assert.False(first < New IslamicDate(1445, 8, 2))
        Assert.True(first <> New IslamicDate(1445, 9, 2))
        ' A date built from Gregorian 2024-03-10 equals one built from the parts 1445/9/1.
        Assert.True(first = New IslamicDate(#3/10/2024#))
        Assert.False(first = New IslamicDate(1446, 9, 1))
    End Sub

    <Fact>
    Public Sub WritesItsText()
        Dim d As New IslamicDate(1445, 9, 1)
        Assert.Equal("اِلأَحَّد 1 رمضان 1445", CType(d, String))
        ' yy writes 45, and m and d write the month and day as plain numbers.
        Assert.Equal("45/9/1", d.FormatedDate("yy/m/d"))
    End Sub

End Class
