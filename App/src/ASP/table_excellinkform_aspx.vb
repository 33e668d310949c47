' Builds the server-side control tree for the Excel data link properties page: a head with title
' and stylesheet, then a form with a one-item horizontal menu and a main panel holding the
' connection options and the OK, Cancel and Help buttons. The constructor loads the shared string
' resource and file dependencies once; FrameworkInitialize then points the page at that resource
' and calls __BuildControlTree, which calls each builder in the order its output appears in the
' HTML. Each builder creates a control, stores it in the matching field of Table_ExcelLinkForm,
' sets its attributes and returns it for the caller to add to its parent. Behaviour on the page is
' mostly left to client script named in onclick attributes.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Page class for ~/Table/ExcelLinkForm.aspx that inherits the code-behind Table_ExcelLinkForm,
    ''' so the fields it assigns (Head1, MenuLinkForms, drpRange, btnOK and the others) are the ones
    ''' the code-behind reads.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class table_excellinkform_aspx
        Inherits Global.Table_ExcelLinkForm

        ''' <summary>
        ''' Shared by every instance of the page: the first constructed instance fills these three
        ''' fields and sets __initialized, and later instances reuse them instead of reading the
        ''' resource and dependency list again.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Table/ExcelLinkForm.aspx"
            ' Runs only for the first instance; the resource pointer and dependency list are kept
            ' in the shared fields above for the life of the type.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' Dim dependencies(1) gives two slots, indexes 0 and 1, one for the markup file
                ' and one for its code-behind file.
                Dim dependencies(1) As String
                dependencies(0) = "~/Table/ExcelLinkForm.aspx"
                dependencies(1) = "~/Table/ExcelLinkForm.aspx.vb"
                ' The wrapped list is later passed to AddWrappedFileDependencies in
                ' FrameworkInitialize for each request.
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30000000 allows a single request to run for many
            ' months before ASP.NET ends it; this runs on every construction, not only the first.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers are not wired up by name (Page_Load and similar), so any
        ''' handler in the code-behind must be attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlTitle
            ' The title text is added as a parsed child literal, which HtmlTitle renders as the
            ' text between its tags.
            Dim ctrl As New HtmlTitle()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl("Data Link Properties - Excel Plan"))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "../includes/style.css"
            ' rel is set through IAttributeAccessor because it is written out as a plain
            ' attribute; Href is the typed property.
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "Stylesheet")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlHead1() As HtmlHead
            ' Passing "head" as the tag name makes the control render a head element; it is also
            ' stored in Head1 before its children are added.
            Dim ctrl As New HtmlHead("head")
            Head1 = ctrl
            ctrl.ID = "Head1"
            ' Children are added in the order title, then stylesheet link, which is the order they
            ' render inside the head element.
            Dim title As HtmlTitle = __BuildControl__control2()
            Dim link As HtmlLink
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            link = __BuildControl__control3()
            parser.AddParsedSubObject(link)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal ctrl As MenuItemStyle)
            ctrl.CssClass = "tabItem"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(ByVal ctrl As SubMenuStyle)
            ctrl.CssClass = "tab"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As MenuItem
            Dim item As New MenuItem()
            item.Text = "Connection"
            ' NavigateUrl of "#" makes the item render as a link to the current page's anchor, so
            ' selecting it does not post back.
            item.NavigateUrl = "#"
            Return item
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(ByVal ctrl As MenuItemCollection)
            Dim item As MenuItem = __BuildControl__control7()
            ctrl.Add(item)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlMenuLinkForms() As Menu
            Dim ctrl As New Menu()
            MenuLinkForms = ctrl
            ' The stylesheet skin is applied before the explicit property settings below, so
            ' values set here override any skin values for the same properties.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "MenuLinkForms"
            ctrl.DynamicHorizontalOffset = 0
            ctrl.Orientation = Orientation.Horizontal
            ' The helper methods are handed the menu's own style objects and item collection, so
            ' they must run after the menu exists and before it is returned.
            __BuildControl__control4(ctrl.StaticMenuItemStyle)
            __BuildControl__control5(ctrl.StaticMenuStyle)
            __BuildControl__control6(ctrl.Items)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlradImportedDocument() As HtmlInputRadioButton
            Dim ctrl As New HtmlInputRadioButton()
            radImportedDocument = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "radio")
            ' This radio starts checked; it shares the Name DocGroup with radExternalProjectPlan,
            ' so the browser allows only one of the two to be selected.
            ctrl.Checked = True
            ctrl.Name = "DocGroup"
            ctrl.ID = "radImportedDocument"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gBoldBlackText")
            ' Clicking either radio calls the client function EnableOptions, defined outside this
            ' class in page script.
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "JavaScript:EnableOptions();")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpImportedDocument() As DropDownList
            Dim ctrl As New DropDownList()
            drpImportedDocument = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "drpImportedDocument"
            ctrl.CssClass = "gText"
            ' 238.0R is a Double literal; Unit with UnitType.Pixel renders as a CSS width of
            ' 238px.
            ctrl.Width = New Unit(238.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlradExternalProjectPlan() As HtmlInputRadioButton
            Dim ctrl As New HtmlInputRadioButton()
            radExternalProjectPlan = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "radio")
            ctrl.Name = "DocGroup"
            ctrl.ID = "radExternalProjectPlan"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gBoldBlackText")
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "JavaScript:EnableOptions();")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldrpRange() As HtmlSelect
            Dim ctrl As New HtmlSelect()
            drpRange = ctrl
            ctrl.ID = "drpRange"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gText")
            ' Width is set through a raw style attribute, unlike drpImportedDocument which uses
            ' the typed Width property.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 166px")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlButton1() As HtmlInputButton
            Dim ctrl As New HtmlInputButton()
            Button1 = ctrl
            ctrl.ID = "Button1"
            ctrl.Name = "ctl02"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ' Clicking this button calls the client function SetRangeOnOptions; its type is
            ' button, so it does not submit the form.
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:SetRangeOnOptions();")
            ' The style string keeps the line breaks and indentation of the markup it was written
            ' from; browsers treat them as whitespace inside the style attribute.
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "border-right: 1px solid;" & vbCrLf & "                                background-position: center center; border-top: 1px solid; background-image: url(../images/Refresh.ico);" & vbCrLf & "                                border-left: 1px solid; width: 22px; border-bottom: 1px solid; background-repeat: no-repeat;" & vbCrLf & "                                background-color: skyblue")
            CType(ctrl, IAttributeAccessor).SetAttribute("title", "Click to show/refresh range list.")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnTestConnection() As HtmlInputButton
            Dim ctrl As New HtmlInputButton()
            btnTestConnection = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnTestConnection"
            ' Visible False keeps this button out of the rendered output entirely, so Disabled and
            ' the onclick handler only take effect if server code later makes it visible.
            ctrl.Visible = False
            ctrl.Disabled = True
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:TestConnection('undefined');")
            ctrl.Value = "Test Connection"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "background-position: left center; background-image: url(../images/GreenLight.ico);" & vbCrLf & "                                background-repeat: no-repeat")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlConnectionPanel() As HtmlGenericControl
            ' Renders as a div with the fixed 350 by 300 pixel box given in the style below.
            Dim ctrl As New HtmlGenericControl("div")
            ConnectionPanel = ctrl
            ctrl.ID = "ConnectionPanel"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "border-style: outset; margin-left: 10px; margin-top: 10px;" & vbCrLf & "                border-width: 1px; border-color: Gray; height: 300px; width: 350px;")
            Dim importedRadio As HtmlInputRadioButton
            Dim importedList As DropDownList
            Dim externalRadio As HtmlInputRadioButton
            Dim rangeSelect As HtmlSelect
            Dim refreshButton, testButton As HtmlInputButton
            Dim parser As IParserAccessor = ctrl
            ' Text is drawn from the page's string resource by offset and length; the chunks used
            ' here follow one another, since 0 plus 502 is 502, 502 plus 650 is 1152, and 1152
            ' plus 1450 is 2602, where the page-level chunk begins.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 502, True))
            importedRadio = __BuildControlradImportedDocument()
            parser.AddParsedSubObject(importedRadio)
            ' The plain literals carry only fragments of the surrounding table markup, closing
            ' cells and rows opened in the resource text, so any edit to them must keep the tags
            ' balanced with those chunks.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <span class=""gBoldBlackText"">Use imported document:</span></td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td>" & vbCrLf & "                            "))
            importedList = __BuildControldrpImportedDocument()
            parser.AddParsedSubObject(importedList)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td>" & vbCrLf & "                            "))
            externalRadio = __BuildControlradExternalProjectPlan()
            parser.AddParsedSubObject(externalRadio)
            ' Order of the AddParsedSubObject calls is the order of output, so moving a control
            ' changes where it appears inside the table.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(502, 650, True))
            rangeSelect = __BuildControldrpRange()
            parser.AddParsedSubObject(rangeSelect)
            parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                             "))
            refreshButton = __BuildControlButton1()
            parser.AddParsedSubObject(refreshButton)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1152, 1450, True))
            testButton = __BuildControlbtnTestConnection()
            parser.AddParsedSubObject(testButton)
            ' These refresh inputs are plain HTML rather than server controls and have id
            ' attributes but no name attributes, so a form post does not carry their values; the
            ' default interval is 60 and the refresh type options use the values 0 to 3.
            parser.AddParsedSubObject(New LiteralControl("<p class=""gBoldBlackText"">Refresh every <input type=""text"" id=""txtRefreshTime"" class=""gText"" style=""width:40px"" value=""60"" /> minutes by <select id=""drpRefreshType"" class=""gText""><option value=""0"">Overwrite</option><option value=""1"">New rows</option><option value=""2"">Merge</option><option value=""3"">Merge, new day table</option></select></p>"))
            ' Closes the table that the resource text opened for this panel.
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                    </tr>" & vbCrLf & "                </table>" & vbCrLf & "            "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnOK() As HtmlInputButton
            Dim ctrl As New HtmlInputButton()
            btnOK = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnOK"
            ctrl.Value = "OK"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            ' The OK button runs the client function fillInfo instead of submitting the form,
            ' since its type is button.
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:fillInfo();")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 60px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnCancel() As HtmlInputButton
            Dim ctrl As New HtmlInputButton()
            btnCancel = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnCancel"
            ctrl.Value = "Cancel"
            ' Cancel closes the browser window from script without contacting the server.
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:window.close();")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 60px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnHelp() As HtmlInputButton
            Dim ctrl As New HtmlInputButton()
            btnHelp = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btnHelp"
            ctrl.Value = "Help"
            ' Help runs the client function Show_Help.
            CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:Show_Help();")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 60px;")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlMainPanel() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            MainPanel = ctrl
            ctrl.ID = "MainPanel"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "background-color: #F0F0F0; height: 350px; width: 380px;" & vbCrLf & "            border-style: ridge; border-width: 1px; border-color: Gray;")
            Dim connectionDiv As HtmlGenericControl
            Dim okButton, cancelButton, helpButton As HtmlInputButton
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            ' The connection panel is built and nested first, before the button row, so it renders
            ' above the OK, Cancel and Help buttons.
            connectionDiv = __BuildControlConnectionPanel()
            parser.AddParsedSubObject(connectionDiv)
            ' The button row is plain markup; only the three buttons inside its cells are server
            ' controls.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div id=""PanelButton"">" & vbCrLf & "                <table style=""width: 100%"">" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td style=""width: 60%"">" & vbCrLf & "                        </td>" & vbCrLf & "                        <td>" & vbCrLf & "                            "))
            okButton = __BuildControlbtnOK()
            parser.AddParsedSubObject(okButton)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                        <td>" & vbCrLf & "                            "))
            cancelButton = __BuildControlbtnCancel()
            parser.AddParsedSubObject(cancelButton)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                        <td>" & vbCrLf & "                            "))
            helpButton = __BuildControlbtnHelp()
            parser.AddParsedSubObject(helpButton)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                    </tr>" & vbCrLf & "                </table>" & vbCrLf & "                <div>" & vbCrLf & "                </div>" & vbCrLf & "            </div>" & vbCrLf & "        "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim ctrl As New HtmlForm()
            ' Stored in form1 before children are added, matching the other builders, so the field
            ' is set even while the children are being built.
            form1 = ctrl
            ctrl.ID = "form1"
            Dim menu As Menu
            Dim panel As HtmlGenericControl
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            menu = __BuildControlMenuLinkForms()
            parser.AddParsedSubObject(menu)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            ' Menu first, then the main panel, which fixes their vertical order on the page.
            panel = __BuildControlMainPanel()
            parser.AddParsedSubObject(panel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal page As table_excellinkform_aspx)
            ' Event validation is turned off for this page before any control is built.
            page.EnableEventValidation = False
            ' Culture is initialised before the controls are created and configured.
            InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = page
            ' Writes the XHTML 1.0 Transitional doctype and the opening html element ahead of the
            ' head.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            head = __BuildControlHead1()
            parser.AddParsedSubObject(head)
            ' The largest resource chunk, 28196 characters starting at offset 2602, sits between
            ' the head and the form.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2602, 28196, True))
            ' Loads the external script that holds client functions the page calls.
            parser.AddParsedSubObject(New LiteralControl("<script type=""text/javascript"" src=""../JavaScripts/Lanmetec.js""></script>"))
            form = __BuildControlform1()
            ' After the form, a final literal calls LanmetecStoredLink and closes the body and
            ' html elements, so it must stay the last child added.
            parser.AddParsedSubObject(form)
            ' The script block starts the refresh boxes from the table definition's (Lanmetec.js).
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <script language=""javascript"" type=""text/javascript"" >" & vbCrLf & "    LanmetecStoredLink();" & vbCrLf & "    </script>" & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer must be set before __BuildControlTree, because
            ' CreateResourceBasedLiteralControl reads its text from this pointer.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Registers the markup and code-behind files collected in the constructor as
            ' dependencies of the response.
            AddWrappedFileDependencies(__fileDependencies)
            ' ValidateInput marks the request collections so that request validation runs when
            ' they are first read.
            Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed value returned as this page type's hash, which the page framework uses to
            ' tie saved view state to this page type.
            Return -1045076060
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Adds nothing of its own and hands the request straight to the base page processing.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
