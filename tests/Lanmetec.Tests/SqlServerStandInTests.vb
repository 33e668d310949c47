Imports System.Data.SqlClient
Imports PrivaNor
Imports Xunit

' ValtaNix.SQLDataHelper as every job reaches the database (provider "SqlServer", the SQL Server stand-in over the
' tables and procedures of db/). A failure is logged by Error_.WriteErrorLog, which needs a web request and
' throws outside one, after the helper has kept the error and rolled back: the error tests look past that throw.
Public Class SqlServerStandInTests
    ''' <summary>
    ''' xUnit makes a new instance for every test, so every test gets its own helper on this
    ''' connection.
    ''' </summary>
    Private ReadOnly Db As New ValtaNix.SQLDataHelper With {.ConnectionString = "Server=127.0.0.1;UID=lanmetec;Password=lanmetec;Initial catalog=lanmetec;"}
    ''' <summary>
    ''' A fresh random number per test serves as document number, node number and, negated, table
    ''' number. This keeps each test's rows apart from other tests and from earlier runs.
    ''' </summary>
    Private ReadOnly DocNo As Integer = New Random().Next(1000000, 2000000)

    ''' <summary>
    ''' The arguments after type alternate name and value, so p must have an even length. Req(x, t,
    ''' "DOC_NO", 5) adds the parameter DOC_NO = 5.
    ''' </summary>
    Private Shared Function Req(command As String, type As CommandType, ParamArray p As Object()) As DataRequest
        Dim r As New DataRequest("SqlServer") With {.RequestCommand = command, .RequestCommandType = type}
        For i = 0 To p.Length - 1 Step 2
            r.AddParameter(CStr(p(i)), p(i + 1))
        Next
        Return r
    End Function

    <Fact>
    Public Sub DocumentBlob_StoredByProcedure_ReadsBackWhole()
        ' A bound of 20000 gives 20001 bytes, filled from a generator seeded with DocNo.
        Dim blob(20000) As Byte
        Call New Random(DocNo).NextBytes(blob)
        ' The stored procedure is expected to report exactly one row affected.
        Assert.Equal(1, Db.ExecuteNonQuery(Req("INS_MMDOCBLOB", CommandType.StoredProcedure, "DOC_BLOB", blob, "DOC_NO", DocNo)))
        Dim dt = Db.ExecuteDataTable(Req("SEL_DOC_IN_BLOB", CommandType.StoredProcedure, "DOC_NO", DocNo))
        Assert.Equal(blob, CType(dt.Rows(0)("DOC_BLOB"), Byte()))
    End Sub

    <Fact>
    Public Sub TextCommands_CountRowsAndReadTSql()
        Dim ins = "INSERT INTO MMDOCUMENT(DOC_REF, NODE_NUM, DOC_STATUS) VALUES('a\b', " & DocNo & ", 'N');"
        ' Two INSERTs in one text command are expected to report their affected rows summed, 1 + 1
        ' = 2. The backslash in 'a\b' is an ordinary character in T-SQL.
        Assert.Equal(2, Db.ExecuteNonQuery(Req(ins & ins, CommandType.Text)))
        Assert.Equal(2, Db.ExecuteNonQuery(Req("UPDATE MMDOCUMENT SET DOC_STATUS = 'I' WHERE NODE_NUM = " & DocNo, CommandType.Text)))
        ' DOC_DESC was never set, so ISNULL falls back to DOC_REF and 'a\b' + '!' reads back as
        ' "a\b!". The bracketed column alias and @N parameter are read as T-SQL.
        Assert.Equal("a\b!", Db.ExecuteAndReadString(Req("SELECT TOP 1 ISNULL([DOC_DESC], DOC_REF) + '!' AS [Return Value] FROM MMDOCUMENT WHERE NODE_NUM = @N", CommandType.Text, "N", DocNo), "Return Value"))
    End Sub

    <Fact>
    Public Sub TransactionList_FailingItem_RollsBackTheEarlierOnes()
        Dim work As New ArrayList From {
            Req("INSERT INTO MMDOCUMENT(DOC_REF, NODE_NUM) VALUES('t', " & DocNo & ")", CommandType.Text),
            Req("INS_MMDOCBLOB", CommandType.StoredProcedure, "DOC_NO", DocNo, "NO_SUCH", 1)}
        ' Only the second request is marked transactional with commit, and it names a parameter
        ' the procedure does not have, so it fails after the first insert ran.
        CType(work(1), DataRequest).RequestTransactional = True
        CType(work(1), DataRequest).RequestCommit = True
        ' Record.Exception absorbs the throw from error logging described in the header, so the
        ' assertion after it still runs.
        Record.Exception(Sub() Db.ExecuteNonQueryTransactional(work))
        ' A count of zero shows the first request's insert was rolled back with the failing one.
        Assert.Equal(0, Db.ExecuteAndReadInteger(Req("SELECT COUNT(*) AS CNT FROM MMDOCUMENT WHERE NODE_NUM = " & DocNo, CommandType.Text), "CNT"))
    End Sub

    <Fact>
    Public Sub SqlError_ComesBackAsRequestException()
        Dim r = Req("SELECT NO_SUCH FROM MMDOCUMENT", CommandType.Text)
        Record.Exception(Sub() Db.ExecuteDataTable(r))
        ' The helper keeps the SQL error on the request itself, whatever it throws afterwards.
        Assert.IsType(Of SqlException)(r.RequestException)
    End Sub

    <Fact>
    Public Sub ServiceDataRefresh_EmptyCellsAndDayMonthNameDates_AreWrittenAsSqlServerWould()
        ' What the service's external data refresh sends for empty number and date cells (CommonFunctions.InsertInToMMdata).
        Dim f As New MM_CommonFunctions.CommonFunctions("SqlServer", Db.ConnectionString)
        ' Empty strings go to a number and a date column. TABLENO -DocNo keeps the row apart from
        ' real tables, and the last date is expected in NEXT_VISIT_DATE.
        Assert.True(f.InsertInToMMdata("VALUE1,DATE1", "'',''", -DocNo, 0, "1", "I", 0, "", New Date(2024, 3, 5, 23, 59, 59)))
        Dim row = Db.ExecuteDataTable(Req("SELECT VALUE1, DATE1, NEXT_VISIT_DATE FROM MMDATA WHERE TABLENO = " & -DocNo, CommandType.Text)).Rows(0)
        ' The empty cells are expected to read back as 0 and 1 January 1900.
        Assert.Equal({0D, New Date(1900, 1, 1), New Date(2024, 3, 5, 23, 59, 59)}, row.ItemArray)
    End Sub

    <Fact>
    Public Sub ServiceDataRefresh_MonthFirstDateText_StaysTextInTextColumnsAndIsADateInDateColumns()
        Dim f As New MM_CommonFunctions.CommonFunctions("SqlServer", Db.ConnectionString)
        ' The same text goes into a text column and a date column.
        Assert.True(f.InsertInToMMdata("ADDRESS1,DATE1", "'01/12/2026','01/12/2026'", -DocNo, 0, "1", "I", 0, "", Now))
        Dim row = Db.ExecuteDataTable(Req("SELECT ADDRESS1, DATE1 FROM MMDATA WHERE DATE1 = '01/12/2026' AND TABLENO = " & -DocNo, CommandType.Text)).Rows(0)
        ' The text column keeps "01/12/2026" verbatim, while the date column reads it month first
        ' as 12 January 2026, which is also how the WHERE clause matched it.
        Assert.Equal({"01/12/2026", New Date(2026, 1, 12)}, row.ItemArray)
    End Sub
End Class
