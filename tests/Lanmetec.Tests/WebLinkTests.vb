Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Xunit

' The DSN wizard, the ODBC, Excel and MS Project links and the query builder, over HTTP through the test site
' (user 1). DSNs go to the site's registry and, for unixODBC, to odbc.ini; "SQL Server" is the MariaDB driver (start.sh).
Public Class WebLinkTests
    ''' <summary>
    ''' LANMETEC_DB overrides the local default, so the same tests can target another database.
    ''' </summary>
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    ''' <summary>
    ''' Per-instance suffix for the DSNs, nodes, documents, tables and files each test creates, so
    ''' runs don't clash over names.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    ''' <summary>
    ''' Keeps the last page's Url and Html between calls. Wizard and the posts that follow it depend
    ''' on the page left by the previous request.
    ''' </summary>
    Private ReadOnly Web As New Site("1")
    Private Const Query As String = "SELECT USER_CODE, USER_NAME FROM MMUSER WHERE USER_CODE = 'ADMIN'"

    Private Shared Function Exec(Sql As String, ParamArray Values As Object()) As Object
        Using C As New SqlConnection(Cn), Cmd As New SqlCommand(Sql, C)
            For i = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            C.Open()
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Calls an AjaxMethod of a page class as its browser proxy does; gives back its value (or error) as JSON.</summary>
    Private Function Ajax(type As String, method As String, json As String) As String
        ' UTF-8 keeps non-ASCII characters in the JSON answer intact.
        Dim w As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
        ' The test site runs the call as this user. The second header names the AjaxPro method to
        ' invoke on the page type.
        w.Headers("X-Test-User") = Web.User
        w.Headers("X-AjaxPro-Method") = method
        ' Posts to ajaxpro/<type>,App.ashx. Regex.Unescape turns JSON escapes back into
        ' characters, so "c:\\docs" comes back as "c:\docs" and the asserts can look for plain
        ' paths.
        Return Regex.Unescape(w.UploadString(Site.BaseUrl & "ajaxpro/" & type & ",App.ashx", json))
    End Function

    ''' <summary>
    ''' Builds the JSON by concatenation with no escaping, so conn and sql must not contain double
    ''' quotes or backslashes. The default sql is Query.
    ''' </summary>
    Private Function Odbc(method As String, conn As String, Optional sql As String = Query) As String
        Return Ajax("Table_ODBCLinkForm", method, "{""conn"":""" & conn & """,""sql"":""" & sql & """}")
    End Function

    ''' <summary>A node with a stored document of this type (2 Excel, 5 Project) holding the file; gives node and DOC_NO.</summary>
    Private Function NewDoc(Type As Integer, File As String) As Integer()
        ' Tag becomes the node description, and MAX(NODE_NUM) gives back the row just inserted.
        Dim Node = CInt(Exec("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES (@p0, 'PRJ', 'A', 1); SELECT MAX(NODE_NUM) FROM MMNODES", Tag))
        ' @p0 fills both DOC_REF and DOC_DESC. SUBMISSION_URL keeps only the file name under a
        ' fixed folder, while the file's real content goes into MMDOCBLOB on the next statement.
        Dim No = CInt(Exec("INSERT INTO MMDOCUMENT (DOC_REF, DOC_DESC, DOC_TYPE, DOC_STATUS, VERSION, NODE_NUM, SUBMISSION_URL) " &
            "VALUES (@p0, @p0, @p1, 'I', '1', @p2, @p3); SELECT MAX(DOC_NO) FROM MMDOCUMENT", Tag, Type, Node, "c:\docs\" & IO.Path.GetFileName(File)))
        Exec("INSERT INTO MMDOCBLOB (DOC_NO, DOC_BLOB) VALUES (@p0, @p1)", No, IO.File.ReadAllBytes(File))
        Return {Node, No}
    End Function

    ''' <summary>Runs the wizard (system DSN, driver) and gives the page it ends on.</summary>
    Private Function Wizard(Driver As String) As String
        ' Each run starts over with a GET. Step one is posted with no fields, then the driver is
        ' chosen. Web.Url ends where the second post lands.
        Web.Get("Table/CreatNewDsn.aspx")
        Web.Post(New Dictionary(Of String, String), "btnnext1")
        Return Web.Post(New Dictionary(Of String, String) From {{"ListDriver", Driver}}, "btnnext2")
    End Function

    <Fact>
    Public Sub DsnWizard_LeadsToTheDriversDsnPage()
        ' Each driver is run through a fresh wizard, so the three checks don't depend on one
        ' another.
        Wizard("DSQL")
        Assert.EndsWith("Table/createnewDSN2.aspx?DVR=DSQL", Web.Url)
        Wizard("DACCESS")
        Assert.EndsWith("Table/AccessDSNForm.aspx?DVR=DACCESS", Web.Url)
        Wizard("DEXCEL")   ' no DSN page for a system DSN on this driver: the driver step stays
        Assert.EndsWith("Table/CreatNewDsn.aspx", Web.Url)
        Assert.Contains("id=""ListDriver""", Web.Html)
    End Sub

    <Fact>
    Public Sub DsnWizard_InABrowser_ShowsTheSavedDsnInPlaceOfTheForm()
        Using b As New Browser("1")
            b.Open("Table/CreatNewDsn.aspx")   ' step 1 alone, its old Back button commented out
            ' Only one of these four elements may exist on the first step: neither the later step
            ' panels nor the commented-out Back button is rendered.
            Assert.Equal(1, b.Driver.FindElements(OpenQA.Selenium.By.CssSelector("#NDSN1,#NDSN2,#NDSN3,#btnback1")).Count)
            Assert.DoesNotContain("-->", b.Text)
            b.ClickAndWait(b.Find("btnnext1"))
            ' After step one, exactly one element matches: the driver list nested inside the
            ' second panel, with no first or third panel beside it.
            Assert.Equal(1, b.Driver.FindElements(OpenQA.Selenium.By.CssSelector("#NDSN1,#NDSN2 table table #ListDriver,#NDSN3")).Count)
            b.Driver.FindElement(OpenQA.Selenium.By.CssSelector("#ListDriver option[value=DSQL]")).Click()
            b.ClickAndWait(b.Find("btnnext2"))
            b.Type("txtDSNname", "Dsn" & Tag)
            b.Type("txtDSNDesc", "lanmetec")
            b.Type("txtserver", "127.0.0.1")
            b.ClickAndWait(b.Find("btnok"))
            Assert.Contains("DSN create successfully!!!", b.Text)
            ' After saving, the page swaps the form's OK button for the Close button.
            Assert.False(b.Find("btnok").Displayed)
            Assert.True(b.Find("btnclose").Displayed)
            Assert.Empty(b.Errors)
        End Using
    End Sub

    ''' <summary>Creates a system DSN "SQL Server" on the wizard's page; gives its name.</summary>
    Private Function NewDsn(Optional Suffix As String = "") As String
        ' Suffix lets one test make a second, distinct DSN, for example "Dsn" & Tag & "B".
        Wizard("DSQL")
        Web.Post(New Dictionary(Of String, String) From {{"txtDSNname", "Dsn" & Tag & Suffix}, {"txtDSNDesc", "lanmetec"}, {"txtserver", "127.0.0.1"}, {"btnok", "OK"}})
        Assert.Contains("DSN create successfully!!!", Web.Html)
        Return "Dsn" & Tag & Suffix
    End Function

    <Fact>
    Public Sub NewDsn_IsReadByTheQueryBuilderAndOpensThroughUnixOdbc()
        Dim Dsn = NewDsn()
        ' Posts again on the DSN page the wizard left open, with a 300-character name, expecting
        ' the creation error message rather than an exception.
        Web.Post(New Dictionary(Of String, String) From {{"txtDSNname", New String("x"c, 300)}, {"btnok", "OK"}})   ' too long for the registry
        Assert.Contains("Error occured during ODBC data source creation!!!", Web.Html)
        ' The query builder must turn the DSN's stored server and the Database argument into a
        ' connection string.
        Web.Get("Table/SqlQueryBuilder.aspx?DSN=" & Dsn & "&UID=lanmetec&Pwd=x&Database=lanmetec")
        Assert.Contains("Initial Catalog=lanmetec;Data Source=127.0.0.1", Web.Html)
        ' Pulls the "value" field out of the JSON answer. A connection opened through the new DSN
        ' gives "True".
        Assert.Equal("True", Regex.Match(Odbc("ODBCTestConnection", "DSN=" & Dsn & ";UID=lanmetec;PWD=lanmetec"), """value"":""(\w*)""").Groups(1).Value)
    End Sub

    <Fact>
    Public Sub QueryBuilder_UnknownDsnOrNone_OrAnAccessDsn()
        ' An unknown DSN leaves the connection string box empty, while no DSN at all falls back to
        ' a default string.
        Web.Get("Table/SqlQueryBuilder.aspx?DSN=None" & Tag)
        Assert.Contains("id=""eConnectionString"" type=""text"" value=""""", Web.Html)
        Web.Get("Table/SqlQueryBuilder.aspx")
        Assert.Contains("Initial Catalog=Northwind;Data Source=.", Web.Html)
        ' Writes the key directly. A Driver path ending in odbcjt32.dll is what makes the page
        ' pick the Jet OLE DB string, with Database plus ".mdb" as the data source.
        Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\ODBC\ODBC.INI\Mdb" & Tag)   ' as Windows' ODBC administrator writes an Access DSN
            key.SetValue("Driver", "C:\WINDOWS\system32\odbcjt32.dll")
        End Using
        Web.Get("Table/SqlQueryBuilder.aspx?DSN=Mdb" & Tag & "&Database=Plans")
        Assert.Contains("value=""Provider=Microsoft.Jet.OLEDB.4.0;Data Source=Plans.mdb""", Web.Html)
    End Sub

    <Fact>
    Public Sub AccessDsn_IsWrittenAndReported()
        ' The key folder name is lower-cased and sits under MONO_REGISTRY_PATH when that variable
        ' is set. The empty .mdb file sits at the root of the first logical drive.
        Dim Mdb = IO.Path.Combine(IO.Directory.GetLogicalDrives()(0), "Mdb" & Tag & ".mdb")   ' the chosen file, found on a drive of the server
        Dim Key = IO.Path.Combine(If(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), ""), "LocalMachine/software/odbc/odbc.ini/mdb" & Tag.ToLower() & "/values.xml")
        IO.File.WriteAllText(Mdb, "")
        Try
            Wizard("DACCESS")
            ' FileUpd is sent as the chosen file, holding Mdb's path. Since btnok is already among
            ' the fields, no separate button is passed.
            Web.Post(New Dictionary(Of String, String) From {{"txtDSNname", "Mdb" & Tag}, {"txtserver", "Plans"}, {"btnok", "OK"}}, , New Dictionary(Of String, String) From {{"FileUpd", Mdb}})
            Assert.Contains("Data source name sucessfully created", Web.Html)
            ' Polls up to 40 times at 250 ms, about 10 seconds, until the stored values contain
            ' DBQ.
            For i = 1 To 40
                If IO.File.Exists(Key) AndAlso IO.File.ReadAllText(Key).Contains("DBQ") Then Exit For
                Threading.Thread.Sleep(250)
            Next
            Assert.Contains(">" & Mdb & "<", IO.File.ReadAllText(Key))
        Finally
            ' Only the empty .mdb file is removed; the registry entry stays.
            IO.File.Delete(Mdb)
        End Try
    End Sub

    <Fact>
    Public Sub OdbcLink_ListsTheDsnsAndTestsTheirQuery()
        Dim Dsn = NewDsn()
        Web.Get("Table/ODBCLinkForm.aspx")
        ' The new DSN must appear among the page's data source options.
        Assert.Contains("<option value=""" & Dsn & """>", Web.Html)
        ' A wrong password and a DSN that doesn't exist must both answer "False" rather than an
        ' error.
        Assert.Contains("""value"":""True""", Odbc("ODBCTestConnectionOK", "DSN=" & Dsn & ";UID=lanmetec;PWD=lanmetec"))
        Assert.Contains("""value"":""False""", Odbc("ODBCTestConnection", "DSN=" & Dsn & ";UID=lanmetec;PWD=wrong"))
        Assert.Contains("""value"":""False""", Odbc("ODBCTestConnection", "DSN=None" & Tag))
        ' the catalog list is SQL Server's (sqlsrv32.dll): nothing for another driver
        Assert.Contains("""value"":""""", Ajax("Table_ODBCLinkForm", "ODBCCatalogConnection", "{""conn"":""DSN=" & Dsn & ";UID=lanmetec;PWD=lanmetec""}"))
        ' the DSN list refreshed on a table's stored link keeps the DSN and user name chosen since, not the stored ones
        Dim Other = NewDsn("B"), T = Exec("INSERT INTO MMTABLEDEF (TABLE_NAME, NODE_NO, TIME_PERIOD, ACTIVE, DATA_CONNECT_PARAM) VALUES (@p0, 1, 'I', 'Y', @p1); " &
            "SELECT MAX(TABLENO) FROM MMTABLEDEF", Tag, "DSN=" & Dsn & ";UID=lanmetec")
        ' T is the new table whose stored link names Dsn. The refresh post then picks Other and a
        ' new user name, which the page must keep selected.
        Web.Get("Table/ODBCLinkForm.aspx?Table=" & T)
        Web.Post(New Dictionary(Of String, String) From {{"drpDataSource", Other}, {"txtUserName", "user" & Tag}}, "btnRefresh")
        Assert.Contains("<option selected=""selected"" value=""" & Other & """>", Web.Html)
        Assert.Contains("value=""user" & Tag & """", Web.Html)
    End Sub

    ''' <summary>
    ''' Both names cover the same range. The range name calls must list them as "Costs,Dates".
    ''' </summary>
    Private Function Workbook() As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Tag & "plan.xls")
        Dim book As New NPOI.HSSF.UserModel.HSSFWorkbook()
        book.CreateSheet("Sheet1")
        For Each n In {"Costs", "Dates"}
            Dim name = book.CreateName()
            name.NameName = n
            name.RefersToFormula = "Sheet1!$B$2:$D$9"
        Next
        Using f = IO.File.Create(path)
            book.Write(f)
        End Using
        Return path
    End Function

    <Fact>
    Public Sub ExcelLink_AWorkbookWithoutNamedRangesGivesNoRange()
        ' A workbook with no defined names must give an empty value, not an error.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Tag & "plain.xls"), book As New NPOI.HSSF.UserModel.HSSFWorkbook()
        book.CreateSheet("Sheet1")
        Using f = IO.File.Create(path)
            book.Write(f)
        End Using
        Assert.Contains("""value"":""""", Ajax("Table_ExcelLinkForm", "GetRangeNamesForExtDoc", "{""filename"":""" & path & """}"))
    End Sub

    <Fact>
    Public Sub ExcelLink_ReadsTheRangesOfAnExternalAndAStoredWorkbook()
        Dim File = Workbook(), Doc = NewDoc(2, File)
        ' A Node that isn't a number sends the page to the exception page.
        Web.Get("Table/ExcelLinkForm.aspx?Table=1&Node=x")
        Assert.EndsWith("External/Exception.aspx", Web.Url)
        Web.Get("Table/ExcelLinkForm.aspx?Table=1&Node=" & Doc(0))
        ' Stored documents are listed with DOC_NO as the value and DOC_REF, here Tag, as the text.
        Assert.Contains("<option value=""" & Doc(1) & """>" & Tag & "</option>", Web.Html)
        Const T As String = "Table_ExcelLinkForm"
        ' F is left unclosed on purpose. Each call either closes it or adds a range before
        ' closing.
        Dim F = "{""filename"":""" & File & """"
        Assert.Contains("""value"":""Costs,Dates""", Ajax(T, "GetRangeNamesForExtDoc", F & "}"))
        Assert.Contains("""value"":""Costs,Dates""", Ajax(T, "GetRangeNames1", F & "}"))
        Assert.Contains("""value"":""Test Connection Succeeded!!!""", Ajax(T, "TestExcelConnection", F & ",""range"":""Dates""}"))
        ' An unknown range gives an empty value instead of the success text.
        Assert.Contains("""value"":""""", Ajax(T, "TestExcelConnection", F & ",""range"":""Nope""}"))
        ' CreateExcelDoc takes DocNo as a number, while ExcelTestConnection on the next line takes
        ' it as a string.
        Assert.Contains("""value"":""Costs,Dates""", Ajax(T, "CreateExcelDoc", "{""DocNo"":" & Doc(1) & "}"))
        Assert.Contains("""value"":""Test Connection Succeeded!!!""", Ajax(T, "ExcelTestConnection", "{""DocNo"":""" & Doc(1) & """,""RangeName"":""Costs""}"))
    End Sub

    <Fact>
    Public Sub ExcelLink_TestWithNothingChosen_IsReported_AChosenRangeIsHandedBackWithItsRefresh_ShownAgainOnReopening()
        ' Link joins the four stored link fields with '|'. For example, the external workbook
        ' saved with range Costs, refresh time 7 and Merge reads back as File|Costs|7|2.
        Dim File = Workbook(), Doc = NewDoc(2, File), Link = "SELECT CONCAT_WS('|', DATA_CONNECT_PARAM, DATA_CONNECT_SELECT, DATA_CONNECT_REFRESH_TIME, DATA_CONNECT_REFRESH_TYPE) FROM MMTABLEDEF WHERE TABLENO = @p0"
        Using B As New Browser("1")
            B.Open("Table/AddNewTableDefinition.aspx")
            B.Type("txtDescription", "Excel" & Tag)
            ' SendKeys on a select box picks the option matching the typed text.
            B.Find("drpNode").SendKeys(Tag)
            B.Find("drpType").SendKeys("Excel")
            B.Find("btnConType").Click()
            B.SwitchWindow()
            B.Find("btnOK").Click()
            ' With nothing chosen, OK shows this message, the popup stays open and the opener's
            ' hidden field stays empty.
            Assert.Equal({"Test connection failed: choose a document and a range."}, B.Dialogs)
            Assert.Equal(2, B.Driver.WindowHandles.Count)
            B.SwitchWindow(first:=True)
            Assert.Equal("", B.Find("hdnDATACONNECTPARAM").GetAttribute("value"))
            B.SwitchWindow()
            B.Find("radImportedDocument").Click()
            B.Find("drpImportedDocument").SendKeys(Tag)
            B.Find("Button1").Click()
            B.Find("drpRange").SendKeys("Dates")
            B.Type("txtRefreshTime", "15")
            B.Find("drpRefreshType").SendKeys("New rows")
            B.Find("btnOK").Click()
            B.SwitchWindow(first:=True)
            Assert.Equal({CStr(Doc(1)), "Dates", "15", "1"}, {"PARAM", "SELECT", "REFRESHTIME", "REFRESHTYPE"}.Select(Function(F) B.Find("hdnDATACONNECT" & F).GetAttribute("value")))
            B.Find("btnConType").Click()   ' opened again, the form starts from the document, range and refresh it handed back
            B.SwitchWindow()
            Assert.Equal({CStr(Doc(1)), "Dates", "15", "1"}, {"drpImportedDocument", "drpRange", "txtRefreshTime", "drpRefreshType"}.Select(Function(F) B.Find(F).GetAttribute("value")))
            B.Find("radExternalProjectPlan").Click()   ' an external workbook, its path asked, saved with the table
            ' The path the page will ask for is placed in window.__prompt before Button1 asks for
            ' it.
            B.Script("window.__prompt = arguments[0]", File)
            B.Find("Button1").Click()
            B.Find("drpRange").SendKeys("Costs")
            B.Type("txtRefreshTime", "7")
            B.Find("drpRefreshType").SendKeys("Merge")
            B.Find("btnOK").Click()
            B.SwitchWindow(first:=True)
            B.ClickAndWait(B.Find("btnContent"))
            ' The saved table's number is read from RefNo in the URL after saving.
            Dim Table = CInt(Regex.Match(B.Driver.Url, "RefNo=(\d+)").Groups(1).Value)
            Assert.Equal(File & "|Costs|7|2", Exec(Link, Table))
            B.Open("Table/AddNewTableDefinition.aspx?RefNo=" & Table)   ' reopened from the saved table: the workbook kept and shown
            B.Find("btnConType").Click()
            B.SwitchWindow()
            Assert.True(B.Find("radExternalProjectPlan").Selected)
            Assert.Contains(File, B.Text)
            Assert.Equal({"Costs", "7", "2"}, {"drpRange", "txtRefreshTime", "drpRefreshType"}.Select(Function(F) B.Find(F).GetAttribute("value")))
            B.Script("window.__prompt = arguments[0]", File & ".none")   ' the stored workbook can be changed: a mistyped path, then the right one
            B.Find("Button1").Click()
            ' A path to a missing file leads to the path prompt being shown again.
            Assert.Contains("Path of the Excel workbook:", B.Dialogs)
            B.Script("window.__prompt = arguments[0]", File)
            B.Find("Button1").Click()
            B.Find("drpRange").SendKeys("Costs")
            B.Find("btnOK").Click()
            B.SwitchWindow(first:=True)
            B.ClickAndWait(B.Find("btnContent"))
            Assert.Equal(File & "|Costs|7|2", Exec(Link, Table))
            Assert.Empty(B.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub ProjectLink_OpensAnExternalAndAStoredPlan()
        ' A minimal project XML file with one task is enough for the project link to open it.
        Dim File = IO.Path.Combine(IO.Path.GetTempPath(), Tag & "plan.xml")
        IO.File.WriteAllText(File, "<Project xmlns=""http://schemas.microsoft.com/project""><Tasks><Task><UID>1</UID><ID>1</ID><Name>Design</Name></Task></Tasks></Project>")
        Dim Doc = NewDoc(5, File)
        Web.Get("Table/MSProjectLinkForm.aspx?Table=1&Node=x")
        Assert.EndsWith("External/Exception.aspx", Web.Url)
        Web.Get("Table/MSProjectLinkForm.aspx?Table=1&Node=" & Doc(0))
        Assert.Contains("<option value=""" & Doc(1) & """>" & Tag & "</option>", Web.Html)
        Const T As String = "Table_MSProjectLinkForm"
        ' ProjectTestExtDoc takes a file path in DocNo: "True" for the existing file, "False" for
        ' a missing one.
        Assert.Contains("""value"":""True""", Ajax(T, "ProjectTestExtDoc", "{""DocNo"":""" & File & """}"))
        Assert.Contains("""value"":""False""", Ajax(T, "ProjectTestExtDoc", "{""DocNo"":""" & File & ".none""}"))
        Assert.Contains("""value"":""Test Connection Succeed!!!""", Ajax(T, "ProjectTestConnection", "{""DocNo"":""" & Doc(1) & """}"))
        ' CreateProjectDoc writes the stored blob out to a file and returns its path. The copy
        ' must match the original byte for byte as text.
        Dim Copy = Regex.Match(Ajax(T, "CreateProjectDoc", "{""DocNo"":" & Doc(1) & "}"), """value"":""([^""]+)""").Groups(1).Value
        Assert.Equal(IO.File.ReadAllText(File), IO.File.ReadAllText(Copy))
    End Sub
End Class
