' Builds and renders an alerts user control: server controls are created in a fixed order, then
' written out between slices of a shared UTF-8 string resource. The constructor loads that
' resource once into shared fields. FrameworkInitialize points the instance at the resource and
' builds the control tree. The render delegate then writes markup and children by index. Children
' are added as maximize link, alert-type list, no-alert label, panel, status field and type field,
' and the renderer depends on exactly that order.
Imports System.Web.UI.WebControls
Namespace ASP
  <System.Runtime.CompilerServices.CompilerGlobalScope()>
  Partial Public Class controls_alerts_ascx
    Inherits Global.Controls_Alerts

    ''' <summary>
    ''' Shared by all instances. It is set once the first constructor has read the resource, so
    ''' later instances reuse the cached value.
    ''' </summary>
    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
      MyBase.New()
      Me.AppRelativeVirtualPath = "~/Controls/Alerts.ascx"
      ' Only the first construction reads the resource. FrameworkInitialize relies on
      ' __stringResource already being set here.
      If Not __initialized Then
        __stringResource = Me.ReadStringResource()
        __initialized = True
      End If
    End Sub

    ''' <summary>
    ''' False means handlers named like Page_Load are not bound automatically by name.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
      Get
        Return False
      End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlMaxbtnLink() As System.Web.UI.HtmlControls.HtmlAnchor
      Dim ctrl As System.Web.UI.HtmlControls.HtmlAnchor = New System.Web.UI.HtmlControls.HtmlAnchor()
      MaxbtnLink = ctrl
      ctrl.ID = "MaxbtnLink"
      Dim parser As System.Web.UI.IParserAccessor = ctrl
      ' The image markup becomes the anchor's only child, so the link renders as a clickable icon.
      parser.AddParsedSubObject(New System.Web.UI.LiteralControl("<img src=""images/Close_Icon.gif"" id=""AlertsMaxImage"" width=""16"" height=""13"" style=""border:0;"" alt=""Click to maximize""/>"))
      Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldrpAlertType() As System.Web.UI.WebControls.DropDownList
      Dim ctrl As System.Web.UI.WebControls.DropDownList = New System.Web.UI.WebControls.DropDownList()
      drpAlertType = ctrl
      ' The theme skin is applied first, so the CssClass and Width assigned afterwards replace any
      ' skin values for those properties.
      ctrl.ApplyStyleSheetSkin(Me.Page)
      ctrl.ID = "drpAlertType"
      ctrl.CssClass = "gDropDownList"
      Dim sizedCtrl As System.Web.UI.WebControls.DropDownList = ctrl
      Dim width As System.Web.UI.WebControls.Unit = New System.Web.UI.WebControls.Unit(282.0R, System.Web.UI.WebControls.UnitType.Pixel)
      sizedCtrl.Width = width
      ' Each selection change posts the form back to the server.
      ctrl.AutoPostBack = True
      Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblNoAlert() As System.Web.UI.WebControls.Label
      Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
      lblNoAlert = ctrl
      ctrl.ApplyStyleSheetSkin(Me.Page)
      ctrl.ID = "lblNoAlert"
      ctrl.CssClass = "gNormalText"
      ctrl.Text = "There are no action items to display"
      ' Hidden by default. While Visible is False, its RenderControl call in the renderer writes
      ' nothing.
      ctrl.Visible = False
      Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlMMPanel() As System.Web.UI.WebControls.Panel
      Dim ctrl As System.Web.UI.WebControls.Panel = New System.Web.UI.WebControls.Panel()
      MMPanel = ctrl
      ctrl.ApplyStyleSheetSkin(Me.Page)
      ctrl.ID = "MMPanel"
      ' Set as a raw style attribute, so the panel spans 97% of its container's width.
      CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "width:97%;")
      Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhndAlertStatus() As System.Web.UI.HtmlControls.HtmlInputHidden
      Dim ctrl As System.Web.UI.HtmlControls.HtmlInputHidden = New System.Web.UI.HtmlControls.HtmlInputHidden()
      hndAlertStatus = ctrl
      CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
      ctrl.ID = "hndAlertStatus"
      Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhnddrpAlertType() As System.Web.UI.HtmlControls.HtmlInputHidden
      Dim ctrl As System.Web.UI.HtmlControls.HtmlInputHidden = New System.Web.UI.HtmlControls.HtmlInputHidden()
      hnddrpAlertType = ctrl
      CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
      ctrl.ID = "hnddrpAlertType"
      ' Starts at "0", so the field carries a value before any alert type is chosen.
      ctrl.Value = "0"
      Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As controls_alerts_ascx)
      Dim maxLink As System.Web.UI.HtmlControls.HtmlAnchor = __BuildControlMaxbtnLink()
      Dim alertTypeList As System.Web.UI.WebControls.DropDownList
      Dim noAlertLabel As System.Web.UI.WebControls.Label
      Dim alertPanel As System.Web.UI.WebControls.Panel
      Dim alertStatusField As System.Web.UI.HtmlControls.HtmlInputHidden
      Dim alertTypeField As System.Web.UI.HtmlControls.HtmlInputHidden
      ' Each AddParsedSubObject call appends to Controls. Indices 0 to 5 here are the ones
      ' __Render__control1 reads, so reordering or inserting calls changes which control renders
      ' at each spot.
      Dim parser As System.Web.UI.IParserAccessor = __ctrl
      parser.AddParsedSubObject(maxLink)
      alertTypeList = __BuildControldrpAlertType()
      parser.AddParsedSubObject(alertTypeList)
      noAlertLabel = __BuildControllblNoAlert()
      parser.AddParsedSubObject(noAlertLabel)
      alertPanel = __BuildControlMMPanel()
      parser.AddParsedSubObject(alertPanel)
      alertStatusField = __BuildControlhndAlertStatus()
      parser.AddParsedSubObject(alertStatusField)
      alertTypeField = __BuildControlhnddrpAlertType()
      parser.AddParsedSubObject(alertTypeField)
      ' Replaces default child rendering, so children appear only where __Render__control1
      ' explicitly renders them.
      __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __Render__control1))
    End Sub

    Private Sub __Render__control1(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
      ' Resource slices are contiguous: 0+1057=1057, 1057+520=1577, 1577+777=2354, 2354+562=2916.
      ' The FEV=ALE branch skips the 1057–1577 slice and Controls(0), writing a literal restore
      ' cell instead.
      Me.WriteUTF8ResourceString(__w, 0, 1057, True)
      ' When FEV is absent the comparison is False, so the normal branch renders the maximize
      ' link.
      If Request.QueryString("FEV") = "ALE" Then
        __w.Write(vbCrLf & "                               <td colspan=""2""><a href=""#""><img src=""images/Max_Icon.gif"" width=""16"" height=""13"" style=""border:0;""  alt=""Click to restore"" onclick =""Restore_Window();""  /></a></td>" & vbCrLf & "                            ")
      Else
        Me.WriteUTF8ResourceString(__w, 1057, 520, True)
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write("</td>" & vbCrLf & "                            ")
      End If
      Me.WriteUTF8ResourceString(__w, 1577, 777, True)
      parameterContainer.Controls(1).RenderControl(__w)
      Me.WriteUTF8ResourceString(__w, 2354, 562, True)
      parameterContainer.Controls(2).RenderControl(__w)
      __w.Write(vbCrLf & "            ")
      parameterContainer.Controls(3).RenderControl(__w)
      Me.WriteUTF8ResourceString(__w, 2916, 313, True)
      parameterContainer.Controls(4).RenderControl(__w)
      __w.Write(vbCrLf & "  ")
      parameterContainer.Controls(5).RenderControl(__w)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
      MyBase.FrameworkInitialize()
      ' Must run before __BuildControlTree and rendering, so WriteUTF8ResourceString reads from
      ' the cached resource starting at offset 0.
      Me.SetStringResourcePointer(__stringResource, 0)
      __BuildControlTree(Me)
    End Sub

  End Class
End Namespace
