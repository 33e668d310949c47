' Builds the server control tree for a table-layout page and renders it inside a fixed HTML frame.
' The layout grid or the content grid is shown, depending on the Layout query value. The
' constructor loads a shared string resource and a dependency list once per type.
' FrameworkInitialize then points the page at that resource and calls __BuildControlTree, which
' adds a head and a form. The form builder creates hidden fields, labels, two DataGrids and
' buttons in a fixed order, and __Renderform1 renders those children by index between slices of
' the resource text. Template columns create per-row text boxes, a drop-down and a check box, and
' their DataBinding handlers read the current row's fields through Eval.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    ''' <summary>
    ''' The page derives from Table_TableLayoutDefinition, whose fields (Head1, form1,
    ''' grdTableLayout and the others) are assigned by the builders below. Implementing
    ''' IRequiresSessionState gives each request read-write access to session state.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class table_tablelayoutdefinition_aspx
        Inherits Global.Table_TableLayoutDefinition
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by all instances. It becomes True after the first constructor has loaded the
        ''' string resource and the dependency list, so later instances reuse __stringResource and
        ''' __fileDependencies instead of reading them again.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Holds the wrapped dependency list for the markup file and its code file;
        ''' FrameworkInitialize adds it to every instance.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Table/TableLayoutDefinition.aspx"
            ' Only the first instance of the type enters this block, while the path assignment
            ' above runs for every instance.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' Dim dependencies(1) declares two slots, indexes 0 and 1: one for the markup file
                ' and one for its code file.
                Dim dependencies(1) As String
                dependencies(0) = "~/Table/TableLayoutDefinition.aspx"
                dependencies(1) = "~/Table/TableLayoutDefinition.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' This runs for every instance, not only the first, so every request served by this
            ' page gets this script timeout.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means methods such as Page_Load are not attached to page events by their
        ''' names, so handlers have to be wired some other way.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlTitle
            Dim __ctrl As HtmlTitle = New HtmlTitle()
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl("Table Layout Definition"))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlLink
            Dim __ctrl As HtmlLink = New HtmlLink()
            CType(__ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            ' The href is relative to the page's folder: for ~/Table/TableLayoutDefinition.aspx it
            ' resolves to ~/includes/style.css.
            __ctrl.Href = "../includes/style.css"
            Return __ctrl
        End Function

        ''' <summary>
        ''' The head's children are added as the title, then the stylesheet link, then a resource
        ''' slice at offset 0 with length 13633, then the script include.
        ''' CreateResourceBasedLiteralControl reads that slice through the pointer set in
        ''' FrameworkInitialize, so that call has to happen before this method runs.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlHead1() As HtmlHead
            Dim __ctrl As HtmlHead = New HtmlHead("head")
            Head1 = __ctrl
            __ctrl.ID = "Head1"
            Dim title As HtmlTitle = __BuildControl__control2()
            Dim link As HtmlLink
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(title)
            link = __BuildControl__control3()
            __parser.AddParsedSubObject(link)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 13633, True))
            ' As with the stylesheet, the relative src resolves from ~/Table/ to
            ' ~/JavaScripts/Lanmetec.js.
            __parser.AddParsedSubObject(New LiteralControl("<script type=""text/javascript"" src=""../JavaScripts/Lanmetec.js""></script>"))
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnDisplayRow() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            hdnDisplayRow = __ctrl
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnDisplayRow"
            __ctrl.Name = "hdnDisplayRow"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblTableDescription() As Label
            Dim __ctrl As Label = New Label()
            lblTableDescription = __ctrl
            ' ApplyStyleSheetSkin runs before the explicit property settings below, so any skin
            ' from a style-sheet theme is overridden wherever these lines set a value.
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblTableDescription"
            __ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            __ctrl.Text = "Validation Display Columns"
            __ctrl.ForeColor = System.Drawing.Color.Black
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblError() As Label
            Dim __ctrl As Label = New Label()
            lblError = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblError"
            __ctrl.Text = ""
            ' An invisible label renders nothing at all, so its cell in __Renderform1 stays empty
            ' until page code sets Visible and Text.
            __ctrl.Visible = False
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblMssgForGrid() As Label
            Dim __ctrl As Label = New Label()
            lblMssgForGrid = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "lblMssgForGrid"
            __ctrl.Text = ""
            __ctrl.Visible = False
            Return __ctrl
        End Function

        ''' <summary>
        ''' This is the grid-wide header style. HeaderStyle values set on individual columns are
        ''' merged on top of it for that column's header cell.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "gGridColorHeader"
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "gGridText"
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.Wrap = True
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        ''' <summary>
        ''' AlternatingItemStyle is merged over ItemStyle, so alternating rows keep the centred,
        ''' wrapping gGridText look and only restate the black border.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(ByVal __ctrl As TableItemStyle)
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        ''' <summary>
        ''' The column is bound to TableNo but has Visible=False, so no cell is output for it. It
        ''' still takes index 0 in Columns, which sets the index of every later column.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "TableNo"
            __ctrl.HeaderText = "TableNo"
            __ctrl.Visible = False
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control11(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        ''' <summary>
        ''' The visible headings differ from the field names: COLUMN_DESC shows as Column Name,
        ''' COLUMN_NAME as Data Field and COLUMN_LABEL as Prompt Label.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "COLUMN_DESC"
            __ctrl.HeaderText = "Column Name"
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __BuildControl__control10(__ctrl.ItemStyle)
            __BuildControl__control11(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control13(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "COLUMN_NAME"
            __ctrl.HeaderText = "Data Field"
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __BuildControl__control13(__ctrl.ItemStyle)
            __BuildControl__control14(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control16(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control17(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "COLUMN_LABEL"
            __ctrl.HeaderText = "Prompt Label"
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __BuildControl__control16(__ctrl.ItemStyle)
            __BuildControl__control17(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        ''' <summary>
        ''' Every row gets its own drpDisplayGroup. Each DataGridItem is a naming container, so the
        ''' repeated ID becomes a distinct UniqueID per row. The onChange attribute passes the
        ''' select element itself to the client function changeDisplay.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As DropDownList
            Dim __ctrl As DropDownList = New DropDownList()
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "drpDisplayGroup"
            __ctrl.CssClass = "gDropDownList"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onChange", "changeDisplay(this);")
            __ctrl.Width = New Unit(100.0R, UnitType.Pixel)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As ImageButton
            Dim __ctrl As ImageButton = New ImageButton()
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnNew"
            __ctrl.ImageUrl = "~/images/DocumentAdd.ico"
            __ctrl.ToolTip = "Click to add new group."
            ' The button's click returns whatever OpenGroupOrder returns: false stops the image
            ' button's postback, and true lets it submit.
            __ctrl.OnClientClick = "javascript:return OpenGroupOrder(this)"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As TextBox
            ' The style is set to display:none, so the row's COLUMN_NAME sits in an invisible text
            ' box in the same cell as the drop-down and is still posted with the form. MaxLength
            ' 80 limits what the browser accepts.
            Dim __ctrl As TextBox = New TextBox()
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtColumnName"
            __ctrl.CssClass = "gTextField"
            __ctrl.Width = New Unit(70.0R, UnitType.Pixel)
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "display:none")
            __ctrl.MaxLength = 80
            AddHandler __ctrl.DataBinding, AddressOf __DataBinding__control23
            Return __ctrl
        End Function

        ''' <summary>
        ''' This runs when the row binds. Me.Eval reads the named field from the data item currently
        ''' being bound, which for a DataGrid row is that row's record. Convert.ToString turns a
        ''' DBNull field into an empty string instead of throwing.
        ''' </summary>
        Public Sub __DataBinding__control23(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Container As DataGridItem
            Dim target As TextBox = CType(sender, TextBox)
            Container = CType(target.BindingContainer, DataGridItem)
            target.Text = System.Convert.ToString(Me.Eval("COLUMN_NAME"), System.Globalization.CultureInfo.CurrentCulture)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As Panel
            ' Children are added as the drop-down, the new-group button and the hidden column-name
            ' box, each separated by whitespace literals, so they render in that order inside the
            ' Display Group cell.
            Dim __ctrl As Panel = New Panel()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "PnlGroup"
            CType(__ctrl, IAttributeAccessor).SetAttribute("style", "height:100%; width:100%;")
            Dim displayGroup As DropDownList
            Dim newButton As ImageButton
            Dim columnName As TextBox
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                          "))
            displayGroup = __BuildControl__control21()
            __parser.AddParsedSubObject(displayGroup)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                          "))
            newButton = __BuildControl__control22()
            __parser.AddParsedSubObject(newButton)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                          "))
            columnName = __BuildControl__control23()
            __parser.AddParsedSubObject(columnName)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                          "))
            Return __ctrl
        End Function

        ''' <summary>
        ''' This is the template instantiation method. The grid calls it once per item and passes
        ''' that item's cell as __ctrl, so every row gets a fresh panel with its own controls.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control19(ByVal __ctrl As Control)
            Dim groupPanel As Panel
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                         "))
            groupPanel = __BuildControl__control20()
            __parser.AddParsedSubObject(groupPanel)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control24(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As TemplateColumn
            Dim __ctrl As TemplateColumn = New TemplateColumn()
            ' CompiledTemplateBuilder only stores the delegate here. __BuildControl__control19
            ' runs later, once for each item the grid creates.
            __ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control19))
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __ctrl.HeaderText = "Display Group"
            ' Only this column sets an item width, which fixes the Display Group cells at 120
            ' pixels while the grid as a whole spans 100%.
            __ctrl.ItemStyle.Width = New Unit(120.0R, UnitType.Pixel)
            __BuildControl__control24(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtGroupNo"
            __ctrl.CssClass = "gTextField"
            __ctrl.Enabled = True
            CType(__ctrl, IAttributeAccessor).SetAttribute("onFocus", "ExistingValue(this);")
            CType(__ctrl, IAttributeAccessor).SetAttribute("onblur", " return updateSharedTable(this)")
            __ctrl.Width = New Unit(80.0R, UnitType.Pixel)
            __ctrl.MaxLength = 80
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control26(ByVal __ctrl As Control)
            Dim groupNo As TextBox
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                           "))
            groupNo = __BuildControl__control27()
            __parser.AddParsedSubObject(groupNo)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                               " & vbTab & vbTab & vbTab & " "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control28(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As TemplateColumn
            Dim __ctrl As TemplateColumn = New TemplateColumn()
            __ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control26))
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __ctrl.HeaderText = "Group Order No."
            __BuildControl__control28(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As TextBox
            Dim __ctrl As TextBox = New TextBox()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "txtPromptOrder"
            __ctrl.CssClass = "gTextField"
            __ctrl.Enabled = True
            CType(__ctrl, IAttributeAccessor).SetAttribute("onFocus", "ExistingValue(this)")
            CType(__ctrl, IAttributeAccessor).SetAttribute("onblur", "return updatePromptNo(this)")
            __ctrl.Width = New Unit(80.0R, UnitType.Pixel)
            __ctrl.MaxLength = 80
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal __ctrl As Control)
            Dim promptOrder As TextBox
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            "))
            promptOrder = __BuildControl__control31()
            __parser.AddParsedSubObject(promptOrder)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control32(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As TemplateColumn
            Dim __ctrl As TemplateColumn = New TemplateColumn()
            __ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control30))
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __ctrl.HeaderText = "Prompt No."
            __BuildControl__control32(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        ''' <summary>
        ''' The order of the Add calls fixes each column's cell index in every DataGridItem: 0
        ''' TableNo (hidden), 1 COLUMN_DESC, 2 COLUMN_NAME, 3 COLUMN_LABEL, 4 Display Group, 5 Group
        ''' Order No., 6 Prompt No. Any lookup by cell index depends on this order.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(ByVal __ctrl As DataGridColumnCollection)
            Dim tableNoColumn As BoundColumn = __BuildControl__control8()
            __ctrl.Add(tableNoColumn)
            Dim descColumn As BoundColumn = __BuildControl__control9()
            __ctrl.Add(descColumn)
            Dim nameColumn As BoundColumn = __BuildControl__control12()
            __ctrl.Add(nameColumn)
            Dim labelColumn As BoundColumn = __BuildControl__control15()
            __ctrl.Add(labelColumn)
            Dim groupColumn As TemplateColumn = __BuildControl__control18()
            __ctrl.Add(groupColumn)
            Dim groupOrderColumn As TemplateColumn = __BuildControl__control25()
            __ctrl.Add(groupOrderColumn)
            Dim promptNoColumn As TemplateColumn = __BuildControl__control29()
            __ctrl.Add(promptNoColumn)
        End Sub

        ''' <summary>
        ''' AutoGenerateColumns=False limits the grid to the seven columns added through
        ''' __BuildControl__control7, so other fields in the data source do not appear. Styles are
        ''' applied in this order: header, item, alternating item, then the column set.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlgrdTableLayout() As DataGrid
            Dim __ctrl As DataGrid = New DataGrid()
            grdTableLayout = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "grdTableLayout"
            __ctrl.AutoGenerateColumns = False
            __ctrl.GridLines = GridLines.Both
            __ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            __ctrl.BorderColor = System.Drawing.Color.Black
            __ctrl.BackColor = System.Drawing.Color.White
            __BuildControl__control4(__ctrl.HeaderStyle)
            __BuildControl__control5(__ctrl.ItemStyle)
            __BuildControl__control6(__ctrl.AlternatingItemStyle)
            __BuildControl__control7(__ctrl.Columns)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnLayoutSave() As Button
            Dim __ctrl As Button = New Button()
            btnLayoutSave = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnLayoutSave"
            __ctrl.CssClass = "gButton"
            __ctrl.Text = "Save"
            __ctrl.OnClientClick = "return validatedata();"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnDisplay() As Button
            Dim __ctrl As Button = New Button()
            btnDisplay = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "btnDisplay"
            CType(__ctrl, IAttributeAccessor).SetAttribute("name", "btnDisplay")
            __ctrl.Text = "Display Layout"
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control33(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "gGridColorHeader"
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control34(ByVal __ctrl As TableItemStyle)
            __ctrl.CssClass = "gGridText"
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.Wrap = True
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control35(ByVal __ctrl As TableItemStyle)
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "TableNo"
            __ctrl.HeaderText = "TableNo"
            __ctrl.Visible = False
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control39(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control40(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "COLUMN_DESC"
            __ctrl.HeaderText = "Column Name"
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __BuildControl__control39(__ctrl.ItemStyle)
            __BuildControl__control40(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control42(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control43(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control41() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "COLUMN_NAME"
            __ctrl.HeaderText = "Data Field"
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __BuildControl__control42(__ctrl.ItemStyle)
            __BuildControl__control43(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control45(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control46(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control44() As BoundColumn
            Dim __ctrl As BoundColumn = New BoundColumn()
            __ctrl.DataField = "COLUMN_LABEL"
            __ctrl.HeaderText = "Prompt Label"
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __BuildControl__control45(__ctrl.ItemStyle)
            __BuildControl__control46(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        ''' <summary>
        ''' Each row's check box carries that row's COLUMN_NAME as its value, so a checked box
        ''' identifies which data field it stands for. The onclick handler calls change_Text without
        ''' passing the element.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control49() As HtmlInputCheckBox
            Dim __ctrl As HtmlInputCheckBox = New HtmlInputCheckBox()
            __ctrl.TemplateControl = Me
            __ctrl.ID = "Checkbox1"
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "checkbox")
            CType(__ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:change_Text()")
            AddHandler __ctrl.DataBinding, AddressOf __DataBinding__control49
            Return __ctrl
        End Function

        ''' <summary>
        ''' Value comes from COLUMN_NAME and Checked from existCol. CBool accepts a Boolean, a
        ''' number (0 gives False, anything else True) or text such as True. A DBNull in existCol
        ''' makes CBool throw during binding, so existCol 0 leaves the box unchecked and 1 checks
        ''' it.
        ''' </summary>
        Public Sub __DataBinding__control49(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Container As DataGridItem
            Dim target As HtmlInputCheckBox = CType(sender, HtmlInputCheckBox)
            Container = CType(target.BindingContainer, DataGridItem)
            target.Value = System.Convert.ToString(Me.Eval("COLUMN_NAME"), System.Globalization.CultureInfo.CurrentCulture)
            target.Checked = CBool(Me.Eval("existCol"))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control48(ByVal __ctrl As Control)
            Dim displayCheckBox As HtmlInputCheckBox
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                          " & vbCrLf & "                                          "))
            displayCheckBox = __BuildControl__control49()
            __parser.AddParsedSubObject(displayCheckBox)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " "))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control50(ByVal __ctrl As TableItemStyle)
            __ctrl.HorizontalAlign = HorizontalAlign.Center
            __ctrl.BorderColor = System.Drawing.Color.Black
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control47() As TemplateColumn
            Dim __ctrl As TemplateColumn = New TemplateColumn()
            __ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control48))
            __ctrl.ItemStyle.BorderColor = System.Drawing.Color.Black
            __ctrl.HeaderText = "Display?"
            __BuildControl__control50(__ctrl.HeaderStyle)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control36(ByVal __ctrl As DataGridColumnCollection)
            Dim tableNoColumn As BoundColumn = __BuildControl__control37()
            __ctrl.Add(tableNoColumn)
            Dim descColumn As BoundColumn = __BuildControl__control38()
            __ctrl.Add(descColumn)
            Dim nameColumn As BoundColumn = __BuildControl__control41()
            __ctrl.Add(nameColumn)
            Dim labelColumn As BoundColumn = __BuildControl__control44()
            __ctrl.Add(labelColumn)
            Dim displayColumn As TemplateColumn = __BuildControl__control47()
            __ctrl.Add(displayColumn)
        End Sub

        ''' <summary>
        ''' The second grid repeats the first grid's styles and its first four columns, then adds
        ''' the Display? check-box column, giving indexes 0 TableNo (hidden), 1 COLUMN_DESC, 2
        ''' COLUMN_NAME, 3 COLUMN_LABEL and 4 Display?.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlgrdDataTableContent() As DataGrid
            Dim __ctrl As DataGrid = New DataGrid()
            grdDataTableContent = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me)
            __ctrl.ID = "grdDataTableContent"
            __ctrl.AutoGenerateColumns = False
            __ctrl.GridLines = GridLines.Both
            __ctrl.Width = New Unit(100.0R, UnitType.Percentage)
            __ctrl.BorderColor = System.Drawing.Color.Black
            __ctrl.BackColor = System.Drawing.Color.White
            __BuildControl__control33(__ctrl.HeaderStyle)
            __BuildControl__control34(__ctrl.ItemStyle)
            __BuildControl__control35(__ctrl.AlternatingItemStyle)
            __BuildControl__control36(__ctrl.Columns)
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnSave() As HtmlInputButton
            Dim __ctrl As HtmlInputButton = New HtmlInputButton()
            btnSave = __ctrl
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
            __ctrl.ID = "btnSave"
            __ctrl.Value = "Save"
            CType(__ctrl, IAttributeAccessor).SetAttribute("onclick", "checkSelectRow()")
            CType(__ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnRecordCount() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            hdnRecordCount = __ctrl
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnRecordCount"
            __ctrl.Value = "0"
            __ctrl.Name = "hdnRecordCount"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnExistValue() As HtmlInputHidden
            Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
            hdnExistValue = __ctrl
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnExistValue"
            __ctrl.Name = "hdnExistValue"
            Return __ctrl
        End Function

        ''' <summary>
        ''' Children are added in a fixed order that __Renderform1 depends on: 0 hdnDisplayRow, 1
        ''' lblTableDescription, 2 lblError, 3 lblMssgForGrid, 4 grdTableLayout, 5 btnLayoutSave, 6
        ''' btnDisplay, 7 grdDataTableContent, 8 btnSave, 9 hdnRecordCount, 10 hdnExistValue.
        ''' Inserting or reordering an AddParsedSubObject call shifts these indexes, and the
        ''' renderer then outputs the wrong control in each slot.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim __ctrl As HtmlForm = New HtmlForm()
            form1 = __ctrl
            __ctrl.ID = "form1"
            Dim displayRow As HtmlInputHidden = __BuildControlhdnDisplayRow()
            Dim recordCount As HtmlInputHidden
            Dim existValue As HtmlInputHidden
            Dim tableDescription As Label
            Dim errorLabel As Label
            Dim gridMessage As Label
            Dim tableLayoutGrid As DataGrid
            Dim layoutSaveButton As Button
            Dim displayButton As Button
            Dim tableContentGrid As DataGrid
            Dim saveButton As HtmlInputButton
            Dim __parser As IParserAccessor = __ctrl
            __parser.AddParsedSubObject(displayRow)
            tableDescription = __BuildControllblTableDescription()
            __parser.AddParsedSubObject(tableDescription)
            errorLabel = __BuildControllblError()
            __parser.AddParsedSubObject(errorLabel)
            gridMessage = __BuildControllblMssgForGrid()
            __parser.AddParsedSubObject(gridMessage)
            tableLayoutGrid = __BuildControlgrdTableLayout()
            __parser.AddParsedSubObject(tableLayoutGrid)
            layoutSaveButton = __BuildControlbtnLayoutSave()
            __parser.AddParsedSubObject(layoutSaveButton)
            displayButton = __BuildControlbtnDisplay()
            __parser.AddParsedSubObject(displayButton)
            tableContentGrid = __BuildControlgrdDataTableContent()
            __parser.AddParsedSubObject(tableContentGrid)
            saveButton = __BuildControlbtnSave()
            __parser.AddParsedSubObject(saveButton)
            recordCount = __BuildControlhdnRecordCount()
            __parser.AddParsedSubObject(recordCount)
            existValue = __BuildControlhdnExistValue()
            __parser.AddParsedSubObject(existValue)
            ' Once this render delegate is set, the form does not render its children in sequence.
            ' __Renderform1 writes the surrounding markup itself and chooses which children to
            ' output.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __Renderform1))
            Return __ctrl
        End Function

        ''' <summary>
        ''' Static markup is written partly as literal strings and partly as resource slices given
        ''' by offset and length, with children rendered by index in between. The slices run back to
        ''' back, for example 13633+893 = 14526 and 14526+670 = 15196, up to 16955+265 = 17220.
        ''' Changing one length therefore means changing every later offset.
        ''' </summary>
        Private Sub __Renderform1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(0).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 13633, 893, True)
            parameterContainer.Controls(1).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 14526, 670, True)
            parameterContainer.Controls(2).RenderControl(__w)
            __w.Write("</td>" & vbCrLf & "                   </tr>" & vbCrLf & "                   <tr>" & vbCrLf & "                          <td colspan=""2"" class=""BadMsg"" align=""center"" style=""width: 572px"">")
            parameterContainer.Controls(3).RenderControl(__w)
            __w.Write("</td>" & vbCrLf & "                   </tr>" & vbCrLf & "                  ")
            ' CDbl parses the Layout query value with the current culture. ?Layout=1 renders the
            ' layout grid with Save and Display Layout. Any other number, or a missing value
            ' (which CDbl turns into 0), renders the content grid with its Save button.
            ' Non-numeric text makes CDbl throw.
            If CDbl(Request.QueryString("Layout")) = 1 Then
                ' Controls 7 and 8 are still created and go through the page life cycle in this
                ' branch; they are only left out of the output.
                Me.WriteUTF8ResourceString(__w, 15196, 472, True)
                parameterContainer.Controls(4).RenderControl(__w)
                Me.WriteUTF8ResourceString(__w, 15668, 457, True)
                parameterContainer.Controls(5).RenderControl(__w)
                __w.Write(vbCrLf & "                                     &nbsp;")
                parameterContainer.Controls(6).RenderControl(__w)
                __w.Write(vbCrLf & "                                     " & vbCrLf & "                                     </td>" & vbCrLf & "                                     " & vbCrLf & "                                   </tr>" & vbCrLf & "                        </table></td></tr>" & vbCrLf & "                        ")
            Else
                ' Controls 4, 5 and 6 still exist here as well; this branch simply does not render
                ' them.
                Me.WriteUTF8ResourceString(__w, 16125, 455, True)
                parameterContainer.Controls(7).RenderControl(__w)
                Me.WriteUTF8ResourceString(__w, 16580, 375, True)
                parameterContainer.Controls(8).RenderControl(__w)
                Me.WriteUTF8ResourceString(__w, 16955, 265, True)
            End If
            __w.Write(vbCrLf & "                        " & vbCrLf & "                       " & vbCrLf & "                    </table>" & vbCrLf & "             </td>" & vbCrLf & "                     " & vbCrLf & "         </tr>" & vbCrLf & "    </table> <!-- Closing the outer table -->   " & vbCrLf & "    </div>" & vbCrLf & "    ")
            ' The hidden fields at indexes 9 and 10 render after the closing tables in both
            ' branches, while hidden field 0 renders first, ahead of any resource markup.
            parameterContainer.Controls(9).RenderControl(__w)
            __w.Write(vbCrLf & "    ")
            parameterContainer.Controls(10).RenderControl(__w)
            __w.Write(vbCrLf & "       " & vbCrLf & "    ")
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As table_tablelayoutdefinition_aspx)
            ' With event validation off, the page does not check posted values against those it
            ' rendered. Client script can therefore post drop-down or field values that the server
            ' never output.
            __ctrl.EnableEventValidation = False
            ' InitializeCulture runs before any control is created, so the culture it sets is
            ' already in place while the tree is built.
            InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim __parser As IParserAccessor = __ctrl
            ' The page gets exactly five top-level children: the doctype and html opening literal,
            ' the head, the body opening literal, the form, and the closing literal.
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            head = __BuildControlHead1()
            __parser.AddParsedSubObject(head)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = __BuildControlform1()
            __parser.AddParsedSubObject(form)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer has to be set before __BuildControlTree, because the head
            ' builder reads a slice through it and __Renderform1 later writes further slices from
            ' it.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            ' ValidateInput marks the Form, QueryString and Cookies collections to be validated
            ' when they are next read, which includes the Layout value read in __Renderform1.
            Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1582940549
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
