Imports System.Configuration
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Data
Imports System.Web
Imports System

Imports BrateZo
Imports MM_CommonFunctions
Imports MM_Nodes

Partial Class Controls_MyData
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Filled from the authenticated identity name and passed to the data methods as the user
    ''' identifier; TablesIFevControl converts it to Integer.
    ''' </summary>
    Private UserID As String
    Private Provider As String
    Private connection As String
    Private Dtable As DataTable
    Private OTables As PseudoTables
    Private OCommon As CommonFunctions
    Private ONodes As Nodes
    Private UserType As String
    ''' <summary>
    ''' Node numbers gathered by TablesIAccess and kept free of duplicates by AddItemToList; each
    ''' request starts with a new, empty list.
    ''' </summary>
    Private NodeNumList As New ArrayList()
    Private TableDefTable As DataTable
    Private oSearch As MM_Searches.Search

    ''' <summary>
    ''' The DtM query value switches between the embedded and expanded views. MIN queues a client
    ''' script that collapses the panel cells, registered under a fixed key so it is emitted once
    ''' per page. MAX redirects to the full-page view.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        Dim cs As ClientScriptManager = Page.ClientScript

        If Not IsNothing(Request.QueryString("DtM")) Then
            If Request.QueryString("DtM") = "MIN" Then
                If Not cs.IsStartupScriptRegistered(Me.GetType(), "MinimizeWindow") Then
                    cs.RegisterStartupScript(Me.GetType(), "MinimizeWindow", "javascript:MinimizeWindow('TDTable0','TDTable','TDTable2');", True)
                End If
            ElseIf Request.QueryString("DtM") = "MAX" Then
                Response.Redirect("./FavouritesNodes/MyInformation.aspx?FEV=INFH")
            End If
        End If

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        UserID = Page.User.Identity.Name

        ' Session("UserType") must be set; if it is Nothing, ToString throws here.
        UserType = Session("UserType").ToString.ToUpper
        Provider = ConfigurationManager.AppSettings("Provider")
        connection = ConfigurationManager.AppSettings("ConnectionString")
        ' The data-access objects are rebuilt on every request because fields do not survive
        ' between requests.
        OTables = New PseudoTables(Provider, connection)
        ONodes = New Nodes(Provider, connection)
        OCommon = New CommonFunctions(Provider, connection)
        oSearch = New MM_Searches.Search(Provider, connection)

        ' On the first request the control shows the controlled tables, or the favourites for
        ' Nodal_id when FEV is INF. It then restores selections passed by the expanded view in
        ' DtTV and DtAV, rebinding after each one; when a value is absent the default is set
        ' without rebinding.
        If Not Page.IsPostBack Then

            If Request.QueryString("FEV") = "INF" Then
                TablesIFevControl(Request.QueryString("Nodal_id"), UserID)
            Else
                TablesIControl()
            End If

            'check if it has come from expansion screens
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
            End If

        Else

            ' On postback the grid is rebuilt from the current dropdown values before any change
            ' handler runs, so a dropdown change binds a second time in its handler.
            BindGrid_ComboSelectIndexChanged()

        End If

        ' Reads GrdDataTable.DataSource, so the value reflects whichever table was bound last in
        ' this request.
        SharedValues.SharedSearchTab = oSearch.GetSerchTab(GrdDataTable.DataSource)

        ' Carries the current access and type selections so the expanded page can restore them
        ' through DtAV and DtTV.
        MaxbtnLink.HRef = "../FavouritesNodes/MyInformation.aspx?FEV=INFH&DtAV=" & drpTableAccess.SelectedValue & "&DtTV=" & drpTableTypes.SelectedValue

    End Sub

    ''' <summary>
    ''' Both parameters are Integer, so the Nodal_id query text and the string UserID are converted
    ''' on the call; non-numeric text throws InvalidCastException.
    ''' </summary>
    Public Sub TablesIFevControl(ByVal nodid As Integer, ByVal UserID As Integer)

        Dtable = OTables.GetAllFevTableThatIControl(nodid, UserID)
        GrdDataTable.DataSource = Dtable
        GrdDataTable.DataBind()
        GridVisibility(Dtable)

    End Sub

    Public Sub TablesIControl()

        ' The FEV=INF check is repeated so that callers other than Page_Load, such as the dropdown
        ' handlers, also get the favourites list.
        If Request.QueryString("FEV") = "INF" Then

            TablesIFevControl(Request.QueryString("Nodal_id"), UserID)

        Else

            Dtable = OTables.GetAllTableThatIControl(UserID)
            GrdDataTable.DataSource = Dtable
            GrdDataTable.DataBind()
            GridVisibility(Dtable)

        End If

    End Sub

#Region "Tables I Access"

    ''' <summary>
    ''' Builds the union of tables the user can reach, in this order: tables on directly granted
    ''' nodes (and on their descendants where GRANT_DOWN is "Y"), tables on nodes the user controls,
    ''' individually granted tables, tables the user controls, and sharable tables. When Type is
    ''' given, it is the time-period text used to filter the rows.
    ''' </summary>
    Public Sub TablesIAccess(Optional ByVal Type As String = Nothing)

        TableDefTable = New DataTable()
        Dim ITable As DataTable
        'Tables i access through Access level
        ITable = OCommon.GetAllGrantedNodesForUser(UserID)


        For Each RO As DataRow In ITable.Rows
            ' GRANT_DOWN "Y" makes the grant cover the whole subtree below the node.
            If RO("GRANT_DOWN") = "Y" Then
                GetGrantedNodesDownLevel(RO("GRANT_REF"))
            Else
                AddItemToList(RO("GRANT_REF"))
            End If
        Next

        Dim NodeTable As DataTable = ONodes.GetAllNodeThatIControl(UserID).Tables(0)

        For Each NODE As DataRow In NodeTable.Rows
            AddItemToList(NODE("NODE_NUM"))
        Next

        ' Must run before the later steps. When TableDefTable is still empty it is replaced by the
        ' first node's result, which gives it its columns; everything after merges into it.
        GetTablesOnNodeList(NodeNumList)

        Dim GrantedTables As DataTable = OCommon.GetAllGrantedTableForUser(UserID)
        For Each RO As DataRow In GrantedTables.Rows
            GetTablesOnGrantedTables(RO("GRANT_REF"))
        Next

        Dim Table1 As DataTable = OTables.GetAllTableThatIControl(UserID)
        CheckExistanceOfTableNum(Table1)

        Dim Table2 As DataTable = OTables.GetSharableTables()
        CheckExistanceOfTableNum(Table2)

        If Type Is Nothing Then
            GrdDataTable.DataSource = TableDefTable
            GrdDataTable.DataBind()
            GridVisibility(TableDefTable)

        Else
            ' Single quotes are doubled so that a period name containing an apostrophe still forms
            ' a valid filter expression.
            TableDefTable.DefaultView.RowFilter = "TIME_PERIOD ='" & Type.Replace("'", "''") & "'"
            GrdDataTable.DataSource = TableDefTable.DefaultView.ToTable
            GrdDataTable.DataBind()
            GridVisibility(TableDefTable)
        End If


    End Sub

    ''' <summary>
    ''' Merges Table into TableDefTable without the rows whose TableNo is already present. Example:
    ''' TableDefTable holds TableNo 7 and Table holds 7 and 9; row 7 is deleted and only 9 is
    ''' merged. When TableDefTable is empty nothing is removed. The passed table itself loses the
    ''' deleted rows.
    ''' </summary>
    Private Sub CheckExistanceOfTableNum(ByRef Table As DataTable)

        For Each dtrow As DataRow In Table.Rows
            If TableDefTable.Rows.Count > 0 Then
                If TableDefTable.Select("TableNo=" & dtrow("TableNo")).Length <> 0 Then
                    dtrow.Delete()
                End If
            End If
        Next

        ' Drops the rows marked as deleted so that Merge does not carry them over.
        Table.AcceptChanges()

        TableDefTable.Merge(Table)

    End Sub

    ''' <summary>
    ''' Fetches the table definitions for each node in list order and accumulates them in
    ''' TableDefTable; an empty list leaves it unchanged.
    ''' </summary>
    Private Sub GetTablesOnNodeList(ByVal NodeList As ArrayList)

        Dim count As Integer = 0
        If NodeList.Count > 0 Then
            While count <> NodeList.Count
                If TableDefTable.Rows.Count = 0 Then
                    TableDefTable = OTables.GetTableDefOnNodes(NodeList.Item(count))
                Else
                    TableDefTable.Merge(OTables.GetTableDefOnNodes(NodeList.Item(count)))
                End If
                count = count + 1
            End While
        End If

    End Sub

    ''' <summary>
    ''' Adds the granted table only when TableDefTable already has rows and does not yet contain
    ''' that TABLENO; while TableDefTable is empty nothing is added here.
    ''' </summary>
    Private Sub GetTablesOnGrantedTables(ByVal GrantedTables As Integer)

        If TableDefTable.Rows.Count > 0 Then
            If TableDefTable.Select("TABLENO=" & GrantedTables).Length = 0 Then
                TableDefTable.Merge(OTables.GetTableDefOnTable(GrantedTables))
            End If
        End If

    End Sub

#End Region

#Region "Table Delete"

    ''' <summary>
    ''' The table number is the text of the first cell in the grid row holding the clicked button;
    ''' text that is not an integer makes Integer.Parse throw. After the delete, the browser returns
    ''' to the hosting page, chosen by whether FEV is present.
    ''' </summary>
    Protected Sub NavigateToDelete(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        DELETE_TABLE(Integer.Parse(sender.NamingContainer.Controls(0).Text.ToString()))

        If IsNothing(Request.QueryString("FEV")) Then
            Response.Redirect("home.aspx")
        Else
            Response.Redirect("MyInformation.aspx?FEV=INFH")
        End If


    End Sub

    Private Sub DELETE_TABLE(ByVal REFNUMBER As Integer)

        Dim iStatus As Integer
        iStatus = OTables.DELETE_MMTABLEDEF(REFNUMBER)

    End Sub

#End Region

    ''' <summary>
    ''' Appends NodeNumber only if it is absent, so NodeNumList keeps first-seen order without
    ''' duplicates.
    ''' </summary>
    Private Sub AddItemToList(ByVal NodeNumber As Integer)

        If NodeNumList.IndexOf(NodeNumber) = -1 Then

            NodeNumList.Insert(NodeNumList.Count, NodeNumber)

        End If

    End Sub

    ''' <summary>
    ''' Depth-first walk over child rows: each NODE_To is visited recursively, so every descendant
    ''' ends up in NodeNumList. AddItemToList prevents duplicate entries but not repeated visits, so
    ''' the walk assumes the node structure has no cycles.
    ''' </summary>
    Private Sub GetGrantedNodesDownLevel(ByVal Node As Integer)

        AddItemToList(Node)
        Dim ITable As DataTable
        ITable = OCommon.SELECT_MMNODESTRUCTURE_CHILDNODES(Node, Nothing, False)

        For Each RO As DataRow In ITable.Rows

            AddItemToList(RO("NODE_FROM"))
            GetGrantedNodesDownLevel(RO("NODE_To"))

        Next

    End Sub

    ''' <summary>
    ''' Shows the grid when it has rows and the "no tables" label otherwise, never both at once.
    ''' </summary>
    Private Sub GridVisibility(ByVal DTable As DataTable)

        If DTable.Rows.Count > 0 Then

            GrdDataTable.Visible = True
            lblNoTableData.Visible = False

        Else

            GrdDataTable.Visible = False
            lblNoTableData.Visible = True

        End If

    End Sub

#Region "Manage Table Access and Table Types"

    Protected Sub drpTableAccess_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpTableAccess.SelectedIndexChanged

        BindGrid_ComboSelectIndexChanged()

    End Sub


    ''' <summary>
    ''' drpTableTypes "-1" means all time periods. drpTableAccess "1" lists tables the user
    ''' controls, "2" lists tables the user can access, and any other value leaves the grid as it
    ''' was. With a type selected, control mode filters by the item value while access mode passes
    ''' the item text, which TablesIAccess compares with TIME_PERIOD.
    ''' </summary>
    Private Sub BindGrid_ComboSelectIndexChanged()

        If drpTableTypes.SelectedValue = "-1" Then

            Select Case drpTableAccess.SelectedValue

                Case "1"
                    TablesIControl()
                Case "2"
                    TablesIAccess()
            End Select

        Else

            Select Case drpTableAccess.SelectedValue

                Case "1"
                    LoadTableList(drpTableTypes.SelectedValue)

                Case "2"
                    TablesIAccess(drpTableTypes.SelectedItem.Text)

            End Select

        End If

    End Sub


    Private Sub LoadTableList(ByVal TPeriod As String)

        Dtable = OTables.GetAllTableThatIControlType(UserID, TPeriod).Tables(0)
        GrdDataTable.DataSource = Dtable
        GrdDataTable.DataBind()
        GridVisibility(Dtable)

    End Sub

#End Region

    Protected Sub NewNodeButton_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewNodeButton.ServerClick

        ' FEV=INFH means the control is hosted one folder down, so the relative path climbs a
        ' level first.
        If Request.QueryString("FEV") = "INFH" Then

            Response.Redirect("../Table/AddNewTableDefinition.aspx")

        Else
            Response.Redirect("./Table/AddNewTableDefinition.aspx")
        End If

    End Sub

    Protected Sub drpTableTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drpTableTypes.SelectedIndexChanged

        BindGrid_ComboSelectIndexChanged()

    End Sub

#Region "Navigate to Grant"

    ''' <summary>
    ''' Opens the grant page for the table number in the row's first cell, with GrantType T.
    ''' </summary>
    Protected Sub NavigateToGrant(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)


        If Request.QueryString("FEV") = "INF" Then
            Response.Redirect("~/Common/Grant.aspx?GrantRef=" & sender.NamingContainer.Controls(0).Text & "&GrantType=T")

        Else
            Response.Redirect("~/Common/Grant.aspx?GrantRef=" & sender.NamingContainer.Controls(0).Text & "&GrantType=T")

        End If

    End Sub

#End Region

#Region "Navigate to New Table"

    ''' <summary>
    ''' Opens the table definition page for the table number in the row's first cell.
    ''' </summary>
    Protected Sub NavigateToNewTable(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        If Request.QueryString("FEV") = "INF" Then
            Response.Redirect("~/Table/AddNewTableDefinition.aspx?RefNo=" & sender.NamingContainer.Controls(0).Text)

        Else

            Response.Redirect("~/Table/AddNewTableDefinition.aspx?RefNo=" & sender.NamingContainer.Controls(0).Text)

        End If

    End Sub

#End Region

#Region "Navigate to Column Definition"

    ''' <summary>
    ''' Opens the data summary page for the table number in the row's first cell.
    ''' </summary>
    Protected Sub NavigateToColumnDef(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        If Request.QueryString("FEV") = "INF" Then

            Response.Redirect("~/DataGridDataEntry/DataSummary.aspx?TabNo=" & sender.NamingContainer.Controls(0).Text)

        Else

            Response.Redirect("~/DataGridDataEntry/DataSummary.aspx?TabNo=" & sender.NamingContainer.Controls(0).Text)
        End If


    End Sub

#End Region

#Region "Navigate to Table Watch"

    ''' <summary>
    ''' Opens the watch page for the table number in the row's first cell, with TYPE T.
    ''' </summary>
    Protected Sub NavigateToTableWatch(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        If Request.QueryString("FEV") = "INF" Then
            Response.Redirect("~/alert/watchDocument.aspx?RefNo=" & sender.NamingContainer.Controls(0).Text.ToString & "&TYPE=T")
        Else
            Response.Redirect("~/alert/watchDocument.aspx?RefNo=" & sender.NamingContainer.Controls(0).Text.ToString & "&TYPE=T")
        End If


    End Sub

#End Region

    ''' <summary>
    ''' Unhandled errors in the control send the browser to the shared exception page.
    ''' </summary>
    Protected Sub Page_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        Response.Redirect("../External/Exception.aspx")
    End Sub

    ''' <summary>
    ''' Sets up the action icons of each data row. DataItem is set only while the grid is being
    ''' data-bound, so rows rebuilt from view state skip this. Column 1 of the data row is the table
    ''' number; cell 5 holds the image buttons, with the watch icon at index 1, the grant lock at 7
    ''' and delete at 9.
    ''' </summary>
    Protected Sub GrdDataTable_ItemCreated(ByVal sender As Object, ByVal e As DataGridItemEventArgs) Handles GrdDataTable.ItemCreated

        If (e.Item.ItemType = ListItemType.Item Or _
                e.Item.ItemType = ListItemType.AlternatingItem) Then

            Dim di As DataGridItem = e.Item

            If e.Item.DataItem IsNot Nothing Then


                ' A green eye marks a table the user already watches.
                If OCommon.CheckDocHasWatch(UserID, "T", e.Item.DataItem(1).ToString) = True Then
                    CType(e.Item.Controls(5).Controls(1), ImageButton).ImageUrl = "~/images/eye_Icon_green.gif"
                    CType(e.Item.Controls(5).Controls(1), ImageButton).ToolTip = "Click to view the watch."
                End If

                ' The row tooltip shows the table's synopsis.
                e.Item.ToolTip = OTables.GET_TABLE_SYNOPSIS_TAB(e.Item.DataItem(1))

                ' The lock appears only when the grant display condition holds;
                ' GRANTS_DISPLAY_REDLOCK decides between the red and green icon.
                If OCommon.GRANTS_DISPLAY_LOCK_CONDITION(e.Item.DataItem(1), "T", UserID) = True Then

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

                ' Picks the table bound for the current access mode so the loop below can find
                ' this row's table number.
                Dim ITable As DataTable = Nothing
                If CInt(drpTableAccess.SelectedValue) = 1 Then
                    ITable = Dtable
                Else
                    ITable = TableDefTable
                End If

                For count As Integer = 0 To ITable.Rows.Count - 1

                    If ITable.Rows(count).Item(1).ToString = e.Item.DataItem(1).ToString Then

                        Dim bol As Boolean

                        ' The delete icon is live only when the user may delete the table and it
                        ' holds no records; otherwise a blank 12-pixel icon with a default cursor
                        ' stands in. The live icon asks for confirmation, and cancelling the
                        ' dialog returns false, which stops the postback.
                        If OCommon.Delete_DISPLAY_CONDITION(e.Item.DataItem(1), "T", UserID) = True Then
                            bol = OCommon.CheckTableIfAnyRecordExists(ITable.Rows(count).Item(1).ToString)

                            If bol = True Then

                                CType(e.Item.Controls(5).Controls(9), ImageButton).ImageUrl = "~/images/Blank_Icon.gif"
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Width = 12
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMouseOver", "javascript:this.style.cursor='default';")
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMousedown", "javascript:this.disabled='true';")
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMouseup", "javascript:this.disabled='false';")

                            Else

                                CType(e.Item.Controls(5).Controls(9), ImageButton).ImageUrl = "~/images/Delete_Icon.gif"
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMouseOver", "javascript:this.style.cursor='Hand';")
                                CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("OnClick", "javascript:return confirm('Are you Sure you want to delete this Table?');")
                                CType(e.Item.Controls(5).Controls(9), ImageButton).ToolTip = "Click to delete the item."

                            End If

                        Else

                            CType(e.Item.Controls(5).Controls(9), ImageButton).ImageUrl = "~/images/Blank_Icon.gif"
                            CType(e.Item.Controls(5).Controls(9), ImageButton).Width = 12
                            CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMouseOver", "javascript:this.style.cursor='default';")
                            CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMousedown", "javascript:this.disabled='true';")
                            CType(e.Item.Controls(5).Controls(9), ImageButton).Attributes.Add("onMouseup", "javascript:this.disabled='false';")

                        End If

                    End If

                Next

            End If

        End If

    End Sub

End Class
