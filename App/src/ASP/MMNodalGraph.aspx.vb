' Builds the MMNodalGraph page's control tree at run time, on top of the Graph_MMNodalGraph class
' it inherits. The constructor fills shared state once per type: a string resource and a file
' dependency list. FrameworkInitialize then attaches that state to each instance and calls
' __BuildControlTree. That method sets the master page and registers __BuildControlContentID as
' the content for ContentPlaceHolder1, and __BuildControlContentID calls the small per-control
' builders in display order with literal HTML between them. Each builder stores its control in the
' inherited field of the same name, so the base class works with the very instances placed in the
' tree.
Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class graph_mmnodalgraph_aspx
        Inherits Global.Graph_MMNodalGraph
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Set to True once the first instance has filled the two shared fields below. Later
        ''' constructions skip that work, so every instance of the page shares the same values.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the result of ReadStringResource. FrameworkInitialize passes it to
        ''' SetStringResourcePointer so that CreateResourceBasedLiteralControl can take literal
        ''' markup out of it by offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' The wrapped form of the 36 dependency paths, added to each instance in
        ''' FrameworkInitialize. It makes the master page, user controls and code files files that
        ''' this page depends on.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' The runtime resolves ~/ and relative URLs for this page against this path, that is,
            ' against the ~/Graph folder.
            Me.AppRelativeVirtualPath = "~/Graph/MMNodalGraph.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' dependencies(35) gives 36 slots, indices 0 to 35, and all of them are filled
                ' below. Adding a path means raising the bound, or the extra assignment throws
                ' IndexOutOfRangeException.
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
                dependencies(12) = "~/Controls/Documents.ascx.vb"
                dependencies(13) = "~/Nodal Display/Alerts.ascx"
                dependencies(14) = "~/Controls/favourites.ascx.vb"
                dependencies(15) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(16) = "~/MasterPage.master.vb"
                dependencies(17) = "~/Nodal Display/Metrics.ascx"
                dependencies(18) = "~/Graph/MMNodalGraph.aspx.vb"
                dependencies(19) = "~/Controls/Alerts.ascx.vb"
                dependencies(20) = "~/Controls/favourites.ascx"
                dependencies(21) = "~/Controls/Alerts.ascx"
                dependencies(22) = "~/Controls/MyData.ascx"
                dependencies(23) = "~/Main Controls/navigationbar.ascx"
                dependencies(24) = "~/Nodal Display/Nodes.ascx"
                dependencies(25) = "~/Main Controls/DocumentArea.ascx"
                dependencies(26) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(27) = "~/Main Controls/header.ascx"
                dependencies(28) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(29) = "~/Main Controls/footer.ascx.vb"
                dependencies(30) = "~/Controls/Nodes.ascx"
                dependencies(31) = "~/Controls/Metrics.ascx.vb"
                dependencies(32) = "~/Graph/MMNodalGraph.aspx"
                dependencies(33) = "~/Nodal Display/Documents.ascx"
                dependencies(34) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(35) = "~/MasterPage.master"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                ' Set last, so if reading or wrapping throws, the flag stays False and the next
                ' construction tries again.
                __initialized = True
            End If
            ' ScriptTimeout is in seconds and covers the whole request. It is assigned on every
            ' construction, not only the first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off name-based wiring of handlers such as Page_Load. The inherited
        ''' code must attach its event handlers itself, for example with Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' ApplyStyleSheetSkin runs before ID and Text are set, so any theme skin for Label is
        ''' applied first and the values set here win over it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblTimePeriod() As Global.System.Web.UI.WebControls.Label
            Dim ctrl As New Global.System.Web.UI.WebControls.Label()
            Me.lblTimePeriod = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblTimePeriod"
            ctrl.Text = "Time Period:"
            Return ctrl
        End Function

        ''' <summary>
        ''' No items are added to the list here. With AutoPostBack True, changing the selection
        ''' submits the form straight away, so the server sees the change on that postback.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlddTimePeriod() As Global.System.Web.UI.WebControls.DropDownList
            Dim ctrl As New Global.System.Web.UI.WebControls.DropDownList()
            Me.ddTimePeriod = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddTimePeriod"
            ctrl.AutoPostBack = True
            ctrl.CssClass = "gDropDownList"
            Return ctrl
        End Function

        ''' <summary>
        ''' Built the same way as the time-period label: the skin is applied first, then the fixed
        ''' caption.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblDisplayType() As Global.System.Web.UI.WebControls.Label
            Dim ctrl As New Global.System.Web.UI.WebControls.Label()
            Me.lblDisplayType = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblDisplayType"
            ctrl.Text = "Display Type:"
            Return ctrl
        End Function

        ''' <summary>
        ''' Same pattern as ddTimePeriod: empty list, posts back as soon as the selection changes,
        ''' and uses the gDropDownList CSS class.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlddDisplayType() As Global.System.Web.UI.WebControls.DropDownList
            Dim ctrl As New Global.System.Web.UI.WebControls.DropDownList()
            Me.ddDisplayType = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "ddDisplayType"
            ctrl.AutoPostBack = True
            ctrl.CssClass = "gDropDownList"
            Return ctrl
        End Function

        ''' <summary>
        ''' This anchor has no ID and is not stored in a field, so server code cannot reach it.
        ''' Clicking it runs the client-side restore() call, and href "#" keeps the browser on the
        ''' same page.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As Global.System.Web.UI.HtmlControls.HtmlAnchor
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlAnchor()
            ctrl.TemplateControl = Me
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("onclick", "restore()")
            ctrl.HRef = "#"
            Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("<img src=""../images/Max_Icon.gif"" width=""16"" height=""13"" style=""border:0;""  alt=""Click to restore""  />"))
            Return ctrl
        End Function

        ''' <summary>
        ''' MainDiv is a 500px-high box with relative positioning and overflow:auto, so larger
        ''' content scrolls inside it. Its markup holds only whitespace, and no content is set here.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlMainDiv() As Global.System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlGenericControl("div")
            Me.MainDiv = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "MainDiv"
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "border:1px solid; vertical-align:middle;position:relative;overflow:auto;height:500px;width:100%;")
            Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & " " & vbCrLf))
            Return ctrl
        End Function

        ''' <summary>
        ''' hdnTPChanged renders as "0" on the first request. As a hidden input its value is posted
        ''' back with the form, so a value changed in the browser reaches the server on the next
        ''' postback.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnTPChanged() As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hdnTPChanged = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnTPChanged"
            ' Only this hidden field gets an initial value. hdnNodeId and hdnOriginalGraph render
            ' empty until something sets them.
            ctrl.Value = "0"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnNodeId() As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hdnNodeId = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnNodeId"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnOriginalGraph() As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hdnOriginalGraph = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnOriginalGraph"
            Return ctrl
        End Function

        ''' <summary>
        ''' Fills ContentPlaceHolder1 of the master page. The order of the AddParsedSubObject calls
        ''' is the render order, and the literals open and close table markup around the controls,
        ''' so moving a call changes the HTML nesting.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContentID(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim timePeriodLabel As Global.System.Web.UI.WebControls.Label
            Dim timePeriodList As Global.System.Web.UI.WebControls.DropDownList
            Dim displayTypeLabel As Global.System.Web.UI.WebControls.Label
            Dim displayTypeList As Global.System.Web.UI.WebControls.DropDownList
            Dim restoreAnchor As Global.System.Web.UI.HtmlControls.HtmlAnchor
            Dim mainDivControl As Global.System.Web.UI.HtmlControls.HtmlGenericControl
            Dim tpChangedField, nodeIdField, originalGraphField As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
            ' Emits 2775 characters from offset 0 of the shared string resource as the leading
            ' markup. This only works after SetStringResourcePointer has run in
            ' FrameworkInitialize.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 2775, True))
            timePeriodLabel = __BuildControllblTimePeriod()
            parser.AddParsedSubObject(timePeriodLabel)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & " "))
            timePeriodList = __BuildControlddTimePeriod()
            parser.AddParsedSubObject(timePeriodList)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & " &nbsp;&nbsp;"))
            displayTypeLabel = __BuildControllblDisplayType()
            parser.AddParsedSubObject(displayTypeLabel)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & " "))
            displayTypeList = __BuildControlddDisplayType()
            parser.AddParsedSubObject(displayTypeList)
            ' Ends the cell that holds the two drop-downs and opens a right-aligned cell, 40%
            ' wide, for the restore anchor.
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("</td>" & vbCrLf & "<td style=""width: 40%;"" align=""right"" class=""gBoldText"">"))
            restoreAnchor = __BuildControl__control2()
            parser.AddParsedSubObject(restoreAnchor)
            ' Closes the nested tables and rows around the toolbar, then opens a full-height,
            ' left-aligned row and cell that hold MainDiv and the hidden fields.
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl("</td>" & vbCrLf & "</tr></table></td></tr></table>" & vbCrLf & " </td></tr></table>" & vbCrLf & " </td></tr></table>" & vbCrLf & " </td></tr>" & vbCrLf & "<tr><td style=""text-align:left; height:100%;"">" & vbCrLf))
            mainDivControl = __BuildControlMainDiv()
            parser.AddParsedSubObject(mainDivControl)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbCrLf))
            tpChangedField = __BuildControlhdnTPChanged()
            parser.AddParsedSubObject(tpChangedField)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
            nodeIdField = __BuildControlhdnNodeId()
            parser.AddParsedSubObject(nodeIdField)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
            originalGraphField = __BuildControlhdnOriginalGraph()
            parser.AddParsedSubObject(originalGraphField)
            ' Closes the cell and the tables that are still open, ending the content markup.
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "</td></tr> " & vbCrLf & vbCrLf & " </table>" & vbCrLf & " </td>                                      " & vbCrLf & " </tr>" & vbCrLf & " </table>" & vbCrLf & vbCrLf))
        End Sub

        ''' <summary>
        ''' Sets the master page first, because content for ContentPlaceHolder1 is only valid once a
        ''' master is set. EnableEventValidation False means posted values, such as drop-down
        ''' selections, are not checked against what the server rendered.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As graph_mmnodalgraph_aspx)
            __ctrl.MasterPageFile = "~/MasterPage.master"
            __ctrl.EnableEventValidation = False
            ' Runs before any content is built, so an override in the inherited class can set the
            ' culture before the controls are created.
            Me.InitializeCulture()
            ' The content is not built here. It is registered as a template that the master page
            ' instantiates into its ContentPlaceHolder1.
            Me.AddContentTemplate("ContentPlaceHolder1", New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContentID)))
            Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbCrLf & vbCrLf))
        End Sub

        ''' <summary>
        ''' Order matters: the string resource pointer must be set before __BuildControlTree,
        ''' because the content builder reads literal markup from it. ValidateInput then turns on
        ''' request validation for form, query string and cookie values.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 589865215
        End Function

        ''' <summary>
        ''' Only hands the request to the base class, which runs the full page life cycle.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
