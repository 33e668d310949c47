' Builds the node status reporting page on top of Nodes_NodeStatusReporting. The constructor
' records, once per application domain, the page's string resource and the 36 files whose changes
' invalidate it. FrameworkInitialize then attaches the master page and a template that fills
' ContentPlaceHolder1. When that template runs, one builder per control creates a label, text box,
' div, button or hidden field, stores it in the page field of the same name and adds it to the
' placeholder in a fixed order. Rendering writes slices of the string resource between those
' controls, picked by child index, so the add order and the render order must stay in step.
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<CompilerGlobalScope()>
Public Class nodes_nodestatusreporting_aspx
    Inherits Nodes_NodeStatusReporting
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Shared flag that makes the resource read and the dependency list run only for the first
    ''' instance; later instances reuse the shared fields below.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Static markup for the page, attached to each instance in FrameworkInitialize and written in
    ''' offset and length slices by __RenderContentID.
    ''' </summary>
    Private Shared __stringResource As Object

    ''' <summary>
    ''' Dependency list built once in the constructor and added to every instance in
    ''' FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Nodes/NodeStatusReporting.aspx"
        If Not nodes_nodestatusreporting_aspx.__initialized Then
            nodes_nodestatusreporting_aspx.__stringResource = Me.ReadStringResource()
            ' New String(35) gives 36 slots, indices 0 to 35, so adding an entry means raising the
            ' bound as well.
            Dim dependencies As String() = New String(35) {}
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
            dependencies(12) = "~/Controls/Documents.ascx.vb"
            dependencies(13) = "~/Nodal Display/Alerts.ascx"
            dependencies(14) = "~/Controls/favourites.ascx.vb"
            dependencies(15) = "~/Nodal Display/Alerts.ascx.vb"
            dependencies(16) = "~/MasterPage.master.vb"
            dependencies(17) = "~/Nodal Display/Metrics.ascx"
            dependencies(18) = "~/Controls/Alerts.ascx.vb"
            dependencies(19) = "~/Controls/favourites.ascx"
            dependencies(20) = "~/Controls/Alerts.ascx"
            dependencies(21) = "~/Controls/MyData.ascx"
            dependencies(22) = "~/Main Controls/navigationbar.ascx"
            dependencies(23) = "~/Nodal Display/Nodes.ascx"
            dependencies(24) = "~/Main Controls/DocumentArea.ascx"
            dependencies(25) = "~/Nodal Display/Metrics.ascx.vb"
            dependencies(26) = "~/Main Controls/header.ascx"
            dependencies(27) = "~/Nodes/NodeStatusReporting.aspx.vb"
            dependencies(28) = "~/Nodal Display/Nodes.ascx.vb"
            dependencies(29) = "~/Main Controls/footer.ascx.vb"
            dependencies(30) = "~/Controls/Nodes.ascx"
            dependencies(31) = "~/Controls/Metrics.ascx.vb"
            dependencies(32) = "~/Nodes/NodeStatusReporting.aspx"
            dependencies(33) = "~/Nodal Display/Documents.ascx"
            dependencies(34) = "~/Nodal Display/Documents.ascx.vb"
            dependencies(35) = "~/MasterPage.master"
            nodes_nodestatusreporting_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            nodes_nodestatusreporting_aspx.__initialized = True
        End If
        ' This sits outside the If, so every instance sets it. ScriptTimeout is in seconds, and
        ' 30,000,000 seconds is about 347 days.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False means handlers named by convention, such as Page_Load, are not wired
    ''' automatically and need Handles clauses or explicit wiring.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControllblError() As Label
        ' The label starts empty and hidden, so nothing shows until other code sets both Text and
        ' Visible.
        Dim __ctrl As Label = New Label()
        Me.lblError = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblError"
        __ctrl.Text = ""
        __ctrl.Visible = False
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllblHeaderDetail() As Label
        Dim __ctrl As Label = New Label()
        Me.lblHeaderDetail = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "lblHeaderDetail"
        __ctrl.CssClass = "gBlodText"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtNodeStatus() As TextBox
        ' A multiline box 75 pixels high and as wide as its container; view state is kept on, so
        ' its text survives postbacks.
        Dim __ctrl As TextBox = New TextBox()
        Me.txtNodeStatus = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtNodeStatus"
        __ctrl.TextMode = TextBoxMode.MultiLine
        __ctrl.CssClass = "gText"
        __ctrl.Height = New Unit(75.0R, UnitType.Pixel)
        __ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        __ctrl.BackColor = System.Drawing.Color.White
        __ctrl.BorderColor = System.Drawing.Color.FromArgb(224, 224, 224)
        __ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
        __ctrl.EnableViewState = True
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtStatusFirstDate() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.txtStatusFirstDate = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtStatusFirstDate"
        __ctrl.CssClass = "gTextField"
        ' The script call hard-codes the client ID, which matches only while this box sits under
        ' master container ctl00 and placeholder ContentPlaceHolder1. Renaming either one, or this
        ' ID, breaks the call.
        CType(__ctrl, IAttributeAccessor).SetAttribute("onchange", "showDates('ctl00_ContentPlaceHolder1_txtStatusFirstDate')")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMasterDiv() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        Me.MasterDiv = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "MasterDiv"
        ' A fixed 900 by 100 pixel box that scrolls on overflow; its only child is the whitespace
        ' literal added below.
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width:900px;height:100px;overflow:auto;position:relative;border:1px gray solid;")
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            " & vbCrLf & "          "))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtSubNodeStatus() As TextBox
        Dim __ctrl As TextBox = New TextBox()
        Me.txtSubNodeStatus = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "txtSubNodeStatus"
        ' The box is read-only, and the markup written around it wraps it in an HTML comment, so
        ' the browser neither shows it nor posts its value.
        __ctrl.ReadOnly = True
        __ctrl.TextMode = TextBoxMode.MultiLine
        __ctrl.CssClass = "gText"
        __ctrl.Height = New Unit(100.0R, UnitType.Pixel)
        __ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        __ctrl.BackColor = System.Drawing.Color.White
        __ctrl.BorderColor = System.Drawing.Color.FromArgb(224, 224, 224)
        __ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnSave() As Button
        Dim __ctrl As Button = New Button()
        Me.btnSave = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnSave"
        __ctrl.Text = "Save"
        __ctrl.CssClass = "gButton"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnCancel() As Button
        Dim __ctrl As Button = New Button()
        Me.btnCancel = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnCancel"
        __ctrl.Text = "Cancel"
        __ctrl.CssClass = "gButton"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnExportToWord() As Button
        Dim __ctrl As Button = New Button()
        Me.btnExportToWord = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnExportToWord"
        __ctrl.Text = "To Word"
        __ctrl.CssClass = "gButton"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnParamNode() As HiddenField
        ' Unlike the visible controls, the hidden fields skip ApplyStyleSheetSkin; each renders as
        ' a hidden input whose value round-trips on postback.
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hdnParamNode = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hdnParamNode"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnUserId() As HiddenField
        Dim __ctrl As HiddenField = New HiddenField()
        Me.hdnUserId = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "hdnUserId"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContentID(ByVal __ctrl As Control)
        Dim errorLabel As Label = Me.__BuildControllblError()
        Dim paramNodeField As HiddenField
        Dim userIdField As HiddenField
        Dim headerDetailLabel As Label
        Dim nodeStatusBox As TextBox
        Dim statusFirstDateBox As TextBox
        Dim masterDivControl As HtmlGenericControl
        Dim subNodeStatusBox As TextBox
        Dim saveButton As Button
        Dim cancelButton As Button
        Dim exportToWordButton As Button
        ' The add order below fixes the child indices that __RenderContentID relies on: 0 error
        ' label, 1 header label, 2 node status, 3 first date, 4 MasterDiv, 5 sub-node status, 6
        ' Save, 7 Cancel, 8 To Word, 9 node field, 10 user id field.
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(errorLabel)
        headerDetailLabel = Me.__BuildControllblHeaderDetail()
        __parser.AddParsedSubObject(headerDetailLabel)
        nodeStatusBox = Me.__BuildControltxtNodeStatus()
        __parser.AddParsedSubObject(nodeStatusBox)
        statusFirstDateBox = Me.__BuildControltxtStatusFirstDate()
        __parser.AddParsedSubObject(statusFirstDateBox)
        masterDivControl = Me.__BuildControlMasterDiv()
        __parser.AddParsedSubObject(masterDivControl)
        subNodeStatusBox = Me.__BuildControltxtSubNodeStatus()
        __parser.AddParsedSubObject(subNodeStatusBox)
        saveButton = Me.__BuildControlbtnSave()
        __parser.AddParsedSubObject(saveButton)
        cancelButton = Me.__BuildControlbtnCancel()
        __parser.AddParsedSubObject(cancelButton)
        exportToWordButton = Me.__BuildControlbtnExportToWord()
        __parser.AddParsedSubObject(exportToWordButton)
        paramNodeField = Me.__BuildControlhdnParamNode()
        __parser.AddParsedSubObject(paramNodeField)
        userIdField = Me.__BuildControlhdnUserId()
        __parser.AddParsedSubObject(userIdField)
        ' This replaces the placeholder's default child rendering with __RenderContentID, so the
        ' children appear only where that method places them.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderContentID))
    End Sub

    Private Sub __RenderContentID(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' Each call writes a slice of the resource given as offset and length. The slices are
        ' contiguous: 0+9998=9998, 9998+1272=11270, 11270+1637=12907, 12907+321=13228,
        ' 13228+572=13800, and 13800+294=14094 is where the last slice ends.
        Me.WriteUTF8ResourceString(__w, 0, 9998, True)
        parameterContainer.Controls(0).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 9998, 1272, True)
        parameterContainer.Controls(1).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 11270, 1637, True)
        parameterContainer.Controls(2).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 12907, 321, True)
        parameterContainer.Controls(3).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 13228, 572, True)
        parameterContainer.Controls(4).RenderControl(__w)
        ' This literal opens an HTML comment around the old sub-node status box (MasterDiv shows
        ' the sub-node status); the comment is closed after it.
        __w.Write(vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "    <!--" & vbCrLf & "    <tr>" & vbCrLf & "       <td colspan=""2"" style=""width:100%; vertical-align:top"">")
        parameterContainer.Controls(5).RenderControl(__w)
        ' This closes the comment opened before child 5.
        __w.Write("-->")
        Me.WriteUTF8ResourceString(__w, 13800, 294, True)
        ' The Save button's markup is written only when the session user type is "A" or "C"; any
        ' other value skips it. The button still exists in the control tree either way. Or
        ' evaluates both comparisons.
        If Session("UserType") = "A" Or Session("UserType") = "C" Then
            parameterContainer.Controls(6).RenderControl(__w)
            __w.Write(vbCrLf & "                    ")
        End If
        __w.Write(vbCrLf & "                    &nbsp;&nbsp;&nbsp;" & vbCrLf & "                    ")
        ' Cancel and To Word are written for every user, each separated by three non-breaking
        ' spaces.
        parameterContainer.Controls(7).RenderControl(__w)
        __w.Write("&nbsp;&nbsp;&nbsp;" & vbCrLf & "                    ")
        parameterContainer.Controls(8).RenderControl(__w)
        __w.Write("&nbsp;&nbsp;&nbsp;" & vbCrLf & "                    " & vbCrLf & "                   </td>" & vbCrLf & "                </tr>" & vbCrLf & "           </table> " & vbCrLf & "        </td>" & vbCrLf & "    </tr>" & vbCrLf & "   </table>" & vbCrLf & "   " & vbCrLf & "   ")
        ' The two hidden fields are written after the outer table closes, so they sit outside the
        ' layout but inside the form.
        parameterContainer.Controls(9).RenderControl(__w)
        __w.Write(vbCrLf & "   ")
        parameterContainer.Controls(10).RenderControl(__w)
        __w.Write(vbCrLf)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As nodes_nodestatusreporting_aspx)
        ' The master page is assigned during initialization, before the content template is
        ' attached and before the master page loads.
        __ctrl.MasterPageFile = "~/MasterPage.master"
        ' With event validation off, posted values and postback events are not checked against
        ' what the page rendered.
        __ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        ' The template does not run here; it runs when the master page instantiates
        ' ContentPlaceHolder1, which then builds the controls into the placeholder.
        Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContentID)))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' The resource pointer must be attached before any rendering, because every
        ' WriteUTF8ResourceString call reads slices from it.
        Me.SetStringResourcePointer(nodes_nodestatusreporting_aspx.__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(nodes_nodestatusreporting_aspx.__fileDependencies)
        ' This marks Form, QueryString and Cookies for validation when first read, so potentially
        ' dangerous input raises HttpRequestValidationException at that point.
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' A fixed number that identifies this page type; the framework uses it when checking view
        ' state posted back to the page.
        Return -1965486727
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        ' It only delegates, so the whole request lifecycle runs in the base page.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
