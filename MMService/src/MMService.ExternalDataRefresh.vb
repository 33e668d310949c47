Imports System.ServiceProcess
Imports System.Math
Imports MM_CommonFunctions
Imports MM_Send_Meeting
Imports System.Data.OleDb
Imports OP = MM_ServiceOutPutFinalized.Output
Imports PM = BrateZo.PseudoTables
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports BrajeshFtp
Imports System.IO.StringWriter
Imports System.Configuration.Install
Imports WebDAV_Document.WebDavDoc
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Threading
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports TSFileConverter

Partial Public Class MMService
    Inherits System.ServiceProcess.ServiceBase

#Region "Functions"

#Region "External table Refresh"
    ''' <summary>
    ''' Refreshes each table that has an external data connection once its refresh interval has
    ''' passed. For "O" connections the rows are copied here; "P" and "S" connections are handed to
    ''' REFRESH_DATA. Each table runs inside its own Try, so a failure on one table is logged and
    ''' the loop moves on to the next.
    ''' </summary>
    Public Sub External_Data_Refersh()
        Try
            Dim i, j, k, TNo, DefaultReview, NodeNo As Integer
            Dim FormatT, LCn, strTPeriod, TableOwner, Iditem, DataStr As String
            Dim LinkColArr, ExtClnArr, FormatArr As ArrayList
            Dim strCols As Array
            Dim dtAllDta, dtOwnerDet As DataTable
            Dim TriggerDate, CDate2 As Date
            Dim IdNo, IdValue As Object
            Dim TimeStampParts() As String
            objCommonFunc = New CommonFunctions(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
            objPesudoTab = New BrateZo.ReRowCalculationUpTree(MM_ReadServiceSetting.Service_DBProvider, MM_ReadServiceSetting.Service_DBConnection)
            ' GetAllTabels is queried twice, once for the test and once for the value. If it
            ' returns Nothing, MMTable keeps whatever it already held, and a Nothing MMTable
            ' throws at Rows and ends in the outer catch.
            If Not (IsNothing(objCommonFunc.GetAllTabels())) Then
                MMTable = objCommonFunc.GetAllTabels()
            End If
            ExArrlist = New ArrayList
            If MMTable.Rows.Count > 0 Then
                For Each dr As DataRow In MMTable.Rows
                    Try

                    ' count and err are reset for each table. err = 1 marks a data row that must
                    ' not be written.
                    count = 0
                    err = 0
                    ConnStr = dr("DATA_CONNECT_PARAM")
                    If Not IsDBNull(dr("DATA_CONNECT_SELECT")) Then
                        SqlStr = dr("DATA_CONNECT_SELECT")
                    Else
                        ' A null select becomes a single space, not an empty string, before it is
                        ' checked.
                        SqlStr = " "
                    End If
                    IsDeleted = False
                    SqlStr = ChkSqlStrForMicro(SqlStr)
                    ' A "FALSE" result is only logged. The table is still processed with SqlStr
                    ' set to "FALSE".
                    If SqlStr = "FALSE" Then
                        EventLog.WriteEntry("ERROR : Insert in to Array... In Lanmetec Service")
                    End If

                    REFTIME = dr("DATA_CONNECT_REFRESH_TIME")
                    LASTREFTIME = IIf(Not IsDBNull(dr("DATA_CONNECT_LAST_REFRESH")), dr("DATA_CONNECT_LAST_REFRESH"), Nothing)
                    ' The refresh falls due REFTIME minutes after the last refresh. For example, a
                    ' last refresh at 10:00 with REFTIME 30 gives 10:30, and any run at or after
                    ' 10:30 refreshes the table.
                    NEWREFTIME = LASTREFTIME.AddMinutes(REFTIME)

                    LCn = ""
                    FormatT = ""
                    LinkColArr = New ArrayList
                    ExtClnArr = New ArrayList
                    FormatArr = New ArrayList

                    TNo = dr("TABLENO")
                    NodeNo = dr("NODE_NO")

                    If Not IsDBNull(dr("TIME_PERIOD")) Then
                        strTPeriod = dr("TIME_PERIOD")
                    Else
                        strTPeriod = ""
                    End If

                    If Not IsDBNull(dr("DEFAULT_REVIEW")) Then
                        DefaultReview = dr("DEFAULT_REVIEW")
                    Else
                        DefaultReview = 0
                    End If

                    If Not IsDBNull(dr("TABLE_OWNER")) Then
                        TableOwner = dr("TABLE_OWNER")
                    Else
                        TableOwner = ""
                    End If


                    ' Each row written for this table gets the same trigger date, DefaultReview
                    ' days from now. For example, 7 gives a date one week ahead.
                    TriggerDate = Now.AddDays(DefaultReview)
                    strCols = LCn.Split(",")
                    ' dtAllDta is read here only for its column data types. These decide whether a
                    ' value is written bare, quoted or as a date.
                    dtAllDta = objCommonFunc.SEL_ALLMMDATA()

                    'check now there is need to refresh the table or not..by checking the datetime

                    If Now >= NEWREFTIME Then
                        ' The select runs before the connection type is checked, so it also runs
                        ' for "P" and "S" tables, although only the "O" branch reads DTSELECT.
                        DTSELECT = objCommnClass.RetrivesDataOnSelectStatement(ConnStr, SqlStr)

                        'SEND ID,VAL,TIME_PERIOD,DEFAULT REVIEW TYPE ,DEFULAT_REVIEW,NODE_NO

                        dtLinkCol = objCommonFunc.GetDataLinkCol(dr("TABLENO"))
                        ' dtLinkCol pairs each COLUMN_NAME of the table with the LINK_COLUMN it is
                        ' read from in the source result. The pairs are used in the order they are
                        ' returned.
                        If dr("DATA_CONNECT_TYPE") = "O" Then
                            IdNo = -1
                            'removing tag and ID columns if declared
                            'exist getting data link and col name
                            RES = objCommnClass.TestOdbcConnection(ConnStr, SqlStr)
                            ' RES is compared as the string "True". Any other result sends the
                            ' table to ExArrlist and writes no rows.
                            If RES = "True" Then
                                ' Each of the three special columns starts as "" and becomes
                                ' "AVAILABLE" when it is one of the linked columns.
                                ' InsertInToMMdataService then receives these flags.
                                REMOVECOLLIST.Item("TIMEPERIOD") = ""
                                REMOVECOLLIST.Item("ID") = ""
                                REMOVECOLLIST.Item("VISIT_FREQ_DAYS") = ""
                                If dtLinkCol.Rows.Count > 0 Then
                                    For i = 0 To dtLinkCol.Rows.Count - 1
                                        Dim strVar As String = dtLinkCol.Rows(i).Item("COLUMN_NAME").ToString
                                        If strVar = "TIMEPERIOD" Then
                                            REMOVECOLLIST.Item("TIMEPERIOD") = "AVAILABLE"
                                        ElseIf strVar = "ID" Then
                                            ' IdNo is the position of the ID column within the
                                            ' link columns. If there is no ID column it stays -1,
                                            ' no j ever matches it, and IdValue stays "".
                                            IdNo = i
                                            REMOVECOLLIST.Item("ID") = "AVAILABLE"
                                        ElseIf strVar = "VISIT_FREQ_DAYS" Then

                                            REMOVECOLLIST.Item("VISIT_FREQ_DAYS") = "AVAILABLE"
                                        End If
                                        ' LCn becomes the comma-separated target column list, and
                                        ' LinkColArr holds the source columns at the same
                                        ' positions. For example, rows (ID, CUST_ID) and (NAME,
                                        ' CUST_NAME) give LCn "ID,NAME" and LinkColArr {CUST_ID,
                                        ' CUST_NAME}.
                                        If LCn = "" Then
                                            LCn = dtLinkCol.Rows(i).Item("COLUMN_NAME")
                                        Else
                                            LCn = LCn & "," & dtLinkCol.Rows(i).Item("COLUMN_NAME")
                                        End If

                                        LinkColArr.Add(dtLinkCol.Rows(i).Item("LINK_COLUMN"))
                                        ' Each entry is the LCn built so far, so the list holds
                                        ' growing prefixes such as "ID" and then "ID,NAME".
                                        ExtClnArr.Add(LCn)
                                    Next

                                    ' For each source row, DataStr is built as a value list that
                                    ' lines up with LCn, so the two can be passed together.
                                    For k = 0 To DTSELECT.Rows.Count - 1

                                        DataStr = ""
                                        IdValue = ""
                                        strCols = LCn.Split(",")
                                        For j = 0 To LinkColArr.Count - 1
                                            If j = 0 Then
                                                'assign the id to the object variable
                                                'check whether the data is numeric or alphanumeric if numeric then
                                                'select the value to insert in data table else if string 
                                                'then insert with ''
                                                If dtAllDta.Columns(strCols(j)).DataType.ToString = "System.Decimal" Or dtAllDta.Columns(strCols(j)).DataType.ToString = "System.Int32" Then
                                                    ' In the first column, a numeric value is written
                                                    ' without quotes. Single quotes are doubled and
                                                    ' commas turned into spaces so that the value stays
                                                    ' a single entry in the list.
                                                    If IsNumeric(DTSELECT.Rows(k).Item(LinkColArr(j))) Then
                                                        DataStr = DataStr + DTSELECT.Rows(k).Item(LinkColArr(j)).ToString.Replace("'", "''").Replace(",", " ")
                                                        err = 0
                                                    Else
                                                        ' A non-numeric value in a numeric first column
                                                        ' stops the row. Its owner alert replaces earlier
                                                        ' alerts for the table, err = 1 keeps the row from
                                                        ' being written, and Exit For skips its remaining
                                                        ' columns.
                                                        DataStr = DataStr + "NULL"
                                                        DataErr = "Value feed into table " & dr("TABLE_NAME") & "on ID " & dr("TABLENO") & " is not numeric."
                                                        dtOwnerDet = objCommonFunc.CheckUserStatus(dr("TABLE_OWNER"))
                                                        If dtOwnerDet.Rows.Count > 0 Then
                                                            objCommonFunc.DeleteFromMMalert(dr("TABLENO"))
                                                            SUCC = objCommonFunc.InserDataInMMalert(dr("TABLE_OWNER"), dr("TABLENO"), DataErr)
                                                            ' The follow-up for the failed refresh runs only
                                                            ' when the alert was inserted.
                                                            If SUCC = True Then
                                                                ErrorsOnExtDataRefresh(dr("TABLENO"), dr("TABLE_OWNER"))
                                                            End If
                                                        End If
                                                        err = 1
                                                        Exit For
                                                    End If
                                                Else
                                                    DataStr = DataStr + "'" + DTSELECT.Rows(k).Item(LinkColArr(j)).ToString.Replace("'", "''").Replace(",", " ") + "'"
                                                    err = 0
                                                End If
                                            Else
                                                'check whether the data is numeric or alphanumeric if numeric then
                                                'select the value to insert in data table else if string 
                                                'then insert with ''
                                                If dtAllDta.Columns(strCols(j)).DataType.ToString = "System.Decimal" Or dtAllDta.Columns(strCols(j)).DataType.ToString = "System.Int32" Then
                                                    If IsNumeric(DTSELECT.Rows(k).Item(LinkColArr(j))) Then
                                                        ' Unlike the first column, a later numeric value is
                                                        ' quoted, for example '5'.
                                                        DataStr = DataStr + ",'" + DTSELECT.Rows(k).Item(LinkColArr(j)).ToString.Replace("'", "''").Replace(",", " ") + "'"
                                                    Else
                                                        ' A later non-numeric value becomes NULL and sets
                                                        ' DataErr, but err is not set, so the row is still
                                                        ' written.
                                                        DataStr = DataStr + ",NULL"
                                                        DataErr = "Value feed into table " & dr("TABLE_NAME") & "on ID " & dr("TABLENO") & " is not numeric."
                                                    End If
                                                ElseIf Left(dtLinkCol.Rows(j).Item("COLUMN_NAME"), 4) = "DATE" Then
                                                    If IsDBNull(DTSELECT.Rows(k).Item(LinkColArr(j))) Then
                                                        DataStr = DataStr + ",''"
                                                    Else
                                                        CDate2 = DTSELECT.Rows(k).Item(LinkColArr(j))
                                                        DataStr = DataStr + ",'" + CDate2.ToString("dd MMM yyyy") + "'"
                                                    End If
                                                Else
                                                    If IsDBNull(DTSELECT.Rows(k).Item(LinkColArr(j))) Then
                                                        DataStr = DataStr + ",''"
                                                    Else
                                                        DataStr = DataStr + ",'" + DTSELECT.Rows(k).Item(LinkColArr(j)).ToString.Replace("'", "''").Replace(",", " ") + "'"
                                                    End If
                                                End If
                                            End If

                                            ' IdValue is taken from the raw source value, before
                                            ' any quoting or replacement. If the row stopped at
                                            ' the first column, it stays "".
                                            If j = IdNo Then
                                                IdValue = DTSELECT.Rows(k).Item(LinkColArr(j)).ToString
                                            End If
                                        Next
                                        ' The period code is replaced by its current value on the
                                        ' first row. The new value matches none of the codes, so
                                        ' later rows and later link passes keep it. "I" and
                                        ' unknown codes pass through unchanged.
                                        If strTPeriod = "I" Then
                                            strTPeriod = "I"
                                        ElseIf strTPeriod = "Y" Then
                                            strTPeriod = Now.Year.ToString
                                        ElseIf strTPeriod = "Q" Then
                                            Dim QuarterStart As String
                                            QuarterStart = FirstDayOfQuarter(Now)
                                            ' The first part of FirstDayOfQuarter's result is read
                                            ' as the month and the third part as the year. For
                                            ' example, a first part of 4 gives "Q2-" followed by
                                            ' that year part.
                                            Dim qparts As Array = QuarterStart.Split("/")
                                            If qparts(0) >= 1 And qparts(0) <= 3 Then
                                                strTPeriod = "Q1-" & qparts(2)
                                            ElseIf qparts(0) >= 4 And qparts(0) <= 6 Then

                                                strTPeriod = "Q2-" & qparts(2)
                                            ElseIf qparts(0) >= 7 And qparts(0) <= 9 Then
                                                strTPeriod = "Q3-" & qparts(2)
                                            ElseIf qparts(0) >= 10 And qparts(0) <= 12 Then
                                                strTPeriod = "Q4-" & qparts(2)
                                            End If
                                        ElseIf strTPeriod = "M" Then
                                            Dim cmonth As String
                                            Dim cyear As String
                                            ' The month is not padded, so March gives "3-"
                                            ' followed by the year.
                                            cmonth = Now.Month
                                            cyear = Now.Year
                                            strTPeriod = cmonth & "-" & cyear
                                        ElseIf strTPeriod = "W" Then
                                            ' The week number is the day of the year divided by 7
                                            ' and rounded up, with two digits. For example, day 10
                                            ' gives 1.43, which rounds up to "02".
                                            strTPeriod = Format(Math.Ceiling(Now.DayOfYear / 7), "00") & "-" & Now.Year

                                        End If
                                        ' Refresh type 0 replaces the table's data. The existing
                                        ' rows are deleted once, just before the first source row
                                        ' is written. If the source returns no rows, nothing is
                                        ' deleted.
                                        If dr("DATA_CONNECT_REFRESH_TYPE") = 0 Then 'AUTOMATICALLY OVER WRITE
                                            If IsDeleted = False Then
                                                'checking for 1st time flag
                                                SUCC = objCommonFunc.DeleteRecordFromMMdata(dr("TABLENO"))
                                                IsDeleted = True
                                            End If
                                            ' The 100 ms pause keeps the timestamp ids of
                                            ' consecutive rows apart. The parts are not padded, so
                                            ' 14:07:09 appears as "14:7:9". A non-empty source ID
                                            ' takes the place of the timestamp.
                                            System.Threading.Thread.Sleep(100)
                                            TimeStampParts = New String() {Now.Day, "-", Now.Month, "-", Now.Year, "-", Now.Hour, ":", Now.Minute, ":", Now.Second, ":", Now.Millisecond}
                                            Iditem = String.Concat(TimeStampParts)
                                            If IdValue <> "" Then
                                                Iditem = IdValue
                                            End If
                                            If err <> 1 Then
                                                SUCC = objCommonFunc.InsertInToMMdataService(LCn, DataStr, dr("TABLENO"), NodeNo, Iditem, strTPeriod, DefaultReview, TableOwner, TriggerDate, REMOVECOLLIST)
                                                err = 0
                                            End If
                                        ElseIf dr("DATA_CONNECT_REFRESH_TYPE") = 1 Then
                                            System.Threading.Thread.Sleep(100)
                                            TimeStampParts = New String() {Now.Day, "-", Now.Month, "-", Now.Year, "-", Now.Hour, ":", Now.Minute, ":", Now.Second, ":", Now.Millisecond}
                                            Iditem = String.Concat(TimeStampParts)

                                            If IdValue <> "" Then
                                                Iditem = IdValue
                                            End If

                                            ' Type 1 only adds rows. A row is inserted when
                                            ' CheckRecordIsExist returns anything other than 1 for
                                            ' the same table, period and id, and existing rows are
                                            ' left as they are.
                                            RecExi = objCommonFunc.CheckRecordIsExist(dr("TABLENO"), strTPeriod, Iditem)
                                            If RecExi <> 1 AndAlso err <> 1 Then
                                                SUCC = objCommonFunc.InsertInToMMdataService(LCn, DataStr, dr("TABLENO"), NodeNo, Iditem, strTPeriod, DefaultReview, TableOwner, TriggerDate, REMOVECOLLIST)
                                                err = 0
                                            End If
                                        ElseIf dr("DATA_CONNECT_REFRESH_TYPE") = 2 Then
                                            System.Threading.Thread.Sleep(100)
                                            ' MERGE WITH THE EXISTING META DATA TABLE DATA TABLE
                                            TimeStampParts = New String() {Now.Day, "-", Now.Month, "-", Now.Year, "-", Now.Hour, ":", Now.Minute, ":", Now.Second, ":", Now.Millisecond}
                                            Iditem = String.Concat(TimeStampParts)
                                            If IdValue <> "" Then
                                                Iditem = IdValue
                                            End If
                                            RecExi = objCommonFunc.CheckRecordIsExist(dr("TABLENO"), strTPeriod, Iditem)
                                            ' Type 2 merges. A result of 0 inserts the row, and
                                            ' any other result updates the existing row.
                                            If err <> 1 AndAlso RecExi = 0 Then
                                                SUCC = objCommonFunc.InsertInToMMdataService(LCn, DataStr, dr("TABLENO"), NodeNo, Iditem, strTPeriod, DefaultReview, TableOwner, TriggerDate, REMOVECOLLIST)
                                                err = 0
                                            ElseIf err <> 1 Then
                                                SUCC = objCommonFunc.UpdateRecordInMMdata(LCn, DataStr, dr("TABLENO"), NodeNo, Iditem, strTPeriod, DefaultReview, TableOwner, TriggerDate)
                                                err = 0
                                            End If
                                        ElseIf dr("DATA_CONNECT_REFRESH_TYPE") = 3 Then
                                            System.Threading.Thread.Sleep(100)
                                            ' MERGE AND CREATE NEW DAY TABLE ALSO
                                            TimeStampParts = New String() {Now.Day, "-", Now.Month, "-", Now.Year, "-", Now.Hour, ":", Now.Minute, ":", Now.Second, ":", Now.Millisecond}
                                            Iditem = String.Concat(TimeStampParts)
                                            If IdValue <> "" Then
                                                Iditem = IdValue
                                            End If
                                            RecExi = objCommonFunc.CheckRecordIsExist(dr("TABLENO"), strTPeriod, Iditem)
                                            ' Type 3 runs the same insert-or-update steps as type
                                            ' 2.
                                            If err <> 1 AndAlso RecExi = 0 Then
                                                SUCC = objCommonFunc.InsertInToMMdataService(LCn, DataStr, dr("TABLENO"), NodeNo, Iditem, strTPeriod, DefaultReview, TableOwner, TriggerDate, REMOVECOLLIST)
                                                err = 0
                                            ElseIf err <> 1 Then
                                                SUCC = objCommonFunc.UpdateRecordInMMdata(LCn, DataStr, dr("TABLENO"), NodeNo, Iditem, strTPeriod, DefaultReview, TableOwner, TriggerDate)
                                                err = 0
                                            End If
                                        End If
                                    Next
                                    ' This runs once per table after all its source rows, and only
                                    ' when the table has link columns.
                                    objCommonFunc.UpdateTableMMDEF(dr("TABLENO"))
                                End If
                            Else
                                ' count is reset to 0 for each table, so the newest connection
                                ' message goes to the front of ExArrlist.
                                ExArrlist.Insert(count, "Connection to Data Source for table  " & dr("TABLE_NAME") & "as detailed below.")
                            End If
                        ElseIf dr("DATA_CONNECT_TYPE") = "P" Then
                            ' The raw TIME_PERIOD and TABLE_OWNER values are passed here, not the
                            ' null-checked strTPeriod and TableOwner. DefaultReview is the one
                            ' null-checked value passed.
                            REFRESH_DATA(dtLinkCol, dr("TABLENO"), dr("TABLE_NAME"), dr("NODE_NO"), dr("TIME_PERIOD"), DefaultReview, dr("TABLE_OWNER"), dr("DATA_CONNECT_REFRESH_TYPE"), "P")
                        ElseIf dr("DATA_CONNECT_TYPE") = "S" Then
                            REFRESH_DATA(dtLinkCol, dr("TABLENO"), dr("TABLE_NAME"), dr("NODE_NO"), dr("TIME_PERIOD"), DefaultReview, dr("TABLE_OWNER"), dr("DATA_CONNECT_REFRESH_TYPE"), "S")
                        End If
                    End If
                    Catch ex As Exception
                        ' Errors are caught per table, so a failed table is logged by name and the
                        ' remaining tables still refresh.
                        EventLog.WriteEntry("Excelption raise for External_Data_Refersh on table " & dr("TABLE_NAME").ToString & " : Exception details " + ex.Message + " in Lanmetec service")
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Only failures outside the per-table loop reach this point, such as building the
            ' helpers or reading MMTable.
            EventLog.WriteEntry("Excelption raise for External_Data_Refersh : Exception details " + ex.Message + " in Lanmetec service")
        End Try
    End Sub

#End Region

#End Region

End Class
