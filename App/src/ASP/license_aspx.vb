Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    ''' <summary>
    ''' Page class for License.aspx. It derives from license, so the fields and Handles-wired event
    ''' handlers declared there are filled and raised by the control tree built here.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class license_aspx
        Inherits Global.license

        ''' <summary>
        ''' Shared across every instance, so reading the string resource and wrapping the dependency
        ''' list happen only on the first construction; later instances reuse the stored values.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the block of static markup; each CreateResourceBasedLiteralControl call takes a
        ''' start offset and a length into it.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped list of the two files this page depends on, registered with the page in
        ''' FrameworkInitialize on every request.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/License.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/License.aspx"
                dependencies(1) = "~/license.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' With False, handlers are not bound by method name; Page_Load and the button handlers in
        ''' license still run because they use Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControllblMsg() As Label
            Dim ctrl As New Label()
            Me.lblMsg = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "lblMsg"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxt_licenseto() As TextBox
            Dim ctrl As New TextBox()
            Me.txt_licenseto = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txt_licenseto"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 23
            ctrl.Width = New Unit(248.0, UnitType.Pixel)
            ctrl.ReadOnly = True
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxt_key1() As TextBox
            Dim ctrl As New TextBox()
            Me.txt_key1 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txt_key1"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 4
            ctrl.Width = New Unit(32.0, UnitType.Pixel)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxt_key2() As TextBox
            Dim ctrl As New TextBox()
            Me.txt_key2 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txt_key2"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 4
            ctrl.Width = New Unit(32.0, UnitType.Pixel)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxt_key3() As TextBox
            Dim ctrl As New TextBox()
            Me.txt_key3 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txt_key3"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 4
            ctrl.Width = New Unit(32.0, UnitType.Pixel)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxt_key4() As TextBox
            Dim ctrl As New TextBox()
            Me.txt_key4 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txt_key4"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 4
            ctrl.Width = New Unit(32.0, UnitType.Pixel)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxt_key5() As TextBox
            Dim ctrl As New TextBox()
            Me.txt_key5 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txt_key5"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 4
            ctrl.Width = New Unit(32.0, UnitType.Pixel)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltxt_key6() As TextBox
            Dim ctrl As New TextBox()
            Me.txt_key6 = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "txt_key6"
            ctrl.CssClass = "gTextField"
            ctrl.MaxLength = 4
            ctrl.Width = New Unit(32.0, UnitType.Pixel)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlBtnOK() As Button
            Dim ctrl As New Button()
            Me.BtnOK = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "BtnOK"
            ctrl.Text = "Ok"
            ctrl.Width = New Unit(120.0, UnitType.Pixel)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlbtnGetSerialKey() As Button
            Dim ctrl As New Button()
            Me.btnGetSerialKey = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btnGetSerialKey"
            ctrl.Text = "Get Serial Key"
            ctrl.Width = New Unit(120.0, UnitType.Pixel)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlloginfrm() As HtmlForm
            Dim ctrl As New HtmlForm()
            Me.loginfrm = ctrl
            ctrl.ID = "loginfrm"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 2147, True))
            parser.AddParsedSubObject(Me.__BuildControllblMsg())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2147, 417, True))
            parser.AddParsedSubObject(Me.__BuildControltxt_licenseto())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2564, 430, True))
            parser.AddParsedSubObject(Me.__BuildControltxt_key1())
            ' Only whitespace goes between key boxes; key3 and key4 are added back to back with no
            ' separator.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(Me.__BuildControltxt_key2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(Me.__BuildControltxt_key3())
            parser.AddParsedSubObject(Me.__BuildControltxt_key4())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(Me.__BuildControltxt_key5())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(Me.__BuildControltxt_key6())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2994, 417, True))
            parser.AddParsedSubObject(Me.__BuildControlBtnOK())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
            parser.AddParsedSubObject(Me.__BuildControlbtnGetSerialKey())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3411, 691, True))
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As license_aspx)
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Dim parser As IParserAccessor = __ctrl
            ' The slice from 4102, length 298, renders before the form; the closing body and html
            ' tags follow it as a plain literal.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4102, 298, True))
            Dim form As HtmlForm = Me.__BuildControlloginfrm()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            ' The string resource pointer must be set before the tree is built, because every
            ' resource-based literal reads from it.
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1580295480
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
