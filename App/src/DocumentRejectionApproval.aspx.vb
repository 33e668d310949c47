Imports Microsoft.VisualBasic
Imports System.Configuration
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Web
Imports System.ComponentModel
Imports System.Web.UI.HtmlControls

Partial Class Document_DocumentRejectionApproval
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Numeric id of the signed-in user, converted from the identity name in Page_Load. It is the
    ''' key for the review comment, review file, alert and watch lookups on this page.
    ''' </summary>
    Dim UserId As Integer
    Dim connection As String
    Dim Provider As String
    Dim objCommon As MM_CommonFunctions.CommonFunctions
    Dim objUser As MM_User.User
    Dim objDocument As MM_Document.Document
    Dim ds As DataSet
    Dim dtable As DataTable
    Dim Grant_Ref As Integer
    Dim RowsCount As Integer

    Dim TempTable As DataTable
    Dim DView As DataView
    Dim retValue As Integer
    Dim GrantRef As String
    Dim GrantType As String
    Dim NonDeletedRowsTable As DataTable
    Dim RowArray As DataRow
    Dim NewRow As DataRow
    Dim UserDt As DataTable
    Dim DRows As DataRow()

    'Collection to hold the transaction sets
    Dim TransactionList As ArrayList

    Dim CallerPage As String
    Dim AppPath As String

    ''' <summary>
    ''' Document number taken from the DOC_NO request value. A missing value converts to 0, and a
    ''' non-numeric value raises an error that Page_Error turns into a redirect.
    ''' </summary>
    Protected ParamDocNo As Integer
    ''' <summary>
    ''' Working mode of the page. After Page_Load it is H only when the request asked for H.
    ''' Otherwise it is C when the current user matches Doc_status_by, and A for any other user. It
    ''' decides whether the grid is editable, whether the status combo is locked, and which save
    ''' path btnSave_Click takes.
    ''' </summary>
    Protected ParamModeType As String
    Protected DocHasBLOBData As Boolean = False
    ''' <summary>
    ''' Set to True by DocInDocReviewBlob when this user already has a review file stored for the
    ''' document version. It starts False on every request and nothing on this page sets it back.
    ''' </summary>
    Protected DocsInDocReviewBlob As Boolean = False
    Dim DocumentDT As DataTable
    Protected DOC_STATUS As String
    ''' <summary>
    ''' Text form of the document number, built into the check-out, check-in and watch redirect
    ''' URLs.
    ''' </summary>
    Public DOC_NO As String
    ''' <summary>
    ''' Version asked for in the query string. An empty value means DisplayPageHeaderSection falls
    ''' back to the version stored on the document.
    ''' </summary>
    Protected Doc_Version As String

    ''' <summary>
    ''' All exceptions are handled by the method
    ''' The user is transfered to a page where the exception is displayed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Error
        ' Any unhandled error in the page lifecycle ends in this redirect, so no error text is
        ' shown on this page. That includes a failed integer conversion, or a document lookup with
        ' no rows, in Page_Load.
        Response.Redirect("../External/Exception.aspx")
    End Sub

    ''' <summary>
    ''' The proc executes when the page is loaded
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>EventArgs</remarks>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The identity name must be numeric text, because it becomes the integer user id used by
        ' every lookup below.
        UserId = CType(Me.Page.User.Identity.Name, Integer)
        ' Registration lets client script call the methods marked AjaxMethod further down without
        ' a full postback.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Document_DocumentRejectionApproval))

        ' All three helper objects are built from the same provider and connection settings in
        ' appSettings. DrawAjaxGrid repeats this setup for itself instead of using these fields.
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")

        objCommon = New MM_CommonFunctions.CommonFunctions(Provider, connection)
        objDocument = New MM_Document.Document(Provider, connection)
        objUser = New MM_User.User(Provider, connection)

        lblError.Text = ""
        ' Default return target after a save. btnSave_Click uses it when Session holds no NodalID.
        hdnFileReferer.Value = "../home.aspx"
        If Not Request.Params Is Nothing Then

            ParamDocNo = CType(Request.Params("DOC_NO"), Integer)
            ParamModeType = Request.Params("MODE_TYPE")

            If Not Request.Params("Version") Is Nothing Then
                Doc_Version = Request.Params("Version").ToString()
            Else
                Doc_Version = ""
            End If

            ' DOC_NO passes through an integer conversion before it is stored as text. A request
            ' value of 007 therefore becomes 7 in the hidden field and in every redirect URL.
            DOC_NO = CType(Request.Params("DOC_NO"), Integer)
            hdnDOC_NO.Value = CType(DOC_NO, Integer)
            hdnUserID.Value = CType(UserId, String)
            ' hdnGridModeType keeps the raw MODE_TYPE from the request, not the C or A value that
            ' ParamModeType may be changed to just below.
            hdnGridModeType.Value = Request.Params("MODE_TYPE")
            If ParamDocNo.ToString <> "" Then
                ' Rows(0) assumes the document detail returned a row. An unknown document number
                ' raises an error here, which Page_Error handles.
                DocumentDT = objDocument.GetDocumentDetailForDoc(CType(hdnDOC_NO.Value, Integer))
                ' Unless the page was opened in H mode, the requested mode is replaced. For
                ' example, user 12 on a document whose Doc_status_by is 12 becomes C, and user 15
                ' on the same document becomes A.
                If ParamModeType <> "H" Then
                    If UserId.ToString = DocumentDT.Rows(0).Item("Doc_status_by").ToString Then
                        ParamModeType = "C"
                    Else
                        ParamModeType = "A"
                    End If
                End If

                ' Maps the one-letter DOC_STATUS to the alert label text. A blank status is
                ' treated like N. Any letter not listed leaves the label text as it was.
                DOC_STATUS = DocumentDT.Rows(0).Item("DOC_STATUS").ToString()
                If DOC_STATUS = "I" Then
                    lblDocumentAlertAction.Text = "Checked In"
                ElseIf DOC_STATUS = "O" Then
                    lblDocumentAlertAction.Text = "Checked Out"
                ElseIf DOC_STATUS = "D" Then
                    lblDocumentAlertAction.Text = "Deleted"
                ElseIf DOC_STATUS = "H" Then
                    lblDocumentAlertAction.Text = "Hidden"
                ElseIf DOC_STATUS = "N" Or DOC_STATUS.Trim.Length = 0 Then
                    lblDocumentAlertAction.Text = "New Document being Created"
                ElseIf DOC_STATUS = "R" Then
                    lblDocumentAlertAction.Text = "Pending Review"
                ElseIf DOC_STATUS = "A" Then
                    lblDocumentAlertAction.Text = "Pending Approval"
                ElseIf DOC_STATUS = "C" Then
                    lblDocumentAlertAction.Text = "Complete"
                End If
                hdnDOC_STATUS.Value = DOC_STATUS
                hdnDocRef.Value = DocumentDT.Rows(0).Item("DOC_DESC").ToString()
                hdnDocDesc.Value = DocumentDT.Rows(0).Item("DOC_REF").ToString()
                Dim DocumentLastStatus As String
                ' The last-status text is shown only when the call returns a non-empty string.
                ' Otherwise the label keeps its markup value.
                DocumentLastStatus = objDocument.GetDocumentLastStatusDetails(CType(UserId, String), CType(DOC_NO, Integer))
                If Len(DocumentLastStatus) > 0 Then

                    lblLastStatusDetail.Text = DocumentLastStatus
                End If
            End If

        End If
        ' Resetting the counter on every page request makes the first DrawAjaxGrid call afterwards
        ' fetch the highest comment number from the database, rather than continuing from an
        ' earlier count.
        SharedValues.SharedDocReviewMaxCommentNo = 0
        ' Order matters on first load. DisplayPageHeaderSection fills lblDocumentVersion, and
        ' BindDocReviewDataToGrid and DocInDocReviewBlob then read that label as the version. On
        ' postbacks this block is skipped and the label keeps its text through view state.
        If Not Page.IsPostBack Then
            DisplayPageHeaderSection()
            BindDocReviewDataToGrid(ParamModeType)
            WatchForDocument()
            DocInDocReviewBlob()
        End If
        ' H mode disables saving on first load and on postbacks alike, once the mode rules above
        ' have run.
        If ParamModeType = "H" Then
            btnSave.Enabled = False
        End If
    End Sub

    Private Sub WatchForDocument()
        Dim IsAlertWatch As Boolean = False
        ' Checking the document has watch
        IsAlertWatch = objCommon.CheckDocHasWatch(UserId, "D", ParamDocNo)
        If IsAlertWatch = True Then
            ImgForWatch.ImageUrl = "../images/btn_eye_green.jpg"
        Else
            ImgForWatch.ImageUrl = "../images/btn_eye_red.jpg"
        End If
    End Sub

    Private Sub SetViewDocumentDisplay()
        Dim DocReviewBLOBDT As DataTable = Nothing
        DocReviewBLOBDT = objDocument.SELECT_DOC_REVIEW_BLOB(ParamDocNo, lblDocumentVersion.Text, UserId)
        If Not DocReviewBLOBDT Is Nothing Then
            If DocReviewBLOBDT.Rows.Count > 0 Then
                btnViewDocument.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' display the header section on the page
    ''' </summary>
    Private Sub DisplayPageHeaderSection()
        ' Reads the document again by ParamDocNo and records whether the main document has BLOB
        ' content. The header labels are filled only when at least one row comes back.
        Dim DocDt As DataTable = objDocument.GetDocumentDetailForDoc(ParamDocNo)
        DocHasBLOBData = objDocument.DocumentExistsInBLOB(ParamDocNo)
        If Not DocDt Is Nothing Then
            If DocDt.Rows.Count > 0 Then
                lblDocuementReference.Text = DocDt.Rows(0).Item("DOC_REF").ToString()
                lblDocumentDescription.Text = DocDt.Rows(0).Item("DOC_DESC").ToString()
                ' A Version in the query string takes precedence over the stored version.
                ' hdnVersion then mirrors whichever value was chosen.
                If Doc_Version = "" Then
                    lblDocumentVersion.Text = DocDt.Rows(0).Item("VERSION").ToString()
                Else
                    lblDocumentVersion.Text = Doc_Version
                End If

                hdnVersion.Value = lblDocumentVersion.Text
                Dim title As String
                title = "Document Review/Approve : " & DocDt.Rows(0).Item("DOC_REF").ToString() + " : " & DocDt.Rows(0).Item("DOC_DESC").ToString()
                lblWindowTitle.Text = title
            End If
        End If
        BindActionType()
        DocInDocReviewBlob()
    End Sub
    ''' <summary>
    ''' bind the action combo
    ''' </summary>
    Private Sub BindActionType()
        ' The codes A, D, R and P are the values btnSave_Click branches on, so a change to a code
        ' here must be matched there.
        Dim ActionDt As New DataTable
        ActionDt.Columns.Add("ActionCode")
        ActionDt.Columns.Add("ActionDetail")
        Dim DtRow As DataRow
        DtRow = ActionDt.NewRow()
        DtRow.Item("ActionCode") = "A"
        DtRow.Item("ActionDetail") = "Approve"
        ActionDt.Rows.Add(DtRow)
        Dim DtRowDefer As DataRow
        DtRowDefer = ActionDt.NewRow()
        DtRowDefer.Item("ActionCode") = "D"
        DtRowDefer.Item("ActionDetail") = "Defer"
        ActionDt.Rows.Add(DtRowDefer)
        Dim DtRowReject As DataRow
        DtRowReject = ActionDt.NewRow()
        DtRowReject.Item("ActionCode") = "R"
        DtRowReject.Item("ActionDetail") = "Reject with comments"
        ActionDt.Rows.Add(DtRowReject)
        Dim DtRowPending As DataRow
        DtRowPending = ActionDt.NewRow()
        DtRowPending.Item("ActionCode") = "P"
        DtRowPending.Item("ActionDetail") = "Pending"
        ActionDt.Rows.Add(DtRowPending)

        drpAction.DataSource = ActionDt
        drpAction.DataValueField = "ActionCode"
        drpAction.DataTextField = "ActionDetail"
        drpAction.DataBind()
        ' Pending is preselected, so a reviewer who saves without touching the combo runs Pending,
        ' which only writes the grid edits.
        drpAction.SelectedValue = "P"
    End Sub
    Private Sub BindDocReviewDataToGrid(ByVal MODE_TYPE As String)
        Dim DsForDocReview As New DataSet
        ' Loads every review comment for this user, document, version and mode. The result is both
        ' bound to the grid and copied into the shared working table.
        DsForDocReview = objDocument.SELECT_DOC_REVIEW_COMMENT_ALL(UserId, ParamDocNo, lblDocumentVersion.Text, MODE_TYPE)

        ' The working table in SharedValues is what the Ajax methods edit and what the save
        ' methods later walk. Each full bind replaces it, so any client edits not yet saved are
        ' dropped.
        SharedValues.SharedDocRejectionApprovalDt = New DataTable()
        '' Add a column to datatable to select the 
        ' record at first time for that particular document
        TempTable = DsForDocReview.Tables(0).Copy()
        ' RECORD_STATUS tracks each row's pending change: U for rows as loaded, M after an edit, A
        ' for a new row, and D for a removed row. Only A, M and D rows cause database work when
        ' saving.
        TempTable.Columns.Add("RECORD_STATUS", GetType(String))
        Dim RowRecordstatus As Integer
        For RowRecordstatus = 0 To TempTable.Rows.Count - 1
            TempTable.Rows(RowRecordstatus)("RECORD_STATUS") = "U"
        Next
        ' Accept the changes
        SharedValues.SharedDocRejectionApprovalDt = TempTable.Copy()
        ' AcceptChanges leaves every DataRow Unchanged, so RECORD_STATUS, not RowState, carries
        ' the edit tracking from here on.
        SharedValues.SharedDocRejectionApprovalDt.AcceptChanges()

        ' Only author mode C makes the grid editable. A and H modes show it read-only.
        If MODE_TYPE = "C" Then
            MMDocRejectionApprovGrd.GridReadOnly = False
        Else
            MMDocRejectionApprovGrd.GridReadOnly = True
        End If
        MMDocRejectionApprovGrd.GridModeType = ParamModeType
        ' The grid is bound to the original table, which has no RECORD_STATUS column. The copy
        ' that has that column stays in SharedValues.
        MMDocRejectionApprovGrd.DataSource = DsForDocReview.Tables(0)
        MMDocRejectionApprovGrd.DataBind()
        BindNewRowStatusCombo()
        BindNewRowTypeCombo()
    End Sub
    Private Sub BindNewRowTypeCombo()
        Dim TypeDt As New DataTable
        TypeDt.Columns.Add("TypeCode")
        TypeDt.Columns.Add("TypeValue")
        Dim DtRowSelect As DataRow
        DtRowSelect = TypeDt.NewRow()
        ' The -1 entry is a placeholder that sits first in the list and is selected after binding.
        DtRowSelect.Item("TypeCode") = "-1"
        DtRowSelect.Item("TypeValue") = "--Select Type"
        TypeDt.Rows.Add(DtRowSelect)
        Dim DtRowGeneralComment As DataRow
        DtRowGeneralComment = TypeDt.NewRow()
        DtRowGeneralComment.Item("TypeCode") = "G"
        DtRowGeneralComment.Item("TypeValue") = "General Comment"
        TypeDt.Rows.Add(DtRowGeneralComment)
        Dim DtRowTypoInDocument As DataRow
        DtRowTypoInDocument = TypeDt.NewRow()
        DtRowTypoInDocument.Item("TypeCode") = "T"
        DtRowTypoInDocument.Item("TypeValue") = "Typo in document"
        TypeDt.Rows.Add(DtRowTypoInDocument)
        Dim DtRowCriticalComment As DataRow
        DtRowCriticalComment = TypeDt.NewRow()
        DtRowCriticalComment.Item("TypeCode") = "C"
        DtRowCriticalComment.Item("TypeValue") = "Critical Comment"
        TypeDt.Rows.Add(DtRowCriticalComment)
        Dim DtRowQuestion As DataRow
        DtRowQuestion = TypeDt.NewRow()
        DtRowQuestion.Item("TypeCode") = "Q"
        DtRowQuestion.Item("TypeValue") = "Question"
        TypeDt.Rows.Add(DtRowQuestion)
        Dim DtRowSuggesation As DataRow
        DtRowSuggesation = TypeDt.NewRow()
        DtRowSuggesation.Item("TypeCode") = "S"
        DtRowSuggesation.Item("TypeValue") = "Suggesation"
        TypeDt.Rows.Add(DtRowSuggesation)
        drpNewRowType.DataSource = TypeDt
        drpNewRowType.DataTextField = "TypeValue"
        drpNewRowType.DataValueField = "TypeCode"
        drpNewRowType.DataBind()
        drpNewRowType.Items(0).Selected = True
    End Sub

    Private Sub BindNewRowStatusCombo()
        Dim StatusDt As New DataTable
        StatusDt.Columns.Add("StatusValue")
        StatusDt.Columns.Add("StatusCode")
        Dim DtRowSelect As DataRow
        DtRowSelect = StatusDt.NewRow()
        DtRowSelect.Item("StatusValue") = "--Select Status"
        ' The -1 entry is the placeholder shown before a status is chosen.
        DtRowSelect.Item("StatusCode") = "-1"
        StatusDt.Rows.Add(DtRowSelect)

        Dim DtRowPending As DataRow
        DtRowPending = StatusDt.NewRow()
        DtRowPending.Item("StatusValue") = "Pending"
        DtRowPending.Item("StatusCode") = "P"
        StatusDt.Rows.Add(DtRowPending)
        Dim DtRowAccept As DataRow
        DtRowAccept = StatusDt.NewRow()
        DtRowAccept.Item("StatusValue") = "Accepted"
        DtRowAccept.Item("StatusCode") = "A"
        StatusDt.Rows.Add(DtRowAccept)
        Dim DtCritialComment As DataRow
        DtCritialComment = StatusDt.NewRow()
        DtCritialComment.Item("StatusValue") = "Rejected"
        DtCritialComment.Item("StatusCode") = "R"
        StatusDt.Rows.Add(DtCritialComment)
        drpNewRowStatus.DataSource = StatusDt
        drpNewRowStatus.DataValueField = "StatusCode"
        drpNewRowStatus.DataTextField = "StatusValue"
        drpNewRowStatus.DataBind()
        ' In A and R modes a new comment's status is fixed to Pending. Only other modes may choose
        ' Accepted or Rejected.
        If ParamModeType = "A" Or ParamModeType = "R" Then
            drpNewRowStatus.SelectedValue = "P"
            drpNewRowStatus.Enabled = False
        Else
            drpNewRowStatus.Enabled = True
        End If
    End Sub

    Private Sub DocInDocReviewBlob()
        Dim DocReviewBlobDt As DataTable
        ' The lookup is by document, the version label's text and user, so it must run after the
        ' version label has been filled.
        DocReviewBlobDt = objDocument.SELECT_DOC_REVIEW_BLOB(ParamDocNo, lblDocumentVersion.Text, UserId)
        If Not DocReviewBlobDt Is Nothing Then
            If DocReviewBlobDt.Rows.Count > 0 Then
                DocsInDocReviewBlob = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Making the action to grid readonly
    ''' </summary>
    ''' <param name="Action">Action</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <AjaxPro.AjaxMethod()> _
    Public Function GridEnableDisable(ByVal Action As String) As String
        'First need to re-bind the grid
        BindDocReviewDataToGrid(ParamModeType)
        ' Condition to check whether the grid shud be in read only mode or not
        If Action = "A" Or Action = "D" Then
            MMDocRejectionApprovGrd.GridReadOnly = True
        End If
        BindDocReviewDataToGrid(ParamModeType)
        ' The grid is rendered into an in-memory writer and the markup is returned, so the client
        ' can replace the grid's HTML without a postback.
        Dim GridWriter As System.IO.StringWriter = New System.IO.StringWriter()
        Dim hw As New System.Web.UI.HtmlTextWriter(GridWriter)
        MMDocRejectionApprovGrd.RenderControl(hw)
        Return (GridWriter.ToString())
    End Function

    ''' <summary>
    ''' Delete the value in temp table when the page is postback
    ''' </summary>
    ''' <param name="CommentNo">Comment No</param>
    ''' <param name="DocNo">Doc No</param>
    ''' <param name="UserID">User ID</param>
    ''' <param name="Version">Version</param>
    ''' <param name="GridModeType">GridModeType</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <AjaxPro.AjaxMethod()> _
    Public Function DeleteValueTempTable(ByVal CommentNo As String, ByVal DocNo As Integer, ByVal UserID As String, ByVal Version As String, ByVal GridModeType As String) As String
        Dim countRow As Integer
        Dim DtForAjax As New DataTable
        Dim CommmentNumber As Integer

        'Extract the number from the comment
        CommmentNumber = CType(Mid(CommentNo, CommentNo.LastIndexOf("-") + 2), Integer)


        Try
            ' set the filter string to find the row for the specified instance number
            If SharedValues.SharedDocRejectionApprovalDt.Rows.Count > 0 Then
                ' Matching uses the full NUMBER text, such as ABC-12, and every row with that
                ' number is marked. Rows are flagged rather than removed, so a later save can
                ' still send the database delete for them.
                For countRow = 0 To SharedValues.SharedDocRejectionApprovalDt.Rows.Count - 1  'Iterate thru the instance row in share variable

                    If SharedValues.SharedDocRejectionApprovalDt.Rows(countRow).Item("NUMBER") = CommentNo Then 'If they are equal then set record status as d
                        SharedValues.SharedDocRejectionApprovalDt.Rows(countRow)("RECORD_STATUS") = "D"
                    End If
                Next
            End If
            ''' Accept the changes
            SharedValues.SharedDocRejectionApprovalDt.AcceptChanges()

        Catch ex As Exception
            ' A failure is written into the response, and the method still goes on to render the
            ' grid from whatever state the table is in.
            Response.Write(ex.Message)
        End Try
        DtForAjax = SharedValues.SharedDocRejectionApprovalDt
        ' The view hides D rows. ToTable builds a new table from that view, so the grid never
        ' shows removed rows while the shared table keeps them.
        DtForAjax.DefaultView.RowFilter = "RECORD_STATUS Not In ('D')"
        ' A new grid instance is created, bound and rendered on each Ajax call instead of reusing
        ' the page's own control.
        MMDocRejectionApprovGrd = New ZenleVan.MMDocumentRejectionApprovalGrid()
        MMDocRejectionApprovGrd.DataSource = DtForAjax.DefaultView.ToTable
        MMDocRejectionApprovGrd.GridModeType = GridModeType
        MMDocRejectionApprovGrd.DataBind()
        Dim GridWriter As System.IO.StringWriter = New System.IO.StringWriter()
        Dim hw2 As New System.Web.UI.HtmlTextWriter(GridWriter)
        MMDocRejectionApprovGrd.RenderControl(hw2)

        'Return to the control
        Return (GridWriter.ToString())
    End Function

    ''' <summary>
    ''' Update the value of the share variable
    ''' </summary>
    ''' <param name="Comment">Comment</param>
    ''' <param name="PageTaskSection">Page Task Section</param>
    ''' <param name="Type">Type</param>
    ''' <param name="ReviewComment">ReviewComment</param>
    ''' <param name="Status">Status</param>
    ''' <param name="AcceptRejectNotes">AcceptRejectNotes</param>
    ''' <param name="GridModeType">GridModeType</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <AjaxPro.AjaxMethod()> _
    Public Function UpdateShareTableForValueChange(ByVal Comment As String, ByVal PageTaskSection As String, ByVal Type As String, ByVal ReviewComment As String, ByVal Status As String, ByVal AcceptRejectNotes As String, ByVal GridModeType As String) As String

        Dim countRow As Integer
        Dim DtForAjax As DataTable
        Try
            ' set the filter string to find the row for the specified instance number
            If SharedValues.SharedDocRejectionApprovalDt.Rows.Count > 0 Then
                ' Every row whose NUMBER equals Comment has all five editable columns overwritten
                ' with the values sent from the client.
                For countRow = 0 To SharedValues.SharedDocRejectionApprovalDt.Rows.Count - 1
                    If SharedValues.SharedDocRejectionApprovalDt.Rows(countRow).Item("NUMBER") = Comment Then
                        SharedValues.SharedDocRejectionApprovalDt.Rows(countRow)("PAGE_SECTION") = PageTaskSection
                        SharedValues.SharedDocRejectionApprovalDt.Rows(countRow)("TYPE") = Type
                        SharedValues.SharedDocRejectionApprovalDt.Rows(countRow)("COMMENT") = ReviewComment
                        SharedValues.SharedDocRejectionApprovalDt.Rows(countRow)("STATUS") = Status
                        SharedValues.SharedDocRejectionApprovalDt.Rows(countRow)("STATUS_RESPONSE") = AcceptRejectNotes
                        ' Only U rows move to M. An A row stays A, so it is still inserted as new,
                        ' and a D row keeps its D mark even though its values change.
                        If SharedValues.SharedDocRejectionApprovalDt.Rows(countRow)("RECORD_STATUS") = "U" Then
                            SharedValues.SharedDocRejectionApprovalDt.Rows(countRow)("RECORD_STATUS") = "M"
                        End If
                    End If
                Next
            End If
            'Accept the changes
            SharedValues.SharedDocRejectionApprovalDt.AcceptChanges()
        Catch ex As Exception
            Response.Write(ex.Message)
        End Try
        DtForAjax = SharedValues.SharedDocRejectionApprovalDt
        DtForAjax.DefaultView.RowFilter = "RECORD_STATUS Not In ('D')"
        MMDocRejectionApprovGrd = New ZenleVan.MMDocumentRejectionApprovalGrid()
        MMDocRejectionApprovGrd.DataSource = DtForAjax.DefaultView.ToTable
        MMDocRejectionApprovGrd.GridModeType = GridModeType
        MMDocRejectionApprovGrd.DataBind()
        Dim GridWriter As System.IO.StringWriter = New System.IO.StringWriter()
        Dim hw2 As New System.Web.UI.HtmlTextWriter(GridWriter)

        MMDocRejectionApprovGrd.RenderControl(hw2)

        'Return to the control
        Return (GridWriter.ToString())
    End Function

    ''' <summary>
    ''' The method binds the gird
    ''' </summary>
    ''' <param name="DocNo">DocNo</param>
    ''' <param name="UserId">UserId</param>
    ''' <param name="Version">Version</param>
    ''' <param name="NewRowCommentNo">NewRowCommentNo</param>
    ''' <param name="NewRowPageTaskSection">NewRowPageTaskSection</param>
    ''' <param name="NewRowType">NewRowType</param>
    ''' <param name="NewRowReviewComment">NewRowReviewComment</param>
    ''' <param name="NewRowStatus">NewRowStatus</param>
    ''' <param name="NewRowResponseBy">NewRowResponseBy</param>
    ''' <param name="NewRowAcceptRejectChange">NewRowAcceptRejectChange</param>
    ''' <param name="GridModeType">GridModeType</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <AjaxPro.AjaxMethod()> _
    Public Function DrawAjaxGrid(ByVal DocNo As String, ByVal UserId As String, ByVal Version As String, ByVal NewRowCommentNo As String, ByVal NewRowPageTaskSection As String, ByVal NewRowType As String, ByVal NewRowReviewComment As String, ByVal NewRowStatus As String, ByVal NewRowResponseBy As String, ByVal NewRowAcceptRejectChange As String, ByVal GridModeType As String) As String
        ' Settings and helper objects are rebuilt here instead of relying on the values Page_Load
        ' assigned.
        connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        ' The UserId argument is overwritten with the signed-in identity, so the value sent by the
        ' client has no effect.
        UserId = HttpContext.Current.User.Identity.Name
        Dim textBoxList As New DropDownList
        Dim DtForAjax As DataTable
        Dim FilteredView As DataView
        Dim CommentNumber As Integer
        Dim NewCommentRow As DataRow
        Dim AuthorCode As String = ""

        objCommon = New MM_CommonFunctions.CommonFunctions(Provider, connection)
        objUser = New MM_User.User(Provider, connection)
        objDocument = New MM_Document.Document(Provider, connection)

        '' Get Author Code
        Dim AuthorNameDT As DataTable = objUser.GetUserDetailsUserID(CType(UserId, Integer))
        ' AuthorCode stays empty when the lookup returns Nothing, which gives comment numbers such
        ' as -5.
        If Not AuthorNameDT Is Nothing Then
            AuthorCode = CType(AuthorNameDT.Rows(0).Item("USER_CODE"), String)
        End If

        ' The first new comment after a page load takes the database value as it is, and each
        ' later one adds 1. If the query returns 7, the first new row is numbered 7 and the next
        ' 8, each with the author code in front.
        If SharedValues.SharedDocReviewMaxCommentNo = 0 Then
            CommentNumber = objDocument.SELECT_MAX_COMMENTNO_IN_DOCREVIEWCOMMENT(UserId, Version, CType(DocNo, Integer))
            SharedValues.SharedDocReviewMaxCommentNo = CommentNumber
        Else
            CommentNumber = SharedValues.SharedDocReviewMaxCommentNo + 1
            SharedValues.SharedDocReviewMaxCommentNo = CommentNumber
        End If
        NewCommentRow = SharedValues.SharedDocRejectionApprovalDt.NewRow
        ' NUMBER is the trimmed author code, a dash, and the counter, for example ABC-8. The save
        ' methods recover 8 from the text after the last dash.
        NewCommentRow("NUMBER") = AuthorCode.Trim() + "-" + CommentNumber.ToString()
        NewCommentRow("PAGE_SECTION") = NewRowPageTaskSection
        NewCommentRow("TYPE") = NewRowType
        NewCommentRow("COMMENT") = NewRowReviewComment
        NewCommentRow("STATUS") = NewRowStatus
        NewCommentRow("RESPONSE_BY") = NewRowResponseBy
        NewCommentRow("STATUS_RESPONSE") = NewRowAcceptRejectChange
        ' A marks the row for insertion at save time. InsertAt with Rows.Count as the index
        ' appends the row at the end.
        NewCommentRow("RECORD_STATUS") = "A"
        SharedValues.SharedDocRejectionApprovalDt.Rows.InsertAt(NewCommentRow, SharedValues.SharedDocRejectionApprovalDt.Rows.Count)
        'Accept the changes
        SharedValues.SharedDocRejectionApprovalDt.AcceptChanges()
        FilteredView = New DataView
        FilteredView.Table = SharedValues.SharedDocRejectionApprovalDt.Copy()
        FilteredView.RowFilter = "RECORD_STATUS Not In ('D')"
        ''Showing the non-delted row alone.BY this we can achieve to work with index collection.
        DtForAjax = SharedValues.SharedDocRejectionApprovalDt
        DtForAjax.DefaultView.RowFilter = "RECORD_STATUS Not In ('D')"
        MMDocRejectionApprovGrd = New ZenleVan.MMDocumentRejectionApprovalGrid()
        AuthorNameDT = objUser.GetActiveUsers()
        ' As in the other Ajax methods, the grid sees only rows not marked D, while the shared
        ' table keeps them for the save.
        MMDocRejectionApprovGrd.DataSource = DtForAjax.DefaultView.ToTable
        MMDocRejectionApprovGrd.GridModeType = GridModeType
        MMDocRejectionApprovGrd.DataBind()
        Dim GridWriter As System.IO.StringWriter = New System.IO.StringWriter()
        Dim hw2 As New System.Web.UI.HtmlTextWriter(GridWriter)
        MMDocRejectionApprovGrd.RenderControl(hw2)
        'Return to the control
        Return (GridWriter.ToString())
    End Function

    ''' <summary>
    ''' This method takes care of the execute the buttons based on status of the 
    ''' grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>EventArgs</remarks>
    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Reviewer modes dispatch on the chosen action code from drpAction.
        If ParamModeType = "R" Or ParamModeType = "A" Then

            If drpAction.SelectedValue = "A" Then
                ActionForApprove()
            ElseIf drpAction.SelectedValue = "D" Then
                ActionForDefer()
            ElseIf drpAction.SelectedValue = "R" Then
                RejectWithComments()
            ElseIf drpAction.SelectedValue = "P" Then
                Pending()
            End If

        End If

        ' In author mode C the grid edits are written first, and then SaveByAuthor handles the
        ' alerts. SaveByAuthor itself calls Pending again when any comment is still P.
        If ParamModeType = "C" Then
            Pending()
            SaveByAuthor()

        End If
        ' The uploaded review file is handled in every mode, after the comment saves and before
        ' the redirect.
        Insert_Update_Document_Review_BLOB()
        If Not Session("NodalID") Is Nothing Then
            ' A NodalID in Session sends the user back to that node's display. Otherwise the user
            ' goes to hdnFileReferer, which Page_Load sets to the home page.
            Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
        Else
            Response.Redirect(hdnFileReferer.Value)
        End If

    End Sub

    ''' <summary>
    ''' Take cared when the action is approve for the document
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ActionForApprove()

        'First delete all the alerts for the user
        If objDocument.ALERT_EXISTS_FOR_DOC_REVIEW(UserId, ParamDocNo, "A") Then
            ' Runs only when the user has an A alert on the document. The alert delete and the
            ' review update go into one list that ExecuteTransactionListForDOCRvw runs, and only a
            ' return of 1 counts as success. Only the last call added to the list passes True.
            TransactionList = New ArrayList
            objDocument.DELETE_MMALERT_FOR_DOC_REVIEW(TransactionList, UserId, ParamDocNo, "A", False)

            objDocument.UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW(TransactionList, ParamDocNo, UserId, "A", True)
            retValue = objDocument.ExecuteTransactionListForDOCRvw(TransactionList)
            If retValue <> 1 Then
                lblError.Text = "Error While processing the request"
                lblError.Visible = True
                Exit Sub
            Else
                lblError.Text = ""
                lblError.Visible = False
            End If
        End If

    End Sub
    Private Sub ActionForDefer()

        'First delete all the alerts for the user
        If objDocument.ALERT_EXISTS_FOR_DOC_REVIEW(UserId, ParamDocNo, "A") Then
            TransactionList = New ArrayList
            ' Defer passes D codes to both calls, although the existence check above still looks
            ' for an A alert.
            objDocument.DELETE_MMALERT_FOR_DOC_REVIEW(TransactionList, UserId, ParamDocNo, "D", False)

            objDocument.UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW(TransactionList, ParamDocNo, UserId, "D", True)
            retValue = objDocument.ExecuteTransactionListForDOCRvw(TransactionList)
            If retValue <> 1 Then
                lblError.Text = "Error While processing the request"
                lblError.Visible = True
                Exit Sub
            Else
                lblError.Text = ""
                lblError.Visible = False
            End If
        End If

    End Sub

    Private Sub RejectWithComments()
        Dim DocNo As Integer
        Dim CmtNo As Integer
        Dim CmtPageTaskSection, CmtType, CmtComment, CmtStatus, CmtResponseBy, CmtResponse As Object
        Dim strUserId As String
        Dim Version As String
        Dim StatusDate As Object
        CmtPageTaskSection = Nothing
        CmtType = Nothing
        CmtComment = Nothing
        CmtStatus = Nothing
        StatusDate = Nothing
        CmtResponseBy = Nothing
        CmtResponse = Nothing
        'If the user has an alert for this comment, delete it

        TransactionList = New ArrayList
        ' An exception anywhere in this block is caught and discarded. lblError is left unchanged,
        ' and the list is not executed if the failure comes before
        ' ExecuteTransactionListForDOCRvw.
        Try
            ' The alert removal is given the same list as the comment changes below, rather than
            ' being run on its own.
            If objDocument.ALERT_EXISTS_FOR_DOC_REVIEW(UserId, ParamDocNo, "A") Then
                objDocument.DELETE_MMALERT_FOR_DOC_REVIEW(TransactionList, UserId, ParamDocNo, "A", False)
            End If
            Dim rowsDocRvwCmnt As DataRow
            For Each rowsDocRvwCmnt In SharedValues.SharedDocRejectionApprovalDt.Rows()

                ' The row's RECORD_STATUS picks the database call: D deletes, M updates, A
                ' inserts, and U rows are skipped. Each of these calls passes False.
                If rowsDocRvwCmnt("RECORD_STATUS").ToString = "D" Then
                    DocNo = ParamDocNo
                    strUserId = UserId
                    Version = lblDocumentVersion.Text
                    ' For NUMBER ABC-12 the last dash is at index 3, so Mid starts at position 5
                    ' and yields 12. With no dash, LastIndexOf returns -1, Mid starts at 1, and
                    ' the whole text is converted.
                    CmtNo = CType(Mid(rowsDocRvwCmnt("NUMBER").ToString, rowsDocRvwCmnt("NUMBER").ToString.LastIndexOf("-") + 2), Integer)
                    objDocument.DELETE_MMDOCREVIEWCOMMNET(TransactionList, DocNo, strUserId, Version, CmtNo, False)
                ElseIf rowsDocRvwCmnt("RECORD_STATUS").ToString = "M" Then
                    DocNo = ParamDocNo
                    strUserId = UserId
                    Version = lblDocumentVersion.Text
                    CmtNo = CType(Mid(rowsDocRvwCmnt("NUMBER").ToString, rowsDocRvwCmnt("NUMBER").ToString.LastIndexOf("-") + 2), Integer)
                    CmtPageTaskSection = rowsDocRvwCmnt("PAGE_SECTION")
                    CmtType = rowsDocRvwCmnt("TYPE")
                    CmtComment = rowsDocRvwCmnt("COMMENT")
                    ' Only author mode C carries the row's status, response and a timestamp
                    ' through. Any other mode forces the status to P and leaves the response
                    ' fields as Nothing.
                    If ParamModeType = "C" Then
                        CmtStatus = rowsDocRvwCmnt("STATUS")
                        StatusDate = Now
                        CmtResponse = rowsDocRvwCmnt("STATUS_RESPONSE")
                        CmtResponseBy = strUserId
                    Else
                        CmtStatus = "P"
                    End If
                    objDocument.UPDATE_MMDOCREVIEWCOMMENT(TransactionList, DocNo, UserId, Version, CmtNo, CmtType, CmtPageTaskSection, CmtComment, CmtStatus, StatusDate, CmtResponseBy, CmtResponse, False)
                ElseIf rowsDocRvwCmnt("RECORD_STATUS").ToString = "A" Then
                    DocNo = ParamDocNo
                    strUserId = UserId
                    Version = lblDocumentVersion.Text
                    CmtPageTaskSection = rowsDocRvwCmnt("PAGE_SECTION")
                    CmtType = rowsDocRvwCmnt("TYPE")
                    CmtComment = rowsDocRvwCmnt("COMMENT")
                    If ParamModeType = "C" Then
                        CmtStatus = rowsDocRvwCmnt("STATUS")
                        StatusDate = Now
                        CmtResponse = rowsDocRvwCmnt("STATUS_RESPONSE")
                    Else
                        CmtStatus = "P"
                    End If
                    objDocument.INSERT_MMDOCREVIEWCOMMENT(TransactionList, DocNo, UserId, Version, CmtType, CmtPageTaskSection, CmtComment, CmtStatus, StatusDate, CmtResponseBy, CmtResponse, False)
                End If

            Next

            ' The review row update is added last and is the only call in this list that passes
            ' True.
            objDocument.UPDATE_MMDOCREVIEW_FOR_DOC_REVIEW(TransactionList, ParamDocNo, UserId, "C", True)
            retValue = objDocument.ExecuteTransactionListForDOCRvw(TransactionList)
            If retValue <> 1 Then
                lblError.Text = "Error While processing the request"
                lblError.Visible = True
                Exit Sub
            Else
                lblError.Text = ""
                lblError.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This method take care of inserting/update Document BLOB
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Insert_Update_Document_Review_BLOB()

        Dim DocVBLOBDT As DataTable
        Dim ImageStrm As Stream
        Dim imageLen As Integer
        Dim ImageByteData As Byte()
        ' Nothing happens unless a file was chosen in FileUpd.
        If Len(FileUpd.Value) > 0 Then
            ImageStrm = FileUpd.PostedFile.InputStream
            imageLen = FileUpd.PostedFile.ContentLength
            ' The buffer is sized from ContentLength, so a 0-byte upload gives an empty array.
            ImageByteData = New Byte((imageLen - 1)) {}

            SharedValues.Content = FileUpd.PostedFile.ContentType
            ' Read is called once for the full length. The content type and bytes are also kept in
            ' SharedValues.
            ImageStrm.Read(ImageByteData, 0, imageLen)
            SharedValues.ImageData = ImageByteData
            Dim FileName As String
            ' Keeps only the part after the last backslash. For C:\docs\a.doc the last backslash
            ' is at index 7, so Mid starts at 9 and gives a.doc; a name with no backslash is kept
            ' whole.
            FileName = Mid(FileUpd.Value, FileUpd.Value.LastIndexOf("\") + 2)
            ' Check whether the file is alerady Exist or not
            DocVBLOBDT = objDocument.SELECT_DOC_REVIEW_BLOB(ParamDocNo, lblDocumentVersion.Text, UserId)
            If Not DocVBLOBDT Is Nothing Then
                If DocVBLOBDT.Rows.Count > 0 Then
                    ' E is passed when this user already has a review file for the document
                    ' version, and N when there is none.
                    retValue = objDocument.INSERT_UPDATE_MMDOCREVIEWBLOB(TransactionList, UserId, ParamDocNo, lblDocumentVersion.Text, ImageByteData, FileName, "E")
                Else
                    retValue = objDocument.INSERT_UPDATE_MMDOCREVIEWBLOB(TransactionList, UserId, ParamDocNo, lblDocumentVersion.Text, ImageByteData, FileName, "N")

                End If
                If retValue <> 1 Then
                    lblError.Text = "Error While processing the request"
                    lblError.Visible = True
                Else
                    lblError.Text = ""
                    lblError.Visible = False
                End If

            End If

        End If

    End Sub
    ''' <summary>
    ''' Pending specifies the action when the thing happens
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Pending()
        Dim DocNo As Integer
        Dim CmtNo As Integer
        Dim CmtPageTaskSection, CmtType, CmtComment, CmtStatus, CmtResponseBy, CmtResponse As Object
        Dim strUserId As String
        Dim Version As String
        Dim CmtUserId As Integer
        Dim StatusDate As Object
        CmtPageTaskSection = Nothing
        CmtType = Nothing
        CmtComment = Nothing
        CmtStatus = Nothing
        StatusDate = Nothing
        CmtResponseBy = Nothing
        CmtResponse = Nothing
        Dim TotalRowsCount As Integer = 0
        Dim RowCount As Integer = 0
        Dim RowIndex As Integer

        TransactionList = New ArrayList
        Try

            ' The first pass counts the rows that will cause a database call (D, A or M), so the
            ' second pass can tell which call is the last one.
            For RowIndex = 0 To SharedValues.SharedDocRejectionApprovalDt.Rows.Count - 1
                If SharedValues.SharedDocRejectionApprovalDt.Rows(RowIndex)("RECORD_STATUS") = "D" Or SharedValues.SharedDocRejectionApprovalDt.Rows(RowIndex)("RECORD_STATUS") = "A" Or SharedValues.SharedDocRejectionApprovalDt.Rows(RowIndex)("RECORD_STATUS") = "M" Then
                    TotalRowsCount = TotalRowsCount + 1
                End If
            Next
            Dim rowsDocRvwCmnt As DataRow
            For Each rowsDocRvwCmnt In SharedValues.SharedDocRejectionApprovalDt.Rows()

                If rowsDocRvwCmnt("RECORD_STATUS").ToString = "D" Then

                    DocNo = ParamDocNo
                    strUserId = UserId
                    Version = lblDocumentVersion.Text
                    CmtNo = CType(Mid(rowsDocRvwCmnt("NUMBER").ToString, rowsDocRvwCmnt("NUMBER").ToString.LastIndexOf("-") + 2), Integer)
                    RowCount = RowCount + 1
                    ' Only the final call added to the list passes True. With rows marked D, U, M
                    ' and A the count is 3: the D delete and the M update pass False, the U row is
                    ' skipped, and the A insert passes True.
                    If RowCount < TotalRowsCount Then
                        objDocument.DELETE_MMDOCREVIEWCOMMNET(TransactionList, DocNo, strUserId, Version, CmtNo, False)
                    Else
                        objDocument.DELETE_MMDOCREVIEWCOMMNET(TransactionList, DocNo, strUserId, Version, CmtNo, True)
                    End If
                ElseIf rowsDocRvwCmnt("RECORD_STATUS").ToString = "M" Then

                    DocNo = ParamDocNo
                    strUserId = UserId
                    Version = lblDocumentVersion.Text
                    CmtNo = CType(Mid(rowsDocRvwCmnt("NUMBER").ToString, rowsDocRvwCmnt("NUMBER").ToString.LastIndexOf("-") + 2), Integer)
                    CmtPageTaskSection = rowsDocRvwCmnt("PAGE_SECTION")
                    CmtType = rowsDocRvwCmnt("TYPE")
                    CmtComment = rowsDocRvwCmnt("COMMENT")
                    CmtStatus = rowsDocRvwCmnt("STATUS")
                    ' In mode C an edited comment is written under its own USER_ID, with the
                    ' current user as responder and a timestamp. In other modes it is written
                    ' under the current user, with no response fields.
                    If ParamModeType = "C" Then
                        CmtUserId = CType(rowsDocRvwCmnt("USER_ID"), Integer)
                        StatusDate = Now
                        CmtResponse = rowsDocRvwCmnt("STATUS_RESPONSE")
                        CmtResponseBy = strUserId
                    Else
                        CmtUserId = UserId
                    End If
                    RowCount = RowCount + 1
                    If RowCount < TotalRowsCount Then
                        objDocument.UPDATE_MMDOCREVIEWCOMMENT(TransactionList, DocNo, CmtUserId, Version, CmtNo, CmtType, CmtPageTaskSection, CmtComment, CmtStatus, StatusDate, CmtResponseBy, CmtResponse, False)
                    Else
                        objDocument.UPDATE_MMDOCREVIEWCOMMENT(TransactionList, DocNo, CmtUserId, Version, CmtNo, CmtType, CmtPageTaskSection, CmtComment, CmtStatus, StatusDate, CmtResponseBy, CmtResponse, True)
                    End If
                ElseIf rowsDocRvwCmnt("RECORD_STATUS").ToString = "A" Then

                    DocNo = ParamDocNo
                    strUserId = UserId
                    Version = lblDocumentVersion.Text
                    CmtPageTaskSection = rowsDocRvwCmnt("PAGE_SECTION")
                    CmtType = rowsDocRvwCmnt("TYPE")
                    CmtComment = rowsDocRvwCmnt("COMMENT")
                    If ParamModeType = "C" Then
                        CmtStatus = rowsDocRvwCmnt("STATUS")
                        StatusDate = Now
                        CmtResponse = rowsDocRvwCmnt("STATUS_RESPONSE")
                    Else
                        ' Outside mode C, new comments always start with status P.
                        CmtStatus = "P"
                    End If
                    RowCount = RowCount + 1
                    If RowCount < TotalRowsCount Then
                        objDocument.INSERT_MMDOCREVIEWCOMMENT(TransactionList, DocNo, UserId, Version, CmtType, CmtPageTaskSection, CmtComment, CmtStatus, StatusDate, CmtResponseBy, CmtResponse, False)
                    Else
                        objDocument.INSERT_MMDOCREVIEWCOMMENT(TransactionList, DocNo, UserId, Version, CmtType, CmtPageTaskSection, CmtComment, CmtStatus, StatusDate, CmtResponseBy, CmtResponse, True)
                    End If
                End If
            Next

            ' When every row is U the list is empty, so the database call is skipped and lblError
            ' is left as it was.
            If TransactionList.Count > 0 Then

                retValue = objDocument.ExecuteTransactionListForDOCRvw(TransactionList)
                If retValue <> 1 Then
                    lblError.Text = "Error While processing the request"
                    lblError.Visible = True
                    Exit Sub
                Else
                    lblError.Text = ""
                    lblError.Visible = False
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This method take care when the user is an author
    ''' The main idea behind is when the author response for the last reviewed comment
    ''' to the responsible user
    ''' In the collection of document alert is deleting based on the reviewer got the
    ''' alerts from the author
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveByAuthor()
        Dim strMessage As String
        Dim iUser As Integer
        Dim strActionType As String
        Dim strDocumentNo As String
        Dim dtAlertActionDate As Date
        Dim dsDocRef As DataTable
        Dim dtForDocReview As DataTable
        Dim dtForUser As DataTable
        Dim PendingItemExist As Boolean
        Dim drDocReview As DataRow
        Dim drDocRvwCmnt As DataRow
        Dim strVersion As String

        dtForDocReview = SharedValues.SharedDocRejectionApprovalDt
        ' dtForDocReview refers to the shared table itself, so this filter stays on its
        ' DefaultView. The loop below reads Rows, which ignores the view filter, so the explicit
        ' STATUS test decides; the upper-case comparison also catches a lowercase p.
        dtForDocReview.DefaultView.RowFilter = "STATUS = 'P'"
        PendingItemExist = False


        For Each drDocReview In dtForDocReview.Rows
            If (drDocReview("STATUS").ToString.ToUpper()) = "P" Then
                PendingItemExist = True
                Exit For
            End If
        Next

        ' Only when no comment is still pending does the author's own P alert get cleared and the
        ' reviewers get notified. Otherwise the Else branch runs Pending.
        If PendingItemExist = False Then
            TransactionList = New ArrayList

            If objDocument.ALERT_EXISTS_FOR_DOC_REVIEW(UserId, ParamDocNo, "P") Then
                ' These alert calls are not given TransactionList. Each one reports failure with
                ' -1, and lblError ends up showing the outcome of the last call checked.
                If objDocument.DELETE_MMALERT_FOR_DOC_REVIEW_BYAUTHOR(UserId, ParamDocNo, "P", False) = -1 Then
                    lblError.Text = "Error While processing the request"
                    lblError.Visible = True
                Else
                    lblError.Text = ""
                    lblError.Visible = False
                End If
            End If

            'Select the document comment for the reviewer
            dsDocRef = objDocument.SELECT_DOCRVWCOMMENT_FOR_REVIEWER(ParamDocNo, lblDocumentVersion.Text)
            ' dsDocRef is reassigned inside the inner loop, but For Each has already taken
            ' dsDocRef.Rows here, so the outer loop keeps walking the reviewer comment rows.
            If Not dsDocRef Is Nothing Then
                For Each drDocRvwCmnt In dsDocRef.Rows
                    ''*****Check Alert Exsists with user or not 
                    If objDocument.ALERT_EXISTS_FOR_DOCRVW_NOPENDING(drDocRvwCmnt("USER_ID")) Then

                        ' A reviewer's existing no-pending alert is removed before a new alert may
                        ' be added further down.
                        If objDocument.DELETE_MMALERT_FOR_DOC_REVIEW_NOPENDING_BYAUTHOR(drDocRvwCmnt("USER_ID"), False) = -1 Then
                            lblError.Text = "Error While processing the request"
                            lblError.Visible = True
                        Else
                            lblError.Text = ""
                            lblError.Visible = False
                        End If
                    End If

                    dtForUser = objDocument.SELECT_MMUSER_FOR_DOCRVW(drDocRvwCmnt("USER_ID"))
                    If Not dtForUser Is Nothing Then
                        ' Inactive reviewers get no new alert. Rows(0) assumes the user lookup
                        ' returned a row.
                        If dtForUser.Rows(0).Item("USER_ACTIVE") = "Y" Then
                            'Select the Document No 
                            dtForDocReview = objDocument.SELECT_DOCRVW_FOR_USERID(drDocRvwCmnt("USER_ID"))
                            If Not dtForDocReview Is Nothing Then
                                ' For each review entry of an active reviewer, one C alert is
                                ' inserted for every document found, carrying that document's
                                ' reference, description and version. A reviewer who appears on
                                ' several comment rows is processed once per row.
                                For Each drDocReview In dtForDocReview.Rows
                                    'Select the document referance for the last reviewer after pending

                                    dsDocRef = objDocument.SELECT_MMDOC_FOR_DOC_RVW(drDocReview("DOC_NO"))
                                    If Not dsDocRef Is Nothing Then
                                        If dsDocRef.Rows.Count > 0 Then

                                            iUser = CType(drDocRvwCmnt("USER_ID"), Integer)
                                            strActionType = "C"
                                            strDocumentNo = drDocReview("DOC_NO").ToString()

                                            strMessage = "Author response to your comments on latest version of document. Document is reference " + dsDocRef.Rows(0)("DOC_REF").ToString() + " titled " + dsDocRef.Rows(0)("DOC_DESC").ToString()
                                            dtAlertActionDate = Now
                                            strVersion = dsDocRef.Rows(0)("VERSION")
                                            If objDocument.INSERT_MMALERT_FOR_DOC_REVIEW_BYAUTHOR(iUser, strActionType, strDocumentNo, strMessage, dtAlertActionDate, strVersion) = -1 Then
                                                lblError.Text = "Error While processing the request"
                                                lblError.Visible = True
                                            Else
                                                lblError.Text = ""
                                                lblError.Visible = False
                                            End If

                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
        Else
            Pending()
        End If
    End Sub

    Protected Sub ImgForCheckOut_Click(sender As Object, e As ImageClickEventArgs) Handles ImgForCheckOut.Click
        ' Check-out goes through the download page with DOC_CHECK_OUT=Y, using the text form of
        ' the document number.
        Response.Redirect("../Document/DocumentTempalteDownload.aspx?DOC_NO=" & DOC_NO & "&DOC_CHECK_OUT=Y" & "&CallerPage=DocRejApprov")
    End Sub
    Protected Sub ImgForCheckIn_Click(sender As Object, e As ImageClickEventArgs) Handles ImgForCheckIn.Click
        ' Check-in passes the current ParamModeType along as Doc_Mode.
        Response.Redirect("../Document/DocumentCheckIn.aspx?DOC_NO=" & DOC_NO & "&CallerPage=DocRejApprov&Doc_Mode=" & ParamModeType)
    End Sub
    Protected Sub ImgForReadDoc_Click(sender As Object, e As ImageClickEventArgs) Handles ImgForReadDoc.Click
        ' The download is offered only when the main document has BLOB content. Otherwise a
        ' startup alert is registered under a fixed key, so it is added at most once per response.
        If objDocument.DocumentExistsInBLOB(ParamDocNo) Then

            Response.Redirect("../Document/DocumentTempalteDownload.aspx?DOC_NO=" & ParamDocNo & "&DownloadForDocReview=Y")
        Else
            Dim cs As ClientScriptManager = Page.ClientScript
            If Not cs.IsStartupScriptRegistered(Me.GetType(), "NoDocBlob") Then
                cs.RegisterStartupScript(Me.GetType(), "NoDocBlob", "alert('No document available for download');", True)
            End If
        End If
    End Sub

    Protected Sub ImgForWatch_Click(sender As Object, e As ImageClickEventArgs) Handles ImgForWatch.Click
        ' In VB, comparing a String with Nothing is true both when the string is Nothing and when
        ' it is empty.
        If DOC_NO = Nothing Then
            lblError.Text = "The document is being created.The document watch can not be created"
            lblError.Visible = True

        ElseIf ViewState("GRANTTYPEDT") <> "V" Then
            ' Reached when ViewState does not hold V under GRANTTYPEDT. With no value stored, the
            ' comparison is made against an empty string, so the redirect still happens.
            Response.Redirect("../Alert/WatchDocument.aspx?Type=D&RefNo=" & DOC_NO)
        Else
            Exit Sub
        End If
    End Sub
End Class
