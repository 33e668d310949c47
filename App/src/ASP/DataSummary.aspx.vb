' Builds the Data Summary page's control tree in code and writes its markup. The page has a head
' with a title, stylesheet and icon links, a script that sets path prefixes, and slices of the
' page's string resource. It also has one form holding the header, navigation bar, time-period and
' filter controls, action buttons, a message label, a page-list div, the footer and a run of
' hidden fields. FrameworkInitialize points the page at its string resource and then calls
' __BuildControlTree, which creates each control through its own builder and stores it in the
' matching inherited field so the code-behind base class can reach it. The form renders through
' __RenderaspnetForm, which reads its children by position and writes the New and Delete buttons
' only for session user types "A" and "C". Shared fields keep the resource and the file-dependency
' list, which the first constructed instance loads and later instances reuse.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Partial Public Class datagriddataentry_datasummary_aspx
    Inherits Global.DataGridDataEntry_DataSummary
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Becomes True once the first constructor has filled the two shared fields below; while it is
    ''' True, later instances skip reading the resource and building the dependency list and reuse
    ''' what is stored.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the page's string resource once it has been read. FrameworkInitialize hands it to
    ''' SetStringResourcePointer, and every CreateResourceBasedLiteralControl and
    ''' WriteUTF8ResourceString call then reads text from it by offset and length.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped list of files that the framework tracks for this page, built once and attached to
    ''' each instance in FrameworkInitialize through AddWrappedFileDependencies.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' The render method's InStr checks test this path. "~/DataGridDataEntry/DataSummary.aspx"
        ' contains neither "home.aspx" nor "NodalDisplay.aspx", so this page always takes the
        ' "../images" branch there.
        Me.AppRelativeVirtualPath = "~/DataGridDataEntry/DataSummary.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' Dim dependencies(9) declares an upper bound of 9, which gives ten slots, 0 through
            ' 9. Adding an eleventh file means raising the bound, or its assignment throws
            ' IndexOutOfRangeException.
            Dim dependencies(9) As String
            ' Both the markup file and the code file are listed for the favourites, header,
            ' navigation bar and footer controls and for this page, so an edit to either half of
            ' any of them is tracked.
            dependencies(0) = "~/Controls/favourites.ascx.vb"
            dependencies(1) = "~/Main Controls/header.ascx"
            dependencies(2) = "~/Main Controls/navigationbar.ascx"
            dependencies(3) = "~/DataGridDataEntry/DataSummary.aspx.vb"
            dependencies(4) = "~/Main Controls/footer.ascx"
            dependencies(5) = "~/Main Controls/header.ascx.vb"
            dependencies(6) = "~/Controls/favourites.ascx"
            dependencies(7) = "~/Main Controls/footer.ascx.vb"
            dependencies(8) = "~/Main Controls/navigationbar.ascx.vb"
            dependencies(9) = "~/DataGridDataEntry/DataSummary.aspx"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is measured in seconds, so 30000000 is about 347 days (30000000 / 86400 ≈
        ' 347.2). The line sits outside the If block, so it runs on every construction and not
        ' only the first.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False turns off automatic wiring of handlers by method name, such as Page_Load.
    ''' Handlers in the base class run only if they are attached through Handles or AddHandler.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlTitle
        Dim title As New HtmlTitle()
        Dim parser As IParserAccessor = title
        ' The fixed text "Data Summary" is the title's only child, so the browser title comes from
        ' here unless server code changes Head1's title later.
        parser.AddParsedSubObject(New LiteralControl("Data Summary"))
        Return title
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlLink
        Dim link As New HtmlLink()
        ' HtmlLink exposes Href as a property but has no rel property, so rel is written through
        ' IAttributeAccessor exactly as given. The same pattern supplies type on the other links.
        CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        ' Hrefs starting with "../" resolve one folder above the page's folder,
        ' ~/DataGridDataEntry/, so they reach the site-level includes and images folders.
        link.Href = "../includes/style.css"
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As HtmlLink
        Dim link As New HtmlLink()
        CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        link.Href = "../includes/calendar.css"
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As HtmlLink
        Dim link As New HtmlLink()
        CType(link, IAttributeAccessor).SetAttribute("rel", "icon")
        link.Href = "../images/folder_icon.gif"
        CType(link, IAttributeAccessor).SetAttribute("type", "image/ico")
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As HtmlLink
        Dim link As New HtmlLink()
        CType(link, IAttributeAccessor).SetAttribute("rel", "SHORTCUT ICON")
        link.Href = "../images/folder_icon.gif"
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As HtmlLink
        Dim link As New HtmlLink()
        CType(link, IAttributeAccessor).SetAttribute("rel", "STYLESHEET")
        CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
        ' Unlike the other links, this href has no "../" prefix, so the browser looks for the file
        ' in the page's own folder.
        link.Href = "dhtmlXGrid.css"
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlHead1() As HtmlHead
        ' Head1 is an inherited field. Assigning it here, before any children are added, lets the
        ' base class code reach this head at run time by that name.
        Dim head As New HtmlHead("head")
        Head1 = head
        head.ID = "Head1"
        Dim title As HtmlTitle = __BuildControl__control2()
        Dim styleLink, calendarLink, iconLink, shortcutLink, gridLink As HtmlLink
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(title)
        ' This script block assigns the globals _css_prefix and _js_prefix as "../css/" and
        ' "../js/", relative to the page folder. It is added ahead of the links and resource text
        ' that follow, so scripts placed later in the head can read both values when they run.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & "  <script language=""javascript"" type=""text/javascript"" >" & vbCrLf & vbTab & "  //set relative paths to js and css folders  " & vbCrLf & "        _css_prefix=""../css/"";" & vbCrLf & "        _js_prefix=""../js/"";" & vbCrLf & vbTab & "  </script>" & vbCrLf & "       "))
        styleLink = __BuildControl__control3()
        parser.AddParsedSubObject(styleLink)
        calendarLink = __BuildControl__control4()
        parser.AddParsedSubObject(calendarLink)
        iconLink = __BuildControl__control5()
        parser.AddParsedSubObject(iconLink)
        shortcutLink = __BuildControl__control6()
        parser.AddParsedSubObject(shortcutLink)
        ' The first resource slice starts at offset 0 and is 787 long, so it ends exactly where
        ' the next slice begins. The True flag marks that slice as ASCII-only, and the False on
        ' the next call marks the other as not.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 787, True))
        gridLink = __BuildControl__control7()
        parser.AddParsedSubObject(gridLink)
        ' This slice covers 787 to 787+46967=47754, which is the offset of the render method's
        ' first slice. The slices run end to end through the resource, so changing one offset or
        ' length shifts the text of every later slice.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(787, 46967, False))
        Return head
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPHeader() As main_controls_header_ascx
        Dim header As New main_controls_header_ascx()
        PHeader = header
        ' A user control built in code has to be joined to this page through
        ' InitializeAsUserControl before it runs its own initialization; the ID is assigned
        ' afterwards.
        CType(header, UserControl).InitializeAsUserControl(Me.Page)
        CType(header, Control).ID = "PHeader"
        Return header
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlNavigationbar() As main_controls_navigationbar_ascx
        Dim navigation As New main_controls_navigationbar_ascx()
        Navigationbar = navigation
        CType(navigation, UserControl).InitializeAsUserControl(Me.Page)
        CType(navigation, Control).ID = "Navigationbar"
        Return navigation
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblWindowTitle() As Label
        Dim label As New Label()
        lblWindowTitle = label
        ' The stylesheet skin is applied before any property is set, so Width, Text and ForeColor
        ' assigned afterwards override whatever the theme's skin supplies.
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblWindowTitle"
        ' 100.0R with UnitType.Percentage renders as a width of 100%, so the label spans its
        ' container.
        Dim width As New Unit(100.0R, UnitType.Percentage)
        label.Width = width
        label.Text = "Risk Filter"
        label.ForeColor = System.Drawing.Color.Black
        Return label
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblTimePeriod() As Label
        Dim label As New Label()
        lblTimePeriod = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblTimePeriod"
        ' The leading and trailing spaces are kept in the rendered text and pad the label against
        ' the text box beside it.
        label.Text = " Time Period : "
        label.CssClass = "gText"
        Return label
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtTimePeriod() As TextBox
        ' txtTimePeriod is a server TextBox, so its value posts back with the form and is restored
        ' into Text on the server.
        Dim textBox As New TextBox()
        txtTimePeriod = textBox
        textBox.ApplyStyleSheetSkin(Me)
        textBox.ID = "txtTimePeriod"
        textBox.CssClass = "gTextField"
        ' Width goes in as a raw style attribute rather than the Width property, so it is written
        ' out exactly as given, next to the CssClass.
        CType(textBox, IAttributeAccessor).SetAttribute("style", "width:50px")
        ' The three handlers are plain attribute strings naming client script functions. Renaming
        ' any of those functions means changing the string here as well, because nothing checks
        ' the name.
        CType(textBox, IAttributeAccessor).SetAttribute("onkeydown", "checkEnterKey()")
        CType(textBox, IAttributeAccessor).SetAttribute("onfocus", "KeepOrg()")
        CType(textBox, IAttributeAccessor).SetAttribute("onchange", "ValidTimePeriod()")
        Return textBox
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnless() As HtmlInputButton
        ' With type "button" this input never submits the form. Its onclick runs SubstractValue()
        ' only in the browser, and btngreater does the same with AddValue().
        Dim button As New HtmlInputButton()
        btnless = button
        CType(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btnless"
        button.Name = "btnless"
        button.Value = "<"
        CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
        CType(button, IAttributeAccessor).SetAttribute("style", "height:17px;")
        CType(button, IAttributeAccessor).SetAttribute("onclick", "SubstractValue();")
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtngreater() As HtmlInputButton
        Dim button As New HtmlInputButton()
        btngreater = button
        CType(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btngreater"
        CType(button, IAttributeAccessor).SetAttribute("style", "height:17px;")
        button.Name = "btngreater"
        button.Value = ">"
        CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
        CType(button, IAttributeAccessor).SetAttribute("onclick", "AddValue();")
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlSummaryFilter1() As ZenleVan.SummaryFilter
        Dim filter As New ZenleVan.SummaryFilter()
        ' SummaryFilter1 is an inherited field. The filter ends up as a child of divFilter, not of
        ' the form, so it has no index in the form's Controls list and is rendered when the div
        ' renders.
        SummaryFilter1 = filter
        CType(filter, Control).ApplyStyleSheetSkin(Me)
        CType(filter, Control).ID = "SummaryFilter1"
        Return filter
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldivFilter() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        divFilter = div
        div.ID = "divFilter"
        ' Fixed 150px height with overflow:auto makes the filter area scroll rather than grow.
        ' It stays in the page flow: the literal HTML that held its absolutely placed box (App.res) is
        ' blank here, so the box lay over the page links and the grid below and took their clicks.
        CType(div, IAttributeAccessor).SetAttribute("style", "height:150px;width:100%;overflow:auto;border:solid 1px #cccccc; vertical-align:top;")
        Dim filter As ZenleVan.SummaryFilter
        Dim parser As IParserAccessor = div
        ' These whitespace literals count as child controls of the div, so the filter sits at
        ' index 1 of divFilter.Controls, between two literals.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                          "))
        filter = __BuildControlSummaryFilter1()
        parser.AddParsedSubObject(filter)
        parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "                   "))
        Return div
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnFilter() As HtmlInputButton
        Dim button As New HtmlInputButton()
        btnFilter = button
        CType(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btnFilter"
        button.Name = "btnFilter"
        button.Value = "Filter"
        CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
        ' This button also has type "button", so OnFilter() runs in the browser without posting
        ' the form back by itself.
        CType(button, IAttributeAccessor).SetAttribute("onclick", "OnFilter()")
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnShowAll() As HtmlInputButton
        Dim button As New HtmlInputButton()
        btnShowAll = button
        CType(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btnShowAll"
        button.Name = "btnShowAll"
        button.Value = "Show All"
        CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
        CType(button, IAttributeAccessor).SetAttribute("onclick", "ShowAll()")
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnClear() As HtmlInputSubmit
        ' btnClear is the only submit-type button built here. Pressing it posts aspnetForm back,
        ' carrying the text box and every hidden field's current value.
        Dim button As New HtmlInputSubmit()
        btnClear = button
        CType(button, IAttributeAccessor).SetAttribute("type", "submit")
        button.ID = "btnClear"
        button.Name = "btnClear"
        button.Value = "Clear"
        CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnNew() As HtmlInputButton
        Dim button As New HtmlInputButton()
        ' btnNew is always created and added to the form. Whether its markup reaches the browser
        ' is decided only at render time by the UserType check.
        btnNew = button
        CType(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btnNew"
        button.Name = "btnNew"
        button.Value = "New"
        CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
        CType(button, IAttributeAccessor).SetAttribute("onclick", "OpenNewTable();")
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnDelete() As HtmlInputButton
        Dim button As New HtmlInputButton()
        btnDelete = button
        CType(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btnDelete"
        button.Name = "btnDelete"
        button.Value = "Delete"
        CType(button, IAttributeAccessor).SetAttribute("onclick", "OnDelete();")
        CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblmsg() As Label
        Dim label As New Label()
        lblmsg = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblmsg"
        ' With Visible set to False, the label writes no markup at all rather than hidden markup;
        ' it appears only after server code sets Visible to True.
        label.Visible = False
        label.ForeColor = System.Drawing.Color.Red
        ' A Label writes its Text without encoding, so the <b> tags come out as markup and "Show
        ' All" appears in bold.
        label.Text = "These are filtered records.Please press <b>Show All</b> button to see all records"
        Return label
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldivPageList() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        divPageList = div
        div.ID = "divPageList"
        ' The div is built empty. Anything shown in it is added later through the divPageList
        ' field or by client script that finds it by this ID.
        Return div
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPFooter() As main_controls_footer_ascx
        Dim footer As New main_controls_footer_ascx()
        PFooter = footer
        CType(footer, UserControl).InitializeAsUserControl(Me.Page)
        CType(footer, Control).ID = "PFooter"
        Return footer
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnXmlString() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        ' Each hidden field is stored in its inherited field. Its Value posts back with the form
        ' and is restored on the server, so these fields carry values between browser script and
        ' server code across postbacks.
        hdnXmlString = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnXmlString"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnTimePeriod() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnTimePeriod = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnTimePeriod"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnCurrentTPeriod() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnCurrentTPeriod = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnCurrentTPeriod"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnTableNo() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnTableNo = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnTableNo"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnIntEditType() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnIntEditType = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnIntEditType"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnTableActive() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnTableActive = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnTableActive"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnColumnCount() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnColumnCount = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnColumnCount"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnFieldName() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnFieldName = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnFieldName"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnRowCount() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnRowCount = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnRowCount"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnFormatList() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnFormatList = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnFormatList"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnFieldType() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnFieldType = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnFieldType"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnStrEditType() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnStrEditType = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnStrEditType"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnFieldTypeList() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnFieldTypeList = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnFieldTypeList"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnCurPage() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnCurPage = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnCurPage"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnTotPage() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnTotPage = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnTotPage"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnPageSize() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnPageSize = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnPageSize"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnDeleteList() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnDeleteList = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnDeleteList"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnLastPageSize() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnLastPageSize = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnLastPageSize"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnFilterList() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnFilterList = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnFilterList"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnColumnList() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnColumnList = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnColumnList"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnCheckEditable() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnCheckEditable = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnCheckEditable"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnIntialWidth() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnIntialWidth = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnIntialWidth"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnColAllign() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnColAllign = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnColAllign"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnTPColDefined() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnTPColDefined = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnTPColDefined"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnOrgTP() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnOrgTP = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnOrgTP"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnLinkedDocCellID() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnLinkedDocCellID = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnLinkedDocCellID"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnLinkedClick() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnLinkedClick = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnLinkedClick"
        ' hdnLinkedClick is the only hidden field given a starting value; every other hidden field
        ' here starts empty.
        hidden.Value = "N"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnMultiDoc() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnMultiDoc = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        hidden.ID = "hdnMultiDoc"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhndNodeNoList() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hndNodeNoList = hidden
        CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
        ' This ID begins "hnd" where the others begin "hdn", and script or server code has to use
        ' this exact spelling to find it.
        hidden.ID = "hndNodeNoList"
        Return hidden
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlaspnetForm() As HtmlForm
        Dim form As New HtmlForm()
        aspnetForm = form
        ' The ID is fixed as "aspnetForm", so client script can look the form up by that name.
        form.ID = "aspnetForm"
        Dim header As main_controls_header_ascx = __BuildControlPHeader()
        Dim parser As IParserAccessor = form
        ' Each AddParsedSubObject call appends at the next index: header 0, navigation bar 1,
        ' window title 2, time-period label 3, text box 4, the two arrow buttons 5 and 6, filter
        ' div 7, Filter 8, Show All 9, Clear 10, New 11, Delete 12, message label 13, page-list
        ' div 14 and footer 15.
        parser.AddParsedSubObject(header)
        Dim navigation As main_controls_navigationbar_ascx = __BuildControlNavigationbar()
        parser.AddParsedSubObject(navigation)
        Dim windowTitle As Label = __BuildControllblWindowTitle()
        parser.AddParsedSubObject(windowTitle)
        Dim timePeriodLabel As Label = __BuildControllblTimePeriod()
        parser.AddParsedSubObject(timePeriodLabel)
        Dim timePeriodText As TextBox = __BuildControltxtTimePeriod()
        parser.AddParsedSubObject(timePeriodText)
        Dim lessButton As HtmlInputButton = __BuildControlbtnless()
        parser.AddParsedSubObject(lessButton)
        Dim greaterButton As HtmlInputButton = __BuildControlbtngreater()
        parser.AddParsedSubObject(greaterButton)
        Dim filterDiv As HtmlGenericControl = __BuildControldivFilter()
        parser.AddParsedSubObject(filterDiv)
        Dim filterButton As HtmlInputButton = __BuildControlbtnFilter()
        parser.AddParsedSubObject(filterButton)
        Dim showAllButton As HtmlInputButton = __BuildControlbtnShowAll()
        parser.AddParsedSubObject(showAllButton)
        Dim clearButton As HtmlInputSubmit = __BuildControlbtnClear()
        parser.AddParsedSubObject(clearButton)
        ' New and Delete must stay at indices 11 and 12, because those are the indices the render
        ' method writes only inside the UserType check.
        Dim newButton As HtmlInputButton = __BuildControlbtnNew()
        parser.AddParsedSubObject(newButton)
        Dim deleteButton As HtmlInputButton = __BuildControlbtnDelete()
        parser.AddParsedSubObject(deleteButton)
        Dim messageLabel As Label = __BuildControllblmsg()
        parser.AddParsedSubObject(messageLabel)
        Dim pageListDiv As HtmlGenericControl = __BuildControldivPageList()
        parser.AddParsedSubObject(pageListDiv)
        Dim footer As main_controls_footer_ascx = __BuildControlPFooter()
        parser.AddParsedSubObject(footer)
        ' The hidden fields fill indices 16 through 44, from hdnXmlString to hndNodeNoList, which
        ' is 29 fields in this order.
        Dim xmlString As HtmlInputHidden = __BuildControlhdnXmlString()
        parser.AddParsedSubObject(xmlString)
        Dim timePeriod As HtmlInputHidden = __BuildControlhdnTimePeriod()
        parser.AddParsedSubObject(timePeriod)
        Dim currentTPeriod As HtmlInputHidden = __BuildControlhdnCurrentTPeriod()
        parser.AddParsedSubObject(currentTPeriod)
        Dim tableNo As HtmlInputHidden = __BuildControlhdnTableNo()
        parser.AddParsedSubObject(tableNo)
        Dim intEditType As HtmlInputHidden = __BuildControlhdnIntEditType()
        parser.AddParsedSubObject(intEditType)
        Dim tableActive As HtmlInputHidden = __BuildControlhdnTableActive()
        parser.AddParsedSubObject(tableActive)
        Dim columnCount As HtmlInputHidden = __BuildControlhdnColumnCount()
        parser.AddParsedSubObject(columnCount)
        Dim fieldName As HtmlInputHidden = __BuildControlhdnFieldName()
        parser.AddParsedSubObject(fieldName)
        Dim rowCount As HtmlInputHidden = __BuildControlhdnRowCount()
        parser.AddParsedSubObject(rowCount)
        Dim formatList As HtmlInputHidden = __BuildControlhdnFormatList()
        parser.AddParsedSubObject(formatList)
        Dim fieldType As HtmlInputHidden = __BuildControlhdnFieldType()
        parser.AddParsedSubObject(fieldType)
        Dim strEditType As HtmlInputHidden = __BuildControlhdnStrEditType()
        parser.AddParsedSubObject(strEditType)
        Dim fieldTypeList As HtmlInputHidden = __BuildControlhdnFieldTypeList()
        parser.AddParsedSubObject(fieldTypeList)
        Dim curPage As HtmlInputHidden = __BuildControlhdnCurPage()
        parser.AddParsedSubObject(curPage)
        Dim totPage As HtmlInputHidden = __BuildControlhdnTotPage()
        parser.AddParsedSubObject(totPage)
        Dim pageSize As HtmlInputHidden = __BuildControlhdnPageSize()
        parser.AddParsedSubObject(pageSize)
        Dim deleteList As HtmlInputHidden = __BuildControlhdnDeleteList()
        parser.AddParsedSubObject(deleteList)
        Dim lastPageSize As HtmlInputHidden = __BuildControlhdnLastPageSize()
        parser.AddParsedSubObject(lastPageSize)
        Dim filterList As HtmlInputHidden = __BuildControlhdnFilterList()
        parser.AddParsedSubObject(filterList)
        Dim columnList As HtmlInputHidden = __BuildControlhdnColumnList()
        parser.AddParsedSubObject(columnList)
        Dim checkEditable As HtmlInputHidden = __BuildControlhdnCheckEditable()
        parser.AddParsedSubObject(checkEditable)
        Dim intialWidth As HtmlInputHidden = __BuildControlhdnIntialWidth()
        parser.AddParsedSubObject(intialWidth)
        Dim colAllign As HtmlInputHidden = __BuildControlhdnColAllign()
        parser.AddParsedSubObject(colAllign)
        Dim tpColDefined As HtmlInputHidden = __BuildControlhdnTPColDefined()
        parser.AddParsedSubObject(tpColDefined)
        Dim orgTP As HtmlInputHidden = __BuildControlhdnOrgTP()
        parser.AddParsedSubObject(orgTP)
        Dim linkedDocCellID As HtmlInputHidden = __BuildControlhdnLinkedDocCellID()
        parser.AddParsedSubObject(linkedDocCellID)
        Dim linkedClick As HtmlInputHidden = __BuildControlhdnLinkedClick()
        parser.AddParsedSubObject(linkedClick)
        Dim multiDoc As HtmlInputHidden = __BuildControlhdnMultiDoc()
        parser.AddParsedSubObject(multiDoc)
        Dim nodeNoList As HtmlInputHidden = __BuildControlhndNodeNoList()
        parser.AddParsedSubObject(nodeNoList)
        ' The delegate replaces the form's default child-by-child rendering. The form still writes
        ' its own tag, and __RenderaspnetForm writes the contents. Inserting, removing or
        ' reordering any add above shifts the indices it reads and makes it render the wrong
        ' control or throw ArgumentOutOfRangeException.
        form.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderaspnetForm))
        Return form
    End Function

    ''' <summary>
    ''' parameterContainer is aspnetForm, and Controls(0) through Controls(44) follow the order the
    ''' form builder added them. The method writes literal HTML and resource slices around each
    ''' child to lay out the page.
    ''' </summary>
    Private Sub __RenderaspnetForm(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf & "    <div>" & vbCrLf & "    <table style=""width:100%;"">" & vbCrLf & "    <tr>" & vbCrLf & "    <td style=""width:100%;"">" & vbCrLf & "    <!-- For Header Section -->" & vbCrLf & "      <table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""0"">" & vbCrLf & "      " & vbCrLf & "           <tr>" & vbCrLf & "                  " & vbCrLf & "            ")
        ' InStr returns 0 when the text is absent, and it compares case-sensitively by default. Or
        ' evaluates both sides. For "~/DataGridDataEntry/DataSummary.aspx" both calls return 0, so
        ' the "../images/IPTopBg.gif" cell is written.
        If InStr(Me.Page.AppRelativeVirtualPath, "home.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "NodalDisplay.aspx") > 0 Then
            __w.Write(" " & vbCrLf & "                <td style=""background-image:url('./images/IPTopBg.gif');"" valign=""top"">" & vbCrLf & "            ")
        Else
            __w.Write(vbCrLf & "                <td style=""background-image:url('../images/IPTopBg.gif');"" valign=""top"">" & vbCrLf & "            ")
        End If
        ' The header is Controls(0). The resource slice that follows starts at 47754, where the
        ' head's last slice ended.
        parameterContainer.Controls(0).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 47754, 403, True)
        parameterContainer.Controls(1).RenderControl(__w)
        ' The offsets continue end to end: 47754+403=48157, and 48157+1998=50155, which is the
        ' next call's offset.
        Me.WriteUTF8ResourceString(__w, 48157, 1998, True)
        parameterContainer.Controls(2).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 50155, 1233, True)
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write(vbCrLf & "                     ")
        parameterContainer.Controls(4).RenderControl(__w)
        __w.Write(vbCrLf & "                     ")
        parameterContainer.Controls(5).RenderControl(__w)
        __w.Write(" " & vbCrLf & "                     ")
        parameterContainer.Controls(6).RenderControl(__w)
        ' The time-period text box, the two arrow buttons and the filter div (indices 4 to 7) are
        ' written one after another, with the next resource slice starting at 50155+1233=51388.
        Me.WriteUTF8ResourceString(__w, 51388, 710, True)
        parameterContainer.Controls(7).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 52098, 294, True)
        parameterContainer.Controls(8).RenderControl(__w)
        __w.Write(vbCrLf & "                     ")
        parameterContainer.Controls(9).RenderControl(__w)
        __w.Write(vbCrLf & "                     ")
        parameterContainer.Controls(10).RenderControl(__w)
        ' After Clear at index 10, the slice runs from 52392 for 271, so 52392+271=52663 is where
        ' the slice after the message label starts.
        Me.WriteUTF8ResourceString(__w, 52392, 271, True)
        ' Session("UserType") returns an Object, so the comparisons are late bound. A missing
        ' value compares as an empty string and matches neither "A" nor "C", so New and Delete are
        ' left out. Either way both controls stay in the tree, so later indices do not change.
        If Session("UserType") = "A" Or Session("UserType") = "C" Then
            parameterContainer.Controls(11).RenderControl(__w)
            __w.Write(" " & vbCrLf & "                     ")
            parameterContainer.Controls(12).RenderControl(__w)
            __w.Write(vbCrLf & "                      ")
        End If
        ' The message label writes nothing while its Visible is False, so only the resource slice
        ' after it appears.
        parameterContainer.Controls(13).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 52663, 301, True)
        parameterContainer.Controls(14).RenderControl(__w)
        ' This is the last resource slice, running from 52964 to 52964+770=53734. The footer
        ' follows and is the last control inside the layout table.
        Me.WriteUTF8ResourceString(__w, 52964, 770, True)
        parameterContainer.Controls(15).RenderControl(__w)
        ' This closes the layout table, so every hidden field after it is written outside the
        ' table, one per line.
        __w.Write(vbCrLf & "            </td></tr>" & vbCrLf & "          </table> " & vbCrLf & "    </td></tr>" & vbCrLf & "    </table>" & vbCrLf & "      </div>" & vbCrLf & "      " & vbCrLf & "      ")
        parameterContainer.Controls(16).RenderControl(__w)
        __w.Write(vbCrLf & "      ")
        parameterContainer.Controls(17).RenderControl(__w)
        __w.Write(vbCrLf & "      ")
        parameterContainer.Controls(18).RenderControl(__w)
        __w.Write(vbCrLf & "      ")
        parameterContainer.Controls(19).RenderControl(__w)
        __w.Write(vbCrLf & "      ")
        parameterContainer.Controls(20).RenderControl(__w)
        __w.Write(vbCrLf & "      ")
        parameterContainer.Controls(21).RenderControl(__w)
        __w.Write(vbCrLf & "      ")
        parameterContainer.Controls(22).RenderControl(__w)
        __w.Write(vbCrLf & "       ")
        parameterContainer.Controls(23).RenderControl(__w)
        __w.Write(vbCrLf & "       ")
        parameterContainer.Controls(24).RenderControl(__w)
        __w.Write(vbCrLf & "       ")
        parameterContainer.Controls(25).RenderControl(__w)
        __w.Write(vbCrLf & "       ")
        parameterContainer.Controls(26).RenderControl(__w)
        __w.Write(vbCrLf & "       ")
        parameterContainer.Controls(27).RenderControl(__w)
        __w.Write(vbCrLf & "       ")
        parameterContainer.Controls(28).RenderControl(__w)
        __w.Write(vbCrLf & "       ")
        parameterContainer.Controls(29).RenderControl(__w)
        __w.Write(vbCrLf & "       ")
        parameterContainer.Controls(30).RenderControl(__w)
        __w.Write(vbCrLf & "       ")
        parameterContainer.Controls(31).RenderControl(__w)
        __w.Write(vbCrLf & "       ")
        parameterContainer.Controls(32).RenderControl(__w)
        __w.Write(vbCrLf & "       ")
        parameterContainer.Controls(33).RenderControl(__w)
        __w.Write(vbCrLf & "        ")
        parameterContainer.Controls(34).RenderControl(__w)
        __w.Write(vbCrLf & "        ")
        parameterContainer.Controls(35).RenderControl(__w)
        __w.Write(vbCrLf & "        ")
        parameterContainer.Controls(36).RenderControl(__w)
        __w.Write(vbCrLf & "        ")
        parameterContainer.Controls(37).RenderControl(__w)
        __w.Write(vbCrLf & "        ")
        parameterContainer.Controls(38).RenderControl(__w)
        __w.Write(vbCrLf & "        ")
        parameterContainer.Controls(39).RenderControl(__w)
        __w.Write(vbCrLf & "         ")
        parameterContainer.Controls(40).RenderControl(__w)
        __w.Write(vbCrLf & "         ")
        parameterContainer.Controls(41).RenderControl(__w)
        __w.Write(vbCrLf & "         ")
        parameterContainer.Controls(42).RenderControl(__w)
        __w.Write(vbCrLf & "         ")
        parameterContainer.Controls(43).RenderControl(__w)
        __w.Write(vbCrLf & "         ")
        parameterContainer.Controls(44).RenderControl(__w)
        ' Index 44, hndNodeNoList, is the last control written. A control added to the form after
        ' it would never be rendered unless a matching RenderControl call were added here.
        __w.Write(vbCrLf & "         " & vbCrLf & "      " & vbCrLf & "    ")
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As datagriddataentry_datasummary_aspx)
        ' With event validation off, the page does not check posted values or event arguments
        ' against the ones it registered while rendering. It is set before any control is created.
        __ctrl.EnableEventValidation = False
        ' Culture is set before the tree is built, so culture settings chosen there already apply
        ' while controls are created and rendered.
        Me.InitializeCulture()
        Dim head As HtmlHead
        Dim form As HtmlForm
        Dim parser As IParserAccessor = __ctrl
        ' The doctype literal is the page's first child, so it is written before the head.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0 Transitional//EN"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf & vbTab))
        head = __BuildControlHead1()
        parser.AddParsedSubObject(head)
        ' The body's onload runs doOnLoad() in the browser once the page has loaded, after all the
        ' hidden fields and controls below exist in the document.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & "<body onload=""doOnLoad()"">" & vbCrLf & vbTab & vbTab & vbCrLf & vbTab))
        form = __BuildControlaspnetForm()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & "</body>" & vbCrLf & "</html>" & vbCrLf & vbCrLf & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' The resource pointer has to be set before __BuildControlTree runs, because the head
        ' builder reads text from the resource through CreateResourceBasedLiteralControl. The
        ' dependencies are attached only after the tree is built.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' The fixed value is what the page framework reads as this page type's hash code, and it
        ' is the same for every instance.
        Return 1583735811
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' This passes straight through to the base class, which runs the normal page lifecycle,
        ' including FrameworkInitialize and the render delegate set on the form.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
