Imports System.Data
Imports System.Data.SqlClient
Imports System.Reflection
Imports Xunit

''' <summary>
''' DisableParallelization keeps this collection from running beside other collections, since the
''' jobs act on every pending row of shared tables and the tests share the mail log and the registry
''' settings.
''' </summary>
<CollectionDefinition("Service", DisableParallelization:=True)>
Public Class ServiceCollection
End Class

' The service's jobs (126), each run as one cycle runs it, against the database through the SQL Server stand-in, with
' the registry settings of scripts/service-settings.sh. Rows that other tests left pending are marked done first, so
' each job sees only the rows its test makes.
<Collection("Service")>
Public Class ServiceTests
    ''' <summary>
    ''' The same fallback as the node tests: LANMETEC_DB when set, otherwise the local database.
    ''' </summary>
    Private Shared ReadOnly Cn As String = If(Environment.GetEnvironmentVariable("LANMETEC_DB"),
        "Server=127.0.0.1;Database=lanmetec;User ID=lanmetec;Password=lanmetec")
    Private ReadOnly Svc As MM_Service.MMService
    Private ReadOnly Tag As String = "svc" & New Random().Next(100000, 900000)

    ''' <summary>
    ''' Runs before each test: SetServiceProperties is invoked on a throwaway instance, and Svc is
    ''' created only after that step.
    ''' </summary>
    Public Sub New()
        Dim Setup As New MM_Service.MMService
        Run(Setup, "SetServiceProperties")
        Svc = New MM_Service.MMService
        ' Each statement has no WHERE clause, so rows left by any earlier test are marked done,
        ' viewed or recalculated, and a job in this test sees only what the test adds.
        For Each Q In {"UPDATE MMDOCREVIEW SET SERVICE_DONE = NOW()", "UPDATE MMDOCUMENT SET SERVICE_DONE = NOW(), DOCPROCESSED = 'Y'",
                         "UPDATE MMTABLEDEF SET SERVICE_DONE = NOW(), RECALC_NEEDED = 'N', DATA_CONNECT_PARAM = NULL",
                         "UPDATE MMNODESTATUS SET VIEWED = 'Y'", "UPDATE MMDATA SET DONE_MARKER = 'Y'"}
            Exec(Q)
        Next
    End Sub

    ''' <summary>
    ''' Invokes an instance method by name, public or not, with no arguments; an unknown name makes
    ''' GetMethod return Nothing and the call fail, and an exception inside the job arrives wrapped
    ''' in TargetInvocationException.
    ''' </summary>
    Private Shared Sub Run(S As MM_Service.MMService, Job As String)
        GetType(MM_Service.MMService).GetMethod(Job, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(S, Nothing)
    End Sub

    Private Shared Function Exec(Sql As String, ParamArray Values As Object()) As Object
        Using C As New SqlConnection(Cn), Cmd As New SqlCommand(Sql, C)
            For i = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            C.Open()
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' USER_CODE and USER_NAME are both Tag plus Name; MAX(USER_ID) picks the newest row with that
    ''' code.
    ''' </summary>
    Private Function NewUser(Optional Name As String = "u") As Integer
        Exec("INSERT INTO MMUSER (USER_CODE, USER_NAME, USER_ACTIVE, EMAIL) VALUES (@p0, @p0, 'Y', @p1)", Tag & Name, Tag & Name & "@example.com")
        Return CInt(Exec("SELECT MAX(USER_ID) FROM MMUSER WHERE USER_CODE = @p0", Tag & Name))
    End Function

    ''' <summary>
    ''' Every document of a test shares DOC_REF Tag, so the new number is read as MAX(DOC_NO) right
    ''' after the insert, before the blob row is written under it.
    ''' </summary>
    Private Function NewDoc(Status As String, By As Integer, Optional Node As Integer = 0, Optional File As String = "spec.txt",
                            Optional Content As String = "Plain text of the spec") As Integer
        Exec("INSERT INTO MMDOCUMENT (DOC_REF, DOC_DESC, DOC_TYPE, DOC_STATUS, VERSION, NODE_NUM, SUBMISSION_URL, SUBMISSION_BY) " &
             "VALUES (@p0, 'Spec', 1, @p1, '1', @p2, @p3, @p4)", Tag, Status, Node, "c:\docs\" & File, By)
        Dim No = CInt(Exec("SELECT MAX(DOC_NO) FROM MMDOCUMENT WHERE DOC_REF = @p0", Tag))
        ' ASCII bytes: the default content is 22 characters, so 22 bytes, the DOC_SIZE that the
        ' text extraction test expects.
        Exec("INSERT INTO MMDOCBLOB (DOC_NO, DOC_BLOB) VALUES (@p0, @p1)", No, Text.Encoding.ASCII.GetBytes(Content))
        Return No
    End Function

    Private Function NewNode(Owner As Integer) As Integer
        ' The node's description is Tag itself; MAX(NODE_NUM) picks the newest of this test's
        ' nodes.
        Exec("INSERT INTO MMNODES (NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES (@p0, 'PRJ', 'A', @p1)", Tag, Owner)
        Return CInt(Exec("SELECT MAX(NODE_NUM) FROM MMNODES WHERE NODE_DESC = @p0", Tag))
    End Function

    Private Function NewTable(Owner As Integer, Node As Integer) As Integer
        ' A new table goes in with RECALC_NEEDED 'Y', whereas the constructor sets older tables to
        ' 'N'.
        Exec("INSERT INTO MMTABLEDEF (TABLE_NAME, NODE_NO, TABLE_OWNER, TIME_PERIOD, ACTIVE, RECALC_NEEDED) VALUES (@p0, @p1, @p2, 'I', 'Y', 'Y')", Tag, Node, Owner)
        Return CInt(Exec("SELECT MAX(TABLENO) FROM MMTABLEDEF WHERE TABLE_NAME = @p0", Tag))
    End Function

    ' One overdue item (start, finish and revisit date passed) of a new table owned by Owner on a node owned by Owner.
    Private Function NewItem(Owner As Integer, Assigned As Object) As Integer
        ' Row ID '7' of period 'I', with start, finish and next visit all two days ago and a 5-day
        ' visit frequency; Assigned is a user id as text, or DBNull.Value for no assignee.
        Dim Node = NewNode(Owner), T = NewTable(Owner, Node)
        Exec("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, NODE_NO, ASSIGNED_USER_ID, SCHEDULED_START, SCHEDULED_FINISH, " &
             "VISIT_FREQ_DAYS, NEXT_VISIT_DATE) VALUES (@p0, 'I', '7', 'Item', @p1, @p2, @p3, @p3, 5, @p3)", T, Node, Assigned, Now.AddDays(-2))
        Return T
    End Function

    ''' <summary>
    ''' MAX compares the texts, not their times: with several alerts of one type it returns the one
    ''' that sorts last.
    ''' </summary>
    Private Shared Function Alert(User As Integer, Type As String) As String
        Return CStr(Exec("SELECT MAX(ALERT_DESC) FROM MMALERTS WHERE USER_ID = @p0 AND ALERT_TYPE = @p1", User, Type))
    End Function

    ' The SMTP stand-in writes each mail it receives to .run/smtp.log; True once a mail to Address has arrived.
    Private Shared Function Mailed(Address As String, Subject As String) As Boolean
        ' The log path leads four folders up from the test binaries' folder to .run/smtp.log.
        Dim Log = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.run/smtp.log")
        ' Up to 20 reads 250 ms apart, about 5 s in all; both strings may match anywhere in the
        ' log, not necessarily in the same mail.
        For i = 1 To 20
            Dim Text = IO.File.ReadAllText(Log)
            If Text.Contains(Address) AndAlso Text.Contains(Subject) Then Return True
            Threading.Thread.Sleep(250)
        Next
        Return False
    End Function

    <Fact>
    Public Sub DocumentApprovers_AlertsAndMailsTheReviewer()
        Dim Submitter = NewUser("s"), Reviewer = NewUser("r")
        Dim No = NewDoc("R", Submitter)
        ' A review row for Reviewer: review 'Y', approve 'N', version '1', status 'P', next action
        ' 'R'.
        Exec("INSERT INTO MMDOCREVIEW (DOC_NO, USER_ID, REVIEW, APPROVE, VERSION, STATUS, NEXT_ACTION) VALUES (@p0, @p1, 'Y', 'N', '1', 'P', 'R')", No, Reviewer)
        Run(Svc, "DocumentApprovers")
        ' The alert quotes the document reference, which NewDoc sets to Tag.
        Assert.StartsWith("Document needs your REVIEW. Document is reference " & Tag, Alert(Reviewer, "R"))
        Assert.True(Mailed(Tag & "r@example.com", "Document needs your Review"))
    End Sub

    <Fact>
    Public Sub WatchedDocuments_AlertsAndMailsTheWatcher()
        Dim Watcher = NewUser("w")
        Dim No = NewDoc("I", Watcher)
        ' A 'D' watch on the document number with STATUS_TO_SEND 'V'; the alert's version 1 and
        ' title "Spec" come from NewDoc.
        Exec("INSERT INTO MMWATCHES (USER_ID, WATCH_TYPE, ITEM_NO, STATUS_TO_SEND) VALUES (@p0, 'D', @p1, 'V')", Watcher, No)
        Run(Svc, "WatchedDocuments")
        Assert.Equal("New Version 1 of document submitted. Document is reference " & Tag & " titled Spec.", Alert(Watcher, "D"))
        Assert.True(Mailed(Tag & "w@example.com", "New version of document available: " & Tag))
    End Sub

    ' The document jobs' rows as the pages write them, through their own library calls.
    Private ReadOnly Doc As New MM_Document.Document("SqlServer", Cn)

    <Fact>
    Public Sub WatchedDocuments_AnnouncesEachVersionCheckedIn()
        Dim Watcher = NewUser("w"), No = NewDoc("I", Watcher), Work As New ArrayList
        Exec("INSERT INTO MMWATCHES (USER_ID, WATCH_TYPE, ITEM_NO, STATUS_TO_SEND) VALUES (@p0, 'D', @p1, 'V')", Watcher, No)
        ' Alert takes the MAX of the texts, and "New Version 2" sorts after "New Version 1", so
        ' the check below passes only if an alert for version 2 was written.
        Run(Svc, "WatchedDocuments")
        Doc.UpdateMMDocumentForCheckIn(Work, No, Now, Now, "I", Watcher, Watcher, "c:\docs\spec.txt", "2", "syn")   ' as DocumentCheckIn does
        ' UpdateMMDocumentForCheckIn only queues statements in Work; ExecuteCheckInTransction runs
        ' them.
        Doc.ExecuteCheckInTransction(Work)
        Run(Svc, "WatchedDocuments")
        Assert.StartsWith("New Version 2 of document submitted.", Alert(Watcher, "D"))
    End Sub

    ' An interval (SLEEP_TIME 0.01 s) shorter than the cycle that OnStart runs: no tick runs a cycle beside it, so each
    ' watcher is mailed once.
    <Fact>
    Public Sub OnStart_RunsNoCycleBesideOneStillRunning()
        ' Three watchers, each watching a new document of their own, give the first cycle three
        ' mails to send.
        Dim Watchers = {NewUser("w1"), NewUser("w2"), NewUser("w3")}, S As New MM_Service.MMService
        For Each W In Watchers
            Exec("INSERT INTO MMWATCHES (USER_ID, WATCH_TYPE, ITEM_NO, STATUS_TO_SEND) VALUES (@p0, 'D', @p1, 'V')", W, NewDoc("I", W))
        Next
        ' CreateSubKey opens the key, creating it if it is absent, and needs write access to
        ' HKEY_LOCAL_MACHINE.
        Dim Reg = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\ValriVan\Lanmetec"), Clock = Stopwatch.StartNew()
        Reg.SetValue("SLEEP_TIME", "0.01")
        ' Finally sets SLEEP_TIME back to 60 and stops the service even if OnStart throws, so
        ' later tests don't run with the short interval.
        Try
            ' OnStart is not public, so it is found with NonPublic only and given an empty
            ' argument array.
            GetType(MM_Service.MMService).GetMethod("OnStart", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(S, {New String() {}})
        Finally
            Reg.SetValue("SLEEP_TIME", "60")
            Run(S, "OnStop")
        End Try
        Threading.Thread.Sleep(Clock.Elapsed)   ' a tick's cycle that began before OnStop ends
        Assert.True(Mailed(Tag & "w3@example.com", "New version of document available: " & Tag))
        Dim Log = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.run/smtp.log"))
        ' Splitting the log on "To: " plus the address prefix gives one piece more than the number
        ' of mails to that watcher; e.g. two mails to w1 would split into 3 pieces and count 2.
        Assert.Equal({1, 1, 1}, {"w1", "w2", "w3"}.Select(Function(W) Log.Split({"To: " & Tag & W & "@"}, StringSplitOptions.None).Length - 1))
    End Sub

    ' A document at Stage with the review rows that DocumentReviewApproval writes (user, review, approve, next action),
    ' one cycle to announce them, the Approve of each user asked at Stage as DocumentRejectionApproval writes it, and the next cycle.
    Private Function Answered(Stage As String, Author As Integer, ParamArray Rows As Object()()) As Integer
        ' Rows give user, review, approve and next action; each is queued with version "1", status
        ' 'P' and a due date three days out, in one transaction together with the document's move
        ' to Stage.
        Dim No = NewDoc("I", Author), Work As New ArrayList
        For Each R In Rows
            Doc.INS_MMDOCREVIEW(Work, No, R(0), R(1), R(2), "1", Now, "P", R(3), Now, Now.AddDays(3))
        Next
        Doc.UPD_MMDOCUMEMT_FOR_APPROVAL_REVIEW(Work, Stage, No, True)
        Doc.ExecuteTransactionsForDocApproveReview(Work)
        Run(Svc, "DocumentApprovers")
        ' Stage.Equals returns False for a Nothing next action, so rows with no next action are
        ' never answered.
        For Each R In Rows.Where(Function(x) Stage.Equals(x(3)))
            Work = New ArrayList
            Doc.UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW(Work, No, R(0), "A", True)
            Doc.ExecuteTransactionListForDOCRvw(Work)
        Next
        Run(Svc, "DocumentApprovers")
        Return No
    End Function

    <Fact>
    Public Sub DocumentApprovers_SendsAReviewedDocumentOnToItsApprover()
        Dim Author = NewUser("s"), Approver = NewUser("a"), Reviewers = {NewUser("r1"), NewUser("r2")}
        ' Two reviewers with next action 'R' and an approver with none: with stage "R" only the
        ' reviewers answer, and the second cycle moves the document to 'A'.
        Dim No = Answered("R", Author, {Reviewers(0), "Y", "N", "R"}, {Approver, "N", "Y", Nothing}, {Reviewers(1), "Y", "N", "R"})
        Assert.Equal("A", Exec("SELECT DOC_STATUS FROM MMDOCUMENT WHERE DOC_NO = @p0", No))
        Assert.StartsWith("Document has been reviewed and has been submitted for approval.", Alert(Author, "D"))
        ' A third cycle sends the approval request to the approver only; neither reviewer gets an
        ' 'A' alert.
        Run(Svc, "DocumentApprovers")
        Assert.StartsWith("Document needs your APPROVAL.", Alert(Approver, "A"))
        Assert.Equal({0L, 0L}, Reviewers.Select(Function(R) Alerts(R, "A")))
        Dim Work As New ArrayList
        ' The approver's answer, followed by a fourth cycle, takes the document to 'C'.
        Doc.UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW(Work, No, Approver, "A", True)
        Doc.ExecuteTransactionListForDOCRvw(Work)
        Run(Svc, "DocumentApprovers")
        Assert.Equal("C", Exec("SELECT DOC_STATUS FROM MMDOCUMENT WHERE DOC_NO = @p0", No))
        Assert.StartsWith("Document has been approved and completed.", Alert(Author, "D"))
    End Sub

    <Fact>
    Public Sub DocumentApprovers_CompletesTheDocumentOnceItsApproverApproved()
        Dim Author = NewUser("s")
        ' Stage 'A' with a single approver whose next action is 'A': the answer given before the
        ' second cycle takes the document straight to 'C'.
        Dim No = Answered("A", Author, {NewUser("a"), "N", "Y", "A"})
        Assert.Equal("C", Exec("SELECT DOC_STATUS FROM MMDOCUMENT WHERE DOC_NO = @p0", No))
        Assert.StartsWith("Document has been approved and completed.", Alert(Author, "D"))
    End Sub
    <Fact>
    Public Sub WatchedNodes_AlertsTheWatcherOfNewDocumentsAndTables()
        Dim Watcher = NewUser("w"), Node = NewNode(Watcher)
        ' An 'N' watch on the node: a new document on it and a new table on it are both announced
        ' by one run.
        Exec("INSERT INTO MMWATCHES (USER_ID, WATCH_TYPE, ITEM_NO, STATUS_TO_SEND) VALUES (@p0, 'N', @p1, 'V')", Watcher, Node)
        NewDoc("I", Watcher, Node)
        Dim T = NewTable(Watcher, Node)
        Run(Svc, "WatchedNodes")
        Assert.StartsWith("New document created in " & Tag & ". Document is reference " & Tag, Alert(Watcher, "D"))
        ' The 'T' alert names the node and the table by their descriptions, both Tag, and gives
        ' the table number.
        Assert.Equal("New table created in " & Tag & ". Table is reference " & T & " titled " & Tag & ".", Alert(Watcher, "T"))
    End Sub

    <Fact>
    Public Sub AssignItemMMData_AlertsTheAssigneeOfAnOverdueItem()
        Dim Owner = NewUser("o"), Assignee = NewUser("a")
        ' The assignee's id is written as text.
        Dim T = NewItem(Owner, CStr(Assignee))
        Run(Svc, "AssignItemMMData")
        Assert.StartsWith("Allocated data task should have been completed on ", Alert(Assignee, "Q"))
        ' ALERT_REF joins table number, period and row ID with '^'; e.g. table 42 gives "42^I^7".
        Assert.Equal(T & "^I^7", Exec("SELECT MAX(ALERT_REF) FROM MMALERTS WHERE USER_ID = @p0", Assignee))
    End Sub

    <Fact>
    Public Sub CompleteItemMMData_AlertsAndMailsTheTableOwner()
        ' With no assignee, the overdue item's alert goes to the table owner.
        Dim Owner = NewUser("o"), T = NewItem(Owner, DBNull.Value)
        Exec("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, SCHEDULED_FINISH) VALUES (@p0, 'I', '8', @p1)", T, Now.AddDays(7))   ' the last row, due next week
        Run(Svc, "CompleteItemMMData")
        ' The alert ends with the overdue row's ID 7 and NAME, not the row that is due next week.
        Assert.EndsWith("ID is 7 and name of Item.", Alert(Owner, "Q"))
        Assert.True(Mailed(Tag & "o@example.com", "Allocated data task should have been completed on "))
    End Sub

    <Fact>
    Public Sub CompleteItemMMData_KeepsOneAlertForAnOverdueItemAfterThreeCycles()
        ' The node is read from the item's table, so the watch and the new documents land on that
        ' same node.
        Dim Owner = NewUser("o"), T = NewItem(Owner, DBNull.Value), Node = CInt(Exec("SELECT NODE_NO FROM MMTABLEDEF WHERE TABLENO = @p0", T))
        Exec("INSERT INTO MMWATCHES (USER_ID, WATCH_TYPE, ITEM_NO, STATUS_TO_SEND) VALUES (@p0, 'N', @p1, 'V')", Owner, Node)
        ' Three rounds of WatchedNodes followed by CompleteItemMMData; the item stays overdue
        ' throughout, yet only one 'Q' alert may remain at the end.
        For Cycle = 1 To 3
            NewDoc("I", Owner, Node)   ' WatchedNodes alerts the new document ("D") before the item's job runs
            Run(Svc, "WatchedNodes")
            Run(Svc, "CompleteItemMMData")
        Next
        Assert.Equal(1L, Alerts(Owner, "Q"))
    End Sub

    <Fact>
    Public Sub CompleteItemMMData_RaisesNoAlertForAnItemWithNoFinishDate()
        Dim Owner = NewUser("o"), T = NewItem(Owner, DBNull.Value)
        ' With SCHEDULED_FINISH cleared, the item has no finish date to be overdue on.
        Exec("UPDATE MMDATA SET SCHEDULED_FINISH = NULL WHERE TABLENO = @p0", T)
        Run(Svc, "CompleteItemMMData")
        Assert.Equal(0L, Alerts(Owner, "Q"))
    End Sub

    <Fact>
    Public Sub RevisitedItemMMData_AlertsTheNodeOwnerOfAnUnassignedItem()
        Dim Owner = NewUser("o")
        ' An unassigned item: the node owner gets the 'O' alert, whose text names the node by its
        ' description, Tag.
        NewItem(Owner, DBNull.Value)
        Run(Svc, "RevisitedItemMMData")
        Assert.Equal("Data needs reviewing for " & Tag & ". ID is 7 and name of Item.", Alert(Owner, "O"))
    End Sub

    ' The first table is totalled by NAME, left NULL in its row as a refresh leaves a column it doesn't link.
    <Fact>
    Public Sub RecalculationMetaTotals_WritesTheTotalsOfEveryTable()
        Dim Owner = NewUser("o"), Node = NewNode(Owner), Named = NewTable(Owner, Node)
        Exec("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, META_NAME, SHOW_X) VALUES (@p0, 'VALUE1', 'AMT', 'NAME')", Named)
        Exec("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, VALUE1) VALUES (@p0, 'I', '1', @p1, '2')", Named, Node)
        Dim Tables = {NewTable(Owner, Node), NewTable(Owner, Node)}
        For Each T In Tables
            Exec("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, META_NAME) VALUES (@p0, 'VALUE1', 'AMT'), (@p0, 'USER_ID1', 'WHO')", T)   ' a user column is not totalled
            ' Values 2 and 3 in each table, so each total is 5.
            Exec("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NODE_NO, VALUE1) VALUES (@p0, 'I', '1', @p1, '2'), (@p0, 'I', '2', @p1, '3')", T, Node)
        Next
        Run(Svc, "RecalculationMetaTotals")
        For Each T In Tables
            ' The total row's ID is "*META*", the node, "*NODE_NO=" and the node again, e.g.
            ' "*META*12*NODE_NO=12" for node 12; only the two later tables are checked, so Named's
            ' NULL NAME must not stop their totals.
            Assert.Equal(5.0, Val(Exec("SELECT VALUE1 FROM MMDATA WHERE TABLENO = @p0 AND ID = @p1", T, "*META*" & Node & "*NODE_NO=" & Node)))
        Next
    End Sub

    ' A row saved on the new row's datasheet with its NAME and VALUE1 left empty is stored as the entry grid stores
    ' it, '' and NULL, and the meta totals by NAME are written for its table and the next.
    <Fact>
    Public Sub RecalculationMetaTotals_TakesANewRowSavedOnItsDatasheetWithItsCellsLeftEmpty()
        Dim Owner = NewUser("o"), Node = NewNode(Owner), Tables = {NewTable(Owner, Node), NewTable(Owner, Node)}
        ' The owner's USER_TYPE is set to 'C' before the datasheet page is opened as that user.
        Exec("UPDATE MMUSER SET USER_TYPE = 'C' WHERE USER_ID = @p0", Owner)
        For Each T In Tables
            ' NAME carries no meta, while VALUE1 is labelled Sales and totalled by NAME.
            Exec("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, COLUMN_LABEL, COLUMN_MAXLEN, META_NAME, SHOW_X) VALUES (@p0, 'NAME', 'Name', 10, NULL, NULL), (@p0, 'VALUE1', 'Sales', 10, 'Sales', 'NAME')", T)
            Exec("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, NODE_NO, VALUE1) VALUES (@p0, 'I', '1', 'East', @p1, 2)", T, Node)
        Next
        ' The browser is opened with the owner's id; choosing the node and saving, with nothing
        ' typed, writes the new row.
        Using B As New Browser(CStr(Owner))
            B.Open("Table/TestforDatasheet.aspx?TableNo=" & Tables(0))
            B.Find("DrpDataNode").FindElement(OpenQA.Selenium.By.CssSelector("option[value='" & Node & "']")).Click()
            B.ClickAndWait(B.Find("btnSave"))
            Assert.Empty(B.Errors)
        End Using
        ' Exactly one row with NAME '' and VALUE1 NULL: the empty name is stored as an empty
        ' string, not NULL.
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM MMDATA WHERE TABLENO = @p0 AND NAME = '' AND VALUE1 IS NULL", Tables(0)))
        Run(Svc, "RecalculationMetaTotals")
        ' Each table's total under NAME=East is 2, the East row's only value; the empty row adds
        ' nothing to it.
        Assert.All(Tables, Sub(T) Assert.Equal(2.0, Val(Exec("SELECT VALUE1 FROM MMDATA WHERE TABLENO = @p0 AND ID = @p1", T, "*META*" & Node & "*NAME=East"))))
    End Sub

    ' Labels come from the key after the ID's prefix *META*<node>*<SHOW_X>=, whatever the node number's length; a key
    ' over 12 characters is cut, with "..", and toolText keeps it whole. Nodes 3 and 123 are taken as they are or made.
    <Fact>
    Public Sub RecalculationMetaTotals_KeysLabelTheMetricsOnHomeAndTheGraph_ForNodesOfOneAndThreeDigits()
        ' Key is "R4P " plus Tag's six digits, 10 characters; its second row's name, Key plus "
        ' pears", is 16 characters, so it is shown cut as Key plus " p.." and whole as toolText.
        Dim Owner = NewUser("o"), Key = "R4P " & Tag.Substring(3), Graphs As New List(Of String), Home = "", Graph = ""
        Exec("UPDATE MMUSER SET USER_TYPE = 'C' WHERE USER_ID = @p0", Owner)
        For Each Node In {3, 123}
            ' Nodes 3 and 123 may already exist; if so, only their owner is changed to this test's
            ' user.
            Exec("INSERT INTO MMNODES (NODE_NUM, NODE_DESC, NODE_TYPE, NODE_STATUS, OWNED_BY) VALUES (@p0, @p1, 'PRJ', 'A', @p2) ON DUPLICATE KEY UPDATE OWNED_BY = @p2", Node, Tag, Owner)
            Dim T = NewTable(Owner, Node)
            For G = 1 To 5   ' one meta group of each chart type
                ' Group G puts VALUEG in meta group G with SHOW_TYPE G, each totalled by NAME.
                Exec("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, META_NAME, META_GROUP, SHOW_TYPE, SHOW_X) VALUES (@p0, @p1, @p1, @p2, @p2, 'NAME')", T, "VALUE" & G, G)
            Next
            ' Two rows: Key with 2 in every value column, and Key plus " pears" with 3.
            Exec("INSERT INTO MMDATA (TABLENO, TIMEPERIOD, ID, NAME, NODE_NO, VALUE1, VALUE2, VALUE3, VALUE4, VALUE5) VALUES (@p0, 'I', '1', @p1, @p2, 2, 2, 2, 2, 2), (@p0, 'I', '2', @p3, @p2, 3, 3, 3, 3, 3)", T, Key, Node, Key & " pears")
            Graphs.Add("Graph/MMNodalGraph.aspx?ID=Sta_1_" & T & "&Nodal_ID=" & Node)
        Next
        Run(Svc, "RecalculationMetaTotals")
        Using b As New Browser(CStr(Owner))
            ' The page's text and the XML files that its charts load.
            Dim Shown = Function() String.Join(vbLf, b.Driver.FindElements(OpenQA.Selenium.By.TagName("embed")).Select(Function(e) CStr(b.Script(
                "var x = new XMLHttpRequest(); x.open('GET', arguments[0].split('dataURL=')[1], false); x.send(); return x.responseText", e.GetAttribute("flashvars"))))) & vbLf & b.Text & vbLf
            b.Open("home.aspx")
            Home = Shown()
            For Each Url In Graphs
                b.Open(Url)
                Graph &= Shown()
                ' Display types 2 to 5 after the page's first view, each chosen in ddDisplayType
                ' and waited for.
                For Each Type In {"2", "3", "4", "5"}
                    b.ClickAndWait(b.Find("ddDisplayType").FindElement(OpenQA.Selenium.By.CssSelector("option[value='" & Type & "']")))
                    Graph &= Shown()
                Next
            Next
            Assert.Empty(b.Errors)
        End Using
        ' Six forms of the key: the whole label, the cut label, the long name's toolText, the two
        ' set names with a trailing '-', and the key alone on a line.
        Dim Forms = {"label=""{0}""", "label=""{0} p..""", "toolText=""{0} pears""", "<set name=""{0}-""", "<set name=""{0} pears-""", vbLf & "{0}" & vbLf}
        ' Counts each form as the length removed by deleting every match, divided by the form's
        ' length; e.g. a 10-character form found 3 times shortens the text by 30 and counts 3.
        Dim Counts = Function(Text As String) Forms.Select(Function(F) (Text.Length - Text.Replace(String.Format(F, Key), "").Length) \ String.Format(F, Key).Length)
        Assert.Equal({6, 6, 6, 2, 2, 2}, Counts(Home))   ' bar, stacked bar and line charts, pie and grid of each table
        Assert.Equal({6, 6, 4, 2, 2, 2}, Counts(Graph))  ' the graph's stacked bar has the node as toolText
    End Sub

    <Fact>
    Public Sub TextExtracter_StoresTheTextAndSynopsisOfADocument()
        ' CreateDirectory does nothing when the folder already exists.
        IO.Directory.CreateDirectory(Environment.SystemDirectory & "\Lanmetec\Temp")
        ' Four documents, each by its own user: a text document with its synopsis cleared, two of
        ' type 4 (one with a file, one with a NULL blob), and one with no blob row.
        Dim No = NewDoc("I", NewUser()), Image = NewDoc("I", NewUser("i")), NoFile = NewDoc("I", NewUser("n")), NoImage = NewDoc("I", NewUser("m"))
        Exec("UPDATE MMDOCUMENT SET SYNOPSIS = NULL WHERE DOC_NO = @p0", No)
        Exec("UPDATE MMDOCUMENT SET DOC_TYPE = 4 WHERE DOC_NO IN (@p0, @p1)", Image, NoImage)   ' a type whose text is not extracted
        Exec("DELETE FROM MMDOCBLOB WHERE DOC_NO = @p0", NoFile)                 ' saved without a file
        Exec("UPDATE MMDOCBLOB SET DOC_BLOB = NULL WHERE DOC_NO = @p0", NoImage)   ' a null file
        Run(Svc, "TextExtracter")
        Assert.Equal("Plain text of the spec", Exec("SELECT DOC_TEXT FROM MMDOCTEXT WHERE DOC_NO = @p0", No))
        Assert.Equal("Plain text of the spec", Exec("SELECT SYNOPSIS FROM MMDOCUMENT WHERE DOC_NO = @p0", No))
        Assert.Equal("Y", Exec("SELECT DOCPROCESSED FROM MMDOCUMENT WHERE DOC_NO = @p0", No))
        ' DOC_SIZE is read back as text: 22 for both documents whose blob holds the default
        ' content, the type-4 one included.
        Assert.All({No, Image}, Sub(D) Assert.Equal("22", Exec("SELECT DOC_SIZE FROM MMDOCUMENT WHERE DOC_NO = @p0", D)))   ' its bytes
        ' Documents without usable bytes get size "0" and are still marked processed.
        Assert.All({NoFile, NoImage}, Sub(D) Assert.Equal("0", Exec("SELECT DOC_SIZE FROM MMDOCUMENT WHERE DOC_NO = @p0 AND DOCPROCESSED = 'Y'", D)))
        Assert.IsType(Of DBNull)(Exec("SELECT SYNOPSIS FROM MMDOCUMENT WHERE DOC_NO = @p0", NoFile))   ' no text of an empty temp file
    End Sub
    ' A text longer than 101 characters keeps its last character in the synopsis; a name submitted with '/' is
    ' extracted in the temp folder.
    <Fact>
    Public Sub TextExtracter_StoresTheWholeSynopsisOfALongTextSubmittedWithSlashes()
        IO.Directory.CreateDirectory(Environment.SystemDirectory & "\Lanmetec\Temp")
        ' Six copies of a 23-character sentence joined by spaces: 6 × 23 + 5 = 143 characters.
        Dim Content = String.Join(" ", Enumerable.Repeat("Plain text of the spec.", 6))
        ' The file name "docs/spec.txt" carries the slash.
        Dim No = NewDoc("I", NewUser(), 0, "docs/spec.txt", Content)
        Exec("UPDATE MMDOCUMENT SET SYNOPSIS = NULL WHERE DOC_NO = @p0", No)
        Run(Svc, "TextExtracter")
        Assert.Equal(Content, Exec("SELECT SYNOPSIS FROM MMDOCUMENT WHERE DOC_NO = @p0", No))
    End Sub
    <Fact>
    Public Sub ExternalDataRefresh_CopiesAnOdbcSourceIntoTheTable()
        Dim Owner = NewUser("o"), T = NewTable(Owner, NewNode(Owner))
        ' Connection type 'O' with an ODBC connection string and a query for the test user's code
        ' and name, with refresh time 0 and refresh type 0.
        Exec("UPDATE MMTABLEDEF SET DATA_CONNECT_TYPE = 'O', DATA_CONNECT_PARAM = @p1, DATA_CONNECT_SELECT = @p2, DATA_CONNECT_REFRESH_TIME = 0, " &
             "DATA_CONNECT_REFRESH_TYPE = 0, DEFAULT_REVIEW = 7 WHERE TABLENO = @p0", T,
             "Driver={MariaDB Unicode};Server=127.0.0.1;Database=lanmetec;User=lanmetec;Password=lanmetec",
             "SELECT * FROM (SELECT USER_CODE, USER_NAME FROM MMUSER WHERE USER_CODE = '" & Tag & "o') U")
        ' LINK_COLUMN maps the table's ID and NAME to the query's columns; NAME comes out equal to
        ' the code because NewUser gives USER_NAME the same text.
        Exec("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, LINK_COLUMN) VALUES (@p0, 'ID', 'USER_CODE'), (@p0, 'NAME', 'USER_NAME')", T)
        Run(Svc, "External_Data_Refersh")
        Assert.Equal(Tag & "o", Exec("SELECT NAME FROM MMDATA WHERE TABLENO = @p0 AND ID = @p1", T, Tag & "o"))
    End Sub
    <Fact>
    Public Sub ExternalDataRefresh_CopiesTheTasksOfAProjectPlan()
        Dim Owner = NewUser("o"), T = NewTable(Owner, NewNode(Owner))
        Dim Plan = NewDoc("I", Owner, 0, "plan.xml", "<Project xmlns=""http://schemas.microsoft.com/project""><Tasks>" &
                          "<Task><UID>1</UID><ID>1</ID><Name>Design</Name></Task></Tasks></Project>")
        ' Connection type 'P', with DATA_CONNECT_PARAM holding the plan document's number as text.
        Exec("UPDATE MMTABLEDEF SET DATA_CONNECT_TYPE = 'P', DATA_CONNECT_PARAM = @p1, DATA_CONNECT_REFRESH_TIME = 0, " &
             "DATA_CONNECT_REFRESH_TYPE = 0, DEFAULT_REVIEW = 7 WHERE TABLENO = @p0", T, CStr(Plan))
        Exec("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, LINK_COLUMN) VALUES (@p0, 'NAME', 'Name')", T)
        Run(Svc, "External_Data_Refersh")
        Assert.Equal("Design", Exec("SELECT NAME FROM MMDATA WHERE TABLENO = @p0", T))
        ' With refresh type 0, a second run over the same plan leaves the row count at 1.
        Run(Svc, "External_Data_Refersh")
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM MMDATA WHERE TABLENO = @p0", T))
    End Sub

    ' An ODBC table (a DSN made on the wizard's page, its query typed in the query builder) and an MS Project table
    ' (a stored plan of the node), linked in the browser through their link forms with a refresh interval and type.
    ' The link form opened again from the table page shows the stored link and refresh, and OK keeps them; the
    ' ODBC query changed there in the query builder is the one the service refreshes by.
    ' An ODBC table linked by a connection string gets its query from the query builder too.
    ' An MS Project table linked to an external plan, its path asked as the Excel form asks it.
    ' A mistyped path is asked again.
    <Fact>
    Public Sub ExternalDataRefresh_RefreshesTablesLinkedThroughTheLinkForms()
        ' Site carries the plain form posts of the DSN wizard, and Browser the link forms and
        ' their windows.
        Dim Owner = NewUser("o"), Node = NewNode(Owner), Web As New Site(CStr(Owner)), Tables As New List(Of Integer)
        Dim Plan = NewDoc("I", Owner, Node, "plan.xml", "<Project xmlns=""http://schemas.microsoft.com/project""><Tasks>" &
                          "<Task><UID>1</UID><ID>1</ID><Name>Design</Name></Task></Tasks></Project>")
        Exec("UPDATE MMDOCUMENT SET DOC_TYPE = 5 WHERE DOC_NO = @p0; UPDATE MMUSER SET USER_TYPE = 'C' WHERE USER_ID = @p1", Plan, Owner)
        Dim External = IO.Path.Combine(IO.Path.GetTempPath(), Tag & "-ext-plan.mpp")
        IO.File.WriteAllText(External, "<Project xmlns=""http://schemas.microsoft.com/project""><Tasks><Task><UID>1</UID><ID>1</ID><Name>Build</Name></Task></Tasks></Project>")
        Web.Get("Table/CreatNewDsn.aspx")
        ' The wizard's steps: the first page, driver "DSQL", then name Tag with the database name
        ' from Cn as its description, and the server.
        Web.Post(New Dictionary(Of String, String), "btnnext1")
        Web.Post(New Dictionary(Of String, String) From {{"ListDriver", "DSQL"}}, "btnnext2")
        Web.Post(New Dictionary(Of String, String) From {{"txtDSNname", Tag}, {"txtDSNDesc", New SqlConnectionStringBuilder(Cn).InitialCatalog},
                 {"txtserver", "127.0.0.1"}, {"btnok", "OK"}})
        Using B As New Browser(CStr(Owner))
            ' Four link forms in turn: ODBC through the new DSN, a project from a stored document,
            ' ODBC by connection string, and an external plan file.
            For Each Type In {"ODBC", "Project", "String", "Plan"}
                Dim Odbc = Type = "ODBC" OrElse Type = "String"
                B.Open("Table/AddNewTableDefinition.aspx")
                B.Type("txtDescription", Type & Tag)
                B.Find("drpNode").SendKeys(Tag)
                B.Find("drpType").SendKeys(If(Odbc, "ODBC", "Project"))
                B.Find("btnConType").Click()
                ' The link form opens in a window of its own.
                B.SwitchWindow()
                If Odbc Then
                    If Type = "ODBC" Then
                        B.Find("drpDataSource").SendKeys(Tag)
                        B.Type("txtUserName", "lanmetec")
                        B.Type("txtPassword", "lanmetec")
                    Else
                        B.Find("radConnectionString").Click()
                        B.Type("txtConnection", OdbcConnection)
                    End If
                    B.Driver.FindElement(OpenQA.Selenium.By.LinkText("Filter")).Click()
                    B.Find("btnFilterBuild").Click()
                    Assert.Empty(B.Dialogs)
                    B.SwitchWindow()
                    ' The first query selects no user (USER_ID 0); on the second visit it is
                    ' replaced by the owner's id, the query the refresh then uses.
                    B.Type("sql", "SELECT USER_CODE, USER_NAME FROM MMUSER WHERE USER_ID = 0")
                    ' Back to the link form, which is handle 1, after typing in the query builder.
                    B.Driver.SwitchTo().Window(B.Driver.WindowHandles(1))
                    B.Driver.FindElement(OpenQA.Selenium.By.LinkText("Refresh")).Click()
                ElseIf Type = "Project" Then
                    B.Find("radImportedDocument").Click()
                    B.Find("drpImportedDocument").SendKeys("Spec")
                Else
                    B.Find("radExternalProjectPlan").Click()
                    ' __prompt is set before OK, so the path prompt gets a path that does not
                    ' exist first, and the correct path next.
                    B.Script("window.__prompt = arguments[0]", External & ".none")   ' a mistyped path, then asked again
                    B.Find("btnOK").Click()
                    ' The last two dialogs, in order: the prompt, then the failure message.
                    Assert.Equal({"Path of the MS Project plan:", "Test connection failed: choose a document."}, B.Dialogs.Reverse().Take(2).Reverse())
                    B.Script("window.__prompt = arguments[0]", External)
                End If
                B.Type("txtRefreshTime", "0")
                B.Find("drpRefreshType").SendKeys("Merge")
                B.Find("btnOK").Click()
                B.SwitchWindow(first:=True)
                B.ClickAndWait(B.Find("btnContent"))
                ' The new table's number is taken from RefNo in the URL after saving.
                Tables.Add(CInt(Text.RegularExpressions.Regex.Match(B.Driver.Url, "RefNo=(\d+)").Groups(1).Value))
                B.Open("Table/AddNewTableDefinition.aspx?RefNo=" & Tables.Last)
                Assert.Contains(", refresh every 0 minutes.", B.Text)
                Dim Param = Exec("SELECT DATA_CONNECT_PARAM FROM MMTABLEDEF WHERE TABLENO = @p0", Tables.Last)
                B.Find("btnConType").Click()
                B.SwitchWindow()
                ' "Merge" is stored as refresh type 2, checked again in the database after the
                ' loop.
                Assert.Equal({"0", "2"}, {"txtRefreshTime", "drpRefreshType"}.Select(Function(F) B.Find(F).GetAttribute("value")))
                If Type = "ODBC" Then Assert.Equal({Tag, "lanmetec", "lanmetec"}, {"drpDataSource", "txtUserName", "txtPassword"}.Select(Function(F) B.Find(F).GetAttribute("value")))
                If Odbc Then
                    ' Handle 1 is still the query builder opened by the first link, so it is
                    ' closed before a new one is opened.
                    B.Driver.SwitchTo().Window(B.Driver.WindowHandles(1)).Close()   ' the first link's query builder
                    B.SwitchWindow()
                    B.Driver.FindElement(OpenQA.Selenium.By.LinkText("Filter")).Click()
                    B.Find("btnFilterBuild").Click()
                    B.SwitchWindow()
                    Assert.Equal("SELECT USER_CODE, USER_NAME FROM MMUSER WHERE USER_ID = 0", B.Find("sql").GetAttribute("value"))
                    B.Type("sql", "SELECT USER_CODE, USER_NAME FROM MMUSER WHERE USER_ID = " & Owner)
                    B.Driver.SwitchTo().Window(B.Driver.WindowHandles(1))
                ElseIf Type = "Project" Then
                    Assert.Equal(CStr(Plan), B.Find("drpImportedDocument").GetAttribute("value"))
                Else
                    Assert.Equal({"True", External}, {CStr(B.Find("radExternalProjectPlan").Selected), Param})
                    Assert.Contains(External, B.Text)
                End If
                B.Find("btnOK").Click()
                B.SwitchWindow(first:=True)
                B.ClickAndWait(B.Find("btnContent"))
                ' OK with no changes leaves DATA_CONNECT_PARAM as it was read before the form was
                ' reopened.
                Assert.Equal(Param, Exec("SELECT DATA_CONNECT_PARAM FROM MMTABLEDEF WHERE TABLENO = @p0", Tables.Last))
                ' Every window but the first is closed, so the next type starts from the table
                ' page alone.
                For Each W In B.Driver.WindowHandles.Skip(1) : B.Driver.SwitchTo().Window(W).Close() : Next   ' the query builder
                B.SwitchWindow(first:=True)
            Next
            Assert.Empty(B.Errors)
        End Using
        ' Each table must hold refresh time 0 and type 2, e.g. "0,2" for one table, four times
        ' over.
        Assert.Equal("0,2;0,2;0,2;0,2", String.Join(";", Tables.Select(Function(T) CStr(Exec("SELECT CONCAT(DATA_CONNECT_REFRESH_TIME, ',', DATA_CONNECT_REFRESH_TYPE) FROM MMTABLEDEF WHERE TABLENO = @p0", T)))))
        Exec("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, LINK_COLUMN) VALUES (@p0, 'ID', 'USER_CODE'), (@p0, 'NAME', 'USER_NAME'), (@p1, 'NAME', 'Name'), (@p2, 'ID', 'USER_CODE'), (@p2, 'NAME', 'USER_NAME'), (@p3, 'NAME', 'Name')", Tables(0), Tables(1), Tables(2), Tables(3))
        Threading.Thread.Sleep(1000)   ' a refresh time later than the tables' creation
        Run(Svc, "External_Data_Refersh")
        ' Tables 0 and 2 are the ODBC ones, 1 and 3 the plans: "Design" from the stored plan and
        ' "Build" from the external file.
        Assert.Equal({Tag & "o", Tag & "o"}, {Tables(0), Tables(2)}.Select(Function(T) Exec("SELECT NAME FROM MMDATA WHERE TABLENO = @p0 AND ID = @p1", T, Tag & "o")))
        Assert.Equal({"Design", "Build"}, {Tables(1), Tables(3)}.Select(Function(T) Exec("SELECT NAME FROM MMDATA WHERE TABLENO = @p0", T)))
        ' All four tables must show a last refresh later than their creation.
        Assert.Equal(4L, Exec("SELECT COUNT(*) FROM MMTABLEDEF WHERE TABLENO IN (@p0, @p1, @p2, @p3) AND DATA_CONNECT_LAST_REFRESH > CREATE_DATE", Tables(0), Tables(1), Tables(2), Tables(3)))
    End Sub

    ' A cycle's jobs with several watchers, rows or refreshes.
    Private Function WatchedNode(ParamArray Watchers As Integer()) As Integer
        ' The node is owned by the first watcher, and every watcher gets an 'N' watch on it.
        Dim Node = NewNode(Watchers(0))
        For Each W In Watchers
            Exec("INSERT INTO MMWATCHES (USER_ID, WATCH_TYPE, ITEM_NO, STATUS_TO_SEND) VALUES (@p0, 'N', @p1, 'V')", W, Node)
        Next
        Return Node
    End Function

    ''' <summary>
    ''' COUNT(*) comes back as a Long, hence CLng and the L suffixes in the assertions.
    ''' </summary>
    Private Shared Function Alerts(User As Integer, Type As String) As Long
        Return CLng(Exec("SELECT COUNT(*) FROM MMALERTS WHERE USER_ID = @p0 AND ALERT_TYPE = @p1", User, Type))
    End Function

    <Fact>
    Public Sub WatchedNodes_AlertsEachWatcherOfEachNewDocument()
        Dim W1 = NewUser("w1"), W2 = NewUser("w2"), Node = WatchedNode(W1, W2)
        NewDoc("I", W1, Node) : NewDoc("I", W1, Node)
        Run(Svc, "WatchedNodes")
        ' Two documents times two watchers: two 'D' alerts for each watcher.
        Assert.Equal({2L, 2L}, {Alerts(W1, "D"), Alerts(W2, "D")})
    End Sub

    <Fact>
    Public Sub WatchedNodes_AlertsEachWatcherOfANewNodeStatus()
        Dim W1 = NewUser("w1"), W2 = NewUser("w2"), Node = WatchedNode(W1, W2)
        Exec("INSERT INTO MMNODESTATUS (NODE_NUM, STATUS_DATE, STATUS, STATUS_BY) VALUES (@p0, NOW(), 'On track', @p1)", Node, W1)
        Run(Svc, "WatchedNodes")
        Assert.Equal({1L, 1L}, {Alerts(W1, "N"), Alerts(W2, "N")})
        ' One second later, so this status is newer than the first.
        Exec("INSERT INTO MMNODESTATUS (NODE_NUM, STATUS_DATE, STATUS, STATUS_BY) VALUES (@p0, NOW() + INTERVAL 1 SECOND, 'Late', @p1)", Node, W1)
        GetType(MM_Service.MMService).Assembly.GetType("MM_Service.WatchedNode").GetMethod("WatchedNodes").Invoke(Nothing, Nothing)   ' the module's copy
        ' After the module's copy runs, no status row of the node is left unviewed.
        Assert.Equal(0L, Exec("SELECT COUNT(*) FROM MMNODESTATUS WHERE NODE_NUM = @p0 AND VIEWED = 'N'", Node))
    End Sub

    <Fact>
    Public Sub WatchedNodes_AlertsTheWatcherOfANewTableOnlyOnce()
        Dim W = NewUser("w"), T = NewTable(W, WatchedNode(W))
        Run(Svc, "WatchedNodes")
        Dim First = Exec("SELECT REFNUMBER FROM MMALERTS WHERE USER_ID = @p0 AND ALERT_TYPE = 'T'", W)
        ' The table's definition is updated, yet the second run must leave the same alert with the
        ' same REFNUMBER.
        Call New MM_CommonFunctions.CommonFunctions("SqlServer", Cn).UpdateTableMMDEF(T)
        Run(Svc, "WatchedNodes")
        Assert.Equal(First, Exec("SELECT REFNUMBER FROM MMALERTS WHERE USER_ID = @p0 AND ALERT_TYPE = 'T'", W))
    End Sub

    <Fact>
    Public Sub AssignItemMMData_AlertsTheAssigneeOfEveryOverdueItem()
        Dim Owner = NewUser("o"), Assignees = {NewUser("a1"), NewUser("a2"), NewUser("a3")}
        ' One overdue item per assignee, each on its own node and table.
        Dim Tables = Assignees.Select(Function(A) NewItem(Owner, CStr(A))).ToArray()
        Run(Svc, "AssignItemMMData")
        Assert.Equal(Tables.Select(Function(T) T & "^I^7"), Assignees.Select(Function(A) CStr(Exec("SELECT MAX(ALERT_REF) FROM MMALERTS WHERE USER_ID = @p0", A))))
    End Sub

    ' A table refreshed from the test database through ODBC, Link mapping its columns to those of Query.
    Private Shared ReadOnly OdbcConnection As String = "Driver={MariaDB Unicode};Server=127.0.0.1;Database=" &
        New SqlConnectionStringBuilder(Cn).InitialCatalog & ";User=lanmetec;Password=lanmetec"
    Private Function OdbcTable(Owner As Integer, Query As String, Link As String, Optional RefreshType As Integer = 0) As Integer
        Dim T = NewTable(Owner, NewNode(Owner))
        Exec("UPDATE MMTABLEDEF SET DATA_CONNECT_TYPE = 'O', DATA_CONNECT_PARAM = @p1, DATA_CONNECT_SELECT = @p2, DATA_CONNECT_REFRESH_TIME = 0, " &
             "DATA_CONNECT_REFRESH_TYPE = @p3, DEFAULT_REVIEW = 7 WHERE TABLENO = @p0", T, OdbcConnection, Query, RefreshType)
        Exec("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, LINK_COLUMN) VALUES " & Link, T)
        Run(Svc, "External_Data_Refersh")
        Return T
    End Function

    <Fact>
    Public Sub ExternalDataRefresh_ReplacesEveryMacroOfTheQuery()
        ' The expected text is 31/12 of this year, then 01, the month unpadded and the year; e.g.
        ' for month 3 the second part reads 01/3/ followed by the year.
        Dim T = OdbcTable(NewUser("o"), "SELECT '@EYEAR@ @SMONTH@' AS PERIOD", "(@p0, 'NAME', 'PERIOD')")
        Assert.Equal("31/12/" & Now.Year & " 01/" & Now.Month & "/" & Now.Year, Exec("SELECT NAME FROM MMDATA WHERE TABLENO = @p0", T))
    End Sub

    <Fact>
    Public Sub ExternalDataRefresh_AlertsTheOwnerOfTextForANumberColumn()
        Dim Owner = NewUser("o"), T = OdbcTable(Owner, "SELECT 'n/a' AS QTY", "(@p0, 'VALUE1', 'QTY')")
        ' The alert joins Tag straight onto "on ID" with no space, and its ID is the table number.
        Assert.Equal("Value feed into table " & Tag & "on ID " & T & " is not numeric.", Alert(Owner, "E"))
        Assert.True(Mailed(Tag & "o@example.com", "Value feed into table " & Tag))
    End Sub

    ' Refresh type 1 (add) skips a row whose number column holds text and adds the next.
    <Fact>
    Public Sub ExternalDataRefresh_AddsTheRowsAfterOneWithTextForANumberColumn()
        ' Type 1: the 'n/a' row is skipped and only 'b' is added, so GROUP_CONCAT of VERSION1 is
        ' just "b".
        Dim T = OdbcTable(NewUser("o"), "SELECT 'n/a' AS QTY, 'a' AS N UNION ALL SELECT '5', 'b'", "(@p0, 'VALUE1', 'QTY'), (@p0, 'VERSION1', 'N')", 1)
        Assert.Equal("b", Exec("SELECT GROUP_CONCAT(VERSION1) FROM MMDATA WHERE TABLENO = @p0", T))
    End Sub

    ' A table whose query lost a linked column fails alone: the tables after it are refreshed.
    <Fact>
    Public Sub ExternalDataRefresh_RefreshesTheTablesAfterOneThatFails()
        Dim Owner = NewUser("o")
        ' This query lacks the column N that its link needs.
        OdbcTable(Owner, "SELECT 'x' AS OTHER", "(@p0, 'NAME', 'N')")
        Dim T = OdbcTable(Owner, "SELECT 'y' AS N", "(@p0, 'NAME', 'N')")
        Assert.Equal("y", Exec("SELECT NAME FROM MMDATA WHERE TABLENO = @p0", T))
    End Sub

    ' A plan's tasks, mapped to a number column, added (refresh type 1) to a monthly table, which the table page stores
    ' without review days: the task whose value is text is skipped.
    <Fact>
    Public Sub ExternalDataRefresh_AddsThePlansTasksToAMonthlyTable()
        Dim Owner = NewUser("o"), T = NewTable(Owner, NewNode(Owner))
        Dim Plan = NewDoc("I", Owner, 0, "plan.xml", "<Project xmlns=""http://schemas.microsoft.com/project""><Tasks>" &
                          "<Task><UID>1</UID><ID>1</ID><Name>n/a</Name></Task><Task><UID>2</UID><ID>2</ID><Name>5</Name></Task></Tasks></Project>")
        Exec("UPDATE MMTABLEDEF SET DATA_CONNECT_TYPE = 'P', DATA_CONNECT_PARAM = @p1, DATA_CONNECT_REFRESH_TIME = 0, " &
             "DATA_CONNECT_REFRESH_TYPE = 1, TIME_PERIOD = 'M', DEFAULT_REVIEW = NULL WHERE TABLENO = @p0", T, CStr(Plan))
        Exec("INSERT INTO MMCOLUMNDEF (TABLENO, COLUMN_NAME, LINK_COLUMN) VALUES (@p0, 'VALUE1', 'Name')", T)
        Run(Svc, "External_Data_Refersh")
        ' Only the task named "5" becomes a row, read back as "5.00"; no "NULL" appears, so 'n/a'
        ' left no row at all.
        Assert.Equal("5.00", Exec("SELECT GROUP_CONCAT(IFNULL(VALUE1, 'NULL')) FROM MMDATA WHERE TABLENO = @p0", T))
    End Sub

    <Fact>
    Public Sub WatchedNodes_AnnouncesATableWhoseRefreshReportsAnErrorOnlyOnce()
        ' Refreshing 'n/a' into a number column makes this table's refresh report an error.
        Dim Owner = NewUser("o"), T = OdbcTable(Owner, "SELECT 'n/a' AS QTY", "(@p0, 'VALUE1', 'QTY')")
        Exec("INSERT INTO MMWATCHES (USER_ID, WATCH_TYPE, ITEM_NO, STATUS_TO_SEND) SELECT @p0, 'N', NODE_NO, 'V' FROM MMTABLEDEF WHERE TABLENO = @p1", Owner, T)
        Run(Svc, "WatchedNodes")
        ' One 'T' alert for the new table before the next refresh.
        Assert.Equal(1L, Alerts(Owner, "T"))
        Run(Svc, "External_Data_Refersh")   ' its error deletes every alert of the table, the announcement too
        Run(Svc, "WatchedNodes")
        ' Once the error has cleared the table's alerts, the next WatchedNodes run does not
        ' announce the table again.
        Assert.Equal(0L, Alerts(Owner, "T"))
    End Sub
End Class
