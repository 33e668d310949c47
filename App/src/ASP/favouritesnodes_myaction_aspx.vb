' Builds the MyAction page at run time. The constructor records the page's virtual path and, once
' per application domain through shared fields, loads the page's string resource and the list of
' source files it depends on. FrameworkInitialize then attaches that resource, builds the control
' tree and registers the dependency list. The tree places the page under a master page and fills
' ContentPlaceHolder1 through a template callback, which interleaves resource-backed markup with a
' span, a nodes user control and a hidden input. Each builder stores its control in a field of the
' base class, and Page_Load in that class reads those fields.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class favouritesnodes_myaction_aspx
        Inherits Global.FavouritesNodes_MyAction
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance and set once the first constructor has filled the two fields
        ''' below, so later requests skip reading the resource and rebuilding the dependency list.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/FavouritesNodes/MyAction.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' An upper bound of 35 gives 36 slots, indices 0 through 35, one for each path
                ' below, so adding a path means raising the bound.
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
                dependencies(13) = "~/FavouritesNodes/MyAction.aspx.vb"
                dependencies(14) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(15) = "~/Nodal Display/Alerts.ascx"
                dependencies(16) = "~/Controls/favourites.ascx.vb"
                dependencies(17) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(18) = "~/MasterPage.master.vb"
                dependencies(19) = "~/Nodal Display/Metrics.ascx"
                dependencies(20) = "~/Controls/Alerts.ascx.vb"
                dependencies(21) = "~/Controls/favourites.ascx"
                dependencies(22) = "~/Controls/Alerts.ascx"
                dependencies(23) = "~/Controls/MyData.ascx"
                dependencies(24) = "~/Main Controls/navigationbar.ascx"
                dependencies(25) = "~/Nodal Display/Nodes.ascx"
                dependencies(26) = "~/Main Controls/DocumentArea.ascx"
                dependencies(27) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(28) = "~/Main Controls/header.ascx"
                dependencies(29) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(30) = "~/Main Controls/footer.ascx.vb"
                dependencies(31) = "~/Controls/Nodes.ascx"
                dependencies(32) = "~/Controls/Metrics.ascx.vb"
                dependencies(33) = "~/FavouritesNodes/MyAction.aspx"
                dependencies(34) = "~/Nodal Display/Documents.ascx"
                dependencies(35) = "~/MasterPage.master"
                ' Wrapped once here into the form that AddWrappedFileDependencies takes, and
                ' FrameworkInitialize registers it again for each instance.
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Sits outside the one-time block, so it runs on every construction and each request
            ' gets this timeout, which ScriptTimeout counts in seconds.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops the framework from wiring handlers by method name, so Page_Load
        ''' and Page_Error in the base class fire only through their Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsNodeName() As HtmlGenericControl
            Dim __ctrl As New HtmlGenericControl("span")
            ' Stored in the base class's field before returning, so that Page_Load can set the
            ' span's text.
            Me.sNodeName = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ID = "sNodeName"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlNodalDisplayArea() As nodal_display_nodes_ascx
            Dim __ctrl As New nodal_display_nodes_ascx()
            Me.NodalDisplayArea = __ctrl
            ' Bound to the owning page before it joins the tree, and the field assignment above
            ' lets code in the base class reach it.
            __ctrl.InitializeAsUserControl(Me.Page)
            __ctrl.ID = "NodalDisplayArea"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdnNodeID() As HtmlInputHidden
            Dim __ctrl As New HtmlInputHidden()
            Me.hdnNodeID = __ctrl
            __ctrl.TemplateControl = Me
            ' Sets the type attribute explicitly as the markup would, so the control renders as a
            ' hidden input.
            CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            __ctrl.ID = "hdnNodeID"
            Return __ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim nodeNameControl As HtmlGenericControl
            Dim displayAreaControl As nodal_display_nodes_ascx
            Dim nodeIdControl As HtmlInputHidden
            ' The order of the AddParsedSubObject calls fixes render order: markup, the node-name
            ' span, markup, the nodes user control, whitespace, the hidden node ID and then the
            ' closing table markup.
            Dim __parser As IParserAccessor = __ctrl
            ' Each resource literal is a slice of the string resource given as offset and length.
            ' The first covers characters 0 to 2512, and the second starts at 2513 and runs 831
            ' characters to 3343, so the two slices are contiguous.
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 2513, True))
            nodeNameControl = Me.__BuildControlsNodeName()
            __parser.AddParsedSubObject(nodeNameControl)
            __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2513, 831, True))
            displayAreaControl = Me.__BuildControlNodalDisplayArea()
            __parser.AddParsedSubObject(displayAreaControl)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                           "))
            nodeIdControl = Me.__BuildControlhdnNodeID()
            __parser.AddParsedSubObject(nodeIdControl)
            __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>                                          " & vbCrLf & "                                    </tr>" & vbCrLf & "                                    " & vbCrLf & "                                </table>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As favouritesnodes_myaction_aspx)
            ' The page renders inside this master page, and its ContentPlaceHolder1 content comes
            ' only from the template registered below.
            __ctrl.MasterPageFile = "~/MasterPage.master"
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            ' The content is not built here: CompiledTemplateBuilder later calls
            ' __BuildControlContent1 with the container control that receives it.
            Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Must come before the tree is built, because the resource-based literals in the
            ' content template read their text through this pointer.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 57546839
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
