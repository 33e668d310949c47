' Shows the logged-in user's nodes in a drag-and-drop structure control, with a dropdown that
' filters it by node type. On first load, and again whenever StructureFilter runs, the page
' fetches three tables for the user (base nodes of zeroth depth, child nodes and sibling nodes),
' hands them to the control and binds it. Drops made in the browser come back through the AjaxPro
' methods, which turn the client's "NodeN" ids into numbers and pass them to the Nodes data layer.
' Any unhandled page error sends the user to a shared exception page.
Imports MM_Nodes
Imports MM_CommonFunctions
Imports System.Web.UI
Imports ZenleVan
Imports System.Web.UI.WebControls
Imports System.Data

Public Class Nodes_DDNode
    Inherits System.Web.UI.Page
    Protected WithEvents drpNodeType As DropDownList
    Protected WithEvents NodeStructure As NodeControl.NodesDragNDrop
    Private ONodes As Nodes
    Private OCommonFunction As CommonFunctions
    Private CTable As DataTable
    Private PTable As DataTable
    Private STable As DataTable

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registered on every request, postbacks included, so that the client script can call the
        ' AjaxMethod members below.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Nodes_DDNode))
        If (Page.IsPostBack = False) Then
            ONodes = New Nodes(Connection.Provider, Connection.Strings)
            OCommonFunction = New CommonFunctions(Connection.Provider, Connection.Strings)
            ' Passing Nothing as the type argument means no type filter, the same as choosing
            ' "All" in StructureFilter.
            CTable = OCommonFunction.SELECT_CHILDNODES_OF_BASE(User.Identity.Name, Nothing)
            PTable = OCommonFunction.SELECT_BASE_NODES_OF_ZEROTH_DEPTH(User.Identity.Name, Nothing)
            STable = OCommonFunction.SELECT_SIBLING_NODES(User.Identity.Name, Nothing)
            With NodeStructure
                .BaseTable = PTable
                .ChildTable = CTable
                .SiblingTable = STable
                ' The starting node comes from the "Nodeid" query string value, so filtering keeps
                ' the same starting point.
                .BaseNode = Request.QueryString.Get("Nodeid")

                .Provider = Connection.Provider
                .ConnectionString = Connection.Strings
                .DateTimeFormat = Multilingual.GetShortDatePattern()
                ' These layout values are repeated in StructureFilter, and the two copies must be
                ' kept identical or the structure will change shape after filtering.
                .HeaderLength = 14
                .SynopsisLength = 37
                .Node_Height = 63
                .Node_Width = 180
                .LoggedUser = User.Identity.Name
                .DataBind()

            End With


            FillNodeTypes()
        End If
    End Sub

    Private Sub FillNodeTypes()
        drpNodeType.DataSource = ONodes.GetAllNodeTypes
        drpNodeType.DataTextField = "TYPE_DESC"
        ' Each item displays TYPE_DESC, and its TYPE_CODE value is what StructureFilter passes as
        ' the filter.
        drpNodeType.DataValueField = "TYPE_CODE"
        drpNodeType.DataBind()
    End Sub

#Region "Ajax"


    <AjaxPro.AjaxMethod()> Public Function AjaxChangeParents(ByVal NodeFrom As String, ByVal NodeTo As String) As String
        ' A fresh Nodes object is built here because the ONodes field is set only on the first
        ' page load.
        ONodes = New Nodes(Connection.Provider, Connection.Strings)
        Dim Result As String
        ' A positive count from the existence check makes the method return "NoChange" and skip
        ' the parent change. Otherwise the caller gets DD_CHANGEPARENTS's result as text.
        If ONodes.DD_GetNodeExistanceInStructure(NodeNumberFromId(NodeFrom), NodeNumberFromId(NodeTo)) > 0 Then
            Result = "NoChange"
        Else
            Result = ONodes.DD_CHANGEPARENTS(NodeNumberFromId(NodeFrom), NodeNumberFromId(NodeTo), User.Identity.Name).ToString()
        End If
        Return (Result)
    End Function

    <AjaxPro.AjaxMethod()> Public Sub AjaxAddSibling(ByVal NodeFrom As String, ByVal NodeTo As String)
        ONodes = New Nodes(Connection.Provider, Connection.Strings)
        ONodes.DD_ADDSIBLING(NodeNumberFromId(NodeFrom), NodeNumberFromId(NodeTo), User.Identity.Name)
    End Sub

    <AjaxPro.AjaxMethod()> Public Sub AjaxJoinParents(ByVal NodeFrom As String, ByVal NodeTo As String)
        ONodes = New Nodes(Connection.Provider, Connection.Strings)
        ONodes.DD_JOINPARENTS(NodeNumberFromId(NodeFrom), NodeNumberFromId(NodeTo), User.Identity.Name)
    End Sub

#End Region

    Protected Sub StructureFilter(ByVal sender As Object, ByVal e As System.EventArgs)
        ONodes = New Nodes(Connection.Provider, Connection.Strings)
        OCommonFunction = New CommonFunctions(Connection.Provider, Connection.Strings)
        ' The filter is chosen by the item's display text, so only an item whose text is exactly
        ' "All" removes it.
        If drpNodeType.SelectedItem.Text = "All" Then

            CTable = OCommonFunction.SELECT_CHILDNODES_OF_BASE(User.Identity.Name, Nothing)
            PTable = OCommonFunction.SELECT_BASE_NODES_OF_ZEROTH_DEPTH(User.Identity.Name, Nothing)
            STable = OCommonFunction.SELECT_SIBLING_NODES(User.Identity.Name, Nothing)
        Else
            CTable = OCommonFunction.SELECT_CHILDNODES_OF_BASE(User.Identity.Name, drpNodeType.SelectedValue)
            PTable = OCommonFunction.SELECT_BASE_NODES_OF_ZEROTH_DEPTH(User.Identity.Name, drpNodeType.SelectedValue)
            STable = OCommonFunction.SELECT_SIBLING_NODES(User.Identity.Name, drpNodeType.SelectedValue)

        End If
        With NodeStructure
            .BaseTable = PTable
            .ChildTable = CTable
            .SiblingTable = STable
            .BaseNode = Request.QueryString.Get("Nodeid")

            .Provider = Connection.Provider
            .ConnectionString = Connection.Strings
            .DateTimeFormat = Multilingual.GetShortDatePattern()
            .HeaderLength = 14
            .SynopsisLength = 37
            .Node_Height = 63
            .Node_Width = 180
            .LoggedUser = User.Identity.Name
            .DataBind()

        End With
    End Sub

    Private Function NodeNumberFromId(ByVal NodeString) As Integer
        ' Every "Node" substring is removed before converting, so "Node12" gives 12. A remainder
        ' that is not numeric makes Convert.ToInt32 throw.
        Return Convert.ToInt32(Replace(NodeString, "Node", ""))
    End Function
    Protected Sub Page_Error(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' This catches any unhandled error raised while the page is processing.
        Response.Redirect("../External/Exception.aspx")
    End Sub
End Class
