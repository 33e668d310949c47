Imports Xunit

' In a real browser on the test site: a page that its script draws, and AjaxPro methods whose answers the
' pages' scripts take.
Public Class WebJobsBrowserTests
    Private Const P As String = "SqlServer"
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    ''' <summary>
    ''' Six upper-case hex characters from a fresh GUID. xUnit builds a new instance for each test,
    ''' so each test gets its own suffix for the user and node names it creates.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    Private ReadOnly Users As New MM_User.User(P, Cn)

    ''' <summary>
    ''' Inserts a user whose code is "b" &amp; Tag and then reads its id back by that code. Each
    ''' test calls it at most once, so the code it looks up belongs to the user just inserted.
    ''' </summary>
    Private Function NewUser() As Integer
        Users.INSERT_MMUSER("b" & Tag, "b" & Tag, "D" & Tag, "PW", "Y", Now, 1, "C", "b@localhost")
        Return New MM_CommonFunctions.CommonFunctions(P, Cn).GRANT_GET_USERID("b" & Tag)
    End Function

    <Fact>
    Public Sub DDNode_DrawsMyNodeUnderAParentIHaveNoAccessTo()
        ' The parent is inserted directly, not through CREATENODEANDRELATION, so the new user has
        ' no relation to it. Only the child n is created with u, under a.
        Dim u = NewUser(), nodes As New MM_Nodes.Nodes(P, Cn), a = nodes.INSERT_MMNODES_GET_IDENTITY("A" & Tag, "PRJ", "", "A", Now, 1, 1, Nothing, Nothing)
        Dim n = nodes.CREATENODEANDRELATION(a, "B" & Tag, "PRJ", u, u, Now)
        Using b As New Browser(CStr(u))
            b.Open("Nodes/DDNode.aspx?nodeid=" & n)
            ' The page's script has to draw an element with id "Node" followed by the node number,
            ' even though its parent is outside the user's reach.
            Assert.True(b.Find("Node" & n).Displayed)
            Assert.Empty(b.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub AuditEnquiry_ExportPurgesTheEventsFoundAndSaysSo()
        Dim audit As New MM_AUDIT.Audit(P, Cn)
        audit.INSERT_AUDIT(1, Now, "N", "1", "purge " & Tag, "", "", "1.0", "C")
        Using b As New Browser("1")
            b.Open("Admin/AuditEnq.aspx")
            b.Type("txtSearchTerm", Tag)
            b.ClickAndWait(b.Find("btnenquiry"))
            b.Find("btnExport").Click()
            ' The expected texts are the purge confirmation followed by the result message, in
            ' that order.
            Assert.Equal({"Purge the audit events found from the audit trail?", "Data Purge Successfully!!!"}, b.Dialogs)
        End Using
        ' Checks the database itself and not just the page: no audit row with this description may
        ' remain after the export.
        Dim r As New PrivaNor.DataRequest(P) With {.RequestCommand = "SELECT * FROM MMAUDIT WHERE DESCRIPTION = @p0", .RequestCommandType = Data.CommandType.Text}
        r.AddParameter("p0", "purge " & Tag)
        Assert.Empty(New ValtaNix.SQLDataHelper With {.ConnectionString = Cn}.ExecuteDataTable(r).Rows)
    End Sub

    <Fact>
    Public Sub Header_ReleaseNotes_AreMarkedReadWithoutError()
        Dim u = NewUser()
        Using b As New Browser(CStr(u))
            b.Open("User/OutofOffice.aspx")
            ' Wraps includes_header.ReleaseNote so the result of the AjaxPro call made by
            ' MMRELNOTES is kept in r. An empty string back means the server reported no error.
            Assert.Equal("", b.Script("var f = includes_header.ReleaseNote, r; includes_header.ReleaseNote = function () { return r = f.apply(this, arguments); };" &
                                      "MMRELNOTES(); return r.error ? r.error.Message : '';"))
            ' The release version is read from the page's hidden field hdnVer. Exactly one read
            ' mark must exist for that version and this user.
            Assert.Equal(1, Users.SEL_RELEASE_NOTE_USER(CStr(b.Script("return LanmetecValue('hdnVer')")), CStr(u)))
        End Using
    End Sub
End Class
