' On the first load only, the control builds its node, document, table and user data objects from
' the configured provider and connection string. It then passes the user's node, document and
' table counts, plus the user's favourites, to a favourite-tree builder that fills FavouriteTree.
Imports System.Web.UI.WebControls
Imports BrateZo
Imports MM_Document
Imports MM_User
Imports System.Configuration
Imports MM_Nodes
Imports ZenleVan

Partial Public Class favourites
    Inherits System.Web.UI.UserControl

    Private UserID As Integer
    Dim oDocs As MM_Document.Document
    Dim oTables As BrateZo.PseudoTables
    Dim oUser As MM_User.User
    Dim oNodes As MM_Nodes.Nodes
    Dim provider As String
    Dim constr As String


    Dim Child As New TreeNode
    Dim parent_ As New TreeNode
    Dim Nparent_ As New TreeNode
    Dim TN_ As TreeNode
    Dim FavouriteTreeControl As ZenleVan.MMFavouriteTree
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub
    Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' All setup happens on the first request only, so on postbacks none of these fields are
        ' assigned.
        If (Not (Page.IsPostBack)) Then


            ' The identity name is converted implicitly to Integer, so it must be numeric.
            UserID = Page.User.Identity.Name
            provider = ConfigurationManager.AppSettings("Provider")
            constr = ConfigurationManager.AppSettings("ConnectionString")
            oNodes = New MM_Nodes.Nodes(provider, constr)


            oDocs = New MM_Document.Document(provider, constr)
            oTables = New BrateZo.PseudoTables(provider, constr)
            oUser = New MM_User.User(provider, constr)


            ' The three per-user counts go into the builder's constructor, and connStr runs before
            ' CreateTree fills FavouriteTree with the favourites list.
            FavouriteTreeControl = New ZenleVan.MMFavouriteTree(oNodes.GetNumberOfUserNodes(UserID), oDocs.GetNumberOfUserDocuments(UserID), oTables.GetNumberOfUserTables(UserID))
            FavouriteTreeControl.connStr(UserID, provider, constr)
            FavouriteTreeControl.CreateTree(FavouriteTree, oUser.GetAllUserFavourites(UserID))
        End If
    End Sub

End Class
