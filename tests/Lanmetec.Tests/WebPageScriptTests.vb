Imports System.Data
Imports OpenQA.Selenium
Imports Xunit

' In a real browser: the page scripts that controls call (grant flow, node panels' Del, grid panels, meta
' fields, department box) and the group and out-of-office popups' forms. Each test signs in as a user of its own.
Public Class WebPageScriptTests
    ''' <summary>
    ''' Provider name handed to every data-access class this fixture builds, alongside the
    ''' connection string.
    ''' </summary>
    Private Const P As String = "SqlServer"
    ''' <summary>
    ''' The database comes from the LANMETEC_DB environment variable and falls back to a local
    ''' server only when that variable is unset. It is shared by every test in the class.
    ''' </summary>
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Nodes As New MM_Nodes.Nodes(P, Cn)
    ''' <summary>
    ''' Six uppercase hex characters from a fresh GUID are appended to every code and description
    ''' the test writes. Rows from one test therefore never clash with another's, e.g. NewUser("me")
    ''' makes a code like "me3F9A1C".
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    Private ReadOnly User As Integer

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own Tag and its own user,
    ''' and the browser signs in as that user.
    ''' </summary>
    Public Sub New()
        User = NewUser("me")
    End Sub

    ''' <summary>
    ''' Inserts an active user whose code and name are both name &amp; Tag, then reads back the
    ''' generated USER_ID by that code. Rows(0) relies on the tagged code being unique.
    ''' </summary>
    Private Function NewUser(name As String) As Integer
        Query("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE) VALUES (@p0, @p0, 'Y', 'C')", name & Tag)
        Return CInt(Query("SELECT USER_ID FROM MMUSER WHERE USER_CODE = @p0", name & Tag).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Creates a "PRJ" node described as desc &amp; Tag, with the test user in both user arguments,
    ''' and returns the identity the insert produced.
    ''' </summary>
    Private Function NewNode(desc As String) As Integer
        Return Nodes.INSERT_MMNODES_GET_IDENTITY(desc & Tag, "PRJ", "syn", "A", Now, User, User, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Polls every 200 ms for at most one minute. A timeout returns silently, so when the condition
    ''' never holds, the assertion after the wait is what fails.
    ''' </summary>
    Private Shared Sub Until(condition As Func(Of Boolean))
        Dim limit = Now.AddMinutes(1)
        While Not condition() AndAlso Now < limit
            Threading.Thread.Sleep(200)
        End While
    End Sub

    <Fact>
    Public Sub Grant_FlowChangedInTheGrid_IsSaved()
        Dim node = NewNode("G")
        NewUser("g")
        ' The grant's code is "g" & Tag, the code NewUser("g") just created. GRANT_DOWN starts as
        ' 'Y', so a later 'N' can only come from the grid change.
        Query("INSERT INTO MMGRANTS (GRANT_SET, GRANT_CODE, GRANT_TYPE, GRANT_REF, GRANT_LEVEL, GRANT_DOWN, CREATED_BY) VALUES ('U', @p0, 'N', @p1, 'V', 'Y', @p2)",
              "g" & Tag, CStr(node), User)
        Using b As New Browser(CStr(User))
            b.Open("Common/Grant.aspx?GrantType=N&GrantRef=" & node)
            ' Chooses option N in the flow list of the grant grid, found by an id containing
            ' drpdownflow.
            b.Driver.FindElement(By.CssSelector("select[id*=drpdownflow] option[value=N]")).Click()
            b.ClickAndWait(b.Find("btnSave"))
            Assert.Empty(b.Errors)
        End Using
        Assert.Equal("N", Query("SELECT GRANT_DOWN FROM MMGRANTS WHERE GRANT_REF = @p0", CStr(node)).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub GroupPopup_MakesADisplayGroup_ThatTheDisplayLayoutShows()
        Dim t = New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("Tab " & Tag, "syn", "Y", "N", NewNode("T"), 3, Nothing, Nothing, Nothing, Nothing, Nothing,
            Nothing, "I", Nothing, "Y", Now, User, User, 0, Nothing, Nothing)
        For Each col In {"NAME", "VALUE1"}
            Query("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_DESC, COLUMN_LABEL, COLUMN_MAXLEN) VALUES (@p0, @p1, @p1, @p1, 10)", t, col)
        Next
        Using b As New Browser(CStr(User))
            b.Open("Table/DataTableContentDefinition.aspx?RefNo=" & t)
            b.Open("Table/TableLayoutDefinition.aspx?Layout=1&TabNo=" & t)
            b.Driver.FindElement(By.CssSelector("input[id*=btnNew]")).Click()
            b.SwitchWindow()
            b.Type("txtGroupName", "Head" & Tag)
            b.Type("txtGroupOrder", "1")
            b.Find("btnOK").Click()
            b.SwitchWindow(True)
            ' Saving is only meaningful once the popup has closed and the main page has reloaded
            ' with newgroup=1 and finished loading. Without this wait the save could act on the
            ' page as it was before the group existed.
            Until(Function() b.Driver.WindowHandles.Count = 1 AndAlso b.Driver.Url.Contains("newgroup=1") AndAlso
                CBool(b.Script("return document.readyState == 'complete'")))
            b.ClickAndWait(b.Find("btnLayoutSave"))
            b.Open("Table/DisplayLayout.aspx?TableNo=" & t)
            ' The new group's name must appear with NAME after it, only whitespace between, in the
            ' display layout.
            Assert.Matches("Head" & Tag & "\s+NAME", b.Text)
            Assert.Empty(b.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub NodePanels_Del_RemovesTheParentSiblingAndChild()
        ' n is created as a child of parent, and child is then created under n, so n has a link in
        ' each direction of the hierarchy.
        Dim parent = NewNode("P"), sibling = NewNode("S"), n = Nodes.CREATENODEANDRELATION(parent, "N" & Tag, "PRJ", User, User, Now)
        Dim child = Nodes.CREATENODEANDRELATION(n, "K" & Tag, "PRJ", User, User, Now)
        ' The sibling link is written in both directions, so n appears in two 'S' rows.
        Query("INSERT INTO MMNODESTRUCTURE (NODE_FROM, NODE_TO, LINK_TYPE) VALUES (@p0, @p1, 'S'), (@p1, @p0, 'S')", n, sibling)
        Using b As New Browser(CStr(User))
            b.Open("Nodes/NodesProperties.aspx?nodeid=" & n)
            For Each panel In {"Parent", "Sibling", "Child"}
                ' Clicks the Del input of each panel, matched by its onclick calling
                ' AjaxParentControlDelete, AjaxSiblingControlDelete or AjaxChildControlDelete.
                b.Driver.FindElement(By.CssSelector("input[onclick*=Ajax" & panel & "ControlDelete]")).Click()
            Next
            ' The three clicks must leave no Del input on the page, before anything is saved.
            Assert.Empty(b.Driver.FindElements(By.CssSelector("input[value=Del]")))
            b.ClickAndWait(b.Find("btnSave"))
            Assert.Empty(b.Errors)
        End Using
        ' After saving, no structure row may name n on either side.
        Assert.Empty(Query("SELECT * FROM MMNODESTRUCTURE WHERE @p0 IN (NODE_FROM, NODE_TO)", n).Rows)
    End Sub

    <Fact>
    Public Sub OutOfOfficePopup_ClearsTheOutOfOffice()
        ' With a forward user set, opening the user list brings up a second window, which the wait
        ' below counts on.
        Query("UPDATE MMUSER SET FORWARD_USER_ID = 'ADMIN', FORWARD_DESC = 'away' WHERE USER_ID = @p0", User)
        Using b As New Browser(CStr(User))
            b.Open("User/UserList.aspx")
            Until(Function() b.Driver.WindowHandles.Count = 2)
            b.SwitchWindow()
            b.Find("btnClear").Click()
            b.SwitchWindow(True)
            Until(Function() b.Driver.WindowHandles.Count = 1)
            Assert.Empty(b.Errors)
        End Using
        ' Clear must leave FORWARD_USER_ID as NULL, not an empty string.
        Assert.IsType(Of DBNull)(Query("SELECT FORWARD_USER_ID FROM MMUSER WHERE USER_ID = @p0", User).Rows(0)(0))
    End Sub

    ''' <summary>The controls that only show, hide, trim or check: none throws.</summary>
    <Fact>
    Public Sub GridPanelsMetaFieldsAndDepartment_RaiseNoScriptErrors()
        Dim n = NewNode("N")
        Nodes.CREATENODEANDRELATION(n, "K" & Tag, "PRJ", User, User, Now)
        Query("UPDATE MMUSER SET USER_TYPE = 'A' WHERE USER_ID = @p0", User)   ' the user pages are the administrator's
        ' One alert and one document are attached to node n, so the nodal display has alert and
        ' document images to click.
        Query("INSERT INTO MMALERTS (USER_ID, ALERT_TYPE, ALERT_REF, ALERT_DESC, CREATE_DATE) VALUES (@p0, 'N', @p1, 'alert', NOW())", User, CStr(n))
        Query("INSERT INTO MMDOCUMENT (DOC_REF, DOC_DESC, DOC_TYPE, DOC_STATUS, DOC_STATUS_BY, SUBMISSION_DATE, VERSION, NODE_NUM) VALUES (@p0, 'Spec', 1, 'I', @p1, NOW(), '1', @p2)", Tag, User, n)
        Using b As New Browser(CStr(User))
            b.Open("NodalDisplay.aspx?Nodal_ID=" & n)
            Dim images = b.Driver.FindElements(By.CssSelector("img[onclick*=AlertWindow], img[onclick*=DocWindow]"))
            ' Four clickable images are expected from the one alert and one document inserted
            ' above.
            Assert.Equal(4, images.Count)
            For Each img In images
                img.Click()
            Next
            ' Runs the check-out image's onclick handler directly through script instead of a
            ' click.
            b.Script("arguments[0].onclick()", b.Driver.FindElement(By.CssSelector("input[id*=MMCheckOutImg]")))
            b.Open("Table/DataTableContentDefinition.aspx?RefNo=" & New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("Tab " & Tag, "syn", "Y", "N", n, 3,
                Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "I", Nothing, "Y", Now, User, User, 0, Nothing, Nothing))
            For Each id In {"drpDataStore", "drpMetaSpread", "drpUpLink", "drpDownLink"}
                ' Fires a change event on each of the four lists so their handlers run; any script
                ' error would show in b.Errors.
                b.Script("arguments[0].dispatchEvent(new Event('change'))", b.Find(id))
            Next
            b.Open("User/AddNewUser.aspx")
            ' The surrounding spaces are typed on purpose. Moving focus to another field should
            ' trim the value to "QA".
            b.Type("txtDepartment", " QA ")
            b.Find("txtUserCode").Click()
            Assert.Equal("QA", b.Find("txtDepartment").GetAttribute("value"))
            Assert.Empty(b.Errors)
        End Using
    End Sub
End Class
