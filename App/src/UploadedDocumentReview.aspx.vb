Imports MM_Document
Imports System.Configuration
''' <summary>
''' Shows a document's uploaded review copies in a grid, selected by the DOC_NO, USER_ID and VERSION
''' request parameters. Each load reads the provider and connection string from app settings and
''' builds a Document object; only the first request checks the viewer and binds the grid. Any
''' unhandled page error redirects to a shared exception page.
''' </summary>
Public Class Document_UploadedDocumentReview
    Inherits System.Web.UI.Page

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents lblWindowTitle As System.Web.UI.WebControls.Label
    Protected WithEvents GrdDocReviewBlob As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnCancle As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Private objDocument As Document

    Private Provider As String
    Private Connection As String

    Protected Overloads Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error 'system error or unhandled error handle by this method
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim intDocNo As Integer
        Dim strUserID As String = ""
        Dim strVersion As String = ""
        Dim DtReviewdata As DataTable

        Provider = ConfigurationManager.AppSettings("Provider")
        Connection = ConfigurationManager.AppSettings("ConnectionString")

        objDocument = New Document(Provider, Connection)

        If Request.Params.Count > 0 Then
            ' Implicit conversion to Integer throws on a non-numeric DOC_NO, and Page_Error then
            ' redirects.
            intDocNo = Request.Params("DOC_NO")
            strUserID = Request.Params("USER_ID")
            strVersion = Request.Params("VERSION")
        End If
        If IsPostBack = False Then
            ' A reviewer sees his own copy; the one who sent the document for review (DOC_STATUS_BY) sees every reviewer's.
            Dim DocumentDT As DataTable = objDocument.GetDocumentDetailForDoc(intDocNo)
            ' The grid stays unbound unless the viewer matches USER_ID or the first row's
            ' DOC_STATUS_BY; with no document row, only the USER_ID match lets the page continue.
            If strUserID <> User.Identity.Name AndAlso (DocumentDT.Rows.Count = 0 OrElse DocumentDT.Rows(0).Item("DOC_STATUS_BY").ToString <> User.Identity.Name) Then Exit Sub
            DtReviewdata = objDocument.SELECT_DOC_REVIEW_BLOB(intDocNo, strVersion, strUserID)
            If DtReviewdata IsNot Nothing AndAlso DtReviewdata.Rows.Count > 0 Then
                GrdDocReviewBlob.DataSource = DtReviewdata
                GrdDocReviewBlob.DataBind()
            End If

        End If

    End Sub
End Class
