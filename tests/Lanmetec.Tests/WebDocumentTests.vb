Imports System.Data
Imports Xunit

' The document jobs, over HTTP through the test site, signed in as the seeded administrator (user 1).
Public Class WebDocumentTests
    ''' <summary>
    ''' Every data-access object here is built from P and Cn, so the tests read and write the same
    ''' database that the site under test uses.
    ''' </summary>
    Private Const P As String = "SqlServer"
    ''' <summary>
    ''' When the LANMETEC_DB environment variable is set, its value replaces the local default, so
    ''' the suite can run against another server without a code change.
    ''' </summary>
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    ''' <summary>
    ''' Doc is how the tests seed document classes and read back status, stored files and review
    ''' rows straight from the database. Each assertion then checks what a page did, not what the
    ''' page shows.
    ''' </summary>
    Private ReadOnly Doc As New MM_Document.Document(P, Cn)
    ''' <summary>
    ''' Tag is six upper-case hex characters from a fresh GUID. Every user code, node name, class
    ''' code, reference and temp file name carries it, so repeated runs on a shared database don't
    ''' collide. It also means a match such as "&gt;R" &amp; Tag &amp; "&lt;" can only hit this
    ''' test's own row.
    ''' </summary>
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6).ToUpper()
    ''' <summary>
    ''' Field initialisers run in order, so Tag exists before NewUser appends it, and Author exists
    ''' before Web is given its id. As a result, every page request through Web acts as this test's
    ''' own new user.
    ''' </summary>
    Private ReadOnly Author As Integer = NewUser("AU"), Web As New Site(CStr(Author))
    ''' <summary>
    ''' ASP.NET names controls inside the master page's content placeholder with this prefix. Form
    ''' adds it, so the tests can name a field by its bare id: "btnSubmit" is posted as
    ''' "ctl00$ContentPlaceHolder1$btnSubmit".
    ''' </summary>
    Private Const C As String = "ctl00$ContentPlaceHolder1$"

    ''' <summary>A user of type C with a mail address; the tests sign in as their own users so they see only their nodes.</summary>
    Private Function NewUser(name As String) As Integer
        ' The code is the name plus Tag, so "AU" gives "AU" followed by the six Tag characters.
        ' The same code serves as the login code looked up below and as the local part of the mail
        ' address.
        Dim code = name & Tag, r As New PrivaNor.DataRequest(P)
        r.RequestCommand = "INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, USER_TYPE, EMAIL) VALUES (@c, @n, 'Y', 'C', @m)"
        r.RequestCommandType = CommandType.Text
        r.AddParameter("c", code) : r.AddParameter("n", name) : r.AddParameter("m", code & "@example.com")
        ' The row is written with plain SQL, and GRANT_GET_USERID then finds its id by code alone.
        ' That lookup relies on the code being unique, which the Tag suffix provides.
        Call New ValtaNix.SQLDataHelper With {.ConnectionString = Cn}.ExecuteNonQuery(r)
        Return New MM_CommonFunctions.CommonFunctions(P, Cn).GRANT_GET_USERID(code)
    End Function

    Private Function NewNode() As Integer
        ' The node is inserted with Author in both user arguments, and its new identity is
        ' returned. Documents created later are filed under it through drpDocumentNode, or through
        ' Nval on DocumentProperties.
        Return New MM_Nodes.Nodes(P, Cn).INSERT_MMNODES_GET_IDENTITY("Node" & Tag, "PRJ", "syn", "A", Now, Author, Author, Nothing, Nothing)
    End Function

    ''' <summary>A document class of type 10 (text files), code "D" + Tag.</summary>
    Private Function NewClass() As String
        ' The code is returned rather than an id because the pages pick a class by its code, for
        ' example through drpDocumentClass and drpDocClass.
        Doc.INSERT_MMDOCUMENTCLASS("D" & Tag, "Class " & Tag, "Y", Now, "1", "10")
        Return "D" & Tag
    End Function

    Private Function TextFile(name As String, text As String) As String
        ' The Tag prefix keeps temp files of different tests apart. The resulting name is also the
        ' uploaded file name, which some tests look for in the page afterwards.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Tag & name)
        IO.File.WriteAllText(path, text)
        Return path
    End Function

    ''' <summary>Calls an AjaxMethod of a page class as its browser proxy does (ajaxpro/Type,App.ashx); gives back the JSON answer.</summary>
    Private Shared Function Ajax(web As Site, type As String, method As String, json As String) As String
        ' The request carries the test user's id in X-Test-User and replays the Site's cookies for
        ' the base URL. This way the AjaxPro call runs in the same session as the page the test
        ' opened. X-AjaxPro-Method names the method, and the JSON body holds its arguments.
        Dim w As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
        w.Headers("X-Test-User") = web.User
        w.Headers("Cookie") = web.Cookies.GetCookieHeader(New Uri(Site.BaseUrl))
        w.Headers("X-AjaxPro-Method") = method
        ' For example, type "Document_DocumentReviewApproval" posts to
        ' ajaxpro/Document_DocumentReviewApproval,App.ashx under the site's base URL, and the JSON
        ' answer comes back as a string.
        Return w.UploadString(Site.BaseUrl & "ajaxpro/" & type & ",App.ashx", json)
    End Function

    ''' <summary>A 1x1 GIF image.</summary>
    Private Function ImageFile() As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Tag & "dot.gif")
        ' The bytes are written raw so that the upload is a real image, not text. Tests use it as
        ' a file of another type than a text class expects, and as a reviewer's commented copy.
        IO.File.WriteAllBytes(path, Convert.FromBase64String("R0lGODlhAQABAIAAAAAAAP///yH5BAEAAAAALAAAAAABAAEAAAICRAEAOw=="))
        Return path
    End Function

    ''' <summary>
    ''' With action "R", the JSON sends Review true and Approve false; "A" gives the reverse, and
    ''' anything else sends both false. The reviewer's code fills both the code and the name. Tests
    ''' call this after the review page has loaded and before its btnSave post, using the same
    ''' session cookies.
    ''' </summary>
    Private Function AssignReviewer(no As Integer, code As String, action As String) As String
        Return Ajax(Web, "Document_DocumentReviewApproval", "DrawAjaxGrid", "{""ReviewerCode"":""" & code & """,""ReviewerName"":""" & code &
            """,""Active"":"""",""Review"":" & (action = "R").ToString().ToLower() & ",""Approve"":" & (action = "A").ToString().ToLower() & ",""Status"":""Pending""}")
    End Function

    ''' <summary>Clicks the image button of this id in the grid row of the document whose reference is given.</summary>
    Private Function ClickInRow(ref As String, id As String) As String
        ' Singleline lets "." cross line breaks, and the lazy ".*?" stops at the first </tr>. The
        ' match therefore runs from the cell whose text is exactly ref to the end of that grid row
        ' only.
        Dim row = Text.RegularExpressions.Regex.Match(Web.Html, ">" & ref & "<.*?</tr>", Text.RegularExpressions.RegexOptions.Singleline).Value
        ' Inside that row, the posted name of the control whose id ends in "$" & id is captured.
        ' If no row or control matches, name is empty and the post below clicks nothing.
        Dim name = Text.RegularExpressions.Regex.Match(row, "name=""([^""]*\$" & id & ")""").Groups(1).Value
        ' Posting name.x and name.y is how a browser submits a click on an image button, so
        ' WebForms raises that button's Click handler.
        Return Web.Post(New Dictionary(Of String, String) From {{name & ".x", "1"}, {name & ".y", "1"}})
    End Function

    ''' <summary>
    ''' The arguments come as alternating id and value pairs: Form("btnSave", "Save") gives one
    ''' entry keyed C &amp; "btnSave". A repeated id keeps its last value, and an odd count makes
    ''' kv(i + 1) throw an IndexOutOfRangeException.
    ''' </summary>
    Private Shared Function Form(ParamArray kv As String()) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For i = 0 To kv.Length - 1 Step 2
            d(C & kv(i)) = kv(i + 1)
        Next
        Return d
    End Function

    ''' <summary>Creates a document on DocumentProperties and checks it in with its first file; gives its number.</summary>
    Private Function CreateAndCheckIn(node As Integer, cls As String, ref As String, file As String, Optional action As String = "1") As Integer
        ' The page is opened for the node before posting, so the post below goes back to a form
        ' the site has already served in this session.
        Web.Get("Document/DocumentProperties.aspx?Nval=" & node)
        ' btnCheckIn saves the new document's properties and moves on to the check-in page. That
        ' page's URL carries the new DOC_NO, which is read on the next line.
        Web.Post(Form("drpDocumentNode", CStr(node), "drpDocumentClass", cls, "drpDocumentType", "10", "txtDocumentReference", ref,
                   "txtDocumentDescription", "Desc " & ref, "txtDocumentVersion", "1.0", "btnCheckIn", "Check In"))
        ' If the URL holds no DOC_NO, the match is empty and CInt("") throws, so the test fails
        ' here rather than at a later, less clear assertion.
        Dim no = CInt(Text.RegularExpressions.Regex.Match(Web.Url, "DOC_NO=(\d+)").Groups(1).Value)
        ' The check-in posts version 1.1 with the file under the FileUpd field. The tests show
        ' that next action "1" leaves the document checked in, "2" leaves it checked out, "3"
        ' opens the review page for approval, and "4" goes on to review. The review tests rely on
        ' this 1.1 version.
        Web.Post(Form("txtDocumentVersion", "1.1", "drpNextAction", action, "btnSubmit", "Submit"), files:=New Dictionary(Of String, String) From {{C & "FileUpd", file}})
        Return no
    End Function

    <Fact>
    Public Sub DocumentProperties_CreatesTheDocumentAndCheckInStoresItsFile()
        Dim node = NewNode(), cls = NewClass(), file = TextFile("spec.txt", "first text " & Tag)
        Dim no = CreateAndCheckIn(node, cls, "R" & Tag, file)
        ' After a plain check-in, the site returns to the properties page by RefNo, status "I"
        ' marks the document as checked in, and the stored blob must be byte-for-byte the uploaded
        ' file.
        Assert.Contains("DocumentProperties.aspx?RefNo=" & no, Web.Url)
        Assert.Equal("I", Doc.Select_Document_Status(no))
        Assert.Equal(IO.File.ReadAllBytes(file), CType(Doc.GET_DOC_BLOB(no).Rows(0)("DOC_BLOB"), Byte()))
    End Sub
    <Fact>
    Public Sub CheckIn_OfADocumentOfTypeMindMap_StoresItsFile()
        ' This class is created with type "9" instead of the type "10" used by NewClass. The same
        ' check-in path must still store the text file unchanged.
        Doc.INSERT_MMDOCUMENTCLASS("N" & Tag, "Maps " & Tag, "Y", Now, "1", "9")
        Dim file = TextFile("map.txt", "mind map " & Tag), no = CreateAndCheckIn(NewNode(), "N" & Tag, "N" & Tag, file)
        Assert.Equal("I", Doc.Select_Document_Status(no))
        Assert.Equal(IO.File.ReadAllBytes(file), CType(Doc.GET_DOC_BLOB(no).Rows(0)("DOC_BLOB"), Byte()))
    End Sub

    <Fact>
    Public Sub CheckOutAndCheckInAgain_KeepsTheOldVersionInHistoryForDownload()
        Dim node = NewNode(), first = TextFile("a.txt", "version one " & Tag), second = TextFile("b.txt", "version two " & Tag)
        Dim no = CreateAndCheckIn(node, NewClass(), "H" & Tag, first)
        ' A download with DOC_CHECK_OUT=Y returns the current file and also checks the document
        ' out, so the next assertion sees status "O".
        Web.Get("Document/DocumentTempalteDownload.aspx?DOC_NO=" & no & "&DOC_CHECK_OUT=Y&CallerPage=DocProp")
        Assert.Equal(IO.File.ReadAllBytes(first), Web.Bytes)
        Assert.Equal("O", Doc.Select_Document_Status(no))
        Web.Get("Document/DocumentCheckIn.aspx?DOC_NO=" & no & "&CallerPage=DocProp")
        ' Checking in 1.2 over the checked-out document moves it back to "I" and pushes 1.1 into
        ' the history.
        Web.Post(Form("txtDocumentVersion", "1.2", "drpNextAction", "1", "btnSubmit", "Submit"), files:=New Dictionary(Of String, String) From {{C & "FileUpd", second}})
        Assert.Equal("I", Doc.Select_Document_Status(no))
        Web.Post(Form("btnSeePreviousVersions", "See Previous Versions"))
        Assert.Contains("Document/DocumentHistory.aspx?DOCNO=" & no, Web.Url)
        ' The history page writes its links HTML-encoded, which is why the assertion expects
        ' "&amp;" and the link is decoded before it is followed.
        Dim link = Text.RegularExpressions.Regex.Match(Web.Html, "href=""(\./DocumentTempalteDownload[^""]*)""").Groups(1).Value
        Assert.Contains("VERSION=1.1&amp;DOCPROPDOCHIST=Y", link)
        Web.Get("Document/" & Net.WebUtility.HtmlDecode(link))
        Assert.Equal(IO.File.ReadAllBytes(first), Web.Bytes)
        ' DocPropDownload=Y serves the latest version, which is now the second file, while the
        ' history link above served the first.
        Web.Get("Document/DocumentTempalteDownload.aspx?DOC_NO=" & no & "&DocPropDownload=Y")
        Assert.Equal(IO.File.ReadAllBytes(second), Web.Bytes)
        Web.Get("Document/DocumentTempalteDownload.aspx?DOC_NO=" & no & "&DOC_CHECK_OUT=Y&CallerPage=DocProp")
        Web.Get("Document/DocumentCheckIn.aspx?DOC_NO=" & no & "&CallerPage=DocProp")
        ' After another check-out, a check-in that reuses version 1.1 is refused because 1.1
        ' already exists in the history.
        Web.Post(Form("txtDocumentVersion", "1.1", "drpNextAction", "3", "btnSubmit", "Submit"), files:=New Dictionary(Of String, String) From {{C & "FileUpd", second}})
        Assert.Contains("Document version 1.1 already exists", Web.Html)
    End Sub

    <Fact>
    Public Sub LeaveCheckedOut_KeepsTheFileForDownloadAndForTheHistoryAfterTheNextCheckIn()
        Dim first = TextFile("k.txt", "left out " & Tag), second = TextFile("l.txt", "back in " & Tag)
        ' Action "2" stores the first file but leaves the document checked out. The download below
        ' must still give that file back.
        Dim no = CreateAndCheckIn(NewNode(), NewClass(), "K" & Tag, first, "2")
        Web.Get("Document/DocumentTempalteDownload.aspx?DOC_NO=" & no & "&DocPropDownload=Y")
        Assert.Equal(IO.File.ReadAllBytes(first), Web.Bytes)
        Web.Get("Document/DocumentCheckIn.aspx?DOC_NO=" & no & "&CallerPage=DocProp")
        ' leaving checked out a file whose name is too long for this machine's file system shows the error
        Web.Post(Form("txtDocumentVersion", "1.2", "drpNextAction", "2", "btnSubmit", "Submit"), files:=New Dictionary(Of String, String) From {{C & "FileUpd", second}}, fileName:=New String(ChrW(&H6587), 90) & ".txt")
        Assert.Contains("is too long", Web.Html)
        ' The same check-in with a normal file name then goes through, with action "1".
        Web.Post(Form("txtDocumentVersion", "1.2", "drpNextAction", "1", "btnSubmit", "Submit"), files:=New Dictionary(Of String, String) From {{C & "FileUpd", second}})
        ' The history link for 1.1 must return the file that was stored while the document was
        ' left checked out.
        Web.Get("Document/DocumentTempalteDownload.aspx?DOC_NO=" & no & "&VERSION=1.1&DOCPROPDOCHIST=Y")
        Assert.Equal(IO.File.ReadAllBytes(first), Web.Bytes)
    End Sub

    <Fact>
    Public Sub SubmitForApproval_AssignsTheApproverWhoApprovesOnTheReviewPage()
        Dim approver = NewUser("AP"), code = "AP" & Tag
        Dim no = CreateAndCheckIn(NewNode(), NewClass(), "A" & Tag, TextFile("c.txt", "to approve"), "3")
        ' Action "3" sends the author straight to the review page in approval mode, and that page
        ' lists the new reference.
        Assert.Contains("DocumentReviewApproval.aspx?DOC_No=" & no & "&Action=A", Web.Url)
        Assert.Contains(">A" & Tag & "<", Web.Html)
        Assert.Contains(code, AssignReviewer(no, code, "A"))
        ' Saving with action "A" and 3 days starts the approval. The document becomes "A", and the
        ' approver's review row is pending, with APPROVE set.
        Web.Post(Form("drpAction", "A", "txtDaysForAction", "3", "btnSave", "Save"))
        Assert.Equal("A", Doc.Select_Document_Status(no))
        Dim row = Doc.SEL_DOCREVIEW_FOR_DOC(no).Tables(0).Rows(0)
        ' The values are compared as strings, so a bit column reads "True" whatever its database
        ' type.
        Assert.Equal({code, "True", "Pending"}, {row("USER_CODE").ToString(), row("APPROVE").ToString(), row("STATUS").ToString()})
        Doc.SERVICE_WATCH_DOC_INS_MMALERT(approver, no, "Document needs your APPROVAL", "1.1", "A")   ' the service's alert
        ' The reviewer gets a session of its own, and access is the full posted name of the
        ' document-access dropdown in the NodalDisplayArea control.
        Dim reviewer As New Site(CStr(approver)), access = "ctl00$ContentPlaceHolder1$NodalDisplayArea$drpDocumentAccess"
        reviewer.Get("MyDoc.aspx?FEV=DOC")
        ' The dropdown is posted with itself as the event target, as its auto-postback would.
        ' Value "-4" then lists the document awaiting this user.
        reviewer.Post(New Dictionary(Of String, String) From {{access, "-4"}}, access)
        Assert.Contains(">A" & Tag & "<", reviewer.Html)
        reviewer.Get("Document/DocumentRejectionApproval.aspx?DOC_NO=" & no & "&MODE_TYPE=A")
        Assert.Contains(">A" & Tag & "<", reviewer.Html)
        reviewer.Post(Form("drpAction", "A", "btnSave", "Save"))
        ' Approving on the rejection/approval page turns the review row to "Approved" and removes
        ' the service's approval alert for this user.
        Assert.Equal("Approved", Doc.SEL_DOCREVIEW_FOR_DOC(no).Tables(0).Rows(0)("STATUS"))
        Assert.False(Doc.ALERT_EXISTS_FOR_DOC_REVIEW(approver, no, "A"))
    End Sub

    <Fact>
    Public Sub ReviewerRejectsWithCommentsAndACommentedCopy_TheAuthorReadsBoth()
        Dim reviewerId = NewUser("RV"), image = ImageFile()
        ' Action "4" leads to review rather than approval, so the reviewer is assigned with "R",
        ' and saving with drpAction "R" sets the document to "R".
        Dim no = CreateAndCheckIn(NewNode(), NewClass(), "J" & Tag, TextFile("d.txt", "to review"), "4")
        Assert.Contains("RV" & Tag, AssignReviewer(no, "RV" & Tag, "R"))
        Web.Post(Form("drpAction", "R", "txtDaysForAction", "2", "btnSave", "Save"))
        Assert.Equal("R", Doc.Select_Document_Status(no))
        Dim rv As New Site(CStr(reviewerId))
        rv.Get("Document/DocumentRejectionApproval.aspx?DOC_NO=" & no & "&MODE_TYPE=A")
        ' The JSON adds a new comment row for version 1.1: page/section "p2", type "T", status
        ' "P", with the tagged text. The grid returned in the answer must include that text.
        Assert.Contains("typo " & Tag, Ajax(rv, "Document_DocumentRejectionApproval", "DrawAjaxGrid", "{""DocNo"":""" & no & """,""UserId"":""" & reviewerId &
            """,""Version"":""1.1"",""NewRowCommentNo"":"""",""NewRowPageTaskSection"":""p2"",""NewRowType"":""T"",""NewRowReviewComment"":""typo " & Tag &
            """,""NewRowStatus"":""P"",""NewRowResponseBy"":"""",""NewRowAcceptRejectChange"":"""",""GridModeType"":""A""}"))
        ' Saving with "R" and an uploaded image stores the image as this reviewer's commented copy
        ' of 1.1. The review row then reads "Comments Returned".
        rv.Post(Form("drpAction", "R", "btnSave", "Save"), files:=New Dictionary(Of String, String) From {{C & "FileUpd", image}})
        Assert.Equal("Comments Returned", Doc.SEL_DOCREVIEW_FOR_DOC(no).Tables(0).Rows(0)("STATUS"))
        Assert.Equal(IO.File.ReadAllBytes(image), CType(Doc.SELECT_DOC_REVIEW_BLOB(no, "1.1", CStr(reviewerId)).Rows(0)("DOC_BLOB"), Byte()))
        ' The author opens the same page in mode "C" and sees the reviewer's comment. The author
        ' can then list the copy by its temp file name and download its exact bytes.
        Web.Get("Document/DocumentRejectionApproval.aspx?DOC_NO=" & no & "&MODE_TYPE=C")
        Assert.Contains("typo " & Tag, Web.Html)
        Web.Get("Document/UploadedDocumentReview.aspx?DOC_NO=" & no & "&USER_ID=" & reviewerId & "&VERSION=1.1")
        Assert.Contains(Tag & "dot.gif", Web.Html)
        Web.Get("Document/DocumentTempalteDownload.aspx?DOC_NO=" & no & "&DownloadFor=Y&VERSION=1.1&USER_ID=" & reviewerId)
        Assert.Equal(IO.File.ReadAllBytes(image), Web.Bytes)
        Dim other As New Site(CStr(NewUser("RO")))   ' neither the reviewer nor the author: no copy listed or downloaded
        Assert.DoesNotContain(Tag & "dot.gif", other.Get("Document/UploadedDocumentReview.aspx?DOC_NO=" & no & "&USER_ID=" & reviewerId & "&VERSION=1.1"))
        other.Get("Document/DocumentTempalteDownload.aspx?DOC_NO=" & no & "&DownloadFor=Y&VERSION=1.1&USER_ID=" & reviewerId)
        ' Whatever the page sends back to this outsider, it must not be the image bytes.
        Assert.NotEqual(IO.File.ReadAllBytes(image), other.Bytes)
    End Sub

    <Fact>
    Public Sub ReviewersApproveAndDeferTheRequestThatTheServiceGaveThem()
        Dim ids = {NewUser("RA"), NewUser("RD")}
        Dim no = CreateAndCheckIn(NewNode(), NewClass(), "W" & Tag, TextFile("w.txt", "to review"), "4")
        ' Both reviewers are assigned before the single Save, so one review request covers two
        ' rows.
        AssignReviewer(no, "RA" & Tag, "R") : AssignReviewer(no, "RD" & Tag, "R")
        Web.Post(Form("drpAction", "R", "txtDaysForAction", "2", "btnSave", "Save"))
        For i = 0 To 1
            Doc.SERVICE_WATCH_DOC_INS_MMALERT(ids(i), no, "Document needs your REVIEW", "1.1", "R")   ' the service's alert
        Next
        Using rv As New Browser(CStr(ids(0)))   ' the first reviewer approves in the browser, the second defers over HTTP
            rv.Open("Document/DocumentRejectionApproval.aspx?DOC_NO=" & no & "&MODE_TYPE=A")
            rv.Find("drpAction").FindElement(OpenQA.Selenium.By.CssSelector("option[value='A']")).Click()
            rv.ClickAndWait(rv.Find("btnSave"))
            ' Neither a script error nor any alert or confirm dialog may appear during the browser
            ' approval.
            Assert.Empty(rv.Errors.Concat(rv.Dialogs))
        End Using
        Dim rd As New Site(CStr(ids(1)))
        rd.Get("Document/DocumentRejectionApproval.aspx?DOC_NO=" & no & "&MODE_TYPE=A")
        rd.Post(Form("drpAction", "D", "btnSave", "Save"))
        ' The rows are asserted in assignment order, RA first and then RD, with one approved and
        ' one deferred.
        Assert.Equal({"Approved", "Deferred"}, Doc.SEL_DOCREVIEW_FOR_DOC(no).Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r("STATUS").ToString()))
        Dim common As New MM_CommonFunctions.CommonFunctions(P, Cn)
        ' Each reviewer's service alert of type "R" for this document must be gone once that
        ' reviewer has answered.
        Assert.Equal({False, False}, ids.Select(Function(i) common.SERVICE_RECORD_EXISTS_IN_MMALERT(i, "R", no)))
    End Sub

    <Fact>
    Public Sub AuthorsAnswer_RemovesTheCommentsReturnedAlertThatTheServiceGaveHim()
        ' The default action "1" checks the document in without a review, so only the service
        ' alert below links the author to it.
        Dim no = CreateAndCheckIn(NewNode(), NewClass(), "V" & Tag, TextFile("v.txt", "commented"))
        Doc.SERVICE_WATCH_DOC_INS_MMALERT(Author, no, "Comments returned on latest version of document", "1.1", "C")   ' the service's alert
        Web.Get("Document/DocumentRejectionApproval.aspx?DOC_NO=" & no & "&MODE_TYPE=C")
        ' A bare Save on the page in mode "C" is the author's answer, and it must clear the "C"
        ' alert.
        Web.Post(Form("btnSave", "Save"))
        Assert.False(New MM_CommonFunctions.CommonFunctions(P, Cn).SERVICE_RECORD_EXISTS_IN_MMALERT(Author, "C", no))
    End Sub

    <Fact>
    Public Sub ReviewPage_OffersRejectedCommentsWithTheCodeOfARejectedComment()
        Dim no = CreateAndCheckIn(NewNode(), NewClass(), "Z" & Tag, TextFile("z.txt", "commented"))
        Dim rv As New Site(CStr(NewUser("RC")))
        rv.Get("Document/DocumentRejectionApproval.aspx?DOC_NO=" & no & "&MODE_TYPE=A")
        ' The regex takes the new-row status dropdown from its name to the first </select>. The
        ' option check then looks only inside that list.
        Dim list = Text.RegularExpressions.Regex.Match(rv.Html, "drpNewRowStatus.*?</select>", Text.RegularExpressions.RegexOptions.Singleline).Value
        Assert.Contains("<option value=""R"">Rejected</option>", list)
    End Sub

    <Fact>
    Public Sub ClassTemplate_IsUploadedListedAndGivesNewReferencesAndTheTemplateFile()
        Dim node = NewNode(), cls = NewClass(), template = TextFile("tpl.txt", "template " & Tag)
        Web.Get("Document/AddNewDocumentClassTemplate.aspx")
        ' The reference pattern ends in "???"; the first new reference made from it replaces these
        ' with a counter, which becomes "001".
        Web.Post(Form("drpNode", CStr(node), "drpDocClass", cls, "txtDocumentRef", "T" & Tag & "-???", "btnSave", "Save"),
                 files:=New Dictionary(Of String, String) From {{C & "FileUpd", template}})
        Assert.EndsWith("Document/ListDocumentClassTemplate.aspx", Web.Url)
        ' Posting drpForNode as its own event target lists the templates of that node, and the
        ' list must show the pattern just saved.
        Web.Post(Form("drpForNode", CStr(node)), C & "drpForNode")
        Assert.Contains("T" & Tag & "-???", Web.Html)
        Web.Get("Document/DocumentProperties.aspx?Nval=" & node)
        Web.Post(Form("drpDocumentNode", CStr(node), "drpDocumentClass", cls, "btnNewDocumentReference", "New"))
        ' btnNewRequestReference fills the reference box from the class template: "T" & Tag &
        ' "-???" gives "T" & Tag & "-001".
        Assert.Contains("value=""T" & Tag & "-001""", Web.Html)
        Web.Post(Form("btnDownLoadTemplate", "Download Template"))
        Assert.Equal(IO.File.ReadAllBytes(template), Web.Bytes)
    End Sub

    <Fact>
    Public Sub ClassTemplate_ShowsTheUploadedFileNameAsWritten_AndKeepsItOnASave()
        ' The file name contains markup, so the page must encode it when shown, and a save must
        ' keep it unchanged.
        Dim node = NewNode(), cls = NewClass(), name = Tag & "<b>tpl.txt"
        Web.Get("Document/AddNewDocumentClassTemplate.aspx")
        Web.Post(Form("drpNode", CStr(node), "drpDocClass", cls, "txtDocumentRef", "T" & Tag & "-???", "btnSave", "Save"),
                 files:=New Dictionary(Of String, String) From {{C & "FileUpd", TextFile("<b>tpl.txt", "template")}})
        Web.Get("Document/AddNewDocumentClassTemplate.aspx?NodeNum=" & node & "&DocClass=" & cls)
        ' The name is shown HTML-encoded, as text and not as a tag.
        Assert.Contains(">" & Tag & "&lt;b&gt;tpl.txt<", Web.Html)
        Web.Post(Form("btnSave", "Save"))
        ' Saving the template again stores the raw name, not the encoded one. QueryText returns
        ' the single value.
        Assert.Equal(name, QueryText("SELECT TEMPLATE_NAME FROM MMNODECLASS WHERE NODE_NUM = @p0", node))
        Dim noNodes As New Site(CStr(NewUser("NN")))
        noNodes.Get("Document/AddNewDocumentClassTemplate.aspx?NodeNum=" & node & "&DocClass=" & cls)
        noNodes.Post(Form("btnSave", "Save"))
        ' A user who owns no nodes gets the error page when saving the same template.
        Assert.Contains("Error occured while processing your request", noNodes.Html)
    End Sub

    <Fact>
    Public Sub MyDocuments_ListsTheDocumentCheckedOutToMeAndChecksItIn()
        Dim ref = "M" & Tag, no = CreateAndCheckIn(NewNode(), NewClass(), ref, TextFile("e.txt", "mine"))
        ' Checking out from Home puts the document on the author's My Documents list.
        Web.Get("Document/DocumentTempalteDownload.aspx?DOC_NO=" & no & "&DOC_CHECK_OUT=Y&CallerPage=Home")
        Web.Get("MyDoc.aspx?FEV=DOC")
        Assert.Contains(">" & ref & "<", Web.Html)
        ClickInRow(ref, "MMCheckInImg")
        ' The row's check-in image leads to the check-in page with FEV=MyDoc and CallerPage=MyDoc.
        ' After the submit, that page returns to MyDoc.aspx?FEV=ACT instead of the properties
        ' page.
        Assert.Contains("Document/DocumentCheckIn.aspx?FEV=MyDoc&DOC_NO=" & no & "&CallerPage=MyDoc", Web.Url)
        Web.Post(Form("txtDocumentVersion", "2.0", "drpNextAction", "1", "btnSubmit", "Submit"), files:=New Dictionary(Of String, String) From {{C & "FileUpd", TextFile("f.txt", "mine 2")}})
        Assert.Contains("MyDoc.aspx?FEV=ACT", Web.Url)
        Assert.Equal("I", Doc.Select_Document_Status(no))
        ' After the check-in, the reference is no longer on the list the author lands on.
        Assert.DoesNotContain(">" & ref & "<", Web.Html)
    End Sub

    <Fact>
    Public Sub NodalDocuments_ListTheNodesDocumentsAndHideTheOnesTicked()
        ' N is the name prefix of the Documents1 user control inside the content placeholder.
        Dim node = NewNode(), cls = NewClass(), N = "ctl00$ContentPlaceHolder1$Documents1$"
        Dim hide = CreateAndCheckIn(node, cls, "X" & Tag, TextFile("g.txt", "one")), keep = CreateAndCheckIn(node, cls, "Y" & Tag, TextFile("h.txt", "two"))
        Web.Get("MaxNodalDoc.aspx?FEV=DOC&Nodal_ID=" & node)
        Assert.Contains(">X" & Tag & "<", Web.Html)
        Assert.Contains(">Y" & Tag & "<", Web.Html)
        ' Posting chkOption as its own event target turns on the per-row tick boxes, whose names
        ' end in $MMDocChk.
        Web.Post(New Dictionary(Of String, String) From {{N & "chkOption", "on"}}, N & "chkOption")
        Assert.Contains("$MMDocChk", Web.Html)
        Ajax(Web, "Nodal_Display_Documents", "AddDeleteDocNoOnCheckedChanged", "{""DocNo"":""" & hide & """}")   ' as the tick's script does
        ' Status "H" is applied only to the document ticked through the AJAX call. The hidden one
        ' leaves the list, while the other stays "I" and listed.
        Web.Post(New Dictionary(Of String, String) From {{N & "UpdateStatus", "Y"}, {N & "drpStatus", "H"}, {N & "btnUpdateDocument", "Update Document"}})
        Assert.Equal({"H", "I"}, {Doc.Select_Document_Status(hide), Doc.Select_Document_Status(keep)})
        Assert.DoesNotContain(">X" & Tag & "<", Web.Html)
        Assert.Contains(">Y" & Tag & "<", Web.Html)
    End Sub

    <Fact>
    Public Sub NodalDocuments_InABrowser_AreMaximisedAndRestored()
        Dim node = NewNode()
        Using b As New Browser(CStr(Author))
            b.Open("NodalDisplay.aspx?Nodal_ID=" & node)
            ' The maximise image opens MaxNodalDoc for the same node, and the restore image
            ' returns to NodalDisplay.
            b.ClickAndWait(b.Find("DataMaxImage"))
            Assert.EndsWith("/MaxNodalDoc.aspx?FEV=DOC&Nodal_ID=" & node, b.Driver.Url)
            b.ClickAndWait(b.Driver.FindElement(OpenQA.Selenium.By.CssSelector("img[alt='Click to restore']")))
            Assert.EndsWith("/NodalDisplay.aspx?Nodal_ID=" & node, b.Driver.Url)
            Assert.DoesNotContain("16"">", b.Text)
            Assert.Empty(b.Errors)
        End Using
    End Sub

    <Fact>
    Public Sub DocumentProperties_SavesANewDocumentEditsItAndDeletesIt()
        Dim node = NewNode(), cls = NewClass(), ref = "S" & Tag
        Web.Get("Document/DocumentProperties.aspx?Nval=" & node)
        Web.Post(Form("drpDocumentNode", CStr(node), "drpDocumentClass", cls, "drpDocumentType", "10", "txtDocumentReference", ref,
                   "txtDocumentDescription", "First", "txtDocumentVersion", "0.1", "btnSaveDocumentProperties", "Save"))
        ' Saving without a check-in leaves no number in the URL, so the new document is found
        ' among those the author created. The filter uses DataTable.Select syntax on DOC_REF.
        Dim no = CInt(Doc.Select_Document_Created_By_Me(CStr(Author)).Select("DOC_REF = '" & ref & "'")(0)("DOC_NO"))
        ' A document saved this way but never checked in has status "N".
        Assert.Equal("N", Doc.Select_Document_Status(no))
        Web.Get("Document/DocumentProperties.aspx?RefNo=" & no)
        Assert.Contains("value=""First""", Web.Html)
        Web.Post(Form("txtDocumentDescription", "Second", "btnSaveDocumentProperties", "Save"))
        Assert.Equal("Second", Doc.GetDocumentDetailForDoc(no).Rows(0)("DOC_DESC"))
        Web.Get("Document/DocumentProperties.aspx?RefNo=" & no)
        ' Delete removes the document, so its detail query returns no rows.
        Web.Post(Form("BtnDelete", "Delete"))
        Assert.Equal(0, Doc.GetDocumentDetailForDoc(no).Rows.Count)
    End Sub

    <Fact>
    Public Sub DocumentProperties_SavingANewDocument_AuditsItUnderItsOwnNumber()
        Dim node = NewNode(), ref = "F" & Tag
        Web.Get("Document/DocumentProperties.aspx?Nval=" & node)
        Web.Post(Form("drpDocumentNode", CStr(node), "drpDocumentClass", NewClass(), "drpDocumentType", "10", "txtDocumentReference", ref,
                   "txtDocumentDescription", "New", "txtDocumentVersion", "0.1", "btnSaveDocumentProperties", "Save"))
        Dim no = Doc.Select_Document_Created_By_Me(CStr(Author)).Select("DOC_REF = '" & ref & "'")(0)("DOC_NO")
        ' QueryText joins the row's columns with commas. The first column is ITEM_REF, the
        ' document number, and the second is the audit text with the number, reference,
        ' description and version.
        Assert.Equal(no & "," & "Document " & no & " (Ref: " & ref & ") created - Description = New, Version = 0.1",
                     QueryText("SELECT ITEM_REF, DESCRIPTION FROM MMAUDIT WHERE DESCRIPTION LIKE @p0", "%(Ref: " & ref & ")%"))
    End Sub

    <Fact>
    Public Sub DocumentRules_RefuseAnEmptyDescriptionATakenReferenceAFileOfAnotherTypeAndNoFile()
        Dim node = NewNode(), cls = NewClass(), ref = "E" & Tag
        Dim no = CreateAndCheckIn(node, cls, ref, TextFile("i.txt", "kept"))
        Web.Get("Document/DocumentProperties.aspx?Nval=" & node)
        ' An empty description is refused before the reference is checked.
        Web.Post(Form("drpDocumentNode", CStr(node), "drpDocumentClass", cls, "txtDocumentReference", "E2" & Tag, "txtDocumentDescription", "", "btnSaveDocumentProperties", "Save"))
        Assert.Contains("Enter document description", Web.Html)
        ' The same form is posted again with the reference already in use and a description; this
        ' is refused as a duplicate.
        Web.Post(Form("txtDocumentReference", ref, "txtDocumentDescription", "Again", "btnSaveDocumentProperties", "Save"))
        Assert.Contains("ERROR: Document " & ref & " already exists", Web.Html)
        Web.Get("Document/DocumentCheckIn.aspx?DOC_NO=" & no & "&CallerPage=DocProp")
        ' A GIF for a text class only gets the type warning, and a submit without a file asks for
        ' one. Neither changes the stored version, which stays 1.1.
        Web.Post(Form("txtDocumentVersion", "1.5", "btnSubmit", "Submit"), files:=New Dictionary(Of String, String) From {{C & "FileUpd", ImageFile()}})
        Assert.Contains("WARNING: File selected is a different type than the catalogue assumes.", Web.Html)
        Web.Post(Form("txtDocumentVersion", "1.5", "btnSubmit", "Submit"))
        Assert.Contains("Please select the document to be checked in", Web.Html)
        Assert.Equal("1.1", Doc.GetDocumentDetailForDoc(no).Rows(0)("VERSION"))
        ' The author is new in this test, so exactly one document means none of the refused posts
        ' created another.
        Assert.Equal(1, Doc.Select_Document_Created_By_Me(CStr(Author)).Rows.Count)
    End Sub

    <Fact>
    Public Sub MyDocuments_MovesTheTickedDocumentToAnotherNodeAndAsksForATickFirst()
        Dim n1 = NewNode(), n2 = NewNode(), cls = NewClass(), N = "ctl00$ContentPlaceHolder1$NodalDisplayArea$"
        ' The two documents are inserted directly in node n1 with status "N". They are kept in the
        ' order P then Q, so docs(0) is P.
        Dim docs = {"P", "Q"}.Select(Function(r) Doc.INSERT_MMDOCUMENT(r & Tag, "Doc " & r, 10, cls, "1", "", Now, CStr(Author), Nothing, Nothing, Nothing,
                                                                      "N", Now, CStr(Author), n1, Nothing, True)).ToArray()
        Web.Get("MyDoc.aspx?FEV=DOC")
        Web.Post(New Dictionary(Of String, String) From {{N & "drpDocumentAccess", "-2"}}, N & "drpDocumentAccess")
        ' Posting chkOption as its own event target turns the tick boxes on, and the list shows Q.
        Web.Post(New Dictionary(Of String, String) From {{N & "chkOption", "on"}}, N & "chkOption")
        Assert.Contains(">Q" & Tag & "<", Web.Html)
        ' A move with nothing ticked is refused with the status-update message.
        Web.Post(New Dictionary(Of String, String) From {{N & "drpOwningNode", CStr(n2)}, {N & "btnUpdateDocument", "Update Document"}})
        Assert.Contains("Select document for status update", Web.Html)
        Ajax(Web, "Controls_Documents", "AddDeleteDocNoOnCheckedChanged", "{""DocNo"":""" & docs(0) & """,""DocAccess"":""-2""}")   ' as the tick's script does
        Web.Post(New Dictionary(Of String, String) From {{N & "UpdateStatus", "Y"}, {N & "drpOwningNode", CStr(n2)}, {N & "btnUpdateDocument", "Update Document"}})
        Dim common As New MM_CommonFunctions.CommonFunctions(P, Cn)
        ' Only the ticked document P moves to n2; Q stays in n1.
        Assert.Equal({n2, n1}, docs.Select(Function(d) common.GET_NODENO_FOR_DOC(d)).ToArray())
    End Sub

    <Fact>
    Public Sub DocumentClass_IsCreatedListedEditedAndRefusedTwiceOrWithoutDescription()
        Dim code = "C" & Tag
        Using b As New Browser(CStr(Author))
            b.Open("Document/ListDocumentClass.aspx")
            b.ClickAndWait(b.Driver.FindElement(OpenQA.Selenium.By.LinkText("Add New Document Class")))
            ' The code is typed in lower case. The list must then show the new class by its
            ' description.
            b.Type("txtClassCode", code.ToLower())
            b.Type("txtDescription", "Specs " & Tag)
            b.ClickAndWait(b.Find("btnSave"))
            Assert.EndsWith("Document/ListDocumentClass.aspx", b.Driver.Url)
            Assert.Contains("Specs " & Tag, b.Text)
            Assert.Empty(b.Errors)
        End Using
        Web.Get("Document/AddNewDocumentClass.aspx")
        ' The same code, posted in upper case, is refused as a duplicate of the one typed in lower
        ' case.
        Web.Post(Form("txtClassCode", code, "txtDescription", "Again", "btnSave", "Save"))
        Assert.Contains("Duplicate Class Code.", Web.Html)
        ' A description of a single space counts as empty.
        Web.Post(Form("txtClassCode", "Z" & Tag, "txtDescription", " ", "btnSave", "Save"))
        Assert.Contains("Enter Description", Web.Html)
        Web.Get("Document/AddNewDocumentClass.aspx?DOC_CLASS=" & code)
        Assert.Contains("value=""Specs " & Tag & """", Web.Html)
        ' Editing the class through DOC_CLASS changes its description and sets its status to "N".
        ' It then shows in the list but not among the active classes.
        Web.Post(Form("txtDescription", "Plans " & Tag, "drpStatus", "N", "btnSave", "Save"))
        Assert.Contains(">Plans " & Tag & "<", Web.Html)
        Assert.DoesNotContain(code, Doc.DCT_GetAllActiveDocClass().Rows.Cast(Of DataRow)().Select(Function(r) r("DOC_CLASS").ToString()))
    End Sub
End Class
