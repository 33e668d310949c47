' Creates or edits one document class template record, keyed by a node number and a document
' class. Page_Load builds the data objects on every request and fills both dropdowns on the first
' one. The NodeNum request value picks the mode throughout: when present, the record is loaded for
' editing and later updated; when absent, a new record is inserted. On save, btnSave_Click runs
' IsValidInput, then InsertUpdateNodeClassData writes the record plus an audit entry. Success
' redirects to the list page; a result of -1 shows an error label.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.IO
Imports System.Web.UI.HtmlControls
Imports System.Data.OleDb

Partial Class Document_AddNewDocumentClassTemplate
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Assigned from Identity.Name through implicit conversion, so the logged-in name must be a
    ''' numeric string or the assignment throws.
    ''' </summary>
    Private UserID As Integer
    Private Provider As String
    Private Connection As String
    ''' <summary>
    ''' Handles every node-class read and write on this page: lookup, creation detail, duplicate
    ''' check, insert and update.
    ''' </summary>
    Private oDocClassTemplate As MM_Document.Document
    Private oUser As MM_User.User
    Private oAudit As MM_AUDIT.Audit
    ''' <summary>
    ''' Built in the constructor rather than Page_Load, so it already exists when the node dropdown
    ''' is bound.
    ''' </summary>
    Private XMLDoc As ZenleVan.ControlsXMLDocument
    Private XMLDocClassTemplate As XmlDataSource
    ''' <summary>
    ''' Fields from here down are filled in InsertUpdateNodeClassData just before the database write
    ''' and have no meaning before it.
    ''' </summary>
    Private NodeNum As Int32
    Private DocClass As String
    Private DocRef As String
    Private RefFmt As String
    ''' <summary>
    ''' Holds the uploaded bytes, or the stored bytes when nothing is uploaded; it stays Nothing
    ''' when there is neither.
    ''' </summary>
    Private Template As Byte()
    Private TemplateName As String
    Private CreateDate As DateTime
    Private CreatedBy As String

    Public Sub New()
        XMLDoc = New ZenleVan.ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, _
       ByVal e As System.EventArgs) Handles Me.Load
        ' Objects are rebuilt on each request, postbacks included, because page instances do not
        ' persist between requests.
        UserID = Me.Page.User.Identity.Name
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        oDocClassTemplate = New MM_Document.Document(Provider, Connection)
        oUser = New MM_User.User(Provider, Connection)
        oAudit = New MM_AUDIT.Audit(Provider, Connection)
        ' Runs before the postback check, so the creation label is rebuilt on every request.
        LoadCreationDetail()
        ' Lists are bound only on the first request, so view state keeps the user's selections
        ' across the save postback.
        If Not Page.IsPostBack Then
            LoadAllNodesForLoggedInUser()
            LoadAllActiveDocClass()
            '*************Check QueryString
            If Request.Params("NodeNum") IsNot Nothing Then
                NodeNum = Request.Params("NodeNum")
                ' Only NodeNum is tested, so DocClass must also be present or ToString fails on
                ' Nothing.
                DocClass = Request.Params("DocClass").ToString
                LoadNodeClassData()
            End If
        End If
    End Sub
    Private Sub LoadAllNodesForLoggedInUser()
        Try
            ' The XML string is wrapped in an XmlDataSource with caching off, so every load
            ' reflects the current data.
            XMLDocClassTemplate = New XmlDataSource
            XMLDocClassTemplate = New XmlDataSource
            XMLDocClassTemplate.CacheDuration = 0
            XMLDocClassTemplate.EnableCaching = False
            XMLDocClassTemplate.ID = "ListDocClassTemp"
            ' Supplies the node list for UserID, from which the dropdown takes the ID and Name
            ' attributes.
            XMLDocClassTemplate.Data = XMLDoc.XMLComboDataString(UserID, False, False)
            With drpNode
                .DataSource = XMLDocClassTemplate
                .DataValueField = "ID"
                .DataTextField = "Name"
                .DataBind()
            End With
            'Now Reset the Values and Repopulate it for the new users
            XMLDocClassTemplate = Nothing
            drpNode.DataBind()

        Catch ex As Exception

        End Try
    End Sub
    '**********************************Populate DropDown For Active Document Class
    Private Sub LoadAllActiveDocClass()
        Dim oData As New DataTable

        oData = oDocClassTemplate.DCT_GetAllActiveDocClass
        ' When the call returns Nothing the class dropdown is left unbound.
        If oData IsNot Nothing Then
            With drpDocClass
                .DataSource = oData
                .DataTextField = "CLASS_DESC"
                .DataValueField = "DOC_CLASS"
                .DataBind()
            End With
        End If
    End Sub
    '**********************If Creation Detail Is Not Blank for the current selected Node and Selected Doc Class
    '**********************Then show the record as READ Only Text Box - But do not update in the database

    Private Sub LoadCreationDetail()
        Dim strCreationDetails As String = ""
        ' Edit mode shows stored creation text, and only when it is non-empty; add mode builds the
        ' text from the current user's name and the current time.
        If Request.QueryString("NodeNum") IsNot Nothing Then
            '**********Only in case of EDIT (Not Add New )
            strCreationDetails = oDocClassTemplate.DCT_GetCreationDetailForNodeClass(Request.Params("NodeNum"), Request.Params("DocClass").ToString)
            If Len(strCreationDetails) > 0 Then
                lblCreationDetails.Text = strCreationDetails
                lblCreationDetails.Visible = True
            End If
        Else
            lblCreationDetails.Text = "Created by " & oUser.GetUserNameForUserID(UserID) & " on " & Now.ToString
        End If
    End Sub
    Private Sub LoadNodeClassData()
        ' Only the first returned row is used. Its NODE_NUM and DOC_CLASS values must exist in the
        ' bound dropdowns to be selected.
        Dim oData As DataTable = oDocClassTemplate.DCT_GetNodeClassForNode(NodeNum, DocClass)
        If oData IsNot Nothing AndAlso oData.Rows.Count > 0 Then
            drpNode.SelectedValue = oData.Rows(0)("NODE_NUM").ToString
            drpDocClass.SelectedValue = oData.Rows(0)("DOC_CLASS").ToString
            lblDocClass.Text = oData.Rows(0)("ClassDesc").ToString
            txtDocumentRef.Text = oData.Rows(0)("REF_FMT").ToString
            lblDocumentTemplate.Text = Server.HtmlEncode(oData.Rows(0)("TEMPLATE_NAME").ToString)
        End If
    End Sub
    ''' <summary>
    ''' Returns -1 when any exception occurs. Otherwise it returns the write result, or the audit
    ''' result when the write returned -1 or more.
    ''' </summary>
    Private Function InsertUpdateNodeClassData() As Integer
        Dim iRet As Integer = 0
        Dim oData As DataTable
        Try
            ' A non-empty file input value means a new file was chosen, and that file replaces any
            ' stored template.
            If Len(FileUpd.Value) > 0 Then
                Dim stream As Stream = FileUpd.PostedFile.InputStream
                Dim length As Integer = FileUpd.PostedFile.ContentLength
                ' The array is sized to the posted length, so 1024 bytes gives indices 0 to 1023.
                ReDim Template(length - 1)
                SharedValues.Content = FileUpd.PostedFile.ContentType
                stream.Read(Template, 0, length)
                SharedValues.ImageData = Template
                TemplateName = FileUpd.Value.ToString
            Else
                ' With no upload, the stored template bytes are read back so the update writes
                ' them again instead of clearing them.
                If lblDocumentTemplate.Text.Length > 0 Then
                    TemplateName = Server.HtmlDecode(lblDocumentTemplate.Text)
                    oData = oDocClassTemplate.DCT_GetNodeClassForNode(drpNode.SelectedValue, drpDocClass.SelectedValue.ToString)
                    If oData IsNot Nothing AndAlso oData.Rows.Count > 0 Then
                        If Not IsDBNull(oData.Rows(0)("TEMPLATE")) Then
                            Template = oData.Rows(0)("TEMPLATE")
                            SharedValues.ImageData = Template
                        End If
                    End If

                End If
            End If
            ' Keys come from the dropdowns on save, not from the query string values read at load
            ' time.
            NodeNum = drpNode.SelectedValue
            DocClass = drpDocClass.SelectedValue
            DocRef = txtDocumentRef.Text
            CreateDate = Now
            CreatedBy = UserID
            ' Uses the same NodeNum test as Page_Load, so the mode chosen on load also decides
            ' update versus insert.
            If Request.Params("NodeNum") IsNot Nothing Then
                '******************MODIFY
                iRet = oDocClassTemplate.DCT_UPDATE_MMNODECLASS(NodeNum, DocClass, DocRef, Template, TemplateName)
                If iRet > -1 Then
                    iRet = oAudit.INSERT_AUDIT(UserID, Now, "Y", NodeNum & "/" & DocClass, "Document Class template amended - DocRef = " & DocRef & ", Template from = " & TemplateName, "", "", "", "A")
                End If

            Else
                '*******************ADD
                iRet = oDocClassTemplate.DCT_INSERT_MMNODECLASS(NodeNum, DocClass, DocRef, CreateDate, CreatedBy, TemplateName, Template)
                If iRet > -1 Then
                    iRet = oAudit.INSERT_AUDIT(UserID, Now, "Y", NodeNum & "/" & DocClass, "Document Class template amended - DocRef = " & DocRef & ", Template from = " & TemplateName, "", "", "", "C")
                End If
            End If
            InsertUpdateNodeClassData = iRet

        Catch ex As Exception
            InsertUpdateNodeClassData = -1
        End Try
    End Function
    '**************************Invalid Character= \,*,/,<,>,",;,|,:
    '**************************Cant contain more than 1 document reference
    Private Function IsValidDocumentReference(ByVal DocRef As String) As Boolean
        Dim DocRefString As String
        Dim i As Integer
        Dim LastIndexOfDocRef As Integer
        Dim IndexOfDocRef As Integer
        Dim stringacc As String

        ' Starts as True, and each failing check sets False and exits early.
        IsValidDocumentReference = True
        DocRefString = Trim(DocRef)
        ' IndexOf is 0-based while Mid below is 1-based, so the loop adds 1 to both bounds.
        IndexOfDocRef = DocRefString.IndexOfAny("?")
        LastIndexOfDocRef = DocRefString.LastIndexOf("?")
        Try
            ' Rejects a reference with no '?' at all.
            If DocRefString.IndexOf("?") < 0 Then
                '****************Return False
                IsValidDocumentReference = False
                Exit Function
            End If
            '*************If Spaces present----return false
            If DocRefString.IndexOf(" ") >= 0 Then
                IsValidDocumentReference = False
                Exit Function
            End If
            stringacc = ""
            ' Every character from the first '?' to the last must be '?'. For "AB-???-01": first
            ' 3, last 5, i runs 4 to 6 and all are '?', so True. For "A?B?": i runs 2 to 4 and
            ' Mid(3) is 'B', so False.
            For i = IndexOfDocRef + 1 To LastIndexOfDocRef + 1
                If Mid(DocRefString, i, 1) <> "?" Then
                    '******************Return False
                    IsValidDocumentReference = False
                    Exit Function
                End If
                stringacc = stringacc & Mid(DocRefString, i, 1)
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Reads the text box directly, not a parameter. '?' is absent from the list because
    ''' IsValidDocumentReference requires it.
    ''' </summary>
    Private Function DocRefHasOnlyValidCharacters() As Boolean
        Dim statusOK As Boolean
        Dim ch As String
        Dim acc As String
        Dim invalidChars As New ArrayList
        Dim i As Int32

        statusOK = True
        invalidChars.Add("/")
        invalidChars.Add("\")
        invalidChars.Add("*")
        invalidChars.Add(";")
        invalidChars.Add("|")
        invalidChars.Add(">")
        invalidChars.Add("<")
        invalidChars.Add("=")
        invalidChars.Add("""")
        acc = txtDocumentRef.Text.Trim
        ' Stops at the first listed character, so "AB;??" fails on ';'.
        For i = 0 To acc.Length - 1
            ch = acc.Substring(i, 1)
            If invalidChars.IndexOf(ch) >= 0 Then
                statusOK = False
                Exit For
            End If
        Next
        DocRefHasOnlyValidCharacters = statusOK
    End Function
    ''' <summary>
    ''' Any result other than -1 counts as success and leads to the list page.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim iRet As Integer
        Try
            '************Check Other Conditions
            If Not IsValidInput() Then
                Exit Sub
            End If
            iRet = InsertUpdateNodeClassData()
            If iRet = -1 Then
                lblError.Text = "Error occured while processing your request"
                lblError.Visible = True
            Else
                Response.Redirect("ListDocumentClassTemplate.aspx")
            End If
        Catch ex As Exception

        End Try
    End Sub
    '******************Is Doument Class TEMPLATE Table Already has one entry for this Node
    Private Function IsValidInput() As Boolean
        ' Checks run in order and only the first failure's message is shown.
        IsValidInput = True

        If txtDocumentRef.Text.Trim.Length = 0 Then
            lblError.Text = "Document Reference can not be blank"
            lblError.Visible = True
            IsValidInput = False
        ElseIf Not DocRefHasOnlyValidCharacters() Then
            lblError.Text = "Document Reference contains invalid characters"
            lblError.Visible = True
            IsValidInput = False
        ElseIf Not IsValidDocumentReference(txtDocumentRef.Text) Then
            lblError.Text = "Invalid input for Document Ref. Please check following:- <br>1. '?' must exists in the document reference.<br>2.'?' must be in continuous <br> 3.'-' must be before and after '?' character"
            lblError.Visible = True
            IsValidInput = False
        ElseIf Request.Params("NodeNum") Is Nothing Then
            '**************ADD NEW SCENARIO ONLY
            If oDocClassTemplate.DCT_IsRecord_In_MMNODECLASS(drpNode.SelectedValue, drpDocClass.SelectedValue) Then
                lblError.Text = "Record already exists for selected node and doc class"
                lblError.Visible = True
                IsValidInput = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Any unhandled page error sends the user to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
