Imports System.Data
Imports Xunit

' Documents against the real database through the SQL Server stand-in, called as the pages and the
' service call the libraries. Each test works on its own node and users, so it doesn't see other tests' rows.
Public Class DocumentDbTests
    ''' <summary>
    ''' Tests documents against the real database through MM_Document.Document: creation, stored
    ''' files, check-out and check-in, hiding, classes, reviews, comments, extracted text and
    ''' shortcuts. Each test instance draws its own Node, with Author and Reviewer as the next two
    ''' numbers. Rows from other tests therefore never match a test's node or user queries.
    ''' Multi-step changes collect their commands in an ArrayList and apply them through one of the
    ''' Execute methods, which returns -1 on failure or 1 on success.
    ''' </summary>
    Private Const P As String = "SqlServer"
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Doc As New MM_Document.Document(P, Cn)
    Private ReadOnly Node As Integer = New Random().Next(100000, 900000)
    ''' <summary>
    ''' Author is kept as a string and Reviewer as an integer, matching how the document calls below
    ''' take them.
    ''' </summary>
    Private ReadOnly Author As String = CStr(Node + 1), Reviewer As Integer = Node + 2

    ''' <summary>
    ''' Creates a document of class SPEC with status "N", owned by Author on Node, and returns its
    ''' new DOC_NO.
    ''' </summary>
    Private Function NewDoc(Optional ref As String = "QA-1", Optional version As String = "1") As Integer
        Return Doc.INSERT_MMDOCUMENT(ref, "Spec " & ref, 2, "SPEC", version, "syn", Now, Author, Nothing, Nothing, Nothing,
                                     "N", Now, Author, Node, Nothing, True)
    End Function

    ''' <summary>
    ''' Turns one column of a table into strings so whole columns can be compared with Assert.Equal
    ''' or Contains.
    ''' </summary>
    Private Shared Function Column(dt As DataTable, name As String) As String()
        Return dt.Rows.Cast(Of DataRow)().Select(Function(r) r(name).ToString()).ToArray()
    End Function

    <Fact>
    Public Sub CreateDocument_GivesNewNumberThatReadsBack()
        Dim no = NewDoc()
        Assert.True(no > 0)
        Assert.Equal("QA-1", Doc.GetDocumentDetailForDoc(no).Rows(0)("DOC_REF"))
        Assert.Equal("N", Doc.Select_Document_Status(no))
        Assert.Equal(Node, New MM_CommonFunctions.CommonFunctions(P, Cn).GET_NODENO_FOR_DOC(no))
        Assert.True(Doc.DOC_REF_EXISTS_FOR_DOC_REF(CStr(Node), "SPEC", "QA-1"))
        ' The delete reports one affected row, and after it the detail query finds nothing.
        Assert.Equal(1, Doc.Delete_MMDocument(no))
        Assert.Equal(0, Doc.GetDocumentDetailForDoc(no).Rows.Count)
    End Sub

    <Fact>
    Public Sub StoredFile_IsAddedReplacedAndRemoved()
        Dim no = NewDoc()
        Assert.Equal(1, Doc.Insert_MMDocBLOB(no, {1, 2, 3}))
        ' The update replaces the stored bytes outright: three bytes become exactly {4, 5}.
        Assert.Equal(1, Doc.Update_MMDocBLOB(no, {4, 5}))
        Assert.Equal(New Byte() {4, 5}, CType(Doc.GET_DOC_BLOB(no).Rows(0)("DOC_BLOB"), Byte()))
        Assert.Equal(1, Doc.Delete_MMDocBLOB(no))
        Assert.False(Doc.DocumentExistsInBLOB(no))
    End Sub

    <Fact>
    Public Sub CheckOutThenCheckIn_KeepsTheOldVersionInHistory()
        Dim no = NewDoc()
        ' Setting status "O" puts the document in the author's checked-out list.
        Assert.Equal(1, Doc.UpdateMMDocumentForCheckOut(no, "O", Author, Now))
        Assert.Contains(CStr(no), Column(Doc.Select_Document_Checkedout_To_Me(Author), "DOC_NO"))
        Dim work As New ArrayList
        ' Nothing is written until ExecuteCheckInTransction runs the collected list. The steps are
        ' queued in order: copy the current row to history, then the new file bytes, then the
        ' document row with version "2" and status "I".
        Doc.CopyMMdocumentToMmDocHistForCheckIn(no, work, "2")
        Doc.UpdateMMDocBlobForCheckIn(no, New Byte() {9}, False, work)
        Doc.UpdateMMDocumentForCheckIn(work, no, Now, Now, "I", Author, Author, "c:\spec.doc", "2", "syn")
        Assert.NotEqual(-1, Doc.ExecuteCheckInTransction(work))
        Assert.Equal("I", Doc.Select_Document_Status(no))
        Assert.True(Doc.DocumentExistsInDocHist(no, "1"))
        ' After check-in the history holds only the earlier version "1". The new version "2" stays
        ' on the document itself.
        Assert.Equal({"1"}, Column(Doc.GetMMDOCHISTForDocument(no), "VERSION"))
        Assert.Empty(Column(Doc.Select_Document_Checkedout_To_Me(Author), "DOC_NO"))
    End Sub

    <Fact>
    Public Sub NodeList_ShowsHiddenDocumentsOnlyWhenAsked()
        Dim shown = NewDoc("QA-1"), hidden = NewDoc("QA-2")
        ' Hiding with "H" keeps the former status "N" in OLD_DOC_STATUS, as the last assert
        ' checks.
        Assert.Equal(1, Doc.UPD_DOC_STATUS_BULK_CHANGE(hidden, "H", Nothing, "N"))
        ' With "N" the hidden document is left out of the node list, and with "Y" both of the
        ' node's documents are listed.
        Assert.Equal({CStr(shown)}, Column(Doc.Select_Document_On_Nodes(Node, "-1", Nothing, "N"), "DOC_NO"))
        Assert.Equal(2, Doc.Select_Document_On_Nodes(Node, Nothing, Nothing, "Y").Rows.Count)
        ' Author created both documents, yet only one is counted, so the hidden one is excluded
        ' here.
        Assert.Equal(1, Doc.Select_Document_Created_By_Me(Author).Rows.Count)
        Assert.Equal("N", Doc.GetDocumentDetailForDoc(hidden).Rows(0)("OLD_DOC_STATUS"))
    End Sub

    <Fact>
    Public Sub DocumentClass_IsCreatedFoundUpdatedAndRetired()
        Dim code = "T" & Node
        ' The code is inserted in lower case yet found, updated and deleted under its original
        ' case.
        Assert.Equal(1, Doc.INSERT_MMDOCUMENTCLASS(code.ToLower, "Test class", "Y", Now, Author, "2"))
        Assert.True(Doc.DocumentClassCodeExists(code))
        Assert.Equal(1, Doc.UPDATE_MMDOCUMENTCLASS(code, "Renamed", "Y", "2"))
        Using r = Doc.GetDocClassDataForClassCode(code)
            Assert.True(r.Read())
            Assert.Equal("Renamed", r("CLASS_DESC"))
        End Using
        ' Deleting retires the class: it leaves the active list but stays in the full list.
        Assert.Equal(1, Doc.DELETE_MMDOCUMENTCLASS(code))
        Assert.DoesNotContain(code, Column(Doc.DCT_GetAllActiveDocClass(), "DOC_CLASS"))
        Assert.Contains(code, Column(Doc.SELECT_MMDOCUMETNCLASS_ALL(), "DOC_CLASS"))
    End Sub

    <Fact>
    Public Sub DocumentClassReader_ClosedByItsCaller_GivesItsConnectionBack()
        ' The pool allows two connections with a 3-second connect timeout. Three reads in a row
        ' can only succeed if disposing each reader returns its connection to the pool; otherwise
        ' the third open would time out.
        Dim code = "R" & Node, small As New MM_Document.Document(P, Cn & ";Max Pool Size=2;Connect Timeout=3")
        Assert.Equal(1, Doc.INSERT_MMDOCUMENTCLASS(code, "Read class", "Y", Now, Author, "2"))
        For i = 1 To 3
            Using r = small.GetDocClassDataForClassCode(code)
                Assert.True(r.Read())
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Review_ReachesTheReviewerAndTheServiceQueueOnce()
        Dim no = NewDoc(), work As New ArrayList
        ' The review row and the document's move to status "R" run as one transaction.
        Doc.INS_MMDOCREVIEW(work, no, Reviewer, "Y", "N", "1", Now, "P", "R", Now, Now.AddDays(3))
        Doc.UPD_MMDOCUMEMT_FOR_APPROVAL_REVIEW(work, "R", no, True)
        Assert.NotEqual(-1, Doc.ExecuteTransactionsForDocApproveReview(work))
        Dim todo = Doc.Select_Document_Need_Review_Approve(CStr(Reviewer))
        Assert.Equal({CStr(no)}, Column(todo, "DOC_NO"))
        Assert.Equal("Review", todo.Rows(0)("NEXT_ACTION"))
        ' Counts this document's rows in the service's review queue. The ?. yields Nothing when
        ' the query returns no table, which still satisfies the NotEqual(1) check below.
        Dim queued = Function() Doc.SERVICE_DOC_APPROV_SEL_MMDOCREVIEW()?.Select("DOC_NO = " & no).Length
        Assert.Equal(1, queued())
        work = New ArrayList
        ' Marks the reviewer's row as handled by the service, after which the document is no
        ' longer queued once.
        Doc.SERVICE_DOC_APPROV_UPD_MMDOCRVW(work, Reviewer, no)
        Assert.Equal(1, Doc.SERVICE_WATCH_DOC_EXECUTE_TRANS(work))
        Assert.NotEqual(1, queued())
    End Sub

    <Fact>
    Public Sub ReviewComments_AreNumberedPerReviewerAndShownToTheAuthor()
        Dim no = NewDoc(), work As New ArrayList
        Doc.INSERT_MMDOCREVIEWCOMMENT(work, no, Reviewer, "1", "G", "p1", "first", "P", DBNull.Value, DBNull.Value, DBNull.Value)
        ' Two comments by the same reviewer are numbered in order, so the second one's NUMBER ends
        ' in "-2".
        Doc.INSERT_MMDOCREVIEWCOMMENT(work, no, Reviewer, "1", "T", "p2", "second", "P", DBNull.Value, DBNull.Value, DBNull.Value, True)
        Assert.Equal(1, Doc.ExecuteTransactionListForDOCRvw(work))
        Dim mine = Doc.SELECT_DOC_REVIEW_COMMENT_ALL(CStr(Reviewer), no, "1", "A").Tables(0)
        Assert.Equal({"first", "second"}, Column(mine, "COMMENT"))
        Assert.EndsWith("-2", mine.Rows(1)("NUMBER").ToString())
        ' With two comments stored, the reviewer's next comment number is 3.
        Assert.Equal(3, Doc.SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT(CStr(Reviewer), "1", no))
        ' The author sees both comments under filter "C" and none under "A", the filter that shows
        ' the reviewer their own.
        Assert.Equal(2, Doc.SELECT_DOC_REVIEW_COMMENT_ALL(Author, no, "1", "C").Tables(0).Rows.Count)
        Assert.Equal(0, Doc.SELECT_DOC_REVIEW_COMMENT_ALL(Author, no, "1", "A").Tables(0).Rows.Count)
        Assert.True(Doc.SEL_REVIEW_COMMENT(no, "1"))
    End Sub

    <Fact>
    Public Sub ExtractedText_IsKeptOncePerDocumentAndSearched()
        Dim no = NewDoc("QA-ZEBRA")
        Doc.InsertTextForSynopsis(no, "old text", Nothing, True)
        ' The second insert replaces the first, so the document keeps one synopsis, "zebra text".
        Doc.InsertTextForSynopsis(no, "zebra text", Nothing, True)
        Assert.Equal("zebra text", New MM_CommonFunctions.CommonFunctions(P, Cn).GetDocumentSynopsis_MMDOCTEXT(no))
        ' The search term is upper case while the text is lower case, and the document's reference
        ' also contains ZEBRA.
        Assert.Equal({CStr(no)}, Column(New MM_Searches.Search(P, Cn).Match_Doc_Result(CStr(Node), "ZEBRA"), "DOC_NO"))
    End Sub

    <Fact>
    Public Sub Shortcut_OpensTheDocumentToItsAuthorOnly()
        Dim no = NewDoc(), common As New MM_CommonFunctions.CommonFunctions(P, Cn)
        ' Only the document's author gets true. Another user and a document number that does not
        ' exist both get false.
        Assert.True(common.SEL_DOCSHORTCUT_CONDITION(CStr(no), "D", Author))
        Assert.False(common.SEL_DOCSHORTCUT_CONDITION(CStr(no), "D", CStr(Reviewer)))
        Assert.False(common.SEL_DOCSHORTCUT_CONDITION(CStr(no + 1000000), "D", Author))
    End Sub
End Class
