' Builds the control tree for the page at ~/Alert/ViewDocument.aspx, which shows a full-width logo
' image and a bold olive-coloured notice that the page is under construction. FrameworkInitialize
' drives construction through BuildControlTree. That method writes the doctype and html markup as
' literals and nests the head and its title. It then adds a form holding the image and label, each
' made by its own Build method, which also fills the inherited Image1, Label1 and form1 fields.
' The shared file-dependency list is computed on the first constructor run and attached to each
' instance afterwards.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class alert_viewdocument_aspx
        Inherits Global.Alert_ViewDocument

        ''' <summary>
        ''' Shared by all instances, so only the first constructor run builds the dependency list
        ''' from the page and its code file; later instances reuse the stored object.
        ''' </summary>
        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Alert/ViewDocument.aspx"
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/Alert/ViewDocument.aspx"
                dependencies(1) = "~/Alert/ViewDocument.aspx.vb"
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' ScriptTimeout is in seconds and is set on every construction, not only the first, so
            ' each request gets this very large limit.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False means handlers such as Page_Load are not wired by name, so the code-behind must
        ''' attach them explicitly, for example with Handles on its WithEvents fields.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("View Document"))
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = BuildTitle()
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildImage1() As Image
            Dim control As New Image()
            ' The inherited field is assigned before configuration so the code-behind can reach
            ' the control. The theme skin is applied before the explicit property settings below,
            ' so those settings override any skin values.
            Image1 = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "Image1"
            control.ImageUrl = "~/images/IPLogo.gif"
            control.Width = New Unit(100.0R, UnitType.Percentage)
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildLabel1() As Label
            Dim control As New Label()
            Label1 = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "Label1"
            control.Font.Bold = True
            Dim fontNames(0) As String
            fontNames(0) = "Tahoma"
            control.Font.Names = fontNames
            control.Font.Size = FontUnit.Larger
            control.ForeColor = System.Drawing.Color.OliveDrab
            control.Text = "This Page is Currently under Construction....."
            control.Width = New Unit(100.0R, UnitType.Percentage)
            control.Font.Underline = False
            Return control
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim image As Image
            Dim label As Label
            Dim parser As IParserAccessor = form
            ' Literal markup and controls are added in document order, and the order of these
            ' calls is the order in which they render.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div>" & vbCrLf & "        "))
            image = BuildImage1()
            parser.AddParsedSubObject(image)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <br />" & vbCrLf & "        "))
            label = BuildLabel1()
            parser.AddParsedSubObject(label)
            parser.AddParsedSubObject(New LiteralControl("</div>" & vbCrLf & "    "))
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal ctrl As alert_viewdocument_aspx)
            ' Event validation is switched off for this page, and the culture is initialised
            ' before any child control is created.
            ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            head = BuildHead()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = BuildForm1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialisation runs first, then the tree is built and the shared
            ' dependencies are attached. ValidateInput then enables checking of form, query string
            ' and cookie values when they are later read.
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns a fixed value rather than computing one, so every instance reports the same
            ' type hash.
            Return -1363815012
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Passes straight to the base; the override only adds the DebuggerNonUserCode
            ' attribute.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
