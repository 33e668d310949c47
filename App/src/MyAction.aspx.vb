' Handles the node display page. On load it reads the current user and the data settings, shows
' the description that the data layer returns for the Nodal_ID query value, and records that ID in
' session and in a hidden field. On any unhandled error it ends the session and redirects to an
' exception page.
Imports System
Imports System.Configuration
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.HttpRequest
Imports System.Web.HttpResponse
Imports MM_Nodes.Nodes

Public Class FavouritesNodes_MyAction
    Inherits System.Web.UI.Page

    Protected WithEvents sNodeName As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents NodalDisplayArea As Global.ASP.nodal_display_nodes_ascx
    Protected WithEvents hdnNodeID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    Private oNodes As MM_Nodes.Nodes
    Private Nodal_ID As Integer
    Private UserID As Integer
    Private Provider As String
    Private Connection As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Assigns the identity name to an Integer field, so the name must be numeric.
        UserID = Page.User.Identity.Name
        Provider = ConfigurationManager.AppSettings("Provider")
        Connection = ConfigurationManager.AppSettings("ConnectionString")

        ' With Nodal_ID=0 this sets "General", but because "0" is not empty the block below still
        ' runs and replaces that text when the lookup row has a non-null Node_Desc.
        If (Request.QueryString("Nodal_ID") = 0) Then
            Me.sNodeName.InnerText = "General"
        End If

        If Request.QueryString("Nodal_ID") <> "" Then
            Nodal_ID = Request.QueryString("Nodal_ID")
            Session("NodalID") = Request.QueryString("Nodal_ID")
            Me.hdnNodeID.Value = Nodal_ID
            oNodes = New MM_Nodes.Nodes(Provider, Connection)
            Dim oDR As IDataReader
            oDR = oNodes.GetNodalDisplayInformationforNode(Nodal_ID)
            If Not oDR Is Nothing Then
                ' The Finally block closes the reader even when Read or the field access throws.
                Try
                    If oDR.Read() Then
                        If Not IsDBNull(oDR("Node_Desc")) Then
                            Me.sNodeName.InnerText = oDR("Node_Desc").ToString
                        End If
                    End If
                Finally
                    oDR.Close()
                End Try
            End If


        End If
    End Sub

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Ends the session before redirecting, so the next request starts a fresh one.
        Session.Abandon()
        Response.Redirect("~/External/Exception.aspx")
    End Sub
End Class
