' Lists the document classes of one table, chosen by the TABLENO query value, in a grid. On the
' first request Page_Load builds the data helpers from the ConnectionString and Provider settings,
' shows the table number with its description, and fills the grid. As each row is created, its
' fourth column's flag is shown as Yes or No. Both buttons redirect while carrying TABLENO, and
' unhandled errors go to the shared exception page.
Imports BrateZo
Imports MM_Searches
Imports System.Configuration
Imports System.Web.UI.WebControls

Public Class Table_ListDataTableDocClass
    Inherits System.Web.UI.Page

    Protected WithEvents lblDataTableDocClass As Label
    Protected WithEvents lblNoDataTableDocClass As Label
    Protected WithEvents GrdDataTableDocClass As DataGrid
    Protected WithEvents btnNewDocumentClass As Button
    Protected WithEvents btnCancel As Button

#Region "Private Variables"

    Private Connection As String
    Private Provider As String
    Private TableNo As String
    Private ObjPseudoTable As PseudoTables
    Private ObjSearch As Search

#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        ObjPseudoTable = New PseudoTables(Provider, Connection)
        ObjSearch = New Search(Provider, Connection)

        If Not IsPostBack Then

            ' A missing TABLENO fails here, and a non-numeric one fails in CInt below; either
            ' error reaches Page_Error.
            TableNo = Request.QueryString.Get("TABLENO").ToString()
            ' The label text is HTML-encoded because it mixes query-string input with a stored
            ' description.
            lblDataTableDocClass.Text = Server.HtmlEncode(TableNo + " - " + ObjPseudoTable.GetTableDescription(CInt(TableNo)))

            LoadDataTableDocClassGrid()

        End If
    End Sub

    Private Sub LoadDataTableDocClassGrid()
        Dim DtTableDocClass As DataTable
        Dim ExpObj As Exception

        DtTableDocClass = Nothing
        Try
            DtTableDocClass = ObjPseudoTable.SEL_MMTABLEDOCCLASS_ALL(TableNo)
            SharedValues.SharedTableDocClass = ObjSearch.GetSerchTab(DtTableDocClass)
            ' When the table call returns Nothing, the grid stays unbound and the no-data label is
            ' shown instead.
            If Not IsNothing(DtTableDocClass) Then
                GrdDataTableDocClass.DataSource = DtTableDocClass
                GrdDataTableDocClass.DataBind()
            Else
                lblNoDataTableDocClass.Visible = True
            End If

        Catch ExpObj
            ' The exception is rethrown unchanged, so Page_Error handles the redirect.
            Throw
        Finally

        End Try
    End Sub

    Protected Sub Page_Error(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub GrdDataTableDocClass_ItemCreated(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles GrdDataTableDocClass.ItemCreated
        ' DataSource is set only while this page binds the grid, so items rebuilt from view state
        ' on postback are skipped.
        If Not IsNothing(DirectCast(sender, DataGrid).DataSource) Then
            If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
                ' A "Y" becomes "Yes", any other non-null value becomes "No", and DBNull is left
                ' as is.
                If Not IsDBNull(e.Item.DataItem(3)) Then
                    If e.Item.DataItem(3).ToString() = "Y" Then
                        e.Item.DataItem(3) = "Yes"
                    Else
                        e.Item.DataItem(3) = "No"
                    End If
                End If
            End If
        End If
    End Sub


    Protected Sub btnNewDocumentClass_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewDocumentClass.Click
        Response.Redirect("AddDataTableDocClass.aspx?TABLENO=" + Request.QueryString.Get("TABLENO").ToString())
    End Sub

    Protected Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel passes TABLENO onward under the name RefNo.
        Response.Redirect("AddNewTableDefinition.aspx?RefNo=" + Request.QueryString.Get("TABLENO").ToString())
    End Sub

End Class
