Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports System.Drawing
Imports System.Web.UI.HtmlControls
Imports MM_CommonFunctions
Imports ZenleVan
Imports MM_User
Imports MM_Nodes
Imports BrateZo
Imports MM_Document

Partial Class Nodes_NodesProperties
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' CommonFunctions instance that Page_Load creates; several helpers below replace it with a new
    ''' instance just before their own calls, so those helpers work even when Page_Load has not set
    ''' it up.
    ''' </summary>
    Dim CommonNodes As CommonFunctions
    Dim ObjUser As User
    Dim Dtable As DataTable
    Dim ObjNode As Nodes
    Dim CreateDate As DateTime
    Dim UserID As Integer
    Dim oDocs As Document
    Dim oTables As PseudoTables
    Dim Favouritetable As DataTable
    Dim FavouriteTree As MMFavouriteTree
    ''' <summary>
    ''' Owner ID of the shown node. Only LoadNodeDetail sets it, so it keeps its default of 0 on any
    ''' request that does not run PaintNodeProperties.
    ''' </summary>
    Dim NodeOwnedBy As Integer
    Dim oNodes As Nodes
    ''' <summary>
    ''' NodeID query-string value, read in Page_Load and used by most methods below as the current
    ''' node. It is passed as a String where an Integer is expected, so it must hold digits or the
    ''' implicit conversion throws.
    ''' </summary>
    Protected ParamNodeString As String
    Dim OCommon As CommonFunctions


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If (Session("UserType") = "V") Then
        End If
        ' The signed-in identity name is taken as the numeric user ID. A name that is not an
        ' integer makes CInt throw, and Page_Error then redirects to the exception page.
        UserID = CInt(Page.User.Identity.Name)
        ' Registers this page class with AjaxPro so the client gets script proxies for the
        ' AjaxMethod functions below. The AjaxParent/Child/Sibling scripts wired in the Draw
        ' methods call these proxies.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Nodes_NodesProperties))
        CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
        ObjUser = New User(Connection.Provider, Connection.Strings)
        ObjNode = New Nodes(Connection.Provider, Connection.Strings)
        oDocs = New Document(Connection.Provider, Connection.Strings)
        oTables = New PseudoTables(Connection.Provider, Connection.Strings)
        ' The same client function LoadImage is hooked to four events of the upload control, so
        ' the client script runs whenever the field loads, gets focus, is clicked or unloads.
        FileUpd.Attributes.Add("OnLoad", "LoadImage();")
        FileUpd.Attributes.Add("OnClick", "LoadImage();")
        FileUpd.Attributes.Add("OnFocus", "LoadImage();")
        FileUpd.Attributes.Add("OnUnload", "LoadImage();")

        If Request.Params.Count > 0 Then

            OCommon = New CommonFunctions(Connection.Provider, Connection.Strings)
            oNodes = New Nodes(Connection.Provider, Connection.Strings)

            ' Both checks read the nodeid query key. The later Get("NodeID") reads the same value,
            ' because ASP.NET query-string keys are case-insensitive. A missing key makes ToString
            ' throw here.
            Dim EXIST_FLAG As Boolean = OCommon.Check_Node_For_Data(CInt(Request.QueryString("nodeid").ToString))
            Dim DELETE_ALLOWED As Boolean = OCommon.Delete_DISPLAY_CONDITION(Request.QueryString("nodeid").ToString, "N", UserID)

            ' The delete button ends up visible only when Delete_DISPLAY_CONDITION returns True
            ' and Check_Node_For_Data returns False. Every other combination hides it and gives it
            ' inert mouse handlers.
            If DELETE_ALLOWED = True Then
                If EXIST_FLAG = True Then
                    BtnDelete.Attributes.Add("onMouseOver", "javascript:this.style.cursor='default';")
                    BtnDelete.Attributes.Add("onMousedown", "javascript:this.disabled='true';")
                    BtnDelete.Attributes.Add("onMouseup", "javascript:this.disabled='false';")
                    BtnDelete.Visible = False
                Else
                    BtnDelete.Attributes.Add("onMouseOver", "javascript:this.style.cursor='Hand';")
                    ' The client confirm returns false when the user cancels, which stops the
                    ' postback that would reach BtnDelete_Click.
                    BtnDelete.Attributes.Add("OnClick", "javascript:return confirm('Are you Sure you want to delete this Node?');")
                    BtnDelete.ToolTip = "Click to delete the item."
                    BtnDelete.Visible = True
                End If
            Else
                BtnDelete.Visible = False
                BtnDelete.Attributes.Add("onMouseOver", "javascript:this.style.cursor='default';")
                BtnDelete.Attributes.Add("onMousedown", "javascript:this.disabled='true';")
                BtnDelete.Attributes.Add("onMouseup", "javascript:this.disabled='false';")
            End If

            ParamNodeString = Request.QueryString.Get("NodeID")
            ' The form is filled and the lists are built only on the first request. On postbacks
            ' the controls keep their posted values, and the relation tables stay as the Ajax
            ' calls last left them in SharedValues.
            If Not Page.IsPostBack Then
                PaintNodeProperties()
                ' This check must come after PaintNodeProperties, because NodeOwnedBy is only set
                ' inside LoadNodeDetail. The owner of the node skips the grant check and keeps the
                ' Save button.
                If NodeOwnedBy <> UserID Then
                    ' A direct grant for the user on this node is looked up first. Only when that
                    ' lookup returns an empty string does the code fall back to
                    ' GET_GRANTLAVEL_FOR_NODE.
                    Dim lstrChk As String = CommonNodes.GET_GRANT_FOR_NODE(UserID, "N", ParamNodeString)
                    If Not lstrChk = "" Then

                    Else
                        lstrChk = CommonNodes.GET_GRANTLAVEL_FOR_NODE(CInt(ParamNodeString), UserID)
                    End If
                    ' Grant "V" hides Save. An empty grant leaves Save only for user types "A" and
                    ' "C". Any other grant value leaves the button as the markup set it.
                    If lstrChk = "V" Then
                        btnSave.Visible = False
                    End If
                    If lstrChk = "" Then
                        If Session("UserType") = "A" Or Session("UserType") = "C" Then
                            btnSave.Visible = True
                        Else
                            btnSave.Visible = False
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' SaveNodes writes the node and its relations. The newly added node list is then read back
        ' and, if it has rows, kept in SharedValues.NewNodeTable.
        SaveNodes()
        Dim NewNodesTable As DataTable = ObjNode.GetNewlyAddedNodes
        If NewNodesTable.Rows.Count > 0 Then
            SharedValues.NewNodeTable = NewNodesTable
            Dim cs As ClientScriptManager = Page.ClientScript
        End If
        ' The redirect happens only when the page was opened with a NodeID. It goes back to the
        ' nodal display when Session("NodalID") is set, and to home otherwise. Response.Redirect
        ' ends the current response.
        If Request.QueryString.Get("NodeID") <> "" Then
            If Not Session("NodalID") Is Nothing Then
                Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
            Else
                Response.Redirect("../home.aspx")
            End If
        End If
    End Sub

    <AjaxPro.AjaxMethod()> _
    Public Function ParentControlChange(ByVal Value As String) As String
        AddDeleteRows(CInt(Value), SharedValues.TempAvailableParent, SharedValues.TempParentTable)
        GetAddSiblingsOnPS(CInt(Value))
        Return DrawAjaxItemsInPanel()
    End Function

    <AjaxPro.AjaxMethod()> _
    Public Function ChildControlChange(ByVal Value As String) As String
        AddDeleteRows(CInt(Value), SharedValues.TempAvailableChild, SharedValues.TempChildTable)
        Return DrawAjaxItemsInPanel()
    End Function

    <AjaxPro.AjaxMethod()> _
    Public Function SiblingControlChange(ByVal Value As String) As String
        ' Moves the chosen node from the available-sibling table into the sibling table and
        ' returns the redrawn HTML.
        AddDeleteRows(CInt(Value), SharedValues.TempAvailableSibling, SharedValues.TempSiblingTable)
        Return DrawAjaxItemsInPanel()
    End Function

    <AjaxPro.AjaxMethod()> _
    Public Function ParentControlDelete(ByVal Value As String) As String
        AddDeleteRows(CInt(Value), SharedValues.TempParentTable, SharedValues.TempAvailableParent)
        GetDeleteSiblingsOnPS(CInt(Value))
        Return DrawAjaxItemsInPanel()
    End Function

    <AjaxPro.AjaxMethod()> _
    Public Function ChildControlDelete(ByVal Value As String) As String
        AddDeleteRows(CInt(Value), SharedValues.TempChildTable, SharedValues.TempAvailableChild)
        Return DrawAjaxItemsInPanel()
    End Function

    <AjaxPro.AjaxMethod()> _
    Public Function SiblingControlDelete(ByVal Value As String) As String
        ' Moves the node named by the delete button from the sibling table back to the
        ' available-sibling table and returns the redrawn HTML.
        AddDeleteRows(CInt(Value), SharedValues.TempSiblingTable, SharedValues.TempAvailableSibling)
        Return DrawAjaxItemsInPanel()
    End Function

    Private Sub AlertToNodeOwner()
        ' Compares the owner stored in ViewState on first load with the owner now selected. The
        ' alert work happens only when they differ and the new owner's USER_ACTIVE is "Y", checked
        ' without regard to case.
        Dim UserTable As New DataTable
        If Not IsNothing(ViewState("NODE_OWNER")) Then
            If CInt(ViewState("NODE_OWNER")) <> drpOwner.SelectedValue Then
                'Set Alert for new assigned Node Owner
                UserTable = ObjUser.GetUserDetailsUserID(drpOwner.SelectedValue)
                ' Rows(0) assumes GetUserDetailsUserID returns at least one row for the selected
                ' owner.
                If UserTable.Rows(0)("USER_ACTIVE").ToString.ToUpper = "Y" Then
                    ' Any alert the previous owner holds for this node is removed before the new
                    ' owner's alert is inserted.
                    Dim AlertFlag As Boolean = CommonNodes.SMTP_ALERT_EXISTS_FOR_USER(ViewState("NODE_OWNER"), ParamNodeString)
                    If AlertFlag Then
                        If CommonNodes.SMTP_DELETE_MMALERT_FOR_USER(ViewState("NODE_OWNER"), ParamNodeString) = -1 Then
                        End If
                    End If

                    ' The alert text uses the description saved in ViewState when the page first
                    ' loaded, not the value now in txtDescription.
                    Dim Body As String = "You have been set to control node (" & ParamNodeString & ") - " & ViewState("NODE_DESC").ToString
                    ' Inserts an alert of type "P" for the new owner, timed at the current server
                    ' time, with an empty final argument.
                    If CommonNodes.SMTP_INSERT_MMALERT_FOR_USER(drpOwner.SelectedValue, "P", ParamNodeString.ToString, Body, Now, "") = -1 Then
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub NodesForCurrentUser(ByVal UserID As Integer, ByVal ExcludedNode As Integer)
        ' Full node list for the user, without the node being edited. TempParentTable's available
        ' list and TempAvailableChild are copied from it in TransformParents and TransformChilds.
        SharedValues.TempNodesTable = CommonNodes.SEL_ALL_NODES_FOR_NP(UserID, ExcludedNode)
        SharedValues.TempNodesTable.TableName = "TempNodesTable"
        Dim NewRow As DataRow = SharedValues.TempNodesTable.NewRow
        ' A blank row with Node_Num -1111111 is put at index 0, so each drop-down built from a
        ' copy of this table starts with an empty entry. AddDeleteRows treats that non-positive
        ' number as "remove only", without copying.
        NewRow("Node_Desc") = ""
        NewRow("Node_Num") = -1111111
        SharedValues.TempNodesTable.Rows.InsertAt(NewRow, 0)
    End Sub

    Private Sub ParentNodesNodesForCurrentUser(ByVal NodeNum As Integer)
        SharedValues.TempParentTable = CommonNodes.SEL_PARENT_NODE_NP(NodeNum)
        SharedValues.TempParentTable.TableName = "TempParentTable"
    End Sub

    Private Sub ChildNodesForCurrentUser(ByVal NodeNum As Integer)
        SharedValues.TempChildTable = CommonNodes.SEL_CHILD_NODE_NP(NodeNum)
        SharedValues.TempChildTable.TableName = "TempChildTable"
    End Sub

    Private Sub SiblingNodesForCurrentUser(ByVal NodeNum As Integer)
        SharedValues.TempSiblingTable = CommonNodes.SEL_SIBLING_NODE_NP(NodeNum)
        SharedValues.TempSiblingTable.TableName = "TempSiblingTable"
    End Sub

    Private Function SiblingOnChild(ByVal NodeNum As Integer) As DataTable
        ' Creates its own CommonFunctions instead of relying on Page_Load's, like the other
        ' helpers that the Ajax methods reach.
        CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
        Return CommonNodes.SEL_SIBLING_ON_BASE_NP(NodeNum)
    End Function

    Private Sub GetAddSiblingsOnPS(ByVal NodeNum As Integer)
        ' Both lists become comma-separated node numbers for the database call. For example,
        ' parent rows 12 and 15 give "12,15". An empty table gives "0", because the Integer 0 is
        ' assigned to a String.
        Dim strParentNodeNums As String = ""
        Dim strSiblingNodeNums As String = ""
        If SharedValues.TempParentTable.Rows.Count > 0 Then
            strParentNodeNums = SharedValues.TempParentTable.Rows(0)(0)
            For i As Integer = 1 To SharedValues.TempParentTable.Rows.Count - 1
                strParentNodeNums = strParentNodeNums & "," & SharedValues.TempParentTable.Rows(i)(0)
            Next i
        Else
            strParentNodeNums = 0
        End If
        If SharedValues.TempSiblingTable.Rows.Count > 0 Then
            strSiblingNodeNums = SharedValues.TempSiblingTable.Rows(0)(0)
            For j As Integer = 1 To SharedValues.TempSiblingTable.Rows.Count - 1
                strSiblingNodeNums = strSiblingNodeNums & "," & SharedValues.TempSiblingTable.Rows(j)(0)
            Next j
        Else
            strSiblingNodeNums = 0
        End If

        CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
        ' Each node this call returns for the newly added parent is taken out of
        ' TempAvailableParent, so it can no longer be picked as a parent. The user ID comes from
        ' the identity, because this runs from an Ajax method rather than from Page_Load.
        Dim ChildsTable As DataTable = CommonNodes.Get_Childs_For_Properties(NodeNum, SharedValues.NodeNum, CInt(Page.User.Identity.Name))
        For Each Row As DataRow In ChildsTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, CInt(Row("Node_Num")))
        Next

        CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
        ' The available-sibling list is replaced as a whole by the overload that takes the parent
        ' and sibling number strings. Any earlier edits to TempAvailableSibling are therefore
        ' lost.
        SharedValues.TempAvailableSibling = CommonNodes.Get_Childs_For_Properties(strParentNodeNums, strSiblingNodeNums, SharedValues.NodeNum, CInt(Page.User.Identity.Name))

        ' Any node that now appears in the available-sibling list is removed from the current
        ' sibling table, so no node is in both lists.
        For Each Row As DataRow In SharedValues.TempAvailableSibling.Rows
            RemoveNodesFromTable(SharedValues.TempSiblingTable, CInt(Row("Node_Num")))
        Next

        ' The new table from the database lacks the blank first entry, so the -1111111 placeholder
        ' row is inserted again at index 0.
        Dim NewRow As DataRow = SharedValues.TempAvailableSibling.NewRow
        NewRow("Node_Desc") = ""
        NewRow("Node_Num") = -1111111
        SharedValues.TempAvailableSibling.Rows.InsertAt(NewRow, 0)
    End Sub


    Private Sub GetDeleteSiblingsOnPS(ByVal NodeNum As Integer)
        CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
        ' For the parent being removed, each returned node is dropped from both sibling lists and
        ' is made selectable as a parent again.
        Dim ChildsTable As DataTable = CommonNodes.Get_Childs_For_Properties(NodeNum, SharedValues.NodeNum, CInt(Page.User.Identity.Name))
        For Each Row As DataRow In ChildsTable.Rows
            RemoveNodesFromTable(SharedValues.TempSiblingTable, CInt(Row("Node_Num")))
            RemoveNodesFromTable(SharedValues.TempAvailableSibling, CInt(Row("Node_Num")))
            ' A row is appended to TempAvailableParent only when no row with that Node_Num is
            ' there yet, so a node is never listed twice. The six columns are copied by name.
            If SharedValues.TempAvailableParent.Select("Node_Num=" & Row("Node_Num")).Length > 0 Then
                Dim OldRow As DataRow = SharedValues.TempAvailableParent.Select("Node_Num=" & Row("Node_Num"))(0)
                If OldRow("Node_Num") <> Row("Node_Num") Then
                    Dim NewRow As DataRow = SharedValues.TempAvailableParent.NewRow
                    NewRow("Node_Num") = Row("Node_Num")
                    NewRow("Node_Desc") = Row("Node_Desc")
                    NewRow("Node_Type") = Row("Node_Type")
                    NewRow("Create_Date") = Row("Create_Date")
                    NewRow("Create_By") = Row("Create_By")
                    NewRow("Owned_By") = Row("Owned_By")
                    SharedValues.TempAvailableParent.Rows.Add(NewRow)
                    SharedValues.TempAvailableParent.AcceptChanges()
                End If
            Else
                Dim NewRow As DataRow = SharedValues.TempAvailableParent.NewRow
                NewRow("Node_Num") = Row("Node_Num")
                NewRow("Node_Desc") = Row("Node_Desc")
                NewRow("Node_Type") = Row("Node_Type")
                NewRow("Create_Date") = Row("Create_Date")
                NewRow("Create_By") = Row("Create_By")
                NewRow("Owned_By") = Row("Owned_By")
                SharedValues.TempAvailableParent.Rows.Add(NewRow)
                SharedValues.TempAvailableParent.AcceptChanges()
            End If
        Next
    End Sub

    Private Sub TransformParents()
        ' The available-parent list is the full node list minus every current parent, child and
        ' sibling. For example, nodes {blank, 3, 5, 7, 9} with parent 3 and child 7 leave {blank,
        ' 5, 9}. The blank -1111111 row stays unless a list holds that number.
        SharedValues.TempAvailableParent = New DataTable
        SharedValues.TempAvailableParent = SharedValues.TempNodesTable.Copy()
        For Each ParentRow As DataRow In SharedValues.TempParentTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, CInt(ParentRow("Node_Num")))
        Next
        For Each ChildRow As DataRow In SharedValues.TempChildTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, CInt(ChildRow("Node_Num")))
        Next
        For Each SiblingRow As DataRow In SharedValues.TempSiblingTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, CInt(SiblingRow("Node_Num")))
        Next
    End Sub

    Private Sub TransformChilds()
        ' Like TransformParents, but it also drops every existing child of each current parent.
        ' That means one SEL_CHILD_NODE_NP database call per parent row.
        SharedValues.TempAvailableChild = New DataTable
        SharedValues.TempAvailableChild = SharedValues.TempNodesTable.Copy()
        For Each ParentRow As DataRow In SharedValues.TempParentTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableChild, CInt(ParentRow("Node_Num")))
            CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
            Dim PreviousChildRows As DataRowCollection = CommonNodes.SEL_CHILD_NODE_NP(ParentRow("Node_Num")).Rows
            For Each ChildRow As DataRow In PreviousChildRows
                RemoveNodesFromTable(SharedValues.TempAvailableChild, CInt(ChildRow("Node_Num")))
            Next
        Next
        For Each ChildRow As DataRow In SharedValues.TempChildTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableChild, CInt(ChildRow("Node_Num")))
        Next
        For Each SiblingRow As DataRow In SharedValues.TempSiblingTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableChild, CInt(SiblingRow("Node_Num")))
        Next
    End Sub

    Private Sub TransformSiblings()
        SharedValues.TempAvailableSibling = New DataTable
        ' Sibling choices come from SiblingOnChild for the node being edited, not from a copy of
        ' the full node list. The blank row is added at the top, and the current siblings are then
        ' removed.
        SharedValues.TempAvailableSibling = SiblingOnChild(CInt(ParamNodeString))

        Dim NewRow As DataRow = SharedValues.TempAvailableSibling.NewRow
        NewRow("Node_Desc") = ""
        NewRow("Node_Num") = -1111111
        SharedValues.TempAvailableSibling.Rows.InsertAt(NewRow, 0)

        For Each ChildRow As DataRow In SharedValues.TempSiblingTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableSibling, CInt(ChildRow("Node_Num")))
        Next
    End Sub

    ''' <summary>
    ''' Removes only the first row whose Node_Num matches and does nothing when none matches.
    ''' AcceptChanges then commits the table, so later Select and Copy calls see the row gone.
    ''' </summary>
    Private Sub RemoveNodesFromTable(ByRef Table As DataTable, ByVal Node As Integer)
        If Table.Select("Node_Num=" & Node).Length > 0 Then
            Table.Rows.Remove(Table.Select("Node_Num=" & Node)(0))
            Table.AcceptChanges()
        End If
    End Sub

    Private Sub LoadParentChildSiblingNodes()
        ' Builds the three-column layout in this order: parent 33%, sibling 33%, child 34%.
        ' DrawAjaxItemsInPanel rebuilds the same order and widths as an HTML string.
        Dim t As New Table

        Dim r As New TableRow
        Dim tc As TableCell

        tc = New TableCell
        tc.Attributes.Add("style", "vertical-align:top; height:100%; text-align:center; width:33% ")
        DrawParentItemsInPanel(tc, SharedValues.TempParentTable)
        r.Controls.Add(tc)

        tc = New TableCell
        tc.Attributes.Add("style", "vertical-align:top; height:100%; text-align:center; width:33% ")
        DrawSiblingItemsInPanel(tc, SharedValues.TempSiblingTable)
        r.Controls.Add(tc)

        tc = New TableCell
        tc.Attributes.Add("style", "vertical-align:top; height:100%; text-align:center; width:34% ")
        DrawChildItemsInPanel(tc, SharedValues.TempChildTable)
        r.Controls.Add(tc)

        t.Attributes.Add("style", "width:100%;height:170px; ")
        t.Controls.Add(r)
        ' Built on first load only (its lists live in SharedValues): it keeps no view state, which a postback could not place.
        t.EnableViewState = False
        MainPanel.Controls.Add(t)
    End Sub

    Private Sub LoadNodeDetail(ByVal NodeId As Integer)
        ' Assumes SELECT_NODES_INFO returns at least one row. Only Rows(0) is read.
        Dtable = CommonNodes.SELECT_NODES_INFO(NodeId)
        txtDescription.Text = Dtable.Rows(0).Item("NODE_DESC")
        ' Description and owner are saved in ViewState so AlertToNodeOwner can compare them on a
        ' later postback.
        ViewState("NODE_DESC") = Dtable.Rows(0).Item("NODE_DESC")

        drpNodeType.SelectedValue = Dtable.Rows(0).Item("NODE_TYPE")

        If Not IsDBNull(Dtable.Rows(0).Item("SYNOPSIS")) Then
            txtSynopsis.Text = Dtable.Rows(0).Item("SYNOPSIS")
        Else
            txtSynopsis.Text = ""
        End If
        drpStatus.SelectedValue = Dtable.Rows(0).Item("NODE_STATUS")
        ' FillOwnerDropDown must run first. The stored owner must be one of the active users bound
        ' there, or setting SelectedValue throws. The same holds for NODE_TYPE and FillNodeType.
        drpOwner.SelectedValue = Dtable.Rows(0).Item("OWNED_BY")
        ViewState("NODE_OWNER") = Dtable.Rows(0).Item("OWNED_BY")
        NodeOwnedBy = Dtable.Rows(0).Item("OWNED_BY")
        CreateDate = Dtable.Rows(0).Item("CREATE_DATE")
        ' The date is shown day-first. HH is the 24-hour clock, so the added tt repeats the half
        ' of the day; for example, 14:05 shows as "14:05 PM".
        lblCreationDetailValue.Text = "Created By " & ObjUser.GetUserDetailsUserID(CInt(Dtable.Rows(0).Item("CREATE_BY"))).Rows(0).Item("USER_NAME") & " on " & _
             Format(CDate(Dtable.Rows(0).Item("CREATE_DATE")), "dd/MM/yyyy") & " at " & Format(CDate(Dtable.Rows(0).Item("CREATE_DATE")), "HH:mm tt")
        If Not IsDBNull(Dtable.Rows(0).Item("ICON")) Then
            ' The icon bytes are kept in SharedValues.ImageData and imgNode points at
            ' showimage.aspx. When ICON is null, ImageData is cleared, so SaveNodes sends no
            ' leftover icon unless a new file is uploaded.
            SharedValues.ImageData = CType(Dtable.Rows(0).Item("ICON"), Byte())
            imgNode.ImageUrl = "../showimage.aspx"
        Else
            SharedValues.ImageData = Nothing
        End If
    End Sub

    Private Sub FillOwnerDropDown()
        Dtable = ObjUser.GetActiveUsers()
        drpOwner.DataSource = Dtable
        drpOwner.DataTextField = "USER_NAME"
        ' Item values are User_ID, so drpOwner.SelectedValue is the owner ID that SaveNodes and
        ' AlertToNodeOwner pass on.
        drpOwner.DataValueField = "User_ID"
        drpOwner.DataBind()
    End Sub

    Private Sub FillNodeType()
        drpNodeType.DataSource = ObjNode.GetNodeTypes()
        drpNodeType.DataTextField = "TYPE_DESC"
        drpNodeType.DataValueField = "TYPE_CODE"
        drpNodeType.DataBind()

    End Sub

    Public Sub SaveNodes()

        Dim stream As System.IO.Stream
        stream = FileUpd.PostedFile.InputStream
        ' Only a non-empty upload replaces the icon. With length 0, ImageData and Content keep
        ' what LoadNodeDetail or an earlier upload left.
        Dim length As Integer = FileUpd.PostedFile.ContentLength
        If length > 0 Then
            SharedValues.Content = FileUpd.PostedFile.ContentType
            Dim Image As Byte()
            ReDim Image(length - 1)
            Dim offset As Integer = 0
            ' Stream.Read may return fewer bytes than asked, so reading loops until the buffer is
            ' full or a read returns 0. For example, 5000 bytes might arrive as 4096 and then 904.
            Do While offset < length
                Dim readCount As Integer = stream.Read(Image, offset, length - offset)
                If readCount <= 0 Then Exit Do
                offset += readCount
            Loop
            SharedValues.ImageData = Image
            imgNode.ImageUrl = "../showimage.aspx"
        End If

        ' All seven relation tables kept in SharedValues (nodes, parents, siblings, children and
        ' the three available lists) are handed to DeleteAddNodeStructure with the chosen owner
        ' and description.
        ObjNode.DeleteAddNodeStructure(SharedValues.NodeNum, User.Identity.Name, Format(Now, Multilingual.InsertDatePattern), SharedValues.TempNodesTable, SharedValues.TempParentTable, SharedValues.TempSiblingTable, SharedValues.TempChildTable, SharedValues.TempAvailableParent, SharedValues.TempAvailableChild, SharedValues.TempAvailableSibling, drpOwner.SelectedValue, txtDescription.Text)


        ' Status "D" or "H" is also written to each row GetNodeChildren returns for this node,
        ' before the node itself is updated.
        If drpStatus.SelectedValue = "D" Or drpStatus.SelectedValue = "H" Then
            Dim dt As DataTable = ObjNode.GetNodeChildren(SharedValues.NodeNum)
            For Each dr As DataRow In dt.Rows
                ObjNode.UPDATE_CHILDNODES_STATUS(CInt(dr("node_num")), drpStatus.SelectedValue)
            Next

        End If
        ' The icon and content type passed here come from SharedValues, so they are either the new
        ' upload or what LoadNodeDetail loaded.
        ObjNode.UPDATE_MMNODES(SharedValues.NodeNum, txtDescription.Text, drpNodeType.SelectedValue, drpStatus.SelectedValue, txtSynopsis.Text, CreateDate, drpOwner.SelectedValue, SharedValues.ImageData, SharedValues.Content)
        ' Redraws the relation columns after saving. btnSave_Click then redirects whenever the
        ' page has a NodeID.
        LoadParentChildSiblingNodes()

    End Sub

    Private Sub AddDeleteRows(ByVal Node_Num As Integer, ByVal SourceTable As DataTable, ByVal DestinationTable As DataTable)
        ' A positive number moves the row: the six named columns are copied into a new row of the
        ' destination, and the source row is removed. A number not found in the source changes
        ' nothing. A non-positive number, such as the -1111111 blank entry, is only removed from
        ' the source, and a matching row must exist there.
        If Node_Num > 0 Then
            Dim NewRow As DataRow = DestinationTable.NewRow
            If SourceTable.Select("Node_Num=" & Node_Num).Length > 0 Then
                Dim OldRow As DataRow = SourceTable.Select("Node_Num=" & Node_Num)(0)
                NewRow("Node_Num") = OldRow("Node_Num")
                NewRow("Node_Desc") = OldRow("Node_Desc")
                NewRow("Node_Type") = OldRow("Node_Type")
                NewRow("Create_Date") = OldRow("Create_Date")
                NewRow("Create_By") = OldRow("Create_By")
                NewRow("Owned_By") = OldRow("Owned_By")
                DestinationTable.Rows.Add(NewRow)
                SourceTable.Rows.Remove(SourceTable.Select("Node_Num=" & Node_Num)(0))
                SourceTable.AcceptChanges()
            End If
        Else
            SourceTable.Rows.Remove(SourceTable.Select("Node_Num=" & Node_Num)(0))
            SourceTable.AcceptChanges()
        End If

    End Sub

    Private Sub DrawParentItemsInPanel(ByVal Tc As TableCell, ByVal Table As DataTable)
        Dim t As New Table
        Dim r As New TableRow
        Dim c As TableCell

        c = New TableCell
        ' NodeControls gets the current parents as ChildDataSource and the available parents as
        ' ParentDataSource. Its drop-down calls AjaxParentControlChange with the picked value. Its
        ' buttons call AjaxParentControlDelete with their name and return false, so no postback
        ' occurs.
        Dim PC As New NodeControls
        PC.ID = "ParentControl"
        PC.ButtonCSS = "gButton"
        PC.TextboxCSS = "gTextField"
        PC.DropDownCSS = "gDropDownList"
        PC.DropDownAutoPostBack = "False"
        PC.DropDownScriptAttributes = "JavaScript:AjaxParentControlChange(this.value);"
        PC.ButtonScriptAttributes = "JavaScript:AjaxParentControlDelete(this.name);return false;"
        PC.ChildDataSource = Table
        PC.ParentDataSource = SharedValues.TempAvailableParent
        PC.DataBind()
        PanelParent.Controls.Add(PC)
        Dim l As New LiteralControl
        l.Text = "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Parent: " & ChrW(160) & " </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> "
        c.Attributes.Add("style", "vertical-align:top; height:100%;")
        c.Controls.Add(l)
        c.Controls.Add(PanelParent)

        r.Controls.Add(c)

        t.Attributes.Add("style", "text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;")
        t.Controls.Add(r)
        Tc.Controls.Add(t)
    End Sub

    Private Sub DrawChildItemsInPanel(ByVal Tc As TableCell, ByVal Table As DataTable)
        Dim t As New Table
        Dim r As New TableRow
        Dim c As TableCell

        c = New TableCell
        Dim CC As New NodeControls
        CC.ID = "ChildControl"
        CC.ButtonCSS = "gButton"
        CC.TextboxCSS = "gTextField"
        CC.DropDownCSS = "gDropDownList"
        CC.DropDownAutoPostBack = "False"
        CC.DropDownScriptAttributes = "JavaScript:AjaxChildControlChange(this.value);"
        CC.ButtonScriptAttributes = "JavaScript:AjaxChildControlDelete(this.name);return false;"
        CC.ChildDataSource = Table
        CC.ParentDataSource = SharedValues.TempAvailableChild
        CC.DataBind()
        ' AddAt(0) puts the child control ahead of whatever PanelChild already holds, unlike the
        ' parent and sibling panels, which append.
        PanelChild.Controls.AddAt(0, CC)
        Dim l As New LiteralControl
        l.Text = "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Child: " & ChrW(160) & " </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> "
        c.Attributes.Add("style", "vertical-align:top; height:100%;")
        c.Controls.Add(l)
        c.Controls.Add(PanelChild)
        r.Controls.Add(c)

        t.Attributes.Add("style", "text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;")
        t.Controls.Add(r)
        Tc.Controls.Add(t)

    End Sub

    Private Sub DrawSiblingItemsInPanel(ByVal Tc As TableCell, ByVal Table As DataTable)
        Dim t As New Table
        Dim r As New TableRow
        Dim c As TableCell

        c = New TableCell
        Dim SC As New NodeControls
        SC.ID = "SiblingControl"
        SC.ButtonCSS = "gButton"
        SC.TextboxCSS = "gTextField"
        SC.DropDownCSS = "gDropDownList"
        SC.DropDownAutoPostBack = "False"
        SC.DropDownScriptAttributes = "JavaScript:AjaxSiblingControlChange(this.value);"
        SC.ButtonScriptAttributes = "JavaScript:AjaxSiblingControlDelete(this.name);return false;"
        ' Current siblings go in as ChildDataSource and the available siblings as
        ' ParentDataSource. The scripts call the sibling Ajax methods.
        SC.ChildDataSource = Table
        SC.ParentDataSource = SharedValues.TempAvailableSibling
        SC.DataBind()
        PanelSibling.Controls.Add(SC)
        Dim l As New LiteralControl
        l.Text = "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Sibling: " & ChrW(160) & " </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> "
        c.Attributes.Add("style", "vertical-align:top; height:100%;")
        c.Controls.Add(l)
        c.Controls.Add(PanelSibling)
        r.Controls.Add(c)

        t.Attributes.Add("style", "text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;")
        t.Controls.Add(r)
        Tc.Controls.Add(t)
    End Sub

    Private Function DrawAjaxItemsInPanel() As String
        ' Each NodeControls is rendered to a string by itself, then wrapped in hand-written
        ' markup. That markup repeats the ids the server-rendered layout uses
        ' (ctl00_ContentPlaceHolder1_PanelParent and so on), so the client can swap the HTML in
        ' place.
        Dim ParentStringPanel As New Panel

        Dim PC As New NodeControls
        PC.ID = "ParentControl"
        PC.ButtonCSS = "gButton"
        PC.TextboxCSS = "gTextField"
        PC.DropDownCSS = "gDropDownList"
        PC.DropDownAutoPostBack = "False"
        PC.DropDownScriptAttributes = "JavaScript:AjaxParentControlChange(this.value);"
        PC.ButtonScriptAttributes = "JavaScript:AjaxParentControlDelete(this.name);return false;"
        PC.ChildDataSource = SharedValues.TempParentTable
        PC.ParentDataSource = SharedValues.TempAvailableParent
        PC.DataBind()
        ParentStringPanel.Controls.Add(PC)

        Dim swParent As New System.IO.StringWriter()
        Dim htmlTWParent As New HtmlTextWriter(swParent)
        ParentStringPanel.RenderControl(htmlTWParent)
        Dim StringTableForParent As String = swParent.ToString

        Dim ChildStringPanel As New Panel
        Dim CC As New NodeControls
        CC.ID = "ChildControl"
        CC.ButtonCSS = "gButton"
        CC.TextboxCSS = "gTextField"
        CC.DropDownCSS = "gDropDownList"
        CC.DropDownAutoPostBack = "False"
        CC.DropDownScriptAttributes = "JavaScript:AjaxChildControlChange(this.value);"
        CC.ButtonScriptAttributes = "JavaScript:AjaxChildControlDelete(this.name);return false;"
        CC.ChildDataSource = SharedValues.TempChildTable
        CC.ParentDataSource = SharedValues.TempAvailableChild
        CC.DataBind()
        ChildStringPanel.Controls.Add(CC)

        Dim swChild As New System.IO.StringWriter()
        Dim htmlTWChild As New HtmlTextWriter(swChild)
        ChildStringPanel.RenderControl(htmlTWChild)
        Dim StringTableForChild As String = swChild.ToString

        Dim SiblingStringPanel As New Panel
        Dim SC As New NodeControls
        SC.ID = "SiblingControl"
        SC.ButtonCSS = "gButton"
        SC.TextboxCSS = "gTextField"
        SC.DropDownCSS = "gDropDownList"
        SC.DropDownAutoPostBack = "False"
        SC.DropDownScriptAttributes = "JavaScript:AjaxSiblingControlChange(this.value);"
        SC.ButtonScriptAttributes = "JavaScript:AjaxSiblingControlDelete(this.name);return false;"
        SC.ChildDataSource = SharedValues.TempSiblingTable
        SC.ParentDataSource = SharedValues.TempAvailableSibling
        SC.DataBind()
        SiblingStringPanel.Controls.Add(SC)

        Dim swSibling As New System.IO.StringWriter()
        Dim htmlTWSibling As New HtmlTextWriter(swSibling)
        SiblingStringPanel.RenderControl(htmlTWSibling)
        Dim StringTableForSibling As String = swSibling.ToString

        ' The parent string opens the whole table and the first column. Each later piece begins by
        ' closing the previous column's tags, so the three strings are only valid HTML when joined
        ' in the order parent, sibling, child.
        StringTableForParent = "<table border=""0"" style=""width:100%;height:170px; ""><tr><td style=""vertical-align:top; height:100%; text-align:center; width:33% ""><table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;""><tr><td style=""vertical-align:top; height:100%;""><span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Parent: " & ChrW(160) & " </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table><div id=""ctl00_ContentPlaceHolder1_PanelParent"" style=""height:100%;width:100%;overflow:auto;text-align:center;""><span id=""ctl00_ContentPlaceHolder1_ParentControl"">" & StringTableForParent
        StringTableForSibling = "</td></tr></table></td><td style=""vertical-align:top; height:100%; text-align:center; width:33% ""><table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;""><tr><td style=""vertical-align:top; height:100%;""><span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Sibling: " & ChrW(160) & " </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> <div id=""ctl00_ContentPlaceHolder1_PanelSibling"" style=""height:100%;width:100%;overflow:auto;text-align:center;""><span id=""ctl00_ContentPlaceHolder1_SiblingControl"">" & StringTableForSibling
        ' The New Child button, which opens NewChildNode.aspx in a small popup, is appended to the
        ' rendered child control before the column wrapper is put in front of it.
        StringTableForChild &= "</span><br /><div style=""text-align:right;""><input name=""ctl00$ContentPlaceHolder1$btnNewChild"" type=""button"" id=""ctl00_ContentPlaceHolder1_btnNewChild"" value=""New Child"" class=""gButton"" onclick=""javascript:window.open('NewChildNode.aspx','NewNodeWindow','height=150,width=350,status=0,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0'); "" /></div>"

        StringTableForChild = "</td></tr></table></td><td style=""vertical-align:top; height:100%; text-align:center; width:34% ""><table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;""><tr><td style=""vertical-align:top; height:100%;""><span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Child: " & ChrW(160) & " </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> <div id=""ctl00_ContentPlaceHolder1_PanelChild"" style=""height:100%;width:100%;overflow:auto;text-align:center;""><span id=""ctl00_ContentPlaceHolder1_ChildControl"">" & StringTableForChild
        ' Closes the child column, the row and the outer table that the parent string opened.
        StringTableForChild &= "</td></tr>" & vbTab & "</table></td></tr></table>"
        Return StringTableForParent & StringTableForSibling & StringTableForChild
    End Function

    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        ' Any error that reaches this page sends the user to the shared exception page.
        Response.Redirect("../External/Exception.aspx")
    End Sub

    Protected Sub NavigateToNodeStausReport(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' Uses SharedValues.NodeNum, which PaintNodeProperties sets from the NodeID parameter.
        Response.Redirect("../nodes/NodeStatusReporting.aspx?NODE_NUM=" & SharedValues.NodeNum)
    End Sub

    Protected Sub NavigateToGrant(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("../Common/Grant.aspx?GrantRef=" & SharedValues.NodeNum & "&GrantType=N")
    End Sub

    Protected Sub NodeStructureTransfer(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' User type "V" stays on this page. Every other type goes to the node structure page for
        ' this node.
        If Session("UserType") <> "V" Then
            Response.Redirect("./DDNode.aspx?nodeid=" & SharedValues.NodeNum)
        End If
    End Sub

    Protected Sub AddNodeToFavourite(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' After the favourite row for this node is inserted or deleted, the favourites tree in the
        ' master page is rebuilt with fresh counts. The control path assumes the master page's
        ' fixed child order.
        CommonNodes.INSERT_DELETE_MMFAVORITES(UserID, SharedValues.NodeNum)
        FavouriteTree = New MMFavouriteTree(ObjNode.GetNumberOfUserNodes(UserID), oDocs.GetNumberOfUserDocuments(UserID), oTables.GetNumberOfUserTables(UserID))
        FavouriteTree.CreateTree(Page.Master.Controls(3).Controls(1).Controls(4).Controls(1), ObjUser.GetAllUserFavourites(UserID))
        ' Repainting refreshes the whole form, so PopulateFavorite can show the add or remove
        ' image that matches the new state.
        PaintNodeProperties()
    End Sub

    Private Sub PaintNodeProperties()
        ' SharedValues.NodeNum is set first because the helpers below read it. The tables are
        ' loaded before the Transform methods, which copy and subtract them. The available lists
        ' must exist before LoadParentChildSiblingNodes binds them.
        SharedValues.NodeNum = ParamNodeString
        FillOwnerDropDown()
        FillNodeType()
        LoadNodeDetail(ParamNodeString)


        NodesForCurrentUser(UserID, ParamNodeString)
        ParentNodesNodesForCurrentUser(ParamNodeString)
        ChildNodesForCurrentUser(ParamNodeString)
        SiblingNodesForCurrentUser(ParamNodeString)
        TransformParents()
        TransformChilds()
        TransformSiblings()

        LoadParentChildSiblingNodes()
        PopulateFavorite()
        GrantCheckForExistence()
    End Sub

    Private Sub PopulateFavorite()
        Favouritetable = ObjUser.GetAllUserFavourites(UserID)
        ' The image and tooltip switch between remove and add, depending on whether the node is
        ' already in the user's favourites.
        If Favouritetable.Select("Node_Num=" & SharedValues.NodeNum).Length > 0 Then
            ImgNodeFavourite.ImageUrl = "~/images/btn_remtofav.jpg"
            ImgNodeFavourite.ToolTip = "Click to delete the node to the user favourite"
        Else
            ImgNodeFavourite.ImageUrl = "~/images/btn_addtofav.jpg"
            ImgNodeFavourite.ToolTip = "Click to add the node to the user favourite"
        End If
    End Sub

    Private Sub GrantCheckForExistence()
        ' The grant image shows only when the lock condition holds. It is red when
        ' GRANTS_DISPLAY_REDLOCK is True and green otherwise.
        If CommonNodes.GRANTS_DISPLAY_LOCK_CONDITION(SharedValues.NodeNum, "N", UserID) = True Then
            If CommonNodes.GRANTS_DISPLAY_REDLOCK(SharedValues.NodeNum, "N", UserID) = True Then
                ImgNodeGrant.ImageUrl = "~/images/btn_grant_red.jpg"
                ImgNodeGrant.ToolTip = "click to edit the grant."
                ImgNodeGrant.Visible = True
            Else
                ImgNodeGrant.ImageUrl = "~/images/btn_grant_green.jpg"
                ImgNodeGrant.ToolTip = "click to edit the grant."
                ImgNodeGrant.Visible = True
            End If
        Else
            ImgNodeGrant.Visible = False
        End If
    End Sub

    Protected Sub NavigateToNodeStatusRequest(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' The form is repainted before the alert is registered. A result of -1 shows the failure
        ' message, and any other value shows the success message.
        Dim Result As Integer = ObjNode.ProcessNodeStatusRequest(SharedValues.NodeNum)
        PaintNodeProperties()

        If Result = -1 Then
            Dim cs As ClientScriptManager = Page.ClientScript
            If Not cs.IsStartupScriptRegistered(Me.GetType(), "PopupFailureRequest") Then
                cs.RegisterStartupScript(Me.GetType(), "PopupFailureWindow", _
                "javascript:alert('Unable to process request. Status requests failed to send out');", True)
            End If
        Else
            Dim cs As ClientScriptManager = Page.ClientScript
            If Not cs.IsStartupScriptRegistered(Me.GetType(), "PopupSuccessRequest") Then
                cs.RegisterStartupScript(Me.GetType(), "PopupSuccessRequest", _
                "javascript:alert('Status requests have been sent out.');", True)
            End If
        End If

    End Sub

    Protected Sub BtnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        NavigateToDelete()
    End Sub

    Protected Sub NavigateToDelete()
        ' The parent is looked up first. IIf evaluates both branches, so CInt(Session("NodalID"))
        ' also runs when the session value is Nothing, giving 0, which is then discarded for the
        ' parent number.
        Dim nPNum As Integer = oNodes.SELECT_PARENT_NODE(CInt(ParamNodeString))
        ' The node is passed as both reference and source. The target is the nodal display ID when
        ' the session holds one, and the node's parent otherwise.
        DELETE_NODES(ParamNodeString, ParamNodeString, IIf(IsNothing(Session("NodalID")), nPNum, CInt(Session("NodalID"))))
        If Not Session("NodalID") Is Nothing Then
            Response.Redirect("../NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
        Else
            Response.Redirect("../home.aspx")
        End If
    End Sub

    Private Sub DELETE_NODES(ByVal REFNUMBER As Integer, ByVal NODE_FROM As Integer, ByVal NODE_TO As Integer)
        Dim LoCount As Integer
        ' oNodes is only created in Page_Load when the request has parameters, so this depends on
        ' that branch having run.
        LoCount = oNodes.DELETE_MMPARENT_CHILD_NODES(REFNUMBER, NODE_FROM, NODE_TO)
    End Sub

End Class
