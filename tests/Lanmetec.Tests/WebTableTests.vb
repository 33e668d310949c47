Imports System.Data
Imports System.Text.RegularExpressions
Imports OpenQA.Selenium
Imports Xunit

' Data table definitions, columns, layouts and table document classes, over HTTP through the test site and in a real browser.
' Each test signs in as its own user, owner of a node; most work on a new table of that node with two columns.
Public Class WebTableTests
    ''' <summary>
    ''' C is the name prefix of controls inside the content placeholder; posted form fields are
    ''' named with it.
    ''' </summary>
    Private Const P As String = "SqlServer", C As String = "ctl00$ContentPlaceHolder1$"
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    ''' <summary>
    ''' Web is a second client, signed in as the same user, for the tests that go over plain HTTP
    ''' instead of the browser.
    ''' </summary>
    Private ReadOnly User As Integer, Node As Integer, Web As Site

    ''' <summary>
    ''' Each test gets a user coded "TD" &amp; Tag, looked up by code to get its id, and a node
    ''' created with that user in both user arguments.
    ''' </summary>
    Public Sub New()
        Sql("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE) VALUES (@p0, @p0, 'Y', 'C')", "TD" & Tag)
        User = New MM_CommonFunctions.CommonFunctions(P, Cn).GRANT_GET_USERID("TD" & Tag)
        Node = New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("Node" & Tag, "PRJ", "syn", "A", Now, User, User, Nothing, Nothing)
        Web = New Site(CStr(User))
    End Sub

    ''' <summary>A table of the node with the columns NAME (meta name M+tag) and VALUE1, as the column page saves them.</summary>
    Private Function NewTable(Optional columns As Integer = 2) As Integer
        Dim t = New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("Tab " & Tag, "syn", "Y", "N", Node, 3, Nothing, Nothing, Nothing, Nothing, Nothing,
            Nothing, "I", Nothing, "Y", Now, User, User, 0, Nothing, Nothing)
        ' Take(columns) lets callers ask for 0, 1 or 2 of the columns: NewTable(1) gives NAME
        ' alone, NewTable(0) none. Only NAME gets a meta name; VALUE1's is NULL.
        For Each col In {"NAME", "VALUE1"}.Take(columns)
            Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN, META_NAME) VALUES (@p0, @p1, @p1, @p1, 10, @p2)",
                t, col, If(col = "NAME", "M" & Tag, Nothing))
        Next
        Return t
    End Function

    ''' <summary>Calls an AjaxMethod as the page's browser proxy does (ajaxpro/Type,App.ashx, JSON in and out; a string "[...]" goes as an array).</summary>
    Private Function Ajax(type As String, method As String, ParamArray kv As Object()) As String
        Dim w As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
        w.Headers("X-Test-User") = Web.User
        w.Headers("X-AjaxPro-Method") = method
        ' kv is read as key/value pairs, e.g. "metaname","NX","Table_No",5 becomes
        ' {"metaname":"NX","Table_No":"5"}. Numbers go as strings, and a value starting with "["
        ' goes unquoted as a JSON array. With an odd count, the last item is dropped by the
        ' integer division.
        Dim json = String.Join(",", Enumerable.Range(0, kv.Length \ 2).Select(Function(i) """" & CStr(kv(2 * i)) & """:" &
            If(CStr(kv(2 * i + 1)).StartsWith("["), CStr(kv(2 * i + 1)), """" & CStr(kv(2 * i + 1)) & """")))
        ' Regex.Unescape turns escaped characters in the JSON reply back into plain text, so
        ' assertions can match names and quotes directly.
        Return Regex.Unescape(w.UploadString(Site.BaseUrl & "ajaxpro/" & type & ",App.ashx", "{" & json & "}"))
    End Function

    <Fact>
    Public Sub NewTableDefinition_GoesToItsColumns_ThenIsRenamedAndDeleted()
        Using b As New Browser(CStr(User))
            b.Open("Table/AddNewTableDefinition.aspx")
            b.Find("btnContent").Click()
            ' With no description, the content button must stop with exactly this one dialog.
            Assert.Equal({"Enter a description."}, b.Dialogs)
            b.Type("txtDescription", "Tab " & Tag)
            Pick(b, "drpNode", Node)
            b.ClickAndWait(b.Find("btnContent"))
            ' The new table's number is read from the URL the content button leads to.
            Dim t = CInt(Regex.Match(b.Driver.Url, "DataTableContentDefinition.aspx\?RefNo=(\d+)").Groups(1).Value)
            Assert.Contains(" " & t & " ( Tab " & Tag & " )", b.Text)
            ' NODE_NO and TABLE_OWNER come back joined with a comma, so both the picked node and
            ' the signed-in user are checked.
            Assert.Equal(Node & "," & User, QueryText("SELECT NODE_NO, TABLE_OWNER FROM MMTABLEDEF WHERE TABLENO = " & t))
            b.Open("Table/AddNewTableDefinition.aspx?RefNo=" & t)
            b.Type("txtDescription", "Sales " & Tag)
            b.ClickAndWait(b.Find("btnSave"))
            ' Renaming must leave an audit entry naming the old and the new description.
            Assert.Contains("Description from 'Tab " & Tag & "' to 'Sales " & Tag & "'", QueryText("SELECT DESCRIPTION FROM MMAUDIT WHERE ITEM_REF = " & t))
            b.Open("Table/AddNewTableDefinition.aspx?RefNo=" & t)
            b.ClickAndWait(b.Find("BtnDelete"))
            Assert.Equal("", QueryText("SELECT TABLENO FROM MMTABLEDEF WHERE TABLENO = " & t))
            Assert.Empty(b.Errors)
        End Using
    End Sub

    ''' <summary>Picks the option of the page's list whose value is value, as a click does.</summary>
    Private Shared Sub Pick(b As Browser, list As String, value As Object)
        ' Matches the list by the end of its id, since the page prefixes control ids, and quotes
        ' the value in the selector.
        b.Driver.FindElement(By.CssSelector("select[id$=" & list & "] option[value='" & CStr(value) & "']")).Click()
    End Sub

    <Fact>
    Public Sub ColumnDefinition_ParsesACalculation_BuildsOneInTheWizard_AndSavesIt()
        Dim t = NewTable(1)
        Using b As New Browser(CStr(User))
            b.Open("Table/DataTableContentDefinition.aspx?RefNo=" & t)
            ' "VALUE1 +" ends in an operator, so Parse must report it as invalid.
            b.Type("drpCalculation", "VALUE1 +")
            b.Driver.FindElement(By.CssSelector("input[value=Parse]")).Click()
            Assert.Equal({"The calculation is not valid."}, b.Dialogs)
            b.Driver.FindElement(By.CssSelector("input[value=Wizard]")).Click()
            b.SwitchWindow()
            ' The wizard's clicks build VALUE1*VALUE2, which replaces the invalid text typed
            ' earlier, as the final assertion shows.
            For Each row In {"Ctrl_VALUE1", "*", "Ctrl_VALUE2"}
                b.Find(row).Click()
            Next
            b.Find("btn_Save").Click()
            b.SwitchWindow(first:=True)
            b.Type("txtColumnName", "Total")
            Pick(b, "drpDataStore", "VALUE3")
            ' Button1 adds the column to the page's list; only btnSave then writes it to
            ' MMCOLUMNDEF.
            b.Find("Button1").Click()
            b.ClickAndWait(b.Find("btnSave"))
            Assert.Empty(b.Errors)
        End Using
        Assert.Equal("VALUE1*VALUE2", QueryText("SELECT COLUMN_CALC FROM MMCOLUMNDEF WHERE TABLENO = " & t & " AND COLUMN_NAME = 'VALUE3'"))
    End Sub

    <Fact>
    Public Sub LookupColumn_WithItsDisplayColumnChosen_ListsTheValidTablesValuesInDataEntry()
        Dim t = NewTable(1), valid = NewTable(0)
        ' The lookup table starts with no columns, so NAME and STATUS1 are defined here directly,
        ' with rows Red/dark and Blue/light.
        Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN) VALUES (@p0, 'NAME', 'Name', 'Name', 10), (@p0, 'STATUS1', 'Shade', 'Shade', 10)", valid)
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, STATUS1) VALUES (@p0, 'I', 'c1', 'Red', 'dark'), (@p0, 'I', 'c2', 'Blue', 'light')", valid)
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, NODE_NO) VALUES (@p0, 'I', 'r1', 'Apple', @p1)", t, Node)
        Using b As New Browser(CStr(User))
            b.Open("Table/DataTableContentDefinition.aspx?RefNo=" & t)
            Pick(b, "drpValidTable", valid)
            Pick(b, "drpValidColumn", "NAME")
            b.Driver.FindElement(By.CssSelector("input[value='Display Columns']")).Click()
            b.SwitchWindow()
            b.Driver.FindElement(By.CssSelector("input[type=checkbox][value=NAME]")).Click()
            b.Find("btnSave").Click()
            b.SwitchWindow(first:=True)
            b.Type("txtColumnName", "Colour")
            Pick(b, "drpDataStore", "STATUS2")
            b.Find("Button1").Click()
            b.ClickAndWait(b.Find("btnSave"))
            b.Open("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & t & "&NodeNo=" & Node)
            ' Picks the input in the third cell of the grid row whose second cell is Apple, which
            ' opens the lookup popup.
            b.Driver.FindElement(By.XPath("//div[@id='gridbox']/table/tbody/tr[td[2]='Apple']/td[3]/input")).Click()
            b.SwitchWindow()
            ' Takes the option texts after the first. The expected order, light then dark, is the
            ' shades of Blue then Red.
            Assert.Equal("light|dark", b.Script("return [].slice.call(document.querySelector('[id$=drpLookup]').options, 1).map(function (o) { return o.text; }).join('|')"))
            Assert.Empty(b.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub ATableHoldingRows_IsOfferedForNoDelete()
        Dim t = NewTable()
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME) VALUES (@p0, 'I', 'r1', 'Apple')", t)
        Web.Get("Table/AddNewTableDefinition.aspx?RefNo=" & t)
        Assert.Contains("Data Table Definition : " & t, Web.Html)
        Assert.DoesNotContain("BtnDelete", Web.Html)
        Web.Get("FavouritesNodes/MyInformation.aspx?FEV=INFH")
        ' Whitespace is collapsed first so the pattern can span the page's line breaks. (?!</tr>)
        ' keeps the delete image within the same row as the table's link.
        Assert.Matches("TabNo=" & t & """>Tab " & Tag & "</a>((?!</tr>).)*ImgTableDelete[^>]*Blank_Icon.gif", Regex.Replace(Web.Html, "\s+", " "))
    End Sub

    <Fact>
    Public Sub AnOdbcTable_ShowsItsNameAsWritten()
        ' The description holds markup and the connect type is "O", so the page must show the name
        ' HTML-encoded.
        Dim t = New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("Tab <b>" & Tag, "syn", "Y", "N", Node, 3, "O", Nothing, Nothing, Nothing, Nothing,
            Nothing, "I", Nothing, "Y", Now, User, User, 0, Nothing, Nothing)
        Web.Get("Table/AddNewTableDefinition.aspx?RefNo=" & t)
        Assert.Contains("External ODBC set to Tab &lt;b&gt;" & Tag, Web.Html)
    End Sub

    <Fact>
    Public Sub ColumnDefinition_TakesColumnsFromTheBrowser_AndSavesThem()
        Dim t = NewTable(0)
        Web.Get("Table/DataTableContentDefinition.aspx?RefNo=" & t)
        ' Builds the complete argument list the column page sends. CObj(t) makes the array an
        ' Object array, as Ajax's ParamArray needs.
        Dim args = Function(col As String, meta As String) {"RowUniqId", "", "tblno", CObj(t), "ColName", col, "ColDesc", col & " d", "ColLink", "",
            "MetaName", meta, "MetaDesc", meta, "MetaGroup", "", "MetaSpread", "N", "UpLink", "", "UpId", "", "DownLink", "", "DId", "", "ShowType", "",
            "ShowX", "", "EntryLabel", col & " l", "MaxLen", "20", "Format", "--Select--", "EntryList", "", "ValidTable", "", "ValidCol", "", "VDisplay", "",
            "Mandatory", "Y", "Cal", "", "DataFilter", "Y", "ShowSummary", "Y"}
        Assert.Contains("NAME d", Ajax("Table_DataTableContentDefinition", "Ins_Temp", args("NAME", "M" & Tag)))
        Assert.Contains("VALUE1 l", Ajax("Table_DataTableContentDefinition", "Ins_Temp", args("VALUE1", "")))
        ' Only this post writes the columns held by the two Ins_Temp calls to the table
        ' definition.
        Web.Post(New Dictionary(Of String, String) From {{C & "btnSave", "Save"}})
        ' ORDER BY 1 puts NAME before VALUE1; VALUE1's empty meta name reads back as nothing
        ' between two commas.
        Assert.Equal("NAME,NAME d,NAME l,M" & Tag & ",20;VALUE1,VALUE1 d,VALUE1 l,,20",
            QueryText("SELECT COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, META_NAME, COLUMN_MAXLEN FROM MMCOLUMNDEF WHERE TABLENO = " & t & " ORDER BY 1"))
        Assert.Contains("Column NAME added to table definition", QueryText("SELECT DESCRIPTION FROM MMAUDIT WHERE ITEM_REF = " & t))
    End Sub

    <Fact>
    Public Sub ColumnPage_ListsTheColumnsAsAdded_AndRemovesOneForGood()
        Dim t = NewTable(0), page = "Table/DataTableContentDefinition.aspx?RefNo=" & t
        Using B As New Browser(CStr(User))
            ' Lists the ids of the rows in MainTable, joined with commas, as the page currently
            ' shows them.
            Dim rows = Function() CStr(B.Script("return [].map.call(document.querySelectorAll('#MainTable tr[id]'), function (r) { return r.id; }).join()"))
            B.Open(page)
            For Each col In {"Name:NAME", "Qty:VALUE1"}
                B.Type("txtColumnName", col.Split(":"c)(0))
                ' Typing the column name into the list selects the matching option, as a keyboard
                ' user would.
                B.Find("drpDataStore").SendKeys(col.Split(":"c)(1))
                B.Find("Button1").Click()
            Next
            Assert.Equal("NAME,VALUE1", rows())
            B.ClickAndWait(B.Find("btnSave"))
            B.Open(page)
            B.Find("VALUE1").Click()
            B.Find("btnRemove").Click()
            Assert.Equal("NAME", rows())
            B.ClickAndWait(B.Find("btnSave"))
            B.Open(page)
            Assert.Equal("NAME", rows())
            Assert.Empty(B.Errors)
        End Using
        Assert.Equal("NAME", QueryText("SELECT COLUMN_NAME FROM MMCOLUMNDEF WHERE TABLENO = " & t))
    End Sub

    <Fact>
    Public Sub ColumnPage_ListsTheColumnsOfAnOdbcSource_OrReportsItsError()
        ' The ODBC source reaches the test's own database, its name parsed from Cn. The first
        ' query is valid; the second names a column that does not exist.
        Dim t = NewTable(), source = "Driver={MariaDB Unicode};Server=127.0.0.1;Database=" & Regex.Match(Cn, "Database=([^;]+)").Groups(1).Value &
            ";User=lanmetec;Password=lanmetec"
        Using B As New Browser(CStr(User))
            For Each q In {"SELECT TABLENO, TABLE_NAME FROM MMTABLEDEF", "SELECT NOPE FROM MMTABLEDEF"}
                Sql("UPDATE MMTABLEDEF SET DATA_CONNECT_TYPE = 'O', DATA_CONNECT_PARAM = @p0, DATA_CONNECT_SELECT = @p1 WHERE TABLENO = @p2", source, q, t)
                B.Open("Table/DataTableContentDefinition.aspx?RefNo=" & t)
                ' The failing query must leave the source list empty. Dialogs collected over both
                ' passes must hold only its one error.
                Assert.Equal(If(q.Contains("NOPE"), "", "TABLENO,TABLE_NAME"),
                    B.Script("return [].map.call(LanmetecControl('drpDataSource').options, function (o) { return o.text; }).join()"))
            Next
            Assert.Equal({"Error:Unable to retrieve column(s) information!!!"}, B.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub ColumnDefinition_ReadsTheColumnsOfAnExcelRange()
        ' Writes an .xls with a named range Costs covering B2:D9 of Sheet1, so the page can read
        ' the range's columns.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "link" & Tag & ".xls"), book As New NPOI.HSSF.UserModel.HSSFWorkbook()
        book.CreateSheet("Sheet1")
        Dim name = book.CreateName()
        name.NameName = "Costs"
        name.RefersToFormula = "Sheet1!$B$2:$D$9"
        Using f = IO.File.Create(path)
            book.Write(f)
        End Using
        Web.Get("Table/DataTableContentDefinition.aspx?RefNo=" & NewTable())
        ' The reply lists the range's columns B, C and D, after an empty first item.
        Assert.Contains("""value"":"",B,C,D""", Ajax("Table_DataTableContentDefinition", "Ajax_CreateExcelDoc", "DocNo", path, "range", "Costs"))
    End Sub

    <Fact>
    Public Sub Layout_GroupsColumnsThroughThePopup_SavesThem_AndDisplaysTheSheet()
        Dim t = NewTable()
        Web.Get("Table/DataTableContentDefinition.aspx?RefNo=" & t)
        Web.Get("Table/TableLayoutDefinition.aspx?Layout=1&TabNo=" & t)
        Assert.Contains("Table Layout Definition : " & t & " (Tab " & Tag & ")", Web.Html)
        Web.Get("Table/GroupOrderNo.aspx?Item=NAME")
        Assert.Contains("value=""NAME""", Web.Html)
        ' The second call reuses order 1 in another group and is answered "0"; with order 2 it is
        ' answered "1".
        Dim group = Function(col As String, name As String, order As Integer) Ajax("Table_GroupOrderNo", "Ajax_UpdateSharedTable", "ColumnName", col, "Groupname", name, "Grouporder", order)
        Assert.Contains("""value"":""1""", group("NAME", "Head", 1))
        Assert.Contains("""value"":""0""", group("VALUE1", "Body", 1))
        Assert.Contains("""value"":""1""", group("VALUE1", "Body", 2))
        ' The layout page is opened again with newgroup=1 before its save is posted.
        Web.Get("Table/TableLayoutDefinition.aspx?Layout=1&TabNo=" & t & "&newgroup=1")
        Web.Post(New Dictionary(Of String, String) From {{"btnLayoutSave", "Save"}})
        Assert.Equal("NAME,Head,1;VALUE1,Body,2", QueryText("SELECT COLUMN_NAME, GROUP_NAME, GROUP_ORDER FROM MMTABLELAYOUT WHERE TABLENO = " & t & " ORDER BY 1"))
        ' PHONE3 is added after the layout was saved and belongs to no group; the display must
        ' still render it by its id.
        Sql("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN) VALUES (@p0, 'PHONE3', 'Phone', 'Phone', 10)", t)
        Web.Get("Table/DisplayLayout.aspx?TableNo=" & t)
        Assert.Matches("Head.*NAME.*Body.*VALUE1", Regex.Replace(Web.Html, "\s+", " "))
        Assert.Contains("id=""PHONE3""", Web.Html)
    End Sub

    <Fact>
    Public Sub Layout_OfATableWithOneColumn_IsRefused()
        Dim t = NewTable(1)
        Web.Get("Table/DataTableContentDefinition.aspx?RefNo=" & t)
        Web.Get("Table/TableLayoutDefinition.aspx?Layout=1&TabNo=" & t)
        Assert.Contains("Error:Need at least 2 columns in table to define screen.", Web.Html)
    End Sub

    <Fact>
    Public Sub MyInformation_ListsMyTables_AndDeletesOneFromItsRow()
        Dim t = NewTable(), other = NewTable()
        Web.Get("FavouritesNodes/MyInformation.aspx?FEV=INFH")
        ' Lazily matches from t's link to the first delete image after it, so the other table's
        ' image is not taken.
        Dim row = Regex.Match(Web.Html, "DataSummary.aspx\?TabNo=" & t & """>Tab " & Tag & "</a>.*?name=""([^""]*ImgTableDelete)""", RegexOptions.Singleline)
        Assert.True(row.Success)
        ' Posting name.x and name.y is how an image button's click reaches the server; only the
        ' other table may remain afterwards.
        Web.Post(New Dictionary(Of String, String) From {{row.Groups(1).Value & ".x", "1"}, {row.Groups(1).Value & ".y", "1"}})
        Assert.Equal(CStr(other), QueryText("SELECT TABLENO FROM MMTABLEDEF WHERE TABLENO IN (" & t & "," & other & ")"))
    End Sub

    <Fact>
    Public Sub MyInformation_TablesIHaveAccessTo_AddOthersSharableTables()
        ' others has no node and is created by user 1, with "Y" in the argument others leave "N".
        ' onMyNode sits on the test's node but is also created by user 1.
        Dim mine = NewTable(), others = New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("Shared " & Tag, "syn", "Y", "Y", Nothing, 3, Nothing, Nothing,
            Nothing, Nothing, Nothing, Nothing, "I", Nothing, "Y", Now, 1, 1, 0, Nothing, Nothing)
        Dim onMyNode = New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("OnMine " & Tag, "syn", "Y", "N", Node, 3, Nothing, Nothing,
            Nothing, Nothing, Nothing, Nothing, "I", Nothing, "Y", Now, 1, 1, 0, Nothing, Nothing)
        Web.Get("FavouritesNodes/MyInformation.aspx?FEV=INFH")
        Assert.Contains("TabNo=" & mine & """", Web.Html)
        Assert.DoesNotContain("TabNo=" & others & """", Web.Html)
        Dim access = C & "NodalDisplayArea$drpTableAccess"
        ' Switching the access list to "2" must keep the user's own table and add both tables
        ' created by user 1.
        Web.Post(New Dictionary(Of String, String) From {{access, "2"}}, access)
        Assert.Contains("TabNo=" & mine & """", Web.Html)
        Assert.Contains("TabNo=" & onMyNode & """>OnMine " & Tag, Web.Html)
        Assert.Contains("TabNo=" & others & """>Shared " & Tag, Web.Html)
    End Sub

    <Fact>
    Public Sub MyInformation_FromTheNavigationBar_OpensANewTable()
        Web.Get("User/OutofOffice.aspx")
        ' Follows the "My Information" link, resolving its href against the current page's
        ' address.
        Web.Get(New Uri(New Uri(Web.Url), Regex.Match(Web.Html, "href=""([^""]*)"">My Information<").Groups(1).Value).ToString())
        Web.Post(New Dictionary(Of String, String), Regex.Match(Web.Html, "name=""([^""]*NewNodeButton)""").Groups(1).Value)
        Assert.Equal(200, Web.Status)
        Assert.EndsWith("/Table/AddNewTableDefinition.aspx", Web.Url)
    End Sub

    <Fact>
    Public Sub NodalDisplay_ListsTheNodesTables()
        Dim t = NewTable()
        Web.Get("NodalDisplay.aspx?Nodal_ID=" & Node)
        Assert.Contains("DataSummary.aspx?TabNo=" & t & """>Tab " & Tag & "</a>", Web.Html)
    End Sub

    <Fact>
    Public Sub DataTableDefinition_ShowsTheTableItOpens()
        Dim t = NewTable()
        ' The table number must appear, set off by whitespace, just before the description input.
        Assert.Matches("\s" & t & "\s+<input type=""text"" name=""Des""", Web.Get("Table/DataTableDefinition.aspx?RefNo=" & t))
    End Sub

    <Fact>
    Public Sub DocClass_AddedFromTheDefinition_RefusesABlankOrTakenCode_AndIsEdited()
        Dim t = NewTable()
        Web.Get("Table/AddNewTableDefinition.aspx?RefNo=" & t)
        Web.Post(New Dictionary(Of String, String) From {{C & "btnTableDocClass", "Define Classes"}})
        Assert.Contains("Data Table Document Class Maintenance :  " & t & " - Tab " & Tag, Web.Html)
        Dim save = Function(code As String, desc As String) Web.Post(New Dictionary(Of String, String) From {{C & "txtClassCode", code},
            {C & "txtDescription", desc}, {C & "drpDocumentType", "2"}, {C & "btnSave", "Save"}})
        ' A blank class code is refused. The lowercase code saved next is shown uppercase, so
        ' resubmitting it in uppercase is a duplicate.
        Assert.Contains("Enter Class Code.", save("", "Invoices"))
        save("inv" & Tag, "Invoices")
        Assert.Contains("DOCCLASS=INV" & Tag & """>INV" & Tag & "</a>", Web.Html)
        Web.Get("Table/AddDataTableDocClass.aspx?TABLENO=" & t)
        Assert.Contains("Duplicate document class.", save("INV" & Tag, "Again"))
        Web.Get("Table/AddDataTableDocClass.aspx?TABLENO=" & t & "&DOCCLASS=INV" & Tag)
        Web.Post(New Dictionary(Of String, String) From {{C & "txtDescription", "Invoices paid"}, {C & "btnSave", "Save"}})
        ' After editing, the class keeps its code, type 2, active 'Y' and the creating user; only
        ' the description changed.
        Assert.Equal("INV" & Tag & ",Invoices paid,Y,2," & User, QueryText("SELECT DOC_CLASS, CLASS_DESC, CLASS_ACTIVE, DOC_TYPE, CREATED_BY FROM MMTABLEDOCCLASS WHERE TABLENO = " & t))
    End Sub

    <Fact>
    Public Sub DocClasses_OfATable_AreListedFromItsDefinition()
        Dim t = NewTable(), tables = New BrateZo.PseudoTables(P, Cn)
        tables.INS_UPD_MMTABLEDOCCLASS(t, "INV" & Tag, "Invoices", "Y", "", "N", User)
        ' One class is active 'Y' and one 'N'; the list must show them as Yes and No.
        tables.INS_UPD_MMTABLEDOCCLASS(t, "OLD" & Tag, "Old notes", "N", "", "N", User)
        Web.Get("Table/AddNewTableDefinition.aspx?RefNo=" & t)
        Assert.Contains("2 classes defined", Web.Html)
        Web.Post(New Dictionary(Of String, String) From {{C & "btnTableDocClass", "Define Classes"}})
        Assert.Contains("ListDataTableDocClass.aspx?TABLENO=" & t, Web.Url)
        Assert.Matches("DOCCLASS=INV" & Tag & """>INV" & Tag & "<.*Invoices.*Yes.*DOCCLASS=OLD" & Tag & """>OLD" & Tag & "<.*Old notes.*No", Regex.Replace(Web.Html, "\s+", " "))
    End Sub

    ' AjaxPro methods run through the handler as the browser's proxy calls them.
    <Fact>
    Public Sub AjaxPro_ArraysGoBothWays_AndAnExceptionComesBackAsError()
        Dim t = NewTable()
        Web.Get("Table/DataTableContentDefinition.aspx?RefNo=" & t)
        Dim check = Function(meta As String) Ajax("Table_DataTableContentDefinition", "checkMetaname", "metaname", meta, "COL_NAME", "VALUE1", "Table_No", t)
        ' An unused meta name comes back as ["True","",""]. M & Tag, held by NAME, names the
        ' column and the table.
        Assert.Contains("""value"":[""True"","""",""""]", check("N" & Tag))
        Assert.Contains("""value"":[""False"",""NAME"",""Tab " & Tag & """]", check("M" & Tag))
        Sql("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, VALUE1) VALUES (@p0, 'I', 'r1', 'Apple', 2)", t)
        Dim changed = Function(arr As String) Ajax("Table_Editdatasheet", "CheckDataChangeinDataSheet", "TABLENO", t, "TIMEPERIOD", "I", "ID", "r1", "Arr", arr)
        ' VALUE1 is stored as 2, so "3" is a change while "2.0" is not.
        Assert.Contains("""Changed""", changed("[[""name"",""Apple""],[""VALUE1"",""3""]]"))
        Assert.Contains("""Not Changed""", changed("[[""name"",""Apple""],[""VALUE1"",""2.0""]]"))
        ' NOSUCH is no column of the table, so the method throws. The reply carries value null and
        ' an error naming IndexOutOfRangeException.
        Dim failed = Ajax("Table_DataTableContentDefinition", "FillColumnInfomation", "TableNo", t, "Column_Name", "NOSUCH")
        Assert.Contains("""value"":null,""error"":{""Message"":", failed)
        Assert.Contains("System.IndexOutOfRangeException", failed)
    End Sub
End Class
