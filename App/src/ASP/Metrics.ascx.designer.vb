Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class controls_metrics_ascx
    Inherits Global.Controls_Metrics

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Controls/Metrics.ascx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            __initialized = True
        End If
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    '''<summary>
    '''Builds the drpDocumentAccess control.
    '''</summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControldrpDocumentAccess() As DropDownList
        Dim ctrl As New DropDownList()
        drpDocumentAccess = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.CssClass = "gDropDownList"
        ctrl.ID = "drpDocumentAccess"
        ctrl.AutoPostBack = True
        Return ctrl
    End Function

    '''<summary>
    '''Builds the MMDIV control.
    '''</summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlMMDIV() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        MMDIV = ctrl
        ctrl.ID = "MMDIV"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "height:600px;position:relative;width:280px; overflow:auto")
        Return ctrl
    End Function

    '''<summary>
    '''Builds the hdnDivList control.
    '''</summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnDivList() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnDivList = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnDivList"
        Return ctrl
    End Function

    '''<summary>
    '''Builds the hdnFileList control.
    '''</summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnFileList() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnFileList = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnFileList"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As controls_metrics_ascx)
        Dim accessList As DropDownList
        Dim mmDivControl As HtmlGenericControl
        Dim divList As HtmlInputHidden
        Dim fileList As HtmlInputHidden
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 8078, True))
        accessList = __BuildControldrpDocumentAccess()
        parser.AddParsedSubObject(accessList)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8078, 887, True))
        mmDivControl = __BuildControlMMDIV()
        parser.AddParsedSubObject(mmDivControl)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8965, 2408, True))
        divList = __BuildControlhdnDivList()
        parser.AddParsedSubObject(divList)
        parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "                                    "))
        fileList = __BuildControlhdnFileList()
        parser.AddParsedSubObject(fileList)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(11373, 862, True))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
