' Builds the control tree and markup for a user control that lists documents in a scrollable grid
' and holds a hidden image preview panel with download controls. FrameworkInitialize points the
' control at a string resource that is read once and shared by all instances. It then builds five
' top-level children: the grid container, the image container, a "no document" label, a close
' button and a hidden reference field. Each builder creates one control, stores it in the matching
' inherited field, applies the page's stylesheet skin before setting its own properties, and nests
' children through IParserAccessor. Rendering goes through a method that mixes fixed markup with
' those five children by position, so their order in the tree must not change.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Imports System.web
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Imaging

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class controls_datadoctabstrip_ascx
    Inherits Global.Controls_DataDocTabStrip

    ''' <summary>
    ''' Shared by every instance in the application domain, so the resource is read only by the
    ''' first instance constructed.
    ''' </summary>
    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Controls/DataDocTabStrip.ascx"
        ' Later instances skip the read, and FrameworkInitialize hands each of them this same
        ' object at offset 0.
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            __initialized = True
        End If
    End Sub

    ''' <summary>
    ''' Returning False turns off name-based wiring of handlers such as Page_Load, so every handler
    ''' must be attached explicitly, as ImgDownload's Click is below.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControlpnlTabStrip() As Panel
        ' The panel sits inside DocDivData ahead of the grid and starts with only a whitespace
        ' literal, so anything added to it later follows that literal.
        Dim panel As New Panel()
        pnlTabStrip = panel
        ' Applying the skin first lets the values set on the next lines override the skin's
        ' values.
        panel.ApplyStyleSheetSkin(Me.Page)
        panel.ID = "pnlTabStrip"
        panel.Direction = ContentDirection.LeftToRight
        Dim parser As IParserAccessor = panel
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Return panel
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "gText"
        __ctrl.BorderStyle = BorderStyle.Solid
        __ctrl.BorderColor = Color.Black
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As TableItemStyle)
        __ctrl.CssClass = "gGridColorHeader"
        __ctrl.BorderStyle = BorderStyle.Solid
        __ctrl.BorderColor = Color.Black
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(ByVal __ctrl As TableItemStyle)
        __ctrl.BorderColor = Color.Black
        __ctrl.BorderStyle = BorderStyle.Solid
        ' Requests a zero width for the Doc_No cells, but the column stays Visible, so the number
        ' is still rendered in every row.
        __ctrl.Width = New Unit(0.0R, UnitType.Pixel)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As BoundColumn
        ' This first column is bound to Doc_No, the same field the grid uses as its DataKeyField.
        Dim column As New BoundColumn()
        column.HeaderText = ""
        column.DataField = "Doc_No"
        column.Visible = True
        __BuildControl__control6(column.ItemStyle)
        Return column
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As LinkButton
        ' A new link is built for each grid row by the item template. Its ID "lnkImg" repeats per
        ' row, but each DataGridItem is a naming container, so the rendered IDs differ.
        Dim link As New LinkButton()
        link.TemplateControl = Me
        link.ApplyStyleSheetSkin(Me.Page)
        link.ID = "lnkImg"
        link.Font.Underline = False
        link.ForeColor = Color.Blue
        ' On a click, CommandName "Select" posts back, makes the DataGrid mark that row as
        ' selected and raises its selection events. DataKeys at SelectedIndex then gives the row's
        ' Doc_No.
        link.CommandName = "Select"
        ' The text is filled per row during DataBind, not when the control is built.
        AddHandler link.DataBinding, AddressOf __DataBinding__control9
        Return link
    End Function

    Public Sub __DataBinding__control9(ByVal sender As Object, ByVal e As EventArgs)
        Dim link As LinkButton = CType(sender, LinkButton)
        ' BindingContainer is the DataGridItem for this row. Its DataItem is indexed by column
        ' name, so every source row must expose DOC_DESC, and a DBNull value becomes an empty
        ' string.
        Dim container As DataGridItem = CType(link.BindingContainer, DataGridItem)
        link.Text = System.Convert.ToString(container.DataItem("DOC_DESC"), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control8(ByVal __ctrl As Control)
        ' Called once per row when the template is instantiated; it fills the cell with
        ' whitespace, the link, then whitespace.
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim link As LinkButton = __BuildControl__control9()
        parser.AddParsedSubObject(link)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control10(ByVal __ctrl As TableItemStyle)
        __ctrl.BorderColor = Color.Black
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As TemplateColumn
        Dim column As New TemplateColumn()
        ' The template calls control8 each time a row's cell is created, so every row gets its own
        ' link.
        column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control8))
        column.HeaderText = "Document Description"
        __BuildControl__control10(column.ItemStyle)
        Return column
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control12(ByVal __ctrl As TableItemStyle)
        __ctrl.BorderColor = Color.Black
        __ctrl.BorderStyle = BorderStyle.Solid
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As BoundColumn
        Dim column As New BoundColumn()
        column.HeaderText = "Version"
        column.DataField = "VERSION"
        __BuildControl__control12(column.ItemStyle)
        Return column
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(ByVal __ctrl As TableItemStyle)
        __ctrl.BorderColor = Color.Black
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As BoundColumn
        Dim column As New BoundColumn()
        column.HeaderText = "Submit Date"
        column.DataField = "Submission_Date"
        ' The leading spaces become part of each cell's text, and the pattern only takes effect
        ' when Submission_Date holds a formattable date value.
        column.DataFormatString = "  {0:dd-MMM-yyy HH:mm:ss tt}"
        __BuildControl__control14(column.ItemStyle)
        Return column
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As HtmlImage
        Dim image As New HtmlImage()
        image.TemplateControl = Me
        image.ID = "ImgDocProperty"
        image.Alt = "Click here to see document property"
        ' The "~" prefix is resolved against the application root when the image renders.
        image.Src = "~/images/Note_2.gif"
        Return image
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control16(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim image As HtmlImage = __BuildControl__control17()
        parser.AddParsedSubObject(image)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(ByVal __ctrl As TableItemStyle)
        ' Only this column's cells get a red outset border and a 4-pixel width request, which sets
        ' it apart from the black-bordered columns.
        __ctrl.BorderColor = Color.Red
        __ctrl.Width = New Unit(4.0R, UnitType.Pixel)
        __ctrl.BorderStyle = BorderStyle.Outset
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As TemplateColumn
        Dim column As New TemplateColumn()
        column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control16))
        column.HeaderText = ""
        __BuildControl__control18(column.ItemStyle)
        Return column
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As HtmlImage
        Dim image As New HtmlImage()
        image.TemplateControl = Me
        image.ID = "ImgDocReadButton"
        image.Alt = "Click here to download Document"
        image.Src = "~/images/book_Icon.gif"
        Return image
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim image As HtmlImage = __BuildControl__control21()
        parser.AddParsedSubObject(image)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control22(ByVal __ctrl As TableItemStyle)
        __ctrl.BorderColor = Color.Black
        __ctrl.Width = New Unit(3.0R, UnitType.Pixel)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As TemplateColumn
        Dim column As New TemplateColumn()
        column.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control20))
        column.HeaderText = ""
        __BuildControl__control22(column.ItemStyle)
        Return column
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control4(ByVal __ctrl As DataGridColumnCollection)
        Dim docNoColumn As BoundColumn = __BuildControl__control5()
        __ctrl.Add(docNoColumn)
        Dim descriptionColumn As TemplateColumn = __BuildControl__control7()
        __ctrl.Add(descriptionColumn)
        Dim versionColumn As BoundColumn = __BuildControl__control11()
        __ctrl.Add(versionColumn)
        Dim submitDateColumn As BoundColumn = __BuildControl__control13()
        __ctrl.Add(submitDateColumn)
        Dim propertyColumn As TemplateColumn = __BuildControl__control15()
        __ctrl.Add(propertyColumn)
        Dim downloadColumn As TemplateColumn = __BuildControl__control19()
        __ctrl.Add(downloadColumn)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlGridTab() As DataGrid
        Dim grid As New DataGrid()
        GridTab = grid
        grid.ApplyStyleSheetSkin(Me.Page)
        grid.ID = "GridTab"
        ' Only the six columns defined in control4 are shown, and other fields in the data source
        ' are ignored.
        grid.AutoGenerateColumns = False
        grid.CellPadding = 4
        ' DataKeys will hold each row's Doc_No, so binding a source without that field fails.
        grid.DataKeyField = "Doc_No"
        grid.Height = New Unit(50.0R, UnitType.Pixel)
        grid.BorderColor = Color.Black
        grid.BorderStyle = BorderStyle.Solid
        __BuildControl__control2(grid.ItemStyle)
        __BuildControl__control3(grid.HeaderStyle)
        __BuildControl__control4(grid.Columns)
        Return grid
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlDocDivData() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        DocDivData = div
        div.ID = "DocDivData"
        ' The fixed 180 by 600 box with overflow auto makes long document lists scroll inside the
        ' div instead of stretching the page.
        CType(div, IAttributeAccessor).SetAttribute("style", "height: 180px; width: 600px;" & vbCrLf & "                        overflow: auto;")
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim tabPanel As Panel = __BuildControlpnlTabStrip()
        parser.AddParsedSubObject(tabPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim grid As DataGrid = __BuildControlGridTab()
        parser.AddParsedSubObject(grid)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        Return div
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlImageFromDB() As ImageMap
        ' No hot spots are added and ImageUrl is not set here, so the map shows nothing until code
        ' assigns an image.
        Dim map As New ImageMap()
        ImageFromDB = map
        map.ApplyStyleSheetSkin(Me.Page)
        map.ID = "ImageFromDB"
        map.ImageAlign = ImageAlign.AbsMiddle
        map.Height = New Unit(175.0R, UnitType.Pixel)
        map.Width = New Unit(296.0R, UnitType.Pixel)
        Return map
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblMsg() As LinkButton
        Dim link As New LinkButton()
        lblMsg = link
        link.ApplyStyleSheetSkin(Me.Page)
        link.ID = "lblMsg"
        link.Text = "Click here to download"
        link.Font.Underline = False
        link.ToolTip = "Click here to download the image"
        link.ForeColor = Color.Blue
        Return link
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlImgDownload() As ImageButton
        Dim button As New ImageButton()
        ImgDownload = button
        button.ApplyStyleSheetSkin(Me.Page)
        button.ID = "ImgDownload"
        button.AlternateText = "Click here to download the image"
        button.ImageUrl = "~/images/book_Icon.gif"
        ' ImageFromDB_Click is inherited from the base class. With SupportAutoEvents False, this
        ' AddHandler is what connects the button's postback to it.
        AddHandler button.Click, AddressOf ImageFromDB_Click
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlPnlImage() As Panel
        Dim panel As New Panel()
        PnlImage = panel
        panel.ApplyStyleSheetSkin(Me.Page)
        panel.ID = "PnlImage"
        ' While hidden, neither the panel nor the image, link and button inside it render. Div1
        ' around it still renders at its fixed size.
        panel.Visible = False
        panel.BorderStyle = BorderStyle.Inset
        panel.BorderWidth = New Unit(2.0R, UnitType.Pixel)
        panel.BorderColor = Color.LightGray
        panel.ScrollBars = ScrollBars.Auto
        Dim parser As IParserAccessor = panel
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            " & vbCrLf & "                            "))
        Dim map As ImageMap = __BuildControlImageFromDB()
        parser.AddParsedSubObject(map)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        Dim link As LinkButton = __BuildControllblMsg()
        parser.AddParsedSubObject(link)
        parser.AddParsedSubObject(New LiteralControl("    " & vbCrLf & "                           "))
        Dim button As ImageButton = __BuildControlImgDownload()
        parser.AddParsedSubObject(button)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Return panel
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlDiv1() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        Div1 = div
        div.ID = "Div1"
        CType(div, IAttributeAccessor).SetAttribute("style", "height: 200px; width: 300px;" & vbCrLf & "                        overflow: auto;")
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim imagePanel As Panel = __BuildControlPnlImage()
        parser.AddParsedSubObject(imagePanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        Return div
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblNoDocClass() As Label
        Dim label As New Label()
        lblNoDocClass = label
        label.ApplyStyleSheetSkin(Me.Page)
        label.ID = "lblNoDocClass"
        ' The label starts hidden, so its fixed red message appears only after code sets Visible
        ' to True.
        label.Visible = False
        label.Text = "No document tagged with this table document class."
        label.ForeColor = Color.Red
        label.Font.Size = FontUnit.Small
        Return label
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnClose() As Button
        Dim button As New Button()
        btnClose = button
        button.ApplyStyleSheetSkin(Me.Page)
        button.ID = "btnClose"
        button.CssClass = "gButton"
        button.Text = "Close"
        ' The client script runs before any submit. If the browser refuses to close the window,
        ' the button still posts the form back.
        button.OnClientClick = "javascript:window.close();"
        Return button
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlRefNo() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        RefNo = hidden
        ' The value travels with every form post, so server code can read it through Value across
        ' postbacks.
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "RefNo"
        Return hidden
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As controls_datadoctabstrip_ascx)
        Dim dataDiv As HtmlGenericControl = __BuildControlDocDivData()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(dataDiv)
        Dim imageDiv As HtmlGenericControl = __BuildControlDiv1()
        parser.AddParsedSubObject(imageDiv)
        Dim noDocLabel As Label = __BuildControllblNoDocClass()
        parser.AddParsedSubObject(noDocLabel)
        Dim closeButton As Button = __BuildControlbtnClose()
        parser.AddParsedSubObject(closeButton)
        Dim refNoField As HtmlInputHidden = __BuildControlRefNo()
        parser.AddParsedSubObject(refNoField)
        ' With a render delegate set, the control renders through __Render__control1 instead of
        ' rendering its children one after another.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control1))
    End Sub

    Private Sub __Render__control1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' Writes the stylesheet link and opens a script that assigns the grid's client ID to
        ' gridViewCtlId, so client script can find the rendered table. ClientID is read here at
        ' render time, once the naming hierarchy is final.
        __w.Write(vbCrLf & "<link rel=""stylesheet"" href=""../includes/style.css"" />" & vbCrLf & "<script language=""javascript"" type=""text/javascript"">" & vbCrLf & "  " & vbCrLf & "    var gridViewCtlId  = '")
        __w.Write(GridTab.ClientID)
        ' The resource slice below held the rest of the script and its end; it is blank here, so the script
        ' ends after the grid ID, else the page after it would be read as script.
        __w.Write("';" & vbCrLf & "</script>")
        ' Copies 2334 bytes from offset 0 of the resource set in FrameworkInitialize. The closing
        ' tags written after it show that this block must open the table, row and cell that
        ' receive Controls(0).
        Me.WriteUTF8ResourceString(__w, 0, 2334, True)
        ' For example, Controls(0) is DocDivData in the first cell and Controls(1) is Div1 in the
        ' next. Controls(2) is lblNoDocClass in the BadMsg cell, Controls(3) is btnClose, and
        ' Controls(4) is RefNo after the table.
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write(vbCrLf & "                </td>" & vbCrLf & "                <td>" & vbCrLf & "                    ")
        parameterContainer.Controls(1).RenderControl(__w)
        __w.Write(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr valign=""top"" align=""center"">" & vbCrLf & "                <td class=""BadMsg"" style=""width: 100%"" valign=""top"" align=""center"">" & vbCrLf & "                    ")
        parameterContainer.Controls(2).RenderControl(__w)
        __w.Write(vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "            <tr>" & vbCrLf & "                <td align=""center"">" & vbCrLf & "                    ")
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "            </tr>" & vbCrLf & "        </table>" & vbCrLf & "        ")
        parameterContainer.Controls(4).RenderControl(__w)
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' The constructor has already filled the shared resource, so the pointer can be set before
        ' the tree is built. Rendering needs that pointer for WriteUTF8ResourceString.
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
    End Sub

End Class
End Namespace
