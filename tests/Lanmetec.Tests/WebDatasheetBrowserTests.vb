Imports System.Data
Imports OpenQA.Selenium
Imports Xunit

' The datasheets (Table/Editdatasheet.aspx, the new row's Table/TestforDatasheet.aspx) in a real browser. Each test
' signs in as its own user, owner of a node and of a data table (NAME, VALUE1, VALUE2, VALUE3 = VALUE1 * 2 + VALUE2)
' holding the row Apple 1 2 4, and of a second table whose VALUE1 (Apple's VALUE2 links down to it) holds 4 on the node,
' and a third whose VALUE1 (Apple's VALUE1 links down to it) holds 6.5.
Public Class WebDatasheetBrowserTests
    Implements IDisposable
    ''' <summary>
    ''' The provider name passed with Cn to every library object the fixture creates.
    ''' </summary>
    Private Const P As String = "SqlServer"
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    ''' <summary>
    ''' Keeps each test's user, node, tables and meta names apart in the shared database.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    ''' <summary>
    ''' Child and Shelf are the tables whose VALUE1 Apple's VALUE2 and VALUE1 link down to; B is the
    ''' signed-in browser.
    ''' </summary>
    Private ReadOnly Node As Integer, T As Integer, Child As Integer, Shelf As Integer, B As Browser

    Public Sub New()
        Sql("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE) VALUES (@p0, @p0, 'Y', 'C')", "DS" & Tag)
        Dim user = New MM_CommonFunctions.CommonFunctions(P, Cn).GRANT_GET_USERID("DS" & Tag)
        Node = New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("Node" & Tag, "PRJ", "syn", "A", Now, user, user, Nothing, Nothing)
        ' Every table is made on Node and owned by the new user, and each call returns its table
        ' number.
        Dim table = Function(name As String) New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef(name, "syn", "Y", "N", Node, 3, Nothing, Nothing,
            Nothing, Nothing, Nothing, Nothing, "I", Nothing, "Y", Now, user, user, 0, Nothing, Nothing)
        T = table("Stock " & Tag) : Child = table("Shop " & Tag) : Shelf = table("Shelf " & Tag)
        ' Each entry is "column,calculation,link-down meta". VALUE1 links down to "N" & Tag
        ' (Shelf) and VALUE2 to "M" & Tag (Child); empty parts are stored as empty strings.
        For Each c In {"NAME,,", "VALUE1,,N" & Tag, "VALUE2,,M" & Tag, "VALUE3,VALUE1 * 2 + VALUE2,"}.Select(Function(s) s.Split(","c))
            Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN, COLUMN_CALC, VALID_FORMAT, META_LINK_DOWN) " &
                "VALUES (@p0, @p1, @p1, @p1, 10, @p2, '', @p3)", T, c(0), c(1), c(2))
        Next
        ' Child's VALUE1 carries meta "M" & Tag, which T's VALUE2 links down to.
        Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN, META_NAME) VALUES (@p0, 'VALUE1', 'Qty', 'Qty', 10, @p1)", Child, "M" & Tag)
        ' Shelf's VALUE1 carries meta "N" & Tag, which T's VALUE1 links down to.
        Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN, META_NAME) VALUES (@p0, 'VALUE1', 'Qty', 'Qty', 10, @p1)", Shelf, "N" & Tag)
        ' Apple's total already agrees with the calculation: 1 * 2 + 2 = 4.
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, VALUE1, VALUE2, VALUE3, NODE_NO) VALUES (@p0, 'I', 'r1', 'Apple', 1, 2, 4, @p1)", T, Node)
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, VALUE1, NODE_NO) VALUES (@p0, 'I', 'c1', 4, @p1)", Child, Node)
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, VALUE1, NODE_NO) VALUES (@p0, 'I', 'd1', 6.5, @p1)", Shelf, Node)
        ' The browser is opened last, signed in as the user who owns everything above.
        B = New Browser(CStr(user))
    End Sub

    ''' <summary>
    ''' xUnit disposes each test's instance, which closes that test's browser.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        B.Dispose()
    End Sub

    ''' <summary>
    ''' Tab moves focus out of the field, which fires the page's change handling, such as validation
    ''' and recalculation.
    ''' </summary>
    Private Sub TypeAndLeave(id As String, text As String)
        B.Type(id, text)
        B.Find(id).SendKeys(Keys.Tab)
    End Sub

    <Fact>
    Public Sub SaveData_StoresTheEditedCellAndSubGridCell()
        B.Open("Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r1&TimePeriod=I&NodeNo=" & Node)
        ' The sub-grid for VALUE1 shows Shelf's 6.5 as its total.
        Assert.Contains("TOTALS 6.5", B.Find("GDivVALUE1").Text)
        TypeAndLeave("NAME", "Apricot")
        ' The sub-grid cell's id is table|ID|period|column|node.
        TypeAndLeave(Child & "|c1|I|VALUE1|" & Node, "9")   ' the second sub-grid's cell names its own row
        B.ClickAndWait(B.Find("btnSave"))
        Assert.Equal("Apricot", B.Find("NAME").GetAttribute("value"))
        ' Only NAME changed; the numbers and the total stay as seeded.
        Assert.Equal("Apricot,1.00,2.00,4.00", QueryText("SELECT NAME, VALUE1, VALUE2, VALUE3 FROM MMDATA WHERE TABLENO = " & T))
        ' The Child row's VALUE1 is saved from the sub-grid edit.
        Assert.Equal("9.00", QueryText("SELECT VALUE1 FROM MMDATA WHERE TABLENO = " & Child))
        Assert.Empty(B.Errors)
        Assert.Empty(B.Dialogs)
    End Sub

    <Fact>
    Public Sub RowCalculation_UsesTheTypedValue()
        Sql("UPDATE MMCOLUMNDEF SET VALID_FORMAT = NULL WHERE TABLENO = @p0", T)   ' as the column page stores a column with no format
        B.Open("Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r1&TimePeriod=I&NodeNo=" & Node)
        ' Leaving the field stores the recalculated row without pressing Save: 1 * 2 + 10 = 12.
        TypeAndLeave("VALUE2", "10")
        Assert.Equal("Apple,1.00,10.00,12.00", QueryText("SELECT NAME, VALUE1, VALUE2, VALUE3 FROM MMDATA WHERE TABLENO = " & T))
        Assert.Empty(B.Errors)
    End Sub

    <Fact>
    Public Sub NewRowSheet_SavesARowOfTheNode_WithItsCalculatedCell()
        B.Open("Table/TestforDatasheet.aspx?TableNo=" & T)
        ' The row's node must be chosen from DrpDataNode before the save.
        B.Find("DrpDataNode").FindElement(OpenQA.Selenium.By.CssSelector("option[value='" & Node & "']")).Click()
        TypeAndLeave("NAME", "Kiwi")
        TypeAndLeave("VALUE1", "5")
        TypeAndLeave("VALUE2", "3")
        ' The page works out VALUE3 itself: 5 * 2 + 3 = 13.
        Assert.Equal("13", B.Find("VALUE3").GetAttribute("value"))
        Assert.Empty(B.Errors)
        B.ClickAndWait(B.Find("btnSave"))
        ' After a save, the new-row sheet moves on to the table's summary page.
        Assert.Contains("DataSummary.aspx?TabNo=" & T, B.Driver.Url)
        Assert.Equal("Kiwi,5.00,3.00,13.00,I," & Node, QueryText("SELECT NAME, VALUE1, VALUE2, VALUE3, TIMEPERIOD, NODE_NO FROM MMDATA WHERE TABLENO = " & T & " AND NAME = 'Kiwi'"))
    End Sub
    <Fact>
    Public Sub NewRowSheet_KeepsADateTypedInItsColumnsFormat()
        ' DATE1 takes dates in DD/MM/YYYY format.
        Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN, VALID_FORMAT) VALUES (@p0, 'DATE1', 'Due', 'Due', 10, 'DD/MM/YYYY')", T)
        B.Open("Table/TestforDatasheet.aspx?TableNo=" & T)
        B.Find("DrpDataNode").FindElement(OpenQA.Selenium.By.CssSelector("option[value='" & Node & "']")).Click()
        TypeAndLeave("NAME", "Kiwi")
        TypeAndLeave("DATE1", "15/12/2026")
        Assert.Equal("15/12/2026", B.Find("DATE1").GetAttribute("value"))
        B.ClickAndWait(B.Find("btnSave"))
        ' Stored as 15 December, day first, as the format says.
        Assert.Equal("15,12,2026", QueryText("SELECT DAY(DATE1), MONTH(DATE1), YEAR(DATE1) FROM MMDATA WHERE TABLENO = " & T & " AND NAME = 'Kiwi'"))
        ' the stored row's datasheet shows it and takes another date in the same format
        B.Open("Table/Editdatasheet.aspx?TableNo=" & T & "&ID=" & QueryText("SELECT ID FROM MMDATA WHERE TABLENO = " & T & " AND NAME = 'Kiwi'") & "&TimePeriod=I&NodeNo=" & Node)
        Assert.Equal("15/12/2026", B.Find("DATE1").GetAttribute("value"))
        ' The stored row's datasheet takes a new date in the same format; saved, it becomes 9
        ' December.
        TypeAndLeave("DATE1", "09/12/2026")
        Assert.Equal("09/12/2026", B.Find("DATE1").GetAttribute("value"))
        B.ClickAndWait(B.Find("btnSave"))
        Assert.Equal("9,12,2026", QueryText("SELECT DAY(DATE1), MONTH(DATE1), YEAR(DATE1) FROM MMDATA WHERE TABLENO = " & T & " AND NAME = 'Kiwi'"))
        Assert.Empty(B.Dialogs)
    End Sub

    <Fact>
    Public Sub EmptiedOptionalDate_IsNoError_AndIsStoredEmpty_OnBothDatasheets_WhereAMandatoryOneAnswers()
        ' DATE1 is optional and DATE2 mandatory, both in DD/MM/YYYY.
        For Each c In {"DATE1,N", "DATE2,Y"}.Select(Function(s) s.Split(","c))
            Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN, VALID_FORMAT, COLUMN_MANDATORY) VALUES (@p0, @p1, @p1, @p1, 10, 'DD/MM/YYYY', @p2)", T, c(0), c(1))
        Next
        B.Open("Table/TestforDatasheet.aspx?TableNo=" & T)
        B.Find("DrpDataNode").FindElement(OpenQA.Selenium.By.CssSelector("option[value='" & Node & "']")).Click()
        TypeAndLeave("NAME", "Kiwi")
        TypeAndLeave("DATE1", "15/12/2026")
        ' DATE1 is emptied again after holding a date.
        TypeAndLeave("DATE1", "")
        TypeAndLeave("DATE2", "")
        B.ClickAndWait(B.Find("btnSave"))
        ' The emptied optional date is stored as NULL, which shows as an empty field.
        Assert.Equal("Kiwi,", QueryText("SELECT NAME, DATE1 FROM MMDATA WHERE TABLENO = " & T & " AND NAME = 'Kiwi'"))
        ' Gives the stored row a date so the edit sheet has one to empty.
        Sql("UPDATE MMDATA SET DATE1 = '2026-12-15' WHERE TABLENO = @p0 AND ID = 'r1'", T)
        B.Open("Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r1&TimePeriod=I&NodeNo=" & Node)
        TypeAndLeave("DATE1", "")
        TypeAndLeave("DATE2", "")
        B.ClickAndWait(B.Find("btnSave"))
        Assert.Equal("", B.Find("DATE1").GetAttribute("value"))
        Assert.Equal("r1,", QueryText("SELECT ID, DATE1 FROM MMDATA WHERE TABLENO = " & T & " AND ID = 'r1'"))
        ' The two sheets word the mandatory dialog with different capitals, one for each sheet.
        Assert.Contains("Error: Mandatory error !!!", B.Dialogs)   ' the new row's sheet, then the stored row's
        Assert.Contains("Error: Mandatory Error !!!", B.Dialogs)
        ' Every dialog is a mandatory message; none is about the emptied optional DATE1.
        Assert.All(B.Dialogs, Sub(d) Assert.Contains("Mandatory", d))
        Assert.Empty(B.Errors)
    End Sub

    <Fact>
    Public Sub StoredRowSheet_ShowsADateWithNoFormatDayFirst_AndStoresAChangeAsTyped()
        ' Neither date column has a VALID_FORMAT.
        Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN) VALUES (@p0, 'DATE1', 'Due', 'Due', 10), (@p0, 'DATE2', 'Paid', 'Paid', 10)", T)
        Sql("UPDATE MMDATA SET DATE1 = '2026-03-05', DATE2 = '2026-12-22' WHERE TABLENO = @p0", T)
        B.Open("Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r1&TimePeriod=I&NodeNo=" & Node)
        B.Find("DATE2").SendKeys(Keys.Tab)
        ' Stored dates are shown day first: 2026-03-05 as 05/03/2026.
        Assert.Equal("05/03/2026,22/12/2026", B.Find("DATE1").GetAttribute("value") & "," & B.Find("DATE2").GetAttribute("value"))
        B.Script("window.__prompt = '06/03/2026'")   ' the date picked through the box's calendar
        ' Clicking DATE1's calendar image takes the value set in window.__prompt.
        B.Driver.FindElement(OpenQA.Selenium.By.CssSelector("img[onclick*='aspnetForm.DATE1,']")).Click()
        B.ClickAndWait(B.Find("btnSave"))
        ' DATE1 becomes 6 March, while DATE2 keeps 22 December.
        Assert.Equal("6,3,22,12", QueryText("SELECT DAY(DATE1), MONTH(DATE1), DAY(DATE2), MONTH(DATE2) FROM MMDATA WHERE TABLENO = " & T))
        ' The date format prompt is the only dialog shown.
        Assert.Equal({"Date (DD/MM/YYYY)"}, B.Dialogs)
        Assert.Empty(B.Errors)
    End Sub
End Class
