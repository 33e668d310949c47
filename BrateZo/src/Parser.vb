' Wraps an arbitrary value so expressions can use overloaded operators and helper functions on it.
' Because the value is an Object, operators and shared functions resolve with late binding and
' check the runtime type. Dates and Integers get arithmetic, and other types throw. Comparison and
' concatenation defer entirely to Visual Basic's runtime conversion rules. The shared functions
' expose date parts, string length and slicing, numeric tests and absolute value.
Option Explicit On

Imports System.Math

Public Class Parser : Implements IDisposable

	Dim objParser As Object

	''' <summary>
	''' Each value is cast straight to DateInterval in DateDiff, so the numbers must stay equal to
	''' its members. For example, MO is 2, Month, and MM is 8, Minute.
	''' </summary>
	Public Enum Interval As Integer
		DD = 4
		MO = 2
		YY = 0
		HH = 7
		MM = 8
		SS = 9
	End Enum

	Public Sub New(ByVal Obj As Object)
		objParser = Obj
	End Sub

	Public Overrides Function ToString() As String
		Return objParser.ToString
	End Function

	'Arithmetic
	Public Shared Operator +(ByVal Obj1 As Parser, ByVal Obj2 As Integer) As Object
		If TypeOf Obj1.objParser Is Date Then
			Return DateAdd(DateInterval.Day, Obj2, CDate(Obj1.objParser))
		ElseIf TypeOf Obj1.objParser Is Integer Then
			Return Obj1.objParser + Obj2
		Else
			Throw New Exception("Invalid arguments")
		End If
	End Operator
	Public Shared Operator -(ByVal Obj1 As Parser, ByVal Obj2 As Integer) As Object
		If TypeOf Obj1.objParser Is Date Then
			' Subtraction is done by adding the negated day count.
			Return DateAdd(DateInterval.Day, Obj2 * -1, CDate(Obj1.objParser))
		ElseIf TypeOf Obj1.objParser Is Integer Then
			Return Obj1.objParser - Obj2
		Else
			Throw New Exception("Invalid arguments")
		End If

	End Operator
	Public Shared Operator /(ByVal Obj1 As Parser, ByVal Obj2 As Parser) As Object
		If TypeOf Obj1.objParser Is Integer And TypeOf Obj2.objParser Is Integer Then
			' Dividing two Integers this way yields a Double, so 7 / 2 gives 3.5 rather than 3.
			Return Obj1.objParser / Obj2.objParser
		Else
			Throw New Exception("Invalid arguments")
		End If
	End Operator
	Public Shared Operator *(ByVal Obj1 As Parser, ByVal Obj2 As Parser) As Object

		If TypeOf Obj1.objParser Is Integer And TypeOf Obj2.objParser Is Integer Then
			Return Obj1.objParser * Obj2.objParser
		Else
			Throw New Exception("Invalid arguments")
		End If
	End Operator

	'String
	Public Shared Operator &(ByVal Obj1 As Parser, ByVal Obj2 As Parser) As Object
		' No type check is made, so numbers and dates are concatenated through their string forms.
		Return Obj1.objParser & Obj2.objParser
	End Operator

	'Relational
	Public Shared Operator <(ByVal Obj1 As Parser, ByVal Obj2 As Parser) As Boolean
		' These comparisons use the wrapped values' runtime types. Mixing a string with a number
		' relies on Visual Basic's implicit conversion, which may throw.
		If Obj1.objParser < Obj2.objParser Then
			Return True
		Else
			Return False
		End If
	End Operator
	Public Shared Operator >(ByVal Obj1 As Parser, ByVal Obj2 As Parser) As Boolean
		If Obj1.objParser > Obj2.objParser Then
			Return True
		Else
			Return False
		End If
	End Operator
	Public Shared Operator <=(ByVal Obj1 As Parser, ByVal Obj2 As Parser) As Boolean
		If Obj1.objParser <= Obj2.objParser Then
			Return True
		Else
			Return False
		End If

	End Operator
	Public Shared Operator >=(ByVal Obj1 As Parser, ByVal Obj2 As Parser) As Boolean
		If Obj1.objParser >= Obj2.objParser Then
			Return True
		Else
			Return False
		End If
	End Operator

	'Date Time Functions
	Public Shared Function Today() As Object
		' Gives midnight of the current day, while DateTime below keeps the current time.
		Return Now.Date
	End Function
	Public Shared Function DateTime() As Object
		Return Now()
	End Function
	Public Shared Function DateDiff(ByVal Obj1 As DateTime, ByVal Obj2 As DateTime, ByVal Interval As Interval) As Object
		' The result is positive when Obj2 is later than Obj1.
		Return Microsoft.VisualBasic.DateDiff(CType(Interval, DateInterval), Obj1, Obj2)
	End Function
	Public Shared Function Day(ByVal Obj As DateTime) As Integer
		Return Obj.Day
	End Function
	Public Shared Function Month(ByVal Obj As DateTime) As Integer
		Return Obj.Month
	End Function
	Public Shared Function Year(ByVal Obj As DateTime) As Integer
		Return Obj.Year
	End Function
	Public Shared Function Hour(ByVal Obj As DateTime) As Integer
		Return Obj.Hour
	End Function
	Public Shared Function Minute(ByVal Obj As DateTime) As Integer
		Return Obj.Minute
	End Function
	Public Shared Function Second(ByVal Obj As DateTime) As Integer
		Return Obj.Second
	End Function

	'Data Types
	Public Shared Function IsNumber(ByVal Obj As Parser) As Boolean
		' IsNumeric also accepts numeric strings, so a wrapped "42" is both IsNumber and IsText.
		If IsNumeric(Obj.objParser) = True Then
			Return True
		Else
			Return False
		End If
	End Function
	Public Shared Function IsText(ByVal Obj As Parser) As Boolean
		If VarType(Obj.objParser) = VariantType.String Then
			Return True
		Else
			Return False
		End If
	End Function

	'String Functions
	Public Shared Function Length(ByVal Obj As Parser) As Integer
		' Measures the value's string form, so the integer 1234 gives 4.
		Return Obj.ToString.Length
	End Function
	Public Shared Function Mid(ByVal Obj As Parser, ByVal Start As Parser, ByVal Length As Parser) As Object
		If Length.objParser = -1 Then
		Else
			' Start is 1-based, so "ABCDEF" with Start 2 and Length 3 gives "BCD".
			Return Strings.Mid(CStr(Obj.objParser), CInt(Start.objParser), CInt(Length.objParser))
		End If
	End Function

	'Math Functions
	Public Shared Function numeric(ByVal Obj As Parser) As Object
		If IsNumeric(Obj.objParser) = True Then
			' Any numeric-looking value, including text like "3.5", is returned as a Double.
			Return CDbl(Obj.objParser)
		Else
			Throw New Exception("Invaid argument")
		End If
	End Function
	Public Shared Function ABS(ByVal Obj As Parser) As Object
		' The Math.Abs overload is picked at runtime from the wrapped value's type.
		Return Math.Abs(Obj.objParser)
	End Function
#Region " IDisposable Support "
	' Do not change or add Overridable to these methods.
	' Put cleanup code in Dispose(ByVal disposing As Boolean).
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' The flag stops repeated calls from doing work twice, though no cleanup exists yet.
		If Not Me.disposedValue Then
			If disposing Then
			End If
		End If
		Me.disposedValue = True
	End Sub


	Private disposedValue As Boolean = False        ' To detect redundant calls

#End Region
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
End Class
