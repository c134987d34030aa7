' Wraps a Hijri (Islamic) date held as a Persia library MoonDate and exposes its year, month and
' day as integers along with localized day and month names. Every constructor and setter assigns
' the stored MoonDate from Calendar.ConvertToIslamic or GetIslamicDate, so the value always comes
' from the library's conversion and never from raw assignment. The comparison operators work field
' by field on Year, Month and Day. Conversion to Persian or Gregorian always passes through a
' Gregorian Date.
Imports Persia

Public Class IslamicDate
    ''' <summary>
    ''' Indexed directly by the MoonDate's DayOfWeek, so entry 0 matches DayOfWeek value 0 and the
    ''' order must follow the library's weekday numbering.
    ''' </summary>
    Private _DayNames() As String = New String() {"اِسَّبِت", "اِلأَحَّد", "اِلأِثنين", "اِثَّلاثا", "اِلأَربِعا", "اِلخَميس", "اِجُّمعَة"}
    ''' <summary>
    ''' Indexed by month number minus one, so month 1 reads entry 0 and month 12 reads entry 11;
    ''' this array and the one below need exactly twelve entries in matching order.
    ''' </summary>
    Private _MonthNames() As String = New String() {"محرم", "صفر", "ربيع الاول", "ربيع الثاني", "جمادي الاول", "جمادي الثاني", "رجب", "شعبان", "رمضان", "شوال", "ذي القعدة", "ذي الحجة"}
    Private _MonthNamesExtra() As String = New String() {"محرم الحرام", "صفر المظفر", "ربيع الاول", "ربيع الثاني", "جمادي الاول", "جمادي الثاني", "رجب المرجب", "شعبان المعظم", "رمضان المبارک", "شوال المکرم", "ذي قعدة الحرام", "ذي حجة الحرام"}

    ''' <summary>
    ''' The only state; ArrayType(0), (1) and (2) are read as year, month and day throughout the
    ''' class.
    ''' </summary>
    Private _date As MoonDate

    Public Sub New()
        _date = Calendar.ConvertToIslamic(Date.Now)
    End Sub
    Public Sub New(ByVal IslamicYear As Integer, ByVal IslamicMonth As Integer, ByVal IslamicDay As Integer)
        _date = GetIslamicDate(IslamicYear, IslamicMonth, IslamicDay)
    End Sub
    Public Sub New(ByVal GregorianDate As Date)
        _date = Calendar.ConvertToIslamic(GregorianDate)
    End Sub

    Public Property Day() As Integer
        Get
            Return _date.ArrayType(2)
        End Get
        Set(ByVal value As Integer)
            ' Rebuilds the whole date from the two untouched components plus the new value, e.g.
            ' setting Day to 10 on 1445/9/1 requests 1445/9/10, and the library round trip
            ' recomputes DayOfWeek.
            _date = GetIslamicDate(_date.ArrayType(0), _date.ArrayType(1), value)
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
            _date = GetIslamicDate(_date.ArrayType(0), value, _date.ArrayType(2))
        End Set
    End Property
    Public Property Year() As Integer
        Get
            Return _date.ArrayType(0)
        End Get
        Set(ByVal value As Integer)
            _date = GetIslamicDate(value, _date.ArrayType(1), _date.ArrayType(2))
        End Set
    End Property
    Public ReadOnly Property TwoDigitYear() As Integer
        Get
            ' Takes the third and fourth characters of the year text, e.g. 1445 gives "45" and so
            ' 45; the year needs at least four digits for Substring to succeed.
            Return CInt(_date.ArrayType(0).ToString().Substring(2, 2))
        End Get
    End Property
    Public ReadOnly Property DayName() As String
        Get
            Return _DayNames(_date.DayOfWeek)
        End Get
    End Property
    Public ReadOnly Property MonthName() As String
        Get
            Return _MonthNames(_date.ArrayType(1) - 1)
        End Get
    End Property
    Public ReadOnly Property MonthNameExtra() As String
        Get
            Return _MonthNamesExtra(_date.ArrayType(1) - 1)
        End Get
    End Property
    Public ReadOnly Property ConvertToPersian() As PersianDate
        Get
            ' Goes through a Gregorian Date because PersianDate is built from a Gregorian value,
            ' not from a MoonDate.
            Return New PersianDate(Calendar.ConvertToGregorian(_date))
        End Get
    End Property
    Public ReadOnly Property ConvertToGregorian() As Date
        Get
            Return Calendar.ConvertToGregorian(_date)
        End Get
    End Property

    ''' <summary>
    ''' Orders lexicographically by year, then month, then day, e.g. 1445/2/30 &gt; 1445/3/1 is
    ''' False because the months differ before days are looked at. Both operands must be
    ''' non-Nothing, since their properties are read directly.
    ''' </summary>
    Public Overloads Shared Operator >(ByVal fDate As IslamicDate, ByVal sDate As IslamicDate) As Boolean
        If fDate.Year <> sDate.Year Then
            Return fDate.Year > sDate.Year
        End If
        If fDate.Month <> sDate.Month Then
            Return fDate.Month > sDate.Month
        End If
        Return fDate.Day > sDate.Day
    End Operator
    Public Overloads Shared Operator <(ByVal fDate As IslamicDate, ByVal sDate As IslamicDate) As Boolean
        If fDate.Year <> sDate.Year Then
            Return fDate.Year < sDate.Year
        End If
        If fDate.Month <> sDate.Month Then
            Return fDate.Month < sDate.Month
        End If
        Return fDate.Day < sDate.Day
    End Operator
    ''' <summary>
    ''' And evaluates all three tests; the result is True only when year, month and day all match,
    ''' and DayOfWeek is not compared.
    ''' </summary>
    Public Overloads Shared Operator =(ByVal fdate As IslamicDate, ByVal sdate As IslamicDate) As Boolean
        If fdate.Day = sdate.Day And fdate.Month = sdate.Month And fdate.Year = sdate.Year Then
            Return True
        Else
            Return False
        End If
    End Operator
    Public Overloads Shared Operator <>(ByVal fdate As IslamicDate, ByVal sdate As IslamicDate) As Boolean
        If fdate.Day <> sdate.Day Or fdate.Month <> sdate.Month Or fdate.Year <> sdate.Year Then
            Return True
        Else
            Return False
        End If
    End Operator
    ''' <summary>
    ''' Uses the pattern "dd d mm yyyy", which yields day name, day number, month name and
    ''' four-digit year separated by spaces.
    ''' </summary>
    Public Overloads Shared Narrowing Operator CType(ByVal fdate As IslamicDate) As String
        Return fdate.FormatedDate("dd d mm yyyy")
    End Operator

    ''' <summary>
    ''' Tokens are replaced longest first, so "yyyy" is consumed before "yy", "mm" before "m" and
    ''' "dd" before "d"; reversing any pair would split a long token into short ones. Any leftover
    ''' lone m or d, including literal text, is also substituted. Example: "d/m/yyyy" on 1445/9/1
    ''' gives "1/9/1445".
    ''' </summary>
    Public Function FormatedDate(ByVal format As String) As String
        Dim result As String

        Dim year As String = _date.ArrayType(0).ToString().Substring(2, 2)
        result = format.Replace("yyyy", _date.ArrayType(0)).Replace("yy", year)
        result = result.Replace("mm", _MonthNames(_date.ArrayType(1) - 1)).Replace("m", _date.ArrayType(1))
        ' The inserted day names are in Arabic script, so the following "d" pass cannot alter
        ' them.
        result = result.Replace("dd", _DayNames(_date.DayOfWeek)).Replace("d", _date.ArrayType(2).ToString)
        Return result
    End Function

    ''' <summary>
    ''' Converts the Hijri components to a Gregorian Date and back, so the result is whatever the
    ''' library resolves the request to, with DayOfWeek computed for that actual day.
    ''' </summary>
    Protected Function GetIslamicDate(ByVal year As Integer, ByVal month As Integer, ByVal day As Integer) As MoonDate
        Return Calendar.ConvertToIslamic(Calendar.ConvertToGregorian(year, month, day, DateType.Islamic))
    End Function
End Class
