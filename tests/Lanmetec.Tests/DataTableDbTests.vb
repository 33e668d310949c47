Imports System.Data
Imports PrivaNor
Imports Xunit

' Data tables, columns, table data and the service's meta totals against the real database through the
' SQL Server stand-in. The procedure calls of 092 BrateZo (PseudoTables) are made here
' the way it makes them: a DataRequest run by ValtaNix.SQLDataHelper. Each test works on its own new table.
Public Class DataTableDbTests
    ''' <summary>
    ''' Tests table definitions, column definitions, table data and the meta totals the service
    ''' writes, all against the real database. NewTable creates each test's own table through the
    ''' same stored procedures the application calls, tagged with a random Node. xUnit builds a new
    ''' class instance for each test, so Node, and with it the table name, differs from test to
    ''' test.
    ''' </summary>
    Private Const P As String = "SqlServer"
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Db As New ValtaNix.SQLDataHelper With {.ConnectionString = Cn}
    Private ReadOnly Node As Integer = New Random().Next(100000, 900000)

    ''' <summary>
    ''' Builds a stored-procedure request from alternating name and value arguments, for example
    ''' Sp("X", "TABLENO", 5) adds TABLENO = 5. An odd count of arguments fails on the missing
    ''' value.
    ''' </summary>
    Private Shared Function Sp(name As String, ParamArray a As Object()) As DataRequest
        Dim r As New DataRequest(P) With {.RequestCommand = name, .RequestCommandType = CommandType.StoredProcedure}
        For i = 0 To a.Length - 1 Step 2
            r.AddParameter(CStr(a(i)), a(i + 1))
        Next
        Return r
    End Function

    ' As PseudoTables.Insert_MMTableDef and INSERT_MMCOLUMNDEF send them (a column with a meta name is a meta column).
    Private Function NewTable(Optional metaColumn As String = Nothing) As Integer
        ' INS_MMTABLEDEF returns the new table number in its TABLEID column. The name includes
        ' Node, so it is unique for each test.
        Dim t = Db.ExecuteAndReadInteger(Sp("INS_MMTABLEDEF", "TABLE_NAME", "Sales " & Node, "MULTI_REC", "Y", "SHARABLE", "N",
            "NODE_NO", Node, "EDIT_TYPE", 1, "TIME_PERIOD", "M", "ACTIVE", "Y", "CREATE_DATE", Now, "CREATED_BY", "1",
            "TABLE_OWNER", "1", "DEFAULT_REVIEW", ""), "TABLEID")
        If metaColumn IsNot Nothing Then
            ' Giving the column a META_NAME ("AMT" plus Node) and META_GROUP 1 is what makes it a
            ' meta column.
            Db.ExecuteNonQuery(Sp("INS_MMCOLUMNDEF", "TABLENO", t, "COLUMN_NAME", metaColumn, "COLUMN_DESC", "Amount",
                "COLUMN_LABEL", "Amount", "COLUMN_MAXLEN", "10", "META_NAME", "AMT" & Node, "META_GROUP", "1", "SHOW_TYPE", "1"))
        End If
        Return t
    End Function

    ''' <summary>
    ''' Reads the integer from a column named N, so each counting query must alias its count AS N.
    ''' </summary>
    Private Function Rows(sql As String) As Integer
        Return Db.ExecuteAndReadInteger(New DataRequest(P) With {.RequestCommand = sql, .RequestCommandType = CommandType.Text}, "N")
    End Function

    <Fact>
    Public Sub NewTable_IsFoundByTheCommonLookups()
        Dim t = NewTable()
        Assert.True(t > 0)
        Dim common As New MM_CommonFunctions.CommonFunctions(P, Cn)
        ' A negated table number matches no table, and the lookup then returns -1 instead of
        ' throwing.
        Assert.Equal(Node, common.GET_NODENO_FOR_TABLE(t))
        Assert.Equal("Sales " & Node, common.SELECT_WATCH_DESCRIPTION(t, "T"))
        Assert.Equal(-1, common.GET_NODENO_FOR_TABLE(-t))
    End Sub

    <Fact>
    Public Sub MetaColumns_AreChartedFromTheServicesTotalRows()
        Dim t = NewTable("VALUE1")
        Dim matrix As New MM_Matrix.Matrix(P, Cn)
        Dim cols = matrix.Sel_Data_MMColumndef(New ArrayList From {t})
        ' A meta column is charted with NODE_NO on its X axis.
        Assert.Equal("NODE_NO", cols.Rows(0)("SHOW_X"))
        Assert.Equal(1, CInt(matrix.FindTableNo_GroupByMeta(New ArrayList From {t}).Rows(0)("META_GROUP")))
        Dim col = Db.ExecuteDataTable(Sp("SVR_SEL_COLUMN_MMCOLUMNDEF", "TABLENO", t)).Rows(0)
        ' The procedure returns the column name first and its grouping column second.
        Assert.Equal({"VALUE1", "NODE_NO"}, {col(0), col(1)})
        ' What the service writes (PseudoTables.SERVICE_INS_MMDATA_RECAL_META), beside one row of data.
        Db.ExecuteNonQuery(New DataRequest(P) With {.RequestCommandType = CommandType.Text, .RequestCommand =
            "INSERT INTO MMDATA(TABLENO,TIMEPERIOD,ID,NODE_NO,VALUE1 )VALUES(" & t & ",'03-2024','*META*" & Node & "*NODE_NO=" & Node & "'," & Node & ",'42');" &
            "INSERT INTO MMDATA(TABLENO,TIMEPERIOD,ID,NODE_NO,VALUE1) VALUES(" & t & ",'03-2024','1'," & Node & ",'42')"})
        ' Two rows with VALUE1 = 42 exist for this node and period. Single asserts that exactly
        ' one of them comes back for the chart.
        Dim chart = matrix.FindMatricData("VALUE1", "NODE_NO", CStr(Node), t, "'03-2024'")
        Assert.Equal(42.0, CDbl(chart.Rows.Cast(Of DataRow)().Single()("VALUE1")))
        ' SVR_DEL_MMDATA removes exactly one of the two rows, and the count afterwards shows the
        ' other remains.
        Assert.Equal(1, Db.ExecuteNonQuery(Sp("SVR_DEL_MMDATA", "TABLENO", t)))
        Assert.Equal(1, Rows("SELECT COUNT(*) AS N FROM MMDATA WHERE TABLENO = " & t))
    End Sub

    <Fact>
    Public Sub RecalcFlag_IsSetOnlyForTablesWithMetaColumns_AndClearedByTheService()
        Dim plain = NewTable(), meta = NewTable("VALUE2")
        ' A table without meta columns matches no row (0 affected), while the meta table is
        ' flagged (1 affected).
        Assert.Equal(0, Db.ExecuteNonQuery(Sp("UPD_RECALC_NEEDED", "TABLENO", plain)))
        Assert.Equal(1, Db.ExecuteNonQuery(Sp("UPD_RECALC_NEEDED", "TABLENO", meta)))
        ' The first column of SVR_SEL_TABLE_MMTABLEDEF holds the table numbers due for
        ' recalculation.
        Dim due = Db.ExecuteDataTable(Sp("SVR_SEL_TABLE_MMTABLEDEF")).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r(0))).ToList()
        Assert.Contains(meta, due)
        Assert.DoesNotContain(plain, due)
        ' SVR_UPD_MMTABLEDEF clears the flag, which the count of 'Y' rows below confirms.
        Assert.Equal(1, Db.ExecuteNonQuery(Sp("SVR_UPD_MMTABLEDEF", "TABLENO", meta)))
        Assert.Equal(0, Rows("SELECT COUNT(*) AS N FROM MMTABLEDEF WHERE RECALC_NEEDED = 'Y' AND TABLENO = " & meta))
    End Sub

    <Fact>
    Public Sub SubGridUpdate_SetsOneNamedColumn_AndRefusesAnythingElse()
        Dim t = NewTable()
        Db.ExecuteNonQuery(New DataRequest(P) With {.RequestCommandType = CommandType.Text,
            .RequestCommand = "INSERT INTO MMDATA(TABLENO,TIMEPERIOD,ID,NAME) VALUES(" & t & ",'I','7','x')"})
        ' The table number, ID and value all go as strings, and COLNAME must name a single column.
        Assert.Equal(1, Db.ExecuteNonQuery(Sp("UPD_SUBGRID_MMDATA", "TABLENO", CStr(t), "ID", "7", "TIMEPERIOD", "I", "COLNAME", "VALUE3", "COLVALUE", "5")))
        ' Record.Exception swallows whatever this call throws. The count below then shows that
        ' NAME stayed 'x' and VALUE3 stayed 5, whether the call threw or changed nothing.
        Record.Exception(Sub() Db.ExecuteNonQuery(Sp("UPD_SUBGRID_MMDATA", "TABLENO", CStr(t), "ID", "7", "TIMEPERIOD", "I",
            "COLNAME", "NAME='y', VALUE3", "COLVALUE", "6")))
        Assert.Equal(1, Rows("SELECT COUNT(*) AS N FROM MMDATA WHERE NAME = 'x' AND VALUE3 = 5 AND TABLENO = " & t))
    End Sub
End Class
