' Builds and renders a user control that lists data tables in a DataGrid. The grid has two filter
' drop-downs, a hidden no-data label, a maximize link and a New button. FrameworkInitialize points
' the control at a shared string resource, then calls BuildControlTree, which creates six child
' controls in a fixed order, stores each one in its inherited field and registers
' RenderControlTree as the render delegate. RenderControlTree mixes spans of the resource and
' literal HTML with those children, addressing the children by index, so the order they are added
' in and the indexes used at render time must match. The FEV query value and the session's
' UserType decide which image paths, markup spans and controls are written.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class controls_mydata_ascx
        Inherits Global.Controls_MyData

        ''' <summary>
        ''' Shared across all instances, so the string resource is read only once, by the first
        ''' constructor call; later instances reuse stringResource.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the resource block that FrameworkInitialize hands to SetStringResourcePointer;
        ''' RenderControlTree later copies spans out of it by offset and length.
        ''' </summary>
        Private Shared stringResource As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Sets the app-relative location this control uses when resolving relative URLs, such
            ' as the ~/images paths of the action buttons.
            Me.AppRelativeVirtualPath = "~/Controls/MyData.ascx"
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False turns off binding of Page_Load-style methods by name, so any page-event
        ''' handler has to be wired explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Creates the maximize link, stores it in MaxbtnLink and gives it a literal image as its
        ''' only child, so the anchor renders as a clickable icon rather than text.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildMaxButtonLink() As HtmlAnchor
            Dim link As New HtmlAnchor()
            MaxbtnLink = link
            link.ID = "MaxbtnLink"
            Dim parser As IParserAccessor = link
            parser.AddParsedSubObject(New LiteralControl("<img src=""images/Close_Icon.gif"" id=""TableMaxImage"" width=""16"" height=""13"" style=""border:0;"" alt=""Click to maximize"" />"))
            Return link
        End Function

        ''' <summary>
        ''' First access choice; Selected is True, so the list starts on value 1 when no other
        ''' selection has been posted back.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildAccessItemControlled() As ListItem
            Dim item As New ListItem()
            item.Text = "Tables I Control"
            item.Value = "1"
            item.Selected = True
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildAccessItemGranted() As ListItem
            Dim item As New ListItem()
            item.Text = "Tables I have access to"
            item.Value = "2"
            Return item
        End Function

        ''' <summary>
        ''' Adds the two access choices in order, so the list's values are 1 then 2 and
        ''' SelectedValue is always one of these two strings.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildAccessItems(ByVal items As ListItemCollection)
            Dim controlledItem As ListItem = BuildAccessItemControlled()
            items.Add(controlledItem)
            Dim grantedItem As ListItem = BuildAccessItemGranted()
            items.Add(grantedItem)
        End Sub

        ''' <summary>
        ''' Builds the access filter drop-down and stores it in drpTableAccess before any property
        ''' is set.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTableAccessList() As DropDownList
            Dim list As New DropDownList()
            drpTableAccess = list
            ' The page skin is applied before ID, CssClass and the items are set, so these
            ' explicit values override anything the skin sets.
            list.ApplyStyleSheetSkin(Me.Page)
            list.ID = "drpTableAccess"
            list.CssClass = "gDropDownList"
            ' AutoPostBack makes each change of selection submit the form at once instead of
            ' waiting for a separate submit.
            list.AutoPostBack = True
            BuildAccessItems(list.Items)
            Return list
        End Function

        ''' <summary>
        ''' The All choice carries -1, while the five period choices below carry single letters: Y,
        ''' Q, M, W and I.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTypeItemAll() As ListItem
            Dim item As New ListItem()
            item.Text = "All"
            item.Value = "-1"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTypeItemYearly() As ListItem
            Dim item As New ListItem()
            item.Text = "Yearly"
            item.Value = "Y"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTypeItemQuarterly() As ListItem
            Dim item As New ListItem()
            item.Text = "Quarterly"
            item.Value = "Q"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTypeItemMonthly() As ListItem
            Dim item As New ListItem()
            item.Text = "Monthly"
            item.Value = "M"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTypeItemWeekly() As ListItem
            Dim item As New ListItem()
            item.Text = "Weekly"
            item.Value = "W"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTypeItemIndefinite() As ListItem
            Dim item As New ListItem()
            item.Text = "Indefinite"
            item.Value = "I"
            Return item
        End Function

        ''' <summary>
        ''' Fills the type filter in display order: All, Yearly, Quarterly, Monthly, Weekly,
        ''' Indefinite. None is marked Selected, so the first item, All, shows on first load.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildTypeItems(ByVal items As ListItemCollection)
            Dim allItem As ListItem = BuildTypeItemAll()
            items.Add(allItem)
            Dim yearlyItem As ListItem = BuildTypeItemYearly()
            items.Add(yearlyItem)
            Dim quarterlyItem As ListItem = BuildTypeItemQuarterly()
            items.Add(quarterlyItem)
            Dim monthlyItem As ListItem = BuildTypeItemMonthly()
            items.Add(monthlyItem)
            Dim weeklyItem As ListItem = BuildTypeItemWeekly()
            items.Add(weeklyItem)
            Dim indefiniteItem As ListItem = BuildTypeItemIndefinite()
            items.Add(indefiniteItem)
        End Sub

        ''' <summary>
        ''' Builds the period-type filter, stored in drpTableTypes, which posts back on change like
        ''' the access filter.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTableTypesList() As DropDownList
            Dim list As New DropDownList()
            drpTableTypes = list
            list.ApplyStyleSheetSkin(Me.Page)
            list.ID = "drpTableTypes"
            list.CssClass = "gDropDownList"
            list.AutoPostBack = True
            BuildTypeItems(list.Items)
            Return list
        End Function

        ''' <summary>
        ''' The label starts hidden. RenderControlTree still calls RenderControl on it, but a
        ''' control with Visible False writes nothing until Visible is set to True.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildNoTableDataLabel() As Label
            Dim lbl As New Label()
            lblNoTableData = lbl
            lbl.ApplyStyleSheetSkin(Me.Page)
            lbl.ID = "lblNoTableData"
            lbl.Text = "There are no action items to display"
            lbl.Visible = False
            lbl.CssClass = "gNormalText"
            Return lbl
        End Function

        ''' <summary>
        ''' The grid-wide header and item styles center text; per-column styles below override that
        ''' alignment for single columns, such as Left for Table Name.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildGridHeaderStyle(ByVal style As TableItemStyle)
            style.CssClass = "gGridHeader"
            style.HorizontalAlign = HorizontalAlign.Center
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildGridItemStyle(ByVal style As TableItemStyle)
            style.CssClass = "gGridText"
            style.HorizontalAlign = HorizontalAlign.Center
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildTableNoItemStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildTableNoHeaderStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' The table number column is bound but hidden, so it writes no cells, while TABLENO still
        ''' feeds the Table Name link below.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTableNoColumn() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "TABLENO"
            column.HeaderText = "Table NO"
            column.Visible = False
            BuildTableNoItemStyle(column.ItemStyle)
            BuildTableNoHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildTableNameItemStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildTableNameHeaderStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Each row's link text is TABLE_NAME and its URL comes from TABLENO through the format
        ''' string; a row with TABLENO 42 links to ~/DataGridDataEntry/DataSummary.aspx?TabNo=42.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTableNameColumn() As HyperLinkColumn
            Dim column As New HyperLinkColumn()
            column.HeaderText = "Table Name"
            column.DataNavigateUrlField = "TABLENO"
            column.DataNavigateUrlFormatString = "~/DataGridDataEntry/DataSummary.aspx?TabNo={0}"
            column.DataTextField = "TABLE_NAME"
            BuildTableNameItemStyle(column.ItemStyle)
            BuildTableNameHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildRecordTypeItemStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildRecordTypeHeaderStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Shows MULTI_REC under the Record Type header, left-aligned and allowed to wrap.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildRecordTypeColumn() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "MULTI_REC"
            column.HeaderText = "Record Type"
            BuildRecordTypeItemStyle(column.ItemStyle)
            BuildRecordTypeHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildShareableItemStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Center
            style.Wrap = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildShareableHeaderStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Center
        End Sub

        ''' <summary>
        ''' Shows SHARABLE centered, matching the grid default, while the other text columns align
        ''' left.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildShareableColumn() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "SHARABLE"
            column.HeaderText = "Shareable"
            BuildShareableItemStyle(column.ItemStyle)
            BuildShareableHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildTimePeriodItemStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
            style.Wrap = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildTimePeriodHeaderStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Left
        End Sub

        ''' <summary>
        ''' Shows TIME_PERIOD left-aligned and wrapping, like the other text columns.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTimePeriodColumn() As BoundColumn
            Dim column As New BoundColumn()
            column.DataField = "TIME_PERIOD"
            column.HeaderText = "Time Period"
            BuildTimePeriodItemStyle(column.ItemStyle)
            BuildTimePeriodHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        ''' <summary>
        ''' Each action button is created once per grid row by the template. Setting TemplateControl
        ''' to Me makes the ~ in ImageUrl resolve against this control's location rather than the
        ''' row's.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildTableWatchButton() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "Imagetablewatch"
            button.ImageUrl = "~/images/eye_Icon.gif"
            button.ToolTip = "Click to view Table Watch ."
            ' A click posts back and raises NavigateToTableWatch on this control; because every
            ' row has its own button, the sender is the clicked row's button.
            AddHandler button.Click, AddressOf NavigateToTableWatch
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTablePropertiesButton() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "Imgtableproperties"
            button.ImageUrl = "~/images/Note_2.gif"
            button.ToolTip = "Click to view Table structure."
            AddHandler button.Click, AddressOf NavigateToNewTable
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildColumnDefButton() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "ImageButton2"
            button.ImageUrl = "~/images/Table.gif"
            button.ToolTip = "Click to access data in table."
            AddHandler button.Click, AddressOf NavigateToColumnDef
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGrantButton() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "ImgTableGrant"
            button.ImageUrl = "~/images/Lock_Green_Icon.gif"
            button.ToolTip = "Click to provide the grant to user"
            AddHandler button.Click, AddressOf NavigateToGrant
            Return button
        End Function

        ''' <summary>
        ''' Unlike the other four action buttons, the delete button is given no ToolTip.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildDeleteButton() As ImageButton
            Dim button As New ImageButton()
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "ImgTableDelete"
            button.ImageUrl = "~/images/Delete_Icon.gif"
            AddHandler button.Click, AddressOf NavigateToDelete
            Return button
        End Function

        ''' <summary>
        ''' Template instantiation method: CompiledTemplateBuilder calls it once for each grid item
        ''' and passes that item's cell as the container. The same five IDs repeat in every row, but
        ''' each DataGridItem is a naming container, so the rendered ids still differ from row to
        ''' row.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildActionButtons(ByVal container As Control)
            Dim watchButton, propertiesButton, columnDefButton, grantButton, deleteButton As ImageButton
            Dim parser As IParserAccessor = container
            ' Literal whitespace between the buttons puts a gap between the icons in the rendered
            ' HTML.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "             "))
            watchButton = BuildTableWatchButton()
            parser.AddParsedSubObject(watchButton)
            parser.AddParsedSubObject(New LiteralControl("             " & vbCrLf & "             "))
            propertiesButton = BuildTablePropertiesButton()
            parser.AddParsedSubObject(propertiesButton)
            parser.AddParsedSubObject(New LiteralControl("             " & vbCrLf & "             "))
            columnDefButton = BuildColumnDefButton()
            parser.AddParsedSubObject(columnDefButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "             "))
            grantButton = BuildGrantButton()
            parser.AddParsedSubObject(grantButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            deleteButton = BuildDeleteButton()
            parser.AddParsedSubObject(deleteButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "               "))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildActionsHeaderStyle(ByVal style As TableItemStyle)
            style.HorizontalAlign = HorizontalAlign.Center
        End Sub

        ''' <summary>
        ''' Wrap False keeps all five icons on one line inside the Actions cell.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildActionsColumn() As TemplateColumn
            Dim column As New TemplateColumn()
            ' Wraps BuildActionButtons in a template builder, so the buttons are created for each
            ' row during data binding rather than once here.
            column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildActionButtons))
            column.HeaderText = "Actions"
            column.ItemStyle.Wrap = False
            BuildActionsHeaderStyle(column.HeaderStyle)
            Return column
        End Function

        ''' <summary>
        ''' Adds the columns in display order, and any index-based access to Columns depends on it:
        ''' index 0 is the hidden TABLENO column, 1 Table Name, 2 Record Type, 3 Shareable, 4 Time
        ''' Period and 5 Actions.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildGridColumns(ByVal columns As DataGridColumnCollection)
            Dim tableNoColumn As BoundColumn = BuildTableNoColumn()
            columns.Add(tableNoColumn)
            Dim tableNameColumn As HyperLinkColumn = BuildTableNameColumn()
            columns.Add(tableNameColumn)
            Dim recordTypeColumn As BoundColumn = BuildRecordTypeColumn()
            columns.Add(recordTypeColumn)
            Dim shareableColumn As BoundColumn = BuildShareableColumn()
            columns.Add(shareableColumn)
            Dim timePeriodColumn As BoundColumn = BuildTimePeriodColumn()
            columns.Add(timePeriodColumn)
            Dim actionsColumn As TemplateColumn = BuildActionsColumn()
            columns.Add(actionsColumn)
        End Sub

        ''' <summary>
        ''' AutoGenerateColumns False limits the grid to the six columns built here, whatever extra
        ''' fields the bound data carries.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildDataGrid() As DataGrid
            Dim grid As New DataGrid()
            GrdDataTable = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "GrdDataTable"
            grid.Height = New Unit(1.0, UnitType.Pixel)
            grid.AutoGenerateColumns = False
            grid.Width = New Unit(97.0, UnitType.Percentage)
            grid.GridLines = GridLines.None
            BuildGridHeaderStyle(grid.HeaderStyle)
            BuildGridItemStyle(grid.ItemStyle)
            BuildGridColumns(grid.Columns)
            Return grid
        End Function

        ''' <summary>
        ''' The type attribute is set to button, so the input does not submit the form by itself; no
        ''' server click handler is attached here.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function BuildNewNodeButton() As HtmlInputButton
            Dim button As New HtmlInputButton()
            NewNodeButton = button
            CType(button, IAttributeAccessor).SetAttribute("type", "button")
            button.ID = "NewNodeButton"
            button.Value = "New"
            CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
            Return button
        End Function

        ''' <summary>
        ''' Builds the six children and adds them to this control in order: max link, access list,
        ''' type list, no-data label, grid, New button. Their positions 0 to 5 are the indexes
        ''' RenderControlTree uses, so inserting or reordering a child shifts every later index.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal ctrl As controls_mydata_ascx)
            ctrl.EnableViewState = True
            Dim maxLink As HtmlAnchor = BuildMaxButtonLink()
            Dim accessList, typesList As DropDownList
            Dim noDataLabel As Label
            Dim grid As DataGrid
            Dim newButton As HtmlInputButton
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(maxLink)
            accessList = BuildTableAccessList()
            parser.AddParsedSubObject(accessList)
            typesList = BuildTableTypesList()
            parser.AddParsedSubObject(typesList)
            noDataLabel = BuildNoTableDataLabel()
            parser.AddParsedSubObject(noDataLabel)
            grid = BuildDataGrid()
            parser.AddParsedSubObject(grid)
            newButton = BuildNewNodeButton()
            parser.AddParsedSubObject(newButton)
            ' Registering the delegate replaces the default rendering of the children, so each
            ' child appears only where RenderControlTree places it.
            ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderControlTree))
        End Sub

        ''' <summary>
        ''' Writes the markup in sequence, copying resource spans by offset and length; each span
        ''' starts where the previous one ended, for example 0 + 479 = 479 and 479 + 264 = 743. An
        ''' FEV value of INF or INFH picks the ../ image paths, and any other value or no value
        ''' picks the folder-relative paths.
        ''' </summary>
        Private Sub RenderControlTree(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            Me.WriteUTF8ResourceString(writer, 0, 479, True)
            If Request.QueryString("FEV") = "INF" Or Request.QueryString("FEV") = "INFH" Then
                writer.Write(vbCrLf & "<td style=""width: 4%;background-image:url(../images/IPmTopBg.gif);""><img src=""../images/IPmTopLeft.gif"" width=""18"" height=""27"" alt="""" /></td>" & vbCrLf & "<td style=""width: 96%;background-image:url(../images/IPmTopBg.gif);"">" & vbCrLf)
            Else
                writer.Write(vbCrLf & "<td style=""width: 4%;background-image:url(images/IPmTopBg.gif);""><img src=""images/IPmTopLeft.gif"" width=""18"" height=""27"" alt="""" /></td>" & vbCrLf & "<td style=""width: 96%;background-image:url(images/IPmTopBg.gif);"">" & vbCrLf)
            End If
            Me.WriteUTF8ResourceString(writer, 479, 264, True)
            ' The two branches write alternative spans. INF or INFH writes 743 to 1121. Any other
            ' value writes 1121 to 1975, then the maximize link (child 0) and a closing cell. So
            ' in the INF modes the maximize link is never rendered, and both paths rejoin at
            ' offset 1975.
            If Request.QueryString("FEV") = "INF" Or Request.QueryString("FEV") = "INFH" Then
                Me.WriteUTF8ResourceString(writer, 743, 378, True)
            Else
                Me.WriteUTF8ResourceString(writer, 1121, 854, True)
                parameterContainer.Controls(0).RenderControl(writer)
                writer.Write("</td>" & vbCrLf)
            End If
            Me.WriteUTF8ResourceString(writer, 1975, 258, True)
            ' From here on, only INF selects the ../ paths; INFH falls to the else branch and uses
            ' the folder-relative image paths.
            If Request.QueryString("FEV") = "INF" Then
                writer.Write(vbCrLf & "                                        <td style=""background-image:url(../images/IPmLeftBg.gif); height: 22px;"">&nbsp;</td>" & vbCrLf & "                                      ")
            Else
                writer.Write(vbCrLf & "                                        <td style=""background-image:url(images/IPmLeftBg.gif); height: 22px;"">&nbsp;</td>" & vbCrLf & "                                      ")
            End If
            Me.WriteUTF8ResourceString(writer, 2233, 267, True)
            ' Child 1 is the access drop-down and child 2 the type drop-down, each written right
            ' after its resource span: 2233 + 267 = 2500, then 2500 + 307 = 2807.
            parameterContainer.Controls(1).RenderControl(writer)
            Me.WriteUTF8ResourceString(writer, 2500, 307, True)
            parameterContainer.Controls(2).RenderControl(writer)
            Me.WriteUTF8ResourceString(writer, 2807, 283, True)
            If Request.QueryString("FEV") = "INF" Then
                writer.Write(vbCrLf & "  <td style="" background-image:url(../images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "  ")
            Else
                writer.Write(vbCrLf & "  <td style="" background-image:url(images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "  ")
            End If
            writer.Write(vbCrLf & " " & vbCrLf & "    <td style=""width:100%;height:100%;"">" & vbCrLf & "  <div id =""DIVTable"">" & vbCrLf & " ")
            ' Child 3, the no-data label, comes before child 4, the grid, inside DIVTable; while
            ' the label is hidden, only the grid's markup appears there.
            parameterContainer.Controls(3).RenderControl(writer)
            writer.Write(vbCrLf & "    ")
            parameterContainer.Controls(4).RenderControl(writer)
            writer.Write(vbCrLf & "    </div>" & vbCrLf & "    </td>" & vbCrLf & "    " & vbCrLf & "    ")
            If Request.QueryString("FEV") = "INF" Then
                writer.Write(vbCrLf & "        <td style="" background-image:url(../images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "    ")
            Else
                writer.Write(vbCrLf & "        <td style="" background-image:url(images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "    ")
            End If
            writer.Write(vbCrLf & " </tr>" & vbCrLf & "</table>" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "<tr>" & vbCrLf & "<td id=""TDTable2"" valign=""top"">" & vbCrLf & "<table style="" width:100%; background-color:#EDE6D5"" cellpadding =""0"" cellspacing=""0"">" & vbCrLf & "   <tr>" & vbCrLf & "   ")
            If Request.QueryString("FEV") = "INF" Then
                writer.Write(vbCrLf & "        <td style="" background-image:url(../images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "   ")
            Else
                writer.Write(vbCrLf & "        <td style="" background-image:url(images/IPmLeftBg.gif)"">&nbsp;</td>" & vbCrLf & "   ")
            End If
            writer.Write(vbCrLf & "    " & vbCrLf & "      <td style=""width: 14%""  class=""gNormalText"">&nbsp;" & vbCrLf & "       ")
            ' Only UserType A or C gets the New button (child 5); with any other value or none,
            ' the cell holds just a non-breaking space. Or evaluates both comparisons.
            If Session("UserType") = "A" Or Session("UserType") = "C" Then
                parameterContainer.Controls(5).RenderControl(writer)
                writer.Write(vbCrLf & "      ")
            End If
            writer.Write(vbCrLf & "       </td>" & vbCrLf & "      <td style=""width: 67%"" align=""left"" >&nbsp;</td>" & vbCrLf & "      <td style=""width: 19%"">&nbsp;</td>" & vbCrLf & " </tr>" & vbCrLf & "</table>" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "</table>" & vbCrLf & vbCrLf)
        End Sub

        ''' <summary>
        ''' Base initialization runs first, and the resource pointer is set before the tree is
        ''' built, so every WriteUTF8ResourceString call at render time reads from stringResource
        ''' starting at offset 0.
        ''' </summary>
        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(stringResource, 0)
            BuildControlTree(Me)
        End Sub

    End Class

End Namespace
