Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    ''' <summary>
    ''' Builds the control tree for ~/Table/GroupOrderNo.aspx on top of Table_GroupOrderNo, filling
    ''' that class's hdnItem and frmGroupOrderNo fields so its Page_Load and Ajax code can use them.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class table_grouporderno_aspx
        Inherits Global.Table_GroupOrderNo

        ''' <summary>
        ''' These shared fields are filled once, on the first construction, and every later instance
        ''' reuses the string resource and the dependency list.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Table/GroupOrderNo.aspx"
            ' Only the first instance reads the string resource and wraps the two file
            ' dependencies (the markup file and its code file); __initialized keeps later
            ' constructions from repeating this work.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/Table/GroupOrderNo.aspx"
                dependencies(1) = "~/Table/GroupOrderNo.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Set in every construction, not only the first, so each request gets this execution
            ' limit, which ASP.NET counts in seconds.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' With False, the framework does not wire Page_Load by its name; the base class hooks it
        ''' through its Handles Me.Load clause instead.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The title text is added as a literal child, so it renders inside the title element.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control3() As HtmlTitle
            Dim title As New HtmlTitle()
            Dim parser As IParserAccessor = title
            parser.AddParsedSubObject(New LiteralControl("Display Group"))
            Return title
        End Function

        ''' <summary>
        ''' HtmlLink has no Rel property, so rel is set as a raw attribute; the relative href
        ''' resolves from the Table folder to the site's includes folder.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control4() As HtmlLink
            Dim link As New HtmlLink()
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            link.Href = "../includes/style.css"
            Return link
        End Function

        ''' <summary>
        ''' The children are added in the order they render: title, stylesheet link, a slice of the
        ''' string resource, then the Lanmetec.js script tag.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControl__control2() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = __BuildControl__control3()
            Dim link As HtmlLink
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            link = __BuildControl__control4()
            parser.AddParsedSubObject(link)
            ' Takes the resource slice at offset 0 with length 3753; the form's slice starts at
            ' offset 3753, so the two slices sit back to back.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 3753, True))
            parser.AddParsedSubObject(New LiteralControl("<script type=""text/javascript"" src=""../JavaScripts/Lanmetec.js""></script>"))
            Return head
        End Function

        ''' <summary>
        ''' Also stores the control in the base-class field hdnItem, which Page_Load fills from the
        ''' Item query-string value.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlhdnItem() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            hdnItem = hidden
            CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
            hidden.ID = "hdnItem"
            Return hidden
        End Function

        ''' <summary>
        ''' Sets frmGroupOrderNo, then adds the resource slice at offset 3753 with length 1066 and
        ''' the input table, with the hidden field last so it renders at the end of the form.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Function __BuildControlfrmGroupOrderNo() As HtmlForm
            Dim form As New HtmlForm()
            frmGroupOrderNo = form
            form.ID = "frmGroupOrderNo"
            Dim hidden As HtmlInputHidden
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3753, 1066, True))
            ' The group's name and order for the column in hdnItem (the form's markup is not in the repository).
            parser.AddParsedSubObject(New LiteralControl("<table><tr><td class=""gBoldText"">Group Name:</td><td><input type=""text"" id=""txtGroupName"" class=""gTextField"" maxlength=""255"" /></td></tr>" &
                "<tr><td class=""gBoldText"">Group Order:</td><td><input type=""text"" id=""txtGroupOrder"" class=""gTextField"" /></td></tr><tr><td colspan=""2"" align=""center"">" &
                "<input type=""button"" id=""btnOK"" value=""OK"" class=""gButton"" onclick=""SaveGroupOrder()"" /> <input type=""button"" value=""Cancel"" class=""gButton"" onclick=""window.close()"" /></td></tr></table>"))
            hidden = __BuildControlhdnItem()
            parser.AddParsedSubObject(hidden)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return form
        End Function

        ''' <summary>
        ''' Writes the doctype and the opening html tag, then the head, then a body holding the
        ''' form, then the closing tags; a different order would render the markup out of place.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As table_grouporderno_aspx)
            ' Event validation is turned off for this page, and InitializeCulture runs before any
            ' control is built.
            __ctrl.EnableEventValidation = False
            InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"" >" & vbCrLf))
            head = __BuildControl__control2()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            form = __BuildControlfrmGroupOrderNo()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' SetStringResourcePointer has to run before __BuildControlTree, because the
        ''' resource-based literals read from that pointer; the file dependencies are registered and
        ''' the request input is validated once the tree exists.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return -35877623
        End Function

        ''' <summary>
        ''' Only passes the request on to the base page's processing.
        ''' </summary>
        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
