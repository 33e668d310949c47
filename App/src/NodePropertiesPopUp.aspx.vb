Imports MM_CommonFunctions
Imports MM_User
Imports MM_Nodes
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports AjaxPro
Imports ZenleVan

Public Class Nodes_NodePropertiesPopUp
    Inherits System.Web.UI.Page

    Private CommonNodes As CommonFunctions
    Private ObjUser As MM_User.User
    Private Dtable As DataTable
    Private UserID As Int32
    Private ObjNode As MM_Nodes.Nodes
    Private PrevOwner As Int32
    Private CreateDate As Date
    Protected ParamNodeString As String

    ''' <summary>
    ''' Connection objects are created on every request, but the form and lists are filled only on
    ''' the first one. Later edits live in SharedValues until a save.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The identity name is converted implicitly to Int32, so the logged-in identity must hold
        ' a numeric user id. A non-numeric name throws here.
        UserID = Page.User.Identity.Name
        ' AjaxPro registration emits the client proxy through which browser script calls the
        ' AjaxMethod functions of this class.
        Utility.RegisterTypeForAjax(GetType(Nodes_NodePropertiesPopUp))
        CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
        ObjUser = New MM_User.User(Connection.Provider, Connection.Strings)
        ObjNode = New MM_Nodes.Nodes(Connection.Provider, Connection.Strings)

        ' The same client LoadImage() function is attached to the load, click, focus and unload
        ' events of the file input.
        FileUpd.Attributes.Add("OnLoad", "LoadImage();")
        FileUpd.Attributes.Add("OnClick", "LoadImage();")
        FileUpd.Attributes.Add("OnFocus", "LoadImage();")
        FileUpd.Attributes.Add("OnUnload", "LoadImage();")

        If Request.Params.Count > 0 Then
            ' The raw NodeID text is converted with CInt at each use, so a non-numeric value
            ' throws and ends up in Page_Error.
            ParamNodeString = Request.QueryString.Get("NodeID")

            ' Setup runs only on the first request. On postback nothing is rebuilt, and the list
            ' edits made through the Ajax methods remain in SharedValues until SaveNodes writes
            ' them.
            If Not Page.IsPostBack Then
                ' NodeNum is stored first because GetAddSiblingsOnPS, GetDeleteSiblingsOnPS and
                ' SaveNodes read it later. Both drop-downs must be bound before LoadNodeDetail
                ' sets their SelectedValue and reads the owner's text.
                SharedValues.NodeNum = CInt(ParamNodeString)
                FillOwnerDropDown()
                FillNodeType()
                LoadNodeDetail(CInt(ParamNodeString))
                ' These four queries fill the user's node pool and the current parent, child and
                ' sibling tables. The Transform steps below derive the "available" lists from
                ' them, so they must run afterwards.
                NodesForCurrentUser(UserID, CInt(ParamNodeString))
                ParentNodesNodesForCurrentUser(CInt(ParamNodeString))
                ChildNodesForCurrentUser(CInt(ParamNodeString))
                SiblingNodesForCurrentUser(CInt(ParamNodeString))

                TransformParents()
                TransformChilds()
                TransformSiblings()

                ' Drawing comes last because each panel binds both a current list and its matching
                ' available list.
                LoadParentChildSiblingNodes()
            End If
        End If
    End Sub

    Protected WithEvents txtDescription As System.Web.UI.WebControls.TextBox
    Protected WithEvents drpNodeType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents txtSynopsis As System.Web.UI.WebControls.TextBox
    Protected WithEvents imgNode As System.Web.UI.WebControls.Image
    Protected WithEvents FileUpd As System.Web.UI.WebControls.FileUpload
    Protected WithEvents drpStatus As System.Web.UI.WebControls.DropDownList
    Protected WithEvents drpOwner As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblCreationDetails As System.Web.UI.WebControls.Label
    Protected WithEvents lblCreationDetailValue As System.Web.UI.WebControls.Label
    Protected WithEvents PanelParent As System.Web.UI.WebControls.Panel
    Protected WithEvents PanelSibling As System.Web.UI.WebControls.Panel
    Protected WithEvents btnNewChild As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents PanelChild As System.Web.UI.WebControls.Panel
    Protected WithEvents MainPanel As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents btnSave As System.Web.UI.WebControls.Button
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Persists the form, then asks for nodes the save created. If there are any, they are put in
    ''' SharedValues.NewNodeTable and a startup script opens NewNodeDetails.aspx in a small window.
    ''' The IsStartupScriptRegistered check keeps that script from being added twice under the same
    ''' key.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        SaveNodes()

        Dim CS As ClientScriptManager = Page.ClientScript
        Dim NewGeneratedNode As DataTable
        NewGeneratedNode = ObjNode.GetNewlyAddedNodes()
        If NewGeneratedNode.Rows.Count > 0 Then
            SharedValues.NewNodeTable = NewGeneratedNode

            If Not CS.IsStartupScriptRegistered(Me.GetType(), "NewGeneratedNodeWindow") Then
                Dim cstext As String = "var Win = window.open('NewNodeDetails.aspx','','width=500,height=200,status=0,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0');"
                CS.RegisterStartupScript(Me.GetType(), "NewGeneratedNodeWindow", cstext, True)
            End If
        End If
    End Sub

#Region "Ajax Methods"


    ''' <summary>
    ''' Each Ajax method moves one node between a "current" list and its "available" list in
    ''' SharedValues. It then returns fresh HTML for all three panels, so a single change also
    ''' refreshes the others. Value is the drop-down value or button name sent by client script, and
    ''' CInt requires it to be numeric.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function ParentControlChange(ByVal Value As String) As String
        ' Picking a parent moves that node from available to current parents. The blank entry
        ' (-1111111) is only removed, as AddDeleteRows treats non-positive numbers that way.
        ' GetAddSiblingsOnPS then recomputes the sibling options, because they depend on the
        ' parent set.
        AddDeleteRows(CInt(Value), SharedValues.TempAvailableParent, SharedValues.TempParentTable)
        GetAddSiblingsOnPS(CInt(Value))
        Return DrawAjaxItemsInPanel()
    End Function

    ''' <summary>
    ''' Child and sibling changes only move rows; unlike parent changes, they recompute no other
    ''' list.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function ChildControlChange(ByVal Value As String) As String
        AddDeleteRows(CInt(Value), SharedValues.TempAvailableChild, SharedValues.TempChildTable)
        Return DrawAjaxItemsInPanel()
    End Function

    <AjaxPro.AjaxMethod()> _
    Public Function SiblingControlChange(ByVal Value As String) As String
        AddDeleteRows(CInt(Value), SharedValues.TempAvailableSibling, SharedValues.TempSiblingTable)
        Return DrawAjaxItemsInPanel()
    End Function

    <AjaxPro.AjaxMethod()> _
    Public Function ParentControlDelete(ByVal Value As String) As String
        ' This reverses ParentControlChange. The parent goes back to the available list, then the
        ' nodes reached through it are dropped from the sibling lists and offered again as
        ' possible parents.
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
        AddDeleteRows(CInt(Value), SharedValues.TempSiblingTable, SharedValues.TempAvailableSibling)
        Return DrawAjaxItemsInPanel()
    End Function

    ''' <summary>
    ''' Reads the file at FileSrc on the server and uses Image.FromStream only as a check. Bytes
    ''' that do not decode as an image throw, and the function returns False with SharedValues
    ''' untouched. On success, the raw bytes and the given content type become the icon that
    ''' SaveNodes later stores.
    ''' </summary>
    <AjaxPro.AjaxMethod()> _
    Public Function ConvertBMP(ByVal FileSrc As String, ByVal ContentType As String) As Boolean
        Try
            Dim intLength As Integer
            Dim objFileStream As New System.IO.FileStream(FileSrc, System.IO.FileMode.Open, System.IO.FileAccess.Read)

            ' The stream's Long length is narrowed to Integer. The buffer is sized to the whole
            ' file and filled by one Read call.
            intLength = objFileStream.Length
            Dim dtFile As Byte() = New Byte(intLength - 1) {}
            objFileStream.Read(dtFile, 0, intLength)
            objFileStream.Close()

            ' The decoded image is disposed at once; reaching the next line is what proves the
            ' bytes are a readable image.
            Using objImageStream As New System.IO.MemoryStream(dtFile)
                Using objImage As System.Drawing.Image = System.Drawing.Image.FromStream(objImageStream)
                End Using
            End Using

            ' These are set only after the decode check passed, so a failed file never replaces
            ' the current icon data.
            SharedValues.Content = ContentType
            SharedValues.ImageData = dtFile

            Dim ImgTemp As New System.Web.UI.WebControls.Image
            ImgTemp.ID = "Img" & Rnd()
            ImgTemp.ImageUrl = "../showimage.aspx"
            ImgTemp.DataBind()
            ImgTemp.Dispose()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Retrieve Nodes"

    'For Getting List of all Nodes of Current User
    Private Sub NodesForCurrentUser(ByVal UserID As Int32, ByVal ExcludedNode As Int32)
        ' This is the starting pool for the parent and child pickers: every node the query returns
        ' for this user, excluding the node being edited.
        SharedValues.TempNodesTable = CommonNodes.SEL_ALL_NODES_FOR_NP(UserID, ExcludedNode)
        SharedValues.TempNodesTable.TableName = "TempNodesTable"
        Dim DrDefault As DataRow
        ' A blank row with Node_Num -1111111 goes first so the drop-downs start empty. It survives
        ' TransformParents and TransformChilds because no removal there uses that number.
        ' AddDeleteRows treats it, being non-positive, as a plain removal.
        DrDefault = SharedValues.TempNodesTable.NewRow()
        DrDefault.Item("Node_Desc") = ""
        DrDefault.Item("Node_Num") = -1111111
        SharedValues.TempNodesTable.Rows.InsertAt(DrDefault, 0)
    End Sub

    'For Getting List of all Parent Nodes for given node
    Private Sub ParentNodesNodesForCurrentUser(ByVal NodeNum As Int32)
        SharedValues.TempParentTable = CommonNodes.SEL_PARENT_NODE_NP(NodeNum)
        SharedValues.TempParentTable.TableName = "TempParentTable"
    End Sub

    'For Getting List of all Child Nodes for given node
    Private Sub ChildNodesForCurrentUser(ByVal NodeNum As Int32)
        SharedValues.TempChildTable = CommonNodes.SEL_CHILD_NODE_NP(NodeNum)
        SharedValues.TempChildTable.TableName = "TempChildTable"
    End Sub

    'For Getting List of all Sibling Nodes for given node
    Private Sub SiblingNodesForCurrentUser(ByVal NodeNum As Int32)
        SharedValues.TempSiblingTable = CommonNodes.SEL_SIBLING_NODE_NP(NodeNum)
        SharedValues.TempSiblingTable.TableName = "TempSiblingTable"
    End Sub

    Private Function SiblingOnChild(ByVal NodeNum As Int32) As DataTable
        CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
        Return CommonNodes.SEL_SIBLING_ON_BASE_NP(NodeNum)
    End Function

    ''' <summary>
    ''' Rebuilds the sibling options after a parent was added. The first column of every current
    ''' parent row is joined into a comma list, e.g. rows 5 and 9 give "5,9"; the current siblings
    ''' are joined the same way. Nodes returned for the new parent are then dropped from the
    ''' available parents. The available siblings are re-queried from both lists, and each node in
    ''' that new list is removed from the current siblings.
    ''' </summary>
    Private Sub GetAddSiblingsOnPS(ByVal NodeNum As Int32)
        Dim DrDefault As DataRow
        Dim SiblingTable As DataTable

        Dim ParentNode, SiblingNode As String
        ParentNode = ""
        SiblingNode = ""
        If SharedValues.TempParentTable.Rows.Count > 0 Then
            ParentNode = SharedValues.TempParentTable.Rows(0).Item(0)
            For intRows As Integer = 1 To SharedValues.TempParentTable.Rows.Count - 1
                ParentNode = ParentNode & "," & SharedValues.TempParentTable.Rows(intRows).Item(0)
            Next
        Else
            ' With no rows the list becomes 0, implicitly the text "0", so the query always
            ' receives at least one value.
            ParentNode = 0
        End If

        If SharedValues.TempSiblingTable.Rows.Count > 0 Then
            SiblingNode = SharedValues.TempSiblingTable.Rows(0).Item(0)
            For intRows As Integer = 1 To SharedValues.TempSiblingTable.Rows.Count - 1
                SiblingNode = SiblingNode & "," & SharedValues.TempSiblingTable.Rows(intRows).Item(0)
            Next
        Else
            SiblingNode = 0
        End If

        CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
        ' The three-argument overload returns nodes for the chosen parent, this node and the user.
        ' Each one it returns is removed from the available parents.
        SiblingTable = CommonNodes.Get_Childs_For_Properties(NodeNum, SharedValues.NodeNum, CInt(Page.User.Identity.Name))
        For Each Dr As DataRow In SiblingTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, CInt(Dr.Item("Node_Num")))
        Next

        CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
        ' The four-argument overload receives the two comma lists built above and replaces the
        ' whole available sibling table.
        SharedValues.TempAvailableSibling = CommonNodes.Get_Childs_For_Properties(ParentNode, SiblingNode, SharedValues.NodeNum, CInt(Page.User.Identity.Name))

        For Each Dr As DataRow In SharedValues.TempAvailableSibling.Rows
            RemoveNodesFromTable(SharedValues.TempSiblingTable, CInt(Dr.Item("Node_Num")))
        Next
        ' The blank placeholder is re-added at the top after the re-query, as TransformSiblings
        ' does on first load.
        DrDefault = SharedValues.TempAvailableSibling.NewRow()
        DrDefault.Item("Node_Desc") = ""
        DrDefault.Item("Node_Num") = -1111111
        SharedValues.TempAvailableSibling.Rows.InsertAt(DrDefault, 0)
    End Sub

    ''' <summary>
    ''' Each node Get_Childs_For_Properties returns for the removed parent is taken out of both the
    ''' current and the available sibling lists. It is then appended to the available parents with
    ''' its six columns copied, unless it is already listed there.
    ''' </summary>
    Private Sub GetDeleteSiblingsOnPS(ByVal NodeNum As Int32)
        CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
        Dim SiblingTable As DataTable
        SiblingTable = CommonNodes.Get_Childs_For_Properties(NodeNum, SharedValues.NodeNum, CInt(Page.User.Identity.Name))
        Dim TempNodeRow As DataRow
        Dim TempAvailableParentRow As DataRow
        For Each siblingRow As DataRow In SiblingTable.Rows
            RemoveNodesFromTable(SharedValues.TempSiblingTable, CInt(siblingRow.Item("Node_Num")))
            RemoveNodesFromTable(SharedValues.TempAvailableSibling, CInt(siblingRow.Item("Node_Num")))

            ' The filter is built by concatenation, e.g. "Node_Num=42", and it relies on Node_Num
            ' being numeric.
            If SharedValues.TempAvailableParent.Select("Node_Num=" & siblingRow.Item("Node_Num")).Length > 0 Then
                TempNodeRow = SharedValues.TempAvailableParent.Select("Node_Num=" & siblingRow.Item("Node_Num"))(0)
                If TempNodeRow.Item("Node_Num") <> siblingRow.Item("Node_Num") Then
                    TempAvailableParentRow = SharedValues.TempAvailableParent.NewRow()
                    TempAvailableParentRow.Item("Node_Num") = siblingRow.Item("Node_Num")
                    TempAvailableParentRow.Item("Node_Desc") = siblingRow.Item("Node_Desc")
                    TempAvailableParentRow.Item("Node_Type") = siblingRow.Item("Node_Type")
                    TempAvailableParentRow.Item("Create_Date") = siblingRow.Item("Create_Date")
                    TempAvailableParentRow.Item("Create_By") = siblingRow.Item("Create_By")
                    TempAvailableParentRow.Item("Owned_By") = siblingRow.Item("Owned_By")
                    SharedValues.TempAvailableParent.Rows.Add(TempAvailableParentRow)
                    SharedValues.TempAvailableParent.AcceptChanges()
                End If
            Else
                ' The node is absent from the available parents, so it is copied in and can be
                ' chosen as a parent again.
                TempAvailableParentRow = SharedValues.TempAvailableParent.NewRow()
                TempAvailableParentRow.Item("Node_Num") = siblingRow.Item("Node_Num")
                TempAvailableParentRow.Item("Node_Desc") = siblingRow.Item("Node_Desc")
                TempAvailableParentRow.Item("Node_Type") = siblingRow.Item("Node_Type")
                TempAvailableParentRow.Item("Create_Date") = siblingRow.Item("Create_Date")
                TempAvailableParentRow.Item("Create_By") = siblingRow.Item("Create_By")
                TempAvailableParentRow.Item("Owned_By") = siblingRow.Item("Owned_By")
                SharedValues.TempAvailableParent.Rows.Add(TempAvailableParentRow)
                SharedValues.TempAvailableParent.AcceptChanges()
            End If
        Next
    End Sub

#End Region

#Region "Table Transformation"

    ''' <summary>
    ''' Available parents are the node pool minus current parents, children and siblings. Copy()
    ''' produces an independent table with the same rows, so removals here leave TempNodesTable
    ''' intact for TransformChilds.
    ''' </summary>
    Private Sub TransformParents()
        SharedValues.TempAvailableParent = New DataTable
        SharedValues.TempAvailableParent = SharedValues.TempNodesTable.Copy()
        For Each ParentDR As DataRow In SharedValues.TempParentTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, CInt(ParentDR.Item("Node_Num")))
        Next
        For Each ChildDr As DataRow In SharedValues.TempChildTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, CInt(ChildDr.Item("Node_Num")))
        Next
        For Each SiblingDr As DataRow In SharedValues.TempSiblingTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableParent, CInt(SiblingDr.Item("Node_Num")))
        Next
    End Sub

    ''' <summary>
    ''' Available children are the pool minus current parents, every child of each parent, current
    ''' children and current siblings. The parents' children need one extra SEL_CHILD_NODE_NP query
    ''' per parent; two parents, for example, mean two queries.
    ''' </summary>
    Private Sub TransformChilds()
        SharedValues.TempAvailableChild = New DataTable
        SharedValues.TempAvailableChild = SharedValues.TempNodesTable.Copy()
        Dim TC As DataRowCollection
        For Each ParentDr As DataRow In SharedValues.TempParentTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableChild, CInt(ParentDr.Item("Node_Num")))

            CommonNodes = New CommonFunctions(Connection.Provider, Connection.Strings)
            TC = CommonNodes.SEL_CHILD_NODE_NP(CInt(ParentDr.Item("Node_Num"))).Rows

            For Each Dr As DataRow In TC
                RemoveNodesFromTable(SharedValues.TempAvailableChild, CInt(Dr.Item("Node_Num")))
            Next
        Next
        For Each ChildDr As DataRow In SharedValues.TempChildTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableChild, CInt(ChildDr.Item("Node_Num")))
        Next
        For Each SiblingDr As DataRow In SharedValues.TempSiblingTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableChild, CInt(SiblingDr.Item("Node_Num")))
        Next
    End Sub

    Private Sub TransformSiblings()
        SharedValues.TempAvailableSibling = New DataTable
        ' Unlike the other two lists, this one comes from its own query rather than
        ' TempNodesTable, and it gets its own blank first row. It reads ParamNodeString, which is
        ' set only in Page_Load.
        SharedValues.TempAvailableSibling = SiblingOnChild(CInt(ParamNodeString))

        Dim DrDefault As DataRow
        DrDefault = SharedValues.TempAvailableSibling.NewRow()
        DrDefault.Item("Node_Desc") = ""
        DrDefault.Item("Node_Num") = -1111111
        SharedValues.TempAvailableSibling.Rows.InsertAt(DrDefault, 0)

        For Each SiblingDr As DataRow In SharedValues.TempSiblingTable.Rows
            RemoveNodesFromTable(SharedValues.TempAvailableSibling, CInt(SiblingDr.Item("Node_Num")))
        Next
    End Sub

    ''' <summary>
    ''' Removes the first row whose Node_Num matches and commits with AcceptChanges. A number not in
    ''' the table is a no-op, so callers may pass nodes that were never there. If two rows share a
    ''' number, one call removes only one of them.
    ''' </summary>
    Private Sub RemoveNodesFromTable(ByRef Table As DataTable, ByVal Node As Int32)
        If Table.Select("Node_Num=" & Node).Length > 0 Then
            Table.Rows.Remove(Table.Select("Node_Num=" & Node)(0))
            Table.AcceptChanges()
        End If
    End Sub


#End Region

#Region "Load Method"

    ''' <summary>
    ''' Builds the first-load layout: one table row with three cells, Parent (33%), Sibling (33%)
    ''' and Child (34%), from left to right. DrawAjaxItemsInPanel reproduces this markup by hand, so
    ''' a layout change must be made in both places.
    ''' </summary>
    Private Sub LoadParentChildSiblingNodes()

        Dim BaseTable As New Table
        Dim BaseRow As New TableRow
        Dim BaseCell As TableCell

        BaseCell = New TableCell
        BaseCell.Attributes.Add("style", "vertical-align:top; height:100%; text-align:center; width:33% ")
        DrawParentItemsInPanel(BaseCell, SharedValues.TempParentTable)
        BaseRow.Controls.Add(BaseCell)

        BaseCell = New TableCell
        BaseCell.Attributes.Add("style", "vertical-align:top; height:100%; text-align:center; width:33% ")
        DrawSiblingItemsInPanel(BaseCell, SharedValues.TempSiblingTable)
        BaseRow.Controls.Add(BaseCell)

        BaseCell = New TableCell
        BaseCell.Attributes.Add("style", "vertical-align:top; height:100%; text-align:center; width:34% ")
        DrawChildItemsInPanel(BaseCell, SharedValues.TempChildTable)
        BaseRow.Controls.Add(BaseCell)

        BaseTable.Attributes.Add("style", "width:100%;height:170px; ")
        BaseTable.Controls.Add(BaseRow)

        ' Built on first load only (its lists live in SharedValues): it keeps no view state, which a postback could not place.
        BaseTable.EnableViewState = False
        ' SaveNodes calls this method again after saving, which adds the block to MainPanel for
        ' that response.
        MainPanel.Controls.Add(BaseTable)
    End Sub

    ''' <summary>
    ''' Expects SELECT_NODES_INFO to return at least one row, otherwise Rows(0) throws. NODE_DESC,
    ''' NODE_TYPE, NODE_STATUS, OWNED_BY and CREATE_DATE go through CStr, CInt or CDate, so a DBNull
    ''' there throws. Only SYNOPSIS and ICON are checked for null.
    ''' </summary>
    Private Sub LoadNodeDetail(ByVal NodeId As Integer)
        Dtable = CommonNodes.SELECT_NODES_INFO(NodeId)
        txtDescription.Text = CStr(Dtable.Rows(0).Item("NODE_DESC"))
        drpNodeType.SelectedValue = CStr(Dtable.Rows(0).Item("NODE_TYPE"))
        If Not IsDBNull(Dtable.Rows(0).Item("SYNOPSIS")) Then
            txtSynopsis.Text = CStr(Dtable.Rows(0).Item("SYNOPSIS"))
        Else
            txtSynopsis.Text = ""
        End If
        ' Setting SelectedValue to a value absent from the bound items throws in ASP.NET, so the
        ' stored status and owner must exist among the drop-down items.
        drpStatus.SelectedValue = CStr(Dtable.Rows(0).Item("NODE_STATUS"))
        drpOwner.SelectedValue = CStr(Dtable.Rows(0).Item("OWNED_BY"))
        PrevOwner = CInt(Dtable.Rows(0).Item("OWNED_BY"))
        CreateDate = CDate(Dtable.Rows(0).Item("CREATE_DATE"))

        ' The name shown is the owner text after its last comma. For "Last, First" the comma is at
        ' zero-based 4, so Mid starts at one-based 6, the space, and yields " First". With no
        ' comma, LastIndexOf is -1 and the whole text is used. The length argument may exceed what
        ' remains, which Mid accepts. The date is shown day/month/year, plus hours, minutes and
        ' the AM/PM designator.
        lblCreationDetailValue.Text = "Created By " & (Mid(drpOwner.SelectedItem.Text, (drpOwner.SelectedItem.Text.LastIndexOf(",") + 2), drpOwner.SelectedItem.Text.Length - drpOwner.SelectedItem.Text.LastIndexOf(",") + 1)) & " on " & Format(CDate(Dtable.Rows(0).Item("CREATE_DATE")), "dd/MM/yyyy") & " at " & Format(CDate(Dtable.Rows(0).Item("CREATE_DATE")), "HH:mm tt")

        ' Icon bytes go to SharedValues.ImageData, which ../showimage.aspx is pointed at. A null
        ' icon clears ImageData, so no earlier picture carries over into the save.
        If Not IsDBNull(Dtable.Rows(0).Item("ICON")) Then
            SharedValues.ImageData = CType(Dtable.Rows(0).Item("ICON"), Byte())
            imgNode.ImageUrl = "../showimage.aspx"
        Else
            SharedValues.ImageData = Nothing
        End If
    End Sub

    Private Sub FillOwnerDropDown()
        ' Owners come from the first table of the user query, with USER_NAME shown and User_ID as
        ' the value. OWNED_BY must match one of those ids.
        Dtable = ObjUser.GetAllLanmetecUsers().Tables(0)
        drpOwner.DataSource = Dtable
        drpOwner.DataTextField = "USER_NAME"
        drpOwner.DataValueField = "User_ID"
        drpOwner.DataBind()
    End Sub

    Private Sub FillNodeType()
        drpNodeType.DataSource = ObjNode.GetNodeTypes()
        drpNodeType.DataTextField = "TYPE_DESC"
        drpNodeType.DataValueField = "TYPE_CODE"
        drpNodeType.DataBind()
    End Sub

    ''' <summary>
    ''' A newly uploaded file replaces the icon; otherwise ImageData keeps what LoadNodeDetail or
    ''' ConvertBMP put there. DeleteAddNodeStructure then receives all seven SharedValues tables,
    ''' UPDATE_MMNODES writes the scalar fields and the icon, and the panels are redrawn.
    ''' </summary>
    Public Sub SaveNodes()
        Dim myStream As IO.Stream = FileUpd.PostedFile.InputStream
        Dim nFileLen As Integer = FileUpd.PostedFile.ContentLength
        If nFileLen > 0 Then
            SharedValues.Content = FileUpd.PostedFile.ContentType
            ' The buffer is sized exactly to ContentLength, e.g. a 2048-byte upload gives indexes
            ' 0 to 2047.
            Dim myData(nFileLen - 1) As Byte
            myStream.Read(myData, 0, nFileLen)
            SharedValues.ImageData = myData
            imgNode.ImageUrl = "../showimage.aspx"
        End If
        ' The timestamp uses Multilingual.InsertDatePattern, and the user id is again taken from
        ' the numeric identity name.
        ObjNode.DeleteAddNodeStructure(SharedValues.NodeNum, CInt(User.Identity.Name), Format(Now, CStr(Multilingual.InsertDatePattern)), SharedValues.TempNodesTable, SharedValues.TempParentTable, SharedValues.TempSiblingTable, SharedValues.TempChildTable, SharedValues.TempAvailableParent, SharedValues.TempAvailableChild, SharedValues.TempAvailableSibling, CInt(drpOwner.SelectedValue), txtDescription.Text)
        ObjNode.UPDATE_MMNODES(SharedValues.NodeNum, txtDescription.Text, drpNodeType.SelectedValue, drpStatus.SelectedValue, txtSynopsis.Text, CreateDate, CInt(drpOwner.SelectedValue), SharedValues.ImageData, SharedValues.Content)
        LoadParentChildSiblingNodes()
    End Sub

#End Region

#Region "Draw Control"

    ''' <summary>
    ''' Moves one node between lists. For a positive Node_Num, the six source columns are copied
    ''' into a new destination row and the source row is removed. The source must contain that
    ''' number, or Select(...)(0) throws. For zero or below, such as the -1111111 blank, nothing is
    ''' copied; only the source row goes. For example, picking 42 as a parent moves row 42 from
    ''' TempAvailableParent to TempParentTable.
    ''' </summary>
    Private Sub AddDeleteRows(ByVal Node_Num As Int32, ByVal SourceTable As DataTable, ByVal DestinationTable As DataTable)
        If Node_Num > 0 Then
            Dim TempRow As DataRow
            TempRow = DestinationTable.NewRow
            Dim tempSourceDr As DataRow
            tempSourceDr = SourceTable.Select("Node_Num=" & Node_Num)(0)
            TempRow.Item("Node_Num") = tempSourceDr.Item("Node_Num")
            TempRow.Item("Node_Desc") = tempSourceDr.Item("Node_Desc")
            TempRow.Item("Node_Type") = tempSourceDr.Item("Node_Type")
            TempRow.Item("Create_Date") = tempSourceDr.Item("Create_Date")
            TempRow.Item("Create_By") = tempSourceDr.Item("Create_By")
            TempRow.Item("Owned_By") = tempSourceDr.Item("Owned_By")

            DestinationTable.Rows.Add(TempRow)

            SourceTable.Rows.Remove(SourceTable.Select("Node_Num=" & Node_Num)(0))
            SourceTable.AcceptChanges()
        Else
            SourceTable.Rows.Remove(SourceTable.Select("Node_Num=" & Node_Num)(0))
            SourceTable.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' ChildDataSource gets the current parents and ParentDataSource the available ones. The
    ''' control's drop-down and button call the client functions AjaxParentControlChange and
    ''' AjaxParentControlDelete with the selected value or the button's name. The trailing "return
    ''' false;" stops the button from posting the form.
    ''' </summary>
    Private Sub DrawParentItemsInPanel(ByVal Tc As TableCell, ByVal Table As DataTable)
        Dim TempParent As ZenleVan.NodeControls
        Dim ParentTextLiteral As LiteralControl

        Dim ParentTable As New Table
        Dim ParentRow As New TableRow
        Dim ParentCell As TableCell

        ParentCell = New TableCell
        TempParent = New ZenleVan.NodeControls
        ' DrawAjaxItemsInPanel gives its control the same ID, and its hand-written span id depends
        ' on this name.
        TempParent.ID = "ParentControl"
        TempParent.ButtonCSS = "gButton"
        TempParent.TextboxCSS = "gTextField"
        TempParent.DropDownAutoPostBack = "False"
        TempParent.DropDownScriptAttributes = "JavaScript:AjaxParentControlChange(this.value);"
        TempParent.ButtonScriptAttributes = "JavaScript:AjaxParentControlDelete(this.name);return false;"
        TempParent.ChildDataSource = Table
        TempParent.ParentDataSource = SharedValues.TempAvailableParent
        TempParent.DataBind()
        PanelParent.Controls.Add(TempParent)

        ' The caption is positioned absolutely with a negative top margin and a white background
        ' so it sits over the column's top border. The empty table after it takes up a line below.
        ParentTextLiteral = New LiteralControl
        ParentTextLiteral.Text = "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Parent: " & ChrW(160) & " </span>" _
        & "<table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> "
        ParentCell.Attributes.Add("style", "vertical-align:top; height:100%;")
        ParentCell.Controls.Add(ParentTextLiteral)

        ' Adding PanelParent here moves it out of its place in the markup and into this cell,
        ' since a control has only one parent.
        ParentCell.Controls.Add(PanelParent)
        ParentRow.Controls.Add(ParentCell)

        ParentTable.Attributes.Add("style", "text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;")
        ParentTable.Controls.Add(ParentRow)

        Tc.Controls.Add(ParentTable)
    End Sub

    ''' <summary>
    ''' Builds the child column the same way as the parent column, wired to the child Ajax
    ''' functions.
    ''' </summary>
    Private Sub DrawChildItemsInPanel(ByVal Tc As TableCell, ByVal Table As DataTable)
        Dim TempChild As ZenleVan.NodeControls
        Dim ChildTextLiteral As LiteralControl

        Dim ChildTable As New Table
        Dim ChildRow As New TableRow
        Dim ChildCell As TableCell

        ChildCell = New TableCell
        TempChild = New ZenleVan.NodeControls
        TempChild.ID = "ChildControl"
        TempChild.ButtonCSS = "gButton"
        TempChild.TextboxCSS = "gTextField"
        TempChild.DropDownAutoPostBack = "False"
        TempChild.DropDownScriptAttributes = "JavaScript:AjaxChildControlChange(this.value);"
        TempChild.ButtonScriptAttributes = "JavaScript:AjaxChildControlDelete(this.name);return false;"
        TempChild.ChildDataSource = Table
        TempChild.ParentDataSource = SharedValues.TempAvailableChild
        TempChild.DataBind()
        ' AddAt(0) places the node control ahead of anything PanelChild already holds from the
        ' markup, whereas the parent and sibling panels append theirs.
        PanelChild.Controls.AddAt(0, TempChild)

        ChildTextLiteral = New LiteralControl
        ChildTextLiteral.Text = "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Child: " & ChrW(160) & " </span>" _
        & "<table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> "
        ChildCell.Attributes.Add("style", "vertical-align:top; height:100%;")
        ChildCell.Controls.Add(ChildTextLiteral)

        ChildCell.Controls.Add(PanelChild)
        ChildRow.Controls.Add(ChildCell)

        ChildTable.Attributes.Add("style", "text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;")
        ChildTable.Controls.Add(ChildRow)

        Tc.Controls.Add(ChildTable)
    End Sub

    ''' <summary>
    ''' Builds the sibling column the same way, wired to the sibling Ajax functions and the
    ''' available sibling list.
    ''' </summary>
    Private Sub DrawSiblingItemsInPanel(ByVal Tc As TableCell, ByVal Table As DataTable)
        Dim TempSibling As ZenleVan.NodeControls
        Dim SiblingTextLiteral As LiteralControl

        Dim SiblingTable As New Table
        Dim SiblingRow As New TableRow
        Dim SiblingCell As TableCell

        SiblingCell = New TableCell
        TempSibling = New ZenleVan.NodeControls
        TempSibling.ID = "SiblingControl"
        TempSibling.ButtonCSS = "gButton"
        TempSibling.TextboxCSS = "gTextField"
        TempSibling.DropDownAutoPostBack = "False"
        TempSibling.DropDownScriptAttributes = "JavaScript:AjaxSiblingControlChange(this.value);"
        TempSibling.ButtonScriptAttributes = "JavaScript:AjaxSiblingControlDelete(this.name);return false;"
        TempSibling.ChildDataSource = Table
        TempSibling.ParentDataSource = SharedValues.TempAvailableSibling
        TempSibling.DataBind()
        PanelSibling.Controls.Add(TempSibling)

        SiblingTextLiteral = New LiteralControl
        SiblingTextLiteral.Text = "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Sibling: " & ChrW(160) & " </span>" _
        & "<table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> "
        SiblingCell.Attributes.Add("style", "vertical-align:top; height:100%;")
        SiblingCell.Controls.Add(SiblingTextLiteral)

        SiblingCell.Controls.Add(PanelSibling)
        SiblingRow.Controls.Add(SiblingCell)

        SiblingTable.Attributes.Add("style", "text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;")
        SiblingTable.Controls.Add(SiblingRow)

        Tc.Controls.Add(SiblingTable)
    End Sub

#End Region

#Region "Draw Control on Ajax Call"

    ''' <summary>
    ''' Builds the whole three-column block as one HTML string for the Ajax methods. The page's own
    ''' panels are not used: fresh NodeControls are bound to SharedValues, rendered to text, and
    ''' wrapped in literal markup that copies the first-load layout.
    ''' </summary>
    Private Function DrawAjaxItemsInPanel() As String
        Dim RenderedParent As String
        Dim RenderedChild As String
        Dim RenderedSibling As String

        Dim TempParent As New Panel
        Dim Parent As New ZenleVan.NodeControls
        Parent.ID = "ParentControl"
        Parent.ButtonCSS = "gButton"
        Parent.TextboxCSS = "gTextField"
        Parent.DropDownAutoPostBack = "False"
        Parent.DropDownScriptAttributes = "JavaScript:AjaxParentControlChange(this.value);"
        Parent.ButtonScriptAttributes = "JavaScript:AjaxParentControlDelete(this.name);return false;"
        Parent.ChildDataSource = SharedValues.TempParentTable
        Parent.ParentDataSource = SharedValues.TempAvailableParent
        Parent.DataBind()
        TempParent.Controls.Add(Parent)

        ' RenderControl writes the Panel and its NodeControls into the StringWriter, and only the
        ' resulting text is kept.
        Dim swParent As New IO.StringWriter
        Dim htmlParent As New HtmlTextWriter(swParent)
        TempParent.RenderControl(htmlParent)
        RenderedParent = swParent.ToString

        Dim TempChild As New Panel

        Dim Child As New ZenleVan.NodeControls
        Child.ID = "ChildControl"
        Child.ButtonCSS = "gButton"
        Child.TextboxCSS = "gTextField"
        Child.DropDownAutoPostBack = "False"
        Child.DropDownScriptAttributes = "JavaScript:AjaxChildControlChange(this.value);"
        Child.ButtonScriptAttributes = "JavaScript:AjaxChildControlDelete(this.name);return false;"
        Child.ChildDataSource = SharedValues.TempChildTable
        Child.ParentDataSource = SharedValues.TempAvailableChild
        Child.DataBind()
        TempChild.Controls.Add(Child)

        Dim swChild As New IO.StringWriter
        Dim htmlChild As New HtmlTextWriter(swChild)
        TempChild.RenderControl(htmlChild)
        RenderedChild = swChild.ToString

        Dim TempSibling As New Panel

        Dim SiblingControl As New ZenleVan.NodeControls
        SiblingControl.ID = "SiblingControl"
        SiblingControl.ButtonCSS = "gButton"
        SiblingControl.TextboxCSS = "gTextField"
        SiblingControl.DropDownAutoPostBack = "False"
        SiblingControl.DropDownScriptAttributes = "JavaScript:AjaxSiblingControlChange(this.value);"
        SiblingControl.ButtonScriptAttributes = "JavaScript:AjaxSiblingControlDelete(this.name);return false;"
        SiblingControl.ChildDataSource = SharedValues.TempSiblingTable
        SiblingControl.ParentDataSource = SharedValues.TempAvailableSibling
        SiblingControl.DataBind()
        TempSibling.Controls.Add(SiblingControl)

        Dim swSibling As New IO.StringWriter
        Dim htmlSibling As New HtmlTextWriter(swSibling)
        TempSibling.RenderControl(htmlSibling)
        RenderedSibling = swSibling.ToString

        'Adding Parent Data
        RenderedParent = "<table border=""0"" style=""width:100%;height:170px; "">" & "<tr>" & _
            "<td style=""vertical-align:top; height:100%; text-align:center; width:33% """ & _
            "><table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;"">" & _
            "<tr>" & _
            "<td style=""vertical-align:top; height:100%;"">" & _
            "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Parent: " & ChrW(160) & " </span>" & _
            "<table  style=""text-align:left;width:100%;""><tr><td></td></tr></table>" & _
            "<div id=""ctl00_ContentPlaceHolder1_PanelParent"" style=""height:100%;width:100%;overflow:auto;text-align:center;"">" & _
            "<span id=""ctl00_ContentPlaceHolder1_ParentControl"">" & RenderedParent

        'Adding Sibling Data
        RenderedSibling = "</td>" & "</tr>" & "</table>" & "</td>" & _
            "<td style=""vertical-align:top; height:100%; text-align:center; width:33% """ & _
            "><table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;"">" & _
            "<tr>" & _
            "<td style=""vertical-align:top; height:100%;"">" & _
            "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Sibling: " & ChrW(160) & " </span>" & _
            "<table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> " & _
            "<div id=""ctl00_ContentPlaceHolder1_PanelSibling"" style=""height:100%;width:100%;overflow:auto;text-align:center;"">" & _
            "<span id=""ctl00_ContentPlaceHolder1_SiblingControl"">" & RenderedSibling

        'Adding Child Data
        RenderedChild &= "</span><br /><div style=""text-align:right;"">" & _
            "<input name=""ctl00$ContentPlaceHolder1$btnNewChild"" type=""button"" id=""ctl00_ContentPlaceHolder1_btnNewChild"" value=""New Child"" class=""gButton"" onclick=""javascript:window.open('NewChildNode.aspx','NewNodeWindowP','height=150,width=350,status=0,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0'); "" />" & _
            "</div>"

        ' The sibling and child pieces each open by closing the previous column's cell and tables,
        ' so the Parent, Sibling, Child order in the Return is required. The child piece is built
        ' in two steps: the New Child button is appended first, then this header is prefixed. The
        ' ctl00_ContentPlaceHolder1_ ids copy the names ASP.NET gives these controls inside that
        ' content placeholder, and must change if the container does.
        RenderedChild = "</td>" & "</tr>" & "</table>" & "</td>" & _
            "<td style=""vertical-align:top; height:100%; text-align:center; width:34% """ & _
            "><table border=""0"" style=""text-align:left; width:100%; height:100%;border:1px;border-color:Gray; border-style:solid;"">" & _
            "<tr>" & _
            "<td style=""vertical-align:top; height:100%;"">" & _
            "<span  class=""gNormalText"" style=""position:absolute; margin-top:-10px;background-color:#FFFFFF""> " & ChrW(160) & " Child: " & ChrW(160) & " </span>" & _
            "<table  style=""text-align:left;width:100%;""><tr><td></td></tr></table> " & _
            "<div id=""ctl00_ContentPlaceHolder1_PanelChild"" style=""height:100%;width:100%;overflow:auto;text-align:center;"">" & _
            "<span id=""ctl00_ContentPlaceHolder1_ChildControl"">" & RenderedChild
        ' Closes the child column and then the outer table that the parent piece opened.
        RenderedChild &= "</td>" & "</tr>" & vbTab & _
                          "</table></td></tr></table>"
        'End of Adding Child Data

        Return RenderedParent & RenderedSibling & RenderedChild
    End Function

#End Region

#Region "Error"

    ''' <summary>
    ''' Any unhandled error raised during this page's lifecycle, such as a failed CInt or a missing
    ''' row, sends the browser to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

#End Region

End Class
