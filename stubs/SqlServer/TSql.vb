' Stands in for Microsoft SQL Server: reads a T-SQL batch as SQL Server would and gives its statements in
' MariaDB's dialect. Only the T-SQL-only constructs that the program's SQL uses are rewritten: [names] and
' "names", strings with \, a month-first or 'dd MMM yyyy' date where a date is wanted, ISNULL, GETDATE, LEN, CONVERT and CAST types, TOP n, COLLATE,
' dbo. and db..table, string + string, INFORMATION_SCHEMA.TABLES (this database only) and USE. The rest passes
' through as it is.
Imports System.Text
Imports System.Text.RegularExpressions

Public Class Statement
    Public Sql As String
    ' DONE CurCmd for DML (C3 insert, C4 delete, C5 update) so the row count reaches the client, else 0.
    Public CurCmd As Integer
    Public UseDatabase As String
End Class

Public Module TSql
    ' Token kinds: w word (incl. @var), s string literal, q quoted name, n number, p punctuation, " " space or comment.
    Private ReadOnly TokenRx As New Regex("\s+|--[^\n]*|/\*.*?\*/|N?'(?:[^']|'')*'|\[(?:[^\]]|\]\])*\]|""(?:[^""]|"""")*""|`(?:[^`]|``)*`|[\w@#$]+|.",
                                          RegexOptions.Singleline Or RegexOptions.Compiled)

    Private ReadOnly UsDate As New Regex("^N?'((?:\d{1,2}/\d{1,2}/\d{4}|\d{1,2} [a-z]{3,9} \d{4})( \d{1,2}:\d{2}(:\d{2}(\.\d+)?)?( ?[AP]M)?)?)'$", RegexOptions.IgnoreCase)

    Private Structure Tok
        Public Kind As Char
        Public Text As String
        Public Function Upper() As String
            Return Text.ToUpperInvariant()
        End Function
    End Structure

    Private Function Tokenize(sql As String) As List(Of Tok)
        Dim r As New List(Of Tok)
        For Each m As Match In TokenRx.Matches(sql)
            Dim s = m.Value, k As Char
            If Char.IsWhiteSpace(s(0)) OrElse s.StartsWith("--") OrElse s.StartsWith("/*") Then
                k = " "c : If Not Char.IsWhiteSpace(s(0)) Then s = " " ' a comment; MariaDB wants a blank after --
            ElseIf s.StartsWith("'") OrElse (s.Length > 1 AndAlso s.StartsWith("N'")) Then
                k = "s"c
                s = s.Replace("\", "\\") ' a T-SQL string has no backslash escapes
            ElseIf s(0) = "["c OrElse s(0) = """"c OrElse s(0) = "`"c Then
                k = "q"c
                Dim inner = s.Substring(1, s.Length - 2)
                inner = If(s(0) = "["c, inner.Replace("]]", "]"), If(s(0) = """"c, inner.Replace("""""", """"), inner.Replace("``", "`")))
                s = "`" & inner.Replace("`", "``") & "`"
            ElseIf Char.IsDigit(s(0)) Then
                k = "n"c
                ' SQL Server ends a number where a word follows it (OWNED_BY=1AND reads as 1 AND); MariaDB wants a blank.
                s = Regex.Replace(s, "^(\d+)(?=[a-z_]+$)(?!x[0-9a-f]*$)", "$1 ", RegexOptions.IgnoreCase)
            ElseIf Char.IsLetterOrDigit(s(0)) OrElse "_@#$".Contains(s(0)) Then
                k = "w"c
            Else
                k = "p"c
            End If
            r.Add(New Tok With {.Kind = k, .Text = s})
        Next
        Return r
    End Function

    Private Function NextToken(t As List(Of Tok), i As Integer, upTo As Integer) As Integer
        While i < upTo AndAlso t(i).Kind = " "c
            i += 1
        End While
        Return i
    End Function

    Private Function PrevToken(t As List(Of Tok), i As Integer, from As Integer) As Integer
        While i >= from AndAlso t(i).Kind = " "c
            i -= 1
        End While
        Return i
    End Function

    ' The ( that encloses token j.
    Private Function OpenParen(t As List(Of Tok), j As Integer, from As Integer) As Integer
        Dim depth = 0
        For o = j - 1 To from Step -1
            If t(o).Text = ")" Then depth += 1
            If t(o).Text = "(" Then If depth = 0 Then Return o Else depth -= 1
        Next
        Return -1
    End Function

    ' Whether SQL Server wants a date for the string at i: compared with, set to or BETWEEN a date column or an expression
    ' of a date type, inserted into a date column, or CAST / CONVERT (without a style) to a date type. Elsewhere it stays text.
    Private Function DateWanted(t As List(Of Tok), i As Integer, a As Integer, b As Integer, dateColumns As ICollection(Of String)) As Boolean
        Dim isType = Function(j As Integer) j >= a AndAlso j < b AndAlso {"DATETIME", "SMALLDATETIME", "DATE"}.Contains(t(j).Upper())
        Dim isDate = Function(j As Integer) isType(j) OrElse (j >= a AndAlso j < b AndAlso dateColumns.Contains(t(j).Text.Trim("`"c)))
        Dim isOp = Function(j As Integer) j >= a AndAlso j < b AndAlso t(j).Kind = "p"c AndAlso "=<>!".Contains(t(j).Text)
        Dim p = PrevToken(t, i - 1, a), n = NextToken(t, i + 1, b), o = OpenParen(t, i, a)
        If p > a AndAlso t(p).Upper() = "AND" AndAlso t(PrevToken(t, p - 1, a)).Kind = "s"c Then p = PrevToken(t, PrevToken(t, p - 1, a) - 1, a)
        Dim q = p, r = n
        While isOp(q) : q = PrevToken(t, q - 1, a) : End While
        While isOp(r) : r = NextToken(t, r + 1, b) : End While
        If p >= a AndAlso t(p).Upper() = "BETWEEN" Then q = PrevToken(t, p - 1, a)
        If q <> p AndAlso q >= a AndAlso t(q).Text = ")" Then
            Dim close = q : q = OpenParen(t, close, a)
            If isDate(NextToken(t, q + 1, b)) OrElse isDate(PrevToken(t, close - 1, a)) Then Return True
        End If
        If (q <> p AndAlso isDate(q)) OrElse (r <> n AndAlso isDate(r)) OrElse (n < b AndAlso t(n).Upper() = "AS" AndAlso isType(NextToken(t, n + 1, b))) Then Return True
        If o <= a Then Return False
        Dim w = t(PrevToken(t, o - 1, a)).Upper(), ar = Args(t, o, MatchParen(t, o, b)), k = ar.FindIndex(Function(x) x(1) > i)
        If w = "CONVERT" Then Return ar.Count = 2 AndAlso k = 1 AndAlso isType(NextToken(t, o + 1, b))
        Dim c = t.FindIndex(a, o - a, Function(x) x.Text = "(")
        If w <> "VALUES" OrElse c < 0 Then Return False
        Dim cols = Args(t, c, MatchParen(t, c, b))
        Return k < cols.Count AndAlso isDate(PrevToken(t, cols(k)(1) - 1, a))
    End Function

    Public Function Translate(sql As String, dateColumns As ICollection(Of String)) As List(Of Statement)
        Dim t = Tokenize(sql), result As New List(Of Statement), start = 0
        For i = 0 To t.Count
            If i < t.Count AndAlso Not (t(i).Kind = "p"c AndAlso t(i).Text = ";") Then Continue For
            Dim a = NextToken(t, start, i)
            ' A procedure, function or trigger body runs to the end of the batch, as in SQL Server.
            If a < i AndAlso t(a).Upper() = "CREATE" AndAlso i < t.Count AndAlso
                t.Skip(a + 1).Take(i - a).Where(Function(x) x.Kind = "w"c).Take(3).Any(Function(x) {"PROCEDURE", "PROC", "FUNCTION", "TRIGGER"}.Contains(x.Upper())) Then Continue For
            ' USE db may stand before the next statement without a semicolon.
            If a < i AndAlso t(a).Upper() = "USE" Then
                Dim n = NextToken(t, a + 1, i)
                result.Add(New Statement With {.UseDatabase = t(n).Text.Trim("`"c)})
                a = NextToken(t, n + 1, i)
            End If
            If a < i Then result.Add(MakeStatement(t, a, i, dateColumns))
            start = i + 1
        Next
        Return result
    End Function

    Private Function MakeStatement(t As List(Of Tok), a As Integer, b As Integer, dateColumns As ICollection(Of String)) As Statement
        Dim st As New Statement
        ' SQL Server (us_english) reads 'MM/dd/yyyy[ time]' and 'dd MMM yyyy[ time]' as a date where it wants one; MariaDB wants 'yyyy-MM-dd'.
        For i = a To b - 1
            Dim d As Date, dm = UsDate.Match(t(i).Text)
            If dm.Success AndAlso t(i).Kind = "s"c AndAlso DateWanted(t, i, a, b, dateColumns) AndAlso Date.TryParse(dm.Groups(1).Value, Globalization.CultureInfo.GetCultureInfo("en-US"), Globalization.DateTimeStyles.None, d) Then
                t(i) = New Tok With {.Kind = "s"c, .Text = "'" & d.ToString(If(dm.Groups(2).Value = "", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss.fff"), Globalization.CultureInfo.InvariantCulture) & "'"}
            End If
        Next
        Dim first = t(a).Upper()
        st.CurCmd = If(first = "INSERT" OrElse first = "REPLACE", &HC3, If(first = "DELETE", &HC4, If(first = "UPDATE", &HC5, 0)))
        Dim limit = ""
        If first = "SELECT" Then
            ' SELECT [DISTINCT] TOP n ... becomes SELECT [DISTINCT] ... LIMIT n
            Dim k = NextToken(t, a + 1, b)
            If k < b AndAlso (t(k).Upper() = "DISTINCT" OrElse t(k).Upper() = "ALL") Then k = NextToken(t, k + 1, b)
            If k < b AndAlso t(k).Upper() = "TOP" Then
                Dim n = NextToken(t, k + 1, b), e = n
                If t(n).Text = "(" Then n = NextToken(t, n + 1, b) : e = NextToken(t, n + 1, b)
                limit = " LIMIT " & t(n).Text
                t = New List(Of Tok)(t)
                t.RemoveRange(k, e - k + 1)
                b -= e - k + 1
            End If
        End If
        st.Sql = Emit(t, a, b) & limit
        Return st
    End Function

    Private Function MatchParen(t As List(Of Tok), open As Integer, upTo As Integer) As Integer
        Dim depth = 0
        For i = open To upTo - 1
            If t(i).Text = "(" Then depth += 1
            If t(i).Text = ")" Then depth -= 1 : If depth = 0 Then Return i
        Next
        Return upTo - 1
    End Function

    ' The top-level comma-separated arguments between the parentheses at open and close.
    Private Function Args(t As List(Of Tok), open As Integer, close As Integer) As List(Of Integer())
        Dim r As New List(Of Integer()), depth = 0, s = open + 1
        For i = open + 1 To close
            If t(i).Text = "(" Then depth += 1
            If t(i).Text = ")" Then depth -= 1
            If i = close OrElse (depth = 0 AndAlso t(i).Text = ",") Then r.Add({s, i}) : s = i + 1
        Next
        Return r
    End Function

    Private Function Raw(t As List(Of Tok), a As Integer, b As Integer) As String
        Return String.Concat(t.Skip(a).Take(b - a).Select(Function(x) x.Text)).Trim()
    End Function

    Private Function MapType(type As String) As String
        Dim u = Regex.Replace(type.ToUpperInvariant(), "\s", "")
        Dim m = Regex.Match(u, "^(\w+)(\(.*\))?$")
        Dim name = m.Groups(1).Value, size = m.Groups(2).Value
        Select Case name
            Case "VARCHAR", "NVARCHAR", "CHAR", "NCHAR", "TEXT", "NTEXT" : Return "CHAR" & If(size = "(MAX)", "", size)
            Case "INT", "INTEGER", "SMALLINT", "TINYINT", "BIGINT", "BIT" : Return "SIGNED"
            Case "DATETIME", "SMALLDATETIME", "DATETIME2" : Return "DATETIME"
            Case "MONEY", "SMALLMONEY" : Return "DECIMAL(19,4)"
            Case "FLOAT", "REAL" : Return "DOUBLE"
            Case "NUMERIC" : Return "DECIMAL" & size
        End Select
        Return type
    End Function

    Private Function DateStyle(style As String) As String
        Select Case style
            Case "101" : Return "%m/%d/%Y"
            Case "103" : Return "%d/%m/%Y"
            Case "104" : Return "%d.%m.%Y"
            Case "105" : Return "%d-%m-%Y"
        End Select
        Return Nothing
    End Function

    Private Function Emit(t As List(Of Tok), a As Integer, b As Integer) As String
        Dim sb As New StringBuilder, i = a
        While i < b
            Dim k = t(i), u = k.Upper(), nx = NextToken(t, i + 1, b)
            If k.Kind = "w"c AndAlso nx < b AndAlso t(nx).Text = "(" Then
                Select Case u
                    Case "ISNULL" : sb.Append("IFNULL") : i += 1 : Continue While
                    Case "GETDATE" : sb.Append("NOW") : i += 1 : Continue While
                    Case "LEN" : sb.Append("CHAR_LENGTH") : i += 1 : Continue While
                    Case "CONVERT", "CAST"
                        Dim close = MatchParen(t, nx, b), ar = Args(t, nx, close)
                        If u = "CONVERT" AndAlso ar.Count >= 2 Then
                            Dim type = MapType(Raw(t, ar(0)(0), ar(0)(1))), expr = Emit(t, ar(1)(0), ar(1)(1))
                            Dim fmt = If(ar.Count > 2, DateStyle(Raw(t, ar(2)(0), ar(2)(1))), Nothing)
                            ' The style applies to text only; a datetime stays as it is.
                            sb.Append(If(fmt IsNot Nothing AndAlso type = "DATETIME",
                                "IF(" & expr & " REGEXP '^[0-9]{1,2}[-/.]', STR_TO_DATE(" & expr & ", '" & fmt & " %H:%i:%s'), " & expr & ")",
                                "CAST(" & expr & " AS " & type & ")"))
                            i = close + 1 : Continue While
                        End If
                        Dim asAt = Enumerable.Range(nx + 1, close - nx - 1).LastOrDefault(Function(j) t(j).Upper() = "AS")
                        If u = "CAST" AndAlso asAt > 0 Then
                            sb.Append("CAST(" & Emit(t, nx + 1, asAt) & " AS " & MapType(Raw(t, asAt + 1, close)) & ")")
                            i = close + 1 : Continue While
                        End If
                End Select
            End If
            If k.Kind = "w"c AndAlso u = "COLLATE" Then
                i = nx + 1 : Continue While
            ElseIf k.Kind = "w"c AndAlso u = "DBO" AndAlso nx < b AndAlso t(nx).Text = "." Then
                i = nx + 1 : Continue While
            ElseIf k.Kind = "w"c AndAlso u = "INFORMATION_SCHEMA" AndAlso nx + 1 < b AndAlso t(nx).Text = "." AndAlso t(nx + 1).Text.Trim("`"c).ToUpperInvariant() = "TABLES" Then
                ' SQL Server lists the tables of the current database only.
                Dim after = NextToken(t, nx + 2, b)
                Dim aliased = after < b AndAlso (t(after).Kind = "q"c OrElse (t(after).Kind = "w"c AndAlso
                    Not {"WHERE", "ORDER", "GROUP", "JOIN", "INNER", "LEFT", "RIGHT", "CROSS", "UNION", "HAVING", "ON"}.Contains(t(after).Upper())))
                sb.Append("(SELECT * FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE())" & If(aliased, "", " AS TABLES"))
                i = nx + 2 : Continue While
            ElseIf k.Text = "." AndAlso nx = i + 1 AndAlso nx < b AndAlso t(nx).Text = "." Then
                i += 1 : Continue While
            ElseIf k.Text = "+" AndAlso ((nx < b AndAlso t(nx).Kind = "s"c) OrElse (PrevToken(t, i - 1, a) >= a AndAlso t(PrevToken(t, i - 1, a)).Kind = "s"c)) Then
                sb.Append("||") : i += 1 : Continue While
            End If
            sb.Append(k.Text)
            i += 1
        End While
        Return sb.ToString()
    End Function
End Module
