' Serves the page at ~/testpage.aspx on top of the testpage class, with session state enabled
' through IRequiresSessionState. The first constructor call in the application domain builds a
' shared list of the 36 files the page depends on. Every instance then registers that list in
' FrameworkInitialize, after building its control tree. The tree names the master page and adds
' one block of static markup, and request input validation is switched on last.
Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class testpage_aspx
        Inherits Global.testpage
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by all instances, so only the first constructed page fills __fileDependencies and
        ''' later ones reuse the stored list.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/testpage.aspx"
            If Not __initialized Then
                ' An upper bound of 35 gives 36 slots, indices 0 through 35, one per path below.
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
                dependencies(18) = "~/Controls/Alerts.ascx.vb"
                dependencies(19) = "~/Controls/favourites.ascx"
                dependencies(20) = "~/Controls/Alerts.ascx"
                dependencies(21) = "~/testpage.aspx.vb"
                dependencies(22) = "~/Controls/MyData.ascx"
                dependencies(23) = "~/Main Controls/navigationbar.ascx"
                dependencies(24) = "~/Nodal Display/Nodes.ascx"
                dependencies(25) = "~/Main Controls/DocumentArea.ascx"
                dependencies(26) = "~/Nodal Display/Metrics.ascx.vb"
                dependencies(27) = "~/Main Controls/header.ascx"
                dependencies(28) = "~/testpage.aspx"
                dependencies(29) = "~/Nodal Display/Nodes.ascx.vb"
                dependencies(30) = "~/Main Controls/footer.ascx.vb"
                dependencies(31) = "~/Controls/Nodes.ascx"
                dependencies(32) = "~/Controls/Metrics.ascx.vb"
                dependencies(33) = "~/Nodal Display/Documents.ascx"
                dependencies(34) = "~/Nodal Display/Documents.ascx.vb"
                dependencies(35) = "~/MasterPage.master"
                ' Wrapped once here so that FrameworkInitialize can pass the same object to
                ' AddWrappedFileDependencies on every request.
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds, so 30000000 is roughly 347 days; this runs on every
            ' construction, not only the first.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers such as Page_Load are not bound by name and must be wired
        ''' explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As testpage_aspx)
            ' Set inside FrameworkInitialize, before the master page is applied to the page.
            __ctrl.MasterPageFile = "~/MasterPage.master"
            __ctrl.EnableEventValidation = False
            InitializeCulture()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            ' This literal is the only child added to the parsed tree and is emitted as-is with
            ' CRLF line breaks.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<html>" & vbCrLf & "<body oncontext></body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            ' The control tree is built before the dependencies are added, and ValidateInput comes
            ' last so it covers later reads of form, query string and cookie values.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            ' A fixed value, so every instance reports the same type hash.
            Return 1236230536
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Adds nothing of its own and leaves all request handling to the base page.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
