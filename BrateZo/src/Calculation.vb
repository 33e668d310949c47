Imports System.Text.RegularExpressions

''' <summary>
''' Validates a formula by repeatedly cutting out the innermost bracket group and checking it
''' against the registered patterns and field names. Each checked group is replaced with the marker
''' "MMMatchedExp" until only the marker is left. Working state is kept in instance fields, so one
''' instance must not run two Parse calls at the same time.
''' </summary>
Public NotInheritable Class Calculation

    ''' <summary>
    ''' Parallel arrays filled by SplitCollectionBraces. Position holds each bracket token's 0-based
    ''' index in the text, and Value holds its nesting depth. Both are rebuilt and cleared on every
    ''' call.
    ''' </summary>
    Private Position As Integer()
    Private Value As Integer()
    Private ParserStr As String
    Private MMPattern As PCollection
    Private ReturnStr As String
    Private AvailFieldCol As ArrayList

    ''' <summary>
    ''' Returns the text "True" or "False", or a message naming the missing bracket. FieldColLst
    ''' holds the accepted column names. The expression is upper-cased before checking, and all
    ''' patterns use upper-case names.
    ''' </summary>
    Public Function Parse(ByVal Expression As String, Optional ByRef FieldColLst As ArrayList = Nothing) As String

        AvailFieldCol = New ArrayList

        AvailFieldCol = FieldColLst

        ValidPatterns()

        ParserStr = RemoveMeticulousChars(Expression)

        ReturnStr = Match(ParserStr)

        MMPattern = Nothing

        Return ReturnStr

    End Function

    Private Function RemoveMeticulousChars(ByVal Expression As String) As String

        Return Expression.ToUpper

    End Function

    Private Function Match(ByVal Expression As String) As String

        ' The wrapping pair guarantees at least one bracket group, so the whole expression is
        ' always reduced by ValidateItem and checked last as a plain bracket group. Example: "1+2"
        ' becomes "(1+2)", which matches BRACES and splits into the numbers 1 and 2.
        Expression = "(" & Expression & ")"

        ' Check whether the no. of open parenthesis = no. of closing bracket or not.
        Dim NoOfOpenBracket As Integer = Regex.Matches(Expression, "[(]").Count
        Dim NoOfClosedBracket As Integer = Regex.Matches(Expression, "[)]").Count
        ' Only the totals are compared. A closing bracket placed before its opening one passes
        ' here and is left to the reduction loop.
        If NoOfOpenBracket <> NoOfClosedBracket Then
            If NoOfOpenBracket > NoOfClosedBracket Then
                Return "Parsing of string failed, missing ')' parenthesis!!!"
            ElseIf NoOfOpenBracket < NoOfClosedBracket Then
                Return "Parsing of string failed, missing '(' parenthesis!!!"
            End If
        End If

        ' Keep on replacing the innermost parenthesis till the entire
        ' expression is validated and matches the pattern.
        ' Validating the expression to see if it matches the pattern OR not.
        ' We will check each sub-expression for the validity of the pattern...
        If ValidateItem(Expression) Then
            Return "True"
        End If

        Return "False"

    End Function


    'If any item does not matches the pattern and operator literals as 
    ' '2+2+add(x,y)+4+add(7,9)' where add(x,y)or add(7,9) is not defined 
    ' it will not match the pattern.
    Private Function ValidateItem(ByVal Item As String) As Boolean

        Dim SplittedStr As String
        Dim Pos As Integer
        SplittedStr = Item
        If SplittedStr.IndexOf("(") <> -1 Then
            Try
                ' Each pass removes one bracket pair, so the loop ends once the wrapping pair is
                ' reduced and the string is exactly the marker.
                While SplittedStr <> "MMMatchedExp"

                    'Find the innermost parenthesis from expression
                    Dim InnerStr As String = SplitCollectionBraces(SplittedStr)(0)
                    Pos = SplitCollectionBraces(SplittedStr)(1)

                    'Check the innermost paranthesis if it matches the pattern
                    If ValidatePattern(InnerStr, Pos) Then
                        If ValidOperandsCheck(InnerStr) Then
                            ' This replaces up to InnerStr.Length occurrences, so identical groups
                            ' elsewhere are reduced in the same pass. The marker then counts as a
                            ' valid operand in its enclosing group through the MATCHED pattern,
                            ' and ValidOperandsCheck skips it.
                            SplittedStr = Replace(SplittedStr, InnerStr, "MMMatchedExp", 1, InnerStr.Length)

                        Else
                            Return False
                        End If

                    Else
                        Return False

                    End If

                End While

            Catch Ex As Exception
                ' Any exception, such as one from a bad bracket order or a field list of Nothing,
                ' is shown to the user. Exit Function then returns False.
                MsgBox("Unable to parse the expression. " + Ex.Message, MsgBoxStyle.Information, "Lanmetec")
                Exit Function

            End Try
        End If


        ' After a completed loop only the marker is left, so the remaining length is 0 and the
        ' result is True.
        If SplittedStr.Replace("MMMatchedExp", "").Length > 0 Then
            If ValidatePattern(SplittedStr, Pos) Then
            End If

        Else
            Return True
        End If

        Return False


    End Function

    Private Function ValidatePattern(ByVal SplittedStr As String, ByVal Pos As Integer) As Boolean

        ' Patterns are tried in the order the collection yields them, and the first one that
        ' matches anywhere in the group decides. Function patterns come before BRACES, so a group
        ' such as "ABS(3)" is handled by its function. A group that matches none of the function
        ' patterns falls to BRACES.
        For Each i As PCollection.PatternsParam In MMPattern.Patterns
            'If SplittedStr like (*) then check with ( ) pattern
            If Regex.Matches(SplittedStr, i.Pattern.ToString).Count > 0 Then
                Select Case i.PName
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


    'This function registers the patterns used for validation
    ' 'IF','LEN','ISNUMBER','ISTEXT','MID','ISBLANK' etc...

    Private Sub ValidPatterns()
        MMPattern = PCollection.GetInstance
        ' Registration runs only while the collection is empty, so repeated Parse calls add
        ' nothing more.
        If MMPattern.Patterns.Count = 0 Then

            MMPattern.AddPattern("IF", "\bIF\((.*),(.*),(.*)\)")
            MMPattern.AddPattern("ABS", "\bABS\((\+|-)?[0-9][0-9]*(\.[0-9]*)?\)")
            ' The lookahead (?=\s*) always succeeds, so each (?(?=\s*)\s*|^\s) group acts as \s*.
            ' DATEDIFF takes two of DATE1–DATE10 or TODAY, and a quoted unit "HH", "MM", "SS", "D"
            ' or "M".
            MMPattern.AddPattern("DATEDIFF", "\bDATEDIFF\((?(?=\s*)\s*|^\s)(?(?=DATE([1-9]|1[0]))DATE([1-9]|1[0])|TODAY)(?(?=\s*)\s*|^\s),(?(?=\s*)\s*|^\s)(?(?=DATE([1-9]|1[0]))DATE([1-9]|1[0])|TODAY)(?(?=\s*)\s*|^\s),(?(?=\s*)\s*|^\s)(""HH""|""MM""|""SS""|""D""|""M"")(?(?=\s*)\s*|^\s)\)")
            ' DAY, MONTH and YEAR accept DATE1–DATE10, TODAY or DATETIME.
            MMPattern.AddPattern("DAY", "\bDAY\((?(?=\s*)\s*|^\s)(?(?=DATE([1-9]|1[0]))DATE([1-9]|1[0])|(?(?=TODAY)TODAY|DATETIME))(?(?=\s*)\s*|^\s)\)")
            MMPattern.AddPattern("MONTH", "\bMONTH\((?(?=\s*)\s*|^\s)(?(?=DATE([1-9]|1[0]))DATE([1-9]|1[0])|(?(?=TODAY)TODAY|DATETIME))(?(?=\s*)\s*|^\s)\)")
            MMPattern.AddPattern("YEAR", "\bYEAR\((?(?=\s*)\s*|^\s)(?(?=DATE([1-9]|1[0]))DATE([1-9]|1[0])|(?(?=TODAY)TODAY|DATETIME))(?(?=\s*)\s*|^\s)\)")
            MMPattern.AddPattern("INT", "\bINT\([0-9]*\.?[0-9]+\)")
            ' HOUR, MINUTE and SECONDS accept TIME1–TIME5, NOW or DATETIME.
            MMPattern.AddPattern("HOUR", "\bHOUR\((?(?=\s*)\s*|^\s)(?(?=TIME([1-5]))TIME([1-5])|(?(?=NOW)NOW|DATETIME))(?(?=\s*)\s*|^\s)\)")
            MMPattern.AddPattern("MINUTE", "\bMINUTE\((?(?=\s*)\s*|^\s)(?(?=TIME([1-5]))TIME([1-5])|(?(?=NOW)NOW|DATETIME))(?(?=\s*)\s*|^\s)\)")
            MMPattern.AddPattern("SECONDS", "\bSECONDS\((?(?=\s*)\s*|^\s)(?(?=TIME([1-5]))TIME([1-5])|(?(?=NOW)NOW|DATETIME))(?(?=\s*)\s*|^\s)\)")
            ' These one-argument functions accept a quoted text or a single word of letters and
            ' digits.
            MMPattern.AddPattern("ISBLANK", "\bISBLANK\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s)\)")
            MMPattern.AddPattern("NOT", "\bNOT\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s)\)")
            MMPattern.AddPattern("TRIM", "\bTRIM\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s)\)")
            MMPattern.AddPattern("ISNUMBER", "\bISNUMBER\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s)\)")
            MMPattern.AddPattern("ISTEXT", "\bISTEXT\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s)\)")
            ' MID takes a quoted text or word followed by two unsigned integers.
            MMPattern.AddPattern("MID", "\bMID\((?(?=\s*)\s*|^\s)(?(?=""(.*)""*)""(.*)""*|(?(?=[a-zA-Z0-9]*)[a-zA-Z0-9]*|\b\d\d*))(?(?=\s*)\s*|^\s),\d+,\d+\)")
            MMPattern.AddPattern("LEN", "\bLEN\(\s*\)")

            ' Catches any group that no function pattern above matched, so it must stay after
            ' them.
            MMPattern.AddPattern("BRACES", "[()]")

            MMPattern.AddPattern("TIMEPERIODPATTERN", "\bTIMEPERIOD\b")
            MMPattern.AddPattern("IDPATTERN", "\bID\b")
            MMPattern.AddPattern("NAMEPATTERN", "\bNAME\b")
            ' Field names from here on are checked per operand piece in Validate_BODMAS_OPERATORS.
            ' The $ anchors bound the suffix: "DATE10" matches, "DATE11" does not.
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
            MMPattern.AddPattern("NUMERICPATTERN", "\b\d\d*")
            MMPattern.AddPattern("STRINGPATTERN", """(?(?=\s*)\s*)(\b\b.*\b\b)(?(?=\s*)\s*)""")
            ' Lets an already reduced group pass as an operand.
            MMPattern.AddPattern("MATCHED", "\bMMMatchedExp\b")
            MMPattern.AddPattern("TRUE", "\bTRUE\b")
            MMPattern.AddPattern("FALSE", "\bFALSE\b")

        End If

    End Sub

    'Valid Value patterns on which the task will executed
    ' the field value is Flag1: IF(Name=3, ....))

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

    Private Function Validate_IF_Pattern(ByVal SplittedStr As String) As Boolean

        'Fetch the last If or First if
        Dim FIStartPos As Integer
        Dim GrpColl As GroupCollection
        Dim NewParserStr As String

        NewParserStr = ParserStr 'Expression

        ' LastIndexOf is 0-based and Mid is 1-based, hence the + 1. Example: "A+IF(B,C,D)" gives
        ' index 2, and Mid from 3 yields "IF(B,C,D)". An IF at index 0, or no IF at all, starts at
        ' 1.
        FIStartPos = IIf(NewParserStr.LastIndexOf("IF(") > 0, NewParserStr.LastIndexOf("IF(") + 1, 1)

        'Inorder to check the ISBLANK(), LEN(), MID(), ISNUMBER(), ISTEXT() Operators.
        GrpColl = Regex.Match(ExtractIf(Mid(NewParserStr, FIStartPos, NewParserStr.Length)), "\bIF\((.*),(.*),(.*)\)").Groups


        ' This checks the last IF in the whole expression, not SplittedStr. The greedy groups
        ' split "IF(A=1,B,C)" into "A=1", "B" and "C". Because i starts at 1, groups 2 and 3 are
        ' checked and group 1, the condition, is not, so comparisons and AND/OR are accepted only
        ' in the condition. For the last i the index is past the final group and yields an empty
        ' value.
        For i As Integer = 0 To GrpColl.Count - 1 Step 1
            ' Index 0 contains the actual value expression 
            ' 1st sub expression 

            If i <> 0 Then
                If Regex.Match(GrpColl(i + 1).Value, "AND|OR|<=|=>|>|<|<>|>=|=<|ISBLANK\(|ISNUMBER\(|ISTEXT\(|ISBLANK\(|=").Success Then
                    If NewParserStr.LastIndexOf(SplittedStr) <> -1 Then

                    End If
                    Return False
                End If
            End If
        Next

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("IF(", "")
        ' Only "IF(" and ")" are removed. The commas remain and split the arguments in
        ' Validate_BODMAS_OPERATORS.
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    ''' <summary>
    ''' Like the other Validate_*_Pattern functions, this strips the function name and ")" and
    ''' checks what is left as operands. The group has no nested brackets, so only the argument text
    ''' remains.
    ''' </summary>
    Private Function Validate_ABS_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("ABS(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_DATEDIFF_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("DATEDIFF(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_DAY_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("DAY(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_MONTH_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("MONTH(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_YEAR_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("YEAR(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_INT_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("INT(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_HOUR_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("HOUR(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_MINUTE_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("MINUTE(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_SECONDS_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("SECONDS(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_ISBLANK_Pattern(ByVal SplittedStr As String, ByVal Pos As Integer) As Boolean

        'Inorder to check the ISBLANK(), LEN(), MID(), ISNUMBER(), ISTEXT() Operators.

        'Fetch the last If or First if
        Dim FIStartPos As Integer
        Dim GrpColl As GroupCollection
        Dim NewParserStr As String

        NewParserStr = ParserStr 'Expression

        FIStartPos = IIf(NewParserStr.LastIndexOf("IF(") > 0, NewParserStr.LastIndexOf("IF(") + 1, 1)

        'Inorder to check the ISBLANK(), LEN(), MID(), ISNUMBER(), ISTEXT() Operators.
        GrpColl = Regex.Match(ExtractIf(Mid(NewParserStr, FIStartPos, NewParserStr.Length)), "\bIF\((.*),(.*),(.*)\)").Groups

        For i As Integer = 0 To GrpColl.Count - 1 Step 1
            'Index 0 contains the actual value expression 
            '1st sub expression
            If i <> 0 Then
                ' As in Validate_IF_Pattern, an ISBLANK call in the second or third argument of
                ' the last IF rejects the group.
                If GrpColl(i + 1).Value.Contains("ISBLANK(") Then
                    If NewParserStr.LastIndexOf(SplittedStr) <> -1 Then

                    End If
                    Return False
                End If
            End If

        Next

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("ISBLANK(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_NOT_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("NOT(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_ISNUMBER_Pattern(ByVal SplittedStr As String) As Boolean

        'Inorder to check the ISBLANK(), LEN(), MID(), ISNUMBER(), ISTEXT() Operators.

        'Fetch the last If or First if
        Dim FIStartPos As Integer
        Dim GrpColl As GroupCollection
        Dim NewParserStr As String

        NewParserStr = ParserStr 'Expression

        FIStartPos = IIf(NewParserStr.LastIndexOf("IF(") > 0, NewParserStr.LastIndexOf("IF(") + 1, 1)

        'Inorder to check the ISBLANK(), LEN(), MID(), ISNUMBER(), ISTEXT() Operators.
        GrpColl = Regex.Match(ExtractIf(Mid(NewParserStr, FIStartPos, NewParserStr.Length)), "\bIF\((.*),(.*),(.*)\)").Groups


        For i As Integer = 0 To GrpColl.Count - 1 Step 1
            'Index 0 contains the actual value expression 
            '1st sub expression
            If i <> 0 Then

                ' Same rule for ISNUMBER in the second or third argument of the last IF.
                If GrpColl(i + 1).Value.Contains("ISNUMBER(") Then
                    If NewParserStr.LastIndexOf(SplittedStr) <> -1 Then

                    End If
                    Return False
                End If
            End If
        Next

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("ISNUMBER(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_ISTEXT_Pattern(ByVal SplittedStr As String) As Boolean

        'Inorder to check the ISBLANK(), LEN(), MID(), ISNUMBER(), ISTEXT() Operators.

        'Fetch the last If or First if
        Dim FIStartPos As Integer
        Dim GrpColl As GroupCollection
        Dim NewParserStr As String

        NewParserStr = ParserStr 'Expression

        FIStartPos = IIf(NewParserStr.LastIndexOf("IF(") > 0, NewParserStr.LastIndexOf("IF(") + 1, 1)

        'Inorder to check the ISBLANK(), LEN(), MID(), ISNUMBER(), ISTEXT() Operators.
        GrpColl = Regex.Match(ExtractIf(Mid(NewParserStr, FIStartPos, NewParserStr.Length)), "\bIF\((.*),(.*),(.*)\)").Groups
        For i As Integer = 0 To GrpColl.Count - 1 Step 1
            'Index 0 contains the actual value expression 
            '1st sub expression
            If i <> 0 Then

                ' Same rule for ISTEXT in the second or third argument of the last IF.
                If GrpColl(i + 1).Value.Contains("ISTEXT(") Then
                    If NewParserStr.LastIndexOf(SplittedStr) <> -1 Then

                    End If
                    Return False
                End If
            End If
        Next

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("ISTEXT(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_MID_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("MID(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_LEN_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("LEN(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_TRIM_Pattern(ByVal SplittedStr As String) As Boolean

        'This will help to  replace the paranthesis whenenvr the last parser is reached.
        SplittedStr = SplittedStr.Replace("TRIM(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_Brace_Pattern(ByVal SplittedStr As String) As Boolean

        ' A plain group, so every bracket is removed before the operand check.
        SplittedStr = SplittedStr.Replace("(", "")
        SplittedStr = SplittedStr.Replace(")", "")

        ' Validation begins for BODMAS operators.
        Return Validate_BODMAS_OPERATORS(SplittedStr)

    End Function

    Private Function Validate_BODMAS_OPERATORS(ByVal SplittedString As String) As Boolean

        ' NOW, TODAY and DATETIME are split out like operators, so they never need a pattern of
        ' their own. Example: DATE1,TODAY,"D" splits into DATE1, two empty pieces and "D".
        Dim Operators As String = "\+|\-|\*|\/|\&|\,|NOW|TODAY|DATETIME|<=|=>|>|<|<>|>=|=<|="
        Dim SplittedByPatterns() As String
        Dim ValidateSplitCount As Boolean = False
        Dim c As Integer

        SplittedByPatterns = Regex.Split(SplittedString, Operators)

        For c = 0 To SplittedByPatterns.Length - 1 Step 1
            ValidateSplitCount = False
            For Each i As PCollection.PatternsParam In MMPattern.Patterns
                If SplittedByPatterns(c).Length > 0 Then

                    ' A piece passes if any registered pattern, function or field, matches
                    ' anywhere in it.
                    If Regex.Matches(Trim(SplittedByPatterns(c)), i.Pattern.ToString).Count > 0 Then
                        ValidateSplitCount = True
                    End If
                End If
            Next

            If SplittedByPatterns(c).Length > 0 AndAlso ValidateSplitCount = False Then
                If ParserStr.LastIndexOf(SplittedString) <> -1 Then

                End If
                Return False

            End If
        Next
        ' Only the last piece's result is returned, so an empty last piece gives False. Example:
        ' "1+" splits into "1" and "" and is rejected.
        If Regex.IsMatch(Trim(SplittedString), "^(NOW|TODAY|DATETIME)$") Then Return True
        Return ValidateSplitCount

    End Function

    Private Function SplitCollectionBraces(ByRef Item As String) As String()
        Dim PopIndex As Integer
        Dim Depth As Integer
        Dim MColl As MatchCollection
        Dim M As Match = Nothing
        PopIndex = -1
        ' Function names are matched together with their "(" so the cut-out group starts with the
        ' name, which the patterns in ValidatePattern require. Each match here is one bracket
        ' event for the depth arrays.
        MColl = Regex.Matches(Item, "(IF\()|(\()|(\))|(ABS\()|(DATEDIFF\()|(DAY\()|(MONTH\()|(YEAR\()|(INT\()|(HOUR\()|(MINUTE\()|(SECONDS\()|(ISBLANK\()|(NOT\()|(TRIM\(|(ISNUMBER\())|(ISTEXT\()|(ISTEXT\()|(MID\()|(LEN\()")
        For Each M In MColl
            PopIndex += 1
            Select Case M.Value
                Case "("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case ")"
                    Me.ItemsToArrayDelPos(PopIndex, Depth, M.Index)
                Case "IF("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "ABS("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "DATEDIFF("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "DAY("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "MONTH("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "YEAR("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "INT("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "HOUR("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "MINUTE("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "SECONDS("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "ISBLANK("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "NOT("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "TRIM("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "ISNUMBER("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "ISTEXT("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "MID("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
                Case "LEN("
                    Me.ItemsToArrayAddPos(PopIndex, Depth, M.Index)
            End Select
        Next

        ' Sorting by depth carries each token's position along with it, so the last entry is an
        ' opening token at the deepest level. Array.Sort is not stable. When several groups share
        ' that depth, any of them may come last, and each one is still innermost.
        Array.Sort(Value, Position)
        Dim OpenPos As Integer = Position.GetValue(Value.Length - 1)
        Dim ClosePos As Integer = -1
        Dim Count As Integer = 0
        For i As Integer = 0 To Value.Length - 1
            ' An opening token at depth d is stored as d, and its closing bracket as d - 1. An
            ' innermost group holds no other token, so the first entry after OpenPos with depth max
            ' - 1 is the bracket that closes the group at OpenPos.
            If ((Position.GetValue(i) > OpenPos) And (Value.GetValue(i) = Value.GetValue(Value.Length - 1) - 1)) Then
                If Count = 0 Then
                    ClosePos = Position.GetValue(i)
                    Count = Count + 1
                End If

                If ClosePos > Position.GetValue(i) Then
                    ClosePos = Position.GetValue(i)
                End If
            End If
        Next

        Position = Nothing
        Value = Nothing
        ReDim SplitCollectionBraces(1)
        ' Mid is 1-based while OpenPos is 0-based. Example: "(2+ABS(3))" has "(" at 0 with depth 1,
        ' "ABS(" at 3 with depth 2, ")" at 8 with depth 1 and ")" at 9 with depth 0. OpenPos is 3,
        ' ClosePos is 8, and Mid(Item, 4, 6) gives "ABS(3)". The position goes back as text in
        ' element 1.
        SplitCollectionBraces = New String() {Mid(Item, OpenPos + 1, ClosePos - OpenPos + 1), OpenPos}

    End Function

    ''' <summary>
    ''' Checks every operand of the group that is not a number, a date, the marker or an operator
    ''' against the available field names.
    ''' </summary>
    Private Function ValidOperandsCheck(ByVal Expr As String) As Boolean

        Dim NewExpr As String
        Dim SplittedByPatterns() As String 'arrays of the Available Patterns
        Dim PatternMatch As Boolean = True
        Dim c As Integer
        Dim AvailFieldIndx As Integer
        Dim OpCodeCol As ArrayList
        Dim b As Integer
        Dim ReturnVal As Boolean = True

        NewExpr = Expr.Trim
        SplittedByPatterns = Nothing
        OpCodeCol = New ArrayList
        PatternMatch = True

        ' Each operator becomes "+OpCode+" so that a single Split on "+" separates the operands.
        ' "+" is replaced first, so the markers inserted by later steps are not replaced again.
        OpCodeCol.Add("+")
        OpCodeCol.Add("-")
        OpCodeCol.Add("*")
        OpCodeCol.Add("/")
        OpCodeCol.Add("=")
        OpCodeCol.Add("<=")
        OpCodeCol.Add("=>")
        OpCodeCol.Add(">")
        OpCodeCol.Add("<")

        NewExpr = NewExpr.Replace("(", "")
        NewExpr = NewExpr.Replace(")", "")

        For c = 0 To OpCodeCol.Count - 1 Step 1
            If NewExpr.Contains(OpCodeCol(c)) Then
                NewExpr = NewExpr.Replace(OpCodeCol(c), "+OpCode+")

            End If
        Next

        ' Returns the list of string used to validate the Available Fields
        SplittedByPatterns = NewExpr.Split("+")

        If SplittedByPatterns IsNot Nothing Then

            For c = 0 To SplittedByPatterns.Length - 1 Step 1

                If Not SplittedByPatterns(c).Trim = "MMMatchedExp" And Not SplittedByPatterns(c).Trim = "OpCode" Then

                    ' Numbers and dates skip the field lookup.
                    If Not IsNumeric(SplittedByPatterns(c)) And Not IsDate(SplittedByPatterns(c)) Then

                        ' With an empty field list, no piece can set PatternMatch to False. A
                        ' field list of Nothing throws here, and ValidateItem catches it and
                        ' returns False.
                        For AvailFieldIndx = 0 To AvailFieldCol.Count - 1

                            If SplittedByPatterns(c).Trim = AvailFieldCol(AvailFieldIndx) Then
                                PatternMatch = True
                                Exit For
                            Else
                                PatternMatch = False
                            End If
                        Next
                    End If
                End If

            Next

        End If

        If PatternMatch Then
            ReturnVal = True
        Else
            ReturnVal = False

        End If
        Return ReturnVal

    End Function

    ''' <summary>
    ''' Cuts Item after the last bracket at which the depth returns to zero, counting from its
    ''' start. Example: "IF(A,B,C))+1" gives "IF(A,B,C)", because the extra ")" drives the depth
    ''' below zero. If the depth never returns to zero, only the first character is returned.
    ''' </summary>
    Private Function ExtractIf(ByVal Item As String) As String
        Dim PopIndex As Integer
        Dim MColl As MatchCollection
        Dim M As Match = Nothing
        Dim EndIndex As Integer
        PopIndex = 0
        EndIndex = 0
        MColl = Regex.Matches(Item, "[()]")
        For Each M In MColl
            Select Case M.Value
                Case "("
                    PopIndex = PopIndex + 1
                Case ")"
                    PopIndex = PopIndex - 1
                    If PopIndex = 0 Then
                        EndIndex = M.Index
                    End If
            End Select
        Next
        Return Mid(Item, 1, EndIndex + 1)
    End Function

    ''' <summary>
    ''' Called for ")". It lowers the depth before recording it, so a closing bracket is stored one
    ''' level below its opening token.
    ''' </summary>
    Private Sub ItemsToArrayDelPos(ByRef Index As Integer, ByRef PosIndex As Integer, ByRef MItemIndex As Integer)
        ReDim Preserve Position(Index)
        ReDim Preserve Value(Index)
        PosIndex = PosIndex - 1
        Position.SetValue(MItemIndex, Index)
        Value.SetValue(PosIndex, Index)
    End Sub
    ''' <summary>
    ''' Called for every opening token. It raises the depth before recording it, so the outermost
    ''' "(" is stored as 1. Index is the running token number and grows Position and Value by one
    ''' slot.
    ''' </summary>
    Private Sub ItemsToArrayAddPos(ByRef Index As Integer, ByRef PosIndex As Integer, ByRef MItemIndex As Integer)
        ReDim Preserve Position(Index)
        ReDim Preserve Value(Index)
        PosIndex = PosIndex + 1
        Position.SetValue(MItemIndex, Index)
        Value.SetValue(PosIndex, Index)
    End Sub
End Class
