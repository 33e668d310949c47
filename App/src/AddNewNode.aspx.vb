' Builds a page for creating a node, linking it to parent, sibling and child nodes, and saving it
' with an optional uploaded image. On first load it fills lists held in SharedValues: all
' candidate nodes, the chosen parents, siblings and children, and the nodes still available for
' each role. It then draws one NodeControls editor per role. Later picks and removals arrive
' through the AjaxPro methods, which move rows between an available list and a chosen list, adjust
' the sibling lists when parents change, and return freshly rendered HTML for all three editors.
' The save button passes the form values, the image and the node lists to
' DeleteAddNewNodeStructure and, unless it returns -1, sends the browser to the home page.
Imports System.Data
Imports ZenleVan
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls.Panel

''' <summary>
''' Page fields hold the data-access objects that Page_Load creates. The node lists persist between
''' requests in SharedValues, which every Ajax method reads and changes.
''' </summary>
Public Class Nodes_AddNewNode
    Inherits System.Web.UI.Page

    Protected WithEvents txtDescription As TextBox
    Protected WithEvents drpNodeType As DropDownList
    Protected WithEvents txtSynopsis As TextBox
    Protected WithEvents drpOwner As DropDownList
    Protected WithEvents imgNode As System.Web.UI.WebControls.Image
    Protected WithEvents FileUpd As FileUpload
    Protected WithEvents PanelParent As Panel
    Protected WithEvents PanelSibling As Panel
    Protected WithEvents btnNewChild As HtmlInputButton
    Protected WithEvents PanelChild As Panel
    Protected WithEvents MainPanel As HtmlGenericControl
    Protected WithEvents btnSave As Button
    Protected WithEvents Button1 As HtmlInputButton

    Dim CommonNodes As MM_CommonFunctions.CommonFunctions
    Dim ObjUser As MM_User.User
    Dim oAudit As MM_AUDIT.Audit
    Dim Dtable As DataTable
    Dim ObjNode As MM_Nodes.Nodes
    ''' <summary>
    ''' Copied to SharedValues.NodeNum on first load and used by TransformSiblings as the base node
    ''' for the sibling lookup.
    ''' </summary>
    Protected ParamNodeString As String
    Public UserID As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Identity.Name is converted to Integer here, so the signed-in name must be a numeric user
        ' id; FillOwnerDropDown relies on the same value matching a User_ID.
        UserID = Me.Page.User.Identity.Name
        ' Runs on every load, so the client proxies for the AjaxMethod functions below are emitted
        ' with each render.
        AjaxPro.Utility.RegisterTypeForAjax(GetType(Nodes_AddNewNode))
        CommonNodes = New MM_CommonFunctions.CommonFunctions(Connection.Provider, Connection.Strings)
        ObjUser = New MM_User.User(Connection.Provider, Connection.Strings)
        ObjNode = New MM_Nodes.Nodes(Connection.Provider, Connection.Strings)
        oAudit = New MM_AUDIT.Audit(Connection.Provider, Connection.Strings)

        ' Each of these client events calls LoadImage(), a script function the page markup has to
        ' provide.
        FileUpd.Attributes.Add("OnLoad", "LoadImage();")
        FileUpd.Attributes.Add("OnClick", "LoadImage();")
        FileUpd.Attributes.Add("OnFocus", "LoadImage();")
        FileUpd.Attributes.Add("OnUnload", "LoadImage();")

        ' Order matters: TempNodesTable and the chosen lists must be loaded before the Transform
        ' steps prune the available lists from them, and drawing comes last because it binds all
        ' of those lists.
        If Not Page.IsPostBack Then
            SharedValues.NodeNum = ParamNodeString
            CreateStructure("PARENT")
            CreateStructure("SIBLING")
            CreateStructure("CHILD")
            FillOwnerDropDown()
            FillNodeType()
            NodesForCurrentUser(UserID, 0)
            ParentNodesNodesForCurrentUser(0)
            ChildNodesForCurrentUser(0)
            SiblingNodesForCurrentUser(0)
            TransformParents()
            TransformChilds()
            TransformSiblings()
            LoadParentChildSiblingNodes()
        End If
    End Sub

    ''' <summary>
    ''' Adds the node picked in the parent dropdown. The row moves from TempAvailableParent to
    ''' TempParentTable, the sibling lists are rebuilt for the new parent set, and all three editors
    ''' are rendered again. Value arrives as text and is converted to Integer by the calls it is
    ''' passed to.
    ''' </summary>
    <AjaxPro.AjaxMethod()> Public Function ParentControlChange(ByVal Value As String) As String

        AddDeleteRows(Value, SharedValues.TempAvailableParent, SharedValues.TempParentTable)
        GetAddSiblingsOnPS(Value)
        Return DrawAjaxItemsInPanel()
    End Function

    ''' <summary>
    ''' Moves the picked node from TempAvailableChild to TempChildTable. After first load
    ''' TempAvailableChild is the same table as TempAvailableParent, so the moved row also leaves
    ''' the parent dropdown's list.
    ''' </summary>
    <AjaxPro.AjaxMethod()> Public Function ChildControlChange(ByVal Value As String) As String
        AddDeleteRows(Value, SharedValues.TempAvailableChild, SharedValues.TempChildTable)
        Return DrawAjaxItemsInPanel()
    End Function

    ''' <summary>
    ''' Moves the picked node from TempAvailableSibling to TempSiblingTable; no parent or child list
    ''' is touched.
    ''' </summary>
    <AjaxPro.AjaxMethod()> Public Function SiblingControlChange(ByVal Value As String) As String
        AddDeleteRows(Value, SharedValues.TempAvailableSibling, SharedValues.TempSiblingTable)
        Return DrawAjaxItemsInPanel()
    End Function

    ''' <summary>
    ''' Reverse of ParentControlChange: the row goes back to the available list, then the siblings
    ''' brought in by that parent are taken out. Value is the clicked button's name, which must
    ''' convert to a node number.
    ''' </summary>
    <AjaxPro.AjaxMethod()> Public Function ParentControlDelete(ByVal Value As String) As String
        AddDeleteRows(Value, SharedValues.TempParentTable, SharedValues.TempAvailableParent)
        GetDeleteSiblingsOnPS(Value)
        Return DrawAjaxItemsInPanel()
    End Function

    ''' <summary>
    ''' Returns the removed child to TempAvailableChild, which is also the parent dropdown's list
    ''' after first load.
    ''' </summary>
    <AjaxPro.AjaxMethod()> Public Function ChildControlDelete(ByVal Value As String) As String
        AddDeleteRows(Value, SharedValues.TempChildTable, SharedValues.TempAvailableChild)
        Return DrawAjaxItemsInPanel()
    End Function

    ''' <summary>
    ''' Returns the removed sibling to TempAvailableSibling.
    ''' </summary>
    <AjaxPro.AjaxMethod()> Public Function SiblingControlDelete(ByVal Value As String) As String

        AddDeleteRows(Value, SharedValues.TempSiblingTable, SharedValues.TempAvailableSibling)
        Return DrawAjaxItemsInPanel()
    End Function

    ''' <summary>
    ''' Loads the nodes the user may link to, leaving out ExcludedNode. It then inserts a row
    ''' numbered -1111111 with an empty description at index 0, so that row is the first entry of
    ''' any list bound from this table.
    ''' </summary>
    Private Sub NodesForCurrentUser(ByVal UserID As Integer, ByVal ExcludedNode As Integer)
        SharedValues.TempNodesTable = CommonNodes.SEL_ALL_NODES_FOR_NP(UserID, ExcludedNode)
        SharedValues.TempNodesTable.TableName = "TempNodesTable"
        Dim datarow As DataRow
        datarow = SharedValues.TempNodesTable.NewRow
        datarow.Item("Node_Desc") = ""
        datarow.Item("Node_Num") = -1111111
        SharedValues.TempNodesTable.Rows.InsertAt((datarow), 0)

    End Sub

    ''' <summary>
    ''' Replaces the table CreateStructure built with the parents stored for NodeNum; Page_Load
    ''' passes 0. Renaming it keeps it distinct in SharedValues.
    ''' </summary>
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

    ''' <summary>
    ''' Creates its own CommonNodes, so the lookup does not depend on the instance Page_Load set.
    ''' </summary>
    Private Function SiblingOnChild(ByVal NodeNum As Integer) As DataTable
        CommonNodes = New MM_CommonFunctions.CommonFunctions(Connection.Provider, Connection.Strings)
        Return CommonNodes.SEL_SIBLING_ON_BASE_NP(NodeNum)
    End Function

    ''' <summary>
    ''' Called after the new parent has been moved into TempParentTable, so the parent list built
    ''' here includes it. It joins the first column of the chosen parents and of the chosen siblings
    ''' into comma lists; for example, parents 5 and 9 give "5,9". An empty table gives "0". Nodes
    ''' returned for the new parent are dropped from TempAvailableParent, TempAvailableSibling is
    ''' replaced by a lookup over all parents and siblings, and those nodes are removed from
    ''' TempSiblingTable.
    ''' </summary>
    Private Sub GetAddSiblingsOnPS(ByVal NodeNum As Integer) 'ParentSibling
        Dim dr As DataRow
        Dim ParentNodeNums As String = ""
        Dim SiblingNodeNums As String = ""
        If SharedValues.TempParentTable.Rows.Count > 0 Then
            ParentNodeNums = SharedValues.TempParentTable.Rows(0).Item(0)
            For i As Integer = 1 To SharedValues.TempParentTable.Rows.Count - 1
                ParentNodeNums = ParentNodeNums & "," & SharedValues.TempParentTable.Rows(i).Item(0)
            Next
        Else
            ' Assigning the integer 0 to this String stores "0", which is the value passed when no
            ' parent is chosen.
            ParentNodeNums = 0
        End If
        If SharedValues.TempSiblingTable.Rows.Count > 0 Then
            SiblingNodeNums = SharedValues.TempSiblingTable.Rows(0).Item(0)
            For i As Integer = 1 To SharedValues.TempSiblingTable.Rows.Count - 1
                SiblingNodeNums = SiblingNodeNums & "," & SharedValues.TempSiblingTable.Rows(i).Item(0)
            Next
        Else
            SiblingNodeNums = 0
        End If


        Dim Dtable As DataTable
        CommonNodes = New MM_CommonFunctions.CommonFunctions(Connection.Provider, Connection.Strings)
        ' The three-argument overload returns nodes tied to the new parent, relative to
        ' SharedValues.NodeNum and the current user. The Ajax methods reach this code, so
        ' CommonNodes is built afresh just above.
        Dtable = CommonNodes.Get_Childs_For_Properties(NodeNum, SharedValues.NodeNum, Me.Page.User.Identity.Name)

        For Each r As DataRow In Dtable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, r.Item("Node_Num"))
        Next
        CommonNodes = New MM_CommonFunctions.CommonFunctions(Connection.Provider, Connection.Strings)
        ' The four-argument overload takes the comma lists. Its result replaces the
        ' available-sibling list outright, so earlier removals from that list are not carried
        ' over.
        SharedValues.TempAvailableSibling = CommonNodes.Get_Childs_For_Properties(ParentNodeNums, SiblingNodeNums, SharedValues.NodeNum, Me.Page.User.Identity.Name)

        For Each r As DataRow In SharedValues.TempAvailableSibling.Rows
            RemoveNodesFromTable(SharedValues.TempSiblingTable, r.Item("Node_Num"))
        Next
        ' The fresh table lacks the placeholder row, so it is put back at index 0, as on first
        ' load.
        dr = SharedValues.TempAvailableSibling.NewRow
        dr.Item("Node_Desc") = ""
        dr.Item("Node_Num") = -1111111
        SharedValues.TempAvailableSibling.Rows.InsertAt((dr), 0)
    End Sub

    ''' <summary>
    ''' Undoes GetAddSiblingsOnPS for a removed parent. Each node returned for that parent leaves
    ''' both sibling lists. When TempAvailableParent has no row with that number, the node is
    ''' appended there with its number and description so it can be chosen as a parent again.
    ''' Appended rows land after the rows already listed, not in their original position.
    ''' </summary>
    Private Sub GetDeleteSiblingsOnPS(ByVal NodeNum As Integer) 'ParentSibling
        Dim SibTable As DataTable
        CommonNodes = New MM_CommonFunctions.CommonFunctions(Connection.Provider, Connection.Strings)
        SibTable = CommonNodes.Get_Childs_For_Properties(NodeNum, SharedValues.NodeNum, Me.Page.User.Identity.Name)
        For Each r As DataRow In SibTable.Rows
            RemoveNodesFromTable(SharedValues.TempSiblingTable, r.Item("Node_Num"))
            RemoveNodesFromTable(SharedValues.TempAvailableSibling, r.Item("Node_Num"))
            If SharedValues.TempAvailableParent.Select("Node_Num=" & r.Item("Node_Num")).Length > 0 Then
                Dim rw As DataRow = SharedValues.TempAvailableParent.Select("Node_Num=" & r.Item("Node_Num"))(0)
                If rw.Item("Node_Num") <> r.Item("Node_Num") Then
                    Dim rnew As DataRow
                    rnew = SharedValues.TempAvailableParent.NewRow
                    rnew.Item("Node_Num") = r.Item("Node_Num")
                    rnew.Item("Node_Desc") = r.Item("Node_Desc")
                    SharedValues.TempAvailableParent.Rows.Add(rnew)
                    SharedValues.TempAvailableParent.AcceptChanges()
                End If
            Else
                Dim rnew As DataRow
                rnew = SharedValues.TempAvailableParent.NewRow
                rnew.Item("Node_Num") = r.Item("Node_Num")
                rnew.Item("Node_Desc") = r.Item("Node_Desc")
                SharedValues.TempAvailableParent.Rows.Add(rnew)
                SharedValues.TempAvailableParent.AcceptChanges()
            End If


        Next
    End Sub

    ''' <summary>
    ''' Leaves out nodes already chosen as parent, child or sibling, so the parent dropdown offers
    ''' no node that already holds a role.
    ''' </summary>
    Private Sub TransformParents()
        SharedValues.TempAvailableParent = New DataTable
        ' After this line TempAvailableParent is the same DataTable object as TempNodesTable, so
        ' each removal below also removes the row from TempNodesTable.
        SharedValues.TempAvailableParent = SharedValues.TempNodesTable
        For Each r As DataRow In SharedValues.TempParentTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, r.Item("Node_Num"))
        Next
        For Each r As DataRow In SharedValues.TempChildTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, r.Item("Node_Num"))
        Next
        For Each r As DataRow In SharedValues.TempSiblingTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, r.Item("Node_Num"))
        Next
    End Sub
    ''' <summary>
    ''' Besides the chosen parents, children and siblings, this leaves out every existing child of
    ''' each chosen parent, found with one SEL_CHILD_NODE_NP query per parent row.
    ''' </summary>
    Private Sub TransformChilds()
        SharedValues.TempAvailableChild = New DataTable
        ' TempAvailableChild also becomes the TempNodesTable object. From here on the parent list,
        ' the child list and TempNodesTable are one table and share every later change.
        SharedValues.TempAvailableChild = SharedValues.TempNodesTable
        For Each r As DataRow In SharedValues.TempParentTable.Rows

            RemoveNodesFromTable(SharedValues.TempAvailableChild, r.Item("Node_Num"))
            CommonNodes = New MM_CommonFunctions.CommonFunctions(Connection.Provider, Connection.Strings)
            Dim rw As DataRowCollection = CommonNodes.SEL_CHILD_NODE_NP(r.Item("Node_Num")).Rows
            For Each rr As DataRow In rw
                RemoveNodesFromTable(SharedValues.TempAvailableChild, rr.Item("Node_Num"))
            Next
        Next
        For Each r As DataRow In SharedValues.TempChildTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableChild, r.Item("Node_Num"))
        Next
        For Each r As DataRow In SharedValues.TempSiblingTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableChild, r.Item("Node_Num"))
        Next
    End Sub
    ''' <summary>
    ''' Candidate siblings come from SEL_SIBLING_ON_BASE_NP for ParamNodeString rather than from
    ''' TempNodesTable, so this list is a separate table. The placeholder row is added first, and
    ''' then the chosen siblings are removed.
    ''' </summary>
    Private Sub TransformSiblings()
        SharedValues.TempAvailableSibling = New DataTable

        SharedValues.TempAvailableSibling = SiblingOnChild(ParamNodeString)
        Dim dr As DataRow = SharedValues.TempAvailableSibling.NewRow
        dr.Item("Node_Desc") = ""
        dr.Item("Node_Num") = -1111111
        SharedValues.TempAvailableSibling.Rows.InsertAt((dr), 0)
        For Each r As DataRow In SharedValues.TempSiblingTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableSibling, r.Item("Node_Num"))
        Next
    End Sub
    ''' <summary>
    ''' Removes the first row whose Node_Num equals Node and does nothing when there is none; a
    ''' number listed twice needs two calls. AcceptChanges then commits any other pending edits in
    ''' the table.
    ''' </summary>
    Private Sub RemoveNodesFromTable(ByRef Table As DataTable, ByVal Node As Integer)
        If Table.Select("Node_Num=" & Node).Length > 0 Then
            Table.Rows.Remove(Table.Select("Node_Num=" & Node)(0))
            Table.AcceptChanges()
        End If
    End Sub
    ''' <summary>
    ''' Lays out the three editors side by side in parent, sibling, child order, with widths of 33,
    ''' 33 and 34 percent. DrawAjaxItemsInPanel rebuilds the same layout as a string, so a change to
    ''' one has to be made in both.
    ''' </summary>
    Private Sub LoadParentChildSiblingNodes()
        Dim newtable As New Table
        Dim TableRow As TableRow
        TableRow = New TableRow
        Dim cell As TableCell
        cell = New TableCell
        cell.Attributes.Add("style", "vertical-align:top; height:100%; text-align:center; width:33% ")
        DrawParentItemsInPanel(cell, SharedValues.TempParentTable)
        TableRow.Controls.Add(cell)
        cell = New TableCell
        cell.Attributes.Add("style", "vertical-align:top; height:100%; text-align:center; width:33% ")
        DrawSiblingItemsInPanel(cell, SharedValues.TempSiblingTable)
        TableRow.Controls.Add(cell)
        cell = New TableCell
        cell.Attributes.Add("style", "vertical-align:top; height:100%; text-align:center; width:34% ")
        DrawChildItemsInPanel(cell, SharedValues.TempChildTable)
        TableRow.Controls.Add(cell)
        newtable.Attributes.Add("style", "width:100%;height:170px; ")
        newtable.Controls.Add(TableRow)
        ' Built on first load only (its lists live in SharedValues): it keeps no view state, which a postback could not place.
        newtable.EnableViewState = False
        MainPanel.Controls.Add(newtable)
    End Sub

    Private Sub FillOwnerDropDown()

        ' Kept in the page field Dtable, which is used only for this binding.
        Dtable = ObjUser.GetActiveUsers()

        drpOwner.DataSource = Dtable
        drpOwner.DataTextField = "USER_NAME"
        drpOwner.DataValueField = "User_ID"
        drpOwner.DataBind()
        ' Set after DataBind, so the list items exist. ASP.NET rejects a SelectedValue that is not
        ' among them, which means the identity name must equal some User_ID.
        drpOwner.SelectedValue = Me.User.Identity.Name

    End Sub
    ''' <summary>
    ''' TYPE_CODE is the submitted value, and btnSave_Click passes it on as the node type.
    ''' </summary>
    Private Sub FillNodeType()

        drpNodeType.DataSource = ObjNode.GetNodeTypes
        drpNodeType.DataTextField = "TYPE_DESC"
        drpNodeType.DataValueField = "TYPE_CODE"

        drpNodeType.DataBind()

    End Sub
    ''' <summary>
    ''' Single-argument overload that fills TempNodesTable from SELECT_ALL_NODES_INFO_USER. It
    ''' inserts the same placeholder row at index 0 as the two-argument version.
    ''' </summary>
    Private Sub NodesForCurrentUser(ByVal UserID As Integer)
        SharedValues.TempNodesTable = CommonNodes.SELECT_ALL_NODES_INFO_USER(UserID, Nothing)
        SharedValues.TempNodesTable.TableName = "TempNodesTable"

        Dim datarow As DataRow
        datarow = SharedValues.TempNodesTable.NewRow
        datarow.Item("Node_Desc") = ""
        datarow.Item("Node_Num") = -1111111
        SharedValues.TempNodesTable.Rows.InsertAt((datarow), 0)

    End Sub
    ''' <summary>
    ''' Moves one row, by number, from SourceTable to DestinationTable, copying six columns; both
    ''' tables need those columns. For example, ParentControlChange("42") copies row 42 of
    ''' TempAvailableParent into TempParentTable and then removes it from the source. A positive
    ''' number the source lacks changes nothing. Zero or a negative number, such as the -1111111
    ''' placeholder, is removed from the source and copied nowhere.
    ''' </summary>
    Private Sub AddDeleteRows(ByVal Node_Num As Integer, ByVal SourceTable As DataTable, ByVal DestinationTable As DataTable)

        If Node_Num > 0 Then
            Dim newRow As DataRow = DestinationTable.NewRow()
            If SourceTable.Select("Node_Num=" & Node_Num).Length > 0 Then
                Dim Dr As DataRow = SourceTable.Select("Node_Num=" & Node_Num)(0)
                ' DataTable column lookups fall back to a case-insensitive match, so Node_Type
                ' here finds a NODE_TYPE column like the one CreateStructure defines.
                newRow.Item("Node_Num") = Dr.Item("Node_Num")
                newRow.Item("Node_Desc") = Dr.Item("Node_Desc")
                newRow.Item("Node_Type") = Dr.Item("Node_Type")
                newRow.Item("Create_Date") = Dr.Item("Create_Date")
                newRow.Item("Create_By") = Dr.Item("Create_By")
                newRow.Item("Owned_By") = Dr.Item("Owned_By")
                DestinationTable.Rows.Add(newRow)
                SourceTable.Rows.Remove(SourceTable.Select("Node_Num=" & Node_Num)(0))
                SourceTable.AcceptChanges()

            End If
        Else
            SourceTable.Rows.Remove(SourceTable.Select("Node_Num=" & Node_Num)(0))
            SourceTable.AcceptChanges()
        End If

    End Sub

    ''' <summary>
    ''' Builds an empty table with eight string columns and stores it under the SharedValues name
    ''' chosen by Type. Any other Type value builds the table and then discards it.
    ''' </summary>
    Private Sub CreateStructure(ByVal Type As String)

        Dim DataTable As DataTable = New DataTable()

        Dim IdColumn As DataColumn = New DataColumn("Node_Num")
        IdColumn.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(IdColumn)

        Dim NODE_DESCColumn As DataColumn = New DataColumn("NODE_DESC")
        NODE_DESCColumn.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(NODE_DESCColumn)

        Dim NODE_TYPEColumn As DataColumn = New DataColumn("NODE_TYPE")
        NODE_TYPEColumn.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(NODE_TYPEColumn)

        Dim NODE_STATUSRColumn As DataColumn = New DataColumn("NODE_STATUS")
        NODE_STATUSRColumn.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(NODE_STATUSRColumn)

        Dim SYNOPSISColumn As DataColumn = New DataColumn("SYNOPSIS")
        SYNOPSISColumn.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(SYNOPSISColumn)


        Dim CREATE_DATEColumn As DataColumn = New DataColumn("CREATE_DATE")
        CREATE_DATEColumn.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(CREATE_DATEColumn)

        Dim CREATE_BYColumn As DataColumn = New DataColumn("CREATE_BY")
        CREATE_BYColumn.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(CREATE_BYColumn)

        Dim OWNED_BYRColumn As DataColumn = New DataColumn("OWNED_BY")
        OWNED_BYRColumn.DataType = System.Type.GetType("System.String")
        DataTable.Columns.Add(OWNED_BYRColumn)


        Select Case Type
            Case "PARENT"
                SharedValues.TempParentTable = DataTable
            Case "CHILD"
                SharedValues.TempChildTable = DataTable
            Case "SIBLING"
                SharedValues.TempSiblingTable = DataTable
            Case "NODES"
                SharedValues.TempNodesTable = DataTable
        End Select
    End Sub


    ''' <summary>
    ''' Binds a NodeControls with the chosen parents as ChildDataSource and TempAvailableParent as
    ''' ParentDataSource, and wires its dropdown and buttons to the Ajax parent functions. It then
    ''' places PanelParent under a caption in a bordered table inside Tc. Adding PanelParent to
    ''' MainTc moves it from its place in the page markup into this generated table.
    ''' </summary>
    Private Sub DrawParentItemsInPanel(ByVal Tc As TableCell, ByVal Table As DataTable)

        Dim lit As LiteralControl
        Dim cc As ZenleVan.NodeControls
        Dim Maintbl As New Table
        Dim Mainrw As New TableRow
        Dim MainTc As New TableCell

        cc = New ZenleVan.NodeControls

        cc.ID = "ParentControl"
        cc.ButtonCSS = "gButton"
        cc.TextboxCSS = "gTextField"
        cc.DropDownCSS = "gDropDownList"
        ' With auto postback off, a dropdown change is handled only by the client script call, not
        ' by a full postback.
        cc.DropDownAutoPostBack = "False"
        cc.DropDownScriptAttributes = "JavaScript:AjaxParentControlChange(this.value);"
        ' return false stops the button's default submit, so only the Ajax delete runs.
        cc.ButtonScriptAttributes = "JavaScript:AjaxParentControlDelete(this.name);return false;"
        cc.ChildDataSource = Table
        cc.ParentDataSource = SharedValues.TempAvailableParent
        cc.DataBind()
        Me.PanelParent.Controls.Add(cc)

        lit = New LiteralControl

        lit.Text = "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF"">   Parent:   </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> "

        MainTc.Attributes.Add("style", "vertical-align:top; height:100%;")
        MainTc.Controls.Add(lit)
        MainTc.Controls.Add(Me.PanelParent)
        Mainrw.Controls.Add(MainTc)

        Maintbl.Attributes.Add("style", "text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;")
        Maintbl.Controls.Add(Mainrw)

        Tc.Controls.Add(Maintbl)


    End Sub
    ''' <summary>
    ''' Works like the parent version for the child role. AddAt(0) puts the control ahead of
    ''' anything PanelChild already holds, while the parent and sibling panels append theirs.
    ''' </summary>
    Private Sub DrawChildItemsInPanel(ByVal Tc As TableCell, ByVal Table As DataTable)
        Dim cc As ZenleVan.NodeControls
        Dim lit As LiteralControl
        Dim Maintbl As New Table
        Dim Mainrw As New TableRow
        Dim MainTc As New TableCell

        cc = New ZenleVan.NodeControls


        cc.ID = "ChildControl"
        cc.ButtonCSS = "gButton"
        cc.TextboxCSS = "gTextField"
        cc.DropDownCSS = "gDropDownList"
        cc.DropDownAutoPostBack = "False"
        cc.DropDownScriptAttributes = "JavaScript:AjaxChildControlChange(this.value);"
        cc.ButtonScriptAttributes = "JavaScript:AjaxChildControlDelete(this.name);return false;"
        cc.ChildDataSource = Table
        cc.ParentDataSource = SharedValues.TempAvailableChild
        cc.DataBind()
        Me.PanelChild.Controls.AddAt(0, cc)

        lit = New LiteralControl
        lit.Text = "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF"">   Child:   </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> "

        MainTc.Attributes.Add("style", "vertical-align:top; height:100%;")
        MainTc.Controls.Add(lit)
        MainTc.Controls.Add(Me.PanelChild)
        Mainrw.Controls.Add(MainTc)

        Maintbl.Attributes.Add("style", "text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;")
        Maintbl.Controls.Add(Mainrw)

        Tc.Controls.Add(Maintbl)

    End Sub
    ''' <summary>
    ''' Sibling counterpart of DrawParentItemsInPanel. It binds TempAvailableSibling, the one
    ''' available list that is not shared with TempNodesTable.
    ''' </summary>
    Private Sub DrawSiblingItemsInPanel(ByVal Tc As TableCell, ByVal Table As DataTable)

        Dim lit As LiteralControl
        Dim cc As ZenleVan.NodeControls

        Dim Maintbl As New Table
        Dim Mainrw As New TableRow
        Dim MainTc As New TableCell

        cc = New ZenleVan.NodeControls

        cc.ID = "SiblingControl"
        cc.ButtonCSS = "gButton"
        cc.TextboxCSS = "gTextField"
        cc.DropDownCSS = "gDropDownList"
        cc.DropDownAutoPostBack = "False" ' True, False
        cc.DropDownScriptAttributes = "JavaScript:AjaxSiblingControlChange(this.value);"
        cc.ButtonScriptAttributes = "JavaScript:AjaxSiblingControlDelete(this.name);return false;"
        cc.ChildDataSource = Table
        cc.ParentDataSource = SharedValues.TempAvailableSibling
        cc.DataBind()
        Me.PanelSibling.Controls.Add(cc)

        lit = New LiteralControl
        lit.Text = "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF"">   Sibling:   </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> "

        MainTc.Attributes.Add("style", "vertical-align:top; height:100%;")
        MainTc.Controls.Add(lit)
        MainTc.Controls.Add(Me.PanelSibling)
        Mainrw.Controls.Add(MainTc)

        Maintbl.Attributes.Add("style", "text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;")
        Maintbl.Controls.Add(Mainrw)

        Tc.Controls.Add(Maintbl)

    End Sub

    ''' <summary>
    ''' Renders the three editors from the current SharedValues lists into HTML strings and wraps
    ''' each one in markup that repeats the first-load layout. The columns are returned in parent,
    ''' sibling, child order. The parent and child editors bind TempNodesTable as their available
    ''' list, which after first load is the same object as TempAvailableParent and
    ''' TempAvailableChild.
    ''' </summary>
    Private Function DrawAjaxItemsInPanel() As String

        Dim cc As NodeControls
        Dim FinalStr_Parent As String
        Dim sw As StringWriter
        Dim hw As HtmlTextWriter
        Dim FinalStr As String

        Dim p As New Panel
        Dim childpanel As Panel

        Dim chlddiv As NodeControls

        cc = New NodeControls
        cc.ID = "ParentControl"
        cc.ButtonCSS = "gButton"
        cc.TextboxCSS = "gTextField"
        cc.DropDownCSS = "gDropDownList"
        cc.DropDownAutoPostBack = "False" ' True, False
        cc.DropDownScriptAttributes = "JavaScript:AjaxParentControlChange(this.value);"
        cc.ButtonScriptAttributes = "JavaScript:AjaxParentControlDelete(this.name);return false;"
        cc.ChildDataSource = SharedValues.TempParentTable
        cc.ParentDataSource = SharedValues.TempNodesTable
        cc.DataBind()
        p.Controls.Add(cc)

        Dim sw1 As New StringWriter
        Dim hw1 As New HtmlTextWriter(sw1)

        ' Each editor is rendered through its own StringWriter, so the three HTML fragments stay
        ' separate until they are joined at the end.
        p.RenderControl(hw1)
        FinalStr_Parent = sw1.ToString


        childpanel = New Panel

        chlddiv = New NodeControls
        chlddiv.ID = "ChildControl"
        chlddiv.ButtonCSS = "gButton"
        chlddiv.TextboxCSS = "gTextField"
        chlddiv.DropDownCSS = "gDropDownList"
        chlddiv.DropDownAutoPostBack = "False" ' True, False
        chlddiv.DropDownScriptAttributes = "JavaScript:AjaxChildControlChange(this.value);"
        chlddiv.ButtonScriptAttributes = "JavaScript:AjaxChildControlDelete(this.name);return false;"
        chlddiv.ChildDataSource = SharedValues.TempChildTable
        chlddiv.ParentDataSource = SharedValues.TempNodesTable
        chlddiv.DataBind()
        childpanel.Controls.Add(chlddiv)

        sw = New StringWriter()
        hw = New HtmlTextWriter(sw)
        childpanel.RenderControl(hw)
        FinalStr = sw.ToString

        Dim siblpanel = New Panel
        Dim FinalStr_Sibl As String
        Dim MainSiblingDiv As NodeControls

        MainSiblingDiv = New NodeControls
        MainSiblingDiv.ID = "SiblingControl"
        MainSiblingDiv.ButtonCSS = "gButton"
        MainSiblingDiv.TextboxCSS = "gTextField"
        MainSiblingDiv.DropDownCSS = "gDropDownList"
        MainSiblingDiv.DropDownAutoPostBack = "False" ' True, False
        MainSiblingDiv.DropDownScriptAttributes = "JavaScript:AjaxSiblingControlChange(this.value);"
        MainSiblingDiv.ButtonScriptAttributes = "JavaScript:AjaxSiblingControlDelete(this.name);return false;"
        MainSiblingDiv.ChildDataSource = SharedValues.TempSiblingTable
        MainSiblingDiv.ParentDataSource = SharedValues.TempAvailableSibling
        MainSiblingDiv.DataBind()

        siblpanel.Controls.Add(MainSiblingDiv)
        Dim sw2 As New StringWriter
        Dim hw2 As New HtmlTextWriter(sw2)

        siblpanel.RenderControl(hw2)
        FinalStr_Sibl = sw2.ToString

        ' The wrapper hard-codes client ids in the ctl00_ContentPlaceHolder1_ form to match what
        ' the first load renders inside a content placeholder. Renaming a panel, control or
        ' placeholder needs the same change here.
        FinalStr_Parent = "<table border=""0"" style=""width:100%;height:170px; ""><tr><td style=""vertical-align:top; height:100%; text-align:center; width:33% ""><table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;""><tr><td style=""vertical-align:top; height:100%;""><span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF"">   Parent:   </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table><div id=""ctl00_ContentPlaceHolder1_PanelParent"" style=""height:100%;width:100%;overflow:auto;text-align:center;""><span id=""ctl00_ContentPlaceHolder1_ParentControl"">" & FinalStr_Parent
        ' Each prefix starts by closing the previous column's cell, so the pieces only form one
        ' table when joined in parent, sibling, child order.
        FinalStr_Sibl = "</td></tr></table></td><td style=""vertical-align:top; height:100%; text-align:center; width:33% ""><table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;""><tr><td style=""vertical-align:top; height:100%;""><span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF"">   Sibling:   </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> <div id=""ctl00_ContentPlaceHolder1_PanelSibling"" style=""height:100%;width:100%;overflow:auto;text-align:center;""><span id=""ctl00_ContentPlaceHolder1_SiblingControl"">" & FinalStr_Sibl
        ' The child column also carries the New Child button, which opens NewChildNode.aspx in a
        ' fixed-size popup window.
        FinalStr = FinalStr & "</span><br /><div style=""text-align:right;""><input name=""ctl00$ContentPlaceHolder1$btnNewChild"" type=""button"" id=""ctl00_ContentPlaceHolder1_btnNewChild"" value=""New Child"" class=""gButton"" onclick=""javascript:window.open('NewChildNode.aspx','ADDNewNodeWindow','height=150,width=350,status=0,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0'); "" /></div>"
        FinalStr = "</td></tr></table></td><td style=""vertical-align:top; height:100%; text-align:center; width:34% ""><table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;""><tr><td style=""vertical-align:top; height:100%;""><span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF"">   Child:   </span><table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> <div id=""ctl00_ContentPlaceHolder1_PanelChild"" style=""height:100%;width:100%;overflow:auto;text-align:center;""><span id=""ctl00_ContentPlaceHolder1_ChildControl"">" & FinalStr
        FinalStr = FinalStr & "</td></tr>	</table></td></tr></table>"
        ' Parent, sibling and child fragments are concatenated last, in the same order as the
        ' cells LoadParentChildSiblingNodes builds.
        Return FinalStr_Parent & FinalStr_Sibl & FinalStr
    End Function

    ''' <summary>
    ''' Any unhandled error on this page sends the browser to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    ''' <summary>
    ''' Reads any uploaded image, then saves the node with its description, type, synopsis, owner,
    ''' the current time twice, and the four SharedValues node lists. A return of -1 leaves the user
    ''' on the page. Otherwise the newly added nodes are kept in SharedValues.NewNodeTable when
    ''' there are any, and the browser is sent home.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim stream As Stream = FileUpd.PostedFile.InputStream
        Dim intLength As Integer = FileUpd.PostedFile.ContentLength
        If intLength > 0 Then
            SharedValues.Content = FileUpd.PostedFile.ContentType
            ' A VB array bound is its upper index, so the bound is one less than the upload length.
            Dim byteInput(intLength - 1) As Byte
            Dim intRead As Integer = 0
            ' Stream.Read may return fewer bytes than requested, so the loop continues until the
            ' full length is read or a read returns nothing. For example, a 10000-byte upload read
            ' as 4096, 4096 and 1808 bytes fills the array in three passes.
            Do While intRead < intLength
                Dim intCount As Integer = stream.Read(byteInput, intRead, intLength - intRead)
                If intCount <= 0 Then Exit Do
                intRead += intCount
            Loop
            ' With no upload, no image data or content type is passed to the save.
            SharedValues.ImageData = byteInput
            imgNode.ImageUrl = "../showimage.aspx"
        Else
            SharedValues.Content = Nothing
            SharedValues.ImageData = Nothing
        End If
        ' TempNodesTable is passed after all the removals the Transform and Ajax steps made to it,
        ' since it is the shared available list.
        If Not (ObjNode.DeleteAddNewNodeStructure(txtDescription.Text, drpNodeType.SelectedValue, "A", txtSynopsis.Text, Now, Me.User.Identity.Name, drpOwner.SelectedValue, SharedValues.ImageData, SharedValues.Content, Now, SharedValues.TempNodesTable, SharedValues.TempParentTable, SharedValues.TempSiblingTable, SharedValues.TempChildTable) = -1) Then

            Dim DTable As DataTable = ObjNode.GetNewlyAddedNodes()
            ' An empty result leaves any earlier NewNodeTable in place.
            If DTable.Rows.Count > 0 Then SharedValues.NewNodeTable = DTable

            ' The navigation is done by startup script rather than Response.Redirect, so this
            ' response still renders before the browser loads home.aspx.
            Page.ClientScript.RegisterStartupScript(Me.GetType(), "CWindow", "window.location.href='../home.aspx';", True)

        End If
    End Sub


End Class
