Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class nodes_nodesproperties_aspx
    Inherits Global.Nodes_NodesProperties

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Nodes/NodesProperties.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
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
            dependencies(9) = "~/Nodal Display/Metrics.ascx"
            dependencies(10) = "~/Nodal Display/MyData.ascx"
            dependencies(11) = "~/Main Controls/NodalDisplayArea.ascx.vb"
            dependencies(12) = "~/Nodes/NodesProperties.aspx.vb"
            dependencies(13) = "~/Controls/Documents.ascx.vb"
            dependencies(14) = "~/Nodal Display/Metrics.ascx.vb"
            dependencies(15) = "~/Nodal Display/Alerts.ascx"
            dependencies(16) = "~/Controls/favourites.ascx.vb"
            dependencies(17) = "~/Nodal Display/Alerts.ascx.vb"
            dependencies(18) = "~/MasterPage.master.vb"
            dependencies(19) = "~/Controls/Alerts.ascx.vb"
            dependencies(20) = "~/Controls/favourites.ascx"
            dependencies(21) = "~/Controls/Alerts.ascx"
            dependencies(22) = "~/Controls/MyData.ascx"
            dependencies(23) = "~/Main Controls/navigationbar.ascx"
            dependencies(24) = "~/Nodal Display/Nodes.ascx"
            dependencies(25) = "~/Main Controls/DocumentArea.ascx"
            dependencies(26) = "~/Nodes/NodesProperties.aspx"
            dependencies(27) = "~/Main Controls/header.ascx"
            dependencies(28) = "~/Nodal Display/Nodes.ascx.vb"
            dependencies(29) = "~/Main Controls/footer.ascx.vb"
            dependencies(30) = "~/Controls/Nodes.ascx"
            dependencies(31) = "~/Controls/Metrics.ascx.vb"
            dependencies(32) = "~/Nodal Display/Documents.ascx"
            dependencies(33) = "~/Nodal Display/Documents.ascx.vb"
            dependencies(34) = "~/Controls/Nodes.ascx.vb"
            dependencies(35) = "~/MasterPage.master"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlImgNodeStructure() As ImageButton
        Dim ctrl As ImageButton = New ImageButton()
        ImgNodeStructure = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ImageAlign = ImageAlign.Middle
        ctrl.ID = "ImgNodeStructure"
        ctrl.ImageUrl = "~/images/btn_structure.jpg"
        ctrl.ToolTip = "Click to view the graphical structure for this node."
        AddHandler ctrl.Click, AddressOf NodeStructureTransfer
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlImgNodeStatusUpdateSubNodes() As ImageButton
        Dim ctrl As ImageButton = New ImageButton()
        ImgNodeStatusUpdateSubNodes = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ImageAlign = ImageAlign.Middle
        ctrl.ID = "ImgNodeStatusUpdateSubNodes"
        ctrl.ImageUrl = "~/images/btn_send_status.jpg"
        ctrl.ToolTip = "Click to send a status update request to all sub-nodes."
        AddHandler ctrl.Click, AddressOf NavigateToNodeStatusRequest
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlImgNodeStatusUpdate() As ImageButton
        Dim ctrl As ImageButton = New ImageButton()
        ImgNodeStatusUpdate = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ImageAlign = ImageAlign.Middle
        ctrl.ID = "ImgNodeStatusUpdate"
        ctrl.ImageUrl = "~/images/btn_updstatus.jpg"
        ctrl.ToolTip = "Click to update status of the node on screen"
        AddHandler ctrl.Click, AddressOf NavigateToNodeStausReport
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlImgNodeFavourite() As ImageButton
        Dim ctrl As ImageButton = New ImageButton()
        ImgNodeFavourite = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ImageAlign = ImageAlign.Middle
        ctrl.ID = "ImgNodeFavourite"
        ctrl.ImageUrl = "~/images/btn_addtofav.jpg"
        ctrl.ToolTip = "Click to add the node to the user favourite"
        AddHandler ctrl.Click, AddressOf AddNodeToFavourite
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlImgNodeGrant() As ImageButton
        Dim ctrl As ImageButton = New ImageButton()
        ImgNodeGrant = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ImageAlign = ImageAlign.Middle
        ctrl.ID = "ImgNodeGrant"
        ctrl.ImageUrl = "~/images/btn_grant_green.jpg"
        ctrl.ToolTip = "Click to provide the grant to user"
        AddHandler ctrl.Click, AddressOf NavigateToGrant
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtDescription() As TextBox
        Dim ctrl As TextBox = New TextBox()
        txtDescription = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtDescription"
        ctrl.CssClass = "gTextField"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "Width:234px;")
        ctrl.MaxLength = 80
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldrpNodeType() As DropDownList
        Dim ctrl As DropDownList = New DropDownList()
        drpNodeType = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpNodeType"
        ctrl.CssClass = "gDropDownList"
        ctrl.Width = New Unit(234.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltxtSynopsis() As TextBox
        Dim ctrl As TextBox = New TextBox()
        txtSynopsis = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtSynopsis"
        ctrl.TextMode = TextBoxMode.MultiLine
        ctrl.CssClass = "gText"
        ctrl.Height = New Unit(68.0R, UnitType.Pixel)
        ctrl.Width = New Unit(300.0R, UnitType.Pixel)
        ctrl.BackColor = System.Drawing.Color.White
        ctrl.BorderColor = System.Drawing.Color.FromArgb(224, 224, 224)
        ctrl.BorderWidth = New Unit(1.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlimgNode() As WebControls.Image
        Dim ctrl As WebControls.Image = New WebControls.Image()
        imgNode = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "imgNode"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "height:100px; width:100px; border:1px;border-color:Gray; border-style:solid;")
        ctrl.ImageUrl = "~/images/F-m.gif"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlFileUpd() As FileUpload
        Dim ctrl As FileUpload = New FileUpload()
        FileUpd = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "FileUpd"
        ctrl.CssClass = "gTextField"
        ctrl.EnableViewState = True
        ctrl.Height = New Unit(18.0R, UnitType.Pixel)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As ListItem
        Dim item As ListItem = New ListItem()
        item.Value = "A"
        item.Text = "Active"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As ListItem
        Dim item As ListItem = New ListItem()
        item.Value = "H"
        item.Text = "Hidden"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As ListItem
        Dim item As ListItem = New ListItem()
        item.Value = "D"
        item.Text = "Deactivated"
        Return item
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As ListItemCollection)
        Dim activeItem As ListItem = __BuildControl__control3()
        __ctrl.Add(activeItem)
        Dim hiddenItem As ListItem = __BuildControl__control4()
        __ctrl.Add(hiddenItem)
        Dim deactivatedItem As ListItem = __BuildControl__control5()
        __ctrl.Add(deactivatedItem)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldrpStatus() As DropDownList
        Dim ctrl As DropDownList = New DropDownList()
        drpStatus = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpStatus"
        ctrl.CssClass = "gDropDownList"
        ctrl.Width = New Unit(200.0R, UnitType.Pixel)
        __BuildControl__control2(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldrpOwner() As DropDownList
        Dim ctrl As DropDownList = New DropDownList()
        drpOwner = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "drpOwner"
        ctrl.Width = New Unit(200.0R, UnitType.Pixel)
        ctrl.CssClass = "gDropDownList"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblCreationDetails() As Label
        Dim ctrl As Label = New Label()
        lblCreationDetails = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblCreationDetails"
        ctrl.Text = ChrW(&HA0) & " Creation Details " & ChrW(&HA0)
        ctrl.CssClass = "gNormalText"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "position:absolute; margin-top:-10px;background-color:#FFFFFF")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblCreationDetailValue() As Label
        Dim ctrl As Label = New Label()
        lblCreationDetailValue = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblCreationDetailValue"
        ctrl.CssClass = "gNormalText"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPanelParent() As Panel
        Dim ctrl As Panel = New Panel()
        PanelParent = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "PanelParent"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "text-align:center;")
        ctrl.Height = New Unit(100.0R, UnitType.Percentage)
        ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        ctrl.ScrollBars = ScrollBars.Auto
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "      "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPanelSibling() As Panel
        Dim ctrl As Panel = New Panel()
        PanelSibling = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "PanelSibling"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "text-align:center;")
        ctrl.Height = New Unit(100.0R, UnitType.Percentage)
        ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        ctrl.ScrollBars = ScrollBars.Auto
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "       "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnNewChild() As HtmlInputButton
        Dim ctrl As HtmlInputButton = New HtmlInputButton()
        btnNewChild = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btnNewChild"
        ctrl.Value = "New Child"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
        CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:window.open('NewChildNode.aspx','NewNodeWindow','height=150,width=350,status=1,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0'); ")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlPanelChild() As Panel
        Dim ctrl As Panel = New Panel()
        PanelChild = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "PanelChild"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "text-align:center;")
        ctrl.Height = New Unit(100.0R, UnitType.Percentage)
        ctrl.Width = New Unit(100.0R, UnitType.Percentage)
        ctrl.ScrollBars = ScrollBars.Auto
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                       <br />" & vbCrLf & "            <div style=""text-align:right;"">" & vbCrLf & "            "))
        Dim newChildButton As HtmlInputButton = __BuildControlbtnNewChild()
        parser.AddParsedSubObject(newChildButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "          </div>"))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlMainPanel() As HtmlGenericControl
        Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        MainPanel = ctrl
        ctrl.TemplateControl = Me
        ctrl.ID = "MainPanel"
        ctrl.EnableViewState = True
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width:100%")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "     "))
        Dim parentPanel As Panel = __BuildControlPanelParent()
        parser.AddParsedSubObject(parentPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "            "))
        Dim siblingPanel As Panel = __BuildControlPanelSibling()
        parser.AddParsedSubObject(siblingPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "         "))
        Dim childPanel As Panel = __BuildControlPanelChild()
        parser.AddParsedSubObject(childPanel)
        parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & vbCrLf & "  "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnSave() As Button
        Dim ctrl As Button = New Button()
        btnSave = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnSave"
        ctrl.Text = "Save"
        ctrl.CssClass = "gButton"
        ctrl.OnClientClick = "return validateSave();"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlButton1() As HtmlInputButton
        Dim ctrl As HtmlInputButton = New HtmlInputButton()
        Button1 = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "Button1"
        ctrl.Value = "Cancel"
        CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "javascript:history.back();")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "gButton")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlBtnDelete() As Button
        Dim ctrl As Button = New Button()
        BtnDelete = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "BtnDelete"
        ctrl.Text = "Delete"
        ctrl.CssClass = "gButton"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContentID(ByVal __ctrl As Control)
        Dim structureButton As ImageButton = __BuildControlImgNodeStructure()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(structureButton)
        parser.AddParsedSubObject(__BuildControlImgNodeStatusUpdateSubNodes())
        parser.AddParsedSubObject(__BuildControlImgNodeStatusUpdate())
        parser.AddParsedSubObject(__BuildControlImgNodeFavourite())
        parser.AddParsedSubObject(__BuildControlImgNodeGrant())
        parser.AddParsedSubObject(__BuildControltxtDescription())
        parser.AddParsedSubObject(__BuildControldrpNodeType())
        parser.AddParsedSubObject(__BuildControltxtSynopsis())
        parser.AddParsedSubObject(__BuildControlimgNode())
        parser.AddParsedSubObject(__BuildControlFileUpd())
        parser.AddParsedSubObject(__BuildControldrpStatus())
        parser.AddParsedSubObject(__BuildControldrpOwner())
        parser.AddParsedSubObject(__BuildControllblCreationDetails())
        parser.AddParsedSubObject(__BuildControllblCreationDetailValue())
        parser.AddParsedSubObject(__BuildControlMainPanel())
        parser.AddParsedSubObject(__BuildControlbtnSave())
        parser.AddParsedSubObject(__BuildControlButton1())
        parser.AddParsedSubObject(__BuildControlBtnDelete())
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContentID))
    End Sub

    Private Sub __RenderContentID(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        Me.WriteUTF8ResourceString(__w, 0, 4648, True)
        __w.Write(ParamNodeString)
        Me.WriteUTF8ResourceString(__w, 4648, 676, True)
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write("&nbsp;" & vbCrLf & "                        ")
        parameterContainer.Controls(1).RenderControl(__w)
        __w.Write("&nbsp;" & vbCrLf & "                        ")
        parameterContainer.Controls(2).RenderControl(__w)
        __w.Write(vbCrLf & "                        ")
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write(vbCrLf & "                        ")
        parameterContainer.Controls(4).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 5324, 311, True)
        parameterContainer.Controls(5).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 5635, 295, True)
        parameterContainer.Controls(6).RenderControl(__w)
        __w.Write("</td> </tr>" & vbCrLf & "   <tr><td style=""vertical-align:top"" class=""gBoldBlackText"">Synopsis:</td><td style=""width:366px"">")
        parameterContainer.Controls(7).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 5930, 256, True)
        parameterContainer.Controls(8).RenderControl(__w)
        __w.Write("&nbsp;<br />" & vbCrLf & "         ")
        parameterContainer.Controls(9).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 6186, 538, True)
        parameterContainer.Controls(10).RenderControl(__w)
        __w.Write("</td></tr>" & vbCrLf & "       " & vbCrLf & "    <tr><td style=""vertical-align:top; height: 24px;"" class=""gBoldBlackText"">" & vbCrLf & "        Owner:</td><td style=""height: 24px"">" & vbCrLf & "        ")
        parameterContainer.Controls(11).RenderControl(__w)
        __w.Write("</td></tr></table></td>" & vbCrLf & "     <td style=""width:45%;"">" & vbCrLf & "     <table style=""width:100%; height:9px; border:1px;border-color:Gray; border-style:solid;"" cellpadding=""0"" cellspacing=""0""><tr><td style=""width:100%; height:50px; vertical-align:top;"">" & vbCrLf & "         ")
        parameterContainer.Controls(12).RenderControl(__w)
        __w.Write(vbCrLf & "         <br />&nbsp;" & vbCrLf & "          ")
        parameterContainer.Controls(13).RenderControl(__w)
        __w.Write(vbCrLf & "          </td></tr></table></td></tr> </table> " & vbCrLf & "         " & vbCrLf & "  ")
        parameterContainer.Controls(14).RenderControl(__w)
        __w.Write(vbCrLf & "   <table style=""width:100%; vertical-align:middle;background-color:#EDE6D5"">" & vbCrLf & "   <tr><td style=""height: 20px"" align=""center"">" & vbCrLf & "           ")
        parameterContainer.Controls(15).RenderControl(__w)
        __w.Write(vbCrLf & "             ")
        parameterContainer.Controls(16).RenderControl(__w)
        __w.Write(vbCrLf & "              &nbsp;")
        parameterContainer.Controls(17).RenderControl(__w)
        __w.Write(vbCrLf & "          </td></tr>" & vbCrLf & "   </table> " & vbCrLf & "</td></tr></table>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As nodes_nodesproperties_aspx)
        __ctrl.MasterPageFile = "~/MasterPage.master"
        __ctrl.EnableEventValidation = False
        Me.InitializeCulture()
        Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContentID)))
    End Sub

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
        Return 944468346
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
