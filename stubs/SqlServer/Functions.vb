' Stands in for SQL Server's built-in functions, data type conversions and default collation
' (case-insensitive, trailing spaces ignored): registered on every SQLite connection of the server.
Imports System.Collections.Concurrent
Imports System.Text.RegularExpressions

Public Module Conv
    Public ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Public ReadOnly BaseDate As New DateTime(1900, 1, 1)

    Public Function IsNull(v As Object) As Boolean
        Return v Is Nothing OrElse v Is DBNull.Value
    End Function

    Public Function Canon(d As DateTime) As String
        ' Milliseconds are written exactly as they are. SQL Server's datetime rounds them to .000,
        ' .003 or .007 steps, so .005 stays .005 here but becomes .007 there.
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
    End Function

    Private ReadOnly DateRx As New Regex("^\s*(\d{4})[-/.](\d{1,2})[-/.](\d{1,2})(?:[ T]+(\d{1,2}):(\d{1,2})(?::(\d{1,2})(?:[.:](\d{1,7}))?)?\s*([AaPp][Mm])?)?\s*$", RegexOptions.Compiled)
    Private ReadOnly CompactRx As New Regex("^\s*(\d{4})(\d{2})(\d{2})(?:[ T]+(\d{1,2}):(\d{1,2})(?::(\d{1,2})(?:[.:](\d{1,7}))?)?)?\s*$", RegexOptions.Compiled)
    Private ReadOnly UsRx As New Regex("^\s*(\d{1,2})[-/.](\d{1,2})[-/.](\d{4})(?:[ T]+(\d{1,2}):(\d{1,2})(?::(\d{1,2})(?:[.:](\d{1,7}))?)?\s*([AaPp][Mm])?)?\s*$", RegexOptions.Compiled)
    Private ReadOnly TimeRx As New Regex("^\s*(\d{1,2}):(\d{1,2})(?::(\d{1,2})(?:[.:](\d{1,7}))?)?\s*([AaPp][Mm])?\s*$", RegexOptions.Compiled)

    Private Function Build(y As Integer, mo As Integer, d As Integer, m As Match, hIdx As Integer, ByRef dt As DateTime) As Boolean
        Try
            Dim h = 0, mi = 0, s = 0, ms = 0
            If m.Groups(hIdx).Success Then
                h = CInt(m.Groups(hIdx).Value) : mi = CInt(m.Groups(hIdx + 1).Value)
                If m.Groups(hIdx + 2).Success Then s = CInt(m.Groups(hIdx + 2).Value)
                If m.Groups(hIdx + 3).Success Then ms = CInt(m.Groups(hIdx + 3).Value.PadRight(3, "0"c).Substring(0, 3))
                If m.Groups.Count > hIdx + 4 AndAlso m.Groups(hIdx + 4).Success Then
                    Dim pm = m.Groups(hIdx + 4).Value.ToUpperInvariant() = "PM"
                    If pm AndAlso h < 12 Then h += 12
                    If Not pm AndAlso h = 12 Then h = 0
                End If
            End If
            dt = New DateTime(y, mo, d, h, mi, s, ms)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>Reads the date texts the program writes: yyyy-MM-dd, yyyy/M/d, yyyyMMdd, M/d/yyyy,
    ''' optionally with a time, and 'Mon dd yyyy hh:mmAM'.</summary>
    Public Function TryParseDate(s As String, ByRef dt As DateTime) As Boolean
        If s Is Nothing Then Return False
        Dim m = DateRx.Match(s)
        If m.Success Then Return Build(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value), m, 4, dt)
        m = CompactRx.Match(s)
        If m.Success Then Return Build(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value), m, 4, dt)
        m = UsRx.Match(s)
        If m.Success Then Return Build(CInt(m.Groups(3).Value), CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), m, 4, dt)
        m = TimeRx.Match(s)
        If m.Success Then
            Dim t As DateTime
            Dim h = CInt(m.Groups(1).Value)
            If m.Groups(5).Success Then
                Dim pm = m.Groups(5).Value.ToUpperInvariant() = "PM"
                If pm AndAlso h < 12 Then h += 12
                If Not pm AndAlso h = 12 Then h = 0
            End If
            Try
                t = BaseDate.AddHours(h).AddMinutes(CInt(m.Groups(2).Value))
                If m.Groups(3).Success Then t = t.AddSeconds(CInt(m.Groups(3).Value))
            Catch
                Return False
            End Try
            dt = t
            Return True
        End If
        If s.Length >= 8 AndAlso Char.IsLetter(s.TrimStart()(0)) Then
            Return DateTime.TryParse(s, Inv, DateTimeStyles.AllowWhiteSpaces, dt)
        End If
        Return False
    End Function

    ''' <summary>Quick test whether a text is in the canonical stored form 'yyyy-MM-dd HH:mm:ss.fff'.</summary>
    Public Function IsCanonDate(s As String) As Boolean
        Return s.Length = 23 AndAlso s(4) = "-"c AndAlso s(7) = "-"c AndAlso s(10) = " "c AndAlso s(13) = ":"c AndAlso s(19) = "."c AndAlso Char.IsDigit(s(0))
    End Function

    Public Function ToDateTime(v As Object) As DateTime
        If TypeOf v Is DateTime Then Return CDate(v)
        If TypeOf v Is String Then
            Dim s = CStr(v)
            If s.Trim() = "" Then Return BaseDate
            Dim dt As DateTime
            If TryParseDate(s, dt) Then Return dt
            Throw New SqlError(241, "Conversion failed when converting date and/or time from character string.")
        End If
        If TypeOf v Is Long OrElse TypeOf v Is Integer Then Return BaseDate.AddDays(CLng(v))
        If TypeOf v Is Double OrElse TypeOf v Is Decimal Then Return BaseDate.AddDays(CDbl(v))
        Throw New SqlError(241, "Conversion failed when converting date and/or time.")
    End Function

    Public Function ToDate(v As Object) As Object
        If IsNull(v) Then Return Nothing
        If TypeOf v Is String AndAlso IsCanonDate(CStr(v)) Then Return v
        Return Canon(ToDateTime(v))
    End Function

    Public Function FloatText(d As Double) As String
        If d = Math.Floor(d) AndAlso Math.Abs(d) < 1.0E+15 Then Return d.ToString("0", Inv)
        Dim a = Math.Abs(d)
        If a >= 0.0001 AndAlso a < 1000000.0 Then
            Dim digits = Math.Max(0, 5 - CInt(Math.Floor(Math.Log10(a))))
            Return Math.Round(d, Math.Min(15, digits)).ToString("0.###############", Inv)
        End If
        Return d.ToString("0.#####e+000", Inv)
    End Function

    ''' <summary>A value as text, the way SQL Server converts numbers to varchar.</summary>
    Public Function ToText(v As Object) As String
        If IsNull(v) Then Return Nothing
        If TypeOf v Is String Then Return CStr(v)
        If TypeOf v Is Double Then Return FloatText(CDbl(v))
        If TypeOf v Is Single Then Return FloatText(CDbl(v))
        If TypeOf v Is DateTime Then Return Canon(CDate(v))
        If TypeOf v Is Boolean Then Return If(CBool(v), "1", "0")
        If TypeOf v Is Byte() Then Return Encoding.UTF8.GetString(CType(v, Byte()))
        Return Convert.ToString(v, Inv)
    End Function

    Private Function TypeWord(code As String) As String
        Select Case code(0)
            Case "I"c : Return "int"
            Case "L"c : Return "bigint"
            Case "F"c : Return "float"
            Case "D"c : Return "numeric"
            Case "B"c : Return "bit"
        End Select
        Return "varchar"
    End Function

    Public Function TryNumber(s As String, ByRef d As Double) As Boolean
        Dim t = s.Trim()
        If t = "" Then d = 0 : Return True
        Return Double.TryParse(t, NumberStyles.Float, Inv, d)
    End Function

    Public Function ToLong(v As Object, Optional code As String = "I") As Object
        If IsNull(v) Then Return Nothing
        If TypeOf v Is Long Then Return v
        If TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte Then Return CLng(v)
        If TypeOf v Is Double OrElse TypeOf v Is Single Then Return CLng(Math.Truncate(CDbl(v)))
        If TypeOf v Is Decimal Then Return CLng(Math.Truncate(CDec(v)))
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is DateTime Then Return CLng(Math.Floor((CDate(v) - BaseDate).TotalDays))
        Dim s = CStr(v).Trim()
        If s = "" Then Return 0L
        Dim l As Long
        If Long.TryParse(s, NumberStyles.AllowLeadingSign, Inv, l) Then Return l
        Throw New SqlError(245, "Conversion failed when converting the varchar value '" & CStr(v) & "' to data type " & TypeWord(code) & ".")
    End Function

    Public Function ToDouble(v As Object) As Object
        If IsNull(v) Then Return Nothing
        If TypeOf v Is Double Then Return v
        If TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Decimal OrElse TypeOf v Is Single OrElse TypeOf v Is Short Then Return CDbl(v)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1.0, 0.0)
        If TypeOf v Is DateTime Then Return (CDate(v) - BaseDate).TotalDays
        Dim d As Double
        If TryNumber(CStr(v), d) Then Return d
        Throw New SqlError(8114, "Error converting data type varchar to float.")
    End Function

    Public Function ToDec(v As Object, scale As Integer) As Object
        If IsNull(v) Then Return Nothing
        If TypeOf v Is Long OrElse TypeOf v Is Integer Then Return CLng(v)
        Dim d As Double
        If TypeOf v Is String Then
            ' TryNumber takes an empty or blank text as 0, so '' converts to numeric 0 here. SQL
            ' Server raises error 8114 for it.
            If Not TryNumber(CStr(v), d) Then Throw New SqlError(8114, "Error converting data type varchar to numeric.")
        Else
            d = CDbl(ToDouble(v))
        End If
        ' Only the scale is applied and there is no precision check, so a value too large for
        ' numeric(p,s) passes here, where SQL Server raises an arithmetic overflow. The arithmetic
        ' is in Double rather than exact decimal, and whole-number input comes back as a Long with
        ' no scale.
        Return Math.Round(d, Math.Min(15, scale), MidpointRounding.AwayFromZero)
    End Function

    Public Function ToBit(v As Object) As Object
        If IsNull(v) Then Return Nothing
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim().ToUpperInvariant()
            If s = "TRUE" Then Return 1L
            If s = "FALSE" Then Return 0L
        End If
        Return If(CLng(ToLong(v, "B")) <> 0, 1L, 0L)
    End Function

    ''' <summary>Converts a value to the type of a short code (TType.Code): S&lt;len&gt;, I, L, F, D&lt;scale&gt;, T, B.</summary>
    Public Function CastTo(v As Object, code As String) As Object
        If IsNull(v) Then Return Nothing
        Select Case code(0)
            Case "S"c
                Dim s = ToText(v)
                Dim n = CInt(code.Substring(1))
                ' Text that is too long is cut to n characters. SQL Server does the same for text,
                ' but an int too long for the target, such as 12345 to varchar(2), gives '*' there
                ' instead of '12'.
                If n > 0 AndAlso s.Length > n Then s = s.Substring(0, n)
                Return s
            Case "I"c, "L"c : Return ToLong(v, code)
            Case "F"c : Return ToDouble(v)
            Case "D"c : Return ToDec(v, CInt(code.Substring(1)))
            Case "T"c : Return ToDate(v)
            Case "B"c : Return ToBit(v)
        End Select
        Return v
    End Function

    Private ReadOnly Months As String() = {"Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}

    ''' <summary>CONVERT(type, value, style): the date styles the program and scripts use.</summary>
    Public Function ConvertStyle(v As Object, code As String, style As Integer, fromDate As Boolean) As Object
        If IsNull(v) Then Return Nothing
        If code(0) = "S"c AndAlso (fromDate OrElse TypeOf v Is DateTime OrElse (TypeOf v Is String AndAlso IsCanonDate(CStr(v)) AndAlso style <> 0)) Then
            Dim d = ToDateTime(v)
            Dim s As String
            Select Case style
                Case 112 : s = d.ToString("yyyyMMdd", Inv)
                Case 108, 8 : s = d.ToString("HH:mm:ss", Inv)
                Case 101 : s = d.ToString("MM/dd/yyyy", Inv)
                Case 103 : s = d.ToString("dd/MM/yyyy", Inv)
                Case 104 : s = d.ToString("dd.MM.yyyy", Inv)
                Case 105 : s = d.ToString("dd-MM-yyyy", Inv)
                Case 111 : s = d.ToString("yyyy/MM/dd", Inv)
                Case 23 : s = d.ToString("yyyy-MM-dd", Inv)
                Case 120, 20 : s = d.ToString("yyyy-MM-dd HH:mm:ss", Inv)
                ' Style 126 gives the canonical form, with a space between date and time. SQL
                ' Server's style 126 puts a T there.
                Case 121, 21, 126 : s = Canon(d)
                Case 114 : s = d.ToString("HH:mm:ss:fff", Inv)
                Case Else
                    Dim h = d.Hour Mod 12
                    If h = 0 Then h = 12
                    s = Months(d.Month - 1) & " " & d.Day.ToString().PadLeft(2) & " " & d.Year & " " & h.ToString().PadLeft(2) & ":" & d.ToString("mm", Inv) & If(d.Hour < 12, "AM", "PM")
            End Select
            Dim n = CInt(code.Substring(1))
            If n > 0 AndAlso s.Length > n Then s = s.Substring(0, n)
            Return s
        End If
        If code(0) = "T"c AndAlso TypeOf v Is String AndAlso (style = 103 OrElse style = 104 OrElse style = 105) Then
            Dim parts = CStr(v).Trim().Split("/"c, "-"c, "."c, " "c)
            Return Canon(New DateTime(CInt(parts(2)), CInt(parts(1)), CInt(parts(0))))
        End If
        Return CastTo(v, code)
    End Function

    ''' <summary>The sort key of the TSQL collation: dates in any accepted form compare as dates, other
    ''' text without case and trailing spaces.</summary>
    Public Function CollKey(s As String) As String
        If s.Length >= 8 AndAlso Char.IsDigit(s(0)) AndAlso Char.IsDigit(s(3)) AndAlso (s(4) = "-"c OrElse s(4) = "/"c OrElse (s.Length = 8 AndAlso Char.IsDigit(s(7)))) Then
            If IsCanonDate(s) Then Return s
            Dim dt As DateTime
            If TryParseDate(s, dt) Then Return Canon(dt)
        End If
        Return s.TrimEnd(" "c).ToUpperInvariant()
    End Function

    Public Function CompareText(a As String, b As String) As Integer
        Return Math.Sign(String.CompareOrdinal(CollKey(a), CollKey(b)))
    End Function

    Private Function IsNumber(v As Object) As Boolean
        Return TypeOf v Is Long OrElse TypeOf v Is Double OrElse TypeOf v Is Integer OrElse TypeOf v Is Decimal
    End Function

    ''' <summary>Compares as SQL Server does: text with a number as numbers, text with text by the collation.</summary>
    Public Function Compare(a As Object, b As Object) As Object
        If IsNull(a) OrElse IsNull(b) Then Return Nothing
        If IsNumber(a) AndAlso IsNumber(b) Then
            If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(CLng(a).CompareTo(CLng(b)))
            Return CLng(Math.Sign(CDbl(a).CompareTo(CDbl(b))))
        End If
        If IsNumber(a) OrElse IsNumber(b) Then
            Dim s = If(IsNumber(a), CStr(ToText(b)), CStr(ToText(a)))
            Dim d As Double
            If TryNumber(s, d) Then
                Dim x = If(IsNumber(a), CDbl(a), d)
                Dim y = If(IsNumber(a), d, CDbl(b))
                Return CLng(Math.Sign(x.CompareTo(y)))
            End If
        End If
        ' When the text side is not a number, the two values are compared as text. SQL Server
        ' instead fails with a conversion error, as when comparing an int with 'abc'.
        Return CLng(CompareText(ToText(a), ToText(b)))
    End Function

    ''' <summary>The + operator: joins two texts, adds days to a date, adds numbers otherwise.</summary>
    Public Function Add(a As Object, b As Object) As Object
        If IsNull(a) OrElse IsNull(b) Then Return Nothing
        Dim sa = TryCast(a, String), sb = TryCast(b, String)
        If sa IsNot Nothing AndAlso sb IsNot Nothing Then Return sa & sb
        If sa IsNot Nothing AndAlso IsCanonDate(sa) AndAlso IsNumber(b) Then Return Canon(ToDateTime(sa).AddDays(CDbl(b)))
        If sb IsNot Nothing AndAlso IsCanonDate(sb) AndAlso IsNumber(a) Then Return Canon(ToDateTime(sb).AddDays(CDbl(a)))
        If sa IsNot Nothing OrElse sb IsNot Nothing Then
            Dim d As Double
            Dim s = If(sa, sb)
            ' Text that is not a number is joined to the number, so 'a' + 1 gives 'a1'. SQL Server
            ' converts the text to the number's type and fails.
            If Not TryNumber(s, d) Then Return ToText(a) & ToText(b)
            Dim l As Long
            Dim other = If(sa Is Nothing, a, b)
            If TypeOf other Is Long AndAlso Long.TryParse(s.Trim(), NumberStyles.AllowLeadingSign, Inv, l) Then Return l + CLng(other)
            Return d + CDbl(other)
        End If
        If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) + CLng(b)
        Return CDbl(a) + CDbl(b)
    End Function

    Public Function Divide(a As Object, b As Object) As Object
        If IsNull(a) OrElse IsNull(b) Then Return Nothing
        If TypeOf a Is String Then a = If(CStr(a).Contains("."), ToDouble(a), ToLong(a))
        If TypeOf b Is String Then b = If(CStr(b).Contains("."), ToDouble(b), ToLong(b))
        If CDbl(b) = 0 Then Throw New SqlError(8134, "Divide by zero error encountered.")
        If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) \ CLng(b)
        Return CDbl(a) / CDbl(b)
    End Function

    Public Function DatePart(part As String, v As Object) As Object
        If IsNull(v) Then Return Nothing
        Dim d = ToDateTime(v)
        Select Case part
            Case "year" : Return CLng(d.Year)
            Case "quarter" : Return CLng((d.Month - 1) \ 3 + 1)
            Case "month" : Return CLng(d.Month)
            Case "dayofyear" : Return CLng(d.DayOfYear)
            Case "day" : Return CLng(d.Day)
            Case "week"
                Dim jan1 = New DateTime(d.Year, 1, 1)
                Return CLng((d.DayOfYear + CInt(jan1.DayOfWeek) - 1) \ 7 + 1)
            ' Sunday is always day 1 and Monday day 2. This matches SQL Server's us_english
            ' default but ignores SET DATEFIRST.
            Case "weekday" : Return CLng(CInt(d.DayOfWeek) + 1)
            Case "hour" : Return CLng(d.Hour)
            Case "minute" : Return CLng(d.Minute)
            Case "second" : Return CLng(d.Second)
            Case "millisecond" : Return CLng(d.Millisecond)
        End Select
        Return Nothing
    End Function

    Public Function DateAdd(part As String, n As Object, v As Object) As Object
        If IsNull(v) OrElse IsNull(n) Then Return Nothing
        Dim d = ToDateTime(v)
        Dim k = CDbl(ToDouble(n))
        Dim i = CInt(Math.Truncate(k))
        Select Case part
            Case "year" : d = d.AddYears(i)
            Case "quarter" : d = d.AddMonths(3 * i)
            Case "month" : d = d.AddMonths(i)
            Case "dayofyear", "day", "weekday" : d = d.AddDays(i)
            Case "week" : d = d.AddDays(7 * i)
            Case "hour" : d = d.AddHours(i)
            Case "minute" : d = d.AddMinutes(i)
            Case "second" : d = d.AddSeconds(i)
            Case "millisecond" : d = d.AddMilliseconds(i)
        End Select
        Return Canon(d)
    End Function

    Public Function DateDiff(part As String, a As Object, b As Object) As Object
        If IsNull(a) OrElse IsNull(b) Then Return Nothing
        Dim x = ToDateTime(a), y = ToDateTime(b)
        Select Case part
            Case "year" : Return CLng(y.Year - x.Year)
            Case "quarter" : Return CLng((y.Year - x.Year) * 4 + (y.Month - 1) \ 3 - (x.Month - 1) \ 3)
            Case "month" : Return CLng((y.Year - x.Year) * 12 + y.Month - x.Month)
            Case "week" : Return CLng(Math.Floor((y.Date.AddDays(-CInt(y.DayOfWeek)) - x.Date.AddDays(-CInt(x.DayOfWeek))).TotalDays / 7))
            Case "hour" : Return CLng(Math.Floor((y - x.Date.AddHours(x.Hour)).TotalHours - (y - y.Date.AddHours(y.Hour)).TotalHours))
            Case "minute" : Return CLng((New DateTime(y.Year, y.Month, y.Day, y.Hour, y.Minute, 0) - New DateTime(x.Year, x.Month, x.Day, x.Hour, x.Minute, 0)).TotalMinutes)
            Case "second" : Return CLng((New DateTime(y.Year, y.Month, y.Day, y.Hour, y.Minute, y.Second) - New DateTime(x.Year, x.Month, x.Day, x.Hour, x.Minute, x.Second)).TotalSeconds)
            Case "millisecond" : Return CLng((y - x).TotalMilliseconds)
        End Select
        Return CLng((y.Date - x.Date).TotalDays)
    End Function

    Private ReadOnly LikeCache As New ConcurrentDictionary(Of String, Regex)

    ''' <summary>T-SQL LIKE: %, _, [abc], [^abc], case ignored.</summary>
    Public Function LikeMatch(pattern As String, value As String, esc As String) As Boolean
        Dim key = If(esc, "") & ChrW(1) & pattern
        Dim rx As Regex = Nothing
        If Not LikeCache.TryGetValue(key, rx) Then
            Dim sb As New StringBuilder("^")
            Dim i = 0
            While i < pattern.Length
                Dim c = pattern(i)
                If esc IsNot Nothing AndAlso esc.Length > 0 AndAlso c = esc(0) AndAlso i + 1 < pattern.Length Then
                    sb.Append(Regex.Escape(pattern(i + 1).ToString())) : i += 2 : Continue While
                End If
                If c = "%"c Then
                    sb.Append(".*")
                ElseIf c = "_"c Then
                    sb.Append(".")
                ElseIf c = "["c AndAlso pattern.IndexOf("]"c, i + 1) > i Then
                    Dim j = pattern.IndexOf("]"c, i + 1)
                    Dim inner = pattern.Substring(i + 1, j - i - 1)
                    Dim neg = inner.StartsWith("^")
                    If neg Then inner = inner.Substring(1)
                    sb.Append("[").Append(If(neg, "^", "")).Append(inner.Replace("\", "\\").Replace("[", "\[")).Append("]")
                    i = j
                Else
                    sb.Append(Regex.Escape(c.ToString()))
                End If
                i += 1
            End While
            sb.Append("$")
            rx = New Regex(sb.ToString(), RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant Or RegexOptions.Singleline)
            LikeCache(key) = rx
        End If
        If Not pattern.EndsWith(" ") Then value = value.TrimEnd(" "c)
        Return rx.IsMatch(value)
    End Function

    Private Function N(v As Object) As Object
        Return If(v Is DBNull.Value, Nothing, v)
    End Function

    Private Function Str(v As Object) As String
        Return ToText(N(v))
    End Function

    ''' <summary>Registers the functions and the TSQL collation on a new SQLite connection.</summary>
    Public Sub Register(c As SqliteConnection)
        c.CreateCollation("TSQL", Function(a As String, b As String) CompareText(a, b))
        c.CreateFunction("like", Function(p As Object, v As Object) If(IsNull(p) OrElse IsNull(v), Nothing, CObj(If(LikeMatch(Str(p), Str(v), Nothing), 1L, 0L))), True)
        c.CreateFunction("like", Function(p As Object, v As Object, e As Object) If(IsNull(p) OrElse IsNull(v), Nothing, CObj(If(LikeMatch(Str(p), Str(v), Str(e)), 1L, 0L))), True)
        c.CreateFunction("tsql_cmp", Function(a As Object, b As Object) Compare(N(a), N(b)), True)
        c.CreateFunction("tsql_add", Function(a As Object, b As Object) Add(N(a), N(b)), True)
        c.CreateFunction("tsql_div", Function(a As Object, b As Object) Divide(N(a), N(b)), True)
        c.CreateFunction("tsql_text", Function(a As Object) CObj(Str(a)), True)
        c.CreateFunction("tsql_cast", Function(a As Object, code As String) CastTo(N(a), code), True)
        c.CreateFunction("tsql_convert", Function(a As Object, code As String, style As Long) ConvertStyle(N(a), code, CInt(style), False), True)
        c.CreateFunction("tsql_convert", Function(a As Object, code As String, style As Long, fromDate As Long) ConvertStyle(N(a), code, CInt(style), fromDate = 1), True)
        c.CreateFunction("tsql_getdate", Function() CObj(Canon(DateTime.Now)), False)
        c.CreateFunction("tsql_getdate", Function(u As Object) CObj(Canon(DateTime.UtcNow)), False)
        c.CreateFunction("tsql_datepart", Function(p As String, v As Object) DatePart(p, N(v)), True)
        c.CreateFunction("tsql_datename", Function(p As String, v As Object) If(IsNull(v), Nothing, If(p = "month", CObj(ToDateTime(N(v)).ToString("MMMM", Inv)), If(p = "weekday", CObj(ToDateTime(N(v)).DayOfWeek.ToString()), ToText(DatePart(p, N(v)))))), True)
        c.CreateFunction("tsql_dateadd", Function(p As String, k As Object, v As Object) DateAdd(p, N(k), N(v)), True)
        c.CreateFunction("tsql_datediff", Function(p As String, a As Object, b As Object) DateDiff(p, N(a), N(b)), True)
        c.CreateFunction("tsql_eomonth", Function(v As Object) If(IsNull(v), Nothing, CObj(Canon(New DateTime(ToDateTime(N(v)).Year, ToDateTime(N(v)).Month, 1).AddMonths(1).AddDays(-1)))), True)
        c.CreateFunction("tsql_right", Function(v As Object, k As Object) If(IsNull(v) OrElse IsNull(k), Nothing, CObj(Right(Str(v), CInt(ToLong(N(k)))))), True)
        c.CreateFunction("tsql_upper", Function(v As Object) If(IsNull(v), Nothing, CObj(Str(v).ToUpperInvariant())), True)
        c.CreateFunction("tsql_lower", Function(v As Object) If(IsNull(v), Nothing, CObj(Str(v).ToLowerInvariant())), True)
        c.CreateFunction("tsql_reverse", Function(v As Object) If(IsNull(v), Nothing, CObj(StrReverse(Str(v)))), True)
        c.CreateFunction("tsql_replace", Function(v As Object, a As Object, b As Object) If(IsNull(v) OrElse IsNull(a) OrElse IsNull(b), Nothing, CObj(If(Str(a) = "", Str(v), Str(v).Replace(Str(a), Str(b), StringComparison.OrdinalIgnoreCase)))), True)
        ' A negative count gives an empty text here. SQL Server's REPLICATE returns NULL for it.
        c.CreateFunction("tsql_replicate", Function(v As Object, k As Object) If(IsNull(v) OrElse IsNull(k), Nothing, CObj(String.Concat(Enumerable.Repeat(Str(v), Math.Max(0, CInt(ToLong(N(k)))))))), True)
        ' A negative count gives an empty text here. SQL Server's SPACE returns NULL for it.
        c.CreateFunction("tsql_space", Function(k As Object) If(IsNull(k), Nothing, CObj(New String(" "c, Math.Max(0, CInt(ToLong(N(k))))))), True)
        c.CreateFunction("tsql_str", Function(v As Object) If(IsNull(v), Nothing, CObj(Math.Round(CDbl(ToDouble(N(v))), MidpointRounding.AwayFromZero).ToString("0", Inv).PadLeft(10))), True)
        ' A number wider than the length is returned whole, longer than asked. SQL Server's STR
        ' fills the field with asterisks instead, so STR(123456, 3) gives '***' there.
        c.CreateFunction("tsql_str", Function(v As Object, l As Object) If(IsNull(v), Nothing, CObj(Math.Round(CDbl(ToDouble(N(v))), MidpointRounding.AwayFromZero).ToString("0", Inv).PadLeft(CInt(ToLong(N(l)))))), True)
        c.CreateFunction("tsql_str", Function(v As Object, l As Object, d As Object) If(IsNull(v), Nothing, CObj(CDbl(ToDouble(N(v))).ToString("F" & CInt(ToLong(N(d))), Inv).PadLeft(CInt(ToLong(N(l)))))), True)
        c.CreateFunction("tsql_concat", Function(args As Object()) CObj(String.Concat(args.Select(Function(x) If(Str(x), "")))), True)
        c.CreateFunction("tsql_in", Function(args As Object()) InList(args), True)
        c.CreateFunction("tsql_format", Function(v As Object, f As Object) FormatValue(N(v), Str(f)), True)
        ' Any code point is turned into a character. SQL Server's CHAR returns NULL for codes
        ' outside 0 to 255.
        c.CreateFunction("tsql_char", Function(v As Object) If(IsNull(v), Nothing, CObj(ChrW(CInt(ToLong(N(v)))).ToString())), True)
        c.CreateFunction("tsql_nchar", Function(v As Object) If(IsNull(v), Nothing, CObj(ChrW(CInt(ToLong(N(v)))).ToString())), True)
        c.CreateFunction("tsql_ascii", Function(v As Object) If(IsNull(v) OrElse Str(v) = "", Nothing, CObj(CLng(AscW(Str(v)(0))))), True)
        c.CreateFunction("tsql_unicode", Function(v As Object) If(IsNull(v) OrElse Str(v) = "", Nothing, CObj(CLng(AscW(Str(v)(0))))), True)
        c.CreateFunction("tsql_len", Function(v As Object) If(IsNull(v), Nothing, CObj(CLng(Str(v).TrimEnd(" "c).Length))), True)
        ' This counts the characters of the value's text, so an int 12345 gives 5. SQL Server's
        ' DATALENGTH counts bytes of storage, giving 4 for any int and twice the length for
        ' nvarchar.
        c.CreateFunction("tsql_datalength", Function(v As Object) If(IsNull(v), Nothing, CObj(CLng(Str(v).Length))), True)
        c.CreateFunction("tsql_charindex", Function(f As Object, v As Object) CharIndex(f, v, 1L), True)
        c.CreateFunction("tsql_charindex", Function(f As Object, v As Object, st As Object) CharIndex(f, v, st), True)
        c.CreateFunction("tsql_isnumeric", Function(v As Object) If(IsNull(v), 0L, CObj(If(IsNumber(N(v)) OrElse (Str(v).Trim() <> "" AndAlso Double.TryParse(Str(v).Trim(), NumberStyles.Any, Inv, Nothing)), 1L, 0L))), True)
        c.CreateFunction("tsql_round", Function(v As Object, d As Object) RoundValue(N(v), N(d), Nothing), True)
        c.CreateFunction("tsql_round", Function(v As Object, d As Object, f As Object) RoundValue(N(v), N(d), N(f)), True)
        c.CreateFunction("tsql_floor", Function(v As Object) If(IsNull(v), Nothing, If(TypeOf v Is Long, v, CObj(Math.Floor(CDbl(ToDouble(N(v))))))), True)
        c.CreateFunction("tsql_ceiling", Function(v As Object) If(IsNull(v), Nothing, If(TypeOf v Is Long, v, CObj(Math.Ceiling(CDbl(ToDouble(N(v))))))), True)
        c.CreateFunction("tsql_sign", Function(v As Object) If(IsNull(v), Nothing, CObj(CLng(Math.Sign(CDbl(ToDouble(N(v))))))), True)
        c.CreateFunction("tsql_power", Function(v As Object, e As Object) If(IsNull(v) OrElse IsNull(e), Nothing, CObj(Math.Pow(CDbl(ToDouble(N(v))), CDbl(ToDouble(N(e)))))), True)
        ' A negative argument gives NaN here. SQL Server raises an invalid floating point
        ' operation error.
        c.CreateFunction("tsql_sqrt", Function(v As Object) If(IsNull(v), Nothing, CObj(Math.Sqrt(CDbl(ToDouble(N(v)))))), True)
        c.CreateFunction("tsql_exp", Function(v As Object) If(IsNull(v), Nothing, CObj(Math.Exp(CDbl(ToDouble(N(v)))))), True)
        ' Zero gives negative infinity and a negative argument gives NaN here. SQL Server raises
        ' an invalid floating point operation error for both.
        c.CreateFunction("tsql_log", Function(v As Object) If(IsNull(v), Nothing, CObj(Math.Log(CDbl(ToDouble(N(v)))))), True)
        c.CreateFunction("tsql_newid", Function() CObj(Guid.NewGuid().ToString().ToUpperInvariant()), False)
    End Sub

    Private Function InList(args As Object()) As Object
        Dim a = N(args(0))
        If IsNull(a) Then Return Nothing
        Dim sawNull = False
        For i = 1 To args.Length - 1
            Dim r = Compare(a, N(args(i)))
            If r Is Nothing Then
                sawNull = True
            ElseIf CLng(r) = 0 Then
                Return 1L
            End If
        Next
        Return If(sawNull, Nothing, CObj(0L))
    End Function

    Private Function CharIndex(f As Object, v As Object, st As Object) As Object
        If IsNull(f) OrElse IsNull(v) Then Return Nothing
        Dim s = Math.Max(1, CInt(ToLong(N(st))))
        Dim text = Str(v)
        If s > text.Length Then Return 0L
        ' An empty search text is found at the start position, so start 1 gives 1. SQL Server's
        ' CHARINDEX returns 0 for it.
        Return CLng(text.IndexOf(Str(f), s - 1, StringComparison.OrdinalIgnoreCase) + 1)
    End Function

    Private Function RoundValue(v As Object, d As Object, f As Object) As Object
        If IsNull(v) OrElse IsNull(d) Then Return Nothing
        Dim digits = CInt(ToLong(d))
        Dim trunc = Not IsNull(f) AndAlso CLng(ToLong(f)) <> 0
        Dim x = CDbl(ToDouble(v))
        Dim scale = Math.Pow(10, digits)
        Dim r = If(trunc, Math.Truncate(x * scale) / scale, Math.Round(x * scale, MidpointRounding.AwayFromZero) / scale)
        If digits >= 0 Then r = Math.Round(r, Math.Min(15, digits))
        If TypeOf v Is Long Then Return CLng(r)
        Return r
    End Function

    Private Function FormatValue(v As Object, f As String) As Object
        If IsNull(v) OrElse f Is Nothing Then Return Nothing
        If TypeOf v Is String AndAlso IsCanonDate(CStr(v)) Then Return ToDateTime(v).ToString(f, Inv)
        If TypeOf v Is Long Then Return CLng(v).ToString(f, Inv)
        If TypeOf v Is Double Then Return CDbl(v).ToString(f, Inv)
        Return ToText(v)
    End Function
End Module
