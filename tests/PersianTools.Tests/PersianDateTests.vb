' Facts: 2024-03-20, a Wednesday, is 1 Farvardin 1403; 1403 is a Persian leap year and 1402 is not;
' 1 Ramadan 1445 is 2024-03-10, so 2024-03-20 is 11 Ramadan 1445.
Public Class PersianDateTests

    <Fact>
    Public Sub MakesADateForTodayFromPersianPartsAndFromGregorian()
        ' With no arguments the date is today, and it converts back to Date.Today.
        Assert.Equal(Date.Today, New PersianDate().ConvertToGregorian)
        Assert.Equal(#3/20/2024#, New PersianDate(1403, 1, 1).ConvertToGregorian)
        Dim fromGregorian As New PersianDate(#3/19/2024#)
        ' 2024-03-19, the day before 1 Farvardin 1403, is the last day of 1402. Since 1402 is not
        ' a leap year, its Esfand ends on day 29.
        Assert.Equal({1402, 12, 29}, {fromGregorian.Year, fromGregorian.Month, fromGregorian.Day})
    End Sub

    <Fact>
    Public Sub ReadsItsParts()
        Dim d As New PersianDate(#3/20/2024#)
        Assert.Equal({1403, 1, 1}, {d.Year, d.Month, d.Day})
        ' Counting from Saturday as 0, Wednesday reads as 4.
        Assert.Equal(4, d.DayOfWeek)
        ' TwoDigitYear is a number, so 1403 gives 3 rather than "03".
        Assert.Equal(3, d.TwoDigitYear)
    End Sub

    <Fact>
    Public Sub SettingAPartRebuildsTheDateAndRefusesAnImpossibleDay()
        Dim d As New PersianDate(1403, 1, 1)
        d.Day = 30
        ' Day 30 is 29 days after 1 Farvardin: 2024-03-20 plus 29 days is 2024-04-18.
        Assert.Equal(#4/18/2024#, d.ConvertToGregorian)
        d.Month = 8
        ' The day stays 30. From 30 Farvardin to 30 Aban spans six 31-day months and one 30-day
        ' month, 216 days, so 2024-04-18 becomes 2024-11-20.
        Assert.Equal(#11/20/2024#, d.ConvertToGregorian)
        d.Year = 1402
        ' Going back to 1402 removes its 365 days, but that span holds 2024-02-29, so the
        ' Gregorian date moves back a year and one day.
        Assert.Equal(#11/21/2023#, d.ConvertToGregorian)
        ' DayOfWeek follows the rebuilt date: 2023-11-21 was a Tuesday, 3 counting from Saturday.
        Assert.Equal(3, d.DayOfWeek)
        ' Aban has only 30 days, so setting day 31 is refused.
        Assert.ThrowsAny(Of ArgumentException)(Sub() d.Day = 31)
    End Sub

    <Fact>
    Public Sub NamesTheDayMonthAndYear()
        Dim d As New PersianDate(1403, 1, 1)
        Assert.Equal("چهار شنبه", d.DayName)
        Assert.Equal("فروردین", d.MonthPersianName)
        Assert.Equal("حمل", d.MonthArabicName)
        Assert.Equal("نهنگ", d.YearName)
        Assert.Equal("خرگوش", New PersianDate(1402, 1, 1).YearName)
    End Sub

    <Fact>
    Public Sub LastMonthLengthFollowsTheLeapYear()
        Assert.True(New PersianDate(1403, 12, 1).IsLeapYear)
        Assert.False(New PersianDate(1402, 12, 1).IsLeapYear)
        ' Esfand has 30 days only in a leap year, and 29 otherwise.
        Assert.Equal(30, New PersianDate(1403, 12, 1).MonthLenght)
        Assert.Equal(29, New PersianDate(1402, 12, 1).MonthLenght)
    End Sub

    <Fact>
    Public Sub FirstSixMonthsHave31DaysAndTheNextFive30()
        Assert.Equal(31, New PersianDate(1403, 1, 1).MonthLenght)
        Assert.Equal(31, New PersianDate(1403, 6, 1).MonthLenght)
        Assert.Equal(30, New PersianDate(1403, 7, 1).MonthLenght)
        Assert.Equal(30, New PersianDate(1403, 11, 1).MonthLenght)
    End Sub

    <Fact>
    Public Sub ConvertsToGregorianAndIslamic()
        Dim d As New PersianDate(1403, 1, 1)
        Assert.Equal(#3/20/2024#, d.ConvertToGregorian)
        Dim islamic As IslamicDate = d.ConvertToIslamic
        Assert.Equal({1445, 9, 11}, {islamic.Year, islamic.Month, islamic.Day})
    End Sub

    <Fact>
    Public Sub ComparesDates()
        Dim first As New PersianDate(1403, 1, 1)
        Dim before As New PersianDate(1402, 12, 29)
        Assert.True(first > before)
        Assert.True(before < first)
        Assert.True(first <> before)
        ' A date built from parts equals the one built from the matching Gregorian day.
        Assert.True(first = New PersianDate(#3/20/2024#))
        Assert.False(first <> New PersianDate(#3/20/2024#))
    End Sub

    <Fact>
    Public Sub ComparesByYearThenMonthThenDay()
        Assert.True(New PersianDate(1403, 2, 1) > New PersianDate(1403, 1, 2))
        Assert.True(New PersianDate(1403, 1, 2) > New PersianDate(1403, 1, 1))
        Assert.False(New PersianDate(1403, 2, 1) < New PersianDate(1403, 1, 2))
        Assert.False(New PersianDate(1403, 1, 2) = New PersianDate(1403, 1, 1))
    End Sub

    <Fact>
    Public Sub WritesItsText()
        Dim d As New PersianDate(1403, 1, 1)
        Assert.Equal("چهار شنبه 1 فروردین 1403", CType(d, String))
        Assert.Equal("1403/1/1", d.FormatedDate("yyyy/m/d"))
    End Sub

    <Fact>
    Public Sub FormatReplacesLongerTokensFirst()
        Dim d As New PersianDate(1403, 11, 5)
        ' yyyy must be replaced before yy so the shorter token does not consume half of the longer
        ' one. Here yy pads the year to "03", unlike TwoDigitYear.
        Assert.Equal("1403 03", d.FormatedDate("yyyy yy"))
        ' mm writes the month's name and m its number, 11.
        Assert.Equal("بهمن 11", d.FormatedDate("mm m"))
        ' dd writes the day's name and d its number, 5.
        Assert.Equal("جمعه 5", d.FormatedDate("dd d"))
    End Sub

    <Fact>
    Public Sub RefusesAnImpossibleDate()
        ' Esfand 1402 has 29 days and no year has a thirteenth month, so the constructor itself
        ' throws.
        Assert.ThrowsAny(Of ArgumentException)(Function() New PersianDate(1402, 12, 30))
        Assert.ThrowsAny(Of ArgumentException)(Function() New PersianDate(1403, 13, 1))
    End Sub

End Class
