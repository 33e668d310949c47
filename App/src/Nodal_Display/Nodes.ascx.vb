Imports System.Configuration
Imports MM_User
Imports MM_Nodes
Imports MM_Searches
Imports MM_CommonFunctions
Imports ZenleVan
Imports BrateZo
Imports MM_Document
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page
Imports System.Web.UI.ClientScriptManager

''' <summary>
''' Lists nodes in GrdNodes according to an access dropdown and an optional node-type dropdown. The
''' sources are children of the current node, nodes the user controls, or nodes from an XML-built
''' access list. Page_Load loads the user's favourites before any bind because GrdNodes_ItemCreated
''' reads them, together with Dtable, to set each row's favourite, lock and delete icons and its
''' synopsis tooltip. Row image buttons toggle favourites, delete nodes, send status requests or
''' redirect to node pages. Status-request outcomes come back through the pop and Delegate query
''' values, which Page_Load turns into alert scripts.
''' </summary>
Public Class Nodal_Display_Nodes
    Inherits System.Web.UI.UserControl

#Region "Declarations"
    ''' <summary>
    ''' Created with the control and created again by each NodesIAccess call.
    ''' </summary>
    Dim XMLDoc As New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
    Dim UserID, Provider, connection, UserType As String
    Dim NodeListData As DataSet
    Dim XMLDataSource As XmlDataSource
    ''' <summary>
    ''' Dtable is the table last bound to GrdNodes and is scanned per row for the delete icon;
    ''' Favouritetable holds the user's favourite nodes.
    ''' </summary>
    Dim Dtable, Favouritetable As DataTable
    Dim oDocs As MM_Document.Document
    Dim oTables As BrateZo.PseudoTables
    Dim oUser As MM_User.User
    Dim oNodes As MM_Nodes.Nodes
    Dim OCommon As MM_CommonFunctions.CommonFunctions
    Dim FavouriteTree As ZenleVan.MMFavouriteTree
    ''' <summary>
    ''' Current node taken from the query string; 0 when absent.
    ''' </summary>
    Dim Nodal_ID As Integer
    Dim oSearch As Search
    Dim GRANTTYPEDT As String
#End Region

#Region "PAGE EVENTS"
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    ''' <summary>
    ''' Registers the minimize or maximize script once per key from the NM query value; other values
    ''' register nothing.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Dim CurrentScript As ClientScriptManager
        CurrentScript = Page.ClientScript
        If Not IsNothing(Request.QueryString("NM")) Then
            If Request.QueryString("NM").ToString = "MIN" Then
                If Not CurrentScript.IsStartupScriptRegistered(Me.GetType(), "MinimizeWindowNodal") Then
                    CurrentScript.RegisterStartupScript(Me.GetType(), "MinimizeWindowNodal", "javascript:MinimizeWindowNodal('TDNodes0','TDNodes','TDNodes2');", True)
                End If
            ElseIf Request.QueryString("NM").ToString = "MAX" Then
                If Not CurrentScript.IsStartupScriptRegistered(Me.GetType(), "FullWindowNodal") Then
                    CurrentScript.RegisterStartupScript(Me.GetType(), "FullWindowNodal", " javascript:FullWindowNodal('Alerts','Data','Metrics','Table','Nodes');", True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' First load binds the children of the current node, fills the type list, then applies the NTV
    ''' and NAV overrides, rebinding after each. Postbacks rebind from the dropdowns before the
    ''' change handlers run.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        UserID = Me.Page.User.Identity.Name
        Provider = ConfigurationManager.AppSettings("Provider")
        connection = ConfigurationManager.AppSettings("ConnectionString")
        UserType = Session("UserType").ToString.ToUpper
        If Request.QueryString("Nodal_ID") <> "" Then
            Nodal_ID = Request.QueryString("Nodal_ID")
        End If

        oNodes = New MM_Nodes.Nodes(Provider, connection)
        oUser = New MM_User.User(Provider, connection)
        oDocs = New MM_Document.Document(Provider, connection)
        oTables = New BrateZo.PseudoTables(Provider, connection)
        OCommon = New MM_CommonFunctions.CommonFunctions(Provider, connection)
        oSearch = New Search(Provider, connection)
        '--------------- GetAllUserFavourites ------------------------------------
        Favouritetable = oUser.GetAllUserFavourites(UserID)
        ' Favouritetable is loaded above before this point because every bind raises ItemCreated,
        ' which reads it.
        If (Not Page.IsPostBack) Then
            ' Binds with access "1" and all types before the type list is filled; LoadNodeTypes
            ' then selects type "0".
            LoadNodeChildren()
            LoadNodeTypes()
            If Not IsNothing(Request.QueryString("NTV")) Then
                drpNodeTypes.SelectedValue = Request.QueryString("NTV").ToString
                BindGrid_ComboSelectIndexChanged()
            End If
            If Not IsNothing(Request.QueryString("NAV")) Then
                drpNodesAccess.SelectedValue = Request.QueryString("NAV").ToString
                BindGrid_ComboSelectIndexChanged()
            End If

        Else
            BindGrid_ComboSelectIndexChanged()
        End If

        ' Implement grant for nodes of login user,
        ' if user have not permission to create node
        Dim LoginUserID As Integer
        LoginUserID = Session("userid")
        ' A "V" grant on the current node hides the create button; any other grant leaves its
        ' visibility unchanged.
        ViewState("GRANTTYPEDT") = OCommon.GET_GRANT_FOR_NODE(LoginUserID, "N", Nodal_ID)

        If ViewState("GRANTTYPEDT") = "V" Then
            NewNodeButton.Visible = False
        End If

        ' Uses the DataSource set by a bind earlier in this request.
        SharedValues.SharedSearchNode = oSearch.GetSerchItem(Me.GrdNodes.DataSource)

        Dim Delegate_AlertMsg As String 'Out Of Office Setting Is Currently On '
        Dim SMDT As Integer
        ' An absent pop value converts to 0, which shows no status alert.
        SMDT = Request.QueryString("pop")
        Delegate_AlertMsg = Request.QueryString("Delegate")
        ' Delegate "1" is sent by NavigateToNodeStatusRequest when any out-of-office delegate row
        ' was found.
        If Delegate_AlertMsg = "1" Then
            Dim Script As String
            Dim CurrentScript As ClientScriptManager
            CurrentScript = Page.ClientScript
            Script = ""
            Script = "<script>" _
         & "alert ('Out Of Office Setting Is Currently On So Alerts Sent To This User Delegates !!!')" _
        & "</script>"
            CurrentScript.RegisterStartupScript(Me.GetType(), "OOFS_ALERT", Script)
        End If

        Dim Script1 As String
        Dim CurrentScript1 As ClientScriptManager
        CurrentScript1 = Page.ClientScript
        ' pop values 1 and 2 come from NavigateToNodeStatusRequest for sent and not-sent status
        ' requests.
        If SMDT = 1 Then
            If Not CurrentScript1.IsStartupScriptRegistered(Me.GetType(), "NodalPopupSuccessRequest") Then
                Script1 = "<script>" _
                & "alert ('Status requests have been sent out.')" _
                & "</script>"
                CurrentScript1.RegisterStartupScript(Me.GetType(), "PopupSuccessRequest", Script1)
            End If
        ElseIf SMDT = 2 Then
            If Not CurrentScript1.IsStartupScriptRegistered(Me.GetType(), "NodalPopupNoSuccessRequest") Then
                Script1 = "<script>" _
                & "alert ('No Child Nodes available to send status request.')" _
                & "</script>"
                CurrentScript1.RegisterStartupScript(Me.GetType(), "NodalPopupNoSuccessRequest", Script1)
            End If
        End If

    End Sub

#End Region

#Region "CONTROL DECLARATIONS"
    Protected WithEvents drpNodesAccess As System.Web.UI.WebControls.DropDownList
    Protected WithEvents drpNodeTypes As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblNoNodes As System.Web.UI.WebControls.Label
    Protected WithEvents GrdNodes As System.Web.UI.WebControls.DataGrid
    Protected WithEvents NewNodeButton As System.Web.UI.HtmlControls.HtmlInputButton
#End Region

#Region "DATA ACCESS METHODS"


#Region "NODES GRID"


    ''' <summary>
    ''' The type list must contain value "0", the all-types entry, because setting a value missing
    ''' from the list throws.
    ''' </summary>
    Private Sub LoadNodeTypes()
        drpNodeTypes.DataSource = oNodes.GetAllNodeTypes()
        drpNodeTypes.DataTextField = "TYPE_DESC"
        drpNodeTypes.DataValueField = "TYPE_CODE"
        drpNodeTypes.DataBind()
        drpNodeTypes.SelectedValue = "0"
    End Sub

    ''' <summary>
    ''' Used on first load and for access "1" with type "0".
    ''' </summary>
    Private Sub LoadNodeChildren()
        ' Gets all the Children for a particular node
        Dtable = oNodes.GetNodeChildren(Nodal_ID)
        GrdNodes.DataSource = Dtable
        GrdNodes.DataBind()
        GridVisibility(Dtable)
    End Sub

    ''' <summary>
    ''' Binds the first table of the returned DataSet.
    ''' </summary>
    Private Sub NodesIControl()
        Dtable = oNodes.GetAllNodeThatIControl(UserID).Tables(0)
        GrdNodes.DataSource = Dtable
        GrdNodes.DataBind()
        GridVisibility(Dtable)
    End Sub

    ''' <summary>
    ''' Nothing as the type argument requests the access list for the session user across all types.
    ''' </summary>
    Private Sub NodesIAccess()
        XMLDoc = New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        Dtable = XMLDoc.XMLGridDataString(Session("UserID"), Nothing)
        GrdNodes.DataSource = Dtable
        GrdNodes.DataBind()
        GridVisibility(Dtable)
    End Sub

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
    ''' Unlike the unfiltered overload, this one also passes the user.
    ''' </summary>
    Private Sub LoadNodeChildren(ByVal TypeCode As String)
        ' Gets the children with a particular notetype code
        Dtable = oNodes.GetNodeChildrenType(UserID, Nodal_ID, TypeCode)
        GrdNodes.DataSource = Dtable
        GrdNodes.DataBind()
        GridVisibility(Dtable)
    End Sub

    Private Sub LoadNodesList(ByVal TypeCode As String)
        Dtable = oNodes.GetAllNodeThatIControlType(UserID, TypeCode).Tables(0)
        GrdNodes.DataSource = Dtable
        GrdNodes.DataBind()
        GridVisibility(Dtable)
    End Sub

    ''' <summary>
    ''' Same as the unfiltered overload but passes the chosen type code.
    ''' </summary>
    Private Sub NodesIAccess(ByVal TypeCode As String)
        XMLDoc = New ControlsXMLDocument(ConfigurationManager.AppSettings("Provider"), ConfigurationManager.AppSettings("ConnectionString"))
        Dtable = XMLDoc.XMLGridDataString(Session("UserID"), TypeCode)
        GrdNodes.DataSource = Dtable
        GrdNodes.DataBind()
        GridVisibility(Dtable)
    End Sub

#End Region

#End Region

#Region "COMBOBOX EVENTS"
    Protected Sub drpNodesAccess_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpNodesAccess.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
    End Sub

    ''' <summary>
    ''' Type "0" means all types. Access "1" gives children of the current node, "2" gives
    ''' controlled nodes and "3" gives accessible nodes, each passing the type code when one is
    ''' chosen. Other access values bind nothing and leave Dtable as it was.
    ''' </summary>
    Private Sub BindGrid_ComboSelectIndexChanged()
        Dim Status As String

        If drpNodeTypes.SelectedValue = "0" Then
            Status = drpNodesAccess.SelectedValue
            Select Case Status
                Case "1"
                    LoadNodeChildren()
                Case "2"
                    NodesIControl()
                Case "3"
                    NodesIAccess()
            End Select
        Else
            Status = drpNodesAccess.SelectedValue
            Select Case Status
                Case "1"
                    LoadNodeChildren(drpNodeTypes.SelectedValue)
                Case "2"
                    LoadNodesList(drpNodeTypes.SelectedValue)
                Case "3"
                    NodesIAccess(drpNodeTypes.SelectedValue)
            End Select
        End If
    End Sub

    Protected Sub drpNodeTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpNodeTypes.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
    End Sub

#End Region

#Region "DATAGRID EVENTS"

    ''' <summary>
    ''' DataItem is set only while rows are being data-bound, so icons are set only for rows bound
    ''' in this request. Column 4 holds the image buttons, with control 9 the favourite, 11 the
    ''' grant lock and 13 delete, and DataItem(0) is the node number.
    ''' </summary>
    Protected Sub GrdNodes_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles GrdNodes.ItemCreated
        Dim ItemToAdd As DataGridItem
        Dim CommandStatus As Boolean
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ItemToAdd = e.Item
            If Not e.Item.DataItem Is Nothing Then
                ' A node found in Favouritetable gets the remove icon and any other node gets the
                ' add icon; AddNodeToFavourite toggles in either case.
                If Favouritetable.Select("Node_Num=" & CStr(e.Item.DataItem(0))).Length > 0 Then
                    CType(e.Item.Controls(4).Controls(9), ImageButton).ImageUrl = "~/images/DeleteNote.gif"
                    CType(e.Item.Controls(4).Controls(9), ImageButton).ToolTip = "Click to delete the node to the user favourite"
                Else
                    CType(e.Item.Controls(4).Controls(9), ImageButton).ImageUrl = "~/images/addnote.gif"
                    CType(e.Item.Controls(4).Controls(9), ImageButton).ToolTip = "Click to add the node to the user favourite"
                End If

                Dim NODE_SYNOPSIS As String
                NODE_SYNOPSIS = oNodes.GET_NODE_SYNOPSIS_FOR_NODE(e.Item.DataItem(0))
                e.Item.ToolTip = NODE_SYNOPSIS

                ' The lock shows only when the grant condition holds; GRANTS_DISPLAY_REDLOCK picks
                ' red or green.
                If OCommon.GRANTS_DISPLAY_LOCK_CONDITION(e.Item.DataItem(0), "N", UserID) = True Then
                    If OCommon.GRANTS_DISPLAY_REDLOCK(e.Item.DataItem(0), "N", UserID) = True Then
                        CType(e.Item.Controls(4).Controls(11), ImageButton).ImageUrl = "~/images/Lock_Red_Icon.gif"
                        CType(e.Item.Controls(4).Controls(11), ImageButton).ToolTip = "click to edit the grant."
                        CType(e.Item.Controls(4).Controls(11), ImageButton).Visible = True
                    Else
                        CType(e.Item.Controls(4).Controls(11), ImageButton).ImageUrl = "~/images/Lock_Green_Icon.gif"
                        CType(e.Item.Controls(4).Controls(11), ImageButton).ToolTip = "click to edit the grant."
                        CType(e.Item.Controls(4).Controls(11), ImageButton).Visible = True
                    End If
                Else
                    CType(e.Item.Controls(4).Controls(11), ImageButton).Visible = False
                End If

                ' Scans Dtable, the table just bound, for the row's node; the delete button is set
                ' only on a match.
                For j As Integer = 0 To Dtable.Rows.Count - 1
                    If Dtable.Rows(j).Item(0).ToString = e.Item.DataItem(0).ToString Then
                        CommandStatus = OCommon.Check_Node_For_Data(Dtable.Rows(j).Item(0).ToString)


                        If OCommon.Delete_DISPLAY_CONDITION(e.Item.DataItem(0), "N", UserID) = True Then

                            ' CommandStatus true means the node has data, so the delete button is
                            ' blanked and made inert. A node without data whose delete condition
                            ' holds gets the delete icon guarded by a confirm prompt.
                            If CommandStatus Then
                                CType(e.Item.Controls(4).Controls(13), ImageButton).ImageUrl = "~/images/Blank_Icon.gif"
                                CType(e.Item.Controls(4).Controls(13), ImageButton).Width = 12
                                CType(e.Item.Controls(4).Controls(13), ImageButton).Attributes.Add("onMouseOver", "javascript:this.style.cursor='default';")
                                CType(e.Item.Controls(4).Controls(13), ImageButton).Attributes.Add("onMousedown", "javascript:this.disabled='true';")
                                CType(e.Item.Controls(4).Controls(13), ImageButton).Attributes.Add("onMouseup", "javascript:this.disabled='false';")
                            Else
                                CType(e.Item.Controls(4).Controls(13), ImageButton).ImageUrl = "~/images/Delete_Icon.gif"
                                CType(e.Item.Controls(4).Controls(13), ImageButton).Attributes.Add("onMouseOver", "javascript:this.style.cursor='Hand';")
                                CType(e.Item.Controls(4).Controls(13), ImageButton).Attributes.Add("OnClick", "javascript:return confirm('Are you Sure you want to delete this Node?');")
                                CType(e.Item.Controls(4).Controls(13), ImageButton).ToolTip = "Click to delete the item."
                            End If
                        Else
                            CType(e.Item.Controls(4).Controls(13), ImageButton).ImageUrl = "~/images/Blank_Icon.gif"
                            CType(e.Item.Controls(4).Controls(13), ImageButton).Width = 12
                            CType(e.Item.Controls(4).Controls(13), ImageButton).Attributes.Add("onMouseOver", "javascript:this.style.cursor='default';")
                            CType(e.Item.Controls(4).Controls(13), ImageButton).Attributes.Add("onMousedown", "javascript:this.disabled='true';")
                            CType(e.Item.Controls(4).Controls(13), ImageButton).Attributes.Add("onMouseup", "javascript:this.disabled='false';")
                        End If

                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repeats the icon's conditions on the server and returns without action unless the delete
    ''' condition holds and the node has no data.
    ''' </summary>
    Protected Sub NavigateToDelete(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim NodeRef As String = sender.NamingContainer.Controls(0).Text.ToString
        If OCommon.Delete_DISPLAY_CONDITION(NodeRef, "N", UserID) <> True OrElse OCommon.Check_Node_For_Data(NodeRef) Then
            Exit Sub
        End If
        ' Serves as the parent when the query string has no nodal_id; otherwise the current node
        ' is the parent the link is removed from.
        Dim parentNodeNum As Integer = oNodes.SELECT_PARENT_NODE(sender.NamingContainer.Controls(0).Text.ToString)
        ' DELETE_NODES redirects after deleting, to NodalDisplay for Session NodalID or to home.
        DELETE_NODES(CInt(sender.NamingContainer.Controls(0).Text), sender.NamingContainer.Controls(0).Text.ToString, IIf(IsNothing(Request.QueryString("nodal_id")), parentNodeNum, CInt(Request.QueryString("nodal_id"))))
        If IsNothing(Request.QueryString("FEV")) Then
            Response.Redirect("home.aspx")
        Else
            Response.Redirect("MyAction.aspx?FEV=ACTH")
        End If
    End Sub
    ''' <summary>
    ''' Removes the parent-child link for REFNUMBER between NODE_FROM and NODE_TO, then redirects to
    ''' the session's current node or to home.
    ''' </summary>
    Private Sub DELETE_NODES(ByVal REFNUMBER As Integer, ByVal NODE_FROM As Integer, ByVal NODE_TO As Integer)
        Dim PARENT_NODE As Integer = oNodes.DELETE_MMPARENT_CHILD_NODES(REFNUMBER, NODE_FROM, NODE_TO)
        If Not Session("NodalID") Is Nothing Then
            Response.Redirect("./NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
        Else
            Response.Redirect("./home.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Toggles the row's node in the user's favourites and reloads Favouritetable before rebinding
    ''' so the icons show the change. It then rebuilds the favourite tree.
    ''' </summary>
    Protected Sub AddNodeToFavourite(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        OCommon.INSERT_DELETE_MMFAVORITES(UserID, CType(CType(sender, ImageButton).NamingContainer.Controls(0), TableCell).Text)
        '--------------- GetAllUserFavourites ------------------------------------
        Favouritetable = oUser.GetAllUserFavourites(UserID)
        BindGrid_ComboSelectIndexChanged()
        FavouriteTree = New MMFavouriteTree(oNodes.GetNumberOfUserNodes(UserID), oDocs.GetNumberOfUserDocuments(UserID), oTables.GetNumberOfUserTables(UserID))
        ' The tree's target is found by a fixed control path in the master page, so this call
        ' depends on the master page's control order.
        FavouriteTree.CreateTree(Page.Master.Controls(3).Controls(1).Controls(4).Controls(1), oUser.GetAllUserFavourites(UserID))
    End Sub
    Protected Sub NodePropertyTransfer(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        Response.Redirect("nodes/nodesproperties.aspx?nodeid=" & sender.NamingContainer.Controls(0).Text)

    End Sub

    ''' <summary>
    ''' Redirects only when neither the user type nor the grant stored by Page_Load is "V";
    ''' Page_Load runs before this click handler. Otherwise the click does nothing.
    ''' </summary>
    Protected Sub NodeStructureTransfer(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        If Session("UserType") <> "V" Then
            If ViewState("GRANTTYPEDT") <> "V" Then
                Response.Redirect("nodes/DDNode.aspx?nodeid=" & sender.NamingContainer.Controls(0).Text)
            End If
        End If

    End Sub

    Protected Sub NavigateToGrant(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("./Common/Grant.aspx?GrantRef=" & sender.NamingContainer.Controls(0).Text & "&GrantType=N")
    End Sub
    Protected Sub NavigateToNodeStausReport(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' The row's node number is passed as both RequestNodalID and NODE_NUM.
        Response.Redirect("nodes/NodeStatusReporting.aspx?RequestNodalID=" & sender.NamingContainer.Controls(0).Text & "&NODE_NUM=" & sender.NamingContainer.Controls(0).Text)
    End Sub

    ''' <summary>
    ''' Sends a status request for the row's node and reports the result. A return of 1 redirects
    ''' with pop=1 and 0 redirects with pop=2, while -1 sets an error text on the label and other
    ''' values do nothing.
    ''' </summary>
    Protected Sub NavigateToNodeStatusRequest(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        'store whether the node child have delegates 
        '------------oofs, gets delegate
        Dim ChildNodeUsers As Integer
        Dim dt As DataTable
        dt = oNodes.ProcessNodeStatusRequest_OOFS(sender.NamingContainer.Controls(0).Text)
        ' Holds "0" or "1" as text; the loop below sets "1" whenever the out-of-office query
        ' returned any rows.
        Dim [Delegate] As String = 0
        '1 means delegates exist, 0 means delegates doesn't exist
        If dt.Rows.Count > 0 Then
            For i As Integer = 0 To dt.Rows.Count - 1
                [Delegate] = 1
            Next
        End If
        ChildNodeUsers = oNodes.ProcessNodeStatusRequest(sender.NamingContainer.Controls(0).Text)
        If ChildNodeUsers = -1 Then
            lblNoNodes.Text = "Error while processing the node Status"
        ElseIf ChildNodeUsers = 1 Then
            Dim CurrentScript1 As ClientScriptManager
            CurrentScript1 = Page.ClientScript
            If Not CurrentScript1.IsStartupScriptRegistered(Me.GetType(), "NodalPopupSuccessRequest") Then
                ' Page_Load of the redirected request turns pop and Delegate into the alerts.
                Response.Redirect("./NodalDisplay.aspx?pop=1&Nodal_ID=" & Session("NodalID") & "&Delegate=" & [Delegate])

            End If
        ElseIf ChildNodeUsers = 0 Then
            Dim CurrentScript1 As ClientScriptManager
            CurrentScript1 = Page.ClientScript
            If Not CurrentScript1.IsStartupScriptRegistered(Me.GetType(), "NodalPopupNoSuccessRequest") Then
                Response.Redirect("./NodalDisplay.aspx?pop=2&Nodal_ID=" & Session("NodalID") & "&Delegate=" & [Delegate])
            End If
        End If

    End Sub
#End Region

End Class
