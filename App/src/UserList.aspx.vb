' Loads all users on every request and binds them to the grid, or shows a count of 0 and a
' no-users message. Any unhandled page error redirects to an exception page.
Imports System
Imports System.Data
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls
Partial Public Class UserList
    Inherits System.Web.UI.Page


    Private Provider As String
    Private Connection As String
    Private UserCount As String

    Private oUser As MM_User.User
    Private oSearch As MM_Searches.Search

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The settings are read on every request, postbacks included, and both data objects are
        ' built from the same provider and connection string.
        Provider = System.Configuration.ConfigurationManager.AppSettings("Provider")
        Connection = System.Configuration.ConfigurationManager.AppSettings("ConnectionString")
        oUser = New MM_User.User(Provider, Connection)
        oSearch = New MM_Searches.Search(Provider, Connection)

        LoadUserGrid()

    End Sub
    Private Sub LoadUserGrid()

        Dim dsUser As New DataSet

        dsUser = oUser.GetAllLanmetecUsers()

        ' A null dataset and an empty first table give the same result: count "0", message shown,
        ' grid hidden. Tables(0) assumes at least one table exists.
        If dsUser Is Nothing Then
            lblUserCount.Text = "0"
            lblNoUsers.Visible = True
            DgUserList.Visible = False
        ElseIf dsUser.Tables(0).Rows.Count > 0 Then
            ' The label shows the row count as text; for example, 12 rows shows "12".
            lblUserCount.Text = dsUser.Tables(0).Rows.Count.ToString
            DgUserList.DataSource = dsUser.Tables(0)
            DgUserList.DataKeyField = "USER_ID"
            DgUserList.DataBind()
            lblNoUsers.Visible = False
            DgUserList.Visible = True

        Else
            lblUserCount.Text = "0"
            lblNoUsers.Visible = True
            DgUserList.Visible = False
        End If

    End Sub
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' The relative path climbs one folder from the page's folder before going into External.
        Response.Redirect("../External/Exception.aspx")
    End Sub

End Class
