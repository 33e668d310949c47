Imports System
Imports System.Data
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
''' <summary>
''' Loads a generated assembly from the Security folder under the application base directory and
''' checks the licence values it exposes against today's date and this machine's Windows product ID.
''' The constructor picks a data helper by provider name and stores the connection string on it, but
''' Check_Serial_Key_Info does not use that helper. The machine side is built by reading the
''' registry ProductId, summing the character codes of all its characters, and picking four of its
''' characters. The assembly supplies the stored totals to compare against, and MM_MAX_USER_ALLOWED
''' is filled from it as a side effect of the check.
''' </summary>
Public Class CheckSecurity

	Private _Helper As Object
	Private _Provider As String
	Private disposedValue As Boolean = False
    ''' <summary>
    ''' Stays 0 until Check_Serial_Key_Info has read NOOF_USERS from the generated assembly.
    ''' </summary>
    Public MM_MAX_USER_ALLOWED As Integer
	''' <summary>
	''' A provider name other than "Oracle" or "SqlServer" leaves _Helper and _Provider unset.
	''' </summary>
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
    ''' Returns True only when today is inside the licensed day range and, for final-version
    ''' licences, the product ID matches. Any failed check returns False. An exception inside the
    ''' Try is swallowed and leaves the default False. LoadFrom sits outside the Try, so a missing
    ''' MSA.dll throws to the caller.
    ''' </summary>
    Public Function Check_Serial_Key_Info() As Boolean
        Dim objWorkClass As [Assembly]
        Dim obj As Object
        Dim Licence_Date As String
        Dim Exp_date As String
        Dim FinalVersion As Boolean
        Dim Args() As Object
        Dim Str_Mid_CharResCode As String
        Dim Int_SUM_ResCode As Integer
        Dim Int_SUM_ASCIIResCode As Integer
        Dim strServer_Machine_Responsecode As String

        objWorkClass = [Assembly].LoadFrom(AppDomain.CurrentDomain.BaseDirectory & "Security\MSA.dll")
        obj = New Object
        ' Both dates use the current culture's short pattern and are parsed back by CDate on the
        ' same culture. 1990-01-01 is the same epoch DecodeSerialKey uses for its day offsets.
        Licence_Date = Format(Now, System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
        Exp_date = Format(CDate("01/01/1990"), System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
        Str_Mid_CharResCode = ""
        strServer_Machine_Responsecode = GetServerProductID()
        Int_SUM_ResCode = SUM_ResponseCode(strServer_Machine_Responsecode)
        Try
            Dim str_Day_DateDiff As Integer
            Dim Lic_date As Integer
            Dim Exp_date1 As Integer

            ' Args is Nothing, so the parameterless constructor is used. The members below are
            ' read late-bound through Object.
            obj = objWorkClass.CreateInstance("MSA.Cls_MSA", False, BindingFlags.CreateInstance, Nothing, Args, Nothing, Nothing)

            Lic_date = obj.Lic_date
            Exp_date1 = obj.Exp_date
            FinalVersion = obj.FinalVersion
            Str_Mid_CharResCode = obj.ResCode_Mid_Char().ToString()
            Int_SUM_ASCIIResCode = obj.ResCode_ASCII_Sum().ToString()
            MM_MAX_USER_ALLOWED = obj.NOOF_USERS().ToString()
            strServer_Machine_Responsecode = Get_MidStr_ResponseCode(strServer_Machine_Responsecode)
            ' Days from 1990-01-01 to today. For example, on 1990-01-11 the result is 10.
            str_Day_DateDiff = DateDiff(DateInterval.Day, CDate(Exp_date), CDate(Licence_Date), _
       FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            ' Lic_date and Exp_date are day offsets from the same epoch. Together these two checks
            ' pass only while today lies between them, inclusive.
            If str_Day_DateDiff < Lic_date Then
                Check_Serial_Key_Info = False
                Exit Function
            End If
            If str_Day_DateDiff > Exp_date1 Then
                Check_Serial_Key_Info = False
                Exit Function
            End If
            ' Machine binding applies only to final-version licences. Otherwise any machine passes
            ' once the date range holds.
            If FinalVersion = True Then
                If String.Compare(strServer_Machine_Responsecode, Str_Mid_CharResCode) <> 0 Then
                    Check_Serial_Key_Info = False
                    Exit Function
                End If
                If Int_SUM_ASCIIResCode <> Int_SUM_ResCode Then
                    Check_Serial_Key_Info = False
                    Exit Function
                End If

            End If
            Check_Serial_Key_Info = True
        Catch ex As Exception
        Finally
            objWorkClass = Nothing
            obj = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns "" when the value is empty or cannot be read. A missing key makes RegKey Nothing,
    ''' and the resulting exception is caught here.
    ''' </summary>
    Private Function GetServerProductID() As String
        Try
            Dim strProductID As String
            Dim RegKey As Microsoft.Win32.RegistryKey

            RegKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows NT\CurrentVersion\")
            strProductID = RegKey.GetValue("ProductId")
            If strProductID <> "" Then
                GetServerProductID = strProductID
            Else
                GetServerProductID = ""
            End If
        Catch ex As Exception
            GetServerProductID = ""
        End Try
    End Function
    ''' <summary>
    ''' Takes character 17 followed by characters 21 to 23 (1-based), giving up to four characters.
    ''' Mid returns fewer characters, or none, when the text is shorter.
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
    ''' Asc returns a number that is stored as text, so IsNumeric is true for every character and
    ''' the loop sums all character codes. For example, "12" gives 49+50 = 99.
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

End Class
