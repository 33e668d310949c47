Imports System.Data
Imports System.Text.RegularExpressions
Imports Xunit

' Alerts and watches, over HTTP through the test site, each test signed in as a user of its own.
<Collection("Service")>
Public Class WebAlertTests
    Private Const P As String = "SqlServer"
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Common As New MM_CommonFunctions.CommonFunctions(P, Cn)
    ''' <summary>
    ''' Six characters of a new GUID, upper-cased, suffix every code, description and name this test
    ''' creates.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    ''' <summary>
    ''' Field initialisers run in order, so Common exists before NewUser uses it. Every test
    ''' instance therefore gets a new user and a Site signed in as that user.
    ''' </summary>
    Private ReadOnly User As Integer = NewUser("W", "w" & Tag & "@example.com")
    Private Web As New Site(CStr(User))
    ''' <summary>
    ''' C is the name prefix of controls in the page's content placeholder; A adds the path of the
    ''' alerts control in the nodal display area.
    ''' </summary>
    Private Const C As String = "ctl00$ContentPlaceHolder1$", A As String = C & "NodalDisplayArea1$Alerts1$"

    Private Function NewUser(name As String, mail As String) As Integer
        ' Values are passed as @p0, @p1, @p2 in argument order.
        Query("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE, EMAIL) VALUES (@p0, @p1, 'Y', 'C', @p2)", name & Tag, name, mail)
        Return Common.GRANT_GET_USERID(name & Tag)
    End Function

    Private Function NewNode() As Integer
        Return New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("Node" & Tag, "PRJ", "syn", "A", Now, User, User, Nothing, Nothing)
    End Function

    Private Function NewDoc(node As Integer) As Integer
        Return New MM_Document.Document(P, Cn).INSERT_MMDOCUMENT("R" & Tag, "Doc " & Tag, 2, "SPEC", "1", "syn", Now, CStr(User), Nothing, Nothing, Nothing, "I", Now, CStr(User), node, Nothing, True)
    End Function

    Private Function NewTable(node As Integer) As Integer
        Return New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("T" & Tag, Nothing, "S", "N", node, 1, "M", Nothing, Nothing, Nothing, Now, Nothing, "I", Nothing, "Y", Now, CStr(User), User, Nothing, Nothing, Nothing)
    End Function

    ''' <summary>The user's watch on the item as STATUS|SEND_TYPE|EXTERNAL_EMAIL, or "" if none.</summary>
    Private Function Watch(type As String, item As Integer) As String
        Dim dt = Query("SELECT CONCAT(STATUS_TO_SEND, '|', SEND_TYPE, '|', COALESCE(EXTERNAL_EMAIL, '')) AS W FROM MMWATCHES WHERE USER_ID = @p0 AND WATCH_TYPE = @p1 AND ITEM_NO = @p2", User, type, item)
        Return If(dt.Rows.Count = 0, "", dt.Rows(0)(0).ToString())
    End Function

    Private Shared Function Form(ParamArray kv As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To kv.Length - 1 Step 2
            ' Every field name gets the C prefix, so Form("btnRemoveWatch", "Remove Watch") posts
            ' C & "btnRemoveWatch".
            d(C & kv(i)) = kv(i + 1)
        Next
        Return d
    End Function

    Private Function Options(list As String) As String()
        ' The match runs from the control whose name ends in "$" & list to the next </select>. The
        ' option values are sorted so their order on the page does not matter.
        Dim sel = Regex.Match(Web.Html, "name=""[^""]*\$" & list & """.*?</select>", RegexOptions.Singleline).Value
        Return Regex.Matches(sel, "<option[^>]*value=""([^""]*)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).OrderBy(Function(v) v).ToArray()
    End Function

    Private Sub Alert(type As String, ref As Object, desc As String, hoursAgo As Integer)
        ' The description gets Tag, and the date is set hoursAgo before now, so a smaller hoursAgo
        ' makes a newer alert.
        Common.SMTP_INSERT_MMALERT_FOR_USER(User, type, CStr(ref), desc & Tag, Now.AddHours(-hoursAgo), "")
    End Sub

    Private Function Alerts() As String()
        ' Descriptions in REFNUMBER order, read straight from the database rather than from the
        ' page.
        Return Query("SELECT ALERT_DESC FROM MMALERTS WHERE USER_ID = @p0 ORDER BY REFNUMBER", User).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray()
    End Function

    ''' <summary>The alert descriptions the page shows, in order.</summary>
    Private Function Shown() As String()
        ' Finds table cells whose text ends with Tag and puts Tag back on each, keeping page
        ' order.
        Return Regex.Matches(Web.Html, ">([^<>]*)" & Tag & "</td>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value & Tag).ToArray()
    End Function

    ''' <summary>Clicks the image button of this id in the grid row of the alert so described.</summary>
    Private Function ClickInRow(desc As String, id As String) As String
        ' Takes the markup from the cell with this description to the end of its row; only the
        ' first such row is used.
        Dim row = Regex.Match(Web.Html, ">" & desc & Tag & "<.*?</tr>", RegexOptions.Singleline).Value
        Dim name = Regex.Match(row, "name=""([^""]*\$" & id & ")""").Groups(1).Value
        ' An image button is detected by its name.x and name.y click coordinates, so posting both
        ' clicks it.
        Return Web.Post(New Dictionary(Of String, String) From {{name & ".x", "1"}, {name & ".y", "1"}})
    End Function

    <Fact>
    Public Sub MyAlerts_ListsByDateAndTypeOpensAndDeletes()
        Dim n = NewNode(), d = NewDoc(n)
        Alert("D", d, "doc", 3) : Alert("P", n, "node", 2) : Alert("S", n, "status", 1)
        Web.Get("MyAlert.aspx")
        ' Newest first: status is one hour old, node two and doc three.
        Assert.Equal({"status" & Tag, "node" & Tag, "doc" & Tag}, Shown())
        Assert.Equal({"0", "1", "D", "P", "S"}, Options("drpAlertType"))
        ' Naming the dropdown as event target posts back the change, as its automatic postback
        ' would.
        Web.Post(New Dictionary(Of String, String) From {{C & "NodalDisplayArea$drpAlertType", "D"}}, C & "NodalDisplayArea$drpAlertType")
        Assert.Equal({"doc" & Tag}, Shown())
        ' Follows the link whose address ends with ATV=D, decoded and resolved against the current
        ' page.
        Web.Get(New Uri(New Uri(Web.Url), Net.WebUtility.HtmlDecode(Regex.Match(Web.Html, "href=""([^""]*ATV=D)""").Groups(1).Value)).ToString())
        Assert.Equal({"doc" & Tag}, Shown())
        ClickInRow("doc", "MMBlueEyeImg")
        Assert.Contains("Alert/WatchDocument.aspx?Type=D&RefNo=" & d, Web.Url)
        Web.Get("MyAlert.aspx")
        ClickInRow("doc", "MMViewImg")
        Assert.Contains("Document/DocumentProperties.aspx?RefNo=" & d, Web.Url)
        ' Opening the document's properties removed its alert, leaving node and status.
        Assert.Equal({"node" & Tag, "status" & Tag}, Alerts())
        Web.Get("MyAlert.aspx")
        ClickInRow("status", "MMDeleteImg")
        Assert.Equal({"node" & Tag}, Alerts())
        Web.Get("MyAlert.aspx?AM=MAX")
        Assert.EndsWith("/MyAlert.aspx?FEV=ALE", Web.Url)
        Web.Get("MyAlert.aspx?FEV=ALE&ATV=P")
        ' ATV in the address preselects that alert type in the list.
        Assert.Contains("<option selected=""selected"" value=""P"">", Web.Html)
    End Sub

    <Fact>
    Public Sub NodalAlerts_ListTheNodesAlertsOpenAndDelete()
        Dim n = NewNode(), other = NewNode(), d = NewDoc(n)
        Alert("D", d, "doc", 4) : Alert("S", n, "status", 3) : Alert("P", other, "elsewhere", 2) : Alert("I", NewTable(n), "table", 1)
        Web.Get("NodalDisplay.aspx?Nodal_ID=" & n)
        ' The table alert shows because the table sits under n; the alert on the other node does
        ' not.
        Assert.Equal({"status" & Tag, "table" & Tag, "doc" & Tag}, Shown())
        ClickInRow("table", "MMViewImg")
        Assert.Contains("Table/DataTableContentDefinition.aspx?RefNo=", Web.Url)
        Web.Get("NodalDisplay.aspx?Nodal_ID=" & n)
        Web.Post(New Dictionary(Of String, String) From {{A & "drpAlertType", "1"}}, A & "drpAlertType")
        ' With option "1" the other node's alert appears too. The table alert is gone because it
        ' was opened just before.
        Assert.Equal({"status" & Tag, "elsewhere" & Tag, "doc" & Tag}, Shown())
        Web.Get("NodalDisplay.aspx?Nodal_ID=" & n)
        ClickInRow("doc", "MMBlueEyeImg")
        Assert.Contains("Alert/WatchDocument.aspx?NodalRequest=Y&Type=D&RefNo=" & d, Web.Url)
        Web.Get("NodalDisplay.aspx?Nodal_ID=" & n)
        ClickInRow("doc", "MMViewImg")
        Assert.Contains("Document/DocumentProperties.aspx?RefNo=" & d, Web.Url)
        Web.Get("NodalDisplay.aspx?Nodal_ID=" & n)
        ClickInRow("status", "MMDeleteImg")
        ' Viewing the doc and deleting status leave only the other node's alert.
        Assert.Equal({"elsewhere" & Tag}, Alerts())
    End Sub

    <Fact>
    Public Sub NodalAlerts_OpenOnTheListTheViewNames()
        Dim n = NewNode(), other = NewNode()
        Alert("S", n, "status", 2) : Alert("P", other, "elsewhere", 1)
        Web.Get("NodalDisplay.aspx?Nodal_ID=" & n & "&ATV=1")
        Assert.Contains("<option selected=""selected"" value=""1"">", Web.Html)
        Assert.Contains("elsewhere" & Tag, Shown())
    End Sub

    <Fact>
    Public Sub NodalAlerts_EyeOpensTheWatchOfTheAlertsOwnItem()
        Dim n = NewNode(), d = NewDoc(n)
        Alert("D", d, "doc", 2) : Alert("P", n, "node", 1)
        ' A real browser session signed in as the same user; after both clicks, Errors must be
        ' empty.
        Using b As New Browser(CStr(User))
            For Each item In {("doc", "Type=D&RefNo=" & d, "Doc " & Tag), ("node", "Type=P&RefNo=" & n, "Node" & Tag)}
                b.Open("NodalDisplay.aspx?Nodal_ID=" & n)
                ' Finds the eye button in the row whose cell text is the alert's description.
                b.ClickAndWait(b.Driver.FindElement(OpenQA.Selenium.By.XPath("//td[normalize-space()='" & item.Item1 & Tag & "']/..//input[contains(@id,'MMBlueEyeImg')]")))
                Assert.Contains("Alert/WatchDocument.aspx?NodalRequest=Y&" & item.Item2, b.Driver.Url)
                Assert.Contains(item.Item3, b.Text)
            Next
            Assert.Empty(b.Errors)
        End Using
    End Sub

    ''' <summary>Sets a watch through the page as its user does: the status to watch for, notified by message.</summary>
    Private Sub SetWatch(type As String, item As Integer, status As String)
        Web.Get("Alert/WatchDocument.aspx?Type=" & type & "&RefNo=" & item)
        ' The button's name and caption are posted as fields, which is how the click on Save and
        ' Watch is sent.
        Web.Post(Form("drpStatusToWatchFor", status, "btnSaveAndWatch", "Save and Watch"))
    End Sub

    <Fact>
    Public Sub ServiceWatchJob_MailsTheWatcherAndAlertsOnMyAlertsAmendedVersionsNotApprovedOnlyOnes()
        Dim n = NewNode(), amended = NewDoc(n), approvedOnly = NewDoc(n)
        ' The amended document is watched for status "V" and the other for "A" only.
        SetWatch("D", amended, "V") : SetWatch("D", approvedOnly, "A")
        ' Marks every other unserviced document as done, so the job only considers these two.
        Query("UPDATE MMDOCUMENT SET SERVICE_DONE = NOW() WHERE SERVICE_DONE IS NULL AND DOC_NO NOT IN (@p0, @p1)", amended, approvedOnly)
        Dim svc As New MM_Service.MMService
        For Each job In {"SetServiceProperties", "WatchedDocuments"}
            ' The job's methods are non-public, so they are called by reflection, properties
            ' first.
            GetType(MM_Service.MMService).GetMethod(job, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(svc, Nothing)
        Next
        ' Only the document watched for "V" gets an alert.
        Assert.Equal({CStr(amended)}, Query("SELECT ALERT_REF FROM MMALERTS WHERE USER_ID = @p0", User).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))
        Web.Get("MyAlert.aspx")
        Assert.Contains(">New Version 1 of document submitted. Document is reference R" & Tag & " titled Doc " & Tag & ". (version 1)<", Web.Html)
        Assert.Contains("eye_Icon_green.gif", Web.Html)
        Dim mail = "To: w" & Tag & "@example.com'" & vbLf & "b'Subject: New version of document available: R" & Tag
        ' The mail is written asynchronously, so the log is polled up to 20 times, 250 ms apart,
        ' about five seconds in all.
        For i = 1 To 20
            If IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.run/smtp.log")).Contains(mail) Then Return
            Threading.Thread.Sleep(250)
        Next
        Assert.Fail("no mail to the watcher")
    End Sub

    <Fact>
    Public Sub StatusRequest_FromMyAlertsAndTheNodalDisplay_AlertsTheSubNodesOwner()
        Dim n = NewNode(), other = NewUser("O", Nothing), nodes As New MM_Nodes.Nodes(P, Cn)
        Dim c = nodes.INSERT_MMNODES_GET_IDENTITY("Sub" & Tag, "PRJ", "syn", "A", Now, other, other, Nothing, Nothing)
        ' Two structure rows link n and c as parent and child in both directions.
        nodes.INSERT_MMNODESTRUCTURE(n, c, "P", Now, 1) : nodes.INSERT_MMNODESTRUCTURE(c, n, "C", Now, 1)
        Alert("P", n, "node", 1)
        For Each page In {"MyAlert.aspx", "NodalDisplay.aspx?Nodal_ID=" & n}
            ' Clears other's alerts before each page, so the check sees only the request made from
            ' that page.
            Query("DELETE FROM MMALERTS WHERE USER_ID = @p0", other)
            Web.Get(page)
            ClickInRow("node", "MMStatusImg")
            ' The request names the sub-node by its number and description.
            Assert.Equal({"Please provide current state of play for Node " & c & " - Sub" & Tag},
                         Query("SELECT ALERT_DESC FROM MMALERTS WHERE USER_ID = @p0 AND ALERT_TYPE = 'S' AND ALERT_REF = @p1", other, CStr(c)).Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))
        Next
    End Sub

    <Fact>
    Public Sub WatchDocument_SetsChangesAndRemovesAWatchOnADocument()
        Dim d = NewDoc(NewNode()), page = "Alert/WatchDocument.aspx?Type=D&RefNo=" & d
        Web.Get(page)
        Assert.Contains(">Doc " & Tag & "<", Web.Html)
        Assert.Equal({"A", "V"}, Options("drpStatusToWatchFor"))
        Assert.Equal({"E", "M"}, Options("drpNotificationType"))
        ' The notification type change is posted back first, before the save, as the page's
        ' automatic postback would.
        Web.Post(Form("drpNotificationType", "E"), C & "drpNotificationType")
        Web.Post(Form("drpStatusToWatchFor", "V", "txtExternalAddress", "x@example.com", "btnSaveAndWatch", "Save and Watch"))
        ' After saving, a document watch returns to the home page.
        Assert.EndsWith("/home.aspx", Web.Url)
        Assert.Equal("V|E|x@example.com", Watch("D", d))
        Web.Get(page)
        Assert.Contains("value=""x@example.com""", Web.Html)
        Web.Post(Form("drpStatusToWatchFor", "A", "drpNotificationType", "M", "btnSaveAndWatch", "Save and Watch"))
        ' Switching to "M" keeps the stored external address.
        Assert.Equal("A|M|x@example.com", Watch("D", d))
        Web.Get(page)
        Web.Post(Form("btnRemoveWatch", "Remove Watch"))
        Assert.Equal("", Watch("D", d))
    End Sub

    <Fact>
    Public Sub WatchDocument_WatchesNodesAndTablesOffersMailOnlyWithAnAddressAndNoSaveToAViewer()
        Dim n = NewNode(), d = NewDoc(n)
        Dim t = NewTable(n)
        Web.Get("NodalDisplay.aspx?Nodal_ID=" & n)
        Web.Get("Alert/WatchDocument.aspx?Type=N&RefNo=" & n)
        Assert.Contains(">Node Watch<", Web.Html) : Assert.Contains(">Node" & Tag & "<", Web.Html)
        Assert.Equal({"V"}, Options("drpStatusToWatchFor"))
        Web.Post(Form("btnSaveAndWatch", "Save and Watch"))
        ' Saving returns to the nodal display visited at the start of this test.
        Assert.EndsWith("/NodalDisplay.aspx?Nodal_ID=" & n, Web.Url)
        ' No address was entered, so the node watch is stored as "V|M|" with an empty address.
        Assert.Equal("V|M|", Watch("N", n))
        Web.Get("Alert/WatchDocument.aspx?Type=T&RefNo=" & t)
        Assert.Contains(">Table Watch<", Web.Html) : Assert.Contains(">T" & Tag & "<", Web.Html)
        Dim viewer = NewUser("V", Nothing)
        ' The new viewer is granted viewing ("V") on the document.
        Common.GRANT_INSERT_MMGRANT("U", "V" & Tag, "D", CStr(d), "V", "N", CStr(User))
        ' A new Site has new cookies, so the pages that follow are seen as the viewer.
        Web = New Site(CStr(viewer))
        Web.Get("Alert/WatchDocument.aspx?Type=D&RefNo=" & d)
        ' The viewer has no e-mail address, so only "M" is offered and saving is disabled.
        Assert.Equal({"M"}, Options("drpNotificationType"))
        Assert.Matches("btnSaveAndWatch""[^>]*disabled=", Web.Html)
    End Sub

    <Fact>
    Public Sub MyAlerts_SayWhenEmptyRefuseAnAlertStandingTwiceAndOpenADataItemOnItsSheet()
        Web.Get("MyAlert.aspx")
        Assert.Matches("lblNoAlert""[^>]*>There are no action items to display<", Web.Html)
        Dim n = NewNode(), d = NewDoc(n)
        Dim t = NewTable(n)
        Query("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, NODE_NO) VALUES (@p0, 'I', '7', 'Item', @p1)", t, n)
        ' Two identical alerts stand on the same document, and the data item alert's reference
        ' joins table, period and id with "^".
        Alert("D", d, "twice", 3) : Alert("D", d, "twice", 2) : Alert("Q", t & "^I^7", "item", 1)
        Web.Get("MyAlert.aspx")
        ClickInRow("twice", "MMViewImg")
        ' Opening an alert that stands twice is expected to show the database error message.
        Assert.Contains(">Error while performing db operation<", Web.Html)
        ClickInRow("item", "MMViewImg")
        ' The item's reference is split into the sheet's table, node, period and id.
        Assert.Contains("Table/EditDataSheet.aspx?TableNo=" & t & "&NodeNo=" & n & "&TimePeriod=I&ID=7", Web.Url)
        ' By the end, no alerts are expected to remain for the user.
        Assert.Equal(0, Alerts().Length)
    End Sub
End Class
