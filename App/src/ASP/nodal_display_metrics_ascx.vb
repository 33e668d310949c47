' Builds this user control's content at run time. A string resource is read once into shared
' fields and supplies the static markup, while the code places a postback drop-down list, a
' scrolling div and three hidden inputs between slices of it. FrameworkInitialize runs base setup,
' then points the control at that resource, then builds the tree, because the literal slices read
' from the resource. Each builder also stores its new control in the inherited field of the same
' name, so base-class code can reach it.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class nodal_display_metrics_ascx
        Inherits Global.Nodal_Display_Metrics

        ''' <summary>
        ''' Shared across all instances, so the resource is normally read only on the first
        ''' construction and later instances reuse the stored object.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Nodal Display/Metrics.ascx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                __initialized = True
            End If
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                ' Returning False means handlers such as Page_Load are not wired up by method
                ' name, so events must be attached explicitly.
                Return False
            End Get
        End Property

        <DebuggerNonUserCode>
        Private Function __BuildControldrpDocumentAccess() As DropDownList
            Dim ctrl As New DropDownList()
            drpDocumentAccess = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.CssClass = "gDropDownList"
            ctrl.ID = "drpDocumentAccess"
            ' Any change of selection submits the form at once instead of waiting for another
            ' postback.
            ctrl.AutoPostBack = True
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlMMDIV() As HtmlGenericControl
            Dim ctrl As New HtmlGenericControl("div")
            MMDIV = ctrl
            ctrl.ID = "MMDIV"
            ' The fixed 280 by 550 pixel box with overflow auto keeps long content scrolling
            ' inside the div.
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("style", "width:280px;height:550px;position:relative;overflow:auto")
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhdnDivList() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnDivList = ctrl
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnDivList"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhdnFileList() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnFileList = ctrl
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnFileList"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Function __BuildControlhdnNodeID() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hdnNodeID = ctrl
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnNodeID"
            Return ctrl
        End Function

        <DebuggerNonUserCode>
        Private Sub __BuildControlTree(ByVal __ctrl As nodal_display_metrics_ascx)
            Dim dropDown As DropDownList
            Dim divControl As HtmlGenericControl
            Dim divListField, fileListField, nodeIdField As HtmlInputHidden
            Dim parser As IParserAccessor = __ctrl
            ' Each literal is a start and length in the shared resource, and the slices are
            ' contiguous: 0+5983=5983, 5983+917=6900, 6900+2003=8903, ending at 8903+1134=10037.
            ' The call order sets the render order.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 5983, True))
            dropDown = __BuildControldrpDocumentAccess()
            parser.AddParsedSubObject(dropDown)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5983, 917, True))
            divControl = __BuildControlMMDIV()
            parser.AddParsedSubObject(divControl)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(6900, 2003, True))
            divListField = __BuildControlhdnDivList()
            parser.AddParsedSubObject(divListField)
            ' The short whitespace runs between the hidden inputs are built directly rather than
            ' read from the resource.
            parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "                                    "))
            fileListField = __BuildControlhdnFileList()
            parser.AddParsedSubObject(fileListField)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
            nodeIdField = __BuildControlhdnNodeID()
            parser.AddParsedSubObject(nodeIdField)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8903, 1134, True))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' This must come before building the tree, since the resource-based literals read from
            ' this pointer.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
