Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Web
Imports MM_CommonFunctions.CommonFunctions
Imports MM_Document.Document
Imports MM_AUDIT.Audit
Imports System.Data
Imports System.Configuration

''' <summary>
''' Web page for checking in a new version of a catalogued document. It loads the document's current
''' row, then validates the typed version and the uploaded file. It queues blob, history and record
''' changes into one transaction list, executes that list, writes an audit entry and redirects back
''' to the calling page. The three version buttons only rewrite the version text box and save
''' nothing.
''' </summary>
Public Class Document_DocumentCheckIn
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Declarations"
    Protected WithEvents lblWindowTitle As System.Web.UI.WebControls.Label
    Protected WithEvents lblError As System.Web.UI.WebControls.Label
    Protected WithEvents txtDoumentName As System.Web.UI.WebControls.TextBox
    Protected WithEvents txtDocumentVersion As System.Web.UI.WebControls.TextBox
    Protected WithEvents btnMajor As System.Web.UI.WebControls.Button
    Protected WithEvents btnMinor As System.Web.UI.WebControls.Button
    Protected WithEvents btnSub As System.Web.UI.WebControls.Button
    Protected WithEvents txtSynopsis As System.Web.UI.WebControls.TextBox
    Protected WithEvents drpNextAction As System.Web.UI.WebControls.DropDownList
    Protected WithEvents FileUpd As System.Web.UI.WebControls.FileUpload
    Protected WithEvents btnSubmit As System.Web.UI.WebControls.Button
    ''' <summary>
    ''' Document number from the DOC_NO query string; every data call on the page is keyed on it.
    ''' </summary>
    Protected ParamDocNo As Integer
    ''' <summary>
    ''' Query-string token naming the page that opened this one; the check-in actions switch on it
    ''' to choose the redirect target.
    ''' </summary>
    Dim CallerPage As String
    Dim ObjCommonDocument As MM_CommonFunctions.CommonFunctions
    Dim ObjDocument As MM_Document.Document
    Dim oaudit As MM_AUDIT.Audit
    Dim AuditDocumentDT As DataTable
    ''' <summary>
    ''' Holds the row returned for ParamDocNo. It is fetched again on every request, postbacks
    ''' included, because page fields are not kept between requests. Validation and the actions read
    ''' Rows(0), so at least one row must come back.
    ''' </summary>
    Dim DtDocument As DataTable
    Dim UserID As Integer
    ''' <summary>
    ''' Whole uploaded file content, sized to the posted content length by SaveToMMDOCBLOB.
    ''' </summary>
    Dim DOC_BLOB As Byte()
    ''' <summary>
    ''' Set by SaveToMMDOCBLOB to True when no blob existed yet for the document; the actions then
    ''' skip copying the current record into history. It stays False when no file was uploaded.
    ''' </summary>
    Dim FirstCheckIn As New Boolean
    ''' <summary>
    ''' Collects the pending changes added by the ObjDocument update and copy calls. The actions
    ''' create a fresh list, fill it in order and pass it to ExecuteCheckInTransction, so the blob,
    ''' history and record changes run together.
    ''' </summary>
    Dim TransactionList As ArrayList
    ''' <summary>
    ''' Declared as Object so that Nothing can be passed to the data layer when the matching text
    ''' box is blank.
    ''' </summary>
    Dim DOC_VERSION, DOC_SYNOPSIS, UPLOAD_FILE_URL, DOC_LAST_MODIFIED_DATE As Object

    Dim Connection, Provider As String
#End Region
    Dim Doc_Mode As String

#Region "Page Load"
    ' Page_Load.......Start

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Assigning the identity name to an Integer field relies on late conversion, so the
        ' signed-in name must be numeric or the load fails with a cast error.
        UserID = Page.User.Identity.Name
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")

        ObjCommonDocument = New MM_CommonFunctions.CommonFunctions(Provider, Connection)
        ObjDocument = New MM_Document.Document(Provider, Connection)
        oaudit = New MM_AUDIT.Audit(Provider, Connection)


        ' lblError is reset on every request; Action_SubmitForApproval and Action_SubmitForReview
        ' rely on it being empty unless Action_CheckIn failed during this same request.
        Call ClearControls()
        If Not ViewState.Item("FILE_URL") Is Nothing Then

        End If

        If Request.Params.Count > 0 Then

            ParamDocNo = Request.QueryString.Get("DOC_NO")
            CallerPage = Request.QueryString.Get("CallerPage")
            Doc_Mode = Request.QueryString.Get("Doc_Mode")
            ' Loaded on postbacks too, so the click handlers that run after Page_Load see the
            ' current row.
            Call GetDocumentData(ParamDocNo)
            ' Binding only on the first request keeps the user's edits in the text boxes across
            ' postbacks; binding again would overwrite the posted values with stored ones.
            If Page.IsPostBack <> True Then
                Call BindDocumentData()
            End If
        Else
            ' In this branch DtDocument was never loaded, so BindDocumentData finds Nothing and
            ' leaves the boxes empty.
            If Page.IsPostBack <> True Then
                Call BindDocumentData()
            End If
        End If

    End Sub

    ' Page_Load.......End

#End Region

    Private Sub ClearControls()
        ' ClearControl.....Start
        lblError.Text = ""

        ' ClearControl.....End

    End Sub


    Private Sub GetDocumentData(ByVal DOC_NO As Integer)
        ' getting DocumentData......Start
        DtDocument = New DataTable
        DtDocument = ObjDocument.SELECT_DOC_FOR_CHECK_IN(ParamDocNo)

        ' getting DocumentData......End

    End Sub

    ''' <summary>
    ''' Copies description, version and synopsis from the first row into the text boxes; a DBNull
    ''' column gives an empty string through ToString.
    ''' </summary>
    Private Sub BindDocumentData()
        ' BindDocumentData.......Start
        If Not DtDocument Is Nothing Then


            If DtDocument.Rows.Count > 0 Then
                txtDoumentName.Text = IIf(DtDocument.Rows(0)("DOC_DESC").ToString.Length > 0, DtDocument.Rows(0)("DOC_DESC").ToString, "")
                txtDocumentVersion.Text = IIf(DtDocument.Rows(0)("VERSION").ToString.Length > 0, DtDocument.Rows(0)("VERSION").ToString, "")
                txtSynopsis.Text = IIf(DtDocument.Rows(0)("SYNOPSIS").ToString.Length > 0, DtDocument.Rows(0)("SYNOPSIS").ToString, "")

            End If
        End If

        ' BindDocumentData....End

    End Sub


#Region "Validation"
    ''' <summary>
    ''' Runs its checks only when a file was posted; with no file it returns True and leaves the
    ''' missing-file message to ValidUserInput. The type check needs Rows(0) of DtDocument, and any
    ''' failure message is set on lblError as a side effect.
    ''' </summary>
    Private Function ValidBrowsedDocument() As Boolean
        ' Valid Browsed Document.....Start
        Dim ValidDoc As Boolean = True
        If FileUpd.HasFile Then

            ' Only the last three characters of the client file name are passed as the extension.
            If CheckValidDocumentType(Right(FileUpd.FileName, 3), DtDocument.Rows(0)("DOC_TYPE")) <> True Then
                lblError.Text = "WARNING: File selected is a different type than the catalogue assumes."
                lblError.Visible = True
                ValidDoc = False

            ElseIf CheckDocumentAccessible(FileUpd.FileName) <> True Then
                lblError.Text = "Error: File specification cannot be found."
                lblError.Visible = True
                ValidDoc = False
            End If
        End If
        Return ValidDoc
        ' Valid Browsed Document.....End

    End Function
    ''' <summary>
    ''' Does a case-insensitive InStr search for the extension inside a comma-separated list, and
    ''' any occurrence counts, not only a whole entry. Example: "plan.docx" gives "ocx", which is
    ''' found inside "docx" in the Word list, so type "1" passes; "a.pdf" against type "1" is not
    ''' found and fails. Types "-1", "9", "99" and any unlisted code accept every file.
    ''' </summary>
    Private Function CheckValidDocumentType(ByVal FileExtension As String, ByVal DOC_TYPE As String) As Boolean
        Select Case DOC_TYPE
            Case "-1"
                Return True ' Electronic  DOC_TYPES_ID
            Case "1" ' Word   DOC_TYPES_ID
                Return IIf(InStr("doc,rtf,xdoc,psw,pwd,dot,docx,docm,wps", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "2" ' Excel   DOC_TYPES_ID
                Return IIf(InStr("xls,xml,xlt,xlw,xla,xlsx,xlsb,xlsm,xltx,xltm,xlam", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "3" ' Powerpoint
                Return IIf(InStr("ppt,pot,pps,ppa,pptx,pptm,potx,potm,ppsx,ppsm", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "4" ' Images
                Return IIf(InStr("gif,jpeg,jpg,bmp,psd,pdd,eps,jpe,tif,tiff,pcx,raw,pct,pict,pxr,png,pbm,pgm,pfm,sct,tga", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "5" 'MS Project
                Return IIf(InStr("mpp,mpt", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "6" 'MS Access
                Return IIf(InStr("mdb,mdw", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "7" 'MS SQL
                Return IIf(InStr("sql", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "8" 'MS Visio
                Return IIf(InStr("vsd,vss,vst,vdx,vsx,vtx", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "9" 'Elect
                Return True
            Case "10" 'other files
                Return IIf(InStr("txt,css,text,rtf,cvs,csv,prn", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "11" 'XMLdata 
                Return IIf(InStr("xml", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "12" 'HTML files
                Return IIf(InStr("html,htm,php,css", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "13" 'compressed
                Return IIf(InStr("zip,rar", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "14" 'Adobe pdf
                Return IIf(InStr("pdf,pdfa", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "15" 'video files
                Return IIf(InStr("avi,wmv,mp4,vob,mov", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "16" 'audio files
                Return IIf(InStr("mp3,wav,wma,mp2", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "17" 'backup databases
                Return IIf(InStr("db2,bak", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "18" 'Drawings
                Return IIf(InStr("dwg,dxf", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "99" 'all other, includes email
                Return True
            Case Else
                Return True ' if doc_type is not selected, returning false would stop the check in with an error message

        End Select

    End Function

    Private Function CheckDocumentAccessible(ByVal FILE_PATH As String) As Boolean
        ' Getting the file info path to determine if Document is accessible.....Start
        Dim ValidDoc As Boolean = True
        Try

            ValidDoc = True
        Catch ex As Exception
            lblError.Text = ex.Message
            lblError.Visible = True
            ValidDoc = False

        End Try
        Return ValidDoc

        ' Getting the file info path to determine if Document is accessible.....End

    End Function
    ''' <summary>
    ''' Checks run in order and stop at the first failure, so only one message is shown: version
    ''' text, then file type against the catalogue, then presence of a file name. Returns True only
    ''' when all three pass.
    ''' </summary>
    Private Function ValidUserInput() As Boolean
        Dim ValidInput As Boolean = True

        If txtDocumentVersion.Text.Trim.Length = 0 Then
            lblError.Text = "Please enter the document version number."
            lblError.Visible = True
            ValidInput = False

        ElseIf ValidBrowsedDocument() <> True Then
            ValidInput = False

        ElseIf FileUpd.FileName.Length = 0 Then
            lblError.Text = "Please select the document to be checked in (use browse to locate document)"
            lblError.Visible = True
            ValidInput = False


        End If
        Return ValidInput
    End Function
#End Region

#Region "SUBMISSION"
    Protected Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        ' On invalid input, the message set by ValidUserInput stays on the page and nothing else
        ' happens.
        If ValidUserInput() <> True Then

        Else
            Dim Action As String = drpNextAction.SelectedValue
            ' Values come from drpNextAction; any value other than "1" to "4" falls through with
            ' no action.
            Select Case Action
                Case "1" 'Check In
                    Call Action_CheckIn()
                Case "2" 'Leave checked out
                    Call Action_LeaveCheckedOut()
                Case "3" 'Submit for approval
                    Call Action_SubmitForApproval()
                Case "4" 'Submit for review
                    Call Action_SubmitForReview()
            End Select
        End If
    End Sub

#Region "Checkinprocess"
    ''' <summary>
    ''' Stages and runs a full check-in. It rejects when the stored version is DBNull, or when a
    ''' stored version exists and the typed version is already in history. It then queues the blob,
    ''' a history copy of the current record (skipped on a first check-in) and a record update with
    ''' status "I", and executes the list. Used directly for action 1 and as the first step of
    ''' actions 3 and 4.
    ''' </summary>
    Private Sub Action_CheckIn()
        Dim RESULTID As Integer
        TransactionList = New ArrayList

        DOC_LAST_MODIFIED_DATE = Nothing 'we'll try saving the file lastmodified date
        'Check if a version number is set
        DOC_VERSION = IIf(txtDocumentVersion.Text.Trim().Trim().Length > 0, txtDocumentVersion.Text.Trim(), Nothing)
        'If the user is to modify the synopsis he can do it


        DOC_SYNOPSIS = IIf(txtSynopsis.Text.Trim().Trim().Length > 0, txtSynopsis.Text.Trim(), Nothing)

        ' UPLOAD_FILE_URL stays Nothing when no file was chosen; the timestamp read further down
        ' depends on that.
        UPLOAD_FILE_URL = IIf(FileUpd.FileName.Trim().Length > 0, FileUpd.PostedFile.FileName.Trim(), Nothing)

        ' A DBNull stored version blocks check-in outright, even when the user has typed a new
        ' one.
        If IsDBNull(DtDocument.Rows(0)("VERSION")) Then
            lblError.Text = "Version is not specified. Please specify a document version"
            lblError.Visible = True

            Exit Sub
        Else
            ' The duplicate-version check is made only when a version is already stored; an empty
            ' stored version skips it.
            If DtDocument.Rows(0)("VERSION").ToString.Length > 0 Then
                Dim DocExists As Boolean = ObjDocument.DocumentExistsInDocHist(ParamDocNo, txtDocumentVersion.Text)
                If ObjDocument.DocumentExistsInDocHist(ParamDocNo, txtDocumentVersion.Text.Trim()) = True Then
                    lblError.Text = "Document version " & txtDocumentVersion.Text.Trim & " already exists. Check in is not possible"
                    lblError.Visible = True
                    Exit Sub

                Else

                End If
            End If
            ' Must run before the FirstCheckIn test below, because it sets that flag; the blob
            ' change is also the first item added to TransactionList.
            Call SaveToMMDOCBLOB(ParamDocNo)
            ' On a first check-in no blob existed, so there is no earlier version to archive and
            ' only the blob insert and the record update are queued.
            If (Not (FirstCheckIn)) Then
                ObjDocument.CopyMMdocumentToMmDocHistForCheckIn(ParamDocNo, TransactionList, txtDocumentVersion.Text.Trim())
            End If
            If RESULTID = -1 Then
                lblError.Text = "Some problem in CopyMMdocumentToMmDocHistForCheckIn"
                lblError.Visible = True

                Exit Sub
            End If
            'If the file is being uplaoded from server then only update last modified date
            If Not UPLOAD_FILE_URL Is Nothing Then
                ' File.GetLastWriteTime resolves the client-side file name against the web
                ' server's file system; it does not read a timestamp from the uploaded bytes.
                DOC_LAST_MODIFIED_DATE = System.IO.File.GetLastWriteTime(FileUpd.FileName)
            End If

            ' Sets status "I" and passes UserID for both user arguments; DOC_VERSION and
            ' DOC_SYNOPSIS may be Nothing when their boxes are blank.
            ObjDocument.UpdateMMDocumentForCheckIn(TransactionList, ParamDocNo, DOC_LAST_MODIFIED_DATE, _
            Now(), "I", UserID, UserID, FileUpd.FileName, DOC_VERSION, DOC_SYNOPSIS)
            ' Nothing is written until this call runs the queued list; a result of -1 signals
            ' failure.
            RESULTID = ObjDocument.ExecuteCheckInTransction(TransactionList)

            If RESULTID = -1 Then
                lblError.Text = "Error occured while processing your request"

                lblError.Visible = True
            Else

                ' Only a plain check-in audits and redirects here. For actions 3 and 4 this block
                ' is skipped and their callers do the audit and redirect. Response.Redirect ends
                ' the response, so the first Redirect reached wins.
                If drpNextAction.SelectedValue = 1 Then 'Check in without check out redirect to my doc
                    AuditDocumentDT = ObjDocument.GetDocumentDetailForDoc(ParamDocNo)
                    ' The audit is written only after the transaction succeeded; its text embeds
                    ' the DOC_REF query value and the version, which is also passed as a separate
                    ' argument.
                    RESULTID = oaudit.INSERT_AUDIT(UserID, Now(), "D", ParamDocNo, "Document " & ParamDocNo & " (Ref: " & Request.QueryString("DOC_REF") & ") checked in, no further action.  Version = " & DOC_VERSION, "", "", DOC_VERSION, "S")


                    ' When a node is held in session, the node-related targets take precedence;
                    ' "Home" has no case here and goes to the node display page. Without a session
                    ' node, an unlisted CallerPage leaves the user on this page.
                    If Session("NodalID") IsNot Nothing Then
                        Select Case CallerPage
                            Case "DocProp"
                                Response.Redirect("DocumentProperties.aspx?RefNo=" & ParamDocNo)
                            Case "DocRejApprov"
                                Response.Redirect("../Document/DocumentRejectionApproval.aspx?DOC_NO=" & ParamDocNo & "&MODE_TYPE=" & Doc_Mode)
                            Case "MaxNodalDoc"
                                Response.Redirect("../MaxNodalDoc.aspx?FEV=ACT&Nodal_ID=" & Session("NodalID"))
                            Case Else
                                Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
                        End Select
                    End If

                    Select Case CallerPage
                        Case "Home"
                            Response.Redirect("../home.aspx")
                        Case "DocProp"
                            Response.Redirect("DocumentProperties.aspx?RefNo=" & ParamDocNo)
                        Case "DocRejApprov"
                            Response.Redirect("../Document/DocumentRejectionApproval.aspx?DOC_NO=" & ParamDocNo & "&MODE_TYPE=" & Doc_Mode)
                        Case "MyDoc"
                            Response.Redirect("../MyDoc.aspx?FEV=ACT")

                    End Select
                End If

            End If

        End If ' IsDBNull(VERSION)
    End Sub

 
#End Region

#Region "BLOB"
    ''' <summary>
    ''' Reads the whole posted stream into DOC_BLOB, then queues an insert when the document has no
    ''' blob yet or an update otherwise, and records which one in FirstCheckIn. With no file, or a
    ''' Doc_No of 0 or below, nothing is queued.
    ''' </summary>
    Private Sub SaveToMMDOCBLOB(Optional ByVal Doc_No As Integer = 0)
        If FileUpd.HasFile Then
            Me.ViewState("FILE_URL") = FileUpd.FileName
            If Doc_No > 0 Then
                Dim DATA_STREAM As Stream = FileUpd.PostedFile.InputStream
                Dim CONTENT_LEN As Integer = FileUpd.PostedFile.ContentLength
                ' ReDim takes an upper bound, so CONTENT_LEN - 1 yields exactly CONTENT_LEN bytes:
                ' a 1,024-byte upload gives indices 0 to 1023.
                ReDim DOC_BLOB(CONTENT_LEN - 1)
                DATA_STREAM.Read(DOC_BLOB, 0, CONTENT_LEN)

                If Not (ObjDocument.DocumentExistsInBLOB(Doc_No)) Then
                    ObjDocument.UpdateMMDocBlobForCheckIn(Doc_No, DOC_BLOB, False, TransactionList)
                    FirstCheckIn = True
                Else
                    ObjDocument.UpdateMMDocBlobForCheckIn(Doc_No, DOC_BLOB, True, TransactionList)
                    FirstCheckIn = False

                End If
            End If
        End If
    End Sub

#End Region


#Region "Updating Check In without Check Out"

    ''' <summary>
    ''' Follows the same staging as Action_CheckIn, with four differences. The record keeps its
    ''' stored DOC_STATUS instead of "I", and the posted file path is passed as the file name. The
    ''' audit is written whenever the transaction succeeds, and exceptions are shown in lblError
    ''' instead of propagating.
    ''' </summary>
    Private Sub Action_LeaveCheckedOut()
        TransactionList = New ArrayList
        DOC_LAST_MODIFIED_DATE = Nothing 'we'll try saving the file lastmodified date
        DOC_VERSION = IIf(txtDocumentVersion.Text.Trim.Trim.Length > 0, txtDocumentVersion.Text.Trim, Nothing)
        DOC_SYNOPSIS = IIf(txtSynopsis.Text.Trim().Trim().Length > 0, txtSynopsis.Text.Trim(), Nothing)
        UPLOAD_FILE_URL = IIf(FileUpd.FileName.Trim().Length > 0, FileUpd.PostedFile.FileName.Trim(), Nothing)

        Try
            Dim RESULTID As Integer = 0
            If IsDBNull(DtDocument.Rows(0)("VERSION")) Then
                lblError.Text = "Version is Null."
                lblError.Visible = True


                Exit Sub
            Else


                If DtDocument.Rows(0)("VERSION").ToString.Length > 0 Then
                    If ObjDocument.DocumentExistsInDocHist(ParamDocNo, txtDocumentVersion.Text.Trim()) = True Then
                        lblError.Text = "Doc already in DocHist..."
                        lblError.Visible = True

                        Exit Sub
                    Else

                    End If

                End If

                Call SaveToMMDOCBLOB(ParamDocNo)

                If (Not (FirstCheckIn)) Then
                    ObjDocument.CopyMMdocumentToMmDocHistForCheckIn(ParamDocNo, TransactionList, txtDocumentVersion.Text.Trim())
                End If

                If Not UPLOAD_FILE_URL Is Nothing Then
                    DOC_LAST_MODIFIED_DATE = System.IO.File.GetLastWriteTime(FileUpd.FileName)
                End If

                ' Passing DOC_STATUS from the loaded row leaves the document's status unchanged,
                ' so it stays checked out.
                ObjDocument.UpdateMMDocumentForCheckIn(TransactionList, ParamDocNo, DOC_LAST_MODIFIED_DATE, _
                Now(), DtDocument.Rows(0)("DOC_STATUS"), UserID, UserID, _
                UPLOAD_FILE_URL, DOC_VERSION, DOC_SYNOPSIS)

                RESULTID = ObjDocument.ExecuteCheckInTransction(TransactionList)

                If RESULTID = -1 Then
                    lblError.Text = "Error occured while processing your request"
                    lblError.Visible = True

                    Exit Sub
                Else

                    AuditDocumentDT = ObjDocument.GetDocumentDetailForDoc(ParamDocNo)
                    RESULTID = oaudit.INSERT_AUDIT(UserID, Now(), "D", ParamDocNo, "Document " & ParamDocNo & " (Ref: " & Request.QueryString("DOC_REF") & ") checked in, left checked out.  Version = " & DOC_VERSION, "", "", DOC_VERSION, "S")

                    ' Always "2" when reached from btnSubmit_Click, so the redirect block runs
                    ' after a successful save.
                    If drpNextAction.SelectedValue = 2 Then


                        ' Unlike the Action_CheckIn version of this block, "Home" is handled here
                        ' and returns to the home page even with a session node.
                        If Session("NodalID") IsNot Nothing Then
                            Select Case CallerPage
                                Case "Home"
                                    Response.Redirect("../home.aspx")
                                Case "DocProp"
                                    Response.Redirect("DocumentProperties.aspx?RefNo=" & ParamDocNo)
                                Case "DocRejApprov"
                                    Response.Redirect("../Document/DocumentRejectionApproval.aspx?DOC_NO=" & ParamDocNo & "&MODE_TYPE=" & Doc_Mode)
                                Case "MaxNodalDoc"
                                    Response.Redirect("../MaxNodalDoc.aspx?FEV=ACT&Nodal_ID=" & Session("NodalID"))
                                Case Else
                                    Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))

                            End Select
                        End If

                        ' Without a session node, an unlisted CallerPage keeps the user on this
                        ' page.
                        Select Case CallerPage
                            Case "Home"
                                Response.Redirect("../home.aspx")
                            Case "DocProp"
                                Response.Redirect("./DocumentProperties.aspx?RefNo=" & ParamDocNo)
                            Case "DocRejApprov"
                                Response.Redirect("../Document/DocumentRejectionApproval.aspx?DOC_NO=" & ParamDocNo & "&MODE_TYPE=" & Doc_Mode)
                            Case "MyDoc"
                                Response.Redirect("../MyDoc.aspx?FEV=ACT")

                        End Select
                    End If

                End If


            End If
        Catch ex As Exception
            lblError.Text = ex.Message
            lblError.Visible = True
        End Try
    End Sub

#End Region


#Region "Checking In for Approval"
    ''' <summary>
    ''' Runs a normal check-in first. Because drpNextAction is "3", Action_CheckIn neither audits
    ''' nor redirects, so this method writes its own audit entry and sends the user to the approval
    ''' page with Action=A.
    ''' </summary>
    Private Sub Action_SubmitForApproval()
        Call Action_CheckIn()
        ' Any failure inside Action_CheckIn leaves text in lblError, which was cleared at load, so
        ' a non-empty label stops the audit and the redirect.
        If Len(lblError.Text) > 0 Then Exit Sub
        Dim RESULTID As Integer = 0
        AuditDocumentDT = ObjDocument.GetDocumentDetailForDoc(ParamDocNo)
        RESULTID = oaudit.INSERT_AUDIT(UserID, Now(), "D", ParamDocNo, "Document " & ParamDocNo & " (Ref: " & Request.QueryString("DOC_REF") & ") checked in for Approval.  Version = " & DOC_VERSION, "", "", DOC_VERSION, "S")

        Response.Redirect("./DocumentReviewApproval.aspx?DOC_No=" & ParamDocNo & "&Action=A")
    End Sub
#End Region


#Region "Checking In for Review"
    ''' <summary>
    ''' Same sequence as Action_SubmitForApproval, with review wording in the audit and Action=R on
    ''' the redirect.
    ''' </summary>
    Private Sub Action_SubmitForReview()
        Call Action_CheckIn()
        If Len(lblError.Text) > 0 Then Exit Sub
        Dim RESULTID As Integer = 0
        AuditDocumentDT = ObjDocument.GetDocumentDetailForDoc(ParamDocNo)
        RESULTID = oaudit.INSERT_AUDIT(UserID, Now(), "D", ParamDocNo, "Document " & ParamDocNo & " (Ref: " & Request.QueryString("DOC_REF") & ") checked in for Review.  Version = " & DOC_VERSION, "", "", DOC_VERSION, "S")

        Response.Redirect("./DocumentReviewApproval.aspx?DOC_No=" & ParamDocNo & "&Action=R")
    End Sub
#End Region
#End Region


    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error

    End Sub

  
    ''' <summary>
    ''' Increments the digits of the first dot-separated segment, keeping its letters and digit
    ''' width, and resets the minor and sub segments to zeros of their own width. Example: "V1.2.3"
    ''' splits into "V1", "2" and "3"; the digit "1" becomes 2, giving "V2.0.0". An empty box
    ''' becomes "V1.0".
    ''' </summary>
    Protected Sub btnMajor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMajor.Click
        Dim ChkWord As String
        If txtDocumentVersion.Text = "" Then
            txtDocumentVersion.Text = "V1.0"

        Else
            Dim VerMajor As String = ""
            Dim VerMinor As String = ""
            Dim VerSub As String = ""
            Dim VerSeg As Short = 1
            ' Splits the text at dots into up to three segments; characters after a third dot are
            ' dropped.
            For i As Short = 1 To Len(txtDocumentVersion.Text)
                If Mid(txtDocumentVersion.Text, i, 1) = "." Then
                    VerSeg = VerSeg + 1
                Else
                    If VerSeg = 1 Then
                        VerMajor = VerMajor & Mid(txtDocumentVersion.Text, i, 1)
                    End If
                    If VerSeg = 2 Then
                        VerMinor = VerMinor & Mid(txtDocumentVersion.Text, i, 1)
                    End If
                    If VerSeg = 3 Then
                        VerSub = VerSub & Mid(txtDocumentVersion.Text, i, 1)
                    End If
                End If
            Next

            ChkWord = VerMajor
            Dim IntWord As String = ""
            Dim TxtWord As String = ""
            For i As Short = 1 To Len(ChkWord)
                ' Digits and other characters are gathered separately, so all letters end up
                ' before all digits: "V1a2" gives letters "Va" and digits "12".
                If Mid(ChkWord, i, 1) = "0" Or Mid(ChkWord, i, 1) = "1" Or Mid(ChkWord, i, 1) = "2" Or Mid(ChkWord, i, 1) = "3" Or Mid(ChkWord, i, 1) = "4" Or Mid(ChkWord, i, 1) = "5" Or Mid(ChkWord, i, 1) = "6" Or Mid(ChkWord, i, 1) = "7" Or Mid(ChkWord, i, 1) = "8" Or Mid(ChkWord, i, 1) = "9" Then
                    IntWord = IntWord & Mid(ChkWord, i, 1)
                Else
                    TxtWord = TxtWord & Mid(ChkWord, i, 1)
                End If
            Next
            ' Because + binds tighter than &, Val(IntWord)+1 is computed first, then left-padded
            ' with zeros and cut back to the original digit count. "09" becomes "10"; "99" becomes
            ' "100" and is cut to "00". A segment with no digits has width 0 and gets no number.
            IntWord = Microsoft.VisualBasic.Right("000000" & Val(IntWord) + 1, Len(IntWord))
            ChkWord = TxtWord & IntWord
            If VerMajor = "" Then VerMajor = "1"
            VerMajor = ChkWord
            ' Taking Right of a zero string keeps the segment's length, so a two-character minor
            ' becomes "00" and an absent one stays empty and adds no dot.
            VerMinor = Microsoft.VisualBasic.Right("000000", Len(VerMinor))
            VerSub = Microsoft.VisualBasic.Right("000000", Len(VerSub))
            txtDocumentVersion.Text = ""
            ' Rebuilds the text, adding a dot only between non-empty segments.
            If VerMajor <> "" Then txtDocumentVersion.Text = VerMajor
            If VerMinor <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & VerMinor
            End If
            If VerSub <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & VerSub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Increments the minor segment in the same way and zero-fills the sub segment, leaving major
    ''' untouched. Example: "V1.09.4" gives "V1.10.0". An empty box becomes "V0.01".
    ''' </summary>
    Protected Sub btnMinor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMinor.Click
        Dim ChkWord As String
        If txtDocumentVersion.Text = "" Then
            txtDocumentVersion.Text = "V0.01"
        Else
            Dim VerMajor As String = ""
            Dim VerMinor As String = ""
            Dim VerSub As String = ""
            Dim VerSeg As Short = 1
            For i As Short = 1 To Len(txtDocumentVersion.Text)
                If Mid(txtDocumentVersion.Text, i, 1) = "." Then
                    VerSeg = VerSeg + 1
                Else
                    If VerSeg = 1 Then
                        VerMajor = VerMajor & Mid(txtDocumentVersion.Text, i, 1)
                    End If
                    If VerSeg = 2 Then
                        VerMinor = VerMinor & Mid(txtDocumentVersion.Text, i, 1)
                    End If
                    If VerSeg = 3 Then
                        VerSub = VerSub & Mid(txtDocumentVersion.Text, i, 1)
                    End If
                End If
            Next

            ChkWord = VerMinor
            Dim IntWord As String = ""
            Dim TxtWord As String = ""
            For i As Short = 1 To Len(ChkWord)
                If Mid(ChkWord, i, 1) = "0" Or Mid(ChkWord, i, 1) = "1" Or Mid(ChkWord, i, 1) = "2" Or Mid(ChkWord, i, 1) = "3" Or Mid(ChkWord, i, 1) = "4" Or Mid(ChkWord, i, 1) = "5" Or Mid(ChkWord, i, 1) = "6" Or Mid(ChkWord, i, 1) = "7" Or Mid(ChkWord, i, 1) = "8" Or Mid(ChkWord, i, 1) = "9" Then
                    IntWord = IntWord & Mid(ChkWord, i, 1)
                Else
                    TxtWord = TxtWord & Mid(ChkWord, i, 1)
                End If
            Next
            IntWord = Microsoft.VisualBasic.Right("000000" & Val(IntWord) + 1, Len(IntWord))
            ChkWord = TxtWord & IntWord
            ' With no minor segment the new minor is "01", so "V2" becomes "V2.01".
            If VerMinor = "" Then ChkWord = "01"
            VerMinor = ChkWord
            VerSub = Microsoft.VisualBasic.Right("000000", Len(VerSub))
            txtDocumentVersion.Text = ""
            If VerMajor <> "" Then txtDocumentVersion.Text = VerMajor
            If VerMinor <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & VerMinor
            End If
            If VerSub <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & VerSub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Increments only the sub segment; major and minor are kept as typed. Example: "V1.00.09"
    ''' becomes "V1.00.10", and "V1.2", which has no sub segment, gets "01" and becomes "V1.2.01".
    ''' An empty box becomes "V0.00.01".
    ''' </summary>
    Protected Sub btnSub_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSub.Click
        Dim ChkWord As String

        If txtDocumentVersion.Text = "" Then
            txtDocumentVersion.Text = "V0.00.01"
        Else
            Dim VerMajor As String = ""
            Dim VerMinor As String = ""
            Dim VerSub As String = ""
            Dim VerSeg As Short = 1

            For i As Short = 1 To Len(txtDocumentVersion.Text)
                If Mid(txtDocumentVersion.Text, i, 1) = "." Then
                    VerSeg = VerSeg + 1
                Else
                    If VerSeg = 1 Then
                        VerMajor = VerMajor & Mid(txtDocumentVersion.Text, i, 1)
                    End If
                    If VerSeg = 2 Then
                        VerMinor = VerMinor & Mid(txtDocumentVersion.Text, i, 1)
                    End If
                    If VerSeg = 3 Then
                        VerSub = VerSub & Mid(txtDocumentVersion.Text, i, 1)
                    End If
                End If
            Next

            ChkWord = VerSub
            Dim IntWord As String = ""
            Dim TxtWord As String = ""
            For i As Short = 1 To Len(ChkWord)
                If Mid(ChkWord, i, 1) = "0" Or Mid(ChkWord, i, 1) = "1" Or Mid(ChkWord, i, 1) = "2" Or Mid(ChkWord, i, 1) = "3" Or Mid(ChkWord, i, 1) = "4" Or Mid(ChkWord, i, 1) = "5" Or Mid(ChkWord, i, 1) = "6" Or Mid(ChkWord, i, 1) = "7" Or Mid(ChkWord, i, 1) = "8" Or Mid(ChkWord, i, 1) = "9" Then
                    IntWord = IntWord & Mid(ChkWord, i, 1)
                Else
                    TxtWord = TxtWord & Mid(ChkWord, i, 1)
                End If
            Next
            IntWord = Microsoft.VisualBasic.Right("000000" & Val(IntWord) + 1, Len(IntWord))
            ChkWord = TxtWord & IntWord
            If VerSub = "" Then ChkWord = "01"
            VerSub = ChkWord
            txtDocumentVersion.Text = ""
            If VerMajor <> "" Then txtDocumentVersion.Text = VerMajor
            If VerMinor <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & VerMinor
            End If
            If VerSub <> "" Then
                If txtDocumentVersion.Text <> "" Then txtDocumentVersion.Text = txtDocumentVersion.Text & "."
                txtDocumentVersion.Text = txtDocumentVersion.Text & VerSub
            End If
        End If
    End Sub

End Class
