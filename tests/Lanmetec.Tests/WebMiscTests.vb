Imports System.Data
Imports System.Net
Imports Microsoft.Win32
Imports Xunit

' Over HTTP through the test site: searches, audit enquiry, SMTP settings, updater and release notes,
' image and error pages, test pages. Signed in as the seeded administrator (user 1) unless a test says otherwise.
Public Class WebMiscTests
    ''' <summary>
    ''' Provider name passed, together with Cn, to each data-access class the tests construct:
    ''' Nodes, PseudoTables, DocumentData and Audit.
    ''' </summary>
    Private Const P As String = "SqlServer"
    ''' <summary>
    ''' When the LANMETEC_DB environment variable is set, its value is used. Otherwise a local
    ''' default is used. Because the field is Shared, it is read once for the whole class.
    ''' </summary>
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    ''' <summary>
    ''' xUnit builds a new class instance for each test, so every test gets its own data-access
    ''' object, all aimed at the same database.
    ''' </summary>
    Private ReadOnly Nodes As New MM_Nodes.Nodes(P, Cn)
    ''' <summary>
    ''' The tag is "Q" followed by the first seven hex digits of a new GUID, upper-cased, for
    ''' example "Q3F9A0C1". Every row and search term a test creates carries it, so results can be
    ''' told apart from rows left by other tests or earlier runs.
    ''' </summary>
    Private ReadOnly Tag As String = "Q" & Guid.NewGuid().ToString("N").Substring(0, 7).ToUpper()
    ''' <summary>
    ''' There is one session per test. Later Posts act on the page this object last loaded, and they
    ''' carry its cookies.
    ''' </summary>
    Private ReadOnly Web As New Site("1")
    ''' <summary>
    ''' Prefix of the ASP.NET unique names of controls inside the master page's content placeholder.
    ''' Posted field keys must match these names for the page to bind them.
    ''' </summary>
    Private Const C As String = "ctl00$ContentPlaceHolder1$"

    ''' <summary>
    ''' Posts an empty JSON object to the ajaxpro handler for the given page type and returns the
    ''' response body. The method to run goes in the X-AjaxPro-Method header.
    ''' </summary>
    Private Function Ajax(type As String, method As String) As String
        Dim w As New WebClient With {.Encoding = Text.Encoding.UTF8}
        w.Headers("X-Test-User") = Web.User
        ' The call sends Web's test-user header and cookies. Because the body carries no
        ' arguments, the server method can only work on what the pages opened earlier in that same
        ' session left behind.
        w.Headers("Cookie") = Web.Cookies.GetCookieHeader(New Uri(Site.BaseUrl))
        w.Headers("X-AjaxPro-Method") = method
        Return w.UploadString(Site.BaseUrl & "ajaxpro/" & type & ",App.ashx", "{}")
    End Function

    ''' <summary>
    ''' Inserts an active user whose code is the tag, then reads its id back by that code. A second
    ''' call in the same test would add a second row with the same code, so each test here calls it
    ''' at most once.
    ''' </summary>
    Private Function NewUser(type As String) As Integer
        Query("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE) VALUES (@p0, @p1, 'Y', @p2)", Tag, "Name" & Tag, type)
        Return CInt(Query("SELECT USER_ID FROM MMUSER WHERE USER_CODE = @p0", Tag).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Creates a PRJ node with synopsis "syn" and status A, passing user 1 for both user arguments.
    ''' The content type "image/gif" is stored only when an icon is given; otherwise the content
    ''' type stays Nothing.
    ''' </summary>
    Private Function NewNode(desc As String, Optional icon As Byte() = Nothing) As Integer
        Return Nodes.INSERT_MMNODES_GET_IDENTITY(desc, "PRJ", "syn", "A", Now, 1, 1, icon, If(icon Is Nothing, Nothing, "image/gif"))
    End Function

    ''' <summary>The laid-out site's folder: the registry's SOFTWARE\LANMETEC Path, as the site reads it.</summary>
    Private Shared Function SiteFolder() As String
        ' OpenSubKey returns Nothing when the key is absent, so this throws if the site's registry
        ' entry is missing.
        Return CStr(Registry.LocalMachine.OpenSubKey("SOFTWARE\LANMETEC").GetValue("Path"))
    End Function

    <Fact>
    Public Sub AdvanceSearch_ScoresWordsAndPhrasesOverTheNodesIControl()
        ' Both descriptions contain the tag as a word, but only B's also contains the phrase "beta
        ' <tag>".
        Dim a = NewNode("Alpha " & Tag), b = NewNode("Beta " & Tag)
        Web.Get("Searches/AdvanceSearch.aspx")
        ' The search string is the tag plus a quoted phrase, and owner 1 is selected. B matches
        ' both the word and the phrase and scores 100%. A matches only the word and scores 25%.
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSearchString", Tag & " ""beta " & Tag & """"}, {C & "chkNodes", "on"},
                 {C & "drpOwner", "1"}, {C & "btnSearch", "Search"}})
        Assert.Contains("nodeid=" & b & "' class='searchLink' title='syn'>NODE (" & b & ")- PRJ</a></td><td align='right' width='2%' class='gText'>100%", Web.Html)
        Assert.Contains("NODE (" & a & ")- PRJ</a></td><td align='right' width='2%' class='gText'>25%", Web.Html)
        ' Cancel clears the result list, so the next Post starts from the empty search form.
        Web.Post(New Dictionary(Of String, String) From {{C & "btnCancel", "Cancel"}})
        ' A search made only of the words THE and AND must produce the no-items error rather than
        ' a list.
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSearchString", "THE AND"}, {C & "chkNodes", "on"}, {C & "btnSearch", "Search"}})
        Assert.Contains("ERROR: No items matching search criteria", Web.Html)
    End Sub

    <Fact>
    Public Sub AdvanceSearch_SearchesTheTablesSynopsesWhenSynopsisIsTicked()
        ' The tag appears only in the table's synopsis and not in its name "Tab". A tables-only
        ' search therefore misses the table, and ticking chkSynopsis finds it.
        Dim t = New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("Tab", "about " & Tag, "Y", "N", NewNode("N"), 3, Nothing, Nothing, Nothing, Nothing,
            Nothing, Nothing, "I", Nothing, "Y", Now, 1, 1, 0, Nothing, Nothing)
        Web.Get("Searches/AdvanceSearch.aspx")
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSearchString", Tag}, {C & "chkTables", "on"}, {C & "btnSearch", "Search"}})
        Assert.DoesNotContain("TABLE (" & t & ")", Web.Html)
        Web.Post(New Dictionary(Of String, String) From {{C & "btnCancel", "Cancel"}})
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSearchString", Tag}, {C & "chkTables", "on"}, {C & "chkSynopsis", "on"}, {C & "btnSearch", "Search"}})
        Assert.Contains("TABLE (" & t & ")- Tab</a>", Web.Html)
    End Sub

    <Fact>
    Public Sub AdvanceSearch_CancelBeforeASearch_GoesHome()
        ' Cancelling with no search made yet redirects to the home page instead of clearing
        ' results.
        Web.Get("Searches/AdvanceSearch.aspx")
        Web.Post(New Dictionary(Of String, String) From {{C & "btnCancel", "Cancel"}})
        Assert.EndsWith("/home.aspx", Web.Url)
    End Sub

    <Fact>
    Public Sub AdvanceSearch_LinksADataDocumentFoundByAPhraseToItsDataPage()
        Dim n = NewNode("N"), t = New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("Tab", "syn", "Y", "N", n, 3, Nothing, Nothing, Nothing, Nothing,
            Nothing, Nothing, "I", Nothing, "Y", Now, 1, 1, 0, Nothing, Nothing)
        ' Creates a data document whose text contains "Note <tag>". The quoted phrase search below
        ' must find it and link to DefineDataDocument.aspx with its reference number.
        Dim d = New BrateZo.DocumentData(P, Cn).INS_DOCUMENT_FOR_DATA(t, "r1", "I", "C" & Tag, "Note " & Tag, 10, "N1", "n.txt", 1, n, "1", "")
        Web.Get("Searches/AdvanceSearch.aspx")
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSearchString", """note " & Tag & """"}, {C & "chkDocuments", "on"},
                 {C & "chkDocData", "on"}, {C & "btnSearch", "Search"}})
        Assert.Contains("DefineDataDocument.aspx?RefNo=" & d & "'", Web.Html)
    End Sub

    <Fact>
    Public Sub Searches_ListsWhatTheHeaderSearchBoxFinds()
        Dim a = NewNode("One " & Tag), b = NewNode("Two " & Tag)
        ' The header's search box is reached through testpage.aspx. Submitting it redirects to
        ' searches.aspx, carrying the term in q.
        Web.Get("testpage.aspx")
        Web.Post(New Dictionary(Of String, String) From {{"ctl00$PHeader$txtSearch", Tag}, {"ctl00$PHeader$btnSubmit", "Go"}})
        Assert.Contains("searches.aspx?q=" & Tag, Web.Url)
        Assert.Contains(">One " & Tag & "<", Web.Html)
        Assert.Contains(">Two " & Tag & "<", Web.Html)
        Dim none As New Site(CStr(NewUser("C")))   ' a user who sees no node finds nothing, and no query of the search fails
        Assert.Contains("ERROR: No items matching search criteria", none.Get("searches/searches.aspx?q=" & Tag))
        ' After the empty search, no file in the site's Exceptions folder may mention the tag.
        ' Directory.GetFiles throws if that folder is missing.
        Assert.DoesNotContain(IO.Directory.GetFiles(IO.Path.Combine(SiteFolder(), "Exceptions")), Function(f) IO.File.ReadAllText(f).Contains(Tag))
    End Sub

    <Fact>
    Public Sub SpecificItemSearch_FindsUsersNodeTypesAndTableDocClasses()
        Dim user = NewUser("C")
        Web.Get("Searches/SpecificItemSearch.aspx?Type=Users&q=" & Tag)
        ' A Users search links each match to AddNewUser.aspx by its id and shows the user's name.
        Assert.Contains("AddNewUser.aspx?uid=" & user & "' class='searchLink' >User(" & user & ")Name" & Tag, Web.Html)
        ' The node type is inserted directly with the tag as its code, so the NodeType search
        ' below can match on the code.
        Query("INSERT INTO MMNODETYPE (TYPE_CODE, TYPE_DESC, ACTIVE) VALUES (@p0, @p1, 'Y')", Tag, "Kind " & Tag)
        Web.Get("Searches/SpecificItemSearch.aspx?Type=NodeType&q=" & Tag)
        Assert.Contains(">NODE TYPE(" & Tag & ")- Kind " & Tag & "<", Web.Html)
        ' Prefixing the term with "none" makes it match no node type, so the page must show the
        ' no-items error.
        Web.Get("Searches/SpecificItemSearch.aspx?Type=NodeType&q=none" & Tag)
        Assert.Contains("ERROR: No items matching search criteria", Web.Html)
        Dim tables = New BrateZo.PseudoTables(P, Cn), t = tables.Insert_MMTableDef("Tab", "syn", "Y", "N", NewNode("N"), 3, Nothing, Nothing, Nothing, Nothing,
            Nothing, Nothing, "I", Nothing, "Y", Now, 1, 1, 0, Nothing, Nothing)
        ' Adds a document class to the table with the tag as its code and "Invoices" as its
        ' description.
        tables.INS_UPD_MMTABLEDOCCLASS(t, Tag, "Invoices", "Y", "", "N", 1)
        Web.Get("Table/ListDataTableDocClass.aspx?TABLENO=" & t)   ' the table's classes, searched by their code
        Web.Get("Searches/SpecificItemSearch.aspx?Type=TableDocClass&q=" & Tag)
        Assert.Contains("TABLENO=" & t & "&DOCCLASS=" & Tag & "' class='searchLink' >Documant Class(" & Tag & ")Invoices", Web.Html)
    End Sub

    <Fact>
    Public Sub Metrics_ChartMyNodesTablesOnHomeAndTheGraphRedrawsThemByType()
        ' Creates a new type-C user and a session signed in as that user. Both nodes and the table
        ' below belong to that user, so the home page charts them for that user.
        Dim user = NewUser("C"), own As New Site(CStr(user))
        Dim a = Nodes.INSERT_MMNODES_GET_IDENTITY("A" & Tag, "PRJ", "s", "A", Now, user, user, Nothing, Nothing)
        Dim b = Nodes.INSERT_MMNODES_GET_IDENTITY("B" & Tag, "PRJ", "s", "A", Now, user, user, Nothing, Nothing)
        ' A quarterly table ('Q') on node A, owned by the new user.
        Query("INSERT INTO MMTABLEDEF (TABLE_NAME, NODE_NO, TIME_PERIOD, ACTIVE, TABLE_OWNER) VALUES (@p0, @p1, 'Q', 'Y', @p2)", Tag, a, user)
        Dim t = CInt(Query("SELECT TABLENO FROM MMTABLEDEF WHERE TABLE_NAME = @p0", Tag).Rows(0)(0))
        ' Two columns in meta group 1, Sales and Costs, which the chart draws as separate series.
        Query("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, META_NAME, META_GROUP, SHOW_TYPE) VALUES (@p0, 'VALUE1', 'Sales', 1, 1), (@p0, 'VALUE2', 'Costs', 1, 1)", t)
        Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, VALUE1, VALUE2) VALUES (@p0, @p1, 'NODE_NO1', @p2, 120, 80), (@p0, @p1, 'NODE_NO2', @p3, 60, 90)",
              t, "Q" & ((Now.Month - 1) \ 3 + 1) & "-" & Now.Year, a, b)
        Dim chart = "Controls/XMLReport/StaChart0_" & user & "_" & t & ".xml"   ' user 1 with table 23 and user 12 with table 3 apart
        ' The home page names the chart's XML file in a value attribute. The test then reads that
        ' file from disk under the site folder.
        Assert.Contains("value=""" & chart & """", own.Get("home.aspx"))
        Dim xml = IO.File.ReadAllText(IO.Path.Combine(SiteFolder(), chart))
        Assert.Contains("toolText=""B" & Tag & """", xml)
        ' B's Costs of 90 must appear in the XML as a set of value 30, with the raw figure kept in
        ' its tooltip.
        Assert.Contains("<set value=""30"" tooltext='Costs - 90'/>", xml)
        own.Get("Graph/MMNodalGraph.aspx?ID=Sta_1_" & t & "&Nodal_ID=" & a)
        Assert.Contains("dataURL=../" & chart, own.Html)
        ' Choosing display type 2 redraws the chart as a pie. Its XML file name inserts "1_"
        ' before the user id.
        own.Post(New Dictionary(Of String, String) From {{C & "ddDisplayType", "2"}}, C & "ddDisplayType")
        Assert.Contains("dataURL=../Controls/XMLReport/PieChart0_1_" & user & "_" & t & ".xml", own.Html)
        ' a second group on a date axis (its weekly rows, as the meta totals write them): each week named by its own node
        Query("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, META_NAME, META_GROUP, SHOW_TYPE, SHOW_X) VALUES (@p0, 'VALUE3', 'Units', 2, 1, 'DATE_X')", t)
        ' The cross join writes four meta rows, one for each node under each of the keys M and W.
        ' Each row has value 5 and an id of the form "*META*<node>*DATE_X<key>=<year
        ' prefix><key>01".
        Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, VALUE3) SELECT @p0, @p1, CONCAT('*META*', n, '*DATE_X', k, '=2026-', k, '01'), n, 5 " &
              "FROM (SELECT @p2 n UNION SELECT @p3) x, (SELECT 'M' k UNION SELECT 'W') y", t, "Q" & ((Now.Month - 1) \ 3 + 1) & "-" & Now.Year, a, b)
        ' Home is loaded again before the group-2 graph, as in the first half. The same chart file
        ' is then read back with the new group's categories.
        own.Get("home.aspx")
        own.Get("Graph/MMNodalGraph.aspx?ID=Sta_2_" & t & "&Nodal_ID=" & a)
        xml = IO.File.ReadAllText(IO.Path.Combine(SiteFolder(), chart))
        ' Each weekly category carries the label "<year prefix>W01" and is tooltipped with its own
        ' node. Both A and B must appear.
        Assert.Contains("<category label=""2026-W01"" toolText=""A" & Tag & """ />", xml)
        Assert.Contains("<category label=""2026-W01"" toolText=""B" & Tag & """ />", xml)
    End Sub

    <Fact>
    Public Sub AuditEnquiry_FindsExportsAndPurgesTheEvents()
        Dim audit As New MM_AUDIT.Audit(P, Cn)
        ' Two events share the tag in their descriptions and differ in their last argument, C
        ' versus U. The enquiry must list both.
        audit.INSERT_AUDIT(1, Now, "N", "1", "first " & Tag, "", "", "1.0", "C")
        audit.INSERT_AUDIT(1, Now, "N", "2", "second " & Tag, "", "", "1.0", "U")
        Web.Get("Admin/AuditEnq.aspx")
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSearchTerm", Tag}, {C & "btnenquiry", "Enquiry"}})
        Assert.Contains(">first " & Tag & "<", Web.Html)
        Assert.Contains(">second " & Tag & "<", Web.Html)
        Dim page = Web.Html
        Web.Post(New Dictionary(Of String, String) From {{C & "btnExport", "Export"}})
        ' The CSV line shows user 1 by the name "Administrator", followed by the event's fields.
        Assert.Contains(",Administrator,N,2,second " & Tag & ",U", Web.Html)
        Web.Html = page
        ' The delete call takes no arguments, so what it removes comes from the enquiry in this
        ' session. LIKE '%<tag>' then checks that no description ending in the tag is left.
        Ajax("Admin_AuditEnq", "DEL_MMAUDIT")
        Assert.Empty(Query("SELECT * FROM MMAUDIT WHERE DESCRIPTION LIKE @p0", "%" & Tag).Rows)
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSearchTerm", Tag}, {C & "btnenquiry", "Enquiry"}})
        ' With nothing left to list, the repeated enquiry shows no Export button.
        Assert.DoesNotContain("btnExport", Web.Html)
    End Sub

    <Fact>
    Public Sub AuditEnquiry_OfDocumentClasses_ListsTheirEventsNotTheNodeTypes()
        Dim audit As New MM_AUDIT.Audit(P, Cn)
        ' One event of type C, which the document-class enquiry must list, and one of type X,
        ' which it must leave out.
        audit.INSERT_AUDIT(1, Now, "C", "D1", "class " & Tag, "", "", "", "C")
        audit.INSERT_AUDIT(1, Now, "X", "PRJ", "node type " & Tag, "", "", "", "A")
        Web.Get("Admin/AuditEnq.aspx")
        ' Reads the option's value from the rendered list, so the test does not depend on a fixed
        ' value.
        Dim type = Text.RegularExpressions.Regex.Match(Web.Html, "value=""([^""]*)"">Document Classes<").Groups(1).Value
        Web.Post(New Dictionary(Of String, String) From {{C & "drpStype", type}, {C & "txtSearchTerm", Tag}, {C & "btnenquiry", "Enquiry"}})
        Assert.Contains(">class " & Tag & "<", Web.Html)
        Assert.DoesNotContain(">node type " & Tag & "<", Web.Html)
    End Sub

    <Fact>
    Public Sub ConfigSMTP_SavesTheSettingsToTheRegistryForAdministratorsOnly()
        Query("INSERT INTO MMALERTS (USER_ID, ALERT_TYPE, ALERT_REF, ALERT_DESC) VALUES (1, 'X', 'SMTP1', @p0)", Tag)
        ' Mono keeps registry values as XML under MONO_REGISTRY_PATH. This is the values file of
        ' the SMTP key the page writes to.
        Dim file = IO.Path.Combine(If(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), ""), "LocalMachine/software/valrivan/lanmetec/smtp/values.xml")
        Web.Get("Admin/ConfigSMTP.aspx")
        Web.Post(New Dictionary(Of String, String) From {{C & "txtName", "Relay" & Tag}, {C & "txtDescription", "Local " & Tag},
                 {C & "txtFromAddress", "lanmetec@localhost"}, {C & "txtEmailPrefix", "LM"}, {C & "txtHostName", "127.0.0.1"},
                 {C & "txtSMTPPort", "2525"}, {C & "txtUserName", ""}, {C & "txtPassword", ""}, {C & "btnAdd", "Add"}})
        Assert.Empty(Query("SELECT * FROM MMALERTS WHERE ALERT_DESC = @p0", Tag).Rows)
        ' Polls the file for up to 40 × 250 ms = 10 s, because the registry write may reach disk
        ' after the response has returned.
        For i = 1 To 40
            If IO.File.ReadAllText(file).Contains("Relay" & Tag) Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Assert.Contains(">Local " & Tag & "<", IO.File.ReadAllText(file))
        Web.Get("Admin/ConfigSMTP.aspx")
        Assert.Contains("value=""Relay" & Tag & """", Web.Html)
        Dim clerk As New Site(CStr(NewUser("C")))
        ' A type-C user sees the Add button rendered disabled.
        Assert.Contains("value=""Add"" disabled=""disabled""", clerk.Get("Admin/ConfigSMTP.aspx"))
    End Sub

    <Fact>
    Public Sub Updater_TakesOrRejectsAPackageAndReleaseNotesShowWhatItTook()
        Dim dir = IO.Path.Combine(SiteFolder(), "MMupdater")
        ' A waiting release is a notes file plus an .msi with the same base name. Both names start
        ' with the tag so they cannot clash with other runs.
        IO.File.WriteAllText(IO.Path.Combine(dir, Tag & "a.txt"), "Notes " & Tag)
        IO.File.WriteAllText(IO.Path.Combine(dir, Tag & "a.msi"), "msi")
        Using b As New Browser()
            b.Open("User/UserList.aspx")   ' the header opens the updater popup while a release waits
            b.SwitchWindow()
            Assert.Equal("Notes " & Tag, b.Find("txtReleaseNotes").GetAttribute("value"))
            b.Find("btnDownload").Click()
            b.SwitchWindow(True)
            ' Taking the package renames the .msi to .ms2.
            Assert.True(IO.File.Exists(IO.Path.Combine(dir, Tag & "a.ms2")))
            ' The notes just taken are then shown on UpdateNotes.aspx.
            Assert.Contains("Notes " & Tag, Web.Get("UpdateNotes.aspx"))
            IO.File.WriteAllText(IO.Path.Combine(dir, Tag & "b.txt"), "Other")
            ' A second release, with notes "Other", is offered by calling the page's MMUPDATER()
            ' script directly. Rejecting it renames its notes to .rtxt, and Updater.aspx then no
            ' longer shows them.
            b.Script("MMUPDATER()")
            b.SwitchWindow()
            b.Find("btnReject").Click()
            b.SwitchWindow(True)
            Assert.True(IO.File.Exists(IO.Path.Combine(dir, Tag & "b.rtxt")))
            Assert.Empty(b.Errors)
        End Using
        Assert.DoesNotContain("Other", Web.Get("Updater.aspx"))
        IO.File.Delete(IO.Path.Combine(dir, "Releasenotes.nte"))   ' the notes taken: every user's header would open them
    End Sub

    <Fact>
    Public Sub ShowImage_WritesTheIconOfTheNodeLastOpened()
        ' A small GIF is stored as the new node's icon.
        Dim gif = Convert.FromBase64String("R0lGODlhAQABAIAAAAAAAP///yH5BAEAAAAALAAAAAABAAEAAAIBRAA7")
        ' Opening the node's properties page makes that node the one showimage.aspx serves. Only
        ' the leading bytes of the response are compared with the icon.
        Web.Get("Nodes/NodesProperties.aspx?nodeid=" & NewNode("Icon " & Tag, gif))
        Assert.Contains("showimage.aspx", Web.Html)
        Web.Get("showimage.aspx")
        Assert.Equal(gif, Web.Bytes.Take(gif.Length))
    End Sub

    <Fact>
    Public Sub PageError_EndsOnTheErrorPage()
        ' Opening the graph page without its query arguments must end on the error page, showing
        ' ErrorDets.
        Web.Get("Graph/MMNodalGraph.aspx")
        Assert.EndsWith("External/Exception.aspx", Web.Url)
        Assert.Contains("ErrorDets", Web.Html)
    End Sub

    <Fact>
    Public Sub TestPages_OpenAndFollowTheirLinks()
        Assert.Contains("href=""Test.aspx""", Web.Get("MyTest.aspx"))
        Assert.Contains("under Construction", Web.Get("Alert/ViewDocument.aspx"))
        Assert.Contains("ctl00_form1", Web.Get("Nodes/TestContextMenu.aspx"))
        Assert.Contains("ctl00_form1", Web.Get("testpage.aspx"))
        Assert.Contains("ctl00_ContentPlaceHolder1_drpDataNode", Web.Get("test/Test.aspx"))
        ' WebForm1 shows table 39 (fixed in its code), whichever test made it: its columns get the label and length it reads
        Sql("UPDATE MMCOLUMNDEF SET COLUMN_LABEL = IFNULL(COLUMN_LABEL, COLUMN_NAME), COLUMN_MAXLEN = IFNULL(COLUMN_MAXLEN, 10) WHERE TABLENO = 39")
        Assert.Contains("PHeader_txtSearch", Web.Get("test/WebForm1.aspx"))
        Assert.Contains("txtSearchText", Web.Get("Searches/SearchText.aspx"))
        Assert.Contains("MMDataTable1", Web.Get("Table/ForcheckColumn.aspx"))
        Web.Get("Forum/generalreply.aspx")
        ' Saving a general reply must redirect to the forum list.
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSubject", "s"}, {C & "txtcomment", "c"}, {C & "btnSave", "Save"}})
        Assert.EndsWith("Forum/GeneralForum.aspx", Web.Url)
        Web.Get("Test.aspx")
        ' Button1 on Test.aspx must lead to the out-of-office page with status 200.
        Web.Post(New Dictionary(Of String, String) From {{"Button1", "x"}})
        Assert.Contains("User/OutofOffice.aspx", Web.Url)
        Assert.Equal(200, Web.Status)
        Dim clerk As New Site(CStr(NewUser("C")))
        ' A type-C user opens table 2's datasheet. Cancel then leads to table 2's data summary.
        clerk.Get("Table/TestforDatasheet.aspx?TableNo=2")
        Assert.Contains("ctl00_ContentPlaceHolder1_DataSheetDataEntry1", clerk.Html)
        clerk.Post(New Dictionary(Of String, String) From {{C & "btnCancel", "Cancel"}})
        Assert.Contains("DataSummary.aspx?TabNo=2", clerk.Url)
    End Sub

    ' A monthly table with a meta column totalled by NAME; rows typed for two nodes on the new row's datasheet, and
    ' on the entry grid (Sales, a meta column, is read only there and stays empty), then the service's meta totals, written
    ' on the table's node G (ids *META*G*NAME=..). Another month, then this one, chosen in the Time Period list for the
    ' stacked bar, bar and grid: G sums its row and the meta rows (120 + 120 + 60), H its two rows (60 + an empty value).
    <Fact>
    Public Sub Graph_DrawsTheChosenTimePeriodAndCancelGoesHome()
        ' Period is this month as "MM-yyyy". Other is a different month of the same year: "02-" in
        ' January and "01-" otherwise, so in March Other is "01-<year>".
        Dim a = NewNode("G" & Tag), n = NewNode("H" & Tag), Period = Now.ToString("MM-yyyy"), Other = If(Now.Month = 1, "02-", "01-") & Now.Year, Charts As New List(Of String)
        ' A monthly ('M') table on node G.
        Dim t = New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef(Tag, "syn", "Y", "N", a, 3, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "M",
            Nothing, "Y", Now, 1, 1, 0, Nothing, Nothing)
        ' NAME is a plain text column. VALUE1 is the Sales meta column, grouped on NAME through
        ' SHOW_X.
        Query("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_LABEL, COLUMN_MAXLEN, META_NAME, META_GROUP, SHOW_TYPE, SHOW_X) VALUES " &
              "(@p0, 'NAME', 'Name', 10, NULL, NULL, NULL, NULL), (@p0, 'VALUE1', 'Sales', 10, 'Sales', 1, 1, 'NAME')", t)
        Using b As New Browser()
            ' Finds the option with the given value inside the list whose id the browser helper
            ' resolves. Clicking it selects that value.
            Dim Opt = Function(list As String, value As Object) b.Find(list).FindElement(OpenQA.Selenium.By.CssSelector("option[value='" & value & "']"))
            ' The datasheet saves one row per node: G gets East with 120, and H gets West with 60.
            For Each r In {New Object() {a, "East", 120}, New Object() {n, "West", 60}}
                b.Open("Table/TestforDatasheet.aspx?TableNo=" & t)
                Opt("DrpDataNode", r(0)).Click()
                b.Type("NAME", r(1) & OpenQA.Selenium.Keys.Tab) : b.Type("VALUE1", r(2) & OpenQA.Selenium.Keys.Tab)
                b.ClickAndWait(b.Find("btnSave"))
            Next
            b.Open("DataGridDataEntry/DataGridDataEntry.aspx?TabNo=" & t & "&NodeNo=" & a)
            Opt("drpDataNode", n).Click()
            b.Find("btnNewRow").Click()
            ' Types "North" into the second cell of the grid's last row, which is the row just
            ' added. Sales is left empty.
            b.Driver.FindElement(OpenQA.Selenium.By.XPath("//div[@id='gridbox']/table/tbody/tr[last()]/td[2]/input")).SendKeys("North")
            b.Find("btnSave").Click()
            Sql("UPDATE MMTABLEDEF SET RECALC_NEEDED = 'N' WHERE TABLENO <> @p0", t)   ' the service's job on this table alone
            Dim Svc As New MM_Service.MMService
            ' Runs the two service members by reflection, non-public ones included.
            ' SetServiceProperties runs first and RecalculationMetaTotals second, so the meta
            ' totals are written before the graph is drawn.
            For Each Job In {"SetServiceProperties", "RecalculationMetaTotals"}
                GetType(MM_Service.MMService).GetMethod(Job, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).Invoke(Svc, Nothing)
            Next
            b.Open("home.aspx")   ' the home page's metrics list the tables that the graph page draws from
            b.Open("Graph/MMNodalGraph.aspx?ID=Sta_1_" & t & "&Nodal_ID=" & a)
            ' For display types 1, 3 and 5, the test picks Other and then Period. The chart is
            ' therefore redrawn for the chosen period rather than left at its first load.
            For Each Type In {"1", "3", "5"}
                If Type <> "1" Then b.ClickAndWait(Opt("ddDisplayType", Type))
                b.ClickAndWait(Opt("ddTimePeriod", Other))
                b.ClickAndWait(Opt("ddTimePeriod", Period))
                Assert.DoesNotContain("Exception.aspx", b.Driver.Url)
                ' For each embedded chart, the page's own XMLHttpRequest fetches the XML named
                ' after "dataURL=" in its flashvars. Carriage returns are stripped before
                ' comparing.
                Charts.AddRange(b.Driver.FindElements(OpenQA.Selenium.By.TagName("embed")).Select(Function(e) CStr(b.Script("var x = new XMLHttpRequest(); " &
                    "x.open('GET', arguments[0].split('dataURL=')[1], false); x.send(); return x.responseText", e.GetAttribute("flashvars"))).Replace(vbCr, "")))
            Next
            Assert.Equal(2, Charts.Count)   ' the stacked bar, then the bar chart: each node once, with its sum
            Assert.All(Charts, Sub(x) Assert.Contains("caption=""" & Period & """", x))
            Assert.All(Charts, Sub(x) Assert.Contains("<category label=""G" & Tag & """ toolText=""G" & Tag & """ />" & vbLf & "<category label=""H" & Tag &
                """ toolText=""H" & Tag & """ />" & vbLf & "</categories>" & vbLf & "-<dataset seriesName=""Sales"" >" & vbLf & "<set value=""300""/>" & vbLf & "<set value=""60""/>", x))
            ' The grid shows a Sales column with G at 300 and H at 60, and a total of 360 = 300 +
            ' 60.
            Assert.Contains(Period & vbLf & "  Sales" & vbLf & "G" & Tag & " 300" & vbLf & "H" & Tag & " 60" & vbLf & "360", b.Text)
            ' Cancel on the graph page must return home.
            b.ClickAndWait(b.Driver.FindElement(OpenQA.Selenium.By.CssSelector("input[value=Cancel]")))
            Assert.EndsWith("/home.aspx", b.Driver.Url)
            Assert.Empty(b.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub Pages_AreReadAsUTF8()
        Using b As New Browser()
            ' Opens the grant page for a new node. The check below fails if UTF-8 text was read as
            ' Latin-1, since that turns characters into strings containing "Â".
            b.Open("Common/Grant.aspx?GrantType=N&GrantRef=" & NewNode("C" & Tag))
            Assert.Contains("User List:", b.Text)
            Assert.DoesNotContain("Â", b.Text)
        End Using
    End Sub
End Class
