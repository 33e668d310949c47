Imports System.Data
Imports System.Net
Imports Microsoft.Win32
Imports Xunit

' Issue 20, over HTTP through the test site: searches, audit enquiry, SMTP settings, updater and release notes,
' image and error pages, test pages. Signed in as the seeded administrator (user 1) unless a test says otherwise.
Public Class WebMiscTests
    Private Const P As String = "SqlServer"
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Nodes As New MM_Nodes.Nodes(P, Cn)
    Private ReadOnly Tag As String = "Q" & Guid.NewGuid().ToString("N").Substring(0, 7).ToUpper()
    Private ReadOnly Web As New Site("1")
    Private Const C As String = "ctl00$ContentPlaceHolder1$"

    Private Function Ajax(type As String, method As String) As String
        Dim w As New WebClient With {.Encoding = Text.Encoding.UTF8}
        w.Headers("X-Test-User") = Web.User
        w.Headers("Cookie") = Web.Cookies.GetCookieHeader(New Uri(Site.BaseUrl))
        w.Headers("X-AjaxPro-Method") = method
        Return w.UploadString(Site.BaseUrl & "ajaxpro/" & type & ",App.ashx", "{}")
    End Function

    Private Function NewUser(type As String) As Integer
        Query("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE) VALUES (@p0, @p1, 'Y', @p2)", Tag, "Name" & Tag, type)
        Return CInt(Query("SELECT USER_ID FROM MMUSER WHERE USER_CODE = @p0", Tag).Rows(0)(0))
    End Function

    Private Function NewNode(desc As String, Optional icon As Byte() = Nothing) As Integer
        Return Nodes.INSERT_MMNODES_GET_IDENTITY(desc, "PRJ", "syn", "A", Now, 1, 1, icon, If(icon Is Nothing, Nothing, "image/gif"))
    End Function

    ''' <summary>The laid-out site's folder: the registry's SOFTWARE\LANMETEC Path, as the site reads it.</summary>
    Private Shared Function SiteFolder() As String
        Return CStr(Registry.LocalMachine.OpenSubKey("SOFTWARE\LANMETEC").GetValue("Path"))
    End Function

    <Fact>
    Public Sub AdvanceSearch_ScoresWordsAndPhrasesOverTheNodesIControl()
        Dim a = NewNode("Alpha " & Tag), b = NewNode("Beta " & Tag)
        Web.Get("Searches/AdvanceSearch.aspx")
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSearchString", Tag & " ""beta " & Tag & """"}, {C & "chkNodes", "on"},
                 {C & "drpOwner", "1"}, {C & "btnSearch", "Search"}})
        Assert.Contains("nodeid=" & b & "' class='searchLink' title='syn'>NODE (" & b & ")- PRJ</a></td><td align='right' width='2%' class='gText'>100%", Web.Html)
        Assert.Contains("NODE (" & a & ")- PRJ</a></td><td align='right' width='2%' class='gText'>25%", Web.Html)
        Web.Post(New Dictionary(Of String, String) From {{C & "btnCancel", "Cancel"}})
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSearchString", "THE AND"}, {C & "chkNodes", "on"}, {C & "btnSearch", "Search"}})
        Assert.Contains("ERROR: No items matching search criteria", Web.Html)
    End Sub

    <Fact>
    Public Sub AdvanceSearch_SearchesTheTablesSynopsesWhenSynopsisIsTicked()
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
    Public Sub Searches_ListsWhatTheHeaderSearchBoxFinds()
        Dim a = NewNode("One " & Tag), b = NewNode("Two " & Tag)
        Web.Get("testpage.aspx")
        Web.Post(New Dictionary(Of String, String) From {{"ctl00$PHeader$txtSearch", Tag}, {"ctl00$PHeader$btnSubmit", "Go"}})
        Assert.Contains("searches.aspx?q=" & Tag, Web.Url)
        Assert.Contains(">One " & Tag & "<", Web.Html)
        Assert.Contains(">Two " & Tag & "<", Web.Html)
    End Sub

    <Fact>
    Public Sub SpecificItemSearch_FindsUsersAndNodeTypes()
        Dim user = NewUser("C")
        Web.Get("Searches/SpecificItemSearch.aspx?Type=Users&q=" & Tag)
        Assert.Contains("AddNewUser.aspx?uid=" & user & "' class='searchLink' >User(" & user & ")Name" & Tag, Web.Html)
        Query("INSERT INTO MMNODETYPE (TYPE_CODE, TYPE_DESC, ACTIVE) VALUES (@p0, @p1, 'Y')", Tag, "Kind " & Tag)
        Web.Get("Searches/SpecificItemSearch.aspx?Type=NodeType&q=" & Tag)
        Assert.Contains(">NODE TYPE(" & Tag & ")- Kind " & Tag & "<", Web.Html)
        Web.Get("Searches/SpecificItemSearch.aspx?Type=NodeType&q=none" & Tag)
        Assert.Contains("ERROR: No items matching search criteria", Web.Html)
    End Sub

    <Fact>
    Public Sub Metrics_ChartMyNodesTablesOnHomeAndTheGraphRedrawsThemByType()
        Dim user = NewUser("C"), own As New Site(CStr(user))
        Dim a = Nodes.INSERT_MMNODES_GET_IDENTITY("A" & Tag, "PRJ", "s", "A", Now, user, user, Nothing, Nothing)
        Dim b = Nodes.INSERT_MMNODES_GET_IDENTITY("B" & Tag, "PRJ", "s", "A", Now, user, user, Nothing, Nothing)
        Query("INSERT INTO MMTABLEDEF (TABLE_NAME, NODE_NO, TIME_PERIOD, ACTIVE, TABLE_OWNER) VALUES (@p0, @p1, 'Q', 'Y', @p2)", Tag, a, user)
        Dim t = CInt(Query("SELECT TABLENO FROM MMTABLEDEF WHERE TABLE_NAME = @p0", Tag).Rows(0)(0))
        Query("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, META_NAME, META_GROUP, SHOW_TYPE) VALUES (@p0, 'VALUE1', 'Sales', 1, 1), (@p0, 'VALUE2', 'Costs', 1, 1)", t)
        Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, VALUE1, VALUE2) VALUES (@p0, @p1, 'NODE_NO1', @p2, 120, 80), (@p0, @p1, 'NODE_NO2', @p3, 60, 90)",
              t, "Q" & ((Now.Month - 1) \ 3 + 1) & "-" & Now.Year, a, b)
        Dim chart = "Controls/XMLReport/StaChart0" & user & t & ".xml"
        Assert.Contains("value=""" & chart & """", own.Get("home.aspx"))
        Dim xml = IO.File.ReadAllText(IO.Path.Combine(SiteFolder(), chart))
        Assert.Contains("toolText=""B" & Tag & """", xml)
        Assert.Contains("<set value=""30"" tooltext='Costs - 90'/>", xml)
        own.Get("Graph/MMNodalGraph.aspx?ID=Sta_1_" & t & "&Nodal_ID=" & a)
        Assert.Contains("dataURL=../" & chart, own.Html)
        own.Post(New Dictionary(Of String, String) From {{C & "ddDisplayType", "2"}}, C & "ddDisplayType")
        Assert.Contains("dataURL=../Controls/XMLReport/PieChart01" & user & t & ".xml", own.Html)
    End Sub

    <Fact>
    Public Sub AuditEnquiry_FindsExportsAndPurgesTheEvents()
        Dim audit As New MM_AUDIT.Audit(P, Cn)
        audit.INSERT_AUDIT(1, Now, "N", "1", "first " & Tag, "", "", "1.0", "C")
        audit.INSERT_AUDIT(1, Now, "N", "2", "second " & Tag, "", "", "1.0", "U")
        Web.Get("Admin/AuditEnq.aspx")
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSearchTerm", Tag}, {C & "btnenquiry", "Enquiry"}})
        Assert.Contains(">first " & Tag & "<", Web.Html)
        Assert.Contains(">second " & Tag & "<", Web.Html)
        Dim page = Web.Html
        Web.Post(New Dictionary(Of String, String) From {{C & "btnExport", "Export"}})
        Assert.Contains(",Administrator,N,2,second " & Tag & ",U", Web.Html)
        Web.Html = page
        Ajax("Admin_AuditEnq", "DEL_MMAUDIT")
        Assert.Empty(Query("SELECT * FROM MMAUDIT WHERE DESCRIPTION LIKE @p0", "%" & Tag).Rows)
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSearchTerm", Tag}, {C & "btnenquiry", "Enquiry"}})
        Assert.DoesNotContain("btnExport", Web.Html)
    End Sub

    <Fact>
    Public Sub ConfigSMTP_SavesTheSettingsToTheRegistryForAdministratorsOnly()
        Query("INSERT INTO MMALERTS (USER_ID, ALERT_TYPE, ALERT_REF, ALERT_DESC) VALUES (1, 'X', 'SMTP1', @p0)", Tag)
        Dim file = IO.Path.Combine(If(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH"), ""), "LocalMachine/software/valrivan/lanmetec/smtp/values.xml")
        Web.Get("Admin/ConfigSMTP.aspx")
        Web.Post(New Dictionary(Of String, String) From {{C & "txtName", "Relay" & Tag}, {C & "txtDescription", "Local " & Tag},
                 {C & "txtFromAddress", "lanmetec@localhost"}, {C & "txtEmailPrefix", "LM"}, {C & "txtHostName", "127.0.0.1"},
                 {C & "txtSMTPPort", "2525"}, {C & "txtUserName", ""}, {C & "txtPassword", ""}, {C & "btnAdd", "Add"}})
        Assert.Empty(Query("SELECT * FROM MMALERTS WHERE ALERT_DESC = @p0", Tag).Rows)
        For i = 1 To 40
            If IO.File.ReadAllText(file).Contains("Relay" & Tag) Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Assert.Contains(">Local " & Tag & "<", IO.File.ReadAllText(file))
        Web.Get("Admin/ConfigSMTP.aspx")
        Assert.Contains("value=""Relay" & Tag & """", Web.Html)
        Dim clerk As New Site(CStr(NewUser("C")))
        Assert.Contains("value=""Add"" disabled=""disabled""", clerk.Get("Admin/ConfigSMTP.aspx"))
    End Sub

    <Fact>
    Public Sub Updater_TakesOrRejectsAPackageAndReleaseNotesShowWhatItTook()
        Dim dir = IO.Path.Combine(SiteFolder(), "MMupdater")
        IO.File.WriteAllText(IO.Path.Combine(dir, Tag & "a.txt"), "Notes " & Tag)
        IO.File.WriteAllText(IO.Path.Combine(dir, Tag & "a.msi"), "msi")
        Using b As New Browser()
            b.Open("User/UserList.aspx")   ' the header opens the updater popup while a release waits
            b.SwitchWindow()
            Assert.Equal("Notes " & Tag, b.Find("txtReleaseNotes").GetAttribute("value"))
            b.Find("btnDownload").Click()
            b.SwitchWindow(True)
            Assert.True(IO.File.Exists(IO.Path.Combine(dir, Tag & "a.ms2")))
            Assert.Contains("Notes " & Tag, Web.Get("UpdateNotes.aspx"))
            IO.File.WriteAllText(IO.Path.Combine(dir, Tag & "b.txt"), "Other")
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
        Dim gif = Convert.FromBase64String("R0lGODlhAQABAIAAAAAAAP///yH5BAEAAAAALAAAAAABAAEAAAIBRAA7")
        Web.Get("Nodes/NodesProperties.aspx?nodeid=" & NewNode("Icon " & Tag, gif))
        Assert.Contains("showimage.aspx", Web.Html)
        Web.Get("showimage.aspx")
        Assert.Equal(gif, Web.Bytes.Take(gif.Length))
    End Sub

    <Fact>
    Public Sub PageError_EndsOnTheErrorPage()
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
        Web.Post(New Dictionary(Of String, String) From {{C & "txtSubject", "s"}, {C & "txtcomment", "c"}, {C & "btnSave", "Save"}})
        Assert.EndsWith("Forum/GeneralForum.aspx", Web.Url)
        Web.Get("Test.aspx")
        Web.Post(New Dictionary(Of String, String) From {{"Button1", "x"}})
        Assert.Contains("User/OutofOffice.aspx", Web.Url)
        Assert.Equal(200, Web.Status)
        Dim clerk As New Site(CStr(NewUser("C")))
        clerk.Get("Table/TestforDatasheet.aspx?TableNo=2")
        Assert.Contains("ctl00_ContentPlaceHolder1_DataSheetDataEntry1", clerk.Html)
        clerk.Post(New Dictionary(Of String, String) From {{C & "btnCancel", "Cancel"}})
        Assert.Contains("DataSummary.aspx?TabNo=2", clerk.Url)
    End Sub

    ' Two quarters other than the current one, chosen in the Time Period list: the stacked bar's XML, then the grid's rows.
    <Fact>
    Public Sub Graph_DrawsTheChosenTimePeriodAndCancelGoesHome()
        Dim a = NewNode("G" & Tag), n = NewNode("H" & Tag)
        Dim Qs = {1, 2, 3, 4}.Where(Function(q) q <> (Now.Month - 1) \ 3 + 1).Select(Function(q) "Q" & q & "-" & Now.Year).ToArray()
        Query("INSERT INTO MMTABLEDEF (TABLE_NAME, NODE_NO, TIME_PERIOD, ACTIVE, TABLE_OWNER) VALUES (@p0, @p1, 'Q', 'Y', 1)", Tag, a)
        Dim t = CInt(Query("SELECT TABLENO FROM MMTABLEDEF WHERE TABLE_NAME = @p0", Tag).Rows(0)(0))
        Query("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, META_NAME, META_GROUP, SHOW_TYPE) VALUES (@p0, 'VALUE1', 'Sales', 1, 1)", t)
        Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, VALUE1) VALUES (@p0, @p1, '1', @p3, 120), (@p0, @p1, '2', @p4, 60), " &
              "(@p0, @p2, '3', @p3, 7), (@p0, @p2, '4', @p4, 9)", t, Qs(0), Qs(1), a, n)
        Using b As New Browser()
            b.Open("home.aspx")   ' the home page's metrics list the tables that the graph page draws from
            b.Open("Graph/MMNodalGraph.aspx?ID=Sta_1_" & t & "&Nodal_ID=" & a)
            b.ClickAndWait(b.Find("ddTimePeriod").FindElement(OpenQA.Selenium.By.CssSelector("option[value='" & Qs(0) & "']")))
            Dim Xml = CStr(b.Script("var x = new XMLHttpRequest(); x.open('GET', document.querySelector('embed').getAttribute('flashvars').split('dataURL=')[1], false); x.send(); return x.responseText")).Replace(vbCr, "")
            Assert.Contains("caption=""" & Qs(0) & """", Xml)
            Assert.Contains("toolText=""G" & Tag & """ />" & vbLf & "<category label=""H" & Tag & """", Xml)
            Assert.Contains("<set value=""120""/>" & vbLf & "<set value=""60""/>", Xml)
            b.ClickAndWait(b.Find("ddDisplayType").FindElement(OpenQA.Selenium.By.CssSelector("option[value='5']")))
            b.ClickAndWait(b.Find("ddTimePeriod").FindElement(OpenQA.Selenium.By.CssSelector("option[value='" & Qs(1) & "']")))
            Assert.Contains(Qs(1) & vbLf & "  Sales" & vbLf & "G" & Tag & " 7" & vbLf & "H" & Tag & " 9" & vbLf & "16", b.Text)
            b.ClickAndWait(b.Driver.FindElement(OpenQA.Selenium.By.CssSelector("input[value=Cancel]")))
            Assert.EndsWith("/home.aspx", b.Driver.Url)
            Assert.Empty(b.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub Pages_AreReadAsUTF8()
        Using b As New Browser()
            b.Open("Common/Grant.aspx?GrantType=N&GrantRef=" & NewNode("C" & Tag))
            Assert.Contains("User List:", b.Text)
            Assert.DoesNotContain("Â", b.Text)
        End Using
    End Sub
End Class
