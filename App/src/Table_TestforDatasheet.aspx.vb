' Rewrites formula text so date operands appear as quoted literals, and validates free-text and
' date entries against column formats. CnvrtTOVbScript reorders DATEDIFF arguments and quotes
' operands inside DATEDIFF, DAY and MONTH calls. HasOperand checks a formula against the fixed
' name list built by GetOperands. CheckTextFreeEntry compiles a format mask into a regular
' expression, and CheckDateAndTime parses text exactly against a pattern derived from the format.
' The methods keep no shared state, so call order does not matter.
Imports System.Collections
Imports System.Linq
Imports System.Web
Imports System.Web.UI

Imports System.Data.SqlClient

Imports System.Text.RegularExpressions

Partial Public Class Table_TestforDatasheet
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Only the first DATEDIFF, DAY and MONTH call in the expression is rewritten, and each
    ''' argument is quoted unless it is exactly NOW or TODAY.
    ''' </summary>
    Private Function CnvrtTOVbScript(ByVal Expression As String) As String

        Dim VbsExpression As String = ""
        Dim DateDiff As String = ""
        Dim Day As String = ""
        Dim Month As String = ""
        Dim str As String = ""
        Dim str1 As String = ""
        Dim str2 As String = ""
        Dim otherstr As String = ""
        Dim DD_dategiven As String = ""
        Dim MM_dategiven As String = ""


        Try
            ' Example: "X+DATEDIFF(DATE1,DATE2,d)" keeps "X+" as the prefix and becomes
            ' "X+DATEDIFF(d,"DATE1","DATE2")", with the third argument moved to the front.
            If Expression.Contains("DATEDIFF") Then
                VbsExpression = Expression.Substring(0, Expression.IndexOf("DATEDIFF"))
                DateDiff = Expression.Substring(Expression.IndexOf("DATEDIFF"))
                otherstr = DateDiff.Substring(DateDiff.IndexOf(")") + 1)
                ' The first argument is the text between the opening bracket and the first comma
                ' of the DATEDIFF substring.
                str = DateDiff.Substring(DateDiff.IndexOf("(") + 1, DateDiff.IndexOf(",", 0) - DateDiff.IndexOf("(", 0) - 1)
                If str <> "NOW" And str <> "TODAY" Then
                    str = Chr(34) + str + Chr(34)
                End If
                str1 = DateDiff.Substring(DateDiff.IndexOf(",") + 1, DateDiff.IndexOf(",", DateDiff.IndexOf(",") + 1) - DateDiff.IndexOf(",", 0) - 1)
                If str1 <> "NOW" And str1 <> "TODAY" Then
                    str1 = Chr(34) + str1 + Chr(34)
                End If
                ' The third argument is the third comma-separated piece, cut at its first ")"; for
                ' "...,d)" this gives "d".
                str2 = Split(DateDiff, ",")(2)
                str2 = str2.Substring(0, str2.IndexOf(")"))
                DateDiff = "DATEDIFF(" + str2 + "," + str + "," + str1 + ")"
                Expression = VbsExpression + DateDiff + otherstr

            End If
            ' This runs after the DATEDIFF step, so TODAY stays unquoted there, and before the DAY
            ' search, so "DAY" is not found inside "TODAY".
            If Expression.Contains("TODAY") Then
                Expression = Expression.Replace("TODAY", "NOW")
            End If
            ' The argument runs to the first ")"; an offset after "+" or "-" is moved outside the
            ' call, so DAY(DATE1+5) becomes DAY("DATE1")+5.
            If Expression.Contains("DAY") Then
                VbsExpression = Expression.Substring(0, Expression.IndexOf("DAY"))
                DateDiff = Expression.Substring(Expression.IndexOf("DAY"))
                str = DateDiff.Substring(DateDiff.IndexOf("(") + 1)
                DD_dategiven = str.Substring(0, str.IndexOf(")"))
                If DD_dategiven.Contains("+") Then
                    str1 = DD_dategiven.Substring(0, DD_dategiven.IndexOf("+"))
                    str2 = DD_dategiven.Substring(DD_dategiven.IndexOf("+"))
                    If str1 <> "NOW" And str1 <> "TODAY" Then
                        str1 = Chr(34) + str1 + Chr(34)
                    End If
                    Day = "DAY(" + str1 + ")" + str2
                ElseIf DD_dategiven.Contains("-") Then
                    str1 = DD_dategiven.Substring(0, DD_dategiven.IndexOf("-"))
                    str2 = DD_dategiven.Substring(DD_dategiven.IndexOf("-"))
                    If str1 <> "NOW" And str1 <> "TODAY" Then
                        str1 = Chr(34) + str1 + Chr(34)
                    End If
                    Day = "DAY(" + str1 + ")" + str2
                Else
                    If DD_dategiven <> "NOW" And DD_dategiven <> "TODAY" Then
                        DD_dategiven = Chr(34) + DD_dategiven + Chr(34)
                    End If
                    Day = "DAY(" + DD_dategiven + ")"
                End If
                ' Everything after the first ")" of the DAY call is appended unchanged.
                otherstr = DateDiff.Substring(DateDiff.IndexOf(")") + 1)
                Expression = VbsExpression + Day + otherstr

            End If
            ' Mirrors the DAY step: MONTH(DATE2-1) becomes MONTH("DATE2")-1.
            If Expression.Contains("MONTH") Then
                VbsExpression = Expression.Substring(0, Expression.IndexOf("MONTH"))
                DateDiff = Expression.Substring(Expression.IndexOf("MONTH"))
                str = DateDiff.Substring(DateDiff.IndexOf("(") + 1)
                MM_dategiven = str.Substring(0, str.IndexOf(")"))
                If MM_dategiven.Contains("+") Then
                    str1 = MM_dategiven.Substring(0, MM_dategiven.IndexOf("+"))
                    str2 = MM_dategiven.Substring(MM_dategiven.IndexOf("+"))
                    If str1 <> "NOW" And str1 <> "TODAY" Then
                        str1 = Chr(34) + str1 + Chr(34)
                    End If
                    Month = "MONTH(" + str1 + ")" + str2
                ElseIf MM_dategiven.Contains("-") Then
                    str1 = MM_dategiven.Substring(0, MM_dategiven.IndexOf("-"))
                    str2 = MM_dategiven.Substring(MM_dategiven.IndexOf("-"))
                    If str1 <> "NOW" And str1 <> "TODAY" Then
                        str1 = Chr(34) + str1 + Chr(34)
                    End If
                    Month = "MONTH(" + str1 + ")" + str2
                Else
                    If MM_dategiven <> "NOW" And MM_dategiven <> "TODAY" Then
                        MM_dategiven = Chr(34) + MM_dategiven + Chr(34)
                    End If
                    Month = "MONTH(" + MM_dategiven + ")"
                End If
                otherstr = DateDiff.Substring(DateDiff.IndexOf(")") + 1)
                Expression = VbsExpression + Month + otherstr

            End If
            ' If any Substring call throws on malformed text, the Catch swallows it and the
            ' function returns Nothing.
            Return Expression
        Catch ex As Exception

        End Try

    End Function
    ''''''''''''validations'''''''''
    Public Function HasOperand(ByVal Expression As String) As String

        ' The function is declared As String, so the Boolean results come back as the text "True"
        ' or "False".
        Dim OpNd As Integer = 0
        Dim Operands As ArrayList
        Operands = GetOperands()
        For OpNd = 0 To Operands.Count - 1
            ' Matching is by substring, so "VALUE12" already matches on "VALUE1", and a longer
            ' word that contains a name also counts.
            If Expression.Contains(Operands(OpNd)) Then
                Return True
            End If
        Next OpNd
        Return False
    End Function
    ''' <summary>
    ''' Builds a new list on each call with 31 names: VALUE1 to VALUE20, DATE1 to DATE10 and
    ''' TIMEPERIOD.
    ''' </summary>
    Private Function GetOperands() As ArrayList
        Dim Operands As New ArrayList
        Operands.Add("VALUE1")
        Operands.Add("VALUE2")
        Operands.Add("VALUE3")
        Operands.Add("VALUE4")
        Operands.Add("VALUE5")
        Operands.Add("VALUE6")
        Operands.Add("VALUE7")
        Operands.Add("VALUE8")
        Operands.Add("VALUE9")
        Operands.Add("VALUE10")
        Operands.Add("DATE1")
        Operands.Add("DATE2")
        Operands.Add("DATE3")
        Operands.Add("DATE4")
        Operands.Add("DATE5")
        Operands.Add("DATE6")
        Operands.Add("DATE7")
        Operands.Add("DATE8")
        Operands.Add("DATE9")
        Operands.Add("DATE10")
        Operands.Add("VALUE11")
        Operands.Add("VALUE12")
        Operands.Add("VALUE13")
        Operands.Add("VALUE14")
        Operands.Add("VALUE15")
        Operands.Add("VALUE16")
        Operands.Add("VALUE17")
        Operands.Add("VALUE18")
        Operands.Add("VALUE19")
        Operands.Add("VALUE20")
        Operands.Add("TIMEPERIOD")
        GetOperands = Operands
    End Function
    ''' <summary>
    ''' Mask letters map as follows: A is one letter, N is one digit, a run of # is digits, - is an
    ''' optional minus, and text in double quotes is an optional literal. Any other character adds
    ''' nothing to the pattern.
    ''' </summary>
    Public Function CheckTextFreeEntry(ByVal txt As String, ByVal format As String) As Boolean
        ' The positions of the first and last # set how many digits a # run allows.
        Dim decimalStart As Integer = format.IndexOf("#")
        Dim decimalEnd As Integer = format.LastIndexOf("#")
        Dim requiredFormat As String = "^"

        ' An empty format leaves the pattern as "^" with no "$", and that pattern matches any
        ' text.
        If format.Length > 0 Then
            Dim i As Integer

            For i = 0 To format.Length - 1
                Select Case format(i).ToString
                    Case "A"
                        requiredFormat = requiredFormat & "[A-Z]"
                    Case "N"
                        requiredFormat = requiredFormat & "[0-9]"
                    Case "#"
                        ' A mask that starts with # accepts any unsigned decimal number. Building
                        ' stops there, but "$" is still appended after the loop.
                        If decimalStart = 0 Then
                            requiredFormat = requiredFormat & "([0-9]*[.]?[0-9]+)"

                            Exit For
                        Else
                            ' Example: for "NN###", the start is 2 and the end is 4, which gives
                            ' ^[0-9][0-9][0-9]{0,3}$. i jumps to 4, and Next ends the loop.
                            requiredFormat = requiredFormat & "[0-9]" & "{0," & decimalEnd - decimalStart + 1 & "}"
                            i = i + decimalEnd - decimalStart
                        End If
                    Case "-"
                        requiredFormat = requiredFormat & "[-]{0,1}"
                    ' For NN"kg", the quoted text becomes (kg)?, so the suffix may be left off.
                    Case """"
                        Dim temp As String = "("
                        Dim j As Integer
                        For j = i + 1 To format.Length - 1
                            If format(j).ToString = """" Then
                                Exit For
                            End If
                            temp = temp & format(j).ToString
                        Next
                        temp = temp & ")?"
                        requiredFormat = requiredFormat & temp
                        ' j is the index of the closing quote, or the format length if none is
                        ' found, so Next resumes after it.
                        i = j
                End Select
            Next
            requiredFormat = requiredFormat & "$"
        End If
        Dim FormatRegex As Regex = New Regex(requiredFormat, RegexOptions.IgnoreCase)

        ' Commas are removed first, so "1,234" is checked as "1234". IgnoreCase also lets [A-Z]
        ' accept lowercase letters.
        Return FormatRegex.IsMatch(txt.Replace(",", ""))
    End Function
    ''' <summary>
    ''' The whole text must match the pattern exactly under the invariant culture.
    ''' DateTimeStyles.None also rejects leading or trailing spaces.
    ''' </summary>
    Public Function CheckDateAndTime(ByVal txt As String, ByVal format As String) As Boolean
        Dim blnValid As Boolean = False
        ' read in the column's format, as Column_Validation returns it
        If Date.TryParseExact(txt, DataGridDataEntry_DataGridDataEntry.DatePattern(format), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, Nothing) Then
            blnValid = True
        End If
        Return blnValid
    End Function
End Class
