Imports System.Configuration.ConfigurationManager
Imports MM_Document

Partial Class Document_DocumentHistory
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Document number taken from the DOCNO request parameter; it stays zero when that parameter is
    ''' absent, and the cancel button uses it for its return link.
    ''' </summary>
    Protected DOC_No As Int32
    Dim UserID As Integer
    Dim Connection As String, Provider As String
    Dim oDocument As Document
    ''' <summary>
    ''' Link targets set in GrdDocHist_ItemCreated as each bound grid row is created, so each holds
    ''' the value for the row being built.
    ''' </summary>
    Protected NavigateToDocHist As String = ""
    Protected NavigateToComment As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' CInt on the identity name throws for a non-numeric name, and Page_Error then redirects
        ' to the exception page.
        UserID = CInt(Page.User.Identity.Name)

        Connection = AppSettings("ConnectionString")
        Provider = AppSettings("Provider")
        oDocument = New Document(Provider, Connection)

        ' Without DOCNO nothing is loaded and the grid remains unbound.
        If Request.Params("DOCNO") IsNot Nothing Then
            DOC_No = CInt(Request.Params("DOCNO"))
            LoadDOCHistoryData(DOC_No)
        End If
    End Sub

    ''' <summary>
    ''' Sets the header label only when the description is non-empty, then binds the history rows
    ''' with an added review-comment link text.
    ''' </summary>
    Private Sub LoadDOCHistoryData(ByVal DOC_NO As Int32)
        Dim oDocHistDT As New DataTable
        Dim DocRefAndDescription As String = ""

        oDocument = New Document(Provider, Connection)
        DocRefAndDescription = oDocument.GetDocRefAndDescriptionForDOCHist(DOC_NO)
        If (Len(DocRefAndDescription) > 0) Then
            lblDocRefAndDescription.Text = DocRefAndDescription
        End If

        oDocHistDT = oDocument.GetMMDOCHISTForDocument(DOC_NO)
        If (oDocHistDT IsNot Nothing) AndAlso (oDocHistDT.Rows.Count > 0) Then
            Dim bReviewCommentExists As Boolean
            ' For example, two versions where only the second has review comments get "" and "View
            ' Review Comments" in this column.
            oDocHistDT.Columns.Add("ReviewComment", GetType(System.String))
            Dim i As Integer
            For i = 0 To oDocHistDT.Rows.Count - 1
                bReviewCommentExists = oDocument.SEL_REVIEW_COMMENT(CInt(oDocHistDT.Rows(i).Item("DOC_NO")), CStr(oDocHistDT.Rows(i).Item("Version")))
                If bReviewCommentExists Then
                    oDocHistDT.Rows(i).Item("ReviewComment") = "View Review Comments"
                Else
                    oDocHistDT.Rows(i).Item("ReviewComment") = ""
                End If
            Next
            ' Marks the added column values as unchanged before binding.
            oDocHistDT.AcceptChanges()
            GrdDocHist.DataSource = oDocHistDT
            GrdDocHist.DataBind()
        End If
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Every unhandled page error ends in this redirect.
        Response.Redirect("../External/Exception.aspx")
    End Sub


    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' If DOCNO was never supplied, this yields RefNo=0.
        Response.Redirect("./DocumentProperties.aspx?RefNo=" & DOC_No)
    End Sub

    ''' <summary>
    ''' DataItem is set only while the grid is data-bound, so rows rebuilt on postback skip the
    ''' lookups; item index 0 is the document number and index 1 the version.
    ''' </summary>
    Protected Sub GrdDocHist_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles GrdDocHist.ItemCreated

        Dim DocHistDT As DataTable

        If e.Item.ItemType = ListItemType.AlternatingItem Or _
           e.Item.ItemType = ListItemType.Item Then

            If Not (e.Item.DataItem Is Nothing) Then

                DocHistDT = oDocument.SELECT_DOCHIST_FOR_DOC_VERSION(CInt(e.Item.DataItem(0).ToString), e.Item.DataItem(1).ToString)
                If (DocHistDT IsNot Nothing) Then
                    ' The download link is built only when the stored history record has a
                    ' document blob.
                    If IsDBNull(DocHistDT.Rows(0)("DOC_BLOB")) Then
                        NavigateToDocHist = ""
                    Else
                        NavigateToDocHist = "./DocumentTempalteDownload.aspx?DOC_NO=" & CInt(e.Item.DataItem(0)) & _
                                            "&VERSION=" & e.Item.DataItem(1) & "&DOCPROPDOCHIST=Y"
                    End If
                End If

                ' The comment link depends on the fourth column, the review-comment text added in
                ' LoadDOCHistoryData.
                If e.Item.DataItem(3).ToString <> "" Then
                    NavigateToComment = "DocumentRejectionApproval.aspx?DOC_NO=" & CInt(e.Item.DataItem(0)) & "&Version=" & e.Item.DataItem(1) & "&MODE_TYPE=H"
                End If

            End If
        End If
    End Sub


    Private Function DocHasBlobInDocHistory(ByVal DOC_NO As Int32, ByVal VERSION As String) As Boolean
        Dim oDocHistDT As DataTable = Nothing

        If Not (oDocHistDT Is Nothing) Then
            If Not (oDocHistDT.Rows.Count <= 0) Then
                DocHasBlobInDocHistory = True
            Else
                DocHasBlobInDocHistory = True
            End If
        End If
    End Function
End Class
