Imports System.Data
Imports MM_User
Imports MM_Searches
Imports MM_Nodes
Imports MM_Document
Imports BrateZo
Imports MM_CommonFunctions
Imports ZenleVan
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Partial Class Controls_Nodes
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' XMLDoc is built from the app settings when the control is created, and NodesIAccess and
    ''' ApplyNodeLevel each replace it with a fresh instance before they use it.
    ''' </summary>
    Dim XMLDoc As New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    Dim UserID As String
    Dim Provider As String
    Dim connection As String
    Dim UserType As String
    Dim NodeListData As DataSet
    Dim XMLDataSource As XmlDataSource
    Dim Dtable As DataTable
    Dim Favouritetable As DataTable
    Dim oDocs As MM_Document.Document
    Dim oTables As BrateZo.PseudoTables
    Dim oUser As MM_User.User
    Dim oNodes As MM_Nodes.Nodes
    Dim oSearch As MM_Searches.Search
    Dim OCommon As MM_CommonFunctions.CommonFunctions
    Dim FavouriteTree As ZenleVan.MMFavouriteTree
    ''' <summary>
    ''' NodeTable is the working list of node IDs and their tree levels that ApplyNodeLevel builds.
    ''' Like every field here, it starts empty on each request.
    ''' </summary>
    Dim NodeTable As New DataTable
    ''' <summary>
    ''' iLevelCtr is shared by every recursive call of Level_Recurssion. It holds the level given to
    ''' the children added by the latest call that found its own node in NodeTable; otherwise it
    ''' keeps the earlier value.
    ''' </summary>
    Dim iLevelCtr As Integer = 0

    ''' <summary>
    ''' Any unhandled error raised in this control sends the user to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        Dim ClientScript As ClientScriptManager = Page.ClientScript
        ' NM=MIN registers the minimize script once per page. NM=MAX leaves for the full node
        ' page.
        If IsNothing(Request.QueryString("NM")) = False Then
            If Request.QueryString("NM").ToString = "MIN" Then
                If Not ClientScript.IsStartupScriptRegistered(Me.GetType(), "MinimizeWindow") Then
                    ClientScript.RegisterStartupScript(Me.GetType(), "MinimizeWindow", "javascript:MinimizeWindow('TDNodes0','TDNodes','TDNodes2');", True)
                End If
            ElseIf Request.QueryString("NM").ToString = "MAX" Then
                Response.Redirect("./FavouritesNodes/MyAction.aspx?FEV=ACTH")
            End If
        End If
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' UserID keeps the identity name as a string and is passed to the data calls unconverted.
        UserID = Page.User.Identity.Name
        Provider = ConfigurationManager.AppSettings("Provider")
        connection = ConfigurationManager.AppSettings("ConnectionString")
        ' Session("UserType") must already be set, because calling ToString on a missing session
        ' value throws.
        UserType = Session("UserType").ToString.ToUpper()

        oNodes = New Nodes(Provider, connection)
        oUser = New User(Provider, connection)
        oDocs = New Document(Provider, connection)
        oTables = New PseudoTables(Provider, connection)
        OCommon = New CommonFunctions(Provider, connection)
        oSearch = New MM_Searches.Search(Provider, connection)

        ' Favourites are loaded before any binding because GrdNodes_ItemCreated reads
        ' Favouritetable for every row it creates.
        Favouritetable = oUser.GetAllUserFavourites(UserID)
        If Not Page.IsPostBack Then
            ' FEV=ACT shows the children of the node given in Nodal_id. Every other request starts
            ' with the nodes the user controls.
            If Request.QueryString("FEV") = "ACT" Then
                LoadNodeChildren(Request.QueryString("Nodal_id"))
            Else
                NodesIControl()
            End If
            LoadNodeTypes()
            ' NTV and NAV preselect the type and access dropdowns, and each is followed by a
            ' rebind so the grid matches the new selection.
            If IsNothing(Request.QueryString("NTV")) = False Then
                drpNodeTypes.SelectedValue = Request.QueryString("NTV").ToString
                BindGrid_ComboSelectIndexChanged()
            End If

            If IsNothing(Request.QueryString("NAV")) = False Then
                drpNodesAccess.SelectedValue = (Request.QueryString("NAV").ToString())
                BindGrid_ComboSelectIndexChanged()
            End If

            ' Level 1 is the default. The handler call rebinds from the current type and access
            ' and then, because 1 is not 0, trims the list by level, so the bindings above are
            ' replaced.
            drpNodeLevel.SelectedValue = 1
            drpNodesAccess_SelectedIndexChanged(Nothing, Nothing)
            ' NLV overrides the level. A value of 0 keeps the unfiltered grid that the handler
            ' call just bound.
            If IsNothing(Request.QueryString("NLV")) = False Then
                drpNodeLevel.SelectedValue = Request.QueryString("NLV").ToString()
                If CInt(drpNodeLevel.SelectedValue) <> 0 Then
                    ApplyNodeLevel(drpNodeLevel.SelectedValue)
                End If
            End If
        Else
            ' On postback the grid is rebound from the posted dropdown values before the change
            ' and click handlers run. Those handlers rebind again where they need to.
            BindGrid_ComboSelectIndexChanged()
        End If
        ' DataSource holds whatever table the last bind in this request assigned; after a level
        ' filter it is the filtered copy.
        SharedValues.SharedSearchNode = oSearch.GetSerchItem(GrdNodes.DataSource)
        ' NTV and NAV let the full page open with the same type and access. The level choice is
        ' not carried.
        MaxbtnLink.HRef = "../FavouritesNodes/MyAction.aspx?FEV=ACTH&NTV=" + drpNodeTypes.SelectedItem.Value + "&NAV=" + drpNodesAccess.SelectedItem.Value
    End Sub

    Private Sub LoadNodeTypes()
        drpNodeTypes.DataSource = oNodes.GetAllNodeTypes()
        drpNodeTypes.DataTextField = "TYPE_DESC"
        drpNodeTypes.DataValueField = "TYPE_CODE" 'NEED TO PASS THE TYPE CODE
        drpNodeTypes.DataBind()
        ' "0" stands for all node types in BindGrid_ComboSelectIndexChanged.
        drpNodeTypes.SelectedValue = "0"
    End Sub

    ''' <summary>
    ''' The Nodal_id query string is converted to Integer on the way in, so a non-numeric value
    ''' throws.
    ''' </summary>
    Private Sub LoadNodeChildren(ByVal nodid As Integer)
        Dtable = oNodes.GetNodeChildren(nodid)
        GrdNodes.DataSource = Dtable
        GrdNodes.DataBind()
        GridVisibility(Dtable)
    End Sub

    ''' <summary>
    ''' Repeating the FEV=ACT check means a rebind from a handler keeps showing the node's children
    ''' instead of switching to the controlled list.
    ''' </summary>
    Private Sub NodesIControl()
        If Request.QueryString("FEV") = "ACT" Then
            LoadNodeChildren(Request.QueryString("Nodal_id"))
        Else
            Dtable = oNodes.GetAllNodeThatIControl(UserID).Tables(0)
            GrdNodes.DataSource = Dtable
            GrdNodes.DataBind()
            GridVisibility(Dtable)
        End If
    End Sub

    ''' <summary>
    ''' The user is read from Session("UserID") here, and Nothing is passed where the typed overload
    ''' passes the type code.
    ''' </summary>
    Private Sub NodesIAccess()
        XMLDoc = New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        Dtable = XMLDoc.XMLGridDataString(Session("UserID"), Nothing)
        GrdNodes.DataSource = Dtable
        GrdNodes.DataBind()
        GridVisibility(Dtable)
    End Sub

    ''' <summary>
    ''' Every binding path ends here. The grid and the no-nodes label are never both visible, and an
    ''' empty table hides the grid.
    ''' </summary>
    Private Sub GridVisibility(ByVal DTable As DataTable)
        If DTable.Rows.Count > 0 Then
            GrdNodes.Visible = True
            lblNoNodes.Visible = False
        Else
            GrdNodes.Visible = False
            lblNoNodes.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Typed counterpart of the controlled-nodes list, used when a node type other than "0" is
    ''' chosen.
    ''' </summary>
    Private Sub LoadNodesList(ByVal TypeCode As String)
        Dtable = oNodes.GetAllNodeThatIControlType(UserID, TypeCode).Tables(0)
        GrdNodes.DataSource = Dtable
        GrdNodes.DataBind()
        GridVisibility(Dtable)
    End Sub

    Private Sub NodesIAccess(ByVal TypeCode As String)
        XMLDoc = New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        Dtable = XMLDoc.XMLGridDataString(Session("UserID"), TypeCode)
        GrdNodes.DataSource = Dtable
        GrdNodes.DataBind()
        GridVisibility(Dtable)
    End Sub

    ''' <summary>
    ''' Both change handlers rebind and then reapply the level, unless it is 0, so the level filter
    ''' survives a change of type or access.
    ''' </summary>
    Protected Sub drpNodesAccess_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles drpNodesAccess.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
        If CInt(drpNodeLevel.SelectedValue) <> 0 Then
            ApplyNodeLevel(drpNodeLevel.SelectedValue)
        End If
    End Sub

    ''' <summary>
    ''' Type "0" lists every type. Access "1" means nodes the user controls and "2" nodes the user
    ''' can access; any other access value binds nothing and leaves the previous binding.
    ''' </summary>
    Private Sub BindGrid_ComboSelectIndexChanged()
        If drpNodeTypes.SelectedValue = "0" Then
            If drpNodesAccess.SelectedValue = "1" Then
                NodesIControl()
            ElseIf drpNodesAccess.SelectedValue = "2" Then
                NodesIAccess()
            End If
        Else
            If drpNodesAccess.SelectedValue = "1" Then
                LoadNodesList(drpNodeTypes.SelectedValue)
            ElseIf drpNodesAccess.SelectedValue = "2" Then
                NodesIAccess(drpNodeTypes.SelectedValue)
            End If
        End If
    End Sub

    Protected Sub drpNodeTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles drpNodeTypes.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
        If CInt(drpNodeLevel.SelectedValue) <> 0 Then
            ApplyNodeLevel(drpNodeLevel.SelectedValue)
        End If
    End Sub

    ''' <summary>
    ''' Items created on postback without a data bind have no DataItem and are skipped, so the icon
    ''' settings come only from a bind. Controls(4) is the template cell, and its buttons are
    ''' reached by position 9, 11 and 13, so the template must keep those positions.
    ''' </summary>
    Protected Sub GrdNodes_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles GrdNodes.ItemCreated
        Dim sToolTip As String

        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim NodeRow As DataGridItem = e.Item
            If (Not (e.Item.DataItem) Is Nothing) Then
                ' DataItem(0) is the node number. A row found in the favourites table gets the
                ' remove icon, and any other row gets the add icon.
                If Favouritetable.Select("Node_Num=" & CStr(e.Item.DataItem(0))).Length > 0 Then
                    CType(e.Item.Controls(4).Controls(9), System.Web.UI.WebControls.ImageButton).ImageUrl = "~/images/DeleteNote.gif"
                    CType(e.Item.Controls(4).Controls(9), System.Web.UI.WebControls.ImageButton).ToolTip = "Click to delete the node to the user favourite"
                Else
                    CType(e.Item.Controls(4).Controls(9), System.Web.UI.WebControls.ImageButton).ImageUrl = "~/images/addnote.gif"
                    CType(e.Item.Controls(4).Controls(9), System.Web.UI.WebControls.ImageButton).ToolTip = "Click to add the node to the user favourite"
                End If

                sToolTip = oNodes.GET_NODE_SYNOPSIS_FOR_NODE(e.Item.DataItem(0))
                e.Item.ToolTip = sToolTip

                ' The lock icon shows only when the lock condition holds. It is then red or green
                ' according to GRANTS_DISPLAY_REDLOCK, and both colors open the grant editor.
                If OCommon.GRANTS_DISPLAY_LOCK_CONDITION(e.Item.DataItem(0), "N", UserID) = True Then
                    If OCommon.GRANTS_DISPLAY_REDLOCK(e.Item.DataItem(0), "N", UserID) = True Then
                        CType(e.Item.Controls(4).Controls(11), System.Web.UI.WebControls.ImageButton).ImageUrl = "~/images/Lock_Red_Icon.gif"
                        CType(e.Item.Controls(4).Controls(11), System.Web.UI.WebControls.ImageButton).ToolTip = "click to edit the grant."
                        CType(e.Item.Controls(4).Controls(11), System.Web.UI.WebControls.ImageButton).Visible = True
                    Else
                        CType(e.Item.Controls(4).Controls(11), System.Web.UI.WebControls.ImageButton).ImageUrl = "~/images/Lock_Green_Icon.gif"
                        CType(e.Item.Controls(4).Controls(11), System.Web.UI.WebControls.ImageButton).ToolTip = "click to edit the grant."
                        CType(e.Item.Controls(4).Controls(11), System.Web.UI.WebControls.ImageButton).Visible = True
                    End If
                Else
                    CType(e.Item.Controls(4).Controls(11), System.Web.UI.WebControls.ImageButton).Visible = False
                End If
                Dim bIsData As Boolean

                ' Dtable is scanned for the row of this node. It must be the table being bound,
                ' because a node missing from it gets none of the delete-icon settings below.
                For itemCount As Integer = 0 To (Dtable.Rows.Count - 1)
                    If Dtable.Rows(itemCount)(0).ToString = e.Item.DataItem(0).ToString() Then
                        ' The delete icon is offered only when deletion is allowed and the node
                        ' holds no data. Otherwise a 12-pixel blank icon shows a default cursor
                        ' and disables itself while pressed. NavigateToDelete repeats both checks
                        ' on the server.
                        bIsData = OCommon.Check_Node_For_Data(Dtable.Rows(itemCount)(0).ToString)
                        If OCommon.Delete_DISPLAY_CONDITION(e.Item.DataItem(0), "N", UserID) = True Then
                            If bIsData = True Then
                                CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).ImageUrl = "~/images/Blank_Icon.gif"
                                CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).Width = 12
                                CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).Attributes.Add("onMouseOver", "javascript:this.style.cursor='default';")
                                CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).Attributes.Add("onMousedown", "javascript:this.disabled='true';")
                                CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).Attributes.Add("onMouseup", "javascript:this.disabled='false';")
                            Else
                                CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).ImageUrl = "~/images/Delete_Icon.gif"

                                CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).Attributes.Add("onMouseOver", "javascript:this.style.cursor='Hand';")
                                ' If the browser confirm returns false, the click never posts
                                ' back.
                                CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).Attributes.Add("OnClick", "javascript:return confirm('Are you Sure you want to delete this Node?');")
                                CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).ToolTip = "Click to delete the item."
                            End If
                        Else
                            CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).ImageUrl = "~/images/Blank_Icon.gif"
                            CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).Width = 12
                            CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).Attributes.Add("onMouseOver", "javascript:this.style.cursor='default';")
                            CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).Attributes.Add("onMousedown", "javascript:this.disabled='true';")
                            CType(e.Item.Controls(4).Controls(13), System.Web.UI.WebControls.ImageButton).Attributes.Add("onMouseup", "javascript:this.disabled='false';")
                        End If
                    End If
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' NamingContainer is the grid row, and its first cell holds the node number as text.
    ''' </summary>
    Protected Sub AddNodeToFavourite(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim cellLink As TableCell
        Dim strLink As String

        cellLink = CType(sender, ImageButton).NamingContainer.Controls(0)
        strLink = cellLink.Text
        OCommon.INSERT_DELETE_MMFAVORITES(UserID, strLink)
        ' Favouritetable is reloaded before the rebind so that ItemCreated picks the icon that
        ' matches the new state.
        Favouritetable = oUser.GetAllUserFavourites(UserID)
        BindGrid_ComboSelectIndexChanged()
        ' The favourites tree is rebuilt with fresh counts. The fixed control path into the master
        ' page must lead to a TreeView, or the CType throws.
        FavouriteTree = New MMFavouriteTree(oNodes.GetNumberOfUserNodes(UserID), oDocs.GetNumberOfUserDocuments(UserID), oTables.GetNumberOfUserTables(UserID))
        FavouriteTree.connStr(UserID, Provider, connection)
        FavouriteTree.CreateTree(CType(Page.Master.Controls(3).Controls(1).Controls(4).Controls(1), TreeView), oUser.GetAllUserFavourites(UserID))

    End Sub

    Protected Sub NodePropertyTransfer(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' Both branches redirect to the same URL.
        If Request.QueryString("FEV") = "ACT" Then
            Response.Redirect("~/nodes/nodesproperties.aspx?nodeid=" & sender.NamingContainer.Controls(0).text)
        Else
            Response.Redirect("~/nodes/nodesproperties.aspx?nodeid=" & sender.NamingContainer.Controls(0).text)
        End If
    End Sub

    Protected Sub NodeStructureTransfer(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' Users whose session type is "V" get no redirect, so their click only posts back.
        If (Session("UserType") <> "V") Then
            ' With FEV=ACT the path is relative to the current page instead of the application
            ' root.
            If Request.QueryString("FEV") = "ACT" Then
                Response.Redirect("nodes/DDNode.aspx?nodeid=" & sender.NamingContainer.Controls(0).text)
            Else
                Response.Redirect("~/nodes/DDNode.aspx?nodeid=" & sender.NamingContainer.Controls(0).text)
            End If
        End If
    End Sub

    Protected Sub NavigateToDelete(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim iParentNode As Integer
        ' The conditions from GrdNodes_ItemCreated are checked again here, so a click on a node
        ' that may not be deleted, or that holds data, removes nothing.
        If OCommon.Delete_DISPLAY_CONDITION(sender.NamingContainer.Controls(0).Text, "N", UserID) <> True OrElse OCommon.Check_Node_For_Data(sender.NamingContainer.Controls(0).Text) Then
            Exit Sub
        End If
        ' The link removed runs to the Nodal_id node when the page lists that node's children.
        ' Otherwise it runs to the parent looked up here.
        iParentNode = oNodes.SELECT_PARENT_NODE(sender.NamingContainer.Controls(0).Text.ToString())
        ' The node number is passed as both REFNUMBER and NODE_FROM.
        DELETE_NODES(sender.NamingContainer.Controls(0).Text, sender.NamingContainer.Controls(0).Text.ToString(), IIf(IsNothing(Request.QueryString("nodal_id")), iParentNode, CInt(Request.QueryString("nodal_id"))))
        ' Without FEV the user returns to home.aspx. Any FEV value leads to
        ' MyAction.aspx?FEV=ACTH.
        If IsNothing(Request.QueryString("FEV")) Then
            Response.Redirect("home.aspx")
        Else
            Response.Redirect("MyAction.aspx?FEV=ACTH")
        End If
    End Sub

    Private Sub DELETE_NODES(ByVal REFNUMBER As Integer, ByVal NODE_FROM As Integer, ByVal NODE_TO As Integer)
        Dim iCount As Integer
        iCount = oNodes.DELETE_MMPARENT_CHILD_NODES(REFNUMBER, NODE_FROM, NODE_TO)
    End Sub

    Protected Sub NavigateToGrant(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        If Request.QueryString("FEV") = "ACT" Then
            Response.Redirect("./Common/Grant.aspx?GrantRef=" & sender.NamingContainer.Controls(0).text & "&GrantType=N")
        Else
            Response.Redirect("~/Common/Grant.aspx?GrantRef=" & sender.NamingContainer.Controls(0).text & "&GrantType=N")
        End If
    End Sub

    Protected Sub NavigateToNodeStausReport(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        If Request.QueryString("FEV") = "ACT" Then
            Response.Redirect("nodes/NodeStatusReporting.aspx?NODE_NUM=" & sender.NamingContainer.Controls(0).Text)
        Else
            Response.Redirect("~/nodes/NodeStatusReporting.aspx?NODE_NUM=" & sender.NamingContainer.Controls(0).Text)
        End If
    End Sub

    Protected Sub NavigateToNodeStatusRequest(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim iStatus As Integer
        Dim dtStatusTable As DataTable
        Dim sDele As String
        Dim iCount As Integer
        Dim cs As ClientScriptManager
        Dim sPopupScript As String
        Dim cs1 As ClientScriptManager
        Dim sPopupScript1 As String
        ' sDele ends as 1 when the OOFS call returns any row and stays 0 otherwise. It reaches the
        ' home page as the Delegate value.
        dtStatusTable = oNodes.ProcessNodeStatusRequest_OOFS(sender.NamingContainer.Controls(0).Text)
        sDele = 0
        If dtStatusTable.Rows.Count > 0 Then
            For iCount = 0 To dtStatusTable.Rows.Count - 1
                sDele = 1
            Next
        End If
        ' A result of -1 sets the error label, 1 redirects with pop=1 and 0 redirects with pop=2.
        ' Any other value does neither.
        iStatus = oNodes.ProcessNodeStatusRequest(sender.NamingContainer.Controls(0).Text)
        If iStatus = -1 Then
            lblNoNodes.Text = "Error while processing the node Status"
        ElseIf iStatus = 1 Then
            cs = Page.ClientScript
            If Not cs.IsStartupScriptRegistered(Me.GetType(), "PopupSuccessRequest") Then
                sPopupScript = "<script>alert ('Status requests have been sent out.')</script>"
                cs.RegisterStartupScript(Me.GetType(), "PopupDocWindow", sPopupScript)
                If Request.QueryString("FEV") = "ACT" Then
                    Response.Redirect("~/home.aspx?pop=1&Delegate=" & sDele)
                Else
                    Response.Redirect("~/home.aspx?pop=1&Delegate=" & sDele)
                End If
            End If
        ElseIf iStatus = 0 Then
            cs1 = Page.ClientScript
            sPopupScript1 = "<script>alert ('No Child Nodes available to send status request.')</script>"
            If Not cs1.IsStartupScriptRegistered(Me.GetType(), "PopupSuccessRequest") Then
                cs1.RegisterStartupScript(Me.GetType(), "PopupDocWindow", sPopupScript1)
                If Request.QueryString("FEV") = "ACT" Then
                    Response.Redirect("~/home.aspx?pop=2&Delegate=" & sDele)
                Else
                    Response.Redirect("~/home.aspx?pop=2&Delegate=" & sDele)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Level 0 shows the unfiltered list by access alone: "1" lists controlled nodes and any other
    ''' value lists accessible nodes, whatever type is selected.
    ''' </summary>
    Protected Sub drpNodeLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles drpNodeLevel.SelectedIndexChanged
        If CInt(drpNodeLevel.SelectedValue) <> 0 Then
            ApplyNodeLevel(drpNodeLevel.SelectedValue)

        Else
            If drpNodesAccess.SelectedValue = "1" Then
                NodesIControl()
            Else
                NodesIAccess()
            End If
        End If
    End Sub

    ''' <summary>
    ''' NodeTable is rebuilt from scratch. Each source node not yet reached as another one's
    ''' descendant is added at level 0, and its structure is walked from there. The source ignores
    ''' the type dropdown.
    ''' </summary>
    Private Sub ApplyNodeLevel(ByVal Level As Integer)

        Dim dtTable1 As DataTable = New DataTable

        Dim oCommonFunctions As New MM_CommonFunctions.CommonFunctions(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))

        CreateTableStructure()

        If drpNodesAccess.SelectedValue = "1" Then
            dtTable1 = oNodes.GetAllNodeThatIControl(UserID).Tables(0)
        Else
            XMLDoc = New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
            dtTable1 = XMLDoc.XMLGridDataString(UserID, Nothing)
        End If

        If dtTable1.Rows.Count > 0 Then
            For Each dr As DataRow In dtTable1.Rows
                If Not IsNodeExists(dr("Node_NUM")) Then
                    AddNodes(dr("Node_NUM"), 0)
                    Level_Recurssion(dr("Node_NUM"), Level)
                End If
            Next
            BindSelectedLevelNodes(dtTable1, Level)
        End If
    End Sub

    ''' <summary>
    ''' The stored NodeID string is converted with CInt before it is compared.
    ''' </summary>
    Private Function IsNodeExists(ByVal NodeNum As Integer) As Boolean
        For Each dr As DataRow In NodeTable.Rows
            If CInt(dr("NODEID")) = NodeNum Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Level is passed unchanged to every call and never limits depth, so the whole reachable
    ''' structure is walked. Trimming by level happens in BindSelectedLevelNodes.
    ''' </summary>
    Private Sub Level_Recurssion(ByVal Node As Integer, ByVal Level As Integer)

        Dim oCommonFunctions As New MM_CommonFunctions.CommonFunctions(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        Dim dtLevelTable As DataTable = New DataTable
        Dim dtParentNodes As DataTable = New DataTable

        dtLevelTable = oCommonFunctions.SELECT_MMNODESTRUCTURE_CHILDNODES(Node, UserID, False)
        If dtLevelTable.Rows.Count > 0 Then
            Dim Count As Integer
            ' Children get the stored level of Node plus one. For example, a node stored at level
            ' 0 gives its children level 1.
            If NodeTable.Rows.Count > 0 Then
                Count = NodeTable.Rows.Count - 1
                For Each dr As DataRow In NodeTable.Rows
                    If CInt(dr("NodeID")) = Node Then
                        iLevelCtr = CInt(dr("Level")) + 1
                    End If
                Next
            End If

            ' All children are added before any recursion, so siblings share one level even though
            ' later calls change iLevelCtr.
            For Each dr As DataRow In dtLevelTable.Rows
                AddNodes(dr("Node_TO"), iLevelCtr)
            Next

            For Each dr As DataRow In dtLevelTable.Rows
                Level_Recurssion(dr("Node_TO"), Level)
            Next


        Else
            ' A node with no children climbs to its first parent. If that parent is not listed
            ' yet, it is added at level 0 and walked, which brings the node's ancestor into the
            ' table.
            dtParentNodes = oCommonFunctions.SELECT_MMNODESTRUCTURE_PARENTNODES(Node, UserID)
            If dtParentNodes.Rows.Count > 0 Then

                If Not IsNodeExists(dtParentNodes.Rows(0)("Node_Num")) Then
                    AddNodes(dtParentNodes.Rows(0)("Node_Num"), 0)
                    Level_Recurssion(dtParentNodes.Rows(0)("Node_Num"), Level)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' With source nodes A and B, where B is a child of A, NodeTable ends with A at level 0 and B
    ''' at level 1. Level 1 filters on Level &lt;= 0 and shows only A, while level 2 shows both.
    ''' Only nodes in the source table are ever shown.
    ''' </summary>
    Private Sub BindSelectedLevelNodes(ByVal _DtTable As DataTable, ByVal Level As Integer)
        Dim DViewTable As DataView
        ' The Status column is added to the caller's table in place, so a table that already has
        ' one makes Add throw.
        _DtTable.Columns.Add("Status")
        Dim Dview As DataView = New DataView
        Dview = New DataView(NodeTable)
        Dview.RowFilter = "Level <= " & (Level - 1)

        ' NodeTable is replaced by the filtered copy, so the IsNodeExists calls below see only the
        ' kept levels.
        NodeTable = Dview.ToTable

        If _DtTable.Rows.Count > 0 Then
            For iCount As Integer = 0 To _DtTable.Rows.Count - 1
                If IsNodeExists(_DtTable.Rows(iCount)("NOde_NUM")) = False Then
                    _DtTable.Rows(iCount)("Status") = "N"
                Else
                    _DtTable.Rows(iCount)("Status") = "Y"
                End If
            Next
        End If

        DViewTable = New DataView
        DViewTable = New DataView(_DtTable)
        DViewTable.RowFilter = "Status = 'Y'"

        ' Dtable is not updated here, so the delete-icon lookup in ItemCreated uses the table from
        ' the earlier bind.
        GrdNodes.DataSource = DViewTable.ToTable
        GrdNodes.DataBind()
        GridVisibility(DViewTable.ToTable)
    End Sub

    ''' <summary>
    ''' Rows and columns are cleared so that repeated ApplyNodeLevel calls in one request start from
    ''' an empty table.
    ''' </summary>
    Private Sub CreateTableStructure()

        If NodeTable.Columns.Count > 0 Then
            NodeTable.Rows.Clear()
            NodeTable.Columns.Clear()
        End If

        ' ID numbers rows from 1 upward, and nothing in this file reads it.
        Dim colID As DataColumn = New DataColumn("ID")
        colID.DataType = System.Type.GetType("System.Int32")
        colID.AutoIncrement = True
        colID.AutoIncrementSeed = 1
        colID.AutoIncrementStep = 1
        NodeTable.Columns.Add(colID)

        Dim colNodeID As DataColumn = New DataColumn("NodeID")
        colNodeID.DataType = System.Type.GetType("System.String")
        colNodeID.AllowDBNull = False
        NodeTable.Columns.Add(colNodeID)

        Dim colLevel As DataColumn = New DataColumn("Level")
        ' Level is stored as a string, and the RowFilter in BindSelectedLevelNodes compares it
        ' with a number.
        colLevel.DataType = System.Type.GetType("System.String")
        colLevel.AllowDBNull = True
        NodeTable.Columns.Add(colLevel)

    End Sub

    ''' <summary>
    ''' A new node is appended. For an existing node, its row is filtered out and re-added with the
    ''' new level, so the last level assigned wins and NodeTable becomes a new table object.
    ''' </summary>
    Private Sub AddNodes(ByVal NodeID As String, ByVal Level As Integer)
        Dim dr As DataRow
        If NodeTable.Select("NodeID = '" + NodeID & "'").Length = 0 Then
            dr = NodeTable.NewRow
            dr("NodeID") = NodeID
            dr("Level") = Level
            NodeTable.Rows.Add(dr)
        Else
            If NodeTable.Rows.Count > 0 Then
                Dim Dview As DataView = New DataView
                Dview = New DataView(NodeTable)
                Dview.RowFilter = "NodeID<> " & NodeID
                NodeTable = Dview.ToTable
            End If

            dr = NodeTable.NewRow
            dr("NodeID") = NodeID
            dr("Level") = Level
            NodeTable.Rows.Add(dr)
        End If
    End Sub

    ''' <summary>
    ''' The filter runs only when Select finds no row with that NodeID.
    ''' </summary>
    Private Sub RemoveNode(ByVal NodeID As String)
        If NodeTable.Select("NodeID = '" + NodeID & "'").Length = 0 Then
            If NodeTable.Rows.Count > 0 Then
                Dim Dview As DataView = New DataView
                Dview = New DataView(NodeTable)
                Dview.RowFilter = "NodeID<> " & NodeID
                NodeTable = Dview.ToTable
            End If
        End If
    End Sub

End Class
