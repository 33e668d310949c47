' Builds the control tree and renders the HTML for a page that assigns review and approval actions
' on a document, placed into the master page's ContentPlaceHolder1. FrameworkInitialize first
' points the page at a shared string resource. It then builds the tree and registers a file
' dependency list that the first constructor computed once. The content builder creates each child
' control in a fixed order and stores it in the inherited page field. The render delegate then
' writes resource text between those children, addressing them by their position in that order.
' The Save button is written only when the inherited sMode equals "C".
Imports System.Drawing
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' Derives from the code-behind page type, so the controls created here fill fields declared there.
''' Implementing IRequiresSessionState gives each request read and write access to session state.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class document_documentreviewapproval_aspx
    Inherits Global.Document_DocumentReviewApproval
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Set by the first constructor run, so reading the resource and building the dependency list
    ''' happen once per application domain. The three shared fields are then reused by every later
    ''' instance.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the page's embedded markup text. FrameworkInitialize passes it to
    ''' SetStringResourcePointer, and every WriteUTF8ResourceString call in the render method reads
    ''' a slice of it.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped form of the 36 paths listed in the constructor. Registering it ties this page to
    ''' those files, so a change to any of them invalidates the compiled page.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        ' Relative URLs in this page are resolved against this virtual path, including the master
        ' page file set in __BuildControlTree.
        Me.AppRelativeVirtualPath = "~/Document/DocumentReviewApproval.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' The upper bound 35 gives 36 slots, and every slot from 0 to 35 is filled below, so
            ' adding a file means raising the bound as well.
            Dim dependencies(35) As String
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
            dependencies(12) = "~/Document/DocumentReviewApproval.aspx"
            dependencies(13) = "~/Controls/Documents.ascx.vb"
            dependencies(14) = "~/Nodal Display/Alerts.ascx"
            dependencies(15) = "~/Controls/favourites.ascx.vb"
            dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
            dependencies(17) = "~/Nodal Display/Documents.ascx.vb"
            dependencies(18) = "~/Document/DocumentReviewApproval.aspx.vb"
            dependencies(19) = "~/Nodal Display/Metrics.ascx"
            dependencies(20) = "~/Controls/Alerts.ascx.vb"
            dependencies(21) = "~/Controls/favourites.ascx"
            dependencies(22) = "~/Controls/Alerts.ascx"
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
            ' The converted list is computed once here and added to each instance in
            ' FrameworkInitialize.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' This line sits outside the one-time block, so it runs for every page instance, not only
        ' the first. The value is in seconds.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False stops the framework from hooking up Page_Load-style methods by name.
    ''' Handlers in the base page must be attached with Handles or AddHandler.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Each builder below follows the same pattern. It creates the control and assigns it to the
    ''' base page's field at once, so code-behind works on this exact instance. It then sets
    ''' TemplateControl to the page so URL resolution uses this page, and finally applies
    ''' properties.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnReviewerName() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnReviewerName = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnReviewerName"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdntxtReviewerId() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdntxtReviewerId = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdntxtReviewerId"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdntxtActive() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdntxtActive = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdntxtActive"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdtnChkReview() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdtnChkReview = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdtnChkReview"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdtnChkApprove() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdtnChkApprove = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdtnChkApprove"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnReviewerCode() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnReviewerCode = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnReviewerCode"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnFileReferer() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        Me.hdnFileReferer = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnFileReferer"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblTitle() As Label
        Dim ctrl As New Label()
        Me.lblTitle = ctrl
        ctrl.TemplateControl = Me
        ' The stylesheet skin is applied before the explicit settings that follow. Values set
        ' here, such as Text, CssClass and Width, therefore override anything the theme supplies.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblTitle"
        ctrl.Text = ""
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblWindowTitle() As Label
        Dim ctrl As New Label()
        Me.lblWindowTitle = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblWindowTitle"
        ' The width is 100 percent of the containing element, not a fixed pixel size.
        ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        ctrl.ForeColor = Color.Black
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblError() As Label
        Dim ctrl As New Label()
        Me.lblError = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblError"
        ctrl.Text = ""
        ' The label starts hidden, and RenderControl writes nothing for an invisible control. It
        ' appears only after code sets Visible to True.
        ctrl.Visible = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblDocuementReference() As Label
        Dim ctrl As New Label()
        Me.lblDocuementReference = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ' The four bordered labels built from here on share the gTextField class, a solid 1-pixel
        ' gray border and the same setup. They differ only in width: 150, 350, 50 and 350 pixels.
        ctrl.CssClass = "gTextField"
        ctrl.ID = "lblDocuementReference"
        ctrl.BorderStyle = BorderStyle.Solid
        ctrl.BorderColor = Color.Gray
        ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
        ctrl.Width = New Unit(150.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblDocumentDescription() As Label
        Dim ctrl As New Label()
        Me.lblDocumentDescription = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.CssClass = "gTextField"
        ctrl.ID = "lblDocumentDescription"
        ctrl.BorderStyle = BorderStyle.Solid
        ctrl.BorderColor = Color.Gray
        ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
        ctrl.Width = New Unit(350.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblDocumentVersion() As Label
        Dim ctrl As New Label()
        Me.lblDocumentVersion = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.CssClass = "gTextField"
        ctrl.ID = "lblDocumentVersion"
        ctrl.BorderStyle = BorderStyle.Solid
        ctrl.BorderColor = Color.Gray
        ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
        ctrl.Width = New Unit(50.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLabel2() As Label
        Dim ctrl As New Label()
        Me.Label2 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.CssClass = "gTextField"
        ctrl.ID = "Label2"
        ctrl.BorderStyle = BorderStyle.Solid
        ctrl.BorderColor = Color.Gray
        ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
        ctrl.Width = New Unit(350.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As ListItem
        Dim item As New ListItem()
        ' This item is preselected. Reading drpAction.SelectedValue gives "-1" when the user picks
        ' nothing, "R" or "A" for the two actions, and "-2" for no action.
        item.Selected = True
        item.Text = "-Select Action-"
        item.Value = "-1"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As ListItem
        Dim item As New ListItem()
        item.Text = "Review Required"
        item.Value = "R"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As ListItem
        Dim item As New ListItem()
        item.Text = "Approval Required"
        item.Value = "A"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As ListItem
        Dim item As New ListItem()
        item.Text = "No Action(cancel any actions)"
        item.Value = "-2"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As ListItemCollection)
        __ctrl.Add(Me.__BuildControl__control3())
        __ctrl.Add(Me.__BuildControl__control4())
        __ctrl.Add(Me.__BuildControl__control5())
        __ctrl.Add(Me.__BuildControl__control6())
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControldrpAction() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpAction = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpAction"
        ctrl.CssClass = "gDropDownList"
        ctrl.Width = New Unit(212.0R, UnitType.Pixel)
        ' Runs the browser function DaysForAction with the list's client id and the chosen value
        ' on every change. No postback happens here.
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "DaysForAction(this.id,this.value);")
        Me.__BuildControl__control2(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtDaysForAction() As TextBox
        Dim ctrl As New TextBox()
        Me.txtDaysForAction = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtDaysForAction"
        ctrl.CssClass = "gText"
        ' The width is 71 percent of the enclosing cell.
        ctrl.Width = New Unit(71.0R, UnitType.Percentage)
        ' Runs ValidateDayForAction with the typed value on each change. btnSave calls the same
        ' function with no argument.
        CType(ctrl, IAttributeAccessor).SetAttribute("onChange", "javascript:ValidateDayForAction(this.value);")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblColumnSetting() As Label
        Dim ctrl As New Label()
        Me.lblColumnSetting = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblColumnSetting"
        ' ChrW(160) is a non-breaking space, so the padding around the caption is not collapsed by
        ' the browser.
        ctrl.Text = " " & ChrW(160) & " Reviewer / Approval List: " & ChrW(160) & " "
        ' Absolute positioning with a -10 pixel top margin lifts the caption above its normal
        ' line. The white background covers whatever lies behind it.
        CType(ctrl, IAttributeAccessor).SetAttribute("Style", "position: absolute; margin-top: -10px; background-color:White")
        ctrl.CssClass = "gNormalText"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMMDocRvwApprovGrd() As ZenleVan.MMDocumentReviewApprovalGrid
        Dim ctrl As New ZenleVan.MMDocumentReviewApprovalGrid()
        Me.MMDocRvwApprovGrd = ctrl
        CType(ctrl, Control).TemplateControl = Me
        CType(ctrl, Control).ApplyStyleSheetSkin(Me)
        CType(ctrl, Control).ID = "MMDocRvwApprovGrd"
        ' View state is off, so the grid keeps nothing between postbacks. It has to be filled
        ' again on every request.
        CType(ctrl, Control).EnableViewState = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldrpNewRowReviewerCode() As DropDownList
        Dim ctrl As New DropDownList()
        Me.drpNewRowReviewerCode = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.Width = New Unit(123.0R, UnitType.Pixel)
        ctrl.ID = "drpNewRowReviewerCode"
        ctrl.CssClass = "gDropDownList"
        ' The list shows the USER_NAME column and posts the USER_CODE column of whatever source is
        ' bound to it. With view state off, its items must be bound again on each request, or a
        ' postback sees an empty list.
        ctrl.DataTextField = "USER_NAME"
        ctrl.DataValueField = "USER_CODE"
        ' Three browser calls run on change, in order. CreateNewRow is deferred by setTimeout for
        ' 100 milliseconds, so it runs only after this handler has returned.
        CType(ctrl, IAttributeAccessor).SetAttribute("onchange", "SelectStatusForNewRow(this.id);CheckDuplicateDataForNewRow(this.id,this.value);setTimeout('CreateNewRow(this);',100);")
        ctrl.EnableViewState = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtNewRowReviewerName() As TextBox
        Dim ctrl As New TextBox()
        Me.txtNewRowReviewerName = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtNewRowReviewerName"
        ctrl.BorderStyle = BorderStyle.Solid
        ' Disabled text boxes render with the disabled attribute, and browsers leave disabled
        ' fields out of the posted form. The server gets no value back from this box or from
        ' txtNewRowActive.
        ctrl.Enabled = False
        ctrl.CssClass = "gTextField"
        ctrl.EnableViewState = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtNewRowActive() As TextBox
        Dim ctrl As New TextBox()
        Me.txtNewRowActive = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtNewRowActive"
        ctrl.Width = New Unit(110.0R, UnitType.Pixel)
        ctrl.BorderStyle = BorderStyle.Solid
        ctrl.Enabled = False
        ctrl.CssClass = "gTextField"
        ctrl.EnableViewState = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlchkNewRowReview() As CheckBox
        Dim ctrl As New CheckBox()
        Me.chkNewRowReview = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkNewRowReview"
        ctrl.CssClass = "gCheckBox"
        ' With view state off, the checked state of this box and of the other new-row check boxes
        ' on a postback comes only from the posted form.
        ctrl.EnableViewState = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlchkNewRowApprove() As CheckBox
        Dim ctrl As New CheckBox()
        Me.chkNewRowApprove = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkNewRowApprove"
        ctrl.CssClass = "gCheckBox"
        ctrl.EnableViewState = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhylnkNewRowStatus() As HyperLink
        Dim ctrl As New HyperLink()
        Me.hylnkNewRowStatus = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "hylnkNewRowStatus"
        ' The link has only an ID here. Its text and target must be set in code on each request,
        ' since view state is off.
        ctrl.EnableViewState = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlchkNewRowDelete() As CheckBox
        Dim ctrl As New CheckBox()
        Me.chkNewRowDelete = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkNewRowDelete"
        ctrl.CssClass = "gCheckBox"
        ctrl.EnableViewState = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlgrd1() As DataGrid
        Dim ctrl As New DataGrid()
        Me.grd1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ' Only the ID is set, so columns and data must come from code. Unlike the grid above, this
        ' one keeps view state on by default.
        ctrl.ID = "grd1"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnSave() As Button
        Dim ctrl As New Button()
        Me.btnSave = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnSave"
        ctrl.Text = "Save"
        ctrl.CssClass = "gButton"
        ctrl.ToolTip = "Click to save."
        ' If ValidateDayForAction returns false, the submit is cancelled and no postback occurs.
        ' Any other return value lets the click post back.
        ctrl.OnClientClick = "javascript:return ValidateDayForAction();"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnCancel() As Button
        Dim ctrl As New Button()
        Me.btnCancel = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnCancel"
        ctrl.Text = "Cancel"
        ctrl.CssClass = "gButton"
        ctrl.ToolTip = "Click to cancel."
        ' Steps back one entry in browser history and returns false, so this button never posts to
        ' the server.
        ctrl.OnClientClick = "javascript:history.back();return false;"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContentID(ByVal __ctrl As Control)
        ' Each AddParsedSubObject call appends to the container's Controls. The call order here
        ' fixes the indexes 0 to 27 that __RenderContentID relies on, so inserting or moving a
        ' control shifts every later index.
        Dim hiddenReviewerName As HtmlInputHidden = Me.__BuildControlhdnReviewerName()
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        parser.AddParsedSubObject(hiddenReviewerName)
        parser.AddParsedSubObject(Me.__BuildControlhdntxtReviewerId())
        parser.AddParsedSubObject(Me.__BuildControlhdntxtActive())
        parser.AddParsedSubObject(Me.__BuildControlhdtnChkReview())
        parser.AddParsedSubObject(Me.__BuildControlhdtnChkApprove())
        parser.AddParsedSubObject(Me.__BuildControlhdnReviewerCode())
        parser.AddParsedSubObject(Me.__BuildControlhdnFileReferer())
        parser.AddParsedSubObject(Me.__BuildControllblTitle())
        parser.AddParsedSubObject(Me.__BuildControllblWindowTitle())
        parser.AddParsedSubObject(Me.__BuildControllblError())
        parser.AddParsedSubObject(Me.__BuildControllblDocuementReference())
        parser.AddParsedSubObject(Me.__BuildControllblDocumentDescription())
        parser.AddParsedSubObject(Me.__BuildControllblDocumentVersion())
        parser.AddParsedSubObject(Me.__BuildControlLabel2())
        parser.AddParsedSubObject(Me.__BuildControldrpAction())
        parser.AddParsedSubObject(Me.__BuildControltxtDaysForAction())
        parser.AddParsedSubObject(Me.__BuildControllblColumnSetting())
        parser.AddParsedSubObject(Me.__BuildControlMMDocRvwApprovGrd())
        parser.AddParsedSubObject(Me.__BuildControldrpNewRowReviewerCode())
        parser.AddParsedSubObject(Me.__BuildControltxtNewRowReviewerName())
        parser.AddParsedSubObject(Me.__BuildControltxtNewRowActive())
        parser.AddParsedSubObject(Me.__BuildControlchkNewRowReview())
        parser.AddParsedSubObject(Me.__BuildControlchkNewRowApprove())
        parser.AddParsedSubObject(Me.__BuildControlhylnkNewRowStatus())
        parser.AddParsedSubObject(Me.__BuildControlchkNewRowDelete())
        parser.AddParsedSubObject(Me.__BuildControlgrd1())
        parser.AddParsedSubObject(Me.__BuildControlbtnSave())
        parser.AddParsedSubObject(Me.__BuildControlbtnCancel())
        ' With a render delegate set, the container calls __RenderContentID instead of rendering
        ' its children itself. Any child not written there never reaches the output.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderContentID))
    End Sub

    ''' <summary>
    ''' Resource slices and children are written alternately. Each slice starts where the previous
    ''' one ended: 0 + 11911 = 11911, then 11911 + 768 = 12679, up to 18887 + 939 = 19826. Changing
    ''' one slice length means recomputing every later offset.
    ''' </summary>
    Private Sub __RenderContentID(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        Me.WriteUTF8ResourceString(__w, 0, 11911, True)
        ' Indexes 0 to 6 are the seven hidden inputs, separated only by whitespace literals.
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write(vbCrLf & "                 ")
        parameterContainer.Controls(1).RenderControl(__w)
        __w.Write(vbCrLf & "                 ")
        parameterContainer.Controls(2).RenderControl(__w)
        __w.Write(vbCrLf & "                 ")
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write(vbCrLf & "                 ")
        parameterContainer.Controls(4).RenderControl(__w)
        __w.Write("                 " & vbCrLf & "                 ")
        parameterContainer.Controls(5).RenderControl(__w)
        __w.Write(vbCrLf & "                 ")
        parameterContainer.Controls(6).RenderControl(__w)
        __w.Write("             " & vbCrLf & "                              " & vbCrLf & "                 " & vbCrLf & "                ")
        ' Index 7 is lblTitle. From here each label is followed by a resource slice rather than an
        ' inline literal.
        parameterContainer.Controls(7).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 11911, 768, True)
        parameterContainer.Controls(8).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 12679, 602, True)
        parameterContainer.Controls(9).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 13281, 281, True)
        parameterContainer.Controls(10).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 13562, 300, True)
        parameterContainer.Controls(11).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 13862, 296, True)
        parameterContainer.Controls(12).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 14158, 474, True)
        parameterContainer.Controls(13).RenderControl(__w)
        __w.Write(vbCrLf & "                                        -->" & vbCrLf & "                                        ")
        ' Index 14 is drpAction. The inline literal after it writes the "Days for Action" caption
        ' cell, and index 15, txtDaysForAction, goes in the next cell.
        parameterContainer.Controls(14).RenderControl(__w)
        __w.Write(vbCrLf & "                                    </td>" & vbCrLf & "                                    <td align=""right"" class=""gBoldText"" style=""width: 20%"">Days for Action: &nbsp;</td>" & vbCrLf & "                                    <td>")
        parameterContainer.Controls(15).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 14632, 580, True)
        parameterContainer.Controls(16).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 15212, 533, True)
        ' Index 17 is the review grid. Indexes 18 to 24 are the new-row controls in build order,
        ' and 25 is grd1.
        parameterContainer.Controls(17).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 15745, 1076, True)
        parameterContainer.Controls(18).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 16821, 335, True)
        parameterContainer.Controls(19).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 17156, 335, True)
        parameterContainer.Controls(20).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 17491, 334, True)
        parameterContainer.Controls(21).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 17825, 335, True)
        parameterContainer.Controls(22).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 18160, 340, True)
        parameterContainer.Controls(23).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 18500, 387, True)
        parameterContainer.Controls(24).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 18887, 939, True)
        parameterContainer.Controls(25).RenderControl(__w)
        __w.Write(vbCrLf & "                    </tr>" & vbCrLf & "                    " & vbCrLf & "                   <tr><td style="" height:10px""></td></tr>" & vbCrLf & "                    <tr>" & vbCrLf & "                      " & vbCrLf & "                        <td align=""center"" colspan=""2"">" & vbCrLf & "                            ")
        ' sMode is an inherited member. When it is not "C", btnSave (index 26) stays in the
        ' control tree but writes no markup, so no Save button reaches the browser.
        If sMode = "C" Then
            parameterContainer.Controls(26).RenderControl(__w)
            __w.Write(" &nbsp;  ")
        End If
        ' Index 27, btnCancel, is written in every mode.
        parameterContainer.Controls(27).RenderControl(__w)
        __w.Write(vbCrLf & "                                                       " & vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                </table>" & vbCrLf & "            </td>" & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As document_documentreviewapproval_aspx)
        ' The path is relative to this page's folder and points one level up into the MasterPage
        ' folder.
        __ctrl.MasterPageFile = "../MasterPage/MasterPage.master"
        ' With event validation off, the framework does not reject posted values that were absent
        ' from the options it rendered. This covers values set by browser script.
        __ctrl.EnableEventValidation = False
        ' Culture is set before the content template is registered and any child control is
        ' created.
        Me.InitializeCulture()
        ' The master page instantiates this builder for ContentPlaceHolder1, which runs
        ' __BuildControlContentID on the placeholder's container. No other placeholder gets
        ' content from this page.
        Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContentID)))
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        ' Only a line break is added at the page's top level. Everything visible comes from the
        ' master page and the content template.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' The pointer must be set before rendering, because every WriteUTF8ResourceString call
        ' reads through it starting at offset 0.
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Turns on request validation. Form, query string and cookie values are checked for
        ' markup-like input when first read, and a match raises an exception.
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns a fixed integer that the page framework uses to tie view state to this page
        ' type.
        Return -1104953960
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Delegates straight to the base class, where the full page lifecycle, including
        ' FrameworkInitialize, runs.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
