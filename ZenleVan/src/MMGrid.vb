' Builds a page panel that wraps an ASP.NET DataGrid under an optional HTML header bar with
' minimize and restore icons. Style settings live in ViewState-backed properties and are copied
' into each column when AddBoundColumn, AddHyperlinkColumn or AddTemplateColumn runs, so styles
' must be set before the columns are added. Calling DataBind is what builds the control tree: it
' clears the Binded flag so CreateChildControls binds the grid to the DataTable held in ViewState
' and nests the header label, grid and sub-panel once. Template columns copy check boxes and image
' buttons from a prototype control into each row, and their postback events climb back to the
' owning grid, which raises ImageClick or CheckedChanged with the row and cell index.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Drawing
Imports System

''' <summary>
''' Composite control whose child tree is Panel, then the optional header Label, then SubPanel
''' holding the DataGrid; the tree exists only after DataBind has run.
''' </summary>
<ToolboxData("<{0}:MMGrid runat=server></{0}:MMGrid>")> _
Public Class MMGrid
    Inherits WebControls.CompositeControl

#Region " To Add the Columns to the Grid "

    ''' <summary>
    ''' Each of these holds only the column most recently added; the grid's Columns collection is
    ''' what keeps them all.
    ''' </summary>
    Private Bound_Column As BoundColumn
    Private Template_Column As TemplateColumn
    Private Hyperlink_Column As HyperLinkColumn

#End Region

    'Private Variable Defined To Use It In This Class Only
    Private _Binded As Boolean

    'Private ArrayList To Store The Client And Normal ID's
    Private ClientIDArray, IDArray As ArrayList

#Region " Properties to DataGrid Control "

    'Private DataGrid control to further use it
    Dim TempGrdView As New DataGrid
    'Private Panel to furthur use it
    Dim SubPanel As New Panel
    'Private Label to furthur use it
    Dim lbl As New Label()

    ' Defining Type of Variables
    Private CreateTable As String

    'Private Panel holding the header and the grid
    Dim Panel As New Panel

    ''' <summary>
    ''' Binded starts True so that the framework's own call to CreateChildControls builds nothing;
    ''' only DataBind clears it and lets the grid be built.
    ''' </summary>
    Public Sub New()
        Binded = True
    End Sub

    'To Set the Header Text of the grid control
    <Bindable(True), Category("Behavior"), DefaultValue(""), Description("Text to set as header of the control")> _
    Public Property HeaderText() As String
        Get
            ' VB compares a string with Nothing as an empty string, so both an unset key and an
            ' empty value give String.Empty.
            Dim s As String = CType(ViewState("HeaderText"), String)
            If s = Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("HeaderText") = Value
        End Set
    End Property

    'To Store The Child Number
    <Bindable(True), Category("Behavior"), DefaultValue(""), Description("Stores the child no")> _
    Public Property ChildNo() As Integer
        Get
            ' The Integer stored by the setter is read back through a String and converted to
            ' Integer again on return; an unset key reads as 0.
            Dim s As String = CType(ViewState("ChildNo"), String)
            If s = Nothing Then
                Return 0
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As Integer)
            ViewState("ChildNo") = Value
        End Set
    End Property

    'To Set The Binded Property
    Public Overridable Property Binded() As Boolean
        Get
            Return _Binded
        End Get
        Set(ByVal Value As Boolean)
            _Binded = Value
        End Set
    End Property

    'To Set the DataSource
    <Bindable(True), Category("Behavior"), DefaultValue("NULL"), Description("DataSource To Bound")> _
    Public Property DataSource() As DataTable
        Get
            ' The DataTable is kept in ViewState, so it travels with the page and is still there
            ' on postback without being set again.
            Dim value As DataTable = CType(ViewState("DataSource"), DataTable)
            If value Is Nothing Then
                Return Nothing
            Else
                Return value
            End If
        End Get
        Set(ByVal Value As DataTable)
            ViewState("DataSource") = Value
        End Set
    End Property

    'To Set The Visibility of the Header Section
    <Bindable(True), Category("Behavior"), DefaultValue(True), Description("Visibility of the control header.")> _
    Public Property VisibleHeader() As Boolean
        Get
            ' A key never set converts from Nothing to False, so the header bar stays hidden until
            ' this is set to True.
            Return CType(ViewState("VisibleHeader"), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            ViewState("VisibleHeader") = Value
        End Set
    End Property

    'To Set The Visibility of the Grid Header
    <Bindable(True), Category("Behavior"), DefaultValue(True), Description("Visibility of the grid header.")> _
    Public Property VisibleGridHeader() As Boolean
        Get
            Return CType(ViewState("VisibleGridHeader"), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            ViewState("VisibleGridHeader") = Value
        End Set
    End Property


    'To set the Item BackColor For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(""), Description("Back Color for the item of the grid")> _
    Public Property ItemBackColor() As Color
        Get
            ' Both branches convert the same way; an unset key converts from Nothing to the
            ' default Color, which IsEmpty reports as empty.
            Dim clrval As Color
            Dim value As Object = ViewState("ItemBackColor")
            If value Is Nothing Then
                clrval = CType(value, Color)
            Else
                clrval = CType(value, Color)
            End If
            ' An empty colour comes back as Color.Empty, which leaves that style colour unset on
            ' the columns that copy it.
            If clrval.IsEmpty = True Then
                Return Nothing
            Else
                Return clrval
            End If
        End Get
        Set(ByVal Value As Color)
            ViewState("ItemBackColor") = Value
        End Set
    End Property

    'To set the Item ForeColor For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(""), Description(" Fore Color for the item of the grid")> _
    Public Property ItemForeColor() As Color
        Get
            Dim clrval As Color
            Dim value As Object = ViewState("ItemForeColor")
            If value Is Nothing Then
                clrval = CType(value, Color)
            Else
                clrval = CType(value, Color)
            End If
            If clrval.IsEmpty = True Then
                Return Nothing
            Else
                Return clrval
            End If
        End Get
        Set(ByVal Value As Color)
            ViewState("ItemForeColor") = Value
        End Set
    End Property

    'To set the Grid Column Visible For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(True), Description("Grid Column Visible")> _
    Public Property VisisbleGridColumn() As Boolean
        Get
            Return CType(ViewState("VisisbleGridColumn"), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            ViewState("VisisbleGridColumn") = Value
        End Set
    End Property

    'To set the Item BorderColor For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(""), Description(" Border Color for the item of the grid")> _
    Public Property ItemBorderColor() As Color
        Get
            Dim clrval As Color
            Dim value As Object = ViewState("ItemBorderColor")
            If value Is Nothing Then
                clrval = CType(value, Color)
            Else
                clrval = CType(value, Color)
            End If
            If clrval.IsEmpty = True Then
                Return Nothing
            Else
                Return clrval
            End If
        End Get
        Set(ByVal Value As Color)
            ViewState("ItemBorderColor") = Value
        End Set
    End Property

    'To set the Header BackColor For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(""), Description(" Header Back Color for the item of the grid")> _
    Public Property HeaderBackColor() As Color
        Get
            Dim clrval As Color
            Dim value As Object = ViewState("HeaderBackColor")
            If value Is Nothing Then
                clrval = CType(value, Color)
            Else
                clrval = CType(value, Color)
            End If
            If clrval.IsEmpty = True Then
                Return Nothing
            Else
                Return clrval
            End If
        End Get
        Set(ByVal Value As Color)
            ViewState("HeaderBackColor") = Value
        End Set
    End Property

    'To set the Header ForeColor For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(""), Description(" Header Fore Color for the item of the grid")> _
    Public Property HeaderForeColor() As Color
        Get
            Dim clrval As Color
            Dim value As Object = ViewState("HeaderForeColor")
            If value Is Nothing Then
                clrval = CType(value, Color)
            Else
                clrval = CType(value, Color)
            End If
            If clrval.IsEmpty = True Then
                Return Nothing
            Else
                Return clrval
            End If
        End Get
        Set(ByVal Value As Color)
            ViewState("HeaderForeColor") = Value
        End Set
    End Property

    'To set the Header Border Color For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(""), Description(" Header Border Color for the item of the grid")> _
    Public Property HeaderBorderColor() As Color
        Get
            Dim clrval As Color
            Dim value As Object = ViewState("HeaderBorderColor")
            If value Is Nothing Then
                clrval = CType(value, Color)
            Else
                clrval = CType(value, Color)
            End If
            If clrval.IsEmpty = True Then
                Return Nothing
            Else
                Return clrval
            End If
        End Get
        Set(ByVal Value As Color)
            ViewState("HeaderBorderColor") = Value
        End Set
    End Property

    'To Set The Item Border Width For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(0), Description("Border Width of the item")> _
    Public Property ItemBorderWidth() As Integer
        Get
            ' Returning Nothing from an Integer property gives 0, so this getter returns the
            ' stored width, or 0 when unset; the column code turns it into a pixel Unit.
            Dim s As Integer = CType(ViewState("ItemBorderWidth"), Integer)
            If s = 0 Then
                Return Nothing
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As Integer)
            ViewState("ItemBorderWidth") = Value
        End Set
    End Property

    'To set Item Width For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(0), Description("Item Width")> _
    Public Property ItemWidth() As Integer
        Get
            ' Only AddTemplateColumn reads this property; the bound and hyperlink methods take
            ' their own ItemWidth parameter, which hides this property inside them.
            Dim pValue As Integer = CType(ViewState("ItemWidth"), Integer)
            If pValue = 0 Then
                Return Nothing
            Else
                Return pValue
            End If
        End Get
        Set(ByVal Value As Integer)
            ViewState("ItemWidth") = Value
        End Set
    End Property

    'To Set The Header Border Width For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(0), Description("Header Border Width")> _
    Public Property HeaderBorderWidth() As Integer
        Get
            Dim s As Integer = CType(ViewState("HeaderBorderWidth"), Integer)
            If s = 0 Then
                Return Nothing
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As Integer)
            ViewState("HeaderBorderWidth") = Value
        End Set
    End Property

    'To set Header Width For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(0), Description("Header Width")> _
    Public Property HeaderWidth() As Integer
        Get
            ' Assigned to each column's header width through Integer-to-Unit conversion, so the
            ' value is in pixels.
            Dim tpHeaderWidth As Integer = CType(ViewState("HeaderWidth"), Integer)
            If tpHeaderWidth = 0 Then
                Return Nothing
            Else
                Return tpHeaderWidth
            End If
        End Get
        Set(ByVal Value As Integer)
            ViewState("HeaderWidth") = Value
        End Set
    End Property

    'To Set The HeaderSection Width For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(0), Description("Header Section Width")> _
    Public Property HeaderSectionWidth() As Integer
        Get
            ' Written into the header table as a percentage: 80 gives Width=80%, and an unset
            ' value gives Width=0%.
            Dim tpHeaderSectionWidth As Integer = CType(ViewState("HeaderSectionWidth"), Integer)
            If tpHeaderSectionWidth = 0 Then
                Return Nothing
            Else
                Return tpHeaderSectionWidth
            End If
        End Get
        Set(ByVal Value As Integer)
            ViewState("HeaderSectionWidth") = Value
        End Set
    End Property

    'To set Item Alignment For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(0), Description("Item Alignment")> _
    Public Property ItemStyleAlignment() As HorizontalAlign
        Get
            ' ViewState holds the enum; an unset key converts to 0, which is
            ' HorizontalAlign.NotSet, so the column keeps its default alignment.
            Dim tpItemStyleAlignment As HorizontalAlign = CType(ViewState("ItemStyleAlignment"), Integer)
            If tpItemStyleAlignment = HorizontalAlign.NotSet Then
                Return HorizontalAlign.NotSet
            Else
                Return tpItemStyleAlignment
            End If
        End Get
        Set(ByVal Value As HorizontalAlign)
            ViewState("ItemStyleAlignment") = Value
        End Set
    End Property

    'To set Header Alignment For the Table Grid
    <Bindable(True), Category("Behavior"), DefaultValue(0), Description("Item Alignment")> _
    Public Property HeaderStyleAlignment() As HorizontalAlign
        Get
            Dim tpItemStyleAlignment As HorizontalAlign = CType(ViewState("HeaderStyleAlignment"), Integer)
            If tpItemStyleAlignment = HorizontalAlign.NotSet Then
                Return HorizontalAlign.NotSet
            Else
                Return tpItemStyleAlignment
            End If
        End Get
        Set(ByVal Value As HorizontalAlign)
            ViewState("HeaderStyleAlignment") = Value
        End Set
    End Property

    'To set the HeaderStyle Css Class
    <Bindable(True), Category("Behavior"), DefaultValue(""), Description("string name of the grid CssClass")> _
    Public Property HeaderStyle() As String
        Get
            Dim s As String = CType(ViewState("HeaderStyle"), String)
            If s = Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("HeaderStyle") = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only in Render, where it picks the value written to the page-level itemvisibility
    ''' script variable.
    ''' </summary>
    <Bindable(True), Category("Behavior"), DefaultValue(False), Description("Hides all the data section")> _
    Public Property HideAllOnMinimize() As Boolean
        Get
            Return CType(ViewState("HideAllOnMinimize"), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            ViewState("HideAllOnMinimize") = Value
        End Set
    End Property

    'To set the ItemStyle Css Class
    <Bindable(True), Category("Behavior"), DefaultValue(""), Description("string name of the Item CssClass")> _
    Public Property ItemStyle() As String
        Get
            Dim s As String = CType(ViewState("ItemStyle"), String)
            If s = Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("ItemStyle") = Value
        End Set
    End Property

    'To Set the Action of the Grid
    <Bindable(True), Category("Behavior"), DefaultValue(""), Description("Text for Action name")> _
    Public Property ActionText() As String
        Get
            Dim s As String = CType(ViewState("ActionText"), String)
            If s = Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("ActionText") = Value
        End Set
    End Property


#End Region

#Region " Event Declaration "

    ''' <summary>
    ''' Both events carry MM_Event_Args, which gives the DataGridItem row and the index of the cell
    ''' holding the clicked control.
    ''' </summary>
    Public Delegate Sub MMCheckedChangedEventHandler(ByVal sender As Object, ByVal e As MM_Event_Args)
    Public Delegate Sub MMImageClickEventHandler(ByVal sender As Object, ByVal e As MM_Event_Args)

    Public Event ImageClick As MMImageClickEventHandler
    Public Event CheckedChanged As MMCheckedChangedEventHandler

#End Region

    'To Add the Bound Column for the Control Grid
    Public Overridable Sub AddBoundColumn(ByVal HeaderText As String, ByVal ValueField As String, Optional ByVal ItemWidth As Integer = 0, Optional ByVal Visible As Boolean = True)
        ' Inside this method HeaderText and ItemWidth name the parameters, not the properties;
        ' every other style value comes from the properties as they stand at this call.
        Bound_Column = New BoundColumn
        Bound_Column.DataField = ValueField
        Bound_Column.HeaderText = HeaderText
        Bound_Column.ItemStyle.BackColor = ItemBackColor
        Bound_Column.ItemStyle.ForeColor = ItemForeColor
        Bound_Column.ItemStyle.BorderColor = ItemBorderColor
        Bound_Column.HeaderStyle.ForeColor = HeaderForeColor
        Bound_Column.HeaderStyle.BackColor = HeaderBackColor
        Bound_Column.HeaderStyle.BorderColor = HeaderBorderColor
        Bound_Column.ItemStyle.BorderWidth = ItemBorderWidth
        ' The parameter is a percentage of the grid width: 25 gives 25%, and the default 0 gives
        ' 0%.
        Bound_Column.ItemStyle.Width = Unit.Percentage(ItemWidth)
        ' HeaderWidth converts to a pixel Unit, unlike the percentage item width just above.
        Bound_Column.HeaderStyle.Width = HeaderWidth
        Bound_Column.ItemStyle.HorizontalAlign = ItemStyleAlignment
        Bound_Column.HeaderStyle.HorizontalAlign = HeaderStyleAlignment
        Bound_Column.ItemStyle.CssClass = ItemStyle
        Bound_Column.HeaderStyle.CssClass = HeaderStyle
        Bound_Column.Visible = Visible
        TempGrdView.Columns.Add(Bound_Column)
    End Sub

    'To AddHyperlink Column for the Control Grid
    Public Overridable Sub AddHyperlinkColumn(ByVal HeaderText As String, ByVal ValueField As String, ByVal NavigateURL As String, ByVal DataTextFormatString As String, ByVal DataNavigateURLFields As String, ByVal DataNavigateURLFormatString As String, Optional ByVal ItemWidth As Integer = 0)
        ' The link text comes from ValueField and the URL from DataNavigateURLFields formatted by
        ' DataNavigateURLFormatString; NavigateURL is a fixed URL for rows where no data field is
        ' bound.
        Hyperlink_Column = New HyperLinkColumn
        Hyperlink_Column.HeaderText = HeaderText
        Hyperlink_Column.DataTextField = ValueField
        Hyperlink_Column.NavigateUrl = NavigateURL
        Hyperlink_Column.DataTextFormatString = DataTextFormatString
        Hyperlink_Column.DataNavigateUrlField = DataNavigateURLFields
        Hyperlink_Column.DataNavigateUrlFormatString = DataNavigateURLFormatString
        Hyperlink_Column.ItemStyle.BackColor = ItemBackColor
        Hyperlink_Column.ItemStyle.ForeColor = ItemForeColor
        Hyperlink_Column.ItemStyle.BorderColor = ItemBorderColor
        Hyperlink_Column.HeaderStyle.ForeColor = HeaderForeColor
        Hyperlink_Column.HeaderStyle.BackColor = HeaderBackColor
        Hyperlink_Column.HeaderStyle.BorderColor = HeaderBorderColor
        Hyperlink_Column.ItemStyle.BorderWidth = ItemBorderWidth
        ' As in AddBoundColumn, ItemWidth here is the parameter taken as a percentage.
        Hyperlink_Column.ItemStyle.Width = Unit.Percentage(ItemWidth)
        Hyperlink_Column.HeaderStyle.Width = HeaderWidth
        Hyperlink_Column.ItemStyle.HorizontalAlign = ItemStyleAlignment
        Hyperlink_Column.HeaderStyle.HorizontalAlign = HeaderStyleAlignment
        ' This column always gets the fixed item class gNormalText and no header class, so the
        ' ItemStyle and HeaderStyle properties don't reach it.
        Hyperlink_Column.ItemStyle.CssClass = "gNormalText"
        TempGrdView.Columns.Add(Hyperlink_Column)
    End Sub

    'To AddTemplateColumn for the ControlGrid
    Public Overridable Sub AddTemplateColumn(ByVal HeaderText As String, ByVal CrlCollection As Control)
        ' The prototype control's children are copied into every row by DataGridTemplate; the
        ' prototype itself is never added to the page.
        Template_Column = New TemplateColumn
        ' class as user control template object
        Template_Column.ItemTemplate = New DataGridTemplate(CrlCollection)
        Template_Column.HeaderText = HeaderText
        Template_Column.ItemStyle.BackColor = ItemBackColor
        Template_Column.ItemStyle.ForeColor = ItemForeColor
        Template_Column.ItemStyle.BorderColor = ItemBorderColor
        Template_Column.HeaderStyle.ForeColor = HeaderForeColor
        Template_Column.HeaderStyle.BackColor = HeaderBackColor
        Template_Column.HeaderStyle.BorderColor = HeaderBorderColor
        Template_Column.ItemStyle.BorderWidth = ItemBorderWidth
        ' Unlike the other two column kinds, the item width here comes from the ItemWidth property
        ' and becomes pixels, not a percentage.
        Template_Column.ItemStyle.Width = ItemWidth
        Template_Column.HeaderStyle.Width = HeaderWidth
        Template_Column.ItemStyle.HorizontalAlign = ItemStyleAlignment
        Template_Column.HeaderStyle.HorizontalAlign = HeaderStyleAlignment
        Template_Column.ItemStyle.CssClass = ItemStyle
        Template_Column.HeaderStyle.CssClass = HeaderStyle
        TempGrdView.Columns.Add(Template_Column)
    End Sub

    'To Override Sub Name Databind
    Public Overrides Sub DataBind()
        'To Change the Binded Property
        Binded = False
        ' Clearing Binded before this call is what lets the build run; the flag is set True again
        ' inside, so the EnsureChildControls call that the base DataBind makes finds the tree
        ' already built.
        CreateChildControls()
        MyBase.DataBind()
    End Sub

    'Rendering Sub
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' The script block comes before the control's HTML so that itemvisibility is set before
        ' the two array calls register this grid's sub-panel.
        writer.Write("<Script Language=""JavaScript"">")
        If HideAllOnMinimize = True Then
            writer.Write("itemvisibility=true;")
        Else
            writer.Write("itemvisibility=false;")
        End If
        ' The client ID and the plain server ID are both passed; the header icons later call
        ' HideWindow and ShowWindow with the server ID only, so the two must refer to the same
        ' panel.
        writer.Write("JavaScript:AddMetaArray('" & SubPanel.ClientID & "');")
        writer.Write("JavaScript:AddTempArray('" & SubPanel.ID & "');")
        writer.Write("</Script>")
        MyBase.Render(writer)
    End Sub

    'To Create TheChildControls
    Protected Overrides Sub CreateChildControls()
        'Calling the Base Classes Method
        MyBase.CreateChildControls()

        ' The whole build runs only when DataBind has cleared the flag, and it sets the flag back
        ' first, so one DataBind builds the tree once. Columns must already be in place, since
        ' AutoGenerateColumns is turned off.
        Try

            'To Check the Binded Property
            If _Binded = False Then
                'To change the Binded Property
                _Binded = True

                'To Generate Columns Automatically as False
                TempGrdView.AutoGenerateColumns = False

                'To Show the Header
                TempGrdView.ShowHeader = VisibleGridHeader

                'To Set the Width of the Grid
                TempGrdView.Style("width") = "100%"
                'To Bind the Datasource to the Grid DataView
                TempGrdView.DataSource = DataSource

                ' After binding, the following steps name SubPanel from the current time's digits,
                ' run together without separators, plus the text of a random number, then build
                ' the header as raw HTML in the Label. HeaderText and ActionText go straight into
                ' that HTML, and each icon's onclick passes the same panel ID.
                TempGrdView.GridLines = GridLines.None
                'To Bind the DataGrid Control
                TempGrdView.DataBind()

                'To Generate the Panel ID
                SubPanel.ID = Replace(Replace(Replace(Format(Now, "M-d-yyyy H:mm:ss"), "-", ""), " ", ""), ":", "") & Convert.ToString(Rnd())
                'Now Checking for the Header Visiblity
                If VisibleHeader = True Then
                    'First Creating a Table
                    CreateTable = "<Table valign=""top"" Width=" & HeaderSectionWidth & "% Cellspacing=""0"" Cellpadding=""0""><tr><td style=""BACKGROUND-IMAGE: url(images/IPmTopBg.gif); "" height=""22""  class=""gNormalText"" nowrap>"
                    'Setting the Header Text For the Grid
                    CreateTable = CreateTable & "<b>" & HeaderText & "</b>"
                    'Creating the Add Table
                    CreateTable = CreateTable & "</td><td Width=2% style=""BACKGROUND-IMAGE: url(images/IPmTopBg.gif);"" height=""22""><a href=""#""><img src=""images/Minimise_Icon.gif"" width=""16"" height=""13"" style=""border:0;"" alt=""Click to minimize"" onclick=""JavaScript:HideWindow('" & SubPanel.ID & "');""/></a></td><td Width=2% style=""BACKGROUND-IMAGE: url(images/IPmTopBg.gif);"" height=""22""><a href=""#""><img src=""images/Close_Icon.gif"" width=""16"" height=""13"" style=""border:0;""  alt=""Click to restore"" onclick=""JavaScript:ShowWindow('" & SubPanel.ID & "');"" /></a></td>" & _
                                   "<td Width=""16%"" align=""center"" style=""font-family: verdana;font-size: 11px;font-style: normal;line-height: normal;font-weight: bold;font-variant: normal;text-transform: none; color: gray; text-decoration: none"">" & ActionText & "</td>" & _
                                   "</tr></table>"
                    'Assigning  The Tables To The Headers
                    lbl.Text = CreateTable
                    'To Change the Visibilty
                    lbl.Visible = VisibleHeader
                    'Now BindingThe Heading Section
                    lbl.DataBind()
                    'Adding the Header Section
                    Panel.Controls.Add(lbl)
                End If
                'Adding the Control
                SubPanel.Controls.Add(TempGrdView)
                'Adding the Subpanel to the Panel
                Panel.Controls.Add(SubPanel)
                'Adding the Panel to the Control Collection
                Me.Controls.Add(Panel)
            End If

        Catch ex As Exception
            ' Any failure in the build is rethrown unchanged to the caller of DataBind.
            Throw
        End Try
    End Sub

    '******* Template class for dynamically created Controls
    Protected Partial Class DataGridTemplate
        Implements ITemplate
        ''' <summary>
        ''' Ctr is replaced by the constructor's prototype, whose child controls are read for every
        ''' row the grid creates.
        ''' </summary>
        Dim Ctr As Control = New Control
        Dim Img As ImageButton
        Dim ChkBox As CheckBox
        ''' <summary>
        ''' The prototype is kept by reference, so changes to its children before the grid binds
        ''' still reach the rows.
        ''' </summary>
        Public Sub New(ByVal Ctrl As Control)
            Ctr = Ctrl
        End Sub

        ''' <summary>
        ''' Called once for each data row, with Cont_ as that row's cell; each row gets its own
        ''' fresh copies of the prototype's children.
        ''' </summary>
        Sub InstantiateIn(ByVal Cont_ As Control) Implements ITemplate.InstantiateIn
            Dim cntCtrl As Integer
            ' Any exception ends the copying for that cell, and the controls already added stay in
            ' it.
            Try
                ' Copies keep the prototype's IDs; each DataGridItem is a naming container, so the
                ' same ID in different rows still gives a distinct UniqueID.
                For cntCtrl = 0 To Ctr.Controls.Count - 1
                    ' Only a child with the ID MMDocChk becomes a check box; every other child is
                    ' treated as an ImageButton.
                    If Ctr.Controls(cntCtrl).ID = "MMDocChk" Then
                        ChkBox = New CheckBox
                        ChkBox.ID = CType(Ctr.Controls(cntCtrl), WebControls.CheckBox).ID
                        ChkBox.ToolTip = CType(Ctr.Controls(cntCtrl), WebControls.CheckBox).ToolTip
                        ChkBox.EnableViewState = True
                        ' The client-side CheckedChangedRow call runs in the browser on click,
                        ' while the server CheckedChanged handler fires during a later postback.
                        ChkBox.Attributes.Add("onClick", "javascript:CheckedChangedRow(this);")
                        AddHandler ChkBox.CheckedChanged, AddressOf CheckBoxCheckChanged

                        ' The server handler is attached at once, unlike the image buttons, whose
                        ' click handler waits for data binding.
                        Cont_.Controls.Add(ChkBox)
                    Else
                        'Creating a New Image Button's Object
                        Img = New ImageButton
                        'Setting the Image Url
                        Img.ImageUrl = CType(Ctr.Controls(cntCtrl), WebControls.ImageButton).ImageUrl
                        'Setting the ID of the Image Button
                        Img.ID = CType(Ctr.Controls(cntCtrl), WebControls.ImageButton).ID
                        'Setting the Tool Tip Text
                        Img.ToolTip = CType(Ctr.Controls(cntCtrl), WebControls.ImageButton).ToolTip
                        'Setting Onclick Event of the Image Button Control
                        If CType(Ctr.Controls(cntCtrl), WebControls.ImageButton).HasAttributes = True Then
                            ' Only the OnClick attribute is copied, and only when the prototype
                            ' button has attributes at all.
                            Img.Attributes.Add("OnClick", CType(Ctr.Controls(cntCtrl), WebControls.ImageButton).Attributes.Item("OnClick"))

                        End If
                        'Adding the Databinding Event to the Image Button
                        AddHandler Img.DataBinding, AddressOf ImageDataBinding
                        'Adding the Image Button to the ControlsCollection
                        Cont_.Controls.Add(Img)
                    End If
                    'Adding the Literal Control
                    Cont_.Controls.Add(New LiteralControl("&nbsp;"))
                Next
            Catch ex As Exception
            End Try
        End Sub

        ' The MMGrid whose row holds the control: its events tell the page of a click or a tick.
        Private Shared Function OwnerGrid(ByVal Ctrl As Control) As MMGrid
            ' Walks up the parent chain to the nearest MMGrid; if none is found the loop ends at
            ' Nothing, which is returned.
            Do Until Ctrl Is Nothing OrElse TypeOf Ctrl Is MMGrid
                Ctrl = Ctrl.Parent
            Loop
            ' The Control found here is returned as MMGrid by an implicit narrowing conversion.
            Return Ctrl
        End Function

        ''' <summary>
        ''' Hands the change to the owning grid, which raises CheckedChanged for the page.
        ''' </summary>
        Private Sub CheckBoxCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            OwnerGrid(sender).Check_Changed(sender, e)
        End Sub

        ' A grid may bind its rows before it joins the page (DocGrid does), so the click finds its grid when it comes.
        Private Sub ImageDataBinding(ByVal sender As Object, ByVal e As System.EventArgs)
            AddHandler CType(sender, ImageButton).Click, AddressOf ImageClick
        End Sub

        ''' <summary>
        ''' Hands the click to the owning grid, which raises ImageClick with the row and cell of
        ''' this button.
        ''' </summary>
        Private Sub ImageClick(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
            OwnerGrid(sender).Image_Command(sender, e)
        End Sub

    End Class
#Region " Functions added"
    'Add Image Control Command
    Protected Sub Image_Command(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        ' The nested template class may call this Protected member because it is nested inside
        ' MMGrid.
        RaiseEvent ImageClick(sender, New MM_Event_Args(sender))

    End Sub

    'Add Checked Change Command
    Protected Sub Check_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The arguments are built from the check box itself, so SelectedCell is the column that
        ' holds it.
        RaiseEvent CheckedChanged(sender, New MM_Event_Args(sender))

    End Sub

#End Region

#Region " MM_Event_Args Class "
    'Public class used for MMImageclick Event
    Public Class MM_Event_Args
        Inherits EventArgs

        ''' <summary>
        ''' The row the sender sits in, taken from the sender's naming container.
        ''' </summary>
        Private dataGridItem As DataGridItem
        ''' <summary>
        ''' Index of the cell holding the sender; 0 when no cell holds it.
        ''' </summary>
        Private selected_Cell As Integer

        Public ReadOnly Property SelectedCell() As Integer
            Get
                Return selected_Cell
            End Get
        End Property
        Public ReadOnly Property dgrow() As DataGridItem
            Get
                Return dataGridItem
            End Get
        End Property

        ''' <summary>
        ''' The sender is untyped, so NamingContainer and UniqueID are resolved late at run time;
        ''' the sender must sit directly in a DataGrid row's cell for the cast to DataGridItem to
        ''' succeed.
        ''' </summary>
        Public Sub New(ByVal sender)
            Me.dataGridItem = sender.NamingContainer
            Dim senderUniqueID As String = sender.UniqueID
            Dim i, j As Integer
            ' Every cell is scanned and the last match wins: an image button in the third cell
            ' gives SelectedCell 2.
            For i = 0 To dataGridItem.Cells.Count - 1
                If dataGridItem.Cells(i).Controls.Count > 0 Then
                    For j = 0 To dataGridItem.Cells(i).Controls.Count - 1
                        ' Matching on UniqueID separates controls that share an ID, as the copied
                        ' template controls in different rows do.
                        If dataGridItem.Cells(i).Controls(j).UniqueID = senderUniqueID Then
                            Me.selected_Cell = i
                        End If
                    Next j
                End If
            Next i
        End Sub
    End Class
#End Region


End Class
