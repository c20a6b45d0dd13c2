' Stand-in for the Microsoft Access database engine (ACE/Jet SQL), which can't be had here:
' it opens the SQLite file that a connection string's Data Source names, translates the Access
' SQL that this library writes into SQLite SQL, and gives SQLite the Access functions that SQL
' calls. The System.Data.OleDb and ADODB stand-ins both run their SQL through it.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace AccessStandIn

    Public Module AccessSql

        Private registered As Boolean

        ''' <summary>The file that a connection string's Data Source names, with / as separator.</summary>
        Public Function DataSourcePath(ByVal connectionString As String) As String
            Dim m As Match = Regex.Match(connectionString & "", "(?:^|;)\s*Data Source\s*=\s*([^;]+)", RegexOptions.IgnoreCase)
            If Not m.Success Then Return ""
            Return m.Groups(1).Value.Trim().Trim(""""c).Replace("\"c, "/"c)
        End Function

        ''' <summary>Opens the SQLite file of an Access connection string; a missing file fails as Access does.</summary>
        Public Function OpenDatabase(ByVal connectionString As String) As SqliteConnection
            Dim path As String = DataSourcePath(connectionString)
            If path = "" OrElse Not IO.File.Exists(path) Then
                Throw New IO.FileNotFoundException("Could not find file '" & path & "'.", path)
            End If
            If Not registered Then
                For Each t As Type In GetType(AccessSql).Assembly.GetTypes()
                    If t.IsSubclassOf(GetType(SqliteFunction)) AndAlso t.Namespace = "AccessStandIn" Then SqliteFunction.RegisterFunction(t)
                Next
                registered = True
            End If
            Dim con As New SqliteConnection("Data Source=" & path & ";Version=3;DateTimeFormat=ISO8601;Default Timeout=30")
            con.Open()
            Return con
        End Function

        ''' <summary>The value as SQLite stores it: dates as ISO text, Yes/No as -1/0.</summary>
        Public Function ToDb(ByVal value As Object) As Object
            If value Is Nothing Then Return DBNull.Value
            If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            If TypeOf value Is Boolean Then Return If(CBool(value), -1, 0)
            Return value
        End Function

        ''' <summary>
        ''' Access SQL to SQLite SQL. Parameter markers (?, @name, [@name]) become @p1, @p2 ... in
        ''' order, as OLE DB binds them by position; their count is returned in markers.
        ''' </summary>
        Public Function Translate(ByVal sql As String, Optional ByRef markers As Integer = 0) As String
            markers = 0
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            Dim n As Integer = sql.Length
            While i < n
                Dim c As Char = sql(i)
                If c = "'"c OrElse c = """"c Then
                    Dim j As Integer = i + 1
                    Dim lit As New StringBuilder()
                    While j < n
                        If sql(j) = c Then
                            If j + 1 < n AndAlso sql(j + 1) = c Then
                                lit.Append(c) : j += 2 : Continue While
                            End If
                            Exit While
                        End If
                        lit.Append(sql(j)) : j += 1
                    End While
                    ' Jet compares a number with a numeric text as numbers, as in "Val(x) = '12'".
                    If Regex.IsMatch(lit.ToString(), "^-?\d+(\.\d+)?$") AndAlso Regex.IsMatch(sb.ToString(), "\)\s*(=|<>|<=|>=|<|>)\s*$") Then
                        sb.Append(lit.ToString())
                    Else
                        ' Access joins text with + as with &: a + beside a text literal joins.
                        Dim plus As Match = Regex.Match(sb.ToString(), "\+\s*$")
                        If plus.Success Then sb.Length = plus.Index : sb.Append("||")
                        sb.Append("'").Append(lit.ToString().Replace("'", "''")).Append("'")
                        plus = Regex.Match(sql.Substring(j + 1), "^\s*\+")
                        If plus.Success Then sb.Append("||") : j += plus.Length
                    End If
                    i = j + 1
                ElseIf c = "#"c Then
                    Dim j As Integer = sql.IndexOf("#"c, i + 1)
                    Dim d As Date
                    If j > i AndAlso TryJetDate(sql.Substring(i + 1, j - i - 1), d) Then
                        sb.Append("'").Append(d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)).Append("'")
                        i = j + 1
                    Else
                        sb.Append(c) : i += 1
                    End If
                ElseIf c = "["c AndAlso i + 1 < n AndAlso sql(i + 1) = "@"c Then
                    Dim j As Integer = sql.IndexOf("]"c, i)
                    markers += 1
                    sb.Append("@p" & markers)
                    i = j + 1
                ElseIf c = "["c Then
                    Dim j As Integer = sql.IndexOf("]"c, i)
                    sb.Append(sql.Substring(i, j - i + 1))
                    i = j + 1
                ElseIf c = "?"c OrElse (c = "@"c AndAlso i + 1 < n AndAlso (Char.IsLetterOrDigit(sql(i + 1)) OrElse sql(i + 1) = "_"c)) Then
                    Dim j As Integer = i + 1
                    If c = "@"c Then
                        While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c)
                            j += 1
                        End While
                    End If
                    markers += 1
                    sb.Append("@p" & markers)
                    i = j
                ElseIf c = "&"c Then
                    ' Access's & treats Null as an empty string, but SQLite's || gives NULL when
                    ' either side is NULL. So text & Null yields NULL here, where Access yields
                    ' the text.
                    sb.Append("||") : i += 1
                Else
                    Dim j As Integer = i
                    While j < n AndAlso Not "'""#[?@&".Contains(sql(j))
                        j += 1
                    End While
                    sb.Append(Words(sql.Substring(i, j - i)))
                    i = j
                End If
            End While
            Return TopToLimit(sb.ToString())
        End Function

        ' Keywords and functions outside literals.
        Private Function Words(ByVal s As String) As String
            s = Regex.Replace(s, "\bDELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bDELETE\s+\w+\.\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bTrue\b", "-1", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bFalse\b", "0", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bLeft\s*\(", "ACCLEFT(", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bRight\s*\(", "ACCRIGHT(", RegexOptions.IgnoreCase)
            ' Access's DISTINCTROW drops duplicates over whole underlying table rows, not over the
            ' selected columns, so DISTINCT here can return fewer rows than Access does.
            s = Regex.Replace(s, "\bDISTINCTROW\b", "DISTINCT", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bIsNull\s*\(", "ACCISNULL(", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "\bMod\b", "%", RegexOptions.IgnoreCase)
            Return s
        End Function

        ' SELECT TOP n ... becomes SELECT ... LIMIT n (the outermost statement only).
        Private Function TopToLimit(ByVal s As String) As String
            Dim m As Match = Regex.Match(s, "^\s*SELECT\s+(DISTINCT\s+)?TOP\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If Not m.Success Then Return s
            s = s.Substring(0, m.Index) & "SELECT " & m.Groups(1).Value & s.Substring(m.Index + m.Length)
            ' Access's TOP n also returns any rows tied with the last one under the ORDER BY,
            ' while LIMIT stops at exactly n rows.
            Return s.TrimEnd().TrimEnd(";"c) & " LIMIT " & m.Groups(2).Value
        End Function

        ''' <summary>A #date# literal as Jet reads it: month first, day first where month first is impossible.</summary>
        Public Function TryJetDate(ByVal text As String, ByRef d As Date) As Boolean
            text = text.Trim()
            Dim m As Match = Regex.Match(text, "^(\d{1,4})[/\-.](\d{1,2})[/\-.](\d{1,4})(\s+.*)?$")
            If Not m.Success Then Return Date.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
            Dim a As Integer = CInt(m.Groups(1).Value), b As Integer = CInt(m.Groups(2).Value), c As Integer = CInt(m.Groups(3).Value)
            Dim y, mo, dd As Integer
            If m.Groups(1).Value.Length = 4 Then
                y = a : mo = b : dd = c
            ElseIf a <= 12 Then
                mo = a : dd = b : y = c
            Else
                dd = a : mo = b : y = c
            End If
            If y < 100 Then y += If(y < 30, 2000, 1900)
            If mo < 1 OrElse mo > 12 OrElse dd < 1 OrElse dd > Date.DaysInMonth(y, mo) Then Return False
            d = New Date(y, mo, dd)
            Dim t As Date
            If m.Groups(4).Success AndAlso Date.TryParse(m.Groups(4).Value.Trim(), CultureInfo.InvariantCulture, DateTimeStyles.None, t) Then d = d.Add(t.TimeOfDay)
            Return True
        End Function

        ''' <summary>Text as a date the way Access reads it in a date column (regional order, then ISO).</summary>
        Public Function TextToDate(ByVal text As String, ByRef d As Date) As Boolean
            Dim s As String = text.Trim()
            If s = "" Then Return False
            If Date.TryParseExact(s, New String() {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss.FFFFFFFK"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return True
            Return Date.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, d)
        End Function

        Friend Function Num(ByVal v As Object) As Double
            If v Is Nothing OrElse IsDBNull(v) Then Return 0
            If TypeOf v Is String Then Return Conversion.Val(CStr(v))
            Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
        End Function

        Friend Function AsDate(ByVal v As Object) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return Nothing
            If TypeOf v Is Date Then Return v
            Dim d As Date
            If TextToDate(CStr(v), d) Then Return d
            Return Nothing
        End Function

        ''' <summary>Access's Format for the patterns the SQL uses (dates in Access notation, numbers).</summary>
        Friend Function AccessFormat(ByVal v As Object, ByVal pattern As String) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return Nothing
            Dim d As Object = Nothing
            If TypeOf v Is Date OrElse (TypeOf v Is String AndAlso Regex.IsMatch(CStr(v), "^\d{4}-\d\d-\d\d")) Then d = AsDate(v)
            If d IsNot Nothing Then
                Dim p As String = pattern
                If Not Regex.IsMatch(p, "[hHsn]") Then p = p.Replace("m", "M")
                p = p.Replace("n", "m")
                Return CDate(d).ToString(p, CultureInfo.InvariantCulture)
            End If
            If pattern = "" Then Return CStr(v)
            Return Strings.Format(Num(v), pattern)
        End Function
    End Module

    <SqliteFunction(Name:="VAL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnVal
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) OrElse args(0) Is Nothing Then Return DBNull.Value
            Return Conversion.Val(Convert.ToString(args(0), CultureInfo.InvariantCulture))
        End Function
    End Class

    <SqliteFunction(Name:="FORMAT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Public Class FnFormat
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim r As String = AccessFormat(args(0), If(args.Length > 1, Convert.ToString(args(1)), ""))
            Return If(r Is Nothing, CObj(DBNull.Value), r)
        End Function
    End Class

    <SqliteFunction(Name:="MID", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Public Class FnMid
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) Then Return DBNull.Value
            Dim s As String = Convert.ToString(args(0), CultureInfo.InvariantCulture)
            If args.Length > 2 Then Return Strings.Mid(s, CInt(Num(args(1))), CInt(Num(args(2))))
            Return Strings.Mid(s, CInt(Num(args(1))))
        End Function
    End Class

    <SqliteFunction(Name:="ACCLEFT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class FnLeft
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) Then Return DBNull.Value
            Return Strings.Left(Convert.ToString(args(0), CultureInfo.InvariantCulture), CInt(Num(args(1))))
        End Function
    End Class

    <SqliteFunction(Name:="ACCRIGHT", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class FnRight
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(0)) Then Return DBNull.Value
            Return Strings.Right(Convert.ToString(args(0), CultureInfo.InvariantCulture), CInt(Num(args(1))))
        End Function
    End Class

    ''' <summary>One-argument Access functions: UCase, LCase, Len, Str, CStr, Int, Fix, CDbl, CLng, CInt, CDate, DateValue, Year, Month, Day, IsNull.</summary>
    Public MustInherit Class FnOne
        Inherits SqliteFunction
        Protected MustOverride Function Apply(ByVal v As Object) As Object
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If Not TypeOf Me Is FnIsNull AndAlso IsDBNull(args(0)) Then Return DBNull.Value
            Dim r As Object = Apply(args(0))
            Return If(r Is Nothing, CObj(DBNull.Value), r)
        End Function
    End Class

    <SqliteFunction(Name:="UCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnUCase
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Return Convert.ToString(v, CultureInfo.InvariantCulture).ToUpper()
        End Function
    End Class

    <SqliteFunction(Name:="LCASE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnLCase
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Return Convert.ToString(v, CultureInfo.InvariantCulture).ToLower()
        End Function
    End Class

    <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnLen
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Return Convert.ToString(v, CultureInfo.InvariantCulture).Length
        End Function
    End Class

    <SqliteFunction(Name:="STR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnStr
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Return Conversion.Str(Num(v))
        End Function
    End Class

    <SqliteFunction(Name:="CSTR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnCStr
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            If TypeOf v Is Double AndAlso CDbl(v) = Math.Floor(CDbl(v)) Then Return CLng(v).ToString(CultureInfo.InvariantCulture)
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function
    End Class

    <SqliteFunction(Name:="INT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnInt
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Return Math.Floor(Num(v))
        End Function
    End Class

    <SqliteFunction(Name:="FIX", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnFix
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Return Math.Truncate(Num(v))
        End Function
    End Class

    <SqliteFunction(Name:="CDBL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnCDbl
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Return Num(v)
        End Function
    End Class

    <SqliteFunction(Name:="CLNG", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnCLng
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Return CLng(Math.Round(Num(v)))
        End Function
    End Class

    <SqliteFunction(Name:="CINT", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnCInt
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            ' Returns a Long without a range check, whereas Access's CInt gives a 16-bit Integer
            ' and fails outside -32768 to 32767.
            Return CLng(Math.Round(Num(v)))
        End Function
    End Class

    <SqliteFunction(Name:="CDATE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnCDate
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Dim d As Object = AsDate(v)
            Return If(d Is Nothing, Nothing, ToDb(d))
        End Function
    End Class

    <SqliteFunction(Name:="DATEVALUE", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnDateValue
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Dim d As Object = AsDate(v)
            Return If(d Is Nothing, Nothing, ToDb(CDate(d).Date))
        End Function
    End Class

    <SqliteFunction(Name:="YEAR", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnYear
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Dim d As Object = AsDate(v)
            Return If(d Is Nothing, Nothing, CDate(d).Year)
        End Function
    End Class

    <SqliteFunction(Name:="MONTH", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnMonth
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Dim d As Object = AsDate(v)
            Return If(d Is Nothing, Nothing, CDate(d).Month)
        End Function
    End Class

    <SqliteFunction(Name:="DAY", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnDay
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Dim d As Object = AsDate(v)
            Return If(d Is Nothing, Nothing, CDate(d).Day)
        End Function
    End Class

    <SqliteFunction(Name:="ACCISNULL", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Public Class FnIsNull
        Inherits FnOne
        Protected Overrides Function Apply(ByVal v As Object) As Object
            Return If(v Is Nothing OrElse IsDBNull(v), -1, 0)
        End Function
    End Class

    <SqliteFunction(Name:="NZ", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Public Class FnNz
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If Not IsDBNull(args(0)) AndAlso args(0) IsNot Nothing Then Return args(0)
            Return If(args.Length > 1, args(1), CObj(0))
        End Function
    End Class

    <SqliteFunction(Name:="NOW", Arguments:=0, FuncType:=FunctionType.Scalar)>
    Public Class FnNow
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Return ToDb(Date.Now)
        End Function
    End Class

    <SqliteFunction(Name:="INSTR", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Public Class FnInStr
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            ' A Null argument becomes an empty string here, so the result is always a number,
            ' whereas Access's InStr returns Null when either string is Null.
            If args.Length = 3 Then Return Strings.InStr(CInt(Num(args(0))), Convert.ToString(args(1)), Convert.ToString(args(2)), CompareMethod.Text)
            Return Strings.InStr(Convert.ToString(args(0)), Convert.ToString(args(1)), CompareMethod.Text)
        End Function
    End Class

End Namespace
