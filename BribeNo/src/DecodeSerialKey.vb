Imports System
Imports System.Configuration
Imports Microsoft.VisualBasic
Imports System.Text
Imports System.Diagnostics
''' <summary>
''' Validates six hexadecimal key segments against a response code. When every cross-check holds, it
''' writes VB source describing the licence, compiles it into Security\MSA.dll through
''' Generate_MSA_dll, and verifies the result at once with CheckSecurity. Secret1 and Secret2 are
''' day offsets from 1990-01-01 for the licence and expiry dates. Secret3 holds a three-hex-digit
''' number and a type character. Secret4 to Secret6 are checksums tying these values to the response
''' code. Each stage runs only while Flag is still True and fills instance fields that
''' GenerateSourceCode reads afterwards. Failure text is placed in the shared StrError.
''' </summary>
Public Class DecodeSerialKey

	Private _Helper As Object
	Private _Provider As String
	''' <summary>
	''' Shared by all instances. DecodeKey sets it on each failure path and does not clear it on
	''' success.
	''' </summary>
	Public Shared StrError As String
	Private disposedValue As Boolean = False

	Private FinalVersion As Boolean = False
	Private StrDLLPath As String
	''' <summary>
	''' Epoch for every day offset in the key. It must stay the same as the date CheckSecurity
	''' measures from.
	''' </summary>
	Private StartDate As Date = CDate("01/01/1990")
    Private str_Mid_Responsecode As String

    Dim Str_write As String
    ''' <summary>
    ''' For type '7' keys this is fixed at 999. For type '9' keys it is derived from Secret3 and the
    ''' licence year.
    ''' </summary>
    Private step3_NOOF_USERS As Integer
    Private step3_LICDATE As String
    Private secret5_LICDATE As String
    Private step6_LICDATE As String
    Private Serial_FirstChar As Char
    Private Rnd As New System.Random()
    Private step4_Total As Integer 'Response code Check 
    Private step4_Total1 As Integer
    Private step4_Total2 As Integer


    Private Flag As Boolean = False
    Private step5_calc_value2 As Integer
    Private step5_Calc_value As Integer
    Private step6_TOTAL As String
    Private ExpDate As Date
    Private ExpDateDiff As Integer 'Days
    Private LicDate As Date
    Private LicDateDiff As Integer 'Days
    Private ObjEventLog As New EventLog


	Public Sub New(ByVal Provider As String, ByVal connection As String)
		Select Case Provider

			Case "Oracle"
				'MM_Oracle_DBConnection
				_Provider = "Oracle"
				_Helper = New MM_Oracle_DBConnection.OracleDataHelper()
				_Helper.ConnectionString = connection

			Case "SqlServer"
				_Provider = "SqlServer"
				_Helper = New ValtaNix.SQLDataHelper()
				_Helper.ConnectionString = connection

		End Select
	End Sub
    ''' <summary>
    ''' Returns True only when all key checks pass, the assembly compiles, and CheckSecurity accepts
    ''' it. Otherwise StrError holds the reason. An exception stores its message and returns the
    ''' default False.
    ''' </summary>
    Public Function DecodeKey(ByVal Secret1 As String, ByVal Secret2 As String, ByVal Secret3 As String, ByVal Secret4 As String, ByVal Secret5 As String, ByVal Secret6 As String, ByVal ResponseCode As String, ByVal diag As String) As Boolean
        Try
            diag = ""
            ' Secret1 is a hex day count from the epoch. For example, "A" gives 10 days, which is
            ' 1990-01-11, and LicDateDiff becomes 10.
            LicDate = DateAdd(DateInterval.Day, Convert.ToInt64(Secret1, 16), StartDate)
            diag = diag & "LicDate = " & LicDate.ToString()
            LicDateDiff = DateDiff("d", StartDate, LicDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            diag = diag & " LicDateDiff = " & LicDateDiff.ToString()
            ' The response-code substring must parse as an integer. If it does not, CInt throws
            ' and the Catch reports the error.
            step6_LICDATE = Convert.ToInt64(Secret6, 16) - CInt(Get_MidStr_ResponseCode(Trim(ResponseCode)))
            If Not (String.Compare(CStr(LicDateDiff), CStr(CInt(step6_LICDATE) = 0)) = -1) Then
                Flag = False
            Else
                Flag = True
            End If
            If Flag = True Then
                ExpDate = DateAdd(DateInterval.Day, Convert.ToInt64(Secret2, 16), StartDate)
                diag = diag & " ExpDate = " & ExpDate.ToString()

                'DateDiff
                ExpDateDiff = DateDiff("d", StartDate, ExpDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            Else
                Flag = False
            End If
            If Flag = True Then
                ' The fourth character of Secret3 selects the licence type, and any other value
                ' rejects the key.
                Serial_FirstChar = Mid(Secret3, 4, 1)
                If Serial_FirstChar = "7" Then
                    FinalVersion = False
                    If Not (String.Compare(Serial_FirstChar, "7") = 0) Then
                        Flag = False
                    End If
                    step3_NOOF_USERS = 999
                    ' For type '7' keys, the first three hex digits minus 999 must equal the
                    ' licence year. For example, year 2010 needs 3009, which is hex BC1.
                    step3_LICDATE = Convert.ToInt64(Mid(Secret3, 1, 3), 16) - step3_NOOF_USERS
                    If Not (Format(LicDate, "yyyy") = step3_LICDATE) Then
                        Flag = False
                    End If
                    
                ElseIf Serial_FirstChar = "9" Then

                    FinalVersion = True
                    If Not (String.Compare(Serial_FirstChar, "9") = 0) Then
                        Flag = False
                    End If
                    ' For type '9' keys, the user count is the three-hex-digit value minus the
                    ' licence year. For example, BE4 (3044) with year 2010 gives 34 users.
                    step3_NOOF_USERS = CInt(Convert.ToInt64(Mid(Secret3, 1, 3), 16)) - CInt(Format(LicDate, "yyyy"))
                    step3_LICDATE = Convert.ToInt64(Mid(Secret3, 1, 3), 16) - step3_NOOF_USERS
                    If Not (Format(LicDate, "yyyy") = step3_LICDATE) Then
                        Flag = False
                    End If
                Else
                    Flag = False
                End If
            End If
            If Flag = True Then
                ' Secret4 must equal licence days plus the response-code character sum plus expiry
                ' days. The first check subtracts the first two and compares the resulting date
                ' with ExpDate.
                step4_Total = Convert.ToInt64(Secret4, 16)
                step4_Total = step4_Total - (Me.SUM_ResponseCode(ResponseCode) + Convert.ToInt64(Secret1, 16))
                If Not (String.Compare(CStr(DateAdd(DateInterval.Day, step4_Total, StartDate)), CStr(ExpDate)) = 0) Then
                    Flag = False
                End If
                ' This recovers the character sum from Secret4. It is stored in the assembly as
                ' ResCode_ASCII_Sum, which CheckSecurity compares with the sum of this machine's
                ' product ID.
                step4_Total1 = Convert.ToInt64(Secret4, 16) - (ExpDateDiff + Convert.ToInt64(Secret1, 16))
                If Not (String.Compare(CStr(Me.SUM_ResponseCode(ResponseCode)), CStr(step4_Total1)) = 0) Then
                    Flag = False
                End If

            End If
            If (Flag = True) Then
                If (Serial_FirstChar = "7") Then
                    ' Secret5 must equal Secret1 + 2 × expiry days + the Secret3 number + users −
                    ' Secret4. The second check then re-derives the user count from that total.
                    ' Both licence types use the same formula.
                    step5_Calc_value = Convert.ToInt64(Secret1, 16) + ExpDateDiff * 2 + Convert.ToInt64(Mid(Secret3, 1, 3), 16) + step3_NOOF_USERS - Convert.ToInt64(Secret4, 16)
                    If (step5_Calc_value <> Convert.ToInt64(Secret5, 16)) Then
                        Flag = False
                    End If
                    step5_calc_value2 = (step5_Calc_value + Convert.ToInt64(Secret4, 16)) - (Convert.ToInt64(Mid(Secret3, 1, 3), 16) + Convert.ToInt64(Secret1, 16) + ExpDateDiff * 2)
                    If step3_NOOF_USERS <> step5_calc_value2 Then
                        Flag = False
                    End If
                ElseIf (Serial_FirstChar = "9") Then
                    step5_Calc_value = Convert.ToInt64(Secret1, 16) + ExpDateDiff * 2 + Convert.ToInt64(Mid(Secret3, 1, 3), 16) + step3_NOOF_USERS - Convert.ToInt64(Secret4, 16)
                    If (step5_Calc_value <> Convert.ToInt64(Secret5, 16)) Then
                        Flag = False
                    End If
                    step5_calc_value2 = (step5_Calc_value + Convert.ToInt64(Secret4, 16)) - (Convert.ToInt64(Mid(Secret3, 1, 3), 16) + Convert.ToInt64(Secret1, 16) + ExpDateDiff * 2)
                    If step3_NOOF_USERS <> step5_calc_value2 Then
                        Flag = False
                    End If
                Else
                    Flag = False
                End If
            End If

            If Flag = True Then
                ' Secret6 minus the licence days must equal the four response-code characters read
                ' as a number. For example, "1234" with LicDateDiff 10 needs 1244, which is hex
                ' 4DC. The result becomes ResCode_Mid_Char.
                step6_TOTAL = Convert.ToInt64(Secret6, 16)
                str_Mid_Responsecode = Get_MidStr_ResponseCode(Trim(ResponseCode))
                step6_TOTAL = CInt(step6_TOTAL) - LicDateDiff
                If step6_TOTAL <> CInt(Get_MidStr_ResponseCode(Trim(ResponseCode))) Then
                    Flag = False
                End If
            End If

            If Flag = True Then
                ' A new assembly is generated only when no MSA.dll exists, so the old file must be
                ' removed before a key can be reinstalled.
                If System.IO.File.Exists(AppDomain.CurrentDomain.BaseDirectory & "Security\MSA.dll") Then
                    StrError = "Please close Orbisoft application and delete the file MSA.dll from " & AppDomain.CurrentDomain.BaseDirectory & "Security"
                    Return False
                Else
                    Dim StrCode As String
                    Dim ObjGenerate_MSA_dll As Generate_MSA_dll
                    ' The generated class takes its values from the instance fields filled by the
                    ' checks above.
                    StrCode = GenerateSourceCode(LicDate, ExpDate, step3_NOOF_USERS, step4_Total1, CInt(step6_TOTAL))
                    ObjGenerate_MSA_dll = New Generate_MSA_dll(ConfigurationSettings.AppSettings("Provider"), ConfigurationSettings.AppSettings("ConnectionString"))
                    If (ObjGenerate_MSA_dll.ComPile(StrCode) = True) Then
                        ' This reads the assembly just compiled. It therefore fails when today is
                        ' outside the licensed range, or when a type '9' key was issued for a
                        ' response code that does not match this machine's product ID.
                        Dim objCheckSecurity As New CheckSecurity(ConfigurationSettings.AppSettings("Provider"), ConfigurationSettings.AppSettings("ConnectionString"))
                        If objCheckSecurity.Check_Serial_Key_Info() Then
                            Return True
                        Else
                            StrError = "Your Orbisoft license has been expired.Please contact Kestrel Labs support."
                            Return False
                        End If
                    Else
                        StrError = "Error occured in Orbisoft license installation - Location not found."
                        Return False
                    End If
                End If
            Else
                StrError = "The key you have entered is not valid. Please enter a valid key."
                Return False
            End If
        Catch ex As Exception

            StrError = "ERROR - " & ex.Message.ToString()
        End Try
    End Function
    ''' <summary>
    ''' The extraction must stay identical to the one in CheckSecurity, or the stored value will not
    ''' match at verification time.
    ''' </summary>
    Private Function Get_MidStr_ResponseCode(ByVal Licensetext As String) As String
        Try
            Dim Strmid As String
            Strmid = Mid(Licensetext, 17, 1)
            Strmid = Strmid & Mid(Licensetext, 21, 3)
            Return Strmid
        Catch ex As Exception
            Get_MidStr_ResponseCode = ""
        End Try
    End Function
    ''' <summary>
    ''' This must sum exactly as CheckSecurity does, because the two totals are compared.
    ''' </summary>
    Private Function SUM_ResponseCode(ByVal Licensetext As String) As Integer
        Dim TotKeyLength As Integer
        Dim CharAsciiCode As String
        Dim i As Integer
        Dim RetVal As Integer

        TotKeyLength = Licensetext.Length
        RetVal = 0
        i = 0
        Try
            Do While (TotKeyLength <> i)
                CharAsciiCode = Asc(Mid(Licensetext, i + 1, 1))
                If (IsNumeric(CharAsciiCode)) Then
                    RetVal = RetVal + CInt(CharAsciiCode)
                End If
                i = i + 1
            Loop
            SUM_ResponseCode = RetVal

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Emits class MSA.Cls_MSA with shared fields whose names CheckSecurity reads late-bound.
    ''' Renaming any field here breaks that check. FinalVersion concatenates as True or False, which
    ''' is a valid VB literal.
    ''' </summary>
    Private Function GenerateSourceCode(ByVal LicDate As String, _
                                          ByVal ExpDate As String, _
                                          ByVal NoofUsers As Integer, _
                                          ByVal ASCII_SumResCode As Integer, _
                                          ByVal MidResCode As Integer) As String
        Dim Str As New System.Text.StringBuilder("")
        Try
            Str.Append("Imports System" & vbCrLf)
            Str.Append("Namespace MSA" & vbCrLf)
            Str.Append("Public Class Cls_MSA" & vbCrLf)

            ' Each value becomes a literal. For example, an expiry 7300 days after the epoch emits
            ' "Exp_date as integer = 7300".
            Str.Append("Public shared  Exp_date as integer = " & ExpDateDiff & vbCrLf)
            Str.Append("Public shared  Lic_date as integer = " & LicDateDiff & vbCrLf)
            Str.Append("Public shared  NOOF_USERS as Integer =" & NoofUsers & vbCrLf)
            Str.Append("Public shared  ResCode_ASCII_Sum as Integer =" & step4_Total1 & vbCrLf)
            Str.Append("Public shared  ResCode_Mid_Char as Integer= " & step6_TOTAL & vbCrLf)
            Str.Append("Public shared  FinalVersion as boolean= " & FinalVersion & vbCrLf)
            Str.Append("End Class" & vbCrLf)
            Str.Append("End Namespace" & vbCrLf)
            Return Str.ToString
        Catch ex As Exception
            Return ""
        End Try


    End Function

End Class
