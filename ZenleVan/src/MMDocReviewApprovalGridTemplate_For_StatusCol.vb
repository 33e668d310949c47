' Shows a grid row's status as a hyperlink. InstantiateIn adds an empty link to each row and hooks
' its DataBinding event. When the grid binds that row, BindStatusColData fills in the text and,
' for one status, a target page. The handler reaches the bound row through the link's naming
' container, so it needs a DataGrid whose items expose a Row, as a DataRowView does.
Imports System.web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports system.drawing

Imports MM_CommonFunctions

Public Class MMDocReviewApprovalGridTemplate_For_StatusCol
    Implements ITemplate

#Region "Public Field"

    Private hylnkStatus As HyperLink

#End Region

#Region "Constructor"
    Public Sub New()
        '/////////////////////////////////////////////////////
        '//Handling constructor with no parameter.
        '/////////////////////////////////////////////////////
    End Sub


#End Region


#Region "Functions"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Method Name:	Public Sub InstantiateIn(ByVal container As Control) 
    ''' </summary>
    ''' <param name="container"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn

        hylnkStatus = New HyperLink
        hylnkStatus.ID = "hylnkStatus"
        hylnkStatus.CssClass = "gText"
        AddHandler hylnkStatus.DataBinding, AddressOf BindStatusColData
        container.Controls.Add(hylnkStatus)

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Method Name:	Public Sub BindStatusColData(ByVal Sender As Object, ByVal e As EventArgs) 
    ''' </summary>
    ''' <param name="Sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub BindStatusColData(ByVal Sender As Object, ByVal e As EventArgs)
        Dim hylnkStatus As HyperLink
        Dim DG As DataGridItem
        hylnkStatus = CType(Sender, HyperLink)
        DG = CType(hylnkStatus.NamingContainer, DataGridItem)
        ' Column 6 is checked by position while the text comes from STATUS by name, so the
        ' source's column order matters. A null there leaves the link with empty text.
        If Not IsDBNull(DG.DataItem.Row.ItemArray(6)) Then
            hylnkStatus.Text = DataBinder.Eval(DG.DataItem, "STATUS")

            ' Only the exact text "Comments Returned" gets a target. For example, a row whose
            ' first column holds 42 links to DocumentRejectionApproval.aspx?DOC_NO=42&MODE_TYPE=C.
            ' Any other status renders with no URL.
            If DG.DataItem.Row.ItemArray(6).ToString = "Comments Returned" Then
                hylnkStatus.NavigateUrl = "../Document/DocumentRejectionApproval.aspx?DOC_NO=" & DG.DataItem.Row.ItemArray(0) & "&MODE_TYPE=C"
            End If
        Else
            hylnkStatus.Text = ""
        End If
    End Sub
#End Region


End Class
