' Checks the syntax of a formula-style expression by repeatedly finding the innermost
' parenthesised group, matching it against a shared table of regular expressions, and collapsing
' each accepted group into the placeholder MMMatchedExp until the whole expression is a single
' placeholder. ValidPatterns fills that table (MMPattern) and has to run before Match. Match wraps
' the input in parentheses and hands it to ValidateItem, which alternates SplitCollectionBraces
' and ValidatePattern. ValidatePattern sends a group to a function-specific checker, and every
' checker strips the call's parentheses and passes the arguments to Validate_BODMAS_OPERATORS,
' which requires each operand between operators to match some entry of the same table. Rejection
' comes back as False, and some failures also raise a message box.
Imports System
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Public Class Parser_SyntaxCheck

    Private I As Integer
    Private StartIndex As Integer = -1
    Private LastIndex As Integer = -1
    Private Found As Integer = 0
    Private ExpressionList As Stack
    Private Level As Integer = 0
    Private Lst As New ArrayList()
    Private c As Regex
    ''' <summary>
    ''' Position and Value are parallel arrays built during one SplitCollectionBraces call: Position
    ''' holds the 0-based index of each parenthesis token in the item, and Value holds the nesting
    ''' depth recorded for that token.
    ''' </summary>
    Private Position() As Integer
    Private Value() As Integer
    ''' <summary>
    ''' Read by the IF, ISBLANK, ISNUMBER and ISTEXT checkers to find the last IF( call; it is a
    ''' different string from the group those checkers receive as a parameter.
    ''' </summary>
    Dim ParserStr As String
    ''' <summary>
    ''' Pattern table read by ValidatePattern and Validate_BODMAS_OPERATORS; it is Nothing until
    ''' ValidPatterns or ValidValuePatterns assigns the PCollection instance.
    ''' </summary>
    Private MMPattern As PCollection
    ''' <summary>
    ''' Typed Object, so the ConnectionString assignments in the constructor are resolved late-bound
    ''' at run time.
    ''' </summary>
    Private _Helper As Object
    Private _Provider As String
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' Only the exact, case-sensitive strings "Oracle" and "SqlServer" select a data helper; any
    ''' other provider leaves _Helper Nothing and _Provider unset.
    ''' </summary>
    Public Sub New(ByVal Provider As String, ByVal connection As String)
        Select Case Provider
            Case "Oracle"
                _Provider = "Oracle"
                _Helper = New MM_Oracle_DBConnection.OracleDataHelper
                _Helper.ConnectionString = connection
            Case "SqlServer"
                _Provider = "SqlServer"
                _Helper = New ValtaNix.SQLDataHelper
                _Helper.ConnectionString = connection
        End Select
    End Sub

    ''' <summary>
    ''' Only upper-cases. The patterns are upper-case and the Regex calls here are case-sensitive,
    ''' so a lower-case name such as if( is recognised only after this conversion.
    ''' </summary>
    Public Function RemoveMeticulousChars(ByVal Expression As String) As String
        Return Expression.ToUpper()
    End Function

    ''' <summary>
    ''' Wrapping the input in parentheses guarantees ValidateItem finds at least one "(" and that
    ''' the outermost group finally reduces to exactly MMMatchedExp, which is what ends its loop.
    ''' </summary>
    Public Function Match(ByVal Expression As String) As Boolean

        Dim parenIn As Integer
        Dim parenOut As Integer

        'Add '(' each side of expression to return match, if not weach Boolean expression in parenthesis.
        Expression = "(" + Expression + ")"

        ' The counts only choose a message; validation continues either way, and unbalanced input
        ' then fails inside ValidateItem's Catch.
        parenIn = Regex.Matches(Expression, "[(]").Count
        parenOut = Regex.Matches(Expression, "[)]").Count
        If parenIn <> parenOut Then
            If parenIn > parenOut Then
                MsgBox("Parsing of string failed, missing ')' parenthesis!!!")
            ElseIf parenIn < parenOut Then
                MsgBox("Parsing of string failed, missing '(' parenthesis!!!")
            End If
        End If


        ' If MMPattern is still Nothing, ValidatePattern throws inside ValidateItem's Try, so the
        ' call shows the "Unable to parse" message and yields False.
        If ValidateItem(Expression) = True Then
            Return True
        End If

        If ValidateItem(Expression) = False Then
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each pass takes the innermost group, validates it and replaces it with the placeholder. The
    ''' loop stops only when the item is exactly MMMatchedExp, or on a rejected group or an
    ''' exception.
    ''' </summary>
    Private Function ValidateItem(ByVal Item As String) As Boolean
        Dim SplittedStr As String
        Dim Pos As Integer
        If Item.IndexOf("(") <> -1 Then
            Try
                Do While Not Item = "MMMatchedExp"
                    ' SplitCollectionBraces runs once per element. Each call rebuilds its arrays
                    ' from scratch, so both calls describe the same group. Pos is the group's
                    ' 0-based start, converted back from the returned string.
                    SplittedStr = SplitCollectionBraces(Item)(0)
                    Pos = SplitCollectionBraces(Item)(1)
                    If ValidatePattern(SplittedStr, Pos) Then
                        ' The count argument caps the number of substitutions, so identical groups
                        ' collapse together: "(1)+(1)" becomes "MMMatchedExp+MMMatchedExp" in one
                        ' pass. The replaced text holds a pair of parentheses and the placeholder
                        ' holds none, so each pass removes at least one pair.
                        Item = Replace(Item, SplittedStr, "MMMatchedExp", 1, SplittedStr.Length)
                    Else
                        Return False
                    End If
                Loop
            Catch ex As Exception
                MsgBox("Unable to parse the expression. " & ex.Message, MsgBoxStyle.Information, "Lanmetec")
                Return False
            End Try

        End If

        ' After the loop, nothing but placeholders is left, which gives True. Text left over when
        ' the item had no "(" is judged by ValidatePattern instead.
        If Item.Replace("MMMatchedExp", "").Length > 0 Then
            If ValidatePattern(Item, Pos) Then

            Else
                Return False
            End If
        Else
            Return True
        End If

    End Function


    ''' <summary>
    ''' The first entry of MMPattern.Patterns whose regex occurs anywhere in the group decides the
    ''' outcome. A function name dispatches to its checker. A first hit on any other entry, such as
    ''' a column-name pattern, leaves the loop through Case Else, and no hit at all also gives
    ''' False.
    ''' </summary>
    Private Function ValidatePattern(ByVal SplittedStr As String, ByVal Pos As Integer) As Boolean
        Dim myPattern As PCollection.PatternsParam


        For Each myPattern In MMPattern.Patterns
            If Regex.Matches(SplittedStr, myPattern.Pattern.ToString()).Count > 0 Then
                Select Case myPattern.PName
                    Case "IF"
                        Return Validate_IF_Pattern(SplittedStr)
                    Case "ABS"
                        Return Validate_ABS_Pattern(SplittedStr)
                    Case "DATEDIFF"
                        Return Validate_DATEDIFF_Pattern(SplittedStr)
                    Case "DAY"
                        Return Validate_DAY_Pattern(SplittedStr)
                    Case "MONTH"
                        Return Validate_MONTH_Pattern(SplittedStr)
                    Case "YEAR"
                        Return Validate_YEAR_Pattern(SplittedStr)
                    Case "INT"
                        Return Validate_INT_Pattern(SplittedStr)
                    Case "HOUR"
                        Return Validate_HOUR_Pattern(SplittedStr)
                    Case "MINUTE"
                        Return Validate_MINUTE_Pattern(SplittedStr)
                    Case "SECONDS"
                        Return Validate_SECONDS_Pattern(SplittedStr)
                    Case "ISBLANK"
                        Return Validate_ISBLANK_Pattern(SplittedStr, Pos)
                    Case "NOT"
                        Return Validate_NOT_Pattern(SplittedStr)
                    Case "TRIM"
                        Return Validate_TRIM_Pattern(SplittedStr)
                    Case "ISNUMBER"
                        Return Validate_ISNUMBER_Pattern(SplittedStr)
                    Case "ISTEXT"
                        Return Validate_ISTEXT_Pattern(SplittedStr)
                    Case "MID"
                        Return Validate_MID_Pattern(SplittedStr)
                    Case "LEN"
                        Return Validate_LEN_Pattern(SplittedStr)
                    Case "BRACES"
                        Return Validate_Brace_Pattern(SplittedStr)
                    Case Else
                        Exit For
                End Select
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Registers function patterns used for dispatch, BRACES, and operand patterns used by
    ''' Validate_BODMAS_OPERATORS. Numbered names are anchored with $: DATEPATTERN accepts DATE1 to
    ''' DATE10 but not DATE11, because after DATE1 the pattern needs either the end of the string or
    ''' the two characters 10.
    ''' </summary>
    Public Sub ValidPatterns()
        MMPattern = PCollection.GetInstance()
        MMPattern.AddPattern("IF", "\bIF\((.*),(.*),(.*)\)")
        MMPattern.AddPattern("ABS", "\bABS\((\+|-)?[0-9][0-9]*(\.[0-9]*)?\)")
        ' Each (?(?=\s*)\s*|^\s) is a conditional whose lookahead always succeeds, so it behaves
        ' as optional whitespace. DATEDIFF therefore takes two of DATE1–DATE10 or TODAY, then a
        ' quoted unit HH, MM, SS, D or M.
        MMPattern.AddPattern("DATEDIFF", "\bDATEDIFF\((?(?=\s*)\s*|^\s)(?(?=DATE([1-9]|1[0]))DATE([1-9]|1[0])|TODAY)(?(?=\s*)\s*|^\s),(?(?=\s*)\s*|^\s)(?(?=DATE([1-9]|1[0]))DATE([1-9]|1[0])|TODAY)(?(?=\s*)\s*|^\s),(?(?=\s*)\s*|^\s)(""HH""|""MM""|""SS""|""D""|""M"")(?(?=\s*)\s*|^\s)\)")
        ' DAY, MONTH and YEAR accept DATE1–DATE10, TODAY or DATETIME as their single argument.
        MMPattern.AddPattern("DAY", "\bDAY\((?(?=\s*)\s*|^\s)(?(?=DATE([1-9]|1[0]))DATE([1-9]|1[0])|(?(?=TODAY)TODAY|DATETIME))(?(?=\s*)\s*|^\s)\)")
        MMPattern.AddPattern("MONTH", "\bMONTH\((?(?=\s*)\s*|^\s)(?(?=DATE([1-9]|1[0]))DATE([1-9]|1[0])|(?(?=TODAY)TODAY|DATETIME))(?(?=\s*)\s*|^\s)\)")
        MMPattern.AddPattern("YEAR", "\bYEAR\((?(?=\s*)\s*|^\s)(?(?=DATE([1-9]|1[0]))DATE([1-9]|1[0])|(?(?=TODAY)TODAY|DATETIME))(?(?=\s*)\s*|^\s)\)")
        MMPattern.AddPattern("INT", "\bINT\([0-9]*\.?[0-9]+\)")
        ' HOUR, MINUTE and SECONDS accept TIME1–TIME5, NOW or DATETIME.
        MMPattern.AddPattern("HOUR", "\bHOUR\((?(?=\s*)\s*|^\s)(?(?=TIME([1-5]))TIME([1-5])|(?(?=NOW)NOW|DATETIME))(?(?=\s*)\s*|^\s)\)")
        MMPattern.AddPattern("MINUTE", "\bMINUTE\((?(?=\s*)\s*|^\s)(?(?=TIME([1-5]))TIME([1-5])|(?(?=NOW)NOW|DATETIME))(?(?=\s*)\s*|^\s)\)")
        MMPattern.AddPattern("SECONDS", "\bSECONDS\((?(?=\s*)\s*|^\s)(?(?=TIME([1-5]))TIME([1-5])|(?(?=NOW)NOW|DATETIME))(?(?=\s*)\s*|^\s)\)")
        ' When the argument starts with a quote the quoted branch applies; otherwise it takes a
        ' run of letters and digits, which may be empty.
        MMPattern.AddPattern("ISBLANK", "\bISBLANK\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s)\)")
        MMPattern.AddPattern("NOT", "\bNOT\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s)\)")
        MMPattern.AddPattern("TRIM", "\bTRIM\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s)\)")
        MMPattern.AddPattern("ISNUMBER", "\bISNUMBER\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s)\)")
        MMPattern.AddPattern("ISTEXT", "\bISTEXT\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s)\)")
        ' MID needs its first argument followed by two comma-separated integers with no spaces
        ' around them.
        MMPattern.AddPattern("MID", "\bMID\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s),\d+,\d+\)")
        MMPattern.AddPattern("LEN", "\bLEN\(\d+\)")
        MMPattern.AddPattern("BRACES", "[()]")
        MMPattern.AddPattern("TIMEPERIODPATTERN", "\bTIMEPERIOD\b")
        MMPattern.AddPattern("IDPATTERN", "\bID\b")
        MMPattern.AddPattern("NAMEPATTERN", "\bNAME\b")
        MMPattern.AddPattern("ADDRESSPATTERN", "\bADDRESS([1-5])$")
        MMPattern.AddPattern("COUNTRYPATTERN", "\bCOUNTRY([1-3])$")
        MMPattern.AddPattern("URLPATTERN", "\bURL([1-4])$")
        MMPattern.AddPattern("EMAILPATTERN", "\bEMAIL([1-4])$")
        MMPattern.AddPattern("FAXPATTERN", "\bFAX([1-2])$")
        MMPattern.AddPattern("PHONEPATTERN", "\bPHONE([1-4])$")
        MMPattern.AddPattern("MOBILEPATTERN", "\bMOBILE([1-2])$")
        MMPattern.AddPattern("VERSIONPATTERN", "\bVERSION([1-5])$")
        MMPattern.AddPattern("DATEPATTERN", "\bDATE([1-9]|1[0])$")
        MMPattern.AddPattern("TIMEPATTERN", "\bTIME([1-5])$")
        MMPattern.AddPattern("STATUSPATTERN", "\bSTATUS([1-5])$")
        MMPattern.AddPattern("VALUEPATTERN", "\bVALUE([1-9]|1[0-9]|2[0])$")
        MMPattern.AddPattern("FLAGPATTERN", "\bFLAG([1-9]|1[0])$")
        MMPattern.AddPattern("NOTESPATTERN", "\bNOTES([1-5])$")
        MMPattern.AddPattern("NODEPATTERN", "\bNODE_NO")
        MMPattern.AddPattern("USERIDPATTERN", "\bUSER_ID([1-9]|1[0])$")
        MMPattern.AddPattern("LINENOPATTERN", "\bLINE_NO\b")
        MMPattern.AddPattern("ASSIGNEDUSERIDPATTERN", "\bASSIGNED_USER_ID\b")
        MMPattern.AddPattern("VISITFREQDAYSPATTERN", "\bVISIT_FREQ_DAYS\b")
        MMPattern.AddPattern("NEXTVISITDATEPATTERN", "\bNEXT_VISIT_DATE\b")
        MMPattern.AddPattern("DONEMARKERPATTERN", "\bDONE_MARKER\b")
        MMPattern.AddPattern("SCHEDULEDSTARTPATTERN", "\bSCHEDULED_START\b")
        MMPattern.AddPattern("SCHEDULEDFINISHPATTERN", "\bSCHEDULED_FINISH\b")
        ' Unanchored at the end, so any operand that begins a word with a digit passes, e.g.
        ' "12AB" matches on "12".
        MMPattern.AddPattern("NUMERICPATTERN", "\b\d\d*")
        MMPattern.AddPattern("STRINGPATTERN", """(?(?=\s*)\s*)(\b\b.*\b\b)(?(?=\s*)\s*)""")
        ' Lets a collapsed group count as an operand in later passes; without it "1+MMMatchedExp"
        ' would fail.
        MMPattern.AddPattern("MATCHED", "\bMMMatchedExp\b")
        MMPattern.AddPattern("TRUE", "\bTRUE\b")
        MMPattern.AddPattern("FALSE", "\bFALSE\b")
    End Sub

    ''' <summary>
    ''' Fills the same PCollection instance with a variant set. Most names here lack \b, so "ID",
    ''' for example, matches inside any operand containing those letters.
    ''' </summary>
    Private Sub ValidValuePatterns()
        MMPattern = PCollection.GetInstance()
        MMPattern.AddPattern("IF", "IF\([() a-z A-Z 0-9 <> \*\+\-/ ]*\,(?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s),(?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s)\)")
        MMPattern.AddPattern("ABS", "ABS\((\+|-)?[0-9][0-9]*(\.[0-9]*)?\)")
        MMPattern.AddPattern("BRACES", "[()]")
        MMPattern.AddPattern("TIMEPERIODPATTERN", "TIMEPERIOD")
        MMPattern.AddPattern("IDPATTERN", "ID")
        MMPattern.AddPattern("NAMEPATTERN", "NAME")
        MMPattern.AddPattern("ADDRESSPATTERN", "ADDRESS([1-5])$")
        MMPattern.AddPattern("COUNTRYPATTERN", "COUNTRY([1-3])$")
        MMPattern.AddPattern("URLPATTERN", "URL([1-4])$")
        MMPattern.AddPattern("EMAILPATTERN", "EMAIL([1-4])$")
        MMPattern.AddPattern("FAXPATTERN", "FAX([1-2])$")
        MMPattern.AddPattern("PHONEPATTERN", "PHONE([1-4])$")
        MMPattern.AddPattern("MOBILEPATTERN", "MOBILE([1-2])$")
        MMPattern.AddPattern("VERSIONPATTERN", "VERSION([1-5])$")
        MMPattern.AddPattern("DATEPATTERN", "DATE([1-10])$")
        MMPattern.AddPattern("TIMEPATTERN", "TIME([1-5])$")
        MMPattern.AddPattern("STATUSPATTERN", "STATUS([1-5])$")
        MMPattern.AddPattern("VALUEPATTERN", "VALUE([1-9]|1[0-9]|2[0])$")
        MMPattern.AddPattern("FLAGPATTERN", "FLAG([1-9]|1[0])$")
        MMPattern.AddPattern("NOTESPATTERN", "NOTES([1-5])$")
        MMPattern.AddPattern("NODEPATTERN", "NODE_NO")
        MMPattern.AddPattern("USERIDPATTERN", "USER_ID([1-9]|1[0])$")
        MMPattern.AddPattern("LINENOPATTERN", "LINE_NO")
        MMPattern.AddPattern("ASSIGNEDUSERIDPATTERN", "ASSIGNED_USER_ID")
        MMPattern.AddPattern("VISITFREQDAYSPATTERN", "VISIT_FREQ_DAYS")
        MMPattern.AddPattern("NEXTVISITDATEPATTERN", "NEXT_VISIT_DATE")
        MMPattern.AddPattern("DONEMARKERPATTERN", "DONE_MARKER")
        MMPattern.AddPattern("SCHEDULEDSTARTPATTERN", "SCHEDULED_START")
        MMPattern.AddPattern("SCHEDULEDFINISHPATTERN", "SCHEDULED_FINISH")
        MMPattern.AddPattern("NUMERICPATTERN", "\b\d\d*")
        MMPattern.AddPattern("STRINGPATTERN", """(\b\b.*\b\b)""")
    End Sub


    ''' <summary>
    ''' Checks the IF call found in ParserStr rather than the group passed in, then checks the
    ''' group's own arguments as operands.
    ''' </summary>
    Function Validate_IF_Pattern(ByVal SplittedStr As String) As Boolean
        Dim myMatches As GroupCollection
        Dim IndexPos As Integer
        With ParserStr
            ' LastIndexOf is 0-based and Mid is 1-based, hence the +1; "X+IF(" gives 2 and
            ' therefore 3. A result of 0 or -1 both map to 1.
            IndexPos = IIf(.LastIndexOf("IF(") > 0, .LastIndexOf("IF(") + 1, 1)
            ' ExtractIf trims the tail to the balanced call. The greedy first group takes
            ' everything before the last two commas, so groups 2 and 3 are the text after them.
            myMatches = Regex.Match(ExtractIf(Mid(ParserStr, IndexPos, ParserStr.Length)), "\bIF\((.*),(.*),(.*)\)").Groups

            ' Reading group K+1 for K from 1 inspects groups 2 and 3; the last index names no
            ' group and yields an empty one. "IF(X>1,2,3)" passes, while "IF(X>1,Y=2,3)" fails
            ' because "Y=2" contains "=".
            For K As Integer = 0 To myMatches.Count - 1
                If K <> 0 AndAlso Regex.Match(myMatches(K + 1).Value, "AND|OR|<=|=>|>|<|<>|>=|=<|ISBLANK\(|ISNUMBER\(|ISTEXT\(|ISBLANK\(|=").Success Then
                    Return False
                End If
            Next

            ' The group is innermost, so it has one closing parenthesis; removing every ")" leaves
            ' only the comma-separated arguments.
            SplittedStr = SplittedStr.Replace("IF(", "")
            SplittedStr = SplittedStr.Replace(")", "")

            Return Validate_BODMAS_OPERATORS(SplittedStr)

        End With
    End Function


    ''' <summary>
    ''' Same shape as the other single-name checkers: strip the call name and its parenthesis, then
    ''' require every operand to match the table.
    ''' </summary>
    Private Function Validate_ABS_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("ABS(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    ''' <summary>
    ''' Commas and TODAY are split tokens in Validate_BODMAS_OPERATORS, so DATE1,TODAY,"D" is
    ''' checked as the operands DATE1 and "D".
    ''' </summary>
    Private Function Validate_DATEDIFF_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("DATEDIFF(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    ''' <summary>
    ''' A bare TODAY or DATETIME argument splits into empty pieces only, and is accepted by the
    ''' whole-string keyword check in Validate_BODMAS_OPERATORS.
    ''' </summary>
    Private Function Validate_DAY_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("DAY(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    Private Function Validate_MONTH_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("MONTH(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    Private Function Validate_YEAR_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("YEAR(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    ''' <summary>
    ''' "." is not a split token, so "2.5" stays one operand and passes through NUMERICPATTERN.
    ''' </summary>
    Private Function Validate_INT_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("INT(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    Private Function Validate_HOUR_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("HOUR(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    Private Function Validate_MINUTE_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("MINUTE(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    Private Function Validate_SECONDS_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("SECONDS(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    ''' <summary>
    ''' Uses the same IF scan as Validate_IF_Pattern, but rejects only when the IF's second or third
    ''' argument contains ISBLANK(; the condition argument may hold it.
    ''' </summary>
    Private Function Validate_ISBLANK_Pattern(ByVal SplittedStr As String, ByVal Pos As Integer) As Boolean

        Dim myMatches As GroupCollection
        Dim IndexPos As Integer
        With ParserStr
            IndexPos = IIf(.LastIndexOf("IF(") > 0, .LastIndexOf("IF(") + 1, 1)
            myMatches = Regex.Match(ExtractIf(Mid(ParserStr, IndexPos, ParserStr.Length)), "\bIF\((.*),(.*),(.*)\)").Groups

            For K As Integer = 0 To myMatches.Count - 1
                If K <> 0 AndAlso myMatches(K + 1).Value.Contains("ISBLANK(") Then
                    Return False
                End If
            Next

            SplittedStr = SplittedStr.Replace("ISBLANK(", "")
            SplittedStr = SplittedStr.Replace(")", "")
            Return Validate_BODMAS_OPERATORS(SplittedStr)
        End With

    End Function


    ''' <summary>
    ''' NOT(TRUE) reduces to "TRUE", which the TRUE pattern accepts.
    ''' </summary>
    Private Function Validate_NOT_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("NOT(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    ''' <summary>
    ''' Rejects ISNUMBER( in the result arguments of the last IF, as the ISBLANK checker does for
    ''' its name.
    ''' </summary>
    Private Function Validate_ISNUMBER_Pattern(ByVal SplittedStr As String) As Boolean


        Dim myMatches As GroupCollection
        Dim IndexPos As Integer
        With ParserStr
            IndexPos = IIf(.LastIndexOf("IF(") > 0, .LastIndexOf("IF(") + 1, 1)
            myMatches = Regex.Match(ExtractIf(Mid(ParserStr, IndexPos, ParserStr.Length)), "\bIF\((.*),(.*),(.*)\)").Groups

            For K As Integer = 0 To myMatches.Count - 1
                If K <> 0 AndAlso myMatches(K + 1).Value.Contains("ISNUMBER(") Then
                    If .LastIndexOf(SplittedStr) <> -1 Then

                    End If
                    Return False
                End If
            Next

            SplittedStr = SplittedStr.Replace("ISNUMBER(", "")
            SplittedStr = SplittedStr.Replace(")", "")
            Return Validate_BODMAS_OPERATORS(SplittedStr)
        End With

    End Function

    ''' <summary>
    ''' Rejects ISTEXT( in the result arguments of the last IF, as the ISBLANK checker does for its
    ''' name.
    ''' </summary>
    Private Function Validate_ISTEXT_Pattern(ByVal SplittedStr As String) As Boolean

        Dim myMatches As GroupCollection
        Dim IndexPos As Integer
        With ParserStr
            IndexPos = IIf(.LastIndexOf("IF(") > 0, .LastIndexOf("IF(") + 1, 1)
            myMatches = Regex.Match(ExtractIf(Mid(ParserStr, IndexPos, ParserStr.Length)), "\bIF\((.*),(.*),(.*)\)").Groups

            For K As Integer = 0 To myMatches.Count - 1
                If K <> 0 AndAlso myMatches(K + 1).Value.Contains("ISTEXT(") Then
                    Return False
                End If
            Next

            SplittedStr = SplittedStr.Replace("ISTEXT(", "")
            SplittedStr = SplittedStr.Replace(")", "")
            Return Validate_BODMAS_OPERATORS(SplittedStr)
        End With
    End Function

    ''' <summary>
    ''' MID("AB",1,2) becomes "AB" in quotes, 1 and 2 as operands after the commas are split out.
    ''' </summary>
    Private Function Validate_MID_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("MID(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    Private Function Validate_LEN_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("LEN(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    Private Function Validate_TRIM_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("TRIM(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)
    End Function

    ''' <summary>
    ''' Plain groups lose both parentheses; "()" leaves an empty string, which
    ''' Validate_BODMAS_OPERATORS rejects.
    ''' </summary>
    Private Function Validate_Brace_Pattern(ByVal SplittedStr As String) As Boolean
        SplittedStr = SplittedStr.Replace("(", "")
        SplittedStr = SplittedStr.Replace(")", "")
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    ''' <summary>
    ''' Splits on arithmetic, comparison, comma and the three date keywords. Every non-empty piece
    ''' must contain a match for at least one table entry.
    ''' </summary>
    Private Function Validate_BODMAS_OPERATORS(ByVal SplittedString As String) As Boolean
        Dim myOption As PCollection.PatternsParam
        ' Alternatives are tried in order, so ">=" splits at ">" and again at "=", leaving an
        ' empty piece between them that the length checks skip.
        Dim SplitPattern As String = "\+|\-|\*|\/|\&|\,|NOW|TODAY|DATETIME|<=|=>|>|<|<>|>=|=<|="
        Dim myMatched As Boolean = False
        Dim MyOperandsArray() As String = Regex.Split(SplittedString, SplitPattern)
        For I As Integer = 0 To MyOperandsArray.Length - 1
            myMatched = False
            For Each myOption In MMPattern.Patterns
                ' The length test uses the untrimmed piece, so a whitespace-only piece is still
                ' checked after trimming to empty. Regex.Matches searches, so a piece passes if a
                ' pattern occurs anywhere in it, subject to the pattern's own anchors.
                If MyOperandsArray(I).Length > 0 AndAlso Regex.Matches(Trim(MyOperandsArray(I)), myOption.Pattern.ToString()).Count > 0 Then
                    myMatched = True
                End If
            Next
            If MyOperandsArray(I).Length > 0 AndAlso myMatched = False Then
                Return False
            End If
        Next
        ' Splitting a lone keyword leaves only empty pieces, so this check is what accepts "NOW",
        ' "TODAY" or "DATETIME" alone.
        If Regex.IsMatch(Trim(SplittedString), "^(NOW|TODAY|DATETIME)$") Then Return True
        ' myMatched is reset for each piece, so this reflects the last piece. An input ending in
        ' an operator or keyword, such as "1+", ends with an empty piece and returns False.
        Return myMatched
    End Function



    ''' <summary>
    ''' Returns the innermost group's text and its 0-based start as strings. Item is read but not
    ''' changed.
    ''' </summary>
    Private Function SplitCollectionBraces(ByRef Item As String) As String()
        Dim myMatches As MatchCollection
        Dim [Match] As System.Text.RegularExpressions.Match = Nothing
        Dim Index As Integer
        Dim Depth As Integer

        Index = -1

        ' A function name and its "(" form one token, so the recorded start is the name's first
        ' letter, and the returned group begins with the name.
        myMatches = Regex.Matches(Item, "(IF\()|(\()|(\))|(ABS\()|(DATEDIFF\()|(DAY\()|(MONTH\()|(YEAR\()|(INT\()|(HOUR\()|(MINUTE\()|(SECONDS\()|(ISBLANK\()|(NOT\()|(TRIM\(|(ISNUMBER\())|(ISTEXT\()|(ISTEXT\()|(MID\()|(LEN\()")
        Depth = 0
        Dim myEnum As IEnumerator = myMatches.GetEnumerator()
        While myEnum.MoveNext() <> False
            [Match] = CType(myEnum.Current, System.Text.RegularExpressions.Match)
            Index = Index + 1
            If [Match].Value = "(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = ")" Then ItemsToArrayDelPos(Index, Depth, [Match].Index)
            If [Match].Value = "IF(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "ABS(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "DATEDIFF(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "DAY(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "MONTH(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "YEAR(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "INT(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "HOUR(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "MINUTE(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "SECONDS(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "ISBLANK(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "NOT(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "TRIM(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "ISNUMBER(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "ISTEXT(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "MID(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
            If [Match].Value = "LEN(" Then ItemsToArrayAddPos(Index, Depth, [Match].Index)
        End While
        ' Sorts depths ascending and carries positions along, so the last slot holds a deepest
        ' opening token. Array.Sort is not stable, so among equal depths which group is chosen
        ' first is not fixed by its order in the text.
        Array.Sort(Value, Position)

        ' The close that matches a deepest opening at depth d is recorded as d-1, and no token
        ' lies between the two, so the nearest later position with value d-1 is its close.
        Dim OpenPos As Integer = Position.GetValue(Value.Length - 1)
        Dim ClosePos As Integer = -1
        Dim Count As Integer = 0
        ' For "(A+(B))" the pairs are 0/1, 3/2, 5/1, 6/0; the deepest opening is 3, and the
        ' earliest later position with depth 1 is 5. With no such close, ClosePos stays -1.
        For K As Integer = 0 To Value.Length - 1
            If Position.GetValue(K) > OpenPos And Value.GetValue(K) = Value.GetValue(Value.Length - 1) - 1 Then
                If Count = 0 Then
                    ClosePos = Position.GetValue(K)
                    Count = Count + 1
                End If
                If ClosePos > Position.GetValue(K) Then
                    ClosePos = Position.GetValue(K)
                End If
            End If
        Next

        ' Cleared so the next call starts from empty arrays.
        Position = Nothing
        Value = Nothing

        ' Mid is 1-based, and the length includes both parentheses. For "(A+(B))", OpenPos 3
        ' and ClosePos 5 give Mid(Item, 4, 3) = "(B)".
        Return New String() {Mid(Item, OpenPos + 1, ClosePos - OpenPos + 1), OpenPos}

    End Function

    ''' <summary>
    ''' Returns the prefix of Item up to the last ")" that brings the parenthesis depth back to
    ''' zero. "IF(1,2,3)+4" gives "IF(1,2,3)"; with no such close, only the first character comes
    ''' back.
    ''' </summary>
    Private Function ExtractIf(ByVal Item As String) As String
        Dim myMatches As MatchCollection
        Dim [Match] As System.Text.RegularExpressions.Match = Nothing
        Dim ItemIndex As Integer
        Dim BraceIndex As Integer

        myMatches = Nothing
        ItemIndex = 0 : BraceIndex = 0
        myMatches = Regex.Matches(Item, "[()]")
        For Each [Match] In myMatches
            Select Case [Match].Value
                Case "("
                    ItemIndex = ItemIndex + 1
                Case ")"
                    ItemIndex = ItemIndex - 1
                    If ItemIndex = 0 Then
                        BraceIndex = [Match].Index
                    End If
            End Select
        Next
        Return Mid(Item, 1, BraceIndex + 1)
    End Function

    ''' <summary>
    ''' Decrements depth before storing, so a closing parenthesis records the depth it returns to (0
    ''' for the outermost). PosIndex is the caller's Depth, passed ByRef.
    ''' </summary>
    Private Sub ItemsToArrayDelPos(ByRef Index As Integer, ByRef PosIndex As Integer, ByRef MItemIndex As Integer)
        ReDim Preserve Position(Index)
        ReDim Preserve Value(Index)
        PosIndex = PosIndex - 1
        Position.SetValue(MItemIndex, Index)
        Value.SetValue(PosIndex, Index)
    End Sub

    'Adds the index of the found pattern in the Item to the Position list
    Private Sub ItemsToArrayAddPos(ByRef Index As Integer, ByRef PosIndex As Integer, ByRef MItemIndex As Integer)
        ' Increments depth before storing, so an opening records the depth of the group it opens
        ' (1 for the outermost). SplitCollectionBraces relies on an opening at depth d having its
        ' close stored as d-1.
        ReDim Preserve Position(Index)
        ReDim Preserve Value(Index)
        PosIndex = PosIndex + 1
        Position.SetValue(MItemIndex, Index)
        Value.SetValue(PosIndex, Index)
    End Sub

End Class
