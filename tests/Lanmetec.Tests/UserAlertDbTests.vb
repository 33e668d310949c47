Imports System.Data
Imports Xunit

' Users, sign-in, audit, forum, alerts, watches, favourites and out-of-office against the real database
' through the SQL Server stand-in, called as the pages and the service call the libraries.
Public Class UserAlertDbTests
    Private Const P As String = "SqlServer"
    ''' <summary>
    ''' LANMETEC_DB overrides the local default, matching the connection the test module uses.
    ''' </summary>
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Users As New MM_User.User(P, Cn)
    Private ReadOnly Common As New MM_CommonFunctions.CommonFunctions(P, Cn)
    Private ReadOnly Alerts As New MM_Alert.Alert(P, Cn)
    Private ReadOnly Audit As New MM_AUDIT.Audit(P, Cn)
    ''' <summary>
    ''' One Random is shared by every instance, so each test instance draws its Tag from the same
    ''' sequence rather than from a new generator.
    ''' </summary>
    Private Shared ReadOnly Rnd As New Random()
    ''' <summary>
    ''' A six-digit suffix on user codes, departments and node names keeps each test's rows apart
    ''' from other tests and earlier runs; the forum test also uses it as its article number.
    ''' </summary>
    Private ReadOnly Tag As String = Rnd.Next(100000, 900000).ToString()

    ''' <summary>
    ''' Inserts the user directly with code (name &amp; Tag) upper-cased and department dept &amp;
    ''' Tag, then returns the id the library finds for that code.
    ''' </summary>
    Private Function NewUser(name As String, Optional dept As String = "QA", Optional active As String = "Y") As Integer
        Dim code = (name & Tag).ToUpper(), r As New PrivaNor.DataRequest(P)
        r.RequestCommand = "INSERT INTO MMUSER (USER_CODE, USER_NAME, DEPARTMENT, USER_ACTIVE, USER_TYPE) VALUES (@c, @n, @d, @a, 'C')"
        r.RequestCommandType = CommandType.Text
        r.AddParameter("c", code) : r.AddParameter("n", name) : r.AddParameter("d", dept & Tag) : r.AddParameter("a", active)
        ' Exactly one row must be inserted, or the test stops here.
        Assert.Equal(1, New ValtaNix.SQLDataHelper With {.ConnectionString = Cn}.ExecuteNonQuery(r))
        Return Common.GRANT_GET_USERID(code)
    End Function

    Private Function NewNode(owner As Integer) As Integer
        ' Every node made by one test gets the same description "N" & Tag and is owned by owner;
        ' the returned identity tells them apart.
        Return New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("N" & Tag, "PRJ", "", "A", Now, owner, owner, Nothing, Nothing)
    End Function

    Private Shared Function Column(dt As DataTable, name As String) As String()
        ' Values come back as strings in row order, and a DBNull becomes "".
        Return dt.Rows.Cast(Of DataRow)().Select(Function(r) r(name).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub FirstAdministrator_SignsInWithTheSeededPassword()
        Dim auth As New MM_User.Authentication(P, Cn)
        ' Relies on the seeded administrator with password "admin".
        Dim id = auth.AuthenticateUser("admin", "admin")
        Assert.True(id > 0)
        Assert.Equal("A", auth.GetUserRole(id))
        ' A failed sign-in is expected to return -1 rather than throw.
        Assert.Equal(-1, auth.AuthenticateUser("ADMIN", "wrong"))
    End Sub

    <Fact>
    Public Sub User_IsCreatedCheckedUpdatedAndDeleted()
        ' The code and password are given in lower case but looked up in upper case below. The
        ' assertions therefore expect matching regardless of case, and the password "new" decodes
        ' back as "NEW".
        Assert.Equal(1, Users.INSERT_MMUSER("ann" & Tag, "ann", "QA" & Tag, "pwann", "Y", Now, 1, "C", "a@x"))
        Dim id = Common.GRANT_GET_USERID("ANN" & Tag)
        Assert.True(Users.CheckUserExists("ann" & Tag))
        Assert.Equal(id, New MM_User.Authentication(P, Cn).AuthenticateUser("ANN" & Tag, "PWANN"))
        Assert.Equal(1, Users.UPDATE_MMUSER(id, "", "Anne", "QA" & Tag, "new", "N", "A", "a@y"))
        Dim row = Users.GetUserDetailsUserID(id).Rows(0)
        Assert.Equal({"Anne", "N", "A", "a@y"}, {row("USER_NAME"), row("USER_ACTIVE"), row("USER_TYPE"), row("EMAIL")})
        Assert.Equal("NEW", New LANMETEC.ENCRYPTION.Encryption().DecodeEncryption(row("USER_PASSWORD").ToString()))
        Assert.Contains("QA" & Tag, Column(Users.GetUniqueDepartments(), "DEPARTMENT"))
        Assert.Equal(1, Users.DELETE_MMUSER(id))
        ' After deletion the same code is no longer found.
        Assert.False(Users.CheckUserExists("ANN" & Tag))
    End Sub

    <Fact>
    Public Sub ActiveUserLists_LeaveOutTheSignedInUserAndInactiveOnes()
        ' Each user gets a department of its own, and c is inactive, so presence in the lists can
        ' be checked per user.
        Dim a = NewUser("a", "D1"), b = NewUser("b", "D2"), c = NewUser("c", "D3", "N")
        Dim ids = Column(Users.GetActiveUsers_Exclude_CurLogin(a), "USER_ID")
        ' b is listed; a is left out as the signed-in user and c as inactive.
        Assert.Contains(CStr(b), ids) : Assert.DoesNotContain(CStr(a), ids) : Assert.DoesNotContain(CStr(c), ids)
        Dim depts = Column(Users.GetActiveDeptt_Exclude_CurLogin(a), "DEPARTMENT")
        Assert.Contains("D2" & Tag, depts) : Assert.DoesNotContain("D1" & Tag, depts) : Assert.DoesNotContain("D3" & Tag, depts)
        Assert.DoesNotContain(CStr(c), Column(Users.GetActiveUsers(), "USER_ID"))
    End Sub

    <Fact>
    Public Sub OutOfOffice_IsSetAndCleared()
        Dim a = NewUser("a"), b = NewUser("b")
        ' a forwards work to the user with code "B" & Tag, with the message "away".
        Assert.Equal(1, Users.UPD_OOF_USER_DETAILS("B" & Tag, "away", a))
        Assert.Equal("away", Users.SEL_EXIST_OOF_USER_DETAILS(a).Rows(0)("FORWARD_DESC"))
        ' The lookup is by a's code and yields the forwarding target's code.
        Assert.Equal("B" & Tag, Users.SEL_REV_APROV_OOF_USER("A" & Tag).Rows(0)("FORWARD_USER_ID"))
        Assert.Equal(1, Users.CLEAR_OOF_DETAILS(a))
        Assert.Equal(0, Users.SEL_EXIST_OOF_USER_DETAILS(a).Rows.Count)
        ' After clearing, a is still expected in the list SEL_OOF_USER_DETAILS returns.
        Assert.Contains(CStr(a), Column(Users.SEL_OOF_USER_DETAILS(), "USER_ID"))
    End Sub

    <Fact>
    Public Sub MyView_IsSavedAndRead()
        Dim a = NewUser("a")
        Assert.Equal(1, Users.UpdateMyView(a, "Tables/x.aspx"))
        Assert.Equal("Tables/x.aspx", Users.GetMyView(a))
    End Sub

    <Fact>
    Public Sub Favourite_IsToggled()
        Dim a = NewUser("a"), n = NewNode(a)
        ' The same call toggles: the first adds the favourite and the second removes it, and each
        ' returns 1.
        Assert.Equal(1, Common.INSERT_DELETE_MMFAVORITES(CStr(a), CStr(n)))
        Assert.Equal({"N" & Tag}, Column(Users.GetAllUserFavourites(CStr(a)), "NODE_DESC"))
        Assert.Equal(1, Common.INSERT_DELETE_MMFAVORITES(CStr(a), CStr(n)))
        Assert.Equal(0, Users.GetAllUserFavourites(CStr(a)).Rows.Count)
    End Sub

    <Fact>
    Public Sub NodesForAUser_LeaveOutTheGivenNodeAndNodesDeniedToHim()
        Dim a = NewUser("a"), n1 = NewNode(a), n2 = NewNode(a), n3 = NewNode(a)
        ' Grant type "D" on node n3 for user a is what SEL_IsUserDenined then reports.
        Common.GRANT_INSERT_MMGRANT("U", "A" & Tag, "N", CStr(n3), "D", "N", CStr(a))
        Assert.True(Common.SEL_IsUserDenined(a, n3))
        Assert.False(Common.SEL_IsUserDenined(a, n2))
        Dim ids = Column(Common.SELECT_ALL_NODES_INFO_USER(a, CStr(n1)), "NODE_NUM")
        ' n1 is left out as the given node and n3 as denied, leaving n2.
        Assert.Contains(CStr(n2), ids) : Assert.DoesNotContain(CStr(n1), ids) : Assert.DoesNotContain(CStr(n3), ids)
    End Sub

    <Fact>
    Public Sub Audit_IsWrittenAndSearched()
        Dim a = NewUser("a")
        ' One row is at 23:00 on 5 March and one at 01:00 on 6 March. Searching up to "05 Mar
        ' 2024" finds only the first, so the end date covers its whole day.
        Assert.Equal(1, Audit.INSERT_AUDIT(a, New Date(2024, 3, 5, 23, 0, 0), "U", "I" & Tag, "Made " & Tag, "", "", "", "C"))
        Audit.INSERT_AUDIT(a, New Date(2024, 3, 6, 1, 0, 0), "U", "I" & Tag, "Later", "", "", "", "A")
        Dim dt = Audit.Get_Audit(CStr(a), "01 Mar 2024", "05 Mar 2024", "U", "", "", "", "")
        Assert.Equal({"Made " & Tag}, Column(dt, "Event Details"))
        Assert.Equal({"a", "U", "I" & Tag, "C"}, {dt.Rows(0)("User Name"), dt.Rows(0)("Audit Type"), dt.Rows(0)("Item Ref."), dt.Rows(0)("Event")})
        ' With only the item filter both rows match; adding "Made" as the detail filter keeps one.
        Assert.Equal(2, Audit.Get_Audit("", "01 Mar 2024", "06 Mar 2024", "", "", "", "", "I" & Tag).Rows.Count)
        Assert.Equal(1, Audit.Get_Audit("", "01 Mar 2024", "06 Mar 2024", "", "Made", "", "", "I" & Tag).Rows.Count)
        ' Only the 5 March row falls in the deleted range, so "Later" remains.
        Assert.Equal(1, Audit.Del_Audit(CStr(a), "01 Mar 2024", "05 Mar 2024", "", "", "", "", "I" & Tag))
        Assert.Equal({"Later"}, Column(Audit.Get_Audit("", "01 Mar 2024", "06 Mar 2024", "", "", "", "", "I" & Tag), "Event Details"))
    End Sub

    <Fact>
    Public Sub Forum_ThreadIsShownInReadingOrderAndDeleted()
        Dim a = NewUser("a"), art = CInt(Tag)
        ' Starting a thread with parent 0 is expected to report 2 affected rows.
        Assert.Equal(2, Audit.INSERT_MMFORUM(0, art, "Q", a, "question", 0, 1))
        Dim root = CInt(Audit.SELECT_SHOWFORUM(art, 0).Rows(0)("ID"))
        Audit.INSERT_MMFORUM(root, art, "R1", a, "", 1, 1)
        Audit.INSERT_MMFORUM(root, art, "R2", a, "", 1, 1)
        ' The listing is in reading order, so the root is row 0 and R1, inserted first, is row 1.
        Dim r1 = CInt(Audit.SELECT_SHOWFORUM(art, root).Rows(1)("ID"))
        Audit.INSERT_MMFORUM(r1, art, "R1a", a, "", 2, 1)
        ' R1a, a reply to R1, comes before R2, so the listing goes depth first.
        Assert.Equal({"Q", "R1", "R1a", "R2"}, Column(Audit.SELECT_SHOWFORUM(art, root), "TITLE"))
        Assert.Equal("R1", Audit.SELECT_GETFORUM(art, r1).Rows(0)("TITLE"))
        ' Deleting the root removes the whole thread, so no thread is listed for the article
        ' afterwards.
        Audit.DeleteForumData(art, root)
        Assert.Equal(0, Audit.SELECT_SHOWFORUM(art, 0).Rows.Count)
    End Sub

    <Fact>
    Public Sub Alerts_AreListedByTypeAndDateAndDeleted()
        Dim a = NewUser("a")
        Assert.Equal(1, Common.InsertNewAlert("7", "I", a, "table seven"))
        Common.InsertNewAlert("8", "I", a, "table eight", "2")
        Common.InsertNewAlert("9", "T", a, "table nine")
        Dim types = Alerts.GetAllAlertType(a)
        Assert.Equal({"I", "T", "0", "1"}, Column(types, "ALERT_TYPE"))
        ' The alerts come back in reverse of their insertion order.
        Assert.Equal({"9", "8", "7"}, Column(Alerts.GetAllAlertTypeDateWise(a).Tables(0), "ALERT_REF"))
        Dim dt = Alerts.GetAlterTypeDetail_TypeWise(a, "I").Tables(0)
        Assert.Equal({"table eight (version 2)", "table seven"}, Column(dt, "ALERT_DESC_VERSION"))
        Assert.Equal({"table seven"}, Column(Alerts.GetAlterTypeDetail_TypeWise(a, "I", "7").Tables(0), "ALERT_DESC_VERSION"))
        Assert.Equal(1, Alerts.DELETE_MMALERT(CInt(dt.Rows(0)("REFNUMBER"))))
        Assert.Equal(1, Alerts.GetAlterTypeDetail_TypeWise(a, "I").Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub NodalAlerts_AreTheAlertsOfTheNodeItsDocumentsAndTables()
        Dim a = NewUser("a"), n = NewNode(a), other = NewNode(a)
        ' The table is defined under node n, so its alert counts as one of n's alerts.
        Dim t = New BrateZo.PseudoTables(P, Cn).Insert_MMTableDef("T" & Tag, Nothing, "S", "N", n, 1, "M", Nothing, Nothing, Nothing, Now, Nothing, "", Nothing, "Y", Now, CStr(a), a, Nothing, Nothing, Nothing)
        Common.InsertNewAlert(CStr(t), "I", a, "table")
        Common.SMTP_INSERT_MMALERT_FOR_USER(a, "P", CStr(n), "linked", Now, "")
        Common.SMTP_INSERT_MMALERT_FOR_USER(a, "P", CStr(other), "elsewhere", Now, "")
        Assert.Equal({"P", "I", "0", "1", "2"}, Column(Alerts.GetAllAlertTypeForNodal(a, n), "ALERT_TYPE"))
        Assert.Equal({"linked"}, Column(Alerts.GetAlterTypeDetail_ForNode(a, n, "P").Tables(0), "ALERT_DESC_VERSION"))
    End Sub

    <Fact>
    Public Sub ServiceAndSmtpAlerts_AreFoundReplacedAndHandedToANewOwner()
        Dim a = NewUser("a"), b = NewUser("b")
        Common.SMTP_INSERT_MMALERT_FOR_USER(a, "D", "42", "new version", Now, "1")
        Assert.True(Common.SERVICE_RECORD_EXISTS_IN_MMALERT(a, "D", 42))
        Assert.False(Common.SERVICE_RECORD_EXISTS_IN_MMALERT(a, "T", 42))
        Assert.True(Common.SMTP_ALERT_EXISTS_FOR_USER(a, "42"))
        Dim moved = Common.Select_Alert_Information(a, "42")
        ' Changing USER_ID in the fetched table and writing it back is how ownership moves:
        ' afterwards a has no alert on "42" and b does.
        moved.Rows(0)("USER_ID") = b
        Assert.Equal(1, Common.UpdateOwnerforAlert("42", a, moved))
        Assert.False(Common.SMTP_ALERT_EXISTS_FOR_USER(a, "42"))
        Assert.True(Common.SERVICE_RECORD_EXISTS_IN_MMALERT(b, "D", 42))
    End Sub

    <Fact>
    Public Sub Watch_IsAddedReadChangedAndRemoved()
        Dim a = NewUser("a")
        Assert.False(Common.CheckDocHasWatch(a, "D", 77))
        Assert.Equal(1, Common.INSERT_MMWATCHES(a, "D", 77, "V", "E", ""))
        Assert.True(Common.CheckDocHasWatch(a, "D", 77))
        Assert.Equal(1, Common.UPDATE_MMWATCHES(a, "D", 77, "A", "E", "w@x"))
        ' The detail comes back as a reader, which Using closes after reading the one row.
        Using r = Common.GetWatchDetailForItemNo(a, "D", 77)
            Assert.True(r.Read())
            Assert.Equal({"A", "w@x"}, {r("STATUS_TO_SEND"), r("EXTERNAL_EMAIL")})
        End Using
        Assert.Equal(1, Common.DELETE_MMWATCHES(a, "D", 77))
        Assert.False(Common.CheckDocHasWatch(a, "D", 77))
    End Sub

    <Fact>
    Public Sub Service_AnnouncesAWatchedDocumentAndANodeStatusOnce()
        ' t collects the requests the SERVICE_ methods queue, so they run together in one
        ' EXECUTE_TRANS call.
        Dim a = NewUser("a"), n = NewNode(a), doc As New MM_Document.Document(P, Cn), t As New ArrayList
        Dim d = doc.INSERT_MMDOCUMENT("W" & Tag, "Watched", 2, "SPEC", "1", "syn", Now, CStr(a), Nothing, Nothing, Nothing, "N", Now, CStr(a), n, Nothing, True)
        Common.INSERT_MMWATCHES(a, "D", d, "V", "E", "")
        ' The new document is among those still waiting for the watch service.
        Assert.Contains(CStr(d), Column(doc.SERVICE_WATCH_DOC_SEL_MMDOC(), "DOC_NO"))
        Assert.Equal({CStr(a)}, Column(doc.SERVICE_WATCH_DOC_SEL_MMWATCH(d, "D"), "USER_ID"))
        doc.SERVICE_WATCH_DOC_INS_MMALERT(t, a, d, "new version", "1", "D")
        doc.SERVICE_WATCH_DOC_UPD_MMDOC(t, d)
        ' The queued alert insert and document update run as one transaction, which is expected to
        ' report 1.
        Assert.Equal(1, doc.SERVICE_WATCH_DOC_EXECUTE_TRANS(t))
        Assert.True(Common.SERVICE_RECORD_EXISTS_IN_MMALERT(a, "D", d))
        ' Once announced, the document no longer waits, so the next run would not alert again.
        Assert.DoesNotContain(CStr(d), Column(doc.SERVICE_WATCH_DOC_SEL_MMDOC(), "DOC_NO"))
        Assert.Equal(1, New MM_Nodes.Nodes(P, Cn).INS_UPD_NODE_STATUS_FOR_NODE(n, "3/1/2024", a, "on track", "A"))
        Assert.Contains(CStr(n), Column(doc.SERVICE_WATCH_NODE_SEL_NODESTAT(), "NODE_NUM"))
        ' The node step needs a fresh list, because the earlier requests were already executed.
        t = New ArrayList : doc.SERVICE_WATCH_NODE_UPD_NODESTAT(t, n)
        Assert.Equal(1, doc.SERVICE_WATCH_NODE_EXECUTE_TRANS(t))
        Assert.DoesNotContain(CStr(n), Column(doc.SERVICE_WATCH_NODE_SEL_NODESTAT(), "NODE_NUM"))
    End Sub
End Class
