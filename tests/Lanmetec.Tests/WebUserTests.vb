Imports System.Data
Imports System.Net
Imports Microsoft.Win32
Imports Xunit

' Over HTTP through the site: the licence pages and sign-in, users, grants, out-of-office, and the header,
' navigation bar and footer that every master page carries.
Public Class WebUserTests
    Private Const P As String = "SqlServer"
    ''' <summary>
    ''' Read once for the whole class: LANMETEC_DB wins when it is set, otherwise the local default
    ''' string is used.
    ''' </summary>
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    ''' <summary>
    ''' Users and Common are instance fields, and xUnit builds a new instance of the class for each
    ''' test, so every test gets its own data-layer objects over the same P and Cn.
    ''' </summary>
    Private ReadOnly Users As New MM_User.User(P, Cn)
    Private ReadOnly Common As New MM_CommonFunctions.CommonFunctions(P, Cn)
    ''' <summary>
    ''' Six upper-case hex characters from a fresh GUID, new for each test, appended to every code,
    ''' name and department the tests create so their rows stay distinct in a shared database. Upper
    ''' case matters because the assertions below expect codes and passwords to come back
    ''' upper-cased, for example "n" typed and "N" &amp; Tag authenticated.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    ''' <summary>
    ''' Prefix that ASP.NET puts on the names of controls inside the master page's content
    ''' placeholder; form keys without it would not bind to the page's controls on postback.
    ''' </summary>
    Private Const C As String = "ctl00$ContentPlaceHolder1$"

    ''' <summary>
    ''' Creates an active user with code and name both name &amp; Tag, department "D" &amp; Tag and
    ''' password "PW", then returns the new id by looking the code up again. Example: NewUser("E")
    ''' with Tag "3F9A2C" creates "E3F9A2C", and the lookup relies on Tag keeping that code unique.
    ''' </summary>
    Private Function NewUser(name As String, Optional type As String = "C") As Integer
        Users.INSERT_MMUSER(name & Tag, name & Tag, "D" & Tag, "PW", "Y", Now, 1, type, name & "@localhost")
        Return Common.GRANT_GET_USERID(name & Tag)
    End Function

    ''' <summary>
    ''' Pairs arguments as key, value, key, value, so Form("a", "1", "b", "2") gives {a: 1, b: 2}. A
    ''' repeated key keeps its last value, an odd count throws at kv(i + 1), and no arguments give
    ''' an empty form.
    ''' </summary>
    Private Shared Function Form(ParamArray kv As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To kv.Length - 1 Step 2
            d(kv(i)) = kv(i + 1)
        Next
        Return d
    End Function

    ''' <summary>Calls an AjaxMethod as its browser proxy does (ajaxpro/Type,App.ashx), in the session of web.</summary>
    Private Shared Function Ajax(web As Site, type As String, method As String, json As String) As String
        Dim w As New WebClient With {.Encoding = Text.Encoding.UTF8}
        ' The test user and the cookies that web holds for the site go with the call, so the
        ' server handles it in the same signed-in session as web's page requests.
        w.Headers("X-Test-User") = web.User
        w.Headers("Cookie") = web.Cookies.GetCookieHeader(New Uri(Site.BaseUrl))
        w.Headers("Content-Type") = "application/json; charset=utf-8"
        ' The method name travels in this header, and the JSON body carries the arguments keyed by
        ' parameter name.
        w.Headers("X-AjaxPro-Method") = method
        ' WebClient posts the body and returns the raw JSON reply, so callers search it for
        ' "error":null or "value":null. A non-success status raises a WebException rather than
        ' returning.
        Return w.UploadString(Site.BaseUrl & "ajaxpro/" & type & ",App.ashx", json)
    End Function

    Private Shared Function SmtpLog() As String
        ' The whole log is read, four directories above the test binaries, so assertions must look
        ' for text unique to the test, such as the tagged company.
        Return IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.run/smtp.log"))
    End Function

    <Fact>
    Public Sub Login_WithoutALicence_GoesToTheLicencePage()
        ' With no user given, a protected page must end on the licence page, and the first key box
        ' shows that its form rendered.
        Dim web As New Site(Nothing)
        web.Get("User/UserList.aspx")
        Assert.EndsWith("/License.aspx", web.Url)
        Assert.Contains("name=""txt_key1""", web.Html)
    End Sub

    <Fact>
    Public Sub License_RefusesAKey_WithoutThisMachinesResponseCode()
        Dim web As New Site(Nothing)
        web.Get("License.aspx")
        ' Six well-formed groups that are not this machine's response code must keep the browser
        ' on the licence page with the error shown.
        web.Post(Form("txt_key1", "1A2B", "txt_key2", "2C3D", "txt_key3", "4E5F", "txt_key4", "6A7B", "txt_key5", "8C9D", "txt_key6", "0E1F", "BtnOK", "Ok"))
        Assert.EndsWith("/License.aspx", web.Url)
        Assert.Contains(">Incorrect response code.<", web.Html)
        web.Post(Form("btnGetSerialKey", "Get Serial Key"))
        Assert.EndsWith("/GetSerialKey.aspx", web.Url)
    End Sub

    <Fact>
    Public Sub GetSerialKey_MailsTheRequest_AfterAskingForAMissingName()
        Dim web As New Site(Nothing)
        web.Get("GetSerialKey.aspx")
        ' First name is left empty so the first submit stops on validation, and the company
        ' carries Tag so the mail check finds this request.
        Dim fields = Form("txtFirstName", "", "txtLastName", "Doe", "txtEmailAddress", "jd@localhost", "txtReEmailAddress", "jd@localhost",
                          "TxtCompany", "Co" & Tag, "txtAddress1", "1 Road", "txtCity", "Town", "txtState", "State", "txtZipCode", "123",
                          "DropDownLstCountry", "Norway", "txtPhone", "555", "btnSUBMIT", "Submit")
        web.Post(fields)
        Assert.Contains(">Please enter the First name<", web.Html)
        ' The same dictionary is reposted with only the first name filled in, so every other field
        ' is identical to the refused attempt.
        fields("txtFirstName") = "Jo"
        web.Post(fields)
        Assert.Contains(">Thank You.", web.Html)
        Dim mail = SmtpLog()
        Assert.Contains("Company: Co" & Tag, mail)
        Assert.Contains("Country: Norway", mail)
        ' Cancel on the serial-key page leads back to the licence page.
        web.Post(Form("btnCancel", "Cancel"))
        Assert.EndsWith("/License.aspx", web.Url)
    End Sub

    <Fact>
    Public Sub AddNewUser_CreatesAUserWhoSignsIn_AfterAskingForTheMissingCode()
        ' Signed in as user 1, the user the audit row below is expected under.
        Dim web As New Site("1")
        web.Get("User/AddNewUser.aspx")
        Dim fields = Form(C & "txtUserCode", "", C & "txtUserName", "New " & Tag, C & "txtDepartment", "D" & Tag, C & "txtUserPassword", "pw1",
                          C & "txtVerifyPassword", "pw1", C & "drpUserType", "W", C & "txtUserEmail", "n@localhost", C & "btnSave", "Save")
        web.Post(fields)
        Assert.Contains(">Enter User code<", web.Html)
        fields(C & "txtUserCode") = "n" & Tag
        web.Post(fields)
        Assert.EndsWith("/User/UserList.aspx", web.Url)
        ' The user code was entered as "n" and the password as "pw1", yet sign-in succeeds with
        ' both upper-cased. AuthenticateUser gives a positive id on success.
        Dim id = New MM_User.Authentication(P, Cn).AuthenticateUser("N" & Tag, "PW1")
        Assert.True(id > 0)
        ' The list page reached after saving must link the new name to its edit page by the new
        ' id.
        Assert.Contains("href=""AddNewUser.aspx?uid=" & id & """>New " & Tag & "<", web.Html)
        Dim row = Users.GetUserDetailsUserID(id).Rows(0)
        Assert.Equal({"D" & Tag, "W", "n@localhost"}, {row("DEPARTMENT"), row("USER_TYPE"), row("EMAIL")})
        ' Exactly one audit row must exist for the upper-cased code with this wording, recorded
        ' against user 1.
        Assert.Equal(1, Query("SELECT * FROM MMAUDIT WHERE ITEM_REF = @p0 AND DESCRIPTION = @p1 AND USER_ID = 1", "N" & Tag, "User New " & Tag & " created.").Rows.Count)
        ' The same fields, posted from a fresh form, must now be refused because the code exists.
        web.Get("User/AddNewUser.aspx")
        web.Post(fields)
        Assert.Contains(">User code already exists. Please choose another.<", web.Html)
    End Sub

    <Fact>
    Public Sub AddNewUser_EditsAUserAndAuditsWhatChanged()
        Dim id = NewUser("E")
        Dim web As New Site("1")
        web.Get("User/AddNewUser.aspx?uid=" & id)
        Assert.Contains("value=""E" & Tag & """", web.Html)
        ' Only name and status are posted, and the stored password must survive as "PW" when
        ' decoded.
        web.Post(Form(C & "txtUserName", "Renamed " & Tag, C & "drpStatus", "N", C & "btnSave", "Save"))
        Assert.EndsWith("/User/UserList.aspx", web.Url)
        Dim row = Users.GetUserDetailsUserID(id).Rows(0)
        Assert.Equal({"Renamed " & Tag, "N", "PW"}, {row("USER_NAME"), row("USER_ACTIVE"), New LANMETEC.ENCRYPTION.Encryption().DecodeEncryption(row("USER_PASSWORD").ToString())})
        ' The audit text names each changed field as "Field from 'old' to 'new', " with a trailing
        ' comma and space. Department and type were not posted, so they are absent.
        Assert.Equal("User amend - changed are: Name from 'E" & Tag & "' to 'Renamed " & Tag & "', Status from 'Y' to 'N', ",
                     Query("SELECT DESCRIPTION FROM MMAUDIT WHERE ITEM_REF = @p0 AND USER_ID = 1", "E" & Tag).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub AddNewUser_PasswordChangeByTheUser_NeedsTheOldPassword()
        Dim id = NewUser("P")
        Dim web As New Site(CStr(id))
        web.Get("User/AddNewUser.aspx")
        ' Without Mode=P, a non-administrator opening the user form is sent to home.aspx.
        Assert.EndsWith("/home.aspx", web.Url)
        web.Get("User/AddNewUser.aspx?Mode=P&uid=" & id)
        Dim fields = Form(C & "txtOldPassword", "wrong", C & "txtUserPassword", "pw2", C & "txtVerifyPassword", "pw2", C & "btnSave", "Save")
        web.Post(fields)
        Assert.Contains(">Password doesn't match, please re-enter correct old password.<", web.Html)
        ' "PW" is the password NewUser stored, so the retry with it must be accepted.
        fields(C & "txtOldPassword") = "PW"
        web.Post(fields)
        ' The new password, upper-cased, must sign in to the same id.
        Assert.Equal(id, New MM_User.Authentication(P, Cn).AuthenticateUser("P" & Tag, "PW2"))
    End Sub

    <Fact>
    Public Sub AddNewUser_InABrowser_CreatesTwoUsersAndChangesAPassword_AfterReportingAnEmptyCode_AuditedUnderTheAdministrator()
        ' A real browser session as user 1. Using disposes it before the data-layer checks at the
        ' end.
        Using b As New Browser("1")
            ' The empty code comes first and must show the error, then C & Tag and K & Tag are
            ' created through the same form.
            For Each code In {"", "C" & Tag, "K" & Tag}
                b.Open("User/UserList.aspx")
                b.ClickAndWait(b.Driver.FindElement(OpenQA.Selenium.By.LinkText("Add New User")))
                b.Type("txtUserCode", code)
                b.Type("txtUserName", "Name " & code)
                b.Type("txtUserPassword", "pw1")
                b.Type("txtVerifyPassword", "pw1")
                b.ClickAndWait(b.Find("btnSave"))
                If code = "" Then Assert.Contains("Enter User code", b.Text)
            Next
            ' K's id is looked up so its edit page can be opened directly.
            Dim id = Common.GRANT_GET_USERID("K" & Tag)
            b.Open("User/AddNewUser.aspx?uid=" & id)
            b.Type("txtUserName", "Amended " & Tag)
            b.Type("txtUserPassword", "pw2")
            b.Type("txtVerifyPassword", "pw2")
            b.ClickAndWait(b.Find("btnSave"))
            Assert.EndsWith("/User/UserList.aspx", b.Driver.Url)
            b.Open("Admin/AuditEnq.aspx")
            ' SendKeys on the dropdown selects the Administrator entry by typing its text.
            b.Find("drpUser").SendKeys("Administrator")
            b.Type("txtSearchTerm", Tag)
            b.ClickAndWait(b.Find("btnenquiry"))
            ' Audit rows read as user, type U, code and description. The created name is "Name "
            ' plus the code.
            Assert.Contains("Administrator U C" & Tag & " User Name C" & Tag & " created.", b.Text)
            Assert.Contains("Administrator U K" & Tag & " User amend - changed are: Name from 'Name K" & Tag, b.Text)
            ' The browser's Errors collection must stay empty for the whole session.
            Assert.Empty(b.Errors)
        End Using
        Dim auth As New MM_User.Authentication(P, Cn)
        ' C signs in with the upper-cased first password, and K only with the amended one.
        Assert.True(auth.AuthenticateUser("C" & Tag, "PW1") > 0)
        Assert.Equal(Common.GRANT_GET_USERID("K" & Tag), auth.AuthenticateUser("K" & Tag, "PW2"))
    End Sub

    <Fact>
    Public Sub UserList_ListsEveryUserWithALinkToEditIt()
        Dim id = NewUser("L")
        Dim web As New Site("1")
        web.Get("User/UserList.aspx")
        ' The count label must equal the rows the data layer returns at the moment of the check.
        Assert.Contains(">" & Users.GetAllLanmetecUsers().Tables(0).Rows.Count & "</span>", web.Html)
        Assert.Contains("href=""AddNewUser.aspx?uid=" & id & """>L" & Tag & "<", web.Html)
    End Sub

    <Fact>
    Public Sub OutOfOffice_IsSetWithADelegateAndCleared()
        Dim a = NewUser("A"), b = NewUser("B")
        Dim web As New Site(CStr(a))
        web.Get("User/OutofOffice.aspx")
        Assert.Contains(">A" & Tag & "</span>", web.Html)
        web.Post(Form(C & "DrpUserCode", "B" & Tag, C & "txtAreaDetails", "away " & Tag, C & "btnSave", "Save"))
        Dim oof = Users.SEL_EXIST_OOF_USER_DETAILS(a).Rows(0)
        Assert.Equal({"B" & Tag, "away " & Tag}, {oof("FORWARD_USER_ID"), oof("FORWARD_DESC")})
        web.Get("User/OutofOffice.aspx")
        ' Reopening the page must show the saved details in the textarea.
        Assert.Contains(">away " & Tag & "</textarea>", web.Html)
        web.Post(Form(C & "btnClear", "Clear"))
        Assert.Equal(0, Users.SEL_EXIST_OOF_USER_DETAILS(a).Rows.Count)
    End Sub

    <Fact>
    Public Sub OofPopup_IsStartedOnceAfterSignIn_AndClearsTheOutOfOffice()
        Dim a = NewUser("O"), b = NewUser("F")
        ' Puts a out of office directly, delegating to F, before a signs in.
        Users.UPD_OOF_USER_DETAILS("F" & Tag, "away", a)
        Dim web As New Site(CStr(a))
        Assert.Contains("BK_OOFSSCRIPT()", web.Get("User/UserList.aspx"))
        Assert.Contains("ajaxpro/OOFS_POPUP,App.ashx", web.Get("OOFS_POPUP.aspx"))
        Assert.DoesNotContain("BK_OOFSSCRIPT()", web.Get("User/UserList.aspx"))
        Assert.Contains("""error"":null", Ajax(web, "OOFS_POPUP", "UPDATE_OOFS", "{""x"":""""}"))
        Assert.Equal(0, Users.SEL_EXIST_OOF_USER_DETAILS(a).Rows.Count)
    End Sub

    <Fact>
    Public Sub Grant_GivesAUserAndADepartmentAccessToANode_ChangesAndWithdrawsIt()
        ' owner creates the node, and g is the user who will be granted access to it.
        Dim owner = NewUser("W"), g = NewUser("G"), node = New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("N" & Tag, "PRJ", "", "A", Now, owner, owner, Nothing, Nothing)
        Dim web As New Site(CStr(owner)), page = "Common/Grant.aspx?GrantType=N&GrantRef=" & node
        ' Wraps Ajax for this node: gref and gtype are always sent, and the caller's JSON fragment
        ' is appended inside the same object.
        Dim grid = Function(method As String, json As String) Ajax(web, "Common_Grant", method, "{""gref"":""" & node & """,""gtype"":""N""," & json & "}")
        ' Each saved grant becomes "SET CODE LEVEL DOWN", for example "U G3F9A2C A Y". Assertions
        ' expect department rows before user rows.
        Dim grants = Function() Common.GRANT_GetAllGrants(CStr(node), "N", owner).Tables(0).Rows.Cast(Of DataRow)().Select(
            Function(r) String.Join(" ", r("GRANT_SET"), r("GRANT_CODE"), r("GRANT_LEVEL"), r("GRANT_DOWN"))).ToArray()
        web.Get(page)
        Assert.Contains(">N" & Tag & "</span>", web.Html)
        ' DrawAjaxGrid only adds to the page's pending grid. Nothing reaches the grants table
        ' until btnSave is posted.
        Assert.Contains("G" & Tag, grid("DrawAjaxGrid", """id"":""G" & Tag & """,""gset"":""U"",""uname"":""G"",""Level"":""A"",""flow"":""Y"",""uid"":""" & owner & """"))
        Assert.Contains("ChkDelete_1", grid("DrawAjaxGrid", """id"":""D" & Tag & """,""gset"":""D"",""uname"":""D" & Tag & """,""Level"":""V"",""flow"":""N"",""uid"":""" & owner & """"))
        web.Post(Form(C & "btnSave", "Save"))
        Assert.Equal({"D D" & Tag & " V N", "U G" & Tag & " A Y"}, grants())
        web.Get(page)
        ' After the page is reloaded, G's level changes from A to D and flow from Y to N, which is
        ' the "D N" the next assertion expects.
        grid("ModifyTempTable", """OldUsercode"":""G" & Tag & """,""newUsercode"":""G" & Tag & """,""newUserName"":""G"",""newLevel"":""D"",""newFlow"":""N"",""newgset"":""U"",""oldgset"":""U""")
        web.Post(Form(C & "btnSave", "Save"))
        Assert.Equal({"D D" & Tag & " V N", "U G" & Tag & " D N"}, grants())
        web.Get(page)
        ' Removes the department row from the pending grid, so the next save drops it.
        grid("DeleteValueTempTable", """usercode"":""D" & Tag & """")
        web.Post(Form(C & "btnSave", "Save"))
        Assert.Equal({"U G" & Tag & " D N"}, grants())
        Dim other As New Site(CStr(NewUser("O")))   ' a user with no right on the node neither reads nor changes its grants
        ' A user with no right on the node gets a null value from DrawControl.
        Assert.Contains("""value"":null", Ajax(other, "Common_Grant", "DrawControl", "{""GrantRef"":""" & node & """,""GrantType"":""N"",""UserId"":""" & owner & """}"))
        web.Get(page)
        ' These calls come after the owner reloads the page, and the grants compared after the
        ' owner's save must stay as they were.
        Ajax(other, "Common_Grant", "DeleteValueTempTable", "{""usercode"":""G" & Tag & """}")
        Ajax(other, "Common_Grant", "DrawAjaxGrid", "{""gref"":""" & node & """,""gtype"":""N"",""id"":""O" & Tag & """,""gset"":""U"",""uname"":""O"",""Level"":""A"",""flow"":""Y"",""uid"":""" & owner & """}")
        web.Post(Form(C & "btnSave", "Save"))
        Assert.Equal({"U G" & Tag & " D N"}, grants())
    End Sub

    <Fact>
    Public Sub SignIn_BehindTheLicence_RefusesAnInactiveUser_AndAuditsTheFailure()
        Dim a = NewUser("I", "W"), auth As New MM_User.Authentication(P, Cn), audit As New MM_AUDIT.Audit(P, Cn)
        Assert.Equal(a, auth.AuthenticateUser("I" & Tag, "PW"))
        Assert.Equal("W", auth.GetUserRole(a))
        Users.UPDATE_MMUSER(a, "", "I" & Tag, "D" & Tag, "PW", "N", "W", "")
        ' After UPDATE_MMUSER sets the user inactive, the same credentials give -1.
        Assert.Equal(-1, auth.AuthenticateUser("I" & Tag, "PW"))
        Assert.Equal(1, audit.INSERT_AUDIT(-1, Now, "L", "I" & Tag, "Login failed", "", "", "", "F"))
        ' Both ends of the enquiry are today, in the format Get_Audit is given here, so only rows
        ' from today are searched.
        Dim today = Format(Now, "dd MMM yyyy")
        Assert.Equal("Login failed", audit.Get_Audit("", today, today, "L", "", "", "", "I" & Tag).Rows(0)("Event Details"))
    End Sub

    <Fact>
    Public Sub Header_SearchesForTheTextTyped()
        Dim web As New Site("1")
        web.Get("User/UserList.aspx")
        ' The header's search box must redirect to the search page with the typed text as q.
        web.Post(Form("ctl00$PHeader$txtSearch", "find" & Tag, "ctl00$PHeader$btnSubmit", "Search"))
        Assert.Contains("/searches/searches.aspx?q=find" & Tag, web.Url)
    End Sub

    <Fact>
    Public Sub Header_StoresThePageAsMyView_AndTheBarGoesBackToIt()
        Dim u = NewUser("V"), web As New Site(CStr(u))
        web.Get("User/OutofOffice.aspx")
        ' An image button posts its click as name.x and name.y, so both coordinates are sent.
        web.Post(Form("ctl00$PHeader$ImgStoreMyView.x", "1", "ctl00$PHeader$ImgStoreMyView.y", "1"))
        Assert.Equal("/User/OutofOffice.aspx", Users.GetMyView(u))
        web.Get("User/UserList.aspx")
        ' An empty form with the bar's My View link named, so the postback is raised by that link.
        web.Post(Form(), "ctl00$Navigationbar$lnkMyViewHome")
        Assert.EndsWith("/User/OutofOffice.aspx", web.Url)
    End Sub

    <Fact>
    Public Sub Header_StoresTheNodalDisplayAsMyView_AndTheBarGoesBackToIt()
        Dim u = NewUser("N"), web As New Site(CStr(u)), n = New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("N" & Tag, "PRJ", "", "A", Now, u, u, Nothing, Nothing)
        web.Get("NodalDisplay.aspx?Nodal_ID=" & n)
        web.Post(Form("ctl00$PHeader$ImgStoreMyView.x", "1", "ctl00$PHeader$ImgStoreMyView.y", "1"))
        web.Get("User/UserList.aspx")
        web.Post(Form(), "ctl00$Navigationbar$lnkMyViewHome")
        ' The trailing "&" is there because the stored view adds further parameters after
        ' Nodal_ID.
        Assert.Contains("/NodalDisplay.aspx?Nodal_ID=" & n & "&", web.Url)
    End Sub

    <Fact>
    Public Sub Header_StoresHomeWithItsSectionsAsMyView()
        Dim u = NewUser("H"), web As New Site(CStr(u)), h = "ctl00$PHeader$"
        web.Get("home.aspx")
        ' The six hidden header fields map in order onto AM, ATV, NM, NAV, NTV and NLV, so
        ' hndAlertStatus "1" becomes AM=1. The stored view is relative and ends in "&".
        web.Post(Form(h & "hndAlertStatus", "1", h & "hnddrpAlertType", "2", h & "hndNodesStatus", "3", h & "hnddrpNodesAccess", "4",
                      h & "hnddrpNodeTypes", "5", h & "hnddrpNodeLevel", "6", h & "ImgStoreMyView.x", "1", h & "ImgStoreMyView.y", "1"))
        Assert.Equal("home.aspx?AM=1&ATV=2&NM=3&NAV=4&NTV=5&NLV=6&", Users.GetMyView(u))
        Assert.EndsWith("/home.aspx?AM=1&ATV=2&NM=3&NAV=4&NTV=5&NLV=6&", web.Url)
    End Sub

    <Fact>
    Public Sub LogOut_FromTheHeaderOrTheBar_StampsTheLastLoginAndGoesToSignIn()
        ' The header's logout is an image button posted with coordinates, and the bar's is posted
        ' by name with an empty form.
        For Each button In {"ctl00$PHeader$Logout", "ctl00$Navigationbar$btnLogout"}
            ' Distinct codes come from the button names' lengths, 20 and 29, giving "X20" and
            ' "X29".
            Dim u = NewUser("X" & button.Length), web As New Site(CStr(u))
            web.Get("User/UserList.aspx")
            ' A new user has no last-login time until logging out.
            Assert.Equal("", Users.GetLastLoginTimeOfUser(CStr(u)))
            If button.Contains("PHeader") Then web.Post(Form(button & ".x", "1", button & ".y", "1")) Else web.Post(Form(), button)
            Assert.Equal(200, web.Status)
            Assert.EndsWith("/Lanmetec/License.aspx", web.Url)
            ' Logging out must stamp the last login within the past minute.
            Assert.True(CDate(Users.GetLastLoginTimeOfUser(CStr(u))) > Now.AddMinutes(-1))
        Next
    End Sub

    <Fact>
    Public Sub Header_ShowsReleaseNotesUntilRead_AndUpdatesToAnAdministrator()
        ' The install directory comes from the registry. A missing key makes OpenSubKey return
        ' Nothing, and the test then fails with an exception.
        Dim dir = IO.Path.Combine(CStr(Registry.LocalMachine.OpenSubKey("SOFTWARE\LANMETEC").GetValue("Path")), "MMupdater")
        ' The update file is named with Tag so this test creates and deletes only its own file.
        Dim u = NewUser("R"), notes = IO.Path.Combine(dir, "Releasenotes.nte"), update = IO.Path.Combine(dir, Tag & ".txt")
        IO.File.WriteAllText(notes, "notes")
        IO.File.WriteAllText(update, "update")
        ' Finally removes both files even when an assertion fails, so later runs start without
        ' them.
        Try
            Dim web As New Site(CStr(u)), html = web.Get("User/UserList.aspx")
            ' A non-administrator sees the release-notes prompt but not the updater prompt.
            Assert.Contains("MMRELNOTES();", html)
            Assert.DoesNotContain("MMUPDATER()", html)
            ' Marking version 1.0 as read for this user must remove the prompt from that user's
            ' next page.
            Ajax(web, "includes_header", "ReleaseNote", "{""Version"":""1.0"",""UserId"":""" & u & """}")
            Assert.DoesNotContain("MMRELNOTES();", web.Get("User/UserList.aspx"))
            Assert.Contains("MMUPDATER()", New Site("1").Get("User/UserList.aspx"))
        Finally
            IO.File.Delete(notes)
            IO.File.Delete(update)
        End Try
    End Sub

    <Fact>
    Public Sub NavigationBar_OffersTheUserPagesToAnAdministratorOnly()
        ' User 1 gets the Users link in the navigation bar, and a new user of the default type
        ' does not.
        Assert.Contains("/User/UserList.aspx"">Users<", New Site("1").Get("User/OutofOffice.aspx"))
        Assert.DoesNotContain("/User/UserList.aspx"">Users<", New Site(CStr(NewUser("N"))).Get("User/OutofOffice.aspx"))
    End Sub

    <Fact>
    Public Sub Footer_ShowsTheProductVersion()
        ' The footer must read "1.0", whitespace, then the current year and ". All Rights
        ' Reserved".
        Assert.Matches("1\.0\s+" & Now.Year & "\. All Rights Reserved", New Site("1").Get("User/UserList.aspx"))
    End Sub
End Class
