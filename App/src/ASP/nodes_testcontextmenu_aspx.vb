' Renders a page whose whole body is one literal block, read from a string resource shared by all
' instances and placed in the master page's "ContentPlaceHolder1". The constructor fills the
' shared state once per application domain: the string resource and a wrapped list of file
' dependencies. FrameworkInitialize then points the page at that resource, builds the control
' tree, attaches the dependencies and validates request input.
Imports System.Web.UI

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class nodes_testcontextmenu_aspx
        Inherits Global.Nodes_TestContextMenu

        ''' <summary>
        ''' Set after the shared resource and dependencies are loaded, so later instances skip that
        ''' work.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Nodes/TestContextMenu.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' Bound 35 gives 36 slots, one per listed path: this page, its master page and
                ' user controls, each with its code file, all registered as file dependencies of
                ' the page.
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
                dependencies(12) = "~/Nodes/TestContextMenu.aspx.vb"
                dependencies(13) = "~/Controls/Documents.ascx.vb"
                dependencies(14) = "~/Nodal Display/Alerts.ascx"
                dependencies(15) = "~/Controls/favourites.ascx.vb"
                dependencies(16) = "~/Nodal Display/Alerts.ascx.vb"
                dependencies(17) = "~/MasterPage.master.vb"
                dependencies(18) = "~/Nodal Display/Metrics.ascx"
                dependencies(19) = "~/Controls/Alerts.ascx.vb"
                dependencies(20) = "~/Controls/favourites.ascx"
                dependencies(21) = "~/Controls/Alerts.ascx"
                dependencies(22) = "~/Nodes/TestContextMenu.aspx"
                dependencies(23) = "~/Controls/MyData.ascx"
                dependencies(24) = "~/Main Controls/navigationbar.ascx"
                dependencies(25) = "~/Nodal Display/Nodes.ascx"
                dependencies(26) = "~/Main Controls/DocumentArea.ascx"
                dependencies(27) = "~/Nodal Display/Metrics.ascx.vb"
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
            ' ScriptTimeout is in seconds, so 30,000,000 seconds is about 347 days.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False stops handlers such as Page_Load from being wired up by name.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlContentID(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' Takes 4601 characters from offset 0 of the string resource set in
            ' FrameworkInitialize; True flags the text as ASCII-only.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 4601, True))
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As nodes_testcontextmenu_aspx)
            __ctrl.MasterPageFile = "~/MasterPage.master"
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            ' The master page runs this template when it creates the placeholder, and the template
            ' adds the literal block.
            Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContentID)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Must come before the control tree is built, because the literal created there reads
            ' from this resource pointer.
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on validation of form, query string and cookie values when they are read.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1005266328
        End Function

        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Passes the request straight to the base page's processing.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
