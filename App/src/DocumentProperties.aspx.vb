Imports MM_Document
Imports MM_User
Imports System.IO
Imports MM_CommonFunctions
Imports ZenleVan
Imports BrateZo
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.OleDb
Imports MM_AUDIT
Imports System.Configuration

Partial Class Document_DocumentProperties
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Parsed from the authenticated identity name on every request, so the login name must be a
    ''' numeric user ID; this value is stamped into the created, status and submission columns and
    ''' into every audit row the page writes.
    ''' </summary>
    Protected UserID As Integer
    ''' <summary>
    ''' Connection and Provider are re-read from app settings on each load and passed to every data
    ''' object Page_Load constructs.
    ''' </summary>
    Private Connection As String
    Private Provider As String

    Private oDocument As Document
    Private oCommonFunction As CommonFunctions

    Private FinalTable As DataTable
    Private GRANTTYPEDT As String

    ''' <summary>
    ''' Rebuilt from the RefNo query value on each request and left at 0 for a new document until an
    ''' insert in a save path assigns the new number; ImgForWatch_Click treats 0 as "not yet
    ''' created".
    ''' </summary>
    Protected DOC_NO As Integer
    ''' <summary>
    ''' sMode is "E" when RefNo is present and "N" otherwise; Page_Load sets it before any event
    ''' handler runs, and the save, validation and label code all branch on it. DocStatus holds the
    ''' code read by SetDocumentStatusAndAlert.
    ''' </summary>
    Protected sMode, DocStatus As String
    ''' <summary>
    ''' Set by SetDocumentStatusAndAlert from whether stored file content exists for the document.
    ''' </summary>
    Protected DocHasBLOBData As Boolean = False
    ''' <summary>
    ''' Overwritten by SetSeePreviousDocVersion on every load, so the initial True only holds until
    ''' that call.
    ''' </summary>
    Protected DocPreviousVersion As Boolean = True
    ''' <summary>
    ''' These helpers are built when the field is initialised, from the same two app settings that
    ''' Page_Load later reads. MMDoc serves most document queries, MMData the table-specific class
    ''' list and XMLDoc the node tree XML.
    ''' </summary>
    Private XMLDoc As New ControlsXMLDocument(System.Configuration.ConfigurationManager.AppSettings("Provider"), _
                                                            System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
    Private MMDoc As New Document(System.Configuration.ConfigurationManager.AppSettings("Provider"), _
                                                            System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
    Private MMData As New PseudoTables(System.Configuration.ConfigurationManager.AppSettings("Provider"), _
                                                            System.Configuration.ConfigurationManager.AppSettings("ConnectionString"))
    Private DOCXMLDataSource As XmlDataSource

    Private oUser As User
    Private oAudit As Audit
    ''' <summary>
    ''' Working copies of the document's columns: LoadDocumentData fills them for display, and the
    ''' save paths overwrite them from the controls before passing them to insert and update.
    ''' </summary>
    Private DOC_REF, DOC_DESC, DOC_CLASS As String
    Private DOC_TYPE, NODE_NUM As Integer
    ''' <summary>
    ''' Object-typed columns start as Nothing, so a column that was DBNull or a text box left blank
    ''' reaches the data layer as Nothing rather than as an empty string or a zero.
    ''' </summary>
    Private CREATE_DATE As Object = Nothing
    Private CREATED_BY As Object = Nothing
    Private VERSION As Object = Nothing
    Private SUBMISSION_URL As Object = Nothing
    Private SUBMISSION_DATE As Object = Nothing
    Private SUBMISSION_BY As Object = Nothing
    Private DOC_STATUS As Object = Nothing
    Private DOC_DATETIME As Object = Nothing
    Protected DOC_STATUS_BY As Object = Nothing
    Private SERVICE_DONE As Object = Nothing
    Private SYNOPSIS As Object = Nothing
    ''' <summary>
    ''' Buffer sized to the posted file's length in SaveToMMDOCBLOB and handed to the BLOB insert or
    ''' update.
    ''' </summary>
    Private UploadFileData As Byte()
    ''' <summary>
    ''' GetNodeDescription prepends to whatever this already holds; it is empty on each fresh page
    ''' instance.
    ''' </summary>
    Private NodeDescription As String = ""
    ''' <summary>
    ''' The row for RefNo is fetched in Page_Load on every request; the edit-mode code in the
    ''' handlers reads row 0 of it, so that code depends on Page_Load having found the row.
    ''' </summary>
    Private DocumentDT As DataTable
    Private OldDocumentDT As DataTable
    Private vernum As String
    ''' <summary>
    ''' CREATED_BY of the loaded document. When it equals the current user, Page_Load skips the
    ''' grant lookups entirely.
    ''' </summary>
    Private DocOwnedBy As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        UserID = CInt(Page.User.Identity.Name)
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        ' The error label is cleared on every request so a message from an earlier postback does
        ' not linger; handlers set it again when needed.
        lblError.Text = ""
        lblError.Visible = False
        oDocument = New Document(Provider, Connection)
        oCommonFunction = New CommonFunctions(Provider, Connection)
        oAudit = New Audit(Provider, Connection)
        ' Hidden by default; only the RefNo branch below can reveal the Delete button.
        BtnDelete.Visible = False
        If Request.Params("RefNo") IsNot Nothing Then
            ' Whether or not FEV is present, the button appears only when three conditions hold:
            ' Delete_DISPLAY_CONDITION allows this user on the document, the first column of the
            ' status row is "N", and CheckDocHist reports no history. The confirm dialog returns
            ' false on Cancel, which stops the postback.
            If IsNothing(Request.QueryString("FEV")) = True Then
                If oCommonFunction.Delete_DISPLAY_CONDITION(CInt(Request.QueryString("refno")), "D", UserID) Then
                    If oCommonFunction.CheckDocStatus(CInt(Request.QueryString("refno"))).Rows(0).Item(0).ToString = "N" And oCommonFunction.CheckDocHist(CInt(Request.QueryString("refno"))) = False Then
                        BtnDelete.Visible = True
                        BtnDelete.Attributes.Add("OnClick", "javascript:return confirm('Are you Sure you want to delete this Document?');")
                    Else
                        BtnDelete.Visible = False
                    End If
                Else
                    BtnDelete.Visible = False
                End If
            Else
                If oCommonFunction.Delete_DISPLAY_CONDITION(CInt(Request.QueryString("refno")), "D", UserID) Then
                    If oCommonFunction.CheckDocStatus(CInt(Request.QueryString("refno"))).Rows(0).Item(0).ToString = "N" And oCommonFunction.CheckDocHist(CInt(Request.QueryString("refno"))) = False Then
                        BtnDelete.Visible = True
                        BtnDelete.Attributes.Add("OnClick", "javascript:return confirm('Are you Sure you want to delete this Document?');")
                    Else
                        BtnDelete.Visible = False
                    End If
                Else
                    BtnDelete.Visible = False
                End If
            End If
            ' The parsed number is mirrored into the hidden field hdnDOC_NO for client-side use.
            DOC_NO = CInt(Request.Params("RefNo").ToString())
            hdnDOC_NO.Value = DOC_NO
            Dim strGrantType As String
            ' The session user ID feeds GET_GRANT_FOR_NODE, while GET_GRANTLAVEL_FOR_NODE below
            ' receives UserID from the identity.
            Dim intUserID As Integer = Session("userid")

            ' If no row comes back or CREATED_BY is null, DocOwnedBy stays 0, so the grant checks
            ' below still run.
            DocumentDT = oDocument.GetDocumentDetailForDoc(DOC_NO)
            If DocumentDT.Rows.Count > 0 AndAlso Not IsDBNull(DocumentDT.Rows(0).Item("CREATED_BY")) Then
                DocOwnedBy = DocumentDT.Rows(0).Item("CREATED_BY")
            End If
            If DocOwnedBy <> UserID Then
                ' A document-level grant is tried first; an empty result falls back to the grant
                ' level on the document's node. "V" hides Save. An empty grant keeps Save only for
                ' session user types "A" or "C". Any other value leaves Save as the markup set it.
                strGrantType = oCommonFunction.GET_GRANT_FOR_NODE(intUserID, "D", DOC_NO)
                If Not strGrantType = "" Then
                Else
                    strGrantType = oCommonFunction.GET_GRANTLAVEL_FOR_NODE(oCommonFunction.GET_NODENO_FOR_DOC(DOC_NO), UserID)
                End If

                If strGrantType = "V" Then
                    btnSaveDocumentProperties.Visible = False
                End If

                If strGrantType = "" Then
                    If Session("UserType") = "A" Or Session("UserType") = "C" Then
                        btnSaveDocumentProperties.Visible = True
                    Else
                        btnSaveDocumentProperties.Visible = False
                    End If
                End If
            End If
            ' Edit mode. Note that DocumentDT is only loaded in this branch, so code reading it
            ' must also be limited to "E".
            sMode = "E"
        Else
            sMode = "N"
            ' A new document has nothing submitted yet, so the file-changed alert panel is hidden.
            pnlAlerts.Visible = False
        End If
        ' These three run on every request, postbacks included, and with DOC_NO 0 in new mode.
        ' They refresh the detail labels, the status text and the previous-versions button from
        ' the database each time.
        Load_Doc_Creation_Submission_LastStatusUpdate_Detail()
        SetDocumentStatusAndAlert(DOC_NO)
        SetSeePreviousDocVersion(DOC_NO)
        ' The lists are bound only on the first request. On postback the dropdowns keep their
        ' items and selections through view state, and rebinding would discard the user's choices.
        If Page.IsPostBack = False Then
            ListDocumentNode()
            ListDocumentType()

            If (sMode = "E") Then
                ' A document with no TABLENO gets the full class list. Otherwise it gets only that
                ' table's classes, and TableNo.Text remembers the table so
                ' drpDocumentClass_SelectedIndexChanged reads from the same source.
                If Len(DocumentDT.Rows(0).Item("TABLENO").ToString) < 1 Then
                    TableNo.Text = ""
                    ListDocumentClass()
                Else
                    TableNo.Text = DocumentDT.Rows(0).Item("TABLENO").ToString
                    ListDocumentClassTable(DocumentDT.Rows(0).Item("TABLENO").ToString)
                End If
            Else
                ListDocumentClass()
            End If

            If sMode = "E" Then
                ' LoadDocumentData reports its own failures on the error label; this catch only
                ' absorbs anything that escapes it. The check-in button is hidden only when the
                ' load returns normally.
                Try
                    LoadDocumentData(DOC_NO)
                    btnCheckIn.Visible = False
                Catch ex As Exception

                End Try
            Else
                ' For a new document, the type dropdown is preset from the DOC_TYPE of the class
                ' that is currently selected, which is the first bound class. Setting the index to
                ' Rows.Count makes the Next step leave the loop after the first match.
                Dim idxTypes As Short
                Dim dtDocType As New DataTable
                dtDocType = MMDoc.Select_Document_Class
                For idxTypes = 0 To dtDocType.Rows.Count
                    If dtDocType.Rows(idxTypes).Item("DOC_CLASS") = drpDocumentClass.SelectedValue Then
                        drpDocumentType.SelectedValue = dtDocType.Rows(idxTypes).Item("DOC_TYPE")
                        idxTypes = dtDocType.Rows.Count
                    End If
                Next
            End If
            ' Called directly so that, on first display, the grant for the preselected node lands
            ' in ViewState("GRANTTYPEDT") and the node path label is filled.
            drpDocumentNode_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Copies row 0 of DocumentDT into the fields and controls. Any exception, such as a
    ''' SelectedValue missing from its list, shows the load error and hides Save, so a half-loaded
    ''' form cannot be saved.
    ''' </summary>
    Private Sub LoadDocumentData(ByVal DOC_NO As Integer)
        Try
            NODE_NUM = DocumentDT.Rows(0).Item("NODE_NUM")
            DOC_DESC = DocumentDT.Rows(0).Item("DOC_DESC").ToString
            DOC_REF = DocumentDT.Rows(0).Item("DOC_REF").ToString
            DOC_CLASS = DocumentDT.Rows(0).Item("DOC_CLASS").ToString
            DOC_TYPE = DocumentDT.Rows(0).Item("DOC_TYPE")
            VERSION = DocumentDT.Rows(0).Item("VERSION").ToString
            ' Keeps the loaded version across postbacks; the save paths compare against it so that
            ' the duplicate-version check runs only when the user changed the version.
            ViewState("vernum") = VERSION

            DOC_STATUS = DocumentDT.Rows(0).Item("DOC_STATUS").ToString
            ' The status also goes to the hidden field and to view state, so it survives beyond
            ' this request.
            hdnDOC_STATUS.Value = DOC_STATUS
            ViewState("vwDOC_STATUS") = DOC_STATUS

            ' IIf evaluates both branches, which is harmless here because both are plain reads of
            ' the same column; DBNull becomes Nothing.
            SYNOPSIS = IIf(IsDBNull(DocumentDT.Rows(0).Item("SYNOPSIS")), Nothing, DocumentDT.Rows(0).Item("SYNOPSIS"))
            SUBMISSION_URL = IIf(IsDBNull(DocumentDT.Rows(0).Item("SUBMISSION_URL")), Nothing, DocumentDT.Rows(0).Item("SUBMISSION_URL"))
            SUBMISSION_DATE = IIf(IsDBNull(DocumentDT.Rows(0).Item("SUBMISSION_DATE")), Nothing, DocumentDT.Rows(0).Item("SUBMISSION_DATE"))
            SUBMISSION_BY = IIf(IsDBNull(DocumentDT.Rows(0).Item("SUBMISSION_BY")), Nothing, DocumentDT.Rows(0).Item("SUBMISSION_BY"))
            DOC_STATUS_BY = IIf(IsDBNull(DocumentDT.Rows(0).Item("DOC_STATUS_BY")), Nothing, DocumentDT.Rows(0).Item("DOC_STATUS_BY"))
            DOC_DATETIME = IIf(IsDBNull(DocumentDT.Rows(0).Item("DOC_DATETIME")), Nothing, DocumentDT.Rows(0).Item("DOC_DATETIME"))
            CREATE_DATE = IIf(IsDBNull(DocumentDT.Rows(0).Item("CREATE_DATE")), Nothing, DocumentDT.Rows(0).Item("CREATE_DATE"))
            CREATED_BY = IIf(IsDBNull(DocumentDT.Rows(0).Item("CREATED_BY")), Nothing, DocumentDT.Rows(0).Item("CREATED_BY"))
            ' If CREATED_BY was null, assigning Nothing to this Integer gives 0.
            DocOwnedBy = CREATED_BY

            ' These assignments depend on Page_Load having already bound the lists. A value that
            ' is not among the items throws, and the catch below handles it.
            drpDocumentClass.SelectedValue = DocumentDT.Rows(0).Item("DOC_CLASS").ToString
            drpDocumentType.SelectedValue = DocumentDT.Rows(0).Item("DOC_TYPE")

            txtDocumentDescription.Text = DOC_DESC
            txtDocumentReference.Text = DOC_REF
            txtDocumentVersion.Text = VERSION
            drpDocumentNode.SelectedValue = NODE_NUM
            txtSynopsis.Text = SYNOPSIS

            ' Locks or unlocks the node dropdown by status, builds the node path label, refreshes
            ' the status text and decides whether the file-changed alert shows.
            SetDocumentNodeCombo(DOC_STATUS)
            GetNodeDescription(NODE_NUM)
            SetDocumentStatusAndAlert(DOC_NO)
            GetLatestDocumentAndSetAlertPanel(SUBMISSION_URL, SUBMISSION_DATE, DOC_STATUS_BY)

        Catch EX As Exception
            lblError.Text = "Error occured while loading the document"
            lblError.Visible = True
            btnSaveDocumentProperties.Visible = False
        End Try
    End Sub

    Protected Sub btnCheckIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCheckIn.Click
        ' A Viewer grant on the selected node blocks check-in; the wording depends on whether the
        ' page was opened for an existing RefNo.
        If ViewState("GRANTTYPEDT") = "V" Then
            lblError.Visible = True
            If Not IsNothing(Request.QueryString("RefNo")) Then
                lblError.Text = "Document Cannot be Updated for this Node !!! This Node has a Grant of Viewer."
            Else
                lblError.Text = "Document Cannot be Created for this Node !!! This Node has a Grant of Viewer."
            End If
        Else
            lblError.Visible = False
            lblError.Text = ""
            ' A new document is first inserted by SaveAndCheckIn, which then moves to the check-in
            ' page. An existing document goes straight to the check-in page, and edits made in
            ' this form are not saved by this path.
            If (sMode = "N") Then
                SaveAndCheckIn()
            Else
                If ViewState("GRANTTYPEDT") <> "V" Then
                    Response.Redirect("../Document/DocumentCheckIn.aspx?DOC_NO=" & DOC_NO & "&CallerPage=DocProp")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The comparison is upper-cased, so "c" and "d" match too. The node is locked for complete and
    ''' deleted documents, matching the save paths that refuse a node change for those statuses.
    ''' </summary>
    Private Sub SetDocumentNodeCombo(ByVal Doc_Status As String)
        If Doc_Status.ToUpper = "C" Or Doc_Status.ToUpper = "D" Then
            drpDocumentNode.Enabled = False
        Else
            drpDocumentNode.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Binds the node dropdown from the XML tree that XMLDoc builds for this user. Caching is off,
    ''' so each bind reflects current data. Any error, including an Nval value not in the list, is
    ''' swallowed and leaves the dropdown as bound.
    ''' </summary>
    Private Sub ListDocumentNode()
        DOCXMLDataSource = New XmlDataSource
        Try
            DOCXMLDataSource.ID = "XMLDocumentProp"
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.CacheDuration = 0
            DOCXMLDataSource.Data = XMLDoc.XMLComboDataString(UserID, False, False)
            drpDocumentNode.DataSource = DOCXMLDataSource
            drpDocumentNode.DataTextField = "Name"
            drpDocumentNode.DataValueField = "ID"
            drpDocumentNode.DataBind()
            If IsNothing(Request.QueryString("Nval")) = False Then
                ' Nval from the query string preselects a node, for example when the page is
                ' opened from a node view.
                drpDocumentNode.SelectedValue = Request.QueryString("Nval")

            End If
            DOCXMLDataSource = Nothing
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ListDocumentType()

    End Sub

    ''' <summary>
    ''' Binds the unrestricted class list, with DOC_CLASS as value and CLASS_DESC as text. A failure
    ''' leaves the dropdown unbound without any message.
    ''' </summary>
    Private Sub ListDocumentClass()
        Dim DocumentClassDT As New DataTable
        Try
            DocumentClassDT = MMDoc.Select_Document_Class
            drpDocumentClass.DataValueField = "DOC_CLASS"
            drpDocumentClass.DataTextField = "CLASS_DESC"
            drpDocumentClass.DataSource = DocumentClassDT
            drpDocumentClass.DataBind()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same binding as ListDocumentClass, but the rows come from the classes linked to table
    ''' PassTableNo, and TableNo.Text is set before the query even if the query fails.
    ''' </summary>
    Private Sub ListDocumentClassTable(ByVal PassTableNo As String)
        Dim DocumentClassDT As New DataTable
        TableNo.Text = PassTableNo
        Try
            DocumentClassDT = MMData.SEL_MMTABLEDOCCLASS_ALL(PassTableNo)
            drpDocumentClass.DataValueField = "DOC_CLASS"
            drpDocumentClass.DataTextField = "CLASS_DESC"
            drpDocumentClass.DataSource = DocumentClassDT
            drpDocumentClass.DataBind()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps the stored status code to the alert text, for example "R" shows "Pending Review", while
    ''' a blank or "N" shows "New Document being Created". A code not listed leaves the label text
    ''' unchanged, and any exception leaves both the label and DocHasBLOBData untouched.
    ''' </summary>
    Private Sub SetDocumentStatusAndAlert(ByVal DOC_NO As Integer)
        Try
            DocStatus = MMDoc.Select_Document_Status(DOC_NO)
            If DocStatus = "I" Then
                lblDocumentAlertAction.Text = "Checked In"
            ElseIf DocStatus = "O" Then
                lblDocumentAlertAction.Text = "Checked Out"
            ElseIf DocStatus = "H" Then
                lblDocumentAlertAction.Text = "Hidden"
            ElseIf DocStatus = "D" Then
                lblDocumentAlertAction.Text = "Deleted"
            ElseIf (DocStatus = "N" Or DocStatus.Trim.Length = 0) Then
                lblDocumentAlertAction.Text = "New Document being Created"
            ElseIf DocStatus = "R" Then
                lblDocumentAlertAction.Text = "Pending Review"
            ElseIf DocStatus = "A" Then
                lblDocumentAlertAction.Text = "Pending Approval"
            ElseIf DocStatus = "C" Then
                lblDocumentAlertAction.Text = "Complete"
            End If
            DocHasBLOBData = MMDoc.DocumentExistsInBLOB(DOC_NO)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills three labels from preformatted strings returned by the data layer, called with DOC_NO
    ''' 0 for a new document. Failures are swallowed, leaving labels as they were.
    ''' </summary>
    Private Sub Load_Doc_Creation_Submission_LastStatusUpdate_Detail()
        Dim tmpDetailStr As String
        Try
            tmpDetailStr = MMDoc.GetDocumentCreationDetails(UserID, DOC_NO)
            If Len(tmpDetailStr) > 0 Then
                lblCreationDetail.Text = tmpDetailStr
                lblCreationDetail.Visible = True
            ElseIf sMode = "N" Then
                ' This else part makes up detail for document being created.
                ' This has to be updated when user has actually clicked on CheckIn button. So we will create that code here but put into Approver level procedure
                oUser = New User(Provider, Connection)
                ' Composed locally from the server clock. The parts are not zero-padded, so a
                ' minute of 7 shows as "7" rather than "07".
                lblCreationDetail.Text = "Created by " & oUser.GetUserNameForUserID(UserID) & " on " & CStr(Now.Day()) & "/" & CStr(Now.Month()) & "/" & CStr(Now.Year()) & " at " & CStr(Now.Hour()) & ":" & CStr(Now.Minute()) & ":" & CStr(Now.Second())
                lblCreationDetail.Visible = True
            End If

            ' Both submission labels are hidden when there is no submission text, while the
            ' last-status label further down simply keeps its existing text when nothing comes
            ' back.
            tmpDetailStr = MMDoc.GetDocumentSubmissionDetails(UserID, DOC_NO)
            If Len(tmpDetailStr) > 0 Then
                lblSubmissionDate.Visible = True
                lblSubmissionDetail.Text = tmpDetailStr
                lblSubmissionDetail.Visible = True
            Else
                lblSubmissionDetail.Text = ""
                lblSubmissionDate.Visible = False
                lblSubmissionDetail.Visible = False
            End If

            tmpDetailStr = MMDoc.GetDocumentLastStatusDetails(UserID, DOC_NO)
            If Len(tmpDetailStr) > 0 Then
                lblLastStatusDetail.Text = tmpDetailStr
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the alert and upload control when the stored file was written after its recorded
    ''' submission. This only applies to a new or checked-out document ("N" or "O" in the DOC_STATUS
    ''' field) whose status was last set by this user. Example: submitted 10:00:00, file written
    ''' 10:00:30, DateDiff gives 30 &gt; 0, so the panel shows.
    ''' </summary>
    Private Sub GetLatestDocumentAndSetAlertPanel(ByVal SubmissionURL As String, ByVal SubmissionDate As Date, ByVal Doc_Status_By As String)
        If Len(Trim(SubmissionURL)) > 0 Then
            Try
                If (DOC_STATUS = "N" Or DOC_STATUS = "O") And Doc_Status_By = CStr(UserID) Then
                    ' GetLastWriteTime returns a fixed early date rather than throwing for a path
                    ' that does not exist, so the difference comes out negative and the panel
                    ' stays hidden.
                    Dim LastWriteDate As DateTime = System.IO.File.GetLastWriteTime(SubmissionURL)
                    Dim DateDifference As Integer = DateDiff(DateInterval.Second, SubmissionDate, LastWriteDate, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                    If DateDifference > 0 Then
                        pnlAlerts.Visible = True
                        FileUpd.Visible = True
                        lblAlertDescription.Visible = True
                    Else
                        pnlAlerts.Visible = False
                        FileUpd.Visible = False
                        lblAlertDescription.Visible = True
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reference formats are looked up per node, so one must be chosen before a reference can be
    ''' generated.
    ''' </summary>
    Protected Sub btnNewDocumentReference_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewDocumentReference.Click
        If drpDocumentNode.SelectedValue.Length = 0 Then
            lblError.Text = "*Please select the node for document."
            lblError.Visible = True
            Exit Sub
        End If
        CheckAndGenerateDocumentReferenceNo()
    End Sub

    ''' <summary>
    ''' Uses the format for the selected node and class if one exists; otherwise it walks up the
    ''' node tree until an ancestor supplies one.
    ''' </summary>
    Private Sub CheckAndGenerateDocumentReferenceNo()
        Dim DOC_REF_FMT As String
        DOC_REF_FMT = MMDoc.GetDocumentReferenceFormat(drpDocumentNode.SelectedValue, drpDocumentClass.SelectedValue)

        If Len(DOC_REF_FMT) > 0 Then
            txtDocumentReference.Text = CreateNewDocReference(DOC_REF_FMT)
        Else

            TraverseUpwardTreeForNode()

        End If
    End Sub

    ''' <summary>
    ''' Builds the next reference from a format whose "?" marks are counter digits. Example: format
    ''' "DOC-???" gives CounterLength 3. With latest "DOC-007", the characters that differ from the
    ''' format are "007", and 7 + 1 padded to 3 gives "DOC-008". With no latest reference, "???" is
    ''' replaced by "001".
    ''' </summary>
    Private Function CreateNewDocReference(ByVal DOC_REF_FMT As String) As String
        Dim i, NofZeros, CounterLength As Integer
        Dim LatestCounter As Double
        Dim strZeros As String = ""
        Dim CounterValue As String = ""
        Dim CurrentDocRef As String = ""
        Dim LatestDocRef, DOC_REF_NO_TYPE, NoValue As String

        LatestDocRef = MMDoc.GetDocumentReference(DOC_REF_FMT)
        'Determine what kind of doc ref number is being used. Number digits, characters, or special (can be delimited)
        ' NOTE: For the time being this manipulation assumes that it is a number. Must develop further with special delimiters

        NofZeros = DOC_REF_FMT.IndexOf("?")

        ' Counts the "?" marks from the first one to the end of the format. The format must
        ' contain a "?", because IndexOf returns -1 otherwise and Substring then throws. When the
        ' first "?" is at index 0, that pass reads index 1.
        For i = NofZeros To DOC_REF_FMT.Length - 1
            If DOC_REF_FMT.Substring(IIf(i = 0, (i + 1), i), 1) = "?" Then
                CounterLength += 1
            End If
        Next
        ' Each character of the latest reference that differs from the format at the same position
        ' joins CounterValue, so the result must be numeric for CDbl and CInt. Once the
        ' incremented value needs more digits than there are "?" marks, PadLeft receives a
        ' negative width and throws.
        If Len(LatestDocRef) > 0 Then
            'Compare the readable digits and store in the counter value
            For i = 1 To LatestDocRef.Length
                If Mid(LatestDocRef, i, 1) <> Mid(DOC_REF_FMT, i, 1) Then
                    CounterValue = CounterValue & Mid(LatestDocRef, i, 1)
                End If
            Next

            'Get the next counter value
            CreateNewDocReference = Replace(LatestDocRef, CounterValue, Trim(strZeros.PadLeft(CounterLength - Len((CDbl(CounterValue) + 1).ToString), "0") & (CInt(CounterValue) + 1)))
        Else
            CounterValue = 0
            CreateNewDocReference = Replace(DOC_REF_FMT, CurrentDocRef.PadLeft(CounterLength, "?"), Trim(strZeros.PadLeft(CounterLength - Len((CDbl(CounterValue) + 1).ToString), "0") & (CInt(CounterValue) + 1)))
        End If

    End Function

    ''' <summary>
    ''' Checks only the immediate parent of the selected node, then hands the rest of the upward
    ''' search to GetParentNodeAndRefFormat.
    ''' </summary>
    Private Sub TraverseUpwardTreeForNode()
        Dim strDocRefFmt As String
        Dim intParentNode As Integer

        intParentNode = MMDoc.GetParentNodeForChild(drpDocumentNode.SelectedValue)
        strDocRefFmt = MMDoc.GetDocumentReferenceFormat(intParentNode, drpDocumentClass.SelectedValue)

        If Len(strDocRefFmt) > 0 Then
            txtDocumentReference.Text = CreateNewDocReference(strDocRefFmt)
        Else
            GetParentNodeAndRefFormat(intParentNode)
        End If

    End Sub

    ''' <summary>
    ''' Mirrors the reference-format search, but looks for a template instead: it checks the parent,
    ''' then the ancestors through GetParentNodeDocTemplate. It redirects from the first node that
    ''' has a template for the class, or raises a browser alert when none is found.
    ''' </summary>
    Private Sub TraverseUpwardTreeForNode_DocTemplate()
        Dim intParentNode As Integer

        intParentNode = MMDoc.GetParentNodeForChild(drpDocumentNode.SelectedValue)

        If intParentNode <> 0 Then
            If Not DocumentHasTemplate(intParentNode, drpDocumentClass.SelectedValue) Then
                GetParentNodeDocTemplate(intParentNode)

            Else
                ' The redirect carries the node where the template was found, not the selected
                ' node, so the download page reads the template from that ancestor; FileName is
                ' the typed reference.
                Response.Redirect("./DocumentTempalteDownload.aspx?NodeNum=" & intParentNode & "&DocClass=" & drpDocumentClass.SelectedValue & "&FileName=" & txtDocumentReference.Text & "&TemplateDownload=Y")
            End If
        Else
            Dim cs As ClientScriptManager = Page.ClientScript
            cs.RegisterStartupScript(Me.GetType, "NoTemplateFound", "alert('Template has not been defined for selected document node and class.');", True)
        End If

    End Sub

    ''' <summary>
    ''' Builds the "Root-&gt;...-&gt;Node" path by prepending each node's description while walking
    ''' up to the node whose parent is 0. Example: node 7 under node 3, where 3 has parent 0, gives
    ''' "Three-&gt;Seven". A node with no parent yields its own description followed by a trailing
    ''' "-&gt;".
    ''' </summary>
    Private Sub GetNodeDescription(ByVal Node_Num As Integer)
        Dim intParentNode As Integer
        intParentNode = MMDoc.GetParentNodeForChild(Node_Num)
        If intParentNode <> 0 Then
            If Len(NodeDescription.Trim()) = 0 Then
                NodeDescription = MMDoc.GetNodeDescriptionForNode(Node_Num)
            Else
                NodeDescription = MMDoc.GetNodeDescriptionForNode(Node_Num) & "->" & NodeDescription
            End If
            GetNodeDescription(intParentNode)
        Else
            NodeDescription = MMDoc.GetNodeDescriptionForNode(Node_Num) & "->" & NodeDescription
            lblNodeDescription.Text = NodeDescription
        End If
    End Sub

    ''' <summary>
    ''' Recurses one level per ancestor until a format is found or the root is passed. Reaching
    ''' parent 0 shows the manual-entry error and leaves the reference box unchanged.
    ''' </summary>
    Private Sub GetParentNodeAndRefFormat(ByVal NODE_TO As Integer)
        Dim strDocRefFmt As String
        Dim intParentNode As Integer

        intParentNode = MMDoc.GetParentNodeForChild(NODE_TO)

        If intParentNode <> 0 Then
            strDocRefFmt = MMDoc.GetDocumentReferenceFormat(intParentNode, drpDocumentClass.SelectedValue)
            If Len(strDocRefFmt) > 0 Then
                txtDocumentReference.Text = CreateNewDocReference(strDocRefFmt)
            Else
                GetParentNodeAndRefFormat(intParentNode)
            End If
        Else
            lblError.Text = "ERROR: No Document reference set for this document class in the node tree. Please enter a reference manually."
            lblError.Visible = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Same recursion as GetParentNodeAndRefFormat, with the template check of DocumentHasTemplate
    ''' in place of the reference format.
    ''' </summary>
    Private Sub GetParentNodeDocTemplate(ByVal NODE_TO As Integer)
        Dim intParentNode As Integer
        intParentNode = MMDoc.GetParentNodeForChild(NODE_TO)

        If intParentNode <> 0 Then

            If Not DocumentHasTemplate(intParentNode, drpDocumentClass.SelectedValue) Then
                GetParentNodeDocTemplate(intParentNode)
            Else
                Response.Redirect("./DocumentTempalteDownload.aspx?NodeNum=" & intParentNode & "&DocClass=" & drpDocumentClass.SelectedValue & "&FileName=" & txtDocumentReference.Text & "&TemplateDownload=Y")
            End If
        Else
            Dim cs As ClientScriptManager = Page.ClientScript
            cs.RegisterStartupScript(Me.GetType, "NoTemplateFound", "alert('Template has not been defined for selected document node and class.');", True)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Order matters here. The code checks the grant, copies the controls, checks the file type and
    ''' validates input before any write. A new document is inserted and audited; an edit is checked
    ''' and audited as a diff. Both then update the row, store any uploaded file and redirect.
    ''' </summary>
    Protected Sub btnSaveDocumentProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveDocumentProperties.Click
        Dim strComment As String
        Dim AuditID As Integer = 0


        ' The grant comes from the node selection handler via view state. A Viewer grant stops the
        ' save before anything is read or written.
        If ViewState("GRANTTYPEDT") = "V" Then
            lblError.Visible = True
            If Not IsNothing(Request.QueryString("RefNo")) Then
                lblError.Text = "Document Cannot be Updated for this Node !!! This Node has a Grant of Viewer."
            Else
                lblError.Text = "Document Cannot be Created for this Node !!! This Node has a Grant of Viewer."
            End If
            Exit Sub
        Else
            lblError.Visible = False
            lblError.Text = ""
        End If


        DOC_NO = DOC_NO
        ' Blank description, version or synopsis become Nothing instead of an empty string.
        NODE_NUM = drpDocumentNode.SelectedValue
        DOC_CLASS = drpDocumentClass.SelectedValue
        DOC_TYPE = drpDocumentType.SelectedValue
        DOC_REF = txtDocumentReference.Text
        DOC_DESC = IIf(txtDocumentDescription.Text.Trim().Length = 0, Nothing, txtDocumentDescription.Text)
        VERSION = IIf(txtDocumentVersion.Text.Trim().Length = 0, Nothing, txtDocumentVersion.Text)
        SYNOPSIS = IIf(txtSynopsis.Text.Trim().Length = 0, Nothing, txtSynopsis.Text)
        DOC_STATUS_BY = UserID

        ' The upload control's value supplies both the stored submission path and the extension
        ' check: its last three characters are compared. For example, "plan.docx" gives "ocx",
        ' which is not found in "doc,rtf", so a type of "1" rejects it.
        If FileUpd.Value.Length > 0 Then
            SUBMISSION_URL = FileUpd.Value.ToString
            SUBMISSION_DATE = Now
            SUBMISSION_BY = UserID

            If Not CheckValidDocumentType(Microsoft.VisualBasic.Right(FileUpd.Value.ToString, 3), drpDocumentType.SelectedValue) Then
                lblError.Text = "WARNING: This type does not match the submitted document."
                lblError.Visible = True
                Exit Sub
            End If

        Else
            ' In edit mode without a new file, the stored submission values and status-by are
            ' carried over from DocumentDT, so the update below writes them back instead of
            ' clearing them.
            If sMode = "E" Then
                SUBMISSION_URL = IIf(IsDBNull(DocumentDT.Rows(0).Item("SUBMISSION_URL")), Nothing, DocumentDT.Rows(0).Item("SUBMISSION_URL"))
                SUBMISSION_DATE = IIf(IsDBNull(DocumentDT.Rows(0).Item("SUBMISSION_DATE")), Nothing, DocumentDT.Rows(0).Item("SUBMISSION_DATE"))
                SUBMISSION_BY = IIf(IsDBNull(DocumentDT.Rows(0).Item("SUBMISSION_BY")), Nothing, DocumentDT.Rows(0).Item("SUBMISSION_BY"))
                DOC_STATUS_BY = IIf(IsDBNull(DocumentDT.Rows(0).Item("DOC_STATUS_BY")), Nothing, DocumentDT.Rows(0).Item("DOC_STATUS_BY"))
            End If
        End If

        If Not IsValidUserInput() Then
            Exit Sub
        End If

        If sMode = "N" Then
            ' A new document's version must not already exist according to chkversionnumber; the
            ' check runs with DOC_NO still 0.
            If oCommonFunction.chkversionnumber(VERSION, DOC_NO) = True Then
                lblVersion.Text = "Document version already exists."
                lblVersion.ForeColor = Drawing.Color.Red
                lblVersion.Visible = True
                Exit Sub
            End If
            CREATE_DATE = Now
            CREATED_BY = UserID
            DOC_STATUS_BY = UserID
            DOC_STATUS = "N"
            ' The insert returns the new document number or -1. DOC_NO takes that value at once,
            ' so the audit, update and BLOB save all target the new row.
            AuditID = oDocument.INSERT_MMDOCUMENT(DOC_REF, DOC_DESC, DOC_TYPE, DOC_CLASS, VERSION, SYNOPSIS, CREATE_DATE, _
                                CREATED_BY, SUBMISSION_URL, SUBMISSION_DATE, SUBMISSION_BY, DOC_STATUS, _
                                DOC_DATETIME, DOC_STATUS_BY, NODE_NUM, SERVICE_DONE, True)
            DOC_NO = AuditID
            If AuditID = -1 Then
                lblError.Text = "Error occured while processing your request"
                lblError.Visible = True
                Exit Sub
            End If

            ' Audit action "C" records the creation, with description and version in the message.
            AuditID = oAudit.INSERT_AUDIT(UserID, Now, "D", AuditID, "Document " & AuditID & " (Ref: " & DOC_REF & ") created - Description = " & DOC_DESC & ", Version = " & VERSION, "", "", VERSION, "C")

        ElseIf sMode = "E" Then

            ' A node move is refused when the stored status is deleted or complete, even though
            ' the dropdown is also locked for those statuses.
            If Not NODE_NUM = DocumentDT.Rows(0).Item("NODE_NUM") Then
                If DocumentDT.Rows(0).Item("DOC_STATUS") = "D" Then
                    lblError.Text = "Document node can not be changed as document is deleted"
                    lblError.Visible = True
                    Exit Sub
                ElseIf DocumentDT.Rows(0).Item("DOC_STATUS") = "C" Then
                    lblError.Text = "Document node can not be changed as document is completed"
                    lblError.Visible = True
                    Exit Sub
                End If
            End If


            ' The duplicate check runs only when the version differs from the one loaded on first
            ' display.
            If Not (ViewState("vernum") = VERSION) Then
                If oCommonFunction.chkversionnumber(VERSION, DOC_NO) = True Then
                    lblVersion.Text = "Document version already exists."
                    lblVersion.ForeColor = Drawing.Color.Red
                    lblVersion.Visible = True
                    Exit Sub
                End If
            End If

            ' The row is re-read just before auditing. Each changed field appends text such as
            ' "Reference from 'A-001' to 'A-002', " to the audit message.
            OldDocumentDT = oDocument.GetDocumentDetailForDoc(DOC_NO)

            strComment = ""
            If Not (DOC_REF = OldDocumentDT.Rows(0).Item("DOC_REF").ToString) Then
                strComment += "Reference from '" & OldDocumentDT.Rows(0).Item("DOC_REF").ToString & "' to '" & DOC_REF & "', "
            End If

            If Not (DOC_DESC = OldDocumentDT.Rows(0).Item("DOC_DESC").ToString) Then
                strComment += "Description from '" & OldDocumentDT.Rows(0).Item("DOC_DESC").ToString & "' to '" & DOC_DESC & "', "
            End If

            If Not (NODE_NUM = OldDocumentDT.Rows(0).Item("NODE_NUM").ToString) Then
                strComment += "Node from '" & OldDocumentDT.Rows(0).Item("NODE_NUM").ToString & "' to '" & NODE_NUM & "', "
            End If

            If Not (DOC_CLASS = OldDocumentDT.Rows(0).Item("DOC_CLASS").ToString) Then
                strComment += "Class from '" & OldDocumentDT.Rows(0).Item("DOC_CLASS").ToString & "' to '" & DOC_CLASS & "', "
            End If

            If Not (DOC_TYPE = OldDocumentDT.Rows(0).Item("DOC_TYPE").ToString) Then
                strComment += "Type from '" & OldDocumentDT.Rows(0).Item("DOC_TYPE").ToString & "' to '" & DOC_TYPE & "', "
            End If

            If Not (VERSION = OldDocumentDT.Rows(0).Item("VERSION").ToString) Then
                strComment += "Version from '" & OldDocumentDT.Rows(0).Item("VERSION").ToString & "' to '" & VERSION & "', "
            End If

            If Not (SYNOPSIS = OldDocumentDT.Rows(0).Item("SYNOPSIS").ToString) Then
                strComment += "Synopsis from '" & OldDocumentDT.Rows(0).Item("SYNOPSIS").ToString & "' to '" & SYNOPSIS & "', "
            End If

            ' Audit action "A" records the edit together with the accumulated change list.
            AuditID = oAudit.INSERT_AUDIT(UserID, Now, "D", CStr(DOC_NO), "Document " & DOC_NO & " (Ref: " & DOC_REF & ") updated - " & strComment, "", "", VERSION, "A")

        End If

        ' The update runs in both modes; for a new document it rewrites the just-inserted row with
        ' the same values.
        AuditID = oDocument.UPDATE_MMDOCUMENT(DOC_NO, DOC_REF, DOC_DESC, DOC_TYPE, DOC_CLASS, NODE_NUM, VERSION, SYNOPSIS, SUBMISSION_URL, SUBMISSION_DATE, SUBMISSION_BY, SERVICE_DONE, DOC_STATUS_BY)

        If AuditID = -1 Then
            lblError.Text = "Error occured while processing your request"
            lblError.Visible = True
            Exit Sub
        End If
        ' SaveToMMDOCBLOB returns 1 when no file was posted, so only a failed upload write stops
        ' here.
        If SaveToMMDOCBLOB(DOC_NO) <> 1 Then
            lblError.Text = "Error occured while processing your request"
            lblError.Visible = True
            Exit Sub
        Else

            ' The return page depends on two things: FEV names a page under the parent folder, and
            ' a session NodalID adds the Nodal_ID parameter; with neither the user goes home.
            If Not Session("NodalID") Is Nothing Then
                If Request.QueryString("FEV") <> "" Then
                    Response.Redirect("../" & Request.QueryString("FEV") & ".aspx?FEV=ACT" & "&Nodal_ID=" & Session("NodalID"))
                Else
                    Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
                End If
            Else
                If Request.QueryString("FEV") <> "" Then
                    Response.Redirect("../" & Request.QueryString("FEV") & ".aspx?FEV=ACT")
                Else
                    Response.Redirect("../home.aspx")
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same steps and rules as btnSaveDocumentProperties_Click, reached from btnCheckIn_Click in
    ''' new mode; only the final destination differs.
    ''' </summary>
    Private Sub SaveAndCheckIn()
        Dim strComment As String
        Dim AuditID As Integer = 0

        DOC_NO = DOC_NO
        NODE_NUM = drpDocumentNode.SelectedValue
        DOC_CLASS = drpDocumentClass.SelectedValue
        DOC_TYPE = drpDocumentType.SelectedValue
        DOC_REF = txtDocumentReference.Text
        DOC_DESC = IIf(txtDocumentDescription.Text.Trim().Length = 0, Nothing, txtDocumentDescription.Text)
        VERSION = IIf(txtDocumentVersion.Text.Trim().Length = 0, Nothing, txtDocumentVersion.Text)
        SYNOPSIS = IIf(txtSynopsis.Text.Trim().Length = 0, Nothing, txtSynopsis.Text)
        DOC_STATUS_BY = UserID

        ' Same extension check on the last three characters of the posted file path as the
        ' properties save.
        If FileUpd.Value.Length > 0 Then
            SUBMISSION_URL = FileUpd.Value.ToString
            SUBMISSION_DATE = Now
            SUBMISSION_BY = UserID

            If Not CheckValidDocumentType(Microsoft.VisualBasic.Right(FileUpd.Value.ToString, 3), drpDocumentType.SelectedValue) Then
                lblError.Text = "WARNING: This type does not match the submitted document."
                lblError.Visible = True
                Exit Sub
            End If

        Else
            If sMode = "E" Then
                SUBMISSION_URL = IIf(IsDBNull(DocumentDT.Rows(0).Item("SUBMISSION_URL")), Nothing, DocumentDT.Rows(0).Item("SUBMISSION_URL"))
                SUBMISSION_DATE = IIf(IsDBNull(DocumentDT.Rows(0).Item("SUBMISSION_DATE")), Nothing, DocumentDT.Rows(0).Item("SUBMISSION_DATE"))
                SUBMISSION_BY = IIf(IsDBNull(DocumentDT.Rows(0).Item("SUBMISSION_BY")), Nothing, DocumentDT.Rows(0).Item("SUBMISSION_BY"))
                DOC_STATUS_BY = IIf(IsDBNull(DocumentDT.Rows(0).Item("DOC_STATUS_BY")), Nothing, DocumentDT.Rows(0).Item("DOC_STATUS_BY"))
            End If
        End If

        If Not IsValidUserInput() Then Exit Sub

        ' In new mode the insert supplies DOC_NO, which the check-in redirect below needs.
        If sMode = "N" Then
            If oCommonFunction.chkversionnumber(VERSION, DOC_NO) = True Then
                lblVersion.Text = "Document version already exists."
                lblVersion.ForeColor = Drawing.Color.Red
                lblVersion.Visible = True
                Exit Sub
            End If
            CREATE_DATE = Now
            CREATED_BY = UserID
            DOC_STATUS_BY = UserID
            DOC_STATUS = "N"
            AuditID = oDocument.INSERT_MMDOCUMENT(DOC_REF, DOC_DESC, DOC_TYPE, DOC_CLASS, VERSION, SYNOPSIS, CREATE_DATE, _
                                CREATED_BY, SUBMISSION_URL, SUBMISSION_DATE, SUBMISSION_BY, DOC_STATUS, _
                                DOC_DATETIME, DOC_STATUS_BY, NODE_NUM, SERVICE_DONE, True)
            DOC_NO = AuditID
            If AuditID = -1 Then
                lblError.Text = "Error occured while processing your request"
                lblError.Visible = True
                Exit Sub
            End If

            AuditID = oAudit.INSERT_AUDIT(UserID, Now, "D", AuditID, "Document " & AuditID & " (Ref: " & DOC_REF & ") created - Description = " & DOC_DESC & ", Version = " & VERSION, "", "", VERSION, "C")

        ElseIf sMode = "E" Then

            If Not NODE_NUM = DocumentDT.Rows(0).Item("NODE_NUM") Then
                If DocumentDT.Rows(0).Item("DOC_STATUS") = "D" Then
                    lblError.Text = "Document node can not be changed as document is deleted"
                    lblError.Visible = True
                    Exit Sub
                ElseIf DocumentDT.Rows(0).Item("DOC_STATUS") = "C" Then
                    lblError.Text = "Document node can not be changed as document is completed"
                    lblError.Visible = True
                    Exit Sub
                End If
            End If

            If Not (ViewState("vernum") = VERSION) Then
                If oCommonFunction.chkversionnumber(VERSION, DOC_NO) = True Then
                    lblVersion.Text = "Document version already exists."
                    lblVersion.ForeColor = Drawing.Color.Red
                    lblVersion.Visible = True
                    Exit Sub
                End If

            End If

            OldDocumentDT = oDocument.GetDocumentDetailForDoc(DOC_NO)
            strComment = ""

            If Not (DOC_REF = OldDocumentDT.Rows(0).Item("DOC_REF").ToString) Then
                strComment += "Reference from '" & OldDocumentDT.Rows(0).Item("DOC_REF").ToString & "' to '" & DOC_REF & "', "
            End If

            If Not (DOC_DESC = OldDocumentDT.Rows(0).Item("DOC_DESC").ToString) Then
                strComment += "Description from '" & OldDocumentDT.Rows(0).Item("DOC_DESC").ToString & "' to '" & DOC_DESC & "', "
            End If

            If Not (NODE_NUM = OldDocumentDT.Rows(0).Item("NODE_NUM").ToString) Then
                strComment += "Node from '" & OldDocumentDT.Rows(0).Item("NODE_NUM").ToString & "' to '" & NODE_NUM & "', "
            End If

            If Not (DOC_CLASS = OldDocumentDT.Rows(0).Item("DOC_CLASS").ToString) Then
                strComment += "Class from '" & OldDocumentDT.Rows(0).Item("DOC_CLASS").ToString & "' to '" & DOC_CLASS & "', "
            End If

            If Not (DOC_TYPE = OldDocumentDT.Rows(0).Item("DOC_TYPE").ToString) Then
                strComment += "Type from '" & OldDocumentDT.Rows(0).Item("DOC_TYPE").ToString & "' to '" & DOC_TYPE & "', "
            End If

            If Not (VERSION = OldDocumentDT.Rows(0).Item("VERSION").ToString) Then
                strComment += "Version from '" & OldDocumentDT.Rows(0).Item("VERSION").ToString & "' to '" & VERSION & "', "
            End If

            If Not (SYNOPSIS = OldDocumentDT.Rows(0).Item("SYNOPSIS").ToString) Then
                strComment += "Synopsis from '" & OldDocumentDT.Rows(0).Item("SYNOPSIS").ToString & "' to '" & SYNOPSIS & "', "
            End If

            AuditID = oAudit.INSERT_AUDIT(UserID, Now, "D", CStr(DOC_NO), "Document " & DOC_NO & " (Ref: " & DOC_REF & ") updated - " & strComment, "", "", VERSION, "A")
        End If

        ' The row is updated after the insert here too, and the BLOB save below uses the DOC_NO
        ' just assigned.
        AuditID = oDocument.UPDATE_MMDOCUMENT(DOC_NO, DOC_REF, DOC_DESC, DOC_TYPE, DOC_CLASS, NODE_NUM, VERSION, SYNOPSIS, SUBMISSION_URL, SUBMISSION_DATE, SUBMISSION_BY, SERVICE_DONE, DOC_STATUS_BY)

        If AuditID = -1 Then
            lblError.Text = "Error occured while processing your request"
            lblError.Visible = True

            Exit Sub
        End If
        If SaveToMMDOCBLOB(DOC_NO) <> 1 Then
            lblError.Text = "Error occured while processing your request"
            lblError.Visible = True
            Exit Sub
        Else
            If ViewState("GRANTTYPEDT") <> "V" Then
                ' The False argument lets the page finish its current processing instead of ending
                ' the response at the redirect.
                Response.Redirect("../Document/DocumentCheckIn.aspx?DOC_NO=" & DOC_NO & "&CallerPage=DocProp", False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' A type passes when the extension appears anywhere in that type's comma list. For example,
    ''' "jpeg" is cut to "peg", which InStr finds inside "gif,jpeg,jpg", so it passes. Types "-1",
    ''' "9", "99" and any unlisted code accept every file.
    ''' </summary>
    Private Function CheckValidDocumentType(ByVal FileExtension As String, ByVal DOC_TYPE As String) As Boolean
        Select Case DOC_TYPE
            Case "-1"
                CheckValidDocumentType = True
            Case "1" 'Document
                CheckValidDocumentType = IIf(InStr("doc,rtf", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "2" 'Spreadsheet
                CheckValidDocumentType = IIf(InStr("xls", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "3" 'Presentation
                CheckValidDocumentType = IIf(InStr("ppt", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "4" 'Image
                CheckValidDocumentType = IIf(InStr("gif,jpeg,jpg", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "5" 'Project Plan
                CheckValidDocumentType = IIf(InStr("mpp", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "6" 'MS Access
                CheckValidDocumentType = IIf(InStr("mdb", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "7" 'SQL
                CheckValidDocumentType = IIf(InStr("sql", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "8" 'Visio
                CheckValidDocumentType = IIf(InStr("vsd", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "9" 'Outlook 
                CheckValidDocumentType = True
            Case "10" ' Text File Html or Txt or CSS
                CheckValidDocumentType = IIf(InStr("txt,css", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "11" ' XML 
                CheckValidDocumentType = IIf(InStr("xml", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "12" ' HTML 
                CheckValidDocumentType = IIf(InStr("html,htm", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "13" ' Archive - compressed
                CheckValidDocumentType = IIf(InStr("zip,rar", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "14" ' Acrobat Adobe PDF
                CheckValidDocumentType = IIf(InStr("pdf,pdfa", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "15" ' Video Formats
                CheckValidDocumentType = IIf(InStr("avi,wmv,mp4,vob,mov", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "16" ' Audio Formats
                CheckValidDocumentType = IIf(InStr("mp3,wav,wma,mp2", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "17" ' Database Backup Format
                CheckValidDocumentType = IIf(InStr("db2,bak", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "18" ' Drawing Formats
                CheckValidDocumentType = IIf(InStr("dwg,dxf", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "99" ' Other
                CheckValidDocumentType = True
            Case Else
                CheckValidDocumentType = True
        End Select
    End Function

    ''' <summary>
    ''' Returns False after setting the error label at the first failed rule. The rules are, in
    ''' order: a non-blank reference; in new mode, a reference not already in MMDOCUMENT and none
    ''' already existing for the node and class; and a non-blank description.
    ''' </summary>
    Private Function IsValidUserInput() As Boolean
        IsValidUserInput = True

        If Len(txtDocumentReference.Text.Trim()) = 0 Then
            lblError.Text = "Enter document reference"
            lblError.Visible = True
            IsValidUserInput = False
        Else

            If sMode = "N" Then
                If MMDoc.DocReferenceExitsInMMDOCUMENT(DOC_REF) = True Then
                    lblError.Text = "ERROR: Document " & DOC_REF & " already exists with this refernce"
                    lblError.Visible = True
                    IsValidUserInput = False
                    Exit Function
                End If

                ' This check uses the trimmed reference text, while the one above uses DOC_REF as
                ' copied from the box.
                If MMDoc.DOC_REF_EXISTS_FOR_DOC_REF(NODE_NUM, DOC_CLASS, txtDocumentReference.Text.Trim()) Then
                    lblError.Text = "ERROR: Document with " & DOC_REF & " has already been created by some other user. Try for next"
                    lblError.Visible = True
                    IsValidUserInput = False
                    Exit Function
                End If
            End If

            If Len(txtDocumentDescription.Text.Trim()) = 0 Then
                lblError.Text = "Enter document description"
                lblError.Visible = True
                IsValidUserInput = False
                Exit Function
            End If
        End If
    End Function

    ''' <summary>
    ''' The previous-versions button shows only when history rows exist for the document.
    ''' </summary>
    Private Sub SetSeePreviousDocVersion(ByVal DOC_NO As Integer)
        If MMDoc.DOCExistsInMMDOCHIST(DOC_NO, "") Then
            DocPreviousVersion = True
            btnSeePreviousVersions.Visible = True
        Else
            DocPreviousVersion = False
            btnSeePreviousVersions.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the node path label and stores this user's node grant in view state. Save,
    ''' check-in, watch and check-out all read that stored grant later. An empty selection leaves
    ''' the earlier grant and label in place.
    ''' </summary>
    Protected Sub drpDocumentNode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpDocumentNode.SelectedIndexChanged
        If Not drpDocumentNode.SelectedValue = "" Then
            GetNodeDescription(drpDocumentNode.SelectedValue)
            Dim strGrantType As String
            Dim intUserID As Integer = Session("userid")
            Dim intNodeNo As Integer
            intNodeNo = drpDocumentNode.SelectedValue
            ViewState("GRANTTYPEDT") = oCommonFunction.GET_GRANT_FOR_NODE(intUserID, "N", intNodeNo)

            If ViewState("GRANTTYPEDT") = "V" Then
                lblError.Visible = True
                If Not IsNothing(Request.QueryString("RefNo")) Then
                    lblError.Text = "Document Cannot be Updated for this Node !!! This Node has a Grant of Viewer."
                Else
                    lblError.Text = "Document Cannot be Created for this Node !!! This Node has a Grant of Viewer."
                End If
            Else
                lblError.Visible = False
                lblError.Text = ""
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True only when a node/class row exists with a non-null TEMPLATE_NAME. No row, a null
    ''' name or any exception leave the function's default of False. The template bytes are read but
    ''' only the flag is returned. The method also replaces the oDocument field.
    ''' </summary>
    Private Function DocumentHasTemplate(ByVal NodeNum As Integer, ByVal DocClass As String) As Boolean
        Dim oException As Exception
        Dim DocFileName As String
        Dim DocFileData As Byte()
        Dim Dt As DataTable
        oDocument = New Document(Provider, Connection)
        Try

            Dt = oDocument.DCT_GetNodeClassForNode(NodeNum, DocClass)

            If Not (Dt Is Nothing) AndAlso Dt.Rows.Count > 0 Then
                'We Have an Array in the DataTable
                If Not IsDBNull(Dt.Rows(0).Item("TEMPLATE_NAME")) Then
                    DocFileName = Dt.Rows(0).Item("TEMPLATE_NAME").ToString()
                    DocFileData = Dt.Rows(0).Item("TEMPLATE")
                    DocumentHasTemplate = True
                Else
                    DocumentHasTemplate = False
                End If
            End If
        Catch oException
        End Try
    End Function

    ''' <summary>
    ''' A reference is required because it becomes the download file name. The selected node is
    ''' tried first, then its ancestors.
    ''' </summary>
    Protected Sub btnDownLoadTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownLoadTemplate.Click
        If txtDocumentReference.Text.Trim.Length = 0 Then
            lblError.Text = "Enter the document reference"
            lblError.Visible = True
            Exit Sub
        End If

        If Not DocumentHasTemplate(drpDocumentNode.SelectedValue, drpDocumentClass.SelectedValue) Then
            TraverseUpwardTreeForNode_DocTemplate()
        Else
            Response.Redirect("./DocumentTempalteDownload.aspx?NodeNum=" & drpDocumentNode.SelectedValue & "&DocClass=" & drpDocumentClass.SelectedValue & "&FileName=" & txtDocumentReference.Text & "&TemplateDownload=Y")
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 when no file was posted or the insert or update succeeded. A -1 from the data
    ''' layer gives 0, and so does a posted file with Doc_No 0, because the function's default is
    ''' kept. The content type and bytes are also placed on SharedValues.
    ''' </summary>
    Private Function SaveToMMDOCBLOB(Optional ByVal Doc_No As Integer = 0) As Integer
        Dim intRowsAffected As Integer
        If Len(FileUpd.Value) > 0 Then
            If Doc_No > 0 Then
                'Check if record exists for the DOC_NO, if not insert otherwise update
                Dim objStream As Stream
                Dim intLength As Integer

                objStream = FileUpd.PostedFile.InputStream
                intLength = FileUpd.PostedFile.ContentLength

                ' The array is sized to the declared content length and filled with a single Read
                ' call.
                ReDim UploadFileData(intLength - 1)
                SharedValues.Content = FileUpd.PostedFile.ContentType
                objStream.Read(UploadFileData, 0, intLength)
                SharedValues.ImageData = UploadFileData

                ' The BLOB row is inserted the first time and updated afterwards, keyed by
                ' document number.
                If oDocument.DocumentExistsInBLOB(Doc_No) = False Then
                    intRowsAffected = oDocument.Insert_MMDocBLOB(Doc_No, UploadFileData)
                Else
                    intRowsAffected = oDocument.Update_MMDocBLOB(Doc_No, UploadFileData)
                End If
                If intRowsAffected = -1 Then
                    SaveToMMDOCBLOB = 0
                Else
                    SaveToMMDOCBLOB = 1
                End If
            End If
        Else
            SaveToMMDOCBLOB = 1
        End If
    End Function

    Protected Sub ImgForWatch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgForWatch.Click
        ' DOC_NO is 0 only when the page was opened without RefNo, so there is no document to
        ' watch yet.
        If DOC_NO = 0 Then
            lblError.Text = "The document is being created.The document watch can not be created"
            lblError.Visible = True
            Exit Sub
        End If
        If ViewState("GRANTTYPEDT") <> "V" Then
            Response.Redirect("../Alert/WatchDocument.aspx?Type=D&RefNo=" & DOC_NO)
        End If

    End Sub

    ''' <summary>
    ''' Returns a JavaScript statement that opens URL with id, Type and RefNo query values, in a
    ''' window of the given size with toolbars, menu and resizing turned off.
    ''' </summary>
    Private Function CreateScript(ByVal URL As String, ByVal Height As Integer, ByVal Width As Integer, ByVal Type As String, ByVal RefNo As Integer, Optional ByVal GridItemID As String = "") As String
        CreateScript = "var Win = window.open('" & URL & "?id=" & GridItemID & "&Type=" & Type & "&RefNo=" & RefNo & "','','width=" & Width & ",height=" & Height & ",status=no,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0');"
    End Function

    Protected Sub ImgForReadDoc_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgForReadDoc.Click
        Response.Redirect("../Document/DocumentTempalteDownload.aspx?DOC_NO=" & DOC_NO & "&DocPropDownload=Y")

    End Sub

    Protected Sub ImgForCheckIn_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgForCheckIn.Click
        If ViewState("GRANTTYPEDT") <> "V" Then
            Response.Redirect("../Document/DocumentCheckIn.aspx?DOC_NO=" & DOC_NO & "&CallerPage=DocProp")
        End If
    End Sub

    Protected Sub ImgForCheckOut_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgForCheckOut.Click
        If ViewState("GRANTTYPEDT") <> "V" Then
            Response.Redirect("../Document/DocumentTempalteDownload.aspx?DOC_NO=" & DOC_NO & "&DOC_CHECK_OUT=Y" & "&CallerPage=DocProp")
        End If
    End Sub

    ''' <summary>
    ''' Any unhandled exception on this page, such as a non-numeric RefNo or the
    ''' ApplicationException from DELETE_DOCUMENT, ends at the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub btnSeePreviousVersions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSeePreviousVersions.Click
        Response.Redirect("./DocumentHistory.aspx?DOCNO=" & DOC_NO)
    End Sub

    ''' <summary>
    ''' The return page depends on the session NodalID and the FEV query value, giving four possible
    ''' destinations.
    ''' </summary>
    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If Not Session("NodalID") Is Nothing Then
            If IsNothing(Request.QueryString("FEV")) = True Then
                Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
            Else
                Response.Redirect("../MaxNodalDoc.aspx?FEV=ACT" & "&Nodal_ID=" & Session("NodalID"))
            End If
        Else
            If IsNothing(Request.QueryString("FEV")) = True Then
                Response.Redirect("../home.aspx")
            Else
                Response.Redirect("../MyDoc.aspx?FEV=ACT")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Both buttons open the same review/approval page; the Action value, R or A, selects the mode.
    ''' </summary>
    Protected Sub btnReviewToNavigate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReviewToNavigate.Click
        Response.Redirect("DocumentReviewApproval.aspx?DOC_No=" & DOC_NO & "&Action=R")
    End Sub

    Protected Sub btnApproveToNavigate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApproveToNavigate.Click
        Response.Redirect("DocumentReviewApproval.aspx?DOC_No=" & DOC_NO & "&Action=A")
    End Sub

    ''' <summary>
    ''' The data layer signals failure with -1, which this turns into an exception for Page_Error to
    ''' handle.
    ''' </summary>
    Private Sub DELETE_DOCUMENT(ByVal REFNUMBER As Integer)
        Dim result As Integer
        result = oDocument.Delete_MMDocument(REFNUMBER)
        If result = -1 Then
            Throw New ApplicationException("Document " & REFNUMBER & " could not be deleted.")
        End If
    End Sub

    ''' <summary>
    ''' The same three tests Page_Load uses to show the button are re-run on the click, so a
    ''' button's visibility alone never authorises deletion. AndAlso stops at the first failed test.
    ''' </summary>
    Private Function CanDeleteDocument(ByVal RefNo As Integer) As Boolean
        Return oCommonFunction.Delete_DISPLAY_CONDITION(RefNo, "D", UserID) _
            AndAlso oCommonFunction.CheckDocStatus(RefNo).Rows(0).Item(0).ToString = "N" _
            AndAlso oCommonFunction.CheckDocHist(RefNo) = False
    End Function

    ''' <summary>
    ''' The refno query value is re-read here instead of using DOC_NO. A failed check exits
    ''' silently, while a successful delete returns to the same destinations as Cancel.
    ''' </summary>
    Protected Sub BtnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        Dim intRefNo As Integer = CInt(Request.QueryString("refno"))
        If Not CanDeleteDocument(intRefNo) Then
            Exit Sub
        End If
        DELETE_DOCUMENT(intRefNo)
        If IsNothing(Session("NodalId")) = True Then
            If IsNothing(Request.QueryString("FEV")) = True Then
                Response.Redirect("../home.aspx")
            Else
                Response.Redirect("../MyDoc.aspx?FEV=ACT")
            End If
        Else
            If IsNothing(Request.QueryString("FEV")) = True Then
                Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & CInt(Session("NodalId")))
            Else
                Response.Redirect("../MaxNodalDoc.aspx?FEV=ACT" & "&Nodal_ID=" & CInt(Session("NodalId")))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Presets the type from the chosen class's DOC_TYPE, reading from the same class source the
    ''' dropdown was bound from: the table list when TableNo is set, otherwise all classes.
    ''' </summary>
    Protected Sub drpDocumentClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpDocumentClass.SelectedIndexChanged
        Dim idxTypes As Short
        Dim dtDocType As New DataTable
        If Len(TableNo.Text) < 1 Then
            dtDocType = MMDoc.Select_Document_Class
        Else
            dtDocType = MMData.SEL_MMTABLEDOCCLASS_ALL(TableNo.Text)
        End If
        For idxTypes = 0 To dtDocType.Rows.Count
            If dtDocType.Rows(idxTypes).Item("DOC_CLASS") = drpDocumentClass.SelectedValue Then
                drpDocumentType.SelectedValue = dtDocType.Rows(idxTypes).Item("DOC_TYPE")
                idxTypes = dtDocType.Rows.Count
            End If
        Next
    End Sub
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Raises the first dot-separated part and zeroes the others while keeping their widths.
    ''' Example: "V1.05.02" becomes "V2.00.00", and "V9.5" becomes "V10.0". An empty box starts at
    ''' "V1.0".
    ''' </summary>
    Protected Sub btnMajor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMajor.Click
        Dim stMajor, stMinor, stSub As String
        Dim Spaces As Integer
        Dim NumRange, NumStep, i, intStep As Short
        Dim Num1, Num2, Num3 As String

        If txtDocumentVersion.Text = "" Then
            txtDocumentVersion.Text = "V1.0"
        Else
            Num1 = ""
            Num2 = ""
            Num3 = ""
            intStep = 1
            ' Splits the text at dots into up to three parts; anything after a third dot is
            ' dropped when the text is rebuilt.
            For NumRange = 1 To Len(txtDocumentVersion.Text)
                If Mid(txtDocumentVersion.Text, NumRange, 1) = "." Then
                    intStep = intStep + 1
                Else
                    If intStep = 1 Then
                        Num1 = Num1 & Mid(txtDocumentVersion.Text, NumRange, 1)
                    End If
                    If intStep = 2 Then
                        Num2 = Num2 & Mid(txtDocumentVersion.Text, NumRange, 1)
                    End If
                    If intStep = 3 Then
                        Num3 = Num3 & Mid(txtDocumentVersion.Text, NumRange, 1)
                    End If
                End If
            Next

            Dim NewNumber As String
            Dim TxtNumber As String
            Dim Concactnr As String

            TxtNumber = Num1
            NewNumber = ""
            Concactnr = ""

            ' All non-digit characters of the part are collected as a prefix and all digits as the
            ' number, so "V1" splits into "V" and "1".
            For NumStep = 1 To Len(TxtNumber)
                If Mid(TxtNumber, NumStep, 1) = "0" Or Mid(TxtNumber, NumStep, 1) = "1" Or Mid(TxtNumber, NumStep, 1) = "2" Or Mid(TxtNumber, NumStep, 1) = "3" Or Mid(TxtNumber, NumStep, 1) = "4" Or Mid(TxtNumber, NumStep, 1) = "5" Or Mid(TxtNumber, NumStep, 1) = "6" Or Mid(TxtNumber, NumStep, 1) = "7" Or Mid(TxtNumber, NumStep, 1) = "8" Or Mid(TxtNumber, NumStep, 1) = "9" Then
                    NewNumber = NewNumber & Mid(TxtNumber, NumStep, 1)
                Else
                    Concactnr = Concactnr & Mid(TxtNumber, NumStep, 1)
                End If
            Next
            Dim NextNumber As String = CStr(Val(NewNumber) + 1)
            ' When the increment adds a digit, such as 9 to 10, the longer number is kept.
            ' Otherwise it is left-padded with zeros to the old width, so "09" becomes "10" and
            ' "007" becomes "008".
            If NewNumber <> "" And Len(NextNumber) > Len(NewNumber) Then
                NewNumber = NextNumber
            Else
                NewNumber = Microsoft.VisualBasic.Right("000000" & NextNumber, Microsoft.VisualBasic.Len(NewNumber))
            End If
            TxtNumber = Concactnr & NewNumber
            If (Num1 = "") Then
                Num1 = "1"
            End If
            Num1 = TxtNumber
            ' The lower parts are reset to zeros of their old width, up to six digits, so "05"
            ' becomes "00".
            Num2 = Microsoft.VisualBasic.Right("000000", Microsoft.VisualBasic.Len(Num2))
            Num3 = Microsoft.VisualBasic.Right("000000", Microsoft.VisualBasic.Len(Num3))
            txtDocumentVersion.Text = ""
            If Num1 <> "" Then txtDocumentVersion.Text = Num1
            If Num2 <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & Num2
            End If
            If Num3 <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & Num3
            End If


        End If
    End Sub

    ''' <summary>
    ''' Raises the second part and zeroes the third. Example: "V1.09" becomes "V1.10" and "V1.99"
    ''' becomes "V1.100". With no second part, "V1" becomes "V1.01". An empty box starts at "V0.01".
    ''' </summary>
    Protected Sub btnMinor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMinor.Click
        Dim stMajor, stMinor, stSub As String
        Dim Spaces As Integer
        Dim NumRange, NumStep, i, intStep As Short
        Dim Num1, Num2, Num3 As String

        If txtDocumentVersion.Text = "" Then
            txtDocumentVersion.Text = "V0.01"
        Else
            Num1 = ""
            Num2 = ""
            Num3 = ""
            intStep = 1
            For NumRange = 1 To Len(txtDocumentVersion.Text)
                If Mid(txtDocumentVersion.Text, NumRange, 1) = "." Then
                    intStep = intStep + 1
                Else
                    If intStep = 1 Then
                        Num1 = Num1 & Mid(txtDocumentVersion.Text, NumRange, 1)
                    End If
                    If intStep = 2 Then
                        Num2 = Num2 & Mid(txtDocumentVersion.Text, NumRange, 1)
                    End If
                    If intStep = 3 Then
                        Num3 = Num3 & Mid(txtDocumentVersion.Text, NumRange, 1)
                    End If
                End If
            Next

            Dim NewNumber As String
            Dim TxtNumber As String
            Dim Concactnr As String

            TxtNumber = Num2
            NewNumber = ""
            Concactnr = ""

            For NumStep = 1 To Len(TxtNumber)
                If Mid(TxtNumber, NumStep, 1) = "0" Or Mid(TxtNumber, NumStep, 1) = "1" Or Mid(TxtNumber, NumStep, 1) = "2" Or Mid(TxtNumber, NumStep, 1) = "3" Or Mid(TxtNumber, NumStep, 1) = "4" Or Mid(TxtNumber, NumStep, 1) = "5" Or Mid(TxtNumber, NumStep, 1) = "6" Or Mid(TxtNumber, NumStep, 1) = "7" Or Mid(TxtNumber, NumStep, 1) = "8" Or Mid(TxtNumber, NumStep, 1) = "9" Then
                    NewNumber = NewNumber & Mid(TxtNumber, NumStep, 1)
                Else
                    Concactnr = Concactnr & Mid(TxtNumber, NumStep, 1)
                End If
            Next
            Dim NextNumber As String = CStr(Val(NewNumber) + 1)
            If NewNumber <> "" And Len(NextNumber) > Len(NewNumber) Then
                NewNumber = NextNumber
            Else
                NewNumber = Microsoft.VisualBasic.Right("000000" & NextNumber, Microsoft.VisualBasic.Len(NewNumber))
            End If
            TxtNumber = Concactnr & NewNumber
            ' A missing second part is always started at "01", whatever the increment produced.
            If (Num2 = "") Then
                TxtNumber = "01"
            End If
            Num2 = TxtNumber
            Num3 = Microsoft.VisualBasic.Right("000000", Microsoft.VisualBasic.Len(Num3))
            txtDocumentVersion.Text = ""
            If Num1 <> "" Then txtDocumentVersion.Text = Num1
            If Num2 <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & Num2
            End If
            If Num3 <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & Num3
            End If

        End If
    End Sub
    ''' <summary>
    ''' Raises the third part only. Example: "V0.00.01" becomes "V0.00.02", and "V1.2" gains ".01"
    ''' to become "V1.2.01". An empty box starts at "V0.00.01".
    ''' </summary>
    Protected Sub btnSub_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSub.Click
        Dim stMajor, stMinor, stSub As String
        Dim Spaces As Integer
        Dim NumRange, NumStep, i, intStep As Short
        Dim Num1, Num2, Num3 As String

        If txtDocumentVersion.Text = "" Then
            txtDocumentVersion.Text = "V0.00.01"
        Else
            Num1 = ""
            Num2 = ""
            Num3 = ""
            intStep = 1
            For NumRange = 1 To Len(txtDocumentVersion.Text)
                If Mid(txtDocumentVersion.Text, NumRange, 1) = "." Then
                    intStep = intStep + 1
                Else
                    If intStep = 1 Then
                        Num1 = Num1 & Mid(txtDocumentVersion.Text, NumRange, 1)
                    End If
                    If intStep = 2 Then
                        Num2 = Num2 & Mid(txtDocumentVersion.Text, NumRange, 1)
                    End If
                    If intStep = 3 Then
                        Num3 = Num3 & Mid(txtDocumentVersion.Text, NumRange, 1)
                    End If
                End If
            Next

            Dim NewNumber As String
            Dim TxtNumber As String
            Dim Concactnr As String

            TxtNumber = Num3
            NewNumber = ""
            Concactnr = ""

            For NumStep = 1 To Len(TxtNumber)
                If Mid(TxtNumber, NumStep, 1) = "0" Or Mid(TxtNumber, NumStep, 1) = "1" Or Mid(TxtNumber, NumStep, 1) = "2" Or Mid(TxtNumber, NumStep, 1) = "3" Or Mid(TxtNumber, NumStep, 1) = "4" Or Mid(TxtNumber, NumStep, 1) = "5" Or Mid(TxtNumber, NumStep, 1) = "6" Or Mid(TxtNumber, NumStep, 1) = "7" Or Mid(TxtNumber, NumStep, 1) = "8" Or Mid(TxtNumber, NumStep, 1) = "9" Then
                    NewNumber = NewNumber & Mid(TxtNumber, NumStep, 1)
                Else
                    Concactnr = Concactnr & Mid(TxtNumber, NumStep, 1)
                End If
            Next
            Dim NextNumber As String = CStr(Val(NewNumber) + 1)
            If NewNumber <> "" And Len(NextNumber) > Len(NewNumber) Then
                NewNumber = NextNumber
            Else
                NewNumber = Microsoft.VisualBasic.Right("000000" & NextNumber, Microsoft.VisualBasic.Len(NewNumber))
            End If
            TxtNumber = Concactnr & NewNumber
            ' A missing third part is always started at "01".
            If (Num3 = "") Then
                TxtNumber = "01"
            End If
            Num3 = TxtNumber
            txtDocumentVersion.Text = ""
            If Num1 <> "" Then txtDocumentVersion.Text = Num1
            If Num2 <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & Num2
            End If
            If Num3 <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & Num3
            End If

        End If
    End Sub
End Class
