Imports System.Text.RegularExpressions
Imports Xunit

' Over HTTP through the test site: the pages, masters and scripts that were missing their view.
Public Class WebViewsTests
    ''' <summary>
    ''' Provider name that is passed, together with Cn, to every data-layer constructor in these
    ''' tests.
    ''' </summary>
    Private Const P As String = "SqlServer"
    ''' <summary>
    ''' The LANMETEC_DB environment variable overrides the local default connection string when it
    ''' is set.
    ''' </summary>
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    ''' <summary>
    ''' Six uppercase hex characters, new for each test instance, so names made here don't match
    ''' rows left by other tests or runs.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()

    ''' <summary>A new user (not an administrator) who owns a new node; gives back both.</summary>
    Private Function NewUserAndNode(ByRef node As Integer) As Integer
        ' The login is "v" & Tag, and the next line looks the id up by that same string, so the
        ' two must stay equal.
        Call New MM_User.User(P, Cn).INSERT_MMUSER("v" & Tag, "V " & Tag, "D" & Tag, "PW", "Y", Now, 1, "C", "v@localhost")
        Dim user = New MM_CommonFunctions.CommonFunctions(P, Cn).GRANT_GET_USERID("v" & Tag)
        ' The new user is both the creator and the owner of the node, and the node's id is
        ' returned through the ByRef argument.
        node = New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("Node" & Tag, "PRJ", "syn", "A", Now, user, user, Nothing, Nothing)
        Return user
    End Function

    <Fact>
    Public Sub Home_ShowsTheUsersDocumentsNodesAndTables()
        Dim node As Integer, user = NewUserAndNode(node)
        Call New MM_Document.Document(P, Cn).INSERT_MMDOCUMENT("R" & Tag, "Doc" & Tag, 2, "SPEC", "1", "syn", Now, CStr(user), Nothing, Nothing, Nothing, "N", Now, CStr(user), node, Nothing, True)
        Call New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("Tab" & Tag, "syn", "Y", "N", node, 3, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "M", Nothing, "Y", Now, CStr(user), user, Nothing, Nothing, Nothing)
        Dim web As New Site(CStr(user))
        web.Get("home.aspx?DAV=-2")
        Assert.Equal(200, web.Status)
        Assert.Contains("Node" & Tag, web.Html)
        Assert.Contains("Doc" & Tag, web.Html)
        Assert.Contains("Tab" & Tag, web.Html)
    End Sub

    <Fact>
    Public Sub NodalDisplay_ShowsTheNode()
        Dim node As Integer, user = NewUserAndNode(node)
        Dim web As New Site(CStr(user))
        web.Get("NodalDisplay.aspx?Nodal_ID=" & node)
        ' The surrounding > and < require the name to be an element's whole text, not just part of
        ' a longer string.
        Assert.Contains(">Node" & Tag & "<", web.Html)
    End Sub

    <Fact>
    Public Sub NewPages_OpenAndTheScriptsTheyLoadAreServed()
        Dim node As Integer, user = NewUserAndNode(node)
        ' Scripts are fetched through a second Site so that web keeps the page's Url and Html for
        ' the checks that follow.
        Dim web As New Site(CStr(user)), js As New Site(CStr(user))
        For Each page In {"MaxNodalDoc.aspx?FEV=ACT&Nodal_ID=" & node, "MyFevDocs.aspx", "Nodes/NodePropertiesPopUp.aspx?NodeID=" & node,
                          "Document/AddNewDocumentClass.aspx", "Table/AddDataTableDocClass.aspx?TABLENO=1", "Nodes/NewChildNode.aspx", "Nodes/DDNode.aspx?nodeid=" & node}
            web.Get(page)
            Assert.EndsWith(page, web.Url)
            ' Only double-quoted src values that end in .js are captured.
            For Each m As Match In Regex.Matches(web.Html, "<script[^>]*src=""([^""]+\.js)""", RegexOptions.IgnoreCase)
                ' A relative src is resolved against the page's own URL, so "../" climbs out of a
                ' subfolder such as Nodes/.
                js.Get(New Uri(New Uri(web.Url), m.Groups(1).Value).ToString())
                ' A served script must contain a function, which a plain error page would not.
                Assert.Contains("function ", js.Html)
            Next
        Next
        ' After the loop, web holds the last page, Nodes/DDNode.aspx.
        Assert.Contains("Nodes.js", web.Html)
        web.Get("Searches/SearchText.aspx")
        Assert.Contains("src=""../JavaScripts/Lanmetec.js""", web.Html)
    End Sub
End Class
