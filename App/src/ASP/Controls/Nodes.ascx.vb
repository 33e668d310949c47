' Builds and renders a node-listing panel: a maximize link, three auto-postback filter drop-downs
' (access, node type, level), a hidden "no items" label, a five-column data grid with a per-row
' set of action image buttons, and two "New" buttons. The first instance created reads a string
' resource into shared fields, and FrameworkInitialize points this instance at it before building
' the child tree. BuildControlTree adds the children in a fixed order and installs RenderNodes as
' the render delegate. RenderNodes then writes resource slices and literal HTML around those
' children by index. It picks image paths and the New button from the "FEV" query value and the
' session "UserType".
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Control class whose children are created in code and assigned to members such as
    ''' drpNodesAccess and GrdNodes, which it does not declare itself and so inherits from
    ''' Controls_Nodes.
    ''' </summary>
    Public Class controls_nodes_ascx
        Inherits Global.Controls_Nodes

        ''' <summary>
        ''' Shared by every instance, so the resource read in the constructor happens once per
        ''' application domain, not once per request.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the resource that WriteUTF8ResourceString reads by byte offset and length in
        ''' RenderNodes; it is set once and reused by all later instances.
        ''' </summary>
        Private Shared stringResource As Object

        ''' <summary>
        ''' Sets the virtual path before anything else, so "~" URLs on child controls resolve
        ''' against the control's location.
        ''' </summary>
        Public Sub New()
            ' The path is fixed to the control's own location under ~/Controls.
            Me.AppRelativeVirtualPath = "~/Controls/Nodes.ascx"
            ' Only the first construction reads the resource; later instances skip the read and
            ' reuse the shared value.
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False means handlers are not wired up by method name, so every event used here
        ''' has to be hooked explicitly with AddHandler.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Creates the maximize anchor, stores it in the MaxbtnLink member, and gives it a fixed
        ''' image as its only content; it ends up as child 0 of the control.
        ''' </summary>
        Private Function BuildMaxbtnLink() As HtmlAnchor
            Dim link As New HtmlAnchor()
            MaxbtnLink = link
            link.ID = "MaxbtnLink"
            Dim parser As IParserAccessor = link
            ' The image markup is parsed into the anchor as literal text, so the anchor renders it
            ' unchanged inside its tag.
            parser.AddParsedSubObject(New LiteralControl("<img src=""images/Close_Icon.gif"" width=""16"" id=""NodesMaxImage"" height=""13"" style=""border:0;"" alt=""Click to maximize"" />"))
            Return link
        End Function

        ''' <summary>
        ''' First access choice with value "1"; marking it Selected makes it the default when no
        ''' posted value overrides it.
        ''' </summary>
        Private Function BuildAccessItemControl() As ListItem
            Dim item As New ListItem()
            item.Text = "Nodes I Control"
            item.Value = "1"
            item.Selected = True
            Return item
        End Function

        ''' <summary>
        ''' Second access choice with value "2"; it is not preselected.
        ''' </summary>
        Private Function BuildAccessItemAccess() As ListItem
            Dim item As New ListItem()
            item.Text = "Nodes I have access to"
            item.Value = "2"
            Return item
        End Function

        ''' <summary>
        ''' Item order is display order, so "Nodes I Control" appears first.
        ''' </summary>
        Private Sub FillNodesAccessItems(items As ListItemCollection)
            items.Add(BuildAccessItemControl())
            items.Add(BuildAccessItemAccess())
        End Sub

        ''' <summary>
        ''' Access filter drop-down; it is stored in drpNodesAccess and becomes child 1, which
        ''' RenderNodes writes after the "Nodes to show:" cell.
        ''' </summary>
        Private Function BuildDrpNodesAccess() As DropDownList
            Dim list As New DropDownList()
            drpNodesAccess = list
            ' The page skin is applied before ID, CssClass and Width are set, so these explicit
            ' values override anything the skin supplies.
            list.ApplyStyleSheetSkin(Me.Page)
            list.ID = "drpNodesAccess"
            list.CssClass = "gDropDownList"
            ' AutoPostBack submits the form as soon as the selection changes, so a new choice
            ' takes effect without any separate button.
            list.AutoPostBack = True
            list.Width = New Unit(150.0R, UnitType.Pixel)
            FillNodesAccessItems(list.Items)
            Return list
        End Function

        ''' <summary>
        ''' Node-type drop-down, child 2; it adds no items here, so its list is empty unless other
        ''' code fills it.
        ''' </summary>
        Private Function BuildDrpNodeTypes() As DropDownList
            Dim list As New DropDownList()
            drpNodeTypes = list
            list.ApplyStyleSheetSkin(Me.Page)
            list.ID = "drpNodeTypes"
            list.CssClass = "gDropDownList"
            list.AutoPostBack = True
            list.Width = New Unit(150.0R, UnitType.Pixel)
            Return list
        End Function

        ''' <summary>
        ''' "All" carries value "0", which sets it apart from the numbered levels 1 to 15; it is the
        ''' preselected default.
        ''' </summary>
        Private Function BuildLevelItemAll() As ListItem
            Dim item As New ListItem()
            item.Text = "All"
            item.Value = "0"
            item.Selected = True
            Return item
        End Function

        Private Function BuildLevelItem1() As ListItem
            Dim item As New ListItem()
            item.Text = "1"
            item.Value = "1"
            Return item
        End Function

        Private Function BuildLevelItem2() As ListItem
            Dim item As New ListItem()
            item.Text = "2"
            item.Value = "2"
            Return item
        End Function

        Private Function BuildLevelItem3() As ListItem
            Dim item As New ListItem()
            item.Text = "3"
            item.Value = "3"
            Return item
        End Function

        Private Function BuildLevelItem4() As ListItem
            Dim item As New ListItem()
            item.Text = "4"
            item.Value = "4"
            Return item
        End Function

        Private Function BuildLevelItem5() As ListItem
            Dim item As New ListItem()
            item.Text = "5"
            item.Value = "5"
            Return item
        End Function

        Private Function BuildLevelItem6() As ListItem
            Dim item As New ListItem()
            item.Text = "6"
            item.Value = "6"
            Return item
        End Function

        Private Function BuildLevelItem7() As ListItem
            Dim item As New ListItem()
            item.Text = "7"
            item.Value = "7"
            Return item
        End Function

        Private Function BuildLevelItem8() As ListItem
            Dim item As New ListItem()
            item.Text = "8"
            item.Value = "8"
            Return item
        End Function

        Private Function BuildLevelItem9() As ListItem
            Dim item As New ListItem()
            item.Text = "9"
            item.Value = "9"
            Return item
        End Function

        Private Function BuildLevelItem10() As ListItem
            Dim item As New ListItem()
            item.Text = "10"
            item.Value = "10"
            Return item
        End Function

        Private Function BuildLevelItem11() As ListItem
            Dim item As New ListItem()
            item.Text = "11"
            item.Value = "11"
            Return item
        End Function

        Private Function BuildLevelItem12() As ListItem
            Dim item As New ListItem()
            item.Text = "12"
            item.Value = "12"
            Return item
        End Function

        Private Function BuildLevelItem13() As ListItem
            Dim item As New ListItem()
            item.Text = "13"
            item.Value = "13"
            Return item
        End Function

        Private Function BuildLevelItem14() As ListItem
            Dim item As New ListItem()
            item.Text = "14"
            item.Value = "14"
            Return item
        End Function

        Private Function BuildLevelItem15() As ListItem
            Dim item As New ListItem()
            item.Text = "15"
            item.Value = "15"
            Return item
        End Function

        ''' <summary>
        ''' Adds the "All" item and then levels 1 through 15 in ascending order, 16 items in total,
        ''' so item index equals level number; for example, index 3 holds value "3".
        ''' </summary>
        Private Sub FillNodeLevelItems(items As ListItemCollection)
            items.Add(BuildLevelItemAll())
            items.Add(BuildLevelItem1())
            items.Add(BuildLevelItem2())
            items.Add(BuildLevelItem3())
            items.Add(BuildLevelItem4())
            items.Add(BuildLevelItem5())
            items.Add(BuildLevelItem6())
            items.Add(BuildLevelItem7())
            items.Add(BuildLevelItem8())
            items.Add(BuildLevelItem9())
            items.Add(BuildLevelItem10())
            items.Add(BuildLevelItem11())
            items.Add(BuildLevelItem12())
            items.Add(BuildLevelItem13())
            items.Add(BuildLevelItem14())
            items.Add(BuildLevelItem15())
        End Sub

        ''' <summary>
        ''' Level drop-down, child 3; it is narrower (40 px) than the other two filters (150 px)
        ''' because it holds only short numeric labels.
        ''' </summary>
        Private Function BuildDrpNodeLevel() As DropDownList
            Dim list As New DropDownList()
            drpNodeLevel = list
            list.ApplyStyleSheetSkin(Me.Page)
            list.ID = "drpNodeLevel"
            list.CssClass = "gDropDownList"
            list.AutoPostBack = True
            list.Width = New Unit(40.0R, UnitType.Pixel)
            FillNodeLevelItems(list.Items)
            Return list
        End Function

        ''' <summary>
        ''' Message label, child 4; it starts with Visible set to False, so it renders nothing until
        ''' something sets it visible.
        ''' </summary>
        Private Function BuildLblNoNodes() As Label
            Dim lbl As New Label()
            lblNoNodes = lbl
            lbl.ApplyStyleSheetSkin(Me.Page)
            lbl.ID = "lblNoNodes"
            lbl.Text = "There are no action items to display"
            lbl.Visible = False
            lbl.CssClass = "gNormalText"
            Return lbl
        End Function

        ''' <summary>
        ''' Grid-wide header style: centred cells with the gGridHeader class; per-column header
        ''' styles below change the alignment of their own column.
        ''' </summary>
        Private Sub SetGridHeaderStyle(style As TableItemStyle)
            style.CssClass = "gGridHeader"
            style.HorizontalAlign = HorizontalAlign.Center
        End Sub

        Private Sub SetGridItemStyle(style As TableItemStyle)
            style.CssClass = "gGridText"
            style.HorizontalAlign = HorizontalAlign.Center
        End Sub

        Private Sub SetNodeNumItemStyle(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Center
            style.Wrap = True
        End Sub

        Private Sub SetNodeNumHeaderStyle(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Center
        End Sub

        ''' <summary>
        ''' Bound column that shows the NODE_NUM field of each row as text, centred and allowed to
        ''' wrap.
        ''' </summary>
        Private Function BuildNodeNumColumn() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "NODE_NUM"
            column.HeaderText = "Node No."
            SetNodeNumItemStyle(column.ItemStyle)
            SetNodeNumHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub SetDescriptionItemStyle(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = True
        End Sub

        Private Sub SetDescriptionHeaderStyle(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Link column: NODE_DESC is the link text and NODE_NUM fills {0} in the URL, so a row with
        ''' NODE_NUM 42 links to ~/NodalDisplay.aspx?Nodal_ID=42.
        ''' </summary>
        Private Function BuildDescriptionColumn() As HyperLinkColumn
            Dim column As New HyperLinkColumn()
            column.HeaderText = "Description"
            column.DataNavigateUrlField = "NODE_NUM"
            column.DataNavigateUrlFormatString = "~/NodalDisplay.aspx?Nodal_ID={0}"
            column.DataTextField = "NODE_DESC"
            SetDescriptionItemStyle(column.ItemStyle)
            SetDescriptionHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub SetTypeItemStyle(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = True
        End Sub

        Private Sub SetTypeHeaderStyle(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Bound column that shows TYPE_DESC, left-aligned with wrapping.
        ''' </summary>
        Private Function BuildTypeColumn() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "TYPE_DESC"
            column.HeaderText = "Type"
            SetTypeItemStyle(column.ItemStyle)
            SetTypeHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub SetStatusItemStyle(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = True
        End Sub

        Private Sub SetStatusHeaderStyle(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Bound column that shows NODE_STATUS, left-aligned with wrapping.
        ''' </summary>
        Private Function BuildStatusColumn() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "NODE_STATUS"
            column.HeaderText = "Status"
            SetStatusItemStyle(column.ItemStyle)
            SetStatusHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        ''' <summary>
        ''' Each action button follows the same pattern: skin first, then ID, image and tooltip,
        ''' then one click handler; they are built fresh for every grid row by BuildActionsTemplate.
        ''' </summary>
        Private Function BuildImgNodeStructure() As ImageButton
            Dim button As New ImageButton()
            ' Setting TemplateControl ties the button to this control, so "~" image URLs resolve
            ' here and the handler target belongs to this instance.
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "ImgNodeStructure"
            button.ImageUrl = "~/images/Note_1.gif"
            button.ToolTip = "Click to view the graphical structure for this node"
            ' Wired explicitly because SupportAutoEvents is False; a click posts back and runs
            ' NodeStructureTransfer.
            AddHandler button.Click, AddressOf NodeStructureTransfer
            Return button
        End Function

        Private Function BuildImgNodeProperties() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "ImgNodeProperties"
            button.ImageUrl = "~/images/Note_2.gif"
            button.ToolTip = "Click to view node property"
            ' Posts back to NodePropertyTransfer.
            AddHandler button.Click, AddressOf NodePropertyTransfer
            Return button
        End Function

        Private Function BuildImgNodeStatusUpdateSubNodes() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "ImgNodeStatusUpdateSubNodes"
            button.ImageUrl = "~/images/Note_3.gif"
            button.ToolTip = "Click to send a status update request to all sub-nodes"
            ' Posts back to NavigateToNodeStatusRequest.
            AddHandler button.Click, AddressOf NavigateToNodeStatusRequest
            Return button
        End Function

        Private Function BuildImgNodeStatusUpdate() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "ImgNodeStatusUpdate"
            button.ImageUrl = "~/images/Note_4.gif"
            button.ToolTip = "Click to update status of the node on screen"
            ' Posts back to NavigateToNodeStausReport, a name used exactly as it stands.
            AddHandler button.Click, AddressOf NavigateToNodeStausReport
            Return button
        End Function

        Private Function BuildImgNodeFavourite() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "ImgNodeFavourite"
            button.ImageUrl = "~/images/addnote.gif"
            button.ToolTip = "Click to add the node to the user favourite"
            ' Posts back to AddNodeToFavourite.
            AddHandler button.Click, AddressOf AddNodeToFavourite
            Return button
        End Function

        Private Function BuildImgNodeGrant() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "ImgNodeGrant"
            button.ImageUrl = "~/images/Lock_Green_Icon.gif"
            button.ToolTip = "Click to provide the grant to user"
            ' Posts back to NavigateToGrant.
            AddHandler button.Click, AddressOf NavigateToGrant
            Return button
        End Function

        ''' <summary>
        ''' Delete button; unlike the others it sets no ToolTip, so it shows no hover text.
        ''' </summary>
        Private Function BuildImgNodeDelete() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "ImgNodeDelete"
            button.ImageUrl = "~/images/Delete_Icon.gif"
            ' Posts back to NavigateToDelete.
            AddHandler button.Click, AddressOf NavigateToDelete
            Return button
        End Function

        ''' <summary>
        ''' Runs once for every data row the grid creates, filling that row's cell with seven new
        ''' image buttons separated by whitespace literals. The buttons share IDs across rows, but
        ''' each DataGridItem is a naming container, so their rendered IDs still differ.
        ''' </summary>
        Private Sub BuildActionsTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "          " & vbCrLf & "                "))
            parser.AddParsedSubObject(BuildImgNodeStructure())
            ' A non-breaking space separates the structure and properties icons; the same is done
            ' between the two status icons.
            parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                "))
            parser.AddParsedSubObject(BuildImgNodeProperties())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(BuildImgNodeStatusUpdateSubNodes())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                "))
            parser.AddParsedSubObject(BuildImgNodeStatusUpdate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(BuildImgNodeFavourite())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(BuildImgNodeGrant())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(BuildImgNodeDelete())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "             " & vbCrLf & "               "))
        End Sub

        Private Sub SetActionsHeaderStyle(style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Center
        End Sub

        ''' <summary>
        ''' The fifth column, holding the per-row action buttons; ItemStyle.Wrap is False so the
        ''' seven icons stay on one line.
        ''' </summary>
        Private Function BuildActionsColumn() As TemplateColumn
            Dim column As New TemplateColumn()
            ' Wraps BuildActionsTemplate as the item template, so the grid calls it with each
            ' row's cell as the container.
            column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildActionsTemplate))
            column.HeaderText = "Actions"
            column.ItemStyle.Wrap = False
            SetActionsHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        Private Sub FillGridColumns(columns As DataGridColumnCollection)
            columns.Add(BuildNodeNumColumn())
            columns.Add(BuildDescriptionColumn())
            columns.Add(BuildTypeColumn())
            columns.Add(BuildStatusColumn())
            columns.Add(BuildActionsColumn())
        End Sub

        ''' <summary>
        ''' Grid control, child 5; it is stored in GrdNodes and rendered inside DIVNodes right after
        ''' the message label.
        ''' </summary>
        Private Function BuildGrdNodes() As DataGrid
            Dim grid As New DataGrid()
            GrdNodes = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "GrdNodes"
            grid.Height = New Unit(1.0R, UnitType.Pixel)
            grid.AutoGenerateColumns = False
            grid.Width = New Unit(97.0R, UnitType.Percentage)
            grid.GridLines = GridLines.None
            SetGridHeaderStyle(grid.HeaderStyle)
            SetGridItemStyle(grid.ItemStyle)
            FillGridColumns(grid.Columns)
            Return grid
        End Function

        ''' <summary>
        ''' First "New" button, child 6; its script goes to ../Nodes/AddNewNode.aspx, one folder up,
        ''' and RenderNodes uses it only when FEV is "ACTH".
        ''' </summary>
        Private Function BuildNewNodeButton() As HtmlInputButton
            Dim button As New HtmlInputButton()
            NewNodeButton = button
            ' Setting type to "button" means clicking does not submit the form; the onclick script
            ' does the navigation in the browser.
            CType(button, IAttributeAccessor).SetAttribute("type", "button")
            button.ID = "NewNodeButton"
            button.Value = "New"
            CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(button, IAttributeAccessor).SetAttribute("onclick", "javascript:window.location.href='../Nodes/AddNewNode.aspx'; ")
            Return button
        End Function

        ''' <summary>
        ''' Second "New" button, child 7; it differs from the first only in ID and in its relative
        ''' target Nodes/AddNewNode.aspx, and it is the one used in every case except FEV "ACTH".
        ''' </summary>
        Private Function BuildNewNodeButton1() As HtmlInputButton
            Dim button As New HtmlInputButton()
            NewNodeButton1 = button
            CType(button, IAttributeAccessor).SetAttribute("type", "button")
            button.ID = "NewNodeButton1"
            button.Value = "New"
            CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(button, IAttributeAccessor).SetAttribute("onclick", "javascript:window.location.href='Nodes/AddNewNode.aspx'; ")
            Return button
        End Function

        ''' <summary>
        ''' Adds the children in a fixed order that RenderNodes depends on: 0 maximize link, 1
        ''' access list, 2 type list, 3 level list, 4 label, 5 grid, 6 and 7 the New buttons.
        ''' Reordering or inserting a child here shifts every container.Controls(n) lookup in
        ''' RenderNodes.
        ''' </summary>
        Private Sub BuildControlTree(ctrl As controls_nodes_ascx)
            ' View state is turned on so drop-down selections and grid contents can persist across
            ' the postbacks that AutoPostBack and the action buttons cause.
            ctrl.EnableViewState = True
            Dim maxLink As HtmlAnchor = BuildMaxbtnLink()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(maxLink)
            parser.AddParsedSubObject(BuildDrpNodesAccess())
            parser.AddParsedSubObject(BuildDrpNodeTypes())
            parser.AddParsedSubObject(BuildDrpNodeLevel())
            parser.AddParsedSubObject(BuildLblNoNodes())
            parser.AddParsedSubObject(BuildGrdNodes())
            parser.AddParsedSubObject(BuildNewNodeButton())
            parser.AddParsedSubObject(BuildNewNodeButton1())
            ' With a render delegate set, children do not render on their own; each one appears
            ' only where RenderNodes calls its RenderControl, and a child it skips writes nothing.
            ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderNodes))
        End Sub

        ''' <summary>
        ''' Writes the panel's table layout in order, alternating resource slices, literal HTML and
        ''' children by index. The "../" image prefix follows FEV: in the top row both "ACT" and
        ''' "ACTH" select it, while the later border cells test for "ACT" alone. A missing FEV
        ''' matches neither value and takes the plain "images/" path.
        ''' </summary>
        Private Sub RenderNodes(writer As HtmlTextWriter, container As Control)
            ' Resource slices are given as (offset, length) and continue from one another:
            ' 0+344=344, 344+260=604, 604+365=969, 969+623=1592, 1592+307=1899, 1899+308=2207,
            ' 2207+287 ends at 2494.
            Me.WriteUTF8ResourceString(writer, 0, 344, True)
            ' VB's Or evaluates both comparisons; the top-left cells use the "../images/" prefix
            ' when FEV is "ACT" or "ACTH".
            If Request.QueryString("FEV") = "ACT" Or Request.QueryString("FEV") = "ACTH" Then
                writer.Write(vbCrLf & "<td style=""width: 4%;background-image:url(../images/IPmTopBg.gif);""><img src=""../images/IPmTopLeft.gif"" width=""18"" height=""27"" alt="""" /></td>" & vbCrLf & "<td style=""width: 96%;background-image:url(../images/IPmTopBg.gif);"">" & vbCrLf)
            Else
                writer.Write(vbCrLf & "<td style=""width: 4%;background-image:url(images/IPmTopBg.gif);""><img src=""images/IPmTopLeft.gif"" width=""18"" height=""27"" alt="""" /></td>" & vbCrLf & "<td style=""width: 96%;background-image:url(images/IPmTopBg.gif);"">" & vbCrLf)
            End If
            Me.WriteUTF8ResourceString(writer, 344, 260, True)
            If Request.QueryString("FEV") = "ACT" Or Request.QueryString("FEV") = "ACTH" Then
                ' For FEV "ACT" or "ACTH" only the 604..969 slice is written, and the maximize
                ' link (child 0) is never rendered.
                Me.WriteUTF8ResourceString(writer, 604, 365, True)
            Else
                ' Otherwise the 969..1592 slice is written instead of 604..969, followed by the
                ' maximize link, so exactly one of the two slices appears on any request.
                Me.WriteUTF8ResourceString(writer, 969, 623, True)
                container.Controls(0).RenderControl(writer)
                writer.Write("</td>" & vbCrLf)
            End If
            writer.Write(vbCrLf & "</tr>" & vbCrLf & "</table></td>" & vbCrLf & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "<td id=""TDNodes0"" valign=""top"">" & vbCrLf & "<table style=""width: 100%; background-color:#E6E6E6 "" cellpadding=""0"" cellspacing=""0"">" & vbCrLf & "    <tr> " & vbCrLf & "    ")
            If Request.QueryString("FEV") = "ACT" Then
                writer.Write(vbCrLf & "      <td style=""background-image:url(../images/IPmLeftBg.gif); height: 22px;"">&nbsp;</td>" & vbCrLf & "    ")
            Else
                writer.Write("   " & vbCrLf & "      <td style=""background-image:url(images/IPmLeftBg.gif); height: 22px;"">&nbsp;</td>" & vbCrLf & "    ")
            End If
            writer.Write(vbCrLf & "    " & vbCrLf & "<td style=""width: 18%; height: 22px;"" align=""center"" valign=""middle"" class=""gNormalText"">Nodes to show:</td>" & vbCrLf & "                                      <td style=""width: 18%; height: 22px;"">" & vbCrLf & "                                      ")
            ' Access drop-down placed right after the "Nodes to show:" label cell.
            container.Controls(1).RenderControl(writer)
            Me.WriteUTF8ResourceString(writer, 1592, 307, True)
            ' Type drop-down and then level drop-down, each preceded by its own resource slice.
            container.Controls(2).RenderControl(writer)
            Me.WriteUTF8ResourceString(writer, 1899, 308, True)
            container.Controls(3).RenderControl(writer)
            Me.WriteUTF8ResourceString(writer, 2207, 287, True)
            If Request.QueryString("FEV") = "ACT" Then
                writer.Write(vbCrLf & " <td style="" background-image:url(../images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & " ")
            Else
                writer.Write(vbCrLf & "  <td style="" background-image:url(images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & " ")
            End If
            writer.Write(vbCrLf & "    <td style=""width:100%;"">" & vbCrLf & "  <div id =""DIVNodes"" >" & vbCrLf & " ")
            ' The label and then the grid, both inside DIVNodes, so the empty-list message and the
            ' grid share one cell.
            container.Controls(4).RenderControl(writer)
            writer.Write(vbCrLf & "    ")
            container.Controls(5).RenderControl(writer)
            writer.Write(vbCrLf & "    </div>" & vbCrLf & "    </td>" & vbCrLf & "    ")
            If Request.QueryString("FEV") = "ACT" Then
                writer.Write(vbCrLf & "    <td style="" background-image:url(../images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "    ")
            Else
                writer.Write(vbCrLf & "    <td style="" background-image:url(images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "    ")
            End If
            writer.Write(vbCrLf & "     " & vbCrLf & " </tr>" & vbCrLf & "</table>" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "<td id=""TDNodes2"" valign=""top"">" & vbCrLf & "<table style="" width:100%; background-color:#EDE6D5"" cellpadding =""0"" cellspacing=""0"">" & vbCrLf & "                         <tr>" & vbCrLf & "                        ")
            If Request.QueryString("FEV") = "ACT" Then
                writer.Write(vbCrLf & "                            <td style="" background-image:url(../images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "                        ")
            Else
                writer.Write(vbCrLf & "                            <td style="" background-image:url(images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "                        ")
            End If
            writer.Write(vbCrLf & "                        <td style=""width: 14%""  class=""gNormalText"">&nbsp;" & vbCrLf & "                    ")
            ' Only a session UserType of "A" or "C" gets a New button; any other value, or none,
            ' leaves the cell holding just a non-breaking space.
            If Session("UserType") = "A" Or Session("UserType") = "C" Then
                ' "ACTH" takes the button whose link goes one folder up; every other FEV value
                ' takes the button whose link is relative to the current folder.
                If Request.QueryString("FEV") = "ACTH" Then
                    container.Controls(6).RenderControl(writer)
                    writer.Write("                           " & vbCrLf & "                      ")
                Else
                    container.Controls(7).RenderControl(writer)
                    writer.Write("                           " & vbCrLf & "                      ")
                End If
            End If
            writer.Write(vbCrLf & "                        </td>" & vbCrLf & "                        <td style=""width: 67%"" align=""left"" >&nbsp;</td>" & vbCrLf & "                        <td style=""width: 19%"">&nbsp;</td>" & vbCrLf & " </tr>" & vbCrLf & "</table>" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "</table>" & vbCrLf & "  " & vbCrLf)
        End Sub

        ''' <summary>
        ''' The base class is initialized first, then the resource pointer is set, and only after
        ''' that is the child tree built, so the tree and RenderNodes find the shared resource in
        ''' place.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Points this instance at the shared resource from offset 0, the base that the offsets
            ' in RenderNodes count from.
            Me.SetStringResourcePointer(stringResource, 0)
            BuildControlTree(Me)
        End Sub

    End Class
End Namespace
