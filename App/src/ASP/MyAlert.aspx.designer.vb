Option Strict On
Option Explicit On

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class myalert_aspx
        Inherits Global.MyAlert

        Private Shared __initialized As Boolean

        Private Shared __stringResource As Object

        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/MyAlert.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies() As String = New String(35) {}
                dependencies(0) = "~/Main Controls/navigationbar.ascx.vb"
                dependencies(1) = "~/Controls/Metrics.ascx"
                dependencies(2) = "~/Main Controls/NodalDisplayArea.ascx"
                dependencies(3) = "~/Nodal Display/MyData.ascx.vb"
                dependencies(4) = "~/Main Controls/header.ascx.vb"
                dependencies(5) = "~/Main Controls/DocumentArea.ascx.vb"
                dependencies(6) = "~/Controls/MyData.ascx.vb"
                dependencies(7) = "~/MyAlert.aspx"
                dependencies(8) = "~/Main Controls/footer.ascx"
                dependencies(9) = "~/Controls/Nodes.ascx.vb"
                dependencies(10) = "~/Nodal Display/MyData.ascx"
                dependencies(11) = "~/Main Controls/NodalDisplayArea.ascx.vb"
                dependencies(12) = "~/Controls/Documents.ascx.vb"
                dependencies(13) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/MyAlert.aspx.vb"
                dependencies(18) = "~/MasterPage.master.vb"
                dependencies(19) = "~/Nodal Display/Metrics.ascx"
                dependencies(20) = "~/Controls/Alerts.ascx.vb"
                dependencies(21) = "~/Controls/favourites.ascx"
                dependencies(22) = "~/Controls/Alerts.ascx"
                dependencies(23) = "~/Controls/MyData.ascx"
                dependencies(24) = "~/Main Controls/navigationbar.ascx"
                dependencies(25) = "~/Nodal Display/Nodes.ascx"
                dependencies(26) = "~/Main Controls/DocumentArea.ascx"
                dependencies(27) = "~/Controls/Documents.ascx"
                dependencies(28) = "~/Main Controls/header.ascx"
                dependencies(29) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(30) = "~/Main Controls/footer.ascx.vb"
                dependencies(31) = "~/Controls/Nodes.ascx"
                dependencies(32) = "~/Controls/Metrics.ascx.vb"
                dependencies(33) = "~/Nodal Display/Documents.ascx"
                dependencies(34) = "~/Nodal Display/Documents.ascx.vb"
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
        Private Function __BuildControlNodalDisplayArea() As Global.ASP.controls_alerts_ascx
            Dim __ctrl As Global.ASP.controls_alerts_ascx
            __ctrl = New Global.ASP.controls_alerts_ascx()
            Me.NodalDisplayArea = __ctrl
            __ctrl.InitializeAsUserControl(Me.Page)
            __ctrl.ID = "NodalDisplayArea"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnNodeID() As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim __ctrl As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            __ctrl = New Global.System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hdnNodeID = __ctrl
            __ctrl.TemplateControl = Me
            CType(__ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnNodeID"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim __ctrl1 As Global.ASP.controls_alerts_ascx
            Dim __ctrl2 As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 827, True))
            __ctrl1 = Me.__BuildControlNodalDisplayArea()
            __parser.AddParsedSubObject(__ctrl1)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
            __ctrl2 = Me.__BuildControlhdnNodeID()
            __parser.AddParsedSubObject(__ctrl2)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & "</div>" & vbCrLf & "</td>                                          " & vbCrLf & "</tr>" & vbCrLf & vbCrLf & "</table>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As myalert_aspx)
            __ctrl.MasterPageFile = "MasterPage.master"
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Me.AddContentTemplate("ContentPlaceHolder1", New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
            Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 505012026
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
