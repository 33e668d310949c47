' Builds the MyInformation page's controls at run time and ties them to the fields declared in
' FavouritesNodes_MyInformation. The first construction reads a string resource and a list of
' source-file dependencies into shared fields. Later instances reuse both. FrameworkInitialize
' then points literal creation at that resource, builds the tree, registers the dependencies and
' enables request validation. The tree attaches the master page and registers a template for
' ContentPlaceHolder1. When the template is instantiated, it adds resource markup, a MyData user
' control stored in NodalDisplayArea, a hidden input stored in hdnNodeID, and closing table
' markup.
Imports System.Runtime.CompilerServices
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    <CompilerGlobalScope()>
    Public Class favouritesnodes_myinformation_aspx
        Inherits Global.FavouritesNodes_MyInformation
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared one-time flag, so the resource read and dependency setup run only for the first
        ''' instance in the application domain.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Filled once by ReadStringResource; FrameworkInitialize hands it to
        ''' SetStringResourcePointer so resource-based literals can read slices of it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the dependency list, attached to every instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/FavouritesNodes/MyInformation.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' New String(35) gives 36 elements, indexes 0 to 35, matching the assignments
                ' below; adding a dependency means enlarging this bound.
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
                dependencies(17) = "~/FavouritesNodes/MyInformation.aspx.vb"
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
                dependencies(32) = "~/Nodal Display/Documents.ascx"
                dependencies(33) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(34) = "~/FavouritesNodes/MyInformation.aspx"
                dependencies(35) = "~/MasterPage.master"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30000000 is about 347 days; it is set on every
            ' construction, not only the first.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops ASP.NET from wiring page events by method name, so handlers must
        ''' use Handles clauses on the WithEvents fields.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControlNodalDisplayArea() As controls_mydata_ascx
            Dim ctrl As controls_mydata_ascx = New controls_mydata_ascx()
            ' Assigning the WithEvents field here lets any Handles clauses on NodalDisplayArea
            ' attach to this instance.
            NodalDisplayArea = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "NodalDisplayArea"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhdnNodeID() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            hdnNodeID = ctrl
            ctrl.TemplateControl = Me
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hdnNodeID"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim displayArea As controls_mydata_ascx
            Dim nodeField As HtmlInputHidden
            Dim parser As IParserAccessor = __ctrl
            ' Offset 0 and length 1594 select the resource text emitted before the display area;
            ' it must stay in step with the stored resource.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 1594, True))
            displayArea = __BuildControlNodalDisplayArea()
            parser.AddParsedSubObject(displayArea)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            nodeField = __BuildControlhdnNodeID()
            parser.AddParsedSubObject(nodeField)
            ' These closing tags end a cell, row and table opened in earlier content markup, so
            ' editing one side needs the other.
            parser.AddParsedSubObject(New LiteralControl("</td>                                          " & vbCrLf & "        </tr>" & vbCrLf & "    </table>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As favouritesnodes_myinformation_aspx)
            __ctrl.MasterPageFile = "~/MasterPage.master"
            __ctrl.EnableEventValidation = False
            InitializeCulture()
            ' The content is not built here; the delegate runs when the master page instantiates
            ' ContentPlaceHolder1.
            AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Must precede __BuildControlTree, because the content template reads literals from
            ' this resource pointer.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            ' Enables request validation for the form, query string and cookie values when they
            ' are read.
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Fixed type hash ASP.NET uses when validating view state for this page type.
            Return -78487043
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
