Option Explicit On

Imports System
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports MM_Document
Imports Microsoft.VisualBasic
Imports MM_CommonFunctions
Imports MM_AUDIT


Partial Class Document_DocumentTempalteDownload
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Provider and Connection come from appSettings in Page_Load. Every helper uses them to build
    ''' a new Document or CommonFunctions object.
    ''' </summary>
    Dim Provider As String
    Dim Connection As String
    ''' <summary>
    ''' TemplateName and Template carry the result from the Get* helpers back to Page_Load. When the
    ''' name is empty, a branch skips its download.
    ''' </summary>
    Dim TemplateName As String = ""
    Dim Template As Byte()
    Dim DocVersion As String = ""
    Dim AuditDocumentDT As DataTable
    Dim objDocument As Document
    Private oAudit As Audit
    Dim objCommFunction As CommonFunctions


    ''' <summary>
    ''' Each query-string flag selects an independent If block. Each block loads one blob into
    ''' Template/TemplateName, streams it through FileDownLoad and, in some cases, writes an audit
    ''' row. More than one block can run in a request, except the DocPropDownload/MyDocHomePage
    ''' block, which ends with Exit Sub.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        Dim resultx As Integer

        Dim CallerPage As String
        Dim UserID As Integer = 0
        ' The signed-in identity name must be numeric. If it is not, CInt throws, and Page_Error
        ' redirects the request.
        UserID = CInt(Page.User.Identity.Name)
        Connection = ConfigurationManager.AppSettings("ConnectionString")
        Provider = ConfigurationManager.AppSettings("Provider")
        Dim RecordID As Integer = 0

        objDocument = New Document(Provider, Connection)
        objCommFunction = New CommonFunctions(Provider, Connection)
        oAudit = New Audit(Provider, Connection)


        If Request.QueryString("DOCPROPDOCHIST") IsNot Nothing AndAlso Request.QueryString("DOCPROPDOCHIST") = "Y" Then

            GetDocumentBlobForDocHistory(CInt(Request.QueryString("DOC_NO")), Request.QueryString("VERSION"))

            If TemplateName.Length > 0 Then

                ' The file name is built as in this example: TemplateName "C:\docs\report.doc"
                ' gives LastIndexOf("\") = 7, and Mid(…, 9) gives "report.doc", so VERSION "2"
                ' yields "2-report.doc". With no backslash, the index is -1, Mid starts at 1, and
                ' the whole name is kept.
                FileDownLoad(objCommFunction.GetMIMEType(Right(TemplateName, 3)), Request.QueryString("VERSION").ToString + "-" + Mid(TemplateName, TemplateName.LastIndexOf("\") + 2), Template, 3000)

                AuditDocumentDT = objDocument.GetDocumentDetailForDoc(CInt(Request.QueryString("DOC_NO")))

                ' The audit text reads DOC_REF from the first detail row, so this step relies on
                ' GetDocumentDetailForDoc returning at least one row.
                RecordID = oAudit.INSERT_AUDIT(UserID, Now(), "D", Request.QueryString("DOC_NO"), "Document " & Request.QueryString("DOC_NO") & " (Ref: " & AuditDocumentDT.Rows(0).Item("DOC_REF").ToString & ") - Histical version " & Request.QueryString("VERSION") + " read or downloaded.", "", "", Request.QueryString("VERSION"), "V")

            End If

        End If


        If Request.QueryString("TemplateDownload") IsNot Nothing AndAlso Request.QueryString("TemplateDownload") = "Y" Then

            ' NodeNum and DocClass must both be present before the template lookup runs.
            If Not Request.QueryString("NodeNum") Is Nothing And Not Request.QueryString("DocClass") Is Nothing And Not Request.QueryString("TemplateDownload") Is Nothing Then
                GetDocumentTemplate(CInt(Request.QueryString("NodeNum")), Request.QueryString("DocClass"))
                If TemplateName.Length > 0 Then
                    ' The download name is the caller-supplied FileName plus the last four
                    ' characters of the stored name. For example, "Policy" and "tpl.doc" give
                    ' "Policy.doc".
                    FileDownLoad(objCommFunction.GetMIMEType(Right(TemplateName, 3)), Request.QueryString("FileName").ToString & Right(TemplateName, 4), Template, 3000)
                End If
            End If
        End If

        ' This block serves DocPropDownload or MyDocHomePage requests. It tests Template rather
        ' than TemplateName, and Exit Sub stops every later block from running.
        If Not Request.QueryString("DOC_NO") And (Not Request.QueryString("DocPropDownload") Is Nothing Or Not Request.QueryString("MyDocHomePage") Is Nothing) Then
            resultx = CInt(Request.QueryString("DOC_NO").ToString)
            GetDocumentFileData(CInt(Request.QueryString("DOC_NO")))
            If Template IsNot Nothing Then


                FileDownLoad(objCommFunction.GetMIMEType(Right(TemplateName, 3)), Mid(TemplateName, TemplateName.LastIndexOf("\") + 2), Template, 1000)
                AuditDocumentDT = objDocument.GetDocumentDetailForDoc(CInt(Request.QueryString("DOC_NO")))
                ' The version recorded here comes from the document detail row, not from the query
                ' string.
                RecordID = oAudit.INSERT_AUDIT(UserID, Now(), "D", Request.QueryString("DOC_NO"), "Document " & Request.QueryString("DOC_NO") & " (Ref: " & AuditDocumentDT.Rows(0).Item("DOC_REF").ToString & ") version " & AuditDocumentDT.Rows(0).Item("VERSION").ToString & " read or downloaded.", "", "", AuditDocumentDT.Rows(0).Item("VERSION").ToString, "V")
                Exit Sub

            End If
        End If

        ''------------- Download documents for Document Review process based on user selected versions....
        If Not Request.QueryString("DOC_NO") And Not Request.QueryString("DownloadFor") Is Nothing Then
            ' GetDocumentReviewBlobData returns without setting anything when the access check
            ' fails. TemplateName then stays empty, and the block below sends nothing.
            GetDocumentReviewBlobData(CInt(Request.QueryString("DOC_NO")), Request.QueryString("VERSION"), Request.QueryString("USER_ID"))
            If TemplateName.Length > 0 Then
                FileDownLoad(objCommFunction.GetMIMEType(Right(TemplateName, 3)), Mid(TemplateName, TemplateName.LastIndexOf("\") + 2), Template, 1000)
                AuditDocumentDT = objDocument.GetDocumentDetailForDoc(CInt(Request.QueryString("DOC_NO")))
                RecordID = oAudit.INSERT_AUDIT(UserID, Now(), "D", Request.QueryString("DOC_NO"), "Document " & Request.QueryString("DOC_NO") & " (Ref: " & AuditDocumentDT.Rows(0).Item("DOC_REF").ToString & ") - version " & Request.QueryString("VERSION") & " read or downloaded as part of document review/approval.", "", "", Request.QueryString("VERSION"), "V")
            End If
        End If
        If Not Request.QueryString("DOC_NO") And Not Request.QueryString("DOC_CHECK_OUT") Is Nothing Then
            CallerPage = ""
            If Not IsNothing(Request.QueryString("CallerPage")) Then
                CallerPage = Request.QueryString("CallerPage")
            End If
            GetDocumentFileData(CInt(Request.QueryString("DOC_NO")))
            If TemplateName.Length > 0 Then

                ' The document is marked "O" for the current user before the file is sent. A
                ' return of -1 throws, so nothing is downloaded or audited, and Page_Error
                ' redirects.
                If objDocument.UpdateMMDocumentForCheckOut(CInt(Request.QueryString("DOC_NO")), "O", Page.User.Identity.Name, Now()) = -1 Then
                    Throw New InvalidOperationException("Error while processing your request for Check Out Process...")
                    Exit Sub
                Else

                    FileDownLoad(objCommFunction.GetMIMEType(Right(TemplateName, 3)), Mid(TemplateName, TemplateName.LastIndexOf("\") + 2), Template, 1000)
                    AuditDocumentDT = objDocument.GetDocumentDetailForDoc(CInt(Request.QueryString("DOC_NO")))
                    ' This audit uses action code "A", while the plain read and download paths use
                    ' "V".
                    RecordID = oAudit.INSERT_AUDIT(UserID, Now(), "D", Request.QueryString("DOC_NO"), "Document " & Request.QueryString("DOC_NO") & " (Ref: " & AuditDocumentDT.Rows(0).Item("DOC_REF").ToString & ") - version " & AuditDocumentDT.Rows(0).Item("VERSION").ToString & " downloaded and checked out for amendment.", "", "", AuditDocumentDT.Rows(0).Item("VERSION").ToString, "A")


                    If CallerPage = "Home" Then
                        Try


                        Catch ex As Exception

                        End Try
                    ElseIf CallerPage = "DocProp" Then

                    End If
                End If
            End If
        End If

        If Not Request.QueryString("DOC_NO") And Not Request.QueryString("DownloadForDocReview") Is Nothing Then

            GetDocumentFileData(CInt(Request.QueryString("DOC_NO")))
            If TemplateName.Length > 0 Then

                FileDownLoad(objCommFunction.GetMIMEType(Right(TemplateName, 3)), Mid(TemplateName, TemplateName.LastIndexOf("\") + 2), Template, 1000)
                ' The reference and version in this audit text come from the query string, not
                ' from the database.
                RecordID = oAudit.INSERT_AUDIT(UserID, Now(), "D", Request.QueryString("DOC_NO"), "Document " & Request.QueryString("DOC_NO") & " (Ref: " & Request.QueryString("DOC_REF") & ") - version " & Request.QueryString("VERSION") & " read or downloaded as part of document review/approval.", "", "", Request.QueryString("VERSION"), "V")


            End If

        End If

        ' The DOCDATA and NodalDOC blocks only stream the file and write no audit row.
        If Not Request.QueryString("DOC_NO") And Not Request.QueryString("DOCDATA") Is Nothing Then
            GetDocumentFileData(CInt(Request.QueryString("DOC_NO")))
            If TemplateName.Length > 0 Then
                FileDownLoad(objCommFunction.GetMIMEType(Right(TemplateName, 3)), Mid(TemplateName, TemplateName.LastIndexOf("\") + 2), Template, 1000)
            End If
        End If

        If Not Request.QueryString("DOC_NO") And Not Request.QueryString("NodalDOC") Is Nothing Then
            GetDocumentFileData(CInt(Request.QueryString("DOC_NO")))
            If TemplateName.Length > 0 Then
                FileDownLoad(objCommFunction.GetMIMEType(Right(TemplateName, 3)), Mid(TemplateName, TemplateName.LastIndexOf("\") + 2), Template, 1000)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Only the first row of the node/class lookup is used. A null TEMPLATE_NAME leaves both fields
    ''' unchanged, so the caller's length check skips the download.
    ''' </summary>
    Private Sub GetDocumentTemplate(ByVal NodeNum As Integer, ByVal DocClass As String)


        objDocument = New Document(Provider, Connection)
        objCommFunction = New CommonFunctions(Provider, Connection)
        Dim dt As DataTable = objDocument.DCT_GetNodeClassForNode(NodeNum, DocClass)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                If IsDBNull(dt.Rows(0).Item("TEMPLATE_NAME")) = False Then
                    TemplateName = dt.Rows(0).Item("TEMPLATE_NAME").ToString
                    Template = dt.Rows(0).Item("TEMPLATE")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The file name is rewritten, headers are set, and then the response takes one of two paths.
    ''' XML is re-serialised through a temp file; all other data is written as raw bytes.
    ''' </summary>
    Private Sub FileDownLoad(ByVal MimeType As String, ByVal FileName As String, ByVal FileData As Byte(), Optional ByVal ScriptTimeOut As Int16 = 1000)
        Dim tempfilename As String = ""
        Try
            Dim ext As String = ""
            Dim strname As String = ""
            ' Dots before the extension become dashes. For example, "my.report.v2.doc" gives pos =
            ' 12, ext ".doc" and strname "my-report-v2", so the result is "my-report-v2.doc".
            Dim pos As Integer = FileName.LastIndexOf(".")
            If pos >= 0 Then
                ext = Mid(FileName, pos + 1)
                strname = Mid(FileName, 1, pos)
                strname = strname.Replace(".", "-")
                FileName = strname & ext
            End If

            Server.ScriptTimeout = 50000
            Response.AddHeader("Content-Disposition", "attachment;filename=" & FileName)
            ' XML output is rewritten below, so its byte count changes. Content-Length is
            ' therefore set only after the new bytes exist.
            If Not FileName.Contains(".xml") Then Response.AddHeader("Content-Length", FileData.Length)
            Response.ContentType = MimeType


            If (FileName.Contains(".xml")) Then

                ' The file is written to a temp folder under the application base directory. A
                ' Rnd() prefix separates the files of concurrent requests.
                tempfilename = AppDomain.CurrentDomain.BaseDirectory + "temp\" & Rnd() & FileName
                Dim xmlds As New DataSet()
                ' Loading the bytes into a DataSet and writing them back means the client receives
                ' the DataSet's XML serialisation, not the stored bytes.
                xmlds.ReadXml(New MemoryStream(FileData))
                xmlds.WriteXml(tempfilename)
                Dim fs As FileStream
                Dim MyData() As Byte
                Dim sr As System.IO.StreamReader
                Dim FileContent As String = ""
                MyData = Nothing
                fs = Nothing
                sr = Nothing
                fs = New FileStream(tempfilename, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                FileContent = sr.ReadToEnd()
                sr.Close()
                fs.Close()
                sr = Nothing
                fs = Nothing
                ' The file text is re-encoded as UTF-8, and the length header below is set from
                ' that byte array.
                MyData = System.Text.Encoding.UTF8.GetBytes(FileContent.ToCharArray(), 0, FileContent.Length)
                Response.AddHeader("Content-Length", MyData.Length.ToString())
                Response.OutputStream.Write(MyData, 0, MyData.Length)

                Try
                    ' Response.End ends the request by throwing ThreadAbortException. The empty
                    ' Catch absorbs it, and Finally still deletes the temp file and closes the
                    ' response.
                    Response.End()
                Catch ex As Exception

                Finally
                    If System.IO.File.Exists(tempfilename) Then
                        System.IO.File.Delete(tempfilename)
                    End If

                    Response.Close()
                End Try
            Else

                Response.OutputStream.Write(FileData, 0, FileData.Length)
                Response.Flush()
                ' SuppressContent stops the page's own markup from being appended after the file
                ' bytes.
                Response.SuppressContent = True


            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' When the blob query returns rows, Template is set from the first DOC_BLOB. With zero rows it
    ''' becomes Nothing. A Nothing table leaves Template as it was.
    ''' </summary>
    Public Sub GetDocumentFileData(ByVal Doc_No As Integer)
        Dim dt As DataTable
        objDocument = New Document(Provider, Connection)
        objCommFunction = New CommonFunctions(Provider, Connection)


        TemplateName = objDocument.GetSubmittedFileName(Doc_No)         ' We are storing submission file name (including path) in attach file.


        dt = objDocument.GET_DOC_BLOB(Doc_No)
        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then

                Template = CType(dt.Rows(0).Item("DOC_BLOB"), Byte())
            Else
                Template = Nothing
            End If
        End If



    End Sub
    ''' <summary>
    ''' Any unhandled error on this page, including a failed check-out, sends the browser to the
    ''' shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
    Private Sub GetDocumentReviewBlobData(ByVal DOC_NO As Integer, ByVal VERSION As String, ByVal USER_ID As String)

        Dim dt As DataTable
        objDocument = New Document(Provider, Connection)
        ' A reviewer's copy goes to that reviewer and to the one who sent the document for review (DOC_STATUS_BY).
        dt = objDocument.GetDocumentDetailForDoc(DOC_NO)
        ' When this check fails, Template and TemplateName keep their prior values, so the
        ' caller's TemplateName test sends nothing.
        If USER_ID <> User.Identity.Name AndAlso (dt.Rows.Count = 0 OrElse dt.Rows(0).Item("DOC_STATUS_BY").ToString <> User.Identity.Name) Then Exit Sub
        dt = objDocument.SELECT_DOC_REVIEW_BLOB(DOC_NO, VERSION, USER_ID)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Template = CType(dt.Rows(0).Item("DOC_BLOB"), Byte())
                ' The download name here comes from BLOB_NAME in the review table, not from the
                ' submitted file name.
                TemplateName = dt.Rows(0).Item("BLOB_NAME")
            End If
        End If

    End Sub

    Private Sub GetDocumentBlobForDocHistory(ByVal DOC_NO As Integer, ByVal VERSION As String)

        Dim dt As DataTable
        objDocument = New Document(Provider, Connection)
        dt = objDocument.SELECT_DOCHIST_FOR_DOC_VERSION(DOC_NO, VERSION)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                Template = CType(dt.Rows(0).Item("DOC_BLOB"), Byte())
                ' A null SUBMISSION_URL becomes an empty name, so the history branch in Page_Load
                ' skips both the download and the audit.
                TemplateName = CType(IIf(IsDBNull(dt.Rows(0).Item("SUBMISSION_URL")) = False, dt.Rows(0).Item("SUBMISSION_URL").ToString.Trim, ""), String)
            End If
        End If

    End Sub


    Protected Sub Page_LoadComplete(sender As Object, e As EventArgs) Handles Me.LoadComplete

    End Sub
End Class
