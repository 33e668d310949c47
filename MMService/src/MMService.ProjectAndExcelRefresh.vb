' Copies rows read from an external file into the MM data store for one configured table.
' REFRESH_DATA pairs each target column with a source link column from dtLinkCol, and reads the
' source through Get_Mpp_data or Get_XL_Range_Columns. It turns each source row into a
' comma-joined value list, typed against the columns that SEL_ALLMMDATA returns, and stamps it
' with a time period label. It then inserts or updates the row through objCommonFunc, according to
' the refresh type. It relies on class-level state set elsewhere: ConnStr and SqlStr name the
' source; IsDeleted, err, SUCC and RecExi carry flags across rows; and ExArrlist, at position
' count, collects connection and column messages.
Imports System.IO

Partial Public Class MMService
    Inherits System.ServiceProcess.ServiceBase

    ''' <summary>
    ''' Does nothing when dtLinkCol has no rows. Any exception ends the whole refresh, skips the
    ''' remaining rows and the UpdateTableMMDEF call, and is only written to the event log.
    ''' </summary>
    Private Sub REFRESH_DATA(ByRef dtLinkCol As DataTable, ByVal TableNO As Integer, ByVal TableName As String, ByVal NODE_NUM As Integer, ByVal TIME_PERIOD As String, ByVal DEFAULT_REVIEW As Integer, ByVal TABLE_OWNER As Integer, ByVal DATA_CONNECT_REFRESH_TYPE As Integer, ByVal DATA_CONNECT_TYPE As String)
        Dim ColStr As String = ""
        Dim ValueStr As String = ""
        Dim arValue As Array
        Dim arColumn As Array
        Dim qparts As Array
        Dim counter As Integer
        Dim col_cnt As Integer
        Dim RevID As String
        Dim Today As Date
        Dim dtExtData As New DataTable
        Dim arLinkColumn As New System.Collections.ArrayList
        Dim arMMColumn As New System.Collections.ArrayList
        Dim DefaultReview As Integer
        Dim strUpdate As String
        Dim QuarterStart As String

        Try
            If dtLinkCol.Rows.Count > 0 Then
                Dim tbl_cntt As Integer
                For tbl_cntt = 0 To dtLinkCol.Rows.Count - 1
                    Dim colname As String = dtLinkCol.Rows(tbl_cntt)("COLUMN_NAME").ToString
                    ' Sets "AVAILABLE" in the shared REMOVECOLLIST for each of the three special
                    ' columns this table links. Entries are never cleared here.
                    If colname = "TIMEPERIOD" Then
                        REMOVECOLLIST("TIMEPERIOD") = "AVAILABLE"
                    ElseIf colname = "ID" Then
                        REMOVECOLLIST("ID") = "AVAILABLE"
                    ElseIf colname = "VISIT_FREQ_DAYS" Then
                        REMOVECOLLIST("VISIT_FREQ_DAYS") = "AVAILABLE"
                    End If
                    ' ColStr becomes the comma-joined target column list: rows NAME and COST give
                    ' "NAME,COST". It is split back into arColumn later and passed whole to the
                    ' insert and update calls.
                    If ColStr = "" Then
                        ColStr = dtLinkCol.Rows(tbl_cntt)("COLUMN_NAME")
                    Else
                        ColStr = ColStr & "," & dtLinkCol.Rows(tbl_cntt)("COLUMN_NAME")
                    End If
                    ' arLinkColumn is filled in the same order as ColStr, so index col_cnt pairs
                    ' target arColumn(col_cnt) with source column arLinkColumn(col_cnt).
                    arLinkColumn.Add(dtLinkCol.Rows(tbl_cntt)("LINK_COLUMN"))
                    arMMColumn.Add(ColStr)
                Next

                ' DefaultReview is the number of days added to the current time to form Today, the
                ' review date written with every row. RevID is the owner number as text.
                If Not IsNothing(DEFAULT_REVIEW) Then
                    DefaultReview = DEFAULT_REVIEW
                End If
                If Not IsNothing(TABLE_OWNER) Then
                    RevID = TABLE_OWNER
                Else
                    RevID = ""
                End If
                ' With DEFAULT_REVIEW 30, Today is 30 days after the moment this line runs.
                Today = Now.AddDays(DefaultReview)
                Dim FileName As String
                Dim xlRange As String
                ' A numeric ConnStr is handed to CreateAndSaveFile, and the name it returns is
                ' used as the source file. Any other ConnStr is taken as the file path itself. An
                ' empty name skips the refresh.
                If IsNumeric(ConnStr) Then
                    FileName = CreateAndSaveFile(ConnStr)
                Else
                    FileName = ConnStr
                End If
                If FileName <> "" Then

                    ' Type "P" reads through Get_Mpp_data, and "S" reads the range named by the
                    ' shared SqlStr. Any other type leaves dtExtData as the empty new table, so no
                    ' row is written and UpdateTableMMDEF is not called.
                    If DATA_CONNECT_TYPE = "P" Then
                        dtExtData = Get_Mpp_data(FileName)
                    ElseIf DATA_CONNECT_TYPE = "S" Then
                        xlRange = SqlStr
                        dtExtData = Get_XL_Range_Columns(FileName, xlRange)
                    End If
                    If IsNumeric(FileName) Then
                        If File.Exists(FileName) = True Then
                            File.Delete(FileName)
                        End If
                    End If
                    ' A Nothing result is treated as a failed connection: a message goes into
                    ' ExArrlist at position count and no rows are written.
                    If IsNothing(dtExtData) Then
                        ExArrlist.Insert(count, "Connection to Data Source for table  " & TableName & "as detailed below.")
                    Else
                        If dtExtData.Rows.Count > 0 Then
                            arColumn = ColStr.Split(",")
                            Dim dtMMData As New DataTable
                            ' dtMMData is used only for its column schema, which decides per
                            ' target column whether a value is handled as numeric (Decimal or
                            ' Int32).
                            dtMMData = objCommonFunc.SEL_ALLMMDATA()
                            Dim s As Integer
                            For s = 0 To dtExtData.Rows.Count - 1
                                ValueStr = ""
                                For col_cnt = 0 To arLinkColumn.Count - 1
                                    ' The first column acts as the row check. A numeric target
                                    ' column with a non-numeric source value sets err to 1 and
                                    ' stops building this row, so the row is never written. In
                                    ' later columns a bad number only becomes NULL.
                                    If col_cnt = 0 Then
                                        If Not IsNothing(dtMMData.Columns(arColumn(col_cnt))) Then
                                            If (dtMMData.Columns(arColumn(col_cnt)).DataType.ToString = "System.Decimal") Or (dtMMData.Columns(arColumn(col_cnt)).DataType.ToString = "System.Int32") Then
                                                If IsNumeric(dtExtData.Rows(s).Item(arLinkColumn(col_cnt))) Then
                                                    ' In the first column a numeric value is appended
                                                    ' unquoted. In later columns numeric values are
                                                    ' quoted like text.
                                                    ValueStr = ValueStr & dtExtData.Rows(s).Item(arLinkColumn(col_cnt))
                                                    err = 0
                                                Else
                                                    ValueStr = ValueStr & "NULL"
                                                    DataErr = "Value feed into table " & TableName & "on ID " & TableNO & " is not numeric."
                                                    ' The alert is raised only if CheckUserStatus
                                                    ' returns rows for the owner. It replaces any
                                                    ' earlier alert for the table by deleting and then
                                                    ' inserting, and ErrorsOnExtDataRefresh runs only
                                                    ' when the insert reports success.
                                                    Dim dtUserID As DataTable = objCommonFunc.CheckUserStatus(TABLE_OWNER)
                                                    If dtUserID.Rows.Count > 0 Then
                                                        objCommonFunc.DeleteFromMMalert(TableNO)
                                                        SUCC = objCommonFunc.InserDataInMMalert(TABLE_OWNER, TableNO, DataErr)
                                                        If SUCC = True Then
                                                            ErrorsOnExtDataRefresh(TableNO, TABLE_OWNER)
                                                        End If
                                                    End If
                                                    err = 1
                                                    Exit For
                                                End If
                                            Else
                                                ' Single quotes are doubled as in SQL string
                                                ' literals and commas become spaces, so the only
                                                ' commas in ValueStr are the separators between
                                                ' values. The text it's 5, ok becomes 'it''s 5  ok'.
                                                ValueStr = ValueStr & "'" & dtExtData.Rows(s).Item(arLinkColumn(col_cnt)).ToString.Replace("'", "''").Replace(",", " ") & "'"
                                                err = 0
                                            End If
                                        Else
                                            ' A target column missing from dtMMData adds a message
                                            ' and appends no value for that column.
                                            ExArrlist.Insert(count, "Column " & arColumn(col_cnt) & "not found in table " & " " & TableName)
                                        End If
                                    Else
                                        If Not IsNothing(dtMMData.Columns(arColumn(col_cnt))) Then
                                            If (dtMMData.Columns(arColumn(col_cnt)).DataType.ToString = "System.Decimal") Or (dtMMData.Columns(arColumn(col_cnt)).DataType.ToString = "System.Int32") Then
                                                If IsNumeric(dtExtData.Rows(s).Item(arLinkColumn(col_cnt))) Then
                                                    ValueStr = ValueStr & "," & "'" & dtExtData.Rows(s).Item(arLinkColumn(col_cnt)).ToString.Replace("'", "''").Replace(",", " ") & "'"
                                                Else
                                                    ValueStr = ValueStr & "," & "NULL"
                                                    DataErr = "Value feed into table " & TableName & "on ID " & TableNO & " is not numeric."
                                                End If
                                            Else
                                                ' A DBNull in a non-numeric column becomes an empty
                                                ' quoted string rather than NULL.
                                                If IsDBNull(dtExtData.Rows(s).Item(arLinkColumn(col_cnt))) Then
                                                    ValueStr = ValueStr & "," & "''"
                                                Else
                                                    ValueStr = ValueStr & "," & "'" & dtExtData.Rows(s).Item(arLinkColumn(col_cnt)).ToString.Replace("'", "''").Replace(",", " ") & "'"
                                                End If
                                            End If
                                        Else
                                            ExArrlist.Insert(count, "Column " & arColumn(col_cnt) & "not found in table " & " " & TableName)
                                        End If
                                    End If
                                Next
                                ' TIME_PERIOD is reassigned inside the row loop. After the first
                                ' row it holds the finished label, which matches none of the
                                ' codes, so every row of this refresh gets the same label. "I" is
                                ' kept as it is.
                                If TIME_PERIOD = "I" Then
                                    TIME_PERIOD = "I"
                                ElseIf TIME_PERIOD = "Y" Then
                                    TIME_PERIOD = Now.Year.ToString
                                ElseIf TIME_PERIOD = "Q" Then
                                    ' qparts(0) is read as the month and qparts(2) as the year, so
                                    ' FirstDayOfQuarter's text must come as month/day/year. A
                                    ' first part of 4 gives "Q2-" followed by the third part.
                                    QuarterStart = FirstDayOfQuarter(Now)
                                    qparts = QuarterStart.Split("/")
                                    If qparts(0) >= 1 And qparts(0) <= 3 Then
                                        TIME_PERIOD = "Q1-" & qparts(2)
                                    ElseIf qparts(0) >= 4 And qparts(0) <= 6 Then
                                        TIME_PERIOD = "Q2-" & qparts(2)
                                    ElseIf qparts(0) >= 7 And qparts(0) <= 9 Then
                                        TIME_PERIOD = "Q3-" & qparts(2)
                                    ElseIf qparts(0) >= 10 And qparts(0) <= 12 Then
                                        TIME_PERIOD = "Q4-" & qparts(2)
                                    End If
                                ElseIf TIME_PERIOD = "M" Then
                                    ' The month is not padded: March gives "3-" followed by the
                                    ' year.
                                    Dim mon As String = Now.Month
                                    Dim yer As String = Now.Year
                                    TIME_PERIOD = mon & "-" & yer
                                ElseIf TIME_PERIOD = "W" Then
                                    ' The week of the year as the datasheets number it, the day of
                                    ' the year divided by 7 and rounded up, in two digits: day 8
                                    ' gives "02-" followed by the year.
                                    TIME_PERIOD = Format(Math.Ceiling(Now.DayOfYear / 7), "00") & "-" & Now.Year
                                End If
                                ' Type 0 replaces the table's data. The first row to reach here
                                ' deletes all MM data for TableNO, guarded by the shared
                                ' IsDeleted, which nothing here resets. Each row is then inserted.
                                If DATA_CONNECT_REFRESH_TYPE = 0 Then
                                    If Not IsDeleted Then
                                        SUCC = objCommonFunc.DeleteRecordFromMMdata(TableNO)
                                        IsDeleted = True
                                    End If

                                    ' The stamp is day, month and year joined by dashes, then
                                    ' hour:minute:second:millisecond, with no padding. The 100 ms
                                    ' pause before each stamp keeps consecutive rows' strUpdate
                                    ' texts distinct.
                                    System.Threading.Thread.Sleep(100)
                                    strUpdate = Now.Day & "-" & Now.Month & "-" & Now.Year & "-" & Now.Hour & ":" & Now.Minute & ":" & Now.Second & ":" & Now.Millisecond
                                    ' No refresh type writes ValueStr after a non-numeric first
                                    ' column.
                                    If err <> 1 Then
                                        SUCC = objCommonFunc.InsertInToMMdata(ColStr, ValueStr, TableNO, NODE_NUM, strUpdate, TIME_PERIOD, DefaultReview, RevID, Today)
                                        err = 0
                                    End If
                                ElseIf err = 1 Then
                                    ' A row whose numeric first column was not numeric is skipped.
                                ElseIf DATA_CONNECT_REFRESH_TYPE = 1 Then
                                    System.Threading.Thread.Sleep(100)
                                    strUpdate = Now.Day & "-" & Now.Month & "-" & Now.Year & "-" & Now.Hour & ":" & Now.Minute & ":" & Now.Second & ":" & Now.Millisecond
                                    ' Type 1 only adds rows: a row is inserted unless
                                    ' CheckRecordIsExist returns 1 for this table, period and
                                    ' stamp.
                                    RecExi = objCommonFunc.CheckRecordIsExist(TableNO, TIME_PERIOD, strUpdate)
                                    If RecExi <> 1 Then
                                        SUCC = objCommonFunc.InsertInToMMdata(ColStr, ValueStr, TableNO, NODE_NUM, strUpdate, TIME_PERIOD, DefaultReview, RevID, Today)
                                        err = 0
                                    End If
                                ElseIf DATA_CONNECT_REFRESH_TYPE = 2 Then
                                    System.Threading.Thread.Sleep(100)
                                    strUpdate = Now.Day & "-" & Now.Month & "-" & Now.Year & "-" & Now.Hour & ":" & Now.Minute & ":" & Now.Second & ":" & Now.Millisecond
                                    RecExi = objCommonFunc.CheckRecordIsExist(TableNO, TIME_PERIOD, strUpdate)
                                    If RecExi = 0 Then
                                        SUCC = objCommonFunc.InsertInToMMdata(ColStr, ValueStr, TableNO, NODE_NUM, strUpdate, TIME_PERIOD, DefaultReview, RevID, Today)
                                        err = 0
                                    Else
                                        SUCC = objCommonFunc.UpdateRecordInMMdata(ColStr, ValueStr, TableNO, NODE_NUM, strUpdate, TIME_PERIOD, DefaultReview, RevID, Today)
                                        err = 0
                                    End If
                                ElseIf DATA_CONNECT_REFRESH_TYPE = 3 Then
                                    System.Threading.Thread.Sleep(100)
                                    strUpdate = Now.Day & "-" & Now.Month & "-" & Now.Year & "-" & Now.Hour & ":" & Now.Minute & ":" & Now.Second & ":" & Now.Millisecond
                                    RecExi = objCommonFunc.CheckRecordIsExist(TableNO, TIME_PERIOD, strUpdate)
                                    If RecExi = 0 Then
                                        SUCC = objCommonFunc.InsertInToMMdata(ColStr, ValueStr, TableNO, NODE_NUM, strUpdate, TIME_PERIOD, DefaultReview, RevID, Today)
                                        err = 0
                                    Else
                                        SUCC = objCommonFunc.UpdateRecordInMMdata(ColStr, ValueStr, TableNO, NODE_NUM, strUpdate, TIME_PERIOD, DefaultReview, RevID, Today)
                                        err = 0
                                    End If
                                End If
                            Next
                            ' Runs once after all source rows have been processed, whether or not
                            ' any row was written.
                            objCommonFunc.UpdateTableMMDEF(TableNO)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Only ex.Message is logged, and nothing is rethrown to the caller.
            EventLog.WriteEntry("Error in Refresh_DATA ...Exception Message is  " & ex.Message & " in Lanmetec Service")
        End Try

    End Sub
End Class
