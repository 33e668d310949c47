' Builds the server-side control tree and the HTML output for a user control that lists data
' tables in a grid, with two filter drop-downs, a hidden empty-data label and a New button.
' FrameworkInitialize first points the control at a string resource that is read once per class
' and shared by every instance. It then calls __BuildControlTree, which creates each child through
' its own builder method and adds them in a fixed order. Builders store each control in a field
' inherited from the base class and wire the grid's per-row image buttons to handler methods
' there. At render time __Render__control1 interleaves slices of the shared resource with the
' children by index, so the add order and the render indices must stay in step.
Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class nodal_display_mydata_ascx
        Inherits Global.Nodal_Display_MyData

        ''' <summary>
        ''' Shared, so once the first instance sets it to True it stays True for every later
        ''' instance in the same application domain, and the resource is read only once.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Holds the object returned by ReadStringResource; FrameworkInitialize passes it to
        ''' SetStringResourcePointer so that the markup slices written in __Render__control1 come
        ''' from it.
        ''' </summary>
        Private Shared __stringResource As Object

        ''' <summary>
        ''' DebuggerNonUserCode makes the debugger step over this constructor and every builder
        ''' marked the same way, so breakpoints inside them may be passed by when only user code is
        ''' debugged.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            ' The path relative to the application root is what ASP.NET uses to resolve "~" URLs
            ' for this control, such as the image paths and the link format string set below.
            Me.AppRelativeVirtualPath = "~/Nodal Display/MyData.ascx"
            ' Only the first constructed instance loads the resource and sets the flag; every
            ' later instance skips this block and reuses the stored object.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False turns off automatic binding of event methods by their names (such as
        ''' Page_Load), so handlers must be attached explicitly, as the AddHandler calls below do.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.WebControls.ListItem
            Dim __ctrl As System.Web.UI.WebControls.ListItem
            __ctrl = New System.Web.UI.WebControls.ListItem()
            __ctrl.Text = "Data for the Node"
            __ctrl.Value = "1"
            ' Selected makes "Data for the Node" (value "1") the entry shown on first load; the
            ' entries with values "2" and "3" come from the next two builders and start
            ' unselected.
            __ctrl.Selected = True
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.WebControls.ListItem
            Dim __ctrl As System.Web.UI.WebControls.ListItem
            __ctrl = New System.Web.UI.WebControls.ListItem()
            __ctrl.Text = "Tables I Control"
            __ctrl.Value = "2"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.WebControls.ListItem
            Dim __ctrl As System.Web.UI.WebControls.ListItem
            __ctrl = New System.Web.UI.WebControls.ListItem()
            __ctrl.Text = "Tables I have access to"
            __ctrl.Value = "3"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As System.Web.UI.WebControls.ListItemCollection)
            ' Entries are added in the order 1, 2, 3, which is also the order they are listed in
            ' the drop-down.
            Dim __item1 As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control3()
            __ctrl.Add(__item1)
            Dim __item2 As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control4()
            __ctrl.Add(__item2)
            Dim __item3 As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control5()
            __ctrl.Add(__item3)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpTableAccess() As System.Web.UI.WebControls.DropDownList
            Dim __ctrl As System.Web.UI.WebControls.DropDownList
            __ctrl = New System.Web.UI.WebControls.DropDownList()
            ' The inherited field is assigned before any property is set, so code in the base
            ' class can reach this drop-down by name once the tree is built.
            drpTableAccess = __ctrl
            ' The theme's stylesheet skin is applied first so that the explicit ID, CssClass and
            ' other values set after it take precedence over any skin values.
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "drpTableAccess"
            __ctrl.CssClass = "gDropDownList"
            ' AutoPostBack posts the form as soon as the user picks another entry, so the server
            ' sees the new selection without a separate submit button.
            __ctrl.AutoPostBack = True
            Me.__BuildControl__control2(__ctrl.Items)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As System.Web.UI.WebControls.ListItem
            Dim __ctrl As System.Web.UI.WebControls.ListItem
            __ctrl = New System.Web.UI.WebControls.ListItem()
            __ctrl.Text = "All"
            __ctrl.Value = "-1"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As System.Web.UI.WebControls.ListItem
            Dim __ctrl As System.Web.UI.WebControls.ListItem
            __ctrl = New System.Web.UI.WebControls.ListItem()
            __ctrl.Text = "Yearly"
            __ctrl.Value = "Y"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As System.Web.UI.WebControls.ListItem
            Dim __ctrl As System.Web.UI.WebControls.ListItem
            __ctrl = New System.Web.UI.WebControls.ListItem()
            __ctrl.Text = "Quarterly"
            __ctrl.Value = "Q"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As System.Web.UI.WebControls.ListItem
            Dim __ctrl As System.Web.UI.WebControls.ListItem
            __ctrl = New System.Web.UI.WebControls.ListItem()
            __ctrl.Text = "Monthly"
            __ctrl.Value = "M"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As System.Web.UI.WebControls.ListItem
            Dim __ctrl As System.Web.UI.WebControls.ListItem
            __ctrl = New System.Web.UI.WebControls.ListItem()
            __ctrl.Text = "Weekly"
            __ctrl.Value = "W"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As System.Web.UI.WebControls.ListItem
            Dim __ctrl As System.Web.UI.WebControls.ListItem
            __ctrl = New System.Web.UI.WebControls.ListItem()
            __ctrl.Text = "Indefinite"
            __ctrl.Value = "I"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(ByVal __ctrl As System.Web.UI.WebControls.ListItemCollection)
            ' No entry here sets Selected, so on first load the drop-down shows its first entry,
            ' "All" with value "-1".
            Dim __item1 As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control7()
            __ctrl.Add(__item1)
            Dim __item2 As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control8()
            __ctrl.Add(__item2)
            Dim __item3 As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control9()
            __ctrl.Add(__item3)
            Dim __item4 As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control10()
            __ctrl.Add(__item4)
            Dim __item5 As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control11()
            __ctrl.Add(__item5)
            Dim __item6 As System.Web.UI.WebControls.ListItem = Me.__BuildControl__control12()
            __ctrl.Add(__item6)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpTableTypes() As System.Web.UI.WebControls.DropDownList
            Dim __ctrl As System.Web.UI.WebControls.DropDownList
            __ctrl = New System.Web.UI.WebControls.DropDownList()
            drpTableTypes = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "drpTableTypes"
            __ctrl.CssClass = "gDropDownList"
            __ctrl.AutoPostBack = True
            ' The six entries are added in the order All, Yearly, Quarterly, Monthly, Weekly,
            ' Indefinite, which is their display order.
            Me.__BuildControl__control6(__ctrl.Items)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblNoTableData() As System.Web.UI.WebControls.Label
            Dim __ctrl As System.Web.UI.WebControls.Label
            __ctrl = New System.Web.UI.WebControls.Label()
            ' Stored in the inherited field so other code can change its Visible and Text at run
            ' time.
            lblNoTableData = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "lblNoTableData"
            __ctrl.Text = "There are no action items to display"
            ' The label starts hidden, so RenderControl emits nothing for it until Visible is set
            ' to True elsewhere.
            __ctrl.Visible = False
            __ctrl.CssClass = "gNormalText"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control13(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            ' Grid-wide header style; the per-column header styles applied later override the
            ' alignment, left for most columns and centred for Shareable and Actions.
            __ctrl.CssClass = "gGridHeader"
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            ' Grid-wide item style with class gGridText; each column's own item style overrides
            ' the centred alignment where it sets one.
            __ctrl.CssClass = "gGridText"
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control17(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
            __ctrl.Wrap = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control18(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As System.Web.UI.WebControls.BoundColumn
            Dim __ctrl As System.Web.UI.WebControls.BoundColumn
            __ctrl = New System.Web.UI.WebControls.BoundColumn()
            ' TABLENO is bound to the grid's first column (index 0) but hidden by Visible False;
            ' the Table Name column builds its link from the same field.
            __ctrl.DataField = "TABLENO"
            __ctrl.HeaderText = "Table NO"
            __ctrl.Visible = False
            Me.__BuildControl__control17(__ctrl.ItemStyle)
            Me.__BuildControl__control18(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control20(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
            __ctrl.Wrap = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control21(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As System.Web.UI.WebControls.HyperLinkColumn
            Dim __ctrl As System.Web.UI.WebControls.HyperLinkColumn
            __ctrl = New System.Web.UI.WebControls.HyperLinkColumn()
            __ctrl.HeaderText = "Table Name"
            ' Each row's link URL is the format string with {0} replaced by that row's TABLENO,
            ' while the link text shows TABLE_NAME; a row with TABLENO 42 links to
            ' ~/DataGridDataEntry/DataSummary.aspx?TabNo=42.
            __ctrl.DataNavigateUrlField = "TABLENO"
            __ctrl.DataNavigateUrlFormatString = "~/DataGridDataEntry/DataSummary.aspx?TabNo={0}"
            __ctrl.DataTextField = "TABLE_NAME"
            Me.__BuildControl__control20(__ctrl.ItemStyle)
            Me.__BuildControl__control21(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control23(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
            __ctrl.Wrap = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control24(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As System.Web.UI.WebControls.BoundColumn
            Dim __ctrl As System.Web.UI.WebControls.BoundColumn
            __ctrl = New System.Web.UI.WebControls.BoundColumn()
            ' MULTI_REC is shown under "Record Type" with no format string, so the cell holds the
            ' field's value as text.
            __ctrl.DataField = "MULTI_REC"
            __ctrl.HeaderText = "Record Type"
            Me.__BuildControl__control23(__ctrl.ItemStyle)
            Me.__BuildControl__control24(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control26(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
            __ctrl.Wrap = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As System.Web.UI.WebControls.BoundColumn
            Dim __ctrl As System.Web.UI.WebControls.BoundColumn
            __ctrl = New System.Web.UI.WebControls.BoundColumn()
            ' SHARABLE is the only data column whose cells and header are centred (by the two
            ' helpers called below) rather than left-aligned.
            __ctrl.DataField = "SHARABLE"
            __ctrl.HeaderText = "Shareable"
            Me.__BuildControl__control26(__ctrl.ItemStyle)
            Me.__BuildControl__control27(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control29(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
            __ctrl.Wrap = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Left
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As System.Web.UI.WebControls.BoundColumn
            Dim __ctrl As System.Web.UI.WebControls.BoundColumn
            __ctrl = New System.Web.UI.WebControls.BoundColumn()
            ' TIME_PERIOD is shown left-aligned and wrapping, with no format string applied.
            __ctrl.DataField = "TIME_PERIOD"
            __ctrl.HeaderText = "Time Period"
            Me.__BuildControl__control29(__ctrl.ItemStyle)
            Me.__BuildControl__control30(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As System.Web.UI.WebControls.ImageButton
            Dim __ctrl As System.Web.UI.WebControls.ImageButton
            __ctrl = New System.Web.UI.WebControls.ImageButton()
            ' Setting TemplateControl ties the button, which is created inside a grid row, to this
            ' user control for resolving the "~" image path.
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "Imagetablewatch"
            __ctrl.ImageUrl = "~/images/eye_Icon.gif"
            __ctrl.ToolTip = "Click to view Table Watch ."
            ' Click is an image-click event raised on postback for the row whose icon was clicked;
            ' NavigateToTableWatch must match the ImageClickEventHandler signature, as must the
            ' handlers wired in the next four builders.
            AddHandler __ctrl.Click, AddressOf Me.NavigateToTableWatch
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As System.Web.UI.WebControls.ImageButton
            Dim __ctrl As System.Web.UI.WebControls.ImageButton
            __ctrl = New System.Web.UI.WebControls.ImageButton()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "Imgtableproperties"
            __ctrl.ImageUrl = "~/images/Note_2.gif"
            __ctrl.ToolTip = "Click to view Table structure."
            AddHandler __ctrl.Click, AddressOf Me.NavigateToNewTable
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control35() As System.Web.UI.WebControls.ImageButton
            Dim __ctrl As System.Web.UI.WebControls.ImageButton
            __ctrl = New System.Web.UI.WebControls.ImageButton()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "ImageButton2"
            __ctrl.ImageUrl = "~/images/Table.gif"
            __ctrl.ToolTip = "Click to access data in table."
            AddHandler __ctrl.Click, AddressOf Me.NavigateToColumnDef
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As System.Web.UI.WebControls.ImageButton
            Dim __ctrl As System.Web.UI.WebControls.ImageButton
            __ctrl = New System.Web.UI.WebControls.ImageButton()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "ImgTableGrant"
            __ctrl.ImageUrl = "~/images/Lock_Green_Icon.gif"
            __ctrl.ToolTip = "Click to provide the grant to user"
            AddHandler __ctrl.Click, AddressOf Me.NavigateToGrant
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As System.Web.UI.WebControls.ImageButton
            Dim __ctrl As System.Web.UI.WebControls.ImageButton
            __ctrl = New System.Web.UI.WebControls.ImageButton()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "ImgTableDelete"
            __ctrl.ImageUrl = "~/images/Delete_Icon.gif"
            ' Unlike the other four action buttons, this one gets no ToolTip.
            AddHandler __ctrl.Click, AddressOf Me.NavigateToDelete
            Return __ctrl
        End Function

        ''' <summary>
        ''' Used as the item template of the Actions column, so the grid calls it once per item row
        ''' and each row gets its own five buttons; the fixed IDs stay distinct across rows because
        ''' each grid row is a naming container.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control32(ByVal __ctrl As System.Web.UI.Control)
            Dim __button1 As System.Web.UI.WebControls.ImageButton
            Dim __button2 As System.Web.UI.WebControls.ImageButton
            Dim __button3 As System.Web.UI.WebControls.ImageButton
            Dim __button4 As System.Web.UI.WebControls.ImageButton
            Dim __button5 As System.Web.UI.WebControls.ImageButton
            Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
            ' The whitespace literals between the buttons only reproduce the spacing of the
            ' markup, which puts visible gaps between the inline icons in the browser.
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "             "))
            __button1 = Me.__BuildControl__control33()
            __parser.AddParsedSubObject(__button1)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("             " & vbCrLf & "             "))
            __button2 = Me.__BuildControl__control34()
            __parser.AddParsedSubObject(__button2)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl("             " & vbCrLf & "             "))
            __button3 = Me.__BuildControl__control35()
            __parser.AddParsedSubObject(__button3)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "             "))
            __button4 = Me.__BuildControl__control36()
            __parser.AddParsedSubObject(__button4)
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "             "))
            __button5 = Me.__BuildControl__control37()
            __parser.AddParsedSubObject(__button5)
            ' The trailing literal is added after the last button, so each row's template holds
            ' five buttons and six literals, alternating and starting with a literal.
            __parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "             " & vbCrLf & "               "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control38(ByVal __ctrl As System.Web.UI.WebControls.TableItemStyle)
            __ctrl.HorizontalAlign = System.Web.UI.WebControls.HorizontalAlign.Center
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As System.Web.UI.WebControls.TemplateColumn
            Dim __ctrl As System.Web.UI.WebControls.TemplateColumn
            __ctrl = New System.Web.UI.WebControls.TemplateColumn()
            ' CompiledTemplateBuilder wraps __BuildControl__control32 as the column's ITemplate;
            ' only ItemTemplate is set, so the header row shows just the "Actions" text.
            __ctrl.ItemTemplate = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control32))
            __ctrl.HeaderText = "Actions"
            ' Wrap False keeps the five icons on a single line in each cell.
            __ctrl.ItemStyle.Wrap = False
            Me.__BuildControl__control38(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        ''' <summary>
        ''' Columns are added in a fixed order, so in each row TABLENO is cell 0, Table Name 1,
        ''' Record Type 2, Shareable 3, Time Period 4 and Actions 5.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control15(ByVal __ctrl As System.Web.UI.WebControls.DataGridColumnCollection)
            Dim __column1 As System.Web.UI.WebControls.BoundColumn = Me.__BuildControl__control16()
            __ctrl.Add(__column1)
            Dim __column2 As System.Web.UI.WebControls.HyperLinkColumn = Me.__BuildControl__control19()
            __ctrl.Add(__column2)
            Dim __column3 As System.Web.UI.WebControls.BoundColumn = Me.__BuildControl__control22()
            __ctrl.Add(__column3)
            Dim __column4 As System.Web.UI.WebControls.BoundColumn = Me.__BuildControl__control25()
            __ctrl.Add(__column4)
            Dim __column5 As System.Web.UI.WebControls.BoundColumn = Me.__BuildControl__control28()
            __ctrl.Add(__column5)
            Dim __column6 As System.Web.UI.WebControls.TemplateColumn = Me.__BuildControl__control31()
            __ctrl.Add(__column6)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlGrdDataTable() As System.Web.UI.WebControls.DataGrid
            Dim __ctrl As System.Web.UI.WebControls.DataGrid
            __ctrl = New System.Web.UI.WebControls.DataGrid()
            GrdDataTable = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "GrdDataTable"
            ' With AutoGenerateColumns False, the grid shows only the six declared columns,
            ' whatever other fields its data source holds.
            __ctrl.AutoGenerateColumns = False
            ' 97.0R is a Double literal; with UnitType.Percentage the grid takes 97% of the width
            ' of its container.
            __ctrl.Width = New System.Web.UI.WebControls.Unit(97.0R, System.Web.UI.WebControls.UnitType.Percentage)
            __ctrl.GridLines = System.Web.UI.WebControls.GridLines.None
            Me.__BuildControl__control13(__ctrl.HeaderStyle)
            Me.__BuildControl__control14(__ctrl.ItemStyle)
            Me.__BuildControl__control15(__ctrl.Columns)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlNewNodeButton() As System.Web.UI.HtmlControls.HtmlInputButton
            Dim __ctrl As System.Web.UI.HtmlControls.HtmlInputButton
            __ctrl = New System.Web.UI.HtmlControls.HtmlInputButton()
            NewNodeButton = __ctrl
            ' type="button" makes the browser render a plain button that does not submit the form
            ' when clicked; no server-side click handler is attached here.
            CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "button")
            __ctrl.ID = "NewNodeButton"
            __ctrl.Value = "New"
            ' The class is set as a raw attribute, so it is written to the output exactly as
            ' "gButton".
            CType(__ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "gButton")
            Return __ctrl
        End Function

        ''' <summary>
        ''' Adds the five children in a fixed order: access drop-down at index 0, types drop-down 1,
        ''' label 2, grid 3 and New button 4. __Render__control1 renders them by these indexes, so
        ''' reordering, adding or removing a child here must be matched there.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As nodal_display_mydata_ascx)
            Dim __access As System.Web.UI.WebControls.DropDownList = Me.__BuildControldrpTableAccess()
            Dim __types As System.Web.UI.WebControls.DropDownList
            Dim __label As System.Web.UI.WebControls.Label
            Dim __grid As System.Web.UI.WebControls.DataGrid
            Dim __button As System.Web.UI.HtmlControls.HtmlInputButton
            Dim __parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
            __parser.AddParsedSubObject(__access)
            __types = Me.__BuildControldrpTableTypes()
            __parser.AddParsedSubObject(__types)
            __label = Me.__BuildControllblNoTableData()
            __parser.AddParsedSubObject(__label)
            __grid = Me.__BuildControlGrdDataTable()
            __parser.AddParsedSubObject(__grid)
            __button = Me.__BuildControlNewNodeButton()
            __parser.AddParsedSubObject(__button)
            ' With a render delegate set, ASP.NET calls __Render__control1 instead of rendering
            ' the children one after another, which is how the static markup is placed between
            ' them.
            __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__Render__control1))
        End Sub

        ''' <summary>
        ''' The delegate is registered on this control, so parameterContainer is this control and
        ''' its Controls collection holds the five children in the order __BuildControlTree added
        ''' them.
        ''' </summary>
        Private Sub __Render__control1(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
            ' Each call writes one slice of the shared resource given as offset and length; the
            ' slices run back to back: 0+2305=2305, 2305+307=2612, 2612+407=3019, and the last one
            ' ends at 3019+403=3422.
            Me.WriteUTF8ResourceString(__w, 0, 2305, True)
            parameterContainer.Controls(0).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 2305, 307, True)
            parameterContainer.Controls(1).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 2612, 407, True)
            parameterContainer.Controls(2).RenderControl(__w)
            ' The label and the grid are separated only by a line break and spaces, unlike the
            ' other children, which have resource markup between them.
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(3).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 3019, 403, True)
            ' The New button is rendered only when the session's UserType equals "A" or "C"; for
            ' any other value it is skipped, yet it stays in the control tree.
            If Session("UserType") = "A" Or Session("UserType") = "C" Then
                parameterContainer.Controls(4).RenderControl(__w)
                __w.Write(vbCrLf & "      ")
            End If
            ' This closing markup is written whether or not the button was rendered, so the
            ' enclosing cells, rows and tables are closed in both cases.
            __w.Write(vbCrLf & "       </td>" & vbCrLf & "      <td style=""width: 67%"" align=""left"" >&nbsp;</td>" & vbCrLf & "      <td style=""width: 19%"">&nbsp;</td>" & vbCrLf & " </tr>" & vbCrLf & "</table>" & vbCrLf & "</td>" & vbCrLf & "</tr>" & vbCrLf & "</table>")
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs first, then the resource pointer is set, then the tree
            ' is built, so the children exist before the control's later life-cycle stages run.
            MyBase.FrameworkInitialize()
            ' Offset 0 anchors the pointer at the start of the resource, which is what the offsets
            ' used in __Render__control1 count from.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
        End Sub
    End Class
End Namespace
