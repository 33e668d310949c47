' Stands in for the MSScriptControl COM control (ProgId MSScriptControl.ScriptControl) and its interop
' names ScriptControl / ScriptControlClass: Eval of one VBScript expression (numbers, "strings", #dates#,
' ^ * / \ Mod + - & = <> < > <= >= Not And Or Xor, parentheses and VBScript functions), with VBScript's
' loose typing taken from the VB runtime's late-bound operators and functions.
Imports System.Globalization
Imports Microsoft.VisualBasic.CompilerServices

''' <summary>
''' The real ScriptControl interface has further members, among them AddCode, AddObject,
''' ExecuteStatement, Run, Reset and Timeout; this stub offers only Language, UseSafeSubset and
''' Eval.
''' </summary>
Public Interface ScriptControl
    Property Language As String
    Property UseSafeSubset As Boolean
    Function Eval(ByVal Expression As String) As Object
End Interface

<Runtime.InteropServices.ProgId("MSScriptControl.ScriptControl")>
Public Class ScriptControlClass
    Implements ScriptControl

    Public Property Language As String Implements ScriptControl.Language
    ''' <summary>
    ''' This stub stores the value but never reads it, unlike the real control, where True stops
    ''' scripts from creating objects that are not marked safe for scripting.
    ''' </summary>
    Public Property UseSafeSubset As Boolean Implements ScriptControl.UseSafeSubset

    ' VBScript names that the VB runtime spells otherwise.
    Private Shared ReadOnly Aliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"CInt", "ToInteger"}, {"CLng", "ToInteger"}, {"CDbl", "ToDouble"}, {"CSng", "ToSingle"}, {"CStr", "ToString"},
        {"CDate", "ToDate"}, {"CBool", "ToBoolean"}, {"CByte", "ToByte"}, {"CCur", "ToDecimal"},
        {"Sqr", "Sqrt"}, {"Sgn", "Sign"}, {"Atn", "Atan"}}
    Private Shared ReadOnly Libraries As Type() = {GetType(Strings), GetType(DateAndTime), GetType(Conversion),
        GetType(Information), GetType(Conversions), GetType(Math)}

    Private _Text As String
    Private _Pos As Integer

    Public Function Eval(ByVal Expression As String) As Object Implements ScriptControl.Eval
        ' The real control also runs JScript; this stub evaluates VBScript only and throws
        ' NotSupportedException for any other Language, an unset one included.
        If Not String.Equals(Language, "VBScript", StringComparison.OrdinalIgnoreCase) Then Throw New NotSupportedException("Language " & Language)
        _Text = Expression : _Pos = 0
        Dim Result As Object = ParseBinary(0)
        If Peek() <> "" Then Throw New InvalidOperationException("Expected end of statement at " & (_Pos + 1))
        Return Result
    End Function

    ' Operator levels, loosest first, as VBScript ranks them.
    Private Shared ReadOnly Levels As String()() = {
        New String() {"Xor"}, New String() {"Or"}, New String() {"And"}, Nothing,
        New String() {"=", "<>", "<=", ">=", "<", ">"}, New String() {"&"}, New String() {"+", "-"},
        New String() {"Mod"}, New String() {"\"}, New String() {"*", "/"}, Nothing, New String() {"^"}}

    Private Function ParseBinary(ByVal Level As Integer) As Object
        If Level = Levels.Length Then Return ParseOperand()
        If Levels(Level) Is Nothing Then ' Not (level 3) and unary minus (level 10)
            Dim Op As String = If(Level = 3, "Not", "-")
            If Accept(Op) Then Return If(Level = 3, Operators.NotObject(ParseBinary(Level)), Operators.NegateObject(ParseBinary(Level)))
            If Level = 10 AndAlso Accept("+") Then Return Operators.PlusObject(ParseBinary(Level))
            Return ParseBinary(Level + 1)
        End If
        Dim Left As Object = ParseBinary(Level + 1)
        Do
            Dim Op As String = Nothing
            For Each o As String In Levels(Level)
                If Accept(o) Then Op = o : Exit For
            Next
            If Op Is Nothing Then Return Left
            Left = Apply(Op, Left, ParseBinary(Level + 1))
        Loop
    End Function

    Private Shared Function Apply(ByVal Op As String, ByVal A As Object, ByVal B As Object) As Object
        Select Case Op.ToUpperInvariant()
            Case "XOR" : Return Operators.XorObject(A, B)
            Case "OR" : Return Operators.OrObject(A, B)
            Case "AND" : Return Operators.AndObject(A, B)
            Case "=" : Return Operators.CompareObjectEqual(A, B, False)
            Case "<>" : Return Operators.CompareObjectNotEqual(A, B, False)
            Case "<=" : Return Operators.CompareObjectLessEqual(A, B, False)
            Case ">=" : Return Operators.CompareObjectGreaterEqual(A, B, False)
            Case "<" : Return Operators.CompareObjectLess(A, B, False)
            Case ">" : Return Operators.CompareObjectGreater(A, B, False)
            Case "&" : Return Operators.ConcatenateObject(A, B)
            Case "+" : Return Operators.AddObject(A, B)
            Case "-" : Return Operators.SubtractObject(A, B)
            Case "MOD" : Return Operators.ModObject(A, B)
            Case "\" : Return Operators.IntDivideObject(A, B)
            Case "*" : Return Operators.MultiplyObject(A, B)
            Case "/" : If Operators.ConditionalCompareObjectEqual(B, 0, False) Then Throw New DivideByZeroException() Else Return Operators.DivideObject(A, B)
            Case Else : Return Operators.ExponentObject(A, B)
        End Select
    End Function

    Private Function ParseOperand() As Object
        Dim c As String = Peek()
        If c = "" Then Throw New InvalidOperationException("Expected expression")
        If Accept("(") Then
            Dim Inner As Object = ParseBinary(0)
            Expect(")")
            Return Inner
        End If
        If c = """" Then
            Dim sb As New Text.StringBuilder
            _Pos += 1
            Do
                If _Pos >= _Text.Length Then Throw New InvalidOperationException("Unterminated string constant")
                If _Text(_Pos) = """"c Then
                    If _Pos + 1 < _Text.Length AndAlso _Text(_Pos + 1) = """"c Then sb.Append(""""c) : _Pos += 2 : Continue Do
                    _Pos += 1 : Return sb.ToString()
                End If
                sb.Append(_Text(_Pos)) : _Pos += 1
            Loop
        End If
        If c = "#" Then
            Dim Close As Integer = _Text.IndexOf("#"c, _Pos + 1)
            If Close < 0 Then Throw New InvalidOperationException("Expected '#'")
            Dim D As Date = Conversions.ToDate(_Text.Substring(_Pos + 1, Close - _Pos - 1))
            _Pos = Close + 1
            Return D
        End If
        If Char.IsDigit(c(0)) OrElse c = "." Then
            Dim Start As Integer = _Pos
            While _Pos < _Text.Length AndAlso (Char.IsDigit(_Text(_Pos)) OrElse _Text(_Pos) = "."c)
                _Pos += 1
            End While
            If _Pos < _Text.Length AndAlso Char.ToUpperInvariant(_Text(_Pos)) = "E"c Then
                _Pos += 1
                If _Pos < _Text.Length AndAlso (_Text(_Pos) = "+"c OrElse _Text(_Pos) = "-"c) Then _Pos += 1
                While _Pos < _Text.Length AndAlso Char.IsDigit(_Text(_Pos))
                    _Pos += 1
                End While
            End If
            Dim N As Double = Double.Parse(_Text.Substring(Start, _Pos - Start), CultureInfo.InvariantCulture)
            If N = Math.Floor(N) AndAlso Math.Abs(N) <= Integer.MaxValue AndAlso _Text.IndexOfAny(".eE".ToCharArray(), Start, _Pos - Start) < 0 Then Return CInt(N)
            Return N
        End If
        Dim Name As String = ReadName()
        If Name = "" Then Throw New InvalidOperationException("Syntax error at " & (_Pos + 1))
        Dim Args As New List(Of Object)
        If Accept("(") AndAlso Not Accept(")") Then
            Do
                Args.Add(ParseBinary(0))
            Loop While Accept(",")
            Expect(")")
        End If
        Return CallFunction(Name, Args.ToArray())
    End Function

    Private Shared Function CallFunction(ByVal Name As String, ByVal Args As Object()) As Object
        Select Case Name.ToUpperInvariant()
            Case "TRUE" : Return True
            Case "FALSE" : Return False
            Case "EMPTY", "NOTHING" : Return Nothing
            Case "NULL" : Return DBNull.Value
            Case "DATE" : If Args.Length = 0 Then Return DateAndTime.Today
            Case "TIME" : If Args.Length = 0 Then Return New Date(DateAndTime.TimeOfDay.TimeOfDay.Ticks)
        End Select
        Dim Member As String = Name
        If Aliases.ContainsKey(Name) Then Member = Aliases(Name)
        For Each T As Type In Libraries
            If T.GetMember(Member, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.IgnoreCase).Length > 0 Then
                Return NewLateBinding.LateGet(Nothing, T, Member, Args, Nothing, Nothing, Nothing)
            End If
        Next
        If Args.Length > 0 Then Throw New MissingMemberException("Type mismatch: '" & Name & "'")
        Return Nothing ' an undeclared variable is Empty
    End Function

    Private Function ReadName() As String
        Dim Start As Integer = _Pos
        While _Pos < _Text.Length AndAlso (Char.IsLetterOrDigit(_Text(_Pos)) OrElse _Text(_Pos) = "_"c)
            _Pos += 1
        End While
        Return _Text.Substring(Start, _Pos - Start)
    End Function

    Private Function Peek() As String
        While _Pos < _Text.Length AndAlso Char.IsWhiteSpace(_Text(_Pos))
            _Pos += 1
        End While
        Return If(_Pos < _Text.Length, _Text(_Pos).ToString(), "")
    End Function

    ' Takes the operator or word Op at the current place; a word only when no letter follows it.
    Private Function Accept(ByVal Op As String) As Boolean
        Peek()
        If String.Compare(_Text, _Pos, Op, 0, Op.Length, StringComparison.OrdinalIgnoreCase) <> 0 Then Return False
        Dim After As Integer = _Pos + Op.Length
        If Char.IsLetter(Op(0)) AndAlso After < _Text.Length AndAlso (Char.IsLetterOrDigit(_Text(After)) OrElse _Text(After) = "_"c) Then Return False
        If (Op = "<" OrElse Op = ">") AndAlso After < _Text.Length AndAlso "=>".IndexOf(_Text(After)) >= 0 Then Return False
        _Pos = After
        Return True
    End Function

    Private Sub Expect(ByVal Op As String)
        If Not Accept(Op) Then Throw New InvalidOperationException("Expected '" & Op & "'")
    End Sub
End Class
