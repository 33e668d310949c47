Imports System.Data
Imports OpenQA.Selenium
Imports Xunit

' The data entry and data summary grids in a real browser. Each test signs in as its own user, owner of a node
' and of a monthly data table (NAME mandatory, VALUE1, VALUE2 in the format #,###, VALUE3 = VALUE1 * 2 + VALUE2) holding
' the rows Apple 1 2 4 and Pear 3 1 7 of this month.
Public Class WebGridBrowserTests
    Implements IDisposable
    Private Const P As String = "SqlServer"
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    ''' <summary>
    ''' Period is the current month as MM-yyyy, so December 2026 gives "12-2026". The seeded rows
    ''' are stored under it, and every Rows() result begins with it.
    ''' </summary>
    Private ReadOnly Period As String = Now.ToString("MM-yyyy")
    ''' <summary>
    ''' The constructor sets these fields. xUnit builds a new instance for each test and disposes it
    ''' afterwards, so every test gets its own user, node, table and browser.
    ''' </summary>
    Private ReadOnly User As Integer, Node As Integer, T As Integer, B As Browser

    Public Sub New()
        ' The tagged code is passed as both USER_CODE and USER_NAME through the single @p0.
        Sql("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE) VALUES (@p0, @p0, 'Y', 'C')", "GB" & Tag)
        User = New MM_CommonFunctions.CommonFunctions(P, Cn).GRANT_GET_USERID("GB" & Tag)
        Node = New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("Node" & Tag, "PRJ", "syn", "A", Now, User, User, Nothing, Nothing)
        T = NewTable("Stock " & Tag, "M")
        ' Only NAME is mandatory, and only Price carries a format, which is why Price shows "2" in
        ' the grid while Qty and Total show "1.00" and "4.00".
        Col(T, "NAME", "Name", mandatory:="Y") : Col(T, "VALUE1", "Qty") : Col(T, "VALUE2", "Price", format:="#,###")
        Col(T, "VALUE3", "Total", "VALUE1 * 2 + VALUE2")
        ' VALUE3 is seeded already computed: Apple 1 * 2 + 2 = 4, Pear 3 * 2 + 1 = 7. So the
        ' formula and the stored totals agree before any edit.
        Row(T, Period, "r1", "Apple", 1, 2, 4) : Row(T, Period, "r2", "Pear", 3, 1, 7)
        ' The browser is created last, signed in as the new user, after the data it will show
        ' exists.
        B = New Browser(CStr(User))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        B.Dispose()
    End Sub

    Private Function NewTable(name As String, period As String) As Integer
        ' The period code is passed through: "M" is used for the monthly main table and "I" for
        ' the lookup tables. Node and User are the owners.
        Return New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef(name, "syn", "Y", "N", Node, 3, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
            period, Nothing, "Y", Now, User, User, 0, Nothing, Nothing)
    End Function

    Private Sub Col(table As Integer, name As String, label As String, Optional calc As String = "", Optional mandatory As String = "N",
                    Optional format As String = "", Optional validTable As Object = Nothing)
        ' The label goes into both COLUMN_DESC and COLUMN_LABEL through the shared @p2, and every
        ' column is limited to 10 characters. A lookup column checks against the NAME column of
        ' its valid table and displays STATUS1. With no validTable, DBNull leaves VALID_TABLE
        ' null.
        Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN, COLUMN_CALC, VALID_FORMAT, COLUMN_MANDATORY, VALID_TABLE, VALID_COLUMN, VALID_DISPLAY) " &
            "VALUES (@p0, @p1, @p2, @p2, 10, @p3, @p4, @p5, @p6, 'NAME', 'STATUS1')", table, name, label, calc, format, mandatory, If(validTable, DBNull.Value))
    End Sub

    Private Sub Row(table As Integer, period As String, id As String, name As String, ParamArray v As Object())
        ' v supplies VALUE1, VALUE2 and VALUE3 in order, so fewer than three values throws.
        ' STATUS1 gets the lower-cased name, which is what a lookup list shows while VALID_DISPLAY
        ' is STATUS1.
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, VALUE1, VALUE2, VALUE3, STATUS1, NODE_NO) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
            table, period, id, name, v(0), v(1), v(2), name.ToLower(), Node)
    End Sub

    Private Function Rows() As String
        ' Ordering by NAME puts a new Kiwi row between Apple and Pear. QueryText joins columns
        ' with "," and rows with ";", and values come back with two decimals, as in "2.00".
        Return QueryText("SELECT TIMEPERIOD, NAME, VALUE1, VALUE2, VALUE3 FROM MMDATA WHERE TABLENO = @p0 ORDER BY NAME", T)
    End Function

    Private Sub OpenEntry()
        B.Open("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & T & "&NodeNo=" & Node)
    End Sub

    ''' <summary>The grid as the user sees it: rows by ;, cells by | (a box's value, else the cell's text; a tick box empty).</summary>
    Private Function Grid() As String
        ' The header row comes first, and the first cell of each row is the tick column. That is
        ' why every row starts with "|", as in "|Name|Qty|Price|Total".
        Return CStr(B.Script("return [].map.call(document.getElementById('gridbox').firstChild.rows, function (tr) { return [].map.call(tr.cells, " &
            "function (td) { var e = td.querySelector('input'); return e ? (e.type == 'checkbox' ? '' : e.value) : td.textContent; }).join('|'); }).join(';')"))
    End Function

    ''' <summary>The grid row whose name cell holds name (the last row for "").</summary>
    Private Function GridRow(name As String) As IWebElement
        ' td[2] is the name cell after the tick cell. Matching either its text or its box's value
        ' finds both display rows and rows in edit, and "" takes the last row, where btnNewRow
        ' adds.
        Return B.Driver.FindElement(By.XPath("//div[@id='gridbox']/table/tbody/tr[" &
            If(name = "", "last()", "td[2]='" & name & "' or td[2]/input/@value='" & name & "'") & "]"))
    End Function

    ''' <summary>Types the values into the row's boxes after its tick.</summary>
    Private Sub TypeRow(row As IWebElement, ParamArray values As String())
        ' The tick box is skipped, so values(i) goes into the i-th editable box in column order,
        ' and boxes beyond the values given are left as they are.
        Dim boxes = row.FindElements(By.CssSelector("input:not([type=checkbox])"))
        For i = 0 To values.Length - 1
            boxes(i).Clear()
            boxes(i).SendKeys(values(i))
        Next
    End Sub

    <Fact>
    Public Sub Grids_ShowTheTablesRows_OnTheEntrySummaryAndTestPages()
        OpenEntry()
        ' The summary page must draw the same rows, in the same formats, as the entry page.
        Assert.Equal("|Name|Qty|Price|Total;|Apple|1.00|2|4.00;|Pear|3.00|1|7.00", Grid())
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)
        Assert.Equal("|Name|Qty|Price|Total;|Apple|1.00|2|4.00;|Pear|3.00|1|7.00", Grid())
        B.Open("test/WebForm1.aspx")
        B.Open("test/Test.aspx")
        Assert.Empty(B.Errors)
    End Sub

    <Fact>
    Public Sub NewRow_TypedTickedAndSaved_KeepsItsValuesAndThePeriod()
        OpenEntry()
        B.Find("btnNewRow").Click()
        ' Kiwi gets Qty 5 and Price 3, so its total is 5 * 2 + 3 = 13.00, and the row is stored
        ' under the current Period.
        TypeRow(GridRow(""), "Kiwi", "5", "3")
        ' The new row is ticked before Save.
        GridRow("").FindElement(By.CssSelector("input[type=checkbox]")).Click()
        B.Find("btnSave").Click()
        OpenEntry()
        Assert.Contains("|Kiwi|5.00|3|13.00", Grid())
        Assert.Equal(Period & ",Apple,1.00,2.00,4.00;" & Period & ",Kiwi,5.00,3.00,13.00;" & Period & ",Pear,3.00,1.00,7.00", Rows())
        Assert.Empty(B.Errors)
    End Sub

    <Fact>
    Public Sub NewRows_SavedTogether_GetIDsOfTheirOwn_AndStayApartAfterASecondSave()
        Dim colours = NewTable("Colours " & Tag, "I")
        Col(colours, "NAME", "Name")
        B.Open("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & colours & "&NodeNo=" & Node)
        For Each c In {"Red", "Green", "Blue", "Cyan", "Pink", "Gold", "Grey", "Teal"}   ' eight: rows are stored about 1 ms apart here
            B.Find("btnNewRow").Click()
            TypeRow(GridRow(""), c)
        Next
        ' The second Save must neither store the eight rows again nor merge them, so eight
        ' distinct IDs and eight distinct names remain.
        B.Find("btnSave").Click()
        B.Find("btnSave").Click()
        Assert.Equal("8,8", QueryText("SELECT COUNT(DISTINCT ID), COUNT(DISTINCT NAME) FROM MMDATA WHERE TABLENO = @p0", colours))
        Assert.Empty(B.Errors.Concat(B.Dialogs))
    End Sub

    <Fact>
    Public Sub Save_ReportsAnEmptyRequiredCellAndAWrongNumber_AndStoresNothing()
        OpenEntry()
        B.Find("btnNewRow").Click()
        ' The new row gets an empty mandatory Name, Qty 5 and Price "abc". This is the third data
        ' row, so its errors name Cell(3,1) and Cell(3,3).
        TypeRow(GridRow(""), "", "5", "abc")
        B.Find("btnSave").Click()
        Dim said = String.Join(vbLf, B.Dialogs)
        Assert.Contains("* Error::Cell(3,1) should not be blank as it is a mandatory field.", said)
        Assert.Contains("* Error::Cell(3,3):Entry does not match format #,###", said)
        ' Because of the errors, nothing is stored, and only the two seeded rows remain.
        Assert.Equal(Period & ",Apple,1.00,2.00,4.00;" & Period & ",Pear,3.00,1.00,7.00", Rows())
    End Sub

    <Fact>
    Public Sub Save_OfANewRowWithNoCellTyped_StoresNoRow()
        Dim M = NewTable("Totals " & Tag, "M")
        Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_LABEL, COLUMN_MAXLEN, META_NAME) VALUES (@p0, 'VALUE1', 'Amount', 10, 'AMT'), " &
            "(@p0, 'VALUE2', 'Cost', 10, 'CST')", M)   ' read only
        B.Open("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & M & "&NodeNo=" & Node)
        B.Find("btnNewRow").Click()
        B.Find("btnSave").Click()
        ' A new row with nothing typed must not become an empty stored row, and no dialog may
        ' appear.
        Assert.Equal("0", QueryText("SELECT COUNT(*) FROM MMDATA WHERE TABLENO = @p0", M))
        Assert.Empty(B.Errors.Concat(B.Dialogs))
    End Sub

    <Fact>
    Public Sub CalculatedCell_IsFilledAsTheRowChanges_AndSaved()
        OpenEntry()
        ' Only Name and Qty are retyped. The total is then recalculated as 6 * 2 + 2 = 14.00 and
        ' saved with the row.
        TypeRow(GridRow("Apple"), "Apple", "6")
        B.Find("btnSave").Click()
        Assert.Equal(Period & ",Apple,6.00,2.00,14.00;" & Period & ",Pear,3.00,1.00,7.00", Rows())
        Assert.Contains("|Apple|6.00|2|14.00", Grid())
    End Sub

    <Fact>
    Public Sub DatesAndFlag_StayAsTyped_AfterNewRowAndTwoSaves_AndTheFilterFindsADateAndFlag_AndShowsThemAgain()
        Dim D = NewTable("Dates " & Tag, "M")
        Col(D, "NAME", "Name") : Col(D, "DATE1", "Due", format:="DD/MM/YYYY") : Col(D, "DATE2", "Paid", format:="MM/DD/YYYY")
        Col(D, "DATE3", "Seen") : Col(D, "FLAGS1", "Done")
        Sql("UPDATE MMCOLUMNDEF SET COLUMN_FILTER = 'Y' WHERE TABLENO = @p0 AND COLUMN_NAME IN ('DATE1', 'FLAGS1')", D)
        B.Open("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & D & "&NodeNo=" & Node)
        B.Find("btnNewRow").Click()
        ' The grid shows the columns as Due, Paid, Seen, Done, Name, and the values are typed in
        ' that order. Due is day-first and Paid month-first, so "01/12/2026" is stored as
        ' 2026-12-01 and as 2026-01-12.
        TypeRow(GridRow(""), "01/12/2026", "01/12/2026", "09/12/2026", "N", "A")
        B.Find("btnNewRow").Click()
        Assert.Contains("|01/12/2026|01/12/2026|09/12/2026|No|A;", Grid())
        ' The second row gives Paid "12/22/2026" month-first, and Seen, which has no format,
        ' "22/12/2026". Both are stored as 2026-12-22.
        TypeRow(GridRow(""), "15/12/2026", "12/22/2026", "22/12/2026", "Y", "B")
        ' Both saves must leave the typed text in the grid and the same dates and flags in the
        ' table; flag "N" shows as "No".
        For Each i In {1, 2}
            B.Find("btnSave").Click()
            Assert.Equal("|Due|Paid|Seen|Done|Name;|01/12/2026|01/12/2026|09/12/2026|No|A;|15/12/2026|12/22/2026|22/12/2026|Yes|B", Grid())
            Assert.Equal("2026-12-01,2026-01-12,2026-12-09,N,A;2026-12-15,2026-12-22,2026-12-22,Y,B", String.Join(";",
                Query("SELECT DATE1, DATE2, DATE3, FLAGS1, NAME FROM MMDATA WHERE TABLENO = @p0 ORDER BY NAME", D).Rows.Cast(Of DataRow)().Select(Function(r) String.Join(",",
                r.ItemArray.Select(Function(v) If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd"), v))))))
        Next
        Assert.Empty(B.Dialogs)
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & D)
        B.Script("window.__prompt = '15/12/2026'")   ' the date picked through the box's calendar
        ' Clicking the DATE1 calendar image takes the prompt value set above, as if the date were
        ' picked from the calendar.
        B.Driver.FindElement(OpenQA.Selenium.By.CssSelector("img[onclick*='aspnetForm.DATE1,']")).Click()
        B.Find("FLAGS1").Click()
        B.Find("btnFilter").Click()
        ' A filter on the due date plus the ticked flag leaves only row B.
        Assert.Equal("|Due|Paid|Seen|Done|Name;|15/12/2026|12/22/2026|22/12/2026|Yes|B", Grid())
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & D)   ' the filter kept shows in its boxes
        Assert.Equal("15/12/2026,True", B.Find("DATE1").GetAttribute("value") & "," & B.Find("FLAGS1").Selected)
    End Sub

    <Fact>
    Public Sub Lookup_SavePutsThePickedValueInTheCell()
        Dim colours = NewTable("Colours " & Tag, "I")
        Col(colours, "NAME", "Name") : Row(colours, "I", "c1", "Red", 0, 0, 0) : Row(colours, "I", "c2", "Blue", 0, 0, 0)
        ' The lookup column is added to the main table only after the lookup table has its rows.
        Col(T, "STATUS2", "Colour", validTable:=colours)
        OpenEntry()
        ' Input 0 is the tick and input 1 the name, so input 2 is the Colour box, which opens the
        ' lookup window.
        GridRow("Pear").FindElements(By.TagName("input"))(2).Click()
        B.SwitchWindow()
        B.Find("drpLookup").SendKeys("blue")
        B.Find("btnSave").Click()
        ' After the pick is saved, control returns to the grid window, and Pear's Colour cell
        ' holds the picked value.
        B.SwitchWindow(first:=True)
        Assert.Contains("|Pear|Blue|3.00|1|7.00", Grid())
        Assert.Empty(B.Errors)
    End Sub

    <Fact>
    Public Sub LookupLists_OfAnIndefiniteValidTable_HoldItsValues_OnTheSummaryFilterAndDatasheets_AndShowAllClearsTheFilter_AndOfAQuarterlyOneTheYearsRows()
        Dim colours = NewTable("Colours " & Tag, "I")
        Row(colours, "I", "c1", "Red", 0, 0, 0) : Row(colours, "I", "c2", "Blue", 0, 0, 0)
        Col(T, "STATUS2", "Colour", validTable:=colours) : Col(T, "STATUS3", "Shade", validTable:=colours)
        ' Only STATUS2 is put in a layout group, so the lookup list of STATUS2 is checked on every
        ' page.
        Sql("INSERT INTO MMTABLELAYOUT (TABLENO, COLUMN_NAME, GROUP_NAME, GROUP_ORDER, PROMPT_ORDER) VALUES (@p0, 'STATUS2', 'Look', 1, 1)", T)
        Sql("UPDATE MMCOLUMNDEF SET COLUMN_FILTER = 'Y' WHERE TABLENO = @p0", T)
        Sql("UPDATE MMDATA SET STATUS2 = 'Red', STATUS3 = 'Blue' WHERE TABLENO = @p0 AND ID = 'r2'", T)
        For Each page In {"DataGridDataEntry/DataSummary.aspx?TabNo=" & T, "Table/TestforDatasheet.aspx?TableNo=" & T, "Table/DisplayLayout.aspx?TableNo=" & T}
            B.Open(page)
            For Each c In If(page.StartsWith("Data"), {"STATUS2"}, {"STATUS2", "STATUS3"})
                ' Each list holds an empty first option, then the lookup values sorted, Blue
                ' before Red, even though Red was inserted first.
                Assert.Equal("|Blue|Red", B.Script("return [].map.call(arguments[0].options, function (o) { return o.value; }).join('|')", B.Find(c)))
            Next
        Next
        ' Linking STATUS3 to NAME makes its datasheet box read-only. The box still shows the
        ' stored value, Blue.
        Sql("UPDATE MMCOLUMNDEF SET LINK_COLUMN = 'NAME' WHERE TABLENO = @p0 AND COLUMN_NAME = 'STATUS3'", T)
        B.Open("Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r2&TimePeriod=" & Period & "&NodeNo=" & Node)
        Assert.Equal("Red,Blue", B.Find("STATUS2").GetAttribute("value") & "," & B.Find("STATUS3").GetAttribute("value"))
        Assert.Equal({True, False}, {B.Find("STATUS2").Enabled, B.Find("STATUS3").Enabled})
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)
        B.Find("STATUS2").SendKeys("red")
        B.Find("btnFilter").Click()
        ' Filtering on red leaves the header and Pear, which is two entries. Show All brings Apple
        ' back, giving three.
        Assert.Equal(2, Grid().Split(";"c).Length)
        B.Find("btnShowAll").Click()
        Assert.Equal(3, Grid().Split(";"c).Length)
        ' a yearly table (as the table page stores it) lists the rows of its year of a quarterly lookup table
        Sql("UPDATE MMTABLEDEF SET TIME_PERIOD = 'Y' WHERE TABLENO = @p0", T) : Sql("UPDATE MMTABLEDEF SET TIME_PERIOD = 'Q' WHERE TABLENO = @p0", colours)
        ' The main table's rows move to the bare year, and the lookup rows move to quarter 2 of
        ' the same year.
        Sql("UPDATE MMDATA SET TIMEPERIOD = @p1 WHERE TABLENO = @p0", T, CStr(Now.Year)) : Sql("UPDATE MMDATA SET TIMEPERIOD = @p1 WHERE TABLENO = @p0", colours, "Q2-" & Now.Year)
        B.Open("Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r2&TimePeriod=" & Now.Year & "&NodeNo=" & Node)
        Assert.Equal("|Blue|Red", B.Script("return [].map.call(arguments[0].options, function (o) { return o.value; }).join('|')", B.Find("STATUS2")))
        Assert.Empty(B.Errors)
    End Sub

    <Fact>
    Public Sub SummaryFilterAndDisplayLayoutLookup_ShowTheLookupTextAsWritten()
        Dim colours = NewTable("Colours " & Tag, "I")
        Row(colours, "I", "c1", "<b>Red</b>", 0, 0, 0)
        Col(T, "STATUS2", "Colour", validTable:=colours)
        Sql("UPDATE MMCOLUMNDEF SET COLUMN_FILTER = 'Y' WHERE TABLENO = @p0", T)
        For Each page In {"DataGridDataEntry/DataSummary.aspx?TabNo=" & T, "Table/DisplayLayout.aspx?TableNo=" & T}
            B.Open(page)
            ' With VALID_DISPLAY STATUS1, the option shows the lower-cased stored text, and its
            ' angle brackets appear as text.
            Assert.Equal("<b>red</b>", B.Script("return arguments[0].options[1].text", B.Find("STATUS2")))
        Next
        Sql("UPDATE MMCOLUMNDEF SET VALID_DISPLAY = NULL WHERE TABLENO = @p0", T)
        For Each page In {"DataGridDataEntry/DataSummary.aspx?TabNo=" & T, "Table/DisplayLayout.aspx?TableNo=" & T, "Table/TestforDatasheet.aspx?TableNo=" & T,
                          "Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r1&TimePeriod=" & Period & "&NodeNo=" & Node}
            B.Open(page)
            ' Once VALID_DISPLAY is cleared, every page lists the NAME value, "<b>Red</b>",
            ' exactly as written.
            Assert.Equal("<b>Red</b>", B.Script("return arguments[0].options[1].text", B.Find("STATUS2")))
        Next
    End Sub

    <Fact>
    Public Sub DateBoxes_OfTheSummaryFilterAndDatasheets_TakeAChange_WithNoScriptError_AndVisitDaysStayAsSet()
        Col(T, "DATE1", "Due") : Col(T, "VISIT_FREQ_DAYS", "Visit")
        Sql("UPDATE MMCOLUMNDEF SET COLUMN_FILTER = 'Y' WHERE TABLENO = @p0", T)
        ' The table is made indefinite with a default review of 7. The rows take their visit days
        ' from Qty, so Apple has 1 and Pear 3.
        Sql("UPDATE MMTABLEDEF SET TIME_PERIOD = 'I', DEFAULT_REVIEW = 7 WHERE TABLENO = @p0", T) : Sql("UPDATE MMDATA SET TIMEPERIOD = 'I', VISIT_FREQ_DAYS = VALUE1 WHERE TABLENO = @p0", T)
        For Each page In {"DataGridDataEntry/DataSummary.aspx?TabNo=" & T, "Table/TestforDatasheet.aspx?TableNo=" & T, "Table/DisplayLayout.aspx?TableNo=" & T,
                          "Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r1&TimePeriod=I&NodeNo=" & Node}
            B.Open(page)
            ' Each page's DATE1 box must accept a typed date and a Tab without a script error,
            ' which is checked at the end.
            B.Find("DATE1").SendKeys("05/12/2026" & Keys.Tab)
        Next
        B.Open("Table/DisplayLayout.aspx?TableNo=" & T)
        B.Find("NAME").SendKeys(Keys.Enter)   ' steps no visit days
        Assert.Equal("7", B.Find("VISIT_FREQ_DAYS").GetAttribute("value"))
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)
        B.Find("btngreater").Click()
        B.Find("btnFilter").Click()
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)   ' the filter kept shows in its box
        ' After btngreater and Filter, the reopened summary shows "1" in the visit-days box, and
        ' the grid holds the header plus one row.
        Assert.Equal("1;2", B.Find("VISIT_FREQ_DAYS").GetAttribute("value") & ";" & Grid().Split(";"c).Length)
        Assert.Empty(B.Errors)
    End Sub

    <Fact>
    Public Sub EntryDelete_RemovesTheTickedRows()
        OpenEntry()
        ' Ticking Pear and deleting removes it both from MMDATA and from the redrawn grid.
        GridRow("Pear").FindElement(By.CssSelector("input[type=checkbox]")).Click()
        B.Find("btnDelete").Click()
        Assert.Equal(Period & ",Apple,1.00,2.00,4.00", Rows())
        Assert.Equal("|Name|Qty|Price|Total;|Apple|1.00|2|4.00", Grid())
    End Sub

    <Fact>
    Public Sub Download_SavesTheGridAsCsv()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "dl" & Tag)
        IO.Directory.CreateDirectory(dir)
        ' A DevTools Protocol command lets Chrome save downloads into the test's own folder.
        B.Driver.ExecuteCdpCommand("Browser.setDownloadBehavior", New Dictionary(Of String, Object) From {{"behavior", "allow"}, {"downloadPath", dir}})
        OpenEntry()
        B.Find("btnDownload").Click()
        Dim until = Now.AddSeconds(30)
        ' The loop polls every 100 ms for up to 30 seconds. If no CSV appears, GetFiles(...)(0)
        ' throws, and the test fails.
        Do Until IO.Directory.GetFiles(dir, "*.csv").Length > 0 OrElse Now > until
            Threading.Thread.Sleep(100)
        Loop
        ' In the CSV every value is quoted, and Price has two decimals, "2.00", unlike the grid's
        ' "2".
        Assert.Contains("""Apple"",""1.00"",""2.00"",""4.00""", IO.File.ReadAllText(IO.Directory.GetFiles(dir, "*.csv")(0)))
    End Sub

    <Fact>
    Public Sub Summary_PagesForwardAndBack()
        ' Ten more rows make twelve in all. Page 1 shows the header plus 10 rows (11 entries), and
        ' page 2 shows the header plus the last 2 rows (3 entries).
        For i = 1 To 10
            Row(T, Period, "x" & i, "Item" & i.ToString("00"), i, 1, 1)
        Next
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)
        Assert.Equal(11, Grid().Split(";"c).Length)
        B.Driver.FindElement(By.CssSelector("#divPageList a[title='Next Page']")).Click()
        Assert.Equal(3, Grid().Split(";"c).Length)
        ' The hidden current-page field must follow the paging, so Prev returns to the full first
        ' page.
        Assert.Equal("2", B.Find("hdnCurPage").GetAttribute("value"))
        B.Driver.FindElement(By.CssSelector("#divPageList a[title='Prev Page']")).Click()
        Assert.Equal(11, Grid().Split(";"c).Length)
        Assert.Empty(B.Errors)
    End Sub

    <Fact>
    Public Sub SummaryFilterBoxes_TakeGoodValues_AndReportABadOneAndATooLongOne()
        Col(T, "DATE1", "Due")
        Sql("UPDATE MMCOLUMNDEF SET COLUMN_FILTER = 'Y' WHERE TABLENO = @p0", T)
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)
        B.Find("NAME").SendKeys("Apple" & Keys.Tab)
        B.Find("VALUE2").SendKeys("2" & Keys.Tab)
        Assert.Empty(B.Dialogs)
        B.Find("DATE1").SendKeys("18/12/2026 10:00" & Keys.Tab)
        ' A date box with no format keeps a date with a time as typed.
        Assert.Equal("18/12/2026 10:00", B.Find("DATE1").GetAttribute("value"))
        B.Type("VALUE2", "abc")
        B.Find("VALUE2").SendKeys(Keys.Tab)
        ' The two dialogs are expected in this order: first the length error, then the format
        ' error for "abc".
        Assert.Equal("Error: Entry exceeds maximum length of 10characters -entry truncated.", B.Dialogs(0))
        Assert.StartsWith("Error: Entry does not match format  abc", B.Dialogs(1))
        Assert.Empty(B.Errors)
    End Sub

    <Fact>
    Public Sub SummaryFilterBoxes_LeftEmpty_StayEmpty_AndFilterListsTheRows()
        Col(T, "DATE1", "Due", format:="DD/MM/YYYY") : Col(T, "DATE2", "Paid", format:="DD/MM/YYYY")
        Sql("UPDATE MMCOLUMNDEF SET COLUMN_FILTER = 'Y' WHERE TABLENO = @p0", T)
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)
        ' Two Tabs from NAME leave it and the Qty box empty.
        B.Find("NAME").SendKeys(Keys.Tab & Keys.Tab)
        B.Find("DATE1").SendKeys(Keys.Tab)   ' to the other empty date box and on (optional dates: no format error)
        B.Find("DATE2").SendKeys(Keys.Tab)
        Assert.Equal("", B.Find("NAME").GetAttribute("value") & B.Find("VALUE1").GetAttribute("value") & B.Find("DATE1").GetAttribute("value"))
        ' The only dialog is the one for the mandatory NAME left empty, because empty optional
        ' dates raise none.
        Assert.Equal("ERROR: Mandatory error !!!", Assert.Single(B.Dialogs))
        B.Find("btnFilter").Click()
        ' Filtering with every box empty lists both rows, with blank Due and Paid cells.
        Assert.Equal("|Due|Paid|Name|Qty|Price|Total;|||Apple|1.00|2|4.00;|||Pear|3.00|1|7.00", Grid())
    End Sub

    <Fact>
    Public Sub SummaryRow_OpensItsDatasheet()
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)
        ' Cell 1 is the name cell after the tick. Clicking it opens Pear's datasheet by table,
        ' node, period and ID r2.
        B.ClickAndWait(GridRow("Pear").FindElements(By.TagName("td"))(1))
        Assert.Contains("Table/Editdatasheet.aspx?TableNo=" & T & "&NodeNo=" & Node & "&TimePeriod=" & Period & "&ID=r2", B.Driver.Url)
        Assert.Equal("3.00", B.Find("VALUE1").GetAttribute("value"))
        Assert.Empty(B.Errors)
    End Sub

    <Fact>
    Public Sub SummaryDelete_RemovesTheTickedRows()
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)
        ' Deleting from the summary page removes Apple from both MMDATA and the grid, while Pear
        ' remains.
        GridRow("Apple").FindElement(By.CssSelector("input[type=checkbox]")).Click()
        B.Find("btnDelete").Click()
        Assert.Equal(Period & ",Pear,3.00,1.00,7.00", Rows())
        Assert.Equal("|Name|Qty|Price|Total;|Pear|3.00|1|7.00", Grid())
    End Sub

    <Fact>
    Public Sub SummaryRowDocuments_AddOpenAndListTheRowsDocuments()
        Sql("INSERT INTO MMTABLEDOCCLASS (TABLENO, DOC_CLASS, CLASS_DESC, CLASS_ACTIVE, DOC_TYPE) VALUES (@p0, @p1, 'Invoices', 'Y', '10')", T, "I" & Tag)
        Dim docs = New BrateZo.DocumentData(P, Cn), note = System.Text.Encoding.ASCII.GetBytes("note " & Tag)
        For Each d In {"r1:Note A", "r2:Note B", "r2:Note C"}
            ' Apple (r1) gets Note A; Pear (r2) gets Note B and Note C. "N" & d.Last() takes the
            ' note letter, giving NA, NB and NC. Each document stores the same small note as its
            ' blob.
            Call New MM_Document.Document(P, Cn).Insert_MMDocBLOB(docs.INS_DOCUMENT_FOR_DATA(T, d.Split(":"c)(0), Period, "I" & Tag, d.Split(":"c)(1),
                10, "N" & d.Last(), "note.txt", User, Node, "1", ""), note)
        Next
        B.Open("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)
        For Each link In {"Apple|S|Note A" & vbLf & "(Attached File:- note.txt )", "Pear|M|Note C"}
            Dim l = link.Split("|"c)
            ' Each row's image whose onclick passes the given letter opens a window. For Apple
            ' this must show Note A with its attached file name, and for Pear it must show Note C.
            GridRow(l(0)).FindElement(By.XPath(".//img[contains(@onclick, ""'" & l(1) & "'"")]")).Click()
            B.SwitchWindow()
            Assert.Contains(l(2), B.Text)
            ' The popup is closed before switching back, so the next click opens a fresh window.
            B.Driver.Close()
            B.SwitchWindow(first:=True)
        Next
        ' Pear's Add link opens the add page for record r2, named with its row name.
        B.ClickAndWait(GridRow("Pear").FindElement(By.LinkText("Add")))
        Assert.Contains("Adding document against record r2 :- Pear", B.Text)
        Assert.Empty(B.Errors)
    End Sub
End Class
