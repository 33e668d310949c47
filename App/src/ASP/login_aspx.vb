Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class login_aspx
        Inherits Global.login
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Shared across every instance of the page in the application domain; the first
            ' constructor fills the string resource and dependency list and sets the flag, so
            ' later instances reuse both.
            Me.AppRelativeVirtualPath = "~/login.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' New String(3) declares an upper bound of 3, so the array has four slots, one for
                ' each dependency path below.
                Dim dependencies As String() = New String(3) {}
                dependencies(0) = "~/login.aspx"
                dependencies(1) = "~/login.aspx.vb"
                dependencies(2) = "~/Main Controls/footer.ascx"
                dependencies(3) = "~/Main Controls/footer.ascx.vb"
                ' The wrapped list is attached to each page instance in FrameworkInitialize
                ' through AddWrappedFileDependencies.
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Runs on every construction, outside the once-only block; ScriptTimeout is measured
            ' in seconds.
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                ' Returning False stops Page_ methods from being wired by name, so code-behind
                ' handlers need Handles clauses, as loginfrm_Load and Page_Error have.
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControllblMsg() As Label
            Dim ctrl As Label = New Label()
            ' Assigning the new control to the page field lets the code-behind read and write
            ' lblMsg; each builder below follows the same pattern.
            lblMsg = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblMsg"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtUserName() As TextBox
            Dim ctrl As TextBox = New TextBox()
            txtUserName = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtUserName"
            ctrl.CssClass = "gTextField"
            ' The browser caps input at 10 characters; the click handler then trims and
            ' upper-cases the value.
            ctrl.MaxLength = 10
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltxtUserPassword() As TextBox
            Dim ctrl As TextBox = New TextBox()
            txtUserPassword = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txtUserPassword"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 10
            ' Password mode renders the box without its current text, so after a postback the box
            ' shows empty.
            ctrl.TextMode = TextBoxMode.Password
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtlLogin() As ImageButton
            Dim ctrl As ImageButton = New ImageButton()
            btlLogin = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btlLogin"
            ctrl.ImageUrl = "images/mLoginBtn.jpg"
            ctrl.Width = New Unit(97.0R, UnitType.Pixel)
            ctrl.Height = New Unit(21.0R, UnitType.Pixel)
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlucFooter() As main_controls_footer_ascx
            Dim ctrl As main_controls_footer_ascx = New main_controls_footer_ascx()
            ucFooter = ctrl
            ' The footer user control is initialized against the hosting page before its ID is
            ' set, so it builds its own child controls as part of this page.
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "ucFooter"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlloginfrm() As HtmlForm
            Dim form As HtmlForm = New HtmlForm()
            loginfrm = form
            form.ID = "loginfrm"
            Dim msgLabel As Label
            Dim userNameBox As TextBox, passwordBox As TextBox
            Dim loginButton As ImageButton
            Dim footer As main_controls_footer_ascx
            Dim parser As IParserAccessor = form
            ' Static markup comes from one shared string resource as contiguous (offset, length)
            ' slices: 0+2262=2262, 2262+387=2649, 2649+360=3009, 3009+330=3339, 3339+781=4120,
            ' each placed between the controls in render order.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 2262, True))
            msgLabel = __BuildControllblMsg()
            parser.AddParsedSubObject(msgLabel)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2262, 387, True))
            userNameBox = __BuildControltxtUserName()
            parser.AddParsedSubObject(userNameBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2649, 360, True))
            passwordBox = __BuildControltxtUserPassword()
            parser.AddParsedSubObject(passwordBox)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3009, 330, True))
            loginButton = __BuildControlbtlLogin()
            parser.AddParsedSubObject(loginButton)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3339, 781, True))
            footer = __BuildControlucFooter()
            parser.AddParsedSubObject(footer)
            ' This closing literal is not taken from the resource; it closes the table layout
            ' after the footer.
            parser.AddParsedSubObject(New LiteralControl("</td></tr>" & vbCrLf & "        </table>" & vbCrLf & "        </TD></TR></TABLE>" & vbCrLf & "    "))
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As login_aspx)
            ' Postback values for this page are not checked against what was rendered.
            __ctrl.EnableEventValidation = False
            ' Culture is set before any control is built.
            InitializeCulture()
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            ' The page-level prefix is the slice right after the form's slices, 4120+302=4422; the
            ' form and the closing body and html tags follow, and this add order is the render
            ' order.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4120, 302, True))
            form = __BuildControlloginfrm()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>"))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer must be set before the tree is built, because every
            ' CreateResourceBasedLiteralControl call slices that resource.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1135046965
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
