Imports BrateZo
Imports MM_Document
Imports ZenleVan
Imports System.Configuration
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Data
Partial Public Class Document_DefineDataDocument
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Read from appSettings on every load and handed to each data-access object created in
    ''' Page_Load.
    ''' </summary>
    Private Connection As String
    Private Provider As String

    ''' <summary>
    ''' TableNo, TabID and TimePeriod identify the data record the document is attached to. They are
    ''' re-read on every request because page fields do not survive between postbacks, and the
    ''' button handlers build their inserts and redirect URLs from them.
    ''' </summary>
    Private TableNo As String
    Private TabID As String
    Private TimePeriod As String
    Private UserID As String

    ''' <summary>
    ''' Holds the node XML only while ListDocumentNode binds it, then is cleared.
    ''' </summary>
    Private DOCXMLDataSource As XmlDataSource
    ''' <summary>
    ''' Filled on every load for the current record. SetHeader reads NAME and NODE_NO from its first
    ''' row, so the query must return at least one row.
    ''' </summary>
    Private MMDataDT As DataTable
    ''' <summary>
    ''' Only filled when RefNo is given, and LoadDocData reads its first row. On the other path it
    ''' stays Nothing.
    ''' </summary>
    Private DocDT As DataTable
    Private DocNo As Integer

    ''' <summary>
    ''' All four are created in Page_Load with the same provider and connection, before any handler
    ''' uses them.
    ''' </summary>
    Private ObjPseudoTab As PseudoTables
    Private ObjDataDoc As DocumentData
    Private ObjDocument As Document
    Private ObjXMLDoc As ControlsXMLDocument

    ''' <summary>
    ''' Any unhandled exception on the page, including a bad RefNo or an empty result table, sends
    ''' the user to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub


    ''' <summary>
    ''' Runs before every event handler, so the record keys and MMDataDT are in place for the button
    ''' and dropdown handlers on postbacks too.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim i As Int16

        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        UserID = Page.User.Identity.Name

        ObjPseudoTab = New PseudoTables(Provider, Connection)
        ObjDataDoc = New DocumentData(Provider, Connection)
        ObjDocument = New Document(Provider, Connection)
        ObjXMLDoc = New ControlsXMLDocument(Provider, Connection)

        'PREVENT CYCLING
        If Not IsNothing(Request.QueryString.Get("RefNo")) Then
            ' An existing document number takes precedence: table, record ID and time period come
            ' from that document's stored row rather than from the query string. CInt throws on a
            ' non-numeric RefNo, which ends in Page_Error's redirect.
            DocNo = CInt(Request.QueryString.Get("RefNo"))
            DocDT = ObjDocument.GetDocumentDetailForDoc(DocNo)
            TableNo = DocDT.Rows(0).Item("TABLENO")
            TabID = DocDT.Rows(0).Item("ID")
            TimePeriod = DocDT.Rows(0).Item("TIMEPERIOD")
        Else
            ' For a new document, the record keys come straight from the TABNO, ID and TP
            ' parameters.
            TableNo = Request.QueryString.Get("TABNO")
            TabID = Request.QueryString.Get("ID")
            TimePeriod = Request.QueryString.Item("TP")
        End If
        MMDataDT = ObjPseudoTab.SEL_DATA_FROM_MMDATA(TableNo, TimePeriod, TabID)


        ' Controls are filled only on the first request; on postbacks they keep what they held.
        ' Order matters here: the class list must be bound before the default-type loop reads
        ' drpDocumentClass.SelectedValue. SetHeader sets the node value before ListDocumentNode
        ' binds, and a DropDownList keeps a value set before binding and applies it when DataBind
        ' runs.
        If Not IsPostBack Then
            'set the heading and the node
            'list document class
            'list document type
            'set values
            SetHeader()
            ListDocumentNode()
            LoadDocClassForTable()
            ListDocumentType()

            If Not IsNothing(Request.QueryString.Get("RefNo")) Then
                ' Viewing an existing document fills the fields from DocDT and locks them.
                LoadDocData()
            Else
                'Retrieve default document class and set on one load.
                'Retrieve default document type and set on one load.
                Dim DOC_CLASS_DT As DataTable = New DataTable
                ' With nothing selected yet, a bound DropDownList reports its first item as
                ' SelectedValue, so this picks the DOC_TYPE of the first row whose DOC_CLASS
                ' equals the first listed class. Example: rows (A,1), (A,4) and (B,2), with A
                ' listed first, give type 1.
                DOC_CLASS_DT = ObjDataDoc.GET_ALL_ACTIVE_DOCCLASS_FOR_TABLE(TableNo)
                For i = 0 To DOC_CLASS_DT.Rows.Count - 1
                    If DOC_CLASS_DT.Rows(i).Item("DOC_CLASS") = drpDocumentClass.SelectedValue Then
                        drpDocumentType.SelectedValue = DOC_CLASS_DT.Rows(i).Item("DOC_TYPE")
                        'force exit
                        i = DOC_CLASS_DT.Rows.Count
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows a stored document read-only: every editable control and the save button are disabled,
    ''' so this page cannot change an existing document. The nullable columns DOC_DESC, VERSION and
    ''' SYNOPSIS become empty strings, while DOC_REF and the two selections are assigned as stored.
    ''' </summary>
    Private Sub LoadDocData()
        drpDocumentType.SelectedValue = DocDT.Rows(0).Item("DOC_TYPE")
        drpDocumentClass.SelectedValue = DocDT.Rows(0).Item("DATADOCCLASS")
        ' The submission text comes from the document layer, given the SUBMISSION_BY value and the
        ' document number.
        lblSubmissionDetail.Text = ObjDocument.GetDocumentSubmissionDetails(DocDT.Rows(0).Item("SUBMISSION_BY"), DocNo)
        txtDocumentReference.Text = DocDT.Rows(0).Item("DOC_REF")
        txtDocumentDescription.Text = IIf(IsDBNull(DocDT.Rows(0).Item("DOC_DESC")), "", DocDT.Rows(0).Item("DOC_DESC"))
        txtVersion.Text = IIf(IsDBNull(DocDT.Rows(0).Item("VERSION")), "", DocDT.Rows(0).Item("VERSION"))
        txtSynopsis.Text = IIf(IsDBNull(DocDT.Rows(0).Item("SYNOPSIS")), "", DocDT.Rows(0).Item("SYNOPSIS"))
        updFile.Enabled = False
        btnSaveDocumentProperties.Enabled = False
        drpDocumentClass.Enabled = False
        drpDocumentNode.Enabled = False
        drpDocumentType.Enabled = False
        txtDocumentDescription.Enabled = False
        txtDocumentReference.Enabled = False
        txtSynopsis.Enabled = False
        txtVersion.Enabled = False
    End Sub


    ''' <summary>
    ''' Binds the node list from an XML string built for the current user. The list is disabled
    ''' because the node is taken from the record in SetHeader rather than chosen by the user.
    ''' </summary>
    Private Sub ListDocumentNode()
        DOCXMLDataSource = New XmlDataSource
        ' Any failure while building or binding is caught here, and the page carries on without a
        ' bound node list.
        Try
            DOCXMLDataSource.ID = "XMLDocumentProp"
            ' Caching is off so that each request binds freshly built XML rather than a cached
            ' copy.
            DOCXMLDataSource.EnableCaching = False
            DOCXMLDataSource.CacheDuration = 0
            DOCXMLDataSource.Data = ObjXMLDoc.XMLComboDataString(UserID, False, False)
            drpDocumentNode.DataSource = DOCXMLDataSource
            ' Each bound XML element must carry Name and ID attributes to supply the text and the
            ' value.
            drpDocumentNode.DataTextField = "Name"
            drpDocumentNode.DataValueField = "ID"
            drpDocumentNode.DataBind()
            drpDocumentNode.Enabled = False
            DOCXMLDataSource = Nothing
        Catch Ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The heading is HTML-encoded because it is built from the query-string ID and a stored name.
    ''' Convert.ToString turns a DBNull NAME into an empty string. Example: ID 42 and name "Pump"
    ''' give "Adding document against record 42 :- Pump".
    ''' </summary>
    Private Sub SetHeader()

        lblDocDataHeading.Text = "Adding document against record " + HttpUtility.HtmlEncode(TabID) + " :- " & HttpUtility.HtmlEncode(Convert.ToString(MMDataDT.Rows(0).Item("NAME")))
        ' Selects the record's node in the node list; see the note in Page_Load about this running
        ' before the list is bound.
        drpDocumentNode.SelectedValue = MMDataDT.Rows(0).Item("NODE_NO")
    End Sub

    ''' <summary>
    ''' Fills the class list from the table's active classes, showing CLASS_DESC and posting
    ''' DOC_CLASS. Page_Load and drpDocumentClass_SelectedIndexChanged query the same rows to map a
    ''' class to its DOC_TYPE.
    ''' </summary>
    Private Sub LoadDocClassForTable()
        Dim DocClass_DT As DataTable
        DocClass_DT = ObjDataDoc.GET_ALL_ACTIVE_DOCCLASS_FOR_TABLE(TableNo)
        drpDocumentClass.DataSource = DocClass_DT
        drpDocumentClass.DataValueField = "DOC_CLASS"
        drpDocumentClass.DataTextField = "CLASS_DESC"
        drpDocumentClass.DataBind()

    End Sub

    Private Sub ListDocumentType()

    End Sub

    ''' <summary>
    ''' The Try body assigns only True, so the function returns True and FILE_PATH is not read. The
    ''' Catch branch would show the message and return False.
    ''' </summary>
    Private Function CheckDocumentAccessible(ByVal FILE_PATH As String) As Boolean
        CheckDocumentAccessible = True
        Try
            CheckDocumentAccessible = True
        Catch ex As Exception
            lblError.Text = ex.Message
            lblError.Visible = True
            CheckDocumentAccessible = False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when no file was uploaded. With a file, the type check runs first and the
    ''' accessibility check only if it passes, and each failure sets its own message in lblError.
    ''' </summary>
    Private Function ValidBrowsedDocument() As Boolean
        ValidBrowsedDocument = True
        If updFile.HasFile Then
            'Check file extension
            If Not CheckValidDocumentType(Right(updFile.FileName, 3), drpDocumentType.SelectedValue) Then
                lblError.Text = "WARNING: File selected is a different type than the catalogue assumes."
                lblError.Visible = True
                ValidBrowsedDocument = False
            ElseIf Not CheckDocumentAccessible(updFile.FileName) Then
                lblError.Text = "Error: File specification cannot be found."
                lblError.Visible = True
                ValidBrowsedDocument = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Matches by substring: the extension passes if it occurs anywhere in the case-insensitive
    ''' list for the type. Example: type "4" with "peg" is found inside "gif,jpeg,jpg" and passes,
    ''' while type "1" with "PDF" is not in "doc,rtf" and fails. Types "-1", "9" and "99", and any
    ''' code not listed, accept every extension.
    ''' </summary>
    Private Function CheckValidDocumentType(ByVal FileExtension As String, ByVal DOC_TYPE As String) As Boolean
        Select Case DOC_TYPE
            Case "-1"
                CheckValidDocumentType = True
            Case "1"
                CheckValidDocumentType = IIf(InStr("doc,rtf", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "2"
                CheckValidDocumentType = IIf(InStr("xls", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "3"
                CheckValidDocumentType = IIf(InStr("ppt", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "4"
                CheckValidDocumentType = IIf(InStr("gif,jpeg,jpg", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "5"
                CheckValidDocumentType = IIf(InStr("mpp", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "6"
                CheckValidDocumentType = IIf(InStr("mdb", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "7"
                CheckValidDocumentType = IIf(InStr("sql", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "8"
                CheckValidDocumentType = IIf(InStr("vsd", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "9"
                CheckValidDocumentType = True
            Case "10"
                CheckValidDocumentType = IIf(InStr("txt,css", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "11"
                CheckValidDocumentType = IIf(InStr("xml", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "12"
                CheckValidDocumentType = IIf(InStr("html,htm", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "13"
                CheckValidDocumentType = IIf(InStr("zip,rar", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "14"
                CheckValidDocumentType = IIf(InStr("pdf,pdfa", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "15"
                CheckValidDocumentType = IIf(InStr("avi,wmv,mp4,vob,mov", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "16"
                CheckValidDocumentType = IIf(InStr("mp3,wav,wma,mp2", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "17"
                CheckValidDocumentType = IIf(InStr("db2,bak", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "18"
                CheckValidDocumentType = IIf(InStr("dwg,dxf", FileExtension, CompareMethod.Text) <> 0, True, False)
            Case "99"
                CheckValidDocumentType = True
            Case Else
                CheckValidDocumentType = True
        End Select

    End Function

    ''' <summary>
    ''' Response.Redirect ends the request by default, so the DataSummary redirect is reached only
    ''' when NodeNo is missing or empty.
    ''' </summary>
    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'if node no is present then send
        If Not IsNothing(Request.QueryString.Get("NodeNo")) Then
            ' A non-empty node number returns the user to the datasheet for the same record and
            ' node; otherwise the user goes to the table's data summary.
            Select Case Request.QueryString.Get("NodeNo")
                Case ""
                    'do nothing
                Case Else
                    Response.Redirect("../table/editdatasheet.aspx?TableNo=" & TableNo & "&ID=" & TabID & "&TimePeriod=" & TimePeriod & "&NodeNo=" & Request.QueryString.Get("NodeNo"))
            End Select
        End If
        Response.Redirect("../DataGridDataEntry/DataSummary.aspx?TabNo=" + TableNo)

    End Sub

    ''' <summary>
    ''' Saves the metadata first. Its return value is either an error code (0 or -1) or the new
    ''' document number, which keys the uploaded bytes stored next.
    ''' </summary>
    Protected Sub btnSaveDocumentProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveDocumentProperties.Click
        Dim retval As Integer

        ' Version and synopsis are trimmed, and the other text fields are saved as typed. The file
        ' name is read from updFile.PostedFile.
        retval = ObjDataDoc.INS_DOCUMENT_FOR_DATA(TableNo, TabID, TimePeriod, drpDocumentClass.SelectedValue, _
                txtDocumentDescription.Text, drpDocumentType.SelectedValue, txtDocumentReference.Text, updFile.PostedFile.FileName, UserID, drpDocumentNode.SelectedValue, txtVersion.Text.Trim, txtSynopsis.Text.Trim)

        Select Case retval
            ' On an error code the page stays put with the message, and no file content is stored.
            Case 0, -1
                lblError.Text = "Error while performing database operation"
                lblError.Visible = True
                Exit Sub
            Case Else
                InsertToMMDOCBLOB(retval)

        End Select
    End Sub



    ''' <summary>
    ''' Reads the whole upload into one byte array sized from ContentLength and stores it under
    ''' DOCNO; an empty upload gives a zero-length array. On success it redirects exactly as
    ''' btnCancel_Click does.
    ''' </summary>
    Private Sub InsertToMMDOCBLOB(ByVal DOCNO As Integer)
        'Request variables!
        Dim uploadedFileStreamData As System.IO.Stream = updFile.PostedFile.InputStream
        Dim fileLength As Integer = updFile.PostedFile.ContentLength
        Dim uploadedFileBinaryData(fileLength - 1) As Byte
        uploadedFileStreamData.Read(uploadedFileBinaryData, 0, fileLength)
        Dim retval As Integer
        retval = ObjDocument.Insert_MMDocBLOB(DOCNO, uploadedFileBinaryData)
        ' Only -1 counts as failure here; any other value is taken as stored and leads to the
        ' redirect.
        If retval = -1 Then
            lblError.Text = "Error while performing database operation"
            lblError.Visible = True
            Exit Sub
        End If

        'if node no is present then send
        If Not IsNothing(Request.QueryString.Get("NodeNo")) Then
            Select Case Request.QueryString.Get("NodeNo")
                Case ""
                    'do nothing
                Case Else
                    Response.Redirect("../table/editdatasheet.aspx?TableNo=" & TableNo & "&ID=" & TabID & "&TimePeriod=" & TimePeriod & "&NodeNo=" & Request.QueryString.Get("NodeNo"))
            End Select
        End If
        Response.Redirect("../DataGridDataEntry/DataSummary.aspx?TabNo=" + TableNo)

    End Sub

    ''' <summary>
    ''' Picks the first row for the selected class whose DOC_TYPE differs from the current type,
    ''' skipping rows whose type is already selected. Example: for class A with rows typed 1 and 4
    ''' and type 1 selected, the result is 4; if A's only row is type 1, nothing changes.
    ''' </summary>
    Protected Sub drpDocumentClass_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpDocumentClass.SelectedIndexChanged
        Dim I As Int16

        'Retrieve default document class and set on one load.
        'Retrieve default document type and set on one load.
        Dim DOC_CLASS_DT As DataTable = New DataTable
        DOC_CLASS_DT = ObjDataDoc.GET_ALL_ACTIVE_DOCCLASS_FOR_TABLE(TableNo)
        For I = 0 To DOC_CLASS_DT.Rows.Count - 1
            If DOC_CLASS_DT.Rows(I).Item("DOC_CLASS") = drpDocumentClass.SelectedValue Then
                If drpDocumentType.SelectedValue = DOC_CLASS_DT.Rows(I).Item("DOC_TYPE") Then
                    Continue For
                End If
                drpDocumentType.SelectedValue = DOC_CLASS_DT.Rows(I).Item("DOC_TYPE")
                'force exit
                I = DOC_CLASS_DT.Rows.Count

            End If
        Next
    End Sub

    ''' <summary>
    ''' Bumps the major part of a dotted version and zeroes the rest, so "V1.05.3" becomes
    ''' "V2.00.0". An empty box starts at "V1.0".
    ''' </summary>
    Protected Sub btnMajor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMajor.Click
        Dim i As Int16
        If txtVersion.Text = "" Then
            txtVersion.Text = "V1.0" : Exit Sub
        End If
        Dim VAlphaCharMajor As String = ""
        Dim VAlphaCharMinor As String = ""
        Dim VAlphaCharSub As String = ""
        Dim ALPHA As String
        Dim NUMBER As String
        Dim AlphaSwitch As Int16 = 1
        Dim VersionWithoutDot As String
        For i = 1 To Len(txtVersion.Text)
            If Mid(txtVersion.Text, i, 1) = "." Then
                AlphaSwitch = AlphaSwitch + 1
            Else
                If AlphaSwitch = 1 Then VAlphaCharMajor = VAlphaCharMajor + Mid(txtVersion.Text, i, 1)
                If AlphaSwitch = 2 Then VAlphaCharMinor = VAlphaCharMinor + Mid(txtVersion.Text, i, 1)
                If AlphaSwitch = 3 Then VAlphaCharSub = VAlphaCharSub + Mid(txtVersion.Text, i, 1)
            End If
        Next

        VersionWithoutDot = VAlphaCharMajor
        ALPHA = ""
        NUMBER = ""

        ' Separates digits from other characters, keeping each group's order, so "V1a2" gives
        ' ALPHA "Va" and NUMBER "12" and is rebuilt as "Va13".
        For i = 1 To Len(VersionWithoutDot)
            If Mid(VersionWithoutDot, i, 1) = "0" Or Mid(VersionWithoutDot, i, 1) = "1" Or Mid(VersionWithoutDot, i, 1) = "2" Or Mid(VersionWithoutDot, i, 1) = "3" Or Mid(VersionWithoutDot, i, 1) = "4" Or Mid(VersionWithoutDot, i, 1) = "5" Or Mid(VersionWithoutDot, i, 1) = "6" Or Mid(VersionWithoutDot, i, 1) = "7" Or Mid(VersionWithoutDot, i, 1) = "8" Or Mid(VersionWithoutDot, i, 1) = "9" Then
                NUMBER = NUMBER + Mid(VersionWithoutDot, i, 1)
            Else
                ALPHA = ALPHA + Mid(VersionWithoutDot, i, 1)
            End If
        Next

        ' The increment keeps the original digit count by taking the rightmost digits of the
        ' padded sum: "09" becomes "10", and "9" becomes "0" because only one digit is kept. With
        ' no digits the width is zero, so the number part comes out empty.
        NUMBER = Microsoft.VisualBasic.Right("000000" + CStr(Val(NUMBER) + 1), Len(NUMBER))
        VersionWithoutDot = ALPHA + NUMBER

        If VAlphaCharMajor = "" Then VAlphaCharMajor = "1"
        VAlphaCharMajor = VersionWithoutDot
        ' Lower parts keep their length but become all zeros, so "05" becomes "00"; an absent part
        ' stays absent.
        VAlphaCharMinor = Right("000000", Len(VAlphaCharMinor))
        VAlphaCharSub = Right("000000", Len(VAlphaCharSub))

        ' Rebuilds the text by joining only the non-empty parts with dots.
        txtVersion.Text = ""
        If VAlphaCharMajor <> "" Then txtVersion.Text = VAlphaCharMajor

        If VAlphaCharMinor <> "" Then
            If txtVersion.Text <> "" Then txtVersion.Text = txtVersion.Text + "."
            txtVersion.Text = txtVersion.Text + VAlphaCharMinor
        End If

        If VAlphaCharSub <> "" Then
            If txtVersion.Text <> "" Then txtVersion.Text = txtVersion.Text + "."
            txtVersion.Text = txtVersion.Text + VAlphaCharSub
        End If
    End Sub

    ''' <summary>
    ''' Uses the same parsing as btnMajor_Click on the minor part, keeping the major part and
    ''' zeroing the sub part, so "V1.05.3" becomes "V1.06.0". An empty box starts at "V0.01".
    ''' </summary>
    Protected Sub btnMinor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMinor.Click
        Dim i As Int16
        If txtVersion.Text = "" Then
            txtVersion.Text = "V0.01"
            Exit Sub
        End If

        Dim VAlphaCharMajor As String = ""
        Dim VAlphaCharMinor As String = ""
        Dim VAlphaCharSub As String = ""
        Dim ALPHA As String
        Dim NUMBER As String
        Dim AlphaSwitch As Int16 = 1
        Dim VersionWithoutDot As String

        For i = 1 To Len(txtVersion.Text)
            If Mid(txtVersion.Text, i, 1) = "." Then
                AlphaSwitch = AlphaSwitch + 1
            Else
                If AlphaSwitch = 1 Then VAlphaCharMajor = VAlphaCharMajor + Mid(txtVersion.Text, i, 1)
                If AlphaSwitch = 2 Then VAlphaCharMinor = VAlphaCharMinor + Mid(txtVersion.Text, i, 1)
                If AlphaSwitch = 3 Then VAlphaCharSub = VAlphaCharSub + Mid(txtVersion.Text, i, 1)
            End If
        Next

        VersionWithoutDot = VAlphaCharMinor
        ALPHA = ""
        NUMBER = ""

        For i = 1 To Len(VersionWithoutDot)
            If Mid(VersionWithoutDot, i, 1) = "0" Or Mid(VersionWithoutDot, i, 1) = "1" Or Mid(VersionWithoutDot, i, 1) = "2" Or Mid(VersionWithoutDot, i, 1) = "3" Or Mid(VersionWithoutDot, i, 1) = "4" Or Mid(VersionWithoutDot, i, 1) = "5" Or Mid(VersionWithoutDot, i, 1) = "6" Or Mid(VersionWithoutDot, i, 1) = "7" Or Mid(VersionWithoutDot, i, 1) = "8" Or Mid(VersionWithoutDot, i, 1) = "9" Then
                NUMBER = NUMBER + Mid(VersionWithoutDot, i, 1)
            Else
                ALPHA = ALPHA + Mid(VersionWithoutDot, i, 1)
            End If
        Next

        NUMBER = Microsoft.VisualBasic.Right("000000" + CStr(Val(NUMBER) + 1), Len(NUMBER))
        VersionWithoutDot = ALPHA + NUMBER

        ' A version with no minor part gains "01", so "V1" becomes "V1.01".
        If VAlphaCharMinor = "" Then VersionWithoutDot = "01"
        VAlphaCharMinor = VersionWithoutDot

        VAlphaCharSub = Right("000000", Len(VAlphaCharSub))
        txtVersion.Text = ""
        If VAlphaCharMajor <> "" Then txtVersion.Text = VAlphaCharMajor

        If VAlphaCharMinor <> "" Then
            If txtVersion.Text <> "" Then txtVersion.Text = txtVersion.Text + "."
            txtVersion.Text = txtVersion.Text + VAlphaCharMinor
        End If

        If VAlphaCharSub <> "" Then
            If txtVersion.Text <> "" Then txtVersion.Text = txtVersion.Text + "."
            txtVersion.Text = txtVersion.Text + VAlphaCharSub
        End If
    End Sub

    ''' <summary>
    ''' Uses the same parsing on the sub part, keeping major and minor, so "V1.05.3" becomes
    ''' "V1.05.4" and "V1.05" becomes "V1.05.01". An empty box starts at "V0.00.01".
    ''' </summary>
    Protected Sub btnSub_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSub.Click
        Dim i As Int16

        If txtVersion.Text = "" Then txtVersion.Text = "V0.00.01" : Exit Sub

        Dim VAlphaCharMajor As String = ""
        Dim VAlphaCharMinor As String = ""
        Dim VAlphaCharSub As String = ""
        Dim ALPHA As String
        Dim NUMBER As String
        Dim AlphaSwitch As Int16 = 1
        Dim VersionWithoutDot As String

        For i = 1 To Len(txtVersion.Text)
            If Mid(txtVersion.Text, i, 1) = "." Then
                AlphaSwitch = AlphaSwitch + 1
            Else
                If AlphaSwitch = 1 Then VAlphaCharMajor = VAlphaCharMajor + Mid(txtVersion.Text, i, 1)
                If AlphaSwitch = 2 Then VAlphaCharMinor = VAlphaCharMinor + Mid(txtVersion.Text, i, 1)
                If AlphaSwitch = 3 Then VAlphaCharSub = VAlphaCharSub + Mid(txtVersion.Text, i, 1)
            End If
        Next

        VersionWithoutDot = VAlphaCharSub
        ALPHA = ""
        NUMBER = ""

        For i = 1 To Len(VersionWithoutDot)
            If Mid(VersionWithoutDot, i, 1) = "0" Or Mid(VersionWithoutDot, i, 1) = "1" Or Mid(VersionWithoutDot, i, 1) = "2" Or Mid(VersionWithoutDot, i, 1) = "3" Or Mid(VersionWithoutDot, i, 1) = "4" Or Mid(VersionWithoutDot, i, 1) = "5" Or Mid(VersionWithoutDot, i, 1) = "6" Or Mid(VersionWithoutDot, i, 1) = "7" Or Mid(VersionWithoutDot, i, 1) = "8" Or Mid(VersionWithoutDot, i, 1) = "9" Then
                NUMBER = NUMBER + Mid(VersionWithoutDot, i, 1)
            Else
                ALPHA = ALPHA + Mid(VersionWithoutDot, i, 1)
            End If
        Next

        NUMBER = Microsoft.VisualBasic.Right("000000" + CStr(Val(NUMBER) + 1), Len(NUMBER))
        VersionWithoutDot = ALPHA + NUMBER
        ' When there is no minor part either, the new sub part follows the major directly, so "V1"
        ' becomes "V1.01".
        If VAlphaCharSub = "" Then VersionWithoutDot = "01"
        VAlphaCharSub = VersionWithoutDot

        txtVersion.Text = ""

        If VAlphaCharMajor <> "" Then txtVersion.Text = VAlphaCharMajor

        If VAlphaCharMinor <> "" Then
            If txtVersion.Text <> "" Then txtVersion.Text = txtVersion.Text + "."
            txtVersion.Text = txtVersion.Text + VAlphaCharMinor
        End If

        If VAlphaCharSub <> "" Then
            If txtVersion.Text <> "" Then txtVersion.Text = txtVersion.Text + "."
            txtVersion.Text = txtVersion.Text + VAlphaCharSub
        End If
    End Sub

    Protected Sub drpDocumentType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpDocumentType.SelectedIndexChanged

    End Sub
End Class
