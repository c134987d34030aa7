' Wraps a Persian calendar date held as a Persia library SunDate and exposes its numeric parts,
' day names, two alternative month-name lists, a name chosen from a twelve-year cycle, the month
' length and the leap-year status. Every constructor and setter assigns the stored SunDate from
' Calendar.ConvertToPersian or GetPersianDate, so changes always go through the library's
' conversion. The operators compare Year, Month and Day field by field. Conversion to Islamic or
' Gregorian passes through a Gregorian Date.
Imports Persia

Public Class PersianDate

    ''' <summary>
    ''' Indexed directly by the SunDate's DayOfWeek, so the order must follow the library's weekday
    ''' numbering.
    ''' </summary>
    Private _DayNames() As String = New String() {"شنبه", "یک شنبه", "دو شنبه", "سه شنبه", "چهار شنبه", "پنج شنبه", "جمعه"}
    Private _MonthPersianNames() As String = New String() _
    {"فروردین", "اردیبهشت", "خرداد", "تیر", "مرداد", "شهریور", "مهر", "آبان", "آذر", "دی", "بهمن", "اسفند"}
    Private _MonthArabicNames() As String = New String() _
    {"حمل", "ثور", "جوزا", "سرطان", "اسد", "سنبله", "میران", "عقرب", "قوس", "جدی", "دلو", "حوت"}
    ''' <summary>
    ''' Indexed by Year Mod 12, so the position of each entry fixes which years map to it.
    ''' </summary>
    Private _YearNames() As String = New String() _
    {"مار", "اسب", "گوسفند", "میمون", "مرغ", "سگ", "خوک", "موش", "گاو", "پلنگ", "خرگوش", "نهنگ"}

    ''' <summary>
    ''' The only state; ArrayType(0), (1) and (2) are read as year, month and day throughout the
    ''' class.
    ''' </summary>
    Private _date As SunDate

    Public Sub New()
        _date = Calendar.ConvertToPersian(Date.Now)
    End Sub
    Public Sub New(ByVal PersianYear As Integer, ByVal PersianMonth As Integer, ByVal PersianDay As Integer)
        _date = GetPersianDate(PersianYear, PersianMonth, PersianDay)
    End Sub
    Public Sub New(ByVal GregorianDate As Date)
        _date = Calendar.ConvertToPersian(GregorianDate)
    End Sub


    Public Property Day() As Integer
        Get
            Return _date.ArrayType(2)
        End Get
        Set(ByVal value As Integer)
            ' Rebuilds the date from the other two stored components plus the new value, and the
            ' round trip recomputes DayOfWeek.
            _date = GetPersianDate(_date.ArrayType(0), _date.ArrayType(1), value)
        End Set
    End Property
    Public ReadOnly Property DayOfWeek() As Integer
        Get
            Return _date.DayOfWeek
        End Get
    End Property
    Public Property Month() As Integer
        Get
            Return _date.ArrayType(1)
        End Get
        Set(ByVal value As Integer)
            _date = GetPersianDate(_date.ArrayType(0), value, _date.ArrayType(2))
        End Set
    End Property
    ''' <summary>
    ''' Months 1 to 6 give 31, months 7 to 11 give 30, and month 12 gives 30 in a leap year and 29
    ''' otherwise, as reported by the SunDate. A month of 0 or less falls into the first branch, and
    ''' a month above 12 matches no branch and returns the Integer default 0.
    ''' </summary>
    Public ReadOnly Property MonthLenght() As Integer
        Get
            Dim monthNumber As Integer = _date.ArrayType(1)
            Dim result As Integer
            If monthNumber <= 6 Then
                result = 31
            ElseIf monthNumber > 6 And monthNumber < 12 Then
                result = 30
            ElseIf monthNumber = 12 Then
                If _date.IsLeapYear() Then
                    result = 30
                Else
                    result = 29
                End If
            End If
            Return result
        End Get
    End Property
    Public Property Year() As Integer
        Get
            Return _date.ArrayType(0)
        End Get
        Set(ByVal value As Integer)
            _date = GetPersianDate(value, _date.ArrayType(1), _date.ArrayType(2))
        End Set
    End Property
    Public ReadOnly Property TwoDigitYear() As Integer
        Get
            ' The leading zero is dropped here, e.g. 1403 gives "03" and so 3, whereas the "yy"
            ' token in FormatedDate keeps the text "03".
            Return CInt(_date.ArrayType(0).ToString().Substring(2, 2))
        End Get
    End Property
    Public ReadOnly Property DayName() As String
        Get
            Return _DayNames(_date.DayOfWeek)
        End Get
    End Property
    Public ReadOnly Property MonthPersianName() As String
        Get
            Return _MonthPersianNames(_date.ArrayType(1) - 1)
        End Get
    End Property
    Public ReadOnly Property MonthArabicName() As String
        Get
            Return _MonthArabicNames(_date.ArrayType(1) - 1)
        End Get
    End Property
    Public ReadOnly Property YearName() As String
        Get
            ' For example, 1403 Mod 12 = 11 selects the last entry, and 1404 wraps to entry 0. The
            ' year must be non-negative, because Mod keeps the sign of the dividend and would give
            ' a negative index.
            Return _YearNames(_date.ArrayType(0) Mod 12)
        End Get
    End Property
    Public ReadOnly Property IsLeapYear() As Boolean
        Get
            Return _date.IsLeapYear()
        End Get
    End Property
    Public ReadOnly Property ConvertToIslamic() As IslamicDate
        Get
            ' Goes through a Gregorian Date because IslamicDate is built from a Gregorian value,
            ' not from a SunDate.
            Return New IslamicDate(Calendar.ConvertToGregorian(_date))
        End Get
    End Property
    Public ReadOnly Property ConvertToGregorian() As Date
        Get
            Return Calendar.ConvertToGregorian(_date)
        End Get
    End Property

    ''' <summary>
    ''' Orders lexicographically, e.g. 1402/12/29 &gt; 1403/1/1 is False because the years differ
    ''' and month and day are never reached. Both operands must be non-Nothing.
    ''' </summary>
    Public Overloads Shared Operator >(ByVal fDate As PersianDate, ByVal sDate As PersianDate) As Boolean
        If fDate.Year <> sDate.Year Then
            Return fDate.Year > sDate.Year
        End If
        If fDate.Month <> sDate.Month Then
            Return fDate.Month > sDate.Month
        End If
        Return fDate.Day > sDate.Day
    End Operator
    Public Overloads Shared Operator <(ByVal fDate As PersianDate, ByVal sDate As PersianDate) As Boolean
        If fDate.Year <> sDate.Year Then
            Return fDate.Year < sDate.Year
        End If
        If fDate.Month <> sDate.Month Then
            Return fDate.Month < sDate.Month
        End If
        Return fDate.Day < sDate.Day
    End Operator
    ''' <summary>
    ''' True only when all three components match; DayOfWeek is not compared.
    ''' </summary>
    Public Overloads Shared Operator =(ByVal fdate As PersianDate, ByVal sdate As PersianDate) As Boolean
        If fdate.Day = sdate.Day And fdate.Month = sdate.Month And fdate.Year = sdate.Year Then
            Return True
        Else
            Return False
        End If
    End Operator
    Public Overloads Shared Operator <>(ByVal fdate As PersianDate, ByVal sdate As PersianDate) As Boolean
        If fdate.Day <> sdate.Day Or fdate.Month <> sdate.Month Or fdate.Year <> sdate.Year Then
            Return True
        Else
            Return False
        End If
    End Operator
    ''' <summary>
    ''' Uses the pattern "dd d mm yyyy": day name, day number, month name from the first month list,
    ''' and four-digit year.
    ''' </summary>
    Public Overloads Shared Narrowing Operator CType(ByVal fdate As PersianDate) As String
        Return fdate.FormatedDate("dd d mm yyyy")
    End Operator

    ''' <summary>
    ''' Long tokens are replaced before their short prefixes so "yyyy", "mm" and "dd" are not broken
    ''' into "yy", "m" and "d". Any other m or d in the format is substituted too. Example: "yy/m/d"
    ''' on 1403/1/5 gives "03/1/5".
    ''' </summary>
    Public Function FormatedDate(ByVal format As String) As String
        Dim result As String

        Dim year As String = _date.ArrayType(0).ToString().Substring(2, 2)
        result = format.Replace("yyyy", _date.ArrayType(0)).Replace("yy", year)
        result = result.Replace("mm", _MonthPersianNames(_date.ArrayType(1) - 1)).Replace("m", _date.ArrayType(1))
        result = result.Replace("dd", _DayNames(_date.DayOfWeek)).Replace("d", _date.ArrayType(2).ToString)
        Return result
    End Function

    ''' <summary>
    ''' Converts the Persian components to a Gregorian Date and back, so the result is the library's
    ''' resolution of the request, with its own DayOfWeek.
    ''' </summary>
    Protected Function GetPersianDate(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer) As SunDate
        Return Calendar.ConvertToPersian(Calendar.ConvertToGregorian(year, month, day, DateType.Persian))
    End Function

End Class
