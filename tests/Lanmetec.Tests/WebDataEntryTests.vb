Imports System.Data
Imports System.Text.RegularExpressions
Imports Xunit

' Data entry, summaries, datasheets, calculations and row documents, over HTTP through the test site. Each
' test signs in as its own user, owner of a node and of a data table (NAME, VALUE1 mandatory, VALUE2, VALUE3 =
' VALUE1 * 2 + VALUE2) holding the rows Apple 1 2 4 and Pear 3 1 7.
Public Class WebDataEntryTests
    Private Const P As String = "SqlServer"
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    ''' <summary>
    ''' Six upper-case hex characters from a fresh GUID, appended to the user code, node, table,
    ''' meta and document-class names so that rows made by one test instance don't collide with
    ''' another's in the shared database.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    ''' <summary>
    ''' Set once in the constructor; xUnit makes a new instance for each test, so each test gets its
    ''' own user, node, table T and signed-in Site.
    ''' </summary>
    Private ReadOnly User As Integer, Node As Integer, T As Integer, Web As Site

    ''' <summary>
    ''' The order matters: the MMUSER row must exist before GRANT_GET_USERID can look its id up, the
    ''' node takes that id as owner, the table hangs off the node, the columns and rows need the
    ''' table number, and the Site signs in last as the user.
    ''' </summary>
    Public Sub New()
        Sql("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE) VALUES (@p0, @p0, 'Y', 'C')", "DE" & Tag)
        User = New MM_CommonFunctions.CommonFunctions(P, Cn).GRANT_GET_USERID("DE" & Tag)
        Node = New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("Node" & Tag, "PRJ", "syn", "A", Now, User, User, Nothing, Nothing)
        T = NewTable("Stock " & Tag)
        ' VALUE3's calculation agrees with the seeded totals: Apple 1 * 2 + 2 = 4 and Pear 3 * 2 +
        ' 1 = 7.
        Col(T, "NAME", "Name") : Col(T, "VALUE1", "Qty", mandatory:="Y") : Col(T, "VALUE2", "Price") : Col(T, "VALUE3", "Total", "VALUE1 * 2 + VALUE2")
        ' Totals are written as given, not worked out, because the rows go straight into MMDATA.
        Row(T, "r1", "Apple", 1, 2, 4) : Row(T, "r2", "Pear", 3, 1, 7)
        Web = New Site(CStr(User))
    End Sub

    ''' <summary>
    ''' Creates a table definition on Node, owned by User, through the library and returns its table
    ''' number, which becomes TABLENO in MMCOLUMNDEF and MMDATA.
    ''' </summary>
    Private Function NewTable(name As String) As Integer
        Return New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef(name, "syn", "Y", "N", Node, 3, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing,
            "I", Nothing, "Y", Now, User, User, 0, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Every column gets maximum length 10 and an empty VALID_FORMAT, and its lookup points at
    ''' column NAME, displayed by STATUS1. VALID_TABLE stays NULL unless a table number is passed,
    ''' so only the lookup test's column has a list. An empty calc means no calculation.
    ''' </summary>
    Private Sub Col(table As Integer, name As String, label As String, Optional calc As String = "", Optional mandatory As String = "N", Optional validTable As Object = Nothing)
        Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN, COLUMN_CALC, VALID_FORMAT, COLUMN_MANDATORY, VALID_TABLE, VALID_COLUMN, VALID_DISPLAY) " &
            "VALUES (@p0, @p1, @p2, @p2, 10, @p3, '', @p4, @p5, 'NAME', 'STATUS1')", table, name, label, calc, mandatory, If(validTable, DBNull.Value))
    End Sub

    Private Sub Row(table As Integer, id As String, name As String, ParamArray v As Object())
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, VALUE1, VALUE2, VALUE3, STATUS1, NODE_NO) VALUES (@p0, 'I', @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
            table, id, name, v(0), v(1), v(2), name.ToLower(), Node)
    End Sub

    ''' <summary>
    ''' Table T's rows, ordered by NAME, in QueryText's text form. As the assertions show, rows are
    ''' joined by ";" and fields by ",", numbers carry two decimals and NULL is empty, so the seed
    ''' reads "Apple,1.00,2.00,4.00;Pear,3.00,1.00,7.00".
    ''' </summary>
    Private Function Rows() As String
        Return QueryText("SELECT NAME, VALUE1, VALUE2, VALUE3 FROM MMDATA WHERE TABLENO = @p0 ORDER BY NAME", T)
    End Function

    ''' <summary>Calls an AjaxMethod as the page's browser proxy does (ajaxpro/Type,App.ashx, JSON in and out; a string "[...]" goes as an array).</summary>
    Private Function Ajax(type As String, method As String, ParamArray kv As Object()) As String
        ' The client sends the same test-user header and cookies as Site, so the call runs in the
        ' session opened by the page the test last fetched. That is why each test loads a page
        ' before its Ajax calls.
        Dim w As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
        w.Headers("X-Test-User") = Web.User
        w.Headers("Cookie") = Web.Cookies.GetCookieHeader(New Uri(Site.BaseUrl))
        w.Headers("X-AjaxPro-Method") = method
        ' kv alternates names and values, and a trailing odd element is dropped by the integer
        ' division. ("Table_No", 5, "Tp", "I") becomes "Table_No":5,"Tp":"I": strings are quoted
        ' as they stand, non-strings go in raw through CStr, and a string starting with "[" goes
        ' in raw as a JSON array.
        Dim json = String.Join(",", Enumerable.Range(0, kv.Length \ 2).Select(Function(i) """" & CStr(kv(2 * i)) & """:" &
            If(TypeOf kv(2 * i + 1) Is String AndAlso Not CStr(kv(2 * i + 1)).StartsWith("["), """" & CStr(kv(2 * i + 1)) & """", CStr(kv(2 * i + 1)))))
        ' Regex.Unescape turns JSON escapes back into plain characters, so assertions can match
        ' text such as <cell>Pear</cell> or "value":"14:35" directly.
        Return Regex.Unescape(w.UploadString(Site.BaseUrl & "ajaxpro/" & type & ",App.ashx", "{" & json & "}"))
    End Function

    ''' <summary>
    ''' Calls go to the AjaxPro type of the data entry grid page.
    ''' </summary>
    Private Function Grid(method As String, ParamArray kv As Object()) As String
        Return Ajax("DataGridDataEntry_DataGridDataEntry", method, kv)
    End Function

    ''' <summary>
    ''' A grid save checks the mandatory list before storing anything, then stores the cells it is
    ''' sent, including the totals as given.
    ''' </summary>
    <Fact>
    Public Sub DataEntry_AddsARowWithItsCalculatedCell_RefusesABlankMandatoryCell_AndDeletesARow()
        ' Loading the grid page first sets up the session that the Grid calls below depend on.
        Web.Get("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & T & "&NodeNo=" & Node)
        Assert.Contains("Stock " & Tag & " -- Data Maintenance", Web.Html)
        ' Addrow with RowCount 2 returns the grid XML, which still lists the seeded rows.
        Assert.Contains("<cell>Pear</cell>", Grid("Addrow", "Table_No", T, "intEditType", 3, "intOwnedBY", User, "Nodeno", Node, "RowCount", 2))
        ' ColumnData and ColumnNames line up slot for slot, each with an empty first slot. With
        ' VALUE1 typed as 5 and VALUE2 as 3, VALUE3 works out to 5 * 2 + 3 = 13 and comes back as
        ' "VALUE3#13".
        Assert.Contains("VALUE3#13", Grid("MakeEditPage", "tableno", T, "Id", "", "Tp", "I", "NodeNo", CStr(Node), "UserId", CStr(User),
            "ColName", "VALUE1", "ColValue", "5", "ColumnData", "|Kiwi|5|3|", "ColumnNames", ",NAME,VALUE1,VALUE2,VALUE3"))
        ' CObj(T) makes this an Object array so it can mix numbers and strings. strCellVal lists
        ' four cells a row (NAME|VALUE1|VALUE2|VALUE3), and here Apple's VALUE1 is blank.
        Dim save = {"Table_No", CObj(T), "Node_No", Node, "FormatList", "^^^^", "TypeList", "ch,ed,ed,ed,ed", "MandList", "N,Y,N,N",
            "FieldList", "chk,FT,FT,FT,FT", "Tperiod", "I", "strCellVal", "Apple||2|4|Pear|3|1|7|Kiwi|5|3|13"}
        ' MandList "N,Y,N,N" marks VALUE1, so the blank second cell of the first row is refused
        ' and nothing is saved.
        Assert.Contains("Cell(1,2) should not be blank as it is a mandatory field", Grid("SaveData", save))
        ' Only the last element, strCellVal, is replaced: Apple's quantity is back, Pear's price
        ' becomes 1.5 and Kiwi's optional price is blank.
        save(save.Length - 1) = "Apple|1|2|4|Pear|3|1.5|7|Kiwi|5||13"
        ' An empty value in the reply means the save went through without a message.
        Assert.Contains("""value"":""""", Grid("SaveData", save))
        ' Totals are kept as sent, not recalculated: Pear keeps 7 with price 1.50, and Kiwi keeps
        ' 13 with a NULL price, which shows as an empty field.
        Assert.Equal("Apple,1.00,2.00,4.00;Kiwi,5.00,,13.00;Pear,3.00,1.50,7.00", Rows())
        ' Reloading after the save refreshes the session's grid to the three stored rows before
        ' the delete.
        Web.Get("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & T & "&NodeNo=" & Node)
        ' Deletes one grid row; the test checks only that two rows are left, not which one went.
        Grid("Ajax_OnDelete", "strDeleteRow", "1", "intTabNo", T)
        Assert.Equal(2, Rows().Split(";"c).Length)
    End Sub

    <Fact>
    Public Sub Calculation_FromVALUE10_TakesVALUE10_InTheGridAndTheNewRowDatasheet()
        ' Column numbers past VALUE9 take part in calculations too: VALUE11 = VALUE10 + 1.
        Col(T, "VALUE10", "Tax") : Col(T, "VALUE11", "Gross", "VALUE10 + 1")
        ' a calculation that can't be worked out while a cell it takes is empty leaves its own cell empty, and the row's others are worked out
        Col(T, "VALUE4", "Packs") : Col(T, "VALUE12", "Each", "VALUE10 / VALUE4")
        ' The format on VALUE12 makes sure an empty result comes back empty rather than formatted.
        Sql("UPDATE MMCOLUMNDEF SET VALID_FORMAT = '####.00' WHERE TABLENO = @p0 AND COLUMN_NAME = 'VALUE12'", T)
        Web.Get("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & T & "&NodeNo=" & Node)
        ' With VALUE10 typed as 2, VALUE11 = 3, while VALUE12 = 2 / VALUE4 has no value for
        ' VALUE4. The pattern accepts VALUE12 followed either by the next "##" separator or by the
        ' end of the JSON string, both meaning an empty cell.
        Assert.Matches("VALUE11#3##VALUE12#(##|"")", Grid("MakeEditPage", "tableno", T, "Id", "", "Tp", "I", "NodeNo", CStr(Node), "UserId", CStr(User),
            "ColName", "VALUE10", "ColValue", "2", "ColumnData", "|Kiwi|5|3||2|", "ColumnNames", ",NAME,VALUE1,VALUE2,VALUE3,VALUE10"))
        ' The new-row datasheet gets no ColumnData, so every other cell starts empty and only the
        ' typed VALUE10 feeds the calculation.
        Web.Get("Table/TestforDatasheet.aspx?TableNo=" & T)
        Assert.Matches("VALUE11#3##VALUE12#(##|"")", Ajax("Table_TestforDatasheet", "MakeEditPage", "tableno", T, "Id", "", "Tp", "", "NodeNo", CStr(Node),
            "UserId", CStr(User), "ColName", "VALUE10", "ColValue", "2"))
        ' a cell emptied again is worked out as empty
        Assert.Matches("VALUE11#1##VALUE12#""", Ajax("Table_TestforDatasheet", "MakeEditPage", "tableno", T, "Id", "", "Tp", "", "NodeNo", CStr(Node),
            "UserId", CStr(User), "ColName", "VALUE10", "ColValue", ""))
    End Sub

    <Fact>
    Public Sub Download_GivesTheRowsOfTheGridAndOfTheSummaryAsCsv()
        ' The grid page must be loaded before DownLoadData, which downloads the rows of the page
        ' that was opened last.
        Web.Get("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & T & "&NodeNo=" & Node)
        Web.Get("DataGridDataEntry/DownLoadData.aspx?TabNo=" & T)
        ' Header cells are the column labels, values are quoted with two decimals, and lines end
        ' in CRLF.
        Assert.Contains("""Name"",""Qty"",""Price"",""Total""" & vbCrLf & """Apple"",""1.00"",""2.00"",""4.00""" & vbCrLf & """Pear"",""3.00"",""1.00"",""7.00""", Web.Html)
        Web.Get("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)
        ' PageIndex=1 after the summary page gives the summary's download, which starts with a
        ' title line of the form "<table name> As ...".
        Web.Get("DataGridDataEntry/DownLoadData.aspx?TabNo=" & T & "&PageIndex=1")
        Assert.StartsWith("Stock " & Tag & " As ", Web.Html)
        Assert.Contains("""Pear"",""3.00"",""1.00"",""7.00""", Web.Html)
    End Sub

    <Fact>
    Public Sub Download_OfTheGrid_StartsTheHeaderRowWithTheFirstColumn()
        Web.Get("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & T & "&NodeNo=" & Node)
        Web.Get("DataGridDataEntry/DownLoadData.aspx?TabNo=" & T)
        ' The CR right before "Name" shows that the header line starts with the first column's
        ' label and nothing in front of it.
        Assert.Contains(ControlChars.Cr & """Name"",""Qty"",""Price"",""Total""" & vbCrLf, Web.Html)
    End Sub

    <Fact>
    Public Sub Summary_FiltersRows_OpensTheDatasheetOfOne_AndDeletesOne()
        Web.Get("DataGridDataEntry/DataSummary.aspx?TabNo=" & T)
        Assert.Contains("NAME,VALUE1,VALUE2,VALUE3", Web.Html)
        ' The filter on NAME with "ea" matches "Pear" but not "Apple". NodeNoList is a comma-ended
        ' list of node numbers.
        Dim found = Ajax("DataGridDataEntry_DataSummary", "Ajax_OnFilter", "Table_No", T, "ColumnList", "NAME,VALUE1,VALUE2,VALUE3", "TimePeriod", "",
            "NodeNo", 0, "IncludeComplete", "0", "FilterFieldList", "NAME", "FilterValueList", "ea", "pageSize", 10, "FieldTypeList", "chk,FT,FT,FT,FT",
            "NodeNoList", Node & ",", "FormatList", "^^^^")
        Assert.Contains("<cell>Pear</cell>", found)
        Assert.DoesNotContain("Apple", found)
        ' RowNo 0 is the first row of the filtered list, Pear, whose key comes back as
        ' table[#]period[#]id[#]node.
        Dim sheet = Ajax("DataGridDataEntry_DataSummary", "Ajax_OpenDataSheetPanel", "Table_No", T, "RowNo", 0)
        Assert.Contains(T & "[#]I[#]r2[#]" & Node, sheet)
        Web.Get("Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r2&TimePeriod=I&NodeNo=" & Node)
        ' Pear's datasheet shows VALUE2 = 1 with two decimals.
        Assert.Matches("id=""VALUE2""[^>]*value=""1.00""", Web.Html)
        ' The delete works on the summary's filtered list, where Pear is the only row, so Apple is
        ' left.
        Ajax("DataGridDataEntry_DataSummary", "Ajax_OnDelete", "strDeleteRow", "1", "Cur_page", 1, "pageSize", 10, "intTabNo", T)
        Assert.Equal("Apple,1.00,2.00,4.00", Rows())
    End Sub

    <Fact>
    Public Sub Datasheet_ValidatesAnEntry_AndRecalculatesTheRowFromTheChangedValue()
        Web.Get("Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r1&TimePeriod=I&NodeNo=" & Node)
        Assert.Contains("r1, Apple   Data sheet", Web.Html)
        ' VALUE1 was made mandatory in the constructor, so an empty entry fails.
        Assert.Contains("Mandatory Error", Ajax("Table_Editdatasheet", "Column_Validation", "tabNo", T, "ColumnName", "VALUE1", "CtrlText", ""))
        ' "Apple pie 12" is 12 characters, over COLUMN_MAXLEN 10.
        Assert.Contains("Entry exceeds maximum length of 10", Ajax("Table_Editdatasheet", "Column_Validation", "tabNo", T, "ColumnName", "NAME", "CtrlText", "Apple pie 12"))
        ' RowCalulation stores the changed cell and recomputes the row at once: VALUE3 = 1 * 2 +
        ' 10 = 12.
        Ajax("Table_Editdatasheet", "RowCalulation", "tabno", T, "tid", "r1", "TP", "I", "ColName", "VALUE2", "ColValue", "10")
        Assert.Equal("Apple,1.00,10.00,12.00;Pear,3.00,1.00,7.00", Rows())
        ' Arr starts with "[" so Ajax sends it as a JSON array. The stored VALUE2 already equals
        ' 10 after the recalculation, so nothing is reported as changed.
        Assert.Contains("Not Changed", Ajax("Table_Editdatasheet", "CheckDataChangeinDataSheet", "TABLENO", T, "TIMEPERIOD", "I", "ID", "r1", "Arr", "[[""VALUE2"",""10""]]"))
        Dim q = NewTable("Q" & Tag), y = NewTable("Y" & Tag)   ' a quarter's VALUE3 flows up into VALUE5 of its year's row, named by its NAME
        ' q becomes the quarterly table and y the yearly one.
        Sql("UPDATE MMTABLEDEF SET TIME_PERIOD = IF(TABLENO = @p0, 'Q', 'Y') WHERE TABLENO IN (@p0, @p1)", q, y)
        Col(q, "VALUE1", "Qty") : Col(q, "VALUE3", "Total", "VALUE1 * 2")
        ' q's VALUE3 links up through the meta name "UP" & Tag, with the target row found by q's
        ' NAME.
        Sql("UPDATE MMCOLUMNDEF SET META_LINK_UP = @p1, META_LINK_UP_ID = 'NAME' WHERE TABLENO = @p0 AND COLUMN_NAME = 'VALUE3'", q, "UP" & Tag)
        ' y's VALUE5 carries that meta name, so it receives the linked value.
        Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, META_NAME) VALUES (@p0, 'VALUE5', @p1)", y, "UP" & Tag)
        ' NAME '7' names the year row (ID '7') that this quarter's total flows into.
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, VALUE1) VALUES (@p0, 'Q1-2024', 'q1', '7', 1)", q)
        ' VALUE1 = 5 gives VALUE3 = 10, which lands in y's VALUE5 for ID '7' in period 2024.
        Ajax("Table_Editdatasheet", "RowCalulation", "tabno", q, "tid", "q1", "TP", "Q1-2024", "ColName", "VALUE1", "ColValue", "5")
        Assert.Equal("10.00", QueryText("SELECT VALUE5 FROM MMDATA WHERE TABLENO = @p0 AND ID = '7' AND TIMEPERIOD = '2024'", y))
        ' q becomes weekly and y quarterly, so week 05-2024 rolls up into Q1-2024.
        Sql("UPDATE MMTABLEDEF SET TIME_PERIOD = IF(TABLENO = @p0, 'W', 'Q') WHERE TABLENO IN (@p0, @p1)", q, y)
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, VALUE1) VALUES (@p0, '05-2024', 'w5', '7', 1)", q)
        Ajax("Table_Editdatasheet", "RowCalulation", "tabno", q, "tid", "w5", "TP", "05-2024", "ColName", "VALUE1", "ColValue", "5")
        Assert.Equal("10.00", QueryText("SELECT VALUE5 FROM MMDATA WHERE TABLENO = @p0 AND ID = '7' AND TIMEPERIOD = 'Q1-2024'", y))
        Sql("UPDATE MMTABLEDEF SET TIME_PERIOD = 'M' WHERE TABLENO = @p0", y)   ' week 5 of 2024 ends in February
        ' 6 * 2 = 12 lands in monthly period 02-2024.
        Ajax("Table_Editdatasheet", "RowCalulation", "tabno", q, "tid", "w5", "TP", "05-2024", "ColName", "VALUE1", "ColValue", "6")
        Assert.Equal("12.00", QueryText("SELECT VALUE5 FROM MMDATA WHERE TABLENO = @p0 AND ID = '7' AND TIMEPERIOD = '02-2024'", y))
    End Sub

    <Fact>
    Public Sub NewRowDatasheet_GivesATimeBackWithItsMinutesOnThe24HourClock()
        ' An HH:MM format on the NAME column makes it take a time.
        Sql("UPDATE MMCOLUMNDEF SET VALID_FORMAT = 'HH:MM' WHERE TABLENO = @p0 AND COLUMN_NAME = 'NAME'", T)
        Web.Get("Table/TestforDatasheet.aspx?TableNo=" & T)
        ' 14:35 comes back unchanged, minutes included, with no 12-hour conversion.
        Assert.Contains("""value"":""14:35""", Ajax("Table_TestforDatasheet", "Column_Validation", "tabNo", T, "ColumnName", "NAME", "CtrlText", "14:35"))
    End Sub

    <Fact>
    Public Sub Datasheet_AcceptsAnEntryWithTheDotOfItsFormat()
        ' A format with a dot makes VALUE2 take two decimal places.
        Sql("UPDATE MMCOLUMNDEF SET VALID_FORMAT = 'NNN.NN' WHERE TABLENO = @p0 AND COLUMN_NAME = 'VALUE2'", T)
        Web.Get("Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r1&TimePeriod=I&NodeNo=" & Node)
        Assert.Contains("""value"":""123.45""", Ajax("Table_Editdatasheet", "Column_Validation", "tabNo", T, "ColumnName", "VALUE2", "CtrlText", "123.45"))
    End Sub

    <Fact>
    Public Sub RowDocument_AddedFromTheDatasheet_IsListedAndOpenedFromTheRow()
        ' Gives table T an active document class so the datasheet's document tab can add
        ' documents.
        Sql("INSERT INTO MMTABLEDOCCLASS (TABLENO, DOC_CLASS, CLASS_DESC, CLASS_ACTIVE, DOC_TYPE) VALUES (@p0, @p1, 'Invoices', 'Y', '10')", T, "I" & Tag)
        ' A temporary file named with Tag, whose bytes are compared with the download at the end.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Tag & "note.txt")
        IO.File.WriteAllText(file, "delivery note " & Tag)
        Dim sheet = "Table/Editdatasheet.aspx?TableNo=" & T & "&ID=r1&TimePeriod=I&NodeNo=" & Node
        Web.Get(sheet)
        ' Posts back the document tab's Add Document button on the datasheet page just fetched.
        Web.Post(New Dictionary(Of String, String) From {{"ctl00$ContentPlaceHolder1$MMDocTab$btnAddDoc", "Add Document"}})
        Assert.Contains("Adding document against record r1 :- Apple", Web.Html)
        Const C = "ctl00$ContentPlaceHolder1$"
        ' Multipart post of the description, reference and file; the save sends the browser back
        ' to the row's datasheet.
        Web.Post(New Dictionary(Of String, String) From {{C & "txtDocumentDescription", "Note " & Tag}, {C & "txtDocumentReference", "N1"},
            {C & "btnSaveDocumentProperties", "Save"}}, files:=New Dictionary(Of String, String) From {{C & "updFile", file}})
        Assert.Contains(sheet, Web.Url, StringComparison.OrdinalIgnoreCase)
        Assert.Contains("Note " & Tag, Web.Html)
        ' The blob content page names the stored file.
        Web.Get("Document/OpenDataDocBlobContent.aspx?TABNO=" & T & "&ID=r1&TP=I")
        Assert.Contains("(Attached File:- " & Tag & "note.txt )", Web.Html)
        Dim gif = Convert.FromBase64String("R0lGODlhAQABAIAAAAAAAP///yH5BAEAAAAALAAAAAABAAEAAAICRAEAOw==")
        ' A second document, an image with its blob, is added through the library rather than the
        ' page.
        Dim img = New BrateZo.DocumentData(P, Cn).INS_DOCUMENT_FOR_DATA(T, "r1", "I", "I" & Tag, "Photo", 10, "P1", "dot.gif", User, Node, "1", "")
        Call New MM_Document.Document(P, Cn).Insert_MMDocBLOB(img, gif)
        ' links matches the postback targets of the grid's lnkImg links, whose quotes appear
        ' HTML-encoded as &#39;.
        Dim tab = "Document/DataDocTab.aspx?TableNo=" & T & "&ID=r1&TimePeriod=I", links = "__doPostBack\(&#39;(DataDocTabStrip1\$GridTab\$[^&]*lnkImg)"
        Web.Get(tab)
        ' The second link, index 1, opens the image document, which is shown through
        ' showimage.aspx.
        Web.Post(New Dictionary(Of String, String), Regex.Matches(Web.Html, links)(1).Groups(1).Value)
        Assert.Contains("src=""../showimage.aspx""", Web.Html)
        Web.Get("showimage.aspx")
        ' Only the first gif.Length bytes of the reply are compared.
        Assert.Equal(gif, Web.Bytes.Take(gif.Length))
        Web.Get(tab)
        ' The first link returns the uploaded text file, byte for byte.
        Web.Post(New Dictionary(Of String, String), Regex.Match(Web.Html, links).Groups(1).Value)
        Assert.Equal(IO.File.ReadAllBytes(file), Web.Bytes)
    End Sub

    <Fact>
    Public Sub Lookup_ListsTheValidationTable_WithTheCellsValueSelected()
        Dim colours = NewTable("Colours " & Tag)
        ' STATUS1 of these rows becomes "red" and "blue", the display text in the lookup.
        Row(colours, "c1", "Red", 0, 0, 0) : Row(colours, "c2", "Blue", 0, 0, 0)
        ' STATUS2 is checked against the colours table's NAME, displayed by STATUS1.
        Col(T, "STATUS2", "Colour", validTable:=colours)
        Web.Get("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & T & "&NodeNo=" & Node)
        ' ajax_TPNID replies with "#"-separated fields that become the lookup page's query string.
        Dim p = Grid("ajax_TPNID", "Table_No", T, "RowID", 1, "CellID", 6, "ValidColumn", "NAME", "VDisplay", "STATUS1", "VTableNo", colours, "OriginalVal", "Blue")
        Dim a = Regex.Match(p, """value"":""([^""]*)""").Groups(1).Value.Split("#"c)
        ' Fields 0 to 8 map in order to tabNo, TP, ID, RowID, CellID, ValidColumn, VDisplay,
        ' VTableNo and OriginalVal.
        Web.Get("DataGridDataEntry/lookup.aspx?tabNo=" & a(0) & "&TP=" & a(1) & "&ID=" & a(2) & "&RowID=" & a(3) & "&CellID=" & a(4) &
            "&ValidColumn=" & a(5) & "&VDisplay=" & a(6) & "&VTableNo=" & a(7) & "&OriginalVal=" & a(8))
        ' The cell's value, Blue, is selected; options are ordered by value and show the
        ' lower-cased STATUS1.
        Assert.Matches("<option selected=""selected"" value=""Blue"">blue</option>\s*<option value=""Red"">red</option>", Web.Html)
    End Sub

    <Fact>
    Public Sub Calculation_ListsTheTablesColumns_AndParsesAnExpression()
        ' The table's definition page is opened before the calculation page.
        Web.Get("Table/DataTableContentDefinition.aspx?RefNo=" & T)
        Web.Get("Table/Calculation.aspx?TableNo=" & T)
        Assert.Matches(">VALUE3<[\s\S]*>Total<", Web.Html)
        Dim parse = Function(e As String) Ajax("Table_Calculation", "ParseExpression", "Expression", e)
        ' A balanced expression parses, and the reply carries "True".
        Assert.Contains("""True""", parse("(VALUE1 * 2) + VALUE2"))
        ' A missing closing parenthesis is reported.
        Assert.Contains("missing ')'", parse("(VALUE1 * 2 + VALUE2"))
    End Sub
End Class
