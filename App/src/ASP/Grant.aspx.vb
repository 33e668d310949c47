' Builds the Grant page's control tree and form on each request. The constructor records the
' page's virtual path. The first instance also loads the shared string resource and the list of
' dependent files. FrameworkInitialize points the page at that resource, builds the control tree,
' attaches the file dependencies and turns on request validation. The tree places everything into
' the master page's ContentPlaceHolder1 through __BuildControlContentID, which adds literal HTML
' (inline strings and offset/length slices of the resource) and the form's controls in render
' order. Each builder stores its control in the matching Common_Grant field, so the base class can
' read and set it.
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' Page class for ~/Common/Grant.aspx; implementing IRequiresSessionState gives each request
    ''' read and write access to session state, and the three shared fields below are filled once
    ''' and reused by every later instance.
    ''' </summary>
    <CompilerGlobalScope()>
    Public Class common_grant_aspx
        Inherits Global.Common_Grant
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Guards the one-time setup in the constructor; it is set only after both other shared
        ''' fields are filled.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' String resource holding the large static HTML blocks; every instance's
        ''' FrameworkInitialize points at this one object rather than reading it again.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Dependency list wrapped once in the constructor and attached to each request in
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Sets the page's application-relative path, against which relative paths such as the
            ' master page file in __BuildControlTree are resolved.
            Me.AppRelativeVirtualPath = "~/Common/Grant.aspx"
            ' Only the first instance enters this block; later instances reuse the shared resource
            ' and dependency list.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' An upper bound of 35 gives 36 slots, indexes 0 to 35; adding a file means
                ' raising the bound as well as assigning the new index.
                Dim dependencies(35) As String
                ' The list names the page itself, the master page and every user control, each as
                ' both markup and code file.
                dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
                dependencies(1) = "~/Controls/Metrics.ascx"
                dependencies(2) = "~/Main Controls/NodalDisplayArea.ascx"
                dependencies(3) = "~/Nodal Display/MyData.ascx.vb"
                dependencies(4) = "~/Main Controls/header.ascx.vb"
                dependencies(5) = "~/Main Controls/DocumentArea.ascx.vb"
                dependencies(6) = "~/Controls/MyData.ascx.vb"
                dependencies(7) = "~/Controls/Documents.ascx"
                dependencies(8) = "~/Main Controls/footer.ascx"
                dependencies(9) = "~/Controls/Nodes.ascx.vb"
                dependencies(10) = "~/Nodal Display/MyData.ascx"
                dependencies(11) = "~/Main Controls/NodalDisplayArea.ascx.vb"
                dependencies(12) = "~/Common/Grant.aspx.vb"
                dependencies(13) = "~/Controls/Documents.ascx.vb"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(18) = "~/Nodal Display/Metrics.ascx"
                dependencies(19) = "~/Controls/Alerts.ascx.vb"
                dependencies(20) = "~/Controls/favourites.ascx"
                dependencies(21) = "~/Controls/Alerts.ascx"
                dependencies(22) = "~/Common/Grant.aspx"
                dependencies(23) = "~/Controls/MyData.ascx"
                dependencies(24) = "~/Main Controls/navigationbar.ascx"
                dependencies(25) = "~/Nodal Display/Nodes.ascx"
                dependencies(26) = "~/Main Controls/DocumentArea.ascx"
                dependencies(27) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(28) = "~/Main Controls/header.ascx"
                dependencies(29) = "~/MasterPage/MasterPage.master.vb"
                dependencies(30) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(31) = "~/MasterPage/MasterPage.master"
                dependencies(32) = "~/Main Controls/footer.ascx.vb"
                dependencies(33) = "~/Controls/Nodes.ascx"
                dependencies(34) = "~/Controls/Metrics.ascx.vb"
                dependencies(35) = "~/Nodal Display/Documents.ascx"
                ' Wrapped here once so each request can attach the same set without rebuilding the
                ' 36 strings.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Set only after both shared fields are assigned, so a later instance never skips
                ' setup and finds them empty.
                __initialized = True
            End If
            ' Sits outside the one-time block, so every instance sets it; Server.ScriptTimeout is
            ' measured in seconds.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops the framework from wiring Page_Load-style handlers by name, so
        ''' page and control events reach handlers only when they are attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Builds the ddlpop hidden input; the nine hidden-input builders below all follow this
        ''' pattern, differing only in field and ID.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlddlpop() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            ' Storing the control in the base class field is what lets Common_Grant read the value
            ' the browser posts back for this input.
            ddlpop = ctrl
            ' Ties the control to this page so URLs and resources it resolves use the page's
            ' context.
            ctrl.TemplateControl = Me
            ' Carries the markup's type attribute onto the rendered input.
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ' The ID is also the posted form key, so renaming it breaks both client script lookups
            ' and server reads of the posted value.
            ctrl.ID = "ddlpop"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlpopucode() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            ddlpopucode = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "ddlpopucode"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtuid() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            txtuid = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "txtuid"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtgref() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            txtgref = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "txtgref"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxttype() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            txttype = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "txttype"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldrplevel() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            drplevel = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "drplevel"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldrpflow() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            drpflow = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "drpflow"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtgset() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            txtgset = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "txtgset"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlpopDeptt() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            ddlpopDeptt = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "ddlpopDeptt"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlpopucodeDeptt() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            ddlpopucodeDeptt = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "ddlpopucodeDeptt"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblTitle() As Label
            Dim ctrl As New Label()
            lblTitle = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblTitle"
            ' Starts empty; any title text must be supplied at run time.
            ctrl.Text = ""
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblWindowTitle() As Label
            Dim ctrl As New Label()
            lblWindowTitle = ctrl
            ctrl.TemplateControl = Me
            ' Applied before the explicit properties below, so values set here override anything
            ' the stylesheet theme's skin supplies.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblWindowTitle"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 100%")
            ' An explicit color, set after the skin, so the window title renders black whatever
            ' the theme says.
            ctrl.ForeColor = System.Drawing.Color.Black
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblError() As Label
            Dim ctrl As New Label()
            lblError = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblError"
            ctrl.Text = ""
            ' Hidden by default; an invisible control renders no HTML at all, so an error message
            ' appears only after Visible is set to True.
            ctrl.Visible = False
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblGrantSetOn() As Label
            Dim ctrl As New Label()
            lblGrantSetOn = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.CssClass = "gTextField"
            ctrl.ID = "lblGrantSetOn"
            ' A one-pixel border plus the width style makes this read-only value look like a boxed
            ' field.
            ctrl.BorderWidth = New Unit(1.0, UnitType.Pixel)
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 150px")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblDescription() As Label
            Dim ctrl As New Label()
            lblDescription = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.CssClass = "gTextField"
            ctrl.BorderWidth = New Unit(1.0, UnitType.Pixel)
            ctrl.ID = "lblDescription"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 250px")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllblColumnSetting() As Label
            Dim ctrl As New Label()
            lblColumnSetting = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblColumnSetting"
            ' ChrW(160) is a non-breaking space, so the padding around "User List:" survives HTML
            ' whitespace collapsing.
            ctrl.Text = " " & ChrW(160) & " User List: " & ChrW(160) & " "
            ' Absolute positioning with a -10px top margin lifts the caption 10 pixels, and the
            ' white background covers whatever lies under it.
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "position: absolute; margin-top: -10px; background-color: White")
            ctrl.CssClass = "gNormalText"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlMMGrantGrid1() As ZenleVan.MMGrantGrid
            Dim ctrl As New ZenleVan.MMGrantGrid()
            MMGrantGrid1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "MMGrantGrid1"
            CType(ctrl, IAttributeAccessor).SetAttribute("Style", "width: 100%")
            ' With view state off, the grid keeps nothing between postbacks, so its contents must
            ' be rebuilt on every request, postbacks included.
            ctrl.EnableViewState = False
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlusercode1() As DropDownList
            Dim ctrl As New DropDownList()
            ddlusercode1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Width = New Unit(110.0, UnitType.Pixel)
            ctrl.ID = "ddlusercode1"
            ctrl.CssClass = "gDropDownList"
            ' When DataBind runs, each row's User_name becomes the visible text and User_code the
            ' submitted value.
            ctrl.DataTextField = "User_name"
            ctrl.DataValueField = "User_code"
            ' On change the browser runs abc with the list's id and new value, then Validate.
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "abc(this.id,this.value);return Validate();")
            ' With view state off, the bound items are not remembered across postbacks and must be
            ' bound again on each request.
            ctrl.EnableViewState = False
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlDepttCode1() As DropDownList
            Dim ctrl As New DropDownList()
            ddlDepttCode1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Width = New Unit(110.0, UnitType.Pixel)
            ctrl.ID = "ddlDepttCode1"
            ctrl.CssClass = "gDropDownList"
            ' Text and value both come from DEPARTMENT, so the posted value is the department name
            ' exactly as shown.
            ctrl.DataTextField = "DEPARTMENT"
            ctrl.DataValueField = "DEPARTMENT"
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "abc(this.id,this.value);return Validate();")
            ctrl.EnableViewState = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Grant-level option: value "A", text "Administrator"; the items that follow give V, S and
        ''' D.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As ListItem
            Dim item As New ListItem()
            item.Value = "A"
            item.Text = "Administrator"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As ListItem
            Dim item As New ListItem()
            item.Value = "V"
            item.Text = "Viewer"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As ListItem
            Dim item As New ListItem()
            item.Value = "S"
            item.Text = "Submitter"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As ListItem
            Dim item As New ListItem()
            item.Value = "D"
            item.Text = "No Access"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As ListItem
            Dim item As New ListItem()
            ' Placeholder option; its value -1 is what posts if the user never picks a level.
            item.Value = "-1"
            item.Text = "-Select-"
            ' Marked selected even though it is added last, so the list opens showing "-Select-"
            ' at the bottom rather than the first real level.
            item.Selected = True
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal items As ListItemCollection)
            ' Items appear in the order added: Administrator, Viewer, Submitter, No Access, then
            ' -Select-.
            items.Add(__BuildControl__control3())
            items.Add(__BuildControl__control4())
            items.Add(__BuildControl__control5())
            items.Add(__BuildControl__control6())
            items.Add(__BuildControl__control7())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlGrantLevel1() As DropDownList
            Dim ctrl As New DropDownList()
            ddlGrantLevel1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Width = New Unit(110.0, UnitType.Pixel)
            ctrl.ID = "ddlGrantLevel1"
            ctrl.CssClass = "gDropDownList"
            ' Only Validate runs here, unlike the user and department lists, which also call abc
            ' first.
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "return Validate();")
            ctrl.EnableViewState = False
            ' The items come from markup on every request, so they exist even with view state off;
            ' bound data would not.
            __BuildControl__control2(ctrl.Items)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As ListItem
            Dim item As New ListItem()
            ' Flow-down option "Y"; with "N" and the preselected "-1" it forms a three-way choice.
            item.Value = "Y"
            item.Text = "Yes"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As ListItem
            Dim item As New ListItem()
            item.Value = "N"
            item.Text = "No"
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As ListItem
            Dim item As New ListItem()
            item.Value = "-1"
            item.Text = "-Select-"
            ' Preselected placeholder again, so an untouched list posts -1.
            item.Selected = True
            Return item
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control8(ByVal items As ListItemCollection)
            ' Order added: Yes, No, -Select-.
            items.Add(__BuildControl__control9())
            items.Add(__BuildControl__control10())
            items.Add(__BuildControl__control11())
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlddlFlowDown1() As DropDownList
            Dim ctrl As New DropDownList()
            ddlFlowDown1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ' Narrower than the other lists (65 px against 110) since its labels are only Yes and
            ' No.
            ctrl.Width = New Unit(65.0, UnitType.Pixel)
            ctrl.ID = "ddlFlowDown1"
            ctrl.CssClass = "gDropDownList"
            CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "return Validate();")
            ctrl.EnableViewState = False
            __BuildControl__control8(ctrl.Items)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtusername1() As TextBox
            Dim ctrl As New TextBox()
            txtusername1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtusername1"
            ctrl.Width = New Unit(90.0, UnitType.Pixel)
            ctrl.BorderStyle = BorderStyle.Solid
            ' Disabled inputs are not posted by browsers, so the server never receives a typed
            ' value from this box; it serves for display only.
            ctrl.Enabled = False
            ctrl.CssClass = "gTextField"
            ctrl.EnableViewState = False
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlTextBox1() As TextBox
            Dim ctrl As New TextBox()
            TextBox1 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "TextBox1"
            ctrl.Width = New Unit(45.0, UnitType.Pixel)
            ctrl.BorderStyle = BorderStyle.Solid
            ' Disabled like txtusername1, so nothing from this box comes back in the form post.
            ctrl.Enabled = False
            ctrl.CssClass = "gTextField"
            ctrl.EnableViewState = False
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlchktemp() As CheckBox
            Dim ctrl As New CheckBox()
            chktemp = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "chktemp"
            ' Rendered disabled, so a browser does not post its checked state.
            ctrl.Enabled = False
            ctrl.Width = New Unit(7.0, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnSave() As Button
            Dim ctrl As New Button()
            btnSave = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnSave"
            ctrl.Text = "Save"
            ctrl.CssClass = "gButton"
            ctrl.ToolTip = "Click to save."
            ' If ValidateSave returns false, the browser cancels the submit and the server-side
            ' click never fires.
            ctrl.OnClientClick = "javascript:return ValidateSave();"
            Return ctrl
        End Function

        ''' <summary>
        ''' Cancel has no client-side check, so a click always posts back.
        ''' </summary>
        <DebuggerNonUserCode()>
        Private Function __BuildControlbtnCancel() As Button
            Dim ctrl As New Button()
            btnCancel = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnCancel"
            ctrl.Text = "Cancel"
            ctrl.CssClass = "gButton"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContentID(ByVal container As Control)
            Dim parser As IParserAccessor = container
            ' Takes 23,575 characters from the string resource starting at offset 0, marked as
            ' ASCII-only.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 23575, True))
            ' The page's own script, which the literal above held: ~/JavaScripts/Grant.js.
            parser.AddParsedSubObject(New LiteralControl("<script type=""text/javascript"" src=""../JavaScripts/Grant.js""></script>"))
            ' The hidden inputs come first, each followed by a whitespace literal that only keeps
            ' the emitted HTML indented.
            parser.AddParsedSubObject(__BuildControlddlpop())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControlddlpopucode())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControltxtuid())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControltxtgref())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControltxttype())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControldrplevel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControldrpflow())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControltxtgset())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControlddlpopDeptt())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControlddlpopucodeDeptt())
            ' Closes the hidden-input cell and opens the 15%-height title row whose cell holds
            ' lblTitle.
            parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr style=""height: 15%"">" & vbCrLf & "                        <td colspan=""2"" class=""gBoldText"" valign=""top"">" & vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControllblTitle())
            ' Resource slices are contiguous: 0 + 23575 = 23575 starts this one, 23575 + 920 =
            ' 24495 starts the next, and so on, so changing one slice's length means shifting
            ' every offset after it.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(23575, 920, True))
            parser.AddParsedSubObject(__BuildControllblWindowTitle())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(24495, 719, True))
            parser.AddParsedSubObject(__BuildControllblError())
            ' Inline HTML ends the error row and opens the "Grant Set On" row, whose value cell
            ' gets lblGrantSetOn.
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td align=""right"" class=""gBoldText"" style=""width: 25%"">" & vbCrLf & "                            Grant Set On: &nbsp;</td>" & vbCrLf & "                        <td>" & vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControllblGrantSetOn())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(25214, 279, True))
            parser.AddParsedSubObject(__BuildControllblDescription())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(25493, 489, True))
            parser.AddParsedSubObject(__BuildControllblColumnSetting())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(25982, 508, True))
            ' The grid sits between two resource slices; 25982 + 508 = 26490 is where the slice
            ' after it begins.
            parser.AddParsedSubObject(__BuildControlMMGrantGrid1())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(26490, 1354, True))
            ' From here the user, department, grant-level and flow-down lists each sit between
            ' resource slices of about 420 characters.
            parser.AddParsedSubObject(__BuildControlddlusercode1())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(27844, 421, True))
            parser.AddParsedSubObject(__BuildControlddlDepttCode1())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(28265, 428, True))
            parser.AddParsedSubObject(__BuildControlddlGrantLevel1())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(28693, 420, True))
            parser.AddParsedSubObject(__BuildControlddlFlowDown1())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(29113, 470, True))
            ' The two disabled text boxes and the checkbox follow the same pattern, each separated
            ' by a resource slice.
            parser.AddParsedSubObject(__BuildControltxtusername1())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(29583, 420, True))
            parser.AddParsedSubObject(__BuildControlTextBox1())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(30003, 420, True))
            parser.AddParsedSubObject(__BuildControlchktemp())
            ' Last slice: 30423 + 979 = 31402 is the end of the resource region this page reads.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(30423, 979, True))
            parser.AddParsedSubObject(__BuildControlbtnSave())
            ' Keeps a non-breaking space between Save and Cancel so the two buttons do not touch.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            &nbsp;" & vbCrLf & "                            "))
            parser.AddParsedSubObject(__BuildControlbtnCancel())
            ' Closes the button cell and the nested tables opened in the earlier HTML.
            parser.AddParsedSubObject(New LiteralControl("&nbsp;" & vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                </table>" & vbCrLf & "            </td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal page As common_grant_aspx)
            ' Resolved against ~/Common/Grant.aspx, "../MasterPage/MasterPage.master" gives
            ' ~/MasterPage/MasterPage.master, the same file listed in the dependencies.
            page.MasterPageFile = "../MasterPage/MasterPage.master"
            ' Turns off event validation, so postbacks are not checked against the values
            ' registered at render time.
            page.EnableEventValidation = False
            ' Runs culture setup before any content is built, so culture-sensitive formatting in
            ' the tree uses the chosen culture.
            Me.InitializeCulture()
            ' Registers the content builder for ContentPlaceHolder1; __BuildControlContentID runs
            ' later, when the master page instantiates that placeholder.
            Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContentID)))
            Dim parser As IParserAccessor = page
            ' Only a newline goes directly on the page; everything visible arrives through the
            ' master page and its content template.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' Base initialization comes first; the resource pointer must be set before the tree is
            ' built, because every CreateResourceBasedLiteralControl call reads from it.
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            ' Attaches the shared dependency list built by the first instance.
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation, so later reads of form, query-string and cookie values
            ' are checked for potentially dangerous content.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed integer, so every instance of this page type reports the same hash
            ' code.
            Return -138527938
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            ' Adds nothing to the base; the whole page lifecycle, including the initialization
            ' above, runs inside this call.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
