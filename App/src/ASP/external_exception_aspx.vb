' Builds the exception page's control tree: a head holding a title and stylesheet link, then a
' form whose table cell holds a logo image, a literal read from a string resource, and a multiline
' text box. The first constructor call fills the shared string resource and file-dependency
' fields, and every instance reuses them. FrameworkInitialize points the page at that resource,
' then builds the tree through __BuildControlTree, which calls the head and form builders. Each
' builder creates its control, stores it in the inherited field where one exists, and adds
' children through IParserAccessor, so the rendered order is the order of the add calls. Page_Load
' in External_Exception then fills the text box.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class external_exception_aspx
        Inherits Global.External_Exception

        ''' <summary>
        ''' Guards the one-time setup in the constructor; while it is False, the shared resource and
        ''' dependency fields are filled, and later instances reuse them.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            ' Set on every instance, outside the one-time block, so each page knows its own
            ' virtual path.
            Me.AppRelativeVirtualPath = "~/External/Exception.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' New String(1) gives two slots, indices 0 and 1, one for the markup file and one
                ' for its code file.
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/External/Exception.aspx"
                dependencies(1) = "~/External/Exception.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                ' With False, the page does not bind Page_Load by name; the Handles Me.Load clause
                ' in External_Exception attaches it instead.
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("Lanmetec Exception......"))
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlLink
            Dim link As New HtmlLink()
            ' rel and type go through IAttributeAccessor as raw attributes, while the link address
            ' uses the typed Href property.
            CType(link, IAttributeAccessor).SetAttribute("rel", "Stylesheet")
            link.Href = "../includes/style.css"
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlHead
            ' The title is added before the link, so it renders first inside the head.
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = __BuildControl__control3()
            Dim link As HtmlLink
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            link = __BuildControl__control4()
            parser.AddParsedSubObject(link)
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlMMLogo() As Image
            Dim logo As New Image()
            ' Assigning the field first lets page code reach the image as MMLogo; the skin is
            ' applied before the ID and URL are set, so these local values win over the skin.
            MMLogo = logo
            logo.ApplyStyleSheetSkin(Me)
            logo.ID = "MMLogo"
            logo.ImageUrl = "~/images/Logo.jpg"
            logo.BorderColor = System.Drawing.SystemColors.Window
            Return logo
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlErrorDets() As TextBox
            Dim details As New TextBox()
            ' Page_Load writes the error text into this field, so the assignment must happen
            ' before the page loads.
            ErrorDets = details
            details.ApplyStyleSheetSkin(Me)
            details.ID = "ErrorDets"
            details.Height = New Unit(164.0, UnitType.Pixel)
            details.TextMode = TextBoxMode.MultiLine
            details.Width = New Unit(508.0, UnitType.Pixel)
            Return details
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim logo As Image
            Dim details As TextBox
            Dim parser As IParserAccessor = form
            ' The opening div, table and cell markup come first, then the logo, the resource
            ' literal, the text box and the closing markup; changing the order changes the HTML.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div style=""background-color:Window; height:100%"" >" & vbCrLf & "    <table>" & vbCrLf & "        <tr>" & vbCrLf & "            <td style=""width: 518px"">"))
            logo = __BuildControlMMLogo()
            parser.AddParsedSubObject(logo)
            ' This literal's text comes from the shared string resource, so it relies on
            ' SetStringResourcePointer having run in FrameworkInitialize.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 521, True))
            details = __BuildControlErrorDets()
            parser.AddParsedSubObject(details)
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "        </tr>" & vbCrLf & "     " & vbCrLf & "    </table>" & vbCrLf & "       " & vbCrLf & "         " & vbCrLf & "    </div>" & vbCrLf & "    "))
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As external_exception_aspx)
            __ctrl.EnableEventValidation = False
            ' Culture is set before any control is built.
            InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            ' The doctype and html start tag are added before the head, so they render first.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            head = __BuildControl__control2()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = __BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' This must run before __BuildControlTree, because the form's resource-based literal
            ' reads through this pointer.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation, so values later read from the form, query string or
            ' cookies are checked when they are accessed.
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 2058982912
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
