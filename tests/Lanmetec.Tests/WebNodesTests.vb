Imports System.Data
Imports System.Net
Imports Xunit

' The node jobs, over HTTP through the test site, each test signed in as a user of its own.
Public Class WebNodesTests
    ''' <summary>
    ''' Provider name passed, together with Cn, to Nodes and CommonFunctions.
    ''' </summary>
    Private Const P As String = "SqlServer"
    ''' <summary>
    ''' When LANMETEC_DB is set it is used, and otherwise the local default. Because the field is
    ''' Shared, it is read once.
    ''' </summary>
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Nodes As New MM_Nodes.Nodes(P, Cn)
    ''' <summary>
    ''' Six upper-case hex digits from a new GUID, with no prefix. Descriptions, user codes and type
    ''' codes built from it keep each test's rows apart.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    Private ReadOnly Web As Site, User As Integer
    Private Const C As String = "ctl00$ContentPlaceHolder1$"

    ''' <summary>
    ''' Each test instance creates its own type-C user ("me" plus the tag) and a session signed in
    ''' as that user. All pages are therefore opened as a non-administrator who owns the nodes
    ''' NewNode makes.
    ''' </summary>
    Public Sub New()
        User = NewUser("me", "C")
        Web = New Site(CStr(User))
    End Sub

    ''' <summary>
    ''' The user's code and name are both the given name plus the tag, and the email is built from
    ''' the same code. Each call within a test uses a different name (me, owner, boss, kid, view),
    ''' so the lookup by code finds exactly that user.
    ''' </summary>
    Private Function NewUser(name As String, type As String) As Integer
        Query("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE, EMAIL) VALUES (@p0, @p0, 'Y', @p1, @p2)", name & Tag, type, name & Tag & "@localhost")
        Return CInt(Query("SELECT USER_ID FROM MMUSER WHERE USER_CODE = @p0", name & Tag).Rows(0)(0))
    End Function

    ''' <summary>Calls an AjaxMethod of a page class as its browser proxy does (ajaxpro/Type,App.ashx); gives back the JSON answer.</summary>
    Private Function Ajax(type As String, method As String, json As String) As String
        Dim w As New WebClient With {.Encoding = Text.Encoding.UTF8}
        w.Headers("X-Test-User") = Web.User
        w.Headers("Cookie") = Web.Cookies.GetCookieHeader(New Uri(Site.BaseUrl))
        ' The JSON keys passed in calls below, such as Value, Description or NodeFrom, name the
        ' server method's parameters. The cookies tie the call to Web's session, so Save on the
        ' page can later use what the call chose.
        w.Headers("Content-Type") = "application/json; charset=utf-8"
        w.Headers("X-AjaxPro-Method") = method
        Return w.UploadString(Site.BaseUrl & "ajaxpro/" & type & ",App.ashx", json)
    End Function

    ''' <summary>
    ''' Posts a new node type whose class is "Class" plus the tag. The code is posted in lower case,
    ''' and the returned upper-case form is what the tests use to look the type up.
    ''' </summary>
    Private Function NewType() As String
        Web.Get("Nodes/AddNewNodeType.aspx")
        Web.Post(New Dictionary(Of String, String) From {{C & "txtNodeTypeCode", "t" & Tag}, {C & "txtDescription", "Type " & Tag},
                 {C & "txtNodeTypeClass", "Class" & Tag}, {C & "btnSave", "Save"}})
        Return "T" & Tag
    End Function

    Private Function NewNode(desc As String) As Integer
        ' Appends the tag to the description and makes the test's user the node's creator and
        ' owner.
        Return Nodes.INSERT_MMNODES_GET_IDENTITY(desc & Tag, "PRJ", "syn", "A", Now, User, User, Nothing, Nothing)
    End Function

    ''' <summary>A small GIF in a temporary file, for the image a node page uploads.</summary>
    Private Shared Function Gif() As Dictionary(Of String, String)
        ' GetTempFileName gives a unique name, and ".gif" is appended. The returned dictionary is
        ' keyed by the page's upload field and is passed as Post's third argument.
        Dim path = IO.Path.GetTempFileName() & ".gif"
        IO.File.WriteAllBytes(path, Convert.FromBase64String("R0lGODlhAQABAIAAAAAAAP///yH5BAEAAAAALAAAAAABAAEAAAIBRAA7"))
        Return New Dictionary(Of String, String) From {{C & "FileUpd", path}}
    End Function

    ''' <summary>Clicks an image button of a node's row in the nodes grid of the current page.</summary>
    Private Sub ClickRow(node As Integer, button As String, Optional fields As Dictionary(Of String, String) = Nothing)
        ' Finds, after the table cell that holds the node number, the first input whose name ends
        ' with "$" plus the button. Singleline lets ".*?" cross lines, and the lazy match keeps it
        ' to that node's row. If nothing matches, the name is empty.
        Dim name = Text.RegularExpressions.Regex.Match(Web.Html, ">" & node & "</td>.*?name=""([^""]*\$" & button & ")""", Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value
        fields = If(fields, New Dictionary(Of String, String))
        ' Image buttons post their click coordinates as name.x and name.y. That pair is what the
        ' page reads as the button having been clicked.
        fields(name & ".x") = "1" : fields(name & ".y") = "1"
        Web.Post(fields)
    End Sub

    Private Function Children(node As Integer) As String()
        ' Returns the descriptions of the node's direct children, in the order the data layer
        ' returns them.
        Return Nodes.GetNodeChildren(node).Rows.Cast(Of DataRow)().Select(Function(r) r("NODE_DESC").ToString()).ToArray()
    End Function

    <Fact>
    Public Sub NodeType_IsCreatedListedEditedAndRefusedTwice()
        Dim code = "T" & Tag
        Using b As New Browser(CStr(User))
            b.Open("Nodes/ListNodeType.aspx")
            ' Creates the type through the browser from the list page's link. The save must return
            ' to ListNodeType.aspx, with no script errors.
            b.ClickAndWait(b.Driver.FindElement(OpenQA.Selenium.By.LinkText("Add New Node Type")))
            b.Type("txtNodeTypeCode", code)
            b.Type("txtDescription", "Type " & Tag)
            b.ClickAndWait(b.Find("btnSave"))
            Assert.EndsWith("Nodes/ListNodeType.aspx", b.Driver.Url)
            Assert.Contains("Type " & Tag, b.Text)
            Assert.Empty(b.Errors)
        End Using
        Web.Get("Nodes/AddNewNodeType.aspx?TypeCode=" & code)
        Assert.Contains("value=""Type " & Tag & """", Web.Html)
        ' Editing the type through the page, and deactivating it at the same time, must store the
        ' new description. This is checked through the data layer's DataTable filter.
        Web.Post(New Dictionary(Of String, String) From {{C & "txtDescription", "Edited " & Tag}, {C & "drpNodeActive", "N"}, {C & "btnSave", "Save"}})
        Assert.Contains(">Edited " & Tag & "<", Web.Html)
        Assert.Equal("Edited " & Tag, Nodes.SELECT_ALL_MMNODETYPE().Select("TYPE_CODE='" & code & "'")(0)("TYPE_DESC"))
        ' Posting the same code again must be refused with "Duplicate Node Type.".
        NewType()
        Assert.Contains("Duplicate Node Type.", Web.Html)
    End Sub

    <Fact>
    Public Sub AddNewNode_SavesTheNodeUnderTheParentsChosenAndListsIt()
        Dim type = NewType(), p1 = NewNode("P1"), p2 = NewNode("P2")
        Web.Get("Nodes/AddNewNode.aspx")
        Assert.Contains(">Type " & Tag & "<", Web.Html)
        Assert.Contains("value=""" & p1 & """>P1" & Tag, Web.Html)
        ' Choosing a parent through Ajax returns the redrawn parent panel. Choosing a second
        ' parent adds to the first, so the saved node ends up under both P1 and P2.
        Assert.Contains("ctl00_ContentPlaceHolder1_PanelParent", Ajax("Nodes_AddNewNode", "ParentControlChange", "{""Value"":""" & p1 & """}"))
        Ajax("Nodes_AddNewNode", "ParentControlChange", "{""Value"":""" & p2 & """}")
        Web.Post(New Dictionary(Of String, String) From {{C & "txtDescription", "New" & Tag}, {C & "drpNodeType", type},
                 {C & "txtSynopsis", "about"}, {C & "btnSave", "Save"}}, , Gif())
        ' Saving answers with a script that redirects to home rather than with an HTTP redirect.
        Assert.Contains("window.location.href='../home.aspx'", Web.Html)
        Assert.Equal({"New" & Tag}, Children(p1))
        Assert.Equal({"New" & Tag}, Children(p2))
        ' The details page lists the node just saved.
        Web.Get("Nodes/NewNodeDetails.aspx")
        Assert.Contains("New" & Tag, Web.Html)
    End Sub

    <Fact>
    Public Sub NodeType_Deactivated_ReopensWithItsOwnClassAndStatus_AndRefusesAnEmptyDescription()
        Dim code = NewType()
        Web.Get("Nodes/AddNewNodeType.aspx?TypeCode=" & code)
        ' Deactivating the type and reopening it must show its own class and the N status
        ' selected.
        Web.Post(New Dictionary(Of String, String) From {{C & "drpNodeActive", "N"}, {C & "btnSave", "Save"}})
        Web.Get("Nodes/AddNewNodeType.aspx?TypeCode=" & code)
        Assert.Contains("<option selected=""selected"" value=""Class" & Tag & """>", Web.Html)
        Assert.Contains("<option selected=""selected"" value=""N"">", Web.Html)
        ' An empty description is refused with "Enter Description", and the stored description
        ' keeps its first value.
        Assert.Contains(">Enter Description<", Web.Post(New Dictionary(Of String, String) From {{C & "txtDescription", ""}, {C & "btnSave", "Save"}}))
        Assert.Equal("Type " & Tag, Nodes.SELECT_ALL_MMNODETYPE().Select("TYPE_CODE='" & code & "'")(0)("TYPE_DESC"))
    End Sub

    <Fact>
    Public Sub AddNewNode_StoresTheImageUploaded_AndNoImageForTheNextNodeSavedWithout()
        Dim type = NewType(), pic = Gif(), none = Gif()
        ' The second upload file is overwritten with zero bytes, so the second node is saved with
        ' an empty upload.
        IO.File.WriteAllBytes(none(C & "FileUpd"), {})
        ' Pic is saved before Bare. A NULL icon on Bare therefore shows that the first upload is
        ' not carried over to the next node.
        For Each f In {pic, none}
            Web.Get("Nodes/AddNewNode.aspx")
            Web.Post(New Dictionary(Of String, String) From {{C & "txtDescription", If(f Is pic, "Pic", "Bare") & Tag}, {C & "drpNodeType", type}, {C & "btnSave", "Save"}}, , f)
        Next
        Dim icon = Function(desc As String) Query("SELECT ICON FROM MMNODES WHERE NODE_DESC = @p0", desc & Tag).Rows(0)(0)
        Assert.Equal(IO.File.ReadAllBytes(pic(C & "FileUpd")), icon("Pic"))
        Assert.Equal(DBNull.Value, icon("Bare"))
    End Sub

    <Fact>
    Public Sub AddNewNode_SavedInTheBrowser_GoesHome()
        Dim type = NewType()
        Using b As New Browser(CStr(User))
            b.Open("Nodes/AddNewNode.aspx")
            b.Type("txtDescription", "Home" & Tag)
            ' Sets the type list's value directly by script instead of choosing an option.
            b.Script("arguments[0].value = arguments[1]", b.Find("drpNodeType"), type)
            b.ClickAndWait(b.Find("btnSave"))
            Dim limit = Now.AddMinutes(1)
            ' Polls the URL for up to one minute in 100 ms steps, because the page moves home by
            ' script after the save's response has loaded.
            Do Until b.Driver.Url.EndsWith("/home.aspx") OrElse Now > limit : Threading.Thread.Sleep(100) : Loop
            Assert.EndsWith("/home.aspx", b.Driver.Url)
            Assert.Empty(b.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub NewChildNode_AddsChildrenThatAreSavedWithTheNewNode()
        Dim type = NewType(), p = NewNode("P")
        Web.Get("Nodes/AddNewNode.aspx")
        Ajax("Nodes_AddNewNode", "ParentControlChange", "{""Value"":""" & p & """}")
        ' A second client for the same user opens the child popup only to check its type list. The
        ' AddNewChild calls below go through Web's session, and the Save there attaches Kid to
        ' Mom.
        Dim popup As New Site(Web.User)
        Assert.Contains(">Type " & Tag & "<", popup.Get("Nodes/NewChildNode.aspx"))
        Dim html = Ajax("Nodes_NewChildNode", "AddNewChild", "{""Description"":""Kid" & Tag & """,""NodeType"":""" & type & """,""Owner"":""" & User & """,""Parent"":""w""}")
        Assert.Contains("Kid" & Tag, html)
        ' An empty Owner must make AddNewChild answer with a JSON error object instead of the
        ' child list.
        Assert.Contains("""error"":{", Ajax("Nodes_NewChildNode", "AddNewChild", "{""Description"":""Bad" & Tag & """,""NodeType"":""" & type & """,""Owner"":"""",""Parent"":""w""}"))
        Web.Post(New Dictionary(Of String, String) From {{C & "txtDescription", "Mom" & Tag}, {C & "drpNodeType", type}, {C & "btnSave", "Save"}}, , Gif())
        ' P's only child is Mom, so Rows(0) is Mom.
        Dim mom = Nodes.GetNodeChildren(p).Rows(0)
        Assert.Equal("Mom" & Tag, mom("NODE_DESC"))
        Assert.Equal({"Kid" & Tag}, Children(CInt(mom("NODE_NUM"))))
    End Sub

    <Fact>
    Public Sub NodesProperties_SavesTheEditAlertsTheNewOwnerAndDeletes()
        ' N and Q are both children of P. Owner is a second user who must be alerted when the page
        ' hands N to them.
        Dim type = NewType(), p = NewNode("P"), n = Nodes.CREATENODEANDRELATION(p, "N" & Tag, type, User, User, Now), owner = NewUser("owner", "C")
        Dim q = Nodes.CREATENODEANDRELATION(p, "Q" & Tag, type, User, User, Now), k = NewNode("K")   ' P's other child: N may take it as a parent, not as a child
        Web.Get("Nodes/NodesProperties.aspx?nodeid=" & n)
        Assert.Contains("value=""N" & Tag & """", Web.Html)
        Assert.Contains("value=""P" & Tag & """", Web.Html)
        ' Cutting the HTML where PanelSibling begins means Q must be offered in a list before the
        ' sibling panel. IndexOf returns -1 when the panel is absent, and Remove then throws.
        Assert.Contains("value=""" & q & """>Q" & Tag, Web.Html.Remove(Web.Html.IndexOf("PanelSibling")))
        ' The Ajax answer escapes its HTML inside JSON. Regex.Unescape restores the markup before
        ' searching it for P's option.
        Assert.DoesNotContain("value=""" & p & """>", Text.RegularExpressions.Regex.Unescape(Ajax("Nodes_NodesProperties", "ChildControlChange", "{""Value"":""" & k & """}")))   ' redrawn, no list offers P
        ' One save changes description, status, owner, synopsis and icon together. Each value is
        ' then read back from MMNODES.
        Web.Post(New Dictionary(Of String, String) From {{C & "txtDescription", "Ed" & Tag}, {C & "drpStatus", "H"}, {C & "drpOwner", CStr(owner)},
                 {C & "txtSynopsis", "new synopsis"}, {C & "btnSave", "Save"}}, , Gif())
        Assert.EndsWith("/home.aspx", Web.Url)
        Dim row = Query("SELECT * FROM MMNODES WHERE NODE_NUM = @p0", n).Rows(0)
        Assert.Equal({"Ed" & Tag, "H", "new synopsis", CStr(owner)}, {row("NODE_DESC"), row("NODE_STATUS"), row("SYNOPSIS"), row("OWNED_BY").ToString()})
        Assert.NotEmpty(CType(row("ICON"), Byte()))
        ' Exactly one alert for the new owner must refer to N.
        Assert.Equal(1, Query("SELECT * FROM MMALERTS WHERE USER_ID = @p0 AND ALERT_REF = @p1", owner, CStr(n)).Rows.Count)
        Web.Get("Nodes/NodesProperties.aspx?nodeid=" & p)
        ' P's properties page must show no delete button.
        Assert.DoesNotContain("BtnDelete", Web.Html)
        Web.Get("Nodes/NodesProperties.aspx?nodeid=" & n)
        ' The upload file is posted with Delete as well. After the delete, Q must be P's only
        ' child.
        Web.Post(New Dictionary(Of String, String) From {{C & "BtnDelete", "Delete"}}, , Gif())
        Assert.Equal({"Q" & Tag}, Children(p))
    End Sub

    <Fact>
    Public Sub DDNode_DrawsTheStructureAndMovesJoinsAndSiblingsNodes()
        ' K starts as A's child, and B has no children.
        Dim a = NewNode("A"), b = NewNode("B"), k = Nodes.CREATENODEANDRELATION(a, "K" & Tag, "PRJ", User, User, Now)
        ' Node ids are sent as "Node" plus the number, the same form as the element ids the page
        ' draws, for example "Node42".
        Dim dd = Function(m As String, x As Integer, y As Integer) Ajax("Nodes_DDNode", m, "{""NodeFrom"":""Node" & x & """,""NodeTo"":""Node" & y & """}")
        Web.Get("Nodes/DDNode.aspx?nodeid=" & a)
        Assert.Contains("id=""Node" & k & """", Web.Html)
        ' Moving K onto B must leave it under B only. Repeating the same move must answer
        ' "NoChange".
        dd("AjaxChangeParents", k, b)
        Assert.Equal({"K" & Tag}, Children(b))
        Assert.Empty(Children(a))
        Assert.Contains("""NoChange""", dd("AjaxChangeParents", k, b))
        ' Joining adds A as a second parent while keeping B.
        dd("AjaxJoinParents", k, a)
        Assert.Equal({"K" & Tag}, Children(a))
        dd("AjaxAddSibling", a, b)
        ' A sibling link between A and B must leave two rows of link type S among those that start
        ' at A or at B.
        Assert.Equal(2, Query("SELECT * FROM MMNODESTRUCTURE WHERE NODE_FROM IN (@p0, @p1) AND LINK_TYPE = 'S'", a, b).Rows.Count)
        ' "NodeX" has no node number, so the call must answer with a JSON error object.
        Assert.Contains("""error"":{", Ajax("Nodes_DDNode", "AjaxJoinParents", "{""NodeFrom"":""NodeX"",""NodeTo"":""Node" & a & """}"))
        Web.Get("Nodes/DDNode.aspx?nodeid=" & b)
        Assert.Contains("id=""Node" & k & """", Web.Html)
        Dim p1 = Nodes.CREATENODEANDRELATION(k, "X" & Tag, "PRJ", User, User, Now), p2 = Nodes.CREATENODEANDRELATION(k, "Y" & Tag, "PRJ", User, User, Now)
        Dim d = Nodes.CREATENODEANDRELATION(p1, "D" & Tag, "PRJ", User, User, Now)
        ' D is joined to a second parent, Y, while staying under X.
        dd("AjaxJoinParents", d, p2)
        Web.Get("Nodes/DDNode.aspx?nodeid=" & k)
        ' Drawn from K, D appears under both X and Y but must be placed exactly once.
        Assert.Single(Text.RegularExpressions.Regex.Matches(Web.Html, "elements\.Node" & d & "\.moveTo\("))
    End Sub

    <Fact>
    Public Sub NodeStatusReporting_ShowsSubNodesSavesAlertsTheParentOwnerAndExports()
        ' The boss owns Top, and N sits under Top. The alert on saving N's status must go to the
        ' boss as the parent's owner.
        Dim boss = NewUser("boss", "C"), top = Nodes.INSERT_MMNODES_GET_IDENTITY("Top" & Tag, "PRJ", "", "A", Now, boss, boss, Nothing, Nothing)
        Dim n = Nodes.CREATENODEANDRELATION(top, "N" & Tag, "PRJ", User, User, Now), s = Nodes.CREATENODEANDRELATION(n, "S" & Tag, "PRJ", User, User, Now)
        ' S's status is dated today in M/d/yyyy, so N's report shows it for the default date.
        Nodes.INS_UPD_NODE_STATUS_FOR_NODE(s, Now.ToString("M/d/yyyy"), User, "sub is fine", "A")
        Web.Get("Nodes/NodeStatusReporting.aspx?NODE_NUM=" & n)
        Assert.Contains(n & " - N" & Tag, Web.Html)
        Assert.Contains("sub is fine", Web.Html)
        ' Reloading the grid for a date with no status must show the placeholder text.
        Assert.Contains("[No status for selected date]", Ajax("Nodes_NodeStatusReporting", "Ajax_ReloadGrid", "{""ParamNodeNum"":" & n & ",""StatusDate"":""01/01/2000"",""UserId"":" & User & "}"))
        Web.Post(New Dictionary(Of String, String) From {{C & "txtNodeStatus", "all on time"}, {C & "btnSave", "Save"}})
        Assert.EndsWith("/home.aspx", Web.Url)
        Assert.Equal("all on time", Nodes.GET_NODE_STATUS_FOR_NODE(n).Rows(0)("STATUS"))
        ' Exactly one type-N alert for the boss must refer to N.
        Assert.Equal(1, Query("SELECT * FROM MMALERTS WHERE USER_ID = @p0 AND ALERT_TYPE = 'N' AND ALERT_REF = @p1", boss, CStr(n)).Rows.Count)
        Web.Get("Nodes/NodeStatusReporting.aspx?NODE_NUM=" & n)
        Assert.Contains("all on time", Web.Html)
        ' With the alerts cleared, saving again with no status text must create none.
        Query("DELETE FROM MMALERTS WHERE USER_ID = @p0", boss)
        Web.Post(New Dictionary(Of String, String) From {{C & "btnSave", "Save"}})
        Assert.Empty(Query("SELECT * FROM MMALERTS WHERE USER_ID = @p0", boss).Rows)
        Web.Get("Nodes/NodeStatusReporting.aspx?NODE_NUM=" & n)
        ' The export numbers N as "1." with its status indented below it, and numbers S as "1.1".
        Web.Post(New Dictionary(Of String, String) From {{C & "btnExportToWord", "Export"}})
        Assert.Contains("1. N" & Tag & vbCrLf & "   all on time" & vbCrLf & "  1.1 S" & Tag, Web.Html)
        Assert.Contains("sub is fine", Web.Html)
    End Sub

    <Fact>
    Public Sub NodeStatusReporting_NumbersANestedOnlyChildAndExportsTheDateReloaded()
        ' T is a grandchild and S's only child, so it is numbered 1.1.1.
        Dim n = NewNode("N"), s = Nodes.CREATENODEANDRELATION(n, "S" & Tag, "PRJ", User, User, Now), t = Nodes.CREATENODEANDRELATION(s, "T" & Tag, "PRJ", User, User, Now)
        Nodes.INS_UPD_NODE_STATUS_FOR_NODE(t, Now.ToString("M/d/yyyy"), User, "grandchild is fine", "A")
        Web.Get("Nodes/NodeStatusReporting.aspx?NODE_NUM=" & n)
        ' In the HTML grid the number and name are joined by &nbsp;, while the export joins them
        ' with a plain space.
        Assert.Contains("1.1.1&nbsp;T" & Tag, Web.Html)
        Assert.Contains("grandchild is fine", Web.Html)
        ' Reloading for a date with no status also sets the date the export uses. The export then
        ' shows T without today's status.
        Ajax("Nodes_NodeStatusReporting", "Ajax_ReloadGrid", "{""ParamNodeNum"":" & n & ",""StatusDate"":""01/01/2000"",""UserId"":" & User & "}")
        Web.Post(New Dictionary(Of String, String) From {{C & "btnExportToWord", "Export"}})
        Assert.Contains("1.1.1 T" & Tag, Web.Html)
        Assert.DoesNotContain("grandchild is fine", Web.Html)
    End Sub

    <Fact>
    Public Sub NodeStatusReporting_InABrowser_SavesAStatusAndExportsItToWord()
        Dim n = NewNode("B"), dir = IO.Path.Combine(IO.Path.GetTempPath(), "word" & Tag), doc = IO.Path.Combine(dir, "NodeStatusDetail.doc")
        Using b As New Browser(CStr(User))
            b.Open("Nodes/NodeStatusReporting.aspx?NODE_NUM=" & n)
            b.Type("txtNodeStatus", "saved " & Tag)
            b.ClickAndWait(b.Find("btnSave"))
            b.Open("Nodes/NodeStatusReporting.aspx?NODE_NUM=" & n)
            ' A Chrome DevTools command makes downloads go into a folder of this test's own.
            b.Driver.ExecuteCdpCommand("Page.setDownloadBehavior", New Dictionary(Of String, Object) From {{"behavior", "allow"}, {"downloadPath", dir}})
            b.Find("btnExportToWord").Click()
            Dim limit = Now.AddMinutes(1)
            ' Waits up to one minute for the export file to appear.
            While Not IO.File.Exists(doc) AndAlso Now < limit
                Threading.Thread.Sleep(200)
            End While
            Assert.Empty(b.Errors)
        End Using
        Assert.Equal("saved " & Tag, Nodes.GET_NODE_STATUS_FOR_NODE(n).Rows(0)("STATUS"))
        Assert.Contains("saved " & Tag, IO.File.ReadAllText(doc))
        ' Removes the download folder once its content has been checked.
        IO.Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub MyAction_ShowsTheNodeAndItsChildrenAndKeepsItForTheNextPage()
        Dim n = NewNode("N"), k = Nodes.CREATENODEANDRELATION(n, "K" & Tag, "PRJ", User, User, Now)
        ' With no node, or with node 0, the page shows the General view.
        Assert.Contains(">General<", Web.Get("FavouritesNodes/MyAction.aspx"))
        Assert.Contains(">General<", Web.Get("FavouritesNodes/MyAction.aspx?Nodal_ID=0"))
        ' Opening the page for N records N. Cancel on the status page of its child K then returns
        ' to N's NodalDisplay.
        Web.Get("FavouritesNodes/MyAction.aspx?Nodal_ID=" & n)
        Assert.Contains("sNodeName"">N" & Tag & "<", Web.Html)
        Assert.Contains(">K" & Tag & "</a>", Web.Html)
        Web.Get("Nodes/NodeStatusReporting.aspx?NODE_NUM=" & k)
        Web.Post(New Dictionary(Of String, String) From {{C & "btnCancel", "Cancel"}})
        Assert.EndsWith("/NodalDisplay.aspx?Nodal_ID=" & n, Web.Url)
    End Sub

    <Fact>
    Public Sub NodalDisplay_ShowsTheNodeAndActsOnItsChildNodes()
        Dim other = NewUser("kid", "C"), n = Nodes.INSERT_MMNODES_GET_IDENTITY("N" & Tag, "PRJ", "about " & Tag, "A", Now, User, User, New Byte() {71, 73, 70}, "image/gif")
        Dim k1 = Nodes.CREATENODEANDRELATION(n, "K1" & Tag, "PRJ", User, User, Now), k2 = Nodes.CREATENODEANDRELATION(n, "K2" & Tag, "PRJ", User, User, Now)
        Dim g = Nodes.CREATENODEANDRELATION(k1, "G" & Tag, "PRJ", User, User, Now)
        ' G, K1's child, is handed to the other user. The sub-node status request must then alert
        ' that user.
        Query("UPDATE MMNODES SET OWNED_BY = @p0 WHERE NODE_NUM = @p1", other, g)
        Web.Get("NodalDisplay.aspx?Nodal_ID=" & n)
        Assert.Contains("sSynopsis"" class=""gText"">about " & Tag & "<", Web.Html)
        Assert.Contains("src=""showimage.aspx""", Web.Html)
        ' A separate client for the same user fetches showimage.aspx and must receive the bytes of
        ' N's icon.
        Assert.StartsWith("GIF", New Site(Web.User).Get("showimage.aspx"))
        Assert.Contains(">K1" & Tag & "</a>", Web.Html)
        Assert.Contains(">K2" & Tag & "</a>", Web.Html)
        Web.Get("FavouritesNodes/MyAction.aspx?Nodal_ID=" & n)
        ' Making K1 a favourite adds one MMFAVORITES row. The page then lists K1 in the favourites
        ' tree, where its HTML encoding turns quotes into &#39;.
        ClickRow(k1, "ImgNodeFavourite")
        Assert.Equal(1, Query("SELECT * FROM MMFAVORITES WHERE USER_ID = @p0 AND NODE_NUM = @p1", User, k1).Rows.Count)
        Assert.Contains("&#39;K1" & Tag & "&#39;", Web.Html)
        ' Asking for status updates on K1's sub-nodes opens a page whose URL carries pop=1. It
        ' also alerts G's owner with a type-S alert.
        ClickRow(k1, "ImgNodeStatusUpdateSubNodes")
        Assert.Contains("pop=1", Web.Url)
        Assert.Equal(1, Query("SELECT * FROM MMALERTS WHERE USER_ID = @p0 AND ALERT_TYPE = 'S' AND ALERT_REF = @p1", other, CStr(g)).Rows.Count)
        Web.Get("FavouritesNodes/MyAction.aspx?Nodal_ID=" & n)
        ' Deleting K2 from its row must leave K1 as N's only child.
        ClickRow(k2, "ImgNodeDelete")
        Assert.Equal({"K1" & Tag}, Children(n))
        Web.Get("FavouritesNodes/MyAction.aspx?Nodal_ID=" & n)
        ' Choosing access option 2 must list N itself as a link.
        Web.Post(New Dictionary(Of String, String) From {{C & "NodalDisplayArea$drpNodesAccess", "2"}}, C & "NodalDisplayArea$drpNodesAccess")
        Assert.Contains(">N" & Tag & "</a>", Web.Html)
    End Sub

    <Fact>
    Public Sub Home_ListsTheNodesIControlByLevelAndTypeAndTheFavouritesTree()
        ' N is the unique-name prefix of the Nodes control inside the home page's DocumentArea1.
        Dim type = NewType(), r = NewNode("R"), k = Nodes.CREATENODEANDRELATION(r, "K" & Tag, type, User, User, Now), N = C & "DocumentArea1$Nodes1$"
        ' Makes K a favourite, so the tree must show it even while the level list leaves it out.
        Call New MM_CommonFunctions.CommonFunctions(P, Cn).INSERT_DELETE_MMFAVORITES(User, k)
        Web.Get("home.aspx")
        ' The default level lists R but not its child K.
        Assert.Contains("=" & r & """>R" & Tag & "<", Web.Html)
        Assert.DoesNotContain("=" & k & """>K" & Tag & "<", Web.Html)
        Assert.Contains("&#39;K" & Tag & "&#39;,&#39;~/images/newicon.jpg&#39;,&#39;../NodalDisplay.aspx?Nodal_ID=" & k, Web.Html)
        ' Level 2 brings in K, and level 0 shows R again. Filtering on the new type then shows K,
        ' which has that type, and hides R, which is PRJ.
        Web.Post(New Dictionary(Of String, String) From {{N & "drpNodeLevel", "2"}}, N & "drpNodeLevel")
        Assert.Contains("=" & k & """>K" & Tag & "<", Web.Html)
        Web.Post(New Dictionary(Of String, String) From {{N & "drpNodeLevel", "0"}}, N & "drpNodeLevel")
        Assert.Contains("=" & r & """>R" & Tag & "<", Web.Html)
        Web.Post(New Dictionary(Of String, String) From {{N & "drpNodeTypes", type}}, N & "drpNodeTypes")
        Assert.Contains("=" & k & """>K" & Tag & "<", Web.Html)
        Assert.DoesNotContain("=" & r & """>R" & Tag & "<", Web.Html)
    End Sub

    <Fact>
    Public Sub Home_FavouritesTree_ShowsAFavouriteWhoseNameHasASlash()
        ' The slash in the name must neither break the home page nor be dropped from the
        ' favourites tree's entry.
        Dim k = NewNode("A/B")
        Call New MM_CommonFunctions.CommonFunctions(P, Cn).INSERT_DELETE_MMFAVORITES(User, k)
        Web.Get("home.aspx")
        Assert.EndsWith("/home.aspx", Web.Url)
        Assert.Contains("&#39;A/B" & Tag & "&#39;,&#39;~/images/newicon.jpg&#39;,&#39;../NodalDisplay.aspx?Nodal_ID=" & k, Web.Html)
    End Sub

    <Fact>
    Public Sub NodePropertiesPopUp_SavesTheEditAndTheChildChosen()
        Dim type = NewType(), p = NewNode("P"), n = Nodes.CREATENODEANDRELATION(p, "N" & Tag, type, User, User, Now), k = NewNode("K")
        Dim q = Nodes.CREATENODEANDRELATION(p, "Q" & Tag, type, User, User, Now)
        Web.Get("Nodes/NodePropertiesPopUp.aspx?NodeID=" & n)
        Assert.Contains("value=""N" & Tag & """", Web.Html)
        ' Choosing K as N's child redraws the lists, and no list offers P as a choice.
        Dim html = Text.RegularExpressions.Regex.Unescape(Ajax("Nodes_NodePropertiesPopUp", "ChildControlChange", "{""Value"":""" & k & """}"))
        Assert.Contains("K" & Tag, html)
        Assert.DoesNotContain("value=""" & p & """>", html)   ' redrawn, no list offers P
        ' Q, P's other child, is chosen as an extra parent. After the save, N is Q's child and K
        ' is N's child.
        Ajax("Nodes_NodePropertiesPopUp", "ParentControlChange", "{""Value"":""" & q & """}")   ' P's other child taken as a parent
        Web.Post(New Dictionary(Of String, String) From {{C & "txtDescription", "Ed" & Tag}, {C & "drpNodeType", type}, {C & "btnSave", "Save"}}, , Gif())
        ' Description and type are stored together on N.
        Assert.Equal({"Ed" & Tag, type}, Query("SELECT NODE_DESC, NODE_TYPE FROM MMNODES WHERE NODE_NUM = @p0", n).Rows(0).ItemArray)
        Assert.Equal({"K" & Tag}, Children(n))
        Assert.Equal({"Ed" & Tag}, Children(q))
    End Sub

    <Fact>
    Public Sub NodePropertyPages_StoreTheIconAsUploaded()
        ' The same file is uploaded on both property pages. Each must store the icon byte for
        ' byte.
        Dim file = Gif(), n = NewNode("N"), k = NewNode("K"), gifBytes = IO.File.ReadAllBytes(file(C & "FileUpd"))
        Web.Get("Nodes/NodesProperties.aspx?nodeid=" & n)
        Web.Post(New Dictionary(Of String, String) From {{C & "btnSave", "Save"}}, , file)
        Assert.Equal(gifBytes, CType(Query("SELECT ICON FROM MMNODES WHERE NODE_NUM = @p0", n).Rows(0)(0), Byte()))
        Web.Get("Nodes/NodePropertiesPopUp.aspx?NodeID=" & k)
        Web.Post(New Dictionary(Of String, String) From {{C & "btnSave", "Save"}}, , file)
        Assert.Equal(gifBytes, CType(Query("SELECT ICON FROM MMNODES WHERE NODE_NUM = @p0", k).Rows(0)(0), Byte()))
    End Sub

    <Fact>
    Public Sub NodesProperties_ShowsNoSaveToAViewer()
        Dim n = NewNode("N"), viewer = NewUser("view", "C")
        ' Grants the viewer access V to node N, naming the viewer by user code.
        Call New MM_CommonFunctions.CommonFunctions(P, Cn).GRANT_INSERT_MMGRANT("U", "view" & Tag, "N", CStr(n), "V", "N", CStr(User))
        ' The owner's page offers Save, while the viewer's page shows the node with no Save
        ' button.
        Assert.Contains("btnSave", Web.Get("Nodes/NodesProperties.aspx?nodeid=" & n))
        Dim html = New Site(CStr(viewer)).Get("Nodes/NodesProperties.aspx?nodeid=" & n)
        Assert.Contains("value=""N" & Tag & """", html)
        Assert.DoesNotContain("btnSave", html)
    End Sub
End Class
