' Prints the Persian and Islamic dates for a Gregorian date given as yyyy-MM-dd, or for today.
Module Program
    Sub Main(ByVal args() As String)
        Dim day As Date = Date.Today
        ' Without an argument the program uses today. Otherwise args(0) must match yyyy-MM-dd
        ' exactly under the invariant culture, or ParseExact throws a FormatException.
        If args.Length > 0 Then day = Date.ParseExact(args(0), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)

        ' Both calendar objects are built from the same Gregorian day, so each ConvertToGregorian
        ' printed below should show the input day again.
        Dim persian As New PersianTools.PersianDate(day)
        Console.WriteLine("Persian: " & CType(persian, String))
        Console.WriteLine("  " & persian.FormatedDate("yyyy/m/d"))
        Console.WriteLine("  " & persian.MonthArabicName & ", " & persian.YearName & ", leap year: " & persian.IsLeapYear)
        Console.WriteLine("  Gregorian: " & persian.ConvertToGregorian.ToString("yyyy-MM-dd") & ", Islamic: " & CType(persian.ConvertToIslamic, String))

        Dim islamic As New PersianTools.IslamicDate(day)
        Console.WriteLine("Islamic: " & CType(islamic, String))
        Console.WriteLine("  " & islamic.FormatedDate("yyyy/m/d"))
        Console.WriteLine("  " & islamic.MonthNameExtra)
        Console.WriteLine("  Gregorian: " & islamic.ConvertToGregorian.ToString("yyyy-MM-dd") & ", Persian: " & CType(islamic.ConvertToPersian, String))
    End Sub
End Module
