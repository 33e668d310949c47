Imports System.Data
Imports MM_CommonFunctions
Imports MM_User
Imports MM_Document
Imports System.Configuration
Imports AjaxPro
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ZenleVan

Partial Class Document_DocumentReviewApproval
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The page's login name is converted into this Integer in Page_Load, so it must be numeric
    ''' text. Both user drop-down loaders pass it in to leave the current user out of their lists.
    ''' </summary>
    Dim UserId As Integer
    Dim connection As String
    Dim Provider As String
    Dim objCommon As CommonFunctions
    Dim objUser As User
    Dim objDocument As Document
    Dim ds As DataSet
    Dim dtable As DataTable
    Dim Grant_Ref As Integer
    Dim RowsCount As Integer
    Dim TempTable As DataTable, DView As DataView
    ''' <summary>
    ''' This is Protected so the page markup can read it. It is set to "C" only in
    ''' DisplayPageHeaderSection, when the current login matches the document's DOC_STATUS_BY value;
    ''' otherwise it stays Nothing.
    ''' </summary>
    Protected sMode As String
    Dim GrantRef, GrantType As String
    Dim ParamDocNo As Integer
    Dim ParamAction As String
    Dim NonDeletedRowsTable As DataTable, RowArray As DataRow
    Dim NewRow As DataRow
    Dim UserDt As DataTable, DRows As DataRow()
    ''' <summary>
    ''' This collects the queued database commands for one save. UpdateMMDocumentReview creates it
    ''' fresh, and the per-row insert, update and delete calls append to it before it is run in a
    ''' single call.
    ''' </summary>
    Dim TransactionList As ArrayList


#Region "Page Load"

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        UserId = Page.User.Identity.Name
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Document_DocumentReviewApproval))
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        objCommon = New CommonFunctions(Provider, connection)
        objDocument = New Document(Provider, connection)
        objUser = New User(Provider, connection)

        lblError.Text = ""
        ' The referring URL is stored only while the hidden field is still empty. Later postbacks
        ' would otherwise overwrite it with this page's own address.
        If hdnFileReferer.Value.Length = 0 AndAlso Request.UrlReferrer IsNot Nothing Then hdnFileReferer.Value = Request.UrlReferrer.PathAndQuery
        If Not (Request.Params Is Nothing) Then
            ' DOC_NO is converted to an Integer. The header lookup, the grid load and the save all
            ' use this value.
            ParamDocNo = Request.Params("DOC_NO")
            ParamAction = Request.Params("Action")

            ' The query-string action preselects the drop-down only when it is "A" or "R"; any
            ' other value leaves the drop-down as it was.
            If ParamAction = "A" Or ParamAction = "R" Then
                drpAction.SelectedValue = ParamAction
            End If

        End If

        If Not (Page.IsPostBack) Then

            ' The days-for-action box is enabled only when the page is opened for approval or
            ' review. The save multiplies nothing but adds this many days to the current time for
            ' those two actions.
            If ParamAction = "A" Or ParamAction = "R" Then
                txtDaysForAction.Enabled = True
            Else
                txtDaysForAction.Enabled = False
            End If
            ' These loads run on the first request only. A postback keeps the controls' state, and
            ' the working table in SharedValues keeps the edits the Ajax calls have made.
            FillUserCodeDropDown()
            FillUserCodeNewRowDropDown()
            DisplayPageHeaderSection()
            BindDocRiviewDataToGrid()

            If ParamAction = "A" Or ParamAction = "R" Then
                drpAction.SelectedValue = ParamAction
            End If
        End If

    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' This reloads the document's review rows from the database and rebuilds the working table
    ''' that every Ajax method and the save read. Each loaded row is tagged RECORD_STATUS "U", and
    ''' the grid itself is bound to the untagged original table.
    ''' </summary>
    Private Sub BindDocRiviewDataToGrid()

        Dim ds As New DataSet
        ds = objDocument.SEL_DOCREVIEW_FOR_DOC(ParamDocNo)
        SharedValues.SharedDocReviewApprovalDt = New DataTable
        TempTable = ds.Tables(0).Copy()
        TempTable.Columns.Add("RECORD_STATUS", GetType(String))
        Dim intloopCounter As Integer
        For intloopCounter = 0 To TempTable.Rows.Count - 1
            TempTable.Rows(intloopCounter).Item("RECORD_STATUS") = "U"
        Next
        SharedValues.SharedDocReviewApprovalDt = TempTable.Copy()
        ' AcceptChanges leaves every row Unchanged. Change tracking is done through the
        ' RECORD_STATUS column ("U", "A", "M", "D"), not through DataRowState.
        SharedValues.SharedDocReviewApprovalDt.AcceptChanges()

        MMDocRvwApprovGrd.DataSource = ds.Tables(0)
        MMDocRvwApprovGrd.DataBind()

    End Sub

    ''' <summary>
    ''' This fills the header labels and window title from the document's first returned row. It
    ''' does nothing when the lookup returns Nothing or no rows.
    ''' </summary>
    Private Sub DisplayPageHeaderSection()
        Dim dt As DataTable
        Dim HeaderTitle As String
        dt = objDocument.SELECT_DOC_FOR_CHECK_IN(ParamDocNo)
        If Not (dt Is Nothing) Then
            If dt.Rows.Count > 0 Then
                lblDocuementReference.Text = dt.Rows(0).Item("DOC_REF").ToString()
                lblDocumentDescription.Text = dt.Rows(0).Item("DOC_DESC").ToString()
                ' The version label is read back by UpdateMMDocumentReview as the version written
                ' with new review rows. The header must therefore be shown before a save.
                lblDocumentVersion.Text = dt.Rows(0).Item("VERSION").ToString()
                HeaderTitle = "Document Review/Approve : " + dt.Rows(0).Item("DOC_REF").ToString + " : " + dt.Rows(0).Item("DOC_DESC").ToString
                lblWindowTitle.Text = HeaderTitle
                If Page.User.Identity.Name = dt.Rows(0).Item("DOC_STATUS_BY") Then
                    sMode = "C"
                End If
            End If
        End If
    End Sub

#End Region

#Region "Ajax Call Functions"

    ''' <summary>
    ''' The grid's user list comes from the active users, excluding the current login. Binding here
    ''' re-renders the grid with that list.
    ''' </summary>
    Public Sub FillUserCodeDropDown()
        dtable = objUser.GetActiveUsers_Exclude_CurLogin(UserId)
        MMDocRvwApprovGrd.UserDataSource = dtable
        MMDocRvwApprovGrd.DataBind()
    End Sub

    ''' <summary>
    ''' The new-row reviewer drop-down gets the same user list with a "-Select-" entry inserted at
    ''' index 0 and given the value "-1". That entry is selected by default, so no reviewer is
    ''' chosen until the user picks one.
    ''' </summary>
    Public Sub FillUserCodeNewRowDropDown()
        dtable = objUser.GetActiveUsers_Exclude_CurLogin(UserId)
        Dim AllRow As DataRow = dtable.NewRow
        AllRow.Item("user_code") = "-1"
        AllRow.Item("user_id") = "-1"
        AllRow.Item("user_name") = "-Select-"
        dtable.Rows.InsertAt(AllRow, 0)
        drpNewRowReviewerCode.SelectedValue = "-1"
        drpNewRowReviewerCode.DataSource = dtable
        drpNewRowReviewerCode.DataBind()
    End Sub

    ''' <summary>
    ''' This returns the user's status, forward user id and forward description joined by "##", for
    ''' the client to split. When no out-of-office row exists, both forward parts are empty, giving
    ''' "status####".
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function GetUserStatus(ByVal str As String) As String

        ' Ajax methods set up their own configuration and helper objects instead of relying on
        ' fields filled in Page_Load.
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        objCommon = New CommonFunctions(Provider, connection)
        objUser = New User(Provider, connection)

        Dim userStatus As String = ""
        userStatus = objUser.GetUserStatus(str)

        Dim ForwardUserId As String = ""
        Dim dt As DataTable
        Dim ForwardNmae As String = ""
        dt = objUser.SEL_REV_APROV_OOF_USER(str)
        If dt.Rows.Count > 0 Then
            ForwardUserId = dt.Rows(0).Item("FORWARD_USER_ID").ToString()
            ForwardNmae = dt.Rows(0).Item("FORWARD_DESC").ToString()
        End If
        Return userStatus & "##" & ForwardUserId & "##" & ForwardNmae
    End Function

    ''' <summary>
    ''' This adds a reviewer to the working table and returns the grid re-rendered as HTML. It
    ''' returns an empty string, changing nothing, when that user code is already present in a row
    ''' not marked "D". The caller can use the empty result to tell that the reviewer is a
    ''' duplicate.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function DrawAjaxGrid(ByVal ReviewerCode As String, ByVal ReviewerName As String, ByVal Active As String, ByVal Review As Boolean, ByVal Approve As Boolean, ByVal Status As String) As String

        Dim strGridHtml As String = ""
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        objUser = New User(Provider, connection)
        objCommon = New CommonFunctions(Provider, connection)
        Dim UserDropDownDt, SharedDocReviewApprovalDt As DataTable
        Dim DrpReviewerCode As New DropDownList
        Dim NewRow As DataRow

        UserDropDownDt = New DataTable


        ' A blank Active value is filled in by looking up the reviewer's status.
        If (Active.Trim.Length = 0) Then
            Active = objUser.GetUserStatus(ReviewerCode)
        End If

        SharedDocReviewApprovalDt = SharedValues.SharedDocReviewApprovalDt
        ' Single quotes are doubled so the code fits inside the quoted RowFilter literal. For
        ' example, O'Neil becomes 'O''Neil'. This filter sits on the default view of the working
        ' table itself, so it is replaced at the later RowFilter before the grid is built.
        SharedDocReviewApprovalDt.DefaultView.RowFilter = "USER_CODE='" & Replace(ReviewerCode, "'", "''") & "' AND RECORD_STATUS Not In ('D')"
        If SharedDocReviewApprovalDt.DefaultView.ToTable.Rows.Count > 0 Then
            strGridHtml = ""
            Return strGridHtml
        End If

        ' The new row gets DOC_NO "-1" and RECORD_STATUS "A", so the save inserts it rather than
        ' updating it.
        NewRow = SharedValues.SharedDocReviewApprovalDt.NewRow()
        NewRow.Item("DOC_NO") = "-1"
        NewRow.Item("USER_CODE") = ReviewerCode
        NewRow.Item("USER_NAME") = ReviewerName
        NewRow.Item("USER_ACTIVE") = Active
        NewRow.Item("REVIEW") = Review
        NewRow.Item("APPROVE") = Approve
        NewRow.Item("STATUS") = Status
        NewRow.Item("RECORD_STATUS") = "A"
        ' Inserting at Rows.Count appends the row at the end.
        SharedValues.SharedDocReviewApprovalDt.Rows.InsertAt(NewRow, SharedValues.SharedDocReviewApprovalDt.Rows.Count)
        SharedValues.SharedDocReviewApprovalDt.AcceptChanges()

        SharedDocReviewApprovalDt = SharedValues.SharedDocReviewApprovalDt
        SharedDocReviewApprovalDt.DefaultView.RowFilter = "RECORD_STATUS Not In ('D')"

        ' A fresh grid control is built, bound and rendered into a string writer, and the
        ' resulting HTML is what the client receives. Rows marked "D" are filtered out of the
        ' view, but they stay in the table for the save. This grid lists all active users, not the
        ' list that excludes the current login.
        MMDocRvwApprovGrd = New MMDocumentReviewApprovalGrid
        UserDropDownDt = objUser.GetActiveUsers()
        MMDocRvwApprovGrd.UserDataSource = UserDropDownDt
        MMDocRvwApprovGrd.DataSource = SharedDocReviewApprovalDt.DefaultView.ToTable()
        MMDocRvwApprovGrd.DataBind()

        Dim CustomGridOutput As StringWriter = New StringWriter()
        Dim CustomGridHtmlWriter As HtmlTextWriter = New HtmlTextWriter(CustomGridOutput)
        MMDocRvwApprovGrd.RenderControl(CustomGridHtmlWriter)
        strGridHtml = CustomGridOutput.ToString()
        Return strGridHtml

    End Function

    ''' <summary>
    ''' This sets the REVIEW flag when ApproveReviewFor is "R", or the APPROVE flag when it is "A",
    ''' on every row with the given user code. It then returns the re-rendered grid.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function UpdateForReviewApprove(ByVal ReviewerCode As String, ByVal ApproveReview As Boolean, ByVal ApproveReviewFor As String)
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        objCommon = New CommonFunctions(Provider, connection)
        objUser = New User(Provider, connection)
        Dim SharedDocReviewApprovalDt As DataTable
        If (SharedValues.SharedDocReviewApprovalDt.Rows.Count > 0) Then
            Dim intLoopCounter As Integer
            For intLoopCounter = 0 To SharedValues.SharedDocReviewApprovalDt.Rows.Count - 1
                If (SharedValues.SharedDocReviewApprovalDt.Rows(intLoopCounter).Item("USER_CODE").ToString() = ReviewerCode) Then
                    If (ApproveReviewFor = "R") Then
                        SharedValues.SharedDocReviewApprovalDt.Rows(intLoopCounter).Item("REVIEW") = ApproveReview
                    End If
                    If (ApproveReviewFor = "A") Then
                        SharedValues.SharedDocReviewApprovalDt.Rows(intLoopCounter).Item("APPROVE") = ApproveReview
                    End If
                    ' Only loaded rows move from "U" to "M". Rows added in this session stay "A"
                    ' so they are still inserted, and rows marked "D" keep that mark.
                    If (SharedValues.SharedDocReviewApprovalDt.Rows(intLoopCounter).Item("RECORD_STATUS") = "U") Then
                        SharedValues.SharedDocReviewApprovalDt.Rows(intLoopCounter).Item("RECORD_STATUS") = "M"
                    End If
                End If
            Next
        End If
        SharedDocReviewApprovalDt = SharedValues.SharedDocReviewApprovalDt
        SharedDocReviewApprovalDt.DefaultView.RowFilter = "RECORD_STATUS Not In ('D')"

        MMDocRvwApprovGrd = New MMDocumentReviewApprovalGrid

        UserDt = objUser.GetActiveUsers()
        MMDocRvwApprovGrd.UserDataSource = UserDt
        MMDocRvwApprovGrd.DataSource = SharedDocReviewApprovalDt.DefaultView.ToTable()
        MMDocRvwApprovGrd.DataBind()

        Dim CustomGridOutput As StringWriter = New StringWriter()
        Dim CustomGridHtmlWriter As HtmlTextWriter = New HtmlTextWriter(CustomGridOutput)
        MMDocRvwApprovGrd.RenderControl(CustomGridHtmlWriter)
        Return CustomGridOutput.ToString()
    End Function

    ''' <summary>
    ''' This swaps a reviewer by marking every row with the old code "D" and appending a new "A" row
    ''' for the new code. The new row has USER_ACTIVE "Yes", STATUS "Pending" and the new user's
    ''' forward id. All of this happens only when the working table already has rows.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function UpdateGrdItemForReviewerCode(ByVal OldReviewerCode As String, ByVal NewReviewerCode As String, ByVal ReviewerName As String, ByVal Review As Boolean, ByVal Approve As Boolean)

        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        objCommon = New CommonFunctions(Provider, connection)
        objUser = New User(Provider, connection)

        'While updating 
        If (SharedValues.SharedDocReviewApprovalDt.Rows.Count > 0) Then
            Dim intLoopCounter As Integer
            For intLoopCounter = 0 To SharedValues.SharedDocReviewApprovalDt.Rows.Count - 1
                If (SharedValues.SharedDocReviewApprovalDt.Rows(intLoopCounter).Item("USER_CODE") = OldReviewerCode) Then
                    SharedValues.SharedDocReviewApprovalDt.Rows(intLoopCounter).Item("RECORD_STATUS") = "D"
                    SharedValues.SharedDocReviewApprovalDt.AcceptChanges()
                End If
            Next

            ' The forward id stays empty when the new reviewer has no out-of-office row.
            Dim ForwardId As String = ""
            Dim dt As DataTable
            dt = objUser.SEL_REV_APROV_OOF_USER(NewReviewerCode)
            If dt.Rows.Count > 0 Then
                ForwardId = dt.Rows(0).Item("FORWARD_USER_ID")
            End If


            Dim NewRow As DataRow

            NewRow = SharedValues.SharedDocReviewApprovalDt.NewRow()
            NewRow.Item("DOC_NO") = "-1"
            NewRow.Item("USER_CODE") = NewReviewerCode
            NewRow.Item("USER_NAME") = ReviewerName
            NewRow.Item("USER_ACTIVE") = "Yes"
            NewRow.Item("REVIEW") = Review
            NewRow.Item("APPROVE") = Approve
            NewRow.Item("STATUS") = "Pending"
            NewRow.Item("FORWARD_USER_ID") = ForwardId
            NewRow.Item("RECORD_STATUS") = "A"
            SharedValues.SharedDocReviewApprovalDt.Rows.Add(NewRow)
            SharedValues.SharedDocReviewApprovalDt.AcceptChanges()
        End If

        Dim SharedDocReviewApprovalDt As DataTable
        SharedDocReviewApprovalDt = SharedValues.SharedDocReviewApprovalDt
        SharedDocReviewApprovalDt.DefaultView.RowFilter = "RECORD_STATUS Not In ('D')"

        MMDocRvwApprovGrd = New MMDocumentReviewApprovalGrid

        UserDt = objUser.GetActiveUsers()
        MMDocRvwApprovGrd.UserDataSource = UserDt
        MMDocRvwApprovGrd.DataSource = SharedDocReviewApprovalDt.DefaultView.ToTable()
        MMDocRvwApprovGrd.DataBind()

        Dim CustomGridOutput As StringWriter = New StringWriter()
        Dim CustomGridHtmlWriter As HtmlTextWriter = New HtmlTextWriter(CustomGridOutput)
        MMDocRvwApprovGrd.RenderControl(CustomGridHtmlWriter)
        Return CustomGridOutput.ToString()
    End Function

    ''' <summary>
    ''' Deletion is only a mark: matching rows get RECORD_STATUS "D" and stay in the table, so the
    ''' save can issue deletes for them. The view filter hides them from the returned grid.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function DeleteValueTempTable(ByVal UserCode As String) As String
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        objCommon = New CommonFunctions(Provider, connection)
        objUser = New User(Provider, connection)

        Dim SharedDocReviewApprovalDt As New DataTable

        Try
            If (SharedValues.SharedDocReviewApprovalDt.Rows.Count > 0) Then
                Dim intLoopCounter As Integer
                For intLoopCounter = 0 To SharedValues.SharedDocReviewApprovalDt.Rows.Count - 1
                    If (SharedValues.SharedDocReviewApprovalDt.Rows(intLoopCounter).Item("USER_CODE") = UserCode) Then
                        SharedValues.SharedDocReviewApprovalDt.Rows(intLoopCounter).Item("RECORD_STATUS") = "D"
                    End If
                Next
            End If
            SharedValues.SharedDocReviewApprovalDt.AcceptChanges()
        Catch ex As Exception
            ' An exception is written to the response, and the grid is still rendered from
            ' whatever state the table reached.
            Response.Write(ex.Message)
        End Try

        SharedDocReviewApprovalDt = SharedValues.SharedDocReviewApprovalDt
        SharedDocReviewApprovalDt.DefaultView.RowFilter = "RECORD_STATUS Not In ('D')"

        MMDocRvwApprovGrd = New MMDocumentReviewApprovalGrid

        UserDt = objUser.GetActiveUsers()
        MMDocRvwApprovGrd.UserDataSource = UserDt
        MMDocRvwApprovGrd.DataSource = SharedDocReviewApprovalDt.DefaultView.ToTable()
        MMDocRvwApprovGrd.DataBind()

        Dim CustomGridOutput As StringWriter = New StringWriter()
        Dim CustomGridHtmlWriter As HtmlTextWriter = New HtmlTextWriter(CustomGridOutput)
        MMDocRvwApprovGrd.RenderControl(CustomGridHtmlWriter)
        Return CustomGridOutput.ToString()
    End Function

#End Region

#Region "Database Update"

    ''' <summary>
    ''' This turns the working table into queued commands, one branch per RECORD_STATUS, then runs
    ''' the whole list in one call. "A" rows are inserted, "M" rows are updated, and "D" rows are
    ''' deleted. "U" rows produce no command.
    ''' </summary>
    Private Sub UpdateMMDocumentReview()
        Dim DocNo As Integer
        Dim ReviewApproveFor As Object = Nothing
        Dim ReviewedOn, AproveOn As Object
        Dim Status As String = Nothing
        Dim ActionDate, ExpiryDate As Object
        ' This local shadows the page's UserId field. It holds the id looked up for each row's
        ' user code.
        Dim UserId As Integer
        Dim DocVersion As Object
        Dim ReviewValue, ApproveValue As Object
        Dim ReviewStatus As String = ""

        TransactionList = New ArrayList()

        DocNo = ParamDocNo
        DocVersion = lblDocumentVersion.Text
        Status = drpAction.SelectedValue
        ' ReviewApproveFor is "A", "R" or Nothing. When it is Nothing, no Select Case branch
        ' matches, so ReviewStatus keeps its initial empty string.
        If (drpAction.SelectedValue = "R" Or drpAction.SelectedValue = "A") Then
            ReviewApproveFor = drpAction.SelectedValue
        Else
            ReviewApproveFor = Nothing
        End If

        If (SharedValues.SharedDocReviewApprovalDt.Rows.Count > 0) Then
            For Each RowArray As DataRow In SharedValues.SharedDocReviewApprovalDt.Rows
                If (RowArray.Item("RECORD_STATUS").ToString() = "A") Then 'New Row Added
                    ' New rows are always written with status "P". Because Status is not
                    ' reassigned afterwards, it stays "P" for later rows too.
                    Status = "P"
                    ActionDate = Now()
                    ' The Boolean flags become "Y" or "N". For example, REVIEW True and APPROVE
                    ' False give "Y" and "N". With action "R", that row gets ReviewStatus "R";
                    ' with action "A", it gets Nothing.
                    ReviewValue = IIf(RowArray.Item("REVIEW") = True, "Y", "N")
                    ApproveValue = IIf(RowArray.Item("APPROVE") = True, "Y", "N")

                    Select Case (ReviewApproveFor)
                        Case "A"
                            If ApproveValue = "Y" Then
                                ReviewStatus = "A"
                            Else
                                ReviewStatus = Nothing
                            End If
                        Case "R"
                            If ReviewValue = "Y" Then
                                ReviewStatus = "R"
                            Else
                                ReviewStatus = Nothing
                            End If
                        Case "-2"
                            ReviewStatus = Nothing
                    End Select

                    UserId = objCommon.GRANT_GET_USERID(RowArray.Item("USER_CODE"))
                    ' ExpiryDate and ReviewedOn are set only for approval or review. For example,
                    ' a box value of "7" gives an expiry seven days from now. For any other action
                    ' they stay Nothing, and the text box is not read.
                    If ReviewApproveFor = "A" Or ReviewApproveFor = "R" Then
                        ExpiryDate = Now.AddDays(txtDaysForAction.Text)
                        ReviewedOn = Now
                    End If

                    objDocument.INS_MMDOCREVIEW(TransactionList, DocNo, UserId, ReviewValue, ApproveValue, DocVersion, ActionDate, Status, ReviewStatus, ReviewedOn, ExpiryDate, False)
                End If
                If (RowArray.Item("RECORD_STATUS").ToString() = "M") Then
                    ReviewValue = IIf(RowArray.Item("REVIEW") = True, "Y", "N")
                    ApproveValue = IIf(RowArray.Item("APPROVE") = True, "Y", "N")

                    Select Case (ReviewApproveFor)
                        Case "A"
                            If ApproveValue = "Y" Then
                                ReviewStatus = "A"
                            Else
                                ReviewStatus = Nothing
                            End If
                        Case "R"
                            If ReviewValue = "Y" Then
                                ReviewStatus = "R"
                            Else
                                ReviewStatus = Nothing
                            End If
                        Case "-2"
                            ReviewStatus = Nothing
                    End Select
                    UserId = objCommon.GRANT_GET_USERID(RowArray.Item("USER_CODE"))
                    If ReviewApproveFor = "A" Or ReviewApproveFor = "R" Then
                        ExpiryDate = Now.AddDays(txtDaysForAction.Text)
                        ReviewedOn = Now
                    End If
                    objDocument.UPD_MMDOCREVIEW(TransactionList, DocNo, UserId, ReviewValue, ApproveValue, ReviewStatus, ReviewedOn, ExpiryDate, Nothing, False)
                    ' A modified row with both flags now "N" gets an update followed by a delete,
                    ' so it ends up removed.
                    If ReviewValue = "N" And ApproveValue = "N" Then
                        objDocument.DEL_MMDOCREVIEW(TransactionList, DocNo, UserId, False)
                    End If
                End If
                If (RowArray.Item("RECORD_STATUS").ToString() = "D") Then
                    UserId = objCommon.GRANT_GET_USERID(RowArray.Item("USER_CODE"))
                    objDocument.DEL_MMDOCREVIEW(TransactionList, DocNo, UserId, False)
                End If
            Next

            ' The document itself is marked for approval or review only for those two actions.
            ' This happens after all row commands are queued.
            If (drpAction.SelectedValue = "A" Or drpAction.SelectedValue = "R") Then
                objDocument.UPD_MMDOCUMEMT_FOR_APPROVAL_REVIEW(TransactionList, ReviewApproveFor, DocNo, True)
            End If

        End If

        ' Nothing is executed when no command was queued, for example when the table is empty or
        ' every row is "U". A result of -1 shows the error label, which stops btnSave_Click from
        ' redirecting.
        If TransactionList.Count > 0 Then
            If objDocument.ExecuteTransactionsForDocApproveReview(TransactionList) = -1 Then
                lblError.Text = "Error while processing your request"
                lblError.Visible = True
            End If
        End If
    End Sub

#End Region

#Region "Button Click Events"

    ''' <summary>
    ''' This saves, then reloads the drop-downs and rebuilds the working table from the database so
    ''' every row is back to "U". The redirect home happens only when the save left no error text.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        UpdateMMDocumentReview()
        FillUserCodeDropDown()
        FillUserCodeNewRowDropDown()
        BindDocRiviewDataToGrid()

        If lblError.Text.Length = 0 Then
            Response.Redirect("../home.aspx")
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Any unhandled error on this page sends the user to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
