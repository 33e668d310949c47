' Builds and renders a web page that frames a toolbar between a shared header, navigation bar and
' footer. The toolbar holds a window title, buttons, a time-period text box with two step buttons,
' a data-node drop-down, a checkbox, a grid container and three hidden fields. The constructor
' fills two shared values once: a string resource and a list of file dependencies.
' FrameworkInitialize later attaches both to the instance and calls __BuildControlTree, which
' assembles the head, the body literals and the form from the individual __BuildControl functions.
' At render time __Renderform1 draws the form's children by index, interleaving them with fixed
' markup and slices of the string resource.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Partial Public Class test_webform1_aspx
    Inherits Global.test_WebForm1
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Set to True after the first construction has filled __stringResource and __fileDependencies,
    ''' so later instances skip that block and reuse the shared values.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Shared by every instance; FrameworkInitialize points each page at it, so
    ''' CreateResourceBasedLiteralControl and WriteUTF8ResourceString can read spans of it by offset
    ''' and length.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Holds the wrapped form of the ten paths listed in the constructor; FrameworkInitialize adds
    ''' it to each instance.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        ' __Renderform1 later tests this path with InStr to choose the relative image folder.
        Me.AppRelativeVirtualPath = "~/test/WebForm1.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' An upper bound of 9 gives ten slots, indices 0 through 9, one for each path below;
            ' adding a path requires raising the bound as well.
            Dim dependencies(9) As String
            dependencies(0) = "~/Main Controls/header.ascx"
            dependencies(1) = "~/Main Controls/navigationbar.ascx"
            dependencies(2) = "~/Main Controls/footer.ascx"
            dependencies(3) = "~/Main Controls/header.ascx.vb"
            dependencies(4) = "~/Controls/favourites.ascx"
            dependencies(5) = "~/test/WebForm1.aspx.vb"
            dependencies(6) = "~/Main Controls/navigationbar.ascx.vb"
            dependencies(7) = "~/Main Controls/footer.ascx.vb"
            dependencies(8) = "~/test/WebForm1.aspx"
            dependencies(9) = "~/Controls/favourites.ascx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' Runs on every construction, unlike the guarded block above; Server.ScriptTimeout is
        ' measured in seconds.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            ' Returning False means page events are not hooked to handlers by method name such as
            ' Page_Load; only handlers wired explicitly receive them.
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlTitle
        Dim title As New HtmlTitle()
        Dim parser As IParserAccessor = title
        ' The literal is the title's only child, so the rendered document title is WebForm1.
        parser.AddParsedSubObject(New LiteralControl("WebForm1"))
        Return title
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As HtmlLink
        Dim link As New HtmlLink()
        ' HtmlLink exposes only Href as a property, so rel and type are set as raw attributes and
        ' written exactly as given.
        CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        ' The path is relative to the page's folder ~/test/, so it reaches the includes folder one
        ' level up.
        link.Href = "../includes/style.css"
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As HtmlLink
        Dim link As New HtmlLink()
        ' Together with the link built in __BuildControl__control6, this gives two links to the
        ' same image under different rel values.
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
        ' Going up and back into test, this points at a stylesheet in the same folder as the page.
        link.Href = "../test/dhtmlXGrid.css"
        Return link
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlHead
        Dim pageHead As New HtmlHead("head")
        Dim title As HtmlTitle = __BuildControl__control3()
        Dim parser As IParserAccessor = pageHead
        parser.AddParsedSubObject(title)
        Dim styleLink As HtmlLink = __BuildControl__control4()
        parser.AddParsedSubObject(styleLink)
        Dim iconLink As HtmlLink = __BuildControl__control5()
        parser.AddParsedSubObject(iconLink)
        Dim shortcutLink As HtmlLink = __BuildControl__control6()
        parser.AddParsedSubObject(shortcutLink)
        ' Head children render in the order they are added, so these two script tags come after
        ' the icon links and before the grid stylesheet.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "  " & vbCrLf & "         <script language=""javascript"" type=""text/javascript"" src=""../JavaScripts/Lanmetec.js""></script>" & vbCrLf & "         <script language=""javascript"" type=""text/javascript"" src=""../JavaScripts/LanmetecNodal.js""></script>" & vbCrLf & "         " & vbCrLf & "         " & vbTab))
        Dim gridLink As HtmlLink = __BuildControl__control7()
        parser.AddParsedSubObject(gridLink)
        ' Emits the resource span from offset 0 with length 1955. __Renderform1 starts its first
        ' span at 1955, so the spans follow one another without gap or overlap.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 1955, True))
        Return pageHead
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPHeader() As main_controls_header_ascx
        Dim header As New main_controls_header_ascx()
        ' Storing the new control in its page member before configuring it lets page code reach it
        ' by name; each builder below does the same.
        PHeader = header
        ' Ties the user control to this page before its ID is set and before it joins the form.
        header.InitializeAsUserControl(Me.Page)
        header.ID = "PHeader"
        Return header
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlNavigationbar() As main_controls_navigationbar_ascx
        Dim navBar As New main_controls_navigationbar_ascx()
        Navigationbar = navBar
        navBar.InitializeAsUserControl(Me.Page)
        navBar.ID = "Navigationbar"
        Return navBar
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblWindowTitle() As Label
        Dim label As New Label()
        lblWindowTitle = label
        ' The skin is applied before any other property is set, so values set explicitly
        ' afterwards override skin values for the same property.
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblWindowTitle"
        ' The label spans the full width of its container.
        label.Width = New Unit(100.0R, UnitType.Percentage)
        label.Text = "Companies to Target"
        label.ForeColor = System.Drawing.Color.Black
        Return label
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnSheetView() As Button
        Dim button As New Button()
        btnSheetView = button
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btnSheetView"
        button.CssClass = "gButton"
        button.Text = "Sheet View"
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblTimePeriod() As Label
        Dim label As New Label()
        lblTimePeriod = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblTimePeriod"
        label.Text = "Time Period : "
        label.CssClass = "gText"
        Return label
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtTimePeriod() As TextBox
        Dim textBox As New TextBox()
        txtTimePeriod = textBox
        textBox.ApplyStyleSheetSkin(Me)
        textBox.ID = "txtTimePeriod"
        textBox.CssClass = "gTextField"
        ' Set as a raw style attribute, so the 50px width is written inline in the rendered tag.
        CType(textBox, IAttributeAccessor).SetAttribute("style", "width:50px")
        Return textBox
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnless() As HtmlInputButton
        Dim button As New HtmlInputButton()
        btnless = button
        ' With type button the element does not submit the form; a click runs only its onclick
        ' script, unlike the server Button controls.
        CType(button, IAttributeAccessor).SetAttribute("type", "button")
        button.ID = "btnless"
        button.Name = "btnless"
        button.Value = "<"
        CType(button, IAttributeAccessor).SetAttribute("class", "gButton")
        CType(button, IAttributeAccessor).SetAttribute("style", "height:17px;")
        ' The handler is a client-side function called by name; it runs in the browser and does
        ' not post back.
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
    Private Function __BuildControllblDataNode() As Label
        Dim label As New Label()
        lblDataNode = label
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblDataNode"
        label.Text = "Data Node :"
        label.CssClass = "gText"
        Return label
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldrpDataNode() As DropDownList
        Dim dropDown As New DropDownList()
        drpDataNode = dropDown
        dropDown.ApplyStyleSheetSkin(Me)
        dropDown.ID = "drpDataNode"
        dropDown.CssClass = "gDropDownList"
        Return dropDown
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlchkCInclude() As CheckBox
        Dim checkBox As New CheckBox()
        chkCInclude = checkBox
        checkBox.ApplyStyleSheetSkin(Me)
        checkBox.ID = "chkCInclude"
        checkBox.CssClass = "g"
        Return checkBox
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlgridbox() As HtmlGenericControl
        Dim box As New HtmlGenericControl("div")
        gridbox = box
        box.ID = "gridbox"
        ' The div is a container with an ID, given a fixed height through its style attribute.
        CType(box, IAttributeAccessor).SetAttribute("style", "height:250")
        Return box
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnDownload() As Button
        Dim button As New Button()
        btnDownload = button
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btnDownload"
        button.CssClass = "gButton"
        button.Text = "Download"
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnSave() As Button
        Dim button As New Button()
        btnSave = button
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btnSave"
        button.CssClass = "gButton"
        button.Text = "Save"
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnCancel() As Button
        Dim button As New Button()
        btnCancel = button
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btnCancel"
        button.CssClass = "gButton"
        button.Text = "Cancel"
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPFooter() As main_controls_footer_ascx
        Dim footer As New main_controls_footer_ascx()
        PFooter = footer
        footer.InitializeAsUserControl(Me.Page)
        footer.ID = "PFooter"
        Return footer
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnXmlString() As HtmlInputHidden
        Dim hidden As New HtmlInputHidden()
        hdnXmlString = hidden
        ' The values of the three hidden fields travel with each form post and can be read by
        ' server code after a postback.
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
    Private Function __BuildControlform1() As HtmlForm
        Dim form As New HtmlForm()
        form1 = form
        form.ID = "form1"
        ' The order of these AddParsedSubObject calls fixes each child's index in Controls, and
        ' __Renderform1 renders by index. The header is 0, the navigation bar 1, the window title
        ' 2, the sheet-view button 3 and the drop-down 9. The grid div is 11, Cancel 14, the
        ' footer 15 and the hidden fields 16 to 18. Inserting or moving a control here shifts
        ' every later index and misaligns it with the markup.
        Dim header As main_controls_header_ascx = __BuildControlPHeader()
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(header)
        Dim navBar As main_controls_navigationbar_ascx = __BuildControlNavigationbar()
        parser.AddParsedSubObject(navBar)
        Dim windowTitle As Label = __BuildControllblWindowTitle()
        parser.AddParsedSubObject(windowTitle)
        Dim sheetViewButton As Button = __BuildControlbtnSheetView()
        parser.AddParsedSubObject(sheetViewButton)
        Dim timePeriodLabel As Label = __BuildControllblTimePeriod()
        parser.AddParsedSubObject(timePeriodLabel)
        Dim timePeriodBox As TextBox = __BuildControltxtTimePeriod()
        parser.AddParsedSubObject(timePeriodBox)
        Dim lessButton As HtmlInputButton = __BuildControlbtnless()
        parser.AddParsedSubObject(lessButton)
        Dim greaterButton As HtmlInputButton = __BuildControlbtngreater()
        parser.AddParsedSubObject(greaterButton)
        Dim dataNodeLabel As Label = __BuildControllblDataNode()
        parser.AddParsedSubObject(dataNodeLabel)
        Dim dataNodeList As DropDownList = __BuildControldrpDataNode()
        parser.AddParsedSubObject(dataNodeList)
        Dim includeBox As CheckBox = __BuildControlchkCInclude()
        parser.AddParsedSubObject(includeBox)
        Dim gridDiv As HtmlGenericControl = __BuildControlgridbox()
        parser.AddParsedSubObject(gridDiv)
        Dim downloadButton As Button = __BuildControlbtnDownload()
        parser.AddParsedSubObject(downloadButton)
        Dim saveButton As Button = __BuildControlbtnSave()
        parser.AddParsedSubObject(saveButton)
        Dim cancelButton As Button = __BuildControlbtnCancel()
        parser.AddParsedSubObject(cancelButton)
        Dim footer As main_controls_footer_ascx = __BuildControlPFooter()
        parser.AddParsedSubObject(footer)
        Dim xmlStringField As HtmlInputHidden = __BuildControlhdnXmlString()
        parser.AddParsedSubObject(xmlStringField)
        Dim timePeriodField As HtmlInputHidden = __BuildControlhdnTimePeriod()
        parser.AddParsedSubObject(timePeriodField)
        Dim currentPeriodField As HtmlInputHidden = __BuildControlhdnCurrentTPeriod()
        parser.AddParsedSubObject(currentPeriodField)
        ' With a render delegate set, the form draws its children through __Renderform1 instead of
        ' its default rendering, so fixed markup can sit between children without being stored as
        ' extra child controls.
        form.SetRenderMethodDelegate(New RenderMethod(AddressOf __Renderform1))
        Return form
    End Function

    ''' <summary>
    ''' parameterContainer is the form, so Controls(n) is the nth child added in
    ''' __BuildControlform1.
    ''' </summary>
    Private Sub __Renderform1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf & "    <div>" & vbCrLf & "    <table style=""width:100%;"">" & vbCrLf & "    <tr>" & vbCrLf & "    <td style=""width:100%;"">" & vbCrLf & "    <!-- For Header Section -->" & vbCrLf & "      <table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""0"">" & vbCrLf & "      " & vbCrLf & "           <tr>" & vbCrLf & "                  " & vbCrLf & "            ")
        ' InStr returns a 1-based position, or 0 when the text is absent. For this page's path
        ' ~/test/WebForm1.aspx both calls give 0, so the Else branch writes ../images/IPTopBg.gif.
        ' A path containing home.aspx would get ./images instead. Or evaluates both InStr calls
        ' even when the first already matches.
        If InStr(Me.Page.AppRelativeVirtualPath, "home.aspx") > 0 Or InStr(Me.Page.AppRelativeVirtualPath, "NodalDisplay.aspx") > 0 Then
            __w.Write(" " & vbCrLf & "                <td style=""background-image:url('./images/IPTopBg.gif');"" valign=""top"">" & vbCrLf & "            ")
        Else
            __w.Write(vbCrLf & "                <td style=""background-image:url('../images/IPTopBg.gif');"" valign=""top"">" & vbCrLf & "            ")
        End If
        ' The alternate cell is written inside an HTML comment, so the browser receives it but
        ' does not display it.
        __w.Write(vbCrLf & "         <!--" & vbCrLf & "            <td style=""background-image:url('./images/IPTopBg.gif');"" valign=""top"">" & vbCrLf & "           -->" & vbCrLf & "               ")
        parameterContainer.Controls(0).RenderControl(__w)
        ' Each span starts where the previous one ended: 1955+381 gives 2336, 2336+1981 gives
        ' 4317, 4317+698 gives 5015, 5015+310 gives 5325, and the last span ends at 5325+469,
        ' which is 5794.
        Me.WriteUTF8ResourceString(__w, 1955, 381, True)
        parameterContainer.Controls(1).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 2336, 1981, True)
        parameterContainer.Controls(2).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 4317, 698, True)
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write(vbCrLf & "                     &nbsp;&nbsp; ")
        parameterContainer.Controls(4).RenderControl(__w)
        __w.Write(vbCrLf & "                     ")
        parameterContainer.Controls(5).RenderControl(__w)
        __w.Write(vbCrLf & "                     ")
        parameterContainer.Controls(6).RenderControl(__w)
        __w.Write(" " & vbCrLf & "                     ")
        parameterContainer.Controls(7).RenderControl(__w)
        __w.Write(vbCrLf & "                      &nbsp;&nbsp;")
        parameterContainer.Controls(8).RenderControl(__w)
        __w.Write(vbCrLf & "                      &nbsp;")
        parameterContainer.Controls(9).RenderControl(__w)
        __w.Write(vbCrLf & "                       &nbsp;")
        parameterContainer.Controls(10).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 5015, 310, True)
        parameterContainer.Controls(11).RenderControl(__w)
        ' Closes the toolbar row and opens a centered second row with a colored background, which
        ' holds Download, Save and Cancel.
        __w.Write(vbCrLf & "                    " & vbCrLf & "                </td>" & vbCrLf & "             </tr>" & vbCrLf & "               " & vbCrLf & "               <tr>                      " & vbCrLf & "                 <td align=""center""  style=""height: 30px;background-color:#EDE6D5;"" >" & vbCrLf & "                  ")
        parameterContainer.Controls(12).RenderControl(__w)
        __w.Write("&nbsp;&nbsp;&nbsp;&nbsp;" & vbCrLf & "                  ")
        parameterContainer.Controls(13).RenderControl(__w)
        __w.Write("&nbsp;&nbsp;&nbsp;&nbsp;" & vbCrLf & "                  ")
        parameterContainer.Controls(14).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 5325, 469, True)
        ' The footer is rendered inside the layout table, before the closing tags below.
        parameterContainer.Controls(15).RenderControl(__w)
        ' The hidden fields 16 to 18 render after the layout table closes but still inside the
        ' form, so they are posted with it.
        __w.Write(vbCrLf & "            </td></tr>" & vbCrLf & "          </table> " & vbCrLf & "    </td></tr>" & vbCrLf & "    </table>" & vbCrLf & "      </div>" & vbCrLf & "      ")
        parameterContainer.Controls(16).RenderControl(__w)
        __w.Write(vbCrLf & "      ")
        parameterContainer.Controls(17).RenderControl(__w)
        __w.Write(vbCrLf & "      ")
        parameterContainer.Controls(18).RenderControl(__w)
        __w.Write(vbCrLf & "    ")
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As test_webform1_aspx)
        ' With event validation off, postback and callback arguments are not checked against the
        ' values registered during rendering.
        __ctrl.EnableEventValidation = False
        ' Culture is set before any control is built, so anything formatted while the tree is
        ' assembled uses it.
        InitializeCulture()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0 Transitional//EN"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf & vbTab))
        Dim pageHead As HtmlHead = __BuildControl__control2()
        parser.AddParsedSubObject(pageHead)
        ' The body calls the client-side function doOnLoad once the document has loaded; the form
        ' is placed between this literal and the closing tags.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & "<body onload=""doOnLoad()"">" & vbCrLf & vbTab & vbTab & vbCrLf & vbTab))
        Dim form As HtmlForm = __BuildControlform1()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Relies on the constructor having filled __stringResource; offset 0 means every span is
        ' counted from the start of the resource.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' Attaches the ten shared dependency paths to this instance.
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Marks the request collections for validation, which applies when they are next read
        ' rather than at this call.
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns a fixed integer, the same for every instance of this page type.
        Return 203768103
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Passes the request straight to the base Page handling without adding any steps.
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
