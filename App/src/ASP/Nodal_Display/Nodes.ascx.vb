' Builds the server-side control tree and the render routine for the Nodes user control, whose
' behavior lives in the inherited Nodal_Display_Nodes class. The first constructor call loads a
' shared string resource. FrameworkInitialize then points the control at that resource and adds
' its children in a fixed order: two drop-down lists, a hidden label, a five-column DataGrid and a
' New button. The render delegate writes slices of the resource between those children and picks
' each child by its index, so the child order and the resource offsets must stay in step. The New
' button is written out only for certain session user types.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System
Imports System.Web.UI.HtmlControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()> _
Public Class nodal_display_nodes_ascx
    Inherits Global.Nodal_Display_Nodes

#Region "Member Variables"

    ''' <summary>
    ''' Set once the first instance has loaded the resource, so later instances reuse
    ''' __stringResource instead of reading it again.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Holds this control's static markup text for all instances. FrameworkInitialize hands it to
    ''' SetStringResourcePointer, and __Render__control1 then reads it by offset and length.
    ''' </summary>
    Private Shared __stringResource As Object

#End Region

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
        MyBase.New()
        ' Gives the control its virtual path, whose directory is the base against which relative
        ' URLs inside this control resolve.
        Me.AppRelativeVirtualPath = "~/Nodal Display/Nodes.ascx"
        ' The constructor runs before FrameworkInitialize, so the shared field is filled before
        ' the first instance builds its tree and renders.
        If (nodal_display_nodes_ascx.__initialized = False) Then
            nodal_display_nodes_ascx.__stringResource = Me.ReadStringResource()
            nodal_display_nodes_ascx.__initialized = True
        End If
    End Sub

    ''' <summary>
    ''' Returning False turns off name-based wiring of handlers such as Page_Load. Events have to be
    ''' attached explicitly, as the image button Click handlers are below.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

#Region "Control Builders"

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control3() As ListItem
        Dim __ctrl As ListItem
        __ctrl = New ListItem()
        __ctrl.Text = "Children of the Node"
        __ctrl.Value = "1"
        __ctrl.Selected = True
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control4() As ListItem
        Dim __ctrl As ListItem
        __ctrl = New ListItem()
        __ctrl.Text = "Nodes I Control"
        __ctrl.Value = "2"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control5() As ListItem
        Dim __ctrl As ListItem
        __ctrl = New ListItem()
        __ctrl.Text = "Nodes I have access to"
        __ctrl.Value = "3"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As ListItemCollection)
        ' Items are added in order. Their values 1, 2 and 3 are what SelectedValue returns, and
        ' item 1 starts selected, so the list has a value on the first request.
        Dim __ctrl1 As ListItem = Me.__BuildControl__control3()
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As ListItem = Me.__BuildControl__control4()
        __ctrl.Add(__ctrl2)
        Dim __ctrl3 As ListItem = Me.__BuildControl__control5()
        __ctrl.Add(__ctrl3)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControldrpNodesAccess() As DropDownList
        Dim __ctrl As DropDownList
        __ctrl = New DropDownList()
        ' The base-class field is assigned before the list is configured, so code in
        ' Nodal_Display_Nodes works with the same instance that goes into the tree.
        Me.drpNodesAccess = __ctrl
        ' The theme's stylesheet skin is applied first, so the ID, CssClass and other values set
        ' next override anything the skin sets.
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "drpNodesAccess"
        __ctrl.CssClass = "gDropDownList"
        ' Posts the form back as soon as the user changes the selection, instead of waiting for a
        ' button.
        __ctrl.AutoPostBack = True
        Me.__BuildControl__control2(__ctrl.Items)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControldrpNodeTypes() As DropDownList
        Dim __ctrl As DropDownList
        __ctrl = New DropDownList()
        Me.drpNodeTypes = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "drpNodeTypes"
        __ctrl.CssClass = "gDropDownList"
        __ctrl.AutoPostBack = True
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControllblNoNodes() As Label
        Dim __ctrl As Label
        __ctrl = New Label()
        Me.lblNoNodes = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "lblNoNodes"
        __ctrl.Text = "There are no action items to display"
        ' Starts hidden and renders nothing until other code sets Visible to True.
        __ctrl.Visible = False
        __ctrl.CssClass = "gNormalText"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control6(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "gGridHeader"
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control7(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "gGridText"
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control10(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
        __ctrl.Wrap = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control11(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    ''' <summary>
    ''' First grid column. It shows NODE_NUM centered, and separate helpers set its cell and header
    ''' styles.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control9() As BoundColumn
        Dim __ctrl As BoundColumn
        __ctrl = New BoundColumn()
        __ctrl.DataField = "NODE_NUM"
        __ctrl.HeaderText = "Node No."
        Me.__BuildControl__control10(__ctrl.ItemStyle)
        Me.__BuildControl__control11(__ctrl.HeaderStyle)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control13(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Left
        __ctrl.Wrap = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control14(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Left
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control12() As HyperLinkColumn
        Dim __ctrl As HyperLinkColumn
        __ctrl = New HyperLinkColumn()
        __ctrl.HeaderText = "Description"
        __ctrl.DataNavigateUrlField = "NODE_NUM"
        ' The {0} placeholder takes the row's NODE_NUM. A row with NODE_NUM 42 links to
        ' ~/NodalDisplay.aspx?Nodal_ID=42 and shows NODE_DESC as the link text.
        __ctrl.DataNavigateUrlFormatString = "~/NodalDisplay.aspx?Nodal_ID={0}"
        __ctrl.DataTextField = "NODE_DESC"
        Me.__BuildControl__control13(__ctrl.ItemStyle)
        Me.__BuildControl__control14(__ctrl.HeaderStyle)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control16(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Left
        __ctrl.Wrap = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control17(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Left
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control15() As BoundColumn
        Dim __ctrl As BoundColumn
        __ctrl = New BoundColumn()
        __ctrl.DataField = "TYPE_DESC"
        __ctrl.HeaderText = "Type"
        Me.__BuildControl__control16(__ctrl.ItemStyle)
        Me.__BuildControl__control17(__ctrl.HeaderStyle)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control19(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Left
        __ctrl.Wrap = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control20(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Left
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control18() As BoundColumn
        Dim __ctrl As BoundColumn
        __ctrl = New BoundColumn()
        __ctrl.DataField = "NODE_STATUS"
        __ctrl.HeaderText = "Status"
        Me.__BuildControl__control19(__ctrl.ItemStyle)
        Me.__BuildControl__control20(__ctrl.HeaderStyle)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control23() As ImageButton
        Dim __ctrl As ImageButton
        __ctrl = New ImageButton()
        ' The button is created inside a grid row template, and setting TemplateControl to this
        ' control makes its URL resolution use this control.
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "ImgNodeStructure"
        __ctrl.ImageUrl = "~/images/Note_1.gif"
        __ctrl.ToolTip = "Click to view the graphical structure for this node."
        ' Each grid row gets its own button, and every one raises NodeStructureTransfer on this
        ' control, passing the clicked button as sender.
        AddHandler __ctrl.Click, AddressOf Me.NodeStructureTransfer
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control24() As ImageButton
        Dim __ctrl As ImageButton
        __ctrl = New ImageButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "ImgNodeProperties"
        __ctrl.ImageUrl = "~/images/Note_2.gif"
        __ctrl.ToolTip = "Click to view node structure."
        AddHandler __ctrl.Click, AddressOf Me.NodePropertyTransfer
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control25() As ImageButton
        Dim __ctrl As ImageButton
        __ctrl = New ImageButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "ImgNodeStatusUpdateSubNodes"
        __ctrl.ImageUrl = "~/images/Note_3.gif"
        __ctrl.ToolTip = "Click to send a status update request to all sub-nodes."
        AddHandler __ctrl.Click, AddressOf Me.NavigateToNodeStatusRequest
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control26() As ImageButton
        Dim __ctrl As ImageButton
        __ctrl = New ImageButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "ImgNodeStatusUpdate"
        __ctrl.ImageUrl = "~/images/Note_4.gif"
        __ctrl.ToolTip = "Click to update status of the node on screen"
        AddHandler __ctrl.Click, AddressOf Me.NavigateToNodeStausReport
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control27() As ImageButton
        Dim __ctrl As ImageButton
        __ctrl = New ImageButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "ImgNodeFavourite"
        __ctrl.ImageUrl = "~/images/addnote.gif"
        __ctrl.ToolTip = "Click to add the node to the user favourite"
        AddHandler __ctrl.Click, AddressOf Me.AddNodeToFavourite
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control28() As ImageButton
        Dim __ctrl As ImageButton
        __ctrl = New ImageButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "ImgNodeGrant"
        __ctrl.ImageUrl = "~/images/Lock_Green_Icon.gif"
        __ctrl.ToolTip = "Click to provide the grant to user"
        AddHandler __ctrl.Click, AddressOf Me.NavigateToGrant
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control29() As ImageButton
        Dim __ctrl As ImageButton
        __ctrl = New ImageButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "ImgNodeDelete"
        __ctrl.ImageUrl = "~/images/Delete_Icon.gif"
        AddHandler __ctrl.Click, AddressOf Me.NavigateToDelete
        Return __ctrl
    End Function

    ''' <summary>
    ''' Builds the body of the Actions column once per grid row, adding seven image buttons with
    ''' literal spacing into that row's container. The same IDs repeat on every row, but each
    ''' DataGridItem is its own naming container, so the rendered IDs stay unique.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control22(ByVal __ctrl As Control)
        Dim __ctrl1 As ImageButton
        Dim __ctrl2 As ImageButton
        Dim __ctrl3 As ImageButton
        Dim __ctrl4 As ImageButton
        Dim __ctrl5 As ImageButton
        Dim __ctrl6 As ImageButton
        Dim __ctrl7 As ImageButton
        Dim __parser As IParserAccessor = __ctrl
        ' The literals hold spacing and &nbsp; between the icons. Removing them changes the gaps
        ' between buttons.
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "          " & vbCrLf & "                "))
        __ctrl1 = Me.__BuildControl__control23()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                "))
        __ctrl2 = Me.__BuildControl__control24()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        __ctrl3 = Me.__BuildControl__control25()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                "))
        __ctrl4 = Me.__BuildControl__control26()
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        __ctrl5 = Me.__BuildControl__control27()
        __parser.AddParsedSubObject(__ctrl5)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        __ctrl6 = Me.__BuildControl__control28()
        __parser.AddParsedSubObject(__ctrl6)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        __ctrl7 = Me.__BuildControl__control29()
        __parser.AddParsedSubObject(__ctrl7)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                              " & vbCrLf & "               "))
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control30(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control21() As TemplateColumn
        Dim __ctrl As TemplateColumn
        __ctrl = New TemplateColumn()
        ' CompiledTemplateBuilder calls __BuildControl__control22 each time the grid instantiates
        ' the template, once per data row.
        __ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control22))
        __ctrl.HeaderText = "Actions"
        ' Turning wrapping off keeps the seven icons on one line in each cell.
        __ctrl.ItemStyle.Wrap = False
        Me.__BuildControl__control30(__ctrl.HeaderStyle)
        Return __ctrl
    End Function

    ''' <summary>
    ''' Columns are added in display order: number, linked description, type, status, actions.
    ''' Column indexes follow this order, so reordering shifts them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control8(ByVal __ctrl As DataGridColumnCollection)
        Dim __ctrl1 As BoundColumn = Me.__BuildControl__control9()
        __ctrl.Add(__ctrl1)
        Dim __ctrl2 As HyperLinkColumn = Me.__BuildControl__control12()
        __ctrl.Add(__ctrl2)
        Dim __ctrl3 As BoundColumn = Me.__BuildControl__control15()
        __ctrl.Add(__ctrl3)
        Dim __ctrl4 As BoundColumn = Me.__BuildControl__control18()
        __ctrl.Add(__ctrl4)
        Dim __ctrl5 As TemplateColumn = Me.__BuildControl__control21()
        __ctrl.Add(__ctrl5)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlGrdNodes() As DataGrid
        Dim __ctrl As DataGrid
        __ctrl = New DataGrid()
        Me.GrdNodes = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "GrdNodes"
        ' With auto-generation off, the grid shows only the five columns added by
        ' __BuildControl__control8, whatever other fields the data source holds.
        __ctrl.AutoGenerateColumns = False
        ' The grid takes 97 percent of the width of its containing element.
        __ctrl.Width = New Unit(97.0R, UnitType.Percentage)
        __ctrl.GridLines = GridLines.None
        Me.__BuildControl__control6(__ctrl.HeaderStyle)
        Me.__BuildControl__control7(__ctrl.ItemStyle)
        Me.__BuildControl__control8(__ctrl.Columns)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlNewNodeButton() As HtmlInputButton
        Dim __ctrl As HtmlInputButton
        __ctrl = New HtmlInputButton()
        Me.NewNodeButton = __ctrl
        ' The type is set as a raw attribute through IAttributeAccessor, as are class and onclick
        ' below.
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
        __ctrl.ID = "NewNodeButton"
        __ctrl.Value = "New"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
        ' The click navigates in the browser with no postback. The path is relative to the current
        ' page URL, not to the application root.
        CType(__ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:window.location.href='Nodes/AddNewNode.aspx'; ")
        Return __ctrl
    End Function

    ''' <summary>
    ''' Adds the five top-level children in the index order that __Render__control1 uses: 0 access
    ''' list, 1 type list, 2 label, 3 grid, 4 New button. Inserting or moving a child here breaks
    ''' that mapping.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControlTree(ByVal __ctrl As nodal_display_nodes_ascx)
        Dim __ctrl1 As DropDownList = Me.__BuildControldrpNodesAccess()
        Dim __ctrl2 As DropDownList
        Dim __ctrl3 As Label
        Dim __ctrl4 As DataGrid
        Dim __ctrl5 As HtmlInputButton
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        __ctrl2 = Me.__BuildControldrpNodeTypes()
        __parser.AddParsedSubObject(__ctrl2)
        __ctrl3 = Me.__BuildControllblNoNodes()
        __parser.AddParsedSubObject(__ctrl3)
        __ctrl4 = Me.__BuildControlGrdNodes()
        __parser.AddParsedSubObject(__ctrl4)
        __ctrl5 = Me.__BuildControlNewNodeButton()
        __parser.AddParsedSubObject(__ctrl5)
        ' Replacing the default rendering means the children appear only where __Render__control1
        ' writes them.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__Render__control1))
    End Sub

#End Region

#Region "Rendering"

    ''' <summary>
    ''' Writes the static markup in five contiguous resource slices and renders each child between
    ''' them by its index. The first slice covers 0 to 2262, the next starts there and runs 277 to
    ''' end at 2539, and the rest run 389 to 2928, 512 to 3440 and 275 to 3715.
    ''' </summary>
    Private Sub __Render__control1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        Me.WriteUTF8ResourceString(__w, 0, 2262, True)
        parameterContainer.Controls(0).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 2262, 277, True)
        parameterContainer.Controls(1).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 2539, 389, True)
        parameterContainer.Controls(2).RenderControl(__w)
        ' Only this whitespace separates the label from the grid.
        __w.Write(vbCrLf & "     ")
        parameterContainer.Controls(3).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 2928, 512, True)
        ' The New button is still in the tree for every user but produces output only when the
        ' session UserType is A or C. Or evaluates both comparisons.
        If Session("UserType") = "A" Or Session("UserType") = "C" Then
            parameterContainer.Controls(4).RenderControl(__w)
            __w.Write(" " & vbCrLf & "                                      ")
        End If
        ' The closing slice is written whatever the user type, so the surrounding markup is
        ' complete in both cases.
        Me.WriteUTF8ResourceString(__w, 3440, 275, True)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' This must run before __BuildControlTree so that the render delegate has the resource to
        ' read. Offset 0 means slice offsets count from the start of the resource.
        Me.SetStringResourcePointer(nodal_display_nodes_ascx.__stringResource, 0)
        ' Rebuilds the children for every instance, including on postback, so they exist before
        ' view state and events are processed.
        Me.__BuildControlTree(Me)
    End Sub

#End Region

End Class
End Namespace
