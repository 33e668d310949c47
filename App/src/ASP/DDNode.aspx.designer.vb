Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ZenleVan

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class nodes_ddnode_aspx
        Inherits Global.Nodes_DDNode
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Nodes/DDNode.aspx"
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
                dependencies(9) = "~/Controls/Nodes.ascx.vb"
                dependencies(10) = "~/Nodal Display/MyData.ascx"
                dependencies(11) = "~/Main Controls/NodalDisplayArea.ascx.vb"
                dependencies(12) = "~/Controls/Documents.ascx.vb"
                dependencies(13) = "~/Nodes/DDNode.aspx"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/MasterPage.master.vb"
                dependencies(18) = "~/Nodal Display/Metrics.ascx"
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
                dependencies(32) = "~/Nodes/DDNode.aspx.vb"
                dependencies(33) = "~/Nodal Display/Documents.ascx"
                dependencies(34) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(35) = "~/MasterPage.master"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function __BuildControldrpNodeType() As DropDownList
            Dim ctrl As New DropDownList()
            drpNodeType = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "drpNodeType"
            ctrl.Width = New Unit(177.0R, UnitType.Pixel)
            ctrl.CssClass = "gText"
            ctrl.AutoPostBack = True
            AddHandler ctrl.SelectedIndexChanged, AddressOf StructureFilter
            Return ctrl
        End Function

        Private Function __BuildControlNodeStructure() As NodeControl.NodesDragNDrop
            Dim ctrl As New NodeControl.NodesDragNDrop()
            NodeStructure = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "NodeStructure"
            ctrl.EnableViewState = False
            ctrl.NodeContainerStyle = "position:absolute;background-color:white;overflow:auto;border:1px solid darkgray; "
            ctrl.ContainerHeight = 460
            ctrl.ContainerWidth = 760
            ctrl.NodeNormalStyle = "position:absolute;width:180px;height:77px;border:2px solid #676352;visibility:hidden;background-color:White;border:1px solid darkgray"
            ctrl.NodeHiddenStyle = "position:absolute;width:180px;height:77px;border:2px solid #EBEBEB;visibility:hidden;background-color:#F3F3F3;border:1px solid darkgray"
            ctrl.NodeDeleteStyle = "position:absolute;width:180px;height:77px;border:2px solid #EBEBEB;visibility:hidden;background-color:#F1F1E4;border:1px solid darkgray"
            ctrl.NodeRelationStyle = "position:absolute;left:0px;top:0px;height:30px;width:300px;visibility:hidden;border:1px solid #000099;background:#C8DABC; text-align:center;"
            ctrl.SynopsisLength = 37
            Return ctrl
        End Function

        Private Sub __BuildControlContentID(ByVal __ctrl As Control)
            Dim dropDown As DropDownList
            Dim structureControl As NodeControl.NodesDragNDrop
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 7968, True))
            dropDown = __BuildControldrpNodeType()
            parser.AddParsedSubObject(dropDown)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(7968, 401, True))
            structureControl = __BuildControlNodeStructure()
            parser.AddParsedSubObject(structureControl)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(8369, 2220, True))
        End Sub

        Private Sub __BuildControlTree(ByVal __ctrl As nodes_ddnode_aspx)
            __ctrl.MasterPageFile = "~/MasterPage.master"
            __ctrl.EnableEventValidation = False
            InitializeCulture()
            AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContentID)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return -1169478673
        End Function

        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
