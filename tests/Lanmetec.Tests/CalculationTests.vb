Imports System.Data
Imports PrivaNor
Imports Xunit

' The calculations (092 BrateZo) and the Excel link (127 MMComLib11Vx), through the script-control and Excel
' stand-ins; the row calculation runs against the database through the SQL Server stand-in.
Public Class CalculationTests
    ''' <summary>
    ''' Tests the formula parser, the row recalculation, the mapping of a period to a subgrid period
    ''' and the Excel named-range reader. The row tests write column definitions and one MMDATA row
    ''' under a random table number. They then call Start_RowCalculation and read the row back
    ''' through the same SQLDataHelper, so the database must be reachable. P names the provider that
    ''' every DataRequest and RowCalculation here is built for.
    ''' </summary>
    Private Const P As String = "SqlServer"
    ''' <summary>
    ''' The LANMETEC_DB environment variable overrides the built-in local connection string, so the
    ''' tests can run against another server unchanged.
    ''' </summary>
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Db As New ValtaNix.SQLDataHelper With {.ConnectionString = Cn}

    ''' <summary>
    ''' Sends plain SQL text with no parameters, so callers build the values into the string
    ''' themselves.
    ''' </summary>
    Private Sub Sql(s As String)
        Db.ExecuteNonQuery(New DataRequest(P) With {.RequestCommand = s, .RequestCommandType = CommandType.Text})
    End Sub

    <Fact>
    Public Sub Parse_AcceptsAFormulaOfKnownColumnsAndNamesAMissingBracket()
        Dim cols As New ArrayList From {"VALUE1", "VALUE2"}
        ' Parse returns its verdict as text, not a Boolean. A known column written in lower case
        ' (value1) still passes, VALUE9 is absent from cols and gives "False", and an unclosed
        ' bracket returns the error message.
        Assert.Equal("True", New BrateZo.Calculation().Parse("((value1 + 2) * VALUE2) / 4", cols))
        Assert.Equal("False", New BrateZo.Calculation().Parse("VALUE1 + VALUE9", cols))
        Assert.Equal("Parsing of string failed, missing ')' parenthesis!!!", New BrateZo.Calculation().Parse("(VALUE1 + 2", cols))
    End Sub

    <Fact>
    Public Sub RowCalculation_WritesTheColumnsComputedFromTheChangedValue()
        ' A random table number from 100000 to 899999 keeps this test's definitions and rows apart
        ' from those of other tests sharing the database.
        Dim t = New Random().Next(100000, 900000)
        Sql("INSERT INTO MMCOLUMNDEF(TABLENO,COLUMN_NAME,COLUMN_CALC,VALID_FORMAT) VALUES(" & t & ",'VALUE3','VALUE1 * 2 + VALUE2','')")
        Sql("INSERT INTO MMCOLUMNDEF(TABLENO,COLUMN_NAME,COLUMN_CALC,VALID_FORMAT) VALUES(" & t & ",'VALUE4','VALUE10 + VALUE1','')")
        Sql("INSERT INTO MMDATA(TABLENO,TIMEPERIOD,ID,VALUE1,VALUE2,VALUE10) VALUES(" & t & ",'032024','A','1','4','7')")
        ' VALUE1 changes to 5. The definitions then give VALUE3 = 5 * 2 + 4 = 14 and VALUE4 =
        ' VALUE10 + VALUE1 = 7 + 5 = 12.
        Call New BrateZo.RowCalculation(P, Cn).Start_RowCalculation(t, "A", "032024", "VALUE1", "5", "")
        Dim row = Db.ExecuteDataTable(New DataRequest(P) With {.RequestCommand = "SELECT VALUE1, VALUE3, VALUE4 FROM MMDATA WHERE TABLENO=" & t, .RequestCommandType = CommandType.Text}).Rows(0)
        ' The columns come back as Decimal, so the expected values are Decimal literals; Double or
        ' Integer would not compare equal.
        Assert.Equal({5D, 14D, 12D}, {row(0), row(1), row(2)})
    End Sub

    <Fact>
    Public Sub RowCalculation_TakesAStoredTextAsTextNotAsScript()
        Dim t = New Random().Next(100000, 900000)
        Sql("INSERT INTO MMCOLUMNDEF(TABLENO,COLUMN_NAME,COLUMN_CALC,VALID_FORMAT) VALUES(" & t & ",'NAME','VALUE1 & TIMEPERIOD','')")
        Sql("INSERT INTO MMDATA(TABLENO,TIMEPERIOD,ID,VALUE1) VALUES(" & t & ",'Q12024','A','1')")
        ' With VALUE1 set to 5, the definition VALUE1 & TIMEPERIOD joins "5" and the period text
        ' "Q12024" into "5Q12024". The period is used as a literal string, not evaluated.
        Call New BrateZo.RowCalculation(P, Cn).Start_RowCalculation(t, "A", "Q12024", "VALUE1", "5", "")
        Assert.Equal("5Q12024", Db.ExecuteDataTable(New DataRequest(P) With {.RequestCommand = "SELECT NAME FROM MMDATA WHERE TABLENO=" & t, .RequestCommandType = CommandType.Text}).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub SubGridPeriod_OfWeek53_IsTheFourthQuarter_AndOfAMonth_IsInstantForAnInstantTable()
        ' Week 53 of 2026 in a weekly table falls in the fourth quarter of a quarterly subgrid,
        ' and a month of a table whose subgrid type is "I" maps to "I" itself.
        Assert.Equal("Q4-2026", New ZenleVan.EditDataSheetDataEntry().TP_MMSUBGRID("53-2026", "W", "Q"))
        Assert.Equal("I", New ZenleVan.EditDataSheetDataEntry().TP_MMSUBGRID("05-2026", "M", "I"))
    End Sub

    <Fact>
    Public Sub Parse_AcceptsIntOfOneDigitAndDayOfToday()
        ' The column list is empty, so passing shows that INT, DAY and TODAY are accepted as
        ' functions, not looked up as columns.
        Assert.Equal("True", New BrateZo.Calculation().Parse("INT(5)", New ArrayList))
        Assert.Equal("True", New BrateZo.Calculation().Parse("DAY(TODAY) + 1", New ArrayList))
    End Sub

    <Fact>
    Public Sub ExcelLink_ReadsTheNamedRangesOfAWorkbook()
        ' The GUID in "N" form (32 hex digits, no dashes) gives each run its own temporary
        ' workbook name.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "calc" & Guid.NewGuid().ToString("N") & ".xls")
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook()
        book.CreateSheet("Sheet1")
        Dim name = book.CreateName()
        name.NameName = "Costs"
        ' The range spans columns B to D, so MM_GetExcelColumns below returns them with a leading
        ' comma: ",B,C,D".
        name.RefersToFormula = "Sheet1!$B$2:$D$9"
        Using f = IO.File.Create(path)
            book.Write(f)
        End Using
        Dim excel As New MMComLib11Vx.CommanClass_MMData
        Assert.Equal("Costs", excel.GetExcelRange(path))
        Assert.Equal(",B,C,D", excel.MM_GetExcelColumns(path, "Costs"))
        Assert.Equal("Test Connection Succeeded!!!", excel.TestExcelConnection(path, "Costs"))
        Assert.Equal("Sheet1", excel.MM_GetSheetName(path))
        IO.File.Delete(path)
    End Sub
End Class
