Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports BrateZo
Imports MM_CommonFunctions
Imports MM_Nodes
Imports MM_Searches

''' <summary>
''' Shows a grid of table definitions chosen by an access dropdown and narrowed by a time-period
''' dropdown. The three sources are data for the current node, the signed-in user's own tables, or
''' every table the user reaches through node and table grants. Page_Load rebinds on every request
''' through BindGrid_ComboSelectIndexChanged. Each loader stores its source in Dtable or
''' TableDefTable, binds GrdDataTable and toggles the empty label. GrdDataTable_ItemCreated reads
''' those same fields while binding to set each row's watch, lock and delete icons, and row image
''' buttons redirect to other pages.
''' </summary>
Public Class Nodal_Display_MyData
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Access choice: "1" is data for the current node, "2" is tables the user controls, "3" is
    ''' tables reached through grants.
    ''' </summary>
    Protected WithEvents drpTableAccess As Global.System.Web.UI.WebControls.DropDownList
    ''' <summary>
    ''' Time-period filter where "-1" means no filter; its value feeds the node and controlled
    ''' loaders, while its display text feeds the grant filter in TablesIAccess.
    ''' </summary>
    Protected WithEvents drpTableTypes As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents lblNoTableData As Global.System.Web.UI.WebControls.Label
    Protected WithEvents GrdDataTable As Global.System.Web.UI.WebControls.DataGrid
    Protected WithEvents NewNodeButton As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Signed-in identity name; the loaders convert it with CInt, so it must be numeric.
    ''' </summary>
    Dim UserID As String
    Dim Provider As String
    Dim connection As String
    ''' <summary>
    ''' Last table bound by DataForNode, TablesIControl or LoadTableList; GrdDataTable_ItemCreated
    ''' scans it for access choices "1" and "2".
    ''' </summary>
    Dim Dtable As DataTable
    Dim OTables As PseudoTables
    Dim OCommon As CommonFunctions
    Dim ONodes As Nodes
    Dim UserType As String

    ''' <summary>
    ''' Node numbers gathered by TablesIAccess and kept free of duplicates by AddItemToList.
    ''' </summary>
    Dim NodeNumList As New ArrayList
    ''' <summary>
    ''' Union of table definitions built by TablesIAccess; GrdDataTable_ItemCreated also scans it
    ''' for access choice "3".
    ''' </summary>
    Dim TableDefTable As DataTable
    ''' <summary>
    ''' Current node taken from the query string; it stays 0 when Nodal_ID is absent or empty.
    ''' </summary>
    Dim Nodal_ID As Integer

    Dim oSearch As Search

    ''' <summary>
    ''' Registers a client script once per key so the panel opens minimized or maximized according
    ''' to the DtM query value; any other value registers nothing.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Dim ScriptManager As ClientScriptManager = Page.ClientScript

        If Not IsNothing(Request.QueryString("DtM")) Then
            If Request.QueryString("DtM") = "MIN" Then
                If Not ScriptManager.IsStartupScriptRegistered(Me.GetType(), _
                  "MinimizeWindowNodal") Then
                    ScriptManager.RegisterStartupScript(Me.GetType(), _
                        "MinimizeWindowNodal", _
                        "MinimizeWindowNodal('TDTable0','TDTable','TDTable2');", True)
                End If
            ElseIf Request.QueryString("DtM") = "MAX" Then
                If Not ScriptManager.IsStartupScriptRegistered(Me.GetType(), _
                  "FullWindowNodal") Then
                    ScriptManager.RegisterStartupScript(Me.GetType(), _
                        "FullWindowNodal", _
                        "FullWindowNodal('Alerts','Data','Metrics','Nodes','Table');", True)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' On first load, DtTV and DtAV from the query string override the defaults. On postback, the
    ''' grid is rebound from the dropdowns before the change handlers run, so a changed dropdown
    ''' binds the grid twice.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        UserID = Page.User.Identity.Name
        ' Session must hold UserType; a missing entry throws here and Page_Error redirects to the
        ' exception page.
        UserType = Session("UserType").ToString.ToUpper

        If Not (Request.QueryString("Nodal_ID") = "") Then
            Nodal_ID = Request.QueryString("Nodal_ID")
        End If

        Provider = ConfigurationManager.AppSettings("Provider")
        connection = ConfigurationManager.AppSettings("ConnectionString")
        OTables = New PseudoTables(Provider, connection)
        ONodes = New Nodes(Provider, connection)
        OCommon = New CommonFunctions(Provider, connection)
        oSearch = New Search(Provider, connection)
        If Page.IsPostBack = False Then

            ' With DtTV set and DtAV absent, the grid is first bound with the access dropdown's
            ' markup default and then bound again by DataForNode below.
            If Not IsNothing(Request.QueryString("DtTV")) Then
                drpTableTypes.SelectedValue = Request.QueryString("DtTV")
                BindGrid_ComboSelectIndexChanged()
            Else
                drpTableTypes.SelectedValue = "-1"
            End If

            If Not IsNothing(Request.QueryString("DtAV")) Then
                drpTableAccess.SelectedValue = Request.QueryString("DtAV")
                BindGrid_ComboSelectIndexChanged()
            Else
                drpTableAccess.SelectedValue = "1"
                DataForNode()
            End If
        Else
            BindGrid_ComboSelectIndexChanged()
        End If

        ' Relies on a bind earlier in this request having set GrdDataTable.DataSource.
        SharedValues.SharedSearchTab = oSearch.GetSerchTab(GrdDataTable.DataSource)

        Dim UserId1 As Integer
        UserId1 = Session("userid")
        ' A "V" grant on the current node hides the create button; Nodal_ID 0 is passed when no
        ' node was given.
        ViewState("GRANTTYPEDT") = OCommon.GET_GRANT_FOR_NODE(UserId1, "N", Nodal_ID)
        If ViewState("GRANTTYPEDT") = "V" Then
            NewNodeButton.Visible = False
        Else
            NewNodeButton.Visible = True
        End If
    End Sub


    Public Sub TablesIControl()
        Dtable = OTables.GetAllTableThatIControl(CInt(UserID))
        GrdDataTable.DataSource = Dtable
        GrdDataTable.DataBind()
        GridVisibility(Dtable)
    End Sub

    ''' <summary>
    ''' The row's first cell holds the table number, so the text "42" gives RefNo 42. Deletion needs
    ''' the same two conditions that make GrdDataTable_ItemCreated show the delete icon, and the
    ''' user is redirected whether or not anything was deleted.
    ''' </summary>
    Protected Sub NavigateToDelete(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Dim RefNo As Integer = Integer.Parse((sender.NamingContainer.Controls(0).Text).ToString)
        If OCommon.Delete_DISPLAY_CONDITION(RefNo, "T", UserID) AndAlso _
           Not OCommon.CheckTableIfAnyRecordExists(RefNo.ToString) Then
            DELETE_TABLE(RefNo)
        End If
        If (Session("NodalID") IsNot Nothing) Then
            Response.Redirect("./NodalDisplay.aspx?Nodal_ID=" & Session("NodalID"))
        Else
            Response.Redirect("./home.aspx")
        End If
    End Sub

    Private Sub DELETE_TABLE(ByVal REFNUMBER As Integer)

        Dim resp As Integer
        resp = OTables.DELETE_MMTABLEDEF(REFNUMBER)

    End Sub

    Public Sub DataForNode()
        ' IIf passes Nothing for type "-1" so the loader returns every time period for the node.
        Dtable = OTables.GetAllDataForNodal(Nodal_ID, IIf(drpTableTypes.SelectedValue = "-1", Nothing, drpTableTypes.SelectedValue))
        GrdDataTable.DataSource = Dtable
        GrdDataTable.DataBind()
        GridVisibility(Dtable)
    End Sub

    ''' <summary>
    ''' First collects node numbers from node grants, adding descendants when GRANT_DOWN is "Y", and
    ''' from controlled nodes, then loads the tables on those nodes. Next it adds directly granted
    ''' tables and then controlled tables, each only if not yet present. A non-Nothing Type then
    ''' filters the result by TIME_PERIOD text.
    ''' </summary>
    Public Sub TablesIAccess(Optional ByVal Type As String = Nothing)
        ' Starts empty so GetTablesOnNodeList adopts the first query result and its columns.
        TableDefTable = New DataTable
        Dim GrantedNodeTable As DataTable = OCommon.GetAllGrantedNodesForUser(CInt(UserID))
        Dim AllNodesForUser As DataTable
        Dim TableUnderNodes As DataTable
        Dim GrantedTableForUser As DataTable
        Dim GrantDataRow As DataRow
        Dim NodeControlDataRow As DataRow
        Dim GrantedTableDataRow As DataRow

        For Each GrantDataRow In GrantedNodeTable.Rows
            If GrantDataRow("GRANT_DOWN") = "Y" Then
                GetGrantedNodesDownLevel(GrantDataRow("GRANT_REF"))
            Else
                AddItemToList(GrantDataRow("GRANT_REF"))
            End If
        Next

        AllNodesForUser = ONodes.GetAllNodeThatIControl(CInt(UserID)).Tables(0)

        For Each NodeControlDataRow In AllNodesForUser.Rows
            AddItemToList(NodeControlDataRow("NODE_NUM"))
        Next

        ' Must run before the granted-table and controlled-table steps, which look in
        ' TableDefTable for table numbers already present.
        GetTablesOnNodeList(NodeNumList)

        GrantedTableForUser = OCommon.GetAllGrantedTableForUser(CInt(UserID))

        For Each GrantedTableDataRow In GrantedTableForUser.Rows

            GetTablesOnGrantedTables(GrantedTableDataRow("GRANT_REF"))

        Next

        TableUnderNodes = OTables.GetAllTableThatIControl(CInt(UserID))

        CheckExistanceOfTableNum(TableUnderNodes)

        If Type Is Nothing Then
            GrdDataTable.DataSource = TableDefTable
            GrdDataTable.DataBind()
            GridVisibility(TableDefTable)
        Else
            ' Type is the dropdown's display text, so it must equal TIME_PERIOD exactly; a text T
            ' gives the filter TIME_PERIOD ='T'.
            TableDefTable.DefaultView.RowFilter = "TIME_PERIOD ='" & Type & "'"
            GrdDataTable.DataSource = TableDefTable.DefaultView.ToTable
            GrdDataTable.DataBind()
            ' ToTable yields a filtered copy, leaving the full TableDefTable for the icon scan in
            ' GrdDataTable_ItemCreated.
            GridVisibility(CType(GrdDataTable.DataSource, DataTable))
        End If
    End Sub

    ''' <summary>
    ''' Drops rows of Table whose TableNo is already in TableDefTable, then merges the rest so no
    ''' table is listed twice. With TableDefTable holding 5 and 7 and Table holding 5 and 9, row 5
    ''' is dropped and the result holds 5, 7 and 9.
    ''' </summary>
    Private Sub CheckExistanceOfTableNum(ByRef Table As DataTable)
        For Each DtRows As DataRow In Table.Rows
            If TableDefTable.Select("TableNo=" & DtRows("TableNo")).Length <> 0 Then
                DtRows.Delete()
            End If
        Next
        ' AcceptChanges removes the rows marked deleted so Merge does not carry them over.
        Table.AcceptChanges()
        TableDefTable.Merge(Table)
    End Sub


    ''' <summary>
    ''' While TableDefTable has no rows, each query result replaces it; once it has rows, later
    ''' results are merged in.
    ''' </summary>
    Private Sub GetTablesOnNodeList(ByVal NodeList As ArrayList)
        Dim i As Integer
        For i = 0 To NodeList.Count - 1
            If TableDefTable.Rows.Count = 0 Then
                TableDefTable = OTables.GetTableDefOnNodes(NodeList.Item(i))
            Else
                TableDefTable.Merge(OTables.GetTableDefOnNodes(NodeList.Item(i)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a granted table only when its number is not already listed, for example when it was
    ''' already found on a granted node.
    ''' </summary>
    Private Sub GetTablesOnGrantedTables(ByVal GrantedTables As Integer)
        If TableDefTable.Select("TABLENO=" & GrantedTables).Length = 0 Then
            TableDefTable.Merge(OTables.GetTableDefOnTable(GrantedTables))
        End If
    End Sub

    ''' <summary>
    ''' Appends NodeNumber only if absent, so adding 3, 8 and 3 leaves 3 and 8 in that order.
    ''' </summary>
    Private Sub AddItemToList(ByVal NodeNumber As Integer)
        If NodeNumList.IndexOf(NodeNumber) = -1 Then
            NodeNumList.Insert(NodeNumList.Count, NodeNumber)
        End If
    End Sub

    ''' <summary>
    ''' Depth-first walk that adds Node, then each child row's NODE_FROM, and recurses into its
    ''' NODE_To, so every node reached through the child rows joins NodeNumList.
    ''' </summary>
    Private Sub GetGrantedNodesDownLevel(ByVal Node As Integer)
        AddItemToList(Node)
        Dim ChildNodes As DataTable = OCommon.SELECT_MMNODESTRUCTURE_CHILDNODES(Node, Nothing, False)
        Dim ChildNodeRow As DataRow

        For Each ChildNodeRow In ChildNodes.Rows
            AddItemToList(ChildNodeRow("NODE_FROM"))
            GetGrantedNodesDownLevel(ChildNodeRow("NODE_To"))
        Next
    End Sub

    Private Sub GridVisibility(ByVal DTable As DataTable)
        If DTable.Rows.Count > 0 Then
            GrdDataTable.Visible = True
            lblNoTableData.Visible = False
        Else
            GrdDataTable.Visible = False
            lblNoTableData.Visible = True
        End If
    End Sub


    Protected Sub drpTableAccess_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpTableAccess.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
    End Sub

    ''' <summary>
    ''' Type "-1" uses the unfiltered loaders. Otherwise choice "2" filters by the type value and
    ''' choice "3" by its display text. Choice "1" always calls DataForNode, which reads the type
    ''' itself, and unknown access values bind nothing.
    ''' </summary>
    Private Sub BindGrid_ComboSelectIndexChanged()
        If drpTableTypes.SelectedValue = "-1" Then
            Select Case drpTableAccess.SelectedValue
                Case "1"
                    DataForNode()
                Case "2"
                    TablesIControl()
                Case "3"
                    TablesIAccess()
            End Select
        Else
            Select Case drpTableAccess.SelectedValue
                Case "1"
                    DataForNode()
                Case "2"
                    LoadTableList(drpTableTypes.SelectedValue)
                Case "3"
                    TablesIAccess(drpTableTypes.SelectedItem.Text)
            End Select
        End If
    End Sub

    Private Sub LoadTableList(ByVal TPeriod As String)
        Dtable = OTables.GetAllTableThatIControlType(CInt(UserID), TPeriod).Tables(0)
        GrdDataTable.DataSource = Dtable
        GrdDataTable.DataBind()
        GridVisibility(Dtable)
    End Sub

    ''' <summary>
    ''' Passes the current node as Nval so the new table definition is created under it.
    ''' </summary>
    Protected Sub NewNodeButton_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewNodeButton.ServerClick
        If Not (Request.QueryString("Nodal_ID") = "") Then
            Nodal_ID = Request.QueryString("Nodal_ID")
            Response.Redirect("./Table/AddNewTableDefinition.aspx?Nval=" & Nodal_ID)
        Else
            Response.Redirect("./Table/AddNewTableDefinition.aspx")
        End If
    End Sub

    Protected Sub drpTableTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpTableTypes.SelectedIndexChanged
        BindGrid_ComboSelectIndexChanged()
    End Sub

    Protected Sub NavigateToTableWatch(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        If Request.QueryString("FEV") = "INF" Then
            Response.Redirect("~/alert/watchDocument.aspx?RefNo=" & sender.NamingContainer.Controls(0).Text.ToString & "&TYPE=T")
        Else
            Response.Redirect("~/alert/watchDocument.aspx?RefNo=" & sender.NamingContainer.Controls(0).Text.ToString & "&TYPE=T")
        End If
    End Sub

    Protected Sub NavigateToGrant(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("./Common/Grant.aspx?GrantRef=" & sender.NamingContainer.Controls(0).Text & "&GrantType=T")
    End Sub

    Protected Sub NavigateToNewTable(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("./Table/AddNewTableDefinition.aspx?RefNo=" & sender.NamingContainer.Controls(0).Text)
    End Sub

    Protected Sub NavigateToColumnDef(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Response.Redirect("./DataGridDataEntry/DataSummary.aspx?TabNo=" & sender.NamingContainer.Controls(0).Text)
    End Sub

    ''' <summary>
    ''' Any unhandled error in this control sends the user to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    ''' <summary>
    ''' DataItem is set only while rows are being data-bound, so icons are configured only for rows
    ''' bound in this request. Column 5 holds the image buttons, with control 1 the watch, 7 the
    ''' grant lock and 9 delete, and DataItem(1) is the table number.
    ''' </summary>
    Protected Sub GrdDataTable_ItemCreated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles GrdDataTable.ItemCreated
        If (e.Item.ItemType = ListItemType.Item) Or (e.Item.ItemType = ListItemType.AlternatingItem) Then
            Dim item As DataGridItem = e.Item

            If Not e.Item.DataItem Is Nothing Then
                ' A green eye marks tables the user already watches.
                If OCommon.CheckDocHasWatch(CInt(UserID), "T", e.Item.DataItem(1).ToString) = True Then
                    CType(e.Item.Controls(5).Controls(1), ImageButton).ImageUrl = "~/images/eye_Icon_green.gif"
                    CType(e.Item.Controls(5).Controls(1), ImageButton).ToolTip = "Click to view the watch."
                End If

                e.Item.ToolTip = OTables.GET_TABLE_SYNOPSIS_TAB(e.Item.DataItem(1))

                ' The lock shows only when the grant condition holds; GRANTS_DISPLAY_REDLOCK picks
                ' red or green.
                If OCommon.GRANTS_DISPLAY_LOCK_CONDITION(e.Item.DataItem(1), "T", UserID) Then
                    If OCommon.GRANTS_DISPLAY_REDLOCK(e.Item.DataItem(1), "T", UserID) Then
                        CType(e.Item.Controls(5).Controls(7), ImageButton).ImageUrl = "~/images/Lock_Red_Icon.gif"
                        CType(e.Item.Controls(5).Controls(7), ImageButton).ToolTip = "click to edit the grant."
                        CType(e.Item.Controls(5).Controls(7), ImageButton).Visible = True
                    Else
                        CType(e.Item.Controls(5).Controls(7), ImageButton).ImageUrl = "~/images/Lock_Green_Icon.gif"
                        CType(e.Item.Controls(5).Controls(7), ImageButton).ToolTip = "click to edit the grant."
                        CType(e.Item.Controls(5).Controls(7), ImageButton).Visible = True
                    End If
                Else
                    CType(e.Item.Controls(5).Controls(7), ImageButton).Visible = False
                End If

                Dim Dtable2 As System.Data.DataTable
                Dtable2 = Nothing

                ' Choices "1" and "2" bind from Dtable and choice "3" from TableDefTable, so the
                ' scan uses the table the grid came from.
                If CInt(drpTableAccess.SelectedValue) = 1 Or CInt(drpTableAccess.SelectedValue) = 2 Then
                    Dtable2 = Dtable
                Else
                    Dtable2 = TableDefTable
                End If

                Dim i As Integer
                ' Looks for the source row with the same table number in column 1; the delete
                ' button is set only on a match.
                For i = 0 To Dtable2.Rows.Count - 1
                    If Dtable2.Rows(i).Item(1).ToString = e.Item.DataItem(1).ToString Then
                        If OCommon.Delete_DISPLAY_CONDITION(e.Item.DataItem(1), "T", UserID) Then
                            Dim HasRecord As Boolean = OCommon.CheckTableIfAnyRecordExists(Dtable2.Rows(i).Item(1).ToString)
                            ' A table with records gets a blank, inert delete button. An empty
                            ' table whose delete condition holds gets the delete icon guarded by a
                            ' confirm prompt.
                            If HasRecord = True Then
                                CType(e.Item.Controls(5).Controls(9), ImageButton).ImageUrl = "~/images/Blank_Icon.gif"
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Width = 12
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMouseOver", _
                                                                                                  "javascript:this.style.cursor='default';")
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMousedown", _
                                                                                                  "javascript:this.disabled='true';")
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMouseup", _
                                                                                                  "javascript:this.disabled='false';")
                            Else
                                CType(e.Item.Controls(5).Controls(9), ImageButton).ImageUrl = "~/images/Delete_Icon.gif"
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMouseOver", _
                                                                                                  "javascript:this.style.cursor='Hand';")
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("OnClick", _
                                                                                            "javascript:return confirm('Are you Sure you want to delete this Table?');")
                                CType(e.Item.Controls(5).Controls(9), ImageButton).ToolTip = "Click to delete the item."
                            End If
                        Else
                            CType(e.Item.Controls(5).Controls(9), ImageButton).ImageUrl = "~/images/Blank_Icon.gif"
                            CType(e.Item.Controls(5).Controls(9), ImageButton).Width = 12
                            CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMouseOver", _
                                                                                                  "javascript:this.style.cursor='default';")
                            CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMousedown", _
                                                                                                  "javascript:this.disabled='true';")
                            CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMouseup", _
                                                                                                  "javascript:this.disabled='false';")
                        End If
                    End If
                Next
            End If
        End If
    End Sub

End Class
