' Replaces date placeholders in SQL text with day/month/year values, writes stored documents to
' temp files, mails alert text, loads settings from the registry, and reads spreadsheet ranges and
' project task tables into DataTables. ReadSetting_FromRegistery fills MM_ReadServiceSetting. The
' mail and document routines read its host, port, connection and temp folder values, so it has to
' run first. Get_XL_Range_Columns resets the shared Ret_Tab, then CreateDataTable adds its columns
' and ImportXL copies rows into it by position, and the copy depends on that order. Get_Mpp_data
' works the same way on the shared MyTable and ArrColList fields.
Option Strict Off
Option Explicit On 

Imports MM_Document.Document
Imports System.Data.SqlClient
Imports MM_CommonFunctions.CommonFunctions
Imports BrateZo.ReRowCalculationUpTree

Imports System.Windows
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.IO
Imports System.Threading
Imports System.Data.OleDb

Partial Public Class MMService
    Inherits System.ServiceProcess.ServiceBase


    ''' <summary>
    ''' Adds the seconds to midnight and prints only the time of day, so 3725 gives "01:02:05". A
    ''' full day or more wraps: 90000 gives "01:00:00" because the day part is not shown.
    ''' </summary>
    Private Function SecondsToTime(ByVal dSeconds As Double) As String
        Return Format(DateAdd("s", dSeconds, "00:00:00"), "HH:mm:ss")
    End Function

    ''' <summary>
    ''' Each branch replaces one placeholder, then the others through the recursive call. Dates are
    ''' built as day/month/year text. An empty string, or one without "@", is returned unchanged.
    ''' </summary>
    Public Function ChkSqlStrForMicro(ByVal SqlStr As String) As String
        ' Replace acts on every copy of a token, so each pass removes one token kind completely.
        ' The recursion ends after at most one call per token kind plus a final call that finds no
        ' "@". If an "@" remains that is none of the eight tokens, the result is the text FALSE,
        ' even when earlier tokens were already replaced.
        If SqlStr.Length > 0 Then
            If SqlStr.LastIndexOf("@") <> -1 Then
                If SqlStr.LastIndexOf("@SYEAR@") <> -1 Then ' Start Year
                    Dim SDate As String = "01/01"
                    Dim SYear As String = Now.Year
                    Dim Start As String
                    ' The year comes from an implicit Integer-to-String conversion, so the token
                    ' becomes "01/01/" plus the four-digit current year. The "@EYEAR@" branch does
                    ' the same with "31/12/".
                    Start = SDate + "/" + SYear
                    SqlStr = SqlStr.Replace("@SYEAR@", Start)
                    SqlStr = ChkSqlStrForMicro(SqlStr)
                    Return SqlStr
                ElseIf SqlStr.LastIndexOf("@EYEAR@") <> -1 Then 'End Year
                    Dim SDate As String = "31/12"
                    Dim SYear As String = Now.Year
                    Dim Start As String
                    Start = SDate + "/" + SYear
                    SqlStr = SqlStr.Replace("@EYEAR@", Start)
                    SqlStr = ChkSqlStrForMicro(SqlStr)
                    Return SqlStr
                ElseIf SqlStr.LastIndexOf("@SMONTH@") <> -1 Then 'Start Month
                    Dim SDate As String = "01"
                    ' Now.Month is not zero-padded, so in March the start-of-month text is "01/3/"
                    ' plus the year, while the year tokens have two-digit day and month.
                    Dim SMonth As String = Now.Month
                    Dim SYear As String = Now.Year
                    Dim Start As String
                    Start = SDate + "/" + SMonth + "/" + SYear
                    SqlStr = SqlStr.Replace("@SMONTH@", Start)
                    SqlStr = ChkSqlStrForMicro(SqlStr)
                    Return SqlStr
                ElseIf SqlStr.LastIndexOf("@EMONTH@") <> -1 Then 'End Month
                    Dim EDate As String
                    Dim EMonth As String = Now.Month
                    Dim EYear As String = Now.Year
                    Dim Ending As String
                    ' LastDayOfMonth gives the day count of the current month, which is also its
                    ' last day number, for example "30" in April or "29" in a leap-year February.
                    EDate = LastDayOfMonth()
                    Ending = EDate + "/" + EMonth + "/" + EYear
                    SqlStr = SqlStr.Replace("@EMONTH@", Ending)
                    SqlStr = ChkSqlStrForMicro(SqlStr)
                    Return SqlStr
                ElseIf SqlStr.LastIndexOf("@SQUARTER@") <> -1 Then  'Start Quarter
                    Dim SQuarter As String
                    SQuarter = FirstDayOfQuarter(Now)
                    ' FirstDayOfQuarter returns a Date at midnight, and Visual Basic converts a
                    ' midnight Date to date-only text in the current culture's short format. Under
                    ' a month/day/year culture with "/" separators, swapping parts 0 and 1 gives
                    ' day/month/year, so a quarter starting in April turns "4/1/yyyy" into
                    ' "1/4/yyyy". The split must give at least three parts or the indexing throws.
                    Dim arrSQuarter As Array = SQuarter.Split("/")
                    Dim SQuarterDate As String = arrSQuarter(1) & "/" & arrSQuarter(0) & "/" & arrSQuarter(2)
                    SqlStr = SqlStr.Replace("@SQUARTER@", SQuarterDate)
                    SqlStr = ChkSqlStrForMicro(SqlStr)
                    Return SqlStr
                ElseIf SqlStr.LastIndexOf("@EQUARTER@") <> -1 Then 'End Quarter
                    Dim EQuarter As String
                    EQuarter = LastDayOfQuarter(Now)
                    ' Same swap as the start-of-quarter branch, applied to the quarter's last day,
                    ' so "6/30/yyyy" becomes "30/6/yyyy".
                    Dim arrEQuarter As Array = EQuarter.Split("/")
                    Dim EQuarterDate As String = arrEQuarter(1) & "/" & arrEQuarter(0) & "/" & arrEQuarter(2)
                    SqlStr = SqlStr.Replace("@EQUARTER@", EQuarterDate)
                    SqlStr = ChkSqlStrForMicro(SqlStr)
                    Return SqlStr
                ElseIf SqlStr.LastIndexOf("@SWEEK@") <> -1 Then 'Start Week 
                    Dim WeekSDate As String
                    WeekSDate = GetStartAndEndDatesOfCurrentWeeK("S")
                    ' The week helper already returns text made from a midnight Date, so the same
                    ' three-part swap applies.
                    Dim arrWeekSDate As Array = WeekSDate.Split("/")
                    Dim WeekSDated As String = arrWeekSDate(1) & "/" & arrWeekSDate(0) & "/" & arrWeekSDate(2)
                    SqlStr = SqlStr.Replace("@SWEEK@", WeekSDated)
                    SqlStr = ChkSqlStrForMicro(SqlStr)
                    Return SqlStr
                ElseIf SqlStr.LastIndexOf("@EWEEK@") <> -1 Then 'End Week
                    Dim WeekEDate As String
                    WeekEDate = GetStartAndEndDatesOfCurrentWeeK("E")
                    Dim arrWeekEDated As Array = WeekEDate.Split("/")
                    Dim WeekEDated As String = arrWeekEDated(1) & "/" & arrWeekEDated(0) & "/" & arrWeekEDated(2)
                    SqlStr = SqlStr.Replace("@EWEEK@", WeekEDated)
                    SqlStr = ChkSqlStrForMicro(SqlStr)
                    Return SqlStr
                Else
                    Return "FALSE"
                End If
            Else
                Return SqlStr
            End If
        End If

        Return SqlStr
    End Function

    ''' <summary>
    ''' Uses the current year and month, and the Integer result becomes a String through implicit
    ''' conversion.
    ''' </summary>
    Friend Function LastDayOfMonth() As String
        Dim ThisInst As DateTime
        ThisInst = Now
        Return DateTime.DaysInMonth(ThisInst.Year, Now.Month)
    End Function

    Public Function FirstDayOfQuarter(ByVal DateIn As Date) As Date
        ' Integer division maps months 1–3, 4–6, 7–9 and 10–12 to quarters 1–4. For August, (8 -
        ' 1) \ 3 + 1 = 3, and 3 * 3 - 2 = 7 gives the first of July.
        Dim Quarter As Integer = (Month(DateIn) - 1) \ 3 + 1
        Return DateSerial(Year(DateIn), 3 * Quarter - 2, 1)
    End Function

    Public Function LastDayOfQuarter(ByVal DateIn As Date) As Date
        Dim Quarter As Integer = (Month(DateIn) - 1) \ 3 + 1
        ' DateSerial with day 0 rolls back to the last day of the previous month, so quarter 3
        ' asks for month 10, day 0 and gets 30 September. For quarter 4, month 13 rolls into
        ' January of the next year, and day 0 lands on 31 December of DateIn's year.
        Return DateSerial(Year(DateIn), 3 * Quarter + 1, 0)
    End Function

    Private Function GetStartAndEndDatesOfCurrentWeeK(ByVal Dtype As String) As String

        ' The offset counts back to the Monday of the current week. On Wednesday it is -2, so the
        ' start is two days back and the end is 6 + (-2) = 4 days ahead, the Sunday. Sunday takes
        ' -6 and so counts as the last day of the week that began six days earlier.
        Dim DiffFromToday As Double = 0.0

        Select Case Today.DayOfWeek

            Case DayOfWeek.Monday
                DiffFromToday = 0.0

            Case DayOfWeek.Tuesday
                DiffFromToday = -1.0

            Case DayOfWeek.Wednesday
                DiffFromToday = -2.0

            Case DayOfWeek.Thursday
                DiffFromToday = -3.0

            Case DayOfWeek.Friday
                DiffFromToday = -4.0

            Case DayOfWeek.Saturday
                DiffFromToday = -5.0

            Case DayOfWeek.Sunday
                DiffFromToday = -6.0
        End Select


        ' Any Dtype other than "S" returns the end date. The Date result becomes text by implicit
        ' conversion, and since Today has no time part, the text holds only the date.
        If Dtype = "S" Then
            ' Following code computes date for start of week with monday as the starting day of week  
            Return DateAdd(DateInterval.Day, DiffFromToday, Today)
        Else
            ' Following code computes date for end of week with sunday as the last day of week        
            Return DateAdd(DateInterval.Day, 6.0 + DiffFromToday, Today)
        End If

    End Function

    ''' <summary>
    ''' USER_ID must be numeric text because every lookup goes through CInt. There is no Try here,
    ''' so a conversion or lookup failure goes up to the caller.
    ''' </summary>
    Private Sub ErrorsOnExtDataRefresh(ByVal Table_NO As Integer, ByVal USER_ID As String)
        Dim USER_MAILID As String = ""
        Dim Err_Msg As String = ""
        Dim body As String = ""
        Dim objMail As MM_Mail.Mail
        Dim EventDate1 As DateTime = Now

        ' Get_MM_Alerts is called twice, once for the test and once for the value. If it returns
        ' Nothing, Err_Msg stays empty and the mail is still sent with empty text.
        If Not IsNothing(objCommonFunc.Get_MM_Alerts(CInt(USER_ID))) Then
            Err_Msg = objCommonFunc.Get_MM_Alerts(CInt(USER_ID))
        End If

        ' Only a flag of exactly "N" stops the mail. Any other value, including an empty one, goes
        ' on to look up the address.
        If objPesudoTab.GetUser_Active(CInt(USER_ID)) <> "N" Then
            USER_MAILID = objPesudoTab.GetEmail(CInt(USER_ID))
            If USER_MAILID = "" Then
                Exit Sub
            End If
            Dim SendToCSV As String = objPesudoTab.GetEmail(CInt(USER_ID)).ToString
            ' The stored address may hold several recipients separated by ";", and each becomes
            ' its own entry. Err_Msg fills two argument positions of the send call, and host,
            ' sender and port come from MM_ReadServiceSetting.
            Dim SendTo() As String = SendToCSV.Split(";")
            objMail = New MM_Mail.Mail
            objMail.SendMailToMultipleReceipent(MM_ReadServiceSetting.Service_SMPT_HOST, MM_ReadServiceSetting.Service_AdminMailID, SendTo, Nothing, Err_Msg, Err_Msg, Nothing, MM_ReadServiceSetting.Service_SMTP_PORT)
        End If
    End Sub

    ''' <summary>
    ''' Writes a stored document's bytes to the temp folder and returns the new path. It returns ""
    ''' when the submitted name is empty, when GET_DOC_BLOB gives Nothing, or when any step throws,
    ''' so callers cannot tell these cases apart.
    ''' </summary>
    Private Function CreateAndSaveFile(ByVal DocNo As Integer) As String

        Dim b As Byte()
        Dim retTable As DataTable
        Dim ServerFileName As String
        Dim TempfileName As String = ""
        Dim Fstream As FileStream
        Dim bWriter As BinaryWriter
        Dim i As Integer

        Try
            ' A new document object is built on each call from the provider and connection values
            ' read from the registry.
            ObjDocument = New MM_Document.Document(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
            retTable = ObjDocument.GET_DOC_BLOB(DocNo)
            ServerFileName = ObjDocument.GetSubmittedFileName(DocNo)

            If ServerFileName <> "" Then
                If retTable IsNot Nothing Then
                    ' Mid is 1-based and LastIndexOf is 0-based, so the +2 starts just after the
                    ' last "\" or "/". With neither the whole name is kept. The Rnd() prefix keeps names
                    ' from different documents apart.
                    TempfileName = MM_ReadServiceSetting.Service_TempFolder & "\" & Rnd() & Mid(ServerFileName, ServerFileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 2)
                    ' An existing file with the same name is removed first because
                    ' FileMode.CreateNew below throws if the file already exists.
                    If System.IO.File.Exists(TempfileName) = True Then
                        System.IO.File.Delete(TempfileName)
                    End If
                    ' The bytes come from column index 1 of the first row. An empty table throws
                    ' here, and the Catch turns that into "".
                    b = retTable.Rows(0)(1)
                    Fstream = New FileStream(TempfileName, FileMode.CreateNew, FileAccess.ReadWrite)
                    bWriter = New BinaryWriter(Fstream)
                    ' Writes one byte at a time. Closing the writer flushes it and also closes the
                    ' underlying stream.
                    For i = 0 To b.Length - 1
                        bWriter.Write(b(i))
                    Next
                    bWriter.Close()
                    Fstream.Close()
                    Fstream.Dispose()
                End If
                Return TempfileName
            Else
                Return ""
            End If
        Catch ex As Exception
            EventLog.WriteEntry("Error occured in the CreateAndSaveFile....." & "Exception message is " & ex.Message & " in Lanmetec Service")
            Return ""
        End Try


    End Function

    ''' <summary>
    ''' Reads a cell range from Sheet1 through the Jet OLE DB provider and appends every row to
    ''' Ret_Tab by column position. Ret_Tab must already have at least as many columns as the range
    ''' returns, or the copy throws and False is returned. Cell is an address without "$", so
    ''' "B2:D9" gives the query target "[sheet1$B2:D9]".
    ''' </summary>
    Private Function ImportXL(ByVal FilePath As String, ByVal Cell As String) As Boolean
        Dim Conn_Excel As New OleDb.OleDbConnection
        Dim DA_Excel As New OleDb.OleDbDataAdapter
        Dim MYTab As New DataTable
        Try

            ' No HDR setting is given, so the provider's default applies and the range's first row
            ' is read as column headers rather than data.
            Conn_Excel = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;data source=" + FilePath + "; Extended Properties=Excel 8.0 ")
            Conn_Excel.Open()
            DA_Excel = New OleDb.OleDbDataAdapter("select * from [sheet1$" & Cell & "]", Conn_Excel)
            DA_Excel.Fill(MYTab)

            Dim dr As DataRow
            Dim Newrow As DataRow
            For Each dr In MYTab.Rows
                Newrow = Ret_Tab.NewRow
                Dim i As Integer
                For i = 0 To MYTab.Columns.Count - 1
                    Newrow(i) = dr(i)
                Next
                Ret_Tab.Rows.Add(Newrow)
            Next
            Return True

        Catch ex As Exception
            EventLog.WriteEntry("Exeption Raised in the ImportXL ... Exception Message is " & ex.Message & " in Lanmetec Service")
            Return False
        Finally
            ' The connection is closed whether or not the read succeeded. The adapter was created
            ' with New at its declaration, so Dispose always has an object.
            If Not (IsNothing(Conn_Excel)) Then
                Conn_Excel.Close()
            End If
            DA_Excel.Dispose()

        End Try
    End Function
    ''' <summary>
    ''' Every comma-separated entry becomes its own String column. ",B,C,AA" gives columns B, C
    ''' and AA.
    ''' </summary>
    Private Sub CreateDataTable(ByVal ColStr As String)

        Try
            Dim ch_char As String
            Dim i As Integer
            Dim Tab_Col As DataColumn

            ' Split keeps empty entries, such as the one before a leading comma, and the check
            ' below skips them.
            For Each ch_char In ColStr.Split(","c)

                ' A repeated name makes Columns.Add throw. The error is logged and the
                ' remaining names are not added.
                If ch_char <> "" Then
                    Tab_Col = New DataColumn

                    Tab_Col.DataType = System.Type.GetType("System.String")
                    Tab_Col.ColumnName = ch_char
                    Ret_Tab.Columns.Add(Tab_Col)
                End If

            Next

        Catch ex As Exception
            EventLog.WriteEntry("Exection raised in CreateDataTable... Exception Message " & ex.Message & " in Lanmetec Service")
        End Try
    End Sub

    ''' <summary>
    ''' Finds a defined name in the workbook through Excel automation and turns its columns into
    ''' letters. It builds Ret_Tab with one String column per letter, closes Excel, and lets
    ''' ImportXL fill the rows. The result is Nothing when the workbook has no names, the named
    ''' range has no columns, the import fails, or anything throws.
    ''' </summary>
    Private Function Get_XL_Range_Columns(ByVal FileName As String, ByVal RangeName As String) As DataTable
        Dim c_myarr_RangeCol As New ArrayList
        Dim ColumnStr As String = ""
        Dim Rowindex As Integer
        Dim RangeEle As Excel.Range
        Dim k As Integer
        Dim Quotient As Integer
        Dim Rem_value As Integer
        Dim ColOffset As Integer
        Dim cell_ele As String
        Dim ExlApp As Excel.Application = Nothing
        Dim WkBk As Excel.Workbook = Nothing
        Dim Wksht As Excel.Worksheet
        Try
            ExlApp = New Excel.ApplicationClass
            ExlApp.Visible = True
            WkBk = ExlApp.Workbooks.Open(FileName)
            Wksht = CType(WkBk.Worksheets.Item("Sheet1"), Excel.Worksheet)
            ' Address gives the absolute form, such as "$B$2:$D$9", and removing the "$" signs
            ' leaves "B2:D9" for the ImportXL query. A name that Range cannot resolve throws here
            ' and ends in the Catch.
            cell_ele = CType(Wksht.Range(RangeName), Excel.Range).Address()

            'remove $ sign from the  range
            cell_ele = cell_ele.Replace("$", "")


            If WkBk.Names.Count = 0 Then
                EventLog.WriteEntry("Error: No name ranges in this excel file = " & FileName & " in Lanmetec service")
                WkBk.Close()
                ExlApp.Quit()
                Return Nothing
            End If

            For Rowindex = 0 To WkBk.Names.Count - 1
                ' Excel's Names collection is 1-based, hence Rowindex + 1. String.Compare without
                ' options is case-sensitive, so the case must match. If RangeName is a plain
                ' address rather than a defined name, nothing matches, ColumnStr stays empty and
                ' Ret_Tab gets no columns.
                If String.Compare(WkBk.Names.Item(Rowindex + 1).Name, RangeName) = 0 Then
                    RangeEle = WkBk.Names.Item(Rowindex + 1).RefersToRange
                    If RangeEle.Columns.Count = 0 Then
                        EventLog.WriteEntry("Error: No Columns has been defined in this range for excel file = " & FileName & " in Lanmetec service")
                        WkBk.Close()
                        ExlApp.Quit()
                        Return Nothing
                    End If

                    ' Column is 1-based, so ColOffset is the 0-based index of the range's first
                    ' column.
                    ColOffset = RangeEle.Column - 1

                    For k = 0 To RangeEle.Columns.Count - 1
                        ' Indices above 25 take two letters. Index 27 gives Quotient 1 and
                        ' remainder 1, so Chr(65) & Chr(66) = "AB", and index 26 gives "AA"; this
                        ' form reaches up to index 701, "ZZ". Each letter is preceded by a comma,
                        ' so ColumnStr looks like ",B,C,D".
                        If ColOffset + k > 25 Then
                            Quotient = Math.DivRem(ColOffset + k, 26, Rem_value)
                            ColumnStr = ColumnStr & "," & Chr(65 + Quotient - 1) & "" & Chr(Rem_value + 65)
                        Else
                            ColumnStr = ColumnStr & "," & Chr(65 + ColOffset + k)
                        End If
                    Next

                End If
            Next

            ' Ret_Tab is replaced before CreateDataTable adds columns and ImportXL adds rows. Both
            ' work on this shared field, so the order matters.
            Ret_Tab = New DataTable
            CreateDataTable(ColumnStr)
            WkBk.Close()
            ' Excel is closed before ImportXL opens the same file through OLE DB.
            ExlApp.Quit()
            If ImportXL(FileName, cell_ele) = True Then
                Return Ret_Tab
            Else
                WkBk.Close()
                ExlApp.Quit()
                Return Nothing
            End If

        Catch ex As Exception
            EventLog.WriteEntry("Exception raised in the GET_XL_RANGE_COLUMNS ...." & ex.Message & " in Lanmetec Service")
            ' Each cleanup call has its own Try, so a failing Close does not stop Quit from
            ' running.
            Try
                If WkBk IsNot Nothing Then WkBk.Close()
            Catch
            End Try
            Try
                If ExlApp IsNot Nothing Then ExlApp.Quit()
            Catch
            End Try
            Return Nothing
        Finally
            Wksht = Nothing
            WkBk = Nothing
            ExlApp = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads settings from two keys under HKEY_LOCAL_MACHINE into MM_ReadServiceSetting. There is
    ''' no Catch, so a missing key or value throws to the caller after the Finally closes whichever
    ''' keys opened. A missing key makes OpenSubKey return Nothing, and a missing value makes
    ''' GetValue return Nothing before ToString.
    ''' </summary>
    Private Sub ReadSetting_FromRegistery()
        Dim SQL_DATABASE As String
        Dim SQL_PASSWORD As String
        Dim SQL_SERVER As String
        Dim SQL_USERNAME As String
        Dim oReg As Microsoft.Win32.RegistryKey
        Dim oReg_Smtp As Microsoft.Win32.RegistryKey

        Try
        oReg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\ValriVan\Lanmetec")
        oReg_Smtp = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\ValriVan\Lanmetec\SMTP")

        ' SLEEP_TIME is stored in seconds and kept in milliseconds, so 30 becomes 30000.
        MM_ReadServiceSetting.Service_SleepTime = CDbl(oReg.GetValue("SLEEP_TIME").ToString()) * 1000
        MM_ReadServiceSetting.Service_AdminMailID = oReg_Smtp.GetValue("SMTP_MAIL_SERVER_MAIL_ADDRESS").ToString()
        MM_ReadServiceSetting.Service_SMPT_HOST = oReg_Smtp.GetValue("SMTP_HOST_NAME").ToString()
        MM_ReadServiceSetting.Service_SMTP_PORT = oReg_Smtp.GetValue("SMTP_PORT").ToString()

        MM_ReadServiceSetting.Service_DBProvider = oReg.GetValue("DB_PROVIDER").ToString()
        MM_ReadServiceSetting.Service_TempFolder = oReg.GetValue("MAIL_FOLDER").ToString()

        SQL_SERVER = oReg.GetValue("DB_SERVER").ToString()
        SQL_DATABASE = oReg.GetValue("DB_DATABASE").ToString()
        SQL_USERNAME = oReg.GetValue("DB_USERNAME").ToString()
        SQL_PASSWORD = oReg.GetValue("DB_PASSWORD").ToString()
        ' Builds SQL Server connection text from the four values read above.
        MM_ReadServiceSetting.Service_DBConnection = "Server=" & SQL_SERVER & ";UID=" & SQL_USERNAME & ";Password=" & SQL_PASSWORD & ";Initial catalog=" & SQL_DATABASE & ";"
        Finally
            If oReg IsNot Nothing Then oReg.Close()
            If oReg_Smtp IsNot Nothing Then oReg_Smtp.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Opens a project file in MS Project through automation and reads the fields of its first task
    ''' table. It builds MyTable with one column per field name, adds a row per task through
    ''' AddTaskRow, then renames the columns to the field titles. It returns a MyTable with no
    ''' columns if the file does not open, or Nothing when anything throws.
    ''' </summary>
    Private Function Get_Mpp_data(ByVal filePath As String) As DataTable
        Dim objPrjApp As MSProject.ApplicationClass
        Dim ArrColObjectList As New ArrayList
        Dim j As Integer
        Dim objProject As MSProject.Project
        Dim stmpColNames As String = ""
        Dim RetCol As Integer = 0
        Try
            MyTable = New DataTable
            ArrColList = New ArrayList
            objPrjApp = New MSProject.ApplicationClass
            If objPrjApp.FileOpen(filePath, True, , , , , , , , , , MSProject.PjPoolOpen.pjPoolReadOnly) = True Then
                objProject = CType(objPrjApp.ActiveProject, MSProject.Project)
                objPrjApp.Visible = False
                ' TaskTables and TableFields are 1-based, so the loop below runs from 1 to RetCol.
                RetCol = objProject.TaskTables(1).TableFields.Count
                If RetCol = 0 Then
                    EventLog.WriteEntry("Unable to reterive column(s) information!!! in project plan in Lanmetec Service")
                Else

                    For j = 1 To RetCol
                        ' A field with an empty title uses its field name in both lists, so the
                        ' two lists stay the same length and index-aligned.
                        If Len(objProject.TaskTables(1).TableFields(j).Title) <> 0 Then
                            Me.ArrColList.Add(objProject.TaskTables(1).TableFields(j).Title)
                            ' ArrColObjectList keeps the field name (the PjField constant minus
                            ' its first six characters) in the same order as ArrColList.
                            ArrColObjectList.Add(Mid(CType(objProject.TaskTables(1).TableFields(j).Field, MSProject.PjField).ToString, 7))
                        Else
                            ' Mid from position 7 drops the first six characters, so "pjTaskStart"
                            ' becomes "Start".
                            Me.ArrColList.Add(Mid(CType(objProject.TaskTables(1).TableFields(j).Field, MSProject.PjField).ToString, 7))
                            ArrColObjectList.Add(Mid(CType(objProject.TaskTables(1).TableFields(j).Field, MSProject.PjField).ToString, 7))
                        End If
                    Next
                End If

                ' Columns are filled by field name, then given the field's title.
                CreateDataTable(ArrColObjectList)
                'Used to create the DataTable and fill the data
                Dim p As MSProject.Project
                Dim t As MSProject.Task


                ' Every project open in this application instance is read, not only the file just
                ' opened. Each task becomes a row built from the field names in ArrColObjectList.
                For Each p In objPrjApp.Projects
                    For Each t In p.Tasks
                        AddTaskRow(t, ArrColObjectList)
                    Next
                Next
                For j = 0 To Me.ArrColList.Count - 1
                    ' A column is renamed only when its field-name column exists and no column
                    ' already has the title, because a duplicate ColumnName would throw. Untitled
                    ' fields have the same name in both lists and are left as they are.
                    If MyTable.Columns.Contains(ArrColObjectList(j)) AndAlso Not MyTable.Columns.Contains(Me.ArrColList(j)) Then
                        MyTable.Columns(ArrColObjectList(j)).ColumnName = Me.ArrColList(j)
                    End If
                Next


            End If
            Return MyTable

        Catch ex As Exception
            EventLog.WriteEntry("Exception raised in the Get_Mpp_data ...." & ex.Message & " in Lanmetec Service")
            Return Nothing
        Finally
            objPrjApp = Nothing
            objProject = Nothing

        End Try

    End Function

End Class
