Imports MMComLib11Vx
Imports System.Data.OleDb
Imports System.IO
Imports System.Data.SqlClient
Imports BrateZo
Imports System.Threading
Imports MM_CommonFunctions
Imports BrajeshFtp


Module ExternalDataRefresh

    Dim objCommnClass As New CommanClass_MMData
    ''' <summary>
    ''' Connection parameter of the connection row being processed; REFRESH_DATA reads it directly,
    ''' either as a numeric document number or as a file path.
    ''' </summary>
    Dim ConnStr As String = ""
    ''' <summary>
    ''' Macro-expanded select text of the current connection row; for spreadsheet sources
    ''' REFRESH_DATA reuses it as the cell range to read.
    ''' </summary>
    Dim SqlStr As String = ""

    Dim RES As String

    ''' <summary>
    ''' These helpers are built once when the module is first used and are shared by every refresh
    ''' pass, all with the same service provider and connection.
    ''' </summary>
    Dim objDocument As New MM_Document.Document(Service_DBProvider, Service_DBConnection)
    Dim objCommonFunc As New MM_CommonFunctions.CommonFunctions(Service_DBProvider, Service_DBConnection)
    Dim objPesudoTab As New BrateZo.ReRowCalculationUpTree(Service_DBProvider, Service_DBConnection)

    Dim MMTable As DataTable
    Dim DTSELECT As DataTable
    Dim dtLinkCol As DataTable
    ''' <summary>
    ''' Template of the MM data table, used only in REFRESH_DATA to look up each target column's
    ''' data type.
    ''' </summary>
    Dim MMData As DataTable
    Dim UserDT As DataTable

    Dim REFTIME As Double
    Dim REFTIME_INSECOND As String
    Dim NEXT_REFERESH_TIME As String
    Dim LASTREFTIME As Date
    Dim NEWREFTIME As Date

    Dim SUCC As Boolean
    ''' <summary>
    ''' Set by refresh type 0 after the first delete, so a table's old rows are cleared once per
    ''' pass rather than once per source row; reset for each connection row in the main loop.
    ''' </summary>
    Dim IsDeleted As Boolean

    Dim RecExi As Integer

    ''' <summary>
    ''' Stays 0 throughout, so every ExArrlist.Insert(count, ...) puts the newest message at the
    ''' front of the list.
    ''' </summary>
    Dim count As Integer
    Dim DataErr As String = ""
    ''' <summary>
    ''' Row-level flag: 1 means the first link column of the current source row was not numeric
    ''' where the target is numeric, which blocks the insert or update for that row.
    ''' </summary>
    Dim err As Integer
    ''' <summary>
    ''' Collects the messages from one refresh pass; it is recreated at the start of each
    ''' External_Data_Refersh call.
    ''' </summary>
    Dim ExArrlist As ArrayList
    ' Function to determine DataSource type 
    Public Sub External_Data_Refersh()
        ' Read tabel DATA_CONNECTION in MMTable
        If Not IsNothing(objCommonFunc.GetAllTabels) Then
            ' Holds one row per configured data connection, with its connection parameters,
            ' refresh settings and target table details.
            MMTable = objCommonFunc.GetAllTabels
        End If
        ' Each call starts with an empty message list. Failures in one connection row are caught
        ' per row, so the remaining rows are still processed.
        ExArrlist = New ArrayList
        Dim MMRow As DataRow

        Dim ColArrNames As ArrayList
        Dim ColArrlist As ArrayList
        Dim FieldArray As Array
        Dim LinkColumnNames As String

        Dim SelectedData As DataTable
        Dim LinkColArray As ArrayList
        Dim ValuesString As String
        Dim supdate As Date
        Dim curNodeno As Integer
        Dim TIMEPERIOD As String
        Dim DefaultReview As Integer

        Dim SUBITEMArr As Array
        Dim TABLE_OWNER As String
        Dim valuesArray As Array
        Dim Reporting_Month As String
        Dim Reporting_Year As String

        Dim LOCATION As String = ""

        Dim R As Integer
        Dim DTR As DataRow
        Dim USTAT As DataTable
        Dim stID As String

        Dim RefType As String
        ' Assumes GetAllTabels returned a table; with no rows nothing is refreshed and no messages
        ' are added.
        If MMTable.Rows.Count > 0 Then
            For Each MMRow In MMTable.Rows
                Try
                ' Per-connection state is reset here because err, ConnStr and SqlStr are module
                ' fields shared with REFRESH_DATA.
                count = 0
                err = 0
                ConnStr = CStr(MMRow("DATA_CONNECT_PARAM"))
                If Not IsDBNull(MMRow("DATA_CONNECT_SELECT")) Then
                    ' A null select becomes a single space rather than an empty string, so
                    ' ChkSqlStrForMicro sees a non-empty string without "@" and returns it
                    ' unchanged.
                    SqlStr = CStr(MMRow("DATA_CONNECT_SELECT"))
                Else
                    SqlStr = " "
                End If

                IsDeleted = False
                ' Expands date macros before the query is tested or run. If the text contains "@"
                ' but none of the known macros, the result is the literal text FALSE.
                SqlStr = ChkSqlStrForMicro(SqlStr)

                If SqlStr = "FALSE" Then
                End If

                REFTIME = CDbl(MMRow("DATA_CONNECT_REFRESH_TIME"))
                ' A null last-refresh time becomes the default Date (year 1), so adding the
                ' interval still gives a time in the past and the table is refreshed immediately.
                LASTREFTIME = IIf(Not IsDBNull(MMRow("DATA_CONNECT_LAST_REFRESH")), MMRow("DATA_CONNECT_LAST_REFRESH"), Nothing)
                ' get refreshed time 
                NEWREFTIME = LASTREFTIME.AddMinutes(REFTIME)
                'When current time is greator tham the next refresh time then refresh
                If Now >= NEWREFTIME Then

                    ' These accumulators are recreated per connection row so link columns from one
                    ' table never leak into the next.
                    LinkColumnNames = ""
                    ValuesString = ""
                    LinkColArray = New ArrayList
                    ColArrlist = New ArrayList
                    ColArrNames = New ArrayList

                    curNodeno = CInt(MMRow("TABLENO"))
                    ' NODE_NO is the value passed on as the node number; it replaces the table
                    ' number assigned on the line above.
                    curNodeno = CInt(MMRow("NODE_NO"))
                    TIMEPERIOD = CStr(MMRow("TIME_PERIOD"))

                    If Not IsDBNull(MMRow("DEFAULT_REVIEW")) Then
                        DefaultReview = CInt(MMRow("DEFAULT_REVIEW"))
                    Else
                        DefaultReview = 0
                    End If

                    TABLE_OWNER = CStr(MMRow("TABLE_OWNER"))
                    ' The review date is now plus DefaultReview days, e.g. 7 gives a date one week
                    ' ahead; a null DEFAULT_REVIEW gives today.
                    supdate = Now.AddDays(DefaultReview)

                    FieldArray = LinkColumnNames.Split(",")
                    ' Provides the target table's column types, which decide below whether a value
                    ' is written bare or quoted.
                    SelectedData = objCommonFunc.SEL_ALLMMDATA

                    ' "O" sources are queried through ODBC here; "P" and "S" sources are delegated
                    ' to REFRESH_DATA.
                    If MMRow("DATA_CONNECT_TYPE") = "O" Then

                        ' The connection test returns the text "True" on success; any other text
                        ' is treated as a failed connection.
                        RES = objCommnClass.TestOdbcConnection(ConnStr, SqlStr)
                        If RES = "True" Then
                            'get data from Select statement
                            DTSELECT = objCommnClass.RetrivesDataOnSelectStatement(ConnStr, SqlStr)

                            'get linkcolumn and column name from MM_DATA_LINKS
                            dtLinkCol = objCommonFunc.GetDataLinkCol(CInt(MMRow("TABLENO")))
                            ' With no link columns configured, nothing is inserted and neither the
                            ' row calculation nor the definition update runs.
                            If dtLinkCol.Rows.Count > 0 Then

                                ' Builds three parallel views of the mapping: LinkColumnNames is
                                ' the comma-joined target columns, LinkColArray the source columns
                                ' in the same order, and ColArrlist the growing prefixes, e.g.
                                ' "A", "A,B", "A,B,C" for three columns.
                                For cc As Integer = 0 To dtLinkCol.Rows.Count - 1
                                    If LinkColumnNames = "" Then

                                        LinkColumnNames = dtLinkCol.Rows(cc).Item("COLUMN_NAME")
                                    Else
                                        LinkColumnNames = LinkColumnNames & "," & dtLinkCol.Rows(cc).Item("COLUMN_NAME")
                                    End If
                                    LinkColArray.Add(dtLinkCol.Rows(cc).Item("LINK_COLUMN"))
                                    ColArrlist.Add(LinkColumnNames)
                                Next
                                ' Splitting the joined names gives FieldArray(i) as the target
                                ' column for source column LinkColArray(i); the two must stay in
                                ' the same order.
                                FieldArray = LinkColumnNames.Split(",")

                                'First get the columns from the result of the query as array

                                For DTRcount As Integer = 0 To DTSELECT.Rows.Count - 1

                                    ' Each source row yields one value list in link-column order,
                                    ' e.g. 12,'North',NULL.
                                    ValuesString = ""

                                    For i As Integer = 0 To LinkColArray.Count - 1
                                        If i = 0 Then
                                            ' The first link column is handled strictly. If its
                                            ' target is Decimal or Int32 and the source value is
                                            ' not numeric, the whole row is skipped.
                                            If SelectedData.Columns(FieldArray(i)).DataType.ToString = "System.Decimal" Or SelectedData.Columns(FieldArray(i)).DataType.ToString = "System.Int32" Then
                                                If IsNumeric(DTSELECT.Rows(DTRcount).Item(LinkColArray.Item(i))) Then
                                                    ValuesString = ValuesString & DTSELECT.Rows(DTRcount).Item(LinkColArray.Item(i))
                                                    err = 0
                                                Else
                                                    ' The NULL is never used because err = 1 blocks the
                                                    ' insert. Instead, any previous alert for the table
                                                    ' is replaced with this message, and the owner is
                                                    ' mailed when the alert insert succeeds.
                                                    ValuesString = ValuesString & "NULL"
                                                    DataErr = "Value feed into table " & MMRow("TABLE_NAME") & "on ID " & MMRow("TABLENO") & " is not numeric."
                                                    USTAT = objCommonFunc.CheckUserStatus(MMRow("TABLE_OWNER"))
                                                    If USTAT.Rows.Count > 0 Then
                                                        objCommonFunc.DeleteFromMMalert(CStr(MMRow("TABLENO")))
                                                        SUCC = objCommonFunc.InserDataInMMalert(MMRow("TABLE_OWNER"), CStr(MMRow("TABLENO")), DataErr)
                                                        If SUCC Then
                                                            ErrorsOnExtDataRefresh(MMRow("TABLENO"), MMRow("TABLE_OWNER"))
                                                        End If
                                                    End If
                                                    err = 1
                                                    ' Leaving the column loop here means later columns
                                                    ' are not appended for this row, which is fine since
                                                    ' the row will not be written.
                                                    Exit For
                                                End If
                                            Else
                                                ' Text values are wrapped in single quotes after
                                                ' SqlText doubles any embedded quotes.
                                                ValuesString = ValuesString & "'" & SqlText(DTSELECT.Rows(DTRcount).Item(LinkColArray.Item(i))) & "'"
                                                err = 0
                                            End If
                                        Else
                                            ' For later columns a non-numeric value only becomes
                                            ' NULL. The row is still written, and DataErr is set
                                            ' but not sent as an alert here.
                                            If SelectedData.Columns(FieldArray(i)).DataType.ToString = "System.Decimal" Or SelectedData.Columns(FieldArray(i)).DataType.ToString = "System.Int32" Then
                                                If IsNumeric(DTSELECT.Rows(DTRcount).Item(LinkColArray.Item(i))) Then
                                                    ValuesString = ValuesString & "," & DTSELECT.Rows(DTRcount).Item(LinkColArray.Item(i))
                                                Else
                                                    ValuesString = ValuesString & ",NULL"
                                                    DataErr = "Value feed into table " & MMRow("TABLE_NAME") & "on ID " & MMRow("TABLENO") & " is not numeric."
                                                End If
                                            Else
                                                ' For text targets, both a database null and an
                                                ' empty string become NULL.
                                                If IsDBNull(DTSELECT.Rows(DTRcount).Item(LinkColArray.Item(i))) OrElse DTSELECT.Rows(DTRcount).Item(LinkColArray.Item(i)) = "" Then
                                                    ValuesString = ValuesString & ",NULL"
                                                Else
                                                    ValuesString = ValuesString & "," & "'" & SqlText(DTSELECT.Rows(DTRcount).Item(LinkColArray.Item(i))) & "'"
                                                End If
                                            End If

                                        End If
                                    Next

                                    '' For IC DATA FEED AT TABLE LEVEL
                                    If TIMEPERIOD = "I" Then
                                        ' The period code is converted on the first source row and
                                        ' written back into TIMEPERIOD. Converted values such as
                                        ' "2024" or "Q2-2024" match none of the codes, so later
                                        ' rows reuse them unchanged.
                                        TIMEPERIOD = "I"
                                    ElseIf TIMEPERIOD = "Y" Then
                                        TIMEPERIOD = Now.Year.ToString
                                    ElseIf TIMEPERIOD = "Q" Then
                                        ' Reads the first "/" part of the quarter's start date as
                                        ' the month and the third as the year, so this relies on a
                                        ' month-first short date format; e.g. "4/1/2024" gives
                                        ' "Q2-2024".
                                        Dim QuarterStart As String = CStr(FirstDayOfQuarter(Now))
                                        Dim qparts As Array = QuarterStart.Split("/")
                                        If qparts(0) >= 1 And qparts(0) <= 3 Then
                                            TIMEPERIOD = "Q1" & "-" & qparts(2)
                                        ElseIf qparts(0) >= 4 And qparts(0) <= 6 Then
                                            TIMEPERIOD = "Q2" & "-" & qparts(2)

                                        ElseIf qparts(0) >= 7 And qparts(0) <= 9 Then
                                            TIMEPERIOD = "Q3" & "-" & qparts(2)
                                        ElseIf qparts(0) >= 10 And qparts(0) <= 12 Then
                                            TIMEPERIOD = "Q4" & "-" & qparts(2)
                                        End If
                                    ElseIf TIMEPERIOD = "M" Then

                                        ' Month periods are month-year without padding, e.g. March
                                        ' 2024 gives "3-2024".
                                        Reporting_Month = Now.Month
                                        Reporting_Year = Now.Year
                                        TIMEPERIOD = Reporting_Month & "-" & Reporting_Year
                                    ElseIf TIMEPERIOD = "W" Then
                                        ' The week number is the ceiling of day-of-year over 7,
                                        ' zero-padded; day 45 gives 45/7 = 6.43, rounded up to 7,
                                        ' so "07-2024".
                                        TIMEPERIOD = Format(Math.Ceiling(Now.DayOfYear / 7), "00") & "-" & Now.Year
                                    End If

                                    ''    INSERT VALUES IN MM_Data
                                    If MMRow("DATA_CONNECT_REFRESH_TYPE") = 0 Then

                                        ' Refresh type 0 replaces the table: its existing MM data
                                        ' rows are deleted on the first source row only, then
                                        ' every valid row is inserted.
                                        If IsDeleted = False Then
                                            SUCC = objCommonFunc.DeleteRecordFromMMdata(CInt(MMRow("TABLENO")))
                                            IsDeleted = True
                                        End If
                                        ' The pause makes each row's timestamp id, which is built
                                        ' to the millisecond, differ from the previous row's.
                                        System.Threading.Thread.Sleep(100)
                                        ' Builds the row id as
                                        ' day-month-year-hour:minute:second:millisecond with no
                                        ' padding, e.g. 5-3-2024-14:7:9:42.
                                        Dim TimeStampParts As String() = New String(12) {Now.Day, "-", Now.Month, "-", Now.Year, "-", Now.Hour, ":", Now.Minute, ":", Now.Second, ":", Now.Millisecond}
                                        stID = String.Concat(TimeStampParts)
                                        If err <> 1 Then
                                            SUCC = objCommonFunc.InsertInToMMdata(LinkColumnNames, ValuesString, CInt(MMRow("TABLENO")), curNodeno, stID, TIMEPERIOD, DefaultReview, TABLE_OWNER, supdate)
                                            err = 0
                                        End If

                                    ElseIf MMRow("DATA_CONNECT_REFRESH_TYPE") = 1 Then

                                        System.Threading.Thread.Sleep(100)
                                        Dim TimeStampParts As String() = New String(12) {Now.Day, "-", Now.Month, "-", Now.Year, "-", Now.Hour, ":", Now.Minute, ":", Now.Second, ":", Now.Millisecond}
                                        stID = String.Concat(TimeStampParts)
                                        ' Refresh type 1 only adds: the row is inserted unless
                                        ' CheckRecordIsExist returns 1 for this table and period.
                                        RecExi = objCommonFunc.CheckRecordIsExist(CInt(MMRow("TABLENO")), TIMEPERIOD, stID)

                                        If RecExi <> 1 AndAlso err <> 1 Then
                                            SUCC = objCommonFunc.InsertInToMMdata(LinkColumnNames, ValuesString, CInt(MMRow("TABLENO")), curNodeno, stID, TIMEPERIOD, DefaultReview, TABLE_OWNER, supdate)
                                            err = 0
                                        End If

                                        '''' Add new replace 

                                    ElseIf MMRow("DATA_CONNECT_REFRESH_TYPE") = 2 Then

                                        System.Threading.Thread.Sleep(100)
                                        Dim TimeStampParts As String() = New String(12) {Now.Day, "-", Now.Month, "-", Now.Year, "-", Now.Hour, ":", Now.Minute, ":", Now.Second, ":", Now.Millisecond}
                                        stID = String.Concat(TimeStampParts)
                                        RecExi = objCommonFunc.CheckRecordIsExist(CInt(MMRow("TABLENO")), TIMEPERIOD, stID)

                                        ' Refresh type 2 upserts: it inserts when no record exists
                                        ' for the table and period, and otherwise updates it.
                                        If RecExi = 0 AndAlso err <> 1 Then
                                            SUCC = objCommonFunc.InsertInToMMdata(LinkColumnNames, ValuesString, CInt(MMRow("TABLENO")), curNodeno, stID, TIMEPERIOD, DefaultReview, TABLE_OWNER, supdate)
                                            err = 0
                                        ElseIf err <> 1 Then
                                            SUCC = objCommonFunc.UpdateRecordInMMdata(LinkColumnNames, ValuesString, CInt(MMRow("TABLENO")), curNodeno, stID, TIMEPERIOD, DefaultReview, TABLE_OWNER, supdate)
                                            err = 0
                                        End If

                                    ElseIf MMRow("DATA_CONNECT_REFRESH_TYPE") = 3 AndAlso err <> 1 Then
                                        ' Refresh type 3 inserts without a pause or a new id, so
                                        ' it passes whatever stID last held.
                                        SUCC = objCommonFunc.InsertInToMMdata(LinkColumnNames, ValuesString, CInt(MMRow("TABLENO")), curNodeno, stID, TIMEPERIOD, DefaultReview, TABLE_OWNER, supdate)
                                        err = 0
                                    End If

                                Next

                                'AT ROW LEVEL CALCULATION
                                objPesudoTab.Row_Calculation_Tree(CInt(MMRow("TABLENO")), stID, ColArrlist)

                                ' Runs after the row calculation above, which receives the last
                                ' row's stID and the column prefixes, so both see every row
                                ' written in this pass.
                                objCommonFunc.UpdateTableMMDEF(CInt(MMRow("TABLENO")))
                            End If


                        Else
                            ' A failed connection test only records a message; the table is not
                            ' touched and its last-refresh time is not changed here.
                            ExArrlist.Insert(count, "Connection to Data Source for table  " & MMRow("TABLE_NAME"))
                        End If

                    ElseIf MMRow("DATA_CONNECT_TYPE") = "P" Then
                        dtLinkCol = objCommonFunc.GetDataLinkCol(CInt(MMRow("TABLENO")))
                        ' Project sources pass the raw period code and the owner as an integer;
                        ' ConnStr and SqlStr reach REFRESH_DATA through the module fields.
                        REFRESH_DATA(dtLinkCol, CInt(MMRow("TABLENO")), CStr(MMRow("TABLE_NAME")), CInt(MMRow("NODE_NO")), CStr(MMRow("TIME_PERIOD")), DefaultReview, CInt(MMRow("TABLE_OWNER")), CInt(MMRow("DATA_CONNECT_REFRESH_TYPE")), "P")

                    ElseIf MMRow("DATA_CONNECT_TYPE") = "S" Then
                        dtLinkCol = objCommonFunc.GetDataLinkCol(CInt(MMRow("TABLENO")))
                        ' Spreadsheet sources take the same path as project sources; REFRESH_DATA
                        ' uses SqlStr as the range to read.
                        REFRESH_DATA(dtLinkCol, CInt(MMRow("TABLENO")), CStr(MMRow("TABLE_NAME")), CInt(MMRow("NODE_NO")), CStr(MMRow("TIME_PERIOD")), DefaultReview, CInt(MMRow("TABLE_OWNER")), CInt(MMRow("DATA_CONNECT_REFRESH_TYPE")), "S")
                    End If

                End If
                Catch ex As Exception
                    ' The message goes to the front of the list, and the loop continues with the
                    ' next connection row.
                    ExArrlist.Insert(count, "Refresh of table " & MMRow("TABLE_NAME").ToString & " fails: " & ex.Message)
                End Try
            Next
            If ExArrlist.Count > 0 Then
                ' When anything failed, a general heading is inserted in front of the collected
                ' messages.
                ExArrlist.Insert(count, "Error in Connection to Data Source")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Refreshes one project or spreadsheet connection. It resolves ConnStr to a file, reads it
    ''' into a DataTable, and writes each row into the MM data table using the same value
    ''' formatting, period conversion and refresh-type rules as the ODBC path in
    ''' External_Data_Refersh. It depends on ConnStr, SqlStr and IsDeleted having been set for this
    ''' connection by the caller's loop.
    ''' </summary>
    Private Sub REFRESH_DATA(ByRef dtLinkCol As DataTable, ByVal TableNO As Integer, ByVal TableName As String, ByVal NODE_NUM As Integer, ByVal TIME_PERIOD As String, ByVal DEFAULT_REVIEW As Integer, ByVal TABLE_OWNER As Integer, ByVal DATA_CONNECT_REFRESH_TYPE As Integer, ByVal DATA_CONNECT_TYPE As String)

        Dim LinkColumnNames As String = ""
        Dim ValuesString As String
        Dim LinkColArray As ArrayList
        Dim ColArrlist As ArrayList
        Dim supdate As Date
        Dim FileName As String
        LinkColArray = New ArrayList
        Dim SelectedData As DataTable = New DataTable
        ColArrlist = New ArrayList
        Dim LOCATION As String = ""
        Dim TIMEPERIOD As String
        Dim REVIEW_PERIOD As Integer
        Dim Reporting_Month As String
        Dim Reporting_Year As String
        Dim stID As String
        Dim TABLEOWNERID As String
        Dim FieldArray As Array
        Dim USTAT As DataTable
        If Not IsNothing(DEFAULT_REVIEW) Then
            REVIEW_PERIOD = DEFAULT_REVIEW
        End If
        If Not IsNothing(TABLE_OWNER) Then
            TABLEOWNERID = CStr(TABLE_OWNER)
        Else
            TABLEOWNERID = ""
        End If
        ' The review date is today plus REVIEW_PERIOD days.
        supdate = Now.AddDays(REVIEW_PERIOD)
        If dtLinkCol.Rows.Count > 0 Then

            ' Builds the same parallel lists as the ODBC path: joined target names, source columns
            ' in matching order, and growing name prefixes for the row calculation.
            For cc As Integer = 0 To dtLinkCol.Rows.Count - 1
                If LinkColumnNames = "" Then

                    LinkColumnNames = dtLinkCol.Rows(cc).Item("COLUMN_NAME")
                Else
                    LinkColumnNames = LinkColumnNames & "," & dtLinkCol.Rows(cc).Item("COLUMN_NAME")
                End If
                LinkColArray.Add(dtLinkCol.Rows(cc).Item("LINK_COLUMN"))
                ColArrlist.Add(LinkColumnNames)
            Next

            ' A numeric parameter is a stored document number, which is written out to a temporary
            ' file first; any other value is used as a file path as given.
            If IsNumeric(ConnStr) Then

                FileName = CreateAndSaveFile(CInt(ConnStr))

            Else

                FileName = ConnStr
            End If

            ' An empty file name, which CreateAndSaveFile returns on failure, or a missing file
            ' both lead to the "File not found" message.
            If FileName <> "" And System.IO.File.Exists(FileName) = True Then
                If DATA_CONNECT_TYPE = "P" Then
                    SelectedData = Mod_ImportMPP.Get_Mpp_data(FileName)
                ElseIf DATA_CONNECT_TYPE = "S" Then
                    ' The spreadsheet range comes from the connection's select text after macro
                    ' expansion; an empty string ends the refresh with a message.
                    Dim xlRange As String = SqlStr
                    If xlRange <> "" Then
                        SelectedData = Mod_ImportXL.Get_XL_Range_Columns(FileName, xlRange)

                    Else
                        ExArrlist.Insert(count, "Cannot Locate Range " & xlRange & "in spreadsheet data source for table " & TableNO)
                        Exit Sub
                    End If

                End If
                ' The file is deleted once read, whether it was a temporary extract or the path
                ' supplied directly in ConnStr.
                If System.IO.File.Exists(FileName) = True Then
                    System.IO.File.Delete(FileName)
                End If
                ' An unreadable or empty source stops the refresh before any delete or insert, so
                ' a type-0 table keeps its old rows.
                If IsNothing(SelectedData) OrElse SelectedData.Rows.Count = 0 Then

                    ExArrlist.Insert(count, "Connection to Data Source for table  " & TableName & "fails")
                    Exit Sub
                End If
                If SelectedData.Rows.Count > 0 Then
                    FieldArray = LinkColumnNames.Split(",")

                    ' Stored in the module field MMData so the column types can be checked for
                    ' each link column.
                    MMData = objCommonFunc.SEL_ALLMMDATA

                    For i2 As Integer = 0 To SelectedData.Rows.Count - 1

                        ValuesString = ""

                        For i As Integer = 0 To LinkColArray.Count - 1
                            If i = 0 Then

                                ' checking that linkcolumn have colum_name in DataArraay
                                If Not IsNothing(MMData.Columns(FieldArray(i))) Then
                                    ' The first column follows the same strict rule as the ODBC
                                    ' path: a non-numeric value for a numeric target skips the row
                                    ' and raises an alert mail.
                                    If MMData.Columns(FieldArray(i)).DataType.ToString = "System.Decimal" Or MMData.Columns(FieldArray(i)).DataType.ToString = "System.Int32" Then
                                        If IsNumeric(SelectedData.Rows(i2).Item(LinkColArray.Item(i))) Then
                                            ValuesString = ValuesString & SelectedData.Rows(i2).Item(LinkColArray.Item(i))

                                            err = 0
                                        Else
                                            ValuesString = ValuesString & "NULL"

                                            DataErr = "Value feed into table " & TableName & "on ID " & TableNO & " is not numeric."
                                            USTAT = objCommonFunc.CheckUserStatus(TABLE_OWNER)
                                            If USTAT.Rows.Count > 0 Then
                                                objCommonFunc.DeleteFromMMalert(CStr(TableNO))
                                                SUCC = objCommonFunc.InserDataInMMalert(TABLE_OWNER, CStr(TableNO), DataErr)
                                                If SUCC Then
                                                    ErrorsOnExtDataRefresh(TableNO, CStr(TABLE_OWNER))
                                                End If
                                            End If
                                            err = 1

                                            Exit For
                                        End If
                                    Else
                                        ValuesString = ValuesString & "'" & SqlText(SelectedData.Rows(i2).Item(LinkColArray.Item(i))) & "'"
                                        err = 0
                                    End If
                                Else
                                    ' A target column missing from the MM data schema only records
                                    ' a message, and no value is appended for that position.
                                    ExArrlist.Insert(count, "Column " & FieldArray(i) & "not found in table " & " " & TableName)
                                End If

                            Else
                                If Not IsNothing(MMData.Columns(FieldArray(i))) Then
                                    If MMData.Columns(FieldArray(i)).DataType.ToString = "System.Decimal" Or MMData.Columns(FieldArray(i)).DataType.ToString = "System.Int32" Then
                                        If IsNumeric(SelectedData.Rows(i2).Item(LinkColArray.Item(i))) Then
                                            ValuesString = ValuesString & "," & SelectedData.Rows(i2).Item(LinkColArray.Item(i))
                                        Else
                                            ValuesString = ValuesString & ",NULL"
                                            DataErr = "Value feed into table " & TableName & "on ID " & TableNO & " is not numeric."
                                        End If
                                    Else
                                        ' Unlike the ODBC path, only a database null becomes NULL
                                        ' here; an empty string is written as ''.
                                        If IsDBNull(SelectedData.Rows(i2).Item(LinkColArray.Item(i))) Then
                                            ValuesString = ValuesString & ",NULL"
                                        Else
                                            ValuesString = ValuesString & "," & "'" & SqlText(SelectedData.Rows(i2).Item(LinkColArray.Item(i))) & "'"
                                        End If
                                    End If
                                Else
                                    ExArrlist.Insert(count, "Column " & FieldArray(i) & "not found in table " & " " & TableName)
                                End If

                            End If
                        Next

                        '' For IC DATA FEED AT TABLE LEVEL
                        If TIME_PERIOD = "I" Then
                            ' TIME_PERIOD is a ByVal copy, so converting it affects only this
                            ' call; after the first row it keeps the converted value.
                            TIME_PERIOD = "I"
                        ElseIf TIME_PERIOD = "Y" Then
                            TIME_PERIOD = Now.Year.ToString
                        ElseIf TIME_PERIOD = "Q" Then
                            Dim QuarterStart As String = CStr(FirstDayOfQuarter(Now))
                            Dim qparts As Array = QuarterStart.Split("/")
                            If qparts(0) >= 1 And qparts(0) <= 3 Then
                                TIME_PERIOD = "Q1" & "-" & qparts(2)
                            ElseIf qparts(0) >= 4 And qparts(0) <= 6 Then
                                TIME_PERIOD = "Q2" & "-" & qparts(2)

                            ElseIf qparts(0) >= 7 And qparts(0) <= 9 Then
                                TIME_PERIOD = "Q3" & "-" & qparts(2)
                            ElseIf qparts(0) >= 10 And qparts(0) <= 12 Then
                                TIME_PERIOD = "Q4" & "-" & qparts(2)
                            End If
                        ElseIf TIME_PERIOD = "M" Then

                            Reporting_Month = Now.Month
                            Reporting_Year = Now.Year
                            TIME_PERIOD = Reporting_Month & "-" & Reporting_Year
                        ElseIf TIME_PERIOD = "W" Then
                            TIME_PERIOD = Format(Math.Ceiling(Now.DayOfYear / 7), "00") & "-" & Now.Year
                        End If

                        ''    INSERT VALUES IN MM_Data
                        If DATA_CONNECT_REFRESH_TYPE = 0 Then

                            ' IsDeleted was reset by the caller for this connection, so the delete
                            ' happens once, before the first insert.
                            If IsDeleted = False Then

                                SUCC = objCommonFunc.DeleteRecordFromMMdata(TableNO)
                                IsDeleted = True
                            End If
                            System.Threading.Thread.Sleep(100)
                            Dim TimeStampParts As String() = New String(12) {Now.Day, "-", Now.Month, "-", Now.Year, "-", Now.Hour, ":", Now.Minute, ":", Now.Second, ":", Now.Millisecond}
                            stID = String.Concat(TimeStampParts)
                            If err <> 1 Then
                                SUCC = objCommonFunc.InsertInToMMdata(LinkColumnNames, ValuesString, TableNO, NODE_NUM, stID, TIME_PERIOD, REVIEW_PERIOD, TABLEOWNERID, supdate)
                                err = 0
                            End If
                        ElseIf DATA_CONNECT_REFRESH_TYPE = 1 Then
                            System.Threading.Thread.Sleep(100)
                            Dim TimeStampParts As String() = New String(12) {Now.Day, "-", Now.Month, "-", Now.Year, "-", Now.Hour, ":", Now.Minute, ":", Now.Second, ":", Now.Millisecond}
                            stID = String.Concat(TimeStampParts)
                            RecExi = objCommonFunc.CheckRecordIsExist(TableNO, TIME_PERIOD, stID)

                            If RecExi <> 1 AndAlso err <> 1 Then
                                SUCC = objCommonFunc.InsertInToMMdata(LinkColumnNames, ValuesString, TableNO, NODE_NUM, stID, TIME_PERIOD, REVIEW_PERIOD, TABLEOWNERID, supdate)
                                err = 0
                            End If
                        ElseIf DATA_CONNECT_REFRESH_TYPE = 2 Then
                            System.Threading.Thread.Sleep(100)
                            Dim TimeStampParts As String() = New String(12) {Now.Day, "-", Now.Month, "-", Now.Year, "-", Now.Hour, ":", Now.Minute, ":", Now.Second, ":", Now.Millisecond}
                            stID = String.Concat(TimeStampParts)
                            RecExi = objCommonFunc.CheckRecordIsExist(TableNO, TIME_PERIOD, stID)
                            If RecExi = 0 AndAlso err <> 1 Then
                                SUCC = objCommonFunc.InsertInToMMdata(LinkColumnNames, ValuesString, TableNO, NODE_NUM, stID, TIME_PERIOD, REVIEW_PERIOD, TABLEOWNERID, supdate)
                                err = 0
                            ElseIf err <> 1 Then
                                SUCC = objCommonFunc.UpdateRecordInMMdata(LinkColumnNames, ValuesString, TableNO, NODE_NUM, stID, TIME_PERIOD, REVIEW_PERIOD, TABLEOWNERID, supdate)
                                err = 0
                            End If

                        ElseIf DATA_CONNECT_REFRESH_TYPE = 3 AndAlso err <> 1 Then
                            ' As in the ODBC path, type 3 inserts with the current stID and skips
                            ' rows where err is 1.
                            SUCC = objCommonFunc.InsertInToMMdata(LinkColumnNames, ValuesString, TableNO, NODE_NUM, stID, TIME_PERIOD, REVIEW_PERIOD, TABLEOWNERID, supdate)
                            err = 0
                        End If
                    Next

                    'For refresh the data of all hierichally of that table
                    objPesudoTab.Row_Calculation_Tree(TableNO, stID, ColArrlist)

                    ' Runs only when at least one source row was read; the row calculation before
                    ' it receives the last row's id.
                    objCommonFunc.UpdateTableMMDEF(TableNO)


                End If
            Else
                ' The message does not include the path or the table.
                ExArrlist.Insert(count, "File not found at given location")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Prepares a value for a single-quoted SQL literal: a null becomes empty text and each quote
    ''' is doubled, so O'Neil becomes O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Formats a second count as a time of day, e.g. 3725 gives 01:02:05; counts of 24 hours or
    ''' more wrap, so 90000 gives 01:00:00.
    ''' </summary>
    Private Function SecondsToTime(ByVal dSeconds As Double) As String
        SecondsToTime = Format(DateAdd("s", dSeconds, "00:00:00"), "HH:mm:ss")
    End Function

    ''' <summary>
    ''' Replaces date macros in a query with literals for the current date. Macros are tested in a
    ''' fixed order; the first one found has all its occurrences replaced, and recursion handles the
    ''' rest. Text with an "@" but no known macro returns "FALSE"; text without "@" is returned
    ''' unchanged.
    ''' </summary>
    Public Function ChkSqlStrForMicro(ByVal SqlStr As String) As String
        Dim CalStartDate As String
        Dim StartDate As String
        Dim StartMonth As String
        Dim StartYear As String

        Dim CalEndDate As String
        Dim EndDate As String
        Dim EndMonth As String
        Dim EndYear As String

        Dim StartMonthStr As String
        Dim EndMonthStr As String
        Dim EndDays As String

        Dim CalQuarStartDate As String
        Dim QuarStartDate As Array

        Dim CalQuarEndDate As String
        Dim QuarEndDate As Array

        Dim CalStartWeek As String
        Dim StartWeek As Array
        Dim CalEndWeek As String
        Dim EndWeek As Array

        If SqlStr.Length > 0 Then

            ' A single "@" anywhere, even inside a literal, is enough to enter the macro checks.
            Dim index As Integer = SqlStr.LastIndexOf("@")
            If index >= 0 Then

                ' Year start is written day-first, e.g. "01/01/2024".
                If SqlStr.LastIndexOf("@SYEAR@") >= 0 Then
                    StartDate = "01/01"
                    StartYear = Now.Year
                    CalStartDate = StartDate & "/" & StartYear
                    SqlStr = SqlStr.Replace("@SYEAR@", CalStartDate)
                    SqlStr = ReplaceRemainingMacros(SqlStr)
                    Return SqlStr
                End If

                ' Year end is written as "31/12/" plus the current year.
                If SqlStr.LastIndexOf("@EYEAR@") >= 0 Then
                    EndDate = "31/12"
                    EndYear = Now.Year
                    CalEndDate = EndDate & "/" & EndYear
                    SqlStr = SqlStr.Replace("@EYEAR@", CalEndDate)
                    SqlStr = ReplaceRemainingMacros(SqlStr)
                    Return SqlStr
                End If

                ' Month start is written without padding the month, e.g. "01/3/2024" in March.
                If SqlStr.LastIndexOf("@SMONTH@") >= 0 Then
                    StartMonthStr = "01"
                    StartMonth = Now.Month
                    StartYear = Now.Year
                    CalStartDate = StartMonthStr & "/" & StartMonth & "/" & StartYear
                    SqlStr = SqlStr.Replace("@SMONTH@", CalStartDate)
                    SqlStr = ReplaceRemainingMacros(SqlStr)
                    Return SqlStr
                End If

                ' Month end uses the current month's length, e.g. "29/2/2024".
                If SqlStr.LastIndexOf("@EMONTH@") >= 0 Then
                    EndMonth = Now.Month
                    EndYear = Now.Year
                    EndDays = LastDayOfMonth()
                    CalEndDate = EndDays & "/" & EndMonth & "/" & EndYear
                    SqlStr = SqlStr.Replace("@EMONTH@", CalEndDate)
                    SqlStr = ReplaceRemainingMacros(SqlStr)
                    Return SqlStr
                End If

                ' The quarter start date is turned into culture-formatted text and its first two
                ' parts are swapped; from a month-first string, "4/1/2024" becomes "1/4/2024",
                ' matching the day-first form above.
                If SqlStr.LastIndexOf("@SQUARTER@") >= 0 Then
                    CalQuarStartDate = FirstDayOfQuarter(Now)
                    QuarStartDate = CalQuarStartDate.Split("/")
                    Dim SQSTR As String = QuarStartDate(1) & "/" & QuarStartDate(0) & "/" & QuarStartDate(2)
                    SqlStr = SqlStr.Replace("@SQUARTER@", SQSTR)
                    SqlStr = ReplaceRemainingMacros(SqlStr)
                    Return SqlStr
                End If

                ' Same swap for the quarter end, e.g. "6/30/2024" becomes "30/6/2024".
                If SqlStr.LastIndexOf("@EQUARTER@") >= 0 Then
                    CalQuarEndDate = LastDayOfQuarter(Now)
                    QuarEndDate = CalQuarEndDate.Split("/")
                    Dim EQSTR As String = QuarEndDate(1) & "/" & QuarEndDate(0) & "/" & QuarEndDate(2)
                    SqlStr = SqlStr.Replace("@EQUARTER@", EQSTR)
                    SqlStr = ReplaceRemainingMacros(SqlStr)
                    Return SqlStr
                End If

                ' The week runs Monday to Sunday; the Monday's date text gets the same
                ' first-two-part swap.
                If SqlStr.LastIndexOf("@SWEEK@") >= 0 Then
                    CalStartWeek = GetStartAndEndDatesOfCurrentWeeK("S")
                    StartWeek = CalStartWeek.Split("/")
                    Dim WSTR As String = StartWeek(1) & "/" & StartWeek(0) & "/" & StartWeek(2)
                    SqlStr = SqlStr.Replace("@SWEEK@", WSTR)
                    SqlStr = ReplaceRemainingMacros(SqlStr)
                    Return SqlStr
                End If

                If SqlStr.LastIndexOf("@EWEEK@") >= 0 Then
                    CalEndWeek = GetStartAndEndDatesOfCurrentWeeK("E")
                    EndWeek = CalEndWeek.Split("/")
                    Dim EWSTR As String = EndWeek(1) & "/" & EndWeek(0) & "/" & EndWeek(2)
                    SqlStr = SqlStr.Replace("@EWEEK@", EWSTR)
                    SqlStr = ReplaceRemainingMacros(SqlStr)
                    Return SqlStr
                End If

                ' Reached when "@" is present but no macro matched.
                Return "FALSE"

            End If
        End If
        Return SqlStr

    End Function

    ''' <summary>
    ''' Expands any further macros after one has been replaced. A "FALSE" result only means no known
    ''' macro remains, so the partly expanded text is kept instead.
    ''' </summary>
    Private Function ReplaceRemainingMacros(ByVal SqlStr As String) As String
        Dim Result As String = ChkSqlStrForMicro(SqlStr)
        If Result = "FALSE" Then
            Return SqlStr
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Returns the number of days in the current month as text, e.g. "29" for February 2024.
    ''' </summary>
    Friend Function LastDayOfMonth() As String
        Return System.DateTime.DaysInMonth(Now.Year, Now.Month)
    End Function

    ''' <summary>
    ''' Maps the month to quarter Q = (month - 1) \ 3 + 1 and returns day 1 of month 3Q - 2; May
    ''' gives Q = 2, so 1 April.
    ''' </summary>
    Public Function FirstDayOfQuarter(ByVal DateIn As Date) As Date
        Dim Q As Integer = (Month(DateIn) - 1) \ 3 + 1
        Return DateSerial(Year(DateIn), 3 * Q - 2, 1)
    End Function

    ''' <summary>
    ''' Day 0 of month 3Q + 1 is the last day of the quarter before it: Q2 gives day 0 of July,
    ''' which is 30 June, and Q4 uses month 13, which rolls to 31 December.
    ''' </summary>
    Public Function LastDayOfQuarter(ByVal DateIn As Date) As Date
        Dim Q As Integer = (Month(DateIn) - 1) \ 3 + 1
        Return DateSerial(Year(DateIn), 3 * Q + 1, 0)
    End Function

    ''' <summary>
    ''' Returns the Monday ("S") or the Sunday (any other code) of the current week as date text in
    ''' the current culture's format.
    ''' </summary>
    Private Function GetStartAndEndDatesOfCurrentWeeK(ByVal Dtype As String) As String

        ' Days back to Monday, e.g. Thursday gives -3, so the end of the week is 6 - 3 = 3 days
        ' ahead.
        Dim OffSetDt As Double = 0
        '***---( Adjust Date Offset to get 'Start' Week )---***
        Select Case Today.DayOfWeek
            Case DayOfWeek.Monday
                OffSetDt = 0
            Case DayOfWeek.Tuesday
                OffSetDt = -1
            Case DayOfWeek.Wednesday
                OffSetDt = -2
            Case DayOfWeek.Thursday
                OffSetDt = -3
            Case DayOfWeek.Friday
                OffSetDt = -4
            Case DayOfWeek.Saturday
                OffSetDt = -5
            Case DayOfWeek.Sunday
                OffSetDt = -6
        End Select

        If Dtype = "S" Then

            Return DateAdd(DateInterval.Day, OffSetDt, Today)
        Else
            '-Add-On 6 days to get range for end of week.
            Return DateAdd(DateInterval.Day, 6 + OffSetDt, Today)
        End If

    End Function

    ''' <summary>
    ''' Mails the owner's current alert text, used as both subject and body, when the owner is not
    ''' marked inactive and has an e-mail value; several addresses separated by ";" each become a
    ''' recipient.
    ''' </summary>
    Private Sub ErrorsOnExtDataRefresh(ByVal Table_NO As Integer, ByVal USER_ID As String)
        Dim USERMAIL As String
        Dim ALERTS As String = ""
        Dim FROMMAIL As String
        Dim NODATE As Date
        Dim objMail As MM_Mail.Mail
        Dim FromMailAddress As String = ""
        Dim ToMailAddress As String = ""
        FROMMAIL = ""

        USERMAIL = ""
        NODATE = Now
        Dim EBody As String = ""
        ' The alert text is read after the caller has stored the new message, so the mail includes
        ' it.
        If Not IsNothing(objCommonFunc.Get_MM_Alerts(USER_ID)) Then
            ALERTS = objCommonFunc.Get_MM_Alerts(USER_ID)
        End If



        ' Only send to active users
        If objPesudoTab.GetUser_Active(USER_ID) <> "N" Then
            USERMAIL = objPesudoTab.GetEmail(USER_ID)

            If USERMAIL <> "" Then

                ToMailAddress = USERMAIL
                Dim Mailadd As String = objPesudoTab.GetEmail(USER_ID).ToString()

                ' The same e-mail value is passed whole as the main address and also split into
                ' its ";" parts as the recipient list.
                Dim splitmailid() As String = Mailadd.Split(";")

                objMail = New MM_Mail.Mail
                objMail.SendMailToMultipleReceipent(FromMailAddress, ToMailAddress, splitmailid, Nothing, ALERTS, ALERTS, Nothing, 25)


            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes a stored document's bytes to a file under the application's temp folder and returns
    ''' its path, or "" when the document has no file name or the write fails.
    ''' </summary>
    Public Function CreateAndSaveFile(ByVal DocNo As Integer) As String
        Try


            Dim strPath As String
            Dim data As DataTable
            Dim chunksize As Integer = 500
            Dim barray As Byte() = Nothing
            Dim strDocType As String
            Dim strFile As String = ""

            Dim fs As FileStream
            Dim bw As BinaryWriter

            Dim i, FSize As Integer

            ' The blob query is expected to return the file bytes in the second column of its
            ' first row.
            data = objDocument.GET_DOC_BLOB(DocNo)

            strPath = objDocument.GetSubmittedFileName(DocNo)

            If strPath <> "" Then

                If Not data Is Nothing Then

                    ' Keeps only the part after the last "\" or "/" and prefixes a random number
                    ' to reduce name clashes; "C:\docs\plan.mpp" gives something like
                    ' "0.7055475plan.mpp". The +2 turns the zero-based index into the one-based
                    ' start just past the separator.
                    strPath = Rnd() & Mid(strPath, strPath.LastIndexOfAny(New Char() {"\"c, "/"c}) + 2)


                    ' The temp folder must already exist, otherwise creating the stream throws and
                    ' the function returns "".
                    strFile = System.AppDomain.CurrentDomain.BaseDirectory & "\temp\" & strPath

                    ' An existing file is deleted first because FileMode.CreateNew throws when the
                    ' file exists.
                    If File.Exists(strFile) = True Then
                        File.Delete(strFile)
                    End If
                    barray = CType(data.Rows(0)(1), Byte())
                    fs = New FileStream(strFile, FileMode.CreateNew)
                    bw = New BinaryWriter(fs)

                    FSize = barray.Length
                    ' Bytes are written one at a time; the writer is closed before the stream so
                    ' buffered bytes are flushed.
                    For i = 0 To FSize - 1
                        bw.Write(barray(i))
                    Next

                    bw.Close()
                    fs.Close()
                    fs.Dispose()
                End If
                ' When no blob is returned, strFile is still "", so the caller reports the file as
                ' not found.
                Return strFile
            Else
                Return ""
            End If
        Catch ex As Exception
            ' Unlike the other messages, this one is appended at the end of the list.
            ExArrlist.Add("Connection to data source for table")
            Return ""
        End Try
    End Function


End Module
