' Builds a composite web control that shows an HTML title bar above a DataGrid bound to a DataSet.
' Callers set the style properties, then add columns through AddBoundColumn or AddTemplateColumn.
' The columns go into the one shared grid, and CreateChildControls later binds that grid and adds
' the heading label and the grid as child controls. Each setting lives in ViewState, so an unset
' getter falls back to an empty string, zero or an empty color. AddBoundColumn copies the style
' values at the moment it runs, so styles must be set before columns are added.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Design
Imports System.Web.UI.Design.WebControls
Imports System.Security.Permissions

Namespace Lanmetec.CustomContols.Grid

    ''' <summary>
    ''' The designer named here is the class below, which turns off resizing of the control on the
    ''' design surface.
    ''' </summary>
    <Designer(GetType(SimpleCompositeControlDesigner))> _
Public Class MetaGridControl
        Inherits CompositeControl

        Private NodeTable As New DataTable
        Private MyTree As New TreeView
        Private myxmldoc As New XmlDocument
        Private tablenode, fldnode As XmlNode
        Private root As XmlElement
        Private MainNodeName As String
        ''' <summary>
        ''' Holds the column most recently built by AddBoundColumn. Each call replaces it only after
        ''' the previous column is already in the grid, so earlier columns are not lost.
        ''' </summary>
        Private Bound_Column As BoundColumn
        Private Template_Column As TemplateColumn
        Private Hyperlink_Column As HyperLinkColumn

        Private GrdView As New DataGrid

        ' [1.Properties 2.Methods]

        ' Properties
        <Bindable(True), Category("Behavior"), DefaultValue(""), _
    Description("Text to set as header of grid")> _
        Public Property HeaderText() As String
            Get
                Dim _headerText As String
                _headerText = CType(ViewState("HeaderText"), String)
                ' An unset entry casts to Nothing, and in VB both Nothing and an empty string
                ' compare equal to Nothing, so either case returns String.Empty.
                If _headerText = Nothing Then
                    Return String.Empty
                End If
                Return _headerText
            End Get
            Set(ByVal Value As String) ' Value is like a parameter
                ViewState("HeaderText") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue("NULL"), _
    Description("DataSource To Bound")> _
      Public Property DataSource() As DataSet
            Get
                Dim _dataSource As DataSet
                ' The DataSet itself is kept in ViewState. With nothing stored, the getter returns
                ' Nothing and CreateChildControls binds the grid with a Nothing source.
                _dataSource = ViewState("DataSource")
                If _dataSource Is Nothing Then
                    Return Nothing
                End If
                Return _dataSource
            End Get
            Set(ByVal Value As DataSet)
                ViewState("DataSource") = Value
            End Set
        End Property

        <Bindable(True), Category("Behavior"), DefaultValue(True), _
     Description("Grid Header")> _
        Public Property VisibleHeader() As Boolean
            Get
                ' Unlike the other getters, the fallback here is True rather than the type's zero
                ' value.
                Dim HeaderVisible As Boolean = True
                ' An unset entry keeps the declared default of True, so the title bar shows
                ' until this is set to False.
                If ViewState("VisibleHeader") IsNot Nothing Then
                    HeaderVisible = CType(ViewState("VisibleHeader"), Boolean)
                End If
                Return HeaderVisible
            End Get
            Set(ByVal Value As Boolean) ' Value is like a parameter
                ViewState("VisibleHeader") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(""), _
    Description("Back Color for the item of the grid")> _
        Public Property ItemBackColor() As Color
            Get
                ' An unset entry converts Nothing to Color.Empty and the check returns Nothing,
                ' which is Color.Empty again, so every color getter yields Color.Empty whenever no
                ' color was stored, meaning no color on the style it is copied to.
                Dim _itemBackColor As Color = ViewState("ItemBackColor")
                If _itemBackColor.IsEmpty Then
                    Return Nothing
                End If
                Return _itemBackColor
            End Get
            Set(ByVal Value As Color)
                ViewState("ItemBackColor") = Value
            End Set
        End Property

        <Bindable(True), Category("Behavior"), DefaultValue(""), _
     Description(" Fore Color for the item of the grid")> _
         Public Property ItemForeColor() As Color
            Get
                Dim _itemForeColor As Color = ViewState("ItemForeColor")
                If _itemForeColor.IsEmpty Then
                    Return Nothing
                End If
                Return _itemForeColor
            End Get
            Set(ByVal Value As Color)
                ViewState("ItemForeColor") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(""), _
  Description(" Border Color for the item of the grid")> _
      Public Property ItemBorderColor() As Color
            Get
                Dim _itemBorderColor As Color = ViewState("ItemBorderColor")
                If _itemBorderColor.IsEmpty Then
                    Return Nothing
                End If
                Return _itemBorderColor
            End Get
            Set(ByVal Value As Color)
                ViewState("ItemBorderColor") = Value
            End Set
        End Property

        ''''''''Header'''''''''''
        <Bindable(True), Category("Behavior"), DefaultValue(""), _
    Description(" Header Back Color for the item of the grid")> _
         Public Property HeaderBackColor() As Color
            Get
                ' Same pattern as the item colors; AddBoundColumn copies the three header colors
                ' onto each bound column's HeaderStyle.
                Dim _headerBackColor As Color = ViewState("HeaderBackColor")
                If _headerBackColor.IsEmpty Then
                    Return Nothing
                End If
                Return _headerBackColor
            End Get
            Set(ByVal Value As Color)
                ViewState("HeaderBackColor") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(""), _
        Description(" Header Fore Color for the item of the grid")> _
             Public Property HeaderForeColor() As Color
            Get
                Dim _headerForeColor As Color = ViewState("HeaderForeColor")
                If _headerForeColor.IsEmpty Then
                    Return Nothing
                End If
                Return _headerForeColor
            End Get
            Set(ByVal Value As Color)
                ViewState("HeaderForeColor") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(""), _
    Description(" Header Border Color for the item of the grid")> _
   Public Property HeaderBorderColor() As Color
            Get
                Dim _headerBorderColor As Color = ViewState("HeaderBorderColor")
                If _headerBorderColor.IsEmpty Then
                    Return Nothing
                End If
                Return _headerBorderColor
            End Get
            Set(ByVal Value As Color)
                ViewState("HeaderBorderColor") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(0), _
    Description("Border Width of the item")> _
     Public Property ItemBorderWidth() As Integer
            Get
                Dim _itemBorderWidth As Integer
                ' CType of an unset entry gives 0, and for an Integer 0 equals Nothing, so the
                ' getter returns 0 both when unset and when 0 was stored. The other width getters
                ' work the same way.
                _itemBorderWidth = CType(ViewState("ItemBorderWidth"), Integer)
                If _itemBorderWidth = Nothing Then
                    Return 0
                End If
                Return _itemBorderWidth
            End Get
            Set(ByVal Value As Integer) ' Value is like a parameter
                ViewState("ItemBorderWidth") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(0), _
      Description("Item Width")> _
         Public Property ItemWidth() As Integer
            Get
                ' AddBoundColumn assigns this to ItemStyle.Width, and the Integer becomes a pixel
                ' Unit through the implicit conversion; 120 gives a 120px column.
                Dim _itemWidth As Integer
                _itemWidth = CType(ViewState("ItemWidth"), Integer)
                If _itemWidth = Nothing Then
                    Return 0
                End If
                Return _itemWidth
            End Get
            Set(ByVal Value As Integer) ' Value is like a parameter
                ViewState("ItemWidth") = Value
            End Set
        End Property
        ''''''''Header'''''''''''
        <Bindable(True), Category("Behavior"), DefaultValue(0), _
   Description("Header Border Width")> _
    Public Property HeaderBorderWidth() As Integer
            Get
                Dim _headerBorderWidth As Integer
                _headerBorderWidth = CType(ViewState("HeaderBorderWidth"), Integer)
                If _headerBorderWidth = Nothing Then
                    Return 0
                End If
                Return _headerBorderWidth
            End Get
            Set(ByVal Value As Integer) ' Value is like a parameter
                ViewState("HeaderBorderWidth") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(0), _
    Description("Header Width")> _
     Public Property HeaderWidth() As Integer
            Get
                Dim _headerWidth As Integer
                _headerWidth = CType(ViewState("HeaderWidth"), Integer)
                If _headerWidth = Nothing Then
                    Return 0
                End If
                Return _headerWidth
            End Get
            Set(ByVal Value As Integer) ' Value is like a parameter
                ViewState("HeaderWidth") = Value
            End Set
        End Property
        ''' <summary>
        ''' CreateChildControls uses this as a percentage: a value of 80 writes Width=80% on the
        ''' title bar table, and the default 0 writes Width=0%.
        ''' </summary>
        <Bindable(True), Category("Behavior"), DefaultValue(0), _
    Description("Header Width")> _
     Public Property HeaderSectionWidth() As Integer
            Get
                Dim _headerSectionWidth As Integer
                _headerSectionWidth = CType(ViewState("HeaderSectionWidth"), Integer)
                If _headerSectionWidth = Nothing Then
                    Return 0
                End If
                Return _headerSectionWidth
            End Get
            Set(ByVal Value As Integer) ' Value is like a parameter
                ViewState("HeaderSectionWidth") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(0), _
       Description("Item Alignment")> _
          Public Property ItemStyleAlignment() As HorizontalAlign
            Get
                Dim _itemStyleAlignment As HorizontalAlign
                ' The stored enum is read back through Integer. HorizontalAlign.NotSet is 0, so an
                ' unset entry and a stored NotSet both return Nothing, which is NotSet.
                _itemStyleAlignment = CType(ViewState("ItemStyleAlignment"), Integer)
                If _itemStyleAlignment = Nothing Then
                    Return Nothing
                End If
                Return _itemStyleAlignment
            End Get
            Set(ByVal Value As HorizontalAlign) ' Value is like a parameter
                ViewState("ItemStyleAlignment") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(0), _
     Description("Item Alignment")> _
        Public Property HeaderStyleAlignment() As HorizontalAlign
            Get
                Dim _headerStyleAlignment As HorizontalAlign
                _headerStyleAlignment = CType(ViewState("HeaderStyleAlignment"), Integer)
                If _headerStyleAlignment = Nothing Then
                    Return Nothing
                End If
                Return _headerStyleAlignment
            End Get
            Set(ByVal Value As HorizontalAlign) ' Value is like a parameter
                ViewState("HeaderStyleAlignment") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(""), _
     Description("string name of the grid CssClass")> _
         Public Property HeaderStyle() As String
            Get
                ' Holds a CSS class name, not a Style object; AddBoundColumn copies it to each
                ' bound column's header CssClass.
                Dim _headerStyle As String
                _headerStyle = CType(ViewState("HeaderStyle"), String)
                If _headerStyle = Nothing Then
                    Return String.Empty
                End If
                Return _headerStyle
            End Get
            Set(ByVal Value As String) ' Value is like a parameter
                ViewState("HeaderStyle") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(""), _
      Description("string name of the Item CssClass")> _
     Public Property ItemStyle() As String
            Get
                ' A CSS class name that AddBoundColumn copies to each bound column's
                ' ItemStyle.CssClass.
                Dim _itemStyle As String
                _itemStyle = CType(ViewState("ItemStyle"), String)
                If _itemStyle = Nothing Then
                    Return String.Empty
                End If
                Return _itemStyle
            End Get
            Set(ByVal Value As String) ' Value is like a parameter
                ViewState("ItemStyle") = Value
            End Set
        End Property
        <Bindable(True), Category("Behavior"), DefaultValue(""), _
       Description("Text for Action name")> _
       Public Property ActionText() As String
            Get
                ' Placed as text in the right-hand cell of the title bar built in
                ' CreateChildControls.
                Dim _actionText As String
                _actionText = CType(ViewState("ActionText"), String)
                If _actionText = Nothing Then
                    Return String.Empty
                End If
                Return _actionText
            End Get
            Set(ByVal Value As String) ' Value is like a parameter
                ViewState("ActionText") = Value
            End Set
        End Property
        ' Methods
        Sub AddBoundColumn(ByVal ColumnName As String, ByVal ColumnValueFeild As String)
            ' Reads every style property at the moment of the call, so later changes to those
            ' properties do not reach columns already added.
            Bound_Column = New BoundColumn
            ' DataField names the data column to display, and HeaderText labels it. The grid hides
            ' its own header row in CreateChildControls.
            Bound_Column.DataField = ColumnValueFeild
            Bound_Column.HeaderText = ColumnName
            Bound_Column.ItemStyle.BackColor = Me.ItemBackColor
            Bound_Column.ItemStyle.ForeColor = Me.ItemForeColor
            Bound_Column.ItemStyle.BorderColor = Me.ItemBorderColor
            Bound_Column.HeaderStyle.ForeColor = Me.HeaderForeColor
            Bound_Column.HeaderStyle.BackColor = Me.HeaderBackColor
            Bound_Column.HeaderStyle.BorderColor = Me.HeaderBorderColor
            ' Integer widths become pixel Units through the implicit conversion from Integer.
            Bound_Column.ItemStyle.BorderWidth = Me.ItemBorderWidth
            Bound_Column.ItemStyle.Width = Me.ItemWidth
            Bound_Column.HeaderStyle.Width = Me.HeaderWidth
            Bound_Column.ItemStyle.HorizontalAlign = Me.ItemStyleAlignment
            Bound_Column.HeaderStyle.HorizontalAlign = Me.HeaderStyleAlignment
            Bound_Column.ItemStyle.CssClass = Me.ItemStyle
            Bound_Column.HeaderStyle.CssClass = Me.HeaderStyle
            ' The column enters the shared grid now, ahead of the binding done in
            ' CreateChildControls.
            Me.GrdView.Columns.Add(Bound_Column)
        End Sub
        Sub AddHyperlinkColumn()

        End Sub
        ''' <summary>
        ''' Template columns take only the header text and a fixed gGridHeader header class; none of
        ''' the color, width or alignment properties are applied to them.
        ''' </summary>
        Function AddTemplateColumn(ByVal ColumnName As String, ByVal TemplateItem As ITemplate) As Integer
            Template_Column = New TemplateColumn
            Template_Column.ItemTemplate = TemplateItem
            Template_Column.HeaderText = ColumnName
            Template_Column.HeaderStyle.CssClass = "gGridHeader"
            Me.GrdView.Columns.Add(Template_Column)
        End Function
        ' Builing Child Control
        Protected Overrides Sub CreateChildControls()
            Dim Heading As New Label
            ' With auto-generation off, only columns added earlier through the Add methods are
            ' rendered.
            GrdView.AutoGenerateColumns = False
            ' The grid's own header row is hidden; the title bar built below takes its place.
            GrdView.ShowHeader = False
            GrdView.Style("width") = "100%"
            ' Binding happens here, so DataSource and all columns must be in place before the
            ' control creates its children.
            GrdView.DataSource = Me.DataSource
            GrdView.DataBind()
            GrdView.GridLines = GridLines.None
            Dim htmltext As String
            ' The title bar is a one-row HTML table with four cells: the bold header text, two
            ' icon links that point to #, and the action text.
            htmltext = "<Table valign=""top"" Width=" & Me.HeaderSectionWidth & "% Cellspacing=""0"" Cellpadding=""0"">" & _
      "<tr><td style=""BACKGROUND-IMAGE: url(images/IPmTopBg.gif); "" height=""22""  class=""gNormalText"" nowrap>"
            htmltext = htmltext & "<b>" & HeaderText & "</b>"
            htmltext = htmltext & "</td>" & _
        "<td Width=2% style=""BACKGROUND-IMAGE: url(images/IPmTopBg.gif);"" height=""22""><a href=""#"">" & _
          "<img src=""images/Minimise_Icon.gif"" width=""16"" height=""13"" style=""border:0;"" " & _
          "alt=""Click to minimize"" /></a></td>" & _
        "<td Width=2% style=""BACKGROUND-IMAGE: url(images/IPmTopBg.gif);"" height=""22""><a href=""#"">" & _
          "<img src=""images/Close_Icon.gif"" width=""16"" height=""13"" style=""border:0;"" " & _
         " alt=""Click to restore"" /></a></td>" & _
            "<td Width=""16%"" align=""center"" style=""font-family: verdana;font-size: 11px;font-style: normal;line-height: normal;font-weight: bold;font-variant: normal;text-transform: none; color: gray; text-decoration: none"">" & ActionText & "</td>" & _
          "</tr>" & _
        "</table>"
            ' A Label writes its Text without encoding, so the markup string renders as the title
            ' bar itself.
            Heading.Text = htmltext
            ' The heading is always created and added. VisibleHeader only hides it, so the child
            ' order stays heading first, then grid.
            Heading.Visible = Me.VisibleHeader
            Heading.DataBind()
            ' Adding the heading before the grid places the title bar above it in the output.
            Me.Controls.Add(Heading)
            Me.Controls.Add(GrdView)
            MyBase.CreateChildControls()

        End Sub

    End Class

    ''' <summary>
    ''' Designer named by the attribute on the grid control; returning False from AllowResize stops
    ''' resizing on the design surface.
    ''' </summary>
    Public Class SimpleCompositeControlDesigner
        Inherits CompositeControlDesigner

        ' [1.Properties 2.Methods ]

        ' Properties
        Public Overrides ReadOnly Property AllowResize() As Boolean
            Get
                Return False
            End Get
        End Property

    End Class
End Namespace
